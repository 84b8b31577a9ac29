Imports System.Net
Imports System.Net.Security
Imports System.Net.Sockets
Imports System.Security.Cryptography.X509Certificates
Imports System.Text
Imports System.Threading

' Shop API calls of the program (MdlShopware6Rest*.vb) through the Chilkat replacement, against a
' small TLS server on 127.0.0.1:443 (the program always connects to port 443 with TLS first).
Public Class ChilkatRestTests

    ' self-signed RSA certificate for CN=127.0.0.1 (password "x"), made with openssl for this test
    Private Const ServerPfx As String = "MIIFwwIBAzCCBY0GCSqGSIb3DQEHAaCCBX4EggV6MIIFdjCCAnUGCSqGSIb3DQEHAaCCAmYEggJiMIICXjCCAloGCyqGSIb3DQEMCgEDoIICIjCCAh4GCiqGSIb3DQEJFgGgggIOBIICCjCCAgYwggFvoAMCAQICFEAogY0qyafhXmjVym8OsYdPxyviMA0GCSqGSIb3DQEBCwUAMBQxEjAQBgNVBAMMCTEyNy4wLjAuMTAgFw0yNjEyMTUxNTM3MDRaGA8yMTI2MTEyMTE1MzcwNFowFDESMBAGA1UEAwwJMTI3LjAuMC4xMIGfMA0GCSqGSIb3DQEBAQUAA4GNADCBiQKBgQDcpvMvF/rAz8Rwb/RgWj81peo8pSk9Pr8cBUWsQ+EOFTSXvy7IINL93PJPpbg+P40ODQrBbAYB2K+IT+/QKvPBBaJ+yjX7xxptjxAl1QT8lU5Hba+9ug0nzGX1fL8irDhYH+3q/Xm+UwOIdMocbuOSfQDU5v67Mqivaj4iG+2z8QIDAQABo1MwUTAdBgNVHQ4EFgQU88dWIN5TBCVj/Q87WrOl4i9tgb8wHwYDVR0jBBgwFoAU88dWIN5TBCVj/Q87WrOl4i9tgb8wDwYDVR0TAQH/BAUwAwEB/zANBgkqhkiG9w0BAQsFAAOBgQA6VIIgdsTTTQEB/OxpnIydzUX4/bhxtX1EVd9rZlF8vKob3vyLjxBYbvzKIJ+hwR4cCFS+ocByWA1DElG34+up1UpKk1n3+E4XuiwVbidzt7A/iiyI9/490afVcVzdRegqrw0C28pBIpDTa58wPk6ju+z6u6dynJaoG8n/qpaQgDElMCMGCSqGSIb3DQEJFTEWBBTr6y5c/DS9qvQkMIGgplDnojE7WTCCAvkGCSqGSIb3DQEHAaCCAuoEggLmMIIC4jCCAt4GCyqGSIb3DQEMCgECoIICpjCCAqIwHAYKKoZIhvcNAQwBAzAOBAiqIFAr95Oy0wICCAAEggKAiJnd4lt8NyTK4Ej8v/d1YhgfZvkJJ2YPMiZiw+Cg4gZNn9/Cg1gfRNu2TKZ5GCRl6BkCWXXXKoB218n+0qPUgH1DUryuCfJe8YvqQKTMPieiD70aSHlH8t+n6KV7HkcRHAlj7M/48dBXQKuxWfUytF7tflvs/R4ETucawFGASp/Av06uhw0OUJtZVJrB4aHjVXhVumaHsS7Mn8Y14BlFNt/Rljl0NuWyEWwPqQ/TXB7rjVM5YmaTH0+gNQyrhfjtXzxTewOtMqjs8ZT48mYcIlmQacNUhqF9cfJLQP/dPTdNyi7DOzT5kcifZ71Hg+r3l/o87lPs2/ib2BiCpyrcc+NDqmcYqGBdiuo+4B5JT8fDQ4hsa7f2gNG4HWDIS4ib7xtgixkYyiJuO5ssWHo2ppS2C/yGX2LBvuE+Uk9+FnrSpY8oepyoeLhw5NMTXiRDOzzp23lUp57QqJVyXScroL1xprt026IdTgUbpWOYRboI/X4XxSqLQJFmwwhSPvElNVHSDWCBV4HCj4KuB8eAKf8KqFMdeRRedOC57Q8YzaGypoBZWFUNUAw/+DMBQc6igEK+ASlUCW5ryUZP7s4tVwSH/n4QnMWrRAdCfocFmN2GtMdY0iTgWP/IUqL4g7WK8SLGwqTfFbS0Ny8UmJAh+lSHcnYR9kjJMgcBcjNX48+tE/6MrDjbnXDWQz1HrU8fZe35HZCWBiCAH94HKTBuQKC/Uh+24G4ko1lvp5KdaAHlV1rntWs79W/HOxJn4jEoKYSilv/Ec2xeeM6lQpTRSxpO04kyt00mQX6sqZEkKeDKsM5+XEXRhWZ7sXM8nOwhlSHa6mtV1aGQzCV3b/E7GjElMCMGCSqGSIb3DQEJFTEWBBTr6y5c/DS9qvQkMIGgplDnojE7WTAtMCEwCQYFKw4DAhoFAAQUyy2vRXhTV7ogiItg9Ur/e9m31DQECDQ9Y/OAxVvs"

    ' Minimal HTTPS server: one request per connection; Antwort(requestLine, body) gives status and body.
    Private Class TestShop
        Implements IDisposable
        ''' <summary>
        ''' Every request received, stored as its header block, a blank line and its body. The
        ''' server thread adds to it while the test reads it, so both sides lock on the list itself.
        ''' </summary>
        Public ReadOnly Anfragen As New List(Of String)
        ''' <summary>
        ''' Only one TestShop can hold the loopback port at a time. Each test opens it with Using,
        ''' so the port is freed before the next test starts its own.
        ''' </summary>
        Private ReadOnly Listener As New TcpListener(IPAddress.Loopback, 443)
        Private ReadOnly Antwort As Func(Of String, String, KeyValuePair(Of Integer, String))

        ''' <summary>
        ''' The listener is started before the serving thread exists. A client that connects right
        ''' after construction then waits in the accept backlog instead of being refused.
        ''' </summary>
        Public Sub New(antwort As Func(Of String, String, KeyValuePair(Of Integer, String)))
            Me.Antwort = antwort
            Dim cert As New X509Certificate2(Convert.FromBase64String(ServerPfx), "x")
            ' ReuseAddress lets the next test bind port 443 again while sockets from the previous
            ' listener may still be in TIME_WAIT.
            Listener.Server.SetSocketOption(SocketOptionLevel.Socket, SocketOptionName.ReuseAddress, True)
            Listener.Start()
            ' A background thread stays blocked in AcceptTcpClient until Dispose, and it does not
            ' keep the test process alive.
            Dim t As New Thread(Sub() Bedienen(cert)) With {.IsBackground = True}
            t.Start()
        End Sub

        Private Sub Bedienen(cert As X509Certificate2)
            Do
                Dim c As TcpClient
                Try
                    ' Dispose stops the listener, which makes this call throw. The catch below is
                    ' the thread's only way out of the loop.
                    c = Listener.AcceptTcpClient()
                Catch
                    Exit Sub
                End Try
                Try
                    Using c
                        Using ssl As New SslStream(c.GetStream())
                            ssl.AuthenticateAsServer(cert)
                            ' roh collects the raw bytes. kopfEnde is the position of the CRLF
                            ' CRLF that ends the header, and it stays -1 until that is found.
                            Dim roh As New List(Of Byte), buf(8191) As Byte, kopfEnde = -1
                            Do While kopfEnde < 0
                                Dim n = ssl.Read(buf, 0, buf.Length)
                                ' If the client closes before a full header has arrived, kopfEnde
                                ' stays -1. Substring(0, -1) below then throws, and the outer
                                ' catch drops the connection.
                                If n <= 0 Then Exit Do
                                roh.AddRange(buf.Take(n))
                                ' The whole buffer is decoded again after each read. The character
                                ' index found here is later used as a byte offset, which matches
                                ' as long as the header bytes are single-byte characters.
                                kopfEnde = Encoding.UTF8.GetString(roh.ToArray()).IndexOf(vbCrLf & vbCrLf)
                            Loop
                            Dim kopf = Encoding.UTF8.GetString(roh.ToArray()).Substring(0, kopfEnde)
                            ' The header is matched case-insensitively, and 15 is the length of
                            ' "content-length:". For example, "Content-Length: 42" gives " 42",
                            ' which becomes 42. Without the header, FirstOrDefault gives 0 and the
                            ' body is empty.
                            Dim laenge = kopf.Split({vbCrLf}, StringSplitOptions.None).Where(Function(z) z.ToLower.StartsWith("content-length:")).Select(Function(z) CInt(z.Substring(15).Trim)).FirstOrDefault()
                            ' Reading continues until the header, the 4 separator bytes and the
                            ' body are all in. For example, kopfEnde 120 and laenge 42 need 166
                            ' bytes.
                            Do While roh.Count < kopfEnde + 4 + laenge
                                Dim n = ssl.Read(buf, 0, buf.Length)
                                If n <= 0 Then Exit Do
                                roh.AddRange(buf.Take(n))
                            Loop
                            Dim body = Encoding.UTF8.GetString(roh.Skip(kopfEnde + 4).ToArray())
                            SyncLock Anfragen
                                Anfragen.Add(kopf & vbCrLf & vbCrLf & body)
                            End SyncLock
                            ' The callback gets only the request line, such as "POST
                            ' /api/oauth/token HTTP/1.1", plus the body, so each test chooses its
                            ' reply by path.
                            Dim a = Antwort(kopf.Split({vbCrLf}, StringSplitOptions.None)(0), body)
                            Dim b = Encoding.UTF8.GetBytes(a.Value)
                            ' The exact Content-Length and Connection: close let the client read
                            ' the whole body and then expect nothing more on this socket. This
                            ' matches the rule of one request per connection.
                            Dim r = Encoding.ASCII.GetBytes("HTTP/1.1 " & a.Key & " X" & vbCrLf & "Content-Type: application/json" & vbCrLf &
                                                            "Content-Length: " & b.Length & vbCrLf & "Connection: close" & vbCrLf & vbCrLf)
                            ssl.Write(r, 0, r.Length)
                            ssl.Write(b, 0, b.Length)
                        End Using
                    End Using
                Catch
                    ' the program's Connect only opens and closes a socket
                End Try
            Loop
        End Sub

        ''' <summary>
        ''' Counts the stored requests whose text contains teil. Callers end teil with a space, so
        ''' "POST /api/product-manufacturer " matches only that exact path and not a longer one.
        ''' </summary>
        Public Function Anzahl(teil As String) As Integer
            SyncLock Anfragen
                Return Anfragen.Where(Function(a) a.Contains(teil)).Count()
            End SyncLock
        End Function

        Public Sub Dispose() Implements IDisposable.Dispose
            Listener.Stop()
        End Sub
    End Class

    ''' <summary>
    ''' Answers 200 with the fixed bearer token "tok1", whatever the request was.
    ''' </summary>
    Private Shared Function Token(requestLine As String, body As String) As KeyValuePair(Of Integer, String)
        Return New KeyValuePair(Of Integer, String)(200, "{""token_type"":""Bearer"",""expires_in"":600,""access_token"":""tok1""}")
    End Function

    ' settings as the program keeps them (APPPARAMETER); the token expiry as the program's start sets it
    Public Sub New()
        NeueDatenbank()
        ' The address has no port, so https goes to 443, where TestShop listens.
        FBSetProgrammParameter("SHOPADRESSE", FBProgramParameterType.STRING, "https://127.0.0.1")
        FBSetProgrammParameter("APIUsername", FBProgramParameterType.STRING, "admin")
        FBSetProgrammParameter("APIPassword", FBProgramParameterType.PASSWORD, "geheim")
        FBSetProgrammParameter("HTAccessUse", FBProgramParameterType.BOOLEAN, False)
        ' Emptied so that later reads do not get values held over from an earlier test.
        FBHashProgrammParameter.Clear()
        ' Because this time lies in the past, the first API call in each test has to request a
        ' token from TestShop.
        Shopware6_ExpireToken = DateAdd(DateInterval.Hour, -2, Now)
        SWApiVersion = ""
    End Sub

    <Fact>
    Public Sub Token_und_Hersteller_anlegen_gehen_mit_Bearer_ueber_TLS()
        ' Token requests get a token. Every other request gets 204 with an empty body.
        Using shop As New TestShop(Function(zeile, body) If(zeile.Contains("/api/oauth/token"), Token(zeile, body), New KeyValuePair(Of Integer, String)(204, "")))
            Assert.True(Shopware6_APIGetAccessToken(0))
            Assert.Equal("tok1", Shopware6_AccessToken)
            ' Single also checks that exactly one token request was sent.
            Dim tokenAnfrage = shop.Anfragen.Single(Function(a) a.StartsWith("POST /api/oauth/token "))
            ' the real password goes out; only the log copy is masked
            Assert.Contains("""password"":""geheim""", tokenAnfrage)
            Assert.Contains("""client_id"":""administration""", tokenAnfrage)

            Dim Feldliste As New SortedDictionary(Of String, Object) From {{"s_id", "0123456789abcdef0123456789abcdef"}, {"s_link", "https://hersteller.example"}}
            ' An empty return means the insert succeeded. The 403 test shows "!" as the failure
            ' result.
            Assert.Equal("", Shopware6_Manufacturer_Insert(Feldliste))
            Dim anlage = shop.Anfragen.Single(Function(a) a.StartsWith("POST /api/product-manufacturer "))
            Assert.Contains("Authorization: Bearer tok1", anlage)
            Assert.Contains("""id"":""0123456789abcdef0123456789abcdef""", anlage)
            ' The request carries a name even though Feldliste supplies none.
            Assert.Contains("""name"":""SHOPCONNECTFLEX6_DUMMY""", anlage)
        End Using
    End Sub

    <Fact>
    Public Sub Hersteller_anlegen_mit_403_wird_dreimal_versucht_und_meldet_Fehler()
        Using shop As New TestShop(Function(zeile, body) If(zeile.Contains("/api/oauth/token"), Token(zeile, body),
                                       New KeyValuePair(Of Integer, String)(403, "{""errors"":[{""status"":""403"",""title"":""Forbidden""}]}")))
            Dim Feldliste As New SortedDictionary(Of String, Object) From {{"s_link", "https://hersteller.example"}}
            Assert.Equal("!", Shopware6_Manufacturer_Insert(Feldliste))
            ' Three 403 replies in a row mean exactly three POSTs: the call retries, then gives up
            ' with "!".
            Assert.Equal(3, shop.Anzahl("POST /api/product-manufacturer "))
        End Using
    End Sub

    <Fact>
    Public Sub Token_mit_falschen_Zugangsdaten_gibt_False()
        ' Every request, the token request included, is answered with 401.
        Using shop As New TestShop(Function(zeile, body) New KeyValuePair(Of Integer, String)(401,
                                       "{""errors"":[{""code"":""6"",""status"":""401"",""title"":""Unauthorized"",""detail"":""The user credentials were incorrect.""}]}"))
            Assert.False(Shopware6_APIGetAccessToken(0))
            ' Exactly one token request is made, so a 401 there is not retried.
            Assert.Equal(1, shop.Anzahl("POST /api/oauth/token "))
        End Using
    End Sub

    <Fact>
    Public Sub JsonObjectZusammenstellen_baut_verschachteltes_Produkt()
        ' The key prefixes set the JSON type. s_ gives a string, i_ a number, b_ with "1" gives
        ' true, z_ turns "12,50" into 12.50, n_ gives null, and "@1234" is stripped. [n] indexes
        ' an array, a dot nests an object, and snake_case becomes camelCase, with
        ' product_manufacturer_id becoming manufacturerId.
        Dim Feldliste As New SortedDictionary(Of String, Object) From {
            {"s_productNumber", "A-100"}, {"s_product_manufacturer_id", "m1"}, {"i_stock", "5"}, {"b_active", "1"},
            {"z_price[0].net", "12,50"}, {"s_categories[0].id", "c1"}, {"s_categories[1].id", "c2"},
            {"s_customFields.farbe", "rot"}, {"n_tax_id", "x"}, {"@1234s_meta_title", "Titel"}, {"s_custom_search_keywords", "rot,blau"}}
        ' Emit gives compact JSON without spaces, so the Contains checks can match exact
        ' fragments.
        Dim Json = Shopware6_JsonObjectZusammenstellen("PRODUCT", New Chilkat.JsonObject, Feldliste).Emit()
        Assert.Contains("""productNumber"":""A-100""", Json)
        Assert.Contains("""manufacturerId"":""m1""", Json)
        Assert.Contains("""stock"":5", Json)
        Assert.Contains("""active"":true", Json)
        Assert.Contains("""price"":[{""net"":12.50}]", Json)
        Assert.Contains("""categories"":[{""id"":""c1""},{""id"":""c2""}]", Json)
        Assert.Contains("""customFields"":{""farbe"":""rot""}", Json)
        Assert.Contains("""taxId"":null", Json)
        Assert.Contains("""metaTitle"":""Titel""", Json)
        Assert.Contains("""customSearchKeywords"":[""rot"",""blau""]", Json)
    End Sub

End Class
