' Shows the status upload's background-worker progress on the form, reports how that worker ended,
' and runs the timer-driven automation for syncing and shutting down. The worker's ProgressChanged
' and RunWorkerCompleted events arrive on the UI thread and write to the progress bar, the order
' status grid and the log; the end state is kept in BGWStatusUpload_Status. On each tick the timer
' updates the clock and checks the automatic shutdown time, then calls AbgleichUhrzeit_einstellen.
' That method keeps the next sync times, shows a countdown in the two checkbox captions, and
' clicks the download or upload button once a time is due.
Imports System.Runtime.Remoting
Imports System.ComponentModel

Partial Public Class FrmAbgleich
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The worker passes a BGWProgress object as UserState, and its Art field picks the branch:
    ''' progress bar, neutral status line, red error line, or modal error box.
    ''' </summary>
    Private Sub BGWStatusUpload_ProgressChanged(sender As Object, e As ProgressChangedEventArgs) Handles BGWStatusUpload.ProgressChanged

        'StatusProgessBar aufziehen
        Dim BGWProgressvar As BGWProgress = e.UserState
        Dim sw As New Stopwatch
        sw.Restart()
        Select Case BGWProgressvar.Art
            Case BGWProgressArt.FORTSCHRITTSANZEIGE
                ' The first progress report makes the label and bar visible, and Refresh repaints
                ' them at once so they appear before the next report arrives.
                If LblFortschritt.Visible = False Or PBarFortschritt.Visible = False Then
                    LblFortschritt.Visible = True
                    PBarFortschritt.Visible = True
                    Me.Refresh()
                End If
                If BGWProgressvar.Rekordanzahl > 0 Then
                    ' A ProgressBar throws if Value is greater than Maximum, so the counter is
                    ' clamped first; Counter 105 with Rekordanzahl 100 shows "…100/100" and a full
                    ' bar.
                    If BGWProgressvar.Counter > BGWProgressvar.Rekordanzahl Then
                        BGWProgressvar.Counter = BGWProgressvar.Rekordanzahl
                    End If
                    LblFortschritt.Text = BGWProgressvar.Labeltext & BGWProgressvar.Counter & "/" & BGWProgressvar.Rekordanzahl
                    PBarFortschritt.Maximum = BGWProgressvar.Rekordanzahl
                    PBarFortschritt.Value = BGWProgressvar.Counter
                Else
                    LblFortschritt.Text = BGWProgressvar.Labeltext
                    PBarFortschritt.Maximum = 1
                    PBarFortschritt.Value = 1
                End If
            Case BGWProgressArt.DGVSTATUSMELDUNG
                Call Abgleich_DGVStatus_Eintragen_Ohne_Datatable(
                    DGVStatustabelle.BESTELLUNG,
                    BGWProgressvar.DGVStatusmeldung, Meldungsfarbe.neutral)
                ' Status messages go to the order grid in neutral colour and are also written to
                ' the log with level 999.
                Call Protokoll.WriteEntryProcedure(BGWProgressvar.DGVStatusmeldung, 999)
            Case BGWProgressArt.FEHLER
                'Statusmeldung auf rot - sehr wichtige Meldung - eintragen...
                Call Abgleich_DGVStatus_Eintragen_Ohne_Datatable(DGVStatustabelle.BESTELLUNG, BGWProgressvar.Meldung, Meldungsfarbe.rot)
                Call Protokoll.WriteErrorEntry("BGWStatus_Upload:" & BGWProgressvar.Meldung)
            Case BGWProgressArt.MESSAGEBOX
                ' The flag stays True while the modal box is open and is reset after the Try
                ' block, whether or not showing the box threw.
                BGWMessagebox_Is_Visible = True
                Call Abgleich_DGVStatus_Eintragen_Ohne_Datatable(DGVStatustabelle.BESTELLUNG, BGWProgressvar.Meldung, Meldungsfarbe.rot)
                Try
                    ' The box is set up to close by itself after AutoCloseMessageBoxTime with a
                    ' cancel button, which is why the log entry records the automatic confirmation
                    ' as "Abbruch" before the box is shown.
                    FrmMessageboxTimer.MessageboxCloseTime = AutoCloseMessageBoxTime
                    FrmMessageboxTimer.Messageboxmeldung = BGWProgressvar.Meldung
                    FrmMessageboxTimer.MessageboxTitel = "FEHLER"
                    FrmMessageboxTimer.Btn = FrmMessageboxTimer.ButtonEnum.CancelButton
                    FrmMessageboxTimer.Bild = FrmMessageboxTimer.BildEnum.Abbruch

                    Call Protokoll.WriteErrorEntry(BGWProgressvar.Meldung & " - automatische Bestätigung: Abbruch")
                    FrmMessageboxTimer.ShowDialog()
                Catch ex As Exception

                End Try
                BGWMessagebox_Is_Visible = False
            Case BGWProgressArt.HINWEISFORMULAR

        End Select
    End Sub

    ''' <summary>
    ''' Hides the progress display and sorts the worker's end into one of three outcomes: exception,
    ''' cancelled, or a result code. Each outcome sets BGWStatusUpload_Status to FERTIG or ABBRUCH.
    ''' </summary>
    Private Sub BGWStatusUpload_RunWorkerCompleted(sender As Object, e As RunWorkerCompletedEventArgs) Handles BGWStatusUpload.RunWorkerCompleted

        Dim strMeldung As String

        'Bearbeitungsstatus anzeigen
        LblFortschritt.Text = "Alle Status abgearbeitet"
        PBarFortschritt.Visible = False
        LblFortschritt.Visible = False

        If e.Error IsNot Nothing Then
            strMeldung = "Ein Fehler ist bei Status setzen aufgetreten. " &
                  "Bitte prüfen Sie das Protokoll und / oder mailen Sie es zur Überprüfung an Allerex."
            Call Abgleich_DGVStatus_Eintragen_Ohne_Datatable(DGVStatustabelle.BESTELLUNG, strMeldung, Meldungsfarbe.rot)
            ' The short text has already gone to the grid; only the log and the message box get
            ' the message, stack trace, source and any inner exception appended here.
            strMeldung = strMeldung & vbNewLine
            strMeldung = strMeldung & "Message: " & e.Error.Message & vbNewLine
            strMeldung = strMeldung & "Stacktrace: " & e.Error.StackTrace.ToString & vbNewLine
            strMeldung = strMeldung & "Source: " & e.Error.Source & vbNewLine
            If Not IsNothing(e.Error.InnerException) Then
                strMeldung = strMeldung & "InnerException: " & e.Error.InnerException.ToString & vbNewLine
            End If
            Call Protokoll.WriteErrorEntry("BGWStatusUpload_RunWorkerCompleted: " & strMeldung)
            MessageBox.Show(strMeldung, "FEHLER", MessageBoxButtons.OK, MessageBoxIcon.Hand, MessageBoxDefaultButton.Button1, CType(0, MessageBoxOptions), False)
            BGWStatusUpload_Status = BGW_Status.ABBRUCH
        ElseIf e.Cancelled Then
            Call Protokoll.WriteEntryProcedure("ABBRUCH", 999)
            BGWStatusUpload_Status = BGW_Status.ABBRUCH
        Else
            ' DoWork must put an Integer into Result; only 100 counts as success, and every other
            ' value takes the failure branch.
            Dim Ergebnis As Integer = e.Result
            If Ergebnis = 100 Then
                'Prozedur korrekt beendet
                Call Protokoll.WriteEntryProcedure("FERTIG", 999)
                Call Abgleich_DGVStatus_Eintragen_Ohne_Datatable(DGVStatustabelle.BESTELLUNG, "Status setzen wurde abgeglichen.", Meldungsfarbe.grün)
                BGWStatusUpload_Status = BGW_Status.FERTIG
            Else
                strMeldung = "Ein Fehler ist bei Status setzen aufgetreten. " &
                "Bitte prüfen Sie das Protokoll und / oder mailen Sie es zur Überprüfung an Allerex."
                Call Abgleich_DGVStatus_Eintragen_Ohne_Datatable(DGVStatustabelle.BESTELLUNG, strMeldung, Meldungsfarbe.rot)
                MessageBox.Show(strMeldung, "FEHLER", MessageBoxButtons.OK, MessageBoxIcon.Hand, MessageBoxDefaultButton.Button1, CType(0, MessageBoxOptions), False)
                BGWStatusUpload_Status = BGW_Status.ABBRUCH
            End If
        End If
    End Sub

    ''' <summary>
    ''' The caption shows the state; an interval of 0 minutes means the automation cannot schedule
    ''' anything, though the box stays checked.
    ''' </summary>
    Private Sub ChkZeitautomatikDownload_CheckedChanged(sender As Object, e As EventArgs) Handles ChkZeitautomatikDownload.CheckedChanged
        If Not ChkZeitautomatikDownload.Checked Then ChkZeitautomatikDownload.Text = "Zeitautomatik deaktiviert."
        If ChkZeitautomatikDownload.Checked Then
            If IntervallDownload = 0 Then
                ChkZeitautomatikDownload.Text = "Abgleichintervall 0 Min hinterlegt - Automatik nicht möglich!"
            Else
                ChkZeitautomatikDownload.Text = "Nächster Abgleich..."
            End If
        End If
    End Sub

    Private Sub ChkZeitautomatikUpload_CheckedChanged(sender As Object, e As EventArgs) Handles ChkZeitautomatikUpload.CheckedChanged
        If Not ChkZeitautomatikUpload.Checked Then ChkZeitautomatikUpload.Text = "Zeitautomatik deaktiviert."
        If ChkZeitautomatikUpload.Checked Then
            If Intervallupload = 0 Then
                ChkZeitautomatikUpload.Text = "Abgleichintervall 0 Min hinterlegt - Automatik nicht möglich!"
            Else
                ChkZeitautomatikUpload.Text = "Nächster Abgleich..."
            End If
        End If
    End Sub

    ''' <summary>
    ''' Runs on every timer tick. The automatic shutdown check runs first and does not depend on
    ''' either automation checkbox.
    ''' </summary>
    Private Sub TimerAbgleich_Tick(sender As Object, e As EventArgs) Handles TimerAbgleich.Tick
        '******************************************************************************
        'Uhrzeit anzeigen
        '******************************************************************************
        Statusleiste_Uhrzeit.Text = Format(Now, "HH:mm")

        '******************************************************************************
        '*** Zeitautomatik / Abgleichsteuerung
        '******************************************************************************

        If UHRZEITPROGRAMMBEENDEN = "" Then UHRZEITPROGRAMMBEENDEN = Convert.ToString(FBHashGetProgrammParameter("UHRZEITPROGRAMMBEENDEN", FBProgramParameterType.STRING))
        ' The value "-----", an empty setting, or the start parameter "noshutdown" each turn the
        ' automatic shutdown off.
        If UHRZEITPROGRAMMBEENDEN <> "-----" And
                UHRZEITPROGRAMMBEENDEN <> "" And
                ProgrammStartParameter <> "noshutdown" Then
            ' The time only matches during its exact minute; after the first hit the counter is
            ' above zero, so later ticks keep trying to shut down.
            If Format(Now, "HH:mm") = UHRZEITPROGRAMMBEENDEN Or AutomaticShutDownCounter > 0 Then


                Meldung = "In den Automatik Einstellungen ist hinterlegt, dass das Programm nun automatisch beendet werden soll."
                Protokoll.WriteEntry(Meldung, 999)
                AutomaticShutDownCounter += 1

                ' If the database connection check fails, the program exits at once without
                ' waiting for running syncs.
                If Not FBCheckFBConnection("APPPARAMETER", Nothing) Then
                    Programm_beenden()
                End If

                'Wenn noch kein Download gelaufen ist und die Zeit für das Ende gekommen ist, dann soll das Programm beendet werden.
                If Status_BestellungAbgleich <> Abgleich_Status.GESTARTET And Status_Artikelabgleich <> Abgleich_Status.GESTARTET Then
                    AnzeigeFormular.Close()
                    Programm_beenden()
                End If

                'Wenn aktuell Daten abgeglichen werden - dann versuchen, den Abgleich abzubrechen
                CmdUploadAbbruch.PerformClick()
                CmdDownloadAbbruch.PerformClick()


                'Wenn es nach 5 Minuten immer noch nicht geklappt hat das Programm zu beenden, dann zwangsweise Beenden
                If AutomaticShutDownCounter > 60 Then
                    Meldung = "Die Automatik konnte auch nach 5 Minuten das Programm nicht beenden - es wird nun zwangsweise beendet."
                    Protokoll.WriteEntry(Meldung, 999)
                    ToolStripMenuItemSchliessen.PerformClick()
                End If
            End If
        End If

        'Wenn beide Zeitautomatiken deaktiviert sind - dann sofort rausspringen...

        If Not ChkZeitautomatikDownload.Checked And Not ChkZeitautomatikUpload.Checked Then Exit Sub

        'AbgleichUhrzeit Werte füllen, damit das Delta angezeigt wird
        AbgleichUhrzeit_einstellen()


    End Sub

    ''' <summary>
    ''' Year 1900 in a sync time means no time has been set yet. A new time is the current time cut
    ''' to whole minutes plus the interval, on today's date: at 14:37:45 with a 15-minute interval
    ''' this gives 14:52:00.
    ''' </summary>
    Public Overloads Sub AbgleichUhrzeit_einstellen()

        '******************************************************************************
        'AbgleichUhrzeit Upload
        '******************************************************************************
        If Intervallupload <> 0 AndAlso ChkZeitautomatikUpload.Checked Then
            If Year(AbgleichUhrzeitUpload) = 1900 Then
                AbgleichUhrzeitUpload = DateAdd(DateInterval.Minute, Intervallupload, Convert.ToDateTime(Format(Now, "HH:mm")))
            End If

            ' Once the time has passed, the caption is set to "demnächst...". The start section
            ' below reads exactly this text to decide whether to start a sync, so both strings
            ' must stay the same.
            If AbgleichUhrzeitUpload < Now Then
                ChkZeitautomatikUpload.Text = "demnächst..."
            Else
                Dim Differenz As Long
                ' Whole seconds from now to the planned time, shown in the caption as a countdown.
                Differenz = DateDiff(DateInterval.Second, Now, AbgleichUhrzeitUpload)

                ChkZeitautomatikUpload.Text = "Zeitautomatik - Abgleich: " & Format(AbgleichUhrzeitUpload, "HH:mm") & " Uhr, (" & Differenz.ToString & " Sek.)"
            End If
        End If

        '******************************************************************************
        'AbgleichUhrzeit Download
        '******************************************************************************
        If IntervallDownload <> 0 AndAlso ChkZeitautomatikDownload.Checked Then
            If Year(AbgleichUhrzeitDownload) = 1900 Then
                AbgleichUhrzeitDownload = DateAdd(DateInterval.Minute, IntervallDownload, Convert.ToDateTime(Format(Now, "HH:mm")))
            End If

            If AbgleichUhrzeitDownload < Now Then
                ChkZeitautomatikDownload.Text = "demnächst..."
            Else
                Dim Differenz As Long
                Differenz = DateDiff(DateInterval.Second, Now, AbgleichUhrzeitDownload)

                ChkZeitautomatikDownload.Text = "Zeitautomatik - Abgleich: " & Format(AbgleichUhrzeitDownload, "HH:mm") & " Uhr, (" & Differenz.ToString & " Sek.)"
            End If
        End If

        '******************************************************************************
        'Abgleichstart starten
        '******************************************************************************
        If IntervallDownload > 0 Then
            ' A due download starts only when both CmdUpload and CmdDownload are enabled.
            ' Otherwise the caption stays "demnächst..." and the check runs again on the next
            ' tick. The next time is set before the click, so a due sync is only started once.
            If ChkZeitautomatikDownload.Text = "demnächst..." Then
                If CmdUpload.Enabled And CmdDownload.Enabled Then
                    AbgleichUhrzeitDownload = DateAdd(DateInterval.Minute, IntervallDownload, Convert.ToDateTime(Format(Now, "HH:mm")))
                    ChkZeitautomatikDownload.Text = "Zeitautomatik - Abgleich: " & Format(AbgleichUhrzeitDownload, "HH:mm") & " Uhr"
                    CmdDownload.PerformClick()
                End If
            End If
        End If
        ' Upload is checked after download, so it sees the button states as they are after any
        ' download click above.
        If Intervallupload > 0 Then
            If ChkZeitautomatikUpload.Text = "demnächst..." Then
                If CmdUpload.Enabled And CmdDownload.Enabled Then
                    AbgleichUhrzeitUpload = DateAdd(DateInterval.Minute, Intervallupload, Convert.ToDateTime(Format(Now, "HH:mm")))
                    ChkZeitautomatikUpload.Text = "Zeitautomatik - Abgleich: " & Format(AbgleichUhrzeitUpload, "HH:mm") & " Uhr"
                    CmdUpload.PerformClick()
                End If
            End If
        End If

    End Sub

End Class
