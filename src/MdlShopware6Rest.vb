' Connects this program to a Shopware 6 shop through one shared ChilkatRest connection and, for
' some tasks, through the shop's MySQL database. Shopware6_APIGetAccessToken connects, logs in and
' sets the Bearer header. The other REST callers call it before each attempt, then send their
' request while holding the REST_EXECUTE flag, and retry up to three times when
' ChilkatRest_CheckLastErrors reports a problem. Shopware6_GetSWVersion sets SWVersioninteger and
' SWApiVersion, which later calls use to build URLs and the login body, so it should run before
' them. The rest of the module cleans image names, maps prefixed field names to JSON members,
' writes timestamps by SQL, loads lookup lists, finds the UTC offset and reads API error bodies.
Imports Shopware6

Imports Chilkat
Imports System.Text.RegularExpressions
Imports ShopConnectFlex6.modXML
Imports ShopConnectFlex6.mdlFBDatenbank
Imports MySql.Data.MySqlClient
Imports ShopConnectFlex6.MdlShopware6Rest
Module MdlShopware6Rest
    ''' <summary>
    ''' Filled only by Shopware6_LoadMediaFolderIds. Each key is a lower-cased media_default_folder
    ''' entity name and each value is the hex id of its media folder.
    ''' </summary>
    Public MediaFolderIDsHash As New Hashtable
    ''' <summary>
    ''' Lower-cased names of every custom field of type 'int'.
    ''' CustomFields_Get_Alle_Integer_Felder_Einlesen clears and refills it on each call.
    ''' </summary>
    Public CustomFields_Alle_Integer_Felder As New List(Of String)
    ''' <summary>
    ''' Lower-cased names of every custom field of type 'bool'.
    ''' CustomFields_Get_Alle_Boolean_Felder_Einlesen clears and refills it on each call.
    ''' </summary>
    Public CustomFields_Alle_Boolean_Felder As New List(Of String)
    ''' <summary>
    ''' True while a request runs on the shared ChilkatRest object. Callers set it inside SyncLock
    ''' REST_EXECUTE_Lock and clear it after the request, outside the lock. A waiting caller stops
    ''' waiting after 500 passes and takes the flag anyway.
    ''' </summary>
    Public REST_EXECUTE As Boolean = False
    ''' <summary>
    ''' Lock object that makes the wait-and-set of REST_EXECUTE one step. A caller that is waiting
    ''' for the flag keeps holding this lock, so any other caller queues at the SyncLock itself.
    ''' </summary>
    Public ReadOnly REST_EXECUTE_Lock As New Object
    ''' <summary>
    ''' Tables whose created_at and updated_at Shopware6_Updated_Created_DatumAktualisieren may
    ''' write. Each value maps to a MySQL table name that has a matching _translation table.
    ''' </summary>
    Public Enum Shopware6_Tabellennamen
        CATEGORY
        PRODUCT
        PRODUCTMANUFACTURER
    End Enum
    ''' <summary>
    ''' Sends DELETE to /api plus SWApiVersion plus /_action/cache on the shop address. Returns ""
    ''' on success. Returns "!" after logging the request, the response and the Chilkat error text
    ''' when no token could be obtained or the answer was not an empty body.
    ''' </summary>
    Public Function Shopware6_APICacheLeeren() As String
        Dim APIJSON As New Chilkat.JsonObject
        Dim Antwort As String
        Dim Sendanfrage As String
        Dim RetSTR As String
        Dim Versuche As Integer
        Dim Starttick As Integer
        Dim SchleifenTimeOut As Integer
        ' The shop address goes through ExtractAbsolutePathfromURL, and the API path is appended
        ' to that result rather than to the raw parameter.
        Dim APIAdresse = FBHashGetProgrammParameter("SHOPADRESSE", FBProgramParameterType.STRING).ToString
        Dim Domainname As String = ExtractAbsolutePathfromURL(APIAdresse)

        ' The attempt counter is passed to Shopware6_APIGetAccessToken. At 0 a cached token may be
        ' reused, while 1 or 2 makes that function disconnect and fetch a fresh token before the
        ' retry.
        Versuche = 0
        Do
            '20200818# 
            If Shopware6_APIGetAccessToken(Versuche) = False Then
                RetSTR = "Ein Fehler ist aufgetreten beim Versuch einen API Zugriffstoken zu bekommen."
                GoTo Fehler
            End If

            '5. April 2018 aktuell 
            Protokoll.WriteEntry("Shopware6_APICacheLeeren: " & Domainname & "/api" & SWApiVersion & "/_action/cache", 10)
            ' Waits for REST_EXECUTE to clear. Each pass sleeps SchleifenTimeOut milliseconds (0,
            ' 1, 2 and so on), so 500 passes add up to 0+1+…+499 = 124750 ms, about two minutes,
            ' before the flag is taken regardless.
            SchleifenTimeOut = 0
            SyncLock REST_EXECUTE_Lock
                Do While REST_EXECUTE And SchleifenTimeOut < 500
                    System.Threading.Thread.Sleep(SchleifenTimeOut)
                    SchleifenTimeOut += 1
                Loop
                REST_EXECUTE = True
            End SyncLock
            ' FullRequestNoBody returns the response body as a string. For this cache DELETE an
            ' empty string together with LastMethodSuccess counts as success.
            Sendanfrage = ChilkatRest.FullRequestNoBody("DELETE", Domainname & "/api" & SWApiVersion & "/_action/cache")
            ' The flag is released right after the request and before the error check, so a retry
            ' on the next pass waits for it again like any other caller.
            REST_EXECUTE = False


            ' When ChilkatRest_CheckLastErrors returns True, the whole step repeats, starting with
            ' the token. The loop allows attempts 0, 1 and 2, and after the third one the last
            ' response is judged below.
            If ChilkatRest_CheckLastErrors(ChilkatRest.LastErrorText, Versuche) Then
                Versuche += 1
            Else
                Exit Do
            End If
        Loop While Versuche < 3

        ' The cache DELETE counts as successful only when an answer came and its body is empty.
        ' Anything else is reported as an error and "!" is returned.
        If Not Sendanfrage = "" OrElse Not ChilkatRest.LastMethodSuccess Then
            '200713 w.Response -> Sendanfrage
            RetSTR = "Es ist ein Fehler aufgetreten beim Versuch den Shopware Cache zu leeren: " & vbCrLf
            RetSTR &= "Request: (DELETE) " & Domainname & "/api" & SWApiVersion & "/_action/cache" & vbCrLf
            RetSTR &= "Response: " & Sendanfrage & vbCrLf
            RetSTR &= ChilkatRest.LastErrorText
        Else
            Return ""
        End If
' Reached both when no token could be obtained and when the DELETE did not succeed. Either way the
' error is logged and "!" returned.
Fehler:
        Protokoll.WriteErrorEntry("ShopwareAPICache:" & RetSTR)
        Return "!"
    End Function

    ''' <summary>
    ''' Reads the full entity schema from /_info/entity-schema.json. Returns the raw JSON text, or
    ''' "!" on failure. Any non-empty body is returned unchanged, even an error body, so callers
    ''' must check the content themselves.
    ''' </summary>
    Public Function Shopware6_APIGetAllEntities() As String
        Dim RetSTR As String
        Dim Sendanfrage As String
        Dim Versuch As Integer
        Dim Schleifentickstart As Integer
        Dim SchleifenTimeOut As Integer
        Dim SW6Absolutpath As String

        Versuch = 0
        Dim APIAdresse = FBHashGetProgrammParameter("SHOPADRESSE", FBProgramParameterType.STRING).ToString
        Dim Domainname As String = ExtractAbsolutePathfromURL(APIAdresse)
        Do
            If Shopware6_APIGetAccessToken(Versuch) = False Then
                RetSTR = "Ein Fehler ist aufgetreten beim Versuch einen API Zugriffstoken zu bekommen."
                GoTo Fehler
            End If

            ' Same growing-sleep wait as in Shopware6_APICacheLeeren: up to 500 passes and about
            ' 125 seconds in total before the flag is taken.
            SchleifenTimeOut = 0
            SyncLock REST_EXECUTE_Lock
                Do While REST_EXECUTE And SchleifenTimeOut < 500
                    System.Threading.Thread.Sleep(SchleifenTimeOut)
                    SchleifenTimeOut += 1
                Loop
                REST_EXECUTE = True
            End SyncLock
            SW6Absolutpath = Domainname & "/api" & SWApiVersion & "/_info/entity-schema.json"
            Protokoll.WriteEntry("Shopware6_APIGetAllEntities: " & SW6Absolutpath, 10)
            Sendanfrage = ChilkatRest.FullRequestNoBody("GET", SW6Absolutpath)
            REST_EXECUTE = False


            ' A True result from ChilkatRest_CheckLastErrors starts another attempt with a higher
            ' counter, which also forces a fresh token. At most three attempts are made.
            If ChilkatRest_CheckLastErrors(ChilkatRest.LastErrorText, Versuch) Then
                Versuch += 1
            Else
                Exit Do
            End If

        Loop While Versuch < 3

        ' Only an empty body counts as failure here.
        If Sendanfrage = "" Then
            '200713 w.Response -> Sendanfrage
            RetSTR = "Es ist ein Fehler aufgetreten beim Versuch alle Entities auszulesen: " & vbCrLf
            RetSTR &= "Request: (GET) " & Domainname & "/api" & SWApiVersion & "/_info/entity-schema.json" & vbCrLf
            RetSTR &= "Response: " & Sendanfrage & vbCrLf
            RetSTR &= ChilkatRest.LastErrorText
        Else
            Return Sendanfrage
        End If
Fehler:
        ' The log prefix is the same as in Shopware6_APICacheLeeren, so entries from the two
        ' methods can only be told apart by the message text.
        Protokoll.WriteErrorEntry("ShopwareAPICache:" & RetSTR)
        Return "!"

    End Function


    ''' <summary>
    ''' Token from the last successful /api/oauth/token answer. It is only kept here, because the
    ''' Authorization header of ChilkatRest carries it to the requests.
    ''' </summary>
    Public Shopware6_AccessToken As String
    ''' <summary>
    ''' Local time at which the token runs out: Now plus expires_in seconds. Until the first login
    ''' it holds the DateTime default, so the first token request always goes to the shop.
    ''' </summary>
    Public Shopware6_ExpireToken As DateTime
    ''' <summary>
    ''' Shop version as four digits, for example 6500 for a 6.5 shop. 1000 marks an unreadable
    ''' version. Until Shopware6_GetSWVersion has run it is 0, which sends the "scopes" key in the
    ''' login body.
    ''' </summary>
    Public SWVersioninteger As Integer
    ''' <summary>
    ''' Path segment placed after "/api" in request URLs. It is "" from 6400 on and "/v" plus the
    ''' second digit below that, for example "/v3" for 6300.
    ''' </summary>
    Public SWApiVersion As String

    Public Function Shopware6_GetSWVersion() As String
        Dim RetSTR As String
        Dim RetJson As New Chilkat.JsonObject
        Dim ReturnSWVersion As String
        Dim Schleifentickstart As Integer
        Dim Versuch As Integer
        Dim SchleifenTimeOut As Integer

        Dim SW6Absolutpath As String
        Dim SWVerfrage As String
        Dim SWVerfrage2 As String
        Dim SWVerfrage3 As String
        Dim Retval As String
        Dim SWVersion As String
        Dim APIAdresse = FBHashGetProgrammParameter("SHOPADRESSE", FBProgramParameterType.STRING).ToString
        Dim Domainname As String = ExtractAbsolutePathfromURL(APIAdresse)

        Versuch = 0
' Retry target for both API methods. One Versuch counter is shared, so a failed method 2 also
' restarts from method 1, and three failures in total end the retries.
Versuch_SW64:
        If Shopware6_APIGetAccessToken(Versuch) = False Then
            Protokoll.WriteErrorEntry("Ein Fehler ist aufgetreten beim Versuch einen API Zugriffstoken zu bekommen.")
            ' Returns before any version is read, so SWVersioninteger and SWApiVersion keep their
            ' earlier values.
            Return "1.0.0.0"
        End If

        ' No SWApiVersion in this URL, because that value is what is being found out.
        SW6Absolutpath = Domainname & "/api/_info/version"
        Protokoll.WriteEntry("Shopware6_GetSWVersionAPI: " & SW6Absolutpath, 10)
        SchleifenTimeOut = 0
        SyncLock REST_EXECUTE_Lock
            Do While REST_EXECUTE And SchleifenTimeOut < 500
                ' Unlike the other wait loops, this one sleeps a fixed 5 ms per pass, so it gives
                ' up after about 2.5 seconds.
                System.Threading.Thread.Sleep(5)
                SchleifenTimeOut += 1
            Loop
            REST_EXECUTE = True
        End SyncLock
        SWVerfrage = ChilkatRest.FullRequestNoBody("GET", SW6Absolutpath)
        REST_EXECUTE = False

        'Versuch 2 seit der Umstellung auf API 2
        If ChilkatRest_CheckLastErrors(ChilkatRest.LastErrorText, Versuch) Then
            ' After three failures the code falls through and evaluates whatever the last request
            ' returned, which may be an empty string.
            Versuch += 1
            If Versuch < 3 Then
                GoTo Versuch_SW64
            End If
        End If
        If Not SWVerfrage = "" Then
            RetJson.Load(SWVerfrage)

            Try
                ReturnSWVersion = RetJson.StringOf("version")
            Catch ex As Exception
                ReturnSWVersion = "1.0.0.0"
            End Try
            ' The result of StripAlpha is stored as an Integer. Any exception in that step sets
            ' 1000, the unreadable marker.
            Try
                'D.h. hat keine 4 gültigen Ziffern - also keine lesbare Version
                SWVersioninteger = StripAlpha(ReturnSWVersion)
            Catch ex As Exception
                SWVersioninteger = 1000
            End Try
            ' These steps bring short results to four digits: 6 becomes 6000, 65 becomes 6500 and
            ' 654 becomes 6540. Four digits stay, longer values are cut to four at Auswertung, and 0 stays 0. 1000 is the
            ' marker for an unreadable version, so a plain 1 also reads as unreadable.
            If (SWVersioninteger < 10) Then SWVersioninteger = SWVersioninteger * 1000
            If (SWVersioninteger < 100) Then SWVersioninteger = SWVersioninteger * 100
            If (SWVersioninteger < 1000) Then SWVersioninteger = SWVersioninteger * 10
        Else
            'es wurde keine Antwort erhalten - dann 1000
            SWVersioninteger = 1000
            ReturnSWVersion = "1.0.0.0"
        End If
        ' Only a value above 1000 counts as read. 1000 and 0 both fall through to the next method.
        If SWVersioninteger > 1000 Then GoTo Auswertung
        Protokoll.WriteEntry("Das Auslesen der Shopware Version mit Methode 1 (nach 6.5) hat nicht geklappt APIResponse: " & SWVerfrage, 10)


        ' Method 2 uses the /api/v1 path.
        SW6Absolutpath = Domainname & "/api/v1/_info/version"
        Protokoll.WriteEntry("Shopware6_GetSWVersionAPI: Methode 2 (altes Shopware) " & SW6Absolutpath, 10)
        ' This wait uses Schleifentickstart as its counter and sleeps a growing number of
        ' milliseconds, like the REST callers.
        Schleifentickstart = 0
        SyncLock REST_EXECUTE_Lock
            Do While REST_EXECUTE And Schleifentickstart < 500
                System.Threading.Thread.Sleep(Schleifentickstart)
                Schleifentickstart += 1
            Loop
            REST_EXECUTE = True
        End SyncLock
        SWVerfrage = ChilkatRest.FullRequestNoBody("GET", SW6Absolutpath)
        REST_EXECUTE = False

        'Versuch 2 seit der Umstellung auf API 2
        If ChilkatRest_CheckLastErrors(ChilkatRest.LastErrorText, Versuch) Then
            ' A retry jumps back to the token step and method 1, not to method 2.
            Versuch += 1
            If Versuch < 3 Then
                GoTo Versuch_SW64
            End If
        End If

        ' Same parsing and four-digit scaling as after method 1, applied to the v1 answer.
        If Not SWVerfrage = "" Then
            RetJson.Load(SWVerfrage)

            Try
                ReturnSWVersion = RetJson.StringOf("version")
            Catch ex As Exception
                ReturnSWVersion = "1.0.0.0"
            End Try
            Try
                'D.h. hat keine 4 gültigen Ziffern - also keine lesbare Version
                SWVersioninteger = StripAlpha(ReturnSWVersion)
            Catch ex As Exception
                SWVersioninteger = 1000
            End Try
            If (SWVersioninteger < 10) Then SWVersioninteger = SWVersioninteger * 1000
            If (SWVersioninteger < 100) Then SWVersioninteger = SWVersioninteger * 100
            If (SWVersioninteger < 1000) Then SWVersioninteger = SWVersioninteger * 10
        Else
            'es wurde keine Antwort erhalten - dann 1000
            SWVersioninteger = 1000
            ReturnSWVersion = "1.0.0.0"
        End If
        ' A readable version skips the database method.
        If SWVersioninteger > 1000 Then GoTo Auswertung

        Protokoll.WriteEntry("Das Auslesen der Shopware Version mit Methode 2 (vor 6.5) hat nicht geklappt APIResponse: " & SWVerfrage, 10)

        '20200810: Aktueller Versuch neue Version über v1 auszulesen - geht nur über die Datenbank !
        SWVerfrage3 = "Select configuration_value from system_config where system_config.configuration_key='core.update.previousVersion';"
        Protokoll.WriteEntry("Shopware6_GetSWVersion: Methode 3 (über Datenbank) " & SWVerfrage3, 10)
        If MdlSCSWFlex6.Mysql_CheckTableState() Then
            '20200907: core.update.previousVersion
            ReturnSWVersion = MySQLGetStringVALUE(SWVerfrage3)
            Protokoll.WriteEntry("Shopware6_GetSWVersion: Rückgabestring der SQL Abfrage (gesucht wird _value): " & ReturnSWVersion, 10)
            ' An empty query result is reported to the user and treated as an unreadable version.
            ' A non-empty one is handed to Auswertung2.
            If Not ReturnSWVersion = "" Then
                GoTo Auswertung2
            Else
                Protokoll.WriteEntryProcedure("Shopware Version konnte nicht ausgelesen werden. Manuell setzen in den allgemeinen Konfigurationseinstellungen !", 999)
                SWVersioninteger = 1000
                ReturnSWVersion = "1.0.0.0"
                GoTo Auswertung
            End If
        Else
            SWVersioninteger = 1000
            ReturnSWVersion = "1.0.0.0"
            Protokoll.WriteErrorEntry("Es konnte keine Verbindung zur MySQL Datenbank hergestellt werden - daher kann die Shopware Version nicht ausgelesen werden.")
            GoTo Auswertung
        End If
' The configuration value is JSON text, and the version string is taken from its _value member.
Auswertung2:
        ' The same RetJson object is reloaded with the database text, so members from the earlier
        ' API answers are not read here.
        RetJson.Load(ReturnSWVersion)
        Try
            ReturnSWVersion = RetJson.StringOf("_value")
        Catch ex As Exception
            ReturnSWVersion = "1.0.0.0"
        End Try
        ' A missing _value member gives Nothing, which is replaced by the fallback string before
        ' StripAlpha sees it.
        If IsNothing(ReturnSWVersion) Then ReturnSWVersion = "1.0.0.0"
        Try
            'D.h. hat keine 4 gültigen Ziffern - also keine lesbare Version
            SWVersioninteger = StripAlpha(ReturnSWVersion)
        Catch ex As Exception
            SWVersioninteger = 1000
        End Try
        ' Same scaling to four digits as after the API methods: 6 becomes 6000, 65 becomes 6500,
        ' 654 becomes 6540.
        If (SWVersioninteger < 10) Then SWVersioninteger = SWVersioninteger * 1000
        If (SWVersioninteger < 100) Then SWVersioninteger = SWVersioninteger * 100
        If (SWVersioninteger < 1000) Then SWVersioninteger = SWVersioninteger * 10
Auswertung:
        ' Longer numbers keep their first four digits: 65000 becomes 6500, and 64200 becomes 6420.
        If SWVersioninteger > 9999 Then SWVersioninteger = CInt(Left(SWVersioninteger.ToString, 4))
        Protokoll.WriteEntry("Shopware6_GetSWVersion: " & SWVersioninteger.ToString & ", " & ReturnSWVersion, 999)
        ' An unreadable version shows a message box and leaves without comparing against the
        ' stored version. SWApiVersion is left unchanged.
        If SWVersioninteger = 1000 Then
            Meldung = "Die Shopwareversion kann nicht ausgelesen werden - wahrscheinlich kein Zugriff auf den Shop möglich. Bitte prüfen Sie die MYSQL und API Einstellungen."
            MessageBox.Show(Meldung)
            GoTo Fertig
        End If
        ' The stored SWVERSION is compared with the full version string, so any difference, even
        ' in the last part, counts as a new version.
        SWVersion = FBGetProgrammParameter("SWVERSION", FBProgramParameterType.STRING, "APPPARAMETER", Nothing).ToString
        If Not SWVersion = ReturnSWVersion Then
            Meldung = "Die bisherige Version vom Shopware Shop war: " & SWVersion & vbCrLf
            Meldung &= "Die neue Version ist die: " & ReturnSWVersion & vbCrLf
            Meldung &= "Bei den Feldzuweisungen müssen die Zielfelder neu eingelesen und gegebenenfalls neu zugewiesen werden!" & vbCrLf
            Protokoll.WriteErrorEntry(Meldung)
            MessageBox.Show(Meldung)
            'Bei Versionsänderung: alle Meldungen müssen neu ausgewertet werden !!!
            FBSetProgrammParameter("SWVERSION", FBProgramParameterType.STRING, ReturnSWVersion, "APPPARAMETER", Nothing)
            ' On a version change the new string is stored, PrecheckOK is set to False and
            ' DBSYNCDATUM is set back to 01.01.1900.
            FBSetProgrammParameter("PrecheckOK", FBProgramParameterType.BOOLEAN, False, "APPPARAMETER", Nothing)
            FBSetProgrammParameter("DBSYNCDATUM", FBProgramParameterType.DATE, CDate("01.01.1900"), "APPPARAMETER", Nothing)
        End If
        '20201125 brauch nur API Version - da die ganze Version benötigt wird um davon auf die API Version zurück zu schliessen, ist das so in Ordnung
        If SWVersioninteger >= 6400 Then SWApiVersion = "" : GoTo Fertig
        ' Versions below 6400 get "/v" plus their second digit: 6200 gives Mid("6200", 2, 1) =
        ' "2", so requests go to /api/v2/....
        SWApiVersion = "/v" & Mid(SWVersioninteger.ToString, 2, 1)
Fertig:
        Return ReturnSWVersion
    End Function
    '20200824 neue Version (seit API 2.0 ): 
    '20210610
    Public Function Shopware6_APIGetAccessToken(Neuversuchszähler As Integer) As Boolean
        ' Makes sure the shared ChilkatRest object is connected and carries a valid Bearer token.
        ' Connects to the host on port 443 with TLS, then posts an OAuth password grant to
        ' /api/oauth/token. A shop address starting with "http:" gets one fallback to port 80
        ' without TLS. Returns True on success, and False after logging a full error text.
        Dim SuccessConnect As Boolean

        Dim SW6Absolutpath As String
        Dim SW6Domainname As String

        Dim sbAntwortBody As Chilkat.StringBuilder
        Dim sbAnfrageBody As Chilkat.StringBuilder
        Dim NewJson As Chilkat.JsonObject

        Dim responseBody As String
        Dim responseStatusCode As Integer

        Dim SWShopadresse As String
        Dim SWShopBasicBenutzername As String
        Dim SWShopBasicPasswort As String
        Dim SWHTAccessUsername As String
        Dim SWHTAccessPassword As String
        Dim SWHTAccessUse As Boolean
        Dim intkorr As Integer
        Dim Logstring As String
        Dim Responsestring As String
        Dim AnfrageProtokoll As String = ""

        ' Any non-zero retry counter skips the expiry check, so a caller's retry always fetches a
        ' new token.
        If Neuversuchszähler <> 0 Then
            GoTo Neuversuch
        End If
        ' The cached token is reused only while it stays valid for at least another 60 seconds.
        If Shopware6_ExpireToken >= DateAdd(DateInterval.Second, 60, Now) Then Return True
Neuversuch:
        ' Credentials and htaccess settings are read again on every fresh login, so changed
        ' parameters take effect at the next token request.
        SWShopadresse = FBHashGetProgrammParameter("SHOPADRESSE", FBProgramParameterType.STRING).ToString
        SWShopBasicBenutzername = FBHashGetProgrammParameter("APIUsername", FBProgramParameterType.STRING).ToString
        SWShopBasicPasswort = FBHashGetProgrammParameter("APIPassword", FBProgramParameterType.PASSWORD).ToString
        SWHTAccessUse = BooleanNotDBnull(FBHashGetProgrammParameter("HTAccessUse", FBProgramParameterType.BOOLEAN), False)
        SWHTAccessUsername = FBHashGetProgrammParameter("HTAccessUsername", FBProgramParameterType.STRING).ToString
        SWHTAccessPassword = FBHashGetProgrammParameter("HTAccessPassword", FBProgramParameterType.PASSWORD).ToString
        ' The host name is used for Connect. The absolute path is the prefix of every request URL.
        SW6Domainname = ExtractDomainfromURL(SWShopadresse)
        SW6Absolutpath = ExtractAbsolutePathfromURL(SWShopadresse)

        Logstring = "Gesamtshopadresse: " & SWShopadresse & vbNewLine
        Logstring &= "Domänenname: " & SW6Domainname & vbNewLine
        Logstring &= "Pfadadresse: " & SW6Absolutpath
        Protokoll.WriteEntry(Logstring, 10)

        NewJson = New Chilkat.JsonObject
        sbAntwortBody = New Chilkat.StringBuilder
        sbAnfrageBody = New Chilkat.StringBuilder

        Dim Verbindungsports As Integer
        Dim SchleifenTimeOut As Integer
        Verbindungsports = 443
        Dim TLS As Boolean = True

        ' On a retry the old connection is dropped first, so Connect below builds a new one. A
        ' failing Disconnect is only logged.
        If Neuversuchszähler > 0 Then
            Protokoll.WriteEntry("Es soll bereits zum " & Neuversuchszähler.ToString & ". Mal versucht werden einen AccessToken zu bekommen.", 999)
            Try
                ChilkatRest.Disconnect(1)
            Catch ex As Exception
                Protokoll.WriteErrorEntry("Die Verbindung soll zwangsweise neu aufgebaut werden - das Trennen hat einen Fehler gebracht: " & ex.Message)
            End Try
        End If
1801000:
        ' Reconnect point. Connect failures return here while intkorr stays below 3, and so does
        ' the one switch from port 443 to port 80.
        SchleifenTimeOut = 0
        SyncLock REST_EXECUTE_Lock
            Do While REST_EXECUTE And SchleifenTimeOut < 500
                System.Threading.Thread.Sleep(SchleifenTimeOut)
                SchleifenTimeOut += 1
            Loop
            REST_EXECUTE = True
        End SyncLock
        ' If ChilkatRest is Nothing, a new Rest object is created, so the code after this line
        ' never works on Nothing.
        If IsNothing(ChilkatRest) Then
            Protokoll.WriteErrorEntry("Shopware6_APIGetAccessToken: Chilkatrest war Nothing !")
            ChilkatRest = New Chilkat.Rest
        End If

        ' htaccess basic authentication is set before Connect, while the OAuth token is added
        ' later as the Authorization header.
        If SWHTAccessUse Then
            ChilkatRest.SetAuthBasic(SWHTAccessUsername, SWHTAccessPassword)
        End If

        Try
            ' The fourth Connect argument enables Chilkat's automatic reconnect. An exception is
            ' only logged, and SuccessConnect then keeps its earlier value.
            SuccessConnect = ChilkatRest.Connect(SW6Domainname, Verbindungsports, TLS, True)
        Catch ex As Exception
            Protokoll.WriteErrorEntry("Shopware6_APIGetAccessToken: Ein Fehler ist aufgetreten bei ChilkatRest.Connect: " & ex.Message)
        End Try
        ' The flag covers only Connect. The token POST below waits for the flag again.
        REST_EXECUTE = False

        ' A ConnectFailReason above 0 is translated into a log text. The connection is then
        ' dropped and the connect step repeated.
        If ChilkatRest.ConnectFailReason > 0 Then
            Select Case ChilkatRest.ConnectFailReason
                Case 1
                    Protokoll.WriteErrorEntry("ChilkatRestConnect Fehler: 1 empty hostname")
                Case 2
                    Protokoll.WriteErrorEntry("ChilkatRestConnect Fehler: 2 DNS lookup failed")
                Case 3
                    Protokoll.WriteErrorEntry("ChilkatRestConnect Fehler: 3 DNS timeout")
                Case 4
                    Protokoll.WriteErrorEntry("ChilkatRestConnect Fehler: 4 Aborted by application.")
                Case 5
                    Protokoll.WriteErrorEntry("ChilkatRestConnect Fehler: 5 Internal failure.")
                Case 6
                    Protokoll.WriteErrorEntry("ChilkatRestConnect Fehler: 6 Connect Timed Out")
                Case 7
                    Protokoll.WriteErrorEntry("ChilkatRestConnect Fehler: 7 Connect Rejected (or failed for some other reason)")
                Case 100
                    Protokoll.WriteErrorEntry("ChilkatRestConnect Fehler: 100 TLS internal error.")
                Case 101
                    Protokoll.WriteErrorEntry("ChilkatRestConnect Fehler: 101 Failed to send client hello.")
                Case 102
                    Protokoll.WriteErrorEntry("ChilkatRestConnect Fehler: 102 Unexpected handshake message.")
                Case 103
                    Protokoll.WriteErrorEntry("ChilkatRestConnect Fehler: 103 Failed to read server hello.")
                Case 104
                    Protokoll.WriteErrorEntry("ChilkatRestConnect Fehler: 104 No server certificate.")
                Case 105
                    Protokoll.WriteErrorEntry("ChilkatRestConnect Fehler: 105 Unexpected TLS protocol version.")
                Case 106
                    Protokoll.WriteErrorEntry("ChilkatRestConnect Fehler: 106 Server certificate verify failed (the server certificate is expired or the cert's signature verification failed).")
                Case 107
                    Protokoll.WriteErrorEntry("ChilkatRestConnect Fehler: 107 Unacceptable TLS protocol version.")
                Case 109
                    Protokoll.WriteErrorEntry("ChilkatRestConnect Fehler: 109 Failed to read handshake messages.")
                Case 110
                    Protokoll.WriteErrorEntry("ChilkatRestConnect Fehler: 110 Failed to send client certificate handshake message.")
                Case 111
                    Protokoll.WriteErrorEntry("ChilkatRestConnect Fehler: 111 Failed to send client key exchange handshake message.")
                Case 112
                    Protokoll.WriteErrorEntry("ChilkatRestConnect Fehler: 112 Client certificate's private key not accessible.")
                Case 113
                    Protokoll.WriteErrorEntry("ChilkatRestConnect Fehler: 113 Failed to send client cert verify handshake message.")
                Case 114
                    Protokoll.WriteErrorEntry("ChilkatRestConnect Fehler: 114 Failed to send change cipher spec handshake message.")
                Case 115
                    Protokoll.WriteErrorEntry("ChilkatRestConnect Fehler: 115 Failed to send finished handshake message.")
                Case 116
                    Protokoll.WriteErrorEntry("ChilkatRestConnect Fehler: 116 Server's Finished message is invalid.")
                Case Else
                    Protokoll.WriteErrorEntry("ChilKatRectConnect Fehler: " & ChilkatRest.ConnectFailReason.ToString & " aufgetreten - keine Info zu diesem Fehler: " & ChilkatRest.LastErrorText)
            End Select
            ' intkorr starts at 0 and is shared with the ChilkatRest_CheckLastErrors retry below.
            ' Both kinds of connect failure together allow at most three rounds.
            intkorr = intkorr + 1
            '20190523
            ChilkatRest.Disconnect(1)
            Protokoll.WriteErrorEntry("Ein Fehler beim Versuch zu verbinden ist bereits zum " & intkorr.ToString & ". Mal aufgetreten...")
            If intkorr < 3 Then GoTo 1801000
        End If

        ' A True result repeats the connect step while intkorr stays below 3.
        If ChilkatRest_CheckLastErrors(ChilkatRest.LastErrorText, intkorr) Then
            intkorr += 1
            If intkorr < 3 Then GoTo 1801000
        End If

        ' After the retries, a failed Connect ends the login with a message that names the address
        ' and port.
        If SuccessConnect = False Then
            Responsestring = "!Es ist ein Fehler beim Versuch eine API Verbindung zum Shop herzustellen aufgetreten.(Connect)" & vbCrLf
            Responsestring &= "Shopadresse: " & SWShopadresse & vbCrLf
            Responsestring &= "Port: " & Verbindungsports.ToString & " - TLS Verbindung: True" & vbCrLf
            Responsestring &= "Connectmeldung: " & CStr(SuccessConnect) & vbCrLf
            Responsestring &= ChilkatRest.LastErrorText & vbCrLf
            Responsestring &= "Hier wird abgebrochen!"
            GoTo Fehler
        End If
        ' The counter is reset so the token request below gets its own three tries.
        intkorr = 0

' Retry point for the token POST. It reuses the open connection.
Accesstoken_erneut_versuchen:
        ' The header is removed and added again, so it appears only once even after several passes
        ' through this label.
        ChilkatRest.RemoveHeader("Content-Type")
        ChilkatRest.AddHeader("Content-Type", "application/json")

        Dim BodyJson As Chilkat.JsonObject
        BodyJson = New Chilkat.JsonObject

        ' Body of the OAuth password grant for the "administration" client, using the configured
        ' backend user.
        BodyJson.UpdateString("client_id", "administration")
        BodyJson.UpdateString("grant_type", "password")
        ' Shops below 6700, including the state before the version is known (0), get the key
        ' "scopes". From 6700 on the key is "scope".
        If SWVersioninteger < 6700 Then BodyJson.UpdateString("scopes", "write") Else BodyJson.UpdateString("scope", "write")
        BodyJson.UpdateString("username", SWShopBasicBenutzername)
        BodyJson.UpdateString("password", SWShopBasicPasswort)

        ' The real body with the password is written into sbAnfrageBody first. The password member
        ' is then overwritten with "***", so AnfrageProtokoll, which goes into error messages,
        ' holds no password. Swapping these steps would send "***" as the password.
        sbAnfrageBody.Clear()
        BodyJson.EmitSb(sbAnfrageBody)
        BodyJson.UpdateString("password", "***")
        AnfrageProtokoll = BodyJson.Emit()

        ' The token URL never includes SWApiVersion.
        Dim APILink As String = SW6Absolutpath & "/api/oauth/token"
        Protokoll.WriteEntry("Shopware6_APIGetAccessToken: " & APILink & vbCrLf, 10)
        SchleifenTimeOut = 0
        SyncLock REST_EXECUTE_Lock
            Do While REST_EXECUTE And SchleifenTimeOut < 500
                System.Threading.Thread.Sleep(SchleifenTimeOut)
                SchleifenTimeOut += 1
            Loop
            REST_EXECUTE = True
        End SyncLock
        ' SuccessConnect is reused for the result of the POST. The response body lands in
        ' sbAntwortBody.
        SuccessConnect = ChilkatRest.FullRequestSb("POST", APILink, sbAnfrageBody, sbAntwortBody)
        REST_EXECUTE = False

        '20241018
        If sbAntwortBody.ToString.ToLower.Contains("access token is invalid") Or sbAntwortBody.ToString.ToLower.Contains("authorization required") Then
            ' An answer saying the token is invalid or authorization is required sends the same
            ' request again, up to three tries in total.
            intkorr = intkorr + 1
            If intkorr < 3 Then GoTo Accesstoken_erneut_versuchen
            'Hier passt irgendwas mit den Authentifizierungsdaten nicht ...
        End If

        ' Error text from Chilkat also leads to a resend while intkorr stays below 3.
        If ChilkatRest_CheckLastErrors(ChilkatRest.LastErrorText, intkorr) Then
            intkorr += 1
            If intkorr < 3 Then GoTo Accesstoken_erneut_versuchen
        End If

        ' A failed POST ends the login. The logged request shows the masked password.
        If SuccessConnect = False Then
            Responsestring = "Es gab einen Fehler beim Versuch einen Rest Authentifizierungstoken zu bekommen: " & vbCrLf
            Responsestring &= "Shopadresse: " & SWShopadresse & vbCrLf
            Responsestring &= "Request: " & AnfrageProtokoll & vbCrLf
            Responsestring &= "Response: " & sbAntwortBody.ToString & vbCrLf
            Responsestring &= "Post: " & SW6Absolutpath & "/api/oauth/token" & vbCrLf
            Responsestring &= ChilkatRest.LastErrorText
            GoTo Fehler
        End If
        'Kam ein Antwort zurück ?
        If sbAntwortBody.ToString.Contains("credentials were incorrect") Then
            ' Wrong backend credentials end the login at once without a retry, because repeating
            ' the same body would give the same answer.
            Responsestring = "Die Zugangsdaten vom Backend Benutzer scheinen falsch zu sein - hier wird abgebrochen (Es benötigt gültige Zugangsdaten eines Benutzers zum Backend!)" & vbCrLf
            Responsestring &= "Shopadresse: " & SWShopadresse & vbCrLf
            Responsestring &= "Request: " & AnfrageProtokoll & vbCrLf
            Responsestring &= "Response: " & sbAntwortBody.ToString & vbCrLf
            Responsestring &= "Post: " & SW6Absolutpath & "/api/oauth/token" & vbCrLf
            Responsestring &= ChilkatRest.LastErrorText
            GoTo Fehler
        End If

        ' A body containing "expires_in" counts as a successful token answer.
        If sbAntwortBody.ToString.Contains("expires_in") Then
            GoTo Responseready
        Else
            ' Only for "http:" addresses and only once: the connection switches to port 80 without
            ' TLS and the buffers are cleared before reconnecting. After the switch
            ' Verbindungsports is 80, so this branch cannot run again.
            If SWShopadresse.ToLower().StartsWith("http:") And Verbindungsports = 443 Then
                Verbindungsports = 80
                TLS = False
                Try
                    ChilkatRest.Disconnect(1)
                Catch ex As Exception
                End Try


                ' BodyJson is released here. The next pass creates a new object at its
                ' declaration.
                BodyJson.Dispose()

                sbAntwortBody.Clear()
                sbAnfrageBody.Clear()

                GoTo 1801000
            End If
        End If
        ' For "http:" addresses that also failed on port 80 the message describes both attempts.
        ' All other addresses get the short text.
        If SWShopadresse.ToLower().StartsWith("http:") And Verbindungsports = 80 Then
            'Hier wurde über unverschlüsselt angefragt - ist aber immer noch nicht klargekommen mit der Anmeldung
            Responsestring = "Im Rückgabewert bei der Abfrage nach dem REST Api Zugriffstoken ist die Ablaufzeit nicht aufgeführt." & vbCrLf
            Responsestring &= "Es wurde zunächst versucht eine verschlüsselte Verbindung über Port 443 aufzubauen - das hat nicht geklappt." & vbCrLf
            Responsestring &= "Im zweiten Schritt wurde versucht eine unverschlüsselte Verbindung über Port 80 herzustellen - das hat auch nicht geklappt." & vbCrLf
            Responsestring &= "Kontaktieren Sie Allerex !" & vbCrLf & vbCrLf
        Else
            Responsestring = "Im Rückgabewert bei der Abfrage nach dem REST Api Zugriffstoken ist die Ablaufzeit nicht aufgeführt." & vbCrLf

        End If

        ' An answer containing "is invalid" replaces the text built above with a hint that the
        ' stored API passwords are wrong.
        If sbAntwortBody.ToString.ToLower.Contains("is invalid") Then
            Responsestring = "Hier ist es ziemlich sicher, dass die hinterlegten API Kennwörter nicht stimmen - bitte prüfen und gegebenenfalls neue vergeben!" & vbCrLf
        End If
        Responsestring &= "Shopadresse: " & SWShopadresse & vbCrLf
        Responsestring &= "Request: " & AnfrageProtokoll & vbCrLf
        Responsestring &= "Response: " & sbAntwortBody.ToString & vbCrLf
        Responsestring &= "Post: " & SW6Absolutpath & "/api/oauth/token" & vbCrLf
        Responsestring &= ChilkatRest.LastErrorText
        GoTo Fehler
Responseready:
        ' A login over port 80 is recorded in the log.
        If Verbindungsports = 80 Then Protokoll.WriteEntry("Der Zugriff der API erfolgt über eine unverschlüsselte HTTP (Port 80) Verbindung !", 999)

        NewJson.LoadSb(sbAntwortBody)


        Shopware6_AccessToken = NewJson.StringOf("access_token")
        ' expires_in is read in seconds. With 600 the token counts as valid for ten minutes, and
        ' because of the 60-second margin it is reused for about nine.
        Shopware6_ExpireToken = DateAdd(DateInterval.Second, CInt(NewJson.StringOf("expires_in")), Now)
        Dim Bearertoken As New Chilkat.StringBuilder
        Bearertoken.Append("Bearer ")
        Bearertoken.Append(Shopware6_AccessToken)
        '20200819 AccessToken
        ChilkatRest.Authorization = Bearertoken.GetAsString()
        Return True

' Every failure path ends here with Responsestring logged and False returned.
Fehler:
        Protokoll.WriteErrorEntry("SW6GetRestAccessToken - " & Responsestring)
        Return False

    End Function

    ''' <summary>
    ''' Turns a file name into one that uses only ASCII letters, digits, ".", "_" and "-". The
    ''' result goes back through the function name. RetSTR only carries a message, which is logged
    ''' when a GUID had to replace the name.
    ''' </summary>
    Public Function Shopware6_BildnameKorrektur(Bildname As String) As String
        Dim RetSTR As String
        Dim BuchstabenErlaubt = "0123456789ABCDEFGHIJKLMNOPQRSTUVWXYZabcdefghijklmnopqrstuvwxyz._-"
        Dim intzaeltStart As Integer
        Dim Buchstabencheck As String

        Protokoll.WriteEntry("-- Shopware6_Bildnamekorrektur: Eingangsbildname: " & Bildname, 10)
        'Am Anfang und Ende nicht erlaubte Zeichen entfernen
        RetSTR = ""
        ' An empty name is replaced by a new GUID string and skips all further cleaning.
        If Bildname.Length = 0 Then
            RetSTR = "Der übergebene Bildname war leer - er wurde jetzt mit einer GUID gesetzt."
            Shopware6_BildnameKorrektur = Guid.NewGuid.ToString
            GoTo 1803002
        End If
        ' Trailing dots are cut while more than one character remains: "bild..." becomes "bild",
        ' and "..." becomes ".", which the next check replaces by a GUID.
        Do Until Not Bildname.EndsWith(".") Or Bildname.Length <= 1
            If Bildname.Length > 1 Then Bildname = Left(Bildname, Bildname.Length - 1)
        Loop
        If Bildname = "." Then
            RetSTR = "Der übergebene Name war nur ein Punkt - das ist unzulässig - der Name wurde mit einer GUID gesetzt"
            Shopware6_BildnameKorrektur = Guid.NewGuid.ToString
            GoTo 1803002
        End If
        ' Leading dots are cut the same way: ".jpg" becomes "jpg".
        Do Until Not Bildname.StartsWith(".") Or Bildname.Length <= 1
            If Bildname.Length > 1 Then Bildname = Mid(Bildname, 2)
        Loop
        If Bildname = "." Then
            RetSTR = "Der übergebene Name war nur ein Punkt - das ist unzulässig - der Name wurde mit einer GUID gesetzt"
            Shopware6_BildnameKorrektur = Guid.NewGuid.ToString
            GoTo 1803002
        End If
        ' Trailing spaces are cut. The next check looks for a single dot, so a name made only of
        ' spaces keeps one space, which later turns into "_".
        Do Until Not Bildname.EndsWith(" ") Or Bildname.Length <= 1
            If Bildname.Length > 1 Then Bildname = Left(Bildname, Bildname.Length - 1)
        Loop
        If Bildname = "." Then
            RetSTR = "Der übergebene Name war nur ein Leerzeichen - das ist unzulässig - der Name wurde mit einer GUID gesetzt"
            Shopware6_BildnameKorrektur = Guid.NewGuid.ToString
            GoTo 1803002
        End If
        '20210819
        For Schleifenzaehler1 As Integer = 1 To 31
            ' Removes the control characters with codes 1 to 31.
            Bildname = Bildname.Replace(Chr(Schleifenzaehler1), "")
        Next

        'Korrektheit sicherstellen:
        Bildname = Bildname.Replace("²", "2")
        ' Special letters are transliterated before the allow-list pass below, so "Größe" becomes
        ' "Groesse" instead of a name full of underscores.
        Bildname = Bildname.Replace("³", "3")
        Bildname = Bildname.Replace("µ", "micro")
        Bildname = Bildname.Replace("'", "")
        Bildname = Bildname.Replace(",", "")
        ' Spaces become underscores before the special characters are removed.
        Bildname = Replace(Bildname, " ", "_")
        Bildname = Replace(Bildname, "Ä", "Ae")
        Bildname = Replace(Bildname, "Ö", "Oe")
        Bildname = Replace(Bildname, "Ü", "Ue")
        Bildname = Replace(Bildname, "ä", "ae")
        Bildname = Replace(Bildname, "ö", "oe")
        Bildname = Replace(Bildname, "ü", "ue")
        Bildname = Replace(Bildname, "ß", "ss")
        Bildname = Replace(Bildname, "é", "e")
        Bildname = Replace(Bildname, "è", "e")
        Bildname = Replace(Bildname, "á", "a")
        Bildname = Replace(Bildname, "à", "a")
        Bildname = Replace(Bildname, "ç", "c")
        ' Removes backslash, slash, colon, ?, %, @, #, braces, $, &, *, ^, double quote, < , > and
        ' | completely instead of turning them into underscores.
        Bildname = Regex.Replace(Bildname, "[\\/:?%@#{}$&*^""<>|]", "")
        ' Trailing hyphens are cut, keeping at least one character.
        Do Until Bildname.EndsWith("-") = False Or Bildname.Length <= 1
            If Bildname.Length > 1 Then Bildname = Left(Bildname, Bildname.Length - 1)
        Loop
        '20230130: alten bestehenden Namen editieren, wenn die Länge eins ist - diese kann in Shopware nicht gespeichert werden
        If Bildname.Length = 1 Then
            Protokoll.WriteEntryProcedure("Bildname: " & Bildname & " war zu kurz - daher 20 Zufallszeichen vorangestellt.", 10)
            ' A single remaining character gets "-" plus the result of RandomNumberGenerator(20,
            ' "", 0) appended, so "a" becomes "a-" followed by that text.
            Bildname &= "-" & RandomNumberGenerator(20, "", 0)
        End If


        ' Any character not in BuchstabenErlaubt is replaced by "_" everywhere it occurs. Each
        ' such character becomes exactly one underscore, so the length stays the same and the
        ' bound computed at the start of the loop stays valid.
        For Schleifenzaehler1 = 1 To Len(Bildname)
            Buchstabencheck = Mid(Bildname, Schleifenzaehler1, 1)
            If InStr(BuchstabenErlaubt, Buchstabencheck) = 0 Then
                Bildname = Bildname.Replace(Buchstabencheck, "_")
            End If
        Next
        ' Doubled separators produced by the replacements above are passed to Replacestr together
        ' with their single forms.
        Bildname = Replacestr(Bildname, "__", "_")
        Bildname = Replacestr(Bildname, "--", "-")


        Shopware6_BildnameKorrektur = Bildname
        Protokoll.WriteEntry("Shopware6_Bildnamekorrektur: Zielbildname: " & Shopware6_BildnameKorrektur, 10)
1803002:
        ' Only the GUID cases set RetSTR, so a normal cleaning writes no error entry.
        If RetSTR <> "" Then
            If Not IsNothing(Protokoll) Then Protokoll.WriteErrorEntry(RetSTR)
        End If

    End Function


    ''' <summary>
    ''' Füllt die Globale Hashtable MediaFolderIds
    ''' </summary>
    Public Function Shopware6_LoadMediaFolderIds() As Hashtable
        ' Refills the module-level hashtable and returns that same instance, so every earlier
        ' reference to it sees the new content.
        MediaFolderIDsHash.Clear()
        Dim ZielSQL As String
        ZielSQL = "SELECT "
        ZielSQL &= " `media_default_folder`.`entity`,"
        ' Hex() turns the binary id into upper-case hex text, the form the other SQL here reads
        ' back with unhex.
        ZielSQL &= " Hex(`media_folder`.`id`) AS `id`"
        ZielSQL &= " FROM"
        ZielSQL &= " `media_folder`"
        ZielSQL &= " INNER JOIN `media_default_folder` ON (`media_folder`.`default_folder_id` = `media_default_folder`.`id`)"

        'Muss im Destroy -MySQLdataset.dispose !!!
        MySQLFillDataset("MEDIAFOLDER", 15, "", ZielSQL, "")
        ' If the query gave no table, the cleared, empty hashtable is returned after logging.
        If IsNothing(MySQLDataset.Tables("MEDIAFOLDER")) Then
            Protokoll.WriteErrorEntry("Es gab einen Fehler beim Versuch die Medien-Ordner zu lesen." & vbCrLf & ZielSQL)
            Return MediaFolderIDsHash
        End If

        ' The table is filled as "MEDIAFOLDER" and read as "mediafolder". This works because
        ' DataSet table lookup falls back to a case-insensitive match when only one table fits.
        For Each Rowmedia As DataRow In MySQLDataset.Tables("mediafolder").Rows
            ' If an entity appears more than once, only the first folder id is kept.
            If MediaFolderIDsHash.Contains(Rowmedia("entity").ToString.ToLower) = False Then
                MediaFolderIDsHash.Add(Rowmedia("entity").ToString.ToLower, Rowmedia("id").ToString)
            End If
        Next
        Return MediaFolderIDsHash
    End Function

    ''' <summary>
    ''' Create a Hashtable with Match Table
    ''' </summary>
    ''' <param name="Zieltabelle">Zieltabelle in Großbuchstaben</param>
    ''' <returns>Hastable RestFieldname,SWFieldname</returns>
    Public Function GetRestFelderMatchTabelle(Zieltabelle As String) As Hashtable
        ' Builds a new lookup from the lower-cased, prefixed field names used in the field
        ' assignments to Shopware's camelCase JSON member names. The prefix letter gives the JSON
        ' type in Shopware6_JsonObjectZusammenstellen: b bool, i int, n null, d date string, z
        ' number, s string. An unknown table name gives an empty table.
        Dim RetHash As New Hashtable
        RetHash.Clear()
        Select Case Zieltabelle
            Case "PRODUCT"
                RetHash.Add("b_is_closeout", "isCloseout")
                RetHash.Add("b_mark_as_topseller", "markAsTopseller")
                RetHash.Add("b_shipping_free", "shippingFree")

                RetHash.Add("i_auto_increment", "autoIncrement")
                RetHash.Add("i_available_stock", "availableStock")
                RetHash.Add("i_max_purchase", "maxPurchase")
                RetHash.Add("i_min_purchase", "minPurchase")
                RetHash.Add("i_purchase_steps", "purchaseSteps")
                RetHash.Add("i_purchase_unit", "purchaseUnit")
                RetHash.Add("i_restock_time", "restockTime")


                RetHash.Add("d_created_at", "createdAt")
                RetHash.Add("d_release_date", "releaseDate")
                RetHash.Add("d_updated_at", "updatedAt")

                ' n_ keys map to the same member as their s_ twins. n_tax_id and s_tax_id both
                ' give taxId, and the prefix decides whether null or the value is sent.
                RetHash.Add("n_delivery_time_id", "deliveryTimeId")
                RetHash.Add("n_tax_id", "taxId")
                RetHash.Add("n_unit_id", "unitId")

                RetHash.Add("s_custom_search_keywords", "customSearchKeywords")
                RetHash.Add("s_cms_page_id", "cmsPageId")
                RetHash.Add("s_delivery_time_id", "deliveryTimeId")
                RetHash.Add("s_display_group", "displayGroup")
                RetHash.Add("s_main_variant_id", "mainVariantId")
                RetHash.Add("s_manufacturer_number", "manufacturerNumber")
                RetHash.Add("s_meta_description", "metaDescription")
                RetHash.Add("s_meta_title", "metaTitle")
                RetHash.Add("s_pack_unit", "packUnit")
                RetHash.Add("s_pack_unit_plural", "packUnitPlural")
                RetHash.Add("s_featureset", "featureSetId")
                RetHash.Add("s_product_manufacturer_id", "manufacturerId")
                RetHash.Add("s_product_media_id", "coverId")
                RetHash.Add("s_product_number", "productNumber")
                RetHash.Add("s_tax_id", "taxId")
                RetHash.Add("s_unit_id", "unitId")
                RetHash.Add("s_purchase_prices", "purchasePrices")
                '20210615
                RetHash.Add("z_purchase_price", "purchasePrice")
                RetHash.Add("z_purchase_unit", "purchaseUnit")
                RetHash.Add("z_reference_unit", "referenceUnit")
                '20220724
                RetHash.Add("b_guarantee_confirmed", "guaranteeConfirmed")
                RetHash.Add("i_guarantee_months", "guaranteeMonths")
                RetHash.Add("n_guarantee_months", "guaranteeMonths")

            Case "PRODUCTMANUFACTURER"
                RetHash.Add("d_created_at", "createdAt")
                RetHash.Add("d_updated_at", "updatedAt")
                RetHash.Add("s_meta_description", "metaDescription")
                RetHash.Add("s_meta_title", "metaTitle")
            Case "CATEGORY"
                RetHash.Add("b_display_nested_products", "displayNestedProducts")
                RetHash.Add("d_created_at", "createdAt")
                RetHash.Add("d_updated_at", "updatedAt")
                RetHash.Add("i_auto_increment", "autoIncrement")
                RetHash.Add("i_child_count", "childCount")
                RetHash.Add("n_after_category_id", "afterCategoryId")
                RetHash.Add("n_parent_id", "parentId")
                RetHash.Add("s_after_category_id", "afterCategoryId")
                RetHash.Add("s_cms_page_id", "cmsPageId")
                RetHash.Add("s_meta_description", "metaDescription")
                RetHash.Add("s_meta_title", "metaTitle")
                RetHash.Add("s_parent_id", "parentId")
                RetHash.Add("s_product_assignment_type", "productAssignmentType")
                RetHash.Add("s_slot_config", "slotConfig")
            ' Customer and customer address share one table. Here every key carries the s_ prefix.
            Case "CUSTOMER", "CUSTOMER_ADDRESS"
                '20200520 Ergänzung Alle Fremdschlüssel müssen in Shopware 6 als Feldname s_klein vorausgehen, das gilt auch für nicht matchende Felder 
                '20200520 (deklarierter verbotener Zugriff kann der Fall sein)
                'Wären eigentlich die Felder, die in der Customer_Address drin sind: country_id,country_state_id,customer_group_id,customer_number,
                'Ausreichen dürften additional_address_lin1/2,
                RetHash.Add("s_additional_address_line1", "additionalAddressLine1")
                RetHash.Add("s_additional_address_line2", "additionalAddressLine2")
                RetHash.Add("s_country_id", "countryId")
                RetHash.Add("s_country_state_id", "countryStateId")
                RetHash.Add("s_customer_group_id", "groupId")
                RetHash.Add("s_customer_number", "customerNumber")
                RetHash.Add("s_default_payment_method_id", "defaultPaymentMethodId")
                RetHash.Add("s_first_name", "firstName")
                RetHash.Add("s_language_id", "languageId")
                RetHash.Add("s_last_name", "lastName")
                RetHash.Add("s_phone_number", "phoneNumber")
                RetHash.Add("s_salutation_id", "salutationId")
                ' Adds the same 12 address fields for indexes 0 to 1000: 12 × 1001 = 12012 entries
                ' plus the 12 above, 12024 in all. The whole table is rebuilt on every call for
                ' these two tables.
                For Schleifenzähler1 As Integer = 0 To 1000 Step 1
                    RetHash.Add("s_addresses[" & Schleifenzähler1.ToString & "].additional_address_line1", "addresses" & "[" & Schleifenzähler1.ToString & "].additionalAddressLine1")
                    RetHash.Add("s_addresses[" & Schleifenzähler1.ToString & "].additional_address_line2", "addresses" & "[" & Schleifenzähler1.ToString & "].additionalAddressLine2")
                    RetHash.Add("s_addresses[" & Schleifenzähler1.ToString & "].country_id", "addresses" & "[" & Schleifenzähler1.ToString & "].countryId")
                    RetHash.Add("s_addresses[" & Schleifenzähler1.ToString & "].country_state_id", "addresses" & "[" & Schleifenzähler1.ToString & "].countryStateId")
                    ' The customer group field maps to groupId, not to a name derived from the
                    ' column.
                    RetHash.Add("s_addresses[" & Schleifenzähler1.ToString & "].customer_group_id", "addresses" & "[" & Schleifenzähler1.ToString & "].groupId")
                    RetHash.Add("s_addresses[" & Schleifenzähler1.ToString & "].customer_number", "addresses" & "[" & Schleifenzähler1.ToString & "].customerNumber")
                    RetHash.Add("s_addresses[" & Schleifenzähler1.ToString & "].default_payment_method_id", "addresses" & "[" & Schleifenzähler1.ToString & "].defaultPaymentMethodId")
                    RetHash.Add("s_addresses[" & Schleifenzähler1.ToString & "].first_name", "addresses" & "[" & Schleifenzähler1.ToString & "].firstName")
                    RetHash.Add("s_addresses[" & Schleifenzähler1.ToString & "].language_id", "addresses" & "[" & Schleifenzähler1.ToString & "].languageId")
                    RetHash.Add("s_addresses[" & Schleifenzähler1.ToString & "].last_name", "addresses" & "[" & Schleifenzähler1.ToString & "].lastName")
                    RetHash.Add("s_addresses[" & Schleifenzähler1.ToString & "].phone_number", "addresses" & "[" & Schleifenzähler1.ToString & "].phoneNumber")
                    RetHash.Add("s_addresses[" & Schleifenzähler1.ToString & "].salutation_id", "addresses" & "[" & Schleifenzähler1.ToString & "].salutationId")

                Next
        End Select
        Return RetHash
    End Function

    ''' <summary>
    ''' Daten eines Events anfülllen, der als JSON Objekt rüchgegeben wird
    ''' </summary>
    '''
    ''' '20200725 übergabe jetzt als SortedDictionary
    Public Function Shopware6_JsonObjectZusammenstellen(Zieltabelle As String, Json As Chilkat.JsonObject, Feldliste As SortedDictionary(Of String, Object)) As Chilkat.JsonObject

        ' Writes every entry of Feldliste as one member of the given Json object and returns that
        ' same object. The prefix of each name picks the JSON type. A name found in the match
        ' table uses the mapped member name, otherwise the two-character prefix is cut off.
        Dim RestHash As New Hashtable
        RestHash.Clear()
        Select Case Zieltabelle
            ' Other table names leave RestHash empty, so all their prefixed names are written
            ' without the prefix and without mapping.
            Case "PRODUCT", "PRODUCTMANUFACTURER", "CATEGORY", "CUSTOMER", "CUSTOMER_ADDRESS"
                RestHash = GetRestFelderMatchTabelle(Zieltabelle)
        End Select

        '20200625 schleife über alle Elemente des Hashtable 
        For Each KeyValue As KeyValuePair(Of String, Object) In Feldliste
            Dim Feldname As String = KeyValue.Key
            ' Names starting with "@" lose their first five characters, so "@1234s_meta_title" is
            ' handled as "s_meta_title".
            If Feldname.StartsWith("@") Then
                Feldname = Mid(Feldname, 6)
            End If

            '20211221: Überprüfung ob die Zielfelder auch in der Match-Tabelle oder mit dem richtigen Präfix versehen vorhanden sind 
            If Len(Feldname) > 2 Then
                ' Warns about a name that has an underscore after its prefix, is not a custom
                ' field and is missing from the match table. For example "s_foo_bar" would be sent
                ' as "foo_bar". The field is still written.
                If Mid(Feldname, 3).Contains("_") And Feldname.ToLower.ToString.Contains("custom:") = False And Feldname.ToLower.ToString.Contains("customfields.") = False Then
                    If RestHash.Contains(Feldname.ToLower) = False Then
                        Protokoll.WriteEntryProcedure("Zieltabelle: " & Zieltabelle & " Der Feldname (" & Feldname & ") enthält ein Unterstrich - er wurde aber nicht in der Matchtabelle gefunden - das kann Probleme geben!", 999)
                    End If
                End If
            End If

            'Hier ist sowohl der Wert als auch der Feldname auszulesen 
            If Zieltabelle = "PRODUCT" AndAlso Feldname.ToLower = "s_custom_search_keywords" Then
                '20200817: s_ruf zusammenbauen
                Dim Schlüsselwort_array As String()
                Dim einzelwort As String
                Dim anzahlkeywords As Integer
                anzahlkeywords = 0
                ' An empty value sends an empty array, so existing keywords in the shop are
                ' replaced by none.
                If KeyValue.Value.ToString.Trim = "" Then
                    Json.UpdateNewArray("customSearchKeywords")
                Else
                    ' Each comma-separated part becomes one array element without trimming: "a, b"
                    ' gives "a" and " b".
                    Schlüsselwort_array = KeyValue.Value.ToString.Split(",")
                    If Schlüsselwort_array.Length = 0 Then
                        Json.UpdateNewArray("customSearchKeywords")
                    Else
                        For Each einzelwort In Schlüsselwort_array
                            Json.UpdateString("customSearchKeywords" & "[" & anzahlkeywords.ToString & "]", einzelwort)
                            anzahlkeywords += 1
                        Next
                    End If
                End If
            ElseIf Zieltabelle = "CUSTOMER" AndAlso Feldname.ToLower = "s_vat_ids" Then
                'customer.vatIds
                Dim einzelwort As String
                Dim anzahlkeywords As Integer
                anzahlkeywords = 0
                ' VAT ids follow the same rules as the search keywords: empty gives an empty
                ' array, otherwise one element per comma-separated part.
                If KeyValue.Value.ToString.Trim = "" Then
                    Json.UpdateNewArray("vatIds")
                Else
                    Dim Schlüsselwort_array = KeyValue.Value.ToString.Split(",")
                    If Schlüsselwort_array.Length = 0 Then
                        Json.UpdateNewArray("vatIds")
                    Else
                        For Each einzelwort In Schlüsselwort_array
                            Json.UpdateString("vatIds" & "[" & anzahlkeywords.ToString & "]", einzelwort)
                            anzahlkeywords += 1
                        Next
                    End If
                End If
            Else
                ' b_ values count as true only for "true" in any case or "1". Every other value,
                ' including "yes" or an empty string, sends false.
                If Feldname.ToLower.StartsWith("b_") Then
                    If RestHash.Contains(Feldname.ToLower) Then
                        If KeyValue.Value.ToString.ToLower = "true" Or KeyValue.Value.ToString = "1" Then Json.UpdateBool(RestHash(Feldname.ToLower).ToString, True) Else Json.UpdateBool(RestHash(Feldname.ToLower).ToString, False)
                    Else
                        If KeyValue.Value.ToString.ToLower = "true" Or KeyValue.Value.ToString = "1" Then Json.UpdateBool(Mid(Feldname, 3), True) Else Json.UpdateBool(Mid(Feldname, 3), False)
                    End If
                ElseIf Feldname.ToLower.StartsWith("i_") Then
                    If RestHash.Contains(Feldname.ToLower) Then
                        ' i_ values go through CInt. Text that is not a number throws, and this
                        ' method does not catch it.
                        Json.UpdateInt(RestHash(Feldname.ToLower).ToString, CInt(KeyValue.Value.ToString))
                    Else
                        Json.UpdateInt(Mid(Feldname, 3), CInt(KeyValue.Value.ToString))
                    End If
                ElseIf Feldname.ToLower.StartsWith("n_") Then
                    'Nullwerte zulassen, die nur für den Wert stehen 
                    If RestHash.Contains(Feldname.ToLower) Then
                        ' n_ fields ignore their value and always send JSON null.
                        Json.UpdateNull(RestHash(Feldname.ToLower).ToString)
                    Else
                        Json.UpdateNull(Mid(Feldname, 3))
                    End If
                ElseIf Feldname.ToLower.StartsWith("d_") Then
                    If RestHash.Contains(Feldname.ToLower) Then
                        ' d_ values are sent as strings exactly as given, with no date conversion.
                        Json.UpdateString(RestHash(Feldname.ToLower).ToString, KeyValue.Value.ToString)
                    Else
                        Json.UpdateString(Mid(Feldname, 3), KeyValue.Value.ToString)
                    End If
                ElseIf Feldname.ToLower.StartsWith("z_") Then
                    If RestHash.Contains(Feldname.ToLower) Then
                        ' z_ values get a decimal comma turned into a dot, so "12,50" is sent as
                        ' the number 12.50.
                        Json.UpdateNumber(RestHash(Feldname.ToLower).ToString, Replace(KeyValue.Value.ToString, ",", "."))
                    Else
                        Json.UpdateNumber(Mid(Feldname, 3), Replace(KeyValue.Value.ToString, ",", "."))
                    End If
                Else
                    ' Names without any known prefix, such as custom field paths, are used
                    ' verbatim as the JSON member path.
                    If Left(Feldname.ToLower, 2) <> "s_" Then
                        Json.UpdateString(Feldname, KeyValue.Value.ToString)
                    Else
                        If RestHash.Contains(Feldname.ToLower) Then
                            Json.UpdateString(RestHash(Feldname.ToLower).ToString, KeyValue.Value.ToString)
                        Else
                            Json.UpdateString(Mid(Feldname, 3), KeyValue.Value.ToString)
                        End If
                    End If
                End If
            End If
        Next

        Return Json
    End Function
    ''' <summary>
    ''' Writes created_at and updated_at straight into the MySQL table and its _translation table
    ''' for one record given as a hex id. 01.01.1923 01:02:03 means "leave this column alone": only
    ''' dates other than that are written, and if both are that value nothing is written.
    ''' </summary>
    Public Sub Shopware6_Updated_Created_DatumAktualisieren(SW6Tabelle As Shopware6_Tabellennamen, CreatedAt As Date, UpdatedAt As Date, DatensatzID As String)
        Dim TabellenName As String = ""
        Select Case SW6Tabelle
            Case Shopware6_Tabellennamen.CATEGORY
                TabellenName = "category"
            Case Shopware6_Tabellennamen.PRODUCT
                TabellenName = "product"
            Case Shopware6_Tabellennamen.PRODUCTMANUFACTURER
                TabellenName = "product_manufacturer"
        End Select

        'Die Datensatz-ID darf nur aus Hexadezimalzeichen bestehen
        If Not IsNothing(DatensatzID) AndAlso Not Regex.IsMatch(DatensatzID, "^[0-9A-Fa-f]*$") Then Exit Sub

        ' A value outside the enum leaves TabellenName empty and skips all updates. A Nothing or
        ' empty id passes the hex check above.
        If Not TabellenName = "" Then
            ' The Date arguments are compared with a string literal, which VB converts to a Date
            ' for the comparison.
            If Not CreatedAt = "01.01.1923 01:02:03" And Not UpdatedAt = "01.01.1923 01:02:03" Then
                ' Dates are formatted as yyyy-MM-dd HH:mm:ss for MySQL, and unhex turns the hex id
                ' back into the binary key.
                MySQLExecuteSQLNonQuery("update " & TabellenName & " set created_at='" & CreatedAt.ToString("yyyy-MM-dd HH:mm:ss") & "', updated_at='" &
                         UpdatedAt.ToString("yyyy-MM-dd HH:mm:ss") & "' where id=unhex('" & DatensatzID & "');", False)
                ' Translation rows are matched by <table>_id, for example
                ' product_translation.product_id, so every language row of the record gets the
                ' same timestamps.
                MySQLExecuteSQLNonQuery("update " & TabellenName & "_translation set created_at='" & CreatedAt.ToString("yyyy-MM-dd HH:mm:ss") & "', updated_at='" &
                         UpdatedAt.ToString("yyyy-MM-dd HH:mm:ss") & "' where " & TabellenName & "_id=unhex('" & DatensatzID & "');", False)
            ElseIf CreatedAt = "01.01.1923 01:02:03" And Not UpdatedAt = "01.01.1923 01:02:03" Then
                ' Only updated_at is given, so created_at stays as stored in both tables.
                MySQLExecuteSQLNonQuery("update " & TabellenName & " set updated_at='" &
                                        UpdatedAt.ToString("yyyy-MM-dd HH:mm:ss") & "' where id=unhex('" & DatensatzID & "');", False)
                MySQLExecuteSQLNonQuery("update " & TabellenName & "_translation set updated_at='" &
                         UpdatedAt.ToString("yyyy-MM-dd HH:mm:ss") & "' where " & TabellenName & "_id=unhex('" & DatensatzID & "');", False)
            ElseIf Not CreatedAt = "01.01.1923 01:02:03" And UpdatedAt = "01.01.1923 01:02:03" Then
                ' Only created_at is given, so updated_at stays as stored in both tables.
                MySQLExecuteSQLNonQuery("update " & TabellenName & " set created_at='" & CreatedAt.ToString("yyyy-MM-dd HH:mm:ss") & "' where id=unhex('" & DatensatzID & "');", False)
                MySQLExecuteSQLNonQuery("update " & TabellenName & "_translation set created_at='" & CreatedAt.ToString("yyyy-MM-dd HH:mm:ss") & "' where " & TabellenName & "_id=unhex('" & DatensatzID & "');", False)
            End If
        End If

    End Sub
    ''' <summary>
    ''' Alle Integer Felder auslesen und in eine globale Liste übertragen 
    ''' </summary>
    Public Sub CustomFields_Get_Alle_Integer_Felder_Einlesen()
        ' Fills CustomFields_Alle_Integer_Felder from custom_field rows of type 'int'. Names are
        ' lower-cased so lookups must use lower case too.
        Dim SQLCommand As String
        SQLCommand = "select `name` from custom_field where custom_field.type='int';"
        MySQLFillDataset("custom_field", 16, "", SQLCommand, "")
        ' The list is cleared even when the query fails, so a failed read leaves it empty rather
        ' than stale.
        CustomFields_Alle_Integer_Felder.Clear()
        If Not IsNothing(MySQLDataset.Tables("custom_field")) Then
            For Each ROWIntegerFeld As DataRow In MySQLDataset.Tables("custom_field").Rows
                CustomFields_Alle_Integer_Felder.Add(ROWIntegerFeld("name").ToString.ToLower)
            Next
        End If
    End Sub
    ''' <summary>
    ''' Alle Boolean Felder auslesen und in eine globale Liste übertragen 
    ''' </summary>
    Public Sub CustomFields_Get_Alle_Boolean_Felder_Einlesen()
        ' Same pattern as the integer list, for type 'bool'. Both subs fill the dataset table
        ' named "custom_field".
        Dim SQLCommand As String
        SQLCommand = "select `name` from custom_field where custom_field.type='bool';"
        MySQLFillDataset("custom_field", 16, "", SQLCommand, "")
        CustomFields_Alle_Boolean_Felder.Clear()
        If Not IsNothing(MySQLDataset.Tables("custom_field")) Then
            For Each ROWBooleanFeld As DataRow In MySQLDataset.Tables("custom_field").Rows
                CustomFields_Alle_Boolean_Felder.Add(ROWBooleanFeld("name").ToString.ToLower)
            Next
        End If
    End Sub

    ''' <summary>
    ''' Public according UTC Timestring in global Variable UTCZeitDifferenz - starts with + or - 
    ''' </summary>
    Public UTCZeitDifferenz As String
    ''' <summary>
    ''' Works out the whole-hour offset between local time and the database's UTC_TIMESTAMP().
    ''' Returns "!" when there is no database connection, "+00:00" when anything throws, and
    ''' otherwise "+HH:00" or "-HH:00".
    ''' </summary>
    Public Function Shopware6_GetUTCTimeDifference() As String
        Try
            Dim sqlUTC As String = "SELECT date_format(UTC_TIMESTAMP(), '%Y-%m-%d %H:%i:%s');"

            If Not MdlSCSWFlex6.Mysql_CheckTableState() Then
                Protokoll.WriteErrorEntry("UTC-Check fehlgeschlagen: Keine DB-Verbindung.")
                Return "!"
            End If

            ' The UTC time is read from the database server, so the offset is measured against the
            ' database clock and not against a local UTC conversion.
            Dim utcFromDb As Date = MySQLGetDateVALUE(sqlUTC)

            'Lokale Zeit zur Sicherheit frisch holen
            Dim timeNow As DateTime = DateTime.Now

            ' Minutes divided by 60 and rounded by CInt: 120 minutes give 2, and 150 minutes give
            ' 2 because of banker's rounding.
            Dim stunden As Integer = CInt(((timeNow - utcFromDb).TotalMinutes) / 60)
            ' Local time ahead of UTC gives a negative sign. Local 14:00 against UTC 12:00 gives
            ' 2, then -2 and "-02:00". Local 07:00 against UTC 12:00 gives -5, then 5 and
            ' "+05:00".
            If timeNow > utcFromDb Then
                stunden *= -1
            Else
                stunden = Math.Abs(stunden)
            End If
            ' Two-digit hours with a sign, such as "-02:00" or "+10:00". Zero becomes "+00:00".
            Dim OstWestzeit As String = $"{If(stunden >= 0, "+", "-")}{Math.Abs(stunden):00}:00"

            Protokoll.WriteEntry($"Lokale Zeit: {timeNow}, DB-UTC: {utcFromDb}, Versatz: {OstWestzeit}", 10)
            Return OstWestzeit
        Catch ex As Exception
            Protokoll.WriteErrorEntry("Fehler bei UTC-Differenzermittlung: " & ex.Message)
            ' On an exception the result is "+00:00", unlike the "!" returned when there is no
            ' connection, so callers see the two failures differently.
            Return "+00:00"
        End Try
    End Function


    ''' <summary>
    ''' Measures the shop clock by creating a tax record, reading its created_at from the database,
    ''' comparing it with Now and deleting the record again. Returns "+HH:00" or "-HH:00", "+00:00"
    ''' when no whole hour fits, and "!" when the tax cannot be created or a leftover cannot be
    ''' deleted.
    ''' </summary>
    Public Function Shopware6_GetUTCTimeDifference_Sicherung20260815() As String
        Dim Datensatznummer As Guid
        Datensatznummer = Guid.NewGuid
        Protokoll.WriteEntry("Um die Uhrzeit des Servers bei dem der Shop liegt herauszufinden wird eine neue Steuer im Shop angelegt - dann die Uhrzeitdifferenz gemessen, dann wird die Steuer wieder gelöscht.", 10)
        ' A leftover tax with the name in this query is deleted first. If that delete returns
        ' anything but "", the method stops with "!".
        Dim SteuerID As String = MySQLGetStringVALUE("Select hex(id) from tax where  `tax`.`name`='SHOPCONNECT';")
        If Not IsNothing(SteuerID) Then
            If Not SteuerID = "" Then
                If Not MdlShopware6Rest_Tax.Shopware6_Tax_Delete(SteuerID) = "" Then
                    Protokoll.WriteEntry("Beim Versuch eine zu Diagnosezwecken angelegte Steuer im Shop wieder zu löschen gab es einen Fehler!", 999)
                    Return "!"
                End If
            End If
        End If
        ' The new tax id is the GUID as 32 lower-case hex characters without dashes, which is the
        ' form unhex expects in the query below.
        SteuerID = Replace(Datensatznummer.ToString, "-", "").ToLower
        ' Only the return value "!" counts as a failed insert here.
        If MdlShopware6Rest_Tax.Shopware6_Tax_Insert(SteuerID) = "!" Then
            Protokoll.WriteErrorEntry("Es gab einen Fehler beim Versuch eine neue Steuer für Diagnosezwecke anzulegen.")
            Return "!"
        End If
        ' created_at is read as dd.mm.yyyy hh:mm:ss text and converted to a Date by
        ' MySQLGetDateVALUE.
        Dim Datenbankzeit As Date = MySQLGetDateVALUE("Select date_format(created_at,'%d.%m.%Y %H:%i:%S') from tax where tax.id=unhex('" & SteuerID & "');")
        Dim Milisekunden As Long
        Dim Zeitpunkt = Now
        ' The comparisons below expect this difference in steps of 3600 per hour, so 7200 means
        ' two hours.
        Milisekunden = ZeitdifferenzZweiUhrzeiten(Zeitpunkt, Datenbankzeit)
        Protokoll.WriteEntry("Erkannte lokale Uhrzeit: " & Zeitpunkt.ToString & ", erkannte Shop-Uhrzeit: " & Datenbankzeit.ToString & ", erkannte Zeitdifferenz: " & Milisekunden.ToString, 10)
        ' The diagnostic tax is deleted again. The result of this delete is not checked.
        MdlShopware6Rest_Tax.Shopware6_Tax_Delete(SteuerID)

        Dim OstWestzeit As String
        Dim StundenDifferenz As Integer
        ' Each branch accepts values within 199 of an hour multiple: 7290 differs from 7200 by 90
        ' and gives 2. The value itself is compared, not its absolute value, so only a positive
        ' difference can match.
        If Math.Abs(Milisekunden - 0) < 200 Then
            StundenDifferenz = 0
            Protokoll.WriteEntry("Die Zeitverschiebung beträgt: " & StundenDifferenz.ToString & " Stunden.", 10)
        ElseIf Math.Abs(Milisekunden - 3600) < 200 Then
            StundenDifferenz = 1
            Protokoll.WriteEntry("Die Zeitverschiebung beträgt: " & StundenDifferenz.ToString & " Stunden.", 10)
        ElseIf Math.Abs(Milisekunden - 7200) < 200 Then
            StundenDifferenz = 2
            Protokoll.WriteEntry("Die Zeitverschiebung beträgt: " & StundenDifferenz.ToString & " Stunden.", 10)
        ElseIf Math.Abs(Milisekunden - 10800) < 200 Then
            StundenDifferenz = 3
            Protokoll.WriteEntry("Die Zeitverschiebung beträgt: " & StundenDifferenz.ToString & " Stunden.", 10)
        ElseIf Math.Abs(Milisekunden - 14400) < 200 Then
            StundenDifferenz = 4
            Protokoll.WriteEntry("Die Zeitverschiebung beträgt: " & StundenDifferenz.ToString & " Stunden.", 10)
        ElseIf Math.Abs(Milisekunden - 18000) < 200 Then
            StundenDifferenz = 5
            Protokoll.WriteEntry("Die Zeitverschiebung beträgt: " & StundenDifferenz.ToString & " Stunden.", 10)
        ElseIf Math.Abs(Milisekunden - 21600) < 200 Then
            StundenDifferenz = 6
            Protokoll.WriteEntry("Die Zeitverschiebung beträgt: " & StundenDifferenz.ToString & " Stunden.", 10)
        ElseIf Math.Abs(Milisekunden - 25200) < 200 Then
            StundenDifferenz = 7
            Protokoll.WriteEntry("Die Zeitverschiebung beträgt: " & StundenDifferenz.ToString & " Stunden.", 10)
        ElseIf Math.Abs(Milisekunden - 28800) < 200 Then
            StundenDifferenz = 8
            Protokoll.WriteEntry("Die Zeitverschiebung beträgt: " & StundenDifferenz.ToString & " Stunden.", 10)
        ElseIf Math.Abs(Milisekunden - 32400) < 200 Then
            StundenDifferenz = 9
            Protokoll.WriteEntry("Die Zeitverschiebung beträgt: " & StundenDifferenz.ToString & " Stunden.", 10)
        ElseIf Math.Abs(Milisekunden - 36000) < 200 Then
            StundenDifferenz = 10
            Protokoll.WriteEntry("Die Zeitverschiebung beträgt: " & StundenDifferenz.ToString & " Stunden.", 10)
        ElseIf Math.Abs(Milisekunden - 39600) < 200 Then
            StundenDifferenz = 11
            Protokoll.WriteEntry("Die Zeitverschiebung beträgt: " & StundenDifferenz.ToString & " Stunden.", 10)
        ElseIf Math.Abs(Milisekunden - 43200) < 200 Then
            StundenDifferenz = 12
            Protokoll.WriteEntry("Die Zeitverschiebung beträgt: " & StundenDifferenz.ToString & " Stunden.", 10)
        Else
            ' 100 marks "no whole hour found" and always ends in the Case Else below.
            StundenDifferenz = 100
        End If
        ' Local time later than the database time makes the offset negative, the same sign rule as
        ' in Shopware6_GetUTCTimeDifference.
        If Zeitpunkt > Datenbankzeit Then StundenDifferenz *= -1

        ' Pads to two digits with a sign: -11 gives "-11:00", -3 gives "-03:00", 4 gives "+04:00".
        ' ±100 gives "+00:00" with an error entry.
        Select Case StundenDifferenz
            Case -12, -11, -10
                OstWestzeit = StundenDifferenz.ToString & ":00"
            Case -9, -8, -7, -6, -5, -4, -3, -2, -1
                OstWestzeit = "-0" & Math.Abs(StundenDifferenz).ToString & ":00"
            Case 0, 1, 2, 3, 4, 5, 6, 7, 8, 9
                OstWestzeit = "+0" & StundenDifferenz.ToString & ":00"
            Case 10, 11, 12
                OstWestzeit = "+" & StundenDifferenz.ToString & ":00"
            Case Else
                OstWestzeit = "+00:00"
                Protokoll.WriteErrorEntry("Die Zeitverschiebung konnte nicht ermittelt werden. Uhrzeit aktuell: " & Zeitpunkt.ToString & " Uhrzeit in der Datenbank: " & Datenbankzeit.ToString & ": erkannte Zeitverschiebung: " & StundenDifferenz.ToString)
        End Select
        Protokoll.WriteEntry("zurückgegebene Zeitverschiebung:" & StundenDifferenz.ToString, 10)
        Return OstWestzeit
    End Function

    '''<summary>
    'Checkt das Ergebnis vom letzten Lauf - also den <b>Response Body</b> - und gibt entsprechende Fehlermeldungen zurück 
    ''' 20210618 FRAMEWORK__WRITE_CONSTRAINT_VIOLATION
    ''' </summary>
    ''' <param name="Responsebody">Der Response Body im Klartext</param>
    ''' <returns>"" beim erfolgreichen Durchlauf oder einen Fehlertext "!" beim Fehler</returns>
    Public Function Shopware6_API_CheckResponseBody(Responsebody As String) As String
        ' Looks for two known error patterns in a response body and builds hint lines for the
        ' user. Returns "" when neither is found, otherwise one or two lines joined together.
        Dim ResponseString As String
        Dim ZiElFELDNAME As String

        ResponseString = ""
        ' The presence check ignores case, but the extraction searches for "FOREIGN KEY (" in
        ' exactly this case.
        If Responsebody.ToLower.Contains("a foreign key constraint fails") Then
            ' Takes the text from "FOREIGN KEY (" up to and including the first ")" after it. A
            ' body containing "FOREIGN KEY (`tax_id`) REFERENCES ..." gives "FOREIGN KEY
            ' (`tax_id`)".
            ZiElFELDNAME = Mid(Responsebody, InStr(Responsebody, "FOREIGN KEY ("))
            ZiElFELDNAME = Left(ZiElFELDNAME, InStr(ZiElFELDNAME, ")"))
            ResponseString = "--  !!! -- Prüfen Sie das Feld: " & ZiElFELDNAME & " das verweist auf einen Wert, den es gar nicht gibt!" & vbCrLf
        End If
        ' The code is searched case-sensitively, and this hint is appended after any foreign-key
        ' hint.
        If Responsebody.Contains("FRAMEWORK__WRITE_CONSTRAINT_VIOLATION") Then
            ' Takes the text from pointer" up to the first "}" and strips quotes, backslashes,
            ' "/0" and slashes. pointer":"\/0\/taxId" becomes pointer:\/0\/taxId, then
            ' pointer:/0/taxId, then pointer:/taxId, and finally pointer:taxId.
            ZiElFELDNAME = Mid(Responsebody, InStr(Responsebody, "pointer" & """"))
            If ZiElFELDNAME.Contains("}") Then ZiElFELDNAME = Left(ZiElFELDNAME, InStr(ZiElFELDNAME, "}") - 1)
            ZiElFELDNAME = ZiElFELDNAME.Replace("""", "")
            ZiElFELDNAME = ZiElFELDNAME.Replace("\", "")
            ZiElFELDNAME = ZiElFELDNAME.Replace("/0", "")
            ZiElFELDNAME = ZiElFELDNAME.Replace("/", "")
            ResponseString &= "--  !!! -- Eine falsche Referenzierung scheint vorhanden zu sein - prüfen Sie die Feldzuweisung in diesem Feld: " & ZiElFELDNAME & vbCrLf
        End If

        Return ResponseString
    End Function


End Module
