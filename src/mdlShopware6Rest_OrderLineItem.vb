' Talks to the Shopware 6 admin REST API through the shared ChilkatRest connection: one function
' posts a custom line item to an order, recalculates it and then patches the order, and the other
' reads an order's line items into a sorted map. Both run inside a retry loop: get an access
' token, wait on the shared REST_EXECUTE flag under REST_EXECUTE_Lock, send, and go round again
' while authtry is below 3. A retry happens when the response mentions an invalid token or
' ChilkatRest_CheckLastErrors returns True. Errors end at a Fehlerprotokoll label that writes to
' Protokoll.WriteErrorEntry.
Imports System.Threading
Imports Chilkat

Module MdlShopware6Rest_OrderLineItem


    ''' <summary>Inserts the lineItem into shopware 6.
    '''  </summary>
    ''' <returns>String.</returns>
    Public Function Shopware6_OrderLineItem_Insert() As String
        ' Created once per call, so on a retry the same Update calls write to the same paths and
        ' overwrite the earlier values instead of adding new ones.
        Dim mycJso As New JsonObject

        Dim success As Boolean
        Dim myResponse As New StringBuilder
        Dim myrequest As New StringBuilder
        Dim rest As String = ""
        ' Counts retries and is passed to Shopware6_APIGetAccessToken and
        ' ChilkatRest_CheckLastErrors; the loop only continues while it is below 3.
        Dim authtry As Integer = 0
        Dim I As Integer

        Dim shopadr As String = FBHashGetProgrammParameter("SHOPADRESSE", FBProgramParameterType.String).ToString
        ' Every request URL below is this value followed by an API path.
        Dim shopwebaddress As String = ExtractAbsolutePathfromURL(shopadr)

        While True
            If Not Shopware6_APIGetAccessToken(authtry) Then
                rest = "(OrderLineItem_Insert) Ein Fehler ist aufgetreten beim Versuch einen API Zugriffstoken zu bekommen."
                GoTo Fehlerprotokoll
            End If

            '---> Sync durchführen
            myrequest.Clear()
            ' Sends an empty-body POST to the message-queue consume action before the line item;
            ' if it fails, the jump leaves rest empty, so the error log carries no detail text.
            success = ChilkatRest.FullRequestSb("POST",
                                        shopwebaddress & "/api/v3/_action/message-queue/consume",
                                        myrequest,
                                        myResponse)
            If Not success Then
                GoTo Fehlerprotokoll
            End If

            '---> Genauer Versuch
            'Ergänze mal mit den Zusatzfeldern:
            mycJso.UpdateString("label", "TEST1")
            mycJso.UpdateInt("quantity", 1)
            mycJso.UpdateString("type", "custom")
            ' A new GUID without dashes (32 hex characters) on every pass, so a retried pass sends
            ' a different identifier.
            mycJso.UpdateString("identifier", Replace(System.Guid.NewGuid.ToString, "-", ""))
            mycJso.UpdateString("description", "custom line item")
            ' The dotted paths and [0] build nested JSON: priceDefinition { isCalculated,
            ' taxRules: [ { taxRate: 19, percentage: 100 } ], price: 10 }.
            mycJso.UpdateBool("priceDefinition.isCalculated", True)
            mycJso.UpdateInt("priceDefinition.taxRules[0].taxRate", 19)
            mycJso.UpdateInt("priceDefinition.taxRules[0].percentage", 100)
            mycJso.UpdateInt("priceDefinition.price", 10)


            myrequest.Clear()
            If Not mycJso.EmitSb(myrequest) Then
                rest = "Fehler beim Erzeugen des JSON Strings: " & mycJso.LastErrorText
                GoTo Fehlerprotokoll
            End If
            Protokoll.WriteEntry("OrderLineItem_Insert: " & myrequest.ToString, 10)

            '---> Workaroundfehler aktivieren
            SyncLock REST_EXECUTE_Lock
                For I = 0 To 499
                    If Not REST_EXECUTE Then Exit For
                    Thread.Sleep(I)
                Next

                ' The headers are set on the shared ChilkatRest object and stay for later
                ' requests, so sw-version-id is removed again at both exits of this function.
                ChilkatRest.AddHeader("Content-Type", "application/json")
                ChilkatRest.AddHeader("Accept", "application/vnd.api+json")
                ChilkatRest.RemoveHeader("sw-language-id")
                ChilkatRest.AddHeader("sw-version-id", "7160377491a64891bfe256bc2fe6a55f")

                ' Set inside the lock but cleared only after the request, outside it, so other
                ' callers polling the flag wait for the duration of this POST.
                REST_EXECUTE = True
            End SyncLock
            success = ChilkatRest.FullRequestSb("POST",
                                                shopwebaddress & "/api/v2/_action/order/4affcc14cbb347a1affbceef31249dc6/lineItem",
                                                myrequest,
                                                myResponse)
            REST_EXECUTE = False

            ' Recalculation runs only when the line-item POST succeeded with a status below 300;
            ' it reuses myResponse, so the checks that follow look at the recalculate response.
            If success AndAlso ChilkatRest.ResponseStatusCode < 300 Then
                myrequest.Clear()
                success = ChilkatRest.FullRequestSb("POST",
                                                    shopwebaddress & "/api/v2/_action/order/4affcc14cbb347a1affbceef31249dc6/recalculate",
                                                    myrequest,
                                                    myResponse)
            End If
            ' Authorization problems are found only by matching text in the lower-cased response
            ' body.
            If myResponse.ToString.ToLower.Contains("access token is invalid") Or
               myResponse.ToString.ToLower.Contains("authorization required") Then
                authtry += 1
                If authtry < 3 Then
                    Continue While
                End If
            End If
            ' Can raise authtry a second time in the same pass when the token text check above has
            ' already raised it.
            If ChilkatRest_CheckLastErrors(ChilkatRest.LastErrorText, authtry) Then
                authtry += 1
                If authtry < 3 Then
                    Continue While
                End If
            End If
            Exit While
        End While

        ' success holds the result of the last request sent (recalculate if it ran, otherwise the
        ' line-item POST), yet the message always names the lineItem URL.
        If Not success Then
            rest = "Fehler beim Anlegen einer Orderline (APISUCCESS): " & vbCrLf
            rest = rest & "Request: " & myrequest.ToString & vbCrLf
            rest = rest & "Response: " & myResponse.ToString & vbCrLf
            rest = rest & "Post: " & shopwebaddress & "/api/v2/_action/order/4affcc14cbb347a1affbceef31249dc6/lineItem" & vbCrLf
            rest = rest & ChilkatRest.LastErrorText
        Else
            ' Even after a successful request, a non-empty body is reported as an error; only an
            ' empty body leads on to the PATCH.
            If Not myResponse.ToString.Trim = "" Then
                rest = "Fehler beim Anlegen einer Orderline (RESPONSE erhalten): " & vbCrLf
                rest = rest & "Request: " & myrequest.ToString & vbCrLf
                rest = rest & "Response: " & myResponse.ToString & vbCrLf
                rest = rest & "Post: " & shopwebaddress & "/api/v2/_action/order/4affcc14cbb347a1affbceef31249dc6/lineItem" & vbCrLf
                If myResponse.ToString.ToLower.Contains("this value should not be blank") Then
                    rest = rest & "Es wird ein Wert erwartet, der hier nicht zugewiesen ist. Schauen Sie in der Zeile höher (Response) nach dem Wort: 'pointer' - der zeigt das Feld auf, das keinen Wert hat, der aber einen haben sollte."
                End If
                rest = rest & ChilkatRest.LastErrorText
            Else
                '---> Die Status Änderung muss mit PATCH realisiert werden.
                myrequest.Clear()
                ' The PATCH sends an empty body and its result is not checked, so the function
                ' returns "" whatever it reports.
                success = ChilkatRest.FullRequestSb("PATCH", shopwebaddress & "/api/v3/order/4affcc14cbb347a1affbceef31249dc6", myrequest, myResponse)
                ChilkatRest.RemoveHeader("sw-version-id")
                Return ""
            End If
        End If
' Reached by GoTo on token, queue or JSON-emit failure, and by falling through from both error
' branches above; callers get "!" on every error.
Fehlerprotokoll:
        ChilkatRest.RemoveHeader("sw-version-id")
        Protokoll.WriteErrorEntry("OrderLineItem_Insert:" & rest)
        Return "!"
    End Function
    ''' <summary>
    ''' Findet den Sortierungsschlüssel einer LineItemID anhand der Ordernumber der Bestellposition heraus.
    ''' entitiy order/{orderid}/lineitems
    ''' </summary>
    ''' <param name="orderid">string.</param>
    ''' <param name="ordernumber">Optional String.</param>
    ''' <returns>SortedDictionary(of String, String): Key: OrderXXXX-10001 - Value: lineitemid.</returns>
    Public Function Shopware6_OrderLineItem_GetSortOrder(orderid As String, Optional ordernumber As String = "") As SortedDictionary(Of String, String)
        Dim mycJso As New JsonObject
        Dim response As String = ""
        Dim myResponse As New StringBuilder
        Dim I As Integer
        Dim shopadr As String = FBHashGetProgrammParameter("SHOPADRESSE", FBProgramParameterType.String).ToString
        Dim shopwebaddress As String = ExtractAbsolutePathfromURL(shopadr)
        Dim url As String
        Dim success As Boolean
        Dim authtry As Integer = 0
        Dim myval As String
        Dim mylen As Integer
        Dim counter As Integer


        ' Keys are ordernumber plus "-" plus 10000+position; on the success path each value is a
        ' lower-cased line-item id.
        Dim myList As New SortedDictionary(Of String, String)

        ' Lower-cased before it goes into the URL and into the log messages.
        orderid = orderid.ToLower
        myList.Clear()


        While True
            If Not Shopware6_APIGetAccessToken(authtry) Then
                response = "(Shopware6_OrderLineItem_Get) Ein Fehler ist aufgetreten beim Versuch einen API Zugriffstoken zu bekommen."
                GoTo Fehlerprotokoll
            End If

            ' SWApiVersion comes directly after "/api" and is also used in the error texts.
            url = shopwebaddress & "/api" & SWApiVersion & "/order/" & orderid & "/line-items"
            Protokoll.WriteEntry("Shopware6_OrderLineItem_Get: " & url, 10)
            '---> Workaroundfehler aktivieren
            SyncLock REST_EXECUTE_Lock
                For I = 0 To 499
                    If Not REST_EXECUTE Then Exit For
                    Thread.Sleep(I)
                Next
                REST_EXECUTE = True
            End SyncLock
            ' Unlike the insert, these headers are added after the lock has been released.
            ChilkatRest.AddHeader("Content-Type", "application/json")
            ChilkatRest.AddHeader("accept", "application/vnd.api+json")

            success = ChilkatRest.FullRequestNoBodySb("GET", url, myResponse)
            REST_EXECUTE = False

            ' Only the "access token is invalid" text is checked here, not "authorization
            ' required".
            If myResponse.ToString.ToLower.Contains("access token is invalid") Then
                authtry += 1
                If authtry < 3 Then
                    Continue While
                End If
            End If

            If ChilkatRest_CheckLastErrors(ChilkatRest.LastErrorText, authtry) Then
                authtry += 1
                If authtry < 3 Then
                    Continue While
                End If
            End If
            ' An "INTERNAL SERVER ERROR" body also costs a retry; once authtry reaches 3 the loop
            ' ends with that body still in myResponse.
            If Not myResponse.ToString.ToUpper.Contains("INTERNAL SERVER ERROR") Then
                Exit While
            Else
                authtry += 1
                If authtry >= 3 Then
                    Exit While
                End If
            End If
        End While

        ' This branch and the not-success branch both fall through to Fehlerprotokoll, since the
        ' only early return is on the parsed-data path.
        If myResponse.ToString.ToUpper.Contains("INTERNAL SERVER ERROR") Then
            response = "(Shopware6_OrderLineItem_GetSortOrder) Fehler beim Erkennen der Reihenfolge von Bestellpositionen aus der Bestellung: " & orderid & " (APISUCCESS1): " & vbCrLf
            response = response & "Weblink: " & url & vbCrLf
            response = response & "Response: " & myResponse.ToString & vbCrLf
            response = response & "Get: " & shopwebaddress & "/api" & SWApiVersion & "/order" & vbCrLf
            response = response & ChilkatRest.LastErrorText
        Else
            If Not success Then
                response = "(Shopware6_OrderLineItem_GetSortOrder) Fehler beim Erkennen der Reihenfolge der Bestellpositionen bei der Bestellung: " & orderid & " (APISUCCESS2): " & vbCrLf
                response = response & "Weblink: " & url & vbCrLf
                response = response & "Response: " & myResponse.ToString & vbCrLf
                response = response & "Get: " & shopwebaddress & "/api" & SWApiVersion & "/order" & vbCrLf
                response = response & ChilkatRest.LastErrorText
            Else
                mycJso.Clear()
                Try
                    ' A load failure is thrown so that the Catch builds the message and jumps to
                    ' the error log.
                    If Not mycJso.LoadSb(myResponse) Then Throw New Exception("JSON konnte nicht geladen werden.")

                Catch ex As Exception
                    response = "(Shopware6_OrderLineItem_GetSortOrder) Es gab einen Fehler beim Versuch die Rückgabedaten: " & myResponse.ToString & " in ein JSON Object zu übernehmen." & vbCrLf
                    response = response & "Shopaufrufadresse: " & shopwebaddress & "/api" & SWApiVersion & "/order/" & orderid & "/line-items" & vbCrLf
                    response = response & "Weblink: " & url & vbCrLf
                    response = response & mycJso.LastErrorText & vbCrLf
                    response = response & ex.Message & vbCrLf
                    response = response & "JSONFEHLER: " & mycJso.LastErrorText & vbCrLf
                    GoTo Fehlerprotokoll
                End Try

                Try
                    mylen = mycJso.SizeOfArray("data")
                Catch ex As Exception
                    response = "(Shopware6_OrderLineItem_GetSortOrder) Es gab einen Fehler beim Versuch die Rückgabedaten: " & myResponse.ToString & " in ein JSON Object zu übernehmen." & vbCrLf
                    response = response & "Shopaufrufadresse: " & shopwebaddress & "/api" & SWApiVersion & "/order/" & orderid & "/line-items" & vbCrLf
                    response = response & "Weblink: " & url & vbCrLf
                    response = response & mycJso.LastErrorText & vbCrLf
                    response = response & ex.Message & vbCrLf
                    response = response & "JSONFEHLER: " & mycJso.LastErrorText & vbCrLf
                    GoTo Fehlerprotokoll
                End Try
                ' A count of 0 logs a warning and returns an empty map; any other count below 1
                ' also leaves the loop body unrun.
                If mylen = 0 Then
                    Meldung = "In der Bestellung: " & ordernumber & " (" & orderid & ") wurde keine einzige Bestellposition gefunden. --> Bestellung gegebenenfalls über Wartung ausbuchen!"
                    Protokoll.WriteErrorEntry(Meldung)
                Else
                    For counter = 0 To mylen - 1
                        ' Sets the index that Chilkat substitutes for "i" in the "data[i].id"
                        ' path.
                        mycJso.I = counter
                        myval = mycJso.StringOf("data[i].id")

                        ' The position number is fixed at five digits, so the SortedDictionary's
                        ' string order matches server order: counter 0 gives "-10000" and counter
                        ' 2 gives "-10002". Keys are unique because each counter is used once.
                        myList.Add(ordernumber & "-" & (10000 + counter).ToString, myval.ToLower)

                        Protokoll.WriteEntry("  Positionssortierung: " & ordernumber & "-" & (10000 + counter).ToString & " - " & myval.ToLower, 10)
                    Next
                End If
                If Not response = "" Then
                    Protokoll.WriteEntry("Es gab eine unerwartete Meldung bei ordernumber: " & response, 999)
                End If
                Return myList
            End If
        End If

' On every path into this label myList is still empty, so callers can tell a failure apart from an
' order without line items only through the log.
Fehlerprotokoll:
        Protokoll.WriteErrorEntry("Shopware6_OrderLineItem_Get:" & response)
        If Not ordernumber = "" Then
            Protokoll.WriteErrorEntry("Der Fehler taucht auf bei der Bestellung: " & ordernumber)
        End If

        Return myList

    End Function



End Module
