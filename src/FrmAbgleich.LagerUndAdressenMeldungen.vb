' Event handlers that run on the form's UI thread for two BackgroundWorkers, BGWUP_LagerUndUmsatz
' and BGWUP_Adresse. Each worker reports progress with a BGWProgress object whose Art field picks
' the action: update the progress label and bar, add a coloured entry to the ARTIKEL status grid,
' or write to the Protokoll log. When a worker ends, its completion handler hides the progress
' controls and checks, in order, for an error, a cancellation, or a result of 100 (success). It
' then sets BGWUP_LagerundUmsatz_Status or BGWUP_Adresse_Status to FERTIG or ABBRUCH.
Imports PureComponents.EntrySet
Imports System.ComponentModel

Partial Public Class FrmAbgleich
    Inherits System.Windows.Forms.Form

#Region "BGWUP_LagerundUmsatz"

    Private Sub BGWUP_LagerUndUmsatz_ProgressChanged(ByVal sender As Object, ByVal e As ProgressChangedEventArgs) Handles BGWUP_LagerUndUmsatz.ProgressChanged

        Dim U_State As BGWProgress = CType(e.UserState, BGWProgress)

        Select Case U_State.Art

            Case BGWProgressArt.FORTSCHRITTSANZEIGE

                ' The controls are made visible only once, on the first progress report. Refresh
                ' repaints the form at once, so they appear before the first value is written.
                If Not Me.LblFortschritt.Visible Or Not Me.PBarFortschritt.Visible Then

                    Me.LblFortschritt.Visible = True
                    Me.PBarFortschritt.Visible = True
                    Me.Refresh()

                End If

                If U_State.Rekordanzahl > 0 Then

                    ' Clamping keeps Value within Maximum, because a ProgressBar throws when Value
                    ' exceeds Maximum. For example, Counter 105 with Rekordanzahl 100 is shown as
                    ' "100/100" with a full bar.
                    If U_State.Counter > U_State.Rekordanzahl Then U_State.Counter = U_State.Rekordanzahl
                    Me.LblFortschritt.Text = U_State.Labeltext & U_State.Counter & "/" & U_State.Rekordanzahl
                    Me.PBarFortschritt.Maximum = CInt(U_State.Rekordanzahl)
                    Me.PBarFortschritt.Value = CInt(U_State.Counter)

                Else

                    ' A count of zero or less means the total is not known. The label then shows
                    ' only the text, and the bar is shown full (1 of 1) instead of being left
                    ' empty.
                    Me.LblFortschritt.Text = U_State.Labeltext
                    Me.PBarFortschritt.Maximum = 1
                    Me.PBarFortschritt.Value = 1

                End If

            Case BGWProgressArt.DGVSTATUSMELDUNG

                Abgleich_DGVStatus_Eintragen_Ohne_Datatable(DGVStatustabelle.ARTIKEL, U_State.DGVStatusmeldung, Meldungsfarbe.neutral)
                ' The same message goes both to the grid in neutral colour and to the log, so the
                ' grid and the log stay in step.
                Protokoll.WriteEntryProcedure(U_State.DGVStatusmeldung, 999)

            Case BGWProgressArt.FEHLER

                Abgleich_DGVStatus_Eintragen_Ohne_Datatable(DGVStatustabelle.ARTIKEL, U_State.Meldung, Meldungsfarbe.rot)

                Protokoll.WriteErrorEntry("BGWUP_LagerUndUmsatz:" & U_State.Meldung)

            ' Reports of kind MESSAGEBOX or HINWEISFORMULAR are received from this worker but
            ' cause no action.
            Case BGWProgressArt.MESSAGEBOX

            Case BGWProgressArt.HINWEISFORMULAR

        End Select

    End Sub

    Private Sub BGWUP_LagerUndUmsatz_RunWorkerCompleted(ByVal sender As Object, ByVal e As RunWorkerCompletedEventArgs) Handles BGWUP_LagerUndUmsatz.RunWorkerCompleted

        ' The progress controls are hidden whatever the outcome, before any result is checked.
        Me.LblFortschritt.Text = "Lager und Umsatz bearbeitet."
        Me.PBarFortschritt.Visible = False
        Me.LblFortschritt.Visible = False

        Dim Meldung As String

        ' Error must be checked before Result is read, because RunWorkerCompletedEventArgs.Result
        ' throws when the worker ended with an exception or was cancelled.
        If e.Error IsNot Nothing Then

            Meldung = "Ein Fehler ist bei UP_Lager_und_Umsatz aufgetreten. " _
                        & "Bitte prüfen Sie das Protokoll und / oder mailen Sie es zur Überprüfung an Allerex."

            ' Only the short text goes to the grid. The exception details are appended afterwards
            ' and reach only the log and the dialog.
            Abgleich_DGVStatus_Eintragen_Ohne_Datatable(DGVStatustabelle.ARTIKEL, Meldung, Meldungsfarbe.rot)

            Meldung &= ControlChars.NewLine
            Meldung &= "Message: " & e.Error.Message & ControlChars.NewLine
            Meldung &= "Stacktrace: " & e.Error.StackTrace.ToString & ControlChars.NewLine
            Meldung &= "Source: " & e.Error.Source & ControlChars.NewLine

            If Not IsNothing(e.Error.InnerException) Then

                Meldung &= "InnerException: " & e.Error.InnerException.ToString & ControlChars.NewLine

            End If

            Protokoll.WriteErrorEntry("BGWUP_LagerUndUmsatz: " & Meldung)

            MessageBox.Show(Meldung, "FEHLER", MessageBoxButtons.OK, MessageBoxIcon.Error)

            ' ABBRUCH is stored and the method returns at once, so the success check further down
            ' is never reached after an error.
            BGWUP_LagerundUmsatz_Status = BGW_Status.ABBRUCH
            Return

        End If

        If e.Cancelled Then

            Abgleich_DGVStatus_Eintragen_Ohne_Datatable(DGVStatustabelle.ARTIKEL, "Abbruch", Meldungsfarbe.hellrot)

            Protokoll.WriteEntryProcedure("ABBRUCH", 999)
            BGWUP_LagerundUmsatz_Status = BGW_Status.ABBRUCH
            Return

        End If

        ' The worker reports success by returning 100. A result of Nothing converts to 0 and falls
        ' through to the general failure message.
        If CInt(e.Result) = 100 Then

            Protokoll.WriteEntryProcedure("FERTIG", 999)

            Abgleich_DGVStatus_Eintragen_Ohne_Datatable(DGVStatustabelle.ARTIKEL, "Alle Lager und Umsätze angepasst.", Meldungsfarbe.grün)

            BGWUP_LagerundUmsatz_Status = BGW_Status.FERTIG
            Return

        End If

        ' This is reached when there was no exception and no cancellation but the result was not
        ' 100, for example 0. There are no exception details to add, so only the general text is
        ' shown.
        Meldung = "Ein Fehler ist bei UP_Lager_und_Umsatz aufgetreten. " _
                    & "Bitte prüfen Sie das Protokoll und / oder mailen Sie es zur Überprüfung an Allerex."

        Abgleich_DGVStatus_Eintragen_Ohne_Datatable(DGVStatustabelle.ARTIKEL, Meldung, Meldungsfarbe.rot)

        MessageBox.Show(Meldung, "FEHLER", MessageBoxButtons.OK, MessageBoxIcon.Error)

        BGWUP_LagerundUmsatz_Status = BGW_Status.ABBRUCH

    End Sub

#End Region

#Region "BGWUP_Adresse"

    Private Sub BGWUP_Adresse_ProgressChanged(ByVal sender As Object, ByVal e As ProgressChangedEventArgs) Handles BGWUP_Adresse.ProgressChanged

        Dim U_State As BGWProgress = CType(e.UserState, BGWProgress)

        Dim sw_control As New Stopwatch
        sw_control.Restart()

        Select Case U_State.Art

            Case BGWProgressArt.FORTSCHRITTSANZEIGE

                If Not Me.LblFortschritt.Visible Or Not Me.PBarFortschritt.Visible Then

                    Me.LblFortschritt.Visible = True
                    Me.PBarFortschritt.Visible = True
                    Me.Refresh()

                End If

                If U_State.Rekordanzahl > 0 Then

                    ' This clamp works the same way as in the stock and sales handler and keeps
                    ' the ProgressBar from throwing.
                    If U_State.Counter > U_State.Rekordanzahl Then U_State.Counter = U_State.Rekordanzahl
                    Me.LblFortschritt.Text = U_State.Labeltext & U_State.Counter & "/" & U_State.Rekordanzahl
                    Me.PBarFortschritt.Maximum = CInt(U_State.Rekordanzahl)
                    Me.PBarFortschritt.Value = CInt(U_State.Counter)

                Else

                    Me.LblFortschritt.Text = U_State.Labeltext
                    Me.PBarFortschritt.Maximum = 1
                    Me.PBarFortschritt.Value = 1

                End If

            Case BGWProgressArt.DGVSTATUSMELDUNG

                Abgleich_DGVStatus_Eintragen_Ohne_Datatable(DGVStatustabelle.ARTIKEL, U_State.DGVStatusmeldung, Meldungsfarbe.neutral)
                Protokoll.WriteEntryProcedure(U_State.DGVStatusmeldung, 999)

            ' This yellow status kind is handled only for the address worker. It is logged in the
            ' same way as the neutral kind.
            Case BGWProgressArt.DGVSTATUSMELDUNG_GELB

                Abgleich_DGVStatus_Eintragen_Ohne_Datatable(DGVStatustabelle.ARTIKEL, U_State.DGVStatusmeldung, Meldungsfarbe.gelb)
                Protokoll.WriteEntryProcedure(U_State.DGVStatusmeldung, 999)

            Case BGWProgressArt.FEHLER

                Abgleich_DGVStatus_Eintragen_Ohne_Datatable(DGVStatustabelle.ARTIKEL, U_State.Meldung, Meldungsfarbe.rot)

                Protokoll.WriteErrorEntry("BGWUP_Adresse:" & U_State.Meldung)

            Case BGWProgressArt.MESSAGEBOX

                ' The flag stays True while the modal dialog is open, so other code can see that a
                ' message box is being shown. Because ShowDialog blocks here, no further progress
                ' reports are handled until the dialog closes.
                BGWMessagebox_Is_Visible = True

                Abgleich_DGVStatus_Eintragen_Ohne_Datatable(DGVStatustabelle.ARTIKEL, U_State.Meldung, Meldungsfarbe.rot)

                Try

                    FrmMessageboxTimer.MessageboxCloseTime = AutoCloseMessageBoxTime
                    FrmMessageboxTimer.Messageboxmeldung = U_State.Meldung
                    FrmMessageboxTimer.MessageboxTitel = "FEHLER"
                    FrmMessageboxTimer.Btn = FrmMessageboxTimer.ButtonEnum.CancelButton
                    FrmMessageboxTimer.Bild = FrmMessageboxTimer.BildEnum.Abbruch

                    ' The log entry is written before the dialog opens and already records the
                    ' outcome as a cancel confirmation.
                    Protokoll.WriteErrorEntry(U_State.Meldung & " - automatische Bestätigung: Abbruch")

                    FrmMessageboxTimer.ShowDialog()

                    BGWMessagebox_Is_Visible = False

                Catch ex As Exception

                End Try

            Case BGWProgressArt.HINWEISFORMULAR

        End Select

    End Sub

    Private Sub BGWUP_Adresse_RunWorkerCompleted(ByVal sender As Object, ByVal e As RunWorkerCompletedEventArgs) Handles BGWUP_Adresse.RunWorkerCompleted

        Me.LblFortschritt.Text = "Adressen bearbeitet."
        Me.PBarFortschritt.Visible = False
        Me.LblFortschritt.Visible = False

        Dim Meldung As String

        ' The checks run in the same order as in the stock and sales handler, error first, so that
        ' e.Result is read only for a run that ended normally.
        If e.Error IsNot Nothing Then

            Meldung = "Ein Fehler ist bei UP_Adresse aufgetreten. " _
                        & "Bitte prüfen Sie das Protokoll und / oder mailen Sie es zur Überprüfung an Allerex."

            Abgleich_DGVStatus_Eintragen_Ohne_Datatable(DGVStatustabelle.ARTIKEL, Meldung, Meldungsfarbe.rot)

            Meldung &= ControlChars.NewLine
            Meldung &= "Message: " & e.Error.Message & ControlChars.NewLine
            Meldung &= "Stacktrace: " & e.Error.StackTrace.ToString & ControlChars.NewLine
            Meldung &= "Source: " & e.Error.Source & ControlChars.NewLine

            If Not IsNothing(e.Error.InnerException) Then

                Meldung &= "InnerException: " & e.Error.InnerException.ToString & ControlChars.NewLine

            End If

            Protokoll.WriteErrorEntry("BGWUP_Adresse_RunWorkerCompleted: " & Meldung)
            MessageBox.Show(Meldung, "FEHLER", MessageBoxButtons.OK, MessageBoxIcon.Error)
            BGWUP_Adresse_Status = BGW_Status.ABBRUCH

            Return

        End If

        ' Unlike the stock and sales handler, a cancelled address run is only written to the log.
        ' No "Abbruch" row is added to the status grid.
        If e.Cancelled Then

            Protokoll.WriteEntryProcedure("ABBRUCH", 999)

            BGWUP_Adresse_Status = BGW_Status.ABBRUCH
            Return

        End If

        If CInt(e.Result) = 100 Then

            Protokoll.WriteEntryProcedure("FERTIG", 999)

            Abgleich_DGVStatus_Eintragen_Ohne_Datatable(DGVStatustabelle.ARTIKEL, "Alle Adressen abgeglichen.", Meldungsfarbe.grün)

            BGWUP_Adresse_Status = BGW_Status.FERTIG

            Return

        End If

        ' When the result is not 100, this message has no exception details and does not ask the
        ' user to send the log. It only asks them to check it.
        Meldung = "Ein Fehler ist bei UP_Adresse aufgetreten. Bitte prüfen Sie das Protokoll."

        Abgleich_DGVStatus_Eintragen_Ohne_Datatable(DGVStatustabelle.ARTIKEL, Meldung, Meldungsfarbe.rot)

        MessageBox.Show(Meldung, "FEHLER", MessageBoxButtons.OK, MessageBoxIcon.Error)

        BGWUP_Adresse_Status = BGW_Status.ABBRUCH

    End Sub

#End Region

End Class
