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

    ''' <summary>
    ''' Name of the shop database for every test; it is selected in the constructor, passed to each
    ''' ShopApi scope and used as the schema when information_schema is asked for the two stored
    ''' procedures.
    ''' </summary>
    Private Const Datenbank As String = "shop_tzg_sync"
    ''' <summary>
    ''' Shop language ID saved as main language by Hauptsprache_Deutsch; FELDZUWEISUNGEN rows are
    ''' filtered by it as written here, while the combo on the general page lists it in lower case
    ''' (see the first assertion of the main language test).
    ''' </summary>
    Private Const Deutsch As String = "2FBB5FE2E29A4D70AA5854CE7CE3E20B"
    ''' <summary>
    ''' Second shop language ID; the language test selects it as main language, and it is the target
    ''' when field assignments are copied to another language.
    ''' </summary>
    Private Const Englisch As String = "A0000000000000000000000000000002"
    ''' <summary>
    ''' Settings window shared by all Seite calls of one test; it stays Nothing until the first
    ''' Seite call opens it, and Dispose closes it.
    ''' </summary>
    Private Fenster As FrmEinstAllgemein
    ''' <summary>Die Meldungen, die das Öffnen der letzten Seite zeigte (mit OK beantwortet).</summary>
    Private Hinweise As List(Of String)

    ''' <summary>
    ''' xUnit builds a new instance for each test, so every test starts on a new Firebird database
    ''' brought up to date, with the shop database selected and no main language held in memory.
    ''' </summary>
    Public Sub New()
        NeueDatenbank()
        ' Every message the update check shows is answered with OK, so the constructor never waits
        ' on a dialog.
        Using New Meldungen("OK")
            Datenbank_auf_Updates_Pruefen()
        End Using
        ShopDatenbank(Datenbank)
        ' Cleared so that no main language from an earlier test carries over into this one.
        HauptspracheID = ""
    End Sub

    ''' <summary>
    ''' Cleans up the shared program state so the next test starts like the constructor left it:
    ''' windows first, then the MySQL connection, then the license flag and the main language
    ''' global.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        If Fenster IsNot Nothing Then Fenster.Dispose()
        ' The list is copied first because disposing a form takes it out of Application.OpenForms,
        ' and enumerating that collection while it changes would throw; this also closes relation
        ' windows the tests opened.
        For Each Offen As Form In Application.OpenForms.Cast(Of Form).ToList
            Offen.Dispose()
        Next
        MySQLVerbindung_Trennen()
        ' The document upload test switches this module flag on; resetting it here keeps the other
        ' tests from seeing the upload node.
        CSProgrammLizenz.ModulVorgangPDFupload = False
        HauptspracheID = ""
    End Sub

    ''' <summary>Die Hauptsprache, wie die Seite Allgemein sie speichert.</summary>
    Private Shared Sub Hauptsprache_Deutsch()
        ' Writes the ID as the general page stores it, then clears the parameter hash and the
        ' global so later reads see this value and not an earlier one.
        FBSetProgrammParameter("HauptspracheID", FBProgramParameterType.STRING, Deutsch)
        FBHashProgrammParameter.Clear()
        HauptspracheID = ""
    End Sub

    ''' <summary>Anmeldung am ERP-Stand-in (eigene Kopie seiner Daten) und seine Tabellen, wie das Anmeldefenster sie öffnet.</summary>
    Private Shared Sub ERP_anmelden()
        ' Each call works on its own copy with a GUID in the name, so the writes in the category
        ' takeover test never reach the shared XML file; BPNT_DATA points to the copy and that
        ' test reads the copy back through the same variable.
        Dim Kopie As String = Path.Combine(Path.GetTempPath(), "sc6_bpnt_" & Guid.NewGuid.ToString("N") & ".xml")
        File.Copy(Path.Combine(Projektordner, "stubs", "BpNT", "BpNT.xml"), Kopie)
        Environment.SetEnvironmentVariable("BPNT_DATA", Kopie)
        ' Login must succeed before the ERP tables are opened; with a failed login every later
        ' page that reads the ERP would fail too.
        Assert.True(BPInitialisieren("Admin", "geheim", "MUSTER", "Muster GmbH", "NEXT"))
        Using Login As New FrmLogin
            Assert.True(Login.BP_Tabellen_Initialisieren())
        End Using
    End Sub

    ''' <summary>Öffnet das Einstellungsfenster (falls nicht offen), verbindet mit dem Shop und klickt den Knoten in TVSync.</summary>
    Private Function Seite(Of T As Form)(Tag As String) As T
        ' The first call opens the window and connects to the shop's MySQL database; an empty
        ' result string means the connection succeeded, anything else fails the test at once.
        If Fenster Is Nothing Then
            Fenster = Einstellungen_oeffnen()
            Assert.Equal("", MySQLConnectToDatabase(GetMySQLZugangsdaten(True), False))
        End If
        ' Searches all levels of TVSync, because page nodes sit below group nodes; the match is on
        ' the node Tag, compared as a string.
        Dim Knoten As TreeNode = Alle(Fenster.TVSync.Nodes).FirstOrDefault(Function(k) CStr(k.Tag) = Tag)
        Assert.NotNull(Knoten)
        Using M As New Meldungen("OK")
            ' OnNodeMouseClick is protected, so reflection raises the NodeMouseClick event as a
            ' left click with click count 1 would; the messages the page shows while loading are
            ' answered with OK.
            GetType(TreeView).GetMethod("OnNodeMouseClick", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(Fenster.TVSync,
                {New TreeNodeMouseClickEventArgs(Knoten, MouseButtons.Left, 1, 0, 0)})
            ' DoEvents runs the pending window messages so the page finishes loading before its
            ' messages are collected into Hinweise.
            Application.DoEvents()
            Hinweise = M.Texte
        End Using
        ' The page the click displayed is held in Einstform; the cast throws if the node opened a
        ' page of a different type than T.
        Return CType(Einstform, T)
    End Function

    ''' <summary>
    ''' Flattens the tree depth-first, each node followed by all its descendants: a root A with
    ''' child B and grandchild C yields A, B, C.
    ''' </summary>
    Private Shared Function Alle(Knoten As TreeNodeCollection) As IEnumerable(Of TreeNode)
        Return Knoten.Cast(Of TreeNode).SelectMany(Function(k) {k}.Concat(Alle(k.Nodes)))
    End Function

    ''' <summary>Verlässt die Seite über einen anderen Knoten; ihr FormClosing speichert.</summary>
    Private Sub Verlassen()
        ' Any click on another node leaves the current page, and saving happens in that page's
        ' FormClosing, so every assertion about saved parameters must come after this call.
        Seite(Of Form)("SYNCHERSTELLER_ALLGEMEIN")
    End Sub

    ''' <summary>
    ''' Reads a string program parameter from APPPARAMETER; values that the pages save, such as
    ''' IDCRYPTO or KatPflege, are checked through it.
    ''' </summary>
    Private Shared Function Parameter(Name As String) As String
        Return FBGetProgrammParameter(Name, FBProgramParameterType.STRING, "APPPARAMETER", Nothing).ToString
    End Function

    ''' <summary>Beantwortet die Eingabebox (InputBox), die Aktion öffnet, mit Text und OK.</summary>
    Private Shared Sub Eingeben(Text As String, Aktion As Action)
        ' The timer must run before Aktion, because Aktion blocks in the modal input box; the
        ' modal loop still processes the timer's ticks, so every 100 ms the tick fills and
        ' confirms the box that is open.
        Using Uhr As New Timer With {.Interval = 100}
            AddHandler Uhr.Tick, Sub()
                                     ' Message boxes are skipped so that an active Meldungen scope
                                     ' answers them; only visible modal forms with a text box are
                                     ' filled, and the first text box gets the text.
                                     For Each Box As Form In Application.OpenForms.Cast(Of Form).Where(Function(f) f.Visible AndAlso f.Modal AndAlso Not f.GetType.Name.Contains("MessageBox")).ToList
                                         Dim Feld As TextBox = Box.Controls.OfType(Of TextBox).FirstOrDefault
                                         If Feld Is Nothing Then Continue For
                                         Feld.Text = Text
                                         ' The ampersand is removed so that a caption with an
                                         ' access key such as "&OK" still matches.
                                         Box.Controls.OfType(Of Button).First(Function(b) b.Text.Replace("&", "") = "OK").PerformClick()
                                     Next
                                 End Sub
            Uhr.Start()
            ' The timer is stopped and released at End Using, after Aktion returns, so it cannot
            ' fill a later dialog.
            Aktion()
        End Using
    End Sub

    <Fact>
    Public Sub Crypto_ID_wird_erzeugt_und_bleibt_bei_Nein()
        ' Without a stored ID the text box is still editable; it is locked once an ID exists.
        Dim Allgemein As FrmEinstSyncAllgemein = Seite(Of FrmEinstSyncAllgemein)("SYNCALLGEMEIN")
        Assert.True(Allgemein.TxtIDCrypto.Enabled)
        ' noch keine ID: nur die zweite Sicherheitsabfrage
        Using M As New Meldungen("Yes")
            Allgemein.CmdCryptoGenerieren.PerformClick()
            Assert.Contains("Nochmals die Sicherheitsabfrage", Assert.Single(M.Texte))
        End Using
        Dim ID As String = Allgemein.TxtIDCrypto.Text
        ' The generated ID is 19 lower-case hex digits, the same shape as the Krypto constant
        ' further down, and it is written to the box right away.
        Assert.Matches("^[0-9a-f]{19}$", ID)
        Assert.False(Allgemein.TxtIDCrypto.Enabled)
        Verlassen()
        ' Only after leaving the page is the ID in IDCRYPTO.
        Assert.Equal(ID, Parameter("IDCRYPTO"))

        Allgemein = Seite(Of FrmEinstSyncAllgemein)("SYNCALLGEMEIN")
        Assert.Equal(ID, Allgemein.TxtIDCrypto.Text)
        Assert.False(Allgemein.TxtIDCrypto.Enabled)
        ' With an ID present the first question warns that records are lost; No ends the click
        ' after that single message.
        Using M As New Meldungen("No")
            Allgemein.CmdCryptoGenerieren.PerformClick()
            Assert.Contains("verlieren alle Datensätze", Assert.Single(M.Texte))
        End Using
        ' Yes to the warning and No to the second question also stops, with exactly two messages,
        ' and the ID stays unchanged.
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
        ' Both combos are filled from the shop: each language entry is the lower-case ID, " - ",
        ' the name and a comma with the locale; the currency entry is ID and ISO code.
        Assert.Equal({Deutsch.ToLower & " - Deutsch,de-DE", Englisch.ToLower & " - English,en-GB"}, Allgemein.ComboHauptspracheID.Items.Cast(Of String))
        Assert.Equal({"b7d2554b0ce847cd82f3ac9bd1c0dfca - EUR"}, Allgemein.ComboHauptWaehrungID.Items.Cast(Of String))
        ' LightPink marks a main language not yet saved; after saving the combos turn LightGreen
        ' and are locked.
        Assert.Equal(Color.LightPink, Allgemein.ComboHauptspracheID.BackColor)
        Assert.True(Allgemein.ComboHauptspracheID.Enabled)
        ' Index 1 is chosen, not the first entry, so the check shows that the selected entry's ID
        ' part is saved and not simply the first one.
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
        ' The change button first asks; No leaves the combo locked, so the saved language cannot
        ' be changed by accident.
        Using M As New Meldungen("No")
            Allgemein.CmdHauptspracheIDändern.PerformClick()
            Assert.Single(M.Texte)
        End Using
        Assert.False(Allgemein.ComboHauptspracheID.Enabled)
        ' Yes on both change buttons unlocks both combos again.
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
            ' The count of one shows the entry was overwritten and no second row was inserted.
            Assert.Equal(1L, MySQLGetLongVALUE("select count(*) from system_config where configuration_key='core.update.previousVersion';"))
            Assert.Contains("6.6.1.0", MySQLGetStringVALUE("select configuration_value from system_config where configuration_key='core.update.previousVersion';"))
            ' neu gelesen über die API
            Assert.Equal({"6", "6", "1", "0"}, Felder.Select(Function(f) f.Text))
            ' The four fields 6, 6, 1 and 0 give the number 6610, read back together with the
            ' fields after the write.
            Assert.Equal(6610, SWVersioninteger)
            ' a two-digit patch part still reads as four digits
            Allgemein.TxtSWVersion_2.Text = "4"
            Allgemein.TxtSWVersion_3.Text = "20"
            Allgemein.TxtSWVersion_4.Text = "2"
            Using New Meldungen("Yes")
                Allgemein.CmdSWVersionsetzen.PerformClick()
            End Using
            Assert.Equal(6420, SWVersioninteger)
        End Using
    End Sub

    <Fact>
    Public Sub Adressoptionen_werden_gespeichert_und_der_Adressupload_bleibt_ohne_Modul_aus()
        ' The parameter is set to True beforehand to show that the page, without the address
        ' upload module, still shows the box unchecked and locked and saves False on leaving.
        FBSetProgrammParameter("AdrUp_Aktiv", FBProgramParameterType.BOOLEAN, True)
        Dim Adresse As FrmEinstSyncAdresseAllgemein = Seite(Of FrmEinstSyncAdresseAllgemein)("SYNCADRESSE_ALLGEMEIN")
        Assert.False(Adresse.ChkAdrUp_Aktiv.Checked)
        Assert.False(Adresse.ChkAdrUp_Aktiv.Enabled)
        Assert.False(Adresse.CmdAdrDwn_B2BDefaultAuthId.Enabled)
        ' die Dublettenprüfung schaltet ihre Unteroptionen frei
        Assert.False(Adresse.ChkDublettenSendmail.Enabled)
        ' Checking the duplicate check unlocks its sub-options, such as the mail option.
        Adresse.ChkDublettenCheckAktiv.Checked = True
        Assert.True(Adresse.ChkDublettenSendmail.Enabled)
        ' A path that does not exist: playing the sound gives only the message that the file
        ' cannot be found.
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

        ' The reopened page shows the saved values; the mail option is unlocked because
        ' DublettenCheckAktiv was saved as True.
        Adresse = Seite(Of FrmEinstSyncAdresseAllgemein)("SYNCADRESSE_ALLGEMEIN")
        Assert.True(Adresse.ChkAdrSyncAll.Checked)
        Assert.True(Adresse.ChkDublettenSendmail.Enabled)
        Assert.Equal("20001", Adresse.TxtBPAdrNR_Neu_ab.Text)
    End Sub

    <Fact>
    Public Sub Dokument_Upload_zeigt_die_Belegnummer_des_Musterdateinamens_und_speichert_die_Ausdruecke()
        ' Without the upload module the upload node is missing from the tree; Find searches all
        ' levels by node name.
        Fenster = Einstellungen_oeffnen()
        Assert.Empty(Fenster.TVSync.Nodes.Find("TVSync_VORGANG_DOKUPLOAD2", True))
        ' The window is disposed and reset so that the next Seite call builds a new window, whose
        ' tree now reflects the module flag set below.
        Fenster.Dispose()
        Fenster = Nothing
        ' Dispose resets this flag, so the module stays on only for this test.
        CSProgrammLizenz.ModulVorgangPDFupload = True
        FBSetProgrammParameter("VorgangDokUpload_Aktiv", FBProgramParameterType.BOOLEAN, True)
        Dim Dokumente As FrmEinstSyncVorgangDokUpload = Seite(Of FrmEinstSyncVorgangDokUpload)("SYNCVORGANG_DOKUPLOAD")
        Assert.Equal("Rechnung RE22-12345 Kunde 10212.pdf", Dokumente.TxtVorgangDokUpload_Musterdateiname.Text)
        ' The invoice expression is applied to the sample file name and finds "RE22-12345"; the
        ' preview turns green.
        Dokumente.TxtVorgangDokUploadRE_RegEx.Text = "RE\d{2}-\d{5}"
        Assert.Equal("RE22-12345", Dokumente.LblVorschau.Text)
        Assert.Equal(Color.LightGreen, Dokumente.LblVorschau.BackColor)
        ' ein unvollständiger Ausdruck lässt die Vorschau stehen
        Dokumente.TxtVorgangDokUploadRE_RegEx.Text = "RE(\d"
        Assert.Equal("RE22-12345", Dokumente.LblVorschau.Text)
        ' The valid expression is put back so the value saved on leaving is the valid one.
        Dokumente.TxtVorgangDokUploadRE_RegEx.Text = "RE\d{2}-\d{5}"

        ' das Feld der Gutschrift bekommt den Fokus: die Vorschau prüft jetzt seinen Ausdruck
        GetType(Control).GetMethod("OnGotFocus", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(Dokumente.TxtVorgangDokUploadGS_RegEx, {EventArgs.Empty})
        ' "GS" followed by four digits does not occur in the invoice sample name, so the preview
        ' shows the pink message; the new sample name then gives "GS2022-00042".
        Dokumente.TxtVorgangDokUploadGS_RegEx.Text = "GS\d{4}-\d{5}"
        Assert.Equal("<Im Musterdateinamen kann keine Belegnummer erkannt werden>", Dokumente.LblVorschau.Text)
        Assert.Equal(Color.LightPink, Dokumente.LblVorschau.BackColor)
        Dokumente.TxtVorgangDokUpload_Musterdateiname.Text = "Gutschrift GS2022-00042.pdf"
        Assert.Equal("GS2022-00042", Dokumente.LblVorschau.Text)
        ' The folder is entered with a trailing backslash and saved without it.
        Dokumente.TxtVorgangDokUpload_OrdnerPDF.Text = "C:\Belege\"
        Verlassen()

        Assert.Equal("RE\d{2}-\d{5}", Parameter("VorgangDokUploadRE_RegEx"))
        Assert.Equal("GS\d{4}-\d{5}", Parameter("VorgangDokUploadGS_RegEx"))
        Assert.Equal("C:\Belege", Parameter("VorgangDokUpload_OrdnerPDF"))
    End Sub

    <Fact>
    Public Sub Artikel_Sprache_kopiert_die_Zuweisungen_auf_eine_andere_Sprache_und_weist_unbekannte_IDs_ab()
        ' The field list of the language page needs the main language and the ERP tables, so both
        ' are set up before the page opens.
        Hauptsprache_Deutsch()
        ERP_anmelden()
        Dim Sprache As FrmEinstSyncSprache = Seite(Of FrmEinstSyncSprache)("SYNCARTIKEL_UPLOADSPRACHE")
        Using New Meldungen("Yes")
            ' Yes confirms the question before the field list is rebuilt from the shop.
            Sprache.CmdFeldListeAktualisieren.PerformClick()
        End Using
        ' je Sprache des Shops eine Zeile je Feld von product_translation
        Assert.Equal(2, FBGetRecordcount("FELDZUWEISUNGEN", "select * from FELDZUWEISUNGEN where ZIELTABELLE='product_translation' and FELDNAME='name';", Nothing))
        Assert.StartsWith(Deutsch, Sprache.Combosprache.Text)
        ' The German name row gets an assignment and is made active, so the copy to another
        ' language has a value to carry over.
        Assert.True(FBExecuteSQLNonQuery("update FELDZUWEISUNGEN set FELDZUWEISUNG='Artikel.KuBez5', INAKTIV='False' where ZIELTABELLE='product_translation' and FELDNAME='name' and SPRACHE='" & Deutsch & "';", Nothing, ""))

        Using M As New Meldungen("OK")
            ' An ID the shop does not have is refused with one message; copying onto the source
            ' language is refused too, and the English row stays empty.
            Eingeben("FFFF0000000000000000000000000000", Sub() Sprache.CmdKopieren.PerformClick())
            Assert.Contains("Die Ziel-Sprach-ID gibt es nicht.", Assert.Single(M.Texte))
            Eingeben(Deutsch, Sub() Sprache.CmdKopieren.PerformClick())
            Assert.Contains("nicht auf sich selbst kopiert", M.Texte.Last)
        End Using
        Assert.Equal("", FBGetOneStringValue("select FELDZUWEISUNG from FELDZUWEISUNGEN where ZIELTABELLE='product_translation' and FELDNAME='name' and SPRACHE='" & Englisch & "';", ""))

        ' With a valid target the copy takes over both the assignment and the INAKTIV flag of the
        ' source row.
        Using M As New Meldungen("OK")
            Eingeben(Englisch, Sub() Sprache.CmdKopieren.PerformClick())
            Assert.Contains("Daten wurden kopiert", Assert.Single(M.Texte))
        End Using
        Assert.Equal("Artikel.KuBez5", FBGetOneStringValue("select FELDZUWEISUNG from FELDZUWEISUNGEN where ZIELTABELLE='product_translation' and FELDNAME='name' and SPRACHE='" & Englisch & "';", ""))
        Assert.Equal("False", FBGetOneStringValue("select INAKTIV from FELDZUWEISUNGEN where ZIELTABELLE='product_translation' and FELDNAME='name' and SPRACHE='" & Englisch & "';", ""))
    End Sub

    ''' <summary>Klickt im Raster der Feldzuweisungsseite die Zeile des Feldes an, wie die Maus (CellClick).</summary>
    Private Shared Sub Feld_anklicken(Zuweisung As FrmEinstSync, Feldname As String)
        ' Texte returns a list, so Contains means one cell text equals Feldname exactly; the first
        ' such row is taken and First throws if none exists.
        Dim Zeile = Zuweisung.DGVFelder.Rows.First(Function(z) Texte(z).Contains(Feldname))
        ' DGVFelder_CellClick is private, so reflection calls it with a click on column 1 of the
        ' row; the field name label confirms which field is now open.
        GetType(FrmEinstSync).GetMethod("DGVFelder_CellClick", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(Zuweisung,
            {Zuweisung.DGVFelder, New PureComponents.EntrySet.Lists.LightGrid.CellClickEventArgs(Zeile.Cells(1))})
        Assert.Equal(Feldname, Zuweisung.LblFeldname.Text)
    End Sub

    <Fact>
    Public Sub Feldzuweisung_Artikel_Feldliste_aus_dem_Shop_Vorgabe_Magic_Relationen_Pruefung_und_Speichern_beim_Schliessen()
        Hauptsprache_Deutsch()
        ERP_anmelden()
        Dim Zuweisung As FrmEinstSync = Seite(Of FrmEinstSync)("SYNCARTIKEL_UPLOAD")
        ' The row count before the update; afterwards the grid must show exactly the visible UP
        ' rows for product, more than ten rows more than before.
        Dim Vorher As Integer = Zuweisung.DGVFelder.Rows.Count
        ' A demo article is already chosen when the page opens, and its number is saved on
        ' leaving.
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
        ' Relationen opens a window of its own, and exactly one is expected; it lists the two tax
        ' rates of the shop.
        Dim Relationen As FrmRelationen = Application.OpenForms.OfType(Of FrmRelationen).Single()
        Assert.Equal("mögliche Steuersätze", Relationen.Text)
        Assert.Equal(2, Relationen.DGVRelationen.Rows.Count)
        ' Vorgabe shows the default and its take-over button; taking it over hides the button and
        ' copies the default into the assignment.
        Zuweisung.CmdVorgabe.PerformClick()
        Assert.True(Zuweisung.CmdVorgabeUebernehmen.Visible)
        Dim Vorgabe As String = Zuweisung.TxtVorgabe.Text
        Zuweisung.CmdVorgabeUebernehmen.PerformClick()
        Assert.False(Zuweisung.CmdVorgabeUebernehmen.Visible)
        Assert.Equal(Vorgabe, Zuweisung.TxtFeldzuweisung.Text)
        Assert.True(Zuweisung.CmdMagic.Visible)
        ' Magic asks about the tax rate assignment; Yes replaces the assignment with an IF formula
        ' on the ERP tax key.
        Using M As New Meldungen("Yes")
            Zuweisung.CmdMagic.PerformClick()
            Assert.Contains("Steuersatzzuweisung", Assert.Single(M.Texte))
        End Using
        Assert.StartsWith("Es muss eine Wenn -> Dann Abfrage erstellt werden", Zuweisung.TxtFeldzuweisung.Text)
        Assert.Contains("IF(Atrim$(Left$(Artikel.StSchl,2))=", Zuweisung.TxtFeldzuweisung.Text)
        Dim Magic As String = Zuweisung.TxtFeldzuweisung.Text

        ' ein anderes Feld wählen speichert das vorige
        Feld_anklicken(Zuweisung, "ean")
        ' Clicking another field afterwards saves this assignment before the tax field is opened
        ' again.
        Zuweisung.TxtFeldzuweisung.Text = "Artikel.ArtNr"
        Feld_anklicken(Zuweisung, "tax_id")
        ' alle Felder prüfen: Pflichtfelder ohne Zuweisung sind Fehler
        Using M As New Meldungen("OK")
            Zuweisung.CmdCheckAllForErrors.PerformClick()
            Assert.Contains("Folgende Felder enthalten Fehler:", M.Texte.Last)
        End Using
        ' After the full check this program parameter reads 1000; IntegerNotDBNull gives 0 when it
        ' has no value.
        Assert.Equal(1000, IntegerNotDBNull(FBGetProgrammParameter("LUPENCHECK_ART_UP", FBProgramParameterType.INTEGER, "APPPARAMETER", Nothing), 0))
        Verlassen()
        ' Leaving the page saves the formula of the tax field and the assignment typed for ean.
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
            ' The order page offers two demo orders and a search button.
            Assert.Equal(2, Zuweisung.ComboVorschauDemoNr.Items.Count)
            Assert.True(Zuweisung.CmdSearchID.Visible)
            Using New Meldungen("Yes")
                Zuweisung.CmdFeldListeAktualisieren.PerformClick()
            End Using
            ' die Felder der ERP-Tabelle Vorgang
            Assert.True(Zuweisung.DGVFelder.Rows.Count > 0)
            ' The rebuilt list comes from the ERP table; BELEGNR exists exactly once, so updating
            ' adds no duplicate rows.
            Assert.Equal(Zuweisung.DGVFelder.Rows.Count, FBGetRecordcount("FELDZUWEISUNGEN", "select * from FELDZUWEISUNGEN where ZIELTABELLE='VORGANG' and UPORDOWN='DOWN' and INVISIBLE=0;", Nothing))
            Assert.True(FBGetRecordcount("FELDZUWEISUNGEN", "select * from FELDZUWEISUNGEN where ZIELTABELLE='VORGANG' and FELDNAME='BELEGNR';", Nothing) = 1)

            ' The search takes an order number through the input box; 10001 selects the entry "ID
            ' - number - customer".
            Eingeben("10001", Sub() Zuweisung.CmdSearchID.PerformClick())
            Assert.Equal("e0000000000000000000000000000002 - 10001 - Erika Musterfrau", Zuweisung.ComboVorschauDemoNr.Text)
            Using M As New Meldungen("OK")
                ' An unknown number gives a message and keeps the previous selection, which is
                ' then saved under SWVORSCHAUDEMOORDERNR.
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
        ' The manufacturer list holds the field link, matched as an exact cell text.
        Assert.Contains(Hersteller.DGVFelder.Rows, Function(z) Texte(z).Contains("link"))
        Assert.Equal(Hersteller.DGVFelder.Rows.Count, FBGetRecordcount("FELDZUWEISUNGEN", "select * from FELDZUWEISUNGEN where ZIELTABELLE='product_manufacturer' and QUELLTABELLE='HERSTELLER' and INVISIBLE=0;", Nothing))

        Dim Sprache As FrmEinstSyncSprache = Seite(Of FrmEinstSyncSprache)("SYNCKATEGORIE_UPLOADSPRACHE")
        Using New Meldungen("Yes")
            Sprache.CmdFeldListeAktualisieren.PerformClick()
        End Using
        ' After the update each shop language has exactly one name row for the category
        ' translation.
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
            ' The default is classic upkeep with the create button locked; switching to backend
            ' names the button ANLEGEN and keeps the fill button locked.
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
            ' The custom field exists once in the shop, and the only category, having no number
            ' yet, gets number 1 in its German translation.
            Assert.Equal(1L, MySQLGetLongVALUE("select count(*) from custom_field where name='Kategorienummer';"))
            Assert.Equal("1", MySQLGetStringVALUE("select json_extract(custom_fields,'$.Kategorienummer') from category_translation where category_id=unhex('a4000000000000000000000000000001') and language_id=unhex('" & Deutsch & "');"))
            ' Without duplicates the duplicate button reads OK, and the tree shows each category
            ' as "(number) name".
            Assert.Equal("OK", Einstellungen.CmdKatFelderDoppelt.Text)
            Assert.Equal("(1) Katalog", Assert.Single(Einstellungen.TVSW6Kategorien.Nodes.Cast(Of TreeNode)).Text)

            ' eine zweite Kategorie mit derselben Nummer
            Assert.True(MySQLExecuteSQLNonQuery("insert into category (id, version_id, parent_id, active, created_at) values (unhex('a4000000000000000000000000000002'), unhex('0fa91ce3e96a4bc2be4bd9ce752c3425'), unhex('a4000000000000000000000000000001'), 1, now());", False))
            Assert.True(MySQLExecuteSQLNonQuery("insert into category_translation (category_id, category_version_id, language_id, name, custom_fields, created_at) values (unhex('a4000000000000000000000000000002'), unhex('0fa91ce3e96a4bc2be4bd9ce752c3425'), unhex('" & Deutsch & "'), 'Tassen', '{""Kategorienummer"": 1}', now());", False))
            Using M As New Meldungen("OK")
                ' Clicking the backend option again repeats the check; the one message names the
                ' affected category.
                Einstellungen.RadKatPflege_backend.PerformClick()
                Dim Text As String = Assert.Single(M.Texte)
                Assert.Contains("Es gibt ein Problem mit folgenden Kategorien:", Text)
                Assert.Contains("Tassen", Text)
            End Using
            ' The duplicate button lists both categories with number 1 in a relations window.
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
        ' The category gets number 7 and the product is linked to it, so the tree shows "(7)
        ' Katalog".
        ShopBefehle("update category_translation set custom_fields='{""Kategorienummer"": 7}' where category_id=unhex('a4000000000000000000000000000001');",
                    "insert into product_category (product_id, product_version_id, category_id, category_version_id) values (unhex('c0000000000000000000000000000001'), unhex('0fa91ce3e96a4bc2be4bd9ce752c3425'), unhex('a4000000000000000000000000000001'), unhex('0fa91ce3e96a4bc2be4bd9ce752c3425'));")
        FBSetProgrammParameter("KatPflege", FBProgramParameterType.STRING, "BACKEND")
        Using New ShopApi(Datenbank)
            ' The custom field is created directly; an empty result string means it was created.
            Assert.Equal("", Shopware6_Zusatzfeld_Anlegen("CS_SC6_KatNr", "Kategorienummer", "category"))
            Dim Einstellungen As FrmEinstSyncKatEinstellungen = Seite(Of FrmEinstSyncKatEinstellungen)("SYNCKATEGORIE_EINSTELLUNGEN")
            Assert.True(Einstellungen.RadKatPflege_backend.Checked)
            Assert.Equal("(7) Katalog", Assert.Single(Einstellungen.TVSW6Kategorien.Nodes.Cast(Of TreeNode)).Text)

            ' A unique file name in the temp folder, deleted again after the content check.
            Dim Datei As String = Path.Combine(Path.GetTempPath(), "sc6_tzg_" & Guid.NewGuid.ToString("N") & ".txt")
            Using M As New Meldungen("OK")
                ' Speichern_als provides Datei as the target while the export click runs; a single
                ' message confirms the export.
                Speichern_als(Datei, Sub() Einstellungen.CmdTreeviewToText.PerformClick())
                Assert.Contains("TreeView exportiert!", Assert.Single(M.Texte))
            End Using
            Assert.Contains("(7) Katalog", File.ReadAllText(Datei))
            File.Delete(Datei)

        End Using
    End Sub

    ''' <summary>
    ''' Same shape as a generated crypto ID, 19 hex digits; the expected new IDs append 13 more
    ''' digits to it, 32 in all, the length of the IDs they replace.
    ''' </summary>
    Private Const Krypto As String = "0123456789abcdef012"
    ''' <summary>
    ''' Version ID written into every version column of the rows the tests insert into the shop.
    ''' </summary>
    Private Const Live As String = "0fa91ce3e96a4bc2be4bd9ce752c3425"
    Private Const Katalog As String = "a4000000000000000000000000000001"
    Private Const Tischkultur As String = "a4000000000000000000000000000002"
    Private Const Kaffeetasse As String = "c0000000000000000000000000000001"
    Private Const Teebeutel As String = "c0000000000000000000000000000002"

    ''' <summary>
    ''' Klickt auf der Seite Allgemein "Crypto IDs ändern", bestätigt den Hinweis und gibt in der Kennwortabfrage Kennwort mit
    ''' OK ein; gibt das Fenster zum Tausch der IDs zurück, wenn es danach offen ist.
    ''' </summary>
    Private Shared Function Kryptowechsel_oeffnen(Allgemein As FrmEinstSyncAllgemein, Kennwort As String) As FrmEinstSyncAllgemeinChangeCrypto
        ' The password box is filled by the timer on each tick while the click runs; the hint that
        ' access needs a password is answered OK and must be the only message.
        Using M As New Meldungen("OK"), Uhr As New Timer With {.Interval = 100}
            AddHandler Uhr.Tick, Sub()
                                     For Each Abfrage As FrmPasswordInputBox In Application.OpenForms.OfType(Of FrmPasswordInputBox).Where(Function(f) f.Visible).ToList
                                         Abfrage.TxtKennwort.Text = Kennwort
                                         Abfrage.CmdOK.PerformClick()
                                     Next
                                 End Sub
            Uhr.Start()
            Allgemein.CmdChangeCrypto.PerformClick()
            Assert.Contains("Zugang nur mit Kennwort möglich!", Assert.Single(M.Texte))
        End Using
        ' DoEvents lets the window open before it is looked for; with a wrong password none is
        ' visible and Nothing is returned.
        Application.DoEvents()
        Return Application.OpenForms.OfType(Of FrmEinstSyncAllgemeinChangeCrypto).SingleOrDefault(Function(f) f.Visible)
    End Function

    ''' <summary>Der Inhalt der einen Datei im Ordner, deren Name mit Anfang beginnt (dahinter der Zeitstempel).</summary>
    Private Shared Function Inhalt(Ordner As String, Anfang As String) As String
        ' The file names carry a timestamp after the prefix, so the prefix and "*.csv" find the
        ' file; Single fails if a step wrote none or more than one.
        Return File.ReadAllText(Assert.Single(Directory.GetFiles(Ordner, Anfang & "*.csv")))
    End Function

    ''' <summary>Ein Befehl an die Shopdatenbank; die Werte gehen als Parameter @p0, @p1, … mit.</summary>
    Private Shared Sub ShopBefehl(Sql As String, ParamArray Werte As Object())
        ' Connects before every command; each value in Werte becomes a named parameter, so "Küche"
        ' and Katalog go in as @p0 and @p1 and are never quoted into the SQL text.
        Assert.Equal("", MySQLConnectToDatabase(GetMySQLZugangsdaten(True), False))
        Using Befehl As New MySql.Data.MySqlClient.MySqlCommand(Sql)
            For i As Integer = 0 To Werte.Length - 1
                Befehl.Parameters.AddWithValue("@p" & i.ToString, Werte(i))
            Next
            ' On failure the SQL text is the assertion message, so the failing command is named.
            Assert.True(MySQLExecuteQueryWithParameter(Befehl, False), Sql)
        End Using
    End Sub

    ''' <summary>Ein Wert aus der Shopdatenbank; die Werte gehen als Parameter @p0, @p1, … mit.</summary>
    Private Shared Function ShopWert(Sql As String, ParamArray Werte As Object()) As String
        ' Keys follow the same @p0, @p1 pattern as ShopBefehl; counts come back as text, such as
        ' "1".
        Dim Parameter As New Hashtable
        For i As Integer = 0 To Werte.Length - 1
            Parameter("@p" & i.ToString) = Werte(i)
        Next
        Return MySQLGetStringValue_With_Parameter(Sql, Parameter)
    End Function

    <Fact>
    Public Sub Crypto_IDs_aendern_nach_dem_Kennwort_sichert_Kategorien_und_Produkte_legt_die_Prozeduren_an_und_schreibt_die_Tauschbefehle()
        Hauptsprache_Deutsch()
        ' A fixed crypto ID makes the new IDs in the written commands predictable.
        FBSetProgrammParameter("IDCRYPTO", FBProgramParameterType.STRING, Krypto)
        ERP_anmelden()
        ' der Kategoriebaum des Shops wie der des ERP (Küche/Tischkultur), die Produkte mit den Artikelnummern des ERP
        ShopBefehl("update category_translation set name=@p0 where category_id=unhex(@p1) and language_id=unhex(@p2);", "Küche", Katalog, Deutsch)
        ShopBefehl("insert into category (id, version_id, parent_id, active, created_at) values (unhex(@p0), unhex(@p1), unhex(@p2), 1, now());", Tischkultur, Live, Katalog)
        ShopBefehl("insert into category_translation (category_id, category_version_id, language_id, name, created_at) values (unhex(@p0), unhex(@p1), unhex(@p2), @p3, now());",
                   Tischkultur, Live, Deutsch, "Tischkultur")
        ShopBefehl("update product set product_number=@p0 where id=unhex(@p1);", "A-100", Kaffeetasse)
        ShopBefehl("update product set product_number=@p0 where id=unhex(@p1);", "A-200", Teebeutel)

        Dim Allgemein As FrmEinstSyncAllgemein = Seite(Of FrmEinstSyncAllgemein)("SYNCALLGEMEIN")
        ' A wrong password leaves no window open; the correct one opens the ID change window.
        Assert.Null(Kryptowechsel_oeffnen(Allgemein, "falsch"))
        Dim Wechsel As FrmEinstSyncAllgemeinChangeCrypto = Kryptowechsel_oeffnen(Allgemein, "****")
        Assert.NotNull(Wechsel)
        ' A unique folder for the step files; Finally removes it even when an assertion fails.
        Dim Ordner As String = Path.Combine(Path.GetTempPath(), "sc6_crypto_" & Guid.NewGuid.ToString("N"))
        Directory.CreateDirectory(Ordner)
        Try
            Wechsel.TxtZielordner.Text = Ordner

            ' Schritt 1: category und category_translation gesichert, je Kategorie der Tausch auf die ID aus der ERP-Kategorie
            Wechsel.CmdSchritt1.PerformClick()
            ' The two counts are the numbers of rows exported from the two category tables.
            Assert.Contains("2 Datensätze wurden exportiert", Wechsel.TxtAblauf.Text)
            Assert.Contains("3 Datensätze wurden exportiert", Wechsel.TxtAblauf.Text)
            Assert.Contains("""" & Tischkultur.ToUpper & """", Inhalt(Ordner, "Kategorien_Schritt1_category_Originaltabelle_"))
            Assert.Contains("""Catalogue""", Inhalt(Ordner, "Kategorien_Schritt1_category_Translation_Originaltabelle_"))
            Dim Befehle As String = Inhalt(Ordner, "Kategorien_Schritt4_category_SQLBefehle_")
            ' Each category gets a CALL of the procedure with its old ID and Krypto followed by 13
            ' more digits, 32 hex digits in all.
            Assert.Contains("CALL changecategoryid('" & Katalog & "', '" & Krypto & "0020000000001');", Befehle)
            Assert.Contains("CALL changecategoryid('" & Tischkultur & "', '" & Krypto & "0020000000002');", Befehle)
            Assert.Contains("where TABELLE.FELD = unhex('" & Tischkultur & "')", Inhalt(Ordner, "Kategorien_Schritt2_category_Blankotabelle_"))
            ' The check query looks for categories whose first 19 hex digits are not the crypto
            ' ID.
            Assert.Contains("LEFT(hex(category.id),19)<>'" & Krypto & "'", Inhalt(Ordner, "Kategorien_Schritt5_category_Gegenprobe_"))

            ' Schritt 2 braucht die Produktprozedur
            Using M As New Meldungen("OK")
                Wechsel.CmdSchritt2.PerformClick()
                Assert.Contains("Erst Prozedur anklicken!", Assert.Single(M.Texte))
            End Using
            Assert.Empty(Directory.GetFiles(Ordner, "Artikel_*"))
            ' Both procedures are created in the shop; the buttons turn green and
            ' information_schema finds both names.
            Wechsel.cmdProductStoredProcedure.PerformClick()
            Wechsel.CmdCategoryStoredProcedure.PerformClick()
            Assert.Equal(Color.LightGreen, Wechsel.cmdProductStoredProcedure.BackColor)
            Assert.Equal(Color.LightGreen, Wechsel.CmdCategoryStoredProcedure.BackColor)
            Assert.Equal("2", ShopWert("select count(*) from information_schema.ROUTINES where ROUTINE_SCHEMA=@p0 and ROUTINE_TYPE='PROCEDURE' and ROUTINE_NAME in (@p1, @p2);",
                                       Datenbank, "changeproductid", "changecategoryid"))
            Assert.Contains("update product set product.id=unhex(p_neueid) where product.id=unhex(p_alteid);", Wechsel.Txt_MysqlProzedur.Text)

            ' Schritt 2: product und product_translation gesichert, je Produkt der Tausch auf die ID aus dem ERP-Artikel gleicher Nummer
            Wechsel.CmdSchritt2.PerformClick()
            Assert.Contains("Artikel Gegenprobebefehle wurden erzeugt", Wechsel.TxtAblauf.Text)
            Assert.Contains("""A-200""", Inhalt(Ordner, "Artikel_Schritt2_product_Originaltabelle_"))
            Assert.Contains("""Kaffeetasse""", Inhalt(Ordner, "Artikel_Schritt2_product_Translation_Originaltabelle_"))
            Befehle = Inhalt(Ordner, "Artikel_Schritt4_product_SQLBefehle_")
            Assert.Contains("CALL changeproductid('" & Kaffeetasse & "', '" & Krypto & "0010000000001');", Befehle)
            Assert.Contains("CALL changeproductid('" & Teebeutel & "', '" & Krypto & "0010000000002');", Befehle)
            Assert.Contains("update product set product.id=unhex('" & Krypto & "0010000000002') where product.id=unhex('" & Teebeutel & "');",
                            Inhalt(Ordner, "Artikel_Schritt4a_EINZELBEFEHLE_product_SQLBefehle_"), StringComparison.OrdinalIgnoreCase)
            ' nur Dateien geschrieben: die IDs im Shop sind noch die alten
            Assert.Equal("1", ShopWert("select count(*) from product where id=unhex(@p0) and product_number=@p1;", Kaffeetasse, "A-100"))
        Finally
            Directory.Delete(Ordner, True)
        End Try
    End Sub

    ''' <summary>Ein Hersteller im Shop mit seinem Namen in der Hauptsprache.</summary>
    Private Shared Sub Hersteller_anlegen(Id As String, Name As String)
        ' Two inserts: the manufacturer row with the version ID, then its name in the main
        ' language.
        ShopBefehl("insert into product_manufacturer (id, version_id, created_at) values (unhex(@p0), unhex(@p1), now());", Id, Live)
        ShopBefehl("insert into product_manufacturer_translation (product_manufacturer_id, product_manufacturer_version_id, language_id, name, created_at) " &
                   "values (unhex(@p0), unhex(@p1), unhex(@p2), @p3, now());", Id, Live, Deutsch, Name)
    End Sub

    <Fact>
    Public Sub Crypto_IDs_aendern_Hersteller_per_Adressnummer_Hersteller_ohne_Artikel_fremde_Bilder_loeschen_und_fremde_Tabellen_pruefen()
        ' The first image ID starts with the crypto ID and the second does not; step 5 must delete
        ' only the second.
        Const Lieferant As String = "f1000000000000000000000000000001"
        Const Altlast As String = "f1000000000000000000000000000002"
        Const EigenesBild As String = Krypto & "1010000000001"
        Const FremdesBild As String = "f2000000000000000000000000000001"
        Hauptsprache_Deutsch()
        FBSetProgrammParameter("IDCRYPTO", FBProgramParameterType.STRING, Krypto)
        ERP_anmelden()
        Hersteller_anlegen(Lieferant, "Lieferant GmbH")
        ShopBefehl("update product set product_manufacturer_id=unhex(@p0) where id=unhex(@p1);", Lieferant, Kaffeetasse)
        ' Each image gets a media row and a link to the coffee cup; its ID serves as both the link
        ' ID and media_id.
        For Each Bild As String In {EigenesBild, FremdesBild}
            ShopBefehl("insert into media (id, file_name, created_at) values (unhex(@p0), @p0, now());", Bild)
            ShopBefehl("insert into product_media (id, version_id, product_id, product_version_id, media_id, position, created_at) values (unhex(@p0), unhex(@p1), unhex(@p2), unhex(@p1), unhex(@p0), 1, now());",
                       Bild, Live, Kaffeetasse)
        Next

        Using New ShopApi(Datenbank)
            Dim Allgemein As FrmEinstSyncAllgemein = Seite(Of FrmEinstSyncAllgemein)("SYNCALLGEMEIN")
            Dim Wechsel As FrmEinstSyncAllgemeinChangeCrypto = Kryptowechsel_oeffnen(Allgemein, "****")
            Assert.NotNull(Wechsel)
            Dim Ordner As String = Path.Combine(Path.GetTempPath(), "sc6_crypto_" & Guid.NewGuid.ToString("N"))
            Directory.CreateDirectory(Ordner)
            Try
                Wechsel.TxtZielordner.Text = Ordner

                ' Schritt 4: je Hersteller die Adressnummer im ERP (70001, Suchbegriff LIEFERANT), bestätigt mit Ja
                Using M As New Meldungen("Yes")
                    ' Step 4 asks for the ERP address number of each manufacturer through the
                    ' input box; 70001 maps to LIEFERANT and Yes confirms the assignment.
                    Eingeben("70001", Sub() Wechsel.CmdSchritt4.PerformClick())
                    Assert.Contains("Lieferant GmbH" & vbNewLine & "wurde die Adresse: LIEFERANT hinterlegt", Assert.Single(M.Texte))
                End Using
                Assert.Contains("Hersteller Gegenprobebefehle wurden erzeugt", Wechsel.TxtAblauf.Text)
                Assert.Contains("""" & Lieferant.ToUpper & """", Inhalt(Ordner, "Hersteller_Schritt3_product_manufacturer_Originaltabelle_"))
                Assert.Contains("""Lieferant GmbH""", Inhalt(Ordner, "Hersteller_Schritt3_product_manufacturer_Translation_Originaltabelle_"))
                Dim Befehle As String = Inhalt(Ordner, "Hersteller_Schritt4_productmanufacturer_SQLBefehle_")
                ' Besides the new manufacturer ID, a second command moves the products'
                ' references, so products stay linked to the renamed manufacturer.
                Assert.Contains("update product_manufacturer set product_manufacturer.id=unhex('" & Krypto & "0030000000002') where product_manufacturer.id=unhex('" & Lieferant & "');", Befehle)
                Assert.Contains("update product set product.product_manufacturer_id=unhex('" & Krypto & "0030000000002') where product.product_manufacturer_id=unhex('" & Lieferant & "');", Befehle)

                ' Schritt 3: nur der Hersteller, auf den kein Produkt zeigt
                Hersteller_anlegen(Altlast, "Altlast KG")
                Wechsel.CmdClear.PerformClick()
                Wechsel.CmdSchritt3.PerformClick()
                Assert.Contains("Folgende Hersteller haben keinen einzigen Artikel zugewiesen:" & vbNewLine & "Altlast KG" & vbNewLine & "-----", Wechsel.TxtAblauf.Text)
                Assert.DoesNotContain("Lieferant GmbH", Wechsel.TxtAblauf.Text)

                ' Schritt 5: Bilder ohne das Crypto-Präfix werden über die API gelöscht
                Using M As New Meldungen("Yes")
                    Wechsel.CmdSchritt5.PerformClick()
                    Assert.Contains("NICHT durch büro+ angelegt", Assert.Single(M.Texte))
                End Using
                Assert.StartsWith("Alle Bilder anhand der Produkt - Bilderzuordnung gelöscht", Wechsel.TxtAblauf.Text)
                ' No "Problem" in the log means every API delete succeeded; the shop still holds
                ' the image with the crypto prefix.
                Assert.DoesNotContain("Problem", Wechsel.TxtAblauf.Text)
                Assert.Equal("0", ShopWert("select count(*) from media where id=unhex(@p0);", FremdesBild))
                Assert.Equal("1", ShopWert("select count(*) from media where id=unhex(@p0);", EigenesBild))

                ' prüfen: die Tabellen des Shops, die nicht zum bekannten Bestand gehören
                Wechsel.CmdGesamtanzahlTabellen.PerformClick()
                Assert.StartsWith("Folgende Tabellen gibt es im Shopware Shop, die NICHT zur Standardtabelle gehören.", Wechsel.TxtAblauf.Text)
                Dim Fremde As String() = Wechsel.TxtAblauf.Lines.Last.Split(","c)
                Assert.Equal({"b2b_debtor_contact", "vio_customer_price"}, Fremde.OrderBy(Function(t) t))
            Finally
                Directory.Delete(Ordner, True)
            End Try
        End Using
    End Sub

    <Fact>
    Public Sub Kategorien_einmalig_uebernehmen_schreibt_die_Kategorienummern_des_Shops_ins_Selektionsfeld_der_ERP_Artikel()
        Hauptsprache_Deutsch()
        ERP_anmelden()
        ' Two categories with the numbers 7 and 8, and article A-100 linked to both.
        ShopBefehl("update category_translation set custom_fields=@p0 where category_id=unhex(@p1) and language_id=unhex(@p2);", "{""Kategorienummer"": 7}", Katalog, Deutsch)
        ShopBefehl("insert into category (id, version_id, parent_id, active, created_at) values (unhex(@p0), unhex(@p1), unhex(@p2), 1, now());", Tischkultur, Live, Katalog)
        ShopBefehl("insert into category_translation (category_id, category_version_id, language_id, name, custom_fields, created_at) values (unhex(@p0), unhex(@p1), unhex(@p2), @p3, @p4, now());",
                   Tischkultur, Live, Deutsch, "Tischkultur", "{""Kategorienummer"": 8}")
        ' der Artikel A-100 ist im Shop in beiden Kategorien
        ShopBefehl("update product set product_number=@p0 where id=unhex(@p1);", "A-100", Kaffeetasse)
        For Each Kategorie As String In {Katalog, Tischkultur}
            ShopBefehl("insert into product_category (product_id, product_version_id, category_id, category_version_id) values (unhex(@p0), unhex(@p1), unhex(@p2), unhex(@p1));",
                       Kaffeetasse, Live, Kategorie)
        Next
        FBSetProgrammParameter("KatPflege", FBProgramParameterType.STRING, "BACKEND")
        Using New ShopApi(Datenbank)
            Assert.Equal("", Shopware6_Zusatzfeld_Anlegen("CS_SC6_KatNr", "Kategorienummer", "category"))
            Dim Einstellungen As FrmEinstSyncKatEinstellungen = Seite(Of FrmEinstSyncKatEinstellungen)("SYNCKATEGORIE_EINSTELLUNGEN")
            ' angeboten werden die Selektionsfelder vom Typ WideString
            Assert.Equal({"????? - KEIN FELD AUSGEWÄHLT!", "SEL2 - SEL2"}, Einstellungen.ComboArtikel_KatSelFeld.Items.Cast(Of String))
            Assert.True(Einstellungen.ComboArtikel_KatSelFeld.Enabled)
            Einstellungen.ComboArtikel_KatSelFeld.SelectedIndex = 1
            ' Yes starts the takeover and OK answers the final messages; the last one says
            ' everything was processed.
            Using M As New Meldungen("Yes", "OK")
                Einstellungen.CmdKatÜbernehmen.PerformClick()
                Assert.Contains("Alles abgearbeitet.", M.Texte.Last)
            End Using
            Verlassen()
            Assert.Equal("SEL2", Parameter("Artikel_KatSelFeld"))
        End Using

        ' in die Daten des ERP geschrieben, das Änderungsdatum der Artikel unverändert
        Dim Artikel = Xml.Linq.XDocument.Load(Environment.GetEnvironmentVariable("BPNT_DATA")).Root.Elements("Tabelle").Single(Function(t) t.@Name = "Artikel").Elements("Satz")
        Dim Tasse = Artikel.Single(Function(s) s.@ArtNr = "A-100")
        Assert.Equal({"7", "8"}, Tasse.@SEL2.Split(","c).OrderBy(Function(n) n))
        ' The change date must be the one already in the data, so writing SEL2 leaves it as it
        ' was.
        Assert.Equal("2026-01-10T09:00:00", Tasse.@LtzAend)
        ' A-200 is in no category, so SEL2 is missing or empty; If turns a missing attribute into
        ' an empty string.
        Assert.Equal("", If(Artikel.Single(Function(s) s.@ArtNr = "A-200").@SEL2, ""))
    End Sub

    ''' <summary>
    ''' Zeile is typed Object, so Cells and Text are bound late at run time; the list holds each
    ''' cell's text in column order.
    ''' </summary>
    Private Shared Function Texte(Zeile As Object) As List(Of String)
        Dim Liste As New List(Of String)
        For i As Integer = 0 To Zeile.Cells.Count - 1
            Liste.Add(CStr(Zeile.Cells(i).Text))
        Next
        Return Liste
    End Function

    ''' <summary>
    ''' Plain SQL without parameters, after one connect; on failure the failing command is the
    ''' assertion message.
    ''' </summary>
    Private Shared Sub ShopBefehle(ParamArray Befehle As String())
        Assert.Equal("", MySQLConnectToDatabase(GetMySQLZugangsdaten(True), False))
        For Each Befehl As String In Befehle
            Assert.True(MySQLExecuteSQLNonQuery(Befehl, False), Befehl)
        Next
    End Sub

End Class
