''' <summary>
''' Sends media and order-document requests to a Shopware 6 Admin API through the shared ChilkatRest
''' client, and writes some outcomes into the local MySQL media tables. Each request function reads
''' the shop address and fetches an access token. It then waits on the shared REST_EXECUTE flag
''' under REST_EXECUTE_Lock, sends, clears the flag, and repeats a pass while its token or
''' connection error counter stays below three. Media_BlankoInsert creates an empty medium under a
''' caller-chosen id, Media_Upload posts the file into it, and Media_Update patches its fields;
''' Media_Upload calls Media_Delete to remove the medium on any failure. Results are "" for success,
''' "!" for failure, or the markers "DOPPELT", "BEREITSVORHANDEN" or a document id.
''' </summary>
Module MdlShopware6Rest_Media


    ''' <summary>
    ''' Creates an empty medium with the given id in the given media folder by POSTing both ids,
    ''' lowercased, to /media. Returns "" when the call succeeds with an empty body and "!"
    ''' otherwise. On a 400 or 500 reply that carries a body, it deletes the medium once, through
    ''' the API and from the local tables, and then posts again. A second such reply ends in "!".
    ''' The id must be a hex string, because the cleanup SQL passes it to unhex.
    ''' </summary>
    Public Function Shopware6_Media_BlankoInsert(id As String, mediaFolderId As String) As String

        Dim JSONRoot As New Chilkat.JsonObject()
        Dim success As Boolean
        Dim ResponseBody As New Chilkat.StringBuilder
        Dim RequestBody As New Chilkat.StringBuilder
        Dim tmpErg As String
        ' Counts cleanup-and-retry rounds after a 400 or 500 reply; the test blwdhlg < 1 allows
        ' exactly one such round per call.
        Dim blwdhlg As Integer = 0
        Dim i As Integer
        ' Per-call counter for token and connection errors. Each detected error adds one, and the
        ' pass is repeated only while the counter is below 3. On the third error the reply is
        ' evaluated normally instead.
        Dim AccessTokenError As Integer = 0
        Dim base_uri As String


        ' The shop address comes from the program parameters and is reduced by
        ' ExtractAbsolutePathfromURL. Every endpoint in this module is built as base_uri & "/api"
        ' & SWApiVersion & path.
        Dim Shopadresse As String = FBHashGetProgrammParameter("SHOPADRESSE", FBProgramParameterType.STRING).ToString
        base_uri = ExtractAbsolutePathfromURL(Shopadresse)

        ' Each pass fetches a token and rebuilds the request. A pass ends by Continue Do (retry),
        ' GoTo OKAY, or GoTo FEHLER. After a 400/500 cleanup it instead falls through to Loop,
        ' which posts a second time.
        Do
            ' A failed token fetch ends the call at once with "!", without sending anything.
            If Shopware6_APIGetAccessToken(AccessTokenError) = False Then
                tmpErg = "-- Mediumgerüst: Ein Fehler ist aufgetreten beim Versuch einen API Zugriffstoken zu bekommen."
                GoTo FEHLER
            End If

            JSONRoot.Clear()
            RequestBody.Clear()
            ' AddStringAt with index -1 appends at the end of the object, so the body holds id and
            ' then mediaFolderId. Clearing JSONRoot first keeps a repeated pass from adding
            ' duplicate members.
            JSONRoot.AddStringAt(-1, "id", id.ToLower)
            JSONRoot.AddStringAt(-1, "mediaFolderId", mediaFolderId.ToLower)

            RequestBody.Clear()
            JSONRoot.EmitSb(RequestBody)
            Dim postlink As String = base_uri & "/api" & SWApiVersion & "/media"
            ' The URL and JSON body are logged at level 10 before the shared client is claimed.
            Protokoll.WriteEntry("-- Shopware6_Media_BlankoInsert: " & postlink & vbNewLine & RequestBody.ToString, 10)

            ' Waits for another request to clear REST_EXECUTE, sleeping 0, 1, 2 … 499 ms in turn.
            ' After 500 rounds (124,750 ms, about two minutes, in total) it stops waiting and
            ' claims the flag anyway. The wait runs while holding REST_EXECUTE_Lock, so other
            ' callers block at the SyncLock instead of polling the flag.
            i = 0
            SyncLock REST_EXECUTE_Lock
                Do While REST_EXECUTE = True And i < 500
                    System.Threading.Thread.Sleep(i)
                    i = i + 1
                Loop
                ' Marks the shared ChilkatRest client as busy; the flag is cleared right after the
                ' request returns, whatever its outcome.
                REST_EXECUTE = True
            End SyncLock

            ' Headers stay on the shared ChilkatRest object between calls. Content-Type is
            ' therefore removed before it is added again, and any sw-language-id left by
            ' Media_Update is dropped so the insert carries no language header.
            ChilkatRest.RemoveHeader("Content-Type")
            ChilkatRest.AddHeader("Content-Type", "application/json")
            ChilkatRest.AddHeader("Accept", "application/vnd.api+json")
            ChilkatRest.RemoveHeader("sw-language-id")
            ' FullRequestSb returns True when the HTTP exchange completes and writes the reply
            ' body into ResponseBody. True together with an empty body is the success signal
            ' tested below.
            success = ChilkatRest.FullRequestSb("POST", postlink, RequestBody, ResponseBody)
            REST_EXECUTE = False

            ' A token-related message in the body, matched case-insensitively, starts a new pass,
            ' and so a new token request, while fewer than three errors have been counted. On the
            ' third error the pass continues into the normal evaluation, which reports the body as
            ' an error.
            If ResponseBody.ToString.ToLower.Contains("access token is invalid") Or
            ResponseBody.ToString.ToLower.Contains("authorization required") Then
                AccessTokenError = AccessTokenError + 1
                If AccessTokenError < 3 Then
                    Continue Do
                End If
            End If

            ' ChilkatRest_CheckLastErrors inspects the client's LastErrorText together with the
            ' counter. When it returns True, the same counter is raised and the pass is repeated
            ' while it stays below 3.
            If ChilkatRest_CheckLastErrors(ChilkatRest.LastErrorText, AccessTokenError) = True Then
                AccessTokenError = AccessTokenError + 1 : If AccessTokenError < 3 Then Continue Do
            End If

            ' success False means the exchange itself failed. The log text collects request,
            ' response, URL, status code and the client's error text before "!" is returned.
            If success = False Then
                tmpErg = "-- Fehler beim Anlegen eines Mediumgerüstes: (APISUCCESS)" & vbNewLine
                tmpErg = tmpErg & "Request: " & RequestBody.ToString & vbNewLine
                tmpErg = tmpErg & "Response: " & ResponseBody.ToString & vbNewLine
                tmpErg = tmpErg & "Post: " & base_uri & "/api" & SWApiVersion & "/media" & vbNewLine
                tmpErg = tmpErg & "ResponseStatusCode: " & ChilkatRest.ResponseStatusCode.ToString
                tmpErg = tmpErg & ChilkatRest.LastErrorText
                GoTo FEHLER
            Else
                ' Only an empty reply body counts as a created medium; any text returned here is
                ' treated as an error description.
                If ResponseBody.ToString.Trim = "" Then
                    GoTo OKAY
                Else
                    tmpErg = "-- Fehler beim Anlegen eines Mediumgerüstes: (RESPONSE erhalten)" & vbNewLine
                    tmpErg = tmpErg & "Request: " & RequestBody.ToString & vbNewLine
                    ' Shopware6_API_CheckResponseBody adds its own text about the body to the log
                    ' message.
                    tmpErg = tmpErg & Shopware6_API_CheckResponseBody(ResponseBody.ToString)
                    tmpErg = tmpErg & "Response: " & ResponseBody.ToString & vbNewLine
                    tmpErg = tmpErg & "Post: " & base_uri & "/api" & SWApiVersion & "/media" & vbNewLine
                    tmpErg = tmpErg & "ResponseStatusCode: " & ChilkatRest.ResponseStatusCode.ToString
                    ' Example: on a first 400 reply blwdhlg is 0, so the medium is removed via the
                    ' API and locally, blwdhlg becomes 1, and the loop posts again. A second 400
                    ' finds blwdhlg = 1 and goes to FEHLER with the full log text. Other status
                    ' codes go straight to FEHLER.
                    If (ChilkatRest.ResponseStatusCode = 500 Or ChilkatRest.ResponseStatusCode = 400) And blwdhlg < 1 Then

                        ' Shopware6_Media_Delete sends DELETE only when the id still exists in the
                        ' local media table. The API delete must therefore run before the local
                        ' media and media_translation rows are removed; in the reverse order no
                        ' request would be sent.
                        Shopware6_Media_Delete(id)
                        MySQLExecuteSQLNonQuery("delete from media where id=unhex('" & SqlText(id) & "');", False)
                        MySQLExecuteSQLNonQuery("delete from media_translation where media_id=unhex('" & SqlText(id) & "');", False)
                        blwdhlg = blwdhlg + 1
                    Else
                        tmpErg = tmpErg & ChilkatRest.LastErrorText
                        GoTo FEHLER
                    End If

                End If
            End If

        Loop

OKAY:
        Shopware6_Media_BlankoInsert = ""
        Exit Function

FEHLER:
        ' Writes the assembled text as an error entry and returns "!" to the caller.
        Protokoll.WriteErrorEntry("-- Shopware6_Media_BlankoInsert:" & tmpErg)
        Shopware6_Media_BlankoInsert = "!"

    End Function

    ''' <summary>
    ''' Uploads a local file as the binary content of the existing medium mediaid, via POST
    ''' /_action/media/{id}/upload with extension and fileName query values. Returns "" on status
    ''' 200 or 204. Returns "DOPPELT" when the reply names CONTENT__MEDIA_DUPLICATED_FILE_NAME or
    ''' when a failed request carries status 204, and "!" for all other failures. Every failure
    ''' path, including a missing file or a rejected extension, ends in FEHLER, which also deletes
    ''' the medium mediaid.
    ''' </summary>
    Public Function Shopware6_Media_Upload(Dateiname As String, mediaid As String) As String


        ' Result for the FEHLER exit: "!" or "DOPPELT".
        Dim punr As String

        ' Comma-separated list of accepted extensions. Each is compared in lowercase after the
        ' leading dot has been removed from the file's extension.
        Dim Shopware6Extensions As String = "jpg,jpeg,png,webp,gif,svg,bmp,tiff,tif,eps,webm,mkv,flv,ogv,ogg,mov,mp4,avi,wmv,pdf,aac,mp3,wav,flac,oga,wma,txt,doc"


        Dim dateiendung As String
        Dim neuerdateiname As String
        Dim fehler As String
        Dim AccessTokenError As Integer = 0
        Dim RequestSuccessful As Boolean
        Dim responseText As String
        ' Chilkat stream that is bound to the file once before the loop and reused as the request
        ' body on every pass.
        Dim stream As New Chilkat.Stream()
        Dim i As Integer
        Dim base_uri As String

        Dim Shopadresse As String = FBHashGetProgrammParameter("SHOPADRESSE", FBProgramParameterType.STRING).ToString
        base_uri = ExtractAbsolutePathfromURL(Shopadresse)

        ' The loop rebuilds the link with its query text on every pass.
        Dim postlink As String = base_uri & "/api" & SWApiVersion & "/_action/media/" & mediaid & "/upload?"

        ' A missing file is rejected before any request is made; FEHLER still calls
        ' Shopware6_Media_Delete for mediaid.
        If System.IO.File.Exists(Dateiname) = False Then
            fehler = "Media_Upload: -- Die Datei: " & Dateiname & " sollte als File in den Shop übertragen werden - die Datei existiert aber nicht."
            punr = "!"
            GoTo FEHLER
        Else
            Protokoll.WriteEntry("Media_Upload: Uploadversuch dieser Datei: " & Dateiname, 10)
        End If

        ' GetExtension includes the dot, so a length of 4 or 5 means a three- or four-letter
        ' extension. "Bild.jpeg" gives ".jpeg" (5) and passes. "Scan.ai" gives ".ai" (3), and a
        ' file with no extension gives "" (0); both are rejected here. Mid(…, 2) then drops the
        ' dot.
        dateiendung = System.IO.Path.GetExtension(Dateiname)
        If dateiendung.Length <> 4 And dateiendung.Length <> 5 Then
            fehler = "Media_Upload -- Die gefundene Dateiendung dieser Datei: " & Dateiname & " ist: " & dateiendung.ToUpper & " die ist aber weder 3 noch 4 stellig lang und kann somit nicht gültig sein."
            punr = "!"
            GoTo FEHLER
        Else
            dateiendung = Mid(dateiendung, 2)
        End If
        ' Array.IndexOf returns -1 when the lowercase extension is not in the list. For example,
        ' "HEIC" becomes "heic", which is absent, so the file is skipped with "!".
        If Array.IndexOf(Shopware6Extensions.Split(","c), dateiendung.ToLower) < 0 Then
            fehler = "Media_Upload -- Die gefundene Dateiendung: " & dateiendung & " der Datei: " & Dateiname & " ist keine zugelassene Dateiendung für den Shopware Shop. Die Datei wird übersprungen."
            punr = "!"
            GoTo FEHLER
        Else
            ' The file name without its extension is passed through UrlEncodeUpperCase. The result
            ' is used in the query string and, on a failed 204, in the local media row.
            neuerdateiname = UrlEncodeUpperCase(System.IO.Path.GetFileNameWithoutExtension(Dateiname))
        End If

        ' The stream reads from the file path. ClearResponseBodyStream removes any response-body
        ' stream set earlier on the shared client, so the reply comes back as the string that
        ' FullRequestStream returns.
        stream.SourceFile = Dateiname
        ChilkatRest.ClearResponseBodyStream()
        Do

            If Shopware6_APIGetAccessToken(AccessTokenError) = False Then
                fehler = "Media_Upload -- Ein Fehler ist aufgetreten beim Versuch einen API Zugriffstoken zu bekommen."
                punr = "!"
                GoTo FEHLER
            End If

            ' For image extensions the file is decoded into the shared ChilkatRest_IMGStream for
            ' display. A decode failure is only logged at level 999 and leaves it Nothing, and the
            ' upload continues. Other types also set it to Nothing, so no image from an earlier
            ' call remains.
            Select Case dateiendung.ToUpper
                Case "GIF", "JPG", "JPEG", "BMP", "WMF", "PNG"
                    Try
                        Using stream2 As System.IO.FileStream = System.IO.File.Open(Dateiname, IO.FileMode.Open)
                            ChilkatRest_IMGStream = System.Drawing.Image.FromStream(stream2)
                        End Using
                    Catch ex As Exception
                        Protokoll.WriteEntry("Media_Upload: Dateiendung ist: " & dateiendung & " - Fehler beim Versuch die Datei als Stream einzulesen und im Vorschaufenster anzuzeigen. " & ex.Message, 999)
                        ChilkatRest_IMGStream = Nothing
                    End Try
                Case Else
                    ChilkatRest_IMGStream = Nothing
                    Protokoll.WriteEntry("Media_Upload: Dateiendung ist: " & dateiendung & " - keine Anzeige möglich", 10)
            End Select
            ' Rebuilt on each pass with the uppercase extension and the encoded name. Example:
            ' mediaid "abc" and file "Foto.jpg" give
            ' …/_action/media/abc/upload?extension=JPG&fileName=Foto.
            postlink = base_uri & "/api" & SWApiVersion & "/_action/media/" & mediaid & "/upload?" & "extension=" & dateiendung.ToUpper & "&fileName=" & neuerdateiname
            Protokoll.WriteEntry("-- Shopware6_Media_Upload: " & postlink, 10)

            i = 0
            SyncLock REST_EXECUTE_Lock
                Do While REST_EXECUTE = True And i < 500
                    System.Threading.Thread.Sleep(i)
                    i = i + 1
                Loop
                REST_EXECUTE = True
            End SyncLock

            ' PercentDoneOnSend is switched on for this upload and reset to False on both the
            ' success exit and the FEHLER exit.
            ChilkatRest.PercentDoneOnSend = True
            ChilkatRest.DebugMode = False

            ' sw-language-id is removed because the header added by Media_Update stays on the
            ' shared client.
            ChilkatRest.RemoveHeader("sw-language-id")
            ChilkatRest.AddHeader("Accept", "application/vnd.api+json")
            ChilkatRest.AddHeader("Accept-Encoding", "gzip, deflate")
            ChilkatRest.AddHeader("Content-Type", "image/jpeg")
            ChilkatRest.AddQueryParam("extension", dateiendung)
            ChilkatRest.AddQueryParam("fileName", neuerdateiname)

            ' FullRequestStream sends the file stream as the body and returns the reply text. A
            ' Nothing result is turned into "", so the Contains checks below cannot throw.
            responseText = ChilkatRest.FullRequestStream("POST", postlink, stream)
            REST_EXECUTE = False
            If IsNothing(responseText) = True Then
                responseText = ""
            End If
            ' Errors reported by ChilkatRest_CheckLastErrors restart the pass, including a new
            ' token request, while the counter is below 3.
            If ChilkatRest_CheckLastErrors(ChilkatRest.LastErrorText, AccessTokenError) = True Then
                AccessTokenError = AccessTokenError + 1 : If AccessTokenError < 3 Then Continue Do
            End If
            ' When the request failed, the status code picks the message. For -1 (no status
            ' received) and for codes other than 204, "DOPPELT" is returned only when the reply
            ' names CONTENT__MEDIA_DUPLICATED_FILE_NAME; otherwise "!" is returned.
            If ChilkatRest.LastMethodSuccess <> True Then
                Select Case ChilkatRest.ResponseStatusCode
                    Case -1
                        fehler = "-- Beim Versuch eine Datei in den Shop zu übertragen gab es einen Fehler (F2): " & vbNewLine
                        fehler = fehler & "Response: " & responseText & vbNewLine
                        fehler = fehler & "Shopwarelink (POST): " & postlink & vbNewLine
                        fehler = fehler & "ResponseStatuscode: " & ChilkatRest.ResponseStatusCode.ToString & vbNewLine
                        fehler = fehler & "ResponseStatusText: " & ChilkatRest.ResponseStatusText & vbNewLine
                        fehler = fehler & "ResponseHeader: " & ChilkatRest.ResponseHeader & vbNewLine
                        fehler = fehler & "LastRequestStartLine: " & ChilkatRest.LastRequestStartLine & vbNewLine
                        fehler = fehler & "LastRequestHeader: " & ChilkatRest.LastRequestHeader & vbNewLine
                        fehler = fehler & ChilkatRest.LastErrorText
                        If responseText.Contains("CONTENT__MEDIA_DUPLICATED_FILE_NAME") Then
                            punr = "DOPPELT"
                            GoTo FEHLER
                        Else
                            punr = "!"
                            GoTo FEHLER
                        End If
                    ' A failed request that still carries status 204 is recorded as a duplicate.
                    ' If another local media row already uses the same file name, an extra error
                    ' is logged. The row mediaid then receives the extension, name and file_size
                    ' 1000, and "DOPPELT" is returned. FEHLER afterwards deletes mediaid through
                    ' the API, since its local row exists.
                    Case 204
                        fehler = "-- Fehler 204 wurde erkannt bei FullRequestStream: " & vbNewLine
                        fehler = fehler & "Beim Versuch eine Datei in den Shop zu übertragen gab es einen Fehler (F1): " & vbNewLine
                        fehler = fehler & "Response: " & responseText & vbNewLine
                        fehler = fehler & "Shopwarelink (POST): " & postlink & vbNewLine
                        fehler = fehler & "Dateiname: " & Dateiname & vbNewLine
                        fehler = fehler & "ResponseStatuscode: " & ChilkatRest.ResponseStatusCode.ToString & vbNewLine
                        fehler = fehler & "ResponseStatusText: " & ChilkatRest.ResponseStatusText & vbNewLine
                        fehler = fehler & "ResponseHeader: " & ChilkatRest.ResponseHeader & vbNewLine
                        fehler = fehler & "LastRequestStartLine: " & ChilkatRest.LastRequestStartLine & vbNewLine
                        fehler = fehler & "LastRequestHeader: " & ChilkatRest.LastRequestHeader & vbNewLine
                        fehler = fehler & ChilkatRest.LastErrorText
                        fehler = fehler & "Mögliche Ursache: Datei schon vorhanden, aber nicht in der Media Datenbanktabelle hinterlegt oder Datei mit gleichem Namen schon vorhanden." & vbNewLine
                        If MySQLGetStringVALUE("select hex(id) from media where media.file_name='" & SqlText(neuerdateiname) & "';") <> "" Then
                            Protokoll.WriteErrorEntry("Media_Upload: -- Eine Mediendatei mit gleichem Dateiname (" & neuerdateiname & ") existiert bereits - es ist aber nicht zu diesem Artikel passend ! - Mediendateien müssen unterschiedlich sein !")
                        End If
                        MySQLExecuteSQLNonQuery("update media set file_extension='" & SqlText(dateiendung.ToUpper) & "',file_name='" & SqlText(neuerdateiname) & "',file_size=1000 where media.id=unhex('" & SqlText(mediaid) & "');", False)
                        punr = "DOPPELT"
                        GoTo FEHLER
                    Case Else
                        fehler = "-- Beim Versuch eine Datei in den Shop zu übertragen gab es einen Fehler (F3): " & vbNewLine
                        fehler = fehler & "Response: " & responseText & vbNewLine
                        fehler = fehler & "Shopwarelink (POST): " & postlink & vbNewLine
                        fehler = fehler & "Dateiname: " & Dateiname & vbNewLine
                        fehler = fehler & "ResponseStatuscode: " & ChilkatRest.ResponseStatusCode.ToString & vbNewLine
                        fehler = fehler & "ResponseStatusText: " & ChilkatRest.ResponseStatusText & vbNewLine
                        fehler = fehler & "ResponseHeader: " & ChilkatRest.ResponseHeader & vbNewLine
                        fehler = fehler & "LastRequestStartLine: " & ChilkatRest.LastRequestStartLine & vbNewLine
                        fehler = fehler & "LastRequestHeader: " & ChilkatRest.LastRequestHeader & vbNewLine
                        fehler = fehler & ChilkatRest.LastErrorText
                        If responseText.Contains("CONTENT__MEDIA_DUPLICATED_FILE_NAME") Then
                            punr = "DOPPELT"
                            GoTo FEHLER
                        Else
                            punr = "!"
                            GoTo FEHLER
                        End If
                End Select
            Else
                ' For a completed request, 200 and 204 mean success. Status 500 and any other code
                ' build a log text and return "DOPPELT" or "!" by the same duplicate-name test.
                Select Case ChilkatRest.ResponseStatusCode
                    Case 200
                        Protokoll.WriteEntryProcedure("ResponseStatusCode: 200 (alles in Ordnung)", 10)
                        RequestSuccessful = True
                        GoTo Tarnung
                    Case 204
                        Protokoll.WriteEntryProcedure("ResponseStatusCode: 204 (no content)", 10)
                        RequestSuccessful = True
                        GoTo Tarnung
                    Case 500
                        Protokoll.WriteEntryProcedure("ResponseStatusCode: 500", 10)
                        fehler = "-- Beim Versuch eine Datei in den Shop zu übertragen gab es einen Fehler (F4): " & vbNewLine
                        fehler = fehler & "Response: " & responseText & vbNewLine
                        fehler = fehler & "Shopwarelink (POST): " & postlink & vbNewLine
                        fehler = fehler & "Dateiname: " & Dateiname & vbNewLine
                        fehler = fehler & "ResponseStatuscode: " & ChilkatRest.ResponseStatusCode.ToString & vbNewLine
                        fehler = fehler & "ResponseStatusText: " & ChilkatRest.ResponseStatusText & vbNewLine
                        fehler = fehler & "ResponseHeader: " & ChilkatRest.ResponseHeader & vbNewLine
                        fehler = fehler & "LastRequestStartLine: " & ChilkatRest.LastRequestStartLine & vbNewLine
                        fehler = fehler & "LastRequestHeader: " & ChilkatRest.LastRequestHeader & vbNewLine
                        fehler = fehler & ChilkatRest.LastErrorText
                        If responseText.Contains("CONTENT__MEDIA_DUPLICATED_FILE_NAME") Then
                            punr = "DOPPELT"
                            GoTo FEHLER
                        Else
                            punr = "!"
                            GoTo FEHLER
                        End If
                    Case Else
                        Protokoll.WriteEntryProcedure("ResponseStatusCode: " & ChilkatRest.ResponseStatusCode.ToString, 10)
                        fehler = "-- Beim Versuch eine Datei in den Shop zu übertragen gab es einen Fehler (F5): " & vbNewLine
                        fehler = fehler & "Response: " & responseText & vbNewLine
                        fehler = fehler & "Shopwarelink (POST): " & postlink & vbNewLine
                        fehler = fehler & "Dateiname: " & Dateiname & vbNewLine
                        fehler = fehler & "ResponseStatuscode: " & ChilkatRest.ResponseStatusCode.ToString & vbNewLine
                        fehler = fehler & "ResponseStatusText: " & ChilkatRest.ResponseStatusText & vbNewLine
                        fehler = fehler & "ResponseHeader: " & ChilkatRest.ResponseHeader & vbNewLine
                        fehler = fehler & "LastRequestStartLine: " & ChilkatRest.LastRequestStartLine & vbNewLine
                        fehler = fehler & "LastRequestHeader: " & ChilkatRest.LastRequestHeader & vbNewLine
                        fehler = fehler & ChilkatRest.LastErrorText
                        If responseText.Contains("CONTENT__MEDIA_DUPLICATED_FILE_NAME") Then
                            punr = "DOPPELT"
                            GoTo FEHLER
                        Else
                            punr = "!"
                            GoTo FEHLER
                        End If
                End Select
            End If

' Reached only from the 200 and 204 branches, where RequestSuccessful has been set to True.
Tarnung:
            If Not IsNothing(responseText) And RequestSuccessful = False AndAlso
                            responseText.ToString.Trim <> "" Then

                If responseText.ToString.Contains("Access token is invalid") Then
                    AccessTokenError = AccessTokenError + 1
                    If AccessTokenError < 3 Then
                        Continue Do
                    End If
                End If
                fehler = "-- Fehler beim Übertragen einer Datei in den Shop (F6): " & vbNewLine
                fehler = fehler & "Response: " & responseText & vbNewLine
                fehler = fehler & "Shopwarelink (POST): " & postlink & vbNewLine
                fehler = fehler & ChilkatRest.LastErrorText
                If responseText.Contains("CONTENT__MEDIA_DUPLICATED_FILE_NAME") Then
                    punr = "DOPPELT"
                    GoTo FEHLER
                Else
                    punr = "!"
                    GoTo FEHLER
                End If

            End If
            ' Leaves the loop after a successful upload, so the function returns "".
            Exit Do

        Loop
        ChilkatRest.PercentDoneOnSend = False
        Shopware6_Media_Upload = ""
        Exit Function

FEHLER:
        ChilkatRest.PercentDoneOnSend = False
        Protokoll.WriteErrorEntry("-- Shopware6_Media_Upload:" & fehler)
        ' Every failure removes the medium mediaid through Shopware6_Media_Delete. This includes
        ' the DOPPELT cases and failures before any upload was tried. A non-empty result from the
        ' delete only adds a second error entry and does not change punr.
        If Shopware6_Media_Delete(mediaid) <> "" Then
            fehler = "Media_Upload: -- Da es ein Problem beim Hochladen des Mediums gab sollte das Grundgerüst gleich wieder gelöscht werden - aber auch da gab es einen Fehler."
            Protokoll.WriteErrorEntry(fehler)
        Else
            fehler = "Media_Upload: -- Da es ein Problem beim Hochladen der Datei gab wurde das media-Grundgerüst gleich wieder gelöscht."
            Protokoll.WriteEntry(fehler, 999)
        End If
        Shopware6_Media_Upload = punr


    End Function

    ''' <summary>
    ''' Deletes the medium SWMediaID via DELETE /media/{id} and returns "" or "!". It first checks
    ''' the local media table, comparing the id through unhex, so SWMediaID must be hex. When no row
    ''' exists it returns "" without sending a request. A reply mentioning "not found" or
    ''' RESOURCE_NOT_FOUND also counts as success, so deleting an already removed medium is not an
    ''' error.
    ''' </summary>
    Public Function Shopware6_Media_Delete(SWMediaID As String) As String

        Dim fehler As String
        Dim responseText As String
        Dim base_uri As String
        Dim AccessTokenError As Integer = 0
        Dim i As Integer
        Dim Shopadresse As String = FBHashGetProgrammParameter("SHOPADRESSE", FBProgramParameterType.STRING).ToString
        base_uri = ExtractAbsolutePathfromURL(Shopadresse)

        ' An empty result from MySQLGetStringVALUE is taken to mean that no local row exists.
        If MySQLGetStringVALUE("Select hex(id) from media where media.id=unhex('" & SqlText(SWMediaID) & "');") = "" Then
            fehler = "-- Das Medium " & SWMediaID & " sollte gelöscht werden - ist aber nicht vorhanden."
            Protokoll.WriteEntry(fehler, 10)
            GoTo OKAY
        End If

        ' The loop repeats only for errors reported by ChilkatRest_CheckLastErrors while the
        ' counter is below 3. Every other outcome leaves it and is judged after the loop.
        Do

            If Shopware6_APIGetAccessToken(AccessTokenError) = False Then
                fehler = "-- (Shopware6_Media_Delete): Ein Fehler ist aufgetreten beim Versuch einen API Zugriffstoken zu bekommen."
                GoTo FEHLER
            End If

            ' The id is lowercased in the URL; for example "ABCDEF" gives …/media/abcdef.
            Dim postlink As String = base_uri & "/api" & SWApiVersion & "/media/" & SWMediaID.ToLower
            Protokoll.WriteEntry("-- Shopware6_Media_Delete: " & postlink, 10)

            i = 0
            SyncLock REST_EXECUTE_Lock
                Do While REST_EXECUTE = True And i < 500
                    System.Threading.Thread.Sleep(i)
                    i = i + 1
                Loop
                REST_EXECUTE = True
            End SyncLock

            ChilkatRest.AddHeader("Accept", "application/vnd.api+json")
            ' FullRequestNoBody returns the reply body as a string; an empty string after a
            ' successful call means the medium was deleted.
            responseText = ChilkatRest.FullRequestNoBody("DELETE", postlink)
            REST_EXECUTE = False
            If ChilkatRest_CheckLastErrors(ChilkatRest.LastErrorText, AccessTokenError) = True Then
                AccessTokenError = AccessTokenError + 1 : If AccessTokenError < 3 Then Continue Do
            End If
            Exit Do
        Loop

        ' LastMethodSuccess False means the DELETE exchange itself failed; this returns "!"
        ' whatever text was received.
        If Not ChilkatRest.LastMethodSuccess Then
            fehler = "-- Fehler beim Löschen eines Mediums: (keine Antwort)" & vbNewLine
            fehler = fehler & "Request: (DELETE) " & base_uri & "/api" & SWApiVersion & "/media/" & SWMediaID.ToLower & vbNewLine
            fehler = fehler & ChilkatRest.LastErrorText
            GoTo FEHLER
        End If
        ' Example: a reply containing RESOURCE_NOT_FOUND goes to OKAY and returns "". A reply with
        ' any other text returns "!", with the request URL and the reply logged.
        If responseText <> "" Then
            If responseText.ToLower.Contains("not found") Or responseText.ToUpper.Contains("RESOURCE_NOT_FOUND") Then
                GoTo OKAY
            Else
                fehler = "-- Fehler beim Löschen eines Mediums: (RESPONSE erhalten)" & vbNewLine
                fehler = fehler & "Request: (DELETE) " & base_uri & "/api" & SWApiVersion & "/media/" & SWMediaID.ToLower & vbNewLine
                fehler = fehler & "Response: " & responseText.ToString & vbNewLine
                fehler = fehler & ChilkatRest.LastErrorText
                GoTo FEHLER
            End If
        Else
            GoTo OKAY
        End If
OKAY:
        Shopware6_Media_Delete = ""
        Exit Function

FEHLER:
        Protokoll.WriteErrorEntry("-- Shopware6_Media_Delete:" & fehler)
        Shopware6_Media_Delete = "!"

    End Function


    ''' <summary>
    ''' Patches the medium SWMediaID with the fields in Feldliste, in the language given by
    ''' ShopSpracheID through the sw-language-id header. Returns "" only for a successful PATCH with
    ''' an empty reply body, and "!" otherwise. Token and connection errors repeat the pass as in
    ''' Media_BlankoInsert. After that the loop always exits and the result is judged once.
    ''' </summary>
    Public Function Shopware6_Media_Update(SWMediaID As String, ShopSpracheID As String, Feldliste As SortedDictionary(Of String, Object)) As String

        Dim JSONRoot As New Chilkat.JsonObject()
        Dim success As Boolean
        Dim ResponseBody As New Chilkat.StringBuilder
        Dim RequestBody As New Chilkat.StringBuilder
        Dim tmpErg As String
        Dim AccessTokenError As Integer = 0
        Dim base_uri As String
        Dim i As Integer

        Dim Shopadresse As String = FBHashGetProgrammParameter("SHOPADRESSE", FBProgramParameterType.STRING).ToString
        base_uri = ExtractAbsolutePathfromURL(Shopadresse)

        Do
            If Shopware6_APIGetAccessToken(AccessTokenError) = False Then
                tmpErg = "-- (Media_Update) Ein Fehler ist aufgetreten beim Versuch einen API Zugriffstoken zu bekommen."
                GoTo FEHLER
            End If

            JSONRoot.Clear()
            ' Every value is written as a JSON string through ToString, so numbers and booleans
            ' arrive as text, and a Nothing value throws NullReferenceException. Keys come out in
            ' the SortedDictionary's sorted order. Clearing JSONRoot first keeps a repeated pass
            ' from duplicating members.
            For Each kvp As KeyValuePair(Of String, Object) In Feldliste
                JSONRoot.AddStringAt(-1, kvp.Key.ToString, kvp.Value.ToString)
            Next

            RequestBody.Clear()
            JSONRoot.EmitSb(RequestBody)
            Dim postlink As String = base_uri & "/api" & SWApiVersion & "/media/" & SWMediaID
            Protokoll.WriteEntry("-- Shopware6_Media_Update: " & postlink & vbNewLine & RequestBody.ToString, 10)

            i = 0
            SyncLock REST_EXECUTE_Lock
                Do While REST_EXECUTE = True And i < 500
                    System.Threading.Thread.Sleep(i)
                    i = i + 1
                Loop
                REST_EXECUTE = True
            End SyncLock
            ChilkatRest.AddHeader("Content-Type", "application/json")
            ChilkatRest.AddHeader("Accept", "application/vnd.api+json")
            ' The language header is lowercased and stays on the shared client after this call.
            ' The insert and upload functions remove sw-language-id before their own requests.
            ChilkatRest.AddHeader("sw-language-id", ShopSpracheID.ToLower)
            success = ChilkatRest.FullRequestSb("PATCH", postlink, RequestBody, ResponseBody)
            REST_EXECUTE = False

            If ResponseBody.ToString.ToLower.Contains("access token is invalid") Or
            ResponseBody.ToString.ToLower.Contains("authorization required") Then
                AccessTokenError = AccessTokenError + 1
                If AccessTokenError < 3 Then
                    Continue Do
                End If
            End If

            If ChilkatRest_CheckLastErrors(ChilkatRest.LastErrorText, AccessTokenError) = True Then
                AccessTokenError = AccessTokenError + 1 : If AccessTokenError < 3 Then Continue Do
            End If

            Exit Do
        Loop

        ' success False ends in FEHLER. A true success with a non-empty body also ends in FEHLER;
        ' only an empty body reaches OKAY.
        If success = False Then
            tmpErg = "-- Fehler beim Aktualisieren eines Mediums " & "(APISUCCESS): " & vbNewLine
            tmpErg = tmpErg & "Request: " & RequestBody.ToString & vbNewLine
            tmpErg = tmpErg & "Response: " & ResponseBody.ToString & vbNewLine
            tmpErg = tmpErg & "Patch: " & base_uri & "/api" & SWApiVersion & "/media/" & SWMediaID & vbNewLine
            tmpErg = tmpErg & ChilkatRest.LastErrorText
            GoTo FEHLER
        Else
            If ResponseBody.ToString.Trim <> "" Then
                tmpErg = "-- Fehler beim Aktualisieren einer MediumMetainfo (RESPONSE erhalten): " & vbNewLine
                tmpErg = tmpErg & "Response: " & ResponseBody.ToString & vbNewLine
                tmpErg = tmpErg & Shopware6_API_CheckResponseBody(ResponseBody.ToString)
                tmpErg = tmpErg & "Request: " & RequestBody.ToString & vbNewLine
                tmpErg = tmpErg & "Patch: " & base_uri & "/api" & SWApiVersion & "/media/" & SWMediaID & vbNewLine
                GoTo FEHLER
            Else
                GoTo OKAY
            End If
        End If

FEHLER:
        Protokoll.WriteErrorEntry("-- Shopware6_Media_Update:" & tmpErg)
        Shopware6_Media_Update = "!"
        Exit Function

OKAY:
        Shopware6_Media_Update = ""
    End Function

    ''' <summary>
    ''' Uploads a PDF file to the document documentID through POST /_action/document/{id}/upload
    ''' with fileName and a lowercase extension. It follows Media_Upload's status handling and
    ''' return values ("", "!", "DOPPELT"). It accepts only .pdf, sends application/octet-stream,
    ''' sets no preview image, and deletes nothing when it fails.
    ''' </summary>
    Public Function Shopware6_Document_Upload(Dateiname As String, documentID As String) As String


        Dim punr As String
        Dim dateiendung As String
        Dim neuerdateiname As String
        Dim fehler As String
        Dim AccessTokenError As Integer = 0
        Dim RequestSuccessful As Boolean
        Dim responseText As String
        Dim stream As New Chilkat.Stream()
        Dim i As Integer
        Dim base_uri As String

        Dim Shopadresse As String = FBHashGetProgrammParameter("SHOPADRESSE", FBProgramParameterType.STRING).ToString
        base_uri = ExtractAbsolutePathfromURL(Shopadresse)

        Dim postlink As String = base_uri & "/api" & SWApiVersion & "/_action/document/" & documentID & "/upload?"

        If System.IO.File.Exists(Dateiname) = False Then
            fehler = "-- Die Datei: " & Dateiname & " sollte als Dokument in den Shop übertragen werden - die Datei existiert aber nicht."
            punr = "!"
            GoTo FEHLER
        Else
            Protokoll.WriteEntry("Document_Insert: Uploadversuch dieser Datei: " & Dateiname, 10)
        End If

        dateiendung = System.IO.Path.GetExtension(Dateiname)
        ' The check ignores case: "Rechnung.PDF" passes and becomes "PDF", which is lowercased
        ' again for the query. "Rechnung.pdf.zip" gives ".zip" and is rejected before any request.
        If dateiendung.ToLower <> ".pdf" Then
            fehler = "-- Die gefundene Dateiendung dieser Datei: " & Dateiname & " ist: " & dateiendung.ToUpper & ". Hier sind nur .pdf Dateien zugelassen."
            punr = "!"
            GoTo FEHLER
        Else
            dateiendung = Mid(dateiendung, 2)
        End If

        neuerdateiname = UrlEncodeUpperCase(System.IO.Path.GetFileNameWithoutExtension(Dateiname))

        stream.SourceFile = Dateiname
        ChilkatRest.ClearResponseBodyStream()
        Do

            If Shopware6_APIGetAccessToken(AccessTokenError) = False Then
                fehler = "-- Ein Fehler ist aufgetreten beim Versuch einen API Zugriffstoken zu bekommen."
                punr = "!"
                GoTo FEHLER
            End If

            ' Example: documentID "d1" and file "Beleg.pdf" give
            ' …/_action/document/d1/upload?fileName=Beleg&extension=pdf.
            postlink = base_uri & "/api" & SWApiVersion & "/_action/document/" & documentID & "/upload?" & "fileName=" & neuerdateiname & "&extension=" & dateiendung.ToLower
            Protokoll.WriteEntry("-- Shopware6_Document_Insert: " & postlink, 10)

            i = 0
            SyncLock REST_EXECUTE_Lock
                Do While REST_EXECUTE = True And i < 500
                    System.Threading.Thread.Sleep(i)
                    i = i + 1
                Loop
                REST_EXECUTE = True
            End SyncLock
            ChilkatRest.PercentDoneOnSend = True
            ChilkatRest.DebugMode = False
            ChilkatRest.RemoveHeader("sw-language-id")
            ChilkatRest.AddHeader("Accept", "application/vnd.api+json")
            ChilkatRest.AddHeader("Accept-Encoding", "gzip, deflate")
            ChilkatRest.AddHeader("Content-Type", "application/octet-stream")
            ChilkatRest.AddQueryParam("extension", dateiendung.ToLower)
            ChilkatRest.AddQueryParam("fileName", neuerdateiname)

            responseText = ChilkatRest.FullRequestStream("POST", postlink, stream)
            REST_EXECUTE = False
            ' Turning Nothing into "" keeps the Contains checks below from throwing.
            If IsNothing(responseText) = True Then
                responseText = ""
            End If
            ' Connection errors reported by ChilkatRest_CheckLastErrors repeat the pass, including
            ' a new token request, while the counter is below 3.
            If ChilkatRest_CheckLastErrors(ChilkatRest.LastErrorText, AccessTokenError) = True Then
                AccessTokenError = AccessTokenError + 1 : If AccessTokenError < 3 Then Continue Do
            End If
            If ChilkatRest.LastMethodSuccess <> True Then
                Select Case ChilkatRest.ResponseStatusCode
                    Case -1
                        fehler = "-- Beim Versuch ein Dokument in den Shop zu übertragen gab es einen Fehler (F2): " & vbNewLine
                        fehler = fehler & "Response: " & responseText & vbNewLine
                        fehler = fehler & "Shopwarelink (POST): " & postlink & vbNewLine
                        fehler = fehler & "ResponseStatuscode: " & ChilkatRest.ResponseStatusCode.ToString & vbNewLine
                        fehler = fehler & "ResponseStatusText: " & ChilkatRest.ResponseStatusText & vbNewLine
                        fehler = fehler & "ResponseHeader: " & ChilkatRest.ResponseHeader & vbNewLine
                        fehler = fehler & "LastRequestStartLine: " & ChilkatRest.LastRequestStartLine & vbNewLine
                        fehler = fehler & "LastRequestHeader: " & ChilkatRest.LastRequestHeader & vbNewLine
                        fehler = fehler & ChilkatRest.LastErrorText
                        If responseText.Contains("CONTENT__MEDIA_DUPLICATED_FILE_NAME") Then
                            punr = "DOPPELT"
                            GoTo FEHLER
                        Else
                            punr = "!"
                            GoTo FEHLER
                        End If
                    ' As in Media_Upload, a failed request with status 204 writes the extension,
                    ' name and file_size 1000 into the local media row whose id equals documentID,
                    ' and returns "DOPPELT".
                    Case 204
                        fehler = "-- Fehler 204 wurde erkannt bei FullRequestStream: " & vbNewLine
                        fehler = fehler & "Beim Versuch ein Dokument in den Shop zu übertragen gab es einen Fehler (F1): " & vbNewLine
                        fehler = fehler & "Response: " & responseText & vbNewLine
                        fehler = fehler & "Shopwarelink (POST): " & postlink & vbNewLine
                        fehler = fehler & "Dateiname: " & Dateiname & vbNewLine
                        fehler = fehler & "ResponseStatuscode: " & ChilkatRest.ResponseStatusCode.ToString & vbNewLine
                        fehler = fehler & "ResponseStatusText: " & ChilkatRest.ResponseStatusText & vbNewLine
                        fehler = fehler & "ResponseHeader: " & ChilkatRest.ResponseHeader & vbNewLine
                        fehler = fehler & "LastRequestStartLine: " & ChilkatRest.LastRequestStartLine & vbNewLine
                        fehler = fehler & "LastRequestHeader: " & ChilkatRest.LastRequestHeader & vbNewLine
                        fehler = fehler & ChilkatRest.LastErrorText
                        fehler = fehler & "Mögliche Ursache: Datei schon vorhanden, aber nicht in der Media Datenbanktabelle hinterlegt oder Datei mit gleichem Namen schon vorhanden." & vbNewLine
                        If MySQLGetStringVALUE("select hex(id) from media where media.file_name='" & SqlText(neuerdateiname) & "';") <> "" Then
                            Protokoll.WriteErrorEntry("-- Eine Mediendatei mit gleichem Dateiname (" & neuerdateiname & ") existiert bereits! - Mediendateien müssen unterschiedlich sein !")
                        End If
                        MySQLExecuteSQLNonQuery("update media set file_extension='" & SqlText(dateiendung.ToUpper) & "',file_name='" & SqlText(neuerdateiname) & "',file_size=1000 where media.id=unhex('" & SqlText(documentID) & "');", False)
                        punr = "DOPPELT"
                        GoTo FEHLER
                    Case Else
                        fehler = "-- Beim Versuch ein Dokument in den Shop zu übertragen gab es einen Fehler (F3): " & vbNewLine
                        fehler = fehler & "Response: " & responseText & vbNewLine
                        fehler = fehler & "Shopwarelink (POST): " & postlink & vbNewLine
                        fehler = fehler & "Dateiname: " & Dateiname & vbNewLine
                        fehler = fehler & "ResponseStatuscode: " & ChilkatRest.ResponseStatusCode.ToString & vbNewLine
                        fehler = fehler & "ResponseStatusText: " & ChilkatRest.ResponseStatusText & vbNewLine
                        fehler = fehler & "ResponseHeader: " & ChilkatRest.ResponseHeader & vbNewLine
                        fehler = fehler & "LastRequestStartLine: " & ChilkatRest.LastRequestStartLine & vbNewLine
                        fehler = fehler & "LastRequestHeader: " & ChilkatRest.LastRequestHeader & vbNewLine
                        fehler = fehler & ChilkatRest.LastErrorText
                        If responseText.Contains("CONTENT__MEDIA_DUPLICATED_FILE_NAME") Then
                            punr = "DOPPELT"
                            GoTo FEHLER
                        Else
                            punr = "!"
                            GoTo FEHLER
                        End If
                End Select
            Else
                ' Status 200 and 204 mean success. Status 500 and any other code return "DOPPELT"
                ' or "!" by the duplicated-name marker in the reply.
                Select Case ChilkatRest.ResponseStatusCode
                    Case 200
                        Protokoll.WriteEntryProcedure("ResponseStatusCode: 200 (alles in Ordnung)", 10)
                        RequestSuccessful = True
                        GoTo Tarnung
                    Case 204
                        Protokoll.WriteEntryProcedure("ResponseStatusCode: 204 (no content)", 10)
                        RequestSuccessful = True
                        GoTo Tarnung
                    Case 500
                        Protokoll.WriteEntryProcedure("ResponseStatusCode: 500", 10)
                        fehler = "-- Beim Versuch ein Dokument in den Shop zu übertragen gab es einen Fehler (F4): " & vbNewLine
                        fehler = fehler & "Response: " & responseText & vbNewLine
                        fehler = fehler & "Shopwarelink (POST): " & postlink & vbNewLine
                        fehler = fehler & "Dateiname: " & Dateiname & vbNewLine
                        fehler = fehler & "ResponseStatuscode: " & ChilkatRest.ResponseStatusCode.ToString & vbNewLine
                        fehler = fehler & "ResponseStatusText: " & ChilkatRest.ResponseStatusText & vbNewLine
                        fehler = fehler & "ResponseHeader: " & ChilkatRest.ResponseHeader & vbNewLine
                        fehler = fehler & "LastRequestStartLine: " & ChilkatRest.LastRequestStartLine & vbNewLine
                        fehler = fehler & "LastRequestHeader: " & ChilkatRest.LastRequestHeader & vbNewLine
                        fehler = fehler & ChilkatRest.LastErrorText
                        If responseText.Contains("CONTENT__MEDIA_DUPLICATED_FILE_NAME") Then
                            punr = "DOPPELT"
                            GoTo FEHLER
                        Else
                            punr = "!"
                            GoTo FEHLER
                        End If
                    Case Else
                        Protokoll.WriteEntryProcedure("ResponseStatusCode: " & ChilkatRest.ResponseStatusCode.ToString, 10)
                        fehler = "-- Beim Versuch ein Dokument in den Shop zu übertragen gab es einen Fehler (F5): " & vbNewLine
                        fehler = fehler & "Response: " & responseText & vbNewLine
                        fehler = fehler & "Shopwarelink (POST): " & postlink & vbNewLine
                        fehler = fehler & "Dateiname: " & Dateiname & vbNewLine
                        fehler = fehler & "ResponseStatuscode: " & ChilkatRest.ResponseStatusCode.ToString & vbNewLine
                        fehler = fehler & "ResponseStatusText: " & ChilkatRest.ResponseStatusText & vbNewLine
                        fehler = fehler & "ResponseHeader: " & ChilkatRest.ResponseHeader & vbNewLine
                        fehler = fehler & "LastRequestStartLine: " & ChilkatRest.LastRequestStartLine & vbNewLine
                        fehler = fehler & "LastRequestHeader: " & ChilkatRest.LastRequestHeader & vbNewLine
                        fehler = fehler & ChilkatRest.LastErrorText
                        If responseText.Contains("CONTENT__MEDIA_DUPLICATED_FILE_NAME") Then
                            punr = "DOPPELT"
                            GoTo FEHLER
                        Else
                            punr = "!"
                            GoTo FEHLER
                        End If
                End Select
            End If

Tarnung:
            If Not IsNothing(responseText) And RequestSuccessful = False AndAlso
                            responseText.ToString.Trim <> "" Then

                If responseText.ToString.Contains("Access token is invalid") Then
                    AccessTokenError = AccessTokenError + 1
                    If AccessTokenError < 3 Then
                        Continue Do
                    End If
                End If
                fehler = "-- Fehler beim Übertragen eines Dokuments in den Shop (F6): " & vbNewLine
                fehler = fehler & "Response: " & responseText & vbNewLine
                fehler = fehler & "Shopwarelink (POST): " & postlink & vbNewLine
                fehler = fehler & ChilkatRest.LastErrorText
                If responseText.Contains("CONTENT__MEDIA_DUPLICATED_FILE_NAME") Then
                    punr = "DOPPELT"
                    GoTo FEHLER
                Else
                    punr = "!"
                    GoTo FEHLER
                End If
            End If
            Exit Do

        Loop
        ChilkatRest.PercentDoneOnSend = False
        Shopware6_Document_Upload = ""
        Exit Function

' Unlike Media_Upload, the failure exit only logs the text and returns punr; the document is left
' in place.
FEHLER:
        ChilkatRest.PercentDoneOnSend = False
        Protokoll.WriteErrorEntry("-- Shopware6_Document_Insert:" & fehler)
        Shopware6_Document_Upload = punr

    End Function

    ''' <summary>
    ''' Creates a document of the kind named by Belegart for the order SWOrderid with document
    ''' number BelegNr, and returns the new document id. Returns "BEREITSVORHANDEN" when the shop
    ''' reports the number as already used, and "!" for other failures. Returns "" when the request
    ''' succeeds with an empty body. Payload paths, endpoint and response path depend on
    ''' SWVersioninteger, with 6500 as the threshold.
    ''' </summary>
    Public Function Shopware6_Document_BlankoInsert(SWOrderid As String, BelegNr As String, Belegart As String) As String

        Dim JSONRoot As New Chilkat.JsonObject()
        Dim jsonResponse As New Chilkat.JsonObject()

        Dim success As Boolean
        Dim ResponseBody As New Chilkat.StringBuilder
        Dim RequestBody As New Chilkat.StringBuilder
        Dim tmpErg As String
        Dim i As Integer
        Dim AccessTokenError As Integer = 0

        Dim base_uri As String
        Dim Shopadresse As String = FBHashGetProgrammParameter("SHOPADRESSE", FBProgramParameterType.STRING).ToString
        base_uri = ExtractAbsolutePathfromURL(Shopadresse)

        Dim postlink As String
        Dim documentID As String = ""
        Dim documentType As String

        ' Preset to "!" so the early exit for an unknown Belegart returns it.
        Dim punr As String = "!"

        SWOrderid = SWOrderid.ToLower

        ' Belegart must match one of the four uppercase words as written. For example, "Rechnung"
        ' is not recognised and returns "!" without any request.
        Select Case Belegart
            Case "RECHNUNG"
                documentType = "invoice"
            Case "GUTSCHRIFT"
                documentType = "credit_note"
            Case "LIEFERSCHEIN"
                documentType = "delivery_note"
            Case "STORNO"
                documentType = "storno"
            Case Else
                tmpErg = "Die Belegart konnte nicht erkannt werden aus dem Übergabewert: '" & Belegart & "';"
                GoTo FEHLER
        End Select

        Do

            If Shopware6_APIGetAccessToken(AccessTokenError) = False Then
                tmpErg = "-- Dokumentgerüst: Ein Fehler ist aufgetreten beim Versuch einen API Zugriffstoken zu bekommen."
                punr = "!"
                GoTo FEHLER
            End If

            JSONRoot.Clear()
            RequestBody.Clear()

            ' For SWVersioninteger 6500 and above, the fields are written with paths beginning
            ' "..". Otherwise plain dotted paths such as config.documentNumber are used, which
            ' UpdateString creates as nested objects. Both forms carry the order id, BelegNr as
            ' invoice and document number, and an empty comment. They also carry the current local
            ' time formatted by Now.ToString under the current culture, a null
            ' referenced_document_id, and static set to true.
            If SWVersioninteger >= 6500 Then
                JSONRoot.UpdateString("..orderId", SWOrderid)
                JSONRoot.UpdateString("..config.custom.invoiceNumber", BelegNr)
                JSONRoot.UpdateString("..config.documentNumber", BelegNr)
                JSONRoot.UpdateString("..config.documentComment", "")
                JSONRoot.UpdateString("..config.documentDate", Now.ToString)
                JSONRoot.UpdateNull("..referenced_document_id")
                JSONRoot.UpdateBool("..static", True)
                JSONRoot.EmitSb(RequestBody)

            Else
                JSONRoot.UpdateString("orderId", SWOrderid)
                JSONRoot.UpdateString("config.custom.invoiceNumber", BelegNr)
                JSONRoot.UpdateString("config.documentNumber", BelegNr)
                JSONRoot.UpdateString("config.documentComment", "")
                JSONRoot.UpdateString("config.documentDate", Now.ToString)
                JSONRoot.UpdateNull("referenced_document_id")
                JSONRoot.UpdateBool("static", True)
                JSONRoot.EmitSb(RequestBody)
            End If

            ' Example: documentType "invoice" gives …/_action/order/document/invoice/create from
            ' 6500 on. Earlier versions use …/_action/order/{orderId}/document/invoice, with the
            ' order id in the URL instead.
            If SWVersioninteger >= 6500 Then
                postlink = base_uri & "/api" & SWApiVersion & "/_action/order/document/" & documentType & "/create"
            Else
                postlink = base_uri & "/api" & SWApiVersion & "/_action/order/" & SWOrderid & "/document/" & documentType
            End If
            Protokoll.WriteEntry("-- Shopware6_Document_BlankoInsert: " & postlink & vbNewLine & RequestBody.ToString, 10)

            i = 0
            SyncLock REST_EXECUTE_Lock
                Do While REST_EXECUTE = True And i < 500
                    System.Threading.Thread.Sleep(i)
                    i = i + 1
                Loop
                REST_EXECUTE = True
            End SyncLock

            ChilkatRest.RemoveHeader("Content-Type")
            ChilkatRest.AddHeader("Content-Type", "application/json")
            ChilkatRest.AddHeader("Accept", "application/vnd.api+json")
            ChilkatRest.RemoveHeader("sw-language-id")

            success = ChilkatRest.FullRequestSb("POST", postlink, RequestBody, ResponseBody)
            REST_EXECUTE = False
            ' A token-related reply starts a new pass while fewer than three errors have been
            ' counted; after that the reply is evaluated at OKAY.
            If ResponseBody.ToString.ToLower.Contains("access token is invalid") Or
            ResponseBody.ToString.ToLower.Contains("authorization required") Then
                AccessTokenError = AccessTokenError + 1
                If AccessTokenError < 3 Then
                    Continue Do
                End If
            End If

            ' The loop exit differs from the other functions. No reported connection error, or a
            ' third one, jumps to OKAY for evaluation. A reported error below three ends the pass,
            ' and the Loop statement starts the next one.
            If ChilkatRest_CheckLastErrors(ChilkatRest.LastErrorText, AccessTokenError) = True Then
                AccessTokenError = AccessTokenError + 1 : If AccessTokenError >= 3 Then GoTo OKAY
            Else
                GoTo OKAY
            End If

        Loop

OKAY:
        ' Failed requests are classified by the reply text. DOCUMENT__NUMBER_ALREADY_EXISTS or HAS
        ' ALREADY BEEN ALLOCATED, matched case-insensitively, yield "BEREITSVORHANDEN"; anything
        ' else yields "!".
        If success = False Then
            tmpErg = "-- Fehler beim Anlegen eines Dokumentgerüstes: (APISUCCESS)" & vbNewLine
            tmpErg = tmpErg & "Request: " & RequestBody.ToString & vbNewLine
            tmpErg = tmpErg & "Response: " & ResponseBody.ToString & vbNewLine
            tmpErg = tmpErg & "Post: " & base_uri & "/api" & SWApiVersion & "/media" & vbNewLine
            tmpErg = tmpErg & "ResponseStatusCode: " & ChilkatRest.ResponseStatusCode.ToString
            tmpErg = tmpErg & ChilkatRest.LastErrorText
            If ResponseBody.ToString.ToUpper.Contains("DOCUMENT__NUMBER_ALREADY_EXISTS") Then
                punr = "BEREITSVORHANDEN"
            ElseIf ResponseBody.ToString.ToUpper.Contains("HAS ALREADY BEEN ALLOCATED") Then
                punr = "BEREITSVORHANDEN"
            Else
                punr = "!"
            End If
            GoTo FEHLER
        Else

            ' A non-empty body must contain documentId. From 6500 on it is read from
            ' data[0].documentId, and earlier from the top-level documentId. An empty body leaves
            ' documentID as "" and returns that.
            If ResponseBody.ToString.Trim <> "" Then
                If ResponseBody.ToString.Contains("documentId") Then
                    jsonResponse.Load(ResponseBody.ToString)
                    If SWVersioninteger >= 6500 Then
                        documentID = jsonResponse.StringOf("data[0].documentId")
                    Else
                        documentID = jsonResponse.StringOf("documentId")
                    End If
                Else
                    tmpErg = "-- Fehler beim Anlegen eines Dokumentgerüstes: (RESPONSE erhalten)" & vbNewLine
                    tmpErg = tmpErg & "Request: " & RequestBody.ToString & vbNewLine
                    tmpErg = tmpErg & Shopware6_API_CheckResponseBody(ResponseBody.ToString)
                    tmpErg = tmpErg & "Response: " & ResponseBody.ToString & vbNewLine
                    tmpErg = tmpErg & "Post: " & base_uri & "/api" & SWApiVersion & "/media" & vbNewLine
                    tmpErg = tmpErg & "ResponseStatusCode: " & ChilkatRest.ResponseStatusCode.ToString
                    tmpErg = tmpErg & ChilkatRest.LastErrorText
                    punr = "!"
                    GoTo FEHLER
                End If
            End If
        End If

        ' The caller receives the document id read above, or "" for an empty success reply.
        Shopware6_Document_BlankoInsert = documentID
        Exit Function

FEHLER:
        Protokoll.WriteErrorEntry("-- Shopware6_Document_BlankoInsert:" & tmpErg)
        Shopware6_Document_BlankoInsert = punr

    End Function

    ''' <summary>
    ''' Prepares a value for a single-quoted MySQL string literal by doubling backslashes and single
    ''' quotes; Nothing becomes "". Example: O'Neil\A becomes O''Neil\\A. Every SQL statement in
    ''' this module embeds it inside '…', including unhex('…').
    ''' </summary>
    Private Function SqlText(value As String) As String
        If value Is Nothing Then Return ""
        Return value.Replace("\", "\\").Replace("'", "''")
    End Function


End Module
