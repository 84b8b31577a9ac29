Imports System.Reflection
Imports System.Runtime.InteropServices

''' <summary>
''' The program's access to the ERP: BPInitialisieren gets the application object BPapp the way the
''' ERP's COM API is obtained (CreateObject with its ProgId) and signs in; each BP*_Initialisieren
''' opens one table as a dataset variable (once, noted in BPTabelleInitialisiert) and binds the
''' field variables the callers use.
''' </summary>
Public Module mdlBPNext

    ''' <summary>
    ''' Table choices resolved by BPDataset and BPBild_extrahieren. A *BILD choice maps to the same
    ''' dataset as its table, and HERSTELLER maps to the address dataset. ARTIKEL2 and
    ''' ARTIKELKATEGORIEN2 map to their own second datasets.
    ''' </summary>
    Public Enum BPTabellenname_Auswahl
        ABWARTIKELDATEN
        ADRESSEN
        ADRESSEN_BNKVB
        ADRESSEN_UMS
        ANSCHRIFTEN
        ANSCHRIFTEN2
        ANSPRECHPARTNER
        ANSPRECHPARTNER2
        ARTIKEL
        ARTIKEL2
        ARTIKELBILD
        ARTIKELKATEGORIEN
        ARTIKELKATEGORIEN2
        ARTIKELKATEGORIENBILD
        ARTIKELLIEFERANTEN
        ARTIKELSTUECKLISTE
        ARTIKELZUSAETZE
        BENUTZER
        BESTELLEINGANG
        BILDER
        DOKUMENTE
        FREIETABELLE
        GLOBALDATA
        GLOBALDATA_LAE
        HERSTELLER
        HERSTELLERBILD
        KONTAKTE
        KONTAKTEARCHIV
        KONTENPLAN
        LAGER
        LAGER2
        LAGERBESTAND
        MANDANT
        MANDANT_ADRVTL
        MANDANT_ARTAP
        MANDANT_AVKBEZ
        MANDANT_EINH
        MANDANT_FRW
        MANDANT_LAGS
        MANDANT_STS
        MANDANT_UST
        MANDANT_ZAB
        MANDANT_ZAZVK
        OFFENEPOSTEN
        OFFENEPOSTENHISTORY
        SEPAMANDATE
        VERSAND
        VERSANDARCHIV
        VERSANDARTEN
        VORGANG
        VORGANGARCHIV
        VORGANGARTEN
        VORGANGPOSITION
        VORGANGPOSITIONARCHIV
        WARENGRUPPEN
    End Enum

    ''' <summary>Log levels of the ERP access (Protokoll.WriteEntry's level argument).</summary>
    Public Enum BPNiveau
        Minimal = 1
        VerboseDebug = 10
    End Enum

    ''' <summary>What a picture field holds.</summary>
    Public Enum BPBildType
        EMPTY
        BITMAP
        JPEG
        PNG
        GIF
        ICON
        METAFILE
        LINK
        UNKNOWN
    End Enum

    ''' <summary>A selection field SEL&lt;n&gt; of a table: its number, description and type name.</summary>
    Public Structure BPSelFeldStruct
        Public SelNumber As Integer
        Public Fieldinfo As String
        Public Fieldtype As String
    End Structure

    ''' <summary>
    ''' Filled by BPGetKundendaten from the application object.
    ''' </summary>
    Public Structure BPKundendatenStruct
        Public Firmenname As String
    End Structure

    Public BPapp As BpNT.AutoApplication
    ''' <summary>
    ''' Product name used in the messages. After a successful sign-in, BPInitialisieren rebuilds it
    ''' from a fixed prefix plus the program kind, so repeated sign-ins don't stack kinds.
    ''' </summary>
    Public BPProgrammversion As String = "büro+"
    Public BPKundendaten As BPKundendatenStruct
    ''' <summary>
    ''' Kennungen of the opened tables. This list is the guard that makes each *_Initialisieren open
    ''' its table only once. BPAPP_ComObject_loeschen(True) clears it, so the tables reopen against
    ''' a new application object.
    ''' </summary>
    Public BPTabelleInitialisiert As New List(Of String)
    Public BPTabelleInitialisiert_Lower As New List(Of String)
    ''' <summary>
    ''' Cache from "TABELLE.FELD" (upper case) to a type name: Integer, Double, Boolean, DateTime or
    ''' String. BPGetAcquireStringFromHashtable fills it, and BPAPP_ComObject_loeschen leaves it as
    ''' it is.
    ''' </summary>
    Public BPFelderTypHash As New Hashtable
    ''' <summary>
    ''' Maps category Nr to ID. It is rebuilt by BPArtikelKategorien_Initialisieren when
    ''' Hash_Aufbauen is set.
    ''' </summary>
    Public BPArtikelkategorien_Nr_ID_Hash As New Hashtable
    Public BPSelFeld As BPSelFeldStruct
    ''' <summary>
    ''' Maps the field name to BPSelFeldStruct for the SEL fields of Vorgang. It is replaced on
    ''' every BPVorgang_Initialisieren.
    ''' </summary>
    Public BPSelFeldVorgang As New Hashtable
    ''' <summary>
    ''' Defaults for the webshop flag field and its index. BPFelder_Plausibelprüfung reads settings
    ''' of the same names into locals and falls back to WSHOPKZ on its own.
    ''' </summary>
    Public BPArtikel_Webshopkennzeichenfeld As String = "WSHOPKZ"
    Public BPArtikel_WebshopkennzeichenIndexfeld As String = "WSHOPKZ"
    Public BPArtikelKategorie_Fixe_Zuordnung As Boolean = False
    Public BPLager_Stammlagerliste As New List(Of String)
    ''' <summary>
    ''' The price and discount counts are set by BPMandant_AVkBez_Initialisieren.
    ''' </summary>
    Public BPAnzahl_Freigeschalteter_Rabattgruppen As Integer
    Public BPAnzahl_freigeschalteter_Preise As Integer
    Public BPAnzahl_freigeschalteter_Artikelvarianten As Integer
    Public BPAnzahl_freigeschalteter_Artikelwebshopkategorien As Integer
    ''' <summary>
    ''' Shared special object. Each step of BPSonderArtNr_Anlegen60 fetches it again before use.
    ''' </summary>
    Public BPSpecialObjectVorgangAnlegen As BpNT.AutoSpecialVorgang
    Public BPSpecialObjectDoublette As BpNT.AutoSpecialDoublette
    Public BPBetragGrp As BpNT.AutoBetragGrp

    ''' <summary>
    ''' Each dataset is assigned by its *_Initialisieren. The *2 datasets are separate cursors on
    ''' the same tables, so lookups there (BPGetNewAnsNr, BPGetNewAspNr,
    ''' BPArtikelKategorien_GetIDTree) leave the main dataset's current record alone. The AutoField
    ''' variables are bound right after opening and must be bound again whenever their dataset is
    ''' replaced.
    ''' </summary>
    Public BPArtikel As BpNT.AutoDataSet
    Public BPArtikelKategorien As BpNT.AutoDataSet
    Public BPAdressen As BpNT.AutoDataSet
    Public BPAdressen_AdrNr As BpNT.AutoField
    Public BPAdressen_Suchbeg As BpNT.AutoField
    Public BPVorgang As BpNT.AutoDataSet
    Public BPVorgang_BelegNr As BpNT.AutoField
    Public BPMandant_UST As BpNT.AutoDataSet
    Public BPMandant_AVkBez As BpNT.AutoDataSet
    Public BPAbwArtikelDaten As BpNT.AutoDataSet
    Public BPAdressen_BnkVb As BpNT.AutoDataSet
    Public BPAdressen_Ums As BpNT.AutoDataSet
    Public BPAnschriften As BpNT.AutoDataSet
    Public BPAnschriften_AdrNr As BpNT.AutoField
    Public BPAnschriften_AnsNr As BpNT.AutoField
    Public BPAnschriften2 As BpNT.AutoDataSet
    Public BPAnsprechpartner As BpNT.AutoDataSet
    Public BPAnsprechpartner_AdrNr As BpNT.AutoField
    Public BPAnsprechpartner_AnsNr As BpNT.AutoField
    Public BPAnsprechpartner_AspNr As BpNT.AutoField
    Public BPAnsprechpartner2 As BpNT.AutoDataSet
    Public BPArtikel2 As BpNT.AutoDataSet
    Public BPArtikelKategorien2 As BpNT.AutoDataSet
    Public BPArtikelkategorienZO As BpNT.AutoDataSet
    Public BPArtikelLieferanten As BpNT.AutoDataSet
    Public BPArtikelStueckliste As BpNT.AutoDataSet
    Public BPArtikelZusaetze As BpNT.AutoDataSet
    Public BPBenutzer As BpNT.AutoDataSet
    Public BPDokumente As BpNT.AutoDataSet
    Public BPDokumente_Nr As BpNT.AutoField
    Public BPFreieTabelle As BpNT.AutoDataSet
    Public BPGlobaldata As BpNT.AutoDataSet
    Public BPGlobalData_Lae As BpNT.AutoDataSet
    Public BPKontakte As BpNT.AutoDataSet
    Public BPKontakteArchiv As BpNT.AutoDataSet
    Public BPKontenplan As BpNT.AutoDataSet
    Public BPLager As BpNT.AutoDataSet
    Public BPLager_LagNR As BpNT.AutoField
    Public BPLager_ArtNR As BpNT.AutoField
    Public BPLager2 As BpNT.AutoDataSet
    Public BPLagerbestand As BpNT.AutoDataSet
    Public BPMandant As BpNT.AutoDataSet
    Public BPMandant_AdrVtl As BpNT.AutoDataSet
    Public BPMandant_ArtAP As BpNT.AutoDataSet
    Public BPMandant_Einh As BpNT.AutoDataSet
    Public BPMandant_FRW As BpNT.AutoDataSet
    Public BPMandant_Lags As BpNT.AutoDataSet
    Public BPMandant_Sts As BpNT.AutoDataSet
    Public BPMandant_Zab As BpNT.AutoDataSet
    Public BPMandant_ZAZvk As BpNT.AutoDataSet
    Public BPOffenePosten As BpNT.AutoDataSet
    Public BPOffenePostenHistory As BpNT.AutoDataSet
    Public BPSepaMandate As BpNT.AutoDataSet
    Public BPVersand As BpNT.AutoDataSet
    Public BPVersandArchiv As BpNT.AutoDataSet
    Public BPVersandarchiv_BelegNr As BpNT.AutoField
    Public BPVersandarten As BpNT.AutoDataSet
    Public BPVorgangArchiv As BpNT.AutoDataSet
    Public BPVorgangarchiv_Art As BpNT.AutoField
    Public BPVorgangarchiv_Belegnr As BpNT.AutoField
    Public BPVorgangarten As BpNT.AutoDataSet
    Public BPVorgangPosition As BpNT.AutoDataSet
    Public BPVorgangposition_Belegnr As BpNT.AutoField
    Public BPVorgangPositionArchiv As BpNT.AutoDataSet
    Public BPVorgangPositionArchiv_Belegnr As BpNT.AutoField
    Public BPWarengruppen As BpNT.AutoDataSet
    Public BPBilder As BpNT.AutoDataSet

    ''' <summary>
    ''' No COM here: makes the class of a loaded assembly whose ProgId attribute or full name is
    ''' ProgId, so the ERP stand-in (stubs/BpNT) plugs in unchanged.
    ''' </summary>
    Private Function CreateObject(ProgId As String) As Object
        ' Searches the loaded assemblies in load order and returns a new instance of the first
        ' exported type whose full name or ProgId attribute matches. Assemblies that cannot list
        ' their exported types, such as dynamic ones, are skipped. Activator.CreateInstance needs
        ' a public parameterless constructor.
        For Each Asm As Assembly In AppDomain.CurrentDomain.GetAssemblies()
            Dim Typen As Type()
            Try
                Typen = Asm.GetExportedTypes()
            Catch ex As Exception
                Continue For
            End Try
            For Each T As Type In Typen
                Dim P = CType(Attribute.GetCustomAttribute(T, GetType(ProgIdAttribute)), ProgIdAttribute)
                If T.FullName = ProgId OrElse (P IsNot Nothing AndAlso P.Value = ProgId) Then Return Activator.CreateInstance(T)
            Next
        Next
        ' When nothing matches, the TypeLoadException is turned into False by BPInitialisieren and
        ' into "|0" by BPVersion_Registry.
        Throw New TypeLoadException("Kein Objekt mit der ProgId " & ProgId & " gefunden.")
    End Function

    ''' <summary>
    ''' Returns BPapp when it is set, otherwise a new object that is not stored. Only
    ''' BPInitialisieren assigns BPapp, so BPVersion_Registry and BPGetKundendaten create a separate
    ''' object on each call while no one is signed in.
    ''' </summary>
    Private Function BPApplikation() As BpNT.AutoApplication
        If BPapp IsNot Nothing Then Return BPapp
        ' The assembly of the application type is loaded by naming it here.
        Dim T As Type = GetType(BpNT.AutoApplication)
        Return CType(CreateObject("BpNT.Application"), BpNT.AutoApplication)
    End Function

    ''' <summary>Signs in to the ERP; True leaves BPapp ready for the table steps. A refused sign-in or a missing ERP gives False and no BPapp.</summary>
    Public Function BPInitialisieren(Benutzer As String, Kennwort As String, Mandant As String, Firmenname As String, Programmart As String) As Boolean
        Try
            ' Dropping the old object and the table list first makes every later *_Initialisieren
            ' reopen its table against the new sign-in. It also makes BPApplikation create a fresh
            ' object.
            BPAPP_ComObject_loeschen(True)
            BPapp = BPApplikation()
            ' Anmelden takes its arguments in a different order from this function's parameters:
            ' firm name, client, user, password.
            If Not BPapp.Anmelden(Firmenname, Mandant, Benutzer, Kennwort) Then
                Meldung = "Die Anmeldung an " & BPProgrammversion & " wurde abgelehnt (Benutzer, Kennwort, Mandant oder Firmenname)."
                Protokoll.WriteEntry("BPInitialisieren: " & Meldung, 999)
                BPAPP_ComObject_loeschen(True)
                Return False
            End If
            ' For example, Programmart "Pro" makes the text the fixed prefix followed by " Pro".
            BPProgrammversion = "büro+ " & Programmart
            Return True
        Catch ex As Exception
            Meldung = "Fehler beim Versuch " & BPProgrammversion & " zu initialisieren: " & ex.Message
            Protokoll.WriteEntry("BPInitialisieren: " & Meldung, 999)
            ' The table list was already cleared at the start, so after an exception no table
            ' counts as opened.
            BPapp = Nothing
            Return False
        End Try
    End Function

    ''' <summary>Releases the application object; with Tabellen_vergessen the tables count as not opened.</summary>
    Public Sub BPAPP_ComObject_loeschen(Tabellen_vergessen As Boolean)
        BPapp = Nothing
        ' With False the Kennungen stay, so the *_Initialisieren functions keep returning True
        ' with the datasets of the released object.
        If Tabellen_vergessen Then BPTabelleInitialisiert.Clear()
    End Sub

    ''' <summary>"Firmenname|Version" of the installed ERP; "|0" when there is none.</summary>
    Public Function BPVersion_Registry() As String
        Try
            Dim App = BPApplikation()
            ' Any failure, including no application being found, gives "|0".
            Return App.Firmenname & "|" & App.Version
        Catch ex As Exception
            Return "|0"
        End Try
    End Function

    Public Function BPGetKundendaten() As Boolean
        Try
            BPKundendaten.Firmenname = BPApplikation().Firmenname
            Return True
        Catch ex As Exception
            Protokoll.WriteEntry("BPGetKundendaten: " & ex.Message, 999)
            Return False
        End Try
    End Function

    ''' <summary>The signed-in client first, then the ERP's other clients, comma-separated.</summary>
    Public Function BPMandanten_Auflisten(Mandant As String) As String
        ' The given client always comes first. Names are compared in upper case, so "demo" and
        ' "Demo" count once. Example: Mandant "demo" with clients {"HAUPT", "Demo"} gives
        ' "DEMO,HAUPT". This needs BPapp from a successful BPInitialisieren.
        Dim Liste As New List(Of String) From {Mandant.ToUpper}
        For Each M As String In BPapp.Mandanten
            If Not Liste.Contains(M.ToUpper) Then Liste.Add(M.ToUpper)
        Next
        Return String.Join(",", Liste)
    End Function

    Public Function BPBenutzer_Berechtigungsbezeichnung(Benutzer As String) As String
        ' Needs BPapp from a successful BPInitialisieren.
        Return BPapp.Berechtigung(Benutzer)
    End Function

    ''' <summary>Opens a table once under its Kennung (Neu opens it again); a failure is logged and gives False.</summary>
    Private Function BPTabelle_Oeffnen(ByRef DS As BpNT.AutoDataSet, Tabelle As String, Kennung As String, Neu As Boolean) As Boolean
        ' With Neu, a fresh dataset replaces DS even for a Kennung already opened. Fields bound to
        ' the old dataset must then be bound again, which the callers that pass Neu do right
        ' after. Different Kennungen on the same table, such as ANSCHRIFTEN and ANSCHRIFTEN2, give
        ' independent datasets.
        If BPTabelleInitialisiert.Contains(Kennung) And Not Neu Then Return True
        Try
            ' On failure DS keeps its previous value and the Kennung is not added, so the next
            ' call tries again.
            DS = BPapp.DataSetInfos.Item(Tabelle).CreateDataSet
        Catch ex As Exception
            Meldung = "Fehler beim Versuch die Tabelle " & Tabelle & " zu initialisieren." & vbCrLf & ex.Message
            Protokoll.WriteEntry("BPTabelle_Oeffnen: " & Meldung, 999)
            Return False
        End Try
        If Not BPTabelleInitialisiert.Contains(Kennung) Then BPTabelleInitialisiert.Add(Kennung)
        ' A newly opened dataset starts on its first record.
        DS.First()
        Return True
    End Function

    ''' <summary>The selection fields SEL&lt;n&gt; of a dataset, keyed by field name.</summary>
    Private Function BPSelFelder(DS As BpNT.AutoDataSet) As Hashtable
        Dim H As New Hashtable
        For Each F As BpNT.AutoField In DS.Fields
            ' Example: a field SEL12 gives SelNumber 12 under the key "SEL12". "SEL" alone or
            ' "SELECT" is skipped because the rest isn't numeric. Keys keep the field name's own
            ' case.
            If F.Name.ToUpper.StartsWith("SEL") AndAlso IsNumeric(F.Name.Substring(3)) Then
                Dim S As BPSelFeldStruct
                S.SelNumber = CInt(F.Name.Substring(3))
                S.Fieldinfo = F.Info
                S.Fieldtype = F.FieldInfo.FieldType.ToString
                H(F.Name) = S
            End If
        Next
        Return H
    End Function

    Public Function BPArtikel_Initialisieren(Optional MitInit As Boolean = True) As Boolean
        If Not BPTabelle_Oeffnen(BPArtikel, "Artikel", "ARTIKEL", False) Then Return False
        ' MitInit only controls whether the article selection fields are read again; the table
        ' itself opens once either way.
        If MitInit Then BPSelFeldArtikel = BPSelFelder(BPArtikel)
        Return True
    End Function

    ''' <summary>With Hash_Aufbauen the table Nr → ID of all categories is filled.</summary>
    Public Function BPArtikelKategorien_Initialisieren(Optional MitInit As Boolean = True, Optional Hash_Aufbauen As Boolean = False) As Boolean
        If Not BPTabelle_Oeffnen(BPArtikelKategorien, "Artikelkategorien", "ARTIKELKATEGORIEN", False) Then Return False
        ' Clearing first drops categories that are gone since the last build. When a Nr appears
        ' twice, the ID of the last record read wins. The closing First leaves the dataset where a
        ' fresh open would.
        If Hash_Aufbauen Then
            BPArtikelkategorien_Nr_ID_Hash.Clear()
            BPArtikelKategorien.First()
            Do Until BPArtikelKategorien.Eof
                BPArtikelkategorien_Nr_ID_Hash(BPArtikelKategorien.Fields("Nr").AsInteger) = BPArtikelKategorien.Fields("ID").AsInteger
                BPArtikelKategorien.Next()
            Loop
            BPArtikelKategorien.First()
        End If
        Return True
    End Function

    Public Function BPAdressen_Initialisieren(Optional MitInit As Boolean = True, Optional Neu As Boolean = False) As Boolean
        If Not BPTabelle_Oeffnen(BPAdressen, "Adressen", "ADRESSEN", Neu) Then Return False
        ' Binding after every call keeps these field variables on the current dataset, also when
        ' Neu has replaced it.
        BPAdressen_AdrNr = BPAdressen.Fields("AdrNr")
        BPAdressen_Suchbeg = BPAdressen.Fields("Suchbeg")
        Return True
    End Function

    Public Function BPVorgang_Initialisieren(Optional MitInit As Boolean = True) As Boolean
        If Not BPTabelle_Oeffnen(BPVorgang, "Vorgang", "VORGANG", False) Then Return False
        BPVorgang_BelegNr = BPVorgang.Fields("BelegNr")
        ' Vorgang's selection fields are read again on every call, also when the table was already
        ' open.
        BPSelFeldVorgang = BPSelFelder(BPVorgang)
        Return True
    End Function

    ''' <summary>The VAT table; the number of enabled price groups comes with the sales price names (Mandant_AVkBez).</summary>
    Public Function BPMandant_UST_Initialisieren(Optional MitInit As Boolean = True) As Boolean
        Return BPTabelle_Oeffnen(BPMandant_UST, "Mandant_Ust", "MANDANT_UST", False)
    End Function

    Public Function BPMandant_AVkBez_Initialisieren(Optional MitInit As Boolean = True) As Boolean
        ' With OrElse, Mandant is opened only when Mandant_AVkBez opened. Either failure gives
        ' False and leaves both counts as they were. Example: three sales price names give
        ' BPAnzahl_freigeschalteter_Preise = 3.
        If Not BPTabelle_Oeffnen(BPMandant_AVkBez, "Mandant_AVkBez", "MANDANT_AVKBEZ", False) OrElse Not BPMandant_Initialisieren() Then Return False
        BPAnzahl_freigeschalteter_Preise = BPMandant_AVkBez.RecordCount
        ' the number of enabled discount tiers (Rab0, Rab1, … of each price) is a setting of the client
        BPAnzahl_Freigeschalteter_Rabattgruppen = BPMandant.Fields("AnzRab").AsInteger
        Return True
    End Function

    Public Function BPAbwArtikelDaten_Initialisieren(Optional MitInit As Boolean = True) As Boolean
        If Not BPTabelle_Oeffnen(BPAbwArtikelDaten, "AbwArtikelDaten", "ABWARTIKELDATEN", False) Then Return False
        Return True
    End Function

    Public Function BPAdressen_BnkVb_Initialisieren() As Boolean
        If Not BPTabelle_Oeffnen(BPAdressen_BnkVb, "Adressen_BnkVb", "ADRESSEN_BNKVB", False) Then Return False
        Return True
    End Function

    Public Function BPAdressen_Ums_Initialisieren(Optional MitInit As Boolean = True) As Boolean
        If Not BPTabelle_Oeffnen(BPAdressen_Ums, "Adressen_Ums", "ADRESSEN_UMS", False) Then Return False
        Return True
    End Function

    Public Function BPAnschriften_Initialisieren(Optional MitInit As Boolean = True, Optional Neu As Boolean = False) As Boolean
        ' Passing Neu reopens the table; the address and address number fields are then bound to
        ' the new dataset.
        If Not BPTabelle_Oeffnen(BPAnschriften, "Anschriften", "ANSCHRIFTEN", Neu) Then Return False
        BPAnschriften_AdrNr = BPAnschriften.Fields("AdrNr")
        BPAnschriften_AnsNr = BPAnschriften.Fields("AnsNr")
        Return True
    End Function

    Public Function BPAnschriften2_Initialisieren(Optional MitInit As Boolean = True) As Boolean
        ' Second Anschriften dataset used by BPGetNewAnsNr, so numbering doesn't move
        ' BPAnschriften.
        If Not BPTabelle_Oeffnen(BPAnschriften2, "Anschriften", "ANSCHRIFTEN2", False) Then Return False
        Return True
    End Function

    Public Function BPAnsprechpartner_Initialisieren(Optional MitInit As Boolean = True, Optional Neu As Boolean = False) As Boolean
        If Not BPTabelle_Oeffnen(BPAnsprechpartner, "Ansprechpartner", "ANSPRECHPARTNER", Neu) Then Return False
        BPAnsprechpartner_AdrNr = BPAnsprechpartner.Fields("AdrNr")
        BPAnsprechpartner_AnsNr = BPAnsprechpartner.Fields("AnsNr")
        BPAnsprechpartner_AspNr = BPAnsprechpartner.Fields("AspNr")
        Return True
    End Function

    Public Function BPAnsprechpartner2_Initialisieren(Optional MitInit As Boolean = True) As Boolean
        ' Second Ansprechpartner dataset used by BPGetNewAspNr.
        If Not BPTabelle_Oeffnen(BPAnsprechpartner2, "Ansprechpartner", "ANSPRECHPARTNER2", False) Then Return False
        Return True
    End Function

    Public Function BPArtikel2_Initialisieren(Optional MitInit As Boolean = True) As Boolean
        If Not BPTabelle_Oeffnen(BPArtikel2, "Artikel", "ARTIKEL2", False) Then Return False
        Return True
    End Function

    Public Function BPArtikelKategorien2_Initialisieren(Optional MitInit As Boolean = True, Optional Neu As Boolean = False) As Boolean
        ' Second category dataset used by BPArtikelKategorien_GetIDTree.
        If Not BPTabelle_Oeffnen(BPArtikelKategorien2, "Artikelkategorien", "ARTIKELKATEGORIEN2", Neu) Then Return False
        Return True
    End Function

    Public Function BPArtikelKategorienZO_Initialisieren(Optional MitInit As Boolean = True) As Boolean
        If Not BPTabelle_Oeffnen(BPArtikelkategorienZO, "ArtikelkategorienZO", "ARTIKELKATEGORIENZO", False) Then Return False
        Return True
    End Function

    Public Function BPArtikelLieferanten_Initialisieren(Optional MitInit As Boolean = True) As Boolean
        If Not BPTabelle_Oeffnen(BPArtikelLieferanten, "ArtikelLieferanten", "ARTIKELLIEFERANTEN", False) Then Return False
        Return True
    End Function

    Public Function BPArtikelStueckliste_Initialisieren(Optional MitInit As Boolean = True) As Boolean
        If Not BPTabelle_Oeffnen(BPArtikelStueckliste, "ArtikelStueckliste", "ARTIKELSTUECKLISTE", False) Then Return False
        Return True
    End Function

    Public Function BPArtikelzusaetze_Initialisieren(Optional MitInit As Boolean = True) As Boolean
        If Not BPTabelle_Oeffnen(BPArtikelZusaetze, "ArtikelZusaetze", "ARTIKELZUSAETZE", False) Then Return False
        Return True
    End Function

    Public Function BPBenutzer_Initialisieren(Optional MitInit As Boolean = True) As Boolean
        If Not BPTabelle_Oeffnen(BPBenutzer, "Benutzer", "BENUTZER", False) Then Return False
        Return True
    End Function

    Public Function BPDokumente_Initialisieren(Optional MitInit As Boolean = True) As Boolean
        If Not BPTabelle_Oeffnen(BPDokumente, "Dokumente", "DOKUMENTE", False) Then Return False
        BPDokumente_Nr = BPDokumente.Fields("Nr")
        Return True
    End Function

    Public Function BPFreieTabelle_Initialisieren() As Boolean
        If Not BPTabelle_Oeffnen(BPFreieTabelle, "FreieTabelle", "FREIETABELLE", False) Then Return False
        Return True
    End Function

    Public Function BPGlobalData_Initialisieren() As Boolean
        If Not BPTabelle_Oeffnen(BPGlobaldata, "GlobalData", "GLOBALDATA", False) Then Return False
        Return True
    End Function

    Public Function BPGlobalData_Lae_Initialisieren() As Boolean
        If Not BPTabelle_Oeffnen(BPGlobalData_Lae, "GlobalData_Lae", "GLOBALDATA_LAE", False) Then Return False
        Return True
    End Function

    Public Function BPKontakte_Initialisieren(Optional MitInit As Boolean = True) As Boolean
        If Not BPTabelle_Oeffnen(BPKontakte, "Kontakte", "KONTAKTE", False) Then Return False
        Return True
    End Function

    Public Function BPKontakteArchiv_Initialisieren(Optional MitInit As Boolean = True) As Boolean
        If Not BPTabelle_Oeffnen(BPKontakteArchiv, "KontakteArchiv", "KONTAKTEARCHIV", False) Then Return False
        Return True
    End Function

    Public Function BPKontenplan_Initialisieren() As Boolean
        If Not BPTabelle_Oeffnen(BPKontenplan, "Kontenplan", "KONTENPLAN", False) Then Return False
        Return True
    End Function

    Public Function BPLager_Initialisieren(Optional MitInit As Boolean = True) As Boolean
        If Not BPTabelle_Oeffnen(BPLager, "Lager", "LAGER", False) Then Return False
        BPLager_LagNR = BPLager.Fields("LagNr")
        BPLager_ArtNR = BPLager.Fields("ArtNr")
        Return True
    End Function

    Public Function BPLager2_Initialisieren(Optional MitInit As Boolean = True) As Boolean
        If Not BPTabelle_Oeffnen(BPLager2, "Lager", "LAGER2", False) Then Return False
        Return True
    End Function

    Public Function BPLagerbestand_Initialisieren(Optional MitInit As Boolean = True) As Boolean
        If Not BPTabelle_Oeffnen(BPLagerbestand, "Lagerbestand", "LAGERBESTAND", False) Then Return False
        Return True
    End Function

    Public Function BPMandant_Initialisieren(Optional MitInit As Boolean = True) As Boolean
        If Not BPTabelle_Oeffnen(BPMandant, "Mandant", "MANDANT", False) Then Return False
        Return True
    End Function

    Public Function BPMandant_AdrVtl_Initialisieren(Optional MitInit As Boolean = True) As Boolean
        If Not BPTabelle_Oeffnen(BPMandant_AdrVtl, "Mandant_AdrVtl", "MANDANT_ADRVTL", False) Then Return False
        Return True
    End Function

    Public Function BPMandant_ArtAP_Initialisieren(Optional MitInit As Boolean = True) As Boolean
        If Not BPTabelle_Oeffnen(BPMandant_ArtAP, "Mandant_ArtAP", "MANDANT_ARTAP", False) Then Return False
        Return True
    End Function

    Public Function BPMandant_Einh_Initialisieren(Optional MitInit As Boolean = True) As Boolean
        If Not BPTabelle_Oeffnen(BPMandant_Einh, "Mandant_Einh", "MANDANT_EINH", False) Then Return False
        Return True
    End Function

    Public Function BPMandant_FRW_Initialisieren(Optional MitInit As Boolean = True) As Boolean
        If Not BPTabelle_Oeffnen(BPMandant_FRW, "Mandant_FRW", "MANDANT_FRW", False) Then Return False
        Return True
    End Function

    Public Function BPMandant_Lags_Initialisieren(Optional MitInit As Boolean = True) As Boolean
        If Not BPTabelle_Oeffnen(BPMandant_Lags, "Mandant_Lags", "MANDANT_LAGS", False) Then Return False
        Return True
    End Function

    Public Function BPMandant_STS_Initialisieren(Optional MitInit As Boolean = True) As Boolean
        If Not BPTabelle_Oeffnen(BPMandant_Sts, "Mandant_Sts", "MANDANT_STS", False) Then Return False
        Return True
    End Function

    Public Function BPMandant_Zab_Initialisieren(Optional MitInit As Boolean = True) As Boolean
        If Not BPTabelle_Oeffnen(BPMandant_Zab, "Mandant_Zab", "MANDANT_ZAB", False) Then Return False
        Return True
    End Function

    Public Function BPMandant_ZAZvk_Initialisieren(Optional MitInit As Boolean = True) As Boolean
        If Not BPTabelle_Oeffnen(BPMandant_ZAZvk, "Mandant_ZAZvk", "MANDANT_ZAZVK", False) Then Return False
        Return True
    End Function

    Public Function BPOffenePosten_Initialisieren() As Boolean
        If Not BPTabelle_Oeffnen(BPOffenePosten, "OffenePosten", "OFFENEPOSTEN", False) Then Return False
        Return True
    End Function

    Public Function BPOffenePostenHistory_Initialisieren() As Boolean
        If Not BPTabelle_Oeffnen(BPOffenePostenHistory, "OffenePostenHistory", "OFFENEPOSTENHISTORY", False) Then Return False
        Return True
    End Function

    Public Function BPSepaMandate_Initialisieren(Optional MitInit As Boolean = True) As Boolean
        If Not BPTabelle_Oeffnen(BPSepaMandate, "SepaMandate", "SEPAMANDATE", False) Then Return False
        Return True
    End Function

    Public Function BPVersand_Initialisieren(Optional MitInit As Boolean = True) As Boolean
        If Not BPTabelle_Oeffnen(BPVersand, "Versand", "VERSAND", False) Then Return False
        Return True
    End Function

    Public Function BPVersandArchiv_Initialisieren(Optional MitInit As Boolean = True) As Boolean
        If Not BPTabelle_Oeffnen(BPVersandArchiv, "VersandArchiv", "VERSANDARCHIV", False) Then Return False
        BPVersandarchiv_BelegNr = BPVersandArchiv.Fields("BelegNr")
        Return True
    End Function

    Public Function BPVersandarten_Initialisieren(Optional MitInit As Boolean = True) As Boolean
        If Not BPTabelle_Oeffnen(BPVersandarten, "Versandarten", "VERSANDARTEN", False) Then Return False
        Return True
    End Function

    Public Function BPVorgangArchiv_Initialisieren(Optional MitInit As Boolean = True) As Boolean
        If Not BPTabelle_Oeffnen(BPVorgangArchiv, "VorgangArchiv", "VORGANGARCHIV", False) Then Return False
        BPVorgangarchiv_Art = BPVorgangArchiv.Fields("Art")
        BPVorgangarchiv_Belegnr = BPVorgangArchiv.Fields("BelegNr")
        Return True
    End Function

    Public Function BPVorgangarten_Initialisieren(Optional MitInit As Boolean = True) As Boolean
        If Not BPTabelle_Oeffnen(BPVorgangarten, "Vorgangarten", "VORGANGARTEN", False) Then Return False
        Return True
    End Function

    Public Function BPVorgangPosition_Initialisieren(Optional MitInit As Boolean = True) As Boolean
        If Not BPTabelle_Oeffnen(BPVorgangPosition, "VorgangPosition", "VORGANGPOSITION", False) Then Return False
        BPVorgangposition_Belegnr = BPVorgangPosition.Fields("BelegNr")
        Return True
    End Function

    Public Function BPVorgangpositionArchiv_Initialisieren(Optional MitInit As Boolean = True) As Boolean
        If Not BPTabelle_Oeffnen(BPVorgangPositionArchiv, "VorgangPositionArchiv", "VORGANGPOSITIONARCHIV", False) Then Return False
        BPVorgangPositionArchiv_Belegnr = BPVorgangPositionArchiv.Fields("BelegNr")
        Return True
    End Function

    Public Function BPWarengruppen_Initialisieren(Optional MitInit As Boolean = True) As Boolean
        If Not BPTabelle_Oeffnen(BPWarengruppen, "Warengruppen", "WARENGRUPPEN", False) Then Return False
        Return True
    End Function

    ''' <summary>The dataset variable of a table choice (Nothing when it has none).</summary>
    Private Function BPDataset(Tabelle As BPTabellenname_Auswahl) As BpNT.AutoDataSet
        ' Choices without a case below (MANDANT, KONTENPLAN and others) give Nothing. So does a
        ' dataset that hasn't been opened. The callers below turn the resulting exception into
        ' False.
        Select Case Tabelle
            Case BPTabellenname_Auswahl.ARTIKEL, BPTabellenname_Auswahl.ARTIKELBILD : Return BPArtikel
            Case BPTabellenname_Auswahl.ARTIKEL2 : Return BPArtikel2
            Case BPTabellenname_Auswahl.ARTIKELKATEGORIEN, BPTabellenname_Auswahl.ARTIKELKATEGORIENBILD : Return BPArtikelKategorien
            Case BPTabellenname_Auswahl.ARTIKELKATEGORIEN2 : Return BPArtikelKategorien2
            Case BPTabellenname_Auswahl.ADRESSEN, BPTabellenname_Auswahl.HERSTELLER, BPTabellenname_Auswahl.HERSTELLERBILD : Return BPAdressen
            Case BPTabellenname_Auswahl.ANSCHRIFTEN : Return BPAnschriften
            Case BPTabellenname_Auswahl.ANSPRECHPARTNER : Return BPAnsprechpartner
            Case BPTabellenname_Auswahl.VORGANG : Return BPVorgang
            Case BPTabellenname_Auswahl.VORGANGARCHIV : Return BPVorgangArchiv
            Case BPTabellenname_Auswahl.VORGANGPOSITION : Return BPVorgangPosition
            Case BPTabellenname_Auswahl.VORGANGPOSITIONARCHIV : Return BPVorgangPositionArchiv
            Case BPTabellenname_Auswahl.ABWARTIKELDATEN : Return BPAbwArtikelDaten
            Case BPTabellenname_Auswahl.ARTIKELZUSAETZE : Return BPArtikelZusaetze
            Case BPTabellenname_Auswahl.LAGER : Return BPLager
            Case BPTabellenname_Auswahl.BILDER : Return BPBilder
            Case BPTabellenname_Auswahl.DOKUMENTE : Return BPDokumente
        End Select
        Return Nothing
    End Function

    Public Function BPIstIndexFreigeschaltet(Tabelle As BPTabellenname_Auswahl, Indexname As String) As Boolean
        Try
            ' A missing index, an unmapped choice and an unopened table all end as False.
            Return BPDataset(Tabelle).Indices(Indexname) IsNot Nothing
        Catch ex As Exception
            Return False
        End Try
    End Function

    Public Function BPFieldExists(Tabelle As BPTabellenname_Auswahl, Feldname As String) As Boolean
        Try
            ' As with the index check, an unmapped choice or an unopened table gives False, the
            ' same answer as a missing field.
            Return BPDataset(Tabelle).Fields(Feldname) IsNot Nothing
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>"Feld:Typ,…" for AcquireFieldList from the keys of a field/value table, in its order; types are kept in BPFelderTypHash.</summary>
    Public Function BPGetAcquireStringFromHashtable(Tabelle As String, Werte As IDictionary) As String
        Dim DS As BpNT.AutoDataSet = Nothing
        ' "ANSCHRIFT" is accepted as well as "ANSCHRIFTEN". An unknown table name leaves DS as
        ' Nothing: fields already in BPFelderTypHash still work, but the first field not yet
        ' cached throws to the caller.
        Select Case Tabelle.ToUpper
            Case "VORGANG" : DS = BPVorgang
            Case "VORGANGPOSITION" : DS = BPVorgangPosition
            Case "ADRESSEN" : DS = BPAdressen
            Case "ANSCHRIFT", "ANSCHRIFTEN" : DS = BPAnschriften
            Case "ANSPRECHPARTNER" : DS = BPAnsprechpartner
        End Select
        Dim Liste As New List(Of String)
        ' Keys appear in the order Werte enumerates them. Example: Tabelle "Vorgang" with a text
        ' field BelegNr and a double field Netto gives "BelegNr:String,Netto:Double" and caches
        ' VORGANG.BELEGNR and VORGANG.NETTO. Any type not listed below becomes String.
        For Each Feld As String In Werte.Keys
            Dim Schluessel As String = Tabelle.ToUpper & "." & Feld.ToUpper
            If Not BPFelderTypHash.ContainsKey(Schluessel) Then
                Dim Typ As String
                Select Case DS.Fields(Feld).FieldInfo.FieldType.ToString.ToUpper
                    Case "INTEGER", "SMALLINT", "BYTE", "AUTOINC" : Typ = "Integer"
                    Case "DOUBLE", "FLOAT" : Typ = "Double"
                    Case "BOOLEAN" : Typ = "Boolean"
                    Case "DATE", "DATETIME", "TIME" : Typ = "DateTime"
                    Case Else : Typ = "String"
                End Select
                BPFelderTypHash(Schluessel) = Typ
            End If
            ' The field name is written as the caller spelled it; only the cache key is upper
            ' case.
            Liste.Add(Feld & ":" & CStr(BPFelderTypHash(Schluessel)))
        Next
        Return String.Join(",", Liste)
    End Function

    ''' <summary>Puts the current record into edit mode: "" on success, else the error text.</summary>
    Private Function BPEdit(DS As BpNT.AutoDataSet) As String
        ' Errors are logged and returned instead of thrown, so callers test for "" to know the
        ' record can be changed.
        Try
            DS.Edit()
            Return ""
        Catch ex As Exception
            Protokoll.WriteErrorEntry("Edit: " & ex.Message)
            Return ex.Message
        End Try
    End Function

    Public Function BPArtikel_Edit() As String
        Return BPEdit(BPArtikel)
    End Function
    Public Function BPArtikelkategorien_Edit() As String
        Return BPEdit(BPArtikelKategorien)
    End Function
    Public Function BPAdressen_Edit() As String
        Return BPEdit(BPAdressen)
    End Function
    Public Function BPAnschriften_Edit() As String
        Return BPEdit(BPAnschriften)
    End Function
    Public Function BPAnsprechpartner_Edit() As String
        Return BPEdit(BPAnsprechpartner)
    End Function
    Public Function BPVorgang_Edit() As String
        Return BPEdit(BPVorgang)
    End Function
    Public Function BPVorgangposition_Edit() As String
        Return BPEdit(BPVorgangPosition)
    End Function

    ''' <summary>
    ''' Starts a new record on the main dataset; the caller fills and posts it.
    ''' </summary>
    Public Sub BPAdressen_Append()
        BPAdressen.Append()
    End Sub
    Public Sub BPAnschriften_Append()
        BPAnschriften.Append()
    End Sub
    Public Sub BPAnsprechpartner_Append()
        BPAnsprechpartner.Append()
    End Sub

    Public Function BPGetNewAnsNr(AdrNr As String) As Integer
        Dim Nr As Integer = 0
        With BPAnschriften2
            ' A range on index AdrNrAnsNr with equal start and end values limits the second
            ' Anschriften dataset to this address.
            If .IsRanged Then .CancelRange()
            .Indices("AdrNrAnsNr").Select()
            .SetRangeStart()
            .Fields("AdrNr").AsString = AdrNr
            .SetRangeEnd()
            .Fields("AdrNr").AsString = AdrNr
            .ApplyRange()
            .First()
            Do Until .Eof
                ' The result is the highest number plus one. AnsNr 1, 2 and 5 give 6, and an
                ' address without records gives 1. Gaps are not reused.
                Nr = Math.Max(Nr, .Fields("AnsNr").AsInteger)
                .Next()
            Loop
            ' Removing the range lets later users of BPAnschriften2 see the whole table.
            .CancelRange()
        End With
        Return Nr + 1
    End Function

    Public Function BPGetNewAspNr(AdrNr As String, AnsNr As Integer) As Integer
        Dim Nr As Integer = 0
        With BPAnsprechpartner2
            If .IsRanged Then .CancelRange()
            ' Same scheme on the pair of address and address number. AspNr 1 and 3 under one AdrNr
            ' and AnsNr give 4.
            .Indices("AdrNrAnsNrAspNr").Select()
            .SetRangeStart()
            .Fields("AdrNr").AsString = AdrNr
            .Fields("AnsNr").AsInteger = AnsNr
            .SetRangeEnd()
            .Fields("AdrNr").AsString = AdrNr
            .Fields("AnsNr").AsInteger = AnsNr
            .ApplyRange()
            .First()
            Do Until .Eof
                Nr = Math.Max(Nr, .Fields("AspNr").AsInteger)
                .Next()
            Loop
            .CancelRange()
        End With
        Return Nr + 1
    End Function

    ''' <summary>The search term as the ERP keeps it: upper case, trimmed.</summary>
    Public Function BPAdresseSuchbegAnpassen(Suchbeg As Object) As String
        ' Example: " müller " becomes "MÜLLER".
        Return StringNOTDBNull(Suchbeg, "").Trim.ToUpper
    End Function

    ''' <summary>The numbers of the client's main stores (Mandant_Lags).</summary>
    Public Function BPGetLager_Stammlagerliste() As List(Of String)
        ' Needs BPMandant_Lags to be open, and leaves it at its end. This returns a new list and
        ' doesn't set BPLager_Stammlagerliste.
        Dim Liste As New List(Of String)
        BPMandant_Lags.First()
        Do Until BPMandant_Lags.Eof
            Liste.Add(BPMandant_Lags.Fields("Nr").AsString)
            BPMandant_Lags.Next()
        Loop
        Return Liste
    End Function

    ''' <summary>The number of picture fields of the article table.</summary>
    Public Function BPAnzahl_Artikelbilder() As Integer
        Dim n As Integer = 0
        For Each F As BpNT.AutoField In BPArtikel.Fields
            ' Fields are counted by their type name BILD, whatever they are called.
            If F.FieldInfo.FieldType.ToString.ToUpper = "BILD" Then n += 1
        Next
        Return n
    End Function

    ''' <summary>The IDs from the root category down to the category with this ID.</summary>
    Public Function BPArtikelKategorien_GetIDTree(ID As Long) As List(Of Long)
        ' Walks upward from the given category. Each found ID goes to the front, so the root ends
        ' first. Example: ID 30 with ParentNr 5, and category Nr 5 with ID 12 and ParentNr 0, give
        ' [12, 30].
        Dim Baum As New List(Of Long)
        With BPArtikelKategorien2
            If .IsRanged Then .CancelRange()
            .Indices("ID").Select()
            .SetKey()
            .Fields("ID").AsInteger = CInt(ID)
            ' ParentNr points to the parent's Nr, not its ID. So each round switches to the Nr
            ' index to find the parent, then back to the ID index with the parent's ID for the
            ' next round.
            Do While .GotoKey()
                Baum.Insert(0, .Fields("ID").AsInteger)
                Dim Parent As Integer = .Fields("ParentNr").AsInteger
                ' ParentNr 0 marks the root. An ID that isn't found returns an empty list, and a
                ' parent Nr that isn't found ends with the part found so far.
                If Parent = 0 Then Exit Do
                .Indices("Nr").Select()
                .SetKey()
                .Fields("Nr").AsInteger = Parent
                If Not .GotoKey() Then Exit Do
                Dim ParentID = .Fields("ID").AsInteger
                .Indices("ID").Select()
                .SetKey()
                .Fields("ID").AsInteger = ParentID
            Loop
        End With
        Return Baum
    End Function

    ''' <summary>Creates the ledger account of an address in the Kontenplan unless it exists; "FEHLER" on failure.</summary>
    Public Function BPBuchungskonto_Anlegen(Bestellnummer As String, Adressnummer As String, Bezeichnung As String, Kontoart As String, Info As String) As String
        Try
            If Not BPKontenplan_Initialisieren() Then Return "FEHLER"
            ' The account is searched on index Nr with KtoNr equal to the address number. An
            ' existing account returns "" and is left unchanged.
            BPKontenplan.Indices("Nr").Select()
            BPKontenplan.SetKey()
            BPKontenplan.Fields("KtoNr").AsString = Adressnummer
            If BPKontenplan.GotoKey() Then Return ""
            BPKontenplan.Append()
            BPKontenplan.Fields("KtoNr").AsString = Adressnummer
            ' Example: an empty Bezeichnung with Bestellnummer "1001" gives "Bestellung 1001".
            BPKontenplan.Fields("Bez").AsString = If(Bezeichnung = "", "Bestellung " & Bestellnummer, Bezeichnung)
            BPKontenplan.Post()
            Return ""
        Catch ex As Exception
            Protokoll.WriteErrorEntry("BPBuchungskonto_Anlegen: " & ex.Message)
            Return "FEHLER"
        End Try
    End Function

    ''' <summary>Checks the article fields the sync needs (webshop flag field and its index): "" when fine, else the message.</summary>
    Public Function BPFelder_Plausibelprüfung() As String
        Dim Feld = StringNOTDBNull(FBGetProgrammParameter("BPArtikel_Webshopkennzeichenfeld", FBProgramParameterType.STRING, "APPPARAMETER", Nothing), "")
        Dim Index = StringNOTDBNull(FBGetProgrammParameter("BPArtikel_WebshopkennzeichenIndexfeld", FBProgramParameterType.STRING, "APPPARAMETER", Nothing), "")
        ' An empty field setting falls back to WSHOPKZ, while an empty index setting skips the
        ' index check.
        If Feld = "" Then Feld = "WSHOPKZ"
        ' The article table must be open; otherwise BPFieldExists gives False and this reports the
        ' field as missing.
        If Not BPFieldExists(BPTabellenname_Auswahl.ARTIKEL, Feld) Then Return "Das Feld " & Feld & " (Webshopkennzeichen) gibt es in der Tabelle Artikel nicht."
        If Index <> "" AndAlso Not BPIstIndexFreigeschaltet(BPTabellenname_Auswahl.ARTIKEL, Index) Then Return "Den Index " & Index & " (Webshopkennzeichen) gibt es in der Tabelle Artikel nicht."
        Return ""
    End Function

    ''' <summary>
    ''' Completes the document of an order whose positions are all in, once: an order with its marker
    ''' (CS_SC6 row sonderartnr_order, also set by hand on the repair page) is left alone. Otherwise adds
    ''' the special positions: for rows 1 to 8 the formulas SONDERARTNR&lt;n&gt;, SONDERARTMENGE&lt;n&gt; and
    ''' SONDERARTPREIS&lt;n&gt; (settings, evaluated with the order's own values) give article number,
    ''' quantity and price; an empty number or quantity 0 adds nothing. When all went in, writes the marker with the
    ''' document number and, as set on the page Vorgang ▸ Allgemein, unlocks, posts and recalculates the
    ''' document. "" when all went well, else the message for the status list.
    ''' </summary>
    Public Function BPSonderArtNr_Anlegen60(OrderID As String, BelegNr As String, VersionID As String) As String
        Dim Meldungen As String = ""
        ' The marker is looked up by the lower-case order ID, the same form it is written in
        ' below, so the case of OrderID doesn't matter. A non-empty csid means this order is
        ' already done.
        If MySQLGetStringValue_With_Parameter("select csid from CS_SC6 where swtable='sonderartnr_order' and swid=@swid;", New Hashtable From {{"@swid", OrderID.ToLower}}) <> "" Then Return ""
        ' the formulas read this order's own values, named as BPVorgang_Anlegen60 names them when it creates the document
        If MySQLFillDataset("sonderartnr_order", 30, "", "select * from `order` where id=unhex(@id) and version_id=unhex(@version);", "", New Hashtable From {{"@id", OrderID}, {"@version", VersionID}}) Then
            For Each Zeile As DataRow In MySQLDataset.Tables("sonderartnr_order").Rows
                For Each Spalte As DataColumn In Zeile.Table.Columns
                    LL.Variables.Add("order.order_" & Spalte.ColumnName, If(TypeOf Zeile(Spalte) Is Byte(), BitConverter.ToString(CType(Zeile(Spalte), Byte())).Replace("-", "").ToLower, Zeile(Spalte)))
                Next
            Next
        End If
        ' Rows 1 to 8 are handled one by one. A row without a number formula is skipped, and an
        ' error in one row doesn't stop the others.
        For n As Integer = 1 To 8
            Dim FormelNr = StringNOTDBNull(FBGetProgrammParameter("SONDERARTNR" & n, FBProgramParameterType.STRING, "APPPARAMETER", Nothing), "")
            If FormelNr.Trim = "" Then Continue For
            Try
                Dim ArtNr = StringNOTDBNull(LL.EvaluateExpression(FormelNr, True), "").Trim
                Dim FormelMenge = StringNOTDBNull(FBGetProgrammParameter("SONDERARTMENGE" & n, FBProgramParameterType.STRING, "APPPARAMETER", Nothing), "")
                ' An empty quantity formula means quantity 1. A result that CDbl can't convert
                ' throws and ends up in that row's message.
                Dim Menge As Double = If(FormelMenge.Trim = "", 1, CDbl(LL.EvaluateExpression(FormelMenge, True)))
                ' Example: SONDERARTNR2 yields "V01" and SONDERARTMENGE2 is empty, giving one
                ' position V01 with quantity 1. An empty article number or a quantity of 0 adds
                ' nothing and is not an error.
                If ArtNr = "" Or Menge = 0 Then Continue For
                Dim FormelPreis = StringNOTDBNull(FBGetProgrammParameter("SONDERARTPREIS" & n, FBProgramParameterType.STRING, "APPPARAMETER", Nothing), "")

                ' Each row opens the document, adds its position and posts on its own, so a
                ' failure cancels only that row's change and earlier rows stay in.
                BPSpecialObjectVorgangAnlegen = BPapp.GetSpecialObject(BpNT.SpecialObjects.obVorgang)
                BPSpecialObjectVorgangAnlegen.Edit(BelegNr)
                BPSpecialObjectVorgangAnlegen.Positionen.Add(Menge, "", ArtNr)
                ' Without a price formula, EPr is left as Positionen.Add set it.
                If FormelPreis.Trim <> "" Then BPSpecialObjectVorgangAnlegen.Positionen.DataSet.Fields("EPr").Value = CDbl(LL.EvaluateExpression(FormelPreis, True))
                BPSpecialObjectVorgangAnlegen.Post()
                Protokoll.WriteEntry("Sonderartikel " & ArtNr & " (Menge " & Menge & ") zum Beleg " & BelegNr & " der Bestellung " & OrderID & " angelegt.", 999)
            Catch ex As Exception
                If BPSpecialObjectVorgangAnlegen IsNot Nothing Then BPSpecialObjectVorgangAnlegen.Cancel()
                ' Each row's message ends with a space, which the Trim on return removes from the
                ' last one.
                Meldungen &= "Sonderartikel " & n & " zum Beleg " & BelegNr & " (Bestellung " & OrderID & "): " & ex.Message & " "
            End Try
        Next
        ' a missing special position leaves the document locked and unmarked, so a later Down completes it
        If Meldungen = "" Then
            ' The marker is written before the finishing steps, and its reference holds the
            ' document number. A later call therefore stops at the marker check, whatever the
            ' finishing steps below did.
            MySQL_UpdateOrInsert_Hash(MySQLUorI_ENUM.INSERT, "CS_SC6", New Hashtable From {{"csid", Guid.NewGuid.ToString("N")}, {"swtable", "sonderartnr_order"}, {"swid", OrderID.ToLower},
                                      {"bptable", "VORGANG"}, {"bpid", 0}, {"reference", "SONDERARTNR:" & BelegNr}, {"swversionid", VersionID}, {"created_at", Now}}, "")
            Try
                BPSpecialObjectVorgangAnlegen = BPapp.GetSpecialObject(BpNT.SpecialObjects.obVorgang)
                BPSpecialObjectVorgangAnlegen.Edit(BelegNr)
                ' With VorgangSperrenBisKomplett, the lock flag is cleared and only the lock note
                ' is removed from GSPINFO; any other text there stays.
                If CBool(FBHashGetProgrammParameter("VorgangSperrenBisKomplett", FBProgramParameterType.BOOLEAN)) Then
                    BPSpecialObjectVorgangAnlegen.DataSet.Fields("GSPKZ").Value = False
                    BPSpecialObjectVorgangAnlegen.DataSet.Fields("GSPINFO").Value = BPSpecialObjectVorgangAnlegen.DataSet.Fields("GSPINFO").AsString.Replace("Vorgang noch nicht komplett eingelesen durch ShopConnectFlex", "")
                End If
                ' Buchen and Berechnen each follow their own setting, in this order, before the
                ' single Post. A failure in any of them cancels the whole finishing edit.
                If CBool(FBHashGetProgrammParameter("VorgangBuchen", FBProgramParameterType.BOOLEAN)) Then BPSpecialObjectVorgangAnlegen.Buchen()
                If CBool(FBHashGetProgrammParameter("VorgangPreisNeuBerechnen", FBProgramParameterType.BOOLEAN)) Then BPSpecialObjectVorgangAnlegen.Berechnen()
                BPSpecialObjectVorgangAnlegen.Post()
            Catch ex As Exception
                BPSpecialObjectVorgangAnlegen.Cancel()
                Meldungen &= "Beleg " & BelegNr & " (Bestellung " & OrderID & ") abschließen: " & ex.Message
            End Try
        End If
        ' Only a non-empty message is logged; the same text, trimmed, goes back for the status
        ' list.
        If Meldungen <> "" Then Protokoll.WriteErrorEntry("BPSonderArtNr_Anlegen60: " & Meldungen)
        Return Meldungen.Trim
    End Function

End Module
