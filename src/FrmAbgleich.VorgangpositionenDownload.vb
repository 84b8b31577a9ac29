' Takes shop order lines that have no row in the CS_SC6 mapping table yet and adds each accepted
' one as a position to the Vorgang document of its order, running as DoWork of a BackgroundWorker.
' A first query lists the pending lines, and a first loop sorts them into each order's position
' tree via Shopware6_OrderLineItem_GetSortOrder. A second loop loads each sorted line with a wider
' query and evaluates the pickup formula; when the line is accepted, it creates, fills and posts
' the position and then writes a mapping row. Order context carries from line to line in
' SWLetzteOrderID and SWLetzteBPBelegNummer, which decide when BPSonderArtNr_Anlegen60 runs for a
' finished order, and the run's start time is stored as the last successful sync at the end.
Imports System.Threading
Imports ShopConnectFlex6.MdlAllgemein
Imports BpNT
Imports combit.ListLabel19
Imports System.Text
Imports System.ComponentModel
Imports ShopConnectFlex6.MdlFBDatenbank


Partial Public Class FrmAbgleich
    Inherits System.Windows.Forms.Form

#Region "BGWDown_VPO"

    ''' <summary>
    ''' Sets e.Result to 50 when the list of pending lines cannot be read, and to 100 when the run
    ''' reaches its end, however many single lines were skipped. A line skipped before its mapping
    ''' row is written stays pending and is selected again on the next run, because only lines with
    ''' a CS_SC6 row drop out of the selection.
    ''' </summary>
    Private Sub BGWDown_VPO_DoWork(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles BGWDown_VPO.DoWork
        Dim BGW As BackgroundWorker = CType(sender, BackgroundWorker)
        ' One BGWProgress instance serves every report; Art is set together with the fields that
        ' belong to it right before each ReportProgress call.
        Dim Progress As New BGWProgress

        Dim Meldung As String
        Dim SqlStatement As String

        ' Captured before any work and stored at the end as SYNCZEIT_VPODOWN_LTZERFOLG. The value
        ' read into DtStartLetzterErfolg only appears in the log message below, since pending
        ' lines are found through the CS_SC6 check, not by date.
        Dim DtStartErfolgreich As Date = Now
        Dim DtStartLetzterErfolg As Date = CDate(FBGetProgrammParameter("SYNCZEIT_VPODOWN_LTZERFOLG", FBProgramParameterType.DATE, "APPPARAMETER", Nothing))
        ' Days during which a line whose pickup condition fails keeps being rechecked. A value of
        ' 0 or a missing value becomes 1 in the workdays = 0 check below.
        Dim workdays As Integer = IntegerNotDBNull(FBGetProgrammParameter("VorgangEinlesenTagePrüfen", FBProgramParameterType.DOUBLE, "APPPARAMETER", Nothing), 0)

        Dim Rows As DataRow
        Dim SWOrderID As String
        Dim SWOrderPosID As String
        Dim newguid As String
        Dim zeile As Integer

        Dim SWVersionID As String
        Dim BPBelegNr As String
        Dim AbholungsbedingungErfüllt As Boolean

        Dim SWOrderNummer As String
        Dim SWLetzteOrderID As String
        Dim SWLetzteBPBelegNummer As String
        Dim BelegVorher As String

        Dim LLSCFName As String

        Dim Anzahl, AnzahlZeilen As Integer
        Dim AnzahlTreffer As Integer

        Dim Versuche As Integer = 0
        Dim BPAcquireString As String
        Dim AcquireFields As Integer

        ' Keys compare case-insensitively, so a mapping named "artnr" still matches the
        ' ContainsKey("ARTNR") checks below. A field name may occur only once among the mappings,
        ' because Add rejects a second key even when it differs only in case.
        Dim BPAnlegeWert_Feldliste As New Dictionary(Of String, Object)(StringComparer.OrdinalIgnoreCase)
        Dim Complfieldsvalues() As Object

        Dim Artikelnummer As String
        Dim Menge As Double
        Dim Einheit As String
        Dim VPOPreis As Double
        Dim SonderArtMeldung As String


        ' Caches the version id per order id, so Shopware6_Order_GetVersionID is called once per
        ' order. It also supplies the previous order's version when BPSonderArtNr_Anlegen60 runs
        ' for that order.
        Dim IDVersionen As New Hashtable ' shopware-id, shopware-version id

        Dim Bestelldatum As Date = Now 'Im DoWork wird der richtige Wert zugewiesen - ändert sich später

        ' The first loop fills this with sort key to query row, and the second loop walks it in
        ' key order. Processing therefore follows the string order of the keys from
        ' Shopware6_OrderLineItem_GetSortOrder across all orders, and a repeated key throws in
        ' Add.
        Dim positionen As New SortedDictionary(Of String, DataRow)

        ' Holds the sort map (sort key to line id) of the most recently seen order number only. It
        ' is replaced, not merged, when a new order number appears.
        Dim Reihenfolge As New SortedDictionary(Of String, String)

        Dim Bestellpositionen As New Hashtable

        Dim MaxWiederholungen As Integer = 100
        Dim Wiederholungen As Integer = 1
        Dim OrderWechselÜbergang As Boolean = False

        'Sortieren der Bestellreihenfolge
        Dim SQLSortstatement As New Text.StringBuilder
        ' Records order numbers whose sort map was already fetched. Rows of one order are adjacent
        ' because the query sorts by order number, so for a listed number the map still in
        ' Reihenfolge is the current row's.
        Dim Bestellnummernliste As New List(Of String)

        ' Example: with the parameter at 0 the window becomes one day. A line from an order placed
        ' at 10:00 whose formula returns False is then rechecked on each run until 10:00 the next
        ' day.
        If workdays = 0 Then
            workdays = 1
        End If

        Meldung = "Es werden alle Vorgangpositionen geprüft, die bislang noch nicht geprüft wurden. Der letzte erfolgreiche Sync war am: " & DtStartLetzterErfolg.ToString

        Protokoll.WriteEntryProcedure(Meldung, Protokoll_Protokollierstufe.EreignisLog)


        ' Lists every line item without a CS_SC6 row, with ids as lowercase hex text and the order
        ' time preformatted; GROUP BY oli.id keeps one row per line item.
        SQLSortstatement.Clear()
        SQLSortstatement.Append("SELECT")
        ' Ids are binary in the shop. LOWER(HEX()) gives the lowercase hex text that is stored in
        ' CS_SC6.swid and fed back through unhex() in the per-line query below.
        SQLSortstatement.Append(" LOWER(HEX(oli.`id`)) AS orderlineitemid,")
        SQLSortstatement.Append(" LOWER(HEX(oli.`order_id`)) AS orderlineitemorderid,")
        SQLSortstatement.Append(" LOWER(HEX(oli.`parent_id`)) AS orderlineitemparentid,")
        SQLSortstatement.Append(" oli.`position` AS orderlineitemposition,")
        SQLSortstatement.Append(" o.`order_number` AS ordernumber,")
        ' This text is parsed by CDate in the position loop below under the current culture,
        ' which must accept the dd.mm.yyyy HH:mm:ss form.
        SQLSortstatement.Append(" DATE_FORMAT(o.`order_date_time`, '%d.%m.%Y %H:%i:%S') AS Bestellzeit")

        ' Schritt 2: Tabellen und Verknüpfungen kombinieren
        SQLSortstatement.Append(" FROM `order_line_item` oli")
        SQLSortstatement.Append(" LEFT JOIN `order` o ON (oli.`order_id` = o.`id`)")

        ' Schritt 3: Der Filter, um nur neue Datensätze zu erhalten.
        ' Nullwerte nur, wenn die Zusatztabelle nicht existierende Datensätze haben kann. (LEFT JOIN)
        SQLSortstatement.Append(" WHERE NOT EXISTS (")  ' Prüft, ob keine Zeile in CS_SC6 existiert
        ' The subquery compares swid as text, so the hex written into CS_SC6 by the inserts below
        ' must be lowercase like LOWER(HEX()) here. Otherwise a line that was already handled
        ' would be selected again.
        SQLSortstatement.Append(" SELECT 1 FROM `CS_SC6` cs ")
        SQLSortstatement.Append(" WHERE cs.`swtable` = 'orderlineitem' ")
        SQLSortstatement.Append("   AND cs.`swid` = LOWER(HEX(oli.`id`))")
        SQLSortstatement.Append(")")

        ' Schritt 4: Gruppierung und optionale Sortierung(zB Sortierung nach Bestellnr)
        SQLSortstatement.Append(" GROUP BY oli.`id`")
        ' This sort only groups rows by order number for the sort-map fetch in the first loop. The
        ' final processing order comes from the keys of positionen, not from oli.position.
        SQLSortstatement.Append(" ORDER BY o.`order_number`, oli.`position`;")

        SqlStatement = SQLSortstatement.ToString

        Protokoll.WriteEntry("POSITIONEN_HOLEN:" & vbNewLine & SqlStatement, Protokoll_Protokollierstufe.Erweitert)

        'Aus dem Shop Datensätze holen
        MySQLFillDataset("SWNEUEPOSITIONEN", 50, "", SqlStatement, "")

        ' A missing table stands for a failed query. Leaving here also skips the
        ' FBSetProgrammParameter call at the end, so the stored time of the last successful sync
        ' keeps its earlier value.
        If IsNothing(MySQLDataset.Tables("SWNEUEPOSITIONEN")) Then
            Meldung = "Es gab einen Fehler beim Versuch herauszufinden, welche Positionen noch eingelesen werden müssen. " _
                    & "Bitte versuchen Sie es erneut oder prüfen Sie das Protokoll."

            Progress.Art = BGWProgressArt.DGVSTATUSMELDUNG
            Progress.DGVStatusmeldung = Meldung
            BGW.ReportProgress(0, Progress)

            Protokoll.WriteEntry(SqlStatement, Protokoll_Protokollierstufe.EreignisLog)


            e.Result = 50
            Protokoll.WriteErrorEntry(Meldung)
            Exit Sub
        End If

        ' With no pending lines only a status message goes out. Control then falls through to the
        ' end, which still stores the start time and sets e.Result to 100.
        If MySQLDataset.Tables("SWNEUEPOSITIONEN").Rows.Count = 0 Then
            Meldung = "Keine neuen Bestellpositionen gefunden, die nicht schon zugewiesen wurden."

            Progress.Art = BGWProgressArt.DGVSTATUSMELDUNG
            Progress.DGVStatusmeldung = Meldung
            BGW.ReportProgress(0, Progress)
        Else

            ' Cancellation is checked here and once more after the run. A request that arrives
            ' while the position loops run takes effect only after every line is done.
            If BGW.CancellationPending() Then
                e.Cancel = True
                Exit Sub
            End If

            ' Anzahl, the number of query rows, is the progress total, while AnzahlZeilen counts
            ' processed entries of positionen.
            Anzahl = MySQLDataset.Tables("SWNEUEPOSITIONEN").Rows.Count
            AnzahlZeilen = 0

            '-- Fortschrittsanzeige
            Progress.Art = BGWProgressArt.FORTSCHRITTSANZEIGE
            Progress.Counter = AnzahlZeilen
            Progress.Rekordanzahl = Anzahl
            Progress.Labeltext = "Vorgangpositionen:"
            BGW.ReportProgress(0, Progress)


            ' When no assignment exists, the fallback text is returned and evaluated as the
            ' pickup formula below. An evaluation failure skips the line without a CS_SC6 row, so it
            ' is retried on the next run.
            LLSCFName = FBGetOneStringValue("Select Feldzuweisung from Feldzuweisungen where Feldzuweisungen.feldname='sc6_abholung' and Feldzuweisungen.Zieltabelle='VORGANGPOSITION';", "FEHLERFEHLERFEHLER", Nothing)

            ' These carry the order context from one line to the next. They start empty, so the
            ' first line cannot trigger the special-article step for a previous order.
            SWLetzteBPBelegNummer = ""
            SWOrderID = ""
            SWLetzteOrderID = ""
            SWOrderNummer = ""
            SWVersionID = ""


            IDVersionen.Clear()
            positionen.Clear()
            Reihenfolge.Clear()
            Bestellpositionen.Clear()

            positionen.Clear()
            Reihenfolge.Clear()

            Bestellnummernliste.Clear()

            ' First pass: no line is processed here; each row is only placed into positionen under
            ' the sort key of its line id.
            For Each Rows In MySQLDataset.Tables("SWNEUEPOSITIONEN").Rows


                'Hinter dieser Routine liegen mehrere Schichten:
                'Schritt 1:
                'Eigentlich sollen nur die Positionen zurückkommen, die original beim heutigen Syncvorgang geändert / angelegt worden sind.
                'Ebenso alle Parentpositionen (müssen nicht bestellt werden)

                'Schritt 2:
                'Alle Rows sortieren nach Bestellnummer. Danach nach Reihenfolge des Positionsbaumes
                'Schritt 3:
                'alle Bestellungen einlesen.

                SWOrderNummer = CStr(Rows.Item("ordernumber")).ToLower
                ' Compared by exact string match with the values in Reihenfolge, so both sides
                ' must use the same hex case.
                SWOrderPosID = CStr(Rows.Item("orderlineitemid")).ToLower

                ' Fetches the position-tree order once per order number and keeps it in
                ' Reihenfolge for the following rows of that order.
                If Bestellnummernliste.Contains(SWOrderNummer) Then
                    'nichts machen, alles erledigt
                Else
                    SWOrderID = CStr(Rows.Item("orderlineitemorderid")).ToLower
                    Reihenfolge = Shopware6_OrderLineItem_GetSortOrder(SWOrderID, SWOrderNummer)
                    Bestellnummernliste.Add(SWOrderNummer)
                End If


                'Jetzt noch die Datarows in der Reihenfolge des Positionsbaumes sortieren: 
                For Each Reihenfolgeposition As KeyValuePair(Of String, String) In Reihenfolge
                    ' A row whose line id is not among the sort map's values is not added to
                    ' positionen. It gets no mapping row in this run and is selected again next
                    ' time.
                    If Reihenfolgeposition.Value = SWOrderPosID Then
                        positionen.Add(Reihenfolgeposition.Key.ToString, Rows)
                        Exit For
                    End If
                Next

            Next


            'Jetzt noch alle in der Reihenfolge des Positionsbaumes sortieren: 
            For Each Positioneneintrag As KeyValuePair(Of String, DataRow) In positionen
                ' Second pass. The order-change check below treats each change of order id as the
                ' end of the previous order, so it relies on the sort keys keeping the lines of
                ' one order together.
                Rows = Positioneneintrag.Value

                SWOrderPosID = CStr(Rows("orderlineitemid")).ToLower
                SWOrderID = CStr(Rows("orderlineitemorderid")).ToLower
                ' Bestellzeit arrives as dd.mm.yyyy HH:mm:ss text. The parsed value is the base of
                ' the recheck window for lines whose pickup condition fails.
                Bestelldatum = CDate(Rows("Bestellzeit"))

                SWOrderNummer = CStr(Rows.Item("ordernumber")).ToLower

                Protokoll.WriteEntry("Shopware Order ID: " & SWOrderID & " Position-ID: " & SWOrderPosID & " Bestellnummer: " & SWOrderNummer, Protokoll_Protokollierstufe.Erweitert)

                'Der Datensatz gehört bereits zur gerade laufenden SWOrder
                If Not IDVersionen.ContainsKey(SWOrderID) Then
                    ' Looked up once per order and then cached. A result of "!" or empty skips the
                    ' line before SWLetzteOrderID is updated, so the next line still compares
                    ' against the last order that got this far.
                    SWVersionID = Shopware6_Order_GetVersionID(SWOrderID.ToLower, SWOrderNummer)
                    If SWVersionID = "!" Or SWVersionID = "" Then
                        Meldung = "Da stimmt was nicht beim Versuch die Vorgangposition aus dem Shop mit der Positions-ID: " & SWOrderPosID & " zu laden. " _
                            & "Zu dieser Positions-ID kann in der Tabelle 'order' keine Versions-ID gefunden werden."
                        Meldung &= vbNewLine
                        Meldung &= SqlStatement
                        Protokoll.WriteErrorEntry(Meldung)

                        GoTo NächstePosition
                    End If

                    IDVersionen.Add(SWOrderID, SWVersionID)
                Else
                    SWVersionID = IDVersionen.Item(SWOrderID).ToString
                End If

                'Art des Artikels berücksichtigen. Wenn Sonderartikel, dann wird zunächst die bp-orderid ermittelt.
                'Aber: Wenn erster Artikel ein Sonderartikel, dann ist die Bestellid noch nicht bestimmt. Daher muss die BestellID
                'stehend aktualisiert werden.

                'Wenn eine neue Bestellung beginnt innerhalb des Datensatzes (1. Datensatz mit OrderID)
                If (SWLetzteOrderID <> "") And ((SWLetzteOrderID.ToLower = SWOrderID.ToLower) = False) AndAlso (SWLetzteBPBelegNummer <> "") Then
                    Protokoll.WriteEntry("Sonderartikelnummer wird angelegt für Beleg: " & SWLetzteBPBelegNummer, Protokoll_Protokollierstufe.Erweitert)
                    ' IDVersionen always holds SWLetzteOrderID here, because that id is only
                    ' assigned after its version id was cached.
                    SonderArtMeldung = BPSonderArtNr_Anlegen60(SWLetzteOrderID, SWLetzteBPBelegNummer, IDVersionen.Item(SWLetzteOrderID).ToString)

                    If SonderArtMeldung <> "" Then
                        Progress.Art = BGWProgressArt.DGVSTATUSMELDUNG
                        Progress.DGVStatusmeldung = SonderArtMeldung
                        BGW.ReportProgress(0, Progress)
                    End If
                End If

                ' A line rejected for good gets back the mark of its order's earlier lines.
                BelegVorher = If(SWLetzteOrderID.ToLower = SWOrderID.ToLower, SWLetzteBPBelegNummer, "")
                SWLetzteOrderID = SWOrderID
                ' Reset for every line. It is set again to BPBelegNr when the position is written,
                ' or to BelegVorher when the line is rejected for good, and it stays empty on the
                ' other skip paths.
                SWLetzteBPBelegNummer = ""

                Meldung = "Position übernehmen? Geprüft wird Vorgangposition mit der ID: " & SWOrderPosID & " aus der Bestellung: " & SWOrderNummer
                Protokoll.WriteEntryProcedure(Meldung, Protokoll_Protokollierstufe.EreignisLog)

                ' Builds a one-row query for this line, whose column aliases are the names used by
                ' the pickup formula and the field mappings. Each list entry becomes table.column
                ' with a table-prefixed alias; a "HEX_" prefix marks a binary column returned as
                ' lowercase hex, and Mid(…, 5) drops those four characters.
                SqlStatement = "Select"

                For Each MySQLFeldnamen As String In Used_VPOOrderLineItem_Feldnamenliste
                    If MySQLFeldnamen.StartsWith("HEX_") Then
                        ' Example: the entry "HEX_product_id" yields
                        ' lower(hex(`order_line_item`.`product_id`)) as orderlineitem_product_id,
                        ' while "quantity" yields `order_line_item`.`quantity` as
                        ' orderlineitem_quantity.
                        SqlStatement &= " lower(hex(`order_line_item`.`" & Mid(MySQLFeldnamen, 5) & "`)) as orderlineitem_" & Mid(MySQLFeldnamen, 5) & ","
                    Else
                        SqlStatement &= " `order_line_item`.`" & MySQLFeldnamen & "` as orderlineitem_" & MySQLFeldnamen & ","
                    End If
                Next

                For Each MySQLFeldnamen As String In Used_VPOOrder_FeldnamenListe
                    If MySQLFeldnamen.StartsWith("HEX_") Then
                        SqlStatement &= " lower(hex(`order`.`" & Mid(MySQLFeldnamen, 5) & "`)) as order_" & Mid(MySQLFeldnamen, 5) & ","
                    Else
                        SqlStatement &= " `order`.`" & MySQLFeldnamen & "` as order_" & MySQLFeldnamen & ","
                    End If
                Next

                For Each MySQLFeldnamen As String In Used_VPOProduct_Feldnamenliste
                    If MySQLFeldnamen.StartsWith("HEX_") Then
                        SqlStatement &= " lower(hex(`product`.`" & Mid(MySQLFeldnamen, 5) & "`)) as product_" & Mid(MySQLFeldnamen, 5) & ","
                    Else
                        SqlStatement &= " `product`.`" & MySQLFeldnamen & "` as product_" & MySQLFeldnamen & ","
                    End If
                Next

                For Each MySQLFeldnamen As String In Used_VPOOrderTransaction_Feldnamenliste
                    If MySQLFeldnamen.StartsWith("HEX_") Then
                        ' Transaction columns use the prefix ordertransaction_. updated_at instead
                        ' gets the alias order_transaction_updatedat, which the ORDER BY at the
                        ' end of the statement sorts by.
                        SqlStatement &= " lower(hex(`order_transaction`.`" & Mid(MySQLFeldnamen, 5) & "`)) as ordertransaction_" & Mid(MySQLFeldnamen, 5) & ","
                    ElseIf MySQLFeldnamen.ToLower = "updated_at" Then
                        'order transaction kann mehrere Zeilen haben, durch die Datumsprüfung kann es falsche Ergebnisse bringen
                        'Allen ordertransaction-Zeilen kann kein Datum zugewiesen werden wenn Updated_at Null ist so wird Created_at als Ersatz genommen
                        SqlStatement &= " if(`order_transaction`.`UPDATED_AT` IS NULL, `order_transaction`.`CREATED_AT`, `order_transaction`.`UPDATED_AT`) as order_transaction_updatedat,"
                    Else
                        SqlStatement &= " `order_transaction`.`" & MySQLFeldnamen & "` as ordertransaction_" & MySQLFeldnamen & ","
                    End If
                Next

                ' Every appended column ends with a comma; removing the last one leaves a valid
                ' select list.
                If SqlStatement.EndsWith(",") Then SqlStatement = Microsoft.VisualBasic.Left(SqlStatement, SqlStatement.Length - 1)

                If SqlStatement.EndsWith(",") Then SqlStatement = Microsoft.VisualBasic.Left(SqlStatement, SqlStatement.Length - 1)

                SqlStatement &= " FROM"
                SqlStatement &= " `order_line_item`"
                ' The LEFT JOINs keep the line even when its product, order or transaction row is
                ' absent; that table's columns then come back as NULL.
                SqlStatement &= " LEFT JOIN `product` ON (`order_line_item`.`product_id` = `product`.`id`)"
                SqlStatement &= " LEFT JOIN `order` ON (`order_line_item`.`order_id` = `order`.`id`)"


                'order_transaction hat in der temp datenbank eine direkte übertragung, aber manchmal wurde order_transaction_id erst zum schluss ausgefüllt
                'Dann kann:  
                '(`order`.`primary_order_transaction_id` = `order_transaction`.`id`) nicht funktionieren,
                'Allerdings brauchen wir die letzte transaktion: mögliche Dopplung in order-transaction kann zu falschen Daten führen
                If Das_Shopware_Feld_Ist_Vorhanden.Contains("order.primary_order_transaction_id") Then
                    ' Takes the order's primary transaction when that column is known to exist in
                    ' the shop schema. Otherwise every transaction of the order joins, and the
                    ' line row repeats once per transaction.
                    SqlStatement &= " LEFT JOIN `order_transaction` ON (`order`.`primary_order_transaction_id` = `order_transaction`.`id` AND `order`.`primary_order_transaction_version_id` = `order_transaction`.`version_id`)"
                Else
                    SqlStatement &= " LEFT JOIN `order_transaction` ON (`order`.`id` = `order_transaction`.`order_id`)"
                End If

                SqlStatement &= " where "
                ' Both ids are lowercase hex text and are turned back into binary with unhex for
                ' the comparison.
                SqlStatement &= " order_line_item.id = unhex('" & SWOrderPosID.ToLower & "') AND"
                SqlStatement &= " order_line_item.order_version_id = unhex('" & SWVersionID & "')"
                ' When several transactions join, this keeps the one with the newest updated time,
                ' with the created time standing in when updated_at is NULL. The alias it sorts by
                ' exists only when updated_at is among the transaction fields.
                SqlStatement &= " order BY order_transaction_updatedat DESC LIMIT 1;"

                Protokoll.WriteEntryProcedure(SqlStatement, Protokoll_Protokollierstufe.Erweitert)

                ' A failed query skips the line without a mapping row, so it is tried again on the
                ' next run.
                If Not MySQLFillDataset("orderlineitem", 29, "", SqlStatement, "") Then
                    Meldung = "Da stimmt was nicht beim Versuch die Vorgangposition aus dem Shop mit der Positions-ID: " & SWOrderPosID & " zu laden - die SQL Abfrage zum Einlesen der Felder hat einen Fehler ausgegeben."
                    Meldung &= vbNewLine
                    Meldung &= SqlStatement
                    Protokoll.WriteErrorEntry(Meldung)

                    GoTo NächstePosition
                End If

                ' A missing table or an empty result means no line exists under this id and
                ' version id; the line is skipped and stays pending.
                If IsNothing(MySQLDataset.Tables("orderlineitem")) Then
                    AnzahlTreffer = 0
                Else
                    Try
                        AnzahlTreffer = MySQLDataset.Tables("orderlineitem").Rows.Count
                    Catch exc As Exception
                        AnzahlTreffer = 0
                    End Try
                End If

                If AnzahlTreffer = 0 Then
                    Meldung = "Da stimmt was nicht beim Versuch die Vorgangposition aus dem Shop mit der Positions-ID: " & SWOrderPosID & " zu laden - die Position gibt es nicht! (Anzahl=0)"
                    Protokoll.WriteErrorEntry(Meldung)
                    GoTo NächstePosition
                End If

                'Shopware Datalink: Welchen Datensatz nutzen?
                With LL
                    .Variables.AddFromDataRow(MySQLDataset.Tables("orderlineitem").Rows(0))
                End With

                Try
                    ' The single row read above is passed to AddFromDataRow before the formula in
                    ' LLSCFName is evaluated, and CBool turns the result into the pickup decision.
                    ' A result CBool cannot convert throws and takes the same skip path as an
                    ' evaluation error, so the line stays pending.
                    AbholungsbedingungErfüllt = CBool(LL.EvaluateExpression(LLSCFName, True))
                Catch ex As Exception
                    Meldung = "(Vorgangposition übernehmen?): " & vbNewLine & ex.Message & vbNewLine & "Kann die Formel nicht auflösen!" & vbNewLine & LLSCFName
                    Protokoll.WriteErrorEntry(Meldung)
                    GoTo NächstePosition
                End Try

                ' A False result splits by age. Inside the window the line stays pending and only
                ' diagnostics are logged; after it the line is marked as rejected, so it is never
                ' selected again.
                If AbholungsbedingungErfüllt = False Then
                    'Prüfen, wie lange das Abholdatum schon überschritten ist....
                    If DateAdd(DateInterval.Day, workdays, Bestelldatum) > Now Then
                        Meldung = "Die Bedingung um die Vorgangposition: " & SWOrderPosID & " einzulesen ist nicht erfüllt - diese Position ist aber zu neu und " _
                            & "wird beim nächsten Sync erneut geprüft, bis die hinterlegt Anzahl an Tagen (" & workdays.ToString & ") abgelaufen ist."
                        Protokoll.WriteEntryProcedure(Meldung, Protokoll_Protokollierstufe.EreignisLog)
                        Protokoll.WriteEntry(LLSCFName, Protokoll_Protokollierstufe.Erweitert)
                        Try
                            Protokoll.WriteEntry("VersionID: " & SWVersionID, Protokoll_Protokollierstufe.Erweitert)

                        Catch ex As Exception
                            Protokoll.WriteEntry("Fehler beim Erkennen der VersionID: " & ex.Message, Protokoll_Protokollierstufe.Erweitert)

                        End Try
                        ' These columns exist only when the field lists include them, so each one
                        ' is checked before it is logged.
                        If MySQLDataset.Tables("orderlineitem").Columns.Contains("ordertransaction_PAYMENT_METHOD_ID") Then
                            Try
                                Protokoll.WriteEntry("erkannte Payment_Method_ID (Zahlart):" & MySQLDataset.Tables("orderlineitem").Rows(0).Item("ordertransaction_PAYMENT_METHOD_ID").ToString, Protokoll_Protokollierstufe.Erweitert)

                            Catch ex As Exception
                                Protokoll.WriteEntry("Fehler beim Erkennen der Payment_Method_ID (Zahlart)" & ex.Message, Protokoll_Protokollierstufe.Erweitert)

                            End Try

                        End If
                        If MySQLDataset.Tables("orderlineitem").Columns.Contains("ordertransaction_STATE_ID") Then
                            Try
                                Protokoll.WriteEntry("erkannter Zahlstatus Zahlart_State_ID (Zahlstatus) " & MySQLDataset.Tables("orderlineitem").Rows(0).Item("ordertransaction_STATE_ID").ToString, Protokoll_Protokollierstufe.Erweitert)

                            Catch ex As Exception
                                Protokoll.WriteEntry("Fehler beim Erkennen der State_ID (Zahlstatus) " & ex.Message, Protokoll_Protokollierstufe.Erweitert)

                            End Try

                        End If
                        If MySQLDataset.Tables("orderlineitem").Columns.Contains("order_STATE_ID") Then
                            Try
                                Protokoll.WriteEntry("erkannte State_ID (Bestellstatus) " & MySQLDataset.Tables("orderlineitem").Rows(0).Item("order_STATE_ID").ToString, Protokoll_Protokollierstufe.Erweitert)

                            Catch ex As Exception
                                Protokoll.WriteEntry("Fehler beim Erkennen der State_ID (Bestellstatus) " & ex.Message, Protokoll_Protokollierstufe.Erweitert)

                            End Try

                        End If
                        Protokoll.WriteEntryProcedure("----------------------------------------------    NÄCHSTE POSITION    ----------------------------------------------",
                                                      Protokoll_Protokollierstufe.EreignisLog)

                    Else
                        'Kann warten weg = dann muss diese Position als NICHT eingelesene Position geflaggt werden...
                        Meldung = "Die Vorgangposition " & SWOrderPosID & " soll nicht übernommen werden. Die Bedingung bei Vorgangposition SC6_Abholung ist nicht erfüllt" _
                        & " - es wird nie mehr geprüft, ob diese Position doch noch eingelesen " _
                            & "werden kann."
                        Protokoll.WriteEntryProcedure(Meldung, Protokoll_Protokollierstufe.EreignisLog)
                        Protokoll.WriteEntry(LLSCFName, Protokoll_Protokollierstufe.Erweitert)

                        ' The rejection row uses bpid 0 and the reference BELEGNR:OHNE; its
                        ' presence alone removes the line from the NOT EXISTS selection. "insert
                        ' ignore" makes MySQL skip a row that would break a unique key instead of
                        ' raising an error.
                        newguid = Guid.NewGuid.ToString("N")
                        SQLSortstatement.Clear()
                        SQLSortstatement.Append("insert ignore into CS_SC6 (csid,swtable,swid,bptable,bpid,reference,swversionid,created_at) values (")
                        SQLSortstatement.Append("'" & newguid & "',")
                        SQLSortstatement.Append("'orderlineitem',")
                        SQLSortstatement.Append("'" & SWOrderPosID & "',")
                        SQLSortstatement.Append("'VORGANGPOSITION',")
                        SQLSortstatement.Append("0,")
                        SQLSortstatement.Append("'BELEGNR:OHNE',")
                        SQLSortstatement.Append("'" & SWVersionID & "',")
                        SQLSortstatement.Append("NOW())")
                        SqlStatement = SQLSortstatement.ToString
                        MySQLExecuteSQLNonQuery(SqlStatement, False)
                        SWLetzteBPBelegNummer = BelegVorher

                    End If
                    ' Both False branches end here, so no document is touched for this line.
                    GoTo NächstePosition
                End If

                'Prüfungen sind soweit erfüllt, ab hier geht es los, die Felder einzutragen.

                'Belegnummer aus büro+ bestimmen für die BestellID, also den Positionsanker.
                SWOrderNummer = MySQLDataset.Tables("orderlineitem").Rows(0).Item("order_ORDER_NUMBER").ToString
                Protokoll.WriteEntryProcedure("Belegnummer zu OrderID: " & SWOrderID & "(" & SWOrderNummer & ") holen.", Protokoll_Protokollierstufe.EreignisLog)

                ' Returns the order's document number, or text that starts with "-1" followed by
                ' an optional message. Example: "-1timeout" adds the log line "timeout" through
                ' Mid(…, 3).
                BPBelegNr = BPVorgang_Anlegen60(SWOrderID, SWVersionID)

                If BPBelegNr.StartsWith("-1") Then
                    Meldung = "Es gab einen Fehler beim Versuch die Belegnummer aus büro+ für die Bestellposition '" & SWOrderID & "' aus der Bestellung: '" & SWOrderNummer & "' zu bestimmen."
                    If BPBelegNr.Length > 2 Then
                        Meldung &= vbNewLine
                        Meldung &= Mid(BPBelegNr, 3)
                    End If
                    Progress.Art = BGWProgressArt.FEHLER
                    Progress.Meldung = Meldung
                    BGW.ReportProgress(0, Progress)
                    ' The line is skipped without a mapping row and is tried again on the next
                    ' run.
                    GoTo NächstePosition
                End If

                Progress.Art = BGWProgressArt.DGVSTATUSMELDUNG
                Progress.DGVStatusmeldung = BPBelegNr & " wird angepasst."
                BGW.ReportProgress(0, Progress)

                ' Rebuilt for each line as field name to computed value, from every mapping in
                ' FELDZUWEISUNGEN_VPO except the control fields.
                BPAnlegeWert_Feldliste.Clear()
                'neue datenzeile:

                For Each dtRowFieldAssign As DataRow In FBDataset.Tables("FELDZUWEISUNGEN_VPO").Rows
                    ' Names starting with "sc6_", such as sc6_abholung, are control formulas
                    ' rather than target fields, so they are left out.
                    If Not dtRowFieldAssign.Item("Feldname").ToString.StartsWith("sc6_") Then
                        Dim FXFormel As String = CStr(dtRowFieldAssign.Item("Feldzuweisung"))
                        ' LL_FXWert is reused for every field, so all its inputs and outputs are
                        ' reset before LL_GetFXValue, which returns the filled structure.
                        LL_FXWert.Fehler_erhalten = False
                        LL_FXWert.FeldTyp = dtRowFieldAssign.Item("FELDTYP").ToString.ToUpper
                        LL_FXWert.FXFormel = FXFormel
                        LL_FXWert.FXWert = ""
                        LL_FXWert.Meldung = ""
                        LL_FXWert.AddFeldTyp2Feldname = False
                        LL_FXWert.Zieltabelle = "Vorgangposition"
                        LL_FXWert.Zieldataset = BPAdressen
                        LL_FXWert.Feldname = dtRowFieldAssign.Item("Feldname").ToString
                        LL_FXWert.Zielobjekt = Nothing

                        LL_FXWert = LL_GetFXValue(LL_FXWert)

                        ' A field whose formula fails is left out of the list and is not written
                        ' to the position. The error is reported only when
                        ' Protokoll_Protokollierstufe is above 0.
                        If LL_FXWert.Fehler_erhalten Then
                            If Protokoll_Protokollierstufe > 0 Then
                                Progress.Art = BGWProgressArt.FEHLER
                                Progress.Meldung = "VPO: Fehler beim Feld: " & LL_FXWert.Feldname & "--> Protokoll!"
                                BGW.ReportProgress(0, Progress)
                            End If
                        Else
                            ' A message without an error is reported, but the value is still used.
                            If Not LL_FXWert.Meldung = "" Then
                                Progress.Art = BGWProgressArt.FEHLER
                                Progress.Meldung = LL_FXWert.Meldung
                                BGW.ReportProgress(0, Progress)
                            End If

                            BPAnlegeWert_Feldliste.Add(LL_FXWert.Feldname, LL_FXWert.FXWert)
                        End If
                    End If
                Next

                'Artikelnummer herauslösen
                If Not BPAnlegeWert_Feldliste.ContainsKey("ARTNR") Then
                    ' ARTNR and MGE are required because they are passed to Positionen.Add; a
                    ' missing mapping skips the line, which stays pending.
                    Meldung = "gravierender Fehler - die Artikelnummer ist nicht in der Feldliste enthalten - keine Artikelnummer gefunden! Dieses Pflichtfeld muss gefüllt werden!"
                    Protokoll.WriteErrorEntry("BGWDown_VPO: " & Meldung)
                    GoTo NächstePosition
                End If

                ' ARTNR, MGE, EINH and EPRST are taken out of the list because they are set
                ' through Positionen.Add or the amount group, not through WriteFieldListValues.
                Artikelnummer = BPAnlegeWert_Feldliste.Item("ARTNR").ToString

                'die Artikelnummer rausschmeissen, kommt über die position wieder rein.
                BPAnlegeWert_Feldliste.Remove("ARTNR")


                'Menge herauslösen
                If Not BPAnlegeWert_Feldliste.ContainsKey("MGE") Then
                    Meldung = "gravierender Fehler - die Menge der Vorgangposition ist nicht in der Feldliste enthalten - keine Menge gefunden! Dieses Pflichtfeld muss gefüllt werden!"
                    Protokoll.WriteErrorEntry("BGWDown_VPO: " & Meldung)
                    GoTo NächstePosition
                End If

                ' A DBNull quantity becomes 0.
                Menge = DoubleNOTDBNull(BPAnlegeWert_Feldliste.Item("MGE"), 0)

                'Die Menge rauschmeissen, kommt über die position wieder rein.
                BPAnlegeWert_Feldliste.Remove("MGE")

                ' The unit comes from the mapping when one exists. Otherwise the article is looked
                ' up by number: an unknown article gets "Stück", and a known one gets EinhFakt, or
                ' BPARTIKEL_EINH when EinhFakt is empty or unreadable.
                If BPAnlegeWert_Feldliste.ContainsKey("EINH") Then
                    Einheit = BPAnlegeWert_Feldliste.Item("EINH").ToString
                    BPAnlegeWert_Feldliste.Remove("EINH")
                Else
                    BPArtikel.Indices.Item("Nr").Select()
                    BPArtikel.SetKey()
                    BPARTIKEL_ARTNR.AsString = Artikelnummer
                    If BPArtikel.GotoKey = False Then
                        Einheit = "Stück"
                    Else
                        Einheit = ""
                        Try
                            Einheit = StringNOTDBNull(BPArtikel.Fields("EinhFakt").Text, "")
                        Catch ex As Exception
                            Einheit = ""
                        End Try

                        If Einheit = "" Then
                            Einheit = StringNOTDBNull(BPARTIKEL_EINH.Text, "")
                        End If
                    End If
                End If

                Protokoll.WriteEntryProcedure("Alle Felder der Vorgangposition angepasst - nun kommt der 'Post' in die Datenbanktabelle.", Protokoll_Protokollierstufe.Erweitert)

                Try
                    ' A fresh special object is fetched for each line. The document is opened by
                    ' number, the position is appended and the document is posted; from Edit
                    ' onward, a failure cancels what was opened and skips the line.
                    BPSpecialObjectVorgangAnlegen = BPapp.GetSpecialObject(SpecialObjects.obVorgang)
                Catch ex As Exception
                    Meldung = "(1) Es gab einen Fehler beim Editieren vom Vorgang: " & BPBelegNr & vbNewLine & ex.Message
                    Protokoll.WriteErrorEntry("BGWDown_VPO: " & Meldung & " - " & ex.Message)
                    GoTo NächstePosition
                End Try

                Try
                    BPSpecialObjectVorgangAnlegen.Edit(BPBelegNr)
                Catch ex As Exception
                    Meldung = "(2) Es gab einen Fehler beim Editieren vom Vorgang: " & BPBelegNr & vbNewLine & ex.Message
                    Protokoll.WriteErrorEntry("BGWDown_VPO: " & Meldung & " - " & ex.Message)

                    BPSpecialObjectVorgangAnlegen.Cancel()
                    GoTo NächstePosition
                End Try
                Try
                    ' Takes quantity, unit and article number in that order. The new position is
                    ' then found through the ArtNR index, and its ID is what the rest of the
                    ' method edits and records.
                    BPSpecialObjectVorgangAnlegen.Positionen.Add(Menge, Einheit, Artikelnummer)

                Catch ex As Exception
                    BPSpecialObjectVorgangAnlegen.Positionen.DataSet.Cancel()
                    BPSpecialObjectVorgangAnlegen.Cancel()
                    Meldung = "(3) Fehler beim Anlegen einer Vorgangposition. " & ex.Message & vbNewLine & "Artikelnummer: " & Artikelnummer & " - Menge: " & Menge.ToString & " - Einheit: " & Einheit
                    Protokoll.WriteErrorEntry("BGWDown_VPO:" & Meldung)
                    GoTo NächstePosition
                End Try

                Try
                    BPSpecialObjectVorgangAnlegen.Post()
                Catch ex As Exception
                    BPSpecialObjectVorgangAnlegen.Cancel()
                    Meldung = "Abbruch wegen (Post Vorgang)"
                    Protokoll.WriteErrorEntry("BGWDown_VPO: " & Meldung & ex.Message)
                    GoTo NächstePosition
                End Try

                'Jetzt kann die Reihenfolge der Beiträge bestimmt werden.


                If BPVorgangPosition.IsRanged Then BPVorgangPosition.CancelRange()
                ' The ArtNR index is searched on two key fields, article number and document
                ' number, so only positions of this article in this document match.
                BPVorgangPosition.Indices("ArtNR").Select()
                BPVorgangPosition.SetKey()
                BPVorgangPosition.Fields("ArtNr").AsString = Artikelnummer
                BPVorgangPosition.Fields("BelegNr").AsString = BPBelegNr
                BPVorgangPosition.KeyFieldCount = 2


                If Not BPVorgangPosition.GotoKey Then
                    Meldung = "Da stimmt was nicht beim Anlegen der Vorgangposition - diese wurde angeblich angelegt - kann nun aber nicht mehr gefunden werden."
                    Protokoll.WriteErrorEntry("BGWDown_VPO: " & Meldung)

                    GoTo NächstePosition
                End If

                zeile = 0

                ' Walks every position of this article in this document, and zeile ends as the ID
                ' of the last one in index order, which is the record edited from here on. When
                ' the article occurs once in the document, that is the new position.
                While BPVorgangPosition.Fields("ArtNr").AsString = Artikelnummer And BPVorgangPosition.Fields("BelegNr").AsString = BPBelegNr And Not BPVorgangPosition.Eof


                    IntegerNotDBNull(BPVorgangPosition.Fields("ZEILENNR").Value, 0)
                    zeile = IntegerNotDBNull(BPVorgangPosition.Fields("ID").Value, 0)

                    BPVorgangPosition.Next()
                End While

                ' zeile 0 means no matching record had a usable ID.
                If zeile = 0 Then
                    Meldung = "Die zuletzt angelegte Vorgangposition konnte nicht gefunden werden!"
                    Protokoll.WriteErrorEntry(Meldung)
                    GoTo NächstePosition
                End If

                'VPOPreis auslesen:
                Try
                    ' EPRST is applied through the amount group further down, not through the
                    ' field list. A missing key throws and is caught here.
                    VPOPreis = DoubleNOTDBNull(BPAnlegeWert_Feldliste.Item("EPRST"), 0)

                    'Den Preis rauschmeissen, kommt über die position wieder rein.
                    BPAnlegeWert_Feldliste.Remove("EPRST")

                Catch ex As Exception
                    ' A missing EPRST mapping ends here with a price of 0, which leaves out the
                    ' price step below.
                    VPOPreis = 0
                End Try

                '--------------------------------------------------------
                'Jetzt, wo ZEILE existiert, betrifft alles Folgende nicht mehr den Vorgang sondern die Position.
                If BPVorgang.IsRanged = True Then BPVorgang.CancelRange()
                ' The document is positioned by number and put into edit first; the position is
                ' then found again by the ID in zeile.
                BPVorgang.Indices("BELEGNR").Select()
                BPVorgang.SetKey()
                BPVorgang.Fields("BELEGNR").AsString = BPBelegNr
                BPVorgang.GotoKey()

                '--------------------------------------------------------

                BPVorgang_Edit()

                If BPVorgangPosition.IsRanged() Then BPVorgangPosition.CancelRange()
                BPVorgangPosition.Indices("ID").Select()
                BPVorgangPosition.SetKey()
                BPVorgangPosition.Fields("ID").AsInteger = zeile
                BPVorgangPosition.GotoKey()

                '--------------------------------------------------
                'Hier wird die Tabelle geupdatet, die DataSource mit den Feldern verknüpft. Auf der ersten Position ist die Spalte mit der Prioritätsreihenfolge 
                'In der Datasource! Request kann so fortlaufend gehalten werden.

                'Einlesen aller Felder, die aktualisiert werden sollen. 'Idealerweise könnte man hier gleich auch die Einzelpositionen mit einlesen...
                ' OHNE bearbeiten der Position.
                ' dann ganz normal SQL mit WriteFieldlist wie gehabt (Textimport lief ja mit den Positionen). UND dann die Preisposition (aber auch nur wenn das Shopware - Angebot einen brutto - Preis kommuniziert).
                BPAcquireString = BPGetAcquireStringFromHashtable("Vorgangposition", BPAnlegeWert_Feldliste)

                'Hier wird der Datensatz für das Schreiben aufgerufen. 'Acquire Liest die Inhalte, die Export sendet sie über die Schnittstelle.
                AcquireFields = BPVorgangPosition.AcquireFieldList(BPAcquireString)
                ' Sized to the number of remaining fields; with an empty list, ReDim(-1) gives an
                ' array of length zero. The values are copied in the enumeration order of the same
                ' dictionary from which BPAcquireString was built.
                ReDim Complfieldsvalues(BPAnlegeWert_Feldliste.Count - 1)

                Try
                    BPAnlegeWert_Feldliste.Values.CopyTo(Complfieldsvalues, 0)
                Catch ex As Exception
                    Meldung = "Ein Fehler ist aufgetreten beim Versuch die Felder einer Vorgangposition in ein Büro+ Array zu kopieren: " _
                        & ex.Message
                    Protokoll.WriteErrorEntry(Meldung)
                End Try


                ' BPVorgangposition_Edit returns an empty string on success; anything else skips
                ' the line before any values are written.
                If BPVorgangposition_Edit() <> "" Then
                    Meldung = "Ein Fehler ist aufgetreten beim Versuch die Vorgangposition zu editieren."
                    Protokoll.WriteErrorEntry(Meldung)
                    GoTo NächstePosition
                End If

                Try
                    ' On failure the log lists the acquire string and each key and value, so the
                    ' field that did not fit can be found.
                    BPVorgangPosition.WriteFieldListValues(AcquireFields, Complfieldsvalues)
                Catch exvalcount As Exception
                    Meldung = "Ein Fehler ist aufgetreten beim Versuch im Vorgang: " & BPBelegNr & " die Vorgangposition mit Werten anzupassen " & vbNewLine
                    Meldung &= BPAcquireString & vbNewLine
                    Meldung &= "Werte, die hinterlegt werden sollen: " & vbNewLine
                    For Each kvp As KeyValuePair(Of String, Object) In BPAnlegeWert_Feldliste
                        Meldung &= kvp.Key & " - " & kvp.Value.ToString & vbNewLine
                    Next

                    Meldung &= "Ausnahmefehler: " & exvalcount.Message
                    Protokoll.WriteErrorEntry(Meldung)

                    GoTo NächstePosition
                End Try


                BPVorgangposition_Edit()

                ' A price of 0, which includes a missing or unreadable EPRST, leaves the price as
                ' the position set it.
                If VPOPreis <> 0 Then


                    ' IKLSTKZ decides between gross and net. Example: a VPOPreis of 11.9 sets
                    ' GesBrutto to 11.9 when IKLSTKZ is True and GesNetto to 11.9 when it is
                    ' False; Save is called before the position is posted.
                    BPBetragGrp = CType(BPVorgangPosition.Fields("EPr").GetEditObject(EditTyp.edtBetragGrp), AutoBetragGrp)
                    If CBool(BPAnlegeWert_Feldliste.Item("IKLSTKZ")) Then
                        Protokoll.WriteEntry("Betragsgruppe: Es handelt sich um einen Brutto-Preis, der übertragen wird: " & VPOPreis.ToString, Protokoll_Protokollierstufe.Erweitert)
                        BPBetragGrp.GesBrutto = VPOPreis
                    Else
                        Protokoll.WriteEntry("Betragsgruppe: Es handelt sich um einen Netto-Preis, der übertragen wird: " & VPOPreis.ToString, Protokoll_Protokollierstufe.Erweitert)
                        BPBetragGrp.GesNetto = VPOPreis
                    End If

                    BPBetragGrp.Save()

                End If

                ' Up to 10 attempts with a one-second pause after each failure, so a lasting lock
                ' costs about 10 seconds. After the tenth failure the line is skipped without a
                ' mapping row.
                Versuche = 0

                While True
                    Try
                        BPVorgangPosition.Post()
                        Exit While
                    Catch exVPPPost As Exception
                        Versuche += 1
                        Meldung = "Zum: " & Versuche.ToString _
                        & ". mal ist ein Fehler ist aufgetreten beim Versuch die Vorgangposition in die Büro+ Datenbank zu schreiben: " & exVPPPost.Message
                        Protokoll.WriteEntry(Meldung, Protokoll_Protokollierstufe.EreignisLog)

                        Thread.Sleep(1000)

                        If Versuche < 10 Then
                            Continue While
                        Else
                            Protokoll.WriteErrorEntry("Auch nach dem 10. Versuch ist es nicht geglückt die Vorgangposition im büro+ zu speichern.")
                            GoTo NächstePosition
                        End If

                    End Try

                End While


                Try
                    BPBetragGrp = Nothing
                Catch

                End Try

                ' Same retry pattern for the document, but after the tenth failure the loop is
                ' left and the method carries on, so the line still gets its mapping row.
                Versuche = 0

                While True
                    Try
                        BPVorgang.Post()
                        Exit While
                    Catch exVPPPost As Exception
                        Versuche += 1
                        Meldung = "Zum: " & Versuche.ToString _
                        & ". mal ist ein Fehler ist aufgetreten beim Versuch den Vorgang in die Büro+ Datenbank zu schreiben: " & exVPPPost.Message
                        Protokoll.WriteEntry(Meldung, Protokoll_Protokollierstufe.EreignisLog)

                        Thread.Sleep(1000)

                        If Versuche < 10 Then
                            Continue While
                        Else
                            Protokoll.WriteErrorEntry("Auch nach dem 10. Versuch ist es nicht geglückt den Vorgang in die Datenbank zu schreiben...")
                            Exit While
                        End If

                    End Try

                End While


                ' A fresh special object reopens and posts the document after the position was
                ' written.
                BPSpecialObjectVorgangAnlegen = BPapp.GetSpecialObject(SpecialObjects.obVorgang)

                Try
                    BPSpecialObjectVorgangAnlegen.Edit(BPBelegNr)
                    BPSpecialObjectVorgangAnlegen.Post()

                Catch ex As Exception
                    ' An edit or post failure is only logged.
                    Meldung = "(Nach Pos) Es gab einen Fehler beim Editieren vom Vorgang: " & BPBelegNr & vbNewLine & ex.Message
                    Protokoll.WriteErrorEntry("BGWDown_VPO: " & Meldung & " - " & ex.Message)

                End Try

                ' Marks the current order as having a document for the special-article step, either
                ' where a new order begins or after the loop.
                SWLetzteBPBelegNummer = BPBelegNr
                '---------------------------------------------------------------
                newguid = Guid.NewGuid.ToString("N")

                ' The success row links the line id and its version id to the position ID and the
                ' document number.
                SQLSortstatement.Clear()
                SQLSortstatement.Append("insert ignore into CS_SC6 (csid,swtable,swid,bptable,bpid,reference,swversionid,created_at) values (")
                SQLSortstatement.Append("'" & newguid & "',")
                SQLSortstatement.Append("'orderlineitem',")
                SQLSortstatement.Append("'" & SWOrderPosID & "',")
                SQLSortstatement.Append("'VORGANGPOSITION',")
                ' bpid holds the position's ID in büro+ and reference holds the document number.
                ' This row keeps the line out of the NOT EXISTS selection of new lines from now on.
                SQLSortstatement.Append(zeile.ToString & ",")
                SQLSortstatement.Append("'BELEGNR:" & BPBelegNr & "',")
                SQLSortstatement.Append("'" & SWVersionID & "',")
                SQLSortstatement.Append("NOW())")

                SqlStatement = SQLSortstatement.ToString


                MySQLExecuteSQLNonQuery(SqlStatement, False)

' Every path, whether successful or skipped, ends here. The counter can stay below Anzahl when
' rows were dropped while sorting them into the position tree.
NächstePosition:
                ' Counts each entry of positionen, whatever path it took, so the bar advances once
                ' per sorted line.
                AnzahlZeilen += 1
                Progress.Art = BGWProgressArt.FORTSCHRITTSANZEIGE
                Progress.Counter = AnzahlZeilen
                Progress.Rekordanzahl = Anzahl
                Progress.Labeltext = "Vorgangpositionen:"
                BGW.ReportProgress(0, Progress)

            Next

            ' The last order has no following order to trigger the special-article check where a
            ' new order begins, so it is handled here after the loop.
            If Not SWOrderID = "" And SWLetzteBPBelegNummer <> "" Then 'Bei der letzten bestellung, die eingelesen wird, kann der 1. Artikel ein Gutscheinartikel sein. 
                ' Runs for SWLetzteOrderID, the last order that reached the order-change check,
                ' whose version id is in IDVersionen for the same reason as above. It runs only
                ' when that order's most recent line left a document number.
                Protokoll.WriteEntry("Sonderartikelnummer (2. Routine) wird angelegt für Beleg: " & SWLetzteBPBelegNummer, Protokoll_Protokollierstufe.Erweitert)
                SonderArtMeldung = BPSonderArtNr_Anlegen60(SWLetzteOrderID, SWLetzteBPBelegNummer, IDVersionen.Item(SWLetzteOrderID).ToString)
                If SonderArtMeldung <> "" Then
                    Progress.Art = BGWProgressArt.DGVSTATUSMELDUNG
                    Progress.DGVStatusmeldung = SonderArtMeldung
                    BGW.ReportProgress(0, Progress)
                End If

                'sonderArtikelnummer prüfen + ggf anlegen und die letze bp-belegnummer wieder als letzte Belegnummer vergessen
                Protokoll.WriteEntry("Sonderartikelnummer geprüft. SWOrderID: " & SWOrderID & " - " & "Letzte Büro+ Belegnummer: " & SWLetzteBPBelegNummer, Protokoll_Protokollierstufe.Erweitert)

            Else
                ' Reached when SWLetzteBPBelegNummer is empty, that is when no line reached the
                ' write step or the last order's most recent line was skipped after its reset.
                Protokoll.WriteEntry("Sonderartikelnummer wird nicht geprüft - entweder ist die sworderid leer oder die letzte BPBelegnr: SWOrderID: " _
                                     & SWOrderID & " - " & "Letzte Büro+ Belegnummer: " & SWLetzteBPBelegNummer, Protokoll_Protokollierstufe.Erweitert)
            End If

        End If

        ' Meldung holds the message of whichever path ran last, and it is logged once more here.
        If Meldung <> "" Then
            Protokoll.WriteEntryProcedure(Meldung, Protokoll_Protokollierstufe.EreignisLog)
        End If

        '--------------------------------
        ' Programmparameter speichern - Enddatum des Updates. Beim nächsten Update wird das Datum als druckstart wieder ausgelesen. Es wird nach Letzterfolgreicher neuer Zahlhinzugekommen prüfung weitergeführt.
        FBSetProgrammParameter("SYNCZEIT_VPODOWN_LTZERFOLG", FBProgramParameterType.DATE, DtStartErfolgreich, "APPPARAMETER", Nothing)

        ' 100 marks a completed run even when single lines were skipped; their errors are in the
        ' log.
        e.Result = 100

        ' Cancel is set only after the start time was already stored. With e.Cancel True the
        ' completion handler sees Cancelled, and reading Result there throws.
        If BGW.CancellationPending() Then
            e.Cancel = True
            Exit Sub
        End If
    End Sub


#End Region
End Class
