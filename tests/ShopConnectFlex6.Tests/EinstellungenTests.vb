Imports System.Reflection
Imports System.Windows.Forms
Imports ShopConnectFlex6
Imports Xunit

''' <summary>
''' Die Seiten des Einstellungsfensters (Konfiguration → Einstellungen) laden und speichern ihre Felder
''' über ihre eigenen Load-/Shown- und Closing-Handler; dazu die Feldzuweisungsseite (Feldliste
''' aktualisieren, Strg+C / Strg+S) und die B2B-Suche nach der auth_id. Braucht eine X-Anzeige, den
''' Firebird-Server und MariaDB auf 127.0.0.1; die ERP-Tests arbeiten auf einer Kopie der Daten des
''' ERP-Stand-ins.
''' </summary>
Public Class EinstellungenTests
    Implements IDisposable

    Private Const Shop As String = "shop_einstellungentests"

    Public Sub New()
        NeueDatenbank()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        MySQLVerbindung_Trennen()
    End Sub

    ''' <summary>Zeigt die Seite (Load, Shown) und schließt sie (FormClosing speichert), wie der Baum es tut.</summary>
    Private Shared Sub OeffnenUndSchliessen(Seite As Form)
        Seite.Show()
        Application.DoEvents()
        Seite.Close()
    End Sub

    ''' <summary>Klickt den Knopf wie die Maus (OnClick), auch wenn die Seite nicht angezeigt wird.</summary>
    Private Shared Sub Klicken(Knopf As Control)
        GetType(Control).GetMethod("OnClick", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(Knopf, {EventArgs.Empty})
    End Sub

    ''' <summary>Führt Aktion aus und beantwortet jede Meldung, die sie zeigt, mit Antwort.</summary>
    Private Shared Sub Beantworten(Antwort As DialogResult, Aktion As Action)
        Using Zeitgeber As New System.Windows.Forms.Timer With {.Interval = 200}
            AddHandler Zeitgeber.Tick, Sub()
                                           For Each F As Form In Application.OpenForms.Cast(Of Form).Where(Function(x) x.Modal).ToList()
                                               F.DialogResult = Antwort
                                           Next
                                       End Sub
            Zeitgeber.Start()
            Aktion()
        End Using
    End Sub

    Private Shared Sub AdressFeldlisteAktualisieren()
        ShopDatenbank(Shop)
        Assert.True(Feldzuweisungsliste_SW_aktualisieren("ADRESSEN", New List(Of String) From {"customer", "customer_address"}))
    End Sub

    <Fact>
    Public Sub Vorgang_Allgemein_behaelt_Index_und_Feld_WSHOPID_statt_des_Auswahltexts()
        Dim Kopie As String = Path.Combine(Path.GetTempPath(), "sc6_bpnt_" & Guid.NewGuid.ToString("N") & ".xml")
        File.Copy(Path.Combine(Projektordner, "stubs", "BpNT", "BpNT.xml"), Kopie)
        Environment.SetEnvironmentVariable("BPNT_DATA", Kopie)
        Assert.True(BPInitialisieren("Admin", "geheim", "MUSTER", "Muster GmbH", "NEXT"))

        OeffnenUndSchliessen(New FrmEinstSyncVorgangAllgemein)

        ' die Auswahl zeigt "WSHOPID - der bekannte Index …", gelesen wird der Name aus der Textbox
        Assert.Equal("WSHOPID", FBGetProgrammParameter("BPVORGANG_WSHOPIDINDEX").ToString)
        Assert.Equal("WSHOPID", FBGetProgrammParameter("BPVORGANG_WSHOPIDFELD").ToString)
    End Sub

    <Fact>
    Public Sub Wartung_Zeiten_gibt_gespeicherte_Daten_unveraendert_zurueck_auch_den_01_01_1900()
        FBSetProgrammParameter("SYNCZEIT_ART_LTZERFOLG", FBProgramParameterType.DATE, #1/1/1900#)
        FBSetProgrammParameter("SYNCZEIT_KAT_LTZERFOLG", FBProgramParameterType.DATE, #3/4/2025 10:11:12 AM#)

        OeffnenUndSchliessen(New FrmEinstReorgZeiten)

        Assert.Equal(#1/1/1900#, CDate(FBGetProgrammParameter("SYNCZEIT_ART_LTZERFOLG", FBProgramParameterType.DATE)))
        Assert.Equal(#3/4/2025 10:11:12 AM#, CDate(FBGetProgrammParameter("SYNCZEIT_KAT_LTZERFOLG", FBProgramParameterType.DATE)))
        ' nie gespeichert (neue Datenbank) heißt 01.01.1900: es ist noch nichts übertragen
        Assert.Equal(#1/1/1900#, CDate(FBGetProgrammParameter("SYNCZEIT_VPODOWN_LTZERFOLG", FBProgramParameterType.DATE)))
    End Sub

    <Fact>
    Public Sub Staffelpreise_speichern_und_laden_die_Linked_Haken_jeder_Staffel()
        DB_PreisregelnTabelle_Anlegen()
        Preisregelprüfung("A3000000000000000000000000000001", "Alle Kunden", "B7D2554B0CE847CD82F3AC9BD1C0DFCA")
        ' die Regel wählen lädt ihre Zeile; FelderSpeichern schreibt sie, wie beim Wechsel der Regel
        Dim Regel_waehlen = Function() As FrmEinstSyncArtikPreise
                                Dim Seite As New FrmEinstSyncArtikPreise
                                Seite.ComboWaehrung.Items.Add("EUR - B7D2554B0CE847CD82F3AC9BD1C0DFCA")
                                Seite.ComboWaehrung.SelectedIndex = 0
                                Seite.LBoxPreisregeln.Items.Add("Alle Kunden - A3000000000000000000000000000001")
                                Seite.LBoxPreisregeln.SelectedIndex = 0
                                Seite.Felderladen()
                                Return Seite
                            End Function
        Using Seite As FrmEinstSyncArtikPreise = Regel_waehlen()
            Seite.ChkLinked2.Checked = True
            Seite.ChkUVPLinked3.Checked = True
            Seite.FelderSpeichern()
        End Using

        Using Seite As FrmEinstSyncArtikPreise = Regel_waehlen()
            Assert.True(Seite.ChkLinked2.Checked)
            Assert.True(Seite.ChkUVPLinked3.Checked)
            Assert.False(Seite.ChkLinked0.Checked)
            Assert.False(Seite.ChkLinked3.Checked)
            Assert.False(Seite.ChkUVPLinked2.Checked)
        End Using
    End Sub

    <Fact>
    Public Sub Feldliste_aktualisieren_schreibt_die_Vorgabe_MAGICBUTTON_wie_ihre_Leser()
        AdressFeldlisteAktualisieren()
        Assert.Equal("<MAGICBUTTON>", FBGetOneStringValue("select Vorgabe from Feldzuweisungen where Feldname='country_id' and Zieltabelle='customer_address';", ""))
    End Sub

    <Fact>
    Public Sub StrgC_StrgS_findet_die_Vorgabespalte_und_waehlt_die_MAGICBUTTON_Zeilen()
        AdressFeldlisteAktualisieren()
        EinstFormName = EinstFormluarAufrufName.ADRESSEUPLOAD
        Using Seite As New FrmEinstSync
            Seite.DGVFuellen()
            Dim Taste As MethodInfo = GetType(Control).GetMethod("OnKeyDown", BindingFlags.NonPublic Or BindingFlags.Instance)
            Taste.Invoke(Seite, {New KeyEventArgs(Keys.Control Or Keys.C)})
            ' "alle MagicButtons setzen?" mit Ja
            Beantworten(DialogResult.Yes, Sub() Taste.Invoke(Seite, {New KeyEventArgs(Keys.Control Or Keys.S)}))
            ' die letzte Zeile mit der Vorgabe <MAGICBUTTON> wurde gewählt (Adressen: nur country_id)
            Assert.Equal("country_id", Seite.LblFeldname.Text)
        End Using
    End Sub

    <Fact>
    Public Sub B2B_auth_id_Suche_listet_die_Kontakte_mit_Anrede_und_Abteilung()
        ShopDatenbank(Shop)
        Using Seite As New FrmEinstSyncAdresseAllgemein
            Beantworten(DialogResult.OK, Sub() Klicken(Seite.CmdAdrDwn_B2BDefaultAuthId))
        End Using
        Dim Fenster As FrmRelationen = Application.OpenForms.OfType(Of FrmRelationen).Single()
        Dim Zeilen = Fenster.DGVRelationen.Rows.Cast(Of DataGridViewRow).Select(Function(Z) String.Join("|", Z.Cells.Cast(Of DataGridViewCell).Select(Function(C) C.Value.ToString))).ToList()
        Fenster.Close()
        Assert.Equal({"1|erika@example.test|ms|Erika|Musterfrau|Einkauf", "2|lager@example.test|mr|Lars|Lager|Lager"}, Zeilen)
    End Sub

End Class
