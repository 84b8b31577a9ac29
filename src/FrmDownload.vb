''' <summary>
''' Lädt das Fernwartungsprogramm in den Temp-Ordner, zeigt dabei den Fortschritt und startet es danach.
''' Nothing in the code names the download address, so it is the setting FERNWARTUNGURL; while that is
''' empty, the window says so.
''' </summary>
Public Class FrmDownload

    Private WithEvents Client As System.Net.WebClient
    Private Zieldatei As String

    Public Sub Fernwartung_starten()
        Dim FernwartungURL As String = FBGetProgrammParameter("FERNWARTUNGURL", FBProgramParameterType.STRING).ToString
        If FernwartungURL = "" Then
            MessageBox.Show("Für die Fernwartung ist keine Downloadadresse hinterlegt (Einstellung FERNWARTUNGURL).", "Fernwartung", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End If
        Zieldatei = IO.Path.Combine(IO.Path.GetTempPath, "Fernwartung.exe")
        LblDatei.Text = "Fernwartung wird geladen: " & FernwartungURL
        PBFortschritt.Value = 0
        Me.Show()
        Me.BringToFront()
        Client = New System.Net.WebClient
        Client.DownloadFileAsync(New Uri(FernwartungURL), Zieldatei)
    End Sub

    Private Sub Client_DownloadProgressChanged(sender As Object, e As System.Net.DownloadProgressChangedEventArgs) Handles Client.DownloadProgressChanged
        PBFortschritt.Value = e.ProgressPercentage
    End Sub

    Private Sub Client_DownloadFileCompleted(sender As Object, e As System.ComponentModel.AsyncCompletedEventArgs) Handles Client.DownloadFileCompleted
        Client.Dispose()
        Me.Hide()
        Try
            If e.Error IsNot Nothing Then Throw e.Error
            Process.Start(Zieldatei)
        Catch ex As Exception
            Meldung = "Die Fernwartung konnte nicht gestartet werden: " & ex.Message
            Protokoll.WriteErrorEntry(Meldung)
            MessageBox.Show(Meldung, "Fernwartung", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

End Class
