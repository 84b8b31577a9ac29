Imports Chilkat
Imports System.Threading
Imports System.IO
Imports System.Net
Imports System.Math
Module mdlChilkat

    ''' <summary>
    ''' Holds the Chilkat Global object that ChilkatGLOB_Unlock_and_initialize creates and unlocks
    ''' with UnlockBundle. It stays Nothing until that function runs. A repeated call returns True
    ''' at once only when ChilKatGlob_Unlocked is True and this object exists.
    ''' </summary>
    Public ChilkatGlob As Chilkat.Global
    Public ChilKatGlob_Unlocked As Boolean = False
    ''' <summary>
    ''' Declared WithEvents, so every Handles ChilkatFTP.* handler in this module is attached to
    ''' whatever instance the variable holds. When ChilkatFTP_Unlock_and_initialize assigns a new
    ''' Ftp2, Visual Basic detaches the handlers from the old object and attaches them to the new
    ''' one.
    ''' </summary>
    Public WithEvents ChilkatFTP As New Chilkat.Ftp2
    ''' <summary>
    ''' Set True only after UnlockComponent succeeds. ChilkatFTP_Unlock_and_initialize reads it to
    ''' skip rebuilding the object. Clearing it forces a disconnect, dispose and fresh instance on
    ''' the next initialization.
    ''' </summary>
    Public ChilKatFTP_Unlocked As Boolean = False
    ''' <summary>
    ''' Replaced on each full run of ChilkatSFTP_Unlock_and_initialize, like ChilkatFTP.
    ''' ChilkatFTP_Verbindung_Trennen disconnects it after the FTP object, and only if the FTP
    ''' disconnect did not report a failure.
    ''' </summary>
    Public WithEvents ChilkatSFTP As New Chilkat.SFtp
    Public ChilkatSFTP_Unlocked As Boolean = False
    Public ChilKatHTTP_Unlocked As Boolean = False

    ''' <summary>
    ''' Its begin-receive, percent, receive-rate and end-receive handlers drive the same FrmChilkat
    ''' progress window that the FTP handlers use. All of them are gated by FTPStatusAnzeigen.
    ''' </summary>
    Public WithEvents ChilKatHTTP As New Chilkat.Http
    Public ChilkatHttpResponse As Chilkat.HttpResponse
    Public Chilkat_HTTP_Daten As Chilkat_HTTPDaten_Struktur
    Public ChilkatHTTP_Execute As Boolean = False

    ''' <summary>
    ''' ChilkatSSHTunnel_Verbindung_Trennen disposes this object and sets it to Nothing after a
    ''' complete shutdown. ChilkatSSHTunnel_Verbindung_Aufbauen creates and unlocks a new instance
    ''' only when it finds Nothing here.
    ''' </summary>
    Public WithEvents ChilKatSSHTunnel As New SshTunnel

    ''' <summary>
    ''' Switch for the whole progress window. When False, the begin-transfer handlers close
    ''' FrmChilkat and return, and the percent and rate handlers do nothing, so transfers run
    ''' without progress display.
    ''' </summary>
    Public FTPStatusAnzeigen As Boolean = False
    Public FTPRetryConnectWaitTimeInSeconds As Integer = 1
    ''' <summary>
    ''' Set to Now by the begin-upload, begin-download and HTTP begin-receive handlers. Both percent
    ''' handlers measure elapsed time from it, so FTP and HTTP transfers share one start time.
    ''' </summary>
    Public ChilkatFTP_Startzeit As DateTime
    Public ChilkatFTP_FTPDiagnoseprotokollierung As Boolean = False
    ''' <summary>
    ''' One-shot cancel request. When it is True, Chilkatftp_OnAbortCheck turns it into args.Abort
    ''' and resets it. ChilkatFTP_Uploadfile clears it before each upload, so an earlier request
    ''' cannot cancel a new transfer.
    ''' </summary>
    Public Chilkatftp_AbortButtonPressed As Boolean = False
    ''' <summary>
    ''' Preview bitmap for image uploads. ChilkatFTP_Uploadfile fills it before PutFile,
    ''' Chilkatftp_OnBeginUploadFile puts it into PicBoxUpload, and ChilkatFTP_Uploadfile sets it
    ''' back to Nothing once PutFile returns.
    ''' </summary>
    Public ChilkatFTP_FTPIMGStream As Image

    ''' <summary>
    ''' Byte size of the source file of the latest ChilkatFTP_Uploadfile call. It serves the
    ''' checksize comparison, and it is the total shown in the progress label when a begin event
    ''' reports NumBytes as 0.
    ''' </summary>
    Public ChilKatFTP_Filesize As Int64 = 0
    ''' <summary>
    ''' Busy flag shared by the FTP helpers. Each helper polls up to 500 times at 10 ms (about 5
    ''' seconds) for it to be False, then sets it True and clears it before returning. When the wait
    ''' runs out the helper carries on regardless, so the flag spaces calls out rather than locking
    ''' them.
    ''' </summary>
    Public ChilkatFTP_EXECUTE As Boolean = False

    Public Chilkatftp_SessionLogPath As String
    Public ChilkatZIP_Unlocked As Boolean = False
    Public WithEvents ChilkatZIP As New Chilkat.Zip
    Public ChilkatRest_Unlocked As Boolean = False
    Public WithEvents ChilkatRest As New Chilkat.Rest

    ''' <summary>
    ''' Image handed to MediaQueueFormularupdate by Chilkatrest_OnPercentDone together with each
    ''' percentage.
    ''' </summary>
    Public ChilkatRest_IMGStream As Image
    Public WithEvents ChilkatJSON As New Chilkat.JsonObject
    Public WithEvents ChilkatIMAP As New Chilkat.Imap
    ''' <summary>
    ''' A value of -1 marks a position that is not yet computed. The first begin-transfer handler
    ''' that shows the window fills both values, and later transfers reuse them.
    ''' </summary>
    Public FrmChilkatLocationTop As Int32 = -1
    Public FrmChilkatLocationLeft As Int32 = -1
    ''' <summary>
    ''' The server resolves FTPDateiname against the current remote directory. The other helpers
    ''' here move that directory (often to "/" or to a file's folder), so pass a full path or set
    ''' the directory first.
    ''' </summary>
    Public Sub ChilkatFTP_Removefile(ByVal FTPDateiname As String)


        ChilkatFTP.DeleteRemoteFile(FTPDateiname)

    End Sub
    ''' <summary>
    ''' GetFile copies the remote file to the local path, and the download event handlers below
    ''' drive the progress window while the call runs. As with the delete, the remote name is
    ''' resolved relative to the current remote directory.
    ''' </summary>
    Public Sub ChilkatFTP_Downloadfile(ByVal Quelldateiname As String, ByVal Zieldateiname As String)


        ChilkatFTP.GetFile(Quelldateiname, Zieldateiname)

    End Sub
    ''' <summary>
    ''' Returns an empty string when nothing failed, or the FTP LastErrorText when Disconnect
    ''' returns False. In that case the function exits before the SFTP part, so the SFTP object
    ''' stays as it was.
    ''' </summary>
    Public Function ChilkatFTP_Verbindung_Trennen() As String

        Dim bNoError As Boolean
        ChilkatFTP_Verbindung_Trennen = ""


        If IsNothing((ChilkatFTP)) And IsNothing((ChilkatSFTP)) Then
            Exit Function
        End If

        If Not IsNothing(ChilkatFTP) Then
            Try
                bNoError = ChilkatFTP.Disconnect()
            Catch ex As Exception
                ' An exception from Disconnect counts as success here, so only a False return
                ' produces an error text.
                bNoError = True
            End Try
            If Not bNoError Then
                Try
                    ChilkatFTP_Verbindung_Trennen = ChilkatFTP.LastErrorText
                Catch ex As Exception
                    ChilkatFTP_Verbindung_Trennen = ""
                End Try
                Exit Function
            End If

        End If


        ' Reached only when the FTP part reported no failure. SFTP disconnect exceptions are
        ' swallowed, and the result stays empty from here on.
        If Not IsNothing(ChilkatSFTP) Then
            Try
                ChilkatSFTP.Disconnect()
            Catch ex As Exception

            End Try
            ChilkatFTP_Verbindung_Trennen = ""

        End If

    End Function
    ''' <summary>
    ''' Drives the progress bar and the remaining-time label from Chilkat's percentage. Each control
    ''' update sits in its own Try, so a failure on one, for example a closed form, does not skip
    ''' the rest.
    ''' </summary>
    Private Sub Chilkatftp_OnPercentDone(ByVal sender As Object, ByVal args As Chilkat.PercentDoneEventArgs) _
            Handles ChilkatFTP.OnPercentDone


        If FTPStatusAnzeigen = True Then


            Dim verstrichen As Long = 0

            If args.PercentDone > 0 And args.PercentDone < 100 Then

                Dim restlichezeit As Long

                Try


                    FrmChilkat.PBFortschritt.Value = args.PercentDone

                Catch ex As Exception

                End Try

                Try

                    verstrichen = ZeitdifferenzZweiUhrzeiten(Now, ChilkatFTP_Startzeit)
                Catch ex As Exception

                End Try

                Try

                    ' Remaining seconds are a linear extrapolation: 100 × elapsed ÷ percent gives
                    ' the projected total, minus the time already elapsed. With 7 s at 30 %, 700 ÷
                    ' 30 = 23.33, CLng gives 23, so 16 s are left. The branch ensures PercentDone
                    ' is at least 1, so there is no division by zero.
                    restlichezeit = CLng((100 * verstrichen) / args.PercentDone) - verstrichen

                    ' While elapsed is still 0, early in a transfer, the estimate is 0; the label
                    ' is then blanked instead of showing "0 s".
                    If restlichezeit = 0 Then
                        FrmChilkat.lblTimeLeft.Text = ""

                    Else
                        FrmChilkat.lblTimeLeft.Text = "verbleibende Zeit: " & restlichezeit.ToString & " s"
                    End If

                Catch ex As Exception

                End Try


            ElseIf args.PercentDone = 100 Then
                Try
                    FrmChilkat.PBFortschritt.Value = 100
                    FrmChilkat.lblTimeLeft.Text = "letzter Block wird übertragen..."
                Catch ex As Exception

                End Try
            Else
                Try
                    ' A PercentDone of 0, or anything outside 1–100, resets the bar and shows the
                    ' "calculating" text, since no estimate can be derived without progress.
                    FrmChilkat.PBFortschritt.Value = 0
                    FrmChilkat.lblTimeLeft.Text = "Dauer wird berechnet..."
                Catch ex As Exception

                End Try


            End If
            Try
                ' Forces a repaint so the new values are drawn while the transfer call is still
                ' running.
                FrmChilkat.Refresh()
            Catch ex As Exception

            End Try


        End If


    End Sub

    ''' <summary>
    ''' This handler and the following Verify and TaskCompleted handlers leave their event arguments
    ''' unchanged, so the library's default handling applies.
    ''' </summary>
    Private Sub Chilkatftp_OnVerifyDeleteDir(ByVal sender As Object, ByVal args As Chilkat.FtpTreeEventArgs) _
            Handles ChilkatFTP.OnVerifyDeleteDir


    End Sub

    Private Sub Chilkatftp_OnVerifyDeleteFile(ByVal sender As Object, ByVal args As Chilkat.FtpTreeEventArgs) _
            Handles ChilkatFTP.OnVerifyDeleteFile

    End Sub

    Private Sub Chilkatftp_OnVerifyDownloadDir(ByVal sender As Object, ByVal args As Chilkat.FtpTreeEventArgs) _
            Handles ChilkatFTP.OnVerifyDownloadDir

    End Sub

    Private Sub Chilkatftp_OnVerifyUploadDir(ByVal sender As Object, ByVal args As Chilkat.FtpTreeEventArgs) _
            Handles ChilkatFTP.OnVerifyUploadDir


    End Sub

    Private Sub Chilkatftp_OnTaskCompleted(ByVal sender As Object, ByVal args As Chilkat.TaskCompletedEventArgs) _
            Handles ChilkatFTP.OnTaskCompleted

    End Sub


    ''' <summary>
    ''' Checks whether a remote file exists by entering its folder and asking the server for the
    ''' file's size. A folder that cannot be entered gives False, and so does a negative size.
    ''' Afterwards the remote directory is left at the file's folder.
    ''' </summary>
    Public Function ChilkatFTP_ExistsFile(ByVal Pfad_mit_Dateiname As String) As Boolean


        ' On Windows, Path.GetDirectoryName also turns forward slashes into backslashes:
        ' "/data/in/a.txt" gives "\data\in". That is why the result is converted back to
        ' "/data/in" before it is compared with the server's directory or sent to it.
        Dim directory As String = Path.GetDirectoryName(Pfad_mit_Dateiname)

        Dim Dateiname As String = Path.GetFileName(Pfad_mit_Dateiname)
        Dim docount As Integer
        Dim aktuellerremotedir As String
        Dim exists As Boolean

        aktuellerremotedir = ChilkatFTP.GetCurrentRemoteDir()

        ' AB NUN IMMER IM UNIX STYLE !

        directory = Replacestr(directory, "\", "/")
        Dateiname = Replacestr(Dateiname, "\", "/")


        ' Waits for a helper that is still running, so the two do not move the shared current
        ' directory at the same time.
        For docount = 0 To 499
            If ChilkatFTP_EXECUTE = False Then Exit For

            System.Threading.Thread.Sleep(10)
        Next

        ChilkatFTP_EXECUTE = True


        ' When the target folder differs from the current one, the helper first returns to "/". A
        ' path without a leading slash is then resolved from the root, not from wherever an
        ' earlier call left the session.
        If aktuellerremotedir <> directory Then
            ChilkatFTP.ChangeRemoteDir("/")
        End If

        exists = ChilkatFTP.ChangeRemoteDir(directory)

        If exists = False Then
            ChilkatFTP_ExistsFile = exists
        Else
            ' GetSizeByName asks the server for the file's size in the current directory. A
            ' negative value means no size could be obtained, which is taken as "file missing".
            Dim sizekontrolle As Int32 = ChilkatFTP.GetSizeByName(Dateiname)
            If sizekontrolle < 0 Then
                ChilkatFTP_ExistsFile = False
            Else
                ChilkatFTP_ExistsFile = True
            End If
        End If


        ChilkatFTP_EXECUTE = False

    End Function


    ''' <summary>
    ''' Renames within one folder. The folder is taken from the new name only, both names are
    ''' reduced to bare file names, and RenameRemoteFile runs after entering that folder. For
    ''' "/a/x.txt" to "/a/y.txt" it enters "/a" and renames x.txt to y.txt. It returns False when
    ''' the folder cannot be entered or the rename fails, and logs the Chilkat error text.
    ''' </summary>
    Public Function ChilKatFTP_RenameFile(ByVal AlterNameMitPfadangabe As String,
                                          ByVal NeuerNameMitPfadangabe As String) As Boolean

        Dim directory As String = Path.GetDirectoryName(NeuerNameMitPfadangabe)
        Dim NeuerNameMitoutPath As String = Path.GetFileName(NeuerNameMitPfadangabe)
        Dim AlterNameMitoutPath As String = Path.GetFileName(AlterNameMitPfadangabe)
        Dim docount As Integer
        Dim aktuellerremotedir As String
        aktuellerremotedir = ChilkatFTP.GetCurrentRemoteDir()

        ' AB diesem Zeitpunkt arbeitet die Funktion immer mit Pfaden und Dateien im UNIX Schema !!

        directory = Replacestr(directory, "\", "/")
        NeuerNameMitoutPath = Replacestr(NeuerNameMitoutPath, "\", "/")
        AlterNameMitoutPath = Replacestr(AlterNameMitoutPath, "\", "/")

        For docount = 0 To 499
            If ChilkatFTP_EXECUTE = False Then Exit For

            System.Threading.Thread.Sleep(10)
        Next

        ChilkatFTP_EXECUTE = True


        If aktuellerremotedir <> directory Then
            ChilkatFTP.ChangeRemoteDir("/")
        End If

        If ChilkatFTP.ChangeRemoteDir(directory) = False Then
            ChilKatFTP_RenameFile = False
        Else
            Try
                ' If RenameRemoteFile throws, the error is logged and the busy flag is cleared
                ' here, because Exit Function skips the normal release at the end.
                ChilKatFTP_RenameFile = ChilkatFTP.RenameRemoteFile(AlterNameMitoutPath, NeuerNameMitoutPath)
            Catch ex As Exception
                If Not IsNothing((Protokoll)) Then
                    Protokoll.WriteErrorEntry(ChilkatFTP.LastErrorText)
                End If
                ChilKatFTP_RenameFile = False
                ChilkatFTP_EXECUTE = False
                Exit Function

            End Try


            If ChilKatFTP_RenameFile = False And Not IsNothing((Protokoll)) Then
                Protokoll.WriteErrorEntry(ChilkatFTP.LastErrorText)
            End If
        End If

        ChilkatFTP_EXECUTE = False

    End Function

    ''' <summary>
    ''' Tests a folder by trying to enter it. On success it logs, goes back to "/" and returns True,
    ''' even if going back fails (that is only logged). Pfadname is used as given, without the slash
    ''' conversion the other helpers apply, so callers must supply the server's form.
    ''' </summary>
    Public Function ChilKatFTP_ExistsDir(ByVal Pfadname As String) As Boolean

        Dim docount As Integer

        For docount = 0 To 499
            If ChilkatFTP_EXECUTE = False Then Exit For

            System.Threading.Thread.Sleep(10)
        Next

        ChilkatFTP_EXECUTE = True

        If ChilkatFTP.ChangeRemoteDir(Pfadname) Then

            If Not IsNothing((Protokoll)) Then
                Protokoll.WriteEntry("Ordner: " & Pfadname & " existiert", ProtokollTraceLevel.DetailErweitert)
            End If
            Dim r As Boolean
            ' Going back to "/" leaves the session at a known place for the next helper. A failure
            ' here does not change the True result.
            r = ChilkatFTP.ChangeRemoteDir("/")
            ChilKatFTP_ExistsDir = True
            If r = False Then
                If Not IsNothing((Protokoll)) Then
                    Protokoll.WriteErrorEntry("---Der Ordner: " & Pfadname & " existiert - es konnte aber nicht wieder einen Ordner höher gewechselt werden." & vbCrLf & ChilkatFTP.LastErrorText)
                End If

            End If


        Else
            ChilKatFTP_ExistsDir = False


        End If

        ChilkatFTP_EXECUTE = False
    End Function

    ''' <summary>
    ''' Uploads one local file to a full remote path and reports success, error, sourcenotfound or
    ''' existing. The steps run in this order: check the local file, connect if needed, record the
    ''' size, walk or create the remote folders from "/", optionally skip when a same-size file
    ''' already exists, prepare the preview image, then call PutFile with the bare file name into
    ''' the folder just entered.
    ''' </summary>
    Public Function ChilkatFTP_Uploadfile(ByVal Sourcefile As String, ByVal Destinationfile As String,
                                                                Optional ByVal CreateDirs As Boolean = True, Optional ByVal checksize As Boolean = False) _
                                                                                      As Chilkat_Upload_Result

        Dim b As Boolean = False
        Dim temp() As String
        Dim geprueftegroesse As Int64
        Dim aktuellegroesse As Int64
        Dim Uebertragungsdateiname As String = ""
        Dim count, docount As Integer
        Dim umbenennungnotig As Boolean = False

        ' Überprüfung ob die Quelldatei überhaupt existiert
        If Not File.Exists(Sourcefile) Then
            If Not IsNothing((Protokoll)) Then
                Protokoll.WriteErrorEntry("---Die Quelldatei: " & Sourcefile & " existiert nicht!")
            End If
            ' A missing source returns before connecting and before taking the busy flag, so there
            ' is nothing to release.
            ChilkatFTP_Uploadfile = Chilkat_Upload_Result.sourcenotfound

            Exit Function
        End If

        Dim fehler As String = ""

        If ChilkatFTP.IsConnected = False Then
            ' The connection attempt counts as failed whenever it returns any text. That text is
            ' not logged here, only a generic message.
            fehler = ChilkatFtp_Verbindung_Aufbauen(True)
        End If

        If fehler <> "" Then
            If Not IsNothing((Protokoll)) Then
                Protokoll.WriteErrorEntry("---Fehler beim Versuch die FTP Verbindung aufzubauen.")
            End If
            ChilkatFTP_Uploadfile = Chilkat_Upload_Result.error
            Exit Function
        End If

        ' FileLen gives the local size in bytes. It is stored in the shared field because the size
        ' check below and the begin-upload handler's label both read it.
        ChilKatFTP_Filesize = FileLen(Sourcefile)

        ' Cleared before the transfer, so a cancel left over from an earlier transfer cannot abort
        ' this one at the first abort check.
        Chilkatftp_AbortButtonPressed = False


        Destinationfile = Replacestr(Destinationfile, "\", "/")

        ' Example: "/kunden/bilder/a.jpg" splits into "", "kunden", "bilder" and "a.jpg". "a.jpg"
        ' becomes the transfer name and its slot is blanked, so the folder loop sees only "kunden"
        ' and "bilder"; the empty leading entry is skipped by the non-empty test.
        temp = Destinationfile.Split("/"c)
        If temp.Length > 0 Then
            Uebertragungsdateiname = temp(temp.Length - 1)

            temp(temp.Length - 1) = ""
        End If

        For docount = 0 To 499
            If ChilkatFTP_EXECUTE = False Then Exit For
            System.Threading.Thread.Sleep(10)
        Next

        ChilkatFTP_EXECUTE = True

        Dim aktuellerremotedir, sollremotedir As String
        ' AKTUELLER ORDNER ERMITTELN UND OB WIR DORTHIN WOLLEN - ansonsten ins Hauptverzeichnis wechseln

        aktuellerremotedir = ChilkatFTP.GetCurrentRemoteDir
        ' GetDirectoryName gives "\kunden\bilder" on Windows, which is converted to
        ' "/kunden/bilder". If the session already sits there, the folder walk is skipped and
        ' PutFile writes into the current directory.
        sollremotedir = Replace(Path.GetDirectoryName(Destinationfile), "\", "/")

        If aktuellerremotedir <> sollremotedir Then

            If Not IsNothing((Protokoll)) Then
                Protokoll.WriteEntry("---Der aktuelle Ordner: " & aktuellerremotedir &
                                 " unterscheidet sich vom gewünschten Zielordner: " & sollremotedir &
                                 " - es wird ins Hauptverzeichnis gewechselt.", ProtokollTraceLevel.DetailErweitert)
            End If
            ' Starting from "/" makes each segment a single relative step, so the walk behaves the
            ' same no matter where earlier calls left the session.
            b = ChilkatFTP.ChangeRemoteDir("/") ' Wechseln ins Hauptverzeichnis - willkürlich

            umbenennungnotig = False

            For count = 0 To temp.Length - 1 Step 1

                If temp(count) <> "" Then
                    ' Each segment is entered on its own, so a missing level can be created
                    ' exactly where it is missing. For "/kunden/bilder" with only "kunden"
                    ' present, entering "bilder" fails, so it is created and then entered.
                    b = ChilkatFTP.ChangeRemoteDir(temp(count))
                    If b = False Then

                        Meldung = "---Versuch in Ordner: " & temp(count) & " zu wechseln hat nicht funktioniert."
                        Meldung = Meldung & vbCrLf & ChilkatFTP.LastErrorText
                        If Not IsNothing((Protokoll)) Then
                            Protokoll.WriteEntry(Meldung, ProtokollTraceLevel.DetailErweitert)
                        End If

                        If CreateDirs Then

                            ' Missing levels are created only when CreateDirs is True. Every
                            ' failure path below clears the busy flag before returning error.
                            b = ChilkatFTP.CreateRemoteDir(temp(count))
                            If b = False Then
                                Meldung = "---Den Ordner: " & temp(count) & " (vom Pfad: " & Destinationfile & ") gibt es nicht - er konnte aber nicht angelegt werden." & vbCrLf
                                Meldung = Meldung & ChilkatFTP.LastErrorText
                                If Not IsNothing((Protokoll)) Then
                                    Protokoll.WriteErrorEntry(Meldung)
                                End If
                                ChilkatFTP_EXECUTE = False
                                Return Chilkat_Upload_Result.error

                            End If

                            Meldung = "---Der Ordner: " & temp(count) & " (vom Pfad: " & Destinationfile & ") wurde angelegt."
                            If Not IsNothing((Protokoll)) Then
                                Protokoll.WriteEntry(Meldung, ProtokollTraceLevel.DetailErweitert)
                            End If


                            ' A folder created in this call cannot already hold the target file,
                            ' so the optional size comparison is skipped for this upload.
                            umbenennungnotig = True

                            b = ChilkatFTP.ChangeRemoteDir(temp(count))
                            If b = False Then
                                Meldung = "---Den Ordner: " & temp(count) & " (vom Pfad: " & Destinationfile & ") gab es nicht - er sollte angelegt werden, konnte aber nicht angelegt werden."
                                Meldung = Meldung & ChilkatFTP.LastErrorText
                                If Not IsNothing((Protokoll)) Then
                                    Protokoll.WriteErrorEntry(Meldung)
                                End If
                                ChilkatFTP_EXECUTE = False
                                Return Chilkat_Upload_Result.error

                            End If

                            Meldung = "---Nun konnte erfolgreich in den Ordner gewechselt werden."

                            If Not IsNothing((Protokoll)) Then
                                Protokoll.WriteEntry(Meldung, ProtokollTraceLevel.DetailErweitert)
                            End If
                        Else

                            ' With CreateDirs False, a missing folder ends the upload with error
                            ' instead of writing into a parent folder.
                            Meldung = "---Den Ordner: " & temp(count) & " (vom Pfad: " & Destinationfile & ") gibt es nicht - er soll aber auch nicht angelegt werden." & vbCrLf
                            Meldung = Meldung & ChilkatFTP.LastErrorText

                            If Not IsNothing((Protokoll)) Then
                                Protokoll.WriteErrorEntry(Meldung)
                            End If
                            ChilkatFTP_EXECUTE = False
                            Return Chilkat_Upload_Result.error

                        End If
                    Else


                        If Not IsNothing((Protokoll)) Then
                            Protokoll.WriteEntry("---Versuch in Ordner: " & temp(count) & " zu wechseln hat funktioniert.",
                                                 ProtokollTraceLevel.DetailErweitert)
                        End If

                    End If
                End If
            Next

        End If

        ' RESTSTARTPOINT nicht auf NEXT setzen - PutFile beginnt an Position 0

        ChilkatFTP.RestartNext = False

        ' Wenn die Option gesetzt ist und die Umbenennung nicht nötig war, dann überprüfen und ggf. den Upload abbrechen.
        If checksize And umbenennungnotig = False Then

            ' Both sizes are 64-bit. A missing remote file yields a negative size, which never
            ' equals the local length, so the upload goes ahead. Example: if local and remote are
            ' both 1048576 bytes, the function returns existing and transfers nothing.
            geprueftegroesse = ChilKatFTP_Filesize
            aktuellegroesse = ChilkatFTP.GetSizeByName64(Uebertragungsdateiname)


            If geprueftegroesse = aktuellegroesse Then


                Meldung = "---FTPUPload: Datei lokal und auf dem FTP  in gleicher Größe vorhanden: " & geprueftegroesse.ToString
                If Not IsNothing((Protokoll)) Then
                    Protokoll.WriteEntry(Meldung, ProtokollTraceLevel.PositveMeldung)
                End If


                If Not IsNothing((Protokoll)) Then
                    Protokoll.WriteEntry("---FTPUPload: (" & Sourcefile & ") -> (" & ChilkatFTP.GetCurrentRemoteDir() & "/" &
                                         Uebertragungsdateiname & ")",
                                         ProtokollTraceLevel.DetailErweitert)
                End If
                ChilkatFTP_EXECUTE = False

                Return Chilkat_Upload_Result.existing ' Datei war bereits mit dieser Größe bereits auf dem Server vorhanden daher nicht erneut übertragen.

            Else
                ' The two sizes are logged only when the server reported a positive size, that is,
                ' when a remote file of a different size is present.
                If aktuellegroesse > 0 Then
                    Meldung = "---lokale Dateigröße: " & geprueftegroesse.ToString & " <-> FTP Dateigröße:" & aktuellegroesse
                    If Not IsNothing((Protokoll)) Then
                        Protokoll.WriteEntry(Meldung, ProtokollTraceLevel.DetailErweitert)
                    End If
                End If
            End If


        End If


        ' The preview is prepared only when the progress window is enabled and the name ends in
        ' .jpg, .png or .gif, in any letter case. Chilkatftp_OnBeginUploadFile then shows it.
        If FTPStatusAnzeigen = True And (Sourcefile.ToLower.EndsWith(".jpg") Or Sourcefile.ToLower.EndsWith(".png") Or Sourcefile.ToLower.EndsWith(".gif")) Then
            Try
                Using FStream As FileStream = System.IO.File.Open(Sourcefile, FileMode.Open)
                    Using img As Image = System.Drawing.Image.FromStream(FStream)
                        ' An Image made by FromStream needs its stream to stay open while it is
                        ' used. Copying it into a new Bitmap lets the Using blocks close the
                        ' stream and the file. If the file cannot be decoded, the preview stays
                        ' Nothing and the upload continues.
                        ChilkatFTP_FTPIMGStream = New System.Drawing.Bitmap(img)
                    End Using
                End Using
            Catch ex As Exception
                ChilkatFTP_FTPIMGStream = Nothing
            End Try

        End If


        ChilkatFTP.RestartNext = False

        Try
            ' PutFile writes the local file under the bare name into the current remote folder set
            ' above. The begin, percent, rate and end upload handlers run during this call.
            b = ChilkatFTP.PutFile(Sourcefile, Uebertragungsdateiname)
        Catch ex As Exception
            Meldung = "Ein Fehler ist bei FTPPutfile aufgetreten: " & ex.Message & vbCrLf
            Meldung = Meldung & "Quelle: " & Sourcefile & vbCrLf
            Meldung = Meldung & "Ziel: " & Uebertragungsdateiname
            If Not IsNothing((Protokoll)) Then
                Protokoll.WriteErrorEntry(Meldung)
            End If
        End Try

        ' Cleared so that the next upload's begin handler does not show this file's picture.
        ChilkatFTP_FTPIMGStream = Nothing

        If Not b Then
            If Not IsNothing((Protokoll)) Then
                Protokoll.WriteErrorEntry(ChilkatFTP.LastErrorText)
            End If
            ChilkatFTP_EXECUTE = False
            Return Chilkat_Upload_Result.error


        End If


        ' Reached only when PutFile returned True. The busy flag is released before the result is
        ' set.
        Meldung = "---Datei wurde hochgeladen von: " & Sourcefile & vbCrLf & "----- nach: " & ChilkatFTP.GetCurrentRemoteDir() & " - " & Uebertragungsdateiname

        If Not IsNothing((Protokoll)) Then
            Protokoll.WriteEntry(Meldung, ProtokollTraceLevel.DetailErweitert)
        End If
        ChilkatFTP_EXECUTE = False

        ChilkatFTP_Uploadfile = Chilkat_Upload_Result.success

    End Function

    ''' <summary>
    ''' Chilkat raises this event periodically during a transfer, at the HeartbeatMs interval, which
    ''' ChilkatFTP_Unlock_and_initialize sets to 100 ms.
    ''' </summary>
    Private Sub Chilkatftp_OnAbortCheck(ByVal sender As Object, ByVal args As Chilkat.AbortCheckEventArgs) _
            Handles ChilkatFTP.OnAbortCheck
        ' Logs whenever args.Abort is already True when the check starts.
        If (args.Abort) Then
            Meldung = "---Die Kommunikation mit dem FTP Server wurde abgebrochen."
            If Not IsNothing((Protokoll)) Then
                Protokoll.WriteErrorEntry(Meldung)
            End If

        End If

        '  We signal an abort by setting the Abort property to True
        '  when the Cancel button has been pressed.
        If (Chilkatftp_AbortButtonPressed = True) Then
            ' The request is consumed before Abort is set, so it cancels only the current transfer
            ' and not the next one.
            Chilkatftp_AbortButtonPressed = False
            args.Abort = True
        End If

        ' When this event callback returns, control returns to the
        ' Chilkat component.  It will see if Abort is set, and if so,
        ' the file transfer is stopped.

        ' DoEvents allows the user to click the "Cancel" button during a long transfer.
        Application.DoEvents()
    End Sub


    ''' <summary>
    ''' Prepares the progress window for a download. It logs the path, then either closes the window
    ''' (when FTPStatusAnzeigen is False) or records the start time, shows and positions the window,
    ''' resets the labels and puts the file type in the title. Every form access is wrapped, so a
    ''' failing form call does not end the handler early.
    ''' </summary>
    Private Sub Chilkatftp_OnBeginDownloadFile(ByVal sender As Object, ByVal args As FtpTreeEventArgs) _
            Handles ChilkatFTP.OnBeginDownloadFile


        If Not IsNothing((Protokoll)) Then
            Protokoll.WriteEntry("---Chilkat Download: " & args.Path, ProtokollTraceLevel.DetailErweitert)
        End If

        Dim extension As String

        ' NUR ZU DEBUG ZWECKEN DAS UNTERDRÜCKEN DES FORMULARS ABSCHALTEN
        If FTPStatusAnzeigen = False Then
            Try
                If FrmChilkat.Visible Then
                    FrmChilkat.Visible = False
                    FrmChilkat.Hide()
                    FrmChilkat.Close()
                End If

            Catch ex As Exception

            End Try
            Exit Sub
        End If

        ' Must be set before the first percent event, which measures elapsed time from it.
        ChilkatFTP_Startzeit = Now

        Try
            FrmChilkat.Show()
        Catch ex As Exception

        End Try
        Try
            FrmChilkat.FrmChilkatSetTopMost()
        Catch ex As Exception

        End Try

        ' The position is computed once: vertically centred minus 65 pixels, flush with the right
        ' edge. With a working area of 1920 × 1040 and a form 300 wide, top = 520 − 65 = 455 and
        ' left = 1920 − 300 = 1620.
        If FrmChilkatLocationTop < 0 Or FrmChilkatLocationLeft < 0 Then
            Dim WorkingAreaWidth As Int32 = Screen.PrimaryScreen.WorkingArea.Width
            FrmChilkatLocationTop = CInt((Screen.PrimaryScreen.WorkingArea.Height / 2) - 65)
            FrmChilkatLocationLeft = WorkingAreaWidth - CInt((FrmChilkat.Width))
        End If

        Try
            If FrmChilkatLocationTop >= 0 Then
                FrmChilkat.Top = FrmChilkatLocationTop
            End If
            If FrmChilkatLocationLeft >= 0 Then
                FrmChilkat.Left = FrmChilkatLocationLeft
            End If
        Catch ex As Exception

        End Try

        Try
            ' The label is written as "done / total" because the rate handlers recover the total
            ' by reading everything after the "/". When the event reports NumBytes as 0, the total
            ' falls back to ChilKatFTP_Filesize, which only the upload path sets.
            If args.NumBytes = 0 Then
                FrmChilkat.lblDateiFortschritt.Text = "0 / " & ChilKatFTP_Filesize.ToString
            Else
                FrmChilkat.lblDateiFortschritt.Text = "0 / " & args.NumBytes.ToString
            End If
            FrmChilkat.lblSpeed.Text = "0 KByte/s"
            FrmChilkat.lblTimeLeft.Text = ""
            ' 130 is the compact height without the picture box. The upload handler uses 253 when
            ' it shows a preview.
            FrmChilkat.Height = 130


        Catch ex As Exception

        End Try
        Try
            ' Example: "bericht.pdf" gives ".PDF"; the dot is removed and the title reads "(PDF)
            ' Download...". A name without an extension gives "()".
            extension = StringNOTDBNull(Path.GetExtension(args.Path).ToUpper, "")
            If Left(extension, 1) = "." Then
                extension = extension.Substring(1)
            End If
            FrmChilkat.Text = "(" & extension & ") Download..."
            ' Downloads hide the cancel button. The upload handler leaves its visibility as it is.
            FrmChilkat.cmdAbbruch.Visible = False

        Catch ex As Exception

        End Try


        Try
            FrmChilkat.PBFortschritt.Visible = True
            FrmChilkat.Visible = True
            FrmChilkat.BringToFront()
            FrmChilkat.Refresh()
        Catch ex As Exception

        End Try


    End Sub

    ''' <summary>
    ''' Upload counterpart of the download handler, with the same window set-up plus a picture
    ''' chosen by file type. JPG, PNG and GIF use the preloaded image, PDF uses the first ImageList
    ''' image, and other types get none.
    ''' </summary>
    Private Sub Chilkatftp_OnBeginUploadFile(ByVal sender As Object, ByVal args As FtpTreeEventArgs) _
            Handles ChilkatFTP.OnBeginUploadFile
        Dim extension As String = ""

        If Not IsNothing((Protokoll)) Then
            Protokoll.WriteEntry("---Chilkat Upload: " & args.Path, ProtokollTraceLevel.DetailErweitert)
        End If

        If FTPStatusAnzeigen = False Then

            Try
                If FrmChilkat.Visible Then
                    FrmChilkat.Visible = False
                    FrmChilkat.Hide()
                    FrmChilkat.Close()
                End If

            Catch ex As Exception

            End Try
            Exit Sub

        End If

        ChilkatFTP_Startzeit = Now

        Try
            FrmChilkat.Show()
        Catch ex As Exception

        End Try
        Try
            FrmChilkat.FrmChilkatSetTopMost()
        Catch ex As Exception

        End Try
        If FrmChilkatLocationTop < 0 Or FrmChilkatLocationLeft < 0 Then
            Dim WorkingAreaWidth As Int32 = Screen.PrimaryScreen.WorkingArea.Width
            FrmChilkatLocationTop = CInt((Screen.PrimaryScreen.WorkingArea.Height / 2) - 65)
            FrmChilkatLocationLeft = WorkingAreaWidth - CInt((FrmChilkat.Width))
        End If

        Try
            If FrmChilkatLocationTop >= 0 Then
                FrmChilkat.Top = FrmChilkatLocationTop
            End If
            If FrmChilkatLocationLeft >= 0 Then
                FrmChilkat.Left = FrmChilkatLocationLeft
            End If
        Catch ex As Exception

        End Try

        Try
            If args.NumBytes = 0 Then
                FrmChilkat.lblDateiFortschritt.Text = "0 / " & ChilKatFTP_Filesize.ToString
            Else
                FrmChilkat.lblDateiFortschritt.Text = "0 / " & args.NumBytes.ToString
            End If
            FrmChilkat.lblSpeed.Text = "0 KByte/s"
            FrmChilkat.lblTimeLeft.Text = ""

        Catch ex As Exception

        End Try

        ' Neuer Grafik und Textanzeige je nach Dateieinding beim Uploadvorgang
        Try

            extension = StringNOTDBNull(Path.GetExtension(args.Path).ToUpper, "")
            If Left(extension, 1) = "." Then
                extension = extension.Substring(1)
            End If
            FrmChilkat.Text = "(" & extension & ") Upload..."
        Catch ex As Exception

        End Try

        ' The comparison uses the upper-case extension produced above. If no preview could be
        ' loaded, the window stays compact at 130.
        If extension = "JPG" Or extension = "PNG" Or extension = "GIF" Then

            Try

                If IsNothing((ChilkatFTP_FTPIMGStream)) Then
                    FrmChilkat.Height = 130
                Else
                    FrmChilkat.Height = 253
                    FrmChilkat.PicBoxUpload.Image = ChilkatFTP_FTPIMGStream
                    FrmChilkat.PicBoxUpload.Refresh()
                End If
            Catch ex As Exception
                FrmChilkat.Height = 130

            End Try


        ElseIf extension = "PDF" Then
            Try
                FrmChilkat.Height = 253
                ' PDF uploads show the first image of the form's ImageList instead of the file's
                ' content.
                FrmChilkat.PicBoxUpload.Image = FrmChilkat.ImageList.Images(0)
                FrmChilkat.PicBoxUpload.Refresh()

            Catch ex As Exception
                FrmChilkat.Height = 130
            End Try


        Else
            Try
                FrmChilkat.Height = 130


            Catch ex As Exception

            End Try

        End If

        Try
            FrmChilkat.PBFortschritt.Visible = True
            FrmChilkat.Visible = True
            FrmChilkat.BringToFront()
            FrmChilkat.Refresh()
        Catch ex As Exception

        End Try


    End Sub

    ''' <summary>
    ''' Logs the byte count and local path, then hides and closes the window. The three calls are
    ''' tried separately so that one failing does not skip the others. This also runs when
    ''' FTPStatusAnzeigen is False.
    ''' </summary>
    Private Sub Chilkatftp_OnEndDownloadFile(ByVal sender As Object, ByVal args As FtpTreeEventArgs) _
            Handles ChilkatFTP.OnEndDownloadFile

        Meldung = "---Chilkat: " & args.NumBytes.ToString & " Bytes heruntergeladen nach: " & args.Path

        If Not IsNothing((Protokoll)) Then
            Protokoll.WriteEntry(Meldung, ProtokollTraceLevel.PositveMeldung)
        End If

        Try
            FrmChilkat.Visible = False

        Catch ex As Exception

        End Try

        Try
            FrmChilkat.Hide()
        Catch ex As Exception

        End Try

        Try
            FrmChilkat.Close()
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Same as the download end, except that the log text has no path.
    ''' </summary>
    Private Sub Chilkatftp_OnEndUploadFile(ByVal sender As Object, ByVal args As FtpTreeEventArgs) _
            Handles ChilkatFTP.OnEndUploadFile

        Meldung = "---Chilkat: " & args.NumBytes.ToString & " Bytes hochgeladen."

        If Not IsNothing((Protokoll)) Then
            Protokoll.WriteEntry(Meldung, ProtokollTraceLevel.PositveMeldung)
        End If

        Try
            FrmChilkat.Visible = False

        Catch ex As Exception

        End Try

        Try
            FrmChilkat.Hide()
        Catch ex As Exception

        End Try

        Try
            FrmChilkat.Close()
        Catch ex As Exception

        End Try


    End Sub

    ''' <summary>
    ''' Reads the total back from the label the begin handler set. For "0 / 52428", InStr finds "/"
    ''' at 3, Mid from 4 gives " 52428", CLng gives 52428, and the label becomes e.g. "10240 /
    ''' 52428". If the label holds no "/", CLng on the whole text throws, and the catch skips the
    ''' update.
    ''' </summary>
    Private Sub Chilkatftp_OnDownloadRate(ByVal sender As Object, ByVal args As DataRateEventArgs) _
            Handles ChilkatFTP.OnDownloadRate
        If FTPStatusAnzeigen = False Then Exit Sub

        Try
            Dim filesize As Long = CLng(Mid(FrmChilkat.lblDateiFortschritt.Text, CInt(InStr(FrmChilkat.lblDateiFortschritt.Text, "/")) + 1))
            FrmChilkat.lblDateiFortschritt.Text = args.ByteCount.ToString & " / " & filesize.ToString
            FrmChilkat.lblSpeed.Text = BytesToKilobytes(args.BytesPerSec).ToString & " KB/s"
            FrmChilkat.Refresh()
        Catch ex As Exception

        End Try


    End Sub

    ''' <summary>
    ''' Same parsing for uploads. Both rate handlers depend on the label format the begin handlers
    ''' write.
    ''' </summary>
    Private Sub Chilkatftp_OnUploadRate(ByVal sender As Object, ByVal args As DataRateEventArgs) _
            Handles ChilkatFTP.OnUploadRate

        If FTPStatusAnzeigen = False Then Exit Sub
        Try
            Dim filesize As Long = CLng(Mid(FrmChilkat.lblDateiFortschritt.Text, CInt(InStr(FrmChilkat.lblDateiFortschritt.Text, "/")) + 1))
            FrmChilkat.lblDateiFortschritt.Text = args.ByteCount.ToString & " / " & filesize.ToString
            FrmChilkat.lblSpeed.Text = BytesToKilobytes(args.BytesPerSec).ToString & " KB/s"
            FrmChilkat.Refresh()
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Lists a remote folder through FtpWebRequest with a detailed, Unix-style listing. Folder
    ''' entries ending in "." are skipped; for regular-file lines (starting with "-") the name and
    ''' size are cut out of the text. Errors appear in a message box, and the function returns True
    ''' on every path.
    ''' </summary>
    Public Function Net_FTPGetDirectoryList(ByVal ulp As Chilkat_FTPZugang_Struktur) As Boolean

        Dim reader As StreamReader = Nothing
        Dim cred As New System.Net.NetworkCredential(ulp.FTP_Benutzername, ulp.FTP_Kennwort)

        Try
            Dim dirRequest As FtpWebRequest = CType(System.Net.WebRequest.Create(ulp.FTP_Ordneradresse), FtpWebRequest)
            dirRequest.Credentials = cred
            dirRequest.Method = WebRequestMethods.Ftp.ListDirectoryDetails
            Dim dirResponse As FtpWebResponse = CType(dirRequest.GetResponse, FtpWebResponse)
            reader = New StreamReader(dirResponse.GetResponseStream)

            'Es wird so lange in den Stream geschaut, bis keine Daten mehr vorhanden sind  
            'Einträge von Ordnern, die mit einem Punkt enden, werden aussortiert.  

            While reader.Peek <> -1
                Dim infostring As String = reader.ReadLine()

                ' Unix listings start folder lines with "d". Together with the trailing "." this
                ' drops the "." and ".." entries.
                If Not (infostring.ToLower.StartsWith("d", StringComparison.InvariantCulture) And
                infostring.EndsWith(".", StringComparison.InvariantCulture)) Then
                    If (infostring.ToLower.StartsWith("-", StringComparison.InvariantCulture)) Then

                        ' The name starts three characters after the last ":", past the minutes
                        ' and the following space. In "... 12:34 a.txt" the last ":" is followed
                        ' by "34 ", so the name is "a.txt".
                        Dim filename As String = infostring.Substring(InStrRev(infostring, ":") + 3).TrimStart
                        ' The size is located relative to the login name appearing as the file's
                        ' owner. For "-rw-r--r-- 1 user grp 1234 …", the text after "user " is
                        ' "grp 1234 …". Trimming from its first space gives "1234 …", and the part
                        ' before the next space is "1234".
                        Dim fileawi As String = Mid(infostring, InStr(infostring, ulp.FTP_Benutzername) + Len(ulp.FTP_Benutzername) + 1)
                        Dim ausgelesenergroessenstring As String
                        Dim filesize As Long

                        ausgelesenergroessenstring = Trim(Mid(fileawi, InStr(fileawi, " ")))
                        filesize = CLng(Left(ausgelesenergroessenstring, InStr(ausgelesenergroessenstring, " ") - 1))

                    End If

                End If

            End While



        Catch ex As UriFormatException
            MsgBox(ex.Message)
        Catch ex As WebException
            MsgBox(ex.Message)
        Catch ex As Exception
            MsgBox(ex.Message)

        Finally

            ' The reader is closed in Finally, so the response stream is released on both the
            ' success and the error path.
            If Not IsNothing(reader) Then
                reader.Close()
            End If

        End Try

        Return True


    End Function

    ''' <summary>
    ''' Asks the server for a file's modification time with a GetDateTimestamp request. On any
    ''' failure the message is logged and the initial LastModified value is returned, so callers
    ''' must treat that value as "unknown".
    ''' </summary>
    Public Function NET_FTPGetTimeDate(ByVal Benutzername As String, ByVal Kennwort As String, ByVal FTPLink As String) _
                                                                                  As DateTime
        Dim dirRequestgmt As FtpWebRequest
        Dim cred As System.Net.NetworkCredential
        Dim dirResponsegmt As FtpWebResponse
        Dim LastModified As DateTime = CDate("01.01.1900 00:00:00")

        Try

            cred = New System.Net.NetworkCredential(Benutzername, Kennwort)
            dirRequestgmt = CType(System.Net.WebRequest.Create(FTPLink), FtpWebRequest)
            dirRequestgmt.Credentials = cred
            dirRequestgmt.Method = WebRequestMethods.Ftp.GetDateTimestamp

            dirResponsegmt = CType(dirRequestgmt.GetResponse, FtpWebResponse)
            LastModified = dirResponsegmt.LastModified
            dirResponsegmt.Close()
        Catch ex As Exception

            Meldung = "---Die Uhrzeit der FTP Datei: " & FTPLink & " konnte nicht erkannt werden. " & ex.Message

            Try
                If Not IsNothing((Protokoll)) Then
                    Protokoll.WriteEntry(Meldung, ProtokollTraceLevel.PositveMeldung)
                End If
            Catch ex2 As Exception

            End Try
        End Try

        Return LastModified
    End Function

    ''' <summary>
    ''' Returns a remote file's size in bytes via GetSizeByName, or -1 when the folder cannot be
    ''' entered; GetSizeByName itself also reports failure with a negative value. Example:
    ''' "\data\f.bin" becomes "/data/f.bin", which splits into folder "/data" and name "f.bin".
    ''' </summary>
    Public Function ChilkatFTP_GetFileSize(ByVal FTPDateiname_komplett As String) As Int32
        Dim aktuellerremotedir As String
        Dim lokaldateiname As String
        Dim lokalpfadname As String
        Dim fehler As Boolean = False
        Dim docount As Integer

        aktuellerremotedir = ChilkatFTP.GetCurrentRemoteDir()

        ' AUCH HIER AB NUN IMMER UNIX STYLE
        FTPDateiname_komplett = Replacestr(FTPDateiname_komplett, "\", "/")

        lokaldateiname = Path.GetFileName(FTPDateiname_komplett)
        lokalpfadname = Path.GetDirectoryName(FTPDateiname_komplett)

        lokalpfadname = Replacestr(lokalpfadname, "\", "/")


        For docount = 0 To 499
            If ChilkatFTP_EXECUTE = False Then Exit For

            System.Threading.Thread.Sleep(10)
        Next

        ChilkatFTP_EXECUTE = True

        ' The folder is changed only when the session is elsewhere, going through "/" first as the
        ' other helpers do.
        If aktuellerremotedir <> lokalpfadname Then
            If ChilkatFTP.ChangeRemoteDir("/") = False Then
                Meldung = "---Ein Fehler ist aufgetreten bei GetFileSize und dem Versuch auf den Home-Ordner zu wechseln:" & ChilkatFTP.LastErrorText
                If Not IsNothing((Protokoll)) Then
                    Protokoll.WriteErrorEntry(Meldung)
                End If
                fehler = True
            Else
                If ChilkatFTP.ChangeRemoteDir(lokalpfadname) = False Then
                    Meldung = "---Ein Fehler ist aufgetreten bei GetFileSize und dem Versuch auf den " & lokalpfadname & " Ordner zu wechseln:" & ChilkatFTP.LastErrorText
                    fehler = True
                End If
            End If
        End If
        If Not fehler Then


            ChilkatFTP_GetFileSize = ChilkatFTP.GetSizeByName(lokaldateiname)
        Else
            ChilkatFTP_GetFileSize = -1
        End If
        ChilkatFTP_EXECUTE = False
    End Function

    ''' <summary>
    ''' Builds one Chilkat_FTPDatei_struktur per entry of a remote folder; a blank name means "/".
    ''' If the folder cannot be entered or the listing cannot be read, the result is the empty list
    ''' created at the start, because the return variable is assigned before anything can fail.
    ''' </summary>
    Public Function ChilkatFTP_GetDirList(ByVal FTPPfadname As String) As List(Of Chilkat_FTPDatei_struktur)

        ' 1. RemoteDirectory setzen, 2. Dir abrufen

        ' AB diesem Zeitpunkt Unix style im Quellcode !
        ChilkatFTP_GetDirList = New List(Of Chilkat_FTPDatei_struktur)
        ChilkatFTP_GetDirList.Clear()
        Dim ChilkatFTPDir_struktur As Chilkat_FTPDatei_struktur = Nothing
        Dim dircount As Integer
        Dim laufindex As Integer
        Dim ausgabe As New List(Of Chilkat_FTPDatei_struktur)
        Dim aktuellerremotedir As String = ""
        If FTPPfadname.Trim = "" Then FTPPfadname = "/"


        ' If GetCurrentRemoteDir fails, the directory stays an empty string. That never matches
        ' FTPPfadname, so the folder is entered explicitly.
        Try
            aktuellerremotedir = ChilkatFTP.GetCurrentRemoteDir
        Catch ex As Exception

        End Try

        If aktuellerremotedir <> FTPPfadname Then
            If ChilkatFTP.ChangeRemoteDir("/") = False Then
                Meldung = "---Ein Fehler ist aufgetreten bei ChilkatFTP_GetDirList und dem Versuch auf den Home-Ordner zu wechseln:" & ChilkatFTP.LastErrorText
                If Not IsNothing((Protokoll)) Then
                    Protokoll.WriteErrorEntry(Meldung)
                End If
                Exit Function
            End If
            If ChilkatFTP.ChangeRemoteDir(FTPPfadname) = False Then
                Meldung = "---Ein Fehler ist aufgetreten bei ChilkatFTP_GetDirList und dem Versuch auf den " & FTPPfadname & " Ordner zu wechseln:" & ChilkatFTP.LastErrorText
                If Not IsNothing((Protokoll)) Then
                    Protokoll.WriteErrorEntry(Meldung)
                End If
                Exit Function
            End If

        End If

        ' GetDirCount retrieves the listing of the current remote folder. A negative count means
        ' the listing failed; 0 means an empty folder and yields an empty list.
        dircount = ChilkatFTP.GetDirCount()
        If IsNothing((dircount)) Then
            Try
                If Not IsNothing((Protokoll)) Then
                    Protokoll.WriteErrorEntry(ChilkatFTP.LastErrorText)
                End If
            Catch ex As Exception

            End Try

        Else

            If dircount < 0 Then
                If Not IsNothing((Protokoll)) Then
                    Protokoll.WriteErrorEntry(ChilkatFTP.LastErrorText)
                End If
                Exit Function
            End If
            ausgabe.Clear()



            If dircount > 0 Then

                For laufindex = 0 To dircount - 1
                    ChilkatFTPDir_struktur.Pathname = FTPPfadname
                    ' FullFileName joins folder and name with "/": "/in" and "a.txt" give
                    ' "/in/a.txt". The other fields come from the same listing index.
                    ChilkatFTPDir_struktur.FullFileName = FTPPfadname & "/" & ChilkatFTP.GetFilename(laufindex)


                    ChilkatFTPDir_struktur.Filename = ChilkatFTP.GetFilename(laufindex)


                    If ChilkatFTP.GetIsDirectory(laufindex) Then
                        'Datei ist ein Ordner
                        ChilkatFTPDir_struktur.IsDirectory = True
                    Else
                        'Datei ist ein echte Datei
                        ChilkatFTPDir_struktur.IsDirectory = False
                    End If
                    ChilkatFTPDir_struktur.Permissions = ChilkatFTP.GetPermissions(laufindex)
                    ChilkatFTPDir_struktur.LastWriteTime = ChilkatFTP.GetLastModifiedTime(laufindex)
                    ChilkatFTPDir_struktur.FileLength = ChilkatFTP.GetSize(laufindex)
                    ' An entry equal to one already collected is not added again.
                    If Not ausgabe.Contains(ChilkatFTPDir_struktur) Then
                        ausgabe.Add(ChilkatFTPDir_struktur)
                    End If

                Next
            End If


            ChilkatFTP_GetDirList = ausgabe
        End If

    End Function


    ''' <summary>
    ''' Returns the full paths of all entries in a folder, and with Rekursiv of all nested entries
    ''' too, depth first. Example: "/in" holding a.txt and a folder sub with b.txt gives
    ''' "/in/a.txt", "/in/sub" and "/in/sub/b.txt", in the server's listing order. Entries named "."
    ''' and ".." are listed like any other name; only the descent skips them.
    ''' </summary>
    Public Function ChilkatFTP_GetFileAndDirList(ByVal Pfadname As String, Optional Rekursiv As Boolean = False) As List(Of String)

        ' AB diesem Zeitpunkt UNIX Stlye
        Dim dircount As Integer
        Dim laufindex As Integer
        ChilkatFTP_GetFileAndDirList = New List(Of String)
        ChilkatFTP_GetFileAndDirList.Clear()

        If Pfadname.Trim = "" Then Pfadname = "/"

        If ChilkatFTP.ChangeRemoteDir(Pfadname) = False Then
            If Not IsNothing((Protokoll)) Then
                Protokoll.WriteErrorEntry("---ChilkatFTP_GetFileAndDirList:" & ChilkatFTP.LastErrorText)
            End If
        Else

            dircount = ChilkatFTP.GetDirCount()
            If IsNothing((dircount)) Then
                Try
                    If Not IsNothing((Protokoll)) Then
                        Protokoll.WriteErrorEntry(ChilkatFTP.LastErrorText)
                    End If
                Catch ex As Exception

                End Try

            Else

                If dircount < 0 Then
                    If Not IsNothing((Protokoll)) Then
                        Protokoll.WriteErrorEntry(ChilkatFTP.LastErrorText)
                    End If
                    Exit Function
                ElseIf dircount > 0 Then
                    For laufindex = 0 To dircount - 1


                        ' Re-entering Pfadname before each index matters after a recursive call,
                        ' which entered and listed a subfolder. It puts the session back in
                        ' Pfadname before the entry at laufindex is read.
                        If ChilkatFTP.ChangeRemoteDir(Pfadname) = False Then
                            If Not IsNothing((Protokoll)) Then
                                Protokoll.WriteErrorEntry("---ChilkatFTP_GetFileAndDirList:" & ChilkatFTP.LastErrorText)
                            End If
                            Exit For
                        End If


                        ' A path is added here only if the list does not already contain it.
                        ' Results merged from a recursive call by AddRange are added without that
                        ' check.
                        If Not ChilkatFTP_GetFileAndDirList.Contains(Pfadname & "/" & ChilkatFTP.GetFilename(laufindex)) Then
                            ChilkatFTP_GetFileAndDirList.Add(Pfadname & "/" & ChilkatFTP.GetFilename(laufindex))
                        End If

                        If ChilkatFTP.GetIsDirectory(laufindex) Then

                            If Rekursiv And ChilkatFTP.GetFilename(laufindex) <> "." And ChilkatFTP.GetFilename(laufindex) <> ".." Then
                                'Datei ist ein Ordner
                                ChilkatFTP_GetFileAndDirList.AddRange(ChilkatFTP_GetFileAndDirList(Pfadname & "/" & ChilkatFTP.GetFilename(laufindex), True))
                            End If
                        End If

                    Next
                End If

            End If

        End If

    End Function

    ''' <summary>
    ''' Returns the bare names (not paths) of the subfolders of Pfadname, excluding "..". A "."
    ''' entry is kept if the server lists one. Failures are logged and give the empty list. This
    ''' helper takes and releases the busy flag around its work.
    ''' </summary>
    Public Function ChilKatFTP_GetSubDirsList(ByVal Pfadname As String) As List(Of String)
        ChilKatFTP_GetSubDirsList = New List(Of String)
        ' AB diesem Zeitpunkt Unix STYLE
        ChilKatFTP_GetSubDirsList.Clear()

        If Pfadname.Trim = "" Then Pfadname = "/"
        Dim docount, dircount, laufindex As Integer

        For docount = 0 To 499
            If ChilkatFTP_EXECUTE = False Then Exit For

            System.Threading.Thread.Sleep(10)
        Next

        ChilkatFTP_EXECUTE = True

        If ChilkatFTP.ChangeRemoteDir(Pfadname) = False Then
            If Not IsNothing((Protokoll)) Then
                Protokoll.WriteErrorEntry("---Chilkat_GetDirList:" & ChilkatFTP.LastErrorText)
            End If
        Else

            dircount = ChilkatFTP.GetDirCount()
            If IsNothing((dircount)) Then
                Try
                    If Not IsNothing((Protokoll)) Then
                        Protokoll.WriteErrorEntry(ChilkatFTP.LastErrorText)
                    End If
                Catch ex As Exception

                End Try

            Else

                If dircount < 0 Then
                    If Not IsNothing((Protokoll)) Then
                        Protokoll.WriteErrorEntry(ChilkatFTP.LastErrorText)
                    End If
                ElseIf dircount > 0 Then
                    For laufindex = 0 To dircount - 1

                        If ChilkatFTP.GetIsDirectory(laufindex) Then
                            If ChilkatFTP.GetFilename(laufindex) <> ".." Then
                                If Not ChilKatFTP_GetSubDirsList.Contains(ChilkatFTP.GetFilename(laufindex)) Then
                                    ChilKatFTP_GetSubDirsList.Add(ChilkatFTP.GetFilename(laufindex))
                                End If
                            End If
                        End If
                    Next
                End If

            End If

        End If
        ChilkatFTP_EXECUTE = False
    End Function

    ''' <summary>
    ''' Returns True at once if the FTP object is already unlocked. Otherwise it disconnects and
    ''' disposes any existing object and creates a new Ftp2. It then unlocks it, enables events so
    ''' the Handles handlers run, and sets HeartbeatMs to 100 so the abort check runs every 100 ms.
    ''' </summary>
    Public Function ChilkatFTP_Unlock_and_initialize() As Boolean
        ' Entsperren und Initialisieren des Chilkat FTP Moduls
        If ChilKatFTP_Unlocked = True And Not IsNothing((ChilkatFTP)) Then Return True

        ' Cleared first, so a failure anywhere below leaves the flag False and the next call
        ' repeats the whole setup.
        ChilKatFTP_Unlocked = False

        Try
            If Not IsNothing((ChilkatFTP)) Then
                ChilkatFTP.Disconnect()
                ChilkatFTP.Dispose()
                ChilkatFTP = Nothing
            End If

        Catch ex As Exception

        End Try

        ' Assigning to the WithEvents field re-attaches this module's handlers to the new
        ' instance.
        ChilkatFTP = New Chilkat.Ftp2

        ' UNLOCK COMPONENT CLASS

        If ChilkatFTP.UnlockComponent("YOUR-CHILKAT-UNLOCK-CODE") = False Then
            If Not IsNothing((Protokoll)) Then
                Protokoll.WriteErrorEntry("---Fehler beim Initialisieren des Chilkat FTP Moduls: " & ChilkatFTP.LastErrorText)
            End If
            Return False
        End If


        ChilkatFTP.EnableEvents = True
        ChilkatFTP.HeartbeatMs = 100

        ChilKatFTP_Unlocked = True
        Return True

    End Function
    ''' <summary>
    ''' Same early-return, disconnect, dispose and recreate sequence, applied to the SFTP object.
    ''' </summary>
    Public Function ChilkatSFTP_Unlock_and_initialize() As Boolean
        ' Entsperren und Initialisieren des Chilkat SFTP Moduls
        If ChilkatSFTP_Unlocked = True And Not IsNothing((ChilkatSFTP)) Then Return True

        ChilkatSFTP_Unlocked = False

        Try
            If Not IsNothing((ChilkatSFTP)) Then
                ChilkatSFTP.Disconnect()
                ChilkatSFTP.Dispose()
                ChilkatSFTP = Nothing
            End If

        Catch ex As Exception

        End Try

        ChilkatSFTP = New Chilkat.SFtp

        ' UNLOCK COMPONENT CLASS

        If ChilkatFTP.UnlockComponent("YOUR-CHILKAT-UNLOCK-CODE") = False Then
            If Not IsNothing((Protokoll)) Then
                Protokoll.WriteErrorEntry("---Fehler beim Initialisieren des Chilkat SFTP Moduls: " & ChilkatFTP.LastErrorText)
            End If
            Return False
        End If


        ChilkatSFTP.EnableEvents = True
        ChilkatSFTP.HeartbeatMs = 100

        ChilkatSFTP_Unlocked = True
        Return True

    End Function

    ''' <summary>
    ''' Same pattern for HTTP, except that the old object is only disposed, not disconnected first.
    ''' </summary>
    Public Function ChilkatHTTP_Unlock_and_initialize() As Boolean
        ' Entsperren und Initialisieren des Chilkat HTTP Moduls

        If ChilKatHTTP_Unlocked = True And Not IsNothing((ChilKatHTTP)) Then Return True

        ChilKatHTTP_Unlocked = False

        Try
            If Not IsNothing((ChilKatHTTP)) Then

                ChilKatHTTP.Dispose()
                ChilKatHTTP = Nothing

            End If

        Catch ex As Exception

        End Try

        ChilKatHTTP = New Chilkat.Http


        If ChilKatHTTP.UnlockComponent("YOUR-CHILKAT-UNLOCK-CODE") = False Then

            If Not IsNothing((Protokoll)) Then
                Protokoll.WriteErrorEntry("---Fehler beim Initialisieren des Chilkat HTTP Moduls: " & ChilKatHTTP.LastErrorText)
            End If
            Return False
        End If

        ChilKatHTTP.EnableEvents = True
        ChilKatHTTP.HeartbeatMs = 100

        ChilKatHTTP_Unlocked = True
        Return True

    End Function


    ''' <summary>
    ''' Packs a single file or folder into a new archive. NewZip starts an archive for the target
    ''' path, AppendOneFileOrDir adds Sourcefile without recursion, and WriteZipAndClose writes the
    ''' file. If any step fails, Meldung is built from LastErrorText and the shared logging below
    ''' returns False.
    ''' </summary>
    Public Function ChilkatZIP_ZipFile(ByVal Sourcefile As String, ByVal DestinationZipfile As String, Optional ByVal pass As String = "") As Boolean
        ChilkatZIP_Unlock_and_initialize()
        Dim success As Boolean
        success = ChilkatZIP.NewZip(DestinationZipfile)
        If (success <> True) Then
            Meldung = "Fehler beim Versuch die Zip Datei: " & DestinationZipfile & " zu erstellen:" & vbCrLf
            Meldung = Meldung & ChilkatZIP.LastErrorText

        Else

            ' Optional : jede Datei mit einem Kennwort versehen:
            If pass <> "" Then
                ' Protection is applied only for a non-empty pass. SetPassword supplies the
                ' password, and PasswordProtect makes the write step encrypt the entries with it.
                ChilkatZIP.SetPassword(pass)
                ChilkatZIP.PasswordProtect = True
            End If


            Dim recurse As Boolean = False


            success = ChilkatZIP.AppendOneFileOrDir(Sourcefile, recurse)

            If (success <> True) Then
                Meldung = "Fehler beim Versuch die Zip Datei: " & DestinationZipfile & " zu erstellen:" & vbCrLf
                Meldung = Meldung & ChilkatZIP.LastErrorText
            Else
                ' Write the ZIP.
                success = ChilkatZIP.WriteZipAndClose()
                If (success <> True) Then
                    Meldung = "Fehler beim Versuch die Zip Datei: " & DestinationZipfile & " zu erstellen:" & vbCrLf
                    Meldung = Meldung & ChilkatZIP.LastErrorText
                Else
                    ChilkatZIP_ZipFile = True
                    Exit Function
                End If

            End If

        End If

        If Not IsNothing((Protokoll)) Then
            Protokoll.WriteEntry(Meldung, ProtokollTraceLevel.PositveMeldung)
        End If
        ChilkatZIP_ZipFile = False
    End Function


    ''' <summary>
    ''' Opens an archive and extracts all entries into DestinationDirectory. A negative count from
    ''' Unzip means failure; 0 extracted files counts as success.
    ''' </summary>
    Public Function ChilkatZIP_UnzipFile(ByVal SourceZipFile As String, ByVal DestinationDirectory As String, Optional ByVal pass As String = "") As Boolean
        Dim success As Boolean
        ChilkatZIP_Unlock_and_initialize()
        success = ChilkatZIP.OpenZip(SourceZipFile)

        If (success <> True) Then
            Meldung = "Fehler beim Versuch die Zip Datei: " & SourceZipFile & " zu öffnen:" & vbCrLf
            Meldung = Meldung & ChilkatZIP.LastErrorText
            If Not IsNothing((Protokoll)) Then
                Protokoll.WriteEntry(Meldung, ProtokollTraceLevel.PositveMeldung)
            End If
        Else

            ' Wenn irgendeine Datei in der ZIP Passwort geschützt ist, dann sollte man das Passwort eingeben können.
            ' Dies muss auch für die enthaltenen Dateien der Fall sein - wenn, dann hat sowiso das Passwort für alle gleichermassen zu gelten.
            If pass <> "" Then
                ' DecryptPassword is set before Unzip so protected entries can be read. With an
                ' empty pass it is left as it was.
                ChilkatZIP.DecryptPassword = pass
            End If

            ' Nun die ZIP entpacken:

            Dim numFilesUnzipped As Int32 = ChilkatZIP.Unzip(DestinationDirectory)
            If (numFilesUnzipped < 0) Then

                Meldung = "Es hab ein Fehler beim Versuch die Datei: " & SourceZipFile & " in den Ordner: " & DestinationDirectory & " zu entpacken:" & vbCrLf
                Meldung = Meldung & ChilkatZIP.LastErrorText
                If Not IsNothing((Protokoll)) Then
                    Protokoll.WriteEntry(Meldung, ProtokollTraceLevel.PositveMeldung)
                End If
            Else
                Meldung = "Daten erfolgreich entpackt"

                ChilkatZIP_UnzipFile = True
                Exit Function

            End If


        End If

        ChilkatZIP_UnzipFile = False
    End Function

    ''' <summary>
    ''' Same pattern as the FTP initializer, but without a heartbeat. EnableEvents lets ChilkatZIP's
    ''' events reach handlers.
    ''' </summary>
    Public Function ChilkatZIP_Unlock_and_initialize() As Boolean
        ' Entsperren und Initialisieren des Chilkat Zip Moduls

        If ChilkatZIP_Unlocked = True And Not IsNothing((ChilkatZIP)) Then Return True

        ChilkatZIP_Unlocked = False

        Try
            If Not IsNothing((ChilkatZIP)) Then
                ChilkatZIP.Dispose()
                ChilkatZIP = Nothing
            End If

        Catch ex As Exception

        End Try

        ChilkatZIP = New Chilkat.Zip

        ' UNLOCK COMPONENT CLASS

        If ChilkatZIP.UnlockComponent("YOUR-CHILKAT-UNLOCK-CODE") = False Then
            If Not IsNothing((Protokoll)) Then
                Protokoll.WriteErrorEntry("---Fehler beim Initialisieren des Chilkat Zip Moduls: " & ChilkatZIP.LastErrorText)
            End If
            Return False
        End If


        ChilkatZIP.EnableEvents = True


        ChilkatZIP_Unlocked = True
        Return True

    End Function

    ''' <summary>
    ''' Always returns False and shows a message box, which points to
    ''' ChilkatGLOB_Unlock_and_initialize as the way to unlock REST.
    ''' </summary>
    Public Function ChilkatREST_Unlock_and_initialize() As Boolean
        MessageBox.Show("ChilkatRest kann nicht unlocked werden - ChilkatGlob_Unlock_and_initialize verwenden!")
        Return False
    End Function

    ''' <summary>
    ''' Passes each percentage of a REST transfer, together with ChilkatRest_IMGStream, to
    ''' MediaQueueFormularupdate. It does nothing while MediaQueueFormular is Nothing.
    ''' </summary>
    Private Sub Chilkatrest_OnPercentDone(ByVal sender As Object, ByVal args As PercentDoneEventArgs) _
            Handles ChilkatRest.OnPercentDone

        If IsNothing((MediaQueueFormular)) Then Exit Sub
        MediaQueueFormularupdate(ChilkatRest_IMGStream, args.PercentDone)


    End Sub
    ''' <summary>
    ''' Checks an error text for four known connection or access errors. On a match it logs which
    ''' one, with the attempt number, and returns True; otherwise it returns False. The tests run in
    ''' order and stop at the first match, and they ignore case because the text is upper- or
    ''' lower-cased first.
    ''' </summary>
    Public Function ChilkatRest_CheckLastErrors(ByVal LastErrorText As String, ByVal Versuchszähler As Int32) As Boolean

        If LastErrorText.ToUpper.Contains("WSAECONNABORTED") Then
            If Not IsNothing((Protokoll)) Then
                Protokoll.WriteEntry("Fehler WSAEConnaborted wurde zum " & Versuchszähler.ToString & ". Mal erkannt...", ProtokollTraceLevel.DetailErweitert)
            End If
        ElseIf LastErrorText.ToLower.Contains("0x2745") Then
            If Not IsNothing((Protokoll)) Then
                Protokoll.WriteEntry("Fehler 0x2745 (Eine bestehende Verbindung wurde softwaregesteuert durch den Hostcomputer abgebrochen.) wurde zum " & Versuchszähler.ToString & ". Mal erkannt...", ProtokollTraceLevel.DetailErweitert)
            End If
        ElseIf LastErrorText.ToLower.Contains("0x2746") Then
            If Not IsNothing((Protokoll)) Then
                Protokoll.WriteEntry("Fehler 0x2746 (Eine vorhandene Verbindung wurde vom Remotehost geschlossen.) wurde zum " & Versuchszähler.ToString & ". Mal erkannt...", ProtokollTraceLevel.DetailErweitert)
            End If
        ElseIf LastErrorText.ToLower.Contains("responsestatuscode: 403") Then
            If Not IsNothing((Protokoll)) Then
                Protokoll.WriteEntry("Fehler 403 - Zugriff verboten wurde zum " & Versuchszähler.ToString & ". Mal erkannt...", ProtokollTraceLevel.DetailErweitert)
            End If
        Else
            Return False
        End If

        Return True

    End Function


    ''' <summary>
    ''' UnlockBundle on the Global object unlocks the Chilkat classes as a group. The same
    ''' early-return, dispose and recreate pattern as the other initializers applies.
    ''' </summary>
    Public Function ChilkatGLOB_Unlock_and_initialize() As Boolean

        If ChilKatGlob_Unlocked = True And Not IsNothing((ChilkatGlob)) Then Return True

        ChilKatGlob_Unlocked = False

        Try
            If Not IsNothing((ChilkatGlob)) Then
                ChilkatGlob.Dispose()
                ChilkatGlob = Nothing
            End If
        Catch ex As Exception

        End Try
        ChilkatGlob = New Chilkat.Global

        Dim success As Boolean
        success = ChilkatGlob.UnlockBundle("YOUR-CHILKAT-UNLOCK-CODE")
        If (success <> True) Then
            If Not IsNothing((Protokoll)) Then
                Protokoll.WriteErrorEntry("---Fehler beim Initialisieren des Chilkat Global Moduls: " & ChilkatGlob.LastErrorText)
            End If
            Return False
        End If
        ChilKatGlob_Unlocked = True
        Return True

    End Function

    ''' <summary>
    ''' Shuts the tunnel down in three steps: stop accepting, disconnect clients, close the tunnel.
    ''' Only if all three succeed is the object disposed and the field set to Nothing. The first
    ''' failing step returns its LastErrorText and leaves the object in place; an empty result means
    ''' success.
    ''' </summary>
    Public Function ChilkatSSHTunnel_Verbindung_Trennen() As String

        Dim success As Boolean
        ChilkatSSHTunnel_Verbindung_Trennen = ""
        If IsNothing((ChilKatSSHTunnel)) Then
            Exit Function
        End If
        Dim fastClose As Boolean = True

        ' Always stop accepting incoming connections before closing the tunnel.
        Try
            success = ChilKatSSHTunnel.StopAccepting(fastClose)

        Catch ex As Exception
            success = False
        End Try
        If (success <> True) Then
            Try
                ChilkatSSHTunnel_Verbindung_Trennen = ChilKatSSHTunnel.LastErrorText
            Catch ex As Exception
                ChilkatSSHTunnel_Verbindung_Trennen = ""
            End Try

            Exit Function
        End If

        ' Disconnect all currently connected clients.
        success = ChilKatSSHTunnel.DisconnectAllClients(False)
        If (success <> True) Then
            Try
                ChilkatSSHTunnel_Verbindung_Trennen = ChilKatSSHTunnel.LastErrorText
            Catch ex As Exception
                ChilkatSSHTunnel_Verbindung_Trennen = ""
            End Try
            Exit Function
        End If

        ' If a tunnel was established, close it.
        ' This also closes the connection to the remote SSH server.
        Try
            success = ChilKatSSHTunnel.CloseTunnel(fastClose)
        Catch ex As Exception
            success = False
        End Try

        If (success <> True) Then
            Try
                ChilkatSSHTunnel_Verbindung_Trennen = ChilKatSSHTunnel.LastErrorText
            Catch ex As Exception
                ChilkatSSHTunnel_Verbindung_Trennen = ""
            End Try
            Exit Function
        End If

        ' Setting the field to Nothing is what lets ChilkatSSHTunnel_Verbindung_Aufbauen create
        ' and unlock a fresh tunnel next time.
        ChilKatSSHTunnel.Dispose()
        ChilKatSSHTunnel = Nothing

    End Function

    ''' <summary>
    ''' Opens the SSH tunnel and returns an empty string on success or an error text. Steps: an
    ''' optional full disconnect, creating and unlocking the object if absent, and returning at once
    ''' if already connected. Then it connects with a 5 s timeout, authenticates by password, sets
    ''' the remote target and begins accepting on the local port. Known failure texts get a
    ''' timestamp and a German explanation, and the password is never written into them.
    ''' </summary>
    Public Function ChilkatSSHTunnel_Verbindung_Aufbauen(ByVal ResetVerbindung As Boolean,
                                                         ByVal SSHTunneldaten As Chilkat_SSHTunnel_Struktur) As String

        ChilkatSSHTunnel_Verbindung_Aufbauen = ""


        If ResetVerbindung Then
            If Not IsNothing((Protokoll)) Then
                Protokoll.WriteEntry("SSH Verbindung wird zunächst getrennt.", ProtokollTraceLevel.DetailErweitert)
            End If
            ChilkatSSHTunnel_Verbindung_Trennen()
        End If

        If IsNothing((ChilKatSSHTunnel)) Then
            ChilKatSSHTunnel = New Chilkat.SshTunnel
            Dim success As Boolean = ChilKatSSHTunnel.UnlockComponent("YOUR-CHILKAT-UNLOCK-CODE")
            If (success <> True) Then
                ChilkatSSHTunnel_Verbindung_Aufbauen = "Fehler beim Entsperren des Chilkat-Moduls: " & vbCrLf & ChilKatSSHTunnel.LastErrorText
                Exit Function
            End If

            If Not IsNothing((Protokoll)) Then
                Protokoll.WriteEntryProcedure("ChilkatSSH wurde erfolgreich entsperrt.", ProtokollTraceLevel.DetailErweitert)
            End If


        End If

        ' An existing connection is kept as it is, so changed values in SSHTunneldaten take effect
        ' only when ResetVerbindung is True.
        If ChilKatSSHTunnel.IsSshConnected = True Then

            ChilkatSSHTunnel_Verbindung_Aufbauen = ""
            Exit Function
        End If

        ' If not connected in a previous run, connect to the remote SSH server, authenticate, 
        ' open a tunnel port, and set the connection to accept new incoming connections.

        ' Connect to the SSH server...
        Try
            ChilKatSSHTunnel.ConnectTimeoutMs = 5000 ' 5000 Millisekunden = 5 Sekunden
        Catch ex As Exception

        End Try

        If Not IsNothing((Protokoll)) Then
            ' Verbose Chilkat logging is switched on only at the DetailErweitert level, so
            ' LastErrorText carries more detail for the messages below.
            If Protokoll_Protokollierstufe = ProtokollTraceLevel.DetailErweitert Then
                ChilKatSSHTunnel.VerboseLogging = True
                Protokoll.WriteEntryProcedure("Verbose Modus beim SSH Zugriff eingeschaltet", ProtokollTraceLevel.PositveMeldung)
            End If
        End If

        ' Both text checks test the raw error. If both phrases appear, the second message wraps
        ' the first.
        If (ChilKatSSHTunnel.Connect(SSHTunneldaten.SSHTunnelHost, SSHTunneldaten.SSHTunnelPort) <> True) Then
            ChilkatSSHTunnel_Verbindung_Aufbauen = ChilKatSSHTunnel.LastErrorText
            If ChilkatSSHTunnel_Verbindung_Aufbauen.Contains("Connection attempt failed") Then
                Meldung = Now.ToString & vbCrLf
                Meldung = Meldung & "Falsche SSH Tunnel-IP Adresse / falscher Host / falsche SSH Port-Nummer ??" & vbCrLf
                Meldung = Meldung & "SSH Hostadresse: " & SSHTunneldaten.SSHTunnelHost & vbCrLf
                Meldung = Meldung & "SSH Tunnelport: " & SSHTunneldaten.SSHTunnelPort & vbCrLf
                Meldung = Meldung & ChilkatSSHTunnel_Verbindung_Aufbauen
                ChilkatSSHTunnel_Verbindung_Aufbauen = Meldung
            End If
            If ChilkatSSHTunnel_Verbindung_Aufbauen.Contains("timeout waiting for connect") Then
                Meldung = Now.ToString & vbCrLf
                Meldung = Meldung & "SSH Tunnel Fehler !" & vbCrLf
                Meldung = Meldung & "Der Zielserver kann offensichtlich gar nicht erreicht werden." & vbCrLf
                Meldung = Meldung & "Host: " & SSHTunneldaten.SSHTunnelHost & vbCrLf & vbCrLf
                Meldung = Meldung & ChilkatSSHTunnel_Verbindung_Aufbauen
                ChilkatSSHTunnel_Verbindung_Aufbauen = Meldung

            End If
            Exit Function
        End If

        ' Authenticate...
        If (ChilKatSSHTunnel.AuthenticatePw(SSHTunneldaten.SSHTunnelUsername, SSHTunneldaten.SSHTunnelPassword) <> True) Then
            ChilkatSSHTunnel_Verbindung_Aufbauen = ChilKatSSHTunnel.LastErrorText
            If ChilkatSSHTunnel_Verbindung_Aufbauen.Contains("password error") Then
                Meldung = Now.ToString & vbCrLf
                Meldung = Meldung & "SSH Tunnel Fehler !" & vbCrLf
                Meldung = Meldung & "Benutzername oder Kennwort falsch!" & vbCrLf
                Meldung = Meldung & "Benutzername: " & SSHTunneldaten.SSHTunnelUsername & vbCrLf
                Meldung = Meldung & "Kennwort: <wird hier nicht angezeigt!>" & vbCrLf
                Meldung = Meldung & ChilkatSSHTunnel_Verbindung_Aufbauen
                ChilkatSSHTunnel_Verbindung_Aufbauen = Meldung

            End If

            Exit Function
        End If

        ' Create the tunnel... The remote port might be different.
        ChilKatSSHTunnel.DestPort = SSHTunneldaten.SSHTunnelRemotePort
        ' DestHostname and DestPort name the target as reached from the SSH server. Local clients
        ' connect to SSHTunnelLocalPort, which BeginAccepting opens.
        Try
            ChilKatSSHTunnel.DestHostname = SSHTunneldaten.SSHTunnelListenIP
        Catch ex As Exception

        End Try


        ' This failure comes after a successful login, so the message points at the listen address
        ' and the remote port. It adds a hint about the local port being in use when the error
        ' text says the background task could not start.
        If (ChilKatSSHTunnel.BeginAccepting(SSHTunneldaten.SSHTunnelLocalPort) <> True) Then
            ChilkatSSHTunnel_Verbindung_Aufbauen = Now.ToString & vbCrLf
            ChilkatSSHTunnel_Verbindung_Aufbauen = ChilkatSSHTunnel_Verbindung_Aufbauen & "Fehler beim Herstellen der SSH Tunnelverbindung." & vbCrLf
            ChilkatSSHTunnel_Verbindung_Aufbauen = ChilkatSSHTunnel_Verbindung_Aufbauen & "SSH Benutzername und SSH Kennwort - sollten passen - die Authentifizierung hat geklappt. Es scheitert an der ListenIP oder dem RemotePort." & vbCrLf
            ChilkatSSHTunnel_Verbindung_Aufbauen = ChilkatSSHTunnel_Verbindung_Aufbauen & "SSH Tunnel RemotePort: " & SSHTunneldaten.SSHTunnelRemotePort.ToString & vbCrLf
            ChilkatSSHTunnel_Verbindung_Aufbauen = ChilkatSSHTunnel_Verbindung_Aufbauen & "SSH Tunnel Listen IP:" & SSHTunneldaten.SSHTunnelListenIP & vbCrLf
            ChilkatSSHTunnel_Verbindung_Aufbauen = ChilkatSSHTunnel_Verbindung_Aufbauen & "SSH Benutzername: " & SSHTunneldaten.SSHTunnelUsername & vbCrLf
            ChilkatSSHTunnel_Verbindung_Aufbauen = ChilkatSSHTunnel_Verbindung_Aufbauen & "SSHKennwort: <wird hier nicht angezeigt!>" & vbCrLf

            If ChilKatSSHTunnel.LastErrorText.ToLower.Contains("failed to start the background") Then
                ChilkatSSHTunnel_Verbindung_Aufbauen = ChilkatSSHTunnel_Verbindung_Aufbauen & "Es scheint so, dass der lokal zu verwendene Port bereits in Verwendung ist!" & vbCrLf
            End If
            Try
                ChilkatSSHTunnel_Verbindung_Aufbauen = ChilkatSSHTunnel_Verbindung_Aufbauen & ChilKatSSHTunnel.LastErrorText
            Catch ex As Exception

            End Try


        End If

    End Function

    ''' <summary>
    ''' Same calculation as the FTP percent handler, applied to HTTP transfers. It reads the start
    ''' time set by ChilKatHTTP_OnHttpBeginReceive.
    ''' </summary>
    Private Sub ChilKatHTTP_OnPercentDone(ByVal sender As Object, ByVal args As PercentDoneEventArgs) _
           Handles ChilKatHTTP.OnPercentDone

        If FTPStatusAnzeigen = True Then


            Dim verstrichen As Long = 0

            If args.PercentDone > 0 And args.PercentDone < 100 Then

                Dim restlichezeit As Long

                Try


                    FrmChilkat.PBFortschritt.Value = args.PercentDone

                Catch ex As Exception

                End Try

                Try

                    verstrichen = ZeitdifferenzZweiUhrzeiten(Now, ChilkatFTP_Startzeit)
                Catch ex As Exception

                End Try

                Try

                    restlichezeit = CLng((100 * verstrichen) / args.PercentDone) - verstrichen

                    If restlichezeit = 0 Then
                        FrmChilkat.lblTimeLeft.Text = ""

                    Else
                        FrmChilkat.lblTimeLeft.Text = "verbleibende Zeit: " & restlichezeit.ToString & " s"
                    End If

                Catch ex As Exception

                End Try


            ElseIf args.PercentDone = 100 Then
                Try
                    FrmChilkat.PBFortschritt.Value = 100
                    FrmChilkat.lblTimeLeft.Text = "letzter Block wird übertragen..."
                Catch ex As Exception

                End Try
            Else
                Try
                    FrmChilkat.PBFortschritt.Value = 0
                    FrmChilkat.lblTimeLeft.Text = "Dauer wird berechnet..."
                Catch ex As Exception

                End Try


            End If
            Try
                FrmChilkat.Refresh()
            Catch ex As Exception

            End Try


        End If


    End Sub

    ''' <summary>
    ''' Opens the progress window for an HTTP download. It returns without touching the window when
    ''' the last error text mentions QuickGetStr or QuickDeleteStr, or when RedirectVerb is "GET".
    ''' Otherwise the set-up matches the FTP begin handlers, with a 160-pixel window.
    ''' </summary>
    Private Sub ChilKatHTTP_OnHttpBeginReceive(ByVal sender As Object, ByVal args As System.EventArgs) _
           Handles ChilKatHTTP.OnHttpBeginReceive
        ' Das funktioniert beim normalen Downloadvorgang per FTP immer, beim QuickgetStr aber nicht.
        If CType(sender, Chilkat.Http).LastErrorText.Contains("QuickGetStr") Then Exit Sub
        If CType(sender, Chilkat.Http).LastErrorText.Contains("QuickDeleteStr") Then Exit Sub

        If CType(sender, Chilkat.Http).RedirectVerb = "GET" Then Exit Sub

        If Not IsNothing((Protokoll)) Then
            Protokoll.WriteEntry("---Chilkat HTTP Receive: " & args.ToString, ProtokollTraceLevel.DetailErweitert)
        End If

        ' NUR ZU DEBUG ZWECKEN DAS UNTERDRÜCKEN DES FORMULARS ABSCHALTEN
        If FTPStatusAnzeigen = False Then
            Try
                If FrmChilkat.Visible Then
                    FrmChilkat.Visible = False
                    FrmChilkat.Hide()
                    FrmChilkat.Close()
                End If

            Catch ex As Exception

            End Try

            Exit Sub
        End If
        ChilkatFTP_Startzeit = Now

        Try
            FrmChilkat.Show()
        Catch ex As Exception

        End Try

        Try
            FrmChilkat.FrmChilkatSetTopMost()

        Catch ex As Exception

        End Try

        If FrmChilkatLocationTop < 0 Or FrmChilkatLocationLeft < 0 Then
            Dim WorkingAreaWidth As Int32 = Screen.PrimaryScreen.WorkingArea.Width
            FrmChilkatLocationTop = CInt((Screen.PrimaryScreen.WorkingArea.Height / 2) - 65)
            FrmChilkatLocationLeft = WorkingAreaWidth - CInt((FrmChilkat.Width))
        End If

        Try

            If FrmChilkatLocationTop >= 0 Then
                FrmChilkat.Top = FrmChilkatLocationTop
            End If
            If FrmChilkatLocationLeft >= 0 Then
                FrmChilkat.Left = FrmChilkatLocationLeft
            End If

        Catch ex As Exception

        End Try
        Try

            FrmChilkat.lblDateiFortschritt.Text = ""

            ' The file progress label stays empty, so no byte totals appear.
            ' ChilKatHTTP_OnReceiveRate updates only the speed.
            FrmChilkat.Height = 160

        Catch ex As Exception

        End Try

        Try
            FrmChilkat.Text = "Download..."
            FrmChilkat.cmdAbbruch.Visible = False


        Catch ex As Exception

        End Try


        Try
            FrmChilkat.PBFortschritt.Visible = True
            FrmChilkat.Visible = True
            FrmChilkat.BringToFront()
            FrmChilkat.Refresh()
        Catch ex As Exception

        End Try


    End Sub


    ''' <summary>
    ''' Closes the window at the end of an HTTP receive, but only while FTPStatusAnzeigen is True.
    ''' </summary>
    Private Sub ChilKatHTTP_OnHttpEndReceive(ByVal sender As Object, ByVal args As StatusEventArgs) _
            Handles ChilKatHTTP.OnHttpEndReceive

        If FTPStatusAnzeigen = False Then
            Exit Sub
        End If

        Meldung = "---Chilkat: HTTP Download beendet"

        If Not IsNothing((Protokoll)) Then
            Protokoll.WriteEntry(Meldung, ProtokollTraceLevel.DetailErweitert)
        End If

        Try
            FrmChilkat.Visible = False

        Catch ex As Exception

        End Try

        Try
            FrmChilkat.Hide()
        Catch ex As Exception

        End Try

        Try
            FrmChilkat.Close()
        Catch ex As Exception

        End Try


    End Sub

    Private Sub ChilKatHTTP_OnReceiveRate(ByVal sender As Object, ByVal args As Chilkat.DataRateEventArgs) _
            Handles ChilKatHTTP.OnReceiveRate

        If FTPStatusAnzeigen = False Then Exit Sub



        Try
            FrmChilkat.lblSpeed.Text = BytesToKilobytes(args.BytesPerSec).ToString & " KB/s"
            FrmChilkat.Refresh()
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Returns at once whether the status window is on or off, so progress-info events show
    ''' nothing.
    ''' </summary>
    Private Sub ChilKatHTTP_OnProgressInfo(ByVal sender As Object, ByVal args As ProgressInfoEventArgs) _
           Handles ChilKatHTTP.OnProgressInfo
        If FTPStatusAnzeigen = False Then Exit Sub
    End Sub

    ''' <summary>
    ''' Loads the whole file into a BinData and returns its base64 text. If loading fails it returns
    ''' the literal "FEHLER", which callers compare against.
    ''' </summary>
    Public Function Chilkat_FileToBase64(ByVal Dateiname As String) As String
        Dim bin As New Chilkat.BinData
        Dim bOk As Boolean = bin.LoadFile(Dateiname)
        If bOk = False Then
            If Not IsNothing((Protokoll)) Then
                Protokoll.WriteErrorEntry("Chilkat_FileToBase64: Fehler beim Laden der Datei: " & Dateiname)
            End If
            Return "FEHLER"
        Else
            Chilkat_FileToBase64 = bin.GetEncoded("base64")
        End If
    End Function
    ''' <summary>
    ''' Decodes the base64 text into bytes and writes them to Zieldateiname. It returns True only
    ''' when WriteFile succeeds; otherwise the function keeps its default of False.
    ''' </summary>
    Public Function Chilkat_Base64ToFile(ByVal Base64String As String, ByVal Zieldateiname As String) As Boolean
        Dim bin As New Chilkat.BinData
        bin.AppendEncoded(Base64String, "base64")
        Dim bOk As Boolean = bin.WriteFile(Zieldateiname)
        If bOk = False Then
            If Not IsNothing((Protokoll)) Then
                Protokoll.WriteErrorEntry("Chilkat_Base64ToFile: Fehler beim Erstellen der Datei: " & Zieldateiname)
            End If
        Else
            Chilkat_Base64ToFile = True
        End If
    End Function

    ''' <summary>
    ''' Returns the MD5 digest of the string as hex: the 16-byte hash becomes 32 hex characters.
    ''' </summary>
    Public Function ChilkatCrypt_GetMD5(Passwordstring As String) As String
        Dim crypt As New Chilkat.Crypt2()
        crypt.HashAlgorithm = "md5"
        crypt.EncodingMode = "hex"
        Return crypt.HashStringENC(Passwordstring)

    End Function
End Module
