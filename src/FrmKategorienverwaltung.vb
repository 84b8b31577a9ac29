' Sets up the category management form and imports categories from the büro+ article category
' table into the Firebird table KATEGORIEN. When the form is shown, the Firebird category and
' category-language tables and their fields are created if needed. The shop languages are then
' loaded from MySQL into ComboSprache, with the main language preselected, and only after that
' succeeds are the edit controls built in SplitContainer1.Panel2. The import button walks every
' büro+ category record with trigger TGKATID_ID set inactive, and inserts only those whose ID is
' not yet in KATEGORIEN.
Imports BpNT
Imports ShopConnectFlex6.MdlKategorien

Public Class FrmKategorienverwaltung
    ''' <summary>
    ''' The four table and field steps run before anything else, so the Firebird structures exist
    ''' before the language list and the controls are used.
    ''' </summary>
    Private Sub FrmKategorienverwaltung_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        Dim sbSQL As String
        Dim Meldung As String
        Dim SprachID As String
        Dim Vorgabe As Boolean = False


        'Prüfen ob die Tabelle Kategorien in Firebird bereits existiert - falls nicht wird Sie erstellt und die Felder angelegt
        MdlKategorien.Kategorien_Tabelle_Erstellen()


        'Prüfen ob die Tabelle Kategorien_Sprache in Firebird bereits existiert - falls nicht wird Sie erstellt und die Felder angelegt
        MdlKategorien.Kategorien_Sprache_Tabelle_Erstellen()


        'Prüfen ob die Felder der Tabelle Kategorien (foreign key) bereits existieren 
        MdlKategorien.Kategorien_Felder_Erstellen()

        'Prüfen ob die Felder der Tabelle Kategorien_Sprachen (foreign key) bereits existieren 
        MdlKategorien.Kategorien_Sprachen_Felder_Erstellen()

        ' HauptspracheID is read from the program parameters only when it is still empty, so a
        ' value set earlier in the session is kept.
        If HauptspracheID = "" Then
            HauptspracheID = MdlFBDatenbank.FBGetProgrammParameter("HauptspracheID", MdlFBDatenbank.FBProgramParameterType.STRING, "APPPARAMETER", Nothing).ToString()
        End If

        ComboSprache.Enabled = True

        'Shop-Sprachen finden
        sbSQL = "Select "
        ' Hex() turns the language id into text, so it can be shown in the combo and compared with
        ' HauptspracheID by prefix.
        sbSQL &= " Hex(`language`.`id`) As id, `language`.`name`, `locale`.`code` FROM"
        sbSQL &= " `language`"
        sbSQL &= " INNER Join `locale` ON (`language`.`locale_id` = `locale`.`id`)"
        ' Languages whose name contains an exclamation mark are left out of the list.
        sbSQL &= "  where instr(`language`.`name`,'!')=0;"


        Protokoll.WriteEntryProcedure("Shopsprachen zusammensuchen: " & sbSQL, 10)

        ' Fills MySQLDataset with a table named "LANGUAGE", which the checks below read back as
        ' "Language" and "LANGUAGE"; DataSet table lookup matches such names case-insensitively.
        Call MySQLFillDataset("LANGUAGE", 11, "", sbSQL, "")

        Protokoll.WriteEntry("Der Sprach-Daten wurden eingelesen - der MySQL Befehl hat funktioniert.", 10)

        ' The error text built here and in the zero-row branch is only logged and shown at the end
        ' of the method; the success path leaves through Exit Sub first.
        If IsNothing(MySQLDataset.Tables("Language")) Then
            'Es git keine Sprachen im Shop

            Meldung = "Es gab einen Fehler beim Versuch die Sprachen aus dem Shop zu laden: " & vbCrLf
            Meldung &= sbSQL
        Else
            Protokoll.WriteEntry("Die Anzahl an Datensätzen in der Sprachendatei wird geprüft...", 10)
            If MySQLDataset.Tables("Language").Rows.Count = 0 Then
                'Es wurde keine Sprache im Shop gefunden - das kann so eigentlich nicht sein!! Sonst bitte melden
                Meldung = "Es wurde keine Sprache im Shop gefunden - das kann so eigentlich nicht sein! - Prüfen Sie bitte die Sprachen im Shop - wenigstens eine muss es geben!" & vbCrLf
                Meldung &= sbSQL
            Else
                'Hier werden alle Sprachen in die Combobox eingetragen
                ComboSprache.Items.Clear()
                If Not IsNothing(MySQLDataset.Tables("LANGUAGE")) Then
                    Protokoll.WriteEntry("Alle Sprachen werden eingelesen und in eine Combo-Box geschrieben", 10)
                    For Each LanguageRow As DataRow In MySQLDataset.Tables("LANGUAGE").Rows
                        Try
                            ' Each item reads "<hex id> - <name>,<code>", for example "0A1B -
                            ' English,en-GB"; null fields become empty strings. A failing row is
                            ' logged and skipped, so the others are still added.
                            SprachID = StringNOTDBNull(LanguageRow("ID"), "") & " - " & StringNOTDBNull(LanguageRow("name"), "") & "," & StringNOTDBNull(LanguageRow("code"), "")
                            ComboSprache.Items.Add(SprachID)
                        Catch ex As Exception
                            Protokoll.WriteErrorEntry("Es gab einen Fehler die Sprachen einzulesen: " & vbCrLf & ex.Message)
                        End Try
                    Next
                End If
                Protokoll.WriteEntry("Alle Sprachen wurden in die Combo-Box eingetragen", 10)
                'wir suchen alle Sprachen und wählen die Hauptsprache automatisch an - Hauptsprache kommt aus den Parametern des Programms - 'wenn HauptspracheID leer ist, muss diese festgelegt werden
                For intLoop As Integer = 0 To ComboSprache.Items.Count - 1
                    ' Matching is a case-insensitive prefix test on the hex id at the start of the
                    ' item. If HauptspracheID is empty, StartsWith("") is true, so the first item
                    ' is chosen.
                    If ComboSprache.Items(intLoop).ToString.ToLower.StartsWith(HauptspracheID.ToLower) Then
                        ComboSprache.SelectedIndex = intLoop
                        Vorgabe = True
                        Exit For
                    End If
                Next
                If Vorgabe = False Then
                    ComboSprache.SelectedIndex = 0
                End If
                ' The input controls are built only after a language list exists.
                Call ControlsAnlegen()
                Exit Sub

            End If
        End If
        Protokoll.WriteErrorEntry(Meldung)

        MessageBox.Show(Meldung)
        Exit Sub


    End Sub

    Private Sub CmdImport_Click(sender As Object, e As EventArgs) Handles CmdImport.Click
        'Import aller Kategorien aus der Warenwirtschaft

        Dim varAsString As Integer
        Dim bpValues As Hashtable = New Hashtable
        Dim Counter As Integer = 0
        Dim LastBevorMessage As String
        Dim retValue As Integer
        Dim Statement As String

        Cursor.Current = Cursors.WaitCursor

        ' Clears any range on the büro+ table before First(), so the loop and RecordCount cover
        ' every category record.
        If BPArtikelkategorien.IsRanged Then
            BPArtikelkategorien.CancelRange()
        End If

        BPArtikelkategorien.First()

        Protokoll.WriteEntry("Es werden insgesamt: " & BPArtikelkategorien.RecordCount.ToString & " Artikelkategoriedatensätze übernommen.", 999)

        'Deaktivieren des Trigers sobald Datensätze aus der BüroWarewirtschaft eingetragen werden sollen
        Statement = "ALTER TRIGGER TGKATID_ID INACTIVE;"
        LastBevorMessage = ""
        ' All inserts in the loop happen between this statement and the one that reactivates
        ' TGKATID_ID.
        retValue = MdlFBDatenbank.FBExecuteSQLNonQuery(Statement, Nothing, LastBevorMessage)

        Do Until BPArtikelkategorien.Eof
            'first we hae to get all fields from BP
            varAsString = IntegerNotDBNull(BPArtikelkategorien.Fields.Item("ID").Value, 0)

            If varAsString = 0 Then
                'unspecified category from BP - should be ignored
            Else

                ' FBGetLongVALUE returns the matching ID, and a nonzero result counts as True,
                ' meaning the category already exists and is skipped with only a message text set.
                If FBGetLongVALUE("Select ID from Kategorien where ID=" & varAsString.ToString & ";", Nothing) Then
                    Meldung = "Die büro+ Artikelkategorie: " & BPArtikelkategorien.Fields.Item("Nr").Text & " - " & BPArtikelkategorien.Fields.Item("Bez").Text & " existiert bereits und wird hier übersprungen"
                Else
                    ' The one Hashtable is cleared for each record. Its keys are the KATEGORIEN
                    ' column names: the büro+ INDEX field goes to POSITION, BILD1 starts empty,
                    ' and VISIBLE is set to 1.
                    bpValues.Clear()
                    bpValues.Add("ID", BPArtikelkategorien.Fields.Item("ID").Value)
                    bpValues.Add("NR", BPArtikelkategorien.Fields.Item("NR").Value)
                    Meldung = "Nr: " & BPArtikelkategorien.Fields.Item("NR").Value.ToString
                    bpValues.Add("POSITION", BPArtikelkategorien.Fields.Item("INDEX").Value)
                    bpValues.Add("PARENTNR", BPArtikelkategorien.Fields.Item("PARENTNR").Value)
                    bpValues.Add("BEZ", StringNOTDBNull(BPArtikelkategorien.Fields.Item("BEZ").Text, ""))
                    Meldung &= " " & StringNOTDBNull(BPArtikelkategorien.Fields.Item("BEZ").Text, "")
                    bpValues.Add("BILD1", "")
                    bpValues.Add("VISIBLE", 1)

                    Call FBSQL_UpdateOrInsert_Hash(FBSQLUorI_ENUM.INSERT, "KATEGORIEN", bpValues, "")

                    Protokoll.WriteEntry(Meldung, 999)
                End If
            End If
            BPArtikelkategorien.Next()
            ' Counter rises for every record walked, including skipped and ID 0 records, so the
            ' final message gives the number of records visited.
            Counter += 1
        Loop

        Statement = "ALTER TRIGGER TGKATID_ID ACTIVE;"
        LastBevorMessage = ""
        retValue = MdlFBDatenbank.FBExecuteSQLNonQuery(Statement, Nothing, LastBevorMessage)


        Meldung = "Es wurden insgesamt: " & Counter.ToString & " Datensätze übernommen."
        Protokoll.WriteEntry(Meldung, 999)
        MessageBox.Show(Meldung)
        Cursor.Current = Cursors.Default
    End Sub

    ''' <summary>
    ''' Builds four rows, each placed at y = 10 + TVPanelHeader.Height + row * 28. Row 0 holds Lbl0
    ''' and Txt0, row 1 holds Chk1, row 2 holds Lbl2 and Txt2, and row 3 holds Lbl3 and TC3. With a
    ''' header height of 20 the rows sit at y 30, 58, 86 and 114.
    ''' </summary>
    Public Sub ControlsAnlegen()
        Dim intLoop As Integer = 0
        Dim L As New Label
        Dim BoxText As New TextBox
        Dim Chk As New CheckBox

        'Labels und Textboxes



        L.Name = "Lbl" & intLoop.ToString
        L.Text = "Lbl" & intLoop.ToString
        L.Location = New Point(5, 10 + TVPanelHeader.Height + intLoop * 28)
        L.Size = New Size(60, 30)
        Me.SplitContainer1.Panel2.Controls.Add(L)

        BoxText.Name = "Txt" & intLoop.ToString
        BoxText.Location = New Point(60, 10 + TVPanelHeader.Height + intLoop * 28)
        BoxText.Size = New Size(300, 20)
        Me.SplitContainer1.Panel2.Controls.Add(BoxText)

        'Testcheckbox
        intLoop += 1
        Chk.Name = "Chk" & intLoop.ToString
        Chk.Text = "Checkbox" & intLoop.ToString
        Chk.Location = New Point(60, 10 + TVPanelHeader.Height + intLoop * 28)
        Me.SplitContainer1.Panel2.Controls.Add(Chk)

        intLoop += 1
        L = New Label
        L.Name = "Lbl" & intLoop.ToString
        L.Text = "Lbl" & intLoop.ToString
        L.Location = New Point(5, 10 + TVPanelHeader.Height + intLoop * 28)
        L.Size = New Size(60, 30)
        Me.SplitContainer1.Panel2.Controls.Add(L)

        BoxText = New TextBox
        BoxText.Name = "Txt" & intLoop.ToString
        BoxText.Location = New Point(60, 10 + TVPanelHeader.Height + intLoop * 28)
        BoxText.Size = New Size(300, 20)
        Me.SplitContainer1.Panel2.Controls.Add(BoxText)

        intLoop += 1
        L = New Label
        L.Name = "Lbl" & intLoop.ToString
        L.Text = "Lbl" & intLoop.ToString
        L.Location = New Point(5, 10 + TVPanelHeader.Height + intLoop * 28)
        L.Size = New Size(60, 30)
        Me.SplitContainer1.Panel2.Controls.Add(L)

        ' The tab control holds the same text in three forms, plain, RTF and HTML; each page holds
        ' one editor filled to the page and named TB_TEXT, TB_RTF or TB_HTML.
        Dim TabC As New TabControl
        TabC.Name = "TC" & intLoop.ToString
        TabC.Size = New Size(600, 112)
        Dim tp1 As New TabPage
        tp1.Text = "TEXT"
        Dim tp2 As New TabPage
        tp2.Text = "RTF"
        Dim tp3 As New TabPage
        tp3.Text = "HTML"

        Dim TextB As New TextBox
        TextB.Dock = DockStyle.Fill
        TextB.Multiline = True
        TextB.Name = "TB_TEXT"
        Dim RTextB As New RichTextBox
        RTextB.Dock = DockStyle.Fill
        RTextB.Name = "TB_RTF"
        Dim HTextB As New TextBox
        HTextB.Dock = DockStyle.Fill
        HTextB.Name = "TB_HTML"
        HTextB.Multiline = True

        tp1.Controls.Add(TextB)
        tp2.Controls.Add(RTextB)
        tp3.Controls.Add(HTextB)
        Me.SplitContainer1.Panel2.Controls.Add(TabC)
        ' Looks up the tab control just added by its name "TC3"; it is the same object as TabC, so
        ' the pages and the location are set on it.
        Me.SplitContainer1.Panel2.Controls.Item("TC" & intLoop.ToString).Controls.Add(tp1)
        Me.SplitContainer1.Panel2.Controls.Item("TC" & intLoop.ToString).Controls.Add(tp2)
        Me.SplitContainer1.Panel2.Controls.Item("TC" & intLoop.ToString).Controls.Add(tp3)

        Me.SplitContainer1.Panel2.Controls.Item("TC" & intLoop.ToString).Location = New Point(60, 10 + TVPanelHeader.Height + intLoop * 28)
    End Sub

    Private Sub CmdFeldListeAktualisieren_Click(sender As Object, e As EventArgs) Handles CmdFeldListeAktualisieren.Click

    End Sub
End Class
