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
        ' as at the program's start: no window of an earlier test open, no shop connection, token or version
        For Each Fenster As System.Windows.Forms.Form In System.Windows.Forms.Application.OpenForms.Cast(Of System.Windows.Forms.Form).ToList
            Fenster.Dispose()
        Next
        AnzeigeFormular = Nothing
        MySQLVerbindung_Trennen()
        Shopware6_ExpireToken = DateAdd(DateInterval.Hour, -2, Now)
        SWVersioninteger = 0
        ' the formula engine as the splash screen sets it up: no fields yet, the program's own functions
        LL_Initialisieren()
        LL_CS_JSON_Funktionen_Hinzufügen()
        LL_CS_Vorgangart_vorhanden_Funktionen_Hinzufügen()
        LL_Define_Fields_LastField = ""
        ' the Firebird server on 127.0.0.1, not the embedded engine: the embedded engine's detach at the end
        ' of a run hangs at times under Mono
        Dim Datei As String = Path.Combine(Path.GetTempPath(), "sc6_" & Guid.NewGuid.ToString("N") & ".FDB")
        FBcsb = New FbConnectionStringBuilder("DataSource=127.0.0.1;User=SYSDBA;Password=masterkey;Charset=UTF8;Pooling=false;Database=" & Datei)
        FbConnection.CreateDatabase(FBcsb.ToString, 16384)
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

    ''' <summary>Eine Feldzuweisung Shop nach ERP, wie die Zuweisungsseite sie speichert: Formel und ihre Bezeichner.</summary>
    Public Sub Zuweisung(Zieltabelle As String, Feldname As String, Feldtyp As String, Formel As String)
        Using Befehl As New FbCommand("update or insert into FELDZUWEISUNGEN (ZIELTABELLE, FELDNAME, FELDTYP, FELDZUWEISUNG, USEDIDENTIFIERS, UPORDOWN, INAKTIV, INVISIBLE) " &
                                      "values (@Zieltabelle, @Feldname, @Feldtyp, @Formel, @Bezeichner, 'DOWN', 'False', 0) matching (ZIELTABELLE, FELDNAME, UPORDOWN)", FB_Tabellen)
            Befehl.Parameters.AddWithValue("@Zieltabelle", Zieltabelle)
            Befehl.Parameters.AddWithValue("@Feldname", Feldname)
            Befehl.Parameters.AddWithValue("@Feldtyp", Feldtyp)
            Befehl.Parameters.AddWithValue("@Formel", Formel)
            Befehl.Parameters.AddWithValue("@Bezeichner", LL19.LL_Get_UsedIdentifierslist(Formel))
            Befehl.ExecuteNonQuery()
        End Using
    End Sub

    ''' <summary>Beantwortet Monos Speichern-Dialog, den Aktion öffnet, mit dem Dateinamen Datei.</summary>
    Public Sub Speichern_als(Datei As String, Aktion As Action)
        Dim Flags As Reflection.BindingFlags = Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic
        Using Uhr As New System.Windows.Forms.Timer With {.Interval = 100}
            AddHandler Uhr.Tick, Sub()
                                     For Each Dialog As System.Windows.Forms.Form In System.Windows.Forms.Application.OpenForms.Cast(Of System.Windows.Forms.Form).Where(Function(f) f.Visible AndAlso f.GetType.Name = "DialogForm").ToList
                                         Dim Besitzer As Object = Dialog.GetType.GetField("owner", Flags).GetValue(Dialog)
                                         CType(GetType(System.Windows.Forms.FileDialog).GetField("fileNameComboBox", Flags).GetValue(Besitzer), System.Windows.Forms.ComboBox).Text = Datei
                                         CType(GetType(System.Windows.Forms.FileDialog).GetField("openSaveButton", Flags).GetValue(Besitzer), System.Windows.Forms.Button).PerformClick()
                                     Next
                                 End Sub
            Uhr.Start()
            Aktion()
        End Using
    End Sub

End Module

''' <summary>
''' The shop replacement's API (stubs/shop/ShopServer) on 127.0.0.1:80 over the shop database Name, behind the
''' TLS front on 127.0.0.1:443 (socat, as scripts/start.sh starts it), and the program's shop address and API
''' user pointed at it. Dispose stops both.
''' </summary>
Public Class ShopApi
    Implements IDisposable
    Private ReadOnly Prozesse As New List(Of Process)

    Public Sub New(Name As String)
        Dim Ordner As String = Path.Combine(Projektordner, "stubs", "shop")
        Starten("mono", """" & Path.Combine(Ordner, "ShopServer", "bin", "Debug", "net48", "ShopServer.exe") & """ 80 ""Server=127.0.0.1;Port=3306;Database=" & Name &
                ";Uid=shop;Pwd=shop;"" """ & Path.Combine(Path.GetTempPath(), "sc6_files_" & Name) & """", 80)
        Starten("socat", "OPENSSL-LISTEN:443,bind=127.0.0.1,reuseaddr,fork,verify=0,cert=" & Path.Combine(Ordner, "tls.pem") & " TCP:127.0.0.1:80", 443)
        FBSetProgrammParameter("SHOPADRESSE", FBProgramParameterType.STRING, "http://127.0.0.1")
        FBSetProgrammParameter("APIUSERNAME", FBProgramParameterType.STRING, "admin")
        FBSetProgrammParameter("APIPASSWORD", FBProgramParameterType.PASSWORD, "shopware")
        FBHashProgrammParameter.Clear()
        Shopware6_ExpireToken = DateAdd(DateInterval.Hour, -2, Now)
    End Sub

    Private Sub Starten(Programm As String, Argumente As String, Port As Integer)
        Dim P As Process = Process.Start(New ProcessStartInfo(Programm, Argumente) With {.UseShellExecute = False, .RedirectStandardOutput = True, .RedirectStandardError = True})
        P.BeginOutputReadLine()
        P.BeginErrorReadLine()
        Prozesse.Add(P)
        For i As Integer = 1 To 100
            Try
                Using c As New Net.Sockets.TcpClient("127.0.0.1", Port)
                    Return
                End Using
            Catch
                Threading.Thread.Sleep(100)
            End Try
        Next
        Throw New TimeoutException(Programm & " answers not on port " & Port)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        For Each P As Process In Prozesse
            Try
                P.Kill()
                P.WaitForExit(5000)
            Catch
            End Try
        Next
    End Sub

End Class

''' <summary>
''' Answers the program's message boxes during a test as a user would: a timer on the test's UI thread, which
''' also ticks inside a box's modal loop, clicks the button whose text starts with the next answer (the last
''' one is kept; Mono's boxes say OK, Cancel, Yes, No) and keeps each box's text in Texte.
''' </summary>
Public Class Meldungen
    Implements IDisposable
    Public ReadOnly Texte As New List(Of String)
    Private ReadOnly Antworten As Queue(Of String)
    Private Antwort As String
    Private WithEvents Uhr As New System.Windows.Forms.Timer With {.Interval = 100}

    Public Sub New(ParamArray Antworten As String())
        Me.Antworten = New Queue(Of String)(Antworten)
        Antwort = If(Antworten.Length > 0, Antworten(0), "OK")
        Uhr.Start()
    End Sub

    Private Sub Uhr_Tick(sender As Object, e As EventArgs) Handles Uhr.Tick
        For Each Box As System.Windows.Forms.Form In System.Windows.Forms.Application.OpenForms.Cast(Of System.Windows.Forms.Form).ToList
            If Not Box.GetType.Name.Contains("MessageBox") OrElse Not Box.Visible Then Continue For
            Dim Feld = Box.GetType.GetField("msgbox_text", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic)
            Texte.Add(Box.Text & ": " & If(Feld Is Nothing, "", CStr(Feld.GetValue(Box))))
            If Antworten.Count > 0 Then Antwort = Antworten.Dequeue
            Dim Knopf = Box.Controls.OfType(Of System.Windows.Forms.Button).FirstOrDefault(Function(b) b.Text.Replace("&", "").StartsWith(Antwort, StringComparison.OrdinalIgnoreCase))
            If Knopf Is Nothing Then Box.Close() Else Knopf.PerformClick()
        Next
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Uhr.Dispose()
    End Sub

End Class

''' <summary>
''' The settings window as the main window's menu Konfiguration → Einstellungen opens it (AnzeigeFormular, Show:
''' Load embeds the Shopware MySQL page), a click on one of its tree nodes by tag (Knotenmausklick2 opens the page
''' into Einstform and closes the page before, whose FormClosing stores its fields) and the double click on the
''' logo that asks for the SQL unlock password. Dispose the window at the end; closing it would show the main window.
''' </summary>
Public Module Einstellungsfenster

    Public Function Einstellungen_oeffnen() As FrmEinstAllgemein
        Dim Fenster As New FrmEinstAllgemein
        AnzeigeFormular = Fenster
        Fenster.Show()
        System.Windows.Forms.Application.DoEvents()
        Return Fenster
    End Function

    Public Sub Knoten_klicken(Fenster As FrmEinstAllgemein, Tag As String)
        For Each Baum As System.Windows.Forms.TreeView In {Fenster.TVDatenbankzugriff, Fenster.TVWartung}
            For Each Knoten As System.Windows.Forms.TreeNode In Baum.Nodes
                If CStr(Knoten.Tag) <> Tag Then Continue For
                GetType(System.Windows.Forms.TreeView).GetMethod("OnNodeMouseClick", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Invoke(Baum,
                    {New System.Windows.Forms.TreeNodeMouseClickEventArgs(Knoten, System.Windows.Forms.MouseButtons.Left, 1, 0, 0)})
                System.Windows.Forms.Application.DoEvents()
                Return
            Next
        Next
        Throw New ArgumentException("kein Knoten " & Tag)
    End Sub

    ''' <summary>Doppelklick auf das Logo; die Kennwortabfrage bekommt Kennwort und OK.</summary>
    Public Sub Logo_doppelklicken(Fenster As FrmEinstAllgemein, Kennwort As String)
        Using Uhr As New System.Windows.Forms.Timer With {.Interval = 100}
            AddHandler Uhr.Tick, Sub()
                                     For Each Abfrage As FrmPasswordInputBox In System.Windows.Forms.Application.OpenForms.OfType(Of FrmPasswordInputBox).Where(Function(f) f.Visible).ToList
                                         Abfrage.TxtKennwort.Text = Kennwort
                                         Abfrage.CmdOK.PerformClick()
                                     Next
                                 End Sub
            Uhr.Start()
            GetType(System.Windows.Forms.Control).GetMethod("OnDoubleClick", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Invoke(Fenster.PBoxCS, {EventArgs.Empty})
        End Using
    End Sub

End Module
