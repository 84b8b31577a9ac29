' Runs the article upload worker's UI side and the order download sequence from the form. The
' progress and completion handlers turn BGWProgress reports into status grid entries, log lines
' and progress bar updates, and set BGWUP_Artikel_Status to its final state. The download click
' handler runs up to four workers one after another: address download, order positions, status
' upload and, if licensed and enabled, document upload. Each stage sets a shared status field to
' LAEUFT, starts its worker and pumps messages until the field leaves LAEUFT. The next stage
' starts only if that field is FERTIG and Abbruch_Angefordert_Counter is still zero.
Imports System.Data.SqlClient
Imports FirebirdSql.Data.FirebirdClient
Imports System.Web
Imports combit.ListLabel19.DataProviders
Imports System.ComponentModel

Partial Public Class FrmAbgleich
    Inherits Form

#Region "Artikelabgleich UP"

    ''' <summary>
    ''' Runs on the UI thread for each ReportProgress call. UserState must be a BGWProgress; any
    ''' other type makes CType throw, and Nothing makes the Select on A_Progress.Art fail.
    ''' </summary>
    Private Sub BGWUP_Artikel_ProgressChanged(sender As Object, e As System.ComponentModel.ProgressChangedEventArgs) Handles BGWUP_Artikel.ProgressChanged
        Dim A_Progress As BGWProgress = CType(e.UserState, BGWProgress)

        Dim StpW_neu As New Stopwatch
        StpW_neu.Restart()

        Select Case A_Progress.Art
            Case BGWProgressArt.FORTSCHRITTSANZEIGE
                ' The label and bar are made visible on the first progress report. Refresh
                ' repaints at once, so they show even while the UI thread is busy.
                If LblFortschritt.Visible = False Or PBarFortschritt.Visible = False Then
                    LblFortschritt.Visible = True
                    PBarFortschritt.Visible = True
                    Me.Refresh()
                End If

                ' Counter is clamped because a ProgressBar throws when Value exceeds Maximum.
                ' Example: Counter 105 with Rekordanzahl 100 shows "…100/100" and a full bar.
                If A_Progress.Rekordanzahl > 0 Then
                    If A_Progress.Counter > A_Progress.Rekordanzahl Then
                        A_Progress.Counter = A_Progress.Rekordanzahl
                    End If
                    LblFortschritt.Text = A_Progress.Labeltext & A_Progress.Counter & "/" & A_Progress.Rekordanzahl
                    PBarFortschritt.Maximum = A_Progress.Rekordanzahl
                    PBarFortschritt.Value = A_Progress.Counter
                Else
                    LblFortschritt.Text = A_Progress.Labeltext
                    PBarFortschritt.Maximum = 1
                    PBarFortschritt.Value = 1
                End If

                ' The upload queue count is read again on every progress report. When it reaches
                ' zero, the button is disabled and an open queue form is closed. When it is above
                ' zero, the button is enabled in pink.
                Dim AnzahlUploadDateien = MediaQueueGetRecordCount()
                CmdMediaQueue.Text = "Uploaddateien: " & AnzahlUploadDateien.ToString
                If AnzahlUploadDateien = 0 Then
                    CmdMediaQueue.BackColor = Color.LightGreen
                    CmdMediaQueue.Enabled = False
                    If Not IsNothing(FrmMediaQueue) Then
                        If FrmMediaQueue.Visible Then
                            FrmMediaQueue.Close()
                        End If
                    End If
                Else
                    CmdMediaQueue.BackColor = Color.LightPink
                    CmdMediaQueue.Enabled = True
                End If

            ' Neutral and yellow messages go to the grid and to the procedure log. FEHLER writes a
            ' red entry and an error log line but does not stop the worker.
            Case BGWProgressArt.DGVSTATUSMELDUNG
                Call Abgleich_DGVStatus_Eintragen_Ohne_Datatable(DGVStatustabelle.ARTIKEL, A_Progress.DGVStatusmeldung, Meldungsfarbe.neutral)
                Protokoll.WriteEntryProcedure(A_Progress.DGVStatusmeldung, 999)

            Case BGWProgressArt.DGVSTATUSMELDUNG_GELB
                Call Abgleich_DGVStatus_Eintragen_Ohne_Datatable(DGVStatustabelle.ARTIKEL, A_Progress.DGVStatusmeldung, Meldungsfarbe.gelb)
                Protokoll.WriteEntryProcedure(A_Progress.DGVStatusmeldung, 999)

            Case BGWProgressArt.FEHLER
                Call Abgleich_DGVStatus_Eintragen_Ohne_Datatable(DGVStatustabelle.ARTIKEL, A_Progress.Meldung, Meldungsfarbe.rot)
                Protokoll.WriteErrorEntry("BGWUP_Artikel:" & A_Progress.Meldung)

            ' The flag stays True while the modal timer dialog is open, and ShowDialog blocks the
            ' UI thread until the dialog closes. The log records the automatic Abbruch
            ' confirmation before the dialog appears. The flag is cleared only if ShowDialog
            ' returns normally, because any exception from setting up or showing the dialog is
            ' swallowed.
            Case BGWProgressArt.MESSAGEBOX
                BGWMessagebox_Is_Visible = True
                Call Abgleich_DGVStatus_Eintragen_Ohne_Datatable(DGVStatustabelle.ARTIKEL, A_Progress.Meldung, Meldungsfarbe.rot)
                Try
                    FrmMessageboxTimer.MessageboxCloseTime = AutoCloseMessageBoxTime
                    FrmMessageboxTimer.Messageboxmeldung = A_Progress.Meldung
                    FrmMessageboxTimer.MessageboxTitel = "FEHLER"
                    FrmMessageboxTimer.Btn = FrmMessageboxTimer.ButtonEnum.CancelButton
                    FrmMessageboxTimer.Bild = FrmMessageboxTimer.BildEnum.Abbruch
                    Protokoll.WriteErrorEntry(A_Progress.Meldung & " - automatische Bestätigung: Abbruch")
                    FrmMessageboxTimer.ShowDialog()
                    BGWMessagebox_Is_Visible = False
                Catch ex As Exception
                End Try

            ' HINWEISFORMULAR, like any Art value not listed, changes nothing in the UI here.
            Case BGWProgressArt.HINWEISFORMULAR

        End Select
    End Sub

    ''' <summary>
    ''' Sets BGWUP_Artikel_Status to FERTIG or ABBRUCH. CmdDownload_Click refuses to run while this
    ''' status is LAEUFT, so this handler is what lifts that block.
    ''' </summary>
    Private Sub BGWUP_Artikel_RunWorkerCompleted(sender As Object, e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles BGWUP_Artikel.RunWorkerCompleted
        LblFortschritt.Text = "Artikel bearbeitet."
        PBarFortschritt.Visible = False
        LblFortschritt.Visible = False
        Dim Meldung As String

        ' Error is checked first, then Cancelled, and only then Result. Reading
        ' RunWorkerCompletedEventArgs.Result throws when Error is set or the run was cancelled, so
        ' this order is required.
        If (e.Error IsNot Nothing) Then
            Meldung = "Ein Fehler ist bei UP_Artikel aufgetreten. " &
                "Bitte prüfen Sie das Protokoll und / oder mailen Sie es zur Überprüfung an Allerex."
            ' The grid gets only the short message. The log and the message box also get the
            ' exception message, stack trace, source and any inner exception.
            Call Abgleich_DGVStatus_Eintragen_Ohne_Datatable(DGVStatustabelle.ARTIKEL, Meldung, Meldungsfarbe.rot)

            Meldung = Meldung & vbCrLf
            Meldung = Meldung & "Message: " & e.Error.Message & vbCrLf
            Meldung = Meldung & "Stacktrace: " & e.Error.StackTrace.ToString & vbCrLf
            Meldung = Meldung & "Source: " & e.Error.Source & vbCrLf
            If Not IsNothing(e.Error.InnerException) Then
                Meldung = Meldung & "InnerException: " & e.Error.InnerException.ToString & vbCrLf
            End If
            Protokoll.WriteErrorEntry("BGWUP_Artikel_RunWorkerCompleted: " & Meldung)
            MessageBox.Show(Meldung, "FEHLER", MessageBoxButtons.OK, MessageBoxIcon.Error)
            BGWUP_Artikel_Status = BGW_Status.ABBRUCH
        ElseIf e.Cancelled Then
            Protokoll.WriteEntryProcedure("ABBRUCH", 999)
            BGWUP_Artikel_Status = BGW_Status.ABBRUCH
        Else
            ' Only a result of exactly 100 counts as success. A result of Nothing converts to 0,
            ' and any other value such as 50 takes the error branch with status ABBRUCH.
            If CInt(e.Result) = 100 Then
                Protokoll.WriteEntryProcedure("FERTIG", 999)
                Call Abgleich_DGVStatus_Eintragen_Ohne_Datatable(DGVStatustabelle.ARTIKEL, "Alle Artikel abgeglichen. -> Lagerprüfung", Meldungsfarbe.grün)
                BGWUP_Artikel_Status = BGW_Status.FERTIG
            Else
                Meldung = "Ein Fehler ist bei UP_Artikel aufgetreten. " &
                "Bitte prüfen Sie das Protokoll."
                Call Abgleich_DGVStatus_Eintragen_Ohne_Datatable(DGVStatustabelle.ARTIKEL, Meldung, Meldungsfarbe.rot)
                MessageBox.Show(Meldung, "FEHLER", MessageBoxButtons.OK, MessageBoxIcon.Error)
                BGWUP_Artikel_Status = BGW_Status.ABBRUCH
            End If
        End If
    End Sub
#End Region

#Region "Bestellungenabgleich"
    ''' <summary>
    ''' Starts the order download. The download button is disabled and the abort button enabled for
    ''' the whole run, and both exit labels at the end restore the buttons.
    ''' </summary>
    Private Sub CmdDownload_Click(sender As Object, e As System.EventArgs) Handles CmdDownload.Click
        Dim StpW_neu As New Stopwatch
        Dim Meldung As String
        ' This parameter is read once per click and only selects which start message the grid
        ' shows.
        Dim FrageAdresseinzelnoderdatum As Boolean = FBHashGetProgrammParameter("AdrSyncAll", FBProgramParameterType.BOOLEAN)
        Dim KennwortSynchroVorgabe As String, Kennwort As DialogResult
        Dim SyncZeitpunkt_Adr_DOWN_lastSuccessful As Date
        Dim VorgangDokUpload_Aktiv As Boolean

        CmdDownload.Enabled = False
        CmdDownloadAbbruch.Enabled = True
        CmdAdressdublette.Enabled = False

        ' No order download may run while any article-side worker is LAEUFT. This path jumps to
        ' the plain exit, so no "mit Fehler" line is added to the grid.
        If (BGWUP_ArtikelKategorien_Status = BGW_Status.LAEUFT) Or
            (BGWUP_Artikel_Status = BGW_Status.LAEUFT) Or
            (BGWUP_LagerundUmsatz_Status = BGW_Status.LAEUFT) Or
            (BGWUP_IndivPreise_Status = BGW_Status.LAEUFT) Then

            Meldung = "Während eines Artikelabgleichs können keine Bestellungen abgeglichen werden"
            Call Abgleich_DGVStatus_Eintragen_Ohne_Datatable(DGVStatustabelle.BESTELLUNG, Meldung, Meldungsfarbe.hellrot)
            Protokoll.WriteEntryProcedure(Meldung, 999)
            GoTo Bestellabgleich_beendet
        End If

        ' If the stored pre-check flag is False, both grids get a warning and the error exit is
        ' taken. Bestellungabgleich_Abbruch is not called on this path.
        If CBool(FBGetProgrammParameter("PRECHECKOK", FBProgramParameterType.BOOLEAN, "APPPARAMETER", Nothing)) = False Then
            Call Abgleich_DGVStatus_Eintragen_Ohne_Datatable(DGVStatustabelle.ARTIKEL, "Voraussetzungen prüfen wurde nicht ausgeführt!", Meldungsfarbe.hellrot)
            Call Abgleich_DGVStatus_Eintragen_Ohne_Datatable(DGVStatustabelle.BESTELLUNG, "Voraussetzungen prüfen wurde nicht ausgeführt!", Meldungsfarbe.hellrot)
            MessageBox.Show("Nicht alle Voraussetzungen für einen reibungslosen Ablauf sind erfüllt. " &
                            "Bitte starten Sie 'Voraussetzungen prüfen' und korrigieren Sie die " &
                            "bemängelten Fehler.", "Nicht alle Voraussetzungen sind erfüllt...",
                            MessageBoxButtons.OK, MessageBoxIcon.Warning)
            GoTo Bestellabgleich_mit_Fehler_beendet
        End If

        'Hier wird die SW Version auf Richtigkeit geprüft
        'wichtig, da geänderte Models einen Fehler bei der 
        'Übertragung verursachen
        If SWVersioninteger < 6320 Then
            ' Below the threshold 6320, only this box is shown. All the work is in the Else
            ' branch, so control then reaches the plain exit and the buttons are re-enabled.
            MessageBox.Show("Die erkannte Shopware Version ist zu alt - es benötigt mind. " & 6320.ToString & "!")
        Else
            ' An empty or all-blank password parameter skips the password dialog entirely.
            KennwortSynchroVorgabe = FBHashGetProgrammParameter("SyncBestellungenKennwort", FBProgramParameterType.PASSWORD).ToString.Trim
            If Not KennwortSynchroVorgabe = "" Then
                FrmPasswordInputBox.lblKennwortVorgabe.Text = KennwortSynchroVorgabe
                ' Cancel stops the run, and No means the password was wrong. Any other dialog
                ' result lets the download go ahead.
                Kennwort = FrmPasswordInputBox.ShowDialog()
                If Kennwort = DialogResult.Cancel Then
                    mdlAllgemein.Meldung = "Bei der Eingabe des Kennworts zum Abgleichen wurde Abbruch geklickt..."
                    Call Abgleich_DGVStatus_Eintragen_Ohne_Datatable(DGVStatustabelle.BESTELLUNG, mdlAllgemein.Meldung, Meldungsfarbe.gelb)
                    GoTo Bestellabgleich_beendet
                ElseIf Kennwort = DialogResult.No Then
                    mdlAllgemein.Meldung = "Bei der Eingabe des Kennworts zum Abgleichen wurde ein falsches Kennwort eingegeben."
                    Call Abgleich_DGVStatus_Eintragen_Ohne_Datatable(DGVStatustabelle.BESTELLUNG, mdlAllgemein.Meldung, Meldungsfarbe.rot)
                    GoTo Bestellabgleich_beendet
                Else
                    mdlAllgemein.Meldung = "Das eingegebene Kennwort für den Abgleich ist korrekt."
                    Call Abgleich_DGVStatus_Eintragen_Ohne_Datatable(DGVStatustabelle.BESTELLUNG, mdlAllgemein.Meldung, Meldungsfarbe.grün)
                End If
            End If

            Meldung = "-------------------------------------------------------------------------" & vbCrLf &
                      "----------------                                  -----------------------" & vbCrLf &
                      "----------------                                  -----------------------" & vbCrLf &
                      "----------------   Bestellungabgleich gestartet   -----------------------" & vbCrLf &
                      "----------------                                  -----------------------" & vbCrLf &
                      "----------------                                  -----------------------" & vbCrLf &
                      "-------------------------------------------------------------------------" & vbCrLf

            Protokoll.WriteEntry(Meldung, 999)

            Meldung = "Bestellabgleich gestartet" & vbCrLf & "---------------------------------------"
            Call Abgleich_DGVStatus_Eintragen_Ohne_Datatable(DGVStatustabelle.BESTELLUNG, Meldung, Meldungsfarbe.neutral)

            ' Both parameters are read before the first stage. The timestamp is used only in the
            ' start message, and the upload flag is used later to decide on the document stage.
            SyncZeitpunkt_Adr_DOWN_lastSuccessful = CDate(FBGetProgrammParameter("SYNCZEIT_ADRESSEDOWN_LTZERFOLG", FBProgramParameterType.DATE, "APPPARAMETER", Nothing))
            VorgangDokUpload_Aktiv = CBool(FBGetProgrammParameter("VorgangDokUpload_Aktiv", FBProgramParameterType.BOOLEAN, "APPPARAMETER", Nothing))

            If FrageAdresseinzelnoderdatum = True Then
                Meldung = "alle neuen Adressen seit: " & SyncZeitpunkt_Adr_DOWN_lastSuccessful.ToString & " werden abgeglichen"
            Else
                Meldung = "Adressen von neuen Bestellungen werden abgeglichen"
            End If
            Call Abgleich_DGVStatus_Eintragen_Ohne_Datatable(DGVStatustabelle.BESTELLUNG, Meldung, Meldungsfarbe.grün)


            'Start: BGWDown_Adresse
            StpW_neu.Restart()

            Protokoll.WriteEntry("BGWDown_Adresse_Status = LAEUFT", 999)


            'Connection zur Datenbank überprüfen
            If ReCheckFBConnection() = False Then
                ' If the database connection is lost, Programm_beenden is called and then the
                ' plain exit is taken. The same check runs before each worker stage.
                Call Abgleich_DGVStatus_Eintragen_Ohne_Datatable(DGVStatustabelle.BESTELLUNG,
                                                                 "Verbindung zur Datenbank getrennt. SC6 muss neu gestartet werden",
                                                                 Meldungsfarbe.rot)
                Programm_beenden()
                GoTo Bestellabgleich_beendet
            End If

            ' The status is set before RunWorkerAsync so the wait loop below cannot see a stale
            ' non-LAEUFT value and exit at once.
            BGWDown_Adresse_Status = BGW_Status.LAEUFT


            ' Calling RunWorkerAsync on a busy BackgroundWorker throws InvalidOperationException,
            ' so the running worker is cancelled and awaited before a fresh instance replaces it.
            ' Assigning to the WithEvents field rewires the
            ' Handles clauses. The progress and cancellation flags default to False on a new
            ' worker, so they must be set again.
            If BGWDown_Adresse.IsBusy Then
                BGWDown_Adresse.CancelAsync()
                ' There is no timeout here: the loop ends only when the old worker's DoWork
                ' returns. Its completion handler may run during this pumping and overwrite the
                ' status field, which is why the status is set to LAEUFT again below.
                While BGWDown_Adresse.IsBusy
                    Application.DoEvents()
                End While
                BGWDown_Adresse.Dispose()
                BGWDown_Adresse = New BackgroundWorker
                BGWDown_Adresse.WorkerReportsProgress = True
                BGWDown_Adresse.WorkerSupportsCancellation = True
                BGWDown_Adresse_Status = BGW_Status.LAEUFT
            End If
            BGWDown_Adresse.RunWorkerAsync()

            ' For this stage, the loop waits until the status has left LAEUFT and the worker is no
            ' longer busy. Any counter value above 0 sends CancelAsync on each pass, and a value
            ' above 3 leaves without waiting. An exception raised by a handler during DoEvents
            ' sets the counter to 10, so the next pass cancels the worker and leaves the loop.
            While (BGWDown_Adresse_Status = BGW_Status.LAEUFT) Or (BGWDown_Adresse.IsBusy = True)
                If Abbruch_Angefordert_Counter > 0 Then BGWDown_Adresse.CancelAsync()
                If Abbruch_Angefordert_Counter > 3 Then Exit While

                Try
                    Application.DoEvents()
                Catch ex As Exception
                    Abbruch_Angefordert_Counter = 10
                End Try
            End While


            ' The run goes on only if the status is FERTIG and no abort was requested. Example: a
            ' worker that ends FERTIG after one abort click (counter 1) is still treated as
            ' aborted. A loop left early with the status still LAEUFT also fails this test.
            If BGWDown_Adresse_Status <> BGW_Status.FERTIG Then
                Call Bestellungabgleich_Abbruch()
                GoTo Bestellabgleich_mit_Fehler_beendet
            ElseIf Abbruch_Angefordert_Counter > 0 Then
                Call Bestellungabgleich_Abbruch()
                GoTo Bestellabgleich_mit_Fehler_beendet
            End If

            'Start: BGWDown_VPO

            Meldung = "Vorgangpositionen werden abgeglichen"
            ' Second stage: order positions. It follows the same pattern as the address stage.
            Call Abgleich_DGVStatus_Eintragen_Ohne_Datatable(DGVStatustabelle.BESTELLUNG, Meldung, Meldungsfarbe.grün)


            StpW_neu.Restart()

            Protokoll.WriteEntry("BGWDown_VPO_Status = LAEUFT", 999)

            'Connection zur Datenbank überprüfen
            If ReCheckFBConnection() = False Then
                Call Abgleich_DGVStatus_Eintragen_Ohne_Datatable(DGVStatustabelle.BESTELLUNG,
                                                                 "Verbindung zur Datenbank getrennt. SC6 muss neu gestartet werden",
                                                                 Meldungsfarbe.rot)
                Programm_beenden()
                GoTo Bestellabgleich_beendet
            End If

            ' As before, LAEUFT is set before the IsBusy check so the wait loop has a value to
            ' watch.
            BGWDown_VPO_Status = BGW_Status.LAEUFT

            If BGWDown_VPO.IsBusy Then
                BGWDown_VPO.CancelAsync()
                While BGWDown_VPO.IsBusy
                    Application.DoEvents()
                End While
                BGWDown_VPO.Dispose()
                BGWDown_VPO = New BackgroundWorker
                BGWDown_VPO.WorkerReportsProgress = True
                BGWDown_VPO.WorkerSupportsCancellation = True
                BGWDown_VPO_Status = BGW_Status.LAEUFT
            End If
            BGWDown_VPO.RunWorkerAsync()

            ' Unlike the address loop, this loop waits on the status field alone and does not
            ' check IsBusy. Reusing the worker on a later click is guarded by the IsBusy block
            ' above.
            While (BGWDown_VPO_Status = BGW_Status.LAEUFT)
                If Abbruch_Angefordert_Counter > 0 Then BGWDown_VPO.CancelAsync()
                If Abbruch_Angefordert_Counter > 3 Then Exit While

                Try
                    Application.DoEvents()
                Catch ex As Exception
                    Abbruch_Angefordert_Counter = 10
                End Try
            End While


            ' A status other than FERTIG, or any abort request, runs Bestellungabgleich_Abbruch
            ' and takes the error exit.
            If BGWDown_VPO_Status <> BGW_Status.FERTIG Then
                Call Bestellungabgleich_Abbruch()
                GoTo Bestellabgleich_mit_Fehler_beendet
            ElseIf Abbruch_Angefordert_Counter > 0 Then
                Call Bestellungabgleich_Abbruch()
                GoTo Bestellabgleich_mit_Fehler_beendet
            End If

            ' The "DOWN" status bar is updated after the positions stage and again after the
            ' status upload.
            Call DGVSync_Statusleiste_Setzen("DOWN")

            Meldung = "---------------------------------------" & vbCrLf & "Bestellabgleich beendet"
            Call Abgleich_DGVStatus_Eintragen_Ohne_Datatable(DGVStatustabelle.BESTELLUNG, Meldung, Meldungsfarbe.grün)

            ' Third stage: status upload. It follows the same start, wait and check pattern.
            Meldung = "Status werden abgeglichen"
            Call Abgleich_DGVStatus_Eintragen_Ohne_Datatable(DGVStatustabelle.BESTELLUNG, Meldung, Meldungsfarbe.grün)
            StpW_neu.Restart()
            Protokoll.WriteEntry("BGWStatus_Status = LAEUFT", 999)

            'Connection zur Datenbank überprüfen
            If ReCheckFBConnection() = False Then
                Call Abgleich_DGVStatus_Eintragen_Ohne_Datatable(DGVStatustabelle.BESTELLUNG,
                                                                 "Verbindung zur Datenbank getrennt. SC6 muss neu gestartet werden",
                                                                 Meldungsfarbe.rot)
                Programm_beenden()
                GoTo Bestellabgleich_beendet
            End If

            ' LAEUFT must be set before the IsBusy block, which may set it again after replacing
            ' the worker.
            BGWStatusUpload_Status = BGW_Status.LAEUFT


            If BGWStatusUpload.IsBusy Then
                BGWStatusUpload.CancelAsync()
                While BGWStatusUpload.IsBusy
                    Application.DoEvents()
                End While
                BGWStatusUpload.Dispose()
                BGWStatusUpload = New BackgroundWorker
                BGWStatusUpload.WorkerReportsProgress = True
                BGWStatusUpload.WorkerSupportsCancellation = True
                BGWStatusUpload_Status = BGW_Status.LAEUFT
            End If
            BGWStatusUpload.RunWorkerAsync()
            ' The loop ends when the worker moves the status field away from LAEUFT, or when more
            ' than 3 abort requests have been counted.
            While (BGWStatusUpload_Status = BGW_Status.LAEUFT)
                If Abbruch_Angefordert_Counter > 0 Then BGWStatusUpload.CancelAsync()
                If Abbruch_Angefordert_Counter > 3 Then Exit While

                Try
                    Application.DoEvents()
                Catch ex As Exception
                    Abbruch_Angefordert_Counter = 10
                End Try
            End While
            ' Only FERTIG with a zero abort counter lets the run go on to the document stage.
            If BGWStatusUpload_Status <> BGW_Status.FERTIG Then
                Call Bestellungabgleich_Abbruch()
                GoTo Bestellabgleich_mit_Fehler_beendet
            ElseIf Abbruch_Angefordert_Counter > 0 Then
                Call Bestellungabgleich_Abbruch()
                GoTo Bestellabgleich_mit_Fehler_beendet
            End If

            Call DGVSync_Statusleiste_Setzen("DOWN")

            Meldung = "---------------------------------------" & vbCrLf & "Statusabgleich beendet"
            Call Abgleich_DGVStatus_Eintragen_Ohne_Datatable(DGVStatustabelle.BESTELLUNG, Meldung, Meldungsfarbe.grün)

            ' The document stage is skipped only when both licences are missing. Example:
            ' Enterprise True and module False fails this test and goes on to the
            ' VorgangDokUpload_Aktiv check. Both skip branches only write a log line and end
            ' through the plain exit.
            If CSProgrammLizenz.EnterpriseEdition = False And CSProgrammLizenz.ModulVorgangPDFupload = False Then
                Protokoll.WriteEntry(
                     "Keine Enterprise Edition Lizenz oder VorgangPDFupload Lizenz gefunden - kein Hochladen von Vorgangsdokumenten möglich.",
                     10)
            ElseIf VorgangDokUpload_Aktiv = False Then
                Protokoll.WriteEntry(
                    "Eine Lizenz zum Hochladen von PDF Vorgangsdokumenten wurde gefunden - Vorgangsdokumente sollen aber nicht in den Shop geladen werden.",
                    10)
            Else
                'Start: Vorgangsdokumente Upload

                Protokoll.WriteEntry(vbCrLf & "Vorgangsdokumente Upload wurde gestartet: *#*#*#*#*#*#*#*#*#*#*#*#*#*#*#*#*#*#*#*#*#*#*#*#*#*#*#*#*#*#*#*#*#*#*#*#*#*#*#*#*#*#*#*#*#*#*#*#*#*#*#*#*#*#*#*#*#", 999)
                ' Fourth stage, which runs only if licensed and enabled: uploading order documents
                ' to the shop.
                Meldung = "Vorgangsdokumente werden in den Shop geladen"
                Call Abgleich_DGVStatus_Eintragen_Ohne_Datatable(DGVStatustabelle.BESTELLUNG, Meldung, Meldungsfarbe.grün)

                'Connection zur Datenbank überprüfen
                If ReCheckFBConnection() = False Then
                    Call Abgleich_DGVStatus_Eintragen_Ohne_Datatable(DGVStatustabelle.BESTELLUNG,
                                                                     "Verbindung zur Datenbank getrennt. SC6 muss neu gestartet werden",
                                                                     Meldungsfarbe.rot)
                    Programm_beenden()
                    GoTo Bestellabgleich_beendet
                End If

                Protokoll.WriteEntryProcedure("BGWUP_DokUpload_Status = LAEUFT", 999)
                ' As in the other stages, LAEUFT is set before the IsBusy check.
                BGWUP_DokUpload_Status = BGW_Status.LAEUFT

                If BGWUP_DokUpload.IsBusy Then
                    BGWUP_DokUpload.CancelAsync()
                    While BGWUP_DokUpload.IsBusy
                        Application.DoEvents()
                    End While
                    BGWUP_DokUpload.Dispose()
                    BGWUP_DokUpload = New BackgroundWorker
                    BGWUP_DokUpload.WorkerReportsProgress = True
                    BGWUP_DokUpload.WorkerSupportsCancellation = True
                    BGWUP_DokUpload_Status = BGW_Status.LAEUFT
                End If
                BGWUP_DokUpload.RunWorkerAsync()

                ' This is the same wait as the earlier stages, with cancellation driven by
                ' Abbruch_Angefordert_Counter.
                While (BGWUP_DokUpload_Status = BGW_Status.LAEUFT)
                    If Abbruch_Angefordert_Counter > 0 Then BGWUP_DokUpload.CancelAsync()
                    If Abbruch_Angefordert_Counter > 3 Then Exit While

                    Try
                        Application.DoEvents()
                    Catch ex As Exception
                        Abbruch_Angefordert_Counter = 10
                    End Try
                End While
                ' The closing log line is written before the outcome is checked, so it also
                ' appears when this stage was aborted.
                Protokoll.WriteEntry(vbCrLf & "Vorgangsdokumente Upload beendet: *#*#*#*#*#*#*#*#*#*#*#*#*#*#*#*#*#*#*#*#*#*#*#*#*#*#*#*#*#*#*#*#*#*#*#*#*#*#*#*#*#*#*#*#*#*#*#*#*#*#*#*#*#*#*#*#*#", 999)

                ' Any result other than FERTIG, or any abort request, ends the run through
                ' Bestellungabgleich_Abbruch and the error exit.
                If BGWUP_DokUpload_Status <> BGW_Status.FERTIG Then
                    Call Bestellungabgleich_Abbruch()
                    GoTo Bestellabgleich_mit_Fehler_beendet
                ElseIf Abbruch_Angefordert_Counter > 0 Then
                    Call Bestellungabgleich_Abbruch()
                    GoTo Bestellabgleich_mit_Fehler_beendet
                End If

                'Ende: Vorgangsdokumente Upload

                Meldung = "---------------------------------------" & vbCrLf & "Vorgangsdokumenteupload beendet"
                Call Abgleich_DGVStatus_Eintragen_Ohne_Datatable(DGVStatustabelle.BESTELLUNG, Meldung, Meldungsfarbe.grün)

                ' The queue button is refreshed here only when ChkMediaabarbeiten is unchecked.
                ' Unlike the progress handler, this refresh does not close an open queue form.
                If ChkMediaabarbeiten.Checked = False Then
                    'Anzahl Dokumente noch zu übertragen prüfen
                    Dim AnzahlUploadDateien = MediaQueueGetRecordCount()
                    CmdMediaQueue.Text = "Uploaddateien: " & AnzahlUploadDateien.ToString
                    If AnzahlUploadDateien = 0 Then
                        CmdMediaQueue.BackColor = Color.LightGreen
                        CmdMediaQueue.Enabled = False
                    Else
                        CmdMediaQueue.BackColor = Color.LightPink
                        CmdMediaQueue.Enabled = True
                    End If
                End If
            End If
        End If

' The plain exit is reached on success and also from the article-worker refusal, password cancel
' or wrong password, a failed connection check, and the version check branch.
Bestellabgleich_beendet:
        CmdAdressdublette.Enabled = True
        CmdDownloadAbbruch.Enabled = False
        CmdDownload.Enabled = True
        ' Exit Sub stops control from falling through into the error label.
        Exit Sub
' The error exit adds a red closing line and restores the same three buttons as the plain exit.
Bestellabgleich_mit_Fehler_beendet:
        Meldung = "---------------------------------------" & vbCrLf & "Bestellabgleich mit Fehler beendet"
        Call Abgleich_DGVStatus_Eintragen_Ohne_Datatable(DGVStatustabelle.BESTELLUNG, Meldung, Meldungsfarbe.rot)
        CmdDownloadAbbruch.Enabled = False
        CmdDownload.Enabled = True
        CmdAdressdublette.Enabled = True
    End Sub

#End Region

End Class
