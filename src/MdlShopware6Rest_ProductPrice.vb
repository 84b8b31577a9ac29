' Keeps a product's tier prices in the shop's product_price data in step with a set of price-rule
' entries, either through the REST API or by writing rows straight into MySQL. The REST path first
' deletes each distinct rule's existing price rows for the product with one DELETE per row, then
' sends all entries in a single PATCH on the product. The MySQL path builds a price JSON document
' per entry and replaces every product_price row of the product with one multi-row insert. Both
' REST methods share the module-level ChilkatRest client, claim it through the REST_EXECUTE flag,
' and restart from the token fetch on auth or transport errors until their retry counter reaches
' 3. Methods return "" on success and "!" after logging an error.
Imports Chilkat
Imports ShopConnectFlex6.mdlMySQLDatenbank
Imports ShopConnectFlex6.mdlChilkat
Imports ShopConnectFlex6.MdlShopware6Rest
Imports ShopConnectFlex6.mdlFBDatenbank
Imports ShopConnectFlex6.mdlAllgemein
Imports MySql.Data.MySqlClient

Module MdlShopware6Rest_ProductPrice
    ''' <summary>
    ''' Version ids are cached across calls. The MySQL update fills them only while they are empty
    ''' and this module never resets them, so later products reuse the values found for the first
    ''' one.
    ''' </summary>
    Public Product_Price_Version_ID As String
    Public Product_Price_Product_Version_ID As String
    ''' <summary>
    ''' Key under which the price values are nested in the product_price price JSON. It is set by
    ''' Shopware6_ProductPrice_GetProductPriceDefinitionID and reused by every later MySQL write.
    ''' </summary>
    Public Product_Price_Definition_ID As String

    ''' <summary>
    ''' One tier-price entry. Both the REST body and the MySQL price JSON are built from these
    ''' fields, and the uvp fields are written as the list price.
    ''' </summary>
    Structure Preisregel_Struktur

        Public productId As String
        Public ruleId As String
        'Price und Listprice
        Public currencyId As String
        Public gross As Double
        Public linked As Boolean
        Public net As Double
        Public quantityStart As Integer
        ''' <summary>
        ''' The value 99999999 marks an open-ended tier and is written as null rather than as a
        ''' number.
        ''' </summary>
        Public quantityEnd As Integer
        Public uvpnetto As Double
        Public uvpbrutto As Double
        Public uvplinked As Boolean
        '
        Public id As String
    End Structure
    ''' <summary>
    ''' Escapes text for use inside single-quoted MySQL literals. Every query in this module is
    ''' built by concatenation, and values pass through here before being embedded.
    ''' </summary>
    Private Function SqlWert(ByVal Wert As String) As String
        Return MySqlHelper.EscapeString(Wert)
    End Function
    ''' <summary>
    ''' Deletes through the API every product_price row that matches both the product and the rule.
    ''' When the flag is set, a rule that no product_price row anywhere uses is added to
    ''' Preisregel_soll_niemals_übernommen_werden_ID_List and skipped without a request. Once
    ''' listed, the rule is skipped on every later call with the flag set, without querying again.
    ''' </summary>
    Public Function Shopware6_ProductPriceRule_Delete(ByVal SWProductID As String, ByVal SWPriceRuleID As String, ByVal Preisregel_steht_auf_False As Boolean) As String
        Dim Antwort As String

        Dim Abfrage As String
        Dim ShopwareAdresse_Absolute As String
        Dim SW6ProductPriceRuleID As String
        Dim ReturnString As String
        Dim I As Integer


        Dim Requery_Count As Integer


        Requery_Count = 0


        ReturnString = ""

        Dim ShopwareAdresse As String = FBHashGetProgrammParameter("SHOPADRESSE", FBProgramParameterType.STRING).ToString
        ' Requests are sent to this absolute base followed by "/api", SWApiVersion and the
        ' resource path.
        ShopwareAdresse_Absolute = ExtractAbsolutePathfromURL(ShopwareAdresse)

lPreisregel_steht_auf_False:
        If Preisregel_steht_auf_False Then
            If Preisregel_soll_niemals_übernommen_werden_ID_List.Contains(SWPriceRuleID) Then
                GoTo lnext
            Else
                ' This counts across all products, not only SWProductID, so a rule stays off the
                ' skip list as long as any product still has a price for it.
                Abfrage = "select Count(*) as Anzahl from product_price where product_price.rule_id=unhex('" & SqlWert(SWPriceRuleID) & "');"
                Dim Anzahl As Long = MySQLGetLongVALUE(Abfrage)
                If Anzahl = 0 Then
                    Preisregel_soll_niemals_übernommen_werden_ID_List.Add(SWPriceRuleID)
                    GoTo lnext
                End If
            End If

        End If
' Retry target: the token is fetched again and the row query re-runs, so rows already deleted on
' an earlier pass are no longer returned.
lRequery:
        If Shopware6_APIGetAccessToken(Requery_Count) = False Then
            ReturnString = "(Shopware6_ProductPriceRule_Delete): Ein Fehler ist aufgetreten beim Versuch einen API Zugriffstoken zu bekommen."
            GoTo lERROR
        End If

        ' Ids are stored as binary, so hex and unhex convert them to and from text.
        Abfrage = "Select hex(id) As id From product_price where product_price.product_id=unhex('" & SqlWert(SWProductID.ToLower) & "') and product_price.rule_id=unhex('" & SqlWert(SWPriceRuleID.ToLower) & "');"

        ' Rows land in the shared MySQLDataset under "PRODUCTPRICERULE". A missing table means the
        ' read failed, while an empty result simply deletes nothing and returns "".
        MySQLFillDataset("PRODUCTPRICERULE", 40, "", Abfrage, "")

        If IsNothing(MySQLDataset.Tables("PRODUCTPRICERULE")) Then
            ReturnString = "Fehler beim Versuch die Preisregeln einzulesen: " & vbNewLine & Abfrage
            GoTo lERROR
        End If
        For Each dRow As DataRow In MySQLDataset.Tables("PRODUCTPRICERULE").Rows

            SW6ProductPriceRuleID = dRow("id").ToString
            ' hex() returns uppercase digits, so the row id is lowercased before it goes into the
            ' URL.
            ShopwareAdresse = ShopwareAdresse_Absolute & "/api" & SWApiVersion & "/product/" & SWProductID.ToLower & "/prices/" & SW6ProductPriceRuleID.ToLower
            Protokoll.WriteEntry("Shopware6_ProductPriceRule_Delete: " & ShopwareAdresse, ProtokollAusgabeLevel.STANDARD)

            ' The lock only covers the check and the claim of the busy flag. While the flag is
            ' still set, the loop sleeps 0, 1, 2 … 499 ms, about 125 seconds in total, and then
            ' claims the flag even if it was never released.
            SyncLock REST_EXECUTE_Lock
                For I = 0 To 499
                    If REST_EXECUTE = False Then
                        Exit For
                    End If
                    Threading.Thread.Sleep(I)
                Next
                REST_EXECUTE = True
            End SyncLock

            ChilkatRest.AddHeader("Content-Type", "application/json")
            ChilkatRest.AddHeader("Accept", "application/vnd.api+json")
            ' The shared client may still carry the language header left by the PATCH in the
            ' update method, so it is removed before the DELETE.
            ChilkatRest.RemoveHeader("sw-language-id")
            Antwort = ChilkatRest.FullRequestNoBody("DELETE", ShopwareAdresse)

            ' The flag is released before any error check so that no failure path leaves the
            ' client claimed.
            REST_EXECUTE = False

            ' On the first two errors, control jumps back to the token fetch; the third error is
            ' reported.
            If ChilkatRest_CheckLastErrors(ChilkatRest.LastErrorText, Requery_Count) Then
                Requery_Count += 1
                If Requery_Count < 3 Then
                    GoTo lRequery
                End If
                ReturnString = "Fehler beim Löschen einer Preisregel bei einem vorhandenen Produkt (REST-Fehler): " & vbNewLine
                ReturnString = ReturnString & "Request: (DELETE) " & ShopwareAdresse & vbNewLine
                ReturnString = ReturnString & ChilkatRest.LastErrorText
                GoTo lERROR
            End If
            If Not ChilkatRest.LastMethodSuccess Then
                ReturnString = "Fehler beim Löschen einer Preisregel bei einem vorhandenen Produkt (keine Antwort): " & vbNewLine
                ReturnString = ReturnString & "Request: (DELETE) " & ShopwareAdresse & vbNewLine
                ReturnString = ReturnString & ChilkatRest.LastErrorText
                GoTo lERROR
            End If

            ' A DELETE that succeeds returns an empty body. A "not found" answer counts as already
            ' deleted and the next row is processed. Any other body is an error.
            If Antwort <> "" Then

                ' A "not found" body means the row is already gone, so the loop moves on to the
                ' next row.
                If Antwort.ToLower.Contains("not found") Or Antwort.ToUpper.Contains("RESOURCE_NOT_FOUND") Then
                    Continue For
                Else
                    ReturnString = "Fehler beim Löschen einer Preisregel bei einem vorhandenen Produkt (RESPONSE erhalten): " & vbNewLine
                    ReturnString = ReturnString & "Request: (DELETE) " & ShopwareAdresse & vbNewLine
                    ReturnString = ReturnString & "Response: " & Antwort.ToString & vbNewLine
                    ReturnString = ReturnString & ChilkatRest.LastErrorText
                    GoTo lERROR
                End If
            End If
        Next

lNext:
        ' Reached after all rows are processed or when the rule was skipped.
        Shopware6_ProductPriceRule_Delete = ""
        Exit Function
lERROR:
        Protokoll.WriteErrorEntry("Shopware6_ProductPriceRule_Delete:" & ReturnString)
        Shopware6_ProductPriceRule_Delete = "!"
    End Function
    ''' <summary>
    ''' Replaces a product's tier prices for the rules in the set. Each distinct rule's existing
    ''' rows are deleted first through Shopware6_ProductPriceRule_Delete, then one PATCH on the
    ''' product carries every entry as a prices array. If the token fetch or a delete fails, no
    ''' PATCH is sent.
    ''' </summary>
    Public Function Shopware6_ProductPriceRule_Update(ByVal SWProductID As String, ByVal StaffelpreisHashSet As HashSet(Of Preisregel_Struktur)) As String
        Dim ReturnString As String
        Dim R As New Chilkat.StringBuilder
        Dim sC As New Chilkat.StringBuilder

        Dim jsonProductPriceRule As New Chilkat.JsonObject()
        Dim i As Integer
        Dim Preisregel As Preisregel_Struktur

        Dim Success As Boolean
        Dim RequeryCount As Integer
        Dim SW6ProductPriceRuleID As String
        Dim Löschregel_Liste As New List(Of String)
        Dim REST_WAIT As Integer


        Dim ShopwareAdresse As String
        Dim ShopwareAdresse_Absolute As String


        RequeryCount = 0

        SW6ProductPriceRuleID = ""

        ShopwareAdresse = FBHashGetProgrammParameter("SHOPADRESSE", FBProgramParameterType.STRING).ToString
        ShopwareAdresse_Absolute = ExtractAbsolutePathfromURL(ShopwareAdresse)

        ReturnString = ""

lRequery:
        If Shopware6_APIGetAccessToken(RequeryCount) = False Then
            ReturnString = "(Shopware6_ProductPriceRule_Update): Ein Fehler ist aufgetreten beim Versuch einen API Zugriffstoken zu bekommen."
            GoTo lERROR
        End If


        ' The list is cleared on every retry, so each rule is deleted again after a new token.
        Löschregel_Liste.Clear()

        For Each Preisregel In StaffelpreisHashSet

            SW6ProductPriceRuleID = Preisregel.ruleId.ToLower
            'Löschen vor eintragen Pro Regel einmal
            If Löschregel_Liste.Contains(SW6ProductPriceRuleID) = False Then
                ' The flag is False, so the delete ignores the skip list and always queries the
                ' rule's rows.
                If Shopware6_ProductPriceRule_Delete(SWProductID.ToLower, SW6ProductPriceRuleID, False) = "!" Then
                    ReturnString = "(Shopware6_ProductPriceRule_Update): Fehler beim Löschen der vorhandenen Preise der Regel " & SW6ProductPriceRuleID
                    GoTo lERROR
                End If
                Löschregel_Liste.Add(SW6ProductPriceRuleID)
            End If
        Next

        jsonProductPriceRule.Clear()

        i = 0
        ' The counter i gives each entry its own array position; Chilkat creates the prices and
        ' price elements as the paths are written.
        For Each Preisregel In StaffelpreisHashSet

            SW6ProductPriceRuleID = Preisregel.ruleId.ToLower

            jsonProductPriceRule.UpdateString("prices[" & i.ToString() & "].productId", Preisregel.productId.ToLower)
            jsonProductPriceRule.UpdateString("prices[" & i.ToString() & "].ruleId", Preisregel.ruleId.ToLower)
            jsonProductPriceRule.UpdateString("prices[" & i.ToString() & "].price[0].currencyId", Preisregel.currencyId.ToLower)
            ' ToString uses the current culture, so a decimal comma is replaced, e.g. 12,5 becomes
            ' 12.5 in the JSON.
            jsonProductPriceRule.UpdateNumber("prices[" & i.ToString() & "].price[0].net", Preisregel.net.ToString.Replace(",", "."))
            jsonProductPriceRule.UpdateNumber("prices[" & i.ToString() & "].price[0].gross", Preisregel.gross.ToString.Replace(",", "."))
            jsonProductPriceRule.UpdateBool("prices[" & i.ToString() & "].price[0].linked", Preisregel.linked)

            jsonProductPriceRule.UpdateNumber("prices[" & i.ToString() & "].price[0].listPrice.gross", Preisregel.uvpbrutto.ToString.Replace(",", "."))
            jsonProductPriceRule.UpdateString("prices[" & i.ToString() & "].price[0].listPrice.currencyId", Preisregel.currencyId.ToLower)
            jsonProductPriceRule.UpdateBool("prices[" & i.ToString() & "].price[0].listPrice.linked", Preisregel.uvplinked)
            jsonProductPriceRule.UpdateNumber("prices[" & i.ToString() & "].price[0].listPrice.net", Preisregel.uvpnetto.ToString.Replace(",", "."))

            jsonProductPriceRule.UpdateInt("prices[" & i.ToString() & "].quantityStart", Preisregel.quantityStart)
            ' Example: an entry with quantityStart 10 and quantityEnd 99999999 is sent with
            ' quantityEnd null, meaning no upper bound.
            If Preisregel.quantityEnd <> 99999999 Then
                jsonProductPriceRule.UpdateInt("prices[" & i.ToString() & "].quantityEnd", Preisregel.quantityEnd)
            Else
                jsonProductPriceRule.UpdateNull("prices[" & i.ToString() & "].quantityEnd")
            End If

            ' The entry's own id is sent, so the API stores the price row under that id.
            jsonProductPriceRule.UpdateString("prices[" & i.ToString() & "].id", Preisregel.id.ToLower)

            i += 1
        Next

        sC.Clear()
        jsonProductPriceRule.EmitSb(sC)

        ShopwareAdresse = ShopwareAdresse_Absolute & "/api" & SWApiVersion & "/product/" & SWProductID.ToLower

        Protokoll.WriteEntry("Shopware6_ProductPriceRule_Update: " & ShopwareAdresse & vbNewLine & sC.ToString, ProtokollAusgabeLevel.STANDARD)

        ' After the loops this variable holds only the last entry's rule, so the direct database
        ' delete removes that one rule's rows for the product. An empty set leaves it "" and skips
        ' the delete.
        If SW6ProductPriceRuleID <> "" Then
            MySQLExecuteSQLNonQuery("Delete from product_price where rule_id=unhex('" & SqlWert(SW6ProductPriceRuleID.ToLower) & "') and product_id=unhex('" & SqlWert(SWProductID) & "');", False)
        End If


        SyncLock REST_EXECUTE_Lock
            For REST_WAIT = 0 To 499
                If REST_EXECUTE = False Then
                    Exit For
                End If
                Threading.Thread.Sleep(REST_WAIT)
            Next
            REST_EXECUTE = True
        End SyncLock

        ChilkatRest.AddHeader("Content-Type", "application/json")
        ChilkatRest.AddHeader("Accept", "application/vnd.api+json")
        ChilkatRest.RemoveHeader("sw-language-id")
        ' The PATCH is sent in the main language, unlike the DELETE calls, which send no language
        ' header.
        ChilkatRest.AddHeader("sw-language-id", HauptspracheID)
        Success = ChilkatRest.FullRequestSb("PATCH", ShopwareAdresse, sC, R)

        REST_EXECUTE = False
        ' An expired or rejected token restarts from the token fetch, which repeats the deletes
        ' and rebuilds the body. After the third failure, control falls through to the checks
        ' below.
        If R.ToString.ToLower.Contains("access token is invalid") Or R.ToString.ToLower.Contains("authorization required") Then
            'token is expired, wird er abgerufen
            RequeryCount += 1
            If RequeryCount < 3 Then
                GoTo lRequery
            End If
        End If


sProofCheckLastErrors:

        ' This shares RequeryCount with the auth retry above, so both kinds of failure count
        ' toward the same limit of three.
        If ChilkatRest_CheckLastErrors(ChilkatRest.LastErrorText, RequeryCount) Then
            RequeryCount += 1
            If RequeryCount < 3 Then
                GoTo lRequery
            End If
        End If
sProofResponseStatusCode:
        ' A successful PATCH returns an empty body. A failed request or any non-empty body is an
        ' error, and the response is expanded through Shopware6_API_CheckResponseBody.
        If Success = False Then
            ReturnString = "Fehler beim Aktualisieren eines Staffelpreises bei einem Artikel (APISUCCESS): " & vbNewLine
            ReturnString = ReturnString & "Request: " & sC.ToString & vbNewLine
            ReturnString = ReturnString & "Response: " & R.ToString & vbNewLine
            ReturnString = ReturnString & "Patch: " & ShopwareAdresse & vbNewLine
            ReturnString = ReturnString & ChilkatRest.LastErrorText
            'Fehlerresponse auslesen-nicht zwingend erforderlich
        ElseIf R.ToString.Trim <> "" Then
            ReturnString = "Fehler beim Aktualisieren eines Staffelpreises bei einem Artikel (RESPONSE erhalten): " & vbNewLine
            ReturnString = ReturnString & "Request: " & sC.ToString & vbNewLine
            ReturnString = ReturnString & Shopware6_API_CheckResponseBody(R.ToString)
            ReturnString = ReturnString & "Response: " & R.ToString & vbNewLine
            ReturnString = ReturnString & "Patch: " & ShopwareAdresse & vbNewLine
            ReturnString = ReturnString & ChilkatRest.LastErrorText
        Else
            ReturnString = "Preisstaffel anlegen - keine Fehler erkannt: " & vbNewLine
            ReturnString = ReturnString & "Request: " & sC.ToString & vbNewLine
            ReturnString = ReturnString & "Response: " & R.ToString & vbNewLine
            ReturnString = ReturnString & "Patch: " & ShopwareAdresse & vbNewLine
            Protokoll.WriteEntry(ReturnString, ProtokollAusgabeLevel.STANDARD)
            Shopware6_ProductPriceRule_Update = ""
            Exit Function
        End If

' Also reached when the token fetch or a rule delete fails.
lERROR:
        Protokoll.WriteErrorEntry("Shopware6_ProductPriceRule_Update:" & ReturnString)
        Shopware6_ProductPriceRule_Update = "!"
        Exit Function
    End Function
    ''' <summary>
    ''' Writes tier prices straight to MySQL without the API. All of the product's product_price
    ''' rows are deleted, not only those of the rules in the set, and then one row per entry is
    ''' inserted. The result is always "".
    ''' </summary>
    Public Function Shopware6_ProductPriceRule_Update_MySQL(ByVal SWProductID As String, ByVal StaffelpreisHashSet As HashSet(Of Preisregel_Struktur)) As String
        Dim sC As New Chilkat.StringBuilder

        Dim jsonProductPriceRule As New Chilkat.JsonObject()
        Dim Preisregel As Preisregel_Struktur


        ' Fallback order for the version id: an existing price row of this product, then the
        ' product itself, then any product.
        If Product_Price_Version_ID = "" Then
            Product_Price_Version_ID = MySQLGetStringVALUE("Select lower(hex(version_id)) from product_price where product_price.product_id=unhex('" & SqlWert(SWProductID.ToLower) & "') limit 1;")
            If Product_Price_Version_ID = "" Then
                Product_Price_Version_ID = MySQLGetStringVALUE("Select lower(hex(version_id)) from product where product.id=unhex('" & SqlWert(SWProductID.ToLower) & "');")
                If Product_Price_Version_ID = "" Then
                    Product_Price_Version_ID = MySQLGetStringVALUE("Select lower(hex(version_id)) from product limit 1;")
                End If
            End If
        End If
        If Product_Price_Product_Version_ID = "" Then
            Product_Price_Product_Version_ID = MySQLGetStringVALUE("Select lower(hex(product_version_id)) from product_price where product_price.product_id=unhex('" & SqlWert(SWProductID.ToLower) & "') limit 1;")
            If Product_Price_Product_Version_ID = "" Then
                ' Without an existing price row, the product version id falls back to the version
                ' id found above.
                Product_Price_Product_Version_ID = Product_Price_Version_ID
            End If
        End If

        If Product_Price_Definition_ID = "" Then
            Product_Price_Definition_ID = Shopware6_ProductPrice_GetProductPriceDefinitionID(SWProductID)
        End If

        Dim i As Integer

        i = 0

        Dim Query As String = "insert into product_price (id,version_id,rule_id,product_id,product_version_id,price,quantity_start,quantity_end,custom_fields,created_at) values "
        Dim uvpnetto As Double
        Dim uvpbrutto As Double

        For Each Preisregel In StaffelpreisHashSet
            jsonProductPriceRule.Clear()

            Dim SW6ProductPriceRuleID As String = Preisregel.ruleId.ToLower
            'Preisstaffel anlegen
            If Preisregel.uvpnetto <> 0 Then
                ' Percentage below the list price, rounded to two places. Example: list price 120,
                ' price 100 gives round(100*100/120, 2) = 83.33, then (83.33 - 100) * -1 = 16.67. A zero
                ' list price gives 0 so there is no division by zero.
                uvpnetto = Math.Round(Preisregel.net * 100 / Preisregel.uvpnetto, 2)
                'Preisaufschlag
                uvpnetto = (uvpnetto - 100) * (-1)
            Else
                uvpnetto = 0
            End If
            If Preisregel.uvpbrutto <> 0 Then
                ' This is the same percentage calculation as the net value, applied to the gross
                ' price and gross list price.
                uvpbrutto = Math.Round(Preisregel.gross * 100 / Preisregel.uvpbrutto, 2)
                'Preisaufschlag
                uvpbrutto = (uvpbrutto - 100) * (-1)
            Else
                uvpbrutto = 0
            End If

            ' The price column becomes a JSON object keyed by the definition id, holding net,
            ' gross, linked, currencyId, listPrice and percentage.
            jsonProductPriceRule.UpdateNumber(Product_Price_Definition_ID & ".net", Preisregel.net.ToString.Replace(",", "."))
            jsonProductPriceRule.UpdateNumber(Product_Price_Definition_ID & ".gross", Preisregel.gross.ToString.Replace(",", "."))
            jsonProductPriceRule.UpdateBool(Product_Price_Definition_ID & ".linked", Preisregel.linked)
            jsonProductPriceRule.UpdateNumber(Product_Price_Definition_ID & ".listPrice.net", Preisregel.uvpnetto.ToString.Replace(",", "."))
            jsonProductPriceRule.UpdateNumber(Product_Price_Definition_ID & ".listPrice.gross", Preisregel.uvpbrutto.ToString.Replace(",", "."))
            jsonProductPriceRule.UpdateBool(Product_Price_Definition_ID & ".listPrice.linked", Preisregel.uvplinked)
            jsonProductPriceRule.UpdateString(Product_Price_Definition_ID & ".listPrice.currencyId", Preisregel.currencyId.ToLower)
            jsonProductPriceRule.UpdateString(Product_Price_Definition_ID & ".currencyId", Preisregel.currencyId.ToLower)
            jsonProductPriceRule.UpdateNumber(Product_Price_Definition_ID & ".percentage.net", uvpnetto.ToString.Replace(",", "."))
            jsonProductPriceRule.UpdateNumber(Product_Price_Definition_ID & ".percentage.gross", uvpbrutto.ToString.Replace(",", "."))

            ' The JSON object is cleared at the top of each pass and the builder here, so each row
            ' holds only its own entry.
            sC.Clear()
            jsonProductPriceRule.EmitSb(sC)


            Query = Query & "("

            ' Each row gets a fresh random id written as 32 hex digits; the entry's id field is
            ' not used on this path.
            Dim ID As String = Guid.NewGuid.ToString
            ID = ID.Replace("-", "")
            Query = Query & "UNHex('" & ID.ToLower & "'),"
            Query = Query & "UNHex('" & SqlWert(Product_Price_Version_ID.ToLower) & "'),"
            Query = Query & "UNHex('" & SqlWert(Preisregel.ruleId.ToLower) & "'),"
            Query = Query & "UNHex('" & SqlWert(SWProductID.ToLower) & "'),"
            Query = Query & "UNHex('" & SqlWert(Product_Price_Product_Version_ID.ToLower) & "'),"
            Query = Query & "'" & SqlWert(sC.ToString) & "',"
            Query = Query & Preisregel.quantityStart.ToString & ","
            If Preisregel.quantityEnd <> 99999999 Then
                Query = Query & Preisregel.quantityEnd.ToString & ","
            Else
                Query = Query & "NULL" & ","
            End If
            ' custom_fields is left NULL, and created_at is the local time in MySQL datetime
            ' format.
            Query = Query & "NULL" & ","
            Query = Query & "'" & Now.ToString("yyyy-MM-dd HH:mm:ss") & "'"

            Query = Query & "),"
            i += 1
        Next

        'Löschen vor eintragen 
        MySQLExecuteSQLNonQuery("Delete from product_price where product_id=unhex('" & SqlWert(SWProductID.ToLower) & "');", False)

        ' An empty set leaves the query ending in "values " with no trailing comma, so nothing is
        ' inserted, yet the delete above has already removed all of the product's prices.
        ' Otherwise the last comma is swapped for a semicolon.
        If Query.EndsWith(",") Then
            Query = Left(Query, Query.Length - 1) & ";"
            MySQLExecuteSQLNonQuery(Query, False)
        End If
        Shopware6_ProductPriceRule_Update_MySQL = ""
        Exit Function

    End Function
    ''' <summary>
    ''' Takes the first key of the product's price JSON. The first two characters are dropped, then
    ''' the text up to the next quote is kept, so a column starting {"abc…":{"net"… yields abc…. The
    ''' key must follow at least 33 remaining characters. The result is stored in the module field
    ''' and returned.
    ''' </summary>
    Public Function Shopware6_ProductPrice_GetProductPriceDefinitionID(ByVal SWProductID As String) As String
        Dim PRICEDEFINITION As String
        PRICEDEFINITION = MySQLGetStringVALUE("Select price from product where product.id=unhex('" & SqlWert(SWProductID.ToLower) & "');")
        If PRICEDEFINITION.Length > 2 Then
            PRICEDEFINITION = Mid(PRICEDEFINITION, 3)
        End If
        ' If the text is too short or has no quote, the module field keeps whatever value it
        ' already held.
        If PRICEDEFINITION.Length > 32 And InStr(PRICEDEFINITION, """") > 0 Then
            Product_Price_Definition_ID = Left(PRICEDEFINITION, InStr(PRICEDEFINITION, """") - 1)
        End If

        If Product_Price_Definition_ID = "" Then
            'Auslesen irgendein aktuelle Product_Price_Definition_ID 
            PRICEDEFINITION = MySQLGetStringVALUE("Select price from product  limit 1;")
            If PRICEDEFINITION.Length > 2 Then
                PRICEDEFINITION = Mid(PRICEDEFINITION, 3)
            End If
            If PRICEDEFINITION.Length > 32 Then
                Product_Price_Definition_ID = Left(PRICEDEFINITION, InStr(PRICEDEFINITION, """") - 1)
            End If
        End If

        'letzter Versuch ID einzutragen 
        If Product_Price_Definition_ID = "" Then
            ' This fixed key is the last fallback, used when neither lookup yields one.
            Product_Price_Definition_ID = "cb7d2554b0ce847cd82f3ac9bd1c0dfca"
        End If

        Shopware6_ProductPrice_GetProductPriceDefinitionID = Product_Price_Definition_ID
    End Function
End Module
