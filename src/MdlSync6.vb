' Fills the Firebird staging tables for a comparison between büro+ and the Shopware shop, then
' compares them. Each side has a BackgroundWorker whose DoWork reads one table kind, passed as the
' argument (ARTIKEL, ARTIKELKATEGORIEN or INDIVPREISE). It empties the matching SYNC_N_ or SYNC_S_
' table, refills it in batches and reports through the shared BGWrueckmeldung object to handlers
' that drive FrmDBSync. Sync_Tabelle_N_einlesen and Sync_Tabelle_S_einlesen start a worker and
' pump Windows messages until it finishes; a cancellation or an error becomes a False result
' through AbbruchSync. BP_SW_DBCompare then works only on the filled staging tables and sets their
' Change column to N, C or D, while DBSyncAnzeigen decides from stored parameters whether a sync
' is due.
#Region "Imports"

Imports BpNT
Imports System.ComponentModel
Imports System.Text
Imports FirebirdSql.Data.FirebirdClient
Imports ShopConnectFlex6.mdlAllgemein
Imports ShopConnectFlex6.MdlGlobal6

#End Region

''' <summary>
''' All state is module-level and shared by both workers: BGWrueckmeldung,
''' Startzeit_Aktueller_Vorgang and AbbruchSync serve the büro+ run and the shop run alike, so a
''' second run started while one is active would overwrite them.
''' </summary>
Friend Module MdlSync6
#Region "BGW büro+ Sync"


    ''' <summary>
    ''' Worker for the büro+ side. Sync_Tabelle_N_einlesen replaces this instance on every call, and
    ''' because the field is WithEvents, the Handles clauses below follow the new instance.
    ''' </summary>
    Public WithEvents BGWBPSynceinlesen As New BackgroundWorker
    ''' <summary>
    ''' Progress message shared between DoWork and the UI handlers. DoWork changes this one object
    ''' and passes it with each report, so Art, Counter, Rekordanzahl, Labeltext and Meldung carry
    ''' over from one report to the next unless they are overwritten.
    ''' </summary>
    Private BGWrueckmeldung As BGWProgress
    ''' <summary>
    ''' Start time of the current read. Each DoWork sets it before its first record, and the
    ''' progress handlers pass it to Restzeitberechnung to estimate the remaining time.
    ''' </summary>
    Private Startzeit_Aktueller_Vorgang As Date
    ''' <summary>
    ''' Set to True by either RunWorkerCompleted handler when the worker was cancelled or threw.
    ''' Both Sync_Tabelle_*_einlesen functions reset it to False before starting and read it after
    ''' the worker has stopped.
    ''' </summary>
    Private AbbruchSync As Boolean = False
    ''' <summary>
    ''' Reads the büro+ records for the table kind in e.Argument into the matching SYNC_N_ staging
    ''' table. Articles and categories are read in chunks of chunkSize rows through a field list;
    ''' each chunk is written in its own Firebird transaction with EXECUTE BLOCK statements.
    ''' Individual prices are expanded to one row per contact person of the address. Each branch
    ''' ends by comparing the expected record count with the rows now in the staging table and
    ''' cancels the run on a mismatch; an unknown name falls through both Select Case blocks and
    ''' only sets e.Result.
    ''' </summary>
    Private Sub BGWBPSynceinlesenDoWork(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles BGWBPSynceinlesen.DoWork
        ' Do some time-consuming work on this thread.
        Dim SQLText As String
        ' Upper-casing and trimming make the match tolerant, e.g. "artikel " selects the ARTIKEL
        ' branch.
        Dim TabellenName As String = CStr(e.Argument).ToUpper.Trim
        Dim BPTRans As FbTransaction
        Dim BPPACK As Stopwatch = New Stopwatch
        Dim BPIstAnzahl, BPSollAnzahl As Integer
        Dim BPArrayNr, BParrayAnzahl, chunkOffset, BPItemCount As Integer
        Dim BPWebshopFeldStringValue As String
        Dim BPWebshopFeldBoolValue As Boolean
        Dim LtzAend, FBLtzAend, LtzUmsatz As Date
        Dim BPKonstID, BPID As Long
        Dim FBSWID As String
        Dim Artnr As String
        Dim Indexfeldvalue As String
        Dim IndividuellePreiseGesetzt As HashSet(Of Long) = New HashSet(Of Long)
        Dim indexCounter As Integer = 0

        ' Name of the büro+ article field that carries the webshop flag, read from the program
        ' parameters; an empty value falls back to WSHOPKZ. The index name read next has no
        ' fallback and is used as given in BPArtikel.Indices.
        BPArtikel_Webshopkennzeichenfeld = FBGetProgrammParameter("BPArtikel_Webshopkennzeichenfeld", FBProgramParameterType.STRING, "APPPARAMETER", Nothing).ToString
        If BPArtikel_Webshopkennzeichenfeld = "" Then
            BPArtikel_Webshopkennzeichenfeld = "WSHOPKZ"
        End If
        BPArtikel_WebshopkennzeichenIndexfeld = FBGetProgrammParameter("BPArtikel_WebshopkennzeichenIndexfeld", FBProgramParameterType.STRING, "APPPARAMETER", Nothing).ToString
        ' IDCRYPTO goes into GenerateIDfromBPID together with each büro+ ID to build the SWID.
        ' BP_SW_DBCompare later matches that SWID against the shop side.
        Dim IDCrypto As String = FBHashGetProgrammParameter("IDCRYPTO", FBProgramParameterType.STRING).ToString
        ' When True, deviant prices of exactly 0 are left out of SYNC_N_INDIVPREISE and only
        ' counted in IndividuellePreisAnzahl.
        Dim NoKundenspezifische0EuroPreise As Boolean = CBool(FBGetProgrammParameter("NoKundenspezifische0EuroPreise", FBProgramParameterType.BOOLEAN, "APPPARAMETER", Nothing))

        Dim IndividuellePreisMuster As String
        Dim IndividuellePreise As String
        Dim IndividuellePreisAnzahl As Integer = 0
        Dim r As Object
        Dim row() As Object
        Dim chunkArray As System.Array
        ' Rows requested per ReadFieldListValuesChunk call. It is also the multiplier that turns a
        ' position inside a chunk into an overall progress position.
        Dim chunkSize As Short = 1000
        Dim chunkCounter As Integer
        Dim AdrNr As String
        Dim AspAnzahl As Integer
        Dim Fieldlist As Integer
        Dim LtzUmsDat, strLtzUmsDat As String
        Dim SQLNr, SQLParent, SQLsn, i, ANr As Integer
        Dim BazPath, sBazPath As String
        Dim sSQLBlock As StringBuilder = New StringBuilder
        Dim SQLBlocksize As Integer = 0

        Protokoll.WriteEntry("Zu welcher Datenbank sollen der DBSync gemacht werden: " & TabellenName, BPNiveau.VerboseDebug)

        ' Empties the staging table for the chosen kind before refilling, so the later count check
        ' compares against this run only. For INDIVPREISE the sequence GSNIP_ID is also restarted
        ' at 1.
        Select Case TabellenName
            Case "ARTIKEL"
                FBDeleteTableContent("SYNC_N_ARTIKEL", Nothing)
            Case "ARTIKELKATEGORIEN"
                FBDeleteTableContent("SYNC_N_ARTIKELKATEGORIEN", Nothing)
            Case "INDIVPREISE"
                FBDeleteTableContent("SYNC_N_INDIVPREISE", Nothing)
                SQLText = "ALTER SEQUENCE GSNIP_ID RESTART WITH 1;"
                FBExecuteSQLNonQuery(SQLText, Nothing, "")

        End Select

        ' The start time and the stopwatch are taken after the staging tables are cleared, so the
        ' time estimates and logged durations cover only reading and inserting.
        Startzeit_Aktueller_Vorgang = Now
        BPPACK.Restart()
        BPArrayNr = 0
        BPItemCount = 0
        chunkCounter = 0

        Select Case TabellenName
            Case "ARTIKEL"

                '***********************     Artikel ausleser wenn gekennzeichnet    *************************
                BPArtikel.First()

                ' Selects the webshop-flag index and limits BPArtikel to the range where the flag
                ' field is True at both ends. RecordCount and the chunk reads therefore see only
                ' articles marked for the shop.
                With BPArtikel.Indices(BPArtikel_WebshopkennzeichenIndexfeld)
                    .Select()
                End With
                '###########  Range festlegen
                BPArtikel.SetRangeStart()
                BPArtikel.Fields(BPArtikel_Webshopkennzeichenfeld).AsVariant = True
                BPArtikel.SetRangeEnd()
                BPArtikel.Fields(BPArtikel_Webshopkennzeichenfeld).AsVariant = True
                BPArtikel.ApplyRange()

                Protokoll.WriteEntry("Artikel einlesen: Index-Feld Webshopkennzeichen lautet: " & BPArtikel_Webshopkennzeichenfeld, BPNiveau.VerboseDebug)

                'Datensatzanzahl posten
                BPSollAnzahl = BPArtikel.RecordCount
                ' With no flagged articles the branch jumps straight to Ende and skips the count
                ' check, so the run is not cancelled and the caller gets True.
                If BPSollAnzahl = 0 Then
                    Protokoll.WriteEntry("Es wurden im büro+ keine Artikel gefunden. Das Zielfeld, in dem der Webshophaken sein soll ist: " & BPArtikel_Webshopkennzeichenfeld & " - Das Indexfeld nennt sich: " & BPArtikel_WebshopkennzeichenIndexfeld, BPNiveau.Minimal)
                    GoTo Ende
                Else
                    'Datensatzanzahl posten
                    BGWrueckmeldung.Rekordanzahl = BPSollAnzahl
                    BGWrueckmeldung.Counter = 0
                    BGWrueckmeldung.Labeltext = "ARTIKEL"

                    Protokoll.WriteEntryProcedure(BPSollAnzahl.ToString & " " & BGWrueckmeldung.Labeltext & " werden eingelesen.", BPNiveau.Minimal)
                    BGWrueckmeldung.Art = BGWProgressArt.FORTSCHRITTSANZEIGE

                    ' The field order fixes the row layout for the loop below: row(0)=ID,
                    ' row(1)=Artnr, row(2)=LtzAend, row(3)=LtzUmsDat.
                    Fieldlist = BPArtikel.AcquireFieldList("ID:Integer,Artnr:String,LtzAend:DateTime,LtzUmsDat:DateTime")
                    Protokoll.WriteEntry("Büro+ auslesen. Acquire Field List: ID:Integer,Artnr:String,LtzAend:DateTime,LtzUmsDat:DateTime", Protokolldatei.ProtokollNiveau.VerboseDebug)

                    Do
                        ' Returns up to chunkSize rows and sets BPItemCount to the number
                        ' returned. A zero count ends the loop, which is the only exit besides
                        ' cancellation and exceptions.
                        r = BPArtikel.ReadFieldListValuesChunk(Fieldlist, chunkSize, BPItemCount)
                        Protokoll.WriteEntry("ReadFieldListValuesChunk: Chunksize: " & chunkSize.ToString & " BPItemCount: " & BPItemCount.ToString, Protokolldatei.ProtokollNiveau.VerboseDebug)

                        If BPItemCount = 0 Then
                            Exit Do
                        End If

                        ' Each chunk gets its own transaction. The Catch rolls back only the
                        ' current chunk and rethrows, so RunWorkerCompleted sees e.Error; chunks
                        ' committed earlier stay in SYNC_N_ARTIKEL.
                        BPTRans = FB_Tabellen.BeginTransaction()
                        Try
                        SQLBlocksize = 0
                        sSQLBlock.Clear()
                        sSQLBlock.AppendLine("EXECUTE BLOCK AS BEGIN")

                        chunkArray = CType(r, System.Array)
                        ' Upper bound of the For loop: the BPItemCount rows occupy indexes 0 to
                        ' BPItemCount-1 of the returned array.
                        BParrayAnzahl = BPItemCount - 1

                        BPArrayNr = 0
                        For chunkOffset = 0 To BParrayAnzahl
                            ' Each element of the chunk is itself an Object array holding one
                            ' record's fields in field-list order.
                            row = CType(chunkArray.GetValue(chunkOffset), Object())
                            BPKonstID = CType(row(0), Long) 'ID auslesen
                            ' The SWID is derived from the table kind, the büro+ ID and IDCrypto.
                            ' It is the key that BP_SW_DBCompare uses to find the matching shop
                            ' row.
                            FBSWID = GenerateIDfromBPID(BPTabellenname_Auswahl.ARTIKEL, BPKonstID, IDCrypto, 1)
                            'Artikelnummer auslesen
                            Artnr = row(1).ToString.Trim
                            ' Values are written into the SQL text as literals, so single quotes
                            ' are doubled, e.g. an article number 12'A becomes 12''A.
                            Artnr = Artnr.Replace("'", "''")   'falls einfache Anführungszeichen in der Artikelnummer stehen...
                            ' A null change date becomes 1.1.1900, so such an article is still
                            ' inserted, with that date.
                            LtzAend = DateNOTDBNull(row(2), #1/1/1900#)
                            'Datensatz Änderung auslesen
                            LtzUmsDat = StringNOTDBNull(row(3), "")
                            strLtzUmsDat = LtzUmsDat
                            ' The last-sale date goes into the INSERT without surrounding quotes.
                            ' A value that reads as the 1.1.1900 fallback for null gets NULL
                            ' appended to its text; any other value is converted back to a date
                            ' and written as a quoted dd.MM.yyyy literal.
                            If DateNOTDBNull(row(3), #1/1/1900#) = CDate("01.01.1900") Then
                                strLtzUmsDat = strLtzUmsDat & "NULL"
                            Else
                                strLtzUmsDat = $"'{Convert.ToDateTime(strLtzUmsDat):dd.MM.yyyy}'"
                            End If

                            ' Every article is stored with CHANGE '0' and WSHOPKZ '1', which step
                            ' 1 of BP_SW_DBCompare relies on. LTZAEND uses yyyy-MM-dd HH:mm:ss, so
                            ' sub-second parts are dropped.
                            sSQLBlock.AppendFormat(" INSERT into SYNC_N_ARTIKEL (SWID,ARTNR,BPID,LTZAEND,LTZUMSDAT,CHANGE,WSHOPKZ) " &
                            " VALUES ('{0}', '{1}',{2} ,'{3:yyyy-MM-dd HH:mm:ss}', {4}, '0','1');",
                                FBSWID,
                                Artnr,
                                BPKonstID,
                                LtzAend,
                                strLtzUmsDat)
                            sSQLBlock.AppendLine()
                            If SQLBlocksize Mod 125 = 0 Then
                                sSQLBlock.AppendLine("END")
                                Using FBSQLC As FbCommand = New FbCommand(sSQLBlock.ToString, FB_Tabellen, BPTRans)
                                    FBSQLC.ExecuteNonQuery()
                                End Using
                                sSQLBlock.Clear()
                                sSQLBlock.AppendLine("EXECUTE BLOCK AS BEGIN")
                                SQLBlocksize = 0
                            End If
                            ' Progress is reported on every 500th row of a chunk, and the overall
                            ' position adds the completed chunks. For example, chunkCounter 2 and
                            ' BPArrayNr 500 give Counter 2500 of BPSollAnzahl.
                            If BPSollAnzahl > 0 And BPArrayNr Mod 500 = 0 Then
                                BGWrueckmeldung.Art = BGWProgressArt.FORTSCHRITTSANZEIGE
                                BGWrueckmeldung.Counter = BPArrayNr + chunkCounter * chunkSize
                                BGWrueckmeldung.Rekordanzahl = BPSollAnzahl

                                BGWBPSynceinlesen.ReportProgress(0, BGWrueckmeldung)
                            End If

                            ' Cancellation is checked on every row. The current chunk's
                            ' transaction is rolled back, and the jump to Ende skips the count
                            ' check; e.Cancel makes the caller return False.
                            If BGWBPSynceinlesen.CancellationPending Then
                                e.Cancel = True
                                BPTRans.Rollback()
                                GoTo Ende
                            End If
                            BPArrayNr = BPArrayNr + 1
                        Next

                        If SQLBlocksize > 0 Then
                            sSQLBlock.AppendLine("END")
                            Using FBSQLC As FbCommand = New FbCommand(sSQLBlock.ToString, FB_Tabellen, BPTRans)
                                FBSQLC.ExecuteNonQuery()
                            End Using
                        End If
                        BPTRans.Commit()
                        Catch
                            BPTRans.Rollback()
                            Throw
                        End Try

                        ' Counts completed chunks; used for the progress offset and for the total
                        ' after the loop.
                        chunkCounter = chunkCounter + 1
                    Loop
                    ' After the loop, BPArrayNr still holds the row count of the last non-empty
                    ' chunk, and every earlier chunk is counted as full. For example, 2500
                    ' articles read as 1000, 1000 and 500 leave BPArrayNr 500 and chunkCounter 3,
                    ' so 500 + 2 × 1000 = 2500.
                    BPArrayNr = BPArrayNr + (chunkCounter - 1) * chunkSize
                    If SQLBlocksize > 0 Then
                        sSQLBlock.AppendLine("END")
                        Using FBSQLC As FbCommand = New FbCommand(sSQLBlock.ToString, FB_Tabellen, BPTRans)
                            FBSQLC.ExecuteNonQuery()
                        End Using
                    End If
                    ' The final report sets Counter and Rekordanzahl to the same total, so the
                    ' progress bar shows full.
                    BGWrueckmeldung.Art = BGWProgressArt.FORTSCHRITTSANZEIGE
                    BGWrueckmeldung.Counter = BPArrayNr
                    BGWrueckmeldung.Rekordanzahl = BPArrayNr
                    BGWBPSynceinlesen.ReportProgress(0, BGWrueckmeldung)
                End If

                ' Plausibility check: the range count taken before reading must equal the rows now
                ' in SYNC_N_ARTIKEL. On a difference the details go to the error log and a shorter
                ' text is sent as a FEHLER report for the status grid; e.Cancel then makes
                ' Sync_Tabelle_N_einlesen return False.
                BPIstAnzahl = FBGetRecordcount("SYNC_N_ARTIKEL", "", Nothing)
                If BPSollAnzahl <> BPIstAnzahl Then
                    Meldung = "Unterschied zwischen büro+ Artikel-Tabelle und der gerade eingelesenen Artikeltabelle gefunden. --> Protokoll." & vbNewLine
                    Meldung &= "Datensatzanzahl büro+ vor Einlesen: " & BPSollAnzahl & vbNewLine
                    Meldung &= "Datensatzanzahl eingelesen: " & BPIstAnzahl.ToString
                    If BPSollAnzahl = 0 Then
                        Meldung &= vbNewLine & "der Fehler deutet darauf hin, dass die 'Sortierung' beim Feld WSHOPKZ der Tabelle Artikel nicht mehr stimmt - nehmen Sie die raus, beenden Sie den DBMAnager und setzen Sie die Sortierung wieder rein. Daten gehen auf diesem Wege keine verloren, dennoch vorher sichern!"
                    End If
                    Protokoll.WriteErrorEntry("BGWBPSynceinlesenDoWork: " & Meldung)
                    Meldung = "Unterschied zwischen büro+ Artikel-Tabelle und der gerade eingelesenen Artikeltabelle gefunden. --> Protokoll."
                    BGWrueckmeldung.Art = BGWProgressArt.FEHLER
                    BGWrueckmeldung.Meldung = Meldung
                    BGWBPSynceinlesen.ReportProgress(0, BGWrueckmeldung)
                    e.Cancel = True
                    GoTo Ende
                Else
                    Meldung = BPIstAnzahl.ToString & " Artikel in der Zwischentabelle. Zeit: " & BPPACK.ElapsedMilliseconds & " ms "
                    Protokoll.WriteEntryProcedure(Meldung, BPNiveau.Minimal)
                    ' Removes the webshop-flag range so that later users of BPArtikel see the
                    ' whole table; this happens only when the counts match.
                    BPArtikel.CancelRange()

                End If

            ' Categories are not filtered: after any earlier range is cancelled, every record of
            ' BPArtikelkategorien is read in Nr index order.
            Case "ARTIKELKATEGORIEN"
                '***********************     Artikelkategorien auslesen    *************************
                BPArtikelkategorien.CancelRange()

                With BPArtikelkategorien.Indices("Nr")
                    .Select()
                End With

                BPArtikelkategorien.First()

                'Datensatzanzahl posten
                BPSollAnzahl = BPArtikelkategorien.RecordCount
                If BPSollAnzahl = 0 Then
                    Protokoll.WriteEntry("Es wurden im büro+ keine Artikelkategorien gefunden.", BPNiveau.Minimal)
                    GoTo Ende
                Else
                    'Datensatzanzahl posten
                    BGWrueckmeldung.Rekordanzahl = BPSollAnzahl
                    BGWrueckmeldung.Counter = 0
                    BGWrueckmeldung.Labeltext = "ARTIKELKATEGORIEN"

                    Protokoll.WriteEntryProcedure(BPSollAnzahl.ToString & " " & BGWrueckmeldung.Labeltext & " werden eingelesen.", BPNiveau.Minimal)
                    BGWrueckmeldung.Art = BGWProgressArt.FORTSCHRITTSANZEIGE

                    ' The field order fixes the row layout: 0=ID, 1=Nr, 2=LtzAend, 3=BazPath,
                    ' 4=NrPath, 5=Index, 6=ParentNr. The loop below reads the fields out of order
                    ' by these indexes.
                    Fieldlist = BPArtikelkategorien.AcquireFieldList("ID:Integer,Nr:Integer,LtzAend:DateTime,BazPath:String,NrPath:String,Index:Integer,ParentNr:Integer")
                    Do
                        r = BPArtikelkategorien.ReadFieldListValuesChunk(Fieldlist, chunkSize, BPItemCount)
                        Protokoll.WriteEntry("ReadFieldListValuesChunk: Chunksize: " & chunkSize.ToString & " BPItemCount: " & BPItemCount.ToString, Protokolldatei.ProtokollNiveau.VerboseDebug)
                        If BPItemCount = 0 Then
                            Exit Do
                        End If
                        BPTRans = FB_Tabellen.BeginTransaction()
                        Try
                        SQLBlocksize = 0
                        sSQLBlock.Clear()
                        sSQLBlock.AppendLine("EXECUTE BLOCK AS BEGIN")

                        chunkArray = CType(r, System.Array)
                        BParrayAnzahl = BPItemCount - 1

                        BPArrayNr = 0
                        For chunkOffset = 0 To BParrayAnzahl
                            row = CType(chunkArray.GetValue(chunkOffset), Object())
                            BPKonstID = CType(row(0), Long) 'ID auslesen
                            FBSWID = GenerateIDfromBPID(BPTabellenname_Auswahl.ARTIKELKATEGORIEN, BPKonstID, IDCrypto, 1)
                            'Kategorienummer auslesen
                            ANr = IntegerNotDBNull(row(1), 0)
                            'LtzAend auslesen
                            LtzAend = DateNOTDBNull(row(2), #1/1/1900#)
                            'Parent Nummer auslesen
                            SQLParent = IntegerNotDBNull(row(6), 0)
                            'Kategorienamen auslesen
                            BazPath = row(3).ToString
                            ' HTML is stripped from the category name before quotes are doubled,
                            ' so the stored BAZPATH is plain text that fits into a quoted SQL
                            ' literal.
                            BazPath = StripHTML(BazPath)
                            BazPath = Replace(BazPath, "'", "''")   'falls einfache Anführungszeichen im Kategorienamen stehen...
                            'Ebenen Anzahl der Kategorieneinträge auslesen
                            SQLsn = CountChars(row(4).ToString.Trim, "/"c)
                            'Laufindex auslesen
                            SQLNr = IntegerNotDBNull(row(5), 0)

                            ' EBENE is the number of slashes in the trimmed NrPath, e.g. a path
                            ' containing three slashes gives 3. POS comes from the Index field and
                            ' PARENTNR from ParentNr.
                            sSQLBlock.AppendFormat("INSERT into SYNC_N_ARTIKELKATEGORIEN (SWID,KATNR,BPID,PARENTNR,LTZAEND, BAZPATH, EBENE,POS,CHANGE,WSHOPKZ) " &
                                                   "VALUES ('{0}',{1},{2},{3},'{4:yyyy-MM-dd HH:mm:ss}','{5}',{6},{7},'0',1);",
                                                   FBSWID, ANr, BPKonstID, SQLParent, LtzAend, BazPath, SQLsn, SQLNr)
                            sSQLBlock.AppendLine()

                            If SQLBlocksize Mod 125 = 0 Then
                                sSQLBlock.AppendLine("END")
                                Using FBSQLC As FbCommand = New FbCommand(sSQLBlock.ToString, FB_Tabellen, BPTRans)
                                    FBSQLC.ExecuteNonQuery()
                                End Using
                                sSQLBlock.Clear()
                                sSQLBlock.AppendLine("EXECUTE BLOCK AS BEGIN")
                                SQLBlocksize = 0
                            End If
                            If BPSollAnzahl > 0 And BPArrayNr Mod 500 = 0 Then
                                BGWrueckmeldung.Art = BGWProgressArt.FORTSCHRITTSANZEIGE
                                BGWrueckmeldung.Counter = BPArrayNr + chunkCounter * chunkSize
                                BGWrueckmeldung.Rekordanzahl = BPSollAnzahl

                                BGWBPSynceinlesen.ReportProgress(0, BGWrueckmeldung)
                            End If

                            If BGWBPSynceinlesen.CancellationPending Then
                                e.Cancel = True
                                BPTRans.Rollback()
                                GoTo Ende
                            End If
                            BPArrayNr = BPArrayNr + 1
                        Next
                        If SQLBlocksize > 0 Then
                            sSQLBlock.AppendLine("END")
                            Using FBSQLC As FbCommand = New FbCommand(sSQLBlock.ToString, FB_Tabellen, BPTRans)
                                FBSQLC.ExecuteNonQuery()
                            End Using
                        End If
                        BPTRans.Commit()
                        Catch
                            BPTRans.Rollback()
                            Throw
                        End Try

                        chunkCounter = chunkCounter + 1
                    Loop
                    ' Same total as for articles: the last chunk's rows plus every earlier chunk
                    ' counted as full.
                    BPArrayNr = BPArrayNr + (chunkCounter - 1) * chunkSize
                    If SQLBlocksize > 0 Then
                        sSQLBlock.AppendLine("END")
                        Using FBSQLC As FbCommand = New FbCommand(sSQLBlock.ToString, FB_Tabellen, BPTRans)
                            FBSQLC.ExecuteNonQuery()
                        End Using
                    End If
                    BGWrueckmeldung.Art = BGWProgressArt.FORTSCHRITTSANZEIGE
                    BGWrueckmeldung.Counter = BPArrayNr
                    BGWrueckmeldung.Rekordanzahl = BPArrayNr
                    BGWBPSynceinlesen.ReportProgress(0, BGWrueckmeldung)

                End If
                ' Same count check as in the article branch, this time against
                ' SYNC_N_ARTIKELKATEGORIEN.
                BPIstAnzahl = FBGetRecordcount("SYNC_N_ARTIKELKATEGORIEN", "", Nothing)
                If BPSollAnzahl <> BPIstAnzahl Then
                    Meldung = "Unterschied zwischen büro+ Artikelkategorien-Tabelle und der gerade eingelesenen Artikelkategorientabelle gefunden. --> Protokoll." & vbNewLine
                    Meldung &= "Datensatzanzahl büro+ vor Einlesen: " & BPSollAnzahl & vbNewLine
                    Meldung &= "Datensatzanzahl eingelesen: " & BPIstAnzahl.ToString
                    Protokoll.WriteErrorEntry("BGWBPSynceinlesenDoWork: " & Meldung)
                    Meldung = "Unterschied zwischen büro+ Artikelkategorien-Tabelle und der gerade eingelesenen Artikelkategorientabelle gefunden. --> Protokoll."
                    BGWrueckmeldung.Art = BGWProgressArt.FEHLER
                    BGWrueckmeldung.Meldung = Meldung
                    BGWBPSynceinlesen.ReportProgress(0, BGWrueckmeldung)
                    e.Cancel = True
                    GoTo Ende
                Else
                    Meldung = BPIstAnzahl.ToString & " Artikelkategorien in der Zwischentabelle. "
                    Protokoll.WriteEntryProcedure(Meldung, BPNiveau.Minimal)

                    Protokoll.WriteEntry("Gesamtzeit zum Auslesen Daten von: " & BPIstAnzahl.ToString & " Büro+ Artikelkategoriendatensätze: " & BPPACK.ElapsedMilliseconds & " ms", BPNiveau.Minimal)


                End If

            ' Deviant article data are read completely, in ID order. Each record carries an
            ' address number and an article number and becomes one staging row per contact person
            ' of that address.
            Case "INDIVPREISE"
                '***********************     Artikel mit abweichendem Preis auslesen    *************************
                'Artikeländerung auslesen
                BPAbwArtikelDaten.CancelRange()
                With BPAbwArtikelDaten.Indices("ID")
                    .Select()
                End With

                BPAbwArtikelDaten.First()

                'Datensatzanzahl posten
                BPSollAnzahl = BPAbwArtikelDaten.RecordCount
                BPArrayNr = 0
                BPPACK.Reset()
                BPPACK.Start()

                '###### Daten in die Zwischentabelle schreiben #######
                'Variablen initialisieren
                SQLText = "INSERT into SYNC_N_INDIVPREISE (ADRNR,ARTNR,ASPID,LTZAEND) "
                ' IndividuellePreisMuster keeps the bare INSERT head. Comparing SQLText with it
                ' tells whether SELECT parts are pending, and assigning it back starts a new
                ' batch.
                IndividuellePreisMuster = SQLText

                'Datensatzanzahl posten
                BGWrueckmeldung.Rekordanzahl = BPSollAnzahl
                BGWrueckmeldung.Counter = 0
                BGWrueckmeldung.Labeltext = "abweichende Artikeldaten"

                Protokoll.WriteEntryProcedure(BPSollAnzahl.ToString & " " & BGWrueckmeldung.Labeltext & " werden eingelesen.", BPNiveau.Minimal)
                BGWrueckmeldung.Art = BGWProgressArt.FORTSCHRITTSANZEIGE

                ' Row layout: 0=AdrNr, 1=Artnr, 2=AbwPr, 3=LtzAend. Unlike the other branches,
                ' rows are written with FBExecuteSQLNonQuery without an explicit transaction, and
                ' a failed statement is only logged, not thrown.
                Fieldlist = BPAbwArtikelDaten.AcquireFieldList("AdrNr:String,Artnr:String,AbwPr:Float,LtzAend:DateTime")

                BPItemCount = 0
                chunkCounter = 0
                Do
                    r = BPAbwArtikelDaten.ReadFieldListValuesChunk(Fieldlist, chunkSize, BPItemCount)

                    If BPItemCount = 0 Then
                        Exit Do
                    End If
                    chunkArray = CType(r, System.Array)
                    BParrayAnzahl = BPItemCount - 1

                    BPArrayNr = 0
                    For chunkOffset = 0 To BParrayAnzahl
                        row = CType(chunkArray.GetValue(chunkOffset), Object())

                        AdrNr = row(0).ToString

                        Artnr = row(1).ToString

                        ' A price of 0 is skipped when NoKundenspezifische0EuroPreise is set, but
                        ' it is counted in IndividuellePreisAnzahl. That counter is added back to
                        ' the staging count later, so the totals still agree.
                        If CDbl(row(2)) = 0 And NoKundenspezifische0EuroPreise Then
                            Protokoll.WriteEntry("Der Artikel: " & Artnr & " ist bei der Adresse: " & AdrNr & " mit 0,- Euro als abweichender Preis hinterlegt - er soll nicht übernommen werden.", BPNiveau.VerboseDebug)
                            IndividuellePreisAnzahl = IndividuellePreisAnzahl + 1
                        Else
                            ' Positions BPAnsprechpartner on the first contact of the address. The
                            ' AdrNrAnsNrAspNr index is searched with KeyFieldCount 1, so only
                            ' AdrNr is part of the key and GotoKey lands on the first record with
                            ' that address.
                            With BPAnsprechpartner
                                .First()
                                .Indices("AdrNrAnsNrAspNr").Select()
                                .SetKey()
                                .Fields("AdrNr").AsString = AdrNr
                                .KeyFieldCount = 1

                                If .GotoKey Then
                                    ' The set is cleared for each price record, then filled with
                                    ' the IDs of all contacts while AdrNr stays the same; the
                                    ' HashSet drops duplicate IDs.
                                    IndividuellePreiseGesetzt.Clear()

                                    Do While .Fields("AdrNr").AsString = AdrNr And Not .Eof
                                        IndividuellePreiseGesetzt.Add(CType(.Fields("ID").Value, Long))
                                        .Next()
                                    Loop
                                    indexCounter = 0
                                    ' Each contact adds one SELECT … FROM RDB$DATABASE UNION ALL
                                    ' part to the INSERT … SELECT statement. AdrNr and Artnr have
                                    ' their quotes doubled, and LtzAend is copied as the record's
                                    ' text.
                                    For Each ASPNr As Long In IndividuellePreiseGesetzt
                                        SQLText = SQLText & " SELECT "
                                        SQLText = SQLText & "'" & AdrNr.Replace("'", "''") & "',"  'AdrNr
                                        SQLText = SQLText & "'" & Artnr.Replace("'", "''") & "',"    'Artikelnummer
                                        SQLText = SQLText & ASPNr.ToString & ","  'AnsprechpartnerNummer
                                        SQLText = SQLText & "'" & row(3).ToString & "' "    'LtzAend
                                        SQLText = SQLText & " FROM RDB$DATABASE UNION ALL "
                                        indexCounter = indexCounter + 1
                                        ' One büro+ record expands to one row per contact, so
                                        ' every contact after the first raises the expected count.
                                        ' For example, an address with three contacts adds 2 to
                                        ' BPSollAnzahl.
                                        If indexCounter > 1 Then
                                            BPSollAnzahl = BPSollAnzahl + 1   'da ja mehrere Ansprechpartner, sie aus 1 mehrere geworden sind. --> Sollanzahl auch nach oben setzen.
                                        End If

                                        If indexCounter Mod 125 = 0 And BPArrayNr > 0 Then   '125 sind entspricht etwa der maximalen Anzahl an SQL Befehlsmöglichkeit (bei Firebird)
                                            ' Cutting 11 characters removes the trailing " UNION
                                            ' ALL " (space, UNION, space, ALL, space) before the
                                            ' semicolon.
                                            SQLText = Left(SQLText, SQLText.Length - 11) & ";"
                                            If Not FBExecuteSQLNonQuery(SQLText, Nothing, "") Then
                                                Protokoll.WriteErrorEntry("Der SQL Befehl zum Füllen der internen abweichende Preise Tabelle hat einen Fehler zurückgegeben (Mehr Info bei maximaler Protokollierung!)")
                                            End If
                                            SQLText = IndividuellePreisMuster
                                        End If
                                    Next
                                    ' A record's contacts are sent as soon as the record is done,
                                    ' so one statement holds the rows of at most one price record.
                                    If SQLText <> IndividuellePreisMuster Then
                                        'bedeutet: es wurden schon Preise in den SQL-Text geschrieben
                                        SQLText = Left(SQLText, SQLText.Length - 11) & ";"
                                        If Not FBExecuteSQLNonQuery(SQLText, Nothing, "") Then
                                            Protokoll.WriteErrorEntry("Der SQL Befehl zum Füllen der internen abweichende Preise Tabelle hat einen Fehler zurückgegeben (Mehr Info bei maximaler Protokollierung!)")
                                        End If
                                        SQLText = IndividuellePreisMuster
                                    End If
                                    ' Here the first ReportProgress argument is a percentage of
                                    ' BPSollAnzahl; the handler ignores it and uses only Counter
                                    ' and Rekordanzahl from the user state.
                                    If BPSollAnzahl > 0 And BPArrayNr Mod 500 = 0 Then
                                        'Fortschrittsanzeige
                                        BGWrueckmeldung.Counter = BPArrayNr + chunkCounter * chunkSize
                                        BGWrueckmeldung.Art = BGWProgressArt.FORTSCHRITTSANZEIGE
                                        'Fortschrittsanzeige
                                        BGWBPSynceinlesen.ReportProgress(CInt((BPArrayNr + chunkCounter * chunkSize) * 100 / BPSollAnzahl), BGWrueckmeldung)
                                    End If

                                    ' Cancellation leaves with Exit Sub instead of GoTo Ende, so
                                    ' e.Result is not set. Rows already inserted stay in the
                                    ' staging table because no transaction surrounds them.
                                    If BGWBPSynceinlesen.CancellationPending Then
                                        e.Cancel = True
                                        Exit Sub
                                    End If


                                Else
                                    ' An address without contacts has no target for a price, so
                                    ' the record is skipped and counted like a 0 price.
                                    Protokoll.WriteEntry("Für die Adresse: " & AdrNr & " gibt es keinen Ansprechpartner - der abweichende Preis zum Artikel: " & Artnr & " wird nicht übernommen.", BPNiveau.VerboseDebug)
                                    IndividuellePreisAnzahl = IndividuellePreisAnzahl + 1
                                End If

                            End With

                        End If
                        BPArrayNr = BPArrayNr + 1

                    Next
                    If SQLText <> IndividuellePreisMuster Then
                        'bedeutet: es wurden schon Preise in den SQL-Text geschrieben
                        SQLText = Left(SQLText, SQLText.Length - 11) & ";"
                        Protokoll.WriteEntryProcedure(SQLText, BPNiveau.VerboseDebug)
                        If Not FBExecuteSQLNonQuery(SQLText, Nothing, "") Then
                            Protokoll.WriteErrorEntry("Der SQL Befehl zum Füllen der internen abweichende Preise Tabelle hat einen Fehler zurückgegeben (Mehr Info bei maximaler Protokollierung!)")
                        End If
                        SQLText = IndividuellePreisMuster
                    End If
                    chunkCounter = chunkCounter + 1
                Loop

                ' Sets the defaults for all staged rows in one statement, because the INSERT above
                ' writes only ADRNR, ARTNR, ASPID and LTZAEND.
                SQLText = "Update SYNC_N_INDIVPREISE set Change='0',WSHOPKZ=1;"
                If Not FBExecuteSQLNonQuery(SQLText, Nothing, "") Then
                    Protokoll.WriteErrorEntry("Der SQL Befehl zum Setzen von Standardwerten in der Individualpreistabelle hat einen Fehler verusacht.")
                End If

                Protokoll.WriteEntry("Gesamtzeit zum Posten in FB Datenbank von: " & BPArrayNr.ToString & " Büro+ Individualpreise: " & BPPACK.ElapsedMilliseconds & " ms", BPNiveau.Minimal)
                ' Worked example: 10 büro+ records, one 0 price skipped, one address with three
                ' contacts and eight with one. BPSollAnzahl = 10 + 2 = 12, staging rows = 8 + 3 =
                ' 11, BPIstAnzahl = 11 + 1 = 12, so the check passes.
                BPIstAnzahl = FBGetRecordcount("SYNC_N_INDIVPREISE", "", Nothing) + IndividuellePreisAnzahl   'diese setzt sich zusammen aus den wirklichen Individualpreisen und den nicht übernommenen abweichenden Preisen (0,- Euro oder Adresse ohne Ansprechpartner), die ja auch abweichende Preise sind, allerdings keine Individualpreise.
                If BPSollAnzahl <> BPIstAnzahl Then
                    Meldung = "Unterschied zwischen büro+ abweichende Preise-Tabelle und der gerade eingelesenen 'Abweichende Preise Tabelle' gefunden. --> Protokoll." & vbNewLine
                    Meldung &= "Datensatzanzahl büro+ vor Einlesen: " & BPSollAnzahl & vbNewLine
                    Meldung &= "Datensatzanzahl eingelesen: " & BPIstAnzahl.ToString
                    Protokoll.WriteErrorEntry("BGWBPSynceinlesenDoWork: " & Meldung)
                    Meldung = "Unterschied zwischen büro+ abweichende Preise-Tabelle und der gerade eingelesenen 'Abweichende Preise Tabelle' gefunden. --> Protokoll." & vbNewLine
                    BGWrueckmeldung.Art = BGWProgressArt.FEHLER
                    BGWrueckmeldung.Meldung = Meldung
                    BGWBPSynceinlesen.ReportProgress(0, BGWrueckmeldung)
                    e.Cancel = True
                    ' Leaves without reaching Ende, so e.Result stays unset and the range is not
                    ' cancelled; e.Cancel still makes the caller return False.
                    Exit Sub
                Else
                    Meldung = BPIstAnzahl.ToString & " abweichende Artikeldaten in der Zwischentabelle. "
                    Protokoll.WriteEntryProcedure(Meldung, BPNiveau.Minimal)
                End If
                BPAbwArtikelDaten.CancelRange()

        End Select

        ' A cancel request that arrives after the last per-row check is still reported as a
        ' cancellation.
        If BGWBPSynceinlesen.CancellationPending Then
            e.Cancel = True
        End If

Ende:
        ' e.Result is 100 on every path through Ende. The RunWorkerCompleted handler looks only at
        ' cancellation and errors, not at this value.
        e.Result = 100


    End Sub
    ''' <summary>
    ''' Runs for each ReportProgress of the büro+ worker and draws the progress object onto
    ''' FrmDBSync. A negative Rekordanzahl or Counter is replaced with 100, so the bar never gets a
    ''' negative bound or value, and Value is capped at Maximum. FEHLER reports are written in red
    ''' to the ARTIKEL row of the status grid, whichever table was being read.
    ''' </summary>
    Private Sub BGWBPSynceinlesen_OnProgressChanged(ByVal sender As Object, ByVal e As System.ComponentModel.ProgressChangedEventArgs) _
         Handles BGWBPSynceinlesen.ProgressChanged
        Dim BGWrueckmeldung As BGWProgress = CType(e.UserState, BGWProgress)

        '###### Sicherheitsabfrage, ob völliger Unsinn eingegeben wurde ########
        If BGWrueckmeldung.Rekordanzahl < 0 Then BGWrueckmeldung.Rekordanzahl = 100
        If BGWrueckmeldung.Counter < 0 Then BGWrueckmeldung.Counter = 100

        Select Case BGWrueckmeldung.Art
            Case BGWProgressArt.FORTSCHRITTSANZEIGE
                With FrmDBSync
                    .PBarFortschritt.Minimum = 0
                    .PBarFortschritt.Maximum = CInt(BGWrueckmeldung.Rekordanzahl)
                    If CInt(BGWrueckmeldung.Counter) > CInt(BGWrueckmeldung.Rekordanzahl) Then
                        .PBarFortschritt.Value = CInt(BGWrueckmeldung.Rekordanzahl)
                    Else
                        .PBarFortschritt.Value = CInt(BGWrueckmeldung.Counter)
                    End If

                    ' The text labels and the remaining-time estimate refresh only when Counter is
                    ' a multiple of 10. Every 500-row report from DoWork meets that; a final total
                    ' does only if it happens to be a multiple of 10.
                    If BGWrueckmeldung.Counter Mod 10 = 0 Then
                        .LblFortschritt.Text = BGWrueckmeldung.Counter.ToString & " / " & BGWrueckmeldung.Rekordanzahl.ToString
                        .lblFortschrittZeit.Text = ("Restzeit: " & Restzeitberechnung(Startzeit_Aktueller_Vorgang, BGWrueckmeldung.Rekordanzahl, BGWrueckmeldung.Counter))
                        .Refresh()
                    End If

                End With

            Case BGWProgressArt.FEHLER

                Abgleich_DGVStatus_Eintragen_Ohne_Datatable(DGVStatustabelle.ARTIKEL, BGWrueckmeldung.Meldung, Meldungsfarbe.rot)
        End Select

    End Sub
    ''' <summary>
    ''' Fills the progress bar and clears the labels whatever the outcome, then records a
    ''' cancellation or an exception in AbbruchSync for Sync_Tabelle_N_einlesen.
    ''' </summary>
    Private Sub BGWBPSynceinlesen_RunWorkerCompleted(ByVal sender As Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles BGWBPSynceinlesen.RunWorkerCompleted
        With FrmDBSync
            .PBarFortschritt.Value = .PBarFortschritt.Maximum
            .LblFortschritt.Text = ""
            .lblFortschrittZeit.Text = ""
        End With
        If e.Cancelled Or e.Error IsNot Nothing Then
            AbbruchSync = True
        End If
    End Sub
    ''' <summary>
    ''' Runs the büro+ read for one table kind and blocks until it ends, returning False when the
    ''' worker was cancelled or threw. Application.DoEvents keeps the message loop running during
    ''' the wait, so the progress and completion handlers get their turn; other UI input is
    ''' processed as well.
    ''' </summary>
    Public Function Sync_Tabelle_N_einlesen(ByVal Tabellenname As String) As Boolean
        AbbruchSync = False

        ' A new worker on each call; assigning it to the WithEvents field moves the Handles
        ' bindings to it.
        BGWBPSynceinlesen = New BackgroundWorker()
        BGWBPSynceinlesen.WorkerReportsProgress = True

        ' Allow the background worker to report progress.
        ' Allow the background worker to be canceled.
        BGWBPSynceinlesen.WorkerSupportsCancellation = True
        ' Kick off the asynchronous operation.
        BGWBPSynceinlesen.RunWorkerAsync(Tabellenname)
        ' Loop until the operation is complete. 
        While BGWBPSynceinlesen.IsBusy
            System.Windows.Forms.Application.DoEvents()
        End While

        If AbbruchSync Then Return False

        Return True
    End Function

#End Region

#Region "BGW Shopware Sync"

    ''' <summary>
    ''' Worker for the shop side. Like the büro+ worker, it is replaced on each
    ''' Sync_Tabelle_S_einlesen call and shares BGWrueckmeldung, Startzeit_Aktueller_Vorgang and
    ''' AbbruchSync.
    ''' </summary>
    Public WithEvents BGWSWSynceinlesen As New BackgroundWorker
    ''' <summary>
    '''  Diese Funktion liest die Artikel, Artikelkategorien bzw. abweichenden Preise aus der Shopware-Datenbank aus und überträgt sie in die Zwischentabelle
    ''' </summary>
    Private Sub BGWSWSynceinlesenDoWork(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles BGWSWSynceinlesen.DoWork
        ' Do some time-consuming work on this thread.

        Dim TabellenName As String = CStr(e.Argument)
        ' Shop products and categories are read from MySQL into MySQLDataset in pages of MaxResult
        ' rows; individual prices are read with one query. All go into the SYNC_S_ tables, and
        ' unlike the büro+ side there is no count check at the end.
        Dim SQLtext As String = ""
        Dim SQLIndvidualpreisMuster As String = ""
        Dim SQLperMySQLTransfer As String = ""
        Dim SWSTelleNow, start As Integer
        Dim SWStelleNowString As String
        Dim SW6TRans As FbTransaction
        Dim sqlc As New StringBuilder
        Dim SW6Pack As New Stopwatch
        Dim SWIstAnzahl, SWSollAnzahl As Integer
        Dim SWArrayNr As Integer
        Dim SWWebshopFeldStringValue As String
        Dim SWLtzAendern As String
        Dim SWKonstID As String
        Dim SWKundenID As String
        Dim SWKategorienNummer As Object
        Dim SWParentNummer As Object
        Dim FBSWID As String
        Dim Indexfeldvalue As String
        Dim SWAnsprechpartnerNummer As Object
        Dim indexCounter As Integer = 0
        Dim SwArtnr As String
        Dim timeStamp As String
        Dim SQLsn As Integer
        Dim BazNamen As String
        Dim SQLNr As Integer
        Dim chunkCounter As Integer
        Dim SQLSignatur As String
        ' Page size for the LIMIT offset, count queries; the page loop ends on the first page
        ' shorter than this.
        Dim MaxResult As Integer = 10000

        ' TabellenName is used as given here, without upper-casing, so only exact upper-case names
        ' match a Case. For INDIVPREISE the sequence GSSIP_ID is also restarted at 1.
        Select Case TabellenName
            Case "ARTIKEL"
                '###### Alte Datensätze aus der Zwischentabelle löschen #######

                'Setzt voraus, dass die Zwischentabelle immer leer sein muss. Sonst werden alle Datensätze beim Einlesen gelöscht
                FBDeleteTableContent("SYNC_S_PRODUCTS", Nothing)
            Case "ARTIKELKATEGORIEN"
                FBDeleteTableContent("SYNC_S_CATEGORIES", Nothing)
            Case "INDIVPREISE"
                FBDeleteTableContent("SYNC_S_INDIVPREISE", Nothing)
                SQLtext = "ALTER SEQUENCE GSSIP_ID RESTART WITH 1;"
                FBExecuteSQLNonQuery(SQLtext, Nothing, "")
        End Select

        ' The row reader is cleared here; at Ende it is closed only if it was set in between.
        MySQLZeilenReader = Nothing

        BGWrueckmeldung.Counter = 0
        BGWrueckmeldung.Art = BGWProgressArt.FORTSCHRITTSANZEIGE

        Startzeit_Aktueller_Vorgang = Now

        SW6Pack.Restart()
        chunkCounter = 0

        Select Case TabellenName
            Case "ARTIKEL"

                ' SWSollAnzahl only scales the progress bar; it is not compared with the staging
                ' count afterwards.
                SQLtext = "select count(*) as anz FROM product;"
                SWSollAnzahl = MySQLGetRecordcount("product", SQLtext)
                BGWrueckmeldung.Rekordanzahl = SWSollAnzahl
                BGWrueckmeldung.Labeltext = "Shopware Artikel"

                '###### Die Datensätze aus Shopware in die Zwischentabelle schreiben #######
                Do
                    SWSTelleNow = 0
                    ' Pages through product with LIMIT offset, count. Ordering by id and
                    ' version_id keeps the row order fixed between pages, so while the data stays
                    ' unchanged, rows are neither skipped nor repeated. hex(id) turns the binary
                    ' id into text for the SWID.
                    SQLtext = "SELECT hex(id) AS swid, product_number, created_at, updated_at FROM product ORDER BY id, version_id LIMIT " & chunkCounter * MaxResult & ", " & MaxResult.ToString & ";"
                    Protokoll.WriteEntry("***********************     lese Shopware Artikel in Zwischentabelle: Durchlauf: " & chunkCounter.ToString & "     ***********************", BPNiveau.Minimal)
                    Protokoll.WriteEntry("Es werden ab dem " & (chunkCounter * MaxResult).ToString & ". Datensatz nun " & MaxResult.ToString &
                                         " Datensätze von insgesamt: " & SWSollAnzahl.ToString & " eingelesen.", BPNiveau.Minimal)
                    MySQLFillDataset("product", 13, "", SQLtext, "")
                    ' An empty page ends the read through Ende. This also happens when the total
                    ' is an exact multiple of MaxResult; the extra empty page then skips the
                    ' timing log below.
                    If MySQLDataset.Tables("product").Rows.Count = 0 Then
                        Protokoll.WriteEntry("Keine Artikel im Webshop gefunden.", BPNiveau.Minimal)
                        GoTo Ende
                    End If
                    ' The stopwatch restarts for each page, so the time logged after the loop
                    ' covers the last page.
                    SW6Pack.Restart()
                    ' One Firebird transaction per page. On any exception it is rolled back and
                    ' the exception rethrown, so RunWorkerCompleted sees e.Error; earlier pages
                    ' stay committed.
                    SW6TRans = FB_Tabellen.BeginTransaction()
                    Try
                    sqlc = New StringBuilder
                    SWArrayNr = 0
                    sqlc.AppendLine("EXECUTE BLOCK AS BEGIN")
                    For Each row As DataRow In MySQLDataset.Tables("product").Rows
                        SWSTelleNow += 1
                        SWArrayNr += 1

                        ' The hex text is lower-cased. BP_SW_DBCompare matches the SYNC_N_ and
                        ' SYNC_S_ tables on SWID by equality, so this form has to agree with the
                        ' SWID written on the büro+ side.
                        FBSWID = row.Item("swid").ToString.ToLower

                        Dim CreationLtzAend As Date = DateNOTDBNull(row.Item("created_at"), #1/1/1900#)
                        Dim UpdateLtzAend As Date = DateNOTDBNull(row.Item("updated_at"), #1/1/1900#)
                        ' LTZAEND is the later of created_at and updated_at, with a null read as
                        ' 1.1.1900; a product never updated therefore uses its creation time.
                        Dim SieteLtzAend As Date = If(UpdateLtzAend > CreationLtzAend, UpdateLtzAend, CreationLtzAend)
                        SwArtnr = StringNOTDBNull(row.Item("product_number"), "")   'KD Nr in Shop
                        SwArtnr = SwArtnr.Replace("'", "''")

                        sqlc.AppendFormat("  INSERT INTO SYNC_S_PRODUCTS (SWID, LTZAEND, PRODUCT_NUMBER, CHANGE) VALUES ('{0}', '{1:yyyy-MM-dd HH:mm:ss}', '{2}', '0');", FBSWID, SieteLtzAend, SwArtnr)

                        sqlc.AppendLine()
                        ' SWArrayNr counts the rows in the open EXECUTE BLOCK. Every 125 rows the
                        ' block is closed, executed in the page's transaction and a new one begun;
                        ' the remainder is sent after the loop.
                        If SWArrayNr Mod 125 = 0 Then
                            sqlc.AppendLine("END")
                            Using FBSQLC As FbCommand = New FbCommand(sqlc.ToString, FB_Tabellen, SW6TRans)
                                FBSQLC.ExecuteNonQuery()
                            End Using
                            sqlc.Clear()
                            sqlc.AppendLine("EXECUTE BLOCK AS BEGIN")
                            SWArrayNr = 0
                        End If

                        ' Reports every 500 rows, with the earlier full pages added. For example,
                        ' row 500 of the third page (chunkCounter 2) gives 20500.
                        If SWSTelleNow Mod 500 = 0 Or SWSTelleNow = 0 Then
                            BGWrueckmeldung.Art = BGWProgressArt.FORTSCHRITTSANZEIGE
                            BGWrueckmeldung.Counter = SWSTelleNow + chunkCounter * MaxResult
                            BGWrueckmeldung.Rekordanzahl = SWSollAnzahl

                            BGWSWSynceinlesen.ReportProgress(0, BGWrueckmeldung)
                        End If

                        ' On cancel, the page's uncommitted rows are rolled back and the sub is
                        ' left directly, without running the code at Ende.
                        If BGWSWSynceinlesen.CancellationPending Then
                            SW6TRans.Rollback()
                            e.Cancel = True
                            Exit Sub
                        End If
                    Next
                    If SWArrayNr > 0 Then
                        sqlc.AppendLine("END")
                        Using FBSQLC As FbCommand = New FbCommand(sqlc.ToString, FB_Tabellen, SW6TRans)
                            FBSQLC.ExecuteNonQuery()
                        End Using
                    End If

                    SW6TRans.Commit()
                    Catch
                        SW6TRans.Rollback()
                        Throw
                    End Try
                    Try
                        ' Disposing the page's DataTable is best effort; any exception is
                        ' swallowed.
                        MySQLDataset.Tables("product").Dispose()
                    Catch ex As Exception
                    End Try
                    ' A page with fewer than MaxResult rows is the last one. For example, 25000
                    ' products give pages of 10000, 10000 and 5000, and the loop stops after the
                    ' third with chunkCounter 2.
                    If SWSTelleNow <> MaxResult Then Exit Do
                    chunkCounter = chunkCounter + 1
                Loop


                ' The total is rebuilt as the last page size plus the full earlier pages: 5000 + 2
                ' × 10000 = 25000 in that example.
                Protokoll.WriteEntry("Shopwareartikel in Zwischentabelle: Gesamtzeit zum Posten in FB Datenbank von: " & (SWSTelleNow + chunkCounter * MaxResult).ToString & " Shopware Artikeldatensätze: " & SW6Pack.ElapsedMilliseconds & " ms", BPNiveau.Minimal)

            ' Categories follow the same paging, transaction and block pattern as products, but
            ' store no product number.
            Case "ARTIKELKATEGORIEN"

                SWSollAnzahl = MySQLGetRecordcount("category", "")
                BGWrueckmeldung.Rekordanzahl = SWSollAnzahl
                BGWrueckmeldung.Labeltext = "Shopware Artikelkategorien"
                Do
                    '###### Die Datensätze aus Shopware in die Zwischentabelle schreiben #######
                    SWSTelleNow = 0
                    SQLtext = "SELECT hex(id) AS swid, created_at, updated_at FROM category ORDER BY id, version_id LIMIT " & chunkCounter * MaxResult & ", " & MaxResult.ToString & ";"
                    Protokoll.WriteEntry("***********************     lese Shopware Artikelkategorien in Zwischentabelle: Durchlauf: " & chunkCounter.ToString & "     ***********************", BPNiveau.Minimal)
                    Protokoll.WriteEntry("Es werden ab dem " & (chunkCounter * MaxResult).ToString & ". Datensatz nun " & MaxResult.ToString &
                                         " Datensätze von insgesamt: " & SWSollAnzahl.ToString & " eingelesen.", BPNiveau.Minimal)
                    ' The DataTable is named CATEGORY here, and the Rows and Dispose calls below
                    ' look it up under that name.
                    MySQLFillDataset("CATEGORY", 14, "", SQLtext, "")

                    If MySQLDataset.Tables("CATEGORY").Rows.Count = 0 Then
                        Protokoll.WriteEntry("Keine Artikelkategorien im Shop gefunden.", BPNiveau.Minimal)
                        GoTo Ende
                    End If
                    SW6Pack.Restart()
                    SW6TRans = FB_Tabellen.BeginTransaction()
                    Try
                    sqlc = New StringBuilder
                    SWArrayNr = 0
                    sqlc.AppendLine("EXECUTE BLOCK AS BEGIN")
                    For Each row As DataRow In MySQLDataset.Tables("CATEGORY").Rows
                        SWSTelleNow += 1
                        SWArrayNr += 1

                        FBSWID = row.Item("swid").ToString.ToLower

                        Dim CreationLtzAend As Date = DateNOTDBNull(row.Item("created_at"), #1/1/1900#)
                        Dim UpdateLtzAend As Date = DateNOTDBNull(row.Item("updated_at"), #1/1/1900#)
                        Dim SiebeneLtzAend As Date = If(UpdateLtzAend > CreationLtzAend, UpdateLtzAend, CreationLtzAend)
                        sqlc.AppendFormat(" INSERT INTO SYNC_S_CATEGORIES (SWID, LTZAEND, CHANGE) VALUES ('{0}', '{1:yyyy-MM-dd HH:mm:ss}', '0');", FBSWID, SiebeneLtzAend)

                        sqlc.AppendLine()
                        If SWArrayNr Mod 125 = 0 Then
                            sqlc.AppendLine("END")
                            Using FBSQLC As FbCommand = New FbCommand(sqlc.ToString, FB_Tabellen, SW6TRans)
                                FBSQLC.ExecuteNonQuery()
                            End Using
                            sqlc.Clear()
                            sqlc.AppendLine("EXECUTE BLOCK AS BEGIN")
                            SWArrayNr = 0
                        End If

                        If SWSTelleNow Mod 500 = 0 Or SWSTelleNow = 0 Then
                            BGWrueckmeldung.Art = BGWProgressArt.FORTSCHRITTSANZEIGE
                            BGWrueckmeldung.Counter = SWSTelleNow + chunkCounter * MaxResult
                            BGWrueckmeldung.Rekordanzahl = SWSollAnzahl

                            BGWSWSynceinlesen.ReportProgress(0, BGWrueckmeldung)
                        End If

                        If BGWSWSynceinlesen.CancellationPending Then
                            SW6TRans.Rollback()
                            e.Cancel = True
                            Exit Sub
                        End If
                    Next
                    If SWArrayNr > 0 Then
                        sqlc.AppendLine("END")
                        Using FBSQLC As FbCommand = New FbCommand(sqlc.ToString, FB_Tabellen, SW6TRans)
                            FBSQLC.ExecuteNonQuery()
                        End Using
                    End If

                    SW6TRans.Commit()
                    Catch
                        SW6TRans.Rollback()
                        Throw
                    End Try
                    Try
                        MySQLDataset.Tables("CATEGORY").Dispose()
                    Catch ex As Exception
                    End Try
                    If SWSTelleNow <> MaxResult Then Exit Do
                    chunkCounter = chunkCounter + 1
                Loop
                Protokoll.WriteEntry("Shopware Artikelkategorien: Gesamtzeit zum Posten in FB Datenbank von: " & (SWSTelleNow + chunkCounter * MaxResult).ToString & " Datensätzen: " & SW6Pack.ElapsedMilliseconds & " ms", BPNiveau.Minimal)

            ' Individual prices are read with one query, without paging. Before reading, this
            ' branch deletes rows from the shop's vio_customer_price table whose product or
            ' customer no longer exists or whose product version differs from Product_Version_ID,
            ' so it changes the shop database.
            Case "INDIVPREISE"
                '###### sql lesende Tabelle, vio_customer_price belsetzen #######
                If Product_Version_ID = "" Then
                    ' Product_Version_ID is kept across runs. When it is empty, it is taken from
                    ' the most recently created product, and if that yields nothing, a fixed
                    ' version id is used.
                    Product_Version_ID = MySQLGetStringVALUE("SELECT hex(version_id) FROM product order BY product.created_at DESC LIMIT 1;").ToLower
                    If Product_Version_ID = "" Then
                        Product_Version_ID = "0fa91ce3e96a4bc2be4bd9ce752c3425"
                    End If
                End If
                'Alle Einträge der vio_customer_price Tabelle löschen die nicht mehr hier passen
                'Löschen von überflüssigen Einträgen
                SQLtext = "delete from vio_customer_price where product_id not in (select id from product where product.id=vio_customer_price.product_id)"
                MySQLExecuteSQLNonQuery(SQLtext, False)

                SQLtext = "delete from vio_customer_price where customer_id not in (select id from customer where customer.id=vio_customer_price.customer_id)"
                MySQLExecuteSQLNonQuery(SQLtext, False)

                'Löschen ist bei einem Versionswechsel notwendig - oder allgemeine passende version raussuchen...
                SQLtext = "delete from vio_customer_price where hex(product_version_id)<>'" & Product_Version_ID & "';"
                MySQLExecuteSQLNonQuery(SQLtext, False)

                ' SWSollAnzahl counts all remaining vio_customer_price rows and only scales the
                ' progress bar. The query below may return fewer rows, because it keeps only
                ' customers mapped to a contact person.
                SWSollAnzahl = MySQLGetRecordcount("vio_customer_price", "")
                SWStelleNow = 0
                BGWrueckmeldung.Rekordanzahl = SWSollAnzahl
                BGWrueckmeldung.Labeltext = "Shopware abweichende Artikelpreise"
                Protokoll.WriteEntryProcedure(SWSollAnzahl.ToString & " " & BGWrueckmeldung.Labeltext, BPNiveau.Minimal)

                ' Joins each price with its product for the article number and with the CS_SC6
                ' mapping, where the customer's hex id is the swid and bpid gives the büro+
                ' contact ID. The WHERE on bptable = 'ANSPRECHPARTNER' drops prices of customers
                ' without such a mapping, which makes the second LEFT JOIN act like an inner join.
                SQLtext = "Select "
                SQLtext &= " hex(`vio_customer_price`.`customer_id`) as CUSTID,"
                SQLtext &= " `product`.`product_number` AS ARTNR,"
                SQLtext &= " `vio_customer_price`.`quantity_start` as AB_MENGE,"
                SQLtext &= " `vio_customer_price`.`updated_at` as LTZAEND,"
                SQLtext &= " `CS_SC6`.`bpid` as ASPID"
                SQLtext &= " FROM"
                SQLtext &= " `vio_customer_price`"
                SQLtext &= " Left OUTER JOIN `product` ON (`vio_customer_price`.`product_id` = `product`.`id`)"
                SQLtext &= " LEFT OUTER JOIN `CS_SC6` ON (hex(`vio_customer_price`.`customer_id`) = `CS_SC6`.`swid`)"
                SQLtext &= " WHERE"
                SQLtext &= " `CS_SC6`.`bptable` = 'ANSPRECHPARTNER'"
                MySQLFillDataset("vio_customer_price", 49, "", SQLtext, "")
                SWStelleNow = 0
                ' INSERT head of the batch. As on the büro+ side, comparing SQLtext with
                ' SQLIndvidualpreisMuster tells whether SELECT parts are pending.
                SQLtext = "INSERT INTO SYNC_S_INDIVPREISE (CUSTID,ARTNR,ASPID,AB_MENGE,CHANGE,LTZAEND) "
                SQLIndvidualpreisMuster = SQLtext

                For Each myRow As DataRow In MySQLDataset.Tables("vio_customer_price").Rows
                    '###### Tabellenheader "einbauen" bzw überhaupt mal das Insert into schreiben. #######
                    SWStelleNow = SWStelleNow + 1

                    ' Each price adds one SELECT … FROM RDB$DATABASE UNION ALL part. CUSTID is
                    ' lower-cased, the article number has its quotes doubled, and CHANGE is
                    ' written as '0'.
                    SQLtext = SQLtext & " Select "

                    SQLtext = SQLtext & "'" & myRow.Item("CUSTID").ToString.ToLower & "',"
                    SQLtext = SQLtext & "'" & myRow.Item("ARTNR").ToString.Replace("'", "''") & "',"
                    SQLtext = SQLtext & "'" & myRow.Item("ASPID").ToString & "',"
                    SQLtext = SQLtext & myRow.Item("AB_MENGE").ToString & ","

                    SQLtext = SQLtext & "'0',"
                    SWLtzAendern = myRow.Item("LTZAEND").ToString
                    ' A missing or all-zero update time is stored as 01.01.1950 00:00:00; other
                    ' values are copied in their ToString form.
                    If SWLtzAendern = "00.00.0000 00:00:00" Or SWLtzAendern = "" Then
                        SWLtzAendern = "01.01.1950 00:00:00"
                    End If
                    SQLtext = SQLtext & "'" & SWLtzAendern & "'"

                    SQLtext = SQLtext & " FROM RDB$DATABASE UNION ALL"

                    ' Every 120 prices the batch is closed. Cutting 10 characters removes the
                    ' trailing " UNION ALL"; the text has no trailing space here, unlike the büro+
                    ' side, which cuts 11.
                    If SWStelleNow Mod 120 = 0 Then   '125 sind entspricht etwa der maximalen Anzahl an SQL Befehlsmöglichkeit (bei Firebird)

                        ' If executing the batch throws, the message and the SQL are logged and
                        ' the loop goes on with a fresh head. Those rows are then missing from
                        ' SYNC_S_INDIVPREISE, but the run is not cancelled.
                        Try
                            SQLtext = Left(SQLtext, SQLtext.Length - 10) & ";"
                            FBExecuteSQLNonQuery(SQLtext, Nothing, "")
                            Protokoll.WriteEntry(SQLtext, BPNiveau.VerboseDebug)
                        Catch ex As Exception
                            Meldung = "Ein Fehler ist aufgetreten beim Versuch individuelle Preise aus dem Shop in die Zwischentabelle zu laden: " & ex.Message & vbNewLine
                            Meldung &= SQLtext
                            Protokoll.WriteErrorEntry(Meldung)
                        End Try

                        SQLtext = SQLIndvidualpreisMuster

                    End If

                    ' Progress every 500 prices; chunkCounter stays 0 in this branch, so Counter
                    ' is just the running number.
                    If SWStelleNow Mod 500 = 0 Or SWStelleNow = 0 Then
                        BGWrueckmeldung.Art = BGWProgressArt.FORTSCHRITTSANZEIGE
                        BGWrueckmeldung.Counter = SWStelleNow + chunkCounter * MaxResult
                        BGWrueckmeldung.Rekordanzahl = SWSollAnzahl

                        BGWSWSynceinlesen.ReportProgress(0, BGWrueckmeldung)
                    End If

                    ' Cancelling here leaves directly. Rows from batches already executed remain
                    ' in SYNC_S_INDIVPREISE, since no transaction surrounds them.
                    If BGWSWSynceinlesen.CancellationPending Then
                        e.Cancel = True
                        Exit Sub
                    End If

                Next
                ' Sends the remaining prices of the last, partly filled batch.
                If SQLtext <> SQLIndvidualpreisMuster Then
                    SQLtext = Left(SQLtext, SQLtext.Length - 10) & ";"
                    FBExecuteSQLNonQuery(SQLtext, Nothing, "")
                    Protokoll.WriteEntry(SQLtext, BPNiveau.VerboseDebug)
                End If

                Try
                    MySQLDataset.Tables("vio_customer_price").Dispose()
                Catch ex As Exception

                End Try

                BGWrueckmeldung.Art = BGWProgressArt.FORTSCHRITTSANZEIGE
                BGWrueckmeldung.Counter = SWStelleNow + chunkCounter * MaxResult
                BGWrueckmeldung.Rekordanzahl = SWSollAnzahl

                BGWSWSynceinlesen.ReportProgress(0, BGWrueckmeldung)

                'Löschen von überflüssigen Einträgen
                SQLtext = "Delete from sync_s_indivpreise where aspid=0 or aspid is null;"
                ' Removes rows without a büro+ contact ID, so only prices that can be matched to a
                ' contact remain for the comparison.
                FBExecuteSQLNonQuery(SQLtext, Nothing, "")

        End Select


Ende:

        ' Same e.Result as the büro+ worker; the completion handler reads only cancellation and
        ' errors.
        e.Result = 100

        ' Closes the MySQL row reader if one is set; if closing fails, the error is logged and
        ' Programm_Abbruch ends the program. MYSQL_EXECUTE is reset to False on every path that
        ' reaches Ende.
        Try
            If Not IsNothing(MySQLZeilenReader) Then MySQLZeilenReader.Close()
        Catch ex As Exception
            Meldung = "Ein Fehler ist aufgetreten: " & ex.Message
            Protokoll.WriteErrorEntry("BGWSyncEinlesen: " & Meldung)
            Programm_Abbruch()
        End Try
        Try
            If Not IsNothing(MySQLZeilenReader) Then MySQLZeilenReader = Nothing
        Catch ex As Exception

        End Try

        MYSQL_EXECUTE = False
    End Sub
    ''' <summary>
    ''' Draws progress the same way as the büro+ handler, including the clamping of negative values.
    ''' FEHLER reports are handled differently, as described next.
    ''' </summary>
    Private Sub BGWSWSynceinlesen_OnProgressChanged(ByVal sender As Object, ByVal e As System.ComponentModel.ProgressChangedEventArgs) _
     Handles BGWSWSynceinlesen.ProgressChanged
        Dim BGWrueckmeldung As BGWProgress = CType(e.UserState, BGWProgress)

        '###### Sicherheitsabfrage, ob völliger Unsinn eingegeben wurde ########
        If BGWrueckmeldung.Rekordanzahl < 0 Then BGWrueckmeldung.Rekordanzahl = 100
        If BGWrueckmeldung.Counter < 0 Then BGWrueckmeldung.Counter = 100

        Select Case BGWrueckmeldung.Art
            Case BGWProgressArt.FORTSCHRITTSANZEIGE
                With FrmDBSync
                    .PBarFortschritt.Minimum = 0
                    .PBarFortschritt.Maximum = CInt(BGWrueckmeldung.Rekordanzahl)
                    If CInt(BGWrueckmeldung.Counter) > CInt(BGWrueckmeldung.Rekordanzahl) Then
                        .PBarFortschritt.Value = CInt(BGWrueckmeldung.Rekordanzahl)
                    Else
                        .PBarFortschritt.Value = CInt(BGWrueckmeldung.Counter)
                    End If

                    If BGWrueckmeldung.Counter Mod 10 = 0 Then
                        .LblFortschritt.Text = BGWrueckmeldung.Counter.ToString & " / " & BGWrueckmeldung.Rekordanzahl.ToString
                        .lblFortschrittZeit.Text = ("Restzeit: " & Restzeitberechnung(Startzeit_Aktueller_Vorgang, BGWrueckmeldung.Rekordanzahl, BGWrueckmeldung.Counter))
                        .Refresh()
                    End If

                End With

            ' Moves a visible FrmDBSync to the left screen edge, then shows the message in a modal
            ' error box instead of writing it to the status grid.
            Case BGWProgressArt.FEHLER
                Try
                    If FrmDBSync.Visible Then FrmDBSync.Left = 0
                Catch ex As Exception

                End Try

                MessageBox.Show(BGWrueckmeldung.Meldung, "ACHTUNG!", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1, 0, False)

        End Select

    End Sub
    ''' <summary>
    ''' Same completion handling as for the büro+ worker; it sets AbbruchSync for
    ''' Sync_Tabelle_S_einlesen.
    ''' </summary>
    Private Sub BGWSWSynceinlesen_RunWorkerCompleted(ByVal sender As Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles BGWSWSynceinlesen.RunWorkerCompleted
        With FrmDBSync
            .PBarFortschritt.Value = .PBarFortschritt.Maximum
            .LblFortschritt.Text = ""
            .lblFortschrittZeit.Text = ""
        End With
        If e.Cancelled Or e.Error IsNot Nothing Then
            AbbruchSync = True
        End If
    End Sub
    ''' <summary>
    ''' Same pattern as Sync_Tabelle_N_einlesen, for the shop side; returns False when the worker
    ''' was cancelled or failed.
    ''' </summary>
    Public Function Sync_Tabelle_S_einlesen(ByVal Tabellenname As String) As Boolean
        '' Start the asynchronous operation.
        AbbruchSync = False

        ' As on the büro+ side, each call builds a new worker that the WithEvents field binds to
        ' the handlers above, then waits with DoEvents.
        BGWSWSynceinlesen = New BackgroundWorker()
        BGWSWSynceinlesen.WorkerReportsProgress = True

        ' Allow the background worker to report progress.
        ' Allow the background worker to be canceled.
        BGWSWSynceinlesen.WorkerSupportsCancellation = True
        ' Kick off the asynchronous operation.
        BGWSWSynceinlesen.RunWorkerAsync(Tabellenname)
        ' Loop until the operation is complete. 
        While BGWSWSynceinlesen.IsBusy
            System.Windows.Forms.Application.DoEvents()
        End While

        If AbbruchSync Then Return False

        Return True
    End Function

#End Region


    ''' <summary>
    ''' Decides whether the database sync should be offered now. It returns True inside the IDE and
    ''' False when the program was started with the dbsync parameter. Otherwise an interval of 0
    ''' days disables it, and any other interval makes it due once DBSyncDatum plus that many days
    ''' is not later than now; for example, a last sync on day D with interval 7 is due from day D+7
    ''' at the same time of day.
    ''' </summary>
    Public Function DBSyncAnzeigen() As Boolean
        If IsIde() Then Return True
        If ProgrammStartParameter = "dbsync" Then Return False

        ' The interval is stored as a double and rounded with CInt, so 2.5 becomes 2 (banker's
        ' rounding) and 2.6 becomes 3.
        Dim Intervall As Integer = CInt(FBHashGetProgrammParameter("INTERVALLDBSYNCTAGE", FBProgramParameterType.DOUBLE))
        If Intervall = 0 Then Return False

        Dim mydate As Date = CDate(FBHashGetProgrammParameter("DBSyncDatum", FBProgramParameterType.DATE))

        Dim newdate As Date

        newdate = DateAdd(DateInterval.Day, Intervall, mydate)
        If newdate <= Now Then
            Return True
        Else
            Return False
        End If

    End Function

    ''' <summary>
    ''' Compares a filled SYNC_N_ table with its SYNC_S_ counterpart entirely inside Firebird and
    ''' records the result in the Change column: N for büro+ rows new to the shop, C for changed
    ''' ones, D for shop rows to delete. Table and key column names come from TVG and are pasted
    ''' into the SQL unquoted, so they must be valid Firebird identifiers. It returns True when all
    ''' steps ran, even if a single UPDATE failed and was only logged. It returns False when a
    ''' connection check fails or the step-4 reader cannot be opened.
    ''' </summary>
    Public Function BP_SW_DBCompare(ByVal TVG As BP_SW_Tabellenvergleich_sync_struct) As Boolean
        'Kernaufgabe hier - alle neuen, alle zu ändernden und alle zu löschenden  BPDatensätze herausfiltern - die Löschkandidaten und die Neuen vom Shop gelesen herausfinden und in der Tabelle markieren.
        Dim fbtable As FbDataReader
        Dim SQLText, SQLtext2 As String
        Dim Muster As String = ""
        Dim BPAnzahl, SWAnzahl As Integer
        Dim CompaRing As New Stopwatch
        Dim Läufer As Integer = 0

        Dim fbCommand As FbCommand

        Dim sqlc As New System.Text.StringBuilder

        '####################################################################

        '#####################################################################

        If TVG.Prüfdatum_String = "" Then TVG.Prüfdatum_String = "1900.1.1 00:00:00"

        '##############################################################################
        'Alle auf 0 Setzen in beiden Tabellen Sync_N_Table and SYNC_S_Table
        '#############################################################################
        Meldung = TVG.BPTabellenname & " wird gegengeprüft mit der Shoptabelle: " & TVG.SWTabellenname
        Protokoll.WriteEntryProcedure(Meldung, BPNiveau.Minimal)

        ' Every row in both tables starts as '0', so no mark from an earlier comparison survives;
        ' rows that no step touches keep '0'.
        SQLtext2 = "Update  " & TVG.BPTabellenname & " set Change = '0';"
        FBExecuteSQLNonQuery(SQLtext2, Nothing, "")
        SQLtext2 = "Update  " & TVG.SWTabellenname & " set Change = '0';"
        FBExecuteSQLNonQuery(SQLtext2, Nothing, "")

        SWAnzahl = FBGetRecordcount(TVG.SWTabellenname, "", Nothing)
        BPAnzahl = FBGetRecordcount(TVG.BPTabellenname, "", Nothing)

        Protokoll.WriteEntryProcedure("Datensätze Shopware Tabelle: " & TVG.SWTabellenname & ": " & SWAnzahl.ToString, BPNiveau.Minimal)
        Protokoll.WriteEntryProcedure("Anzahl Datensätze büro+ Tabelle: " & TVG.BPTabellenname & ": " & BPAnzahl.ToString, BPNiveau.Minimal)

        ' The counts above are only logged. An empty büro+ table skips steps 1 and 2; step 3 then
        ' marks every shop row D, because no SWID can match.
        If BPAnzahl = 0 Then GoTo Keineartikelimbp

        ' A failed ReCheckFBConnection goes to Fehler01, which reports the lost connection in the
        ' status grid and returns False.
        If Not ReCheckFBConnection() Then GoTo Fehler01

        '###################################################################################
        'Alle Änderungen im BÜro+ erkennen und in SYNC_N markieren (Feld Change) - 
        'N=neu / C=Change
        '###################################################################################
        CompaRing.Restart()

        sqlc.Clear()

        ' Step 1: a büro+ row flagged for the shop (WSHOPKZ = 1) whose SWID has no row in the shop
        ' table is marked N.
        sqlc.Append("UPDATE " & TVG.BPTabellenname & "")
        sqlc.Append(" SET Change = 'N'")
        sqlc.Append(" WHERE WSHOPKZ = 1")
        sqlc.Append(" AND NOT EXISTS (")
        sqlc.Append(" SELECT 1 ")
        sqlc.Append("  FROM " & TVG.SWTabellenname & " ")
        sqlc.Append("  WHERE " & TVG.SWTabellenname & ".SWID = " & TVG.BPTabellenname & ".SWID")
        sqlc.Append(" );")

        SQLText = sqlc.ToString
        Protokoll.WriteEntry("###############   1.  Vergleich Alle neuen büro+ " & TVG.BPTabellenname & " erkennen #############", BPNiveau.VerboseDebug)
        Protokoll.WriteEntry(SQLText, BPNiveau.VerboseDebug)
        Protokoll.WriteEntry("############################", BPNiveau.VerboseDebug)

        'ab fb3.0 ohne Konstantenindex, also mit Seek:
        If Not FBExecuteSQLNonQuery(SQLText, Nothing, "") Then Protokoll.WriteErrorEntry("Ein Fehler ist aufgetreten beim 1. Vergleich: " & vbNewLine & SQLText)

        Meldung = "Vergleich 1: alle neuen Daten aus büro+ erkennen: " & CompaRing.ElapsedMilliseconds.ToString & " ms"
        Protokoll.WriteEntry(Meldung, BPNiveau.VerboseDebug)


        ' Unlike the other checks, this one writes a message naming Firebird and leaves directly,
        ' with the same False result as Fehler01.
        If Not ReCheckFBConnection() Then
            Abgleich_DGVStatus_Eintragen_Ohne_Datatable(DGVStatustabelle.ARTIKEL, "Verbindung zur Firebird Datenbank getrennt. SC6 muss neu gestartet werden", Meldungsfarbe.rot)
            BP_SW_DBCompare = False
            Exit Function
        End If
        '###################################################################################
        'Alle Änderungen im BÜro+ erkennen und in SYNC_N markieren (Feld Change) - 
        'N=neu / C=Change
        'hierzu gehören insbesondere auch Umsatzänderungsdaten
        '###################################################################################
        CompaRing.Restart()
        Läufer = 0

        sqlc.Clear()

        ' Step 2: rows not already marked N become C when a shop row with the same key
        ' (TVG.SWFeldname against TVG.BPFeldname) has no LTZAEND, or a change time more than 999
        ' ms away. Sub-second differences therefore count as equal: 12:00:00.000 against
        ' 12:00:00.800 stays '0', while against 12:00:01.500 it becomes C.
        sqlc.Append("UPDATE " & TVG.BPTabellenname & "")
        sqlc.Append(" SET Change = 'C'")
        sqlc.Append(" WHERE Change <> 'N'")
        sqlc.Append(" AND EXISTS (")
        sqlc.Append(" SELECT 1 ")
        sqlc.Append(" FROM " & TVG.SWTabellenname)
        sqlc.Append(" WHERE " & TVG.SWTabellenname & "." & TVG.SWFeldname & " = " & TVG.BPTabellenname & "." & TVG.BPFeldname)
        sqlc.Append(" AND (")
        sqlc.Append(TVG.SWTabellenname & ".LTZAEND IS NULL")
        sqlc.Append(" OR ABS(DATEDIFF(MILLISECOND, " & TVG.BPTabellenname & ".LTZAEND, " & TVG.SWTabellenname & ".LTZAEND)) > 999")
        sqlc.Append(")")
        sqlc.Append(");")

        SQLText = sqlc.ToString
        Protokoll.WriteEntry("###############   2. Vergleich  Alle geänderten büro+ Daten erkennen #############", BPNiveau.VerboseDebug)
        Protokoll.WriteEntry(SQLText, BPNiveau.VerboseDebug)
        Protokoll.WriteEntry("############################", BPNiveau.VerboseDebug)

        'ab fb3.0 ohne Konstantenindex, also mit Seek:
        If Not FBExecuteSQLNonQuery(SQLText, Nothing, "") Then Protokoll.WriteErrorEntry("Ein Fehler ist aufgetreten beim 2. Vergleich: " & vbNewLine & SQLText)

        Meldung = "2. Vergleich alle geänderten Daten erkennen: " & CompaRing.ElapsedMilliseconds.ToString & " ms"
        Protokoll.WriteEntry(Meldung, BPNiveau.VerboseDebug)

' Reached after step 2, or directly when the büro+ table is empty.
Keineartikelimbp:
        If Not ReCheckFBConnection() Then GoTo Fehler01
        '###################################################################################
        'Alle zu löschenden Shopdaten markieren als D in der Sync_S Tabelle
        '###################################################################################
        CompaRing.Restart()

        sqlc.Clear()

        ' Step 3 works on the shop table: any shop row whose SWID is missing from the büro+ table
        ' is marked D.
        sqlc.Append("UPDATE " & TVG.SWTabellenname)
        sqlc.Append(" SET Change = 'D'")
        sqlc.Append(" WHERE NOT EXISTS (")
        sqlc.Append(" SELECT 1 ")
        sqlc.Append(" FROM " & TVG.BPTabellenname)
        sqlc.Append(" WHERE " & TVG.BPTabellenname & ".SWID = " & TVG.SWTabellenname & ".SWID")
        sqlc.Append(");")

        SQLText = sqlc.ToString
        Protokoll.WriteEntry("###############   3.  Vergleich Shopdaten D setzen, die es nicht mehr gibt #############", BPNiveau.VerboseDebug)
        Protokoll.WriteEntry(SQLText, BPNiveau.VerboseDebug)
        Protokoll.WriteEntry("############################", BPNiveau.VerboseDebug)

        'ab fb3.0 ohne Konstantenindex, also mit Seek:
        If Not FBExecuteSQLNonQuery(SQLText, Nothing, "") Then Protokoll.WriteErrorEntry("Ein Fehler ist aufgetreten beim 3. Vergleich: " & vbNewLine & SQLText)

        Meldung = "3. Vergleich: alle zu löschenden Daten erkennen: " & CompaRing.ElapsedMilliseconds.ToString & " ms"
        Protokoll.WriteEntry(Meldung, BPNiveau.VerboseDebug)

        '######################################################################################################'
        '##############  Bei Kategorien gibt es Probleme bei diesem Vergleich #################################
        '######################################################################################################'
        If TVG.SWTabellenname.ToUpper = "SYNC_S_CATEGORIES" Then
            'Bei Kategorien gibt es den 'CategorieStructureMaker' der alle Kategorien hinzufügt - es entstehen also bei Kategorien immer Waisen bzw. Kategorien die keine BP Zuordnung haben.
            GoTo Kategorienkopf
        End If

        ' Step 4 runs only for tables other than the categories, which return True after step 3.
        If Not ReCheckFBConnection() Then GoTo Fehler01
        '##################################################################################
        '4. Welche Datensätze haben den Webshop-Haken nicht bei BP?
        'die also gerade abgewählt worden (bzw. eine Warengruppe verändert hat)
        '##################################################################################

        Läufer = 0
        ' Step 4 selects the key of every shop row whose büro+ row has WSHOPKZ = 0. Because the
        ' condition is on the joined büro+ table, shop rows without a büro+ partner drop out here;
        ' step 3 already covered them.
        SQLText = "Select " & TVG.SWTabellenname & "." & TVG.SWFeldname & "," & TVG.SWTabellenname & ".CHANGE" & " From " & TVG.SWTabellenname &
            " LEFT JOIN " & TVG.BPTabellenname & " ON " & TVG.SWTabellenname & "." & TVG.SWFeldname & " = " & TVG.BPTabellenname & "." & TVG.BPFeldname &
            " WHERE (((" & TVG.BPTabellenname & ".WSHOPKZ)=0));"

        Protokoll.WriteEntry("###############   4.  Vergleich  Alle Shopartikel, die es in büro+ nicht mehr gibt.  ###########", BPNiveau.VerboseDebug)
        Protokoll.WriteEntry(SQLText, BPNiveau.VerboseDebug)
        Protokoll.WriteEntry("############################", BPNiveau.VerboseDebug)

        ' FB_EXECUTE serves as a busy flag for the shared connection. The loop waits in 10 ms
        ' steps until it is False, sets it while the reader is opened and clears it again whether
        ' or not ExecuteReader succeeds; a failed open returns False.
        fbCommand = New FbCommand(SQLText, FB_Tabellen)
        Do Until FB_EXECUTE = False
            System.Threading.Thread.Sleep(10)
        Loop
        FB_EXECUTE = True

        Try
            fbtable = fbCommand.ExecuteReader()
            FB_EXECUTE = False
        Catch ex As Exception
            FB_EXECUTE = False
            fbtable = Nothing
        End Try

        If IsNothing(fbtable) Then
            BP_SW_DBCompare = False
            Exit Function
        End If


        SQLtext2 = "Update  " & TVG.SWTabellenname & " set Change = 'D' where  "
        Muster = SQLtext2
        ' The keys are collected into one UPDATE with OR-joined equality conditions, with quotes
        ' doubled, and sent every 250 keys. Cutting 3 characters removes the trailing "or " before
        ' the semicolon, and the remainder is sent after the loop.
        Do While fbtable.Read = True

            SQLtext2 = SQLtext2 & "(" & TVG.SWFeldname & " = '" & fbtable(TVG.SWFeldname).ToString.Trim.Replace("'", "''") & "') or "

            Läufer = Läufer + 1

            If Läufer Mod 250 = 0 Then
                SQLtext2 = Left(SQLtext2, SQLtext2.Length - 3) & ";"
                FBExecuteSQLNonQuery(SQLtext2, Nothing, "")
                SQLtext2 = Muster
            End If

            ' Logs a running total every 1000 keys so that long runs show progress.
            If Läufer Mod 1000 = 0 Then
                Meldung = Läufer.ToString & " gelöschte Datensätze schon gefunden..."
                Protokoll.WriteEntryProcedure(Meldung, BPNiveau.Minimal)
            End If
        Loop

        If SQLtext2 <> Muster Then
            SQLtext2 = Left(SQLtext2, SQLtext2.Length - 3) & ";"
            FBExecuteSQLNonQuery(SQLtext2, Nothing, "")
            SQLtext2 = Muster
        End If
        ' Läufer now holds the number of keys collected, which the log reports as shop rows to
        ' delete.
        fbtable.Close()
        fbCommand.Dispose()

        Protokoll.WriteEntryProcedure("Tabelle: " & TVG.SWTabellenname & ": " & Läufer.ToString & " zu löschende Datensätze im Shop gefunden. (Webshophaken wurde entfernt im büro+)", BPNiveau.Minimal)

        Meldung = "4. Vergleich: Alle zu löschenden Shopdaten erkennen: " & CompaRing.ElapsedMilliseconds.ToString & " ms"
        Protokoll.WriteEntry(Meldung, BPNiveau.VerboseDebug)

        '#######################################################################################################
Kategorienkopf:

        ' Common success exit: for categories after step 3, for other tables after step 4.
        BP_SW_DBCompare = True
        Exit Function

' Reached only through the connection checks; it marks the ARTIKEL status row red, whichever table
' was being compared.
Fehler01:
        Abgleich_DGVStatus_Eintragen_Ohne_Datatable(DGVStatustabelle.ARTIKEL, "Verbindung zur Datenbank getrennt. SC6 muss neu gestartet werden", Meldungsfarbe.rot)
        BP_SW_DBCompare = False
    End Function

End Module
