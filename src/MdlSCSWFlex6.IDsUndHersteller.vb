' Maps back-office manufacturer records to Shopware 6 manufacturer records. GenerateIDfromBPID
' turns a table kind and a numeric record ID into a lowercase string ID. Herstellerabgleich uses
' that ID as the primary key in product_manufacturer. It reads the manufacturer's address and
' billing address and evaluates the configured field assignments from the Feldzuweisungen table.
' It then inserts or updates the manufacturer, writes each shop language's translation and custom
' fields, queues the picture and sets the timestamps. Module-level state is shared:
' HerstellerBereitsBearbeitetList caches finished manufacturers within a run, while LL_FXWert and
' the BPAdressen and BPAnschriften cursors are overwritten on each call.
Partial Module MdlSCSWFlex6


    ''' <summary>
    ''' Builds an ID from three parts: the prefix, a three-character table code and the record ID
    ''' padded to ten digits, all lowercased. For example, prefix "ab" with HERSTELLER and BPID 42
    ''' gives "ab0030000000042". The paired table kinds (ARTIKEL and ARTIKEL2, ARTIKELKATEGORIEN and
    ''' ARTIKELKATEGORIEN2) share a code, so the same BPID in either kind yields the same ID.
    ''' Herstellerabgleich feeds the result to MySQL unhex(), so it only forms a valid hex literal
    ''' when the prefix is made of hex digits.
    ''' </summary>
    Public Function GenerateIDfromBPID(ByVal BPTabelle As mdlBPNext.BPTabellenname_Auswahl, ByVal BPID As Long, ByVal PräfixID As String, Optional ByVal Bildnummer As Integer = 1) As String
        Dim TabellenNr As String
        Select Case BPTabelle
            Case mdlBPNext.BPTabellenname_Auswahl.ARTIKEL
                TabellenNr = "001"
            Case mdlBPNext.BPTabellenname_Auswahl.ARTIKEL2
                TabellenNr = "001"
            Case mdlBPNext.BPTabellenname_Auswahl.ARTIKELKATEGORIEN
                TabellenNr = "002"
            Case mdlBPNext.BPTabellenname_Auswahl.ARTIKELKATEGORIEN2
                TabellenNr = "002"
            Case mdlBPNext.BPTabellenname_Auswahl.HERSTELLER
                TabellenNr = "003"
            Case mdlBPNext.BPTabellenname_Auswahl.ARTIKELKATEGORIENBILD
                TabellenNr = "010"
            Case mdlBPNext.BPTabellenname_Auswahl.HERSTELLERBILD
                TabellenNr = "011"
            Case mdlBPNext.BPTabellenname_Auswahl.ARTIKELZUSAETZE
                TabellenNr = "012"
            Case mdlBPNext.BPTabellenname_Auswahl.VORGANGARCHIV
                TabellenNr = "013"
            Case mdlBPNext.BPTabellenname_Auswahl.ARTIKELBILD
                ' Picture IDs encode the picture number in the code: Bildnummer 3 gives "103". The
                ' code stays three characters only while Bildnummer is between 0 and 899.
                TabellenNr = (100 + Bildnummer).ToString
            Case Else
                ' Any table kind not listed falls back to code "000", so IDs from such tables can
                ' only be told apart by their BPID.
                TabellenNr = "000"
        End Select
        ' The D10 format pads to at least ten digits but never truncates, so a BPID with more than
        ' ten digits lengthens the ID.
        Dim ReturnStr As String = $"{PräfixID}{TabellenNr}{BPID:D10}".ToLower
        Return ReturnStr
    End Function

    ''' <summary>
    ''' Returns the manufacturer's shop ID on success or "!" after logging an error, so callers must
    ''' compare the result with "!". A manufacturer that has already succeeded in this run is
    ''' answered from the cache without touching the database again.
    ''' </summary>
    Public Function Herstellerabgleich(ByVal BPHstAdrNr As String) As String
        Dim SCHersteller_ID, SWHersteller_ID As String
        Dim strSQl As String
        Dim TranskriptionsListe As HashSet(Of String)
        Dim Listensatz As String
        Dim TransDataRow As DataRow

        Dim FX_FeldWert As String

        ' The cache is filled only at the end of a successful run, so a manufacturer that failed
        ' earlier is processed again on its next call.
        If HerstellerBereitsBearbeitetList.Contains(BPHstAdrNr) Then
            Protokoll.WriteEntry($"In diesem Artikeldurchlauf wurde der Hersteller mit der Nummer: {BPHstAdrNr} bereits einmal geprüft - hier wird übersprungen.", 10)
            Return HerstellerBereitsBearbeitetList.Item(BPHstAdrNr).ToString
        End If

        strSQl = ""
        TranskriptionsListe = New HashSet(Of String)

        Dim ErrorString As String = ""

        Dim BPHst_ID As Long
        Dim BPHstReAnschriftNr As Integer

        Dim Felderliste As New HashSet(Of String)

        Dim IstDerDatensatzNeu As Boolean

        Dim HerstellerEinfugenList As New SortedDictionary(Of String, Object)

        Dim FelderlisteTabellen As New HashSet(Of String)

        Dim ListensatzHST As String
        Dim FelderArrHST() As String

        Dim Hersteller_Bild_File As String
        Dim BildDaten As MdlMediaQueue.MediaQueueInsertStrukt

        Dim Bilder_Hersteller_Im_Backend_Pflegen As Boolean

        ' When pictures are maintained in the shop backend, picture and picture-meta assignments
        ' are evaluated but their values are dropped further down.
        Bilder_Hersteller_Im_Backend_Pflegen = FBHashGetProgrammParameter("Bilder_Hersteller_Im_Backend_Pflegen", FBProgramParameterType.BOOLEAN)

        Dim ZustellungenHST_Charset_Translate As New SortedDictionary(Of String, Object)
        Dim ZustellungenHST_Charset_Translate_CustomFields As New Hashtable

        Dim Neues_Customfield_Format As ChilkatJSonObjectFeldNameInhaltStrukt

        Dim ID_Sorter As New Chilkat.JsonObject
        Dim Loopindex As Integer
        Dim keyName As String

        Dim keyinhalt As String
        Dim JSON_String As String
        ' These fixed default timestamps are passed on unchanged at the end unless a created_at or
        ' updated_at assignment overrides them.
        Dim BPHstChangeZeit As DateTime = CDate("01.01.1923 01:02:03")
        Dim BPHstChangeZeitCompare As DateTime = CDate("01.01.1923 01:02:03")


        Dim ShopSprachID As String

        ' An active range would limit GotoKey to that range, so it is cancelled first to search
        ' the whole address table.
        If BPAdressen.IsRanged Then BPAdressen.CancelRange()

        BPAdressen.First
        BPAdressen.Indices("Nr").Select()

        ' Field values set between SetKey and GotoKey form the search key for the selected index
        ' "Nr".
        BPAdressen.SetKey()

        BPAdressen.Fields("AdrNr").AsString = BPHstAdrNr

        If BPAdressen.GotoKey = False Then

            ErrorString = $"Der Hersteller mit der Adressnummer {BPHstAdrNr} wurde nicht gefunden."
            GoTo ErrorHandler
        End If

        ' The billing address number read here is the second half of the key used to look up the
        ' address record below.
        BPHstReAnschriftNr = IntegerNotDBNull(BPAdressen.Fields("ReAnsNr").Value, 0)
        BPHst_ID = LongNotDBNull(BPAdressen.Fields("ID").Value, 0)

        Protokoll.WriteEntry($"Hersteller - Rechnungsanschriftnummer: {BPHstReAnschriftNr.ToString}", 10)
        Protokoll.WriteEntry($"Hersteller - ID: {BPHst_ID.ToString}", 10)

        If BPAnschriften.IsRanged Then BPAnschriften.CancelRange()

        BPAnschriften.First
        BPAnschriften.Indices("AdrNrAnsNr").Select()

        BPAnschriften.SetKey()

        BPAnschriften.Fields("AdrNr").AsString = BPHstAdrNr
        BPAnschriften.Fields("AnsNr").AsInteger = BPHstReAnschriftNr

        If BPAnschriften.GotoKey = False Then
            ErrorString = $"Zur Herstelleradresse {BPHstAdrNr} wurde keine Anschrift gefunden - die Daten können nicht übermittelt werden."
            ErrorString = ErrorString & vbNewLine
            ErrorString = ErrorString & $"Korrigieren Sie die Herstelleradresse so dass diese gültig ist"

            GoTo ErrorHandler
        End If

        ' Only active, visible, upload-direction assignments with a non-empty formula are loaded,
        ' ordered by field name. The two datasets are read by the main loop and the per-language
        ' loop further down.
        strSQl = "Select * from Feldzuweisungen where (zielTabelle='product_manufacturer') and char_length(FELDZUWEISUNG)>0 and UPPER(INAKTIV)<>'TRUE' and UPORDOWN='UP' and invisible=0 Order by Feldname;"
        FBFillDataset("Feldzuweisungen_manufacturer", 17, "", strSQl, "", Nothing, Nothing)

        strSQl = "Select * from Feldzuweisungen where (zielTabelle='product_manufacturer_translation') and char_length(FELDZUWEISUNG)>0 and UPPER(INAKTIV)<>'TRUE' and UPORDOWN='UP' and invisible=0 Order by Feldname;"
        FBFillDataset("Feldzuweisungen_manufacturertrans", 18, "", strSQl, "", Nothing, Nothing)

        TranskriptionsListe.Clear()
        TranskriptionsListe.Add("product_manufacturer")
        TranskriptionsListe.Add("product_manufacturer_translation")


        Felderliste.Clear()


        ' Collects the variables that the assignment formulas of both target tables reference.
        ' Each entry has the form TABLE.FIELD:Type.
        Felderliste = GetBenötigteZuweisungsVariablen(TranskriptionsListe, Nothing, "HERSTELLER", "", True, Nothing)

        ListensatzHST = String.Join(",", Felderliste)
        ' ID and ADRNR are prepended so that they are always loaded, even when no formula
        ' references them.
        ListensatzHST = "ADRESSEN.ID:Integer,ADRESSEN.ADRNR:String," & ListensatzHST

        Dim BPVariablenListeHERST_Adressen As String = ""
        Dim BPVariablenListeHERST_Anschriften As String = ""

        ' Entries are split by table prefix. Entries of any other table are silently ignored,
        ' because only the ADRESSEN and ANSCHRIFTEN_RE sources are loaded here.
        FelderArrHST = ListensatzHST.Split(",")
        For Feldindex = 0 To FelderArrHST.Length - 1
            If FelderArrHST(Feldindex).ToString.StartsWith("ADRESSEN") Then
                BPVariablenListeHERST_Adressen &= FelderArrHST(Feldindex) & ","
            ElseIf FelderArrHST(Feldindex).ToString.StartsWith("ANSCHRIFTEN_RE") Then
                BPVariablenListeHERST_Anschriften &= FelderArrHST(Feldindex) & ","
            End If
        Next

        ' Removes the trailing comma left by the loop. A list with no matching entries stays empty
        ' and is still handed to the loader.
        If BPVariablenListeHERST_Adressen.EndsWith(",") Then BPVariablenListeHERST_Adressen = Left(BPVariablenListeHERST_Adressen, BPVariablenListeHERST_Adressen.Length - 1)
        If BPVariablenListeHERST_Anschriften.EndsWith(",") Then BPVariablenListeHERST_Anschriften = Left(BPVariablenListeHERST_Anschriften, BPVariablenListeHERST_Anschriften.Length - 1)

        FelderlisteTabellen.Clear()
        FelderlisteTabellen.Add(BPVariablenListeHERST_Adressen)
        LL_GetVariables_From_BP("ADRESSEN", "ADRESSEN", False, FelderlisteTabellen, False, True)

        FelderlisteTabellen.Clear()
        FelderlisteTabellen.Add(BPVariablenListeHERST_Anschriften)
        ' The physical table is ANSCHRIFTEN, but the variables are registered under the alias
        ' ANSCHRIFTEN_RE, which the formulas use to refer to the billing address.
        LL_GetVariables_From_BP("ANSCHRIFTEN", "ANSCHRIFTEN_RE", False, FelderlisteTabellen, False, True)

        ' The ID is derived from the address record ID, not from AdrNr, so it stays stable as long
        ' as that record ID does.
        SCHersteller_ID = GenerateIDfromBPID(mdlBPNext.BPTabellenname_Auswahl.HERSTELLER, BPHst_ID, IDCrypto.ToLower, 1)

        ' An empty result means no row with this ID exists yet, and the record is treated as new.
        SWHersteller_ID = MySQLGetStringVALUE($"Select hex(id) from product_manufacturer where product_manufacturer.id=unhex('{SCHersteller_ID}');").ToLower

        If SWHersteller_ID <> "" Then
            IstDerDatensatzNeu = False
        Else
            IstDerDatensatzNeu = True
        End If

        HerstellerEinfugenList.Clear()

        ' "NULL" is the marker for missing meta text. It is reset to empty before the language
        ' loop and restored if nothing was collected.
        BildDaten.Datei = ""
        BildDaten.MetaAltText = "NULL"
        BildDaten.MetaTitle = "NULL"


        ' Evaluates each assignment formula for the main manufacturer table. The results are
        ' collected by field name for the insert or update call.
        For Each TransDataRow In FBDataset.Tables("Feldzuweisungen_manufacturer").Rows

            ' Wenn die Daten nicht ergänzt werden sollen UND es sich um einen bestehenden Datensatz handelt - dann überspringen

            If TransDataRow.Item("FELDNOUPDATE").ToString.ToUpper = "TRUE" And IstDerDatensatzNeu = False Then Continue For

            Listensatz = TransDataRow.Item("Feldzuweisung")

            LL_FXWert.Fehler_erhalten = False
            LL_FXWert.FeldTyp = TransDataRow.Item("FELDTYP").ToString.ToUpper
            LL_FXWert.FXFormel = Listensatz
            LL_FXWert.FXWert = ""
            LL_FXWert.Meldung = ""

            ' Only the field length 255 is passed through to the formula evaluator. Every other
            ' length is sent as 0.
            If IntegerNotDBNull(TransDataRow.Item("FELDLAENGE"), 0) = 255 Then
                LL_FXWert.Feldlänge = 255
            Else
                LL_FXWert.Feldlänge = 0
            End If


            LL_FXWert.AddFeldTyp2Feldname = True
            LL_FXWert.Zieltabelle = "Hersteller"
            LL_FXWert.Zieldataset = Nothing
            LL_FXWert.Feldname = TransDataRow.Item("Feldname").ToString

            ' LL_FXWert is a shared module-level structure, so every property is reset above
            ' before each evaluation to avoid carrying values over from the previous field.
            LL_FXWert = LL_GetFXValue(LL_FXWert)

            If LL_FXWert.Fehler_erhalten = False Then


                ' String fields flagged HTML are converted from RTF. HTML_SCHRIFTART decides
                ' whether the font information is kept in the conversion.
                If LL_FXWert.FeldTyp = "STRING" AndAlso TransDataRow.Item("HTML").ToString.ToUpper = "TRUE" Then
                    If TransDataRow.Item("HTML_SCHRIFTART").ToString.ToUpper = "TRUE" Then
                        LL_FXWert.FXWert = ConvertRTF2HTML(LL_FXWert.FXWert, "TRUE")
                    Else
                        LL_FXWert.FXWert = ConvertRTF2HTML(LL_FXWert.FXWert, "FALSE")
                    End If
                End If


                ' Picture, meta and timestamp fields are consumed here and never reach the
                ' manufacturer field list.
                Select Case TransDataRow.Item("FELDNAME").ToString
                    Case "SC6_BILD"
                        If Bilder_Hersteller_Im_Backend_Pflegen Then
                            Hersteller_Bild_File = ""
                        Else
                            Hersteller_Bild_File = CStr(LL_FXWert.FXWert).Trim
                            ' A picture assignment must start with "(BLOB)" or "LINK:", or be
                            ' exactly "KEIN". Anything else is logged and skipped, which leaves
                            ' BildDaten.Datei as it was.
                            If Hersteller_Bild_File.ToUpper.StartsWith("(BLOB)") = False And Hersteller_Bild_File.ToUpper.StartsWith("LINK:") = False And Hersteller_Bild_File.ToUpper <> "KEIN" Then
                                Protokoll.WriteErrorEntry($"Falsche Zuweisung beim Feld: SC6_HERSTELLERBILD - die Feldzuweisung fängt nicht mit 'Link:' oder einem Bildfeld aus büro+ oder dem Wort 'KEIN' an sondern so: {Hersteller_Bild_File}")
                                Continue For
                            End If
                        End If

                        BildDaten.Datei = Hersteller_Bild_File

                        Continue For
                    Case "SC6_BILD_META_TITLE"
                        Continue For
                    Case "SC6_BILD_META_ALTTEXT"
                        Continue For
                    Case "created_at"
                        ' created_at goes into BPHstChangeZeitCompare and updated_at into
                        ' BPHstChangeZeit. Both are handed to the timestamp update at the end.
                        BPHstChangeZeitCompare = CDate(LL_FXWert.FXWert)
                        Continue For
                    Case "updated_at"
                        BPHstChangeZeit = CDate(LL_FXWert.FXWert)
                        Continue For
                End Select

                Try
                    ' If two assignments produce the same field name, the first one wins and later
                    ' ones are ignored.
                    If HerstellerEinfugenList.ContainsKey(LL_FXWert.Feldname) = False Then HerstellerEinfugenList.Add(LL_FXWert.Feldname, LL_FXWert.FXWert)
                Catch ex As Exception
                    ErrorString = $"Hersteller: {BPHstAdrNr.ToString}: Es gab einen Fehler ein Feldwert beim Hersteller hinzuzufügen: {LL_FXWert.Feldname} - {LL_FXWert.FXWert.ToString}{vbNewLine}{ex.Message}"
                    Protokoll.WriteErrorEntry(ErrorString)
                End Try
            End If
        Next

        ' The ID is added after the loop so that it is always present in the insert and update
        ' data.
        HerstellerEinfugenList.Add("id", SCHersteller_ID)

        If IstDerDatensatzNeu Then

            FX_FeldWert = Shopware6_Manufacturer_Insert(HerstellerEinfugenList)

            ' After a successful insert, the main-language update is skipped because all fields
            ' were already written with the insert.
            If FX_FeldWert <> "!" Then
                GoTo ManufacturerTranslate

            Else
                ErrorString = "Hersteller (insert): " & BPHstAdrNr.ToString & ": Beim Anlegen eines neuen Herstellers ist ein Fehler aufgetreten."
                GoTo ErrorHandler
            End If
        End If


        ' An existing manufacturer is updated in the main language first. Translations for all
        ' shop languages follow after the label.
        FX_FeldWert = Shopware6_Manufacturer_Update(SCHersteller_ID, HauptspracheID, HerstellerEinfugenList, Nothing)

        If FX_FeldWert = "!" Then
            ErrorString = "Hersteller: " & BPHstAdrNr & ": (Hersteller update) Beim Setzen weiterer Felder des Herstellers ist ein Fehler aufgetreten"
            GoTo ErrorHandler
        End If

ManufacturerTranslate:

        ErrorString = "Hersteller: " & BPHstAdrNr & " wurde angelegt - individuelle Sprachenfelder dazu folgenden..."

        Protokoll.WriteEntry(ErrorString, 999)

        ' Meta texts start empty so that the first language added is not preceded by the "@@@"
        ' separator.
        BildDaten.MetaTitle = ""
        BildDaten.MetaAltText = ""

        ' Each shop language gets its own update call carrying only the assignments whose SPRACHE
        ' column matches that language ID.
        For Each ShopSprachID In ShopSprachenIDListe

            ' Alle Felder für HST_Translation finden die in der aktuellen Sprache (ShopSprachID) gefüllt werden

            ZustellungenHST_Charset_Translate.Clear()
            ZustellungenHST_Charset_Translate_CustomFields.Clear()

            For Each TransDataRow In FBDataset.Tables("Feldzuweisungen_manufacturertrans").Rows
                ' The language column is lowercased before comparison, so ShopSprachID must
                ' already be lowercase to match.
                If StringNOTDBNull(TransDataRow.Item("SPRACHE").ToString.ToLower, "") <> ShopSprachID Then Continue For

                ' Wenn die Daten nicht ergänzt werden sollen UND es sich um einen bestehenden Datensatz handelt - dann überspringen

                If TransDataRow.Item("FELDNOUPDATE").ToString.ToUpper = "TRUE" And IstDerDatensatzNeu = False Then Continue For

                Listensatz = TransDataRow.Item("Feldzuweisung")

                LL_FXWert.Fehler_erhalten = False
                LL_FXWert.FeldTyp = TransDataRow.Item("FELDTYP").ToString.ToUpper
                LL_FXWert.FXFormel = Listensatz
                LL_FXWert.FXWert = ""
                LL_FXWert.Meldung = ""

                If IntegerNotDBNull(TransDataRow.Item("FELDLAENGE"), 0) = 255 Then
                    LL_FXWert.Feldlänge = 255
                Else
                    LL_FXWert.Feldlänge = 0
                End If


                LL_FXWert.AddFeldTyp2Feldname = True
                LL_FXWert.Zieltabelle = "Hersteller Sprachen"
                LL_FXWert.Zieldataset = Nothing
                LL_FXWert.Feldname = TransDataRow.Item("Feldname").ToString

                LL_FXWert = LL_GetFXValue(LL_FXWert)

                If LL_FXWert.Fehler_erhalten Then Continue For

                If LL_FXWert.FeldTyp = "STRING" AndAlso TransDataRow.Item("HTML").ToString.ToUpper = "TRUE" Then
                    If TransDataRow.Item("HTML_SCHRIFTART").ToString.ToUpper = "TRUE" Then
                        LL_FXWert.FXWert = ConvertRTF2HTML(LL_FXWert.FXWert, "TRUE")
                    Else
                        LL_FXWert.FXWert = ConvertRTF2HTML(LL_FXWert.FXWert, "FALSE")
                    End If
                End If

                ' Custom field values are collected separately and later merged into the existing
                ' custom_fields JSON instead of being sent as plain columns.
                If LL_FXWert.Feldname.Contains("custom:") Then
                    ' Die Zusatzfelder (custom) anders behandeln:
                    Try
                        If ZustellungenHST_Charset_Translate_CustomFields.ContainsKey(LL_FXWert.Feldname) = False Then ZustellungenHST_Charset_Translate_CustomFields.Add(LL_FXWert.Feldname, LL_FXWert.FXWert)

                    Catch ex As Exception
                        ErrorString = $"Hersteller: {BPHstAdrNr}: Es gab einen Fehler ein Custom-Feldwert bei product_manufacturer_translate hinzuzufügen: {LL_FXWert.Feldname} - {LL_FXWert.FXWert.ToString}"
                        Protokoll.WriteErrorEntry(ErrorString)
                    End Try
                    Continue For
                End If


                ' Spezialzuweisungen mit Bild- / Metatags:

                If LL_FXWert.Feldname.Contains("SC6_BILD_META_TITLE") Then

                    If Bilder_Hersteller_Im_Backend_Pflegen Then
                        BildDaten.MetaTitle = ""
                    Else
                        If CStr(LL_FXWert.FXWert).Trim <> "" Then
                            If BildDaten.MetaTitle <> "" Then BildDaten.MetaTitle &= "@@@"
                            BildDaten.MetaTitle &= $"{ShopSprachID}:{CStr(LL_FXWert.FXWert).Trim}"
                        End If
                    End If

                    Continue For
                ElseIf LL_FXWert.Feldname.Contains("SC6_BILD_META_ALTTEXT") Then

                    If Bilder_Hersteller_Im_Backend_Pflegen Then
                        BildDaten.MetaAltText = ""
                    Else
                        ' MDAlttext
                        If CStr(LL_FXWert.FXWert).Trim <> "" Then
                            If BildDaten.MetaAltText <> "" Then BildDaten.MetaAltText &= "@@@"
                            BildDaten.MetaAltText &= $"{ShopSprachID}:{CStr(LL_FXWert.FXWert).Trim}"
                        End If
                    End If

                    Continue For
                End If

                ' Timestamps in translation assignments are ignored. Only the values from the main
                ' table assignments are used.
                Select Case TransDataRow.Item("FELDNAME").ToString
                    Case "created_at"
                        Continue For
                    Case "updated_at"
                        Continue For
                End Select

                Try
                    If ZustellungenHST_Charset_Translate.ContainsKey(LL_FXWert.Feldname) = False Then ZustellungenHST_Charset_Translate.Add(LL_FXWert.Feldname, LL_FXWert.FXWert)

                Catch ex As Exception
                    ErrorString = $"Hersteller: {BPHstAdrNr}: Es gab einen Fehler ein Feldwert bei product_manufacturer_translate hinzuzufügen: {LL_FXWert.Feldname} - {LL_FXWert.FXWert.ToString}"

                    Protokoll.WriteErrorEntry(ErrorString)
                End Try

            Next

            ' Zusatzfelder abarbeiten

            ' Alle Zusatzfelder als JSon-list holen und bearbeiten

            JSON_String = StringNOTDBNull(MySQLGetStringVALUE($"Select custom_fields from product_manufacturer_translation where product_manufacturer_translation.product_manufacturer_id=unhex('{SCHersteller_ID}') and language_id=unhex('{ShopSprachID}');"), "")

            ' The same JSON object is reloaded for each language, which replaces the previous
            ' language's content.
            ID_Sorter.Load(JSON_String)

            ' 2023-01-05 Int und Boolean define

            If CustomFields_Alle_Integer_Felder.Count > 0 Then
                ' The loop runs backwards because each match is deleted and re-added at the end,
                ' which would shift the positions of entries not yet visited.
                For Loopindex = ID_Sorter.Size - 1 To 0 Step -1
                    keyName = ID_Sorter.NameAt(Loopindex)
                    If CustomFields_Alle_Integer_Felder.Contains(keyName.ToLower) AndAlso IsNumeric(ID_Sorter.StringAt(Loopindex)) Then
                        keyinhalt = ID_Sorter.StringAt(Loopindex)
                        ID_Sorter.DeleteAt(Loopindex)
                        ' A non-numeric stored value in an integer field is left as it is.
                        ID_Sorter.UpdateInt(keyName, CInt(keyinhalt))
                    End If
                    If CustomFields_Alle_Boolean_Felder.Contains(keyName.ToLower) Then
                        keyinhalt = ID_Sorter.StringAt(Loopindex)
                        ID_Sorter.DeleteAt(Loopindex)
                        ' Only "1" and "true" (in any case) become True. Every other stored value,
                        ' including an empty one, becomes False.
                        If keyinhalt = "1" Or keyinhalt.ToUpper = "TRUE" Then
                            ID_Sorter.UpdateBool(keyName, True)
                        Else
                            ID_Sorter.UpdateBool(keyName, False)

                        End If
                    End If
                Next
            End If

            ' Customfelder vorhanden - setzen
            For Each di As DictionaryEntry In ZustellungenHST_Charset_Translate_CustomFields
                ' The key prefix selects the JSON type. Mid from position 10 drops the first nine
                ' characters, so "b_custom:farbe" is written as "farbe".
                If di.Key.ToString.StartsWith("b_") Then
                    ID_Sorter.UpdateBool(Mid(di.Key.ToString, 10), CBool(di.Value))
                ElseIf di.Key.ToString.StartsWith("i_") Then
                    ID_Sorter.UpdateInt(Mid(di.Key.ToString, 10), CInt(di.Value))
                Else
                    ID_Sorter.UpdateString(Mid(di.Key.ToString, 10), di.Value.ToString)
                End If
            Next

            ' 2023-01-05 Int und Boolean define ende

            If ZustellungenHST_Charset_Translate_CustomFields.Count > 0 Then
                Neues_Customfield_Format.JsonFeldname = "customFields"
                Neues_Customfield_Format.JSonobjekt = ID_Sorter

                FX_FeldWert = Shopware6_Manufacturer_Update(SCHersteller_ID, ShopSprachID, ZustellungenHST_Charset_Translate, Neues_Customfield_Format)
            Else
                FX_FeldWert = Shopware6_Manufacturer_Update(SCHersteller_ID, ShopSprachID, ZustellungenHST_Charset_Translate, Nothing)
            End If

            ' An error in any language stops the whole run. Languages already written stay
            ' changed, and the picture and cache steps are skipped.
            If FX_FeldWert = "!" Then
                ErrorString = "Hersteller: " & BPHstAdrNr & ": (HerstellerTrans add) Beim Setzen weiterer Felder des Herstellers ist ein Fehler aufgetreten."
                GoTo ErrorHandler
            End If

            ErrorString = "Hersteller: " & BPHstAdrNr.ToString & ": Herstellersprache wurde angepasst."

        Next

        ' A picture is queued only when the main loop recorded a file. It is tied to the
        ' manufacturer ID as picture 1 at position 1 with priority 2000.
        If BildDaten.Datei <> "" Then
            BildDaten.Zuweisen_zu_SWID = SCHersteller_ID
            BildDaten.Bildnummer = 1
            BildDaten.Prio = 2000
            BildDaten.BPTabelle = mdlBPNext.BPTabellenname_Auswahl.HERSTELLER
            BildDaten.BPID = BPHst_ID

            BildDaten.BPNr = BPHstAdrNr
            BildDaten.Bildposition = 1

            ' Restores the "NULL" marker when no language supplied a meta text.
            If BildDaten.MetaTitle = "" Then BildDaten.MetaTitle = "NULL"
            If BildDaten.MetaAltText = "" Then BildDaten.MetaAltText = "NULL"

            MediaQueueInsert(BildDaten)
        End If

        ' Records the ID so later calls for the same manufacturer in this run return it
        ' immediately.
        If HerstellerBereitsBearbeitetList.Contains(BPHstAdrNr) = False Then HerstellerBereitsBearbeitetList.Add(BPHstAdrNr, SCHersteller_ID)

        ' Writes the created and updated timestamps for the manufacturer row. The defaults are
        ' used unless an assignment supplied them.
        Shopware6_Updated_Created_DatumAktualisieren(Shopware6_Tabellennamen.PRODUCTMANUFACTURER, BPHstChangeZeitCompare, BPHstChangeZeit, SCHersteller_ID)

        Return SCHersteller_ID

' Every failure path arrives here with ErrorString already set. It is logged, and "!" is returned
' as the error marker.
ErrorHandler:

        Protokoll.WriteErrorEntry(ErrorString)
        Return "!"


    End Function
End Module
