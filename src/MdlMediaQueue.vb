' Runs a queue stored in the Firebird table MEDIAQUEUE that moves images and documents from the
' source database into the online shop. MediaQueueInsert upserts rows into the queue. A one-second
' timer, started and stopped through MediaQueueStartTimer, counts pending rows and starts a fresh
' BackgroundWorker whenever rows exist and no run is active. DoWork takes one row at a time in
' PRIO, CHANGETIME order: it prepares the local file, creates or checks the shop media record over
' REST and MySQL, uploads the file, sets per-language alt and title texts, attaches the medium to
' its target entity and deletes the row, while failed rows get PRIO raised by 10 and come back
' later. Progress reports and the completion handler update the queue button on the main form and
' close the queue form once nothing is left, and the worker shares the FB_Tabellen connection with
' other code through the global FB_EXECUTE busy flag.
Imports System.ComponentModel
Imports FirebirdSql.Data.FirebirdClient
Module MdlMediaQueue
    ''' <summary>
    ''' Interval is set in MediaQueueStartTimer; each Tick decides whether a new worker run is
    ''' started.
    ''' </summary>
    Public WithEvents MediaQueueTimer As New Timer
    ''' <summary>
    ''' Declared WithEvents so the Handles clauses follow whatever instance is stored here; the Tick
    ''' handler puts a new BackgroundWorker here before every run, and the DoWork, ProgressChanged
    ''' and RunWorkerCompleted handlers attach to that new instance automatically.
    ''' </summary>
    Public WithEvents BGW_MediaQueueUpload As New System.ComponentModel.BackgroundWorker
    ''' <summary>
    ''' May be Nothing; every use checks it first or goes through FormIsVisible.
    ''' </summary>
    Public MediaQueueFormular As FrmMediaQueue

    ''' <summary>
    ''' Values for one queue row as passed to MediaQueueInsert; BPID, table and Bildnummer together
    ''' identify the row, because the upsert matches on exactly those three columns.
    ''' </summary>
    Public Structure MediaQueueInsertStrukt
        Dim BPTabelle As BPTabellenname_Auswahl
        Dim Bildnummer As Integer
        Dim BPID As Long
        ''' <summary>
        ''' Shop-side ID of the entity the uploaded medium is attached to; DoWork passes it to the
        ''' category, manufacturer, product or document calls.
        ''' </summary>
        Dim Zuweisen_zu_SWID As String
        ''' <summary>
        ''' Lower values are processed first because DoWork orders by PRIO; each failed attempt adds
        ''' 10.
        ''' </summary>
        Dim Prio As Integer
        ''' <summary>
        ''' DoWork recognises a "(blob)" prefix followed by the file name base, the word "kein", a
        ''' "link:" prefix, or for document uploads a full local path.
        ''' </summary>
        Dim Datei As String
        ''' <summary>
        ''' The literal text "NULL" leaves META_TITLE out of the statement, so an UPDATE OR INSERT
        ''' on an existing row does not touch the stored title.
        ''' </summary>
        Dim MetaTitle As String
        Dim MetaAltText As String
        Dim BPNr As String
        ''' <summary>
        ''' Stored as POS; DoWork passes it together with Bildnummer to the product assignment.
        ''' </summary>
        Dim Bildposition As Integer
    End Structure

    ''' <summary>
    ''' Builds and runs a Firebird UPDATE OR INSERT, so a second call for the same BPID, TABLENAME
    ''' and BILDNUMMER overwrites the existing row instead of adding one. Returns False and writes
    ''' an error entry when execution fails, True otherwise.
    ''' </summary>
    Public Function MediaQueueInsert(MediaQueueInsertWerte As MediaQueueInsertStrukt) As Boolean
        Dim Befehl As String = ""
        Dim objstopwatch As New Stopwatch
        Dim Befehli As String

        objstopwatch.Restart()
        Befehl = "Update or insert into MEDIAQUEUE ("
        Befehl += "BPNR,BILDNUMMER,BPID,DATEI,PRIO,POS,ZUWEISEN_ZU_SWID,"

        ' Metadata columns and their placeholders are added under the same conditions in both
        ' lists, which keeps column and value positions aligned; a value of "NULL" omits the
        ' column entirely.
        If MediaQueueInsertWerte.MetaTitle <> "NULL" Then Befehl += "META_TITLE,"
        If MediaQueueInsertWerte.MetaAltText <> "NULL" Then Befehl += "META_ALTTEXT,"
        Befehl += "TABLENAME"
        Befehl += " ) values ("
        Befehl += "@BPNR,@BILDNUMMER,@BPID,@DATEI,@PRIO,@POS,@ZUWEISEN_ZU_SWID,"

        If MediaQueueInsertWerte.MetaTitle <> "NULL" Then Befehl += "@META_TITLE,"
        If MediaQueueInsertWerte.MetaAltText <> "NULL" Then Befehl += "@META_ALTTEXT,"

        Befehl += "@TABLENAME"
        ' MATCHING names the key used to choose between update and insert; these three columns
        ' define what counts as the same queue item.
        Befehl += ") matching (BPID,TABLENAME,BILDNUMMER);"

        Dim Mediaqueueinsertbefehl As New FbCommand(Befehl, FB_Tabellen)

        Mediaqueueinsertbefehl.Parameters.AddWithValue("@BPNR", MediaQueueInsertWerte.BPNr)
        Mediaqueueinsertbefehl.Parameters.AddWithValue("@BILDNUMMER", MediaQueueInsertWerte.Bildnummer)
        Mediaqueueinsertbefehl.Parameters.AddWithValue("@BPID", MediaQueueInsertWerte.BPID)
        Mediaqueueinsertbefehl.Parameters.AddWithValue("@DATEI", MediaQueueInsertWerte.Datei)
        Mediaqueueinsertbefehl.Parameters.AddWithValue("@PRIO", MediaQueueInsertWerte.Prio)
        Mediaqueueinsertbefehl.Parameters.AddWithValue("@POS", MediaQueueInsertWerte.Bildposition)
        Mediaqueueinsertbefehl.Parameters.AddWithValue("@ZUWEISEN_ZU_SWID", MediaQueueInsertWerte.Zuweisen_zu_SWID)
        ' The metadata parameters are bound only when the text is neither "NULL" nor empty.
        If MediaQueueInsertWerte.MetaTitle <> "NULL" And MediaQueueInsertWerte.MetaTitle <> "" Then Mediaqueueinsertbefehl.Parameters.AddWithValue("@META_TITLE", MediaQueueInsertWerte.MetaTitle)
        If MediaQueueInsertWerte.MetaAltText <> "NULL" And MediaQueueInsertWerte.MetaAltText <> "" Then Mediaqueueinsertbefehl.Parameters.AddWithValue("@META_ALTTEXT", MediaQueueInsertWerte.MetaAltText)

        ' Maps the enum to the text stored in TABLENAME, which DoWork compares against the same
        ' literal strings; enum values not listed here bind no @TABLENAME parameter.
        Select Case MediaQueueInsertWerte.BPTabelle
            Case BPTabellenname_Auswahl.ADRESSEN : Mediaqueueinsertbefehl.Parameters.AddWithValue("@TABLENAME", "ADRESSEN")
            Case BPTabellenname_Auswahl.ARTIKEL : Mediaqueueinsertbefehl.Parameters.AddWithValue("@TABLENAME", "ARTIKEL")
            Case BPTabellenname_Auswahl.ARTIKELKATEGORIEN : Mediaqueueinsertbefehl.Parameters.AddWithValue("@TABLENAME", "ARTIKELKATEGORIEN")
            Case BPTabellenname_Auswahl.DOKUMENTE : Mediaqueueinsertbefehl.Parameters.AddWithValue("@TABLENAME", "DOKUMENTE")
            Case BPTabellenname_Auswahl.HERSTELLER : Mediaqueueinsertbefehl.Parameters.AddWithValue("@TABLENAME", "HERSTELLER")
        End Select

        FBEQWP = FBExecuteQueryWithParameter(Mediaqueueinsertbefehl)

        If FBEQWP.Result = False Then
            Befehli = "MediaQueueInsert :  " & FBEQWP.Message
            ' Logging is skipped when no protocol object exists; the function still returns False.
            If Not IsNothing(mdlAllgemein.Protokoll) Then mdlAllgemein.Protokoll.WriteErrorEntry(Befehli)
            MediaQueueInsert = False
            Exit Function
        Else
            Try
                Mediaqueueinsertbefehl.Dispose()
            Catch ex As Exception
            End Try
            MediaQueueInsert = True
        End If
    End Function

    ''' <summary>
    ''' Any argument other than "START", compared case-insensitively, stops the timer and asks a
    ''' running worker to cancel; the worker only notices this at its CancellationPending checks, so
    ''' the current step finishes first.
    ''' </summary>
    Public Sub MediaQueueStartTimer(Start_oder_Stop As String)
        If Start_oder_Stop.ToUpper = "START" Then
            ' The Tick handler returns at once while the worker is busy, so this interval only
            ' sets how soon a new run starts after the previous one ends.
            MediaQueueTimer.Interval = 1000
            MediaQueueTimer.Start()
        Else
            MediaQueueTimer.Interval = 1000
            MediaQueueTimer.Stop()
            If BGW_MediaQueueUpload.IsBusy Then BGW_MediaQueueUpload.CancelAsync()
        End If
    End Sub

    ''' <summary>
    ''' Counts all rows in MEDIAQUEUE and, as a side effect, reloads the queue form's grid when that
    ''' form exists and is visible, so every timer tick also refreshes the list.
    ''' </summary>
    Public Function MediaQueueGetRecordCount() As Integer
        MediaQueueGetRecordCount = FBGetRecordcount("MEDIAQUEUE", "", Nothing)
        If Not IsNothing(MediaQueueFormular) AndAlso FormIsVisible("frmmediaqueue") Then MediaQueueFormular.DataGridLoadData()
    End Function

    ''' <summary>
    ''' Polls once per tick: leaves a running worker alone, shows the pending count on the main
    ''' form's button, and either disables the button and closes the queue form when nothing is
    ''' pending or starts a new worker run.
    ''' </summary>
    Private Sub MediaQueueTimer_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles MediaQueueTimer.Tick
        Dim AnzahlDateien As Integer

        If Not IsNothing(BGW_MediaQueueUpload) Then
            Try
                ' A run in progress must not be restarted; RunWorkerAsync on a busy worker throws
                ' InvalidOperationException.
                If BGW_MediaQueueUpload.IsBusy Then Exit Sub
            Catch ex As Exception
                Exit Sub
            End Try

            AnzahlDateien = MediaQueueGetRecordCount()
            Try
                ' If the display form is not a FrmAbgleich or the button is unavailable, the cast
                ' throws and the tick ends before any worker is started.
                CType(AnzeigeFormular, FrmAbgleich).CmdMediaQueue.Text = "Uploaddateien:" & AnzahlDateien.ToString
            Catch ex As Exception
                Exit Sub
            End Try

            If AnzahlDateien = 0 Then
                '**************** Formular ausblenden - kein Download mehr im Gang
                If Not IsNothing(BGW_MediaQueueUpload) Then
                    If BGW_MediaQueueUpload.IsBusy Then BGW_MediaQueueUpload.CancelAsync()
                End If
                CType(AnzeigeFormular, FrmAbgleich).CmdMediaQueue.Enabled = False

                If Not IsNothing(MediaQueueFormular) Then
                    If MediaQueueFormular.Visible Then MediaQueueFormular.Close()
                End If
            Else
                '*************** Hintergrundprocess durchführen
                CType(AnzeigeFormular, FrmAbgleich).CmdMediaQueue.Enabled = True
                Try
                    ' A fresh worker per run; assigning it to the WithEvents field re-attaches the
                    ' Handles-based handlers, and progress and cancellation support must be
                    ' switched on before RunWorkerAsync.
                    BGW_MediaQueueUpload = New BackgroundWorker
                    BGW_MediaQueueUpload.WorkerReportsProgress = True
                    BGW_MediaQueueUpload.WorkerSupportsCancellation = True
                Catch ex As Exception

                End Try
                ' DoWork then runs on a thread-pool thread, while ProgressChanged and
                ' RunWorkerCompleted are raised back on the UI thread that started the run.
                BGW_MediaQueueUpload.RunWorkerAsync()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Processes queue rows one by one until the table is empty, steering each row by GoTo:
    ''' MediumEntfernen for items that must not be uploaded, doneImagerequestWrapper after a
    ''' successful or unneeded upload, MediumZuweisen to attach the medium, TempDateiLoeschen and
    ''' LokaleDateiLoeschen to clean up and delete the row, SchleifenEnde to raise PRIO by 10 for a
    ''' later retry, and SchleifenRaus to stop with result 50 after a read failure. Result 100 means
    ''' the table was found empty.
    ''' </summary>
    Private Sub BGW_MediaQueueUpload_DoWork(ByVal sender As Object, ByVal e As DoWorkEventArgs) Handles BGW_MediaQueueUpload.DoWork
        Dim MediaGroesse As Long = 0
        Dim Befehl As String
        Dim BPCancelFlag As Integer
        Dim Mediendatenbefehl As String
        Dim Message As String = ""
        Dim Erfolgsmeldung As String
        Dim Uploadversuche As Integer
        Dim PfadID As String = ""
        Dim neueMediendateiID As String
        Dim GenerierteDateiID As String
        ' Passed to the image extraction helper and replaced by its return value; it carries the
        ' settings in and the detected type and extension out.
        Dim Bildarray As BPBildstruktur = Nothing
        Dim Bildname As String = ""
        Dim Dateigroesse As Long
        Dim versuchsschleife As Integer = 0
        ' The sender is the worker that raised DoWork; it is used for progress reports and
        ' cancellation checks.
        Dim BackgroundWorker As BackgroundWorker = sender
        ' One structure reused for every progress report; each report sets Art and either
        ' Rekordanzahl or Meldung before sending.
        Dim Anzeigeinhalt As BGWProgress = Nothing
        Dim Rekordanzahl As Integer = 0
        Dim Id As Integer
        Dim BPID As Integer
        Dim Bildnummer As Integer
        Dim BPTabellenName As String
        Dim Zuweisen_zu_SWID As String
        Dim Datei As String
        Dim MetaAltText As String
        Dim MetaTitle As String
        Dim BPNr As String
        Dim Bildposition As Integer
        Dim BPNummer As String
        Dim FB_MediaQueueZeilenReader As FbDataReader = Nothing
        ' Reused payload dictionary for the REST update calls; cleared before each use.
        Dim detailh As New SortedDictionary(Of String, Object)
        Dim bi_hash As Hashtable
        Dim ti_hash As Hashtable

        Do
            ' Counting at the top of every pass feeds the progress display and gives the only
            ' normal exit: the loop ends when no rows remain.
            Rekordanzahl = FBGetRecordcount("MediaQUEUE", "", Nothing)
            Anzeigeinhalt.Rekordanzahl = Rekordanzahl
            Anzeigeinhalt.Art = BGWProgressArt.FORTSCHRITTSANZEIGE
            BackgroundWorker.ReportProgress(0, Anzeigeinhalt)
            If Rekordanzahl = 0 Then Exit Do

            ' Cancellation is checked only between steps, so a started REST call or upload always
            ' completes; a cancelled row stays in the queue for the next run.
            If BackgroundWorker.CancellationPending Then
                e.Cancel = True
                Exit Sub
            End If

            ' Picks the row with the lowest PRIO and, among equals, the oldest CHANGETIME; rows
            ' pushed back by SchleifenEnde therefore fall behind untouched rows.
            Befehl = "SELECT first 1 * from MediaQUEUE"

            Befehl += " ORDER BY"
            Befehl += " MediaQUEUE.PRIO, MediaQUEUE.CHANGETIME;"

            '******************** Auf Bearbeitung der Datenbank warten *****************
            BPCancelFlag = 0
            ' FB_EXECUTE serves as a busy flag around the shared FB_Tabellen connection. The loop
            ' waits up to 500 × 10 ms, about five seconds, for another user to clear it and then
            ' takes the flag regardless; it is cleared again once this read is finished.
            While FB_EXECUTE = True And BPCancelFlag < 500
                Threading.Thread.Sleep(10)
                BPCancelFlag += 1
            End While
            FB_EXECUTE = True

            '***************** Normaler Lesevorgang ***************
            BPCancelFlag = 0

            Dim FB_MediaQueueZeilenBefehl As New FbCommand(Befehl, FB_Tabellen)
            Try
                FB_MediaQueueZeilenReader = FB_MediaQueueZeilenBefehl.ExecuteReader
            Catch ex As Exception

            End Try

            ' Without a reader the whole run stops with result 50 through SchleifenRaus instead of
            ' retrying the row.
            If IsNothing(FB_MediaQueueZeilenReader) Then
                Try
                    FB_MediaQueueZeilenReader.Close()
                Catch ex As Exception

                End Try
                Try
                    FB_MediaQueueZeilenBefehl.Dispose()
                Catch ex As Exception

                End Try
                Message = "Es gab einen Fehler beim Versuch den ersten Datensatz aus der Tabelle MediaQueue zu ziehen.(ExecuteReader)"
                GoTo SchleifenRaus
            End If

            Try
                ' The count above was nonzero, so one row is expected; a Read failure also ends
                ' the whole run with result 50.
                FB_MediaQueueZeilenReader.Read()
            Catch ex As Exception
                Message = "Fehler bei MediaQueue_Zeilenreader: " & ex.Message
                mdlAllgemein.Protokoll.WriteEntryProcedure(Message, 999)
                Try
                    FB_MediaQueueZeilenReader.Close()
                Catch ex1 As Exception

                End Try
                Try
                    FB_MediaQueueZeilenBefehl.Dispose()
                Catch ex1 As Exception

                End Try
                Message = "Es gab einen Fehler beim Versuch den ersten Datensatz aus der Tabelle MediaQueue zu ziehen.(READ)"
                GoTo SchleifenRaus
            End Try

            ' Missing values fall back to defaults: 0 for the IDs, empty text for strings, and 1
            ' for BILDNUMMER and POS.
            Id = IntegerNotDBNull(FB_MediaQueueZeilenReader("ID"), 0)
            BPID = IntegerNotDBNull(FB_MediaQueueZeilenReader("BPID"), 0)
            BPTabellenName = StringNOTDBNull(FB_MediaQueueZeilenReader("TABLENAME"), "")
            Zuweisen_zu_SWID = StringNOTDBNull(FB_MediaQueueZeilenReader("ZUWEISEN_ZU_SWID"), "")
            Datei = StringNOTDBNull(FB_MediaQueueZeilenReader("DATEI"), "")
            Bildnummer = IntegerNotDBNull(FB_MediaQueueZeilenReader("BILDNUMMER"), 1)
            MetaAltText = StringNOTDBNull(FB_MediaQueueZeilenReader("META_ALTTEXT"), "")
            MetaTitle = StringNOTDBNull(FB_MediaQueueZeilenReader("META_TITLE"), "")
            ' BPNr becomes an info label of the form table:number; for example TABLENAME ARTIKEL,
            ' BPNR 4711 and Bildnummer 2 give "ARTIKEL:4711(2)", while image 1 gets no suffix.
            BPNr = BPTabellenName & ":" & StringNOTDBNull(FB_MediaQueueZeilenReader("BPNR"), "")
            Bildposition = IntegerNotDBNull(FB_MediaQueueZeilenReader("POS"), 1)
            BPNummer = StringNOTDBNull(FB_MediaQueueZeilenReader("BPNR"), "")

            If Bildnummer > 1 Then
                BPNr += "(" & Bildnummer.ToString & ")"
            End If

            ' Reader and command are closed before any REST or MySQL call, so the connection is
            ' not held during the slow upload work.
            Try
                FB_MediaQueueZeilenReader.Close()
            Catch ex As Exception
                mdlAllgemein.Protokoll.WriteEntryProcedure("Fehler bei FB_MediaQueueZeilenReader.close: " & ex.Message, 10)
            End Try
            Try
                FB_MediaQueueZeilenBefehl.Dispose()
            Catch ex As Exception
                mdlAllgemein.Protokoll.WriteEntryProcedure("Fehler bei FB_MediaQueueZeilenReader.dispose: " & ex.Message, 10)
            End Try

            ' Releases the busy flag taken above so other code can use the connection while this
            ' item is uploaded.
            FB_EXECUTE = False
            ' A zero ID, which is also the default for NULL, cannot be mapped to a shop ID; the
            ' row is pushed back through SchleifenEnde rather than removed.
            If BPID = 0 Then
                Message = "Hier stimmt was nicht - die Büro+ ID 0 kann es nicht geben!"
                mdlAllgemein.Protokoll.WriteEntryProcedure(Message, 999)
                GoTo SchleifenEnde
            End If

            Bildarray.SET_BPTAB_UND_NUMMER_ALS_INFO = BPNr
            PfadID = ""
            ' Each table branch derives PfadID, the hex media ID used in the shop, from the BPID,
            ' and resolves the file name into Bildname inside the TempOrdner_Artikel folder; items
            ' that should not be uploaded jump to MediumEntfernen.
            Select Case BPTabellenName
                Case "ARTIKEL"
                    ' Only product images pass the image number into the generated ID, so each
                    ' image slot of an article gets its own media ID; every other branch passes 1.
                    PfadID = MdlSCSWFlex6.GenerateIDfromBPID(BPTabellenname_Auswahl.ARTIKELBILD, BPID, IDCrypto, Bildnummer)
                    Dim Bildname_ohne_Endung As String = ""
                    ' A "(blob)" prefix means the image is held in the source database and is
                    ' first extracted into a temporary file.
                    If Datei.ToLower.StartsWith("(blob)") Then
                        Bildarray.SET_Bildnummer = Bildnummer
                        Bildarray.SET_MitGotoKeySuche = True
                        Bildarray.SET_Tabellenname = BPTabellenname_Auswahl.ARTIKEL
                        ' Mid is 1-based, so starting at 7 drops the six-character "(blob)"
                        ' prefix: "(blob)A100" yields "A100" before the name correction.
                        Bildname_ohne_Endung = Mid(Datei, 7)
                        Bildname_ohne_Endung = MdlShopware6Rest.Shopware6_BildnameKorrektur(Bildname_ohne_Endung)
                        Bildarray.SET_Speicherort_mit_Name_ohne_Endung = TempOrdner_Artikel & "\" & Bildname_ohne_Endung    'z. B. Artikelnummer
                        Bildarray.SET_IDFeld = ""
                        Bildarray.SET_BPID = BPID
                        Bildarray.SET_USEQUEUE = True
                        Message = "Es wird das Bild " & Bildarray.SET_Bildnummer.ToString & " aus büro+ vom Artikel mit der ID: " & Bildarray.SET_BPID & " in den Shop übertragen."
                        mdlAllgemein.Protokoll.WriteEntryProcedure(Message, 10)
                        ' The helper returns the updated structure, including the detected image
                        ' type and the file extension used below.
                        Bildarray = mdlBPKonstBilder.BPBild_extrahieren(Bildarray)
                        ' An empty image and the types icon, link, metafile or unknown are not
                        ' uploaded; MediumEntfernen removes any existing shop medium for this ID
                        ' and drops the queue row.
                        If Bildarray.GET_Bildtyp = BPBildType.EMPTY Then GoTo MediumEntfernen
                        If Bildarray.GET_Bildtyp = BPBildType.ICON Or Bildarray.GET_Bildtyp = BPBildType.LINK Or Bildarray.GET_Bildtyp = BPBildType.METAFILE Or Bildarray.GET_Bildtyp = BPBildType.UNKNOWN Then
                            Message = "Nicht zugelassener Bildtyp beim Artikel: (" & Bildarray.SET_IDFeld & ") - (" & Bildname_ohne_Endung & ")"
                            mdlAllgemein.Protokoll.WriteErrorEntry("MediaQueueUpload: " & Message)
                            GoTo MediumEntfernen
                        End If
                    End If
                    ' The text "kein" means the slot should have no image, so any medium already
                    ' stored under this ID is deleted and the row is dropped.
                    If Datei.ToLower = "kein" Then
                        mdlAllgemein.Protokoll.WriteEntry("Es soll kein Bild: " & Bildnummer.ToString & " beim Artikel mit der ID " & BPID.ToString & " übertragen werden.", 999)
                        GoTo MediumEntfernen
                    Else
                        If Datei.ToLower.StartsWith("link:") Then GoTo MediumEntfernen
                        ' Appends the extension only when it is missing: "A100" with extension
                        ' "jpg" gives "A100.jpg", while "A100.jpg" stays unchanged.
                        If Bildname_ohne_Endung.ToLower.EndsWith(Bildarray.GET_Endung.ToLower) = False Then
                            Bildname = Bildname_ohne_Endung & "." & Bildarray.GET_Endung
                        Else
                            Bildname = Bildname_ohne_Endung
                        End If
                    End If
                Case "ARTIKELKATEGORIEN"
                    Dim Bildname_ohne_Endung As String = ""
                    ' Categories always use image number 1, so a category has a single media ID.
                    PfadID = MdlSCSWFlex6.GenerateIDfromBPID(BPTabellenname_Auswahl.ARTIKELKATEGORIENBILD, BPID, IDCrypto, 1)
                    If Datei.ToLower.StartsWith("(blob)") Then
                        Bildarray.SET_Bildnummer = Bildnummer
                        Bildarray.SET_MitGotoKeySuche = True
                        Bildarray.SET_Tabellenname = BPTabellenname_Auswahl.ARTIKELKATEGORIEN
                        Bildname_ohne_Endung = Mid(Datei, 7)
                        Bildname_ohne_Endung = MdlShopware6Rest.Shopware6_BildnameKorrektur(Bildname_ohne_Endung)
                        Bildarray.SET_Speicherort_mit_Name_ohne_Endung = TempOrdner_Artikel & "\" & Bildname_ohne_Endung    'z. B. Artikelnummer
                        Bildarray.SET_IDFeld = ""
                        Bildarray.SET_BPID = BPID
                        Bildarray.SET_USEQUEUE = True
                        Message = "Es wird das Bild aus büro+ von der Artikelkategorie mit der ID: " & Bildarray.SET_BPID & " in den Shop übertragen."
                        mdlAllgemein.Protokoll.WriteEntryProcedure(Message, 10)
                        Bildarray = mdlBPKonstBilder.BPBild_extrahieren(Bildarray)
                        If Bildarray.GET_Bildtyp = BPBildType.EMPTY Then GoTo MediumEntfernen
                        If Bildarray.GET_Bildtyp = BPBildType.ICON Or Bildarray.GET_Bildtyp = BPBildType.LINK Or Bildarray.GET_Bildtyp = BPBildType.METAFILE Or Bildarray.GET_Bildtyp = BPBildType.UNKNOWN Then
                            Message = "Nicht zugelassener Bildtyp bei Artikelkategorie: (" & Bildarray.SET_IDFeld & ") - (" & Bildname_ohne_Endung & ")"
                            mdlAllgemein.Protokoll.WriteErrorEntry("MediaQueueUpload: " & Message)
                            GoTo MediumEntfernen
                        End If
                    End If
                    If Datei.ToLower = "kein" Then
                        mdlAllgemein.Protokoll.WriteEntry("Es soll kein Bild bei der Kategorie mit der ID " & BPID.ToString & " übertragen werden.", 999)
                        GoTo MediumEntfernen
                    Else
                        If Datei.ToLower.StartsWith("link:") Then GoTo MediumEntfernen
                        If Bildname_ohne_Endung.ToLower.EndsWith(Bildarray.GET_Endung.ToLower) = False Then
                            Bildname = Bildname_ohne_Endung & "." & Bildarray.GET_Endung
                        Else
                            Bildname = Bildname_ohne_Endung
                        End If
                    End If
                ' Manufacturers and addresses share one branch; only the ID kind differs, and
                ' extraction uses the ADRESSEN table setting for both.
                Case "HERSTELLER", "ADRESSEN"
                    Dim Bildname_ohne_Endung As String = ""
                    If BPTabellenName = "HERSTELLER" Then
                        PfadID = MdlSCSWFlex6.GenerateIDfromBPID(BPTabellenname_Auswahl.HERSTELLERBILD, BPID, IDCrypto, 1)
                    Else
                        PfadID = MdlSCSWFlex6.GenerateIDfromBPID(BPTabellenname_Auswahl.ADRESSEN, BPID, IDCrypto, 1)
                    End If
                    If Datei.ToLower.StartsWith("(blob)") Then
                        Bildarray.SET_Bildnummer = Bildnummer
                        Bildarray.SET_MitGotoKeySuche = True
                        Bildarray.SET_Tabellenname = BPTabellenname_Auswahl.ADRESSEN
                        Bildname_ohne_Endung = Mid(Datei, 7)
                        Bildname_ohne_Endung = MdlShopware6Rest.Shopware6_BildnameKorrektur(Bildname_ohne_Endung)
                        Bildarray.SET_Speicherort_mit_Name_ohne_Endung = TempOrdner_Artikel & "\" & Bildname_ohne_Endung    'z. B. Artikelnummer
                        Bildarray.SET_IDFeld = ""
                        Bildarray.SET_BPID = BPID
                        Bildarray.SET_USEQUEUE = True
                        Message = "Es wird das Bild aus büro+ von der Adresse mit der ID: " & Bildarray.SET_IDFeld & " in den Shop übertragen."
                        mdlAllgemein.Protokoll.WriteEntryProcedure(Message, 10)
                        Bildarray = mdlBPKonstBilder.BPBild_extrahieren(Bildarray)
                        If Bildarray.GET_Bildtyp = BPBildType.EMPTY Then GoTo MediumEntfernen
                        If Bildarray.GET_Bildtyp = BPBildType.ICON Or Bildarray.GET_Bildtyp = BPBildType.LINK Or Bildarray.GET_Bildtyp = BPBildType.METAFILE Or Bildarray.GET_Bildtyp = BPBildType.UNKNOWN Then
                            Message = "Nicht zugelassener Bildtyp bei Adresse: (" & Bildarray.SET_IDFeld & ") - (" & Bildname_ohne_Endung & ")"
                            mdlAllgemein.Protokoll.WriteErrorEntry("MediaQueueUpload: " & Message)
                            GoTo MediumEntfernen
                        End If
                    End If
                    If Datei.ToLower = "kein" Then
                        mdlAllgemein.Protokoll.WriteEntry("Es soll kein Bild bei der Adresse mit der ID " & BPID.ToString & " übertragen werden.", 999)
                        GoTo MediumEntfernen
                    Else
                        If Datei.ToLower.StartsWith("link:") Then GoTo MediumEntfernen
                        If Bildname_ohne_Endung.ToLower.EndsWith(Bildarray.GET_Endung.ToLower) = False Then
                            Bildname = Bildname_ohne_Endung & "." & Bildarray.GET_Endung
                        Else
                            Bildname = Bildname_ohne_Endung
                        End If
                    End If
                ' Document uploads carry a full local path in DATEI instead of a blob reference.
                Case "REDOKUPLOAD"
                    Dim Bildname_ohne_Endung As String = ""
                    PfadID = MdlSCSWFlex6.GenerateIDfromBPID(BPTabellenname_Auswahl.VORGANGARCHIV, BPID, IDCrypto, 1)
                    ' Sets the shared TempOrdner_Artikel to the document's folder so the later
                    ' folder & "\" & name paths resolve back to the document itself.
                    TempOrdner_Artikel = System.IO.Path.GetDirectoryName(Datei)

                    Bildname = System.IO.Path.GetFileName(Datei)

                    ' A missing document is not retried; LokaleDateiLoeschen deletes the queue
                    ' row.
                    If Not System.IO.File.Exists(Datei) Then
                        mdlAllgemein.Protokoll.WriteErrorEntry("Die lokale Mediendatei: " & Datei & " kann nicht gefunden werden. Es wird nicht weiter versucht diese hochzuladen.")
                        GoTo LokaleDateiLoeschen
                    Else
                        mdlAllgemein.Meldung = "Es wird das Dokument: " & Bildname & " als Vorgangbeleg aus büro+ in den Shop übertragen."
                        mdlAllgemein.Protokoll.WriteEntryProcedure(mdlAllgemein.Meldung, 10)
                    End If
                ' Unknown table names leave PfadID empty, so MediumEntfernen deletes nothing in
                ' the shop and only clears the row.
                Case Else
                    mdlAllgemein.Protokoll.WriteErrorEntry("MediaQUEUE_Upload - kann die Quelltabelle nicht erkennen: " & BPTabellenName)
                    GoTo MediumEntfernen
            End Select

            ' Checked again after the possibly slow extraction; cancelling here leaves the row in
            ' the queue.
            If BackgroundWorker.CancellationPending Then
                e.Cancel = True
                Exit Sub
            End If

            Uploadversuche = 0
            ' Repeats only when the upload helper answers "RESTART", at most four attempts in
            ' total; any other non-empty answer leaves the loop at once.
            Do
                ' The local size is compared with the size the shop database holds for this media
                ' ID to decide whether an upload is needed at all.
                Dateigroesse = FileLen(TempOrdner_Artikel & "\" & Bildname)
                ' Anything over one megabyte only logs a warning; the upload still goes ahead.
                If BytesToMegabytes(Dateigroesse) > 1 Then
                    Message = "ACHTUNG - die Datei ist sehr groß (" & BytesToMegabytes(Dateigroesse).ToString & " MB)"
                    mdlAllgemein.Protokoll.WriteEntryProcedure(Message, 999)
                End If

                ' PfadID is a hex string that unhex turns into the binary key; a size of 0 leads
                ' to creating a blank record below.
                Mediendatenbefehl = "Select media.file_size from media where media.id=unhex('" & PfadID & "');"
                Try
                    MediaGroesse = MySQLGetLongVALUE(Mediendatenbefehl)
                Catch ex As Exception
                    mdlAllgemein.Protokoll.WriteErrorEntry("Fehler beim Versuch diesen MySQL Befehl zu senden: " & Mediendatenbefehl & vbCrLf & ex.Message)
                End Try

                GenerierteDateiID = ""
                ' A size of 0 is treated as no file for this ID in the shop yet, so an empty media
                ' record is created first in the default folder for the table's kind; a missing
                ' folder key in MediaFolderIDsHash throws and becomes the "!" failure marker.
                If MediaGroesse = 0 Then
                    If BPTabellenName = "ARTIKELKATEGORIEN" Then
                        Try
                            mdlAllgemein.Protokoll.WriteEntry("MediaFolderID category:" & MediaFolderIDsHash("category").ToString, 10)
                            neueMediendateiID = MdlShopware6Rest_Media.Shopware6_Media_BlankoInsert(PfadID, MediaFolderIDsHash("category").ToString)
                        Catch ex As Exception
                            mdlAllgemein.Protokoll.WriteErrorEntry("Fehler - die MediaFolderID für category nicht vorhanden - d.h. es gibt keinen Medien-Ordner, der für Kategorien der Standardordner ist.")
                            neueMediendateiID = "!"
                        End Try
                    ElseIf BPTabellenName = "HERSTELLER" Then
                        Try
                            mdlAllgemein.Protokoll.WriteEntry("MediaFolderID product_manufacturer:" & MediaFolderIDsHash("product_manufacturer").ToString, 10)
                            neueMediendateiID = MdlShopware6Rest_Media.Shopware6_Media_BlankoInsert(PfadID, MediaFolderIDsHash("product_manufacturer").ToString)
                        Catch ex As Exception
                            mdlAllgemein.Protokoll.WriteErrorEntry("Fehler - die MediaFolderID für product_manufacturer nicht vorhanden - d.h. es gibt keinen Medien-Ordner, der für Hersteller der Standardordner ist.")
                            neueMediendateiID = "!"
                        End Try
                    ElseIf BPTabellenName = "ARTIKEL" Then
                        Try
                            mdlAllgemein.Protokoll.WriteEntry("MediaFolderID product:" & MediaFolderIDsHash("product").ToString, 10)
                            neueMediendateiID = MdlShopware6Rest_Media.Shopware6_Media_BlankoInsert(PfadID, MediaFolderIDsHash("product").ToString)
                        Catch ex As Exception
                            mdlAllgemein.Protokoll.WriteErrorEntry("Fehler - die MediaFolderID für product nicht vorhanden - d.h. es gibt keinen Medien-Ordner, der für Produkte der Standardordner ist.")
                            neueMediendateiID = "!"
                        End Try
                    ElseIf BPTabellenName = "REDOKUPLOAD" Then
                        Try
                            mdlAllgemein.Protokoll.WriteEntry("MediaFolderID ReDokUpload:" & MediaFolderIDsHash("document").ToString, 10)
                            ' Documents get a document shell for Zuweisen_zu_SWID instead of a
                            ' media record; its returned ID is kept in GenerierteDateiID for the
                            ' later file upload, and "BEREITSVORHANDEN" means it already exists,
                            ' so the local file and queue row are removed.
                            neueMediendateiID = MdlShopware6Rest_Media.Shopware6_Document_BlankoInsert(Zuweisen_zu_SWID, BPNummer, MetaTitle)
                        Catch ex As Exception
                            mdlAllgemein.Protokoll.WriteErrorEntry("Fehler - die MediaFolderID für Rechnungsdokumenteupload ist nicht vorhanden.")
                            neueMediendateiID = "!"
                        End Try
                        If neueMediendateiID = "BEREITSVORHANDEN" Then
                            mdlAllgemein.Protokoll.WriteEntry("Die Datei: " & Datei & " ist schon im Shop und kann nicht erneut hochgeladen werden.", 999)
                            GoTo LokaleDateiLoeschen
                        ElseIf neueMediendateiID <> "" And neueMediendateiID <> "!" Then
                            GenerierteDateiID = neueMediendateiID
                        End If
                    Else
                        mdlAllgemein.Protokoll.WriteErrorEntry("MediaQueue Tabellenname: HIER STIMMT WAS NICHT - UNBEKANNTE TABELLE: " & BPTabellenName)
                        neueMediendateiID = "!"
                    End If
                    If BPTabellenName = "REDOKUPLOAD" Then
                        If GenerierteDateiID <> "" Then
                            mdlAllgemein.Protokoll.WriteEntry("Ein Dokument Dummygerüst wurde angelegt.", 999)
                        Else
                            mdlAllgemein.Protokoll.WriteEntry("Ein Dokument Dummygerüst konnte nicht angelegt werden.", 10)
                        End If
                    Else
                        mdlAllgemein.Protokoll.WriteEntry("Das Blankogerüst wurde angelegt.", 10)
                    End If
                    ' Failing to create the record pushes the row back through SchleifenEnde
                    ' instead of discarding it.
                    If neueMediendateiID = "!" Then
                        '********* Hier gab es einen Zugriffsfehler - Überspringen - Nach Abarbeiten der Schleife später nochmals ran!
                        If BPTabellenName = "REDOKUPLOAD" Then
                            mdlAllgemein.Meldung = "Dokument: " & PfadID.ToString & ": Beim Hochladen des Dokuments:" & TempOrdner_Artikel & "\" & Bildname & " ist ein Fehler aufgetreten - die nächste Medien-Datei wird bearbeitet!"
                        Else
                            mdlAllgemein.Meldung = "Medium: " & PfadID.ToString & ": Beim Anlegen eines leeren Grundgerüstes für eine neuen Medien-Datei:" & TempOrdner_Artikel & "\" & Bildname & " ist ein Fehler aufgetreten - die nächste Medien-Datei wird bearbeitet!"
                        End If
                        mdlAllgemein.Protokoll.WriteErrorEntry(mdlAllgemein.Meldung)

                        Anzeigeinhalt.Art = BGWProgressArt.FEHLER
                        Anzeigeinhalt.Meldung = "Med " & PfadID.ToString & " neu anlegen Fehler -> Protokoll!"
                        BackgroundWorker.ReportProgress(0, Anzeigeinhalt)

                        GoTo SchleifenEnde
                    End If

                Else
                    mdlAllgemein.Protokoll.WriteEntry("Datei schon vorhanden: Mediengröße ist nicht 0", 10)

                    ' An existing file of exactly the local size counts as already uploaded, and
                    ' only the metadata and assignment steps run; a different size leads to a new
                    ' upload under the same ID.
                    If MediaGroesse = Dateigroesse Then
                        mdlAllgemein.Meldung = "Bild / Dokument laut Shopware Datenbank bereits in gleicher Größe vorhanden - nicht neu hochladen!"
                        mdlAllgemein.Protokoll.WriteEntryProcedure(mdlAllgemein.Meldung, 999)
                        GoTo doneImagerequestWrapper
                    End If
                End If

                ' Documents are uploaded in the assignment step, not here.
                If BPTabellenName = "REDOKUPLOAD" Then GoTo MediumZuweisen

                ' An empty answer means success, "RESTART" asks for another attempt and "DOPPELT"
                ' reports a name clash; any other text counts as failure.
                Erfolgsmeldung = MdlShopware6Rest_Media.Shopware6_Media_Upload(TempOrdner_Artikel & "\" & Bildname, PfadID)
                mdlAllgemein.Protokoll.WriteEntry("Die Datei wurde mit Shopware6_Media_Upload hochgeladen", 10)

                If Erfolgsmeldung = "" Then
                    GoTo doneImagerequestWrapper
                ElseIf Erfolgsmeldung = "RESTART" Then
                    Uploadversuche += 1
                Else
                    Exit Do
                End If
            Loop Until Uploadversuche >= 4
            ' Reached after a failed upload or after four "RESTART" answers.
            If Erfolgsmeldung = "DOPPELT" Then
                mdlAllgemein.Meldung = "Medium: " & PfadID.ToString & ": Beim Hochladen des Mediums aus Datei: " & TempOrdner_Artikel & "\" & Bildname & " ist ein Fehler aufgetreten - die Mediendatei existiert bereits." & vbCrLf
                mdlAllgemein.Meldung &= "Achten Sie darauf, dass die Dateinamen der unterschiedlichen Artikel sich voneinander unterscheiden !"
                mdlAllgemein.Protokoll.WriteErrorEntry(mdlAllgemein.Meldung)

                Anzeigeinhalt.Meldung = "Med " & PfadID.ToString & " Upload Fehler (DOPPELTER NAME !)-> Protokoll!"

                ' Firebird's || appends "_1" to DATEI so the next attempt uses another file name:
                ' "(blob)A100" becomes "(blob)A100_1", which gives the file "A100_1.jpg".
                Befehl = "update MediaQueue set Datei = Datei || '_1' where ID=" & Id.ToString & ";"

                FBExecuteSQLNonQuery(Befehl, Nothing, "")

                mdlAllgemein.Protokoll.WriteEntry("Dateiname wurde angepasst - klappt beim nächsten mal.", 999)
            Else
                mdlAllgemein.Meldung = "Medium: " & PfadID.ToString & ": Beim Hochladen des Mediums aus Datei: " & TempOrdner_Artikel & "\" & Bildname & " ist ein Fehler aufgetreten - die nächste Medien-Datei wird bearbeitet!"
                mdlAllgemein.Protokoll.WriteErrorEntry(mdlAllgemein.Meldung)

                Anzeigeinhalt.Meldung = "Med " & PfadID.ToString & " Upload Fehler -> Protokoll!"
            End If

            Anzeigeinhalt.Art = BGWProgressArt.FEHLER
            ' After reporting the failure, the media record for this ID is deleted so the retry
            ' finds a size of 0 and creates a fresh record.
            BackgroundWorker.ReportProgress(0, Anzeigeinhalt)

            '********** Dummy Medieneitrag wieder löschen
            If MdlShopware6Rest_Media.Shopware6_Media_Delete(PfadID) <> "!" Then
                Message = "Ein Datensatz wurde in der Medientabelle angelegt - die Mediendatei konnte aber nicht hochgeladen werden. Der Datensatz wurde wieder gelöscht und für den späteren Neuvesuch nach hinten gestellt."
                mdlAllgemein.Protokoll.WriteEntry(Message, 999)
            End If

            GoTo SchleifenEnde

' Per-language alt and title texts are applied to the medium from here on, for uploaded files and
' for files whose size already matched.
doneImagerequestWrapper:
            '********************* Alternativ-Text bearbeiten *******************

            bi_hash = New Hashtable
            ti_hash = New Hashtable

            Try
                ' Collapses "@@@" to a single "@" before the text is split into language entries.
                MetaAltText = MetaAltText.Replace("@@@", "@")
            Catch ex As Exception
                MetaAltText = ""
            End Try
            ' Only text containing ":" is split by String2Hash with ":" and "@" as separators; the
            ' keys are then looked up by shop language ID, so text without that form is not
            ' applied at all.
            If MetaAltText.Contains(":") Then
                Try
                    bi_hash = String2Hash(MetaAltText, ":"c, "@"c, False)
                Catch ex As Exception

                End Try
            End If

            '********************* Dateititel bearbeiten *************************

            Try
                MetaTitle = MetaTitle.Replace("@@@", "@")
            Catch ex As Exception
                MetaTitle = ""
            End Try
            If MetaTitle.Contains(":") Then
                Try
                    ti_hash = String2Hash(MetaTitle, ":"c, "@"c, False)
                Catch ex As Exception

                End Try

            End If

            ' With neither hash filled, no metadata update is sent.
            If bi_hash.Count = 0 And ti_hash.Count = 0 Then
            Else
                ' For each shop language an update is sent only when that language has an alt or
                ' title entry; one failed update pushes the whole row back through SchleifenEnde.
                For Each ShopSpracheID In ShopSprachenIDListe
                    detailh.Clear()
                    If bi_hash.ContainsKey(ShopSpracheID) Then
                        detailh.Add("alt", bi_hash(ShopSpracheID))
                    End If
                    If ti_hash.ContainsKey(ShopSpracheID) Then
                        detailh.Add("title", ti_hash(ShopSpracheID))
                    End If
                    If detailh.Count > 0 AndAlso MdlShopware6Rest_Media.Shopware6_Media_Update(PfadID, ShopSpracheID, detailh) = "!" Then
                        mdlAllgemein.Meldung = "Medium: " & PfadID.ToString & ": Beim Setzen der Metainformationen des Mediums aus Datei: " & TempOrdner_Artikel & "\" & Bildname & " ist ein Fehler aufgetreten - die nächste Medien-Datei wird bearbeitet!"
                        mdlAllgemein.Protokoll.WriteErrorEntry(mdlAllgemein.Meldung)

                        Anzeigeinhalt.Art = BGWProgressArt.FEHLER
                        Anzeigeinhalt.Meldung = "Med " & PfadID.ToString & " Upload Fehler -> Protokoll!"
                        BackgroundWorker.ReportProgress(0, Anzeigeinhalt)

                        GoTo SchleifenEnde
                    End If

                Next
            End If

' Attaches the medium to its target entity in the main language and then cleans up; a failed
' assignment is logged, but the row is still removed afterwards and is therefore not retried.
MediumZuweisen:
            If BackgroundWorker.CancellationPending Then
                e.Cancel = True
                Exit Sub
            End If

            '********** Und nun die Datei den Artikeln, Kategorien, Hersteller und Adressen zuweisen
            Message = ""
            detailh.Clear()
            ' The payload is just the media ID to link.
            detailh.Add("mediaId", PfadID)
            Select Case BPTabellenName
                Case "ARTIKELKATEGORIEN"
                    Try
                        Erfolgsmeldung = MdlShopware6Rest_Category.Shopware6_Media2Category_Update(Zuweisen_zu_SWID, HauptspracheID, detailh)
                    Catch ex As Exception
                        Erfolgsmeldung = "!"
                        mdlAllgemein.Protokoll.WriteErrorEntry("Fehler bei Kategorie: Shopware6_Media2Category_Update: " & ex.Message)
                    End Try
                    If Erfolgsmeldung = "!" Then
                        Message = "Das Medium konnte angelegt werden - aber beim Zuweisen zur Kategorie gab es einen Fehler."
                        mdlAllgemein.Protokoll.WriteEntry(Message, 999)
                    End If
                Case "HERSTELLER"
                    Try
                        Erfolgsmeldung = MdlShopware6Rest_Manufacturer.Shopware6_Media2ProductManufacturer_Update(Zuweisen_zu_SWID, HauptspracheID, detailh)
                    Catch ex As Exception
                        Erfolgsmeldung = "!"
                        mdlAllgemein.Protokoll.WriteErrorEntry("Fehler bei HERSTELLER: Shopware6_Media2ProductManufacturer_Update: " & ex.Message)
                    End Try
                    If Erfolgsmeldung = "!" Then
                        Message = "Das Medium konnte angelegt werden - aber beim Zuweisen zum Hersteller gab es einen Fehler."
                        mdlAllgemein.Protokoll.WriteEntry(Message, 999)
                    End If
                Case "ARTIKEL"
                    Try
                        ' Products also get the image number and position so the medium lands in
                        ' the intended slot.
                        Erfolgsmeldung = MdlShopware6Rest_Product.Shopware6_Media2Product_Update(Zuweisen_zu_SWID, HauptspracheID, detailh, Bildnummer, Bildposition)
                    Catch ex As Exception
                        mdlAllgemein.Protokoll.WriteErrorEntry("Fehler bei Artikel: Shopware6_Media2Product_Update: " & ex.Message)
                        Erfolgsmeldung = "!"
                    End Try
                    If Erfolgsmeldung = "!" Then
                        Message = "Das Medium konnte angelegt werden - aber beim Zuweisen zum Produkt gab es einen Fehler."
                        mdlAllgemein.Protokoll.WriteEntry(Message, 999)
                    End If
                Case "REDOKUPLOAD"
                    Try
                        ' Uploads the document file into the shell created earlier; on success the
                        ' shop's document row is flagged as sent directly in MySQL.
                        Erfolgsmeldung = MdlShopware6Rest_Media.Shopware6_Document_Upload(Datei, GenerierteDateiID)
                    Catch ex As Exception
                        mdlAllgemein.Protokoll.WriteErrorEntry("Fehler bei Artikel: Shopware6_Media2Order_Update: " & ex.Message)
                        Erfolgsmeldung = "!"
                    End Try
                    If Erfolgsmeldung = "" Then
                        Mediendatenbefehl = "update document set sent=1 where document.id=unhex('" & GenerierteDateiID & "');"
                        MySQLExecuteSQLNonQuery(Mediendatenbefehl, False)
                    End If
                    Erfolgsmeldung = ""
                    If Erfolgsmeldung = "!" Then
                        Message = "Das Medium konnte angelegt werden - aber beim Zuweisen zur Bestellung gab es einen Fehler."
                        mdlAllgemein.Protokoll.WriteEntry(Message, 999)
                        GoTo SchleifenEnde
                    End If
                    ' Documents skip the temp cleanup; their source file is deleted in
                    ' LokaleDateiLoeschen.
                    GoTo LokaleDateiLoeschen
                Case Else
                    Erfolgsmeldung = ""
            End Select

' Also reached from MediumEntfernen, so skipped items remove their temporary file too.
TempDateiLoeschen:
            If BackgroundWorker.CancellationPending Then
                e.Cancel = True
                Exit Sub
            End If

            '************* Datei aus Temp Media Ordner löschen
            versuchsschleife = 0
            ' Up to ten attempts, since a freshly written or just-uploaded file can still be
            ' locked; from the second failure on it waits 100 ms between tries.
            Do While System.IO.File.Exists(TempOrdner_Artikel & "\" & Bildname) = True And versuchsschleife < 10
                Try
                    System.IO.File.Delete(TempOrdner_Artikel & "\" & Bildname)
                Catch ex As Exception
                    versuchsschleife += 1
                    If versuchsschleife > 1 Then Threading.Thread.Sleep(100)
                    Continue Do
                End Try
                Exit Do
            Loop

            ' After nine or more failures a leftover file is only logged; the queue row is still
            ' deleted.
            If versuchsschleife >= 9 Then
                Try
                    If System.IO.File.Exists(TempOrdner_Artikel & "\" & Bildname) = True Then
                        Message = "Die temporäre Datei: " & TempOrdner_Artikel & "\" & Bildname & " konnte nicht gelöscht werden."
                        mdlAllgemein.Protokoll.WriteErrorEntry("MediaQueue_Upload: " & Message)
                    End If
                Catch ex As Exception
                    Message = "Die temporäre Datei: " & TempOrdner_Artikel & "\" & Bildname & " konnte nicht gelöscht werden:" & ex.Message
                    mdlAllgemein.Protokoll.WriteErrorEntry("MediaQueue_Upload: " & Message)
                End Try
            End If

' Reached after success, after skipping and for documents; from here the row leaves the queue for
' good.
LokaleDateiLoeschen:
            '*************** Aufbereitete Datei löschen
            If BPTabellenName = "REDOKUPLOAD" Then
                If System.IO.File.Exists(Datei) Then
                    Try
                        System.IO.File.Delete(Datei)
                    Catch ex As Exception
                        mdlAllgemein.Protokoll.WriteErrorEntry("Es sollte versucht werden die Datei lokal zu löschen: " & Datei & " klappte aber nicht. Aus der Medienwarteschlange wird sie nun entfernt." & ex.Message)
                    End Try
                End If
            End If

            '**************** Erfolgreichen Durchlauf aus der MediaQUEUE Tabelle löschen
            Befehl = "Delete from MediaQueue where ID=" & Id.ToString & ";"

            FBExecuteSQLNonQuery(Befehl, Nothing, "")

            ' Keeps the queue form's cached table in step by deleting the row with the same ID and
            ' accepting changes, so it disappears without a reload; DataTableCollection lookups
            ' ignore case, so both spellings address the same table.
            If Not IsNothing(FBDataset.Tables("MediaQueueanzeige")) Then
                Dim indeX As Integer = 0
                For Each Zeile As DataRow In FBDataset.Tables("MediaQueueanzeige").Rows
                    Try
                        If CInt(Zeile("id")) = Id Then
                            FBDataset.Tables("MediaQUEUEAnzeige").Rows(indeX).Delete()
                            Exit For
                        End If
                    Catch ex As Exception

                    End Try
                    indeX += 1
                Next
                Try
                    FBDataset.Tables("MediaQUEUEAnzeige").AcceptChanges()
                Catch ex As Exception

                End Try
            End If

            If BackgroundWorker.CancellationPending Then
                e.Cancel = True
                Exit Sub
            End If

            ' Processed rows go straight to the next pass; the labels below are reached only by
            ' GoTo.
            Continue Do

MediumEntfernen:
            If BackgroundWorker.CancellationPending Then
                e.Cancel = True
                Exit Sub
            End If
            ' Only a 32-character PfadID, 16 bytes in hex, identifies a shop medium; when deletion
            ' fails the row is retried later instead of being dropped.
            If PfadID.Length = 32 AndAlso MdlShopware6Rest_Media.Shopware6_Media_Delete(PfadID) = "!" Then
                Message = "Beim Versuch ein Medium zu löschen gab es einen Fehler - der Versuch wird später wiederholt."
                mdlAllgemein.Protokoll.WriteEntry(Message, 999)
                GoTo SchleifenEnde
            End If
            GoTo TempDateiLoeschen

' Pushes the row back by 10: PRIO 0 becomes 10, so rows with lower PRIO are taken first. The loop
' then starts the next pass and keeps cycling until the table is empty, a read fails or the run is
' cancelled.
SchleifenEnde:
            Befehl = "update MediaQueue set prio = prio + 10 where ID=" & Id & ";"
            FBExecuteSQLNonQuery(Befehl, Nothing, "")
            mdlAllgemein.Protokoll.WriteEntryProcedure("Fehler beim Übertragen eine Media Datensatzes - der Datensatz wird zurückgestellt.", 999)
        Loop
        ' Normal end: the table was empty at the top of a pass.
        FB_EXECUTE = False
        e.Result = 100
        Exit Sub
' Read failures end the run with 50, which RunWorkerCompleted reports as an error.
SchleifenRaus:
        If Message <> "" Then
            If Not IsNothing(mdlAllgemein.Protokoll) Then mdlAllgemein.Protokoll.WriteEntryProcedure(Message, 999)
        End If
        FB_EXECUTE = False
        e.Result = 50
    End Sub

    ''' <summary>
    ''' Runs on the UI thread, so the button can be changed directly. Only FORTSCHRITTSANZEIGE
    ''' reports are shown; FEHLER reports carry their text in Meldung but are not displayed here,
    ''' and any cast or control failure is swallowed.
    ''' </summary>
    Private Sub BGW_MediaQueueUpload_ProgressChanged(ByVal sender As Object, ByVal e As System.ComponentModel.ProgressChangedEventArgs) Handles BGW_MediaQueueUpload.ProgressChanged
        Dim myBGWProgress As BGWProgress

        Try
            myBGWProgress = CType(e.UserState, BGWProgress)
        Catch ex As Exception
        End Try

        Try
            Select Case myBGWProgress.Art
                Case BGWProgressArt.FORTSCHRITTSANZEIGE
                    CType(AnzeigeFormular, FrmAbgleich).CmdMediaQueue.Text = "Uploaddateien:" & myBGWProgress.Rekordanzahl.ToString
                    ' Zero pending rows give a green, disabled button and close the queue form;
                    ' otherwise the button is aquamarine and enabled.
                    If myBGWProgress.Rekordanzahl = 0 Then
                        CType(AnzeigeFormular, FrmAbgleich).CmdMediaQueue.BackColor = Color.LightGreen
                        '**************** Formular ausblenden - kein Download mehr im Gang
                        CType(AnzeigeFormular, FrmAbgleich).CmdMediaQueue.Enabled = False

                        If Not IsNothing(MediaQueueFormular) Then
                            If MediaQueueFormular.Visible Then MediaQueueFormular.Close()
                        End If
                    Else
                        CType(AnzeigeFormular, FrmAbgleich).CmdMediaQueue.BackColor = Color.Aquamarine
                        CType(AnzeigeFormular, FrmAbgleich).CmdMediaQueue.Enabled = True
                    End If
            End Select
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Reports the outcome of a run: an exception from DoWork or a result other than 100 shows an
    ''' error message box with a close time of 10, cancellation is only logged, and result 100
    ''' resets the button to zero pending and closes the queue form. The timer starts a new run on a
    ''' later tick if rows appear again.
    ''' </summary>
    Private Sub BGW_MediaQueueUpload_RunWorkerCompleted(ByVal sender As Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles BGW_MediaQueueUpload.RunWorkerCompleted
        If Not e.Error Is Nothing Then
            Meldung = "(1) Ein Fehler ist beim Abarbeiten der Media Warteschlange aufgetreten. Bitte wiederholen Sie den Vorgang mit PROTOKOLL und mailen das Protokoll zur Überprüfung an Allerex." & vbCrLf
            Meldung &= e.Error.Message
            mdlAllgemein.Protokoll.WriteErrorEntry("BGW_MediaQueueUpload_RunWorkerCompleted: " & Meldung)
            Try
                FrmMessageboxTimer.MessageboxCloseTime = 10
                FrmMessageboxTimer.Messageboxmeldung = Meldung
                FrmMessageboxTimer.MessageboxTitel = "FEHLER"
                FrmMessageboxTimer.Btn = FrmMessageboxTimer.ButtonEnum.OKButton
                FrmMessageboxTimer.Bild = FrmMessageboxTimer.BildEnum.Ausrufezeichen
                FrmMessageboxTimer.ShowDialog()
            Catch ex As Exception

            End Try

        ElseIf e.Cancelled Then
            mdlAllgemein.Protokoll.WriteEntry("BGW_MediaQUEUEUpload: ABBRUCH", 999)
        ElseIf CInt(e.Result) = 100 Then
            CType(AnzeigeFormular, FrmAbgleich).CmdMediaQueue.Text = "Uploaddateien:0"
            CType(AnzeigeFormular, FrmAbgleich).CmdMediaQueue.BackColor = Color.LightGreen
            '**************** Formular ausblenden - kein Download mehr im Gang
            CType(AnzeigeFormular, FrmAbgleich).CmdMediaQueue.Enabled = False

            ' Uses the form's default instance here rather than MediaQueueFormular.
            If Not IsNothing(FrmMediaQueue) Then
                If FrmMediaQueue.Visible Then FrmMediaQueue.Close()
            End If
        Else
            Meldung = "(2) Ein Fehler ist beim Abarbeiten der Media Warteschlange aufgetreten. Bitte wiederholen Sie den Vorgang mit PROTOKOLL und mailen das Protokoll zur Überprüfung an Allerex." & vbCrLf
            Try
                Meldung &= e.Error.Message
            Catch ex As Exception

            End Try
            mdlAllgemein.Protokoll.WriteErrorEntry("BGW_MediaQueueUpload_RunWorkerCompleted: " & Meldung)
            Try
                FrmMessageboxTimer.MessageboxCloseTime = 10
                FrmMessageboxTimer.Messageboxmeldung = Meldung
                FrmMessageboxTimer.MessageboxTitel = "FEHLER"
                FrmMessageboxTimer.Btn = FrmMessageboxTimer.ButtonEnum.OKButton
                FrmMessageboxTimer.Bild = FrmMessageboxTimer.BildEnum.Ausrufezeichen
                FrmMessageboxTimer.ShowDialog()
            Catch ex As Exception

            End Try
        End If
    End Sub

    ''' <summary>
    ''' Updates the queue form's preview image and progress bar, then reloads its grid; does nothing
    ''' while the form is not visible, and Prozent 100 or a missing image resets both.
    ''' </summary>
    Public Sub MediaQueueFormularupdate(Anzeigebild As Image, Prozent As Integer)
        If Not FormIsVisible("FrmMediaQueue") Then Exit Sub
        If Prozent = 100 Or IsNothing(Anzeigebild) Then
            MediaQueueFormular.PBoxVorschaubild.Image = Nothing
            MediaQueueFormular.PBarFortschritt.Value = 0
        Else
            ' The maximum only grows: Prozent 150 with a maximum of 100 raises it to 150; a value
            ' below the minimum still throws and is logged.
            If MediaQueueFormular.PBarFortschritt.Maximum < Prozent Then MediaQueueFormular.PBarFortschritt.Maximum = Prozent
            Try
                MediaQueueFormular.PBarFortschritt.Value = Prozent
            Catch ex As Exception
                mdlAllgemein.Protokoll.WriteEntry("Der Wert: " & Prozent.ToString & " sollte für die Progresbar vergeben werden. Fehler: " & ex.Message, 999)
            End Try

            Try
                MediaQueueFormular.PBoxVorschaubild.Image = Anzeigebild
            Catch ex As Exception

            End Try

        End If
        MediaQueueFormular.DataGridLoadData()
    End Sub

End Module
