Imports System.Reflection
Imports System.Windows.Forms
Imports ShopConnectFlex6
Imports Xunit

''' <summary>
''' Einstellungen → Wartung: jede Seite über ihren Knoten im Einstellungsfenster geöffnet und ihre Knöpfe geklickt, auf
''' einer bis zum Stand des Programms aktualisierten Firebird-Datenbank und der Shopdatenbank "shop_tzg_wartung"; der
''' Status wird über den API-Ersatz des Shops gesetzt (ShopApi, Ports 80/443).
''' </summary>
Public Class WartungTests
    Implements IDisposable

    ''' <summary>
    ''' Name of the shop database that ShopDatenbank rebuilds and ShopApi serves. Because xUnit
    ''' makes a new instance for each Fact, every test starts from a freshly loaded copy.
    ''' </summary>
    Private Const Datenbank As String = "shop_tzg_wartung"
    ''' <summary>
    ''' SQL expression, not a quoted value: it is pasted into the shop inserts below as the
    ''' version_id and product_version_id of product_property and product_media rows.
    ''' </summary>
    Private Const LiveVersion As String = "unhex('0fa91ce3e96a4bc2be4bd9ce752c3425')"
    ''' <summary>
    ''' Stays Nothing until Seite runs, which is why Dispose checks it before disposing.
    ''' </summary>
    Private Fenster As FrmEinstAllgemein

    ''' <summary>
    ''' The order matters. The Firebird file must exist and be connected before its update check
    ''' runs. The update check must finish before ShopDatenbank stores the MySQL settings into it.
    ''' </summary>
    Public Sub New()
        NeueDatenbank()
        Using New Meldungen("OK")
            ' Brings the new Firebird database up to the program's schema. Meldungen answers OK to
            ' every box the update shows, and its timer stops when the Using block ends.
            Datenbank_auf_Updates_Pruefen()
        End Using
        ShopDatenbank(Datenbank)
        ' The same hex value is the language_id of the translations inserted in the property test.
        ' The SQL console test reads it back under PARANAME HAUPTSPRACHEID.
        FBSetProgrammParameter("HauptspracheID", FBProgramParameterType.STRING, "2FBB5FE2E29A4D70AA5854CE7CE3E20B")
        ' Empties the global, so no value left over from an earlier test in the same process is
        ' used.
        HauptspracheID = ""
    End Sub

    ''' <summary>
    ''' Runs after every Fact. It drops the MySQL connection that Seite or ShopBefehle opened, so no
    ''' test inherits it.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        If Fenster IsNot Nothing Then Fenster.Dispose()
        MySQLVerbindung_Trennen()
    End Sub

    ''' <summary>Öffnet das Einstellungsfenster, verbindet mit dem Shop (Schritte 2 bis 4) und klickt den Knoten.</summary>
    Private Function Seite(Of T As Form)(Tag As String) As T
        ' Sets AnzeigeFormular and keeps the window in Fenster for Dispose.
        Fenster = Einstellungen_oeffnen()
        ' An empty string from MySQLConnectToDatabase means success. The credentials come from the
        ' settings that ShopDatenbank wrote in the constructor.
        Assert.Equal("", MySQLConnectToDatabase(GetMySQLZugangsdaten(True), False))
        ' The correction pages read and write CS_SC6, so the check must succeed before any of them
        ' opens.
        Assert.True(Shopware6_Check_CS_SC6_Table())
        Knoten_klicken(Fenster, Tag)
        ' Einstform holds the page the node click opened. If the tag opens a page of another
        ' class, the cast throws InvalidCastException.
        Return CType(Einstform, T)
    End Function

    ''' <summary>Ein Mausklick auf die Zeile der Liste (markiert sie und meldet CellClick).</summary>
    Private Shared Sub Anklicken(Liste As PureComponents.EntrySet.Lists.LightGrid, Zeile As Integer)
        ' LightGrid wraps one DataGridView child. Single throws if there is none or more than one.
        Dim Tabelle As DataGridView = Liste.Controls.OfType(Of DataGridView).Single
        ' Invoking OnCellClick does not select anything, so the row is selected by hand first, as
        ' a real click would do.
        Tabelle.ClearSelection()
        Tabelle.Rows(Zeile).Selected = True
        ' OnCellClick is protected, so it is called through reflection with column 0 of the row.
        GetType(DataGridView).GetMethod("OnCellClick", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(Tabelle, {New DataGridViewCellEventArgs(0, Zeile)})
    End Sub

    ''' <summary>
    ''' Returns the first cell's text of each row, in display order. Tests use it to compare IDs and
    ''' their order.
    ''' </summary>
    Private Shared Function Zeilen(Liste As PureComponents.EntrySet.Lists.LightGrid) As List(Of String)
        Return Liste.Rows.Select(Function(z) z.Cells(0).Text).ToList
    End Function

    <Fact>
    Public Sub Zeiten_speichern_ein_gesetztes_Datum_und_sperren_den_Adressupload_ohne_Modul()
        Dim Zeiten As FrmEinstReorgZeiten = Seite(Of FrmEinstReorgZeiten)("REORG_ZEITEN")
        ' ModulAdressupload is False at the start of each test, because this test resets it in
        ' Finally. Without the module, the address upload date is locked and the hint is shown.
        Assert.False(Zeiten.DtpSYNCZEIT_ADRESSEUP_LTZERFOLG.Enabled)
        Assert.True(Zeiten.LblSYNCZEIT_ADRESSEUP_LTZERFOLGHinweis.Visible)
        Zeiten.dtpSYNCZEIT_ART_LTZERFOLG.Value = #3/4/2025 10:11:12 AM#
        Zeiten.ChkRedoArtikel.Checked = True
        Zeiten.DtpRedoArtikelDatum.Value = #2/1/2024#
        ' Switching to another node is what stores the edited values. The FB reads below would
        ' fail without this click.
        Knoten_klicken(Fenster, "DB_SHOPWARE MySQL")

        ' gelesen unter den Namen, unter denen der Abgleich sie liest
        Assert.Equal(#3/4/2025 10:11:12 AM#, CDate(FBGetProgrammParameter("SYNCZEIT_ART_LTZERFOLG", FBProgramParameterType.DATE, "APPPARAMETER", Nothing)))
        Assert.True(CBool(FBGetProgrammParameter("RedoArtikel", FBProgramParameterType.BOOLEAN, "APPPARAMETER", Nothing)))
        ' Only the date part is compared, so any time part of the stored value does not matter.
        Assert.Equal(#2/1/2024#, CDate(FBGetProgrammParameter("RedoArtikelDatum", FBProgramParameterType.DATE, "APPPARAMETER", Nothing)).Date)

        ' The license flag is process-wide state. Finally puts it back even if an assert fails, so
        ' later tests still see the module off.
        CSProgrammLizenz.ModulAdressupload = True
        Try
            ' Reopening the node makes a new page instance filled from the database, so Zeiten
            ' must be fetched from Einstform again.
            Knoten_klicken(Fenster, "REORG_ZEITEN")
            Zeiten = CType(Einstform, FrmEinstReorgZeiten)
            Assert.Equal(#3/4/2025 10:11:12 AM#, Zeiten.dtpSYNCZEIT_ART_LTZERFOLG.Value)
            Assert.True(Zeiten.DtpRedoArtikelDatum.Enabled)
            Assert.True(Zeiten.DtpSYNCZEIT_ADRESSEUP_LTZERFOLG.Enabled)
        Finally
            CSProgrammLizenz.ModulAdressupload = False
        End Try
    End Sub

    <Fact>
    Public Sub Allgemein_findet_Eigenschaften_ohne_Artikel_und_loescht_ueberzaehlige_Bilder()
        ' Bild 1 ist zugewiesen (Position 0); Artikel SW10001 hat im Shop auch ein Bild auf Position 1
        Assert.True(FBExecuteSQLNonQuery("insert into FELDZUWEISUNGEN (FELDNAME, QUELLTABELLE, FELDZUWEISUNG, INAKTIV) values ('SC6_BILD01', 'ARTIKEL', 'Artikel.Bild1', 'False');", Nothing, ""))
        ' A group Farbe gets two options, Rot and Blau, and only Rot is linked to product c0…01.
        ' Product c0…01 has images at positions 0 and 1, and product c0…02 has one at position 0.
        ' That is one product with an extra image and one option without a product.
        ShopBefehle(
            "insert into property_group (id, created_at) values (unhex('f0000000000000000000000000000001'), now());",
            "insert into property_group_translation (property_group_id, language_id, name) values (unhex('f0000000000000000000000000000001'), unhex('2fbb5fe2e29a4d70aa5854ce7ce3e20b'), 'Farbe');",
            "insert into property_group_option (id, property_group_id) values (unhex('f1000000000000000000000000000001'), unhex('f0000000000000000000000000000001')), (unhex('f1000000000000000000000000000002'), unhex('f0000000000000000000000000000001'));",
            "insert into property_group_option_translation (property_group_option_id, language_id, name) values (unhex('f1000000000000000000000000000001'), unhex('2fbb5fe2e29a4d70aa5854ce7ce3e20b'), 'Rot'), (unhex('f1000000000000000000000000000002'), unhex('2fbb5fe2e29a4d70aa5854ce7ce3e20b'), 'Blau');",
            "insert into product_property values (unhex('c0000000000000000000000000000001'), " & LiveVersion & ", unhex('f1000000000000000000000000000001'));",
            "insert into product_media (id, version_id, product_id, product_version_id, position) values (unhex('f2000000000000000000000000000001'), " & LiveVersion & ", unhex('c0000000000000000000000000000001'), " & LiveVersion & ", 0), " &
                "(unhex('f2000000000000000000000000000002'), " & LiveVersion & ", unhex('c0000000000000000000000000000001'), " & LiveVersion & ", 1), " &
                "(unhex('f2000000000000000000000000000003'), " & LiveVersion & ", unhex('c0000000000000000000000000000002'), " & LiveVersion & ", 0);")
        Dim Allgemein As FrmEinstReorgAllgemein = Seite(Of FrmEinstReorgAllgemein)("REORG_ALLGEMEIN")
        ' The page computes this count when it loads, so it reflects the rows inserted above.
        Assert.Contains("Im Shop sind bei 1 Artikeln weitere Bilder zugewiesen", Allgemein.LblZuVieleBilder.Text)
        ' Yes confirms the deletion and OK acknowledges the result, hence exactly two texts.
        Using M As New Meldungen("Yes", "OK")
            Allgemein.CmdZuVieleBilder.PerformClick()
            Assert.Equal(2, M.Texte.Count)
        End Using
        ' Only the position 1 image of c0…01 is beyond the assigned image 1 (position 0). The two
        ' remaining rows give "0,0".
        Assert.Equal("0,0", MySQLGetStringVALUE("select group_concat(position order by position) from product_media;"))
        Assert.False(Allgemein.CmdZuVieleBilder.Enabled)

        Using M As New Meldungen("OK")
            ' Rot is used by a product, so only Blau may be reported as an option without
            ' articles.
            Allgemein.CmdEigenschaftenPrüfen.PerformClick()
            Dim Text As String = Assert.Single(M.Texte)
            Assert.Contains("Farbe --> Blau", Text)
            Assert.DoesNotContain("Rot", Text)
        End Using
    End Sub

    <Fact>
    Public Sub Medien_Warteschlange_loescht_markierte_und_alle_Zeilen_und_exportiert_CSV()
        ' Three queue rows for the same product, differing only in their file name.
        For Each Datei As String In {"a.jpg", "b.jpg", "c.jpg"}
            Assert.True(FBExecuteSQLNonQuery("insert into MEDIAQUEUE (BPNR, BILDNUMMER, BPID, DATEI, PRIO, TABLENAME) values ('SW10001', 1, 1, '" & Datei & "', 1, 'ARTIKEL');", Nothing, ""))
        Next
        Dim Warteschlange As FrmEinstReorgFTPBPQueue = Seite(Of FrmEinstReorgFTPBPQueue)("REORG_MEDIAQUEUE")
        Dim IDs As List(Of String) = Zeilen(Warteschlange.DGVKorrekturen)
        Assert.Equal(3, IDs.Count)
        ' Column 4 holds the file name. It later identifies the deleted row in Firebird and in the
        ' CSV.
        Dim Geloescht As String = Warteschlange.DGVKorrekturen.Rows(1).Cells(4).Text
        ' The click selects row 1 and raises CellClick, which fills TxtFTPID with that row's ID.
        Anklicken(Warteschlange.DGVKorrekturen, 1)
        Assert.Equal(IDs(1), Warteschlange.TxtFTPID.Text)
        Using New Meldungen("Yes")
            Warteschlange.CmdKorrektur.PerformClick()
        End Using
        Assert.Equal(0, FBGetRecordcount("MEDIAQUEUE", "select * from MEDIAQUEUE where DATEI='" & Geloescht & "';", Nothing))
        Assert.Equal(2, FBGetRecordcount("MEDIAQUEUE", "", Nothing))
        Assert.Equal(2, Warteschlange.DGVKorrekturen.Rows.Count)

        Dim CSV As String = Path.Combine(Path.GetTempPath(), "sc6_tzg_" & Guid.NewGuid.ToString("N") & ".csv")
        Using M As New Meldungen("OK")
            ' Two timers run at the same time: Speichern_als fills and confirms Mono's save
            ' dialog, and Meldungen confirms the success box that follows.
            Speichern_als(CSV, Sub() Warteschlange.CmdCSVExport.PerformClick())
            Assert.Contains("wurde erstellt", Assert.Single(M.Texte))
        End Using
        Dim Inhalt As String() = File.ReadAllLines(CSV)
        File.Delete(CSV)
        ' One header line plus the two rows left after the deletion.
        Assert.Equal(3, Inhalt.Length)
        Assert.StartsWith("""ID"";""BPID"";""TABLENAME""", Inhalt(0))
        Assert.DoesNotContain(Inhalt, Function(z) z.Contains("""" & Geloescht & """"))

        ' Yes confirms clearing the whole queue. The last box reports the now empty queue. Texte
        ' entries are "caption: text", hence EndsWith.
        Using M As New Meldungen("Yes", "OK")
            Warteschlange.CmdAllekorrigieren.PerformClick()
            Assert.EndsWith("Keine Mediendaten in der Warteschlange gefunden.", M.Texte.Last)
        End Using
        Assert.Equal(0, FBGetRecordcount("MEDIAQUEUE", "", Nothing))
    End Sub

    <Fact>
    Public Sub Positionskorrektur_bucht_Positionen_aus_und_wieder_ein_und_fuehrt_freies_SQL_aus()
        Dim Korrektur As FrmEinstReorgCS_SC6Korrektur = Seite(Of FrmEinstReorgCS_SC6Korrektur)("REORG_POSKORREKTUR")
        ' die drei Positionen der beiden Bestellungen sind noch einzulesen, die neueste Bestellung zuerst
        Assert.Equal(3, Korrektur.DGVKorrekturen.Rows.Count)
        Assert.Equal("e5000000000000000000000000000001", Zeilen(Korrektur.DGVKorrekturen).Last)
        ' CmdKorrektur works on the selected rows, so the selection is set directly without a
        ' CellClick.
        Korrektur.DGVKorrekturen.Rows.ClearSelection()
        Korrektur.DGVKorrekturen.Rows(0).Selected = True
        Korrektur.DGVKorrekturen.Rows(1).Selected = True
        Using New Meldungen("Yes", "OK")
            Korrektur.CmdKorrektur.PerformClick()
        End Using
        ' e5…01 is the last row, so rows 0 and 1 are e5…02 and e5…03. Both get the manual
        ' booking-out reference.
        Assert.Equal("BELEGNR:MANUELL_AUSGEBUCHT,BELEGNR:MANUELL_AUSGEBUCHT", MySQLGetStringVALUE("select group_concat(reference) from CS_SC6 where swtable='orderlineitem' and swid in ('e5000000000000000000000000000002','e5000000000000000000000000000003');"))
        Assert.Equal({"e5000000000000000000000000000001"}, Zeilen(Korrektur.DGVKorrekturen))

        ' The archive view lists the two rows just booked out. There, column 0 holds the CS_SC6
        ' csid.
        Korrektur.RadButton_Archiv.Checked = True
        Assert.Equal(2, Korrektur.DGVKorrekturen.Rows.Count)
        Dim Csid As String = Korrektur.DGVKorrekturen.Rows(0).Cells(0).Text
        Korrektur.DGVKorrekturen.Rows.ClearSelection()
        Korrektur.DGVKorrekturen.Rows(0).Selected = True
        Using New Meldungen("Yes", "OK")
            Korrektur.CmdKorrektur.PerformClick()
        End Using
        ' Booking a row back in deletes its CS_SC6 row, so the orderlineitem count goes from 2 to
        ' 1.
        Assert.Equal(1L, MySQLGetLongVALUE("select count(*) from CS_SC6 where swtable='orderlineitem';"))
        Assert.Equal(0L, MySQLGetLongVALUE("select count(*) from CS_SC6 where csid='" & Csid & "';"))
        Assert.Equal(1, Korrektur.DGVKorrekturen.Rows.Count)

        ' A free SELECT replaces the grid's content with its result, here the two shop orders by
        ' number.
        Korrektur.TxtSQLBefehl.Text = "select order_number from `order` order by order_number;"
        Korrektur.CmdSQLBefehl.PerformClick()
        Assert.Equal({"10000", "10001"}, Zeilen(Korrektur.DGVKorrekturen))
    End Sub

    <Fact>
    Public Sub Sonderartikelnummer_Korrektur_bucht_eine_Bestellung_aus_und_wieder_ein()
        ' The same form class in another mode: one row per order with a special article number,
        ' ordered e0…02 before e0…01.
        Dim Korrektur As FrmEinstReorgCS_SC6Korrektur = Seite(Of FrmEinstReorgCS_SC6Korrektur)("REORG_SONDERARTNRKORREKTUR")
        Assert.Equal({"e0000000000000000000000000000002", "e0000000000000000000000000000001"}, Zeilen(Korrektur.DGVKorrekturen))
        Korrektur.DGVKorrekturen.Rows.ClearSelection()
        ' Row 1 is e0…01, the order whose reference is checked below.
        Korrektur.DGVKorrekturen.Rows(1).Selected = True
        Using New Meldungen("Yes", "OK")
            Korrektur.CmdKorrektur.PerformClick()
        End Using
        Assert.Equal("SONDERARTNR:MANUELL_AUSGEBUCHT", MySQLGetStringVALUE("select reference from CS_SC6 where swtable='sonderartnr_order' and swid='e0000000000000000000000000000001';"))
        Assert.Equal({"e0000000000000000000000000000002"}, Zeilen(Korrektur.DGVKorrekturen))

        ' The archive holds only e0…01. Booking it back in deletes its CS_SC6 row and leaves the
        ' archive empty, so the hint text is shown.
        Korrektur.RadButton_Archiv.Checked = True
        Korrektur.DGVKorrekturen.Rows.ClearSelection()
        Korrektur.DGVKorrekturen.Rows(0).Selected = True
        Using New Meldungen("Yes", "OK")
            Korrektur.CmdKorrektur.PerformClick()
        End Using
        Assert.Equal(0L, MySQLGetLongVALUE("select count(*) from CS_SC6 where swtable='sonderartnr_order';"))
        Assert.Equal("Keine Zeilen gefunden, die bereits eingelesen sind.", Korrektur.LBLBenutzerhinweis.Text)
    End Sub

    <Fact>
    Public Sub Wartetabelle_zeigt_je_Knoten_ihren_Bereich_und_loescht_die_markierte_Zeile()
        ' Tuples are (ARTNR, REFERENZARTNR, BEREICH): two HAUPTARTIKEL rows and one ZUBEHÖR row.
        For Each Zeile In {("V1", "H1", "HAUPTARTIKEL"), ("V2", "H1", "HAUPTARTIKEL"), ("A1", "Z1", "ZUBEHÖR")}
            Assert.True(FBExecuteSQLNonQuery("insert into WARTETABELLE (ARTNR, REFERENZARTNR, BEREICH) values ('" & Zeile.Item1 & "', '" & Zeile.Item2 & "', '" & Zeile.Item3 & "');", Nothing, ""))
        Next
        Dim Varianten As FrmEinstReorgWartetabelle = Seite(Of FrmEinstReorgWartetabelle)("REORG_VARIANTEN")
        ' The variant node shows only BEREICH HAUPTARTIKEL, so 2 of the 3 rows.
        Assert.Equal(2, Varianten.DGVKorrekturen.Rows.Count)
        Anklicken(Varianten.DGVKorrekturen, 0)
        Using M As New Meldungen("Yes", "OK")
            Varianten.CmdKorrektur.PerformClick()
            Assert.Contains("Die Zeilen wurden gelöscht", M.Texte.Last)
        End Using
        ' Deleting row 0 leaves V2, so row 0 was V1. LIST is Firebird's string aggregate.
        Assert.Equal("V2", FBGetOneStringValue("select list(ARTNR) from WARTETABELLE where BEREICH='HAUPTARTIKEL';", ""))
        Assert.Equal(1, Varianten.DGVKorrekturen.Rows.Count)

        ' The accessory node opens the same form class, with its own button text and only its own
        ' rows. Column 1 holds ARTNR.
        Knoten_klicken(Fenster, "REORG_ZUBEHOER")
        Dim Zubehoer As FrmEinstReorgWartetabelle = CType(Einstform, FrmEinstReorgWartetabelle)
        Assert.Equal("Zubehör aus Wartetabelle löschen", Zubehoer.CmdKorrektur.Text)
        Assert.Equal(1, Zubehoer.DGVKorrekturen.Rows.Count)
        Assert.Equal("A1", Zubehoer.DGVKorrekturen.Rows(0).Cells(1).Text)
    End Sub

    <Fact>
    Public Sub Status_setzt_den_Bestellstatus_der_markierten_Bestellung_ueber_die_Shop_API()
        ' die Bestellstatus, wie Vorgang → Status sie aus dem Shop einliest, abgeschlossen und abgebrochen als final markiert
        For Each Status In {("offen", "B1000000000000000000000000000001", "open", 0), ("in Bearbeitung", "B1000000000000000000000000000002", "in_progress", 0),
                            ("abgeschlossen", "B1000000000000000000000000000003", "completed", 1), ("abgebrochen", "B1000000000000000000000000000004", "cancelled", 1)}
            ' Existing rows of the updated database are updated rather than inserted. STATUSFINAL
            ' is 1 only for completed and cancelled.
            Assert.True(FBExecuteSQLNonQuery("update VORGANGSTATUS set STATUSID='" & Status.Item2 & "', TECHNICAL_NAME='" & Status.Item3 & "', STATUSFINAL=" & Status.Item4 &
                                             " where BEREICH='BESTELL' and VORGANGSTATUS='" & Status.Item1 & "';", Nothing, ""))
        Next
        ' The Using block kills the API server and the TLS front after the test. Its constructor
        ' also points the shop address and API user at them.
        Using New ShopApi(Datenbank)
            Dim Status As FrmEinstReorgStatus = Seite(Of FrmEinstReorgStatus)("REORG_STATUS")
            Status.RadBestellstatus.Checked = True
            Assert.Equal("2 Datensätze", Status.LblGesamtanzahl.Text)
            Status.DGVOrder.Rows.ClearSelection()
            Status.DGVOrder.Rows(1).Selected = True
            ' Final statuses are listed with the suffix " - FINAL".
            Status.LBoxStatus.SelectedItem = "abgeschlossen - FINAL"
            Status.CmdSetStatus.PerformClick()
            ' Row 1 was order 10000, which now has the completed state; 10001 keeps open.
            Assert.Equal("completed", MySQLGetStringVALUE("select s.technical_name from `order` o join state_machine_state s on s.id=o.state_id where o.order_number='10000';"))
            Assert.Equal("open", MySQLGetStringVALUE("select s.technical_name from `order` o join state_machine_state s on s.id=o.state_id where o.order_number='10001';"))
            Assert.Equal("1 Datensätze", Status.LblGesamtanzahl.Text)
        End Using
    End Sub

    <Fact>
    Public Sub SQL_Konsolen_fuehren_freigeschaltet_Befehle_auf_Firebird_und_MySQL_aus()
        Dim FBKonsole As FrmEinstReorgFBSql = Seite(Of FrmEinstReorgFBSql)("REORG_FBSQL")
        ' The logo double click answers the password box with the unlock password.
        Logo_doppelklicken(Fenster, "****")
        Knoten_klicken(Fenster, "REORG_FBSQL")
        ' Reads back the language parameter set in the constructor.
        FBKonsole.TxtSQLBefehl.Text = "select STRINGVALUE from APPPARAMETER where PARANAME='HAUPTSPRACHEID'"
        FBKonsole.CmdSQLAusfuehren.PerformClick()
        Assert.Equal("1 Datenzeilen", FBKonsole.LblErgebnis.Text)
        Assert.Equal("2FBB5FE2E29A4D70AA5854CE7CE3E20B", FBKonsole.DGVErgebnis.Rows(0).Cells(0).Value.ToString)

        Knoten_klicken(Fenster, "REORG_MYSQL")
        Dim MyKonsole As FrmEinstReorgMySql = CType(Einstform, FrmEinstReorgMySql)
        ' A statement without a result set only reports that it ran, so its effect is checked in
        ' MySQL.
        MyKonsole.TxtSQLBefehl.Text = "update `order` set customer_comment='per Konsole' where order_number='10001'"
        MyKonsole.CmdSQLAusfuehren.PerformClick()
        Assert.Equal("Der Befehl wurde ausgeführt.", MyKonsole.LblErgebnis.Text)
        Assert.Equal("per Konsole", MySQLGetStringVALUE("select customer_comment from `order` where order_number='10001';"))
    End Sub

    <Fact>
    Public Sub MySQL_Speedtest_misst_und_raeumt_auf_auch_nach_Abbruch()
        Dim Test As FrmEinstReorgMySQLSpeedtest = Seite(Of FrmEinstReorgMySQLSpeedtest)("REORG_MYSQLSPEEDTEST")
        Test.ComboAnzahlDatensätze.Text = "100"
        ' The test runs in the background while CmdAbbruch stays enabled, so Abwarten waits on
        ' that button.
        Test.CmdTestStart.PerformClick()
        Abwarten(Test)
        Assert.StartsWith("Test beendet - Testtabelle gelöscht - Gesamtzeit: ", Test.txtAblauf.Text)
        Assert.Contains("Tabelle mit 100 Daten füllen: ", Test.txtAblauf.Text)
        Assert.False(MySQLExistsTable("CSSPEEDTEST"))

        ' The large count keeps the test running long enough for the immediate abort to hit it
        ' while the table still exists.
        Test.ComboAnzahlDatensätze.Text = "100000"
        Test.CmdTestStart.PerformClick()
        Test.CmdAbbruch.PerformClick()
        Abwarten(Test)
        Assert.StartsWith("Abbruch", Test.txtAblauf.Text)
        Assert.True(MySQLExistsTable("CSSPEEDTEST"))
        ' die Seite verlassen räumt die Testtabelle ab
        Knoten_klicken(Fenster, "REORG_ZEITEN")
        Assert.False(MySQLExistsTable("CSSPEEDTEST"))
    End Sub

    ''' <summary>
    ''' The test runs on the UI thread, so DoEvents must pump messages for the background run to
    ''' update the form. After 60 seconds the final assert fails instead of hanging.
    ''' </summary>
    Private Shared Sub Abwarten(Test As FrmEinstReorgMySQLSpeedtest)
        Dim Ende As Date = Now.AddSeconds(60)
        Do While Test.CmdAbbruch.Enabled AndAlso Now < Ende
            Application.DoEvents()
            Threading.Thread.Sleep(20)
        Loop
        Assert.False(Test.CmdAbbruch.Enabled)
    End Sub

    ''' <summary>
    ''' Connects on its own, because it runs before Seite. Each statement is passed as the assert
    ''' message, so a failing insert names itself.
    ''' </summary>
    Private Shared Sub ShopBefehle(ParamArray Befehle As String())
        Assert.Equal("", MySQLConnectToDatabase(GetMySQLZugangsdaten(True), False))
        For Each Befehl As String In Befehle
            Assert.True(MySQLExecuteSQLNonQuery(Befehl, False), Befehl)
        Next
    End Sub

End Class
