' Reacts to the article-category upload background worker and handles the form's cancel button,
' media-queue controls and menu items. The worker's progress reports carry a BGWProgress payload,
' and its Art value decides the action: update the progress bar and media-queue button, add a
' coloured row to the article status grid, write to the log, or show an auto-closing error dialog.
' When the worker finishes, its error, cancellation flag and result code are turned into
' BGWUP_ArtikelKategorien_Status. The cancel button and the close menu item ask the running
' workers to stop. After repeated attempts they replace any still-busy worker with a new one.
' Closing also stops the media-queue timer and disconnects MySQL before the form closes.
Imports System.ComponentModel
Imports System.Data.Odbc
Imports Combit
Imports Combit.ListLabel19
Imports FirebirdSql.Data.FirebirdClient
Imports PureComponents.EntrySet
Imports PureComponents.FrmDBFilterSQL
Imports ShopConnectFlex6.CLS_BPKonstanten
Imports System.ComponentModel.BackgroundWorker

Partial Public Class FrmAbgleich
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Runs on the UI thread for each ReportProgress call of the worker. e.UserState is expected to
    ''' hold a BGWProgress, and its Art value picks the branch.
    ''' </summary>
    Private Sub BGWUP_ArtikelKategorien_ProgressChanged(sender As Object, e As ProgressChangedEventArgs) Handles BGWUP_ArtikelKategorien.ProgressChanged

        Dim ShowprogressState As mdlAllgemein.BGWProgress = CType(e.UserState, mdlAllgemein.BGWProgress)

        Dim RecordCount As Integer

        Dim sw As New Stopwatch
        sw.Restart()

        Select Case ShowprogressState.Art

            Case mdlAllgemein.BGWProgressArt.FORTSCHRITTSANZEIGE

                ' The label and bar appear only once the first progress report arrives. Refresh
                ' repaints them at once instead of waiting for the next paint message.
                If Not LblFortschritt.Visible Or Not PBarFortschritt.Visible Then
                    LblFortschritt.Visible = True
                    PBarFortschritt.Visible = True
                    Refresh()
                End If

                ' The counter is clamped because a ProgressBar value above Maximum throws. For
                ' example, Counter 105 with Rekordanzahl 100 displays "100/100" and a full bar.
                If ShowprogressState.Rekordanzahl > 0 Then
                    If ShowprogressState.Counter > ShowprogressState.Rekordanzahl Then
                        ShowprogressState.Counter = ShowprogressState.Rekordanzahl
                    End If
                    LblFortschritt.Text = ShowprogressState.Labeltext & ShowprogressState.Counter & "/" & ShowprogressState.Rekordanzahl
                    PBarFortschritt.Maximum = ShowprogressState.Rekordanzahl
                    PBarFortschritt.Value = ShowprogressState.Counter
                Else
                    LblFortschritt.Text = ShowprogressState.Labeltext
                    PBarFortschritt.Maximum = 1
                    PBarFortschritt.Value = 1
                End If


                ' The media queue count is re-read on every progress report, so the button tracks
                ' pending upload files while the worker runs. Zero shows green and disabled and
                ' closes an open queue form; any other count shows pink and enabled.
                RecordCount = MediaQueueGetRecordCount()

                CmdMediaQueue.Text = "Uploaddateien: " & RecordCount.ToString

                If RecordCount = 0 Then
                    CmdMediaQueue.BackColor = Color.LightGreen
                    CmdMediaQueue.Enabled = False
                    If Not IsNothing(FrmMediaQueue) Then
                        If FrmMediaQueue.Visible = True Then FrmMediaQueue.Close()
                    End If
                Else
                    CmdMediaQueue.BackColor = Color.LightPink
                    CmdMediaQueue.Enabled = True
                End If

            ' Neutral status messages go both to the article grid and to the procedure log. The
            ' yellow variant below does the same with a warning colour.
            Case mdlAllgemein.BGWProgressArt.DGVSTATUSMELDUNG
                Abgleich_DGVStatus_Eintragen_Ohne_Datatable(DGVStatustabelle.ARTIKEL, ShowprogressState.DGVStatusmeldung, Meldungsfarbe.neutral)
                Protokoll.WriteEntryProcedure(ShowprogressState.DGVStatusmeldung, 999)

            Case mdlAllgemein.BGWProgressArt.DGVSTATUSMELDUNG_GELB
                Abgleich_DGVStatus_Eintragen_Ohne_Datatable(DGVStatustabelle.ARTIKEL, ShowprogressState.DGVStatusmeldung, Meldungsfarbe.gelb)
                Protokoll.WriteEntryProcedure(ShowprogressState.DGVStatusmeldung, 999)

            ' An error report only adds a red row and an error log entry prefixed with the worker
            ' name. It does not stop the worker.
            Case mdlAllgemein.BGWProgressArt.FEHLER

                Abgleich_DGVStatus_Eintragen_Ohne_Datatable(DGVStatustabelle.ARTIKEL, ShowprogressState.Meldung, Meldungsfarbe.rot)
                mdlAllgemein.Protokoll.WriteErrorEntry("BGWUP_ArtikelKategorien:" & ShowprogressState.Meldung)

            ' BGWMessagebox_Is_Visible stays True while the modal dialog blocks the UI thread. It
            ' is reset afterwards even if showing the dialog throws, because the Catch swallows
            ' the exception.
            Case mdlAllgemein.BGWProgressArt.MESSAGEBOX

                BGWMessagebox_Is_Visible = True

                Abgleich_DGVStatus_Eintragen_Ohne_Datatable(DGVStatustabelle.ARTIKEL, ShowprogressState.Meldung, Meldungsfarbe.rot)

                Try
                    ' The dialog closes itself after AutoCloseMessageBoxTime with only a cancel
                    ' button. The log therefore records the automatic confirmation as an abort
                    ' before the dialog is shown.
                    FrmMessageboxTimer.MessageboxCloseTime = AutoCloseMessageBoxTime
                    FrmMessageboxTimer.Messageboxmeldung = ShowprogressState.Meldung
                    FrmMessageboxTimer.MessageboxTitel = "FEHLER"
                    FrmMessageboxTimer.Btn = FrmMessageboxTimer.ButtonEnum.CancelButton
                    FrmMessageboxTimer.Bild = FrmMessageboxTimer.BildEnum.Abbruch

                    Protokoll.WriteErrorEntry(ShowprogressState.Meldung & " - automatische Bestätigung: Abbruch")
                    FrmMessageboxTimer.ShowDialog()

                Catch ex As Exception

                End Try

                BGWMessagebox_Is_Visible = False

        End Select

    End Sub

    ''' <summary>
    ''' The checks run in this order because reading e.Result throws when the worker ended with an
    ''' exception or was cancelled. Error and Cancelled must therefore exit before the result code
    ''' is read.
    ''' </summary>
    Private Sub BGWUP_ArtikelKategorien_RunWorkerCompleted(sender As Object, e As RunWorkerCompletedEventArgs) Handles BGWUP_ArtikelKategorien.RunWorkerCompleted

        LblFortschritt.Text = "Artikelkategorien bearbeitet."
        PBarFortschritt.Visible = False
        LblFortschritt.Visible = False
        Dim strMsg As String

        ' The short text goes to the status grid. The full text, with message, stack trace, source
        ' and any inner exception, goes to the log and the message box.
        If e.Error IsNot Nothing Then

            strMsg = "Ein Fehler ist bei UP_ArtikelKategorien aufgetreten. Bitte prüfen Sie das Protokoll und / oder mailen Sie es zur Überprüfung an Allerex."
            Abgleich_DGVStatus_Eintragen_Ohne_Datatable(DGVStatustabelle.ARTIKEL, strMsg, Meldungsfarbe.rot)

            strMsg = strMsg & vbCrLf
            strMsg = strMsg & "Message: " & e.Error.Message & vbCrLf
            strMsg = strMsg & "Stacktrace: " & e.Error.StackTrace.ToString & vbCrLf
            strMsg = strMsg & "Source: " & e.Error.Source & vbCrLf

            If Not IsNothing(e.Error.InnerException) Then
                strMsg = strMsg & "InnerException: " & e.Error.InnerException.ToString & vbCrLf
            End If

            Protokoll.WriteErrorEntry("BGWUP_ArtikelKategorien_RunWorkerCompleted: " & strMsg)

            MessageBox.Show(strMsg, "FEHLER", MessageBoxButtons.OK, MessageBoxIcon.Error)

            ' Each failure path sets the status to ABBRUCH so code polling
            ' BGWUP_ArtikelKategorien_Status sees the run as aborted.
            BGWUP_ArtikelKategorien_Status = BGW_Status.ABBRUCH
            Exit Sub
        End If

        If e.Cancelled = True Then
            Protokoll.WriteEntryProcedure("ABBRUCH", 999)
            BGWUP_ArtikelKategorien_Status = BGW_Status.ABBRUCH
            Exit Sub
        End If

        ' Only a result of exactly 100 counts as success. Any other value, including an empty
        ' result (CInt gives 0), takes the failure path with a red row and a message box.
        If CInt(e.Result) = 100 Then
            Protokoll.WriteEntryProcedure("FERTIG", 999)
            Abgleich_DGVStatus_Eintragen_Ohne_Datatable(DGVStatustabelle.ARTIKEL, "Alle Artikelkategorien abgeglichen.", Meldungsfarbe.grün)
            BGWUP_ArtikelKategorien_Status = BGW_Status.FERTIG
        Else
            strMsg = "Ein Fehler ist bei UP_Artikelkategorien aufgetreten. Bitte prüfen Sie das Protokoll."
            Abgleich_DGVStatus_Eintragen_Ohne_Datatable(DGVStatustabelle.ARTIKEL, strMsg, Meldungsfarbe.rot)
            MessageBox.Show(strMsg, "FEHLER", MessageBoxButtons.OK, MessageBoxIcon.Error)
            BGWUP_ArtikelKategorien_Status = BGW_Status.ABBRUCH
        End If

    End Sub

    ''' <summary>
    ''' Abbruch_Angefordert_Counter grows with every click and is not reset here. Each click asks
    ''' the four upload workers to cancel. Cancellation is cooperative: a worker stops only when its
    ''' DoWork code checks CancellationPending.
    ''' </summary>
    Private Sub CmdUploadAbbruch_Click(sender As Object, e As EventArgs) Handles CmdUploadAbbruch.Click

        Abbruch_Angefordert_Counter += 1

        If BGWUP_ArtikelKategorien.IsBusy = True Then
            BGWUP_ArtikelKategorien.CancelAsync()
        End If

        If BGWUP_Artikel.IsBusy = True Then
            BGWUP_Artikel.CancelAsync()
        End If
        If BGWUP_LagerUndUmsatz.IsBusy = True Then
            BGWUP_LagerUndUmsatz.CancelAsync()
        End If

        If BGWUP_IndivPreise.IsBusy = True Then
            BGWUP_IndivPreise.CancelAsync()
        End If


        Abgleich_DGVStatus_Eintragen_Ohne_Datatable(DGVStatustabelle.ARTIKEL, "Abbruch (" & Abbruch_Angefordert_Counter.ToString & ")", Meldungsfarbe.hellrot)

        ' From the fourth click on, the abort is forced. Each still-busy worker is disposed and
        ' its field gets a fresh worker configured for progress and cancellation, so IsBusy on the
        ' field reads False afterwards.
        If Abbruch_Angefordert_Counter > 3 Then
            Abgleich_DGVStatus_Eintragen_Ohne_Datatable(DGVStatustabelle.ARTIKEL, "Abbruch erzwungen!", Meldungsfarbe.rot)

            If BGWUP_ArtikelKategorien.IsBusy = True Then
                BGWUP_ArtikelKategorien.Dispose()
                BGWUP_ArtikelKategorien = New BackgroundWorker
                BGWUP_ArtikelKategorien.WorkerReportsProgress = True
                BGWUP_ArtikelKategorien.WorkerSupportsCancellation = True
            End If

            If BGWUP_Artikel.IsBusy = True Then
                BGWUP_Artikel.Dispose()
                BGWUP_Artikel = New BackgroundWorker
                BGWUP_Artikel.WorkerReportsProgress = True
                BGWUP_Artikel.WorkerSupportsCancellation = True
            End If

            If BGWUP_LagerUndUmsatz.IsBusy = True Then
                BGWUP_LagerUndUmsatz.Dispose()
                BGWUP_LagerUndUmsatz = New BackgroundWorker
                BGWUP_LagerUndUmsatz.WorkerReportsProgress = True
                BGWUP_LagerUndUmsatz.WorkerSupportsCancellation = True
            End If

            If BGWUP_IndivPreise.IsBusy = True Then
                BGWUP_IndivPreise.Dispose()
                BGWUP_IndivPreise = New BackgroundWorker
                BGWUP_IndivPreise.WorkerReportsProgress = True
                BGWUP_IndivPreise.WorkerSupportsCancellation = True
            End If

            ' Clearing both execute flags and dropping the MySQL connection comes before
            ' Artikelabgleich_Abbruch runs the article sync's own abort handling.
            mdlMySQLDatenbank.MYSQL_EXECUTE = False
            mdlFBDatenbank.FB_EXECUTE = False
            MySQLVerbindung_Trennen()

            Artikelabgleich_Abbruch()

        End If


    End Sub

    ''' <summary>
    ''' Shuts down every background task in a fixed order before closing: the media queue, then the
    ''' four upload workers, the three download/status workers, and the BP objects. Each wait blocks
    ''' the UI for one second per pass.
    ''' </summary>
    Private Sub ToolStripMenuItemSchliessen_Click(sender As Object, e As EventArgs) Handles ToolStripMenuItemSchliessen.Click

        ' Funktionen des Buttons "Beenden"
        Dim Counter As Integer

        Counter = 0

        ' While the DBSync form is open, closing is refused and a yellow notice is written to both
        ' status grids.
        If FrmDBSync.Visible = True Then
            Abgleich_DGVStatus_Eintragen_Ohne_Datatable(DGVStatustabelle.BESTELLUNG, "Solange DBSync läuft kann hier nicht geschlossen werden.", Meldungsfarbe.gelb)
            Abgleich_DGVStatus_Eintragen_Ohne_Datatable(DGVStatustabelle.ARTIKEL, "Solange DBSync läuft kann hier nicht geschlossen werden.", Meldungsfarbe.gelb)
            Exit Sub
        End If

        If IsNothing(BGW_MediaQueueUpload) = False Then
            ' The loop stops the media timer and requests cancellation each pass. DoEvents lets
            ' queued messages, such as the worker's completion event, run while the UI thread
            ' waits.
            While BGW_MediaQueueUpload.IsBusy = True
                MediaQueueStartTimer("STOP")
                Counter += 1
                Abgleich_DGVStatus_Eintragen_Ohne_Datatable(DGVStatustabelle.BESTELLUNG, "(" & Counter.ToString & ") Warten auf Media Abschluß...", Meldungsfarbe.gelb)
                Abgleich_DGVStatus_Eintragen_Ohne_Datatable(DGVStatustabelle.ARTIKEL, "(" & Counter.ToString & ") Warten auf Media Abschluß...", Meldungsfarbe.gelb)
                Application.DoEvents()
                BGW_MediaQueueUpload.CancelAsync()
                Application.DoEvents()
                System.Threading.Thread.Sleep(1000)

                ' After the third pass a still-busy media worker is replaced by a new idle one.
                ' The new worker's IsBusy is False, which ends the loop, so this wait lasts at
                ' most about three seconds.
                If Counter >= 3 AndAlso BGW_MediaQueueUpload.IsBusy = True Then
                    BGW_MediaQueueUpload.Dispose()
                    BGW_MediaQueueUpload = New BackgroundWorker
                    BGW_MediaQueueUpload.WorkerReportsProgress = True
                    BGW_MediaQueueUpload.WorkerSupportsCancellation = True
                End If

            End While
        End If

        ' The timer is stopped again outside the loop because the loop body never runs when the
        ' worker was idle. Exceptions are ignored so closing continues.
        Try
            MediaQueueStartTimer("STOP")
        Catch ex As Exception

        End Try

        If Not IsNothing(FrmMediaQueue) Then
            Try
                FrmMediaQueue.Close()
            Catch ex As Exception

            End Try
        End If

        Counter = 0
        ' The Counter bound and the replacement at the third pass together limit each worker's
        ' wait to three one-second passes. The blocks below repeat this pattern for the other
        ' workers.
        While BGWUP_ArtikelKategorien.IsBusy = True And Counter <= 3
            BGWUP_ArtikelKategorien.CancelAsync()
            Counter += 1
            Abgleich_DGVStatus_Eintragen_Ohne_Datatable(DGVStatustabelle.ARTIKEL, "Abbruch Artikelkategorien (" & Counter.ToString & ")", Meldungsfarbe.hellrot)
            Application.DoEvents()
            System.Threading.Thread.Sleep(1000)

            If Counter >= 3 AndAlso BGWUP_ArtikelKategorien.IsBusy = True Then
                BGWUP_ArtikelKategorien.Dispose()
                BGWUP_ArtikelKategorien = New BackgroundWorker
                BGWUP_ArtikelKategorien.WorkerReportsProgress = True
                BGWUP_ArtikelKategorien.WorkerSupportsCancellation = True
            End If
        End While

        Counter = 0
        While BGWUP_Artikel.IsBusy = True And Counter <= 3
            BGWUP_Artikel.CancelAsync()
            Counter += 1
            Abgleich_DGVStatus_Eintragen_Ohne_Datatable(DGVStatustabelle.ARTIKEL, "Abbruch Artikel (" & Counter.ToString & ")", Meldungsfarbe.hellrot)
            Application.DoEvents()
            System.Threading.Thread.Sleep(1000)

            If Counter >= 3 AndAlso BGWUP_Artikel.IsBusy = True Then
                BGWUP_Artikel.Dispose()
                BGWUP_Artikel = New BackgroundWorker
                BGWUP_Artikel.WorkerReportsProgress = True
                BGWUP_Artikel.WorkerSupportsCancellation = True
            End If
        End While

        Counter = 0
        While BGWUP_LagerUndUmsatz.IsBusy = True And Counter <= 3
            BGWUP_LagerUndUmsatz.CancelAsync()
            Counter += 1
            Abgleich_DGVStatus_Eintragen_Ohne_Datatable(DGVStatustabelle.ARTIKEL, "Abbruch Lager und Umsatz (" & Counter.ToString & ")", Meldungsfarbe.hellrot)
            Application.DoEvents()
            System.Threading.Thread.Sleep(1000)

            If Counter >= 3 AndAlso BGWUP_LagerUndUmsatz.IsBusy = True Then
                BGWUP_LagerUndUmsatz.Dispose()
                BGWUP_LagerUndUmsatz = New BackgroundWorker
                BGWUP_LagerUndUmsatz.WorkerReportsProgress = True
                BGWUP_LagerUndUmsatz.WorkerSupportsCancellation = True
            End If
        End While

        Counter = 0
        While BGWUP_IndivPreise.IsBusy = True And Counter <= 3
            BGWUP_IndivPreise.CancelAsync()
            Counter += 1
            Abgleich_DGVStatus_Eintragen_Ohne_Datatable(DGVStatustabelle.ARTIKEL, "Abbruch indiv. Preise (" & Counter.ToString & ")", Meldungsfarbe.hellrot)
            Application.DoEvents()
            System.Threading.Thread.Sleep(1000)

            If Counter >= 3 AndAlso BGWUP_IndivPreise.IsBusy = True Then
                BGWUP_IndivPreise.Dispose()
                BGWUP_IndivPreise = New BackgroundWorker
                BGWUP_IndivPreise.WorkerReportsProgress = True
                BGWUP_IndivPreise.WorkerSupportsCancellation = True
            End If
        End While

        ' The address, order-process and status workers report to the order grid (BESTELLUNG)
        ' instead of the article grid.
        Counter = 0
        While BGWDown_Adresse.IsBusy = True And Counter <= 3
            BGWDown_Adresse.CancelAsync()
            Counter += 1
            Abgleich_DGVStatus_Eintragen_Ohne_Datatable(DGVStatustabelle.BESTELLUNG, "Abbruch Adressen (" & Counter.ToString & ")", Meldungsfarbe.hellrot)
            Application.DoEvents()
            System.Threading.Thread.Sleep(1000)

            If Counter >= 3 AndAlso BGWDown_Adresse.IsBusy = True Then
                BGWDown_Adresse.Dispose()
                BGWDown_Adresse = New BackgroundWorker
                BGWDown_Adresse.WorkerReportsProgress = True
                BGWDown_Adresse.WorkerSupportsCancellation = True
            End If
        End While

        Counter = 0
        While BGWDown_VPO.IsBusy = True And Counter <= 3
            BGWDown_VPO.CancelAsync()
            Counter += 1
            Abgleich_DGVStatus_Eintragen_Ohne_Datatable(DGVStatustabelle.BESTELLUNG, "Abbruch Vorgang (" & Counter.ToString & ")", Meldungsfarbe.hellrot)
            Application.DoEvents()
            System.Threading.Thread.Sleep(1000)

            If Counter >= 3 AndAlso BGWDown_VPO.IsBusy = True Then
                BGWDown_VPO.Dispose()
                BGWDown_VPO = New BackgroundWorker
                BGWDown_VPO.WorkerReportsProgress = True
                BGWDown_VPO.WorkerSupportsCancellation = True
            End If
        End While

        Counter = 0
        While BGWStatusUpload.IsBusy = True And Counter <= 3
            BGWStatusUpload.CancelAsync()
            Counter += 1
            Abgleich_DGVStatus_Eintragen_Ohne_Datatable(DGVStatustabelle.BESTELLUNG, "Abbruch Status (" & Counter.ToString & ")", Meldungsfarbe.hellrot)
            Application.DoEvents()
            System.Threading.Thread.Sleep(1000)

            If Counter >= 3 AndAlso BGWStatusUpload.IsBusy = True Then
                BGWStatusUpload.Dispose()
                BGWStatusUpload = New BackgroundWorker
                BGWStatusUpload.WorkerReportsProgress = True
                BGWStatusUpload.WorkerSupportsCancellation = True
            End If
        End While

        ' The BP objects are cancelled inside one Try. If an earlier call throws, the later ones
        ' are skipped, and the error is swallowed so the form still closes.
        Try
            BPVorgang.Cancel()
            BPVorgangPosition.Cancel()
            BPAdressen.Cancel()
            BPAnschriften.Cancel()
            BPAnsprechpartner.Cancel()
        Catch ex As Exception

        End Try

        ' The MySQL connection is dropped only after all workers have stopped or been replaced,
        ' then the form is closed.
        MySQLVerbindung_Trennen()

        Try
            Close()
        Catch ex As Exception

        End Try

    End Sub

    Private Sub ToolStripMenuItemProtokollordnerÖffnen_Click(sender As Object, e As EventArgs) Handles ToolStripMenuItemProtokollordnerÖffnen.Click

        ' Funktion des Buttons "Protokoll-Ordner öffnen"
        Protokollordneröffnen()

    End Sub

    ''' <summary>
    ''' Checking the box starts the media-queue timer. Unchecking it stops the timer and also closes
    ''' the queue form if it is showing.
    ''' </summary>
    Private Sub ChkMediaabarbeiten_CheckedChanged(sender As Object, e As EventArgs) Handles ChkMediaabarbeiten.CheckedChanged
        If ChkMediaabarbeiten.Checked = True Then
            MediaQueueStartTimer("START")
        Else
            MediaQueueStartTimer("STOP")
            If Not IsNothing(FrmMediaQueue) Then
                If FrmMediaQueue.Visible = True Then FrmMediaQueue.Close()
            End If
        End If
    End Sub

    ''' <summary>
    ''' The queue form is shown only if no form named frmMediaqueue is visible. It is placed at the
    ''' parent form's position plus the button's offset, 70 pixels lower.
    ''' </summary>
    Private Sub CmdMediaQueue_Click(sender As Object, e As EventArgs) Handles CmdMediaQueue.Click
        If Not FormIsVisible("frmMediaqueue") Then
            MediaQueueFormular = FrmMediaQueue
            MediaQueueFormular.Show()
            MediaQueueFormular.BringToFront()
            MediaQueueFormular.Left = Me.ParentForm.Left + CmdMediaQueue.Left
            MediaQueueFormular.Top = Me.ParentForm.Top + CmdMediaQueue.Top + 70
        End If
    End Sub

    ''' <summary>
    ''' Opens the help PDF from the application's startup folder.
    ''' </summary>
    Private Sub ToolStripMenuItemHilfedateiAufrufen_Click(sender As Object, e As EventArgs) Handles ToolStripMenuItemHilfedateiAufrufen.Click

        PDFdatei_Aufrufen(Application.StartupPath & "\ShopConnectFlex6 Anleitung.pdf")

    End Sub

End Class
