Imports Chilkat
Imports System.Data.SqlClient

''' <summary>
''' Creates and deletes shop salutations through the Shopware 6 REST API. Both functions return ""
''' on success and "!" on any failure; the details go only to the error log.
''' </summary>
Module MdlShopware6Rest_Salutation

    ''' <summary>
    ''' Diese Routine fügt eine neue (nicht vorhandene) Anrede im Shop ein.
    ''' </summary>
    ''' <returns>Leerstring wenn kein Fehler aufgetreten ist, ansonsten "!"</returns>
    Public Function Shopware6_Salutation_Insert(id As String) As String
        Dim json As New JsonObject
        Dim success As Boolean
        Dim resp As New StringBuilder
        Dim req As New StringBuilder
        Dim strReturn As String
        Dim intTokenAttemp As Integer = 0
        Dim intRunner As Integer

        'URL: http(s)://localhost:8000/api/salutation [POST] = create
        Dim strPOST As String = mdlFBDatenbank.FBHashGetProgrammParameter("SHOPADRESSE", FBProgramParameterType.STRING).ToString
        Dim SWRestAbsolutePath As String
        SWRestAbsolutePath = mdlAllgemein.ExtractAbsolutePathfromURL(strPOST)

        ' Each pass fetches a token, sends one request and decides whether to retry. Every retry
        ' path raises intTokenAttemp and stops at 3, so there are at most three passes.
        Do
            If Shopware6_APIGetAccessToken(intTokenAttemp) = False Then
                strReturn = "(Salutation_Insert) Ein Fehler ist aufgetreten beim Versuch einen API Zugriffstoken zu bekommen."
                GoTo ErrorHandling
            End If

            ' The id is sent in lowercase, and the same lowercase form appears in the error text.
            json.UpdateString("id", id.ToLower)
            json.UpdateString("salutationKey", "SHOPOCONNECT") 'Eindeutiger Schlüssel der Anrede
            json.UpdateString("displayName", "SHOPOCONNECT")
            json.UpdateString("letterName", "SHOPOCONNECT")

            req.Clear()
            json.EmitSb(req)

            strPOST = SWRestAbsolutePath & "/api" & SWApiVersion & "/salutation"
            mdlAllgemein.Protokoll.WriteEntry("Shopware6_Salutation_insert: " & strPOST & vbNewLine & req.ToString, 10)

            'Nun noch warten falls mehrere Aufrufe parallel getätigt wurden.
            intRunner = 0
            ' Waits while another request holds REST_EXECUTE, sleeping 0, 1, 2 ... 499 ms. After
            ' 500 rounds (about 125 s in total) the request is sent anyway.
            SyncLock REST_EXECUTE_Lock
                Do While REST_EXECUTE = True And intRunner < 500
                    System.Threading.Thread.Sleep(intRunner)
                    intRunner += 1
                Loop
                'lockt andere Anfragen - bis unten gesetzt wird
                REST_EXECUTE = True
            End SyncLock
            'Initialisiert den Request - Pflichtfeld - erlaubt automatisch alle anderen Parameter in der REST API
            ChilkatRest.AddHeader("Content-Type", "application/json")
            ChilkatRest.AddHeader("Accept", "application/vnd.api+json")
            'Bei Salutation_Insert nicht übergeben!
            ChilkatRest.RemoveHeader("sw-language-id")
            success = ChilkatRest.FullRequestSb("POST", strPOST, req, resp)
            REST_EXECUTE = False 'lockt andere Anfragen - wieder freigeben

            ' An expired token shows up only in the response text. The next pass fetches a new
            ' token, up to three attempts in all.
            If resp.ToString.ToLower.Contains("access token is invalid") Or resp.ToString.ToLower.Contains("authorization required") Then
                'Ungültig gewordener und noch nicht im Cache invalidierter Token behandeln --------------------------------
                intTokenAttemp += 1
                If intTokenAttemp < 3 Then Continue Do
            End If

            'Hier die Fehlermeldung jetzt auswerten: (macht alle erforderlichen Aktionen schon intern)
            If ChilkatRest_CheckLastErrors(ChilkatRest.LastErrorText, intTokenAttemp) = False Then Exit Do
            intTokenAttemp += 1
            If intTokenAttemp >= 3 Then Exit Do 'Aufhören

        Loop

        If success = False Then
            strReturn = "Fehler beim Anlegen einer Anrede (APISUCCESS): " & vbNewLine
            strReturn &= "Request: " & req.ToString & vbNewLine
            strReturn &= "Response: " & resp.ToString & vbNewLine
            strReturn &= "Post: " & SWRestAbsolutePath & "/api" & SWApiVersion & "/salutation" & vbNewLine
            strReturn &= "Werte: ID = " & id.ToLower & vbNewLine
            strReturn &= "salutationKey: SHOPCONNECT" & vbNewLine
            strReturn &= "displayName: SHOPCONNECT" & vbNewLine
            strReturn &= "letterName: SHOPCONNECT" & vbNewLine
            If resp.ToString.ToLower.Contains("this value should not be blank") Then
                strReturn &= "Es wird ein Wert erwartet, der hier nicht zugewiesen ist. Schauen Sie in der Zeile höher (Response) nach dem Wort: 'pointer' - der zeigt das Feld auf, das keinen Wert hat, der aber einen haben sollte."
            End If
            strReturn &= ChilkatRest.LastErrorText
        Else
            ' A successful call that returns any response body still counts as failure. Only an
            ' empty body means the salutation was created.
            If resp.ToString.Trim <> vbNullString Then
                strReturn = "Fehler beim Anlegen eines Anrede (RESPONSE erhalten): " & vbNewLine
                strReturn &= "Request: " & req.ToString & vbNewLine
                strReturn &= Shopware6_API_CheckResponseBody(resp.ToString)
                strReturn &= "Response: " & resp.ToString & vbNewLine
                strReturn &= "Post: " & SWRestAbsolutePath & "/api" & SWApiVersion & "/salutation" & vbNewLine
                strReturn &= "Werte: ID = " & id.ToLower & vbNewLine
                strReturn &= "salutationKey: SHOPCONNECT" & vbNewLine
                strReturn &= "displayName: SHOPCONNECT" & vbNewLine
                strReturn &= "letterName: SHOPCONNECT" & vbNewLine
                strReturn &= ChilkatRest.LastErrorText
            Else
                'Ein Leerstring = kein Fehler
                Return ""
            End If
        End If

' All failure paths end here: the text is logged and the caller gets only "!".
ErrorHandling:
        mdlAllgemein.Protokoll.WriteErrorEntry("Shopware6_Salutation_Insert:" & strReturn)
        Return "!"
    End Function

    ''' <summary>
    ''' Löscht eine Anrede über die SW6-Rest API 
    ''' </summary>
    ''' <param name="SWSalutationID">Die zu löschende Anreder GUID</param>
    ''' <returns>"" Wenn alles geklappt hat, ansonsten "!"</returns>
    Public Function Shopware6_salutation_Delete(ByVal SWSalutationID As String) As String
        Dim strReturn As String
        Dim intTokenAttemp As Integer = 0
        Dim intRunner As Integer

        Dim strRestAnswer As String
        Dim success As Boolean

        'URL: http(s)://localhost:8000/api/salutation/{id} [DELETE] - der Absolute Pfad wird aus der Shopadresse geholt
        Dim strPOST As String = mdlFBDatenbank.FBHashGetProgrammParameter("SHOPADRESSE", FBProgramParameterType.STRING).ToString
        Dim SWRestAbsolutePath As String
        SWRestAbsolutePath = mdlAllgemein.ExtractAbsolutePathfromURL(strPOST)

        ' Same retry as in Insert, but without the token-text check. Only the error check and the
        ' attempt counter end the loop.
        Do
            If Shopware6_APIGetAccessToken(intTokenAttemp) = False Then
                strReturn = "(Shopware6_Salutation_Delete): Ein Fehler ist aufgetreten beim Versuch einen API Zugriffstoken zu bekommen."
                GoTo ErrorHandling
            End If

            'Shopware delete Salutation request (Ein Lösch-Request von Shopware ergibt keine errors - selbst wenn die ID die gelöscht wurde nicht vorhanden ist.)
            strPOST = SWRestAbsolutePath & "/api" & SWApiVersion & "/salutation/" & SWSalutationID.ToLower
            mdlAllgemein.Protokoll.WriteEntry("Shopware6_Salutation_Delete: " & strPOST, 10)

            'Nun noch warten falls mehrere Aufrufe parallel getätigt wurden.
            intRunner = 0
            SyncLock REST_EXECUTE_Lock
                Do While REST_EXECUTE = True And intRunner < 500
                    System.Threading.Thread.Sleep(intRunner)
                    intRunner += 1
                Loop
                'lockt andere Anfragen - bis unten gesetzt wird
                REST_EXECUTE = True
            End SyncLock
            ChilkatRest.AddHeader("Content-Type", "application/json")
            ChilkatRest.AddHeader("Accept", "application/vnd.api+json")
            'Ohne SW-Language-ID
            Call ChilkatRest.RemoveHeader("sw-language-id")
            ' The return value is the response body. An empty string means the shop reported
            ' nothing.
            strRestAnswer = ChilkatRest.FullRequestNoBody("DELETE", strPOST)
            success = ChilkatRest.LastMethodSuccess
            REST_EXECUTE = False 'lockt andere Anfragen - wieder freigeben

            'Hier die Fehlermeldung jetzt auswerten: (macht alle erforderlichen Aktionen schon intern)
            If ChilkatRest_CheckLastErrors(ChilkatRest.LastErrorText, intTokenAttemp) = False Then Exit Do
            intTokenAttemp += 1
            If intTokenAttemp >= 3 Then Exit Do 'Aufhören

        Loop

        ' A "not found" answer counts as success, because the salutation is gone either way.
        If success = False OrElse (strRestAnswer <> vbNullString AndAlso Not (strRestAnswer.ToLower.Contains("not found") Or strRestAnswer.ToUpper.Contains("RESOURCE_NOT_FOUND"))) Then
            strReturn = "Fehler beim Löschen einer Anrede (RESPONSE erhalten): " & vbNewLine
            strReturn &= "Request: (DELETE) " & SWRestAbsolutePath & "/api" & SWApiVersion & "/salutation/" & SWSalutationID.ToLower & vbNewLine
            strReturn &= "Response: " & strRestAnswer & vbNewLine
            strReturn &= ChilkatRest.LastErrorText
        Else
            'Ein Leerstring = kein Fehler
            'Wenn der Shop sagt dass es schon nicht mehr da ist - dann hat der Lösch-Befehl ja gewirkt - also alles Okay
            Return ""
        End If

ErrorHandling:
        mdlAllgemein.Protokoll.WriteErrorEntry("Shopware6_salutation_Delete:" & strReturn)
        Return "!"
    End Function

End Module
