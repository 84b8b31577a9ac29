' Holds program-wide constants and shared state for the sync program: version numbers, media
' folder paths, integer codes grouped by the prefixes FBDataAdapter and MySQLDataAdapter, and
' public fields for languages, lookup tables, field-name sets, form references and status flags.
' Because this is a Module, every member is shared and lives for the whole run, so a write from
' any caller changes the value for all other readers. Almost every collection is created here as
' an empty instance when the module initializes, so other code only fills, reads and clears them.
' ShopSprachenIDListe and the form and connection fields start as Nothing and must be assigned
' before use. Structures and an enum near the end define the shapes of price, live-shopping and
' settings-form values.
Imports FirebirdSql.Data.FirebirdClient
Imports System.Data

Module MdlGlobal6

#Region "Version, Präfix und Datenvorhaltetage"

#If FLEX6 Then
    ''' <summary>
    ''' Both branches of the FLEX6 condition define the same pair, so the build symbol does not
    ''' change the numbers. The short form is the long form with its last three digits dropped
    ''' (6064001 \ 1000 = 6064), so edit the two together to keep them consistent.
    ''' </summary>
    Public Const InterneProgrammVersionNummerLang As Integer = 6064001
    Public Const InterneProgrammVersionNummerKurz As Integer = 6064
#Else
    Public Const InterneProgrammVersionNummerLang As Integer = 6064001
    Public Const InterneProgrammVersionNummerKurz As Integer = 6064
#End If

    Public Const SC6Tabelle_in_MySQLDB_Version As Integer = 4
    Public Const Sw6MindestVersion As Integer = 6320
    Public Const ProgrammPräfix As String = "SC6:"
    ''' <summary>
    ''' String concatenation of constants is folded at compile time. The Cat, Image and Hst folders
    ''' all resolve to "media/image", and only the PDF folder differs ("media/pdf"). The forward
    ''' slash is fixed and does not depend on the local path separator.
    ''' </summary>
    Public Const SWMediaCatFolder As String = "media" + "/" + "image"
    Public Const SWMediaImageFolder As String = "media" + "/" + "image"
    Public Const SWMediaPDFFolder As String = "media" + "/" + "pdf"

    Public Const SWMediaHstFolder As String = "media" + "/" + "image"

#End Region

#Region "Globale Variablen und andere Konstanten"

#Region "Mandant"

    ''' <summary>
    ''' A String field with no initializer, so it holds Nothing until code assigns a mandant;
    ''' readers must allow for that.
    ''' </summary>
    Public BPAktuellerMandant As String

#End Region

#Region "Kennzeichnung der Ausführlichkeit des Abgleichs, die die Benutzerfragen beinflussen"

    ''' <summary>
    ''' These are plain Integer constants, not an Enum, so any Integer is accepted where a code is
    ''' expected and nothing stops a code from the wrong group being passed. This group uses 10 to
    ''' 29, and the MySQLDataAdapter group below reuses 10 to 51. A value therefore only has meaning
    ''' together with the adapter family it was taken from.
    ''' </summary>
    Public Const FBDataAdapter_BPParameter As Integer = 10
    Public Const FBDataAdapter_BPFelder As Integer = 11
    Public Const FBDataAdapter_MEDIAQUEUEUPLOAD As Integer = 12

    Public Const FBDataAdapter_FELDZUWEISUNGEN_Sprache As Integer = 13
    Public Const FBDataAdapter_FELDZUWEISUNGEN_CATEGORY As Integer = 14

    Public Const FBDataAdapter_FELDZUWEISUNGEN_CATEGORYTranslation As Integer = 14

    Public Const FBDataAdapter_MEDIAQueueanzeige As Integer = 15

    Public Const FBDataAdapter_Feldzuweisungen_UPLOAD As Integer = 16
    Public Const FBDataAdapter_FELDZUWEISUNGEN_MANUFACTURER As Integer = 17

    Public Const FBDataAdapter_FELDZUWEISUNGEN_MANUFACTURERTranslation As Integer = 18

    Public Const FBDataAdapter_FELDZUWEISUNGEN_product As Integer = 19

    Public Const FBDataAdapter_FELDZUWEISUNGEN_productTranslation As Integer = 20

    Public Const FBDataAdapter_Feldzuweisungen_Adresse As Integer = 21

    Public Const FBDataAdapter_Feldzuweisungen_Anschrift As Integer = 22

    Public Const FBDataAdapter_Feldzuweisungen_Ansprechpartner As Integer = 23

    Public Const FBDataAdapter_Feldzuweisungen_VPO As Integer = 24

    Public Const FBDataAdapter_CUSTOMER_DUBLETTE As Integer = 25
    Public Const FBDataAdapter_Wartetabelle As Integer = 26
    Public Const FBDataAdatper_Preisregeln As Integer = 27
    Public Const FBDataAdapter_Vorgangstatus As Integer = 28

    Public Const FBDataAdapter_FTPQUEUEUPLOAD As Integer = 29

#End Region
#Region "Kennzeichnung des Umfangs des Abgleichs über MySQLdataapater"
    ''' <summary>
    ''' This MySQLDataAdapter block runs without gaps from 10 to 51. A new code appended here would
    ''' take 52, which does not clash with the next MySQL block starting at 300.
    ''' </summary>
    Public Const MySQLDataAdapter_UserAccessKey As Integer = 10
    Public Const MySQLDataAdapter_Language As Integer = 11
    Public Const MySQLDataAdapter_Cmspageid As Integer = 12
    Public Const MySQLDataAdapter_Product As Integer = 13
    Public Const MySQLdataAdapter_Category As Integer = 14
    Public Const MySQLDataAdapter_Mediafolder As Integer = 15
    Public Const MySQLDataAdapter_Custom As Integer = 16

    Public Const MySQLDataAdapter_Tax As Integer = 17
    Public Const MySQLDataAdapter_Currency As Integer = 18
    Public Const MySQLDataAdapter_ProductCategory As Integer = 19
    Public Const MySQLDataAdapter_Saleschannel As Integer = 20
    Public Const MySQLDataAdapter_Productvisibility As Integer = 21
    Public Const MySQLDataAdapter_Swlimit As Integer = 22
    Public Const MySQLDataAdapter_Customer As Integer = 23
    Public Const MySQLDataAdapter_Customergroup As Integer = 24

    Public Const MySQLDataAdapter_Country As Integer = 25
    Public Const MySQLDataAdapter_SWNeueadresse As Integer = 26
    Public Const MySQLDataAdapter_Payamentmethod As Integer = 27
    Public Const MySQLDataAdapter_Shippingmethod As Integer = 28
    Public Const MySQLDataAdapter_Orderlineitem As Integer = 29
    Public Const MySQLDataAdapter_Order As Integer = 30
    Public Const MySQLDataAdapter_CS_SC6 As Integer = 31
    Public Const MySQLDataAdapter_Orderstate As Integer = 32


    Public Const MySQLDataAdapter_Sonderartnr As Integer = 33
    Public Const MySQLDataAdapter_Unit As Integer = 34
    Public Const MySQLDataAdapter_ProductProperty As Integer = 35
    Public Const MySQLDataAdapter_Rule As Integer = 36
    Public Const MySQLDataAdapter_Deliverytime As Integer = 37
    Public Const MySQLDataAdapter_Product_cross_selling_assigned_products As Integer = 38
    Public Const MySQLDataAdapter_State As Integer = 39

    Public Const MySQLDataAdapter_ProductPriceRule As Integer = 40


    Public Const MySQLDataAdapter_Product_configurator_setting As Integer = 41
    Public Const MySQLDataAdapter_OrderCustomer As Integer = 42
    Public Const MySQLdataAdapter_Category_fullpath As Integer = 43
    Public Const MySQLDataAdapter_ProductManufacturer As Integer = 44
    Public Const MySQLDataAdapter_ProductMedia As Integer = 45
    Public Const MySQLDataAdapter_Salutation As Integer = 46


    Public Const MySQLdataAdapter_Category_Translation As Integer = 47
    Public Const MySQLDataAdapter_NichtZugewieseneEigenschaften As Integer = 48
    Public Const MySQLDataAdapter_vio_customer_price As Integer = 49
    Public Const MysqlDataAdapter_SWNeuepositionen As Integer = 50

    Public Const MysqlDataAdapter_SWNeuepositionen2 As Integer = 51

#End Region

#Region "USTG"
#End Region

#End Region

#Region "Kennzeichnung des Umfangs des Abgleichs über FBDataapader und Artikel"


    ''' <summary>
    ''' The article-related FBDataAdapter codes fill 69 to 79, well above the 10 to 29 block, so
    ''' both sets can be told apart by value within the FB family.
    ''' </summary>
    Public Const FBDataAdapter_FELDZUWEISUNGEN_Einzel As Integer = 69
    Public Const FBDataadapter_sync_n_ArtikelKategorien As Integer = 70
    Public Const FBDataadapter_sync_n_Artikel As Integer = 71
    Public Const FBDataAdapter_Sync_N_IndivPreise As Integer = 72
    Public Const FBDataAdapter_Sync_s_IndivPreise As Integer = 73


    Public Const FBDataAdapter_FELDZUWEISUNGEN_Articles As Integer = 74
    Public Const FBDataAdapter_FELDZUWEISUNGEN_SArticlesSUPPLIER As Integer = 75
    Public Const FBDataAdapter_FELDZUWEISUNGEN_sarticlesprices As Integer = 76
    Public Const FBDataAdapter_FELDZUWEISUNGEN_ArticlesSubshop As Integer = 77
    Public Const FBDataAdapter_FELDZUWEISUNGEN_scategories As Integer = 78
    Public Const FBDataAdapter_SYNC_S_ARTIKEL As Integer = 79
#End Region

#Region "Kennzeichnung des Umfangs des Abgleichs über FBDataapader und Benutzer"
    ''' <summary>
    ''' The user block uses 100, 110 and 111. The USerAddresses code sits one above USer, keeping
    ''' the address variant next to its parent code.
    ''' </summary>
    Public Const FBDataAdapter_FELDZUWEISUNGEN_Gesamt As Integer = 100
    Public Const FBDataAdapter_FELDZUWEISUNGEN_USer As Integer = 110
    Public Const FBDataAdapter_FELDZUWEISUNGEN_USerAddresses As Integer = 111 'für Anschrift Benutzer
#End Region

#Region "Kennzeichnung des Umfangs des Abgleichs über FBDataapader und Vorgang"
    ''' <summary>
    ''' The transaction block mostly steps by 10, from 120 up to 280, and 281 is squeezed in after
    ''' 280. Inserting further codes between existing ones therefore needs an unused number inside a
    ''' gap.
    ''' </summary>
    Public Const FBDataAdapter_FELDZUWEISUNGEN As Integer = 120
    Public Const FBDataADapter_Feldzuweisungen_Anschrift_RE As Integer = 140
    Public Const FBDataADapter_Feldzuweisungen_Anschrift_LI As Integer = 150
    Public Const FBDataADapter_Feldzuweisungen_Ansprechpartner_RE As Integer = 160
    Public Const FBDataADapter_Feldzuweisungen_Ansprechpartner_LI As Integer = 170

    Public Const FBDataADapter_Feldzuweisungen_VORGANG As Integer = 180
    Public Const FBDataADapter_Feldzuweisungen_VORGANGPOSITION As Integer = 190
    Public Const FBDataAdapter_USER_DUBLETTE As Integer = 200

    Public Const fbdataadapter_syncscategories As Integer = 210
    Public Const fbdataadapter_syncnartikelkategorien As Integer = 220

    Public Const FBDataAdapter_ShowTables As Integer = 230
    Public Const FBDataAdapter_Preisgruppe As Integer = 240
    Public Const FBDataAdapter_AblaufBestellstatus As Integer = 260
    Public Const FBDataAdatper_FeldzuweisungIdent As Integer = 270
    Public Const FBDataAdapter_UsedIdentifiers As Integer = 280
    Public Const FBDataAdapter_FELDZUWEISUNGEN_Customer As Integer = 281


#End Region


    Public IDCrypto As String
#Region "Sprach- und Mandantenabgleich"

#Region "Eingestellte Sprachen"
    ''' <summary>
    ''' HauptspracheID and ShopSpracheID are separate strings, so the main language and the
    ''' currently handled shop language can differ. Both start as Nothing.
    ''' </summary>
    Public HauptspracheID As String
    ''' <summary>
    ''' Unlike the other collections in this module, this list is declared without New. It stays
    ''' Nothing until assigned, and calling Add or iterating it before then raises a
    ''' NullReferenceException.
    ''' </summary>
    Public ShopSprachenIDListe As List(Of String)

    Public ShopSpracheID As String
#End Region

#End Region

#Region "Variablen"


    ''' <summary>
    ''' The second MySQL block starts at 300 and mostly steps by 10. Related codes are slotted
    ''' between the tens (451, 461, 541 to 543, 661 to 665), so the tens leave room for variants.
    ''' </summary>
    Public Const MySQLDataAdapter_AlleFelder As Integer = 300
    Public Const mysqlDataAdapter_scoretax As Integer = 310
    Public Const mysqlDataAdapter_scorepricegroup As Integer = 320
    Public Const mysqlDataAdapter_scoreshops As Integer = 330
    Public Const mysqlDataAdapter_scoreunits As Integer = 340
    Public Const MysqldataAdapter_Relationen As Integer = 350
    Public Const mysqldataAdapter_scorecustomergroups As Integer = 360

    Public Const mysqldataadapter_scategories As Integer = 370
    Public Const MysqlDataadapter_SCOREMULTILANGUAGE As Integer = 380

    Public Const MysqlDataAdapter_ShowTables As Integer = 390
    Public Const MYSQLDataAdapter_Zubehör As Integer = 400
    Public Const MysqlDataadapter_SMEDIA As Integer = 410
    Public Const MYSQLDataAdapter_Similar As Integer = 420
    Public Const MySQLDataAdapter_Dubletten As Integer = 430
    Public Const MysqldataAdapter_VARIANTEN As Integer = 440
    Public Const MysqldataAdapter_sarticles As Integer = 450
    Public Const MysqlDataAdapter_SARTICLESFAIL As Integer = 451
    Public Const MysqldataAdapter_sarticlesdetails As Integer = 460
    Public Const MysqldataAdapter_sarticlesattributes As Integer = 461
    Public Const mysqldataadapter_scorestates As Integer = 470
    Public Const mysqlDataAdapter_KORREKTUR As Integer = 480
    Public Const MysqlDataAdapter_Statistik As Integer = 490
    Public Const MysqlDataAdapter_Sprache As Integer = 500

    Public Const MysqlDataadapter_S_MEDIA_ALBUM_SETTING As Integer = 510

    Public Const MysqlDataadapter_S_MEDIA As Integer = 520

    Public Const MysqlDataadapter_scorecountries As Integer = 530
    Public Const mysqlDataAdapter_spremiumdispatch As Integer = 540
    Public Const mysqldataAdapter_scorepaymentmeans As Integer = 541
    Public Const mysqldataadatper_sarticlesimg As Integer = 542

    Public Const MySQLDataAdapter_sattributeconfiguration As Integer = 543
    Public Const MysqlDataAdapter_SWNeubestellung As Integer = 550
    Public Const MysqlDataAdapter_SWNeubestellungpos As Integer = 560
    Public Const MysqlDataAdapter_SWSONDERARTNR As Integer = 570
    Public Const MysqlDataAdapter_suser As Integer = 580
    Public Const MysqlDataAdapter_swuser_limited As Integer = 590
    Public Const MysqlDataAdapter_sworder_limited As Integer = 600
    Public Const MysqlDataAdapter_sorder As Integer = 610
    Public Const MysqlDataAdapter_sorderdetails As Integer = 620
    Public Const MysqlDataAdapter_sorderdetails_limited As Integer = 630
    Public Const MysqlDataAdapter_Versandstatus As Integer = 640
    Public Const MysqlDataAdapter_Bezahlstatus As Integer = 650
    Public Const MysqlDataAdapter_Shopartikel As Integer = 660
    Public Const mysqladapter_suserdebit As Integer = 661
    Public Const mysqldataadapter_gebucht As Integer = 662
    Public Const MySQLDataAdapter_SCSWFlex As Integer = 663
    Public Const Mysqldataadapter_ARTNRLTZAEND As Integer = 664

    Public Const MysqlDataAdapter_sorderstatus As Integer = 665

    ''' <summary>
    ''' Integer fields with no initializer, so both start at 0 until configuration code assigns
    ''' them.
    ''' </summary>
    Public IntervallBestellungAbgleich As Integer
    Public IntervallArtikelAbgleich As Integer


#Region "True-Konstante Variablen"

    ''' <summary>
    ''' Starts False, so any code that checks this flag treats the program as unlicensed until
    ''' something sets it True.
    ''' </summary>
    Public Lizenz As Boolean = False

#Region "->Globale Hashtable"


#End Region

#Region "Aktions-Tabellen"

#End Region

#End Region

#End Region

#Region "HashTable"
    ''' <summary>
    ''' Hashtable is untyped, so keys and values come back as Object and must be cast. Reading a
    ''' missing key returns Nothing rather than throwing. Assigning through the indexer overwrites
    ''' an existing entry, while Add throws on a duplicate key.
    ''' </summary>
    Public FeldzuweisungenHash As New Hashtable
    Public Eigenschaft_Eigenschaftwert_Sprache_GroupOptionID_Hash As New Hashtable
    Public Eigenschaft_Sprache_ID_Hash As New Hashtable

#End Region

    ''' <summary>
    ''' List(Of String) keeps duplicates and Contains scans the whole list. With many price-rule IDs
    ''' a lookup costs one comparison per stored entry.
    ''' </summary>
    Public Preisregel_Nicht_Einlesen_ID_List As New List(Of String)
    Public Preisregel_soll_niemals_übernommen_werden_ID_List As New List(Of String)
    ''' <summary>
    ''' A Structure is a value type. Assigning it or reading it from a list yields a copy, so
    ''' changing the copy's fields does not change the stored element. The date is held as a String,
    ''' so comparisons depend on the text format the filling code uses.
    ''' </summary>
    Public Structure BP_SW_Tabellenvergleich_sync_struct
        Public BPTabellenname As String
        Public SWTabellenname As String
        Public BPFeldname As String
        Public SWFeldname As String
        Public Prüfdatum_String As String
    End Structure


    ''' <summary>
    ''' Starts False, and the flag is shared by every caller of this module.
    ''' </summary>
    Public BGWMessagebox_Is_Visible As Boolean = False

    ''' <summary>
    ''' Each table is named after a pair such as an SW order id and a BP document number. Which side
    ''' is the key and which the value is set by the code that fills them, and it must be the same
    ''' on every read.
    ''' </summary>
    Public HashSWCustomerGroupID As New Hashtable
    Public HashSWFilterID As New Hashtable
    Public HashSWFilterOptionID As New Hashtable
    Public HashSWFilterValueID As New Hashtable
    Public HashSWCustomergroup_VKPreisgruppe As New Hashtable
    ''' <summary>
    ''' List(Of Long) accepts the same number more than once, so callers that need uniqueness have
    ''' to check Contains before adding.
    ''' </summary>
    Public Manuell_ausgebuchte_Vorgänge_Liste As New List(Of Long)
    Public HashSWorderidBPBelegNr As New Hashtable
    Public HashSWCustomeridBPAspID As New Hashtable
    Public HashSWCustomerAddressidBPAnsID As New Hashtable

    ''' <summary>
    ''' HashSet.Add returns False when the ID is already present, so each ID is stored once. A check
    ''' guarded by these sets runs once per ID until the set is cleared.
    ''' </summary>
    Public TaxIDBereitsGeprüftList As New HashSet(Of String)
    Public CategoryBereitsGeprüftList As New HashSet(Of String)
    Public VisibilityBereitsGeprüftList As New HashSet(Of String)
    Public ProductIDBereitsGeprüftList As New HashSet(Of String)


    ''' <summary>
    ''' Form references start as Nothing and are only valid after the code that opens the windows
    ''' assigns them.
    ''' </summary>
    Public AnzeigeFormular As Form
    Public Einstform As Form
    ''' <summary>
    ''' Without an initializer this enum field holds 0, which is NICHT_BENANNT, the first member.
    ''' </summary>
    Public EinstFormName As EinstFormluarAufrufName
    Public Assistentformular As String = ""
    Public frmFeldlupe As FrmFeldlupe
    Public frmPasswordInputBox As FrmPasswordInputBox
    ''' <summary>
    ''' Starts False, and it is shared by all callers of this module.
    ''' </summary>
    Public MySQL_CheckTableState_InBearbeitung As Boolean

    ''' <summary>
    ''' Long fields default to 0 until assigned.
    ''' </summary>
    Public BPParameter_ID As Long
    Public BPParameter2_ID As Long

    Public Const Lizenzschlüssel_Individuell As String = ""

    ''' <summary>
    ''' Explicitly Nothing. Opening, closing and disposing this shared connection is left to the
    ''' code that assigns it.
    ''' </summary>
    Public FBDataBaseConnection_for_Reorg As FbConnection = Nothing

    ''' <summary>
    ''' Members take consecutive values from 0 in declaration order. Inserting a member shifts the
    ''' numbers of every later one, so anything that stores these as integers would then read back a
    ''' different member.
    ''' </summary>
    Public Enum EinstFormluarAufrufName
        NICHT_BENANNT

        ADRESSEDOWNLOAD
        ADRESSEUPLOAD

        ARTIKELALLGEMEIN
        ARTIKELUPLOAD
        ARTIKELUPLOADSPRACHE
        ARTIKELSTAFFELPREISE
        ARTIKELZUBEHÖR
        ARTIKELKATEGORIENALLGEMEIN
        ARTIKELKATEGORIENUPLOAD
        ARTIKELKATEGORIENUPLOADSPRACHE

        HERSTELLERALLGEMEIN
        HERSTELLERUPLOAD
        HERSTELLERUPLOADSPRACHE
        VORGANGALLGEMEIN
        VORGANGDOKUPLOAD
        VORGANGDOWNLOAD
        VORGANGPOSITIONDOWNLOAD
        VORGANGSTATUS
        POSKORREKTUR
        SONDERARTNRKORREKTUR


        WARTETABELLE_ZUBEHÖR
        WARTETABELLE_VARIANTEN

    End Enum

    ''' <summary>
    ''' Both sync statuses start at AUS until the sync code changes them.
    ''' </summary>
    Public Status_Artikelabgleich As mdlLL_Felder.Abgleich_Status = mdlLL_Felder.Abgleich_Status.AUS
    Public Status_BestellungAbgleich As mdlLL_Felder.Abgleich_Status = mdlLL_Felder.Abgleich_Status.AUS

#Region "Live-Shopping"
    ''' <summary>
    ''' All fields start at their defaults: 0 for numbers, Nothing for strings and DateTime.MinValue
    ''' for the two dates. The times of day are separate strings from the DateTime fields, so
    ''' combining them is up to the code that reads the structure.
    ''' </summary>
    Public Structure LiveShoppingParameter
        Public SWArticleID As Long
        Public SWArticleDetailID As Long
        Public BPArtNr As String
        Public Groupkey As String 'die Groupkey weird eigentlich nicht bender aber ich doch im Zuge des Livshooping wichtig
        Public CustomerGroupID As Long
        Public Sonderpreis As Double
        Public Standardpreis As Double
        Public Mindestpreis As Double
        Public sDateVon As DateTime
        Public sdatebis As DateTime
        Public Lagerbestand As Double
        Public ArtikelLiveMenge As Integer
        Public Uhrzeit_von As String
        Public Uhrzeit_bis As String
        Public ARTIKEL_LIVE_FRONTPAGEDISPLAY As Integer '0=Anzeige auf Artikelseite nein, 1=ja
        Public ARTIKEL_LIVE_CATEGORIESDISPLAY As Integer '0=Anzeige auf Artikelseite nein, 1=ja
        Public SWSubshopID As Integer
    End Structure

#End Region
    ''' <summary>
    ''' Each price is held as a net and gross Double pair with its own Verknüpft Boolean, for the
    ''' standard, Streichpreis, lowest 30-day price and EK values. A new instance has every price at
    ''' 0, every flag False and Währung as Nothing.
    ''' </summary>
    Public Structure StandardpreisStruktur
        Public Preisnetto As Double
        Public Preisbrutto As Double
        Public Währung As String
        Public Verknüpft As Boolean
        Public Streichpreisnetto As Double
        Public Streichpreisbrutto As Double
        Public StreichpreisVerknüpft As Boolean
        Public Guenstigster30TagePreisnetto As Double
        Public Guenstigster30TagePreisBrutto As Double
        Public Guenstigster30TagePreisVerknüpft As Boolean
        Public EKnetto As Double
        Public EKbrutto As Double
        Public EKVerknüpft As Boolean
    End Structure

#Region "Sleeptimer Counter"

    ''' <summary>
    ''' Both counters start at 0 and are shared, so any code that advances or resets them affects
    ''' every reader.
    ''' </summary>
    Public AutomaticShutDownCounter As Integer = 0
    Public AutoCloseMessageBoxTime As Integer = 0

#End Region

#Region "Globale BGW-Variable"

    ''' <summary>
    ''' There is one status field per task, and every one starts at AUS, so status checks see all of
    ''' them as off until set.
    ''' </summary>
    Public BGWUP_Artikel_Status As mdlAllgemein.BGW_Status = mdlAllgemein.BGW_Status.AUS
    Public BGWUP_ArtikelKategorien_Status As mdlAllgemein.BGW_Status = mdlAllgemein.BGW_Status.AUS
    Public BGWUP_IndivPreise_Status As mdlAllgemein.BGW_Status = mdlAllgemein.BGW_Status.AUS

    Public BGWReorg_Status As mdlAllgemein.BGW_Status = mdlAllgemein.BGW_Status.AUS
    Public BGWUP_LagerundUmsatz_Status As mdlAllgemein.BGW_Status = mdlAllgemein.BGW_Status.AUS
    Public BGWUP_Adresse_Status As mdlAllgemein.BGW_Status = mdlAllgemein.BGW_Status.AUS
    Public BGWUP_Thumbnail_Status As mdlAllgemein.BGW_Status = mdlAllgemein.BGW_Status.AUS
    Public BGWUP_Mediafolder_Status As mdlAllgemein.BGW_Status = mdlAllgemein.BGW_Status.AUS
    Public BGWDown_Adresse_Status As mdlAllgemein.BGW_Status = mdlAllgemein.BGW_Status.AUS
    Public BGWDown_VPO_Status As mdlAllgemein.BGW_Status = mdlAllgemein.BGW_Status.AUS
    Public BGWStatusUpload_Status As mdlAllgemein.BGW_Status = mdlAllgemein.BGW_Status.AUS
    Public BGWUP_DokUpload_Status As mdlAllgemein.BGW_Status = mdlAllgemein.BGW_Status.AUS



#End Region

#Region "Felder in der s_order-Tabelle"

    ''' <summary>
    ''' These HashSets reject duplicate names and answer Contains in constant time. The Used_ lists
    ''' that follow keep insertion order and allow repeats, so the two kinds are not interchangeable
    ''' when order or uniqueness matters.
    ''' </summary>
    Public Customer_FeldnamenListe As New HashSet(Of String)
    Public CustomerAddress_FeldnamenListe As New HashSet(Of String)
    Public Customergroup_FeldnamenListe As New HashSet(Of String)
    Public CustomergroupTranslation_FeldnamenListe As New HashSet(Of String)
    Public Order_FeldnamenListe As New HashSet(Of String)
    Public OrderCustomer_FeldnamenListe As New HashSet(Of String)
    Public OrderDelivery_FeldnamenListe As New HashSet(Of String)
    Public OrderBillingAddress_FeldnamenListe As New HashSet(Of String)
    Public OrderShippingAddress_FeldnamenListe As New HashSet(Of String)
    Public OrderTransaction_FeldnamenListe As New HashSet(Of String)
    Public OrderLineItem_Feldnamenliste As New HashSet(Of String)
    Public Product_Feldnamenliste As New HashSet(Of String)
    Public B2BDEBTORCONTACT_Feldnamenliste As New HashSet(Of String)

    ''' <summary>
    ''' These are ordered lists, so names come out in the order they were added. The same field can
    ''' appear twice if a caller adds it twice.
    ''' </summary>
    Public Used_Customer_Feldnamenliste As New List(Of String)
    Public Used_CustomerAddress_Feldnamenliste As New List(Of String)
    Public Used_CustomerGroup_Feldnamenliste As New List(Of String)
    Public Used_CustomergroupTranslation_Feldnamenliste As New List(Of String)
    Public Used_Order_FeldnamenListe As New List(Of String)
    Public Used_OrderCustomer_FeldnamenListe As New List(Of String)
    Public Used_OrderDelivery_FeldnamenListe As New List(Of String)
    Public Used_OrderBillingAddress_FeldnamenListe As New List(Of String)
    Public Used_OrderShippingAddress_FeldnamenListe As New List(Of String)
    Public Used_OrderTransaction_FeldnamenListe As New List(Of String)
    Public Used_OrderLineItem_Feldnamenliste As New List(Of String)
    Public Used_Product_Feldnamenliste As New List(Of String)
    Public Used_VPOOrderLineItem_Feldnamenliste As New List(Of String)
    Public Used_VPOOrder_FeldnamenListe As New List(Of String)
    Public Used_VPOProduct_Feldnamenliste As New List(Of String)
    Public Used_VPOOrderTransaction_Feldnamenliste As New List(Of String)
    Public Used_B2BDEBTORCONTACT_Feldnamenliste As New List(Of String)

    ''' <summary>
    ''' A single set shared across all tables, so a name is recorded once no matter how many tables
    ''' contain it.
    ''' </summary>
    Public Das_Shopware_Feld_Ist_Vorhanden As New HashSet(Of String)

    ''' <summary>
    ''' Plain lists for s_ table columns; Contains scans every entry, and duplicates are kept.
    ''' </summary>
    Public S_user_FeldnamenListe As New List(Of String)
    Public s_user_attributes_FeldnamenListe As New List(Of String)
    Public S_user_debit_FeldnamenListe As New List(Of String)
    Public s_user_billingaddress_FeldnamenListe As New List(Of String)
    Public s_user_billingaddress_attributes_FeldnamenListe As New List(Of String)
    Public s_user_shippingaddress_Feldnamenliste As New List(Of String)
    Public s_user_shippingaddress_attributes_Feldnamenliste As New List(Of String)


    Public s_core_countries_Feldnamenliste As New List(Of String)

    Public s_core_payment_data_Feldnamenliste As New List(Of String)

    Public s_user_addresses_Feldnamenliste As New List(Of String)
    Public s_user_addresses_attributes_Feldnamenliste As New List(Of String)
    Public s_articles_sprache_Feldnamenliste As New List(Of String)
    Public S_order_FeldnamenListe As New List(Of String)
    Public S_order_Details_FeldnamenListe As New List(Of String)
    Public S_order_attributes_FeldnamenListe As New List(Of String)
    Public S_order_billingaddress_FeldnamenListe As New List(Of String)
    Public s_order_billingaddress_attributes_feldnamenliste As New List(Of String)
    Public s_order_shippingaddress_feldnamenliste As New List(Of String)
    Public s_order_shippingaddress_attributes_feldnamenliste As New List(Of String)
    Public S_order_Details_attributes_FeldnamenListe As New List(Of String)


#Region "Boolean for Tablefeldabfrage"
    ''' <summary>
    ''' The name list and the exists flag are paired. The flag starts False, so code that reads it
    ''' treats the table as absent until a check sets it True.
    ''' </summary>
    Public s_payment_paypal_plus_payment_instruction_Feldnamenliste As New List(Of String)
    Public s_payment_paypal_plus_payment_instruction_exists As Boolean = False

#End Region

#Region "Boolean for Tablefeldabfrage"
    ''' <summary>
    ''' Same pairing as the block above: the flag starts False until a table check sets it.
    ''' </summary>
    Public s_plugin_paypal_installments_financing_Feldnamenliste As New List(Of String)
    Public s_plugin_paypal_installments_financing_exists As Boolean = False

#End Region

#End Region

#Region "Globale Kundengruppe und Preisgruppe"

    ''' <summary>
    ''' An empty DataSet is created here, so it exists from startup. Tables are added by whichever
    ''' code fills it.
    ''' </summary>
    Public DGVStatusDataset As New DataSet()

#Region "Abbruch"

    ''' <summary>
    ''' Starts at 0. Being an Integer counter rather than a Boolean, it can record more than one
    ''' request.
    ''' </summary>
    Public Abbruch_Angefordert_Counter As Integer = 0

#End Region

#Region "Check ob eine Synchronisation läuft"

    ''' <summary>
    ''' Starts False, and it is shared by every caller that checks or sets whether a sync is
    ''' running.
    ''' </summary>
    Public DBSync_gestartet As Boolean = False

#End Region

    ''' <summary>
    ''' Untyped Hashtable, so category keys and values must be cast when read.
    ''' </summary>
    Public HashKategorieID As New Hashtable



#End Region

#Region "Funktion für licence structure"

#End Region

    ''' <summary>
    ''' Starts at -1, so code reading it before an assignment gets -1 rather than 0.
    ''' </summary>
    Public s_categories_root_id As Long = -1
    ''' <summary>
    ''' Untyped Hashtable; a lookup for an id that was never added returns Nothing.
    ''' </summary>
    Public s_categories_id_description_hash As New Hashtable
End Module
