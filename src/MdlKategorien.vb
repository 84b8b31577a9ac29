''' <summary>
''' Checks the shop's category translations for missing or duplicate category numbers, and prepares
''' the local KATEGORIEN and KATEGORIEN_SPRACHE tables. The shop functions read the JSON key
''' Kategorienummer from category_translation.custom_fields. They read their results from the shared
''' MySQLDataset, which MySQLFillDataset fills under the table name passed to it. The table
''' functions create a table only when FBExistsTable reports it absent, and the field functions add
''' each column only when FBExistsField reports it missing. The field functions and
''' Kategorien_Sprachen_Aktualisieren write into KATEGORIEN and KATEGORIEN_SPRACHE, so those tables
''' must be created first.
''' </summary>
Module MdlKategorien
    ''' <summary>
    ''' Returns "hexid-name" entries for main-language translations that have no usable category
    ''' number, and logs them unless MitProtokollausgabe is False. If loading fails, it logs the
    ''' error and returns an empty list, so an empty result can mean either "none missing" or "query
    ''' failed".
    ''' </summary>
    Public Function Kategorien_KatNr_vorhanden_Check(Optional MitProtokollausgabe As Boolean = True) As List(Of String)
        Dim str_RückgabeFehlendeKatNummern As New List(Of String)
        Dim Abfrage As String = ""
        Dim TXT As String = ""

        ' HauptspracheID is shared and loaded from the program parameters only while it is empty,
        ' so later calls reuse the cached value.
        If HauptspracheID = "" Then
            HauptspracheID = FBGetProgrammParameter("HauptspracheID", FBProgramParameterType.STRING, "APPPARAMETER", Nothing).ToString
        End If

        ' JSON_EXTRACT yields NULL when the key is absent, so custom_fields '{}' is reported, and
        ' the =0 test also catches an explicit 0. The IDs are binary, hence hex() for output and
        ' unHEX() for the language filter.
        Abfrage = "Select hex(category_id) as id,category_translation.name from category_translation WHERE language_id=unHEX('" & HauptspracheID & "') AND  " &
                         " (JSON_EXTRACT(category_translation.custom_fields,'$.Kategorienummer') IS NULL OR JSON_EXTRACT(category_translation.custom_fields,'$.Kategorienummer')=0);"

        ' A missing "category_translation" table in MySQLDataset afterwards is the only failure
        ' signal the code tests.
        MySQLFillDataset("category_translation", 47, "", Abfrage, "")
        If IsNothing(MySQLDataset.Tables("category_translation")) Then
            TXT = "Es gab einen Fehler beim Versuch die Kategorieübersetzungen aus dem Shop zu laden: " & vbCrLf
            TXT += Abfrage

        Else
            For Each myData As DataRow In MySQLDataset.Tables("category_translation").Rows
                ' The log text separates ID and name with " - ", but the returned entries use a
                ' bare "-", e.g. "0A1B - Schuhe" in the log versus "0A1B-Schuhe" in the list.
                TXT += StringNOTDBNull(myData.Item("id"), "") & " - " & StringNOTDBNull(myData.Item("name"), "") & vbCrLf
                str_RückgabeFehlendeKatNummern.Add(StringNOTDBNull(myData.Item("id"), "") & "-" & StringNOTDBNull(myData.Item("name"), ""))
            Next

            'alles als Fehler melden
            If TXT <> "" And MitProtokollausgabe = True Then
                ' Logged only when at least one row was found and logging was requested; the list
                ' is returned either way.
                Protokoll.WriteErrorEntry("Fehlende Kategorienummern entdeckt bei diesen Kategorien: " & vbCrLf & TXT)
            End If
            Return str_RückgabeFehlendeKatNummern

        End If
        ' Reached only through the load-error branch, so this logs the error text together with
        ' the failed query.
        Protokoll.WriteErrorEntry(TXT)
        Return str_RückgabeFehlendeKatNummern

    End Function


    ''' <summary>
    ''' Returns one "number,name1+name2" entry per duplicated number. An empty list means no
    ''' duplicates, and a load error returns the single sentinel entry "999999,FEHLER - SIEHE
    ''' PROTOKOLL" so callers can tell the cases apart.
    ''' </summary>
    Public Function Kategorien_Doppelte_KatNr() As List(Of String)
        '999999,FEHLER - SIEHE PROTOKOLL
        Dim RückgabeString As New List(Of String)

        Dim Abfrage As String = ""
        Abfrage = "SELECT "
        ' The grouping key joins the hex language ID and the number, so the same number in two
        ' different languages is not counted as a duplicate. Example: two rows in one language
        ' with number 5 give the key "<hex> - 5" with anz 2.
        Abfrage += " CONCAT(HEX(language_id), ' - ', JSON_EXTRACT(custom_fields, '$.Kategorienummer')) AS KategorienummerKombi,language_id, JSON_EXTRACT(custom_fields, '$.Kategorienummer') AS Kategorienummer  ,  "
        Abfrage += " category_translation.name, "
        Abfrage += " COUNT(*) AS anz "
        Abfrage += " FROM "
        Abfrage += " category_translation "
        Abfrage += " WHERE "
        ' CONCAT returns NULL when JSON_EXTRACT is NULL, so translations without a number are
        ' excluded here.
        Abfrage += " CONCAT(HEX(language_id), ' - ', JSON_EXTRACT(custom_fields, '$.Kategorienummer')) IS NOT NULL "
        Abfrage += " GROUP BY "
        Abfrage += " CONCAT(HEX(language_id), ' - ', JSON_EXTRACT(custom_fields, '$.Kategorienummer')) "
        Abfrage += " HAVING "
        Abfrage += " COUNT(*) > 1;"

        MySQLFillDataset("category_translation", 47, "", Abfrage, "")
        If IsNothing(MySQLDataset.Tables("category_translation")) Then
            Protokoll.WriteErrorEntry("Es gab einen Fehler beim Versuch doppelte Kategorienummern in der Tabelle category_translation zu erkennen." & vbCrLf & Abfrage)

        Else
            ' Zero grouped rows means every number is unique per language, which is logged at
            ' level 10.
            If MySQLDataset.Tables("category_translation").Rows.Count = 0 Then
                'alles in Ordnung - keine doppleten Kategorienummern!
                Protokoll.WriteEntry("Es wurden keine Fehler bei den Kategorienummern im Zusatzfeld im Shop entdeckt - alles in Ordnung.", 10)
            Else
                Protokoll.WriteErrorEntry("Es wurden Fehler gefunden bei Kategorienummern im Zusatzfeld des Shops. Es gibt die identische Kategorienummer bei folgenden Kategorien - das darf nicht sein!")
                For Each myData As DataRow In MySQLDataset.Tables("category_translation").Rows
                    Dim NeuerStringeintrag As String
                    Dim Namenreihe As String = ""
                    ' The grouped row shows only one name, so a second query collects every name
                    ' for that number. The language hex is recovered by splitting the combined key
                    ' at " - " and taking the first part.
                    Abfrage = "Select NAME,category_id from category_translation where JSON_EXTRACT(custom_fields, '$.Kategorienummer')=" & myData.Item("Kategorienummer").ToString & " and language_id=unHEX('" & Split(myData.Item("KategorienummerKombi").ToString, " - ")(0) & "');"
                    ' Each duplicate group refills the same "Namenreihe" table. The names are
                    ' joined with "+" and the trailing "+" is removed, e.g. "Schuhe+Stiefel+"
                    ' becomes "Schuhe+Stiefel" and the entry "5,Schuhe+Stiefel".
                    MySQLFillDataset("Namenreihe", 944, "", Abfrage, "")
                    For Each Dat As DataRow In MySQLDataset.Tables("Namenreihe").Rows
                        Namenreihe += Dat.Item("NAME").ToString & "+"
                    Next
                    If Namenreihe.EndsWith("+") Then
                        Namenreihe = Left(Namenreihe, Namenreihe.Length - 1)
                    End If
                    NeuerStringeintrag = StringNOTDBNull(myData.Item("Kategorienummer"), "") & "," & Namenreihe
                    RückgabeString.Add(NeuerStringeintrag)
                    Protokoll.WriteEntry(NeuerStringeintrag, 999)
                Next
            End If

            Return RückgabeString

        End If

        ' Only the error branch reaches this point, so the list holds just the sentinel entry.
        RückgabeString.Clear()
        RückgabeString.Add("999999,FEHLER - SIEHE PROTOKOLL")
        Return RückgabeString
    End Function

    ''' <summary>
    ''' Creates KATEGORIEN only if it does not exist, so repeated calls are harmless. It returns
    ''' False only when the creation itself fails.
    ''' </summary>
    Public Function Kategorien_Tabelle_Erstellen() As Boolean

        If FBExistsTable("KATEGORIEN", Nothing) = False Then
            'Haupttabelle anlegen
            If FBCreateTable("KATEGORIEN", "KATID", "ID", Nothing) = False Then
                Protokoll.WriteErrorEntry("Es gab einen Fehler beim Versuch die Tabelle KATEGORIEN in der eigenen Datenbank anzulegen. Bitte kontaktieren Sie Allerex!")
                Return False
            End If
        End If
        Return True
    End Function
    ''' <summary>
    ''' Same pattern as Kategorien_Tabelle_Erstellen, applied to the language table
    ''' KATEGORIEN_SPRACHE.
    ''' </summary>
    Public Function Kategorien_Sprache_Tabelle_Erstellen() As Boolean

        If FBExistsTable("KATEGORIEN_SPRACHE", Nothing) = False Then
            'Haupttabelle anlegen
            If FBCreateTable("KATEGORIEN_SPRACHE", "KATSPRACHID", "ID", Nothing) = False Then
                Protokoll.WriteErrorEntry("Es gab einen Fehler beim Versuch die Tabelle KATEGORIEN_SPRACHE in der eigenen Datenbank anzulegen. Bitte kontaktieren Sie Allerex!")
                Return False
            End If
        End If
        Return True
    End Function

    ''' <summary>
    ''' Each column is added only when missing, so the function can run on every start. The results
    ''' of FBCreateTableField and of the trigger statement do not change the return value, which is
    ''' always True.
    ''' </summary>
    Public Function Kategorien_Felder_Erstellen() As Boolean
        If FBExistsField("KATEGORIEN", "NR", Nothing, True) = False Then
            Call FBCreateTableField("KATEGORIEN", "NR", FBFeldtypen.INTEGER, False, 0, False, Nothing)
        End If
        If FBExistsField("KATEGORIEN", "PARENTNR", Nothing, True) = False Then
            Call FBCreateTableField("KATEGORIEN", "PARENTNR", FBFeldtypen.INTEGER, False, 0, False, Nothing)
        End If
        If FBExistsField("KATEGORIEN", "POSITION", Nothing, True) = False Then
            Call FBCreateTableField("KATEGORIEN", "POSITION", FBFeldtypen.INTEGER, True, 0, False, Nothing)
        End If
        If FBExistsField("KATEGORIEN", "BEZ", Nothing, True) = False Then
            Call FBCreateTableField("KATEGORIEN", "BEZ", FBFeldtypen.TEXT, True, 255, False, Nothing)
        End If
        If FBExistsField("KATEGORIEN", "BILD1", Nothing, True) = False Then
            Call FBCreateTableField("KATEGORIEN", "BILD1", FBFeldtypen.TEXT, True, 255, False, Nothing)
        End If
        If FBExistsField("KATEGORIEN", "VISIBLE", Nothing, True) = False Then
            Call FBCreateTableField("KATEGORIEN", "VISIBLE", FBFeldtypen.SMALLINT, True, 0, False, Nothing)
        End If
        If FBExistsField("KATEGORIEN", "CHANGETIME", Nothing, True) = False Then
            Call FBCreateTableField("KATEGORIEN", "CHANGETIME", FBFeldtypen.TIMESTAMP, False, 0, False, Nothing)
        End If
        If FBExistsTRIGGER("KATEGORIEN", "TGKAT_CHANGETIME", Nothing) = False Then
            ' The trigger stamps CHANGETIME on every insert and update, so the application never
            ' has to set that column itself.
            Dim SQLString As String = "CREATE TRIGGER TGKAT_CHANGETIME FOR KATEGORIEN " &
            " ACTIVE BEFORE INSERT OR UPDATE POSITION 0 " &
            " AS BEGIN " & vbCrLf &
            " new.changetime = current_timestamp;" & vbCrLf &
            "  END;"
            Dim ErrorMeldung As String = ""
            FBExecuteSQLNonQuery(SQLString, Nothing, ErrorMeldung)
        End If
        Return True
    End Function
    ''' <summary>
    ''' Same idempotent pattern for the language table: one row per field name and language, with
    ''' the value held in the FELDWERT memo column.
    ''' </summary>
    Public Function Kategorien_Sprachen_Felder_Erstellen() As Boolean
        If FBExistsField("KATEGORIEN_SPRACHE", "NR", Nothing, True) = False Then
            Call FBCreateTableField("KATEGORIEN_SPRACHE", "NR", FBFeldtypen.INTEGER, False, 0, False, Nothing)
        End If
        If FBExistsField("KATEGORIEN_SPRACHE", "FELDNAME", Nothing, True) = False Then
            Call FBCreateTableField("KATEGORIEN_SPRACHE", "FELDNAME", FBFeldtypen.TEXT, False, 255, False, Nothing)
        End If
        If FBExistsField("KATEGORIEN_SPRACHE", "FELDBESCHREIBUNG", Nothing, True) = False Then
            Call FBCreateTableField("KATEGORIEN_SPRACHE", "FELDBESCHREIBUNG", FBFeldtypen.TEXT, False, 255, False, Nothing)
        End If
        If FBExistsField("KATEGORIEN_SPRACHE", "FELDTYP", Nothing, True) = False Then
            Call FBCreateTableField("KATEGORIEN_SPRACHE", "FELDTYP", FBFeldtypen.TEXT, False, 32, False, Nothing)
        End If
        If FBExistsField("KATEGORIEN_SPRACHE", "FELDWERT", Nothing, True) = False Then
            Call FBCreateTableField("KATEGORIEN_SPRACHE", "FELDWERT", FBFeldtypen.MEMO, False, 0, False, Nothing)
        End If
        If FBExistsField("KATEGORIEN_SPRACHE", "SPRACHE", Nothing, True) = False Then
            Call FBCreateTableField("KATEGORIEN_SPRACHE", "SPRACHE", FBFeldtypen.TEXT, False, 32, False, Nothing)
        End If
        If FBExistsField("KATEGORIEN_SPRACHE", "CHANGETIME", Nothing, True) = False Then
            Call FBCreateTableField("KATEGORIEN_SPRACHE", "CHANGETIME", FBFeldtypen.TIMESTAMP, False, 0, False, Nothing)
        End If

        If FBExistsTRIGGER("KATEGORIEN_SPRACHE", "TGKATS_CHANGETIME", Nothing) = False Then
            Dim SQLString As String = "CREATE TRIGGER TGKATS_CHANGETIME FOR KATEGORIEN_SPRACHE " &
            " ACTIVE BEFORE INSERT OR UPDATE POSITION 0 " &
            " AS BEGIN " & vbCrLf &
            " new.changetime = current_timestamp;" & vbCrLf &
            "  END;"
            Dim ErrorMeldung As String = ""
            FBExecuteSQLNonQuery(SQLString, Nothing, ErrorMeldung)
        End If
        Return True
    End Function

    ''' <summary>
    ''' Ensures that KATEGORIEN_SPRACHE holds one row per shop language and per listed text or memo
    ''' field. Existence is tested by field name and language only, and KatNr is written only into
    ''' newly inserted rows. It returns False only when the column list of category_translation
    ''' cannot be read.
    ''' </summary>
    Public Function Kategorien_Sprachen_Aktualisieren(KatNr As Integer) As Boolean
        'die Texte in die Lokalen SPrachtabellen aktualisieren
        Dim SQLString As String
        Dim KatShopDB As String
        Dim Abfrage As String
        Dim TXT As String

        Dim SprachenColl As New List(Of String) 'Auflistung der Shopsprachen

        Dim myRow As DataRow ' Datenbankzeile holen

        'HashTable mit den Spaltennamen und entsprechenden Textwerten
        Dim ColNameTextRecord As New Hashtable

        Dim ColNameMemoRecord As New Hashtable


        Dim Anz As Long
        Debug.Print("Sprachen zusammensuchen")

        'Sprache bestimmen
        SQLString = "Select "
        SQLString += " Hex(`language`.`id`) As id, `language`.`name`, `locale`.`code` FROM"
        SQLString += " `language`"
        SQLString += " INNER Join `locale` ON (`language`.`locale_id` = `locale`.`id`)"
        ' Languages whose name contains '!' are left out of the language list.
        SQLString += "  where instr(`language`.`name`,'!')=0;"
        Protokoll.WriteEntryProcedure("Shopsprachen zusammensuchen: " & SQLString, 10)
        Call MySQLFillDataset("LANGUAGE", 11, "", SQLString, "")

        'Alle Felder der CATEGORY_TRANSLATION-Tabelle einlesen
        '--------------------------------------------------------------
        If MySQLFillDataset("ALLEFELDER", 300, "", "Show columns from category_translation", "") = False Then
            Meldung = "Konnte keine Feldliste für Tabelle: category_translation einlesen. Bitte prüfen Sie das Protokoll."
            Protokoll.WriteEntry(Meldung, 999)
            MessageBox.Show(Meldung)
            Return False
        End If
        '-------------------------------------------------
        'Tabellen und Textfeldbelegung vorbereiten
        SprachenColl.Clear()

        '-------------------------------------------------------------------------
        'Alle Sprachen aufsammeln 
        For Each myRow In MySQLDataset.Tables("LANGUAGE").Rows
            ' The hex language ID becomes the SPRACHE value written into KATEGORIEN_SPRACHE.
            SprachenColl.Add(StringNOTDBNull(myRow.Item("ID"), "")) 'ID
        Next

        ColNameTextRecord.Clear()
        ' The key is the field name stored in FELDNAME and the value is the German label stored in
        ' FELDBESCHREIBUNG. Hashtable enumeration order is not defined, so rows may be inserted in
        ' any order.
        ColNameTextRecord.Add("KEYWORDS", "SCHLÜSSELWÖRTER")
        ColNameTextRecord.Add("LINK_TYPE", "LINKTYP")
        ColNameTextRecord.Add("META_DESCRIPTION", "META-BESCHREIBUNG")
        ColNameTextRecord.Add("META_TITLE", "META-TITEL")
        ColNameTextRecord.Add("NAME", "NAME")


        ColNameMemoRecord.Clear()
        ColNameMemoRecord.Add("DESCRIPTION", "BESCHREIBUNG")
        ColNameMemoRecord.Add("EXTERNAL_LINK", "LINKZIEL")

        'Für jede Sprache alle Textfelder anlegen
        For Each myRow In MySQLDataset.Tables("ALLEFELDER").Rows
            ' The loop body does not read myRow, so the same checks repeat once per column of
            ' category_translation. The existence check keeps those repeats from inserting
            ' duplicates.
            For Each KatShopDB In SprachenColl
                'Alle Textfelder abarbeiten und checken, ob der Datensatz vorhanden ist
                For Each myTextfeld As DictionaryEntry In ColNameTextRecord
                    'ist dieser Datensatz - Textfeld und Sprache-  schon vorhanden ?
                    Abfrage = "Select ID from KATEGORIEN_SPRACHE where KATEGORIEN_SPRACHE.Feldname='" & myTextfeld.Key.ToString & "' and KATEGORIEN_SPRACHE.Sprache='" & KatShopDB & "';"
                    ' FBGetLongVALUE returns the found ID, and 0 is taken to mean that no row
                    ' exists for this field and language.
                    Anz = FBGetLongVALUE(Abfrage, Nothing)
                    If Anz = 0 Then
                        'Datensatz noch nicht vorhanden - anlegen
                        'Neuen Datensatz anlegen mit Textfeld und Wert in dieser Sprache
                        SQLString = "insert into KATEGORIEN_SPRACHE (NR,FELDNAME,FELDTYP,SPRACHE,FELDBESCHREIBUNG) " &
                      "values (" & KatNr.ToString & ",'" & myTextfeld.Key.ToString & "','STRING','" & KatShopDB & "','" & myTextfeld.Value.ToString & "');"
                        TXT = ""
                        FBExecuteSQLNonQuery(SQLString, Nothing, TXT)
                    End If
                Next

                'Alle Memofelder abarbeiten und checken, ob der Datensatz vorhanden ist - es sind nur Feldbeschreibungen(eine Zeile)
                For Each myMemofeld As DictionaryEntry In ColNameMemoRecord
                    Abfrage = "Select ID from KATEGORIEN_SPRACHE where KATEGORIEN_SPRACHE.Feldname='" & myMemofeld.Key.ToString & "' and KATEGORIEN_SPRACHE.Sprache='" & KatShopDB & "';"
                    'ist dieses Memoeld - Textfeld und Sprache-  schon vorhanden ?
                    Anz = FBGetLongVALUE(Abfrage, Nothing)
                    If Anz = 0 Then
                        'noch nicht vorhanden
                        'Neuen Datensatz anlegen mit Textfeld und Wert in dieser Sprache
                        SQLString = "insert into KATEGORIEN_SPRACHE (NR,FELDNAME,FELDTYP,SPRACHE,FELDBESCHREIBUNG) " &
                      "values (" & KatNr.ToString & ",'" & myMemofeld.Key.ToString & "','STRING','" & KatShopDB & "','" & myMemofeld.Value.ToString & "');"
                        TXT = ""
                        FBExecuteSQLNonQuery(SQLString, Nothing, TXT)
                    End If

                Next

            Next
        Next

        ' Returns True once the column list was read, whatever the individual inserts reported in
        ' TXT.
        Return True 'alles ok

    End Function

End Module
