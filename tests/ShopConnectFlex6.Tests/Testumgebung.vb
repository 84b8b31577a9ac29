Imports FirebirdSql.Data.FirebirdClient

''' <summary>
''' What every test needs before it calls the program: the log, and the program's own Firebird database
''' (a new embedded file in the temp folder, opened as FrmLogin opens it); for the shop jobs a fresh copy of
''' the shop replacement's database (stubs/shop/setup.sh, MariaDB on 127.0.0.1).
''' </summary>
Public Module Testumgebung

    ''' <summary>The checkout's folder, found from the test assembly's place.</summary>
    Public ReadOnly Property Projektordner As String
        Get
            Return Path.GetFullPath(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "..", "..", "..", "..", ".."))
        End Get
    End Property

    Public Sub NeueDatenbank()
        CSProgrammName = "ShopConnectFlex6"
        If Protokoll Is Nothing Then Protokolldatei_erstellen()
        If FB_Tabellen IsNot Nothing Then FB_Tabellen.Dispose()
        FBHashProgrammParameter.Clear()
        Dim Datei As String = Path.Combine(Path.GetTempPath(), "sc6_" & Guid.NewGuid.ToString("N"), "ShopConnectFlex6.FDB")
        FBcsb = New FbConnectionStringBuilder("ServerType=1;User=SYSDBA;Password=masterkey;Charset=UTF8;Pooling=false;ClientLibrary=libfbclient.so.2;Database=" & Datei)
        Assert.True(FBConnectToDatabase(FBcsb.ToString))
    End Sub

    ''' <summary>Loads the shop replacement's schema and data into database Name and points the settings at it.</summary>
    Public Sub ShopDatenbank(Name As String)
        Dim P As Process = Process.Start(New ProcessStartInfo("bash", """" & Path.Combine(Projektordner, "stubs", "shop", "setup.sh") & """ " & Name) With {.UseShellExecute = False})
        P.WaitForExit()
        Assert.Equal(0, P.ExitCode)
        MySQLVerbindung_Trennen()
        FBSetProgrammParameter("MYSQLSERVERIP", FBProgramParameterType.STRING, "127.0.0.1")
        FBSetProgrammParameter("MYSQLPORT", FBProgramParameterType.STRING, "3306")
        FBSetProgrammParameter("MYSQLUSERID", FBProgramParameterType.STRING, "shop")
        FBSetProgrammParameter("MYSQLPASSWORD", FBProgramParameterType.STRING, "shop")
        FBSetProgrammParameter("MYSQLDATABASE", FBProgramParameterType.STRING, Name)
        FBHashProgrammParameter.Clear()
    End Sub

End Module
