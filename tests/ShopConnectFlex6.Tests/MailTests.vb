Imports System.Net
Imports System.Windows.Forms
Imports ShopConnectFlex6
Imports Xunit

''' <summary>
''' Mails des Programms an einen SMTP Server auf 127.0.0.1 (python3-aiosmtpd, von scripts/setup.sh
''' installiert, hier auf einem freien Port gestartet; er schreibt jede Mail auf seine Ausgabe):
''' Anregungen/Probleme melden (? im Hauptfenster, FrmFeedback) und die Testmail der Einstellungen
''' (eMail, FrmEinstAllgMail).
''' </summary>
Public Class MailTests
    Implements IDisposable

    ''' <summary>
    ''' The SMTP server process, its port and everything it prints. Ausgabe is appended on the
    ''' output-event thread and read by Empfangen on the test thread, so both sides lock it.
    ''' </summary>
    Private ReadOnly Server As Process
    Private ReadOnly Port As Integer
    Private ReadOnly Ausgabe As New Text.StringBuilder

    Public Sub New()
        NeueDatenbank()
        ' The free port is found first and then handed to the server. The -u flag makes Python
        ' write unbuffered, so each line reaches the handler at once.
        Port = FreierPort()
        Server = Process.Start(New ProcessStartInfo("/usr/bin/python3", "-u -m aiosmtpd -n -l 127.0.0.1:" & Port) With {.UseShellExecute = False, .RedirectStandardOutput = True})
        AddHandler Server.OutputDataReceived, Sub(s, e)
                                                  SyncLock Ausgabe
                                                      Ausgabe.AppendLine(e.Data)
                                                  End SyncLock
                                              End Sub
        ' Without BeginOutputReadLine no OutputDataReceived events are raised.
        Server.BeginOutputReadLine()
        ' Tries to connect up to 100 times, 100 ms apart, so for about 10 s. A refused connection
        ' throws and leads to the sleep. If the server never answers, the constructor still
        ' returns and the mail assertions fail later.
        For i As Integer = 1 To 100
            Try
                Using c As New Sockets.TcpClient("127.0.0.1", Port)
                    Exit For
                End Using
            Catch
                Threading.Thread.Sleep(100)
            End Try
        Next
    End Sub

    ''' <summary>
    ''' Port 0 lets the system pick a free loopback port. The listener is stopped again, so the port
    ''' is open for the server or, as in the failure test, left unused.
    ''' </summary>
    Private Shared Function FreierPort() As Integer
        Dim L As New Sockets.TcpListener(IPAddress.Loopback, 0)
        L.Start()
        FreierPort = CType(L.LocalEndpoint, IPEndPoint).Port
        L.Stop()
    End Function

    ''' <summary>Was der Server empfangen hat, sobald er eine Mail ganz ausgegeben hat (höchstens 5 s warten).</summary>
    Private Function Empfangen() As String
        ' Checks up to 50 times, 100 ms apart, for the "END MESSAGE" line the server prints after
        ' a complete mail. On timeout it returns whatever was captured, so the assertions show the
        ' partial output.
        For i As Integer = 1 To 50
            SyncLock Ausgabe
                If Ausgabe.ToString.Contains("END MESSAGE") Then Return Ausgabe.ToString
            End SyncLock
            Threading.Thread.Sleep(100)
        Next
        Return Ausgabe.ToString
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        Try
            ' Kill or WaitForExit can throw if the process has already ended. That is swallowed so
            ' Dispose still reaches Server.Dispose.
            Server.Kill()
            Server.WaitForExit(5000)
        Catch
        End Try
        Server.Dispose()
    End Sub

    <Fact>
    Public Sub Anregung_geht_mit_den_Maileinstellungen_an_den_Hersteller()
        ' The feedback mail is sent with the stored SMTP settings, pointed here at the local
        ' server.
        FBSetProgrammParameter("SMTPSERVER", FBProgramParameterType.STRING, "127.0.0.1")
        FBSetProgrammParameter("SMTPPORT", FBProgramParameterType.STRING, Port.ToString)
        FBSetProgrammParameter("SMTPABSENDER", FBProgramParameterType.STRING, "shop@kunde.example")
        ' The default instance is disposed in Finally rather than closed.
        Dim Haupt As FrmHauptForm = Global.ShopConnectFlex6.My.MyProject.Forms.FrmHauptForm
        Try
            Haupt.Show()
            Haupt.ToolStripMenuItemAnregungenProblemeMelden.PerformClick()
            Dim Feedback As FrmFeedback = Global.ShopConnectFlex6.My.MyProject.Forms.FrmFeedback
            Assert.True(Feedback.Visible)
            Feedback.TxtBetreff.Text = "Frage zum Abgleich"
            Feedback.TxtNachricht.Text = "Die Preise kommen nicht an."
            Using M As New Meldungen("OK")
                Feedback.CmdSenden.PerformClick()
                ' Sending shows this thank-you message and hides the feedback form.
                Assert.Equal({"Feedback: Vielen Dank - Ihre Nachricht wurde verschickt."}, M.Texte)
            End Using
            Assert.False(Feedback.Visible)

            Dim Mail As String = Empfangen()
            Assert.Contains("From: shop@kunde.example", Mail)
            ' The sender comes from SMTPABSENDER, but the recipient is fixed by the program and
            ' not taken from the settings.
            Assert.Contains("To: info@vendor.example", Mail)
            Assert.Contains("Subject: Feedback ShopConnectFlex6: Frage zum Abgleich", Mail)
            Assert.Contains("Die Preise kommen nicht an.", Mail)
        Finally
            Haupt.Dispose()
        End Try
    End Sub

    <Fact>
    Public Sub Testmail_meldet_Fehler_ohne_Server_und_kommt_beim_Server_an()
        Using Seite As New FrmEinstAllgMail
            Seite.Show()
            Seite.TxtSMTPServer.Text = "127.0.0.1"
            ' A fresh free port with nothing listening makes the send fail, which gives the pink
            ' error label.
            Seite.TxtSMTPPort.Text = FreierPort().ToString
            Seite.TxtSMTPAbsender.Text = "shop@kunde.example"
            Seite.TxtSMTPEmpfaenger.Text = "admin@kunde.example"
            Seite.CmdMailTest.PerformClick()
            Assert.StartsWith("Fehler beim Mailversand", Seite.lblSMTPVerbindungMeldung.Text)
            Assert.Equal(Drawing.Color.LightPink, Seite.lblSMTPVerbindungMeldung.BackColor)

            ' Switching to the server's port makes the same button succeed, with a green label.
            Seite.TxtSMTPPort.Text = Port.ToString
            Seite.CmdMailTest.PerformClick()
            Assert.Equal("Mail wurde verschickt.", Seite.lblSMTPVerbindungMeldung.Text)
            Assert.Equal(Drawing.Color.LightGreen, Seite.lblSMTPVerbindungMeldung.BackColor)
            ' die Felder sind vor dem Versand gespeichert
            Assert.Equal(Port.ToString, FBGetProgrammParameter("SMTPPORT", FBProgramParameterType.STRING).ToString)
        End Using
        ' The mail is read after the settings page has been disposed, because the server keeps the
        ' output in Ausgabe.
        Dim Mail As String = Empfangen()
        Assert.Contains("From: shop@kunde.example", Mail)
        Assert.Contains("To: admin@kunde.example", Mail)
    End Sub

End Class
