''' <summary>
''' Lädt das Fernwartungsprogramm vom Downloadserver des Herstellers in den Temp-Ordner, zeigt dabei
''' den Fortschritt und startet es danach.
''' </summary>
Public Class FrmDownload

    Private Const FernwartungURL As String = "https://downloads.example/Dateien/V5/Fernwartung.exe"
    Private WithEvents Client As System.Net.WebClient
    Private Zieldatei As String

    Public Sub Fernwartung_starten()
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
