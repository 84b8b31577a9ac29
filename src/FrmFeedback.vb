''' <summary>
''' Anregungen und Probleme melden: schickt Betreff und Text per SMTP mit den Einstellungen, die das
''' Hauptfenster vor dem Öffnen in FeedbackReceiver ablegt.
''' </summary>
Public Class FrmFeedback

    Private Sub CmdSenden_Click(sender As Object, e As EventArgs) Handles CmdSenden.Click
        Dim rc As String
        Cursor = Cursors.WaitCursor
        With FeedbackReceiver
            rc = SendSMTPeMail(.SMTPEmpfaenger, .SMTPAbsender, "Feedback " & CSProgrammName & ": " & TxtBetreff.Text, TxtNachricht.Text,
                               .SMTPServer, 3, Nothing, .SMTPAuthUser, .SMTPAuthPassword, .SMTPPort, "", .SMTPEnableSSL)
        End With
        Cursor = Cursors.Default
        Protokoll.WriteEntry("Feedback: " & rc, 999)
        If rc.ToUpper.StartsWith("FEHLER") Then
            MessageBox.Show(rc, "Feedback", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Else
            MessageBox.Show("Vielen Dank - Ihre Nachricht wurde verschickt.", "Feedback", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Me.Close()
        End If
    End Sub

    Private Sub CmdAbbruch_Click(sender As Object, e As EventArgs) Handles CmdAbbruch.Click
        Me.Close()
    End Sub

End Class
