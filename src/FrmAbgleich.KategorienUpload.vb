' Runs as the DoWork handler of a background worker and pushes changed article categories from the
' BPArtikelkategorien table into the shop's category and category_translation tables. It first
' copies every category changed since the last successful run into the Firebird mirror
' SYNC_N_ARTIKELKATEGORIEN. It then calls BP_SW_DBCompare and works from the change markers 'N',
' 'C' and 'D' in the two mirror tables. Each new or changed row, taken in order of level and
' position, gets its field values from formula assignments and is created or updated through the
' Shopware6_Category_* helpers. It then gets one translation pass per shop language and may queue
' an image. Rows marked 'D' in SYNC_S_CATEGORIES are deleted in the shop, and only a run that is
' not cancelled stores its start time as the lower bound for the next run.
Imports BpNT
Imports System.Data.SqlClient
Imports System.Reflection.Emit
Imports System.Security.AccessControl
Imports System.Threading
Imports combit.ListLabel19
Imports FirebirdSql.Data.FirebirdClient
Imports Microsoft
Imports Microsoft.VisualBasic
Imports MySql.Data.MySqlClient
Imports PureComponents.EntrySet
Imports SautinSoft
Imports System.Security.Cryptography
Imports System.Text.Encoding
Imports System.Web.HttpUtility

Partial Public Class FrmAbgleich
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Handles DoWork, so it runs off the UI thread. Every status line and counter reaches the form
    ''' through BW.ReportProgress with the BGWProgress object. A pending cancel is checked after
    ''' each mirror row, each field assignment and each category, and it ends the method without
    ''' writing SYNCZEIT_KAT_LTZERFOLG.
    ''' </summary>
    Private Sub BGWUP_ArtikelKategorien_DoWork(sender As Object, e As System.ComponentModel.DoWorkEventArgs) Handles BGWUP_ArtikelKategorien.DoWork

        ' Media queue entry for the category image; it is reset for every category and only handed
        ' to MediaQueueInsert when Datei ends up non-empty.
        Dim IMEX_NEW As MdlMediaQueue.MediaQueueInsertStrukt

        Dim BW As ComponentModel.BackgroundWorker
        ' The sender is the worker itself; it is needed for ReportProgress and
        ' CancellationPending.
        BW = sender

        Dim SyncZeit_Kategorien_LtzErfolg As Date
        ' Lower bound of the change window. The same parameter is written back with Jetzt at the
        ' very end, so a cancelled run repeats the same window next time.
        SyncZeit_Kategorien_LtzErfolg = CDate(FBGetProgrammParameter("SYNCZEIT_KAT_LTZERFOLG", FBProgramParameterType.DATE, "APPPARAMETER", Nothing))

        Dim Jetzt As Date
        Dim FKlärung As String
        ' Key passed to GenerateIDfromBPID when the shop id of each category is built from its ID.
        FKlärung = FBHashGetProgrammParameter("IDCRYPTO", FBProgramParameterType.STRING).ToString

        Dim SQL As String
        Dim SQLString As String

        Dim Anlegen As Boolean
        Dim SpracheFehlt As Boolean

        Dim Ebene As Integer
        Dim Pos As Integer

        Dim AfterSWID As String
        Dim WarteBis As Date
        Dim TMPString As String
        Dim LongVar As Long

        Dim BGWProgress As mdlAllgemein.BGWProgress
        BGWProgress = New mdlAllgemein.BGWProgress

        ' Names of the shop tables whose field assignments are needed; filled once before the
        ' category loop.
        Dim ZBGes As New HashSet(Of String)
        Dim FelderHashset As New HashSet(Of String)
        Dim Felder As String

        Dim ArtikelZeit As New Stopwatch

        Dim Readrow As DataRow

        ' KatFelder holds the base category fields and KatSprFelder the fields of one language;
        ' both are rebuilt for every category or language.
        Dim KatFelder As New SortedDictionary(Of String, Object)
        Dim KatSprFelder As New SortedDictionary(Of String, Object)
        ' Collects the assignments whose name contains custom: for one language; they are merged
        ' into the stored customFields JSON.
        Dim CustomFelder As New Hashtable

        Dim CustomFieldsJSON As String
        Dim SWRESTReturn As String

        ' A single JSON object reused for every category and language; each use loads the stored
        ' custom_fields into it first.
        Dim customFields As New Chilkat.JsonObject
        Dim Idx As Integer
        Dim FeldName As String

        Dim ChilkatStrukt As ChilkatJSonObjectFeldNameInhaltStrukt

        Dim KatDS As DataRow
        Dim FXFormel As String

        Dim LtzAend As Date

        Dim LeseZeiger As Integer
        Dim RecordANZAHL As Integer

        Dim PictureURL As String
        ' When true, category images are maintained in the shop backend. SC6_BILD then yields an
        ' empty file and the meta title and alt text are cleared, so no media queue entry is made.
        Dim PictureKat As Boolean = CBool(FBHashGetProgrammParameter("Bilder_Kategorien_Im_Backend_Pflegen", FBProgramParameterType.BOOLEAN))

        Dim GesamtZeit As New Stopwatch
        GesamtZeit.Restart()

        Dim LogEintrag As String

        ' Placeholder dates. They are only replaced when the field mapping supplies created_at or
        ' updated_at, and they are reset for every category before being passed to
        ' Shopware6_Updated_Created_DatumAktualisieren.
        Dim Record_Updated As Date = CDate("01.01.1923 01:02:03")
        Dim Record_Created As Date = CDate("01.01.1923 01:02:03")

        Dim LtzSync As Date

        ' One-shot switch. When set, all mirror rows changed since RedoArtikelkategorienDatum are
        ' forced back to 'C', and the switch is then reset to False.
        Dim RedoArtikelkategorien As Boolean = CBool(FBGetProgrammParameter("RedoArtikelkategorien", FBProgramParameterType.BOOLEAN, "APPPARAMETER", Nothing))
        Dim RedoArtikelkategorienDatum As Date = CDate(FBGetProgrammParameter("RedoArtikelkategorienDatum", FBProgramParameterType.DATE, "APPPARAMETER", Nothing))

        ' Together with the Enterprise licence, this picks the direct MySQL update helper instead
        ' of Shopware6_Category_Update for existing categories and for translations of new ones.
        Dim ArtikelkategorienUpdateAktivieren As Boolean = CBool(FBHashGetProgrammParameter("EntUpdateArtKatUseMySQL", FBProgramParameterType.BOOLEAN))
        Dim ArtikelkategorienSpracheUpdateAktivieren As Boolean = CBool(FBHashGetProgrammParameter("EntUpdateArtKatSpracheUseMySQL", FBProgramParameterType.BOOLEAN))

        Dim GeleseneAnzahl As Integer
        Dim ChunkZähler As Integer
        ' Chunk size for ReadFieldListValuesChunk; up to 10000 records are fetched per call.
        Dim MaximaleVarianzen As Short = 10000

        Dim hilfsliste As New List(Of String)

        Dim RetValue As Object
        Dim Werte As Array
        Dim resultfields() As Object
        Dim I As Integer

        Dim LLKatFelder As String
        Dim FeldlistenCursor As Integer

        Dim BPID As Integer
        Dim KatNr As Integer
        Dim SWID As String

        Dim ParentKatNr As Integer
        Dim ParentSWID As String

        Dim LLFelderListe As New HashSet(Of String)

        ' Describes which mirror tables and key fields BP_SW_DBCompare compares, and from which
        ' date.
        Dim Tabellenvergleich As MdlGlobal6.BP_SW_Tabellenvergleich_sync_struct

        Dim Eintrag As DictionaryEntry

        Dim ArtikelKategorieFehler As Boolean

        Protokoll.WriteEntryProcedure("Es werden alle Artikelkategorieänderungen ab: " & SyncZeit_Kategorien_LtzErfolg.ToString & " geprüft", 999)

        ' Restricts the LtzAend index to the window from the last successful run up to Jetzt.
        ' Jetzt is captured here rather than at the end, so changes made while this run is busy
        ' fall into the next window.
        BPArtikelkategorien.First()
        BPArtikelkategorien.Indices("LtzAend").Select()
        BPArtikelkategorien.SetRangeStart()
        BPArtikelkategorien.Fields("LtzAend").AsDateTime = SyncZeit_Kategorien_LtzErfolg
        BPArtikelkategorien.SetRangeEnd()
        Jetzt = Now
        BPArtikelkategorien.Fields("LtzAend").AsDateTime = Jetzt
        BPArtikelkategorien.ApplyRange()

        ' The order of this list fixes the indexes used below: 0 ID, 1 Nr, 2 LtzAend, 3 BazPath, 4
        ' NrPath, 5 Index, 6 ParentNR.
        FeldlistenCursor = BPArtikelkategorien.AcquireFieldList("ID:Integer,Nr:Integer,LtzAend:DateTime,BazPath:String,NrPath:String,Index:Integer,ParentNR:Integer")

        GeleseneAnzahl = 0
        ChunkZähler = 0

        Do
            ' GeleseneAnzahl receives the number of records in the returned array. A chunk of 0
            ' ends the loop, so an empty range writes nothing to the mirror.
            RetValue = BPArtikelkategorien.ReadFieldListValuesChunk(FeldlistenCursor, MaximaleVarianzen, GeleseneAnzahl)
            If GeleseneAnzahl = 0 Then
                Exit Do
            End If

            Werte = CType(RetValue, Array)

            For I = 0 To GeleseneAnzahl - 1
                resultfields = CType(Werte.GetValue(I), Object())

                ' Firebird upsert keyed on SWID: a category already in the mirror is overwritten
                ' and a new one is inserted. WSHOPKZ is always written as 1.
                SQL = "update or insert into SYNC_N_ARTIKELKATEGORIEN (SWID,KATNR,BPID,PARENTNR,LTZAEND,BAZPATH,EBENE,POS,WSHOPKZ) values "
                SQL &= "("
                ' SWID is built from the record's ID (index 0) by GenerateIDfromBPID with the key
                ' read at the start.
                SQL = SQL & "'" & GenerateIDfromBPID(BPTabellenname_Auswahl.ARTIKELKATEGORIEN, CLng(resultfields(0)), FKlärung, 1) & "',"
                SQL = SQL & resultfields(1).ToString & ","
                SQL = SQL & resultfields(0).ToString & ","
                SQL = SQL & resultfields(6).ToString & ","
                SQL = SQL & "'" & resultfields(2).ToString & "',"

                ' The path is stripped of HTML and its single quotes are doubled so it fits inside
                ' the quoted SQL literal; for example, O'Neil becomes O''Neil.
                TMPString = resultfields(3).ToString
                TMPString = StripHTML(TMPString)
                TMPString = Replace(TMPString, "'", "''")
                SQL = SQL & "'" & TMPString & "',"

                ' The level (EBENE) is the number of slashes in the trimmed number path; a path
                ' with two slashes gives level 2.
                SQL = SQL & CountChars(resultfields(4).ToString.Trim, "/"c).ToString & ","
                SQL = SQL & resultfields(5).ToString & ","
                SQL &= "1"
                SQL &= ") matching (SWID);"

                FBExecuteSQLNonQuery(SQL, Nothing, "")

                ' Cancelling here leaves the mirror partly updated. Because the window bound is
                ' not saved, the next run reads the same range again.
                If BW.CancellationPending Then
                    e.Cancel = True
                    Exit Sub
                End If
            Next

            ChunkZähler += 1
        Loop

        ' Logs the total size of the mirror, not just the rows touched in this run.
        LogEintrag = FBGetRecordcount("SYNC_N_ARTIKELKATEGORIEN", "", Nothing).ToString & " Artikelkategorien in Vergleichstabelle vorhanden."
        Protokoll.WriteEntry(LogEintrag, 999)

        Tabellenvergleich.BPTabellenname = "SYNC_N_ARTIKELKATEGORIEN"
        Tabellenvergleich.BPFeldname = "SWID"
        Tabellenvergleich.SWTabellenname = "SYNC_S_CATEGORIES"
        Tabellenvergleich.SWFeldname = "SWID"
        Tabellenvergleich.Prüfdatum_String = CStr(SyncZeit_Kategorien_LtzErfolg)
        ' Compares the two mirror tables on SWID from the last successful sync date. The queries
        ' below then select only by the change column values 'N', 'C', 'D' and '0'.
        BP_SW_DBCompare(Tabellenvergleich)

        If RedoArtikelkategorien Then
            LogEintrag = "Es sollen ALLE Kategorien ab: " & RedoArtikelkategorienDatum.ToString & " synchronisiert werden - unabhängig, ob die geändert wurden oder nicht."
            ' The redo notice is shown as a yellow status line so it stands out from the normal
            ' counts.
            BGWProgress.Art = mdlAllgemein.BGWProgressArt.DGVSTATUSMELDUNG_GELB
            BGWProgress.DGVStatusmeldung = LogEintrag
            BW.ReportProgress(0, BGWProgress)

            ' Only rows marked unchanged ('0') with LTZAEND at or after the redo date are switched
            ' to 'C'. Clearing LTZSYNC makes the skip test below treat them as never synced.
            SQL = "update sync_n_artikelkategorien set ltzsync=NULL,change='C' where sync_n_artikelkategorien.ltzaend >=cast('" & RedoArtikelkategorienDatum.ToString & "' as timestamp) and sync_n_artikelkategorien.change='0';"
            FBExecuteSQLNonQuery(SQL, Nothing, "")

            ' Reset right after marking, so the redo happens only once.
            FBSetProgrammParameter("RedoArtikelkategorien", FBProgramParameterType.BOOLEAN, False, "APPPARAMETER", Nothing)
        End If

        LogEintrag = "Artikelkategorien:"
        ' The new and changed counts come from the BP-side mirror; the deletion count comes from
        ' the shop-side mirror SYNC_S_CATEGORIES.
        LogEintrag = LogEintrag & " neu(" & FBGetIntegerVALUE("select count(*) as anz from sync_n_artikelkategorien where sync_n_artikelkategorien.change='N';", Nothing).ToString & ")"
        LogEintrag = LogEintrag & " - geändert(" & FBGetIntegerVALUE("select count(*) as anz from sync_n_artikelkategorien where sync_n_artikelkategorien.change='C';", Nothing).ToString & ")"
        LogEintrag = LogEintrag & " - zu löschen(" & FBGetIntegerVALUE("select count(*) as anz from sync_s_categories where sync_s_categories.change='D';", Nothing).ToString & ")"

        BGWProgress.Art = mdlAllgemein.BGWProgressArt.DGVSTATUSMELDUNG
        BGWProgress.DGVStatusmeldung = LogEintrag
        BW.ReportProgress(0, BGWProgress)

        ' Ordering by level and then position handles every parent before its children and each
        ' earlier sibling before later ones. This way a parent or predecessor has already been
        ' written to the shop when a later category names it.
        SQL = "Select SWID,BPID,KATNR,change,ltzaend,ParentNr,Ebene,Pos,ltzsync from sync_n_ArtikelKategorien where sync_n_artikelkategorien.change='N' or sync_n_artikelkategorien.change='C' order by sync_n_artikelkategorien.Ebene,sync_n_artikelkategorien.Pos;"
        FBFillDataset("sync_n_ArtikelKategorien", 70, "", SQL, "", Nothing, Nothing)

        ' The table was filled as sync_n_ArtikelKategorien. DataTableCollection matches names
        ' case-insensitively when there is no exact match, so the upper-case name finds it.
        RecordANZAHL = FBDataset.Tables("SYNC_N_ARTIKELKATEGORIEN").Rows.Count

        ' Resets the progress bar to 0 of RecordANZAHL before the first category.
        BGWProgress.Art = mdlAllgemein.BGWProgressArt.FORTSCHRITTSANZEIGE
        BGWProgress.Counter = 0
        BGWProgress.Rekordanzahl = RecordANZAHL
        BGWProgress.Labeltext = "Artikelkategorien: "
        BW.ReportProgress(0, BGWProgress)

        If RecordANZAHL <> 0 Then

            ZBGes.Clear()
            ZBGes.Add("category")
            ZBGes.Add("category_translation")

            FelderHashset.Clear()
            ' Returns the source fields that the category and category_translation assignments
            ' use; they are joined into one comma list.
            FelderHashset = GetBenötigteZuweisungsVariablen(ZBGes, Nothing, "ARTIKELKATEGORIEN", "", True, Nothing)
            Felder = String.Join(",", FelderHashset)
            ' ID, NR and INDEX are read whatever the assignments need. The whole list becomes the
            ' single entry of LLFelderListe.
            Felder = "ARTIKELKATEGORIEN.ID:Integer,ARTIKELKATEGORIEN.NR:Integer,ARTIKELKATEGORIEN.INDEX:Integer," & Felder
            LLKatFelder = Felder

            LLFelderListe.Clear()
            LLFelderListe.Add(LLKatFelder)

            LeseZeiger = 0

            For Each Readrow In FBDataset.Tables("sync_n_ArtikelKategorien").Rows

                ' Both stopwatches restart for each category, so the KATEGORIEZEIT log times are
                ' milliseconds since this category started.
                ArtikelZeit.Restart()
                GesamtZeit.Restart()

                Protokoll.WriteEntry("----------------------------         nächste Kategorie wird geprüft        ---------------------------", 999)

                ' Reset so that a date from the previous category's mapping is not applied to this
                ' one.
                Record_Updated = CDate("01.01.1923 01:02:03")
                Record_Created = CDate("01.01.1923 01:02:03")

                BPID = CInt(Readrow("BPID"))
                KatNr = CInt(Readrow("KATNR"))
                SWID = Readrow("SWID").ToString
                LtzAend = CDate(Readrow("LTZAEND").ToString)
                Ebene = CInt(Readrow("Ebene"))
                Pos = CInt(Readrow("Pos"))
                ParentKatNr = CInt(Readrow("PARENTNR"))
                ' A NULL LTZSYNC becomes 1900-01-01. The year > 1910 tests separate never-synced
                ' rows from synced ones.
                LtzSync = DateNOTDBNull(Readrow("LTZSYNC").ToString, #1/1/1900#)

                ' The header line shows the last sync only when one exists, and it is padded with
                ' dashes to 130 characters.
                TMPString = "----------     ARTIKELKATEGORIE: " & CStr(KatNr) & "   letzte Änderung im büro+: " & LtzAend.ToString & "  "
                If Year(LtzSync) > 1910 Then
                    TMPString = TMPString & " zuletzt synchronisiert: " & LtzSync.ToString & "  "
                End If
                TMPString = TMPString.PadRight(130, "-"c)
                Protokoll.WriteEntry(TMPString, 999)

                ' A changed row is skipped only when it has been synced and that sync is newer
                ' than its last change. For example, LTZSYNC 10:00 and LTZAEND 09:00 with CHANGE
                ' 'C' is skipped; an 'N' row is never skipped here.
                If Year(LtzSync) > 1910 AndAlso (LtzSync > LtzAend And Readrow("CHANGE").ToString.Trim = "C") Then
                    Protokoll.WriteEntry("Die Artikelkategorie wurde bereits synchronisiert und wird hier übersprungen." & vbCrLf, 999)
                Else
                    ' This processing start time is what gets stored as LTZSYNC at the end. An
                    ' edit made afterwards therefore gives LTZAEND > LTZSYNC and is not skipped
                    ' next time.
                    LtzSync = Now

                    ' Defaults for the media queue entry. Datei stays empty, so nothing is queued,
                    ' unless the SC6_BILD assignment sets it.
                    IMEX_NEW.Datei = ""
                    IMEX_NEW.MetaAltText = "NULL"
                    IMEX_NEW.MetaTitle = "NULL"

                    ' The LtzAend range set at the start would still restrict the table, so it is
                    ' dropped before the lookup by ID.
                    If BPArtikelkategorien.IsRanged Then
                        BPArtikelkategorien.CancelRange()
                    End If

                    BPArtikelkategorien.Indices("ID").Select()
                    BPArtikelkategorien.SetKey()
                    BPArtikelkategorien.Fields("ID").AsInteger = BPID

                    ' When the record is missing, nothing is sent, and neither the shop-side
                    ' mirror nor LTZSYNC is updated for this row.
                    If Not BPArtikelkategorien.GotoKey Then
                        LogEintrag = "Es gab einen Fehler: Die Kategorie mit der ID: " & BPID.ToString & "(sollte KatNr: " & KatNr.ToString & " sein) kann nicht gefunden werden."
                        Protokoll.WriteErrorEntry(LogEintrag)
                    Else
                        Protokoll.WriteEntry("Kategorie: " & StringNOTDBNull(BPArtikelkategorien.Fields("BazPath").Text, ""), 999)
                        Protokoll.WriteEntry(vbCrLf, 999)

                        ' Called with the located record current, before any formula below is
                        ' evaluated.
                        LL_GetVariables_From_BP("ARTIKELKATEGORIEN", "ARTIKELKATEGORIEN", True, LLFelderListe, False, True)

                        ' For a new row, the category is created only if no category row with that
                        ' id exists yet. For a changed row, it is created when the id read back
                        ' differs from SWID, which includes an empty result.
                        If Readrow("CHANGE").ToString = "N" Then
                            TMPString = MySQLGetStringVALUE("Select hex(id) from category where category.id=unhex('" & SWID & "');").ToLower
                            If TMPString <> "" Then
                                Anlegen = False
                            Else
                                Anlegen = True
                            End If
                        Else
                            TMPString = MySQLGetStringVALUE("Select hex(id) from category where category.id=unhex('" & SWID & "');").ToLower
                            If TMPString <> SWID Then
                                Anlegen = True
                            Else
                                Anlegen = False
                            End If
                        End If

                        KatFelder.Clear()

                        For Each KatDS In FBDataset.Tables("Feldzuweisungen_category").Rows
                            ' Assignments flagged FELDNOUPDATE are applied only when the category
                            ' is being created, never on updates.
                            If Not (KatDS("FELDNOUPDATE").ToString.ToUpper = "TRUE" And Not Anlegen) Then
                                FXFormel = CStr(KatDS("Feldzuweisung"))

                                ' LL_FXWert is shared state, so every input and output member is
                                ' reset before each evaluation. This keeps the previous field's
                                ' result or error from carrying over.
                                LL_FXWert.Fehler_erhalten = False
                                LL_FXWert.FeldTyp = KatDS("FELDTYP").ToString.ToUpper
                                LL_FXWert.FXFormel = FXFormel
                                LL_FXWert.FXWert = ""
                                LL_FXWert.Meldung = ""
                                LL_FXWert.AddFeldTyp2Feldname = True
                                LL_FXWert.Zieltabelle = "Artikelkategorien"
                                LL_FXWert.Zieldataset = Nothing
                                LL_FXWert.Feldname = KatDS("Feldname").ToString

                                LL_FXWert = LL_GetFXValue(LL_FXWert)

                                ' A failed formula leaves the field out entirely; the form is only
                                ' told when the log level is above 0.
                                If LL_FXWert.Fehler_erhalten Then
                                    If Protokoll_Protokollierstufe > 0 Then
                                        BGWProgress.Art = mdlAllgemein.BGWProgressArt.FEHLER
                                        BGWProgress.Meldung = KatNr.ToString & " Fehler beim Feld: " & LL_FXWert.Feldname & "--> Protokoll!"
                                        BW.ReportProgress(0, BGWProgress)
                                    End If
                                Else
                                    If LL_FXWert.Meldung <> "" Then
                                        BGWProgress.Art = mdlAllgemein.BGWProgressArt.FEHLER
                                        BGWProgress.Meldung = LL_FXWert.Meldung
                                        BW.ReportProgress(0, BGWProgress)
                                    End If

                                    ' Only string fields flagged HTML are converted from RTF to
                                    ' HTML; HTML_SCHRIFTART is passed on as the text "TRUE" or
                                    ' "FALSE".
                                    If LL_FXWert.FeldTyp = "STRING" AndAlso KatDS("HTML").ToString.ToUpper = "TRUE" Then
                                        If KatDS("HTML_SCHRIFTART").ToString.ToUpper = "TRUE" Then
                                            LL_FXWert.FXWert = ConvertRTF2HTML(CStr(LL_FXWert.FXWert), "TRUE")
                                        Else
                                            LL_FXWert.FXWert = ConvertRTF2HTML(CStr(LL_FXWert.FXWert), "FALSE")
                                        End If
                                    End If

                                    ' Image, meta and date assignments are taken out of the field
                                    ' list; every other field goes into KatFelder.
                                    Select Case KatDS("FELDNAME").ToString
                                        Case "SC6_BILD"
                                            ' An assignment that does not start with (BLOB) or
                                            ' Link: and is not KEIN is logged and left out, so
                                            ' Datei keeps its empty default. KEIN itself is
                                            ' non-empty and is copied into Datei.
                                            If PictureKat Then
                                                PictureURL = ""
                                            Else
                                                PictureURL = CStr(LL_FXWert.FXWert).Trim
                                                If Not PictureURL.ToUpper.StartsWith("(BLOB)") And Not PictureURL.ToUpper.StartsWith("LINK:") And PictureURL.ToUpper <> "KEIN" Then
                                                    Protokoll.WriteErrorEntry("Falsche Zuweisung beim Feld: SC6_KATEGORIEBILD - die Feldzuweisung fängt nicht mit 'Link:' oder einem Bildfeld aus büro+ oder dem Wort 'KEIN' an sondern so: " & PictureURL)
                                                    Exit Select
                                                End If
                                            End If
                                            IMEX_NEW.Datei = PictureURL

                                        ' Meta title and alt text are ignored here and collected
                                        ' per language in the translation pass.
                                        Case "SC6_BILD_META_TITLE", "SC6_BILD_META_ALTTEXT"

                                        Case "created_at"
                                            Record_Created = CDate(LL_FXWert.FXWert)

                                        Case "updated_at"
                                            Record_Updated = CDate(LL_FXWert.FXWert)

                                        ' On a duplicate field name the first value wins. The
                                        ' Catch logs a value that cannot be added and carries on
                                        ' with the next assignment.
                                        Case Else
                                            Try
                                                If Not KatFelder.ContainsKey(LL_FXWert.Feldname) Then
                                                    KatFelder.Add(LL_FXWert.Feldname, LL_FXWert.FXWert)
                                                End If
                                            Catch ex As Exception
                                                LogEintrag = "Kategorie: " & KatNr.ToString & ": Es gab einen Fehler ein Feldwert bei category hinzuzufügen: " & LL_FXWert.Feldname & " - " & LL_FXWert.FXWert.ToString & vbCrLf & ex.Message
                                                Protokoll.WriteErrorEntry(LogEintrag)
                                            End Try
                                    End Select
                                End If
                            End If

                            If BW.CancellationPending Then
                                e.Cancel = True
                                Exit Sub
                            End If
                        Next

                        ' A top-level category (parent number 0) gets an explicit NULL parent.
                        ' Otherwise the parent's SWID is looked up in the mirror; if it is not
                        ' found, the parent field is left out and the empty ParentSWID is passed
                        ' to Shopware6_Category_Insert.
                        If ParentKatNr = 0 Then
                            KatFelder.Add("n_parent_id", "NULL")
                            ParentSWID = ""
                        Else
                            SQL = "Select swid from sync_n_artikelkategorien where KatNr=" & ParentKatNr.ToString & ";"
                            ParentSWID = FBGetOneStringValue(SQL, "", Nothing)
                            If ParentSWID <> "" Then
                                KatFelder.Add("s_parent_id", ParentSWID)
                            End If
                        End If

                        AfterSWID = ""
                        ' The category is placed after the nearest earlier sibling, meaning the
                        ' same parent and level with the highest position below its own. With
                        ' siblings at positions 1, 3 and 5, the one at 5 follows the one at 3;
                        ' position 0 or no earlier sibling gives an empty after-id.
                        If Pos = 0 Then
                            AfterSWID = ""
                        Else
                            SQL = "select first 1 swid from sync_n_artikelkategorien where sync_n_artikelkategorien.parentnr=" & ParentKatNr.ToString & " and pos<" & Pos.ToString & " AND Ebene=" & Ebene.ToString & " order by pos DESC;"
                            AfterSWID = FBGetOneStringValue(SQL, "", Nothing)
                        End If

                        If AfterSWID = "" Then
                            KatFelder.Add("n_after_category_id", "")
                        Else
                            KatFelder.Add("s_after_category_id", AfterSWID)
                        End If

                        If BW.CancellationPending Then
                            e.Cancel = True
                            Exit Sub
                        End If

                        ArtikelKategorieFehler = False

                        ' A new category is created in two steps: an empty skeleton under its
                        ' parent, then its fields in the main language. A "!" from a helper marks
                        ' a failure, which stops this category before its translations.
                        If Anlegen Then
                            Protokoll.WriteEntry("KATEGORIEZEIT: Kategoriegerüst wird neu angelegt - " & GesamtZeit.ElapsedMilliseconds.ToString & " ms", 10)

                            If Shopware6_Category_Insert(SWID, ParentSWID) = "!" Then
                                LogEintrag = "Kategorie: " & KatNr.ToString & ": Beim Anlegen eines leeren Grundgerüstes für eine neue Kategorie ist ein Fehler aufgetreten - die nächste Kategorie wird bearbeitet!"
                                Protokoll.WriteErrorEntry(LogEintrag)
                                BGWProgress.Art = mdlAllgemein.BGWProgressArt.FEHLER
                                BGWProgress.Meldung = "Kat " & KatNr.ToString & " neu anlegen Fehler -> Protokoll!"
                                BW.ReportProgress(0, BGWProgress)
                                ArtikelKategorieFehler = True
                            Else
                                Protokoll.WriteEntry("KATEGORIEZEIT: Kategoriegerüst wird mit Daten gefüllt - " & GesamtZeit.ElapsedMilliseconds.ToString & " ms", 10)

                                ' The second step writes KatFelder, including the parent and
                                ' after-category entries, in the main language HauptspracheID.
                                If Shopware6_Category_Update(SWID, HauptspracheID, KatFelder, Nothing) = "!" Then
                                    LogEintrag = "Kategorie: " & KatNr.ToString & ": (Category add) Beim Setzen weiterer Felder im leeren Grundgerüstes der Kategorie ist ein Fehler aufgetreten - die nächste Kategorie wird bearbeitet!"
                                    Protokoll.WriteErrorEntry(LogEintrag)
                                    BGWProgress.Art = mdlAllgemein.BGWProgressArt.FEHLER
                                    BGWProgress.Meldung = "Kat " & KatNr.ToString & " neu anlegen Fehler -> Protokoll!"
                                    BW.ReportProgress(0, BGWProgress)
                                    ArtikelKategorieFehler = True
                                End If
                            End If
                        Else
                            Protokoll.WriteEntry("KATEGORIEZEIT: Kategorie bereits vorhanden - Anpassungen - " & GesamtZeit.ElapsedMilliseconds.ToString & " ms", 10)

                            ' The MySQL helper is used only when the MySQL update option is on and
                            ' the licence is Enterprise; in every other case the REST update runs.
                            If Not ArtikelkategorienUpdateAktivieren Or Not CSProgrammLizenz.EnterpriseEdition Then
                                If Shopware6_Category_Update(SWID, HauptspracheID, KatFelder, Nothing) = "!" Then
                                    LogEintrag = "Kategorie: " & KatNr.ToString & ": (Category update) Beim Setzen weiterer Felder im Grundgerüstes der Kategorie ist ein Fehler aufgetreten - die nächste Kategorie wird bearbeitet!"
                                    Protokoll.WriteErrorEntry(LogEintrag)
                                    BGWProgress.Art = mdlAllgemein.BGWProgressArt.FEHLER
                                    BGWProgress.Meldung = "Kat " & KatNr.ToString & " Updatefehler -> Protokoll!"
                                    BW.ReportProgress(0, BGWProgress)
                                    ArtikelKategorieFehler = True
                                End If
                            Else
                                If Shopware6_Category_Update_MySQL(SWID, HauptspracheID, KatFelder, Nothing) = "!" Then
                                    LogEintrag = "Kategorie: " & KatNr.ToString & ": (Category Update via MySQL) Beim Setzen weiterer Felder im Grundgerüstes der Kategorie ist ein Fehler aufgetreten - die nächste Kategorie wird bearbeitet!"
                                    Protokoll.WriteErrorEntry(LogEintrag)
                                    BGWProgress.Art = mdlAllgemein.BGWProgressArt.FEHLER
                                    BGWProgress.Meldung = "Kat " & KatNr.ToString & " Updatefehler -> Protokoll!"
                                    BW.ReportProgress(0, BGWProgress)
                                    ArtikelKategorieFehler = True
                                End If
                            End If
                        End If

                        ' Translations, image queueing and the mirror bookkeeping run only when
                        ' the base category was written without error. A failed category keeps its
                        ' old LTZSYNC and is tried again.
                        If Not ArtikelKategorieFehler Then

                            Protokoll.WriteEntry("KATEGORIEZEIT: Kategorie wurde gefüllt - Übersetzungen folgen - " & GesamtZeit.ElapsedMilliseconds.ToString & " ms", 10)

                            ' After a successful write, the parent's child_count is set to the
                            ' number of categories in the shop that now name it as parent.
                            If ParentSWID <> "" Then
                                LongVar = MySQLGetLongVALUE("select count(*) as anz  from category where category.parent_id=unhex('" & ParentSWID & "');")
                                MySQLExecuteSQLNonQuery("Update category set category.child_count=" & LongVar.ToString & " where category.id = unhex('" & ParentSWID & "');", False)
                            End If

                            If Anlegen Then
                                LogEintrag = "Kategorie: " & KatNr.ToString & ": wurde neu angelegt."
                            Else
                                LogEintrag = "Kategorie: " & KatNr.ToString & ": wurde aktualisiert."
                            End If

                            Protokoll.WriteEntry("KATEGORIEZEIT: " & LogEintrag & " - Übersetzungen folgen - " & GesamtZeit.ElapsedMilliseconds.ToString & " ms", 10)

                            ' Cleared from "NULL" to empty so the language loop can append to
                            ' them; they go back to "NULL" before queueing if no language supplied
                            ' a value.
                            IMEX_NEW.MetaAltText = ""
                            IMEX_NEW.MetaTitle = ""

                            ' Each shop language gets its own field set; only assignments whose
                            ' SPRACHE, in lower case, equals the language id are evaluated.
                            For Each ShopSpracheID In ShopSprachenIDListe

                                KatSprFelder.Clear()
                                CustomFelder.Clear()

                                For Each KatDS In FBDataset.Tables("Feldzuweisungen_categorytrans").Rows
                                    If StringNOTDBNull(KatDS("SPRACHE"), "").ToLower = ShopSpracheID AndAlso Not (KatDS("FELDNOUPDATE").ToString.ToUpper = "TRUE" And Not Anlegen) Then
                                        FXFormel = CStr(KatDS("Feldzuweisung"))

                                        LL_FXWert.Fehler_erhalten = False
                                        LL_FXWert.FeldTyp = KatDS("FELDTYP").ToString.ToUpper
                                        LL_FXWert.FXFormel = FXFormel
                                        LL_FXWert.FXWert = ""
                                        LL_FXWert.Meldung = ""
                                        LL_FXWert.AddFeldTyp2Feldname = True
                                        LL_FXWert.Zieltabelle = "Artikelkategorie Sprachen"
                                        LL_FXWert.Zieldataset = Nothing
                                        LL_FXWert.Feldname = KatDS("Feldname").ToString

                                        LL_FXWert = LL_GetFXValue(LL_FXWert)

                                        If LL_FXWert.Fehler_erhalten Then
                                            If Protokoll_Protokollierstufe > 0 Then
                                                BGWProgress.Art = mdlAllgemein.BGWProgressArt.FEHLER
                                                BGWProgress.Meldung = KatNr.ToString & " Fehler beim Feld: " & LL_FXWert.Feldname & "--> Protokoll!"
                                                BW.ReportProgress(0, BGWProgress)
                                            End If
                                        Else
                                            If LL_FXWert.Meldung <> "" Then
                                                BGWProgress.Art = mdlAllgemein.BGWProgressArt.FEHLER
                                                BGWProgress.Meldung = LL_FXWert.Meldung
                                                BW.ReportProgress(0, BGWProgress)
                                            End If

                                            If LL_FXWert.FeldTyp = "STRING" AndAlso KatDS("HTML").ToString.ToUpper = "TRUE" Then
                                                If KatDS("HTML_SCHRIFTART").ToString.ToUpper = "TRUE" Then
                                                    LL_FXWert.FXWert = ConvertRTF2HTML(CStr(LL_FXWert.FXWert), "TRUE")
                                                Else
                                                    LL_FXWert.FXWert = ConvertRTF2HTML(CStr(LL_FXWert.FXWert), "FALSE")
                                                End If
                                            End If

                                            ' Names containing custom: go to CustomFelder and end
                                            ' up in the customFields JSON rather than in the
                                            ' translation fields.
                                            If LL_FXWert.Feldname.Contains("custom:") Then
                                                Try
                                                    If Not CustomFelder.ContainsKey(LL_FXWert.Feldname) Then
                                                        CustomFelder.Add(LL_FXWert.Feldname, LL_FXWert.FXWert)
                                                    End If
                                                Catch ex As Exception
                                                    LogEintrag = "Kategorie: " & KatNr.ToString & ": Es gab einen Fehler ein Custom-Feldwert bei category_translate hinzuzufügen: " & LL_FXWert.Feldname & " - " & LL_FXWert.FXWert.ToString
                                                    Protokoll.WriteErrorEntry(LogEintrag)
                                                End Try
                                            ElseIf LL_FXWert.Feldname.Contains("SC6_BILD_META_TITLE") Then
                                                If PictureKat Then
                                                    IMEX_NEW.MetaTitle = ""
                                                ElseIf CStr(LL_FXWert.FXWert).Trim <> "" Then
                                                    If IMEX_NEW.MetaTitle <> "" Then
                                                        IMEX_NEW.MetaTitle &= "@@@"
                                                    End If
                                                    IMEX_NEW.MetaTitle &= ShopSpracheID & ":" & CStr(LL_FXWert.FXWert).Trim
                                                End If
                                            ElseIf LL_FXWert.Feldname.Contains("SC6_BILD_META_ALTTEXT") Then
                                                If PictureKat Then
                                                    IMEX_NEW.MetaAltText = ""
                                                ElseIf CStr(LL_FXWert.FXWert).Trim <> "" Then
                                                    If IMEX_NEW.MetaAltText <> "" Then
                                                        IMEX_NEW.MetaAltText &= "@@@"
                                                    End If
                                                    IMEX_NEW.MetaAltText &= ShopSpracheID & ":" & CStr(LL_FXWert.FXWert).Trim
                                                End If
                                            ElseIf LL_FXWert.Feldname <> "created_at" AndAlso LL_FXWert.Feldname <> "updated_at" Then
                                                Try
                                                    If Not KatSprFelder.ContainsKey(LL_FXWert.Feldname) Then
                                                        ' A < in s_name is removed and reported as an error,
                                                        ' but the cleaned name is still sent.
                                                        If LL_FXWert.Feldname = "s_name" And LL_FXWert.FXWert.ToString.Contains("<") Then
                                                            LogEintrag = "Im Kategorienamen : " & LL_FXWert.FXWert.ToString & " ist ein < Zeichen enthalten - das ist nicht zulässig! (Shopsprache: " & ShopSpracheID & ")"
                                                            LL_FXWert.FXWert = LL_FXWert.FXWert.ToString.Replace("<", "")
                                                            BGWProgress.Art = mdlAllgemein.BGWProgressArt.FEHLER
                                                            BGWProgress.Meldung = LogEintrag
                                                            BW.ReportProgress(0, BGWProgress)
                                                        End If
                                                        KatSprFelder.Add(LL_FXWert.Feldname, LL_FXWert.FXWert)
                                                    End If
                                                Catch ex As Exception
                                                    LogEintrag = "Kategorie: " & KatNr.ToString & ": Es gab einen Fehler ein Feldwert bei category_translate hinzuzufügen: " & LL_FXWert.Feldname & " - " & LL_FXWert.FXWert.ToString
                                                    Protokoll.WriteErrorEntry(LogEintrag)
                                                End Try
                                            End If
                                        End If
                                    End If
                                Next

                                Protokoll.WriteEntry("KATEGORIEZEIT: Prüfen, ob es in der Tabelle category_translation schon das notwendige Grundgerüst gibt - " & GesamtZeit.ElapsedMilliseconds.ToString & " ms", 10)

                                SpracheFehlt = False
                                ' The translation row is expected once the category has been
                                ' written. A missing row is polled every 250 ms for up to 60
                                ' seconds before the language counts as missing.
                                SQLString = "Select hex(category_id) as category_id from category_translation where category_translation.category_id=unhex('" & SWID & "') and language_id=unhex('" & ShopSpracheID & "');"
                                TMPString = MySQLGetStringVALUE(SQLString).ToLower

                                If TMPString = SWID.ToLower Then
                                    SpracheFehlt = False
                                Else
                                    WarteBis = DateAdd(DateInterval.Second, 60, Now)

                                    ' The poll runs only while the result is empty; a non-empty id
                                    ' that differs from SWID counts as missing at once.
                                    Do While TMPString = "" And Now < WarteBis
                                        TMPString = MySQLGetStringVALUE(SQLString).ToLower
                                        If TMPString <> "" Then
                                            Exit Do
                                        End If
                                        Thread.Sleep(250)
                                        Protokoll.WriteEntry("KATEGORIEZEIT: In der category_translation kann noch kein Eintrag gefunden werden - Shopware braucht wohl noch... Gerade 250ms gewartet - dann wird nochmals geprüft." & GesamtZeit.ElapsedMilliseconds.ToString & " ms", 10)
                                    Loop

                                    If TMPString = SWID.ToLower Then
                                        SpracheFehlt = False
                                        ' Logs roughly how many seconds the row took to appear,
                                        ' derived from the remaining time until WarteBis.
                                        LogEintrag = "Es hat ungewöhnlich lange gedauert, bis der Datensatz für die Sprache in der CategoryTrans Tabelle angelegt wurde. Zeit in Sekunden: " & (60 - ZeitdifferenzZweiUhrzeiten(WarteBis, Now)).ToString
                                        Protokoll.WriteEntryProcedure(LogEintrag, 999)
                                    Else
                                        LogEintrag = "Auch nach 60 Sekunden konnte die gesuchte Sprache der Kategorie: " & KatNr.ToString & " nicht in der Tabelle CategoryTrans gefunden werden."
                                        Protokoll.WriteErrorEntry(LogEintrag)
                                        SpracheFehlt = True
                                    End If
                                End If

                                Protokoll.WriteEntry("KATEGORIEZEIT: Ende: Prüfen, ob es in der Tabelle category_translation schon das notwendige Grundgerüst gibt - " & GesamtZeit.ElapsedMilliseconds.ToString & " ms", 10)

                                ' Loads the stored custom_fields of this category and language, so
                                ' the new custom values are merged into them rather than replacing
                                ' them.
                                SQLString = "Select custom_fields from category_translation where category_translation.category_id=unhex('" & SWID & "') and language_id=unhex('" & ShopSpracheID & "');"
                                CustomFieldsJSON = StringNOTDBNull(MySQLGetStringVALUE(SQLString), "")
                                customFields.Load(CustomFieldsJSON)

                                ' Existing values of known integer and boolean custom fields are
                                ' rewritten with their proper JSON type: "12" becomes 12, and
                                ' "TRUE" or "1" becomes true with any other text false. The loop
                                ' runs backwards because deleting at Idx shifts only members after
                                ' it, so the indexes still to be visited stay valid.
                                If (CustomFields_Alle_Integer_Felder.Count > 0 Or CustomFields_Alle_Boolean_Felder.Count > 0) And customFields.Size > 0 Then
                                    For Idx = customFields.Size - 1 To 0 Step -1
                                        FeldName = customFields.NameAt(Idx)
                                        If CustomFields_Alle_Integer_Felder.Contains(FeldName.ToLower) AndAlso IsNumeric(customFields.StringAt(Idx)) Then
                                            TMPString = customFields.StringAt(Idx)
                                            customFields.DeleteAt(Idx)
                                            ' A stored text that is not a number is left as it
                                            ' is.
                                            customFields.UpdateInt(FeldName, CInt(TMPString))
                                        End If
                                        If CustomFields_Alle_Boolean_Felder.Contains(FeldName.ToLower) Then
                                            TMPString = customFields.StringAt(Idx)
                                            customFields.DeleteAt(Idx)
                                            If TMPString = "1" Or TMPString.ToUpper = "TRUE" Then
                                                customFields.UpdateBool(FeldName, True)
                                            Else
                                                customFields.UpdateBool(FeldName, False)
                                            End If
                                        End If
                                    Next
                                End If

                                ' Custom keys carry a two-letter type prefix: b_ is written as
                                ' boolean, i_ as integer and anything else as string. The JSON
                                ' name starts at the tenth character, so b_custom:show yields
                                ' show.
                                For Each Eintrag In CustomFelder
                                    If Eintrag.Key.ToString.StartsWith("b_") Then
                                        customFields.UpdateBool(Mid(Eintrag.Key.ToString, 10), CBool(Eintrag.Value))
                                    ElseIf Eintrag.Key.ToString.StartsWith("i_") Then
                                        customFields.UpdateInt(Mid(Eintrag.Key.ToString, 10), CInt(Eintrag.Value))
                                    Else
                                        customFields.UpdateString(Mid(Eintrag.Key.ToString, 10), Eintrag.Value.ToString)
                                    End If
                                Next

                                ' For a new category the translation uses the same REST or MySQL
                                ' choice as the base fields. The customFields object is sent only
                                ' when this language had custom assignments, so the type rewrite
                                ' above is saved only then.
                                If Anlegen Then
                                    If SpracheFehlt Then
                                        LogEintrag = "Kategorie: " & KatNr.ToString & ": Hier stimmt was nicht - die Kategeorie mit Sprachen hätte per API angelegt werden sollen - dabei gab es aber einen Fehler - darum gibt es hier auch keine Sprach-Datenbankfelder!"
                                        Protokoll.WriteErrorEntry(LogEintrag)
                                        BGWProgress.Art = mdlAllgemein.BGWProgressArt.FEHLER
                                        BGWProgress.Meldung = "Kat-Sprache " & KatNr.ToString & " neu anlegen Fehler -> Protokoll!"
                                        BW.ReportProgress(0, BGWProgress)
                                    Else
                                        If CustomFelder.Count > 0 Then
                                            ChilkatStrukt.JsonFeldname = "customFields"
                                            ChilkatStrukt.JSonobjekt = customFields
                                            If Not ArtikelkategorienUpdateAktivieren Or Not CSProgrammLizenz.EnterpriseEdition Then
                                                SWRESTReturn = Shopware6_Category_Update(SWID, ShopSpracheID, KatSprFelder, ChilkatStrukt)
                                            Else
                                                SWRESTReturn = Shopware6_Category_Update_MySQL(SWID, ShopSpracheID, KatSprFelder, ChilkatStrukt)
                                            End If
                                        ElseIf Not ArtikelkategorienUpdateAktivieren Or Not CSProgrammLizenz.EnterpriseEdition Then
                                            SWRESTReturn = Shopware6_Category_Update(SWID, ShopSpracheID, KatSprFelder, Nothing)
                                        Else
                                            SWRESTReturn = Shopware6_Category_Update_MySQL(SWID, ShopSpracheID, KatSprFelder, Nothing)
                                        End If

                                        If SWRESTReturn = "!" Then
                                            LogEintrag = "Kategorie: " & KatNr.ToString & ": (CategoryTrans add) Beim Setzen weiterer Felder im leeren Grundgerüstes der Kategorie ist ein Fehler aufgetreten - die nächste Kategorie wird bearbeitet!"
                                            Protokoll.WriteErrorEntry(LogEintrag)
                                            BGWProgress.Art = mdlAllgemein.BGWProgressArt.FEHLER
                                            BGWProgress.Meldung = "Kat-Sprache " & KatNr.ToString & " neu anlegen Fehler -> Protokoll!"
                                            BW.ReportProgress(0, BGWProgress)
                                        Else
                                            LogEintrag = "Kategorie: " & KatNr.ToString & ": Kategoriesprache wurde angepasst."
                                        End If
                                    End If
                                ElseIf SpracheFehlt Then
                                    LogEintrag = "Kategorie: " & KatNr.ToString & ": Hier stimmt was nicht - die Kategorie existiert - die Sprachinformation dazu aber nicht."
                                    Protokoll.WriteErrorEntry(LogEintrag)
                                    BGWProgress.Art = mdlAllgemein.BGWProgressArt.FEHLER
                                    BGWProgress.Meldung = "Kat-Sprache " & KatNr.ToString & " Updatefehler -> Protokoll!"
                                    BW.ReportProgress(0, BGWProgress)
                                Else
                                    ' For an existing category, translations are always written
                                    ' through the REST helper, whatever the MySQL option says.
                                    If CustomFelder.Count > 0 Then
                                        ChilkatStrukt.JsonFeldname = "customFields"
                                        ChilkatStrukt.JSonobjekt = customFields
                                        SWRESTReturn = Shopware6_Category_Update(SWID, ShopSpracheID, KatSprFelder, ChilkatStrukt)
                                    Else
                                        SWRESTReturn = Shopware6_Category_Update(SWID, ShopSpracheID, KatSprFelder, Nothing)
                                    End If

                                    If SWRESTReturn = "!" Then
                                        LogEintrag = "Kategorie: " & KatNr.ToString & ": (CategoryTrans update) Beim Setzen weiterer Felder der Kategoriesprache ist ein Fehler aufgetreten - die nächste Kategorie wird bearbeitet!"
                                        Protokoll.WriteErrorEntry(LogEintrag)
                                        BGWProgress.Art = mdlAllgemein.BGWProgressArt.FEHLER
                                        BGWProgress.Meldung = "Kat-Sprache " & KatNr.ToString & " Updatefehler -> Protokoll!"
                                        BW.ReportProgress(0, BGWProgress)
                                    Else
                                        LogEintrag = "Kategorie: " & KatNr.ToString & ": Artikelkategorie-Sprache wurde aktualisiert."
                                    End If
                                End If
                            Next

                            ' One queue entry per category is made when an image was assigned:
                            ' image 1, position 1, priority 100, linked to the shop id and to the
                            ' source ID and number.
                            If IMEX_NEW.Datei <> "" Then
                                IMEX_NEW.Zuweisen_zu_SWID = SWID
                                IMEX_NEW.Bildnummer = 1
                                IMEX_NEW.Prio = 100
                                IMEX_NEW.BPTabelle = BPTabellenname_Auswahl.ARTIKELKATEGORIEN
                                IMEX_NEW.BPID = BPID
                                IMEX_NEW.BPNr = KatNr.ToString
                                If IMEX_NEW.MetaTitle = "" Then
                                    IMEX_NEW.MetaTitle = "NULL"
                                End If
                                If IMEX_NEW.MetaAltText = "" Then
                                    IMEX_NEW.MetaAltText = "NULL"
                                End If
                                IMEX_NEW.Bildposition = 1
                                MediaQueueInsert(IMEX_NEW)
                            End If

                            ' A row whose change date is the 1900 default takes it from the
                            ' current record.
                            If LtzAend = CDate("1.1.1900") Then
                                LtzAend = DateNOTDBNull(BPArtikelkategorien.Fields("LtzAend").Value, #1/1/1900#)
                            End If

                            ' FEHLERFEHLERFEHLER is the default returned when no row matches, so
                            ' it separates update from insert. Either way, the shop-side mirror is
                            ' marked unchanged ('0') with the source change date.
                            SQL = "Select swid from sync_s_categories where swid='" & SWID & "';"
                            TMPString = FBGetOneStringValue(SQL, "FEHLERFEHLERFEHLER", Nothing)
                            If TMPString <> "FEHLERFEHLERFEHLER" Then
                                SQL = "update sync_s_categories set ltzaend='" & LtzAend.ToString & "',change='0' where swid='" & SWID & "';"
                            Else
                                SQL = "insert into sync_s_categories (change,swid,ltzaend) values ('0','" & SWID & "','" & LtzAend.ToString & "');"
                            End If
                            FBExecuteSQLNonQuery(SQL, Nothing, "")

                            ' Stores this category's processing start time as LTZSYNC, matched by
                            ' BPID; this value feeds the skip test on the next run.
                            SQL = "update SYNC_N_ARTIKELKATEGORIEN set ltzsync='" & LtzSync.ToString("yyyy.MM.dd HH:mm:ss") & "' where sync_n_artikelkategorien.bpid='" & CStr(BPID) & "';"
                            FBExecuteSQLNonQuery(SQL, Nothing, "")

                            ' Applies the created_at and updated_at values from the mapping, or
                            ' the placeholder dates when it supplied none.
                            Shopware6_Updated_Created_DatumAktualisieren(Shopware6_Tabellennamen.CATEGORY, Record_Created, Record_Updated, SWID)
                        End If
                    End If
                End If

                ' Checked after each category. Exiting here keeps the old window bound, so the
                ' window is read again next run and rows already synced are then skipped by the
                ' LTZSYNC test.
                If BW.CancellationPending Then
                    e.Cancel = True
                    Exit Sub
                End If

                ' Counts every row, including skipped and failed ones, so the progress always
                ' reaches RecordANZAHL.
                LeseZeiger += 1
                BGWProgress.Art = mdlAllgemein.BGWProgressArt.FORTSCHRITTSANZEIGE
                BGWProgress.Counter = LeseZeiger
                BGWProgress.Rekordanzahl = RecordANZAHL
                BGWProgress.Labeltext = "Artikelkategorien: "
                If RecordANZAHL > 0 Then
                    BW.ReportProgress(0, BGWProgress)
                End If

                Protokoll.WriteEntry("Kategorie: " & KatNr.ToString & " bearbeitet: " & LeseZeiger.ToString & " / " & RecordANZAHL.ToString, 999)

                If BW.CancellationPending Then
                    e.Cancel = True
                    Exit Sub
                End If
            Next
        End If

        ' Deletion pass over rows of the shop-side mirror that are marked 'D' and have a non-empty
        ' shop id.
        SQL = "Select swid from sync_s_categories where sync_s_categories.change='D' and swid<>'';"
        FBFillDataset("sync_s_categories", 210, "", SQL, "", Nothing, Nothing)

        If FBDataset.Tables("sync_s_categories").Rows.Count <> 0 Then
            LeseZeiger = 0

            For Each Readrow In FBDataset.Tables("sync_s_categories").Rows
                SWID = Readrow("swid").ToString

                ' Only 32-character ids are handled. The characters from position 25 onward are
                ' read as the ID, and a tail that is not a number gives -1 for the lookup; other
                ' ids are skipped but still counted in the progress.
                If SWID.Length = 32 Then
                    Try
                        BPID = CInt(Mid(SWID, 25))
                    Catch ex As Exception
                        BPID = -1
                    End Try

                    If BPArtikelkategorien.IsRanged Then
                        BPArtikelkategorien.CancelRange()
                    End If

                    BPArtikelkategorien.Indices("id").Select()
                    BPArtikelkategorien.SetKey()
                    BPArtikelkategorien.Fields("id").Value = BPID

                    ' A category that still exists in the source is kept and reported instead of
                    ' deleted. A failed delete leaves the row marked 'D' for the next run; only a
                    ' successful one removes it from the mirror.
                    If BPArtikelkategorien.GotoKey Then
                        LogEintrag = "Kategorie: " & BPArtikelkategorien.Fields("Nr").Value.ToString & " - die Artikelkategorie mit der Shopware ID: " & SWID & " steht zum Löschen an - sie ist aber im büro+ noch vorhanden." & vbCrLf
                        LogEintrag &= "Diese Kategorie wird nicht gelöscht. - Führen Sie einen DBSync durch."
                        Protokoll.WriteErrorEntry(LogEintrag)
                        BGWProgress.Art = mdlAllgemein.BGWProgressArt.FEHLER
                        BGWProgress.Meldung = "Kat-Löschen Kategorie Nummer: " & BPArtikelkategorien.Fields("Nr").Value.ToString & " nicht löschbar -> Protokoll! (DBSync machen!)"
                        BW.ReportProgress(0, BGWProgress)
                    ElseIf Shopware6_Category_Delete(SWID) = "!" Then
                        LogEintrag = "(CategoryDelete) Beim Löschen der Kategorie mit der ID: " & SWID & " ist ein Fehler aufgetreten. Die nächste Kategorie wird bearbeitet!"
                        Protokoll.WriteErrorEntry(LogEintrag)
                        BGWProgress.Art = mdlAllgemein.BGWProgressArt.FEHLER
                        BGWProgress.Meldung = "Kat-Löschen Kategorie ID: " & SWID & " ! Löschfehler -> Protokoll!"
                        BW.ReportProgress(0, BGWProgress)
                    Else
                        SQL = "Delete from sync_s_categories where sync_s_categories.swid='" & SWID & "';"
                        FBExecuteSQLNonQuery(SQL, Nothing, "")
                    End If
                End If

                LeseZeiger += 1
                BGWProgress.Art = mdlAllgemein.BGWProgressArt.FORTSCHRITTSANZEIGE
                BGWProgress.Counter = LeseZeiger
                BGWProgress.Rekordanzahl = FBDataset.Tables("sync_s_categories").Rows.Count
                BGWProgress.Labeltext = "Artikelkategorien löschen: "
                BW.ReportProgress(0, BGWProgress)

                If BW.CancellationPending Then
                    e.Cancel = True
                    Exit Sub
                End If
            Next
        End If

        ' Reached only when nothing cancelled the run; the next run's window starts at this run's
        ' start time.
        FBSetProgrammParameter("SYNCZEIT_KAT_LTZERFOLG", FBProgramParameterType.DATE, Jetzt, "APPPARAMETER", Nothing)

        ' Handed to the RunWorkerCompleted handler as the result of a run that was not cancelled.
        e.Result = 100

    End Sub

End Class
