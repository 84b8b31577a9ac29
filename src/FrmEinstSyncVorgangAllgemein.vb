' Settings form that chooses which field and which index of the VORGANG table hold the web shop
' order ID. On Shown it loads the stored parameters, fills one combo with WIDESTRING selection
' fields and another with the table's indices, then preselects the entries that match the stored
' names in the hidden text boxes. Choosing a combo entry writes its leading name back into the
' text box, and those text boxes are saved on closing. The unlock button toggles which controls
' are enabled. A separate button copies the old WSHOPID column into the chosen field in VORGANG
' and VORGANGARCHIV, keeping each record's last-change date.
Imports System.Windows.Forms.VisualStyles.VisualStyleElement.ProgressBar
Imports BpNT

Public Class FrmEinstSyncVorgangAllgemein
    ''' <summary>
    ''' Form values are saved under APPPARAMETER first. The field mapping is rewritten only while
    ''' the copy button is enabled, which the unlock toggle uses as its unlocked state.
    ''' </summary>
    Private Sub FrmEinstSyncAllgemein_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        Pure_Formularfelder_Schreiben(Me, "APPPARAMETER", Nothing, Nothing)
        If CmdWebshopInSelFeld.Enabled = True Then
            Feldzuweisung_setzen()
        End If
    End Sub

    Private Sub FrmEinstSyncAllgemein_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        ' Stored values are loaded before the defaults below, so the defaults only fill empty
        ' boxes and Comboseleintragen matches against the stored names.
        Pure_Formularfelder_Laden(Me, "APPPARAMETER", Nothing, Nothing)

        ' An empty value falls back to WSHOPID, which matches the first entry added to each combo.
        If TxtBPVorgang_WSHOPIDFeld.Text = "" Then TxtBPVorgang_WSHOPIDFeld.Text = "WSHOPID"
        If TxtBPVorgang_WSHOPIDIndex.Text = "" Then TxtBPVorgang_WSHOPIDIndex.Text = "WSHOPID"

        ' Outside the IDE both text boxes are shrunk to zero size. They still hold the names the
        ' code reads and writes, but the user sees and uses only the combos.
        If IsIde() = False Then
            TxtBPVorgang_WSHOPIDFeld.Size = New Size(0, 0)
            TxtBPVorgang_WSHOPIDIndex.Size = New Size(0, 0)
        End If

        ' Die Combobox mit den Feldern in der Tabelle VORGANG füllen:
        ComboBPVorgang_WSHOPIDFeld.Items.Clear()
        ' Every entry has the form "NAME - description". Comboseleintragen and both
        ' SelectedIndexChanged handlers rely on the name being the text before the first hyphen or
        ' space.
        ComboBPVorgang_WSHOPIDFeld.Items.Add("WSHOPID - das bekannte Feld für die WebshopID")
        Dim strIndizes As String
        Protokoll.WriteEntry("Es gibt insgesamt: " & BPSelFeldVorgang.Count.ToString & " Selektionsfelder in der Tabelle VORGANG", Protokolldatei.Loglevel.Debug)
        For Each SelFeldEintrag As DictionaryEntry In BPSelFeldVorgang
            ' BPSelFeld is not declared in this method. It is overwritten for each entry and keeps
            ' the last one after the loop.
            BPSelFeld = CType(SelFeldEintrag.Value, BPSelFeldStruct)
            ' Only WIDESTRING selection fields can hold the ID; other types are logged and left
            ' out. For example, SelNumber 3 with info "Ref" becomes "SEL3 - Ref".
            If BPSelFeld.Fieldtype.ToUpper = "WIDESTRING" Then
                strIndizes = "SEL" & BPSelFeld.SelNumber & " - " & BPSelFeld.Fieldinfo
                ComboBPVorgang_WSHOPIDFeld.Items.Add(strIndizes)
            Else
                Protokoll.WriteEntry("Das Selektionsfeld SEL" & BPSelFeld.SelNumber.ToString & " ist keines vom Typ WIDESTRING sondern: " & BPSelFeld.Fieldtype.ToUpper, Protokolldatei.Loglevel.Debug)
            End If
        Next

        ' Nun den bisherigen Index eintragen, auf der Suche ist:
        ComboBPVorgang_WSHOPIDIndex.Items.Clear()
        ComboBPVorgang_WSHOPIDIndex.Items.Add("WSHOPID - der bekannte Index für die WebshopID")
        ' die Combobox mit den Indexfeldern der Tabelle VORGANG füllen:
        For Each AutoIndex As AutoIndexInfo In BPapp.DataSetInfos("Vorgang").Indices
            ' hier werden die Felder in der Bedankung eingefügt:
            strIndizes = ""
            For i As Integer = 0 To AutoIndex.IndexFields.Count - 1
                ' IndexFields is indexed by position through CObj(i), which collects the field
                ' names with a trailing comma after each.
                strIndizes = strIndizes & AutoIndex.IndexFields(CObj(i)).Name & ","
            Next
            ' The last comma is dropped, so an index with fields A and B reads "NAME - Info >>>
            ' A,B".
            If strIndizes.EndsWith(",") = True Then strIndizes = Strings.Left(strIndizes, strIndizes.Length - 1)
            strIndizes = AutoIndex.Name & " - " & AutoIndex.Info & " >>> " & strIndizes
            ComboBPVorgang_WSHOPIDIndex.Items.Add(strIndizes)
        Next

        ' Preselection runs after both lists are filled. Setting SelectedIndex fires the
        ' SelectedIndexChanged handlers, so a stored SEL field already triggers
        ' Feldzuweisung_setzen while the form is being shown.
        Comboseleintragen()
    End Sub

    Private Sub CmdBearbeitungFreischalten_Click(sender As Object, e As EventArgs) Handles CmdBearbeitungFreischalten.Click
        ' The enabled state of this label serves as the toggle flag, and all six controls switch
        ' together. The warning appears only when unlocking.
        If LblBPVorgang_WSHOPIDFeld.Enabled = True Then
            LblBPVorgang_WSHOPIDFeld.Enabled = False
            LblBPVorgang_WSHOPIDIndex.Enabled = False
            LblWebshopInSelFeld.Enabled = False
            CmdWebshopInSelFeld.Enabled = False
            ComboBPVorgang_WSHOPIDFeld.Enabled = False
            ComboBPVorgang_WSHOPIDIndex.Enabled = False
        Else
            MessageBox.Show("Diese Einstellungen sollten nur mit Bedacht verändert werden!")
            LblBPVorgang_WSHOPIDFeld.Enabled = True
            LblBPVorgang_WSHOPIDIndex.Enabled = True
            LblWebshopInSelFeld.Enabled = True
            CmdWebshopInSelFeld.Enabled = True
            ComboBPVorgang_WSHOPIDFeld.Enabled = True
            ComboBPVorgang_WSHOPIDIndex.Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' For each combo, this selects the first item whose trimmed text before the first hyphen
    ''' equals the trimmed text box value. If nothing matches, the selection stays as it is.
    ''' </summary>
    Public Sub Comboseleintragen()
        Dim strLookfor As String = ""
        Dim Zähler1 As Integer = 0
        strLookfor = Trim(TxtBPVorgang_WSHOPIDFeld.Text)
        For Zähler1 = 0 To ComboBPVorgang_WSHOPIDFeld.Items.Count - 1
            Try
                ' Example: for "SEL3 - Ref", InStr gives 5, Left takes "SEL3 ", and Trim gives
                ' "SEL3". An item without a hyphen makes Left get length -1 and throw, and the
                ' empty Catch then skips that item.
                If Trim(Strings.Left(ComboBPVorgang_WSHOPIDFeld.Items(Zähler1).ToString, InStr(ComboBPVorgang_WSHOPIDFeld.Items(Zähler1).ToString, "-") - 1)) = strLookfor Then
                    ComboBPVorgang_WSHOPIDFeld.SelectedIndex = Zähler1
                    Exit For
                End If
            Catch ex As Exception
            End Try
        Next

        strLookfor = Trim(TxtBPVorgang_WSHOPIDIndex.Text)
        For Zähler1 = 0 To ComboBPVorgang_WSHOPIDIndex.Items.Count - 1
            Try
                If Trim(Strings.Left(ComboBPVorgang_WSHOPIDIndex.Items(Zähler1).ToString, InStr(ComboBPVorgang_WSHOPIDIndex.Items(Zähler1).ToString, "-") - 1)) = strLookfor Then
                    ComboBPVorgang_WSHOPIDIndex.SelectedIndex = Zähler1
                    Exit For
                End If
            Catch ex As Exception
            End Try
        Next
    End Sub

    Private Sub ComboBPVorgang_WSHOPIDFeld_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ComboBPVorgang_WSHOPIDFeld.SelectedIndexChanged
        Dim pruefstring As String = ""
        ' The name part is parsed the same way as in Comboseleintragen. An empty name or five
        ' dashes ends the handler without changing anything.
        pruefstring = Strings.Left(ComboBPVorgang_WSHOPIDFeld.Text, InStr(ComboBPVorgang_WSHOPIDFeld.Text, "-") - 1).Trim
        If pruefstring = "" Or pruefstring = "-----" Then
            Exit Sub
        End If
        ' The stored name is the text up to the first space, so "SEL3 - Ref" gives "SEL3". The
        ' mapping is then updated on every selection, including programmatic ones.
        TxtBPVorgang_WSHOPIDFeld.Text = Strings.Left(ComboBPVorgang_WSHOPIDFeld.Text, InStr(ComboBPVorgang_WSHOPIDFeld.Text, " ")).Trim
        Feldzuweisung_setzen()
    End Sub

    Private Sub ComboBPVorgang_WSHOPIDIndex_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ComboBPVorgang_WSHOPIDIndex.SelectedIndexChanged
        ' The index name is parsed up to the first space, so "WSHOPID - der ..." stores "WSHOPID".
        ' Only the name is stored; no mapping table is touched.
        TxtBPVorgang_WSHOPIDIndex.Text = Strings.Left(ComboBPVorgang_WSHOPIDIndex.Text, InStr(ComboBPVorgang_WSHOPIDIndex.Text, " ")).Trim
    End Sub

    ''' <summary>
    ''' The copy runs only if WSHOPID still exists in both VORGANG and VORGANGARCHIV and the user
    ''' confirms. No is the default button.
    ''' </summary>
    Private Sub CmdWebshopInSelFeld_Click(sender As Object, e As EventArgs) Handles CmdWebshopInSelFeld.Click

        ' Zunächst einmal testen, ob WSHOPID in der Tabelle Vorgang und Vorgangarchiv geführt wird
        If BPFieldExists(BPTabellenname_Auswahl.VORGANG, "WSHOPID") = False Then
            Meldung = "Das Feld: WSHOPID in der Tabelle Vorgänge existiert nicht - hier kann nichts übernommen werden."
            Meldung = Meldung & vbNewLine
            Meldung = Meldung & "Die Funktion hätte aus dem bisherigen Wert WSHOPID der Tabelle VORGANG die Daten in das eigene Selektionsfeld kopiert. Da Microtech das Feld WSHOPID schon gelöscht hat, funktioniert das hier nicht mehr."
            MessageBox.Show(Meldung)
        ElseIf BPFieldExists(BPTabellenname_Auswahl.VORGANGARCHIV, "WSHOPID") = False Then
            Meldung = "Das Feld: WSHOPID in der Tabelle Vorgangarchiv existiert nicht - hier kann nichts übernommen werden."
            Meldung = Meldung & vbNewLine
            Meldung = Meldung & "Die Funktion hätte aus dem bisherigen Wert WSHOPID die Daten in das eigene Selektionsfeld kopiert. Da Microtech das Feld WSHOPID schon gelöscht hat, funktioniert das hier nicht mehr."
            MessageBox.Show(Meldung)
        Else
            Meldung = "Diese Funktion übernimmt die Information aus dem bisherigen Feld: WSHOPID in das neue Feld: " & TxtBPVorgang_WSHOPIDFeld.Text & vbNewLine
            Meldung = Meldung & "Dieser Vorgang kann beliebig wiederholt werden." & vbNewLine
            Meldung = Meldung & "Das 'letzte Änderungsdatum' wird NICHT verändert, somit müssen Daten nicht erneut in den Shop geladen werden."

            If MessageBox.Show(Meldung, "übernehmen?", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) <> DialogResult.No Then
                Dim dDatum As Date
                ' Any active range is cancelled first so that First/Next walks every record of the
                ' table.
                If BPVorgang.IsRanged = True Then BPVorgang.CancelRange()
                PBarFortschritt.Minimum = 0
                ' The maximum is one above the record count, and the loop adds one per record, so
                ' Value ends at RecordCount and stays within range.
                PBarFortschritt.Maximum = BPVorgang.RecordCount + 1
                PBarFortschritt.Value = 0
                PBarFortschritt.Visible = True
                BPVorgang.First()
                Do Until BPVorgang.Eof = True
                    ' The last-change date is read before Edit so it can be put back. A null value
                    ' becomes 1/1/1900.
                    dDatum = DateNOTDBNull(BPVorgang.Fields("LtzAend").Value, #1/1/1900#)
                    BPVorgang.Edit()
                    ' With automatic dating off, SetupLtzAendDat restores the old date before
                    ' Post, so the copied records keep their original change date. Automatic
                    ' dating is switched back on after the loop.
                    BPVorgang.AutoSetSatzDatum = False
                    ' The target field name comes from the text box, for example "SEL3", and
                    ' receives the WSHOPID value record by record.
                    BPVorgang.Fields(TxtBPVorgang_WSHOPIDFeld.Text).Value = BPVorgang.Fields("WSHOPID").Value
                    BPVorgang.SetupLtzAendDat(dDatum)
                    BPVorgang.Post()
                    PBarFortschritt.Value += 1
                    BPVorgang.Next()
                Loop
                BPVorgang.AutoSetSatzDatum = True

                ' The archive table goes through the same steps, reusing the progress bar from
                ' zero.
                If BPVorgangarchiv.IsRanged = True Then BPVorgangarchiv.CancelRange()
                PBarFortschritt.Minimum = 0
                PBarFortschritt.Maximum = BPVorgangarchiv.RecordCount + 1
                PBarFortschritt.Value = 0
                PBarFortschritt.Visible = True
                BPVorgangarchiv.First()
                Do Until BPVorgangarchiv.Eof = True
                    dDatum = DateNOTDBNull(BPVorgangarchiv.Fields("LtzAend").Value, #1/1/1900#)
                    BPVorgangarchiv.Edit()
                    BPVorgangarchiv.AutoSetSatzDatum = False
                    BPVorgangarchiv.Fields(TxtBPVorgang_WSHOPIDFeld.Text).Value = BPVorgangarchiv.Fields("WSHOPID").Value
                    BPVorgangarchiv.SetupLtzAendDat(dDatum)
                    BPVorgangarchiv.Post()
                    PBarFortschritt.Value += 1
                    BPVorgangarchiv.Next()
                Loop
                BPVorgangarchiv.AutoSetSatzDatum = True

            End If
        End If
        ' The progress bar is hidden on every path, including the two refusal messages and a No
        ' answer.
        PBarFortschritt.Visible = False
    End Sub

    ''' <summary>
    ''' Acts only when the chosen field name starts with SEL, and always for the VORGANG target with
    ''' direction DOWN. It first unlocks all STRING SEL fields, then inserts a mapping row for the
    ''' chosen field if none exists, then locks that row and maps it to order.order_id.
    ''' </summary>
    Public Sub Feldzuweisung_setzen()
        ' Nun in der Feldzuweisungstabelle dafür sorgen, dass WSHOPID aktualisiert wird:
        Dim SQLBefehl As String = ""
        Dim Message As String = ""
        If ((TxtBPVorgang_WSHOPIDFeld.Text.StartsWith("SEL"))) Then
            ' Resetting Gesperrt on every SEL string row releases a previously chosen field. Only
            ' the field chosen now ends up locked after the final update.
            SQLBefehl = "Update FELDZUWEISUNGEN set Gesperrt=" & ChrW(39) & "FALSE" & ChrW(39) & " where " & "Feldzuweisungen.Feldname LIKE " & ChrW(39) & "SEL%" & ChrW(39) & " AND Feldzuweisungen.Feldtyp=" & ChrW(39) & "STRING" & ChrW(39) & " and Zieltabelle=" & ChrW(39) & "VORGANG" & ChrW(39) & ";"
            Message = ""
            FBExecuteSQLNonQuery(SQLBefehl, Nothing, Message)

            ' An ID of 0 is taken to mean that no DOWN row exists yet for this field name. Single
            ' quotes in the name are doubled for the SQL literal.
            If FBGetIDVALUE("Select ID from Feldzuweisungen where " &
                                    "Feldname=" & ChrW(39) & TxtBPVorgang_WSHOPIDFeld.Text.ToUpper.Replace("'", "''") & ChrW(39) & " and " &
                                    "Zieltabelle=" & ChrW(39) & "VORGANG" & ChrW(39) & " and " &
                                    "UpOrDown=" & ChrW(39) & "DOWN" & ChrW(39) & ";", Nothing) = 0 Then
                ' The new row has type STRING, description WEBSHOPID and length 40, with an empty
                ' source table and empty mapping. The update below fills in the mapping.
                SQLBefehl = "Insert into FELDZUWEISUNGEN " &
                            "(" &
                            " Feldname, " &
                            "Feldtyp, " &
                            "Feldbeschreibung, " &
                            "Zieltabelle," &
                            "Quelltabelle," &
                            "Feldlaenge, " &
                            "Feldzuweisung, " &
                            "Vorgabe," &
                            "FeldNoUpdate," &
                            "HTML," &
                            "HTML_Schriftart," &
                            "Pflicht," &
                            "UpOrDown," &
                            "Inaktiv," &
                            "Invisible" &
                            ") values " &
                            "(" &
                            ChrW(39) & TxtBPVorgang_WSHOPIDFeld.Text.ToUpper.Replace("'", "''") & ChrW(39) & "," &
                            ChrW(39) & "STRING" & ChrW(39) & "," &
                            ChrW(39) & "WEBSHOPID" & ChrW(39) & "," &
                            ChrW(39) & "VORGANG" & ChrW(39) & "," &
                            ChrW(39) & ChrW(39) & "," &
                            "40," &
                            ChrW(39) & ChrW(39) & "," &
                            ChrW(39) & ChrW(39) & "," ' Vorgabe
                ' Values must follow the column order listed above. The second-last 'False' is
                ' Inaktiv and the final 0 is Invisible.
                SQLBefehl = SQLBefehl & ChrW(39) & "False" & ChrW(39) & "," & ' FeldNoUpdate
                            ChrW(39) & "False" & ChrW(39) & "," & ' HTML
                            ChrW(39) & "False" & ChrW(39) & "," & ' HTML_Schriftart
                            ChrW(39) & "False" & ChrW(39) & "," & ' Pflicht
                            ChrW(39) & "DOWN" & ChrW(39) & "," &
                            ChrW(39) & "False" & ChrW(39) & "," &
                            "0" &
                            ");"

                Message = ""
                FBExecuteSQLNonQuery(SQLBefehl, Nothing, Message)
            End If
            ' Dann das Feld WSHOPID in der Feldzuweisungstabelle aktualisieren:
            SQLBefehl = "Update feldzuweisungen set " &
                    "gesperrt=" & ChrW(39) & "TRUE" & ChrW(39) & "," &
                    "INAKTIV=" & ChrW(39) & "FALSE" & ChrW(39) & "," &
                    "Feldnoupdate=" & ChrW(39) & "False" & ChrW(39) & "," &
                    "Feldzuweisung=" & ChrW(39) & "order.order_id" & ChrW(39) & " " &
                    "where Feldname=" & ChrW(39) & TxtBPVorgang_WSHOPIDFeld.Text.ToUpper.Replace("'", "''") & ChrW(39) & " and " &
                    "Zieltabelle=" & ChrW(39) & "VORGANG" & ChrW(39) & " and " &
                               "UpOrDown=" & ChrW(39) & "DOWN" & ChrW(39) & ";"
            Message = ""
            ' This update runs whether the row already existed or was just inserted, so an
            ' existing row is also reset to active, updatable and mapped to order.order_id.
            FBExecuteSQLNonQuery(SQLBefehl, Nothing, Message)
        End If
    End Sub

End Class
