' Fills the report engine's field collection LL.Fields with lookup entries that map readable
' labels to stored key values, so list and form expressions can compare data fields against names
' instead of raw IDs. One uppercased target field name picks which groups are loaded, and
' "ALLEFELDER" loads every group. Values come from three sources: SQL queries on shop tables
' through MySQLFillDataset into the shared MySQLDataset, BpNT tables read in one chunk through
' AcquireFieldList and ReadFieldListValuesChunk, and fixed constant lists. The module-level
' LL_Define_Fields_LastField remembers the last name loaded, so a repeated call for that name does
' nothing. HauptspracheID is read lazily and is the language filter of each query on a translation
' table.
Imports BpNT

Partial Module MdlSCSWFlex6

    ''' <summary>
    ''' Adds the entries for one target field to LL.Fields. The name is matched without regard to
    ''' case. With Leeren True, the existing fields are dropped before the new ones are added.
    ''' Otherwise the entries are appended to whatever earlier calls left. A call for the same name
    ''' as the previous loading call returns at once, even with Leeren True. A caller that needs
    ''' fresh data must therefore pass another name first, or reset LL_Define_Fields_LastField.
    ''' </summary>
    Public Sub LL_Define_Fields(ZielFeldname As String, Leeren As Boolean)
        'Nachfolgende Felder in Listen und Formularausdrücken werden dynamisch gesetzt
        'Artikelkategorien.CMS_PAGE_ID
        'Artikelkategorien.TYPE
        'Artikel.CMS_PAGE_ID
        'Artikel.TAX_ID
        'Artikel.SC6_WÄHRUNG
        'Artikel.CMS_HEADER
        'Artikel.CMS_IMAGE
        'Artikel.VISIBILITIES
        'Customer.ArtPrgrp
        'Customer.AnspAufbau
        'Customer.AuslKdEUKz
        'Customer.AuslKdKz
        'Customer.IklStKz
        'Customer.Land
        'Customer.Status
        'Customer.USTKAT
        'Customer.VSDArt
        'Customer.VSDZWEISE
        'Customer.ZahlArt
        'Customer.ZAHLBED
        'Vorgang.Art
        'Vorgang.ARTPRGRP
        'Vorgang.AuslKdEUKz
        'Vorgang.AuslKdKz
        'Vorgang.GSPKz
        'Vorgang.GSPInfo
        'Vorgang.LILAND
        'Vorgang.RELAND
        'Vorgang.USTKAT
        'Vorgang.VSDArt
        'Vorgang.VSDZWEISE
        'Vorgang.ZahlArt
        'VorgangArchiv.ART
        'VorgangPosition.SC6_Abholung
        'Adressen.Customer_group_id
        'Adressen.Country_id
        'Adressen.Language_id
        'Adressen.Default_payment_method_id
        'Adressen.Salutation_id


        Dim s_Profilsql As String
        Dim s_Mandfeldername As String

        ' Holds the uppercase target names this routine accepts. Any name not in the list, except
        ' ALLEFELDER, clears LL.Fields instead of loading anything.
        Dim Feldliste As New List(Of String)

        ' i is reused, first as the field-list handle from AcquireFieldList and then as the row
        ' index of the BpNT loops.
        Dim i As Integer
        ' j receives the number of rows that ReadFieldListValuesChunk delivered. It bounds each
        ' BpNT loop as 0 To j - 1, so zero rows run no iteration.
        Dim j As Integer

        Dim s_mysql As String

        ' The main language is read from the APPPARAMETER program parameters only while the shared
        ' variable is still empty. Later calls reuse the cached value.
        If HauptspracheID = "" Then
            HauptspracheID = FBGetProgrammParameter("HauptspracheID", FBProgramParameterType.STRING, "APPPARAMETER", Nothing).ToString()
        End If

        ' Shows the wait cursor while the queries run. The default cursor is set back at the end
        ' of the routine.
        Cursor.Current = Cursors.WaitCursor

        ' Uppercasing makes every comparison below case-insensitive, so "Vorgang.Art" selects the
        ' same blocks as "VORGANG.ART".
        ZielFeldname = ZielFeldname.ToUpper

        ' An empty name, or the same name as the last loading call, skips all work. Example: two
        ' successive calls with "CUSTOMER.LAND" query the country table only once, and the second
        ' call leaves LL.Fields exactly as it was.
        If StringNOTDBNull(ZielFeldname, "") <> "" AndAlso ZielFeldname <> LL_Define_Fields_LastField Then

            Feldliste.Add("ADRESSEN.COUNTRY_ID")
            Feldliste.Add("ADRESSEN.CUSTOMER_GROUP_ID")
            Feldliste.Add("ADRESSEN.LANGUAGE_ID")
            Feldliste.Add("ADRESSEN.DEFAULT_PAYMENT_METHOD_ID")
            Feldliste.Add("ADRESSEN.SALUTATION_ID")
            Feldliste.Add("ARTIKELKATEGORIEN.CMS_PAGE_ID")
            Feldliste.Add("ARTIKELKATEGORIEN.TYPE")
            Feldliste.Add("ARTIKEL.CMS_PAGE_ID")
            Feldliste.Add("ARTIKEL.TAX_ID")
            Feldliste.Add("ARTIKEL.SC6_WÄHRUNG")
            Feldliste.Add("ARTIKEL.VISIBILITIES")
            Feldliste.Add("CUSTOMER.ANSPAUFBAU")
            Feldliste.Add("CUSTOMER.ARTPRGRP")
            Feldliste.Add("CUSTOMER.AUSLKDEUKZ")
            Feldliste.Add("CUSTOMER.AUSLKDKZ")
            Feldliste.Add("CUSTOMER.IKLSTKZ")
            Feldliste.Add("CUSTOMER.LAND")
            Feldliste.Add("CUSTOMER.STATUS")
            Feldliste.Add("CUSTOMER.USTKAT")
            Feldliste.Add("CUSTOMER.VSDART")
            Feldliste.Add("CUSTOMER.VSDZWEISE")
            Feldliste.Add("CUSTOMER.ZAHLART")
            Feldliste.Add("CUSTOMER.ZAHLBED")
            Feldliste.Add("VORGANG.ART")
            Feldliste.Add("VORGANG.ARTPRGRP")
            Feldliste.Add("VORGANG.AUSLKDEUKZ")
            Feldliste.Add("VORGANG.AUSLKDKZ")
            Feldliste.Add("VORGANG.GSPKZ")
            Feldliste.Add("VORGANG.GSPINFO")
            Feldliste.Add("VORGANG.LILAND")
            Feldliste.Add("VORGANG.RELAND")
            Feldliste.Add("VORGANG.USTKAT")
            Feldliste.Add("VORGANG.VSDART")
            Feldliste.Add("VORGANG.VSDZWEISE")
            Feldliste.Add("VORGANG.ZAHLART")
            Feldliste.Add("VORGANGARCHIV.ART")
            Feldliste.Add("VORGANGPOSITION.SC6_ABHOLUNG")

            '####################################################################################

            If (Not Feldliste.Contains(ZielFeldname)) And (ZielFeldname <> "ALLEFELDER") Then

                LL.Fields.Clear()

                LL_Define_Fields_LastField = ""

            Else

                ' Writes a procedure entry with the target name to the log before any query runs.
                Meldung = "Daten für Feld: " & ZielFeldname & " werden definiert."
                Protokoll.WriteEntryProcedure(Meldung, 999)

                ' The language ID is escaped because it is spliced inside single quotes into every
                ' translation query below. Those queries compare it with hex(language_id) or pass
                ' it to unhex(), so it is expected as hexadecimal text.
                Dim s_SprachID As String = MySql.Data.MySqlClient.MySqlHelper.EscapeString(HauptspracheID)

                ' Clearing happens only for accepted names and only on request. Without Leeren,
                ' entries from earlier calls stay, and a name added again is added on top of them.
                If Leeren Then
                    LL.Fields.Clear()
                End If

                '####################################################################################
                If (ZielFeldname = "ARTIKELKATEGORIEN.CMS_PAGE_ID") Or (ZielFeldname = "ALLEFELDER") Then

                    ' Selects every CMS page with its name in the main language, whatever the page
                    ' type. The block for ARTIKEL.CMS_PAGE_ID further down keeps only product
                    ' detail pages.
                    s_mysql = "select hex(cms_page_id) as cms_page_id, name from cms_page_translation " &
                               "where hex(cms_page_translation.language_id)='" & s_SprachID & "';"

                    ' MySQLFillDataset returns True when the query succeeded. The result is stored
                    ' as table "cms_page_id" in the shared MySQLDataset, which is checked for
                    ' Nothing before the rows are read.
                    If MySQLFillDataset("cms_page_id", mySQLTabellenIndex.Cms_Page_translation, "", s_mysql, "") = True Then
                        If Not IsNothing(MySQLDataset.Tables("cms_page_id")) Then
                            For Each Zeile As DataRow In MySQLDataset.Tables("cms_page_id").Rows
                                ' The field name is the prefix plus the page name with dots turned
                                ' into underscores, and the value is the lowercase hex ID.
                                ' Example: a page "Start.Seite" with ID "0A1F" gives field
                                ' "CMSPAGEID:Start_Seite" with value "0a1f".
                                LL.Fields.Add("CMSPAGEID:" & Replace(StringNOTDBNull(Zeile("name"), ""), ".", "_"), StringNOTDBNull(Zeile("cms_page_id"), "").ToLower)
                            Next
                        End If
                    Else
                        Meldung = "Fehler beim Setzen von Feldern für Artikelkategorien.CMS_PAGE_ID"
                        Protokoll.WriteErrorEntry(Meldung)
                    End If


                End If

                ' Fixed labels for the three category types, each mapped to the type text stored
                ' for a category. No query is needed here.
                If (ZielFeldname = "ARTIKELKATEGORIEN.TYPE") Or (ZielFeldname = "ALLEFELDER") Then

                    'Kategorie / Benutzerdefinierter Link / Strukturkategorie.
                    LL.Fields.Add("TYPE:KATEGORIE", "page")
                    LL.Fields.Add("TYPE:BENUTZERDEFINIERTER_LINK", "link")
                    LL.Fields.Add("TYPE:STRUKTURKATEGORIE", "folder")

                End If


                '####################################################################################

                If (ZielFeldname = "ARTIKEL.CMS_PAGE_ID") Or (ZielFeldname = "ALLEFELDER") Then

                    ' Same name-to-ID mapping as the category pages, but joined to cms_page so
                    ' that only pages of type product_detail appear. Those fields use the prefix
                    ' ARTIKELCMSPAGEID.
                    s_mysql = "SELECT hex(`cms_page_translation`.`cms_page_id`) AS `cms_page_id`, `cms_page_translation`.`name` FROM  `cms_page_translation` "
                    s_mysql = s_mysql & " INNER JOIN `cms_page` ON (`cms_page_translation`.`cms_page_id` = `cms_page`.`id`)"
                    s_mysql = s_mysql & " WHERE"
                    s_mysql = s_mysql & " Hex(`cms_page_translation`.`language_id`) = '" & s_SprachID & "' AND "
                    s_mysql = s_mysql & " `cms_page`.`type` = 'product_detail'"

                    If MySQLFillDataset("cms_page_id", mySQLTabellenIndex.Cms_Page_translation, "", s_mysql, "") = True Then
                        If Not IsNothing(MySQLDataset.Tables("cms_page_id")) Then
                            For Each Zeile As DataRow In MySQLDataset.Tables("cms_page_id").Rows
                                LL.Fields.Add("ARTIKELCMSPAGEID:" & Replace(StringNOTDBNull(Zeile("name"), ""), ".", "_"), StringNOTDBNull(Zeile("cms_page_id"), "").ToLower)
                            Next
                        End If
                    Else
                        Meldung = "Fehler beim Setzen von Feldern für Artikel.CMS_PAGE_ID"
                        Protokoll.WriteErrorEntry(Meldung)
                    End If

                End If

                '####################################################################################

                If (ZielFeldname = "ARTIKEL.TAX_ID") Or (ZielFeldname = "ALLEFELDER") Then

                    ' Tax rates have no translation table, so this query has no language filter.
                    ' Each rate's name becomes the label and its hex ID the value.
                    s_mysql = "select hex(id) as id, `tax`.`name` from tax;"

                    If MySQLFillDataset("tax", mySQLTabellenIndex.Tax, "", s_mysql, "") = True Then
                        For Each Zeile As DataRow In MySQLDataset.Tables("tax").Rows
                            LL.Fields.Add("Steuersatz:" & Replace(StringNOTDBNull(Zeile("name"), ""), ".", "_"), StringNOTDBNull(Zeile("id"), "").ToLower)
                        Next
                    Else
                        Meldung = "Fehler beim Setzen von TAXID"
                        Protokoll.WriteErrorEntry(Meldung)
                    End If

                End If

                '####################################################################################

                If (ZielFeldname = "ARTIKEL.SC6_WÄHRUNG") Or (ZielFeldname = "ALLEFELDER") Then

                    ' Currencies are labelled by their ISO code, with no language filter. The
                    ' value is the lowercased hex ID.
                    s_mysql = "select hex(id) as id, iso_code as ISOCODE from currency;"

                    If MySQLFillDataset("currency", mySQLTabellenIndex.Currency, "", s_mysql, "") = True Then
                        For Each Zeile As DataRow In MySQLDataset.Tables("currency").Rows
                            LL.Fields.Add("Währung:" & Replace(StringNOTDBNull(Zeile("ISOCODE"), ""), ".", "_"), StringNOTDBNull(Zeile("id"), "").ToLower)
                        Next
                    Else
                        Meldung = "Fehler beim Setzen von SC6_Währung"
                        Protokoll.WriteErrorEntry(Meldung)
                    End If

                End If

                '####################################################################################

                If (ZielFeldname = "ARTIKEL.VISIBILITIES") Or (ZielFeldname = "ALLEFELDER") Then

                    'VisibilityTypeId 'Visibility type:versteckt, Visibility type:nurSuche, Visibility type:überall 

                    s_mysql = "select hex(sales_channel_id) as id, `sales_channel_translation`.`name` as Bezeichnung " &
                             "from sales_channel_translation where sales_channel_translation.language_id=unhex('" & s_SprachID & "');"

                    ' One row per sales channel in the main language. Each row produces three
                    ' fields below.
                    If MySQLFillDataset("saleschannel", mySQLTabellenIndex.Sales_channel_translation, "", s_mysql, "") = True Then
                        For Each Zeile As DataRow In MySQLDataset.Tables("saleschannel").Rows

                            'Eine Position = VisibilityTypeID-SalesSchannelID mögliche Werte 

                            'Artikel ist in Verkaufskanal * versteckt

                            LL.Fields.Add("Kanal:versteckt-" & Replace(StringNOTDBNull(Zeile("Bezeichnung"), ""), ".", "_"), "10-" & StringNOTDBNull(Zeile("id"), "").ToLower)

                            'Artikel ist in Verkaufskanal * suchbar, aber nicht sichtbar in der Kategorie

                            LL.Fields.Add("Kanal:nurSuche-" & Replace(StringNOTDBNull(Zeile("Bezeichnung"), ""), ".", "_"), "20-" & StringNOTDBNull(Zeile("id"), "").ToLower)

                            'Artikel ist in Verkaufskanal * überall sichtbar

                            LL.Fields.Add("Kanal:überall-" & Replace(StringNOTDBNull(Zeile("Bezeichnung"), ""), ".", "_"), "30-" & StringNOTDBNull(Zeile("id"), "").ToLower)
                        Next

                    Else
                        Meldung = "Fehler beim Setzen vom Verkaufskanal"
                        Protokoll.WriteErrorEntry(Meldung)
                    End If

                End If

                '####################################################################################

                If (ZielFeldname = "CUSTOMER.ARTPRGRP") Or (ZielFeldname = "ADRESSEN.CUSTOMER_GROUP_ID") Or
                    (ZielFeldname = "VORGANG.ARTPRGRP") Or (ZielFeldname = "ALLEFELDER") Then

                    '#################################################################################################

                    'Hier wird die Kundengruppe gesetzt

                    s_mysql = "select hex(customer_group_id) as id, `customer_group_translation`.`name` as Bezeichnung " &
                             "from customer_group_translation where customer_group_translation.language_id=unhex('" & s_SprachID & "');"

                    If MySQLFillDataset("customergroup", mySQLTabellenIndex.Customer_group_translation, "", s_mysql, "") = True Then
                        For Each Zeile As DataRow In MySQLDataset.Tables("customergroup").Rows

                            'Hier merke ich mir welche Kundengruppen im System hinterlegt sind.
                            LL.Fields.Add("Kundengruppe:" & Replace(StringNOTDBNull(Zeile("Bezeichnung"), ""), ".", "_"), StringNOTDBNull(Zeile("id"), "").ToLower)

                        Next

                    Else
                        Meldung = "Fehler beim Setzen der Artikel Verkaufspreisgruppefelder"
                        Protokoll.WriteErrorEntry(Meldung)
                    End If


                    'Hier merke ich mir welche Preisgruppen
                    LL.Fields.Add("Preisgruppe:StdPreis", 100)
                    ' The loop bound is inclusive. With BPAnzahl_freigeschalteter_Preise = 3, the
                    ' loop adds "Preisgruppe:0" through "Preisgruppe:3" with values 0 to 3, next
                    ' to "StdPreis" = 100.
                    For i = 0 To BPAnzahl_freigeschalteter_Preise
                        LL.Fields.Add("Preisgruppe:" & i.ToString, i)
                    Next

                    '#################################################################################################
                End If

                '####################################################################################

                If (ZielFeldname = "ADRESSEN.SALUTATION_ID") Or (ZielFeldname = "ALLEFELDER") Then

                    'Hier wird die Shop Anrede gesetzt
                    s_mysql = "select hex(salutation_id) as id, `salutation_translation`.`display_name` as Bezeichnung from salutation_translation where salutation_translation.language_id=unhex('" & s_SprachID & "');"
                    ' Loads the salutations by display name in the main language. Labels get the
                    ' prefix SWAnrede and values are the lowercase hex IDs.
                    If MySQLFillDataset("salutation", mySQLTabellenIndex.Salutation_translation, "", s_mysql, "") = True Then

                        For Each Zeile As DataRow In MySQLDataset.Tables("salutation").Rows
                            LL.Fields.Add("SWAnrede:" & Replace(StringNOTDBNull(Zeile("Bezeichnung"), ""), ".", "_"), StringNOTDBNull(Zeile("id"), "").ToLower)
                        Next

                    Else
                        Meldung = "Fehler beim Setzen der Anreden"
                        Protokoll.WriteErrorEntry(Meldung)
                    End If

                End If

                '####################################################################################

                If (ZielFeldname = "CUSTOMER.STATUS") Or (ZielFeldname = "ALLEFELDER") Then

                    ' An active range is cancelled and the cursor moved to the first record. This
                    ' way the chunk read below starts at the start of the whole table and not
                    ' inside a leftover filter.
                    If BPMandant_Sts.IsRanged Then BPMandant_Sts.CancelRange()

                    BPMandant_Sts.First()

                    Dim Felderarray As Array

                    Dim o As Object()

                    ' Both requested columns are Bez, and only the first is used. A single chunk
                    ' returns at most 10000 rows, and j receives how many were actually read.
                    i = BPMandant_Sts.AcquireFieldList("Bez:String,Bez:String")
                    Felderarray = BPMandant_Sts.ReadFieldListValuesChunk(i, 10000, j)

                    For i = 0 To j - 1

                        o = CType(Felderarray.GetValue(i), Object())

                        s_Profilsql = o(0).ToString

                        s_Mandfeldername = Replacestr(s_Profilsql, ".", "_")

                        ' Rows whose Bez is empty are skipped, so no bare "Status:" field can
                        ' appear. The value keeps the original text with its dots, while only the
                        ' label has them replaced.
                        If s_Mandfeldername.Length > 0 Then
                            LL.Fields.Add("Status:" & s_Mandfeldername, StringNOTDBNull(o(0), ""))
                        End If
                    Next i

                End If


                '####################################################################################

                'Customer.Land
                'Vorgang.Land
                If (ZielFeldname = "ADRESSEN.COUNTRY_ID") Or
                    (ZielFeldname = "CUSTOMER.AUSLKDEUKZ") Or
                    (ZielFeldname = "CUSTOMER.AUSLKDKZ") Or
                    (ZielFeldname = "CUSTOMER.USTKAT") Or
                    (ZielFeldname = "CUSTOMER.LAND") Or
                    (ZielFeldname = "VORGANG.LAND") Or
                    (ZielFeldname = "VORGANG.AUSLKDEUKZ") Or
                    (ZielFeldname = "VORGANG.AUSLKDKZ") Or
                    (ZielFeldname = "VORGANG.LILAND") Or
                    (ZielFeldname = "VORGANG.RELAND") Or
                    (ZielFeldname = "VORGANG.USTKAT") Or
                    (ZielFeldname = "ALLEFELDER") Then

                    ' Only active countries are loaded, sorted by ISO code. The ID is already
                    ' lowercased in SQL, so no ToLower is needed when the field is added.
                    s_mysql = "select lower(hex(id)) as id, iso from country where active=1 order by iso;"

                    If MySQLFillDataset("country", mySQLTabellenIndex.Country, "", s_mysql, "") = True Then
                        For Each Zeile As DataRow In MySQLDataset.Tables("country").Rows
                            LL.Fields.Add("Land:" & Replace(StringNOTDBNull(Zeile("iso"), ""), ".", "_"), StringNOTDBNull(Zeile("id"), ""))
                        Next
                    Else
                        Meldung = "Fehler beim Setzen der Landfelder"
                        Protokoll.WriteErrorEntry(Meldung)
                    End If

                End If


                '####################################################################################

                If (ZielFeldname = "CUSTOMER.IKLSTKZ") Or (ZielFeldname = "ALLEFELDER") Then

                    ' Loads the customer groups again, under the same "Kundengruppe:" prefix as
                    ' the block above. Here the label also loses spaces and hyphens. Example:
                    ' "Groß - Handel" becomes "Kundengruppe:GroßHandel".
                    s_mysql = "select lower(hex(customer_group_id)) as customer_group_id, `customer_group_translation`.`name` as Bezeichnung1 " &
                              "from customer_group_translation " &
                              "where customer_group_translation.language_id=unhex('" & s_SprachID & "');"

                    If MySQLFillDataset("customergroup", mySQLTabellenIndex.Customer_group_translation, "", s_mysql, "") = True Then

                        If Not IsNothing(MySQLDataset.Tables("customergroup")) Then
                            For Each Zeile As DataRow In MySQLDataset.Tables("customergroup").Rows
                                LL.Fields.Add("Kundengruppe:" & Replace(Replace(Replace(StringNOTDBNull(Zeile("Bezeichnung1"), ""), ".", "_"), " ", ""), "-", ""), StringNOTDBNull(Zeile("customer_group_id"), ""))
                            Next
                        End If

                    Else
                        Meldung = "Fehler beim Setzen von Feldern für IklstKz"
                        Protokoll.WriteErrorEntry(Meldung)
                    End If

                End If

                '####################################################################################

                If (ZielFeldname = "CUSTOMER.VSDART") Or (ZielFeldname = "VORGANG.VSDART") Or
                   (ZielFeldname = "ALLEFELDER") Then

                    ' Reads shipping types from the BpNT table with their number and name. The
                    ' name becomes the label unchanged, and the number becomes the integer value.
                    If BPVersandarten.IsRanged Then BPVersandarten.CancelRange()

                    BPVersandarten.First()

                    i = BPVersandarten.AcquireFieldList("Nr:Integer,Bez:String")
                    Dim Felderarray As Array

                    Dim o As Object()

                    Felderarray = BPVersandarten.ReadFieldListValuesChunk(i, 10000, j)

                    For i = 0 To j - 1

                        o = CType(Felderarray.GetValue(i), Object())

                        ' A DBNull number turns into 0 and a DBNull name into an empty label
                        ' suffix.
                        LL.Fields.Add("Versandart:" & StringNOTDBNull(o(1), ""), IntegerNotDBNull(o(0), 0))
                    Next i

                End If

                '####################################################################################

                If (ZielFeldname = "CUSTOMER.VSDZWEISE") Or (ZielFeldname = "VORGANG.VSDZWEISE") Or
                    (ZielFeldname = "ALLEFELDER") Then

                    ' Fixed shipping payment modes with their numeric codes. No table read is
                    ' involved.
                    LL.Fields.Add("Versandzahlweise:Auf Rechnung", 1)
                    LL.Fields.Add("Versandzahlweise:Per Nachnahme", 2)
                    LL.Fields.Add("Versandzahlweise:Per Barnachnahme", 3)

                End If

                '####################################################################################

                If (ZielFeldname = "CUSTOMER.ZAHLART") Or (ZielFeldname = "VORGANG.ZAHLART") Or
                    (ZielFeldname = "ALLEFELDER") Then

                    ' Reads payment types with their number and name, after clearing any range and
                    ' moving to the first record.
                    If BPMandant_ZAZvk.IsRanged Then BPMandant_ZAZvk.CancelRange()

                    BPMandant_ZAZvk.First()

                    Dim Felderarray As Array

                    Dim o As Object()

                    i = BPMandant_ZAZvk.AcquireFieldList("Nr:Integer,Bez:String")

                    Felderarray = BPMandant_ZAZvk.ReadFieldListValuesChunk(i, 10000, j)

                    For i = 0 To j - 1

                        o = CType(Felderarray.GetValue(i), Object())
                        ' Known numbers get a fixed label in place of the table name, and Continue
                        ' For skips the generic add below. Example: a row with Nr 14 always yields
                        ' "Zahlart:Über Kreditkarte" = 14. A row with Nr 30 yields "Zahlart:" plus
                        ' its Bez = 30. A DBNull number counts as 0.
                        Select Case IntegerNotDBNull(o(0), 0)
                            Case 0
                                LL.Fields.Add("Zahlart:nicht angegeben)", 0)
                                Continue For
                            Case 10
                                LL.Fields.Add("Zahlart:Scheck", 10)
                                Continue For
                            Case 9
                                LL.Fields.Add("Zahlart:Überweisung [veraltet]", 9)
                                Continue For
                            Case 7
                                LL.Fields.Add("Zahlart:Lastschrift / Überweisung [veraltet]", 7)
                                Continue For
                            Case 8
                                LL.Fields.Add("Zahlart:Abbuchungsauftrag / Überweisung [veraltet]", 8)
                                Continue For
                            Case 12
                                LL.Fields.Add("Zahlart:Bar", 12)
                                Continue For
                            Case 4
                                LL.Fields.Add("Zahlart:Über DTA (Lastschrift / Überweisung) [veraltet]", 4)
                                Continue For
                            Case 5
                                LL.Fields.Add("Zahlart:Über DTA (mit Abbuchungsvollmacht) [veraltet]", 5)
                                Continue For
                            Case 14
                                LL.Fields.Add("Zahlart:Über Kreditkarte", 14)
                                Continue For
                            Case 20
                                LL.Fields.Add("Zahlart:Sonstige (intern zur Verrechnung)", 20)
                                Continue For
                            Case 22
                                LL.Fields.Add("Zahlart:Überweisung - SEPA", 22)
                                Continue For
                            Case 23
                                LL.Fields.Add("Zahlart:Überweisung - XML (pain Format)", 23)
                                Continue For
                            Case 24
                                LL.Fields.Add("Zahlart:Überweisung - Ausland (nicht SEPA)", 24)
                                Continue For
                            Case 26
                                LL.Fields.Add("Zahlart:Lastschrift / Überweisung - SEPA", 26)
                                Continue For
                            Case 27
                                LL.Fields.Add("Zahlart:Lastschrift / Überweisung - XML (pain Format)", 27)
                                Continue For

                        End Select

                        ' Reached only for numbers that no Case above matches.
                        LL.Fields.Add("Zahlart:" & StringNOTDBNull(o(1), ""), IntegerNotDBNull(o(0), 0))
                    Next i

                End If

                '####################################################################################

                If (ZielFeldname = "CUSTOMER.ZAHLBED") Or (ZielFeldname = "ALLEFELDER") Then

                    ' Loads the payment terms. Both columns read are Bez, so the term text serves
                    ' as label and as value.
                    If BPMandant_Zab.IsRanged Then BPMandant_Zab.CancelRange()

                    BPMandant_Zab.First()

                    Dim Felderarray As Array

                    Dim o As Object()

                    i = BPMandant_Zab.AcquireFieldList("Bez:String,Bez:String")

                    Felderarray = BPMandant_Zab.ReadFieldListValuesChunk(i, 10000, j)

                    For i = 0 To j - 1

                        o = CType(Felderarray.GetValue(i), Object())

                        LL.Fields.Add("Zahlungsbedingung:" & StringNOTDBNull(o(0), ""), StringNOTDBNull(o(0), ""))
                    Next i

                End If

                '####################################################################################

                If (ZielFeldname = "CUSTOMER.ANSPAUFBAU") Or (ZielFeldname = "ALLEFELDER") Then

                    '1 ... "Nachname"
                    '2 ... "Anrede_Titel_Nachname"
                    '3 ... "Vorname_Nachname"
                    '4 ... "Anrede_Titel_Vorname_Nachname"
                    '5 ... "Vorname_Zusatz_Vorsatz_Nachname"
                    '6 ... "Titel_Vorname_Zusatz_Vorsatz_Nachname"
                    '7 ... "Anrede_Titel_Vorname_Zusatz_Vorsatz_Nachname"
                    '8 ... "Nachname_Vorname"

                    LL.Fields.Add("AnspAufbau:manuell", "0")
                    LL.Fields.Add("AnspAufbau:Nachname", "1")
                    LL.Fields.Add("AnspAufbau:Anrede_Titel_Nachname", "2")
                    LL.Fields.Add("AnspAufbau:Vorname_Nachname", "3")
                    LL.Fields.Add("AnspAufbau:Anrede_Titel_Vorname_Nachname", "4")
                    LL.Fields.Add("AnspAufbau:Vorname_Zusatz_Vorsatz_Nachname", "5")
                    LL.Fields.Add("AnspAufbau:Titel_Vorname_Zusatz_Vorsatz_Nachname", "6")
                    LL.Fields.Add("AnspAufbau:Anrede_Titel_Vorname_Zusatz_Vorsatz_Nachname", "7")
                    LL.Fields.Add("AnspAufbau:Nachname_Vorname", "8")

                End If

                '####################################################################################

                If (ZielFeldname = "VORGANG.ART") Or (ZielFeldname = "VORGANGARCHIV.ART") Or (ZielFeldname = "ALLEFELDER") Then
                    'Hier werden die Vorgangsarten gesetzt

                    BPVorgangarten.First()
                    Do While BPVorgangarten.Eof = False
                        If BooleanNotDBnull(BPVorgangarten.Fields.Item("Benutztkz").Value, False) = True Then
                            LL.Fields.Add("Vorgangart:" & StringNOTDBNull(BPVorgangarten.Fields.Item("Bez").Text, ""), IntegerNotDBNull(BPVorgangarten.Fields.Item("NR").Value, 0))
                        End If
                        BPVorgangarten.Next()
                    Loop

                End If
                '####################################################################################

                'Vorgang.gspinfo
                'Vorgang.gspkz
                'Vorgang.ZAHLART
                'vorgangposition.sc6_abholung kann auch Versandart sein!!
                If (ZielFeldname = "VORGANG.ART") Or (ZielFeldname = "VORGANG.GSPKZ") Or (ZielFeldname = "VORGANG.GSPINFO") Or
                   (ZielFeldname = "VORGANG.ZAHLART") Or (ZielFeldname = "VORGANGPOSITION.SC6_ABHOLUNG") Or
                   (ZielFeldname = "ADRESSEN.DEFAULT_PAYMENT_METHOD_ID") Or (ZielFeldname = "ALLEFELDER") Then
                    'Hier werden die Shopware Zahlarten definiert

                    s_mysql = "Select lcase(hex(payment_method_id)) as id,name from payment_method_translation "
                    s_mysql = s_mysql & " WHERE `payment_method_translation`.`language_id` = unhex('" & s_SprachID & "')"
                    s_mysql = s_mysql & " order BY payment_method_translation.`NAME`;"

                    If MySQLFillDataset("paymentmethod", mySQLTabellenIndex.Payment_method_translation, "", s_mysql, "") = True Then
                        For Each Zeile As DataRow In MySQLDataset.Tables("paymentmethod").Rows
                            ' Each method is added twice: once by name, and once by name plus "-"
                            ' plus ID. The second form keeps methods with the same name apart.
                            ' Example: "Rechnung" with ID "ab12" gives "SWZahlart:Rechnung" and
                            ' "SWZahlart:Rechnung-ab12", both with "ab12".
                            LL.Fields.Add("SWZahlart:" & Replace(StringNOTDBNull(Zeile("name"), ""), ".", "_"), StringNOTDBNull(Zeile("id"), ""))
                            LL.Fields.Add("SWZahlart:" & Replace(StringNOTDBNull(Zeile("name"), ""), ".", "_") & "-" & StringNOTDBNull(Zeile("id"), ""), StringNOTDBNull(Zeile("id"), ""))
                        Next
                    Else
                        Meldung = "Fehler beim Setzen von SWZahlarten"
                        Protokoll.WriteErrorEntry(Meldung)
                    End If

                End If

                '####################################################################################

                If (ZielFeldname = "VORGANG.VSDART") Or (ZielFeldname = "ALLEFELDER") Then
                    'Hier werden die Shopware Versandarten definiert

                    s_mysql = "Select lcase(hex(shipping_method_id)) as id,name from shipping_method_translation "
                    s_mysql = s_mysql & " WHERE `shipping_method_translation`.`language_id` = unhex('" & s_SprachID & "');"

                    If MySQLFillDataset("shippingmethod", mySQLTabellenIndex.Shipping_method_translation, "", s_mysql, "") = True Then
                        For Each Zeile As DataRow In MySQLDataset.Tables("shippingmethod").Rows
                            LL.Fields.Add("SWVersandart:" & Replace(StringNOTDBNull(Zeile("name"), ""), ".", "_"), StringNOTDBNull(Zeile("id"), ""))
                        Next
                    Else
                        Meldung = "Fehler beim Setzen von SWVersandart"
                        Protokoll.WriteErrorEntry(Meldung)
                    End If

                End If

                '####################################################################################

                If (ZielFeldname = "VORGANGPOSITION.SC6_ABHOLUNG") Or (ZielFeldname = "ALLEFELDER") Then

                    'Hier wird ein Bestellstatus in Shopware gesucht
                    s_mysql = " Select"
                    s_mysql = s_mysql & " lcase(hex(state_machine_state_id)) as id,"
                    s_mysql = s_mysql & " state_machine_state_translation.name AS Statusname"
                    s_mysql = s_mysql & " From"
                    s_mysql = s_mysql & " state_machine Inner Join"
                    s_mysql = s_mysql & " state_machine_state On state_machine_state.state_machine_id = state_machine.id Inner Join"
                    s_mysql = s_mysql & " state_machine_state_translation On state_machine_state_translation.state_machine_state_id = state_machine_state.id"
                    s_mysql = s_mysql & " WHERE  state_machine_state_translation.language_id = unhex('" & s_SprachID & "') AND "
                    s_mysql = s_mysql & " state_machine.technical_name='order.state';"

                    If MySQLFillDataset("orderstate", mySQLTabellenIndex.State_machine_state_translation, "", s_mysql, "") = True Then
                        For Each Zeile As DataRow In MySQLDataset.Tables("orderstate").Rows
                            LL.Fields.Add("SWBestellstatus:" & Replace(StringNOTDBNull(Zeile("Statusname"), ""), ".", "_"), StringNOTDBNull(Zeile("id"), ""))
                        Next
                    Else
                        Meldung = "Fehler beim Setzen von SWBestellstatus"
                        Protokoll.WriteErrorEntry(Meldung)
                    End If

                End If
                '####################################################################################

                If (ZielFeldname = "VORGANGPOSITION.SC6_ABHOLUNG") Or (ZielFeldname = "ALLEFELDER") Then

                    'Hier wird ein Bezahlstatus in Shopware gesucht
                    s_mysql = " Select"
                    s_mysql = s_mysql & " lcase(hex(state_machine_state_id)) as id,"
                    s_mysql = s_mysql & " state_machine_state_translation.name AS Statusname"
                    s_mysql = s_mysql & " From"
                    s_mysql = s_mysql & " state_machine Inner Join"
                    s_mysql = s_mysql & " state_machine_state On state_machine_state.state_machine_id = state_machine.id Inner Join"
                    s_mysql = s_mysql & " state_machine_state_translation On state_machine_state_translation.state_machine_state_id = state_machine_state.id"
                    s_mysql = s_mysql & " WHERE  state_machine_state_translation.language_id = unhex('" & s_SprachID & "') AND "
                    s_mysql = s_mysql & " state_machine.technical_name='order_transaction.state';"

                    If MySQLFillDataset("orderstate", mySQLTabellenIndex.State_machine_state_translation, "", s_mysql, "") = True Then
                        For Each Zeile As DataRow In MySQLDataset.Tables("orderstate").Rows
                            LL.Fields.Add("SWBezahlstatus:" & Replace(StringNOTDBNull(Zeile("Statusname"), ""), ".", "_"), StringNOTDBNull(Zeile("id"), ""))
                        Next
                    Else
                        Meldung = "Fehler beim Setzen von SWBezahlstatus"
                        Protokoll.WriteErrorEntry(Meldung)
                    End If

                End If

                ' Recorded only after an accepted name has been processed, including ALLEFELDER. A
                ' second ALLEFELDER call is therefore skipped, while a single field name after it
                ' loads again.
                LL_Define_Fields_LastField = ZielFeldname

            End If

        End If

        ' Restores the normal cursor on every path that reaches the end, including skipped and
        ' unknown names.
        Cursor.Current = Cursors.Default

    End Sub

End Module
