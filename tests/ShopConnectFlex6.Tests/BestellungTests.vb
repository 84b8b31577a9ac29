Imports System.Reflection
Imports System.Windows.Forms
Imports ShopConnectFlex6
Imports Xunit

''' <summary>
''' Order download (sync view, Down → jetzt abgleichen): the shop replacement's orders become ERP
''' documents with their positions in a copy of the ERP stand-in's data, and the lines get their CS_SC6
''' markers, as the program runs it after sign-in on its own migrated database.
''' </summary>
Public Class BestellungTests

    Private Const Shop As String = "shop_bestellungtests"
    Private ReadOnly Erp As String = Path.Combine(Path.GetTempPath(), "sc6_bpnt_" & Guid.NewGuid.ToString("N") & ".xml")

    Public Sub New()
        NeueDatenbank()
        File.Copy(Path.Combine(Projektordner, "stubs", "BpNT", "BpNT.xml"), Erp)
        Environment.SetEnvironmentVariable("BPNT_DATA", Erp)
        ShopDatenbank(Shop)
    End Sub

    ''' <summary>Signs in as the login window does, sets the order mappings (the line price only with Preis) and runs Down in the sync view Anzahl times, Zwischendurch before each further run.</summary>
    Private Shared Sub Down(Optional Anzahl As Integer = 1, Optional Zwischendurch As Action = Nothing, Optional Preis As Boolean = True)
        ' every box on the way (migration notice, DEMO question, errors) is answered with OK
        Using Api As New ShopApi(Shop), Antwort As New Meldungen("OK"), Login As New FrmLogin
            Datenbank_auf_Updates_Pruefen()
            Login.TxtBPFirmenname.Text = "Muster GmbH"
            Login.ComboBPMandant.Text = "MUSTER"
            Login.TxtBPAnmeldename.Text = "Admin"
            Login.TxtBPKennwort.Text = "geheim"
            GetType(FrmLogin).GetMethod("CmdOK_Click", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(Login, {Nothing, Nothing})
            Dim Haupt As FrmHauptForm = Application.OpenForms.OfType(Of FrmHauptForm).Single()
            Try
                CSProgrammLizenz.LizenzIstGueltig = True
                Using Pruefung As New FrmVoraussetzungenPrüfen
                    Assert.True(Pruefung.Voraussetzungen_Pruefen())
                End Using
                FBSetProgrammParameter("HauptspracheID", FBProgramParameterType.STRING, "2fbb5fe2e29a4d70aa5854ce7ce3e20b")
                Zuweisung("VORGANG", "ART", "INTEGER", "21")
                Zuweisung("VORGANG", "WSHOPID", "STRING", "order.order_id")
                Zuweisung("VORGANGPOSITION", "ARTNR", "STRING", "CS_JSON_GetStringValue (""productNumber"", orderlineitem.orderlineitem_payload)")
                Zuweisung("VORGANGPOSITION", "MGE", "DOUBLE", "orderlineitem.orderlineitem_quantity")
                If Preis Then Zuweisung("VORGANGPOSITION", "EPRST", "DOUBLE", "orderlineitem.orderlineitem_unit_price")
                Zuweisung("VORGANGPOSITION", "IKLSTKZ", "BOOLEAN", "true")
                ' the row the database set-up gives every new database: lines on invoice or paid only
                Zuweisung("VORGANGPOSITION", "sc6_abholung", "BOOLEAN",
                          "If(orderlineitem.ordertransaction_payment_method_id=SWZahlart:Rechnung,true,orderlineitem.ordertransaction_state_id=SWBezahlstatus:Bezahlt)")
                ' older than the days a line that is not taken over is checked again, dated on the 20th (read as dd.mm.yyyy under de-DE)
                MySQLExecuteSQLNonQuery("update `order` set order_date_time = date_format(now() - interval 2 month, '%Y-%m-20 11:00:00');", False)

                Haupt.ToolStripMenuItemAbgleichen.PerformClick()
                Dim Abgleich As FrmAbgleich = CType(AnzeigeFormular, FrmAbgleich)
                For i = 1 To Anzahl
                    Dim Ende As Date = Now.AddSeconds(60)
                    Do Until Abgleich.CmdDownload.Enabled OrElse Now > Ende
                        Application.DoEvents()
                    Loop
                    If i > 1 AndAlso Zwischendurch IsNot Nothing Then Zwischendurch()
                    Abgleich.CmdDownload.PerformClick()
                Next
            Finally
                ' closing the main window ends the program, so it is only disposed
                Haupt.Dispose()
            End Try
        End Using
    End Sub

    ''' <summary>A table of the ERP data as Post wrote it back.</summary>
    Private Function Saetze(Tabelle As String) As IEnumerable(Of XElement)
        Return XDocument.Load(Erp).Root.Elements("Tabelle").Single(Function(t) t.@Name = Tabelle).Elements("Satz")
    End Function

    <Fact>
    Public Sub Down_legt_die_bezahlten_Bestellungen_als_Vorgang_an_und_merkt_jede_Position()
        Down()

        ' order 10001 (invoice, paid) is the new document; order 10000 (paid in advance, open) is not taken over
        Dim Vorgang As XElement = Saetze("Vorgang").Single(Function(s) s.@WSHOPID = "e0000000000000000000000000000002")
        Assert.Equal("21", Vorgang.@Art)
        Assert.Equal({"SW10001 1 20 True", "SW10002 1 10 True"},
                     Saetze("VorgangPosition").Where(Function(s) s.@BelegNr = Vorgang.@BelegNr).Select(Function(s) s.@ArtNr & " " & s.@Mge & " " & s.@EPr & " " & s.@IklStKz).ToArray())
        Assert.Empty(Saetze("Vorgang").Where(Function(s) s.@WSHOPID = "e0000000000000000000000000000001"))
        Assert.Equal("BPBELEGNR:" & Vorgang.@BelegNr, MySQLGetStringVALUE("select reference from CS_SC6 where swtable='order' and swid='e0000000000000000000000000000002';"))
        Assert.Equal("e5000000000000000000000000000001=BELEGNR:OHNE,e5000000000000000000000000000002=BELEGNR:" & Vorgang.@BelegNr & ",e5000000000000000000000000000003=BELEGNR:" & Vorgang.@BelegNr,
                     MySQLGetStringVALUE("select group_concat(concat(swid,'=',reference) order by swid) from CS_SC6 where swtable='orderlineitem';"))
        MySQLVerbindung_Trennen()
    End Sub

    <Fact>
    Public Sub Down_ohne_Preiszuweisung_laesst_den_Positionen_den_Preis_des_ERP()
        Down(Preis:=False)

        Dim Vorgang As XElement = Saetze("Vorgang").Single(Function(s) s.@WSHOPID = "e0000000000000000000000000000002")
        Assert.Equal({"SW10001", "SW10002"}, Saetze("VorgangPosition").Where(Function(s) s.@BelegNr = Vorgang.@BelegNr).Select(Function(s) s.@ArtNr).ToArray())
        Assert.DoesNotContain("-1", Saetze("VorgangPosition").Where(Function(s) s.@BelegNr = Vorgang.@BelegNr).Select(Function(s) s.@EPr))
        MySQLVerbindung_Trennen()
    End Sub

    ''' <summary>The shipping article in the ERP; Vorgang ▸ Sonderartikelnummern row 1 and Vorgang ▸ Allgemein: lock until complete, post, recalculate.</summary>
    Private Sub Versandposition_einstellen()
        Dim Daten As XDocument = XDocument.Load(Erp)
        Daten.Root.Elements("Tabelle").Single(Function(t) t.@Name = "Artikel").Add(New XElement("Satz", New XAttribute("ID", "7"), New XAttribute("ArtNr", "VERSAND"), New XAttribute("StSchl", "1")))
        Daten.Save(Erp)
        Using Seite As New FrmEinstSyncVorgangSonderArtNr
            Seite.Show()
            Application.DoEvents()
            Seite.txtSonderArtNr1.Text = "if(order.order_shipping_total=0,'','VERSAND')"
            Seite.txtSonderArtMenge1.Text = "1"
            Seite.txtSonderArtPreis1.Text = "order.order_shipping_total"
            Seite.Close()
        End Using
        For Each Name In {"VorgangSperrenBisKomplett", "VorgangBuchen", "VorgangPreisNeuBerechnen"}
            FBSetProgrammParameter(Name, FBProgramParameterType.BOOLEAN, True)
        Next
    End Sub

    <Fact>
    Public Sub Down_schliesst_den_vollstaendigen_Vorgang_mit_Versandposition_einmal_ab()
        Versandposition_einstellen()

        Down(Anzahl:=2)

        ' order 10001's two lines and its shipping line, once; unlocked, posted, its total the sum of the lines
        Dim Vorgang As XElement = Saetze("Vorgang").Single(Function(s) s.@WSHOPID = "e0000000000000000000000000000002")
        Assert.Equal({"SW10001 1 20", "SW10002 1 10", "VERSAND 1 5"},
                     Saetze("VorgangPosition").Where(Function(s) s.@BelegNr = Vorgang.@BelegNr).Select(Function(s) s.@ArtNr & " " & s.@Mge & " " & s.@EPr).ToArray())
        Assert.Equal("False True 35 ", Vorgang.@GSPKZ & " " & Vorgang.@GebuchtKz & " " & Vorgang.@GPreisBt & " " & Vorgang.@GSPINFO)
        Assert.Equal("SONDERARTNR:" & Vorgang.@BelegNr, MySQLGetStringVALUE("select group_concat(reference) from CS_SC6 where swtable='sonderartnr_order' and swid='e0000000000000000000000000000002';"))
        MySQLVerbindung_Trennen()
    End Sub

    <Fact>
    Public Sub Down_vervollstaendigt_einen_Vorgang_spaeter_mit_dem_Versand_seiner_eigenen_Bestellung()
        Versandposition_einstellen()
        ' both orders paid; 10000 (shipping 1.11) names an article the ERP lacks, 10001 (shipping 8.88) is read after it
        MySQLExecuteSQLNonQuery("update `order` set shipping_total = if(order_number = '10000', 1.11, 8.88);", False)
        MySQLExecuteSQLNonQuery("update order_transaction set state_id = unhex('b3000000000000000000000000000003');", False)
        MySQLExecuteSQLNonQuery("update order_line_item set payload = replace(payload, 'SW10001', 'SW10009') where order_id = unhex('e0000000000000000000000000000001');", False)

        ' before the second Down the line names a known article, so 10000 is completed there
        Down(2, Sub() MySQLExecuteSQLNonQuery("update order_line_item set payload = replace(payload, 'SW10009', 'SW10001');", False))

        Dim Vorgang As XElement = Saetze("Vorgang").Single(Function(s) s.@WSHOPID = "e0000000000000000000000000000001")
        Assert.Equal({"SW10001 2 20", "VERSAND 1 1.11"},
                     Saetze("VorgangPosition").Where(Function(s) s.@BelegNr = Vorgang.@BelegNr).Select(Function(s) s.@ArtNr & " " & s.@Mge & " " & s.@EPr).ToArray())
        Assert.Equal("False True", Vorgang.@GSPKZ & " " & Vorgang.@GebuchtKz)
        MySQLVerbindung_Trennen()
    End Sub

End Class
