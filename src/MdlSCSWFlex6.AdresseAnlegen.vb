' Transfers one shop customer from the shop's MySQL database into the BpNT address (BPAdressen),
' address-record (BPAnschriften) and contact (BPAnsprechpartner) datasets, and returns the
' resulting address number, "DUBLETTE" or "-1". The single function first settles which address to
' write to: a number passed by the caller, the guest dummy number, an existing link in the CS_SC6
' mapping table, a duplicate match by e-mail, or a freshly numbered record. It then writes one
' address record and one contact for each shop address row that is synchronised. Field values come
' from formulas in the Feldzuweisungen tables, evaluated against the current shop row. The
' module-level dictionaries HashSWCustomeridBPAspID and HashSWCustomerAddressidBPAnsID mirror
' CS_SC6 rows across calls and are updated whenever a link is found or deleted. A final pass moves
' the default billing, shipping and contact flags onto this customer's records.
Imports BpNT
Imports MySql.Data.MySqlClient
Imports ShopConnectFlex6.MdlGlobal6
Imports ShopConnectFlex6.MdlBPFelderFB

Partial Module MdlSCSWFlex6

    ''' <summary>
    ''' SWCustomerID must be the hex text of the shop customer id, because every query passes it
    ''' through unhex(). BPadrNr_Dub and BPansNr_Dub let a caller force the target address, and in
    ''' that case no lookup and no duplicate search are done. The return value has three forms: the
    ''' address number on success, "DUBLETTE" when candidate duplicates were stored in
    ''' Customer_Dublette for a later decision, and "-1" after any error that reaches
    ''' ProzedurFehler.
    ''' </summary>
    Function BPAdresse_Anlegen60(ByVal SWCustomerID As String, ByVal DublettenCheckAktiv As Boolean, Optional ByVal BPadrNr_Dub As String = "", Optional ByVal BPansNr_Dub As Integer = 0) As String

        'BPadrNr_Dub übergibt eine BorderlineAdressnummer - wenn diese Routine von sich aus eine Dublette findet - dann wird der ansprechpartner und auch die Anschrift auf diese Adresse übertragen

        Dim SQLAbfrage As String
        ' One struct value is reused for every field assignment. Its inputs (formula, field type,
        ' target dataset, field name) are reset before each call, and LL_GetFXValue hands back a
        ' filled copy that must be assigned back, because a structure is passed and returned by
        ' value.
        Dim LLFXWERT As mdlBP_LL_Felder.LL_FXWertStruct
        Dim meldung As String
        Dim rueckgabe As String = ""
        Dim i As Integer
        Dim AdressenArray() As Object
        Dim AnschriftenArray() As Object
        Dim AnsprechpartnerArray() As Object
        Dim ArrayListe As String
        Dim fList As Integer

        Dim KundenanschriftID As String

        Dim rowCustomer As DataRow
        Dim rowFeldzuweisungen As DataRow

        Dim BPAdrNr As String
        Dim BPAnsNr As Integer
        Dim BPAspNr As Integer
        Dim BPAnsID As Integer
        Dim BPAspID As Integer
        Dim HASHKUNDEAP_ID As Integer

        ' Collects the contact IDs written during this call. The final pass marks exactly these
        ' contacts of the address as default (StdKz) and clears the flag on all others.
        Dim intKundeAnsprechIDListe As New HashSet(Of Integer)

        Dim intFehlercounter As Integer

        ' Start value handed to BPAdressen.SetupNr when a new address number is needed. It is
        ' written back after each creation, so the next search begins at the last number issued.
        Dim BPadrNr_Neu_ab As String = mdlFBDatenbank.FBGetProgrammParameter("BPAdrNR_Neu_ab", mdlFBDatenbank.FBProgramParameterType.STRING, "APPPARAMETER", Nothing).ToString
        Dim DublettenCheckEMailAdressenKontaktpersonen As Boolean = CBool(mdlFBDatenbank.FBHashGetProgrammParameter("DublettenCheckAspEmail", mdlFBDatenbank.FBProgramParameterType.BOOLEAN))
        Dim NoSyncShippingAddress As Boolean = CBool(mdlFBDatenbank.FBHashGetProgrammParameter("NoSyncShippingAddress", mdlFBDatenbank.FBProgramParameterType.BOOLEAN))

        ' Keys compare without regard to case, so "AdrNr" and "ADRNR" are the same entry.
        ' Dictionary.Add throws ArgumentException if two assignment rows in one table carry the
        ' same field name in any spelling.
        Dim HashBPFelderwerte As New Dictionary(Of String, Object)(StringComparer.OrdinalIgnoreCase)

        Dim AdrOhneKKUseStdAdrNr As Boolean = CBool(mdlFBDatenbank.FBHashGetProgrammParameter("AdrOhneKKUseStdAdrNr", mdlFBDatenbank.FBProgramParameterType.BOOLEAN))
        ' Used only together with AdrOhneKKUseStdAdrNr, when the shop row marks the customer as a
        ' guest.
        Dim StandardAdresseOhneKK As String = CStr(mdlFBDatenbank.FBHashGetProgrammParameter("AdrDummyNrOhneKK", mdlFBDatenbank.FBProgramParameterType.STRING))

        ' True when the target address already existed or was supplied. It stops fields flagged
        ' FELDNOUPDATE from being overwritten, and it decides whether the default-flag pass may be
        ' skipped when several address records exist.
        Dim AdresseStart_zu_BPAdrNr_gekommen As Boolean = False

        Dim StandardRechnungsAnsNr As Integer
        Dim StandardLieferAnsNr As Integer
        Dim DatensatzID As Integer

        ' When these two parameters are set, an existing address with more than one address record
        ' (or more than one contact) keeps its current default flags instead of having them moved.
        Dim AnzahlAnschriftenPrüfen As Boolean = CBool(mdlFBDatenbank.FBGetProgrammParameter("NoStdHakenBeiAns", mdlFBDatenbank.FBProgramParameterType.BOOLEAN, "APPPARAMETER", Nothing))
        Dim AnzahlAnsprechpartnerPrüfen As Boolean = CBool(mdlFBDatenbank.FBGetProgrammParameter("NoStdHakenBeiASP", mdlFBDatenbank.FBProgramParameterType.BOOLEAN, "APPPARAMETER", Nothing))

        Dim DuPLZ As String
        Dim DuSTR As String
        Dim DuOrt As String
        Dim Du_Land As Integer

        Dim DubletteGefunden_AdrNr As String

        ' Set to "VORHANDEN" once a customer-to-contact row is known to exist in CS_SC6. This
        ' keeps the insert further down from running a second time in the same call.
        Dim NewBPID As String = ""
        ' Same role as NewBPID, but for the CS_SC6 row that links one shop address to one address
        ' record. It is reset for each shop row.
        Dim AnschriftVerbindung As String
        Dim NeueCSID As String

        meldung = "SWCustomerID: " & SWCustomerID & " wird geprüft."
        If DublettenCheckAktiv Then
            meldung = meldung & " Dubletten sollen gesucht werden."
        Else
            meldung = meldung & " Dubletten sollen nicht gesucht werden."
        End If
        If Not BPadrNr_Dub = "" Then
            'Wenn BorderlineAdressnummer übergeben wurde, dann wird die Adressnummer direkt verwendet
            meldung = meldung & " Direkte Zuweisung zur Adresse: " & BPadrNr_Dub & ", Anschrift: " & BPansNr_Dub.ToString
            AdresseStart_zu_BPAdrNr_gekommen = True
        End If
        ' The numeric prefixes such as 17001 are log codes. The second argument is the log level,
        ' where 10 is the most detailed and 999 is always written.
        Protokoll.WriteEntryProcedure("17001 " & meldung, 999)


        'In der Tabelle CSC6 gibt es einen Link zwischen den Shopdaten und den Büro+ Daten. 
        'Hier wird nun geprüft, ob es eine Verbindung gibt.
        'Wenn es die Verbindung gibt, dann werden die Daten aktualisiert.
        'Wenn es die Verbindung nicht gibt, dann wird eine neue Anschrift angelegt.

        SQLAbfrage = "Select"

        ' Builds the select list from configured field names. A name such as "HEX_id" has its
        ' four-character prefix removed by Mid(wert, 5) and becomes " lower(hex(`customer`.`id`))
        ' As customer_id,", so binary ids arrive as lowercase hex text. Every entry ends with a
        ' comma. Later steps read customer_default_billing_address_id,
        ' customer_default_shipping_address_id, customer_guest, customer_email and
        ' customeraddress_id, so the lists must supply these columns.
        For Each wert As String In Used_Customer_Feldnamenliste
            'Schleife durch alle benötigten Felder
            If wert.StartsWith("HEX_") Then
                SQLAbfrage &= " lower(hex(`customer`.`" & Mid(wert, 5) & "`)) As customer_" & Mid(wert, 5) & ","
            Else
                SQLAbfrage &= " `customer`.`" & wert & "` As customer_" & wert & ","
            End If
        Next

        'geändert am 08.01.2020 für Flex4-6
        For Each wert As String In Used_CustomerAddress_Feldnamenliste
            'Schleife durch alle benötigten Felder
            If wert.StartsWith("HEX_") Then
                ' The same prefix rule applies to address columns, which are aliased with
                ' "customeraddress_". This is the prefix rowCustomer.Item("customeraddress_id")
                ' relies on later.
                SQLAbfrage &= " lower(hex(`customer_address`.`" & Mid(wert, 5) & "`)) As customeraddress_" & Mid(wert, 5) & ","
            Else
                SQLAbfrage &= " `customer_address`.`" & wert & "` As customeraddress_" & wert & ","
            End If
        Next

        ' Joined through a left join, so this alias is empty for addresses that have no state.
        SQLAbfrage &= " `country_state`.`short_code` as customeraddress_countrystate_shortcode,"

        For Each wert As String In Used_CustomerGroup_Feldnamenliste
            'Schleife durch alle benötigten Felder
            If wert.StartsWith("HEX_") Then
                SQLAbfrage &= " lower(hex(`customer_group`.`" & Mid(wert, 5) & "`)) As customergroup_" & Mid(wert, 5) & ","
            Else
                SQLAbfrage &= " `customer_group`.`" & wert & "` As customergroup_" & wert & ","
            End If
        Next

        For Each wert As String In Used_CustomergroupTranslation_Feldnamenliste
            'Schleife durch alle benötigten Felder
            If wert.StartsWith("HEX_") Then
                SQLAbfrage &= " lower(hex(`customer_group_translation`.`" & Mid(wert, 5) & "`)) As customergrouptranslation_" & Mid(wert, 5) & ","
            Else
                SQLAbfrage &= " `customer_group_translation`.`" & wert & "` As customergrouptranslation_" & wert & ","
            End If
        Next

        ' A fixed last column without a trailing comma closes the select list that the loops above
        ' left open.
        SQLAbfrage &= " `customer_address`.`created_at` as customeaddress_createdat"


        SQLAbfrage = SQLAbfrage & " FROM"

        SQLAbfrage = SQLAbfrage & " customer"

        ' Both joins are inner joins. A customer with no group, or whose group has no translation,
        ' produces no rows at all, and that is reported as error 17028 below.
        SQLAbfrage = SQLAbfrage & " INNER Join `customer_group` On (`customer`.`customer_group_id` = `customer_group`.`id`)"
        SQLAbfrage = SQLAbfrage & " INNER Join `customer_group_translation` On (`customer_group`.`id` = `customer_group_translation`.`customer_group_id`)"

        ' A left join keeps a customer who has no address, giving one row whose address columns
        ' are null.
        SQLAbfrage = SQLAbfrage & " LEFT OUTER JOIN `customer_address` On (`customer`.`id` = `customer_address`.`customer_id`)"
        SQLAbfrage = SQLAbfrage & " Left OUTER JOIN `country_state` ON (`customer_address`.`country_state_id` = `country_state`.`id`)"

        SQLAbfrage = SQLAbfrage & " where"

        ' Restricts the translation to the customer's own language, so each address appears once
        ' instead of once per group translation.
        SQLAbfrage = SQLAbfrage & "  `customer_group_translation`.`language_id` = `customer`.`language_id` And "

        'geändert am 06.12.2023
        SQLAbfrage &= " customer.id = unhex('" & MySqlHelper.EscapeString(SWCustomerID) & "')"

        ' Ordering by creation time makes Rows(0) the oldest address and fixes the order in which
        ' records and contacts are numbered in the loop below.
        SQLAbfrage &= " ORDER BY  "
        SQLAbfrage = SQLAbfrage & " `customer_address`.`created_at`;"

        Protokoll.WriteEntryProcedure("17002 " & SQLAbfrage, 10)

        ' The result is loaded into the shared MySQLDataset under the table name "customer", which
        ' every later step reads from.
        If Not MySQLFillDataset("customer", 23, "", SQLAbfrage, "") Then
            meldung = "17027 Da stimmt was nicht beim Versuch die Adresse aus dem Shop mit der Customer ID: " & SWCustomerID & " zu laden - die SQL Abfrage zum Einlesen der Felder hat einen Fehler ausgegeben."
            meldung = meldung & vbNewLine
            meldung = meldung & SQLAbfrage
            rueckgabe = "-1"
            GoTo ProzedurFehler
        End If

        Dim DSZahl As Integer
        ' A missing table or a failing Rows.Count both count as zero rows, so the code takes the
        ' same diagnostic path in either case.
        If IsNothing(MySQLDataset.Tables("customer")) = True Then
            DSZahl = 0
        Else
            Try
                DSZahl = MySQLDataset.Tables("customer").Rows.Count
            Catch ex As Exception
                DSZahl = 0
            End Try
        End If
        If DSZahl = 0 Then
            Dim DamnitDasProblemgeloestwerdenkann As String = ""
            ' The extra queries run only at log level 10. They tell an unknown customer apart from
            ' one without a group, so the log shows which of the listed checks failed.
            If Protokoll_Protokollierstufe = 10 Then
                SQLAbfrage = "Select customer.email from customer where customer.id=unhex('" & MySqlHelper.EscapeString(SWCustomerID) & "');"
                Dim email As String = MySQLGetStringVALUE(SQLAbfrage).Trim
                If email = "" Then
                    DamnitDasProblemgeloestwerdenkann = "Beim Versuch in der Tabelle customer die EMail Adresse des Kunden zu besorgen stimmt was nicht - da ist keine Mailadresse vorhanden - die Adresse gibt es entweder gar nicht oder ist ungültig weil ohne Mailadresse."
                Else
                    DamnitDasProblemgeloestwerdenkann = "In der Tabelle customer wurde der Datensatz gefunden - die Mailadresse des Kunden lautet: " & email & vbCrLf
                    SQLAbfrage = "Select hex(customer.customer_group_id) from customer where customer.id=unhex('" & MySqlHelper.EscapeString(SWCustomerID) & "');"
                    email = MySQLGetStringVALUE(SQLAbfrage)
                    If email = "" Then
                        DamnitDasProblemgeloestwerdenkann &= "Der Kunde ist in keiner Kundengruppe hinterlegt." & vbCrLf
                    Else
                        DamnitDasProblemgeloestwerdenkann &= "Der Kunde ist in der Kundengruppe mit der ID hinterlegt: " & email & vbCrLf & vbCrLf
                    End If
                End If
            End If
            meldung = "Fehler: '17028' Da stimmt was nicht beim Versuch die Adresse aus dem Shop mit der Customer ID: " & SWCustomerID & " zu laden - die Adresse gibt es im Webshop gar nicht oder es fehlt an Übersetzungen bei der Kundengruppe für die Sprache des Kunden! (Anzahl=0)" & vbNewLine
            meldung = meldung & "Prüfen Sie folgende Dinge:" & vbNewLine
            meldung = meldung & "Gibt es einen Adressdatensatz in der Tabelle customer ? Wenn nein, dann kann man die Bestellung nur manuell ausbuchen - ohne Adresse keine Übernahme möglich." & vbNewLine
            meldung = meldung & "Prüfen Sie die 'Kundengruppe' des Kunden, ob es die überhaupt gibt." & vbNewLine
            meldung = meldung & "Die Adresse ist einer Sprache zugeordnet. Prüfen Sie, ob es diese Sprache tatsächlich gibt." & vbNewLine
            meldung = meldung & "Prüfen Sie, ob es die Kundengruppe, die dem Kunden zugeordnet ist, in der Sprache des Kunden eine Übersetzung hat !!! Dieser Punkt fehlt meistens !" & vbNewLine
            meldung = meldung & "Nur wenn alle Punkte geprüft wurden und es immer noch nicht klappt, dann Allerex kontaktieren."
            If DamnitDasProblemgeloestwerdenkann <> "" Then
                meldung = meldung & vbNewLine & "Hier weitere Hinweise zu dem Problem:" & vbNewLine
                meldung = meldung & DamnitDasProblemgeloestwerdenkann
            Else
                meldung = meldung & vbNewLine & "Weitere Informationen - auch um welchen Kunden es sich möglicherweise handelt bekommt man, wenn man die maximale Protokollierung einschaltet."
            End If
            rueckgabe = "-1"
            GoTo ProzedurFehler
        End If


        ' Customer-level columns repeat on every joined row, so row 0 is enough. These ids are
        ' compared with each row's customeraddress_id to pick the default billing and shipping
        ' addresses.
        Dim kundenadresseid_Standard_Rechnungsanschrift As String = StringNOTDBNull(MySQLDataset.Tables("customer").Rows(0).Item("customer_default_billing_address_id"), "")
        Dim kundenadresseid_Standard_Lieferanschrift As String = StringNOTDBNull(MySQLDataset.Tables("customer").Rows(0).Item("customer_default_shipping_address_id"), "")


        ' Holds the oldest address id. The Customer_Dublette record uses it if a duplicate is
        ' reported, and the address loop overwrites it row by row.
        KundenanschriftID = StringNOTDBNull(MySQLDataset.Tables("customer").Rows(0).Item("customeraddress_id"), "")


        ' For a guest customer the configured dummy address number is used. It is routed through
        ' BPadrNr_Dub so the branch below skips the lookup and creation of an address.
        If AdrOhneKKUseStdAdrNr AndAlso
            BooleanNotDBnull(MySQLDataset.Tables("customer").Rows(0).Item("customer_guest"), False) Then
            'Durch den Namen des Parameters ergibt sich, dass das Programm auch dann die Adresse: AdrDummyNrOhneKK verwendet wenn es sich um einen Adressdatensatz handelt, der nicht auf ein Kundenkonto verweist 
            'In diesem Fall wird ein Adressdatensatz das Kunden auch nur als Gastkonto geführt
            'Wenn das so sein soll, dann darf kein Hakel bei: 'Direkt die Dummy-Adressnummer bei einem E-Mail Papier im Shop verwenden: gesetzt sein.
            'Ein E-Mail Papier ohne KK benötigt immer ein Gastkonto eingerichtet in den FLEX-Einstellungen - der Kunde kann sich dort nicht anmelden - er kann nur bestellen

            'Nun wird die Adresse verwendet, die in den FLEX7 Einstellungen hinterlegt ist in dem Parameter: AdrDummyNrOhneKK
            BPAdrNr = StandardAdresseOhneKK
            meldung = "Adresse ohne Kundenkonto wurde gefunden - es wird die Dummy-AdrNr verwendet: " & BPAdrNr
            Protokoll.WriteEntryProcedure("17003 " & meldung, 999)
            BPadrNr_Dub = BPAdrNr
        End If


        'Variablen zum Übermitteln an LL beschicken
        LL19.LL.Variables.AddFromDataRow(MySQLDataset.Tables("customer").Rows(0))

        ' With a given address number, the whole block that looks up, creates and writes the
        ' address master is skipped. Execution continues at AdresseGefunden and leaves the address
        ' master fields unchanged.
        If BPadrNr_Dub <> "" Then
            'Es soll kein Dublettencheck gemacht werden, sondern die Adresse einer vorgegebenen AdresseID übergeben werden
            BPAdrNr = BPadrNr_Dub
        Else

            'Als erstes wird die Adresse identifiziert
            intKundeAnsprechIDListe.Clear()

            '***************************************************************************
            'Die kundenid wird als erstes beim Ansprechpartner gesucht
            meldung = "1. Adresse des Kunden wird geprüft"
            Protokoll.WriteEntryProcedure("17004 " & meldung, 999)

            BPansNr_Dub = 0

            '**********************************************************************************
            '**********************************************************************************
            HASHKUNDEAP_ID = 0

            ' The dictionary is checked first and CS_SC6 second. A hit in CS_SC6 is copied into
            ' the dictionary, so later calls in the same run avoid the query.
            If HashSWCustomeridBPAspID.ContainsKey(SWCustomerID) Then
                HASHKUNDEAP_ID = HashSWCustomeridBPAspID.Item(SWCustomerID)
                meldung = "(1) Adresse prüfen: Zur Shopware Customerid: " & SWCustomerID & " wurde der Ansprechpartner mit der ID: " & HASHKUNDEAP_ID.ToString & " gefunden."
                NewBPID = "VORHANDEN"
            Else
                SQLAbfrage = "Select bpid from CS_SC6 where CS_SC6.swid='" & MySqlHelper.EscapeString(SWCustomerID) & "' and CS_SC6.swtable='customer' and CS_SC6.bptable='ANSPRECHPARTNER';"
                Protokoll.WriteEntry("17005 " & SQLAbfrage, 10)
                HASHKUNDEAP_ID = MySQLGetIDVALUE(SQLAbfrage)
                If HASHKUNDEAP_ID > 0 Then
                    meldung = "(2) Adresse prüfen: Zur Shopware Customerid: " & SWCustomerID & " wurde der Ansprechpartner mit der ID: " & HASHKUNDEAP_ID.ToString & " gefunden."
                    HashSWCustomeridBPAspID.Add(SWCustomerID, HASHKUNDEAP_ID)
                    NewBPID = "VORHANDEN"
                Else
                    meldung = "(3) Adresse prüfen: Zur Shopware Customerid: " & SWCustomerID & " wurde bislang kein Ansprechpartner gefunden."
                End If
            End If
            Protokoll.WriteEntry("17006 " & meldung, 10)

            BPAdrNr = ""
            BPAnsNr = 0
            ' A linked contact was found, so the address is the one that contact belongs to. The
            ' seek pattern repeats throughout: cancel any range, move to the first record, select
            ' the index, SetKey, fill the key fields, then GotoKey.
            If HASHKUNDEAP_ID > 0 Then
                '**********************************************************************************
                '**********************************************************************************

                If BPAnsprechpartner.IsRanged Then
                    BPAnsprechpartner.CancelRange()
                End If
                BPAnsprechpartner.First()
                BPAnsprechpartner.Indices.Item("ID").Select()
                BPAnsprechpartner.SetKey()
                BPAnsprechpartner.Fields.Item("ID").AsInteger = HASHKUNDEAP_ID
                If BPAnsprechpartner.GotoKey Then
                    BPAdrNr = StringNOTDBNull(BPAnsprechpartner.Fields.Item("AdrNr").Text, "")
                    BPAnsNr = BPAnsprechpartner.Fields.Item("AnsNr").Value
                    BPAspNr = BPAnsprechpartner.Fields.Item("AspNr").Value
                    'Mit dieser Adressnummer erfolgt die Aktualisierung der Daten.
                    'Bildlich gesehen: Es liegt ein Link zur Adresse vor, weil da das Shopmerkfeld auf die Ansprechpartnernummer verweist.
                    'Bei der Aktualisierung wird dieser Link nicht weitergegeben sondern geprüft.

                    meldung = "Der Ansprechpartner mit der ID: '" & HASHKUNDEAP_ID.ToString & "' wurde in der Tabelle Ansprechpartner gefunden. Die Anschrift wird verändert:" & BPAdrNr & " - x - " & BPAspNr.ToString
                    Protokoll.WriteEntryProcedure("17007 " & meldung, 999)
                Else
                    'Wenn der Ansprechpartner nicht gefunden werden konnte, dann wird die Verknüpfung gelöscht
                    HASHKUNDEAP_ID = 0
                    ' The contact behind the link no longer exists, so the cache entry and the link
                    ' row are removed and the address is then handled as unlinked.
                    NewBPID = ""
                    HashSWCustomeridBPAspID.Remove(SWCustomerID)
                    SQLAbfrage = "Delete from CS_SC6 where CS_SC6.swid='" & MySqlHelper.EscapeString(SWCustomerID) & "' and CS_SC6.swtable='customer' and CS_SC6.bptable='ANSPRECHPARTNER';"
                    MySQLExecuteSQLNonQuery(SQLAbfrage, False)
                End If
            End If


            ' Only an unlinked customer is checked for duplicates. A linked customer always keeps
            ' the address of its contact.
            If HASHKUNDEAP_ID <= 0 Then

                BPAspNr = 0

                'Der Ansprechpartner wurde nicht gefunden, nun wird die Anschrift einer Dublettenprüfung unterzogen
                If DublettenCheckAktiv Then

                    ' The postal code, street, city and country used for the duplicate search are
                    ' computed with the same formulas that fill the address record, evaluated
                    ' against row 0. An empty formula or an evaluation error stops the transfer
                    ' with "-1".
                    SQLAbfrage = "Select Feldzuweisung from Feldzuweisungen where Zieltabelle='ANSCHRIFT' and Feldname='PLZ';"
                    meldung = mdlFBDatenbank.FBGetOneStringValue(SQLAbfrage, "FEHLERFEHLERFEHLER", Nothing)

                    If meldung = "" Then
                        meldung = "17029 Dublettenprüfung: kann keine Postleitzahlzuweisung bei 'Adresse -> Shopware zu Büro+' (Feldname: PLZ) finden - das ist für die Dublettenprüfung aber notwendig."
                        rueckgabe = "-1"
                        GoTo ProzedurFehler
                    Else
                        Try
                            DuPLZ = CStr(LL19.LL.EvaluateExpression(meldung, True))
                        Catch ex As Exception
                            meldung = "17030 (DublettePLZ): " & vbCrLf & ex.Message & vbCrLf & "Kann die Formel dazu nicht finden!" & vbCrLf & meldung
                            rueckgabe = "-1"
                            GoTo ProzedurFehler
                        End Try
                    End If

                    SQLAbfrage = "Select Feldzuweisung from Feldzuweisungen where Zieltabelle='ANSCHRIFT' and Feldname='STR';"
                    meldung = mdlFBDatenbank.FBGetOneStringValue(SQLAbfrage, "FEHLERFEHLERFEHLER", Nothing)

                    If meldung = "" Then
                        meldung = "17031 Dublettenprüfung: kann keine Strassenzuweisung bei 'Adresse -> Shopware zu Büro+' (Feldname: STR) finden - das ist für die Dublettenprüfung aber notwendig."
                        rueckgabe = "-1"
                        GoTo ProzedurFehler
                    Else
                        Try
                            DuSTR = CStr(LL19.LL.EvaluateExpression(meldung, True))
                        Catch ex As Exception
                            meldung = "17032 (DubletteStr): " & vbCrLf & ex.Message & vbCrLf & "Kann die Formel dazu nicht finden!" & vbCrLf & meldung
                            rueckgabe = "-1"
                            GoTo ProzedurFehler

                        End Try
                    End If

                    SQLAbfrage = "Select Feldzuweisung from Feldzuweisungen where Zieltabelle='ANSCHRIFT' and Feldname='ORT';"
                    meldung = mdlFBDatenbank.FBGetOneStringValue(SQLAbfrage, "FEHLERFEHLERFEHLER", Nothing)

                    If meldung = "" Then
                        meldung = "17033 Dublettenprüfung: kann keine Ortzuweisung bei 'Adresse -> Shopware zu Büro+' (Feldname: ORT) finden - das ist für die Dublettenprüfung aber notwendig."
                        rueckgabe = "-1"
                        GoTo ProzedurFehler
                    Else
                        Try
                            DuOrt = CStr(LL19.LL.EvaluateExpression(meldung, True))
                        Catch ex As Exception
                            meldung = "17034 (DubletteOrt): " & vbCrLf & ex.Message & vbCrLf & "Kann die Formel dazu nicht finden!" & vbCrLf & meldung
                            rueckgabe = "-1"
                            GoTo ProzedurFehler
                        End Try
                    End If

                    SQLAbfrage = "Select Feldzuweisung from Feldzuweisungen where Zieltabelle='ANSCHRIFT' and Feldname='LAND';"
                    meldung = mdlFBDatenbank.FBGetOneStringValue(SQLAbfrage, "FEHLERFEHLERFEHLER", Nothing)

                    If meldung = "" Then
                        meldung = "17035 Dublettenprüfung: kann keine Landzuweisung bei 'Adresse -> Shopware zu Büro+' (Feldname: LAND) finden - das ist für die Dublettenprüfung aber notwendig."
                        rueckgabe = "-1"
                        GoTo ProzedurFehler
                    Else
                        Try
                            ' CInt is applied to the result, so the LAND formula has to produce a
                            ' numeric country value. Text that cannot be converted lands in the
                            ' Catch as error 17036.
                            Du_Land = CInt(LL19.LL.EvaluateExpression(meldung, True))
                        Catch ex As Exception
                            meldung = "17036 (DubletteLand): " & vbCrLf & ex.Message & vbCrLf & "Kann die Formel dazu nicht finden!" & vbCrLf & meldung
                            rueckgabe = "-1"
                            GoTo ProzedurFehler
                        End Try

                    End If

                    'Hier die Abfrage
                    Dim DuMail As String = StringNOTDBNull(MySQLDataset.Tables("customer").Rows(0).Item("customer_email"), "")

                    meldung = "Dublettenprüfung mit folgenden Daten:" & vbCrLf
                    meldung = meldung & "PLZ: " & DuPLZ & ", "
                    meldung = meldung & "Ort: " & DuOrt & ", "
                    meldung = meldung & "Strasse: " & DuSTR & ", "
                    meldung = meldung & "Land: " & Du_Land.ToString & ", "
                    meldung = meldung & "email: " & DuMail
                    Protokoll.WriteEntryProcedure("17008 " & meldung, 999)

                    ' Gets the duplicate-search object from the BpNT application.
                    ' FindFirstDoublette and FindNextDoublette then walk its matches.
                    BPSpecialObjectDoublette = BPapp.GetSpecialObject(SpecialObjects.bpsoDoublette)


                    Dim DeubletteGefunden As String = ""
                    DubletteGefunden_AdrNr = ""

                    ' A hit is recorded as "AdrNr/AnsNr", for example "10005/1". The string is
                    ' therefore never empty once a match exists, even if both parts are blank,
                    ' which is why the two checks below test the parts themselves.
                    If BPSpecialObjectDoublette.FindFirstDoublette(Du_Land, DuPLZ, DuOrt, DuSTR) Then
                        DeubletteGefunden = BPSpecialObjectDoublette.LastAdrNr.Trim & "/" & BPSpecialObjectDoublette.LastAnsNr.Trim
                    End If

                    ' A match whose address number or address-record number is blank cannot be
                    ' linked to, so the transfer stops with "-1" instead of writing to an unknown
                    ' record.
                    If Not DeubletteGefunden = "" Then
                        'Die 1. Dublette wurde gefunden

                        If StringNOTDBNull(BPSpecialObjectDoublette.LastAdrNr.Trim(), "") = "" Then
                            meldung = "17037 Eine Dublette wurde gefunden - der Datensatz enthält aber keine Adressnummer - hier kann nicht fortgesetzt werden. Prüfen Sie alle Anschriften im büro+, dass die auch gültige Adressnummern haben!"
                            rueckgabe = "-1"
                            GoTo ProzedurFehler

                        ElseIf StringNOTDBNull(BPSpecialObjectDoublette.LastAnsNr.Trim(), "") = "" Then
                            meldung = "17038 Eine Dublette wurde gefunden mit der Adressnummer: " & StringNOTDBNull(BPSpecialObjectDoublette.LastAdrNr, "") & " die gefundene Anschrift dazu enthält aber keine Anschriftnummer - hier kann nicht fortgesetzt werden. Prüfen Sie alle Anschriften im büro+, dass die auch gültige Adressnummern haben!"
                            rueckgabe = "-1"
                            GoTo ProzedurFehler

                        End If
                    End If


                    ' Starts the comma list of candidates with the first match. It stays empty if
                    ' nothing was found.
                    DubletteGefunden_AdrNr = DeubletteGefunden


                    ' The e-mail check reads BPAnsprechpartner2, a second contact dataset, so the
                    ' position of BPAnsprechpartner is not disturbed.
                    If DublettenCheckEMailAdressenKontaktpersonen Then
                        'Bei der Dublettensuche sollen nicht nur die Subtabelle Adressen, sondern auch nach den Email-Adressen der 
                        'Kontaktpersonen geschaut werden

                        Protokoll.WriteEntry("17009 Die Dublettensuche soll auch die Mailadressen der Ansprechpartner prüfen.", 10)
                        If Not DeubletteGefunden = "" Then
                            Protokoll.WriteEntry("17010 Mailadressen der Ansprechpartner bei Anschrift: " & DeubletteGefunden & " wird gescannt.", 10)
                            BPAnsprechpartner2.First()
                            BPAnsprechpartner2.Indices.Item("AdrNrAnsNrAspNr").Select()
                            BPAnsprechpartner2.SetKey()
                            BPAnsprechpartner2.Fields.Item("AdrNr").AsString = BPSpecialObjectDoublette.LastAdrNr.Trim()
                            ' KeyFieldCount = 1 turns the three-part index into a search on AdrNr
                            ' alone. GotoKey then lands on the first contact of that address, and
                            ' the loop walks on while AdrNr still matches.
                            BPAnsprechpartner2.KeyFieldCount = 1
                            If BPAnsprechpartner2.GotoKey Then
                                Do While BPAnsprechpartner2.Fields.Item("AdrNr").Text = BPSpecialObjectDoublette.LastAdrNr And Not BPAnsprechpartner2.Eof
                                    ' The comparison ignores case and surrounding spaces and
                                    ' accepts either of the two contact e-mail fields.
                                    If StringNOTDBNull(BPAnsprechpartner2.Fields.Item("EMail1").Text, "").ToLower().Trim = DuMail.ToLower.Trim Or
                                        StringNOTDBNull(BPAnsprechpartner2.Fields.Item("EMail2").Text, "").ToLower().Trim = DuMail.ToLower.Trim Then


                                        meldung = "Es wurde eine Adressdublette bei Adresse: " & DeubletteGefunden & " gefunden, die automatisch zugewiesen wurde. AnsprechpartnerID:" & StringNOTDBNull(BPAnsprechpartner2.Fields.Item("ID").Text, "")
                                        Protokoll.WriteEntryProcedure("17011 " & meldung, 999)
                                        'Jetzt wird der erste Ansprechpartner, dessen Mailadresse zueinander passt, als neue Dublette genommen
                                        BPadrNr_Dub = BPSpecialObjectDoublette.LastAdrNr.Trim()
                                        BPansNr_Dub = IntegerNotDBNull(BPAnsprechpartner2.Fields.Item("AnsNr").Value, 0)
                                        'Damit die Neuanlage einer Dublette übersprungen wird, muss hier häckchen gesetzt werden
                                        AdresseStart_zu_BPAdrNr_gekommen = True
                                        'Die Adresse wurde gefunden => neue Anschrift und gegebenfalls gleich einen Ansprechpartner anlegen
                                        BPAdrNr = BPSpecialObjectDoublette.LastAdrNr
                                        ' On a match, the jump skips creating and editing the
                                        ' address master. Only the records and contacts for the
                                        ' shop addresses are written to the matched address, and
                                        ' AdresseStart_zu_BPAdrNr_gekommen protects its
                                        ' FELDNOUPDATE fields.
                                        GoTo AdresseGefunden
                                    Else
                                        BPAnsprechpartner2.Next()
                                    End If

                                Loop
                                Protokoll.WriteEntry("17054 Bei der ersten gefundenen Adressdublette: " & BPSpecialObjectDoublette.LastAdrNr & " hat kein Ansprechpartner die Mailadresse: " & DuMail.ToLower.Trim, 10)
                            Else
                                Protokoll.WriteEntry("17055 Bei der ersten gefundenen Adressdublette: " & BPSpecialObjectDoublette.LastAdrNr & " wurde gar kein Ansprechpartner gefunden.", 10)
                            End If
                        Else
                            Protokoll.WriteEntry("17056 Es wurde keine Adressdublette gefunden - somit kann auch nicht nach einem vorhandenen Ansprechpartner geschaut werden.", 10)
                        End If
                    End If


                    ' Further candidates are searched by country, city and street only, because
                    ' FindNextDoublette gets no postal code. Each candidate goes through the same
                    ' e-mail check, and the first contact whose e-mail matches ends the search as
                    ' above.
                    If Not DeubletteGefunden = "" Then

                        'Die 2. bis xte Dublette wird jetzt gesucht
                        Do While BPSpecialObjectDoublette.FindNextDoublette(Du_Land, DuOrt, DuSTR)

                            If Not StringNOTDBNull(BPSpecialObjectDoublette.LastAdrNr, "") = "" Then

                                DeubletteGefunden = BPSpecialObjectDoublette.LastAdrNr.Trim & "/" & BPSpecialObjectDoublette.LastAnsNr.Trim

                                If Not DeubletteGefunden = "" Then
                                    'Die Anschrift wurde erkannt - Ansprechpartner vorher suchen
                                    Protokoll.WriteEntry("17012 Weitere Adressdubletten scannen: " & DeubletteGefunden, 10)

                                    If DublettenCheckEMailAdressenKontaktpersonen Then
                                        BPAnsprechpartner2.First()
                                        BPAnsprechpartner2.Indices.Item("AdrNrAnsNrAspNr").Select()
                                        BPAnsprechpartner2.SetKey()
                                        BPAnsprechpartner2.Fields.Item("AdrNr").AsString = BPSpecialObjectDoublette.LastAdrNr
                                        BPAnsprechpartner2.KeyFieldCount = 1

                                        If BPAnsprechpartner2.GotoKey Then
                                            Do While BPAnsprechpartner2.Fields.Item("AdrNr").Text = BPSpecialObjectDoublette.LastAdrNr And Not BPAnsprechpartner2.Eof
                                                If StringNOTDBNull(BPAnsprechpartner2.Fields.Item("EMail1").Text, "").ToLower().Trim = DuMail.ToLower.Trim Or
                                                    StringNOTDBNull(BPAnsprechpartner2.Fields.Item("EMail2").Text, "").ToLower().Trim = DuMail.ToLower.Trim Then
                                                    meldung = "Es wurde eine Adressdublette bei Adresse: " & DeubletteGefunden & " gefunden, die automatisch zugewiesen wurde. AnsprechpartnerID:" & StringNOTDBNull(BPAnsprechpartner2.Fields.Item("ID").Text, "")
                                                    Protokoll.WriteEntryProcedure("17013 " & meldung, 999)
                                                    BPAdrNr = BPSpecialObjectDoublette.LastAdrNr
                                                    'Jetzt wird später der erste Ansprechpartner, dessen Mailadresse zueinander passt, als neue Dublette genommen
                                                    AdresseStart_zu_BPAdrNr_gekommen = True
                                                    'Die Adresse wurde gefunden => neue Anschrift und gegebenfalls gleich einen Ansprechpartner anlegen
                                                    BPadrNr_Dub = BPSpecialObjectDoublette.LastAdrNr
                                                    BPansNr_Dub = IntegerNotDBNull(BPAnsprechpartner2.Fields.Item("AnsNr").Value, 0)
                                                    GoTo AdresseGefunden
                                                Else
                                                    BPAnsprechpartner2.Next()
                                                End If
                                            Loop
                                            Protokoll.WriteEntry("17057 Bei der weiteren gefundenen Adressdublette: " & BPSpecialObjectDoublette.LastAdrNr & " hat kein Ansprechpartner die Mailadresse: " & DuMail.ToLower.Trim, 10)
                                        Else
                                            Protokoll.WriteEntry("17058 Bei der weiteren gefundenen Adressdublette: " & BPSpecialObjectDoublette.LastAdrNr & " wurde gar kein Ansprechpartner gefunden.", 10)
                                        End If

                                    End If

                                    ' Each further candidate is appended. For example "10005/1"
                                    ' followed by a match 10020/2 gives "10005/1,10020/2".
                                    DubletteGefunden_AdrNr &= "," & DeubletteGefunden
                                End If
                            End If
                        Loop

                        'DubletteGefunden_AdrNr kann eine oder aber auch mehrere Dubletten enthalten

                        If Right(DubletteGefunden_AdrNr, 1) = "," Then
                            ' Removes a trailing comma if one is present, so the stored list has
                            ' no empty last entry.
                            DubletteGefunden_AdrNr = Left(DubletteGefunden_AdrNr, DubletteGefunden_AdrNr.Length - 1)
                        End If

                        meldung = "Es wurden AdressDubletten gefunden: " & DubletteGefunden_AdrNr
                        Protokoll.WriteEntryProcedure("17014 " & meldung, 999)

                        'In die Tabelle Customer_Dublette wird der Dublettenfund eingetragen
                        SQLAbfrage = "UPDATE or INSERT INTO Customer_Dublette (SWCUSTOMERID,BPAdrnr,SWCUSTOMERADDRESSID) "
                        ' Upserts on SWCUSTOMERID, so each customer keeps one row that is
                        ' overwritten on every run. Single quotes are doubled for the string
                        ' literals.
                        SQLAbfrage &= " values ('" & SWCustomerID.Replace("'", "''") & "','" & DubletteGefunden_AdrNr.Replace("'", "''") & "','" & KundenanschriftID.Replace("'", "''") & "') matching (SWCUSTOMERID);"
                        mdlFBDatenbank.FBExecuteSQLNonQuery(SQLAbfrage, Nothing, "")

                        'Durch das Setzen der Variable Rueckgabe wird gegenüber der Aufrufprozedur klar gemacht, dass eine Dublette gefunden wurde.
                        'Die Aufrufroutine kann dann entscheiden, was gemacht werden soll.
                        rueckgabe = "DUBLETTE"
                        ' Goes to ProzedurEnde rather than ProzedurFehler, so the caller receives
                        ' "DUBLETTE" as a normal result and no address is created or changed.
                        GoTo ProzedurEnde

                    End If
                End If

            End If

            'neue Adressnummer vergeben, wenn noch keine Adressnummer ermittelt wurde.

            If HASHKUNDEAP_ID > 0 Then
                ' The linked contact gave an address number. It must exist in BPAdressen,
                ' otherwise the inconsistency is logged together with the delete statement for the
                ' stale link, and the transfer fails.
                If BPAdressen.IsRanged Then
                    BPAdressen.CancelRange()
                End If
                BPAdressen.First()
                BPAdressen.Indices.Item("Nr").Select()
                BPAdressen.SetKey()
                BPAdressen_AdrNr.AsString = BPAdrNr
                'Wenn die Adressnummer gefunden wurde, dann die Daten aktualisieren

                If Not BPAdressen.GotoKey Then
                    meldung = "17040 Es wurde ein Ansprechpartner gefunden (ID: " & HASHKUNDEAP_ID.ToString & "), der im Shop der CustomerID: " & SWCustomerID & " zugewiesen ist - dieser Ansprechpartner gehört laut büro+ Datenbank zur Adresse: " & BPAdrNr & " die wurde aber nicht gefunden..." & vbCrLf
                    meldung = meldung & "Dieses Konstrukt kann und darf es eigentlich nicht geben - Reorganisation machen !" & vbCrLf
                    Protokoll.WriteErrorEntry(meldung & vbCrLf & "Delete from CS_SC6 where CS_SC6.swid='" & SWCustomerID & "' and CS_SC6.swtable='customer' and CS_SC6.bptable='ANSPRECHPARTNER';")
                    rueckgabe = "-1"
                    GoTo ProzedurFehler
                Else
                    AdresseStart_zu_BPAdrNr_gekommen = True

                End If

            Else
                AdresseStart_zu_BPAdrNr_gekommen = False
                ' No link and no duplicate, so a new address master is appended. Its number is the
                ' one SetupNr finds starting from BPAdrNR_Neu_ab.
                BPAdressen_Append()
                'Die neue Adresse soll angelegt werden - der Ansprechpartner wird später angelegt.

                'Die neue Adressnummer wird ab der hinterlegten Nummer gesucht
                BPAdrNr = BPAdressen.SetupNr(BPadrNr_Neu_ab)

                meldung = "Eine neue Adressnummer ab: " & BPadrNr_Neu_ab & " wurde gesucht - neue Nummer: " & BPAdrNr
                BPAdressen_AdrNr.Text = BPAdrNr
                Protokoll.WriteEntryProcedure("17015 " & meldung, 999)

                intFehlercounter = 0
' Up to ten posting attempts, one second apart. After the tenth failure the append is cancelled
' and an error entry is logged.
schleifeAdrAnlegen:
                Try
                    BPAdressen.Post()
                Catch ex As Exception
                    intFehlercounter += 1
                    meldung = "Zum: " & intFehlercounter.ToString & ". mal ist ein Fehler ist aufgetreten beim Versuch die Adresse im Büro+ zu speichern: " & ex.Message
                    Protokoll.WriteEntry(meldung, 999)
                    System.Threading.Thread.Sleep(1000)
                    If intFehlercounter < 10 Then
                        GoTo schleifeAdrAnlegen
                    Else
                        BPAdressen.Cancel()
                        Protokoll.WriteErrorEntry("Auch nach dem 10. Versuch ist es nicht geglückt die Adresse im büro+ zu speichern.")
                    End If
                End Try

                'Hier wird die Adressnummer aktualisiert.
                mdlFBDatenbank.FBSetProgrammParameter("BPAdrNR_Neu_ab", mdlFBDatenbank.FBProgramParameterType.STRING, BPAdrNr, "APPPARAMETER", Nothing)

                ' The new record is located again by its number, so the Edit that follows works on
                ' it.
                BPAdressen.First()
                BPAdressen.Indices.Item("Nr").Select()
                BPAdressen.SetKey()
                BPAdressen_AdrNr.AsString = BPAdrNr
                BPAdressen.GotoKey()
            End If

            Protokoll.WriteEntryProcedure("17016 Adresse: " & BPAdrNr & " wird editiert.", 10)
            HashBPFelderwerte.Clear()


            For i = 0 To mdlFBDatenbank.FBDataset.Tables("FELDZUWEISUNGEN_ADRESSE").Rows.Count - 1
                rowFeldzuweisungen = mdlFBDatenbank.FBDataset.Tables("FELDZUWEISUNGEN_ADRESSE").Rows(i)
                ' On an existing address, rows flagged FELDNOUPDATE are skipped. Those fields are
                ' therefore written only when an address is first created and later edits in the
                ' ERP are kept.
                If AdresseStart_zu_BPAdrNr_gekommen And rowFeldzuweisungen.Item("FELDNOUPDATE").ToString.ToUpper = "TRUE" Then
                    'Neuanlage nur mit INSERT TRUE
                    Continue For
                End If
                SQLAbfrage = rowFeldzuweisungen.Item("Feldzuweisung")
                LLFXWERT.Fehler_erhalten = False
                LLFXWERT.FeldTyp = rowFeldzuweisungen.Item("FELDTYP").ToString.ToUpper
                LLFXWERT.FXFormel = SQLAbfrage
                LLFXWERT.FXWert = ""
                LLFXWERT.Meldung = ""
                LLFXWERT.Zieltabelle = "Adresse"
                LLFXWERT.Zieldataset = BPAdressen
                LLFXWERT.Feldname = rowFeldzuweisungen.Item("Feldname").ToString
                LLFXWERT.Zielobjekt = Nothing
                ' Evaluates the formula against the variables registered from row 0. Only results
                ' without an error are collected, so a failing formula simply leaves its field
                ' unchanged.
                LLFXWERT = mdlBP_LL_Felder.LL_GetFXValue(LLFXWERT)

                If LLFXWERT.Fehler_erhalten = False Then

                    'Besonderheit: Adressen_Suchbeg muss noch eine Prüfung um mindestens einen Punkt 
                    'gefolgt von einem Leerzeichen bekommen - sonst wird bei der Kundeneingabe der Vorschlag unvollständig sein - und es wird kein Beginn vorgeschlagen (Nachnamenanfang)
                    If LLFXWERT.Feldname.ToUpper = "SUCHBEG" Then LLFXWERT.FXWert = BPAdresseSuchbegAnpassen(LLFXWERT.FXWert)

                    ' Search-term values go through BPAdresseSuchbegAnpassen before they are
                    ' stored.
                    HashBPFelderwerte.Add(LLFXWERT.Feldname, LLFXWERT.FXWert)
                End If
            Next
            Protokoll.WriteEntryProcedure("17017 Alle Felder der Adresse angepasst - nun kommt der 'Post' in die Datenbanktabelle.", 10)


            'Adressen speichern
            ArrayListe = BPGetAcquireStringFromHashtable("Adressen", HashBPFelderwerte)

            ' Field names and values are written in one call. The value array is filled in the
            ' dictionary's enumeration order, so it matches the field list only if
            ' BPGetAcquireStringFromHashtable lists the keys in that same order.
            fList = BPAdressen.AcquireFieldList(ArrayListe)

            ' With no collected field, ReDim(-1) yields an empty array.
            ReDim AdressenArray(HashBPFelderwerte.Count - 1)
            Try
                HashBPFelderwerte.Values.CopyTo(AdressenArray, 0)
            Catch ex As Exception
                meldung = "17041 Ein Fehler ist aufgetreten beim Versuch die Felder einer Adresse in ein Büro+ Array zu kopieren: " & ex.Message
                rueckgabe = "-1"
                GoTo ProzedurFehler
            End Try

            ' BPAdressen_Edit returns a non-empty text on failure. That text is not copied into
            ' meldung, so the log shows whatever message was held before.
            If BPAdressen_Edit() <> "" Then
                rueckgabe = "-1"
                GoTo ProzedurFehler
            End If

            Try
                BPAdressen.WriteFieldListValues(fList, AdressenArray)
            Catch ex As Exception
                meldung = "17042 Ein Fehler ist aufgetreten beim Versuch eine Adresse mit Array Werten zu füllen: " & vbCrLf
                meldung = meldung & ArrayListe & vbCrLf
                meldung = meldung & "Werte, die hinterlegt werden sollen: " & vbCrLf
                For Each hashkeyvarpair As KeyValuePair(Of String, Object) In HashBPFelderwerte
                    meldung = meldung & hashkeyvarpair.Key & " - " & hashkeyvarpair.Value.ToString & vbCrLf
                Next
                meldung = meldung & "Ausnahmefehler: " & ex.Message
                rueckgabe = "-1"
                GoTo ProzedurFehler
            End Try

            intFehlercounter = 0
' The same ten-attempt retry is used here, but a final failure is treated as an error and the
' transfer returns "-1".
schleifeaa1:
            Try
                BPAdressen.Post()
            Catch ex As Exception
                intFehlercounter += 1
                meldung = "Zum: " & intFehlercounter.ToString & ". mal ist ein Fehler ist aufgetreten beim Versuch die Adresse im Büro+ zu speichern: " & ex.Message
                Protokoll.WriteEntry(meldung, 999)
                System.Threading.Thread.Sleep(1000)
                If intFehlercounter < 10 Then
                    GoTo schleifeaa1
                Else
                    BPAdressen.Cancel()
                    meldung = "17043 Auch nach dem 10. Versuch ist es nicht geglückt die Adresse in die Datenbank zu schreiben: " & ex.Message
                    rueckgabe = "-1"
                    GoTo ProzedurFehler
                End If
            End Try
        End If


' Reached from three places: a given address number, an e-mail duplicate match, or the end of
' address creation and update. BPAdrNr is set on all three paths.
AdresseGefunden:

        'Nun wird alles mit den Adressen gemacht

        meldung = "Anschriften zum Kunden: " & BPAdrNr & " werden geprüft"
        Protokoll.WriteEntryProcedure("17018 " & meldung, 999)

        'Als nächstes erfolgt die Anpassung der Anschriften

        StandardRechnungsAnsNr = 0
        StandardLieferAnsNr = 0
        DatensatzID = 0


        ' One pass per shop address row, oldest first. Each pass links or creates an address
        ' record, writes its fields, then links or creates a contact and writes its fields.
        For Each rowCustomer In MySQLDataset.Tables("customer").Rows
            'Die Anschrift wird jetzt gesucht
            'Die Verbindung wird über die CustomerAddressID realisiert.
            'Sollte es noch keinen Ansprechpartner geben, dann wird ein neuer angelegt

            DatensatzID += 1
            Protokoll.WriteEntry("17019 Die " & DatensatzID.ToString & ". Anschrift des Kunden wird geprüft.", 10)

            ' When NoSyncShippingAddress is set, only the row of the default billing address is
            ' processed and every other shop address is ignored.
            KundenanschriftID = rowCustomer.Item("customeraddress_id").ToString

            'Wenn keine Lieferanschriften übertragen werden sollen, dann wird nur die Standardrechnungsanschrift bearbeitet
            If Not NoSyncShippingAddress OrElse KundenanschriftID = kundenadresseid_Standard_Rechnungsanschrift Then

                AnschriftVerbindung = ""

                ' Resolved in the same order as the customer link: dictionary first, then CS_SC6
                ' rows with swtable 'customer_address'.
                BPAnsID = 0

                'Vorhandene AnschriftID finden
                If HashSWCustomerAddressidBPAnsID.ContainsKey(KundenanschriftID) Then
                    BPAnsID = HashSWCustomerAddressidBPAnsID.Item(KundenanschriftID)
                    meldung = "(4) Anschrift: Zur Shopware CustomerAddressid: " & KundenanschriftID & " wurde die Anschrift mit der ID: " & BPAnsID.ToString & " gefunden."
                    AnschriftVerbindung = "VORHANDEN"
                Else
                    SQLAbfrage = "Select bpid from CS_SC6 where CS_SC6.swid='" & MySqlHelper.EscapeString(KundenanschriftID) & "' and CS_SC6.swtable='customer_address';"
                    BPAnsID = MySQLGetIDVALUE(SQLAbfrage)
                    If BPAnsID > 0 Then
                        meldung = "(5) Anschrift: Zur Shopware CustomerAddressid: " & KundenanschriftID & " wurde die Anschrift mit der ID: " & BPAnsID.ToString & " gefunden."
                        HashSWCustomerAddressidBPAnsID.Add(KundenanschriftID, BPAnsID)
                        AnschriftVerbindung = "VORHANDEN"
                    Else
                        meldung = "(6) Anschrift: Zur Shopware CustomerAddressID: " & KundenanschriftID & " wurde bislang keine Anschrift im büro+ gefunden"
                    End If
                End If
                Protokoll.WriteEntry("17020 " & meldung, 999)


                If BPAnsID > 0 Then
                    'KundenanschriftID wurde zugewiesen und der Datensatz befindet sich in der Tabelle

                    If BPAnschriften.IsRanged Then
                        BPAnschriften.CancelRange()
                    End If
                    BPAnschriften.First()
                    BPAnschriften.Indices.Item("ID").Select()
                    BPAnschriften.SetKey()
                    BPAnschriften.Fields.Item("ID").AsInteger = BPAnsID
                    ' A linked address record that belongs to a different address number is
                    ' treated as inconsistent. The link row is deleted so the next run can check
                    ' it again, and this run fails.
                    If BPAnschriften.GotoKey Then
                        If Not BPAdrNr.Trim = StringNOTDBNull(BPAnschriften.Fields.Item("AdrNR").Text, "") Then
                            meldung = "17044 Hier stimmt was nicht - die ursprünglich gefundene Adressnummer zu dem Shopware Kunden war die: " & BPAdrNr & vbCrLf
                            meldung = meldung & "Jetzt wurde bei der Anschrift die existierende Adressnummer: " & StringNOTDBNull(BPAnschriften.Fields.Item("AdrNr").Text, "") & " gefunden - das kann es so nicht geben - Zuweisung wurde gelöscht - wird beim nächsten Abgleich erneut geprüft."
                            Protokoll.WriteErrorEntry(meldung & vbCrLf & "Stichwort: Select bpaspid from CS_SC6 where CS_SC6.swid='" & KundenanschriftID & "' and CS_SC6.swtable='customer_address';")
                            SQLAbfrage = "delete from CS_SC6 where CS_SC6.swid='" & MySqlHelper.EscapeString(KundenanschriftID) & "' and CS_SC6.swtable='customer_address';"
                            MySQLExecuteSQLNonQuery(SQLAbfrage, False)
                            rueckgabe = "-1"
                            GoTo ProzedurFehler
                        End If

                        BPAnsNr = BPAnschriften.Fields.Item("AnsNr").Value
                        meldung = "17045 Anschrift Nummer: " & BPAnsNr.ToString & " des Kunden: '" & SWCustomerID & "' gefunden - Anschrift wird angepasst. Adressnummer:" & BPAdrNr
                        Protokoll.WriteEntryProcedure(meldung, 999)
                    Else
                        ' The linked ID no longer exists in BPAnschriften. The dictionary entry
                        ' and the link row are removed, and the shop address is then treated as
                        ' new.
                        BPAnsID = 0
                        BPAnsNr = 0
                        AnschriftVerbindung = ""
                        If HashSWCustomerAddressidBPAnsID.ContainsKey(KundenanschriftID) Then
                            HashSWCustomerAddressidBPAnsID.Remove(KundenanschriftID)
                        End If
                        SQLAbfrage = "Delete from CS_SC6 where CS_SC6.swid='" & MySqlHelper.EscapeString(KundenanschriftID) & "' and CS_SC6.swtable='customer_address' AND bptable='ANSCHRIFT';"
                        MySQLExecuteSQLNonQuery(SQLAbfrage, False)
                        Protokoll.WriteErrorEntry("In der CS_SC6 Tabelle war für die Customer-ID die Anschrift : " & KundenanschriftID & " eine falsche büro+ AnschriftID hinterlegt. Tatsächlich aber gibt es diese ID " &
                                                    "in der Tabelle BPAnschriften gar nicht. Die Zuweisung wurde gelöscht")
                        'gibt es in den BP Anschriften nicht - da wird die Tabellenzuweisung rausgehauen
                    End If
                End If

                BPAspID = 0


                'Ansprechpartnerid im CS_SC6 prüfen
                '13.12.2024: verändert von nachname auf bpaspid
                If BPAnsID > 0 Then
                    'Wenn die Anschrift existiert, dann werden die Daten aktualisiert.
                    SQLAbfrage = "Select bpaspid from CS_SC6 where CS_SC6.swid='" & MySqlHelper.EscapeString(KundenanschriftID) & "' and CS_SC6.swtable='customer_address';"
                    ' The contact linked to this address record is kept in the bpaspid column of
                    ' the same CS_SC6 row.
                    BPAspID = MySQLGetLongVALUE(SQLAbfrage)
                    If BPAspID > 0 Then
                        meldung = "(7) Anschrift --> Ansprechpartner: Zur Shopware CustomerAddressid: " & KundenanschriftID & " wurde ein Ansprechpartner mit der ID: " & BPAspID.ToString & " gefunden."
                    Else
                        meldung = "(8) Anschrift --> Ansprechpartner: Zur Shopware CustomerAddressid: " & KundenanschriftID & " wurde bislang kein Ansprechpartner gefunden"
                    End If
                    Protokoll.WriteEntry("17021 " & meldung, 10)
                End If

                ' New records get the next free number from BPGetNewAnsNr for this address. Only
                ' AdrNr and AnsNr are set before the post, and the remaining fields are written
                ' below.
                If BPAnsID = 0 Then
                    'Hier wird die neue Anschrift angelegt und verbunden:

                    BPAnsNr = BPGetNewAnsNr(BPAdrNr)

                    ' A failed insert is logged and cancelled, and the transfer ends with "-1".
                    Try
                        BPAnschriften_Append()
                        BPAnschriften.Fields.Item("AdrNr").Text = BPAdrNr
                        BPAnschriften_AnsNr.Value = BPAnsNr
                        BPAnschriften.Post()
                    Catch ex As Exception

                        Protokoll.WriteErrorEntry("Fehler beim Hinzufügen einer Anschrift: AdrNr: " & BPAdrNr & " AnsNr: " & BPAnsNr.ToString & vbCrLf & ex.Message)
                        BPAnschriften.Cancel()
                        meldung = "Fehler beim Hinzufügen einer Anschrift: AdrNr: " & BPAdrNr & " AnsNr: " & BPAnsNr.ToString & vbCrLf & ex.Message
                        rueckgabe = "-1"
                        GoTo ProzedurFehler

                    End Try
                    meldung = "Eine neue Anschrift der Adresse: " & BPAdrNr.ToUpper & " wurde angelegt mit der Anschriftnummer: " & BPAnsNr.ToString
                    Protokoll.WriteEntryProcedure("17023 " & meldung, 999)

                    ' The record is located again by AdrNr and AnsNr to read the ID assigned on
                    ' posting. That ID is what the CS_SC6 link stores.
                    BPAnschriften.First()
                    BPAnschriften.Indices.Item("AdrNrAnsNr").Select()
                    BPAnschriften.SetKey()
                    BPAnschriften_AdrNr.AsString = BPAdrNr
                    BPAnschriften_AnsNr.Value = BPAnsNr
                    BPAnschriften.GotoKey()
                    BPAnsID = mdlAllgemein.IntegerNotDBNull(BPAnschriften.Fields.Item("ID").Value, 0)
                    AnschriftVerbindung = ""
                End If


                'neu 29.11.2022:
                'hier werden jetzt die letzten Standarddaten übertragen
                LL19.LL.Variables.Clear()
                ' The variables are replaced with the current row, so the record and contact
                ' formulas below see this address and not row 0.
                LL19.LL.Variables.AddFromDataRow(rowCustomer)

                'Anschriften: Ein Büro+ Array bilden, um einzutragende Anschriftdaten an die Büro+ Anschriften Tabelle heranzutragen
                HashBPFelderwerte.Clear()

                'nun werden immer die Felder ermittelt - die jeweils in der Anschrift geändert werden sollen
                'Das sind die Felder - bei denen nicht Insert=true steht.

                For i = 0 To mdlFBDatenbank.FBDataset.Tables("Feldzuweisungen_Anschrift").Rows.Count - 1
                    rowFeldzuweisungen = mdlFBDatenbank.FBDataset.Tables("Feldzuweisungen_Anschrift").Rows(i)
                    ' FELDNOUPDATE rows are left out whenever BPAnsID is positive at this point.
                    If BPAnsID > 0 And rowFeldzuweisungen.Item("FELDNOUPDATE").ToString.ToUpper = "TRUE" Then
                        'Update nur mit INSERT FALSE
                        Continue For
                    End If
                    SQLAbfrage = rowFeldzuweisungen.Item("Feldzuweisung")
                    LLFXWERT.Fehler_erhalten = False
                    LLFXWERT.FeldTyp = rowFeldzuweisungen.Item("FELDTYP").ToString.ToUpper
                    LLFXWERT.FXFormel = SQLAbfrage
                    LLFXWERT.FXWert = ""
                    LLFXWERT.Meldung = ""
                    LLFXWERT.Zieltabelle = "Anschriften"
                    LLFXWERT.Zieldataset = BPAnschriften
                    LLFXWERT.Feldname = rowFeldzuweisungen.Item("Feldname").ToString
                    LLFXWERT.Zielobjekt = Nothing
                    LLFXWERT = mdlBP_LL_Felder.LL_GetFXValue(LLFXWERT)
                    If LLFXWERT.Fehler_erhalten = False Then
                        HashBPFelderwerte.Add(LLFXWERT.Feldname, LLFXWERT.FXWert)
                    End If
                Next

                ' AdrNr and AnsNr are forced into the field list unless a formula already set
                ' them. Because the dictionary ignores case, an assignment named "ADRNR" counts as
                ' present.
                If Not HashBPFelderwerte.ContainsKey("AdrNr") Then HashBPFelderwerte.Add("AdrNr", BPAdrNr)
                If Not HashBPFelderwerte.ContainsKey("AnsNr") Then HashBPFelderwerte.Add("AnsNr", BPAnsNr)

                Protokoll.WriteEntryProcedure("17024 Alle Datensatzfelder der Adresse: " & BPAdrNr & " für die Anschrift: " & BPAnsNr.ToString & " wurden eingelesen", 10)

                ArrayListe = BPGetAcquireStringFromHashtable("Anschrift", HashBPFelderwerte)

                fList = BPAnschriften.AcquireFieldList(ArrayListe)
                ReDim AnschriftenArray(HashBPFelderwerte.Count - 1)
                Try
                    HashBPFelderwerte.Values.CopyTo(AnschriftenArray, 0)
                Catch ex As Exception
                    meldung = "17046 Ein Fehler ist aufgetreten beim Versuch die Felder einer Anschrift in ein Büro+ Array zu kopieren: " & ex.Message
                    rueckgabe = "-1"
                    GoTo ProzedurFehler

                End Try

                ' Edit is opened only after the values are prepared, so a failure before this
                ' point leaves the dataset unchanged.
                If BPAnschriften_Edit() <> "" Then
                    meldung = "17047a Fehler beim Versuch die Anschrift zu editieren!"
                    rueckgabe = "-1"
                    GoTo ProzedurFehler
                End If
                Try
                    BPAnschriften.WriteFieldListValues(fList, AnschriftenArray)
                Catch ex As Exception
                    meldung = "Ein Fehler ist aufgetreten beim Versuch eine Anschrift mit Werten zu füllen: " & vbCrLf
                    meldung = meldung & "17047 " & ArrayListe & vbCrLf
                    meldung = meldung & "Werte, die hinterlegt werden sollen: " & vbCrLf
                    For Each hashkeyvarpair As KeyValuePair(Of String, Object) In HashBPFelderwerte
                        meldung = meldung & hashkeyvarpair.Key & " - " & hashkeyvarpair.Value.ToString & vbCrLf
                    Next
                    meldung = meldung & "Ausnahmefehler: " & ex.Message
                    rueckgabe = "-1"
                    GoTo ProzedurFehler
                End Try

                intFehlercounter = 0
schleife_anschriften:
                Try
                    BPAnschriften.Post()
                Catch ex As Exception
                    intFehlercounter += 1
                    meldung = "Zum: " & intFehlercounter.ToString & ". mal ist ein Fehler ist aufgetreten beim Versuch die Anschriften im Büro+ zu speichern: " & ex.Message
                    Protokoll.WriteEntry(meldung, 999)
                    System.Threading.Thread.Sleep(1000)
                    If intFehlercounter < 10 Then
                        GoTo schleife_anschriften
                    Else
                        BPAnschriften.Cancel()
                        meldung = "17048 Auch nach dem 10. Versuch ist es nicht geglückt die Anschrift in die Datenbank zu schreiben: " & ex.Message
                        rueckgabe = "-1"
                        GoTo ProzedurFehler
                    End If
                End Try
                '*********************************************************************************************
                'Hier werden die Standard-Anschriftnummern gesetzt
                If kundenadresseid_Standard_Lieferanschrift = KundenanschriftID Then
                    'Dieser Datensatz ist die Standardlieferanschrift - die AnschriftNummer beim Kundendatensatz wird gesetzt
                    StandardLieferAnsNr = BPAnsNr
                End If
                ' Remembers the record numbers of the default billing and shipping addresses. The
                ' flag pass after the loop may overwrite these values from the record IDs.
                If kundenadresseid_Standard_Rechnungsanschrift = KundenanschriftID Then
                    'Dieser Datensatz ist die Standardrechnungsanschrift - die AnschriftNummer beim Kundendatensatz wird gesetzt
                    StandardRechnungsAnsNr = BPAnsNr
                End If

                'AP Daten übertragen 
                If BPAspID > 0 Then

                    'AP ist vorhanden!
                    If BPAnsprechpartner.IsRanged Then
                        BPAnsprechpartner.CancelRange()
                    End If
                    ' The contact already linked to this address record is looked up by ID. If it
                    ' has gone, BPAspID drops to 0 and a new contact is created below.
                    BPAnsprechpartner.Indices.Item("ID").Select()
                    BPAnsprechpartner.SetKey()
                    BPAnsprechpartner.Fields.Item("ID").AsInteger = BPAspID

                    If BPAnsprechpartner.GotoKey Then
                        BPAspNr = IntegerNotDBNull(BPAnsprechpartner.Fields.Item("Aspnr").Value, 0)
                    Else
                        BPAspID = 0
                    End If
                End If
                'Neuen Ansprechpartner anlegen
                If BPAspID = 0 Then

                    ' Numbered per address and address record by BPGetNewAspNr. After ten failed
                    ' posting attempts this append is cancelled and only logged.
                    BPAspNr = BPGetNewAspNr(BPAdrNr, BPAnsNr)

                    'Hier wird der neue Ansprechpartner angelegt

                    BPAnsprechpartner_Append()
                    BPAnsprechpartner_AdrNr.Text = BPAdrNr
                    BPAnsprechpartner_AnsNr.Value = BPAnsNr
                    BPAnsprechpartner_AspNr.Value = BPAspNr
                    intFehlercounter = 0
schleifeap1:
                    Try
                        BPAnsprechpartner.Post()
                    Catch ex As Exception
                        intFehlercounter += 1
                        meldung = "Zum: " & intFehlercounter.ToString & ". mal ist ein Fehler ist aufgetreten beim Versuch die Ansprechpartner im Büro+ zu speichern: " & ex.Message
                        Protokoll.WriteEntry(meldung, 999)
                        System.Threading.Thread.Sleep(1000)
                        If intFehlercounter < 10 Then
                            GoTo schleifeap1
                        Else
                            BPAnsprechpartner.Cancel()
                            Protokoll.WriteErrorEntry("Auch nach dem 10. Versuch ist es nicht geglückt die Ansprechpartner im büro+ zu speichern.")
                        End If
                    End Try
                    ' The new contact is located again by its three-part key to read its ID, which
                    ' is stored in CS_SC6 as bpaspid.
                    BPAnsprechpartner.Indices.Item("AdrNrAnsNrAspNr").Select()
                    If BPAnsprechpartner.IsRanged Then
                        BPAnsprechpartner.CancelRange()
                    End If
                    BPAnsprechpartner.SetKey()
                    BPAnsprechpartner.Fields.Item("AdrNr").AsString = BPAdrNr
                    BPAnsprechpartner.Fields.Item("AnsNr").AsInteger = BPAnsNr
                    BPAnsprechpartner.Fields.Item("AspNr").AsInteger = BPAspNr
                    BPAnsprechpartner.GotoKey()
                    BPAspID = mdlAllgemein.IntegerNotDBNull(BPAnsprechpartner.Fields.Item("ID").Value, 0)
                End If

                HashBPFelderwerte.Clear()


                For i = 0 To mdlFBDatenbank.FBDataset.Tables("Feldzuweisungen_Ansprechpartner").Rows.Count - 1
                    rowFeldzuweisungen = mdlFBDatenbank.FBDataset.Tables("Feldzuweisungen_Ansprechpartner").Rows(i)
                    ' As with address records, FELDNOUPDATE rows are skipped whenever BPAspID is
                    ' positive.
                    If BPAspID > 0 And rowFeldzuweisungen.Item("FELDNOUPDATE").ToString.ToUpper = "TRUE" Then
                        'Update nur mit INSERT FALSE
                        Continue For
                    End If
                    SQLAbfrage = rowFeldzuweisungen.Item("Feldzuweisung")
                    LLFXWERT.Fehler_erhalten = False
                    LLFXWERT.FeldTyp = rowFeldzuweisungen.Item("FELDTYP").ToString.ToUpper
                    LLFXWERT.FXFormel = SQLAbfrage
                    LLFXWERT.FXWert = ""
                    LLFXWERT.Meldung = ""
                    LLFXWERT.Zieltabelle = "Ansprechpartner"
                    LLFXWERT.Zieldataset = BPAnsprechpartner
                    LLFXWERT.Feldname = rowFeldzuweisungen.Item("Feldname").ToString
                    LLFXWERT.Zielobjekt = Nothing
                    LLFXWERT = mdlBP_LL_Felder.LL_GetFXValue(LLFXWERT)
                    If LLFXWERT.Fehler_erhalten = False Then
                        HashBPFelderwerte.Add(LLFXWERT.Feldname, LLFXWERT.FXWert)
                    End If
                Next

                ' Uppercase keys are used here, but matching ignores case, so an existing "AdrNr"
                ' entry also counts.
                If Not HashBPFelderwerte.ContainsKey("ADRNR") Then HashBPFelderwerte.Add("ADRNR", BPAdrNr)
                If Not HashBPFelderwerte.ContainsKey("ANSNR") Then HashBPFelderwerte.Add("ANSNR", BPAnsNr)
                If Not HashBPFelderwerte.ContainsKey("ASPNR") Then HashBPFelderwerte.Add("ASPNR", BPAspNr)

                ArrayListe = BPGetAcquireStringFromHashtable("Ansprechpartner", HashBPFelderwerte)

                fList = BPAnsprechpartner.AcquireFieldList(ArrayListe)
                ReDim AnsprechpartnerArray(HashBPFelderwerte.Count - 1)
                Try
                    HashBPFelderwerte.Values.CopyTo(AnsprechpartnerArray, 0)
                Catch ex As Exception
                    meldung = "17049 Ein Fehler ist aufgetreten beim Versuch die Felder eines Ansprechpartners in ein Büro+ Array zu kopieren: " & ex.Message
                    rueckgabe = "-1"
                    GoTo ProzedurFehler
                End Try

                If BPAnsprechpartner_Edit() <> "" Then
                    meldung = "17050a Fehler beim Versuch den Ansprechpartner zu editieren!"
                    rueckgabe = "-1"
                    GoTo ProzedurFehler
                End If
                Try
                    BPAnsprechpartner.WriteFieldListValues(fList, AnsprechpartnerArray)
                Catch ex As Exception
                    meldung = "17050 Ein Fehler ist aufgetreten beim Versuch einen Ansprechpartner mit Werten zu füllen: " & vbCrLf
                    meldung = meldung & ArrayListe & vbCrLf
                    meldung = meldung & "Werte, die hinterlegt werden sollen: " & vbCrLf
                    For Each hashkeyvarpair As KeyValuePair(Of String, Object) In HashBPFelderwerte
                        meldung = meldung & hashkeyvarpair.Key & " - " & hashkeyvarpair.Value.ToString & vbCrLf
                    Next
                    meldung = meldung & "Ausnahmefehler: " & ex.Message
                    rueckgabe = "-1"
                    GoTo ProzedurFehler
                End Try
                intFehlercounter = 0
' Ten attempts, one second apart. The tenth failure ends the transfer with "-1".
schleife_anschriften2:
                Try
                    BPAnsprechpartner.Post()
                Catch ex As Exception
                    intFehlercounter += 1
                    meldung = "Zum: " & intFehlercounter.ToString & ". mal ist ein Fehler ist aufgetreten beim Versuch den Ansprechpartner im Büro+ zu speichern: " & ex.Message
                    Protokoll.WriteEntry(meldung, 999)
                    System.Threading.Thread.Sleep(1000)
                    If intFehlercounter < 10 Then
                        GoTo schleife_anschriften2
                    Else
                        BPAnsprechpartner.Cancel()
                        meldung = "17051 Auch nach dem 10. Versuch ist es nicht geglückt den Ansprechpartner in die Datenbank zu schreiben: " & ex.Message
                        rueckgabe = "-1"
                        GoTo ProzedurFehler
                    End If
                End Try


                ' For a customer that had no linked contact, the first contact written in this
                ' loop becomes the customer's contact. That may be a row processed before the
                ' default billing row.
                If HASHKUNDEAP_ID = 0 Then
                    HASHKUNDEAP_ID = CInt(BPAnsprechpartner.Fields.Item("ID").Value)
                End If

                '*********************************************************************************************

                If kundenadresseid_Standard_Rechnungsanschrift = KundenanschriftID Then
                    'in der CS_SC6 Tabelle wird die Verbindung Kunde -> Ansprechpartner geschrieben
                    If NewBPID = "" Then
                        ' The row key is a new GUID in "N" format, 32 hex digits without dashes.
                        NeueCSID = System.Guid.NewGuid.ToString("N")

                        ' INSERT IGNORE makes MySQL skip the row instead of failing when it would
                        ' duplicate a unique key.
                        SQLAbfrage = "insert ignore into CS_SC6 (csid,swtable,swid,bpid,bptable,reference,swversionid,created_at) values ("
                        SQLAbfrage = SQLAbfrage & "'" & NeueCSID & "',"
                        SQLAbfrage = SQLAbfrage & "'customer',"
                        SQLAbfrage = SQLAbfrage & "'" & MySqlHelper.EscapeString(SWCustomerID) & "',"
                        SQLAbfrage = SQLAbfrage & HASHKUNDEAP_ID.ToString & ","
                        SQLAbfrage = SQLAbfrage & "'ANSPRECHPARTNER',"
                        SQLAbfrage = SQLAbfrage & "'" & "BPADRNR:" & MySqlHelper.EscapeString(BPAdrNr) & "',"   'Hier können auch noch Zusatzinformationen gestellt werden - diese Information wird nicht gebraucht, kann aber der Hash sein
                        SQLAbfrage = SQLAbfrage & "'',"
                        SQLAbfrage = SQLAbfrage & "NOW())"
                        MySQLExecuteSQLNonQuery(SQLAbfrage, False)
                        Protokoll.WriteEntry("Ansprechpartner ID in CS_SC6 Tabelle geschrieben: " & SQLAbfrage, 10)
                        NewBPID = "VORHANDEN"
                    End If
                End If
                '*********************************************************************************************

                Try
                    ' Stores the contact number on the address record. A failure here is only
                    ' logged and does not stop the transfer.
                    BPAnschriften.Edit()
                    BPAnschriften.Fields.Item("AspNr").AsInteger = BPAspNr
                    BPAnschriften.Post()
                Catch ex As Exception
                    Protokoll.WriteErrorEntry("Fehler beim Versuch bei der Anschrift die Ansprechpartnernummer: " & BPAspNr & " zu hinterlegen" & vbCrLf & ex.Message)
                End Try

                If kundenadresseid_Standard_Rechnungsanschrift = KundenanschriftID Then StandardRechnungsAnsNr = BPAnsNr

                ' Only new or relinked address records get a link row. Existing links keep their
                ' row and only have bpaspid updated below.
                If AnschriftVerbindung = "" Then
                    'Eine Verbindung zwischen der Anschrift und der Shop-Kundenadresse wird hergestellt
                    NeueCSID = System.Guid.NewGuid.ToString("N")

                    SQLAbfrage = "insert ignore into CS_SC6 (csid,swtable,swid,bpid,bptable,reference,swversionid,created_at) values ("
                    SQLAbfrage = SQLAbfrage & "'" & NeueCSID & "',"
                    SQLAbfrage = SQLAbfrage & "'customer_address',"
                    SQLAbfrage = SQLAbfrage & "'" & MySqlHelper.EscapeString(KundenanschriftID) & "',"
                    SQLAbfrage = SQLAbfrage & BPAnsID.ToString & ","
                    SQLAbfrage = SQLAbfrage & "'ANSCHRIFT',"
                    SQLAbfrage = SQLAbfrage & "'" & "BPADRNR:" & MySqlHelper.EscapeString(BPAdrNr) & "',"   'Hier können auch noch Zusatzinformationen gestellt werden - diese Information wird nicht gebraucht, kann aber der Hash sein
                    SQLAbfrage = SQLAbfrage & "'',"
                    SQLAbfrage = SQLAbfrage & "NOW())"
                    MySQLExecuteSQLNonQuery(SQLAbfrage, False)
                    Protokoll.WriteEntry("Neue Anschrift wurde verbunden: " & SQLAbfrage, 10)
                End If
                ' Runs on every pass, so a contact that was recreated replaces the stale bpaspid.
                SQLAbfrage = "Update CS_SC6 set bpaspid=" & BPAspID.ToString & " where swtable='customer_address' and swid='" & MySqlHelper.EscapeString(KundenanschriftID) & "';"
                MySQLExecuteSQLNonQuery(SQLAbfrage, False)
                Protokoll.WriteEntry("AnspechpartnerID wurde aktualisiert: " & SQLAbfrage, 10)

                ' Adds this contact to the set that decides the default-contact flags at the end.
                intKundeAnsprechIDListe.Add(BPAspID)

            End If

        Next

        ' The default addresses are resolved to record IDs through CS_SC6. The flag pass compares
        ' these IDs, not the record numbers collected in the loop.
        SQLAbfrage = "Select bpid from CS_SC6 where CS_SC6.swtable='customer_address' and CS_SC6.swid='" & MySqlHelper.EscapeString(kundenadresseid_Standard_Rechnungsanschrift) & "';"
        Dim StandardReAnschriftID As Long = MySQLGetLongVALUE(SQLAbfrage)
        Dim StandardLiAnschriftID As Long
        ' Without shipping sync the shipping ID stays 0, and the flag pass below leaves StdLiKz as
        ' it is.
        If Not NoSyncShippingAddress Then
            SQLAbfrage = "Select bpid from CS_SC6 where CS_SC6.swtable='customer_address' and CS_SC6.swid='" & MySqlHelper.EscapeString(kundenadresseid_Standard_Lieferanschrift) & "';"
            StandardLiAnschriftID = MySQLGetLongVALUE(SQLAbfrage)
        Else
            Protokoll.WriteEntryProcedure("Es sollten keine weiteren Lieferanschriften angelegt werden. Es wird keine Lieferanschrift als Standard gesetzt.", 10)
        End If

        'Nun werden als nächstes die Standard Anschriften und die Standardansprechpartner bei der Adresse eingetragen

        'die Anschriftnummern werden gesucht und in der Tabelle Adressen gespeichert. 

        'Dabei wird versucht, die Rechnungsanschrift zu ermitteln.

        BPAnschriften.First()
        BPAnschriften.Indices.Item("AdrNrAnsNr").Select()
        BPAnschriften.SetKey()
        BPAnschriften_AdrNr.AsString = BPAdrNr
        ' A search on AdrNr alone puts the dataset on the first address record of this address.
        ' Failing to find any ends the transfer with "-1".
        BPAnschriften.KeyFieldCount = 1
        If Not BPAnschriften.GotoKey Then
            meldung = "17052 Rechnungsanschrift setzen: Da stimmt was nicht - es wurde die Adresse: " & BPAdrNr & " gesucht aber nicht gefunden..."

            rueckgabe = "-1"
            GoTo ProzedurFehler
        End If

        ' For an address that already existed, having more than one address record while
        ' NoStdHakenBeiAns is set skips both the flag pass and the update of ReAnsNr and LiAnsNr.
        ' A single record is always flagged.
        If AdresseStart_zu_BPAdrNr_gekommen Then
            'Die Adresse war bereits vorhanden
            If BPAnschriften.RecordCount > 1 And AnzahlAnschriftenPrüfen Then
                'Es gibt mehr als eine Anschrift - somit wird der Ansprechpartner und die Anschrift nicht überschrieben
                Protokoll.WriteEntry("Es gibt mehr als eine Anschrift bei dieser Adresse - der Standardhaken für Rechnung- und Lieferanschrift soll aber nicht verändert werden.", 999)
                GoTo AnschriftenBearbeitungsEinzelStandard_Abschnitt
            ElseIf AnzahlAnschriftenPrüfen Then
                If BPAnschriften.RecordCount = 1 Then
                    Protokoll.WriteEntry("Es gibt nur eine Anschrift - der Haken, dass kein Standardhaken für Rechnungs- und Lieferanschrift gesetzt werden soll ist zwar angehakt - die 1. Anschrift wird aber immer mit dem Standardhaken versehen.", 10)
                End If
            Else
                Protokoll.WriteEntry("Der Standardhaken für Rechnungs- und Lieferanschrift soll wandern - das passiert nun.", 10)
            End If

        Else
            'Die Adresse wurde neu angelegt
            Protokoll.WriteEntry("Die Adresse wurde gerade erst neu angelegt - die Standardhaken für die Anschriften werden jetzt gesetzt.", 999)
        End If

        ' Walks every address record of this address, including ones not linked to the shop.
        ' Exactly the record whose ID matches the default billing ID gets StdReKz, and all others
        ' are cleared.
        Do While BPAnschriften_AdrNr.Text = BPAdrNr And Not BPAnschriften.Eof
            BPAnschriften_Edit()

            ' CLng is applied to the record ID so it can be compared with the Long values read
            ' from CS_SC6.
            If CLng(BPAnschriften.Fields.Item("ID").Value) = StandardReAnschriftID Then
                'Dieser Datensatz ist die Standardrechnungsanschrift - die AnschriftNummer beim Kundendatensatz wird gesetzt
                BPAnschriften.Fields.Item("StdReKz").Value = True
                StandardRechnungsAnsNr = IntegerNotDBNull(BPAnschriften.Fields.Item("AnsNr").Value, 0)
                Protokoll.WriteEntry("Der Haken: 'ist Standardrechnungsanschrift' wurde bei der Anschrift Nr: " & StandardRechnungsAnsNr.ToString & " gesetzt.", 999)
            Else
                BPAnschriften.Fields.Item("StdReKz").Value = False
            End If

            If Not NoSyncShippingAddress Then
                If CLng(BPAnschriften.Fields.Item("ID").Value) = StandardLiAnschriftID Then
                    'Dieser Datensatz ist die Standardlieferanschrift - die AnschriftNummer beim Kundendatensatz wird gesetzt
                    BPAnschriften.Fields.Item("StdLiKz").Value = True
                    StandardLieferAnsNr = IntegerNotDBNull(BPAnschriften.Fields.Item("AnsNr").Value, 0)
                    Protokoll.WriteEntry("Der Haken: 'ist Standardlieferanschrift' wurde bei der Anschrift Nr: " & StandardLieferAnsNr.ToString & " gesetzt.", 999)
                Else
                    BPAnschriften.Fields.Item("StdLiKz").Value = False
                End If
            End If

            intFehlercounter = 0
' After ten failed posts the edit of this record is cancelled and logged, and the loop moves on to
' the next record.
schleifeab3:
            Try
                BPAnschriften.Post()
            Catch ex As Exception
                intFehlercounter += 1
                meldung = "Zum: " & intFehlercounter.ToString & ". mal ist ein Fehler ist aufgetreten beim Versuch die Anschriften im Büro+ zu speichern: " & ex.Message
                Protokoll.WriteEntry(meldung, 999)
                System.Threading.Thread.Sleep(1000)
                If intFehlercounter < 10 Then
                    GoTo schleifeab3
                Else
                    BPAnschriften.Cancel()
                    Protokoll.WriteErrorEntry("Auch nach dem 10. Versuch ist es nicht geglückt die Anschriften im büro+ zu speichern.")
                End If
            End Try

            BPAnschriften.Next()
        Loop


        'In die Tabelle Adresse werden die Standardanschriften gesetzt:
        If BPAdressen.IsRanged Then
            BPAdressen.CancelRange()
        End If
        ' The address master is located again because the loops above moved the datasets. ReAnsNr
        ' and LiAnsNr get the collected numbers, and a number stays 0 when no record matched.
        BPAdressen.First()
        BPAdressen.Indices.Item("Nr").Select()
        BPAdressen.SetKey()
        BPAdressen_AdrNr.AsString = BPAdrNr
        BPAdressen.GotoKey()
        BPAdressen_Edit()
        BPAdressen.Fields.Item("ReAnsNr").Value = StandardRechnungsAnsNr
        BPAdressen.Fields.Item("LiAnsNr").Value = StandardLieferAnsNr
        Protokoll.WriteEntry("Bei der Adresse: " & BPAdrNr.ToString & " wurde die Standardrechnungsanschrift: " & StandardRechnungsAnsNr.ToString & " und die Standardlieferanschrift: " & StandardLieferAnsNr.ToString & " gesetzt", 999)
        intFehlercounter = 0
schleifeab4:
        Try
            BPAdressen.Post()
        Catch ex As Exception
            intFehlercounter += 1
            meldung = "Zum: " & intFehlercounter.ToString & ". mal ist ein Fehler ist aufgetreten beim Versuch die Adressen im Büro+ zu speichern: " & ex.Message
            Protokoll.WriteEntry(meldung, 999)
            System.Threading.Thread.Sleep(1000)
            If intFehlercounter < 10 Then
                GoTo schleifeab4
            Else
                BPAdressen.Cancel()
                Protokoll.WriteErrorEntry("Auch nach dem 10. Versuch ist es nicht geglückt die Adressen im büro+ zu speichern.")
            End If
        End Try


' Reached directly when the default flags on address records must not change. The contact flags
' are still handled here.
AnschriftenBearbeitungsEinzelStandard_Abschnitt:

        If BPAnsprechpartner.IsRanged Then
            BPAnsprechpartner.CancelRange()
        End If
        BPAnsprechpartner.First()
        BPAnsprechpartner.Indices.Item("AdrNrAnsNrAspNr").Select()
        BPAnsprechpartner.SetKey()
        BPAnsprechpartner_AdrNr.AsString = BPAdrNr
        ' Searches on AdrNr alone, so the loop covers the contacts of every address record of this
        ' address.
        BPAnsprechpartner.KeyFieldCount = 1
        If Not BPAnsprechpartner.GotoKey Then
            meldung = "17053 Rechnungsansprechpartner setzen: Da stimmt was nicht - es wurde die Adresse: " & BPAdrNr & " mit der Anschrift: " & StandardRechnungsAnsNr.ToString & " gesucht aber nicht gefunden... Es wird kein Standard gesetzt"

            rueckgabe = "-1"
            GoTo ProzedurFehler
        End If

        ' With NoStdHakenBeiASP set, more than one contact on the address leaves all StdKz flags
        ' untouched.
        If BPAnsprechpartner.RecordCount > 1 And AnzahlAnsprechpartnerPrüfen Then
            'Es gibt mehr als einen Ansprechpartner - somit wird das Standardkennzeichen nicht verändert
            Protokoll.WriteEntry("Es gibt mehr als einen Ansprechpartner - der Standardhaken soll aber nicht wandern.", 10)
            GoTo AnspechpartnerBearbeitungsEinzelStandardAbschnitt
        End If

        Do While BPAnsprechpartner_AdrNr.Text = BPAdrNr And Not BPAnsprechpartner.Eof
            BPAnsprechpartner_Edit()
            ' A contact is flagged as default exactly when it was written during this call. For a
            ' customer with two synchronised addresses, both of its contacts get StdKz and the
            ' address's other contacts lose it.
            If intKundeAnsprechIDListe.Contains(IntegerNotDBNull(BPAnsprechpartner.Fields.Item("ID").Value, 0)) Then
                BPAnsprechpartner.Fields.Item("StdKz").Value = True
            Else
                BPAnsprechpartner.Fields.Item("StdKz").Value = False
            End If

            intFehlercounter = 0
schleifeab5:
            Try
                BPAnsprechpartner.Post()
            Catch ex As Exception
                intFehlercounter += 1
                meldung = "Zum: " & intFehlercounter.ToString & ". mal ist ein Fehler ist aufgetreten beim Versuch die Ansprechpartner im Büro+ zu speichern: " & ex.Message
                Protokoll.WriteEntry(meldung, 999)
                System.Threading.Thread.Sleep(1000)
                If intFehlercounter < 10 Then
                    GoTo schleifeab5
                Else
                    BPAnsprechpartner.Cancel()
                    Protokoll.WriteErrorEntry("Auch nach dem 10. Versuch ist es nicht geglückt die Ansprechpartner im büro+ zu speichern.")
                End If
            End Try

            BPAnsprechpartner.Next()
        Loop
AnspechpartnerBearbeitungsEinzelStandardAbschnitt:

        'Ausstieg und Rückgabe der Adressnummer
        meldung = "Adresse mit Anschrift und Ansprechpartner wurden angelegt. Adressnummer: " & BPAdrNr
        Protokoll.WriteEntryProcedure("17025 " & meldung, 10)

        ' Success returns the address number, which is never "-1" or "DUBLETTE".
        rueckgabe = BPAdrNr

' Shared exit for success and for the "DUBLETTE" result. It logs the result and returns rueckgabe.
ProzedurEnde:
        Protokoll.WriteEntry("Routine: BPAdresse_Anlegen60 ist durchgelaufen und wird mit dem Ergebnis: " & rueckgabe & " beendet.", 10)
        BPAdresse_Anlegen60 = rueckgabe
        Exit Function

' Error exit. It logs the last message together with rueckgabe, which every jump here has set to
' "-1".
ProzedurFehler:
        Protokoll.WriteEntry(meldung & vbNewLine & "Routine BPAdresse_Anlegen60 wird mit einem Fehler beendet - der Rückgabewert ist: " & rueckgabe, 999)
        BPAdresse_Anlegen60 = rueckgabe
    End Function

End Module
