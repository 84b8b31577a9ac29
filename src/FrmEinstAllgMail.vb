' Windows Forms dialog for the mail settings: the fields are loaded from the "APPPARAMETER" store
' when it opens and written back when it closes, and then the mail protocol parameters are
' rebuilt. The test button checks the inputs, saves them and sends a test message. The outcome
' appears in a coloured status label. The password box stays masked except while the view button
' has unmasked it.
Imports System.Windows.Forms

Public Class FrmEinstAllgMail

    Private Sub FrmEinstMySQL_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing

        ' Clears the shared mail-error flag before saving, just as the test button does before its
        ' checks.
        SMTPMailversand_Fehler_Gefunden = False
        ' Masks the password again before saving, in case the view button left it readable.
        Me.TxtSMTPAuthPassword.PasswordChar = "*"
        Pure_Formularfelder_Schreiben(Me, "APPPARAMETER", Nothing, Nothing)
        ' Runs after the fields are written, in the same order as in the test handler.
        Email_ProtokollParameter_Zusammenstellen()

    End Sub

    Private Sub FrmEinstMySQL_Load(sender As Object, e As EventArgs) Handles Me.Load

        Me.TxtSMTPAuthPassword.PasswordChar = "*"
        Pure_Formularfelder_Laden(Me, "APPPARAMETER", Nothing, Nothing)
        Protokoll.WriteEntry("Modul Einstellungen Mail wurde aufgerufen", 999)

    End Sub

    Private Sub CmdFTPTest_Click(sender As Object, e As EventArgs) Handles CmdMailTest.Click

        SMTPMailversand_Fehler_Gefunden = False

        ' The checks run in a fixed order: server, recipient, port text, port number, sender. The
        ' first one that fails selects its field, shows a pink message and leaves without saving
        ' or sending.
        If Me.TxtSMTPServer.Text = "" Then
            Protokoll.WriteEntryProcedure("Kein SMTP Server angegeben.", 999)
            Me.TxtSMTPServer.Select()
            Me.lblSMTPVerbindungMeldung.Visible = True
            Me.lblSMTPVerbindungMeldung.Text = "Kein SMTP Server angegeben."
            Me.lblSMTPVerbindungMeldung.BackColor = Color.LightPink
            Exit Sub
        End If

        If Me.TxtSMTPEmpfaenger.Text = "" Then
            Protokoll.WriteEntryProcedure("Kein Mailempfänger angegeben.", 999)
            Me.TxtSMTPEmpfaenger.Select()
            Me.lblSMTPVerbindungMeldung.Visible = True
            Me.lblSMTPVerbindungMeldung.Text = "Kein Mailempfänger angegeben."
            Me.lblSMTPVerbindungMeldung.BackColor = Color.LightPink
            Exit Sub
        End If

        If Me.TxtSMTPPort.Text = "" Then
            Protokoll.WriteEntryProcedure("Kein SMTP Port angegeben. Der Standardport ist 25", 999)
            Me.TxtSMTPPort.Select()
            Me.lblSMTPVerbindungMeldung.Visible = True
            Me.lblSMTPVerbindungMeldung.Text = "Kein SMTP Port angegeben. Der Standardport ist 25"
            Me.lblSMTPVerbindungMeldung.BackColor = Color.LightPink
            Exit Sub
        End If

        Dim SMTPPort As Integer
        ' Catches non-numeric text such as "abc" or "25a". The range is not checked, so "0" or
        ' "99999" pass through to the send.
        If Not Integer.TryParse(Me.TxtSMTPPort.Text, SMTPPort) Then
            Protokoll.WriteEntryProcedure("Ungültiger SMTP Port angegeben.", 999)
            Me.TxtSMTPPort.Select()
            Me.lblSMTPVerbindungMeldung.Visible = True
            Me.lblSMTPVerbindungMeldung.Text = "Ungültiger SMTP Port angegeben."
            Me.lblSMTPVerbindungMeldung.BackColor = Color.LightPink
            Exit Sub
        End If

        If Me.TxtSMTPAbsender.Text = "" Then
            Protokoll.WriteEntryProcedure("Kein Mailabsender angegeben.", 999)
            Me.TxtSMTPAbsender.Select()
            Me.lblSMTPVerbindungMeldung.Visible = True
            Me.lblSMTPVerbindungMeldung.Text = "Kein Mailabsender angegeben."
            Me.lblSMTPVerbindungMeldung.BackColor = Color.LightPink
            Exit Sub
        End If

        Me.TxtSMTPAuthPassword.PasswordChar = "*"
        ' Saving happens before the send, so the entered values are stored whether or not the test
        ' succeeds.
        Pure_Formularfelder_Schreiben(Me, "APPPARAMETER", Nothing, Nothing)
        Email_ProtokollParameter_Zusammenstellen()

        Dim rc As String = "", Meldung As String = ""

        Cursor = Cursors.WaitCursor
        ' The port text was converted to a whole number by the checks above.
        rc = SendSMTPeMail(Me.TxtSMTPEmpfaenger.Text, Me.TxtSMTPAbsender.Text, "Testnachricht von ShopConnect für Shopware", "Testnachricht von ShopConnect für Shopware", Me.TxtSMTPServer.Text, 1, Nothing, Me.TxtSMTPAuthUser.Text, Me.TxtSMTPAuthPassword.Text, SMTPPort, "", Me.chkSMTPEnableSSL.Checked)
        Cursor = Cursors.Default

        Protokoll.WriteEntryProcedure(rc, 999)

        ' The result text alone decides the colour: any text starting with "Fehler", in any letter
        ' case, turns the label pink, and anything else turns it green.
        If rc.ToUpper.StartsWith("FEHLER") = True Then
            lblSMTPVerbindungMeldung.BackColor = Color.LightPink
        Else
            lblSMTPVerbindungMeldung.BackColor = Color.LightGreen
        End If

        Me.lblSMTPVerbindungMeldung.Text = rc
        Me.lblSMTPVerbindungMeldung.Visible = True

    End Sub

    Private Sub CmdFTPPasswordView_Click(sender As Object, e As EventArgs) Handles CmdFTPPasswordView.Click

        ' A PasswordChar of vbNullChar means no masking, so each click switches between hidden and
        ' readable.
        If Me.TxtSMTPAuthPassword.PasswordChar = vbNullChar Then
            Me.TxtSMTPAuthPassword.PasswordChar = "*"
        Else
            Me.TxtSMTPAuthPassword.PasswordChar = vbNullChar
        End If
        ' Gives focus back to the password box after the button click.
        Me.TxtSMTPAuthPassword.Select()
        Me.TxtSMTPAuthPassword.Refresh()
    End Sub

End Class
