Imports System.Drawing
Imports ShopConnectFlex6
Imports Xunit

''' <summary>
''' Einstellungen → Datenbankzugriff, im Einstellungsfenster geöffnet wie das Programm es tut: die SQL-Freischaltung
''' (Doppelklick auf das Logo), der SSH-Tunnel, der die MySQL-Verbindung trägt (sshd aus scripts/setup.sh auf
''' 127.0.0.1:2222, Benutzer sc6tunnel), das automatische Verbinden beim Öffnen und die Seite Allgemein. Die Knöpfe
''' 2 bis 5 der Shopware-MySQL-Seite prüfen ShopDatabaseTests und ApiZugangTests.
''' </summary>
Public Class DatenbankzugriffTests
    Implements IDisposable

    ''' <summary>
    ''' The shop schema that ShopDatenbank builds for these tests. The SSH test expects to find it
    ''' in the database list reached through the tunnel.
    ''' </summary>
    Private Const Datenbank As String = "shop_tzg_zugriff"
    ''' <summary>
    ''' Kept in a field so that Dispose closes the window even when an assertion fails halfway
    ''' through a test.
    ''' </summary>
    Private Fenster As FrmEinstAllgemein

    Public Sub New()
        NeueDatenbank()
        ShopDatenbank(Datenbank)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        If Fenster IsNot Nothing Then Fenster.Dispose()
        MySQLVerbindung_Trennen()
    End Sub

    ''' <summary>
    ''' The cast is valid only while the MySQL page is the one shown. That holds right after the
    ''' window opens and until another node is clicked.
    ''' </summary>
    Private ReadOnly Property Seite As FrmEinstAllgMySQL
        Get
            Return CType(Einstform, FrmEinstAllgMySQL)
        End Get
    End Property

    <Fact>
    Public Sub SQL_Freischaltung_faerbt_die_Konsolen_nur_nach_dem_richtigen_Kennwort_gruen()
        Fenster = Einstellungen_oeffnen()
        ' With the wrong password, the panel is pink, a run shows exactly one message, and the
        ' grid gets no data.
        Logo_doppelklicken(Fenster, "falsch")
        Knoten_klicken(Fenster, "REORG_FBSQL")
        Dim Konsole As FrmEinstReorgFBSql = CType(Einstform, FrmEinstReorgFBSql)
        Assert.Equal(Color.LightPink, Konsole.PanelSQLFreischaltung.BackColor)
        Konsole.TxtSQLBefehl.Text = "select PARANAME from APPPARAMETER"
        Using M As New Meldungen("OK")
            Konsole.CmdSQLAusfuehren.PerformClick()
            Assert.Contains("nicht freigeschaltet", Assert.Single(M.Texte))
        End Using
        Assert.Null(Konsole.DGVErgebnis.DataSource)

        ' After the right password, a different console shows green, so the unlock applies to
        ' every console in the window.
        Logo_doppelklicken(Fenster, "****")
        Knoten_klicken(Fenster, "REORG_MYSQL")
        Assert.Equal(Color.LightGreen, CType(Einstform, FrmEinstReorgMySql).PanelSQLFreischaltung.BackColor)
    End Sub

    <Fact>
    Public Sub SSH_Tunnel_traegt_die_MySQL_Verbindung_und_weist_ein_falsches_Kennwort_ab()
        ' der Tunnel lauscht auf dem MySQL-Port der Einstellungen und führt über sshd zu MariaDB auf 3306
        For Each Wert In {("SSHUSE", "True"), ("SSHTUNNELHOST", "127.0.0.1"), ("SSHTUNNELPORT", "2222"), ("SSHTUNNELUSERNAME", "sc6tunnel"),
                          ("SSHTUNNELPASSWORD", "falsch"), ("SSHTUNNELLISTENIP", "127.0.0.1"), ("SSHTUNNELREMOTEPORT", "3306"), ("MYSQLPORT", "33306")}
            ' Every value is stored as STRING, the flag and the ports included.
            FBSetProgrammParameter(Wert.Item1, FBProgramParameterType.STRING, Wert.Item2)
        Next
        Fenster = Einstellungen_oeffnen()
        Seite.Cmd1_SSHTunnelConnectiontest.PerformClick()
        Assert.Equal("SSH Tunnel ist nicht aufgebaut", Seite.LblSSHTunnelzustand.Text)
        Assert.Contains("Benutzername oder Kennwort falsch", Seite.TxtProtokollSSH.Text)
        ' The MySQL test stays disabled as long as the tunnel is not up.
        Assert.False(Seite.Cmd2_MySQLTest.Enabled)
        ' the access data the test writes to the log show the password only masked
        Assert.Contains("SSHTunnelPassword:********", File.ReadAllText(Protokoll.Dateiname))
        Assert.DoesNotContain("SSHTunnelPassword:falsch", File.ReadAllText(Protokoll.Dateiname))

        Seite.TxtSSHTunnelPassword.Text = "sc6tunnel"
        Seite.Cmd1_SSHTunnelConnectiontest.PerformClick()
        Assert.Equal("SSH Tunnel ist aufgebaut", Seite.LblSSHTunnelzustand.Text)
        Assert.Contains("Der SSH Tunnel konnte aufgebaut werden", Seite.TxtProtokollSSH.Text)
        ' The MySQL test now runs only because the tunnel came up with the corrected password.
        Seite.Cmd2_MySQLTest.PerformClick()
        Assert.Equal("MySQL Verbindung ist aufgebaut", Seite.LblMySQLzustand.Text)
        Assert.Contains(Datenbank, Seite.ComboMySQLDataBase.Items.Cast(Of Object).Select(Function(x) CStr(x)))
        ' The connection uses the tunnel's listen port from the settings, not MariaDB's 3306.
        Assert.Equal(33306UI, Mysqlcsb.Port)
        ' A real query through the tunnel returns the shop's order number.
        Assert.Equal("10000", MySQLGetStringVALUE("select order_number from `" & Datenbank & "`.`order` where id=unhex('e0000000000000000000000000000001');"))
    End Sub

    <Fact>
    Public Sub Automatisch_verbinden_laeuft_beim_Oeffnen_bis_zur_API_Pruefung_und_haelt_beim_ersten_Fehler()
        ' The API data is correct and only the MySQL password is wrong, so the chain stops at its
        ' second step.
        For Each Wert In {("APIUSERNAME", "admin"), ("APIPASSWORD", "shopware"), ("APIZUGANGSSCHLÜSSEL", "SWIASTANDINACCESSKEY00000000001"),
                          ("APISICHERHEITSSCHLÜSSEL", "standin-secret-key"), ("MYSQLAUTOCONNECTONOPENSETTINGS", "True"), ("MYSQLPASSWORD", "falsch")}
            FBSetProgrammParameter(Wert.Item1, FBProgramParameterType.STRING, Wert.Item2)
        Next
        ' Schritt 2 scheitert: die Kette hält an, das Häkchen geht aus, das Menü bleibt gesperrt
        Fenster = Einstellungen_oeffnen()
        Assert.False(Seite.ChkMYSQLAutoConnectOnOpenSettings.Checked)
        Assert.Equal("API Zugangsdaten nicht geprüft.", Seite.LblAPIZustand.Text)
        Assert.False(Fenster.Navigator.Enabled)
        ' The first window is closed before the password is corrected, so the next opening starts
        ' the chain again.
        Fenster.Dispose()
        FBSetProgrammParameter("MYSQLPASSWORD", FBProgramParameterType.STRING, "shop")
        ' An empty result means the connection opened. CS_SC6 is still missing at this point,
        ' which shows that the successful opening below creates it.
        Assert.Equal("", MySQLConnectToDatabase(GetMySQLZugangsdaten(True), False))
        Assert.False(MySQLExistsTable("CS_SC6"))

        Fenster = Einstellungen_oeffnen()
        Assert.Equal("MySQL DB konnte geöffnet werden.", Seite.LblMySQLzustand.Text)
        Assert.Equal("SC6 Tabelle vorhanden", Seite.TxtSC6DBTabelleTest.Text)
        Assert.Equal("API Zugangsdaten korrekt", Seite.LblAPIZustand.Text)
        Assert.True(Seite.ChkMYSQLAutoConnectOnOpenSettings.Checked)
        Assert.True(Fenster.Navigator.Enabled)
        Assert.True(MySQLExistsTable("CS_SC6"))
    End Sub

    <Fact>
    Public Sub Allgemeine_Optionen_werden_beim_Verlassen_gespeichert_und_wieder_geladen()
        ' Set before the window opens so the page loads it into its label.
        FBSetProgrammParameter("DBSYNCDATUM", FBProgramParameterType.DATE, #5/6/2025 7:08:09 AM#)
        Fenster = Einstellungen_oeffnen()
        Knoten_klicken(Fenster, "DB_ALLGEMEIN")
        Dim Allgemein As FrmEinstAllgAllgemein = CType(Einstform, FrmEinstAllgAllgemein)
        ' EndsWith is used because the label puts text before the date. Both sides use the current
        ' culture's format.
        Assert.EndsWith(#5/6/2025 7:08:09 AM#.ToString, Allgemein.lblDBSyncLetzterGueltigerAbgleich.Text)
        Allgemein.ChkAutologon.Checked = True
        Allgemein.ChkBPTestartikellisteExklusiv.Checked = True
        Allgemein.nudIntervallDBSyncTage.Value = 5
        Allgemein.NudIntervallDownload.Value = 30
        ' Entered in lower case, then read back upper-case after saving.
        Allgemein.TxtBPTestartikelliste.Text = "sw10001;sw10002"
        Allgemein.ComboUhrzeitProgrammBeenden.Text = "22:00"
        Allgemein.TxtSyncUploadKennwort.Text = "hoch1"
        ' Leaving the page for another node stores its values.
        Knoten_klicken(Fenster, "DB_SHOPWARE MySQL")

        ' gelesen unter den Namen, unter denen Hauptfenster und Abgleich sie lesen
        Assert.True(CBool(FBGetProgrammParameter("AUTOLOGON", FBProgramParameterType.BOOLEAN, "APPPARAMETER", Nothing)))
        Assert.True(CBool(FBGetProgrammParameter("BPTestartikellisteExklusiv", FBProgramParameterType.BOOLEAN, "APPPARAMETER", Nothing)))
        ' Stored and read as DOUBLE, then turned into an integer with a fallback of 0.
        Assert.Equal(5, IntegerNotDBNull(FBGetProgrammParameter("INTERVALLDBSYNCTAGE", FBProgramParameterType.DOUBLE, "APPPARAMETER", Nothing), 0))
        Assert.Equal(30, IntegerNotDBNull(FBGetProgrammParameter("INTERVALLDOWNLOAD", FBProgramParameterType.DOUBLE, "APPPARAMETER"), 0))
        Assert.Equal("SW10001;SW10002", FBGetProgrammParameter("BPTESTARTIKELLISTE", FBProgramParameterType.STRING, "APPPARAMETER", Nothing).ToString)
        Assert.Equal("22:00", FBHashGetProgrammParameter("UHRZEITPROGRAMMBEENDEN", FBProgramParameterType.STRING).ToString)
        Assert.Equal("hoch1", FBHashGetProgrammParameter("SYNCUPLOADKENNWORT", FBProgramParameterType.PASSWORD).ToString)

        ' Coming back to the node builds the page again from the stored values, so Einstform has
        ' to be cast again.
        Knoten_klicken(Fenster, "DB_ALLGEMEIN")
        Allgemein = CType(Einstform, FrmEinstAllgAllgemein)
        Assert.True(Allgemein.ChkAutologon.Checked)
        Assert.Equal(5D, Allgemein.nudIntervallDBSyncTage.Value)
        Assert.Equal("SW10001;SW10002", Allgemein.TxtBPTestartikelliste.Text)
        Assert.Equal("22:00", Allgemein.ComboUhrzeitProgrammBeenden.Text)
        Assert.Equal("hoch1", Allgemein.TxtSyncUploadKennwort.Text)
    End Sub

End Class
