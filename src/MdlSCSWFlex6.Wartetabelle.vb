' Writes timestamped status lines into the upload or download grid of the sync form and trims old
' lines, checks Shopware tax IDs against the shop's MySQL tax table, and sets up and fills two
' Firebird tables: a wait table of product/reference pairs and a table of process statuses. The
' grid writer shares the counters DGVUpload_LastID and DGVDownload_LastID and reaches the grids
' only through AnzeigeFormular cast to FrmAbgleich. The tax check keeps confirmed IDs in
' TaxIDBereitsGeprüftList, so each ID hits the database until it has been found once. The
' wait-table insert and delete assume WARTETABELLE exists, which DB_WarteTabelle_Anlegen makes
' sure of.
Imports System.Web
Imports ShopConnectFlex6.MdlGlobal6

Partial Module MdlSCSWFlex6

    ''' <summary>
    ''' Adds one row (ID, time, colour image, message) to DGVUpload for ARTIKEL or DGVDownload for
    ''' BESTELLUNG, then sorts and trims that grid. Each cell is written in its own Try, so a
    ''' failure in one cell is logged and the other cells are still filled.
    ''' </summary>
    Public Sub Abgleich_DGVStatus_Eintragen_Ohne_Datatable(ByVal Tabellenname As mdlLL_Felder.DGVStatustabelle, ByVal Ereignis As String, ByVal Fehlerstatus As mdlLL_Felder.Meldungsfarbe)
        'Jede Reihe soll jetzt nur 2 UHRZEIT , FARBIGER HINWEIS , BESCHREIBUNG und FEHLERTEXT enthalten ID Texte
        '0 AUTO 
        '1 UHRZEIT
        '2 FARBIGER HINWEIS	
        '3 BESTIMMTES EREIGNIS 
        'Bsp 1	18.02.2021 09:12:06		
        'Bsp 2	18.02.2021 09:12:06		

        If Trim(Ereignis) = "" Then Exit Sub

        ' Row index returned by Rows.Add; every later cell write in the branch targets this row.
        Dim nr As Integer
        Dim statusImage As Image = Nothing

        ' Both counters grow on every call that gets past the blank check, whichever grid is
        ' written. Starting at 0, three ARTIKEL calls leave both at 3, so the next BESTELLUNG row
        ' gets ID 4.
        DGVUpload_LastID = DGVUpload_LastID + 1
        DGVDownload_LastID = DGVDownload_LastID + 1

        ' Colour to image index: neutral 0, hellgrün 1, grün 2, hellgelb 3, gelb 4, hellrot 5, rot
        ' 6; any other value also gets 6. If the cast or the lookup throws, the inner Try tries
        ' index 6 again and swallows a second failure.
        Try
            Select Case Fehlerstatus
                Case mdlLL_Felder.Meldungsfarbe.neutral
                    statusImage = CType(AnzeigeFormular, FrmAbgleich).ImageListDGVFarben.Images(0)
                Case mdlLL_Felder.Meldungsfarbe.hellgrün
                    statusImage = CType(AnzeigeFormular, FrmAbgleich).ImageListDGVFarben.Images(1)
                Case mdlLL_Felder.Meldungsfarbe.grün
                    statusImage = CType(AnzeigeFormular, FrmAbgleich).ImageListDGVFarben.Images(2)
                Case mdlLL_Felder.Meldungsfarbe.hellgelb
                    statusImage = CType(AnzeigeFormular, FrmAbgleich).ImageListDGVFarben.Images(3)
                Case mdlLL_Felder.Meldungsfarbe.gelb
                    statusImage = CType(AnzeigeFormular, FrmAbgleich).ImageListDGVFarben.Images(4)
                Case mdlLL_Felder.Meldungsfarbe.hellrot
                    statusImage = CType(AnzeigeFormular, FrmAbgleich).ImageListDGVFarben.Images(5)
                Case mdlLL_Felder.Meldungsfarbe.rot
                    statusImage = CType(AnzeigeFormular, FrmAbgleich).ImageListDGVFarben.Images(6)
                Case Else
                    statusImage = CType(AnzeigeFormular, FrmAbgleich).ImageListDGVFarben.Images(6)
            End Select
        Catch ex As Exception
            Try
                statusImage = CType(AnzeigeFormular, FrmAbgleich).ImageListDGVFarben.Images(6)
            Catch ex1 As Exception
            End Try
        End Try

        ' Last fallback: image 0 when a form is set; otherwise the image stays Nothing and column
        ' 2 of the new row is left unset below.
        If IsNothing(statusImage) Then
            If Not IsNothing(AnzeigeFormular) Then
                Try
                    statusImage = CType(AnzeigeFormular, FrmAbgleich).ImageListDGVFarben.Images(0)
                Catch ex As Exception
                End Try
            Else
                statusImage = Nothing
            End If
        End If

        ' Only ARTIKEL and BESTELLUNG write anything; for any other table value the call ends
        ' here, with both counters already raised.
        Select Case Tabellenname
            Case mdlLL_Felder.DGVStatustabelle.ARTIKEL
                Try
                    ' If the row cannot be added, for example when AnzeigeFormular is Nothing or
                    ' not a FrmAbgleich, the sub ends without writing a log entry.
                    nr = CType(AnzeigeFormular, FrmAbgleich).DGVUpload.Rows.Add
                Catch ex As Exception
                    Exit Sub ' Sonderfall Manueller Abgleich
                End Try
                Try
                    CType(AnzeigeFormular, FrmAbgleich).DGVUpload.Rows(nr).Cells(0).Value = DGVUpload_LastID
                Catch ex As Exception
                    Protokoll.WriteErrorEntry("Abgleich_DGVStatus_Eintragen_Ohne_Datatable Artikel: Fehler beim Setzen der Spalte 0 (ID) " & ex.Message)
                End Try
                Try
                    ' Only the time of day is stored here, not the date.
                    CType(AnzeigeFormular, FrmAbgleich).DGVUpload.Rows(nr).Cells(1).Value = Format(Now, "HH:mm:ss")
                Catch ex As Exception
                    Protokoll.WriteErrorEntry("Abgleich_DGVStatus_Eintragen_Ohne_Datatable Artikel: Fehler beim Setzen der Spalte 1 (Uhrzeit) " & ex.Message)
                End Try
                If Not IsNothing(statusImage) Then
                    Try
                        CType(AnzeigeFormular, FrmAbgleich).DGVUpload.Rows(nr).Cells(2).Value = statusImage
                    Catch ex As Exception
                        Protokoll.WriteErrorEntry("Abgleich_DGVStatus_Eintragen_Ohne_Datatable Artikel: Fehler beim Setzen der Spalte 2 (Bild) " & ex.Message)
                    End Try
                End If
                Try
                    CType(AnzeigeFormular, FrmAbgleich).DGVUpload.Rows(nr).Cells(3).Value = Ereignis
                Catch ex As Exception
                    Protokoll.WriteErrorEntry("Abgleich_DGVStatus_Eintragen_Ohne_Datatable Artikel: Fehler beim Setzen der Spalte 3 (Ereignis) " & ex.Message)
                End Try
                Dim deleted As Integer
                Try
                    CType(AnzeigeFormular, FrmAbgleich).DGVUpload.ClearSelection()
                    ' The sort is descending on the ID column. Because IDs only grow, the newest
                    ' message ends up as the first row.
                    CType(AnzeigeFormular, FrmAbgleich).DGVUpload.Rows(0).Selected = True
                    CType(AnzeigeFormular, FrmAbgleich).DGVUpload.Sort(CType(AnzeigeFormular, FrmAbgleich).DGVUpload.Columns(0), System.ComponentModel.ListSortDirection.Descending)
                    CType(AnzeigeFormular, FrmAbgleich).DGVUpload.Refresh()
                Catch ex As Exception
                    Protokoll.WriteErrorEntry("Abgleich_DGVStatus_Eintragen_Ohne_Datatable Artikel: Datagrid Fehler: " & ex.Message)
                End Try
                ' Trimming starts only above 100 rows. It walks indices 100 down to 0 and removes
                ' rows whose ID is more than 20 below the current counter, at most 20 per call.
                ' Example: LastID 150 with IDs 150 down to 50 at indices 0 to 100 removes indices
                ' 100 to 81 (IDs 50 to 69).
                If (CType(AnzeigeFormular, FrmAbgleich).DGVUpload.Rows.Count() > 100) Then
                    deleted = 0
                    ' Lets pending window messages, such as the refresh above, be processed before
                    ' rows are removed.
                    Application.DoEvents()
                    ' Going from high to low indices means RemoveAt only shifts rows that have
                    ' already been checked, so no row is skipped.
                    For j = 100 To 0 Step -1
                        ' A failure on a single row, such as a cell value that CInt cannot
                        ' convert, skips that row silently and the loop goes on.
                        Try
                            If (CType(AnzeigeFormular, FrmAbgleich).DGVUpload.Rows.Count() > j) Then
                                If (CInt(CType(AnzeigeFormular, FrmAbgleich).DGVUpload.Rows(j).Cells(0).Value) < DGVUpload_LastID - 20) Then
                                    CType(AnzeigeFormular, FrmAbgleich).DGVUpload.Rows.RemoveAt(j)
                                    deleted = deleted + 1
                                    If (deleted = 20) Then
                                        Exit For
                                    End If
                                End If
                            End If
                        Catch ex As Exception
                        End Try
                    Next
                End If

            ' Same steps as the ARTIKEL branch, on DGVDownload and DGVDownload_LastID. Keep the
            ' two branches in step when changing either one.
            Case mdlLL_Felder.DGVStatustabelle.BESTELLUNG
                Try
                    nr = CType(AnzeigeFormular, FrmAbgleich).DGVDownload.Rows.Add
                Catch ex As Exception
                    Exit Sub ' Sonderfall Manueller Abgleich
                End Try
                Try
                    CType(AnzeigeFormular, FrmAbgleich).DGVDownload.Rows(nr).Cells(0).Value = DGVDownload_LastID
                Catch ex As Exception
                    Protokoll.WriteErrorEntry("Abgleich_DGVStatus_Eintragen_Ohne_Datatable Bestellung: Fehler beim Setzen der Spalte 0 (ID) " & ex.Message)
                End Try
                Try
                    CType(AnzeigeFormular, FrmAbgleich).DGVDownload.Rows(nr).Cells(1).Value = Format(Now, "HH:mm:ss")
                Catch ex As Exception
                    Protokoll.WriteErrorEntry("Abgleich_DGVStatus_Eintragen_Ohne_Datatable Bestellung: Fehler beim Setzen der Spalte 1 (Uhrzeit) " & ex.Message)
                End Try
                If Not IsNothing(statusImage) Then
                    Try
                        CType(AnzeigeFormular, FrmAbgleich).DGVDownload.Rows(nr).Cells(2).Value = statusImage
                    Catch ex As Exception
                        Protokoll.WriteErrorEntry("Abgleich_DGVStatus_Eintragen_Ohne_Datatable Bestellung: Fehler beim Setzen der Spalte 2 (Bild) " & ex.Message)
                    End Try
                End If
                Try
                    CType(AnzeigeFormular, FrmAbgleich).DGVDownload.Rows(nr).Cells(3).Value = Ereignis
                Catch ex As Exception
                    Protokoll.WriteErrorEntry("Abgleich_DGVStatus_Eintragen_Ohne_Datatable Bestellung: Fehler beim Setzen der Spalte 3 (Ereignis) " & ex.Message)
                End Try
                Try
                    CType(AnzeigeFormular, FrmAbgleich).DGVDownload.ClearSelection()
                    CType(AnzeigeFormular, FrmAbgleich).DGVDownload.Rows(0).Selected = True
                    CType(AnzeigeFormular, FrmAbgleich).DGVDownload.Sort(CType(AnzeigeFormular, FrmAbgleich).DGVDownload.Columns(0), System.ComponentModel.ListSortDirection.Descending)
                    CType(AnzeigeFormular, FrmAbgleich).DGVDownload.Refresh()
                Catch ex As Exception
                    Protokoll.WriteErrorEntry("Abgleich_DGVStatus_Eintragen_Ohne_Datatable Bestellung: Datagrid Fehler: " & ex.Message)
                End Try
                If (CType(AnzeigeFormular, FrmAbgleich).DGVDownload.Rows.Count() > 100) Then
                    ' Declared locally in this branch; the ARTIKEL branch declares its own counter
                    ' before its Try.
                    Dim deleted As Integer = 0
                    Application.DoEvents()
                    For j = 100 To 0 Step -1
                        Try
                            If (CType(AnzeigeFormular, FrmAbgleich).DGVDownload.Rows.Count() > j) Then
                                If (CInt(CType(AnzeigeFormular, FrmAbgleich).DGVDownload.Rows(j).Cells(0).Value) < DGVDownload_LastID - 20) Then
                                    CType(AnzeigeFormular, FrmAbgleich).DGVDownload.Rows.RemoveAt(j)
                                    deleted = deleted + 1
                                    If (deleted = 20) Then
                                        Exit For
                                    End If
                                End If
                            End If
                        Catch ex As Exception
                        End Try
                    Next
                End If
        End Select
    End Sub
    ''' <summary>
    ''' Returns True when the tax ID is in the cache or is found in the shop's tax table. Only found
    ''' IDs are cached, so an ID that is not found is queried and logged again on every call.
    ''' </summary>
    Public Function Shopware6_CheckTaxID(ByVal taxid As String) As Boolean
        Dim SQLTaxid As String
        If TaxIDBereitsGeprüftList.Contains(taxid) = False Then
            ' Backslashes and single quotes are doubled for the MySQL string literal. hex()
            ' returns the stored binary ID as hex, which is compared case-insensitively with the
            ' input.
            SQLTaxid = MySQLGetStringVALUE("Select hex(id) from tax where tax.id=unhex('" & Replace(Replace(taxid, "\", "\\"), "'", "''") & "');").ToUpper
            If SQLTaxid.ToUpper = taxid.ToUpper Then
                TaxIDBereitsGeprüftList.Add(taxid)
            Else
                Protokoll.WriteErrorEntry("Die SteuerID: " & taxid & " kann im Shop nicht gefunden werden - Feldzuweisung ist wohl falsch!")
                Return False
            End If

        End If
        Return True

    End Function
    ''' <summary>
    ''' Creates each missing object (table, two indexes, two triggers, generator) only when its
    ''' existence check fails, so repeated calls change nothing. It returns True whatever
    ''' FBExecuteSQLNonQuery reports.
    ''' </summary>
    Public Function DB_WarteTabelle_Anlegen() As Boolean
        Dim SQLString As String

        If FBExistsTable("WARTETABELLE", Nothing) = False Then

            ' ID and CHANGETIME are meant to be filled by the triggers created below. RETRYCOUNTER
            ' is set to 0 by the insert in Shopware6_Wartetabelle_Eintragen.
            SQLString = "CREATE TABLE WARTETABELLE (" & _
                        " ID BIGINT NOT NULL PRIMARY KEY," & _
                        " ProductID VARCHAR(40)," & _
                        " ARTNR VARCHAR(50)," & _
                        " ReferenzID VARCHAR(40)," & _
                        " REFERENZARTNR VARCHAR(50)," & _
                        " OptionIDs BLOB SUB_TYPE TEXT SEGMENT SIZE 20," & _
                        " BEREICH VARCHAR(20)," & _
                        " RETRYCOUNTER INTEGER," & _
                        " CHANGETIME TIMESTAMP" & _
                        ");"

            FBExecuteSQLNonQuery(SQLString, Nothing, "")

        End If

        If FBExistsIndex("WARTETABELLE", "WT_PRODUCTID", Nothing) = False Then

            SQLString = "CREATE INDEX WT_PRODUCTID ON Wartetabelle (ProductID);"
            FBExecuteSQLNonQuery(SQLString, Nothing, "")
        End If

        ' Covers the ProductID/ReferenzID/Bereich filter used by the lookup in
        ' Shopware6_Wartetabelle_Eintragen and by the delete in Shopware6_Wartetabelle_Löschen.
        If FBExistsIndex("WARTETABELLE", "WT_PRODUCTREFERENZIDBEREICH", Nothing) = False Then

            SQLString = "CREATE INDEX WT_PRODUCTREFERENZIDBEREICH ON Wartetabelle (ProductID,ReferenzID,Bereich);"
            FBExecuteSQLNonQuery(SQLString, Nothing, "")
        End If

        If FBExistsTRIGGER("WARTETABELLE", "TGWT_CHANGETIME", Nothing) = False Then

            ' Overwrites CHANGETIME on every insert and update, so any value a caller supplies is
            ' replaced.
            SQLString = "CREATE TRIGGER TGWT_CHANGETIME FOR Wartetabelle " & _
                        " ACTIVE BEFORE INSERT OR UPDATE POSITION 0 " & _
                        " AS BEGIN " & vbCrLf & _
                        " new.changetime = current_timestamp;" & vbCrLf & _
                        "  END;"

            FBExecuteSQLNonQuery(SQLString, Nothing, "")

        End If
        ' The generator check comes before the TGWT_ID trigger, whose body calls GEN_ID on
        ' GEN_WT_ID.
        If FBExistsGenerator("GEN_WT_ID", Nothing) = False Then

            FBCreateGenerator("ID", "EN_WT", Nothing)

        End If
        If FBExistsTRIGGER("WARTETABELLE", "TGWT_ID", Nothing) = False Then

            ' Takes the next generator value only when the insert leaves ID empty; an explicit ID
            ' is kept.
            SQLString = "CREATE TRIGGER TGWT_ID FOR WARTETABELLE " & _
                        " ACTIVE BEFORE INSERT POSITION 0 " & _
                        " AS BEGIN " & vbCrLf & _
                        " IF (NEW.ID IS NULL) THEN " & _
                        "  NEW.ID = GEN_ID(GEN_WT_ID,1);" & vbCrLf & _
                        " END;"

            FBExecuteSQLNonQuery(SQLString, Nothing, "")
        End If

        Return True


    End Function
    ''' <summary>
    ''' Sets up VORGANGSTATUS the same way as the wait table, then seeds status texts for the areas
    ''' BESTELL, LIEFER and BEZAHL. A status row is inserted only when its area/text pair is not
    ''' found, so repeated calls add no duplicates and existing rows keep their values. It always
    ''' returns True.
    ''' </summary>
    Public Function DB_VorgangstatusTabelle_Anlegen() As Boolean
        Dim vorgangtext As String
        Dim SQLString As String
        ' Reused for all three areas and cleared before each list is filled.
        Dim Statusmenge As New HashSet(Of String)

        If FBExistsTable("VORGANGSTATUS", Nothing) = False Then

            SQLString = "CREATE TABLE VORGANGSTATUS (" & _
                        " ID BIGINT NOT NULL PRIMARY KEY," & _
                        " BEREICH VARCHAR(20)," & _
                        " VORGANGSTATUS VARCHAR(50)," & _
                        " STATUSNEVER SMALLINT," & _
                        " STATUSFINAL SMALLINT," & _
                        " UHRZEITVON VARCHAR(2)," & _
                        " UHRZEITBIS VARCHAR(2)," & _
                        " Vorgang BLOB SUB_TYPE TEXT SEGMENT SIZE 20," & _
                        " VorgangVorgabe BLOB SUB_TYPE TEXT SEGMENT SIZE 20," & _
                        " VorgangNichtVorhanden SMALLINT," & _
                        " VorgangNoCheck SMALLINT," & _
                        " VorgangArchiv BLOB SUB_TYPE TEXT SEGMENT SIZE 20," & _
                        " VorgangArchivVorgabe BLOB SUB_TYPE TEXT SEGMENT SIZE 20," & _
                        " VorgangArchivNichtVorhanden SMALLINT," & _
                        " VorgangArchivNoCheck SMALLINT," & _
                        " Versand BLOB SUB_TYPE TEXT SEGMENT SIZE 20," & _
                        " VersandVorgabe BLOB SUB_TYPE TEXT SEGMENT SIZE 20," & _
                        " VersandNichtVorhanden SMALLINT," & _
                        " VersandNoCheck SMALLINT," & _
                        " VersandArchiv BLOB SUB_TYPE TEXT SEGMENT SIZE 20," & _
                        " VersandArchivVorgabe BLOB SUB_TYPE TEXT SEGMENT SIZE 20," & _
                        " VersandArchivNichtVorhanden SMALLINT," & _
                        " VersandArchivNoCheck SMALLINT," & _
                        " OP BLOB SUB_TYPE TEXT SEGMENT SIZE 20," & _
                        " OPVorgabe BLOB SUB_TYPE TEXT SEGMENT SIZE 20," & _
                        " OPNichtVorhanden SMALLINT," & _
                        " OPNoCheck SMALLINT," & _
                        " OPArchiv BLOB SUB_TYPE TEXT SEGMENT SIZE 20," & _
                        " OPArchivVorgabe BLOB SUB_TYPE TEXT SEGMENT SIZE 20," & _
                        " OPArchivNichtVorhanden SMALLINT," & _
                        " OPArchivNoCheck SMALLINT," & _
                        " CHANGETIME TIMESTAMP" & _
                        ");"

            FBExecuteSQLNonQuery(SQLString, Nothing, "")

        End If

        If FBExistsIndex("VORGANGSTATUS", "VS_ID", Nothing) = False Then

            SQLString = "CREATE INDEX VS_ID ON VORGANGSTATUS (ID);"
            FBExecuteSQLNonQuery(SQLString, Nothing, "")
        End If

        If FBExistsIndex("VORGANGSTATUS", "VS_BEREICHSTATUS", Nothing) = False Then

            ' Matches the area/status lookup the seeding loops run before each insert.
            SQLString = "CREATE INDEX VS_BEREICHSTATUS ON VORGANGSTATUS (BEREICH,VORGANGSTATUS);"
            FBExecuteSQLNonQuery(SQLString, Nothing, "")
        End If

        If FBExistsTRIGGER("VORGANGSTATUS", "TGVS_CHANGETIME", Nothing) = False Then

            SQLString = "CREATE TRIGGER TGVS_CHANGETIME FOR VORGANGSTATUS " & _
                        " ACTIVE BEFORE INSERT OR UPDATE POSITION 0 " & _
                        " AS BEGIN " & vbCrLf & _
                        " new.changetime = current_timestamp;" & vbCrLf & _
                        "  END;"

            FBExecuteSQLNonQuery(SQLString, Nothing, "")

        End If
        ' Checked before TGVS_ID is created, since that trigger calls GEN_ID on GEN_VS_ID.
        If FBExistsGenerator("GEN_VS_ID", Nothing) = False Then

            FBCreateGenerator("ID", "EN_VS", Nothing)

        End If
        If FBExistsTRIGGER("VORGANGSTATUS", "TGVS_ID", Nothing) = False Then

            SQLString = "CREATE TRIGGER TGVS_ID FOR VORGANGSTATUS " & _
                        " ACTIVE BEFORE INSERT POSITION 0 " & _
                        " AS BEGIN " & vbCrLf & _
                        " IF (NEW.ID IS NULL) THEN " & _
                        "  NEW.ID = GEN_ID(GEN_VS_ID,1);" & vbCrLf & _
                        " END;"

            FBExecuteSQLNonQuery(SQLString, Nothing, "")
        End If

        'Abfüllen der Tabelle Vorgang
        'Bereich: Bestellung 

        Statusmenge.Clear()
        Statusmenge.Add("abgebrochen")
        Statusmenge.Add("abgeschlossen")
        Statusmenge.Add("in Bearbeitung")
        Statusmenge.Add("offen")

        For Each vorgangtext In Statusmenge

            ' A result of 0 is treated as no row for this area and status text, which triggers the
            ' insert.
            If FBGetIDVALUE("Select id from Vorgangstatus where Vorgangstatus.bereich='" & "BESTELL" & "' and " &
                            "Vorgangstatus.Vorgangstatus='" & vorgangtext & "';", Nothing) = 0 Then

                ' ID is left out so TGVS_ID fills it from the generator. New rows start with
                ' STATUSNEVER and STATUSFINAL at 0.
                SQLString = "insert into Vorgangstatus (" & "Bereich" & "," & "Vorgangstatus" & "," & "STATUSNEVER" & "," & "STATUSFINAL" & ")" &
                            " values (" & "'" & "BESTELL" & "'" & "," & "'" & vorgangtext & "'" & "," & "0" & "," & "0" & ");"

                FBExecuteSQLNonQuery(SQLString, Nothing, "")


            End If

        Next

        'Bereich: Lieferung 

        Statusmenge.Clear()
        Statusmenge.Add("abgebrochen")
        Statusmenge.Add("offen")
        Statusmenge.Add("Retour")
        Statusmenge.Add("Teilretour")
        Statusmenge.Add("teilweise versandt")
        Statusmenge.Add("versandt")


        ' Same seeding pattern for the delivery area, under the key LIEFER.
        For Each vorgangtext In Statusmenge

            If FBGetIDVALUE("Select id from Vorgangstatus where Vorgangstatus.bereich='" & "LIEFER" & "' and " &
                            "Vorgangstatus.Vorgangstatus='" & vorgangtext & "';", Nothing) = 0 Then

                SQLString = "insert into Vorgangstatus (" & "Bereich" & "," & "Vorgangstatus" & "," & "STATUSNEVER" & "," & "STATUSFINAL" & ")" &
                            " values (" & "'" & "LIEFER" & "'" & "," & "'" & vorgangtext & "'" & "," & "0" & "," & "0" & ");"

                FBExecuteSQLNonQuery(SQLString, Nothing, "")


            End If

        Next
        'Bereich: Bezahlung 

        Statusmenge.Clear()
        Statusmenge.Add("abgebrochen")
        Statusmenge.Add("autorisiert")
        Statusmenge.Add("bezahlt")
        Statusmenge.Add("erinnert")
        Statusmenge.Add("erstattet")
        Statusmenge.Add("fehlgeschlagen")
        Statusmenge.Add("in Bearbeitung")
        Statusmenge.Add("offen")
        Statusmenge.Add("Rückbuchung")
        Statusmenge.Add("teilweise bezahlt")
        Statusmenge.Add("teilweise erstattet")


        ' Same seeding pattern for the payment area, under the key BEZAHL. Texts such as offen and
        ' abgebrochen also exist in the other areas and are separate rows there.
        For Each vorgangtext In Statusmenge

            If FBGetIDVALUE("Select id from Vorgangstatus where Vorgangstatus.bereich='" & "BEZAHL" & "' and " &
                            "Vorgangstatus.Vorgangstatus='" & vorgangtext & "';", Nothing) = 0 Then

                SQLString = "insert into Vorgangstatus (" & "Bereich" & "," & "Vorgangstatus" & "," & "STATUSNEVER" & "," & "STATUSFINAL" & ")" &
                            " values (" & "'" & "BEZAHL" & "'" & "," & "'" & vorgangtext & "'" & "," & "0" & "," & "0" & ");"

                FBExecuteSQLNonQuery(SQLString, Nothing, "")


            End If

        Next

        Return True


    End Function
    ''' <summary>
    ''' Adds one wait-table row per product, reference and area. Areas other than HAUPTARTIKEL and
    ''' ZUBEHÖR return True without touching the database. If a matching row already exists, nothing
    ''' is written. It returns True whether or not the insert succeeds.
    ''' </summary>
    Public Function Shopware6_Wartetabelle_Eintragen(ByVal BPArtSWID As String, ByVal ARTNR As String, ByVal BPReferenzArtID As String, ByVal Referenzartnr As String, ByVal OptionIDsString As String,
                                                     ByVal WTBereich As Wartetabelle_Bereich,
                                                     ByVal Positionswert As Integer) As Boolean
        Dim newID As String
        Dim bereich As String
        Select Case WTBereich
            Case Wartetabelle_Bereich.HAUPTARTIKEL
                bereich = "HAUPTARTIKEL"
            Case Wartetabelle_Bereich.ZUBEHÖR
                bereich = "ZUBEHÖR"
            Case Else
                Return True
        End Select
        ' FEHLERFEHLERFEHLER is the value returned when the query yields nothing usable. It lets
        ' the check below treat a failed lookup like an empty one.
        newID = FBGetOneStringValue("Select id from Wartetabelle where Wartetabelle.productid='" & Replace(BPArtSWID, "'", "''") &
                                                  "' and Wartetabelle.ReferenzID='" & Replace(BPReferenzArtID, "'", "''") &
                                                  "' AND Wartetabelle.Bereich='" & bereich & "';",
                                                  "FEHLERFEHLERFEHLER", Nothing)
        ' Both an empty ID and the fallback text lead to an insert. Example: a first call for
        ' product A with reference B under ZUBEHÖR inserts, and a second identical call finds the
        ' row and skips the insert.
        If newID = "" Or newID = "FEHLERFEHLERFEHLER" Then

            ' ID is left out so TGWT_ID assigns it. Positionswert goes in unquoted as a number,
            ' and the retry counter starts at 0.
            Dim SQLString As String = "Insert into Wartetabelle (ProductID,ArtNR,ReferenzID,ReferenzArtnr,OptionIDs,BEREICH,Retrycounter,Positionswert) values (" &
                                           "'" & Replace(BPArtSWID, "'", "''") & "'," &
                                           "'" & Replace(ARTNR, "'", "''") & "'," &
                                           "'" & Replace(BPReferenzArtID, "'", "''") & "'," &
                                           "'" & Replace(Referenzartnr, "'", "''") & "'," &
                                           "'" & Replace(OptionIDsString, "'", "''") & "'," &
                                           "'" & bereich & "'," &
                                           " 0," &
                                           Positionswert.ToString & ");"

            Dim errortext As String = ""
            ' errortext receives any error text, but it is not read here.
            FBExecuteSQLNonQuery(SQLString, Nothing, errortext)

        End If

        Return True

    End Function
    ''' <summary>
    ''' Deletes every wait-table row with this product, reference and area; when nothing matches,
    ''' nothing changes. Other areas return True without a query, and the result is always True.
    ''' </summary>
    Public Function Shopware6_Wartetabelle_Löschen(ByVal BPArtSWID As String, ByVal BPReferenzArtID As String, ByVal WTBereich As Wartetabelle_Bereich) As Boolean
        Dim bereich As String
        Select Case WTBereich
            Case Wartetabelle_Bereich.HAUPTARTIKEL
                bereich = "HAUPTARTIKEL"
            Case Wartetabelle_Bereich.ZUBEHÖR
                bereich = "ZUBEHÖR"
            Case Else
                Return True
        End Select

        ' Quotes in both IDs are doubled the same way as in the insert, so the delete matches what
        ' the insert stored.
        Dim SQLString As String = "Delete from Wartetabelle where Wartetabelle.productid='" & Replace(BPArtSWID, "'", "''") &
                                  "' and Wartetabelle.ReferenzID='" & Replace(BPReferenzArtID, "'", "''") &
                                  "' AND Wartetabelle.Bereich='" & bereich & "';"

        Dim errortext As String = ""
        FBExecuteSQLNonQuery(SQLString, Nothing, errortext)

        Return True

    End Function
End Module
