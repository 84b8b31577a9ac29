' Edits the translation field mappings of one module (articles, article categories or
' manufacturers, chosen by EinstFormName) and previews each mapping against a real sample record.
' Shown loads the shop languages from MySQL into Combosprache, reads up to ten sample records into
' ComboBPVorschauDemoBPNr, and fills DGVFelder from the Firebird table Feldzuweisungen for the
' chosen language through DGVFuellen. Clicking a row saves the previous row, copies the new row
' into the detail controls, and lets Feldzuweisung_Textchange evaluate the expression and colour
' the result. HashSpaltenindex, LblID and LupenFeldercheck are shared by all these steps, so
' DGVFuellen must run before any row is read.
Imports PureComponents.EntrySet

Public Class FrmEinstSyncSprache

    Private Structure Feldzuweisung_Struct
        Dim Feldname As String
        Dim Feldbeschreibung As String
        Dim Vorgabe As String
        Dim Vorgabebez As String
    End Structure

    ''' <summary>
    ''' Maps upper-case column names such as "FELDNAME" or "VORGABE" to their column index in
    ''' DGVFelder. DGVFuellen clears it and replaces it with the map returned by
    ''' Formular_DGVFuellen, so every cell lookup by name assumes the grid was filled for the
    ''' current language.
    ''' </summary>
    Private HashSpaltenindex As New Hashtable

    ''' <summary>
    ''' True only while CmdCheckAllForErrors steps through every row. During that walk
    ''' DGVTabellenfelderClick does not save the previous row or call Formular_CheckGesperrt, and
    ''' LblFeldname_TextChanged does not recolour the grid.
    ''' </summary>
    Private LupenFeldercheck As Boolean

    ''' <summary>
    ''' Set by a real cell click so that the RowSelected event which follows does not run the click
    ''' logic a second time. DGVFelder_RowSelected resets it after every event.
    ''' </summary>
    Private ZelleGeklickt As Boolean

    Private Sub FrmEinstSyncSprache_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing

        ' Same test as at the start of Shown, which in this case shows only the "no settings
        ' needed" label and never fills the grid, so nothing is saved on close.
        If FBGetProgrammParameter("KATPFLEGE", FBProgramParameterType.STRING, "APPPARAMETER", Nothing).ToString = "BACKEND" And
            EinstFormName = EinstFormluarAufrufName.ARTIKELKATEGORIENUPLOADSPRACHE Then

        Else
            LupenFeldercheck = False
            ' A related-fields window left open by this form is closed together with it.
            If FrmRelationen.Visible Then FrmRelationen.Close()
            ' The layout and the sample number are saved only when a sample number is set. The
            ' current row is always saved.
            If ComboBPVorschauDemoBPNr.Text.Trim <> "" Then
                ' The column order is stored under a parameter key per module, and Shown reads the
                ' same key back and passes it to LightGrid_LoadColumnLayoutOrder. The sample
                ' number is stored as the full combo text, which may still contain " - text";
                ' ComboBPVorschauDemoBPNr_Textchange strips that part again.
                Dim layoutorder As String = LightGrid_SaveColumnLayoutOrder(DGVFelder)

                Select Case EinstFormName
                    Case EinstFormluarAufrufName.ARTIKELUPLOADSPRACHE
                        FBSetProgrammParameter("LAYOUT_ARTIKELSprache_UPLOAD", FBProgramParameterType.STRING, layoutorder, "APPPARAMETER", Nothing)
                        FBSetProgrammParameter("BPVORSCHAUDEMOARTIKELNR", FBProgramParameterType.STRING, ComboBPVorschauDemoBPNr.Text, "APPPARAMETER", Nothing)
                    Case EinstFormluarAufrufName.ARTIKELKATEGORIENUPLOADSPRACHE
                        FBSetProgrammParameter("LAYOUT_KATEGORIESprache_UPLOAD", FBProgramParameterType.STRING, layoutorder, "APPPARAMETER", Nothing)
                        FBSetProgrammParameter("BPVORSCHAUDEMOKATEGORIENR", FBProgramParameterType.STRING, ComboBPVorschauDemoBPNr.Text, "APPPARAMETER", Nothing)
                    Case EinstFormluarAufrufName.HERSTELLERUPLOADSPRACHE
                        FBSetProgrammParameter("LAYOUT_HERSTELLERSprache_UPLOAD", FBProgramParameterType.STRING, layoutorder, "APPPARAMETER", Nothing)
                        FBSetProgrammParameter("BPVORSCHAUDEMOHERSTELLERNR", FBProgramParameterType.STRING, ComboBPVorschauDemoBPNr.Text, "APPPARAMETER", Nothing)
                End Select

            End If
            ' Writes the row currently shown in the detail controls; FeldzuweisungSpeichern
            ' returns at once when LblID is empty or still holds "ID", so closing before any row
            ' was chosen writes nothing.
            FeldzuweisungSpeichern()
        End If

    End Sub

    ''' <summary>
    ''' All setup runs in Shown, after the form is visible, so the log and message boxes appear over
    ''' a visible window.
    ''' </summary>
    Private Sub FrmEinstSyncSprache_Load(sender As Object, e As EventArgs) Handles Me.Load

    End Sub



    ''' <summary>
    ''' Runs in a fixed order: languages, sample records for the module, control layout, grid fill,
    ''' column layout, colouring, then the first sample lookup and preview. Every failure ends at
    ''' FehlerProtokollieren, which only logs meldung; the form then stays open with whatever was
    ''' filled so far.
    ''' </summary>
    Private Sub FrmEinstSyncSprache_Shown(sender As Object, e As EventArgs) Handles Me.Shown

        ' Combo entries begin with the hex language id, so this id is later matched as a
        ' case-insensitive prefix of the entry text.
        Dim hauptsprache As String = FBHashGetProgrammParameter("HAUPTSPRACHEID", FBProgramParameterType.STRING).ToString
        Dim hauptsprachegefunden As Boolean = False
        Dim meldung As String
        Dim eintrag As String
        Dim layoutorder As String
        Dim BPVorschauDemoBPNr As String
        Dim listadesc As Integer
        Dim Werte As Object
        Dim actualRecords As Integer

        'In bestimmten Fällen darf das Formular hier überhaupt nicht angezeigt werden
        If FBGetProgrammParameter("KATPFLEGE", FBProgramParameterType.STRING, "APPPARAMETER", Nothing).ToString = "BACKEND" And
              EinstFormName = EinstFormluarAufrufName.ARTIKELKATEGORIENUPLOADSPRACHE Then
            LblKeineEinstellungenNotwendig.Visible = True
            LblKeineEinstellungenNotwendig.Dock = DockStyle.Fill
            PanelOben.Visible = False
            LblKeineEinstellungenNotwendig.Text = "Keine Einstellungen hier notwendig. Die Kategorien werden über das BACKEND des Shops direkt gepflegt."
            Exit Sub
        Else
            PanelOben.Visible = True
            LblKeineEinstellungenNotwendig.Visible = False

        End If


        ' Adds the column name to the shared list at most once, and only when the MySQL table
        ' order really has that column.
        If Not Das_Shopware_Feld_Ist_Vorhanden.Contains("order.primary_order_transaction_id") _
        AndAlso MySQLFieldExists("order", "primary_order_transaction_id") Then
            Das_Shopware_Feld_Ist_Vorhanden.Add("order.primary_order_transaction_id")
        End If

        Protokoll.WriteEntry("Alle Controls einlesen...", 10)
        GetAlleFormularControls(Me)
        Formular_DontShowIDEInformation(Me)

        LupenFeldercheck = False
        Combosprache.Enabled = True

        Dim mySQL As String

        ' Each language comes back as its id in hex, its name and its locale code; languages whose
        ' name contains '!' are left out. The entries built below have the form "ID - name,code",
        ' and other methods cut the id back out at the first " -".
        mySQL = "Select "
        mySQL = mySQL & " Hex(`language`.`id`) As id, `language`.`name`, `locale`.`code` FROM"
        mySQL = mySQL & " `language`"
        mySQL = mySQL & " INNER Join `locale` ON (`language`.`locale_id` = `locale`.`id`)"
        mySQL = mySQL & "  where instr(`language`.`name`,'!')=0;"

        Protokoll.WriteEntryProcedure("Shopsprachen zusammensuchen: " & mySQL, 10)

        MySQLFillDataset("LANGUAGE", 11, "", mySQL, "")

        Protokoll.WriteEntry("Der Sprach-Daten wurden eingelesen - der MySQL Befehl hat funktioniert.", 10)

        ' When the table is missing or empty only meldung is set; control then skips the Else
        ' branch and reaches FehlerProtokollieren, leaving the combo and grid empty.
        If IsNothing(MySQLDataset.Tables("Language")) Then
            meldung = "Es gab einen Fehler beim Versuch die Sprachen aus dem Shop zu laden: " & vbNewLine
            meldung = meldung & mySQL
        Else
            Protokoll.WriteEntry("Die Anzahl an Datensätzen in der Sprachendatei wird geprüft...", 10)
            If MySQLDataset.Tables("Language").Rows.Count = 0 Then
                meldung = "Es wurde keine Sprache im Shop gefunden - das kann so eigentlich nicht sein! - Prüfen Sie bitte die Sprachen im Shop - wenigstens eine muss es geben!" & vbNewLine
                meldung = meldung & mySQL
            Else

                Combosprache.Items.Clear()
                If Not IsNothing(MySQLDataset.Tables("LANGUAGE")) Then
                    Protokoll.WriteEntry("Alle Sprachen werden eingelesen und in eine Combo-Box geschrieben", 10)

                    For Each rowsData As DataRow In MySQLDataset.Tables("LANGUAGE").Rows
                        Try

                            ' A row whose fields cannot be read is logged and skipped, so one bad
                            ' language does not stop the others from being listed.
                            eintrag = StringNOTDBNull(rowsData("ID"), "") & " - " &
                                      StringNOTDBNull(rowsData("name"), "") & "," &
                                      StringNOTDBNull(rowsData("code"), "")

                            Combosprache.Items.Add(eintrag)

                        Catch ex As Exception
                            Protokoll.WriteErrorEntry("Es gab einen Fehler die Sprachen einzulesen: " & vbNewLine & ex.Message)
                        End Try
                    Next

                End If

                Protokoll.WriteEntry("Alle Sprachen wurden in die Combo-Box eingetragen", 10)

                Try
                    CmdFeldListeAktualisieren.Enabled = True
                    CmdCheckAllForErrors.Enabled = True
                    DGVFelder.Enabled = True
                    ChkFeldNoUpdate.Enabled = True
                    ChkHTML.Enabled = True
                    ChkHTML_Schriftart.Enabled = True
                    Chkinaktiv.Enabled = True
                    TxtFeldzuweisung.Enabled = True
                    LblVorschau.Enabled = True
                    CmdLL_FX.Enabled = True
                    CmdVorgabe.Enabled = True

                    Protokoll.WriteEntry("Nachfolgend werden die Comboboxen bearbeitet", 10)

                    ComboBPVorschauDemoBPNr.Enabled = True

                    ' Picks the first entry whose text starts with the main language id, ignoring
                    ' case; otherwise the first entry. Setting SelectedIndex raises
                    ' ComboSprache_SelectedIndexChanged, which already runs DGVFuellen before the
                    ' explicit call further down.
                    For i As Integer = 0 To Combosprache.Items.Count - 1
                        If Combosprache.Items.Item(i).ToString.ToLower.StartsWith(hauptsprache.ToLower) Then
                            Combosprache.SelectedIndex = i
                            hauptsprachegefunden = True
                            Exit For
                        End If
                    Next

                    If hauptsprachegefunden = False Then
                        Combosprache.SelectedIndex = 0
                    End If

                Catch ex As Exception
                    Protokoll.WriteEntry("Fehler beim Versuch Darstellungen zu setzen..." & ex.Message, 999)
                End Try

                Protokoll.WriteEntry("Unterscheidung des aufrufenden Moduls folgt...", 10)

                ' Each module branch reads its saved column layout and sample number, shows the
                ' whole table from its first record, stops with a message when the table is empty,
                ' and reads up to ten records of number and description into Werte.
                Select Case EinstFormName

                    Case EinstFormluarAufrufName.ARTIKELUPLOADSPRACHE
                        Protokoll.WriteEntry("Modul: Einstellungen->Artikel Übersetzung wurde aufgerufen", 999)

                        layoutorder = StringNOTDBNull(
                            FBGetProgrammParameter("LAYOUT_ARTIKELSprache_UPLOAD", FBProgramParameterType.STRING, "APPPARAMETER", Nothing),
                            "")

                        Protokoll.WriteEntry("Die Layoutorder wurde eingelesen: " & layoutorder, 10)

                        BPVorschauDemoBPNr = StringNOTDBNull(
                            FBGetProgrammParameter("BPVORSCHAUDEMOARTIKELNR", FBProgramParameterType.STRING, "APPPARAMETER", Nothing),
                            "").Trim

                        Protokoll.WriteEntry("Die Vorschaunummer wurde eingelesen", 10)

                        CmdAssistent.Visible = True

                        ' CancelRange makes First and RecordCount see the whole table instead of a
                        ' range left set by other code.
                        If BPArtikel.IsRanged Then BPArtikel.CancelRange()
                        BPArtikel.First()

                        If BPArtikel.RecordCount = 0 Then
                            meldung = "Bitte legen Sie im büro+ einen Artikel an - nur so können Sie die Funktionsweise richtig erkennen."
                            MessageBox.Show(meldung)
                            GoTo FehlerProtokollieren
                        End If

                        Protokoll.WriteEntry("10 Artikeldatensätze mit Artikelnummer und Suchbegriff werden eingelesen.", 10)

                        ' The loop below treats Werte as an array of actualRecords entries, each
                        ' an object array holding the two listed fields in this order.
                        listadesc = BPArtikel.AcquireFieldList("ArtNr:String,Suchbeg:Text")

                        Werte = BPArtikel.ReadFieldListValuesChunk(listadesc, 10, actualRecords)
                        LblBPVorschauDemoBPNr.Text = "Artikel"
                    Case EinstFormluarAufrufName.ARTIKELKATEGORIENUPLOADSPRACHE
                        Protokoll.WriteEntry("Modul: Einstellungen->Kategorie Übersetzung wurde aufgerufen", 999)

                        layoutorder = StringNOTDBNull(
                            FBGetProgrammParameter("LAYOUT_KATEGORIESprache_UPLOAD", FBProgramParameterType.STRING, "APPPARAMETER", Nothing),
                            "")

                        BPVorschauDemoBPNr = StringNOTDBNull(
                            FBGetProgrammParameter("BPVORSCHAUDEMOKATEGORIENR", FBProgramParameterType.STRING, "APPPARAMETER", Nothing),
                            "").Trim

                        ' The assistant button is shown only for articles, because
                        ' CmdAssistent_Click writes article variant, picture and property fields.
                        CmdAssistent.Visible = False

                        If BPArtikelkategorien.IsRanged Then BPArtikelkategorien.CancelRange()
                        BPArtikelkategorien.First()

                        If BPArtikelkategorien.RecordCount = 0 Then
                            meldung = "Bitte legen Sie im büro+ eine Artikelkategorie an - nur so können Sie die Funktionsweise richtig erkennen."
                            MessageBox.Show(meldung)
                            GoTo FehlerProtokollieren
                        End If

                        listadesc = BPArtikelkategorien.AcquireFieldList("Nr:Integer,Bez:Text")
                        Werte = BPArtikelkategorien.ReadFieldListValuesChunk(listadesc, 10, actualRecords)

                        LblBPVorschauDemoBPNr.Text = "Artikelkategorie"
                    Case EinstFormluarAufrufName.HERSTELLERUPLOADSPRACHE
                        Protokoll.WriteEntry("Modul: Einstellungen->Hersteller Übersetzung wurde aufgerufen", 999)

                        layoutorder = StringNOTDBNull(
                            FBGetProgrammParameter("LAYOUT_HERSTELLERSprache_UPLOAD", FBProgramParameterType.STRING, "APPPARAMETER", Nothing),
                            "")

                        BPVorschauDemoBPNr = StringNOTDBNull(
                            FBGetProgrammParameter("BPVORSCHAUDEMOHERSTELLERNR", FBProgramParameterType.STRING, "APPPARAMETER", Nothing),
                            "").Trim

                        CmdAssistent.Visible = False

                        If BPAdressen.IsRanged Then BPAdressen.CancelRange()
                        BPAdressen.First()

                        If BPAdressen.RecordCount = 0 Then
                            meldung = "Bitte legen Sie im büro+ eine Adresse an - nur so können Sie die Funktionsweise richtig erkennen."
                            MessageBox.Show(meldung)
                            GoTo FehlerProtokollieren
                        End If

                        listadesc = BPAdressen.AcquireFieldList("AdrNr:String,Suchbeg:Text")
                        Werte = BPAdressen.ReadFieldListValuesChunk(listadesc, 10, actualRecords)

                        LblBPVorschauDemoBPNr.Text = "Hersteller"
                    Case Else
                        CmdAssistent.Visible = False
                        meldung = "Da stimmt was nicht beim Formularaufruf - Protokoll prüfen!" & vbNewLine
                        meldung = meldung & "Der Aufrufparameter, welche Felder angezeigt werden sollen existiert nicht."
                        MessageBox.Show(meldung)
                        GoTo FehlerProtokollieren
                End Select

                ' Also covers a table that has records but returned none from the chunk read.
                If actualRecords = 0 Then
                    meldung = "Es konnten keine Musterdaten im büro+ erkannt werden - bitte dort zunächst wenigstens 1 Musterdatensatz für alle Bereiche anlegen."
                    MessageBox.Show(meldung)
                    GoTo FehlerProtokollieren
                End If

                ' The two combos start 5 px right of the wider of the two labels and end at x =
                ' 510. Example: label Left 10, label widths 60 and 80 give startPosition 80, so
                ' both combos get Left 95 and Width 415.
                Dim startPosition As Integer
                startPosition = LblBPVorschauDemoBPNr.Width
                If LblSprache.Width > startPosition Then startPosition = LblSprache.Width
                ComboBPVorschauDemoBPNr.Left = LblBPVorschauDemoBPNr.Left + startPosition + 5
                ComboBPVorschauDemoBPNr.Width = 510 - (LblBPVorschauDemoBPNr.Left + startPosition + 5)

                Combosprache.Left = ComboBPVorschauDemoBPNr.Left
                Combosprache.Width = ComboBPVorschauDemoBPNr.Width

                ' Detached while the list is filled and the saved number is set, so these changes
                ' do not start the one-second lookup timer; it is attached again after the grid is
                ' filled and the lookup is then called directly once.
                RemoveHandler ComboBPVorschauDemoBPNr.TextChanged, AddressOf ComboBPVorschauDemoBPNr_TextChanged

                Protokoll.WriteEntry("Datensätze wurden eingelesen - nun wird die ComboBox gefüllt.", 10)
                Dim Liste As Array
                Dim merke As Object()
                Liste = Werte
                For i1 As Integer = 0 To actualRecords - 1
                    Try
                        merke = Liste.GetValue(i1)
                        ' Entries have the form "number - text";
                        ' ComboBPVorschauDemoBPNr_Textchange cuts at " - " to get the number back.
                        eintrag = StringNOTDBNull(merke(0).ToString, "") & " - " & StringNOTDBNull(merke(1).ToString, "")
                        ComboBPVorschauDemoBPNr.Items.Add(eintrag)
                    Catch ex As Exception
                        Protokoll.WriteEntry("Es gab einen Fehler die Combobox zu füllen: " & ex.Message, 999)
                    End Try

                Next

                ' A saved number is put in as text even if it is not among the ten listed;
                ' failures here, such as an empty list, are ignored.
                Try
                    If BPVorschauDemoBPNr <> "" Then
                        ComboBPVorschauDemoBPNr.Text = BPVorschauDemoBPNr
                    Else
                        ComboBPVorschauDemoBPNr.SelectedIndex = 0
                    End If
                Catch ex As Exception

                End Try

                Protokoll.WriteEntry("Datagrid wird gefüllt...", 10)

                DGVFuellen()

                ' The saved layout can only be applied after DGVFuellen has bound the table and
                ' created the columns.
                LightGrid_LoadColumnLayoutOrder(DGVFelder, layoutorder)

                Formular_CheckGesperrt()

                ' Needs HashSpaltenindex from the DGVFuellen call above; LblFeldname_TextChanged
                ' repeats the same call with False on each row change.
                LightGrid_Unterschiede_einfaerben(DGVFelder, HashSpaltenindex.Item("FELDZUWEISUNG"), HashSpaltenindex.Item("VORGABE"), True)

                ' Attached only once the grid exists; from then on a change of the button text
                ' performs a click, which loads the matching default layout after a question.
                AddHandler CmdLoadDefaultLayout.TextChanged, AddressOf CmdLoadDefaultLayout_TextChanged

                AddHandler ComboBPVorschauDemoBPNr.TextChanged, AddressOf ComboBPVorschauDemoBPNr_TextChanged
                ComboBPVorschauDemoBPNr_Textchange()

                ' When Formular_DGVShowFirstRow reports a shown row, the preview for it is
                ' computed at once.
                If Formular_DGVShowFirstRow(HashSpaltenindex) Then
                    Feldzuweisung_Textchange()
                End If
                Exit Sub
            End If
        End If

' Reached by GoTo from the module checks and by falling through when the language query failed or
' returned no rows.
FehlerProtokollieren:
        If Not IsNothing(Protokoll) Then
            Protokoll.WriteErrorEntry(meldung)
        End If

    End Sub

    ''' <summary>
    ''' Wires the accept and close buttons of the default panel to the shared handlers in
    ''' mdlFeldzuweisungen, then opens the panel through Formular_VorgabeClick.
    ''' </summary>
    Private Sub CmdVorgabe_Click(sender As Object, e As EventArgs) Handles CmdVorgabe.Click
        AddHandler CmdVorgabeUebernehmen.Click, AddressOf mdlFeldzuweisungen.Formular_CMDVorgabeUebernehmen_click
        AddHandler CmdVorgabeClose.Click, AddressOf mdlFeldzuweisungen.Formular_cmdVorgabeClose_Click
        mdlFeldzuweisungen.Formular_VorgabeClick(Me)
    End Sub

    ''' <summary>
    ''' Reloads the grid for the selected language and module: only rows marked 'UP' and not
    ''' invisible, sorted by feldname. The result goes into FBDataset table FELDZUWEISUNGEN, which
    ''' FeldzuweisungSpeichern later updates in place.
    ''' </summary>
    Sub DGVFuellen()
        Dim SQLTxt As String
        Dim sprache As String = Combosprache.Text

        ' Takes the language id as the text before the first " -". Example: "ABC - English,en-GB"
        ' gives InStr 4, Left(…, 4) = "ABC ", trimmed to "ABC".
        If InStr(sprache, " -") > 0 Then sprache = Strings.Left(sprache, InStr(sprache, " -")).Trim

        HashSpaltenindex.Clear()
        SQLTxt = "Select * from Feldzuweisungen where "

        Select Case EinstFormName
            Case EinstFormluarAufrufName.ARTIKELUPLOADSPRACHE
                SQLTxt = SQLTxt & " (Zieltabelle='product_translation' or Zieltabelle='property_group_translation' or Zieltabelle='property_group_option_translation') "
            Case EinstFormluarAufrufName.ARTIKELKATEGORIENUPLOADSPRACHE
                SQLTxt = SQLTxt & " (Zieltabelle='category_translation' AND Quelltabelle='ARTIKELKATEGORIEN') "
            Case EinstFormluarAufrufName.HERSTELLERUPLOADSPRACHE
                SQLTxt = SQLTxt & " (Zieltabelle='product_manufacturer_translation') "
            Case Else
                MessageBox.Show("Keine gültigen Daten hinterlegt!")
        End Select
        SQLTxt = SQLTxt & " AND UPORDOWN='UP' "
        SQLTxt = SQLTxt & " and invisible=0 "
        ' Quotes in the id are doubled so the value stays one string literal inside the statement.
        SQLTxt = SQLTxt & " and Sprache = '" & sprache.ToString.Replace("'", "''") & "'"
        SQLTxt = SQLTxt & " order by feldname;"

        FBFillDataset("FELDZUWEISUNGEN", 13, "", SQLTxt, "", Nothing, Nothing)

        HashSpaltenindex = Formular_DGVFuellen(Nothing, "")

        DGVFelder.DataSource = FBDataset.Tables("FELDZUWEISUNGEN")

        ' An empty result keeps the grid bound to the empty table and only shows a hint.
        If FBDataset.Tables("FELDZUWEISUNGEN").Rows.Count = 0 Then
            MessageBox.Show("Keine Felder gefunden - klicken Sie auf 'Feldzuweisung aktualisieren' (den Kringelpfeil oben), dann werden möglicherweise Felder gefunden.")
        End If
    End Sub


    ''' <summary>
    ''' Header clicks come with a negative row index and are ignored. Clearing
    ''' Formular_FX_LetztesZielFeld first makes Feldereinlesen define the fields again for this row.
    ''' </summary>
    Private Sub DGVFelder_CellClick(source As Object, e As PureComponents.EntrySet.Lists.LightGrid.CellClickEventArgs) Handles DGVFelder.CellClick

        If e.Cell.Row.Index < 0 Then Exit Sub

        ZelleGeklickt = True

        Formular_FX_LetztesZielFeld = ""
        ' LblFeldname must hold the new field before Feldereinlesen, which reads it; LblID still
        ' holds the previous row, so DGVTabellenfelderClick can save that row first.
        LblFeldname.Text = StringNOTDBNull(DGVFelder.Rows(e.Cell.Row.Index).Cells(HashSpaltenindex.Item("FELDNAME")).Text, "")


        Feldereinlesen()

        CMDRelationCheck()

        DGVTabellenfelderClick(e)
    End Sub

    ''' <summary>
    ''' A locked row cannot be opened; otherwise a double click does the same as the formula button.
    ''' </summary>
    Private Sub DGVFelder_CellDoubleClick(source As Object,
        e As PureComponents.EntrySet.Lists.LightGrid.CellDoubleClickEventArgs) Handles DGVFelder.CellDoubleClick
        If ChkGesperrt.Checked Then
            MessageBox.Show("Gesperrt!")
            Exit Sub
        End If

        CmdLL_FX.PerformClick()
    End Sub


    ''' <summary>
    ''' Selection by keyboard or by code runs the same logic as a click; errors from it are dropped.
    ''' </summary>
    Private Sub DGVFelder_RowSelected(sender As Object, e As PureComponents.EntrySet.Lists.LightGrid.RowSelectedEventArgs) Handles DGVFelder.RowSelected
        If Not ZelleGeklickt Then
            Try
                DGVFelder_CellClick(DGVFelder, New PureComponents.EntrySet.Lists.LightGrid.CellClickEventArgs(e.Cell))
            Catch ex As Exception

            End Try
        End If
        ZelleGeklickt = False
    End Sub

    Sub DGVTabellenfelderClick(Zelle As PureComponents.EntrySet.Lists.LightGrid.CellClickEventArgs)

        'Bevor hier eine neue Referenz geholt wird: Merke die vorherige referenz (somit kann ein ggf. geändertes Feld noch gholt werden)
        If Not LupenFeldercheck Then
            If LblID.Text <> "" And LblID.Text <> "ID" Then
                FeldzuweisungSpeichern()
            End If
        End If

        ' While the row is copied into the controls, these handlers would save half-loaded values
        ' on LostFocus or recompute the preview on CheckedChanged; they are attached again at the
        ' end.
        RemoveHandler ChkFeldNoUpdate.LostFocus, AddressOf ChkFeldNoUpdate_LostFocus
        RemoveHandler ChkHTML.CheckedChanged, AddressOf ChkHTML_CheckedChanged
        RemoveHandler ChkHTML.LostFocus, AddressOf ChkHTML_LostFocus
        RemoveHandler Chkinaktiv.LostFocus, AddressOf Chkinaktiv_LostFocus

        ' Every value is read by column name through HashSpaltenindex; empty or unreadable cells
        ' fall back to False, "" or 0.
        Feldzuweisung_Ist_Pflichtfeld = BooleanNotDBnull(DGVFelder.Rows(Zelle.Cell.Row.Index).Cells(HashSpaltenindex.Item("PFLICHT")).Text, False)
        LblPossibleValues.Text = StringNOTDBNull(DGVFelder.Rows(Zelle.Cell.Row.Index).Cells(HashSpaltenindex.Item("POSSIBLEVALUES")).Text, "")
        LblFeldname.Text = StringNOTDBNull(DGVFelder.Rows(Zelle.Cell.Row.Index).Cells(HashSpaltenindex.Item("FELDNAME")).Text, "")
        LblID.Text = StringNOTDBNull(DGVFelder.Rows(Zelle.Cell.Row.Index).Cells(HashSpaltenindex.Item("ID")).Text, "")

        LblZielTabelle.Text = StringNOTDBNull(DGVFelder.Rows(Zelle.Cell.Row.Index).Cells(HashSpaltenindex.Item("ZIELTABELLE")).Text, "")
        LblFeldbeschreibung.Text = StringNOTDBNull(DGVFelder.Rows(Zelle.Cell.Row.Index).Cells(HashSpaltenindex.Item("FELDBESCHREIBUNG")).Text, "")
        ChkFeldNoUpdate.Checked = BooleanNotDBnull(DGVFelder.Rows(Zelle.Cell.Row.Index).Cells(HashSpaltenindex.Item("FELDNOUPDATE")).Text, False)
        ChkHTML.Checked = BooleanNotDBnull(DGVFelder.Rows(Zelle.Cell.Row.Index).Cells(HashSpaltenindex.Item("HTML")).Text, False)
        ChkHTML_Schriftart.Checked = BooleanNotDBnull(DGVFelder.Rows(Zelle.Cell.Row.Index).Cells(HashSpaltenindex.Item("HTML_SCHRIFTART")).Text, False)
        Chkinaktiv.Checked = BooleanNotDBnull(DGVFelder.Rows(Zelle.Cell.Row.Index).Cells(HashSpaltenindex.Item("INAKTIV")).Text, False)
        LblFeldTyp.Text = StringNOTDBNull(DGVFelder.Rows(Zelle.Cell.Row.Index).Cells(HashSpaltenindex.Item("FELDTYP")).Text, "")
        TxtVorgabe.Text = StringNOTDBNull(DGVFelder.Rows(Zelle.Cell.Row.Index).Cells(HashSpaltenindex.Item("VORGABE")).Text, "")
        ChkGesperrt.Checked = BooleanNotDBnull(DGVFelder.Rows(Zelle.Cell.Row.Index).Cells(HashSpaltenindex.Item("GESPERRT")).Text, False)
        TxtFeldzuweisung.Text = StringNOTDBNull(DGVFelder.Rows(Zelle.Cell.Row.Index).Cells(HashSpaltenindex.Item("FELDZUWEISUNG")).Text, "")

        Dim FeldLaenge As Integer = IntegerNotDBNull(DGVFelder.Rows(Zelle.Cell.Row.Index).Cells(HashSpaltenindex.Item("FELDLAENGE")).Text, 0)

        Dim label As String = LblFeldname.Text & " - " & LblFeldTyp.Text
        ' A field with a length, or of type DATE, gets the length in the header and cannot be
        ' HTML. Example: field "name", type "VARCHAR", length 255 gives "name - VARCHAR(255) :
        ' description" and hides and clears both HTML boxes; length 0 with type "TEXT" gives "name
        ' - TEXT : description" and shows them.
        If ((FeldLaenge > 0) Or (LblFeldTyp.Text.ToUpper = "DATE")) Then
            label = label & "(" & FeldLaenge.ToString & ")"
            ChkHTML.Visible = False
            ChkHTML_Schriftart.Visible = False
            ChkHTML.Checked = False
            ChkHTML_Schriftart.Checked = False
        Else
            ChkHTML.Visible = True
            ChkHTML_Schriftart.Visible = True
        End If


        label = label & " : " & LblFeldbeschreibung.Text

        If ChkGesperrt.Checked Then
            label = label & " Das Feld ist gesperrt - eine andere Zuweisung zu hinterlegen ist nicht möglich!"
        End If

        ' Only an empty mapping is judged here: mandatory gives a pink error, optional a blank
        ' green preview. A non-empty mapping is evaluated by Feldzuweisung_Textchange when
        ' TxtFeldzuweisung.Text changes.
        Select Case True

            Case Feldzuweisung_Ist_Pflichtfeld = True
                If TxtFeldzuweisung.Text.Trim = "" Then
                    LblVorschau.Text = "FEHLER: Pflichtfeld nicht gefüllt"
                    LblVorschau.BackColor = Color.LightPink
                End If
            Case Else
                If TxtFeldzuweisung.Text.Trim = "" Then
                    LblVorschau.Text = ""
                    LblVorschau.BackColor = Color.LightGreen
                End If

        End Select


        ' The composed label is shown both in the status row and in the grid header.
        DGVFelder.StatusRowText = label
        DGVFelder.HeaderText = label

        If Not LupenFeldercheck Then Formular_CheckGesperrt()

        AddHandler ChkFeldNoUpdate.LostFocus, AddressOf ChkFeldNoUpdate_LostFocus
        AddHandler ChkHTML.CheckedChanged, AddressOf ChkHTML_CheckedChanged
        AddHandler ChkHTML.LostFocus, AddressOf ChkHTML_LostFocus
        AddHandler Chkinaktiv.LostFocus, AddressOf Chkinaktiv_LostFocus
        TxtFeldzuweisung.AllowDrop = True
        Formular_FX_LetztesZielFeld = ""
    End Sub

    ''' <summary>
    ''' Writes mapping text and the four flags of the row in LblID. Flags are stored as the text
    ''' "True" or "False". On a failed update it returns without touching the local table.
    ''' </summary>
    Sub FeldzuweisungSpeichern()

        If LblID.Text.Trim = "" Or LblID.Text.Trim = "ID" Then Exit Sub

        Dim mySQL As String

        mySQL = "Update Feldzuweisungen set "
        mySQL = mySQL & " Feldzuweisung=@Feldzuweisung,FeldNoUpdate=@FeldNoUpdate,HTML=@HTML,HTML_SCHRIFTART=@HTML_SCHRIFTART,INAKTIV=@INAKTIV "
        mySQL = mySQL & " where id=@id;"

        Dim cmd As FirebirdSql.Data.FirebirdClient.FbCommand

        cmd = New FirebirdSql.Data.FirebirdClient.FbCommand(mySQL)

        cmd.Parameters.AddWithValue("@Feldzuweisung", TxtFeldzuweisung.Text)
        cmd.Parameters.AddWithValue("@FeldNoUpdate", ChkFeldNoUpdate.Checked.ToString)
        cmd.Parameters.AddWithValue("@HTML", ChkHTML.Checked.ToString)
        cmd.Parameters.AddWithValue("@HTML_SCHRIFTART", ChkHTML_Schriftart.Checked.ToString)
        cmd.Parameters.AddWithValue("@INAKTIV", Chkinaktiv.Checked.ToString)
        ' LblID must hold an integer at this point; it is set only from the ID column of the grid.
        cmd.Parameters.AddWithValue("@ID", CType(LblID.Text, Integer))

        If Not FBExecuteQueryWithParameter(cmd).Result Then
            cmd.Dispose()
            Exit Sub
        End If
        cmd.Dispose()


        Dim row As DataRow

        ' Rows.Find searches by the table's primary key, so the loaded FELDZUWEISUNGEN table needs
        ' one; the found row is updated so the grid shows the new values without reloading.
        row = FBDataset.Tables("FELDZUWEISUNGEN").Rows.Find(CType(LblID.Text, Integer))


        If Not IsNothing(row) Then

            With row
                .BeginEdit()

                row("FELDZUWEISUNG") = TxtFeldzuweisung.Text
                row("FeldNoUpdate") = ChkFeldNoUpdate.Checked.ToString
                row("HTML") = ChkHTML.Checked.ToString
                row("HTML_SCHRIFTART") = ChkHTML_Schriftart.Checked.ToString
                row("INAKTIV") = Chkinaktiv.Checked.ToString
                ' CHANGETIME is set only in the local row; the UPDATE above does not write it.
                row("CHANGETIME") = Now

                .EndEdit()
            End With

        End If


    End Sub


    Private Sub CmdLL_FX_Click(sender As Object, e As EventArgs) Handles CmdLL_FX.Click
        mdlFeldzuweisungen.Formular_LL_FX_Click(Me, "")
    End Sub

    Private Sub TxtFeldzuweisung_TextChanged(sender As Object, e As EventArgs) Handles TxtFeldzuweisung.TextChanged
        Feldzuweisung_Textchange()
    End Sub

    ''' <summary>
    ''' Preview pipeline: check the sample record and the selected row, store the identifiers the
    ''' expression uses, evaluate it with LL.EvaluateExpression, check it against the allowed
    ''' values, colour the result and, for HTML fields, convert it.
    ''' </summary>
    Sub Feldzuweisung_Textchange()
        Dim Rueckmeldung As String

        CMDRelationCheck()

        LblPlausibilitätsprüfung.Visible = False

        ' The pink combo is set by ComboBPVorschauDemoBPNr_Textchange when the sample number was
        ' not found; without a sample record no preview is computed.
        If ComboBPVorschauDemoBPNr.BackColor = Color.LightPink Then
            LblVorschau.Text = "<DIE Büro+ VORSCHAUNUMMER KANN NICHT GEFUNDEN WERDEN - BITTE GÜLTIGE NUMMER EINTRAGEN>"
            LblVorschau.BackColor = Color.LightPink
            CmdLL_FX.Enabled = False
            Exit Sub
        End If

        If LblID.Text = "" Or LblID.Text = "ID" Then
            LblVorschau.Text = "<KEIN ZIELFELD AUSGEWÄHLT>"
            LblVorschau.BackColor = Color.LightPink
            CmdLL_FX.Enabled = False
            Exit Sub
        End If

        Dim SourceContent As String = TxtFeldzuweisung.Text
        Dim LogMsg As String
        Dim DefineAll As Boolean

        LogMsg = "Daten für " & ComboBPVorschauDemoBPNr.Text & " werden eingelesen."
        Protokoll.WriteEntryProcedure(LogMsg, 999)

        CmdLL_FX.Enabled = True
        TxtFeldzuweisung.BackColor = Color.LightGreen

        LblVorschau.BackColor = Color.White

        Try
            ' An unknown field type is only logged; evaluation still goes on.
            LL_GET_Feldtyp(LblFeldTyp.Text.ToUpper)
        Catch ex As Exception
            LogMsg = "'" & LblFeldTyp.Text & "' - Feldtyp kann nicht bestimmt werden: " & ex.Message
            Protokoll.WriteErrorEntry(LogMsg)
        End Try


        ' Returns at once when the field is the same as on the last call, so typing in the mapping
        ' does not redefine the fields on every key.
        Feldereinlesen()

        ' DefineAll is passed to LL.EvaluateExpression and is True whenever LL.Fields holds at
        ' least one entry.
        If LL.Fields.Count > 0 Then
            DefineAll = True
        Else
            DefineAll = False
        End If


        ' An empty mapping clears UsedIdentifiers for the row; an error message returned in
        ' Rueckmeldung becomes the preview text with the prefix "FEHLER:", which turns it pink
        ' further down.
        If SourceContent = "" Then
            LblVorschau.Text = ""
            Try
                Dim SQLString As String = "Update Feldzuweisungen set UsedIdentifiers='' " & "where ID=" & LblID.Text & ";"
                Rueckmeldung = ""
                FBExecuteSQLNonQuery(SQLString, Nothing, Rueckmeldung)
                If Rueckmeldung <> "" Then Throw New Exception(Rueckmeldung)
            Catch ex As Exception
                LogMsg = "FEHLER:" & ex.Message
                LblVorschau.Text = LogMsg
                Protokoll.WriteErrorEntry("Sprache Feldzuweisung_Textchange:" & LogMsg)
            End Try

        Else
            Try


                ' UsedIdentifiers is written before the evaluation, so it is stored even if the
                ' evaluation then throws.
                Dim SQLString As String = "Update Feldzuweisungen set UsedIdentifiers=@UsedIdentifiers where ID=@ID;"

                Dim cmd As New FirebirdSql.Data.FirebirdClient.FbCommand(SQLString)
                cmd.Parameters.AddWithValue("@UsedIdentifiers", LL_Get_UsedIdentifierslist(SourceContent))
                cmd.Parameters.AddWithValue("@ID", CType(LblID.Text, Integer))
                Dim Ergebnis As FBEQWPStruct = FBExecuteQueryWithParameter(cmd)
                cmd.Dispose()
                If Not Ergebnis.Result Then Throw New Exception(Ergebnis.Message)


                ' The character "¶" in the result is shown as a line break.
                LblVorschau.Text = Replacestr(LL.EvaluateExpression(SourceContent, DefineAll), "¶", vbNewLine)

                If LblPossibleValues.Text.Trim <> "" Then
                    ' The allowed values are a comma list compared with the whole preview,
                    ' ignoring case but not spaces. Example: "JA,NEIN" accepts a preview "nein";
                    ' "JA, NEIN" does not, because the second item is " NEIN".
                    Dim resultArray As String() = Split(LblPossibleValues.Text.ToUpper, ",")

                    If Array.IndexOf(resultArray, LblVorschau.Text.ToUpper) >= 0 Then
                        ' Gefunden, der Rückgabewert ist der Index in dem das Element gefunden wurde
                        LblPlausibilitätsprüfung.Visible = False
                    Else
                        LblPlausibilitätsprüfung.Text = "Der Vorschauwert ist ungültig." & vbNewLine & "Die möglichen Werte wären: " & vbNewLine & LblPossibleValues.Text
                        ' The hint is placed 50 px above the bottom of the grid, aligned with the
                        ' mapping box.
                        LblPlausibilitätsprüfung.Top = DGVFelder.Location.Y + DGVFelder.Height - 50
                        LblPlausibilitätsprüfung.Left = TxtFeldzuweisung.Left
                        LblPlausibilitätsprüfung.Visible = True
                        LblVorschau.BackColor = Color.LightPink
                    End If
                Else
                    LblPlausibilitätsprüfung.Visible = False
                End If

            Catch ex As Exception
                LogMsg = "FEHLER:" & ex.Message
                LblVorschau.Text = LogMsg
                Protokoll.WriteErrorEntry("Sprache Feldzuweisung_Textchange:" & LogMsg)
            End Try
        End If


        ' A mandatory field whose preview is empty is reported as an error even when the
        ' expression itself evaluated without error.
        If Feldzuweisung_Ist_Pflichtfeld And LblVorschau.Text.Trim = "" Then
            LblVorschau.Text = "FEHLER: Pflichtfeld nicht gefüllt"
        End If


        ' The three checks below each mark the preview pink and return before the green colour and
        ' the HTML conversion; the match here ignores case.
        If LblVorschau.Text.ToUpper.StartsWith("!!! FEHLER BEIM") And LblVorschau.Text.ToUpper.EndsWith(" --> PROTOKOLL ANSEHEN!") Then
            LblVorschau.BackColor = Color.LightPink
            Exit Sub
        End If

        ' This fixed result value is also treated as an error.
        If LblVorschau.Text = "-12341234" Then
            LblVorschau.BackColor = Color.LightPink
            Exit Sub
        End If


        If LblVorschau.Text.StartsWith("FEHLER") Then
            LblVorschau.BackColor = Color.LightPink
            Exit Sub
        End If

        ' Green only when no allowed-values warning is showing; otherwise the pink set by that
        ' check stays.
        If LblPlausibilitätsprüfung.Visible = False Then
            LblVorschau.BackColor = Color.LightGreen
        End If

        ' Conversion runs last and only on a preview that passed the error checks; the second
        ' argument is the text "TRUE" or "FALSE" from the font box.
        If ChkHTML.Checked = True Then
            If ChkHTML_Schriftart.Checked Then
                LblVorschau.Text = ConvertRTF2HTML(LblVorschau.Text, "TRUE")
            Else
                LblVorschau.Text = ConvertRTF2HTML(LblVorschau.Text, "FALSE")
            End If
        End If
    End Sub

    ''' <summary>
    ''' Each text change restarts a 1000 ms timer, so typing "12345" causes one record lookup one
    ''' second after the last key instead of five.
    ''' </summary>
    Private Sub ComboBPVorschauDemoBPNr_TextChanged(sender As Object, e As EventArgs) Handles ComboBPVorschauDemoBPNr.TextChanged
        Timer_BPVorschauDemoBPNr.Stop()
        Timer_BPVorschauDemoBPNr.Interval = 1000
        Timer_BPVorschauDemoBPNr.Start()
    End Sub


    Private Sub ChkHTML_CheckedChanged(sender As Object, e As EventArgs) Handles ChkHTML.CheckedChanged
        Feldzuweisung_Textchange()
    End Sub

    Private Sub ChkHTML_Schriftart_CheckedChanged(sender As Object, e As EventArgs) Handles ChkHTML_Schriftart.CheckedChanged
        Feldzuweisung_Textchange()
    End Sub

    ''' <summary>
    ''' Picking an entry also changes the text, so the timer-driven lookup follows a second later;
    ''' this call refreshes the preview at once against the record positioned so far.
    ''' </summary>
    Private Sub ComboBPVorschauDemoNr_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ComboBPVorschauDemoBPNr.SelectedIndexChanged
        Feldzuweisung_Textchange()
    End Sub

    ''' <summary>
    ''' Rebuilds the field list of this module for every language in Combosprache, removes rows of
    ''' languages no longer listed, reloads the grid and restores the column layout the user had.
    ''' The question defaults to No.
    ''' </summary>
    Private Sub CmdFeldListeAktualisieren_Click(sender As Object, e As EventArgs) Handles CmdFeldListeAktualisieren.Click
        Dim LöschArray As New List(Of String)
        Dim Sprachen As New List(Of String)
        Dim meldung As String

        If MessageBox.Show("Soll die Feldliste aktualisiert werden?", "Feldliste aktualisieren?",
            MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = System.Windows.Forms.DialogResult.No Then
            GoTo Ende
        End If

        Cursor.Current = Cursors.WaitCursor
        Sprachen.Clear()

        Dim Eintrag As String

        For Each Eintrag In Combosprache.Items
            ' Same cut as in DGVFuellen: each entry is reduced to its language id.
            If InStr(Eintrag, " -") > 0 Then Eintrag = Strings.Left(Eintrag, InStr(Eintrag, " -")).Trim
            Sprachen.Add(Eintrag)
        Next

        Dim layoutorder As String = LightGrid_SaveColumnLayoutOrder(DGVFelder)

        LöschArray.Clear()
        Select Case EinstFormName
            Case EinstFormluarAufrufName.ARTIKELUPLOADSPRACHE
                LöschArray.Add("product_translation")

                If Not Feldzuweisungsliste_SW_aktualisieren("ARTIKEL", LöschArray, Sprachen) Then
                    MessageBox.Show("Es gab einen Fehler beim Versuch die Feldliste einzulesen - Schauen Sie bitte ins Protokoll!")
                    GoTo Ende
                End If
                ' SWVersioninteger is stored under a key per module only after the rebuild
                ' succeeded.
                FBSetProgrammParameter("FELDLISTEVERSION_ART_UPTRANS", FBProgramParameterType.INTEGER, SWVersioninteger, "APPPARAMETER", Nothing)
            Case EinstFormluarAufrufName.ARTIKELKATEGORIENUPLOADSPRACHE
                LöschArray.Add("category_translation")

                If Not Feldzuweisungsliste_SW_aktualisieren("ARTIKELKATEGORIEN", LöschArray, Sprachen) Then
                    MessageBox.Show("Es gab einen Fehler beim Versuch die Feldliste einzulesen - Schauen Sie bitte ins Protokoll!")
                    GoTo Ende
                End If
                FBSetProgrammParameter("FELDLISTEVERSION_KAT_UPTRANS", FBProgramParameterType.INTEGER, SWVersioninteger, "APPPARAMETER", Nothing)
            Case EinstFormluarAufrufName.HERSTELLERUPLOADSPRACHE
                LöschArray.Add("product_manufacturer_translation")

                If Not Feldzuweisungsliste_SW_aktualisieren("HERSTELLER", LöschArray, Sprachen) Then
                    MessageBox.Show("Es gab einen Fehler beim Versuch die Feldliste einzulesen - Schauen Sie bitte ins Protokoll!")
                    GoTo Ende
                End If
                FBSetProgrammParameter("FELDLISTEVERSION_HST_UPTRANS", FBProgramParameterType.INTEGER, SWVersioninteger, "APPPARAMETER", Nothing)
            Case Else
                MessageBox.Show("Kein 'EinstFormName' hinterlegt!")
        End Select

        ' With languages A and B the statement becomes "Delete from Feldzuweisungen where (
        ' Feldzuweisungen.Sprache <> 'A' AND Feldzuweisungen.Sprache <> 'B' ) AND (Zieltabelle =
        ' …)": the last "AND" is cut off before the closing part. With no languages no delete
        ' runs, so rows are never all removed. The target table list is the same whatever module
        ' is open.
        If Sprachen.Count > 0 Then
            meldung = "Delete from Feldzuweisungen where ("

            For Each Eintrag In Sprachen
                meldung = meldung & " Feldzuweisungen.Sprache <> '" & Eintrag.Replace("'", "''") & "' AND"
            Next
            If meldung.EndsWith("AND") Then
                meldung = Strings.Left(meldung, meldung.Length - 3)
                meldung = meldung & " ) AND (Zieltabelle = 'category_translation' or zieltabelle='product_translation' or zieltabelle='product_manufacturer_translation');"

                FBExecuteSQLNonQuery(meldung, Nothing, "")

            End If
        End If


        ' The detail controls keep the previous row until another row is selected; that selection
        ' first saves them under the ID still in LblID.
        DGVFuellen()

        If layoutorder <> "" Then
            LightGrid_LoadColumnLayoutOrder(DGVFelder, layoutorder)
        End If

Ende:
        Cursor.Current = Cursors.Default
    End Sub


    ''' <summary>
    ''' The button text decides the layout: "LAYOUT" does nothing, "2 ZEILEN" loads the parameter
    ''' ending in VORGABE2, any other text the one ending in VORGABE1. Because
    ''' CmdLoadDefaultLayout_TextChanged performs a click, changing the text is enough to start
    ''' this.
    ''' </summary>
    Private Sub CmdLoadDefaultLayout_Click(sender As Object, e As EventArgs) Handles CmdLoadDefaultLayout.Click

        If CType(sender, PureComponents.EntrySet.Controls.CommandButton).Text.ToUpper = "LAYOUT" Then
            Exit Sub
        End If

        Dim FinalLayoutOrder As String = ""

        If CType(sender, PureComponents.EntrySet.Controls.CommandButton).Text.ToUpper = "2 ZEILEN" Then
            Meldung = "Soll die Standardansicht (2 Zeilen) der Tabelle geladen werden?"
        Else
            Meldung = "Soll die Standardansicht (1 Zeile) der Tabelle geladen werden?"
        End If

        If MessageBox.Show(Meldung, "Layout zurücksetzen?",
            MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = System.Windows.Forms.DialogResult.No Then
            Exit Sub
        End If

        Select Case EinstFormName

            Case EinstFormluarAufrufName.ARTIKELUPLOADSPRACHE
                If CType(sender, PureComponents.EntrySet.Controls.CommandButton).Text.ToUpper = "2 ZEILEN" Then
                    FinalLayoutOrder = FBGetProgrammParameter("LAYOUT_ARTIKELSPRACHE_UPLOAD_VORGABE2", FBProgramParameterType.STRING, "APPPARAMETER", Nothing)
                Else
                    FinalLayoutOrder = FBGetProgrammParameter("LAYOUT_ARTIKELSPRACHE_UPLOAD_VORGABE1", FBProgramParameterType.STRING, "APPPARAMETER", Nothing)
                End If
            Case EinstFormluarAufrufName.ARTIKELKATEGORIENUPLOADSPRACHE
                If CType(sender, PureComponents.EntrySet.Controls.CommandButton).Text.ToUpper = "2 ZEILEN" Then
                    FinalLayoutOrder = FBGetProgrammParameter("LAYOUT_KATEGORIESPRACHE_UPLOAD_VORGABE2", FBProgramParameterType.STRING, "APPPARAMETER", Nothing)
                Else
                    FinalLayoutOrder = FBGetProgrammParameter("LAYOUT_KATEGORIESPRACHE_UPLOAD_VORGABE1", FBProgramParameterType.STRING, "APPPARAMETER", Nothing)
                End If
            Case EinstFormluarAufrufName.HERSTELLERUPLOADSPRACHE
                If CType(sender, PureComponents.EntrySet.Controls.CommandButton).Text.ToUpper = "2 ZEILEN" Then
                    FinalLayoutOrder = FBGetProgrammParameter("LAYOUT_HERSTELLERSPRACHE_UPLOAD_VORGABE2", FBProgramParameterType.STRING, "APPPARAMETER", Nothing)
                Else
                    FinalLayoutOrder = FBGetProgrammParameter("LAYOUT_HERSTELLERSPRACHE_UPLOAD_VORGABE1", FBProgramParameterType.STRING, "APPPARAMETER", Nothing)
                End If
            Case Else
                MessageBox.Show("Kein 'EinstFormName' hinterlegt")
                Exit Sub
        End Select

        ' An empty stored layout leaves the current column order unchanged.
        If FinalLayoutOrder <> "" Then
            LightGrid_LoadColumnLayoutOrder(DGVFelder, FinalLayoutOrder)
        End If

    End Sub

    Private Sub CmdLoadDefaultLayout_TextChanged(sender As Object, e As EventArgs)
        CmdLoadDefaultLayout.PerformClick()
    End Sub


    ''' <summary>
    ''' Key handling for the mapping box is done by Formular_Lupe.
    ''' </summary>
    Private Sub TxtFeldzuweisung_KeyDown(sender As Object, e As KeyEventArgs) Handles TxtFeldzuweisung.KeyDown
        Formular_Lupe(sender, e)
    End Sub

    ''' <summary>
    ''' A new language means a new set of rows, so the grid is reloaded.
    ''' </summary>
    Private Sub ComboSprache_SelectedIndexChanged(sender As Object, e As EventArgs) Handles Combosprache.SelectedIndexChanged
        DGVFuellen()
    End Sub

    ''' <summary>
    ''' Runs the normal row load and preview for every row and collects the field names whose
    ''' preview ends pink. LupenFeldercheck suppresses saving and recolouring during the walk, but
    ''' Feldzuweisung_Textchange still writes UsedIdentifiers for each row it evaluates.
    ''' </summary>
    Private Sub CmdCheckAllForErrors_Click(sender As Object, e As EventArgs) Handles CmdCheckAllForErrors.Click
        Dim Lupenmeldungen As New List(Of String)
        Dim i As Integer
        Dim CaptionText As Integer

        Lupenmeldungen.Clear()

        ' Without a found sample record every preview would be an error, so the check is refused.
        If LblVorschau.Text = "<DIE Büro+ VORSCHAUNUMMER KANN NICHT GEFUNDEN WERDEN - BITTE GÜLTIGE NUMMER EINTRAGEN>" Then
            MessageBox.Show("Keine gültige Vorschaunummer ausgewählt - die Prüfung kann nicht erfolgen.")
            Exit Sub
        End If

        If ComboBPVorschauDemoBPNr.BackColor = Color.LightPink Then
            MessageBox.Show("Keine gültige Vorschaunummer ausgewählt - die Prüfung kann nicht erfolgen.")
            Exit Sub
        End If

        Cursor.Current = Cursors.WaitCursor
        LupenFeldercheck = True
        For i = 0 To DGVFelder.Rows.Count - 1

            ' Column 1 is used for the simulated click; the preview colour after it decides
            ' whether the row counts as an error.
            DGVFelder.Rows(i).Cells(1).Selected = True

            DGVFelder_CellClick(DGVFelder, New PureComponents.EntrySet.Lists.LightGrid.CellClickEventArgs(DGVFelder.Rows(i).Cells(1)))

            If LblVorschau.BackColor = Color.LightPink Then
                ' Each field name is listed once, and the list is sorted before it is shown.
                If Lupenmeldungen.Contains(LblFeldname.Text) = False Then
                    Lupenmeldungen.Add(LblFeldname.Text)
                End If
            End If
        Next

        ' Leaves the grid on the last row; display errors here are ignored.
        If DGVFelder.Rows.Count > 0 Then
            Try
                DGVFelder.ScrollToRow(DGVFelder.Rows.Count - 1)
                DGVFelder.CurrentRow = DGVFelder.Rows(DGVFelder.Rows.Count - 1)
                DGVFelder.Refresh()
            Catch ex As Exception

            End Try
        End If
        LupenFeldercheck = False
        Cursor.Current = Cursors.Default

        ' One fixed code is stored when no row failed and another when at least one did, under a
        ' parameter key per module.
        If Lupenmeldungen.Count = 0 Then

            Meldung = "Alle Felder konnten zugewiesen werden."
            CaptionText = 6064
        Else
            Lupenmeldungen.Sort()
            Meldung = "Folgende Felder enthalten Fehler:" & vbNewLine

            For Each Eintrag As String In Lupenmeldungen
                Meldung = Meldung & Eintrag & vbNewLine
            Next

            CaptionText = 1000
        End If

        Select Case EinstFormName
            Case EinstFormluarAufrufName.ARTIKELUPLOADSPRACHE
                FBSetProgrammParameter("LUPENCHECK_ART_UPTRANS", FBProgramParameterType.INTEGER, CaptionText, "APPPARAMETER", Nothing)
            Case EinstFormluarAufrufName.ARTIKELKATEGORIENUPLOADSPRACHE
                FBSetProgrammParameter("LUPENCHECK_KAT_UPTRANS", FBProgramParameterType.INTEGER, CaptionText, "APPPARAMETER", Nothing)
            Case EinstFormluarAufrufName.HERSTELLERUPLOADSPRACHE
                FBSetProgrammParameter("LUPENCHECK_HST_UPTRANS", FBProgramParameterType.INTEGER, CaptionText, "APPPARAMETER", Nothing)
            Case Else
                MessageBox.Show("Kein 'EinstFormName' hinterlegt!")
        End Select

        ' The form is no longer kept above other windows when the result appears; the grid gets
        ' focus back afterwards.
        TopMost = False
        MessageBox.Show(Meldung)
        DGVFelder.Select()
    End Sub



    Private Sub DGVFelder_MouseWheel(sender As Object, e As MouseEventArgs) Handles DGVFelder.MouseWheel
        ' PureLightGridMouseScroll returns the row reached by the wheel, or a negative value for
        ' none. A row with more than one cell gets a simulated click on column 1, so the detail
        ' panel follows the scrolling.
        Dim index As Integer = PureLightGridMouseScroll(e, DGVFelder)

        If index >= 0 Then
            If DGVFelder.Rows(index).Cells.Count > 1 Then

                Dim evargs As New PureComponents.EntrySet.Lists.LightGrid.CellClickEventArgs(DGVFelder.Rows(index).Cells(1))

                DGVFelder_CellClick(DGVFelder, evargs)
            End If

            DGVFelder.Invalidate()
        End If
    End Sub


    Private Sub Chkinaktiv_LostFocus(sender As Object, e As EventArgs) Handles Chkinaktiv.LostFocus
        ' Each flag box saves the whole row when it loses focus; DGVTabellenfelderClick detaches
        ' three of these handlers while it loads a row.
        FeldzuweisungSpeichern()
    End Sub

    Private Sub ChkHTML_LostFocus(sender As Object, e As EventArgs) Handles ChkHTML.LostFocus
        FeldzuweisungSpeichern()
    End Sub


    Private Sub ChkFeldNoUpdate_LostFocus(sender As Object, e As EventArgs) Handles ChkFeldNoUpdate.LostFocus
        FeldzuweisungSpeichern()
    End Sub

    Private Sub ChkHTML_Schriftart_LostFocus(sender As Object, e As EventArgs) Handles ChkHTML_Schriftart.LostFocus
        FeldzuweisungSpeichern()
    End Sub


    Private Sub Timer_BPVorschauDemoBPNr_Tick(sender As Object, e As EventArgs) Handles Timer_BPVorschauDemoBPNr.Tick
        ' Stopped first so that the lookup runs once per pause in typing.
        Timer_BPVorschauDemoBPNr.Stop()
        ComboBPVorschauDemoBPNr_Textchange()
    End Sub

    ''' <summary>
    ''' Positions the source table on the sample number and loads its values for the expressions,
    ''' then recomputes the preview. Example: "10023 - Chair" gives InStr 6, so Left(…, 5) =
    ''' "10023".
    ''' </summary>
    Sub ComboBPVorschauDemoBPNr_Textchange()
        Dim BPDemoArtikelnr As String
        BPDemoArtikelnr = ComboBPVorschauDemoBPNr.Text

        If InStr(BPDemoArtikelnr, " - ") > 0 Then
            BPDemoArtikelnr = Strings.Left(BPDemoArtikelnr, InStr(BPDemoArtikelnr, " - ") - 1).Trim
        End If
        BPDemoArtikelnr = Trim(BPDemoArtikelnr.ToString)
        Protokoll.WriteEntry("------------ Demo Büro+ Vorschaunummer: " & BPDemoArtikelnr & " ------------", 999)

        ' The fields are switched off during the lookup and switched on again only after a
        ' successful one.
        Formular_Felddarstellung(False)

        Select Case EinstFormName
            Case EinstFormluarAufrufName.ARTIKELUPLOADSPRACHE
                If BPArtikel.IsRanged Then BPArtikel.CancelRange()
                BPArtikel.First()
                BPArtikel.Indices("Nr").Select
                ' SetKey, assigning the key field and GotoKey seek the record with this number; a
                ' False result from GotoKey is treated as not found. On a miss the method returns
                ' before the green colour is set, so Feldzuweisung_Textchange then shows the
                ' not-found text.
                BPArtikel.SetKey
                BPArtikel.Fields("ArtNr").AsString = BPDemoArtikelnr
                If Not BPArtikel.GotoKey Then
                    LblVorschau.Text = "<DIE Büro+ VORSCHAUNUMMER KANN NICHT GEFUNDEN WERDEN - BITTE GÜLTIGE NUMMER EINTRAGEN>"
                    Protokoll.WriteErrorEntry("DemoHersteller: *" & BPDemoArtikelnr & "* kann nicht gefunden werden.")
                    ComboBPVorschauDemoBPNr.BackColor = Color.LightPink
                    LblVorschau.BackColor = Color.LightPink
                    CmdLL_FX.Enabled = False
                    Exit Sub
                Else
                    LblVorschau.Text = ""
                End If

                LL_GetVariables_From_BP("ARTIKEL", "ARTIKEL", True, Nothing, False, True)

                Dim KeineVarianten As Boolean
                ' For each enabled variant slot i the article field "VgbAusPVar" & i holds the
                ' number to seek (−1 when empty). Example: i = 2 reads VgbAusPVar2 and loads
                ' prefix "ARTIKEL_MANDANT_ARTAP2", the same name the assistant writes as
                ' "ARTIKEL_MANDANT_ARTAP2.Bez". A miss passes True as the fifth argument for that
                ' slot.
                If BPAnzahl_freigeschalteter_Artikelvarianten > 0 Then

                    For i As Integer = 1 To BPAnzahl_freigeschalteter_Artikelvarianten

                        KeineVarianten = False

                        'Ein Feature seit Vers. 6.1: Eine Artikelvariante ist unter Umständen gar nicht vorhanden.
                        'Es kann daher sein das der Gesuchte Wert NICHT vorhanden ist
                        If BPMandant_ArtAP.IsRanged Then BPMandant_ArtAP.CancelRange()
                        BPMandant_ArtAP.Indices("NR").Select()
                        BPMandant_ArtAP.SetKey()
                        BPMandant_ArtAP.Fields("Nr").AsInteger = IntegerNotDBNull(BPArtikel.Fields("VgbAusPVar" & i.ToString).Value, -1)
                        If Not BPMandant_ArtAP.GotoKey Then
                            KeineVarianten = True
                            Protokoll.WriteEntry("Zu dieser Artikelnummer wurde keine Variante (" & i.ToString & ") gefunden. Wählen Sie einen Artikel aus, der einen Eintrag hat.", 999)
                        End If

                        LL_GetVariables_From_BP("MANDANT_ARTAP" & i.ToString, "ARTIKEL_MANDANT_ARTAP" & i.ToString, False, Nothing, KeineVarianten, True)

                    Next
                End If

                Dim BPDemoWarengruppennummer As String

                Try
                    ' A product group number that cannot be read counts as empty.
                    BPDemoWarengruppennummer = StringNOTDBNull(BPArtikel.Fields("WgrNr").Text, "")
                Catch ex As Exception
                    BPDemoWarengruppennummer = ""
                End Try


                ' The flag is reused for the product group: it starts True and becomes False only
                ' when the group number is found.
                KeineVarianten = True

                If BPDemoWarengruppennummer.Trim <> "" Then

                    BPWarengruppen.First()
                    BPWarengruppen.Indices("Nr").Select()
                    BPWarengruppen.SetKey
                    BPWarengruppen.Fields("WgrNr").AsString = BPDemoWarengruppennummer
                    If BPWarengruppen.GotoKey Then
                        KeineVarianten = False
                    Else
                        Meldung = "Keine gültige Warengruppennummer bei diesem Artikel hinterlegt (" & BPDemoArtikelnr & ") - Dummy-Daten werden verwendet."
                        Protokoll.WriteErrorEntry(Meldung)
                    End If
                End If
                LL_GetVariables_From_BP("WARENGRUPPEN", "WARENGRUPPEN", False, Nothing, KeineVarianten, True)

            Case EinstFormluarAufrufName.ARTIKELKATEGORIENUPLOADSPRACHE
                If BPArtikelkategorien.IsRanged Then BPArtikelkategorien.CancelRange()
                BPArtikelkategorien.First()
                BPArtikelkategorien.Indices("Nr").Select
                BPArtikelkategorien.SetKey
                BPArtikelkategorien.Fields("Nr").AsString = BPDemoArtikelnr
                If Not BPArtikelkategorien.GotoKey Then
                    LblVorschau.Text = "<DIE Büro+ VORSCHAUNUMMER KANN NICHT GEFUNDEN WERDEN - BITTE GÜLTIGE NUMMER EINTRAGEN>"
                    Protokoll.WriteErrorEntry("DemoArtikelkategorie: *" & BPDemoArtikelnr & "* kann nicht gefunden werden.")
                    ComboBPVorschauDemoBPNr.BackColor = Color.LightPink
                    LblVorschau.BackColor = Color.LightPink
                    CmdLL_FX.Enabled = False
                    Exit Sub
                Else
                    LblVorschau.Text = ""
                End If

                LL_GetVariables_From_BP("ARTIKELKATEGORIEN", "ARTIKELKATEGORIEN", True, Nothing, False, True)

            Case EinstFormluarAufrufName.HERSTELLERUPLOADSPRACHE
                If BPAdressen.IsRanged Then BPAdressen.CancelRange()
                BPAdressen.First()
                BPAdressen.Indices("Nr").Select
                BPAdressen.SetKey
                BPAdressen.Fields("AdrNr").AsString = BPDemoArtikelnr
                If Not BPAdressen.GotoKey Then
                    LblVorschau.Text = "<DIE Büro+ VORSCHAUNUMMER KANN NICHT GEFUNDEN WERDEN - BITTE GÜLTIGE NUMMER EINTRAGEN>"
                    Protokoll.WriteErrorEntry("DemoHersteller: *" & BPDemoArtikelnr & "* kann nicht gefunden werden.")
                    ComboBPVorschauDemoBPNr.BackColor = Color.LightPink
                    LblVorschau.BackColor = Color.LightPink
                    CmdLL_FX.Enabled = False
                    Exit Sub
                Else
                    LblVorschau.Text = ""
                End If

                ' After the address itself, its billing address is loaded under the prefix
                ' "ANSCHRIFTEN_RE".
                LL_GetVariables_From_BP("ADRESSEN", "ADRESSEN", True, Nothing, False, True)

                Dim KeineVarianten As Boolean

                KeineVarianten = False
                If BPAnschriften.IsRanged Then BPAnschriften.CancelRange()
                BPAnschriften.Indices("AdrNrAnsNr").Select()
                BPAnschriften.SetKey()
                BPAnschriften_AdrNr.AsString = BPDemoArtikelnr
                ' KeyFieldCount = 1 makes GotoKey use only the address number part of the
                ' "AdrNrAnsNr" index, so it lands on the first address of that number.
                BPAnschriften.KeyFieldCount = 1

                If Not BPAnschriften.GotoKey Then
                    KeineVarianten = True
                    Protokoll.WriteErrorEntry("Zu dieser Adressnummer wurde keine Standard Rechnungsanschrift gefunden - die erste Anschrift wird verwendet.")
                Else

                    ' The loop walks the addresses of this number and stops on the first one with
                    ' StdReKZ set. If none has it, the first address of the number is taken again.
                    Do While Not BPAnschriften.Eof And BPAnschriften_AdrNr.Text = BPDemoArtikelnr
                        If BooleanNotDBnull(BPAnschriften.Fields("StdReKZ").Value, False) Then
                            KeineVarianten = False
                            Exit Do
                        Else
                            KeineVarianten = True
                        End If
                        BPAnschriften.Next()
                    Loop
                    If KeineVarianten Then
                        BPAnschriften.SetKey()
                        BPAnschriften_AdrNr.AsString = BPDemoArtikelnr
                        BPAnschriften.KeyFieldCount = 1
                        ' After the second seek the flag is True only when the number has no
                        ' address at all.
                        KeineVarianten = Not BPAnschriften.GotoKey
                    End If

                End If

                LL_GetVariables_From_BP("ANSCHRIFTEN", "ANSCHRIFTEN_RE", False, Nothing, KeineVarianten, True)

            Case Else
                MessageBox.Show("Kein 'EinstFormName' hinterlegt")
        End Select


        ' Reached only after a successful lookup; marks the number valid and recomputes the
        ' preview for the current row.
        Formular_Felddarstellung(True)
        ComboBPVorschauDemoBPNr.BackColor = Color.LightGreen
        CmdLL_FX.Enabled = True
        Feldzuweisung_Textchange()
    End Sub

    Private Sub LblFeldname_TextChanged(sender As Object, e As EventArgs) Handles LblFeldname.TextChanged
        If Not LupenFeldercheck Then
            ' Recolours the grid on every field change, except during the batch check.
            LightGrid_Unterschiede_einfaerben(DGVFelder, HashSpaltenindex.Item("FELDZUWEISUNG"), HashSpaltenindex.Item("VORGABE"), False)
        End If
    End Sub

    Private Sub FrmEinstSyncSprache_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        ' Escape closes the default panel only while TxtVorgabe is visible.
        If e.KeyCode = Keys.Escape And TxtVorgabe.Visible = True Then
            mdlFeldzuweisungen.Formular_cmdVorgabeClose_Click(Me, Nothing)
        End If
    End Sub

    Sub CMDRelationCheck()
        ' The relations button is hidden on every call, and an open relations window is hidden
        ' too.
        CmdRelations.Visible = False


        If FrmRelationen.Visible Then
            FrmRelationen.Hide()
            Exit Sub
        End If
    End Sub

    ''' <summary>
    ''' Copies mapping text, used identifiers and flags of the current language to another language
    ''' id, row by row matched on Feldname, language and target table. Only rows already present in
    ''' the target language are updated; nothing is inserted. Failed updates are logged and the loop
    ''' continues.
    ''' </summary>
    Private Sub CmdKopieren_Click(sender As Object, e As EventArgs) Handles CmdKopieren.Click
        Dim mysprache As String
        Dim mysprachetoID As String
        Dim SQlString As String
        Dim tabellen As HashSet(Of String) = New HashSet(Of String)
        Dim cmd As FirebirdSql.Data.FirebirdClient.FbCommand
        cmd = New FirebirdSql.Data.FirebirdClient.FbCommand

        Meldung = "Die Daten der aktuellen Sprache:" & vbNewLine & Combosprache.Text & vbNewLine & "sollen auf welche Sprach-ID Nummer kopiert werden?"

        mysprachetoID = InputBox(Meldung, "Ziel-Sprachnummer", "", -1, -1).Trim


        If mysprachetoID <> "" Then
            SQlString = "Select "
            SQlString = SQlString & " Hex(`language`.`id`) As id FROM"
            SQlString = SQlString & " `language` where Hex(`language`.`id`)='" & MySql.Data.MySqlClient.MySqlHelper.EscapeString(mysprachetoID) & "';"


            ' The id typed by the user is escaped with MySqlHelper.EscapeString and must match a
            ' language id in hex form, or nothing is copied.
            If MySQLGetStringVALUE(SQlString) = "" Then
                MessageBox.Show("Die Ziel-Sprach-ID gibt es nicht.")
                Exit Sub
            End If

            mysprache = Combosprache.Text
            If InStr(mysprache, " -") > 0 Then mysprache = Strings.Left(mysprache, InStr(mysprache, " -")).Trim

            ' Compared as exact text with the id cut from Combosprache.
            If mysprache = mysprachetoID Then
                MessageBox.Show("Die Daten können nicht auf sich selbst kopiert werden.")
                Exit Sub
            End If

            tabellen.Clear()
            Select Case EinstFormName

                Case EinstFormluarAufrufName.ARTIKELUPLOADSPRACHE
                    tabellen.Add("property_group_translation")
                    tabellen.Add("product_translation")
                    tabellen.Add("property_group_option_translation")
                Case EinstFormluarAufrufName.ARTIKELKATEGORIENUPLOADSPRACHE
                    tabellen.Add("category_translation")
                Case EinstFormluarAufrufName.HERSTELLERUPLOADSPRACHE
                    tabellen.Add("product_manufacturer_translation")
                Case Else
                    MessageBox.Show("Keine Zieltabelle hinterlegt")
                    Exit Sub
            End Select

            For Each falleID As String In tabellen

                ' Source rows are loaded per target table into the temporary table SPRACHE, which
                ' is cleared after all tables are done.
                SQlString = "Select * from Feldzuweisungen where Feldzuweisungen.Sprache='" & mysprache.ToString.Replace("'", "''") & "' and zieltabelle='" & falleID & "';"

                FBFillDataset("SPRACHE", 13, "", SQlString, "", Nothing, Nothing)

                For Each Feldzuweisung As DataRow In FBDataset.Tables("SPRACHE").Rows
                    SQlString = "Update Feldzuweisungen set Feldzuweisung=@Feldzuweisung,Usedidentifiers=@Usedidentifiers,Inaktiv=@Inaktiv,Feldnoupdate=@Feldnoupdate,"
                    SQlString = SQlString & "HTML=@HTML,HTML_SCHRIFTART=@HTML_SCHRIFTART where "
                    SQlString = SQlString & "Feldname=@Feldname and Sprache=@Sprache and Zieltabelle=@Zieltabelle;"

                    ' Each row gets a new command on FB_Tabellen, disposed after execution.
                    cmd = New FirebirdSql.Data.FirebirdClient.FbCommand(SQlString, FB_Tabellen)

                    cmd.Parameters.AddWithValue("@Feldzuweisung", Feldzuweisung("Feldzuweisung").ToString)
                    cmd.Parameters.AddWithValue("@Usedidentifiers", Feldzuweisung("Usedidentifiers").ToString)
                    cmd.Parameters.AddWithValue("@Inaktiv", Feldzuweisung("Inaktiv").ToString)
                    cmd.Parameters.AddWithValue("@Feldnoupdate", Feldzuweisung("Feldnoupdate").ToString)
                    cmd.Parameters.AddWithValue("@HTML", Feldzuweisung("HTML").ToString)
                    cmd.Parameters.AddWithValue("@HTML_SCHRIFTART", Feldzuweisung("HTML_SCHRIFTART").ToString)

                    cmd.Parameters.AddWithValue("@Feldname", Feldzuweisung("Feldname").ToString)
                    cmd.Parameters.AddWithValue("@Sprache", mysprachetoID)
                    cmd.Parameters.AddWithValue("@Zieltabelle", falleID)
                    FBEQWP = FBExecuteQueryWithParameter(cmd)

                    If Not FBEQWP.Result Then
                        Protokoll.WriteEntry("Sprache Daten in andere Sprache kopieren: " + FBEQWP.Message, 999)
                    End If
                    cmd.Dispose()
                Next
            Next

            FBDataset.Tables("SPRACHE").Clear()

            MessageBox.Show("Daten wurden kopiert - bitte prüfen Sie die Daten.")
        End If
    End Sub

    Private Sub Chkinaktiv_CheckedChanged(sender As Object, e As EventArgs) Handles Chkinaktiv.CheckedChanged

    End Sub

    Private Sub ChkFeldNoUpdate_CheckedChanged(sender As Object, e As EventArgs) Handles ChkFeldNoUpdate.CheckedChanged

    End Sub
    ''' <summary>
    ''' Defines the expression fields for the current field name, using Formular_FX_LetztesZielFeld
    ''' as a one-entry cache. Example: field "name" in the article module calls
    ''' LL_Define_Fields("ARTIKELSprache.name", True). For manufacturers the name is cached but no
    ''' fields are defined.
    ''' </summary>
    Sub Feldereinlesen()

        If LblFeldname.Text = Formular_FX_LetztesZielFeld Then Exit Sub

        Formular_FX_LetztesZielFeld = LblFeldname.Text

        Select Case EinstFormName

            Case EinstFormluarAufrufName.HERSTELLERUPLOADSPRACHE
                Exit Sub
            Case EinstFormluarAufrufName.ARTIKELUPLOADSPRACHE
                LL_Define_Fields("ARTIKELSprache." & LblFeldname.Text, True)
            Case EinstFormluarAufrufName.ARTIKELKATEGORIENUPLOADSPRACHE
                LL_Define_Fields("ARTIKELKATEGORIENSprache." & LblFeldname.Text, True)
            Case Else
                MessageBox.Show("Kein 'EinstFormName' hinterlegt!")
        End Select

        Exit Sub

    End Sub


    ''' <summary>
    ''' Sets up variant, picture meta and property mappings for the main language in four optional
    ''' questions. An empty answer or Cancel skips to the next question; text that is not a number,
    ''' or a number out of range, repeats the question. The grid is reloaded at the end.
    ''' </summary>
    Private Sub CmdAssistent_Click(sender As Object, e As EventArgs) Handles CmdAssistent.Click
        Dim Frage As String
        Dim frageant As String
        Dim anzguelt As Integer
        Dim HauptspracheID As String
        Dim Zusatz As String

        HauptspracheID = FBGetProgrammParameter("HauptspracheID", FBProgramParameterType.STRING, "APPPARAMETER", Nothing).ToString
        HauptspracheID = HauptspracheID.ToUpper

        ' The combo text must begin with the main language id, ignoring case.
        If Combosprache.Text.ToUpper.StartsWith(HauptspracheID.ToUpper) = False Then
            MessageBox.Show("Der Assistent funktioniert nur für die Hauptsprache - die bitte einstellen.")
            Exit Sub
        End If

fragevar1:

        Frage = "Wieviele Ausprägungen (und damit auch Varianten) gibt es maximal? Abbruch klicken für Frage überspringen"

        frageant = InputBox(Frage, "Anzahl Ausprägungen?", "", -1, -1)

        If frageant.Trim = "" Then GoTo fragevarMetaTitles
        frageant = frageant.Trim

        If IsNumeric(frageant) = False Then
            Meldung = "Die Antwort muss eine Zahl sein - darf keine Buchstaben enthalten. Abbruch überspringt diese Frage."
            MessageBox.Show(Meldung)
            GoTo fragevar1
        End If

        Protokoll.WriteEntry("Frage: " & Frage & " --> Antwort war: " & frageant, 999)
        anzguelt = Val(frageant)

        ' The upper bound is the number of enabled variant slots; the same count limits the slot
        ' loop in ComboBPVorschauDemoBPNr_Textchange.
        If (anzguelt < 0) Or (anzguelt > BPAnzahl_freigeschalteter_Artikelvarianten) Then
            MessageBox.Show("Nur Werte zwischen 0 und " & BPAnzahl_freigeschalteter_Artikelvarianten & " sind zugelassen. Frage wird wiederholt.")
            GoTo fragevar1
        End If

        ' Slot 10 is filled only when the answer is exactly 10; slots 9 down to 1 follow in the
        ' loop. Example: answer 3 fills slots 1 to 3 with "ARTIKEL_MANDANT_ARTAP<i>.Bez" and
        ' "ARTIKEL.ArtAusPVarBez<i>" and sets them active, while slots 4 to 10 are emptied and set
        ' inactive with no update.
        If anzguelt = 10 Then
            Zusatz = "update feldzuweisungen set Feldzuweisung='ARTIKEL_MANDANT_ARTAP10.Bez',Inaktiv='False',Feldnoupdate='False' " &
                " where feldzuweisungen.feldname='SC6_AUSPRAEGUNG10' and Sprache='" & HauptspracheID & "';"
            FBExecuteSQLNonQuery(Zusatz, Nothing, "")

            Zusatz = "update feldzuweisungen set Feldzuweisung='ARTIKEL.ArtAusPVarBez10',Inaktiv='False',Feldnoupdate='False' " &
                " where feldzuweisungen.feldname='SC6_VARIANTE10' and Sprache='" & HauptspracheID & "';"
            FBExecuteSQLNonQuery(Zusatz, Nothing, "")
        Else
            Zusatz = "update feldzuweisungen set Feldzuweisung='',Inaktiv='True',Feldnoupdate='True' " &
                " where feldzuweisungen.feldname='SC6_AUSPRAEGUNG10' and Sprache='" & HauptspracheID & "';"
            FBExecuteSQLNonQuery(Zusatz, Nothing, "")

            Zusatz = "update feldzuweisungen set Feldzuweisung='',Inaktiv='True',Feldnoupdate='True' " &
                " where feldzuweisungen.feldname='SC6_VARIANTE10' and Sprache='" & HauptspracheID & "';"
            FBExecuteSQLNonQuery(Zusatz, Nothing, "")
        End If
        For i As Integer = 9 To 1 Step -1
            If anzguelt >= i Then
                Zusatz = "update feldzuweisungen set Feldzuweisung='ARTIKEL_MANDANT_ARTAP" & i.ToString & ".Bez',Inaktiv='False',Feldnoupdate='False' " &
                " where feldzuweisungen.feldname='SC6_AUSPRAEGUNG" & i.ToString & "' and Sprache='" & HauptspracheID & "';"
                FBExecuteSQLNonQuery(Zusatz, Nothing, "")

                Zusatz = "update feldzuweisungen set Feldzuweisung='ARTIKEL.ArtAusPVarBez" & i.ToString & "',Inaktiv='False',Feldnoupdate='False' " &
                " where feldzuweisungen.feldname='SC6_VARIANTE" & i.ToString & "' and Sprache='" & HauptspracheID & "';"
                FBExecuteSQLNonQuery(Zusatz, Nothing, "")
            Else
                Zusatz = "update feldzuweisungen set Feldzuweisung='',Inaktiv='True',Feldnoupdate='True' " &
                " where feldzuweisungen.feldname='SC6_AUSPRAEGUNG" & i.ToString & "' and Sprache='" & HauptspracheID & "';"
                FBExecuteSQLNonQuery(Zusatz, Nothing, "")

                Zusatz = "update feldzuweisungen set Feldzuweisung='',Inaktiv='True',Feldnoupdate='True' " &
                " where feldzuweisungen.feldname='SC6_VARIANTE" & i.ToString & "' and Sprache='" & HauptspracheID & "';"
                FBExecuteSQLNonQuery(Zusatz, Nothing, "")
            End If
        Next

fragevarMetaTitles:

        Frage = "Wieviele Meta Titel bei Bildern sind aktiv? Abbruch klicken für Frage überspringen"

        frageant = InputBox(Frage, "Anzahl Meta Titel?", "", -1, -1)

        If frageant.Trim = "" Then
            GoTo fragevarMetaAlttexte
        End If
        frageant = frageant.Trim

        If IsNumeric(frageant) = False Then
            Meldung = "Die Antwort muss eine Zahl sein - darf keine Buchstaben enthalten. Abbruch überspringt diese Frage."
            MessageBox.Show(Meldung)
            GoTo fragevarMetaTitles
        End If

        Protokoll.WriteEntry("Frage: " & Frage & " --> Antwort war: " & frageant, 999)
        anzguelt = Val(frageant)

        If (anzguelt < 0) Or (anzguelt > BPAnzahl_Artikelbilder()) Then
            MessageBox.Show("Nur Werte zwischen 0 und " & BPAnzahl_Artikelbilder() & " sind zugelassen. Frage wird wiederholt.")
            GoTo fragevarMetaTitles
        End If

        ' Picture slots use two-digit names: Format(3, "00") gives "SC6_BILD_META_TITLE03". Active
        ' slots keep their mapping text and only get their flags set; inactive slots are emptied.
        For i As Integer = 12 To 1 Step -1
            If anzguelt >= i Then
                Zusatz = "update feldzuweisungen set Inaktiv='False',Feldnoupdate='False' " &
                " where feldzuweisungen.feldname='SC6_BILD_META_TITLE" & Format(i, "00") & "' and Sprache='" & HauptspracheID & "';"
                FBExecuteSQLNonQuery(Zusatz, Nothing, "")
            Else
                Zusatz = "update feldzuweisungen set Feldzuweisung='',Inaktiv='True',Feldnoupdate='True' " &
                " where feldzuweisungen.feldname='SC6_BILD_META_TITLE" & Format(i, "00") & "' and Sprache='" & HauptspracheID & "';"
                FBExecuteSQLNonQuery(Zusatz, Nothing, "")
            End If
        Next

fragevarMetaAlttexte:

        Frage = "Wieviele Meta alt. Texte bei Bildern sind aktiv? Abbruch klicken für Frage überspringen"

        frageant = InputBox(Frage, "Anzahl Meta alt. Texte?", "", -1, -1)

        If frageant.Trim = "" Then GoTo fragevar2

        frageant = frageant.Trim

        If IsNumeric(frageant) = False Then
            Meldung = "Die Antwort muss eine Zahl sein - darf keine Buchstaben enthalten. Abbruch überspringt diese Frage."
            MessageBox.Show(Meldung)
            GoTo fragevarMetaAlttexte
        End If

        Protokoll.WriteEntry("Frage: " & Frage & " --> Antwort war: " & frageant, 999)
        anzguelt = Val(frageant)

        ' Same limit as for the meta titles: the number of article pictures from
        ' BPAnzahl_Artikelbilder.
        If (anzguelt < 0) Or (anzguelt > BPAnzahl_Artikelbilder()) Then
            MessageBox.Show("Nur Werte zwischen 0 und " & BPAnzahl_Artikelbilder() & " sind zugelassen. Frage wird wiederholt.")
            GoTo fragevarMetaAlttexte
        End If

        For i As Integer = 12 To 1 Step -1
            If anzguelt >= i Then
                Zusatz = "update feldzuweisungen set Inaktiv='False',Feldnoupdate='False' " &
                " where feldzuweisungen.feldname='SC6_BILD_META_ALTTEXT" & Format(i, "00") & "' and Sprache='" & HauptspracheID & "';"
                FBExecuteSQLNonQuery(Zusatz, Nothing, "")
            Else
                Zusatz = "update feldzuweisungen set Feldzuweisung='',Inaktiv='True',Feldnoupdate='True' " &
                " where feldzuweisungen.feldname='SC6_BILD_META_ALTTEXT" & Format(i, "00") & "' and Sprache='" & HauptspracheID & "';"
                FBExecuteSQLNonQuery(Zusatz, Nothing, "")
            End If
        Next

fragevar2:


        Frage = "Wieviele Eigenschaften (und damit auch Eigenschaftenwerte) gibt es maximal? Abbruch klicken für Frage überspringen"

        frageant = InputBox(Frage, "Anzahl Eigenschaften?", "", -1, -1)

        If frageant.Trim = "" Then GoTo fragevarEnde
        frageant = frageant.Trim

        If IsNumeric(frageant) = False Then
            Meldung = "Die Antwort muss eine Zahl sein - darf keine Buchstaben enthalten. Abbruch überspringt diese Frage."
            MessageBox.Show(Meldung)
            GoTo fragevar2
        End If

        Protokoll.WriteEntry("Frage: " & Frage & " --> Antwort war: " & frageant, 999)
        anzguelt = Val(frageant)

        ' Up to 60 properties; names are not padded, e.g. "SC6_EIGENSCHAFT7". Only the flags of
        ' property and property value rows change, never their mapping text.
        If (anzguelt < 0) Or (anzguelt > 60) Then
            MessageBox.Show("Nur Werte zwischen 0 und 60 sind zugelassen. Frage wird wiederholt.")
            GoTo fragevar2
        End If

        For i As Integer = 60 To 10 Step -1
            If anzguelt >= i Then
                Zusatz = "update feldzuweisungen set Inaktiv='False',Feldnoupdate='False' " &
                " where feldzuweisungen.feldname='SC6_EIGENSCHAFT" & i.ToString & "' and Sprache='" & HauptspracheID & "';"
                FBExecuteSQLNonQuery(Zusatz, Nothing, "")
                Zusatz = "update feldzuweisungen set Inaktiv='False',Feldnoupdate='False' " &
                " where feldzuweisungen.feldname='SC6_EIGENSCHAFTWERT" & i.ToString & "' and Sprache='" & HauptspracheID & "';"
                FBExecuteSQLNonQuery(Zusatz, Nothing, "")
            Else
                Zusatz = "update feldzuweisungen set Inaktiv='True',Feldnoupdate='True' " &
                " where feldzuweisungen.feldname='SC6_EIGENSCHAFT" & i.ToString & "' and Sprache='" & HauptspracheID & "';"
                FBExecuteSQLNonQuery(Zusatz, Nothing, "")
                Zusatz = "update feldzuweisungen set Inaktiv='True',Feldnoupdate='True' " &
                " where feldzuweisungen.feldname='SC6_EIGENSCHAFTWERT" & i.ToString & "' and Sprache='" & HauptspracheID & "';"
                FBExecuteSQLNonQuery(Zusatz, Nothing, "")
            End If
        Next
        ' Slot 0 is included, and since every accepted answer is at least 0, slot 0 is always set
        ' active.
        For i As Integer = 9 To 0 Step -1
            If anzguelt >= i Then
                Zusatz = "update feldzuweisungen set Inaktiv='False',Feldnoupdate='False' " &
                " where feldzuweisungen.feldname='SC6_EIGENSCHAFT" & i.ToString & "' and Sprache='" & HauptspracheID & "';"
                FBExecuteSQLNonQuery(Zusatz, Nothing, "")
                Zusatz = "update feldzuweisungen set Inaktiv='False',Feldnoupdate='False' " &
                " where feldzuweisungen.feldname='SC6_EIGENSCHAFTWERT" & i.ToString & "' and Sprache='" & HauptspracheID & "';"
                FBExecuteSQLNonQuery(Zusatz, Nothing, "")
            Else
                Zusatz = "update feldzuweisungen set Inaktiv='True',Feldnoupdate='True' " &
                " where feldzuweisungen.feldname='SC6_EIGENSCHAFT" & i.ToString & "' and Sprache='" & HauptspracheID & "';"
                FBExecuteSQLNonQuery(Zusatz, Nothing, "")
                Zusatz = "update feldzuweisungen set Inaktiv='True',Feldnoupdate='True' " &
                " where feldzuweisungen.feldname='SC6_EIGENSCHAFTWERT" & i.ToString & "' and Sprache='" & HauptspracheID & "';"
                FBExecuteSQLNonQuery(Zusatz, Nothing, "")
            End If
        Next

' Reached after the last question or by skipping; the grid is reloaded so the direct database
' updates become visible.
fragevarEnde:
        DGVFuellen()
    End Sub

End Class
