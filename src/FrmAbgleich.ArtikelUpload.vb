' Pushes changed article master data from the BP tables into the shop, running as the DoWork
' handler of a BackgroundWorker. First it copies every article whose LtzAend lies between the last
' successful run and now into the Firebird table SYNC_N_ARTIKEL. It then compares that table with
' SYNC_S_PRODUCTS by SWID and walks the rows marked new or changed in PRIO and ARTNR order. For
' each article it evaluates the configured field assignments and writes, in this order: the
' product, then translations per shop language, variant links, properties, image queue entries,
' tier prices and cross-selling, and finally the sync state. Rows marked for deletion are removed
' from the shop afterwards. The last-success time only advances when the pass was neither cut
' short by the block limit nor ended on an error.
Imports System.ComponentModel
Imports System.Text
Imports MySql.Data.MySqlClient

Partial Public Class FrmAbgleich
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Runs entirely on the worker thread and reaches the UI only through BGW.ReportProgress, with
    ''' a BGWProgress object whose Art picks status line, progress bar or error list. A pending
    ''' cancellation is checked after each chunk row, each field, each article and each deletion;
    ''' the method then sets e.Cancel and returns, leaving SYNCZEIT_ART_LTZERFOLG unchanged. The
    ''' normal end and the error label both set e.Result to 100, so the result alone does not tell
    ''' them apart; the error text goes to the log.
    ''' </summary>
    Private Sub BGWUP_Artikel_DoWork(sender As Object, e As System.ComponentModel.DoWorkEventArgs) Handles BGWUP_Artikel.DoWork

        Dim BGW As BackgroundWorker = DirectCast(sender, BackgroundWorker)
        ' Lower bound of the change-date range scanned below. It holds the stored start time of
        ' the last completed pass, and it is rewritten at the end only when no block limit cut the
        ' pass short.
        Dim LetzerSyncArtikel As DateTime = CDate(FBGetProgrammParameter("SYNCZEIT_ART_LTZERFOLG", FBProgramParameterType.DATE, "APPPARAMETER", Nothing))
        Dim LetzerSyncArtikelN As DateTime
        ' Passed to every GenerateIDfromBPID call in this method. The SWIDs written to the sync
        ' tables and the IDs derived later for categories, accessory groups, accessory products
        ' and main articles therefore all come from the same key.
        Dim IDCrypt As String = FBHashGetProgrammParameter("IDCRYPTO", FBProgramParameterType.STRING).ToString()
        Dim SQLBefehl As String
        Dim MySQLBefehl As String
        Dim Hilfswert As String
        Dim NeueArtikel As Boolean
        Dim tmpZahl As Integer
        Dim BlockuploadZähler As Integer
        Dim CustomStore_Front_Display_Einzelprodukt As Boolean
        ' One progress object is reused for every report. Each report sets Art and the fields that
        ' kind needs, so fields set for an earlier kind may still be present.
        Dim ProgressB As New BGWProgress

        Dim ArtikelNrListe As New HashSet(Of String)
        Dim SachwortSuchen As New HashSet(Of String)
        Dim SachwortArtikelliste As String
        Dim UploadZeitStopper As New Stopwatch
        Dim drBPArtikel As DataRow
        ' Product record for the insert or update, keyed by type-prefixed field name. It is
        ' cleared per article before the field assignments run; stock, visibilities, categories
        ' and the id are added to it afterwards.
        Dim SWSQLDummyzeilen As New SortedDictionary(Of String, Object)
        Dim MySQLArtikelupdate_Translate As String
        Dim SyncDatum As DateTime
        ' Translation record for one language, cleared at the start of each language pass.
        Dim SWDummyzeilen_Translate As New SortedDictionary(Of String, Object)
        Dim ArtikelSprache As String
        Dim Json_Objekt As New Chilkat.JsonObject
        Dim ChilkatJSonCustomFields As String

        ' Custom field assignments of one language, keyed by the full field name such as
        ' 'i_custom:Name'. Cleared per language and merged into the stored custom field JSON
        ' before the translation write.
        Dim HashTableChilkatJsonCustomFields As New Hashtable
        Dim ChilkatJSonObjectLabelCounter As Integer
        Dim ChilkatJSonObjectLabelname As String
        ' Typed JSON key paths for the main price, list price, purchase price and regulation
        ' price. Rebuilt for each article and passed next to the product record to the insert or
        ' update.
        Dim LoadUpdateJsonString As New List(Of JsonWerteStrukt)
        Dim JsonObjektPricesDetails As JsonWerteStrukt
        Dim Artikelreinfolge_Prio_Falsche_Folge As String

        'Schritt 1 - Upload der ArtikelStammdaten zu Shopware6
        '*******************************************************************
        Dim Shopadresse As String = FBGetProgrammParameter("Shopadresse", FBProgramParameterType.STRING, "APPPARAMETER", Nothing).ToString.Trim()
        Dim ArtikelURL As String
        Dim SWArtURL_in_BPArtikel As String = FBGetProgrammParameter("SWArtURL_in_BPArtikel", FBProgramParameterType.STRING, "APPPARAMETER", Nothing).ToString

        Dim ChilkatAPIJSON_DummyzeilenUpdate As ChilkatJSonObjectFeldNameInhaltStrukt

        Dim drFBArtikelFelder As DataRow
        Dim Feldzuweisung_product As String
        Dim ArtikelLtzAend As DateTime
        Dim Artikelgeändert_Infobackend_LtzAend As DateTime
        Dim ArtikelAnzahl_counter As Integer
        Dim ArtikelAnzahl As Integer
        Dim Protokolltext As String
        Dim WertEinerJSONZeile As String

        ' Image slots for one article. The slot index is the two-digit suffix of SC6_BILD01 to
        ' SC6_BILD12, so slots 1 to 12 get filled; the reset and the media queue loop both run
        ' over 0 to 12.
        Dim SQLDummyzeilen(15) As MdlMediaQueue.MediaQueueInsertStrukt

        ' When True, image assignments and image meta texts are ignored and nothing is put into
        ' the media queue.
        Dim Bildupload_Abschaltung_Truefall As Boolean = CBool(FBHashGetProgrammParameter("Bilder_Artikel_Im_Backend_Pflegen", FBProgramParameterType.BOOLEAN))

        Dim TimerProductFields As New Stopwatch

        TimerProductFields.Restart()

        'Preise
        Dim Standardpreis As StandardpreisStruktur

        'Weitere Variablen
        Dim lCounter As Integer
        Dim lCounterInner As Integer
        ' Number of rows requested per ReadFieldListValuesChunk call while SYNC_N_ARTIKEL is
        ' filled.
        Dim BlockweiseUploadAnzahl As Short = 10000
        Dim BlockweiseUploadFieldList As New List(Of String)
        Dim BlockweiseUploadFelder As Object
        Dim arrys As Array
        Dim arryArray() As Object
        Dim arrycounter1 As Integer
        Dim BPArtikelFeldnameColl As String
        Dim ArtikelFieldlistColl As Integer
        Dim BPID As Integer
        Dim SWArtnr As String
        Dim SWArtID As String
        Dim BPArtikelFeldList As New List(Of String)
        ' Empty or 'alle' means no limit. Any other text is parsed with CInt below and caps how
        ' many articles are fully uploaded in one pass.
        Dim ArtikelBlockupload As String = StringNOTDBNull(FBGetProgrammParameter("ArtikelBlockUpload", FBProgramParameterType.STRING, "APPPARAMETER", Nothing), "")
        Dim ArtikelBlockuploadInt As Integer
        Dim Artikelkategorienliste As New HashSet(Of Integer)
        Dim WGRuploadListeDasNeu As New List(Of String)
        Dim Kategoriewerte As Integer
        Dim KategorieCounter As Integer
        Dim KategorieListeDelete As New List(Of String)
        Dim ArtikelKategorienzuweisungFeld_BackendPflege As String = StringNOTDBNull(FBGetProgrammParameter("Artikel_KatSelFeld", FBProgramParameterType.STRING, "APPPARAMETER", Nothing), "")
        ' Cache from category number to shop category ID for this pass. Each number is resolved
        ' from BP or MySQL only once, however many articles share it.
        Dim KategorieListeLokal As New Hashtable
        KategorieListeLokal.Clear()
        Dim Kategoriebereich_BackendPflege As String = FBGetProgrammParameter("KatPflege", FBProgramParameterType.STRING, "APPPARAMETER", Nothing).ToString
        Dim Artikelkategoriezuweisung_nicht_updaten As Boolean = CBool(FBGetProgrammParameter("ArtikelZuKategoriezuweisung_Deaktivieren", FBProgramParameterType.BOOLEAN, "APPPARAMETER", Nothing))
        Dim Visibility_Feldzuweisung As String
        Dim ArtVizListeDelete As New List(Of String)
        Dim ArtVizListe As New List(Of String)
        Dim ArticleVisibilitiesCouner As Integer
        Dim ArtVizposition As String
        Dim ArtVizSale_Channel As String
        Dim Visibilities_Array_Counter As Integer
        Dim SWArtNrHauptartikel As String = ""
        Dim VarFeldVarHaupt_Artnummer As String = GetFeldzuweisung("product", "SC6_VARHAUPTARTIKELNUMMER", -100, Nothing)
        Dim HauptartikelSWID As String
        Dim VarIstHauptartikel As Boolean = False
        Dim VarIstVariante As Boolean = False
        Dim VarIstStandard As Boolean = False
        ' Maps a main article number to the shop ID of its standard variant. It lives for the
        ' whole pass, so an entry whose main product is not yet in the shop is retried after every
        ' later article until its main_variant_id update succeeds.
        Dim VarAusenliste As New Hashtable
        Dim VarAusenlisteErledigt As New List(Of String)
        Dim VariantenEigenschaft(10) As String
        Dim VariantenEigenschaftwert(10) As String
        Dim VariantenAusprägung(10) As String
        Dim VariantenAusprägunggruppe(10) As String
        Dim ProductPropertyStruktur As Ausprägung_Variante_Struct
        ' Per language ID, the variant option and value texts of the current article. Filled only
        ' for variants and handed to Shopware6_Ausprägung_und_Variante_Setzen after the language
        ' loop.
        Dim VarSprachenListe As New Hashtable

        Dim WerteListeln(60) As String
        Dim WerteListe2N(60) As String
        Dim WerteListe3N(60) As String
        Dim WerteListe4N(60) As String
        Dim HauptArtEigenAusNr As String
        Dim VarCounter As Integer
        Dim SprachenIdentArtikelPropertyStruktur As Eigenschaft_Eigenschaftwert_Struct
        ' Per language ID, the property names and values of the current article. The main language
        ' must be among the keys, or no properties are written.
        Dim ArtSprachenPropertyList As New Hashtable
        Dim EigenschaftCounter As Integer
        Dim eigenschaften_aktualisieren As Boolean
        Dim EigenschaftAllgemein As String

        Dim EigenschaftenNichtUpdaten As Boolean = CBool(FBGetProgrammParameter("Eigenschaften_im_Backend_Pflegen", FBProgramParameterType.BOOLEAN, "APPPARAMETER", Nothing))
        Dim KeineWarnungEigenschaftenProtokollieren As Boolean = CBool(FBGetProgrammParameter("EigenschaftenWarnungNichtAnzeigen", FBProgramParameterType.BOOLEAN, "APPPARAMETER", Nothing))
        Dim KompletteEinzelEigenschaft As New List(Of String)

        Dim NewCustomField_einbeziehen As Boolean
        Dim DB_VariantConfig_JSON As New Chilkat.JsonObject
        Dim SelectCMD As New MySqlCommand
        Dim VariantConfigText As String
        Dim VariantConfigMember As String

        ' Reset for each article. Only a created_at or updated_at field assignment replaces these
        ' values, and both go to Shopware6_Updated_Created_DatumAktualisieren once the article is
        ' finished.
        Dim UpdatedDate As DateTime = CDate("01.01.1923 01:02:03")
        Dim CreatedDate As DateTime = CDate("01.01.1923 01:02:03")

        'Preisregel
        Dim Preisregel_Bedingung_immer_erfüllen As Boolean = CBool(FBGetProgrammParameter("NeverUsePriceRules", FBProgramParameterType.BOOLEAN, "APPPARAMETER", Nothing))
        ' Identifiers used by the stored price rule formulas. They are handed to
        ' GetBenötigteZuweisungsVariablen so that the BP fields those formulas read are loaded
        ' with each article.
        Dim ArtikelEinheitDataKomp As New HashSet(Of String)
        Dim ArtikelEinheitDataKomp_dummy As New HashSet(Of String)

        Dim NoStdLieferanten As Boolean
        Dim WgrNr As String
        Dim HauptwährungID As String = FBGetProgrammParameter("HAUPTWAEHRUNGID", FBProgramParameterType.STRING, "APPPARAMETER", Nothing).ToString
        Dim Preisregel_ID As String
        Dim drPreisregel As DataRow
        Dim Preisregel_Aufnehmen As Boolean
        Dim Preisregel_Löschen_Gesamt_als_Liste As Boolean

        ' Tier price entries collected for one article across all rules. Each entry gets a fresh
        ' GUID, so no two entries ever compare equal in the set.
        Dim Preisregeln As New HashSet(Of MdlShopware6Rest_ProductPrice.Preisregel_Struktur)
        Dim StruktPreisregeln As MdlShopware6Rest_ProductPrice.Preisregel_Struktur
        Dim PreisregelnZeitStopper As New Stopwatch

        'Zubehör upload
        Dim ZubehörNichtUpdaten As Boolean = CBool(FBGetProgrammParameter("NeverUseZubehör", FBProgramParameterType.BOOLEAN, "APPPARAMETER", Nothing))
        ' An empty ArtikelZubehörUebernehmen assignment becomes the formula True, so every
        ' accessory row is taken over unless a condition is configured.
        Dim ZubehörÜbernehmenFeldzuweisung As String = FBGetOneStringValue("Select Feldzuweisung from Feldzuweisungen where Feldzuweisungen.Feldname='ArtikelZubehörUebernehmen';", "FEHLERFEHLERFEHLER", Nothing)
        If ZubehörÜbernehmenFeldzuweisung = "" Then ZubehörÜbernehmenFeldzuweisung = "True"
        Dim ZubehörÜbernehmen As Boolean

        ' Formula for an accessory's position. A result of zero or less falls back to the running
        ' count of accessory rows for the article.
        Dim ZubehörPositionFeldzuweisung As String = FBGetOneStringValue("Select Feldzuweisung from Feldzuweisungen where Feldzuweisungen.Feldname='ArtikelZubehörPosition';", "FEHLERFEHLERFEHLER", Nothing)
        Dim ZubehörPosition_Prio As Integer
        Dim ZuzuweisendeArtikelID As String
        Dim BPZubehörArtnr As String
        Dim HauptSpracheZubehörgruppe As String
        Dim Zubehörgruppe As String
        Dim AndereSpracheZubehörgruppe As String
        Dim ZubehörPosition As Integer
        Dim ProductCrossSellingID As String
        ' Lower-case 'group id,product id' pairs that this article's accessory rows keep. Every
        ' other assignment found in the shop for the product is removed after the accessory loop.
        Dim SWZubehörGrupp_Liste As New HashSet(Of String)
        Dim CrossSellingStopper As New Stopwatch
        Dim ProductPricesZeitStopper As New Stopwatch

        ' Each MySQL switch only takes effect together with the Enterprise licence; without the
        ' licence the API calls are used.
        Dim MySQLAuchPriceRuleBenutzen As Boolean = CBool(FBHashGetProgrammParameter("EntUpdateArtStaffelpreiseUseMySQL", FBProgramParameterType.BOOLEAN))
        Dim ProductCrossSellingZeitStopper As New Stopwatch
        Dim MySQLZubehoerBenutzen As Boolean = CBool(FBHashGetProgrammParameter("EntUpdateArtZubehörUseMySQL", FBProgramParameterType.BOOLEAN))
        Dim MySQLArtikelZeitStopper As New Stopwatch
        Dim MySQLArtikelupdate As Boolean = CBool(FBHashGetProgrammParameter("EntUpdateArtUseMySQL", FBProgramParameterType.BOOLEAN))
        Dim ArtikelUpdateErgebnis As String
        Dim MySQLArtikeAuchTranslationlupdate As Boolean = CBool(FBHashGetProgrammParameter("EntUpdateArtTranslateUseMySQL", FBProgramParameterType.BOOLEAN))

        ' One-shot request. When set, the parameter is reset to False right after the articles
        ' changed since RedoArtikelDatum have been re-marked.
        Dim RedoArtikel As Boolean = CBool(FBGetProgrammParameter("RedoArtikel", FBProgramParameterType.BOOLEAN, "APPPARAMETER", Nothing))
        Dim RedoArtikelDatum As DateTime = CDate(FBGetProgrammParameter("RedoArtikelDatum", FBProgramParameterType.DATE, "APPPARAMETER", Nothing))
        ' When True, a changed article is skipped if the shop side's stored change date is newer
        ' than the BP date. A RedoArtikel pass switches it off for that pass.
        Dim ChangeArtikelNurWennNeuer As Boolean = CBool(FBGetProgrammParameter("ArtikelChangeNurWennNeuer", FBProgramParameterType.BOOLEAN, "APPPARAMETER", Nothing))
        Dim sbSQLSonstiges As New System.Text.StringBuilder

        Protokoll.WriteEntryProcedure("Es werden alle Artikeländerungen ab: " & LetzerSyncArtikel.ToString & " geprüft", 999)

        'Test nur weniger Artikel hochladen 
        Dim TestArtikelErkannt As String
        Dim TestArtikelListe As List(Of String)
        Dim ArtNr As String
        ' When True, only the articles in BPTESTARTIKELLISTE stay marked for upload; all other
        ' rows get CHANGE '0' after the comparison.
        Dim ArtikelnummerTestNichtÜberschreiben As Boolean = CBool(FBGetProgrammParameter("BPTestartikellisteExklusiv", FBProgramParameterType.BOOLEAN, "APPPARAMETER", Nothing))

        'Nur eine bestimmte Anzahl hochladen
        If ArtikelBlockupload = "" Or ArtikelBlockupload = "alle" Then
            ArtikelBlockuploadInt = 0
        Else
            ArtikelBlockuploadInt = CInt(ArtikelBlockupload)
        End If

        ' Any active range is cancelled first, so the range set on the LtzAend index below
        ' replaces it.
        If BPArtikel.IsRanged = True Then BPArtikel.CancelRange()
        BPArtikel.First()

        ' Limits BPArtikel to rows whose LtzAend lies between the last successful pass and now.
        ' Now is taken once, into LetzerSyncArtikelN, before anything is read, and that value is
        ' what gets stored on success. An article edited while the pass runs has a later LtzAend
        ' and falls into the next pass's range.
        BPArtikel.Indices.Item("LtzAend").Select()
        BPArtikel.SetRangeStart()
        BPArtikel.Fields("LtzAend").AsDateTime = LetzerSyncArtikel
        BPArtikel.SetRangeEnd()
        LetzerSyncArtikelN = Now
        BPArtikel.Fields("LtzAend").AsDateTime = LetzerSyncArtikelN
        BPArtikel.ApplyRange()

        ' The field order fixes the array positions used below: 0 ID, 1 Artnr, 2 LtzAend, 3
        ' LtzUmsDat, and 4 the webshop flag field named by BPArtikel_Webshopkennzeichenfeld.
        ArtikelFieldlistColl = BPArtikel.AcquireFieldList("ID:Integer,Artnr:String,LtzAend:DateTime,LtzUmsDat:DateTime," &
                                             BPArtikel_Webshopkennzeichenfeld & ":Boolean")

        'Schritt 1: Sql - Befehl zusammen bauen
        lCounter = 0
        lCounterInner = 0

        Dim Tabellenvergleichsstruktur As BP_SW_Tabellenvergleich_sync_struct

        Do

            ' Reads the range in chunks of BlockweiseUploadAnzahl rows. lCounter comes back with
            ' the number of rows delivered, and the loop ends when a call delivers none.
            BlockweiseUploadFelder = BPArtikel.ReadFieldListValuesChunk(ArtikelFieldlistColl, BlockweiseUploadAnzahl, lCounter)
            If lCounter = 0 Then Exit Do

            arrys = CType(BlockweiseUploadFelder, Array)

            ' Each row becomes one Firebird UPDATE OR INSERT ... MATCHING (SWID), so a row already
            ' present from an earlier pass is overwritten instead of duplicated. The statements
            ' run one by one, so a cancellation keeps the rows written so far.
            For arrycounter1 = 0 To lCounter - 1

                arryArray = CType(arrys.GetValue(arrycounter1), Object())
                sbSQLSonstiges.Clear()

                sbSQLSonstiges.Append("UPDATE OR INSERT into SYNC_N_ARTIKEL " &
                                      "(SWID,ARTNR,BPID,LTZAEND,LTZUMSDAT,WSHOPKZ) " &
                                      "values (")

                'SWID
                sbSQLSonstiges.Append("'" & GenerateIDfromBPID(BPTabellenname_Auswahl.ARTIKEL, CLng(arryArray(0)), IDCrypt, 1) & "',")
                ' ARTNR()
                sbSQLSonstiges.Append("'" & arryArray(1).ToString.Trim.Replace("'", "''") & "',")
                'ID
                sbSQLSonstiges.Append(arryArray(0).ToString & ",")
                ' LTZAEND:DateTime
                sbSQLSonstiges.Append("'" & arryArray(2).ToString & "',")
                ' LTZUMSDat():DateTime
                If DateNOTDBNull(arryArray(3), #1/1/1900#) = CDate("01.01.1900") Then
                    ' A missing last-sale date comes back as the 1900 default and is stored as SQL
                    ' NULL instead of that date.
                    sbSQLSonstiges.Append("NULL,")
                Else
                    sbSQLSonstiges.Append("'" & CDate(arryArray(3)).ToString & "',")
                End If
                'Webshop Kennzeichen
                If BooleanNotDBnull(arryArray(4), False) = True Then
                    ' The webshop flag is stored as 1 or 0; the upload query further down only
                    ' picks up rows with 1.
                    sbSQLSonstiges.Append("1")
                Else
                    sbSQLSonstiges.Append("0")
                End If
                'Ende
                sbSQLSonstiges.Append(") matching (SWID);")

                SQLBefehl = sbSQLSonstiges.ToString

                FBExecuteSQLNonQuery(SQLBefehl, Nothing, "")

                If BGW.CancellationPending Then
                    e.Cancel = True
                    Exit Sub
                End If

            Next

            lCounterInner += 1

        Loop

        ' Counts every row of the comparison table, not only the ones changed in this pass.
        ArtikelAnzahl = FBGetRecordcount("SYNC_N_ARTIKEL", "", Nothing)
        Protokolltext = ArtikelAnzahl.ToString & " Artikel in Vergleichstabelle vorhanden."

        Protokoll.WriteEntry(Protokolltext, 999)

        ' Both number columns are trimmed because the upload query joins SYNC_N_ARTIKEL.ARTNR to
        ' SYNC_S_PRODUCTS.PRODUCT_NUMBER by plain equality. A trailing blank on either side would
        ' lose the shop side's change date for that article.
        SQLBefehl = "update SYNC_N_ARTIKEL set ARTNR=trim(ARTNR);"

        FBExecuteSQLNonQuery(SQLBefehl, Nothing, "")
        SQLBefehl = "update SYNC_S_PRODUCTS set PRODUCT_NUMBER=trim(PRODUCT_NUMBER);"

        FBExecuteSQLNonQuery(SQLBefehl, Nothing, "")

        ' Compares the BP side with the shop side by SWID from LetzerSyncArtikel onward.
        ' Everything after this works from the CHANGE markers: 'N' and 'C' on SYNC_N_ARTIKEL
        ' select rows for upload, '0' means nothing to do, and 'D' on SYNC_S_PRODUCTS selects rows
        ' for deletion.
        Tabellenvergleichsstruktur.BPTabellenname = "SYNC_N_ARTIKEL"
        Tabellenvergleichsstruktur.BPFeldname = "SWID"
        Tabellenvergleichsstruktur.SWTabellenname = "SYNC_S_PRODUCTS"
        Tabellenvergleichsstruktur.SWFeldname = "SWID"
        Tabellenvergleichsstruktur.Prüfdatum_String = CStr(LetzerSyncArtikel)

        BP_SW_DBCompare(Tabellenvergleichsstruktur)
        If RedoArtikel Then
            Protokolltext = "Es sollen ALLE Artikel ab: " & RedoArtikelDatum.ToString & " synchronisiert werden - unabhängig, ob die geändert wurden oder nicht."
            ProgressB.Art = BGWProgressArt.DGVSTATUSMELDUNG_GELB
            ProgressB.DGVStatusmeldung = Protokolltext
            BGW.ReportProgress(0, ProgressB)

            ' Re-marks every webshop article with CHANGE '0' and LtzAend at or after
            ' RedoArtikelDatum as changed, and clears LTZSYNC so the already-synced test in the
            ' loop cannot hold these rows back.
            SQLBefehl = "update sync_n_artikel set ltzsync=NULL,change='C' where sync_n_artikel.ltzaend >=cast('" & RedoArtikelDatum.ToString & "' as timestamp) and sync_n_artikel.wshopkz=1 and sync_n_artikel.change='0';"
            FBExecuteSQLNonQuery(SQLBefehl, Nothing, "")

            FBSetProgrammParameter("RedoArtikel", FBProgramParameterType.BOOLEAN, False, "APPPARAMETER", Nothing)
            ' Switched off for this pass only, so newer shop dates do not skip the re-marked
            ' articles either.
            ChangeArtikelNurWennNeuer = False
        End If

        If ArtikelnummerTestNichtÜberschreiben Then
            TestArtikelErkannt = FBGetProgrammParameter("BPTESTARTIKELLISTE", FBProgramParameterType.STRING, "APPPARAMETER", Nothing).ToString
            ' Example: ' a1, B2 ' loses its blanks and is upper-cased to 'A1,B2', which splits
            ' into A1 and B2. The statement then grows to '... where SYNC_N_ARTIKEL.ARTNR <>'A1'
            ' AND SYNC_N_ARTIKEL.ARTNR <>'B2' AND '.
            TestArtikelErkannt = Replacestr(TestArtikelErkannt, " ", "").Trim.ToUpper
            TestArtikelListe = New List(Of String)(TestArtikelErkannt.Split(","c))
            SQLBefehl = "Update SYNC_N_ARTIKEL set CHANGE='0' where "
            For Each ArtNr In TestArtikelListe
                If ArtNr.Trim <> "" Then SQLBefehl &= " SYNC_N_ARTIKEL.ARTNR <>'" & ArtNr.Replace("'", "''") & "' AND "
            Next

            ' The last five characters, the trailing ' AND ', are cut before the semicolon. A list
            ' with only blank entries leaves the text ending in 'where ', and then nothing is
            ' executed.
            If Not SQLBefehl.EndsWith("where ") Then
                SQLBefehl = Strings.Left(SQLBefehl, SQLBefehl.Length - 5) & ";"
                FBExecuteSQLNonQuery(SQLBefehl, Nothing, "")
                Protokoll.WriteEntry("Es werden ausschließlich Artikel aus der Testliste geprüft: " & SQLBefehl, 10)
            End If
        End If

        Protokolltext = "Artikel:"
        ' These counts are for the status line only; the rows counted as to be deleted are handled
        ' after the upload loop.
        Protokolltext = Protokolltext & " neu(" & FBGetIntegerVALUE("select count(*) as anz from sync_n_artikel where sync_n_artikel.change='N';", Nothing).ToString & ")"
        Protokolltext = Protokolltext & " - geändert(" & FBGetIntegerVALUE("select count(*) as anz from sync_n_artikel where sync_n_artikel.change='C';", Nothing).ToString & ")"
        Protokolltext = Protokolltext & " - zu löschen(" & FBGetIntegerVALUE("select count(*) as anz from sync_s_products where sync_s_products.change='D';", Nothing).ToString & ")"

        ProgressB.Art = BGWProgressArt.DGVSTATUSMELDUNG
        ProgressB.DGVStatusmeldung = Protokolltext
        BGW.ReportProgress(0, ProgressB)

        ' SQL Statement auf die Update Tabelle
        sbSQLSonstiges.Clear()

        ' Selects the pending rows of webshop articles, ordered by PRIO and then ARTNR, so the
        ' upload order follows the priority column. The left join brings the shop side's stored
        ' change date as SWLTZAEND, which is NULL when the article has no shop-side row yet.
        sbSQLSonstiges.Append("SELECT ")

        sbSQLSonstiges.AppendLine(" SYNC_N_ARTIKEL.SWID,")
        sbSQLSonstiges.AppendLine(" SYNC_N_ARTIKEL.BPID,")
        sbSQLSonstiges.AppendLine(" SYNC_N_ARTIKEL.ARTNR,")
        sbSQLSonstiges.AppendLine(" SYNC_N_ARTIKEL.CHANGE,")
        sbSQLSonstiges.AppendLine(" SYNC_N_ARTIKEL.LTZAEND,")
        sbSQLSonstiges.AppendLine(" SYNC_N_ARTIKEL.LTZSYNC,")
        sbSQLSonstiges.AppendLine(" SYNC_S_PRODUCTS.LTZAEND as SWLTZAEND")
        sbSQLSonstiges.AppendLine(" FROM")
        sbSQLSonstiges.AppendLine(" SYNC_N_ARTIKEL")

        sbSQLSonstiges.AppendLine(" LEFT OUTER JOIN SYNC_S_PRODUCTS ON (SYNC_N_ARTIKEL.ARTNR = SYNC_S_PRODUCTS.PRODUCT_NUMBER)")
        sbSQLSonstiges.AppendLine(" WHERE")
        sbSQLSonstiges.AppendLine(" ((SYNC_N_ARTIKEL.CHANGE = 'N') OR ")
        sbSQLSonstiges.AppendLine(" (SYNC_N_ARTIKEL.CHANGE = 'C')) AND ")

        sbSQLSonstiges.AppendLine(" (SYNC_N_ARTIKEL.WSHOPKZ = 1)")
        sbSQLSonstiges.AppendLine(" ORDER BY")
        sbSQLSonstiges.AppendLine(" SYNC_N_ARTIKEL.PRIO,")
        sbSQLSonstiges.AppendLine(" SYNC_N_ARTIKEL.ARTNR")

        SQLBefehl = sbSQLSonstiges.ToString

        ' Fills the table that the main loop walks. The fills inside the loop use other table
        ' names, such as Preisregeln, so this table stays intact while it is being walked.
        FBFillDataset("sync_n_Artikel", 71, "", SQLBefehl, "", Nothing, Nothing)

        ArtikelAnzahl = FBDataset.Tables("SYNC_N_ARTIKEL").Rows.Count

        ProgressB.Art = BGWProgressArt.FORTSCHRITTSANZEIGE
        ProgressB.Counter = 0
        ProgressB.Rekordanzahl = ArtikelAnzahl
        ProgressB.Labeltext = "Artikel: "
        BGW.ReportProgress(0, ProgressB)

        If ArtikelAnzahl <> 0 Then

            'Preisregeln sammeln, die schon verwendet worden sind.
            If Preisregel_Bedingung_immer_erfüllen = False Then

                ' Each rule's used identifiers are a comma list. All non-blank entries of all
                ' rules are merged into ArtikelEinheitDataKomp.
                SQLBefehl = "Select usedidentifiers from Preisregeln where usedidentifiers<>'';"

                FBFillDataset("Preisregeln", 27, "", SQLBefehl, "", Nothing, Nothing)
                For Each drUsed As DataRow In FBDataset.Tables("Preisregeln").Rows
                    Hilfswert = drUsed.Item("USEDIDENTIFIERS").ToString.Trim
                    If Hilfswert <> "" Then
                        ArtikelEinheitDataKomp_dummy.Clear()
                        ArtikelEinheitDataKomp_dummy = String2HashsetOfString(Hilfswert, ",")
                        For Each Hilfswert In ArtikelEinheitDataKomp_dummy
                            If Hilfswert.Trim <> "" Then ArtikelEinheitDataKomp.Add(Hilfswert)
                        Next
                    End If
                Next
                ' Loads the shop rules that have no module type or whose module type mentions
                ' price. This table is read again for every article in the price rule step, so no
                ' fill inside the loop may replace a MySQLDataset table named 'rule'.
                MySQLBefehl = "select hex(rule.id) as id from rule where " &
                            "((rule.module_types Is NULL) Or " &
                             "(rule.module_types like '%price%'));"

                MySQLFillDataset("rule", 36, "", MySQLBefehl, "")
            End If

            ArtikelNrListe.Clear()
            ' Assignment areas whose formulas decide which BP variables are read for each article.
            ' The result also decides which related BP tables get positioned per article.
            ArtikelNrListe.Add("product")
            ArtikelNrListe.Add("product_translation")
            ArtikelNrListe.Add("property_group_translation")
            ArtikelNrListe.Add("property_group_option_translation")
            ArtikelNrListe.Add("ZUBEHÖR")

            SachwortSuchen.Clear()
            SachwortSuchen = GetBenötigteZuweisungsVariablen(ArtikelNrListe, Nothing, "ARTIKEL", "", True, ArtikelEinheitDataKomp)
            SachwortArtikelliste = String.Join(",", SachwortSuchen)
            ' ID and ARTNR are always requested in front of the collected names. The upper-cased
            ' list is searched by substring further down, so a table name only has to occur
            ' somewhere in it for that related table to be positioned and read.
            SachwortArtikelliste = "ARTIKEL.ID:Integer,ARTIKEL.ARTNR:String," & SachwortArtikelliste

            BPArtikelFeldnameColl = SachwortArtikelliste
            BPArtikelFeldList.Clear()

            BPArtikelFeldList.Add(BPArtikelFeldnameColl)

            ArtikelAnzahl_counter = 0
            BlockuploadZähler = 0

            ' Each pending row is processed completely before the next one. A jump to
            ' Nächster_Artikel skips the rest of an article. A jump to Artikel_Zurückstellen keeps
            ' Artikelreinfolge_Prio_Falsche_Folge set, which deletes a new article's shop product.
            ' A jump to GehezuFehler_DoWorkUpdateArtikel ends the whole pass.
            For Each drBPArtikel In FBDataset.Tables("sync_n_Artikel").Rows
                UploadZeitStopper.Restart()

                ' BPID, article number and SWID come from the comparison table, so the BP record
                ' itself still has to be found by ID below.
                BPID = CInt(drBPArtikel.Item("BPID"))
                SWArtnr = drBPArtikel.Item("ARTNR").ToString.Trim
                SWArtID = drBPArtikel.Item("SWID").ToString.Trim

                ArtikelLtzAend = CDate(drBPArtikel.Item("LTZAEND").ToString)
                ' Without a shop-side row SWLTZAEND is NULL, and the 1900 default makes the shop
                ' date older than any BP date, so the 'shop is newer' test never applies.
                Artikelgeändert_Infobackend_LtzAend = DateNOTDBNull(drBPArtikel("SWLTZAEND").ToString, #1/1/1900#)
                ' The per-article state is reset here because these variables are declared once
                ' for the whole method; a value left unreset would carry over from the previous
                ' article.
                SWArtNrHauptartikel = ""
                VarIstHauptartikel = False
                VarIstVariante = False
                VarIstStandard = False
                Artikelreinfolge_Prio_Falsche_Folge = ""
                eigenschaften_aktualisieren = False
                NewCustomField_einbeziehen = False
                UpdatedDate = CDate("01.01.1923 01:02:03")
                CreatedDate = CDate("01.01.1923 01:02:03")
                ' LTZSYNC is NULL for an article never uploaded. The 1900 default is then filtered
                ' out by the year > 1910 tests, so such an article counts as never synced.
                SyncDatum = DateNOTDBNull(drBPArtikel("LTZSYNC").ToString, #1/1/1900#)

                Protokoll.WriteEntryProcedure("-----  Artikel: " & SWArtnr, 10)
                Protokoll.WriteEntry("----------------------------------------------------------------------------------------------------------------------------------", 999)

                Hilfswert = "------- ARTIKEL: " & SWArtnr & " letzte Änderung im büro+: " & ArtikelLtzAend.ToString & " letzte Änderung im Shop: " & Artikelgeändert_Infobackend_LtzAend.ToString & " "
                If Year(SyncDatum) > 1910 Then
                    Hilfswert &= " zuletzt synchronisiert: " & SyncDatum.ToString & "  "
                End If

                Hilfswert = Hilfswert.PadRight(130, "-"c)
                Protokoll.WriteEntry(Hilfswert, 999)

                'Checken, ob der Artikel, der nun hochgeladen werden soll, bereits synchronisiert worden ist. 
                If Year(SyncDatum) > 1910 AndAlso
                    (SyncDatum > ArtikelLtzAend And
                    drBPArtikel.Item("CHANGE").ToString.Trim = "C") Then

                    ' Reached for a changed article whose last upload is later than its BP change
                    ' date. Example: LTZSYNC 10:05 and LTZAEND 10:00 with CHANGE 'C' lands here,
                    ' while LTZAEND 10:10 uploads again. Rows marked 'N' never take this branch. A
                    ' skipped article does not count toward the block limit.
                    Protokoll.WriteEntry("Der Artikel wurde bereits synchronisiert und wird hier übersprungen." & vbNewLine, 999)
                Else
                    Protokoll.WriteEntry(vbNewLine, 999)

                    'Nun prüfen, ob der Artikel im Shop ein neueres Datum "letztes Änderungsdatum" hat - und dann auch nicht mehr geprüft wird.
                    If ChangeArtikelNurWennNeuer _
                    AndAlso (Artikelgeändert_Infobackend_LtzAend > ArtikelLtzAend _
                    And drBPArtikel.Item("CHANGE").ToString.Trim = "C") Then

                        ' Reached only with ChangeArtikelNurWennNeuer set, for a changed article
                        ' whose shop-side date is later than its BP date.
                        Protokoll.WriteEntry("Der Artikel hat im Shop ein neueres 'letztes Änderungsdatum' als im büro+ und soll deswegen nicht erneut synchronisiert werden.", 999)
                        ' Writes the BP change date into the shop-side row, so the two stored
                        ' dates agree for this article from now on.
                        SQLBefehl = "Update sync_s_products set ltzaend='" & CStr(ArtikelLtzAend) & "' where sync_s_products.swid = '" & SWArtID & "';"
                        FBExecuteSQLNonQuery(SQLBefehl, Nothing, "")

                    Else

                        ' Taken before any upload step and stored as LTZSYNC at the end. An edit
                        ' made in BP during the upload therefore carries a later LtzAend and is
                        ' not skipped in the next pass.
                        SyncDatum = Now

                        ' Clears the image slots of the previous article; the BILDnn assignments
                        ' of this article refill them.
                        For lCounter = 0 To 12
                            SQLDummyzeilen(lCounter).Datei = ""
                            SQLDummyzeilen(lCounter).MetaAltText = ""
                            SQLDummyzeilen(lCounter).MetaTitle = ""
                        Next

                        'Preise
                        Standardpreis.Preisbrutto = 0.0
                        ' 0.0 is the default for the main price, which is added for every article.
                        ' The value -999.0 marks the list, lowest-30-day and purchase prices as
                        ' not assigned, and each of those blocks is only sent when one of its
                        ' gross or net values differs from -999.0.
                        Standardpreis.Preisnetto = 0.0
                        Standardpreis.Verknüpft = False
                        Standardpreis.Währung = ""

                        Standardpreis.Streichpreisbrutto = -999.0
                        Standardpreis.Streichpreisnetto = -999.0
                        Standardpreis.StreichpreisVerknüpft = False

                        Standardpreis.Guenstigster30TagePreisBrutto = -999.0
                        Standardpreis.Guenstigster30TagePreisnetto = -999.0
                        Standardpreis.Guenstigster30TagePreisVerknüpft = False

                        Standardpreis.EKbrutto = -999.0
                        Standardpreis.EKnetto = -999.0
                        Standardpreis.EKVerknüpft = False

                        ' Marker meaning that no visibilities assignment was evaluated; the
                        ' visibility step is skipped while the value stays UNBELEGT.
                        Visibility_Feldzuweisung = "UNBELEGT"

                        If BPArtikel.IsRanged = True Then BPArtikel.CancelRange()
                        ' Positions BPArtikel on the article by ID. The LtzAend range from the
                        ' first step was cancelled first, because it would hide records outside
                        ' the range.
                        BPArtikel.Indices.Item("ID").Select()
                        BPArtikel.SetKey()
                        BPArtikel.Fields("ID").AsInteger = BPID
                        ' If the BP record is gone, the row is only logged: no shop write and no
                        ' sync state are made for it.
                        If BPArtikel.GotoKey = False Then
                            Protokolltext = "Es gab einen Fehler: Der Artikel mit der ID: " & BPID.ToString & "(sollte ArtNr: " &
                                SWArtnr & " sein) kann nicht gefunden werden."

                            Protokoll.WriteErrorEntry(Protokolltext)
                        Else

                            ' Loads all requested ARTIKEL variables from the positioned record;
                            ' the lookups below add variables from related tables. In every one of
                            ' these calls the fifth argument is True exactly when no matching
                            ' related record was found.
                            LL_GetVariables_From_BP("ARTIKEL", "ARTIKEL", True, SachwortSuchen, False, True)

                            'ARTIKEL_MANDANT_ARTAP
                            If BPAnzahl_freigeschalteter_Artikelvarianten > 0 Then

                                ' Makes one lookup per enabled variant slot whose table name
                                ' occurs in the requested list. The slot's VgbAusPVarN field holds
                                ' the key, with -1 used when it is empty. An exception only ends
                                ' that slot's lookup.
                                For VarCounter = 1 To BPAnzahl_freigeschalteter_Artikelvarianten
                                    If InStr(SachwortArtikelliste.ToUpper, "ARTIKEL_MANDANT_ARTAP" & VarCounter.ToString) > 0 Then
                                        Try
                                            If BPMandant_ArtAP.IsRanged = True Then BPMandant_ArtAP.CancelRange()
                                            BPMandant_ArtAP.Indices.Item("NR").Select()
                                            BPMandant_ArtAP.SetKey()
                                            BPMandant_ArtAP.Fields("Nr").AsInteger = IntegerNotDBNull(BPArtikel.Fields("VgbAusPVar" & CStr(VarCounter)).Value, -1)
                                            If BPMandant_ArtAP.GotoKey Then
                                                LL_GetVariables_From_BP("ARTIKEL_MANDANT_ARTAP" & VarCounter.ToString, "ARTIKEL_MANDANT_ARTAP" & VarCounter.ToString, False, SachwortSuchen, False, True)
                                            Else
                                                LL_GetVariables_From_BP("ARTIKEL_MANDANT_ARTAP" & VarCounter.ToString, "ARTIKEL_MANDANT_ARTAP" & VarCounter.ToString, False, SachwortSuchen, True, True)
                                            End If
                                        Catch ex As Exception

                                        End Try

                                    End If
                                Next
                            End If

                            If SachwortArtikelliste.ToUpper.Contains("ARTIKELLIEFERANTEN") Then
                                ' Walks the article's supplier rows on the ArtNr key part. Only a
                                ' row with StdKz set counts as found, so an article that has
                                ' suppliers but no standard supplier still gets the not-found
                                ' flag.
                                NoStdLieferanten = True
                                If BPArtikelLieferanten.IsRanged = True Then BPArtikelLieferanten.CancelRange()
                                BPArtikelLieferanten.First()
                                BPArtikelLieferanten.Indices.Item("ArtNrAdrNr").Select()
                                BPArtikelLieferanten.SetKey()
                                BPArtikelLieferanten.Fields("ArtNr").AsString = SWArtnr.ToUpper
                                BPArtikelLieferanten.KeyFieldCount = 1
                                If BPArtikelLieferanten.GotoKey() Then
                                    ' Stops at the end of the table or at the first row of another
                                    ' article number, because the key part positions on the first
                                    ' supplier row of this article.
                                    Do While BPArtikelLieferanten.Eof = False And
                                        StringNOTDBNull(BPArtikelLieferanten.Fields("ArtNr").Text, "") = SWArtnr.ToUpper

                                        If BooleanNotDBnull(BPArtikelLieferanten.Fields("StdKz").Value, False) = True Then
                                            NoStdLieferanten = False
                                            Exit Do
                                        End If
                                        BPArtikelLieferanten.Next()
                                    Loop
                                End If
                                LL_GetVariables_From_BP("ARTIKELLIEFERANTEN", "ARTIKELLIEFERANTEN", False,
                                                    SachwortSuchen, NoStdLieferanten, True)
                            End If

                            If SachwortArtikelliste.ToUpper.Contains("WARENGRUPPEN") Then
                                ' The same variable serves as the not-found flag for the product
                                ' group lookup by WgrNr.
                                NoStdLieferanten = True
                                WgrNr = StringNOTDBNull(BPArtikel.Fields("WgrNr").Text, "")
                                BPWarengruppen.First()
                                BPWarengruppen.Indices.Item("Nr").Select()
                                BPWarengruppen.SetKey()
                                BPWarengruppen.Fields("WgrNr").AsString = WgrNr
                                If BPWarengruppen.GotoKey Then NoStdLieferanten = False
                                LL_GetVariables_From_BP("WARENGRUPPEN", "WARENGRUPPEN", False,
                                                    SachwortSuchen, NoStdLieferanten, True)
                            End If

                            If SachwortArtikelliste.ToUpper.Contains("ARTIKEL_STSCHL_MANDANT_UST") Then

                                NoStdLieferanten = False
                                If BPMandant_Ust.IsRanged = True Then BPMandant_Ust.CancelRange()
                                BPMandant_Ust.Indices.Item("NR").Select()
                                BPMandant_Ust.SetKey()
                                ' The tax key text is turned into a number with Val, so a text
                                ' without leading digits is looked up as key 0.
                                BPMandant_Ust.Fields("StSchl").AsInteger = CInt(Val(StringNOTDBNull(BPARTIKEL_STSCHL.Text, "")))
                                If BPMandant_Ust.GotoKey = False Then
                                    NoStdLieferanten = True
                                    Protokoll.WriteEntry("Zur Artikelnummer: " & SWArtnr & " wurde kein Steuerschlüssel gefunden.", 999)
                                End If

                                LL_GetVariables_From_BP("ARTIKEL_STSCHL_MANDANT_UST", "ARTIKEL_STSCHL_MANDANT_UST", False, SachwortSuchen, NoStdLieferanten, True)
                            End If

                            If SachwortArtikelliste.ToUpper.Contains("ARTIKEL_LAGER") Then

                                ' Only stock locations that occur in the requested list as
                                ' ARTIKEL_LAGER_<number> are positioned. Their variables are
                                ' stored under that name.
                                For Each BPLgNr As String In BPLager_Stammlagerliste
                                    If SachwortArtikelliste.ToUpper.Contains("ARTIKEL_LAGER_" & BPLgNr.ToUpper) Then
                                        If BPLager.IsRanged = True Then BPLager.CancelRange()
                                        BPLager.First()
                                        BPLager.Indices.Item("LagNr").Select()
                                        BPLager.SetKey()
                                        BPLager.Fields("LagNR").AsString = BPLgNr
                                        BPLager.Fields("ArtNR").AsString = SWArtnr

                                        If BPLager.GotoKey Then
                                            NoStdLieferanten = False
                                        Else
                                            NoStdLieferanten = True
                                            Meldung = "Bei diesem Artikel gibt es kein Stammlager: " & BPLgNr
                                            Protokoll.WriteEntryProcedure(Meldung, 10)
                                        End If

                                        LL_GetVariables_From_BP("LAGER" & BPLgNr, "ARTIKEL_LAGER_" & BPLgNr,
                                                            False, SachwortSuchen, NoStdLieferanten, True)
                                    End If
                                Next

                            End If

                            ' Decides NeueArtikel. ProductIDBereitsGeprüftList is declared outside
                            ' this method and collects shop IDs already confirmed to exist, so
                            ' most articles cost at most one lookup. For 'N' rows any result means
                            ' the product exists. For 'C' rows the lower-cased hex must equal
                            ' SWArtID exactly; otherwise the article is treated as new and
                            ' inserted.
                            If drBPArtikel.Item("CHANGE").ToString = "N" Then
                                ' Prüfen, ob das Produkt schon angelegt ist.
                                If ProductIDBereitsGeprüftList.Contains(SWArtID) Then
                                    NeueArtikel = False
                                Else
                                    MySQLBefehl = "Select hex(id) from product where product.id=unhex('" & SWArtID & "');"

                                    Hilfswert = MySQLGetStringVALUE(MySQLBefehl).ToLower

                                    If Hilfswert <> "" Then  'Der Artikel ist schon einmal angelegt worden.
                                        NeueArtikel = False
                                        ProductIDBereitsGeprüftList.Add(SWArtID)
                                    Else
                                        NeueArtikel = True
                                    End If
                                End If

                            ElseIf ProductIDBereitsGeprüftList.Contains(SWArtID) = False Then
                                MySQLBefehl = "Select hex(product.id) from product where product.id=unhex('" & SWArtID & "');"

                                Hilfswert = MySQLGetStringVALUE(MySQLBefehl).ToLower
                                If Hilfswert <> SWArtID Then
                                    NeueArtikel = True
                                Else
                                    NeueArtikel = False
                                    ProductIDBereitsGeprüftList.Add(SWArtID)
                                End If

                            Else
                                NeueArtikel = False
                            End If

                            If NeueArtikel = True Then
                                ' A new ID whose article number is already used by another shop
                                ' product cannot be inserted. The article is reported and skipped
                                ' without any shop write.
                                MySQLBefehl = "Select product_number from product where product_number='" & MySqlHelper.EscapeString(SWArtnr) & "';"

                                Hilfswert = MySQLGetStringVALUE(MySQLBefehl)

                                If Hilfswert <> "" Then  'Die Artikelnummer ist schon mit anderer ID im Shop.
                                    Protokolltext = "Der Artikel " & SWArtnr & " soll neu in den Shop hochgeladen werden - das klappt aber nicht, weil mit der gleichen Artikelnummer aber anderer ID diese Artikelnummer bereits im Shop ist. Bitte löschen Sie den Artikel über das Backend manuell."

                                    Protokoll.WriteErrorEntry(Protokolltext)

                                    ProgressB.Art = BGWProgressArt.FEHLER
                                    ProgressB.Meldung = "ArtNr: " & SWArtnr & " schon mit anderer ID im Shop--> muss manuell gelöscht werden!!"

                                    BGW.ReportProgress(0, ProgressB)
                                    GoTo Nächster_Artikel
                                End If
                            End If

                            'Schritt 2 - Feldzuweisungen für "product"
                            '************************************************************************
                            SWSQLDummyzeilen.Clear()

                            ' Evaluates each product field assignment. Rows flagged FELDNOUPDATE
                            ' are only evaluated for new articles. LL_FXWert is a shared
                            ' structure, so every field that LL_GetFXValue reads is reset first,
                            ' and the returned copy replaces it.
                            For Each drFBArtikelFelder In FBDataset.Tables("Feldzuweisungen_product").Rows

                                If Not (drFBArtikelFelder("FELDNOUPDATE").ToString.ToUpper = "TRUE" And NeueArtikel = False) Then

                                    Feldzuweisung_product = CStr(drFBArtikelFelder.Item("Feldzuweisung"))
                                    LL_FXWert.Fehler_erhalten = False

                                    LL_FXWert.FeldTyp = drFBArtikelFelder.Item("FELDTYP").ToString.ToUpper

                                    LL_FXWert.FXFormel = Feldzuweisung_product
                                    LL_FXWert.FXWert = ""
                                    LL_FXWert.Meldung = ""
                                    ' Only a declared length of exactly 255 is passed on; any
                                    ' other length is passed as 0.
                                    If IntegerNotDBNull(drFBArtikelFelder.Item("FELDLAENGE"), 0) = 255 Then
                                        LL_FXWert.Feldlänge = 255
                                    Else
                                        LL_FXWert.Feldlänge = 0
                                    End If

                                    LL_FXWert.AddFeldTyp2Feldname = True
                                    LL_FXWert.Zieltabelle = "Artikel"
                                    LL_FXWert.Zieldataset = Nothing
                                    LL_FXWert.Feldname = drFBArtikelFelder.Item("Feldname").ToString

                                    'Feldwert nun ermitteln. Paramter im Record sind dann gefüllt.
                                    LL_FXWert = LL_GetFXValue(LL_FXWert)

                                    ' A failed formula drops this field for the article. It is
                                    ' only reported to the UI when the log level is above 0.
                                    If LL_FXWert.Fehler_erhalten = True Then

                                        If Protokoll_Protokollierstufe > 0 Then
                                            ProgressB.Art = BGWProgressArt.FEHLER
                                            ProgressB.Meldung = SWArtnr & " Fehler beim Feld: " & LL_FXWert.Feldname & "--> Protokoll!"

                                            BGW.ReportProgress(0, ProgressB)
                                        End If
                                    Else

                                        If LL_FXWert.Meldung <> "" Then
                                            ProgressB.Art = BGWProgressArt.FEHLER
                                            ProgressB.Meldung = LL_FXWert.Meldung

                                            BGW.ReportProgress(0, ProgressB)
                                        End If

                                        'Nur bei STRING  muss nun die Umwandlung von RTF zu HTML erfolgen.
                                        If LL_FXWert.FeldTyp = "STRING" Then

                                            ' Converts RTF to HTML only for STRING fields marked
                                            ' HTML. HTML_SCHRIFTART is passed on as the text TRUE
                                            ' or FALSE.
                                            If drFBArtikelFelder.Item("HTML").ToString.ToUpper = "TRUE" Then

                                                If drFBArtikelFelder.Item("HTML_SCHRIFTART").ToString.ToUpper = "TRUE" Then
                                                    LL_FXWert.FXWert = ConvertRTF2HTML(CStr(LL_FXWert.FXWert), "TRUE")
                                                Else
                                                    LL_FXWert.FXWert = ConvertRTF2HTML(CStr(LL_FXWert.FXWert), "FALSE")
                                                End If

                                            End If

                                        End If

                                        ' These special field names feed local state instead of
                                        ' the product record; every other name goes through Case
                                        ' Else into SWSQLDummyzeilen.
                                        Select Case drFBArtikelFelder.Item("FELDNAME").ToString
                                            Case "SC6_BILD01", "SC6_BILD02", "SC6_BILD03", "SC6_BILD04", "SC6_BILD05", "SC6_BILD06",
                                                 "SC6_BILD07", "SC6_BILD08", "SC6_BILD09", "SC6_BILD10", "SC6_BILD11", "SC6_BILD12"

                                                ' The value must be the result of a BP image field,
                                                ' starting with (BLOB), a 'Link:' text or the word
                                                ' KEIN. Anything else is logged and the slot stays
                                                ' empty.
                                                If Bildupload_Abschaltung_Truefall = True Then Exit Select

                                                WertEinerJSONZeile = CStr(LL_FXWert.FXWert).Trim
                                                If Not WertEinerJSONZeile.ToUpper.StartsWith("(BLOB)") And
                                                Not WertEinerJSONZeile.ToUpper.StartsWith("LINK:") And
                                                WertEinerJSONZeile.ToUpper <> "KEIN" Then
                                                    Protokoll.WriteErrorEntry("Falsche Zuweisung beim Feld: SC6_BILD - die Feldzuweisung fängt nicht mit 'Link:' oder einem Bildfeld aus büro+ oder dem Wort 'KEIN' an sondern so: " & WertEinerJSONZeile)
                                                    Exit Select
                                                End If

                                                'Nummer des Bildes
                                                tmpZahl = CInt(Strings.Right(drFBArtikelFelder.Item("FELDNAME").ToString, 2))
                                                SQLDummyzeilen(tmpZahl).Datei = WertEinerJSONZeile
                                                ' Bildnummer records which BP image field the
                                                ' formula reads. The tests run in order and a later
                                                ' match overwrites an earlier one: 'Artikel.Bild3'
                                                ' gives 3 and a plain 'Artikel.Bild' gives 1.
                                                ' 'Artikel.Bild10' first matches the plain test and
                                                ' then the BILD10 test, ending at 10. Any other
                                                ' formula, such as a link, keeps 1.
                                                SQLDummyzeilen(tmpZahl).Bildnummer = 1
                                                If LL_FXWert.FXFormel.Trim().ToUpper.StartsWith("ARTIKEL.BILD") Then SQLDummyzeilen(tmpZahl).Bildnummer = 1
                                                If LL_FXWert.FXFormel.Trim().ToUpper.StartsWith("ARTIKEL.BILD2") Then SQLDummyzeilen(tmpZahl).Bildnummer = 2
                                                If LL_FXWert.FXFormel.Trim().ToUpper.StartsWith("ARTIKEL.BILD3") Then SQLDummyzeilen(tmpZahl).Bildnummer = 3
                                                If LL_FXWert.FXFormel.Trim().ToUpper.StartsWith("ARTIKEL.BILD4") Then SQLDummyzeilen(tmpZahl).Bildnummer = 4
                                                If LL_FXWert.FXFormel.Trim().ToUpper.StartsWith("ARTIKEL.BILD5") Then SQLDummyzeilen(tmpZahl).Bildnummer = 5
                                                If LL_FXWert.FXFormel.Trim().ToUpper.StartsWith("ARTIKEL.BILD6") Then SQLDummyzeilen(tmpZahl).Bildnummer = 6
                                                If LL_FXWert.FXFormel.Trim().ToUpper.StartsWith("ARTIKEL.BILD7") Then SQLDummyzeilen(tmpZahl).Bildnummer = 7
                                                If LL_FXWert.FXFormel.Trim().ToUpper.StartsWith("ARTIKEL.BILD8") Then SQLDummyzeilen(tmpZahl).Bildnummer = 8
                                                If LL_FXWert.FXFormel.Trim().ToUpper.StartsWith("ARTIKEL.BILD9") Then SQLDummyzeilen(tmpZahl).Bildnummer = 9
                                                If LL_FXWert.FXFormel.Trim().ToUpper.StartsWith("ARTIKEL.BILD10") Then SQLDummyzeilen(tmpZahl).Bildnummer = 10
                                                If LL_FXWert.FXFormel.Trim().ToUpper.StartsWith("ARTIKEL.BILD11") Then SQLDummyzeilen(tmpZahl).Bildnummer = 11
                                                If LL_FXWert.FXFormel.Trim().ToUpper.StartsWith("ARTIKEL.BILD12") Then SQLDummyzeilen(tmpZahl).Bildnummer = 12

                                            Case "SC6_BILD_META_TITLE01", "SC6_BILD_META_TITLE02", "SC6_BILD_META_TITLE03", "SC6_BILD_META_TITLE04", "SC6_BILD_META_TITLE05", "SC6_BILD_META_TITLE06",
                                                 "SC6_BILD_META_TITLE07", "SC6_BILD_META_TITLE08", "SC6_BILD_META_TITLE09", "SC6_BILD_META_TITLE10", "SC6_BILD_META_TITLE11", "SC6_BILD_META_TITLE12",
                                                 "SC6_BILD_META_ALTTEXT01", "SC6_BILD_META_ALTTEXT02", "SC6_BILD_META_ALTTEXT03", "SC6_BILD_META_ALTTEXT04", "SC6_BILD_META_ALTTEXT05", "SC6_BILD_META_ALTTEXT06",
                                                 "SC6_BILD_META_ALTTEXT07", "SC6_BILD_META_ALTTEXT08", "SC6_BILD_META_ALTTEXT09", "SC6_BILD_META_ALTTEXT10", "SC6_BILD_META_ALTTEXT11", "SC6_BILD_META_ALTTEXT12"
                                                'Die Meta-Angaben der Bilder werden bei den Sprachen ausgewertet.

                                            Case "SC6_PREISNETTO"
                                                ' If the evaluated value arrives as text, CDbl
                                                ' parses it with the current culture's number
                                                ' format.
                                                Standardpreis.Preisnetto = CDbl(LL_FXWert.FXWert)

                                            Case "SC6_PREISBRUTTO"
                                                Standardpreis.Preisbrutto = CDbl(LL_FXWert.FXWert)

                                            Case "SC6_STREICHPREISNETTO"
                                                Standardpreis.Streichpreisnetto = CDbl(LL_FXWert.FXWert)

                                            Case "SC6_STREICHPREISBRUTTO"
                                                Standardpreis.Streichpreisbrutto = CDbl(LL_FXWert.FXWert)

                                            Case "SC6_GUENSTIGSTER30TAGEPREISBRUTTO"
                                                Standardpreis.Guenstigster30TagePreisBrutto = CDbl(LL_FXWert.FXWert)

                                            Case "SC6_GUENSTIGSTER30TAGEPREISNETTO"
                                                Standardpreis.Guenstigster30TagePreisnetto = CDbl(LL_FXWert.FXWert)

                                            Case "SC6_EKNETTO"
                                                Standardpreis.EKnetto = CDbl(LL_FXWert.FXWert)

                                            Case "SC6_EKBRUTTO"
                                                Standardpreis.EKbrutto = CDbl(LL_FXWert.FXWert)

                                            Case "SC6_WÄHRUNG"
                                                Standardpreis.Währung = LL_FXWert.FXWert.ToString

                                            Case "SC6_VARHAUPTARTIKELNUMMER"
                                                ' An empty main-article number falls back to the
                                                ' article's own number.
                                                SWArtNrHauptartikel = CStr(LL_FXWert.FXWert).Trim
                                                If SWArtNrHauptartikel = "" Then SWArtNrHauptartikel = SWArtnr

                                            Case "SC6_VARISTHAUPTARTIKEL"
                                                VarIstHauptartikel = CBool(LL_FXWert.FXWert)

                                            Case "SC6_VARISTVARIANTE"
                                                VarIstVariante = CBool(LL_FXWert.FXWert)

                                            Case "SC6_VARISTSTANDARD"
                                                VarIstStandard = CBool(LL_FXWert.FXWert)

                                            Case "SC6_STOREFRONTDARSTELLUNG_EINZELPRODUKT"
                                                'entspricht "displayParent"
                                                CustomStore_Front_Display_Einzelprodukt = CBool(LL_FXWert.FXWert)
                                                ' Records that the storefront setting was assigned.
                                                ' The variant_listing_config step after the upload
                                                ' requires this flag as well as the main-article
                                                ' flag.
                                                NewCustomField_einbeziehen = True

                                            Case "product_manufacturer_id"
                                                ' A missing manufacturer is sent as n_manufacturerId
                                                ' with the text NULL. The n_, s_, i_ and z_ prefixes
                                                ' chosen in this Select become part of the keys
                                                ' handed to the product insert or update.
                                                If LL_FXWert.FXWert.ToString = "" Then
                                                    SWSQLDummyzeilen.Add("n_manufacturerId", "NULL")
                                                    Protokolltext = "Kein Hersteller beim Artikel: " & SWArtnr & " gefunden."
                                                    Protokoll.WriteEntry(Protokolltext, 999)
                                                Else
                                                    Hilfswert = Herstellerabgleich(LL_FXWert.FXWert.ToString)
                                                    ' Herstellerabgleich must return a 32-character ID
                                                    ' other than '!'. Any other result is reported, and
                                                    ' the manufacturer is sent as NULL.
                                                    If Hilfswert <> "!" And Hilfswert.Length = 32 Then
                                                        SWSQLDummyzeilen.Add("s_manufacturerId", Hilfswert)
                                                    Else
                                                        Protokolltext = "(" & SWArtnr & ") Fehler beim Hersteller (keine 32 Zeichen lange ID gefunden)"

                                                        ProgressB.Art = BGWProgressArt.FEHLER
                                                        ProgressB.Meldung = Protokolltext

                                                        BGW.ReportProgress(0, ProgressB)
                                                        SWSQLDummyzeilen.Add("n_manufacturerId", "NULL")
                                                    End If
                                                End If

                                            Case "purchase_Prices", "purchasePrices", "purchase_prices"
                                                ' Doubled quotes in the evaluated JSON text are
                                                ' collapsed to single quotes before the value is
                                                ' stored.
                                                SWSQLDummyzeilen.Add("s_purchasePrices", LL_FXWert.FXWert.ToString.Replace("""""", """"))

                                            Case "guarantee_months"
                                                ' Zero, or a value that IntegerNotDBNull turns into
                                                ' its fallback 0, means no guarantee period and is
                                                ' sent as NULL.
                                                If IntegerNotDBNull(LL_FXWert.FXWert, 0) = 0 Then  'Keine Garantiezeit gesetzt.
                                                    SWSQLDummyzeilen.Add("n_guarantee_months", "NULL")
                                                Else
                                                    SWSQLDummyzeilen.Add("i_guarantee_months", IntegerNotDBNull(LL_FXWert.FXWert, 0))
                                                End If

                                            Case "tax_id", "tax_Id"
                                                ' An empty tax ID and one that Shopware6_CheckTaxID
                                                ' rejects are both sent as NULL and reported.
                                                If LL_FXWert.FXWert.ToString = "" Then
                                                    SWSQLDummyzeilen.Add("n_taxId", "NULL")
                                                    Protokolltext = "(" & SWArtnr & ") Keine SteuerID hinterlegt."
                                                    ProgressB.Art = BGWProgressArt.FEHLER
                                                    ProgressB.Meldung = Protokolltext
                                                    BGW.ReportProgress(0, ProgressB)
                                                ElseIf Shopware6_CheckTaxID(LL_FXWert.FXWert.ToString) = False Then
                                                    SWSQLDummyzeilen.Add("n_taxId", "NULL")
                                                    Protokolltext = "(" & SWArtnr & ") Ungültige SteuerID hinterlegt."
                                                    ProgressB.Art = BGWProgressArt.FEHLER
                                                    ProgressB.Meldung = Protokolltext
                                                    BGW.ReportProgress(0, ProgressB)
                                                Else
                                                    SWSQLDummyzeilen.Add("s_tax_id", LL_FXWert.FXWert.ToString)
                                                End If

                                            Case "delivery_time_id"
                                                If LL_FXWert.FXWert.ToString = "" Then
                                                    SWSQLDummyzeilen.Add("n_delivery_time_id", "NULL")
                                                    Protokolltext = "(" & SWArtnr & ") Keine Lieferzeit (delivery_time_id) hinterlegt."
                                                    ProgressB.Art = BGWProgressArt.FEHLER
                                                    ProgressB.Meldung = Protokolltext
                                                    BGW.ReportProgress(0, ProgressB)
                                                Else
                                                    SWSQLDummyzeilen.Add("s_delivery_time_id", LL_FXWert.FXWert.ToString)
                                                End If

                                            Case "unit_id"
                                                If LL_FXWert.FXWert.ToString = "" Then
                                                    SWSQLDummyzeilen.Add("n_unit_id", "NULL")
                                                    Protokolltext = "!!! (ArtNr: " & SWArtnr & ") Keine Maßeinheit (unit_id) hinterlegt."
                                                    Protokoll.WriteEntry(Protokolltext, 999)
                                                Else
                                                    SWSQLDummyzeilen.Add("s_unit_id", LL_FXWert.FXWert.ToString)
                                                End If

                                            Case "visibilities"
                                                Visibility_Feldzuweisung = LL_FXWert.FXWert.ToString

                                            Case "created_at"
                                                ' Kept out of the product record; both dates are
                                                ' applied after the article is finished.
                                                CreatedDate = CDate(LL_FXWert.FXWert)

                                            Case "updated_at"
                                                UpdatedDate = CDate(LL_FXWert.FXWert)

                                            Case Else
                                                'Standardzuweisung
                                                Try
                                                    ' The first assignment of a field name wins; a later
                                                    ' assignment with the same name is ignored.
                                                    If SWSQLDummyzeilen.ContainsKey(LL_FXWert.Feldname) = False Then
                                                        SWSQLDummyzeilen.Add(LL_FXWert.Feldname, LL_FXWert.FXWert)
                                                    End If
                                                Catch ex As Exception
                                                    Protokolltext = "Artikel: " & SWArtnr.ToString & ": Es gab einen Fehler ein Feldwert bei product hinzuzufügen: " & LL_FXWert.Feldname & " - " & LL_FXWert.FXWert.ToString & vbNewLine &
                                                  ex.Message
                                                    Protokoll.WriteErrorEntry(Protokolltext)
                                                End Try

                                        End Select
                                    End If
                                End If

                                If BGW.CancellationPending Then
                                    e.Cancel = True
                                    Exit Sub
                                End If

                            Next

                            ' Without any stock assignment, z_stock 0 is added so the product
                            ' record always carries a stock value. The three keys tested are the
                            ' unprefixed, i_ and z_ forms.
                            If SWSQLDummyzeilen.ContainsKey("stock") = False And SWSQLDummyzeilen.ContainsKey("i_stock") = False And SWSQLDummyzeilen.ContainsKey("z_stock") = False Then
                                Protokolltext = "Keine Bestandsinfo beim Artikel: " & SWArtnr & " hinterlegt. (0 wird eingesetzt)"

                                ProgressB.Art = BGWProgressArt.FEHLER
                                ProgressB.Meldung = Protokolltext

                                BGW.ReportProgress(0, ProgressB)
                                SWSQLDummyzeilen.Add("z_stock", 0)

                            End If

                            If VarIstHauptartikel = True And
                               VarIstVariante = False Then
                                ' A main article uses its own number as its main-article number,
                                ' whatever the SC6_VARHAUPTARTIKELNUMMER assignment produced.
                                Protokolltext = "Der Artikel wurde als ein Hauptartikel (mit Varianten) erkannt."
                                Protokoll.WriteEntryProcedure(Protokolltext, 999)
                                'Bei einem Hauptartikel ist die Hauptartikelnummer die eigene Artikelnummer
                                SWArtNrHauptartikel = SWArtnr
                            End If

                            If VarIstHauptartikel = False And
                               VarIstVariante = True Then
                                Protokolltext = "Der Artikel wurde als Variante vom Hauptartikel: " & SWArtNrHauptartikel & " erkannt. Er hat den Haken: 'ist Standard' gesetzt."
                                Protokoll.WriteEntryProcedure(Protokolltext, 999)
                            End If

                            If VarIstHauptartikel = True And
                               VarIstVariante = True Then
                                ' Both flags set is contradictory. The article is put back, and
                                ' for a new article Artikel_Zurückstellen then calls the product
                                ' delete for its shop ID.
                                Protokolltext = "Der Artikel wurde als Hauptartikel und als Variantenartikel erkannt - das darf so nicht sein !"
                                Protokoll.WriteErrorEntry(Protokolltext)
                                Artikelreinfolge_Prio_Falsche_Folge = SWArtID
                                GoTo Artikel_Zurückstellen
                            End If

                            If VarIstHauptartikel = False And
                                VarIstVariante = False Then
                                Protokolltext = "Klassischer Artikel wurde gefunden (Kein Haupt- oder Variantenartikel)"
                                Protokoll.WriteEntryProcedure(Protokolltext, 999)
                            End If

                            If VarIstVariante And VarIstStandard And SWArtNrHauptartikel <> "" And SWArtID <> "" Then
                                ' Remembers the standard variant per main article. Removing before
                                ' adding lets the standard variant processed last replace an
                                ' earlier one.
                                VarAusenliste.Remove(SWArtNrHauptartikel)
                                VarAusenliste.Add(SWArtNrHauptartikel, SWArtID)
                            End If

                            ' Price details are collected as typed JSON key paths, and the insert
                            ' or update receives this list next to the field dictionary. price[0]
                            ' with currency, net, gross and linked is added for every article.
                            LoadUpdateJsonString.Clear()
                            'Die Preise brutto und netto sind immer befüllt. Standardpreis
                            Try
                                JsonObjektPricesDetails.JsonFeldTyp = JsonFeldTypEnum.STRING
                                JsonObjektPricesDetails.JSonKey = "price[0].currencyId"
                                JsonObjektPricesDetails.JSonValue = Standardpreis.Währung.ToLower
                                LoadUpdateJsonString.Add(JsonObjektPricesDetails)
                            Catch ex As Exception
                                Protokoll.WriteErrorEntry("Fehler beim Versuch die Standardwährung zu setzen." & ex.Message)
                            End Try
                            Try
                                JsonObjektPricesDetails.JsonFeldTyp = JsonFeldTypEnum.NUMBER
                                JsonObjektPricesDetails.JSonKey = "price[0].net"
                                JsonObjektPricesDetails.JSonValue = Standardpreis.Preisnetto
                                LoadUpdateJsonString.Add(JsonObjektPricesDetails)
                            Catch ex As Exception
                                Protokoll.WriteErrorEntry("Fehler beim Versuch den Standardpreis netto zu setzen." & ex.Message)
                            End Try
                            Try
                                JsonObjektPricesDetails.JsonFeldTyp = JsonFeldTypEnum.NUMBER
                                JsonObjektPricesDetails.JSonKey = "price[0].gross"
                                JsonObjektPricesDetails.JSonValue = Standardpreis.Preisbrutto
                                LoadUpdateJsonString.Add(JsonObjektPricesDetails)
                            Catch ex As Exception
                                Protokoll.WriteErrorEntry("Fehler beim Versuch den Standardpreis brutto zu setzen." & ex.Message)
                            End Try
                            Try
                                JsonObjektPricesDetails.JsonFeldTyp = JsonFeldTypEnum.BOOL
                                JsonObjektPricesDetails.JSonKey = "price[0].linked"
                                JsonObjektPricesDetails.JSonValue = Standardpreis.Verknüpft
                                LoadUpdateJsonString.Add(JsonObjektPricesDetails)
                            Catch ex As Exception
                                Protokoll.WriteErrorEntry("Fehler beim Versuch den 'Linked' Button beim Preis zu setzen." & ex.Message)
                            End Try

                            'Streichpreis (Normaler Preis)
                            If Standardpreis.Streichpreisbrutto <> -999.0 Or Standardpreis.Streichpreisnetto <> -999.0 Then
                                'Es ist ein Eintrag da.
                                Protokoll.WriteEntry("  Streichpreis setzen", 10)
                                ' Added only when a list price was assigned, meaning at least one
                                ' of its gross or net values differs from -999.0.
                                Try
                                    JsonObjektPricesDetails.JsonFeldTyp = JsonFeldTypEnum.STRING
                                    JsonObjektPricesDetails.JSonKey = "price[0].listPrice.currencyId"
                                    JsonObjektPricesDetails.JSonValue = Standardpreis.Währung.ToLower
                                    LoadUpdateJsonString.Add(JsonObjektPricesDetails)
                                Catch ex As Exception
                                    Protokoll.WriteErrorEntry("  Fehler beim Versuch die Standardwährung (Streichpreis) zu setzen." & ex.Message)
                                End Try
                                Try
                                    JsonObjektPricesDetails.JsonFeldTyp = JsonFeldTypEnum.NUMBER
                                    JsonObjektPricesDetails.JSonKey = "price[0].listPrice.net"
                                    JsonObjektPricesDetails.JSonValue = Standardpreis.Streichpreisnetto
                                    LoadUpdateJsonString.Add(JsonObjektPricesDetails)
                                Catch ex As Exception
                                    Protokoll.WriteErrorEntry("  Fehler beim Versuch den Standardpreis (Streichpreis) netto zu setzen." & ex.Message)
                                End Try
                                Try
                                    JsonObjektPricesDetails.JsonFeldTyp = JsonFeldTypEnum.NUMBER
                                    JsonObjektPricesDetails.JSonKey = "price[0].listPrice.gross"
                                    JsonObjektPricesDetails.JSonValue = Standardpreis.Streichpreisbrutto
                                    LoadUpdateJsonString.Add(JsonObjektPricesDetails)
                                Catch ex As Exception
                                    Protokoll.WriteErrorEntry("  Fehler beim Versuch den Standardpreis (Streichpreis) brutto zu setzen." & ex.Message)
                                End Try
                                Try
                                    JsonObjektPricesDetails.JsonFeldTyp = JsonFeldTypEnum.BOOL
                                    JsonObjektPricesDetails.JSonKey = "price[0].listPrice.linked"
                                    JsonObjektPricesDetails.JSonValue = Standardpreis.StreichpreisVerknüpft
                                    LoadUpdateJsonString.Add(JsonObjektPricesDetails)
                                Catch ex As Exception
                                    Protokoll.WriteErrorEntry("  Fehler beim Versuch den 'Linked' Button (Streichpreis) beim Preis zu setzen." & ex.Message)
                                End Try
                                Try
                                    JsonObjektPricesDetails.JsonFeldTyp = JsonFeldTypEnum.ARRAY
                                    JsonObjektPricesDetails.JSonKey = "price[0].extensions"
                                    JsonObjektPricesDetails.JSonValue = 0
                                    LoadUpdateJsonString.Add(JsonObjektPricesDetails)
                                Catch ex As Exception
                                    Protokoll.WriteErrorEntry("  Fehler beim Versuch das extension Array (Streichpreis) beim Preis zu setzen." & ex.Message)
                                End Try
                            End If
                            ' The purchase price block below follows the same rule: it is added
                            ' only when an EK value was assigned.
                            Protokoll.WriteEntry("Standardpreisfelder wurden eingelesen.", 10)

                            If Standardpreis.EKbrutto <> -999.0 Or Standardpreis.EKnetto <> -999.0 Then
                                'Es ist ein Eintrag da.
                                Protokoll.WriteEntry("  EK Preis setzen", 10)
                                Try
                                    JsonObjektPricesDetails.JsonFeldTyp = JsonFeldTypEnum.STRING
                                    JsonObjektPricesDetails.JSonKey = "purchasePrices[0].currencyId"
                                    JsonObjektPricesDetails.JSonValue = Standardpreis.Währung.ToLower
                                    LoadUpdateJsonString.Add(JsonObjektPricesDetails)
                                Catch ex As Exception
                                    Protokoll.WriteErrorEntry("  Fehler beim Versuch die Standardwährung (EKPreis) zu setzen." & ex.Message)
                                End Try
                                Try
                                    JsonObjektPricesDetails.JsonFeldTyp = JsonFeldTypEnum.NUMBER
                                    JsonObjektPricesDetails.JSonKey = "purchasePrices[0].net"
                                    JsonObjektPricesDetails.JSonValue = Standardpreis.EKnetto
                                    LoadUpdateJsonString.Add(JsonObjektPricesDetails)
                                Catch ex As Exception
                                    Protokoll.WriteErrorEntry("  Fehler beim Versuch den EK (Einkaufspreis) netto zu setzen." & ex.Message)
                                End Try
                                Try
                                    JsonObjektPricesDetails.JsonFeldTyp = JsonFeldTypEnum.NUMBER
                                    JsonObjektPricesDetails.JSonKey = "purchasePrices[0].gross"
                                    JsonObjektPricesDetails.JSonValue = Standardpreis.EKbrutto
                                    LoadUpdateJsonString.Add(JsonObjektPricesDetails)
                                Catch ex As Exception
                                    Protokoll.WriteErrorEntry("  Fehler beim Versuch den EK (Einkaufspreis) brutto zu setzen." & ex.Message)
                                End Try
                                Try
                                    JsonObjektPricesDetails.JsonFeldTyp = JsonFeldTypEnum.BOOL
                                    JsonObjektPricesDetails.JSonKey = "purchasePrices[0].linked"
                                    JsonObjektPricesDetails.JSonValue = Standardpreis.EKVerknüpft
                                    LoadUpdateJsonString.Add(JsonObjektPricesDetails)
                                Catch ex As Exception
                                    Protokoll.WriteErrorEntry("  Fehler beim Versuch den 'Linked' Button (EKPreis) beim Preis zu setzen." & ex.Message)
                                End Try
                                Try
                                    JsonObjektPricesDetails.JsonFeldTyp = JsonFeldTypEnum.ARRAY
                                    JsonObjektPricesDetails.JSonKey = "purchasePrices[0].extensions"
                                    JsonObjektPricesDetails.JSonValue = 0
                                    LoadUpdateJsonString.Add(JsonObjektPricesDetails)
                                Catch ex As Exception
                                    Protokoll.WriteErrorEntry("  Fehler beim Versuch das extension Array (EKPreis) beim Preis zu setzen." & ex.Message)
                                End Try
                            End If
                            Protokoll.WriteEntry("EK (Einkaufspreis) wurden eingelesen.", 10)

                            If Standardpreis.Guenstigster30TagePreisBrutto <> -999.0 Or Standardpreis.Guenstigster30TagePreisnetto <> -999.0 Then
                                'Es ist ein Eintrag da.
                                Protokoll.WriteEntry("  Günstigster 30 Tage Preis setzen", 10)
                                ' The regulation price block, for the lowest price of the last 30
                                ' days, is added only when one of its values was assigned.
                                Try
                                    JsonObjektPricesDetails.JsonFeldTyp = JsonFeldTypEnum.STRING
                                    JsonObjektPricesDetails.JSonKey = "price[0].regulationPrice.currencyId"
                                    JsonObjektPricesDetails.JSonValue = Standardpreis.Währung.ToLower
                                    LoadUpdateJsonString.Add(JsonObjektPricesDetails)
                                Catch ex As Exception
                                    Protokoll.WriteErrorEntry("  Fehler beim Versuch die Standardwährung (Günstigster Preis 30 Tage) zu setzen." & ex.Message)
                                End Try

                                Try
                                    JsonObjektPricesDetails.JsonFeldTyp = JsonFeldTypEnum.NUMBER
                                    JsonObjektPricesDetails.JSonKey = "price[0].regulationPrice.net"
                                    JsonObjektPricesDetails.JSonValue = Standardpreis.Guenstigster30TagePreisnetto
                                    LoadUpdateJsonString.Add(JsonObjektPricesDetails)
                                Catch ex As Exception
                                    Protokoll.WriteErrorEntry("  Fehler beim Versuch den Preis (günstigster Preis 30 Tage) netto zu setzen." & ex.Message)
                                End Try
                                Try
                                    JsonObjektPricesDetails.JsonFeldTyp = JsonFeldTypEnum.NUMBER
                                    JsonObjektPricesDetails.JSonKey = "price[0].regulationPrice.gross"
                                    JsonObjektPricesDetails.JSonValue = Standardpreis.Guenstigster30TagePreisBrutto
                                    LoadUpdateJsonString.Add(JsonObjektPricesDetails)
                                Catch ex As Exception
                                    Protokoll.WriteErrorEntry("  Fehler beim Versuch den Preis (günstigster Preis 30 Tage) brutto zu setzen." & ex.Message)
                                End Try

                                Try
                                    JsonObjektPricesDetails.JsonFeldTyp = JsonFeldTypEnum.BOOL
                                    JsonObjektPricesDetails.JSonKey = "price[0].regulationPrice.linked"
                                    JsonObjektPricesDetails.JSonValue = Standardpreis.Guenstigster30TagePreisVerknüpft
                                    LoadUpdateJsonString.Add(JsonObjektPricesDetails)
                                Catch ex As Exception
                                    Protokoll.WriteErrorEntry("  Fehler beim Versuch den 'Linked' Button (günstigster Preis 30 Tage) beim günstigsten 30 Tages Preis zu setzen." & ex.Message)
                                End Try
                                Try
                                    JsonObjektPricesDetails.JsonFeldTyp = JsonFeldTypEnum.ARRAY
                                    JsonObjektPricesDetails.JSonKey = "price[0].extensions"
                                    JsonObjektPricesDetails.JSonValue = 0
                                    LoadUpdateJsonString.Add(JsonObjektPricesDetails)
                                Catch ex As Exception
                                    Protokoll.WriteErrorEntry("  Fehler beim Versuch das extension Array (günstigster 30 Tage Preis) beim Preis zu setzen." & ex.Message)
                                End Try

                            End If
                            Protokoll.WriteEntry("Günstigster 30 Tage Preis wurden eingelesen.", 10)

                            If Visibility_Feldzuweisung = "UNBELEGT" Then
                                Protokoll.WriteEntry("Visibilities Zuweisungen wurden keine gefunden.", 10)
                            Else
                                ' An assignment without any hyphen is replaced by UNBELEGT. The
                                ' add loop then adds nothing, and because UNBELEGT matches none of
                                ' the stored entries, every existing visibility of the product is
                                ' deleted.
                                If Visibility_Feldzuweisung.Contains("-") = False Then Visibility_Feldzuweisung = "UNBELEGT"
                                Protokoll.WriteEntry("Visibilities (es wird beim Komma jeweils getrennt): " & Visibility_Feldzuweisung, 10)

                                'Visibilities an Shopware 6 übergeben.
                                Dim LstVisibilities() As String = Visibility_Feldzuweisung.Split(","c)
                                Visibility_Feldzuweisung = Replacestr(Visibility_Feldzuweisung, " ", "")

                                ArtVizListe.Clear()
                                ArtVizListe = ConvertStringArray2ListOfString(LstVisibilities, True)
                                ' Es gibt die Zuweisung. Nun prüfen, ob der Artikel schon Sichtbarkeiten hat - oder nicht zugewiesene noch zugewiesen sind.
                                MySQLBefehl = "select concat(product_visibility.visibility ,'-', hex(product_visibility.sales_channel_id )) as id " &
                                            "from product_visibility where product_visibility.product_id =unhex('" & SWArtID & "');"

                                MySQLFillDataset("product_visibility", 21, "", MySQLBefehl, "")
                                ArtVizListeDelete.Clear()
                                If IsNothing(MySQLDataset.Tables("product_visibility")) = False Then
                                    For Each drProductVis As DataRow In MySQLDataset.Tables("product_visibility").Rows
                                        Hilfswert = drProductVis("id").ToString
                                        If ArtVizListe.Contains(Hilfswert.ToLower) Then
                                            Protokoll.WriteEntry("Der Verkaufskanal ist schon dem Produkt zugeordnet und wird nicht erneut zugeordnet: " & Hilfswert, 10)
                                            ArtVizListe.Remove(Hilfswert.ToLower)
                                        Else
                                            Protokoll.WriteEntry("Der Verkaufskanal war zugeordnet - soll das aber nicht mehr sein: " & Hilfswert, 10)
                                            ArtVizListeDelete.Add(Hilfswert)
                                        End If
                                    Next

                                    If ArtVizListeDelete.Count > 0 Then
                                        Shopware6_Product2Visibility_Delete(SWArtID, ArtVizListeDelete)
                                    End If

                                End If

                                ' Each key gets an '@' and a running four-digit number in front,
                                ' so the three keys of every visibility stay unique and keep their
                                ' insertion order relative to each other in the SortedDictionary.
                                ' The first key added is always
                                ' '@1000s_visibilities[0].productId', which the update branch
                                ' tests for.
                                Visibilities_Array_Counter = 1000

                                ArticleVisibilitiesCouner = 0

                                Protokoll.WriteEntry("Es wurden " & ArtVizListe.Count.ToString & " Verkaufskanäle gefunden, die nun dem Artikel hinzugefügt werden.", 10)
                                For Each Hilfswert In ArtVizListe
                                    If Hilfswert.Trim <> "" Then
                                        If Hilfswert.Contains("-") = False Then
                                            Protokoll.WriteEntry("Im Verkaufskanal: " & Hilfswert & " ist kein - Zeichen enthalten - eine Zuweisung kann hier nicht erfolgen.", 10)
                                        Else
                                            If NeueArtikel = False Then
                                                Protokoll.WriteEntry("Es gibt Anpassungen an der Sichtbarkeit (visibility) des Artikels: " & Hilfswert, 10)
                                            End If
                                            ' Example: an entry 'NN-<channel id>' gives the
                                            ' visibility 'NN' from its first two characters and
                                            ' the channel ID from the fourth character on, which
                                            ' skips the hyphen.
                                            ArtVizSale_Channel = Strings.Left(Hilfswert, 2)
                                            ArtVizposition = Mid(Hilfswert, 4).ToLower
                                            ' VisibilityBereitsGeprüftList remembers channels
                                            ' known to exist, so each channel is queried only
                                            ' once. An unknown channel is logged and not added.
                                            ' The array index only advances for added channels, so
                                            ' the visibilities array has no gaps.
                                            If VisibilityBereitsGeprüftList.Contains(ArtVizposition) = False Then
                                                MySQLBefehl = "Select hex(id) as id  " &
                                                        "From sales_channel where sales_channel.id=unhex('" & ArtVizposition & "');"
                                                If MySQLGetStringVALUE(MySQLBefehl) <> "" Then
                                                    VisibilityBereitsGeprüftList.Add(ArtVizposition)
                                                    SWSQLDummyzeilen.Add("@" & Visibilities_Array_Counter.ToString & "s_visibilities[" & ArticleVisibilitiesCouner.ToString & "].productId", SWArtID)
                                                    Visibilities_Array_Counter += 1
                                                    SWSQLDummyzeilen.Add("@" & Visibilities_Array_Counter.ToString & "s_visibilities[" & ArticleVisibilitiesCouner.ToString & "].salesChannelId", ArtVizposition)
                                                    Visibilities_Array_Counter += 1
                                                    SWSQLDummyzeilen.Add("@" & Visibilities_Array_Counter.ToString & "z_visibilities[" & ArticleVisibilitiesCouner.ToString & "].visibility", ArtVizSale_Channel)
                                                    Visibilities_Array_Counter += 1
                                                    ArticleVisibilitiesCouner += 1
                                                Else
                                                    Protokoll.WriteErrorEntry("Der SalesChannel mit der ID: " & Hilfswert & " sollte dem Artikel: " & SWArtnr & " hinzugefügt werden - diesen SalesChannel gibt es aber nicht!")
                                                End If

                                            Else
                                                SWSQLDummyzeilen.Add("@" & Visibilities_Array_Counter.ToString & "s_visibilities[" & ArticleVisibilitiesCouner.ToString & "].productId", SWArtID)
                                                Visibilities_Array_Counter += 1
                                                SWSQLDummyzeilen.Add("@" & Visibilities_Array_Counter.ToString & "s_visibilities[" & ArticleVisibilitiesCouner.ToString & "].salesChannelId", ArtVizposition)
                                                Visibilities_Array_Counter += 1
                                                SWSQLDummyzeilen.Add("@" & Visibilities_Array_Counter.ToString & "z_visibilities[" & ArticleVisibilitiesCouner.ToString & "].visibility", ArtVizSale_Channel)
                                                Visibilities_Array_Counter += 1
                                                ArticleVisibilitiesCouner += 1
                                            End If
                                        End If
                                    End If
                                Next

                                Protokoll.WriteEntry("Sichtbarkeiten in den Shop-Kanälen wurden eingelesen.", 10)

                            End If

                            If Artikelkategoriezuweisung_nicht_updaten Then
                                Protokoll.WriteEntry("-- Artikel sollen niemals zu Kategorien zugeordnet werden.", 10)
                            Else

                                Artikelkategorienliste.Clear()
                                ' Category numbers come from one of three sources: the fixed
                                ' ARTKAT1..n columns, the article's rows in the category
                                ' assignment table, or, with backend maintenance, the text field
                                ' named by Artikel_KatSelFeld.
                                If Kategoriebereich_BackendPflege <> "BACKEND" Then

                                    If BPArtikelKategorie_Fixe_Zuordnung = True Then  'Über die Fixen Kategoriespalten holen.

                                        For lCounter = 1 To BPAnzahl_freigeschalteter_Artikelwebshopkategorien
                                            Kategoriewerte = 0
                                            Try
                                                ' Empty columns, and columns that cannot be read,
                                                ' yield 0 and are skipped.
                                                Kategoriewerte = IntegerNotDBNull(BPArtikel.Fields("ARTKAT" & lCounter.ToString).Value, 0)
                                            Catch ex As Exception
                                                Kategoriewerte = 0
                                            End Try
                                            If Kategoriewerte <> 0 Then
                                                Artikelkategorienliste.Add(Kategoriewerte)
                                            End If
                                        Next
                                    Else

                                        BPArtikelkategorienZO.First()
                                        BPArtikelkategorienZO.Indices.Item("ArtNrZoNr").Select()
                                        BPArtikelkategorienZO.SetKey()
                                        BPArtikelkategorienZO.KeyFieldCount = 1
                                        BPArtikelkategorienZO.Fields("ArtNr").AsString = SWArtnr
                                        If BPArtikelkategorienZO.GotoKey Then
                                            ' Collects distinct category numbers from the
                                            ' consecutive rows that carry this article number.
                                            Do While BPArtikelkategorienZO.Fields("ArtNr").AsString = SWArtnr And
                                                BPArtikelkategorienZO.Eof = False
                                                Kategoriewerte = IntegerNotDBNull(BPArtikelkategorienZO.Fields("ArtKat").Value, 0)
                                                If Artikelkategorienliste.Contains(Kategoriewerte) = False Then
                                                    Artikelkategorienliste.Add(Kategoriewerte)
                                                End If
                                                BPArtikelkategorienZO.Next()
                                            Loop
                                        End If

                                    End If

                                Else

                                    ' With backend maintenance, String2HashsetOfInteger parses the
                                    ' field text into the set of category numbers.
                                    Artikelkategorienliste = String2HashsetOfInteger(StringNOTDBNull(BPArtikel.Fields(ArtikelKategorienzuweisungFeld_BackendPflege).Text, ""))

                                End If

                                WGRuploadListeDasNeu.Clear()
                                For Each Kategoriewerte In Artikelkategorienliste
                                    ' Kategoriewerte aus Lokaler Zusammenstellung laden
                                    If KategorieListeLokal.Contains(Kategoriewerte) Then
                                        ' Resolves each category number to a shop category ID,
                                        ' trying KategorieListeLokal first. Outside backend
                                        ' maintenance, the ID is derived from the BP category
                                        ' record's ID. With backend maintenance, it is the shop
                                        ' category whose main-language custom field
                                        ' Kategorienummer equals the number. Numbers that cannot
                                        ' be resolved are dropped without a message.
                                        Hilfswert = KategorieListeLokal(Kategoriewerte).ToString
                                        If WGRuploadListeDasNeu.Contains(Hilfswert) = False Then
                                            WGRuploadListeDasNeu.Add(Hilfswert)
                                        End If
                                    ElseIf Kategoriebereich_BackendPflege <> "BACKEND" Then
                                        BPArtikelKategorien.Indices.Item("Nr").Select()
                                        BPArtikelKategorien.SetKey()
                                        BPArtikelKategorien.Fields("Nr").AsInteger = Kategoriewerte

                                        If BPArtikelKategorien.GotoKey Then
                                            Hilfswert = GenerateIDfromBPID(BPTabellenname_Auswahl.ARTIKELKATEGORIEN,
                                                                   CLng(BPArtikelKategorien.Fields("ID").Value), IDCrypt, 1)
                                            If Hilfswert <> "" Then
                                                If WGRuploadListeDasNeu.Contains(Hilfswert) = False Then
                                                    WGRuploadListeDasNeu.Add(Hilfswert)
                                                End If
                                                ' Cached only when an ID was produced, so an empty
                                                ' result is looked up again for the next article.
                                                KategorieListeLokal.Add(Kategoriewerte, Hilfswert)
                                            End If
                                        End If
                                    Else

                                        'Büro + Kategorie in customfield suchen.
                                        MySQLBefehl = "SELECT" &
                                            "  hex(category_id) FROM category_translation" &
                                            " WHERE" &
                                            " json_extract(category_translation.custom_fields,'$.Kategorienummer')=" & Kategoriewerte.ToString &
                                            " AND category_translation.language_id=UNHEX('" & HauptspracheID & "');"

                                        Hilfswert = MySQLGetStringVALUE(MySQLBefehl).ToLower
                                        If Hilfswert <> "" Then
                                            If WGRuploadListeDasNeu.Contains(Hilfswert) = False Then
                                                WGRuploadListeDasNeu.Add(Hilfswert)
                                            End If
                                            KategorieListeLokal.Add(Kategoriewerte, Hilfswert)
                                        End If

                                    End If
                                Next

                                If NeueArtikel = False Then
                                    ' For an existing product, each stored category link is either
                                    ' dropped from the add list, so it is not sent again, or
                                    ' queued for deletion. A new product has no links yet, so this
                                    ' step is skipped for it.
                                    MySQLBefehl = "Select hex(category_id) as id from product_category where product_category.product_id=unhex('" & SWArtID & "');"
                                    MySQLFillDataset("product_category", 19, "", MySQLBefehl, "")
                                    KategorieListeDelete.Clear()
                                    If IsNothing(MySQLDataset.Tables("product_category")) = False Then
                                        For Each drProductCat As DataRow In MySQLDataset.Tables("product_category").Rows
                                            Hilfswert = drProductCat("id").ToString
                                            If WGRuploadListeDasNeu.Contains(Hilfswert.ToLower) Then
                                                WGRuploadListeDasNeu.Remove(Hilfswert.ToLower)
                                            Else
                                                KategorieListeDelete.Add(Hilfswert)
                                            End If
                                        Next
                                    End If

                                    If KategorieListeDelete.Count > 0 Then
                                        Shopware6_Product2Category_Delete(SWArtID, KategorieListeDelete)
                                    End If

                                End If

                                KategorieCounter = 0
                                For Each Hilfswert In WGRuploadListeDasNeu
                                    ' CategoryBereitsGeprüftList caches category IDs confirmed in
                                    ' the shop. A missing category is logged and left out, and the
                                    ' array index only advances for categories that are added.
                                    If CategoryBereitsGeprüftList.Contains(Hilfswert) = False Then
                                        MySQLBefehl = "Select hex(id) as id from category where category.id=unhex('" & Hilfswert & "');"
                                        If MySQLGetStringVALUE(MySQLBefehl) <> "" Then
                                            CategoryBereitsGeprüftList.Add(Hilfswert)
                                            SWSQLDummyzeilen.Add("s_categories[" & KategorieCounter.ToString & "].id", Hilfswert)
                                            KategorieCounter += 1
                                        Else
                                            Protokoll.WriteErrorEntry("Die Kategorie mit der ID: " & Hilfswert & " sollte dem Artikel: " & SWArtnr & " hinzugefügt werden - diese Kategorie gibt es im Shop aber nicht!")
                                        End If
                                    Else
                                        SWSQLDummyzeilen.Add("s_categories[" & KategorieCounter.ToString & "].id", Hilfswert)
                                        KategorieCounter += 1
                                    End If
                                Next

                                Protokoll.WriteEntry("Kategorien wurden eingelesen.", 10)

                            End If

                            'Arbeitsabbruch ist möglich
                            If BGW.CancellationPending Then
                                e.Cancel = True
                                Exit Sub
                            End If

                            'SW6 ID eintragen
                            If SWSQLDummyzeilen.ContainsKey("id") = False Then SWSQLDummyzeilen.Add("id", SWArtID)

                            ' The id field is added here unless a field assignment named id
                            ' already set it.
                            If NeueArtikel = True Then

                                ' A new product is inserted. A '!' result ends the whole pass
                                ' through the error label, without any sync state being recorded
                                ' for this article.
                                If Shopware6_Product_Insert(SWSQLDummyzeilen, Nothing, LoadUpdateJsonString) = "!" Then 'Es gab einen Fehler
                                    ProgressB.Art = BGWProgressArt.FEHLER
                                    ProgressB.Meldung = "gravierender Fehler beim Artikelanlegen: " & SWArtnr & " Protokoll anschauen! Hier wird abgebrochen!"
                                    BGW.ReportProgress(0, ProgressB)
                                    Protokolltext = "Artikel (insert): " & SWArtnr.ToString & ": Beim Anlegen eines neuen Artikels(" & SWArtnr & ") ist ein Fehler aufgetreten."
                                    GoTo GehezuFehler_DoWorkUpdateArtikel
                                End If

                            Else  'Updates

                                ' Artikeldaten über die API anpassen
                                MySQLArtikelZeitStopper.Restart()

                                ' The direct MySQL update is used only when the setting is on, the
                                ' Enterprise licence is present, and no visibility entry was
                                ' added; any added visibility sends the update through the API.
                                If MySQLArtikelupdate = False Or CSProgrammLizenz.EnterpriseEdition = False Or
                                SWSQLDummyzeilen.ContainsKey("@1000s_visibilities[0].productId") Then
                                    ArtikelUpdateErgebnis = Shopware6_Product_Update(SWArtID, HauptspracheID, SWSQLDummyzeilen, Nothing, LoadUpdateJsonString)
                                    Protokoll.WriteEntry("Produkt über API aktualisieren: " & MySQLArtikelZeitStopper.Elapsed.TotalMilliseconds.ToString & " ms", 10)

                                    MySQLArtikelZeitStopper.Stop()
                                    If ArtikelUpdateErgebnis = "!" Then 'Es gab einen Fehler
                                        ProgressB.Art = BGWProgressArt.FEHLER
                                        ProgressB.Meldung = "gravierender Fehler beim Artikeländern: " & SWArtnr & " Protokoll anschauen! Hier wird abgebrochen!"
                                        BGW.ReportProgress(0, ProgressB)
                                        Protokolltext = "Artikel: " & SWArtnr & ": (Artikel update) Beim Setzen weiterer Felder des Artikels(" & SWArtnr & ") ist ein Fehler aufgetreten"
                                        GoTo GehezuFehler_DoWorkUpdateArtikel
                                    End If
                                Else

                                    Try
                                        ' An exception from the MySQL update counts as the '!'
                                        ' result and ends the pass like an API failure.
                                        ArtikelUpdateErgebnis = Shopware6_Product_Update_MySQL(SWArtID, HauptspracheID, SWSQLDummyzeilen, Nothing, LoadUpdateJsonString, False)
                                    Catch ex As Exception
                                        Protokoll.WriteErrorEntry("Es gab einen Fehler beim Shopware6_Product_Update_MySQL " & ex.Message)
                                        ArtikelUpdateErgebnis = "!"
                                    End Try
                                    Protokoll.WriteEntry("Produkt über MySQL aktualisieren: " & MySQLArtikelZeitStopper.Elapsed.TotalMilliseconds.ToString & " ms", 10)

                                    MySQLArtikelZeitStopper.Stop()
                                    If ArtikelUpdateErgebnis = "!" Then 'Es gab einen Fehler
                                        ProgressB.Art = BGWProgressArt.FEHLER
                                        ProgressB.Meldung = "gravierender Fehler beim Artikeländern: " & SWArtnr & " Protokoll anschauen! Hier wird abgebrochen!"
                                        BGW.ReportProgress(0, ProgressB)
                                        Protokolltext = "Artikel: " & SWArtnr & ": (Artikel update) Beim Setzen weiterer Felder des Artikels(" & SWArtnr & ") ist ein Fehler aufgetreten"
                                        GoTo GehezuFehler_DoWorkUpdateArtikel
                                    End If

                                End If

                            End If

                            'Shopware Artikel - Storefront Darstellung anpassen.
                            If VarIstHauptartikel And NewCustomField_einbeziehen Then

                                ' Reached only for main articles whose storefront field was
                                ' assigned. The stored variant_listing_config JSON gets
                                ' displayParent set to 1 for True or to null for False. Both
                                ' branches of the HasMember test do the same, so a present member
                                ' and a missing one are handled alike.
                                Protokoll.WriteEntry("Die Storefront Darstellung dieses Hauptartikels wird angepasst.", 999)

                                VariantConfigText = MySQLGetStringVALUE("Select variant_listing_config from product where product.id=unhex('" & SWArtID & "');")

                                ' If the stored text does not load as JSON, the error is logged
                                ' and the config stays unchanged.
                                If DB_VariantConfig_JSON.Load(VariantConfigText) = False Then
                                    Protokoll.WriteErrorEntry(DB_VariantConfig_JSON.LastErrorText)
                                Else
                                    VariantConfigMember = "displayParent"
                                    If DB_VariantConfig_JSON.HasMember(VariantConfigMember) = False Then
                                        If BooleanNotDBnull(CustomStore_Front_Display_Einzelprodukt, False) = False Then
                                            DB_VariantConfig_JSON.UpdateNull(VariantConfigMember)
                                        Else
                                            DB_VariantConfig_JSON.UpdateInt(VariantConfigMember, 1)
                                        End If
                                    ElseIf BooleanNotDBnull(CustomStore_Front_Display_Einzelprodukt, False) = False Then
                                        DB_VariantConfig_JSON.UpdateNull(VariantConfigMember)
                                    Else
                                        DB_VariantConfig_JSON.UpdateInt(VariantConfigMember, 1)
                                    End If
                                    ' The JSON text goes into the statement as a command
                                    ' parameter, so its quotes need no escaping.
                                    MySQLBefehl = "update product set variant_listing_config=@variant_listing_config where product.id=unhex('" & SWArtID & "');"
                                    Dim VariantConfigCMD As New MySqlCommand(MySQLBefehl, MySQLVerbindung)
                                    VariantConfigCMD.Parameters.AddWithValue("@variant_listing_config", DB_VariantConfig_JSON.Emit)
                                    MySQLExecuteQueryWithParameter(VariantConfigCMD, False)
                                    VariantConfigCMD.Dispose()

                                End If

                            End If

                            If NeueArtikel = True Then
                                Protokolltext = "Artikel: " & SWArtnr.ToString & ": wurde neu angelegt."
                            Else
                                Protokolltext = "Artikel: " & SWArtnr.ToString & ": wurde aktualisiert."
                            End If
                            Protokoll.WriteEntry(Protokolltext & " Sprachen folgen", 10)

                            ' Cleared per article because both tables are keyed by language ID,
                            ' and Hashtable.Add throws on a key that is already present.
                            VarSprachenListe.Clear()
                            ArtSprachenPropertyList.Clear()

                            'Für jede Sprache des Shops wird der Datensatz aus dem BP übermittelt
                            For Each ArtikelSprache In ShopSprachenIDListe

                                ' Runs once per shop language ID. Translation assignments are
                                ' picked by their SPRACHE column, compared in lower case with the
                                ' language ID, and FELDNOUPDATE rows again only count for new
                                ' articles.
                                Protokoll.WriteEntry("Artikelsprache: " & ArtikelSprache & " wird bearbeitet (insgesamt gibt es " &
                                                     ShopSprachenIDListe.Count.ToString & " unterschiedliche Sprachen)", 10)

                                SWDummyzeilen_Translate.Clear()
                                HashTableChilkatJsonCustomFields.Clear()

                                ' The arrays are reallocated for every language instead of being
                                ' cleared. The structures are copied into VarSprachenListe and
                                ' ArtSprachenPropertyList, and a structure copy shares its arrays,
                                ' so clearing in place would overwrite the values stored for the
                                ' previous language. Options and variants use indexes 1 to 10,
                                ' properties 1 to 1000.
                                ReDim ProductPropertyStruktur.Ausprägung(10)
                                ReDim ProductPropertyStruktur.Variante(10)
                                ReDim SprachenIdentArtikelPropertyStruktur.Eigenschaft(1000)
                                ReDim SprachenIdentArtikelPropertyStruktur.Eigenschaftwert(1000)
                                For VarCounter = 1 To 10
                                    ProductPropertyStruktur.Ausprägung(VarCounter) = ""
                                    ProductPropertyStruktur.Variante(VarCounter) = ""
                                Next
                                For EigenschaftCounter = 1 To 1000
                                    SprachenIdentArtikelPropertyStruktur.Eigenschaft(EigenschaftCounter) = ""
                                    SprachenIdentArtikelPropertyStruktur.Eigenschaftwert(EigenschaftCounter) = ""
                                Next

                                For Each drFBArtikelFelder In FBDataset.Tables("Feldzuweisungen_producttrans").Rows

                                    If StringNOTDBNull(drFBArtikelFelder.Item("SPRACHE"), "").ToLower = ArtikelSprache AndAlso
                                        Not (drFBArtikelFelder("FELDNOUPDATE").ToString.ToUpper = "TRUE" And NeueArtikel = False) Then

                                        Feldzuweisung_product = CStr(drFBArtikelFelder.Item("Feldzuweisung"))
                                        LL_FXWert.Fehler_erhalten = False

                                        LL_FXWert.FeldTyp = drFBArtikelFelder.Item("FELDTYP").ToString.ToUpper

                                        LL_FXWert.FXFormel = Feldzuweisung_product
                                        LL_FXWert.FXWert = ""
                                        LL_FXWert.Meldung = ""
                                        LL_FXWert.AddFeldTyp2Feldname = True
                                        LL_FXWert.Zieltabelle = "Artikel Sprachen"
                                        LL_FXWert.Zieldataset = Nothing
                                        LL_FXWert.Feldname = drFBArtikelFelder.Item("Feldname").ToString

                                        'Feldwert nun ermitteln. Paramter im Record sind dann gefüllt.
                                        LL_FXWert = LL_GetFXValue(LL_FXWert)

                                        If LL_FXWert.Fehler_erhalten = True Then

                                            If Protokoll_Protokollierstufe > 0 Then
                                                ProgressB.Art = BGWProgressArt.FEHLER
                                                ProgressB.Meldung = SWArtnr & " Fehler beim Feld: " & LL_FXWert.Feldname & "--> Protokoll!"

                                                BGW.ReportProgress(0, ProgressB)
                                            End If
                                        Else

                                            If LL_FXWert.Meldung <> "" Then
                                                ProgressB.Art = BGWProgressArt.FEHLER
                                                ProgressB.Meldung = LL_FXWert.Meldung

                                                BGW.ReportProgress(0, ProgressB)
                                            End If

                                            'Nur bei STRING  muss nun die Umwandlung von RTF zu HTML erfolgen.
                                            If LL_FXWert.FeldTyp = "STRING" Then

                                                If drFBArtikelFelder.Item("HTML").ToString.ToUpper = "TRUE" Then

                                                    If drFBArtikelFelder.Item("HTML_SCHRIFTART").ToString.ToUpper = "TRUE" Then
                                                        LL_FXWert.FXWert = ConvertRTF2HTML(CStr(LL_FXWert.FXWert), "TRUE")
                                                    Else
                                                        LL_FXWert.FXWert = ConvertRTF2HTML(CStr(LL_FXWert.FXWert), "FALSE")
                                                    End If

                                                End If

                                            End If

                                            ' Custom field assignments are kept under their full
                                            ' name, such as 's_custom:Name'. The first nine
                                            ' characters are the type letter, the underscore and
                                            ' 'custom:', and Mid(key, 10) strips them when the
                                            ' JSON is built.
                                            If LL_FXWert.Feldname.ToLower.StartsWith("s_custom:") Then
                                                Try
                                                    If HashTableChilkatJsonCustomFields.ContainsKey(LL_FXWert.Feldname) = False Then
                                                        HashTableChilkatJsonCustomFields.Add(LL_FXWert.Feldname, LL_FXWert.FXWert)
                                                    End If
                                                Catch ex As Exception
                                                    Protokolltext = "Artikel: " & SWArtnr.ToString & ": Es gab einen Fehler ein Custom-Feldwert bei product_translate hinzuzufügen: " & LL_FXWert.Feldname & " - " & LL_FXWert.FXWert.ToString
                                                    Protokoll.WriteErrorEntry(Protokolltext)
                                                End Try

                                            ElseIf LL_FXWert.Feldname.ToLower.StartsWith("i_custom:") Then
                                                Try
                                                    If HashTableChilkatJsonCustomFields.ContainsKey(LL_FXWert.Feldname) = False Then
                                                        HashTableChilkatJsonCustomFields.Add(LL_FXWert.Feldname, LL_FXWert.FXWert)
                                                    End If
                                                Catch ex As Exception
                                                    Protokolltext = "Artikel: " & SWArtnr.ToString & ": Es gab einen Fehler ein Custom-Feldwert bei product_translate hinzuzufügen: " & LL_FXWert.Feldname & " - " & LL_FXWert.FXWert.ToString
                                                    Protokoll.WriteErrorEntry(Protokolltext)
                                                End Try

                                            ElseIf LL_FXWert.Feldname.ToLower.StartsWith("b_custom:") Then
                                                Try
                                                    If HashTableChilkatJsonCustomFields.ContainsKey(LL_FXWert.Feldname) = False Then
                                                        HashTableChilkatJsonCustomFields.Add(LL_FXWert.Feldname, LL_FXWert.FXWert)
                                                    End If
                                                Catch ex As Exception
                                                    Protokolltext = "Artikel: " & SWArtnr.ToString & ": Es gab einen Fehler ein Custom-Feldwert bei product_translate hinzuzufügen: " & LL_FXWert.Feldname & " - " & LL_FXWert.FXWert.ToString
                                                    Protokoll.WriteErrorEntry(Protokolltext)
                                                End Try

                                            ElseIf LL_FXWert.Feldname.ToLower.StartsWith("z_custom:") Then
                                                Try
                                                    If HashTableChilkatJsonCustomFields.ContainsKey(LL_FXWert.Feldname) = False Then
                                                        HashTableChilkatJsonCustomFields.Add(LL_FXWert.Feldname, LL_FXWert.FXWert)
                                                    End If
                                                Catch ex As Exception
                                                    Protokolltext = "Artikel: " & SWArtnr.ToString & ": Es gab einen Fehler ein Custom-Feldwert bei product_translate hinzuzufügen: " & LL_FXWert.Feldname & " - " & LL_FXWert.FXWert.ToString
                                                    Protokoll.WriteErrorEntry(Protokolltext)
                                                End Try

                                            ElseIf LL_FXWert.Feldname.ToLower.StartsWith("d_custom:") Then
                                                Try
                                                    If HashTableChilkatJsonCustomFields.ContainsKey(LL_FXWert.Feldname) = False Then
                                                        HashTableChilkatJsonCustomFields.Add(LL_FXWert.Feldname, LL_FXWert.FXWert)
                                                    End If
                                                Catch ex As Exception
                                                    Protokolltext = "Artikel: " & SWArtnr.ToString & ": Es gab einen Fehler ein Custom-Feldwert bei product_translate hinzuzufügen: " & LL_FXWert.Feldname & " - " & LL_FXWert.FXWert.ToString
                                                    Protokoll.WriteErrorEntry(Protokolltext)
                                                End Try

                                            ElseIf LL_FXWert.Feldname.StartsWith("s_SC6_BILD_META_TITLE") Then
                                                If Bildupload_Abschaltung_Truefall = True Then
                                                    SQLDummyzeilen(tmpZahl).MetaTitle = ""
                                                ElseIf CStr(LL_FXWert.FXWert).Trim <> "" Then
                                                    tmpZahl = CInt(Strings.Right(LL_FXWert.Feldname, 2))
                                                    If SQLDummyzeilen(tmpZahl).MetaTitle <> "" Then SQLDummyzeilen(tmpZahl).MetaTitle &= "@@@"
                                                    SQLDummyzeilen(tmpZahl).MetaTitle &= ArtikelSprache & ":" & CStr(LL_FXWert.FXWert).Trim
                                                End If

                                            ElseIf LL_FXWert.Feldname.StartsWith("s_SC6_BILD_META_ALTTEXT") Then
                                                If Bildupload_Abschaltung_Truefall = True Then
                                                    SQLDummyzeilen(tmpZahl).MetaAltText = ""
                                                ElseIf CStr(LL_FXWert.FXWert).Trim <> "" Then
                                                    tmpZahl = CInt(Strings.Right(LL_FXWert.Feldname, 2))
                                                    If SQLDummyzeilen(tmpZahl).MetaAltText <> "" Then SQLDummyzeilen(tmpZahl).MetaAltText &= "@@@"
                                                    SQLDummyzeilen(tmpZahl).MetaAltText &= ArtikelSprache & ":" & CStr(LL_FXWert.FXWert).Trim
                                                End If

                                            ElseIf LL_FXWert.Feldname.StartsWith("s_SC6_AUSPRAEGUNG") Then
                                                ' 's_SC6_AUSPRAEGUNG' has 17 characters, so Mid from
                                                ' 18 yields the number: s_SC6_AUSPRAEGUNG3 fills
                                                ' index 3.
                                                VarCounter = CInt(Mid(LL_FXWert.Feldname, 18))
                                                ProductPropertyStruktur.Ausprägung(VarCounter) = LL_FXWert.FXWert.ToString

                                            ElseIf LL_FXWert.Feldname.StartsWith("s_SC6_VARIANTE") Then
                                                ' 's_SC6_VARIANTE' has 14 characters, so the number
                                                ' starts at character 15.
                                                VarCounter = CInt(Mid(LL_FXWert.Feldname, 15))
                                                ProductPropertyStruktur.Variante(VarCounter) = LL_FXWert.FXWert.ToString

                                            ElseIf LL_FXWert.Feldname.StartsWith("s_SC6_EIGENSCHAFTWERT") Then
                                                ' EIGENSCHAFTWERT is tested before EIGENSCHAFT
                                                ' because the shorter name is a prefix of the longer
                                                ' one. The zero-based Substring cuts the
                                                ' 21-character prefix, so s_SC6_EIGENSCHAFTWERT12
                                                ' fills value 12.
                                                EigenschaftCounter = CInt(LL_FXWert.Feldname.Substring(21))
                                                SprachenIdentArtikelPropertyStruktur.Eigenschaftwert(EigenschaftCounter) = LL_FXWert.FXWert.ToString
                                                eigenschaften_aktualisieren = True

                                            ElseIf LL_FXWert.Feldname.StartsWith("s_SC6_EIGENSCHAFT") Then
                                                ' 's_SC6_EIGENSCHAFT' has 17 characters, so
                                                ' s_SC6_EIGENSCHAFT5 fills name 5.
                                                EigenschaftCounter = CInt(LL_FXWert.Feldname.Substring(17))
                                                SprachenIdentArtikelPropertyStruktur.Eigenschaft(EigenschaftCounter) = LL_FXWert.FXWert.ToString
                                                eigenschaften_aktualisieren = True

                                            ElseIf LL_FXWert.Feldname <> "created_at" AndAlso LL_FXWert.Feldname <> "updated_at" Then
                                                ' created_at and updated_at are not sent per
                                                ' language. Every other field goes into the
                                                ' translation record, and the first assignment of a
                                                ' name wins.
                                                Try
                                                    If SWDummyzeilen_Translate.ContainsKey(LL_FXWert.Feldname) = False Then
                                                        SWDummyzeilen_Translate.Add(LL_FXWert.Feldname, LL_FXWert.FXWert)
                                                    End If
                                                Catch ex As Exception
                                                    Protokolltext = "Artikel: " & SWArtnr.ToString & ": Es gab einen Fehler ein Feldwert bei product_translate hinzuzufügen: " & LL_FXWert.Feldname & " - " & LL_FXWert.FXWert.ToString
                                                    Protokoll.WriteErrorEntry(Protokolltext)
                                                End Try

                                            End If
                                        End If
                                    End If

                                Next

                                Protokoll.WriteEntry("Alle Sprachenfeldzuweisungen des Artikels wurden zusammengesucht.", 10)

                                'customfields einlesen
                                ChilkatJSonCustomFields = StringNOTDBNull(MySQLGetStringVALUE("Select custom_fields from product_translation where product_translation.product_id=unhex('" & SWArtID & "') and language_id=unhex('" & ArtikelSprache & "');"), "")
                                Protokoll.WriteEntry("Ausgelesene customfields: " & ChilkatJSonCustomFields, 10)

                                Json_Objekt.Load(ChilkatJSonCustomFields)

                                ' Erst alle Integerfelder als Integer wandeln und fehlende Zahlenwerte als Null hinzufügen.
                                If CustomFields_Alle_Integer_Felder.Count > 0 And Json_Objekt.Size > 0 Then
                                    Protokoll.WriteEntry("  Integer CustomFields werden geprüft: CustomFields_Alle_Integer_Felder.Count = " & CustomFields_Alle_Integer_Felder.Count.ToString & " ChilkatJSonCustomFields.Size = " & Json_Objekt.Size.ToString, 10)
                                    ' Walks the members from last to first because DeleteAt shifts
                                    ' the later indexes. A member re-added by name is appended, so
                                    ' it is not visited again as the walk moves toward lower
                                    ' indexes. Integer fields are deleted and set again as
                                    ' integers.
                                    For ChilkatJSonObjectLabelCounter = Json_Objekt.Size - 1 To 0 Step -1
                                        ChilkatJSonObjectLabelname = Json_Objekt.NameAt(ChilkatJSonObjectLabelCounter)
                                        Protokoll.WriteEntry("  Integer CustomFieldname: " & ChilkatJSonObjectLabelname, 10)
                                        'Prüfen, ob es sich um ein Integerfeld handelt.
                                        If CustomFields_Alle_Integer_Felder.Contains(ChilkatJSonObjectLabelname.ToLower) Then
                                            Try
                                                Hilfswert = Json_Objekt.StringAt(ChilkatJSonObjectLabelCounter)
                                                Protokoll.WriteEntry("Ausgelesener Wert: ***" & Hilfswert & "***", 10)
                                            Catch ex As Exception
                                                Protokoll.WriteErrorEntry("Fehler: " & ex.Message & " beim Versuch den Customfieldwert bei Stelle: " & ChilkatJSonObjectLabelCounter.ToString & " auszulesen.")
                                            End Try

                                            'Integerwert löschen - um ihn neu zu setzen.
                                            Try
                                                Json_Objekt.DeleteAt(ChilkatJSonObjectLabelCounter)
                                            Catch ex As Exception
                                                Protokoll.WriteErrorEntry("Fehler: " & ex.Message & " bei Chilkat DeleteAt - " & ChilkatJSonObjectLabelCounter.ToString)
                                            End Try

                                            ' Example: a stored "12" is set again as the integer
                                            ' 12, and a stored "" or "null" becomes JSON null.
                                            ' IntegerNotDBNull is given 0 as its fallback for
                                            ' other text.
                                            If Hilfswert.ToLower = "null" Or Hilfswert = "" Then
                                                Try
                                                    Json_Objekt.UpdateNull(ChilkatJSonObjectLabelname)
                                                Catch ex As Exception
                                                    Protokoll.WriteErrorEntry("Fehler beim Versuch das Customfield auf NULL zu setzen: " & ex.Message)
                                                End Try

                                            Else
                                                Try
                                                    Json_Objekt.UpdateInt(ChilkatJSonObjectLabelname, IntegerNotDBNull(Hilfswert, 0))
                                                Catch ex As Exception
                                                    Protokoll.WriteErrorEntry("Fehler beim Versuch das Customfield auf den Wert: " & Hilfswert & " zu setzen: " & ex.Message)
                                                End Try

                                            End If
                                            Protokoll.WriteEntry("Das vorhandene Integer Custom Feld: " & ChilkatJSonObjectLabelname & " wird mit dem Integer-Wert: " & Hilfswert & " gesetzt.", 10)
                                        End If
                                    Next
                                End If

                                ' Booleanfelder als Boolean übernehmen.
                                If CustomFields_Alle_Boolean_Felder.Count > 0 And Json_Objekt.Size > 0 Then
                                    ' Boolean fields get the same backward walk: the stored value
                                    ' is deleted and added again as a real JSON boolean.
                                    Protokoll.WriteEntry("  Boolean CustomFields werden geprüft: CustomFields_Alle_Boolean_Felder.Count = " & CustomFields_Alle_Boolean_Felder.Count.ToString & " ChilkatJSonCustomFields.Size = " & Json_Objekt.Size.ToString, 10)
                                    For ChilkatJSonObjectLabelCounter = Json_Objekt.Size - 1 To 0 Step -1
                                        ChilkatJSonObjectLabelname = Json_Objekt.NameAt(ChilkatJSonObjectLabelCounter)
                                        'Prüfen, ob es sich um ein Booleanfeld handelt.
                                        If CustomFields_Alle_Boolean_Felder.Contains(ChilkatJSonObjectLabelname.ToLower) Then
                                            Hilfswert = Json_Objekt.StringAt(ChilkatJSonObjectLabelCounter)
                                            'Löschen, weil falscher Wert.
                                            Json_Objekt.DeleteAt(ChilkatJSonObjectLabelCounter)
                                            ' Only '1' or 'true' in any case become true; every
                                            ' other stored value becomes false.
                                            If Hilfswert = "1" Or Hilfswert.ToUpper = "TRUE" Then
                                                Json_Objekt.UpdateBool(ChilkatJSonObjectLabelname, True)
                                            Else
                                                Json_Objekt.UpdateBool(ChilkatJSonObjectLabelname, False)
                                            End If
                                        End If
                                    Next
                                End If

                                ' Assigned custom fields overwrite stored ones by name. The first
                                ' letter picks the JSON type: b_ boolean, i_ integer, z_ number
                                ' with a decimal comma turned into a point, d_ date text, and
                                ' anything else string. Example: 'z_custom:Gewicht' with '1,5'
                                ' sets Gewicht to 1.5.
                                For Each ChilkatJSonObjectLabelMain As DictionaryEntry In HashTableChilkatJsonCustomFields
                                    If ChilkatJSonObjectLabelMain.Key.ToString.StartsWith("b_") Then
                                        Json_Objekt.UpdateBool(Mid(ChilkatJSonObjectLabelMain.Key.ToString, 10), BooleanNotDBnull(ChilkatJSonObjectLabelMain.Value, False))
                                        Protokoll.WriteEntry("Das Boolean custom Feld: " & Mid(ChilkatJSonObjectLabelMain.Key.ToString, 10) & " wurde mit dem Wert: " & ChilkatJSonObjectLabelMain.Value.ToString & " gesetzt.", 10)

                                    ElseIf ChilkatJSonObjectLabelMain.Key.ToString.StartsWith("i_") Then
                                        Json_Objekt.UpdateInt(Mid(ChilkatJSonObjectLabelMain.Key.ToString, 10), IntegerNotDBNull(ChilkatJSonObjectLabelMain.Value, 0))
                                        Protokoll.WriteEntry("Das Integer custom Feld: " & Mid(ChilkatJSonObjectLabelMain.Key.ToString, 10) & " wurde mit dem Wert: " & ChilkatJSonObjectLabelMain.Value.ToString & " gesetzt.", 10)

                                    ElseIf ChilkatJSonObjectLabelMain.Key.ToString.StartsWith("z_") Then
                                        Json_Objekt.UpdateNumber(Mid(ChilkatJSonObjectLabelMain.Key.ToString, 10), Replace(StringNOTDBNull(ChilkatJSonObjectLabelMain.Value, ""), ",", "."))
                                        Protokoll.WriteEntry("Das Zahlen custom Feld: " & Mid(ChilkatJSonObjectLabelMain.Key.ToString, 10) & " wurde mit dem Wert: " & Replace(CStr(ChilkatJSonObjectLabelMain.Value), ",", ".") & " gesetzt.", 10)

                                    ElseIf ChilkatJSonObjectLabelMain.Key.ToString.StartsWith("d_") Then
                                        'Ist das Datum '30.12.1899', soll ein NULL gesetzt werden.
                                        If ChilkatJSonObjectLabelMain.Value.ToString.Contains("30") And ChilkatJSonObjectLabelMain.Value.ToString.Contains("12") And ChilkatJSonObjectLabelMain.Value.ToString.Contains("1899") Then
                                            Json_Objekt.UpdateNull(Mid(ChilkatJSonObjectLabelMain.Key.ToString, 10))
                                        Else
                                            Json_Objekt.UpdateString(Mid(ChilkatJSonObjectLabelMain.Key.ToString, 10), ChilkatJSonObjectLabelMain.Value.ToString)
                                        End If
                                    Else
                                        ' The text 'nullnullnull' is how a string assignment asks
                                        ' for JSON null.
                                        If ChilkatJSonObjectLabelMain.Value.ToString.ToLower = "nullnullnull" Then
                                            Json_Objekt.UpdateNull(Mid(ChilkatJSonObjectLabelMain.Key.ToString, 10))
                                        Else
                                            Json_Objekt.UpdateString(Mid(ChilkatJSonObjectLabelMain.Key.ToString, 10), ChilkatJSonObjectLabelMain.Value.ToString)
                                        End If

                                        Protokoll.WriteEntry("Das String custom Feld: " & Mid(ChilkatJSonObjectLabelMain.Key.ToString, 10) & " wurde mit dem Wert: " & ChilkatJSonObjectLabelMain.Value.ToString & " gesetzt.", 10)
                                    End If

                                Next

                                If VarIstVariante Then
                                    VarSprachenListe.Add(ArtikelSprache, ProductPropertyStruktur)
                                End If

                                'Eigenschaften setzen. Dort werden mehrere Sprachen zusammen gebaut.
                                If eigenschaften_aktualisieren Then
                                    ' Added only once a property assignment has been seen.
                                    ' eigenschaften_aktualisieren is reset only per article, so
                                    ' after it is set, every following language of the same
                                    ' article is added as well.
                                    ArtSprachenPropertyList.Add(ArtikelSprache, SprachenIdentArtikelPropertyStruktur)
                                End If

                                ' A new product needs a non-empty s_name in every language.
                                ' Without it the article is put back, and the product just
                                ' inserted is deleted at Artikel_Zurückstellen.
                                If NeueArtikel Then
                                    If SWDummyzeilen_Translate.ContainsKey("s_name") = False Then
                                        Protokolltext = "Fehler beim Versuch die Sprachen für den aktuellen Artikel(" & SWArtnr &
                                    ") zusammenzustellen. Das Feld 'name' hat keine Belegung! Dieser Artikel wird übersprungen und zurückgestellt"
                                        Protokoll.WriteEntryProcedure(Protokolltext, 999)
                                        Artikelreinfolge_Prio_Falsche_Folge = SWArtID
                                        GoTo Artikel_Zurückstellen
                                    ElseIf SWDummyzeilen_Translate.Item("s_name").ToString = "" Then
                                        Protokolltext = "Beim aktuellen Artikel(" & SWArtnr &
                                    ") ist keine Kurzbezeichnung hinterlegt, die zu übertragen wäre - dieser Artikel wird übersprungen und zurückgestellt."
                                        Protokoll.WriteEntryProcedure(Protokolltext, 999)
                                        Artikelreinfolge_Prio_Falsche_Folge = SWArtID
                                        GoTo Artikel_Zurückstellen

                                    End If

                                End If

                                'Artikel - Translate
                                MySQLArtikelZeitStopper.Restart()

                                ' The same rule as for the product applies: MySQL only with
                                ' the setting and the Enterprise edition, and not for a new
                                ' article, whose translation rows do not exist yet.
                                If MySQLArtikeAuchTranslationlupdate = False Or CSProgrammLizenz.EnterpriseEdition = False Or NeueArtikel Then
                                    ' The custom field JSON is only sent when at least one custom
                                    ' field was assigned for this language; otherwise the stored
                                    ' custom fields, including the normalisation above, stay as
                                    ' they were. The translation write gets the language ID where
                                    ' the product write got HauptspracheID.
                                    If HashTableChilkatJsonCustomFields.Count > 0 Then
                                        ChilkatAPIJSON_DummyzeilenUpdate.JsonFeldname = "customFields"
                                        ChilkatAPIJSON_DummyzeilenUpdate.JSonobjekt = Json_Objekt
                                        MySQLArtikelupdate_Translate = Shopware6_Product_Update(SWArtID, ArtikelSprache, SWDummyzeilen_Translate, ChilkatAPIJSON_DummyzeilenUpdate, Nothing)
                                    Else
                                        MySQLArtikelupdate_Translate = Shopware6_Product_Update(SWArtID, ArtikelSprache, SWDummyzeilen_Translate, Nothing, Nothing)
                                    End If

                                    Protokoll.WriteEntry("Produktsprache über API aktualisieren: " & MySQLArtikelZeitStopper.Elapsed.TotalMilliseconds.ToString & " ms", 10)
                                Else
                                    If HashTableChilkatJsonCustomFields.Count > 0 Then
                                        ChilkatAPIJSON_DummyzeilenUpdate.JsonFeldname = "customFields"
                                        ChilkatAPIJSON_DummyzeilenUpdate.JSonobjekt = Json_Objekt
                                        MySQLArtikelupdate_Translate = Shopware6_Product_Update_MySQL(SWArtID, ArtikelSprache, SWDummyzeilen_Translate, ChilkatAPIJSON_DummyzeilenUpdate, Nothing, True)
                                    Else
                                        MySQLArtikelupdate_Translate = Shopware6_Product_Update_MySQL(SWArtID, ArtikelSprache, SWDummyzeilen_Translate, Nothing, Nothing, True)
                                    End If

                                    Protokoll.WriteEntry("Produktsprache über MySQL aktualisieren: " & MySQLArtikelZeitStopper.Elapsed.TotalMilliseconds.ToString & " ms", 10)
                                End If

                                MySQLArtikelZeitStopper.Stop()

                                ' A failed translation write ends the whole pass through the error
                                ' label; languages written before it stay written.
                                If MySQLArtikelupdate_Translate = "!" Then  'Es gab einen Fehler
                                    Protokolltext = "Artikel: " & SWArtnr & ": (ArtikelTrans add) Beim Setzen weiterer Felder des Artikels ist ein Fehler aufgetreten."
                                    GoTo GehezuFehler_DoWorkUpdateArtikel
                                End If

                                Protokolltext = "Artikel: " & SWArtnr.ToString & ": Artikelsprache (" & ArtikelSprache & ") wurde angepasst."
                                Protokoll.WriteEntry(Protokolltext, 10)

                            Next 'Language

                            If VarIstVariante Then 'Nun die Varianten aufzeichnen.
                                Protokoll.WriteEntryProcedure("Es handelt sich um einen Variantenartikel - Ausprägungen prüfen.", 10)

                                ' The returned option key is empty or '!' when there is nothing to
                                ' link. The link is only made when the variant's main-article
                                ' number differs from its own number.
                                HauptArtEigenAusNr = Shopware6_Ausprägung_und_Variante_Setzen(VarSprachenListe)
                                If (HauptArtEigenAusNr <> "" And HauptArtEigenAusNr <> "!") AndAlso SWArtNrHauptartikel <> SWArtnr Then
                                    'Nun prüfen, ob es einen übergeordneten Artikel gibt
                                    If BPArtikel2.IsRanged = True Then BPArtikel2.CancelRange()
                                    BPArtikel2.Indices.Item("Nr").Select()
                                    BPArtikel2.SetKey()
                                    BPArtikel2.Fields("ArtNR").AsString = SWArtNrHauptartikel
                                    HauptartikelSWID = ""

                                    If BPArtikel2.GotoKey = True Then
                                        'Nun nach der hochgeladenen ID suchen
                                        HauptartikelSWID = GenerateIDfromBPID(BPTabellenname_Auswahl.ARTIKEL, LongNotDBNull(BPArtikel2.Fields("Id").Value, 0), IDCrypt, 1)
                                        If HauptartikelSWID <> "" Then
                                            If ProductIDBereitsGeprüftList.Contains(HauptartikelSWID) Then
                                                Shopware6_Property_SetConfiguratorset(HauptartikelSWID, HauptArtEigenAusNr)
                                                Shopware6_Property_SetParent_And_Option_On_Variant(SWArtID, HauptArtEigenAusNr, HauptartikelSWID)
                                                Shopware6_Wartetabelle_Löschen(SWArtID, HauptartikelSWID, Wartetabelle_Bereich.HAUPTARTIKEL)
                                            Else
                                                Hilfswert = MySQLGetStringVALUE("Select hex(id) from product where product.id=unhex('" & HauptartikelSWID & "');")
                                                If Hilfswert <> "" Then  'Der Hauptartikel ist schon angelegt worden.
                                                    Shopware6_Property_SetConfiguratorset(HauptartikelSWID, HauptArtEigenAusNr)
                                                    Shopware6_Property_SetParent_And_Option_On_Variant(SWArtID, HauptArtEigenAusNr, HauptartikelSWID)
                                                    Shopware6_Wartetabelle_Löschen(SWArtID, HauptartikelSWID, Wartetabelle_Bereich.HAUPTARTIKEL)
                                                    ProductIDBereitsGeprüftList.Add(HauptartikelSWID)
                                                Else
                                                    ' Stores variant and main article IDs, numbers and
                                                    ' the option key, so the link can be made once the
                                                    ' main product exists.
                                                    Shopware6_Wartetabelle_Eintragen(SWArtID, SWArtnr, HauptartikelSWID, SWArtNrHauptartikel, HauptArtEigenAusNr, Wartetabelle_Bereich.HAUPTARTIKEL, 0)
                                                End If
                                            End If
                                        End If
                                    Else
                                        Protokolltext = "Zum Variantenartikel: " & SWArtnr & " kann der Hauptartikel mit der ArtNr: " & SWArtNrHauptartikel & " nicht gefunden werden!"

                                        ProgressB.Art = BGWProgressArt.FEHLER
                                        ProgressB.Meldung = Protokolltext

                                        BGW.ReportProgress(0, ProgressB)
                                        Protokoll.WriteErrorEntry(Protokolltext)
                                    End If

                                End If
                            End If

                            If EigenschaftenNichtUpdaten Then
                                Protokoll.WriteEntry("Eigenschaften sollen niemals angepasst werden - Pflege ausschließlich über das Backend ist angekreuzt", 10)
                            Else
                                ' Properties need the main language. Without it the flag is
                                ' cleared, so the branch below removes the product's properties
                                ' instead of writing new ones.
                                If eigenschaften_aktualisieren AndAlso ArtSprachenPropertyList.ContainsKey(HauptspracheID) = False Then
                                    Protokoll.WriteEntry("Es sollen Eigenschaft und Eigenschaftwert geprüft werden - aber für die Hauptsprache sind keine Eigenschaft definiert. Eigenschaften für weitere Sprachen funktioniert nur, falls auch die Hauptsprache Eigenschaften hat.", 999)
                                    eigenschaften_aktualisieren = False
                                End If

                                If eigenschaften_aktualisieren Then
                                    ' Builds the property set across all languages. A '!' result
                                    ' means nothing could be transferred, and the product's
                                    ' properties are then left as they are.
                                    EigenschaftAllgemein = Shopware6_Eigenschaft_und_Eigenschaftwert_Setzen_angepasst(ArtSprachenPropertyList)
                                    If EigenschaftAllgemein = "!" Then
                                        Protokoll.WriteEntry("Eigenschaften konnten nicht übertragen werden.", 999)
                                    Else
                                        Hilfswert = Shopware6_Property_Eigenschaftsetzen(SWArtID, EigenschaftAllgemein)

                                        If Hilfswert = "!" Then
                                            Protokoll.WriteErrorEntry("Beim Anlegen der Eigenschaften gab es ein Problem.")
                                        Else
                                            Protokoll.WriteEntry("der Artikel hat Eigenschaften - die wurden angelegt.", 10)
                                        End If

                                    End If
                                Else
                                    'Eigenschaften müssen bei Nichtvorhandensein immer entfernt werden.
                                    Shopware6_Property_Eigenschaftsetzen(SWArtID, "")
                                    Protokoll.WriteEntry("Der Artikel hat keine Eigenschaften.", 10)
                                End If
                            End If

                            'Ende Eigenschaften

                            If Bildupload_Abschaltung_Truefall = False Then
                                ' Queues each filled slot with priority 10 plus the slot number
                                ' and with the slot as image position, so slot 3 gets Prio 13 and
                                ' position 3. Empty meta texts are queued as the text NULL.
                                For lCounter = 0 To 12

                                    If SQLDummyzeilen(lCounter).Datei <> "" Then

                                        SQLDummyzeilen(lCounter).Zuweisen_zu_SWID = SWArtID
                                        SQLDummyzeilen(lCounter).Bildnummer = SQLDummyzeilen(lCounter).Bildnummer
                                        SQLDummyzeilen(lCounter).Prio = 10 + lCounter
                                        SQLDummyzeilen(lCounter).BPTabelle = BPTabellenname_Auswahl.ARTIKEL
                                        SQLDummyzeilen(lCounter).BPID = BPID
                                        SQLDummyzeilen(lCounter).BPNr = SWArtnr.ToString
                                        SQLDummyzeilen(lCounter).Bildposition = lCounter

                                        If SQLDummyzeilen(lCounter).MetaTitle = "" Then SQLDummyzeilen(lCounter).MetaTitle = "NULL"

                                        If SQLDummyzeilen(lCounter).MetaAltText = "" Then SQLDummyzeilen(lCounter).MetaAltText = "NULL"

                                        MediaQueueInsert(SQLDummyzeilen(lCounter))

                                    End If

                                Next
                                Protokoll.WriteEntry("Bilder wurden in die Medienwarteschlange eingetragen.", 10)
                            Else
                                Protokoll.WriteEntry("Bilder sollen grundsätzlich im Backend gepflegt werden.", 10)
                            End If

                            'Preisregeln einpflegen
                            If Preisregel_Bedingung_immer_erfüllen Then
                                Protokoll.WriteEntry("Preisregeln sollen niemals geprüft werden", 10)
                            Else

                                Protokoll.WriteEntry("Preisregeln werden geprüft.", 10)
                                PreisregelnZeitStopper.Restart()

                                Preisregeln.Clear()

                                ' Every rule loaded before the loop is decided for each article,
                                ' so the product's prices for a rule are either written or
                                ' deleted. Rules skipped through Continue For leave the product's
                                ' prices for that rule untouched.
                                For Each drRule As DataRow In MySQLDataset.Tables("rule").Rows
                                    Preisregel_ID = drRule("id").ToString

                                    ' A rule already found switched off is deleted from the
                                    ' product as a whole, without another Firebird lookup. The
                                    ' list is declared outside this method and grows whenever a
                                    ' rule's condition reads false.
                                    If Preisregel_Nicht_Einlesen_ID_List.Contains(Preisregel_ID) Then
                                        Preisregel_Aufnehmen = False
                                        Preisregel_Löschen_Gesamt_als_Liste = True
                                        drPreisregel = Nothing
                                    Else

                                        Preisregel_Löschen_Gesamt_als_Liste = False
                                        ' Looks up the stored assignment of this rule in the main
                                        ' currency, which is compared in upper case.
                                        SQLBefehl = "select * from Preisregeln where regelid='" & Preisregel_ID & "' and WaehrungID='" & HauptwährungID.ToUpper & "';"

                                        ' With AndAlso, the second FBFillDataset only runs when
                                        ' the first one returned False, so the lookup is tried at
                                        ' most twice.
                                        If FBFillDataset("Preisregeln", 27, "", SQLBefehl, "", Nothing, Nothing) = False AndAlso
                                            FBFillDataset("Preisregeln", 27, "", SQLBefehl, "", Nothing, Nothing) = False Then
                                            Protokolltext = "2 x wurde versucht den Firebird SQL Befehl abzusetzen - kein Ergebnis erhalten:" & vbNewLine
                                            Protokolltext &= SQLBefehl
                                            Protokoll.WriteErrorEntry(Protokolltext)
                                            Continue For
                                        End If

                                        If IsNothing(FBDataset.Tables("Preisregeln")) Then
                                            Protokolltext = "2 x wurde versucht den Firebird SQL Befehl abzusetzen - kein Ergebnis erhalten:" & vbNewLine
                                            Protokolltext &= SQLBefehl
                                            Protokoll.WriteErrorEntry(Protokolltext)
                                            Continue For
                                        End If

                                        ' A shop rule without a stored assignment is reported and
                                        ' skipped, leaving the product's prices for it as they
                                        ' are.
                                        If FBDataset.Tables("Preisregeln").Rows.Count = 0 Then
                                            Protokolltext = "Kann keine Preisregelzuweisung finden - gehen Sie die Einstellungen bei Artikel -> Preisen!"
                                            ProgressB.Art = BGWProgressArt.FEHLER
                                            ProgressB.Meldung = Protokolltext
                                            BGW.ReportProgress(0, ProgressB)

                                            Protokolltext = "Es wurde eine Preisregel mit der ID: " & Preisregel_ID & " im Shop gefunden dazu gibt es aber noch keine Zuweisung." & vbNewLine
                                            Protokolltext &= "Es sieht so aus, als ob im Shop neue Preisregeln hinzugefügt wurden diese aber noch nicht im ShopConnect bekannt sind." & vbNewLine
                                            Protokolltext &= "Gehen Sie In die Artikeleinstellungen --> Staffelpreise, dann wird das angepasst. Setzen Sie die Preisregeln auf True, die Sie übernommen haben möchten."
                                            Protokoll.WriteEntry(Protokolltext, 999)

                                            Continue For
                                        End If

                                        ' Only the first matching row is used.
                                        drPreisregel = FBDataset.Tables("Preisregeln").Rows(0)
                                        Protokoll.WriteEntry("Preisregel '" & drPreisregel("REGELNAME").ToString & "' wird bearbeitet.", 10)

                                        'Prüfen ob die Regel aktiviert ist (TRUE oder FALSE -> dann die Einstellung oder andere Formel)
                                        Hilfswert = drPreisregel("PREISREGELARTIKELBEDINGUNG").ToString

                                        ' A literal 'false' deletes the rule's prices and
                                        ' remembers the rule, and 'true' takes the rule. Any other
                                        ' text is evaluated as a boolean formula for this article,
                                        ' and an evaluation error skips the rule.
                                        If Hilfswert.ToLower.Trim = "false" Then
                                            Preisregel_Aufnehmen = False
                                            Preisregel_Löschen_Gesamt_als_Liste = True
                                            If Preisregel_Nicht_Einlesen_ID_List.Contains(Preisregel_ID) = False Then Preisregel_Nicht_Einlesen_ID_List.Add(Preisregel_ID)
                                        ElseIf Hilfswert.ToLower.Trim = "true" Then
                                            Preisregel_Aufnehmen = True
                                        Else
                                            'Bedingung prüfen.
                                            LL_FXWert.Fehler_erhalten = False
                                            LL_FXWert.FeldTyp = "BOOLEAN"
                                            LL_FXWert.FXFormel = Hilfswert
                                            LL_FXWert.FXWert = ""
                                            LL_FXWert.Meldung = ""
                                            LL_FXWert.AddFeldTyp2Feldname = True
                                            LL_FXWert.Zieltabelle = "Preisregelbedingung"
                                            LL_FXWert.Zieldataset = Nothing
                                            LL_FXWert.Feldname = "Preisregelartikelbedingung"

                                            LL_FXWert = LL_GetFXValue(LL_FXWert)

                                            If LL_FXWert.Fehler_erhalten = True Then
                                                If Protokoll_Protokollierstufe > 0 Then
                                                    ProgressB.Art = BGWProgressArt.FEHLER
                                                    ProgressB.Meldung = SWArtnr & " Preisregelbedingung: Fehler beim Feld: " & LL_FXWert.Feldname & "--> Protokoll!"

                                                    BGW.ReportProgress(0, ProgressB)
                                                End If
                                                Continue For
                                            End If
                                            Preisregel_Aufnehmen = BooleanNotDBnull(LL_FXWert.FXWert, False)
                                        End If

                                    End If

                                    ' Rules that are not taken are deleted for this product. The
                                    ' third argument is True only for rules switched off as a
                                    ' whole.
                                    If Preisregel_Aufnehmen = False Then
                                        'Zum Löschen hinzufügen.
                                        Shopware6_ProductPriceRule_Delete(SWArtID, Preisregel_ID, Preisregel_Löschen_Gesamt_als_Liste)
                                    Else

                                        ' Reads up to ten tiers, 0 to 9, from the rule row. A
                                        ' start quantity of zero or less ends the tiers before
                                        ' that tier is added. An end quantity of 99999999 ends
                                        ' them after that tier. Example: tiers 1 to 9 and 10 to
                                        ' 99999999 give two entries.
                                        For lCounter = 0 To 9

                                            StruktPreisregeln.productId = SWArtID
                                            StruktPreisregeln.ruleId = Preisregel_ID
                                            StruktPreisregeln.currencyId = HauptwährungID.ToUpper

                                            If IntegerNotDBNull(drPreisregel("Linked" & lCounter.ToString), 0) = 1 Then
                                                StruktPreisregeln.linked = True
                                            Else
                                                StruktPreisregeln.linked = False
                                            End If

                                            If IntegerNotDBNull(drPreisregel("UVPLinked" & lCounter.ToString), 0) = 1 Then
                                                StruktPreisregeln.uvplinked = True
                                            Else
                                                StruktPreisregeln.uvplinked = False
                                            End If

                                            LL_FXWert.Fehler_erhalten = False
                                            LL_FXWert.FeldTyp = "INTEGER"
                                            LL_FXWert.FXFormel = drPreisregel.Item("STAFFELPREISAB" & lCounter.ToString).ToString
                                            LL_FXWert.FXWert = ""
                                            LL_FXWert.Meldung = ""
                                            LL_FXWert.AddFeldTyp2Feldname = True
                                            LL_FXWert.Zieltabelle = "Preisregelbedingung"
                                            LL_FXWert.Zieldataset = Nothing
                                            LL_FXWert.Feldname = "StaffelpreisAb" & lCounter.ToString
                                            LL_FXWert = LL_GetFXValue(LL_FXWert)

                                            StruktPreisregeln.quantityStart = IntegerNotDBNull(LL_FXWert.FXWert, 0)

                                            If StruktPreisregeln.quantityStart <= 0 Then Exit For

                                            LL_FXWert.Fehler_erhalten = False
                                            LL_FXWert.FeldTyp = "INTEGER"
                                            LL_FXWert.FXFormel = drPreisregel.Item("STAFFELPREISBIS" & lCounter.ToString).ToString
                                            LL_FXWert.FXWert = ""
                                            LL_FXWert.Meldung = ""
                                            LL_FXWert.AddFeldTyp2Feldname = True
                                            LL_FXWert.Zieltabelle = "Preisregelbedingung"
                                            LL_FXWert.Zieldataset = Nothing
                                            LL_FXWert.Feldname = "StaffelpreisBis" & lCounter.ToString
                                            LL_FXWert = LL_GetFXValue(LL_FXWert)

                                            StruktPreisregeln.quantityEnd = IntegerNotDBNull(LL_FXWert.FXWert, 0)

                                            LL_FXWert.Fehler_erhalten = False
                                            LL_FXWert.FeldTyp = "DOUBLE"
                                            LL_FXWert.FXFormel = drPreisregel.Item("STAFFELPREISBRUTTO" & lCounter.ToString).ToString
                                            LL_FXWert.FXWert = ""
                                            LL_FXWert.Meldung = ""
                                            LL_FXWert.AddFeldTyp2Feldname = True
                                            LL_FXWert.Zieltabelle = "Preisregelbedingung"
                                            LL_FXWert.Zieldataset = Nothing
                                            LL_FXWert.Feldname = "StaffelpreisBrutto" & lCounter.ToString
                                            LL_FXWert = LL_GetFXValue(LL_FXWert)

                                            StruktPreisregeln.gross = DoubleNOTDBNull(LL_FXWert.FXWert, 0)

                                            LL_FXWert.Fehler_erhalten = False
                                            LL_FXWert.FeldTyp = "DOUBLE"
                                            LL_FXWert.FXFormel = drPreisregel.Item("STAFFELPREISNETTO" & lCounter.ToString).ToString
                                            LL_FXWert.FXWert = ""
                                            LL_FXWert.Meldung = ""
                                            LL_FXWert.AddFeldTyp2Feldname = True
                                            LL_FXWert.Zieltabelle = "Preisregelbedingung"
                                            LL_FXWert.Zieldataset = Nothing
                                            LL_FXWert.Feldname = "StaffelpreisNetto" & lCounter.ToString
                                            LL_FXWert = LL_GetFXValue(LL_FXWert)

                                            StruktPreisregeln.net = DoubleNOTDBNull(LL_FXWert.FXWert, 0)

                                            'UVPBRUTTO0
                                            LL_FXWert.Fehler_erhalten = False
                                            LL_FXWert.FeldTyp = "DOUBLE"
                                            LL_FXWert.FXFormel = drPreisregel.Item("UVPBRUTTO" & lCounter.ToString).ToString
                                            LL_FXWert.FXWert = ""
                                            LL_FXWert.Meldung = ""
                                            LL_FXWert.AddFeldTyp2Feldname = True
                                            LL_FXWert.Zieltabelle = "Preisregelbedingung"
                                            LL_FXWert.Zieldataset = Nothing
                                            LL_FXWert.Feldname = "UVPBrutto" & lCounter.ToString
                                            ' An empty UVP formula gives 0 without evaluation,
                                            ' while start, end and prices are always evaluated.
                                            If LL_FXWert.FXFormel.Trim = "" Then
                                                'keine Formel
                                                LL_FXWert.FXWert = 0
                                            Else
                                                LL_FXWert = LL_GetFXValue(LL_FXWert)
                                            End If

                                            StruktPreisregeln.uvpbrutto = DoubleNOTDBNull(LL_FXWert.FXWert, 0)

                                            LL_FXWert.Fehler_erhalten = False
                                            LL_FXWert.FeldTyp = "DOUBLE"
                                            LL_FXWert.FXFormel = drPreisregel.Item("UVPNETTO" & lCounter.ToString).ToString
                                            LL_FXWert.FXWert = ""
                                            LL_FXWert.Meldung = ""
                                            LL_FXWert.AddFeldTyp2Feldname = True
                                            LL_FXWert.Zieltabelle = "Preisregelbedingung"
                                            LL_FXWert.Zieldataset = Nothing
                                            LL_FXWert.Feldname = "UVPNetto" & lCounter.ToString
                                            If LL_FXWert.FXFormel.Trim = "" Then
                                                'keine Formel
                                                LL_FXWert.FXWert = 0
                                            Else
                                                LL_FXWert = LL_GetFXValue(LL_FXWert)
                                            End If

                                            StruktPreisregeln.uvpnetto = DoubleNOTDBNull(LL_FXWert.FXWert, 0)

                                            ' A fresh 32-character hex GUID becomes the ID of each
                                            ' tier entry.
                                            StruktPreisregeln.id = Guid.NewGuid.ToString("N")

                                            Preisregeln.Add(StruktPreisregeln)

                                            ' Bei Maximalzahl
                                            If StruktPreisregeln.quantityEnd = 99999999 Then Exit For
                                        Next
                                    End If

                                Next

                                ProductPricesZeitStopper.Restart()
                                ' Nothing is sent when no rule produced a tier. MySQL is used only
                                ' with the setting and the Enterprise licence.
                                If Preisregeln.Count > 0 Then
                                    If MySQLAuchPriceRuleBenutzen = False Or CSProgrammLizenz.EnterpriseEdition = False Then
                                        Shopware6_ProductPriceRule_Update(SWArtID, Preisregeln)
                                        Protokoll.WriteEntry("Preisregeln über API übertragen: " & ProductPricesZeitStopper.Elapsed.TotalMilliseconds.ToString & " ms", 10)
                                    Else
                                        Shopware6_ProductPriceRule_Update_MySQL(SWArtID, Preisregeln)
                                        Protokoll.WriteEntry("Preisregeln über MySQL übertragen: " & ProductPricesZeitStopper.Elapsed.TotalMilliseconds.ToString & " ms", 10)
                                    End If

                                End If

                                ProductPricesZeitStopper.Stop()

                                Protokoll.WriteEntryProcedure("Zeit für die Übertragung der Preisregeln / Staffelpreis: " & PreisregelnZeitStopper.ElapsedMilliseconds.ToString & " ms", 10)

                                PreisregelnZeitStopper.Stop()

                            End If

                            If ZubehörNichtUpdaten Then
                                Protokoll.WriteEntry("Zubehör soll niemals geprüft werden", 10)
                            Else

                                CrossSellingStopper.Restart()
                                ZubehörPosition = 0
                                SWZubehörGrupp_Liste.Clear()

                                ' Walks the accessory rows whose ZArtNr is this article's number.
                                ' ZubehörPosition counts these rows and serves as the fallback
                                ' position.
                                BPArtikelZusaetze.Indices.Item("ZArtNr").Select()
                                BPArtikelZusaetze.SetKey()
                                BPArtikelZusaetze.KeyFieldCount = 1
                                BPArtikelZusaetze.Fields("ZArtNr").AsString = SWArtnr
                                BPArtikelZusaetze.GotoKey()
                                ' Zubehörartikel suchen
                                Do While BPArtikelZusaetze.Fields("ZArtNr").Text = SWArtnr And
                                BPArtikelZusaetze.Eof = False
                                    ZubehörPosition += 1

                                    ' Dazu die Artikelnummer des Zubehörartikels nehmen.
                                    BPZubehörArtnr = BPArtikelZusaetze.Fields("ArtNR").Text

                                    'Sonderzuweisung
                                    LL_GetVariables_From_BP("ARTIKELZUSAETZE", "ARTIKELZUSAETZE",
                                                  True, SachwortSuchen, False, True)

                                    ' BPArtikel2 is positioned on the accessory article by number,
                                    ' while BPArtikel stays on the main article.
                                    BPArtikel2.Indices.Item("Nr").Select()
                                    BPArtikel2.SetKey()
                                    BPArtikel2.Fields("ARTNR").AsString = BPZubehörArtnr

                                    If BPArtikel2.GotoKey() = False Then
                                        Protokolltext = "Der Zubehörartikel: " & BPZubehörArtnr & " zum Artikel: " &
                                                    SWArtnr & " kann nicht gefunden werden."
                                        Protokoll.WriteErrorEntry(Protokolltext)
                                    Else

                                        ' The cross-selling group ID is derived from the accessory
                                        ' row's ID, and the assigned product's shop ID from the
                                        ' accessory article's BP ID.
                                        ProductCrossSellingID = GenerateIDfromBPID(BPTabellenname_Auswahl.ARTIKELZUSAETZE, CLng(BPArtikelZusaetze.Fields("ID").Value), IDCrypt, 1)
                                        ZuzuweisendeArtikelID = GenerateIDfromBPID(BPTabellenname_Auswahl.ARTIKEL, CLng(BPArtikel2.Fields("ID").Value), IDCrypt, 1)

                                        LL_FXWert.Fehler_erhalten = False
                                        LL_FXWert.FeldTyp = "BOOLEAN"
                                        LL_FXWert.FXFormel = ZubehörÜbernehmenFeldzuweisung
                                        LL_FXWert.FXWert = ""
                                        LL_FXWert.Meldung = ""
                                        LL_FXWert.AddFeldTyp2Feldname = True
                                        LL_FXWert.Zieltabelle = "Zubehör"
                                        LL_FXWert.Zieldataset = Nothing
                                        LL_FXWert.Feldname = "ZubehörÜbernehmen"
                                        LL_FXWert = LL_GetFXValue(LL_FXWert)
                                        ZubehörÜbernehmen = CBool(LL_FXWert.FXWert)

                                        If ZubehörÜbernehmen = False Then
                                            ' When the take-over formula is false, the accessory
                                            ' is removed from every cross-selling group of this
                                            ' product. Its pair is not recorded, so the cleanup
                                            ' after the loop would remove it as well.
                                            MySQLBefehl = "delete product_cross_selling_assigned_products FROM `product_cross_selling_assigned_products` INNER JOIN `product_cross_selling` On (`product_cross_selling_assigned_products`.`cross_selling_id` = `product_cross_selling`.`id`) where product_cross_selling.product_id=unhex('" & SWArtID & "') and product_cross_selling_assigned_products.product_id=unhex('" & ZuzuweisendeArtikelID & "');"
                                            MySQLExecuteSQLNonQuery(MySQLBefehl, False)
                                            Protokoll.WriteEntry("Die Bedingung (Formel), dass das Zubehör übernommen werden soll ist nicht erfüllt. Ist dieses Zubehör früher zugewiesen gewesen, dann wurde es nun gelöscht.", 10)
                                            GoTo Nächstes_Zubehör
                                        End If

                                        Protokoll.WriteEntry("Die Bedingung, dass das Zubehör: " & BPZubehörArtnr & " zugewiesen werden soll ist erfüllt.", 10)

                                        'Zubehörgruppe ermitteln und ggf. Übersetzung in weitere Sprachen vornehmen.
                                        SQLBefehl = "Select Feldzuweisung from Feldzuweisungen where Feldzuweisungen.Feldname='ArtikelZubehörgruppeBez' and Feldzuweisungen.Sprache='" & HauptspracheID.ToUpper & "';"

                                        ' The group name for the main language comes from that
                                        ' language's ArtikelZubehörgruppeBez assignment, and an
                                        ' empty result falls back to ZUBEHÖR.
                                        Zubehörgruppe = FBGetOneStringValue(SQLBefehl, "FEHLERFEHLERFEHLER", Nothing)

                                        LL_FXWert.Fehler_erhalten = False
                                        LL_FXWert.FeldTyp = "STRING"
                                        LL_FXWert.FXFormel = Zubehörgruppe
                                        LL_FXWert.FXWert = ""
                                        LL_FXWert.Meldung = ""
                                        LL_FXWert.AddFeldTyp2Feldname = True
                                        LL_FXWert.Zieltabelle = "Zubehör"
                                        LL_FXWert.Zieldataset = Nothing
                                        LL_FXWert.Feldname = "ZubehörGruppe"
                                        LL_FXWert = LL_GetFXValue(LL_FXWert)
                                        HauptSpracheZubehörgruppe = CStr(LL_FXWert.FXWert).Trim

                                        If HauptSpracheZubehörgruppe = "" Then
                                            Protokoll.WriteErrorEntry("Fehler beim Versuch für die Hauptsprache die Zubehörgruppe zu benennen - hier wird 'ZUBEHÖR' festgelegt.")
                                            HauptSpracheZubehörgruppe = "ZUBEHÖR"
                                        End If

                                        MySQLBefehl = "Select"
                                        MySQLBefehl &= " hex(`product_cross_selling`.`id`) As `ID`"
                                        MySQLBefehl &= " from `product_cross_selling_translation`"
                                        MySQLBefehl &= " INNER Join `product_cross_selling` ON (`product_cross_selling_translation`.`product_cross_selling_id` = `product_cross_selling`.`id`)"
                                        MySQLBefehl &= " WHERE"
                                        MySQLBefehl &= " `product_cross_selling_translation`.`name` = '" & MySqlHelper.EscapeString(HauptSpracheZubehörgruppe) & "' AND "
                                        MySQLBefehl &= " `product_cross_selling`.`product_id` = unhex('" & SWArtID & "') AND "
                                        MySQLBefehl &= " `product_cross_selling_translation`.`language_id` = unhex('" & HauptspracheID & "');"

                                        'Zubehörgruppe prüfen, ob es die schon gibt...
                                        Hilfswert = MySQLGetStringVALUE(MySQLBefehl)
                                        Protokoll.WriteEntry("Zubehörgruppe prüfen, ob es die schon gibt..." & vbNewLine & MySQLBefehl, 10)

                                        ' A group with that name that already exists for the
                                        ' product is reused, and its ID replaces the derived one,
                                        ' so later accessories in the same group land there too.
                                        ' Otherwise the group is created with the derived ID.
                                        If Hilfswert = "" Then
                                            Protokoll.WriteEntry("Die Zubehörgruppe: " & HauptSpracheZubehörgruppe & " gibt es nicht nicht - wird nun angelegt.", 10)
                                            Shopware6_CrossSellingGruppe_Update(SWArtID, HauptSpracheZubehörgruppe, HauptspracheID, ZubehörPosition, ProductCrossSellingID)
                                        Else
                                            Protokoll.WriteEntry("Die Zubehörgruppe: " & HauptSpracheZubehörgruppe & " wurde gefunden mit der ID: " & Hilfswert, 10)
                                            ProductCrossSellingID = Hilfswert
                                        End If

                                        ' Each other language gets its own group name. If no
                                        ' translation with that name exists, the group's
                                        ' translation in that language is deleted and written
                                        ' again.
                                        For Each HauptsprachenZubehörgruppeAuchInAnderenSprachen As String In ShopSprachenIDListe
                                            If HauptsprachenZubehörgruppeAuchInAnderenSprachen <> HauptspracheID Then

                                                SQLBefehl = "Select Feldzuweisung from Feldzuweisungen where Feldzuweisungen.Feldname='ArtikelZubehörgruppeBez' and Feldzuweisungen.Sprache='" & HauptsprachenZubehörgruppeAuchInAnderenSprachen.ToUpper & "';"
                                                AndereSpracheZubehörgruppe = FBGetOneStringValue(SQLBefehl, "FEHLERFEHLERFEHLER", Nothing)
                                                LL_FXWert.Fehler_erhalten = False
                                                LL_FXWert.FeldTyp = "STRING"
                                                LL_FXWert.FXFormel = AndereSpracheZubehörgruppe
                                                LL_FXWert.FXWert = ""
                                                LL_FXWert.Meldung = ""
                                                LL_FXWert.AddFeldTyp2Feldname = True
                                                LL_FXWert.Zieltabelle = "Zubehör"
                                                LL_FXWert.Zieldataset = Nothing
                                                LL_FXWert.Feldname = "ZubehörGruppe"
                                                LL_FXWert = LL_GetFXValue(LL_FXWert)
                                                AndereSpracheZubehörgruppe = CStr(LL_FXWert.FXWert).Trim

                                                If AndereSpracheZubehörgruppe = "" Then
                                                    Protokoll.WriteErrorEntry("Fehler beim Versuch die Artikelzubehörgruppe für die Sprache: " & HauptsprachenZubehörgruppeAuchInAnderenSprachen & " zu ermitteln. Die Gruppe wird 'ZUBEHÖR' benannt.")
                                                    AndereSpracheZubehörgruppe = "ZUBEHÖR"
                                                Else
                                                    Protokoll.WriteEntry("Die Zubehörgruppe in der anderen Sprache lautet: " & AndereSpracheZubehörgruppe, 10)
                                                End If

                                                'Prüfen, ob die Zubehörgruppe in der jeweiligen Sprache vorhanden ist.
                                                MySQLBefehl = "Select "
                                                MySQLBefehl &= " Hex(`product_cross_selling`.`id`) As `ID`"
                                                MySQLBefehl &= " FROM `product_cross_selling_translation`"
                                                MySQLBefehl &= " INNER Join `product_cross_selling` ON (`product_cross_selling_translation`.`product_cross_selling_id` = `product_cross_selling`.`id`)"
                                                MySQLBefehl &= " WHERE"
                                                MySQLBefehl &= " `product_cross_selling_translation`.`name` = '" & MySqlHelper.EscapeString(AndereSpracheZubehörgruppe) & "' AND "
                                                MySQLBefehl &= " `product_cross_selling`.`product_id` = unhex('" & SWArtID & "') AND "
                                                MySQLBefehl &= " `product_cross_selling_translation`.`language_id` = unhex('" & HauptsprachenZubehörgruppeAuchInAnderenSprachen & "');"

                                                Hilfswert = MySQLGetStringVALUE(MySQLBefehl)

                                                If Hilfswert = "" Then

                                                    MySQLBefehl = "Delete from product_cross_selling_translation where language_id=unhex('" & HauptsprachenZubehörgruppeAuchInAnderenSprachen & "') and product_cross_selling_id=unhex('" & ProductCrossSellingID & "');"

                                                    MySQLExecuteSQLNonQuery(MySQLBefehl, False)
                                                    Shopware6_CrossSellingGruppe_Update(SWArtID, AndereSpracheZubehörgruppe, HauptsprachenZubehörgruppeAuchInAnderenSprachen, ZubehörPosition, ProductCrossSellingID)

                                                End If

                                            End If
                                        Next

                                        ' Pairs recorded here survive the cleanup after the loop,
                                        ' which deletes every assignment of this product that is
                                        ' not in the list. The pair is recorded before the
                                        ' waiting-table jump, so accessories that are still
                                        ' waiting are not removed.
                                        SWZubehörGrupp_Liste.Add(ProductCrossSellingID.ToLower & "," & ZuzuweisendeArtikelID.ToLower)

                                        LL_FXWert.Fehler_erhalten = False
                                        LL_FXWert.FeldTyp = "INTEGER"
                                        LL_FXWert.FXFormel = ZubehörPositionFeldzuweisung
                                        LL_FXWert.FXWert = ""
                                        LL_FXWert.Meldung = ""
                                        LL_FXWert.AddFeldTyp2Feldname = True
                                        LL_FXWert.Zieltabelle = "Zubehör"
                                        LL_FXWert.Zieldataset = Nothing
                                        LL_FXWert.Feldname = "ZubehörPosition"
                                        LL_FXWert = LL_GetFXValue(LL_FXWert)
                                        tmpZahl = IntegerNotDBNull(LL_FXWert.FXWert, 0)

                                        ' Example: a position formula giving 5 uses 5, while a
                                        ' result of 0 uses the row count, so the third accessory
                                        ' row gets 3.
                                        If tmpZahl > 0 Then
                                            ZubehörPosition_Prio = tmpZahl
                                        Else
                                            ZubehörPosition_Prio = ZubehörPosition
                                            Protokoll.WriteEntry("Eine Position konnte nicht erkannt werden - es wird die ArtikelZubehörGruppeposition verwendet", 999)
                                        End If

                                        'Vor der Abfrage prüfen, ob der Zubehörartikel schon einmal gefunden worden ist.
                                        If ProductIDBereitsGeprüftList.Contains(ZuzuweisendeArtikelID) = False Then

                                            MySQLBefehl = "Select hex(id) as id" &
                                                    " from product where product.id=unhex('" & ZuzuweisendeArtikelID & "');"
                                            Hilfswert = MySQLGetStringVALUE(MySQLBefehl)

                                            If Hilfswert = "" Then
                                                'Wenn nicht, Eintrag in Warteliste des Hauptartikels
                                                Shopware6_Wartetabelle_Eintragen(SWArtID, SWArtnr, ZuzuweisendeArtikelID, BPZubehörArtnr, ProductCrossSellingID, Wartetabelle_Bereich.ZUBEHÖR, ZubehörPosition_Prio)

                                                Protokoll.WriteEntry("Den Artikel, der als Zubehör zugewiesen werden soll gibt es im Shop noch gar nicht - er wird für die spätere Zuweisung nach hinten gestellt.", 10)
                                                GoTo Nächstes_Zubehör

                                            End If

                                            ProductIDBereitsGeprüftList.Add(ZuzuweisendeArtikelID)
                                        End If

                                        ' An existing assignment only gets its position updated; a
                                        ' missing one is added through the API or through MySQL.
                                        MySQLBefehl = "Select hex(id) from product_cross_selling_assigned_products where product_id=unhex('" & ZuzuweisendeArtikelID.ToLower & "') and cross_selling_id=unhex('" & ProductCrossSellingID.ToLower & "');"

                                        Hilfswert = MySQLGetStringVALUE(MySQLBefehl)

                                        If Hilfswert = "" Then

                                            Protokoll.WriteEntry("Der Zubehörartikel ist der Gruppe noch nicht zugewiesen - das erfolgt nun." & vbNewLine & MySQLBefehl, 10)

                                            ' Inside the IDE the MySQL path is forced, and the
                                            ' variable stays True for the rest of the pass.
                                            If IsIde() Then MySQLZubehoerBenutzen = True
                                            ProductCrossSellingZeitStopper.Restart()
                                            If MySQLZubehoerBenutzen = False Or CSProgrammLizenz.EnterpriseEdition = False Then

                                                Shopware6_CrossSelling_Update(SWArtID, ProductCrossSellingID, ZuzuweisendeArtikelID, ZubehörPosition_Prio)

                                                Protokoll.WriteEntry("Zubehör über API hinzugefügt: " & ProductCrossSellingZeitStopper.Elapsed.TotalMilliseconds.ToString & " ms", 10)
                                            Else
                                                Shopware6_CrossSelling_Update_MySQL(SWArtID, ProductCrossSellingID, ZuzuweisendeArtikelID, ZubehörPosition_Prio)

                                                Protokoll.WriteEntry("Zubehör über MySQL übertragen: " & ProductCrossSellingZeitStopper.Elapsed.TotalMilliseconds.ToString & " ms", 10)
                                            End If

                                            ProductCrossSellingZeitStopper.Stop()

                                        Else
                                            ' The position is rewritten on every pass, so a
                                            ' changed position formula also takes effect for
                                            ' accessories already assigned.
                                            MySQLBefehl = "update product_cross_selling_assigned_products set position=" & CStr(ZubehörPosition_Prio) & " where product_cross_selling_assigned_products.id=unhex('" & Hilfswert.ToLower & "');"

                                            MySQLExecuteSQLNonQuery(MySQLBefehl, False)
                                            Protokoll.WriteEntry("Das Zubehör war schon zugewiesen - nun wurde die Position neu gesetzt" & vbNewLine & MySQLBefehl, 10)
                                        End If
                                    End If

Nächstes_Zubehör:
                                    BPArtikelZusaetze.Next()

                                Loop

                                'Zubehörliste überprüfen - alle im Shop zugewiesenen Zubehörartikel ansehen, ob es sie noch gibt - sonst löschen
                                MySQLBefehl = "Select hex(product_cross_selling_assigned_products.id) as id, hex(product_cross_selling_assigned_products.cross_selling_id) as csi, hex(product_cross_selling_assigned_products.product_id) as pid FROM"
                                MySQLBefehl &= " `product_cross_selling_assigned_products` "
                                MySQLBefehl &= " LEFT OUTER JOIN `product_cross_selling` ON (`product_cross_selling_assigned_products`.`cross_selling_id` = `product_cross_selling`.`id`)"
                                MySQLBefehl &= " where "
                                MySQLBefehl &= " product_cross_selling.product_id=unhex('" & SWArtID.ToLower & "');"

                                Protokoll.WriteEntry("Alle Zubehörartikel dieses Artikels zusammensuchen - dann wird geprüft, ob es ein bislang zugewiesenes Zubehör gibt, das nun nicht mehr zugewiesen sein darf." & vbNewLine & MySQLBefehl, 10)

                                ' The cleanup compares each stored 'group,product' pair, in lower
                                ' case, with the pairs recorded for this article, and deletes the
                                ' assigned row by its ID within its group.
                                MySQLFillDataset("product_cross_selling_assigned_products", 38, "", MySQLBefehl, "")

                                If IsNothing(MySQLDataset.Tables("product_cross_selling_assigned_products")) = False Then
                                    For Each drZubehörliste As DataRow In MySQLDataset.Tables("product_cross_selling_assigned_products").Rows
                                        If SWZubehörGrupp_Liste.Contains(drZubehörliste.Item("csi").ToString.ToLower & "," & drZubehörliste.Item("pid").ToString.ToLower) = False Then
                                            Protokoll.WriteEntry("Es wurde ein Zubehör gefunden, das nicht mehr zugewiesen sein soll - es wird im Shop entfernt.", 10)
                                            Shopware6_CrossSelling_Delete(drZubehörliste.Item("csi").ToString.ToLower, drZubehörliste.Item("id").ToString.ToLower)
                                        End If
                                    Next
                                End If
                                Protokoll.WriteEntryProcedure("Zeit für die Übertragung des Zubehörs: " & CrossSellingStopper.ElapsedMilliseconds.ToString & " ms", 10)

                                CrossSellingStopper.Stop()

                            End If

                            'Artikel - Varianten: Standardvariante beim Hauptartikel eintragen
                            If Das_Shopware_Feld_Ist_Vorhanden.Contains("product.main_variant_id") Then
                                ' Only runs when the shop has product.main_variant_id. Every
                                ' remembered main article number is looked up. Successful updates
                                ' are collected first and removed after the loop, because a
                                ' Hashtable may not be changed while it is being enumerated.
                                VarAusenlisteErledigt.Clear()
                                For Each VarEintrag As DictionaryEntry In VarAusenliste
                                    MySQLBefehl = "SELECT HEX(id) FROM product WHERE product.product_number='" & MySqlHelper.EscapeString(VarEintrag.Key.ToString) & "';"
                                    HauptartikelSWID = MySQLGetStringVALUE(MySQLBefehl)
                                    If HauptartikelSWID <> "" Then
                                        MySQLBefehl = "Update product set main_variant_id=unhex('" & VarEintrag.Value.ToString & "') where product.id=unhex('" & HauptartikelSWID & "');"
                                        ' A main product that is not yet in the shop, or a failed
                                        ' update, keeps the entry for the next article.
                                        If MySQLExecuteSQLNonQuery(MySQLBefehl, False) Then
                                            VarAusenlisteErledigt.Add(VarEintrag.Key.ToString)
                                        End If
                                    End If
                                Next
                                For Each Erledigt As String In VarAusenlisteErledigt
                                    VarAusenliste.Remove(Erledigt)
                                Next
                            End If

                            ' A 1900 change date is replaced by the BP record's current LtzAend.
                            If ArtikelLtzAend = CDate("1.1.1900") Then
                                ArtikelLtzAend = DateNOTDBNull(BPArtikel.Fields("LtzAend").Value, #1/1/1900#)
                            End If

                            SQLBefehl = "Select swid from sync_s_products where swid='" & SWArtID & "';"

                            ' The default text comes back when the shop-side row is missing, and
                            ' the row is then inserted; otherwise it is updated. Either way its
                            ' CHANGE becomes '0' and it gets the BP change date.
                            Hilfswert = FBGetOneStringValue(SQLBefehl, "FEHLERFEHLERFEHLER", Nothing)

                            If Hilfswert <> "FEHLERFEHLERFEHLER" Then
                                SQLBefehl = "update sync_s_products set ltzaend='" & ArtikelLtzAend.ToString & "',change='0' where swid='" & SWArtID & "';"
                            Else
                                SQLBefehl = "insert into sync_s_products (change,swid,ltzaend,product_number) " &
                                            "values ('0','" & SWArtID & "','" & ArtikelLtzAend.ToString &
                                            "','" & SWArtnr.Replace("'", "''") & "');"
                            End If

                            FBExecuteSQLNonQuery(SQLBefehl, Nothing, "")

                            'Hier bekommt der Artikel das Datum der Synchronisation.
                            SQLBefehl = "update SYNC_N_ARTIKEL set ltzsync='" & SyncDatum.ToString("yyyy.MM.dd HH:mm:ss") &
                                                         "' where sync_n_artikel.swid='" & SWArtID & "';"

                            FBExecuteSQLNonQuery(SQLBefehl, Nothing, "")

                            ' Applies the created and updated dates. Unless assignments replaced
                            ' them, the values set at the start of the article are passed.
                            Shopware6_Updated_Created_DatumAktualisieren(Shopware6_Tabellennamen.PRODUCT, CreatedDate, UpdatedDate, SWArtID)

                            'Blockweiseupload Anzahl abarbeiten
                            BlockuploadZähler += 1

                            ' The block counter is raised only for articles that reach this point,
                            ' so skipped, put-back and failed articles do not use up the limit.
                            ' When SWArtURL_in_BPArtikel names a BP field, the product's detail
                            ' URL is written back into it.
                            If Not (SWArtURL_in_BPArtikel.ToUpper = "NIE" Or SWArtURL_in_BPArtikel = "") Then

                                Hilfswert = Shopadresse

                                If Hilfswert.EndsWith("\") = False And Hilfswert.EndsWith("/") = False Then
                                    Hilfswert &= "/"
                                End If
                                Hilfswert &= "detail/"

                                ' Example: a shop address without a trailing slash gets '/', then
                                ' 'detail/', and then the 32-character product ID; an address
                                ' ending in '\' or '/' is used as it is.
                                ArtikelURL = Hilfswert & SWArtID

                                Try
                                    If BPArtikel2.IsRanged = True Then BPArtikel2.CancelRange()
                                    BPArtikel2.First()
                                    BPArtikel2.Indices.Item("Nr").Select()
                                    BPArtikel2.SetKey()
                                    BPArtikel2.Fields("ArtNr").AsString = SWArtnr.ToString
                                    If BPArtikel2.GotoKey Then
                                        ' The record's current change date is read and set back
                                        ' after the edit, with automatic dating switched off.
                                        ' Writing the URL therefore does not give the article a
                                        ' new LtzAend, which would bring it back into the next
                                        ' pass's range.
                                        ArtikelLtzAend = DateNOTDBNull(BPArtikel2.Fields("LtzAend").Value, #1/1/1900#)
                                        BPArtikel2.Edit()
                                        BPArtikel2.AutoSetSatzDatum = False
                                        BPArtikel2.Fields(SWArtURL_in_BPArtikel).Text = ArtikelURL
                                        BPArtikel2.SetupLtzAendDat(ArtikelLtzAend)

                                        BPArtikel2.Post()
                                    Else
                                        Protokoll.WriteErrorEntry("Beim Artikel: " & SWArtnr.ToString & " sollte eigentlich die URL: " & ArtikelURL & " hinterlegt werden - der Artikel wurde aber nicht gefunden.")
                                    End If

                                Catch ex As Exception
                                    Protokoll.WriteErrorEntry("Ein Fehler ist aufgetreten beim Versuch die Artikel-URL beim Artikel in büro+ zu hinterlegen." & ex.Message)
                                End Try
                                ' Automatic dating is switched on again even when writing the URL
                                ' failed.
                                BPArtikel2.AutoSetSatzDatum = True

                            End If

                        End If
                    End If
                End If

Nächster_Artikel:
                If BGW.CancellationPending Then
                    e.Cancel = True
                    Exit Sub
                End If

                ' Clearing here means that only a jump to Artikel_Zurückstellen reaches the next
                ' test with the ID still set.
                Artikelreinfolge_Prio_Falsche_Folge = ""

Artikel_Zurückstellen:
                ' For a put-back new article, the shop product is deleted so that a later pass can
                ' insert it again from scratch. An existing article is left as it is.
                If Artikelreinfolge_Prio_Falsche_Folge <> "" And NeueArtikel Then
                    Protokoll.WriteErrorEntry(Protokolltext)
                    Protokoll.WriteEntry("ArtikelNr: " & SWArtnr & " hat Probleme beim Upload gemacht - mögliche Reste im Shop werden gelöscht für einen erneuten Uploadversuch", 999)
                    Shopware6_Product_Delete(Artikelreinfolge_Prio_Falsche_Folge)
                    Artikelreinfolge_Prio_Falsche_Folge = ""
                End If

                ArtikelAnzahl_counter += 1
                ProgressB.Art = BGWProgressArt.FORTSCHRITTSANZEIGE
                ProgressB.Counter = ArtikelAnzahl_counter
                ProgressB.Rekordanzahl = ArtikelAnzahl
                ProgressB.Labeltext = "Artikel: "

                If ArtikelAnzahl > 0 Then
                    BGW.ReportProgress(0, ProgressB)
                End If

                Protokoll.WriteEntry("Artikel: " & SWArtnr.ToString & " bearbeitet: " & ArtikelAnzahl_counter.ToString & " / " & ArtikelAnzahl.ToString, 999)

                If BGW.CancellationPending Then
                    e.Cancel = True
                    Exit Sub
                End If

                ' Stops after the configured number of uploaded articles, unless the last row was
                ' just done. BlockuploadZähler set to -100 tells the end of the method not to
                ' advance the last-success time, so the next pass scans the same date range again.
                If ArtikelBlockuploadInt > 0 AndAlso BlockuploadZähler = ArtikelBlockuploadInt AndAlso ArtikelAnzahl_counter <> ArtikelAnzahl Then
                    Protokoll.WriteEntry("Es wurden nun: " & BlockuploadZähler.ToString & " Datensätze im Shop hinzugefügt / aktualisiert. Der Blockupload ist eingeschaltet - hier wird abgebrochen.", 999)
                    ProgressB.Art = BGWProgressArt.DGVSTATUSMELDUNG_GELB
                    ProgressB.DGVStatusmeldung = BlockuploadZähler.ToString & " Datensätze bearbeitet - Blockupload eingeschaltet - Upload unterbrochen."
                    BGW.ReportProgress(0, ProgressB)
                    BlockuploadZähler = -100
                    Exit For
                End If

            Next

        End If

        ' Reports once per pass when the shop has properties assigned to no product, unless that
        ' warning is switched off.
        If KeineWarnungEigenschaftenProtokollieren = False AndAlso Eigenschaften_ohne_Zuweisung().Count > 0 Then
            ProgressB.Art = BGWProgressArt.DGVSTATUSMELDUNG_GELB
            ProgressB.DGVStatusmeldung = "Es gibt Eigenschaften im Shop, die keinem Artikel zugewiesen sind."
            BGW.ReportProgress(0, ProgressB)
        End If

        'Verwaiste Artikel finden und im Shop löschen
        SQLBefehl = "Select swid from sync_s_products where sync_s_products.change='D' and swid<>'';"
        ' Deletion pass over shop-side rows marked 'D'. It also runs when no article was pending,
        ' but not after a cancellation or an error jump.
        FBFillDataset("sync_s_products", 210, "", SQLBefehl, "", Nothing, Nothing)
        If FBDataset.Tables("sync_s_products").Rows.Count <> 0 Then

            ArtikelAnzahl_counter = 0
            For Each drBPArtikel In FBDataset.Tables("sync_s_products").Rows
                SWArtID = drBPArtikel("swid").ToString
                ' Only 32-character IDs are handled. The last eight characters, from position 25
                ' on, are read as the BP record ID, and -1 is used for the lookup when they do not
                ' parse.
                If SWArtID.Length = 32 Then
                    Try
                        BPID = CInt(Mid(SWArtID, 25))
                    Catch ex As Exception
                        BPID = -1
                    End Try

                    BPArtikel.Indices.Item("id").Select()
                    BPArtikel.SetKey()
                    BPArtikel.Fields("id").Value = BPID
                    ' An article still present in BP with its webshop flag set is never deleted,
                    ' only reported. Otherwise the shop product is deleted; on success its sync
                    ' row is removed and the ID leaves the confirmed-products cache.
                    If BPArtikel.GotoKey AndAlso BooleanNotDBnull(BPArtikel.Fields(BPArtikel_Webshopkennzeichenfeld).Value, False) Then
                        Protokolltext = "Artikel: " & BPArtikel.Fields("ArtNr").Value.ToString & " - der Artikel mit der Shopware ID: " & SWArtID & " steht zum Löschen an - er ist aber im büro+ noch vorhanden." & vbNewLine
                        Protokolltext &= "Dieser Artikel wird nicht gelöscht. - Führen Sie einen DBSync durch."
                        ProgressB.Art = BGWProgressArt.FEHLER
                        ProgressB.Meldung = "Artikel-Löschen " & StringNOTDBNull(BPArtikel.Fields("artnr").Value, "") & " nicht löschbar -> Protokoll!"
                        BGW.ReportProgress(0, ProgressB)
                        Protokoll.WriteErrorEntry(Protokolltext)
                    ElseIf Shopware6_Product_Delete(SWArtID) = "!" Then
                        Protokolltext = "Artikel: (ProductDelete) Beim Löschen des Artikels im Shop mit der ID: " & SWArtID & " (" & StringNOTDBNull(BPArtikel.Fields("Artnr").Text, "") & ") ist ein Fehler aufgetreten. Der nächste Artikel wird bearbeitet!"
                        Protokoll.WriteErrorEntry(Protokolltext)
                        ProgressB.Art = BGWProgressArt.FEHLER
                        ProgressB.Meldung = "Artikel-Löschen: Löschfehler -> Protokoll!"
                        BGW.ReportProgress(0, ProgressB)
                    Else
                        SQLBefehl = "Delete from sync_s_products where sync_s_products.swid='" & drBPArtikel("swid").ToString & "';"
                        FBExecuteSQLNonQuery(SQLBefehl, Nothing, "")
                        ProductIDBereitsGeprüftList.Remove(SWArtID)
                    End If
                End If

                ArtikelAnzahl_counter += 1
                ProgressB.Art = BGWProgressArt.FORTSCHRITTSANZEIGE
                ProgressB.Counter = ArtikelAnzahl_counter
                ProgressB.Rekordanzahl = ArtikelAnzahl
                ProgressB.Labeltext = "Artikel löschen: "
                If BGW.CancellationPending Then
                    e.Cancel = True
                    Exit Sub
                End If
            Next
        End If

        ' Only a complete pass stores LetzerSyncArtikelN, the time taken before the range scan. A
        ' block-limited pass keeps the old value, so the next pass covers the same range.
        If BlockuploadZähler = -100 Then
            Protokoll.WriteEntry("Das Datum der letzten erfolgreichen Synchronisation wird nicht aktualisiert - es folgen beim nächsten Abgleich weitere Datensätze.", 999)
        Else
            FBSetProgrammParameter("SYNCZEIT_ART_LTZERFOLG", FBProgramParameterType.DATE, LetzerSyncArtikelN, "APPPARAMETER", Nothing)
        End If

        e.Result = 100
        If BGW.CancellationPending Then
            e.Cancel = True
            Exit Sub
        End If

        Exit Sub

GehezuFehler_DoWorkUpdateArtikel:
        ' Reached from failed product inserts, updates and translation writes. The message
        ' prepared before the jump is logged, and the pass ends without the deletion pass and
        ' without advancing the last-success time.
        Protokoll.WriteErrorEntry(Protokolltext)

        If BGW.CancellationPending Then
            e.Cancel = True
            Exit Sub
        End If
        e.Result = 100

    End Sub
End Class
