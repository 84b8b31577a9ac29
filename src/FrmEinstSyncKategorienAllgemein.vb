' Fills the form's fields from the APPPARAMETER store on load and writes them back on close, so
' edits made while the form is open are kept.
Imports PureComponents.EntrySet
Imports PureComponents.Interfaces
Imports PureComponents.Interfaces.Common
Imports PureComponents.Interfaces.Eazybusiness
Imports System.Data.Sql
Public Class FrmEinstSyncKategorienAllgemein
    Private Sub FrmEinstSyncHerstellerAllgemein_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Fields are filled before the log entry is written, so the form shows stored values as
        ' soon as it appears.
        Pure_Formularfelder_Laden(Me, "APPPARAMETER", Nothing, Nothing)
        Protokoll.WriteEntry("Modul Einstellungen Hersteller Allgemein wurde aufgerufen", ProtocolEntryType.Information)
    End Sub

    Private Sub FrmEinstSyncHerstellerAllgemein_FormClosing(sender As Object, e As FormClosingEventArgs) Handles MyBase.FormClosing
        ' This runs for any close, whatever e.CloseReason says.
        Pure_Formularfelder_Schreiben(Me, "APPPARAMETER", Nothing, Nothing)
    End Sub
End Class
