' Generates SQL script files that move the binary IDs of categories, products and manufacturers in
' a MySQL shop database onto IDs derived from BP record set IDs, and offers helper buttons around
' that migration. Each step button first backs up the affected tables to CSV with
' Tabellen_CSVDatensicherung, then calls ExportKategorien, ExportProduct or ExportHersteller.
' Those methods match shop rows to BP records, collect old-to-new hex ID pairs in a Hashtable and
' write a numbered series of script files, all sharing one timestamp, into the folder held in
' TxtZielordner. The CALL lines in those files use the stored procedures changecategoryid and
' changeproductid, which two separate buttons create, and the product step runs only after the
' product procedure body has been placed in Txt_MysqlProzedur. Every handler shares Meldung,
' HauptspracheID, MySQLDataset, the PBarFortschritt bar and the TxtAblauf log, and reads
' MySQLDataset straight after its own MySQLFillDataset call.
Imports System.Collections.Generic
Imports System.Data
Imports BpNT
Imports MySql.Data.MySqlClient

''' <summary>
''' Declares no fields of its own in this code: state lives in the form's controls and in shared
''' members such as Meldung, MySQLDataset and HauptspracheID. A message left in Meldung by one
''' handler is simply overwritten by the next, so none of the handlers can rely on its earlier
''' content.
''' </summary>
Public Class FrmEinstSyncAllgemeinChangeCrypto
    ''' <summary>
    ''' Closes the form only; no file or database work is pending at this point, because every step
    ''' runs synchronously inside its own click handler.
    ''' </summary>
    Private Sub CmdExit_Click(sender As Object, e As EventArgs) Handles CmdExit.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Runs when the form is first displayed: writes a log entry, proposes CommonAppDataFolder as
    ''' the default target folder for all generated files, and shows the usage hint that the
    ''' generated text files must be run against the database by hand.
    ''' </summary>
    Private Sub FrmEinstSyncAllgemeinChangeCrypto_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        Protokoll.WriteEntry("Modul: Einstellungen->Synchronisation->Allgemein--> Change Crypto wurde aufgerufen", 999)
        ' Only a proposal; every step button reads TxtZielordner again at click time, so the user
        ' may change it before running any step.
        TxtZielordner.Text = CommonAppDataFolder
        Meldung = "Hier werden Textdateien generiert und auf Platte gespeichert, die dann mit phpMyAdmin auf die Datenbank losgelassen werden müssen zum Ändern der ID's aus der Shopware Datenbank in die ID's die notwendig sind."
        LblAblaufhinweis.Text = Meldung
    End Sub


    ''' <summary>
    ''' Category step: checks the target folder, backs up category and category_translation to
    ''' timestamped CSV files, then calls ExportKategorien to write the migration scripts. Any
    ''' failure turns TxtAblauf pink, hides the progress bar and ends the handler, so later stages
    ''' never run on a partial backup.
    ''' </summary>
    Private Sub CmdSchritt1_Click(sender As Object, e As EventArgs) Handles CmdSchritt1.Click
        Dim Zielordner As String
        Dim Zieldateiname As String
        Dim Xanzahl As Integer
        Dim Zeitstempel As String
        ' The folder is trimmed and one trailing backslash removed, because every file name is
        ' built as folder & "\" & name; a typed "C:\Daten\" therefore becomes "C:\Daten" and files
        ' land at "C:\Daten\Kategorien_...csv" with a single separator. Writing the cleaned value
        ' back matters because ExportKategorien builds its paths from TxtZielordner.Text, not from
        ' this local variable.
        Zielordner = TxtZielordner.Text.Trim
        If Zielordner.EndsWith("\") Or Zielordner.EndsWith("\") Then
            Zielordner = Microsoft.VisualBasic.Left(Zielordner, Zielordner.Length - 1)
            TxtZielordner.Text = Zielordner
        End If
        ' An empty folder would turn every target into a path starting with "\", so the run stops
        ' before any backup is attempted.
        If Zielordner.Length = 0 Then
            MessageBox.Show("Kein Zielordner angegeben.")
            PBarFortschritt.Visible = False
            Exit Sub
        End If
        ' The folder must already exist; nothing here creates it, and the CSV export and
        ' WriteAllText calls would fail otherwise.
        If System.IO.Directory.Exists(Zielordner) = False Then
            MessageBox.Show("Den Zielordner: " & TxtZielordner.Text & " gibt es nicht.")
            PBarFortschritt.Visible = False
            Exit Sub
        End If
        ' Light yellow marks a run in progress; it switches to pink on any failure and stays
        ' yellow on success.
        TxtAblauf.BackColor = Color.LightYellow
        ' Timestamp in the form yyyyMMdd_HH_mm_ss, shared by both backup files of this run.
        ' ExportKategorien builds its own timestamp later, so its files can carry a value a second
        ' or more after these backups.
        Zeitstempel = Format([Now], "yyyyMMdd") & "_" & Format([Now], "HH_mm_ss")
        PBarFortschritt.Visible = True
        Zieldateiname = Zielordner & "\" & "Kategorien_Schritt1_category_Originaltabelle_" & Zeitstempel & ".csv"

        'Alte Texte anscheiden
        If TxtAblauf.Text.Trim.Length > 10 Then
            Meldung = "####################################################" & vbNewLine
            Meldung &= "####################################################" & vbNewLine
            Meldung &= "####################################################" & vbNewLine
            Meldung &= vbNewLine & vbNewLine
            TxtAblauf.Text = Meldung & vbNewLine & TxtAblauf.Text
        End If

        'Hier Tabellen sichern.
        Meldung = "1. Schritt Kategorien: Category wird zunächst gesichert..."
        TxtAblauf.Text = Meldung & vbNewLine & TxtAblauf.Text
        ' Tabellen_CSVDatensicherung returns the number of exported rows, or -1 on failure. Zero
        ' is a valid result for an empty table and does not stop the run.
        Xanzahl = Tabellen_CSVDatensicherung(Zieldateiname, "category")
        If Xanzahl = -1 Then
            Meldung = "Fehler beim Export der Tabelle category - hier wird abgebrochen."
            TxtAblauf.BackColor = Color.LightPink
            TxtAblauf.Text = Meldung & vbNewLine & TxtAblauf.Text
            MessageBox.Show(Meldung)
            PBarFortschritt.Visible = False
            Exit Sub
        Else
            Meldung = "Tabelle: category wurde korrekt exportiert." & vbNewLine
            Meldung &= Xanzahl.ToString & " Datensätze wurden exportiert" & vbNewLine
            Meldung &= "------------------------------------------------------------"
            TxtAblauf.Text = Meldung & vbNewLine & TxtAblauf.Text
        End If
        '
        Zieldateiname = Zielordner & "\" & "Kategorien_Schritt1_category_Translation_Originaltabelle_" & Zeitstempel & ".csv"
        Xanzahl = Tabellen_CSVDatensicherung(Zieldateiname, "category_translation")
        If Xanzahl = -1 Then
            Meldung = "Fehler beim Export der Tabelle category_translation - hier wird abgebrochen."
            TxtAblauf.BackColor = Color.LightPink
            TxtAblauf.Text = Meldung & vbNewLine & TxtAblauf.Text
            MessageBox.Show(Meldung)
            PBarFortschritt.Visible = False
            Exit Sub
        Else
            Meldung = "Tabelle: category_translation wurde korrekt gesichert." & vbNewLine
            Meldung &= Xanzahl.ToString & " Datensätze wurden exportiert" & vbNewLine
            Meldung &= "------------------------------------------------------------"
            TxtAblauf.Text = Meldung & vbNewLine & TxtAblauf.Text
        End If

        ' From here the category scripts are written; the backups above must have succeeded first,
        ' because the scripts change IDs in place once executed.
        Meldung = "2. Schritt Kategorien: Für Nacharbeiten - Tabelle wird erzeugt."
        TxtAblauf.Text = Meldung & vbNewLine & TxtAblauf.Text
        ' ExportKategorien logs unmatched category paths to Protokoll and only shows a message box
        ' for file errors, so this branch points the user to the log instead of repeating the
        ' details.
        If ExportKategorien() = False Then
            Meldung = "Fehler beim Versuch die Kategorien zu bearbeiten - hier wird abgebrochen. (Siehe Protokoll)"
            TxtAblauf.BackColor = Color.LightPink
            TxtAblauf.Text = Meldung & vbNewLine & TxtAblauf.Text
            PBarFortschritt.Visible = False
            Exit Sub
        End If
        ' The closing lines are prepended to the log while two blank lines are appended at its
        ' end.
        Meldung = "Produkte Gegenprobebefehle wurden erzeugt" & vbNewLine
        Meldung &= "------------------------------------------------------------"
        TxtAblauf.Text = Meldung & vbNewLine & TxtAblauf.Text & vbNewLine & vbNewLine
        ' Instructions for the manual order of work: run the check query and note the count,
        ' execute the scripts in batches of at most 10,000 rows, rerun the check to inspect rows
        ' that were not switched, then start the sync.
        Meldung = "Der weitere Ablauf ist wie folgt:" & vbNewLine
        Meldung &= "Aus der Datei der Gegenprobebefehle die SQL Statements laufen lassen und die Anzahl an gefunden Datensätzen notieren - für alle 3 SQL Befehle." & vbNewLine
        Meldung &= "Die SQL Befehle ausführen lassen - es empfiehlt sich immer nur maximal 10.000 Datensätze zu verarbeiten - gegebenenfalls die CSV Datei mit den SQL Befehlen splitten." & vbNewLine
        Meldung &= "Im Anschluß nochmals die Gegenprobebefehle laufen lassen - evtl. nicht umgeswitchte Datensätze von Hand begutachten. Das sind dann Daten, die NICHT aus büro+ stammen - die können nicht abgeändert werden." & vbNewLine
        Meldung &= "Solche Daten würden beim nächsten Sync gelöscht werden - die richtigen Daten dann übernommen werden - also OBACHT, was man tut !" & vbNewLine
        Meldung &= "DBSync laufen lassen!" & vbNewLine
        TxtAblauf.Text = Meldung & vbNewLine & TxtAblauf.Text
        ' Hidden again only on the success path; each earlier exit hides it on its own.
        PBarFortschritt.Visible = False
    End Sub

    ''' <summary>
    ''' Writes one table to a semicolon-separated CSV file and returns its row count, or -1 on
    ''' failure. The column list comes from MySQLGetFieldnamesWithDatatype, a Hashtable of column
    ''' name to data type; binary(16) columns are read through HEX() so IDs appear as readable hex
    ''' text in the backup, and every column keeps its own name as alias so CSV headers match the
    ''' table.
    ''' </summary>
    Function Tabellen_CSVDatensicherung(Zieldateiname As String, Tabellenname As String) As Integer
        Dim MySQLFields As New Hashtable
        Dim MyMySQLpaarung As DictionaryEntry
        Dim MySQLcommand As String
        ' Starting value, overwritten on every path below: -1 on either failure, otherwise the row
        ' count.
        Tabellen_CSVDatensicherung = 0

        ' Hashtable enumeration order is not defined, so the column order in the SELECT, and
        ' therefore in the CSV, need not follow the table definition.
        MySQLFields = MySQLGetFieldnamesWithDatatype(Tabellenname)
        'Zuerst Command zusammenbauen
        MySQLcommand = "Select "
        For Each MyMySQLpaarung In MySQLFields
            ' Example: a column id of type binary(16) adds "HEX(id) as id,", a column name of type
            ' varchar adds "name as name,". The type text must match "binary(16)" exactly for the
            ' HEX wrapping to apply.
            If MyMySQLpaarung.Value.ToString = "binary(16)" Then
                MySQLcommand &= "HEX(" & MyMySQLpaarung.Key.ToString & ") as " & MyMySQLpaarung.Key.ToString & ","
            Else
                MySQLcommand &= MyMySQLpaarung.Key.ToString & " as " & MyMySQLpaarung.Key.ToString & ","
            End If
        Next
        ' When the Hashtable is empty, for instance for a table name that does not exist, the
        ' command is still "Select " with no comma; that case is logged and returns -1 before any
        ' query is sent.
        If MySQLcommand.EndsWith(",") = False Then
            Protokoll.WriteEntry("Da stimmt was nicht mit der MySQLAbfrage: " & MySQLcommand, 999)
            Tabellen_CSVDatensicherung = -1
            Exit Function
        End If
        ' Removes the last comma, so "Select HEX(id) as id,name as name," becomes "Select HEX(id)
        ' as id,name as name" before " from category;" is appended.
        MySQLcommand = Microsoft.VisualBasic.Left(MySQLcommand, MySQLcommand.Length - 1)
        'Bis hierhin wird der SQL Befehl zusammengebaut.
        MySQLcommand &= " from " & Tabellenname & ";"
        ' Loads the result into MySQLDataset under the table name; both the export below and the
        ' row count read that same table name.
        MySQLFillDataset(Tabellenname, 14, "", MySQLcommand, "")
        ' The dataset table is written with ";" as separator to the given file; a False result is
        ' reported as -1 and the row count is not read.
        If ExportDataSet2CSV(MySQLDataset, Tabellenname, ";", Zieldateiname, True) = False Then
            Tabellen_CSVDatensicherung = -1
            Exit Function
        End If
        ' The count is read after the export, from the table filled above, so it equals the number
        ' of data rows written.
        Tabellen_CSVDatensicherung = MySQLDataset.Tables(Tabellenname).Rows.Count
    End Function


    ''' <summary>
    ''' Builds the category migration scripts and returns True when all four files were written. It
    ''' reads every BPArtikelkategorien record into a Hashtable of ID to lower-cased BazPath,
    ''' resolves each shop category to its full path, finds the BP record with the same path and
    ''' derives the new ID with GenerateIDfromBPID. Any shop category without a matching path aborts
    ''' with False before a single file is created.
    ''' </summary>
    Function ExportKategorien() As Boolean
        Dim MySQLcommand As String
        Dim FullCAtegoryPath As String
        Dim BPKategorien As New Hashtable
        Dim BPKat_IDName As DictionaryEntry
        Dim BPKat_ID As DictionaryEntry
        Dim ZeileCounter As Integer = 0
        ' IDCRYPTO is read once and used twice: as an argument for GenerateIDfromBPID and as the
        ' comparison text in the check query of the last file.
        Dim IDCRYPTO As String = FBGetProgrammParameter("IDCRYPTO", FBProgramParameterType.STRING, "APPPARAMETER", Nothing).ToString
        Dim Fehler As String = ""
        Dim KategorienDatenGefunden As New Hashtable
        Dim DatasetRow As DataRow
        Dim BPKategorieID As String
        Dim Zeitstempel As String
        Dim Zieldateiname As String
        Dim DateiWrite As String
        Dim Existsmappingtable As Boolean
        Dim FieldExists As Boolean

        ' Timestamp of this method's own files; all four category script files share it so they
        ' sort together.
        Zeitstempel = Format([Now], "yyyyMMdd") & "_" & Format([Now], "HH_mm_ss")
        'Gucken ob die Tabelle bf_category_mapping existiert.
        Existsmappingtable = MySQLExistsTable("bf_category_mapping")

        'Gucken ob Feld cart in Tabelle cart existiert
        FieldExists = MySQLFieldExists("cart", "cart")
        ' HauptspracheID is loaded on first use only; an empty string means not yet read, and any
        ' later call in the session reuses the stored value.
        If HauptspracheID = "" Then
            HauptspracheID = FBGetProgrammParameter("HauptspracheID", FBProgramParameterType.STRING, "APPPARAMETER", Nothing).ToString
        End If

        'Alle Kategorien aus Büro+ einlesen und einen Hashtable füllen
        With BPArtikelkategorien
            ' Cancels any active range and walks the ID index from First until Eof, so every
            ' category record is read exactly once; the progress bar runs up to RecordCount.
            If .IsRanged Then .CancelRange()
            .Indices("ID").Select()
            .First()
            ZeileCounter = 0
            PBarFortschritt.Minimum = 0
            PBarFortschritt.Value = 0
            PBarFortschritt.Maximum = .RecordCount

            Do While .Eof = False
                ' Hashtable.Add throws on a duplicate key, so the ID index must yield each ID
                ' once. The path is lower-cased so it compares with the lower-cased shop path
                ' below regardless of case.
                BPKategorien.Add(.Fields("ID").Value, .Fields("BazPath").Text.ToLower)
                ZeileCounter += 1
                PBarFortschritt.Value = ZeileCounter
                .Next()
            Loop
        End With
        'Jetzt MySQL aufmachen
        'Zunächst einmal alle Kategorien holen.
        MySQLcommand = "select hex(id) as ID from category;"
        ' Reuses MySQLDataset; the earlier backup table of the same name is what the loop below
        ' now reads after this fill.
        MySQLFillDataset("category", 14, "", MySQLcommand, "")

        'Abgleich machen ob die Pfade in Kategorietabelle und im Hashtable aus Büro+ übereinstimmen.
        ZeileCounter = 0
        PBarFortschritt.Value = 0
        ' The maximum is the number of shop categories, and the value is set before the counter is
        ' incremented, so it never exceeds the maximum.
        PBarFortschritt.Maximum = MySQLDataset.Tables("category").Rows.Count
        ' The table is looked up as "Category" although it was filled as "category";
        ' DataTableCollection falls back to a case-insensitive match when only one table has that
        ' name.
        For Each DatasetRow In MySQLDataset.Tables("Category").Rows
            'Hole den vollständigen Kategoriepfad
            FullCAtegoryPath = MySQL_GetFullCategoryPath(DatasetRow("ID").ToString, HauptspracheID)
            FullCAtegoryPath = StringPathDrehen(FullCAtegoryPath, "|"c, "/"c)
            FullCAtegoryPath = FullCAtegoryPath.ToLower
            ' Unmatched paths are collected instead of aborting at once, so one run reports every
            ' missing category together in the log.
            If BPKategorien.ContainsValue(FullCAtegoryPath) = False Then
                'Der BPID konnte nicht gefunden werden, dann muss aber was getriggert werden.
                Fehler &= "Kategoriepfad nicht gefunden: " & FullCAtegoryPath & vbNewLine
            Else
                'Der BPID konnte gefunden werden - daher huste die LocaCaseID
                'Die Kategorie BPID, die gerade untersucht wurde
                For Each BPKat_IDName In BPKategorien
                    If BPKat_IDName.Value.ToString = FullCAtegoryPath Then
                        'jetzt noch die neue ID erzeugen und in die Datei exportieren
                        BPKategorieID = GenerateIDfromBPID(BPTabellenname_Auswahl.ARTIKELKATEGORIEN, CLng(BPKat_IDName.Key.ToString), IDCRYPTO, 1)
                        ' Both IDs are stored lower-cased, so every script line below carries hex
                        ' text in one case. Add throws if the same old ID occurs twice.
                        KategorienDatenGefunden.Add(DatasetRow("ID").ToString.ToLower, BPKategorieID.ToLower)
                        Exit For
                    End If
                Next
            End If
            PBarFortschritt.Value = ZeileCounter
            ZeileCounter += 1
        Next
        'Wenn Fehler aufgetreten sind, diese melden und raus aus hier.
        If Fehler <> "" Then
            Protokoll.WriteErrorEntry(Fehler)
            Return False
        End If
        'Datei erstmal leeren oder noch gar nicht erzeugen und mit dem Schreiben beginnen.
        'Schreiben: Erstmal Category
        Zieldateiname = TxtZielordner.Text & "\" & "Kategorien_Schritt2_category_Blankotabelle_" & Zeitstempel & ".csv"
        Try
            ' Writing an empty string with append False creates the file or truncates an existing
            ' one; path and permission errors are caught here, logged, shown and returned as
            ' False.
            My.Computer.FileSystem.WriteAllText(Zieldateiname, "", False)
        Catch ex As Exception
            Meldung = "Es gab einen Fehler beim Versuch die Datei: " & Zieldateiname & " zu erzeugen: " & ex.Message
            Protokoll.WriteErrorEntry(Meldung)
            MessageBox.Show(Meldung)
            Return False
        End Try
        '****************************************
        '** Blankodatei erzeugen **
        '****************************************
        'Kopfdaten schreiben.
        'Erstmal Kategorien
        DateiWrite = "#Vorgabedatei für individuelle Anpassungen." & vbNewLine
        DateiWrite &= "# " & vbNewLine
        DateiWrite &= "# " & vbNewLine
        DateiWrite &= "# DRAN DENKEN - IM HEIDISQL oben auf das gelbe Dreieck / Ausrufezeichen klicken so dass das nicht aktiv ist." & vbNewLine
        DateiWrite &= "# Es kommt vielleicht zu einem Collation Fehler. Dann kann man die Zeilen mit einem Replace so anpassen:" & vbNewLine
        DateiWrite &= "# " & vbNewLine
        DateiWrite &= "# UPDATE category_translation " & vbNewLine
        DateiWrite &= "# SET category_translation.breadcrumb = REPLACE(" & vbNewLine
        DateiWrite &= "#     breadcrumb," & vbNewLine
        DateiWrite &= "#     p_alteid COLLATE utf8mb4_bin," & vbNewLine
        DateiWrite &= "#     p_neueid COLLATE utf8mb4_bin" & vbNewLine
        DateiWrite &= "# );" & vbNewLine
        My.Computer.FileSystem.WriteAllText(Zieldateiname, DateiWrite, True)

        ' Foreign key checks are switched off before the updates and back on after them, so
        ' rewriting an ID that other rows still reference is not rejected mid-batch.
        My.Computer.FileSystem.WriteAllText(Zieldateiname, "SET foreign_key_checks = 0;" & vbNewLine, True)
        'Dann Produkte
        PBarFortschritt.Minimum = 0
        PBarFortschritt.Value = 0
        ' Maximum is count + 1, and the guard below raises it whenever Value has reached it;
        ' ProgressBar.Value throws when set above Maximum, so the increment can never fail.
        PBarFortschritt.Maximum = KategorienDatenGefunden.Count + 1
        Try
            For Each BPKat_ID In KategorienDatenGefunden
                ' Example for a pair old → new: "Update TABELLE set TABELLE.FELD=unhex('new')
                ' where TABELLE.FELD = unhex('old');". TABELLE and FELD are placeholders the user
                ' replaces with a real table and binary column.
                DateiWrite = "Update TABELLE set TABELLE.FELD=unhex('" & BPKat_ID.Value.ToString.ToLower & "') where TABELLE.FELD = unhex('" & BPKat_ID.Key.ToString.ToLower & "');" & vbNewLine
                My.Computer.FileSystem.WriteAllText(Zieldateiname, DateiWrite, True)
                If PBarFortschritt.Maximum = PBarFortschritt.Value Then PBarFortschritt.Maximum += 1
                PBarFortschritt.Value += 1
            Next
        Catch ex As Exception
            Protokoll.WriteErrorEntry("Beim Versuch die Blankodaten zu exportieren gab es einen Fehler: " & ex.Message)
            MessageBox.Show("Beim Versuch die Blankodaten zu exportieren gab es einen Fehler: " & ex.Message)
            Return False
        End Try
        My.Computer.FileSystem.WriteAllText(Zieldateiname, "SET foreign_key_checks = 1;" & vbNewLine, True)

        '****************************************
        '** Replace datei kategorien
        '****************************************

        Zieldateiname = TxtZielordner.Text & "\" & "Kategorien_Schritt3_category_BlankoReplace_" & Zeitstempel & ".csv"
        Try
            My.Computer.FileSystem.WriteAllText(Zieldateiname, "", False)
        Catch ex As Exception
            Meldung = "Es gab einen Fehler beim Versuch die Datei: " & Zieldateiname & " zu erzeugen: " & ex.Message
            Protokoll.WriteErrorEntry(Meldung)
            MessageBox.Show(Meldung)
            Return False
        End Try
        'Kopfdaten

        'Erstmal Kategorien
        DateiWrite = "#Vorgabedatei für individuelle Anpassungen mit Replacefunktion.  (was ---> mit was)" & vbNewLine
        DateiWrite &= "# " & vbNewLine
        DateiWrite &= "# " & vbNewLine
        DateiWrite &= "# DRAN DENKEN - IM HEIDISQL oben auf das gelbe Dreieck / Ausrufezeichen klicken so dass das nicht aktiv ist." & vbNewLine
        DateiWrite &= "# Es kommt vielleicht zu einem Collation Fehler. Dann kann man die Zeilen mit einem Replace so anpassen:" & vbNewLine
        DateiWrite &= "# " & vbNewLine
        DateiWrite &= "# UPDATE category_translation " & vbNewLine
        DateiWrite &= "# SET category_translation.breadcrumb = REPLACE(" & vbNewLine
        DateiWrite &= "#     breadcrumb," & vbNewLine
        DateiWrite &= "#     p_alteid COLLATE utf8mb4_bin," & vbNewLine
        DateiWrite &= "#     p_neueid COLLATE utf8mb4_bin" & vbNewLine
        DateiWrite &= "# );" & vbNewLine
        My.Computer.FileSystem.WriteAllText(Zieldateiname, DateiWrite, True)

        My.Computer.FileSystem.WriteAllText(Zieldateiname, "SET foreign_key_checks = 0;" & vbNewLine, True)
        'Kategorien mit Category ID's aufheben
        PBarFortschritt.Minimum = 0
        PBarFortschritt.Value = 0
        PBarFortschritt.Maximum = KategorienDatenGefunden.Count + 1
        Try
            For Each BPKat_ID In KategorienDatenGefunden
                ' Example: "Update TABELLE set TABELLE.FELD=Replace(FELD,'old','new');". There is
                ' no where clause, so the statement touches every row of the chosen table.
                DateiWrite = "Update TABELLE set TABELLE.FELD=Replace(FELD,'" & BPKat_ID.Key.ToString & "','" & BPKat_ID.Value.ToString & "');" & vbNewLine
                My.Computer.FileSystem.WriteAllText(Zieldateiname, DateiWrite, True)
                If PBarFortschritt.Maximum = PBarFortschritt.Value Then PBarFortschritt.Maximum += 1
                PBarFortschritt.Value += 1
            Next
        Catch ex As Exception
            Protokoll.WriteErrorEntry("Beim Versuch die Blankodaten zu exportieren gab es einen Fehler: " & ex.Message)
            MessageBox.Show("Beim Versuch die Blankodaten zu exportieren gab es einen Fehler: " & ex.Message)
            Return False
        End Try

        ' Closes the foreign-key block opened before the REPLACE lines.
        My.Computer.FileSystem.WriteAllText(Zieldateiname, "SET foreign_key_checks = 1;" & vbNewLine, True)

        '****************************************
        '** KategorieStoredProzedure **
        '****************************************

        Zieldateiname = TxtZielordner.Text & "\" & "Kategorien_Schritt4_category_SQLBefehle_" & Zeitstempel & ".csv"
        Try
            My.Computer.FileSystem.WriteAllText(Zieldateiname, "", False)
        Catch ex As Exception
            Meldung = "Es gab einen Fehler beim Versuch die Datei: " & Zieldateiname & " zu erzeugen: " & ex.Message
            Protokoll.WriteErrorEntry(Meldung)
            MessageBox.Show(Meldung)
            Return False
        End Try
        'Kopfdaten

        DateiWrite = "#Alle SQL Befehle." & vbNewLine
        DateiWrite &= "# " & vbNewLine
        DateiWrite &= "# " & vbNewLine
        DateiWrite &= "# DRAN DENKEN - IM HEIDISQL oben auf das gelbe Dreieck / Ausrufezeichen klicken so dass das nicht aktiv ist." & vbNewLine
        DateiWrite &= "# Es kommt vielleicht zu einem Collation Fehler. Dann kann man die Zeilen mit einem Replace so anpassen:" & vbNewLine
        DateiWrite &= "# " & vbNewLine
        DateiWrite &= "# UPDATE category_translation " & vbNewLine
        DateiWrite &= "# SET category_translation.breadcrumb = REPLACE(" & vbNewLine
        DateiWrite &= "#     breadcrumb," & vbNewLine
        DateiWrite &= "#     p_alteid COLLATE utf8mb4_bin," & vbNewLine
        DateiWrite &= "#     p_neueid COLLATE utf8mb4_bin" & vbNewLine
        DateiWrite &= "# );" & vbNewLine
        My.Computer.FileSystem.WriteAllText(Zieldateiname, DateiWrite, True)
        'Kategorien mit Category ID's aufheben
        PBarFortschritt.Minimum = 0
        PBarFortschritt.Value = 0
        PBarFortschritt.Maximum = KategorienDatenGefunden.Count + 1
        ' Numbering starts at 1 so the comment line reads "n / total" for each pair.
        ZeileCounter = 1
        Try
            For Each BPKat_ID In KategorienDatenGefunden
                DateiWrite = "# " & ZeileCounter.ToString & " / " & KategorienDatenGefunden.Count.ToString & vbNewLine
                ' Example with 250 pairs: the third entry writes "# 3 / 250" followed by "CALL
                ' changecategoryid('old', 'new');". The counter lines make it easy to split the
                ' file into batches of at most 10,000 calls.
                DateiWrite &= "CALL changecategoryid('" & BPKat_ID.Key.ToString & "', '" & BPKat_ID.Value.ToString & "');" & vbNewLine
                My.Computer.FileSystem.WriteAllText(Zieldateiname, DateiWrite, True)
                If PBarFortschritt.Maximum = PBarFortschritt.Value Then PBarFortschritt.Maximum += 1
                PBarFortschritt.Value += 1
                ZeileCounter += 1
            Next
        Catch ex As Exception
            Protokoll.WriteErrorEntry("Beim Versuch die Blankodaten zu exportieren gab es einen Fehler: " & ex.Message)
            MessageBox.Show("Beim Versuch die alle Category SQL Befehle zu exportieren gab es einen Fehler: " & ex.Message)
            Return False
        End Try

        '****************************************
        '** GEGENPROBE Kategorien Root Baztypguid anzeigen
        '****************************************

        Zieldateiname = TxtZielordner.Text & "\" & "Kategorien_Schritt5_category_Gegenprobe_" & Zeitstempel & ".csv"
        Try
            My.Computer.FileSystem.WriteAllText(Zieldateiname, "", False)
        Catch ex As Exception
            Meldung = "Es gab einen Fehler beim Versuch die Datei: " & Zieldateiname & " zu erzeugen: " & ex.Message
            Protokoll.WriteErrorEntry(Meldung)
            MessageBox.Show(Meldung)
            Return False
        End Try
        'Kopfdaten

        DateiWrite = "'Gegenprobe Befehle." & vbNewLine
        DateiWrite &= "' " & vbNewLine
        DateiWrite &= "' " & vbNewLine
        My.Computer.FileSystem.WriteAllText(Zieldateiname, DateiWrite, True)
        '
        DateiWrite = "Select * from category where LEFT(hex(category.id),19)<>'" & IDCRYPTO & "';" & vbNewLine & vbNewLine
        My.Computer.FileSystem.WriteAllText(Zieldateiname, DateiWrite, True)
        ' True only after all four files were written.
        Return True
    End Function

    ''' <summary>
    ''' Builds the product migration scripts. Each shop product is looked up in BPArtikel by
    ''' product_number; if that fails, the product_number of one child product is tried, and through
    ''' that article's ArtNrAMV a second article is found, the shop product_number is rewritten to
    ''' that ArtNrAMV directly in the database and that article's ID is used. Unresolved products
    ''' abort with False before any file is written; otherwise five files follow, the fourth of
    ''' which expands the procedure text from Txt_MysqlProzedur.
    ''' </summary>
    Function ExportProduct() As Boolean
        Dim MySQLcommand As String
        Dim ZeileCounter As Integer = 0
        ' IDCRYPTO feeds GenerateIDfromBPID and the check query in the last file, exactly as in
        ' the category run.
        Dim IDCRYPTO As String = FBGetProgrammParameter("IDCRYPTO", FBProgramParameterType.STRING, "APPPARAMETER", Nothing).ToString
        Dim Fehler As String = ""
        Dim PrduktdatenGefunden As New Hashtable
        Dim DatasetRow As DataRow
        Dim BPKat_ID As DictionaryEntry
        Dim BPKategorieID As String
        Dim Zeitstempel As String
        Dim Zieldateiname As String
        Dim DateiWrite As String
        Dim BPArtikelNummerCrypto As String
        Dim BPArtikelNummerClear As String
        Dim BPArtikelNummerHerstellerClear As String
        Dim FieldExists As Boolean
        Dim BazTypeStringAzubi As String

        ' Timestamp shared by the five product files of this run.
        Zeitstempel = Format([Now], "yyyyMMdd") & "_" & Format([Now], "HH_mm_ss")
        'Gucken ob Feld cart in Tabelle cart existiert
        FieldExists = MySQLFieldExists("cart", "cart")

        If HauptspracheID = "" Then
            HauptspracheID = FBGetProgrammParameter("HauptspracheID", FBProgramParameterType.STRING, "APPPARAMETER", Nothing).ToString
        End If

        'Alle Artikel aus dem Büro+ laden
        With BPArtikel
            If .IsRanged Then .CancelRange()
            .Indices("Nr").Select()
            .First()
            ZeileCounter = 0
            PBarFortschritt.Minimum = 0
            PBarFortschritt.Value = 0
            PBarFortschritt.Maximum = .RecordCount
        End With

        'Jetzt MySQL aufmachen
        'Zunächst einmal alle Produktdaten holen.
        MySQLcommand = "select hex(id) as ID,product_number as Produktnummer from product;"
        ' The result is read from MySQLDataset under "product", replacing the role of the backup
        ' table of the same name read earlier.
        MySQLFillDataset("product", 13, "", MySQLcommand, "")

        ZeileCounter = 0
        PBarFortschritt.Value = 0
        PBarFortschritt.Maximum = MySQLDataset.Tables("product").Rows.Count
        PrduktdatenGefunden.Clear()
        ' One pass over all shop products; each row either adds one pair or appends one error
        ' line, and nothing is written to a file before the loop ends.
        For Each DatasetRow In MySQLDataset.Tables("product").Rows
            BPArtikelNummerCrypto = DatasetRow("Produktnummer").ToString
            With BPArtikel
                ' Selects the Nr index, drops any range, then SetKey, assigns ArtNR and GotoKey; a
                ' True result is treated as found and the record's ID field is read next.
                .Indices("Nr").Select()
                If .IsRanged Then .CancelRange()
                .First()
                .SetKey()
                .Fields("ArtNR").AsString = BPArtikelNummerCrypto
                If .GotoKey() Then
                    ' The new ID is derived from the BP article ID with the article table
                    ' selector, IDCRYPTO and 1.
                    BPKategorieID = GenerateIDfromBPID(BPTabellenname_Auswahl.ARTIKEL, CLng(.Fields("ID").Value), IDCRYPTO, 1)
                    ' Pairs are stored lower-cased; a pair whose new ID already equals the old one
                    ' is kept here and filtered out when the files are written.
                    PrduktdatenGefunden.Add(DatasetRow("ID").ToString.ToLower, BPKategorieID.ToLower)
                Else
                    ' BazTypeStringAzubi holds the shop product's hex ID for the fallback queries
                    ' below.
                    BazTypeStringAzubi = DatasetRow("Id").ToString
                    ' Takes one product whose parent_id is this product; "limit 1" means any
                    ' single child decides which article number is tried next.
                    MySQLcommand = "Select product_number from product where product.parent_id=unhex('" & MySqlHelper.EscapeString(BazTypeStringAzubi) & "') limit 1;"
                    ' A missing child yields an empty string through StringNOTDBNull; the number
                    ' is trimmed and upper-cased before the key lookup.
                    BPArtikelNummerClear = StringNOTDBNull(MySQLGetStringVALUE(MySQLcommand), "").Trim.ToUpper
                    If BPArtikelNummerClear = "" Then
                        Fehler &= "Shopware Artikel nicht im Büro+ gefunden: " & BPArtikelNummerCrypto & vbNewLine
                    Else
                        'Anhand der Artikel Nummer wird der Artikel gesucht
                        .Indices("Nr").Select()
                        If .IsRanged Then .CancelRange()
                        .First()
                        .SetKey()
                        .Fields("ArtNR").AsString = BPArtikelNummerClear
                        If .GotoKey() = False Then
                            Fehler &= "Shopware Artikel nicht im Büro+ gefunden: " & BPArtikelNummerCrypto & vbNewLine
                        Else
                            'wie lautet die Original Bürp+ Artikelnummer
                            Try
                                ' Any exception while reading ArtNrAMV is treated like an empty
                                ' value and ends in the same error line as the other misses.
                                BPArtikelNummerHerstellerClear = StringNOTDBNull(.Fields("ArtNrAMV").Text, "")
                            Catch ex As Exception
                                BPArtikelNummerHerstellerClear = ""
                            End Try

                            If BPArtikelNummerHerstellerClear = "" Then
                                Fehler &= "Shopware Artikel nicht im Büro+ gefunden: " & BPArtikelNummerCrypto & vbNewLine
                            Else
                                'Anhand der Artikel Hersteller Nummer wird der Artikel gesucht
                                .Indices("Nr").Select()
                                If .IsRanged Then .CancelRange()
                                .First()
                                .SetKey()
                                .Fields("ArtNR").AsString = BPArtikelNummerHerstellerClear
                                If .GotoKey() = False Then
                                    Fehler &= "Shopware Artikel nicht im Büro+ gefunden: " & BPArtikelNummerCrypto & vbNewLine
                                Else
                                    'Da jetzt artikelnummer und Hersteller Artikelnummer gefunden wurden, die Cryptonummer passend setzen
                                    MySQLcommand = "update product set product_number='" & MySqlHelper.EscapeString(BPArtikelNummerHerstellerClear) & "' where product.id=unhex('" & MySqlHelper.EscapeString(BazTypeStringAzubi) & "');"
                                    MySQLExecuteSQLNonQuery(MySQLcommand, False)
                                    ' The new ID comes from the article found by ArtNrAMV, the
                                    ' record the cursor sits on after the last GotoKey.
                                    BPKategorieID = GenerateIDfromBPID(BPTabellenname_Auswahl.ARTIKEL, CLng(.Fields("ID").Value), IDCRYPTO, 1)
                                    PrduktdatenGefunden.Add(DatasetRow("ID").ToString.ToLower, BPKategorieID.ToLower)
                                End If
                            End If
                        End If
                    End If
                End If
            End With
            ' The value is set before the counter is incremented, so it stays within Rows.Count.
            PBarFortschritt.Value = ZeileCounter
            ZeileCounter += 1
        Next
        'Wenn Fehler aufgetreten sind, diese melden und raus aus hier.
        If Fehler <> "" Then
            Protokoll.WriteErrorEntry(Fehler)
            Return False
        End If
        'Datei erstmal leeren oder noch gar nicht erzeugen und mit dem Schreiben beginnen.
        'Schreiben: Erstmal Artikeldaten
        Zieldateiname = TxtZielordner.Text & "\" & "Artikel_Schritt2_product_Blankotabelle_" & Zeitstempel & ".csv"
        Try
            ' Creates or empties the file; errors are logged, shown and returned as False.
            My.Computer.FileSystem.WriteAllText(Zieldateiname, "", False)
        Catch ex As Exception
            Meldung = "Es gab einen Fehler beim Versuch die Datei: " & Zieldateiname & " zu erzeugen: " & ex.Message
            Protokoll.WriteErrorEntry(Meldung)
            MessageBox.Show(Meldung)
            Return False
        End Try
        '****************************************
        '** Blankodatei erzeugen **
        '****************************************
        'Kopfdaten schreiben.
        DateiWrite = "'Vorgabedatei für individuelle Anpassungen." & vbNewLine
        DateiWrite &= "' " & vbNewLine
        DateiWrite &= "' " & vbNewLine
        DateiWrite &= "' DRAN DENKEN - IM HEIDISQL oben auf das gelbe Dreieck / Ausrufezeichen klicken so dass das nicht aktiv ist." & vbNewLine
        DateiWrite &= "# Es kommt vielleicht zu einem Collation Fehler. Dann kann man die Zeilen mit einem Replace so anpassen:" & vbNewLine
        DateiWrite &= "# " & vbNewLine
        DateiWrite &= "# UPDATE category_translation " & vbNewLine
        DateiWrite &= "# SET category_translation.breadcrumb = REPLACE(" & vbNewLine
        DateiWrite &= "#     breadcrumb," & vbNewLine
        DateiWrite &= "#     p_alteid COLLATE utf8mb4_bin," & vbNewLine
        DateiWrite &= "#     p_neueid COLLATE utf8mb4_bin" & vbNewLine
        DateiWrite &= "# );" & vbNewLine
        My.Computer.FileSystem.WriteAllText(Zieldateiname, DateiWrite, True)
        ' Foreign key checks are switched off before the template lines and switched back on after
        ' them.
        My.Computer.FileSystem.WriteAllText(Zieldateiname, "SET foreign_key_checks = 0;" & vbNewLine, True)

        'Dann Produkte
        PBarFortschritt.Minimum = 0
        PBarFortschritt.Value = 0
        ' Maximum is count + 1 and the guard below raises it when reached, so setting Value never
        ' exceeds Maximum.
        PBarFortschritt.Maximum = PrduktdatenGefunden.Count + 1
        Try
            For Each BPKat_ID In PrduktdatenGefunden
                ' Identical pairs produce no line but still advance the progress bar, so a product
                ' already on its new ID adds nothing to the script.
                If BPKat_ID.Value.ToString.ToLower = BPKat_ID.Key.ToString.ToLower Then
                    'Nicht schreiben, weil das selbe
                Else
                    DateiWrite = "Update TABELLE set TABELLE.FELD=unhex('" & BPKat_ID.Value.ToString.ToLower & "') where TABELLE.FELD = unhex('" & BPKat_ID.Key.ToString.ToLower & "');" & vbNewLine
                    My.Computer.FileSystem.WriteAllText(Zieldateiname, DateiWrite, True)
                End If

                If PBarFortschritt.Maximum = PBarFortschritt.Value Then PBarFortschritt.Maximum += 1
                PBarFortschritt.Value += 1
            Next
        Catch ex As Exception
            Protokoll.WriteErrorEntry("Beim Versuch die Blankodaten zu exportieren gab es einen Fehler: " & ex.Message)
            MessageBox.Show("Beim Versuch die Blankodaten zu exportieren gab es einen Fehler: " & ex.Message)
            Return False
        End Try
        My.Computer.FileSystem.WriteAllText(Zieldateiname, "SET foreign_key_checks = 1;" & vbNewLine, True)

        '****************************************
        '** Replace datei Artikel **
        '****************************************

        Zieldateiname = TxtZielordner.Text & "\" & "Artikel_Schritt3_product_BlankoReplace_" & Zeitstempel & ".csv"
        Try
            My.Computer.FileSystem.WriteAllText(Zieldateiname, "", False)
        Catch ex As Exception
            Meldung = "Es gab einen Fehler beim Versuch die Datei: " & Zieldateiname & " zu erzeugen: " & ex.Message
            Protokoll.WriteErrorEntry(Meldung)
            MessageBox.Show(Meldung)
            Return False
        End Try
        'Kopfdaten

        DateiWrite = "'Vorgabedatei für individuelle Anpassungen mit Replacefunktion.  (was ---> mit was)" & vbNewLine
        DateiWrite &= "' " & vbNewLine
        DateiWrite &= "' " & vbNewLine
        My.Computer.FileSystem.WriteAllText(Zieldateiname, DateiWrite, True)

        My.Computer.FileSystem.WriteAllText(Zieldateiname, "SET foreign_key_checks = 0;" & vbNewLine, True)
        PBarFortschritt.Minimum = 0
        PBarFortschritt.Value = 0
        PBarFortschritt.Maximum = PrduktdatenGefunden.Count + 1
        Try
            For Each BPKat_ID In PrduktdatenGefunden
                ' Same identity filter as the first file, so both template files list the same
                ' pairs.
                If BPKat_ID.Key.ToString.ToLower = BPKat_ID.Value.ToString.ToLower Then
                    'Nicht schreiben, weil das selbe
                Else
                    ' Without a where clause the Replace runs over every row of the chosen table
                    ' for each pair.
                    DateiWrite = "Update TABELLE set TABELLE.FELD=Replace(FELD,'" & BPKat_ID.Key.ToString & "','" & BPKat_ID.Value.ToString & "');" & vbNewLine
                    My.Computer.FileSystem.WriteAllText(Zieldateiname, DateiWrite, True)
                End If

                If PBarFortschritt.Maximum = PBarFortschritt.Value Then PBarFortschritt.Maximum += 1
                PBarFortschritt.Value += 1
            Next
        Catch ex As Exception
            Protokoll.WriteErrorEntry("Beim Versuch die Blankodaten zu exportieren gab es einen Fehler: " & ex.Message)
            MessageBox.Show("Beim Versuch die Blankodaten zu exportieren gab es einen Fehler: " & ex.Message)
            Return False
        End Try

        My.Computer.FileSystem.WriteAllText(Zieldateiname, "SET foreign_key_checks = 1;" & vbNewLine, True)

        '****************************************
        '** ProductStoredProzedure **
        '****************************************

        Zieldateiname = TxtZielordner.Text & "\" & "Artikel_Schritt4_product_SQLBefehle_" & Zeitstempel & ".csv"
        Try
            My.Computer.FileSystem.WriteAllText(Zieldateiname, "", False)
        Catch ex As Exception
            Meldung = "Es gab einen Fehler beim Versuch die Datei: " & Zieldateiname & " zu erzeugen: " & ex.Message
            Protokoll.WriteErrorEntry(Meldung)
            MessageBox.Show(Meldung)
            Return False
        End Try
        'Kopfdaten

        DateiWrite = "#Alle SQL Befehle." & vbNewLine
        DateiWrite &= "# " & vbNewLine
        DateiWrite &= "# " & vbNewLine
        DateiWrite &= "# DRAN DENKEN - IM HEIDISQL oben auf das gelbe Dreieck / Ausrufezeichen klicken so dass das nicht aktiv ist." & vbNewLine
        DateiWrite &= "# Es kommt vielleicht zu einem Collation Fehler. Dann kann man die Zeilen mit einem Replace so anpassen:" & vbNewLine
        DateiWrite &= "# " & vbNewLine
        DateiWrite &= "# UPDATE category_translation " & vbNewLine
        DateiWrite &= "# SET category_translation.breadcrumb = REPLACE(" & vbNewLine
        DateiWrite &= "#     breadcrumb," & vbNewLine
        DateiWrite &= "#     p_alteid COLLATE utf8mb4_bin," & vbNewLine
        DateiWrite &= "#     p_neueid COLLATE utf8mb4_bin" & vbNewLine
        DateiWrite &= "# );" & vbNewLine
        My.Computer.FileSystem.WriteAllText(Zieldateiname, DateiWrite, True)
        PBarFortschritt.Minimum = 0
        PBarFortschritt.Value = 0
        PBarFortschritt.Maximum = PrduktdatenGefunden.Count + 1
        ' Numbering starts at 1 and counts every pair, including skipped ones.
        ZeileCounter = 1
        Try
            For Each BPKat_ID In PrduktdatenGefunden
                ' Example with 3 pairs where the second is unchanged: "# 1 / 3" with its CALL,
                ' then "# 2 / 3 übersprungen, weil identisch!" without a CALL, then "# 3 / 3" with
                ' its CALL.
                If BPKat_ID.Key.ToString.ToLower = BPKat_ID.Value.ToString.ToLower Then
                    'Nicht ausführen, weil das selbe
                    DateiWrite = "# " & ZeileCounter.ToString & " / " & PrduktdatenGefunden.Count.ToString & " übersprungen, weil identisch!" & vbNewLine
                Else
                    DateiWrite = "# " & ZeileCounter.ToString & " / " & PrduktdatenGefunden.Count.ToString & vbNewLine
                    DateiWrite &= "CALL changeproductid('" & BPKat_ID.Key.ToString & "', '" & BPKat_ID.Value.ToString & "');" & vbNewLine
                End If
                My.Computer.FileSystem.WriteAllText(Zieldateiname, DateiWrite, True)
                If PBarFortschritt.Maximum = PBarFortschritt.Value Then PBarFortschritt.Maximum += 1
                PBarFortschritt.Value += 1
                ZeileCounter += 1
            Next
        Catch ex As Exception
            Protokoll.WriteErrorEntry("Beim Versuch die Blankodaten zu exportieren gab es einen Fehler: " & ex.Message)
            MessageBox.Show("Beim Versuch die alle Product SQL Befehle zu exportieren gab es einen Fehler: " & ex.Message)
            Return False
        End Try

        '****************************************
        '** Einzelbefehle aus der Prozedur **
        '****************************************

        Zieldateiname = TxtZielordner.Text & "\" & "Artikel_Schritt4a_EINZELBEFEHLE_product_SQLBefehle_" & Zeitstempel & ".csv"
        Try
            ' Creates or empties the file; errors are logged, shown and returned as False.
            My.Computer.FileSystem.WriteAllText(Zieldateiname, "", False)
        Catch ex As Exception
            Meldung = "Es gab einen Fehler beim Versuch die Datei: " & Zieldateiname & " zu erzeugen: " & ex.Message
            Protokoll.WriteErrorEntry(Meldung)
            MessageBox.Show(Meldung)
            Return False
        End Try
        'Kopfdaten

        DateiWrite = "#Alle SQL Befehle." & vbNewLine
        DateiWrite &= "# " & vbNewLine
        DateiWrite &= "# " & vbNewLine
        DateiWrite &= "# DRAN DENKEN - IM HEIDISQL oben auf das gelbe Dreieck / Ausrufezeichen klicken so dass das nicht aktiv ist." & vbNewLine
        DateiWrite &= "# Es kommt vielleicht zu einem Collation Fehler. Dann kann man die Zeilen mit einem Replace so anpassen:" & vbNewLine
        DateiWrite &= "# " & vbNewLine
        DateiWrite &= "# UPDATE category_translation " & vbNewLine
        DateiWrite &= "# SET category_translation.breadcrumb = REPLACE(" & vbNewLine
        DateiWrite &= "#     breadcrumb," & vbNewLine
        DateiWrite &= "#     p_alteid COLLATE utf8mb4_bin," & vbNewLine
        DateiWrite &= "#     p_neueid COLLATE utf8mb4_bin" & vbNewLine
        DateiWrite &= "# );" & vbNewLine
        My.Computer.FileSystem.WriteAllText(Zieldateiname, DateiWrite, True)
        PBarFortschritt.Minimum = 0
        PBarFortschritt.Value = 0
        ' Maximum is count + 1 and the guard below raises it when reached.
        PBarFortschritt.Maximum = PrduktdatenGefunden.Count + 1
        ZeileCounter = 1
        Try
            For Each BPKat_ID In PrduktdatenGefunden
                'Der zugrunde liegende Text aus der Prozedur, welcher komplett übernommen wird.
                DateiWrite = "# " & ZeileCounter.ToString & " / " & PrduktdatenGefunden.Count.ToString & vbNewLine

                'Jetzt gucken, ob sich die Alte und die neue ID unterscheiden
                If BPKat_ID.Key.ToString.ToLower = BPKat_ID.Value.ToString.ToLower Then
                    'Nicht ausführen, weil das selbe
                    DateiWrite = "# " & ZeileCounter.ToString & " / " & PrduktdatenGefunden.Count.ToString & " übersprungen, weil identisch!" & vbNewLine
                Else
                    'Die Prozedur muss dann angepasst werden:
                    BazTypeStringAzubi = Txt_MysqlProzedur.Text.Replace("p_neueid", "'" & BPKat_ID.Value.ToString & "'")
                    BazTypeStringAzubi = BazTypeStringAzubi.Replace("p_alteid", "'" & BPKat_ID.Key.ToString & "'")
                    'Jetzt aufheben
                    BazTypeStringAzubi = BazTypeStringAzubi.Replace("#" & vbNewLine & "#" & vbNewLine & "# In folgenden Tabellen wurde das Feld product_id noch gefunden, das bislang nicht geändert wird.", "")
                    ' Removes the two "#" lines that close that block just before the product.id
                    ' update; if the wording of that update in cmdProductStoredProcedure changes,
                    ' this Replace no longer matches.
                    BazTypeStringAzubi = BazTypeStringAzubi.Replace("#" & vbNewLine & "#" & vbNewLine & "  update product set product.id", " Update product Set product.id")
                    ' The expanded body ends with a dashed separator so each pair's block can be
                    ' told apart when splitting the file.
                    DateiWrite &= BazTypeStringAzubi & vbNewLine
                    DateiWrite &= "# -----------------------------------" & vbNewLine
                End If
                My.Computer.FileSystem.WriteAllText(Zieldateiname, DateiWrite, True)

                If PBarFortschritt.Maximum = PBarFortschritt.Value Then PBarFortschritt.Maximum += 1
                PBarFortschritt.Value += 1
                ZeileCounter += 1
            Next
        Catch ex As Exception
            Protokoll.WriteErrorEntry("Beim Versuch die Blankodaten als Einzelbefehle zu exportieren gab es einen Fehler: " & ex.Message)
            MessageBox.Show("Beim Versuch die alle Product SQL Befehle zu exportieren gab es einen Fehler: " & ex.Message)
            Return False
        End Try

        '****************************************
        '** GEGENPROBE Artikel Root Baztypguid anzeigen
        '****************************************

        Zieldateiname = TxtZielordner.Text & "\" & "Artikel_Schritt5_product_Gegenprobe_" & Zeitstempel & ".csv"
        Try
            My.Computer.FileSystem.WriteAllText(Zieldateiname, "", False)
        Catch ex As Exception
            Meldung = "Es gab einen Fehler beim Versuch die Datei: " & Zieldateiname & " zu erzeugen: " & ex.Message
            Protokoll.WriteErrorEntry(Meldung)
            MessageBox.Show(Meldung)
            Return False
        End Try
        'Kopfdaten

        DateiWrite = "'Gegenprobe Befehle." & vbNewLine
        DateiWrite &= "' " & vbNewLine
        DateiWrite &= "' " & vbNewLine
        My.Computer.FileSystem.WriteAllText(Zieldateiname, DateiWrite, True)
        '
        DateiWrite = "Select * from product where LEFT(hex(product.id),19)<>'" & IDCRYPTO & "';" & vbNewLine & vbNewLine
        My.Computer.FileSystem.WriteAllText(Zieldateiname, DateiWrite, True)
        ' True only after all five files were written.
        Return True
    End Function

    ''' <summary>
    ''' Builds the manufacturer migration scripts interactively. For each manufacturer name in the
    ''' main language the user types a BPAdressen address number, sees that address's SuchBEG and
    ''' confirms it; the new ID comes from the address ID. Entering "-1" cancels the whole run,
    ''' declining a retry after a failed lookup records an error and moves on, and any error aborts
    ''' before the four files are written.
    ''' </summary>
    Function ExportHersteller() As Boolean
        Dim MySQLcommand As String
        Dim ZeileCounter As Integer = 0
        ' IDCRYPTO feeds GenerateIDfromBPID and the check query of the last file.
        Dim IDCRYPTO As String = FBGetProgrammParameter("IDCRYPTO", FBProgramParameterType.STRING, "APPPARAMETER", Nothing).ToString
        Dim Fehler As String = ""
        Dim PrduktdatenGefunden As New Hashtable
        Dim DatasetRow As DataRow
        Dim BPKat_ID As DictionaryEntry
        Dim BPKategorieID As String
        Dim Zeitstempel As String
        Dim Zieldateiname As String
        Dim DateiWrite As String
        Dim BPArtikelNummerCrypto As String
        Dim BPAdressnummer As String

        Zeitstempel = Format([Now], "yyyyMMdd") & "_" & Format([Now], "HH_mm_ss")
        If HauptspracheID = "" Then
            HauptspracheID = FBGetProgrammParameter("HauptspracheID", FBProgramParameterType.STRING, "APPPARAMETER", Nothing).ToString
        End If

        ' Drops any range and selects the Nr index so the key lookups below search all addresses.
        If BPAdressen.IsRanged Then BPAdressen.CancelRange()
        BPAdressen.Indices("Nr").Select()
        BPAdressen.First()
        'Jetzt MySQL aufmachen
        'Zunächst einmal alle Hersteller holen.
        PBarFortschritt.Minimum = 0
        PBarFortschritt.Value = 0
        PBarFortschritt.Maximum = BPArtikel.RecordCount
        ' Only translation rows of HauptspracheID are read, so a manufacturer appears once per
        ' main-language translation, and one without such a translation is not asked about at all.
        MySQLcommand = "select hex(product_manufacturer_id) as ID,`product_manufacturer_translation`.`name` as Herstellername from product_manufacturer_translation where `product_manufacturer_translation`.language_id=unhex('" & MySqlHelper.EscapeString(HauptspracheID) & "');"
        ' Results are read from MySQLDataset under "productmanufacturer".
        MySQLFillDataset("productmanufacturer", 44, "", MySQLcommand, "")

        ZeileCounter = 0
        PBarFortschritt.Value = 0
        PBarFortschritt.Maximum = MySQLDataset.Tables("productmanufacturer").Rows.Count
        PrduktdatenGefunden.Clear()
        ' One pass over the manufacturer rows; each may need several prompts before it ends in a
        ' pair, an error or a cancel.
        For Each DatasetRow In MySQLDataset.Tables("productmanufacturer").Rows
            BPArtikelNummerCrypto = DatasetRow("Herstellername").ToString
            ' Repeats the prompt for the same manufacturer until a mapping is accepted, an error
            ' is recorded or the run is cancelled.
            Do
                Meldung = "Wie lautet die Adressnummer für den Hersteller:" & vbNewLine & BPArtikelNummerCrypto & vbNewLine & "-1 eingeben, dann wird abgebrochen."
                ' InputBox returns an empty string on Cancel as well, so Cancel only repeats the
                ' prompt; "-1" is the only way to stop.
                BPAdressnummer = InputBox(Meldung, "Adressnumer = ?").Trim
                If BPAdressnummer = "" Then
                    Meldung = "Es wurde keine Herstelleradressnummer gefunden - wenn es den Hersteller im büro+ nicht mehr gibt bitte irgend eine gültige Nummer eingeben."
                    MessageBox.Show(Meldung)
                    Continue Do
                End If
                ' "-1" replaces any earlier error text with a cancel message and leaves the
                ' manufacturer loop, so the error check below stops the method before any file is
                ' written.
                If BPAdressnummer = "-1" Then
                    'wenn -1 drin steht - raus aus hier.
                    Fehler = "Die Zuweisung wurde abgebrochen."
                    Exit For
                End If

                'Cursor wird auf den ersten Datensatz gesetzt.
                BPAdressen.First()
                BPAdressen.Indices("Nr").Select()
                BPAdressen.SetKey()
                BPAdressen.Fields("AdrNr").AsString = BPAdressnummer.Trim
                If BPAdressen.GotoKey() = False Then
                    ' Yes asks for the number again; No records the miss and ends the Do loop, so
                    ' the run continues with the next manufacturer but will fail at the error
                    ' check.
                    If MessageBox.Show("Kann den Hersteller: " & vbNewLine & BPArtikelNummerCrypto & vbNewLine & " mit der eingegebenen Adressnummer: " & BPAdressnummer & " nicht finden. Nochmals versuchen?", "Unauffindbar", MessageBoxButtons.YesNo, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1) = DialogResult.Yes Then
                        Continue Do
                    End If
                    Fehler &= "Shopware Hersteller mit der Adressnummer: " & BPAdressnummer & " nicht im Büro+ gefunden: " & BPArtikelNummerCrypto & vbNewLine
                    Exit Do
                End If
                ' Answering No to the SuchBEG confirmation asks for the address number again for
                ' the same manufacturer.
                If MessageBox.Show("Zum Shophersteller: " & vbNewLine & BPArtikelNummerCrypto & vbNewLine & "wurde die Adresse: " & BPAdressen.Fields("SuchBEG").Text & " hinterlegt - passt das ?", "richtig?", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1) = DialogResult.No Then
                    Continue Do
                End If

                ' A manufacturer ID already mapped keeps its first mapping and this answer is
                ' discarded.
                If PrduktdatenGefunden.ContainsKey(DatasetRow("ID").ToString.ToLower) Then

                    Exit Do
                Else
                    ' The new ID uses the manufacturer selector with the address record's ID,
                    ' IDCRYPTO and 1.
                    BPKategorieID = GenerateIDfromBPID(BPTabellenname_Auswahl.HERSTELLER, CLng(BPAdressen.Fields("ID").Value), IDCRYPTO, 1)
                    PrduktdatenGefunden.Add(DatasetRow("ID").ToString.ToLower, BPKategorieID.ToLower)
                    Exit Do
                End If
            Loop
            ' The value is set before the counter is incremented, so it stays within Rows.Count.
            PBarFortschritt.Value = ZeileCounter
            ZeileCounter += 1
        Next
        'Wenn Fehler aufgetreten sind, diese melden und raus aus hier.
        If Fehler <> "" Then
            Protokoll.WriteErrorEntry(Fehler)
            Return False
        End If
        'Datei erstmal leeren oder noch gar nicht erzeugen und mit dem Schreiben beginnen.
        Zieldateiname = TxtZielordner.Text & "\" & "Hersteller_Schritt3_productmanufacturer_Blankotabelle_" & Zeitstempel & ".csv"
        Try
            ' Creates or empties the file; errors are logged, shown and returned as False.
            My.Computer.FileSystem.WriteAllText(Zieldateiname, "", False)
        Catch ex As Exception
            Meldung = "Es gab einen Fehler beim Versuch die Datei: " & Zieldateiname & " zu erzeugen: " & ex.Message
            Protokoll.WriteErrorEntry(Meldung)
            MessageBox.Show(Meldung)
            Return False
        End Try
        '****************************************
        '** Blankodatei erzeugen **
        '****************************************
        'Kopfdaten schreiben.
        DateiWrite = "#Vorgabedatei für individuelle Anpassungen." & vbNewLine
        DateiWrite &= "# " & vbNewLine
        DateiWrite &= "# " & vbNewLine
        DateiWrite &= "# DRAN DENKEN - IM HEIDISQL oben auf das gelbe Dreieck / Ausrufezeichen klicken so dass das nicht aktiv ist." & vbNewLine
        DateiWrite &= "# Es kommt vielleicht zu einem Collation Fehler. Dann kann man die Zeilen mit einem Replace so anpassen:" & vbNewLine
        DateiWrite &= "# " & vbNewLine
        DateiWrite &= "# UPDATE category_translation " & vbNewLine
        DateiWrite &= "# SET category_translation.breadcrumb = REPLACE(" & vbNewLine
        DateiWrite &= "#     breadcrumb," & vbNewLine
        DateiWrite &= "#     p_alteid COLLATE utf8mb4_bin," & vbNewLine
        DateiWrite &= "#     p_neueid COLLATE utf8mb4_bin" & vbNewLine
        DateiWrite &= "# );" & vbNewLine
        My.Computer.FileSystem.WriteAllText(Zieldateiname, DateiWrite, True)
        ' Foreign key checks are switched off before the templates and back on after them.
        My.Computer.FileSystem.WriteAllText(Zieldateiname, "SET foreign_key_checks = 0;" & vbNewLine, True)

        PBarFortschritt.Minimum = 0
        PBarFortschritt.Value = 0
        ' Maximum is count + 1 and the guard below raises it when reached, so Value never exceeds
        ' Maximum.
        PBarFortschritt.Maximum = PrduktdatenGefunden.Count + 1
        Try
            For Each BPKat_ID In PrduktdatenGefunden
                DateiWrite = "Update TABELLE set TABELLE.FELD=unhex('" & BPKat_ID.Value.ToString.ToLower & "') where TABELLE.FELD = unhex('" & BPKat_ID.Key.ToString.ToLower & "');" & vbNewLine
                My.Computer.FileSystem.WriteAllText(Zieldateiname, DateiWrite, True)
                If PBarFortschritt.Maximum = PBarFortschritt.Value Then PBarFortschritt.Maximum += 1
                PBarFortschritt.Value += 1
            Next
        Catch ex As Exception
            Protokoll.WriteErrorEntry("Beim Versuch die Blankodaten zu exportieren gab es einen Fehler: " & ex.Message)
            MessageBox.Show("Beim Versuch die Blankodaten zu exportieren gab es einen Fehler: " & ex.Message)
            Return False
        End Try
        My.Computer.FileSystem.WriteAllText(Zieldateiname, "SET foreign_key_checks = 1;" & vbNewLine, True)

        '****************************************
        '** Replace datei hersteller **
        '****************************************

        Zieldateiname = TxtZielordner.Text & "\" & "Hersteller_Schritt3_productmanufacturer_BlankoReplace_" & Zeitstempel & ".csv"
        Try
            My.Computer.FileSystem.WriteAllText(Zieldateiname, "", False)
        Catch ex As Exception
            Meldung = "Es gab einen Fehler beim Versuch die Datei: " & Zieldateiname & " zu erzeugen: " & ex.Message
            Protokoll.WriteErrorEntry(Meldung)
            MessageBox.Show(Meldung)
            Return False
        End Try
        'Kopfdaten

        DateiWrite = "'Vorgabedatei für individuelle Anpassungen mit Replacefunktion.  (was ---> mit was)" & vbNewLine
        DateiWrite &= "' " & vbNewLine
        DateiWrite &= "' " & vbNewLine
        My.Computer.FileSystem.WriteAllText(Zieldateiname, DateiWrite, True)

        My.Computer.FileSystem.WriteAllText(Zieldateiname, "SET foreign_key_checks = 0;" & vbNewLine, True)
        PBarFortschritt.Minimum = 0
        PBarFortschritt.Value = 0
        PBarFortschritt.Maximum = PrduktdatenGefunden.Count + 1
        Try
            For Each BPKat_ID In PrduktdatenGefunden
                DateiWrite = "Update TABELLE set TABELLE.FELD=Replace(FELD,'" & BPKat_ID.Key.ToString & "','" & BPKat_ID.Value.ToString & "');" & vbNewLine
                My.Computer.FileSystem.WriteAllText(Zieldateiname, DateiWrite, True)
                If PBarFortschritt.Maximum = PBarFortschritt.Value Then PBarFortschritt.Maximum += 1
                PBarFortschritt.Value += 1
            Next
        Catch ex As Exception
            Protokoll.WriteErrorEntry("Beim Versuch die Blankodaten zu exportieren gab es einen Fehler: " & ex.Message)
            MessageBox.Show("Beim Versuch die Blankodaten zu exportieren gab es einen Fehler: " & ex.Message)
            Return False
        End Try

        My.Computer.FileSystem.WriteAllText(Zieldateiname, "SET foreign_key_checks = 1;" & vbNewLine, True)

        '****************************************
        '** SQL Befehle Hersteller **
        '****************************************

        Zieldateiname = TxtZielordner.Text & "\" & "Hersteller_Schritt4_productmanufacturer_SQLBefehle_" & Zeitstempel & ".csv"
        Try
            ' Creates or empties the file; errors are logged, shown and returned as False.
            My.Computer.FileSystem.WriteAllText(Zieldateiname, "", False)
        Catch ex As Exception
            Meldung = "Es gab einen Fehler beim Versuch die Datei: " & Zieldateiname & " zu erzeugen: " & ex.Message
            Protokoll.WriteErrorEntry(Meldung)
            MessageBox.Show(Meldung)
            Return False
        End Try
        'Kopfdaten

        DateiWrite = "'Alle SQL Befehle." & vbNewLine
        DateiWrite &= "' " & vbNewLine
        DateiWrite &= "' " & vbNewLine
        DateiWrite &= "' DRAN DENKEN - IM HEIDISQL oben auf das gelbe Dreieck / Ausrufezeichen klicken so dass das nicht aktiv ist." & vbNewLine
        DateiWrite &= "# Es kommt vielleicht zu einem Collation Fehler. Dann kann man die Zeilen mit einem Replace so anpassen:" & vbNewLine
        DateiWrite &= "# " & vbNewLine
        DateiWrite &= "# UPDATE category_translation " & vbNewLine
        DateiWrite &= "# SET category_translation.breadcrumb = REPLACE(" & vbNewLine
        DateiWrite &= "#     breadcrumb," & vbNewLine
        DateiWrite &= "#     p_alteid COLLATE utf8mb4_bin," & vbNewLine
        DateiWrite &= "#     p_neueid COLLATE utf8mb4_bin" & vbNewLine
        DateiWrite &= "# );" & vbNewLine
        My.Computer.FileSystem.WriteAllText(Zieldateiname, DateiWrite, True)
        PBarFortschritt.Minimum = 0
        PBarFortschritt.Value = 0
        PBarFortschritt.Maximum = PrduktdatenGefunden.Count + 1
        ' Numbering starts at 1 for the "# n" line of each block.
        ZeileCounter = 1
        Try
            For Each BPKat_ID In PrduktdatenGefunden

                ' Each block has 14 lines: "# n", foreign_key_checks off, 11 updates and
                ' foreign_key_checks on, so the file can be cut between any two blocks.
                DateiWrite = "# " & ZeileCounter.ToString & vbNewLine
                DateiWrite &= "SET foreign_key_checks = 0;" & vbNewLine
                ' The first four updates move binary references with unhex; hex input to unhex is
                ' case-insensitive, so the stored lower-case pair works directly.
                DateiWrite &= "update product_manufacturer set product_manufacturer.id=unhex('" & BPKat_ID.Value.ToString & "') where product_manufacturer.id=unhex('" & BPKat_ID.Key.ToString & "');" & vbNewLine
                DateiWrite &= "update product_manufacturer_translation set product_manufacturer_translation.product_manufacturer_id=unhex('" & BPKat_ID.Value.ToString & "') where product_manufacturer_translation.product_manufacturer_id=unhex('" & BPKat_ID.Key.ToString & "');" & vbNewLine
                DateiWrite &= "update product set product.product_manufacturer_id=unhex('" & BPKat_ID.Value.ToString & "') where product.product_manufacturer_id=unhex('" & BPKat_ID.Key.ToString & "');" & vbNewLine
                DateiWrite &= "update product set product.manufacturer=unhex('" & BPKat_ID.Value.ToString & "') where product.manufacturer=unhex('" & BPKat_ID.Key.ToString & "');" & vbNewLine
                ' The remaining seven updates rewrite the hex text inside text columns with
                ' Replace, using the lower-case form of both IDs.
                DateiWrite &= "update log_entry set log_entry.context=Replace(context,'" & BPKat_ID.Key.ToString.ToLower & "','" & BPKat_ID.Value.ToString.ToLower & "');" & vbNewLine
                DateiWrite &= "update mail_template_type set mail_template_type.template_data=Replace(template_data,'" & BPKat_ID.Key.ToString.ToLower & "','" & BPKat_ID.Value.ToString.ToLower & "');" & vbNewLine
                DateiWrite &= "update order_line_item set order_line_item.payload=Replace(payload,'" & BPKat_ID.Key.ToString.ToLower & "','" & BPKat_ID.Value.ToString.ToLower & "');" & vbNewLine
                DateiWrite &= "update seo_url set seo_url.path_info=Replace(path_info,'" & BPKat_ID.Key.ToString.ToLower & "','" & BPKat_ID.Value.ToString.ToLower & "');" & vbNewLine
                DateiWrite &= "update product_stream set product_stream.api_filter=Replace(api_filter,'" & BPKat_ID.Key.ToString.ToLower & "','" & BPKat_ID.Value.ToString.ToLower & "');" & vbNewLine
                DateiWrite &= "update cms_slot_translation set cms_slot_translation.config=Replace(config,'" & BPKat_ID.Key.ToString.ToLower & "','" & BPKat_ID.Value.ToString.ToLower & "');" & vbNewLine
                DateiWrite &= "update product_stream_filter set product_stream_filter.value=Replace(value,'" & BPKat_ID.Key.ToString.ToLower & "','" & BPKat_ID.Value.ToString.ToLower & "');" & vbNewLine
                DateiWrite &= "SET foreign_key_checks = 1;" & vbNewLine
                My.Computer.FileSystem.WriteAllText(Zieldateiname, DateiWrite, True)
                If PBarFortschritt.Maximum = PBarFortschritt.Value Then PBarFortschritt.Maximum += 1
                PBarFortschritt.Value += 1
                ZeileCounter += 1
            Next
        Catch ex As Exception
            Protokoll.WriteErrorEntry("Beim Versuch die Blankodaten zu exportieren gab es einen Fehler: " & ex.Message)
            MessageBox.Show("Beim Versuch die alle Product SQL Befehle zu exportieren gab es einen Fehler: " & ex.Message)
            Return False
        End Try

        '****************************************
        '** GEGENPROBE Hersteller Root Baztypguid anzeigen
        '****************************************

        Zieldateiname = TxtZielordner.Text & "\" & "Hersteller_Schritt5_productmanufacturer_Gegenprobe_" & Zeitstempel & ".csv"
        Try
            My.Computer.FileSystem.WriteAllText(Zieldateiname, "", False)
        Catch ex As Exception
            Meldung = "Es gab einen Fehler beim Versuch die Datei: " & Zieldateiname & " zu erzeugen: " & ex.Message
            Protokoll.WriteErrorEntry(Meldung)
            MessageBox.Show(Meldung)
            Return False
        End Try
        'Kopfdaten

        DateiWrite = "'Gegenprobe Befehle." & vbNewLine
        DateiWrite &= "' " & vbNewLine
        DateiWrite &= "' " & vbNewLine
        My.Computer.FileSystem.WriteAllText(Zieldateiname, DateiWrite, True)
        '
        DateiWrite = "Select * from product_manufacturer where LEFT(hex(product_manufacturer.id),19)<>'" & IDCRYPTO & "';" & vbNewLine & vbNewLine
        My.Computer.FileSystem.WriteAllText(Zieldateiname, DateiWrite, True)
        ' True only after all four files were written.
        Return True
    End Function

    ''' <summary>
    ''' Lets the user pick the target folder; the current text is offered as start path inside a Try
    ''' so an unusable value does not prevent the dialog from opening.
    ''' </summary>
    Private Sub CmdZielordner_Click(sender As Object, e As EventArgs) Handles CmdZielordner.Click
        'Ordner auswählen
        Dim FolderDialog As New FolderBrowserDialog
        Dim DiaResult As DialogResult

        FolderDialog.ShowNewFolderButton = True
        If Len(TxtZielordner.Text) > 0 Then
            Try
                FolderDialog.SelectedPath = TxtZielordner.Text
            Catch ex As Exception
            End Try
        End If

        DiaResult = FolderDialog.ShowDialog()
        ' Only OK changes the folder box; cancelling keeps the previous text.
        If DiaResult = DialogResult.OK Then
            TxtZielordner.Text = FolderDialog.SelectedPath
        End If
        ' Releases the dialog, which is created anew on every click.
        FolderDialog.Dispose()
    End Sub

    ''' <summary>
    ''' Hands the folder path to Process.Start; any error, such as an empty or missing folder, is
    ''' swallowed, so the button then does nothing.
    ''' </summary>
    Private Sub CmdZielordnerOeffnen_Click(sender As Object, e As EventArgs) Handles CmdZielordnerOeffnen.Click
        Dim psi As New ProcessStartInfo
        psi.FileName = TxtZielordner.Text
        psi.WindowStyle = ProcessWindowStyle.Normal
        Try
            Process.Start(psi)
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Product step: backs up product and product_translation, then calls ExportProduct. It runs
    ''' only when Txt_MysqlProzedur holds text, because ExportProduct expands that text into the
    ''' single-statement file.
    ''' </summary>
    Private Sub CmdSchritt2_Click(sender As Object, e As EventArgs) Handles CmdSchritt2.Click
        Dim Zielordner As String
        Dim Zieldateiname As String
        Dim Xanzahl As Integer
        Dim Zeitstempel As String
        Zielordner = TxtZielordner.Text.Trim
        ' An empty procedure box skips everything and shows the hint to create the procedure
        ' first.
        If Not Txt_MysqlProzedur.Text.Trim = "" Then
            ' Removes one trailing backslash and writes the cleaned folder back, because
            ' ExportProduct builds its paths from TxtZielordner.Text.
            If Zielordner.EndsWith("\") Or Zielordner.EndsWith("\") Then
                Zielordner = Microsoft.VisualBasic.Left(Zielordner, Zielordner.Length - 1)
                TxtZielordner.Text = Zielordner
            End If
            If Zielordner.Length = 0 Then
                MessageBox.Show("Kein Zielordner angegeben.")
                PBarFortschritt.Visible = False
                Exit Sub
            End If
            If System.IO.Directory.Exists(Zielordner) = False Then
                MessageBox.Show("Den Zielordner: " & TxtZielordner.Text & " gibt es nicht.")
                PBarFortschritt.Visible = False
                Exit Sub
            End If
            TxtAblauf.BackColor = Color.LightYellow
            ' Timestamp shared by both backup files; ExportProduct takes its own.
            Zeitstempel = Format([Now], "yyyyMMdd") & "_" & Format([Now], "HH_mm_ss")
            PBarFortschritt.Visible = True
            Zieldateiname = Zielordner & "\" & "Artikel_Schritt2_product_Originaltabelle_" & Zeitstempel & ".csv"

            'Alte Texte anscheiden
            If TxtAblauf.Text.Trim.Length > 10 Then
                Meldung = "####################################################" & vbNewLine
                Meldung &= "####################################################" & vbNewLine
                Meldung &= "####################################################" & vbNewLine
                Meldung &= vbNewLine & vbNewLine
                TxtAblauf.Text = Meldung & vbNewLine & TxtAblauf.Text
            End If
            'Hier Tabellen sichern.
            'Tabelle Artikel
            Meldung = "2. Schritt Artikel: product wird zunächst gesichert..."
            TxtAblauf.Text = Meldung & vbNewLine & TxtAblauf.Text
            ' -1 means the backup failed and the step stops before any script is written.
            Xanzahl = Tabellen_CSVDatensicherung(Zieldateiname, "product")
            If Xanzahl = -1 Then
                Meldung = "Fehler beim Export der Tabelle product - hier wird abgebrochen."
                TxtAblauf.Text = Meldung & vbNewLine & TxtAblauf.Text
                TxtAblauf.BackColor = Color.LightPink
                MessageBox.Show(Meldung)
                PBarFortschritt.Visible = False
                Exit Sub
            Else
                Meldung = "Tabelle: product wurde korrekt exportiert." & vbNewLine
                Meldung &= Xanzahl.ToString & " Datensätze wurden exportiert" & vbNewLine
                Meldung &= "------------------------------------------------------------"
                TxtAblauf.Text = Meldung & vbNewLine & TxtAblauf.Text
            End If

            Zieldateiname = Zielordner & "\" & "Artikel_Schritt2_product_Translation_Originaltabelle_" & Zeitstempel & ".csv"
            Xanzahl = Tabellen_CSVDatensicherung(Zieldateiname, "product_translation")
            If Xanzahl = -1 Then
                Meldung = "Fehler beim Export der Tabelle product_translation - hier wird abgebrochen."
                TxtAblauf.Text = Meldung & vbNewLine & TxtAblauf.Text
                TxtAblauf.BackColor = Color.LightPink
                MessageBox.Show(Meldung)
                PBarFortschritt.Visible = False
                Exit Sub
            Else
                Meldung = "Tabelle: product_translation wurde korrekt gesichert." & vbNewLine
                Meldung &= Xanzahl.ToString & " Datensätze wurden exportiert" & vbNewLine
                Meldung &= "------------------------------------------------------------"
                TxtAblauf.Text = Meldung & vbNewLine & TxtAblauf.Text
            End If

            Meldung = "2. Schritt Artikel: Für Nacharbeiten - Tabelle wird erzeugt."
            TxtAblauf.Text = Meldung & vbNewLine & TxtAblauf.Text
            ' ExportProduct logs unresolved products itself; this branch only marks the log and
            ' stops.
            If ExportProduct() = False Then
                Meldung = "Fehler beim Versuch die Artikel zu bearbeiten - hier wird abgebrochen. (Siehe Protokoll)"
                TxtAblauf.Text = Meldung & vbNewLine & TxtAblauf.Text
                TxtAblauf.BackColor = Color.LightPink
                PBarFortschritt.Visible = False
                Exit Sub
            End If
            Meldung = "Artikel Gegenprobebefehle wurden erzeugt" & vbNewLine
            Meldung &= "------------------------------------------------------------"
            TxtAblauf.Text = Meldung & vbNewLine & TxtAblauf.Text & vbNewLine & vbNewLine
            ' Same manual order as for categories: check query, batched execution, second check,
            ' then sync.
            Meldung = "Der weitere Ablauf ist wie folgt:" & vbNewLine
            Meldung &= "Aus der Datei der Gegenprobebefehle die SQL Statements laufen lassen und die Anzahl an gefunden Datensätzen notieren - für alle 3 SQL Befehle." & vbNewLine
            Meldung &= "Die SQL Befehle ausführen lassen - es empfiehlt sich immer nur maximal 10.000 Datensätze zu verarbeiten - gegebenenfalls die CSV Datei mit den SQL Befehlen splitten." & vbNewLine
            Meldung &= "Im Anschluß nochmals die Gegenprobebefehle laufen lassen - evtl. nicht umgeswitchte Datensätze von Hand begutachten. Das sind dann Daten, die NICHT aus büro+ stammen - die können nicht abgeändert werden." & vbNewLine
            Meldung &= "Solche Daten würden beim nächsten Sync gelöscht werden - die richtigen Daten dann übernommen werden - also OBACHT, was man tut !" & vbNewLine
            Meldung &= "DBSync laufen lassen!" & vbNewLine
            TxtAblauf.Text = Meldung & vbNewLine & TxtAblauf.Text
        Else
            MessageBox.Show("Erst Prozedur anklicken!")
        End If
        ' Hides the bar on the success path and after the missing-procedure message; the early
        ' exits hide it themselves.
        PBarFortschritt.Visible = False
    End Sub

    ''' <summary>
    ''' Manufacturer step: backs up product_manufacturer and product_manufacturer_translation, then
    ''' calls the interactive ExportHersteller.
    ''' </summary>
    Private Sub CmdSchritt4_Click(sender As Object, e As EventArgs) Handles CmdSchritt4.Click
        Dim Zielordner As String
        Dim Zieldateiname As String
        Dim Xanzahl As Integer
        Dim Zeitstempel As String
        Zielordner = TxtZielordner.Text.Trim
        ' Removes one trailing backslash and writes the cleaned folder back for ExportHersteller's
        ' paths.
        If Zielordner.EndsWith("\") Or Zielordner.EndsWith("\") Then
            Zielordner = Microsoft.VisualBasic.Left(Zielordner, Zielordner.Length - 1)
            TxtZielordner.Text = Zielordner
        End If
        If Zielordner.Length = 0 Then
            MessageBox.Show("Kein Zielordner angegeben.")
            PBarFortschritt.Visible = False
            Exit Sub
        End If
        If System.IO.Directory.Exists(Zielordner) = False Then
            MessageBox.Show("Den Zielordner: " & TxtZielordner.Text & " gibt es nicht.")
            PBarFortschritt.Visible = False
            Exit Sub
        End If
        TxtAblauf.BackColor = Color.LightYellow
        ' Timestamp shared by both backup files; ExportHersteller takes its own.
        Zeitstempel = Format([Now], "yyyyMMdd") & "_" & Format([Now], "HH_mm_ss")
        PBarFortschritt.Visible = True
        Zieldateiname = Zielordner & "\" & "Hersteller_Schritt3_product_manufacturer_Originaltabelle_" & Zeitstempel & ".csv"

        'Alte Texte anscheiden
        If TxtAblauf.Text.Trim.Length > 10 Then
            Meldung = "####################################################" & vbNewLine
            Meldung &= "####################################################" & vbNewLine
            Meldung &= "####################################################" & vbNewLine
            Meldung &= vbNewLine & vbNewLine
            TxtAblauf.Text = Meldung & vbNewLine & TxtAblauf.Text
        End If
        'Hier Tabellen sichern.
        Meldung = "2. Schritt Artikel: product_manufacturer wird zunächst gesichert..."
        TxtAblauf.Text = Meldung & vbNewLine & TxtAblauf.Text
        ' -1 stops the step before any prompt appears.
        Xanzahl = Tabellen_CSVDatensicherung(Zieldateiname, "product_manufacturer")
        If Xanzahl = -1 Then
            Meldung = "Fehler beim Export der Tabelle product_manufacturer - hier wird abgebrochen."
            TxtAblauf.Text = Meldung & vbNewLine & TxtAblauf.Text
            TxtAblauf.BackColor = Color.LightPink
            MessageBox.Show(Meldung)
            PBarFortschritt.Visible = False
            Exit Sub
        Else
            Meldung = "Tabelle: product_manufacturer wurde korrekt exportiert." & vbNewLine
            Meldung &= Xanzahl.ToString & " Datensätze wurden exportiert" & vbNewLine
            Meldung &= "------------------------------------------------------------"
            TxtAblauf.Text = Meldung & vbNewLine & TxtAblauf.Text
        End If
        '
        Zieldateiname = Zielordner & "\" & "Hersteller_Schritt3_product_manufacturer_Translation_Originaltabelle_" & Zeitstempel & ".csv"
        Xanzahl = Tabellen_CSVDatensicherung(Zieldateiname, "product_manufacturer_translation")
        If Xanzahl = -1 Then
            Meldung = "Fehler beim Export der Tabelle product_manufacturer_translation - hier wird abgebrochen."
            TxtAblauf.Text = Meldung & vbNewLine & TxtAblauf.Text
            TxtAblauf.BackColor = Color.LightPink
            MessageBox.Show(Meldung)
            PBarFortschritt.Visible = False
            Exit Sub
        Else
            Meldung = "Tabelle: product_manufacturer_translation wurde korrekt gesichert." & vbNewLine
            Meldung &= Xanzahl.ToString & " Datensätze wurden exportiert" & vbNewLine
            Meldung &= "------------------------------------------------------------"
            TxtAblauf.Text = Meldung & vbNewLine & TxtAblauf.Text
        End If

        '
        Meldung = "3. Schritt Hersteller: Für Nacharbeiten - Tabelle wird erzeugt."
        TxtAblauf.Text = Meldung & vbNewLine & TxtAblauf.Text
        ' A cancel with "-1", a refused retry or a file error all return False here.
        If ExportHersteller() = False Then
            Meldung = "Fehler beim Versuch die Hersteller zu bearbeiten - hier wird abgebrochen. (Siehe Protokoll)"
            TxtAblauf.Text = Meldung & vbNewLine & TxtAblauf.Text
            TxtAblauf.BackColor = Color.LightPink
            PBarFortschritt.Visible = False
            Exit Sub
        End If
        Meldung = "Hersteller Gegenprobebefehle wurden erzeugt" & vbNewLine
        Meldung &= "------------------------------------------------------------"
        TxtAblauf.Text = Meldung & vbNewLine & TxtAblauf.Text & vbNewLine & vbNewLine
        ' Same manual order as for the other steps.
        Meldung = "Der weitere Ablauf ist wie folgt:" & vbNewLine
        Meldung &= "Aus der Datei der Gegenprobebefehle die SQL Statements laufen lassen und die Anzahl an gefunden Datensätzen notieren - für alle 3 SQL Befehle." & vbNewLine
        Meldung &= "Die SQL Befehle ausführen lassen - es empfiehlt sich immer nur maximal 10.000 Datensätze zu verarbeiten - gegebenenfalls die CSV Datei mit den SQL Befehlen splitten." & vbNewLine
        Meldung &= "Im Anschluß nochmals die Gegenprobebefehle laufen lassen - evtl. nicht umgeswitchte Datensätze von Hand begutachten. Das sind dann Daten, die NICHT aus büro+ stammen - die können nicht abgeändert werden." & vbNewLine
        Meldung &= "Solche Daten würden beim nächsten Sync gelöscht werden - die richtigen Daten dann übernommen werden - also OBACHT, was man tut !" & vbNewLine
        Meldung &= "DBSync laufen lassen!" & vbNewLine
        TxtAblauf.Text = Meldung & vbNewLine & TxtAblauf.Text
        PBarFortschritt.Visible = False
    End Sub

    ''' <summary>
    ''' Opens the log folder through Protokollordneröffnen.
    ''' </summary>
    Private Sub CmdProtokollordner_Oeffnen_Click(sender As Object, e As EventArgs) Handles CmdProtokollordner_Oeffnen.Click
        Protokollordneröffnen()
    End Sub

    ''' <summary>
    ''' Deletes every media item linked in product_media whose hex media_id does not start with the
    ''' IDCRYPTO text in its first 19 characters, after a confirmation. Each ID is passed to
    ''' Shopware6_Media_Delete, and a non-empty return is shown as a problem line in the log.
    ''' </summary>
    Private Sub CmdSchritt5_Click(sender As Object, e As EventArgs) Handles CmdSchritt5.Click
        Dim BPID As String = FBGetProgrammParameter("IDCRYPTO", FBProgramParameterType.STRING, "APPPARAMETER", Nothing).ToString
        Dim MySQLcommand As String
        Dim Zaehler As Integer = 0
        ' The default button is No, so pressing Enter on the question cancels the deletion.
        If MessageBox.Show("Alle Bilder werden gelöscht, die NICHT durch büro+ angelegt wurden - sicher?", "Löschen", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = DialogResult.No Then Exit Sub
        ' Both sides are lower-cased, so the comparison does not depend on the case of the
        ' parameter or of HEX output.
        MySQLcommand = "Select hex(media_id) as media_id from product_media where lower(left(hex(media_id),19))<>'" & MySqlHelper.EscapeString(BPID.ToLower) & "';"
        MySQLFillDataset("product_media", 45, "", MySQLcommand, "")

        ' If no product_media table exists in the dataset after the fill, the handler stops
        ' without touching anything.
        If IsNothing(MySQLDataset.Tables("product_media")) Then Exit Sub
        PBarFortschritt.Minimum = 0
        ' One more than the row count, since the loop sets Value to the count of rows already
        ' processed before incrementing.
        PBarFortschritt.Maximum = MySQLDataset.Tables("product_media").Rows.Count + 1
        PBarFortschritt.Value = 0
        PBarFortschritt.Visible = True
        ' The log is cleared first so only this deletion run's problems are listed.
        TxtAblauf.Text = ""
        For Each DSRow As DataRow In MySQLDataset.Tables("product_media").Rows
            ' The hex ID is passed lower-cased; a failure on one media item does not stop the
            ' loop.
            If Shopware6_Media_Delete(StringNOTDBNull(DSRow("media_id"), "").ToLower) <> "" Then
                TxtAblauf.Text = "!! Ein Problem beim Löschen eines Bildes ist aufgetreten (Protokoll)" & vbNewLine & TxtAblauf.Text
            End If
            PBarFortschritt.Value = Zaehler
            Zaehler += 1
        Next
        ' The summary is prepended after the loop, above any problem lines.
        TxtAblauf.Text = "Alle Bilder anhand der Produkt - Bilderzuordnung gelöscht, die nicht durch ShopConnectFlex angelegt wurden." & vbNewLine & TxtAblauf.Text
    End Sub

    ''' <summary>
    ''' Lists every database table that is not in the fixed list nichtentfernen, so the user can
    ''' check those tables by hand for product, category or manufacturer IDs that no script here
    ''' rewrites.
    ''' </summary>
    Private Sub CmdGesamtanzahlTabellen_Click(sender As Object, e As EventArgs) Handles CmdGesamtanzahlTabellen.Click

        Dim tables As New HashSet(Of String)
        Dim differences As String = ""

        ' The HashSet uses the default case-sensitive comparer; entries are lower case and the
        ' lookup lowers each table name, so a new entry must be added in lower case to match.
        Dim nichtentfernen As New HashSet(Of String)
        nichtentfernen.Add("acl_role")
        nichtentfernen.Add("acl_user_role")
        nichtentfernen.Add("app")
        nichtentfernen.Add("app_action_button")
        nichtentfernen.Add("app_action_button_translation")
        nichtentfernen.Add("app_administration_snippet")
        nichtentfernen.Add("app_cms_block")
        nichtentfernen.Add("app_cms_block_translation")
        nichtentfernen.Add("app_config")
        nichtentfernen.Add("app_flow_action")
        nichtentfernen.Add("app_flow_action_translation")
        nichtentfernen.Add("app_payment_method")
        nichtentfernen.Add("app_script_condition")
        nichtentfernen.Add("app_script_condition_translation")
        nichtentfernen.Add("app_template")
        nichtentfernen.Add("app_translation")
        nichtentfernen.Add("bf_category_mapping")
        nichtentfernen.Add("bf_config")
        nichtentfernen.Add("bf_marketplace")
        nichtentfernen.Add("bf_marketplace_sales_channel")
        nichtentfernen.Add("bf_marketplace_settings")
        nichtentfernen.Add("bf_product_to_delete")
        nichtentfernen.Add("cart")
        nichtentfernen.Add("category")
        nichtentfernen.Add("category_tag")
        nichtentfernen.Add("category_translation")
        nichtentfernen.Add("cms_block")
        nichtentfernen.Add("cms_page")
        nichtentfernen.Add("cms_page_translation")
        nichtentfernen.Add("cms_section")
        nichtentfernen.Add("cms_slot")
        nichtentfernen.Add("cms_slot_translation")
        nichtentfernen.Add("country")
        nichtentfernen.Add("country_state")
        nichtentfernen.Add("country_state_translation")
        nichtentfernen.Add("country_translation")
        nichtentfernen.Add("cs_sc6")
        nichtentfernen.Add("currency")
        nichtentfernen.Add("currency_country_rounding")
        nichtentfernen.Add("currency_translation")
        nichtentfernen.Add("customer")
        nichtentfernen.Add("customer_address")
        nichtentfernen.Add("customer_group")
        nichtentfernen.Add("customer_group_registration_sales_channels")
        nichtentfernen.Add("customer_group_translation")
        nichtentfernen.Add("customer_recovery")
        nichtentfernen.Add("customer_tag")
        nichtentfernen.Add("customer_wishlist")
        nichtentfernen.Add("customer_wishlist_product")
        nichtentfernen.Add("custom_entity")
        nichtentfernen.Add("custom_field")
        nichtentfernen.Add("custom_field_set")
        nichtentfernen.Add("custom_field_set_relation")
        nichtentfernen.Add("dead_message")
        nichtentfernen.Add("delivery_time")
        nichtentfernen.Add("delivery_time_translation")
        nichtentfernen.Add("document")
        nichtentfernen.Add("document_base_config")
        nichtentfernen.Add("document_base_config_sales_channel")
        nichtentfernen.Add("document_type")
        nichtentfernen.Add("document_type_translation")
        nichtentfernen.Add("elasticsearch_index_task")
        nichtentfernen.Add("enqueue")
        nichtentfernen.Add("event_action")
        nichtentfernen.Add("event_action_rule")
        nichtentfernen.Add("event_action_sales_channel")
        nichtentfernen.Add("flow")
        nichtentfernen.Add("flow_sequence")
        nichtentfernen.Add("import_export_file")
        nichtentfernen.Add("import_export_log")
        nichtentfernen.Add("import_export_profile")
        nichtentfernen.Add("import_export_profile_translation")
        nichtentfernen.Add("increment")
        nichtentfernen.Add("integration")
        nichtentfernen.Add("integration_role")
        nichtentfernen.Add("landing_page")
        nichtentfernen.Add("landing_page_sales_channel")
        nichtentfernen.Add("landing_page_tag")
        nichtentfernen.Add("landing_page_translation")
        nichtentfernen.Add("language")
        nichtentfernen.Add("locale")
        nichtentfernen.Add("locale_translation")
        nichtentfernen.Add("log_entry")
        nichtentfernen.Add("mail_header_footer")
        nichtentfernen.Add("mail_header_footer_translation")
        nichtentfernen.Add("mail_template")
        nichtentfernen.Add("mail_template_media")
        nichtentfernen.Add("mail_template_sales_channel")
        nichtentfernen.Add("mail_template_translation")
        nichtentfernen.Add("mail_template_type")
        nichtentfernen.Add("mail_template_type_translation")
        nichtentfernen.Add("main_category")
        nichtentfernen.Add("media")
        nichtentfernen.Add("media_default_folder")
        nichtentfernen.Add("media_folder")
        nichtentfernen.Add("media_folder_configuration")
        nichtentfernen.Add("media_folder_configuration_media_thumbnail_size")
        nichtentfernen.Add("media_tag")
        nichtentfernen.Add("media_thumbnail")
        nichtentfernen.Add("media_thumbnail_size")
        nichtentfernen.Add("media_translation")
        nichtentfernen.Add("message_queue_stats")
        nichtentfernen.Add("migration")
        nichtentfernen.Add("newsletter_recipient")
        nichtentfernen.Add("newsletter_recipient_tag")
        nichtentfernen.Add("notification")
        nichtentfernen.Add("number_range")
        nichtentfernen.Add("number_range_sales_channel")
        nichtentfernen.Add("number_range_state")
        nichtentfernen.Add("number_range_translation")
        nichtentfernen.Add("number_range_type")
        nichtentfernen.Add("number_range_type_translation")
        nichtentfernen.Add("order")
        nichtentfernen.Add("order_address")
        nichtentfernen.Add("order_customer")
        nichtentfernen.Add("order_delivery")
        nichtentfernen.Add("order_delivery_position")
        nichtentfernen.Add("order_line_item")
        nichtentfernen.Add("order_tag")
        nichtentfernen.Add("order_transaction")
        nichtentfernen.Add("order_transaction_capture")
        nichtentfernen.Add("order_transaction_capture_refund")
        nichtentfernen.Add("order_transaction_capture_refund_position")
        nichtentfernen.Add("payment_method")
        nichtentfernen.Add("payment_method_translation")
        nichtentfernen.Add("payment_token")
        nichtentfernen.Add("plugin")
        nichtentfernen.Add("plugin_translation")
        nichtentfernen.Add("product")
        nichtentfernen.Add("product_category")
        nichtentfernen.Add("product_category_tree")
        nichtentfernen.Add("product_configurator_setting")
        nichtentfernen.Add("product_cross_selling")
        nichtentfernen.Add("product_cross_selling_assigned_products")
        nichtentfernen.Add("product_cross_selling_translation")
        nichtentfernen.Add("product_custom_field_set")
        nichtentfernen.Add("product_export")
        nichtentfernen.Add("product_feature_set")
        nichtentfernen.Add("product_feature_set_translation")
        nichtentfernen.Add("product_keyword_dictionary")
        nichtentfernen.Add("product_manufacturer")
        nichtentfernen.Add("product_manufacturer_translation")
        nichtentfernen.Add("product_media")
        nichtentfernen.Add("product_option")
        nichtentfernen.Add("product_price")
        nichtentfernen.Add("product_property")
        nichtentfernen.Add("product_review")
        nichtentfernen.Add("product_search_config")
        nichtentfernen.Add("product_search_config_field")
        nichtentfernen.Add("product_search_keyword")
        nichtentfernen.Add("product_sorting")
        nichtentfernen.Add("product_sorting_translation")
        nichtentfernen.Add("product_stream")
        nichtentfernen.Add("product_stream_filter")
        nichtentfernen.Add("product_stream_mapping")
        nichtentfernen.Add("product_stream_translation")
        nichtentfernen.Add("product_tag")
        nichtentfernen.Add("product_translation")
        nichtentfernen.Add("product_visibility")
        nichtentfernen.Add("promotion")
        nichtentfernen.Add("promotion_cart_rule")
        nichtentfernen.Add("promotion_discount")
        nichtentfernen.Add("promotion_discount_prices")
        nichtentfernen.Add("promotion_discount_rule")
        nichtentfernen.Add("promotion_individual_code")
        nichtentfernen.Add("promotion_order_rule")
        nichtentfernen.Add("promotion_persona_customer")
        nichtentfernen.Add("promotion_persona_rule")
        nichtentfernen.Add("promotion_sales_channel")
        nichtentfernen.Add("promotion_setgroup")
        nichtentfernen.Add("promotion_setgroup_rule")
        nichtentfernen.Add("promotion_translation")
        nichtentfernen.Add("property_group")
        nichtentfernen.Add("property_group_option")
        nichtentfernen.Add("property_group_option_translation")
        nichtentfernen.Add("property_group_translation")
        nichtentfernen.Add("refresh_token")
        nichtentfernen.Add("rule")
        nichtentfernen.Add("rule_condition")
        nichtentfernen.Add("rule_tag")
        nichtentfernen.Add("sales_channel")
        nichtentfernen.Add("sales_channel_analytics")
        nichtentfernen.Add("sales_channel_api_context")
        nichtentfernen.Add("sales_channel_country")
        nichtentfernen.Add("sales_channel_currency")
        nichtentfernen.Add("sales_channel_domain")
        nichtentfernen.Add("sales_channel_language")
        nichtentfernen.Add("sales_channel_payment_method")
        nichtentfernen.Add("sales_channel_rule")
        nichtentfernen.Add("sales_channel_shipping_method")
        nichtentfernen.Add("sales_channel_translation")
        nichtentfernen.Add("sales_channel_type")
        nichtentfernen.Add("sales_channel_type_translation")
        nichtentfernen.Add("salutation")
        nichtentfernen.Add("salutation_translation")
        nichtentfernen.Add("scheduled_task")
        nichtentfernen.Add("script")
        nichtentfernen.Add("seo_url")
        nichtentfernen.Add("seo_url_template")
        nichtentfernen.Add("shipping_method")
        nichtentfernen.Add("shipping_method_price")
        nichtentfernen.Add("shipping_method_tag")
        nichtentfernen.Add("shipping_method_translation")
        nichtentfernen.Add("snippet")
        nichtentfernen.Add("snippet_set")
        nichtentfernen.Add("state_machine")
        nichtentfernen.Add("state_machine_history")
        nichtentfernen.Add("state_machine_state")
        nichtentfernen.Add("state_machine_state_translation")
        nichtentfernen.Add("state_machine_transition")
        nichtentfernen.Add("state_machine_translation")
        nichtentfernen.Add("swag_language_pack_language")
        nichtentfernen.Add("swag_paypal_pos_sales_channel")
        nichtentfernen.Add("swag_paypal_pos_sales_channel_inventory")
        nichtentfernen.Add("swag_paypal_pos_sales_channel_media")
        nichtentfernen.Add("swag_paypal_pos_sales_channel_product")
        nichtentfernen.Add("swag_paypal_pos_sales_channel_run")
        nichtentfernen.Add("swag_paypal_pos_sales_channel_run_log")
        nichtentfernen.Add("system_config")
        nichtentfernen.Add("tag")
        nichtentfernen.Add("tax")
        nichtentfernen.Add("tax_rule")
        nichtentfernen.Add("tax_rule_type")
        nichtentfernen.Add("tax_rule_type_translation")
        nichtentfernen.Add("theme")
        nichtentfernen.Add("theme_child")
        nichtentfernen.Add("theme_media")
        nichtentfernen.Add("theme_sales_channel")
        nichtentfernen.Add("theme_translation")
        nichtentfernen.Add("unit")
        nichtentfernen.Add("unit_translation")
        nichtentfernen.Add("user")
        nichtentfernen.Add("user_access_key")
        nichtentfernen.Add("user_config")
        nichtentfernen.Add("user_recovery")
        nichtentfernen.Add("version")
        nichtentfernen.Add("version_commit")
        nichtentfernen.Add("version_commit_data")
        nichtentfernen.Add("webhook")
        nichtentfernen.Add("webhook_event_log")

        ' The table names come from MySQLGetAllTablenames and replace the empty set created above.
        tables = MySQLGetAllTablenames()

        ' Example: for tables "product" and "my_extra" only "my_extra," is added, because
        ' "product" is in the list.
        For Each table As String In tables
            If Not nichtentfernen.Contains(table.ToLower) Then
                differences = differences & table & ","
            End If
        Next

        ' Trim the trailing comma if necessary
        If differences.EndsWith(",") Then
            differences = Microsoft.VisualBasic.Left(differences, differences.Length - 1)
        End If

        differences = differences.Trim

        ' An empty result means every table is known and the all-clear message is shown instead.
        If differences.Length > 0 Then
            Meldung = "Folgende Tabellen gibt es im Shopware Shop, die NICHT zur Standardtabelle gehören. " & vbNewLine
            Meldung &= "Prüfe, ob in diesen Datenbanktabellen nicht die ProductID, CategoryID oder ManufacturerID vorkommt!" & vbNewLine
            Meldung &= differences
        Else
            Meldung = "Es gibt keine Datenbanktabellen im Shop, die nicht auch im Standard enthalten sind - alles OK."

        End If

        ' Replaces the whole log instead of prepending, unlike the step buttons.
        TxtAblauf.Text = Meldung
    End Sub

    ''' <summary>
    ''' Empties the log; it also drops the separator condition, so the next step starts without hash
    ''' rows.
    ''' </summary>
    Private Sub CmdClear_Click(sender As Object, e As EventArgs) Handles CmdClear.Click
        TxtAblauf.Text = ""
    End Sub

    ''' <summary>
    ''' Lists manufacturers that no product references. The RIGHT OUTER JOIN keeps every
    ''' manufacturer, and a NULL product_number marks one without any joined product; the INNER JOIN
    ''' to the main-language translation supplies its name.
    ''' </summary>
    Private Sub CmdSchritt3_Click(sender As Object, e As EventArgs) Handles CmdSchritt3.Click
        ' HauptspracheID is loaded on first use only and reused afterwards.
        If HauptspracheID = "" Then
            HauptspracheID = FBGetProgrammParameter("HauptspracheID", FBProgramParameterType.STRING, "APPPARAMETER", Nothing).ToString
        End If

        Dim MySQLcommand As String
        MySQLcommand = " SELECT "
        MySQLcommand &= "   `product_manufacturer_translation`.`name`,"
        MySQLcommand &= " `product_manufacturer_translation`.`language_id`"
        MySQLcommand &= " FROM"
        MySQLcommand &= " `product`"
        MySQLcommand &= " RIGHT OUTER JOIN `product_manufacturer` ON (`product`.`product_manufacturer_id` = `product_manufacturer`.`id`)"
        MySQLcommand &= " INNER JOIN `product_manufacturer_translation` ON (`product_manufacturer`.`id` = `product_manufacturer_translation`.`product_manufacturer_id`)"
        MySQLcommand &= " WHERE"
        MySQLcommand &= " `product`.`product_number` IS NULL"
        MySQLcommand &= " AND  `product_manufacturer_translation`.language_id=unhex('" & MySqlHelper.EscapeString(HauptspracheID) & "');"

        ' Results are read from MySQLDataset under "product_manufacturer".
        MySQLFillDataset("product_manufacturer", 44, "", MySQLcommand, "")

        ' No table after the fill is reported as an error in the log.
        If IsNothing(MySQLDataset.Tables("product_manufacturer")) Then
            TxtAblauf.Text = "Fehler beim Versuch nicht zugewiesene Hersteller zu erkennen..." & vbNewLine & TxtAblauf.Text
            Exit Sub
        End If
        ' An empty result means every listed manufacturer has at least one product.
        If MySQLDataset.Tables("product_manufacturer").Rows.Count = 0 Then
            TxtAblauf.Text = "Alle erkannten Hersteller haben auch zugewiesene Artikel." & vbNewLine & vbNewLine & TxtAblauf.Text
            Exit Sub

        End If
        ' One name per line, newest output prepended to the log.
        Meldung = "Folgende Hersteller haben keinen einzigen Artikel zugewiesen:" & vbNewLine
        For Each SQLrow As DataRow In MySQLDataset.Tables("product_manufacturer").Rows

            Meldung &= SQLrow("name").ToString & vbNewLine
        Next
        Meldung &= "--------------------------------" & vbNewLine
        TxtAblauf.Text = Meldung & vbNewLine & TxtAblauf.Text
    End Sub

    ''' <summary>
    ''' Shows a help text with ready-made SQL queries in TxtHinweise, stretched over the form with a
    ''' 20 pixel offset and 60 pixels less than the form in width and height; a double-click hides
    ''' it again.
    ''' </summary>
    Private Sub CmdHinweise_Click(sender As Object, e As EventArgs) Handles CmdHinweise.Click
        Meldung = "Doppelclick zum Schließen!" & vbNewLine
        Meldung &= "SQL Befehl um alle Artikelnummern zu exportieren:" & vbNewLine
        Meldung &= "SELECT product_number FROM product;" & vbNewLine
        Meldung &= "---------------" & vbNewLine
        Meldung &= "SQL Befehl, um alle Artikelnummern und die zugehörigen Kategorie ID's zu exportieren:" & vbNewLine
        Meldung &= " SELECT " & vbNewLine
        Meldung &= " `product`.`product_number`," & vbNewLine
        Meldung &= " cast(mid(hex(`product_category`.`category_id`),23) as signed) as BPKatID" & vbNewLine
        Meldung &= " FROM" & vbNewLine
        Meldung &= " `product`" & vbNewLine
        Meldung &= " INNER JOIN `product_category` ON (`product`.`id` = `product_category`.`product_id`)" & vbNewLine
        Meldung &= " order by product_number" & vbNewLine
        Meldung &= "------------------------------" & vbNewLine
        Meldung &= "Hier findet sich ein Access Programm - damit kann man Daten so aufbereiten, dass Kategorien im büro+ übernommen werden können. (Beispielkunde Feb 2023 brauchte das)" & vbNewLine
        Meldung &= "H:\VB Programmierung\ShopConnectFlex6\ImportBestandskunden"
        TxtHinweise.Left = 20
        TxtHinweise.Top = 20
        TxtHinweise.Width = Me.Width - 60
        TxtHinweise.Height = Me.Height - 60
        TxtHinweise.Text = Meldung
        TxtHinweise.Visible = True
    End Sub

    ''' <summary>
    ''' Only hides the overlay; its text stays until the next click on the hints button.
    ''' </summary>
    Private Sub TxtHinweise_DoubleClick(sender As Object, e As EventArgs) Handles TxtHinweise.DoubleClick
        TxtHinweise.Visible = False
    End Sub

    ''' <summary>
    ''' Drops and recreates the stored procedure changeproductid(p_alteid, p_neueid). Its body, held
    ''' in MyB, switches foreign key checks off, moves every known product reference from the old to
    ''' the new ID, adds an update for each further table found with a product_id column, changes
    ''' product.id last and switches checks back on. The same body text goes into Txt_MysqlProzedur,
    ''' which CmdSchritt2 requires and ExportProduct expands into standalone statements.
    ''' </summary>
    Private Sub cmdProductStoredProcedure_Click(sender As Object, e As EventArgs) Handles cmdProductStoredProcedure.Click
        Dim Pri_Table As String
        Dim MyMySqlCommand As String
        Dim MyB As String
        ' The schema name comes from the program parameters; If(…, "") turns Nothing into an empty
        ' string before escaping.
        Dim MyMySqlDatabase As String = CStr(FBGetProgrammParameter("MySQLDATABASE", FBProgramParameterType.STRING, "APPPARAMETER", Nothing))
        Dim DiffProductIDTables As New HashSet(Of String)
        Dim FieldExists As Boolean

        'Gucken ob Feld cart in Tabelle cart existiert
        FieldExists = MySQLFieldExists("cart", "cart")


        ' Cleared at the start and filled again below with the new body.
        Txt_MysqlProzedur.Text = ""

        ' Finds every table in the configured schema that has a column named product_id.
        MyMySqlCommand = "SELECT TABLE_NAME FROM INFORMATION_SCHEMA.COLUMNS WHERE COLUMN_NAME = 'product_id' " &
                              " AND TABLE_SCHEMA = '" & MySqlHelper.EscapeString(If(MyMySqlDatabase, "")) & "';"
        MySQLFillDataset("AlleProduktID", 43, "", MyMySqlCommand, "")

        DiffProductIDTables.Clear()
        For Each MyDiffrow As DataRow In MySQLDataset.Tables("AlleProduktID").Rows

            Pri_Table = MyDiffrow("TABLE_NAME").ToString.ToLower

            ' Empty Case branches are tables the body already updates by name; any other table
            ' lands in DiffProductIDTables. A table moved into this list needs its own update line
            ' below, or its product_id is no longer changed.
            Select Case Pri_Table
                Case "product"
                Case "product_cross_selling_assigned_products"
                Case "product_translation"
                Case "product_visibility"
                Case "product_media"
                Case "product_cross_selling"
                Case "product_price"
                Case "product_property"
                Case "product_category"
                Case "product_search_keyword"
                Case "product_category_tree"
                Case "seo_url"
                Case "product_configurator_setting"
                Case "product_custom_field_set"
                Case "product_option"
                Case "product_review"
                Case "product_stream_mapping"
                Case "product_tag"
                Case "order_line_item"
                Case "customer_wishlist_product"
                Case "main_category"
                Case "swag_paypal_pos_sales_channel_inventory"
                Case "swag_paypal_pos_sales_channel_product"
                Case "swag_paypal_pos_sales_channel_run_log"
                Case Else
                    DiffProductIDTables.Add(MyDiffrow("TABLE_NAME").ToString.ToLower)
            End Select
        Next


        'Alte Prozedur löschen.
        If MySQLExistsStoredProcedure("changeproductid") Then
            MyMySqlCommand = "DROP PROCEDURE `changeproductid`;"
            MySQLExecuteSQLNonQuery(MyMySqlCommand, False)
        End If


        ' Both parameters are varchar(32): a binary(16) ID written as hex has exactly 32
        ' characters.
        MyMySqlCommand = " CREATE PROCEDURE changeproductid(" & vbNewLine
        MyMySqlCommand &= "     IN p_alteid varchar(32),          -- Erster Parameter (Input)" & vbNewLine
        MyMySqlCommand &= "     In p_neueid VARCHAR(32)    -- Zweiter Parameter (Input)" & vbNewLine
        MyMySqlCommand &= " )" & vbNewLine
        MyMySqlCommand &= " BEGIN" & vbNewLine
        ' The body runs only if a product with this hex ID exists; otherwise the ELSE branch
        ' returns a message and nothing is changed.
        MyMySqlCommand &= " If EXISTS (Select id FROM product WHERE hex(product.id)= p_alteid) Then" & vbNewLine
        MyMySqlCommand &= " " & vbNewLine
        ' Kept in its own string so the very same text can be shown in Txt_MysqlProzedur and
        ' expanded by ExportProduct.
        MyB = "  SET foreign_key_checks = 0;" & vbNewLine
        ' Columns of product itself that may hold the product ID in binary form.
        MyB &= "  update product set product.media=unhex(p_neueid) where product.media=unhex(p_alteid);" & vbNewLine
        MyB &= "  update product set product.prices=unhex(p_neueid) where product.prices=unhex(p_alteid);" & vbNewLine
        MyB &= "  update product set product.visibilities=unhex(p_neueid) where product.visibilities=unhex(p_alteid);" & vbNewLine
        MyB &= "  update product set product.properties=unhex(p_neueid) where product.properties=unhex(p_alteid);" & vbNewLine
        MyB &= "  update product set product.categories=unhex(p_neueid) where product.categories=unhex(p_alteid);" & vbNewLine
        MyB &= "  update product set product.translations=unhex(p_neueid) where product.translations=unhex(p_alteid);" & vbNewLine
        MyB &= "  update product set product.tags=unhex(p_neueid) where product.tags=unhex(p_alteid);" & vbNewLine
        MyB &= "  update product set product.crossSellings=unhex(p_neueid) where product.crossSellings=unhex(p_alteid);" & vbNewLine
        MyB &= "  update product set product.customFieldSets=unhex(p_neueid) where product.customFieldSets=unhex(p_alteid);" & vbNewLine
        MyB &= "  update product set product.customFieldSets=unhex(p_neueid) where product.customFieldSets=unhex(p_alteid);" & vbNewLine

        MyB &= "  update product set product.canonical_product_id=unhex(p_neueid) where product.canonical_product_id=unhex(p_alteid);" & vbNewLine

        ' Tables that reference the product through product_id, matching the named Case branches
        ' above.
        MyB &= "  update product_cross_selling_assigned_products set product_cross_selling_assigned_products.product_id=unhex(p_neueid) where product_cross_selling_assigned_products.product_id=unhex(p_alteid);" & vbNewLine
        MyB &= "  update product_translation set product_translation.product_id=unhex(p_neueid) where product_translation.product_id=unhex(p_alteid);" & vbNewLine
        MyB &= "  update product_visibility set product_visibility.product_id=unhex(p_neueid) where product_visibility.product_id=unhex(p_alteid);" & vbNewLine
        MyB &= "  update product_cross_selling set product_cross_selling.product_id=unhex(p_neueid) where product_cross_selling.product_id=unhex(p_alteid);" & vbNewLine
        MyB &= "  update product_price set product_price.product_id=unhex(p_neueid) where product_price.product_id=unhex(p_alteid);" & vbNewLine
        MyB &= "  update product_property set product_property.product_id=unhex(p_neueid) where product_property.product_id=unhex(p_alteid);" & vbNewLine
        MyB &= "  update product_media set product_media.product_id=unhex(p_neueid) where product_media.product_id=unhex(p_alteid);" & vbNewLine
        MyB &= "  update product_category set product_category.product_id=unhex(p_neueid) where product_category.product_id=unhex(p_alteid);" & vbNewLine
        MyB &= "  update product_search_keyword set product_search_keyword.product_id=unhex(p_neueid) where product_search_keyword.product_id=unhex(p_alteid);" & vbNewLine
        MyB &= "  update product_category_tree set product_category_tree.product_id=unhex(p_neueid) where product_category_tree.product_id=unhex(p_alteid);" & vbNewLine
        ' seo_url refers to the product through foreign_key rather than product_id.
        MyB &= "  update seo_url set seo_url.foreign_key=unhex(p_neueid) where seo_url.foreign_key=unhex(p_alteid);" & vbNewLine
        MyB &= "  update product_configurator_setting set product_configurator_setting.product_id=unhex(p_neueid) where product_configurator_setting.product_id=unhex(p_alteid);" & vbNewLine
        MyB &= "  update product_custom_field_set set product_custom_field_set.product_id=unhex(p_neueid) where product_custom_field_set.product_id=unhex(p_alteid);" & vbNewLine
        MyB &= "  update product_option set product_option.product_id=unhex(p_neueid) where product_option.product_id=unhex(p_alteid);" & vbNewLine
        MyB &= "  update product_review set product_review.product_id=unhex(p_neueid) where product_review.product_id=unhex(p_alteid);" & vbNewLine
        MyB &= "  update product_stream_mapping set product_stream_mapping.product_id=unhex(p_neueid) where product_stream_mapping.product_id=unhex(p_alteid);" & vbNewLine
        MyB &= "  update product_tag set product_tag.product_id=unhex(p_neueid) where product_tag.product_id=unhex(p_alteid);" & vbNewLine
        MyB &= "  update order_line_item set order_line_item.product_id=unhex(p_neueid) where order_line_item.product_id=unhex(p_alteid);" & vbNewLine
        MyB &= "  update customer_wishlist_product set customer_wishlist_product.product_id=unhex(p_neueid) where customer_wishlist_product.product_id=unhex(p_alteid);" & vbNewLine
        MyB &= "  update main_category set main_category.product_id=unhex(p_neueid) where main_category.product_id=unhex(p_alteid);" & vbNewLine
        MyB &= "  update swag_paypal_pos_sales_channel_inventory set swag_paypal_pos_sales_channel_inventory.product_id=unhex(p_neueid) where swag_paypal_pos_sales_channel_inventory.product_id=unhex(p_alteid);" & vbNewLine
        MyB &= "  update swag_paypal_pos_sales_channel_product set swag_paypal_pos_sales_channel_product.product_id=unhex(p_neueid) where swag_paypal_pos_sales_channel_product.product_id=unhex(p_alteid);" & vbNewLine
        MyB &= "  update swag_paypal_pos_sales_channel_run_log set swag_paypal_pos_sales_channel_run_log.product_id=unhex(p_neueid) where swag_paypal_pos_sales_channel_run_log.product_id=unhex(p_alteid);" & vbNewLine
        MyB &= "  update swag_migration_mapping set swag_migration_mapping.entity_uuid=unhex(p_neueid) where swag_migration_mapping.entity_uuid=unhex(p_alteid);" & vbNewLine
        ' Text columns are rewritten with Replace; the COLLATE clauses give the parameters
        ' utf8mb4_unicode_ci so MySQL does not reject the comparison as a mix of collations.
        MyB &= "  update cart set cart.rule_ids=Replace(rule_ids,p_alteid COLLATE utf8mb4_unicode_ci,p_neueid COLLATE utf8mb4_unicode_ci);" & vbNewLine
        MyB &= "  update log_entry set log_entry.context=Replace(context,p_alteid COLLATE utf8mb4_unicode_ci,p_neueid COLLATE utf8mb4_unicode_ci);" & vbNewLine
        MyB &= "  update mail_template_type set mail_template_type.template_data=Replace(template_data,p_alteid COLLATE utf8mb4_unicode_ci,p_neueid COLLATE utf8mb4_unicode_ci);" & vbNewLine
        MyB &= "  update seo_url set seo_url.path_info=Replace(path_info,p_alteid COLLATE utf8mb4_unicode_ci,p_neueid COLLATE utf8mb4_unicode_ci);" & vbNewLine
        MyB &= "  update order_line_item set order_line_item.payload=Replace(payload,p_alteid COLLATE utf8mb4_unicode_ci,p_neueid COLLATE utf8mb4_unicode_ci);" & vbNewLine
        MyB &= "  update product_stream set product_stream.api_filter=Replace(api_filter,p_alteid COLLATE utf8mb4_unicode_ci,p_neueid COLLATE utf8mb4_unicode_ci);" & vbNewLine
        MyB &= "  update cms_slot_translation set cms_slot_translation.config=Replace(config,p_alteid COLLATE utf8mb4_unicode_ci,p_neueid COLLATE utf8mb4_unicode_ci);" & vbNewLine

        ' parent_id is binary, so the Replace works on unhex values; rows with a NULL parent_id
        ' stay NULL.
        MyB &= "  Update product set product.parent_id=Replace(parent_id,unHEX(p_alteid),unhex(p_neueid));" & vbNewLine
        MyB &= "  update product set product.cheapest_price=Replace(cheapest_price,p_alteid COLLATE utf8mb4_unicode_ci,p_neueid COLLATE utf8mb4_unicode_ci);" & vbNewLine
        MyB &= "  update product set product.variant_listing_config=Replace(variant_listing_config,p_alteid COLLATE utf8mb4_unicode_ci,p_neueid COLLATE utf8mb4_unicode_ci);" & vbNewLine

        ' The cart.cart update is added only when that column exists, so a CALL does not fail on
        ' an unknown column.
        If FieldExists = True Then
            MyB &= "  update cart set cart.cart=Replace(cart,p_alteid COLLATE utf8mb4_unicode_ci,p_neueid COLLATE utf8mb4_unicode_ci);" & vbNewLine
        End If

        ' Extra tables are framed by "#" comment lines that ExportProduct removes by exact text
        ' match when it expands the body.
        If DiffProductIDTables.Count > 0 Then
            MyB &= "#" & vbNewLine
            MyB &= "#" & vbNewLine
            MyB &= "# In folgenden Tabellen wurde das Feld product_id noch gefunden, das bislang nicht geändert wird." & vbNewLine
            For Each ZeilenString As String In DiffProductIDTables
                MyB &= "  update " & ZeilenString & " set " & ZeilenString & ".product_id= unhex(p_neueid) where " & ZeilenString & ".product_id=unhex(p_alteid);" & vbNewLine
            Next
            MyB &= "#" & vbNewLine
            MyB &= "#" & vbNewLine
        End If
        ' product.id changes after every reference has been moved; ExportProduct matches this
        ' exact line text when removing the closing "#" lines, so its wording must stay in step
        ' with that Replace.
        MyB &= "  update product set product.id=unhex(p_neueid) where product.id=unhex(p_alteid);" & vbNewLine
        MyB &= "  SET foreign_key_checks = 1;" & vbNewLine

        ' Filled before the CREATE runs, so the text box holds the body even if creating the
        ' procedure fails below; CmdSchritt2 checks only that the box is not empty.
        Txt_MysqlProzedur.Text = MyB
        MyMySqlCommand &= MyB

        ' ELSE branch of the existence check.
        MyMySqlCommand &= " " & vbNewLine
        MyMySqlCommand &= "   ELSE" & vbNewLine
        MyMySqlCommand &= "         -- Optional: Wenn der Wert nicht existiert, tue nichts oder gib eine Meldung aus" & vbNewLine
        MyMySqlCommand &= "         SELECT 'Kein Eintrag gefunden';" & vbNewLine
        MyMySqlCommand &= "     END IF;" & vbNewLine
        MyMySqlCommand &= " END" & vbNewLine

        ' The whole CREATE PROCEDURE is sent as one command over MySQLVerbindung, so no DELIMITER
        ' statement is needed.
        Using MysqlCommand As New MySqlCommand(MyMySqlCommand, MySQLVerbindung)
            Try
                MysqlCommand.ExecuteNonQuery()
                ' Green marks a successfully created procedure, pink a failure whose message and
                ' full command text are logged.
                cmdProductStoredProcedure.BackColor = Color.LightGreen
            Catch ex As Exception
                Protokoll.WriteErrorEntry(ex.Message & vbNewLine & "Fehler beim Erstellen der StoredProductProcedure:" & vbNewLine & MyMySqlCommand)
                cmdProductStoredProcedure.BackColor = Color.LightPink
            End Try
        End Using

    End Sub

    ''' <summary>
    ''' Drops and recreates the stored procedure changecategoryid(p_alteid, p_neueid). After an
    ''' existence check it switches foreign key checks off, moves binary references with unhex, adds
    ''' bf_category_mapping and cart.cart updates only when they exist, rewrites hex text in text
    ''' columns with Replace, changes category.id last and switches checks back on.
    ''' </summary>
    Private Sub CmdCategoryStoredProcedure_Click(sender As Object, e As EventArgs) Handles CmdCategoryStoredProcedure.Click
        Dim MyMySqlCommand As String
        Dim ExistsBazCategorTable As Boolean
        Dim FieldExists As Boolean


        'Gucken ob die Tabelle bf_category_mapping existiert.
        ExistsBazCategorTable = MySQLExistsTable("bf_category_mapping")

        'Gucken ob Feld cart in Tabelle cart existiert
        FieldExists = MySQLFieldExists("cart", "cart")

        'Alte Prozedur löschen.
        If MySQLExistsStoredProcedure("changecategoryid") Then
            MyMySqlCommand = "DROP PROCEDURE `changecategoryid`;"
            MySQLExecuteSQLNonQuery(MyMySqlCommand, False)
        End If


        MyMySqlCommand = " CREATE PROCEDURE changecategoryid(" & vbNewLine
        MyMySqlCommand &= "   IN p_alteid varchar(32),          -- Erster Parameter (Input)" & vbNewLine
        MyMySqlCommand &= "     IN p_neueid VARCHAR(32)    -- Zweiter Parameter (Input)" & vbNewLine
        MyMySqlCommand &= " )" & vbNewLine
        MyMySqlCommand &= " BEGIN" & vbNewLine
        ' The body runs only if a category with this hex ID exists; otherwise the ELSE branch
        ' returns a message and nothing is changed.
        MyMySqlCommand &= " IF EXISTS (SELECT id FROM category WHERE hex(category.id)= p_alteid) THEN" & vbNewLine
        MyMySqlCommand &= "   SET foreign_key_checks = 0;" & vbNewLine
        ' Binary references to the category: parent and sibling links, tags, translations, product
        ' links and the three sales channel entry points.
        MyMySqlCommand &= "   update category set category.parent_id=unhex(p_neueid) where category.parent_id=unhex(p_alteid);" & vbNewLine
        MyMySqlCommand &= "   update category set category.after_category_id=unhex(p_neueid) where category.after_category_id=unhex(p_alteid);" & vbNewLine
        MyMySqlCommand &= "   update category_tag set category_tag.category_id=unhex(p_neueid) where category_tag.category_id=unhex(p_alteid);" & vbNewLine
        MyMySqlCommand &= "   update category_translation set category_translation.category_id=unhex(p_neueid) where category_translation.category_id=unhex(p_alteid);" & vbNewLine
        MyMySqlCommand &= "   update main_category set main_category.category_id=unhex(p_neueid) where main_category.category_id=unhex(p_alteid);" & vbNewLine
        MyMySqlCommand &= "   update product set product.categories=unhex(p_neueid) where product.categories=unhex(p_alteid);" & vbNewLine
        MyMySqlCommand &= "   update product_category set product_category.category_id=unhex(p_neueid) where product_category.category_id=unhex(p_alteid);" & vbNewLine
        MyMySqlCommand &= "   update product_category_tree set product_category_tree.category_id=unhex(p_neueid) where product_category_tree.category_id=unhex(p_alteid);" & vbNewLine
        MyMySqlCommand &= "   update sales_channel set sales_channel.navigation_category_id=unhex(p_neueid) where sales_channel.navigation_category_id=unhex(p_alteid);" & vbNewLine
        MyMySqlCommand &= "   update sales_channel set sales_channel.footer_category_id=unhex(p_neueid) where sales_channel.footer_category_id=unhex(p_alteid);" & vbNewLine
        MyMySqlCommand &= "   update sales_channel set sales_channel.service_category_id=unhex(p_neueid) where sales_channel.service_category_id=unhex(p_alteid);" & vbNewLine
        MyMySqlCommand &= "   update seo_url set seo_url.foreign_key=unhex(p_neueid) where seo_url.foreign_key=unhex(p_alteid);" & vbNewLine

        If ExistsBazCategorTable = True Then
            MyMySqlCommand &= "   update bf_category_mapping set bf_category_mapping.category_id=unhex(p_neueid) where bf_category_mapping.category_id=unhex(p_alteid);" & vbNewLine
            MyMySqlCommand &= "   update bf_category_mapping set bf_category_mapping.bf_category_id=unhex(p_neueid) where bf_category_mapping.bf_category_id=unhex(p_alteid);" & vbNewLine
        End If

        If FieldExists = True Then
            MyMySqlCommand &= "   update cart set cart.cart=Replace(cart,p_alteid,p_neueid);" & vbNewLine
        End If


        ' Text columns holding the hex ID, such as category.path and breadcrumb, are rewritten
        ' with Replace; unlike the product procedure these Replace calls carry no COLLATE clause.
        MyMySqlCommand &= "   update cart set cart.rule_ids=Replace(rule_ids,p_alteid,p_neueid);" & vbNewLine
        MyMySqlCommand &= "   update category set category.path=Replace(path,p_alteid,p_neueid);" & vbNewLine
        MyMySqlCommand &= "   update category_translation set category_translation.breadcrumb=Replace(breadcrumb,p_alteid,p_neueid);" & vbNewLine
        MyMySqlCommand &= "   update log_entry set log_entry.context=Replace(context,p_alteid,p_neueid);" & vbNewLine
        MyMySqlCommand &= "   update mail_template_type set mail_template_type.template_data=Replace(template_data,p_alteid,p_neueid);" & vbNewLine
        MyMySqlCommand &= "   update order_line_item set order_line_item.payload=Replace(payload,p_alteid,p_neueid);" & vbNewLine
        MyMySqlCommand &= "   update product set product.category_ids=Replace(category_ids,p_alteid,p_neueid);" & vbNewLine
        MyMySqlCommand &= "   update product set product.category_tree=Replace(category_tree,p_alteid,p_neueid);" & vbNewLine
        MyMySqlCommand &= "   update seo_url set seo_url.path_info=Replace(path_info,p_alteid,p_neueid);" & vbNewLine
        MyMySqlCommand &= "   update cms_slot_translation set cms_slot_translation.config=Replace(config,p_alteid,p_neueid);" & vbNewLine
        ' category.id changes last, after all references, the path and breadcrumb texts have been
        ' moved.
        MyMySqlCommand &= "   update category set category.id=unhex(p_neueid) where category.id=unhex(p_alteid);" & vbNewLine
        MyMySqlCommand &= "   SET foreign_key_checks = 1;" & vbNewLine
        MyMySqlCommand &= "  ELSE" & vbNewLine
        MyMySqlCommand &= "     -- Optional: Wenn der Wert nicht existiert, tue nichts oder gib eine Meldung aus" & vbNewLine
        MyMySqlCommand &= "     SELECT 'Kein Eintrag gefunden';" & vbNewLine
        MyMySqlCommand &= "  END IF;" & vbNewLine
        MyMySqlCommand &= " END" & vbNewLine

        ' The whole CREATE PROCEDURE is sent as one command over MySQLVerbindung, so no DELIMITER
        ' statement is needed.
        Using MysqlCommand As New MySqlCommand(MyMySqlCommand, MySQLVerbindung)
            Try
                MysqlCommand.ExecuteNonQuery()
                ' Green marks a successfully created procedure, pink a failure whose message and
                ' full command text are logged.
                CmdCategoryStoredProcedure.BackColor = Color.LightGreen
            Catch ex As Exception
                Protokoll.WriteErrorEntry(ex.Message & vbNewLine & "Fehler beim Erstellen der StoredCategoryProcedure:" & vbNewLine & MyMySqlCommand)
                CmdCategoryStoredProcedure.BackColor = Color.LightPink

            End Try
        End Using


    End Sub

End Class
