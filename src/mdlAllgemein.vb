Imports System.IO
Imports System.Net.Mail
Imports System.Text

''' <summary>
''' Allgemeine Funktionen des Programms: Protokoll, Meldungen der Hintergrundprozesse,
''' Datenordner, DBNull-Umwandlungen, URL- und Textfunktionen, Mailversand.
''' </summary>
Public Module mdlAllgemein

    ''' <summary>Status eines BackgroundWorkers, den das Abgleichformular abfragt.</summary>
    Public Enum BGW_Status
        ''' <summary>
        ''' AUS is the zero value, so a freshly declared BGW_Status field reads as not running until
        ''' a worker sets LAEUFT.
        ''' </summary>
        AUS = 0
        LAEUFT = 1
        FERTIG = 2
        ABBRUCH = 3
    End Enum

    ''' <summary>Art einer Rückmeldung, die ein BackgroundWorker per ReportProgress schickt.</summary>
    Public Enum BGWProgressArt
        MELDUNG = 0
        FORTSCHRITTSANZEIGE = 1
        FEHLER = 2
        DGVSTATUSMELDUNG = 3
        DGVSTATUSMELDUNG_GELB = 4
        MESSAGEBOX = 5
        HINWEISFORMULAR = 6
    End Enum

    ''' <summary>Die UserState-Rückmeldung eines BackgroundWorkers.</summary>
    Public Structure BGWProgress
        ''' <summary>
        ''' Art tells the receiving ReportProgress handler which kind of report this is; the
        ''' remaining fields are plain carriers and stay at their defaults (0 or Nothing) when a
        ''' sender does not fill them.
        ''' </summary>
        Public Art As BGWProgressArt
        Public Counter As Integer
        Public Rekordanzahl As Integer
        Public Labeltext As String
        Public Meldung As String
        Public DGVStatusmeldung As String
        Public Fehlernummer As String
    End Structure

    ' ---------------------------------------------------------------------------------------------
    ' Protokollstufen. Ein Eintrag mit einer Stufe bis 10 ist ein Detaileintrag: er wird nur
    ' geschrieben, wenn die eingestellte Protokoll_Protokollierstufe ihn erreicht (10 = maximale
    ' Protokollierung). Einträge mit höherer Stufe (999) werden immer geschrieben.
    ' ---------------------------------------------------------------------------------------------
    Public Const ProtokollDetailstufe As Integer = 10

    ''' <summary>Die eingestellte Protokollierstufe: Fehler (0) oder Jede_Menge (10).</summary>
    Public Enum DebugLvl
        ''' <summary>
        ''' Jede_Menge and Erweitert both carry 10, so either one switches on detail entries in
        ''' WirdProtokolliert. EreignisLog at 999 lies above ProtokollDetailstufe, so an entry at
        ''' that level is written whatever the setting.
        ''' </summary>
        Fehler = 0
        Jede_Menge = 10
        Erweitert = 10
        EreignisLog = 999
    End Enum

    ''' <summary>
    ''' These small enums only give names to the two levels WirdProtokolliert distinguishes. A
    ''' member with 10 is written only when Protokoll_Protokollierstufe is 10, and a member with 999
    ''' is always written.
    ''' </summary>
    Public Enum ProtokollTraceLevel
        DetailErweitert = 10
        PositveMeldung = 999
    End Enum

    ''' <summary>
    ''' Both members share 999, so an Information entry and a Kritisch entry are treated identically
    ''' by the log filter and both are always written.
    ''' </summary>
    Public Enum MeldungsTyp
        Information = 999
        Kritisch = 999
    End Enum

    Public Enum ProtocolEntryType
        Information = 999
    End Enum

    Public Enum ProtokollAusgabeLevel
        STANDARD = 999
    End Enum

    Public Enum EnumProtokollLog
        EnumNormalLog = 999
    End Enum

    Public Class Logfile
        Public Enum EreignisTypen
            Information = 999
        End Enum
    End Class

    ''' <summary>Protokollierstufe des Programms; das Menü "Maximale Protokollierung" setzt 10 oder 0.</summary>
    Public Protokoll_Protokollierstufe As DebugLvl = DebugLvl.Fehler

    ''' <summary>Zusätzliche Kundenfelder beim Adressdownload mitlesen und protokollieren.</summary>
    Public Protokollfunktion As Boolean = False

    ''' <summary>
    ''' Die Protokolldatei des Programms (Textdatei in CommonAppDataFolder\Protokoll).
    ''' </summary>
    Public Class Protokolldatei
        ''' <summary>
        ''' The nested enums follow the same scheme as the module-level ones: 10 marks a detail
        ''' entry and 999 marks an entry that is always written.
        ''' </summary>
        Public Enum ProtokollNiveau
            VerboseDebug = 10
        End Enum
        Public Enum Loglevel
            Debug = 10
        End Enum
        Public Enum ReportLevel
            Alle = 999
        End Enum

        Public ReadOnly Dateiname As String
        ''' <summary>
        ''' The lock belongs to the instance, so appends through the same Protokolldatei object are
        ''' serialized, for example when BackgroundWorker threads log while the UI thread does too.
        ''' </summary>
        Private ReadOnly Sperre As New Object

        Public Sub New(ByVal Dateiname As String)
            Me.Dateiname = Dateiname
        End Sub

        ''' <summary>True, wenn ein Eintrag dieser Stufe bei der eingestellten Stufe geschrieben wird.</summary>
        Public Shared Function WirdProtokolliert(ByVal Stufe As Integer) As Boolean
            ' Example with the default setting Fehler (0): a Stufe of 999 passes the first test
            ' and is written, while a Stufe of 10 fails both tests and is dropped. With Jede_Menge
            ' (10), the same 10 passes the second test. A Stufe of 0 or below always passes.
            Return Stufe > ProtokollDetailstufe OrElse Stufe <= Protokoll_Protokollierstufe
        End Function

        Public Sub WriteEntry(ByVal Text As String, Optional ByVal Stufe As Integer = 999)
            If WirdProtokolliert(Stufe) Then Schreiben("", Text)
        End Sub

        ''' <summary>Wie WriteEntry, mit dem Namen der aufrufenden Prozedur vor dem Text.</summary>
        Public Sub WriteEntryProcedure(ByVal Text As String, ByVal Stufe As Integer)
            ' The level check happens before the stack lookup, so suppressed detail entries never
            ' pay for building a StackFrame.
            If Not WirdProtokolliert(Stufe) Then Exit Sub
            Dim Prozedur As String = ""
            Try
                ' Frame 1 is the method that called WriteEntryProcedure. If the lookup fails, the
                ' entry is still written, just without the name prefix.
                Prozedur = New StackFrame(1).GetMethod().Name & ": "
            Catch ex As Exception
            End Try
            Schreiben("", Prozedur & Text)
        End Sub

        ''' <summary>Fehler werden immer geschrieben; auf Wunsch geht eine Mail hinaus.</summary>
        Public Sub WriteErrorEntry(ByVal Text As String)
            ' The FEHLER prefix is written without any level check, and only afterwards is the
            ' mail attempted. A mail failure therefore never prevents the log line.
            Schreiben("FEHLER: ", Text)
            Fehlermail_Senden(Text)
        End Sub

        Public Sub Close()
            ' A closing entry is simply appended; no file handle is held, because Schreiben opens
            ' and closes the file on every call.
            Schreiben("", "Protokoll geschlossen.")
        End Sub

        Private Sub Schreiben(ByVal Kennung As String, ByVal Text As String)
            Try
                SyncLock Sperre
                    ' Every entry is one line made of a local timestamp, the marker and the text,
                    ' appended with UTF-8. AppendAllText creates the file on the first write.
                    File.AppendAllText(Dateiname, Now.ToString("dd.MM.yyyy HH:mm:ss") & " " & Kennung & Text & Environment.NewLine, Encoding.UTF8)
                End SyncLock
            Catch ex As Exception
                ' A write failure, such as a locked file or a missing folder, is only sent to the
                ' debug output and never reaches the caller, so logging cannot break the operation
                ' being logged.
                Debug.WriteLine("Protokoll: " & ex.Message & " - " & Text)
            End Try
        End Sub
    End Class

    ''' <summary>
    ''' Protokoll stays Nothing until Protokolldatei_erstellen runs. That method must therefore come
    ''' before any method here that writes to the log, because they all call Protokoll without
    ''' checking.
    ''' </summary>
    Public Protokoll As Protokolldatei

    ''' <summary>Legt den Protokollordner an und öffnet für diesen Programmstart eine neue Protokolldatei.</summary>
    Public Sub Protokolldatei_erstellen()
        Dim Ordner As String = Path.Combine(CommonAppDataFolder, "Protokoll")
        ' CreateDirectory does nothing if the folder already exists, so this call is safe on every
        ' start.
        Directory.CreateDirectory(Ordner)
        ' The seconds-resolution timestamp gives each program start its own file. Two starts
        ' within the same second would share a file name, and AppendAllText would then append to
        ' the existing file.
        Protokoll = New Protokolldatei(Path.Combine(Ordner, CSProgrammName & "_" & Now.ToString("yyyyMMdd_HHmmss") & ".TXT"))
        Protokoll.WriteEntry(CSProgrammName & " gestartet. " & GetProgrammversion() & " Startparameter: " & ProgrammStartParameter)
    End Sub

    Public Sub Protokollordneröffnen()
        Ordner_oder_Datei_Oeffnen(Path.Combine(CommonAppDataFolder, "Protokoll"))
    End Sub

    ' ---------------------------------------------------------------------------------------------
    ' Fehlermails des Protokolls (Einstellungen aus Email_ProtokollParameter_Zusammenstellen)
    ' ---------------------------------------------------------------------------------------------
    Public Structure SMTPProtokollParameterStruct
        Public SMTPServer As String
        Public SMTPPort As Integer
        Public AuthUser As String
        Public AuthPassword As String
        Public Mailfrom As String
        Public Mailto As String
        Public EnableSSL As Boolean
        Public Prio As Integer
        ''' <summary>"Mail bei Ausnahmefehler schicken"</summary>
        Public MailBeiFehler As Boolean
        ''' <summary>"Mehr als 10 Mails / Programmstart zulassen"</summary>
        Public MehrAls10Mails As Boolean
    End Structure

    ''' <summary>
    ''' Until this structure is filled, MailBeiFehler is False, so Fehlermail_Senden exits at once.
    ''' Its string fields start as Nothing, which VB's = "" comparison also treats as empty.
    ''' </summary>
    Public SMTPProtokollParameter As SMTPProtokollParameterStruct
    ''' <summary>Nach einem gescheiterten Versand gehen keine Fehlermails mehr hinaus, bis die Maileinstellungen geschlossen oder getestet werden.</summary>
    Public SMTPMailversand_Fehler_Gefunden As Boolean = False
    ''' <summary>
    ''' The counter covers this program run only and counts every send attempt, including failed
    ''' ones, because it is incremented before SendSMTPeMail is called.
    ''' </summary>
    Private Fehlermails_Gesendet As Integer = 0

    Private Sub Fehlermail_Senden(ByVal Text As String)
        With SMTPProtokollParameter
            ' All of these conditions must hold before a mail is sent: the option is on, no
            ' earlier send has failed, and both the server and the recipient are set.
            If Not .MailBeiFehler OrElse SMTPMailversand_Fehler_Gefunden OrElse .SMTPServer = "" OrElse .Mailto = "" Then Exit Sub
            ' Example: with MehrAls10Mails False, attempts 1 to 10 are sent and the 11th error of
            ' the run is only logged.
            If Fehlermails_Gesendet >= 10 AndAlso Not .MehrAls10Mails Then Exit Sub
            Fehlermails_Gesendet += 1
            Dim rc As String = SendSMTPeMail(.Mailto, .Mailfrom, "Fehler im " & CSProgrammName, Text, .SMTPServer, .Prio, Nothing, .AuthUser, .AuthPassword, .SMTPPort, "", .EnableSSL)
            ' The result is recognised by its text: SendSMTPeMail's failure string begins with
            ' "Fehler", and after upper-casing it matches "FEHLER". From then on this flag blocks
            ' all further error mails.
            If rc.ToUpper.StartsWith("FEHLER") Then SMTPMailversand_Fehler_Gefunden = True
        End With
    End Sub

    ''' <summary>
    ''' Schickt eine Mail über SMTP. Gibt "Mail wurde verschickt." zurück oder einen Text, der mit
    ''' "Fehler" beginnt. Prio: 1 = hoch, 5 = niedrig, sonst normal.
    ''' </summary>
    Public Function SendSMTPeMail(ByVal Empfaenger As String, ByVal Absender As String, ByVal Betreff As String, ByVal Text As String,
                                  ByVal SMTPServer As String, ByVal Prio As Integer, ByVal Anhaenge As List(Of String),
                                  ByVal AuthUser As String, ByVal AuthPassword As String, ByVal Port As Integer,
                                  ByVal CC As String, ByVal EnableSSL As Boolean) As String
        Try
            ' Any failure, including an invalid sender or recipient address, a missing attachment
            ' file or a server error, ends up in the Catch and is turned into the "Fehler" text
            ' instead of being thrown.
            Using Mail As New MailMessage(Absender, Empfaenger, Betreff, Text)
                If CC <> "" Then Mail.CC.Add(CC)
                ' Example: Prio 1 gives High, Prio 5 gives Low, and any other value, such as 0 or
                ' 3, gives Normal.
                Mail.Priority = If(Prio = 1, MailPriority.High, If(Prio = 5, MailPriority.Low, MailPriority.Normal))
                If Anhaenge IsNot Nothing Then
                    For Each Datei As String In Anhaenge
                        Mail.Attachments.Add(New Attachment(Datei))
                    Next
                End If
                Using Client As New SmtpClient(SMTPServer, Port)
                    Client.EnableSsl = EnableSSL
                    ' Credentials are set only when a user name is given; otherwise the client
                    ' sends without authentication.
                    If AuthUser <> "" Then Client.Credentials = New System.Net.NetworkCredential(AuthUser, AuthPassword)
                    Client.Send(Mail)
                End Using
            End Using
            ' Callers such as Fehlermail_Senden tell success from failure by these exact texts, so
            ' changing either the success or the failure wording changes their behaviour.
            Return "Mail wurde verschickt."
        Catch ex As Exception
            Return "Fehler beim Mailversand: " & ex.Message
        End Try
    End Function

    ' ---------------------------------------------------------------------------------------------
    ' Formulare, Meldungen, Ordner
    ' ---------------------------------------------------------------------------------------------
    Public Meldung As String = ""
    Public DGVUpload_LastID As Integer = 0
    Public DGVDownload_LastID As Integer = 0
    ''' <summary>Die zuletzt gesuchte Shopware OrderID.</summary>
    Public Shopware_OrderID_Suche As String = ""

    ''' <summary>Einstellungen für FrmCheckforUpdates.</summary>
    Public Class UpdatecheckParameter
        Public CheckforBeta As Boolean
        Public CheckforFull As Boolean
        Public CurrentFullVersion As Integer
        Public CurrentBETAVersion As Integer
        Public URL_PHP_FULL As String = ""
        Public URL_PHP_BETA As String = ""
        Public ChangeURLPath As String = ""
        Public Silent As Boolean
    End Class
    ''' <summary>
    ''' This single shared instance is where the update settings are kept for every user of
    ''' Updatecheck.
    ''' </summary>
    Public Updatecheck As New UpdatecheckParameter

    ''' <summary>Der Datenordner des Programms: ProgramData\&lt;Firma&gt;\&lt;CSProgrammName&gt;.</summary>
    Public ReadOnly Property CommonAppDataFolder As String
        Get
            ' If the assembly has no company attribute, FirstOrDefault returns Nothing and the
            ' segment becomes "". Path.Combine skips that empty segment, leaving
            ' ProgramData\CSProgrammName.
            Dim Firma As String = GetType(mdlAllgemein).Assembly.GetCustomAttributes(GetType(Reflection.AssemblyCompanyAttribute), False).
                Cast(Of Reflection.AssemblyCompanyAttribute).Select(Function(a) a.Company).FirstOrDefault()
            Return Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData), If(Firma, ""), CSProgrammName)
        End Get
    End Property

    Public Function IsIde() As Boolean
        ' This is true whenever any debugger is attached, not only inside the IDE.
        Return Debugger.IsAttached
    End Function

    Public Function FormIsLoaded(ByVal Formularname As String) As Boolean
        ' The match uses the form's Name property, not its class, and ignores case. A form that is
        ' open but hidden also counts here, unlike FormIsVisible.
        Return Application.OpenForms.Cast(Of Form).Any(Function(f) String.Equals(f.Name, Formularname, StringComparison.OrdinalIgnoreCase))
    End Function

    Public Function FormIsVisible(ByVal Formularname As String) As Boolean
        Return Application.OpenForms.Cast(Of Form).Any(Function(f) f.Visible AndAlso String.Equals(f.Name, Formularname, StringComparison.OrdinalIgnoreCase))
    End Function

    Public Function GetProgrammversion(Optional ByVal MitBezeichnung As Boolean = True) As String
        Return If(MitBezeichnung, "Programmversion: ", "") & Application.ProductVersion
    End Function

    ''' <summary>
    ''' Process.Start hands the path or URL to the shell, which opens a folder in Explorer, a file
    ''' with its associated program and a URL in the browser. Failures are only logged, not shown to
    ''' the user.
    ''' </summary>
    Private Sub Ordner_oder_Datei_Oeffnen(ByVal Name As String)
        Try
            Process.Start(Name)
        Catch ex As Exception
            Protokoll.WriteErrorEntry(Name & " kann nicht geöffnet werden: " & ex.Message)
        End Try
    End Sub

    Public Sub PDFdatei_Aufrufen(ByVal Dateiname As String)
        ' A missing file is reported twice: the message goes to the log and into a message box. It
        ' is also left in the shared Meldung field.
        If Not File.Exists(Dateiname) Then
            Meldung = "Kann die Datei: " & Dateiname & " nicht finden."
            Protokoll.WriteErrorEntry(Meldung)
            MessageBox.Show(Meldung)
            Exit Sub
        End If
        Ordner_oder_Datei_Oeffnen(Dateiname)
    End Sub

    Public Sub Webshopadresse_im_Browser_Öffnen(ByVal Adresse As String)
        If Adresse.Trim = "" Then Exit Sub
        If Not Adresse.Contains("://") Then Adresse = "https://" & Adresse.Trim
        Ordner_oder_Datei_Oeffnen(Adresse)
    End Sub

    ''' <summary>Löscht im Ordner die Dateien mit der Endung, die älter als die angegebene Anzahl Tage sind.</summary>
    Public Sub DeleteFilesAfterXDays(ByVal Ordner As String, ByVal Tage As Integer, ByVal Endung As String)
        If Not Directory.Exists(Ordner) Then Exit Sub
        For Each Datei As String In Directory.GetFiles(Ordner)
            ' The extension is compared without its dot and without regard to case, so Endung
            ' "txt" matches "a.TXT". With Tage = 0, every matching file last written before now is
            ' deleted.
            If Path.GetExtension(Datei).TrimStart("."c).ToUpper = Endung.ToUpper AndAlso File.GetLastWriteTime(Datei) < Now.AddDays(-Tage) Then
                Try
                    File.Delete(Datei)
                Catch ex As Exception
                    ' A file that cannot be deleted is logged and skipped, and the loop goes on
                    ' with the next file.
                    Protokoll.WriteErrorEntry("DeleteFilesAfterXDays: " & Datei & ": " & ex.Message)
                End Try
            End If
        Next
    End Sub

    ''' <summary>Das Dezimaltrennzeichen der Ländereinstellung wird protokolliert.</summary>
    Public Sub Dezimaltrennerzeichen_Pruefen()
        Protokoll.WriteEntry("Dezimaltrennzeichen: '" & Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator & "'", 10)
    End Sub

    ''' <summary>Liest die Versionsnummer hinter der Adresse und meldet True, wenn sie höher als die eigene ist.</summary>
    Public Function CheckForUpdate(ByVal URL As String, ByVal EigeneVersion As Integer) As Boolean
        Try
            Using Client As New System.Net.WebClient
                Dim Antwort As String = Client.DownloadString(URL)
                ' Val reads only the leading number of the response, so "6582\n" gives 6582 and a
                ' non-numeric response gives 0, which is not greater than a normal own version.
                Return CInt(Val(Antwort.Trim)) > EigeneVersion
            End Using
        Catch ex As Exception
            ' Network errors are logged only at detail level 10, so with the default setting a
            ' failed check passes silently and reports no update.
            Protokoll.WriteEntry("CheckForUpdate: " & ex.Message, 10)
            Return False
        End Try
    End Function

    Public Function DublettenPruefung() As Integer
        Return FBGetRecordcount("CUSTOMER_DUBLETTE", "", Nothing)
    End Function

    ''' <summary>Die SSH-Tunnel-Einstellungen aus APPPARAMETER; der lokale Port ist der MySQL Port.</summary>
    Friend Function GetSSHTunneldaten() As Chilkat_SSHTunnel_Struktur
        Dim Daten As New Chilkat_SSHTunnel_Struktur
        ' Each parameter is read as a string; Nothing or DBNull becomes "" and surrounding spaces
        ' are trimmed before use.
        Dim Lesen = Function(Name As String) StringNOTDBNull(FBGetProgrammParameter(Name, FBProgramParameterType.STRING, "APPPARAMETER", Nothing), "").Trim
        Daten.SSHTunnelHost = Lesen("SSHTUNNELHOST")
        Daten.SSHTunnelUsername = Lesen("SSHTUNNELUSERNAME")
        Daten.SSHTunnelPassword = Lesen("SSHTUNNELPASSWORD")
        Daten.SSHTunnelListenIP = Lesen("SSHTUNNELLISTENIP")
        ' A missing or non-numeric port gives 0, because Val("") is 0.
        Daten.SSHTunnelPort = CInt(Val(Lesen("SSHTUNNELPORT")))
        Daten.SSHTunnelRemotePort = CInt(Val(Lesen("SSHTUNNELREMOTEPORT")))
        ' The local end of the tunnel reuses the MYSQLPORT parameter, so the tunnel listens on the
        ' port the database connection uses.
        Daten.SSHTunnelLocalPort = CInt(Val(Lesen("MYSQLPORT")))
        Return Daten
    End Function

    ' ---------------------------------------------------------------------------------------------
    ' DBNull und Nothing umwandeln: ein fehlender oder nicht umwandelbarer Wert gibt den Ersatzwert.
    ' ---------------------------------------------------------------------------------------------
    Public Function StringNOTDBNull(ByVal Wert As Object, Optional ByVal Ersatz As String = "") As String
        ' Unlike the other converters, this one neither trims nor catches exceptions. A
        ' whitespace-only value is returned unchanged rather than replaced by Ersatz.
        If Wert Is Nothing OrElse IsDBNull(Wert) Then Return Ersatz
        Return Wert.ToString
    End Function

    Public Function IntegerNotDBNull(ByVal Wert As Object, ByVal Ersatz As Integer) As Integer
        Try
            ' Whitespace-only text counts as missing. Any value that CInt cannot convert lands in
            ' the Catch and also yields Ersatz.
            If Wert Is Nothing OrElse IsDBNull(Wert) OrElse Wert.ToString.Trim = "" Then Return Ersatz
            ' CInt rounds a fractional value to the nearest even number at .5, so a Double 2.5
            ' gives 2 and 3.5 gives 4. A value beyond the Integer range overflows and returns
            ' Ersatz.
            Return CInt(Wert)
        Catch ex As Exception
            Return Ersatz
        End Try
    End Function

    Public Function LongNotDBNull(ByVal Wert As Object, ByVal Ersatz As Long) As Long
        Try
            If Wert Is Nothing OrElse IsDBNull(Wert) OrElse Wert.ToString.Trim = "" Then Return Ersatz
            ' As with the Integer version, a fractional value is rounded by CLng, and an
            ' unconvertible value falls back to Ersatz.
            Return CLng(Wert)
        Catch ex As Exception
            Return Ersatz
        End Try
    End Function

    Public Function DoubleNOTDBNull(ByVal Wert As Object, ByVal Ersatz As Double) As Double
        Try
            If Wert Is Nothing OrElse IsDBNull(Wert) OrElse Wert.ToString.Trim = "" Then Return Ersatz
            Return CDbl(Wert)
        Catch ex As Exception
            Return Ersatz
        End Try
    End Function

    Public Function BooleanNotDBnull(ByVal Wert As Object, ByVal Ersatz As Boolean) As Boolean
        Try
            If Wert Is Nothing OrElse IsDBNull(Wert) OrElse Wert.ToString.Trim = "" Then Return Ersatz
            ' CBool accepts Boolean values, numbers (0 is False, anything else is True) and the
            ' texts "True" and "False". Any other text throws and yields Ersatz.
            Return CBool(Wert)
        Catch ex As Exception
            Return Ersatz
        End Try
    End Function

    Public Function DateNOTDBNull(ByVal Wert As Object, ByVal Ersatz As Date) As Date
        Try
            If Wert Is Nothing OrElse IsDBNull(Wert) OrElse Wert.ToString.Trim = "" Then Return Ersatz
            ' CDate parses text using the current culture's date format, so the same string may
            ' convert differently on machines with other regional settings.
            Return CDate(Wert)
        Catch ex As Exception
            Return Ersatz
        End Try
    End Function

    ' ---------------------------------------------------------------------------------------------
    ' URL
    ' ---------------------------------------------------------------------------------------------
    Private Function URLZerlegen(ByVal URL As String) As Uri
        URL = URL.Trim
        ' A scheme is added so that Uri can parse a bare host. New Uri throws on input it cannot
        ' parse, and the two Extract functions turn that into "".
        If Not URL.Contains("://") Then URL = "https://" & URL
        Return New Uri(URL)
    End Function

    ''' <summary>Der Rechnername der Adresse: "https://shop.example/public/" gibt "shop.example".</summary>
    Public Function ExtractDomainfromURL(ByVal URL As String) As String
        Try
            Return URLZerlegen(URL).Host
        Catch ex As Exception
            Return ""
        End Try
    End Function

    ''' <summary>
    ''' Der Pfad hinter dem Rechnernamen ohne Schrägstrich am Ende, vor den die API-Pfade gesetzt
    ''' werden: "https://shop.example/public/" gibt "/public", "https://shop.example" gibt "".
    ''' </summary>
    Public Function ExtractAbsolutePathfromURL(ByVal URL As String) As String
        Try
            Return URLZerlegen(URL).AbsolutePath.TrimEnd("/"c)
        Catch ex As Exception
            Return ""
        End Try
    End Function

    Public Function UrlEncodeUpperCase(ByVal Text As String) As String
        Dim Kodiert As String = System.Web.HttpUtility.UrlEncode(Text)
        ' HttpUtility.UrlEncode writes lowercase hex escapes; this regex upper-cases only those,
        ' so "a/b" becomes "a%2fb" and then "a%2Fb". Spaces remain "+".
        Return System.Text.RegularExpressions.Regex.Replace(Kodiert, "%[0-9a-f]{2}", Function(m) m.Value.ToUpper)
    End Function

    ' ---------------------------------------------------------------------------------------------
    ' Text
    ' ---------------------------------------------------------------------------------------------
    Public Function ReplaceStr(ByVal Text As String, ByVal Suchtext As String, ByVal Ersatz As String) As String
        ' Nothing becomes "" instead of causing an exception, so callers can pass database values
        ' directly.
        If Text Is Nothing Then Return ""
        Return Text.Replace(Suchtext, Ersatz)
    End Function

    ''' <summary>Lässt nur die Ziffern stehen: "6.5.8.2" gibt 6582.</summary>
    Public Function StripAlpha(ByVal Text As String) As Integer
        Dim Ziffern As String = New String(Text.Where(Function(c) Char.IsDigit(c)).ToArray)
        ' At most the first nine digits are kept, so the Integer conversion cannot overflow:
        ' "v1.2.3.4.5.6.7.8.9.0" gives 123456789. Text without any digits gives 0.
        Return If(Ziffern = "", 0, CInt(Strings.Left(Ziffern, 9)))
    End Function

    Public Function StripHTML(ByVal Text As String) As String
        ' Every span from "<" to the next ">" is removed, while HTML entities such as "&amp;" are
        ' left as they are.
        Return System.Text.RegularExpressions.Regex.Replace(Text, "<[^>]*>", "")
    End Function

    Public Function CountChars(ByVal Text As String, ByVal Zeichen As Char) As Integer
        Return Text.Count(Function(c) c = Zeichen)
    End Function

    ''' <summary>Dreht die Reihenfolge der Pfadteile um und setzt das neue Trennzeichen: "c|b|a" gibt "a/b/c".</summary>
    Public Function StringPathDrehen(ByVal Pfad As String, ByVal Trenner As Char, ByVal NeuerTrenner As Char) As String
        Return String.Join(NeuerTrenner, Pfad.Split(Trenner).Reverse())
    End Function

    Public Function CleanFilename(ByVal Dateiname As String, ByVal Ersatz As String) As String
        ' GetInvalidFileNameChars already contains most of the added characters; repeating them
        ' does no harm. Example with Ersatz "_": "a:b?c" becomes "a_b_c".
        For Each c As Char In Path.GetInvalidFileNameChars().Concat({"\"c, "/"c, ":"c, "*"c, "?"c, """"c, "<"c, ">"c, "|"c})
            Dateiname = Dateiname.Replace(c, Ersatz)
        Next
        Return Dateiname
    End Function

    Private ReadOnly Zufall As New Random

    ''' <summary>Eine Zeichenkette aus Länge zufälligen Ziffern und Kleinbuchstaben (oder aus den erlaubten Zeichen).</summary>
    Public Function RandomNumberGenerator(ByVal Laenge As Integer, ByVal Zeichen As String, ByVal Startwert As Integer) As String
        ' An empty Zeichen selects the 36 digits and lowercase letters.
        If Zeichen = "" Then Zeichen = "0123456789abcdefghijklmnopqrstuvwxyz"
        Dim sb As New StringBuilder
        SyncLock Zufall
            For i As Integer = 1 To Laenge
                ' Random.Next returns an index from Startwert up to Zeichen.Length - 1. With the
                ' default set, Startwert 0 allows all 36 characters and Startwert 10 allows
                ' letters only. The shared Random is locked because Random is not thread-safe.
                sb.Append(Zeichen(Zufall.Next(Startwert, Zeichen.Length)))
            Next
        End SyncLock
        Return sb.ToString
    End Function

    ''' <summary>"a:1@b:2" mit Trenner ":" und Eintragstrenner "@" gibt {a=1, b=2}.</summary>
    Public Function String2Hash(ByVal Text As String, ByVal Trenner As Char, ByVal Eintragstrenner As Char, ByVal SchluesselGross As Boolean) As Hashtable
        Dim Hash As New Hashtable
        For Each Eintrag As String In Text.Split({Eintragstrenner}, StringSplitOptions.RemoveEmptyEntries)
            ' Only the first separator splits an entry, so "a:1:2" gives key a with value "1:2".
            ' An entry without any separator is skipped.
            Dim Pos As Integer = Eintrag.IndexOf(Trenner)
            If Pos < 0 Then Continue For
            Dim Schluessel As String = Eintrag.Substring(0, Pos)
            If SchluesselGross Then Schluessel = Schluessel.ToUpper
            ' A repeated key overwrites the earlier value. Because Hashtable keys are
            ' case-sensitive, SchluesselGross is what makes "A" and "a" one key.
            Hash(Schluessel) = Eintrag.Substring(Pos + 1)
        Next
        Return Hash
    End Function

    Public Function String2HashsetOfInteger(ByVal Text As String) As HashSet(Of Integer)
        Dim Liste As New HashSet(Of Integer)
        For Each Teil As String In Text.Split({","c, ";"c}, StringSplitOptions.RemoveEmptyEntries)
            Dim Zahl As Integer
            ' Parts that are not integers are dropped, and the set removes duplicates: "1, 2;x;2"
            ' gives {1, 2}.
            If Integer.TryParse(Teil.Trim, Zahl) Then Liste.Add(Zahl)
        Next
        Return Liste
    End Function

    Public Function String2HashsetOfString(ByVal Text As String, ByVal Trenner As String) As HashSet(Of String)
        ' Empty entries are removed before trimming, so a part that is only spaces becomes an
        ' empty string in the set, and " a , a" with "," gives just {"a"}.
        Return New HashSet(Of String)(Text.Split({Trenner}, StringSplitOptions.RemoveEmptyEntries).Select(Function(s) s.Trim))
    End Function

    Public Function ConvertStringArray2ListOfString(ByVal Feld() As String, ByVal Trimmen As Boolean) As List(Of String)
        Dim Liste As New List(Of String)
        ' Nothing gives an empty list instead of an exception.
        If Feld Is Nothing Then Return Liste
        For Each s As String In Feld
            Liste.Add(If(Trimmen, s.Trim, s))
        Next
        Return Liste
    End Function

    ''' <summary>
    ''' Wandelt einen RTF-Text in HTML: Absätze werden zu &lt;br /&gt;. MitSchriftart "TRUE" setzt
    ''' Schriftart und -größe des Textes als Stil. Ein Text ohne RTF kommt unverändert zurück.
    ''' </summary>
    Public Function ConvertRTF2HTML(ByVal RTFText As String, ByVal MitSchriftart As String) As String
        ' Text is recognised as RTF only by its leading "{\rtf"; everything else, including
        ' Nothing, is returned as is.
        If RTFText Is Nothing OrElse Not RTFText.TrimStart.StartsWith("{\rtf") Then Return RTFText
        Using rtb As New RichTextBox
            rtb.Rtf = RTFText
            ' Loading the text into a RichTextBox drops all formatting except line breaks. Each
            ' line is HTML-encoded before the lines are joined, so "<" in the text becomes "&lt;".
            Dim HTML As String = String.Join("<br />", rtb.Lines.Select(Function(z) System.Net.WebUtility.HtmlEncode(z)))
            If MitSchriftart.ToUpper = "TRUE" Then
                ' The style takes the font of the RichTextBox control's Font property. The size is
                ' written with the invariant culture, so it reads "10.5pt" and not "10,5pt".
                HTML = "<span style=""font-family:" & rtb.Font.FontFamily.Name & ";font-size:" & rtb.Font.SizeInPoints.ToString(Globalization.CultureInfo.InvariantCulture) & "pt"">" & HTML & "</span>"
            End If
            Return HTML
        End Using
    End Function

    ' ---------------------------------------------------------------------------------------------
    ' Zahlen und Zeiten
    ' ---------------------------------------------------------------------------------------------
    Public Function BytesToMegabytes(ByVal Bytes As Long) As Double
        ' Example: 1572864 bytes / 1024 / 1024 gives 1.5, rounded to two decimals.
        Return Math.Round(Bytes / 1024.0 / 1024.0, 2)
    End Function

    Public Function BytesToKilobytes(ByVal Bytes As Long) As Double
        Return Math.Round(Bytes / 1024.0, 2)
    End Function

    ''' <summary>Millisekunden von Zeitpunkt2 bis Zeitpunkt1.</summary>
    Public Function ZeitdifferenzZweiUhrzeiten(ByVal Zeitpunkt1 As Date, ByVal Zeitpunkt2 As Date) As Long
        ' The result is positive when Zeitpunkt1 is the later of the two times.
        Return CLng((Zeitpunkt1 - Zeitpunkt2).TotalMilliseconds)
    End Function

    ''' <summary>Die voraussichtliche Restzeit als "hh:mm:ss" aus der bisherigen Dauer je Datensatz.</summary>
    Public Function Restzeitberechnung(ByVal Startzeit As Date, ByVal Gesamtanzahl As Integer, ByVal Erledigt As Integer) As String
        If Erledigt <= 0 Then Return "--:--:--"
        ' Average time per finished record multiplied by the records left. Example: 10 of 40 done
        ' in 20 seconds gives 2 seconds times 30, which is 60 seconds. Max(0, …) keeps an
        ' overshoot of Erledigt past Gesamtanzahl at zero.
        Dim Rest As TimeSpan = TimeSpan.FromTicks(CLng((Now - Startzeit).Ticks / Erledigt * Math.Max(0, Gesamtanzahl - Erledigt)))
        ' Rebuilding the TimeSpan drops the fraction of a second, so the text reads "00:01:00".
        ' Beyond 24 hours, TimeSpan.ToString adds days in front, as in "1.02:00:00".
        Return New TimeSpan(Rest.Days, Rest.Hours, Rest.Minutes, Rest.Seconds).ToString
    End Function

    ''' <summary>Schreibt die Knoten des Baums als Textdatei, je Ebene um einen Tabulator eingerückt.</summary>
    Public Sub CS_ExportTreeViewToTextFile(ByVal Baum As TreeView, ByVal Dateiname As String)
        Dim sb As New StringBuilder
        ' The lambda calls itself through the variable, which is declared before it is assigned,
        ' and so walks the tree depth-first in display order.
        Dim Schreiben As Action(Of TreeNodeCollection) = Sub(Knoten As TreeNodeCollection)
                                                             For Each k As TreeNode In Knoten
                                                                 ' Level is 0 for root nodes, so they get no
                                                                 ' indentation and each deeper level gets one more
                                                                 ' tab.
                                                                 sb.AppendLine(New String(ControlChars.Tab, k.Level) & k.Text)
                                                                 Schreiben(k.Nodes)
                                                             Next
                                                         End Sub
        Schreiben(Baum.Nodes)
        File.WriteAllText(Dateiname, sb.ToString, Encoding.UTF8)
    End Sub

    ' ---------------------------------------------------------------------------------------------
    ' CSV-Export
    ' ---------------------------------------------------------------------------------------------
    Public Function ExportDataSet2CSV(ByVal Datenmenge As DataSet, ByVal Tabellenname As String, ByVal Trenner As String,
                                      ByVal Dateiname As String, ByVal MitUeberschrift As Boolean) As Boolean
        Try
            ' An unknown table name gives Nothing here. The first access then throws, and the
            ' Catch logs the error and returns False.
            Dim Tabelle As DataTable = Datenmenge.Tables(Tabellenname)
            Dim sb As New StringBuilder
            ' Every field is wrapped in quotes with inner quotes doubled, so He said "hi" is
            ' written as "He said ""hi""". DBNull is written as an empty quoted field.
            Dim Feld = Function(o As Object) """" & StringNOTDBNull(o, "").Replace("""", """""") & """"
            If MitUeberschrift Then sb.AppendLine(String.Join(Trenner, Tabelle.Columns.Cast(Of DataColumn).Select(Function(c) Feld(c.ColumnName))))
            For Each Zeile As DataRow In Tabelle.Rows
                sb.AppendLine(String.Join(Trenner, Zeile.ItemArray.Select(Feld)))
            Next
            File.WriteAllText(Dateiname, sb.ToString, Encoding.UTF8)
            Return True
        Catch ex As Exception
            Protokoll.WriteErrorEntry("ExportDataSet2CSV " & Tabellenname & ": " & ex.Message)
            Return False
        End Try
    End Function

    Public Sub ExportDataset2CSV_Dialog(ByVal Datenmenge As DataSet, ByVal Tabellenname As String)
        Using Dialog As New SaveFileDialog With {.Filter = "CSV|*.csv", .FileName = Tabellenname & ".csv"}
            If Dialog.ShowDialog <> DialogResult.OK Then Exit Sub
            ' The dialog export always uses a semicolon separator and a header row.
            If ExportDataSet2CSV(Datenmenge, Tabellenname, ";", Dialog.FileName, True) Then
                MessageBox.Show("Die Datei " & Dialog.FileName & " wurde erstellt.")
            Else
                MessageBox.Show("Die Datei " & Dialog.FileName & " konnte nicht erstellt werden (siehe Protokoll).")
            End If
        End Using
    End Sub

    ' ---------------------------------------------------------------------------------------------
    ' LightGrid (Spaltenlayout als Text: je Spalte eine Zeile "Text:x@@@Width:y@@@...")
    ' ---------------------------------------------------------------------------------------------
    Private ReadOnly LayoutEigenschaften() As String = {"Width", "BandVerticalIndex", "BandHorizontalIndex", "Expanded", "IsSorted", "LastSortState", "BandName", "Visible"}

    Public Function LightGrid_SaveColumnLayoutOrder(ByVal Grid As Object) As String
        Dim sb As New StringBuilder
        ' Grid and its columns are typed Object, so Columns, Text and the layout properties are
        ' resolved at run time.
        For Each Spalte As Object In Grid.Columns
            sb.Append("Text:" & CStr(Spalte.Text))
            For Each Eigenschaft As String In LayoutEigenschaften
                Try
                    ' Properties a column does not have, or cannot return, are skipped silently,
                    ' so a line lists only the properties that could be read.
                    sb.Append("@@@" & Eigenschaft & ":" & CStr(CallByName(Spalte, Eigenschaft, CallType.Get)))
                Catch ex As Exception
                End Try
            Next
            sb.Append(vbNewLine)
        Next
        Protokoll.WriteEntry("LightGrid Layout " & CStr(Grid.Name) & ":" & vbNewLine & sb.ToString, 10)
        Return sb.ToString
    End Function

    Public Sub LightGrid_LoadColumnLayoutOrder(ByVal Grid As Object, ByVal Layout As String)
        ' Splitting on both CRLF and LF reads layouts written with either line ending.
        For Each Zeile As String In Layout.Split({vbNewLine, vbLf}, StringSplitOptions.RemoveEmptyEntries)
            ' "@@@" is first mapped to a single character, because String2Hash splits on one
            ' character. Each value is split at its first colon, so a column text that contains
            ' ":" is kept whole.
            Dim Werte As Hashtable = String2Hash(Zeile.Replace("@@@", ChrW(1)), ":"c, ChrW(1), False)
            For Each Spalte As Object In Grid.Columns
                ' Columns are matched by their Text, so a column whose caption has changed since
                ' saving keeps its current settings.
                If CStr(Spalte.Text) <> CStr(Werte("Text")) Then Continue For
                For Each Eigenschaft As String In LayoutEigenschaften
                    If Not Werte.ContainsKey(Eigenschaft) Then Continue For
                    Try
                        ' The stored values are strings. Late binding converts them to each
                        ' property's type, and any value that cannot be set is skipped.
                        CallByName(Spalte, Eigenschaft, CallType.Let, Werte(Eigenschaft))
                    Catch ex As Exception
                    End Try
                Next
            Next
        Next
    End Sub

    ''' <summary>Färbt die Zeilen, in denen die beiden Spalten verschieden sind (hellgelb), die anderen weiß.</summary>
    Public Sub LightGrid_Unterschiede_einfaerben(ByVal Grid As Object, ByVal Spalte1 As Integer, ByVal Spalte2 As Integer, ByVal Neuzeichnen As Boolean)
        For Each Zeile As Object In Grid.Rows
            Try
                ' Both cells are compared as text, so DBNull and an empty string count as equal. A
                ' row that fails, for example because a column index is out of range, keeps its
                ' previous colour.
                Dim Verschieden As Boolean = StringNOTDBNull(Zeile.Cells(Spalte1).Value, "") <> StringNOTDBNull(Zeile.Cells(Spalte2).Value, "")
                Zeile.BackColor = If(Verschieden, Color.LightYellow, Color.White)
            Catch ex As Exception
            End Try
        Next
        If Neuzeichnen Then Grid.Invalidate()
    End Sub

    ''' <summary>
    ''' The current row is remembered per grid object between calls; a grid seen for the first time
    ''' starts at row 0.
    ''' </summary>
    Private ReadOnly LightGridAktuelleZeile As New Dictionary(Of Object, Integer)

    ''' <summary>Mausrad im LightGrid: die aktuelle Zeile wandert um eine Zeile; gibt ihren Index, -1 ohne Zeilen.</summary>
    Public Function PureLightGridMouseScroll(ByVal e As MouseEventArgs, ByVal Grid As Object) As Integer
        Dim Anzahl As Integer = CInt(Grid.Rows.Count)
        If Anzahl = 0 Then Return -1
        Dim Index As Integer = 0
        LightGridAktuelleZeile.TryGetValue(Grid, Index)
        ' Wheel up (positive Delta) moves one row up and wheel down moves one row down, whatever
        ' the size of Delta. Example: index 3 with Delta 120 gives 2, and the result is clamped to
        ' the range 0 to Anzahl - 1.
        Index = Math.Min(Anzahl - 1, Math.Max(0, Index - Math.Sign(e.Delta)))
        LightGridAktuelleZeile(Grid) = Index
        Return Index
    End Function

End Module
