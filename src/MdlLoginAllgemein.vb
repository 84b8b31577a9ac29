Imports System.IO
Imports FirebirdSql.Data.FirebirdClient

''' <summary>
''' Was jeder Programmstart braucht: Startparameter, Datenbankverbindung, Tempordner,
''' Mailparameter des Protokolls und das Programmende.
''' </summary>
Public Module MdlLoginAllgemein

    ''' <summary>Der Startparameter in Kleinbuchstaben (dbsync, noshutdown, dbcompact, noauto, ...), sonst "".</summary>
    Public ProgrammStartParameter As String = ""

    ''' <summary>Ordner, in den die Artikelbilder aus büro+ zum Hochladen geschrieben werden.</summary>
    Public TempOrdner_Artikel As String = ""

    ''' <summary>
    ''' Liest den ersten Startparameter, ohne führendes "/" oder "-", in Kleinbuchstaben.
    ''' Ohne Argumente werden die der Befehlszeile genommen.
    ''' </summary>
    Public Sub StartParameterCheck(Optional ByVal Argumente() As String = Nothing)
        If Argumente Is Nothing Then Argumente = Environment.GetCommandLineArgs().Skip(1).ToArray()
        ProgrammStartParameter = ""
        For Each Argument As String In Argumente
            Dim Parameter As String = Argument.Trim.TrimStart("/"c, "-"c).ToLower
            If Parameter <> "" Then
                ProgrammStartParameter = Parameter
                Exit For
            End If
        Next
    End Sub

    ''' <summary>
    ''' Baut FBcsb: die eingebettete Datenbank CommonAppDataFolder\Datenbank\&lt;CSProgrammName&gt;.FDB,
    ''' oder eine Verbindung zum Firebird Server, wenn im selben Ordner die Datei shopconnectflex.ini
    ''' liegt (Zeilen Server=, Port=, Database= (Alias), User=, Password=). Ohne Verbindungspool: dessen
    ''' Aufräumen beim Programmende kehrt unter Mono nicht zurück.
    ''' </summary>
    Public Sub FB_Database_Connectionstring()
        Dim Ordner As String = Path.Combine(CommonAppDataFolder, "Datenbank")
        Dim IniDatei As String = Path.Combine(Ordner, "shopconnectflex.ini")
        Directory.CreateDirectory(Ordner)

        FBcsb = New FbConnectionStringBuilder With {.UserID = "SYSDBA", .Password = "masterkey", .Charset = "UTF8", .Dialect = 3, .Pooling = False}

        If File.Exists(IniDatei) Then
            Dim Werte As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
            For Each Zeile As String In File.ReadAllLines(IniDatei)
                Dim Pos As Integer = Zeile.IndexOf("="c)
                If Pos > 0 AndAlso Not Zeile.TrimStart.StartsWith(";") Then Werte(Zeile.Substring(0, Pos).Trim) = Zeile.Substring(Pos + 1).Trim
            Next
            FBcsb.ServerType = FbServerType.Default
            FBcsb.DataSource = If(Werte.ContainsKey("Server"), Werte("Server"), "127.0.0.1")
            FBcsb.Port = If(Werte.ContainsKey("Port"), CInt(Werte("Port")), 3050)
            FBcsb.Database = If(Werte.ContainsKey("Database"), Werte("Database"), CSProgrammName)
            If Werte.ContainsKey("User") Then FBcsb.UserID = Werte("User")
            If Werte.ContainsKey("Password") Then FBcsb.Password = Werte("Password")
        Else
            FBcsb.ServerType = FbServerType.Embedded
            FBcsb.ClientLibrary = If(Environment.OSVersion.Platform = PlatformID.Unix, "libfbclient.so.2", "fbclient.dll")
            FBcsb.Database = Path.Combine(Ordner, CSProgrammName & ".FDB")
        End If
    End Sub

    ''' <summary>Legt den Tempordner für die Artikelbilder an und leert ihn.</summary>
    Public Sub Tempordner_Initialisieren()
        TempOrdner_Artikel = Path.Combine(Path.GetTempPath(), CSProgrammName, "Artikel")
        Directory.CreateDirectory(TempOrdner_Artikel)
        For Each Datei As String In Directory.GetFiles(TempOrdner_Artikel)
            Try
                File.Delete(Datei)
            Catch ex As Exception
                Protokoll.WriteEntry("Tempordner_Initialisieren: " & Datei & ": " & ex.Message, 10)
            End Try
        Next
    End Sub

    ''' <summary>Holt die Maileinstellungen (Einstellungen->eMail) für die Fehlermails des Protokolls.</summary>
    Public Sub Email_ProtokollParameter_Zusammenstellen()
        Dim Text = Function(Name As String) StringNOTDBNull(FBGetProgrammParameter(Name, FBProgramParameterType.STRING, "APPPARAMETER", Nothing), "").Trim
        Dim Schalter = Function(Name As String) BooleanNotDBnull(FBGetProgrammParameter(Name, FBProgramParameterType.BOOLEAN, "APPPARAMETER", Nothing), False)
        With SMTPProtokollParameter
            .SMTPServer = Text("SMTPSERVER")
            .SMTPPort = IntegerNotDBNull(Text("SMTPPORT"), 25)
            .AuthUser = Text("SMTPAUTHUSER")
            .AuthPassword = StringNOTDBNull(FBGetProgrammParameter("SMTPAUTHPASSWORD", FBProgramParameterType.PASSWORD, "APPPARAMETER", Nothing), "")
            .Mailfrom = Text("SMTPABSENDER")
            .Mailto = Text("SMTPEMPFAENGER")
            .EnableSSL = Schalter("SMTPENABLESSL")
            .MailBeiFehler = Schalter("EMAILNOTICE_HARD_ERROR")
            .MehrAls10Mails = Schalter("EMAILNOTICE_10PLUS")
            .Prio = 1
        End With
    End Sub

    ''' <summary>Jedes Programmende läuft hier durch: Protokoll und Datenbank schließen, Programm beenden.</summary>
    Public Sub Programm_beenden()
        Try
            Protokoll.WriteEntry("Das Programm wird beendet.")
        Catch ex As Exception
        End Try
        Try
            If FB_Tabellen IsNot Nothing Then FB_Tabellen.Close()
        Catch ex As Exception
        End Try
        End
    End Sub

End Module
