' Loads this settings form's fields from the APPPARAMETER store when the form opens and writes
' them back when it closes, logging each time the form is opened.
Imports PureComponents.EntrySet
Imports PureComponents.Interfaces
Imports PureComponents.Interfaces.Common
Imports PureComponents.Interfaces.Eazybusiness
Imports System.Data.Sql
Public Class FrmEinstSyncHerstellerAllgemein
    Private Sub FrmEinstSyncHerstellerAllgemein_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Pure_Formularfelder_Laden(Me, "APPPARAMETER", Nothing, Nothing)
        Protokoll.WriteEntry("Modul Einstellungen Hersteller Allgemein wurde aufgerufen", ProtocolEntryType.Information)
    End Sub

    Private Sub FrmEinstSyncHerstellerAllgemein_FormClosing(sender As Object, e As FormClosingEventArgs) Handles MyBase.FormClosing
        ' The close reason is not checked, so every close stores the current field values.
        Pure_Formularfelder_Schreiben(Me, "APPPARAMETER", Nothing, Nothing)
    End Sub
End Class
