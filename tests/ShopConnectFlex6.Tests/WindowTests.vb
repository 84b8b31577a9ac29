Imports System.Windows.Forms
Imports ShopConnectFlex6
Imports Xunit

''' <summary>
''' Dialoge und Fenster, die der Rest des Programms öffnet: Versionsprüfung (FrmCheckforUpdates wie
''' FrmHauptForm sie aufruft), Kennwortabfrage (FrmPasswordInputBox wie der Abgleich sie benutzt) und
''' Voraussetzungen prüfen (PRECHECKOK, ohne das Artikel- und Bestellabgleich verweigert werden).
''' Braucht eine X-Anzeige (xvfb-run), Firebird embedded und MariaDB auf 127.0.0.1.
''' </summary>
Public Class WindowTests

    ''' <summary>
    ''' xUnit builds a new instance of this class for every test, so NeueDatenbank runs before each
    ''' one and no test sees database state left by another.
    ''' </summary>
    Public Sub New()
        NeueDatenbank()
    End Sub

    ''' <summary>Zeigt FrmCheckforUpdates still, wie FrmHauptForm_Load es tut, und gibt sein Ergebnis.</summary>
    Private Shared Function StilleVersionspruefung(URL As String, EigeneVersion As Integer) As DialogResult
        ' The Updatecheck settings are shared and outlive a single call, so every call sets all of
        ' them again rather than relying on values left over from an earlier check.
        Updatecheck.CheckforFull = True
        Updatecheck.CheckforBeta = False
        Updatecheck.URL_PHP_FULL = URL
        Updatecheck.ChangeURLPath = ""
        Updatecheck.CurrentFullVersion = EigeneVersion
        Updatecheck.Silent = True
        ' ShowDialog blocks until the dialog closes itself and hands back its result, and Using
        ' then disposes the window.
        Using Fenster As New FrmCheckforUpdates
            Return Fenster.ShowDialog()
        End Using
    End Function

    <Fact>
    Public Sub Versionspruefung_meldet_Yes_nur_bei_hoeherer_Version_des_Servers()
        ' A GUID in "N" format makes the file name unique, so parallel or repeated runs never read
        ' one another's version file.
        Dim Datei As String = Path.Combine(Path.GetTempPath(), "sc6_version_" & Guid.NewGuid.ToString("N") & ".txt")
        File.WriteAllText(Datei, "6065" & vbLf)
        ' The file URI takes the place of a web address, so the check reads the version without
        ' any network access.
        Dim URL As String = New Uri(Datei).AbsoluteUri

        ' The server reports 6065: an own version of 6064 is lower and yields Yes, while the equal
        ' 6065 on the next line yields No.
        Assert.Equal(DialogResult.Yes, StilleVersionspruefung(URL, 6064))
        Assert.Equal(DialogResult.No, StilleVersionspruefung(URL, 6065))
        ' ein fehlgeschlagener Abruf zählt als "keine neue Version"
        Assert.Equal(DialogResult.No, StilleVersionspruefung(New Uri(Datei & ".fehlt").AbsoluteUri, 6064))
    End Sub

    <Fact>
    Public Sub Kennwortabfrage_nimmt_das_Vorgabekennwort_an_und_weist_ein_anderes_ab()
        ' Wie im Abgleich: Vorgabe ins Label, ShowDialog; dieselbe Instanz wird wieder benutzt.
        Using Box As New FrmPasswordInputBox
            Box.lblKennwortVorgabe.Text = "Geheim1"
            Dim Eingabe As String = ""
            ' ShowDialog blocks the test thread, so the input is entered from the VisibleChanged
            ' handler, and BeginInvoke defers typing and clicking until the dialog's message loop
            ' is running.
            AddHandler Box.VisibleChanged, Sub()
                                               If Box.Visible Then Box.BeginInvoke(Sub()
                                                                                       Box.TxtKennwort.Text = Eingabe
                                                                                       Box.CmdOK.PerformClick()
                                                                                   End Sub)
                                           End Sub
            ' The lambda captures the variable Eingabe rather than its value, so changing it
            ' before each ShowDialog changes what the reused dialog receives.
            Eingabe = "geheim1"
            ' "geheim1" differs from the preset only in the case of one letter, so this asserts
            ' that the comparison is case-sensitive.
            Assert.Equal(DialogResult.No, Box.ShowDialog())
            Eingabe = "Geheim1"
            Assert.Equal(DialogResult.OK, Box.ShowDialog())
        End Using
    End Sub

    <Fact>
    Public Sub Voraussetzungen_pruefen_setzt_PRECHECKOK_nur_wenn_alle_Pruefungen_bestehen()
        ShopDatenbank("prechecktest")
        ' PRECHECKOK is set to True first, so reading False afterwards proves that the failed
        ' check reset it.
        FBSetProgrammParameter("PRECHECKOK", FBProgramParameterType.BOOLEAN, True)
        ' die zuletzt gesehene Version: sonst meldet Shopware6_GetSWVersion den Versionswechsel
        FBSetProgrammParameter("SWVERSION", FBProgramParameterType.STRING, "6.5.8.0")
        ' SWVersioninteger is global state, so it is saved here and restored in Finally even if an
        ' assertion fails.
        Dim AlteVersion As Integer = SWVersioninteger
        Try
            Using Shop As New ShopApi("prechecktest"), Pruefung As New FrmVoraussetzungenPrüfen
                ' alles erreichbar, aber der Shop ist älter als 6320
                SWVersioninteger = 6310
                ' 6310 is below the minimum 6320, so the check fails even though everything is
                ' reachable.
                Assert.False(Pruefung.Voraussetzungen_Pruefen())
                Assert.False(CBool(FBGetProgrammParameter("PRECHECKOK", FBProgramParameterType.BOOLEAN, "APPPARAMETER", Nothing)))

                ' noch keine Version bekannt: sie kommt über die API des Shops (TLS auf 127.0.0.1:443)
                SWVersioninteger = 0
                Assert.True(Pruefung.Voraussetzungen_Pruefen())
                Assert.Equal(6580, SWVersioninteger)
                Assert.True(CBool(FBGetProgrammParameter("PRECHECKOK", FBProgramParameterType.BOOLEAN, "APPPARAMETER", Nothing)))
            End Using
        Finally
            SWVersioninteger = AlteVersion
            MySQLVerbindung_Trennen()
        End Try
    End Sub

    <Fact>
    Public Sub Voraussetzungen_pruefen_gibt_das_Menue_des_Hauptfensters_beim_Schliessen_wieder_frei()
        Dim Haupt As FrmHauptForm = Global.ShopConnectFlex6.My.MyProject.Forms.FrmHauptForm
        Try
            Haupt.Show()
            ' The click opens the check window, which the test then reads from AnzeigeFormular.
            Haupt.ToolStripMenuItemVoraussetzungenPrüfen.PerformClick()
            Dim Pruefung As FrmVoraussetzungenPrüfen = Assert.IsType(Of FrmVoraussetzungenPrüfen)(AnzeigeFormular)
            Assert.False(Haupt.ToolStripMenuItemAbgleichen.Enabled)
            Pruefung.CmdSchliessen.PerformClick()
            Assert.True(Haupt.ToolStripMenuItemAbgleichen.Enabled)
            Assert.True(Haupt.ToolStripMenuItemKonfiguration.Enabled)
        Finally
            ' Disposing the default instance makes My.Forms create a fresh FrmHauptForm for the
            ' next test.
            Haupt.Dispose()
        End Try
    End Sub

    <Fact>
    Public Sub Einstellungen_zeigen_ohne_Lizenz_weder_Adressupload_noch_Dokumentupload()
        Dim Haupt As FrmHauptForm = Global.ShopConnectFlex6.My.MyProject.Forms.FrmHauptForm
        Try
            Haupt.ToolStripMenuItemKonfigurationEinstellungen.PerformClick()
            Dim Einstellungen As FrmEinstAllgemein = Assert.IsType(Of FrmEinstAllgemein)(AnzeigeFormular)
            ' DoEvents processes pending window messages, so the tree is filled before it is
            ' inspected.
            Application.DoEvents()
            Assert.Empty(Einstellungen.TVSync.Nodes.Find("TVSync_Adresse_UPLOAD", True))
            Assert.Empty(Einstellungen.TVSync.Nodes.Find("TVSync_VORGANG_DOKUPLOAD2", True))
            ' The download node must exist, which shows that the tree was built, so the two empty
            ' results above mean the upload nodes are really missing.
            Assert.NotEmpty(Einstellungen.TVSync.Nodes.Find("TVSync_Adresse_DOWNLOAD2", True))
            Einstellungen.Close()
        Finally
            Haupt.Dispose()
        End Try
    End Sub

End Class
