' Lets the user inspect and correct CS_SC6, a MySQL table that records which shop order line items
' (swtable 'orderlineitem') or whole orders (swtable 'sonderartnr_order') have already been taken
' over, with EinstFormName choosing which of the two the form works on. Two radio buttons switch
' between records that have no CS_SC6 entry yet and entries that already exist. Each view counts
' its rows, sets the paging controls, writes its SELECT into TxtSQLBefehl and clicks CmdSQLBefehl,
' which fills the dataset table "Korrektur" and binds it through DGVDarstellen. CmdKorrektur
' passes the first cell of the selected rows to PosAlsAbgeholtMarkieren (insert marker rows) or
' PosEinbuchen (delete entries), then reloads the same view.
Imports PureComponents.EntrySet.Lists
Imports BpNT

Public Class FrmEinstReorgCS_SC6Korrektur

    ''' <summary>
    ''' Fills the mode-specific texts, then sets up the layout. Checking RadButton_AlleNeuen comes
    ''' last: when this changes its check state, its CheckedChanged handler loads the first data
    ''' set, so every control touched above is already in place when that query is built.
    ''' </summary>
    Private Sub FrmEinstReorgCS_SC6Korrektur_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        Select Case EinstFormName
            Case EinstFormluarAufrufName.POSKORREKTUR
                CmdKorrektur.Text = "Positionen als eingelesen markieren"
                lblHeadline.Text = "Positionen korrigieren"
                RadButton_AlleNeuen.Text = "zeige alle Positionen, die noch einzulesen sind"
                RadButton_Archiv.Text = "zeige alle Positionen, die bereits eingelesen sind"
                Meldung = "Hier können Sie einsehen, welche Vorganspositionen noch einzulesen sind, bzw. welche bereits eingelesen wurden." & vbCrLf
                Meldung = Meldung & "Die Zeilen können markiert - und dann als 'abgeholt' bzw. 'zur erneuten Abholung' markiert werden. Als Zahlstatus wird nur der erste erkannte Zahlstatus angezeigt. Wurde der Zahlstatus geändert stimmt die Anzeige evtl. nicht."
                Protokoll.WriteEntry("Positionskorrektur wurde aufgerufen", 999)
            Case EinstFormluarAufrufName.SONDERARTNRKORREKTUR
                lblHeadline.Text = "Sonderartikelnummern korrigieren"
                CmdKorrektur.Text = "SonderArtNr als eingelesen markieren"
                RadButton_Archiv.Text = "Vorgänge, deren SonderArtNr bereits eingelesen sind"
                RadButton_AlleNeuen.Text = "Vorgänge, deren SondArtNr noch einzulesen sind"
                Meldung = "Hier können Sie einsehen, welche Sonderartikelnummern noch einzulesen sind, bzw. welche bereits eingelesen wurden." & vbCrLf
                Meldung = Meldung & "Bei markierten Vorgängen werden die Sonderartikelnummern entweder nochmals hinzufügt - oder aber als bereits hinzugefügt markiert."
                Protokoll.WriteEntry("Sonderartikelnummerkorrektur wurde aufgerufen", 999)
        End Select
        ' The context menu entry copies the button caption, because CMS_Korrektur_Click only
        ' forwards to CmdKorrektur, and both must show the same action.
        CMS_Korrektur.Text = CmdKorrektur.Text
        LblHinweis.Text = Meldung
        PanelUnten.Height = 95
        PanelRechts.Width = 0
        ' The bulk "mark everything before a date" controls stay hidden until
        ' RadButton_Neu_geklickt has built a query, because only the "new" queries return the ID
        ' and Bestellzeit columns that CmdAlleAusbuchenVor_Click needs.
        CmdAlleAusbuchenVor.Visible = False
        DTP_VorDatum.Visible = False
        ' This is only a starting value; each load sets NudLimit's Maximum and Value again from
        ' the row count.
        NudLimit.Text = "10000"
        RadButton_AlleNeuen.Checked = True
    End Sub

    Private Sub DGVKorrekturen_ColumnBound(sender As Object, e As LightGrid.ColumnBoundEventArgs) Handles DGVKorrekturen.ColumnBound
    End Sub

    Private Sub DGVKorrekturen_MouseWheel(sender As Object, e As MouseEventArgs) Handles DGVKorrekturen.MouseWheel
        ' The grid is repainted only when the scroll helper returns a non-negative value.
        If PureLightGridMouseScroll(e, DGVKorrekturen) >= 0 Then
            DGVKorrekturen.Invalidate()
        End If
    End Sub

    Private Sub RadButton_AlleNeuen_CheckedChanged(sender As Object, e As EventArgs) Handles RadButton_AlleNeuen.CheckedChanged
        ' Switching radio buttons raises CheckedChanged on both of them; the Checked test makes
        ' sure only the newly selected view loads, and only once.
        If RadButton_AlleNeuen.Checked Then RadButton_Neu_geklickt()
    End Sub

    ''' <summary>
    ''' Loads the records that have no CS_SC6 entry yet: it counts them, sizes the paging controls,
    ''' builds a SELECT whose first column ID is the lowercase hex of the binary shop id, and runs
    ''' it through CmdSQLBefehl. That ID later becomes swid in PosAlsAbgeholtMarkieren, so marked
    ''' rows fall out of this view on reload.
    ''' </summary>
    Sub RadButton_Neu_geklickt()

        CmdAlleAusbuchenVor.Visible = False
        DTP_VorDatum.Visible = False

        Dim SQLBefehlNeu As New Text.StringBuilder
        Dim sSQL As String = ""
        Dim i As Integer

        ' The main language id is read once and cached. It is used as a hex string inside UNHEX()
        ' when joining payment method names.
        If HauptspracheID = "" Then
            HauptspracheID = FBGetProgrammParameter("HauptspracheID", FBProgramParameterType.STRING, "APPPARAMETER", Nothing).ToString
        End If

        ' The old binding is dropped first, so the grid is empty if the method exits early on a
        ' zero count.
        DGVKorrekturen.DataSource = Nothing
        DGVKorrekturen.Rows.Clear()

        'zunächst die Anzahl der Daten ermitteln:
        Select Case EinstFormName
            Case EinstFormluarAufrufName.POSKORREKTUR
                CmdKorrektur.Text = "Bestellposition als eingelesen markieren"
                Protokoll.WriteEntry("Bestellposition als eingelesen markieren", 10)

                ' Counts the line items that have no CS_SC6 row of type 'orderlineitem'. The
                ' correlated subquery matches swid against hex(id) of each line item.
                sSQL = "select count(*) as anz  "
                sSQL = sSQL & " FROM `order_line_item` "
                sSQL = sSQL & " WHERE `order_line_item`.`id` "
                sSQL = sSQL & " Not IN (SELECT unhex(`CS_SC6`.`swid`) FROM `CS_SC6` "
                sSQL = sSQL & " WHERE"
                sSQL = sSQL & " `CS_SC6`.`swtable` = 'orderlineitem' AND "
                sSQL = sSQL & "`CS_SC6`.`swid` = hex(`order_line_item`.`id`));"
                Protokoll.WriteEntry("Anzahl holen: " & sSQL, 10)
                i = MySQLGetRecordcount("CS_SC6", sSQL)
            Case EinstFormluarAufrufName.SONDERARTNRKORREKTUR
                CmdKorrektur.Text = "SonderArtNr als eingelesen markieren"
                Protokoll.WriteEntry("SonderArtNr als eingelesen markieren", 10)

                sSQL = "SELECT"
                sSQL = sSQL & " count(*) as anz"
                sSQL = sSQL & " FROM"
                sSQL = sSQL & " `order`"
                sSQL = sSQL & " WHERE"
                sSQL = sSQL & " `order`.`id` Not IN (SELECT unhex(`CS_SC6`.`swid`) FROM `CS_SC6` WHERE `CS_SC6`.`swtable` = 'sonderartnr_order' AND `CS_SC6`.`swid` = hex(`order`.`id`))"
                Protokoll.WriteEntry("Anzahl holen: " & sSQL, 10)
                i = MySQLGetRecordcount("CS_SC6", sSQL)
        End Select
        CMS_Korrektur.Text = CmdKorrektur.Text
        ' With nothing left to load, the hint label covers the empty grid and no SELECT is built.
        ' The bulk date controls remain hidden because they are made visible only further down.
        If i = 0 Then
            LBLBenutzerhinweis.Text = "Keine Zeile gefunden, die noch einzulesen wäre."
            LBLBenutzerhinweis.Visible = True
            LBLBenutzerhinweis.BringToFront()
            Me.Refresh()
            Exit Sub
        End If

        LBLBenutzerhinweis.Visible = False
        ' The skip offset may go up to the total count. The page size is sized like this: 500 rows
        ' gives Maximum 500 and Value 500, so everything is shown; 5000 rows gives Maximum 5000
        ' and Value 1000; 25000 rows gives Maximum 10000 and Value 1000. Maximum is always set
        ' before Value, so the value never exceeds it.
        NudSkipLimiter.Maximum = i
        If i > 1000 Then
            If i < 10000 Then
                NudLimit.Maximum = i
            Else
                NudLimit.Maximum = 10000
            End If
            NudLimit.Value = 1000
        Else
            NudLimit.Maximum = i
            NudLimit.Value = i
        End If

        'alle Positionen holen, die noch nicht ausgebucht wurden:

        Select Case EinstFormName
            Case EinstFormluarAufrufName.POSKORREKTUR
                SQLBefehlNeu.Clear
                SQLBefehlNeu.Append("SELECT ")
                SQLBefehlNeu.AppendLine(" LOWER(HEX(oli.`id`)) AS `ID`,")
                SQLBefehlNeu.AppendLine(" oli.`label` AS `Positionstext`,")
                SQLBefehlNeu.AppendLine(" p.`product_number` AS `Artikelnummer`,")
                SQLBefehlNeu.AppendLine(" o.`order_number` AS `Bestellnummer`,")
                SQLBefehlNeu.AppendLine(" DATE_FORMAT(o.`order_date_time`, '%Y/%m/%d %H:%i:%S') AS `Bestellzeit`,")
                SQLBefehlNeu.AppendLine(" sms.`technical_name` AS `Bestellstatus`,")
                SQLBefehlNeu.AppendLine(" pmt.`name` AS `Zahlungsart`")
                SQLBefehlNeu.AppendLine(" FROM `order_line_item` oli")
                SQLBefehlNeu.AppendLine(" LEFT JOIN `order` o ON (oli.`order_id` = o.`id`)")
                SQLBefehlNeu.AppendLine(" LEFT JOIN `product` p ON (oli.`product_id` = p.`id`)")
                SQLBefehlNeu.AppendLine(" LEFT JOIN `state_machine_state` sms ON (o.`state_id` = sms.`id`)")
                ' When the field list contains order.primary_order_transaction_id, payment is
                ' joined through that single primary transaction (id plus version). Otherwise
                ' every transaction of the order matches, and GROUP BY oli.id below reduces the
                ' result to one row per line item. This is why the help text warns that only the
                ' first payment status found is shown.
                If Das_Shopware_Feld_Ist_Vorhanden.Contains("order.primary_order_transaction_id") Then
                    SQLBefehlNeu.AppendLine(" LEFT JOIN `order_transaction` ot ON (o.`primary_order_transaction_id` = ot.`id` AND o.`primary_order_transaction_version_id` = ot.`version_id`)")
                Else
                    SQLBefehlNeu.AppendLine(" LEFT JOIN `order_transaction` ot ON (o.`id` = ot.`order_id`)")
                End If
                SQLBefehlNeu.AppendLine(" LEFT JOIN `payment_method_translation` pmt ")
                SQLBefehlNeu.AppendLine(" ON (ot.`payment_method_id` = pmt.`payment_method_id` ")
                ' The language id goes through SqlText because it sits inside a quoted literal.
                ' AppendLine after AppendFormat ends the line like the other fragments.
                SQLBefehlNeu.AppendFormat(" AND pmt.`language_id` = UNHEX('{0}'))", SqlText(HauptspracheID)).AppendLine()
                ' Leaves out every line item whose lowercase hex id is already stored as swid of
                ' an 'orderlineitem' row. This is the same format that PosAlsAbgeholtMarkieren
                ' writes.
                SQLBefehlNeu.AppendLine(" WHERE NOT EXISTS (")
                SQLBefehlNeu.AppendLine(" SELECT 1 ")
                SQLBefehlNeu.AppendLine(" FROM `CS_SC6` cs ")
                SQLBefehlNeu.AppendLine(" WHERE cs.`swtable` = 'orderlineitem' ")
                SQLBefehlNeu.AppendLine("  AND cs.`swid` = LOWER(HEX(oli.`id`))")
                SQLBefehlNeu.AppendLine(")")
                SQLBefehlNeu.AppendLine(" GROUP BY oli.`id`")
                SQLBefehlNeu.AppendLine(" ORDER BY o.`order_date_time` DESC")
                ' MySQL LIMIT offset,count. With skip 0 and limit 1000 this gives "LIMIT 0,
                ' 1000;", which returns the 1000 newest line items because the rows are ordered by
                ' order time descending.
                SQLBefehlNeu.AppendFormat(" LIMIT {0}, {1};", Convert.ToInt32(NudSkipLimiter.Value), Convert.ToInt32(NudLimit.Value)).AppendLine()
                sSQL = SQLBefehlNeu.ToString
            Case EinstFormluarAufrufName.SONDERARTNRKORREKTUR
                SQLBefehlNeu.Clear
                SQLBefehlNeu.AppendLine("SELECT ")
                SQLBefehlNeu.AppendLine(" LOWER(HEX(o.`id`)) AS `ID`,")
                SQLBefehlNeu.AppendLine(" o.`order_number` AS `Bestellnummer`,")
                ' Bestellzeit is returned as 'yyyy/MM/dd HH:mm:ss' text. CmdAlleAusbuchenVor_Click
                ' converts it back with CDate to compare it with the date picker.
                SQLBefehlNeu.AppendLine(" DATE_FORMAT(o.`order_date_time`, '%Y/%m/%d %H:%i:%S') AS `Bestellzeit`")
                SQLBefehlNeu.AppendLine(" FROM `order` o")
                SQLBefehlNeu.AppendLine(" WHERE NOT EXISTS (")
                SQLBefehlNeu.AppendLine(" SELECT 1 ")
                SQLBefehlNeu.AppendLine(" FROM `CS_SC6` cs ")
                SQLBefehlNeu.AppendLine(" WHERE cs.`swtable` = 'sonderartnr_order' ")
                SQLBefehlNeu.AppendLine("  AND cs.`swid` = LOWER(HEX(o.`id`))")
                SQLBefehlNeu.AppendLine(")")
                ' One row per order. The ID column again holds the lowercase hex of the order id,
                ' so it matches the swid format used by the NOT EXISTS filter above.
                SQLBefehlNeu.AppendLine(" GROUP BY o.`id`")
                SQLBefehlNeu.AppendLine(" ORDER BY o.`order_date_time` DESC")
                SQLBefehlNeu.AppendFormat(" LIMIT {0}, {1};", Convert.ToInt32(NudSkipLimiter.Value), Convert.ToInt32(NudLimit.Value))
                sSQL = SQLBefehlNeu.ToString
        End Select
        Protokoll.WriteEntry("Korrekturformular: " & vbCrLf & sSQL, 10)

        ' The bulk controls are shown only here, after a "new" query has been built, because they
        ' rely on its ID and Bestellzeit columns.
        CmdAlleAusbuchenVor.Visible = True
        DTP_VorDatum.Visible = True

        ' The SQL is passed through the text box because CmdSQLBefehl_Click reads
        ' TxtSQLBefehl.Text. PerformClick runs that handler right away, before this method
        ' returns.
        TxtSQLBefehl.Text = sSQL
        CmdSQLBefehl.PerformClick()

    End Sub

    Private Sub RadButton_Archiv_CheckedChanged(sender As Object, e As EventArgs) Handles RadButton_Archiv.CheckedChanged
        ' Same guard as for RadButton_AlleNeuen: only the button that becomes checked triggers a
        ' load.
        If RadButton_Archiv.Checked Then RadButton_Archiv_Geklickt()
    End Sub

    ''' <summary>
    ''' Loads the existing CS_SC6 entries of the current mode. Its first column is csid rather than
    ''' a shop id, so CmdKorrektur_Click passes csids to PosEinbuchen in this view. The bulk date
    ''' controls are hidden because this result has no ID column.
    ''' </summary>
    Sub RadButton_Archiv_Geklickt()
        Dim sSQL As String = ""
        Dim i As Integer
        Dim SQLBefehlNeu As New Text.StringBuilder

        CmdAlleAusbuchenVor.Visible = False
        DTP_VorDatum.Visible = False

        DGVKorrekturen.DataSource = Nothing
        DGVKorrekturen.Rows.Clear()

        'Anzahl benötigter Daten holen:
        Select Case EinstFormName
            Case EinstFormluarAufrufName.POSKORREKTUR
                CmdKorrektur.Text = "Bestellposition erneut einlesen"
                Protokoll.WriteEntry("Bestellposition erneut einlesen", 10)
                ' Counts the CS_SC6 rows of this type directly. Entries are listed even if the
                ' joined shop record no longer exists.
                i = MySQLGetRecordcount("CS_SC6", "SELECT COUNT(*) AS ANZ FROM `CS_SC6` WHERE `CS_SC6`.`swtable` = 'orderlineitem';")
            Case EinstFormluarAufrufName.SONDERARTNRKORREKTUR
                CmdKorrektur.Text = "SonderArtNr erneut einlesen"
                Protokoll.WriteEntry("SonderArtNr erneut einlesen", 10)
                i = MySQLGetRecordcount("CS_SC6", "SELECT COUNT(*) AS ANZ FROM `CS_SC6` WHERE `CS_SC6`.`swtable` = 'sonderartnr_order';")
        End Select
        CMS_Korrektur.Text = CmdKorrektur.Text

        ' With no entries the grid stays cleared and only the hint label is shown.
        If i = 0 Then
            LBLBenutzerhinweis.Text = "Keine Zeilen gefunden, die bereits eingelesen sind."
            LBLBenutzerhinweis.Visible = True
            LBLBenutzerhinweis.BringToFront()
            Exit Sub
        End If

        LBLBenutzerhinweis.Visible = False
        ' Same paging rules as in RadButton_Neu_geklickt: the offset goes up to the count, and the
        ' page size is at most 10000 with a default of 1000 above 1000 rows.
        NudSkipLimiter.Maximum = i
        If i > 1000 Then
            If i < 10000 Then
                NudLimit.Maximum = i
            Else
                NudLimit.Maximum = 10000
            End If
            NudLimit.Value = 1000
        Else
            NudLimit.Maximum = i
            NudLimit.Value = i
        End If

        Select Case EinstFormName
            ' The query starts from CS_SC6 and uses outer joins, so an entry whose line item,
            ' order or product is gone still appears with empty shop columns. GROUP BY csid keeps
            ' exactly one row per entry.
            Case EinstFormluarAufrufName.POSKORREKTUR
                With SQLBefehlNeu
                    .Clear()
                    .AppendLine("Select ")
                    .AppendLine(" `CS_SC6`.`csid`,")
                    .AppendLine(" `order`.`order_number` AS `Bestellnummer`,")
                    .AppendLine(" `product`.`product_number` AS `Artikelnummer`,")
                    .AppendLine(" `order_line_item`.`label` AS `Positionstext`,")
                    ' Eingelesen_am is the time the CS_SC6 row was created. For rows written by
                    ' PosAlsAbgeholtMarkieren this is the moment of the manual marking.
                    .AppendLine(" date_format(`CS_SC6`.`created_at`,'%Y/%m/%d %H:%i:%S') AS `Eingelesen_am`,")
                    .AppendLine(" date_format(`order`.`order_date_time`,'%Y/%m/%d %H:%i:%S')  AS `Bestellzeit`,")
                    .AppendLine(" `CS_SC6`.`reference` AS `Beleg`")
                    .AppendLine(" FROM")
                    .AppendLine(" `CS_SC6`")
                    .AppendLine(" Left OUTER JOIN `order_line_item` ON (`order_line_item`.`id` = unhex(`CS_SC6`.`swid`))")
                    .AppendLine(" Left OUTER JOIN `order` ON (`order_line_item`.`order_id` = `order`.`id`)")
                    .AppendLine(" Left OUTER JOIN `product` ON (`order_line_item`.`product_id` = `product`.`id`)")
                    .AppendLine(" WHERE")
                    .AppendLine(" `CS_SC6`.`swtable` = 'orderlineitem'")
                    .AppendLine(" GROUP BY  `CS_SC6`.`csid`")
                    .AppendLine(" order by Bestellzeit DESC")
                    ' The decimal values of the NumericUpDown controls are whole numbers, so this
                    ' gives text such as "limit 0,1000;".
                    .AppendLine(" limit " & NudSkipLimiter.Value.ToString & "," & NudLimit.Value.ToString & ";")
                End With

            Case EinstFormluarAufrufName.SONDERARTNRKORREKTUR
                With SQLBefehlNeu
                    .Clear()
                    ' Append adds no line breaks here, so every fragment starts with a space to
                    ' keep the SQL tokens apart.
                    .Append("Select")
                    .Append(" `CS_SC6`.`csid`,")
                    .Append(" `order`.`order_number` AS `Bestellnummer`,")
                    .Append(" date_format(`CS_SC6`.`created_at`,'%Y/%m/%d %H:%i:%S') AS `Eingelesen_am`,")
                    .Append(" date_format(`order`.`order_date_time`,'%Y/%m/%d %H:%i:%S')  AS `Bestellzeit`,")
                    .Append(" `CS_SC6`.`reference` AS `Beleg`")
                    .Append(" FROM")
                    .Append(" `CS_SC6`")
                    ' Orders are joined directly by the unhexed swid, because in this mode swid
                    ' holds an order id, not a line item id.
                    .Append(" Left OUTER JOIN `order` ON (unhex(`CS_SC6`.`swid`) = `order`.`id`)")
                    .Append(" where")
                    .Append(" `CS_SC6`.`swtable` = 'sonderartnr_order'")
                    .Append(" GROUP BY  `CS_SC6`.`csid`")
                    .Append(" order by Bestellzeit DESC")
                    .Append(" limit " & NudSkipLimiter.Value.ToString & "," & NudLimit.Value.ToString & ";")
                End With
        End Select
        sSQL = SQLBefehlNeu.ToString

        TxtSQLBefehl.Text = sSQL
        CmdSQLBefehl.PerformClick()

    End Sub

    ''' <summary>
    ''' Shows the "Korrektur" table that CmdSQLBefehl_Click has just filled. It is called only after
    ''' a successful fill.
    ''' </summary>
    Sub DGVDarstellen()

        DGVKorrekturen.Enabled = True
        DGVKorrekturen.Visible = True
        CmdKorrektur.Visible = True
        CmdKorrektur.Enabled = True

        DGVKorrekturen.ShowGridHeader = False
        DGVKorrekturen.ShowInsertRow = False
        DGVKorrekturen.ShowRowHeader = False
        DGVKorrekturen.ShowInsertRow = False
        DGVKorrekturen.ShowTotalRow = False
        DGVKorrekturen.ShowFilterRow = True

        DGVKorrekturen.AllowBanding = False
        DGVKorrekturen.AllowDeleting = False
        DGVKorrekturen.AllowAutomaticColumnResizing = True

        DGVKorrekturen.AllowColumnWidthChange = True
        ' DataSource is assigned before AutoBinding and DataBind, so the columns are built from
        ' the current table, named by the SQL aliases.
        DGVKorrekturen.DataSource = MySQLDataset.Tables("Korrektur")
        DGVKorrekturen.AutoBinding = True
        DGVKorrekturen.DataBind()

        DGVKorrekturen.ShowStatusRow = True
        ' The status row shows the number of rows loaded, not the total count. A failing lookup
        ' only leaves the text unchanged.
        Try
            DGVKorrekturen.StatusRowText = "Anzahl: " & MySQLDataset.Tables("Korrektur").Rows.Count.ToString
        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' Reads the first cell of every selected row: the hex shop id in the "new" view, the csid in
    ''' the archive view. The checked radio button then decides whether to insert markers or delete
    ''' entries. The HashSets remove duplicate keys. The progress bar maximum is the selection count
    ''' plus one and is updated every tenth key; with 25 keys it is set to 10 and 20. The Try blocks
    ''' ignore out-of-range values.
    ''' </summary>
    Private Sub CmdKorrektur_Click(sender As Object, e As EventArgs) Handles CmdKorrektur.Click
        Dim Ausbuchen As New List(Of String)
        Dim Ausbuchen1 As String

        Dim AusbuchHS As New HashSet(Of String)
        Dim EinbuchHS As New HashSet(Of String)

        Dim i As Integer

        Ausbuchen.Clear()
        For Each Zeile As Integer In DGVKorrekturen.Rows.SelectedIndicies
            Ausbuchen.Add(StringNOTDBNull(DGVKorrekturen.Rows(Zeile).Cells.Item(0).Text, ""))
        Next
        If Ausbuchen.Count = 0 Then
            MessageBox.Show("Keine Zeile markiert.")
            Exit Sub
        End If

        pbarFortschritt.Visible = True
        pbarFortschritt.Minimum = 0
        pbarFortschritt.Maximum = Ausbuchen.Count + 1
        i = 0
        If RadButton_AlleNeuen.Checked Then
            Meldung = "Sind Sie sicher, dass die markierten Zeilen als 'bereits abgeholt' markiert werden soll?"
            ' Button2 makes "No" the default answer, so pressing Enter does not change anything.
            If System.Windows.Forms.MessageBox.Show(Meldung, "löschen?", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = DialogResult.Yes Then
                AusbuchHS.Clear()
                For Each Ausbuchen1 In Ausbuchen
                    AusbuchHS.Add(Ausbuchen1)
                    i += 1
                    If i Mod 10 = 0 Then
                        Try
                            pbarFortschritt.Value = i
                        Catch ex As Exception
                        End Try
                    End If
                Next
                pbarFortschritt.Visible = False
                ' After inserting the markers the "new" view is reloaded, so the marked rows are
                ' no longer listed.
                If Not AusbuchHS.Count = 0 Then PosAlsAbgeholtMarkieren(AusbuchHS)
                MessageBox.Show("Die Zeilen wurde ausgebucht.")
                RadButton_Neu_geklickt()
            End If
        Else
            ' The warning reflects what happens next: a deleted entry makes the position count as
            ' not yet taken over, so it would be added again unless the matching record is removed
            ' first.
            Meldung = "Sind Sie sicher, dass die markierten Zeilen wieder als 'zum Abholen' markiert werden soll? Gegebenenfalls muss der Vorgang dazu im büro+ gelöscht werden, weil sonst die Position nochmals hinzugebucht wird."
            If System.Windows.Forms.MessageBox.Show(Meldung, "wieder einlesen?", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = DialogResult.Yes Then
                EinbuchHS.Clear()
                For Each Ausbuchen1 In Ausbuchen
                    EinbuchHS.Add(Ausbuchen1)
                    i += 1
                    If i Mod 10 = 0 Then
                        Try
                            pbarFortschritt.Value = i
                        Catch ex As Exception
                        End Try
                    End If
                Next
                pbarFortschritt.Visible = False
                If Not EinbuchHS.Count = 0 Then PosEinbuchen(EinbuchHS)
                MessageBox.Show("Die Zeilen wurde wieder zur Abholung markiert.")
                ' The archive view is reloaded so the deleted entries disappear from the list.
                RadButton_Archiv_Geklickt()
            End If
        End If

    End Sub

    ''' <summary>
    ''' Deletes CS_SC6 entries by csid. For line items it checks each entry first: it deletes the
    ''' entry directly if other 'VORGANGPOSITION' rows share its reference or if the referenced
    ''' BelegNr exists in BPVorgang. Otherwise it looks up the shop order id and refuses with a
    ''' message if a record with that id exists in BPVorgang or BPVorgangarchiv. If neither has it,
    ''' it deletes the entry together with the 'BELEGNR:' and 'SONDERARTNR:' rows of the same
    ''' number. For orders it deletes the csids in batches of 100.
    ''' </summary>
    Sub PosEinbuchen(PosEinbuchenList As HashSet(Of String))

        Dim sSQL As String
        Dim Ausbuchen1 As String
        Dim reference As String
        Dim AnzahlBefehle As Integer
        ' Both parameters are upper-cased names: the index and the field under which a BPVorgang
        ' record stores the shop order id.
        Dim BPVorgang_WSHOPIDFeld As String = FBGetProgrammParameter("BPVorgang_WSHOPIDFeld", FBProgramParameterType.STRING, "APPPARAMETER", Nothing).ToString.ToUpper
        Dim BPVorgang_WSHOPIDIndex As String = FBGetProgrammParameter("BPVorgang_WSHOPIDIndex", FBProgramParameterType.STRING, "APPPARAMETER", Nothing).ToString.ToUpper
        Dim SHOPVorgangsnummer As String
        Dim BPBelegNrPos As String

        AnzahlBefehle = 1
        pbarFortschritt.Visible = True
        ' The progress bar counts from 1 and its maximum is the number of keys plus one, so the
        ' last update stays in range.
        pbarFortschritt.Value = AnzahlBefehle
        pbarFortschritt.Maximum = PosEinbuchenList.Count + 1
        Select Case EinstFormName
            Case EinstFormluarAufrufName.POSKORREKTUR
                For Each Ausbuchen1 In PosEinbuchenList
                    sSQL = "select reference from CS_SC6 where CS_SC6.csid='" & SqlText(Ausbuchen1) & "';"
                    reference = MySQLGetStringVALUE(sSQL)
                    sSQL = "select count(*) as anz from CS_SC6 where CS_SC6.reference = '" & SqlText(reference) & "' and CS_SC6.bptable='VORGANGPOSITION';"
                    ' If more than one position row shares this reference, removing just this
                    ' entry leaves the others in place, so no further check is needed.
                    If MySQLGetLongVALUE(sSQL) > 1 Then
                        sSQL = "Delete from CS_SC6 where CS_SC6.csid='" & SqlText(Ausbuchen1) & "';"
                        MySQLExecuteSQLNonQuery(sSQL, False)
                    Else
                        ' Mid from position 9 drops the first eight characters, so "BELEGNR:12345"
                        ' becomes "12345". This bare number is what the BelegNr lookups and the
                        ' reference deletes below use.
                        reference = Mid(reference, 9)
                        ' Any active range is cancelled first, so the key search covers the whole
                        ' table and not a filtered part of it.
                        If BPVorgang.IsRanged Then
                            BPVorgang.CancelRange()
                        End If
                        BPVorgang.Indices.Item("BelegNr").Select()
                        BPVorgang.SetKey()
                        BPVorgang.Fields.Item("Belegnr").AsString = reference
                        If BPVorgang.GotoKey Then
                            'ich kann den Vorgang aus der Tabelle nehmen:
                            sSQL = "Delete from CS_SC6 where CS_SC6.csid='" & SqlText(Ausbuchen1) & "';"
                            MySQLExecuteSQLNonQuery(sSQL, False)
                        Else
                            'Vorgagstabelle in büro+ aktueller Vorgang:
                            sSQL = "Select swid from CS_SC6 where CS_SC6.reference='BPBELEGNR:" & SqlText(reference) & "';"
                            SHOPVorgangsnummer = MySQLGetStringVALUE(sSQL)
                            sSQL = "Select order_number from `order` where `order`.id=unhex('" & SqlText(SHOPVorgangsnummer) & "');"
                            BPBelegNrPos = MySQLGetStringVALUE(sSQL)
                            If BPVorgang.IsRanged Then
                                BPVorgang.CancelRange()
                            End If
                            BPVorgang.First()
                            BPVorgang.Indices.Item(BPVorgang_WSHOPIDIndex).Select()
                            BPVorgang.SetKey()
                            BPVorgang.Fields.Item(BPVorgang_WSHOPIDFeld).AsString = SHOPVorgangsnummer
                            BPVorgang.KeyFieldCount = 1
                            If BPVorgang.GotoKey Then
                                'ich kann den Vorgang nicht aus der Tabelle nehmen, weil es die letzte Position ist:
                                Meldung = "Die letzte Vorgangposition aus der Bestellung: " & BPBelegNrPos & " kann nicht gelöscht werden. Löschen Sie zunächst den Vorgang: " & BPVorgang.Fields("BelegNr").Text & " aus büro+"
                                System.Windows.Forms.MessageBox.Show(Meldung)
                            Else
                                'Vorgagstabelle aus Archiv Vorgang:
                                If BPVorgangarchiv.IsRanged Then
                                    BPVorgangarchiv.CancelRange()
                                End If
                                BPVorgangarchiv.First()
                                BPVorgangarchiv.Indices.Item(BPVorgang_WSHOPIDIndex).Select()
                                BPVorgangarchiv.SetKey()
                                BPVorgangarchiv.Fields.Item(BPVorgang_WSHOPIDFeld).AsString = SHOPVorgangsnummer
                                BPVorgangarchiv.KeyFieldCount = 1
                                ' The archive is checked the same way, so a record that was moved
                                ' there still blocks the deletion.
                                If BPVorgangarchiv.GotoKey Then
                                    'ich kann den Vorgang nicht aus der Tabelle nehmen, weil es die letzte Position ist:
                                    Meldung = "Die letzte Vorgangposition aus der Bestellung: " & BPBelegNrPos & " kann nicht gelöscht werden. Löschen Sie zunächst den Vorgang aus dem Archiv: " & BPVorgangarchiv.Fields("BelegNr").Text & " aus büro+"
                                    System.Windows.Forms.MessageBox.Show(Meldung)
                                Else
                                    ' Only when neither table holds the order are this entry and
                                    ' the 'BELEGNR:' and 'SONDERARTNR:' rows for the same number
                                    ' removed.
                                    sSQL = "Delete from CS_SC6 where CS_SC6.csid='" & SqlText(Ausbuchen1) & "';"
                                    MySQLExecuteSQLNonQuery(sSQL, False)
                                    sSQL = "Delete from CS_SC6 where CS_SC6.reference='BELEGNR:" & SqlText(reference) & "';"
                                    MySQLExecuteSQLNonQuery(sSQL, False)
                                    sSQL = "Delete from CS_SC6 where CS_SC6.reference='SONDERARTNR:" & SqlText(reference) & "';"
                                    MySQLExecuteSQLNonQuery(sSQL, False)
                                End If
                            End If
                        End If
                    End If
                Next
                sSQL = "Delete from CS_SC6 where CS_SC6.swtable='orderlineitem' and ("
            Case EinstFormluarAufrufName.SONDERARTNRKORREKTUR
                ' Batches the deletes: each key adds "csid='…' OR ". On every hundredth key the
                ' trailing "OR " (three characters) is cut off and the bracket closed. With 250
                ' keys, statements run after keys 100 and 200 and the remaining 50 run after the
                ' loop.
                sSQL = "Delete from CS_SC6 where CS_SC6.swtable='sonderartnr_order' and ("
                'SQL-Statement kürzen:
                Dim sSQL1 As String
                sSQL1 = sSQL
                For Each Ausbuchen1 In PosEinbuchenList
                    sSQL = sSQL & "csid='" & SqlText(Ausbuchen1) & "' OR "
                    ' AnzahlBefehle starts at 1 and is increased after this check, so it equals
                    ' 100 exactly on the hundredth key.
                    If AnzahlBefehle Mod 100 = 0 Then
                        sSQL = Strings.Left(sSQL, Len(sSQL) - 3)
                        sSQL = sSQL & ")"
                        MySQLExecuteSQLNonQuery(sSQL, False)
                        Protokoll.WriteEntry(sSQL, 10)
                        sSQL = sSQL1
                    End If
                    AnzahlBefehle = AnzahlBefehle + 1
                    If AnzahlBefehle Mod 10 = 0 Then
                        pbarFortschritt.Value = AnzahlBefehle
                    End If
                Next
                ' Runs the last partial batch only if keys were added after the last flush; when
                ' the count is an exact multiple of 100, nothing is left to send.
                If Not sSQL = sSQL1 Then
                    sSQL = Strings.Left(sSQL, Len(sSQL) - 3)
                    sSQL = sSQL & ")"
                    MySQLExecuteSQLNonQuery(sSQL, False)
                    Protokoll.WriteEntry(sSQL, 10)
                End If
            Case Else
                sSQL = ""
        End Select
        pbarFortschritt.Visible = False

    End Sub

    ''' <summary>
    ''' Marks keys as already taken over by inserting one CS_SC6 row per key with a new csid, the
    ''' mode's swtable, the key as swid, bpid 0, a manual reference text and NOW() as created_at.
    ''' Rows are sent in multi-row INSERT IGNORE statements of up to 100 rows. MySQL skips rows that
    ''' would break a unique key instead of failing the whole statement.
    ''' </summary>
    Sub PosAlsAbgeholtMarkieren(AusbuchenList As HashSet(Of String))

        Dim csid As String
        Dim sSQL As String
        Dim AnzahlBefehle As Integer
        Dim Ausbuchen1 As String
        Dim sSQL0 As String

        AnzahlBefehle = 1
        pbarFortschritt.Visible = True
        pbarFortschritt.Value = AnzahlBefehle
        pbarFortschritt.Maximum = AusbuchenList.Count + 1

        sSQL0 = "insert ignore into CS_SC6 (csid,swtable,swid,bptable,bpid,reference,created_at) values  "

        sSQL = sSQL0

        For Each Ausbuchen1 In AusbuchenList
            Select Case EinstFormName
                Case EinstFormluarAufrufName.POSKORREKTUR
                    sSQL = sSQL & "("
                    ' Guid format "N" gives 32 hex digits without hyphens, used as the new csid.
                    csid = System.Guid.NewGuid.ToString("N")
                    sSQL = sSQL & "'" & csid & "',"
                    sSQL = sSQL & "'orderlineitem',"
                    sSQL = sSQL & "'" & SqlText(Ausbuchen1) & "',"
                    sSQL = sSQL & "'VORGANGPOSITION',"
                    sSQL = sSQL & "0,"
                    sSQL = sSQL & "'BELEGNR:MANUELL_AUSGEBUCHT',"
                    sSQL = sSQL & "NOW()),"
                Case EinstFormluarAufrufName.SONDERARTNRKORREKTUR
                    sSQL = sSQL & "("
                    csid = System.Guid.NewGuid.ToString("N")
                    sSQL = sSQL & "'" & csid & "',"
                    sSQL = sSQL & "'sonderartnr_order',"
                    sSQL = sSQL & "'" & SqlText(Ausbuchen1) & "',"
                    sSQL = sSQL & "'VORGANG',"
                    sSQL = sSQL & "0,"
                    sSQL = sSQL & "'SONDERARTNR:MANUELL_AUSGEBUCHT',"
                    sSQL = sSQL & "NOW()),"
                Case Else
                    sSQL = ""
            End Select
            ' Every hundredth row the trailing comma is cut off and the statement is sent. With 3
            ' keys the final statement ends "(...),(...),(...)", sent after the loop.
            If AnzahlBefehle Mod 100 = 0 Then
                sSQL = Strings.Left(sSQL, Len(sSQL) - 1)
                MySQLExecuteSQLNonQuery(sSQL, False)
                Protokoll.WriteEntry(sSQL, 10)
                sSQL = sSQL0
            End If
            AnzahlBefehle = AnzahlBefehle + 1
            If AnzahlBefehle Mod 10 = 0 Then
                pbarFortschritt.Value = AnzahlBefehle
            End If
        Next
        ' Sends the remaining rows unless the statement was just flushed and still equals the bare
        ' INSERT head.
        If Not sSQL = sSQL0 Then
            sSQL = Strings.Left(sSQL, Len(sSQL) - 1)
            MySQLExecuteSQLNonQuery(sSQL, False)
            Protokoll.WriteEntry(sSQL, 10)
        End If
        pbarFortschritt.Visible = False

    End Sub

    ''' <summary>
    ''' Marks every loaded row whose Bestellzeit is earlier than the date picker's value. The column
    ''' positions are found by header text in row 0, so at least one row must be loaded. Only the
    ''' rows of the current page are considered, which is why the closing message says more may
    ''' follow, and the "new" view is then reloaded.
    ''' </summary>
    Private Sub CmdAlleAusbuchenVor_Click(sender As Object, e As EventArgs) Handles CmdAlleAusbuchenVor.Click
        Dim MessageBoxDialog As DialogResult
        Dim colBestellzeit As Integer
        Dim gefunden As Boolean = False
        Dim colID As Integer
        Dim HashSet As New HashSet(Of String)

        For colBestellzeit = 0 To DGVKorrekturen.Rows(0).Cells.Count - 1
            ' The header text has to match the SQL aliases exactly; the archive queries have no ID
            ' column, so the method stops there.
            If DGVKorrekturen.Rows(0).Cells(colBestellzeit).Column.Text = "Bestellzeit" Then
                gefunden = True
                Exit For
            End If
        Next
        If Not gefunden Then
            MessageBox.Show("Die Spalte: Bestellzeit konnte nicht erkannt werden - hier wird abgebrochen.")
            Exit Sub
        End If

        gefunden = False
        For colID = 0 To DGVKorrekturen.Rows(0).Cells.Count - 1
            If DGVKorrekturen.Rows(0).Cells(colID).Column.Text = "ID" Then
                gefunden = True
                Exit For
            End If
        Next
        If Not gefunden Then
            MessageBox.Show("Die Spalte: ID konnte nicht erkannt werden - hier wird abgebrochen.")
            Exit Sub
        End If

        Select Case EinstFormName
            Case EinstFormluarAufrufName.POSKORREKTUR
                MessageBoxDialog = MessageBox.Show("Sicher, dass alle Bestellpositionen vor dem " & DTP_VorDatum.Value.ToShortDateString & " als 'bearbeitet' markiert werden sollen?" & vbCrLf & "Dieser Vorgang kann nicht abgebrochen werden!", "als bearbeitet markieren?", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2)
            Case EinstFormluarAufrufName.SONDERARTNRKORREKTUR
                MessageBoxDialog = MessageBox.Show("Sicher, dass alle Sonderartikelnummern vor dem " & DTP_VorDatum.Value.ToShortDateString & " als 'bearbeitet' markiert werden sollen?" & vbCrLf & "Dieser Vorgang kann nicht abgebrochen werden!", "als bearbeitet markieren?", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2)
            Case Else
                Exit Sub
        End Select
        ' Any answer other than No continues. With YesNo buttons this is only Yes.
        If MessageBoxDialog <> DialogResult.No Then
            pbarFortschritt.Minimum = 0
            pbarFortschritt.Maximum = DGVKorrekturen.Rows.Count
            pbarFortschritt.Value = 0
            HashSet.Clear()
            For i As Integer = 0 To DGVKorrekturen.Rows.Count - 1
                ' CDate parses the 'yyyy/MM/dd HH:mm:ss' text using the current culture. The
                ' picker value includes its time of day, so a row from the same day but earlier
                ' than that time is also included.
                If CDate(DGVKorrekturen.Rows(i).Cells(colBestellzeit).Value) < DTP_VorDatum.Value Then
                    HashSet.Add(CStr(DGVKorrekturen.Rows(i).Cells(colID).Value))
                End If
                ' i never exceeds Rows.Count - 1, so the value stays within the maximum set above.
                If i Mod 10 = 0 Then pbarFortschritt.Value = i
            Next
            pbarFortschritt.Visible = False
            If HashSet.Count = 0 Then
                MessageBox.Show("Keine Daten älter als: " & DTP_VorDatum.Value.ToShortDateString & " gefunden.")
            Else
                PosAlsAbgeholtMarkieren(HashSet)
                MessageBox.Show("Es wurden " + HashSet.Count.ToString + " Positionen als bearbeitet markiert. Möglicherweise gibt es noch mehr - die werden gegebenenfalls nun angezeigt.")
                RadButton_Neu_geklickt()
            End If
        End If

    End Sub

    Private Sub CmdDatenErneutHolen_Click(sender As Object, e As EventArgs) Handles CmdDatenErneutHolen.Click
        ' Reloads the current view. Changed NudLimit or NudSkipLimiter values take effect here,
        ' because both loaders read them when building the LIMIT clause.
        If RadButton_AlleNeuen.Checked Then
            RadButton_Neu_geklickt()
        Else
            RadButton_Archiv_Geklickt()
        End If
    End Sub

    Private Sub CmdSQLBefehl_Click(sender As Object, e As EventArgs) Handles CmdSQLBefehl.Click

        Try
            ' Runs whatever SQL is in the text box into the dataset table "Korrektur". Only a
            ' successful fill rebinds the grid; otherwise the user is asked to check the query.
            If MySQLFillDataset("Korrektur", 480, "", TxtSQLBefehl.Text, "") Then
                DGVDarstellen()
                If RadButton_AlleNeuen.Checked Then
                    Try
                        ' More than 3000 rows in the "new" view triggers a hint about marking old
                        ' records in bulk with the date controls.
                        If MySQLDataset.Tables("Korrektur").Rows.Count > 3000 Then
                            Meldung = "Es wurden insgesamt: " & MySQLDataset.Tables("Korrektur").Rows.Count.ToString & " Datenzeilen gefunden - ziemlich viel für die Einzelbearbeitung hier..." & vbCrLf
                            Meldung = Meldung & "Wenn Sie pauschal alle 'alten' Vorgänge als abgearbeitet markieren wollen, dann können Sie unten alle, die älter sind als X Tage 'abhaken'."
                            System.Windows.Forms.MessageBox.Show(Meldung)
                        End If
                    Catch ex As Exception

                    End Try

                End If
            Else
                System.Windows.Forms.MessageBox.Show("Es konnten keine Daten geladen werden - SQL Abfrage prüfen!")
            End If
        Catch ex As Exception
            Meldung = "Es gab einen Fehler beim Versuch den SQL Befehl auszuführen: " & vbCrLf & ex.Message
            Protokoll.WriteErrorEntry(Meldung)
            System.Windows.Forms.MessageBox.Show(Meldung)
        End Try

    End Sub

    Private Sub CMS_Korrektur_Click(sender As Object, e As EventArgs) Handles CMS_Korrektur.Click

        ' The context menu only forwards to the button, so both follow the same selection and
        ' confirmation path.
        CmdKorrektur.PerformClick()

    End Sub

    ''' <summary>
    ''' Escapes a value for use inside a single-quoted MySQL literal. Nothing becomes an empty
    ''' string, so the calls above never pass null to the escaper.
    ''' </summary>
    Private Shared Function SqlText(Wert As String) As String
        If Wert Is Nothing Then Return ""
        Return Global.MySql.Data.MySqlClient.MySqlHelper.EscapeString(Wert)
    End Function
End Class
