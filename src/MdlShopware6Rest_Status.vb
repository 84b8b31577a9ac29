Imports Chilkat
Imports System.Data.SqlClient

''' <summary>
''' Moves orders, deliveries and payments to new states through the Shopware 6 state actions. The
''' current state is first read directly from the shop database.
''' </summary>
Module MdlShopware6Rest_Status
    ''' <summary>
    ''' The values form three groups, which both Select Case blocks rely on: 0–4 order, 5–10
    ''' delivery, 11–21 payment.
    ''' </summary>
    Public Enum Shopstatus
        BESTELL_in_Bearbeitung = 0
        BESTELL_abgebrochen = 1
        BESTELL_wieder_offen = 2
        BESTELL_abgeschlossen = 3
        BESTELL_storno = 4
        LIEFER_abgebrochen = 5
        LIEFER_offen = 6
        LIEFER_teilweise_versandt = 7
        LIEFER_retour = 8
        LIEFER_teilretour = 9
        LIEFER_versandt = 10
        BEZAHL_in_Bearbeitung = 11
        BEZAHL_abgebrochen = 12
        BEZAHL_autorisiert = 13
        BEZAHL_bezahlt = 14
        BEZAHL_erinnert = 15
        BEZAHL_erstattet = 16
        BEZAHL_fehlgeschlagen = 17
        BEZAHL_offen = 18
        BEZAHL_Rückbuchung = 19
        BEZAHL_teilweise_bezahlt = 20
        BEZAHL_teilweise_erstattet = 21
    End Enum

    ''' <summary>
    ''' Wandelt einen Shopstatus in der Bestellung - Kann als String oder als Enum mitgegeben werden.
    ''' Der Neu zu setzende STATUS muss dabei mitgegeben werden!
    ''' HINWEIS: Das Statusmodell von Shopware muss beachtet werden - nicht jeder Statuswechsel ist vom vorhandenen Status aus erlaubt.
    ''' </summary>
    ''' <param name="ZielstatusID">Ziel-Status als GUID</param>
    ''' <returns>"" wenn alles geklappt hat oder nichts zu ändern war, ansonsten "!" bzw. die Fehlermeldung</returns>
    Public Function Shopware6_Set_Status(ByVal OrderID As String, ByVal ShopStatuswert As Shopstatus, ByVal ZielstatusID As String, Optional ByVal MitFehlermeldungRückgabe As Boolean = False) As String
        ' Returns "" when the state was changed or already matched. Otherwise it returns "!", or
        ' the error text when MitFehlermeldungRückgabe is set.
        Dim Req_Resp As String = vbNullString

        Dim strPOSTBody As String = ""
        Dim strResult As String = ""
        Dim intRunner As Integer, strPOST As String, intTokenAttemp As Integer = 0

        'Absoluten Pfad für den API rest aus shopadresse zu sich holen
        Dim strRestAbsolPath As String = mdlFBDatenbank.FBHashGetProgrammParameter("SHOPADRESSE", FBProgramParameterType.STRING).ToString
        Dim SWRestAbsolutePath As String
        SWRestAbsolutePath = mdlAllgemein.ExtractAbsolutePathfromURL(strRestAbsolPath)

        '1. Vorhandene Status-IDs besorgen

        Dim strRTN As String 'Speicherstring nicht verantlassen - verbraucht zu viele Strings
        Dim strChangeStatus As String = ""

        'Benötigt für optionale VersionID (auch wenn der IF ohnehin immer Wahr ist - kann es nicht schaden ihm das mitzugeben.)
        Dim strVersionID As String = MdlShopware6Rest_Order.Shopware6_Order_GetVersionID(OrderID, "")
        Dim strOrderTransactionID As String = ""

        'Order-Status ID und Transaction-ID und Delivery-ID besorgen (immer alle aktuellen)-----------------------------------------------------
        OrderID = OrderID.ToLower
        Select Case ShopStatuswert
            Case Shopstatus.BESTELL_in_Bearbeitung, Shopstatus.BESTELL_abgebrochen, Shopstatus.BESTELL_wieder_offen, Shopstatus.BESTELL_abgeschlossen, Shopstatus.BESTELL_storno
                '1. Vorhandene Status-ID besorgen
                strRTN = "Select hex(state_id) from `order` where `order`.id=unhex('" & SQLHex(OrderID) & "')"
                If strVersionID <> "" Then strRTN &= " AND `order`.`version_id` = unhex('" & strVersionID & "')"
                strRTN &= ";"
                ' hex() returns uppercase, so both sides are lowercased and trimmed before they
                ' are compared with ZielstatusID.
                strChangeStatus = MySQLGetStringVALUE(strRTN).ToLower.Trim

                ' If the current state already matches, the function returns "" without any API
                ' call.
                If strChangeStatus = ZielstatusID.ToLower.Trim Then
                    'Alter Status identisch mit neuem Status: Kein Änderungsbedarf
                    strResult = "Der zu setzende Bestellstatus ist identisch mit dem vorhandenen Status - hier muss nichts geändert werden."
                    mdlAllgemein.Protokoll.WriteEntry(strResult, 10)
                    Return ""
                End If

            Case Shopstatus.LIEFER_abgebrochen, Shopstatus.LIEFER_offen, Shopstatus.LIEFER_teilweise_versandt, Shopstatus.LIEFER_retour, Shopstatus.LIEFER_teilretour, Shopstatus.LIEFER_versandt
                '1. Vorhandene Status-ID besorgen
                strRTN = "Select hex(id) from `order_delivery` where `order_delivery`.order_id = unhex('" & SQLHex(OrderID) & "')"
                If strVersionID <> "" Then strRTN &= " AND `order_delivery`.`order_version_id` = unhex('" & strVersionID & "')"
                strRTN &= ";"
                strOrderTransactionID = MySQLGetStringVALUE(strRTN)
                ' Without a delivery row, no delivery action URL can be built.
                If strOrderTransactionID = "" Then
                    strResult = "Kann zur Bestell-ID: " & OrderID & " keine DeliveryID besorgen - hier kann kein Lieferstatus geändert werden."
                    GoTo ErrorHandling
                End If
                strRTN = "Select hex(state_id) from order_delivery where order_delivery.id=unhex('" & strOrderTransactionID & "')"
                If strVersionID <> "" Then strRTN &= " AND `order_delivery`.`order_version_id` = unhex('" & strVersionID & "')"
                strRTN &= ";"
                strChangeStatus = MySQLGetStringVALUE(strRTN).ToLower.Trim

                If strChangeStatus = ZielstatusID.ToLower.Trim Then
                    'Alter Status identisch mit neuem Status: Kein Änderungsbedarf
                    strResult = "Der zu setzende Lieferstatus ist identisch mit dem vorhandenen Status - hier muss nichts geändert werden."
                    mdlAllgemein.Protokoll.WriteEntry(strResult, 10)
                    Return ""
                End If

            Case Shopstatus.BEZAHL_in_Bearbeitung, Shopstatus.BEZAHL_abgebrochen, Shopstatus.BEZAHL_autorisiert, Shopstatus.BEZAHL_bezahlt, Shopstatus.BEZAHL_erinnert, Shopstatus.BEZAHL_erstattet, Shopstatus.BEZAHL_fehlgeschlagen, Shopstatus.BEZAHL_offen, Shopstatus.BEZAHL_Rückbuchung, Shopstatus.BEZAHL_teilweise_bezahlt, Shopstatus.BEZAHL_teilweise_erstattet
                'Transaction-ID muss besorgt werden. (Ist optional da bei Shopware 6.3 entstehen könnend - in 6.4 wurde dies automatisiert und operierter nun voll integriert!)
                'Verwendete Transaktion wird jeweils immer als schreibbares Feld abgelegt in der Order-Tabelle = primary_order_transaction_id
                If Das_Shopware_Feld_Ist_Vorhanden.Contains("order.primary_order_transaction_id") Then
                    Try
                        strOrderTransactionID = MySQLGetStringVALUE("Select hex(primary_order_transaction_id) from `order` where `order`.id=unhex('" & SQLHex(OrderID) & "');").ToLower
                    Catch ex As Exception
                        strOrderTransactionID = ""
                    End Try
                End If
                ' With a primary transaction id, the query selects that row. Otherwise it looks up
                ' the transaction by order and, if known, by version.
                If Das_Shopware_Feld_Ist_Vorhanden.Contains("order.primary_order_transaction_id") And strOrderTransactionID <> vbNullString Then
                    strRTN = "Select hex(id) from `order_transaction` where lower(`order_transaction`.id) = unhex('" & strOrderTransactionID & "')"
                Else
                    strRTN = "Select hex(id) from `order_transaction` where `order_transaction`.order_id = unhex('" & SQLHex(OrderID) & "')"
                    If strVersionID <> "" Then strRTN &= " AND `order_transaction`.`order_version_id` = unhex('" & strVersionID & "')"
                End If
                strRTN &= ";"
                mdlAllgemein.Protokoll.WriteEntry("---------  vorhandene order_transaction ID holen..." & strRTN, 10)
                'Bei 6.4 gibt es Transactions und ein Bestellobjekt kann auch mehrere haben.
                strOrderTransactionID = MySQLGetStringVALUE(strRTN).ToLower
                If strOrderTransactionID = vbNullString Then
                    strResult = "Kann zur Bestell-ID: " & OrderID & " keine TransactionID besorgen - hier kann kein Bezahlstatus geändert werden."
                    GoTo ErrorHandling
                Else
                    strRTN = "Select hex(state_id) from order_transaction where order_transaction.id=unhex('" & strOrderTransactionID & "')"
                    If strVersionID <> "" Then strRTN &= " AND `order_transaction`.`order_version_id` = unhex('" & strVersionID & "')"
                    strRTN &= ";"
                    strChangeStatus = MySQLGetStringVALUE(strRTN).ToLower.Trim

                    If strChangeStatus = ZielstatusID.ToLower.Trim Then
                        'Alter Status identisch mit neuem Status: Kein Änderungsbedarf
                        strResult = "Der zu setzende Bezahlstatus ist identisch mit dem vorhandenen Status - hier muss nichts geändert werden."
                        ' This applies only to "paid". The DB write below sets the state on every
                        ' transaction of the order, not only on the one looked up, and it makes no
                        ' API call.
                        If ShopStatuswert = Shopstatus.BEZAHL_bezahlt Then
                            'Bei 'bezahlt' den Status für alle Transaktionen der Bestellung setzen
                            strResult &= " Falls es Zahlartänderungen gab wurde hier nun für alle auch ungültigen Zahlarten der Status identisch gesetzt."
                            ' Here strChangeStatus equals the target id, so every transaction row
                            ' of the order gets the target state.
                            strRTN = "UPDATE `order_transaction` SET `state_id`=unhex('" & strChangeStatus & "')  WHERE `order_id`=unhex('" & SQLHex(OrderID) & "');"
                            Call MySQLExecuteSQLNonQuery(strRTN, False)
                            mdlAllgemein.Protokoll.WriteEntryProcedure("Bezahlstatus für alle gesetzt: " & strRTN, 999)
                        End If
                        mdlAllgemein.Protokoll.WriteEntry(strResult, 10)
                        Return ""
                    End If
                End If
        End Select

        'Nun Ausschalten
        Select Case ShopStatuswert
            Case Shopstatus.BESTELL_abgebrochen
                strPOSTBody = "/api" & SWApiVersion & "/_action/order/" & OrderID.ToLower & "/state/cancel"
                'POST Body Request ist leer

            Case Shopstatus.BESTELL_abgeschlossen
                strPOSTBody = "/api" & SWApiVersion & "/_action/order/" & OrderID.ToLower & "/state/complete"
                'POST Body Request ist leer

            Case Shopstatus.BESTELL_in_Bearbeitung
                strPOSTBody = "/api" & SWApiVersion & "/_action/order/" & OrderID.ToLower & "/state/process"
                'POST Body Request ist leer

            Case Shopstatus.BESTELL_wieder_offen
                strPOSTBody = "/api" & SWApiVersion & "/_action/order/" & OrderID.ToLower & "/state/reopen"
                'POST Body Request ist leer

            Case Shopstatus.BESTELL_storno
                strPOSTBody = "/api" & SWApiVersion & "/_action/order/" & OrderID.ToLower & "/state/storno"
                'POST Body Request ist leer

            Case Shopstatus.LIEFER_abgebrochen
                ' Here strOrderTransactionID holds the delivery id set in the delivery branch
                ' above.
                strPOSTBody = "/api" & SWApiVersion & "/_action/order_delivery/" & strOrderTransactionID.ToLower & "/state/cancel"
                'POST Body Request ist leer

            Case Shopstatus.LIEFER_offen
                strPOSTBody = "/api" & SWApiVersion & "/_action/order_delivery/" & strOrderTransactionID.ToLower & "/state/reopen"
                'POST Body Request ist leer

            Case Shopstatus.LIEFER_retour
                strPOSTBody = "/api" & SWApiVersion & "/_action/order_delivery/" & strOrderTransactionID.ToLower & "/state/retour"
                'POST Body Request ist leer

            Case Shopstatus.LIEFER_teilretour
                strPOSTBody = "/api" & SWApiVersion & "/_action/order_delivery/" & strOrderTransactionID.ToLower & "/state/retour_partially"
                'POST Body Request ist leer

            Case Shopstatus.LIEFER_teilweise_versandt
                strPOSTBody = "/api" & SWApiVersion & "/_action/order_delivery/" & strOrderTransactionID.ToLower & "/state/ship_partially"
                'POST Body Request ist leer

            Case Shopstatus.LIEFER_versandt
                strPOSTBody = "/api" & SWApiVersion & "/_action/order_delivery/" & strOrderTransactionID.ToLower & "/state/ship"
                'POST Body Request ist leer

            Case Shopstatus.BEZAHL_in_Bearbeitung
                ' From here on, strOrderTransactionID is the payment transaction id.
                strPOSTBody = "/api" & SWApiVersion & "/_action/order_transaction/" & strOrderTransactionID.ToLower & "/state/do_pay"
                'POST Body Request ist leer

            Case Shopstatus.BEZAHL_abgebrochen
                strPOSTBody = "/api" & SWApiVersion & "/_action/order_transaction/" & strOrderTransactionID.ToLower & "/state/cancel"
                'POST Body Request ist leer

            Case Shopstatus.BEZAHL_autorisiert
                strPOSTBody = "/api" & SWApiVersion & "/_action/order_transaction/" & strOrderTransactionID.ToLower & "/state/authorize"
                'POST Body Request ist leer

            Case Shopstatus.BEZAHL_bezahlt
                strPOSTBody = "/api" & SWApiVersion & "/_action/order_transaction/" & strOrderTransactionID.ToLower & "/state/paid"

            Case Shopstatus.BEZAHL_erinnert
                strPOSTBody = "/api" & SWApiVersion & "/_action/order_transaction/" & strOrderTransactionID.ToLower & "/state/remind"
                'POST Body Request ist leer

            Case Shopstatus.BEZAHL_erstattet
                strPOSTBody = "/api" & SWApiVersion & "/_action/order_transaction/" & strOrderTransactionID.ToLower & "/state/refund"
                'POST Body Request ist leer

            Case Shopstatus.BEZAHL_fehlgeschlagen
                strPOSTBody = "/api" & SWApiVersion & "/_action/order_transaction/" & strOrderTransactionID.ToLower & "/state/fail"
                'POST Body Request ist leer

            Case Shopstatus.BEZAHL_offen
                strPOSTBody = "/api" & SWApiVersion & "/_action/order_transaction/" & strOrderTransactionID.ToLower & "/state/reopen"
                'POST Body Request ist leer

            Case Shopstatus.BEZAHL_Rückbuchung
                strPOSTBody = "/api" & SWApiVersion & "/_action/order_transaction/" & strOrderTransactionID.ToLower & "/state/chargeback"
                'POST Body Request ist leer

            Case Shopstatus.BEZAHL_teilweise_bezahlt
                strPOSTBody = "/api" & SWApiVersion & "/_action/order_transaction/" & strOrderTransactionID.ToLower & "/state/pay_partially"
                'POST Body Request ist leer

            Case Shopstatus.BEZAHL_teilweise_erstattet
                strPOSTBody = "/api" & SWApiVersion & "/_action/order_transaction/" & strOrderTransactionID.ToLower & "/state/refund_partially"
                'POST Body Request ist leer

            Case Else
                strResult = "Kein Ziel-Shopstatus bei OrderID: " & OrderID & " erkannt --> Es wird kein Status gesetzt."
                GoTo ErrorHandling
        End Select

        ' The version-free path from the shop address plus the action path, for example base &
        ' "/api" & SWApiVersion & "/_action/order/<id>/state/cancel".
        strPOST = SWRestAbsolutePath & strPOSTBody

        mdlAllgemein.Protokoll.WriteEntry("Shopware6_Status:" & strPOST, 10)

        Do
            If Shopware6_APIGetAccessToken(intTokenAttemp) = False Then
                strResult = "(Shopware6_Status): Ein Fehler ist aufgetreten beim Versuch einen API Zugriffstoken zu bekommen."
                GoTo ErrorHandling
            End If

            mdlAllgemein.Protokoll.WriteEntry("Shopware6_Set_Status: " & strPOST, 10)

            'Nun noch warten falls mehrere Aufrufe parallel getätigt wurden.
            intRunner = 0
            ' Same wait as elsewhere: up to 500 rounds of 0…499 ms, about 125 s, after which the
            ' request is sent regardless.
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

            ' The version id is added as a header even when it is empty.
            Call ChilkatRest.AddHeader("sw-version-id", strVersionID)

            'Ein Request holt sich die Globale SW Language ID aktuell standardmäßig selbst mit an.
            'Bei Status zu ändern muss aber KEINE Angerfügt werden: (Abhängig von der Request-URI) 
            'Bei Versand: Fehler
            'Bei Status-Ändern an Bestellung - Fehler
            'Aber bei Produkt-Create - bei Update nicht.
            Call ChilkatRest.RemoveHeader("sw-language-id")

            Req_Resp = ChilkatRest.FullRequestNoBody("POST", strPOST)
            REST_EXECUTE = False 'lockt andere Anfragen - wieder freigeben

            'Hier die Fehlermeldung jetzt auswerten: (macht alle erforderlichen Aktionen schon intern)
            If ChilkatRest_CheckLastErrors(ChilkatRest.LastErrorText, intTokenAttemp) = True Then
                '------------------------------------------------------------------------------------------
                intTokenAttemp += 1
                ' A True result from the error check retries with a new token, up to three
                ' attempts. After that the code goes on with the response at hand.
                If intTokenAttemp < 3 Then Continue Do 'Noch mal neuen Token versuchen
            End If
            ' An empty response is treated as failure and reported through noResponse.
            If Req_Resp = vbNullString Then
                GoTo noResponse
            End If
            'Sanitytest zur Prüfung der Sicherheit dass nicht einfach ein "paid" Schreibweisentechnisch UND ein "do_pay" durchgeführt wurde
            'Das bezahlen wurde definitiv schon von Shopware gewandelt - (Weil in Shopware 6.3 und 6.4 das Zahlenlevel als Wort anders ist)
            'Der Wechsel existiert in 6.3 gar nicht, und darin vorgesehen war der "do_pay", den es aber in 6.4 gar nicht gibt.
            If strPOST.ToLower.EndsWith("/state/paid") And Req_Resp.ToUpper.Contains("SYSTEM__ILLEGAL_STATE_TRANSITION") Then
                'den "pay" Befehl durchführen: (aus dem 'paid' wird 'pay')
                strPOST = Left(strPOST, strPOST.Length - 4)
                ' Cutting 4 characters turns ".../state/paid" into ".../state/", and "pay" makes
                ' it ".../state/pay". The next pass sends that URL. Because it no longer ends in
                ' "/paid", this fallback runs at most once.
                strPOST &= "pay"
                mdlAllgemein.Protokoll.WriteEntryProcedure("Das Wandeln des Bezahlstatus mit der Action: 'paid' hat nicht geklappt - nun wird 'pay' versucht", 999)
            Else
                ' Any other answer ends the loop. Only the two codes checked below mark it as
                ' failed.
                Exit Do
            End If

        Loop

        ' This is a case-sensitive match on two state error codes. Any other non-empty response
        ' counts as success.
        If Req_Resp.Contains("SYSTEM__ILLEGAL_STATE_TRANSITION") Or Req_Resp.Contains("SYSTEM__STATE_MACHINE_INVALID_ENTITY_ID") Then
            strResult = "Die erwartete Antwort auf den Befehl kam nicht:" & vbNewLine
            strResult &= "Wahrscheinlich wurde versucht zu einem Status zu wechseln, zu dem man vom vorhandenen Status aus nicht wechseln kann - das geht über das Backend auch nicht!" & vbNewLine & vbNewLine
            strResult &= "Request: (POST) " & strPOST & vbNewLine
            strResult &= "Es kam diese Antwort:" & vbNewLine
            strResult &= Req_Resp
            GoTo ErrorHandling
        End If

        Return ""
' noResponse falls through into ErrorHandling, so its message is logged like every other error.
noResponse:
        strResult = "Es kam keine Antwort auf den Befehl: " & vbNewLine
        strResult &= "Request: (POST) " & strPOST & vbNewLine
ErrorHandling:
        mdlAllgemein.Protokoll.WriteErrorEntry("Shopware6_Status:" & strResult & vbNewLine & ChilkatRest.LastErrorText)
        ' Callers that need the text ask for it. The default "!" only signals that something
        ' failed.
        If MitFehlermeldungRückgabe Then
            Return strResult
        Else
            Return "!"
        End If
    End Function

    ''' <summary>
    ''' Lässt nur Hex-Zeichen übrig, damit eine ID sicher in ein unhex('...') im SQL eingesetzt werden kann.
    ''' </summary>
    Private Function SQLHex(ByVal value As String) As String
        ' Nothing yields "", which then ends up inside unhex('').
        If value Is Nothing Then Return ""
        Dim sb As New System.Text.StringBuilder
        ' Keeps hex digits only and leaves their case unchanged, so "A1-b2" becomes "A1b2".
        For Each ch As Char In value
            If Uri.IsHexDigit(ch) Then sb.Append(ch)
        Next
        Return sb.ToString
    End Function

End Module
