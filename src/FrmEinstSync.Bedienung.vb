' These are the event handlers of a field-assignment settings form that links program fields to
' columns of a MySQL shop database. The lookup button builds a query for the field named in
' LblFeldname, loads the result into the shared MySqlDataset table "Relationen", and then opens
' FrmRelationen. The ID search turns an order number into hex IDs and adds them to the preview
' combo. The full check runs DGVFelder_CellClick on each grid row and gathers every field whose
' preview turns LightPink. During that check the LupenFeldercheck flag stops
' LblFeldname_TextChanged from recolouring the grid. HauptspracheID is loaded from a program
' parameter the first time it is found empty.
Imports System.ComponentModel
Imports System.Security.Principal
Imports System.Windows.Forms.VisualStyles.VisualStyleElement.ToolBar
Imports FirebirdSql.Data.FirebirdClient
Imports MySql.Data.MySqlClient
Imports PureComponents.EntrySet
Imports PureComponents.EntrySet.Lists.LightGrid
Imports PureComponents.EntrySet.Controls
Imports PureComponents.TypedTextboxes
Imports SautinSoft

Partial Public Class FrmEinstSync
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Picks a lookup query from the upper-cased field name. Each query returns binary shop IDs as
    ''' lowercase hex strings. Most queries are limited to the main language by turning
    ''' HauptspracheID back into binary with unhex.
    ''' </summary>
    Private Sub CmdRelations_Click(sender As Object, e As EventArgs) Handles CmdRelations.Click
        ' The main language ID is read once and kept for later clicks. The ID search button does
        ' the same check.
        If HauptspracheID = "" Then
            HauptspracheID = FBGetProgrammParameter("HauptspracheID", FBProgramParameterType.STRING, "APPPARAMETER", Nothing).ToString
        End If
        ' Any open relation window is closed before the new list is built. The error raised when
        ' none is open is ignored.
        Try
            Call FrmRelationen.Close()
        Catch ex As Exception
        End Try

        Dim SQLBefehl As String
        Dim Formtext As String
        ' Several field names share one list. For example, LAND, LILAND and RELAND all produce the
        ' same country query.
        Select Case LblFeldname.Text.ToUpper


            Case "AUSLKDEUKZ", "AUSLKDKZ", "LAND", "USTKAT", "LILAND", "RELAND"

                SQLBefehl = "Select lower(hex(`country`.`id`)) As id, `country`.`iso`,`country_translation`.`name`"
                ' The is_eu column is only selected when it exists in the connected schema, so the
                ' query also runs on databases without that column.
                If MySQLFieldExists("country", "is_eu") Then SQLBefehl += " ,`country`.`is_eu`"
                SQLBefehl += " FROM"
                SQLBefehl += "  `country_translation` RIGHT OUTER JOIN `country` On (`country_translation`.`country_id` = `country`.`id`)"
                ' The condition on the translation's language_id removes countries that have no
                ' translation in the main language. Only active countries are listed.
                SQLBefehl += " WHERE  `country`.`active` = 1 And  `country_translation`.`language_id` = unhex('" & MySqlHelper.EscapeString(HauptspracheID) & "');"
                Formtext = "mögliche Länder"

            Case "IKLSTKZ", "CUSTOMER_GROUP_ID"

                SQLBefehl = "SELECT `customer_group`.`display_gross` as Brutto,lower(hex(`customer_group`.`id`)) as id, `customer_group_translation`.`name` FROM `customer_group_translation`"
                SQLBefehl += " Right OUTER JOIN `customer_group` ON (`customer_group_translation`.`customer_group_id` = `customer_group`.`id`)"
                SQLBefehl += " WHERE `customer_group_translation`.`language_id` = unhex('" & MySqlHelper.EscapeString(HauptspracheID) & "');"
                Formtext = "mögliche Kundengruppen"

            Case "ANR", "LIASPANR", "ANRSB", "LIASPANRSB", "REASPANR", "REASPANRSB", "NA1", "NA2", "NA3", "LINA1", "LINA2", "LINA3", "RENA1", "RENA2", "RENA3", "SALUTATION_ID"
                SQLBefehl = "SELECT `salutation`.`salutation_key` as Anrede,lower(hex(`salutation`.`id`)) as id, `salutation_translation`.`display_name` FROM `salutation_translation`"
                SQLBefehl += " Right OUTER JOIN `salutation` ON (`salutation_translation`.`salutation_id` = `salutation`.`id`)"
                SQLBefehl += " WHERE `salutation_translation`.`language_id` = unhex('" & MySqlHelper.EscapeString(HauptspracheID) & "');"
                Formtext = "mögliche Anreden"

            Case "ART", "GSPKZ", "GSPINFO", "ZAHLART", "ZAHLBED", "DEFAULT_PAYMENT_METHOD_ID"
                SQLBefehl = "Select lcase(hex(payment_method_id)) as id,name,description from payment_method_translation"
                SQLBefehl += " WHERE `payment_method_translation`.`language_id` = unhex('" & MySqlHelper.EscapeString(HauptspracheID) & "');"
                Formtext = "mögliche Zahlarten"

            Case "TAX_ID"
                SQLBefehl = "Select lcase(hex(id)) as id,name,tax_rate from tax;"
                Formtext = "mögliche Steuersätze"

            Case "UNIT_ID"
                SQLBefehl = "Select lcase(hex(unit_id)) as id,name from unit_translation "
                SQLBefehl += " WHERE `unit_translation`.`language_id` = unhex('" & MySqlHelper.EscapeString(HauptspracheID) & "');"
                Formtext = "mögliche Maßeinheiten"

            Case "DELIVERY_TIME_ID"
                SQLBefehl = "Select lcase(hex(delivery_time_id)) as id,name from delivery_time_translation "
                SQLBefehl += " WHERE `delivery_time_translation`.`language_id` = unhex('" & MySqlHelper.EscapeString(HauptspracheID) & "');"
                Formtext = "mögliche Lieferzeiten"

            Case "COUNTRY_ID"
                SQLBefehl = "Select lcase(hex(id)) as id,iso from country where active=1;"
                Formtext = "mögliche Länder"

            ' This query has no language filter, so a state appears once for each translation row
            ' it has. A state with no translation appears with a NULL name. Rows are ordered by
            ' name.
            Case "COUNTRY_STATE_ID"
                SQLBefehl = "Select"
                SQLBefehl += " LCase(Hex(`country_state`.`id`)) As id,"
                SQLBefehl += " `country_state_translation`.`name`"
                SQLBefehl += " FROM"
                SQLBefehl += " `country_state_translation`"
                SQLBefehl += " Right OUTER JOIN `country_state` ON (`country_state_translation`.`country_state_id` = `country_state`.`id`) order by  `country_state_translation`.`name`;"
                Formtext = "mögliche Bundesländer"

            Case "LANGUAGE_ID"
                SQLBefehl = "Select"
                SQLBefehl += " LCase(Hex(`language`.`id`)) As id,"
                SQLBefehl += " `language`.`name`"
                SQLBefehl += " FROM"
                SQLBefehl += " `language`;"
                Formtext = "mögliche Sprachen"

            Case "FEATURESET"
                SQLBefehl = "SELECT  lcase(hex(`product_feature_set`.`id`)) AS `id`,"
                SQLBefehl += "  `product_feature_set_translation`.`name`"
                SQLBefehl += " FROM"
                SQLBefehl += " `product_feature_set_translation`"
                SQLBefehl += " INNER JOIN `product_feature_set` ON (`product_feature_set_translation`.`product_feature_set_id` = `product_feature_set`.`id`)"
                SQLBefehl += " WHERE"
                SQLBefehl += " `product_feature_set_translation`.`language_id` = unhex('" & MySqlHelper.EscapeString(HauptspracheID) & "')"
                Formtext = "mögliche Feature Set ID's"

            Case "VSDART"
                SQLBefehl = "Select lcase(hex(shipping_method_id)) as id,`NAME` AS Versandart from shipping_method_translation "
                SQLBefehl += " WHERE `shipping_method_translation`.`language_id` = unhex('" & MySqlHelper.EscapeString(HauptspracheID) & "')"
                Formtext = "mögliche Versandarten"

            ' Fields with no relation list end the click without a message and without touching
            ' the dataset.
            Case Else
                Exit Sub
        End Select

        ' The previous "Relationen" table is disposed before MySQLFillDataset loads the new result
        ' under the same name.
        If Not IsNothing(MySqlDataset.Tables("Relationen")) Then
            MySqlDataset.Tables("Relationen").Dispose()
        End If

        Protokoll.WriteEntry("SQL Befehl zum Lesen der Daten: " & vbNewLine & SQLBefehl, 999)
        Call MySQLFillDataset("Relationen", 350, "", SQLBefehl, "")

        ' A missing table and an empty result both lead to the same "no entries" message, and the
        ' window is not shown.
        If IsNothing(MySqlDataset.Tables("Relationen")) Then
            MessageBox.Show("Kann keine Einträge finden.")
            Exit Sub
        End If

        Dim Anzahl As Integer
        ' If reading the row count fails, it is treated as zero rows.
        Try
            Anzahl = MySqlDataset.Tables("Relationen").Rows.Count
        Catch ex As Exception
            Anzahl = 0
        End Try

        If Anzahl = 0 Then
            MessageBox.Show("Kann keine Einträge finden.")
            Exit Sub
        End If

        ' The window is placed at the main form's left edge, 100 pixels below its top. The title
        ' is only replaced when Formtext is not empty. Errors during positioning are ignored.
        FrmRelationen.Show()
        Try
            FrmRelationen.Left = FrmHauptForm.Left
            FrmRelationen.Top = FrmHauptForm.Top + 100
            If Formtext.Length > 0 Then
                FrmRelationen.Text = Formtext
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Converts a typed order number into hex IDs that can be used as preview numbers. This only
    ''' happens in the order download and order-line download modes; every other mode exits at once.
    ''' </summary>
    Private Sub CmdSearchID_Click(sender As Object, e As EventArgs) Handles CmdSearchID.Click
        If HauptspracheID = "" Then
            HauptspracheID = FBGetProgrammParameter("HauptspracheID", FBProgramParameterType.STRING, "APPPARAMETER", Nothing).ToString
        End If
        Dim ID_Order_Vorgang As String
        Dim SQLBefehl As String
        Dim ID_SpecificOrder As String
        Dim VersionID As String
        Dim Vorschlagswert1 As String


        Select Case EinstFormName

            Case EinstFormluarAufrufName.VORGANGDOWNLOAD
                'VOrgang
                ID_Order_Vorgang = InputBox("Um die passende ID eines Vorgangs zu erhalten geben Sie hier die bekannte ORDERNUMBER / Bestellnummer ein.",
                                            "Ordernumber -> ID = ?", "")
                ' Cancelling the InputBox returns an empty string, which ends the search. The
                ' entry is trimmed only after this check.
                If ID_Order_Vorgang = "" Then Exit Sub
                ID_Order_Vorgang = Trim(ID_Order_Vorgang)
                SQLBefehl = "Select lower(hex(`order`.`id`)) as id from `order` where `order`.`order_number` = '" & MySqlHelper.EscapeString(ID_Order_Vorgang) & "' limit 1;"
                ' A result of "!" or an empty string is treated as an order number that does not
                ' exist.
                ID_SpecificOrder = MySQLGetStringVALUE(SQLBefehl)
                If ID_SpecificOrder = "!" Or ID_SpecificOrder = "" Then
                    Meldung = "Da stimmt was nicht beim Versuch die Bestellung aus dem Shop mit der Bestellnummer: " &
                    ID_Order_Vorgang & " zu laden. Die Bestellnummer ist nicht auffindbar."
                    MessageBox.Show(Meldung)
                    Exit Sub
                End If
                ' The order's version ID is looked up next. The following query joins
                ' order_customer only on that version and also filters the order on it.
                VersionID = Shopware6_Order_GetVersionID(ID_SpecificOrder.ToLower, "")
                If VersionID = "!" Or VersionID = "" Then
                    Meldung = "Da stimmt was nicht beim Versuch die Bestellung aus dem Shop mit der Bestellnummer: " &
                    ID_Order_Vorgang & " zu laden. Die Bestellnummer ist nicht auffindbar."
                    MessageBox.Show(Meldung)
                    Exit Sub
                End If
                SQLBefehl = "Select "
                SQLBefehl &= " lower(hex(`order`.`id`)) as id,"
                ' Wert1 is the order number, " - ", the first name, a space and the last name.
                ' COALESCE turns a missing name part into an empty string, so an order without a
                ' customer row still gives a text such as "10001 -  ".
                SQLBefehl &= " concat(`order`.`order_number`,' - ' ,COALESCE(`order_customer`.`first_name`,''), ' ',COALESCE(`order_customer`.`last_name`,'')) As Wert1"
                SQLBefehl &= " FROM"
                SQLBefehl &= " `order`"
                SQLBefehl &= " Left OUTER JOIN `order_customer` ON (`order`.`id` = `order_customer`.`order_id`  and order_customer.order_version_id = unhex('" & MySqlHelper.EscapeString(VersionID) & "')  )"
                SQLBefehl &= " where `order`.`order_number`='" & MySqlHelper.EscapeString(ID_Order_Vorgang) & "'  and `order`.version_id = unhex('" & MySqlHelper.EscapeString(VersionID) & "');"


            ' Same lookup as the order case, but the result is one entry per line item of that
            ' order version.
            Case EinstFormluarAufrufName.VORGANGPOSITIONDOWNLOAD

                ID_Order_Vorgang = InputBox("Um die passende ID eines Vorgangs zu erhalten geben Sie hier die bekannte ORDERNUMBER / Bestellnummer ein.",
                            "Ordernumber -> ID = ?", "")
                If ID_Order_Vorgang = "" Then Exit Sub
                ID_Order_Vorgang = Trim(ID_Order_Vorgang)


                SQLBefehl = "Select lower(hex(`order`.`id`)) as id from `order` where `order`.`order_number` = '" & MySqlHelper.EscapeString(ID_Order_Vorgang) & "' limit 1;"
                ID_SpecificOrder = MySQLGetStringVALUE(SQLBefehl)
                If ID_SpecificOrder = "!" Or ID_SpecificOrder = "" Then
                    Meldung = "Da stimmt was nicht beim Versuch die Bestellung aus dem Shop mit der Bestellnummer: " &
                ID_Order_Vorgang & " zu laden. Die Bestellnummer ist nicht auffindbar."
                    MessageBox.Show(Meldung)
                    Exit Sub
                End If
                VersionID = Shopware6_Order_GetVersionID(ID_SpecificOrder.ToLower, "")
                If VersionID = "!" Or VersionID = "" Then
                    Meldung = "Da stimmt was nicht beim Versuch die Bestellung aus dem Shop mit der Bestellnummer: " &
                ID_Order_Vorgang & " zu laden. Die Bestellnummer ist nicht auffindbar."
                    MessageBox.Show(Meldung)
                    Exit Sub
                End If

                SQLBefehl = "Select "
                SQLBefehl &= " LCase(Hex(`order_line_item`.`id`)) As id,"
                ' A line item without a matching product shows "?????" in place of the product
                ' number, for example "10001 - ????? Label".
                SQLBefehl &= " concat( `order`.`order_number`,' - ' , COALESCE(`product`.`product_number`,'?????'),' ', COALESCE(`order_line_item`.`label`,'')) as Wert1"
                SQLBefehl &= " FROM"
                SQLBefehl &= " `order_line_item`"
                SQLBefehl &= " Left OUTER JOIN `product` ON (`order_line_item`.`product_id` = `product`.`id`)"
                ' The version filter sits in the join condition, while the WHERE clause checks the
                ' order number and the line item's own order_version_id.
                SQLBefehl &= " Left OUTER JOIN `order` ON (`order_line_item`.`order_id` = `order`.`id` and `order`.version_id = unhex('" & MySqlHelper.EscapeString(VersionID) & "') )"
                SQLBefehl &= " where `order`.`order_number`='" & MySqlHelper.EscapeString(ID_Order_Vorgang) & "'  and `order_line_item`.order_version_id = unhex('" & MySqlHelper.EscapeString(VersionID) & "');"

            Case Else
                Exit Sub
        End Select

        ' The result goes into the dataset table "swlimit". A missing table and zero rows both
        ' report that the order number cannot be found.
        MySQLFillDataset("swlimit", 22, "", SQLBefehl, "")
        If IsNothing(MySQLDataset.Tables("swlimit")) Then
            MessageBox.Show("Ordernumber kann nicht gefunden werden.")
            Exit Sub
        End If

        If MySQLDataset.Tables("swlimit").Rows.Count = 0 Then
            MessageBox.Show("Ordernumber kann nicht gefunden werden.")
            Exit Sub
        End If

        Vorschlagswert1 = ""
        ' Each row is added to the combo as "id - Wert1". Items are appended to what is already in
        ' the combo, so entries from earlier searches stay in the list. The last row's text
        ' becomes the combo's current text.
        For Each myrow As DataRow In MySQLDataset.Tables("swlimit").Rows
            Vorschlagswert1 = StringNOTDBNull(myrow.Item("id"), "") & " - " & StringNOTDBNull(myrow.Item("Wert1"), "")
            ComboVorschauDemoNr.Items.Add(Vorschlagswert1)
        Next
        If Vorschlagswert1 <> "" Then
            ComboVorschauDemoNr.Text = Vorschlagswert1
        End If
    End Sub


    ''' <summary>
    ''' Forwards a text change straight to the click handler of CmdLoadDefaultLayout.
    ''' </summary>
    Private Sub CmdLoadDefaultLayout_TextChanged(sender As Object, e As EventArgs)
        Call CmdLoadDefaultLayout.PerformClick()
    End Sub

    ''' <summary>
    ''' Key presses in the assignment box are handed to Formular_Lupe with the original sender and
    ''' arguments.
    ''' </summary>
    Private Sub TxtFeldzuweisung_KeyDown(sender As Object, e As KeyEventArgs) Handles TxtFeldzuweisung.KeyDown
        Call Formular_Lupe(sender, e)
    End Sub

    ''' <summary>
    ''' Checks every field mapping by simulating a click on column 1 of each grid row, which
    ''' recomputes the preview. A field counts as failing when LblVorschau is LightPink after its
    ''' click. The outcome is stored as an integer parameter for the current form mode.
    ''' </summary>
    Private Sub CmdCheckAllForErrors_Click(sender As Object, e As EventArgs) Handles CmdCheckAllForErrors.Click
        Dim Wertvorschlag As New List(Of String)
        Wertvorschlag.Clear()
        ' No check is run while the preview label shows the invalid-number text or the preview
        ' combo is marked LightPink.
        If LblVorschau.Text = "<DIE VORSCHAUNUMMER KANN NICHT GEFUNDEN WERDEN - BITTE GÜLTIGE NUMMER EINTRAGEN>" Then
            MessageBox.Show("Keine gültige Vorschaunummer ausgewählt - die Prüfung kann nicht erfolgen.")
            Exit Sub
        End If
        If ComboVorschauDemoNr.BackColor = Color.LightPink Then
            MessageBox.Show("Keine gültige Vorschaunummer ausgewählt - die Prüfung kann nicht erfolgen.")
            Exit Sub
        End If

        Cursor.Current = Cursors.WaitCursor
        ' Suppresses the recolouring in LblFeldname_TextChanged while the loop changes the field
        ' name once per row. It is cleared again after the loop.
        LupenFeldercheck = True
        Dim start As Integer

        For start = 0 To DGVFelder.Rows.Count - 1
            DGVFelder.Rows(start).Cells(1).Selected = True
            DGVFelder_CellClick(DGVFelder, New PureComponents.EntrySet.Lists.LightGrid.CellClickEventArgs(DGVFelder.Rows(start).Cells(1)))
            If LblVorschau.BackColor = Color.LightPink Then
                ' Each failing field name is recorded only once. The list is sorted alphabetically
                ' before the message is built.
                If Not Wertvorschlag.Contains(LblFeldname.Text) Then
                    Wertvorschlag.Add(LblFeldname.Text)
                End If
            End If
        Next

        ' After the walk, the grid is moved to its last row. Errors while scrolling or setting the
        ' current row are ignored.
        If DGVFelder.Rows.Count > 0 Then
            Try
                DGVFelder.ScrollToRow(start)
                DGVFelder.CurrentRow = DGVFelder.Rows(DGVFelder.Rows.Count - 1)
                DGVFelder.Refresh()
            Catch ex As Exception
            End Try

        End If
        LupenFeldercheck = False
        Cursor.Current = Cursors.Default
        Dim Wert As Integer
        ' The stored value is 6064 when every field passes and 1000 when at least one field fails.
        If Wertvorschlag.Count = 0 Then
            Meldung = "Alle Felder konnten zugewiesen werden."
            Wert = 6064
        Else
            Wertvorschlag.Sort()
            Meldung = "Folgende Felder enthalten Fehler:" & vbNewLine
            For Each St As String In Wertvorschlag
                Meldung &= St & vbNewLine
            Next
            Wert = 1000
        End If

        ' Each form mode writes to its own APPPARAMETER entry. An unknown mode only shows a
        ' warning, and the result message is still shown afterwards.
        Select Case EinstFormName
            Case EinstFormluarAufrufName.ARTIKELUPLOAD
                FBSetProgrammParameter("LUPENCHECK_ART_UP", FBProgramParameterType.INTEGER, Wert, "APPPARAMETER", Nothing)
            Case EinstFormluarAufrufName.ARTIKELKATEGORIENUPLOAD
                FBSetProgrammParameter("LUPENCHECK_KAT_UP", FBProgramParameterType.INTEGER, Wert, "APPPARAMETER", Nothing)
            Case EinstFormluarAufrufName.HERSTELLERUPLOAD
                FBSetProgrammParameter("LUPENCHECK_HST_UP", FBProgramParameterType.INTEGER, Wert, "APPPARAMETER", Nothing)
            Case EinstFormluarAufrufName.ADRESSEUPLOAD
                FBSetProgrammParameter("LUPENCHECK_ADR_UP", FBProgramParameterType.INTEGER, Wert, "APPPARAMETER", Nothing)
            Case EinstFormluarAufrufName.ADRESSEDOWNLOAD
                FBSetProgrammParameter("LUPENCHECK_ADR_DOWN", FBProgramParameterType.INTEGER, Wert, "APPPARAMETER", Nothing)
            Case EinstFormluarAufrufName.VORGANGDOWNLOAD
                FBSetProgrammParameter("LUPENCHECK_VORG", FBProgramParameterType.INTEGER, Wert, "APPPARAMETER", Nothing)
            Case EinstFormluarAufrufName.VORGANGPOSITIONDOWNLOAD
                FBSetProgrammParameter("LUPENCHECK_VORGPOS", FBProgramParameterType.INTEGER, Wert, "APPPARAMETER", Nothing)
            Case Else
                MessageBox.Show("Kein 'EinstFormName' hinterlegt!")
        End Select


        ' The form stops being topmost before the result box is shown. It is not set back to
        ' topmost in this handler.
        Me.TopMost = False
        MessageBox.Show(Meldung)

        DGVFelder.Select()


    End Sub

    ''' <summary>
    ''' The wheel position is turned into a row index by PureLightGridMouseScroll. A negative index
    ''' means no row, and nothing happens. Otherwise, rows with at least two cells get a simulated
    ''' column-1 click so the preview follows the wheel, and the grid is redrawn either way.
    ''' </summary>
    Private Sub DGVFelder_MouseWheel(sender As Object, e As MouseEventArgs) Handles DGVFelder.MouseWheel
        Dim RowIndex As Integer

        RowIndex = PureLightGridMouseScroll(e, DGVFelder)
        If RowIndex >= 0 Then
            If DGVFelder.Rows(RowIndex).Cells.Count > 1 Then
                Dim ee As New PureComponents.EntrySet.Lists.LightGrid.CellClickEventArgs(DGVFelder.Rows(RowIndex).Cells(1))
                Call DGVFelder_CellClick(DGVFelder, ee)
            End If

            DGVFelder.Invalidate()
        End If
    End Sub


    ''' <summary>
    ''' Leaving any of the four option checkboxes saves the current field assignment through
    ''' FeldzuweisungSpeichern.
    ''' </summary>
    Private Sub Chkinaktiv_LostFocus(sender As Object, e As EventArgs) Handles Chkinaktiv.LostFocus
        FeldzuweisungSpeichern()
    End Sub

    Private Sub ChkHTML_LostFocus(sender As Object, e As EventArgs) Handles ChkHTML.LostFocus
        FeldzuweisungSpeichern()
    End Sub

    Private Sub ChkFeldNoUpdate_LostFocus(sender As Object, e As EventArgs) Handles ChkFeldNoUpdate.LostFocus
        FeldzuweisungSpeichern()
    End Sub


    Private Sub ChkHTML_Schriftart_LostFocus(sender As Object, e As EventArgs) Handles ChkHTML_Schriftart.LostFocus
        FeldzuweisungSpeichern()
    End Sub

    Private Sub Timer_VorschauDemoNr_Tick(sender As Object, e As EventArgs) Handles Timer_VorschauDemoNr.Tick
        ' The timer is stopped before the preview is rebuilt, so each start of the timer leads to
        ' only one update of the preview number.
        Timer_VorschauDemoNr.Stop()
        Call ComboVorschauDemoNr_Textchange()
    End Sub

    Private Sub LblFeldname_TextChanged(sender As Object, e As EventArgs) Handles LblFeldname.TextChanged
        If LupenFeldercheck Then Exit Sub
        ' Recolours the grid rows whose FELDZUWEISUNG column differs from the VORGABE column. Both
        ' column indexes are looked up in HashSpaltenindex. This is skipped while the full check
        ' is running.
        LightGrid_Unterschiede_einfaerben(DGVFelder, CInt(HashSpaltenindex("FELDZUWEISUNG")), CInt(HashSpaltenindex("VORGABE")), False)
    End Sub

End Class
