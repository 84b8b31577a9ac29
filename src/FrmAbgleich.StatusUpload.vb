' Runs on a BackgroundWorker and syncs shop order states with rules from the Vorgangstatus table,
' in three passes one after another: payment (BEZAHL), delivery (LIEFER) and order (BESTELL). Each
' pass has its own hour window from program parameters. Within that window it selects, through a
' SQL query run by MySQLFillDataset, every order whose state is not one that a rule marks as
' final. It then tries that area's rules in prio order against each order using the six BPGet
' checks, and sets the shop state of the first rule that passes through Shopware6_Set_Status. GoTo
' labels chain the passes: a pass that is outside its window, has no final rule or finds no orders
' jumps to the next label, and the last pass reaches StatusEnde. Progress reaches the form through
' ReportProgress with one reused BGWProgress object, and a pending cancellation stops the run
' after each query and after each order.
Imports System.ComponentModel
Imports System.Drawing.Printing
Imports System.Text.RegularExpressions


Partial Public Class FrmAbgleich
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Because this is the DoWork handler, everything here runs off the UI thread and reaches the
    ''' form only through worker.ReportProgress and e. The locals are shared by all three passes:
    ''' sqlstring, query, OutListe, the six check flags and fortschrittsmeldung are reassigned in
    ''' each pass rather than declared anew, so a pass must set every field it relies on before it
    ''' reads it.
    ''' </summary>
    Private Sub BGWStatusUpload_DoWork(sender As Object, e As System.ComponentModel.DoWorkEventArgs) Handles BGWStatusUpload.DoWork
        ' The sender is the worker that raised this event; the cast gives access to ReportProgress
        ' and CancellationPending.
        Dim worker As BackgroundWorker = CType(sender, BackgroundWorker)
        Dim sqlstring As String
        Dim query As String
        Dim orderRow As DataRow
        Dim vorgangstatusZeile As DataRow
        ' Number of orders selected by the current pass, taken from the query result in each pass
        ' and used as the progress total.
        Dim AnzahlZuPruefen As Integer = 0
        ' One progress object serves every report in all three passes. Before each ReportProgress
        ' call, Art is set to the kind of report and the fields that belong to that kind are
        ' filled in. Those fields are Counter, Rekordanzahl and Labeltext, or DGVStatusmeldung, or
        ' Meldung. Fields written for an earlier report keep their values.
        Dim fortschrittsmeldung As BGWProgress = New BGWProgress
        Dim OrderNummer As String = ""
        Dim orderID As String
        ' Holds the parsed order time or, when parsing fails, the 1 January 1900 marker that the
        ' log line choice compares against.
        Dim orderCreated As Date
        ' One flag per rule check, and all six must be True before a rule's status is set. A rule
        ' left early by Continue For does not reach the final test, so that test only ever reads
        ' flags assigned for the current rule.
        Dim BPVorgangOK, BPVorgangArchivOK, BPVersandOK As Boolean
        Dim BPVersandArchivOK, BPOPOK, BPOPArchivOK As Boolean
        Dim Fortschrittzaehler As Integer
        Dim Meldung As String
        ' Filled by BPGetVersandArchivStatus and cleared before every call, so one rule's results
        ' never carry over to the next. Only the delivery pass reads the contents afterwards, to
        ' send tracking codes. Being a HashSet, a code found twice is held once.
        Dim OutListe As HashSet(Of String) = New HashSet(Of String)
        ' Read once here but used only in the delivery pass, to decide whether tracking codes are
        ' sent to the shop.
        Dim SetTrackingCode As Boolean = FBGetProgrammParameter("TrackingIDUebertragen", FBProgramParameterType.BOOLEAN, "APPPARAMETER", Nothing)
        ' Read once, so all three passes filter on the same order version.
        Dim LastShopwareOrderVersion As String = MdlShopware6Rest_Order.GetLastOrderVersionID
        ' Strips every character that is not a hex digit so the value fits between the quotes of
        ' unhex() in the queries; for example "ab-12" becomes "ab12". A Nothing result stays
        ' Nothing.
        If LastShopwareOrderVersion IsNot Nothing Then LastShopwareOrderVersion = Regex.Replace(LastShopwareOrderVersion, "[^0-9A-Fa-f]", "")
        ' The payment hour window is read as text and converted with CInt below. A value that is
        ' neither empty nor a whole number makes CInt throw, and the exception leaves DoWork.
        Dim TimeStartCheck As String = FBGetProgrammParameter("STATUS_BEZAHL_UHRZEITVON", FBProgramParameterType.STRING, "APPPARAMETER", Nothing).ToString
        Dim TimeEndCheck As String = FBGetProgrammParameter("STATUS_BEZAHL_UHRZEITBIS", FBProgramParameterType.STRING, "APPPARAMETER", Nothing).ToString

        ' An empty parameter counts as 0, so leaving both parameters empty switches the payment
        ' check off in the two-zeros check below.
        If TimeStartCheck = "" Then
            TimeStartCheck = "0"
        End If

        If TimeEndCheck = "" Then
            TimeEndCheck = "0"
        End If

        Meldung = "------------------------- Bezahlstatus wird geprüft. -------------------------"
        Protokoll.WriteEntryProcedure(Meldung, 999)

        ' Both hours 0 switch the pass off. The message is reported, the Else is skipped, and
        ' execution falls through to Lieferstatus. So a window from 0 to 0 cannot mean the single
        ' hour after midnight. With only one of them 0 the window is an ordinary one; for example
        ' start 0 and end 5 checks in hours 0 to 5.
        If CInt(TimeStartCheck) = 0 And CInt(TimeEndCheck) = 0 Then
            Meldung = "Die Prüfzeiten für Bezahlstatus sind beide auf 0 Uhr - Es findet keine Prüfung statt."
            Protokoll.WriteEntryProcedure(Meldung, 999)
            ' The reason for skipping reaches the user as a status line through a DGVSTATUSMELDUNG
            ' report.
            fortschrittsmeldung.Art = BGWProgressArt.DGVSTATUSMELDUNG
            fortschrittsmeldung.DGVStatusmeldung = "Bezahlstatusprüfung - beide Prüfzeiten auf 0 Uhr --> keine Prüfung."
            worker.ReportProgress(0, fortschrittsmeldung)
        Else

            ' A start after the end means the window wraps past midnight. Example: start 22 and
            ' end 6 passes in hours 22, 23 and 0 to 5. At hour 6 the Hour < 6 test fails and the
            ' pass is skipped, so in this form the end hour itself is left out.
            If CInt(TimeStartCheck) > CInt(TimeEndCheck) Then
                ' Hour(Now) is read anew in each part of the expression; the Not turns "inside the
                ' window" into the skip condition.
                If Not ((Hour(Now) >= CInt(TimeStartCheck) And Hour(Now) <= 23) Or (Hour(Now) >= 0 And Hour(Now) < CInt(TimeEndCheck))) Then
                    Meldung = "Die aktuelle Uhrzeit (Stunde) liegt ausserhalb der definierten Zeiten, wann der Bezahlstatus zu prüfen ist."
                    Protokoll.WriteEntryProcedure(Meldung, 999)
                    fortschrittsmeldung.Art = BGWProgressArt.DGVSTATUSMELDUNG
                    fortschrittsmeldung.DGVStatusmeldung = "Bezahlstatusprüfung - aktuelle Uhrzeit liegt ausserhalb des Prüfzeitraumes --> keine Prüfung."
                    worker.ReportProgress(0, fortschrittsmeldung)
                    ' Skips the rest of the payment pass; the delivery pass then applies its own
                    ' window on its own.
                    GoTo Lieferstatus
                End If
            Else
                ' A start at or before the end is a window within one day with both ends included.
                ' Example: start 8 and end 18 runs from 8:00 through 18:59, while hour 7 or hour
                ' 19 skips the pass.
                If (Hour(Now) < CInt(TimeStartCheck) Or Hour(Now) > CInt(TimeEndCheck)) Then
                    Meldung = "Die aktuelle Uhrzeit (Stunde) liegt ausserhalb der definierten Zeiten, wann der Bezahlstatus zu prüfen ist."
                    Protokoll.WriteEntryProcedure(Meldung, 999)
                    fortschrittsmeldung.Art = BGWProgressArt.DGVSTATUSMELDUNG
                    fortschrittsmeldung.DGVStatusmeldung = "Bezahlstatusprüfung - aktuelle Uhrzeit liegt ausserhalb des Prüfzeitraumes --> keine Prüfung."
                    worker.ReportProgress(0, fortschrittsmeldung)
                    GoTo Lieferstatus
                End If
            End If

            ' Sorted by prio because the first rule that matches wins, see the rule loop below.
            query = "Select * from Vorgangstatus where Vorgangstatus.Bereich='" & "BEZAHL' order by vorgangstatus.prio;"

            ' Loads the payment rules under the table name Vorgangstatus. The other two passes
            ' load their own area's rules under the same name, and each pass reads the table only
            ' after its own fill.
            FBFillDataset("Vorgangstatus", 28, "", query, "", Nothing, Nothing)

            ' The name lookup ignores case, so this finds the table filled as "Vorgangstatus"
            ' just above.
            If Not (IsNothing(FBDataset.Tables("VORGANGSTATUS"))) Then

                ' Builds one result row per order: the order id as hex text, its number and its
                ' order time. The WHERE bracket opened after the join is closed only once the
                ' final-state terms have been added.
                sqlstring = "SELECT "
                sqlstring &= " hex(`order`.`id`) AS `orderid`,"
                sqlstring &= " `order`.`order_number` AS `Auftragnummer`,"
                ' The time comes back as day.month.year text and is parsed by CDate under the
                ' current culture. If CDate cannot parse it, the Catch in the order loop
                ' substitutes 1 January 1900.
                sqlstring &= " date_format(`order`.`order_date_time`, '%d.%m.%Y %H:%i:%S') AS `Bestellzeit`"
                sqlstring &= " FROM"
                sqlstring &= " `order_transaction`"
                ' When Das_Shopware_Feld_Ist_Vorhanden lists order.primary_order_transaction_id,
                ' only the order's primary transaction in the matching version is joined, so its
                ' state alone decides selection. Otherwise every transaction of the order is
                ' joined, and the order is selected as soon as any one of them passes the
                ' final-state filter.
                If Das_Shopware_Feld_Ist_Vorhanden.Contains("order.primary_order_transaction_id") Then
                    sqlstring &= " RIGHT OUTER JOIN `order` ON (`order_transaction`.`id` = `order`.`primary_order_transaction_id` AND `order`.`primary_order_transaction_version_id` = `order_transaction`.`version_id`)"
                Else
                    ' With the RIGHT OUTER JOIN, an order without a matching transaction gets NULL
                    ' in the transaction columns. A state_id <> unhex(...) test on NULL is not
                    ' true, so the WHERE clause drops such orders whenever at least one
                    ' final-state term is present, which the EndsWith check below demands.
                    sqlstring &= " RIGHT OUTER JOIN `order` ON (`order_transaction`.`order_id` = `order`.`id`)"
                End If

                sqlstring &= " WHERE ("
                ' A Nothing from GetLastOrderVersionID compares equal to "" in VB, so both cases
                ' leave out the version filter. Every version row of an order may then match, and
                ' the group by below keeps one row per order.
                If LastShopwareOrderVersion <> "" Then
                    ' Both the order row and its transaction row must carry the last order version
                    ' id.
                    sqlstring &= " `order`.`version_id` = unhex('" & LastShopwareOrderVersion & "') AND "
                    sqlstring &= " `order_transaction`.`order_version_id` = unhex('" & LastShopwareOrderVersion & "') AND "
                End If

                ' Adds one exclusion term per rule with STATUSFINAL = 1, so orders already in a
                ' final payment state are not selected and are not changed again. Example: final
                ' rules with STATUSID 'A1' and 'B2' give (state_id<>unhex('A1')) AND
                ' (state_id<>unhex('B2')) AND  .
                For Each vorgangstatusZeile In FBDataset.Tables("Vorgangstatus").Rows
                    If IntegerNotDBNull(vorgangstatusZeile("STATUSFINAL"), 0) = 1 Then
                        ' STATUSID is reduced to its hex digits before it is placed inside
                        ' unhex(), the same filtering applied to the version id.
                        sqlstring &= "(`order_transaction`.`state_id`<>unhex('" & Regex.Replace(StringNOTDBNull(vorgangstatusZeile("STATUSID"), "").ToString, "[^0-9A-Fa-f]", "") & "'))"
                        sqlstring &= " AND  "
                    End If
                Next

                ' Going on requires the string to end with the two-space separator appended in the
                ' final-state loop above; the version terms end in " AND " with one space and do not
                ' count. The Strings.Left below cuts five characters, leaving one space before the
                ' closing bracket.
                If Not (sqlstring.EndsWith(" AND  ")) Then
                    ' Without a final state the query would select orders every run with nothing
                    ' to stop it. Instead the pass is abandoned: the error is logged, a FEHLER
                    ' report carries the short text in Meldung, and control jumps to the delivery
                    ' pass without loading any orders.
                    Meldung = "Problem: Es gibt keinen Bezahlstatus, der den Haken' Ist finaler Status' hat - das darf nicht sein, weil das System sonst ewig versuchen würde den Status zu ändern." & Chr(13) & Chr(10)
                    Meldung &= "Bitte korrigieren !"
                    Protokoll.WriteErrorEntry(Meldung)
                    fortschrittsmeldung.Art = BGWProgressArt.FEHLER
                    fortschrittsmeldung.Meldung = "kein finaler Bezahlstatus hinterlegt!"
                    worker.ReportProgress(0, fortschrittsmeldung)
                    GoTo Lieferstatus

                End If

                ' Drops the trailing " AND " (one space stays) and closes the bracket opened after
                ' WHERE. Example: "WHERE ((`state_id`<>unhex('AB')) AND  " becomes "WHERE
                ' ((`state_id`<>unhex('AB')) ) ".
                sqlstring = Strings.Left(sqlstring, sqlstring.Length() - 5) & ") "
                ' Collapses the rows of one order into one, since the joins and a missing version
                ' filter can give an order several rows.
                sqlstring &= " group by `order`.id "

                ' Sorting by order number makes the progress and the log go through the orders in
                ' number order.
                sqlstring &= " ORDER BY order_number;"
                ' Loads the selected orders into MySQLDataset under the name order, which the loop
                ' below reads.
                MySQLFillDataset("order", 30, "", sqlstring, "")

                ' A cancellation that arrived while the query ran stops the run here, before any
                ' order status is touched.
                If worker.CancellationPending Then
                    e.Cancel = True
                    Exit Sub
                End If

                ' The finished query is logged after the fill, so it is in the log even when the
                ' fill brought no rows.
                Protokoll.WriteEntry(sqlstring, 10)

                ' If the fill left no "ORDER" table, the count is 0 and the pass ends at the
                ' AnzahlZuPruefen = 0 check below. DataSet table names are matched without regard to
                ' case here, so "ORDER" and "order" name the same table.
                Try
                    AnzahlZuPruefen = MySQLDataset.Tables("ORDER").Rows.Count
                Catch ex As Exception
                    AnzahlZuPruefen = 0
                End Try

                ' Counter and total are reset so the progress display for this pass starts at 0 of
                ' AnzahlZuPruefen.
                Fortschrittzaehler = 0

                ' A FORTSCHRITTSANZEIGE report carries Counter against Rekordanzahl, with
                ' Labeltext naming the pass.
                fortschrittsmeldung.Art = BGWProgressArt.FORTSCHRITTSANZEIGE        ' ist eine Fortschrittsmeldung----------
                fortschrittsmeldung.Counter = 0
                fortschrittsmeldung.Rekordanzahl = AnzahlZuPruefen
                fortschrittsmeldung.Labeltext = "Bezahlstatus:"
                worker.ReportProgress(0, fortschrittsmeldung)


                ' The same count is logged and then sent as a status line report.
                Meldung = AnzahlZuPruefen.ToString & " Bezahlstatus werden geprüft."
                Protokoll.WriteEntryProcedure(Meldung, 999)

                fortschrittsmeldung.Art = BGWProgressArt.DGVSTATUSMELDUNG
                fortschrittsmeldung.DGVStatusmeldung = Meldung
                worker.ReportProgress(0, fortschrittsmeldung)


                ' With no orders the loop is skipped and control goes straight to the delivery
                ' pass.
                If AnzahlZuPruefen = 0 Then
                    GoTo Lieferstatus
                End If

                ' Each selected order is checked against all payment rules, in the order_number
                ' order of the query.
                For Each orderRow In MySQLDataset.Tables("order").Rows

                    ' ----------------------------------------------------------------------
                    ' ----------------------------------------------------------------------
                    OrderNummer = StringNOTDBNull(orderRow("Auftragnummer"), "")
                    ' An order without a number skips the rule checks but still reaches the
                    ' counting label, so the progress count still reaches AnzahlZuPruefen.
                    If OrderNummer = "" Then GoTo gefilterteEinstellungNichtUebertragen
                    ' hex() returns upper-case digits. Trimming and lower-casing give the form
                    ' passed to the BP checks and to the status calls below.
                    orderID = StringNOTDBNull(orderRow("orderid"), "").Trim.ToLower

                    ' The current order id is stored in this member of the class before any rule
                    ' check runs, and it is overwritten for each order.
                    Shopware_OrderID_Suche = orderID

                    Try
                        ' CDate reads the day.month.year text; an empty string also fails and
                        ' lands in the Catch.
                        orderCreated = CDate(StringNOTDBNull(orderRow("Bestellzeit"), ""))
                    Catch ex As Exception
                        ' The marker date stands for "time unknown" and is tested in the next If
                        ' to leave the time out of the log line.
                        orderCreated = "01.01.1900"
                    End Try

                    If Not CDate(orderCreated) = "01.01.1900" Then
                        Meldung = Chr(13) & Chr(10) & "-----  Bezahlstatus: Geprüft wird die Shopbestellung: " & OrderNummer & " vom " & orderCreated.ToString & " --------------------------------------------" & Chr(13) & Chr(10)
                    Else
                        Meldung = Chr(13) & Chr(10) & "-----  Bezahlstatus: Geprüft wird die Shopbestellung: " & OrderNummer & " --------------------------------------------" & Chr(13) & Chr(10)
                    End If
                    Protokoll.WriteEntry(Meldung, 999)

                    ' Rules are tried in prio order. The first rule whose six checks all pass sets
                    ' its status, and the Exit For below ends the search, so a lower-priority
                    ' rule is never applied to this order in the same run. If no rule passes, the
                    ' order keeps its state. It is selected again on the next run as long as that
                    ' state is not final.
                    For Each vorgangstatusZeile In FBDataset.Tables("Vorgangstatus").Rows

                        ' Each rule is named in the log, in prio order, before its checks run.
                        Meldung = "---   " & vorgangstatusZeile("Vorgangstatus").ToString & " ?"
                        Protokoll.WriteEntry(Meldung, 999)

                        ' A STATUSNEVER rule is skipped only here. The query filter above does
                        ' not read this flag, so a rule that is both final and never checked still
                        ' keeps orders already in its state out of the selection.
                        If IntegerNotDBNull(vorgangstatusZeile("STATUSNEVER"), 0) = 1 Then
                            Meldung = "Dieser Bezahlstatus soll niemals geprüft werden."
                            Protokoll.WriteEntry(Meldung, 999)
                            Continue For
                        End If

                        Protokoll.WriteEntry("Bezahlstatus: Vorgang wird geprüft", 10)
                        ' The six checks run in a fixed order, and each failure moves to the next
                        ' rule with Continue For, so the later checks of that rule are not called.
                        ' In this pass the calls are not wrapped in Try, so an exception from a
                        ' check leaves DoWork and ends the whole run; the delivery pass catches
                        ' them per check instead.
                        BPVorgangOK = BPGetVorgangStatus(vorgangstatusZeile, orderID)
                        If Not BPVorgangOK Then
                            Protokoll.WriteEntry("Die Auswertung vom Vorgang war falsch - die Bedingung für diesen Status ist somit nicht erfüllt.", 999)
                            Continue For
                        End If

                        Protokoll.WriteEntry("Bezahlstatus: Vorgangarchiv wird geprüft", 10)
                        BPVorgangArchivOK = BPGetVorgangArchivStatus(vorgangstatusZeile, orderID)
                        If Not BPVorgangArchivOK Then
                            Protokoll.WriteEntry("Die Auswertung vom Vorgangarchiv war falsch - die Bedingung für diesen Status ist somit nicht erfüllt.", 999)
                            Continue For
                        End If

                        Protokoll.WriteEntry("Bezahlstatus: Versand wird geprüft", 10)
                        BPVersandOK = BPGetVersandStatus(vorgangstatusZeile, orderID)
                        If Not BPVersandOK Then
                            Protokoll.WriteEntry("Die Auswertung vom Versand war falsch - die Bedingung für diesen Status ist somit nicht erfüllt.", 999)
                            Continue For
                        End If

                        Protokoll.WriteEntry("Bezahlstatus: Das Versandarchiv wird geprüft.", 999)

                        ' Cleared before the call so the set holds only what this rule's archive
                        ' check adds; the payment pass does not read the set afterwards.
                        OutListe.Clear()
                        BPVersandArchivOK = BPGetVersandArchivStatus(vorgangstatusZeile, orderID, OutListe)
                        If Not BPVersandArchivOK Then
                            Protokoll.WriteEntry("Die Auswertung vom Versandarchiv war falsch - die Bedingung für diesen Status ist somit nicht erfüllt.", 999)
                            Continue For
                        End If

                        Protokoll.WriteEntry("Bezahlstatus: OP wird geprüft", 10)
                        BPOPOK = BPGetOPStatus(vorgangstatusZeile, orderID)
                        If Not BPOPOK Then
                            Protokoll.WriteEntry("Die Auswertung vom OP war falsch - die Bedingung für diesen Status ist somit nicht erfüllt.", 999)
                            Continue For
                        End If
                        Protokoll.WriteEntry("Bezahlstatus: OPArchiv wird geprüft", 10)
                        BPOPArchivOK = BPGetOPArchivStatus(vorgangstatusZeile, orderID)
                        If Not BPOPArchivOK Then
                            Protokoll.WriteEntry("Die Auswertung vom OPArchiv war falsch - die Bedingung für diesen Status ist somit nicht erfüllt.", 999)
                            Continue For
                        End If

                        ' ------------------------------------------------------------------------
                        ' ------------------------------------------------------------------------
                        '     Setzen des neuen Zahlstatus 
                        ' ------------------------------------------------------------------------
                        ' ------------------------------------------------------------------------
                        If BPVorgangOK And BPVorgangArchivOK And BPVersandOK And BPVersandArchivOK And BPOPOK And BPOPArchivOK Then

                            ' The rule's display name is logged before the shop call, so the log
                            ' shows the intended status even if the call fails.
                            Protokoll.WriteEntry("Neuer Bezahlstatus wird gesetzt: " & vorgangstatusZeile("Vorgangstatus").ToString, 999)


                            Try
                                ' The technical name is lower-cased and trimmed before matching.
                                ' An unknown name is only logged, yet the Exit For below still
                                ' ends the rule loop, so such a rule stops every lower-priority rule
                                ' for this order. A failed status call caught by the Catch below
                                ' ends the loop the same way.
                                Select Case vorgangstatusZeile("Technical_Name").ToString.ToLower.Trim
                                    ' Each known technical name maps to one Shopstatus value, and
                                    ' the rule's STATUSID goes with it. The last argument is False
                                    ' in every status call of this handler.
                                    Case "cancelled"
                                        ' STATUSID is passed here lower-cased but not
                                        ' hex-filtered, unlike the form used in the query above.
                                        Shopware6_Set_Status(orderID, Shopstatus.BEZAHL_abgebrochen, vorgangstatusZeile("STATUSID").ToString.ToLower, False)
                                    Case "authorized"
                                        Shopware6_Set_Status(orderID, Shopstatus.BEZAHL_autorisiert, vorgangstatusZeile("STATUSID").ToString.ToLower, False)
                                    Case "paid"
                                        Shopware6_Set_Status(orderID, Shopstatus.BEZAHL_bezahlt, vorgangstatusZeile("STATUSID").ToString.ToLower, False)
                                    Case "reminded"
                                        Shopware6_Set_Status(orderID, Shopstatus.BEZAHL_erinnert, vorgangstatusZeile("STATUSID").ToString.ToLower, False)
                                    Case "refunded"
                                        Shopware6_Set_Status(orderID, Shopstatus.BEZAHL_erstattet, vorgangstatusZeile("STATUSID").ToString.ToLower, False)
                                    Case "failed"
                                        Shopware6_Set_Status(orderID, Shopstatus.BEZAHL_fehlgeschlagen, vorgangstatusZeile("STATUSID").ToString.ToLower, False)
                                    ' Both spellings, with underscore and with space, set the same
                                    ' status.
                                    Case "in_progress", "in progress"
                                        Shopware6_Set_Status(orderID, Shopstatus.BEZAHL_in_Bearbeitung, vorgangstatusZeile("STATUSID").ToString.ToLower, False)
                                    Case "open"
                                        Shopware6_Set_Status(orderID, Shopstatus.BEZAHL_offen, vorgangstatusZeile("STATUSID").ToString.ToLower, False)
                                    Case "chargeback"
                                        Shopware6_Set_Status(orderID, Shopstatus.BEZAHL_Rückbuchung, vorgangstatusZeile("STATUSID").ToString.ToLower, False)
                                    Case "paid_partially"
                                        Shopware6_Set_Status(orderID, Shopstatus.BEZAHL_teilweise_bezahlt, vorgangstatusZeile("STATUSID").ToString.ToLower, False)
                                    Case "refunded_partially"
                                        Shopware6_Set_Status(orderID, Shopstatus.BEZAHL_teilweise_erstattet, vorgangstatusZeile("STATUSID").ToString.ToLower, False)
                                    Case Else
                                        Protokoll.WriteErrorEntry("Der technische Name für den Bezahlstatus ist: " & vorgangstatusZeile("Technical_Name").ToString.ToLower.Trim & "    für den gibt es keinen Aktualisierungsbefehl!")
                                End Select
                            Catch ex As Exception
                                Protokoll.WriteErrorEntry("Es gab einen Fehler den neuen Bezahlstatus zu setzen: " & ex.Message)
                            End Try
                            ' This sits after the Try, so the rule loop ends for this order
                            ' whether the status was set, the name was unknown or the call threw.
                            Exit For
                        End If

                    Next


                    ' ----------------------------------------------------------------------
                    ' ----------------------------------------------------------------------

gefilterteEinstellungNichtUebertragen:
                    ' Counted for every order, including orders skipped for an empty number and
                    ' orders where no rule matched.
                    Fortschrittzaehler += 1


                    fortschrittsmeldung.Art = BGWProgressArt.FORTSCHRITTSANZEIGE        ' ist eine Fortschrittsmeldung----------
                    fortschrittsmeldung.Counter = Fortschrittzaehler
                    fortschrittsmeldung.Rekordanzahl = AnzahlZuPruefen
                    fortschrittsmeldung.Labeltext = "Bezahlstatus:"
                    worker.ReportProgress(0, fortschrittsmeldung)

                    ' Checked once per order, after its progress report, so cancellation takes
                    ' effect between orders. With e.Cancel set, the worker reports a cancelled run
                    ' and e.Result = 100 at StatusEnde is never reached.
                    If worker.CancellationPending Then
                        e.Cancel = True
                        Exit Sub
                    End If


                Next

            End If
        End If


        ' --------------------------------------------------------------------------------
        ' --------------------------------------------------------------------------------
Lieferstatus:

        ' The delivery pass starts here, reached either by falling through from the payment pass
        ' or by one of its GoTo jumps. It reads its own hour window and applies the same rules: an
        ' empty value counts as 0, both hours 0 switch the pass off, and a start after the end
        ' wraps past midnight.
        Dim TimeStartCheck2 As String = FBGetProgrammParameter("STATUS_LIEFER_UHRZEITVON", FBProgramParameterType.STRING, "APPPARAMETER", Nothing).ToString
        Dim TimeEndCheck2 As String = FBGetProgrammParameter("STATUS_LIEFER_UHRZEITBIS", FBProgramParameterType.STRING, "APPPARAMETER", Nothing).ToString

        If TimeStartCheck2 = "" Then
            TimeStartCheck2 = "0"
        End If

        If TimeEndCheck2 = "" Then
            TimeEndCheck2 = "0"
        End If

        Meldung = "------------------------- Lieferstatus wird geprüft. -------------------------"
        Protokoll.WriteEntryProcedure(Meldung, 999)


        ' With both hours 0 the pass is skipped, and control falls through past the Else to
        ' Bestellstatus.
        If CInt(TimeStartCheck2) = 0 And CInt(TimeEndCheck2) = 0 Then
            Meldung = "Die Prüfzeiten für Lieferstatus sind beide auf 0 Uhr - Es findet keine Prüfung statt."
            Protokoll.WriteEntryProcedure(Meldung, 999)
            fortschrittsmeldung.Art = BGWProgressArt.DGVSTATUSMELDUNG
            fortschrittsmeldung.DGVStatusmeldung = "Lieferstatusprüfung - beide Prüfzeiten auf 0 Uhr --> keine Prüfung."
            worker.ReportProgress(0, fortschrittsmeldung)
        Else

            ' Wrap-around test as in the payment pass; with start 20 and end 4 the pass runs in
            ' hours 20 to 23 and 0 to 3.
            If CInt(TimeStartCheck2) > CInt(TimeEndCheck2) Then
                If Not ((Hour(Now) >= CInt(TimeStartCheck2) And Hour(Now) <= 23) Or (Hour(Now) >= 0 And Hour(Now) < CInt(TimeEndCheck2))) Then
                    Meldung = "Die aktuelle Uhrzeit (Stunde) liegt ausserhalb der definierten Zeiten, wann der Lieferstatus zu prüfen ist."
                    Protokoll.WriteEntryProcedure(Meldung, 999)
                    fortschrittsmeldung.Art = BGWProgressArt.DGVSTATUSMELDUNG
                    fortschrittsmeldung.DGVStatusmeldung = "Lieferstatusprüfung - aktuelle Uhrzeit liegt ausserhalb des Prüfzeitraumes --> keine Prüfung."
                    worker.ReportProgress(0, fortschrittsmeldung)
                    ' Jumps past the delivery pass to the order pass.
                    GoTo Bestellstatus
                End If
            Else
                ' Window within one day with both ends included; start 6 and end 14 runs from 6:00
                ' through 14:59.
                If (Hour(Now) < CInt(TimeStartCheck2) Or Hour(Now) > CInt(TimeEndCheck2)) Then
                    Meldung = "Die aktuelle Uhrzeit (Stunde) liegt ausserhalb der definierten Zeiten, wann der Lieferstatus zu prüfen ist."
                    Protokoll.WriteEntryProcedure(Meldung, 999)
                    fortschrittsmeldung.Art = BGWProgressArt.DGVSTATUSMELDUNG
                    fortschrittsmeldung.DGVStatusmeldung = "Lieferstatusprüfung - aktuelle Uhrzeit liegt ausserhalb des Prüfzeitraumes --> keine Prüfung."
                    worker.ReportProgress(0, fortschrittsmeldung)
                    GoTo Bestellstatus
                End If
            End If

            query = "Select * from Vorgangstatus where Vorgangstatus.Bereich='" & "LIEFER' order by vorgangstatus.prio;"

            ' Loads the LIEFER rules under the same table name the payment pass used, so the loops
            ' below work on delivery rules.
            FBFillDataset("Vorgangstatus", 28, "", query, "", Nothing, Nothing)

            If Not (IsNothing(FBDataset.Tables("VORGANGSTATUS"))) Then

                ' Same row shape as the payment query, but the state tested is that of the order's
                ' deliveries.
                sqlstring = "SELECT "
                sqlstring &= " hex(`order`.`id`) AS `orderid`,"
                sqlstring &= " `order`.`order_number` AS `Auftragnummer`,"
                sqlstring &= " date_format(`order`.`order_date_time`, '%d.%m.%Y %H:%i:%S') AS `Bestellzeit`"
                sqlstring &= " FROM"
                sqlstring &= " `order_delivery`"
                ' Every delivery of the order is joined, so an order with several deliveries is
                ' selected when at least one delivery is outside all final states, and group by
                ' then keeps one row. An order without any delivery has NULL state_id, fails every
                ' <> term and is not selected.
                sqlstring &= " RIGHT OUTER JOIN `order` ON (`order_delivery`.`order_id` = `order`.`id`)"
                sqlstring &= " WHERE ("
                If LastShopwareOrderVersion <> "" Then
                    sqlstring &= " `order`.`version_id` = unhex('" & LastShopwareOrderVersion & "') AND "
                    ' Limits both the order row and its delivery rows to the last order version.
                    sqlstring &= " `order_delivery`.`order_version_id` = unhex('" & LastShopwareOrderVersion & "') AND "
                End If

                For Each vorgangstatusZeile In FBDataset.Tables("Vorgangstatus").Rows
                    If IntegerNotDBNull(vorgangstatusZeile("STATUSFINAL"), 0) = 1 Then
                        sqlstring &= "(`order_delivery`.`state_id`<>unhex('" & Regex.Replace(StringNOTDBNull(vorgangstatusZeile("STATUSID"), "").ToString, "[^0-9A-Fa-f]", "") & "'))"
                        ' This separator has two trailing spaces, six characters in all, and the
                        ' EndsWith check below tests for exactly that form. The Strings.Left
                        ' after it still cuts only five characters, which leaves one space before
                        ' the closing bracket. Example: "...unhex('AB')) AND  " becomes
                        ' "...unhex('AB')) ) ".
                        sqlstring &= " AND  "
                    End If
                Next

                ' The version terms above end in " AND " with a single trailing space, so on
                ' their own they do not satisfy this test. Only a separator from the final-state
                ' loop does.
                If Not (sqlstring.EndsWith(" AND  ")) Then
                    ' No final delivery state: the error is logged, a FEHLER report is sent, and
                    ' the order pass follows without loading any orders here.
                    Meldung = "Problem: Es gibt keinen Lieferstatus, der den Haken' Ist finaler Status' hat - das darf nicht sein, weil das System sonst ewig versuchen würde den Status zu ändern." & Chr(13) & Chr(10)
                    Meldung &= "Bitte korrigieren !"
                    Protokoll.WriteErrorEntry(Meldung)
                    fortschrittsmeldung.Art = BGWProgressArt.FEHLER
                    fortschrittsmeldung.Meldung = "kein finaler Lieferstatus hinterlegt!"
                    worker.ReportProgress(0, fortschrittsmeldung)
                    GoTo Bestellstatus
                End If

                ' Removes the last separator except for one space and closes the WHERE bracket, as
                ' in the payment query.
                sqlstring = Strings.Left(sqlstring, sqlstring.Length() - 5) & ") "
                sqlstring &= " group by `order`.id "
                sqlstring &= " order by order_number;"
                ' The loop below reads whatever this fill leaves under the name order, now the
                ' delivery selection.
                MySQLFillDataset("order", 30, "", sqlstring, "")

                ' A cancellation is honoured here, before any tracking code or status is sent in
                ' this pass.
                If worker.CancellationPending Then
                    e.Cancel = True
                    Exit Sub
                End If

                Protokoll.WriteEntry(sqlstring, 10)

                Try
                    ' A missing table throws, and the Catch turns that into a count of 0, which
                    ' ends the pass below.
                    AnzahlZuPruefen = MySQLDataset.Tables("ORDER").Rows.Count
                Catch ex As Exception
                    AnzahlZuPruefen = 0
                End Try

                ' Progress is reset for the delivery pass, with its own label.
                Fortschrittzaehler = 0

                fortschrittsmeldung.Art = BGWProgressArt.FORTSCHRITTSANZEIGE        ' ist eine Fortschrittsmeldung----------
                fortschrittsmeldung.Counter = 0
                fortschrittsmeldung.Rekordanzahl = AnzahlZuPruefen
                fortschrittsmeldung.Labeltext = "Lieferstatus:"
                worker.ReportProgress(0, fortschrittsmeldung)


                Meldung = AnzahlZuPruefen.ToString & " Lieferstatus werden geprüft."
                Protokoll.WriteEntryProcedure(Meldung, 999)
                fortschrittsmeldung.Art = BGWProgressArt.DGVSTATUSMELDUNG
                fortschrittsmeldung.DGVStatusmeldung = Meldung
                worker.ReportProgress(0, fortschrittsmeldung)

                ' No orders: go on to the order pass.
                If AnzahlZuPruefen = 0 Then
                    GoTo Bestellstatus
                End If


                ' Each selected order is tried against the delivery rules in prio order.
                For Each orderRow In MySQLDataset.Tables("order").Rows

                    ' ----------------------------------------------------------------------
                    ' ----------------------------------------------------------------------
                    OrderNummer = StringNOTDBNull(orderRow("Auftragnummer"), "")
                    ' An empty order number skips the rules but is still counted for progress.
                    If OrderNummer = "" Then GoTo gefilterteEinstellungNichtUebertragen2
                    orderID = StringNOTDBNull(orderRow("orderid"), "").Trim.ToLower

                    ' Overwritten for each order, as in the payment pass.
                    Shopware_OrderID_Suche = orderID

                    Try
                        ' Parsed as in the payment pass, with 1 January 1900 as the marker for an
                        ' unknown time.
                        orderCreated = CDate(StringNOTDBNull(orderRow("Bestellzeit"), ""))
                    Catch ex As Exception
                        orderCreated = "01.01.1900"
                    End Try

                    If Not CDate(orderCreated) = "01.01.1900" Then
                        Meldung = Chr(13) & Chr(10) & "-----  Lieferstatus: Geprüft wird die Shopbestellung: " & OrderNummer & " vom " & orderCreated.ToString & " --------------------------------------------" & Chr(13) & Chr(10)
                    Else
                        Meldung = Chr(13) & Chr(10) & "-----  Lieferstatus: Geprüft wird die Shopbestellung: " & OrderNummer & " --------------------------------------------" & Chr(13) & Chr(10)
                    End If
                    Protokoll.WriteEntry(Meldung, 999)

                    For Each vorgangstatusZeile In FBDataset.Tables("Vorgangstatus").Rows

                        Meldung = "---   " & vorgangstatusZeile("Vorgangstatus").ToString & " ?"
                        Protokoll.WriteEntry(Meldung, 999)

                        ' A skipped rule sends no tracking codes, because the archive check below
                        ' is not reached for it.
                        If IntegerNotDBNull(vorgangstatusZeile("STATUSNEVER"), 0) = 1 Then
                            Meldung = "Dieser Lieferstatus soll niemals geprüft werden."
                            Protokoll.WriteEntry(Meldung, 999)
                            Continue For
                        End If
                        OutListe.Clear()

                        ' In this pass the shipping archive check runs first, because it fills
                        ' OutListe with the tracking codes. The codes are then sent below, before
                        ' the remaining checks run. So codes can reach the shop even when a later
                        ' check fails and no delivery status is set. They are also sent again for
                        ' every further rule of the same order whose archive check passes.
                        Protokoll.WriteEntry("Lieferstatus: Das Versandarchiv wird geprüft - daraus wird dann möglicherweise die Tracking-ID gezogen", 999)
                        Try
                            ' Wrapped in Try here: a failure is logged and counts as a failed
                            ' check, so the next rule is tried instead of the run ending.
                            BPVersandArchivOK = BPGetVersandArchivStatus(vorgangstatusZeile, orderID, OutListe)
                        Catch ex As Exception
                            Protokoll.WriteErrorEntry("Es gab einen Fehler das Versandarchiv zu prüfen." & ex.Message)
                            BPVersandArchivOK = False
                        End Try

                        If Not BPVersandArchivOK Then
                            Protokoll.WriteEntry("Die Auswertung vom Versandarchiv war falsch - die Bedingung für diesen Status ist somit nicht erfüllt.", 999)
                            Continue For
                        End If

                        ' With the parameter off, any codes found are only noted in the log as not
                        ' to be sent.
                        If SetTrackingCode Then
                            ' eingestellt wurde: Ja
                            ' soll heissen: Die Trackingnummer/Codes sollen in den Shop übertragen werden.
                            If OutListe.Count > 0 Then
                                ' es wurde mindestens eine Trackingnummer gefunden.

                                Protokoll.WriteEntry("Es wurden Trackingnummern gefunden - die werden in nun Shop übermittelt.", 999)

                                Try
                                    ' The whole set is sent in one call. A failure is logged, and
                                    ' the remaining checks still run, so the status can be set
                                    ' even though the codes did not reach the shop.
                                    Shopware6_Order_UpdateTrackingCode(orderID, OutListe)
                                    Protokoll.WriteEntry("Trackingnummern wurden übertragen", 10)
                                Catch ex As Exception
                                    Protokoll.WriteErrorEntry("Es gab einen Fehler beim Versuch die Trackingcodes in den Shop zu übermitteln: " & ex.Message)
                                End Try
                            Else
                                Protokoll.WriteEntry("Es konnten keine Trackingnummern gefunden werden", 10)
                            End If
                        Else
                            ' eingestellt wurde: Nein
                            ' soll drum die Trackingcodes NICHT in den Shop übertragen werden.
                            Protokoll.WriteEntry("Trackingnummern sollen nicht in den Shop übertragen werden.", 999)

                        End If

                        Protokoll.WriteEntry("Lieferstatus: Vorgang wird geprüft", 10)
                        Try
                            ' The remaining checks of the payment pass follow, minus the archive
                            ' check already done. Each is caught separately, so an exception
                            ' counts as the condition not being met.
                            BPVorgangOK = BPGetVorgangStatus(vorgangstatusZeile, orderID)
                        Catch ex As Exception
                            Protokoll.WriteErrorEntry("Es gab einen Fehler den VORGANG zu prüfen." & ex.Message)
                            BPVorgangOK = False
                        End Try


                        If Not BPVorgangOK Then
                            Protokoll.WriteEntry("Die Auswertung vom Vorgang war falsch - die Bedingung für diesen Status ist somit nicht erfüllt.", 999)
                            Continue For
                        End If

                        Protokoll.WriteEntry("Lieferstatus: Vorgangarchiv wird geprüft", 10)
                        Try
                            BPVorgangArchivOK = BPGetVorgangArchivStatus(vorgangstatusZeile, orderID)
                        Catch ex As Exception
                            Protokoll.WriteErrorEntry("Es gab einen Fehler das Vorgangarchiv zu prüfen." & ex.Message)
                            BPVorgangArchivOK = False
                        End Try


                        If Not BPVorgangArchivOK Then
                            Protokoll.WriteEntry("Die Auswertung vom Vorgangarchiv war falsch - die Bedingung für diesen Status ist somit nicht erfüllt.", 999)
                            Continue For
                        End If

                        Protokoll.WriteEntry("Lieferstatus: Versand wird geprüft", 10)
                        Try
                            BPVersandOK = BPGetVersandStatus(vorgangstatusZeile, orderID)
                        Catch ex As Exception
                            Protokoll.WriteErrorEntry("Es gab einen Fehler den Versand zu prüfen." & ex.Message)
                            BPVersandOK = False
                        End Try
                        If Not BPVersandOK Then
                            Protokoll.WriteEntry("Die Auswertung vom Versand war falsch - die Bedingung für diesen Status ist somit nicht erfüllt.", 999)
                            Continue For
                        End If


                        Protokoll.WriteEntry("Lieferstatus: OP wird geprüft", 10)
                        Try
                            ' An exception from the OP check is logged and treated as a failed
                            ' check, moving on to the next rule.
                            BPOPOK = BPGetOPStatus(vorgangstatusZeile, orderID)
                        Catch ex As Exception
                            Protokoll.WriteErrorEntry("Es gab einen Fehler die OP zu prüfen." & ex.Message)
                            BPOPOK = False
                        End Try

                        If Not BPOPOK Then
                            Protokoll.WriteEntry("Die Auswertung vom OP war falsch - die Bedingung für diesen Status ist somit nicht erfüllt.", 999)
                            Continue For
                        End If

                        Protokoll.WriteEntry("Lieferstatus: OPArchiv wird geprüft", 10)

                        Try
                            BPOPArchivOK = BPGetOPArchivStatus(vorgangstatusZeile, orderID)
                        Catch ex As Exception
                            Protokoll.WriteErrorEntry("Es gab einen Fehler das OP Archiv zu prüfen." & ex.Message)
                            BPOPArchivOK = False
                        End Try
                        If Not BPOPArchivOK Then
                            Protokoll.WriteEntry("Die Auswertung vom OPArchiv war falsch - die Bedingung für diesen Status ist somit nicht erfüllt.", 999)
                            Continue For
                        End If

                        ' ------------------------------------------------------------------------
                        ' ------------------------------------------------------------------------
                        '     Setzen des neuen Versandstatus 
                        ' ------------------------------------------------------------------------
                        ' ------------------------------------------------------------------------
                        If BPVorgangOK And BPVorgangArchivOK And BPVersandOK And BPVersandArchivOK And BPOPOK And BPOPArchivOK Then

                            ' Logged before the status call, as in the payment pass.
                            Protokoll.WriteEntry("Neuer Lieferstatus wird gesetzt: " & vorgangstatusZeile("Vorgangstatus").ToString, 999)

                            Try
                                ' Delivery technical names. Anything else is logged as having no
                                ' update command and still ends the rule loop through the Exit For
                                ' below.
                                Select Case vorgangstatusZeile("Technical_Name").ToString.ToLower.Trim
                                    Case "returned"
                                        Shopware6_Set_Status(orderID, Shopstatus.LIEFER_retour, vorgangstatusZeile("STATUSID").ToString.ToLower, False)
                                    Case "open"
                                        Shopware6_Set_Status(orderID, Shopstatus.LIEFER_offen, vorgangstatusZeile("STATUSID").ToString.ToLower, False)
                                    Case "returned_partially"
                                        Shopware6_Set_Status(orderID, Shopstatus.LIEFER_teilretour, vorgangstatusZeile("STATUSID").ToString.ToLower, False)
                                    Case "shipped_partially"
                                        Shopware6_Set_Status(orderID, Shopstatus.LIEFER_teilweise_versandt, vorgangstatusZeile("STATUSID").ToString.ToLower, False)
                                    Case "shipped"
                                        Shopware6_Set_Status(orderID, Shopstatus.LIEFER_versandt, vorgangstatusZeile("STATUSID").ToString.ToLower, False)
                                    Case "cancelled"
                                        Shopware6_Set_Status(orderID, Shopstatus.LIEFER_abgebrochen, vorgangstatusZeile("STATUSID").ToString.ToLower, False)
                                    Case Else
                                        Protokoll.WriteErrorEntry("Der technische Name für den Lieferstatus ist: " & vorgangstatusZeile("Technical_Name").ToString.ToLower.Trim & " für den gibt es keinen Aktualisierungsbefehl!")
                                End Select
                            Catch ex As Exception
                                Protokoll.WriteErrorEntry("Es gab einen Fehler den neuen Lieferstatus zu setzen: " & ex.Message)
                            End Try
                            ' Ends the rule loop after the first delivery rule that passed,
                            ' whatever the status call did.
                            Exit For
                        End If


                    Next


                    ' ----------------------------------------------------------------------
                    ' ----------------------------------------------------------------------

gefilterteEinstellungNichtUebertragen2:
                    ' Counted for every order of this pass, matched or not.
                    Fortschrittzaehler += 1


                    fortschrittsmeldung.Art = BGWProgressArt.FORTSCHRITTSANZEIGE        ' ist eine Fortschrittsmeldung----------
                    fortschrittsmeldung.Counter = Fortschrittzaehler
                    fortschrittsmeldung.Rekordanzahl = AnzahlZuPruefen
                    fortschrittsmeldung.Labeltext = "Lieferstatus:"
                    worker.ReportProgress(0, fortschrittsmeldung)

                    ' Checked after each order's progress report, so cancellation takes effect
                    ' between orders.
                    If worker.CancellationPending Then
                        e.Cancel = True
                        Exit Sub
                    End If

                Next

            End If
        End If

        ' --------------------------------------------------------------------------------
Bestellstatus:
        ' --------------------------------------------------------------------------------
        ' --------------------------------------------------------------------------------

        Dim TimeStartCheck3 As String = FBGetProgrammParameter("STATUS_BESTELL_UHRZEITVON", FBProgramParameterType.STRING, "APPPARAMETER", Nothing).ToString
        ' The order pass reads its own window; the same empty-as-0 and wrap-around rules apply.
        Dim TimeEndCheck3 As String = FBGetProgrammParameter("STATUS_BESTELL_UHRZEITBIS", FBProgramParameterType.STRING, "APPPARAMETER", Nothing).ToString

        If TimeStartCheck3 = "" Then
            TimeStartCheck3 = "0"
        End If

        If TimeEndCheck3 = "" Then
            TimeEndCheck3 = "0"
        End If

        ' With both hours 0 the pass is skipped, and control falls through past the Else to
        ' StatusEnde.
        If CInt(TimeStartCheck3) = 0 And CInt(TimeEndCheck3) = 0 Then
            Meldung = "Die Prüfzeiten für Bestellstatus sind beide auf 0 Uhr - Es findet keine Prüfung statt."
            Protokoll.WriteEntryProcedure(Meldung, 999)
            fortschrittsmeldung.Art = BGWProgressArt.DGVSTATUSMELDUNG
            fortschrittsmeldung.DGVStatusmeldung = "Bestellstatusprüfung - beide Prüfzeiten auf 0 Uhr --> keine Prüfung."
            worker.ReportProgress(0, fortschrittsmeldung)
        Else

            ' Wrap-around window; start 23 and end 1 runs only in hours 23 and 0.
            If CInt(TimeStartCheck3) > CInt(TimeEndCheck3) Then
                If Not ((Hour(Now) >= CInt(TimeStartCheck3) And Hour(Now) <= 23) Or (Hour(Now) >= 0 And Hour(Now) < CInt(TimeEndCheck3))) Then
                    Meldung = "Die aktuelle Uhrzeit (Stunde) liegt ausserhalb der definierten Zeiten, wann der Bestellstatus zu prüfen ist."
                    Protokoll.WriteEntryProcedure(Meldung, 999)
                    fortschrittsmeldung.Art = BGWProgressArt.DGVSTATUSMELDUNG
                    fortschrittsmeldung.DGVStatusmeldung = "Bestellstatusprüfung - aktuelle Uhrzeit liegt ausserhalb des Prüfzeitraumes --> keine Prüfung."
                    worker.ReportProgress(0, fortschrittsmeldung)
                    ' Leaves the order pass and goes to the end of the handler.
                    GoTo StatusEnde
                End If
            Else
                ' Window within one day with both ends included.
                If (Hour(Now) < CInt(TimeStartCheck3) Or Hour(Now) > CInt(TimeEndCheck3)) Then
                    Meldung = "Die aktuelle Uhrzeit (Stunde) liegt ausserhalb der definierten Zeiten, wann der Bestellstatus zu prüfen ist."
                    Protokoll.WriteEntryProcedure(Meldung, 999)
                    fortschrittsmeldung.Art = BGWProgressArt.DGVSTATUSMELDUNG
                    fortschrittsmeldung.DGVStatusmeldung = "Bestellstatusprüfung - aktuelle Uhrzeit liegt ausserhalb des Prüfzeitraumes --> keine Prüfung."
                    worker.ReportProgress(0, fortschrittsmeldung)
                    GoTo StatusEnde
                End If
            End If


            query = "Select * from Vorgangstatus where Vorgangstatus.Bereich='" & "BESTELL' order by vorgangstatus.prio;"

            ' Loads the BESTELL rules under the shared table name before the query below reads
            ' them.
            FBFillDataset("Vorgangstatus", 28, "", query, "", Nothing, Nothing)

            If Not (IsNothing(FBDataset.Tables("VORGANGSTATUS"))) Then
                ' Orders are read from the order table alone, with no join, so the state tested is
                ' the order's own state. The doubled quotes in the VB literal become single
                ' double-quote characters around the date format inside the SQL.
                sqlstring = "select hex(id) as orderid, order_number as Auftragnummer, date_format(order_date_time,""%d.%m.%Y %H:%i:%S"") as Bestellzeit from `order` where "
                ' Here the version term ends in two spaces and comes before the opening bracket,
                ' so it can never be the ending the EndsWith check below finds.
                If LastShopwareOrderVersion <> "" Then
                    ' The bracket opened after this term is closed by the Strings.Left cut below,
                    ' once the last separator from the final-state loop has been cut off.
                    sqlstring &= " `order`.`version_id` = unhex('" & LastShopwareOrderVersion & "') AND  "
                End If
                ' Opens the bracket that groups the final-state terms.
                sqlstring &= "("

                For Each vorgangstatusZeile In FBDataset.Tables("Vorgangstatus").Rows
                    If IntegerNotDBNull(vorgangstatusZeile("STATUSFINAL"), 0) = 1 Then
                        sqlstring &= "(`order`.`state_id`<>unhex('" & Regex.Replace(StringNOTDBNull(vorgangstatusZeile("STATUSID"), "").ToString, "[^0-9A-Fa-f]", "") & "'))"
                        ' The separator here has one trailing space, five characters in all, which
                        ' matches both the EndsWith test and the five-character cut in this pass.
                        sqlstring &= " AND "
                    End If
                Next

                ' With no final rule the string still ends in the opening bracket and the test
                ' fails; the pass then logs the error, reports FEHLER and jumps to StatusEnde.
                If Not (sqlstring.EndsWith(" AND ")) Then
                    Meldung = "Problem: Es gibt keinen Bestellstatus, der den Haken' Ist finaler Status' hat - das darf nicht sein, weil das System sonst ewig versuchen würde den Status zu ändern." & Chr(13) & Chr(10)
                    Meldung &= "Bitte korrigieren !"
                    Protokoll.WriteErrorEntry(Meldung)
                    fortschrittsmeldung.Art = BGWProgressArt.FEHLER
                    fortschrittsmeldung.Meldung = "kein finaler Bestellstatus hinterlegt!"
                    worker.ReportProgress(0, fortschrittsmeldung)
                    GoTo StatusEnde
                End If

                ' Cuts the whole last " AND " and closes the bracket opened before the terms.
                ' Example: "where ((`order`.`state_id`<>unhex('A1')) AND " becomes "where
                ' ((`order`.`state_id`<>unhex('A1'))) ".
                sqlstring = Strings.Left(sqlstring, sqlstring.Length() - 5) & ") "
                ' As in the other passes, this keeps one row per order id.
                sqlstring &= " group by `order`.id "
                sqlstring &= " ORDER BY order_number;"
                ' The order rows replace the delivery selection under the same table name, and the
                ' loop below reads them.
                MySQLFillDataset("order", 30, "", sqlstring, "")

                ' A cancellation is honoured before any order status is changed in this pass.
                If worker.CancellationPending Then
                    e.Cancel = True
                    Exit Sub
                End If

                Protokoll.WriteEntry(sqlstring, 10)

                Try
                    ' A missing table again counts as 0 orders.
                    AnzahlZuPruefen = MySQLDataset.Tables("ORDER").Rows.Count
                Catch ex As Exception
                    AnzahlZuPruefen = 0
                End Try

                Fortschrittzaehler = 0

                fortschrittsmeldung.Art = BGWProgressArt.FORTSCHRITTSANZEIGE        ' ist eine Fortschrittsmeldung----------
                fortschrittsmeldung.Counter = 0
                fortschrittsmeldung.Rekordanzahl = AnzahlZuPruefen
                fortschrittsmeldung.Labeltext = "Bestellstatus:"
                worker.ReportProgress(0, fortschrittsmeldung)

                Meldung = AnzahlZuPruefen.ToString & " Bestellungstatus werden geprüft."
                Protokoll.WriteEntryProcedure(Meldung, 999)
                fortschrittsmeldung.Art = BGWProgressArt.DGVSTATUSMELDUNG
                fortschrittsmeldung.DGVStatusmeldung = Meldung
                worker.ReportProgress(0, fortschrittsmeldung)

                ' With no orders, control goes straight to StatusEnde and skips the loop.
                If AnzahlZuPruefen = 0 Then GoTo StatusEnde

                For Each orderRow In MySQLDataset.Tables("order").Rows

                    ' ----------------------------------------------------------------------
                    ' ----------------------------------------------------------------------
                    OrderNummer = StringNOTDBNull(orderRow("Auftragnummer"), "")
                    ' An empty order number skips the rules but is still counted for progress.
                    If OrderNummer = "" Then GoTo gefilterteEinstellungNichtUebertragen3
                    orderID = StringNOTDBNull(orderRow("orderid"), "").Trim.ToLower

                    Shopware_OrderID_Suche = orderID

                    Try
                        ' Parsed as in the other passes, with the 1 January 1900 marker on
                        ' failure.
                        orderCreated = CDate(StringNOTDBNull(orderRow("Bestellzeit"), ""))
                    Catch ex As Exception
                        orderCreated = "01.01.1900"
                    End Try

                    If Not CDate(orderCreated) = "01.01.1900" Then
                        Meldung = Chr(13) & Chr(10) & "-----  Bestellstatus: Geprüft wird die Shopbestellung: " & OrderNummer & " vom " & orderCreated.ToString & " --------------------------------------------" & Chr(13) & Chr(10)
                    Else
                        Meldung = Chr(13) & Chr(10) & "-----  Bestellstatus: Geprüft wird die Shopbestellung: " & OrderNummer & " --------------------------------------------" & Chr(13) & Chr(10)
                    End If
                    Protokoll.WriteEntry(Meldung, 999)

                    For Each vorgangstatusZeile In FBDataset.Tables("Vorgangstatus").Rows

                        Meldung = "---   " & vorgangstatusZeile("Vorgangstatus").ToString & " ?"
                        Protokoll.WriteEntry(Meldung, 999)

                        ' Rules flagged STATUSNEVER are skipped before any check runs.
                        If IntegerNotDBNull(vorgangstatusZeile("STATUSNEVER"), 0) = 1 Then
                            Meldung = "Dieser Bestellstatus soll niemals geprüft werden."
                            Protokoll.WriteEntry(Meldung, 999)
                            Continue For
                        End If

                        Protokoll.WriteEntry("Bestellstatus: Vorgang wird geprüft", 10)
                        ' The same six checks run in the same order as in the payment pass, again
                        ' without Try, so an exception here ends the run.
                        BPVorgangOK = BPGetVorgangStatus(vorgangstatusZeile, orderID)
                        If Not BPVorgangOK Then
                            Protokoll.WriteEntry("Die Auswertung vom Vorgang war falsch - die Bedingung für diesen Status ist somit nicht erfüllt.", 999)
                            Continue For
                        End If

                        Protokoll.WriteEntry("Bestellstatus: Vorgangarchiv wird geprüft", 10)
                        BPVorgangArchivOK = BPGetVorgangArchivStatus(vorgangstatusZeile, orderID)
                        If Not BPVorgangArchivOK Then
                            Protokoll.WriteEntry("Die Auswertung vom Vorgangarchiv war falsch - die Bedingung für diesen Status ist somit nicht erfüllt.", 999)
                            Continue For
                        End If

                        Protokoll.WriteEntry("Bestellstatus: Versand wird geprüft", 10)
                        BPVersandOK = BPGetVersandStatus(vorgangstatusZeile, orderID)
                        If Not BPVersandOK Then
                            Protokoll.WriteEntry("Die Auswertung vom Versand war falsch - die Bedingung für diesen Status ist somit nicht erfüllt.", 999)
                            Continue For
                        End If

                        Protokoll.WriteEntry("Bestellstatus: Das Versandarchiv wird geprüft.", 999)
                        ' Cleared and filled per rule; this pass does not use the codes afterwards
                        ' either.
                        OutListe.Clear()
                        BPVersandArchivOK = BPGetVersandArchivStatus(vorgangstatusZeile, orderID, OutListe)
                        If Not BPVersandArchivOK Then
                            Protokoll.WriteEntry("Die Auswertung vom Versandarchiv war falsch - die Bedingung für diesen Status ist somit nicht erfüllt.", 999)
                            Continue For
                        End If

                        Protokoll.WriteEntry("Bestellstatus: OP wird geprüft", 10)
                        BPOPOK = BPGetOPStatus(vorgangstatusZeile, orderID)
                        If Not BPOPOK Then
                            Protokoll.WriteEntry("Die Auswertung vom OP war falsch - die Bedingung für diesen Status ist somit nicht erfüllt.", 999)
                            Continue For
                        End If
                        Protokoll.WriteEntry("Bestellstatus: OPArchiv wird geprüft", 10)
                        BPOPArchivOK = BPGetOPArchivStatus(vorgangstatusZeile, orderID)
                        If Not BPOPArchivOK Then
                            Protokoll.WriteEntry("Die Auswertung vom OPArchiv war falsch - die Bedingung für diesen Status ist somit nicht erfüllt.", 999)
                            Continue For
                        End If

                        ' ------------------------------------------------------------------------
                        ' ------------------------------------------------------------------------
                        '     Setzen des neuen Bestellstatus 
                        ' ------------------------------------------------------------------------
                        ' ------------------------------------------------------------------------
                        If BPVorgangOK And BPVorgangArchivOK And BPVersandOK And BPVersandArchivOK And BPOPOK And BPOPArchivOK Then

                            ' The display name of the matching rule is logged before the shop
                            ' call.
                            Protokoll.WriteEntry("Neuer Bestellstatus wird gesetzt: " & vorgangstatusZeile("Vorgangstatus").ToString, 999)


                            Try
                                ' Order technical names. "done" and "completed" both set
                                ' BESTELL_abgeschlossen, "in progress" and "in_progress" both set
                                ' BESTELL_in_Bearbeitung, and "open" maps to BESTELL_wieder_offen.
                                Select Case vorgangstatusZeile("Technical_Name").ToString.ToLower.Trim
                                    Case "cancelled"
                                        Shopware6_Set_Status(orderID, Shopstatus.BESTELL_abgebrochen, vorgangstatusZeile("STATUSID").ToString.ToLower, False)
                                    Case "done", "completed"
                                        Shopware6_Set_Status(orderID, Shopstatus.BESTELL_abgeschlossen, vorgangstatusZeile("STATUSID").ToString.ToLower, False)
                                    Case "in progress", "in_progress"
                                        Shopware6_Set_Status(orderID, Shopstatus.BESTELL_in_Bearbeitung, vorgangstatusZeile("STATUSID").ToString.ToLower, False)
                                    Case "open"
                                        Shopware6_Set_Status(orderID, Shopstatus.BESTELL_wieder_offen, vorgangstatusZeile("STATUSID").ToString.ToLower, False)
                                    Case "storno"
                                        Shopware6_Set_Status(orderID, Shopstatus.BESTELL_storno, vorgangstatusZeile("STATUSID").ToString.ToLower, False)
                                    Case Else
                                        Protokoll.WriteErrorEntry("Der technische Name für den Bestellstatus ist: " & vorgangstatusZeile("Technical_Name").ToString.ToLower.Trim & " für den gibt es keinen Aktualisierungsbefehl!")

                                End Select
                            Catch ex As Exception
                                Protokoll.WriteErrorEntry("Es gab einen Fehler den neuen Bestellstatus zu setzen: " & ex.Message)
                            End Try
                            ' The first order rule that passes ends the rule loop, whatever its
                            ' status call did.
                            Exit For

                        End If

                    Next


                    ' ----------------------------------------------------------------------
                    ' ----------------------------------------------------------------------

gefilterteEinstellungNichtUebertragen3:
                    ' Counted for every order of the order pass.
                    Fortschrittzaehler += 1


                    fortschrittsmeldung.Art = BGWProgressArt.FORTSCHRITTSANZEIGE        ' ist eine Fortschrittsmeldung----------
                    fortschrittsmeldung.Counter = Fortschrittzaehler
                    fortschrittsmeldung.Rekordanzahl = AnzahlZuPruefen
                    fortschrittsmeldung.Labeltext = "Bestellstatus:"
                    worker.ReportProgress(0, fortschrittsmeldung)

                    ' Checked between orders, as in the other passes.
                    If worker.CancellationPending Then
                        e.Cancel = True
                        Exit Sub
                    End If

                Next


            End If

        End If

' Every path that is not cancelled ends here: after the order pass, or by a jump from it when it
' is outside its window, has no final rule or finds no orders.
StatusEnde:
        ' Set on every path that is not cancelled, including runs where all three passes were
        ' skipped, so the value does not show whether any status was changed.
        e.Result = 100

    End Sub


End Class
