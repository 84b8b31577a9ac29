''' <summary>
''' Prüft nach den Einstellungen in Updatecheck (mdlAllgemein) auf eine neue Version und zeigt die
''' Änderungsliste. Mit Silent schließt es sich sofort wieder ohne Anzeige. Das Ergebnis ist
''' DialogResult.Yes, wenn eine neuere Version gefunden wurde, sonst DialogResult.No. Der Updateserver
''' liefert unter der PHP-Adresse die neueste Versionsnummer als Text (z.B. 6065); jede Adresse, die
''' WebClient lesen kann, geht, auch file:///pfad/version.txt.
''' </summary>
Public Class FrmCheckforUpdates

    ''' <summary>
    ''' Liest die Versionsnummer, die unter URL steht. Ein fehlgeschlagener Abruf wirft.
    ''' </summary>
    Private Shared Function OnlineVersion_Lesen(URL As String) As Integer
        Using Client As New System.Net.WebClient
            Return CInt(Val(Client.DownloadString(URL).Trim))
        End Using
    End Function

    Private Sub FrmCheckforUpdates_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Dim NeueVersion As Boolean = False
        Dim Meldungstext As String = ""
        Dim Version As Integer
        Try
            If Updatecheck.CheckforFull AndAlso Updatecheck.URL_PHP_FULL <> "" Then
                Version = OnlineVersion_Lesen(Updatecheck.URL_PHP_FULL)
                If Version > Updatecheck.CurrentFullVersion Then
                    NeueVersion = True
                    Meldungstext = "Eine neue Programmversion ist verfügbar: " & Version.ToString
                Else
                    Meldungstext = "Sie verwenden die aktuelle Programmversion: " & Updatecheck.CurrentFullVersion.ToString
                End If
            End If
            If Updatecheck.CheckforBeta AndAlso Updatecheck.URL_PHP_BETA <> "" Then
                Version = OnlineVersion_Lesen(Updatecheck.URL_PHP_BETA)
                If Version > Updatecheck.CurrentBETAVersion Then
                    NeueVersion = True
                    Meldungstext &= vbCrLf & "Eine neue Betaversion ist verfügbar: " & Version.ToString
                End If
            End If
        Catch ex As Exception
            Meldungstext = "Die Prüfung auf eine neue Version ist fehlgeschlagen: " & ex.Message
            Protokoll.WriteErrorEntry("FrmCheckforUpdates: " & Meldungstext)
        End Try

        CmdSchliessen.DialogResult = If(NeueVersion, DialogResult.Yes, DialogResult.No)
        If Updatecheck.Silent Then
            Me.DialogResult = CmdSchliessen.DialogResult
            Exit Sub
        End If

        LblStatus.Text = Meldungstext
        If Updatecheck.ChangeURLPath <> "" Then
            Try
                Using Client As New System.Net.WebClient With {.Encoding = System.Text.Encoding.UTF8}
                    TxtChangeLog.Text = Client.DownloadString(Updatecheck.ChangeURLPath)
                End Using
            Catch ex As Exception
                TxtChangeLog.Text = "Die Änderungsliste konnte nicht geladen werden: " & ex.Message
            End Try
        End If
    End Sub

End Class
