' Sends changed customer fields to Shopware 6 with a PATCH on the customer resource.
' Shopware6_Customer_Update removes the two timestamp keys from the field list and has
' Shopware6_JsonObjectZusammenstellen turn the rest into the JSON body. It then sends the body
' over the shared ChilkatRest client under the REST_EXECUTE flag and retries until three attempts
' are counted. It returns "" on success, or logs a composed error text and returns "!".
Imports Chilkat
Imports MySql.Data.MySqlClient
Imports ShopConnectFlex6.MdlShopware6Rest

Module MdlShopware6Rest_Customer
    ''' <summary>
    ''' Feldliste is changed in place: the timestamp keys removed below are also gone from the
    ''' caller's dictionary.
    ''' </summary>
    Public Function Shopware6_Customer_Update(ByVal SWCustomerID As String, ByVal Feldliste As SortedDictionary(Of String, Object)) As String
        Dim RetCode As String = ""

        Dim jsonlast As New Chilkat.JsonObject
        Dim success As Boolean

        Dim sbResponseBody As New Chilkat.StringBuilder
        Dim sbsend As New Chilkat.StringBuilder

        Dim Zugriffsversuch As Integer = 0
        Dim wartezeit As Integer
        Dim SWShopURL As String
        SWShopURL = mdlFBDatenbank.FBHashGetProgrammParameter("SHOPADRESSE", FBProgramParameterType.STRING).ToString
        SWShopURL = ExtractAbsolutePathfromURL(SWShopURL)

#Region "Kompletten Datensatz aufbereiten"
        Do
            If Not Shopware6_APIGetAccessToken(Zugriffsversuch) Then
                RetCode = "(Customer_Update) Ein Fehler ist aufgetreten beim Versuch einen API Zugriffstoken zu bekommen."
                GoTo Fehler
            End If
            ' d_updated_at and d_created_at are dropped so they never reach the JSON body;
            ' repeating this on a retry does nothing.
            If Feldliste.ContainsKey("d_updated_at") Then Feldliste.Remove("d_updated_at")
            If Feldliste.ContainsKey("d_created_at") Then Feldliste.Remove("d_created_at")

            jsonlast.Clear()
            ' The body is rebuilt from Feldliste on every pass, and the returned object replaces
            ' jsonlast.
            jsonlast = Shopware6_JsonObjectZusammenstellen("CUSTOMER", jsonlast, Feldliste)

            '   3. Send the HTTP PATCH
            sbsend.Clear()
            jsonlast.EmitSb(sbsend)
            ' SWCustomerID is put into the URI as given, without lowercasing.
            Dim URI As String = SWShopURL & "/api" & SWApiVersion & "/customer/" & SWCustomerID
            Protokoll.WriteEntry("Shopware6_Customer_Update: " & URI & vbNewLine & sbsend.ToString, 10)

            wartezeit = 0
            SyncLock REST_EXECUTE_Lock
                ' Same shared-client wait as the product calls: 0, 1, 2 … ms sleeps, about 125
                ' seconds at most before the flag is taken anyway.
                While (REST_EXECUTE And wartezeit < 500)
                    Threading.Thread.Sleep(wartezeit)
                    wartezeit += 1
                End While
                REST_EXECUTE = True
            End SyncLock
            ChilkatRest.AddHeader("Content-Type", "application/json")
            ChilkatRest.AddHeader("accept", "application/vnd.api+json")
            success = ChilkatRest.FullRequestSb("PATCH", URI, sbsend, sbResponseBody)
            REST_EXECUTE = False
            '   Was the HTTP PATH successful?
            If sbResponseBody.ToString.ToLower.Contains("access token is invalid") Or sbResponseBody.ToString.ToLower.Contains("authorization required") Then
                Zugriffsversuch += 1
                If Zugriffsversuch < 3 Then
                    Continue Do
                End If
            End If

            ' Retryable errors reported by ChilkatRest_CheckLastErrors repeat the whole pass; any
            ' other outcome leaves the loop with the last result.
            If ChilkatRest_CheckLastErrors(ChilkatRest.LastErrorText, Zugriffsversuch) Then
                Zugriffsversuch += 1
                If Zugriffsversuch >= 3 Then
                    Exit Do
                End If
            Else
                Exit Do
            End If
        Loop

        If Not success Then
            RetCode = "Fehler beim Aktualisieren eines Kunden (APISUCCESS): " & vbNewLine
            RetCode = RetCode & "Request: " & sbsend.ToString & vbNewLine
            RetCode = RetCode & "Response: " & sbResponseBody.ToString & vbNewLine
            RetCode = RetCode & "Patch: " & SWShopURL & "/api" & SWApiVersion & "/customer/" & SWCustomerID & vbNewLine
            ' Adds a hint for Shopware's blank-value validation message, which names the empty
            ' field under "pointer".
            If sbResponseBody.ToString.ToLower.Contains("this value should not be blank") Then
                RetCode = RetCode & "Es wird ein Wert erwartet, der hier nicht zugewiesen ist. Schauen Sie in der Zeile höher (Response) nach dem Wort: 'pointer' - der zeigt das Feld auf, das keinen Wert hat, der aber einen haben sollte."
            End If
            RetCode = RetCode & ChilkatRest.LastErrorText
            GoTo Fehler
        Else
            ' The request succeeded, but any non-empty body is still treated as an error and
            ' logged together with the checked response.
            If sbResponseBody.ToString.Trim <> "" Then
                RetCode = "Fehler beim Aktualisieren eines Kunden (RESPONSE erhalten): " & vbNewLine
                RetCode = RetCode & "Request: " & sbsend.ToString & vbNewLine
                RetCode = RetCode & Shopware6_API_CheckResponseBody(sbResponseBody.ToString)
                RetCode = RetCode & "Response: " & sbResponseBody.ToString & vbNewLine
                RetCode = RetCode & "Patch: " & SWShopURL & "/api" & SWApiVersion & "/customer/" & SWCustomerID & vbNewLine
                RetCode = RetCode & ChilkatRest.LastErrorText
                GoTo Fehler
            End If
        End If

#End Region
        Return ""
Fehler:
        Protokoll.WriteErrorEntry("Shopware6_Customer_Update:" & RetCode)
        Return "!"

    End Function

End Module
