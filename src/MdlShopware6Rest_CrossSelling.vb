' Pushes a product's cross-selling data to a Shopware 6 shop: it creates or updates a
' cross-selling group, assigns a product to a group either through the REST API or by a direct
' MySQL insert, and deletes an assignment. The REST methods all follow the same sequence. They get
' an access token, build the request, wait on the shared REST_EXECUTE flag before using the shared
' ChilkatRest client, send the request, and retry until three attempts are counted. The PATCH
' methods read the product's updated_at before the call and write it back afterwards on both
' paths. Every public method returns "" on success, or logs an error text and returns "!".
Imports System.Runtime.CompilerServices
Imports System.Text
Imports Chilkat
Imports MySql.Data.MySqlClient
Imports ShopConnectFlex6.MdlShopware6Rest
Imports ShopConnectFlex6.MdlShopware6Rest_Product
Imports System.Reflection

Module MdlShopware6Rest_CrossSelling
    ''' <summary>
    ''' Escapes a value for use inside a single-quoted MySQL literal, and turns Nothing into an
    ''' empty string so the string concatenations never see a null.
    ''' </summary>
    Private Function SQLText(ByVal Wert As String) As String
        If Wert Is Nothing Then Return ""
        Return MySqlHelper.EscapeString(Wert)
    End Function

    ''' <summary>
    ''' Creates or updates one cross-selling group by PATCHing the product with a one-element
    ''' crossSellings array whose id is ArtikelZubehörGruppeID, sending it under the language given
    ''' in SpracheID.
    ''' </summary>
    Public Function Shopware6_CrossSellingGruppe_Update(ByVal SWProductID As String, ByVal Gruppenname As String, ByVal SpracheID As String, ByVal Gruppenposition As Integer, ByVal ArtikelZubehörGruppeID As String) As String
        Dim RetCode As String = ""


        Dim json As New Chilkat.JsonObject
        Dim sbResponseBody As New Chilkat.StringBuilder
        Dim sbsend As New Chilkat.StringBuilder

        Dim success As Boolean
        Dim Zugriffsversuch As Integer = 0
        Dim SWShopURL As String

        Dim wartezeit As Integer

        SWShopURL = mdlFBDatenbank.FBHashGetProgrammParameter("SHOPADRESSE", FBProgramParameterType.STRING).ToString
        SWShopURL = ExtractAbsolutePathfromURL(SWShopURL)

        Dim URI As String

        ' Saves the product's current updated_at as dd.mm.yyyy text before the PATCH; it is
        ' written back afterwards, but only if its year is after 1920.
        Dim OLDVersionTimestamp As DateTime = MySQLGetDateVALUE("Select date_format(updated_at,'%d.%m.%Y %H:%i:%S') from product where product.id=unhex('" & SQLText(SWProductID) & "');")

#Region "Kompletten Datensatz aufbereiten"
        ' Each pass fetches a token and resends the request; Zugriffsversuch counts retryable
        ' failures, and the loop stops once it reaches 3 or a pass ends without a retryable error.
        Do
            If Not Shopware6_APIGetAccessToken(Zugriffsversuch) Then
                RetCode = "(Shopware6_CrossSellingGruppe_Update): Ein Fehler ist aufgetreten beim Versuch einen API Zugriffstoken zu bekommen."
                GoTo Fehler
            End If

            json.UpdateString("crossSellings[0].name", Gruppenname)
            ' Only the main language sends position, sorting, type, active, limit and productId;
            ' any other language sends just the name and id under its own sw-language-id.
            If SpracheID = HauptspracheID Then
                json.UpdateInt("crossSellings[0].position", Gruppenposition)
                json.UpdateString("crossSellings[0].sortBy", "name")
                json.UpdateString("crossSellings[0].sortDirection", "ASC")
                json.UpdateString("crossSellings[0].type", "productList")
                json.UpdateBool("crossSellings[0].active", True)
                json.UpdateInt("crossSellings[0].limit", 24)
                json.UpdateString("crossSellings[0].productId", SWProductID)
            End If

            ' The group id is lowercased to match the lowercased product id in the URI.
            json.UpdateString("crossSellings[0].id", ArtikelZubehörGruppeID.ToLower)
            '   3. Send the HTTP PATCH
            sbsend.Clear()
            json.EmitSb(sbsend)
            URI = SWShopURL & "/api" & SWApiVersion & "/product/" & SWProductID.ToLower
            Protokoll.WriteEntry("Shopware6_CrossSellingGruppe_Update: " & URI & vbNewLine & sbsend.ToString, 10)
            ' Polls the flag while holding REST_EXECUTE_Lock, sleeping 0, 1, 2 … ms; after 500
            ' passes (0+1+…+499 = 124,750 ms, about two minutes) it takes the flag anyway.
            wartezeit = 0
            SyncLock REST_EXECUTE_Lock
                While (REST_EXECUTE And wartezeit < 500)
                    Threading.Thread.Sleep(wartezeit)
                    wartezeit += 1
                End While
                ' Claims the shared client; the flag is cleared right after FullRequestSb returns.
                REST_EXECUTE = True
            End SyncLock
            ChilkatRest.AddHeader("Content-Type", "application/json")
            ChilkatRest.AddHeader("Accept", "application/vnd.api+json")

            ' The header is removed before it is added so the language of an earlier call on the
            ' shared client is not sent along with this one.
            ChilkatRest.RemoveHeader("sw-language-id")
            ChilkatRest.AddHeader("sw-language-id", SpracheID)
            success = ChilkatRest.FullRequestSb("PATCH", URI, sbsend, sbResponseBody)
            REST_EXECUTE = False
            '   Was the HTTP PATCH successful?
            If sbResponseBody.ToString.ToLower.Contains("access token is invalid") Or sbResponseBody.ToString.ToLower.Contains("authorization required") Then
                Zugriffsversuch += 1
                If Zugriffsversuch < 3 Then
                    Continue Do
                End If
            End If
            ' A True result from ChilkatRest_CheckLastErrors means a retryable error; any other
            ' result ends the loop and keeps the current success and response.
            If ChilkatRest_CheckLastErrors(ChilkatRest.LastErrorText, Zugriffsversuch) Then
                Zugriffsversuch += 1
                If Zugriffsversuch >= 3 Then
                    Exit Do
                End If
            Else
                Exit Do
            End If
        Loop

        ' success False means FullRequestSb itself failed, so the request, response, URI and
        ' Chilkat error text all go into the log message.
        If Not success Then
            RetCode = "Fehler beim Aktualisieren / Hinzufügen einer Zubehörgruppe bei einem Artikel (APISUCCESS): " & vbNewLine
            RetCode = RetCode & "Request: " & sbsend.ToString & vbNewLine
            RetCode = RetCode & "Response: " & sbResponseBody.ToString & vbNewLine
            RetCode = RetCode & "Patch: " & URI & vbNewLine
            RetCode = RetCode & ChilkatRest.LastErrorText
            GoTo Fehler
        Else
            ' The request went through, but any non-empty response body is treated as an error
            ' here; only an empty body counts as success.
            If sbResponseBody.ToString.Trim <> "" Then
                RetCode = "Fehler beim Aktualisieren / Hinzufügen einer Zubehörgruppe bei einem Artikel (RESPONSE erhalten): " & vbNewLine
                RetCode = RetCode & "Request: " & sbsend.ToString & vbNewLine
                RetCode = RetCode & Shopware6_API_CheckResponseBody(sbResponseBody.ToString)
                RetCode = RetCode & "Response: " & sbResponseBody.ToString & vbNewLine
                RetCode = RetCode & "Patch: " & URI & vbNewLine
                RetCode = RetCode & ChilkatRest.LastErrorText
                GoTo Fehler
            ElseIf Year(OLDVersionTimestamp) > 1920 Then
                MySQLExecuteSQLNonQuery("update product set updated_at='" & OLDVersionTimestamp.ToString("yyyy-MM-dd HH:mm:ss") & "' where product.id=unhex('" & SQLText(SWProductID) & "');", False)

            End If
        End If

#End Region
        Return ""
Fehler:
        ' The timestamp is restored on the error path too. As in Shopware6_CrossSelling_Update,
        ' a value with a year of 1920 or earlier is not written.
        If Year(OLDVersionTimestamp) > 1920 Then
            MySQLExecuteSQLNonQuery("update product set updated_at='" & OLDVersionTimestamp.ToString("yyyy-MM-dd HH:mm:ss") & "' where product.id=unhex('" & SQLText(SWProductID) & "');", False)
        End If

        Protokoll.WriteErrorEntry("Shopware6_CrossSellingGruppe_Update:" & RetCode)
        Return "!"
    End Function

    ''' <summary>
    ''' Assigns product ZArtikelID to the existing group ZubehörGruppeID by PATCHing the owning
    ''' product with a nested assignedProducts entry that has a fresh id; the header is always the
    ''' main language.
    ''' </summary>
    Public Function Shopware6_CrossSelling_Update(ByVal SWProductID As String, ByVal ZubehörGruppeID As String, ByVal ZArtikelID As String, ByVal ZArtikelPosition As Integer) As String
        Dim RetCode As String = ""

        Dim json As New Chilkat.JsonObject
        Dim sbResponseBody As New Chilkat.StringBuilder
        Dim sbsend As New Chilkat.StringBuilder

        Dim success As Boolean
        Dim Zugriffsversuch As Integer = 0
        Dim ID As String
        Dim SWShopURL As String

        Dim wartezeit As Integer
        Dim SingleSQL As String = ""

        SWShopURL = mdlFBDatenbank.FBHashGetProgrammParameter("SHOPADRESSE", FBProgramParameterType.STRING).ToString
        SWShopURL = ExtractAbsolutePathfromURL(SWShopURL)

        Dim URI As String

        Dim OLDVersionTimestamp As DateTime = MySQLGetDateVALUE("Select date_format(updated_at,'%d.%m.%Y %H:%i:%S') from product where product.id=unhex('" & SQLText(SWProductID) & "');")

        Dim myStopwatch As Stopwatch = New Stopwatch()

        myStopwatch.Restart()

        Dim deepGuid As Guid

#Region "Kompletten Datensatz aufbereiten"
        Do
            If Not Shopware6_APIGetAccessToken(Zugriffsversuch) Then
                RetCode = "(Shopware6_CrossSelling_Update): Ein Fehler ist aufgetreten beim Versuch einen API Zugriffstoken zu bekommen."
                GoTo Fehler
            End If
            json.UpdateString("crossSellings[0].assignedProducts[0].crossSellingId", ZubehörGruppeID.ToLower)
            json.UpdateString("crossSellings[0].assignedProducts[0].productId", ZArtikelID.ToLower)
            ' Position 0 means none was given, so a random one from 1 to 1000 is chosen. For
            ' example, Rnd = 0.4567 gives Floor(456.7) + 1 = 457. Because the parameter is
            ' overwritten, later retries keep the same value.
            If ZArtikelPosition = 0 Then
                ZArtikelPosition = Math.Floor(1000 * Rnd()) + 1
            End If
            json.UpdateInt("crossSellings[0].assignedProducts[0].position", ZArtikelPosition)
            ' A new 32-character hex id with no hyphens is generated on every pass, so each retry
            ' sends a different assignment id.
            deepGuid = Guid.NewGuid
            ID = deepGuid.ToString
            ID = ID.Replace("-", "")
            json.UpdateString("crossSellings[0].assignedProducts[0].id", ID.ToLower)
            json.UpdateString("crossSellings[0].id", ZubehörGruppeID.ToLower)
            '   3. Send the HTTP PATCH
            sbsend.Clear()
            json.EmitSb(sbsend)
            URI = SWShopURL & "/api" & SWApiVersion & "/product/" & SWProductID.ToLower
            Protokoll.WriteEntry("Shopware6_CrossSelling_Update: " & URI & vbNewLine & sbsend.ToString, 10)
            wartezeit = 0
            SyncLock REST_EXECUTE_Lock
                While (REST_EXECUTE And wartezeit < 500)
                    Threading.Thread.Sleep(wartezeit)
                    wartezeit += 1
                End While
                REST_EXECUTE = True
            End SyncLock
            ChilkatRest.AddHeader("Content-Type", "application/json")
            ChilkatRest.AddHeader("Accept", "application/vnd.api+json")

            ChilkatRest.RemoveHeader("sw-language-id")
            ChilkatRest.AddHeader("sw-language-id", HauptspracheID)
            success = ChilkatRest.FullRequestSb("PATCH", URI, sbsend, sbResponseBody)
            REST_EXECUTE = False
            '   Was the HTTP PATCH successful?
            If sbResponseBody.ToString.ToLower.Contains("access token is invalid") Or sbResponseBody.ToString.ToLower.Contains("authorization required") Then
                Zugriffsversuch += 1
                If Zugriffsversuch < 3 Then
                    Continue Do
                End If
            End If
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
            RetCode = "Fehler beim Hinzufügen eines Zubehörartikels (APISUCCESS): " & vbNewLine
            RetCode = RetCode & "Request: " & sbsend.ToString & vbNewLine
            RetCode = RetCode & "Response: " & sbResponseBody.ToString & vbNewLine
            RetCode = RetCode & "Patch: " & URI & vbNewLine
            RetCode = RetCode & ChilkatRest.LastErrorText
            GoTo Fehler
        Else
            If sbResponseBody.ToString.Trim <> "" Then
                ' When the shop answers with a body, the group is looked up in the shop's MySQL
                ' table; hex() returns the id as hex text that is compared with ZubehörGruppeID.
                Dim TempVal As String = MySQLGetStringVALUE("select hex(id) from product_cross_selling where id=unhex('" & SQLText(ZubehörGruppeID) & "');")
                If TempVal <> ZubehörGruppeID Then
                    ' If the group is not found, the waiting entry for this product and accessory
                    ' is deleted from wartetabelle through mdlFBDatenbank and a notice is logged;
                    ' the method then continues to the success path.
                    SingleSQL = "delete from wartetabelle where wartetabelle.productid='" & SWProductID.Replace("'", "''") & "' and wartetabelle.referenzid='" & ZArtikelID.Replace("'", "''") & "';"
                    Dim FehlerText As String = ""
                    mdlFBDatenbank.FBExecuteSQLNonQuery(SingleSQL, Nothing, FehlerText)
                    Protokoll.WriteEntry("Das Zubehör konnte nicht zugewiesen werden, weil die Zubehörgruppe nicht mehr existiert.", 999)
                Else
                    RetCode = "Fehler beim Hinzufügen eines Zubehörartikels (RESPONSE erhalten): " & vbNewLine
                    RetCode = RetCode & "Request: " & sbsend.ToString & vbNewLine
                    RetCode = RetCode & Shopware6_API_CheckResponseBody(sbResponseBody.ToString)
                    RetCode = RetCode & "Response: " & sbResponseBody.ToString & vbNewLine
                    RetCode = RetCode & "Patch: " & URI & vbNewLine
                    ' Adds a hint for Shopware's blank-value validation message, pointing the
                    ' reader to the "pointer" field in the logged response.
                    If sbResponseBody.ToString.ToLower.Contains("this value should not be blank") Then
                        RetCode = RetCode & "Es wird ein Wert erwartet, der hier nicht zugewiesen ist. Schauen Sie in der Zeile höher (Response) nach dem Wort: 'pointer' - der zeigt das Feld auf, das keinen Wert hat, der aber einen haben sollte." & vbNewLine
                    End If
                    RetCode = RetCode & ChilkatRest.LastErrorText
                    GoTo Fehler
                End If
            End If
            If Year(OLDVersionTimestamp) > 1920 Then
                MySQLExecuteSQLNonQuery("update product set updated_at='" & OLDVersionTimestamp.ToString("yyyy-MM-dd HH:mm:ss") & "' where product.id=unhex('" & SQLText(SWProductID) & "');", False)
            End If

            ' The stopwatch started before the loop times the whole call, including retries and
            ' waiting for the shared client.
            Protokoll.WriteEntry("Routine: Shopware6_CrossSelling_Update wird verlassen. Zeit hier: " & myStopwatch.ElapsedMilliseconds.ToString & " ms", 10)
        End If

#End Region
        Return ""
Fehler:
        ' Error path: the saved timestamp is restored here as well, with the same year check as on
        ' success.
        If Year(OLDVersionTimestamp) > 1920 Then
            MySQLExecuteSQLNonQuery("update product set updated_at='" & OLDVersionTimestamp.ToString("yyyy-MM-dd HH:mm:ss") & "' where product.id=unhex('" & SQLText(SWProductID) & "');", False)
        End If

        Protokoll.WriteErrorEntry("Shopware6_CrossSelling_Update:" & RetCode)
        Protokoll.WriteEntry("Routine: Shopware6_CrossSelling_Update wird mit einem Fehler verlassen. Zeit hier: " & myStopwatch.ElapsedMilliseconds.ToString & " ms", 10)
        Return "!"
    End Function
    ''' <summary>
    ''' Writes the assignment straight into product_cross_selling_assigned_products instead of
    ''' calling the API, so no token, lock or retry loop is involved.
    ''' </summary>
    Public Function Shopware6_CrossSelling_Update_MySQL(ByVal SWProductID As String, ByVal ZubehörGruppeID As String, ByVal ZArtikelID As String, ByVal ZArtikelPosition As Integer) As String
        Dim RetCode As String = ""

        ' Product_Version_ID is shared module state: once it is non-empty, it is reused on later
        ' calls whatever SWProductID they pass.
        If Product_Version_ID = "" Then
            Product_Version_ID = MySQLGetStringVALUE("Select hex(version_id) from product where product.id=unhex('" & SQLText(SWProductID.ToLower) & "');").ToLower
            If Product_Version_ID = "" Then
                ' If the product row gives no version id, a fixed version id is used instead.
                Product_Version_ID = "0fa91ce3e96a4bc2be4bd9ce752c3425"
            End If
        End If

        ' created_at is set to NOW() and updated_at is left NULL; the new row id is a freshly
        ' generated hex GUID.
        Dim SQL As String = "Insert into product_cross_selling_assigned_products (id,cross_selling_id,product_id,product_version_id,position,created_at,updated_at) values ("
        Dim ID As String = System.Guid.NewGuid.ToString
        ID = ID.Replace("-", "")
        SQL = SQL & "UNHex('" & ID.ToLower & "'),"
        SQL = SQL & "UNHex('" & SQLText(ZubehörGruppeID.ToLower) & "'),"
        SQL = SQL & "UNHEX('" & SQLText(ZArtikelID.ToLower) & "'),"
        SQL = SQL & "unhex('" & Product_Version_ID & "'),"
        ' The position is inserted as given; unlike the API variant, 0 is not replaced by a random
        ' value.
        SQL = SQL & ZArtikelPosition.ToString & ","
        SQL = SQL & "NOW(),"
        SQL = SQL & "NULL"
        SQL = SQL & ");"
        ' Any exception from the insert becomes the logged error text, together with the full SQL
        ' statement.
        Try
            MySQLExecuteSQLNonQuery(SQL, False)
        Catch ex As Exception
            RetCode = "Es gab einen Fehler beim Versuch ein Zubehör zuzuweisen: " & vbNewLine & ex.Message & vbNewLine & SQL

            GoTo Fehler
        End Try
        Return ""
Fehler:

        Protokoll.WriteErrorEntry("Shopware6_CrossSelling_Update_MySQL:" & RetCode)
        Return "!"
    End Function

    ''' <summary>
    ''' Removes one assignment by sending DELETE to the assigned-products sub-resource of the group;
    ''' ZuweisungID is the assignment's own id, not the product id.
    ''' </summary>
    Public Function Shopware6_CrossSelling_Delete(ByVal ZubehörGruppeID As String, ByVal ZuweisungID As String) As String

        Dim RetCode As String = ""

        ' Holds the response body text returned by FullRequestNoBody, not a Boolean.
        Dim success As String

        Dim Zugriffsversuch As Integer = 0
        Dim SWShopURL As String

        SWShopURL = mdlFBDatenbank.FBHashGetProgrammParameter("SHOPADRESSE", FBProgramParameterType.STRING).ToString
        SWShopURL = ExtractAbsolutePathfromURL(SWShopURL)

        ' The URI is built once before the loop, because it does not depend on the token.
        Dim URI As String = SWShopURL & "/api" & SWApiVersion & "/product-cross-selling/" & ZubehörGruppeID.ToLower & "/assigned-products/" & ZuweisungID.ToLower

        Do

            If Not Shopware6_APIGetAccessToken(Zugriffsversuch) Then
                RetCode = "(Shopware6_CrossSelling_Delete): Ein Fehler ist aufgetreten beim Versuch einen API Zugriffstoken zu bekommen."
                GoTo Fehler
            End If

            Protokoll.WriteEntry("Shopware6_CrossSelling_Delete: " & URI, 10)
            Dim Wartezeit As Integer = 0

            SyncLock REST_EXECUTE_Lock
                While (REST_EXECUTE And Wartezeit < 500)
                    Threading.Thread.Sleep(Wartezeit)
                    Wartezeit += 1
                End While

                REST_EXECUTE = True
            End SyncLock

            ChilkatRest.AddHeader("Content-Type", "application/json")
            ChilkatRest.AddHeader("Accept", "application/vnd.api+json")
            ChilkatRest.RemoveHeader("sw-language-id")

            ChilkatRest.AddHeader("sw-language-id", HauptspracheID)

            Protokoll.WriteEntry("Zubehör wird aus einer Gruppe entfernt: " & vbNewLine & URI, 10)
            success = ChilkatRest.FullRequestNoBody("DELETE", URI)

            '   Was the HTTP DELETE successful?
            REST_EXECUTE = False
            ' Retries here are decided only by ChilkatRest_CheckLastErrors; there is no check of
            ' the response text for token messages.
            If ChilkatRest_CheckLastErrors(ChilkatRest.LastErrorText, Zugriffsversuch) Then
                Zugriffsversuch += 1
                If Zugriffsversuch >= 3 Then
                    Exit Do
                End If
            Else
                Exit Do
            End If
        Loop

        ' LastMethodSuccess reflects the last FullRequestNoBody call, which is the outcome of the
        ' final attempt.
        If Not ChilkatRest.LastMethodSuccess Then
            RetCode = "Fehler beim Löschen einer Zubehörzuweisung (APISUCCESS): " & vbNewLine
            RetCode = RetCode & "Request: (DELETE) " & URI & vbNewLine
            RetCode = RetCode & ChilkatRest.LastErrorText
            GoTo Fehler
        End If

        ' An empty body means success. A non-empty body is an error unless it reports not found,
        ' which also counts as success.
        If success <> "" Then

            If success.ToLower.Contains("not found") Or success.ToUpper.Contains("RESOURCE_NOT_FOUND") Then
                'Ist okay, Zubehör darf ja auch vorher von Hand entfernt worden sein. 
            Else
                RetCode = "Fehler beim Löschen einer Zubehörzuweisung (RESPONSE erhalten): " & vbNewLine
                RetCode = RetCode & "Request: (DELETE) " & URI & vbNewLine
                RetCode = RetCode & "Response: " & success.ToString & vbNewLine
                RetCode = RetCode & ChilkatRest.LastErrorText
                GoTo Fehler
            End If

        Else
            Return ""
        End If

        Return ""
Fehler:

        Protokoll.WriteErrorEntry("Shopware6_CrossSelling_Delete:" & RetCode)
        Return "!"

    End Function

End Module
