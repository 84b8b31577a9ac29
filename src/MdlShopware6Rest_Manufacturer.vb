' Sends manufacturer create, update and delete requests, plus a manufacturer media update, to the
' Shopware 6 REST API through the shared ChilkatRest client. Each function returns an empty string
' on success and "!" on failure, and writes the failure details to Protokoll. Every call takes the
' shop address from the SHOPADRESSE parameter, gets an access token, builds the JSON body from a
' field dictionary with Shopware6_JsonObjectZusammenstellen, and makes up to three attempts.
' Requests are serialized through the REST_EXECUTE flag, which is guarded by REST_EXECUTE_Lock.
' Each call claims the flag before it sets ChilkatRest headers and releases it right after the
' request.
Option Compare Binary
Option Explicit On
Option Infer Off
Option Strict On

Imports System
Imports System.Collections.Generic
Imports System.Data
Imports System.Linq
Imports System.Threading.Thread
Imports System.Windows.Forms
Imports Chilkat
Imports ShopConnectFlex6.mdlAllgemein

Module MdlShopware6Rest_Manufacturer
    ''' <summary>
    ''' Creates a manufacturer with a POST to the product-manufacturer collection. The caller only
    ''' learns success ("") or failure ("!"), because the request, response and Chilkat error text
    ''' go only to the error log.
    ''' </summary>
    Public Function Shopware6_Manufacturer_Insert(ByVal Feldliste As SortedDictionary(Of String, Object)) As String

        Dim JsonObjekt As New JsonObject
        Dim blnAuftrag As Boolean
        Dim sbResponseBody1 As New StringBuilder
        Dim sbRequestBody As New StringBuilder
        Dim strSQL As String
        Dim i As Integer = 0
        Dim intZaehler As Integer
        Dim JSONFeldListe As String
        Dim SWURL As String

        ' The configured shop address is passed through ExtractAbsolutePathfromURL, and "/api",
        ' SWApiVersion and the resource path are appended to the result to form the endpoint.
        SWURL = FBHashGetProgrammParameter("SHOPADRESSE", mdlFBDatenbank.FBProgramParameterType.STRING).ToString
        SWURL = ExtractAbsolutePathfromURL(SWURL)

        ' i counts attempts and is passed to Shopware6_APIGetAccessToken on every pass. An
        ' auth-failure body raises i and retries at once while i stays below 3; otherwise
        ' ChilkatRest_CheckLastErrors decides whether to retry. Example: two invalid-token answers
        ' give i=1 and i=2, each followed by a retry. A third gives i=3, falls through to the
        ' error check, and leaves the loop with i=4 at the latest.
        Do
            ' A failed token request jumps straight to the error label, so no request is sent and
            ' the caller gets "!".
            If Not Shopware6_APIGetAccessToken(i) Then
                strSQL = "(Manufacturer_Insert) Ein Fehler ist aufgetreten beim Versuch einen API Zugriffstoken zu bekommen."

                GoTo Shopware6_Manufacturer_Insert_Error
            End If

            ' The two timestamp keys are removed from the caller's own dictionary, because
            ' SortedDictionary is a reference type. The caller sees them gone after the call, and
            ' they never reach the JSON body.
            If Feldliste.ContainsKey("d_updated_at") Then
                Feldliste.Remove("d_updated_at")
            End If
            If Feldliste.ContainsKey("d_created_at") Then
                Feldliste.Remove("d_created_at")
            End If

            JsonObjekt.Clear()
            JsonObjekt = Shopware6_JsonObjectZusammenstellen("PRODUCTMANUFACTURER", JsonObjekt, Feldliste)
            'Mussfelder müssen gefüllt sein, sonst geht eine Manufacturer mit dieser Funktion nicht mehr zu aktualisieren
            JsonObjekt.AddStringAt(-1, "name", mdlVerschlüsselung.CSProgrammName.ToUpper & "_DUMMY")

            sbRequestBody.Clear()
            JsonObjekt.EmitSb(sbRequestBody)
            JSONFeldListe = SWURL & "/api" & SWApiVersion & "/product-manufacturer"
            Protokoll.WriteEntry("Shopware6_Manufacturer_Insert: " & JSONFeldListe & ControlChars.NewLine & sbRequestBody.ToString, 10)

            intZaehler = 0
            ' Waits while another request holds REST_EXECUTE, sleeping 0, 1, 2 … ms. After 500
            ' passes (0+1+…+499 = 124750 ms, about 125 seconds) it stops waiting and claims the
            ' flag anyway. The sleeping happens inside the lock, so other callers queue on the
            ' lock itself.
            SyncLock REST_EXECUTE_Lock
                Do While REST_EXECUTE And intZaehler < 500
                    Sleep(intZaehler)
                    intZaehler += 1
                Loop
                REST_EXECUTE = True
            End SyncLock

            ' ChilkatRest is shared between calls and keeps the headers added to it. The language
            ' header set by the update functions is therefore removed here, so it is not sent with
            ' a create request.
            ChilkatRest.AddHeader("Content-Type", "application/json")
            ChilkatRest.AddHeader("Accept", "application/vnd.api+json")
            ChilkatRest.RemoveHeader("sw-language-id")
            blnAuftrag = ChilkatRest.FullRequestSb("POST", JSONFeldListe, sbRequestBody, sbResponseBody1)
            ' The flag is released as soon as the request returns, before the response is
            ' examined, so a waiting caller can start its request.
            REST_EXECUTE = False

            ' Either phrase in the body is treated as a rejected token. Continuing the loop calls
            ' Shopware6_APIGetAccessToken again with the raised counter before the body is rebuilt
            ' and resent.
            If sbResponseBody1.ToString.ToLower.Contains("access token is invalid") Or
                        sbResponseBody1.ToString.ToLower.Contains("authorization required") Then
                i += 1
                If i < 3 Then
                    Continue Do
                End If
            End If
            If Not ChilkatRest_CheckLastErrors(ChilkatRest.LastErrorText, i) Then Exit Do
            i += 1
            If i >= 3 Then Exit Do
        Loop
        ' There are two failure cases. blnAuftrag False means the Chilkat request itself failed. A
        ' successful request with any non-blank body also counts as failure, because only an empty
        ' body is accepted as success.
        If Not blnAuftrag Then
            strSQL = "Fehler beim Anlegen eines Herstellers (APISUCCESS): " & ControlChars.NewLine
            strSQL &= "Request: " & sbRequestBody.ToString & ControlChars.NewLine
            strSQL &= "Response: " & sbResponseBody1.ToString & ControlChars.NewLine
            strSQL &= "Post: " & SWURL & "/api" & SWApiVersion & "/product-manufacturer" & ControlChars.NewLine
            If sbResponseBody1.ToString.ToLower.Contains("this value should not be blank") Then
                strSQL &= "Es wird ein Wert erwartet, der hier nicht zugewiesen ist. Schauen Sie in der Zeile höher (Response) nach dem Wort: 'pointer' - der zeigt das Feld auf, das keinen Wert hat, der aber einen haben sollte."
            End If
            strSQL &= ChilkatRest.LastErrorText
        ElseIf Not sbResponseBody1.ToString.Trim = "" Then
            strSQL = "Fehler beim Anlegen eines Herstellers (RESPONSE erhalten): " & ControlChars.NewLine
            strSQL &= "Request: " & sbRequestBody.ToString & ControlChars.NewLine
            strSQL &= Shopware6_API_CheckResponseBody(sbResponseBody1.ToString)
            strSQL &= "Response: " & sbResponseBody1.ToString & ControlChars.NewLine
            strSQL &= "Post: " & SWURL & "/api" & SWApiVersion & "/product-manufacturer" & ControlChars.NewLine
            strSQL &= ChilkatRest.LastErrorText
        Else
            Shopware6_Manufacturer_Insert = ""

            Exit Function
        End If

Shopware6_Manufacturer_Insert_Error:
        ' Both the token failure and the response failures end here. The message goes to
        ' WriteErrorEntry and the function returns "!".
        Protokoll.WriteErrorEntry("Shopware6_Manufacturer_Insert:" & strSQL)

        Shopware6_Manufacturer_Insert = "!"
    End Function
    ''' <summary>
    ''' Follows the same flow as the insert but PATCHes the single manufacturer addressed by
    ''' SWManufacturerID. It sends the lower-cased ShopSpracheID as the sw-language-id header and
    ''' adds no dummy name.
    ''' </summary>
    Public Function Shopware6_Manufacturer_Update(ByVal SWManufacturerID As String,
                                      ByVal ShopSpracheID As String,
                                      ByVal Feldliste As SortedDictionary(Of String, Object),
                                      Optional ByVal JObject1 As ChilkatJSonObjectFeldNameInhaltStrukt = Nothing) As String

        Dim JsonObjekt As New JsonObject
        Dim blnAuftrag As Boolean
        Dim sbResponseBody1 As New StringBuilder
        Dim sbRequestBody As New StringBuilder
        Dim strSQL As String
        Dim i As Integer = 0
        Dim intZaehler As Integer
        Dim JSONFeldListe As String
        Dim SWURL As String

        SWURL = FBHashGetProgrammParameter("SHOPADRESSE", mdlFBDatenbank.FBProgramParameterType.STRING).ToString
        SWURL = ExtractAbsolutePathfromURL(SWURL)

        Do
            If Not Shopware6_APIGetAccessToken(i) Then
                strSQL = "(Manufacturer_Update) Ein Fehler ist aufgetreten beim Versuch einen API Zugriffstoken zu bekommen."

                GoTo Shopware6_Manufacturer_Update_Error
            End If

            If Feldliste.ContainsKey("d_updated_at") Then
                Feldliste.Remove("d_updated_at")
            End If
            If Feldliste.ContainsKey("d_created_at") Then
                Feldliste.Remove("d_created_at")
            End If

            JsonObjekt.Clear()
            JsonObjekt = Shopware6_JsonObjectZusammenstellen("PRODUCTMANUFACTURER", JsonObjekt, Feldliste)

            ' JObject1 is optional. When it is given and has a field name, a copy of its JSON
            ' object is appended to the body under that name, after the dictionary fields.
            If Not IsNothing(JObject1) Then
                If Not IsNothing(JObject1.JsonFeldname) Then
                    JsonObjekt.AppendObjectCopy(JObject1.JsonFeldname, JObject1.JSonobjekt)
                End If
            End If

            sbRequestBody.Clear()
            JsonObjekt.EmitSb(sbRequestBody)
            ' The ID is appended as given here, while the delete lower-cases it.
            JSONFeldListe = SWURL & "/api" & SWApiVersion & "/product-manufacturer/" & SWManufacturerID
            Protokoll.WriteEntry("Shopware6_Manufacturer_Update: " & JSONFeldListe & ControlChars.NewLine & sbRequestBody.ToString, 10)

            intZaehler = 0
            SyncLock REST_EXECUTE_Lock
                Do While REST_EXECUTE And intZaehler < 500
                    Sleep(intZaehler)
                    intZaehler += 1
                Loop
                REST_EXECUTE = True
            End SyncLock

            ChilkatRest.AddHeader("Content-Type", "application/json")
            ChilkatRest.AddHeader("accept", "application/vnd.api+json")

            ' The language header is set here rather than removed, so ShopSpracheID must not be
            ' Nothing, because ToLower is called on it.
            ChilkatRest.AddHeader("sw-language-id", ShopSpracheID.ToLower)
            blnAuftrag = ChilkatRest.FullRequestSb("PATCH", JSONFeldListe, sbRequestBody, sbResponseBody1)
            REST_EXECUTE = False

            ' The retry rules and counter trace are the same as in the insert.
            If sbResponseBody1.ToString.ToLower.Contains("access token is invalid") Or
                        sbResponseBody1.ToString.ToLower.Contains("authorization required") Then
                i += 1
                If i < 3 Then
                    Continue Do
                End If
            End If
            If Not ChilkatRest_CheckLastErrors(ChilkatRest.LastErrorText, i) Then Exit Do
            i += 1
            If i >= 3 Then Exit Do
        Loop
        If Not blnAuftrag Then
            strSQL = "Fehler beim Aktualisieren eines Herstellers (APISUCCESS):" & ControlChars.NewLine
            strSQL &= "Request: " & sbRequestBody.ToString & ControlChars.NewLine
            strSQL &= "Response: " & sbResponseBody1.ToString & ControlChars.NewLine
            strSQL &= "Patch: " & SWURL & "/api" & SWApiVersion & "/product-manufacturer/" & SWManufacturerID & ControlChars.NewLine
            If sbResponseBody1.ToString.ToLower.Contains("this value should not be blank") Then
                strSQL &= "Es wird ein Wert erwartet, der hier nicht zugewiesen ist. Schauen Sie in der Zeile höher (Response) nach dem Wort: 'pointer' - der zeigt das Feld auf, das keinen Wert hat, der aber einen haben sollte."
            End If
            strSQL &= ChilkatRest.LastErrorText
        ElseIf Not sbResponseBody1.ToString.Trim = "" Then
            strSQL = "Fehler beim Aktualisieren eines Herstellers (RESPONSE erhalten): " & ControlChars.NewLine
            strSQL &= "Request: " & sbRequestBody.ToString & ControlChars.NewLine
            strSQL &= Shopware6_API_CheckResponseBody(sbResponseBody1.ToString)
            strSQL &= "Response: " & sbResponseBody1.ToString & ControlChars.NewLine
            strSQL &= "Patch: " & SWURL & "/api" & SWApiVersion & "/product-manufacturer/" & SWManufacturerID & ControlChars.NewLine
            If sbResponseBody1.ToString.ToLower.Contains("this value should not be blank") Then
                strSQL &= "Es wird ein Wert erwartet, der hier nicht zugewiesen ist. Schauen Sie in der Zeile höher (Response) nach dem Wort: 'pointer' - der zeigt das Feld auf, das keinen Wert hat, der aber einen haben sollte."
            End If
            strSQL &= ChilkatRest.LastErrorText
        Else
            Shopware6_Manufacturer_Update = ""

            Exit Function
        End If

Shopware6_Manufacturer_Update_Error:
        Protokoll.WriteErrorEntry("Shopware6_Manufacturer_Update:" & strSQL)

        Shopware6_Manufacturer_Update = "!"
    End Function
    ''' <summary>
    ''' Deletes a manufacturer. The ID is lower-cased in the URL, and a not-found answer counts as
    ''' success, so deleting a manufacturer that no longer exists returns "".
    ''' </summary>
    Public Function Shopware6_Manufacturer_Delete(ByVal SWManufacturerID As String) As String

        Dim sbResponseBody1 As String
        Dim Fehlertext As String
        Dim i As Integer = 0
        Dim intZaehler As Integer
        Dim URL As String
        Dim SWURL As String

        SWURL = FBHashGetProgrammParameter("SHOPADRESSE", mdlFBDatenbank.FBProgramParameterType.STRING).ToString
        SWURL = ExtractAbsolutePathfromURL(SWURL)

        ' This loop has no check for token phrases. It ends when ChilkatRest_CheckLastErrors
        ' returns False or after the third pass, when i reaches 3.
        Do
            If Not Shopware6_APIGetAccessToken(i) Then
                Fehlertext = "(Shopware6_Manufacturer_Delete): Ein Fehler ist aufgetreten beim Versuch einen API Zugriffstoken zu bekommen."
                GoTo Shopware6_Manufacturer_Delete_Error
            End If

            URL = SWURL & "/api" & SWApiVersion & "/product-manufacturer/" & SWManufacturerID.ToLower
            Protokoll.WriteEntry("Shopware6_Manufacturer_delete: " & URL, 10)

            intZaehler = 0
            SyncLock REST_EXECUTE_Lock
                Do While REST_EXECUTE And intZaehler < 500
                    Sleep(intZaehler)
                    intZaehler += 1
                Loop
                REST_EXECUTE = True
            End SyncLock

            ChilkatRest.AddHeader("Content-Type", "application/json")
            ChilkatRest.AddHeader("Accept", "application/vnd.api+json")

            ChilkatRest.RemoveHeader("sw-language-id")
            ' FullRequestNoBody returns the response body as a string, and whether the request
            ' succeeded is read afterwards from LastMethodSuccess.
            sbResponseBody1 = ChilkatRest.FullRequestNoBody("DELETE", URL)
            REST_EXECUTE = False

            If Not ChilkatRest_CheckLastErrors(ChilkatRest.LastErrorText, i) Then Exit Do
            i += 1
        Loop While i < 3
        ' A failed request jumps to the error label with the DELETE URL and Chilkat's error text,
        ' without looking at any body.
        If Not ChilkatRest.LastMethodSuccess Then
            Fehlertext = "Fehler beim Löschen eines Herstellers (APISUCCESS): " & ControlChars.NewLine
            Fehlertext &= "Request: (DELETE) " & SWURL & "/api" & SWApiVersion & "/product-manufacturer/" & SWManufacturerID.ToLower & ControlChars.NewLine
            Fehlertext &= ChilkatRest.LastErrorText
            GoTo Shopware6_Manufacturer_Delete_Error
        End If
        ' Both checks ignore case, because one lower-cases and the other upper-cases the body.
        ' Example: a body containing "Resource not found" returns "", while any other non-empty
        ' body, such as a validation message, is logged and returns "!".
        If sbResponseBody1 <> "" Then
            If Not (sbResponseBody1.ToLower.Contains("not found") Or
                            sbResponseBody1.ToUpper.Contains("RESOURCE_NOT_FOUND")) Then
                Fehlertext = "Fehler beim Löschen eines Herstellers (RESPONSE erhalten): " & ControlChars.NewLine
                Fehlertext &= "Request: (DELETE) " & SWURL & "/api" & SWApiVersion & "/product-manufacturer/" & SWManufacturerID.ToLower & ControlChars.NewLine
                Fehlertext &= "Response: " & sbResponseBody1.ToString & ControlChars.NewLine
                Fehlertext &= ChilkatRest.LastErrorText
            Else
                Shopware6_Manufacturer_Delete = ""

                Exit Function
            End If
        Else
            Shopware6_Manufacturer_Delete = ""

            Exit Function
        End If

Shopware6_Manufacturer_Delete_Error:
        Protokoll.WriteErrorEntry("Shopware6_Manufacturer_Delete:" & Fehlertext)

        Shopware6_Manufacturer_Delete = "!"
    End Function
    ''' <summary>
    ''' PATCHes media-related fields of a manufacturer for a given language while keeping the local
    ''' product_manufacturer.updated_at value. It reads that value before the request and writes it
    ''' back afterwards, both on success and on every error path.
    ''' </summary>
    Public Function Shopware6_Media2ProductManufacturer_Update(ByVal SWProductManufacturerID As String,
                                                                   ByVal ShopSpracheID As String,
                                                                   ByVal Feldliste As SortedDictionary(Of String, Object)) As String
        'Function kann generell verwendet werden, um Imagewerte der Hersteller zu aktualisieren. Wird im Moment
        'zum Update des Hersteller-Imagelinks verwendet um die Zuordnung zwischen Hersteller und Hersteller-Logo zu bekommen

        Dim JsonObjekt As New JsonObject
        Dim blnAuftrag As Boolean
        Dim sbResponseBody1 As New StringBuilder
        Dim sbRequestBody As New StringBuilder
        Dim strSQL As String
        Dim i As Integer = 0
        Dim intZaehler As Integer
        Dim JSONFeldListe As String
        Dim SWURL As String
        Dim dtmLetzteAktualisierung As DateTime
        Dim strHexID As String = ""

        SWURL = FBHashGetProgrammParameter("SHOPADRESSE", mdlFBDatenbank.FBProgramParameterType.STRING).ToString
        SWURL = ExtractAbsolutePathfromURL(SWURL)

        'Nur Hex-Zeichen in die SQL-Abfrage übernehmen
        If SWProductManufacturerID IsNot Nothing Then
            ' Only hex digits of the ID go into the SQL text, so an ID such as "0a1B-2c" becomes
            ' "0a1B2c". Uri.IsHexDigit accepts 0-9, a-f and A-F. A Nothing ID leaves strHexID at
            ' its initial value.
            strHexID = New String(SWProductManufacturerID.Where(Function(ch As Char) Uri.IsHexDigit(ch)).ToArray())
        End If

        ' The timestamp is read before the loop, so it holds the value from before the PATCH and
        ' is available on every exit path, including the token failure.
        dtmLetzteAktualisierung = MySQLGetDateVALUE("Select date_format(updated_at,'%d.%m.%Y %H:%i:%S') from product_manufacturer where product_manufacturer.id=unhex('" & strHexID & "');")

        ' Uses the same attempt counting, flag waiting and auth-phrase retry as the update, with
        ' up to three passes.
        Do
            If Not Shopware6_APIGetAccessToken(i) Then
                strSQL = "(ProductManufacturer_Media_Update) Ein Fehler ist aufgetreten beim Versuch einen API Zugriffstoken zu bekommen."

                GoTo Shopware6_Media2ProductManufacturer_Update_Error
            End If

            JsonObjekt.Clear()
            ' Feldliste goes in unchanged here. Unlike the insert and update, the two timestamp
            ' keys are not removed.
            JsonObjekt = Shopware6_JsonObjectZusammenstellen("PRODUCTMANUFACTURER", JsonObjekt, Feldliste)

            sbRequestBody.Clear()
            JsonObjekt.EmitSb(sbRequestBody)
            JSONFeldListe = SWURL & "/api" & SWApiVersion & "/product-manufacturer/" & SWProductManufacturerID
            Protokoll.WriteEntry("Shopware6_Media2ProductManufacturer_Update: " & JSONFeldListe & ControlChars.NewLine & sbRequestBody.ToString, 10)

            intZaehler = 0
            SyncLock REST_EXECUTE_Lock
                Do While REST_EXECUTE And intZaehler < 500
                    Sleep(intZaehler)
                    intZaehler += 1
                Loop
                REST_EXECUTE = True
            End SyncLock

            ChilkatRest.AddHeader("Content-Type", "application/json")
            ChilkatRest.AddHeader("accept", "application/vnd.api+json")

            ' The language header is set from ShopSpracheID, which therefore must not be Nothing.
            ChilkatRest.AddHeader("sw-language-id", ShopSpracheID.ToLower)
            blnAuftrag = ChilkatRest.FullRequestSb("PATCH", JSONFeldListe, sbRequestBody, sbResponseBody1)
            REST_EXECUTE = False

            If sbResponseBody1.ToString.ToLower.Contains("access token is invalid") Or
                        sbResponseBody1.ToString.ToLower.Contains("authorization required") Then
                i += 1
                If i < 3 Then
                    Continue Do
                End If
            End If
            If Not ChilkatRest_CheckLastErrors(ChilkatRest.LastErrorText, i) Then Exit Do
            i += 1
            If i >= 3 Then Exit Do
        Loop
        ' Only an empty body after a successful request counts as success. The blank-value hint is
        ' not added in this function.
        If Not blnAuftrag Then
            strSQL = "Fehler beim Aktualisieren einer Medien <-> Herstellerzuweisung (APISUCCESS): " & ControlChars.NewLine
            strSQL &= "Request: " & sbRequestBody.ToString & ControlChars.NewLine
            strSQL &= "Response: " & sbResponseBody1.ToString & ControlChars.NewLine
            strSQL &= "Patch: " & SWURL & "/api" & SWApiVersion & "/product-manufacturer/" & SWProductManufacturerID & ControlChars.NewLine
            strSQL &= ChilkatRest.LastErrorText
        ElseIf Not sbResponseBody1.ToString.Trim = "" Then
            strSQL = "Fehler beim Aktualisieren einer Medien <-> Herstellerzuweisung (RESPONSE erhalten): " & ControlChars.NewLine
            strSQL &= "Request: " & sbRequestBody.ToString & ControlChars.NewLine
            strSQL &= Shopware6_API_CheckResponseBody(sbResponseBody1.ToString)
            strSQL &= "Response: " & sbResponseBody1.ToString & ControlChars.NewLine
            strSQL &= "Patch: " & SWURL & "/api" & SWApiVersion & "/product-manufacturer/" & SWProductManufacturerID & ControlChars.NewLine
            strSQL &= ChilkatRest.LastErrorText
        Else
            'Zeitstempel zurückschreiben
            If Year(dtmLetzteAktualisierung) > 1920 Then
                ' Values with a year of 1920 or earlier are not written back. The value is written
                ' in yyyy-MM-dd HH:mm:ss form, matching the hex-filtered ID used when it was read.
                MySQLExecuteSQLNonQuery("update product_manufacturer set updated_at='" & dtmLetzteAktualisierung.ToString("yyyy-MM-dd HH:mm:ss") & "' where product_manufacturer.id=unhex('" & strHexID & "');", False)
            End If

            Shopware6_Media2ProductManufacturer_Update = ""
            Exit Function
        End If

Shopware6_Media2ProductManufacturer_Update_Error:
        ' The same restore runs on failure, including a failed token request, so the column gets
        ' back its earlier value whatever the outcome of the PATCH.
        If Year(dtmLetzteAktualisierung) > 1920 Then
            MySQLExecuteSQLNonQuery("update product_manufacturer set updated_at='" & dtmLetzteAktualisierung.ToString("yyyy-MM-dd HH:mm:ss") & "' where product_manufacturer.id=unhex('" & strHexID & "');", False)
        End If

        Protokoll.WriteErrorEntry("Shopware6_Media2ProductManufacturer_Update:" & strSQL)

        Shopware6_Media2ProductManufacturer_Update = "!"
    End Function
End Module
