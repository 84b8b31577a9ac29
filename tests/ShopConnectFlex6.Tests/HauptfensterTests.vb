Imports System.Windows.Forms
Imports ShopConnectFlex6
Imports Xunit

''' <summary>
''' Das Hauptfenster (Standardinstanz, wie die Anmeldung es zeigt) und seine Menüs: Einstellungen nur für
''' Supervisoren, AutoLogon ein/aus, Abgleichen ohne Lizenz, Fernwartung laden, Beenden mit Fensterlage und
''' die Statusleiste mit der Shopversion. Das Fenster wird am Ende nur verworfen: Schließen beendet das
''' Programm (Beenden wird darum in einem eigenen Prozess geprüft).
''' </summary>
Public Class HauptfensterTests
    Implements IDisposable

    ''' <summary>
    ''' The variable is set only in the child run started by the Beenden test. It carries the
    ''' connection string of the parent's database.
    ''' </summary>
    Private Const BeendenVariable As String = "SC6_TST_BEENDEN"

    ''' <summary>
    ''' xUnit builds a new instance for each test, so each test starts on a new database.
    ''' </summary>
    Public Sub New()
        NeueDatenbank()
    End Sub

    ''' <summary>
    ''' This is the My.Forms default instance, the same one the program code reaches through
    ''' FrmHauptForm. Show runs its Load before the menus are clicked.
    ''' </summary>
    Private Shared Function Hauptfenster() As FrmHauptForm
        Dim Haupt As FrmHauptForm = Global.ShopConnectFlex6.My.MyProject.Forms.FrmHauptForm
        Haupt.Show()
        Return Haupt
    End Function

    ''' <summary>
    ''' Resetting AnzeigeFormular to Nothing lets the next test assert that no view is open.
    ''' Disposing the default instances makes the next My.Forms access create fresh forms instead of
    ''' reusing these.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        If AnzeigeFormular IsNot Nothing Then AnzeigeFormular.Dispose()
        AnzeigeFormular = Nothing
        Global.ShopConnectFlex6.My.MyProject.Forms.FrmDownload.Dispose()
        Global.ShopConnectFlex6.My.MyProject.Forms.FrmHauptForm.Dispose()
    End Sub

    <Fact>
    Public Sub Einstellungen_nur_fuer_Supervisor_ausser_mit_NoSuperVisorNeeded()
        Dim Haupt As FrmHauptForm = Hauptfenster()
        ' so steht es nach der Anmeldung des Benutzers Lager in der Statusleiste
        Haupt.lblToolStripStatusAnmeldestatus.Text = "ANGEMELDET,Lager,USER"
        ' The texts of the messages raised inside this block are collected in M.Texte.
        Using M As New Meldungen("OK")
            Haupt.ToolStripMenuItemKonfigurationEinstellungen.PerformClick()
            Assert.StartsWith("Kein Supervisor...: Sie benötigen einen büro+ Supervisor Account", Assert.Single(M.Texte))
            ' A refused user gets no settings view, and the main window stays shown.
            Assert.Null(AnzeigeFormular)
            Assert.True(Haupt.Visible)

            ' With NoSuperVisorNeeded set, the same click passes the check. Assert.Single confirms
            ' that no second message was added.
            FBSetProgrammParameter("NoSuperVisorNeeded", FBProgramParameterType.BOOLEAN, True)
            Haupt.ToolStripMenuItemKonfigurationEinstellungen.PerformClick()
            Assert.Single(M.Texte)
        End Using
        ' The settings form becomes AnzeigeFormular and stays visible while the main window is
        ' hidden.
        Assert.IsType(Of FrmEinstAllgemein)(AnzeigeFormular)
        Assert.True(AnzeigeFormular.Visible)
        Assert.False(Haupt.Visible)
    End Sub

    <Fact>
    Public Sub AutoLogon_Menue_zeigt_und_schaltet_AUTOLOGON()
        ' AUTOLOGON is set before Show because the menu's check mark is expected to reflect the
        ' stored value on load. Each click then toggles both the check mark and the stored
        ' parameter.
        FBSetProgrammParameter("AUTOLOGON", FBProgramParameterType.BOOLEAN, False)
        Dim Haupt As FrmHauptForm = Hauptfenster()
        Dim Eintrag As ToolStripMenuItem = Haupt.ToolStripMenuItemAutoLogonEinAusschalten
        Assert.False(Eintrag.Checked)
        Eintrag.PerformClick()
        Assert.True(Eintrag.Checked)
        Assert.True(CBool(FBGetProgrammParameter("AUTOLOGON", FBProgramParameterType.BOOLEAN)))
        Eintrag.PerformClick()
        Assert.False(Eintrag.Checked)
        Assert.False(CBool(FBGetProgrammParameter("AUTOLOGON", FBProgramParameterType.BOOLEAN)))
    End Sub

    <Fact>
    Public Sub Abgleichen_ist_in_der_DEMO_gesperrt()
        ' The license must be invalid before Show, because the status bar's license text is
        ' already filled in when the window appears.
        CSProgrammLizenz.LizenzIstGueltig = False
        Dim Haupt As FrmHauptForm = Hauptfenster()
        Assert.Equal("Keine Lizenz gefunden", Haupt.lblToolStripStatusLizenzende.Text)
        Using M As New Meldungen("OK")
            Haupt.ToolStripMenuItemAbgleichen.PerformClick()
            Assert.EndsWith("Keine gültige Lizenzdatei gefunden - dieser Programmbereich ist gesperrt.", Assert.Single(M.Texte))
        End Using
        ' The lock is applied at click time with a message: no form opens, and the menu item stays
        ' enabled.
        Assert.Null(AnzeigeFormular)
        Assert.False(FormIsLoaded("FrmAbgleich"))
        Assert.True(Haupt.ToolStripMenuItemAbgleichen.Enabled)
    End Sub

    <Fact>
    Public Sub Fernwartung_laedt_von_FERNWARTUNGURL_in_die_Zieldatei()
        ' The source file has a unique name, and New Uri(...).AbsoluteUri turns its path into a
        ' file URI, so the download needs no network.
        Dim Quelle As String = Path.Combine(Path.GetTempPath(), "sc6_tst_fernwartung_" & Guid.NewGuid.ToString("N") & ".bin")
        File.WriteAllText(Quelle, "Fernwartung " & Guid.NewGuid.ToString)
        ' The target is the fixed file Fernwartung.exe in the temp folder. It is deleted first so
        ' the final comparison proves that this run wrote it.
        Dim Ziel As String = Path.Combine(Path.GetTempPath(), "Fernwartung.exe")
        File.Delete(Ziel)
        Dim Haupt As FrmHauptForm = Hauptfenster()
        Using M As New Meldungen("OK")
            Haupt.ToolStripMenuItemFernwartungStarten.PerformClick()
            ' Without FERNWARTUNGURL the click only shows this message and starts no download.
            Assert.Equal({"Fernwartung: Für die Fernwartung ist keine Downloadadresse hinterlegt (Einstellung FERNWARTUNGURL)."}, M.Texte)

            FBSetProgrammParameter("FERNWARTUNGURL", FBProgramParameterType.STRING, New Uri(Quelle).AbsoluteUri)
            Haupt.ToolStripMenuItemFernwartungStarten.PerformClick()
            Dim Fenster As FrmDownload = Global.ShopConnectFlex6.My.MyProject.Forms.FrmDownload
            Assert.Equal("Fernwartung wird geladen: " & New Uri(Quelle).AbsoluteUri, Fenster.LblDatei.Text)
            ' Polls for up to 200 × 50 ms = 10 s. DoEvents pumps the window messages on the test
            ' thread so the download form can finish and hide itself.
            For i As Integer = 1 To 200
                If Not Fenster.Visible Then Exit For
                Application.DoEvents()
                Threading.Thread.Sleep(50)
            Next
            Assert.False(Fenster.Visible)
        End Using
        Assert.Equal(File.ReadAllText(Quelle), File.ReadAllText(Ziel))
        File.Delete(Quelle)
    End Sub

    ''' <summary>
    ''' Beenden ruft Programm_beenden, das den Prozess endet: die Prüfung startet diese Methode in einem
    ''' zweiten Testlauf auf derselben Datenbank, der das Fenster zeigt, verschiebt und Beenden klickt.
    ''' </summary>
    <Fact>
    Public Sub Beenden_speichert_Lage_und_Groesse_des_Hauptfensters()
        ' Only the child run has the variable set. The Assert.Fail line is reached only if Beenden
        ' returns instead of ending the process.
        Dim Datenbank As String = Environment.GetEnvironmentVariable(BeendenVariable)
        If Datenbank IsNot Nothing Then
            Assert.True(FBConnectToDatabase(Datenbank))
            Dim Haupt As FrmHauptForm = Hauptfenster()
            Haupt.SetBounds(30, 40, 1150, 850)
            Haupt.ToolStripMenuItemBeenden.PerformClick()
            Assert.Fail("Das Programm läuft nach Beenden weiter.")
        End If

        ' Starts the same test assembly under mono with the runner from this process's command
        ' line. -method limits the child run to this one test, and -parallel none runs it without
        ' parallel tests.
        Dim Aufruf As New ProcessStartInfo("mono", "--debug """ & Environment.GetCommandLineArgs()(0) & """ """ &
                                           Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "ShopConnectFlex6.Tests.dll") &
                                           """ -nologo -parallel none -method " & GetType(HauptfensterTests).FullName & ".Beenden_speichert_Lage_und_Groesse_des_Hauptfensters") With {.UseShellExecute = False}
        ' The child connects to this test's database, so the parent can read the window bounds the
        ' child saved.
        Aufruf.EnvironmentVariables(BeendenVariable) = FBcsb.ToString
        Using Lauf As Process = Process.Start(Aufruf)
            ' Waits at most 120 s and expects exit code 0 from the child.
            Assert.True(Lauf.WaitForExit(120000))
            Assert.Equal(0, Lauf.ExitCode)
        End Using
        ' FRMHAUPTFORM_LEFT, _TOP, _WIDTH and _HEIGHT must hold the bounds the child set: 30, 40,
        ' 1150 and 850.
        Assert.Equal({30, 40, 1150, 850}, {"LEFT", "TOP", "WIDTH", "HEIGHT"}.Select(Function(Wert) CInt(FBGetProgrammParameter("FRMHAUPTFORM_" & Wert, FBProgramParameterType.INTEGER))).ToArray)
    End Sub

    <Fact>
    Public Sub Statusleiste_zeigt_die_Shopversion_aus_der_Shop_API()
        ' The shop database is loaded and SWVersioninteger is set to 0, so the status bar starts
        ' out with an unknown version. The shared value is restored in Finally.
        ShopDatenbank("shop_tsthauptfenster")
        Dim AlteVersion As Integer = SWVersioninteger
        SWVersioninteger = 0
        Try
            Using M As New Meldungen("OK")
                ' ohne erreichbaren Shop bleibt die Version unbekannt
                Dim Haupt As FrmHauptForm = Hauptfenster()
                Assert.Equal("  Shopware Version: ???", Haupt.Statusleiste_Shopwareversion.Text)
                Assert.Equal(Drawing.Color.LightPink, Haupt.Statusleiste_Shopwareversion.BackColor)

                Using Shop As New ShopApi("shop_tsthauptfenster")
                    FBSetProgrammParameter("SWVERSION", FBProgramParameterType.STRING, "6.5.8.0")
                    Haupt.Statusbar_Eintragen()
                End Using
                Assert.Equal("  Shopware Version: 6580", Haupt.Statusleiste_Shopwareversion.Text)
                Assert.Equal("http://127.0.0.1", Haupt.Statusleiste_Webshoplink.Text)
            End Using
        Finally
            SWVersioninteger = AlteVersion
        End Try
    End Sub

End Class
