Imports System.IO
Imports ShopConnectFlex6
Imports Xunit

Public Class GeneralTests

    <Fact>
    Public Sub Shopadresse_wird_in_Rechner_und_Pfad_zerlegt()
        Assert.Equal("shop.example", mdlAllgemein.ExtractDomainfromURL("https://shop.example/shopware/public/"))
        Assert.Equal("/shopware/public", mdlAllgemein.ExtractAbsolutePathfromURL("https://shop.example/shopware/public/"))
        ' Without a path the API paths start right after the host.
        Assert.Equal("", mdlAllgemein.ExtractAbsolutePathfromURL("https://shop.example/"))
        ' An address without a scheme still yields the part before the first slash as the host.
        Assert.Equal("127.0.0.1", mdlAllgemein.ExtractDomainfromURL("127.0.0.1/shop"))
    End Sub

    <Fact>
    Public Sub Startparameter_wird_klein_und_ohne_Schraegstrich_gelesen()
        ' The leading slash is removed and the rest is lowercased, so "/DBSync" is read as
        ' "dbsync".
        MdlLoginAllgemein.StartParameterCheck({"/DBSync"})
        Assert.Equal("dbsync", MdlLoginAllgemein.ProgrammStartParameter)
        ' An empty argument array resets ProgrammStartParameter to "", so the value from the call
        ' above does not carry over.
        MdlLoginAllgemein.StartParameterCheck(New String() {})
        Assert.Equal("", MdlLoginAllgemein.ProgrammStartParameter)
    End Sub

    <Fact>
    Public Sub Lizenz_aus_leerem_und_erfundenem_Lizenzordner_ist_ungueltig()
        ' Gives the shared log a fresh temporary file before the license check runs.
        mdlAllgemein.Protokoll = New mdlAllgemein.Protokolldatei(Path.GetTempFileName())
        ' The unique program name gives a license file name and a CommonAppDataFolder of their
        ' own, which is why the Finally block can delete that whole folder.
        mdlVerschlüsselung.CSProgrammName = "LizenzTest" & Guid.NewGuid.ToString("N")
        Dim Ordner As String = Path.Combine(mdlAllgemein.CommonAppDataFolder, "Lizenz")
        Directory.CreateDirectory(Ordner)
        Try
            mdlVerschlüsselung.CSProgrammLizenzcheck()
            Assert.False(mdlVerschlüsselung.CSProgrammLizenz.LizenzIstGueltig)

            ' The license file holds only made-up plain-text fields. EnterpriseEdition is set to
            ' True beforehand, so the test shows that a rejected license switches off flags that
            ' were already set.
            File.WriteAllText(Path.Combine(Ordner, mdlVerschlüsselung.CSProgrammName & ".lic"), "EnterpriseEdition=True" & vbCrLf & "LizenzEndeDatum=31.12.2099")
            mdlVerschlüsselung.CSProgrammLizenz.EnterpriseEdition = True
            mdlVerschlüsselung.CSProgrammLizenzcheck()
            With mdlVerschlüsselung.CSProgrammLizenz
                Assert.False(.LizenzIstGueltig)
                ' Or over these Booleans is False only when every module flag is False.
                Assert.False(.EnterpriseEdition Or .ModulAdressupload Or .ModulB2BVorgang Or .ModulKundenspezifischePreise Or .ModulVorgangPDFupload)
            End With
        Finally
            Directory.Delete(mdlAllgemein.CommonAppDataFolder, True)
        End Try
    End Sub

    <Fact>
    Public Sub Detaileintrag_nur_bei_maximaler_Protokollierung()
        Dim Datei As String = Path.GetTempFileName()
        Dim Log As New mdlAllgemein.Protokolldatei(Datei)
        Try
            ' At level Fehler, an entry with level 10 is dropped and one with level 999 is
            ' written. After switching to Jede_Menge, a DetailErweitert entry is written.
            mdlAllgemein.Protokoll_Protokollierstufe = mdlAllgemein.DebugLvl.Fehler
            Log.WriteEntry("Detail-A", 10)
            Log.WriteEntry("Normal-B", 999)
            mdlAllgemein.Protokoll_Protokollierstufe = mdlAllgemein.DebugLvl.Jede_Menge
            Log.WriteEntry("Detail-C", mdlAllgemein.ProtokollTraceLevel.DetailErweitert)
            Dim Text As String = File.ReadAllText(Datei)
            Assert.DoesNotContain("Detail-A", Text)
            Assert.Contains("Normal-B", Text)
            Assert.Contains("Detail-C", Text)
        Finally
            ' Protokoll_Protokollierstufe is shared state, so it is put back for the other tests
            ' even if an assertion fails.
            mdlAllgemein.Protokoll_Protokollierstufe = mdlAllgemein.DebugLvl.Fehler
            File.Delete(Datei)
        End Try
    End Sub

End Class
