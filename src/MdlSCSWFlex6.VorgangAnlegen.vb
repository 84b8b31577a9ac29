' Imports one shop order into the ERP as a new document and returns its document number, or text
' starting with "-1" when it cannot. The function first looks for an existing link in the
' dictionary HashSWorderidBPBelegNr and in the CS_SC6 table. It then reads the order with one
' SELECT built from the configured field lists, works out the document type and the customer's ERP
' address, and evaluates the field assignments into a dictionary. Next it appends and posts the
' document, writes the field values in a second edit, and records the link. Shared state includes
' the datasets BPVorgang, BPAdressen and BPAnsprechpartner, MySQLDataset, the LL19 variables and
' the parameter SYNCZEIT_ADRESSEDOWN_LTZERFOLG, which several branches move back so that a later
' address sync can supply the customer.
Partial Module MdlSCSWFlex6
    ''' <summary>
    ''' Both ids are hex strings, since every query passes them to unhex. Control only moves
    ''' forward, using GoTo to one of two exits: EndeVorgangAnlegen returns the document number and
    ''' EndeErrorofVorgangAnlegen returns the "-1" text. An order that is already linked returns its
    ''' existing number without creating anything. A repeated call for the same order therefore
    ''' gives the same number, as long as the link and the document still exist.
    ''' </summary>
    Public Function BPVorgang_Anlegen60(SWOrderID As String, SWOrderVersionID As String) As String
        'SWOrderID: die Order ID aus Shopware
        'SWOrderVersionID: die VersionID der Bestellung, mit der die Daten aus dem Shop gelesen werden
        Dim Rueckgabewert As String = ""
        ' Starts as "-1". Every path to EndeVorgangAnlegen assigns it first, from the dictionary,
        ' from the stored link or from the newly appended document.
        Dim BPNeueVorgangBelegnr As String = "-1"
        Dim Sql_String_Search_OrderID As String = ""
        Dim Sync_Fehler_Protokoll_Text As String = ""
        Dim LastOrder_AnzDatasets As Integer = 0
        Dim LastOrder_Datarow As DataRow
        Dim SW_Bestellnummer As String = ""
        Dim i As Integer = 0
        ' Keys are document field names compared without regard to case, so a field assignment
        ' named "gspkz" and the key "GSPKZ" are one entry. Dictionary.Add throws on a key that is
        ' already present, which is why the lock handling below removes an entry before adding it
        ' again.
        Dim VorgHashtable As New System.Collections.Generic.Dictionary(Of String, Object)(System.StringComparer.OrdinalIgnoreCase)
        Dim VorgangAnzahlfelderint As Integer
        Dim VorgangUebergabeArray() As Object
        Dim VorgangFelderList As String
        Dim Vorgangsdatum_letzter_Abruf As Date
        Dim Vorgangsdatum_erster_Abruf As Date
        Dim Order_SWCustomerid As String = ""
        Dim Zw_Text As String = ""
        Dim Vorgangsdatum_verwenden As Date
        ' Decides whether the new document stays locked until all of its line items are imported.
        ' The lock fields themselves are added to the dictionary after the field assignments have
        ' been evaluated.
        Dim VorgangSperren As Boolean = CBool(FBHashGetProgrammParameter("VorgangSperrenBisKomplett", FBProgramParameterType.BOOLEAN))

        ' Inside the IDE the lock is always on, whatever the parameter says.
        If IsIde() Then
            VorgangSperren = True
        End If

        Dim Vorgang_Order_csid As String = ""
        Dim BPVorgang_KonstEZaehler As Integer = 0
        Dim Vorgang_Art_Berechnet As Integer = 0
        Dim Sql_String_Search_OrderID_erg As String = ""
        Dim Order_BPAnsprechID As Integer
        Dim Adresse_und_Kontakt_bereinigt As Boolean
        Dim FBZw_Formel As String = ""
        Dim Adressabruf_Parameterdatum As Date
        Dim Order_alsSWCustomerid_in_table_customer_dublette As String = ""
        ' Fallback auth id for orders without a usable b2b_auth_id. IntegerNotDBNull turns an
        ' unset value into 0. The B2B branch logs an error for a 0 default, and B2B_AuthID is then
        ' left at 0.
        Dim B2B_AuthID_DefaultValue As Integer = IntegerNotDBNull(FBGetProgrammParameter("AdrDwn_B2BDefaultAuthId", FBProgramParameterType.STRING, "APPPARAMETER", Nothing), 0)
        Dim B2B_AuthID As Integer = 0
        Dim b2bauth_id_string As String
        Dim b2b_json As New Chilkat.JsonObject
        ' Field and index of the document that hold the shop order id. Both are upper-cased and
        ' used only in the second search, when a linked document number cannot be found.
        Dim BPOrderFeld_WShopID As String = FBGetProgrammParameter("BPVorgang_WSHOPIDFeld", FBProgramParameterType.STRING, "APPPARAMETER", Nothing).ToString.ToUpper
        Dim BPOrderIndex_WShopID As String = FBGetProgrammParameter("BPVorgang_WSHOPIDIndex", FBProgramParameterType.STRING, "APPPARAMETER", Nothing).ToString.ToUpper
        ' Escaped copies for embedding in SQL string literals. The raw ids are still used in log
        ' texts and as dictionary keys.
        Dim SWOrderID_Sql As String = MySql.Data.MySqlClient.MySqlHelper.EscapeString(SWOrderID)
        Dim SWOrderVersionID_Sql As String = MySql.Data.MySqlClient.MySqlHelper.EscapeString(SWOrderVersionID)
        Dim Order_SWCustomerid_Sql As String = ""

        'Erst einmal checken, ob diese Bestellung nicht schon in der CS_SC6-Tabelle zu finden ist

        Sync_Fehler_Protokoll_Text = "SWOrderID: " + SWOrderID + " wird geprüft."

        Protokoll.WriteEntryProcedure(Sync_Fehler_Protokoll_Text, 999)

        ' The first check needs no query. The dictionary is filled after a successful creation and
        ' when a stored link is confirmed, so an earlier call in the same process stops here.
        If HashSWorderidBPBelegNr.ContainsKey(SWOrderID) Then
            BPNeueVorgangBelegnr = HashSWorderidBPBelegNr.Item(SWOrderID).ToString
            Sync_Fehler_Protokoll_Text = "Die Bestellung mit der OrderID: " + SWOrderID + " aus dem Shop wurde bereits im büro+ angelegt: " + BPNeueVorgangBelegnr
            ' Sync_Fehler_Protokoll_Text is written to the log at EndeVorgangAnlegen, so the
            ' message is composed before the jump.
            GoTo EndeVorgangAnlegen
        Else
            'Es wird geprüft, ob der Vorgang nicht schon irgendwann mal angelegt wurde - auch, wenn er dann in büro+ wieder gelöscht wurde.

            Sql_String_Search_OrderID = "Select bpid,reference,created_at from CS_SC6 where CS_SC6.swid='" + SWOrderID_Sql + "' and CS_SC6.swtable='order';"
            ' Loads the order's link rows into the CS_SC6 table of MySQLDataset. Only the first
            ' row is used if there are several.
            MySQLFillDataset("CS_SC6", 31, "", Sql_String_Search_OrderID, "")

            ' A CS_SC6 table that does not exist in the dataset is handled like an order without a
            ' link.
            If Not IsNothing(MySQLDataset.Tables("CS_SC6")) Then
                If MySQLDataset.Tables("CS_SC6").Rows.Count > 0 Then
                    LastOrder_Datarow = MySQLDataset.Tables("CS_SC6").Rows.Item(0)

                    Try
                        ' The reference is stored as "BPBELEGNR:" plus the document number
                        ' (see the CS_SC6 insert at the end of this function). That prefix is
                        ' 10 characters, so Mid from 11 returns the number, e.g. "BPBELEGNR:4711"
                        ' gives "4711".
                        BPNeueVorgangBelegnr = Mid(LastOrder_Datarow("reference").ToString, 11)
                    Catch ex As Exception
                        ' If reading the reference throws, the number becomes "FEHLER:" plus the
                        ' raw reference, and the key search below runs with that text.
                        BPNeueVorgangBelegnr = "FEHLER:" + LastOrder_Datarow("reference").ToString
                    End Try

                    Protokoll.WriteEntry("Der Vorgang zu dieser Bestellung scheint schon zu existieren: " + BPNeueVorgangBelegnr, 999)

                    ' The range is cleared so that the key search covers the whole dataset. The
                    ' same step comes before each key search on BPVorgang, BPAdressen and
                    ' BPAnsprechpartner in this function.
                    If BPVorgang.IsRanged Then BPVorgang.CancelRange()

                    ' The lookup pattern used throughout is: select the index, call SetKey, assign
                    ' the key field, then GotoKey, whose Boolean result tells whether a record was
                    ' found.
                    BPVorgang.Indices.Item("BelegNr").Select()
                    BPVorgang.SetKey()

                    BPVorgang.Fields.Item("BelegNr").AsString = BPNeueVorgangBelegnr

                    ' Found: the order counts as already imported. The number is stored in the
                    ' dictionary, which the check at the top showed does not hold this key, so Add
                    ' cannot collide. The function then returns the number as a success.
                    If BPVorgang.GotoKey Then
                        Sync_Fehler_Protokoll_Text = "Die Bestellung mit der OrderID: " + SWOrderID + " aus dem Shop wurde bereits im büro+ angelegt: VorgangID: " + LastOrder_Datarow("BPID").ToString + " BelegNr: " + BPNeueVorgangBelegnr + " Angelegt am: " + LastOrder_Datarow("created_at").ToString
                        HashSWorderidBPBelegNr.Add(key:=SWOrderID, value:=BPNeueVorgangBelegnr)
                        GoTo EndeVorgangAnlegen
                    Else
                        'Der Merker ist vorhanden, aber der Vorgang kann nicht gefunden werden.
                        Sync_Fehler_Protokoll_Text = "Den Vorgang: " + BPNeueVorgangBelegnr + " hätte es eigentlich geben sollen, denn zu diesem Vorgang wurden schon einmal Positionen hinzugefügt - es gibt ihn aber nicht!"
                        Protokoll.WriteEntry(Sync_Fehler_Protokoll_Text, 999)

                        If BPVorgang.IsRanged Then BPVorgang.CancelRange()

                        BPVorgang.First()
                        ' Second search, by the shop order id held in the configured field of the
                        ' document, in case the document exists under a different number than the
                        ' link says.
                        BPVorgang.Indices.Item(BPOrderIndex_WShopID).Select()
                        BPVorgang.SetKey()

                        BPVorgang.Fields.Item(BPOrderFeld_WShopID).AsString = SWOrderID

                        ' Only the first key field takes part, so the configured index may have
                        ' more fields than the order id.
                        BPVorgang.KeyFieldCount = 1

                        Protokoll.WriteEntry("Suche war mit Vorgang-Indexfeld: " + BPOrderIndex_WShopID + " im Feld: " + BPOrderFeld_WShopID, 10)

                        ' A document that carries the order id under another number is treated as
                        ' an error, not as a match. The function returns "-1", and the link row
                        ' stays in place, so later runs end here again.
                        If BPVorgang.GotoKey Then

                            Sync_Fehler_Protokoll_Text += vbNewLine + "Der Vorgang wurde nun mit der Belegnummer: " + BPVorgang.Fields.Item("Belegnr").Text + " entdeckt - hier wurde der Vorgang zu früh gewandelt - ein Hinzufügen von weiteren Positionen ist nicht möglich."

                            Protokoll.WriteErrorEntry(Sync_Fehler_Protokoll_Text)

                            Rueckgabewert = "-1 " + Sync_Fehler_Protokoll_Text

                            GoTo EndeErrorofVorgangAnlegen
                        End If

                        ' Neither the linked number nor the order id led to a document. The link
                        ' is therefore deleted below, and creation continues as for a new order.
                        Protokoll.WriteEntry("Der Vorgang konnte nicht gefunden werden - auch nicht über die Suche mit der SWORderID: " + SWOrderID + " Er wird doch neu angelegt.", 999)

                        'dann den Merker löschen - und es wird doch ein neuer Vorgang angelegt.
                        Sql_String_Search_OrderID = "delete from CS_SC6 where CS_SC6.swid='" + SWOrderID_Sql + "' and CS_SC6.swtable='order';"
                        ' Removes the stale link so the CS_SC6 lookup above no longer points to
                        ' the missing document. A new document is then created.
                        MySQLExecuteSQLNonQuery(Sql_String_Search_OrderID, False)

                    End If

                End If
            End If

        End If

        '*************************************************************************************************
        '******* B2B: die auth_id der Bestellung ermitteln

        B2B_AuthID = 0

        ' Without the B2B module, B2B_AuthID stays 0, and the order query gets no debtor contact
        ' columns, join or filter.
        If CSProgrammLizenz.ModulB2BVorgang Then
            Sql_String_Search_OrderID = "Select custom_fields FROM `order`"
            ' Shop ids arrive as hex strings and are stored as binary, hence unhex. The values
            ' were escaped at the top of the function because they are embedded as string
            ' literals.
            Sql_String_Search_OrderID += " where `order`.id = unhex('" + SWOrderID_Sql.ToLower + "')"
            Sql_String_Search_OrderID += " AND `order`.version_id=unhex('" + SWOrderVersionID_Sql.ToLower + "')"

            ' custom_fields of the order holds JSON. An empty result skips parsing and leads to
            ' the default id below.
            b2bauth_id_string = MySQLGetStringVALUE(Sql_String_Search_OrderID)

            If b2bauth_id_string <> "" Then
                Try
                    b2b_json.Load(b2bauth_id_string)
                    ' JSON that cannot be loaded throws and ends as 0 in the Catch. A stored value
                    ' of 0 is handled the same way as no value.
                    B2B_AuthID = IntegerNotDBNull(b2b_json.StringOf("b2b_auth_id"), 0)
                Catch ex As Exception
                    B2B_AuthID = 0
                End Try
            End If

            ' Example: custom_fields with b2b_auth_id 0 gives 0, so the default is taken. If the
            ' default is 0 as well, an error is logged and the B2B parts of the order query stay
            ' off.
            If B2B_AuthID = 0 Then
                Protokoll.WriteEntryProcedure("Bei dieser Bestellung sind diese Zusatzwerte hinterlegt: " + b2bauth_id_string + " Eine 'b2b_auth_id' kann nicht gefunden werden. Es wird die DefaultID verwendet: " + B2B_AuthID_DefaultValue.ToString, 999)
                If B2B_AuthID_DefaultValue = 0 Then Protokoll.WriteErrorEntry("Es wurde keine Standardvorgabe für b2b_auth_id gefunden. Adresse --> Allgemein --> B2B Suite")
                B2B_AuthID = B2B_AuthID_DefaultValue
            Else

                ' Checks that the auth id belongs to a debtor contact, reading a result of 0 as no
                ' contact. Example: b2b_auth_id 17 with no b2b_debtor_contact row gives 0, and the
                ' default replaces 17.
                Sql_String_Search_OrderID = "Select id from `b2b_debtor_contact` where auth_id=" + B2B_AuthID.ToString + ";"

                Dim AuthIDlongtest As Long
                AuthIDlongtest = MySQLGetLongVALUE(Sql_String_Search_OrderID)
                Protokoll.WriteEntry(Sql_String_Search_OrderID, 10)

                ' A nonzero auth_id with no debtor contact is replaced by the default, so the
                ' b2b_debtor_contact join below has a chance to match.
                If AuthIDlongtest = 0 Then
                    Protokoll.WriteEntry("Bei dieser Bestellung wurde die auth_id: " + B2B_AuthID.ToString + " gefunden - die gibt es aber gar nicht. Es wird die Standard-Auth-ID verwendet.", 999)
                    B2B_AuthID = B2B_AuthID_DefaultValue
                End If
            End If
        End If


        '***********************************************************************************************
        Sql_String_Search_OrderID = "Select"

        ' Builds the SELECT list from the field lists used by the field assignments. Each column
        ' gets the alias table prefix, underscore, field name; for example, ORDER_NUMBER becomes
        ' order_ORDER_NUMBER. These aliases become variables for the formulas and are the names by
        ' which the row is read below.
        For Each Feldname As String In Used_Order_FeldnamenListe
            ' The "HEX_" prefix marks a binary id column. Mid from 5 strips the four characters,
            ' and the value is returned as lowercase hex. Example: HEX_ID selects
            ' lower(hex(`order`.`ID`)) as order_ID.
            If Feldname.StartsWith("HEX_") Then
                Sql_String_Search_OrderID += " lower(hex(`order`.`" + Mid(Feldname, 5) + "`)) as order_" + Mid(Feldname, 5) + ","
            Else
                Sql_String_Search_OrderID += " `order`.`" + Feldname + "` as order_" + Feldname + ","
            End If
        Next

        ' The customer id read later under ordercustomer_customer_id comes from this loop. Later
        ' steps pass it to unhex and compare it with hex(id), so it is used in hex form.
        For Each Feldname As String In Used_OrderCustomer_FeldnamenListe
            If Feldname.StartsWith("HEX_") Then
                Sql_String_Search_OrderID += " lower(hex(`order_customer`.`" + Mid(Feldname, 5) + "`)) as ordercustomer_" + Mid(Feldname, 5) + ","
            Else
                Sql_String_Search_OrderID += " `order_customer`.`" + Feldname + "` as ordercustomer_" + Feldname + ","
            End If
        Next

        For Each Feldname As String In Used_OrderDelivery_FeldnamenListe
            If Feldname.StartsWith("HEX_") Then
                Sql_String_Search_OrderID += " lower(hex(`order_delivery`.`" + Mid(Feldname, 5) + "`)) as orderdelivery_" + Mid(Feldname, 5) + ","
            Else
                Sql_String_Search_OrderID += " `order_delivery`.`" + Feldname + "` as orderdelivery_" + Feldname + ","
            End If

        Next

        For Each Feldname As String In Used_OrderBillingAddress_FeldnamenListe
            If Feldname.StartsWith("HEX_") Then
                Sql_String_Search_OrderID += " lower(hex(`order_billingaddress`.`" + Mid(Feldname, 5) + "`)) as orderbillingaddress_" + Mid(Feldname, 5) + ","
            Else
                ' COUNTRYSTATE_SHORTCODE is not a column of order_address. The short code is
                ' always taken from the joined country_state below, whether or not the list
                ' contains it.
                If Feldname <> "COUNTRYSTATE_SHORTCODE" Then Sql_String_Search_OrderID += " `order_billingaddress`.`" + Feldname + "` as orderbillingaddress_" + Feldname + ","
            End If

        Next
        Sql_String_Search_OrderID += " `orderbillingcs`.`short_code` as orderbillingaddress_countrystate_shortcode,"

        For Each Feldname As String In Used_OrderShippingAddress_FeldnamenListe
            If Feldname.StartsWith("HEX_") Then
                Sql_String_Search_OrderID += " lower(hex(`order_shippingaddress`.`" + Mid(Feldname, 5) + "`)) as ordershippingaddress_" + Mid(Feldname, 5) + ","
            Else
                If Feldname <> "COUNTRYSTATE_SHORTCODE" Then Sql_String_Search_OrderID += " `order_shippingaddress`.`" + Feldname + "` as ordershippingaddress_" + Feldname + ","
            End If

        Next
        Sql_String_Search_OrderID += " `ordershippingcs`.`short_code` as ordershippingaddress_countrystate_shortcode,"

        For Each Feldname As String In Used_OrderTransaction_FeldnamenListe
            If Feldname.StartsWith("HEX_") Then
                Sql_String_Search_OrderID += " lower(hex(`order_transaction`.`" + Mid(Feldname, 5) + "`)) as ordertransaction_" + Mid(Feldname, 5) + ","
            Else
                ' A transaction that was never updated falls back to its created_at, so it still
                ' has a date to sort by.
                If Feldname.ToLower = "updated_at" Then
                    Sql_String_Search_OrderID += " if(`order_transaction`.`UPDATED_AT` IS NULL, `order_transaction`.`CREATED_AT`, `order_transaction`.`UPDATED_AT`) as ordertransaction_updatedat,"
                Else
                    Sql_String_Search_OrderID += " `order_transaction`.`" + Feldname + "` as ordertransaction_" + Feldname + ","
                End If
            End If

        Next

        ' Debtor contact columns are selected under the same condition as the b2b_debtor_contact
        ' join below, so they never refer to a table that is not joined.
        If B2B_AuthID > 0 Then
            For Each Feldname As String In Used_B2BDEBTORCONTACT_Feldnamenliste
                If Feldname.StartsWith("HEX_") Then
                    Sql_String_Search_OrderID += " lower(hex(`b2b_debtor_contact`.`" + Mid(Feldname, 5) + "`)) as b2bdebtorcontact_" + Mid(Feldname, 5) + ","
                Else
                    Sql_String_Search_OrderID += " `b2b_debtor_contact`.`" + Feldname + "` as b2bdebtorcontact_" + Feldname + ","
                End If
            Next
        End If


        ' Each loop leaves a comma after its last column, and only the final one is removed. The
        ' two country state columns are always added, so the SELECT list is never empty, even with
        ' empty field lists.
        If Sql_String_Search_OrderID.EndsWith(",") Then Sql_String_Search_OrderID = Left(Sql_String_Search_OrderID, Sql_String_Search_OrderID.Length - 1)
        Sql_String_Search_OrderID += " FROM"
        Sql_String_Search_OrderID += " `order`"
        ' Each joined order table is limited to the version id that was passed in, so rows of
        ' other versions of the same order are not mixed into the result.
        Sql_String_Search_OrderID += " LEFT OUTER JOIN `order_customer` ON (`order`.`id` = `order_customer`.`order_id` AND order_customer.order_version_id = unhex('" + SWOrderVersionID_Sql.ToLower + "'))"
        Sql_String_Search_OrderID += " LEFT OUTER JOIN `order_delivery` ON (`order`.`id` = `order_delivery`.`order_id` and order_delivery.order_version_id= unhex('" + SWOrderVersionID_Sql.ToLower + "') )"
        Sql_String_Search_OrderID += " LEFT OUTER JOIN `order_address` `order_billingaddress` ON (`order`.`billing_address_id` = `order_billingaddress`.`id` and order_billingaddress.order_version_id = unhex('" + SWOrderVersionID_Sql.ToLower + "') )"
        ' The shipping address is reached through order_delivery rather than the order. Without a
        ' delivery row, all shipping columns and the shipping country state come back NULL.
        Sql_String_Search_OrderID += " LEFT OUTER JOIN `order_address` `order_shippingaddress` ON (`order_delivery`.`shipping_order_address_id` = `order_shippingaddress`.`id` and order_shippingaddress.order_version_id = unhex('" + SWOrderVersionID_Sql.ToLower + "') )"
        ' country_state is joined twice under separate aliases, one per address, so billing and
        ' shipping short codes can differ within the same row.
        Sql_String_Search_OrderID += " Left OUTER JOIN `country_state` AS orderbillingcs ON (`order_billingaddress`.`country_state_id` = `orderbillingcs`.`id`)"
        Sql_String_Search_OrderID += " Left OUTER JOIN `country_state` as ordershippingcs ON (`order_shippingaddress`.`country_state_id` = `ordershippingcs`.`id`)"

        ' The primary transaction column is used only when the schema has it. Otherwise all
        ' transactions of the order are joined and the sort below picks the newest.
        If Das_Shopware_Feld_Ist_Vorhanden.Contains("order.primary_order_transaction_id") Then
            Sql_String_Search_OrderID += " LEFT OUTER JOIN `order_transaction` ON (`order`.`primary_order_transaction_id` = `order_transaction`.`id` and order_transaction.order_version_id=unhex('" + SWOrderVersionID_Sql.ToLower + "') )"
        Else
            Sql_String_Search_OrderID += " LEFT OUTER JOIN `order_transaction` ON (`order`.`id` = `order_transaction`.`order_id` and order_transaction.order_version_id=unhex('" + SWOrderVersionID_Sql.ToLower + "') )"
        End If

        If B2B_AuthID > 0 Then
            'Der B2B-Kontakt zur auth_id
            Sql_String_Search_OrderID += " LEFT OUTER JOIN `b2b_debtor_contact` ON (`b2b_debtor_contact`.`auth_id` = " + B2B_AuthID.ToString + ")"
        End If

        ' Restricts the result to the one order and version passed in. Because all other tables
        ' are left joined, only a missing order, or the B2B filter, can leave zero rows.
        Sql_String_Search_OrderID += " where `order`.id = unhex('" + SWOrderID_Sql.ToLower + "')"
        Sql_String_Search_OrderID += " AND `order`.version_id=unhex('" + SWOrderVersionID_Sql.ToLower + "')"

        If B2B_AuthID > 0 Then
            ' This WHERE filter removes the whole row when no debtor contact has this auth_id.
            ' The order is then reported as missing by the row-count check below. Only non-default
            ' ids are checked against the contact table in the auth_id check above.
            Sql_String_Search_OrderID += " AND `b2b_debtor_contact`.`auth_id` = " + B2B_AuthID.ToString + " "
        End If

        ' This sort uses the alias built in the transaction field loop above, which exists only
        ' when updated_at is in the transaction field list. LIMIT 1 keeps the newest transaction
        ' when several delivery or transaction rows join to the order.
        Sql_String_Search_OrderID += " order BY ordertransaction_updatedat DESC LIMIT 1;"

        ' The full statement is logged so that a failing or empty query can be run again by hand.
        ' Both error exits below also append it to the log text.
        Protokoll.WriteEntryProcedure(Sql_String_Search_OrderID, 10)

        'Der Vorgang wird eingelesen - dabei werden alle Felder gelesen, die in den Feldzuweisungen verwendet werden.

        If Not MySQLFillDataset("order", 30, "", Sql_String_Search_OrderID, "") Then
            ' MySQLFillDataset returning False means the query itself failed. The return text
            ' carries only the message, while the error log also receives the SQL.
            Sync_Fehler_Protokoll_Text = "Da stimmt was nicht beim Versuch den Vorgang aus dem Shop mit der Order ID: " + SWOrderID + " zu laden - die SQL Abfrage zum Einlesen der Felder hat einen Fehler ausgegeben."
            Rueckgabewert = "-1 " + Sync_Fehler_Protokoll_Text
            Sync_Fehler_Protokoll_Text += vbNewLine
            Sync_Fehler_Protokoll_Text += Sql_String_Search_OrderID
            Protokoll.WriteErrorEntry(Sync_Fehler_Protokoll_Text)
            GoTo EndeErrorofVorgangAnlegen
        End If

        Try
            ' A table that is missing after the fill throws here and counts as zero rows.
            LastOrder_AnzDatasets = MySQLDataset.Tables("order").Rows.Count
        Catch ex As Exception
            LastOrder_AnzDatasets = 0
        End Try

        If LastOrder_AnzDatasets = 0 Then
            Sync_Fehler_Protokoll_Text = "Da stimmt was nicht beim Versuch den Vorgang aus dem Shop mit der Order ID: " + SWOrderID + " zu laden - die Bestellung im Shop gibt es nicht! (Anzahl=0)"
            Rueckgabewert = "-1 " + Sync_Fehler_Protokoll_Text
            Sync_Fehler_Protokoll_Text += vbNewLine
            Sync_Fehler_Protokoll_Text += Sql_String_Search_OrderID
            Protokoll.WriteErrorEntry(Sync_Fehler_Protokoll_Text)
            GoTo EndeErrorofVorgangAnlegen
        End If

        '********************

        LL19.LL.Variables.AddFromDataRow(MySQLDataset.Tables("order").Rows.Item(0))

        ' The order number is used only in log texts. It is trimmed, and a NULL gives an empty
        ' string.
        SW_Bestellnummer = StringNOTDBNull(MySQLDataset.Tables("order").Rows.Item(0)("order_ORDER_NUMBER"), "").Trim
        Sync_Fehler_Protokoll_Text = "Vorgang (" + SW_Bestellnummer + ") wird angelegt"

        Protokoll.WriteEntryProcedure(Sync_Fehler_Protokoll_Text, 999)

        'hier wird die Vorgangsart berechnet.

        FBZw_Formel = FBGetOneStringValue("Select Feldzuweisung from Feldzuweisungen where Feldzuweisungen.Feldname='ART' and Feldzuweisungen.Zieltabelle='VORGANG'", "FEHLERFEHLERFEHLER", Nothing)

        ' The document type passed to Append comes only from the assignment for field ART of table
        ' VORGANG, so without it no document can be created.
        If FBZw_Formel = "" Then
            Sync_Fehler_Protokoll_Text = "Kann keine Feldzuweisung im Feld 'ART' - Tabelle Vorgang finden - somit kann kein Vorgang angelegt werden."
            Rueckgabewert = "-1 " + Sync_Fehler_Protokoll_Text
            GoTo EndeErrorofVorgangAnlegen
        End If


        Try
            ' The formula is evaluated against the order variables just added from the row, and
            ' the result is converted with CInt. A result that cannot be converted throws and is
            ' reported together with the formula. Example: a formula yielding "1" gives document
            ' type 1.
            Vorgang_Art_Berechnet = CInt(LL19.LL.EvaluateExpression(FBZw_Formel, True))
        Catch exVorgangArtbestimmen As Exception
            Sync_Fehler_Protokoll_Text = "Vorgangart bestimmen: " + vbNewLine + exVorgangArtbestimmen.Message + vbNewLine + "Kann die Formel nicht auflösen!" + vbNewLine + FBZw_Formel
            Rueckgabewert = "-1 " + Sync_Fehler_Protokoll_Text
            GoTo EndeErrorofVorgangAnlegen
        End Try


        Order_SWCustomerid = StringNOTDBNull(MySQLDataset.Tables("order").Rows.Item(0)("ordercustomer_customer_id"), "")
        Order_SWCustomerid_Sql = MySql.Data.MySqlClient.MySqlHelper.EscapeString(Order_SWCustomerid)

        ' An order whose order_customer row is missing, or has no customer id, ends here. Unlike
        ' the address cases below, it returns "-1" without touching the address sync date.
        If Order_SWCustomerid.Trim = "" Then
            Sync_Fehler_Protokoll_Text = "Zu dem Vorgang: " + SWOrderID + " (" + SW_Bestellnummer + ") konnte kein Kunde im Webshop gefunden werden - dieses Konstrukt kann und darf es so eigentlich nicht geben." + vbNewLine
            Sync_Fehler_Protokoll_Text += "Dieser Vorgang kann durch SC6 niemals reingeladen werden - hier kann nur manuell korrigiert werden."
            Rueckgabewert = "-1 " + Sync_Fehler_Protokoll_Text
            GoTo EndeErrorofVorgangAnlegen
        End If

        'Prüfung: die Adresse muss im büro+ vorhanden sein.
        'Falls die Adresse noch nicht eingelesen wurde, wird der Vorgang zurückgestellt und das Adressabholdatum zurückgesetzt.

        Sql_String_Search_OrderID_erg = ""

        ' The customer link stores "BPADRNR:" plus the address number in reference and the
        ' contact id in bpid (read in the contact check below).
        Sql_String_Search_OrderID = "Select reference from CS_SC6 where CS_SC6.swid='" + Order_SWCustomerid_Sql + "' and CS_SC6.swtable='customer';"

        ' The link's reference decides the branch. Text starting with "BPADRNR:" means the
        ' customer was imported; anything else, including an empty result, falls through to the
        ' not-imported branch further down.
        Sql_String_Search_OrderID_erg = MySQLGetStringVALUE(Sql_String_Search_OrderID)

        Protokoll.WriteEntry("Die Vorgangart: " + Vorgang_Art_Berechnet.ToString + " wird angelegt für die Shopware Customer-ID: " + Order_SWCustomerid + " --> büro+ Adressnummer: " + Sql_String_Search_OrderID_erg, 999)

        If Sql_String_Search_OrderID_erg.StartsWith("BPADRNR:") Then
            ' Mid from 9 drops the eight-character prefix. Example: "BPADRNR:10023" gives "10023".
            Sql_String_Search_OrderID_erg = Mid$(Sql_String_Search_OrderID_erg, 9).Trim 'hier steht die Adressnummer drin.
            'Prüfung, ob diese Adresse noch zu finden ist.

            If BPAdressen.IsRanged Then BPAdressen.CancelRange()

            BPAdressen.Indices.Item("Nr").Select()
            BPAdressen.SetKey()

            BPAdressen.Fields.Item("AdrNr").AsString = Sql_String_Search_OrderID_erg

            ' The linked address no longer exists. The link and cached contact are dropped,
            ' and the address sync date is moved back to the customer's login date so the next
            ' address sync fetches this customer again. The order is deferred.
            If BPAdressen.GotoKey = False Then
                Protokoll.WriteErrorEntry("Laut interner Datenbank sollte es die Adressnummer: " + Sql_String_Search_OrderID_erg + " im büro+ geben - gibt es aber nicht. Eine neue Adresse wird beim nächsten Sync angelegt.")

                Sql_String_Search_OrderID = "delete from CS_SC6 where CS_SC6.swid='" + Order_SWCustomerid_Sql + "' and CS_SC6.swtable='customer';"
                If HashSWCustomeridBPAspID.Contains(Order_SWCustomerid) Then
                    HashSWCustomeridBPAspID.Remove(Order_SWCustomerid)
                End If

                MySQLExecuteSQLNonQuery(Sql_String_Search_OrderID, False)
                Protokoll.WriteEntry(Sql_String_Search_OrderID, 10)

                'Den letzten Adressabruf zurücksetzen auf das Login- bzw. Anlage-/Änderungsdatum des Kunden

                Sql_String_Search_OrderID = "Select coalesce(date_format(last_login,'%d.%m.%Y %H:%i:%S'),'01.01.1900 00:00:00') as last_login from customer where customer.id=unhex('" + Order_SWCustomerid_Sql + "');"
                Protokoll.WriteEntry(Sql_String_Search_OrderID, 10)

                ' coalesce turns a NULL date into 01.01.1900, so a year of 1900 in the checks
                ' below is read as an empty column.
                Vorgangsdatum_letzter_Abruf = MySQLGetDateVALUE(Sql_String_Search_OrderID)
                Protokoll.WriteEntry(Vorgangsdatum_letzter_Abruf.ToString, 10)

                Sql_String_Search_OrderID = "Select coalesce(date_format(first_login,'%d.%m.%Y %H:%i:%S'),'01.01.1900 00:00:00') as first_login from customer where customer.id=unhex('" + Order_SWCustomerid_Sql + "');"
                Protokoll.WriteEntry(Sql_String_Search_OrderID, 10)

                Vorgangsdatum_erster_Abruf = MySQLGetDateVALUE(Sql_String_Search_OrderID)
                Protokoll.WriteEntry(Vorgangsdatum_erster_Abruf.ToString, 10)

                ' created_at and updated_at are used only when both login dates are empty. If
                ' those are empty as well, the order fails with an error and the sync date is left
                ' as it is.
                If (Year(Vorgangsdatum_erster_Abruf) = 1900 And Year(Vorgangsdatum_letzter_Abruf) = 1900) Then
                    'Datumsabfrage nach 'created_at' bzw. 'updated_at'
                    Sql_String_Search_OrderID = "Select coalesce(date_format(created_at,'%d.%m.%Y %H:%i:%S'),'01.01.1900 00:00:00') as first_login from customer where customer.id=unhex('" + Order_SWCustomerid_Sql + "');"
                    Vorgangsdatum_erster_Abruf = MySQLGetDateVALUE(Sql_String_Search_OrderID)

                    Sql_String_Search_OrderID = "Select coalesce(date_format(updated_at,'%d.%m.%Y %H:%i:%S'),'01.01.1900 00:00:00') as last_login from customer where customer.id=unhex('" + Order_SWCustomerid_Sql + "');"
                    Vorgangsdatum_letzter_Abruf = MySQLGetDateVALUE(Sql_String_Search_OrderID)

                    If (Year(Vorgangsdatum_erster_Abruf) = 1900 And Year(Vorgangsdatum_letzter_Abruf) = 1900) Then

                        Sync_Fehler_Protokoll_Text = "(1) Gravierender Datenbankfehler: Bei dem Kunden mit der ID: " + Order_SWCustomerid + " ist das LASTLOGIN Datum und das FIRSTLOGINDATUM nicht vorhanden Ebenso gibt es kein 'created_at' und 'updated_at' Datum. Der Datensatz kann nicht geprüft werden. Setzen Sie mind. eines der Datum auf einen aktuellen Wert."
                        Protokoll.WriteErrorEntry(Sync_Fehler_Protokoll_Text)
                        Rueckgabewert = "-1 " + Sync_Fehler_Protokoll_Text
                        GoTo EndeErrorofVorgangAnlegen
                    Else
                        'Es gibt kein Logindatum in der Tabelle customer - verwendet wird created_at bzw. updated_at.
                        Sync_Fehler_Protokoll_Text = "(2) Gravierender Datenbankfehler: Bei dem Kunden mit der ID: " + Order_SWCustomerid + " ist das LASTLOGIN Datum und das FIRSTLOGINDATUM nicht vorhanden. Als Datum wurde nun das 'created_at' bzw. 'updated_at' Datum verwendet."
                        Protokoll.WriteEntry(Sync_Fehler_Protokoll_Text, 999)
                    End If
                End If

                'Von den beiden Daten wird das größere das neue letzte Adressabholdatum.
                Vorgangsdatum_verwenden = If(Vorgangsdatum_letzter_Abruf > Vorgangsdatum_erster_Abruf, Vorgangsdatum_letzter_Abruf, Vorgangsdatum_erster_Abruf)

                ' The later of the two dates is used. When only one is set, the other is in year
                ' 1900, so the set one wins.
                Protokoll.WriteEntry("Das Adressabholdatum wird gestellt auf: " + Vorgangsdatum_verwenden.ToString, 10)

                ' As in the branch for an address not found in büro+ below, the date is only
                ' ever moved back, never forward.
                If CDate(FBGetProgrammParameter("SYNCZEIT_ADRESSEDOWN_LTZERFOLG", FBProgramParameterType.DATE, "APPPARAMETER", Nothing)) > Vorgangsdatum_verwenden Then
                    FBSetProgrammParameter("SYNCZEIT_ADRESSEDOWN_LTZERFOLG", FBProgramParameterType.DATE, Vorgangsdatum_verwenden, "APPPARAMETER", Nothing)
                End If

                Sync_Fehler_Protokoll_Text = "Der Vorgang: " + SW_Bestellnummer + " wird bis zum nächsten Abgleich zurückgestellt. (Kunden-Lastlogin stimmte nicht)"
                Rueckgabewert = "-1 " + Sync_Fehler_Protokoll_Text
                GoTo EndeErrorofVorgangAnlegen

            Else
                ' The prefix is put back so the two BPADRNR: checks below treat the address
                ' as found. It is stripped for good after those checks.
                Sql_String_Search_OrderID_erg = "BPADRNR:" + Sql_String_Search_OrderID_erg
            End If
        End If

        ' Second check for an imported customer: the contact id stored in the link's bpid must
        ' exist and belong to the same address. A bpid of 0 skips this check, and the order
        ' continues with the address alone.
        If Sql_String_Search_OrderID_erg.StartsWith("BPADRNR:") Then
            'Prüfung, ob diese Kontakt-ID noch zu finden ist.
            Sql_String_Search_OrderID = "Select bpid from CS_SC6 where CS_SC6.swid='" + Order_SWCustomerid_Sql + "' and CS_SC6.swtable='customer';"
            Order_BPAnsprechID = CInt(MySQLGetLongVALUE(Sql_String_Search_OrderID))
            If Order_BPAnsprechID <> 0 Then
                Protokoll.WriteEntry("Gefundene AnsprechpartnerID (CS_SC6: swid=" + Order_SWCustomerid + " swtable=customer): " + Order_BPAnsprechID.ToString, 999)
                Adresse_und_Kontakt_bereinigt = False

                If BPAnsprechpartner.IsRanged Then BPAnsprechpartner.CancelRange()

                'Adresse und Ansprechpartner müssen zueinander passen (z.B. nach dem Zusammenfassen von Adressen im büro+ nicht mehr der Fall).
                BPAnsprechpartner.Indices.Item("ID").Select()
                BPAnsprechpartner.SetKey()
                BPAnsprechpartner.Fields.Item("ID").AsInteger = Order_BPAnsprechID

                ' Example: the link gives address 10023 but the contact's AdrNr is 10045. This is
                ' a mismatch, so the link and dictionary entry are dropped, the sync date is moved
                ' back and the order is deferred.
                If BPAnsprechpartner.GotoKey Then
                    Zw_Text = Mid$(Sql_String_Search_OrderID_erg, 9).Trim

                    If StringNOTDBNull(BPAnsprechpartner.Fields.Item("AdrNr").Text, "") <> Zw_Text Then
                        Meldung = "Die in der CS_SC6 Tabelle hinterlegten Daten zur Adresse sind unstimmig. Die Adressnummer besagt Adresse: " + Zw_Text + " - beim Ansprechpartner zeigt es aber auf Adresse: " + StringNOTDBNull(BPAnsprechpartner.Fields.Item("AdrNr").Text, "") + " Die Zuweisung wird entfernt und das Abholen der Adresse erneut angeschuckt." + vbNewLine
                        Meldung += "Das kann vorkommen, wenn Adressen im büro+ zusammengefasst werden, was nicht zugelassen ist!"
                        Protokoll.WriteErrorEntry(Meldung)
                        Adresse_und_Kontakt_bereinigt = True
                    End If
                Else
                    Meldung = "Die in der CS_SC6 Tabelle hinterlegten Daten zur Adresse sind unstimmig. Die Adressnummer besagt Adresse: " + Zw_Text + " - beim Ansprechpartner ist die ID: " + Order_BPAnsprechID.ToString + " hinterlegt - diese ID gibt es aber nicht. Die Zuweisung wird entfernt und das Abholen der Adresse erneut angeschuckt." + vbNewLine
                    Meldung += "Das kann vorkommen, wenn Adressen im büro+ zusammengefasst werden, was nicht zugelassen ist!"
                    Protokoll.WriteErrorEntry(Meldung)
                    Adresse_und_Kontakt_bereinigt = True
                End If

                ' Same reset as for a missing address above: drop the customer link and cache
                ' entry, move the address sync date back, and defer the order.
                If Adresse_und_Kontakt_bereinigt Then
                    'Merker in der Tabelle CS_SC6 löschen - danach wird ein neuer Datensatz angelegt.
                    Sql_String_Search_OrderID = "delete from CS_SC6 where CS_SC6.swid='" + Order_SWCustomerid_Sql + "' and CS_SC6.swtable='customer';"
                    MySQLExecuteSQLNonQuery(Sql_String_Search_OrderID, False)
                    If HashSWCustomeridBPAspID.Contains(Order_SWCustomerid) Then
                        HashSWCustomeridBPAspID.Remove(Order_SWCustomerid)
                    End If
                    Protokoll.WriteEntry(Sql_String_Search_OrderID, 10)
                    'Den letzten Adressabruf zurücksetzen auf das Login- bzw. Anlage-/Änderungsdatum des Kunden
                    Sql_String_Search_OrderID = "Select coalesce(date_format(last_login,'%d.%m.%Y %H:%i:%S'),'01.01.1900 00:00:00') as last_login from customer where customer.id=unhex('" + Order_SWCustomerid_Sql + "');"
                    Protokoll.WriteEntry(Sql_String_Search_OrderID, 10)

                    Vorgangsdatum_letzter_Abruf = MySQLGetDateVALUE(Sql_String_Search_OrderID)
                    Protokoll.WriteEntry(Vorgangsdatum_letzter_Abruf.ToString, 10)

                    Sql_String_Search_OrderID = "Select coalesce(date_format(first_login,'%d.%m.%Y %H:%i:%S'),'01.01.1900 00:00:00') as first_login from customer where customer.id=unhex('" + Order_SWCustomerid_Sql + "');"
                    Protokoll.WriteEntry(Sql_String_Search_OrderID, 10)

                    Vorgangsdatum_erster_Abruf = MySQLGetDateVALUE(Sql_String_Search_OrderID)
                    Protokoll.WriteEntry(Vorgangsdatum_erster_Abruf.ToString, 10)

                    If (Year(Vorgangsdatum_erster_Abruf) = 1900 And Year(Vorgangsdatum_letzter_Abruf) = 1900) Then
                        'Datumsabfrage nach 'created_at' bzw. 'updated_at'
                        Sql_String_Search_OrderID = "Select coalesce(date_format(created_at,'%d.%m.%Y %H:%i:%S'),'01.01.1900 00:00:00') as first_login from customer where customer.id=unhex('" + Order_SWCustomerid_Sql + "');"
                        Vorgangsdatum_erster_Abruf = MySQLGetDateVALUE(Sql_String_Search_OrderID)

                        Sql_String_Search_OrderID = "Select coalesce(date_format(updated_at,'%d.%m.%Y %H:%i:%S'),'01.01.1900 00:00:00') as last_login from customer where customer.id=unhex('" + Order_SWCustomerid_Sql + "');"

                        Vorgangsdatum_letzter_Abruf = MySQLGetDateVALUE(Sql_String_Search_OrderID)

                        If (Year(Vorgangsdatum_erster_Abruf) = 1900 And Year(Vorgangsdatum_letzter_Abruf) = 1900) Then
                            Sync_Fehler_Protokoll_Text = "(1) Gravierender Datenbankfehler: Bei dem Kunden mit der ID: " + Order_SWCustomerid + " ist das LASTLOGIN Datum und das FIRSTLOGINDATUM nicht vorhanden Ebenso gibt es kein 'created_at' und 'updated_at' Datum. Der Datensatz kann nicht geprüft werden. Setzen Sie mind. eines der Datum auf einen aktuellen Wert."
                            Protokoll.WriteErrorEntry(Sync_Fehler_Protokoll_Text)
                            Rueckgabewert = "-1 " + Sync_Fehler_Protokoll_Text
                            GoTo EndeErrorofVorgangAnlegen
                        Else
                            'Es gibt kein Logindatum in der Tabelle customer - verwendet wird created_at bzw. updated_at.
                            Sync_Fehler_Protokoll_Text = "(2) Gravierender Datenbankfehler: Bei dem Kunden mit der ID: " + Order_SWCustomerid + " ist das LASTLOGIN Datum und das FIRSTLOGINDATUM nicht vorhanden. Als Datum wurde nun das 'created_at' bzw. 'updated_at' Datum verwendet."
                            Protokoll.WriteEntry(Sync_Fehler_Protokoll_Text, 999)
                        End If
                    End If

                    'Von den beiden Daten wird das größere das neue letzte Adressabholdatum.

                    Vorgangsdatum_verwenden = If(Vorgangsdatum_letzter_Abruf > Vorgangsdatum_erster_Abruf, Vorgangsdatum_letzter_Abruf, Vorgangsdatum_erster_Abruf)

                    Protokoll.WriteEntry("Das Adressabholdatum wird gestellt auf: " + Vorgangsdatum_verwenden.ToString, 10)

                    If CDate(FBGetProgrammParameter("SYNCZEIT_ADRESSEDOWN_LTZERFOLG", FBProgramParameterType.DATE, "APPPARAMETER", Nothing)) > Vorgangsdatum_verwenden Then
                        FBSetProgrammParameter("SYNCZEIT_ADRESSEDOWN_LTZERFOLG", FBProgramParameterType.DATE, Vorgangsdatum_verwenden, "APPPARAMETER", Nothing)
                    End If

                    Sync_Fehler_Protokoll_Text = "Der Vorgang: " + SW_Bestellnummer + " wird bis zum nächsten Abgleich zurückgestellt. (Interne Zuweisung der Adressen stimmte nicht)"
                    Rueckgabewert = "-1 " + Sync_Fehler_Protokoll_Text
                    GoTo EndeErrorofVorgangAnlegen

                End If

            End If

        End If

        ' Reached when the customer has no link, or a reference without the prefix. The shop
        ' customer must exist; after that, the address sync date is moved back so the next address
        ' sync imports the customer, and the order returns "-1".
        If Not Sql_String_Search_OrderID_erg.StartsWith("BPADRNR:") Then
            'Adresse ist im büro+ nicht vorhanden - es wird geprüft, ob es den Kunden im Shop gibt.

            Sql_String_Search_OrderID = "Select hex(id) from customer where customer.id=unhex('" + Order_SWCustomerid_Sql + "');"

            ' MySQL's hex returns uppercase, so both sides are lowercased before comparing. An
            ' empty result for a customer that does not exist does not equal the non-empty id
            ' checked at the start.
            Zw_Text = MySQLGetStringVALUE(Sql_String_Search_OrderID)

            If Zw_Text.ToLower <> Order_SWCustomerid.ToLower Then
                Sync_Fehler_Protokoll_Text = "Zu dem Vorgang: " + SWOrderID + " (" + SW_Bestellnummer + ") konnte kein Kunde im Webshop gefunden werden - dieses Konstrukt kann und darf es so eigentlich nicht geben." + vbNewLine
                Sync_Fehler_Protokoll_Text += "Dieser Vorgang kann durch SC6 niemals reingeladen werden - hier kann nur manuell korrigiert werden."
                Rueckgabewert = "-1 " + Sync_Fehler_Protokoll_Text
                GoTo EndeErrorofVorgangAnlegen
            End If

            ' The dates are read in a different order than in the branches above, but the result
            ' is the same rule: the later date wins, with created_at and updated_at used only when
            ' both login dates are empty.
            Sql_String_Search_OrderID = "Select coalesce(date_format(first_login,'%d.%m.%Y %H:%i:%S'),'01.01.1900 00:00:00') as first_login from customer where customer.id=unhex('" + Order_SWCustomerid_Sql + "');"

            Vorgangsdatum_erster_Abruf = MySQLGetDateVALUE(Sql_String_Search_OrderID)

            Sql_String_Search_OrderID = "Select coalesce(date_format(last_login,'%d.%m.%Y %H:%i:%S'),'01.01.1900 00:00:00') as last_login from customer where customer.id=unhex('" + Order_SWCustomerid_Sql + "');"

            Vorgangsdatum_letzter_Abruf = MySQLGetDateVALUE(Sql_String_Search_OrderID)

            If (Year(Vorgangsdatum_erster_Abruf) = 1900 And Year(Vorgangsdatum_letzter_Abruf) = 1900) Then
                'Datumsabfrage nach 'created_at' bzw. 'updated_at'

                Sql_String_Search_OrderID = "Select coalesce(date_format(created_at,'%d.%m.%Y %H:%i:%S'),'01.01.1900 00:00:00') as first_login from customer where customer.id=unhex('" + Order_SWCustomerid_Sql + "');"

                Vorgangsdatum_erster_Abruf = MySQLGetDateVALUE(Sql_String_Search_OrderID)

                Sql_String_Search_OrderID = "Select coalesce(date_format(updated_at,'%d.%m.%Y %H:%i:%S'),'01.01.1900 00:00:00') as last_login from customer where customer.id=unhex('" + Order_SWCustomerid_Sql + "');"

                Vorgangsdatum_letzter_Abruf = MySQLGetDateVALUE(Sql_String_Search_OrderID)

                If (Year(Vorgangsdatum_erster_Abruf) = 1900 And Year(Vorgangsdatum_letzter_Abruf) = 1900) Then
                    Sync_Fehler_Protokoll_Text = "(3) Gravierender Datenbankfehler: Bei dem Kunden mit der ID: " + Order_SWCustomerid + " ist das LASTLOGIN Datum und das FIRSTLOGINDATUM nicht vorhanden Ebenso gibt es kein 'created_at' und 'updated_at' Datum. Der Datensatz kann nicht geprüft werden. Setzen Sie mind. eines der Datum auf einen aktuellen Wert."
                    Protokoll.WriteErrorEntry(Sync_Fehler_Protokoll_Text)
                    Rueckgabewert = "-1 " + Sync_Fehler_Protokoll_Text
                    GoTo EndeErrorofVorgangAnlegen
                Else

                    'Es gibt kein Logindatum in der Tabelle customer - verwendet wird created_at bzw. updated_at.

                    Sync_Fehler_Protokoll_Text = "(4) Gravierender Datenbankfehler: Bei dem Kunden mit der ID: " + Order_SWCustomerid + " ist das LASTLOGIN Datum und das FIRSTLOGINDATUM nicht vorhanden. Als Datum wurde nun das 'created_at' bzw. 'updated_at' Datum verwendet."
                    Protokoll.WriteEntry(Sync_Fehler_Protokoll_Text, 999)
                End If
            End If

            'Von den beiden Daten wird das größere verwendet

            Vorgangsdatum_verwenden = If(Vorgangsdatum_letzter_Abruf > Vorgangsdatum_erster_Abruf, Vorgangsdatum_letzter_Abruf, Vorgangsdatum_erster_Abruf)

            'Datum des letzten Adressabrufs

            Adressabruf_Parameterdatum = CDate(FBGetProgrammParameter("SYNCZEIT_ADRESSEDOWN_LTZERFOLG", FBProgramParameterType.DATE, "APPPARAMETER", Nothing))

            ' This message is only returned, not written as an error entry, unlike the failed
            ' customer checks above.
            Sync_Fehler_Protokoll_Text = "Zu dem Vorgang: " + SWOrderID + " (Ordernumber: " + SW_Bestellnummer + ") konnte kein Kunde im Büro+ gefunden werden." + vbNewLine
            Sync_Fehler_Protokoll_Text += "Die customerID, die gesucht wird lautet: " + Order_SWCustomerid + vbNewLine

            ' Affects the message only: an id found in customer_dublette means the address is
            ' waiting for a duplicate decision. Apostrophes are doubled for the string literal.
            Order_alsSWCustomerid_in_table_customer_dublette = FBGetOneStringValue("Select swcustomerid from customer_dublette where swcustomerid='" + Order_SWCustomerid.Replace("'", "''") + "';", "FEHLERFEHLERFEHLER", Nothing)

            If Order_SWCustomerid = Order_alsSWCustomerid_in_table_customer_dublette Then
                Sync_Fehler_Protokoll_Text += "--- Die Adresse dieser Bestellung wartet auf die Dublettenzuweisung ! ---" + vbNewLine
            End If

            ' Example: if the parameter holds 12:00 and the customer's later date is 09:00 that
            ' day, it becomes 09:00. A date of 15:00 would leave 12:00 unchanged, and the message
            ' line about the reset is then left out.
            If Adressabruf_Parameterdatum > Vorgangsdatum_verwenden Then
                Sync_Fehler_Protokoll_Text += "Das Abholdatum für Adressen wurde auf: " + CStr(Vorgangsdatum_verwenden) + " zurückgesetzt. Beim nächsten Bestellabholen sollte der Vorgang korrekt eingelesen werden." + vbNewLine
                FBSetProgrammParameter("SYNCZEIT_ADRESSEDOWN_LTZERFOLG", FBProgramParameterType.DATE, Vorgangsdatum_verwenden, "APPPARAMETER", Nothing)
            End If

            Rueckgabewert = "-1 " + Sync_Fehler_Protokoll_Text

            GoTo EndeErrorofVorgangAnlegen
        End If

        'Die Adresse wurde eingelesen.

        Sql_String_Search_OrderID_erg = Mid(Sql_String_Search_OrderID_erg, 9).Trim 'Rest hinter BPADRNR: auch mit Leerzeichen trimmen.

        '*************************************************************************************************

        '******* die Feldwerte des Vorgangs werden über die Feldzuweisungen ermittelt.

        VorgHashtable.Clear()


        ' Each field assignment is evaluated against the variables set from the order row above.
        ' Assignments that fail are left out, so the ERP field keeps whatever Append gave it.
        For Each FX_row As DataRow In FBDataset.Tables("FELDZUWEISUNGEN_VORGANG").Rows
            FBZw_Formel = CStr(FX_row.Item("Feldzuweisung"))

            ' LL_FXWert is one object reused for every assignment, so each member is reset before
            ' the call. Without this, an error flag, value or message from the previous field
            ' would carry over.
            LL_FXWert.Fehler_erhalten = False
            LL_FXWert.FeldTyp = FX_row.Item("FELDTYP").ToString.ToUpper
            LL_FXWert.FXFormel = FBZw_Formel
            LL_FXWert.FXWert = ""
            LL_FXWert.Meldung = ""
            LL_FXWert.Feldlänge = 0
            LL_FXWert.Zieltabelle = "Vorgang"
            LL_FXWert.Zieldataset = BPVorgang
            LL_FXWert.Feldname = FX_row.Item("Feldname").ToString
            LL_FXWert.AddFeldTyp2Feldname = False
            LL_FXWert.Zielobjekt = Nothing

            LL_FXWert = LL_GetFXValue(LL_FXWert)

            ' Only the returned FXWert of an assignment that raised no error goes into the
            ' dictionary, keyed by the field name from the assignment row.
            If Not LL_FXWert.Fehler_erhalten Then
                VorgHashtable.Add(FX_row.Item("Feldname").ToString, LL_FXWert.FXWert)
            End If
        Next

        ' With the lock on, GSPKZ always ends as True. A missing entry is added, a False from the
        ' assignments is replaced, and a True is kept. The replacement removes and then adds,
        ' because Add on an existing key throws.
        If VorgangSperren Then
            If Not VorgHashtable.ContainsKey("GSPKZ") Then
                VorgHashtable.Add("GSPKZ", True)
                Protokoll.WriteEntry("Der Vorgang soll gesperrt werden, bis alle Positionen eingelesen wurden", 999)
            ElseIf CBool(VorgHashtable.Item("GSPKZ")) = False Then
                Protokoll.WriteEntry("Der Vorgang soll gesperrt werden, bis alle Positionen eingelesen wurden - über die Feldzuweisung wurde aber hinterlegt: nicht sperren - das wird nun überschrieben. Hier wird gesperrt.", 10)
                VorgHashtable.Remove("GSPKZ")
                VorgHashtable.Add("GSPKZ", True)
            Else
                Protokoll.WriteEntry("Der Vorgang soll über die Feldzuweisung gesperrt werden - und gesperrt bleiben, bis alle Positionen abgeholt wurden.", 10)
            End If

            If Not VorgHashtable.ContainsKey("GSPINFO") Then
                VorgHashtable.Add("GSPINFO", "Vorgang noch nicht komplett eingelesen durch ShopConnectFlex")
                Protokoll.WriteEntry("Die Gesperrt-Info wird gesetzt mit dem Hinweis darauf, dass der Vorgang so lange gesperrt bleibt, bis alle Positionen eingelesen wurden.", 10)
            Else
                ' An existing lock info text from the assignments is kept, and the import note is
                ' appended directly after it.
                Zw_Text = VorgHashtable.Item("GSPINFO").ToString 'Infotext Grund Sperren
                VorgHashtable.Remove("GSPINFO")
                Zw_Text += "Vorgang noch nicht komplett eingelesen durch ShopConnectFlex"
                VorgHashtable.Add("GSPINFO", Zw_Text)
            End If
        End If

        '**************** Ansprechpartner als Text zusammensetzen

        If VorgHashtable.ContainsKey("REASPNNA") And VorgHashtable.ContainsKey("REASPVNA") Then VorgHashtable.Add("ReAspAnsp", VorgHashtable.Item("REASPVNA").ToString + " " + VorgHashtable.Item("REASPNNA").ToString)
        ' REASPVNA, a space and REASPNNA are combined into ReAspAnsp, and the same is done for
        ' LiAspAnsp, but only when both parts came from the assignments. The combined entries are
        ' then written like any other field.
        If VorgHashtable.ContainsKey("LIASPNNA") And VorgHashtable.ContainsKey("LIASPVNA") Then VorgHashtable.Add("LiAspAnsp", VorgHashtable.Item("LIASPVNA").ToString + " " + VorgHashtable.Item("LIASPNNA").ToString)


        Protokoll.WriteEntryProcedure("Alle Felder des Vorgangs zusammengestellt - nun kommt der 'Post' in die Datenbanktabelle.", 10)

        '******* Feldliste und Werte-Array für das Dataset aufbauen

        VorgangFelderList = BPGetAcquireStringFromHashtable("Vorgang", VorgHashtable)
        ' The field list and the value array built below both come from VorgHashtable. The array
        ' must stay in the same order as this list for the WriteFieldListValues call further down.
        VorgangAnzahlfelderint = BPVorgang.AcquireFieldList(VorgangFelderList)

        ' One slot per dictionary entry. For an empty dictionary, ReDim with -1 gives an array
        ' with no elements.
        ReDim VorgangUebergabeArray(VorgHashtable.Count - 1)

        Try
            VorgHashtable.Values.CopyTo(VorgangUebergabeArray, 0)
        Catch exc As Exception
            Sync_Fehler_Protokoll_Text = "Ein Fehler ist aufgetreten beim Versuch die Felder eines Vorgangs in ein Büro+ Array zu kopieren: " + exc.Message
            Rueckgabewert = "-1 " + Sync_Fehler_Protokoll_Text
            GoTo EndeErrorofVorgangAnlegen
        End Try


        ' ---> Anlegen neuer Vorgang

        BPSpecialObjectVorgangAnlegen = BPapp.GetSpecialObject(BpNT.SpecialObjects.soVorgang)
        ' Append creates the new document for the computed type and address number. Up to three
        ' attempts are made, five seconds apart, and each failure is cancelled before the next
        ' try. After the third failure, the function returns "-1".
        Try
            BPSpecialObjectVorgangAnlegen.Append(Vorgang_Art_Berechnet, Sql_String_Search_OrderID_erg)
        Catch ex As Exception

            Sync_Fehler_Protokoll_Text = "Vorgang anlegen: Vorgangart: " + Vorgang_Art_Berechnet.ToString + " - Adressnummer: " + Sql_String_Search_OrderID_erg + " - Fehler beim Versuch einen neuen Vorgang anzulegen - es wird nochmals versucht..." + ex.Message
            Protokoll.WriteErrorEntry(Sync_Fehler_Protokoll_Text)

            BPSpecialObjectVorgangAnlegen.Cancel()

            Threading.Thread.Sleep(5000)

            Try
                BPSpecialObjectVorgangAnlegen.Append(Vorgang_Art_Berechnet, Sql_String_Search_OrderID_erg)
            Catch exinnen1 As Exception
                Sync_Fehler_Protokoll_Text = "Vorgang anlegen: Auch beim zweiten Versuch gab es eine Fehler: " + exinnen1.Message
                Protokoll.WriteErrorEntry(Sync_Fehler_Protokoll_Text)
                BPSpecialObjectVorgangAnlegen.Cancel()

                Threading.Thread.Sleep(5000)

                Try
                    BPSpecialObjectVorgangAnlegen.Append(Vorgang_Art_Berechnet, Sql_String_Search_OrderID_erg)
                Catch exinnen2 As Exception
                    Sync_Fehler_Protokoll_Text = "Vorgang anlegen: Auch beim dritten Versuch gab es eine Fehler.--> Abbruch: " + exinnen2.Message
                    Rueckgabewert = "-1 " + Sync_Fehler_Protokoll_Text
                    BPSpecialObjectVorgangAnlegen.Cancel()
                    GoTo EndeErrorofVorgangAnlegen
                End Try
            End Try
        End Try

        ' The number is taken right after Append and before Post. It is the number that is logged,
        ' searched below and stored in the link.
        BPNeueVorgangBelegnr = BPSpecialObjectVorgangAnlegen.DataSet.Fields.Item("BelegNr").AsString

        'Neue Vorgangsbelegnummer steht nun fest.

        i = 0
        ' Up to 10 Post attempts, one second apart. After the 10th failure the append is cancelled
        ' and only an error is logged. The loop then exits, and the key search below decides how
        ' the function goes on.
        Do
            Try
                BPSpecialObjectVorgangAnlegen.Post()
                Exit Do
            Catch ex As Exception
                i += 1

                Sync_Fehler_Protokoll_Text = "Zum: " + i.ToString + ". mal ist ein Fehler ist aufgetreten beim Versuch den Vorgang im Büro+ zu speichern: " + ex.Message
                Protokoll.WriteEntry(Sync_Fehler_Protokoll_Text, 999)

                Threading.Thread.Sleep(1000)

                If i >= 10 Then
                    BPSpecialObjectVorgangAnlegen.Cancel()
                    Protokoll.WriteErrorEntry("Auch nach dem 10. Versuch ist es nicht geglückt den Vorgang im büro+ zu speichern.")
                    Exit Do
                End If
            End Try
        Loop

        Try
            Protokoll.WriteEntry("Der Vorgang mit der Belegnummer: " + BPNeueVorgangBelegnr + " wurde angelegt. Adressnummer: " + Sql_String_Search_OrderID_erg, 999)
        Catch ex As Exception
            Protokoll.WriteEntry("Der Vorgang mit der Belegnummer: " + BPNeueVorgangBelegnr + " wurde angelegt.", 999)
        End Try


        If BPVorgang.IsRanged Then BPVorgang.CancelRange()

        ' The new document is looked up again in BPVorgang, because the field values are written
        ' through that dataset and not through the append object.
        BPVorgang.Indices.Item("Belegnr").Select()
        BPVorgang.SetKey()

        BPVorgang.Fields.Item("BelegNr").AsString = BPNeueVorgangBelegnr

        If BPVorgang.GotoKey = False Then
            Sync_Fehler_Protokoll_Text = "Der Vorgang mit der Belegnummer: " + BPNeueVorgangBelegnr + " wurde zwar angelegt - der kann nun aber nicht mehr gefunden werden."
            Rueckgabewert = "-1 " + Sync_Fehler_Protokoll_Text
            GoTo EndeErrorofVorgangAnlegen
        End If

        ' BPVorgang_Edit returns an empty string on success, and any other text is treated as
        ' failure.
        If BPVorgang_Edit() <> "" Then
            Rueckgabewert = "-1 Fehler beim Versuch den Vorgang: " + BPNeueVorgangBelegnr + " zu editieren"
            GoTo EndeErrorofVorgangAnlegen
        End If

        Try
            ' VorgangAnzahlfelderint is the field count returned by AcquireFieldList. On failure,
            ' the log lists the field list and every name and value, while the return text only
            ' refers to the log.
            BPVorgang.WriteFieldListValues(VorgangAnzahlfelderint, VorgangUebergabeArray)
        Catch ex As Exception
            Sync_Fehler_Protokoll_Text = "Ein Fehler ist aufgetreten beim Versuch einen Vorgang mit Array Werten zu füllen: " + vbNewLine
            Sync_Fehler_Protokoll_Text += VorgangFelderList + vbNewLine
            Sync_Fehler_Protokoll_Text += "Werte, die hinterlegt werden sollen: " + vbNewLine

            For Each kvp As System.Collections.Generic.KeyValuePair(Of String, Object) In VorgHashtable
                Sync_Fehler_Protokoll_Text += kvp.Key + " - " + kvp.Value.ToString + vbNewLine
            Next

            Sync_Fehler_Protokoll_Text += "Ausnahmefehler: " + ex.Message

            Protokoll.WriteErrorEntry(Sync_Fehler_Protokoll_Text)
            Rueckgabewert = "-1 Fehler - Siehe Protokoll!"

            GoTo EndeErrorofVorgangAnlegen
        End Try

        ' Up to 10 attempts to save the field values. After the 10th failure only these edits
        ' are cancelled; the header posted after Append stays and no link is written.
        i = 0
        Do
            Try
                BPVorgang.Post()
                Exit Do
            Catch ex As Exception
                i += 1

                Sync_Fehler_Protokoll_Text = "Versuch: " + i.ToString + " Ein Fehler ist aufgetreten beim Versuch den Vorgang in die Datenbank zu schreiben: " + ex.Message

                Protokoll.WriteEntry(Sync_Fehler_Protokoll_Text, 999)

                Threading.Thread.Sleep(1000)

                If i >= 10 Then
                    BPVorgang.Cancel()
                    Protokoll.WriteErrorEntry("Auch nach dem 10. Versuch ist es nicht geglückt den Vorgang in die büro+ Datenbank zu schreiben...")
                    Rueckgabewert = "-1 Fehler - Siehe Protokoll!"
                    GoTo EndeErrorofVorgangAnlegen
                End If
            End Try
        Loop

        Protokoll.WriteEntry("Alle Felder des Vorgangs wurden angepasst.", 999)

        'Merker in CS_SC6 anlegen: VorgangID und Belegnummer des neuen Vorgangs

        BPVorgang_KonstEZaehler = BPVorgang.Fields.Item("ID").AsInteger

        ' Format "N" gives 32 hex digits without hyphens; this value is the link row's own key.
        Vorgang_Order_csid = System.Guid.NewGuid().ToString("N")

        ' The link written here is what the CS_SC6 lookup and the Mid at the start of this function
        ' read on later runs. The reference prefix must stay "BPBELEGNR:" for that Mid to work.
        Sql_String_Search_OrderID = "insert ignore into CS_SC6 (csid,swtable,swid,bpid,bptable,reference,swversionid,created_at) values ("
        Sql_String_Search_OrderID += "'" + Vorgang_Order_csid + "',"
        Sql_String_Search_OrderID += "'order',"
        Sql_String_Search_OrderID += "'" + SWOrderID_Sql + "',"
        ' bpid gets the document's internal ID, read after the post, while reference gets the
        ' document number. The existence check at the start reads the number from reference and
        ' the ID from bpid.
        Sql_String_Search_OrderID += BPVorgang_KonstEZaehler.ToString + ","
        Sql_String_Search_OrderID += "'VORGANG',"
        Sql_String_Search_OrderID += "'BPBELEGNR:" + MySql.Data.MySqlClient.MySqlHelper.EscapeString(BPNeueVorgangBelegnr) + "',"
        ' The version id is stored lowercased next to the order id.
        Sql_String_Search_OrderID += "'" + SWOrderVersionID_Sql.ToLower + "',"
        Sql_String_Search_OrderID += "NOW())"

        ' The result is not checked, so the function reports success after this statement either
        ' way. With insert ignore, a row that collides with an existing key is skipped without an
        ' error.
        MySQLExecuteSQLNonQuery(Sql_String_Search_OrderID, False)

        Protokoll.WriteEntry("Es wurde ein Merker gesetzt in der Tabelle CS_SC6, dass der Vorgang mit der ID:" + SWOrderID + " unter der Belegnummer: " + BPNeueVorgangBelegnr + " angelegt wurde.", 999)

        ' Checked first, because Add would throw if the key were already present.
        If Not HashSWorderidBPBelegNr.ContainsKey(SWOrderID) Then
            HashSWorderidBPBelegNr.Add(key:=SWOrderID, value:=BPNeueVorgangBelegnr)
        End If

' Success exit, reached by falling through after creation or by GoTo from the two already-exists
' cases. The last message is logged and the document number is returned.
EndeVorgangAnlegen:

        Protokoll.WriteEntry(Sync_Fehler_Protokoll_Text, 999)

        Rueckgabewert = BPNeueVorgangBelegnr

        Return Rueckgabewert

' Every GoTo to this label assigns Rueckgabewert first, usually as "-1 " plus the message text.
EndeErrorofVorgangAnlegen:
        ' Every error path returns text starting with "-1", and the success path at
        ' EndeVorgangAnlegen never does. Callers tell the two apart by this prefix alone.
        If Not Rueckgabewert.StartsWith("-1") Then
            Rueckgabewert = "-1 " + Rueckgabewert
        End If

        Return Rueckgabewert

    End Function

End Module
