''' <summary>
''' Edits the general address-sync settings: fields are loaded through Pure_Formularfelder_Laden
''' with the "APPPARAMETER" key and passed back to Pure_Formularfelder_Schreiben on closing.
''' CheckDublettenChecked ties the duplicate-check controls to ChkDublettenCheckAktiv, both after
''' loading and on each change of that box. License flags lock the upload and B2B controls once the
''' form is shown. The auth_id button fills the shared "Relationen" table and shows it in
''' FrmRelationen, which closes together with this form.
''' </summary>
Public Class FrmEinstSyncAdresseAllgemein

    Private Sub FrmEinstSyncAdresseAllgemein_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        Call Pure_Formularfelder_Laden(Me, "APPPARAMETER", Nothing, Nothing)
        Call Protokoll.WriteEntry("Modul Einstellungen Adresse Allgemein wurde aufgerufen", 999)

        ' Called explicitly after loading, so the enabled states match the loaded checkbox value
        ' even if no CheckedChanged event fired.
        Call CheckDublettenChecked()

    End Sub

    Private Sub FrmEinstSyncAdresseAllgemein_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        Call Pure_Formularfelder_Schreiben(Me, "APPPARAMETER", Nothing, Nothing)
        'und das eventuell geöffnete Relationen-Fenster schließen
        If My.Forms.FrmRelationen.Visible = True Then My.Forms.FrmRelationen.Close()


    End Sub

    'Das Klangdateneingabefenster aufrufen
    Private Sub CmdDubletten_OpenFile_Click(sender As Object, e As EventArgs) Handles CmdDubletten_OpenFile.Click

        Dim WavDialog As New OpenFileDialog

        ' Only .wav files are offered, starting in CommonAppDataFolder; cancelling leaves the
        ' current path unchanged.
        With WavDialog
            .DefaultExt = ".WAV"
            .Filter = "WAV Dateien|*.wav"
            .InitialDirectory = CommonAppDataFolder
            .Title = "Geben Sie die Klangdatei an."
        End With

        If WavDialog.ShowDialog() = DialogResult.OK Then
            TxtDublettenKlangdatei.Text = WavDialog.FileName
        End If

    End Sub

    Private Sub CmdDubletten_PlaySound_Click(sender As Object, e As EventArgs) Handles CmdDubletten_PlaySound.Click

        ' A missing file is logged with code 999 and shown as an error instead of being played.
        If System.IO.File.Exists(TxtDublettenKlangdatei.Text) = True Then
            ' Background mode returns at once, so the form stays responsive while the sound plays.
            My.Computer.Audio.Play(TxtDublettenKlangdatei.Text, AudioPlayMode.Background)
        Else
            Meldung = "Kann die angegebene Klangdatei nicht finden."
            Protokoll.WriteEntryProcedure(Meldung, 999)
            MessageBox.Show(Meldung, "FEHLER", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End If

    End Sub

    'wenn der Haken gezogen wird, muss festgelegt werden ob alle Slots enabled sind oder nicht
    Sub CheckDublettenChecked()
        ' All six controls copy the same Checked value, so unticking disables the whole
        ' duplicate-check group.
        ChkDublettenCheckAspEmail.Enabled = ChkDublettenCheckAktiv.Checked
        ChkDublettenSendmail.Enabled = ChkDublettenCheckAktiv.Checked
        ChkDublettenPlaySound.Enabled = ChkDublettenCheckAktiv.Checked
        TxtDublettenKlangdatei.Enabled = ChkDublettenCheckAktiv.Checked
        CmdDubletten_OpenFile.Enabled = ChkDublettenCheckAktiv.Checked
        CmdDubletten_PlaySound.Enabled = ChkDublettenCheckAktiv.Checked
    End Sub

    Private Sub ChkDublettenCheckAktiv_CheckedChanged(sender As Object, e As EventArgs) Handles ChkDublettenCheckAktiv.CheckedChanged
        Call CheckDublettenChecked()
    End Sub

    Private Sub FrmEinstSyncAdresseAllgemein_Shown(sender As Object, e As EventArgs) Handles Me.Shown

        'wenn die Lizenz den Upload nicht beinhaltet, dann deaktivieren
        If CSProgrammLizenz.EnterpriseEdition = False And CSProgrammLizenz.ModulAdressupload = False Then
            ChkAdrUp_Aktiv.Checked = False
            ChkAdrUp_Aktiv.Enabled = False
            LblAdresse_Up_Hinweis.Visible = True
        Else
            ' Re-enables the box without changing its Checked value.
            ChkAdrUp_Aktiv.Enabled = True
            LblAdresse_Up_Hinweis.Visible = False
        End If


        'wenn die Lizenz das B2B-Modul nicht beinhaltet, dann deaktivieren
        If CSProgrammLizenz.ModulB2BVorgang = False Then
            TxtAdrDwn_B2BDefaultAuthId.Enabled = False
            CmdAdrDwn_B2BDefaultAuthId.Enabled = False
            LblAdresseB2B_Down_Hinweis.Visible = True
        Else
            TxtAdrDwn_B2BDefaultAuthId.Enabled = True
            CmdAdrDwn_B2BDefaultAuthId.Enabled = True
            LblAdresseB2B_Down_Hinweis.Visible = False
        End If
    End Sub

    Private Sub CmdAdrDwn_B2BDefaultAuthId_Click(sender As Object, e As EventArgs) Handles CmdAdrDwn_B2BDefaultAuthId.Click

        Dim SQLString As String
        Dim BetreffUeberschrift As String
        Dim intRowCount As Integer

        ' The main language ID is read from the program parameters only while it is still empty.
        If HauptspracheID = "" Then HauptspracheID = FBGetProgrammParameter("HauptspracheID", FBProgramParameterType.STRING, "APPPARAMETER", Nothing).ToString

        'vorhandenes Fenster schließen
        Try
            ' Any error from closing the old window is ignored, so a fresh instance can always be
            ' shown.
            My.Forms.FrmRelationen.Close()
        Catch ex As Exception

        End Try

        'relevante Adressen auslesen
        SQLString = "SELECT auth_id,email,salutation,firstname,lastname,department FROM `b2b_debtor_contact` LIMIT 1000;"
        BetreffUeberschrift = "mögliche auth_id Nummern"

        ' The previous table is disposed before "Relationen" is refilled with up to 1000 contacts.
        If IsNothing(MySQLDataset.Tables("Relationen")) = False Then MySQLDataset.Tables("Relationen").Dispose()
        MySQLFillDataset("Relationen", 350, "", SQLString, "")

        If IsNothing(MySQLDataset.Tables("Relationen")) Then
            MessageBox.Show("Kann keine Einträge finden.")
            Exit Sub
        End If

        ' An unreadable table counts as zero rows, so it ends with the same message as an empty
        ' one.
        Try
            intRowCount = MySQLDataset.Tables("Relationen").Rows.Count
        Catch ex As Exception
            intRowCount = 0
        End Try

        If intRowCount = 0 Then
            MessageBox.Show("Kann keine Einträge finden.")
            Exit Sub
        End If

        'Relevanz Fenster anzeigen
        My.Forms.FrmRelationen.Show()

        'Fenster positionieren und sicherstellen, dass es über dem HauptForm angezeigt wird
        Try
            ' Placed at the main form's left edge and 100 pixels below its top; errors here are
            ' ignored because the window is already visible.
            My.Forms.FrmRelationen.Left = My.Forms.FrmHauptForm.Left
            My.Forms.FrmRelationen.Top = My.Forms.FrmHauptForm.Top + 100

            If BetreffUeberschrift.Length > 0 Then My.Forms.FrmRelationen.Text = BetreffUeberschrift
        Catch ex As Exception

        End Try

    End Sub
End Class
