Imports System.Windows.Forms
Imports ShopConnectFlex6
Imports Xunit

''' <summary>
''' The article upload ("Up – jetzt abgleichen") as the sync view runs its phases: the view opened
''' behind the licence, then a phase's BackgroundWorker started and waited for as CmdUpload_Click
''' does, against a copy of the ERP stand-in's data, the program's own Firebird database, the shop
''' replacement's database "shop_artikelabgleich" and its API on 127.0.0.1:443.
''' </summary>
Public Class ArtikelabgleichTests
    Implements IDisposable

    Private Const Datenbank As String = "shop_artikelabgleich"
    Private Const Deutsch As String = "2fbb5fe2e29a4d70aa5854ce7ce3e20b"
    Private Const Englisch As String = "a0000000000000000000000000000002"
    Private ReadOnly Shop As ShopApi

    Public Sub New()
        NeueDatenbank()
        Dim Kopie As String = Path.Combine(Path.GetTempPath(), "sc6_bpnt_" & Guid.NewGuid.ToString("N") & ".xml")
        File.Copy(Path.Combine(Projektordner, "stubs", "BpNT", "BpNT.xml"), Kopie)
        Environment.SetEnvironmentVariable("BPNT_DATA", Kopie)
        ShopDatenbank(Datenbank)
        Shop = New ShopApi(Datenbank)

        ' what the settings pages store besides the shop access: crypto ID, main language and currency; no price rules
        FBSetProgrammParameter("IDCRYPTO", FBProgramParameterType.STRING, "ab12cd34ef56ab78cd9")
        FBSetProgrammParameter("HauptspracheID", FBProgramParameterType.STRING, Deutsch)
        FBSetProgrammParameter("HauptwaehrungID", FBProgramParameterType.STRING, "b7d2554b0ce847cd82f3ac9bd1c0dfca")
        FBSetProgrammParameter("NeverUsePriceRules", FBProgramParameterType.BOOLEAN, True)
        FBHashProgrammParameter.Clear()
        HauptspracheID = ""

        ' the start: the program's database brought to its current version (its notice answered), the precheck's assignment table in the shop
        Using Boxen As New Meldungen("OK")
            Datenbank_auf_Updates_Pruefen()
        End Using
        Assert.True(Shopware6_Check_CS_SC6_Table())
        ' sign-in: the ERP and its tables as the login window opens them
        Assert.True(BPInitialisieren("Admin", "geheim", "MUSTER", "Muster GmbH", "NEXT"))
        Using Login As New FrmLogin
            Assert.True(Login.BP_Tabellen_Initialisieren())
        End Using
        CSProgrammLizenz.LizenzIstGueltig = True
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Shop.Dispose()
        MySQLVerbindung_Trennen()
        CSProgrammLizenz.LizenzIstGueltig = False
        CSProgrammLizenz.ModulKundenspezifischePreise = False
        CSProgrammLizenz.EnterpriseEdition = False
    End Sub

    ''' <summary>The field lists of the mapping editors for these shop tables, then the formulas typed into them.</summary>
    Private Shared Sub Zuweisungen(Quelltabelle As String, Zieltabelle As String, Sprachen As List(Of String), ParamArray Formeln As String())
        Assert.True(Feldzuweisungsliste_SW_aktualisieren(Quelltabelle, New List(Of String) From {Zieltabelle}, Sprachen))
        For i = 0 To Formeln.Length - 1 Step 2
            Assert.True(FBExecuteSQLNonQuery("update Feldzuweisungen set Feldzuweisung='" & Formeln(i + 1).Replace("'", "''") & "', Inaktiv='False' " &
                                             "where Zieltabelle='" & Zieltabelle & "' and Feldname='" & Formeln(i) & "';"))
        Next
    End Sub

    ''' <summary>
    ''' Opens the sync view, then runs the category, the article, the customer price or the stock phase's worker as CmdUpload_Click does (status LAEUFT, wait);
    ''' with Medien then ticks "Media Warteschlange abarbeiten" and waits until the queue is empty. Gives the phase's end state.
    ''' </summary>
    Private Shared Function Phase(Kategorien As Boolean, Optional Preise As Boolean = False, Optional Medien As Boolean = False, Optional Lager As Boolean = False) As BGW_Status
        Using Ansicht As New FrmAbgleich, Boxen As New Meldungen("OK")
            Dim Bereit As Boolean
            AddHandler Ansicht.Shown, Sub() Bereit = True
            Ansicht.Show()
            Do Until Bereit
                Application.DoEvents()
            Loop
            If Preise Then
                BGWUP_IndivPreise_Status = BGW_Status.LAEUFT
            ElseIf Kategorien Then
                BGWUP_ArtikelKategorien_Status = BGW_Status.LAEUFT
            ElseIf Lager Then
                BGWUP_LagerundUmsatz_Status = BGW_Status.LAEUFT
            Else
                BGWUP_Artikel_Status = BGW_Status.LAEUFT
            End If
            Dim Zustand = Function() If(Preise, BGWUP_IndivPreise_Status, If(Kategorien, BGWUP_ArtikelKategorien_Status, If(Lager, BGWUP_LagerundUmsatz_Status, BGWUP_Artikel_Status)))
            Dim Worker = If(Preise, Ansicht.BGWUP_IndivPreise, If(Kategorien, Ansicht.BGWUP_ArtikelKategorien, If(Lager, Ansicht.BGWUP_LagerUndUmsatz, Ansicht.BGWUP_Artikel)))
            ' the view's progress handlers read the program's database too; over the Firebird server's one
            ' connection they run after the worker's own work (the embedded engine takes both at once)
            Dim Gearbeitet As Boolean
            AddHandler Worker.DoWork, Sub() Gearbeitet = True
            Worker.RunWorkerAsync()
            Dim Ende = Now.AddMinutes(3)
            Do Until Gearbeitet Or Now > Ende
                Threading.Thread.Sleep(50)
            Loop
            Do While Zustand() = BGW_Status.LAEUFT And Now < Ende
                Application.DoEvents()
            Loop
            If Medien Then
                AnzeigeFormular = Ansicht
                Ansicht.ChkMediaabarbeiten.Checked = True
                Do Until (Not BGW_MediaQueueUpload.IsBusy AndAlso FBGetRecordcount("MEDIAQUEUE", "", Nothing) = 0) Or Now > Ende
                    Application.DoEvents()
                Loop
                Ansicht.ChkMediaabarbeiten.Checked = False
            End If
            Return Zustand()
        End Using
    End Function

    <Fact>
    Public Sub Kategorien_kommen_mit_ihrem_Namen_aus_dem_ERP_in_den_Shop()
        Zuweisungen("ARTIKELKATEGORIEN", "category", Nothing, "active", "true")
        Zuweisungen("ARTIKELKATEGORIEN", "category_translation", New List(Of String) From {Deutsch}, "name", "ARTIKELKATEGORIEN.Bez")

        Assert.Equal(BGW_Status.FERTIG, Phase(Kategorien:=True))

        ' both ERP categories, the child under its parent, active, named in the main language
        Dim Kueche = GenerateIDfromBPID(BPTabellenname_Auswahl.ARTIKELKATEGORIEN, 1, "ab12cd34ef56ab78cd9", 1)
        Dim Tischkultur = GenerateIDfromBPID(BPTabellenname_Auswahl.ARTIKELKATEGORIEN, 2, "ab12cd34ef56ab78cd9", 1)
        Assert.Equal("Küche", MySQLGetStringVALUE("select name from category_translation where category_id=unhex('" & Kueche & "') and language_id=unhex('" & Deutsch & "');"))
        Assert.Equal("Tischkultur|1|" & Kueche.ToUpper, MySQLGetStringVALUE("select concat(t.name,'|',c.active,'|',hex(c.parent_id)) from category c join category_translation t on t.category_id=c.id where c.id=unhex('" & Tischkultur & "');"))

        ' all categories resent (Zeiten), over an integer custom field of the shop that Küche holds empty: the text stays
        FBSetProgrammParameter("RedoArtikelkategorien", FBProgramParameterType.BOOLEAN, True)
        FBSetProgrammParameter("RedoArtikelkategorienDatum", FBProgramParameterType.DATE, "01.01.2000")
        Assert.True(MySQLExecuteSQLNonQuery("insert into custom_field (id, name, type, created_at) values (unhex('a5000000000000000000000000000001'), 'Kategorienummer', 'int', now());", False))
        Assert.True(MySQLExecuteSQLNonQuery("update category_translation set custom_fields='{""Kategorienummer"": """"}' where category_id=unhex('ab12cd34ef56ab78cd90020000000001');", False))
        Assert.Equal(BGW_Status.FERTIG, Phase(Kategorien:=True))
        Assert.Equal("""""", MySQLGetStringVALUE("select json_extract(custom_fields,'$.Kategorienummer') from category_translation where category_id=unhex('ab12cd34ef56ab78cd90020000000001') and language_id=unhex('" & Deutsch & "');"))
    End Sub

    <Fact>
    Public Sub Artikel_kommen_mit_Nummer_Name_Steuer_Bestand_und_Hersteller_in_den_Shop()
        Zuweisungen("ARTIKEL", "product", Nothing,
                    "product_number", "ARTIKEL.ARTNR", "stock", "ARTIKEL_LAGER_1.Bstd", "active", "true", "product_manufacturer_id", "ARTIKEL.HstAdrNr",
                    "tax_id", "if(ARTIKEL.StSchl=2,'a2000000000000000000000000000007','a2000000000000000000000000000019')",
                    "SC6_PREISBRUTTO", "ARTIKEL.Vk0__PreisBt", "SC6_PREISNETTO", "ARTIKEL.Vk0__PreisNt", "SC6_WÄHRUNG", "Währung:EUR")
        Zuweisungen("ARTIKEL", "product_translation", New List(Of String) From {Deutsch, Englisch}, "name", "ARTIKEL.KuBez1")
        Zuweisungen("HERSTELLER", "product_manufacturer_translation", New List(Of String) From {Deutsch}, "name", "ADRESSEN.SuchBeg")

        Assert.Equal(BGW_Status.FERTIG, Phase(Kategorien:=False))

        ' the three flagged articles; the stock from the ERP's warehouse 1, the manufacturer from the article's manufacturer address,
        ' the standard price in the shop's euro
        Assert.Equal("A-100|Kaffeebecher weiß|120|A2000000000000000000000000000019|LIEFERANT|4.9|4.12," &
                     "A-200|Teekanne 1l|8|A2000000000000000000000000000019|LIEFERANT|24.5|20.59," &
                     "B'400|Geschenkset|5|A2000000000000000000000000000019||39|32.77",
                     MySQLGetStringVALUE("select group_concat(concat(p.product_number,'|',t.name,'|',p.stock,'|',hex(p.tax_id),'|',coalesce(m.name,''),'|'," &
                                         "json_extract(p.price,'$.cb7d2554b0ce847cd82f3ac9bd1c0dfca.gross'),'|',json_extract(p.price,'$.cb7d2554b0ce847cd82f3ac9bd1c0dfca.net')) order by p.product_number) " &
                                         "from product p join product_translation t on t.product_id=p.id and t.language_id=unhex('" & Deutsch & "') " &
                                         "left join product_manufacturer_translation m on m.product_manufacturer_id=p.product_manufacturer_id and m.language_id=t.language_id " &
                                         "where p.product_number not like 'SW%';"))
    End Sub

    <Fact>
    Public Sub Bilder_von_Artikel_und_Kategorie_kommen_ueber_die_Medienwarteschlange_in_den_Shop()
        Zuweisungen("ARTIKELKATEGORIEN", "category", Nothing, "active", "true", "SC6_BILD", "ARTIKELKATEGORIEN.Bild + ARTIKELKATEGORIEN.Bez")
        Zuweisungen("ARTIKELKATEGORIEN", "category_translation", New List(Of String) From {Deutsch}, "name", "ARTIKELKATEGORIEN.Bez")
        Assert.Equal(BGW_Status.FERTIG, Phase(Kategorien:=True, Medien:=True))
        Zuweisungen("ARTIKEL", "product", Nothing, "product_number", "ARTIKEL.ARTNR", "active", "true", "tax_id", "'a2000000000000000000000000000019'")
        Zuweisungen("ARTIKEL", "product_translation", New List(Of String) From {Deutsch, Englisch}, "name", "ARTIKEL.KuBez1")
        ' picture 1's default taken over, as the mapping editor's button does
        Assert.True(FBExecuteSQLNonQuery("update Feldzuweisungen set Feldzuweisung=Vorgabe, Inaktiv='False' where Zieltabelle='product' and Feldname='SC6_BILD01';"))

        Assert.Equal(BGW_Status.FERTIG, Phase(Kategorien:=False, Medien:=True))

        ' A-100 and category 1 have a PNG in the ERP's picture field Bild; A-200 has none
        Assert.Equal("A-100|png|0|1", MySQLGetStringVALUE("select group_concat(concat(p.product_number,'|',m.file_extension,'|',pm.position,'|',p.product_media_id=pm.id)) " &
                                                         "from product p join product_media pm on pm.product_id=p.id join media m on m.id=pm.media_id;"))
        Dim Kueche = GenerateIDfromBPID(BPTabellenname_Auswahl.ARTIKELKATEGORIEN, 1, "ab12cd34ef56ab78cd9", 1)
        Assert.Equal("png", MySQLGetStringVALUE("select m.file_extension from category c join media m on m.id=c.media_id where c.id=unhex('" & Kueche & "');"))
    End Sub

    <Fact>
    Public Sub Staffelpreise_Autofill_fuellt_die_Mengen_und_jede_Staffel_kommt_in_den_Shop()
        Zuweisungen("ARTIKEL", "product", Nothing,
                    "product_number", "ARTIKEL.ARTNR", "active", "true", "tax_id", "'a2000000000000000000000000000019'",
                    "SC6_PREISBRUTTO", "ARTIKEL.Vk0__PreisBt", "SC6_PREISNETTO", "ARTIKEL.Vk0__PreisNt", "SC6_WÄHRUNG", "Währung:EUR")
        Zuweisungen("ARTIKEL", "product_translation", New List(Of String) From {Deutsch, Englisch}, "name", "ARTIKEL.KuBez1")
        FBSetProgrammParameter("NeverUsePriceRules", FBProgramParameterType.BOOLEAN, False)
        FBHashProgrammParameter.Clear()
        ' Artikel ▸ Staffelpreise: the rule "Alle Kunden" (selected first), price group "0 - Endkunde", Prozentrabatt, the autofill answered Yes
        Using Seite As New FrmEinstSyncArtikPreise, Antwort As New Meldungen("Yes")
            Seite.Show()
            Application.DoEvents()
            Seite.ComboVerkaufspreisgruppe.SelectedIndex = 0
            Seite.RadProzentrabatt.Checked = True
            Seite.CmdVerkaufspreisgruppeAutofill.PerformClick()
            Seite.TxtPreisregelArtikelbedingung.Text = "true"
            Seite.Close()
        End Using

        Assert.Equal(BGW_Status.FERTIG, Phase(Kategorien:=False))

        ' A-200's discount tiers from 1, 10 and 50 pieces (the demo client enables three)
        Assert.Equal("1-9|10-49|50-", MySQLGetStringVALUE("select group_concat(concat(pp.quantity_start,'-',coalesce(pp.quantity_end,'')) order by pp.quantity_start separator '|') " &
                                                          "from product_price pp join product p on p.id=pp.product_id where p.product_number='A-200';"))
    End Sub

    ''' <summary>Puts the ERP's article dataset on A-100.</summary>
    Private Shared Sub A100_suchen()
        BPArtikel.Indices("Nr").Select()
        BPArtikel.SetKey()
        BPArtikel.Fields("ArtNr").AsString = "A-100"
        Assert.True(BPArtikel.GotoKey())
    End Sub

    ''' <summary>The ERP article A-100 changed as in the ERP's article window: its fields set, then saved (the new LtzAend marks it changed).</summary>
    Private Shared Sub Artikel_aendern(ParamArray Werte As Object())
        A100_suchen()
        BPArtikel.Edit()
        For i = 0 To Werte.Length - 1 Step 2
            BPArtikel.Fields(CStr(Werte(i))).Value = Werte(i + 1)
        Next
        BPArtikel.Post()
    End Sub

    <Fact>
    Public Sub Zweiter_Upload_sendet_den_geaenderten_Preis_aus_dem_ERP()
        Zuweisungen("ARTIKEL", "product", Nothing,
                    "product_number", "ARTIKEL.ARTNR", "active", "true", "tax_id", "'a2000000000000000000000000000019'",
                    "SC6_PREISBRUTTO", "ARTIKEL.Vk0__PreisBt", "SC6_PREISNETTO", "ARTIKEL.Vk0__PreisNt", "SC6_WÄHRUNG", "Währung:EUR")
        Zuweisungen("ARTIKEL", "product_translation", New List(Of String) From {Deutsch, Englisch}, "name", "ARTIKEL.KuBez1")
        Assert.Equal(BGW_Status.FERTIG, Phase(Kategorien:=False))
        Artikel_aendern("Vk0.PreisBt", 7.5, "Vk0.PreisNt", 6.3)

        Assert.Equal(BGW_Status.FERTIG, Phase(Kategorien:=False))

        Assert.Equal("A-100|7.5|6.3,A-200|24.5|20.59", MySQLGetStringVALUE("select group_concat(concat(product_number,'|',json_extract(price,'$.cb7d2554b0ce847cd82f3ac9bd1c0dfca.gross'),'|'," &
                                                                           "json_extract(price,'$.cb7d2554b0ce847cd82f3ac9bd1c0dfca.net')) order by product_number) from product where product_number like 'A-%';"))
    End Sub

    <Fact>
    Public Sub Zubehoer_kommt_ueber_die_Wartetabelle_an_seiner_Position_ins_Cross_Selling()
        Zuweisungen("ARTIKEL", "product", Nothing, "product_number", "ARTIKEL.ARTNR", "active", "true", "tax_id", "'a2000000000000000000000000000019'")
        Zuweisungen("ARTIKEL", "product_translation", New List(Of String) From {Deutsch, Englisch}, "name", "ARTIKEL.KuBez1")

        Assert.Equal(BGW_Status.FERTIG, Phase(Kategorien:=False))
        ' as CmdUpload_Click goes on after the article phase
        Assert.True(Shopware6_Wartetabelle_abarbeiten())

        ' A-200 is A-100's first accessory in the ERP; A-200 is uploaded after A-100, so the link waits in the queue first
        Assert.Equal("A-100|A-200|1", MySQLGetStringVALUE("select group_concat(concat(h.product_number,'|',z.product_number,'|',a.position)) from product_cross_selling_assigned_products a " &
                                                          "join product_cross_selling c on c.id=a.cross_selling_id join product h on h.id=c.product_id join product z on z.id=a.product_id;"))
    End Sub

    <Fact>
    Public Sub Enterprise_erster_Upload_legt_neue_Artikel_mit_allen_Sprachen_an()
        ' Enterprise page: Produkt Stammdaten, Produkt Sprachen, Lieferzeit und Lagerbestand über MySQL
        CSProgrammLizenz.EnterpriseEdition = True
        For Each Name In {"EntUpdateArtUseMySQL", "EntUpdateArtTranslateUseMySQL", "EntUpdateArtDelTimeStockUseMySQL"}
            FBSetProgrammParameter(Name, FBProgramParameterType.BOOLEAN, True)
        Next
        FBHashProgrammParameter.Clear()
        Zuweisungen("ARTIKEL", "product", Nothing, "product_number", "ARTIKEL.ARTNR", "active", "true", "tax_id", "'a2000000000000000000000000000019'")
        Zuweisungen("ARTIKEL", "product_translation", New List(Of String) From {Deutsch, Englisch}, "name", "ARTIKEL.KuBez1")

        Assert.Equal(BGW_Status.FERTIG, Phase(Kategorien:=False))

        Assert.Equal("A-100:2,A-200:2,B'400:2", MySQLGetStringVALUE("select group_concat(concat(p.product_number,':',(select count(*) from product_translation t where t.product_id=p.id)) order by p.product_number) " &
                                                                    "from product p where p.product_number not like 'SW%';"))
        ' with the category links switched off, a product update that finds no product is an error
        FBSetProgrammParameter("ArtikelZuKategoriezuweisung_Deaktivieren", FBProgramParameterType.BOOLEAN, True)
        FBHashProgrammParameter.Clear()
        Assert.Equal("!", Shopware6_Product_Update_MySQL("ab12cd34ef56ab78cd90010000000099", Deutsch, New SortedDictionary(Of String, Object) From {{"b_active", "True"}}))
    End Sub

    <Fact>
    Public Sub Lagerabgleich_setzt_den_Bestand_gibt_Abverkaufsartikel_wieder_frei_und_haelt_den_Zeitpunkt_bei_Fehlern()
        Zuweisungen("ARTIKEL", "product", Nothing, "product_number", "ARTIKEL.ARTNR", "stock", "ARTIKEL_LAGER_1.Bstd", "active", "true", "tax_id", "'a2000000000000000000000000000019'")
        Zuweisungen("ARTIKEL", "product_translation", New List(Of String) From {Deutsch, Englisch}, "name", "ARTIKEL.KuBez1")
        Assert.Equal(BGW_Status.FERTIG, Phase(Kategorien:=False))
        ' A-100 sold out as a closeout article; Enterprise page: Lieferzeit und Lagerbestand über MySQL; the stock movements since the end of January
        Assert.True(MySQLExecuteSQLNonQuery("update product set stock=0, available_stock=0, available=0, is_closeout=1 where product_number='A-100';", False))
        CSProgrammLizenz.EnterpriseEdition = True
        FBSetProgrammParameter("EntUpdateArtDelTimeStockUseMySQL", FBProgramParameterType.BOOLEAN, True)
        FBSetProgrammParameter("SYNCZEIT_ARTIKLAGER_LTZERFOLG", FBProgramParameterType.DATE, "31.01.2026")
        FBHashProgrammParameter.Clear()

        Assert.Equal(BGW_Status.FERTIG, Phase(Kategorien:=False, Lager:=True))
        Assert.Equal("120|1", MySQLGetStringVALUE("select concat(stock,'|',available) from product where product_number='A-100';"))

        ' the same window again over the API with a wrong API password: nothing is set, the last success stays
        CSProgrammLizenz.EnterpriseEdition = False
        FBSetProgrammParameter("SYNCZEIT_ARTIKLAGER_LTZERFOLG", FBProgramParameterType.DATE, "31.01.2026")
        FBSetProgrammParameter("APIPASSWORD", FBProgramParameterType.PASSWORD, "falsch")
        FBHashProgrammParameter.Clear()
        Shopware6_ExpireToken = DateAdd(DateInterval.Hour, -2, Now)
        Phase(Kategorien:=False, Lager:=True)
        Assert.Equal(#1/31/2026#, CDate(FBGetProgrammParameter("SYNCZEIT_ARTIKLAGER_LTZERFOLG", FBProgramParameterType.DATE)))
    End Sub

    <Fact>
    Public Sub BPFelder_Seite_waehlt_das_Artikelfeld_in_das_der_Upload_die_Shop_URL_schreibt()
        ' Einstellungen → büro+ Felder: the article's text field ShopURL chosen, then another page opened (the page stores on leaving)
        Dim Fenster As FrmEinstAllgemein = Einstellungen_oeffnen()
        Try
            Knoten_klicken(Fenster, "DB_BPFELDER")
            Dim Seite As FrmEinstAllgBPFelder = CType(Einstform, FrmEinstAllgBPFelder)
            Assert.Contains("WSHOPKZ", Seite.ComboBPArtikel_WebshopkennzeichenIndexfeld.Items.Cast(Of String))
            Seite.ComboSWArtURL_in_BPArtikel.SelectedItem = "ShopURL"
            Knoten_klicken(Fenster, "DB_ALLGEMEIN")
        Finally
            Fenster.Dispose()
        End Try
        Assert.Equal("ShopURL", FBGetProgrammParameter("SWArtURL_in_BPArtikel").ToString)
        Zuweisungen("ARTIKEL", "product", Nothing, "product_number", "ARTIKEL.ARTNR", "active", "true", "tax_id", "'a2000000000000000000000000000019'")
        Zuweisungen("ARTIKEL", "product_translation", New List(Of String) From {Deutsch, Englisch}, "name", "ARTIKEL.KuBez1")

        Assert.Equal(BGW_Status.FERTIG, Phase(Kategorien:=False))

        A100_suchen()
        Assert.Equal("http://127.0.0.1/detail/" & GenerateIDfromBPID(BPTabellenname_Auswahl.ARTIKEL, 1, "ab12cd34ef56ab78cd9", 1), BPArtikel.Fields("ShopURL").AsString)
    End Sub

    <Fact>
    Public Sub Kundenspezifische_Preise_kommen_netto_in_vio_customer_price()
        Zuweisungen("ARTIKEL", "product", Nothing,
                    "product_number", "ARTIKEL.ARTNR", "stock", "ARTIKEL_LAGER_1.Bstd", "active", "true", "tax_id", "'a2000000000000000000000000000019'",
                    "SC6_PREISBRUTTO", "ARTIKEL.Vk0__PreisBt", "SC6_PREISNETTO", "ARTIKEL.Vk0__PreisNt", "SC6_WÄHRUNG", "Währung:EUR")
        Zuweisungen("ARTIKEL", "product_translation", New List(Of String) From {Deutsch, Englisch}, "name", "ARTIKEL.KuBez1")
        Assert.Equal(BGW_Status.FERTIG, Phase(Kategorien:=False))
        ' the shop customer Erika Musterfrau linked to the contact of ERP address 10001 as the order download links them;
        ' the licence module as the licence check sets it after sign-in
        Assert.True(MySQLExecuteSQLNonQuery("insert into CS_SC6 (csid,swtable,swid,bpid,bptable,reference,swversionid,created_at) " &
                                            "values ('c1','customer','d0000000000000000000000000000002',1,'ANSPRECHPARTNER','BPADRNR:10001','',now());", False))
        CSProgrammLizenz.ModulKundenspezifischePreise = True
        ' 10001's price for A-200 also gets a 5 % discount
        BPAbwArtikelDaten.First()
        BPAbwArtikelDaten.Edit()
        BPAbwArtikelDaten.Fields("Rab0.Sz").Value = 5
        BPAbwArtikelDaten.Post()

        Assert.Equal(BGW_Status.FERTIG, Phase(Kategorien:=False, Preise:=True))

        ' the view keeps the module (the shop has vio_customer_price); 10001's gross 22 for A-200 from 1 piece, net at the article's 19 %,
        ' the discount rate as it is
        Assert.True(CSProgrammLizenz.ModulKundenspezifischePreise)
        Assert.Equal("D0000000000000000000000000000002|A-200|1||18.49|5.00",
                     MySQLGetStringVALUE("select group_concat(concat(hex(v.customer_id),'|',p.product_number,'|',v.quantity_start,'|',coalesce(v.quantity_end,''),'|'," &
                                         "round(json_extract(v.price,'$'),2),'|',round(v.discount,2))) from vio_customer_price v join product p on p.id=v.product_id;"))
    End Sub

End Class

