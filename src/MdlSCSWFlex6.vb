' Keeps one shared MySQL connection usable, writes the configured access data to the log with
' passwords masked, and sets up the shared Chilkat FTP connection from program parameters. Before
' database work, callers run Mysql_CheckTableState. It admits one caller at a time through a lock
' and the MySQL_CheckTableState_InBearbeitung flag. It pings at most once every five seconds and,
' when the connection is missing, broken or unresponsive, rebuilds it through GetMySQLZugangsdaten
' and MySQLConnectToDatabase, with an SSH tunnel if configured. The shared state is
' MySQLVerbindung, Mysqlcsb, MySQLLastPingTime, ChilkatFTP and Meldung. Each is overwritten in
' place, so every caller sees the latest connection and message.
Imports System.ComponentModel
Imports System.Threading
Imports CryptSharp
Imports MySql.Data.MySqlClient

Partial Module MdlSCSWFlex6

    Public WithEvents BGWShopcache_Leeren As New BackgroundWorker


#Region "Attribute"
    ' Attribute welche standardmäßig für alle Artikel benötigt werden

    Public LL_Define_Fields_LastField As String

    Public HerstellerBereitsBearbeitetList As New Hashtable
    ''' <summary>
    ''' Starting at MinValue makes the first check always ping, because the time since then is far
    ''' above five seconds. A successful ping or a successful reconnect moves it forward.
    ''' </summary>
    Public MySQLLastPingTime As DateTime = DateTime.MinValue

    ''' <summary>
    ''' Guards only the wait-and-set of the busy flag. The rest of the check runs outside the lock,
    ''' and the flag alone keeps other callers out until it is reset at the end.
    ''' </summary>
    Private ReadOnly MySQLCheckTableStateLock As New Object

#End Region ' Attribute

#Region "Daten vorbereitende Funktionen"

    Public Sub Programm_Abbruch()


    End Sub

    ''' <summary>
    ''' Returns True when the shared connection can be used: either an open connection that answered
    ''' a ping now or within the last five seconds, or a new connection that MySQLConnectToDatabase
    ''' reported without a message. Returns False when reconnecting returned a message or threw.
    ''' </summary>
    Public Function Mysql_CheckTableState() As Boolean

        ' Waiting and setting inside one SyncLock makes the check-and-set atomic, so two threads
        ' cannot both see the flag as False and enter. The waiting thread holds the lock while it
        ' sleeps in 2 ms steps, so later callers queue at the lock itself.
        SyncLock MySQLCheckTableStateLock
            Do While MySQL_CheckTableState_InBearbeitung
                Thread.Sleep(2)
            Loop

            MySQL_CheckTableState_InBearbeitung = True
        End SyncLock

' Evaluation restarts here when the connection reports Closed between ping attempts or is still
' Connecting. The busy flag stays set across these jumps.
MySQLState:
        Dim Suchen As Boolean
        Dim Ret As Boolean
        If IsNothing(MySQLVerbindung) Then

            'MySQL DB Verbindung liegt nicht vor, den Suchvorgang einleiten
            Suchen = True

        Else

            'Test, ob die Verbindung noch offen ist
            Dim PingResult As Boolean
            If MySQLVerbindung.State = ConnectionState.Open Then

                ' Throttles pinging. If the last ping was 3 s ago, no ping is sent and the
                ' connection counts as alive. At 5 s or more, a real ping runs.
                If (DateTime.Now - MySQLLastPingTime).TotalSeconds < 5 Then
                    'Ping innerhalb 5 Sekunden nur einmal
                    PingResult = True

                Else

                    'Test, ob die Verbindung noch offen ist
                    Dim Versuche As Integer = 0
                    ' Sends up to five pings 10 ms apart, and a ping that throws counts as failed.
                    ' If State reads Closed between attempts, evaluation restarts and takes the
                    ' reconnect branch, because Closed is neither Open nor Connecting. If reading
                    ' State throws, the loop ends with PingResult False.
                    Do
                        Try
                            Versuche += 1
                            PingResult = MySQLVerbindung.Ping
                            If PingResult = True Then
                                MySQLLastPingTime = DateTime.Now
                            End If
                        Catch ex As Exception
                            PingResult = False
                        End Try
                        If PingResult = True Then
                            'Verbindung da
                            Exit Do
                        End If
                        If Versuche >= 5 Then
                            'Verbindung nach 5 Versuchen immer noch als geschlossen ausgewiesen
                            Exit Do
                        End If

                        Thread.Sleep(10)
                        Try
                            If MySQLVerbindung.State = ConnectionState.Closed Then
                                GoTo MySQLState
                            End If
                        Catch ex As Exception
                            Exit Do
                        End Try
                    Loop

                End If

                ' After five failed pings, or an early exit on a failed ping, the connection is
                ' rebuilt.
                Suchen = Not PingResult

            ElseIf MySQLVerbindung.State = ConnectionState.Connecting Then
                'Verbindungsaufbau beschäftigt
                'Keinen Weiteren Verbindungsaufbau einleiten
                Thread.Sleep(10)
                ' Polls every 10 ms for as long as the state stays Connecting, without starting a
                ' second connection attempt.
                GoTo MySQLState
            Else
                ' Any other state, such as Closed or Broken, leads to a reconnect.
                Suchen = True
            End If

        End If
        If Suchen Then

            'Programm-Einstellung, ob ein SSH Tunnel verwendet werden soll
            Dim SSHUse As Boolean = BooleanNotDBnull(FBHashGetProgrammParameter("SSHUse", FBProgramParameterType.BOOLEAN), False)

            ' Errors while closing and disposing the old connection are ignored. Finally always
            ' clears the reference, so the rebuild starts from Nothing.
            Try
                If Not IsNothing(MySQLVerbindung) Then
                    If MySQLVerbindung.State <> ConnectionState.Closed Then
                        MySQLVerbindung.Close()
                    End If

                    MySQLVerbindung.Dispose()
                End If
            Catch ex As Exception
            Finally
                MySQLVerbindung = Nothing
            End Try

            Try
                MySQLVerbindung = New MySqlConnection
                Mysqlcsb = New MySqlConnectionStringBuilder
                ' Mysqlcsb ends up as the builder returned by GetMySQLZugangsdaten(True). It is
                ' handed to MySQLConnectToDatabase together with the SSH setting.
                Mysqlcsb = GetMySQLZugangsdaten(True)
                Dim MeldungMySql As String = MySQLConnectToDatabase(Mysqlcsb, SSHUse)
                ' An empty or Nothing message means success. Any text is an error description,
                ' which is logged with a prefix. DoEvents then lets the UI process pending
                ' messages.
                If Not String.IsNullOrEmpty(MeldungMySql) Then
                    Ret = False
                    MeldungMySql = "Neues Verbinden hat nicht geklappt." & vbNewLine & MeldungMySql
                    Protokoll.WriteEntryProcedure(MeldungMySql, 999)
                    System.Windows.Forms.Application.DoEvents()
                Else
                    Ret = True
                    ' Counting the fresh connection as a ping means calls within the next five
                    ' seconds skip pinging.
                    MySQLLastPingTime = DateTime.Now
                    MeldungMySql = "Neues Verbinden zur MySQL Datenbank hat geklappt."
                    Protokoll.WriteEntryProcedure(MeldungMySql, 999)
                    System.Windows.Forms.Application.DoEvents()
                End If
            Catch ex As Exception
                ' An exception during the rebuild returns False without a log entry.
                Ret = False
            End Try
        Else
            Ret = True
        End If

        ' The flag is reset on every path that reaches here, which releases the next waiting
        ' caller.
        MySQL_CheckTableState_InBearbeitung = False
        Return Ret

    End Function

    ''' <summary>
    ''' Runs the same check with some differences. The busy flag is waited on in 10 ms steps and set
    ''' without a lock. It pings on every call, with no five-second throttle, and never updates
    ''' MySQLLastPingTime. The reconnect step sits outside any Try, so exceptions from
    ''' GetMySQLZugangsdaten or MySQLConnectToDatabase reach the caller.
    ''' </summary>
    Public Function Mysql_CheckTableState_Sicherung_20260815() As Boolean

        ' Declared before the label, so its value carries over between ping attempts and across
        ' jumps to the label.
        Dim Pingresult As Boolean

        Do While MySQL_CheckTableState_InBearbeitung
            Thread.Sleep(10)
        Loop

        MySQL_CheckTableState_InBearbeitung = True

MySQLState:

        Dim Suchen As Boolean
        Dim Ret As Boolean
        If IsNothing(MySQLVerbindung) Then

            'MySQL DB Verbindung liegt nicht vor, den Suchvorgang einleiten
            Suchen = True

        Else

            'Test, ob die Verbindung noch offen ist
            If MySQLVerbindung.State = ConnectionState.Open Then


                'Test, ob die Verbindung noch offen ist
                Dim Versuche As Integer = 0
                Do
                    Try
                        Versuche += 1
                        Pingresult = MySQLVerbindung.Ping
                    Catch ex As Exception
                    End Try
                    ' Retries while the ping fails and fewer than five attempts have run. A
                    ' success, or the fifth failure, ends the loop.
                    If Not Pingresult And Versuche < 5 Then
                        Thread.Sleep(10)
                        Try
                            If MySQLVerbindung.State = ConnectionState.Closed Then
                                GoTo MySQLState
                            End If
                        Catch ex As Exception
                            Exit Do
                        End Try
                    Else
                        Exit Do
                    End If
                Loop
                If Not Pingresult Then
                    'Verbindung ist abgebrochen, erneute Suche
                    Suchen = True
                Else
                    Suchen = False
                End If

            ElseIf MySQLVerbindung.State = ConnectionState.Connecting Then
                'Verbindungsaufbau beschäftigt
                'Keinen Weiteren Verbindungsaufbau einleiten
                Thread.Sleep(10)
                GoTo MySQLState
            Else
                Suchen = True
            End If

        End If
        If Suchen Then

            'Programm-Einstellung, ob ein SSH Tunnel verwendet werden soll
            Dim SSHUse As Boolean = BooleanNotDBnull(FBHashGetProgrammParameter("SSHUse", FBProgramParameterType.BOOLEAN), False)

            ' Close, Dispose and clearing the reference each have their own Try. A failure in one
            ' step does not skip the next.
            Try
                If Not IsNothing(MySQLVerbindung) Then
                    If MySQLVerbindung.State <> ConnectionState.Closed Then
                        MySQLVerbindung.Close()
                    End If
                End If
            Catch ex As Exception

            End Try

            Try
                If Not IsNothing(MySQLVerbindung) Then
                    MySQLVerbindung.Dispose()
                End If
            Catch ex As Exception

            End Try

            Try
                If Not IsNothing(MySQLVerbindung) Then
                    MySQLVerbindung = Nothing
                End If
            Catch ex As Exception

            End Try

            Try
                MySQLVerbindung = New MySqlConnection
            Catch ex As Exception

            End Try

            Mysqlcsb = New MySqlConnectionStringBuilder

            Mysqlcsb = GetMySQLZugangsdaten(True)
            Dim MeldungMySql As String = MySQLConnectToDatabase(Mysqlcsb, SSHUse)
            ' In Visual Basic, comparing a Nothing string with "" yields equal, so a Nothing
            ' message also counts as success here.
            If MeldungMySql <> "" Then
                Ret = False
                MeldungMySql = "Neues Verbinden hat nicht geklappt." & vbNewLine & MeldungMySql
                Call Protokoll.WriteEntryProcedure(MeldungMySql, 999)
                System.Windows.Forms.Application.DoEvents()
            Else
                Ret = True
                MeldungMySql = "Neues Verbinden zur MySQL Datenbank hat geklappt."
                Call Protokoll.WriteEntryProcedure(MeldungMySql, 999)
                System.Windows.Forms.Application.DoEvents()
            End If
        Else
            Ret = True
        End If

        MySQL_CheckTableState_InBearbeitung = False
        Return Ret

    End Function

    ''' <summary>
    ''' wird über Fehlermeldungsbutton getriggert
    ''' </summary>
    ''' <param name="Auswahl">leer für alles, MYSQL SSH oder API</param>
    Public Sub WriteZugangsdaten2Protokoll(Optional ByVal Auswahl As String = "")

        ' Info collects every selected block into one multi-line text that is logged as a single
        ' entry.
        Dim Info As String = ""

        ' Auswahl "MYSQL", "SSH" or "API" selects one block, and "" selects all three. Any other
        ' value leaves Info empty, and that empty entry is still written. Passwords are written as
        ' ******** when set, never in plain text.
        If Auswahl = "MYSQL" Or Auswahl = "" Then
            If Info <> "" Then
                Info = Info & vbNewLine
            End If

            Info = Info & "MYSQLDATABASE:" & StringNOTDBNull(FBGetProgrammParameter("MYSQLDATABASE", FBProgramParameterType.STRING, "APPPARAMETER", Nothing), "") & vbNewLine
            Info = Info & "MYSQLSERVERIP:" & StringNOTDBNull(FBGetProgrammParameter("MYSQLSERVERIP", FBProgramParameterType.STRING, "APPPARAMETER", Nothing), "") & vbNewLine
            Info = Info & "MYSQLUSERID:" & StringNOTDBNull(FBGetProgrammParameter("MYSQLUSERID", FBProgramParameterType.STRING, "APPPARAMETER", Nothing), "") & vbNewLine
            Info = Info & "MYSQLPASSWORD:" & If(StringNOTDBNull(FBGetProgrammParameter("MYSQLPASSWORD", FBProgramParameterType.STRING, "APPPARAMETER", Nothing), "") = "", "", "********") & vbNewLine
            Info = Info & "MYSQLPORT:" & StringNOTDBNull(FBGetProgrammParameter("MYSQLPORT", FBProgramParameterType.STRING, "APPPARAMETER", Nothing), "") & vbNewLine
            Info = Info & "SHOPADRESSE:" & StringNOTDBNull(FBGetProgrammParameter("SHOPADRESSE", FBProgramParameterType.STRING, "APPPARAMETER", Nothing), "")
        End If

        If Auswahl = "SSH" Or Auswahl = "" Then
            ' Adds a line break between blocks only when an earlier block has already written
            ' text.
            If Info <> "" Then
                Info = Info & vbNewLine
            End If
            ' When SSH is off, a single line says so. Otherwise the tunnel host, user, masked
            ' password and ports are listed.
            If CBool(FBGetProgrammParameter("SSHUse", FBProgramParameterType.BOOLEAN, "APPPARAMETER", Nothing)) = False Then
                Info = Info & "Der MySQL Zugriff erfolgt NICHT über einen SSH Tunnel" & vbNewLine

            Else
                Info = Info & "SSHTunnelHost:" & FBGetProgrammParameter("SSHTunnelHost", FBProgramParameterType.STRING, "APPPARAMETER", Nothing).ToString & vbNewLine
                Info = Info & "SSHTunnelUserName:" & FBGetProgrammParameter("SSHTunnelUserName", FBProgramParameterType.STRING, "APPPARAMETER", Nothing).ToString & vbNewLine
                Info = Info & "SSHTunnelPassword:" & If(FBGetProgrammParameter("SSHTunnelPassword", FBProgramParameterType.STRING, "APPPARAMETER", Nothing).ToString = "", "", "********") & vbNewLine
                ' CInt converts the stored string ports, so a non-numeric value throws
                ' InvalidCastException and no entry is written.
                Info = Info & "SSHTunnelPort:" & CInt(FBGetProgrammParameter("SSHTunnelPort", FBProgramParameterType.STRING, "APPPARAMETER", Nothing)).ToString & vbNewLine
                Info = Info & "SSHTunnelRemotePort:" & CInt(FBGetProgrammParameter("SSHTunnelRemotePort", FBProgramParameterType.STRING, "APPPARAMETER", Nothing)).ToString & vbNewLine
                Info = Info & "SSHTunnelListenIP:" & FBGetProgrammParameter("SSHTunnelListenIP", FBProgramParameterType.STRING, "APPPARAMETER", Nothing).ToString & vbNewLine
                ' The local tunnel port line shows the MYSQLPORT parameter value.
                Info = Info & "SSHTunnelLocalPort:" & CInt(FBGetProgrammParameter("MYSQLPORT", FBProgramParameterType.STRING, "APPPARAMETER", Nothing)).ToString
            End If
            ' When only SSH is selected, the shop address is appended so the entry still names the
            ' shop. In the all-blocks case, the MYSQL block already contains it.
            If Auswahl <> "" Then
                Info = Info & vbNewLine & "SHOPADRESSE:" & StringNOTDBNull(FBGetProgrammParameter("SHOPADRESSE", FBProgramParameterType.STRING, "APPPARAMETER", Nothing), "")
            End If
        End If

        If Auswahl = "API" Or Auswahl = "" Then
            If Info <> "" Then
                Info = Info & vbNewLine
            End If

            Info = Info & "API Username:" & FBGetProgrammParameter("APIUsername", FBProgramParameterType.STRING, "APPPARAMETER", Nothing).ToString & vbNewLine
            Info = Info & "API Password:" & If(FBGetProgrammParameter("APIPassword", FBProgramParameterType.STRING, "APPPARAMETER", Nothing).ToString = "", "", "********") & vbNewLine

            ' htaccess lines appear only when the trimmed value is not empty. The password line
            ' writes ******** in place of the value.
            Dim htaccess As String = StringNOTDBNull(FBGetProgrammParameter("HTAccessUsername", FBProgramParameterType.STRING, "APPPARAMETER", Nothing), "").ToString.Trim
            If htaccess <> "" Then
                Info = Info & vbNewLine & "htaccessUser:" & htaccess
            End If

            htaccess = StringNOTDBNull(FBGetProgrammParameter("HTAccessPassword", FBProgramParameterType.STRING, "APPPARAMETER", Nothing), "").ToString.Trim
            If htaccess <> "" Then
                Info = Info & vbNewLine & "htaccessPassword:********"
            End If
        End If

        Call Protokoll.WriteEntry(Info, 999)

    End Sub

#Region "ChilkatFTP kapseln"

    ''' <summary>
    ''' öffnen, falls noch nicht offen, ggf. schließen und öffnen
    ''' </summary>
    ''' <param name="ResetVerbindung"></param>
    ''' <returns></returns>
    Public Function ChilkatFtp_Verbindung_Aufbauen(Optional ResetVerbindung As Boolean = False) As String
        'zentral für  alle die Ftp Verbindung aufbauen für Artikel, Kategorie, Variationen, Bilder und Sonderpreise verwendet wird

        FTPStatusAnzeigen = CBool(FBGetProgrammParameter("FTPSHOWSTATUS", FBProgramParameterType.BOOLEAN, "APPPARAMETER", Nothing))

        ' @ Die Verbindung auf- bzw. abbauen
        If ResetVerbindung Then
            ' On reset, the existing client is disconnected, disposed and cleared, so a new one is
            ' created below. Errors are swallowed.
            Try
                If Not IsNothing(ChilkatFTP) Then
                    ChilkatFTP.Disconnect()
                    ChilkatFTP.Dispose()
                    ChilkatFTP = Nothing
                End If

            Catch ex As Exception
            End Try
        End If

        ' A client is created only when none exists. Without a reset, the existing object is
        ' reconfigured and connected again.
        If IsNothing(ChilkatFTP) Then
            ChilkatFTP_Unlock_and_initialize()
        End If

        ' Host, user, password and port are read from program parameters on every call, so changed
        ' settings apply at the next connect.
        ChilkatFTP.Hostname = FBGetProgrammParameter("FTPHOSTNAME", FBProgramParameterType.STRING, "APPPARAMETER", Nothing)
        ChilkatFTP.Username = FBGetProgrammParameter("FTPUSERID", FBProgramParameterType.STRING, "APPPARAMETER", Nothing)
        ChilkatFTP.Password = FBGetProgrammParameter("FTPPASSWORD", FBProgramParameterType.PASSWORD, "APPPARAMETER", Nothing)
        ChilkatFTP.Port = FBGetProgrammParameter("FTPPORT", FBProgramParameterType.STRING, "APPPARAMETER", Nothing)
        ' Sets the idle timeout to 30000 ms, which is 30 seconds.
        ChilkatFTP.IdleTimeoutMs = 30000

        If CBool(FBGetProgrammParameter("FTPPASSIV", FBProgramParameterType.BOOLEAN, "APPPARAMETER", Nothing)) Then
            ChilkatFTP.Passive = True
        Else
            ChilkatFTP.Passive = False
        End If
        ' The FTPSSL value is compared in lower case. "Implizit" selects implicit SSL, "AUTH SSL"
        ' selects explicit AuthTls, and any other value selects plain FTP.
        Select Case CStr(FBGetProgrammParameter("FTPSSL", FBProgramParameterType.STRING, "APPPARAMETER", Nothing)).ToLower
            Case "implizit"
                ChilkatFTP.Ssl = True
                ChilkatFTP.AuthTls = False
            Case "auth ssl"
                ChilkatFTP.Ssl = False
                ChilkatFTP.AuthTls = True
            Case Else
                ChilkatFTP.Ssl = False
                ChilkatFTP.AuthTls = False
        End Select

        ' A False from Connect is turned into a readable message based on ConnectFailReason.
        If ChilkatFTP.Connect = False Then
            Dim Fehler As Integer = ChilkatFTP.ConnectFailReason

            'ConnectFailReasion
            '1	Empty hostname		
            '2	DNS lookup failed		
            '3	DNS lookup timed out		
            '4	Aborted by application		
            '5	Internal failure		
            '6	Connect Timed Out		
            '7	Connect Rejected (or failed for some other reason)	 	
            '100	Internal schannel error		
            '101	Failed to create credentials		
            '102	Failed to send initial message to proxy		
            '103	Handshake failed		
            '104	Failed to obtain remote certificate		
            '300	Internal: 300 = asynch op in progress		
            '301	Login failure	 	

            Meldung = "Fehler beim Herstellen der FTP Verbindung: "

            ' Codes not listed here add no text. The message is then only the prefix followed by "
            ' (-> Protokoll)".
            Select Case Fehler
                Case 1
                    Meldung = Meldung & "empty hostname (kein Hostname angegeben)"
                Case 2
                    Meldung = Meldung & "DNS lookup failes (kann Hostname nicht ermitteln)"
                Case 3
                    Meldung = Meldung & "DNS timeout (Zeitüberschreitung beim DNS)"
                Case 4
                    Meldung = Meldung & "Aborted by application. (Abbruch)"
                Case 5
                    Meldung = Meldung & "Internal failure (interner Fehler)"
                Case 6
                    Meldung = Meldung & "Connect Timed Out (Zeitüberschreitung)"
                Case 7
                    Meldung = Meldung & "Connect Rejected (or failed for some other reason) - Verbindung abgelehnt Port prüfen!"
                Case 100
                    Meldung = Meldung & "Internal schannel error (internet SSL Fehler)"
                Case 101
                    Meldung = Meldung & "Failed to create credentials (Zugangsdaten beim SSL Zugang falsch)"
                Case 102
                    Meldung = Meldung & "Failed to send initial message to proxy. (Proxy Fehler)"
                Case 103
                    Meldung = Meldung & "Handshake failed. (Aushandlung fehlgeschlagen)"
                Case 104
                    Meldung = Meldung & "Failed to obtain remote certificate. (Konnte Zertifikat nicht erhalten)"
                Case 300
                    Meldung = Meldung & "asynch op in progress - Da läuft schon ein Vorgang..."
                Case 301
                    Meldung = Meldung & "Login failure (allgemeiner Login-Fehler)"
            End Select
            Meldung = Meldung & " (-> Protokoll)"
            ' The caller receives only the short message, for example code 7 ending in "Verbindung
            ' abgelehnt Port prüfen! (-> Protokoll)". The log entry also gets
            ' ChilkatFTP.LastErrorText appended.
            ChilkatFtp_Verbindung_Aufbauen = Meldung
            Meldung = Meldung & vbNewLine
            Meldung = Meldung & ChilkatFTP.LastErrorText
            Protokoll.WriteErrorEntry(Meldung)
        Else
            ' An empty return string tells callers that the connection succeeded.
            ChilkatFtp_Verbindung_Aufbauen = ""

        End If

    End Function


#End Region ' Chilkat FTP kapseln


#End Region

End Module
