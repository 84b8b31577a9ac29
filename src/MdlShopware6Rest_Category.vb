''' <summary>
''' Creates, deletes and updates Shopware 6 categories over its admin REST API, and for media
''' updates it also touches the category table in the shop's MySQL database. Each REST function
''' follows the same path: fetch an access token, build the JSON body, take the shared REST_EXECUTE
''' flag, send the request through the shared ChilkatRest object, release the flag and decide the
''' outcome. Token or connection problems jump back to NeuVersuch, for at most three attempts. A
''' function returns "" on success and returns "!" after writing an error entry to Protokoll.
''' Because the request headers live on the shared ChilkatRest object, each function sets or removes
''' sw-language-id itself.
''' </summary>
Module MdlShopware6Rest_Category

    ''' <summary>
    ''' Posts a bare category frame with the given id and optional parent. Success means the request
    ''' succeeded and the response body is empty or only whitespace. Any other body is treated as an
    ''' error.
    ''' </summary>
    Function Shopware6_Category_Insert(ByVal id As String, ByVal parentid As String) As String
        Dim request As New Chilkat.JsonObject
        Dim success As Boolean
        Dim responseBody As New Chilkat.StringBuilder
        Dim requestDSb As New Chilkat.StringBuilder
        Dim strErrMsg As String
        Dim intcount As Integer = 0
        Dim intCount_2 As Integer
        Dim shopadresse As String = FBHashGetProgrammParameter("SHOPADRESSE", FBProgramParameterType.STRING).ToString
        ' The shop address from the program parameters passes through ExtractAbsolutePathfromURL,
        ' and every URL below is that result plus "/api", SWApiVersion and the resource path.
        shopadresse = ExtractAbsolutePathfromURL(shopadresse)
' Retry target. intcount survives jumps back here and is passed to the token call, so each attempt
' knows how many came before.
NeuVersuch:
        If Shopware6_APIGetAccessToken(intcount) = False Then
            strErrMsg = "(Category_Insert) Ein Fehler ist aufgetreten beim Versuch einen API Zugriffstoken zu bekommen."
            GoTo Anzeige
        End If

        ' The frame is created inactive and invisible under the placeholder name CSProgrammName in
        ' upper case plus "_DUMMY". Real field values are expected to come later through
        ' Shopware6_Category_Update.
        request.UpdateBool("active", False)
        request.UpdateString("id", id.ToLower)
        request.UpdateString("name", CSProgrammName.ToUpper + "_DUMMY")
        ' Either "NULL" in any casing or an empty string sends a JSON null parentId, which creates
        ' a root category. Ids are sent in lower case.
        If parentid.ToUpper = "NULL" Or parentid = "" Then
            request.UpdateNull("parentId")
        Else
            request.UpdateString("parentId", parentid.ToLower)
        End If

        request.UpdateBool("visible", False)
        requestDSb.Clear()
        request.EmitSb(requestDSb)
        Dim strUrl As String = shopadresse & "/api" & SWApiVersion & "/category"
        Protokoll.WriteEntry("Shopware6_Category_insert: " & strUrl & vbNewLine & requestDSb.ToString, 10)
        intCount_2 = 0
        ' Waits for another request to clear REST_EXECUTE. Attempt n sleeps n milliseconds, so the
        ' wait is at most 0+1+…+499 = 124,750 ms (about 125 s). The flag is then taken even if it
        ' is still set. The waiting happens while REST_EXECUTE_Lock is held, so other callers
        ' queue on the lock itself.
        SyncLock REST_EXECUTE_Lock
            Do While REST_EXECUTE = True And intCount_2 < 500
                System.Threading.Thread.Sleep(intCount_2)
                intCount_2 += 1
            Loop
            REST_EXECUTE = True
        End SyncLock
        ChilkatRest.AddHeader("Content-Type", "application/json")
        ChilkatRest.AddHeader("Accept", "application/vnd.api+json")
        ' Update functions leave sw-language-id on the shared object, so it is removed here to
        ' keep the insert from being tied to an earlier language.
        ChilkatRest.RemoveHeader("sw-language-id")

        success = ChilkatRest.FullRequestSb("POST", strUrl, requestDSb, responseBody)
        ' The flag is released right after the call returns, before any retry jump. A retry
        ' therefore goes through the wait loop again.
        REST_EXECUTE = False

        ' An expired or rejected token shows up in the response body. Counting the attempt and
        ' jumping back makes Shopware6_APIGetAccessToken run again with the higher count. From the
        ' third failure on, processing falls through to the error reporting.
        If responseBody.ToString.ToLower.Contains("access token is invalid") Or responseBody.ToString.ToLower.Contains("authorization required") Then

            intcount += 1
            If intcount < 3 Then
                GoTo NeuVersuch
            End If
        End If
        ' This check runs even when the auth check above already counted the attempt. One bad pass
        ' can therefore raise intcount by two: with intcount 0, both hits give 2, which is still
        ' below 3 and retries once more.
        If ChilkatRest_CheckLastErrors(ChilkatRest.LastErrorText, intcount) = True Then
            intcount += 1
            If intcount < 3 Then
                GoTo NeuVersuch
            End If
        End If
        ' A transport-level failure. The message collects the request, response, URL and ids, plus
        ' a hint when Shopware reports a blank required field.
        If success <> True Then
            strErrMsg = "Fehler beim Anlegen eines Kategoriegerüstes (APISUCCESS): " & vbNewLine
            strErrMsg &= "Request: " & requestDSb.ToString & vbNewLine
            strErrMsg &= "Response: " & responseBody.ToString & vbNewLine
            strErrMsg &= "Post: " & shopadresse & "/api" & SWApiVersion & "/category" + vbNewLine
            strErrMsg &= "Werte: ID = " + id.ToLower + vbNewLine
            If parentid.ToUpper = "NULL" Or parentid = "" Then
                strErrMsg &= "ParentID ist leer" + vbNewLine
            Else
                strErrMsg &= "Werte: ParentID = " + parentid.ToLower + vbNewLine
            End If

            If responseBody.ToString.ToLower.Contains("this value should not be blank") Then
                strErrMsg &= "Es wird ein Wert erwartet, der hier nicht zugewiesen ist. Schauen Sie in der Zeile höher (Response) nach dem Wort: 'pointer' - der zeigt das Feld auf, das keinen Wert hat, der aber einen haben sollte."
            End If
            strErrMsg &= ChilkatRest.LastErrorText
        Else
            ' A successful POST with a non-empty body is still reported as an error, with
            ' Shopware6_API_CheckResponseBody's analysis inserted before the raw response.
            If responseBody.ToString.Trim <> "" Then
                strErrMsg = "Fehler beim Anlegen eines Kategoriegerüstes (RESPONSE erhalten): " & vbNewLine
                strErrMsg &= "Request: " & requestDSb.ToString & vbNewLine
                strErrMsg &= Shopware6_API_CheckResponseBody(responseBody.ToString)
                strErrMsg &= "Response: " & responseBody.ToString & vbNewLine
                strErrMsg &= "Post: " & shopadresse & "/api" & SWApiVersion & "/category" + vbNewLine
                strErrMsg &= "Werte: ID = " + id.ToLower + vbNewLine
                If parentid.ToUpper = "NULL" Or parentid = "" Then
                    strErrMsg &= "ParentID ist leer" + vbNewLine
                Else
                    strErrMsg &= "Werte: ParentID = " + parentid.ToLower + vbNewLine
                End If
                strErrMsg &= ChilkatRest.LastErrorText
            Else
                Return ""
            End If
        End If

' Shared exit for every failure, including a failed token fetch.
Anzeige:
        Protokoll.WriteErrorEntry("Shopware6_Category_FrameInsert:" & strErrMsg)
        Return "!"
    End Function


    ''' <summary>
    ''' Deletes a category by id. A missing category counts as success, so repeated deletes of the
    ''' same id return "".
    ''' </summary>
    Function Shopware6_Category_Delete(ByVal SWCategoryID As String) As String
        Dim intcount As Integer = 0
        Dim intCount_2 As Integer
        Dim Antwort As String
        Dim strErrMsg As String
        Dim shopadresse As String = FBHashGetProgrammParameter("SHOPADRESSE", FBProgramParameterType.STRING).ToString
        shopadresse = ExtractAbsolutePathfromURL(shopadresse)
        Dim strsql As String
        Dim Catname As String
NeuVersuch:
        If Shopware6_APIGetAccessToken(intcount) = False Then
            strErrMsg = "(Shopware6_Category_Delete): Ein Fehler ist aufgetreten beim Versuch einen API Zugriffstoken zu bekommen."
            GoTo Anzeige
        End If

        Dim strUrl = shopadresse & "/api" & SWApiVersion & "/category/" & SWCategoryID.ToLower
        Protokoll.WriteEntry("Shopware6_Category_Delete: " & strUrl, 10)

        intCount_2 = 0
        SyncLock REST_EXECUTE_Lock
            Do While REST_EXECUTE = True And intCount_2 < 500
                System.Threading.Thread.Sleep(intCount_2)
                intCount_2 += 1
            Loop
            REST_EXECUTE = True
        End SyncLock

        ChilkatRest.AddHeader("Content-Type", "application/json")
        ChilkatRest.AddHeader("Accept", "application/vnd.api+json")

        ChilkatRest.RemoveHeader("sw-language-id")
        ' FullRequestNoBody returns the response text. An empty string together with
        ' LastMethodSuccess is the success case.
        Antwort = ChilkatRest.FullRequestNoBody("DELETE", strUrl)
        REST_EXECUTE = False

        If ChilkatRest_CheckLastErrors(ChilkatRest.LastErrorText, intcount) = True Then
            intcount += 1
            If intcount < 3 Then
                GoTo NeuVersuch
            End If
        End If
        If Not ChilkatRest.LastMethodSuccess Then
            strErrMsg = "Fehler beim Löschen einer Shopwarekategorie (APISUCCESS): " & vbNewLine
            strErrMsg &= "Request: " & "(DELETE) " & shopadresse & "/api" & SWApiVersion & "/category/" & SWCategoryID.ToLower & vbNewLine
            strErrMsg &= ChilkatRest.LastErrorText
            GoTo Anzeige
        End If
        If Antwort <> "" Then
            ' "not found" or RESOURCE_NOT_FOUND in the answer means the category is already gone,
            ' so it is treated as deleted.
            If Antwort.ToLower.Contains("not found") Or Antwort.ToUpper.Contains("RESOURCE_NOT_FOUND") Then
                Return ""
            Else
                strErrMsg = "Fehler beim Löschen einer Shopwarekategorie (RESPONSE erhalten): " & vbNewLine
                strErrMsg &= "Request: " & "(DELETE) " & shopadresse & "/api" & SWApiVersion & "/category/" & SWCategoryID.ToLower & vbNewLine
                strErrMsg &= "Response: " & Antwort.ToString & vbNewLine
                strErrMsg &= ChilkatRest.LastErrorText
                ' Looks up the category's name in the main language (HauptspracheID) for the error
                ' message. Both ids are filtered by NurHex before being placed inside
                ' unhex('...'). If the query throws, the name is left out.
                strsql = "select `category_translation`.`name` from category_translation where `category_translation`.`category_id`=unhex('" & NurHex(SWCategoryID.ToLower()) & "') and `category_translation`.`language_id`=unhex('" & NurHex(HauptspracheID.ToLower()) & "');"
                Try
                    Catname = MySQLGetStringVALUE(strsql)
                Catch ex As Exception
                    Catname = ""
                End Try
                If Catname <> "" Then
                    strErrMsg &= "Es geht um die Kategorie mit der Bezeichnung: " & Catname & vbNewLine
                End If
                ' Shopware rejects the delete when other rows still reference the category. The
                ' added text points the user to removing its sales-channel assignment first.
                If Antwort.ToLower.Contains("a foreign key constraint fails") Then
                    strErrMsg &= vbNewLine & "!-!-!-!-!-!-!-!-!-!-!-!-!-!-!-!-!-!-!-!-" & vbNewLine & "Diese Kategorie ist möglicherweise noch Bestandteil eines Verkaufskanals. Löschen Sie die Zuweisung im Verkaufskanal - erst dann kann die Kategorie gelöscht werden."
                End If
            End If
        Else
            Return ""
        End If

Anzeige:
        Protokoll.WriteErrorEntry("Shopware6_Category_Delete:" & strErrMsg)
        Return "!"
    End Function

    ''' <summary>
    ''' Patches a category with the fields from Feldliste, in the language given by ShopSpracheID.
    ''' JObject1, when it carries a field name, is added as a nested JSON object.
    ''' </summary>
    Function Shopware6_Category_Update(ByVal SWCategoryID As String, ByVal ShopSpracheID As String, ByVal Feldliste As SortedDictionary(Of String, Object), Optional ByVal JObject1 As ChilkatJSonObjectFeldNameInhaltStrukt = Nothing) As String
        Dim request As New Chilkat.JsonObject
        Dim success As Boolean
        Dim responseBody As New Chilkat.StringBuilder
        Dim requestDSb As New Chilkat.StringBuilder
        Dim strErrMsg As String
        Dim intcount As Integer = 0
        Dim intCount_2 As Integer
        Dim shopadresse As String = FBHashGetProgrammParameter("SHOPADRESSE", FBProgramParameterType.STRING).ToString
        shopadresse = ExtractAbsolutePathfromURL(shopadresse)
NeuVersuch:
        If Shopware6_APIGetAccessToken(intcount) = False Then
            strErrMsg = "(Category_Update) Ein Fehler ist aufgetreten beim Versuch einen API Zugriffstoken zu bekommen."
            GoTo Anzeige
        End If
        ' The timestamp keys are removed from the caller's own dictionary, so the caller sees them
        ' gone after the call. They are removed on every retry pass, which is harmless.
        If Feldliste.ContainsKey("d_updated_at") Then Feldliste.Remove("d_updated_at")
        If Feldliste.ContainsKey("d_created_at") Then Feldliste.Remove("d_created_at")
        ' ''Felder zusammenstellen
        request.Clear()
        ' Shopware6_JsonObjectZusammenstellen returns the object to use; the result replaces
        ' request rather than relying on the argument being filled in place.
        request = Shopware6_JsonObjectZusammenstellen("CATEGORY", request, Feldliste)
        If IsNothing(JObject1) = False AndAlso IsNothing(JObject1.JsonFeldname) = False Then
            ' Copies JSonobjekt under the key JsonFeldname. This only happens when both JObject1
            ' and its field name are set.
            request.AppendObjectCopy(JObject1.JsonFeldname, JObject1.JSonobjekt)
        End If

        requestDSb.Clear()
        request.EmitSb(requestDSb)
        ' Unlike in delete, SWCategoryID is used here in the case the caller passed it.
        Dim strUrl As String = shopadresse & "/api" & SWApiVersion & "/category/" & SWCategoryID
        Protokoll.WriteEntry("Shopware6_Category_Update: " & strUrl & vbNewLine & requestDSb.ToString, 10)
        intCount_2 = 0
        SyncLock REST_EXECUTE_Lock
            Do While REST_EXECUTE = True And intCount_2 < 500
                System.Threading.Thread.Sleep(intCount_2)
                intCount_2 += 1
            Loop
            REST_EXECUTE = True
        End SyncLock
        ChilkatRest.AddHeader("Content-Type", "application/json")
        ChilkatRest.AddHeader("accept", "application/vnd.api+json")
        ' This header is left on the shared ChilkatRest object after the call. Insert and delete
        ' remove it before sending.
        ChilkatRest.AddHeader("sw-language-id", ShopSpracheID.ToLower)

        success = ChilkatRest.FullRequestSb("PATCH", strUrl, requestDSb, responseBody)
        REST_EXECUTE = False

        If responseBody.ToString.ToLower.Contains("access token is invalid") Or responseBody.ToString.ToLower.Contains("authorization required") Then

            intcount += 1
            If intcount < 3 Then
                GoTo NeuVersuch
            End If
        End If
        If ChilkatRest_CheckLastErrors(ChilkatRest.LastErrorText, intcount) = True Then
            intcount += 1
            If intcount < 3 Then
                GoTo NeuVersuch
            End If
        End If
        If success <> True Then
            strErrMsg = "Fehler beim Aktualisieren einer Kategorie (APISUCCESS): " & vbNewLine
            strErrMsg &= "Request: " & requestDSb.ToString & vbNewLine
            strErrMsg &= "Response: " & responseBody.ToString & vbNewLine
            strErrMsg &= "Patch: " & shopadresse & "/api" & SWApiVersion & "/category/" & SWCategoryID & vbNewLine
            If responseBody.ToString.ToLower.Contains("this value should not be blank") Then
                strErrMsg &= "Es wird ein Wert erwartet, der hier nicht zugewiesen ist. Schauen Sie in der Zeile höher (Response) nach dem Wort: 'pointer' - der zeigt das Feld auf, das keinen Wert hat, der aber einen haben sollte."
            End If
            strErrMsg &= ChilkatRest.LastErrorText
        Else
            If responseBody.ToString.Trim <> "" Then
                strErrMsg = "Fehler beim Aktualisieren einer Kategorie (RESPONSE erhalten): " & vbNewLine
                strErrMsg &= "Request: " & requestDSb.ToString & vbNewLine
                strErrMsg &= Shopware6_API_CheckResponseBody(responseBody.ToString)
                strErrMsg &= "Response: " & responseBody.ToString & vbNewLine
                strErrMsg &= "Patch: " & shopadresse & "/api" & SWApiVersion & "/category/" & SWCategoryID & vbNewLine
                strErrMsg &= ChilkatRest.LastErrorText
            Else
                Return ""
            End If
        End If

Anzeige:
        Protokoll.WriteErrorEntry("Shopware6_Category_Update:" & strErrMsg)
        Return "!"
    End Function

    ''' <summary>
    ''' Without an Enterprise licence it logs and returns "!". With one, it strips the two timestamp
    ''' keys from the caller's dictionary and returns "". The other parameters are not read.
    ''' </summary>
    Function Shopware6_Category_Update_MySQL(ByVal SWCategoryID As String, ByVal ShopSpracheID As String, ByVal Feldliste As SortedDictionary(Of String, Object), Optional ByVal JObject1 As ChilkatJSonObjectFeldNameInhaltStrukt = Nothing) As String
        Dim strErrMsg As String
        If CSProgrammLizenz.EnterpriseEdition = False Then
            strErrMsg = "Das Modul: Shopware6_Category_Update_MySQL wurde aufgerufen, obwohl keine Enterprise Lizenz gefunden wurde - hier wird abgebrochen."
            GoTo Anzeige
        End If
        If Feldliste.ContainsKey("d_updated_at") Then Feldliste.Remove("d_updated_at")
        If Feldliste.ContainsKey("d_created_at") Then Feldliste.Remove("d_created_at")
        Return ""

Anzeige:
        Protokoll.WriteErrorEntry("Shopware6_Category_Update:" & strErrMsg)
        Return "!"
    End Function


    ''' <summary>
    ''' Patches a category, typically its media fields. It keeps the database's updated_at value as
    ''' it was before the patch.
    ''' </summary>
    Function Shopware6_Media2Category_Update(ByVal SWCategoryID As String, ByVal ShopSpracheID As String, ByVal Feldliste As SortedDictionary(Of String, Object)) As String
        Dim request As New Chilkat.JsonObject
        Dim success As Boolean
        Dim responseBody As New Chilkat.StringBuilder
        Dim requestDSb As New Chilkat.StringBuilder
        Dim strErrMsg As String
        Dim intcount As Integer = 0
        Dim intCount_2 As Integer
        Dim shopadresse As String = FBHashGetProgrammParameter("SHOPADRESSE", FBProgramParameterType.STRING).ToString
        shopadresse = ExtractAbsolutePathfromURL(shopadresse)
        Dim strPostmessage As String
        ' Captures the category's current updated_at before sending. This value is what gets
        ' written back afterwards, whatever the API does to the column.
        Dim updateddat As Date = MySQLGetDateVALUE("Select date_format(updated_at,'%d.%m.%Y %H:%i:%S') from category where category.id=unhex('" & NurHex(SWCategoryID) & "');")
NeuVersuch:
        If Shopware6_APIGetAccessToken(intcount) = False Then
            strErrMsg = "(Category_Media_Update) Ein Fehler ist aufgetreten beim Versuch einen API Zugriffstoken zu bekommen."
            GoTo Anzeige
        End If

        ''Felder zusammenstellen
        request.Clear()
        request = Shopware6_JsonObjectZusammenstellen("CATEGORY", request, Feldliste)
        requestDSb.Clear()
        request.EmitSb(requestDSb)
        strPostmessage = shopadresse & "/api" & SWApiVersion & "/category/" & SWCategoryID
        Protokoll.WriteEntry("Shopware6_Media2CategoryUpdate: " & strPostmessage & vbNewLine & requestDSb.ToString, 10)
        intCount_2 = 0
        SyncLock REST_EXECUTE_Lock
            Do While REST_EXECUTE = True And intCount_2 < 500
                System.Threading.Thread.Sleep(intCount_2)
                intCount_2 += 1
            Loop
            REST_EXECUTE = True
        End SyncLock
        ChilkatRest.AddHeader("Content-Type", "application/json")
        ChilkatRest.AddHeader("accept", "application/vnd.api+json")
        ChilkatRest.AddHeader("sw-language-id", ShopSpracheID.ToLower)

        success = ChilkatRest.FullRequestSb("PATCH", strPostmessage, requestDSb, responseBody)
        REST_EXECUTE = False

        If responseBody.ToString.ToLower.Contains("access token is invalid") Or responseBody.ToString.ToLower.Contains("authorization required") Then
            intcount += 1
            If intcount < 3 Then
                GoTo NeuVersuch
            End If
        End If
        If ChilkatRest_CheckLastErrors(ChilkatRest.LastErrorText, intcount) = True Then
            intcount += 1
            If intcount < 3 Then
                GoTo NeuVersuch
            End If
        End If
        If success <> True Then
            strErrMsg = "Fehler beim Aktualisieren einer Kategorie (APISUCCESS): " & vbNewLine
            strErrMsg &= "Request: " & requestDSb.ToString & vbNewLine
            strErrMsg &= "Response: " & responseBody.ToString & vbNewLine
            strErrMsg &= "Patch: " & shopadresse & "/api" & SWApiVersion & "/category/" & SWCategoryID & vbNewLine
            strErrMsg &= ChilkatRest.LastErrorText
        Else
            If responseBody.ToString.Trim <> "" Then
                strErrMsg = "Fehler beim Aktualisieren einer Kategorie (RESPONSE erhalten): " & vbNewLine
                strErrMsg &= "Request: " & requestDSb.ToString & vbNewLine
                strErrMsg &= Shopware6_API_CheckResponseBody(responseBody.ToString)
                strErrMsg &= "Response: " & responseBody.ToString & vbNewLine
                strErrMsg &= "Patch: " & shopadresse & "/api" & SWApiVersion & "/category/" & SWCategoryID & vbNewLine
                strErrMsg &= ChilkatRest.LastErrorText
            Else

                ''Update here
                If Year(updateddat) > 1920 Then
                    MySQLExecuteSQLNonQuery("update category set updated_at='" & updateddat.ToString("yyyy-MM-dd HH:mm:ss") & "' where category.id=unhex('" & NurHex(SWCategoryID) & "');", False)
                End If
                Return ""
            End If
        End If


Anzeige:
        ' The same restore runs on every failure path, including a failed token fetch before any
        ' request was sent.
        If Year(updateddat) > 1920 Then
            MySQLExecuteSQLNonQuery("update category set updated_at='" & updateddat.ToString("yyyy-MM-dd HH:mm:ss") & "' where category.id=unhex('" & NurHex(SWCategoryID) & "');", False)
        End If
        Protokoll.WriteErrorEntry("Shopware6_Media2Category_Update:" & strErrMsg)
        Return "!"
    End Function

    ''' <summary>
    ''' Keeps only the characters 0–9, a–f and A–F, so the value placed inside unhex('...') holds
    ''' only hex digits. For example "0A1b-2c'x" becomes "0A1b2c". Nothing gives "".
    ''' </summary>
    Private Function NurHex(ByVal wert As String) As String
        If wert Is Nothing Then Return ""
        Dim sb As New System.Text.StringBuilder
        For Each zeichen As Char In wert
            If Uri.IsHexDigit(zeichen) Then sb.Append(zeichen)
        Next
        Return sb.ToString
    End Function

End Module
