Imports System.Net
Imports System.Reflection
Imports System.Windows.Forms
Imports FirebirdSql.Data.FirebirdClient
Imports ShopConnectFlex6
Imports Xunit

''' <summary>
''' Programmstart und Anmeldung (FrmLogin wie der Startbildschirm es zeigt: Load mit Startparametern,
''' Automatik, Aufräumen; OK und der Firmenname-Knopf) und die Zeitabschaltung im Hauptfenster. Load öffnet
''' die Datenbank des Rechners: eine shopconnectflex.ini im Datenordner zeigt es für die Dauer von Load auf
''' die Testdatenbank (Firebird Server). Die Versionsprüfung beim Start von Hand fragt eine feste Adresse;
''' ein Proxy auf 127.0.0.1, an dem nichts lauscht, hält sie auf diesem Rechner. ERP-Daten: eine Kopie von
''' stubs/BpNT/BpNT.xml (BPNT_DATA).
''' </summary>
Public Class StartTests
    Implements IDisposable

    ''' <summary>
    ''' The proxy in force before the test, put back in Dispose.
    ''' </summary>
    Private ReadOnly AlterProxy As IWebProxy = WebRequest.DefaultWebProxy

    Public Sub New()
        NeueDatenbank()
        ' Each test gets its own copy of the ERP data file under a unique name, and BPNT_DATA
        ' points to it.
        Dim Kopie As String = Path.Combine(Path.GetTempPath(), "sc6_bpnt_" & Guid.NewGuid.ToString("N") & ".xml")
        File.Copy(Path.Combine(Projektordner, "stubs", "BpNT", "BpNT.xml"), Kopie)
        Environment.SetEnvironmentVariable("BPNT_DATA", Kopie)
        WebRequest.DefaultWebProxy = New WebProxy("http://127.0.0.1:9")
        ' ProgrammStartParameter is shared state. Clearing it means a test sets it only on
        ' purpose.
        ProgrammStartParameter = ""
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        WebRequest.DefaultWebProxy = AlterProxy
        ProgrammStartParameter = ""
        ' Resets the counter and the article-sync status that Zeitabschaltung_pruefen changes.
        AutomaticShutDownCounter = 0
        Status_Artikelabgleich = mdlLL_Felder.Abgleich_Status.AUS
        If AnzeigeFormular IsNot Nothing Then AnzeigeFormular.Dispose()
        AnzeigeFormular = Nothing
        ' Schließen des Hauptfensters beendet das Programm: es wird nur verworfen
        Global.ShopConnectFlex6.My.MyProject.Forms.FrmHauptForm.Dispose()
    End Sub

    ''' <summary>Die Anmeldedaten, wie OK sie speichert (Kennwort verschlüsselt).</summary>
    Private Shared Sub Anmeldedaten(Mandant As String, Kennwort As String)
        ' The stored company, client, user and password that the login Load reads.
        FBSetProgrammParameter("BPFIRMENNAME", FBProgramParameterType.STRING, "Muster GmbH")
        FBSetProgrammParameter("BPMANDANT", FBProgramParameterType.STRING, Mandant)
        FBSetProgrammParameter("BPANMELDENAME", FBProgramParameterType.STRING, "Admin")
        FBSetProgrammParameter("BPKENNWORT", FBProgramParameterType.PASSWORD, Kennwort)
    End Sub

    ''' <summary>Zeigt das Anmeldefenster (Load) auf der Testdatenbank, wie der Startbildschirm es tut.</summary>
    Private Shared Function Anmeldefenster() As FrmLogin
        Dim Login As FrmLogin = Global.ShopConnectFlex6.My.MyProject.Forms.FrmLogin
        ' The ini points Load at the test connection's Server and Database, one key per line.
        Dim Ini As String = Path.Combine(CommonAppDataFolder, "Datenbank", "shopconnectflex.ini")
        Directory.CreateDirectory(Path.GetDirectoryName(Ini))
        File.WriteAllText(Ini, "Server=127.0.0.1" & vbLf & "Database=" & FBcsb.Database & vbLf)
        Try
            ' Show runs Load at once, so the ini can be deleted right afterwards. Finally removes
            ' it even if Load throws.
            Login.Show()
        Finally
            File.Delete(Ini)
        End Try
        Return Login
    End Function

    Private Shared Sub Klicken(Login As FrmLogin, Handler As String)
        ' Calls the private click handler through reflection with a null sender and null
        ' arguments. The forms this is used on are never shown, and Button.PerformClick does
        ' nothing on a control that cannot be selected.
        GetType(FrmLogin).GetMethod(Handler, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(Login, {Nothing, Nothing})
    End Sub

    Private Shared Function Schalter(Name As String) As Boolean
        Return CBool(FBGetProgrammParameter(Name, FBProgramParameterType.BOOLEAN))
    End Function

    <Fact>
    Public Sub Start_mit_noauto_schaltet_die_Automatiken_ab()
        Anmeldedaten("MUSTER", "geheim")
        ' Every automatic switch starts out on. After Load with "noauto", each one must be off.
        Dim Automatiken As String() = {"AUTOLOGON", "AUTOSTARTABGLEICH", "AUTOSTARTARTIKELABGLEICH", "AUTOSTARTBESTELLUNGABGLEICH", "MYSQLAUTOCONNECTONOPENSETTINGS"}
        For Each Name As String In Automatiken
            FBSetProgrammParameter(Name, FBProgramParameterType.BOOLEAN, True)
        Next
        ProgrammStartParameter = "noauto"
        Using M As New Meldungen("OK"), Login As FrmLogin = Anmeldefenster()
            Assert.Equal("ShopConnectFlex6 - Login", Login.Text)
            Assert.True(Login.Visible)
        End Using
        ' Passing Name as the message shows which switch stayed on.
        Assert.All(Automatiken, Sub(Name) Assert.False(Schalter(Name), Name))
    End Sub

    <Fact>
    Public Sub Autologon_meldet_an_und_schaltet_sich_nach_Fehlschlag_ab()
        ' A wrong password with AUTOLOGON on must show the failure in the title, leave OK enabled
        ' for a manual try, switch AUTOLOGON off and not open the main window.
        Anmeldedaten("MUSTER", "falsch")
        FBSetProgrammParameter("AUTOLOGON", FBProgramParameterType.BOOLEAN, True)
        Using M As New Meldungen("OK")
            Using Login As FrmLogin = Anmeldefenster()
                Assert.Equal("ShopConnectFlex6 - Login Autologon fehlgeschlagen!", Login.Text)
                Assert.True(Login.CmdOK.Enabled)
            End Using
            Assert.False(Schalter("AUTOLOGON"))
            Assert.False(Global.ShopConnectFlex6.My.MyProject.Forms.FrmHauptForm.Visible)

            ' With the right password and AUTOLOGON switched on again, the login opens the main
            ' window for client MUSTER and AUTOLOGON stays on.
            FBSetProgrammParameter("BPKENNWORT", FBProgramParameterType.PASSWORD, "geheim")
            FBSetProgrammParameter("AUTOLOGON", FBProgramParameterType.BOOLEAN, True)
            Using Login As FrmLogin = Anmeldefenster()
                Assert.Equal("ShopConnectFlex6 - Login - AUTOLOGON läuft...", Login.Text)
            End Using
        End Using
        Dim Haupt As FrmHauptForm = Global.ShopConnectFlex6.My.MyProject.Forms.FrmHauptForm
        Assert.True(Haupt.Visible)
        Assert.Equal("ShopConnectFlex6 - Mandant: MUSTER", Haupt.Text)
        Assert.True(Schalter("AUTOLOGON"))
    End Sub

    <Fact>
    Public Sub Start_raeumt_alte_Protokolle_auf_und_Mandantenwechsel_setzt_den_Abgleich_zurueck()
        Dim Ordner As String = Path.Combine(CommonAppDataFolder, "Protokoll")
        Dim Alt As String = Path.Combine(Ordner, "sc6_tst_alt_" & Guid.NewGuid.ToString("N") & ".TXT")
        ' One file is 61 days old and one is 59. Around the 60-day default, only the older file is
        ' removed.
        Dim Jung As String = Path.Combine(Ordner, "sc6_tst_jung_" & Guid.NewGuid.ToString("N") & ".TXT")
        File.WriteAllText(Alt, "alt")
        File.SetLastWriteTime(Alt, Now.AddDays(-61))
        File.WriteAllText(Jung, "jung")
        File.SetLastWriteTime(Jung, Now.AddDays(-59))
        ' The client list "MUSTER,TEST" shows MUSTER first. Choosing index 1 and pressing OK
        ' switches to TEST and saves the list as "TEST,MUSTER", with the chosen client first.
        Anmeldedaten("MUSTER,TEST", "")
        FBSetProgrammParameter("PRECHECKOK", FBProgramParameterType.BOOLEAN, True)
        ' Both values are expected to be reset by the client change: PRECHECKOK to False and
        ' DBSYNCDATUM to the value asserted below.
        FBSetProgrammParameter("DBSYNCDATUM", FBProgramParameterType.DATE, #12/1/2026#)
        Try
            Using M As New Meldungen("OK"), Login As FrmLogin = Anmeldefenster()
                ' Vorgabe: 60 Tage
                Assert.False(File.Exists(Alt))
                Assert.True(File.Exists(Jung))
                Assert.Equal(60, CInt(FBGetProgrammParameter("Protokolldateien_Loeschen_Tage", FBProgramParameterType.INTEGER)))

                Assert.Equal("MUSTER", Login.ComboBPMandant.Text)
                Login.ComboBPMandant.SelectedIndex = 1
                Login.TxtBPKennwort.Text = "geheim"
                Login.CmdOK.PerformClick()
                Assert.Contains(M.Texte, Function(t) t.Contains("der bisherige Mandant war: MUSTER" & vbCrLf & "der neue Mandant ist: TEST"))
            End Using
            Assert.False(Schalter("PRECHECKOK"))
            Assert.Equal(#1/1/1900#, CDate(FBGetProgrammParameter("DBSYNCDATUM", FBProgramParameterType.DATE)))
            Assert.Equal("TEST,MUSTER", FBGetProgrammParameter("BPMANDANT").ToString)
            ' das Sicherungsskript sichert die Datenbank, mit der das Programm arbeitet
            Dim Skript As String = File.ReadAllText(Path.Combine(CommonAppDataFolder, "Datensicherung", "ShopConnectFlex6_Datensicherung.bat"))
            ' The backup script's gbak line must name the server address and file of the database
            ' in use.
            Assert.StartsWith("gbak -b -user SYSDBA -password masterkey ""127.0.0.1/3050:" & FBcsb.Database & """ ", Skript)
        Finally
            File.Delete(Jung)
        End Try
    End Sub

    <Fact>
    Public Sub Start_mit_dbcompact_verkleinert_die_eingebettete_Datenbank()
        ' ein eigener Programmname gibt einen eigenen Datenordner: die Datenbank des Rechners bleibt unberührt
        CSProgrammName = "sc6tstKompakt" & Guid.NewGuid.ToString("N")
        Try
            ' Builds FBcsb for the unique program name's data folder, so the new database is
            ' created there as its own file.
            FB_Database_Connectionstring()
            FbConnection.CreateDatabase(FBcsb.ToString, 16384)
            Using Verbindung As New FbConnection(FBcsb.ToString)
                Verbindung.Open()
                Using Befehl As New FbCommand("CREATE TABLE ABFALL (S VARCHAR(8000))", Verbindung)
                    Befehl.ExecuteNonQuery()
                End Using
                Using Befehl As New FbCommand("INSERT INTO ABFALL VALUES (@S)", Verbindung)
                    Befehl.Parameters.Add("@S", FbDbType.VarChar)
                    ' 1000 rows, each of 250 GUIDs × 32 characters = 8000 characters, exactly
                    ' filling VARCHAR(8000). Dropping the table leaves the file large with free
                    ' pages, so compaction has room to shrink it.
                    For i As Integer = 1 To 1000
                        Befehl.Parameters(0).Value = String.Concat(Enumerable.Range(1, 250).Select(Function(x) Guid.NewGuid.ToString("N")))
                        Befehl.ExecuteNonQuery()
                    Next
                End Using
                Using Befehl As New FbCommand("DROP TABLE ABFALL", Verbindung)
                    Befehl.ExecuteNonQuery()
                End Using
            End Using
            Dim Vorher As Long = New FileInfo(FBcsb.Database).Length

            ProgrammStartParameter = "dbcompact"
            ' With "dbcompact", Load compacts the database without any message about
            ' "Komprimierung". The file must then be embedded and at most half its former size.
            Using M As New Meldungen("OK"), Login As New FrmLogin
                Login.Show()
                Assert.DoesNotContain(M.Texte, Function(t) t.Contains("Komprimierung"))
            End Using
            Assert.Equal(FbServerType.Embedded, FBcsb.ServerType)
            Assert.InRange(New FileInfo(FBcsb.Database).Length, 1, Vorher \ 2)
        Finally
            ' FB_Tabellen is released before its data folder is deleted, and the usual program
            ' name is restored for the other tests.
            If FB_Tabellen IsNot Nothing Then FB_Tabellen.Dispose()
            FB_Tabellen = Nothing
            Directory.Delete(CommonAppDataFolder, True)
            CSProgrammName = "ShopConnectFlex6"
        End Try
    End Sub

    <Fact>
    Public Sub Start_mit_noshutdown_zeigt_es_im_Titel_und_die_Zeitabschaltung_bleibt_aus()
        ' With "noshutdown", the title carries the warning, and a due time check leaves the
        ' counter at 0.
        ProgrammStartParameter = "noshutdown"
        Using M As New Meldungen("OK"), Login As New FrmLogin
            Login.TxtBPFirmenname.Text = "Muster GmbH"
            Login.ComboBPMandant.Text = "MUSTER"
            Login.TxtBPAnmeldename.Text = "Admin"
            Login.TxtBPKennwort.Text = "geheim"
            Klicken(Login, "CmdOK_Click")
        End Using
        Assert.Equal("ShopConnectFlex6 - Mandant: MUSTER !!! noshutdown !!! keine Uhrzeitabschaltung aktiv !!!", Global.ShopConnectFlex6.My.MyProject.Forms.FrmHauptForm.Text)
        Assert.Equal(0, Zeitabschaltung_pruefen())
    End Sub

    <Fact>
    Public Sub Zeitabschaltung_ist_nur_zur_eingestellten_Uhrzeit_faellig()
        ' A time 60 minutes ahead is not yet due, so the counter stays 0. The current time is due,
        ' so it counts 1.
        Assert.Equal(0, Zeitabschaltung_pruefen(60))
        Assert.Equal(1, Zeitabschaltung_pruefen())
    End Sub

    ''' <summary>
    ''' Stellt UHRZEITPROGRAMMBEENDEN auf jetzt (plus Minuten) und lässt die Uhr des Hauptfensters einmal
    ''' in einer durch 5 teilbaren Sekunde prüfen; gibt AutomaticShutDownCounter zurück. Eine Ansicht ist offen
    ''' und ein Artikelabgleich läuft, so beendet eine fällige Prüfung das Programm nicht, sie zählt nur.
    ''' </summary>
    Private Shared Function Zeitabschaltung_pruefen(Optional Minuten As Integer = 0) As Integer
        Dim Haupt As FrmHauptForm = Global.ShopConnectFlex6.My.MyProject.Forms.FrmHauptForm
        ' The timer is switched off so that only the manual tick below runs.
        Haupt.Timer_Uhrzeit.Enabled = False
        AnzeigeFormular = New Form
        AnzeigeFormular.Show()
        Status_Artikelabgleich = mdlLL_Felder.Abgleich_Status.GESTARTET
        Do Until Now.Second Mod 5 = 0
            Threading.Thread.Sleep(50)
        Loop
        ' The time is taken after the wait, so it matches the minute in which the tick runs unless
        ' a minute boundary is crossed in between.
        FBSetProgrammParameter("UHRZEITPROGRAMMBEENDEN", FBProgramParameterType.STRING, Format(Now.AddMinutes(Minuten), "HH:mm"))
        ' Clearing FBHashProgrammParameter keeps the tick from using a value held from before the
        ' change.
        FBHashProgrammParameter.Clear()
        GetType(FrmHauptForm).GetMethod("Timer_Uhrzeit_Tick", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(Haupt, {Nothing, EventArgs.Empty})
        Return AutomaticShutDownCounter
    End Function

    <Fact>
    Public Sub OK_weist_einen_leeren_oder_nicht_geholten_Firmennamen_ab()
        ' Starts with no ERP object. The assertion at the end shows that both rejections happen
        ' before BPapp is created.
        BPAPP_ComObject_loeschen(True)
        Using M As New Meldungen("OK"), Login As New FrmLogin
            Login.TxtBPAnmeldename.Text = "Admin"
            Login.TxtBPKennwort.Text = "geheim"
            Login.ComboBPMandant.Text = "MUSTER"
            Login.TxtBPFirmenname.Text = ""
            Klicken(Login, "CmdOK_Click")
            Login.TxtBPFirmenname.Text = "<Firmenname>"
            Klicken(Login, "CmdOK_Click")
            ' The caption part of each message is empty, hence the leading ": ".
            Assert.Equal({": Der Firmenname darf nicht leer sein. Klicken Sie auf den Button mit den 3 Punkten.",
                          ": Der Firmenname ist noch nicht korrekt. Klicken Sie auf den Button mit den 3 Punkten."}, M.Texte)
            Assert.True(Login.CmdOK.Enabled)
        End Using
        Assert.Null(BPapp)
    End Sub

    <Fact>
    Public Sub Firmenname_kommt_aus_dem_ERP()
        Using Login As New FrmLogin
            Login.TxtBPFirmenname.Text = "<Firmenname>"
            ' The button fills in "Muster GmbH" from the ERP data and locks the field.
            Klicken(Login, "CmdBPFirmenname_Click")
            Assert.Equal("Muster GmbH", Login.TxtBPFirmenname.Text)
            Assert.False(Login.TxtBPFirmenname.Enabled)
        End Using
    End Sub

End Class
