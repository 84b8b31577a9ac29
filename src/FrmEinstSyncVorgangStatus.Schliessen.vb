' On closing, the form logs that the status settings module is being left, stores the demo order
' number and the tracking-ID option as application parameters, then calls FelderSpeichern with the
' key of whichever status radio button is checked.
Imports System.Windows.Forms
Imports PureComponents.EntrySet.ComboBox
Imports PureComponents.EntrySet.Lists
Imports PureComponents.EntrySet.GridView
Imports PureComponents.EntrySet.RichTextBox

Partial Public Class FrmEinstSyncVorgangStatus
    Inherits System.Windows.Forms.Form

    '****************************************************************************************************************************************************************************************************
    'Kopfdaten - Ende
    '****************************************************************************************************************************************************************************************************

    Private Sub FrmEinstSyncVorgangSondernummern_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        '******************************************************************************************************
        Protokoll.WriteEntry("Modul: Einstellungen->Vorgang->Status wird verlassen", 999)
        '******************************************************************************************************

        FBSetProgrammParameter("SWVORSCHAUDEMOORDERNR",
            FBProgramParameterType.STRING, ComboVorschauDemoNr.Text, "APPPARAMETER", Nothing)
        ' Like the call above, this one uses the APPPARAMETER group and passes Nothing as the last
        ' argument; here the checkbox state is stored as a BOOLEAN value.
        FBSetProgrammParameter("TRACKINGIDUEBERTRAGEN",
            FBProgramParameterType.BOOLEAN, ChkTrackingIDUebertragen.Checked, "APPPARAMETER", Nothing)

        ' The checks run in this order, so at most one key is saved, and Bestell wins if several
        ' are checked; with no radio checked, FelderSpeichern is never called.
        If RadBestellstatus.Checked = True Then
            ' BESTELL is the key for the order status.
            FelderSpeichern("BESTELL")
        ElseIf RadBezahlstatus.Checked = True Then
            ' BEZAHL is the key for the payment status.
            FelderSpeichern("BEZAHL")
        ElseIf RadLieferstatus.Checked = True Then
            ' LIEFER is the key for the delivery status.
            FelderSpeichern("LIEFER")
        End If
    End Sub


End Class
