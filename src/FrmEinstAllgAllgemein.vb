' Edits the general application settings kept under "APPPARAMETER". When shown, it fills the
' shutdown-hour list, loads the saved field values and logs the visit. When closing, it tidies
' blank or lowercase inputs and writes all fields back.
Imports PureComponents.EntrySet

Public Class FrmEinstAllgAllgemein

    Private Sub FrmEinstMySQL_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        ' Blank up-down fields become 0, so a number rather than empty text is saved.
        If nudIntervallDBSyncTage.Text = "" Then nudIntervallDBSyncTage.Value = 0
        If NudIntervallDownload.Text = "" Then NudIntervallDownload.Value = 0
        If NudIntervallUpload.Text = "" Then NudIntervallUpload.Value = 0

        TxtBPTestartikelliste.Text = TxtBPTestartikelliste.Text.ToUpper

        Pure_Formularfelder_Schreiben(Me, "APPPARAMETER", Nothing, Nothing)
    End Sub

    Private Sub FrmEinstAllgAllgemein_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        lblDBSyncLetzterGueltigerAbgleich.Text = "Der letzte komplette Abgleich war am: " & FBGetProgrammParameter("DBSYNCDATUM", FBProgramParameterType.DATE, "APPPARAMETER", Nothing).ToString

        ' The list is filled before loading, so a saved hour can match an entry.
        ComboUhrzeitProgrammBeenden.Items.Clear()
        ComboUhrzeitProgrammBeenden.Items.Add("-----")
        For i = 0 To 23
            Dim h = i.ToString
            ' Pads single digits, e.g. 7 becomes "07:00".
            If Len(h) = 1 Then h = "0" & h
            ComboUhrzeitProgrammBeenden.Items.Add(h & ":00")
        Next
        Pure_Formularfelder_Laden(Me, "APPPARAMETER", Nothing, Nothing)
        If ComboUhrzeitProgrammBeenden.Text = "" Then ComboUhrzeitProgrammBeenden.Text = "-----"

        Protokoll.WriteEntry("Modul Einstellungen Allgemein wurde aufgerufen", 999)
    End Sub
End Class
