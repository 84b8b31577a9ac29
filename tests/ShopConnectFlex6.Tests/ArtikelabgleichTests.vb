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
    End Sub

    ''' <summary>The field lists of the mapping editors for these shop tables, then the formulas typed into them.</summary>
    Private Shared Sub Zuweisungen(Quelltabelle As String, Zieltabelle As String, Sprachen As List(Of String), ParamArray Formeln As String())
        Assert.True(Feldzuweisungsliste_SW_aktualisieren(Quelltabelle, New List(Of String) From {Zieltabelle}, Sprachen))
        For i = 0 To Formeln.Length - 1 Step 2
            Assert.True(FBExecuteSQLNonQuery("update Feldzuweisungen set Feldzuweisung='" & Formeln(i + 1).Replace("'", "''") & "', Inaktiv='False' " &
                                             "where Zieltabelle='" & Zieltabelle & "' and Feldname='" & Formeln(i) & "';"))
        Next
    End Sub

    ''' <summary>Opens the sync view, then runs the category, the article or the customer price phase's worker as CmdUpload_Click does (status LAEUFT, wait); gives the phase's end state.</summary>
    Private Shared Function Phase(Kategorien As Boolean, Optional Preise As Boolean = False) As BGW_Status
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
            Else
                BGWUP_Artikel_Status = BGW_Status.LAEUFT
            End If
            Dim Zustand = Function() If(Preise, BGWUP_IndivPreise_Status, If(Kategorien, BGWUP_ArtikelKategorien_Status, BGWUP_Artikel_Status))
            Dim Worker = If(Preise, Ansicht.BGWUP_IndivPreise, If(Kategorien, Ansicht.BGWUP_ArtikelKategorien, Ansicht.BGWUP_Artikel))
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

        Assert.Equal(BGW_Status.FERTIG, Phase(Kategorien:=False, Preise:=True))

        ' the view keeps the module (the shop has vio_customer_price); 10001's gross 22 for A-200 from 1 piece, net at the article's 19 %
        Assert.True(CSProgrammLizenz.ModulKundenspezifischePreise)
        Assert.Equal("D0000000000000000000000000000002|A-200|1||18.49",
                     MySQLGetStringVALUE("select group_concat(concat(hex(v.customer_id),'|',p.product_number,'|',v.quantity_start,'|',coalesce(v.quantity_end,''),'|'," &
                                         "round(json_extract(v.price,'$'),2))) from vio_customer_price v join product p on p.id=v.product_id;"))
    End Sub

End Class

