' Sends product changes to a Shopware 6 shop in two ways: REST Admin API requests through the
' shared ChilkatRest client, or direct writes to the shop's MySQL tables (the _MySQL variants and
' the lookups). Every REST method follows the same sequence. It fetches a token, builds a JSON
' body, waits for the shared REST_EXECUTE busy flag and claims it, sends the request and releases
' the flag, then retries up to three passes on auth or Chilkat errors. Each method reports the
' outcome by returning "" for success or "!" after logging. The module-level delivery-time cache
' and Product_Version_ID carry state from one call to the next.
Option Explicit On

Imports System.Threading
Imports Chilkat
Imports FirebirdSql.Data.FirebirdClient
Imports MySql.Data.MySqlClient
Imports combit.ListLabel19

Module MdlShopware6Rest_Product
    ''' <summary>
    ''' Cache of lower-cased delivery-time ids that Shopware6_Product_GetDeliveryTimes has found in
    ''' the delivery_time table. Only hits are added, so an unknown id is queried again on every
    ''' call. Nothing in this module clears the set, so it lasts as long as the process.
    ''' </summary>
    Public GetDeliveryTimes_Hash As New HashSet(Of String)
    ''' <summary>
    ''' Input for the two stock and delivery-time updaters. Stock -99999999 means leave the stock
    ''' unchanged, and an empty DeliveryTimeID means leave the delivery time unchanged. When both
    ''' are set that way, or when ProductID is empty, the updaters return "" without doing anything.
    ''' BPArtNR appears only in log messages.
    ''' </summary>
    Structure ProductID_Stock_DeliverytimeID_Struct
        Dim BPArtNR As String
        Dim ProductID As String
        Dim Stock As Integer
        Dim DeliveryTimeID As String
    End Structure
    ''' <summary>
    ''' Version id written into the product_category and product_category_tree rows.
    ''' Shopware6_Product_Update_MySQL loads it only while it is empty, so the value taken from the
    ''' first product handled is reused for every later product.
    ''' </summary>
    Public Product_Version_ID As String

    ''' <summary>
    ''' Legt einen Vorgang an.
    ''' WICHTIG:
    ''' - die Länge des Stringfeldes kontrollieren!
    ''' - die Bezeichnung der Spalte kontrollieren
    ''' </summary>
    ''' <param name="Feldliste"></param>
    ''' <returns></returns>
    Public Function Shopware6_Product_Insert(ByVal Feldliste As SortedDictionary(Of String, Object), Optional JSonObject1 As ChilkatJSonObjectFeldNameInhaltStrukt = Nothing, Optional JsonwerteList As List(Of JsonWerteStrukt) = Nothing) As String
        ' Creates a product with a POST to /product. The body is built in this order:
        ' Shopware6_JsonObjectZusammenstellen fills it from Feldliste, name is forced, the typed
        ' JsonwerteList values are set, and JSonObject1's object is appended last under its field
        ' name. Only a request that succeeds and returns an empty body counts as success; any body
        ' text is treated as an error.
        Dim Json1 As New Chilkat.JsonObject
        Dim success As Boolean
        Dim resp As New Chilkat.StringBuilder
        Dim resp_RequestBody As New Chilkat.StringBuilder
        Dim strMeldung As String
        Dim Repeat_Access As Integer = 0
        Dim Counter As Integer
        ' The shop address is read from the program parameters on every call, so a changed
        ' SHOPADRESSE takes effect on the next call.
        Dim Shop1 As String = FBHashGetProgrammParameter("SHOPADRESSE", FBProgramParameterType.STRING).ToString
        Dim Shop1_clean As String = ExtractAbsolutePathfromURL(Shop1)
        Dim Url As String
        Dim stpProductNeu As New Stopwatch
        stpProductNeu.Restart()
        ' Each pass fetches a token, rebuilds the body and sends it. Repeat_Access counts failed
        ' passes and is passed to Shopware6_APIGetAccessToken. An auth text in the response, or
        ' True from ChilkatRest_CheckLastErrors, starts another pass while the count is below 3.
        ' At most three requests are therefore sent.
        Do
            If Shopware6_APIGetAccessToken(Repeat_Access) = False Then
                strMeldung = "(Product_Insert) Ein Fehler ist aufgetreten beim Versuch einen API Zugriffstoken zu bekommen."
                GoTo Fehler
            End If
            ' The timestamp keys are removed so they never reach the JSON body. The dictionary is
            ' a reference type, so the caller's Feldliste loses these keys as well.
            If Feldliste.ContainsKey("d_updated_at") Then
                Feldliste.Remove("d_updated_at")
            End If
            If Feldliste.ContainsKey("d_created_at") Then
                Feldliste.Remove("d_created_at")
            End If
            ' Json1 is cleared and rebuilt on every pass, so a retry sends the same body as the
            ' first attempt.
            Json1.Clear()
            Json1 = Shopware6_JsonObjectZusammenstellen("PRODUCT", Json1, Feldliste)
            ' name is always overwritten with the upper-cased program name plus _DUMMY, whatever
            ' Feldliste holds. For example, a program name abc gives ABC_DUMMY.
            Json1.UpdateString("name", CSProgrammName.ToUpper & "_DUMMY")
            If IsNothing(JsonwerteList) = False Then
                ' Each key is used by Chilkat as a JSON path, so a key like price[0].net builds
                ' the nested array and object. For NUMBER, a decimal comma becomes a point, so
                ' "12,50" is sent as 12.50. ARRAY creates an empty array at the key. Other types
                ' are skipped, and CInt or CBool throw on values that do not convert.
                For Each ji In JsonwerteList
                    Select Case ji.JsonFeldTyp
                        Case JsonFeldTypEnum.STRING
                            Json1.UpdateString(ji.JSonKey, CStr(ji.JSonValue))
                        Case JsonFeldTypEnum.INT
                            Json1.UpdateInt(ji.JSonKey, CInt(ji.JSonValue))
                        Case JsonFeldTypEnum.BOOL
                            Json1.UpdateBool(ji.JSonKey, CBool(ji.JSonValue))
                        Case JsonFeldTypEnum.NUMBER
                            Json1.UpdateNumber(ji.JSonKey, Replace(ji.JSonValue.ToString, ",", "."))
                        Case JsonFeldTypEnum.ARRAY
                            Json1.UpdateNewArray(ji.JSonKey)
                    End Select
                Next
            End If
            ' The extra object is appended as a copy, after the typed values, under the field name
            ' it carries.
            If IsNothing(JSonObject1.JsonFeldname) = False Then
                Json1.AppendObjectCopy(JSonObject1.JsonFeldname, JSonObject1.JSonobjekt)
            End If
            resp_RequestBody.Clear()
            ' A failed emit is only logged; the request is still sent with whatever the builder
            ' holds.
            If Json1.EmitSb(resp_RequestBody) = False Then
                Protokoll.WriteErrorEntry("(Product_Insert) Fehler beim Erzeugen des JSON Strings: " & ChilkatRest.LastErrorText)
            End If
            Url = Shop1_clean & "/api" & SWApiVersion & "/product"
            Protokoll.WriteEntry("Shopware6_Product_Insert: " & Url & vbNewLine & resp_RequestBody.ToString, 10)
            Counter = 0
            ' REST_EXECUTE marks the shared ChilkatRest client as busy. Under REST_EXECUTE_Lock
            ' the loop waits while the flag is set, sleeping 0, 1, 2 … ms for up to 500 rounds,
            ' which totals 0+1+…+499 = 124,750 ms, about two minutes. It then claims the flag
            ' whether or not another caller released it.
            SyncLock REST_EXECUTE_Lock
                While REST_EXECUTE And Counter < 500
                    Thread.Sleep(Counter)
                    Counter += 1
                End While
                REST_EXECUTE = True
            End SyncLock
            ' Headers added to the shared client stay in place for later requests. The
            ' sw-language-id header that an earlier update call may have set is therefore removed
            ' here before the create.
            ChilkatRest.AddHeader("Content-Type", "application/json")
            ChilkatRest.AddHeader("Accept", "application/vnd.api+json")
            ChilkatRest.RemoveHeader("sw-language-id")
            ' FullRequestSb returns whether the HTTP exchange itself worked; the response body is
            ' written into resp.
            success = ChilkatRest.FullRequestSb("POST", Url, resp_RequestBody, resp)
            REST_EXECUTE = False
            ' An expired or rejected token is recognised only by text in the body. If the third
            ' attempt still fails this way, the code falls through to ChilkatRest_CheckLastErrors,
            ' which may raise the counter once more before the loop exits.
            If resp.ToString.ToLower.Contains("access token is invalid") Or resp.ToString.ToLower.Contains("authorization required") Then
                Repeat_Access += 1
                If Repeat_Access < 3 Then
                    Continue Do
                End If
            End If
            If ChilkatRest_CheckLastErrors(ChilkatRest.LastErrorText, Repeat_Access) Then
                Repeat_Access += 1
                If Repeat_Access < 3 Then
                    Continue Do
                Else
                    Exit Do
                End If
            Else
                Exit Do
            End If
        Loop
        ' A failed exchange is logged with the request body, the response, the URL and Chilkat's
        ' error text. A successful exchange that returned a non-empty body is logged the same way,
        ' with Shopware6_API_CheckResponseBody's reading of the response added.
        If success <> True Then
            strMeldung = "Fehler beim Anlegen eines Artikels (APISUCCESS): " & vbNewLine
            strMeldung += "Request: " & resp_RequestBody.ToString & vbNewLine
            strMeldung += "Response: " & resp.ToString & vbNewLine
            strMeldung += "Post: " & Shop1_clean & "/api" & SWApiVersion & "/product" & vbNewLine
            strMeldung += ChilkatRest.LastErrorText
            GoTo Fehler
        Else
            If resp.ToString.Trim <> "" Then
                strMeldung = "Fehler beim Anlegen eines Artikels (RESPONSE erhalten): " & vbNewLine
                strMeldung += "Request: " & resp_RequestBody.ToString & vbNewLine
                strMeldung += Shopware6_API_CheckResponseBody(resp.ToString)
                strMeldung += "Response: " & resp.ToString & vbNewLine
                strMeldung += "Post: " & Shop1_clean & "/api" & SWApiVersion & "/product" & vbNewLine
                ' A "should not be blank" response gets an extra hint pointing the reader at the
                ' pointer entry in the logged response.
                If resp.ToString.ToLower.Contains("this value should not be blank") Then
                    strMeldung += "Es wird ein Wert erwartet, der hier nicht zugewiesen ist. Schauen Sie in der Zeile höher (Response) nach dem Wort: 'pointer' - der zeigt das Feld auf, das keinen Wert hat, der aber einen haben sollte."
                End If
                strMeldung += ChilkatRest.LastErrorText
                GoTo Fehler
            End If
        End If
        Protokoll.WriteEntry("Routine: Shopware6_Product_Insert wird verlassen. Zeit hier: " & stpProductNeu.ElapsedMilliseconds.ToString & " ms", 10)
        Return ""
' Shared failure exit: it logs strMeldung and the elapsed time, then returns "!".
Fehler:
        Protokoll.WriteErrorEntry("Shopware6_Product_Insert:" & strMeldung)
        Protokoll.WriteEntry("Routine: Shopware6_Product_Insert wird mit einem Fehler verlassen. Zeit hier: " & stpProductNeu.ElapsedMilliseconds.ToString & " ms", 10)
        Return "!"
    End Function

    ''' <summary>
    ''' Aktualisiert die Produktwerte
    ''' WICHTIG: 
    ''' die Funktion wird u.a. im Rahmen der Übergabe aus den Shopware-Verkäufen
    ''' verwendet!
    ''' Das Updaten von Artikelnummer geht hier auch in dieselbe Tabelle.
    ''' </summary>
    ''' <param name="Feldliste"></param>
    ''' <returns></returns>
    Public Function Shopware6_Product_Update(ByVal SWProductID As String, ByVal ShopSpracheID As String, ByVal Feldliste As SortedDictionary(Of String, Object), Optional JSonObject1 As ChilkatJSonObjectFeldNameInhaltStrukt = Nothing, Optional JsonwerteList As List(Of JsonWerteStrukt) = Nothing) As String
        ' Changes an existing product with a PATCH to /product/{SWProductID} in the language given
        ' by ShopSpracheID. The token, busy-flag, retry and response rules are the same as in
        ' Shopware6_Product_Insert, but name is not forced. JSonObject1 is appended before the
        ' typed JsonwerteList values, so a typed path that reaches into the appended object is
        ' applied on top of it.
        Dim Json1 As New Chilkat.JsonObject
        Dim success As Boolean
        Dim resp As New Chilkat.StringBuilder
        Dim resp_RequestBody As New Chilkat.StringBuilder
        Dim strMeldung As String
        Dim Repeat_Access As Integer = 0
        Dim Counter As Integer
        Dim Shop1 As String = FBHashGetProgrammParameter("SHOPADRESSE", FBProgramParameterType.STRING).ToString
        Dim Shop1_clean As String = ExtractAbsolutePathfromURL(Shop1)
        Dim Url As String
        Dim stpProductNeu As New Stopwatch
        stpProductNeu.Restart()
        Do
            If Shopware6_APIGetAccessToken(Repeat_Access) = False Then
                strMeldung = "(Product_Update) Ein Fehler ist aufgetreten beim Versuch einen API Zugriffstoken zu bekommen."
                GoTo Fehler
            End If
            If Feldliste.ContainsKey("d_updated_at") Then
                Feldliste.Remove("d_updated_at")
            End If
            If Feldliste.ContainsKey("d_created_at") Then
                Feldliste.Remove("d_created_at")
            End If
            Json1.Clear()
            Json1 = Shopware6_JsonObjectZusammenstellen("PRODUCT", Json1, Feldliste)
            ' Unlike Insert, this method checks JSonObject1 for Nothing before reading its field
            ' name.
            If IsNothing(JSonObject1) = False Then
                If IsNothing(JSonObject1.JsonFeldname) = False Then
                    Json1.AppendObjectCopy(JSonObject1.JsonFeldname, JSonObject1.JSonobjekt)
                End If
            End If
            If IsNothing(JsonwerteList) = False Then
                For Each ji In JsonwerteList
                    Select Case ji.JsonFeldTyp
                        Case JsonFeldTypEnum.STRING
                            Json1.UpdateString(ji.JSonKey, CStr(ji.JSonValue))
                        Case JsonFeldTypEnum.INT
                            Json1.UpdateInt(ji.JSonKey, CInt(ji.JSonValue))
                        Case JsonFeldTypEnum.BOOL
                            Json1.UpdateBool(ji.JSonKey, CBool(ji.JSonValue))
                        Case JsonFeldTypEnum.NUMBER
                            Json1.UpdateNumber(ji.JSonKey, Replace(ji.JSonValue.ToString, ",", "."))
                        Case JsonFeldTypEnum.ARRAY
                            Json1.UpdateNewArray(ji.JSonKey)
                    End Select
                Next
            End If
            'OK - rufen wir die Routine für Chilkat auf: REST-Zugriff
            resp_RequestBody.Clear()
            ' The result of the emit is not checked here.
            Json1.EmitSb(resp_RequestBody)
            Url = Shop1_clean & "/api" & SWApiVersion & "/product/" & SWProductID
            Protokoll.WriteEntry("Shopware6_Product_update: " & Url & vbNewLine & resp_RequestBody.ToString, 10)
            Counter = 0
            SyncLock REST_EXECUTE_Lock
                While REST_EXECUTE And Counter < 500
                    Thread.Sleep(Counter)
                    Counter += 1
                End While
                REST_EXECUTE = True
            End SyncLock
            ChilkatRest.AddHeader("Content-Type", "application/json")
            ChilkatRest.AddHeader("accept", "application/vnd.api+json")
            ' The lower-cased sw-language-id tells Shopware which language the translatable fields
            ' belong to. The header stays on the shared client until a later call replaces or
            ' removes it.
            ChilkatRest.AddHeader("sw-language-id", ShopSpracheID.ToLower)
            success = ChilkatRest.FullRequestSb("PATCH", Url, resp_RequestBody, resp)

            REST_EXECUTE = False
            If resp.ToString.ToLower.Contains("access token is invalid") Or resp.ToString.ToLower.Contains("authorization required") Then
                Repeat_Access += 1
                If Repeat_Access < 3 Then
                    Continue Do
                End If
            End If
            If ChilkatRest_CheckLastErrors(ChilkatRest.LastErrorText, Repeat_Access) Then
                Repeat_Access += 1
                If Repeat_Access < 3 Then
                    Continue Do
                Else
                    Exit Do
                End If
            Else
                Exit Do
            End If
        Loop
        ' Error reporting matches Shopware6_Product_Insert, with PATCH and the product URL in the
        ' log text.
        If success <> True Then
            strMeldung = "Fehler beim Aktualisieren eines Artikels (APISUCCESS): " & vbNewLine
            strMeldung += "Request: " & resp_RequestBody.ToString & vbNewLine
            strMeldung += "Response: " & resp.ToString & vbNewLine
            strMeldung += "Patch: " & Shop1_clean & "/api" & SWApiVersion & "/product/" & SWProductID & vbNewLine
            strMeldung += ChilkatRest.LastErrorText
            GoTo Fehler
        Else
            If resp.ToString.Trim <> "" Then
                strMeldung = "Fehler beim Aktualisieren eines Artikels (RESPONSE erhalten): " & vbNewLine
                strMeldung += "Request: " & resp_RequestBody.ToString & vbNewLine
                strMeldung += Shopware6_API_CheckResponseBody(resp.ToString)
                strMeldung += "Response: " & resp.ToString & vbNewLine
                strMeldung += "Patch: " & Shop1_clean & "/api" & SWApiVersion & "/product/" & SWProductID & vbNewLine
                If resp.ToString.ToLower.Contains("this value should not be blank") Then
                    strMeldung += "Es wird ein Wert erwartet, der hier nicht zugewiesen ist. Schauen Sie in der Zeile höher (Response) nach dem Wort: 'pointer' - der zeigt das Feld auf, das keinen Wert hat, der aber einen haben sollte."
                End If
                strMeldung += ChilkatRest.LastErrorText
                GoTo Fehler
            End If
        End If
        Protokoll.WriteEntry("Routine: Shopware6_Product_Update wird verlassen. Zeit hier: " & stpProductNeu.ElapsedMilliseconds.ToString & " ms", 10)
        Return ""
Fehler:
        Protokoll.WriteEntry("Routine: Shopware6_Product_Update wird mit einem Fehler verlassen. Zeit hier: " & stpProductNeu.ElapsedMilliseconds.ToString & " ms", 10)
        Protokoll.WriteErrorEntry("Shopware6_Product_Update:" & strMeldung)
        Return "!"
    End Function
    ''' <summary>
    ''' Aktualisiert die Produktwerte
    ''' WICHTIG: 
    ''' die Funktion wird u.a. im Rahmen der Übergabe aus den Shopware-Verkäufen
    ''' verwendet!
    ''' </summary>
    ''' <param name="Feldliste"></param>
    ''' <param name="JSonObject1">
    ''' NICHT STRINGKONVERTIEREN!!!- weder in Dictionary noch in JSonObject();
    ''' </param>
    ''' <returns></returns>
    Public Function Shopware6_Product_Update_MySQL(ByVal SWProductID As String, ByVal ShopSpracheID As String, ByVal Feldliste As SortedDictionary(Of String, Object), Optional JSonObject1 As ChilkatJSonObjectFeldNameInhaltStrukt = Nothing, Optional JsonwerteList As List(Of JsonWerteStrukt) = Nothing, Optional ByVal Translationtabelle As Boolean = False) As String
        ' Writes product changes straight into the shop's MySQL tables instead of going through
        ' the API. Feldliste keys become column/value pairs in hash_Updatevalues. Price entries
        ' from JsonwerteList become price and purchase_prices JSON, customFields becomes
        ' custom_fields, and category ids become category_ids and category_tree.
        ' MySQL_UpdateOrInsert_Hash then updates product, or product_translation when
        ' Translationtabelle is True. On the product path the category link tables are rebuilt
        ' afterwards.
        Dim Json1 As New Chilkat.JsonObject
        Dim Json2 As New Chilkat.StringBuilder
        Dim resp_RequestBody As New Chilkat.StringBuilder
        Dim strMeldung As String
        Dim MySQlRueckgabe As Long = 0
        Dim stpProduct_Update As New Stopwatch
        Dim CategorieID As String
        Dim CategorieIDTree As New List(Of Long)
        Dim CategoriesCollect As New List(Of String)
        Dim CategoriesString As String
        Dim CategorieID_aktuelleZuordnungen As New List(Of String)
        Dim CategoriesCollect_Cleaned As String
        Dim CategoriesCollect_New As New List(Of String)
        Dim CategorieIDKodiertSql As String
        ' IDCrypt is passed to GenerateIDfromBPID when category tree ids are encoded.
        Dim IDCrypt As String = FBHashGetProgrammParameter("IDCRYPTO", FBProgramParameterType.STRING).ToString
        Dim CategorieID_zu_löschen As String
        ' When KatPflege is BACKEND, category paths come from GetAllCategorysPath_SQL; otherwise
        ' they come from BPArtikelKategorien_GetIDTree.
        Dim KategorienpflegeSWSeite As String = FBHashGetProgrammParameter("KatPflege", FBProgramParameterType.STRING).ToString
        ' When this is True, the method leaves category_ids, category_tree and both link tables
        ' untouched.
        Dim Kategoriezuweisung_Deaktivieren As Boolean = CBool(FBHashGetProgrammParameter("ArtikelZuKategoriezuweisung_Deaktivieren", FBProgramParameterType.BOOLEAN))
        Dim hash_Updatevalues As New Hashtable
        stpProduct_Update.Restart()
        ' Product_Version_ID is loaded only while it is empty, from this product's version_id. If
        ' the product has none, a fixed hex id is used instead. Later calls keep whichever value
        ' was set first.
        If Product_Version_ID = "" Then
            Product_Version_ID = MySQLGetStringVALUE("Select hex(version_id) from product where product.id=unhex('" & MySqlHelper.EscapeString(SWProductID.ToLower) & "');").ToLower
            If Product_Version_ID = "" Then
                Product_Version_ID = "0fa91ce3e96a4bc2be4bd9ce752c3425"
            End If
        End If
        CategoriesString = ""
        CategoriesCollect_Cleaned = ""
        CategoriesCollect.Clear()
        CategorieIDTree.Clear()
        ' Only keys that contain an underscore are processed. The first two characters are a type
        ' prefix and Mid(key, 3) is the column name, so b_active maps to the active column. The
        ' branches are tried in order and only the first match runs. Hashtable.Add throws on a
        ' column that is already present; the Catch logs the key and value, and the loop goes on
        ' with the next field.
        For Each kvi In Feldliste
            Try
                If kvi.Key.Contains("_") = True Then
                    If kvi.Key.StartsWith("b_") Then
                        ' A b_ value becomes 1 only for the text TRUE, in any letter case;
                        ' anything else becomes 0.
                        If kvi.Value.ToString.ToUpper = "TRUE" Then
                            hash_Updatevalues.Add(Mid(kvi.Key, 3), 1)
                        Else
                            hash_Updatevalues.Add(Mid(kvi.Key, 3), 0)
                        End If
                    ElseIf kvi.Key.StartsWith("d_") Then
                        ' created_at and updated_at are skipped, so this update never writes those
                        ' two columns.
                        If (kvi.Key = "d_created_at") Or (kvi.Key = "d_updated_at") Then
                            'ignore
                        Else
                            hash_Updatevalues.Add(Mid(kvi.Key, 3), kvi.Value)
                        End If
                    ElseIf kvi.Key.StartsWith("d_") Then
                        hash_Updatevalues.Add(Mid(kvi.Key, 3), "NULL")
                    ElseIf kvi.Key.ToString.ToLower = "s_manufacturerid" Then
                        If hash_Updatevalues.Contains("product_manufacturer_id") = False Then
                            hash_Updatevalues.Add("product_manufacturer_id", "unhex('" & MySqlHelper.EscapeString(kvi.Value.ToString) & "')")
                        End If
                        If hash_Updatevalues.Contains("manufacturer") = False Then
                            hash_Updatevalues.Add("manufacturer", "unhex('" & MySqlHelper.EscapeString(kvi.Value.ToString) & "')")
                        End If
                    ElseIf kvi.Key.ToLower.StartsWith("s_categories") Then
                        If CategoriesCollect.Contains(kvi.Value.ToString) = False Then
                            CategoriesCollect.Add(kvi.Value.ToString)
                        End If
                    ElseIf kvi.Key.ToString.ToLower = "s_custom_search_keywords" Then
                        ' A comma list becomes a JSON string array, so "red,blue" is stored as
                        ' ["red","blue"]. An empty value stores an empty string.
                        If kvi.Value.ToString = "" Then
                            hash_Updatevalues.Add("custom_search_keywords", "")
                        Else
                            CategorieIDKodiertSql = kvi.Value.ToString
                            CategorieIDKodiertSql = CategorieIDKodiertSql.Replace(",", """,""")
                            CategorieIDKodiertSql = """" & CategorieIDKodiertSql & """"
                            CategorieIDKodiertSql = "[" & CategorieIDKodiertSql & "]"
                            hash_Updatevalues.Add("custom_search_keywords", CategorieIDKodiertSql)
                        End If
                    ElseIf (kvi.Key.Contains("_id") = True Or kvi.Key = "s_featureSet") And kvi.Value.ToString.Length = 32 Then
                        hash_Updatevalues.Add(Mid(kvi.Key, 3), "unhex('" & MySqlHelper.EscapeString(kvi.Value.ToString) & "')")
                    ElseIf kvi.Key.ToLower.Contains("manufacturerid") = False Then
                        hash_Updatevalues.Add(Mid(kvi.Key, 3), kvi.Value)
                    End If
                    ' These keys also fill a second, camel-case column with the same binary id as
                    ' their snake-case column.
                    If kvi.Key = "s_delivery_time_id" Then
                        hash_Updatevalues.Add("deliveryTime", "unhex('" & MySqlHelper.EscapeString(kvi.Value.ToString) & "')")
                    End If
                    If kvi.Key = "s_tax_id" Then
                        hash_Updatevalues.Add("tax", "unhex('" & MySqlHelper.EscapeString(kvi.Value.ToString) & "')")
                    End If
                    If kvi.Key = "s_canonical_product_id" Then
                        hash_Updatevalues.Add("canonicalProduct", "unhex('" & MySqlHelper.EscapeString(kvi.Value.ToString) & "')")
                    End If
                    If kvi.Key.ToLower = "s_cms_page_id" Then
                        hash_Updatevalues.Add("cmsPage", "unhex('" & MySqlHelper.EscapeString(kvi.Value.ToString) & "')")
                    End If
                    If kvi.Key.ToLower = "s_unit_id" Then
                        hash_Updatevalues.Add("unit", "unhex('" & MySqlHelper.EscapeString(kvi.Value.ToString) & "')")
                    End If
                    ' For the n_ keys, the chain above has already stored Mid(key, 3) with the raw
                    ' field value; n_manufacturerid is the exception, because the last branch
                    ' skips it. These lines set the matching camel-case or manufacturer columns to
                    ' NULL.
                    If kvi.Key.ToLower = "n_delivery_time_id" Then
                        hash_Updatevalues.Add("deliveryTime", "NULL")
                    End If
                    If kvi.Key.ToLower = "n_tax_id" Then
                        hash_Updatevalues.Add("tax", "NULL")
                    End If
                    If kvi.Key.ToLower = "n_manufacturerid" Then
                        hash_Updatevalues.Add("product_manufacturer_id", "NULL")
                        hash_Updatevalues.Add("manufacturer", "NULL")
                    End If
                    If kvi.Key.ToLower = "n_canonical_product_id" Then
                        hash_Updatevalues.Add("canonicalProduct", "NULL")
                    End If
                    If kvi.Key.ToLower = "n_cms_page_id" Then
                        hash_Updatevalues.Add("cmsPage", "NULL")
                    End If
                    If kvi.Key.ToLower = "n_unit_id" Then
                        hash_Updatevalues.Add("unit", "NULL")
                    End If
                End If
            Catch ex As Exception
                ' Each part of the message is built in its own Try, so a failing ToString on the
                ' key or the value still leaves something to log. Meldung is not declared in this
                ' method and is overwritten here.
                Try
                    Meldung = "Es gibt ein Problem bei der Erkennung von Feldern und deren Werte: " & ex.Message & vbNewLine
                Catch ex1 As Exception

                End Try
                Try
                    Meldung &= "Beim Feld: " & kvi.Key.ToString & vbNewLine
                Catch ex1 As Exception
                    Meldung &= ex.Message & "Fehler beim Auslesen eines Feldes" & vbNewLine
                End Try
                Try
                    Meldung &= "da ist dieser Wert hinterlegt - der passt nicht zu den Daten: " & kvi.Value.ToString
                Catch ex1 As Exception
                    Meldung &= ex.Message & " Fehler beim Wert."
                End Try
                Protokoll.WriteErrorEntry(Meldung)
            End Try
        Next
        ' Prices are written only when JsonwerteList is given. Product_Price_Definition_ID is held
        ' outside this method; it is fetched while empty and then reused for the following
        ' products.
        If IsNothing(JsonwerteList) = False Then
            If Product_Price_Definition_ID = "" Then
                Try
                    Product_Price_Definition_ID = Shopware6_ProductPrice_GetProductPriceDefinitionID(SWProductID)
                Catch ex As Exception
                    Protokoll.WriteErrorEntry("Fehler beim Auslesen der Produkt Preis Definition " & ex.Message)
                End Try
            End If
            Json1.Clear()
            ' The flat price[0].* API paths are rewritten into an object keyed by
            ' Product_Price_Definition_ID. For example, with id X, price[0].net = "10,5" becomes
            ' {"X":{"net":10.5}}. listPrice, regulationPrice and purchasePrices become nested
            ' objects under the same key. A failing conversion for one entry is logged, and the
            ' next entry is still processed.
            For Each ji In JsonwerteList
                Try
                    If ji.JSonKey = "price[0].currencyId" Then
                        Json1.UpdateString(Product_Price_Definition_ID & ".currencyId", ji.JSonValue.ToString.ToLower)
                    End If
                    If ji.JSonKey = "price[0].net" Then
                        Json1.UpdateNumber(Product_Price_Definition_ID & ".net", ji.JSonValue.ToString.Replace(",", "."))
                    End If
                    If ji.JSonKey = "price[0].gross" Then
                        Json1.UpdateNumber(Product_Price_Definition_ID & ".gross", ji.JSonValue.ToString.Replace(",", "."))
                    End If
                    If ji.JSonKey = "price[0].linked" Then
                        Json1.UpdateBool(Product_Price_Definition_ID & ".linked", CBool(ji.JSonValue))
                    End If
                    If ji.JSonKey = "price[0].listPrice.currencyId" Then
                        Json1.UpdateString(Product_Price_Definition_ID & ".listPrice.currencyId", ji.JSonValue.ToString.ToLower)
                    End If
                    If ji.JSonKey = "price[0].listPrice.net" Then
                        Json1.UpdateNumber(Product_Price_Definition_ID & ".listPrice.net", ji.JSonValue.ToString.Replace(",", "."))
                    End If
                    If ji.JSonKey = "price[0].listPrice.gross" Then
                        Json1.UpdateNumber(Product_Price_Definition_ID & ".listPrice.gross", ji.JSonValue.ToString.Replace(",", "."))
                    End If
                    If ji.JSonKey = "price[0].listPrice.linked" Then
                        Json1.UpdateBool(Product_Price_Definition_ID & ".listPrice.linked", CBool(ji.JSonValue))
                    End If
                    If ji.JSonKey = "price[0].regulationPrice.currencyId" Then
                        Json1.UpdateString(Product_Price_Definition_ID & ".regulationPrice.currencyId", ji.JSonValue.ToString.ToLower)
                    End If
                    If ji.JSonKey = "price[0].regulationPrice.net" Then
                        Json1.UpdateNumber(Product_Price_Definition_ID & ".regulationPrice.net", ji.JSonValue.ToString.Replace(",", "."))
                    End If
                    If ji.JSonKey = "price[0].regulationPrice.gross" Then
                        Json1.UpdateNumber(Product_Price_Definition_ID & ".regulationPrice.gross", ji.JSonValue.ToString.Replace(",", "."))
                    End If
                    If ji.JSonKey = "price[0].regulationPrice.linked" Then
                        Json1.UpdateBool(Product_Price_Definition_ID & ".regulationPrice.linked", CBool(ji.JSonValue))
                    End If
                    If ji.JSonKey = "purchasePrices[0].currencyId" Then
                        Json1.UpdateString(Product_Price_Definition_ID & ".purchasePrices.currencyId", ji.JSonValue.ToString.ToLower)
                    End If
                    If ji.JSonKey = "purchasePrices[0].net" Then
                        Json1.UpdateNumber(Product_Price_Definition_ID & ".purchasePrices.net", ji.JSonValue.ToString.Replace(",", "."))
                    End If
                    If ji.JSonKey = "purchasePrices[0].gross" Then
                        Json1.UpdateNumber(Product_Price_Definition_ID & ".purchasePrices.gross", ji.JSonValue.ToString.Replace(",", "."))
                    End If
                    If ji.JSonKey = "purchasePrices[0].linked" Then
                        Json1.UpdateBool(Product_Price_Definition_ID & ".purchasePrices.linked", CBool(ji.JSonValue))
                    End If
                Catch ex As Exception
                    Protokoll.WriteErrorEntry(ex.Message & " Fehler beim Versuch die Preise zu erkennen. Prüfen Sie die Preisregeln!")
                End Try
            Next
            ' The emitted object is stored as JSON text in the price column.
            Json2.Clear()
            Json1.EmitSb(Json2)
            If Json2.ToString <> "" Then
                hash_Updatevalues.Add("price", Json2.ToString)
            End If
            Json1.Clear()
            ' A second pass takes only the purchasePrices[0].* entries, keyed the same way, and
            ' builds the purchase_prices column from them.
            For Each ji In JsonwerteList
                Try
                    If ji.JSonKey = "purchasePrices[0].currencyId" Then
                        Json1.UpdateString(Product_Price_Definition_ID & ".currencyId", ji.JSonValue.ToString.ToLower)
                    End If
                    If ji.JSonKey = "purchasePrices[0].net" Then
                        Json1.UpdateNumber(Product_Price_Definition_ID & ".net", ji.JSonValue.ToString.Replace(",", "."))
                    End If
                    If ji.JSonKey = "purchasePrices[0].gross" Then
                        Json1.UpdateNumber(Product_Price_Definition_ID & ".gross", ji.JSonValue.ToString.Replace(",", "."))
                    End If
                    If ji.JSonKey = "purchasePrices[0].linked" Then
                        Json1.UpdateBool(Product_Price_Definition_ID & ".linked", CBool(ji.JSonValue))
                    End If
                Catch ex As Exception
                    Protokoll.WriteErrorEntry(ex.Message & " Fehler beim Versuch die EK Preise zu erkennen.")
                End Try
            Next
            Json2.Clear()
            Json1.EmitSb(Json2)
            If Json2.ToString <> "" Then
                hash_Updatevalues.Add("purchase_prices", Json2.ToString)
            End If

        End If
        ' Only a JSonObject1 named customFields is stored here, as its JSON text in custom_fields;
        ' any other field name is ignored.
        If IsNothing(JSonObject1) = False Then
            If JSonObject1.JsonFeldname = "customFields" Then
                Json2.Clear()
                JSonObject1.JSonobjekt.EmitSb(Json2)
                If Json2.ToString <> "" Then
                    hash_Updatevalues.Add("custom_fields", Json2.ToString)
                End If
            End If
        End If

        'jetzt machen wir die Kategorien...
        'erstmal Kategorie_keys Feld auslesen und mit aktueller CategoriesCollect prüfen
        'fehlende Kategorien (mit allen Pfaden = je Datensatz ein Pfadzustand (notwendig??)

        If Kategoriezuweisung_Deaktivieren = False Then
            ' Category columns are built only on the product path and only while category
            ' assignment is enabled. Without any s_categories field nothing is added to the hash,
            ' so category_ids and category_tree keep their stored values.
            If Translationtabelle = False Then
                If CategoriesCollect.Count = 0 Then
                    CategoriesString = "NULL"
                    CategoriesCollect_Cleaned = "NULL"
                Else
                    ' The stored category_ids JSON is flattened by removing brackets, quotes and
                    ' spaces, then split at commas. Ids not yet collected are appended, so the
                    ' result is the union with the incoming ids first. For example, incoming a,b
                    ' and stored ["b","c"] give ["a","b","c"].
                    CategorieID = MySQLGetStringVALUE("select category_ids from product where product.id=unhex('" & MySqlHelper.EscapeString(SWProductID.ToLower) & "');")
                    CategorieID = CategorieID.Replace("[", "")
                    CategorieID = CategorieID.Replace("]", "")
                    CategorieID = CategorieID.Replace("""", "")
                    CategorieID = CategorieID.Replace(" ", "")
                    CategorieID_aktuelleZuordnungen = New List(Of String)(CategorieID.Split(","c))
                    For Each ji In CategorieID_aktuelleZuordnungen
                        If ji.Trim <> "" Then
                            If CategoriesCollect.Contains(ji) = False Then
                                CategoriesCollect.Add(ji)
                            End If
                        End If
                    Next
                    CategorieID_aktuelleZuordnungen.Clear()
                    CategoriesString = "["
                    For Each ji In CategoriesCollect
                        If ji.Trim <> "" Then
                            CategoriesString = CategoriesString & """" & ji & ""","
                        End If
                    Next
                    ' Left drops the comma after the last id before the closing bracket is added.
                    CategoriesString = Left(CategoriesString, CategoriesString.Length - 1)
                    CategoriesString &= "]"
                    Try
                        hash_Updatevalues.Add("category_ids", CategoriesString)
                    Catch ex As Exception
                        Protokoll.WriteErrorEntry("Fehler beim Versuch die CategoryID's zu übernehmen: " & ex.Message)
                    End Try
                    CategoriesCollect_New.Clear()
                    CategoriesCollect_Cleaned = ""
                    ' category_tree expands each category to its ancestor ids. Outside BACKEND
                    ' mode, the id from character 23 onward must parse as a Long.
                    ' BPArtikelKategorien_GetIDTree turns that number into a list, and each entry
                    ' is re-encoded with GenerateIDfromBPID. An id whose tail does not parse makes
                    ' CLng throw; it is logged and skipped.
                    If KategorienpflegeSWSeite <> "BACKEND" Then
                        Try
                            For Each ji In CategoriesCollect
                                If ji.Trim <> "" Then
                                    Try
                                        CategorieIDTree = BPArtikelKategorien_GetIDTree(CLng(Mid(ji, 23)))
                                    Catch ex As Exception
                                        Meldung = "Ein Fehler ist aufgetreten beim Versuch eine Kategorie aus dem Shop einem Artikel zuzuweisen." & vbNewLine
                                        Meldung &= "Die Kategorie aus dem Shop hat eine kryptische ID, was darauf hinweist, dass es keine durch ShopConnectFlex angelegte Kategorie ist." & vbNewLine
                                        Meldung &= "Die ID Nummer lautet: " & ji & vbNewLine
                                        Meldung &= "Löschen Sie gegebenenfalls diese Kategorie im Backend. Hier kann keine Zuweisung stattfinden." & vbNewLine
                                        Meldung &= "Evtl. haben Sie auch von der Bearbeitung: Kategorien im Backend wieder zurückgestellt auf Kategorien im büro+ bearbeiten. Das geht nicht, wenn die Kategorien im Shop nicht die bekannten ID's haben!" & vbNewLine
                                        Meldung &= ex.Message
                                        Protokoll.WriteErrorEntry(Meldung)
                                        Continue For
                                    End Try
                                    For Each li In CategorieIDTree
                                        CategorieIDKodiertSql = GenerateIDfromBPID(BPTabellenname_Auswahl.ARTIKELKATEGORIEN2, li, IDCrypt, 1)
                                        If CategoriesCollect_New.Contains(CategorieIDKodiertSql) = False Then
                                            CategoriesCollect_New.Add(CategorieIDKodiertSql)
                                        End If
                                    Next
                                End If
                            Next
                        Catch ex As Exception
                            Protokoll.WriteErrorEntry("Es gibt ein Problem herauszufinden, in welchen Kategorien der Artikel bislang war..." & ex.Message)
                        End Try
                    Else
                        ' In BACKEND mode, GetAllCategorysPath_SQL supplies the path ids, and the
                        ' category itself is added after them. An id shared by several categories
                        ' is kept only once.
                        Dim CollectedBackendConvert As New List(Of String)
                        For Each ji In CategoriesCollect
                            CollectedBackendConvert.Clear()
                            CollectedBackendConvert = GetAllCategorysPath_SQL(ji)
                            For Each lj In CollectedBackendConvert
                                If CategoriesCollect_New.Contains(lj) = False Then
                                    CategoriesCollect_New.Add(lj)
                                End If
                            Next
                            If CategoriesCollect_New.Contains(ji) = False Then
                                CategoriesCollect_New.Add(ji)
                            End If
                        Next
                    End If
                    ' An empty tree goes into the hash as the text NULL; otherwise the ids are
                    ' joined into a JSON array the same way as category_ids.
                    If CategoriesCollect_New.Count = 0 Then
                        CategoriesCollect_Cleaned = "NULL"
                    Else
                        CategoriesCollect_Cleaned = "["
                        For Each ji In CategoriesCollect_New
                            If ji.Trim <> "" Then
                                CategoriesCollect_Cleaned &= """" & ji & ""","
                            End If
                        Next
                        CategoriesCollect_Cleaned = Left(CategoriesCollect_Cleaned, CategoriesCollect_Cleaned.Length - 1)
                        CategoriesCollect_Cleaned &= "]"
                    End If
                    hash_Updatevalues.Add("category_tree", CategoriesCollect_Cleaned)
                End If
            End If
        End If
        If Translationtabelle = False Then
            If Kategoriezuweisung_Deaktivieren = True Then
                If hash_Updatevalues.ContainsKey("category_tree") Then hash_Updatevalues.Remove("category_tree")
                If hash_Updatevalues.ContainsKey("category_ids") Then hash_Updatevalues.Remove("category_ids")
            End If
            Try
                MySQlRueckgabe = MySQL_UpdateOrInsert_Hash(MySQLUorI_ENUM.UPDATE, "product", hash_Updatevalues, "where product.id=unhex('" & MySqlHelper.EscapeString(SWProductID.ToLower) & "');")
            Catch ex As Exception
                Protokoll.WriteErrorEntry("Fehler 1211 beim MySQL_UpdateOrInsert_Hash" & ex.Message)
            End Try
            ' This path skips the category links and goes to the MySQlRueckgabe check below.
            If Kategoriezuweisung_Deaktivieren = True Then
                GoTo Rueckgabe_pruefen
            End If

            ' When categories are present, the link tables are replaced. All of the product's rows
            ' are deleted, then one Insert ignore runs with a tuple per non-blank id, using
            ' Product_Version_ID as both the product version and the category version. The
            ' EndsWith(",") test makes sure the insert runs only when at least one tuple was
            ' added.
            If CategoriesCollect.Count > 0 Then
                'danach die Kategorien aus der Tabelle product_category löschen für die Artikelnummer
                CategorieID_zu_löschen = "Delete from product_category where product_category.product_id=unhex('" & MySqlHelper.EscapeString(SWProductID.ToLower) & "');"
                MySQLExecuteSQLNonQuery(CategorieID_zu_löschen, False)
                CategorieID_zu_löschen = "Insert ignore into product_category (product_id,product_version_id,category_id,category_version_id) values "
                For Each ji In CategoriesCollect
                    If ji.Trim <> "" Then
                        CategorieID_zu_löschen &= "(unhex('" & MySqlHelper.EscapeString(SWProductID) & "'),"
                        CategorieID_zu_löschen &= "unhex('" & MySqlHelper.EscapeString(Product_Version_ID) & "'),"
                        CategorieID_zu_löschen &= "unhex('" & MySqlHelper.EscapeString(ji.ToLower) & "'),"
                        CategorieID_zu_löschen &= "unhex('" & MySqlHelper.EscapeString(Product_Version_ID) & "')),"
                    End If
                Next
                If CategorieID_zu_löschen.EndsWith(",") Then
                    CategorieID_zu_löschen = Left(CategorieID_zu_löschen, CategorieID_zu_löschen.Length - 1)
                    MySQLExecuteSQLNonQuery(CategorieID_zu_löschen, False)
                End If
                ' product_category_tree is rebuilt the same way, from the expanded ids in
                ' CategoriesCollect_New rather than the direct category ids.
                CategorieID_zu_löschen = "Delete from product_category_tree where product_category_tree.product_id=unhex('" & MySqlHelper.EscapeString(SWProductID.ToLower) & "');"
                MySQLExecuteSQLNonQuery(CategorieID_zu_löschen, False)
                CategorieID_zu_löschen = "Insert ignore into product_category_tree (product_id,product_version_id,category_id,category_version_id) values "
                For Each ji In CategoriesCollect_New
                    If ji.Trim <> "" Then
                        CategorieID_zu_löschen &= "(unhex('" & MySqlHelper.EscapeString(SWProductID) & "'),"
                        CategorieID_zu_löschen &= "unhex('" & MySqlHelper.EscapeString(Product_Version_ID) & "'),"
                        CategorieID_zu_löschen &= "unhex('" & MySqlHelper.EscapeString(ji.ToLower) & "'),"
                        CategorieID_zu_löschen &= "unhex('" & MySqlHelper.EscapeString(Product_Version_ID) & "')),"
                    End If
                Next
                If CategorieID_zu_löschen.EndsWith(",") Then
                    CategorieID_zu_löschen = Left(CategorieID_zu_löschen, CategorieID_zu_löschen.Length - 1)
                    MySQLExecuteSQLNonQuery(CategorieID_zu_löschen, False)
                End If
            End If
        Else
            'Translationstabelle muss aktualisiert werden
            Try
                ' On this path only the row for this product and language is updated; categories
                ' and link tables are never touched.
                MySQlRueckgabe = MySQL_UpdateOrInsert_Hash(MySQLUorI_ENUM.UPDATE, "product_translation", hash_Updatevalues, "where product_translation.product_id=unhex('" & MySqlHelper.EscapeString(SWProductID.ToLower) & "') and product_translation.language_id=unhex('" & MySqlHelper.EscapeString(ShopSpracheID.ToLower) & "');")
            Catch ex As Exception
                Protokoll.WriteErrorEntry("Fehler 1212 beim MySQL_UpdateOrInsert_Hash" & ex.Message)
            End Try
        End If

Rueckgabe_pruefen:
        ' A zero from MySQL_UpdateOrInsert_Hash counts as failure. So does an exception, because
        ' it leaves MySQlRueckgabe at its initial 0.
        If MySQlRueckgabe = 0 Then
            strMeldung = "Bei Versuch ein Produkt zu aktualisieren gab es einen Fehler --> Protokoll beachten"
            GoTo Fehler
        End If
exit_Sub:
        Protokoll.WriteEntry("Routine: Shopware6_Product_Update_MySQL wird verlassen. Zeit hier: " & stpProduct_Update.ElapsedMilliseconds.ToString & " ms", 10)
        Return ""
Fehler:
        Protokoll.WriteEntry("Routine: Shopware6_Product_Update_MySQL wird mit einem Fehler verlassen. Zeit hier: " & stpProduct_Update.ElapsedMilliseconds.ToString & " ms", 10)
        Protokoll.WriteErrorEntry("Shopware6_Product_Update:" & strMeldung)
        Return "!"
    End Function

    ''' <summary>
    ''' Löscht einen Artikel
    ''' </summary>
    ''' <param name="SWProductID"></param>
    ''' <returns></returns>
    Public Function Shopware6_Product_Delete(ByVal SWProductID As String) As String
        ' Deletes a product with DELETE /product/{id}, with the id lower-cased. Only
        ' ChilkatRest_CheckLastErrors triggers a retry here; auth text in the body does not. A
        ' failed exchange is an error. A non-empty body is also an error unless it reports that
        ' the product was not found.
        Dim Shopware6Resp As String
        Dim strMeldung As String
        Dim Repeat_Access As Integer
        Dim Counter As Integer
        Dim Shop1 As String = FBHashGetProgrammParameter("SHOPADRESSE", FBProgramParameterType.STRING).ToString
        Dim Shop1_clean As String = ExtractAbsolutePathfromURL(Shop1)
        Dim Url As String
        Repeat_Access = 0
        Do
            If Shopware6_APIGetAccessToken(Repeat_Access) = False Then
                strMeldung = "(Shopware6_Product_Delete): Ein Fehler ist aufgetreten beim Versuch einen API Zugriffstoken zu bekommen."
                GoTo Fehler
            End If
            Url = Shop1_clean & "/api" & SWApiVersion & "/product/" & SWProductID.ToLower
            Protokoll.WriteEntry("Shopware6_Product_Delete: " & Url, 10)
            Counter = 0
            SyncLock REST_EXECUTE_Lock
                While REST_EXECUTE And Counter < 500
                    Thread.Sleep(Counter)
                    Counter += 1
                End While
                REST_EXECUTE = True
            End SyncLock
            ChilkatRest.AddHeader("Content-Type", "application/json")
            ChilkatRest.AddHeader("Accept", "application/vnd.api+json")
            ChilkatRest.RemoveHeader("sw-language-id")
            ' FullRequestNoBody returns the response body as a string, and LastMethodSuccess
            ' reports whether the exchange itself worked.
            Shopware6Resp = ChilkatRest.FullRequestNoBody("DELETE", Url)
            REST_EXECUTE = False
            If ChilkatRest_CheckLastErrors(ChilkatRest.LastErrorText, Repeat_Access) = True Then
                Repeat_Access += 1
                If Repeat_Access < 3 Then
                    Continue Do
                Else
                    Exit Do
                End If
            Else
                Exit Do
            End If
        Loop
        If Not ChilkatRest.LastMethodSuccess Then
            strMeldung = "Fehler beim Löschen eines Artikels (keine Antwort): " & vbNewLine
            strMeldung += "Request: (DELETE) " & Shop1_clean & "/api" & SWApiVersion & "/product/" & SWProductID.ToLower & vbNewLine
            strMeldung += ChilkatRest.LastErrorText
            GoTo Fehler
        End If
        If Shopware6Resp <> "" Then
            If Shopware6Resp.ToLower.Contains("not found") Or Shopware6Resp.ToUpper.Contains("RESOURCE_NOT_FOUND") Then
                'Na, dann ist er ja schon gelöscht!
            Else
                strMeldung = "Fehler beim Löschen eines Artikels (RESPONSE erhalten): " & vbNewLine
                strMeldung += "Request: (DELETE) " & Shop1_clean & "/api" & SWApiVersion & "/product/" & SWProductID.ToLower & vbNewLine
                strMeldung += "Response: " & Shopware6Resp.ToString & vbNewLine
                strMeldung += ChilkatRest.LastErrorText
                GoTo Fehler
            End If
        End If
        Return ""
Fehler:
        Protokoll.WriteErrorEntry("Shopware6_product_Delete:" & strMeldung)
        Return "!"
    End Function

    ''' <summary>
    ''' Löscht eine Kategoriezuweisung zu einem Artikel
    ''' </summary>
    ''' <param name="SWProductID"></param>
    ''' <returns></returns>
    Public Function Shopware6_Product2Category_Delete(ByVal SWProductID As String, ByVal Alle_zu_löschendenKategorienList As List(Of String)) As String
        ' Removes each listed category from the product with DELETE
        ' /product/{id}/categories/{category}, one request per id in list order. An empty list
        ' sends nothing and returns "". A non-empty response or a failed exchange stops at that id
        ' and reports an error.
        Dim Shopware6Resp As String
        Dim strMeldung As String
        Dim Repeat_Access As Integer
        Dim CounterDelayExecute As Integer
        Dim Shop1 As String = FBHashGetProgrammParameter("SHOPADRESSE", FBProgramParameterType.STRING).ToString
        Dim Shop1_clean As String = ExtractAbsolutePathfromURL(Shop1)
        Dim Url As String
        Repeat_Access = 0
        Do
            If Shopware6_APIGetAccessToken(Repeat_Access) = False Then
                strMeldung = "(Shopware6_Product2Category_Delete): Ein Fehler ist aufgetreten beim Versuch einen API Zugriffstoken zu bekommen."
                GoTo Fehler
            End If
            For Each ji In Alle_zu_löschendenKategorienList
                Url = Shop1_clean & "/api" & SWApiVersion & "/product/" & SWProductID.ToLower & "/categories/" & ji.ToLower
                Protokoll.WriteEntry("Shopware6_Product2Category_Delete: " & Url, 10)
                CounterDelayExecute = 0
                SyncLock REST_EXECUTE_Lock
                    While REST_EXECUTE And CounterDelayExecute < 500
                        Thread.Sleep(CounterDelayExecute)
                        CounterDelayExecute += 1
                    End While
                    REST_EXECUTE = True
                End SyncLock
                ChilkatRest.AddHeader("Content-Type", "application/json")
                ChilkatRest.AddHeader("Accept", "application/vnd.api+json")
                ChilkatRest.RemoveHeader("sw-language-id")
                Shopware6Resp = ChilkatRest.FullRequestNoBody("DELETE", Url)

                REST_EXECUTE = False
                ' A retryable error jumps to Wie1, which ends this pass of the Do loop. The next
                ' pass fetches a token and starts again from the first id, so ids already handled
                ' are sent again. After the third failure the code goes on to the response check.
                If ChilkatRest_CheckLastErrors(ChilkatRest.LastErrorText, Repeat_Access) = True Then
                    Repeat_Access += 1
                    If Repeat_Access < 3 Then
                        GoTo Wie1
                    End If
                End If
                If Shopware6Resp <> "" OrElse Not ChilkatRest.LastMethodSuccess Then
                    strMeldung = "Fehler beim Löschen einer Kategoriezuordnung zu einem Artikel (RESPONSE erhalten): " & vbNewLine
                    strMeldung += "Request: (DELETE) " & Shop1_clean & "/api" & SWApiVersion & "/product/" & SWProductID.ToLower & "/categories/" & ji.ToLower & vbNewLine
                    strMeldung += "Response: " & Shopware6Resp & vbNewLine
                    strMeldung += ChilkatRest.LastErrorText
                    GoTo Fehler
                End If
            Next
            Exit Do
Wie1:
        Loop
        Return ""
Fehler:
        Protokoll.WriteErrorEntry("Shopware6_Product2Category_Delete:" & strMeldung)
        Return "!"
    End Function
    ''' <summary>
    ''' Löscht eine Visibility zu einem Artikel
    ''' GET_Erkennungsmerkmal1 ist die SalesChannelID - muss gelesen werden
    ''' </summary>
    ''' <param name="SWProductID"></param>
    ''' <returns></returns>
    Public Function Shopware6_Product2Visibility_Delete(ByVal SWProductID As String, ByVal Alle_zu_löschendenVisibilities As List(Of String)) As String
        ' Removes the product's visibility for each listed sales channel. Entries without a hyphen
        ' are skipped. In the others, the text from character 4 onward, lower-cased, is used as
        ' the sales channel id.
        Dim Shopware6Resp As String
        Dim strMeldung As String
        Dim Repeat_Access As Integer
        Dim CounterDelayExecute As Integer
        Dim Shop1 As String = FBHashGetProgrammParameter("SHOPADRESSE", FBProgramParameterType.STRING).ToString
        Dim Shop1_clean As String = ExtractAbsolutePathfromURL(Shop1)
        Dim Url As String
        Dim GET_Erkennungsmerkmal1 As String
        Dim GET_Erkennungsmerkmal2 As String
        Dim Visibility_ID As String
        Repeat_Access = 0
        Do
            If Shopware6_APIGetAccessToken(Repeat_Access) = False Then
                strMeldung = "(Shopware6_Product2Visibility_Delete): Ein Fehler ist aufgetreten beim Versuch einen API Zugriffstoken zu bekommen."
                GoTo Fehler
            End If
            For Each ji In Alle_zu_löschendenVisibilities
                If ji.Contains("-") Then
                    GET_Erkennungsmerkmal1 = Left(ji, 2)
                    GET_Erkennungsmerkmal2 = Mid(ji, 4).ToLower
                    ' The visibility row id is looked up in product_visibility. Only a
                    ' 32-character result leads to a DELETE
                    ' /product/{id}/visibilities/{visibilityId}; a channel with no row is skipped
                    ' without a message.
                    Visibility_ID = MySQLGetStringVALUE(" select hex(id) as id from product_visibility where product_visibility.product_id=unhex('" & MySqlHelper.EscapeString(SWProductID) & "') and product_visibility.sales_channel_id=unhex('" & MySqlHelper.EscapeString(GET_Erkennungsmerkmal2) & "');").ToLower
                    If Visibility_ID.Length = 32 Then
                        Url = Shop1_clean & "/api" & SWApiVersion & "/product/" & SWProductID.ToLower & "/visibilities/" & Visibility_ID.ToLower
                        Protokoll.WriteEntry("Shopware6_Product2Visibility_Delete: " & Url, 10)
                        CounterDelayExecute = 0
                        SyncLock REST_EXECUTE_Lock
                            While REST_EXECUTE And CounterDelayExecute < 500
                                Thread.Sleep(CounterDelayExecute)
                                CounterDelayExecute += 1
                            End While
                            REST_EXECUTE = True
                        End SyncLock
                        ChilkatRest.AddHeader("Content-Type", "application/json")
                        ChilkatRest.AddHeader("Accept", "application/vnd.api+json")
                        ChilkatRest.RemoveHeader("sw-language-id")
                        Shopware6Resp = ChilkatRest.FullRequestNoBody("DELETE", Url)

                        REST_EXECUTE = False
                        ' Retries work as in Shopware6_Product2Category_Delete: a new pass
                        ' restarts the whole list.
                        If ChilkatRest_CheckLastErrors(ChilkatRest.LastErrorText, Repeat_Access) = True Then
                            Repeat_Access += 1
                            If Repeat_Access < 3 Then
                                GoTo Wie1
                            End If
                        End If
                        If Shopware6Resp <> "" OrElse Not ChilkatRest.LastMethodSuccess Then
                            strMeldung = "Fehler beim Löschen eines SalesChannels zu einem Artikel (RESPONSE erhalten): " & vbNewLine
                            strMeldung += "Request: (DELETE) " & Shop1_clean & "/api" & SWApiVersion & "/product/" & SWProductID.ToLower & "/visibilities/" & Visibility_ID.ToLower & vbNewLine
                            strMeldung += "Response: " & Shopware6Resp & vbNewLine
                            strMeldung += ChilkatRest.LastErrorText
                            GoTo Fehler
                        End If
                    End If
                End If
            Next
            Exit Do
Wie1:
        Loop

        Return ""
Fehler:
        Protokoll.WriteErrorEntry("Shopware6_Product2Visibility_Delete:" & strMeldung)
        Return "!"
    End Function
    ''' <summary>
    ''' Aktualisiert die Produktwerte
    ''' WICHTIG: 
    ''' die Funktion wird u.a. im Rahmen der Übergabe aus den Shopware-Verkäufen
    ''' verwendet!
    ''' </summary>
    ''' <param name="Feldliste"></param>
    ''' <returns></returns>
    Public Function Shopware6_Media2Product_Update(ByVal SWProductID As String, ByVal ShopSpracheID As String, ByVal Feldliste As SortedDictionary(Of String, Object), ByVal Bildnummer As Integer, ByVal Position As Integer) As String
        ' Attaches one media item to a product at a given position with a PATCH on the product. It
        ' then writes back the product's earlier updated_at and deletes any other media sitting at
        ' that position in product_media. Position 1 also makes the new entry the product cover.
        Dim Json1 As New Chilkat.JsonObject
        Dim success As Boolean
        Dim resp As New Chilkat.StringBuilder
        Dim resp_RequestBody As New Chilkat.StringBuilder
        Dim strMeldung As String
        Dim Repeat_Access As Integer = 0
        Dim Shop1 As String = FBHashGetProgrammParameter("SHOPADRESSE", FBProgramParameterType.STRING).ToString
        Dim Shop1_clean As String = ExtractAbsolutePathfromURL(Shop1)
        Dim Url As String
        Dim Counter2 As Integer
        Dim Url_RecoverString As String
        Dim Url_transform3digit_plus100 As Integer
        Dim cCollectUrl_transform3digit_plus100 As String
        Dim MediaID As String
        'Das Produkt hier verändert nicht die Lagerbestände - durch das Anlegen und Verändern von Medienlinks
        'am Produkt, verändern wir AUCH den updated_at - dort speichern wir das Datum, mit dem AKTUELLEN Eintrag!
        Dim updated_at As Date = MySQLGetDateVALUE("Select date_format(updated_at,'%d.%m.%Y %H:%i:%S') from product where product.id=unhex('" & MySqlHelper.EscapeString(SWProductID) & "');")
        Do
            If Shopware6_APIGetAccessToken(Repeat_Access) = False Then
                strMeldung = "(Media2Product_Update) Ein Fehler ist aufgetreten beim Versuch einen API Zugriffstoken zu bekommen."
                GoTo Fehler
            End If
            ' Feldliste must contain mediaId; the Item lookup throws if it is missing. The
            ' product_media id is the media id with 100 added to the three digits at characters
            ' 20–22, the rest left as is, so …045… becomes …145…. CInt throws if those characters
            ' are not numeric. The same media id therefore always yields the same product_media
            ' id.
            Url_RecoverString = Feldliste.Item("mediaId").ToString
            cCollectUrl_transform3digit_plus100 = Left(Url_RecoverString, 19)
            Url_transform3digit_plus100 = CInt(Mid(Url_RecoverString, 20, 3))
            Url_transform3digit_plus100 = Url_transform3digit_plus100 + 100
            cCollectUrl_transform3digit_plus100 = cCollectUrl_transform3digit_plus100 & Format(Url_transform3digit_plus100, "000") & Mid(Url_RecoverString, 23)
            MediaID = Feldliste.Item("mediaId").ToString
            ' Position is 1-based here and stored 0-based, so position 1 is stored as 0 and
            ' position 3 as 2. Values of 0 or below are treated as 1. Only position 1 sets
            ' coverId.
            If Position <= 0 Then Position = 1
            If Position = 1 Then
                Json1.UpdateString("coverId", cCollectUrl_transform3digit_plus100)
                Json1.UpdateString("media[0].mediaId", MediaID)
                Json1.UpdateNumber("media[0].position", "0")
                Json1.UpdateString("media[0].id", cCollectUrl_transform3digit_plus100)
            Else
                Json1.UpdateString("media[0].mediaId", MediaID)
                Json1.UpdateNumber("media[0].position", (Position - 1).ToString)
                Json1.UpdateString("media[0].id", cCollectUrl_transform3digit_plus100)
            End If
            resp_RequestBody.Clear()
            Json1.EmitSb(resp_RequestBody)
            Url = Shop1_clean & "/api" & SWApiVersion & "/product/" & SWProductID
            Protokoll.WriteEntry("Shopware6_Media2Product_Update: " & Url & vbNewLine & resp_RequestBody.ToString, 10)
            Counter2 = 0
            SyncLock REST_EXECUTE_Lock
                While REST_EXECUTE And Counter2 < 500
                    Thread.Sleep(Counter2)
                    Counter2 += 1
                End While
                REST_EXECUTE = True
            End SyncLock
            ChilkatRest.AddHeader("Content-Type", "application/json")
            ChilkatRest.AddHeader("accept", "application/vnd.api+json")
            ' Unlike the stock updater, this call sends the language header, lower-cased, on the
            ' shared client.
            ChilkatRest.AddHeader("sw-language-id", ShopSpracheID.ToLower)
            success = ChilkatRest.FullRequestSb("PATCH", Url, resp_RequestBody, resp)
            REST_EXECUTE = False
            If resp.ToString.ToLower.Contains("access token is invalid") Or resp.ToString.ToLower.Contains("authorization required") Then
                Repeat_Access += 1
                If Repeat_Access < 3 Then
                    Continue Do
                End If
            End If
            If ChilkatRest_CheckLastErrors(ChilkatRest.LastErrorText, Repeat_Access) Then
                Repeat_Access += 1
                If Repeat_Access < 3 Then
                    Continue Do
                Else
                    Exit Do
                End If
            Else
                Exit Do
            End If
        Loop
        ' On an internal server error, MySQL is checked for the product. If no row is found, the
        ' log gets a message naming the missing product instead of the generic one.
        If resp.ToString.ToUpper.Contains("INTERNAL SERVER ERROR") Then
            Url_RecoverString = MySQLGetStringVALUE("Select hex(id) from product where product.id=unhex('" & MySqlHelper.EscapeString(SWProductID) & "');")
            If Url_RecoverString = "" Then
                strMeldung = "Ein Medium sollte zu einem Artikel mit der ID: " & SWProductID & " zugewiesen werden - dieser Artikel ist aber überhaupt nicht im Shop!" & vbNewLine
                strMeldung += "Response: " & resp.ToString & vbNewLine
                strMeldung += "Patch: " & Shop1_clean & "/api" & SWApiVersion & "/product/" & SWProductID & vbNewLine
                GoTo Fehler
            End If
        End If
        If success <> True Then
            strMeldung = "Fehler beim Aktualisieren eine Media <-> Produktzuordnung (APISUCCESS): " & vbNewLine
            strMeldung += "Request: " & resp_RequestBody.ToString & vbNewLine
            strMeldung += "Response: " & resp.ToString & vbNewLine
            strMeldung += "Patch: " & Shop1_clean & "/api" & SWApiVersion & "/product/" & SWProductID & vbNewLine
            strMeldung += ChilkatRest.LastErrorText
            GoTo Fehler
        Else
            If resp.ToString.Trim <> "" Then
                strMeldung = "Fehler beim Aktualisieren eine Media <-> Produktzuordnung (RESPONSE erhalten): " & vbNewLine
                strMeldung += "Request: " & resp_RequestBody.ToString & vbNewLine
                strMeldung += Shopware6_API_CheckResponseBody(resp.ToString)
                strMeldung += "Response: " & resp.ToString & vbNewLine
                strMeldung += "Patch: " & Shop1_clean & "/api" & SWApiVersion & "/product/" & SWProductID & vbNewLine
                strMeldung += ChilkatRest.LastErrorText
                GoTo Fehler
            End If
        End If
        ' The old updated_at is written back only for dates after the year 1920, both here and on
        ' the error path. The media change therefore leaves the product's timestamp as it was
        ' before the call.
        If Year(updated_at) > 1920 Then
            'denn jetzt ist das Update schon erfolgt:
            MySQLExecuteSQLNonQuery("update product set updated_at='" & updated_at.ToString("yyyy-MM-dd HH:mm:ss") & "' where product.id=unhex('" & MySqlHelper.EscapeString(SWProductID) & "');", False)
        End If
        ' Other media at the same 0-based position are deleted, so this position keeps only the
        ' new item. This step runs only after a successful PATCH.
        MySQLExecuteSQLNonQuery("Delete from product_media where product_id = unhex('" & MySqlHelper.EscapeString(SWProductID) & "') and position = " & (Position - 1).ToString & " and media_id<>unhex('" & MySqlHelper.EscapeString(MediaID) & "');", False)
        Return ""
Fehler:
        If Year(updated_at) > 1920 Then
            'denn jetzt ist das Update schon erfolgt:
            MySQLExecuteSQLNonQuery("update product set updated_at='" & updated_at.ToString("yyyy-MM-dd HH:mm:ss") & "' where product.id=unhex('" & MySqlHelper.EscapeString(SWProductID) & "');", False)
        End If
        Protokoll.WriteErrorEntry("Shopware6_Media2Product_Update:" & strMeldung)
        Return "!"
    End Function
    ''' <summary>
    ''' Liefert den Datensatz mit den CustomFields eines Produktes zurück
    ''' </summary>
    ''' <param name="ProductID"></param>
    ''' <param name="ShopspracheID"></param>
    ''' <returns></returns>
    Public Function Shopware6_Product_GetCustomFields(ByVal ProductID As String, ByVal ShopspracheID As String) As Chilkat.JsonObject
        ' Reads one product by id through POST /search/product, with the customFieldSets
        ' association, in the language of ShopspracheID. It returns the whole parsed search
        ' response, not just the custom fields, or Nothing after logging. Unlike the write calls,
        ' an empty body is the error case here.
        Dim Json As New Chilkat.JsonObject
        Dim JSonWork As New Chilkat.JsonObject
        Dim success As Boolean
        Dim resp As New Chilkat.StringBuilder
        Dim resp_RequestBody As New Chilkat.StringBuilder
        Dim strMeldung As String
        Dim Repeat_Access As Integer = 0
        Dim Counter As Integer
        Dim Shop1 As String = FBHashGetProgrammParameter("SHOPADRESSE", FBProgramParameterType.STRING).ToString
        Dim Shop1_clean As String = ExtractAbsolutePathfromURL(Shop1)
        Dim Url As String
        Do
            If Shopware6_APIGetAccessToken(Repeat_Access) = False Then
                strMeldung = "(Shopware6_Product_GetCustomFields) Ein Fehler ist aufgetreten beim Versuch einen API Zugriffstoken zu bekommen."
                GoTo Fehler
            End If
            'OK - rufen wir die Routine für Chilkat auf: REST-Zugriff
            Json.Clear()
            ' The criteria ask for page 1 with up to 25 hits; with a single id in ids, at most
            ' that one product can match.
            Json.UpdateString("ids", ProductID.ToLower)
            Json.UpdateInt("page", 1)
            Json.UpdateInt("limit", 25)
            Json.UpdateInt("associations.customFieldSets.total-count-mode", 1)
            Json.UpdateInt("total-count-mode", 1)
            resp_RequestBody.Clear()
            If Json.EmitSb(resp_RequestBody) = False Then
                Protokoll.WriteErrorEntry("Fehler beim Erzeugen des JSON Strings für Product_GetCustomFields: " & ChilkatRest.LastErrorText)
            End If
            Url = Shop1_clean & "/api" & SWApiVersion & "/search/product"
            Protokoll.WriteEntry("Shopware6_Product_GetCustomFields: " & Url & vbNewLine & resp_RequestBody.ToString, 10)
            Counter = 0
            SyncLock REST_EXECUTE_Lock
                While REST_EXECUTE And Counter < 500
                    Thread.Sleep(Counter)
                    Counter += 1
                End While
                REST_EXECUTE = True
            End SyncLock
            ChilkatRest.AddHeader("Content-Type", "application/json")
            ChilkatRest.AddHeader("accept", "application/vnd.api+json")
            ChilkatRest.AddHeader("sw-language-id", ShopspracheID.ToLower)
            success = ChilkatRest.FullRequestSb("POST", Url, resp_RequestBody, resp)
            REST_EXECUTE = False
            If resp.ToString.ToLower.Contains("access token is invalid") Or resp.ToString.ToLower.Contains("authorization required") Then
                Repeat_Access += 1
                If Repeat_Access < 3 Then
                    Continue Do
                End If
            End If
            If ChilkatRest_CheckLastErrors(ChilkatRest.LastErrorText, Repeat_Access) Then
                Repeat_Access += 1
                If Repeat_Access < 3 Then
                    Continue Do
                Else
                    Exit Do
                End If
            Else
                Exit Do
            End If
        Loop
        If success <> True Then
            strMeldung = "Fehler beim Auslesen eines Artikels (APISUCCESS): " & vbNewLine
            strMeldung += "Request: " & resp_RequestBody.ToString & vbNewLine
            strMeldung += "Response: " & resp.ToString & vbNewLine
            strMeldung += "Post: " & Shop1_clean & "/api" & SWApiVersion & "/search/product" & vbNewLine
            strMeldung += ChilkatRest.LastErrorText
            GoTo Fehler
        Else
            ' A successful exchange with an empty body is logged as an error, and the method
            ' returns Nothing.
            If resp.ToString.Trim = "" Then
                strMeldung = "Fehler beim Anlegen eines Artikels (RESPONSE ist leer): " & vbNewLine
                strMeldung += "Request: " & resp_RequestBody.ToString & vbNewLine
                strMeldung += "Post: " & Shop1_clean & "/api" & SWApiVersion & "/search/product" & vbNewLine
                strMeldung += ChilkatRest.LastErrorText
                GoTo Fehler
            Else
                JSonWork.Load(resp.ToString)
                Return JSonWork
            End If
        End If
Fehler:
        Protokoll.WriteErrorEntry("Shopware6_Product_GetCustomFields:" & strMeldung)
        Return Nothing
    End Function
    Public Function Shopware6_Product_UpdateStockDeliverytime(ByVal ProductStockDeliveryTimeID As ProductID_Stock_DeliverytimeID_Struct) As String
        ' Sets stock and/or delivery time of one product with a PATCH. Before any request it
        ' checks three things. It returns "" when there is nothing to do, and returns "" after
        ' logging when MySQL has no such product. It also drops a delivery-time id that
        ' Shopware6_Product_GetDeliveryTimes does not find. The structure is passed ByVal, so
        ' clearing DeliveryTimeID changes only this call's copy.
        Dim Json1 As New Chilkat.JsonObject
        Dim success As Boolean
        Dim resp As New Chilkat.StringBuilder
        Dim resp_RequestBody As New Chilkat.StringBuilder
        Dim strMeldung As String
        Dim Repeat_Access As Integer = 0
        Dim Counter As Integer
        Dim Shop1 As String
        Dim Shop1_clean As String
        Dim Url As String
        If ProductStockDeliveryTimeID.ProductID = "" Then
            GoTo exit_Sub
        ElseIf ProductStockDeliveryTimeID.Stock = -99999999 And ProductStockDeliveryTimeID.DeliveryTimeID = "" Then
            GoTo exit_Sub
        End If
        Shop1 = FBHashGetProgrammParameter("SHOPADRESSE", FBProgramParameterType.STRING).ToString
        Shop1_clean = ExtractAbsolutePathfromURL(Shop1)
        ' Existence is tested by reading the hex id back from product and comparing both ids
        ' lower-cased; no matching row means the product is missing.
        If MySQLGetStringVALUE("Select hex(id) from product where product.id=unhex('" & MySqlHelper.EscapeString(ProductStockDeliveryTimeID.ProductID) & "');").ToLower <> ProductStockDeliveryTimeID.ProductID.ToLower Then
            Protokoll.WriteEntryProcedure("Der Artikel: " & ProductStockDeliveryTimeID.BPArtNR & " ist nicht im Shop - zu diesem kann weder der Lagerbestand noch die Lieferzeit aktualisiert werden.", 999)
            GoTo exit_Sub
        End If
        ' An unknown delivery-time id is logged and cleared, and the stock part of the update
        ' still goes ahead.
        If Shopware6_Product_GetDeliveryTimes(ProductStockDeliveryTimeID.DeliveryTimeID).ToLower <> ProductStockDeliveryTimeID.DeliveryTimeID.ToLower Then
            Protokoll.WriteErrorEntry("Die beim Artikel: " & ProductStockDeliveryTimeID.BPArtNR & " gewünschte DeliveryTimeID ist im Shop nicht bekannt. Prüfen Sie die Formel. Die Lieferzeitangabe wird hier nicht gesetzt.")
            ProductStockDeliveryTimeID.DeliveryTimeID = ""
        End If
        Do
            If Shopware6_APIGetAccessToken(Repeat_Access) = False Then
                strMeldung = "(Shopware6_Product_UpdateStockDeliverytime) Ein Fehler ist aufgetreten beim Versuch einen API Zugriffstoken zu bekommen."
                GoTo Fehler
            End If
            Json1.Clear()
            ' Only the parts that are set go into the body; for example, Stock 12 with an empty
            ' delivery-time id gives {"stock":12}.
            If ProductStockDeliveryTimeID.Stock <> -99999999 Then
                Json1.UpdateInt("stock", ProductStockDeliveryTimeID.Stock)
            End If
            If ProductStockDeliveryTimeID.DeliveryTimeID <> "" Then
                Json1.UpdateString("deliveryTimeId", ProductStockDeliveryTimeID.DeliveryTimeID)
            End If
            resp_RequestBody.Clear()
            Json1.EmitSb(resp_RequestBody)
            Url = Shop1_clean & "/api" & SWApiVersion & "/product/" & ProductStockDeliveryTimeID.ProductID
            Protokoll.WriteEntry("Shopware6_Product_UpdateStockDeliverytime: " & Url & vbNewLine & resp_RequestBody.ToString, 10)
            Counter = 0
            SyncLock REST_EXECUTE_Lock
                While REST_EXECUTE And Counter < 500
                    Thread.Sleep(Counter)
                    Counter += 1
                End While
                REST_EXECUTE = True
            End SyncLock
            ' sw-language-id is neither set nor removed here, so a value left on the shared client
            ' by an earlier call is sent along.
            ChilkatRest.AddHeader("Content-Type", "application/json")
            ChilkatRest.AddHeader("accept", "application/vnd.api+json")

            success = ChilkatRest.FullRequestSb("PATCH", Url, resp_RequestBody, resp)
            REST_EXECUTE = False
            If resp.ToString.ToLower.Contains("access token is invalid") Or resp.ToString.ToLower.Contains("authorization required") Then
                Repeat_Access += 1
                If Repeat_Access < 3 Then
                    Continue Do
                End If
            End If
            If ChilkatRest_CheckLastErrors(ChilkatRest.LastErrorText, Repeat_Access) Then
                Repeat_Access += 1
                If Repeat_Access < 3 Then
                    Continue Do
                Else
                    Exit Do
                End If
            Else
                Exit Do
            End If
        Loop
        If success <> True Then
            strMeldung = "Fehler beim Aktualisieren eines Artikels (Stock + DeliveryTimeID) (APISUCCESS): " & vbNewLine
            strMeldung += "Request: " & resp_RequestBody.ToString & vbNewLine
            strMeldung += "Response: " & resp.ToString & vbNewLine
            strMeldung += "Patch: " & Shop1_clean & "/api" & SWApiVersion & "/product/" & ProductStockDeliveryTimeID.ProductID & vbNewLine
            strMeldung += ChilkatRest.LastErrorText
            GoTo Fehler
        Else
            If resp.ToString.Trim <> "" Then
                strMeldung = "Fehler beim Aktualisieren eines Artikels (Stock + DeliveryTimeID)  (RESPONSE erhalten): " & vbNewLine
                strMeldung += "Request: " & resp_RequestBody.ToString & vbNewLine
                strMeldung += Shopware6_API_CheckResponseBody(resp.ToString)
                strMeldung += "Response: " & resp.ToString & vbNewLine
                strMeldung += "Patch: " & Shop1_clean & "/api" & SWApiVersion & "/product/" & ProductStockDeliveryTimeID.ProductID & vbNewLine
                If resp.ToString.ToLower.Contains("this value should not be blank") Then
                    strMeldung += "Es wird ein Wert erwartet, der hier nicht zugewiesen ist. Schauen Sie in der Zeile höher (Response) nach dem Wort: 'pointer' - der zeigt das Feld auf, das keinen Wert hat, der aber einen haben sollte."
                End If
                strMeldung += ChilkatRest.LastErrorText
                GoTo Fehler
            End If
        End If
exit_Sub:
        Return ""
Fehler:
        Protokoll.WriteErrorEntry("Shopware6_Product_UpdateStockDeliverytime:" & strMeldung)
        Return "!"
    End Function

    ''' <summary>
    ''' Applies the same early exits and checks as Shopware6_Product_UpdateStockDeliverytime, then
    ''' writes a single UPDATE on product directly. For example, Stock 5 with a known delivery-time
    ''' id gives update product set
    ''' delivery_time_id=unhex('…'),deliveryTime=unhex('…'),stock=5,available_stock=5,available=1
    ''' where product.id=unhex('…').
    ''' </summary>
    Public Function Shopware6_Product_UpdateStockDeliverytime_MySQL(ByVal ProductStockDeliveryTimeID As ProductID_Stock_DeliverytimeID_Struct) As String
        Dim strMeldung As String
        Dim ProductID_JetztImShop As String
        Dim SQlCmd As String
        If ProductStockDeliveryTimeID.ProductID = "" Then
            GoTo exit_Sub
        ElseIf ProductStockDeliveryTimeID.Stock = -99999999 And ProductStockDeliveryTimeID.DeliveryTimeID = "" Then
            GoTo exit_Sub
        End If

        ProductID_JetztImShop = MySQLGetStringVALUE("Select hex(id) from product where product.id=unhex('" & MySqlHelper.EscapeString(ProductStockDeliveryTimeID.ProductID) & "');")
        If ProductID_JetztImShop.ToLower <> ProductStockDeliveryTimeID.ProductID.ToLower Then
            Protokoll.WriteEntryProcedure("Shopware6_Product_UpdateStockDeliverytime_MySQL: Der Artikel: " & ProductStockDeliveryTimeID.BPArtNR & " ist nicht im Shop - zu diesem kann weder der Lagerbestand noch die Lieferzeit aktualisiert werden.", 999)
            GoTo exit_Sub
        End If
        If Shopware6_Product_GetDeliveryTimes(ProductStockDeliveryTimeID.DeliveryTimeID).ToLower <> ProductStockDeliveryTimeID.DeliveryTimeID.ToLower Then
            Protokoll.WriteErrorEntry("Die beim Artikel: " & ProductStockDeliveryTimeID.BPArtNR & " gewünschte DeliveryTimeID ist im Shop nicht bekannt. Prüfen Sie die Formel. Die Lieferzeitangabe wird hier nicht gesetzt.")
            ProductStockDeliveryTimeID.DeliveryTimeID = ""
        End If
        ' The delivery time fills both delivery_time_id and deliveryTime with the same binary id,
        ' matching what Shopware6_Product_Update_MySQL does.
        SQlCmd = "update product set "
        If ProductStockDeliveryTimeID.DeliveryTimeID <> "" Then
            SQlCmd &= "delivery_time_id=unhex('" & MySqlHelper.EscapeString(ProductStockDeliveryTimeID.DeliveryTimeID) & "'),"
            SQlCmd &= "deliveryTime=unhex('" & MySqlHelper.EscapeString(ProductStockDeliveryTimeID.DeliveryTimeID) & "'),"
        End If
        ' stock and available_stock get the same value. At zero stock, closeout products become
        ' unavailable and all others stay available; positive stock makes every product available.
        If ProductStockDeliveryTimeID.Stock <> -99999999 Then
            SQlCmd &= "stock=" & ProductStockDeliveryTimeID.Stock.ToString & ","
            SQlCmd &= "available_stock=" & ProductStockDeliveryTimeID.Stock.ToString & ","
            If ProductStockDeliveryTimeID.Stock = 0 Then
                SQlCmd &= "available = CASE"
                SQlCmd &= " WHEN is_closeout=1 THEN 0"
                SQlCmd &= " ELSE 1"
                SQlCmd &= " END,"
            ElseIf ProductStockDeliveryTimeID.Stock > 0 Then
                SQlCmd &= "available=1,"
            End If
        End If
        ' The trailing comma shows that something was added. If neither delivery time nor stock
        ' remains, no statement runs and "" is returned. A negative stock other than the -99999999
        ' marker writes stock but leaves available unchanged.
        If SQlCmd.EndsWith(",") Then
            SQlCmd = Left(SQlCmd, SQlCmd.Length - 1)
            SQlCmd &= " where product.id=unhex('" & MySqlHelper.EscapeString(ProductID_JetztImShop.ToLower) & "');"
            If MySQLExecuteSQLNonQuery(SQlCmd, False) = False Then
                strMeldung = "Beim Versuch den MySQLBefehl: " & SQlCmd & " abzuschicken gab es einen Fehler --> Protokoll"
                GoTo Fehler
            End If
        End If

exit_Sub:
        Return ""
Fehler:
        Protokoll.WriteErrorEntry("Shopware6_Product_UpdateStockDeliverytime_MySQL:" & strMeldung)
        Return "!"
    End Function
    ''' <summary>
    ''' On a cache hit, the lower-cased lookup returns the given id unchanged. Otherwise it returns
    ''' the hex id found in delivery_time, which MySQL's hex() gives in upper case; that is why
    ''' callers compare lower-cased.
    ''' </summary>
    Public Function Shopware6_Product_GetDeliveryTimes(ByVal DeliveryTimeID As String) As String
        Dim DeliveryTimeTest As String
        If GetDeliveryTimes_Hash.Contains(DeliveryTimeID.ToLower) Then
            Return DeliveryTimeID
        End If
        ' A result that is blank after trimming is returned but not cached, so the next call with
        ' the same id queries again.
        DeliveryTimeTest = MySQLGetStringVALUE("Select hex(id) from delivery_time where delivery_time.id=unhex('" & MySqlHelper.EscapeString(DeliveryTimeID) & "');")
        If DeliveryTimeTest.Trim <> "" Then
            GetDeliveryTimes_Hash.Add(DeliveryTimeTest.ToLower)
        End If
        Return DeliveryTimeTest
    End Function

End Module
