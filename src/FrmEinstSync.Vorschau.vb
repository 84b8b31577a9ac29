' Loads one demo record, chosen by the number typed or picked in ComboVorschauDemoNr, into
' LL.Variables so the preview has real field values. The form's EinstFormName decides the source.
' Customer, order and order-line cases build a MySQL query from field-name lists fetched with
' MySQLGetFieldnames and read the single result row from MySQLDataset. Article, category and
' address cases position the BP* table cursors by key and hand each positioned table to
' LL_GetVariables_From_BP. When nothing is found, every case marks the form pink and jumps to
' EndFehlerText; on success it re-enables the field display and calls Feldzuweisung_Textchange.
Imports BpNT
Imports ShopConnectFlex6.LL19

Partial Public Class FrmEinstSync
    Inherits Form

    ''' <summary>
    ''' The demo number is resolved once, and the Select Case branch then fills the variable
    ''' collection. The success tail after End Select runs only when no branch has jumped to
    ''' EndFehlerText.
    ''' </summary>
    Sub ComboVorschauDemoNr_Textchange()
        Dim strDemoArtikelnummer As String
        Dim imeinstDefaultNeue As Boolean
        Dim sqlabfrage As String
        Dim strStammlager As String


        Dim strB2BCustomerFields As String = ""
        ' A Chilkat JSON object used only by the order-download branch to read b2b_auth_id out of
        ' the order's custom_fields.
        Dim imB2Border As New Chilkat.JsonObject
        ' The wait cursor is reset at EndFehlerText, which every path through the method reaches,
        ' whether it ends in success or in an error jump.
        Cursor.Current = Cursors.WaitCursor


        strDemoArtikelnummer = ComboVorschauDemoNr.Text
        ' Combo entries may carry a description after " - ". For "10042 - Schraube M6", InStr
        ' finds " - " at position 6, Left takes the first 5 characters, and the result is "10042".
        ' Text without " - " is only trimmed.
        If InStr(strDemoArtikelnummer, " - ") > 0 Then
            strDemoArtikelnummer = Microsoft.VisualBasic.Left(strDemoArtikelnummer, InStr(strDemoArtikelnummer, " - ") - 1)
            strDemoArtikelnummer = strDemoArtikelnummer.Trim
        End If
        strDemoArtikelnummer = Trim(strDemoArtikelnummer)
        Protokoll.WriteEntry("------------ Demo Vorschaunummer: " & strDemoArtikelnummer & " ------------", 999)
        Call Formular_Felddarstellung(False)

        ' Emptied first so that variables from a previously previewed record, possibly of another
        ' form type, are not mixed into the new one.
        LL.Variables.Clear()

        ' Each case fills the variables from a different source. Case Else only shows a message
        ' and still falls through to the success tail.
        Select Case EinstFormName

#Region "Kundenuploade"

            Case EinstFormluarAufrufName.ADRESSEDOWNLOAD

                ' Each list is cleared and then replaced by the field names the current shop
                ' database returns, so the SELECT follows the actual table columns.
                Call Customer_FeldnamenListe.Clear()
                Customer_FeldnamenListe = MySQLGetFieldnames("customer", False, True)

                Call CustomerAddress_FeldnamenListe.Clear()
                CustomerAddress_FeldnamenListe = MySQLGetFieldnames("customer_address", False, True)

                Call Customergroup_FeldnamenListe.Clear()
                Customergroup_FeldnamenListe = MySQLGetFieldnames("customer_group", False, True)

                Call CustomergroupTranslation_FeldnamenListe.Clear()
                CustomergroupTranslation_FeldnamenListe = MySQLGetFieldnames("customer_group_translation", False, True)

                ' A name prefixed "HEX_" marks a binary column. Mid(...,5) drops the
                ' four-character prefix and the column is selected as lower-case hex. "HEX_id"
                ' becomes "lower(hex(`customer`.`id`)) as customer_id", and "email" becomes
                ' "`customer`.`email` as customer_email". The table prefix in each alias keeps
                ' equally named columns of different tables apart in the result row.
                sqlabfrage = "Select "
                For Each strFeldname In Customer_FeldnamenListe
					If strFeldname.StartsWith("HEX_") = True Then
						sqlabfrage = sqlabfrage & " lower(hex(`customer`.`" & Mid(strFeldname, 5) & "`)) as customer_" & Mid(strFeldname, 5) & ","
					Else
						sqlabfrage = sqlabfrage & " `customer`.`" & strFeldname & "` as customer_" & strFeldname & ","
					End If
				Next
				For Each strFeldname In CustomerAddress_FeldnamenListe
					If strFeldname.StartsWith("HEX_") = True Then
						sqlabfrage = sqlabfrage & " lower(hex(`customer_address`.`" & Mid(strFeldname, 5) & "`)) as customeraddress_" & Mid(strFeldname, 5) & ","
					Else
						sqlabfrage = sqlabfrage & " `customer_address`.`" & strFeldname & "` as customeraddress_" & strFeldname & ","
					End If
				Next
                ' Adds the state short code as a fixed column with the customeraddress_ prefix, so
                ' it reads like the other address fields.
                sqlabfrage = sqlabfrage & " `country_state`.`short_code` as customeraddress_countrystate_shortcode,"

				For Each strFeldname In Customergroup_FeldnamenListe
					If strFeldname.StartsWith("HEX_") = True Then
						sqlabfrage = sqlabfrage & " lower(hex(`customer_group`.`" & Mid(strFeldname, 5) & "`)) as customergroup_" & Mid(strFeldname, 5) & ","
					Else
						sqlabfrage = sqlabfrage & " `customer_group`.`" & strFeldname & "` as customergroup_" & strFeldname & ","
					End If
				Next

				For Each strFeldname In CustomergroupTranslation_FeldnamenListe
					If strFeldname.StartsWith("HEX_") = True Then
                       sqlabfrage = sqlabfrage & " lower(hex(`customer_group_translation`.`" & Mid(strFeldname, 5) & "`)) as customergrouptranslation_" & Mid(strFeldname, 5) & ","
                    Else
                       sqlabfrage = sqlabfrage & " `customer_group_translation`.`" & strFeldname & "` as customergrouptranslation_" & strFeldname & ","
                    End If
                Next
                ' Every appended column ends with a comma, so the last one is cut off before FROM
                ' is added.
                If sqlabfrage.EndsWith(",") Then sqlabfrage = Microsoft.VisualBasic.Left(sqlabfrage, sqlabfrage.Length - 1)

                sqlabfrage = sqlabfrage & " FROM"
                sqlabfrage = sqlabfrage & " customer "
				' The group and its translation are inner joins, so a customer without a matching
				' group or translation returns no row and is reported as not found. The billing
				' address and state are left joins, so their columns are just NULL when missing.
				' Several translations for one group would give several rows, and LIMIT 1 keeps
				' only the first.
				sqlabfrage = sqlabfrage & " INNER Join `customer_group` ON (`customer`.`customer_group_id` = `customer_group`.`id`)"
				sqlabfrage = sqlabfrage & " INNER Join `customer_group_translation` ON (`customer_group`.`id` = `customer_group_translation`.`customer_group_id`)"
				sqlabfrage = sqlabfrage & " Left OUTER JOIN `customer_address` ON (`customer`.`default_billing_address_id` = `customer_address`.`id`)"
                sqlabfrage = sqlabfrage & " Left OUTER JOIN `country_state` ON (`customer_address`.`country_state_id` = `country_state`.`id`)"
                ' Customer ids are binary. The demo number is taken as hex text, lower-cased,
                ' escaped and turned back into binary with unhex, so "AB12" and "ab12" select the
                ' same row.
                sqlabfrage = sqlabfrage & " where customer.id = unhex('" & MySql.Data.MySqlClient.MySqlHelper.EscapeString(strDemoArtikelnummer.ToLower) & "')"

                sqlabfrage = sqlabfrage & " Limit 1;"

                ' The query result is stored under the table name "customer" in MySQLDataset,
                ' which is where the checks below read it.
                Call MySQLFillDataset("customer", 23, "", sqlabfrage, "")
                Protokoll.WriteEntry("AdresseDownload: SQL Abfrage zum Daten holen: " & vbCrLf & sqlabfrage, 10)

                ' Two failure cases are handled the same way: no table at all in the dataset, or a
                ' table with zero rows. Both mark the combo and label pink, disable CmdLL_FX and
                ' skip the success tail.
                If IsNothing(MySQLDataset.Tables("customer")) Then
                    LblVorschau.Text = "<DIE DEMO SHOPWAREADRESSE KANN NICHT GEFUNDEN WERDEN - BITTE GÜLTIGE ADRNR EINTRAGEN>"
                    ComboVorschauDemoNr.BackColor = Color.LightPink
                    LblVorschau.BackColor = Color.LightPink
                    CmdLL_FX.Enabled = False
                    GoTo EndFehlerText
                Else
                    If MySQLDataset.Tables("customer").Rows.Count = 0 Then
                        LblVorschau.Text = "<DIE DEMO SHOPWAREADRESSE KANN NICHT GEFUNDEN WERDEN - BITTE GÜLTIGE ADRNR EINTRAGEN>"
                        ComboVorschauDemoNr.BackColor = Color.LightPink
                        LblVorschau.BackColor = Color.LightPink
                        CmdLL_FX.Enabled = False
                        GoTo EndFehlerText
                    End If
                End If

                ' Clears any earlier error text. The first result row is then copied into the
                ' variables with its prefixed column aliases as names.
                LblVorschau.Text = ""

                '############ Kundendaten in die LLVariablen schieben
                Call LL.Variables.AddFromDataRow(MySQLDataset.Tables("customer").Rows(0))
                '################################################


#End Region


#Region "Artikelupload"


            Case EinstFormluarAufrufName.ARTIKELUPLOAD

                ' An active range would limit GotoKey to a subset of the table, so it is cancelled
                ' before the search on index "Nr" by ArtNr.
                If BPArtikel.IsRanged = True Then BPArtikel.CancelRange()
                BPArtikel.First()
                BPArtikel.Indices("Nr").Select()
                BPArtikel.SetKey()
                BPArtikel.Fields("ArtNr").AsString = strDemoArtikelnummer
                ' GotoKey returning False means no article has this number. The message goes to
                ' the error log as well as to the label.
                If BPArtikel.GotoKey = False Then
                    LblVorschau.Text = "<DIE Büro+ VORSCHAUNUMMER KANN NICHT GEFUNDEN WERDEN - BITTE GÜLTIGE NUMMER EINTRAGEN>"
                    Protokoll.WriteErrorEntry("Demoartikel: *" & strDemoArtikelnummer & "* kann nicht gefunden werden.")
                    ComboVorschauDemoNr.BackColor = Color.LightPink
                    LblVorschau.BackColor = Color.LightPink
                    CmdLL_FX.Enabled = False
                    GoTo EndFehlerText
                End If
                LblVorschau.Text = ""

                ' Copies the positioned article record under the "ARTIKEL" names. The fifth
                ' argument is False here because the record was found; later calls pass True when
                ' the record is missing, which the log messages describe as using dummy data.
                LL_GetVariables_From_BP("ARTIKEL", "ARTIKEL", True, Nothing, False, True)

                '****************************************************
                'Alle Stammlager durchlaufen
                For Each strStammlager In BPLager_Stammlagerliste
                    ' Reset for every warehouse, so one warehouse's result does not carry over to
                    ' the next.
                    imeinstDefaultNeue = True

                    'Ist dieser Satz vorhanden?
                    BPLager.First()
                    BPLager.Indices("LagNr").Select()
                    BPLager.SetKey()
                    ' With KeyFieldCount 1, only the warehouse number of the LagNr index is
                    ' searched. This first lookup checks only whether the warehouse exists at all.
                    BPLager.KeyFieldCount = 1
                    BPLager_LagNR.AsString = strStammlager
                    If BPLager.GotoKey Then

                        ' The second lookup sets both the warehouse and the article number. If it
                        ' fails, the warehouse still gets variables, but with the default flag
                        ' set. Warehouse "1" produces the prefix ARTIKEL_LAGER_1.
                        BPLager.First()
                        BPLager.Indices("LagNr").Select()
                        BPLager.SetKey()
                        BPLager.Fields("LagNR").AsString = strStammlager
                        BPLager.Fields("ArtNR").AsString = strDemoArtikelnummer
                        If BPLager.GotoKey Then
                            imeinstDefaultNeue = False
                        Else
                            imeinstDefaultNeue = True
                        End If
                        LL_GetVariables_From_BP("LAGER" & strStammlager, "ARTIKEL_LAGER_" & strStammlager, False, Nothing, imeinstDefaultNeue, True)
                    Else
                        ' A warehouse listed in the parameters but absent from the table is only
                        ' logged, and no ARTIKEL_LAGER_ variables are added for it.
                        Meldung = "Das Stammlager: " & strStammlager & ", das in den Parametern hinterlegt ist scheint es nicht zu geben."
                        Call Protokoll.WriteErrorEntry(Meldung)
                    End If
                Next
                '#####################################################

                Dim strWArengruppenNr As String
                ' Any exception while reading WgrNr is treated like an empty group number.
                Try
                    strWArengruppenNr = StringNOTDBNull(BPArtikel.Fields("WgrNr").Text, "")
                Catch xexists As Exception
                    strWArengruppenNr = ""
                End Try
                ' An empty group number leaves the flag True without any lookup or log entry, so
                ' WARENGRUPPEN gets dummy values.
                imeinstDefaultNeue = True
                If strWArengruppenNr.Trim <> "" Then
                    BPWarengruppen.First()
                    BPWarengruppen.Indices("Nr").Select()
                    BPWarengruppen.SetKey()
                    BPWarengruppen.Fields("WgrNr").AsString = strWArengruppenNr
                    If BPWarengruppen.GotoKey Then
                        imeinstDefaultNeue = False
                    Else
                        Meldung = "Keine gültige Warengruppennummer bei diesem Artikel hinterlegt (" & strDemoArtikelnummer & ") - Dummy-Daten werden verwendet."
                        Call Protokoll.WriteErrorEntry(Meldung)
                    End If
                End If

                Call LL_GetVariables_From_BP("WARENGRUPPEN", "WARENGRUPPEN", False, Nothing, imeinstDefaultNeue, True)


                ' Looks for the article's standard supplier. KeyFieldCount 1 positions on the
                ' first ArtNrAdrNr entry for the article number, and the loop then walks that
                ' article's supplier rows.
                imeinstDefaultNeue = True
                Dim imStdLiefExists As Boolean = False
                BPArtikellieferanten.First()
                BPArtikellieferanten.Indices("ArtNrAdrNr").Select()
                BPArtikellieferanten.SetKey()
                BPArtikellieferanten.Fields("ArtNr").AsString = strDemoArtikelnummer
                BPArtikellieferanten.KeyFieldCount = 1
                If BPArtikellieferanten.GotoKey Then
                    ' The loop runs only while the stored ArtNr equals the upper-cased demo number
                    ' and EOF is not reached. It stops on the first row with StdKz set and leaves
                    ' the cursor there, so the following LL_GetVariables_From_BP call reads that
                    ' supplier.
                    Do While BPArtikellieferanten.Eof = False And BPArtikellieferanten.Fields("ArtNr").Text = strDemoArtikelnummer.ToUpper
                        If BooleanNotDBnull(BPArtikellieferanten.Fields("StdKz").Value, False) = True Then
                            imStdLiefExists = True
                            imeinstDefaultNeue = False
                            Exit Do
                        End If
                        BPArtikellieferanten.Next()
                    Loop
                End If
                ' When no row has StdKz set, the flag stays True and ARTIKELLIEFERANTEN is filled
                ' with dummy data.
                If imStdLiefExists = False Then
                    Meldung = "Kein Standard-Lieferant bei diesem Artikel hinterlegt (" & strDemoArtikelnummer & ") - Dummy-Daten werden verwendet."
                    Call Protokoll.WriteErrorEntry(Meldung)
                End If
                Call LL_GetVariables_From_BP("ARTIKELLIEFERANTEN", "ARTIKELLIEFERANTEN", False, Nothing, imeinstDefaultNeue, True)

#End Region

#Region "Artikelkategorienupload"
            Case EinstFormluarAufrufName.ARTIKELKATEGORIENUPLOAD
                ' Same lookup pattern as for articles, on the category table by its Nr field. Here
                ' the demo number is a category number.
                If BPArtikelkategorien.IsRanged = True Then BPArtikelkategorien.CancelRange()
                BPArtikelkategorien.First()
                BPArtikelkategorien.Indices("Nr").Select()
                BPArtikelkategorien.SetKey()
                BPArtikelkategorien.Fields("Nr").AsString = strDemoArtikelnummer
                If BPArtikelkategorien.GotoKey = False Then
                    LblVorschau.Text = "<DIE Büro+ VORSCHAUNUMMER KANN NICHT GEFUNDEN WERDEN - BITTE GÜLTIGE NUMMER EINTRAGEN>"
                    Protokoll.WriteErrorEntry("DemoArtikelkategorie: *" & strDemoArtikelnummer & "* kann nicht gefunden werden.")
                    ComboVorschauDemoNr.BackColor = Color.LightPink
                    LblVorschau.BackColor = Color.LightPink
                    CmdLL_FX.Enabled = False
                    GoTo EndFehlerText
                End If
                LblVorschau.Text = ""
                LL_GetVariables_From_BP("ARTIKELKATEGORIEN", "ARTIKELKATEGORIEN", True, Nothing, False, True)

#End Region

#Region "Herstellerupload"

            Case EinstFormluarAufrufName.HERSTELLERUPLOAD

                ' A manufacturer is an address record, so the demo number is searched as AdrNr.
                If BPAdressen.IsRanged = True Then BPAdressen.CancelRange()
                BPAdressen.First()
                BPAdressen.Indices("Nr").Select()
                BPAdressen.SetKey()
                BPAdressen.Fields("AdrNr").AsString = strDemoArtikelnummer
                If BPAdressen.GotoKey = False Then
                    LblVorschau.Text = "<DIE Büro+ VORSCHAUNUMMER KANN NICHT GEFUNDEN WERDEN - BITTE GÜLTIGE NUMMER EINTRAGEN>"
                    Protokoll.WriteErrorEntry("DemoHersteller: *" & strDemoArtikelnummer & "* kann nicht gefunden werden.")
                    ComboVorschauDemoNr.BackColor = Color.LightPink
                    LblVorschau.BackColor = Color.LightPink
                    CmdLL_FX.Enabled = False
                    GoTo EndFehlerText
                End If
                LblVorschau.Text = ""

                LL_GetVariables_From_BP("ADRESSEN", "ADRESSEN", True, Nothing, False, True)

                'Rechnungsanschriften
                imeinstDefaultNeue = False
                ' Picks the billing address. The first address of this AdrNr with StdReKZ set
                ' wins. If addresses exist but none carries StdReKZ, the flag ends True and the
                ' cursor is moved back to the first address. With addresses 0 and 1 where only 1
                ' has StdReKZ, address 1 is used; with neither flagged, address 0 is used.
                If BPAnschriften.IsRanged = True Then BPAnschriften.CancelRange()
                BPAnschriften.Indices("AdrNrAnsNr").Select()
                BPAnschriften.SetKey()
                BPAnschriften_AdrNr.AsString = strDemoArtikelnummer
                BPAnschriften.KeyFieldCount = 1
                If BPAnschriften.GotoKey Then
                    Do While BPAnschriften.Eof = False And BPAnschriften_AdrNr.Text = strDemoArtikelnummer
                        If BooleanNotDBnull(BPAnschriften.Fields("StdReKZ").Value, False) = True Then
                            imeinstDefaultNeue = False 'Die erste Anschrift mit dem StandardRechnungsKennzeichen wird angezeigt
                            Exit Do
                        End If
                        imeinstDefaultNeue = True 'Es ist mindestens eine Anschrift da, auch wenn nicht als Rechnungsanschrift hinterlegt - dann wird die erste genommen
                        BPAnschriften.Next()
                    Loop
                    If imeinstDefaultNeue = True Then
                        ' By now the cursor is past the last address of this AdrNr, so the first
                        ' one is searched again. A successful GotoKey turns the flag back to
                        ' False, meaning real data.
                        BPAnschriften.SetKey()
                        BPAnschriften_AdrNr.AsString = strDemoArtikelnummer
                        BPAnschriften.KeyFieldCount = 1
                        imeinstDefaultNeue = Not BPAnschriften.GotoKey
                    End If
                Else
                    ' No address at all for this AdrNr means dummy data for the ANSCHRIFTEN_RE
                    ' variables.
                    imeinstDefaultNeue = True
                    Call Protokoll.WriteErrorEntry("Zu dieser Adressnummer wurde keine Standard Rechnungsanschrift gefunden - die erste Anschrift wird verwendet.")
                End If
                ' Reads the ANSCHRIFTEN table but stores it under the ANSCHRIFTEN_RE names, which
                ' keeps these variables apart from the ones the address-upload case fills.
                LL_GetVariables_From_BP("ANSCHRIFTEN", "ANSCHRIFTEN_RE", False, Nothing, imeinstDefaultNeue, True)


#End Region

#Region "Adressupload"

            Case EinstFormluarAufrufName.ADRESSEUPLOAD

                ' Same address lookup as the manufacturer case, followed by the contact person and
                ' the matching address.
                If BPAdressen.IsRanged = True Then BPAdressen.CancelRange()
                BPAdressen.First()
                BPAdressen.Indices("Nr").Select()
                BPAdressen.SetKey()
                BPAdressen.Fields("AdrNr").AsString = strDemoArtikelnummer
                If BPAdressen.GotoKey = False Then
                    LblVorschau.Text = "<DIE Büro+ VORSCHAUNUMMER KANN NICHT GEFUNDEN WERDEN - BITTE GÜLTIGE NUMMER EINTRAGEN>"
                    Protokoll.WriteErrorEntry("DemoHersteller: *" & strDemoArtikelnummer & "* kann nicht gefunden werden.")
                    ComboVorschauDemoNr.BackColor = Color.LightPink
                    LblVorschau.BackColor = Color.LightPink
                    CmdLL_FX.Enabled = False
                    GoTo EndFehlerText
                End If
                LblVorschau.Text = ""

                LL_GetVariables_From_BP("ADRESSEN", "ADRESSEN", True, Nothing, False, True)

                'Ansprechpartner
                imeinstDefaultNeue = True

                ' istimShop records whether a contact already linked to the shop was found.
                ' deransnr keeps that contact's AnsNr for the address lookup further down, and
                ' stays 0 when none is found.
                Dim istimShop As Boolean = False
                Dim deransnr As Integer = 0
                Dim strsql As String


                'Haupt-Ansprechpartner ermitteln:
                If BPAnsprechpartner.IsRanged = True Then BPAnsprechpartner.CancelRange()
                ' KeyFieldCount 1 positions on the first contact of this AdrNr. The loop then
                ' tests each contact of the address in index order.
                BPAnsprechpartner.Indices("AdrNrAnsNrAspNr").Select()
                BPAnsprechpartner.SetKey()
                BPAnsprechpartner.Fields("AdrNr").AsString = strDemoArtikelnummer
                BPAnsprechpartner.KeyFieldCount = 1
                If BPAnsprechpartner.GotoKey Then
                    Do While BPAnsprechpartner.Fields("AdrNR").AsString = strDemoArtikelnummer And BPAnsprechpartner.Eof = False

                        'Ist dieser Ansprechpartner im Shop:

                        strsql = "SELECT 1 FROM CS_SC6 WHERE swtable='customer' AND bptable='ANSPRECHPARTNER' AND bpid=" & BPAnsprechpartner.Fields("ID").Value.ToString & " LIMIT 1;"
                        ' The query returns 1 when CS_SC6 has a row linking this contact's ID to
                        ' the shop's customer table. The first linked contact is kept, and the
                        ' cursor stays on it for the variable transfer.
                        If MySQLGetLongVALUE(strsql) > 0 Then
                            istimShop = True
                            imeinstDefaultNeue = False
                            deransnr = IntegerNotDBNull(BPAnsprechpartner.Fields("AnsNr").Value, 0)
                            Call Protokoll.WriteEntry("Der Ansprechpartner mit der ID: " & BPAnsprechpartner.Fields("ID").Value.ToString & "(" & StringNOTDBNull(BPAnsprechpartner.Fields("Nna").Text, "") & ") wurde ausgewählt.", 999)
                            Exit Do
                        End If
                        BPAnsprechpartner.Next()
                    Loop
                Else
                    imeinstDefaultNeue = True
                End If

                ' This case also covers contacts that exist but are not linked to the shop. The
                ' flag then stays True, so ANSPRECHPARTNER gets dummy data even though the cursor
                ' was moved.
                If istimShop = False Then
                    Protokoll.WriteEntry("Zu der Adressnummer: " & strDemoArtikelnummer & " konnte kein Ansprechpartner gefunden werden, der schon im Shop ist. Es werden Dummy Daten angezeigt.", 999)
                End If


                Call LL_GetVariables_From_BP("ANSPRECHPARTNER", "ANSPRECHPARTNER", False, Nothing, imeinstDefaultNeue, True)


                'Anscrift (Standard)
                imeinstDefaultNeue = False
                istimShop = False
                If BPAnschriften.IsRanged = True Then BPAnschriften.CancelRange()
                BPAnschriften.Indices("AdrNrAnsNr").Select()
                BPAnschriften.SetKey()
                BPAnschriften_AdrNr.AsString = strDemoArtikelnummer
                ' Searches on both key fields, AdrNr and AnsNr. With no linked contact, deransnr
                ' is 0, so the address with AnsNr 0 is looked up.
                BPAnschriften.Fields("AnsNr").AsInteger = deransnr 'Die der zuvor ermittelten Ansprechpartner zugehörige Anschrift
                If BPAnschriften.GotoKey = False Then
                    imeinstDefaultNeue = True
                    Call Protokoll.WriteErrorEntry("Zu dieser Adressnummer wurde keine Anschrift gefunden - Dummy Daten werden verwendet.")
                Else
                    imeinstDefaultNeue = False
                    istimShop = True
                End If
                Call LL_GetVariables_From_BP("ANSCHRIFTEN", "ANSCHRIFTEN", False, Nothing, imeinstDefaultNeue, True)


#End Region

#Region "Vorgangskopfupload"

            Case EinstFormluarAufrufName.VORGANGDOWNLOAD

                ' imB2BAuth_id stays 0 unless the B2B module is licensed and a usable id is found.
                ' Everything B2B-related in the query depends on it being greater than 0.
                Dim imB2BAuth_id As Integer = 0
                Dim defaultID As Integer
                Dim strsql As String

                Call Order_FeldnamenListe.Clear()
                ' These lists drive the order query's columns and are refreshed from the database
                ' on every call.
                Order_FeldnamenListe = MySQLGetFieldnames("order", False, True)

                Call OrderCustomer_FeldnamenListe.Clear()
                OrderCustomer_FeldnamenListe = MySQLGetFieldnames("order_customer", False, True)

                Call OrderDelivery_FeldnamenListe.Clear()
                OrderDelivery_FeldnamenListe = MySQLGetFieldnames("order_delivery", False, True)

                Call OrderBillingAddress_FeldnamenListe.Clear()
                OrderBillingAddress_FeldnamenListe = MySQLGetFieldnames("order_address", False, True)

                ' Both the billing and the shipping address read the order_address table, so the
                ' shipping alias takes over the billing field list.
                OrderShippingAddress_FeldnamenListe = OrderBillingAddress_FeldnamenListe

                Call OrderTransaction_FeldnamenListe.Clear()
                OrderTransaction_FeldnamenListe = MySQLGetFieldnames("order_transaction", False, True)

                ' Emptied so that no B2B columns can be added when the license branch below is
                ' skipped.
                Call B2BDEBTORCONTACT_Feldnamenliste.Clear()

                'B2B Erweiterung wenn lizenziert
                If CSProgrammLizenz.ModulB2BVorgang = True Then
                    ' Without the b2b_debtor_contact table the license flag is switched off in
                    ' memory. Later calls in the same run then skip the B2B branch.
                    If MySQLExistsTable("b2b_debtor_contact") = False Then
                        Call Protokoll.WriteErrorEntry("Die Lizenz für B2B Vorgang wurde gefunden - die notwendige Datenbanktabelle: b2b_debtor_contact aber nicht. Lizenz wird bis zum nächsten Programmstart deaktiviert.")
                        CSProgrammLizenz.ModulB2BVorgang = False
                    Else
                        'DefaultID nehmen, wenn das "b2b_auth_id" aus der Bestellung nicht zu finden sein sollt auf welche verlinkt werden kann
                        defaultID = IntegerNotDBNull(FBGetProgrammParameter("AdrDwn_B2BDefaultAuthId", FBProgramParameterType.STRING, "APPPARAMETER", Nothing), 0)
                        If defaultID = 0 Then
                            MessageBox.Show("Es ist unter Adresse --> Allgemein --> B2B Suite noch keine Standard Auth_id hinterlegt. Das zunächst machen!")
                            GoTo EndFehlerText
                        End If

                        B2BDEBTORCONTACT_Feldnamenliste = MySQLGetFieldnames("b2b_debtor_contact", False, True)


                        'unter custom_fields schauen, ob b2b vorhanden ist und die "b2b_auth_id" auslesen
                        strB2BCustomerFields = MySQLGetStringVALUE("select custom_fields FROM `order` where `order`.id = unhex('" & MySql.Data.MySqlClient.MySqlHelper.EscapeString(strDemoArtikelnummer.ToLower) & "') order BY created_at DESC LIMIT 1;")
                        If strB2BCustomerFields <> "" Then
                            Try
                                Call imB2Border.Load(strB2BCustomerFields)
                                imB2BAuth_id = IntegerNotDBNull(imB2Border.StringOf("b2b_auth_id"), 0)
                            Catch exb2bcustomer As Exception
                                imB2BAuth_id = 0
                            End Try
                        End If
                        ' Falls back to the configured default id and logs the raw custom_fields
                        ' text, so the reason can be seen in the log.
                        If imB2BAuth_id = 0 Then
                            Call Protokoll.WriteEntryProcedure("Bei dieser Bestellung sind diese Zusatzwerte hinterlegt: " & strB2BCustomerFields & " Eine gültige 'b2b_auth_id' kann nicht gefunden werden. Es wird die DefaultID verwendet: " & defaultID.ToString, 999)
                            imB2BAuth_id = defaultID
                        End If

                        ' This checks that a debtor contact exists for the id taken from the
                        ' order. If it doesn't, the default id is used and checked as well.
                        ' A missing contact for the default id aborts the preview.
                        strsql = "Select id from `b2b_debtor_contact` where auth_id=" & imB2BAuth_id.ToString & ";"
                        ' Trace with default 7: order id 42 with no contact is replaced by 7 and
                        ' checked again, and the preview aborts only if 7 has no contact either.
                        ' If the order already used 7, the method aborts at once without a second
                        ' query.
                        If MySQLGetLongVALUE(strsql) = 0 Then
                            If imB2BAuth_id = defaultID Then
                                MessageBox.Show("Die unter Adresse --> Allgemein --> B2B Suite hinterlegte Standard ID ist nicht vorhanden. Bitte prüfen - hier wird abgebrochen.")
                                GoTo EndFehlerText
                            Else
                                imB2BAuth_id = defaultID
                                strsql = "Select id from `b2b_debtor_contact` where auth_id=" & imB2BAuth_id.ToString & ";"
                                If MySQLGetLongVALUE(strsql) = 0 Then
                                    MessageBox.Show("Die unter Adresse --> Allgemein --> B2B Suite hinterlegte Standard ID ist nicht vorhanden. Bitte prüfen - hier wird abgebrochen.")
                                    GoTo EndFehlerText
                                End If
                            End If
                        End If

                    End If

                End If

                ' Same column-list scheme as the customer case. Each table or alias gets its own
                ' prefix: order_, ordercustomer_, orderdelivery_, orderbillingaddress_,
                ' ordershippingaddress_ and ordertransaction_.
                sqlabfrage = "Select "


                For Each strFeldname In Order_FeldnamenListe
					If strFeldname.StartsWith("HEX_") = True Then
						sqlabfrage = sqlabfrage & " lower(hex(`order`.`" & Mid(strFeldname, 5) & "`)) as order_" & Mid(strFeldname, 5) & ","
					Else
						sqlabfrage = sqlabfrage & " `order`.`" & strFeldname & "` as order_" & strFeldname & ","
					End If
				Next
				For Each strFeldname In OrderCustomer_FeldnamenListe
					If strFeldname.StartsWith("HEX_") = True Then
						sqlabfrage = sqlabfrage & " lower(hex(`order_customer`.`" & Mid(strFeldname, 5) & "`)) as ordercustomer_" & Mid(strFeldname, 5) & ","
					Else
						sqlabfrage = sqlabfrage & " `order_customer`.`" & strFeldname & "` as ordercustomer_" & strFeldname & ","
					End If
				Next
				For Each strFeldname In OrderDelivery_FeldnamenListe
					If strFeldname.StartsWith("HEX_") = True Then
						sqlabfrage = sqlabfrage & " lower(hex(`order_delivery`.`" & Mid(strFeldname, 5) & "`)) as orderdelivery_" & Mid(strFeldname, 5) & ","
					Else
						sqlabfrage = sqlabfrage & " `order_delivery`.`" & strFeldname & "` as orderdelivery_" & strFeldname & ","
					End If
				Next
				For Each strFeldname In OrderBillingAddress_FeldnamenListe
					If strFeldname.StartsWith("HEX_") = True Then
						sqlabfrage = sqlabfrage & " lower(hex(`order_billingaddress`.`" & Mid(strFeldname, 5) & "`)) as orderbillingaddress_" & Mid(strFeldname, 5) & ","
					Else
						sqlabfrage = sqlabfrage & " `order_billingaddress`.`" & strFeldname & "` as orderbillingaddress_" & strFeldname & ","
					End If
				Next
				' The two country_state short codes come from two separately aliased joins,
				' orderbillingcs and ordershippingcs, so billing and shipping states stay
				' distinct.
				sqlabfrage = sqlabfrage & " `orderbillingcs`.`short_code` as orderbillingaddress_countrystate_shortcode,"

				For Each strFeldname In OrderShippingAddress_FeldnamenListe
					If strFeldname.StartsWith("HEX_") = True Then
						sqlabfrage = sqlabfrage & " lower(hex(`order_shippingaddress`.`" & Mid(strFeldname, 5) & "`)) as ordershippingaddress_" & Mid(strFeldname, 5) & ","
					Else
						sqlabfrage = sqlabfrage & " `order_shippingaddress`.`" & strFeldname & "` as ordershippingaddress_" & strFeldname & ","
					End If
				Next
				sqlabfrage = sqlabfrage & " `ordershippingcs`.`short_code` as ordershippingaddress_countrystate_shortcode,"
				For Each strFeldname In OrderTransaction_FeldnamenListe
					If strFeldname.StartsWith("HEX_") = True Then
						sqlabfrage = sqlabfrage & " lower(hex(`order_transaction`.`" & Mid(strFeldname, 5) & "`)) as ordertransaction_" & Mid(strFeldname, 5) & ","
					Else
						sqlabfrage = sqlabfrage & " `order_transaction`.`" & strFeldname & "` as ordertransaction_" & strFeldname & ","
					End If
				Next

				'B2bDaten anhängen
				If imB2BAuth_id > 0 Then
                    For Each strFeldname In B2BDEBTORCONTACT_Feldnamenliste
                      If strFeldname.StartsWith("HEX_") = True Then
                          sqlabfrage = sqlabfrage & " lower(hex(`b2b_debtor_contact`.`" & Mid(strFeldname, 5) & "`)) as b2bdebtorcontact_" & Mid(strFeldname, 5) & ","
                        Else
                          sqlabfrage = sqlabfrage & " `b2b_debtor_contact`.`" & strFeldname & "` as b2bdebtorcontact_" & strFeldname & ","
                         End If
                    Next
                    End If


                If sqlabfrage.EndsWith(",") Then sqlabfrage = Microsoft.VisualBasic.Left(sqlabfrage, sqlabfrage.Length - 1)


                sqlabfrage = sqlabfrage & " FROM"
                sqlabfrage = sqlabfrage & " `order` "
                ' All joins are left joins, so an order missing a customer, delivery or address
                ' row is still returned. The shipping address is reached through order_delivery,
                ' the billing address directly through the order.
                sqlabfrage = sqlabfrage & " LEFT OUTER JOIN `order_customer` ON (`order`.`id` = `order_customer`.`order_id`)"
                sqlabfrage = sqlabfrage & " LEFT OUTER JOIN `order_delivery` ON (`order`.`id` = `order_delivery`.`order_id`)"
                sqlabfrage = sqlabfrage & " LEFT OUTER JOIN `order_address` `order_billingaddress` ON (`order`.`billing_address_id` = `order_billingaddress`.`id`)"
                sqlabfrage = sqlabfrage & " LEFT OUTER JOIN `order_address` `order_shippingaddress` ON (`order_delivery`.`shipping_order_address_id` = `order_shippingaddress`.`id`)"
				sqlabfrage = sqlabfrage & " Left OUTER JOIN `country_state` AS orderbillingcs ON (`order_billingaddress`.`country_state_id` = `orderbillingcs`.`id`)"
				sqlabfrage = sqlabfrage & " Left OUTER JOIN `country_state` as ordershippingcs ON (`order_shippingaddress`.`country_state_id` = `ordershippingcs`.`id`)"

                ' When the shop has primary_order_transaction_id, the join picks exactly that
                ' transaction and its version. Otherwise it matches every transaction of the
                ' order, and LIMIT 1 keeps one of them.
                If Das_Shopware_Feld_Ist_Vorhanden.Contains("order.primary_order_transaction_id") = True Then
                    sqlabfrage = sqlabfrage & " LEFT OUTER JOIN `order_transaction` ON (`order`.`primary_order_transaction_id` = `order_transaction`.`id` AND `order`.`primary_order_transaction_version_id` = `order_transaction`.`version_id`)"
                Else
                    sqlabfrage = sqlabfrage & " LEFT OUTER JOIN `order_transaction` ON (`order`.`id` = `order_transaction`.`order_id`)"
                End If

                If imB2BAuth_id > 0 Then sqlabfrage = sqlabfrage & " LEFT OUTER JOIN `b2b_debtor_contact` ON (`b2b_debtor_contact`.`auth_id` = " & imB2BAuth_id.ToString & ")"


                ' The order id is given as hex, lower-cased, escaped and converted with unhex, as
                ' in the customer case.
                sqlabfrage = sqlabfrage & " where `order`.id = unhex('" & MySql.Data.MySqlClient.MySqlHelper.EscapeString(strDemoArtikelnummer.ToLower) & "')"
                If imB2BAuth_id > 0 Then
                    sqlabfrage = sqlabfrage & " AND `b2b_debtor_contact`.`auth_id` = " & imB2BAuth_id.ToString & " "
                End If

                sqlabfrage = sqlabfrage & " Limit 1;"
                ' The result is stored in MySQLDataset under "order", which is the table the
                ' checks below inspect.
                Call MySQLFillDataset("order", 30, "", sqlabfrage, "")
                Call Protokoll.WriteEntry("VorgangDownload: SQL Abfrage zum Daten holen: " & vbCrLf & sqlabfrage, 10)


                ' The same missing-table and zero-row handling as in the customer case, with an
                ' order-specific message.
                If IsNothing(MySQLDataset.Tables("order")) Then
                    LblVorschau.Text = "<DIE DEMO SHOPWAREBESTELLUNG KANN NICHT GEFUNDEN WERDEN - BITTE GÜLTIGE ORDERID EINTRAGEN>"
                    ComboVorschauDemoNr.BackColor = Color.LightPink
                    LblVorschau.BackColor = Color.LightPink
                    CmdLL_FX.Enabled = False
                    GoTo EndFehlerText
                Else
                    If MySQLDataset.Tables("order").Rows.Count = 0 Then
                        LblVorschau.Text = "<DIE DEMO SHOPWAREBESTELLUNG KANN NICHT GEFUNDEN WERDEN - BITTE GÜLTIGE ORDERID EINTRAGEN>"
                        ComboVorschauDemoNr.BackColor = Color.LightPink
                        LblVorschau.BackColor = Color.LightPink
                        CmdLL_FX.Enabled = False
                        GoTo EndFehlerText
                    End If
                End If

                LblVorschau.Text = ""

                '############ Vorgangsdaten in die LLVariable übertragen
                Call LL19.LL.Variables.AddFromDataRow(MySQLDataset.Tables("order").Rows(0))


#End Region

#Region "VorgangspositionDownload"

            ' Previews a single order line. The line item is the base table, and its product,
            ' order and order transaction are attached to it.
            Case EinstFormluarAufrufName.VORGANGPOSITIONDOWNLOAD

                Call Order_FeldnamenListe.Clear()
                Order_FeldnamenListe = MySQLGetFieldnames("order", False, True)

                Call OrderLineItem_Feldnamenliste.Clear()
                OrderLineItem_Feldnamenliste = MySQLGetFieldnames("order_line_item", False, True)

                Call Product_Feldnamenliste.Clear()
                Product_Feldnamenliste = MySQLGetFieldnames("product", False, True)

                Call OrderTransaction_FeldnamenListe.Clear()
                OrderTransaction_FeldnamenListe = MySQLGetFieldnames("order_transaction", False, True)

                ' updated_at is forced into the transaction list because the subquery branch below
                ' needs it, even if the schema query did not report it.
                If OrderTransaction_FeldnamenListe.Contains("updated_at") = False Then OrderTransaction_FeldnamenListe.Add("updated_at")

                sqlabfrage = "Select "

                For Each strFeldname In OrderLineItem_Feldnamenliste
					If strFeldname.StartsWith("HEX_") = True Then
						sqlabfrage = sqlabfrage & " lower(hex(`order_line_item`.`" & Mid(strFeldname, 5) & "`)) as orderlineitem_" & Mid(strFeldname, 5) & ","
					Else
						sqlabfrage = sqlabfrage & " `order_line_item`.`" & strFeldname & "` as orderlineitem_" & strFeldname & ","
					End If
				Next
				For Each strFeldname In Order_FeldnamenListe
					If strFeldname.StartsWith("HEX_") = True Then
						sqlabfrage = sqlabfrage & " lower(hex(`order`.`" & Mid(strFeldname, 5) & "`)) as order_" & Mid(strFeldname, 5) & ","
					Else
						sqlabfrage = sqlabfrage & " `order`.`" & strFeldname & "` as order_" & strFeldname & ","
					End If
				Next
				For Each strFeldname In Product_Feldnamenliste
					If strFeldname.StartsWith("HEX_") = True Then
						sqlabfrage = sqlabfrage & " lower(hex(`product`.`" & Mid(strFeldname, 5) & "`)) as product_" & Mid(strFeldname, 5) & ","
					Else
						sqlabfrage = sqlabfrage & " `product`.`" & strFeldname & "` as product_" & strFeldname & ","
					End If
				Next
				' Whether the order has a primary transaction is read from the order field list.
				' That list only contains the name in its HEX_ form, so the check uses
				' "HEX_primary_order_transaction_id".
				For Each strFeldname In OrderTransaction_FeldnamenListe
					If strFeldname.StartsWith("HEX_") = True Then
						sqlabfrage = sqlabfrage & " lower(hex(`order_transaction`.`" & Mid(strFeldname, 5) & "`)) as ordertransaction_" & Mid(strFeldname, 5) & ","
					Else
						If Order_FeldnamenListe.Contains("HEX_primary_order_transaction_id") = True Then
							sqlabfrage = sqlabfrage & " `order_transaction`.`" & strFeldname & "` as ordertransaction_" & strFeldname & ","
						Else
							' Without a primary transaction, the join may hit any transaction of
							' the order. updated_at is therefore taken as the maximum over all of
							' the order's transactions: for values t1 < t2 the column shows t2,
							' whichever transaction row was joined.
							If strFeldname.ToLower = "updated_at" Then
								sqlabfrage = sqlabfrage & " (SELECT max(`ot_max`.`" & strFeldname & "`) FROM `order_transaction` `ot_max` WHERE `ot_max`.`order_id` = `order`.`id`) as ordertransaction_" & strFeldname & ","
							Else
								sqlabfrage = sqlabfrage & " `order_transaction`.`" & strFeldname & "` as ordertransaction_" & strFeldname & ","
							End If
						End If
					End If
				Next
                ' Removes the trailing comma left by the last column, as in the other query
                ' builders.
                If sqlabfrage.EndsWith(",") Then sqlabfrage = Microsoft.VisualBasic.Left(sqlabfrage, sqlabfrage.Length - 1)

                sqlabfrage = sqlabfrage & " FROM"
                sqlabfrage = sqlabfrage & " `order_line_item` "
                ' Left joins keep the line item even when its product or order no longer exists.
                ' The related columns are then NULL.
                sqlabfrage = sqlabfrage & " LEFT OUTER JOIN `product` ON (`order_line_item`.`product_id` = `product`.`id`)"
                sqlabfrage = sqlabfrage & " LEFT OUTER JOIN `order` ON (`order_line_item`.`order_id` = `order`.`id`)"
                If Order_FeldnamenListe.Contains("HEX_primary_order_transaction_id") = True Then
                    sqlabfrage = sqlabfrage & " LEFT OUTER JOIN `order_transaction` ON (`order`.`primary_order_transaction_id` = `order_transaction`.`id` AND `order`.`primary_order_transaction_version_id` = `order_transaction`.`version_id`)"
				Else
                    sqlabfrage = sqlabfrage & " LEFT OUTER JOIN `order_transaction` ON (`order`.`id` = `order_transaction`.`order_id`)"
                End If

                ' The demo number here is the hex id of the order line, not of the order.
                sqlabfrage = sqlabfrage & " where order_line_item.id = unhex('" & MySql.Data.MySqlClient.MySqlHelper.EscapeString(strDemoArtikelnummer.ToLower) & "')"
                sqlabfrage = sqlabfrage & " Limit 1;"
                ' Stored in MySQLDataset under "orderlineitem", the name the not-found checks and
                ' the variable transfer use.
                Call MySQLFillDataset("orderlineitem", 29, "", sqlabfrage, "")

                Call Protokoll.WriteEntry("VorgangpositionDownload: SQL Abfrage zum Daten holen: " & vbCrLf & sqlabfrage, 10)

                ' Same not-found handling as for orders, with a message about the order line.
                If IsNothing(MySQLDataset.Tables("orderlineitem")) Then
                    LblVorschau.Text = "<DIE DEMO SHOPWAREBESTELLPOSITION KANN NICHT GEFUNDEN WERDEN - BITTE GÜLTIGE ID EINTRAGEN>"
                    ComboVorschauDemoNr.BackColor = Color.LightPink
                    LblVorschau.BackColor = Color.LightPink
                    CmdLL_FX.Enabled = False
                    GoTo EndFehlerText
                Else
                    If MySQLDataset.Tables("orderlineitem").Rows.Count = 0 Then
                        LblVorschau.Text = "<DIE DEMO SHOPWAREBESTELLPOSITION KANN NICHT GEFUNDEN WERDEN - BITTE GÜLTIGE ID EINTRAGEN>"
                        ComboVorschauDemoNr.BackColor = Color.LightPink
                        LblVorschau.BackColor = Color.LightPink
                        CmdLL_FX.Enabled = False
                        GoTo EndFehlerText
                    End If
                End If

                LblVorschau.Text = ""

                '############ Vorgangsdaten in die LLVariable übertragen
                Call LL19.LL.Variables.AddFromDataRow(MySQLDataset.Tables("orderlineitem").Rows(0))


#End Region

            ' Shows a message for an unknown form type but does not jump. The success tail below
            ' still runs, with the variable collection left empty.
            Case Else
                MessageBox.Show("Kein 'EinstFormName' hinterlegt")
        End Select

        ' Reached only when no branch jumped away. The field display comes back on, the combo
        ' turns green, and CmdLL_FX is enabled again.
        Call Formular_Felddarstellung(True)

        ComboVorschauDemoNr.BackColor = Color.LightGreen
        CmdLL_FX.Enabled = True

        ' Runs after the variables are loaded and the display is switched back on.
        Call Feldzuweisung_Textchange()

' Target of every error jump and end of the success path. It only restores the cursor, so on error
' paths the pink marking and the disabled field display remain.
EndFehlerText:
        Cursor.Current = Cursors.Default

    End Sub
End Class
