Imports System.Drawing
Imports System.Reflection
Imports System.Windows.Forms
Imports ShopConnectFlex6
Imports Xunit

''' <summary>
''' Einstellungen → Synchronisation: jede Seite über ihren Knoten im Baum TVSync des Einstellungsfensters geöffnet,
''' ihre Knöpfe geklickt und die Meldungen beantwortet, auf einer bis zum Stand des Programms aktualisierten
''' Firebird-Datenbank, der Shopdatenbank "shop_tzg_sync" und, wo die Seite das ERP liest, einer Kopie der Daten des
''' ERP-Stand-ins; die Shopversion und das Zusatzfeld der Kategorien gehen über den API-Ersatz (ShopApi, Ports 80/443).
''' </summary>
Public Class SynchronisationTests
    Implements IDisposable

    Private Const Datenbank As String = "shop_tzg_sync"
    Private Const Deutsch As String = "2FBB5FE2E29A4D70AA5854CE7CE3E20B"
    Private Const Englisch As String = "A0000000000000000000000000000002"
    Private Fenster As FrmEinstAllgemein
    ''' <summary>Die Meldungen, die das Öffnen der letzten Seite zeigte (mit OK beantwortet).</summary>
    Private Hinweise As List(Of String)

    Public Sub New()
        NeueDatenbank()
        Using New Meldungen("OK")
            Datenbank_auf_Updates_Pruefen()
        End Using
        ShopDatenbank(Datenbank)
        HauptspracheID = ""
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        If Fenster IsNot Nothing Then Fenster.Dispose()
        For Each Offen As Form In Application.OpenForms.Cast(Of Form).ToList
            Offen.Dispose()
        Next
        MySQLVerbindung_Trennen()
        CSProgrammLizenz.ModulVorgangPDFupload = False
        HauptspracheID = ""
    End Sub

    ''' <summary>Die Hauptsprache, wie die Seite Allgemein sie speichert.</summary>
    Private Shared Sub Hauptsprache_Deutsch()
        FBSetProgrammParameter("HauptspracheID", FBProgramParameterType.STRING, Deutsch)
        FBHashProgrammParameter.Clear()
        HauptspracheID = ""
    End Sub

    ''' <summary>Anmeldung am ERP-Stand-in (eigene Kopie seiner Daten) und seine Tabellen, wie das Anmeldefenster sie öffnet.</summary>
    Private Shared Sub ERP_anmelden()
        Dim Kopie As String = Path.Combine(Path.GetTempPath(), "sc6_bpnt_" & Guid.NewGuid.ToString("N") & ".xml")
        File.Copy(Path.Combine(Projektordner, "stubs", "BpNT", "BpNT.xml"), Kopie)
        Environment.SetEnvironmentVariable("BPNT_DATA", Kopie)
        Assert.True(BPInitialisieren("Admin", "geheim", "MUSTER", "Muster GmbH", "NEXT"))
        Using Login As New FrmLogin
            Assert.True(Login.BP_Tabellen_Initialisieren())
        End Using
    End Sub

    ''' <summary>Öffnet das Einstellungsfenster (falls nicht offen), verbindet mit dem Shop und klickt den Knoten in TVSync.</summary>
    Private Function Seite(Of T As Form)(Tag As String) As T
        If Fenster Is Nothing Then
            Fenster = Einstellungen_oeffnen()
            Assert.Equal("", MySQLConnectToDatabase(GetMySQLZugangsdaten(True), False))
        End If
        Dim Knoten As TreeNode = Alle(Fenster.TVSync.Nodes).FirstOrDefault(Function(k) CStr(k.Tag) = Tag)
        Assert.NotNull(Knoten)
        Using M As New Meldungen("OK")
            GetType(TreeView).GetMethod("OnNodeMouseClick", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(Fenster.TVSync,
                {New TreeNodeMouseClickEventArgs(Knoten, MouseButtons.Left, 1, 0, 0)})
            Application.DoEvents()
            Hinweise = M.Texte
        End Using
        Return CType(Einstform, T)
    End Function

    Private Shared Function Alle(Knoten As TreeNodeCollection) As IEnumerable(Of TreeNode)
        Return Knoten.Cast(Of TreeNode).SelectMany(Function(k) {k}.Concat(Alle(k.Nodes)))
    End Function

    ''' <summary>Verlässt die Seite über einen anderen Knoten; ihr FormClosing speichert.</summary>
    Private Sub Verlassen()
        Seite(Of Form)("SYNCHERSTELLER_ALLGEMEIN")
    End Sub

    Private Shared Function Parameter(Name As String) As String
        Return FBGetProgrammParameter(Name, FBProgramParameterType.STRING, "APPPARAMETER", Nothing).ToString
    End Function

    ''' <summary>Beantwortet die Eingabebox (InputBox), die Aktion öffnet, mit Text und OK.</summary>
    Private Shared Sub Eingeben(Text As String, Aktion As Action)
        Using Uhr As New Timer With {.Interval = 100}
            AddHandler Uhr.Tick, Sub()
                                     For Each Box As Form In Application.OpenForms.Cast(Of Form).Where(Function(f) f.Visible AndAlso f.Modal AndAlso Not f.GetType.Name.Contains("MessageBox")).ToList
                                         Dim Feld As TextBox = Box.Controls.OfType(Of TextBox).FirstOrDefault
                                         If Feld Is Nothing Then Continue For
                                         Feld.Text = Text
                                         Box.Controls.OfType(Of Button).First(Function(b) b.Text.Replace("&", "") = "OK").PerformClick()
                                     Next
                                 End Sub
            Uhr.Start()
            Aktion()
        End Using
    End Sub

    ''' <summary>Beantwortet Monos Speichern-Dialog, den Aktion öffnet, mit dem Dateinamen Datei.</summary>
    Private Shared Sub Speichern_als(Datei As String, Aktion As Action)
        Dim Flags As BindingFlags = BindingFlags.Instance Or BindingFlags.NonPublic
        Using Uhr As New Timer With {.Interval = 100}
            AddHandler Uhr.Tick, Sub()
                                     For Each Dialog As Form In Application.OpenForms.Cast(Of Form).Where(Function(f) f.Visible AndAlso f.GetType.Name = "DialogForm").ToList
                                         Dim Besitzer As Object = Dialog.GetType.GetField("owner", Flags).GetValue(Dialog)
                                         CType(GetType(FileDialog).GetField("fileNameComboBox", Flags).GetValue(Besitzer), ComboBox).Text = Datei
                                         CType(GetType(FileDialog).GetField("openSaveButton", Flags).GetValue(Besitzer), Button).PerformClick()
                                     Next
                                 End Sub
            Uhr.Start()
            Aktion()
        End Using
    End Sub

    <Fact>
    Public Sub Crypto_ID_wird_erzeugt_und_bleibt_bei_Nein()
        Dim Allgemein As FrmEinstSyncAllgemein = Seite(Of FrmEinstSyncAllgemein)("SYNCALLGEMEIN")
        Assert.True(Allgemein.TxtIDCrypto.Enabled)
        ' noch keine ID: nur die zweite Sicherheitsabfrage
        Using M As New Meldungen("Yes")
            Allgemein.CmdCryptoGenerieren.PerformClick()
            Assert.Contains("Nochmals die Sicherheitsabfrage", Assert.Single(M.Texte))
        End Using
        Dim ID As String = Allgemein.TxtIDCrypto.Text
        Assert.Matches("^[0-9a-f]{19}$", ID)
        Assert.False(Allgemein.TxtIDCrypto.Enabled)
        Verlassen()
        Assert.Equal(ID, Parameter("IDCRYPTO"))

        Allgemein = Seite(Of FrmEinstSyncAllgemein)("SYNCALLGEMEIN")
        Assert.Equal(ID, Allgemein.TxtIDCrypto.Text)
        Assert.False(Allgemein.TxtIDCrypto.Enabled)
        Using M As New Meldungen("No")
            Allgemein.CmdCryptoGenerieren.PerformClick()
            Assert.Contains("verlieren alle Datensätze", Assert.Single(M.Texte))
        End Using
        Using M As New Meldungen("Yes", "No")
            Allgemein.CmdCryptoGenerieren.PerformClick()
            Assert.Equal(2, M.Texte.Count)
        End Using
        Assert.Equal(ID, Allgemein.TxtIDCrypto.Text)
        Verlassen()
        Assert.Equal(ID, Parameter("IDCRYPTO"))
    End Sub

    <Fact>
    Public Sub Hauptsprache_und_Hauptwaehrung_kommen_aus_dem_Shop_und_werden_erst_nach_Ja_wieder_freigegeben()
        Dim Allgemein As FrmEinstSyncAllgemein = Seite(Of FrmEinstSyncAllgemein)("SYNCALLGEMEIN")
        Assert.Equal({Deutsch.ToLower & " - Deutsch,de-DE", Englisch.ToLower & " - English,en-GB"}, Allgemein.ComboHauptspracheID.Items.Cast(Of String))
        Assert.Equal({"b7d2554b0ce847cd82f3ac9bd1c0dfca - EUR"}, Allgemein.ComboHauptWaehrungID.Items.Cast(Of String))
        Assert.Equal(Color.LightPink, Allgemein.ComboHauptspracheID.BackColor)
        Assert.True(Allgemein.ComboHauptspracheID.Enabled)
        Allgemein.ComboHauptspracheID.SelectedIndex = 1
        Allgemein.ComboHauptWaehrungID.SelectedIndex = 0
        Verlassen()
        ' gelesen unter den Namen, unter denen Abgleich und Feldzuweisungen sie lesen
        Assert.Equal(Englisch.ToLower, Parameter("HauptspracheID"))
        Assert.Equal("b7d2554b0ce847cd82f3ac9bd1c0dfca", Parameter("HauptwaehrungID"))

        Allgemein = Seite(Of FrmEinstSyncAllgemein)("SYNCALLGEMEIN")
        Assert.Equal(1, Allgemein.ComboHauptspracheID.SelectedIndex)
        Assert.Equal(Color.LightGreen, Allgemein.ComboHauptspracheID.BackColor)
        Assert.Equal(Color.LightGreen, Allgemein.ComboHauptWaehrungID.BackColor)
        Assert.False(Allgemein.ComboHauptspracheID.Enabled)
        Assert.False(Allgemein.ComboHauptWaehrungID.Enabled)
        Using M As New Meldungen("No")
            Allgemein.CmdHauptspracheIDändern.PerformClick()
            Assert.Single(M.Texte)
        End Using
        Assert.False(Allgemein.ComboHauptspracheID.Enabled)
        Using New Meldungen("Yes")
            Allgemein.CmdHauptspracheIDändern.PerformClick()
            Allgemein.CmdHauptwaehrungIDändern.PerformClick()
        End Using
        Assert.True(Allgemein.ComboHauptspracheID.Enabled)
        Assert.True(Allgemein.ComboHauptWaehrungID.Enabled)
    End Sub

    <Fact>
    Public Sub Shopversion_wird_ueber_die_API_gelesen_und_nach_Ja_im_Shop_ueberschrieben()
        Using New ShopApi(Datenbank)
            Dim Allgemein As FrmEinstSyncAllgemein = Seite(Of FrmEinstSyncAllgemein)("SYNCALLGEMEIN")
            Dim Felder = {Allgemein.TxtSWVersion_1, Allgemein.TxtSWVersion_2, Allgemein.TxtSWVersion_3, Allgemein.TxtSWVersion_4}
            Assert.Equal({"6", "5", "8", "0"}, Felder.Select(Function(f) f.Text))
            Assert.All(Felder, Sub(f) Assert.Equal(Color.LightGreen, f.BackColor))
            Allgemein.TxtSWVersion_2.Text = "6"
            Allgemein.TxtSWVersion_3.Text = "1"
            Using M As New Meldungen("No")
                Allgemein.CmdSWVersionsetzen.PerformClick()
                Assert.Single(M.Texte)
            End Using
            Assert.Contains("6.5.8.0", MySQLGetStringVALUE("select configuration_value from system_config where configuration_key='core.update.previousVersion';"))
            Using New Meldungen("Yes")
                Allgemein.CmdSWVersionsetzen.PerformClick()
            End Using
            Assert.Equal(1L, MySQLGetLongVALUE("select count(*) from system_config where configuration_key='core.update.previousVersion';"))
            Assert.Contains("6.6.1.0", MySQLGetStringVALUE("select configuration_value from system_config where configuration_key='core.update.previousVersion';"))
            ' neu gelesen über die API
            Assert.Equal({"6", "6", "1", "0"}, Felder.Select(Function(f) f.Text))
            Assert.Equal(6610, SWVersioninteger)
        End Using
    End Sub

    <Fact>
    Public Sub Adressoptionen_werden_gespeichert_und_der_Adressupload_bleibt_ohne_Modul_aus()
        FBSetProgrammParameter("AdrUp_Aktiv", FBProgramParameterType.BOOLEAN, True)
        Dim Adresse As FrmEinstSyncAdresseAllgemein = Seite(Of FrmEinstSyncAdresseAllgemein)("SYNCADRESSE_ALLGEMEIN")
        Assert.False(Adresse.ChkAdrUp_Aktiv.Checked)
        Assert.False(Adresse.ChkAdrUp_Aktiv.Enabled)
        Assert.False(Adresse.CmdAdrDwn_B2BDefaultAuthId.Enabled)
        ' die Dublettenprüfung schaltet ihre Unteroptionen frei
        Assert.False(Adresse.ChkDublettenSendmail.Enabled)
        Adresse.ChkDublettenCheckAktiv.Checked = True
        Assert.True(Adresse.ChkDublettenSendmail.Enabled)
        Adresse.TxtDublettenKlangdatei.Text = Path.Combine(Path.GetTempPath(), "sc6_fehlt.wav")
        Using M As New Meldungen("OK")
            Adresse.CmdDubletten_PlaySound.PerformClick()
            Assert.Contains("Kann die angegebene Klangdatei nicht finden.", Assert.Single(M.Texte))
        End Using
        Adresse.ChkAdrSyncAll.Checked = True
        Adresse.TxtBPAdrNR_Neu_ab.Text = "20001"
        Adresse.ChkADROhneKKUseStdAdrNr.Checked = True
        Adresse.TxtAdrDummyNrOhneKK.Text = "99999"
        Adresse.ChkDublettenCheckAspEmail.Checked = True
        Verlassen()

        ' gelesen unter den Namen, unter denen der Adressabgleich sie liest
        Assert.False(CBool(FBGetProgrammParameter("AdrUp_Aktiv", FBProgramParameterType.BOOLEAN, "APPPARAMETER", Nothing)))
        Assert.True(CBool(FBGetProgrammParameter("AdrSyncAll", FBProgramParameterType.BOOLEAN, "APPPARAMETER", Nothing)))
        Assert.True(CBool(FBGetProgrammParameter("DublettenCheckAktiv", FBProgramParameterType.BOOLEAN, "APPPARAMETER", Nothing)))
        Assert.True(CBool(FBGetProgrammParameter("DublettenCheckAspEmail", FBProgramParameterType.BOOLEAN, "APPPARAMETER", Nothing)))
        Assert.True(CBool(FBGetProgrammParameter("AdrOhneKKUseStdAdrNr", FBProgramParameterType.BOOLEAN, "APPPARAMETER", Nothing)))
        Assert.Equal("20001", Parameter("BPADRNR_NEU_AB"))
        Assert.Equal("99999", Parameter("AdrDummyNrOhneKK"))

        Adresse = Seite(Of FrmEinstSyncAdresseAllgemein)("SYNCADRESSE_ALLGEMEIN")
        Assert.True(Adresse.ChkAdrSyncAll.Checked)
        Assert.True(Adresse.ChkDublettenSendmail.Enabled)
        Assert.Equal("20001", Adresse.TxtBPAdrNR_Neu_ab.Text)
    End Sub

    <Fact>
    Public Sub Dokument_Upload_zeigt_die_Belegnummer_des_Musterdateinamens_und_speichert_die_Ausdruecke()
        Fenster = Einstellungen_oeffnen()
        Assert.Empty(Fenster.TVSync.Nodes.Find("TVSync_VORGANG_DOKUPLOAD2", True))
        Fenster.Dispose()
        Fenster = Nothing
        CSProgrammLizenz.ModulVorgangPDFupload = True
        FBSetProgrammParameter("VorgangDokUpload_Aktiv", FBProgramParameterType.BOOLEAN, True)
        Dim Dokumente As FrmEinstSyncVorgangDokUpload = Seite(Of FrmEinstSyncVorgangDokUpload)("SYNCVORGANG_DOKUPLOAD")
        Assert.Equal("Rechnung RE22-12345 Kunde 10212.pdf", Dokumente.TxtVorgangDokUpload_Musterdateiname.Text)
        Dokumente.TxtVorgangDokUploadRE_RegEx.Text = "RE\d{2}-\d{5}"
        Assert.Equal("RE22-12345", Dokumente.LblVorschau.Text)
        Assert.Equal(Color.LightGreen, Dokumente.LblVorschau.BackColor)
        ' ein unvollständiger Ausdruck lässt die Vorschau stehen
        Dokumente.TxtVorgangDokUploadRE_RegEx.Text = "RE(\d"
        Assert.Equal("RE22-12345", Dokumente.LblVorschau.Text)
        Dokumente.TxtVorgangDokUploadRE_RegEx.Text = "RE\d{2}-\d{5}"

        ' das Feld der Gutschrift bekommt den Fokus: die Vorschau prüft jetzt seinen Ausdruck
        GetType(Control).GetMethod("OnGotFocus", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(Dokumente.TxtVorgangDokUploadGS_RegEx, {EventArgs.Empty})
        Dokumente.TxtVorgangDokUploadGS_RegEx.Text = "GS\d{4}-\d{5}"
        Assert.Equal("<Im Musterdateinamen kann keine Belegnummer erkannt werden>", Dokumente.LblVorschau.Text)
        Assert.Equal(Color.LightPink, Dokumente.LblVorschau.BackColor)
        Dokumente.TxtVorgangDokUpload_Musterdateiname.Text = "Gutschrift GS2022-00042.pdf"
        Assert.Equal("GS2022-00042", Dokumente.LblVorschau.Text)
        Dokumente.TxtVorgangDokUpload_OrdnerPDF.Text = "C:\Belege\"
        Verlassen()

        Assert.Equal("RE\d{2}-\d{5}", Parameter("VorgangDokUploadRE_RegEx"))
        Assert.Equal("GS\d{4}-\d{5}", Parameter("VorgangDokUploadGS_RegEx"))
        Assert.Equal("C:\Belege", Parameter("VorgangDokUpload_OrdnerPDF"))
    End Sub

    <Fact>
    Public Sub Artikel_Sprache_kopiert_die_Zuweisungen_auf_eine_andere_Sprache_und_weist_unbekannte_IDs_ab()
        Hauptsprache_Deutsch()
        ERP_anmelden()
        Dim Sprache As FrmEinstSyncSprache = Seite(Of FrmEinstSyncSprache)("SYNCARTIKEL_UPLOADSPRACHE")
        Using New Meldungen("Yes")
            Sprache.CmdFeldListeAktualisieren.PerformClick()
        End Using
        ' je Sprache des Shops eine Zeile je Feld von product_translation
        Assert.Equal(2, FBGetRecordcount("FELDZUWEISUNGEN", "select * from FELDZUWEISUNGEN where ZIELTABELLE='product_translation' and FELDNAME='name';", Nothing))
        Assert.StartsWith(Deutsch, Sprache.Combosprache.Text)
        Assert.True(FBExecuteSQLNonQuery("update FELDZUWEISUNGEN set FELDZUWEISUNG='Artikel.KuBez5', INAKTIV='False' where ZIELTABELLE='product_translation' and FELDNAME='name' and SPRACHE='" & Deutsch & "';", Nothing, ""))

        Using M As New Meldungen("OK")
            Eingeben("FFFF0000000000000000000000000000", Sub() Sprache.CmdKopieren.PerformClick())
            Assert.Contains("Die Ziel-Sprach-ID gibt es nicht.", Assert.Single(M.Texte))
            Eingeben(Deutsch, Sub() Sprache.CmdKopieren.PerformClick())
            Assert.Contains("nicht auf sich selbst kopiert", M.Texte.Last)
        End Using
        Assert.Equal("", FBGetOneStringValue("select FELDZUWEISUNG from FELDZUWEISUNGEN where ZIELTABELLE='product_translation' and FELDNAME='name' and SPRACHE='" & Englisch & "';", ""))

        Using M As New Meldungen("OK")
            Eingeben(Englisch, Sub() Sprache.CmdKopieren.PerformClick())
            Assert.Contains("Daten wurden kopiert", Assert.Single(M.Texte))
        End Using
        Assert.Equal("Artikel.KuBez5", FBGetOneStringValue("select FELDZUWEISUNG from FELDZUWEISUNGEN where ZIELTABELLE='product_translation' and FELDNAME='name' and SPRACHE='" & Englisch & "';", ""))
        Assert.Equal("False", FBGetOneStringValue("select INAKTIV from FELDZUWEISUNGEN where ZIELTABELLE='product_translation' and FELDNAME='name' and SPRACHE='" & Englisch & "';", ""))
    End Sub

    ''' <summary>Klickt im Raster der Feldzuweisungsseite die Zeile des Feldes an, wie die Maus (CellClick).</summary>
    Private Shared Sub Feld_anklicken(Zuweisung As FrmEinstSync, Feldname As String)
        Dim Zeile = Zuweisung.DGVFelder.Rows.First(Function(z) Texte(z).Contains(Feldname))
        GetType(FrmEinstSync).GetMethod("DGVFelder_CellClick", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(Zuweisung,
            {Zuweisung.DGVFelder, New PureComponents.EntrySet.Lists.LightGrid.CellClickEventArgs(Zeile.Cells(1))})
        Assert.Equal(Feldname, Zuweisung.LblFeldname.Text)
    End Sub

    <Fact>
    Public Sub Feldzuweisung_Artikel_Feldliste_aus_dem_Shop_Vorgabe_Magic_Relationen_Pruefung_und_Speichern_beim_Schliessen()
        Hauptsprache_Deutsch()
        ERP_anmelden()
        Dim Zuweisung As FrmEinstSync = Seite(Of FrmEinstSync)("SYNCARTIKEL_UPLOAD")
        Dim Vorher As Integer = Zuweisung.DGVFelder.Rows.Count
        Assert.NotEqual("", Zuweisung.ComboVorschauDemoNr.Text)
        Using New Meldungen("Yes")
            Zuweisung.CmdFeldListeAktualisieren.PerformClick()
        End Using
        Assert.Equal(FBGetRecordcount("FELDZUWEISUNGEN", "select * from FELDZUWEISUNGEN where ZIELTABELLE='product' and UPORDOWN='UP' and INVISIBLE=0;", Nothing), Zuweisung.DGVFelder.Rows.Count)
        Assert.True(Zuweisung.DGVFelder.Rows.Count > Vorher + 10)

        ' Steuersatz: Relationen listet die Steuersätze des Shops, Vorgabe übernimmt die Vorgabe, Magic schlägt eine Formel vor
        Feld_anklicken(Zuweisung, "tax_id")
        Assert.True(Zuweisung.CmdRelations.Visible)
        Zuweisung.CmdRelations.PerformClick()
        Dim Relationen As FrmRelationen = Application.OpenForms.OfType(Of FrmRelationen).Single()
        Assert.Equal("mögliche Steuersätze", Relationen.Text)
        Assert.Equal(2, Relationen.DGVRelationen.Rows.Count)
        Zuweisung.CmdVorgabe.PerformClick()
        Assert.True(Zuweisung.CmdVorgabeUebernehmen.Visible)
        Dim Vorgabe As String = Zuweisung.TxtVorgabe.Text
        Zuweisung.CmdVorgabeUebernehmen.PerformClick()
        Assert.False(Zuweisung.CmdVorgabeUebernehmen.Visible)
        Assert.Equal(Vorgabe, Zuweisung.TxtFeldzuweisung.Text)
        Assert.True(Zuweisung.CmdMagic.Visible)
        Using M As New Meldungen("Yes")
            Zuweisung.CmdMagic.PerformClick()
            Assert.Contains("Steuersatzzuweisung", Assert.Single(M.Texte))
        End Using
        Assert.StartsWith("Es muss eine Wenn -> Dann Abfrage erstellt werden", Zuweisung.TxtFeldzuweisung.Text)
        Assert.Contains("IF(Atrim$(Left$(Artikel.StSchl,2))=", Zuweisung.TxtFeldzuweisung.Text)
        Dim Magic As String = Zuweisung.TxtFeldzuweisung.Text

        ' ein anderes Feld wählen speichert das vorige
        Feld_anklicken(Zuweisung, "ean")
        Zuweisung.TxtFeldzuweisung.Text = "Artikel.ArtNr"
        Feld_anklicken(Zuweisung, "tax_id")
        ' alle Felder prüfen: Pflichtfelder ohne Zuweisung sind Fehler
        Using M As New Meldungen("OK")
            Zuweisung.CmdCheckAllForErrors.PerformClick()
            Assert.Contains("Folgende Felder enthalten Fehler:", M.Texte.Last)
        End Using
        Assert.Equal(1000, IntegerNotDBNull(FBGetProgrammParameter("LUPENCHECK_ART_UP", FBProgramParameterType.INTEGER, "APPPARAMETER", Nothing), 0))
        Verlassen()
        Assert.Equal(Magic, FBGetOneStringValue("select FELDZUWEISUNG from FELDZUWEISUNGEN where ZIELTABELLE='product' and FELDNAME='tax_id';", ""))
        Assert.Equal("Artikel.ArtNr", FBGetOneStringValue("select FELDZUWEISUNG from FELDZUWEISUNGEN where ZIELTABELLE='product' and FELDNAME='ean';", ""))
        Assert.NotEqual("", Parameter("BPVORSCHAUDEMOARTIKELNR"))
    End Sub

    <Fact>
    Public Sub Vorgang_Feldliste_aus_dem_ERP_und_ID_sucht_die_Bestellung_zur_Bestellnummer()
        Hauptsprache_Deutsch()
        ERP_anmelden()
        Using New ShopApi(Datenbank)
            Dim Zuweisung As FrmEinstSync = Seite(Of FrmEinstSync)("SYNCVORGANG_VORGANG")
            Assert.Equal(2, Zuweisung.ComboVorschauDemoNr.Items.Count)
            Assert.True(Zuweisung.CmdSearchID.Visible)
            Using New Meldungen("Yes")
                Zuweisung.CmdFeldListeAktualisieren.PerformClick()
            End Using
            ' die Felder der ERP-Tabelle Vorgang
            Assert.True(Zuweisung.DGVFelder.Rows.Count > 0)
            Assert.Equal(Zuweisung.DGVFelder.Rows.Count, FBGetRecordcount("FELDZUWEISUNGEN", "select * from FELDZUWEISUNGEN where ZIELTABELLE='VORGANG' and UPORDOWN='DOWN' and INVISIBLE=0;", Nothing))
            Assert.True(FBGetRecordcount("FELDZUWEISUNGEN", "select * from FELDZUWEISUNGEN where ZIELTABELLE='VORGANG' and FELDNAME='BELEGNR';", Nothing) = 1)

            Eingeben("10001", Sub() Zuweisung.CmdSearchID.PerformClick())
            Assert.Equal("e0000000000000000000000000000002 - 10001 - Erika Musterfrau", Zuweisung.ComboVorschauDemoNr.Text)
            Using M As New Meldungen("OK")
                Eingeben("99999", Sub() Zuweisung.CmdSearchID.PerformClick())
                Assert.Contains("Die Bestellnummer ist nicht auffindbar.", Assert.Single(M.Texte))
            End Using
            Assert.Equal("e0000000000000000000000000000002 - 10001 - Erika Musterfrau", Zuweisung.ComboVorschauDemoNr.Text)
            Verlassen()
            Assert.Equal("e0000000000000000000000000000002 - 10001 - Erika Musterfrau", Parameter("SWVORSCHAUDEMOORDERNR"))
        End Using
    End Sub

    <Fact>
    Public Sub Hersteller_und_Kategorien_aktualisieren_ihre_Feldlisten_aus_dem_Shop()
        Hauptsprache_Deutsch()
        ERP_anmelden()
        Dim Hersteller As FrmEinstSync = Seite(Of FrmEinstSync)("SYNCHERSTELLER_UPLOAD")
        Using New Meldungen("Yes")
            Hersteller.CmdFeldListeAktualisieren.PerformClick()
        End Using
        Assert.Contains(Hersteller.DGVFelder.Rows, Function(z) Texte(z).Contains("link"))
        Assert.Equal(Hersteller.DGVFelder.Rows.Count, FBGetRecordcount("FELDZUWEISUNGEN", "select * from FELDZUWEISUNGEN where ZIELTABELLE='product_manufacturer' and QUELLTABELLE='HERSTELLER' and INVISIBLE=0;", Nothing))

        Dim Sprache As FrmEinstSyncSprache = Seite(Of FrmEinstSyncSprache)("SYNCKATEGORIE_UPLOADSPRACHE")
        Using New Meldungen("Yes")
            Sprache.CmdFeldListeAktualisieren.PerformClick()
        End Using
        For Each Id As String In {Deutsch, Englisch}
            Assert.Equal(1, FBGetRecordcount("FELDZUWEISUNGEN", "select * from FELDZUWEISUNGEN where ZIELTABELLE='category_translation' and QUELLTABELLE='ARTIKELKATEGORIEN' and FELDNAME='name' and SPRACHE='" & Id & "';", Nothing))
        Next
        Assert.True(Sprache.DGVFelder.Rows.Count > 0)

        ' Kategorien im Backend gepflegt: die Seiten zeigen nur den Hinweis
        FBSetProgrammParameter("KatPflege", FBProgramParameterType.STRING, "BACKEND")
        Dim Kategorien As FrmEinstSync = Seite(Of FrmEinstSync)("SYNCKATEGORIE_UPLOAD")
        Assert.True(Kategorien.LblKeineEinstellungenNotwendig.Visible)
        Assert.False(Kategorien.PanelOben.Visible)
    End Sub

    <Fact>
    Public Sub Kategorien_im_Backend_Zusatzfeld_anlegen_nummerieren_und_doppelte_Nummern_melden()
        Hauptsprache_Deutsch()
        Using New ShopApi(Datenbank)
            Dim Einstellungen As FrmEinstSyncKatEinstellungen = Seite(Of FrmEinstSyncKatEinstellungen)("SYNCKATEGORIE_EINSTELLUNGEN")
            Assert.True(Einstellungen.RadKatPflege_classic.Checked)
            Assert.False(Einstellungen.CmdKatFelderAnlegen.Enabled)
            Einstellungen.RadKatPflege_backend.PerformClick()
            Assert.Equal("ANLEGEN", Einstellungen.CmdKatFelderAnlegen.Text)
            Assert.False(Einstellungen.CmdKatFelderFüllen.Enabled)

            ' anlegen: das Zusatzfeld im Shop, dann bekommt die Kategorie ohne Nummer die nächste Nummer
            Using M As New Meldungen("OK")
                Einstellungen.CmdKatFelderAnlegen.PerformClick()
                Assert.Contains("Das notwendige Zusatzfeld wurden angelegt.", M.Texte.First)
            End Using
            Assert.Equal(1L, MySQLGetLongVALUE("select count(*) from custom_field where name='Kategorienummer';"))
            Assert.Equal("1", MySQLGetStringVALUE("select json_extract(custom_fields,'$.Kategorienummer') from category_translation where category_id=unhex('a4000000000000000000000000000001') and language_id=unhex('" & Deutsch & "');"))
            Assert.Equal("OK", Einstellungen.CmdKatFelderDoppelt.Text)
            Assert.Equal("(1) Katalog", Assert.Single(Einstellungen.TVSW6Kategorien.Nodes.Cast(Of TreeNode)).Text)

            ' eine zweite Kategorie mit derselben Nummer
            Assert.True(MySQLExecuteSQLNonQuery("insert into category (id, version_id, parent_id, active, created_at) values (unhex('a4000000000000000000000000000002'), unhex('0fa91ce3e96a4bc2be4bd9ce752c3425'), unhex('a4000000000000000000000000000001'), 1, now());", False))
            Assert.True(MySQLExecuteSQLNonQuery("insert into category_translation (category_id, category_version_id, language_id, name, custom_fields, created_at) values (unhex('a4000000000000000000000000000002'), unhex('0fa91ce3e96a4bc2be4bd9ce752c3425'), unhex('" & Deutsch & "'), 'Tassen', '{""Kategorienummer"": 1}', now());", False))
            Using M As New Meldungen("OK")
                Einstellungen.RadKatPflege_backend.PerformClick()
                Dim Text As String = Assert.Single(M.Texte)
                Assert.Contains("Es gibt ein Problem mit folgenden Kategorien:", Text)
                Assert.Contains("Tassen", Text)
            End Using
            Assert.True(Einstellungen.CmdDoppelteFehler.Visible)
            Einstellungen.CmdDoppelteFehler.PerformClick()
            Dim Relationen As FrmRelationen = Application.OpenForms.OfType(Of FrmRelationen).Single()
            Assert.Equal(2, Relationen.DGVRelationen.Rows.Count)
            Verlassen()
            Assert.Equal("BACKEND", Parameter("KatPflege"))
        End Using
    End Sub

    <Fact>
    Public Sub Kategoriebaum_mit_den_Nummern_des_Shops_wird_als_Text_exportiert()
        Hauptsprache_Deutsch()
        ShopBefehle("update category_translation set custom_fields='{""Kategorienummer"": 7}' where category_id=unhex('a4000000000000000000000000000001');",
                    "insert into product_category (product_id, product_version_id, category_id, category_version_id) values (unhex('c0000000000000000000000000000001'), unhex('0fa91ce3e96a4bc2be4bd9ce752c3425'), unhex('a4000000000000000000000000000001'), unhex('0fa91ce3e96a4bc2be4bd9ce752c3425'));")
        FBSetProgrammParameter("KatPflege", FBProgramParameterType.STRING, "BACKEND")
        Using New ShopApi(Datenbank)
            Assert.Equal("", Shopware6_Zusatzfeld_Anlegen("CS_SC6_KatNr", "Kategorienummer", "category"))
            Dim Einstellungen As FrmEinstSyncKatEinstellungen = Seite(Of FrmEinstSyncKatEinstellungen)("SYNCKATEGORIE_EINSTELLUNGEN")
            Assert.True(Einstellungen.RadKatPflege_backend.Checked)
            Assert.Equal("(7) Katalog", Assert.Single(Einstellungen.TVSW6Kategorien.Nodes.Cast(Of TreeNode)).Text)

            Dim Datei As String = Path.Combine(Path.GetTempPath(), "sc6_tzg_" & Guid.NewGuid.ToString("N") & ".txt")
            Using M As New Meldungen("OK")
                Speichern_als(Datei, Sub() Einstellungen.CmdTreeviewToText.PerformClick())
                Assert.Contains("TreeView exportiert!", Assert.Single(M.Texte))
            End Using
            Assert.Contains("(7) Katalog", File.ReadAllText(Datei))
            File.Delete(Datei)

        End Using
    End Sub

    Private Shared Function Texte(Zeile As Object) As List(Of String)
        Dim Liste As New List(Of String)
        For i As Integer = 0 To Zeile.Cells.Count - 1
            Liste.Add(CStr(Zeile.Cells(i).Text))
        Next
        Return Liste
    End Function

    Private Shared Sub ShopBefehle(ParamArray Befehle As String())
        Assert.Equal("", MySQLConnectToDatabase(GetMySQLZugangsdaten(True), False))
        For Each Befehl As String In Befehle
            Assert.True(MySQLExecuteSQLNonQuery(Befehl, False), Befehl)
        Next
    End Sub

End Class
