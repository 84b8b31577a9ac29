' Replacement for the online shop: a small stand-in for its admin REST API, written from what the
' program sends and checks. It does the real work on the shop database of stubs/shop/schema.sql.
'
' Set up the database first (as root, MariaDB on 127.0.0.1:3306):  bash stubs/shop/setup.sh
' Build:  dotnet build stubs/shop/ShopServer/ShopServer.vbproj
' Start:  mono stubs/shop/ShopServer/bin/Debug/net48/ShopServer.exe [port] [connection string] [file folder]
'         defaults: port 80 (the program uses port 80 for an http: shop address),
'         Server=127.0.0.1;Port=3306;Database=shop;Uid=shop;Pwd=shop;   files next to the exe in "files".
' Program settings then: SHOPADRESSE http://127.0.0.1, APIUSERNAME admin, APIPASSWORD shopware,
'         MYSQLSERVERIP 127.0.0.1, MYSQLPORT 3306, MYSQLUSERID shop, MYSQLPASSWORD shop, MYSQLDATABASE shop.
'
' Served (below /api, with or without /vN): POST oauth/token (password grant), GET _info/version,
' POST/PATCH/DELETE of entities and their associations (204, empty body), GET order/{id} and
' order/{id}/line-items (JSON:API), POST _action/{order|order_delivery|order_transaction}/{id}/state/{action},
' media and document upload, document create, DELETE _action/cache.
Imports System.Globalization
Imports System.IO
Imports System.Net
Imports System.Text
Imports System.Text.RegularExpressions
Imports MySql.Data.MySqlClient
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq

Namespace ShopServer

    Public Module Program

        Const LiveVersion As String = "0fa91ce3e96a4bc2be4bd9ce752c3425"
        Const Hauptsprache As String = "2fbb5fe2e29a4d70aa5854ce7ce3e20b"
        Private Verbindungstext As String
        Private Dateiordner As String
        Private ReadOnly Tokens As New Dictionary(Of String, DateTime)
        Private ReadOnly Spaltencache As New Dictionary(Of String, Dictionary(Of String, String))

        ' association (table.snake_key) → child table, its column pointing to the parent, and for
        ' pure link tables the column of the linked id
        Private ReadOnly Assoziationen As New Dictionary(Of String, String()) From {
            {"product.categories", {"product_category", "product_id", "category_id"}},
            {"product.properties", {"product_property", "product_id", "property_group_option_id"}},
            {"product.options", {"product_option", "product_id", "property_group_option_id"}},
            {"product.visibilities", {"product_visibility", "product_id", Nothing}},
            {"product.prices", {"product_price", "product_id", Nothing}},
            {"product.media", {"product_media", "product_id", Nothing}},
            {"product.configurator_settings", {"product_configurator_setting", "product_id", Nothing}},
            {"product.cross_sellings", {"product_cross_selling", "product_id", Nothing}},
            {"product_cross_selling.assigned_products", {"product_cross_selling_assigned_products", "cross_selling_id", Nothing}},
            {"property_group.options", {"property_group_option", "property_group_id", Nothing}},
            {"custom_field_set.custom_fields", {"custom_field", "set_id", Nothing}},
            {"custom_field_set.relations", {"custom_field_set_relation", "set_id", Nothing}},
            {"customer.addresses", {"customer_address", "customer_id", Nothing}},
            {"order.deliveries", {"order_delivery", "order_id", Nothing}},
            {"order.order_customer", {"order_customer", "order_id", Nothing}}}

        ' JSON field → column where the names differ
        Private ReadOnly Spaltennamen As New Dictionary(Of String, String) From {
            {"product.manufacturer_id", "product_manufacturer_id"}, {"product.cover_id", "product_media_id"},
            {"product.feature_set_id", "product_feature_set_id"}, {"customer.group_id", "customer_group_id"},
            {"product_configurator_setting.option_id", "property_group_option_id"}}

        Private ReadOnly Zielzustand As New Dictionary(Of String, String) From {
            {"process", "in_progress"}, {"complete", "completed"}, {"cancel", "cancelled"}, {"reopen", "open"}, {"storno", "cancelled"},
            {"ship", "shipped"}, {"ship_partially", "shipped_partially"}, {"retour", "returned"}, {"retour_partially", "returned_partially"},
            {"do_pay", "in_progress"}, {"pay", "paid"}, {"paid", "paid"}, {"pay_partially", "paid_partially"}, {"authorize", "authorized"},
            {"refund", "refunded"}, {"refund_partially", "refunded_partially"}, {"remind", "reminded"}, {"fail", "failed"},
            {"chargeback", "chargeback"}}

        Public Sub Main(args As String())
            Dim Port As String = If(args.Length > 0, args(0), "80")
            Verbindungstext = If(args.Length > 1, args(1), "Server=127.0.0.1;Port=3306;Database=shop;Uid=shop;Pwd=shop;")
            Dateiordner = If(args.Length > 2, args(2), Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "files"))
            Directory.CreateDirectory(Dateiordner)
            Dim Listener As New HttpListener
            Listener.Prefixes.Add("http://127.0.0.1:" & Port & "/")
            Listener.Start()
            Console.WriteLine("Shop stand-in API on http://127.0.0.1:" & Port & "/api  (database: " & New MySqlConnectionStringBuilder(Verbindungstext).Database & ")")
            Do
                Dim Kontext As HttpListenerContext = Listener.GetContext()
                Try
                    Bearbeiten(Kontext)
                Catch ex As Exception
                    Console.WriteLine(ex.ToString)
                    Try
                        Antwort(Kontext, 500, Fehler(500, "FRAMEWORK__INTERNAL_ERROR", ex.Message))
                    Catch
                    End Try
                End Try
            Loop
        End Sub

#Region "Anfragen"

        Private Sub Bearbeiten(K As HttpListenerContext)
            Dim Methode As String = K.Request.HttpMethod.ToUpper
            Dim Pfad As String = K.Request.Url.AbsolutePath
            Dim Stelle As Integer = Pfad.IndexOf("/api/")
            If Stelle < 0 Then Antwort(K, 404, Fehler(404, "FRAMEWORK__ROUTE_NOT_FOUND", "No route found for " & Pfad)) : Return
            Pfad = Regex.Replace(Pfad.Substring(Stelle + 4), "^/v\d+/", "/")
            Dim Rohdaten As Byte()
            Using Puffer As New MemoryStream
                If K.Request.HasEntityBody Then K.Request.InputStream.CopyTo(Puffer)
                Rohdaten = Puffer.ToArray
            End Using
            Console.WriteLine(Methode & " " & K.Request.Url.PathAndQuery)

            If Pfad = "/oauth/token" And Methode = "POST" Then Token(K, Json(Rohdaten)) : Return
            If Not Angemeldet(K) Then Antwort(K, 401, Fehler(401, "9", "Access token is invalid")) : Return

            Dim Sprache As String = If(K.Request.Headers("sw-language-id"), Hauptsprache).ToLower
            Dim m As Match
            If Pfad = "/_info/version" And Methode = "GET" Then
                ' The version comes from a stored configuration value, with a fixed fallback when
                ' that value is missing. The real API reports the version of the running shop
                ' software.
                Dim Wert As String = Wert1("select configuration_value from system_config where configuration_key='core.update.previousVersion'")
                Antwort(K, 200, New JObject(New JProperty("version", If(Wert = "", "6.5.8.0", JObject.Parse(Wert)("_value").ToString))).ToString)
                Return
            End If
            ' Any method on this path answers 204 here and clears nothing. The real API clears its
            ' caches, and only on a DELETE.
            If Pfad = "/_action/cache" Then Antwort(K, 204, "") : Return
            m = Regex.Match(Pfad, "^/_action/(order|order_delivery|order_transaction)/([0-9a-fA-F]{32})/state/([a-z_]+)$")
            If m.Success Then Zustandswechsel(K, m.Groups(1).Value, m.Groups(2).Value.ToLower, m.Groups(3).Value) : Return
            m = Regex.Match(Pfad, "^/_action/media/([0-9a-fA-F]{32})/upload$")
            If m.Success Then MedienUpload(K, m.Groups(1).Value.ToLower, Rohdaten) : Return
            m = Regex.Match(Pfad, "^/_action/order/document/([a-z_]+)/create$")
            If m.Success Then DokumentAnlegen(K, m.Groups(1).Value, Json(Rohdaten), True) : Return
            m = Regex.Match(Pfad, "^/_action/order/([0-9a-fA-F]{32})/document/([a-z_]+)$")
            If m.Success Then DokumentAnlegen(K, m.Groups(2).Value, Json(Rohdaten), False) : Return
            m = Regex.Match(Pfad, "^/_action/document/([0-9a-fA-F]{32})/upload$")
            If m.Success Then DokumentUpload(K, m.Groups(1).Value.ToLower, Rohdaten) : Return
            m = Regex.Match(Pfad, "^/order/([0-9a-fA-F]{32})(/line-items)?$")
            If m.Success And Methode = "GET" Then BestellungLesen(K, m.Groups(1).Value.ToLower, m.Groups(2).Success) : Return

            ' Entities: /entity, /entity/id, /entity/id/association, /entity/id/association/childId
            Dim Teile As String() = Pfad.Trim("/"c).Split("/"c).Select(Function(t) t.Replace("-", "_")).ToArray
            Dim Tabelle As String = Teile(0)
            If Not Spalten(Tabelle).ContainsKey("id") Then Antwort(K, 404, Fehler(404, "FRAMEWORK__DEFINITION_NOT_FOUND", "Definition for entity " & Tabelle & " not found.")) : Return
            Dim Id As String = If(Teile.Length > 1, Teile(1).ToLower, Nothing)
            Select Case True
                Case Methode = "POST" And Teile.Length = 1
                    Schreiben(Tabelle, Json(Rohdaten), Nothing, Sprache, Nothing, Nothing)
                Case Methode = "PATCH" And Teile.Length = 2
                    If Not Vorhanden(Tabelle, Id) Then Antwort(K, 404, NichtGefunden(Tabelle, Id)) : Return
                    Schreiben(Tabelle, Json(Rohdaten), Id, Sprache, Nothing, Nothing)
                Case Methode = "DELETE" And Teile.Length = 2
                    If Not Vorhanden(Tabelle, Id) Then Antwort(K, 404, NichtGefunden(Tabelle, Id)) : Return
                    Loeschen(Tabelle, Id)
                Case Teile.Length >= 3 And Assoziationen.ContainsKey(Tabelle & "." & Teile(2))
                    Dim A As String() = Assoziationen(Tabelle & "." & Teile(2))
                    Dim Kind As String = If(Teile.Length > 3, Teile(3).ToLower, Nothing)
                    If Methode = "DELETE" Then
                        Dim Spalte As String = If(A(2), "id")
                        If Ausfuehren("delete from `" & A(0) & "` where `" & A(1) & "`=unhex(@p0) and `" & Spalte & "`=unhex(@p1)", Id, Kind) = 0 Then
                            Antwort(K, 404, NichtGefunden(A(0), Kind)) : Return
                        End If
                    Else
                        Schreiben(A(0), Json(Rohdaten), Kind, Sprache, A(1), Id)
                    End If
                ' A GET on any entity path other than an order, or its line items, ends here with
                ' 405. The real API can read every entity by id and search lists of them.
                Case Else
                    Antwort(K, 405, Fehler(405, "FRAMEWORK__METHOD_NOT_ALLOWED", Methode & " " & Pfad)) : Return
            End Select
            ' Every successful write, delete or association call answers 204 with an empty body.
            ' No Location header names the written entity, as the real API's does.
            Antwort(K, 204, "")
        End Sub

        ''' <summary>
        ''' Only the password grant is accepted here, and the answer carries no refresh token. The
        ''' real shop API also accepts other grants, such as client credentials, and returns a
        ''' refresh token with a password grant.
        ''' </summary>
        Private Sub Token(K As HttpListenerContext, Anfrage As JObject)
            Dim Hash As String = Wert1("select password from `user` where username=@p0 and active=1", CStr(Anfrage("username")))
            If CStr(Anfrage("grant_type")) <> "password" OrElse Hash = "" OrElse
               Not BCrypt.Net.BCrypt.Verify(If(CStr(Anfrage("password")), ""), Hash) Then
                Antwort(K, 400, Fehler(400, "6", "The user credentials were incorrect."))
                Return
            End If
            Dim Neu As String = Guid.NewGuid.ToString("N") & Guid.NewGuid.ToString("N")
            SyncLock Tokens
                Tokens(Neu) = Now.AddSeconds(600)
            End SyncLock
            Antwort(K, 200, New JObject(New JProperty("token_type", "Bearer"), New JProperty("expires_in", 600),
                                        New JProperty("access_token", Neu)).ToString)
        End Sub

        Private Function Angemeldet(K As HttpListenerContext) As Boolean
            Dim Kopf As String = If(K.Request.Headers("Authorization"), "")
            If Not Kopf.StartsWith("Bearer ") Then Return False
            SyncLock Tokens
                Dim Ablauf As DateTime
                Return Tokens.TryGetValue(Kopf.Substring(7).Trim, Ablauf) AndAlso Ablauf > Now
            End SyncLock
        End Function

        ''' <summary>
        ''' Here any action is applied if it maps to an existing target state that differs from the
        ''' current one. The real API allows only the transitions stored for the current state, so a
        ''' request it would refuse can succeed here.
        ''' </summary>
        Private Sub Zustandswechsel(K As HttpListenerContext, Tabelle As String, Id As String, Aktion As String)
            Dim Aktuell As String = Wert1("select lower(hex(state_id)) from `" & Tabelle & "` where id=unhex(@p0) limit 1", Id)
            If Aktuell = "" Then
                Antwort(K, 400, Fehler(400, "SYSTEM__STATE_MACHINE_INVALID_ENTITY_ID", "The entity id " & Id & " is invalid for the state machine " & Tabelle & ".state")) : Return
            End If
            Dim Ziel As String = If(Zielzustand.ContainsKey(Aktion), Zielzustand(Aktion), "")
            Dim ZielId As String = Wert1("select lower(hex(s.id)) from state_machine_state s join state_machine m on m.id=s.state_machine_id " &
                                         "where m.technical_name=@p0 and s.technical_name=@p1", Tabelle & ".state", Ziel)
            If ZielId = "" Or ZielId = Aktuell Then
                Antwort(K, 400, Fehler(400, "SYSTEM__ILLEGAL_STATE_TRANSITION", "Illegal transition """ & Aktion & """ from state " & Aktuell)) : Return
            End If
            Ausfuehren("update `" & Tabelle & "` set state_id=unhex(@p0), updated_at=now(3) where id=unhex(@p1)", ZielId, Id)
            Antwort(K, 200, New JObject(New JProperty("data", New JObject(New JProperty("id", ZielId), New JProperty("type", "state_machine_state"),
                New JProperty("attributes", New JObject(New JProperty("technicalName", Ziel)))))).ToString)
        End Sub

        Private Sub BestellungLesen(K As HttpListenerContext, Id As String, Positionen As Boolean)
            Dim Zeilen As DataTable = Tabelle1(If(Positionen, "select * from order_line_item where order_id=unhex(@p0) and version_id=unhex(@p1) order by position",
                                                              "select * from `order` where id=unhex(@p0) and version_id=unhex(@p1)"), Id, LiveVersion)
            If Not Positionen And Zeilen.Rows.Count = 0 Then Antwort(K, 404, NichtGefunden("order", Id)) : Return
            Dim Daten As New JArray
            For Each Zeile As DataRow In Zeilen.Rows
                Dim Attribute As New JObject
                For Each Spalte As DataColumn In Zeilen.Columns
                    Dim W As Object = Zeile(Spalte)
                    Attribute(Kamel(Spalte.ColumnName)) = If(IsDBNull(W), JValue.CreateNull,
                        If(TypeOf W Is Byte(), New JValue(Hexwert(CType(W, Byte()))), JToken.FromObject(W)))
                Next
                Daten.Add(New JObject(New JProperty("id", Attribute("id")), New JProperty("type", If(Positionen, "order_line_item", "order")),
                                      New JProperty("attributes", Attribute)))
            Next
            Antwort(K, 200, New JObject(New JProperty("data", If(Positionen, CType(Daten, JToken), Daten(0)))).ToString)
        End Sub

        Private Sub MedienUpload(K As HttpListenerContext, Id As String, Datei As Byte())
            If Not Vorhanden("media", Id) Then Antwort(K, 404, NichtGefunden("media", Id)) : Return
            ' a parameter given twice counts once, as a web server takes it
            Dim Endung As String = If(K.Request.QueryString.GetValues("extension")?(0), "").ToLower
            Dim Name As String = If(K.Request.QueryString.GetValues("fileName")?(0), Id)
            If Wert1("select count(*) from media where file_name=@p0 and file_extension=@p1 and id<>unhex(@p2)", Name, Endung, Id) <> "0" Then
                Antwort(K, 400, Fehler(400, "CONTENT__MEDIA_DUPLICATED_FILE_NAME", "A file with the name """ & Name & "." & Endung & """ already exists."))
                Return
            End If
            Dim Relativ As String = Path.Combine("media", Id, Name & "." & Endung)
            Directory.CreateDirectory(Path.Combine(Dateiordner, "media", Id))
            File.WriteAllBytes(Path.Combine(Dateiordner, Relativ), Datei)
            Ausfuehren("update media set file_name=@p0, file_extension=@p1, file_size=@p2, mime_type=@p3, path=@p4, uploaded_at=now(3), updated_at=now(3) where id=unhex(@p5)",
                       Name, Endung, Datei.Length, Mimetyp(Endung), Relativ.Replace("\", "/"), Id)
            Antwort(K, 204, "")
        End Sub

        Private Sub DokumentAnlegen(K As HttpListenerContext, Typ As String, Anfrage As JToken, Neu As Boolean)
            Dim Angaben As JObject = Anfrage.SelectTokens("$..orderId").Select(Function(t) CType(t.Parent.Parent, JObject)).FirstOrDefault
            If IsNothing(Angaben) Then Antwort(K, 400, Fehler(400, "FRAMEWORK__INVALID_REQUEST", "orderId is missing")) : Return
            Dim Typid As String = Wert1("select lower(hex(id)) from document_type where technical_name=@p0", Typ)
            If Typid = "" Then Antwort(K, 400, Fehler(400, "DOCUMENT__INVALID_DOCUMENT_GENERATOR_TYPE", "Unable to find a document generator with type """ & Typ & """")) : Return
            Dim Nummer As String = CStr(Angaben.SelectToken("config.documentNumber"))
            If Wert1("select count(*) from document where document_type_id=unhex(@p0) and document_number=@p1", Typid, Nummer) <> "0" Then
                Antwort(K, 400, Fehler(400, "DOCUMENT__NUMBER_ALREADY_EXISTS", "Document number " & Nummer & " has already been allocated."))
                Return
            End If
            Dim Id As String = Guid.NewGuid.ToString("N")
            Dim Link As String = Guid.NewGuid.ToString("N")
            Ausfuehren("insert into document (id, document_type_id, order_id, order_version_id, document_number, config, sent, static, deep_link_code, created_at) " &
                       "values (unhex(@p0), unhex(@p1), unhex(@p2), unhex(@p3), @p4, @p5, 0, @p6, @p7, now(3))",
                       Id, Typid, CStr(Angaben("orderId")).ToLower, LiveVersion, Nummer, Angaben("config")?.ToString(Formatting.None),
                       If(CBool(If(Angaben("static"), False)), 1, 0), Link)
            Dim Ergebnis As New JObject(New JProperty("documentId", Id), New JProperty("documentNumber", Nummer), New JProperty("documentDeepLink", Link))
            Antwort(K, 200, If(Neu, New JObject(New JProperty("data", New JArray(Ergebnis)), New JProperty("errors", New JArray)), Ergebnis).ToString)
        End Sub

        Private Sub DokumentUpload(K As HttpListenerContext, Id As String, Datei As Byte())
            If Not Vorhanden("document", Id) Then Antwort(K, 404, NichtGefunden("document", Id)) : Return
            Dim Endung As String = If(K.Request.QueryString.GetValues("extension")?(0), "pdf")
            Dim Name As String = If(K.Request.QueryString.GetValues("fileName")?(0), Id)
            Dim MedienId As String = Guid.NewGuid.ToString("N")
            Dim Relativ As String = Path.Combine("media", MedienId, Name & "." & Endung)
            Directory.CreateDirectory(Path.Combine(Dateiordner, "media", MedienId))
            File.WriteAllBytes(Path.Combine(Dateiordner, Relativ), Datei)
            Ausfuehren("insert into media (id, media_folder_id, mime_type, file_extension, file_size, file_name, path, uploaded_at, created_at) " &
                       "select unhex(@p0), f.id, @p1, @p2, @p3, @p4, @p5, now(3), now(3) from media_default_folder d join media_folder f on f.default_folder_id=d.id where d.entity='document' limit 1",
                       MedienId, Mimetyp(Endung), Endung, Datei.Length, Name, Relativ.Replace("\", "/"))
            Ausfuehren("update document set document_media_file_id=unhex(@p0), updated_at=now(3) where id=unhex(@p1)", MedienId, Id)
            Antwort(K, 200, New JObject(New JProperty("documentId", Id), New JProperty("documentDeepLink", Wert1("select deep_link_code from document where id=unhex(@p0)", Id))).ToString)
        End Sub

#End Region

#Region "Schreiben und Löschen"

        ''' <summary>
        ''' Legt die Zeile an oder ändert sie. Felder der Tabelle gehen in die Zeile, übersetzbare in die
        ''' Übersetzung der Sprache, Assoziationen in ihre Tabellen.
        ''' </summary>
        Private Sub Schreiben(Tabelle As String, Daten As JObject, Id As String, Sprache As String, Elternspalte As String, ElternId As String)
            Id = If(Id, CStr(Daten("id")))?.ToLower
            If String.IsNullOrEmpty(Id) Then Id = Guid.NewGuid.ToString("N")
            Dim Felder As Dictionary(Of String, String) = Spalten(Tabelle)
            Dim Uebersetzung As String = Tabelle & "_translation"
            Dim UeFelder As Dictionary(Of String, String) = Spalten(Uebersetzung)
            Dim Werte As New Dictionary(Of String, Object)
            Dim UeWerte As New Dictionary(Of String, Object)
            Dim Spaeter As New List(Of JProperty)
            If Not IsNothing(Elternspalte) Then Werte(Elternspalte) = Binaer(ElternId)
            ' A field that is neither a column, a translated column nor a listed association is
            ' dropped here without an error. The real API rejects unknown fields with a 400 write
            ' error.
            For Each Feld As JProperty In Daten.Properties
                Dim Name As String = Schlange(Feld.Name)
                If Spaltennamen.ContainsKey(Tabelle & "." & Name) Then Name = Spaltennamen(Tabelle & "." & Name)
                If Name = "id" Then Continue For
                If Assoziationen.ContainsKey(Tabelle & "." & Name) Then
                    Spaeter.Add(Feld)
                ElseIf Felder.ContainsKey(Name) Then
                    Werte(Name) = Wert(Feld.Value, Felder(Name))
                ElseIf UeFelder.ContainsKey(Name) Then
                    UeWerte(Name) = Wert(Feld.Value, UeFelder(Name))
                End If
            Next

            Dim Versioniert As Boolean = Felder.ContainsKey("version_id")
            If Vorhanden(Tabelle, Id) Then
                If Felder.ContainsKey("updated_at") Then Werte("updated_at") = Now
                If Werte.Count > 0 Then
                    Ausfuehren("update `" & Tabelle & "` set " & String.Join(",", Werte.Keys.Select(Function(s, i) "`" & s & "`=@p" & (i + 1).ToString)) &
                               " where id=unhex(@p0)", {CType(Id, Object)}.Concat(Werte.Values).ToArray)
                End If
            Else
                Werte("id") = Binaer(Id)
                Werte("created_at") = Now
                For Each Spalte As String In Felder.Keys.Where(Function(s) s.EndsWith("version_id") And Not Werte.ContainsKey(s))
                    Werte(Spalte) = Binaer(LiveVersion)
                Next
                Ausfuehren("insert into `" & Tabelle & "` (`" & String.Join("`,`", Werte.Keys) & "`) values (" &
                           String.Join(",", Werte.Keys.Select(Function(s, i) "@p" & i.ToString)) & ")", Werte.Values.ToArray)
                ' a new category gets a translation row in every shop language (the program waits for them)
                If Tabelle = "category" Then
                    Ausfuehren("insert into category_translation (category_id, category_version_id, language_id, created_at) " &
                               "select unhex(@p0), unhex(@p1), id, now(3) from language", Id, LiveVersion)
                End If
            End If

            If UeWerte.Count > 0 Then
                UeWerte(Tabelle & "_id") = Binaer(Id)
                If UeFelder.ContainsKey(Tabelle & "_version_id") Then UeWerte(Tabelle & "_version_id") = Binaer(LiveVersion)
                UeWerte("language_id") = Binaer(Sprache)
                UeWerte("created_at") = Now
                Ausfuehren("insert into `" & Uebersetzung & "` (`" & String.Join("`,`", UeWerte.Keys) & "`) values (" &
                           String.Join(",", UeWerte.Keys.Select(Function(s, i) "@p" & i.ToString)) & ") on duplicate key update " &
                           String.Join(",", UeWerte.Keys.Where(Function(s) s <> "created_at").Select(Function(s) "`" & s & "`=values(`" & s & "`)")) & ", updated_at=now(3)",
                           UeWerte.Values.ToArray)
            End If

            For Each Feld As JProperty In Spaeter
                Dim A As String() = Assoziationen(Tabelle & "." & Schlange(Feld.Name))
                Dim Elemente As IEnumerable(Of JToken) = If(Feld.Value.Type = JTokenType.Array, Feld.Value.Children, {Feld.Value})
                For Each Element As JObject In Elemente.OfType(Of JObject)
                    If IsNothing(A(2)) Then
                        Schreiben(A(0), Element, Nothing, Sprache, A(1), Id)
                    Else
                        Dim Verknuepfung As New Dictionary(Of String, Object)
                        For Each Spalte As String In Spalten(A(0)).Keys
                            If Spalte.EndsWith("version_id") Then Verknuepfung(Spalte) = Binaer(LiveVersion)
                        Next
                        Verknuepfung(A(1)) = Binaer(Id)
                        Verknuepfung(A(2)) = Binaer(CStr(Element("id")))
                        Ausfuehren("insert ignore into `" & A(0) & "` (`" & String.Join("`,`", Verknuepfung.Keys) & "`) values (" &
                                   String.Join(",", Verknuepfung.Keys.Select(Function(s, i) "@p" & i.ToString)) & ")", Verknuepfung.Values.ToArray)
                    End If
                Next
            Next
        End Sub

        Private Sub Loeschen(Tabelle As String, Id As String)
            For Each A As KeyValuePair(Of String, String()) In Assoziationen.Where(Function(p) p.Key.StartsWith(Tabelle & "."))
                Ausfuehren("delete from `" & A.Value(0) & "` where `" & A.Value(1) & "`=unhex(@p0)", Id)
            Next
            If Spalten(Tabelle & "_translation").Count > 0 Then
                Ausfuehren("delete from `" & Tabelle & "_translation` where `" & Tabelle & "_id`=unhex(@p0)", Id)
            End If
            If Tabelle = "media" Then
                Dim Datei As String = Wert1("select path from media where id=unhex(@p0)", Id)
                If Datei <> "" AndAlso File.Exists(Path.Combine(Dateiordner, Datei)) Then File.Delete(Path.Combine(Dateiordner, Datei))
                ' its uses go with it: the product pictures (and a cover on them), the pictures of categories and manufacturers
                Ausfuehren("update product set product_media_id=null where product_media_id in (select id from product_media where media_id=unhex(@p0))", Id)
                Ausfuehren("delete from product_media where media_id=unhex(@p0)", Id)
                Ausfuehren("update category set media_id=null where media_id=unhex(@p0)", Id)
                Ausfuehren("update product_manufacturer set media_id=null where media_id=unhex(@p0)", Id)
            End If
            Ausfuehren("delete from `" & Tabelle & "` where id=unhex(@p0)", Id)
        End Sub

#End Region

#Region "Hilfen"

        Private Function Vorhanden(Tabelle As String, Id As String) As Boolean
            Return Spalten(Tabelle).ContainsKey("id") AndAlso Wert1("select count(*) from `" & Tabelle & "` where id=unhex(@p0)", Id) <> "0"
        End Function

        Private Function Spalten(Tabelle As String) As Dictionary(Of String, String)
            SyncLock Spaltencache
                If Not Spaltencache.ContainsKey(Tabelle) Then
                    Dim Felder As New Dictionary(Of String, String)
                    For Each Zeile As DataRow In Tabelle1("select column_name, data_type from information_schema.columns where table_schema=database() and table_name=@p0", Tabelle).Rows
                        Felder(Zeile(0).ToString) = Zeile(1).ToString.ToLower
                    Next
                    Spaltencache(Tabelle) = Felder
                End If
                Return Spaltencache(Tabelle)
            End SyncLock
        End Function

        ''' <summary>JSON Wert → Spaltenwert: Ids als Bytes, Objekte als JSON (Preislisten nach Währung "c"+Id), Wahrheitswerte als 1/0.</summary>
        Private Function Wert(W As JToken, Typ As String) As Object
            Select Case W.Type
                Case JTokenType.Null : Return DBNull.Value
                Case JTokenType.Boolean : Return If(CBool(W), 1, 0)
                Case JTokenType.Array
                    If W.Children.All(Function(e) e.Type = JTokenType.Object AndAlso e("currencyId") IsNot Nothing) Then
                        Return New JObject(W.Children.Select(Function(e) New JProperty("c" & CStr(e("currencyId")).ToLower, e))).ToString(Formatting.None)
                    End If
                    Return W.ToString(Formatting.None)
                Case JTokenType.Object : Return W.ToString(Formatting.None)
                Case JTokenType.String
                    If Typ = "binary" Then Return Binaer(CStr(W))
                    Return CStr(W)
                Case Else : Return CType(W, JValue).Value
            End Select
        End Function

        Private Function Binaer(Hex As String) As Object
            If String.IsNullOrEmpty(Hex) OrElse Not Regex.IsMatch(Hex, "^[0-9a-fA-F]{32}$") Then Return DBNull.Value
            Return Enumerable.Range(0, 16).Select(Function(i) Convert.ToByte(Hex.Substring(i * 2, 2), 16)).ToArray
        End Function

        Private Function Hexwert(B As Byte()) As String
            Return String.Concat(B.Select(Function(x) x.ToString("x2")))
        End Function

        Private Function Schlange(Name As String) As String
            Return Regex.Replace(Name, "([a-z0-9])([A-Z])", "$1_$2").ToLower
        End Function

        Private Function Kamel(Name As String) As String
            Return Regex.Replace(Name, "_([a-z0-9])", Function(m) m.Groups(1).Value.ToUpper)
        End Function

        Private Function Mimetyp(Endung As String) As String
            Select Case Endung
                Case "jpg", "jpeg" : Return "image/jpeg"
                Case "png", "gif", "webp", "bmp" : Return "image/" & Endung
                Case "pdf" : Return "application/pdf"
                Case Else : Return "application/octet-stream"
            End Select
        End Function

        Private Function Json(Rohdaten As Byte()) As JObject
            Dim Text As String = Encoding.UTF8.GetString(Rohdaten).Trim
            If Text = "" Then Return New JObject
            Dim T As JToken = JToken.Parse(Text)
            Return If(TypeOf T Is JObject, CType(T, JObject), New JObject(New JProperty("", T)))
        End Function

        Private Function Fehler(Status As Integer, Code As String, Text As String) As String
            Return New JObject(New JProperty("errors", New JArray(New JObject(New JProperty("status", Status.ToString), New JProperty("code", Code),
                New JProperty("title", Text), New JProperty("detail", Text))))).ToString
        End Function

        Private Function NichtGefunden(Tabelle As String, Id As String) As String
            Return Fehler(404, "FRAMEWORK__RESOURCE_NOT_FOUND", "The " & Tabelle & " resource with the following primary key was not found: id(" & Id & ")")
        End Function

        Private Sub Antwort(K As HttpListenerContext, Status As Integer, Text As String)
            K.Response.StatusCode = Status
            If Text <> "" Then
                Dim Daten As Byte() = Encoding.UTF8.GetBytes(Text)
                K.Response.ContentType = "application/json"
                K.Response.ContentLength64 = Daten.Length
                K.Response.OutputStream.Write(Daten, 0, Daten.Length)
            End If
            K.Response.Close()
        End Sub

        Private Function Befehl(Verbindung As MySqlConnection, SQL As String, Werte As Object()) As MySqlCommand
            Dim B As New MySqlCommand(SQL, Verbindung)
            For i As Integer = 0 To Werte.Length - 1
                B.Parameters.AddWithValue("@p" & i.ToString, If(Werte(i), DBNull.Value))
            Next
            Return B
        End Function

        Private Function Ausfuehren(SQL As String, ParamArray Werte As Object()) As Integer
            Using V As New MySqlConnection(Verbindungstext)
                V.Open()
                Return Befehl(V, SQL, Werte).ExecuteNonQuery()
            End Using
        End Function

        Private Function Tabelle1(SQL As String, ParamArray Werte As Object()) As DataTable
            Dim T As New DataTable
            Using V As New MySqlConnection(Verbindungstext)
                V.Open()
                Using A As New MySqlDataAdapter(Befehl(V, SQL, Werte))
                    A.Fill(T)
                End Using
            End Using
            Return T
        End Function

        Private Function Wert1(SQL As String, ParamArray Werte As Object()) As String
            Dim T As DataTable = Tabelle1(SQL, Werte)
            If T.Rows.Count = 0 OrElse IsDBNull(T.Rows(0)(0)) Then Return ""
            Return Convert.ToString(T.Rows(0)(0), CultureInfo.InvariantCulture)
        End Function

#End Region

    End Module

End Namespace
