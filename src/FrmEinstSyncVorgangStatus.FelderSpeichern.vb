' Edit handlers for one row of the VORGANGSTATUS table. The row is identified by the ID shown in
' LblID. FelderSpeichern collects the checkboxes, the priority, the text fields and the checked
' entries of four multi-select lists into a Hashtable, then writes them to that row with an
' update. Choosing another entry in LBoxStatus first saves the current values, then calls
' Felderladen, then triggers CmdRefreshGesamtbedingung. That button moves focus through the six
' inputs and sets the overall condition box to true or false from the six preview boxes. The
' NoCheck and NichtVorhanden checkbox handlers toggle related controls and call SetVorschau.
Partial Public Class FrmEinstSyncVorgangStatus
    Inherits System.Windows.Forms.Form

    Public Sub FelderSpeichern(ByVal Bereich As String)
        Dim Felder As New Hashtable, Vorhanden As New HashSet(Of String)
        ' Stops without saving when the label is blank or still shows the text "ID Wert", because
        ' that ID is the only key for the update below. Both conditions are evaluated, since VB's
        ' Or does not short-circuit.
        If LblID.Text.Trim = "" Or LblID.Text = "ID Wert" Then
            Protokoll.WriteEntryProcedure("Keine Status-ID vorhanden - hier kann nichts gespeichert werden.", 10)
            Exit Sub
        End If
        Felder.Clear()
        Protokoll.WriteEntry("Status: Felderspeichern statische Felder zuerst...", 10)
        ' IIf returns Object, so each checkbox is stored as a boxed integer, 1 when checked and 0
        ' when unchecked.
        Felder.Add("StatusNever", IIf(ChkStatusNever.Checked, 1, 0))
        Felder.Add("StatusFinal", IIf(ChkStatusFinal.Checked, 1, 0))
        Dim PrioWert As Integer
        ' TryParse leaves PrioWert at 0 on failure, for example on empty text or a number beyond
        ' Integer range. The textbox is reset to "0" so the display matches the stored value. The
        ' KeyPress filter blocks most invalid input, but text can still reach the box by other
        ' routes.
        If Not Integer.TryParse(TxtPrio.Text, PrioWert) Then TxtPrio.Text = "0"
        Felder.Add("Prio", PrioWert)
        Felder.Add("VorgangNoCheck", IIf(ChkVorgangNoCheck.Checked, 1, 0))
        Felder.Add("VorgangNichtVorhanden", IIf(ChkVorgangNichtVorhanden.Checked, 1, 0))
        ' Disabling a control through its NoCheck box does not clear it. Its text and checkbox
        ' states are still collected here and saved.
        Felder.Add("Vorgang", TxtVorgang.Text.Trim)
        Felder.Add("VorgangArchivNoCheck", IIf(ChkVorgangArchivNoCheck.Checked, 1, 0))
        Felder.Add("VorgangArchivNichtVorhanden", IIf(ChkVorgangarchivNichtVorhanden.Checked, 1, 0))
        Felder.Add("VorgangArchiv", TxtVorgangarchiv.Text.Trim)
        Felder.Add("VersandNoCheck", IIf(ChkVersandNoCheck.Checked, 1, 0))
        Felder.Add("VersandNichtVorhanden", IIf(ChkVersandNichtVorhanden.Checked, 1, 0))
        'Versand Kommagetrennte Aufzählung über die angekreuzten und vorhandenen Elemente gewinnen:
        Dim VersInhal As String, VersandInhalt As String = ""
        Protokoll.WriteEntry("Status: " & ComboVersand.Items.Count.ToString & " Vorgänge des Versands werden geprüft...", 10)
        ' Builds a comma-separated list from the code before the first comma of each checked item.
        ' For example, checked items "A1,Text" and "B2,Other" produce "A1,B2". Unchecked items are
        ' skipped. No checked items gives an empty string.
        For Each wert As PureComponents.EntrySet.Lists.MultiListItem In ComboVersand.Items
            If wert.CheckState = CheckState.Checked Then
                VersInhal = wert.Text
                Try
                    ' When the text has no comma, InStr returns 0 and Left is called with -1,
                    ' which throws. The catch logs the error, and the item's full text is then
                    ' appended unchanged.
                    VersInhal = Microsoft.VisualBasic.Left(VersInhal, InStr(VersInhal, ",") - 1)
                Catch ex As Exception
                    Protokoll.WriteErrorEntry("Es kann kein Versand-Eintrag gespeichert werden" & ex.Message)
                End Try
                ' The separator goes in only before the second and later entries, so the list
                ' never starts with a comma.
                If VersandInhalt <> "" Then VersandInhalt += ","
                VersandInhalt += VersInhal
            End If
        Next
        Felder.Add("Versand", VersandInhalt)
        Felder.Add("VersandArchivNoCheck", IIf(ChkVersandarchivNoCheck.Checked, 1, 0))
        Felder.Add("VersandArchivNichtVorhanden", IIf(ChkVersandArchivNichtVorhanden.Checked, 1, 0))
        'Versand Kommagetrennte Aufzählung über die angekreuzten und vorhandenen Elemente gewinnen:
        VersandInhalt = ""
        Protokoll.WriteEntry("Status: " & ComboVersandarchiv.Items.Count.ToString & " Vorgänge des Versandarchivs werden geprüft...", 10)
        ' Same extraction as for ComboVersand, applied to the checked items of the Versandarchiv
        ' list.
        For Each wert As PureComponents.EntrySet.Lists.MultiListItem In ComboVersandarchiv.Items
            If wert.CheckState = CheckState.Checked Then
                VersInhal = wert.Text
                Try
                    VersInhal = Microsoft.VisualBasic.Left(VersInhal, InStr(VersInhal, ",") - 1)
                Catch ex As Exception
                    Protokoll.WriteErrorEntry("Es kann kein Versandarchiv-Eintrag gespeichert werden" & ex.Message)
                End Try
                If VersandInhalt <> "" Then VersandInhalt += ","
                VersandInhalt += VersInhal
            End If
        Next
        Felder.Add("VersandArchiv", VersandInhalt)
        Felder.Add("OPNoCheck", IIf(ChkOPNoCheck.Checked, 1, 0))
        Felder.Add("OPNichtVorhanden", IIf(ChkOPNichtVorhanden.Checked, 1, 0))
        'Versand Kommagetrennte Aufzählung über die angekreuzten und vorhandenen Elemente gewinnen:
        VersandInhalt = ""
        Protokoll.WriteEntry("Status: " & ComboOP.Items.Count.ToString & " Vorgänge der OP werden geprüft...", 10)
        ' Same extraction again for the OP list. Its result goes to the "OP" field.
        For Each wert As PureComponents.EntrySet.Lists.MultiListItem In ComboOP.Items
            If wert.CheckState = CheckState.Checked Then
                VersInhal = wert.Text
                Try
                    VersInhal = Microsoft.VisualBasic.Left(VersInhal, InStr(VersInhal, ",") - 1)
                Catch ex As Exception
                    Protokoll.WriteErrorEntry("Es kann kein OP-Eintrag gespeichert werden" & ex.Message)
                End Try
                If VersandInhalt <> "" Then VersandInhalt += ","
                VersandInhalt += VersInhal
            End If
        Next
        Felder.Add("OP", VersandInhalt)
        Felder.Add("OPArchivNoCheck", IIf(ChkOPArchivNoCheck.Checked, 1, 0))
        Felder.Add("OPArchivNichtVorhanden", IIf(ChkOPArchivNichtVorhanden.Checked, 1, 0))
        'Versand Kommagetrennte Aufzählung über die angekreuzten und vorhandenen Elemente gewinnen:
        VersandInhalt = ""
        Protokoll.WriteEntry("Status: " & ComboOPArchiv.Items.Count.ToString & " Vorgänge des OPArchivs werden geprüft...", 10)
        ' Same extraction for the OPArchiv list. The key written below is the uppercase
        ' "OPARCHIV".
        For Each wert As PureComponents.EntrySet.Lists.MultiListItem In ComboOPArchiv.Items
            If wert.CheckState = CheckState.Checked Then
                VersInhal = wert.Text
                Try
                    VersInhal = Microsoft.VisualBasic.Left(VersInhal, InStr(VersInhal, ",") - 1)
                Catch ex As Exception
                    Protokoll.WriteErrorEntry("Es kann kein OP-ArchivEintrag gespeichert werden" & ex.Message)
                End Try
                If VersandInhalt <> "" Then VersandInhalt += ","
                VersandInhalt += VersInhal
            End If
        Next
        Felder.Add("OPARCHIV", VersandInhalt)
        Protokoll.WriteEntryProcedure("Alle Statuswerte zusammengetragen - nun wird gespeichert mit der ID: " & LblID.Text, 10)
        ' Every collected key is written as an UPDATE on VORGANGSTATUS. The row is chosen by
        ' concatenating the label text directly into the where clause, so the label must hold the
        ' numeric ID.
        FBSQL_UpdateOrInsert_Hash(FBSQLUorI_ENUM.UPDATE, "VORGANGSTATUS", Felder, "where id = " & LblID.Text)
        Protokoll.WriteEntry("Status: Alle Werte wurden gespeichert.", 10)

    End Sub


    ''' <summary>
    ''' Saving comes before Felderladen, so the values currently in the controls are written under
    ''' the ID that LblID holds at that moment, before the controls are refilled. If none of the
    ''' three radio buttons is checked, nothing is saved, but loading and the refresh still run.
    ''' </summary>
    Private Sub LBoxStatus_SelectedIndexChanged(sender As Object, e As EventArgs) Handles LBoxStatus.SelectedIndexChanged
        System.Windows.Forms.Cursor.Current = Cursors.WaitCursor
        If RadBestellstatus.Checked Then
            FelderSpeichern("BESTELL")
            Protokoll.WriteEntry("Felderspeichern für 'BESTELL' wurde durchgeführt", 10)
        ElseIf RadBezahlstatus.Checked Then
            FelderSpeichern("BEZAHL")
            Protokoll.WriteEntry("Felderspeichern für 'BEZAHL' wurde durchgeführt", 10)
        ElseIf RadLieferstatus.Checked Then
            FelderSpeichern("LIEFER")
            Protokoll.WriteEntry("Felderspeichern für 'LIEFER' wurde durchgeführt", 10)
        End If
        Felderladen()
        ' The hint is appended after Felderladen, so it follows whatever text loading placed in
        ' TxtVorgabe.
        TxtVorgabe.Text = TxtVorgabe.Text & vbCrLf & vbCrLf & "Wenn bei Versand, Versandarchiv, OP oder OPArchiv KEIN Vorgang vorhanden sein darf, dann muss eine Vorgangart angekreuzt werden, die zu einem möglichen Vorgang führen würde!"
        TxtVorgang.Select()
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
        ' PerformClick runs the full refresh, including the focus cycling, not just
        ' Refreshgesamtbedingung.
        CmdRefreshGesamtbedingung.PerformClick()
    End Sub

    ''' <summary>
    ''' When NoCheck is checked, the text field, its button and the NichtVorhanden box are disabled,
    ''' and they are enabled again when it is cleared. The values remain in the controls.
    ''' </summary>
    Private Sub ChkVorgangNoCheck_CheckedChanged(sender As Object, e As EventArgs) Handles ChkVorgangNoCheck.CheckedChanged
        TxtVorgang.Enabled = Not ChkVorgangNoCheck.Checked
        CmdVorgang.Enabled = Not ChkVorgangNoCheck.Checked
        ChkVorgangNichtVorhanden.Enabled = Not ChkVorgangNoCheck.Checked
        SetVorschau()
    End Sub

    Private Sub ChkVorgangArchivNoCheck_CheckedChanged(sender As Object, e As EventArgs) Handles ChkVorgangArchivNoCheck.CheckedChanged
        TxtVorgangarchiv.Enabled = Not ChkVorgangArchivNoCheck.Checked
        CmdVorgangarchiv.Enabled = Not ChkVorgangArchivNoCheck.Checked
        ChkVorgangarchivNichtVorhanden.Enabled = Not ChkVorgangArchivNoCheck.Checked
        SetVorschau()
    End Sub

    Private Sub ChkVersandNoCheck_CheckedChanged(sender As Object, e As EventArgs) Handles ChkVersandNoCheck.CheckedChanged
        ' A disabled control cannot take focus. The combo is briefly enabled so Select can focus
        ' it and its focus handlers can run, then it is disabled again.
        ComboVersand.Enabled = Not ChkVersandNoCheck.Checked
        ChkVersandNichtVorhanden.Enabled = Not ChkVersandNoCheck.Checked
        If Not ComboVersand.Enabled Then
            ComboVersand.Enabled = True
            ComboVersand.Select()
            ComboVersand.Enabled = False
        Else
            ComboVersand.Select()
        End If
        SetVorschau()
    End Sub

    Private Sub ChkVersandarchivNoCheck_CheckedChanged(sender As Object, e As EventArgs) Handles ChkVersandarchivNoCheck.CheckedChanged
        ComboVersandarchiv.Enabled = Not ChkVersandarchivNoCheck.Checked
        ChkVersandArchivNichtVorhanden.Enabled = Not ChkVersandarchivNoCheck.Checked
        If Not ComboVersandarchiv.Enabled Then
            ComboVersandarchiv.Enabled = True
            ComboVersandarchiv.Select()
            ComboVersandarchiv.Enabled = False
        Else
            ComboVersandarchiv.Select()
        End If
        ' The TrackingID option is available only while Versandarchiv is being checked, so it
        ' follows this checkbox inversely.
        If ChkVersandarchivNoCheck.Checked Then
            ChkTrackingIDUebertragen.Enabled = False
        Else
            ChkTrackingIDUebertragen.Enabled = True
        End If
        SetVorschau()
    End Sub

    Private Sub ChkOPNoCheck_CheckedChanged(sender As Object, e As EventArgs) Handles ChkOPNoCheck.CheckedChanged
        ' Same enable and focus handling as for Versand, applied to the OP list.
        ComboOP.Enabled = Not ChkOPNoCheck.Checked
        ChkOPNichtVorhanden.Enabled = Not ChkOPNoCheck.Checked
        If Not ComboOP.Enabled Then
            ComboOP.Enabled = True
            ComboOP.Select()
            ComboOP.Enabled = False
        Else
            ComboOP.Select()
        End If
        SetVorschau()
    End Sub

    Private Sub ChkOPArchivNoCheck_CheckedChanged(sender As Object, e As EventArgs) Handles ChkOPArchivNoCheck.CheckedChanged
        ' Same enable and focus handling, applied to the OPArchiv list.
        ComboOPArchiv.Enabled = Not ChkOPArchivNoCheck.Checked
        ChkOPArchivNichtVorhanden.Enabled = Not ChkOPArchivNoCheck.Checked
        If Not ComboOPArchiv.Enabled Then
            ComboOPArchiv.Enabled = True
            ComboOPArchiv.Select()
            ComboOPArchiv.Enabled = False
        Else
            ComboOPArchiv.Select()
        End If
        SetVorschau()
    End Sub

    Private Sub ChkVorgangNichtVorhanden_CheckedChanged(sender As Object, e As EventArgs) Handles ChkVorgangNichtVorhanden.CheckedChanged
        ' Moves focus to the related input before SetVorschau, so that input's focus handlers run
        ' and the field the setting refers to is the active one.
        TxtVorgang.Select()
        SetVorschau()
    End Sub

    Private Sub ChkVorgangArchivNichtVorhanden_CheckedChanged(sender As Object, e As EventArgs) Handles ChkVorgangarchivNichtVorhanden.CheckedChanged
        TxtVorgangarchiv.Select()
        SetVorschau()
    End Sub

    Private Sub ChkVersandNichtVorhanden_CheckedChanged(sender As Object, e As EventArgs) Handles ChkVersandNichtVorhanden.CheckedChanged
        ComboVersand.Select()
        SetVorschau()
    End Sub

    Private Sub ChkVersandArchivNichtVorhanden_CheckedChanged(sender As Object, e As EventArgs) Handles ChkVersandArchivNichtVorhanden.CheckedChanged
        ComboVersandarchiv.Select()
        SetVorschau()
    End Sub

    Private Sub ChkOPNichtVorhanden_CheckedChanged(sender As Object, e As EventArgs) Handles ChkOPNichtVorhanden.CheckedChanged
        ComboOP.Select()
        SetVorschau()
    End Sub

    Private Sub ChkOPArchivNichtVorhanden_CheckedChanged(sender As Object, e As EventArgs) Handles ChkOPArchivNichtVorhanden.CheckedChanged
        ComboOPArchiv.Select()
        SetVorschau()
    End Sub

    Private Sub TxtPrio_KeyPress(sender As Object, e As KeyPressEventArgs) Handles TxtPrio.KeyPress
        ' Only the codes 48 to 57 (digits 0 to 9) and 8 (Backspace) get through. For example, '5'
        ' (53) passes, while '-' (45) is blocked, so negative values cannot be typed.
        Dim keyAsc As Integer = Asc(e.KeyChar) ' get Asciicode of keypressed
        Select Case keyAsc
            Case 48 To 57, 8 ' 0-9, Backspace
                'alles ok
            Case Else  ' alle anderen sperren
                e.Handled = True
        End Select
    End Sub

    Private Sub ComboVersand_LostFocus(sender As Object, e As EventArgs) Handles ComboVersand.LostFocus
        ' Whenever the list loses focus, its display text is reset to this caption, whatever items
        ' are checked.
        ComboVersand.Text = "Vorgangarten die zum Versanddatensatz führen"
    End Sub

    Private Sub ComboVersandarchiv_LostFocus(sender As Object, e As EventArgs) Handles ComboVersandarchiv.LostFocus
        ComboVersandarchiv.Text = "Vorgangarten die zum Versandarchivdatensatz führen"
    End Sub

    Private Sub ComboOP_LostFocus(sender As Object, e As EventArgs) Handles ComboOP.LostFocus
        ComboOP.Text = "Vorgangarten die zum 'offene Posten' Datensatz führen"
    End Sub

    Private Sub ComboOPArchiv_LostFocus(sender As Object, e As EventArgs) Handles ComboOPArchiv.LostFocus
        ComboOPArchiv.Text = "Vorgangarten die zum 'offene PostenHistory' Datensatz führen"
    End Sub

    ''' <summary>
    ''' Moves focus through all six inputs in order, enabling disabled ones only for the moment of
    ''' selection. Each Select takes focus from the previous input, so the focus handlers of each
    ''' one run before the overall condition is evaluated.
    ''' </summary>
    Private Sub CmdRefreshGesamtbedingung_Click(sender As Object, e As EventArgs) Handles CmdRefreshGesamtbedingung.Click
        If TxtVorgang.Enabled = False Then
            TxtVorgang.Enabled = True
            TxtVorgang.Select()
            TxtVorgang.Enabled = False
        Else
            TxtVorgang.Select()
        End If
        If TxtVorgangarchiv.Enabled = False Then
            TxtVorgangarchiv.Enabled = True
            TxtVorgangarchiv.Select()
            TxtVorgangarchiv.Enabled = False
        Else
            TxtVorgangarchiv.Select()
        End If
        If ComboVersand.Enabled = False Then
            ComboVersand.Enabled = True
            ComboVersand.Select()
            ComboVersand.Enabled = False
        Else
            ComboVersand.Select()
        End If
        If ComboVersandarchiv.Enabled = False Then
            ComboVersandarchiv.Enabled = True
            ComboVersandarchiv.Select()
            ComboVersandarchiv.Enabled = False
        Else
            ComboVersandarchiv.Select()
        End If
        If ComboOP.Enabled = False Then
            ComboOP.Enabled = True
            ComboOP.Select()
            ComboOP.Enabled = False
        Else
            ComboOP.Select()
        End If
        If ComboOPArchiv.Enabled = False Then
            ComboOPArchiv.Enabled = True
            ComboOPArchiv.Select()
            ComboOPArchiv.Enabled = False
        Else
            ComboOPArchiv.Select()
        End If
        Refreshgesamtbedingung()
    End Sub

    Public Sub Refreshgesamtbedingung()
        ' All six preview texts must equal "true" after trimming, ignoring case. " True " counts,
        ' but an empty box or any other text makes the result false. And does not short-circuit,
        ' so all six are always read.
        If TxtVorgangVorschau.Text.Trim.ToUpper = "TRUE" And
                TxtVorgangarchivVorschau.Text.Trim.ToUpper = "TRUE" And
                TxtVersandVorschau.Text.Trim.ToUpper = "TRUE" And
                TxtVersandArchivVorschau.Text.Trim.ToUpper = "TRUE" And
                TxtOPVorschau.Text.Trim.ToUpper = "TRUE" And
                TxtOPArchivVorschau.Text.Trim.ToUpper = "TRUE" Then
            ' Writes lowercase "true" or "false" and colours the box green or pink to match.
            TxtGesamtbedingung.Text = "true"
            TxtGesamtbedingung.BackColor = System.Drawing.Color.LightGreen
        Else
            TxtGesamtbedingung.Text = "false"
            TxtGesamtbedingung.BackColor = System.Drawing.Color.LightPink
        End If
    End Sub


End Class
