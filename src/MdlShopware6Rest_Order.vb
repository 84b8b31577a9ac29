' Reads and changes Shopware 6 orders through the Admin REST API on the shared ChilkatRest object,
' plus direct MySQL lookups into the shop database. Both REST calls follow the same sequence:
' fetch an access token, wait on the shared REST_EXECUTE flag under REST_EXECUTE_Lock, set
' headers, send, then run another pass (at most three in total) when the body reports a token
' problem or ChilkatRest_CheckLastErrors returns True. Failures are logged and signalled by
' returning "!"; success returns the value or an empty string. GetLastOrderVersionID feeds the
' newest order id from MySQL into Shopware6_Order_GetVersionID.
Imports Chilkat
Imports System.Net
Imports System.Web

Module MdlShopware6Rest_Order

    ''' <summary>
    ''' Fetches one order with GET /order/{id} and returns the versionId read from
    ''' data.attributes.versionId, or "!" after logging when the token, request, JSON load or field
    ''' lookup fails. ordernumber only adds detail to log messages and is never sent to the shop.
    ''' </summary>
    Public Function Shopware6_Order_GetVersionID(orderid As String, Optional ordernumber As String = "") As String
        Dim strFehlerText As String = ""
        Dim jsonObjektID As New JsonObject
        'Dieses Fleidl auslesen und als Rückgabewert liefern:
        Dim RESPONSEDATEN As New Chilkat.StringBuilder
        Dim strOrderVersionID As String
        Dim shopURL As String
        shopURL = FBHashGetProgrammParameter("SHOPADRESSE", FBProgramParameterType.STRING).ToString
        Dim URLDomain As String = ExtractAbsolutePathfromURL(shopURL)
        Dim weblink As String
        Dim rf As Boolean
        Dim intRetries As Integer = 0
        ' Lowercased once before the loop, so every pass and every error message uses the same
        ' lowercase id.
        orderid = orderid.ToLower
        ' intRetries counts passes across all retry reasons and is also handed to the token
        ' function. Each reason loops again only while the raised counter is below 3, so at most
        ' three passes run. Example: an invalid-token reply on passes 1 and 2 raises it to 1 and 2
        ' and loops; a third such reply raises it to 3 and falls through to the later checks.
        Do
            'Token neu holen, falls der alte abgelaufen ist:
            If Not Shopware6_APIGetAccessToken(intRetries) Then
                strFehlerText = "(Order_GetVersionID) Ein Fehler ist aufgetreten beim Versuch einen API Zugriffstoken zu bekommen."
                GoTo FEHLERAUSGABE
            End If

            weblink = URLDomain & "/api" & SWApiVersion & "/order/" & orderid
            Protokoll.WriteEntry("Shopware6_Order_GetVersionID: " & weblink, 10)

            ' REST_EXECUTE is a flag shared with the other REST functions; here it is set and
            ' cleared inside the same SyncLock around the request on the shared ChilkatRest
            ' object.
            SyncLock REST_EXECUTE_Lock
                'sleep, solange andere den Zugriff sperren:
                Dim i As Integer = 0
                ' Waits while another caller holds REST_EXECUTE, sleeping 0, 1, 2 … 499 ms, so the
                ' wait is capped at 0+1+…+499 = 124750 ms (about 125 s) before the request is sent
                ' anyway. The SyncLock is held during the wait, so other threads entering this
                ' block queue behind it.
                Do While REST_EXECUTE And i < 500
                    System.Threading.Thread.Sleep(i)
                    i += 1
                Loop
                If REST_EXECUTE Then
                    Protokoll.WriteErrorEntry("Shopware6_Order_GetVersionID: REST-Zugriff ist weiterhin gesperrt, die Anfrage wird trotzdem ausgeführt.")
                End If
                'jetzt sperren:
                REST_EXECUTE = True
                ChilkatRest.AddHeader("Content-Type", "application/json")
                ChilkatRest.AddHeader("accept", "application/vnd.api+json")
                ChilkatRest.AddHeader("sw-language-id", HauptspracheID.ToLower)
                ' rf holds Chilkat's success flag and RESPONSEDATEN the body; rf is only tested
                ' after the loop has exited.
                rf = ChilkatRest.FullRequestNoBodySb("GET", weblink, RESPONSEDATEN)
                'REST wieder freigeben:
                REST_EXECUTE = False
            End SyncLock

            ' On this reply the next pass calls Shopware6_APIGetAccessToken with the raised
            ' counter; on the third such reply the code falls through instead.
            If RESPONSEDATEN.ToString.ToLower.Contains("access token is invalid") Then
                intRetries += 1
                If intRetries < 3 Then Continue Do
            End If

            'Fehler protokollieren, jedoch ggf. die Operation wiederholen:
            If ChilkatRest_CheckLastErrors(ChilkatRest.LastErrorText, intRetries) Then
                intRetries += 1
                If intRetries < 3 Then Continue Do
            End If


            ' Retried like the cases above, but once the counter reaches 3 this case ends the
            ' function with "!" instead of falling through.
            If RESPONSEDATEN.ToString.ToUpper.Contains("INTERNAL SERVER ERROR") Then
                intRetries += 1
                If intRetries < 3 Then Continue Do
                strFehlerText = "(Order_GetVersionID) Fehler beim Erkennen der richtigen VersionID bei der Bestellung: " & orderid & " (APISUCCESS1): " & vbNewLine
                strFehlerText &= "Weblink: " & weblink & vbNewLine
                strFehlerText &= "Response: " & RESPONSEDATEN.ToString & vbNewLine
                strFehlerText &= "Get: " & URLDomain & "/api" & SWApiVersion & "/order" & vbNewLine
                strFehlerText &= ChilkatRest.LastErrorText
                GoTo FEHLERAUSGABE
            End If

            Exit Do
        Loop


        ' A false flag from the last pass is fatal even when none of the retry rules matched.
        If Not rf Then
            strFehlerText = "(Order_GetVersionID) Fehler beim Erkennen der richtigen VersionID bei der Bestellung: " & orderid & " (APISUCCESS2): " & vbNewLine

            strFehlerText &= "Weblink: " & weblink & vbNewLine
            strFehlerText &= "Response: " & RESPONSEDATEN.ToString & vbNewLine
            strFehlerText &= "Get: " & URLDomain & "/api" & SWApiVersion & "/order" & vbNewLine
            strFehlerText &= ChilkatRest.LastErrorText
            GoTo FEHLERAUSGABE
        End If


        'In jsonObjektID speichern:
        jsonObjektID.Clear()
        Try
            ' Only parse errors that throw land in the Catch; a body that loads but lacks the
            ' field is handled by the Nothing check below.
            jsonObjektID.LoadSb(RESPONSEDATEN)
        Catch ex As Exception
            strFehlerText = "(Order_GetVersionID) Es gab einen Fehler beim Versuch die Rückgabedaten: " & RESPONSEDATEN.ToString & " in ein JSON Object zu übernehmen." & vbNewLine
            strFehlerText &= "Shopaufrufadresse: " & URLDomain & "/api" & SWApiVersion & "/order/" & orderid & vbNewLine
            strFehlerText &= "Weblink: " & weblink & vbNewLine
            strFehlerText &= jsonObjektID.LastErrorText & vbNewLine
            strFehlerText &= ex.Message & vbNewLine
            strFehlerText &= "JSONFEHLER: " & jsonObjektID.LastErrorText & vbNewLine
            GoTo FEHLERAUSGABE
        End Try


        'Rückgabe ist jetzt folgender Text:
        'data":{"type":"order","id":"04423020b42b47a9939b067ec1d29511","attributes":{"versionId":"0fa91ce3e96a4bc2be4491fe538a2cb7",
        strOrderVersionID = jsonObjektID.StringOf("data.attributes.versionId")

        ' StringOf yields Nothing when data.attributes.versionId is absent, as with an error body;
        ' that case is logged together with the shop's error details and returns "!".
        If IsNothing(strOrderVersionID) Then
            If ordernumber <> "" Then
                strFehlerText = "Fehler beim Erkennen der VersionID aus der Bestellung: " & ordernumber & " - ID: " & orderid &
                    " (RESPONSE erhalten): " & vbNewLine
            Else
                strFehlerText = "Fehler beim Erkennen der VersionID aus der Bestellung: " & orderid & " (RESPONSE erhalten): " & vbNewLine
            End If

            strFehlerText &= "Weblink: " & weblink & vbNewLine
            strFehlerText &= Shopware6_API_CheckResponseBody(RESPONSEDATEN.ToString) & vbNewLine
            If RESPONSEDATEN.ToString.Contains("INVALID_UUID") Then
                strFehlerText &= "Es scheint, dass es die Bestellung mit der ID: " & orderid & " gar nicht mehr im Shop gibt!" & vbNewLine
            End If
            strFehlerText &= "Response: " & RESPONSEDATEN.ToString & vbNewLine
            strFehlerText &= "GET: " & URLDomain & "/api" & SWApiVersion & "/order" & vbNewLine
            strFehlerText &= jsonObjektID.LastErrorText
            GoTo FEHLERAUSGABE

        Else
            If strFehlerText <> "" Then
                Protokoll.WriteEntry("Es gab eine unerwartete Meldung bei Shopware6_Order_GetversionID: " & strFehlerText, 999)
            End If

            Protokoll.WriteEntry("Shopware6_Order_GetVersionID - ausgelesene Order_Version_id: " & strOrderVersionID, 10)
            Shopware6_Order_GetVersionID = strOrderVersionID
            Exit Function
        End If


' Shared failure exit: logs the collected text, plus the order number when one was given, and
' returns "!", which callers such as GetLastOrderVersionID test for.
FEHLERAUSGABE:

        Protokoll.WriteErrorEntry("Shopware6_Order_GetVersionID:" & strFehlerText)
        If ordernumber <> "" Then Protokoll.WriteErrorEntry("Der Fehler taucht auf bei der Bestellung: " & ordernumber)

        Shopware6_Order_GetVersionID = "!"
        Exit Function
    End Function
    ''' <summary>
    ''' Merges the given tracking codes with those already stored on the order's most recently
    ''' updated delivery and sends the union with PATCH /order/{id}. The customer id and remote
    ''' address come from order_customer and the delivery id from order_delivery via MySQL. If there
    ''' is no delivery row, a new delivery id is generated. Returns "" on success or when nothing
    ''' changed, and "!" after logging on failure.
    ''' </summary>
    Public Function Shopware6_Order_UpdateTrackingCode(orderID As String, TrackingCodesList As HashSet(Of String)) As String
        Dim payload As New Chilkat.JsonObject
        Dim success As Boolean
        Dim strResponseBody As New Chilkat.StringBuilder
        Dim strRequestBody As New Chilkat.StringBuilder
        Dim strFehlertext As String
        Dim intRetries As Integer = 0
        Dim shopURL As String
        shopURL = FBHashGetProgrammParameter("SHOPADRESSE", FBProgramParameterType.STRING).ToString
        Dim URLDomain As String = ExtractAbsolutePathfromURL(shopURL)
        Dim shoporderURL As String 'Die URL zur Bestellung mit der ID
        Dim shoporderCUSTOMERID As String
        Dim CustomerRemoteAddress As String
        Dim strSQL As String

        Dim vorhandenetrackings As String = ""
        Dim orderdelieryID As String
        Dim Trackingcodes() As String
        Dim HashTrackingCodes As HashSet(Of String)
        Dim NewTrackingCodeList As New HashSet(Of String)


        ' An empty set returns "" at once, without touching the database or the shop.
        If TrackingCodesList.Count = 0 Then
            Protokoll.WriteEntry("Die Routine Shopware6_Order_UpdateTrackingCode soll für die OrderID: " & orderID.ToLower & " einen Trackingcode hinzufügen - es wurde aber kein Trackingcode übergeben.", 10)
            GoTo Sofortraus
        End If

        strFehlertext = "Shopware6_Order_UpdateTrackingCode: OrderID: " & orderID.ToLower & " folgende Trackingcodes werden geprüft / hinzugefügt: "
        For Each ANewTrackingCode In TrackingCodesList
            strFehlertext &= ANewTrackingCode & ","
        Next
        If strFehlertext.EndsWith(",") Then strFehlertext = Left(strFehlertext, strFehlertext.Length - 1)
        Protokoll.WriteEntry(strFehlertext, 10)

        'Hole zur Bestellungs-ID den customer heraus:
        Dim sqlOrderID As String = orderID.ToLower.Replace("\", "\\").Replace("'", "''")
        ' The id is lowercased and has backslashes and single quotes doubled before it goes into
        ' the string literal. unhex turns the hex text back into the binary id; MySQL's hex()
        ' returns uppercase, which is why the results are lowercased.
        strSQL = "Select hex(id) as ordercustomerid,remote_address from order_customer where order_customer.order_id=unhex('" & sqlOrderID & "');"
        MySQLFillDataset("ordercustomer", 42, "", strSQL, "")
        ' With no buyer row there is no customer id or remote address for the payload, so both the
        ' missing and the empty table fail with "!".
        If IsNothing(MySQLDataset.Tables("ordercustomer")) Then
            strFehlertext = "(1 - Order_UpdateTrackingCode) Kann zur OrderID: " & orderID.ToLower & " keinen Käufer finden - Trackingcode kann nicht hinterlegt werden!"
            GoTo FEHLERAUSGABE
        ElseIf MySQLDataset.Tables("ordercustomer").Rows.Count = 0 Then
            strFehlertext = "(2 - Order_UpdateTrackingCode) Kann zur OrderID: " & orderID.ToLower & " keinen Käufer finden - Trackingcode kann nicht hinterlegt werden!"
            GoTo FEHLERAUSGABE
        Else
            shoporderCUSTOMERID = StringNOTDBNull(MySQLDataset.Tables("ordercustomer").Rows(0)("ordercustomerid"), "").ToLower
            CustomerRemoteAddress = StringNOTDBNull(MySQLDataset.Tables("ordercustomer").Rows(0)("remote_address"), "")
            Protokoll.WriteEntry("Die OrderCustomerID lautet: " & shoporderCUSTOMERID & ", die RemoteAddress lautet: " & CustomerRemoteAddress, 10)
        End If


        'Mit der Zusatztabelle wird die OrderID und die TrackingCodes() nicht angezeigt, weil es besser ist, die rauszulassen.
        'Nachteil: Es gibt auch keine Daten zur CustomerID. Die ist aber die RemoteAdress in der Tabelle order_customer und muss als RemoteAdress identisch übermittelt werden.
        strSQL = "Select hex(id) as orderdeliveryid,tracking_codes from order_delivery where order_delivery.order_id=unhex('" & sqlOrderID & "') " &
            "order by updated_at desc limit 1;;"
        ' The preceding query keeps only the delivery with the latest updated_at, so on an order
        ' with several deliveries the codes go to that one.
        MySQLFillDataset("orderdelivery", 42, "", strSQL, "")
        If IsNothing(MySQLDataset.Tables("orderdelivery")) Then
            vorhandenetrackings = ""
            orderdelieryID = ""
            Protokoll.WriteEntry("(3 - Order_UpdateTrackingCode) kann keinen vorhandenen Trackingcode finden", 10)
        ElseIf MySQLDataset.Tables("orderdelivery").Rows.Count = 0 Then
            vorhandenetrackings = ""
            orderdelieryID = ""
            Protokoll.WriteEntry("(4 - Order_UpdateTrackingCode) kann keinen vorhandenen Trackingcode finden - einen Delivery Datensatz gibt es gar nicht", 10)
        Else
            ' tracking_codes holds JSON array text such as ["A","B"]; it is read raw here and
            ' flattened below.
            vorhandenetrackings = StringNOTDBNull(MySQLDataset.Tables("orderdelivery").Rows(0)("tracking_codes"), "").Trim
            orderdelieryID = StringNOTDBNull(MySQLDataset.Tables("orderdelivery").Rows(0)("orderdeliveryid"), "").ToLower
            Protokoll.WriteEntry("(5 - Order_UpdateTrackingCode) Die Bestandstrackingcodes (" & vorhandenetrackings & ") und auch die OrderDeliveryID (" & orderdelieryID & ") wurden eingelesen.", 999)
        End If
        ' A new id in Guid format "N" (32 lowercase hex characters) is sent as deliveries[0].id
        ' when no existing delivery was found.
        If orderdelieryID = "" Then
            'eine neue GuID anlegen:
            Dim NewGuid As System.Guid
            NewGuid = Guid.NewGuid()
            orderdelieryID = NewGuid.ToString("N").ToLower
            Protokoll.WriteEntry("Neue OrderDeliveryID wurde erzeugt weil keine erkannt werden konnte: " & orderdelieryID, 999)

        End If


        Try
            ' Removing brackets and double quotes turns ["A","B"] into A,B so it can be split on
            ' commas.
            vorhandenetrackings = Replace(vorhandenetrackings, "[", "")
            vorhandenetrackings = Replace(vorhandenetrackings, "]", "")
            vorhandenetrackings = Replace(vorhandenetrackings, Chr(34), "")
        Catch ex As Exception
            Protokoll.WriteErrorEntry("Fehler beim Ersetzen von Sonderzeichen in vorhandenen Trackingcodes..." & ex.Message)
        End Try
        Protokoll.WriteEntry("OrderID: " & orderID.ToLower & " - vorhandene, bereits im Shop gelistete TrackingCodes: *" & vorhandenetrackings & "*", 10)

        Try
            Protokoll.WriteEntry("neue Trackingcodes, die in Vorgängen erkannt wurden: " & String.Join(",", TrackingCodesList), 10)
        Catch ex As Exception
            Protokoll.WriteErrorEntry("Fehler beim Protokollieren der Trackingcodelist: " & ex.Message)
        End Try

        Try
            If IsNothing(vorhandenetrackings) Then vorhandenetrackings = ""
        Catch ex As Exception
            Protokoll.WriteErrorEntry("Fehler beim Erkennen von vorhandenen Trackingcodes:" & ex.Message)
            vorhandenetrackings = ""
        End Try

        ' Example: stored ["A","B"] and new {B,A} give equal sets, so the function returns ""
        ' without any request; new {C} instead yields NewTrackingCodeList {A,B,C}.
        If vorhandenetrackings.Trim <> "" Then
            'dann bestimmen, ob es bereits diesen Trackingcode aufweist:
            Try
                'Die existierenden Trackingcodes in einen Hashset übergeben:
                Trackingcodes = vorhandenetrackings.Split(",")
                ' Duplicate stored codes collapse in the HashSet; SetEquals compares the split
                ' entries untrimmed, while the merge below trims them.
                HashTrackingCodes = New HashSet(Of String)(Trackingcodes)
                Protokoll.WriteEntry("Bestandsdaten aus Hashset: " & String.Join(",", HashTrackingCodes), 10)
                If HashTrackingCodes.SetEquals(TrackingCodesList) Then
                    'Abruch, nichts mehr hinzufügen:
                    Protokoll.WriteEntry("Shopware6_Order_UpdateTrackingCode: Es ist kein weiterer Trackingcode hinzugekommen.", 10)
                    GoTo Sofortraus
                Else
                    ' Existing codes are copied first, so the PATCH carries old and new codes
                    ' together; blank entries are dropped.
                    For Each ABestandstracking In HashTrackingCodes
                        If ABestandstracking.Trim <> "" Then NewTrackingCodeList.Add(ABestandstracking.Trim)
                    Next
                End If

            Catch ex As Exception
                Protokoll.WriteEntry("Ein Fehler ist aufgetreten - es wurden Bestands-Trackingnummern erkannt - diese erneut zu übernehmen klappte nicht." & ex.Message, 999)

            End Try
        Else
            Protokoll.WriteEntry("Der Vorgang im Shop hat bislang keine Trackingnummern", 10)
        End If
        'Jetzt alle neuen Tracking nummern:
        For Each ATracking In TrackingCodesList
            ' Trimmed new codes are added; a code already in the set is ignored, so re-sending a
            ' known code adds no duplicate.
            If ATracking.Trim <> "" Then NewTrackingCodeList.Add(ATracking.Trim)
        Next
        Try
            Protokoll.WriteEntry("Alle Trackingcodes, die gesammelt in den Shop übertragen werden aus Hashset: " & String.Join(",", NewTrackingCodeList), 10)
        Catch ex As Exception

        End Try
        ' The payload is cleared and rebuilt on every pass, so a retry sends the same content
        ' after a fresh token call.
        Do

            If Not Shopware6_APIGetAccessToken(intRetries) Then
                strFehlertext = "(Order_UpdateTrackingCode) Ein Fehler ist aufgetreten beim Versuch einen API Zugriffstoken zu bekommen."
                GoTo FEHLERAUSGABE
            End If
            'Jetzt n ach Shopware patchen:
            payload.Clear()

            'Zuerst den Shopwarekunden als Versenddaterd festlegen:
            payload.UpdateString("orderCustomer.remoteAddress", CustomerRemoteAddress)
            payload.UpdateString("orderCustomer.id", shoporderCUSTOMERID)


            ' x numbers the array slots, so three codes become deliveries[0].trackingCodes[0] to
            ' [2], in the order the set is enumerated.
            Dim x As Integer = 0
            For Each Trackingcode In NewTrackingCodeList
                payload.UpdateString("deliveries[0].trackingCodes[" & x.ToString & "]", Trackingcode)
                x += 1

            Next

            ' Ties the codes to the delivery read or generated above.
            payload.UpdateString("deliveries[0].id", orderdelieryID)



            strRequestBody.Clear()
            payload.EmitSb(strRequestBody)
            shoporderURL = URLDomain & "/api" & SWApiVersion & "/order/" & orderID
            Protokoll.WriteEntry("Shopware6_Order_UpdateTrackingCode: " & shoporderURL & vbNewLine & strRequestBody.ToString, 10)
            SyncLock REST_EXECUTE_Lock
                'sleep, solange andere den Zugriff sperren:
                Dim i As Integer = 0
                ' Same bounded wait as in Shopware6_Order_GetVersionID: at most about 125 s, after
                ' which the request is sent regardless.
                Do While REST_EXECUTE And i < 500
                    System.Threading.Thread.Sleep(i)
                    i += 1
                Loop
                If REST_EXECUTE Then
                    Protokoll.WriteErrorEntry("Shopware6_Order_UpdateTrackingCode: REST-Zugriff ist weiterhin gesperrt, die Anfrage wird trotzdem ausgeführt.")
                End If
                'jetzt sperren:
                REST_EXECUTE = True
                ChilkatRest.AddHeader("Content-Type", "application/json")
                ChilkatRest.AddHeader("accept", "application/vnd.api+json")
                ChilkatRest.AddHeader("sw-language-id", HauptspracheID.ToLower)
                success = ChilkatRest.FullRequestSb("PATCH", shoporderURL, strRequestBody, strResponseBody)
                'REST wieder freigeben:
                REST_EXECUTE = False
            End SyncLock


            ' Besides an invalid token, an authorization-required reply also leads to another
            ' pass.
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
            strFehlertext = "Fehler beim Aktualisieren / Hinzufügen einer Trackingnummer (APISUCCESS): " & vbNewLine
            strFehlertext &= "Request: " & strRequestBody.ToString & vbNewLine
            strFehlertext &= "Response: " & strResponseBody.ToString & vbNewLine

            strFehlertext &= "Patch: " & URLDomain & "/api" & SWApiVersion & "/order/" & orderID & vbNewLine
            strFehlertext &= ChilkatRest.LastErrorText
            GoTo FEHLERAUSGABE
        End If

        ' A completed PATCH counts as successful only with an empty body; any returned text is
        ' treated as an error and passed through Shopware6_API_CheckResponseBody for the log.
        If strResponseBody.ToString.Trim <> "" Then
            'Fehlermeldung
            strFehlertext = "Fehler beim Aktualisieren / Hinzufügen einer Trackingnummer (RESPONSE erhalten): " & vbNewLine
            strFehlertext &= "Request: " & strRequestBody.ToString & vbNewLine
            strFehlertext &= Shopware6_API_CheckResponseBody(strResponseBody.ToString)
            strFehlertext &= "Response: " & strResponseBody.ToString & vbNewLine
            strFehlertext &= "Patch: " & URLDomain & "/api" & SWApiVersion & "/order/" & orderID & vbNewLine
            strFehlertext &= ChilkatRest.LastErrorText
            GoTo FEHLERAUSGABE
        End If


' Success exit, also reached when there was nothing to add or the codes were already all present.
Sofortraus:
        Shopware6_Order_UpdateTrackingCode = ""
        Exit Function

FEHLERAUSGABE:
        Protokoll.WriteErrorEntry("Shopware6_Order_UpdateTrackingCode:" & strFehlertext)
        Shopware6_Order_UpdateTrackingCode = "!"
        Exit Function
    End Function

    ''' <summary>
    ''' Returns the version id of the order with the latest order_date_time, or "" when there is no
    ''' order or Shopware6_Order_GetVersionID returned "!", so callers see "" rather than "!" on
    ''' failure.
    ''' </summary>
    Public Function GetLastOrderVersionID() As String
        'Es wird die VersionID zur letzten Bestellung zurückgeliefert
        Dim strSQL As String
        Dim VersionInfo As String
        Dim getinfo As String
        GetLastOrderVersionID = ""
        strSQL = "select hex(`order`.id) as ID from `order` order by `order`.order_date_time DESC limit 1;"
        getinfo = MySQLGetStringVALUE(strSQL)
        If getinfo <> "" Then
            VersionInfo = Shopware6_Order_GetVersionID(getinfo.ToLower)
            If VersionInfo <> "!" Then
                GetLastOrderVersionID = VersionInfo
            End If
        End If
        Exit Function
    End Function
End Module
