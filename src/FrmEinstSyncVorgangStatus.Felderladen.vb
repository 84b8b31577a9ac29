' Loads the stored settings of one order status into this form and highlights the formula field
' being edited. Felderladen takes the status picked in LBoxStatus and the area picked by the radio
' buttons, queries the VorgangStatus table through FBFillDataset, and copies the first matching
' row into checkboxes, text fields and the check states of four multi-select dropdowns. The time
' range is not read from that row but from program parameters kept per area. StatusGotFocus
' handles focus on fields tagged "FORMEL": it repaints those in AlleControls white, paints the
' sender light green, stores it in AktuellesControl and then calls SetVorschau.
Imports PureComponents.EntrySet

Partial Public Class FrmEinstSyncVorgangStatus
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Only a TextBox or MultiListDropDown whose Tag is "FORMEL" gets past these checks. Any other
    ''' sender returns at once, leaving the colours and AktuellesControl unchanged.
    ''' </summary>
    Private Sub StatusGotFocus(ByVal sender As Object, ByVal e As System.EventArgs)
        If TypeOf (sender) Is TextBox Then
            If CType(sender, TextBox).Tag.ToString <> "FORMEL" Then
                Exit Sub
            End If
        ElseIf TypeOf (sender) Is Lists.MultiListDropDown Then
            If CType(sender, Lists.MultiListDropDown).Tag.ToString <> "FORMEL" Then
                Exit Sub
            End If
        Else
            Exit Sub
        End If
        ' Resets every FORMEL-tagged control in AlleControls to white before the sender is painted
        ' green, so the sender ends up as the only highlighted formula field among them.
        For Each ctl In AlleControls
            If Not IsNothing(ctl.Tag) Then
                If ctl.Tag.ToString = "FORMEL" Then
                    If TypeOf (ctl) Is TextBox Then
                        CType(ctl, TextBox).BackColor = Color.White
                    ElseIf TypeOf (ctl) Is Lists.MultiListDropDown Then
                        ' The dropdown's background is changed through its Style object rather
                        ' than through a BackColor property on the control itself.
                        CType(ctl, Lists.MultiListDropDown).Style.BackColor = Color.White
                    End If
                End If
            End If
        Next
        If TypeOf (sender) Is TextBox Then
            CType(sender, TextBox).BackColor = Color.LightGreen
        ElseIf TypeOf (sender) Is Lists.MultiListDropDown Then
            CType(sender, Lists.MultiListDropDown).Style.BackColor = Color.LightGreen
        End If
        ' The focused field is stored before SetVorschau runs, so it is already current when the
        ' preview is refreshed.
        AktuellesControl = sender
        SetVorschau()
    End Sub

    ''' <summary>
    ''' Fills the form from the database row of the selected status. It needs LBoxStatus to have a
    ''' selected item. Whether the query succeeds, finds nothing or is skipped, control always
    ''' reaches the cursor reset at the end. On either failure path the controls keep whatever
    ''' values they held before.
    ''' </summary>
    Public Sub Felderladen()
        Dim SQLString As String
        Dim TempValue As String
        Dim TmpStatus As String
        Dim ZeileStatus As DataRow
        Dim TmpPrio As Integer

        Dim StatusHashSet As New HashSet(Of String) 'HashSet anlegen, gehashter Versand String
        Dim Versandarray() As String
        Dim VersandarchivHashSet As New HashSet(Of String)
        Dim Versandarchivarray() As String
        Dim OPHashSet As New HashSet(Of String)
        Dim OParray() As String
        Dim OPArchivHashSet As New HashSet(Of String)
        Dim OPArchivarray() As String

        ' An empty status name skips all loading and goes straight to the cursor reset.
        TmpStatus = LBoxStatus.SelectedItem.ToString
        Protokoll.WriteEntryProcedure("Die Status-Werte für: " & TmpStatus & " werden eingelesen.", 10)

        If TmpStatus <> "" Then

            ' Single quotes in the name are doubled so the name stays one SQL string literal. The
            ' Bereich literal is appended below by whichever area radio button is checked:
            ' BESTELL, LIEFER or BEZAHL.
            SQLString = "Select * from VorgangStatus where VorgangStatus.VorgangStatus='" & TmpStatus.Replace("'", "''") & "' and Vorgangstatus.Bereich="

            If RadBestellstatus.Checked = True Then
                SQLString = SQLString & "'BESTELL';"
            End If
            If RadLieferstatus.Checked = True Then
                SQLString = SQLString & "'LIEFER';"
            End If
            If RadBezahlstatus.Checked = True Then
                SQLString = SQLString & "'BEZAHL';"
            End If


            ' The result lands in FBDataset as table "VorgangStatus". It is checked in two stages:
            ' a missing table and an empty table each log the SQL text and warn the user, with
            ' different messages.
            FBFillDataset("VorgangStatus", 27, "", SQLString, "", Nothing, Nothing)
            If IsNothing(FBDataset.Tables.Item("VorgangStatus")) Then
                Meldung = "Es konnten keine Grundaten eingelesen werden. Aktualisieren Sie den Status"
                Protokoll.WriteErrorEntry("Die SQL Abfrage hat ein (nothing) Ergebnis geliefert, das darf nicht sein: " & SQLString)
                MessageBox.Show(Meldung)
            Else
                If FBDataset.Tables.Item("VorgangStatus").Rows.Count = 0 Then
                    Protokoll.WriteErrorEntry("Die SQL Abfrage hat ein leeres Ergebnis geliefert, das darf nicht sein: " & SQLString)
                    MessageBox.Show("Hier stimmt was nicht - der Eintrag '" & TmpStatus & "' konnte nicht gefunden werden. Bitte aktualisieren Sie den Status!")
                Else
                    ' Only the first row is used. Any further rows with the same status and area
                    ' are ignored.
                    ZeileStatus = FBDataset.Tables.Item("VorgangStatus").Rows.Item(0)

                    LblID.Text = ZeileStatus.Item("ID").ToString

                    ' Integer flag columns map to checkboxes in the same way throughout this
                    ' method. Only the value 1 checks the box; DBNull becomes 0 through the
                    ' default of IntegerNotDBNull, and any other value unchecks it.
                    If IntegerNotDBNull(ZeileStatus.Item("StatusNever"), 0) = 1 Then
                        ChkStatusNever.Checked = True
                    Else
                        ChkStatusNever.Checked = False
                    End If

                    If IntegerNotDBNull(ZeileStatus.Item("StatusFinal"), 0) = 1 Then
                        ChkStatusFinal.Checked = True
                    Else
                        ChkStatusFinal.Checked = False
                    End If

                    TxtVorgabe.Text = StringNOTDBNull(ZeileStatus.Item("Vorgabe"), "")

                    ' The time range belongs to the area, not to the status row, so every status
                    ' in one area shows the same values. An empty parameter falls back to "00".
                    ' For example, with STATUS_BESTELL_UHRZEITBIS empty, ComboUhrzeitBis shows
                    ' "00".
                    If RadBestellstatus.Checked = True Then
                        TempValue = FBGetProgrammParameter("STATUS_BESTELL_UHRZEITVON", FBProgramParameterType.STRING, "APPPARAMETER", Nothing).ToString
                        If TempValue = "" Then
                            TempValue = "00"
                        End If
                        ComboUhrzeitVon.Text = TempValue

                        TempValue = FBGetProgrammParameter("STATUS_BESTELL_UHRZEITBIS", FBProgramParameterType.STRING, "APPPARAMETER", Nothing).ToString
                        If TempValue = "" Then
                            TempValue = "00"
                        End If
                        ComboUhrzeitBis.Text = TempValue
                    End If

                    If RadBezahlstatus.Checked = True Then
                        TempValue = FBGetProgrammParameter("STATUS_BEZAHL_UHRZEITVON", FBProgramParameterType.STRING, "APPPARAMETER", Nothing).ToString
                        If TempValue = "" Then
                            TempValue = "00"
                        End If
                        ComboUhrzeitVon.Text = TempValue

                        TempValue = FBGetProgrammParameter("STATUS_BEZAHL_UHRZEITBIS", FBProgramParameterType.STRING, "APPPARAMETER", Nothing).ToString
                        If TempValue = "" Then
                            TempValue = "00"
                        End If
                        ComboUhrzeitBis.Text = TempValue
                    End If

                    If RadLieferstatus.Checked = True Then
                        TempValue = FBGetProgrammParameter("STATUS_LIEFER_UHRZEITVON", FBProgramParameterType.STRING, "APPPARAMETER", Nothing).ToString
                        If TempValue = "" Then
                            TempValue = "00"
                        End If
                        ComboUhrzeitVon.Text = TempValue

                        TempValue = FBGetProgrammParameter("STATUS_LIEFER_UHRZEITBIS", FBProgramParameterType.STRING, "APPPARAMETER", Nothing).ToString
                        If TempValue = "" Then
                            TempValue = "00"
                        End If
                        ComboUhrzeitBis.Text = TempValue
                    End If


                    'Prio-Feld füllen
                    TmpPrio = IntegerNotDBNull(ZeileStatus.Item("Prio"), 0)
                    ' A NULL priority is shown as "0".
                    TxtPrio.Text = TmpPrio.ToString

                    If IntegerNotDBNull(ZeileStatus.Item("VorgangNoCheck"), 0) = 1 Then
                        ChkVorgangNoCheck.Checked = True
                    Else
                        ChkVorgangNoCheck.Checked = False
                    End If
                    If IntegerNotDBNull(ZeileStatus.Item("VorgangNichtVorhanden"), 0) = 1 Then
                        ChkVorgangNichtVorhanden.Checked = True
                    Else
                        ChkVorgangNichtVorhanden.Checked = False
                    End If
                    TxtVorgang.Text = StringNOTDBNull(ZeileStatus.Item("Vorgang"), "")

                    If IntegerNotDBNull(ZeileStatus.Item("VorgangArchivNoCheck"), 0) = 1 Then
                        ChkVorgangArchivNoCheck.Checked = True
                    Else
                        ChkVorgangArchivNoCheck.Checked = False
                    End If
                    If IntegerNotDBNull(ZeileStatus.Item("VorgangArchivNichtVorhanden"), 0) = 1 Then
                        ChkVorgangarchivNichtVorhanden.Checked = True
                    Else
                        ChkVorgangarchivNichtVorhanden.Checked = False
                    End If
                    TxtVorgangarchiv.Text = StringNOTDBNull(ZeileStatus.Item("VorgangArchiv"), "")

                    If IntegerNotDBNull(ZeileStatus.Item("VersandNoCheck"), 0) = 1 Then
                        ChkVersandNoCheck.Checked = True
                    Else
                        ChkVersandNoCheck.Checked = False
                    End If
                    If IntegerNotDBNull(ZeileStatus.Item("VersandNichtVorhanden"), 0) = 1 Then
                        ChkVersandNichtVorhanden.Checked = True
                    Else
                        ChkVersandNichtVorhanden.Checked = False
                    End If

                    ' The Versand column holds a comma-separated list of keys. "A,B" becomes the
                    ' set {"A","B"}, and an empty column becomes a set holding only the empty
                    ' string. Parts are not trimmed, so "A, B" yields " B", which does not match
                    ' an item key "B".
                    TempValue = StringNOTDBNull(ZeileStatus.Item("Versand"), "")
                    Versandarray = TempValue.Split(",")
                    StatusHashSet = New HashSet(Of String)(Versandarray)

                    ' Each dropdown item's key is the text before its first comma. For example,
                    ' "A,Beschreibung" gives "A", and that item is checked exactly when the set
                    ' contains "A". Items whose text has no comma are skipped and keep their
                    ' current check state.
                    For Each checkedItem As Lists.MultiListItem In ComboVersand.Items
                        TempValue = checkedItem.Text
                        If TempValue.Contains(",") = True Then
                            Try
                                ' InStr is 1-based, so the comma position minus one is the number
                                ' of characters before it; a leading comma gives an empty key. If
                                ' this throws, the error is logged and the full item text is used
                                ' for the lookup.
                                TempValue = Strings.Left(TempValue, InStr(TempValue, ",") - 1)
                            Catch Ex As Exception
                                Protokoll.WriteErrorEntry("Fehler beim Versuch eine Vorgangart aufzunehmen: " & TempValue & vbNewLine & Ex.Message)
                            End Try

                            If StatusHashSet.Contains(TempValue) Then
                                checkedItem.CheckState = CheckState.Checked
                            Else
                                checkedItem.CheckState = CheckState.Unchecked
                            End If
                        End If
                    Next

                    ' The tracking-ID option starts out enabled only when VersandArchivNoCheck is
                    ' not set.
                    If IntegerNotDBNull(ZeileStatus.Item("VersandArchivNoCheck"), 0) = 1 Then
                        ChkVersandarchivNoCheck.Checked = True
                        ChkTrackingIDUebertragen.Enabled = False
                    Else
                        ChkVersandarchivNoCheck.Checked = False
                        ChkTrackingIDUebertragen.Enabled = True
                    End If
                    ' A checked StatusNever also disables the tracking-ID option. Both conditions
                    ' are checked after the flags are loaded, so this check must stay after both
                    ' checkboxes are set.
                    If ChkStatusNever.Checked = True Or ChkVersandarchivNoCheck.Checked = True Then
                        ChkTrackingIDUebertragen.Enabled = False
                    End If

                    If IntegerNotDBNull(ZeileStatus.Item("VersandArchivNichtVorhanden"), 0) = 1 Then
                        ChkVersandArchivNichtVorhanden.Checked = True
                    Else
                        ChkVersandArchivNichtVorhanden.Checked = False
                    End If

                    ' Same list-to-check-state mapping as for Versand, applied to the
                    ' Versandarchiv column and ComboVersandarchiv.
                    TempValue = StringNOTDBNull(ZeileStatus.Item("Versandarchiv"), "")
                    Versandarchivarray = TempValue.Split(",")
                    VersandarchivHashSet = New HashSet(Of String)(Versandarchivarray)

                    For Each checkedItem As Lists.MultiListItem In ComboVersandarchiv.Items
                        TempValue = checkedItem.Text
                        If TempValue.Contains(",") = True Then
                            Try
                                TempValue = Strings.Left(TempValue, InStr(TempValue, ",") - 1)
                            Catch Ex As Exception
                                Protokoll.WriteErrorEntry("Fehler beim Versuch eine Vorgangart aufzunehmen: " & TempValue & vbNewLine & Ex.Message)
                            End Try

                            If VersandarchivHashSet.Contains(TempValue) Then
                                checkedItem.CheckState = CheckState.Checked
                            Else
                                checkedItem.CheckState = CheckState.Unchecked
                            End If
                        End If
                    Next

                    If IntegerNotDBNull(ZeileStatus.Item("OPNoCheck"), 0) = 1 Then
                        ChkOPNoCheck.Checked = True
                    Else
                        ChkOPNoCheck.Checked = False
                    End If
                    If IntegerNotDBNull(ZeileStatus.Item("OPNichtVorhanden"), 0) = 1 Then
                        ChkOPNichtVorhanden.Checked = True
                    Else
                        ChkOPNichtVorhanden.Checked = False
                    End If

                    ' Same mapping again, from the OP column to ComboOP.
                    TempValue = StringNOTDBNull(ZeileStatus.Item("OP"), "")
                    OParray = TempValue.Split(",")
                    OPHashSet = New HashSet(Of String)(OParray)

                    For Each checkedItem As Lists.MultiListItem In ComboOP.Items
                        TempValue = checkedItem.Text
                        If TempValue.Contains(",") = True Then
                            Try
                                TempValue = Strings.Left(TempValue, InStr(TempValue, ",") - 1)
                            Catch Ex As Exception
                                Protokoll.WriteErrorEntry("Fehler beim Versuch eine Vorgangart aufzunehmen: " & TempValue & vbNewLine & Ex.Message)
                            End Try

                            If OPHashSet.Contains(TempValue) Then
                                checkedItem.CheckState = CheckState.Checked
                            Else
                                checkedItem.CheckState = CheckState.Unchecked
                            End If
                        End If
                    Next

                    If IntegerNotDBNull(ZeileStatus.Item("OPArchivNoCheck"), 0) = 1 Then
                        ChkOPArchivNoCheck.Checked = True
                    Else
                        ChkOPArchivNoCheck.Checked = False
                    End If
                    If IntegerNotDBNull(ZeileStatus.Item("OPArchivNichtVorhanden"), 0) = 1 Then
                        ChkOPArchivNichtVorhanden.Checked = True
                    Else
                        ChkOPArchivNichtVorhanden.Checked = False
                    End If

                    ' Same mapping for the OPArchiv column and ComboOPArchiv; unlisted keys end up
                    ' unchecked here as well.
                    TempValue = StringNOTDBNull(ZeileStatus.Item("OPArchiv"), "")
                    OPArchivarray = TempValue.Split(",")
                    OPArchivHashSet = New HashSet(Of String)(OPArchivarray)

                    For Each checkedItem As Lists.MultiListItem In ComboOPArchiv.Items
                        TempValue = checkedItem.Text
                        If TempValue.Contains(",") = True Then
                            Try
                                TempValue = Strings.Left(TempValue, InStr(TempValue, ",") - 1)
                            Catch Ex As Exception
                                Protokoll.WriteErrorEntry("Fehler beim Versuch eine Vorgangart aufzunehmen: " & TempValue & vbNewLine & Ex.Message)
                            End Try

                            If OPArchivHashSet.Contains(TempValue) Then
                                checkedItem.CheckState = CheckState.Checked
                            Else
                                checkedItem.CheckState = CheckState.Unchecked
                            End If
                        End If
                    Next

                End If

            End If

        End If


        ' Reached on every path, including an empty status name and a failed or empty query, so
        ' the cursor is always back to default when this method returns normally.
        Me.Cursor = Cursors.Default
    End Sub


End Class
