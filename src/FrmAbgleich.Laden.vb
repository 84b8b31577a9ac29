' Prepares the synchronisation form when it is first shown. It reads program parameters from the
' Firebird side, checks the MySQL shop database and the configured field setup, and enables or
' disables the upload, download, media and sync controls to match. If the table-state check fails,
' or the field plausibility check returns a message, that message goes into both status grids, the
' actions are turned off and the rest of the preparation is skipped. Otherwise it loads shop-wide
' values for later sync runs (version, UTC offset, custom-field types, language order, media
' folders, product version ID) and empties the lookup caches. It then builds the per-table column
' lists that later queries select, renaming UUID columns to a HEX_ form, and finally chooses
' between an immediate database sync and the timed automatics and drops licensed modules whose
' tables are missing.
Imports System.Net.NetworkInformation
Imports FirebirdSql.Data.FirebirdClient
Imports System.Xml.Serialization
Imports System.Web.HttpUtility
Imports System.Net.Sockets

Partial Public Class FrmAbgleich
    Inherits Form

#Region "Haupt - Formular laden/beenden"

    ''' <summary>
    ''' Runs on the Shown event, so the window is already visible while the database checks run.
    ''' Every branch, including both failure paths, falls through to the cursor reset and menu
    ''' display at the end of the method.
    ''' </summary>
    Private Sub FrmAbgleich_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        Dim SQLString As String
        Dim Groesse As Integer
        Groesse = Me.Width

        Dim AnzahlMediaDateien As Integer
        ' The media-queue count is taken here, before any connection or field check. It is only
        ' used much further down, to label and colour CmdMediaQueue once the checks have passed.
        AnzahlMediaDateien = MediaQueueGetRecordCount()
        Dim UsedFieldnamesList As New List(Of String)
        Dim Meldung As String
        ' Upper-case column names whose values are binary UUIDs. Each per-table field list built
        ' below swaps any of these names for the same name with a HEX_ prefix, so later queries
        ' fetch them as hex text.
        Dim UUIDFeldlisteNachzuprüfen As New List(Of String)

        ' Cursor.Current only holds while this handler keeps the UI thread busy. It is set back to
        ' the default before the error message box and again at the very end.
        Cursor.Current = Cursors.WaitCursor
        WriteZugangsdaten2Protokoll("")

        Statusleiste_Uhrzeit.Text = Format(Now, "HH:mm")
        ' The auto-close time is read through the hash variant of the parameter getter and is only
        ' logged in this handler.
        UHRZEITPROGRAMMBEENDEN = FBHashGetProgrammParameter("UHRZEITPROGRAMMBEENDEN", FBProgramParameterType.STRING)
        Protokoll.WriteEntry("Abgleich wurde aufgerufen. In den Einstellungen ist dieser Wert hinterlegt, ob und wann sich das Programm selbst schliessen / beenden soll: " & UHRZEITPROGRAMMBEENDEN, 999)

        ' An empty parameter falls back to WSHOPKZ. Unlike the order-number field further down,
        ' this default is kept in memory only and is not written back to the parameter store.
        BPArtikel_Webshopkennzeichenfeld = FBGetProgrammParameter("BPArtikel_Webshopkennzeichenfeld").ToString()
        If BPArtikel_Webshopkennzeichenfeld = "" Then
            BPArtikel_Webshopkennzeichenfeld = "WSHOPKZ"
        End If

        ' The index field follows the same rule: an empty value becomes WSHOPKZ.
        BPArtikel_WebshopkennzeichenIndexfeld = FBGetProgrammParameter("BPArtikel_WebshopkennzeichenIndexfeld").ToString()
        If BPArtikel_WebshopkennzeichenIndexfeld = "" Then
            BPArtikel_WebshopkennzeichenIndexfeld = "WSHOPKZ"
        End If

        Dim BooleanportierungGeklappt As Boolean
        ' False here means the MySQL table check did not pass, and nearly everything below is
        ' skipped.
        BooleanportierungGeklappt = Mysql_CheckTableState() 'Test, ob die Boolean-Feldwerte inzwischen so verändert wurden, dass sie passen

        ' Only level 10 counts as maximum logging. Any other level, lower or higher, leaves the
        ' menu item unchecked.
        If Protokoll_Protokollierstufe = 10 Then
            ToolStripMenuItemMaximaleProtokollierung.Checked = True
        Else
            ToolStripMenuItemMaximaleProtokollierung.Checked = False
        End If

        'Forecolor des DGVStatus setzen
        DGVEinstellen()

        ' Without a usable MySQL table state every action button is disabled. The media checkbox
        ' is also unticked, so no media processing can start, and both status grids show the same
        ' red message so either view explains why nothing runs.
        If BooleanportierungGeklappt = False Then
            Abgleich_DGVStatus_Eintragen_Ohne_Datatable(DGVStatustabelle.BESTELLUNG, "Keine Verbindung zur MySQL Datenbanktabelle", Meldungsfarbe.rot)
            Abgleich_DGVStatus_Eintragen_Ohne_Datatable(DGVStatustabelle.ARTIKEL, "Keine Verbindung zur MySQL Datenbanktabelle", Meldungsfarbe.rot)

            CmdDBSync.Enabled = False

            CmdUpload.Enabled = False
            CmdDownload.Enabled = False

            CmdMediaQueue.Enabled = False
            ChkMediaabarbeiten.Enabled = False
            ChkMediaabarbeiten.Checked = False

            CmdAdressdublette.Enabled = False
            CmdDownloadAbbruch.Enabled = False
            CmdUploadAbbruch.Enabled = False

        Else
            ' The version number compared below is read after this call has run.
            Shopware6_GetSWVersion() 'ShopwareVersion wird über den SystemController abgefragt

            ' The configured shop address is shown as plain text in the status bar.
            Statusleiste_Webshoplink.Text = FBGetProgrammParameter("Shopadresse").ToString
            Statusleiste_Webshoplink.Visible = True

            ' Any version number below 6000 is shown as unknown on a pink background. A value such
            ' as 6400 is displayed as "Shopware Version: 6400" on the normal caption colour.
            If SWVersioninteger < 6000 Then
                Statusleiste_Shopwareversion.Text = "  Shopware Version: ???"
                Statusleiste_Shopwareversion.BackColor = Color.LightPink
            Else
                Statusleiste_Shopwareversion.Text = "  Shopware Version: " & SWVersioninteger.ToString
                Statusleiste_Shopwareversion.BackColor = Color.FromKnownColor(KnownColor.ActiveCaption)
            End If
            Statusleiste_Shopwareversion.Visible = True

            Statusleiste_Programmversion.Text = GetProgrammversion()
            Statusleiste_Programmversion.Visible = True

            ' An empty string means the configured field checks passed. Any other text is the
            ' error that must be shown to the user.
            Meldung = BPFelder_Plausibelprüfung()

            ' A failed check disables every action, including both timer checkboxes, writes the
            ' text into both status grids and shows it in a message box. None of the shop
            ' preparation that follows runs in this case.
            If Meldung <> "" Then
                CmdAdressdublette.Enabled = False

                CmdDBSync.Enabled = False
                CmdDownload.Enabled = False

                CmdMediaQueue.Enabled = False
                CmdUpload.Enabled = False
                ChkZeitautomatikDownload.Enabled = False
                ChkZeitautomatikUpload.Enabled = False
                ChkMediaabarbeiten.Enabled = False
                CmdDownloadAbbruch.Enabled = False
                CmdUploadAbbruch.Enabled = False

                ' Reset before MessageBox.Show so the modal dialog does not appear with the wait
                ' cursor still active.
                Cursor.Current = Cursors.Default
                Abgleich_DGVStatus_Eintragen_Ohne_Datatable(DGVStatustabelle.BESTELLUNG, Meldung, Meldungsfarbe.rot)
                Abgleich_DGVStatus_Eintragen_Ohne_Datatable(DGVStatustabelle.ARTIKEL, Meldung, Meldungsfarbe.rot)
                MessageBox.Show(Meldung)
            Else

                ' The timer checkboxes are not touched here; the interval logic near the end of
                ' this branch decides them.
                CmdAdressdublette.Enabled = True
                CmdDBSync.Enabled = True
                CmdDownload.Enabled = True

                CmdMediaQueue.Enabled = True
                CmdUpload.Enabled = True
                ' ChkMediaabarbeiten is only enabled at this point. Whether it is ticked is set
                ' from the MEDIAABARBEITEN parameter near the end of the branch.
                ChkMediaabarbeiten.Enabled = True

                'Dateigröße der Datenbank prüfen und gegebenenfalls darauf aufmerksam machen
                If FBcsb.ServerType = FbServerType.Embedded Then
                    ' Only checked for an embedded Firebird server, where the code reads the size
                    ' of the .FDB file under the common app-data folder directly. Any exception
                    ' while reading the size is caught and ignored, so a missing file means no
                    ' size warning and startup carries on.
                    Try
                        Dim Datenbankgroesse As Double
                        Datenbankgroesse = BytesToMegabytes(FileLen(CommonAppDataFolder & "\Datenbank\" & CSProgrammName & ".FDB"))
                        Protokoll.WriteEntry("Die Datenbankdatei hat diese Dateigröße: " & Datenbankgroesse.ToString & " MB", 999)
                        ' Int truncates the megabyte value, so 500.9 MB passes and 501.2 MB
                        ' triggers the warning. The long text goes to the error log and the short
                        ' one into both status grids.
                        If Int(Datenbankgroesse) > 500 Then
                            Meldung = "Die Datenbankdatei ist mittlerweile größer als 500MB und sollte komprimiert werden --> gegebenenfalls Allerex kontaktieren"
                            Protokoll.WriteErrorEntry(Meldung)
                            Meldung = "Datenbankdatei über 500 MB groß --> komprimieren!"
                            Abgleich_DGVStatus_Eintragen_Ohne_Datatable(DGVStatustabelle.BESTELLUNG, Meldung, Meldungsfarbe.rot)
                            Abgleich_DGVStatus_Eintragen_Ohne_Datatable(DGVStatustabelle.ARTIKEL, Meldung, Meldungsfarbe.rot)
                        End If
                    Catch ex As Exception

                    End Try
                End If

#Region "Shopware6 Vorbereitungsarbeiten"
                '-----------------------------
                'Shopware6 Vorbereitungsarbeiten:
                '-----------------------------
                'SW-CustomField Boolean und Integer Felder-Liste füllen
                CustomFields_Get_Alle_Integer_Felder_Einlesen()
                CustomFields_Get_Alle_Boolean_Felder_Einlesen()

                'Zeitdifferenz (Offset) zu UTC feststellen:
                UTCZeitDifferenz = Shopware6_GetUTCTimeDifference()

                Dim MySQLVersion As String
                ' The server version string is matched case-insensitively against "maria". A
                ' MariaDB server is only logged with a warning; startup continues the same way in
                ' both cases.
                MySQLVersion = MySQLGetVersion()
                If MySQLVersion.ToLower.Contains("maria") Then 'Status Jan. 2021: so wie der Test aufgebaut ist, funktioniert er nur mit MySQL Server zuverlässig. MariaDB hat andere Funktionen. Diese einbauen , oder mit Mysql weiterarbeiten bis 3/2021
                    Protokoll.WriteEntry("!!! -----------   es wurde ein MariaDB SQL Datenbankserver erkannt (" & MySQLVersion & ") - getestet und freigegeben ist ShopConnectFlex nur für MySQL Datenbankserver!", 999)
                Else
                    Protokoll.WriteEntry("Erkannte Shopware Datenbankserverversion: " & MySQLVersion, 999)
                End If

                'Feldeinstellung: Bestellung - FirebirdSQL Feldname - Name des Webshopnummern-Feldes
                Dim Feldname_Webshopnummern_Feld As String
                ' Both names are upper-cased. An empty field name falls back to WSHOPID, and this
                ' default is also stored in the parameter table, so the next start reads it
                ' directly.
                Feldname_Webshopnummern_Feld = FBGetProgrammParameter("BPVorgang_WSHOPIDFeld").ToString.ToUpper
                Dim Feldname_Webshopnummern_Feld_Index As String
                Feldname_Webshopnummern_Feld_Index = FBGetProgrammParameter("BPVorgang_WSHOPIDIndex").ToString.ToUpper
                If Feldname_Webshopnummern_Feld = "" Then
                    Feldname_Webshopnummern_Feld = "WSHOPID"
                    FBSetProgrammParameter("BPVorgang_WSHOPIDFeld", FBProgramParameterType.STRING, "WSHOPID")
                End If
                ' An empty index name is stored as WSHOPID in the parameter table.
                If Feldname_Webshopnummern_Feld_Index = "" Then
                    FBSetProgrammParameter("BPVorgang_WSHOPIDIndex", FBProgramParameterType.STRING, "WSHOPID")
                End If
#End Region

#Region "Statusvariablen/Variablen festlegen und füllen"
                ' All article and order sync states and their background-worker states are set to
                ' AUS, so each show starts with every job marked as off.
                Status_Artikelabgleich = Abgleich_Status.AUS
                BGWUP_Artikel_Status = BGW_Status.AUS

                BGWUP_ArtikelKategorien_Status = BGW_Status.AUS
                BGWUP_LagerundUmsatz_Status = BGW_Status.AUS
                BGWUP_IndivPreise_Status = BGW_Status.AUS

                Status_BestellungAbgleich = Abgleich_Status.AUS

                BGWDown_Adresse_Status = BGW_Status.AUS
                BGWDown_VPO_Status = BGW_Status.AUS
                BGWStatusUpload_Status = BGW_Status.AUS

                'Manuell ins Hash - Das_Shopware_Feld_Ist_Vorhanden legen, weil sonst unplausible Feldnamen fehlen:
                If Not Das_Shopware_Feld_Ist_Vorhanden.Contains("product.main_variant_id") Then
                    ' Each key has the form "table.column". It is added only when the column
                    ' exists in the shop database and is not already in the set, so repeated shows
                    ' add no duplicates.
                    If MySQLFieldExists("product", "main_variant_id") Then
                        Das_Shopware_Feld_Ist_Vorhanden.Add("product.main_variant_id")
                    End If
                End If

                ' The same check is made for the primary transaction column of the order table.
                If Not Das_Shopware_Feld_Ist_Vorhanden.Contains("order.primary_order_transaction_id") Then
                    If MySQLFieldExists("order", "primary_order_transaction_id") Then
                        Das_Shopware_Feld_Ist_Vorhanden.Add("order.primary_order_transaction_id")
                    End If
                End If

                ' The count taken at the start labels the button, e.g. 3 files gives
                ' "Uploaddateien: 3". Zero files gives a green, disabled button and closes an open
                ' media-queue window; any other count gives pink and enables it.
                CmdMediaQueue.Text = "Uploaddateien: " & AnzahlMediaDateien.ToString
                If AnzahlMediaDateien = 0 Then
                    CmdMediaQueue.BackColor = Color.LightGreen
                    CmdMediaQueue.Enabled = False
                    'Mediaqueue schließen, wenn Sie betrachtet wird: ---------------------
                    If Not IsNothing(FrmMediaQueue) Then
                        ' Only reached when the form variable is set; a hidden media-queue window
                        ' is left as it is.
                        If FrmMediaQueue.Visible = True Then
                            FrmMediaQueue.Close()
                        End If

                    End If

                Else
                    CmdMediaQueue.BackColor = Color.LightPink
                    CmdMediaQueue.Enabled = True
                End If
#End Region

#Region "Sprachencheck"
                '-----------------------------
                '-----------------------------
                IDCrypto = FBGetProgrammParameter("IDCRYPTO", FBProgramParameterType.STRING).ToString
                ' The main language ID is loaded from the parameters only when none is set yet, so
                ' a value already held is kept across shows.
                If HauptspracheID = "" Then
                    HauptspracheID = FBGetProgrammParameter("HauptspracheID", FBProgramParameterType.STRING).ToString
                End If

                ' The language list is cleared when it exists and created otherwise, so it is
                ' rebuilt from scratch on every show.
                If Not IsNothing(ShopSprachenIDListe) Then
                    ShopSprachenIDListe.Clear()
                Else
                    ShopSprachenIDListe = New List(Of String)
                End If

                'Aufbau der Sprachenliste, Hauptsprache als erstes aufnehmen
                SQLString = "Select "
                ' Language IDs are selected as HEX text, and languages whose name contains "!" are
                ' left out by the instr test.
                SQLString = SQLString & " Hex(language.id) As id FROM"
                SQLString = SQLString & " language"
                SQLString = SQLString & " where instr(`language`.`name`,'!')=0;"

                ' The result lands in the shared MySQLDataset under the table name LANGUAGE, which
                ' the following lines read back.
                MySQLFillDataset("LANGUAGE", 11, "", SQLString, "")

                ' When the query yields no LANGUAGE table the list stays empty and no language
                ' order is set.
                If Not IsNothing(MySQLDataset.Tables("LANGUAGE")) Then
                    'Hier die Hauptsprache nach vorne hängen:
                    For Each dr As DataRow In MySQLDataset.Tables("LANGUAGE").Rows
                        ' First pass: the row matching HauptspracheID, compared
                        ' case-insensitively, goes in first and the loop stops. If no row matches,
                        ' the list simply starts with the other languages.
                        If StringNOTDBNull(dr("ID"), "").ToLower = HauptspracheID.ToLower Then
                            ShopSprachenIDListe.Add(StringNOTDBNull(dr("ID"), "").ToLower)
                            Exit For
                        End If
                    Next
                    'Danach die übrigen Sprachen anhängen:
                    For Each dr As DataRow In MySQLDataset.Tables("LANGUAGE").Rows
                        ' Second pass appends every other ID in row order, lower-cased. With rows
                        ' A, B, C and main language B the list becomes b, a, c.
                        If StringNOTDBNull(dr("ID"), "").ToLower <> HauptspracheID.ToLower Then
                            ShopSprachenIDListe.Add(StringNOTDBNull(dr("ID"), "").ToLower)
                        End If
                    Next
                Else
                    'Keine extra Sprache hinterlegt
                End If
#End Region

#Region "Medienordner des Webshops einlesen"
                Shopware6_LoadMediaFolderIds()
#End Region

#Region "Shopware 6 Listen leeren für Property Options etc."
                'Listen leeren für Property Options etc.
                HashSWorderidBPBelegNr.Clear() 'Variante von 08.02.2021 - Bestellung heraussuchen und abgleichen
                HashSWCustomeridBPAspID.Clear() 'Hash für die Zuordnung von SW6-ID ->BP-AdressnummerID
                HashSWCustomerAddressidBPAnsID.Clear() 'Hash für die Zuordnung der SW6CustomerAddressID ->BP Ansprechpartnerid
                BPFelderTypHash.Clear()

                ' The parameter hash is emptied after this handler has already read
                ' UHRZEITPROGRAMMBEENDEN through it.
                FBHashProgrammParameter.Clear() 'Hash der Programmparameter leeren

                'Hersteller werden ggf. zuerst geprüft, bevor sie bearbeitet werden. Diese Liste sorgt dafür, dass die gleiche ID nicht doppelt geprüft oder angelegt wird
                HerstellerBereitsBearbeitetList.Clear()
                ' The "already checked" lists for tax, category, visibility and product IDs are
                ' reset together with the manufacturer list, so each ID is checked afresh.
                TaxIDBereitsGeprüftList.Clear()
                CategoryBereitsGeprüftList.Clear()
                VisibilityBereitsGeprüftList.Clear()
                ProductIDBereitsGeprüftList.Clear()

                VariantenHash_Sprache_Auspraegung.Clear()
                VariantenHash_Sprache_Variante.Clear()
                VariantenHash_Sprache_Auspraegung_Variante.Clear()

                GetDeliveryTimes_Hash.Clear()

                BPArtikelkategorien_Nr_ID_Hash.Clear()
                Eigenschaft_Eigenschaftwert_Sprache_GroupOptionID_Hash.Clear()
                Eigenschaft_Sprache_ID_Hash.Clear() 'lfd. ID Shopware 6

                Preisregel_Nicht_Einlesen_ID_List.Clear()
                Preisregel_soll_niemals_übernommen_werden_ID_List.Clear() 'Rule_ID aus der Shopware 6 Hersteller-DB

                'Variablen löschen
                Product_Price_Version_ID = "" 'wird vom Preisabgleich gefüllt

                Product_Price_Product_Version_ID = ""

                Product_Price_Definition_ID = ""
                ' Takes the version_id of the most recently created product as lower-case hex. On
                ' an empty result the fixed ID below is used instead.
                Product_Version_ID = MySQLGetStringVALUE("SELECT hex(version_id) FROM product order BY product.created_at DESC LIMIT 1;").ToLower
                If Product_Version_ID = "" Then
                    Product_Version_ID = "0fa91ce3e96a4bc2be4bd9ce752c3425" 'live Versions ID.
                End If
#End Region

                DublettenButton_Anzeige()
                DGVSync_Statusleiste_Setzen("UPDOWN")

#Region "Definition der Felder, die in List & Label definiert werden dürfen, unabhängig vom Status des Formulars angelegt und genutzt werden können"
                LL_Define_Fields("ALLEFELDER", True)
#End Region

#Region "Feldzuweisungen nur einmal Einlesen -Liste ist aber auch noch bei jedem Upload gefüllt mit Feldnamen"
                Feldzuweisungen_Einmalig_Einlesen()
#End Region

                '-----------------------------
                '-----------------------------
                UUIDFeldlisteNachzuprüfen.Clear()
                ' The list is cleared first and then filled with all UUID column names. The
                ' conversion loops below need exact, upper-case matches: ID becomes HEX_ID, but a
                ' lower-case id would stay unchanged.
                UUIDFeldlisteNachzuprüfen.Add("BILLING_ADDRESS_ID")
                UUIDFeldlisteNachzuprüfen.Add("BILLING_ADDRESS_VERSION_ID")
                UUIDFeldlisteNachzuprüfen.Add("BOUND_SALES_CHANNEL_ID")

                UUIDFeldlisteNachzuprüfen.Add("CMS_PAGE_ID")

                UUIDFeldlisteNachzuprüfen.Add("COUNTRY_ID")
                UUIDFeldlisteNachzuprüfen.Add("COUNTRY_STATE_ID")
                UUIDFeldlisteNachzuprüfen.Add("COVER_ID")
                UUIDFeldlisteNachzuprüfen.Add("CURRENCY_ID")
                UUIDFeldlisteNachzuprüfen.Add("CUSTOMER_ID")
                UUIDFeldlisteNachzuprüfen.Add("CUSTOMER_GROUP_ID")
                UUIDFeldlisteNachzuprüfen.Add("DEFAULT_BILLING_ADDRESS_ID")
                UUIDFeldlisteNachzuprüfen.Add("DEFAULT_PAYMENT_METHOD_ID")
                UUIDFeldlisteNachzuprüfen.Add("DEFAULT_SHIPPING_ADDRESS_ID")
                UUIDFeldlisteNachzuprüfen.Add("DELIVERY_TIME_ID")

                UUIDFeldlisteNachzuprüfen.Add("ID")

                UUIDFeldlisteNachzuprüfen.Add("LANGUAGE_ID")

                UUIDFeldlisteNachzuprüfen.Add("LAST_PAYMENT_METHOD_ID")
                UUIDFeldlisteNachzuprüfen.Add("ORDER_ID")
                UUIDFeldlisteNachzuprüfen.Add("ORDER_VERSION_ID")
                UUIDFeldlisteNachzuprüfen.Add("PARENT_ID")
                UUIDFeldlisteNachzuprüfen.Add("PARENT_VERSION_ID")
                UUIDFeldlisteNachzuprüfen.Add("PAYMENT_METHOD_ID")
                UUIDFeldlisteNachzuprüfen.Add("PRODUCT_ID")
                UUIDFeldlisteNachzuprüfen.Add("PRODUCT_FEATURE_SET_ID")

                UUIDFeldlisteNachzuprüfen.Add("PRODUCT_MANUFACTURER_ID")
                UUIDFeldlisteNachzuprüfen.Add("PRODUCT_MANUFACTURER_VERSION_ID")
                UUIDFeldlisteNachzuprüfen.Add("PRODUCT_MEDIA_ID")
                UUIDFeldlisteNachzuprüfen.Add("PRODUCT_MEDIA_VERSION_ID")
                UUIDFeldlisteNachzuprüfen.Add("PRODUCT_VERSION_ID")
                UUIDFeldlisteNachzuprüfen.Add("REQUESTED_CUSTOMER_GROUP_ID")
                UUIDFeldlisteNachzuprüfen.Add("SALES_CHANNEL_ID")
                UUIDFeldlisteNachzuprüfen.Add("SALUTATION_ID")
                UUIDFeldlisteNachzuprüfen.Add("SHIPPING_METHOD_ID")

                UUIDFeldlisteNachzuprüfen.Add("STATE_ID")
                UUIDFeldlisteNachzuprüfen.Add("TAX_ID")
                UUIDFeldlisteNachzuprüfen.Add("UNIT_ID")
                UUIDFeldlisteNachzuprüfen.Add("VERSION_ID")

                UsedFieldnamesList.Clear()
#Region "Kundendaten"
                ' GetAllUsedIdentifiers returns prefixed names such as customer_EMAIL. Each prefix
                ' sends the remainder of the name to the list for its table.
                UsedFieldnamesList = GetAllUsedIdentifiers("CUSTOMER") 'ID ist immer dabei
                Used_Customer_Feldnamenliste.Clear()
                Used_CustomerAddress_Feldnamenliste.Clear()
                Used_CustomerGroup_Feldnamenliste.Clear()
                Used_CustomergroupTranslation_Feldnamenliste.Clear()
                ' Mid is 1-based, so for "customer_" (9 characters) Mid(Feldname, 10) keeps only
                ' the column part: customer_EMAIL gives EMAIL. The prefix test is
                ' case-insensitive, but the remainder keeps its case. "customeraddress_" does not
                ' start with "customer_", so the branches never overlap.
                For Each Feldname As String In UsedFieldnamesList
                    'Customer bearbeiten:
                    If Feldname.ToLower.StartsWith("customer_") Then
                        If Not Used_Customer_Feldnamenliste.Contains(Mid(Feldname, 10)) Then
                            Used_Customer_Feldnamenliste.Add(Mid(Feldname, 10))
                        End If
                        Continue For
                    ElseIf Feldname.ToLower.StartsWith("customeraddress_") Then
                        ' "customeraddress_" has 16 characters, hence start position 17.
                        If Not Used_CustomerAddress_Feldnamenliste.Contains(Mid(Feldname, 17)) Then
                            Used_CustomerAddress_Feldnamenliste.Add(Mid(Feldname, 17))
                        End If
                        Continue For
                    ElseIf Feldname.ToLower.StartsWith("customergroup_") Then
                        ' "customergroup_" has 14 characters, hence 15.
                        ' "customergrouptranslation_" differs at its 14th character, so it is not
                        ' caught here.
                        If Not Used_CustomerGroup_Feldnamenliste.Contains(Mid(Feldname, 15)) Then
                            Used_CustomerGroup_Feldnamenliste.Add(Mid(Feldname, 15))
                        End If
                        Continue For
                    ElseIf Feldname.ToLower.StartsWith("customergrouptranslation_") Then
                        ' "customergrouptranslation_" has 25 characters, hence 26.
                        If Not Used_CustomergroupTranslation_Feldnamenliste.Contains(Mid(Feldname, 26)) Then
                            Used_CustomergroupTranslation_Feldnamenliste.Add(Mid(Feldname, 26))
                        End If
                    End If
                Next
                ' Cleared once the names are split, because the same variable is reused for the
                ' order names below.
                UsedFieldnamesList.Clear()

                ' EMAIL and GUEST are always selected for customers, whatever the field
                ' assignments contain. Neither is a UUID column, so the conversion leaves them as
                ' they are.
                If Not Used_Customer_Feldnamenliste.Contains("EMAIL") Then
                    Used_Customer_Feldnamenliste.Add("EMAIL")
                End If
                If Not Used_Customer_Feldnamenliste.Contains("GUEST") Then
                    Used_Customer_Feldnamenliste.Add("GUEST")
                End If

                'Beim Customer alle UUID-Felder für den Abruf auf Hex umstellen. 
                'Für Abruf von UUIDFeldlisteNachzuprüfen
                If Used_Customer_Feldnamenliste.Count > 0 Then
                    ' Each UUID column in the customer list is replaced by its HEX_ form, e.g.
                    ' CUSTOMER_GROUP_ID becomes HEX_CUSTOMER_GROUP_ID. The Contains check stops a
                    ' name that is already present as HEX_ from being added twice.
                    For Each Feldname As String In UUIDFeldlisteNachzuprüfen
                        If Used_Customer_Feldnamenliste.Contains(Feldname) Then
                            Used_Customer_Feldnamenliste.Remove(Feldname)
                            If Not Used_Customer_Feldnamenliste.Contains("HEX_" & Feldname) Then
                                Used_Customer_Feldnamenliste.Add("HEX_" & Feldname)
                            End If
                        End If
                    Next
                End If

                ' These four HEX_ columns are added after the conversion, so the customer ID, the
                ' group and both default address IDs are always fetched.
                If Not Used_Customer_Feldnamenliste.Contains("HEX_CUSTOMER_GROUP_ID") Then
                    Used_Customer_Feldnamenliste.Add("HEX_CUSTOMER_GROUP_ID")
                End If
                If Not Used_Customer_Feldnamenliste.Contains("HEX_DEFAULT_BILLING_ADDRESS_ID") Then
                    Used_Customer_Feldnamenliste.Add("HEX_DEFAULT_BILLING_ADDRESS_ID")
                End If
                If Not Used_Customer_Feldnamenliste.Contains("HEX_DEFAULT_SHIPPING_ADDRESS_ID") Then
                    Used_Customer_Feldnamenliste.Add("HEX_DEFAULT_SHIPPING_ADDRESS_ID")
                End If
                If Not Used_Customer_Feldnamenliste.Contains("HEX_ID") Then
                    Used_Customer_Feldnamenliste.Add("HEX_ID")
                End If

                'Customegroup bearbeiten:
                'Für Abruf von UUIDFeldlisteNachzuprüfen
                If Used_CustomerGroup_Feldnamenliste.Count > 0 Then
                    ' Customer-group columns get the same swap. Unlike the customer list, no
                    ' columns are forced into this list.
                    For Each Feldname As String In UUIDFeldlisteNachzuprüfen
                        If Used_CustomerGroup_Feldnamenliste.Contains(Feldname) Then
                            Used_CustomerGroup_Feldnamenliste.Remove(Feldname)
                            If Not Used_CustomerGroup_Feldnamenliste.Contains("HEX_" & Feldname) Then
                                Used_CustomerGroup_Feldnamenliste.Add("HEX_" & Feldname)
                            End If
                        End If
                    Next
                End If

                'Für Abruf von UUIDFeldlisteNachzuprüfen
                If Used_CustomergroupTranslation_Feldnamenliste.Count > 0 Then
                    ' Group-translation columns get the same swap.
                    For Each Feldname As String In UUIDFeldlisteNachzuprüfen
                        If Used_CustomergroupTranslation_Feldnamenliste.Contains(Feldname) Then
                            Used_CustomergroupTranslation_Feldnamenliste.Remove(Feldname)
                            If Not Used_CustomergroupTranslation_Feldnamenliste.Contains("HEX_" & Feldname) Then
                                Used_CustomergroupTranslation_Feldnamenliste.Add("HEX_" & Feldname)
                            End If
                        End If
                    Next
                End If

                'Customer_Address bearbeiten:
                'Für Abruf von UUIDFeldlisteNachzuprüfen
                If Used_CustomerAddress_Feldnamenliste.Count > 0 Then
                    ' Address columns are converted the same way. CUSTOM_FIELDS, HEX_CUSTOMER_ID
                    ' and HEX_ID are then always added, the last two already in hex form.
                    For Each Feldname As String In UUIDFeldlisteNachzuprüfen
                        If Used_CustomerAddress_Feldnamenliste.Contains(Feldname) Then
                            Used_CustomerAddress_Feldnamenliste.Remove(Feldname)
                            If Not Used_CustomerAddress_Feldnamenliste.Contains("HEX_" & Feldname) Then
                                Used_CustomerAddress_Feldnamenliste.Add("HEX_" & Feldname)
                            End If
                        End If
                    Next
                End If
                If Not Used_CustomerAddress_Feldnamenliste.Contains("CUSTOM_FIELDS") Then
                    Used_CustomerAddress_Feldnamenliste.Add("CUSTOM_FIELDS")
                End If

                If Not Used_CustomerAddress_Feldnamenliste.Contains("HEX_CUSTOMER_ID") Then
                    Used_CustomerAddress_Feldnamenliste.Add("HEX_CUSTOMER_ID")
                End If

                If Not Used_CustomerAddress_Feldnamenliste.Contains("HEX_ID") Then
                    Used_CustomerAddress_Feldnamenliste.Add("HEX_ID")
                End If

#End Region

#Region "Bestelldaten"
                'UUIDFeldlisteNachzuprüfen - für Abruf wirksame
                UsedFieldnamesList.Clear()
                ' Order-related prefixed names are split the same way into seven lists, one per
                ' table.
                UsedFieldnamesList = GetAllUsedIdentifiers("ORDER")
#Region "Bestellungsdaten"
                ' All seven lists are cleared before they are filled, so names from an earlier
                ' show do not remain.
                Used_Order_FeldnamenListe.Clear()
                Used_OrderCustomer_FeldnamenListe.Clear()
                Used_OrderDelivery_FeldnamenListe.Clear()
                Used_OrderBillingAddress_FeldnamenListe.Clear()
                Used_OrderShippingAddress_FeldnamenListe.Clear()
                Used_OrderTransaction_FeldnamenListe.Clear()
                Used_B2BDEBTORCONTACT_Feldnamenliste.Clear()

                ' The prefix lengths set each Mid start: order_ 6 → 7, ordercustomer_ and
                ' orderdelivery_ 14 → 15, orderbillingaddress_ 20 → 21, ordershippingaddress_ 21 →
                ' 22, ordertransaction_ and b2bdebtorcontact_ 17 → 18. "order_" cannot catch the
                ' longer prefixes, since none of them has an underscore right after "order".
                For Each Feldname As String In UsedFieldnamesList
                    'Order bearbeiten:
                    If Feldname.ToLower.StartsWith("order_") Then
                        If Not Used_Order_FeldnamenListe.Contains(Mid(Feldname, 7)) Then
                            Used_Order_FeldnamenListe.Add(Mid(Feldname, 7))
                        End If
                        Continue For
                    ElseIf Feldname.ToLower.StartsWith("ordercustomer_") Then
                        If Not Used_OrderCustomer_FeldnamenListe.Contains(Mid(Feldname, 15)) Then
                            Used_OrderCustomer_FeldnamenListe.Add(Mid(Feldname, 15))
                        End If
                        Continue For
                    ElseIf Feldname.ToLower.StartsWith("orderdelivery_") Then
                        If Not Used_OrderDelivery_FeldnamenListe.Contains(Mid(Feldname, 15)) Then
                            Used_OrderDelivery_FeldnamenListe.Add(Mid(Feldname, 15))
                        End If
                        Continue For
                    ElseIf Feldname.ToLower.StartsWith("orderbillingaddress_") Then
                        If Not Used_OrderBillingAddress_FeldnamenListe.Contains(Mid(Feldname, 21)) Then
                            Used_OrderBillingAddress_FeldnamenListe.Add(Mid(Feldname, 21))
                        End If
                        Continue For
                    ElseIf Feldname.ToLower.StartsWith("ordershippingaddress_") Then
                        If Not Used_OrderShippingAddress_FeldnamenListe.Contains(Mid(Feldname, 22)) Then
                            Used_OrderShippingAddress_FeldnamenListe.Add(Mid(Feldname, 22))
                        End If
                        Continue For
                    ElseIf Feldname.ToLower.StartsWith("ordertransaction_") Then
                        If Not Used_OrderTransaction_FeldnamenListe.Contains(Mid(Feldname, 18)) Then
                            Used_OrderTransaction_FeldnamenListe.Add(Mid(Feldname, 18))
                        End If
                        Continue For
                    ElseIf Feldname.ToLower.StartsWith("b2bdebtorcontact_") Then
                        ' The B2B contact list is filled here, but this handler runs no HEX_
                        ' conversion over it.
                        If Not Used_B2BDEBTORCONTACT_Feldnamenliste.Contains(Mid(Feldname, 18)) Then
                            Used_B2BDEBTORCONTACT_Feldnamenliste.Add(Mid(Feldname, 18))
                        End If
                        Continue For
                    End If
                Next
                UsedFieldnamesList.Clear()

                ' ORDER_NUMBER is always fetched. It is not a UUID column, so the conversion below
                ' leaves it unchanged.
                If Not Used_Order_FeldnamenListe.Contains("ORDER_NUMBER") Then
                    Used_Order_FeldnamenListe.Add("ORDER_NUMBER")
                End If

                'Abgleich nur positiv für die, die in den UUIDFeldlisteNachzuprüfen enthalten sind

                If Used_Order_FeldnamenListe.Count > 0 Then
                    For Each Feldname As String In UUIDFeldlisteNachzuprüfen
                        If Used_Order_FeldnamenListe.Contains(Feldname) Then
                            Used_Order_FeldnamenListe.Remove(Feldname)
                            If Not Used_Order_FeldnamenListe.Contains("HEX_" & Feldname) Then
                                Used_Order_FeldnamenListe.Add("HEX_" & Feldname)
                            End If
                        End If
                    Next
                End If

#Region "UUID-Test BPVorgang Sonderfelder"
                ' Names from the special article-number field assignments are appended after the
                ' HEX_ conversion. They are taken over unchanged and only deduplicated.
                UsedFieldnamesList = SonderArtNrFeldzuweisungladen()
                For Each Feldname As String In UsedFieldnamesList
                    If Not Used_Order_FeldnamenListe.Contains(Feldname) Then
                        Used_Order_FeldnamenListe.Add(Feldname)
                    End If
                Next
#End Region

#End Region

#Region "Bestellungsdaten_Customer"
                ' At this point UsedFieldnamesList holds the special field names just loaded, and
                ' clearing it ends their use in this handler.
                UsedFieldnamesList.Clear()
                ' CUSTOMER_ID is added before the conversion, so it always ends up as
                ' HEX_CUSTOMER_ID and this list is never empty when the loop runs.
                If Not Used_OrderCustomer_FeldnamenListe.Contains("CUSTOMER_ID") Then
                    Used_OrderCustomer_FeldnamenListe.Add("CUSTOMER_ID")
                End If

                If Used_OrderCustomer_FeldnamenListe.Count > 0 Then
                    For Each Feldname As String In UUIDFeldlisteNachzuprüfen
                        If Used_OrderCustomer_FeldnamenListe.Contains(Feldname) Then
                            Used_OrderCustomer_FeldnamenListe.Remove(Feldname)
                            If Not Used_OrderCustomer_FeldnamenListe.Contains("HEX_" & Feldname) Then
                                Used_OrderCustomer_FeldnamenListe.Add("HEX_" & Feldname)
                            End If
                        End If
                    Next
                End If

#End Region

#Region "Bestellungsdaten_Lieferadresse"
                ' The delivery, billing and shipping address lists get the same swap but no forced
                ' columns.
                If Used_OrderDelivery_FeldnamenListe.Count > 0 Then
                    For Each Feldname As String In UUIDFeldlisteNachzuprüfen
                        If Used_OrderDelivery_FeldnamenListe.Contains(Feldname) Then
                            Used_OrderDelivery_FeldnamenListe.Remove(Feldname)
                            If Not Used_OrderDelivery_FeldnamenListe.Contains("HEX_" & Feldname) Then
                                Used_OrderDelivery_FeldnamenListe.Add("HEX_" & Feldname)
                            End If
                        End If
                    Next
                End If
#End Region

#Region "Bestellungsdaten_Rechnungsadresse"
                If Used_OrderBillingAddress_FeldnamenListe.Count > 0 Then
                    For Each Feldname As String In UUIDFeldlisteNachzuprüfen
                        If Used_OrderBillingAddress_FeldnamenListe.Contains(Feldname) Then
                            Used_OrderBillingAddress_FeldnamenListe.Remove(Feldname)
                            If Not Used_OrderBillingAddress_FeldnamenListe.Contains("HEX_" & Feldname) Then
                                Used_OrderBillingAddress_FeldnamenListe.Add("HEX_" & Feldname)
                            End If
                        End If
                    Next
                End If
#End Region

#Region "Bestellungsdaten_Versandadresse"
                If Used_OrderShippingAddress_FeldnamenListe.Count > 0 Then
                    For Each Feldname As String In UUIDFeldlisteNachzuprüfen
                        If Used_OrderShippingAddress_FeldnamenListe.Contains(Feldname) Then
                            Used_OrderShippingAddress_FeldnamenListe.Remove(Feldname)
                            If Not Used_OrderShippingAddress_FeldnamenListe.Contains("HEX_" & Feldname) Then
                                Used_OrderShippingAddress_FeldnamenListe.Add("HEX_" & Feldname)
                            End If
                        End If
                    Next
                End If
#End Region

#Region "Bestellungsdaten_Zahlung"
                ' Transaction columns are converted here. UPDATED_AT is appended to this list
                ' later, after the line-item section.
                If Used_OrderTransaction_FeldnamenListe.Count > 0 Then
                    For Each Feldname As String In UUIDFeldlisteNachzuprüfen
                        If Used_OrderTransaction_FeldnamenListe.Contains(Feldname) Then
                            Used_OrderTransaction_FeldnamenListe.Remove(Feldname)
                            If Not Used_OrderTransaction_FeldnamenListe.Contains("HEX_" & Feldname) Then
                                Used_OrderTransaction_FeldnamenListe.Add("HEX_" & Feldname)
                            End If
                        End If
                    Next
                End If
#End Region
#End Region

#Region "Lieferdaten"
                UsedFieldnamesList.Clear()
                ' Line-item data is split into order, line-item, product and transaction lists.
                ' "order_" is tested first, and "orderlineitem_" is not caught by it because its
                ' sixth character is not an underscore.
                UsedFieldnamesList = GetAllUsedIdentifiers("ORDERLINEITEM") 'ID ist immer dabei
                Used_VPOOrderLineItem_Feldnamenliste.Clear()
                Used_VPOOrder_FeldnamenListe.Clear()
                Used_VPOProduct_Feldnamenliste.Clear()
                Used_VPOOrderTransaction_Feldnamenliste.Clear()
                ' Start positions: order_ at 7, orderlineitem_ at 15, product_ at 9,
                ' ordertransaction_ at 18.
                For Each Feldname As String In UsedFieldnamesList
                    'Order bearbeiten:
                    If Feldname.ToLower.StartsWith("order_") Then
                        If Not Used_VPOOrder_FeldnamenListe.Contains(Mid(Feldname, 7)) Then
                            Used_VPOOrder_FeldnamenListe.Add(Mid(Feldname, 7))
                        End If
                        Continue For
                    ElseIf Feldname.ToLower.StartsWith("orderlineitem_") Then
                        If Not Used_VPOOrderLineItem_Feldnamenliste.Contains(Mid(Feldname, 15)) Then
                            Used_VPOOrderLineItem_Feldnamenliste.Add(Mid(Feldname, 15))
                        End If
                        Continue For
                    ElseIf Feldname.ToLower.StartsWith("product_") Then 'Wird für Dienstleistungen gebraucht, um den übergeordneten Artikel zu finden 6.1.1
                        If Not Used_VPOProduct_Feldnamenliste.Contains(Mid(Feldname, 9)) Then
                            Used_VPOProduct_Feldnamenliste.Add(Mid(Feldname, 9))
                        End If
                        Continue For
                    ElseIf Feldname.ToLower.StartsWith("ordertransaction_") Then
                        If Not Used_VPOOrderTransaction_Feldnamenliste.Contains(Mid(Feldname, 18)) Then
                            Used_VPOOrderTransaction_Feldnamenliste.Add(Mid(Feldname, 18))
                        End If
                        Continue For
                    End If
                Next
                ' The shared name list is emptied again once all four line-item lists are filled.
                UsedFieldnamesList.Clear()

                ' ORDER_NUMBER and the line item's PAYLOAD are always fetched for this data set.
                ' Both are added before the conversion, but neither is in the UUID list.
                If Not Used_VPOOrder_FeldnamenListe.Contains("ORDER_NUMBER") Then
                    Used_VPOOrder_FeldnamenListe.Add("ORDER_NUMBER")
                End If

                If Not Used_VPOOrderLineItem_Feldnamenliste.Contains("PAYLOAD") Then
                    Used_VPOOrderLineItem_Feldnamenliste.Add("PAYLOAD")
                End If

                'Abgleich nur positiv für die, die in den UUIDFeldlisteNachzuprüfen enthalten sind
                If Used_VPOOrder_FeldnamenListe.Count > 0 Then
                    ' Each of the four line-item lists has its UUID columns swapped to HEX_ names,
                    ' exactly as for customers and orders.
                    For Each Feldname As String In UUIDFeldlisteNachzuprüfen
                        If Used_VPOOrder_FeldnamenListe.Contains(Feldname) Then
                            Used_VPOOrder_FeldnamenListe.Remove(Feldname)
                            If Not Used_VPOOrder_FeldnamenListe.Contains("HEX_" & Feldname) Then
                                Used_VPOOrder_FeldnamenListe.Add("HEX_" & Feldname)
                            End If
                        End If
                    Next
                End If
                If Used_VPOOrderLineItem_Feldnamenliste.Count > 0 Then
                    For Each Feldname As String In UUIDFeldlisteNachzuprüfen
                        If Used_VPOOrderLineItem_Feldnamenliste.Contains(Feldname) Then
                            Used_VPOOrderLineItem_Feldnamenliste.Remove(Feldname)
                            If Not Used_VPOOrderLineItem_Feldnamenliste.Contains("HEX_" & Feldname) Then
                                Used_VPOOrderLineItem_Feldnamenliste.Add("HEX_" & Feldname)
                            End If
                        End If
                    Next
                End If
                'Product Feldnamen auf Hex umstellen
                If Used_VPOProduct_Feldnamenliste.Count > 0 Then
                    For Each Feldname As String In UUIDFeldlisteNachzuprüfen
                        If Used_VPOProduct_Feldnamenliste.Contains(Feldname) Then
                            Used_VPOProduct_Feldnamenliste.Remove(Feldname)
                            If Not Used_VPOProduct_Feldnamenliste.Contains("HEX_" & Feldname) Then
                                Used_VPOProduct_Feldnamenliste.Add("HEX_" & Feldname)
                            End If
                        End If
                    Next
                End If

                If Used_VPOOrderTransaction_Feldnamenliste.Count > 0 Then
                    For Each Feldname As String In UUIDFeldlisteNachzuprüfen
                        If Used_VPOOrderTransaction_Feldnamenliste.Contains(Feldname) Then
                            Used_VPOOrderTransaction_Feldnamenliste.Remove(Feldname)
                            If Not Used_VPOOrderTransaction_Feldnamenliste.Contains("HEX_" & Feldname) Then
                                Used_VPOOrderTransaction_Feldnamenliste.Add("HEX_" & Feldname)
                            End If
                        End If
                    Next
                End If

                ' UPDATED_AT is added to both transaction lists after their conversion. It is not
                ' a UUID column, so this order of steps does not affect it.
                If Not Used_VPOOrderTransaction_Feldnamenliste.Contains("UPDATED_AT") Then
                    Used_VPOOrderTransaction_Feldnamenliste.Add("UPDATED_AT")
                End If
                If Not Used_OrderTransaction_FeldnamenListe.Contains("UPDATED_AT") Then
                    Used_OrderTransaction_FeldnamenListe.Add("UPDATED_AT")
                End If

#End Region

                '-----------------------
                'Durchzuführende Abgleichschritte deaktivieren/aktivieren ----------------------------------
                '-----------------------
                If DBSyncCheck() = True Then
                    ' Pink when DBSyncCheck returns True and green otherwise, the same colour
                    ' scheme as the media button.
                    CmdDBSync.BackColor = Color.LightPink
                Else
                    CmdDBSync.BackColor = Color.LightGreen
                End If

                ' The start parameter is compared case-sensitively with "dbsync". On a match both
                ' timer automatics are switched off and disabled, and PerformClick runs the sync
                ' button's Click handler at once, before this method goes on.
                If MdlLoginAllgemein.ProgrammStartParameter = "dbsync" Then
                    ChkZeitautomatikUpload.Checked = False 'Zeitgesteuerte Automatik Upload
                    ChkZeitautomatikUpload.Text = "Abgleichintervall 0 Min hinterlegt - Automatik nicht möglich!"
                    ChkZeitautomatikUpload.Enabled = False
                    ChkZeitautomatikDownload.Checked = False 'Zeitgesteuerte Automatik Download
                    ChkZeitautomatikDownload.Text = "Abgleichintervall 0 Min hinterlegt - Automatik nicht möglich!"
                    ChkZeitautomatikDownload.Enabled = False

                    CmdDBSync.PerformClick()
                Else

#Region "Verarbeitung auf den Einstellungen von Upload und Download"
                    ' The interval is read as a double and turned into an integer, with 0 when it
                    ' is missing. Zero disables the upload automatic; any other value enables and
                    ' ticks it, e.g. 15 turns it on.
                    Intervallupload = IntegerNotDBNull(FBGetProgrammParameter("INTERVALLUPLOAD", FBProgramParameterType.DOUBLE, "APPPARAMETER"), 0)
                    If Intervallupload = 0 Then
                        ChkZeitautomatikUpload.Text = "Abgleichintervall 0 Min hinterlegt - Automatik nicht möglich!"
                        ChkZeitautomatikUpload.Enabled = False
                    Else
                        ChkZeitautomatikUpload.Enabled = True
                        ChkZeitautomatikUpload.Checked = True 'Zeitgesteuerte Automatik Upload
                    End If

                    ' The same rule applies to downloads: 0 keeps the automatic off, and any other
                    ' interval switches it on.
                    IntervallDownload = IntegerNotDBNull(FBGetProgrammParameter("INTERVALLDOWNLOAD", FBProgramParameterType.DOUBLE, "APPPARAMETER"), 0)
                    If IntervallDownload = 0 Then
                        ChkZeitautomatikDownload.Text = "Abgleichintervall 0 Min hinterlegt - Automatik nicht möglich!"
                        ChkZeitautomatikDownload.Enabled = False
                    Else
                        ChkZeitautomatikDownload.Enabled = True
                        ChkZeitautomatikDownload.Checked = True 'Zeitgesteuerte Automatik Download
                    End If
#End Region

                End If

                ' Set on both the dbsync and the interval path. A missing parameter leaves media
                ' processing unticked.
                ChkMediaabarbeiten.Checked = BooleanNotDBnull(FBGetProgrammParameter("MEDIAABARBEITEN", FBProgramParameterType.BOOLEAN, "APPPARAMETER"), False)

                '---------------------- Hier prüfen, ob die Lizenz den Modul bereitstellt und die notwendige DB-Tabelle vorhanden ist:
                'Bei Kundenindividuellem Preis:
                If CSProgrammLizenz.ModulKundenspezifischePreise = True Then
                    ' A licensed module is only kept when its shop table exists. Otherwise the
                    ' licence flag is set to False, the problem is logged, and a red entry is
                    ' shown in the article status grid.
                    If MySQLExistsTable("vio_customer_price") = False Then
                        Protokoll.WriteErrorEntry("Die Lizenz für kundenindividuelle Preise wurde gefunden - die notwendige Datenbanktabelle: vio_customer_price aber nicht. Lizenz wird deaktiviert.")
                        CSProgrammLizenz.ModulKundenspezifischePreise = False
                        Abgleich_DGVStatus_Eintragen_Ohne_Datatable(DGVStatustabelle.ARTIKEL, "Lizenz: kundenindividuelle Preise deaktiviert - Zieltabelle nicht gefunden", Meldungsfarbe.rot)
                    End If
                End If
                'Bei B2B Vorgang:
                If CSProgrammLizenz.ModulB2BVorgang = True Then
                    ' The same rule applies to the B2B module and its b2b_debtor_contact table.
                    If MySQLExistsTable("b2b_debtor_contact") = False Then
                        Protokoll.WriteErrorEntry("Die Lizenz für B2B Vorgang wurde gefunden - die notwendige Datenbanktabelle: b2b_debtor_contact aber nicht. Lizenz wird deaktiviert.")
                        CSProgrammLizenz.ModulB2BVorgang = False
                        Abgleich_DGVStatus_Eintragen_Ohne_Datatable(DGVStatustabelle.ARTIKEL, "Lizenz: B2B Vorgang deaktiviert - Zieltabelle nicht gefunden", Meldungsfarbe.rot)
                    End If
                End If
            End If 'Keine Meldung aus der BP-Felder-Prüfung
        End If 'Falls MySQL keine Verbindung herzustellen war

        ' Reached from every branch, including the failed MySQL check and the failed field check.
        Cursor.Current = Cursors.Default
        ' The menu bar is shown only after the preparation has run to this point, whichever branch
        ' was taken.
        Menueleiste.Visible = True
    End Sub
#End Region
End Class
