' Creates and deletes tax records in Shopware 6 through the Admin REST API on the shared
' ChilkatRest object, using the same token fetch, REST_EXECUTE wait and three-pass retry limit as
' the order functions. Both functions return "" on success and "!" after logging on failure.
Imports Chilkat
Imports System.Net
Imports System.Web

Module MdlShopware6Rest_Tax
    ''' <summary>
    ''' Posts a tax record to /tax with the caller's id lowercased, a fixed rate of 99.9 and the
    ''' fixed name SHOPCONNECT. Success requires both the Chilkat success flag and an empty response
    ''' body.
    ''' </summary>
    Public Function Shopware6_Tax_Insert(id As String) As String
        Dim payload As New Chilkat.JsonObject
        Dim success As Boolean
        Dim strResponseBody As New Chilkat.StringBuilder
        Dim strRequestBody As New Chilkat.StringBuilder
        Dim strFehlertext As String
        Dim intRetries As Integer = 0
        Dim shopURL As String
        shopURL = FBHashGetProgrammParameter("SHOPADRESSE", FBProgramParameterType.STRING).ToString
        Dim URLDomain As String = ExtractAbsolutePathfromURL(shopURL)

        Do
            'Token neu holen, falls der alte abgelaufen ist:
            If Not Shopware6_APIGetAccessToken(intRetries) Then
                strFehlertext = "(Tax_Insert) Ein Fehler ist aufgetreten beim Versuch einen API Zugriffstoken zu bekommen."
                GoTo FEHLERAUSGABE
            End If


            ' The payload is not cleared between passes; UpdateString and UpdateNumber overwrite
            ' the same three keys on each retry.
            payload.UpdateString("id", id.ToLower)
            ' UpdateNumber takes the number as text and emits it as a JSON number, not a quoted
            ' string.
            payload.UpdateNumber("taxRate", "99.9")
            payload.UpdateString("name", "SHOPCONNECT")


            strRequestBody.Clear()
            payload.EmitSb(strRequestBody)
            Dim shopcategory As String = URLDomain & "/api" & SWApiVersion & "/tax"
            Protokoll.WriteEntry("Shopware6_Tax_insert: " & shopcategory & vbNewLine & strRequestBody.ToString, 10)
            'sleep, solange andere den Zugriff sperren:
            Dim i As Integer = 0
            ' Here the SyncLock covers only the wait and the setting of REST_EXECUTE; the request
            ' runs after the lock is released, and the flag stays set until the line after the
            ' call.
            SyncLock REST_EXECUTE_Lock
                Do While REST_EXECUTE And i < 500
                    System.Threading.Thread.Sleep(i)
                    i += 1
                Loop
                'jetzt sperren:
                REST_EXECUTE = True
            End SyncLock
            ChilkatRest.AddHeader("Content-Type", "application/json")
            ChilkatRest.AddHeader("Accept", "application/vnd.api+json")
            ' The sw-language-id header that the order functions add on the same ChilkatRest
            ' object is removed, so this request goes out without it.
            ChilkatRest.RemoveHeader("sw-language-id")
            success = ChilkatRest.FullRequestSb("POST", shopcategory, strRequestBody, strResponseBody)
            'REST wieder freigeben:
            REST_EXECUTE = False


            ' Invalid-token or authorization-required replies start another pass, within the
            ' shared limit of three passes that also covers retries requested by
            ' ChilkatRest_CheckLastErrors.
            If strResponseBody.ToString.ToLower.Contains("access token is invalid") Or
                strResponseBody.ToString.ToLower.Contains("authorization required") Then
                intRetries += 1
                If intRetries < 3 Then Continue Do
            End If

            'Fehler protokollieren, jedoch ggf. die Operation wiederholen:
            If ChilkatRest_CheckLastErrors(ChilkatRest.LastErrorText, intRetries) Then
                intRetries += 1
                If intRetries < 3 Then Continue Do
            End If
            Exit Do
        Loop


        If Not success Then
            'Fehlermeldung
            strFehlertext = "Fehler beim Anlegen einer Steuer (APISUCCESS): " & vbNewLine
            strFehlertext &= "Request: " & strRequestBody.ToString & vbNewLine
            strFehlertext &= "Response: " & strResponseBody.ToString & vbNewLine

            strFehlertext &= "Post: " & URLDomain & "/api" & SWApiVersion & "/tax" & vbNewLine
            strFehlertext &= "Werte: ID = " & id.ToLower & vbNewLine
            strFehlertext &= "taxRate: 99.9" & vbNewLine
            strFehlertext &= "name: SHOPCONNECT" & vbNewLine


            ' Adds a hint to look for the pointer field in the logged response when Shopware
            ' reports a blank required value.
            If strResponseBody.ToString.ToLower.Contains("this value should not be blank") Then
                strFehlertext &= "Es wird ein Wert erwartet, der hier nicht zugewiesen ist. Schauen Sie in der Zeile höher (Response) nach dem Wort: 'pointer' - der zeigt das Feld auf, das keinen Wert hat, der aber einen haben sollte."
            End If
            strFehlertext &= ChilkatRest.LastErrorText
            GoTo FEHLERAUSGABE
        End If

        ' Any non-empty body after a completed POST is treated as an error and explained via
        ' Shopware6_API_CheckResponseBody.
        If strResponseBody.ToString.Trim <> "" Then
            'Fehlermeldung
            strFehlertext = "Fehler beim Anlegen einer Steuer (RESPONSE erhalten): " & vbNewLine
            strFehlertext &= "Request: " & strRequestBody.ToString & vbNewLine
            strFehlertext &= Shopware6_API_CheckResponseBody(strResponseBody.ToString)
            strFehlertext &= "Response: " & strResponseBody.ToString & vbNewLine

            strFehlertext &= "Post: " & URLDomain & "/api" & SWApiVersion & "/category" & vbNewLine
            strFehlertext &= "Werte: ID = " & id.ToLower & vbNewLine
            strFehlertext &= "taxRate: 99.9" & vbNewLine
            strFehlertext &= "name: SHOPCONNECT" & vbNewLine


            strFehlertext &= ChilkatRest.LastErrorText

            GoTo FEHLERAUSGABE
        End If
        Shopware6_Tax_Insert = ""
        Exit Function

FEHLERAUSGABE:
        Protokoll.WriteErrorEntry("Shopware6_Tax_Insert:" & strFehlertext)
        Shopware6_Tax_Insert = "!"
        Exit Function
    End Function
    ''' <summary>
    ''' Deletes the tax with the given id via DELETE /tax/{id}. A reply saying the record was not
    ''' found also counts as success, so deleting a tax that is already gone returns "".
    ''' </summary>
    Public Function Shopware6_Tax_Delete(SWTaxID As String) As String
        Dim strResponseBody As String
        Dim strFehlertext As String
        Dim intRetries As Integer = 0

        Dim shopURL As String
        shopURL = FBHashGetProgrammParameter("SHOPADRESSE", FBProgramParameterType.STRING).ToString
        Dim URLDomain As String = ExtractAbsolutePathfromURL(shopURL)

        Do
            'Token neu holen, falls der alte abgelaufen ist:
            If Not Shopware6_APIGetAccessToken(intRetries) Then
                strFehlertext = "(Shopware6_Tax_Delete): Ein Fehler ist aufgetreten beim Versuch einen API Zugriffstoken zu bekommen."
                GoTo FEHLERAUSGABE
            End If


            Dim shoptax As String = URLDomain & "/api" & SWApiVersion & "/tax/" & SWTaxID.ToLower
            Protokoll.WriteEntry("Shopware6_Tax_Delete: " & shoptax, 10)

            'sleep, solange andere den Zugriff sperren:
            Dim i As Integer = 0
            SyncLock REST_EXECUTE_Lock
                Do While REST_EXECUTE And i < 500
                    System.Threading.Thread.Sleep(i)
                    i += 1
                Loop
                'jetzt sperren:
                REST_EXECUTE = True
            End SyncLock
            ChilkatRest.AddHeader("Content-Type", "application/json")
            ChilkatRest.AddHeader("Accept", "application/vnd.api+json")
            ChilkatRest.RemoveHeader("sw-language-id")
            ' FullRequestNoBody returns the body as a String; whether the call itself succeeded is
            ' read afterwards from LastMethodSuccess.
            strResponseBody = ChilkatRest.FullRequestNoBody("DELETE", shoptax)
            'REST wieder freigeben:
            REST_EXECUTE = False

            'Fehler protokollieren, jedoch ggf. die Operation wiederholen:
            If ChilkatRest_CheckLastErrors(ChilkatRest.LastErrorText, intRetries) Then
                intRetries += 1
                If intRetries < 3 Then Continue Do
            End If
            Exit Do
        Loop


        ' Tested after the loop, so only the final pass decides; a failed request returns "!" with
        ' Chilkat's error text.
        If Not ChilkatRest.LastMethodSuccess Then
            strFehlertext = "Fehler beim Löschen einer Steuer (keine Antwort): " & vbNewLine
            strFehlertext &= "Request: " & "(DELETE) " & URLDomain & "/api" & SWApiVersion & "/tax/" & SWTaxID.ToLower & vbNewLine
            strFehlertext &= ChilkatRest.LastErrorText
            GoTo FEHLERAUSGABE
        End If

        If strResponseBody <> "" Then
            ' Either "not found" in any case or RESOURCE_NOT_FOUND anywhere in the body is
            ' accepted; any other non-empty body is an error.
            If strResponseBody.ToLower.Contains("not found") Or
            strResponseBody.ToUpper.Contains("RESOURCE_NOT_FOUND") Then
                'alles ok - der Datensatz ist nicht mehr vorhanden
            Else
                'Fehlermeldung
                strFehlertext = "Fehler beim Löschen einer Steuer (RESPONSE erhalten): " & vbNewLine
                strFehlertext &= "Request: " & "(DELETE) " & URLDomain & "/api" & SWApiVersion & "/tax/" & SWTaxID.ToLower & vbNewLine
                strFehlertext &= "Response: " & strResponseBody.ToString & vbNewLine
                strFehlertext &= ChilkatRest.LastErrorText
                GoTo FEHLERAUSGABE

            End If

        End If
        Shopware6_Tax_Delete = ""
        Exit Function

FEHLERAUSGABE:
        Protokoll.WriteErrorEntry("Shopware6_tax_Delete:" & strFehlertext)
        Shopware6_Tax_Delete = "!"
        Exit Function
    End Function

End Module
