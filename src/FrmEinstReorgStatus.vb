' Maintenance form where the user picks one of three status areas: order (BESTELL), payment
' (BEZAHL) or delivery (LIEFER). For that area it lists the statuses from the local Vorgangstatus
' table, shows the shop orders still in a non-final status of that area, and sets a chosen status
' on the marked orders. Each option handler rebuilds the status list and the shared
' NichtFinalIDList, then calls DGV_Darstellen. DGV_Darstellen builds a MySQL query from that set,
' counts the hits and loads one page of them into DGVOrder using the skip and limit controls.
' CmdSetStatus_Click maps the chosen status's technical_name to a Shopstatus value and calls
' Shopware6_Set_Status for each marked row, stopping at the first error, then reloads the grid.
' HauptspracheID and the primary_order_transaction_id field entry must be known before a query is
' built, which Load and Shown arrange.
Imports ShopConnectFlex6.MdlGlobal6

Public Class FrmEinstReorgStatus
    ''' <summary>
    ''' StatusID values of the current area whose Statusfinal is not 1. Each option handler rebuilds
    ''' it and every grid reload reuses it, so the grid keeps showing only orders in these states
    ''' until another area is picked. Being a set, a StatusID that appears twice is kept once.
    ''' </summary>
    Private ReadOnly NichtFinalIDList As New HashSet(Of String)

    ''' <summary>
    ''' CheckedChanged fires for the option being unchecked as well as for the one being checked.
    ''' Only the checked one passes the test below, so each switch loads once; this handler uses
    ''' area BESTELL and preselects 'in bearbeitung'.
    ''' </summary>
    Private Sub RadBestellstatus_CheckedChanged(sender As Object, e As EventArgs) Handles RadBestellstatus.CheckedChanged
        Cursor.Current = Cursors.WaitCursor

        If RadBestellstatus.Checked = True Then
            MDLAllgemein.Protokoll.WriteEntry("Wartung --> Status --> Bestellstatus ausgewählt", 10)

            ' Cleared before refilling so IDs from the previously selected area never reach the
            ' order query.
            NichtFinalIDList.Clear()

            LBoxStatus.Items.Clear()

            Dim SQLStatement As String = "select * from Vorgangstatus where Vorgangstatus.Bereich = 'BESTELL';"
            FBFillDataset("VORGANGSTATUS", 28, "", SQLStatement, "", Nothing, Nothing)

            Dim I As Integer = 0
            Dim TEXT As String

            For Each ROW As DataRow In FBDataset.Tables("VORGANGSTATUS").Rows
                TEXT = ROW("Vorgangstatus").ToString
                ' Only a value of exactly 1 marks a final status; every other row counts as
                ' non-final and its StatusID goes into the filter set. Example: row A with
                ' Statusfinal 0 and row B with 1 give the items 'A' and 'B - FINAL' and a set
                ' holding only A's StatusID.
                If IntegerNotDBNull(ROW("Statusfinal"), 0) = 1 Then
                    TEXT = TEXT & " - FINAL"
                Else
                    NichtFinalIDList.Add(ROW("StatusID").ToString)
                End If
                LBoxStatus.Items.Add(TEXT)
                ' Compared in lower case, so any capitalisation of 'in bearbeitung' matches. If
                ' several rows match, the last one stays selected; if none matches, the list has
                ' no selection after the Clear above, and CmdSetStatus_Click refuses until the
                ' user picks one.
                If ROW("Vorgangstatus").ToString.ToLower = "in bearbeitung" Then
                    LBoxStatus.SelectedIndex = I
                End If
                I = I + 1
            Next

            ' Green marks the active area, blue the other two.
            RadBestellstatus.BackColor = Color.LightGreen
            RadBezahlstatus.BackColor = Color.LightBlue
            RadLieferstatus.BackColor = Color.LightBlue

            ' Called only after the loop, because the query's state filter is built from the
            ' finished set.
            DGV_Darstellen("BESTELL", NichtFinalIDList)
        End If

        ' Restored outside the If, so the cursor also resets when this call was the uncheck event.
        Cursor.Current = Cursors.Default
    End Sub

    ''' <summary>
    ''' Same flow as the order handler, for area LIEFER.
    ''' </summary>
    Private Sub RadLieferstatus_CheckedChanged(sender As Object, e As EventArgs) Handles RadLieferstatus.CheckedChanged
        Cursor.Current = Cursors.WaitCursor

        If RadLieferstatus.Checked = True Then
            MDLAllgemein.Protokoll.WriteEntry("Wartung --> Status --> Lieferstatus ausgewählt", 10)

            NichtFinalIDList.Clear()

            LBoxStatus.Items.Clear()

            Dim SQLStatement As String = "select * from Vorgangstatus where Vorgangstatus.Bereich = 'LIEFER';"
            FBFillDataset("VORGANGSTATUS", 28, "", SQLStatement, "", Nothing, Nothing)

            Dim I As Integer = 0
            Dim TEXT As String

            For Each ROW As DataRow In FBDataset.Tables("VORGANGSTATUS").Rows
                TEXT = ROW("Vorgangstatus").ToString
                If IntegerNotDBNull(ROW("Statusfinal"), 0) = 1 Then
                    TEXT = TEXT & " - FINAL"
                Else
                    NichtFinalIDList.Add(ROW("StatusID").ToString)
                End If
                LBoxStatus.Items.Add(TEXT)
                ' The delivery list preselects 'offen' instead of 'in bearbeitung'.
                If ROW("Vorgangstatus").ToString.ToLower = "offen" Then
                    LBoxStatus.SelectedIndex = I
                End If
                I = I + 1
            Next

            RadBestellstatus.BackColor = Color.LightBlue
            RadBezahlstatus.BackColor = Color.LightBlue
            RadLieferstatus.BackColor = Color.LightGreen

            DGV_Darstellen("LIEFER", NichtFinalIDList)
        End If

        Cursor.Current = Cursors.Default
    End Sub

    ''' <summary>
    ''' Same flow again, for area BEZAHL, also preselecting 'offen'.
    ''' </summary>
    Private Sub RadBezahlstatus_CheckedChanged(sender As Object, e As EventArgs) Handles RadBezahlstatus.CheckedChanged

        Cursor.Current = Cursors.WaitCursor

        If RadBezahlstatus.Checked = True Then
            MDLAllgemein.Protokoll.WriteEntry("Wartung --> Status --> Bezahlstatus ausgewählt", 10)

            NichtFinalIDList.Clear()
            LBoxStatus.Items.Clear()

            Dim SQLStatement As String = "select * from Vorgangstatus where Vorgangstatus.Bereich = 'BEZAHL';"
            FBFillDataset("VORGANGSTATUS", 28, "", SQLStatement, "", Nothing, Nothing)

            Dim I As Integer = 0
            Dim TEXT As String

            For Each ROW As DataRow In FBDataset.Tables("VORGANGSTATUS").Rows
                TEXT = ROW("Vorgangstatus").ToString
                If IntegerNotDBNull(ROW("Statusfinal"), 0) = 1 Then
                    TEXT = TEXT & " - FINAL"
                Else
                    NichtFinalIDList.Add(ROW("StatusID").ToString)
                End If
                LBoxStatus.Items.Add(TEXT)
                If ROW("Vorgangstatus").ToString.ToLower = "offen" Then
                    LBoxStatus.SelectedIndex = I
                End If
                I = I + 1
            Next

            RadBestellstatus.BackColor = Color.LightBlue
            RadBezahlstatus.BackColor = Color.LightGreen
            RadLieferstatus.BackColor = Color.LightBlue

            ' The payment query also depends on the field entry recorded in
            ' FrmEinstReorgStatus_Shown.
            DGV_Darstellen("BEZAHL", NichtFinalIDList)
        End If

        Cursor.Current = Cursors.Default
    End Sub

    ''' <summary>
    ''' Builds one of three MySQL queries for the given area and first runs it without a limit to
    ''' count the matches. It then sizes the paging controls from that count, runs the query again
    ''' with LIMIT skip,count and binds that page to DGVOrder. The state filter comes from the
    ''' NichtFinalIDList parameter, not the field; an empty set adds no state filter, so orders in
    ''' every state of the area are listed.
    ''' </summary>
    Public Sub DGV_Darstellen(Bereich As String, NichtFinalIDList As HashSet(Of String))

        ' Loaded here as well as in Load and Shown, so whichever runs first fills it and later
        ' calls skip the lookup. The language filter below needs it.
        If HauptspracheID = "" Then
            HauptspracheID = FBGetProgrammParameter("HauptspracheID", mdlFBDatenbank.FBProgramParameterType.STRING, "APPPARAMETER", Nothing).ToString
        End If

        Dim SQLstatement As String
        Dim InID As String
        Dim Anzahl As Integer
        Dim Meldung As String
        Dim LastOrderVersionID As String

        ' When this returns a non-empty value, each query restricts the order and its joined
        ' customer or delivery row to that version; when it is empty, no version filter is added.
        LastOrderVersionID = MdlShopware6Rest_Order.GetLastOrderVersionID()

        Select Case Bereich
            Case "BESTELL"
                ' Order area: the state comes from order.state_id, and customer data comes through
                ' an inner join, so orders without an order_customer row are left out.
                SQLstatement = "SELECT "
                SQLstatement = SQLstatement & " hex(`order`.`id`) as ID,"
                SQLstatement = SQLstatement & " `order`.`order_number` as Bestellnummer,"
                SQLstatement = SQLstatement & " `state_machine_state_translation`.`name` AS `Bestellstatus`,"
                SQLstatement = SQLstatement & " date_format(`order`.`order_date_time`, '%d.%m.%Y %H:%i:%S') AS `Bestelldatum`,"
                SQLstatement = SQLstatement & " `order_customer`.`email`,"
                SQLstatement = SQLstatement & " `order_customer`.`first_name` as Vorname,"
                SQLstatement = SQLstatement & " `order_customer`.`last_name` as Nachname,"
                SQLstatement = SQLstatement & " `order_customer`.`company` as Firma,"
                SQLstatement = SQLstatement & " `order`.`amount_total` as Gesamtbetrag,"
                SQLstatement = SQLstatement & " hex(`order`.`version_id`) as version_id"
                SQLstatement = SQLstatement & " FROM"
                SQLstatement = SQLstatement & " `order`"
                SQLstatement = SQLstatement & " LEFT OUTER JOIN `state_machine_state` ON (`order`.`state_id` = `state_machine_state`.`id`)"
                SQLstatement = SQLstatement & " LEFT OUTER JOIN `state_machine_state_translation` ON (`state_machine_state`.`id` = `state_machine_state_translation`.`state_machine_state_id`)"
                SQLstatement = SQLstatement & " INNER JOIN `order_customer` ON (`order`.`id` = `order_customer`.`order_id`)"
                SQLstatement = SQLstatement & " WHERE"
                If LastOrderVersionID <> "" Then
                    SQLstatement = SQLstatement & " `order`.`version_id` = unhex('" & LastOrderVersionID & "') AND "
                    SQLstatement = SQLstatement & " `order_customer`.`order_version_id` = unhex('" & LastOrderVersionID & "') AND "
                End If
                ' Testing language_id in WHERE means only orders whose state has a translation in
                ' the main language are returned, even though the state tables are joined with
                ' LEFT OUTER JOIN.
                SQLstatement = SQLstatement & " `state_machine_state_translation`.`language_id` = unhex('" & HauptspracheID.ToLower & "')"
                ' Each ID adds "column = unhex('id') OR ", and cutting three characters removes
                ' the last "OR " but keeps its leading space. With IDs a and b the text becomes "
                ' AND (`order`.`state_id` = unhex('a') OR `order`.`state_id` = unhex('b') )". IDs
                ' are lower-cased, and unhex accepts hex digits in either case.
                If NichtFinalIDList.Count > 0 Then
                    SQLstatement = SQLstatement & " AND ("
                    For Each InID In NichtFinalIDList
                        SQLstatement = SQLstatement & "`order`.`state_id` = unhex('" & InID.ToLower & "')" & " OR "
                    Next
                    SQLstatement = Strings.Left(SQLstatement, SQLstatement.Length - 3) & ")"
                End If
                ' GROUP BY order_number folds rows that the joins duplicate into one row per
                ' order. Newest orders come first, which decides which orders land on the first
                ' page.
                SQLstatement = SQLstatement & " GROUP BY"
                SQLstatement = SQLstatement & " `order`.`order_number`"
                SQLstatement = SQLstatement & " ORDER BY"
                SQLstatement = SQLstatement & " `order`.`order_date_time` DESC"

            ' Delivery area: the query starts from order_delivery and RIGHT JOINs order, so every
            ' order is kept even without a delivery. The state shown is the delivery's, and the
            ' INNER JOIN on the translation then drops orders whose delivery state has no
            ' translation row.
            Case "LIEFER"
                SQLstatement = "Select"
                SQLstatement = SQLstatement & " hex(`order`.`id`) as ID,"
                SQLstatement = SQLstatement & " `order`.`order_number` as Bestellnummer,"
                SQLstatement = SQLstatement & " `state_machine_state_translation`.`name` AS `Lieferstatus`,"
                SQLstatement = SQLstatement & " date_format(`order`.`order_date_time`, '%d.%m.%Y %H:%i:%S') AS `Bestelldatum`,"
                SQLstatement = SQLstatement & " `order_customer`.`email`,"
                SQLstatement = SQLstatement & " `order_customer`.`first_name` as Vorname,"
                SQLstatement = SQLstatement & " `order_customer`.`last_name` as Nachname,"
                SQLstatement = SQLstatement & " `order_customer`.`company` as Firma,"
                SQLstatement = SQLstatement & " `order`.`amount_total` as Gesamtbetrag,"
                SQLstatement = SQLstatement & " hex(`order`.`version_id`) as version_id"
                SQLstatement = SQLstatement & " FROM"
                SQLstatement = SQLstatement & " `order_delivery`"
                SQLstatement = SQLstatement & " Right OUTER JOIN `order` ON (`order_delivery`.`order_id` = `order`.`id`)"
                SQLstatement = SQLstatement & " Left OUTER JOIN `order_customer` ON (`order`.`id` = `order_customer`.`order_id`)"
                SQLstatement = SQLstatement & " Left OUTER JOIN `state_machine_state` ON (`order_delivery`.`state_id` = `state_machine_state`.`id`)"
                SQLstatement = SQLstatement & " INNER Join `state_machine_state_translation` ON (`state_machine_state`.`id` = `state_machine_state_translation`.`state_machine_state_id`)"
                SQLstatement = SQLstatement & " WHERE"
                If LastOrderVersionID <> "" Then
                    SQLstatement = SQLstatement & " `order`.`version_id` = unhex('" & LastOrderVersionID & "') AND "
                    SQLstatement = SQLstatement & " `order_delivery`.`order_version_id` = unhex('" & LastOrderVersionID & "') AND "
                End If
                SQLstatement = SQLstatement & " `state_machine_state_translation`.`language_id` = unhex('" & HauptspracheID.ToLower & "')"
                If NichtFinalIDList.Count > 0 Then
                    SQLstatement = SQLstatement & " AND ("
                    For Each InID In NichtFinalIDList
                        ' Here the filter tests the delivery state, not the order state.
                        SQLstatement = SQLstatement & "`order_delivery`.`state_id` =unhex('" & InID.ToLower & "')" & " OR "
                    Next
                    SQLstatement = Strings.Left(SQLstatement, SQLstatement.Length - 3) & ")"
                End If
                SQLstatement = SQLstatement & " GROUP BY"
                SQLstatement = SQLstatement & " `order`.`order_number`"
                SQLstatement = SQLstatement & " ORDER BY"
                SQLstatement = SQLstatement & " `order`.`order_date_time` DESC"

            ' Payment area: the state comes from order_transaction.
            Case "BEZAHL"
                SQLstatement = " Select "
                SQLstatement = SQLstatement & " hex(`order`.`id`) as ID,"
                SQLstatement = SQLstatement & " `order`.`order_number` as Bestellnummer,"
                SQLstatement = SQLstatement & " `state_machine_state_translation`.`name` AS `Bezahlstatus`,"
                SQLstatement = SQLstatement & " date_format(`order`.`order_date_time`, '%d.%m.%Y %H:%i:%S') AS `Bestelldatum`,"
                SQLstatement = SQLstatement & " `order_customer`.`email`,"
                SQLstatement = SQLstatement & " `order_customer`.`first_name` as Vorname,"
                SQLstatement = SQLstatement & " `order_customer`.`last_name` as Nachname,"
                SQLstatement = SQLstatement & " `order_customer`.`company` as Firma,"
                SQLstatement = SQLstatement & " `order`.`amount_total` as Gesamtbetrag,"
                SQLstatement = SQLstatement & " hex(`order`.`version_id`) as version_id"
                SQLstatement = SQLstatement & " FROM"
                SQLstatement = SQLstatement & " `order`"
                SQLstatement = SQLstatement & " Left OUTER JOIN `order_customer` ON (`order`.`id` = `order_customer`.`order_id`)"
                ' If Shown recorded order.primary_order_transaction_id, only the primary
                ' transaction of the matching version is joined. Otherwise every transaction of
                ' the order is joined and GROUP BY leaves one row per order number, and the query
                ' does not fix which transaction supplies the shown status.
                If Das_Shopware_Feld_Ist_Vorhanden.Contains("order.primary_order_transaction_id") = True Then
                    SQLstatement = SQLstatement & " INNER Join `order_transaction` ON (`order`.`primary_order_transaction_id` = `order_transaction`.`id` AND `order`.`primary_order_transaction_version_id` = `order_transaction`.`version_id`)"
                Else
                    SQLstatement = SQLstatement & " INNER Join `order_transaction` ON (`order`.`id` = `order_transaction`.`order_id`)"
                End If
                SQLstatement = SQLstatement & " INNER Join `state_machine_state` ON (`order_transaction`.`state_id` = `state_machine_state`.`id`)"
                SQLstatement = SQLstatement & " INNER Join `state_machine_state_translation` ON (`state_machine_state`.`id` = `state_machine_state_translation`.`state_machine_state_id`)"
                SQLstatement = SQLstatement & " WHERE"
                If LastOrderVersionID <> "" Then
                    SQLstatement = SQLstatement & " `order`.`version_id` = unhex('" & LastOrderVersionID & "') AND"
                    SQLstatement = SQLstatement & " `order_customer`.`order_version_id` = unhex('" & LastOrderVersionID & "') AND"
                End If
                SQLstatement = SQLstatement & " `state_machine_state_translation`.`language_id` = unhex('" & HauptspracheID.ToLower & "')"
                If NichtFinalIDList.Count > 0 Then
                    SQLstatement = SQLstatement & " AND ("
                    For Each InID In NichtFinalIDList
                        SQLstatement = SQLstatement & "`order_transaction`.`state_id` =unhex('" & InID.ToLower & "')" & " OR "
                    Next
                    SQLstatement = Strings.Left(SQLstatement, SQLstatement.Length - 3) & ")"
                End If
                SQLstatement = SQLstatement & " GROUP BY"
                SQLstatement = SQLstatement & " `order`.`order_number`"
                SQLstatement = SQLstatement & " ORDER BY"
                SQLstatement = SQLstatement & " `order`.`order_date_time` DESC"
            Case Else
                SQLstatement = ""

        End Select

        ' Logged at level 10 before running, so the exact statement is in the log even if the fill
        ' fails.
        MDLAllgemein.Protokoll.WriteEntry(SQLstatement, 10)

        ' This first run has no LIMIT and serves only to count the matching orders.
        MySQLFillDataset("order", 30, "", SQLstatement, "")

        ' A missing table counts as a failed query. The user gets a message, the SQL is logged at
        ' level 999, and the grid keeps its previous content.
        If IsNothing(MySQLDataset.Tables("order")) Then
            Meldung = "Es gab einen Fehler beim Versuch herauszufinden, welche Vorgänge eine Statusänderung benötigen."
            MessageBox.Show(Meldung)
            MDLAllgemein.Protokoll.WriteEntry(Meldung & vbCrLf & SQLstatement, 999)
            Exit Sub
        End If

        ' Total number of matches. The label keeps this total even though only one page is loaded
        ' below.
        Anzahl = MySQLDataset.Tables("order").Rows.Count

        LblGesamtanzahl.Text = Anzahl.ToString & " Datensätze"

        ' Binds the empty result before exiting, so no rows from an earlier load stay selectable.
        If Anzahl = 0 Then
            DGVOrder.DataSource = MySQLDataset.Tables("order")
            DGVOrder.DataBind()
            Meldung = "Keine Zeile gefunden, deren Status zu ändern wäre."
            MessageBox.Show(Meldung)
            MDLAllgemein.Protokoll.WriteEntry(Meldung & vbCrLf & SQLstatement, 999)
            Exit Sub
        End If

        ' The skip offset may range up to the total; its value is not reset here, so a reload
        ' keeps the offset the user entered.
        NudSkipLimiter.Maximum = Anzahl

        ' Up to 1000 matches load all at once. Above that the page defaults to 1000, and the user
        ' may raise it to the total, capped at 10000. Examples: 600 gives max 600 and value 600;
        ' 4000 gives max 4000 and value 1000; 25000 gives max 10000 and value 1000. Maximum is set
        ' before Value so the value fits the new range, and any page size chosen earlier is
        ' replaced on every call.
        If Anzahl > 1000 Then
            If Anzahl < 10000 Then
                NudLimit.Maximum = Anzahl
            Else
                NudLimit.Maximum = 10000
            End If
            NudLimit.Value = 1000
        Else
            NudLimit.Maximum = Anzahl
            NudLimit.Value = Anzahl
        End If

        ' MySQL LIMIT offset,count: with skip 2000 and limit 1000, this loads matches 2001 to 3000
        ' in the ORDER BY order.
        SQLstatement = SQLstatement & " limit " & NudSkipLimiter.Value.ToString & "," & NudLimit.Value.ToString & ";"
        ' The second fill replaces the 'order' table with just this page, which is what the grid
        ' binds to.
        MySQLFillDataset("order", 30, "", SQLstatement, "")

        ' The grid layout is reapplied on every load.
        DGVOrder.Enabled = True
        DGVOrder.Visible = True
        DGVOrder.ShowGridHeader = False
        DGVOrder.ShowInsertRow = False
        DGVOrder.ShowRowHeader = False
        DGVOrder.ShowInsertRow = False
        DGVOrder.ShowTotalRow = False
        DGVOrder.ShowFilterRow = True
        DGVOrder.AllowBanding = False
        DGVOrder.AllowDeleting = False
        DGVOrder.AllowAutomaticColumnResizing = True
        DGVOrder.AllowColumnWidthChange = True
        ' Full-row selection matters to CmdSetStatus_Click, which reads the marked row indices and
        ' takes the order ID from the first cell.
        DGVOrder.SelectionMode = PureComponents.EntrySet.Lists.LightGridSelectionMode.FullRow

        DGVOrder.DataSource = MySQLDataset.Tables("order")
        DGVOrder.AutoBinding = True

        DGVOrder.DataBind()

        DGVOrder.ShowStatusRow = True

        Try
            ' The status row shows the size of the loaded page, which differs from the total in
            ' LblGesamtanzahl when a limit applies: 4000 matches with limit 1000 show '4000
            ' Datensätze' and 'Anzahl: 1000'. Any exception from setting this text is swallowed so
            ' the load still completes.
            DGVOrder.StatusRowText = "Anzahl: " & MySQLDataset.Tables("order").Rows.Count.ToString
        Catch ex As Exception
            'mache nichts
        End Try

        'Die erste Zeile des Grids aktivieren
        If DGVOrder.Rows.Count > 0 Then
            ' Pre-marks the first row, so pressing the set-status button right after a load acts
            ' on that order unless the user changes the selection.
            DGVOrder.Rows.Item(0).Selected = True
        End If

    End Sub

    ''' <summary>
    ''' The column is matched by its displayed text, which comes from the SQL alias Bestelldatum, so
    ''' renaming the alias would skip this handler. The query delivers the date as text formatted by
    ''' date_format, and this sets that column's DataType and display Format.
    ''' </summary>
    Private Sub DGVOrder_ColumnBound(sender As Object, e As PureComponents.EntrySet.Lists.LightGrid.ColumnBoundEventArgs) Handles DGVOrder.ColumnBound

        If DGVOrder.Columns(e.Column.Index).Text = "Bestelldatum" Then
            DGVOrder.Columns(e.Column.Index).DataType = 2
            DGVOrder.Columns(e.Column.Index).Format = "dd.MM.yyyy HH:mm:ss tt"
        End If

    End Sub

    ''' <summary>
    ''' Scrolling is handed to PureLightGridMouseScroll, and only a result of 0 or more causes the
    ''' grid to repaint.
    ''' </summary>
    Private Sub DGVOrder_MouseWheel(sender As Object, e As MouseEventArgs) Handles DGVOrder.MouseWheel

        If PureLightGridMouseScroll(e, DGVOrder) >= 0 Then
            DGVOrder.Invalidate()
        End If

    End Sub

    ''' <summary>
    ''' Runs once the form is visible. It ensures HauptspracheID is loaded, records in
    ''' Das_Shopware_Feld_Ist_Vorhanden whether the order table has primary_order_transaction_id,
    ''' and then selects the order option.
    ''' </summary>
    Private Sub FrmEinstReorgStatus_Shown(sender As Object, e As EventArgs) Handles Me.Shown

        If HauptspracheID = "" Then
            HauptspracheID = FBGetProgrammParameter("HauptspracheID", mdlFBDatenbank.FBProgramParameterType.STRING, "APPPARAMETER", Nothing).ToString
        End If

        ' The database is probed only when the entry is not already recorded, so later openings
        ' skip the check. When the column is absent nothing is added, and the payment query uses
        ' its fallback join.
        If Das_Shopware_Feld_Ist_Vorhanden.Contains("order.primary_order_transaction_id") = False Then
            If MySQLFieldExists("order", "primary_order_transaction_id") = True Then
                Das_Shopware_Feld_Ist_Vorhanden.Add("order.primary_order_transaction_id")
            End If
        End If

        ' Default page-size text before the first load; DGV_Darstellen then sets Maximum and Value
        ' itself.
        NudLimit.Text = "1000"

        ' Comes last, so the language ID and field entry above are in place before any list load
        ' that follows from the order option.
        RadBestellstatus.Select()

    End Sub

    ''' <summary>
    ''' Sets the status picked in LBoxStatus on every marked grid row of the active area. The status
    ''' name is resolved to its technical_name and statusid in Vorgangstatus, and technical_name
    ''' selects the Shopstatus value. Shopware6_Set_Status is then called once per order: an empty
    ''' return counts as success and anything else stops the loop, while orders changed before a
    ''' failure stay changed.
    ''' </summary>
    Private Sub CmdSetStatus_Click(sender As Object, e As EventArgs) Handles CmdSetStatus.Click
        Dim ListAllegroIDs As New List(Of String)
        Dim orderuuid As String
        Dim FehlerMeldung As String
        Dim ErgebnisFromFunc As String = ""
        Dim Anzahl As Integer = 0
        Dim MyOrderID As String = ""
        Dim StatusNeuID As String = ""
        Dim NeuerStatus As String

        If LBoxStatus.SelectedItem Is Nothing Then
            MessageBox.Show("Kein Status ausgewählt.")
            Exit Sub
        End If

        'Feststellen welcher Eintrag markiert ist
        NeuerStatus = LBoxStatus.SelectedItem.ToString
        ' Strips the marker the option handlers add, so the text equals the Vorgangstatus column
        ' again: 'X - FINAL' becomes 'X'.
        NeuerStatus = NeuerStatus.Replace(" - FINAL", "")
        ' Single quotes are doubled for the SQL string literal, so a name such as O'Neil matches
        ' as stored; NeuerStatus keeps the original text for messages.
        Dim NeuerStatusSQL As String = NeuerStatus.Replace("'", "''")

        'Anzeige auf Sanduhr setzen
        Cursor.Current = Cursors.WaitCursor

        'Die Vorgang-StatusID besorgen
        If RadBestellstatus.Checked = True Then
            ' Both lookups match the displayed name within the active area, and only one of the
            ' three blocks runs because only one option is checked. Whatever text comes back is
            ' later matched against the case labels, and any value not listed there ends in Case
            ' Else.
            MyOrderID = FBGetOneStringValue("Select technical_name from Vorgangstatus where Vorgangstatus.Vorgangstatus='" & NeuerStatusSQL & "' and Vorgangstatus.Bereich='BESTELL';", "FEHLERFEHLERFEHLER", Nothing)
            StatusNeuID = FBGetOneStringValue("Select statusid from Vorgangstatus where Vorgangstatus.Vorgangstatus='" & NeuerStatusSQL & "' and Vorgangstatus.Bereich='BESTELL';", "FEHLERFEHLERFEHLER", Nothing)
        End If

        If RadBezahlstatus.Checked = True Then
            MyOrderID = FBGetOneStringValue("Select technical_name from Vorgangstatus where Vorgangstatus.Vorgangstatus='" & NeuerStatusSQL & "' and Vorgangstatus.Bereich='BEZAHL';", "FEHLERFEHLERFEHLER", Nothing)
            StatusNeuID = FBGetOneStringValue("Select statusid from Vorgangstatus where Vorgangstatus.Vorgangstatus='" & NeuerStatusSQL & "' and Vorgangstatus.Bereich='BEZAHL';", "FEHLERFEHLERFEHLER", Nothing)
        End If

        If RadLieferstatus.Checked = True Then
            MyOrderID = FBGetOneStringValue("Select technical_name from Vorgangstatus where Vorgangstatus.Vorgangstatus='" & NeuerStatusSQL & "' and Vorgangstatus.Bereich='LIEFER';", "FEHLERFEHLERFEHLER", Nothing)
            StatusNeuID = FBGetOneStringValue("Select statusid from Vorgangstatus where Vorgangstatus.Vorgangstatus='" & NeuerStatusSQL & "' and Vorgangstatus.Bereich='LIEFER';", "FEHLERFEHLERFEHLER", Nothing)
        End If

        ' Lower-cased and trimmed so the Select Case labels, all in lower case, match however the
        ' value is stored.
        MyOrderID = MyOrderID.ToLower.Trim
        StatusNeuID = StatusNeuID.Trim.ToLower

        ' Empty results stop before any order is touched.
        If MyOrderID = "" Then
            MessageBox.Show("Der technische Name des neuen Status kann nicht ermittelt werden.")
            Cursor.Current = Cursors.Default
            Exit Sub
        End If

        If StatusNeuID = "" Then
            MessageBox.Show("Die Ziel-Status-ID kann nicht ermittelt werden.")
            Cursor.Current = Cursors.Default
            Exit Sub
        End If

        'Alle markierten Bestellungen in die Liste mit aufnehmen
        Dim MarkierteZeilen As List(Of Integer) = DGVOrder.Rows.SelectedIndicies

        ListAllegroIDs.Clear()

        For Each MZ As Integer In MarkierteZeilen
            ' Cell 0 is the ID column, hex(order.id), which the status call receives unchanged;
            ' only the log lines lower-case it.
            ListAllegroIDs.Add(StringNOTDBNull(DGVOrder.Rows(MZ).Cells(0).Text, ""))
        Next

        'Sicherheit
        If ListAllegroIDs.Count = 0 Then
            MessageBox.Show("Keine Zeile markiert.")
            Cursor.Current = Cursors.Default
            Exit Sub
        End If

        PBarFortschritt.Visible = True
        PBarFortschritt.Minimum = 0
        ' Maximum is one more than the number of orders and the value rises once per success, so
        ' the bar ends one step short of full. With 3 orders the maximum is 4 and the final value
        ' is 3.
        PBarFortschritt.Maximum = ListAllegroIDs.Count + 1

        'Schleife für alle markierten Bestellungen
        For Each orderuuid In ListAllegroIDs
            'Bestellstatus ändern
            If RadBestellstatus.Checked = True Then
                ' technical_name is the same for every order, so an unknown value ends the loop at
                ' the first order through Case Else. Exit For inside Select Case leaves the For
                ' Each loop, not just the Select.
                Select Case MyOrderID
                    Case "cancelled"
                        MDLAllgemein.Protokoll.WriteEntry("Der Bestellstatus für die OrderID: " & orderuuid.ToLower & " wird auf cancelled geändert.", 999)
                        ' StatusNeuID is the target's statusid from Vorgangstatus, and every call
                        ' in this method passes True as the last argument.
                        ErgebnisFromFunc = MdlShopware6Rest_Status.Shopware6_Set_Status(orderuuid, MdlShopware6Rest_Status.Shopstatus.BESTELL_abgebrochen, StatusNeuID, True)
                    Case "completed"
                        MDLAllgemein.Protokoll.WriteEntry("Der Bestellstatus für die OrderID: " & orderuuid.ToLower & " wird auf completed geändert.", 999)
                        ErgebnisFromFunc = MdlShopware6Rest_Status.Shopware6_Set_Status(orderuuid, MdlShopware6Rest_Status.Shopstatus.BESTELL_abgeschlossen, StatusNeuID, True)
                    Case "in_progress"
                        MDLAllgemein.Protokoll.WriteEntry("Der Bestellstatus für die OrderID: " & orderuuid.ToLower & " wird auf in_progress geändert.", 999)
                        ErgebnisFromFunc = MdlShopware6Rest_Status.Shopware6_Set_Status(orderuuid, MdlShopware6Rest_Status.Shopstatus.BESTELL_in_Bearbeitung, StatusNeuID, True)
                    Case "open"
                        MDLAllgemein.Protokoll.WriteEntry("Der Bestellstatus für die OrderID: " & orderuuid.ToLower & " wird auf open geändert.", 999)
                        ErgebnisFromFunc = MdlShopware6Rest_Status.Shopware6_Set_Status(orderuuid, MdlShopware6Rest_Status.Shopstatus.BESTELL_wieder_offen, StatusNeuID, True)
                    Case Else
                        FehlerMeldung = "Bestellstatus setzen: Es gab einen Fehler den 'technical_name': " & MyOrderID & " für Zielstatus: " & NeuerStatus & " zu erkennen - bitte lesen Sie die Status In den Vorgang - Statuseinstellungen neu ein!"
                        MDLAllgemein.Protokoll.WriteEntry(FehlerMeldung & " OrderID: " & orderuuid, 999)
                        MessageBox.Show(FehlerMeldung)
                        Exit For
                End Select
            End If

            'Zahlstatus ändern
            If RadBezahlstatus.Checked = True Then
                ' The payment area accepts eleven technical names, each mapped to its own
                ' Shopstatus value.
                Select Case MyOrderID
                    Case "cancelled"
                        MDLAllgemein.Protokoll.WriteEntry("Der Bezahlstatus für die OrderID: " & orderuuid.ToLower & " wird auf cancelled geändert.", 999)
                        ErgebnisFromFunc = MdlShopware6Rest_Status.Shopware6_Set_Status(orderuuid, MdlShopware6Rest_Status.Shopstatus.BEZAHL_abgebrochen, StatusNeuID, True)
                    Case "authorized"
                        MDLAllgemein.Protokoll.WriteEntry("Der Bezahlstatus für die OrderID: " & orderuuid.ToLower & " wird auf authorized geändert.", 999)
                        ErgebnisFromFunc = MdlShopware6Rest_Status.Shopware6_Set_Status(orderuuid, MdlShopware6Rest_Status.Shopstatus.BEZAHL_autorisiert, StatusNeuID, True)
                    Case "paid"
                        MDLAllgemein.Protokoll.WriteEntry("Der Bezahlstatus für die OrderID: " & orderuuid.ToLower & " wird auf paid geändert.", 999)
                        ErgebnisFromFunc = MdlShopware6Rest_Status.Shopware6_Set_Status(orderuuid, MdlShopware6Rest_Status.Shopstatus.BEZAHL_bezahlt, StatusNeuID, True)
                    Case "reminded"
                        MDLAllgemein.Protokoll.WriteEntry("Der Bezahlstatus für die OrderID: " & orderuuid.ToLower & " wird auf reminded geändert.", 999)
                        ErgebnisFromFunc = MdlShopware6Rest_Status.Shopware6_Set_Status(orderuuid, MdlShopware6Rest_Status.Shopstatus.BEZAHL_erinnert, StatusNeuID, True)
                    Case "refunded"
                        MDLAllgemein.Protokoll.WriteEntry("Der Bezahlstatus für die OrderID: " & orderuuid.ToLower & " wird auf refunded geändert.", 999)
                        ErgebnisFromFunc = MdlShopware6Rest_Status.Shopware6_Set_Status(orderuuid, MdlShopware6Rest_Status.Shopstatus.BEZAHL_erstattet, StatusNeuID, True)
                    Case "failed"
                        MDLAllgemein.Protokoll.WriteEntry("Der Bezahlstatus für die OrderID: " & orderuuid.ToLower & " wird auf failed geändert.", 999)
                        ErgebnisFromFunc = MdlShopware6Rest_Status.Shopware6_Set_Status(orderuuid, MdlShopware6Rest_Status.Shopstatus.BEZAHL_fehlgeschlagen, StatusNeuID, True)
                    Case "in_progress"
                        MDLAllgemein.Protokoll.WriteEntry("Der Bezahlstatus für die OrderID: " & orderuuid.ToLower & " wird auf in_progress geändert.", 999)
                        ErgebnisFromFunc = MdlShopware6Rest_Status.Shopware6_Set_Status(orderuuid, MdlShopware6Rest_Status.Shopstatus.BEZAHL_in_Bearbeitung, StatusNeuID, True)
                    Case "open"
                        MDLAllgemein.Protokoll.WriteEntry("Der Bezahlstatus für die OrderID: " & orderuuid.ToLower & " wird auf open geändert.", 999)
                        ErgebnisFromFunc = MdlShopware6Rest_Status.Shopware6_Set_Status(orderuuid, MdlShopware6Rest_Status.Shopstatus.BEZAHL_offen, StatusNeuID, True)
                    Case "chargeback"
                        MDLAllgemein.Protokoll.WriteEntry("Der Bezahlstatus für die OrderID: " & orderuuid.ToLower & " wird auf chargeback geändert.", 999)
                        ErgebnisFromFunc = MdlShopware6Rest_Status.Shopware6_Set_Status(orderuuid, MdlShopware6Rest_Status.Shopstatus.BEZAHL_Rückbuchung, StatusNeuID, True)
                    Case "paid_partially"
                        MDLAllgemein.Protokoll.WriteEntry("Der Bezahlstatus für die OrderID: " & orderuuid.ToLower & " wird auf paid_partially geändert.", 999)
                        ErgebnisFromFunc = MdlShopware6Rest_Status.Shopware6_Set_Status(orderuuid, MdlShopware6Rest_Status.Shopstatus.BEZAHL_teilweise_bezahlt, StatusNeuID, True)
                    Case "refunded_partially"
                        MDLAllgemein.Protokoll.WriteEntry("Der Bezahlstatus für die OrderID: " & orderuuid.ToLower & " wird auf refunded_partially geändert.", 999)
                        ErgebnisFromFunc = MdlShopware6Rest_Status.Shopware6_Set_Status(orderuuid, MdlShopware6Rest_Status.Shopstatus.BEZAHL_teilweise_erstattet, StatusNeuID, True)
                    Case Else
                        FehlerMeldung = "Bezahlstatus setzen: Es gab einen Fehler den 'technical_name' " & MyOrderID & "  für Zielstatus: " & NeuerStatus & " zu erkennen - bitte lesen Sie die Status in den Vorgang - Statuseinstellungen neu ein!"
                        MDLAllgemein.Protokoll.WriteEntry(FehlerMeldung & " OrderID: " & orderuuid, 999)
                        MessageBox.Show(FehlerMeldung)
                        Exit For
                End Select
            End If

            'Lieferstatus ändern
            If RadLieferstatus.Checked = True Then
                ' The delivery area accepts six technical names.
                Select Case MyOrderID
                    Case "returned"
                        MDLAllgemein.Protokoll.WriteEntry("Der Lieferstatus für die OrderID: " & orderuuid.ToLower & " wird auf returned geändert.", 999)
                        ErgebnisFromFunc = MdlShopware6Rest_Status.Shopware6_Set_Status(orderuuid, MdlShopware6Rest_Status.Shopstatus.LIEFER_retour, StatusNeuID, True)
                    Case "open"
                        MDLAllgemein.Protokoll.WriteEntry("Der Lieferstatus für die OrderID: " & orderuuid.ToLower & " wird auf open geändert.", 999)
                        ErgebnisFromFunc = MdlShopware6Rest_Status.Shopware6_Set_Status(orderuuid, MdlShopware6Rest_Status.Shopstatus.LIEFER_offen, StatusNeuID, True)
                    Case "returned_partially"
                        MDLAllgemein.Protokoll.WriteEntry("Der Lieferstatus für die OrderID: " & orderuuid.ToLower & " wird auf returned_partially geändert.", 999)
                        ErgebnisFromFunc = MdlShopware6Rest_Status.Shopware6_Set_Status(orderuuid, MdlShopware6Rest_Status.Shopstatus.LIEFER_teilretour, StatusNeuID, True)
                    Case "shipped_partially"
                        MDLAllgemein.Protokoll.WriteEntry("Der Lieferstatus für die OrderID: " & orderuuid.ToLower & " wird auf shipped_partially geändert.", 999)
                        ErgebnisFromFunc = MdlShopware6Rest_Status.Shopware6_Set_Status(orderuuid, MdlShopware6Rest_Status.Shopstatus.LIEFER_teilweise_versandt, StatusNeuID, True)
                    Case "shipped"
                        MDLAllgemein.Protokoll.WriteEntry("Der Lieferstatus für die OrderID: " & orderuuid.ToLower & " wird auf shipped geändert.", 999)
                        ErgebnisFromFunc = MdlShopware6Rest_Status.Shopware6_Set_Status(orderuuid, MdlShopware6Rest_Status.Shopstatus.LIEFER_versandt, StatusNeuID, True)
                    Case "cancelled"
                        MDLAllgemein.Protokoll.WriteEntry("Der Lieferstatus für die OrderID: " & orderuuid.ToLower & " wird auf cancelled geändert.", 999)
                        ErgebnisFromFunc = MdlShopware6Rest_Status.Shopware6_Set_Status(orderuuid, MdlShopware6Rest_Status.Shopstatus.LIEFER_abgebrochen, StatusNeuID, True)
                    Case Else
                        FehlerMeldung = "Lieferstatus setzen: Es gab einen Fehler den 'technical_name' " & MyOrderID & " für Zielstatus: " & NeuerStatus & " zu erkennen - bitte lesen Sie die Status in den Vorgang - Statuseinstellungen neu ein!"
                        MessageBox.Show(FehlerMeldung)
                        Exit For
                End Select
            End If

            ' ErgebnisFromFunc is not reset between orders, but any non-empty value leaves the
            ' loop, so each check sees only the current call's result. After a Case Else exit this
            ' test never runs.
            If ErgebnisFromFunc <> "" Then
                MDLAllgemein.Meldung = "Es gab ein Problem beim Versuch den Status zu ändern. (Siehe Protokoll)" & vbCrLf & ErgebnisFromFunc & vbCrLf & "Hier wird abgebrochen..."
                MessageBox.Show(MDLAllgemein.Meldung)
                Exit For
            Else
                Anzahl = Anzahl + 1
                PBarFortschritt.Value = Anzahl
            End If
        Next

        PBarFortschritt.Visible = False

        ' Reloads only when at least one order changed, using the same non-final set, so orders
        ' moved into a final status drop out of the grid. If the first order already failed, the
        ' grid stays as it was.
        If Anzahl > 0 Then
            If RadBestellstatus.Checked = True Then DGV_Darstellen("BESTELL", NichtFinalIDList)
            If RadBezahlstatus.Checked = True Then DGV_Darstellen("BEZAHL", NichtFinalIDList)
            If RadLieferstatus.Checked = True Then DGV_Darstellen("LIEFER", NichtFinalIDList)
        End If

        'Anzeige auf Normal setzen
        Cursor.Current = Cursors.Default
    End Sub

    ''' <summary>
    ''' Reloads the grid for the checked area with the existing non-final set, without rebuilding
    ''' the status list. The skip offset comes from NudSkipLimiter, while DGV_Darstellen resets the
    ''' page size.
    ''' </summary>
    Private Sub CmdDatenErneutHolen_Click(sender As Object, e As EventArgs) Handles CmdDatenErneutHolen.Click

        If RadBestellstatus.Checked = True Then DGV_Darstellen("BESTELL", NichtFinalIDList)
        If RadBezahlstatus.Checked = True Then DGV_Darstellen("BEZAHL", NichtFinalIDList)
        If RadLieferstatus.Checked = True Then DGV_Darstellen("LIEFER", NichtFinalIDList)

    End Sub

    ''' <summary>
    ''' One of three places that load HauptspracheID on demand.
    ''' </summary>
    Private Sub FrmEinstReorgStatus_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        If HauptspracheID = "" Then
            HauptspracheID = FBGetProgrammParameter("HauptspracheID", mdlFBDatenbank.FBProgramParameterType.STRING, "APPPARAMETER", Nothing).ToString
        End If

    End Sub
End Class
