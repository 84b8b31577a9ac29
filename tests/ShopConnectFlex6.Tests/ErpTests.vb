Imports System.Drawing
Imports System.Reflection
Imports System.Threading
Imports System.Windows.Forms
Imports ShopConnectFlex6
Imports Xunit

''' <summary>
''' The ERP access (mdlBPNext) against the ERP stand-in (stubs/BpNT) as the program joins it. Each
''' test works on its own copy of the stand-in's data file (BPNT_DATA), so runs never change the
''' shipped stubs/BpNT/BpNT.xml.
''' </summary>
Public Class ErpTests

    Public Sub New()
        NeueDatenbank()
        Dim Kopie As String = Path.Combine(Path.GetTempPath(), "sc6_bpnt_" & Guid.NewGuid.ToString("N") & ".xml")
        File.Copy(Path.Combine(Projektordner, "stubs", "BpNT", "BpNT.xml"), Kopie)
        Environment.SetEnvironmentVariable("BPNT_DATA", Kopie)
    End Sub

    ''' <summary>
    ''' Fills the login window and presses OK as the automatic sign-in does (CmdOK_Click(Nothing, Nothing));
    ''' the window's Load is left out, it opens the machine's own database and asks the update server.
    ''' </summary>
    Private Shared Sub Anmelden(Login As FrmLogin, Kennwort As String)
        Login.TxtBPFirmenname.Text = "Muster GmbH"
        Login.ComboBPMandant.Text = "muster"
        Login.TxtBPAnmeldename.Text = "Admin"
        Login.TxtBPKennwort.Text = Kennwort
        GetType(FrmLogin).GetMethod("CmdOK_Click", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(Login, {Nothing, Nothing})
    End Sub

    <Fact>
    Public Sub Anmeldung_mit_falschem_Kennwort_wird_abgelehnt()
        Using Login As New FrmLogin
            Anmelden(Login, "Geheim")
            Assert.Null(BPapp)
            Assert.Equal("", Login.TxtBPKennwort.Text)
            Assert.Empty(Application.OpenForms.OfType(Of FrmHauptForm))
        End Using
    End Sub

    <Fact>
    Public Sub Anmeldung_oeffnet_die_Tabellen_und_das_Hauptfenster()
        ' the licence is never valid: the DEMO question (and any other dialog) is answered with OK
        Using Login As New FrmLogin, Antwort As New System.Windows.Forms.Timer With {.Interval = 200}
            AddHandler Antwort.Tick, Sub()
                                         For Each F As Form In Application.OpenForms.Cast(Of Form).Where(Function(x) x.Modal).ToList()
                                             F.DialogResult = DialogResult.OK
                                         Next
                                     End Sub
            Antwort.Start()
            Anmelden(Login, "geheim")
            Antwort.Stop()

            Dim Haupt As FrmHauptForm = Application.OpenForms.OfType(Of FrmHauptForm).Single()
            ' closing the main window ends the program, so it is only disposed
            Haupt.Dispose()
            Assert.Equal("ShopConnectFlex6 - Mandant: MUSTER", Haupt.Text)
            Assert.EndsWith(",SUPERVISOR", Haupt.lblToolStripStatusAnmeldestatus.Text)
            Assert.Equal("MUSTER,TEST", FBGetProgrammParameter("BPMANDANT", FBProgramParameterType.STRING, "APPPARAMETER", Nothing).ToString)
        End Using
        ' the second datasets of a table are left out of the list the settings offer
        Assert.Contains("vorgangpositionarchiv", BPTabelleInitialisiert_Lower)
        Assert.DoesNotContain("artikel2", BPTabelleInitialisiert_Lower)
        Assert.Equal({"1"}, BPLager_Stammlagerliste.ToArray)
        Assert.Equal(6, BPArtikel.RecordCount)
        Assert.Equal("1001", BPVorgang_BelegNr.Text)
    End Sub

    <Fact>
    Public Sub Webshopartikel_werden_auf_einer_neuen_Datenbank_in_SYNC_N_ARTIKEL_eingelesen()
        ' flag field and index as a new database has them: nothing set on a settings page
        FBSetProgrammParameter("IDCRYPTO", FBProgramParameterType.STRING, "ab", "APPPARAMETER", Nothing)
        ' the read is started from the UI thread, where the worker reports its progress back
        SynchronizationContext.SetSynchronizationContext(New WindowsFormsSynchronizationContext())

        Assert.True(BPInitialisieren("Admin", "geheim", "MUSTER", "Muster GmbH", "NEXT"))
        Assert.True(BPArtikel_Initialisieren(True))
        Assert.True(Sync_Tabelle_N_einlesen("ARTIKEL"))

        ' only the three flagged articles, the quote in B'400 kept, an empty last-sales date as NULL
        Assert.Equal(3, FBGetRecordcount("SYNC_N_ARTIKEL", "", Nothing))
        Assert.Equal(4, FBGetIntegerVALUE("select bpid from sync_n_artikel where artnr='B''400';", Nothing))
        Assert.Equal(1, FBGetRecordcount("SYNC_N_ARTIKEL", "select count(*) from sync_n_artikel where ltzumsdat is not null;", Nothing))
        Assert.Equal(0, FBGetRecordcount("SYNC_N_ARTIKEL", "select count(*) from sync_n_artikel where artnr='A-300';", Nothing))
        ' the range is taken away again after the read
        Assert.False(BPArtikel.IsRanged)
    End Sub

    <Fact>
    Public Sub Staffelpreise_rechnen_ihre_Vorgabeformeln_aus_den_Preisfeldern_des_Artikels()
        Assert.True(BPInitialisieren("Admin", "geheim", "MUSTER", "Muster GmbH", "NEXT"))
        Assert.True(BPArtikel_Initialisieren(True) And BPMandant_UST_Initialisieren(True) And BPWarengruppen_Initialisieren(False) And BPMandant_AVkBez_Initialisieren(False))
        Using Seite As New FrmEinstSyncArtikPreise, Antwort As New System.Windows.Forms.Timer With {.Interval = 200}
            ' the page's Shown (left out: it reads the shop's currencies and rules) ends by collecting its fields
            GetType(FrmEinstSyncArtikPreise).GetField("AlleControls", BindingFlags.NonPublic Or BindingFlags.Instance).SetValue(Seite, AllControls(Seite))
            ' demo article A-200, price group 0 filled for price discounts; the question before it is answered Yes
            Seite.ComboBPVorschauDemoArtikelNr.Text = "A-200"
            Seite.ComboBPVorschauDemoNr_Textchange()
            Seite.ComboVerkaufspreisgruppe.Text = "0 - Endkunde"
            Seite.RadPreisrabatt.Checked = True
            AddHandler Antwort.Tick, Sub()
                                         For Each F As Form In Application.OpenForms.Cast(Of Form).Where(Function(x) x.Modal).ToList()
                                             F.DialogResult = DialogResult.Yes
                                         Next
                                     End Sub
            Antwort.Start()
            GetType(FrmEinstSyncArtikPreise).GetMethod("CmdVerkaufspreisgruppeAutofill_Click", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(Seite, {Nothing, Nothing})
            Antwort.Stop()

            ' every formula the page wrote for the client's three discount tiers previews; gross tier 0 is the tier-0 price 18.53 plus 19 % of tax key 1, net tier 0 the net price 18.53 itself
            Dim Aktuell As FieldInfo = GetType(FrmEinstSyncArtikPreise).GetField("AktuellesControl", BindingFlags.NonPublic Or BindingFlags.Instance)
            Dim Felder = Enumerable.Range(0, 10).SelectMany(Function(i) {"TxtStaffelpreisbrutto" & i, "TxtStaffelpreisnetto" & i}).
                Select(Function(n) Seite.Controls.Find(n, True)(0)).Where(Function(f) f.Text <> "").ToList()
            Assert.Equal(10, Felder.Count)
            For Each Feld In Felder
                Aktuell.SetValue(Seite, Feld)
                Seite.TxtVorschau.BackColor = Color.White
                Seite.SetVorschau()
                Assert.Equal(Feld.Name & ": " & Color.LightGreen.ToString, Feld.Name & ": " & Seite.TxtVorschau.BackColor.ToString)
            Next
            Aktuell.SetValue(Seite, Seite.TxtStaffelpreisbrutto0)
            Seite.SetVorschau()
            Assert.Equal(22.0507, CDbl(Seite.TxtVorschau.Text), 4)
            Aktuell.SetValue(Seite, Seite.TxtStaffelpreisnetto0)
            Seite.SetVorschau()
            Assert.Equal(18.53, CDbl(Seite.TxtVorschau.Text), 4)
        End Using
    End Sub

    <Fact>
    Public Sub Vorgang_Allgemein_bietet_die_Selektionsfelder_des_Vorgangs_an()
        Assert.True(BPInitialisieren("Admin", "geheim", "MUSTER", "Muster GmbH", "NEXT"))
        ' as the sign-in opens the table
        Assert.True(BPVorgang_Initialisieren(False))
        Using Seite As New FrmEinstSyncVorgangAllgemein
            Seite.Show()
            Application.DoEvents()
            Assert.Contains(Seite.ComboBPVorgang_WSHOPIDFeld.Items.Cast(Of String), Function(Eintrag) Eintrag.StartsWith("SEL1 - "))
        End Using
    End Sub

End Class
