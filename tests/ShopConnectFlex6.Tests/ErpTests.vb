Imports FirebirdSql.Data.FirebirdClient
Imports ShopConnectFlex6
Imports Xunit

''' <summary>
''' The ERP access (mdlBPNext) against the ERP stand-in (stubs/BpNT) as the program joins it. Each
''' test works on its own copy of the stand-in's data file (BPNT_DATA), so runs never change the
''' shipped stubs/BpNT/BpNT.xml.
''' </summary>
Public Class ErpTests

    Private Shared Sub ErpDatenKopieren()
        Dim Ordner As New DirectoryInfo(AppDomain.CurrentDomain.BaseDirectory)
        While Not File.Exists(Path.Combine(Ordner.FullName, "stubs", "BpNT", "BpNT.xml"))
            Ordner = Ordner.Parent
        End While
        Dim Kopie As String = Path.Combine(Path.GetTempPath(), "sc6_bpnt_" & Guid.NewGuid.ToString("N") & ".xml")
        File.Copy(Path.Combine(Ordner.FullName, "stubs", "BpNT", "BpNT.xml"), Kopie)
        Environment.SetEnvironmentVariable("BPNT_DATA", Kopie)
        If Protokoll Is Nothing Then Protokolldatei_erstellen()
    End Sub

    <Fact>
    Public Sub Anmeldung_oeffnet_die_Tabellen_des_Programms()
        ErpDatenKopieren()
        Assert.Equal("Muster GmbH|7200", BPVersion_Registry())
        Assert.True(BPInitialisieren("Admin", "geheim", "MUSTER", "Muster GmbH", "NEXT"))
        Assert.Equal("MUSTER,TEST", BPMandanten_Auflisten("muster"))
        Assert.EndsWith(",SUPERVISOR", BPBenutzer_Berechtigungsbezeichnung("Admin"))

        mdlVerschlüsselung.CSProgrammName = "ShopConnectFlex6"
        Using Login As New FrmLogin
            Assert.True(Login.BP_Tabellen_Initialisieren())
        End Using
        ' the second datasets of a table are left out of the list the settings offer
        Assert.Contains("vorgangpositionarchiv", BPTabelleInitialisiert_Lower)
        Assert.DoesNotContain("artikel2", BPTabelleInitialisiert_Lower)
        Assert.Equal({"1"}, BPLager_Stammlagerliste.ToArray)
        Assert.Equal(4, BPArtikel.RecordCount)
        Assert.Equal("1001", BPVorgang_BelegNr.Text)
    End Sub

    <Fact>
    Public Sub Anmeldung_mit_falschem_Kennwort_wird_abgelehnt()
        ErpDatenKopieren()
        Assert.False(BPInitialisieren("Admin", "Geheim", "MUSTER", "Muster GmbH", "NEXT"))
        Assert.Null(BPapp)
        Assert.False(BPInitialisieren("Niemand", "geheim", "MUSTER", "Muster GmbH", "NEXT"))
    End Sub

    <Fact>
    Public Sub Webshopartikel_werden_in_SYNC_N_ARTIKEL_eingelesen()
        ErpDatenKopieren()
        If FB_Tabellen IsNot Nothing Then FB_Tabellen.Dispose()
        FBHashProgrammParameter.Clear()
        Dim Datei As String = Path.Combine(Path.GetTempPath(), "sc6_fb_" & Guid.NewGuid.ToString("N"), "ShopConnectFlex6.FDB")
        FBcsb = New FbConnectionStringBuilder("ServerType=1;User=SYSDBA;Password=masterkey;Charset=UTF8;ClientLibrary=libfbclient.so.2;Database=" & Datei)
        Assert.True(FBConnectToDatabase(FBcsb.ToString))
        FBSetProgrammParameter("BPArtikel_Webshopkennzeichenfeld", FBProgramParameterType.STRING, "WSHOPKZ", "APPPARAMETER", Nothing)
        FBSetProgrammParameter("BPArtikel_WebshopkennzeichenIndexfeld", FBProgramParameterType.STRING, "WSHOPKZ", "APPPARAMETER", Nothing)
        FBSetProgrammParameter("IDCRYPTO", FBProgramParameterType.STRING, "ab", "APPPARAMETER", Nothing)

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

End Class
