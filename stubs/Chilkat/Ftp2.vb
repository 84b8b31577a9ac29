' Working replacement for the Chilkat Ftp2 class the program calls, handed on to FtpWebRequest.
' The remote directory is kept here ("/" is the login directory); AuthTls and Ssl both turn on
' FtpWebRequest's TLS (it speaks explicit AUTH TLS only).
Imports System.IO
Imports System.Net

Namespace Chilkat

    Public Class Ftp2
        Implements IDisposable

        Public Event OnPercentDone(sender As Object, args As PercentDoneEventArgs)
        Public Event OnAbortCheck(sender As Object, args As AbortCheckEventArgs)
        Public Event OnBeginDownloadFile(sender As Object, args As FtpTreeEventArgs)
        Public Event OnEndDownloadFile(sender As Object, args As FtpTreeEventArgs)
        Public Event OnBeginUploadFile(sender As Object, args As FtpTreeEventArgs)
        Public Event OnEndUploadFile(sender As Object, args As FtpTreeEventArgs)
        Public Event OnDownloadRate(sender As Object, args As DataRateEventArgs)
        Public Event OnUploadRate(sender As Object, args As DataRateEventArgs)
        Public Event OnVerifyDeleteDir(sender As Object, args As FtpTreeEventArgs)
        Public Event OnVerifyDeleteFile(sender As Object, args As FtpTreeEventArgs)
        Public Event OnVerifyDownloadDir(sender As Object, args As FtpTreeEventArgs)
        Public Event OnVerifyUploadDir(sender As Object, args As FtpTreeEventArgs)
        Public Event OnTaskCompleted(sender As Object, args As TaskCompletedEventArgs)

        Public Property Hostname As String = ""
        Public Property Username As String = ""
        Public Property Password As String = ""
        Public Property Port As Integer = 21
        Public Property Passive As Boolean = True
        Public Property Ssl As Boolean
        Public Property AuthTls As Boolean
        Public Property IdleTimeoutMs As Integer = 60000
        Public Property HeartbeatMs As Integer
        Public Property EnableEvents As Boolean
        ''' <summary>
        ''' RestartNext and HeartbeatMs are stored but never read in this stub, so setting
        ''' RestartNext does not resume the next transfer as it does in Chilkat.
        ''' </summary>
        Public Property RestartNext As Boolean
        Public ReadOnly Property IsConnected As Boolean
        Public ReadOnly Property ConnectFailReason As Integer
        Public ReadOnly Property LastErrorText As String = ""

        Private _dir As String = "/"
        Private _list As New List(Of String())   ' name, permissions, size, date, isDir

        Public Function UnlockComponent(unlockCode As String) As Boolean
            Return True
        End Function

        Private Function Req(path As String, method As String) As FtpWebRequest
            Dim r = CType(WebRequest.Create("ftp://" & Hostname & ":" & Port & "/" & path.TrimStart("/"c)), FtpWebRequest)
            r.Method = method
            r.Credentials = New NetworkCredential(Username, Password)
            r.UsePassive = Passive
            ' Chilkat's Ssl means implicit TLS from the start of the connection, but here it gives
            ' the same explicit AUTH TLS as AuthTls, so a server that only speaks implicit TLS
            ' will fail.
            r.EnableSsl = Ssl Or AuthTls
            r.Timeout = IdleTimeoutMs
            r.ReadWriteTimeout = IdleTimeoutMs
            r.KeepAlive = True
            Return r
        End Function

        Private Function Abs(name As String) As String
            If name.StartsWith("/") Then Return name
            Return _dir.TrimEnd("/"c) & "/" & name
        End Function

        Private Function Run(path As String, method As String, Optional ByRef text As String = Nothing) As Boolean
            Try
                Using resp = CType(Req(path, method).GetResponse(), FtpWebResponse)
                    Using sr As New StreamReader(resp.GetResponseStream())
                        text = sr.ReadToEnd()
                    End Using
                End Using
                _LastErrorText = ""
                Return True
            Catch ex As Exception
                _LastErrorText = method & " " & path & ": " & ex.Message
                Return False
            End Try
        End Function

        Public Function Connect() As Boolean
            _IsConnected = False
            If Hostname = "" Then _ConnectFailReason = 1 : _LastErrorText = "Connect: empty hostname" : Return False
            _dir = "/"
            ' Unlike Chilkat, no control session is kept: Connect only checks that one PWD request
            ' succeeds, and every later call opens its own request. IsConnected is just a flag,
            ' and any failure without 530 in its message gives reason 7, with no separate DNS or
            ' timeout codes.
            If Not Run("/", WebRequestMethods.Ftp.PrintWorkingDirectory) Then
                _ConnectFailReason = If(_LastErrorText.Contains("530"), 301, 7)
                Return False
            End If
            _ConnectFailReason = 0
            _IsConnected = True
            Return True
        End Function

        Public Function Disconnect() As Boolean
            _IsConnected = False
            Return True
        End Function

        Public Sub Dispose() Implements IDisposable.Dispose
            _IsConnected = False
        End Sub

        Public Function GetCurrentRemoteDir() As String
            Return _dir
        End Function

        Public Function ChangeRemoteDir(dir As String) As Boolean
            Dim target = If(dir = "..", _dir.Substring(0, Math.Max(1, _dir.TrimEnd("/"c).LastIndexOf("/"c))), Abs(dir))
            Dim text As String = Nothing
            ' The directory is checked with a LIST request instead of CWD. A folder that exists
            ' but cannot be listed is therefore refused here, and the server's own working
            ' directory never changes.
            If Not Run(target.TrimEnd("/"c) & "/", WebRequestMethods.Ftp.ListDirectoryDetails, text) Then Return False
            _dir = If(target.Length > 1, target.TrimEnd("/"c), "/")
            Return True
        End Function

        Public Function CreateRemoteDir(dir As String) As Boolean
            Return Run(Abs(dir), WebRequestMethods.Ftp.MakeDirectory)
        End Function

        Public Function DeleteRemoteFile(filename As String) As Boolean
            Return Run(Abs(filename), WebRequestMethods.Ftp.DeleteFile)
        End Function

        Public Function RenameRemoteFile(existingFilename As String, newFilename As String) As Boolean
            Try
                Dim r = Req(Abs(existingFilename), WebRequestMethods.Ftp.Rename)
                r.RenameTo = newFilename
                r.GetResponse().Close()
                Return True
            Catch ex As Exception
                _LastErrorText = "Rename " & existingFilename & ": " & ex.Message
                Return False
            End Try
        End Function

        ' read from the directory listing (Mono's FtpWebRequest sends SIZE in ASCII mode, which servers refuse)
        Public Function GetSizeByName64(filename As String) As Long
            Dim full = Abs(filename)
            Dim entries = Listing(full.Substring(0, full.LastIndexOf("/"c) + 1))
            Dim e = entries?.FirstOrDefault(Function(x) x(0) = full.Substring(full.LastIndexOf("/"c) + 1))
            If e Is Nothing Then
                If entries IsNot Nothing Then _LastErrorText = "GetSizeByName: not found: " & full
                Return -1
            End If
            Return CLng(e(2))
        End Function

        Public Function GetSizeByName(filename As String) As Integer
            Return CInt(Math.Min(GetSizeByName64(filename), Integer.MaxValue))
        End Function

        ' --- listings (unix "ls -l" lines) ---
        Public Function GetDirCount() As Integer
            Dim entries = Listing(_dir.TrimEnd("/"c) & "/")
            If entries Is Nothing Then Return -1
            _list = entries
            Return _list.Count
        End Function

        Private Function Listing(dir As String) As List(Of String())
            Dim text As String = Nothing
            If Not Run(dir, WebRequestMethods.Ftp.ListDirectoryDetails, text) Then Return Nothing
            Dim result As New List(Of String())
            For Each line In text.Split({vbCr, vbLf}, StringSplitOptions.RemoveEmptyEntries)
                Dim f = line.Split(New Char() {" "c}, 9, StringSplitOptions.RemoveEmptyEntries)
                If f.Length < 9 OrElse f(8) = "." Then Continue For
                result.Add({f(8), f(0), f(4), f(5) & " " & f(6) & " " & f(7), CStr(f(0).StartsWith("d"))})
            Next
            Return result
        End Function

        Public Function GetFilename(index As Integer) As String
            Return _list(index)(0)
        End Function

        Public Function GetIsDirectory(index As Integer) As Boolean
            Return CBool(_list(index)(4))
        End Function

        Public Function GetPermissions(index As Integer) As String
            Return _list(index)(1)
        End Function

        Public Function GetSize(index As Integer) As Integer
            Return CInt(Math.Min(CLng(_list(index)(2)), Integer.MaxValue))
        End Function

        Public Function GetLastModifiedTime(index As Integer) As Date
            Dim d As Date
            Dim s = _list(index)(3)
            If Date.TryParseExact(s, {"MMM d HH:mm", "MMM dd HH:mm"}, Globalization.CultureInfo.InvariantCulture, Globalization.DateTimeStyles.AllowWhiteSpaces, d) Then
                If d > Now Then d = d.AddYears(-1)
                Return d
            End If
            ' If neither ls date form matches, the default Date value is returned, not an error.
            Date.TryParseExact(s, {"MMM d yyyy", "MMM dd yyyy"}, Globalization.CultureInfo.InvariantCulture, Globalization.DateTimeStyles.AllowWhiteSpaces, d)
            Return d
        End Function

        ' --- transfers ---
        Public Function PutFile(localPath As String, remotePath As String) As Boolean
            Dim remote = Abs(remotePath)
            Try
                Dim size = New FileInfo(localPath).Length
                If EnableEvents Then RaiseEvent OnBeginUploadFile(Me, New FtpTreeEventArgs With {.Path = remote, .NumBytes = size})
                Dim r = Req(remote, WebRequestMethods.Ftp.UploadFile)
                r.ContentLength = size
                Using src = File.OpenRead(localPath), dst = r.GetRequestStream()
                    If Not Copy(src, dst, size, False) Then Return False
                End Using
                r.GetResponse().Close()
                If EnableEvents Then RaiseEvent OnEndUploadFile(Me, New FtpTreeEventArgs With {.Path = remote, .NumBytes = size})
                Return True
            Catch ex As Exception
                _LastErrorText = "PutFile " & localPath & " -> " & remote & ": " & ex.Message
                Return False
            End Try
        End Function

        Public Function GetFile(remotePath As String, localPath As String) As Boolean
            Dim remote = Abs(remotePath)
            Try
                Dim size = GetSizeByName64(remote)
                If EnableEvents Then RaiseEvent OnBeginDownloadFile(Me, New FtpTreeEventArgs With {.Path = remote, .NumBytes = size})
                Using resp = Req(remote, WebRequestMethods.Ftp.DownloadFile).GetResponse(), src = resp.GetResponseStream(), dst = File.Create(localPath)
                    If Not Copy(src, dst, size, True) Then Return False
                End Using
                If EnableEvents Then RaiseEvent OnEndDownloadFile(Me, New FtpTreeEventArgs With {.Path = remote, .NumBytes = size})
                Return True
            Catch ex As Exception
                _LastErrorText = "GetFile " & remote & " -> " & localPath & ": " & ex.Message
                Return False
            End Try
        End Function

        ' copies with progress, rate and abort-check events
        Private Function Copy(src As IO.Stream, dst As IO.Stream, size As Long, download As Boolean) As Boolean
            Dim buf(65535) As Byte
            Dim total As Long = 0
            Dim sw = Stopwatch.StartNew()
            Do
                Dim n = src.Read(buf, 0, buf.Length)
                If n <= 0 Then Exit Do
                dst.Write(buf, 0, n)
                total += n
                If EnableEvents Then
                    Dim rate As New DataRateEventArgs With {.ByteCount = total, .BytesPerSec = CInt(total / Math.Max(0.001, sw.Elapsed.TotalSeconds))}
                    If download Then RaiseEvent OnDownloadRate(Me, rate) Else RaiseEvent OnUploadRate(Me, rate)
                    If size > 0 Then RaiseEvent OnPercentDone(Me, New PercentDoneEventArgs With {.PercentDone = CInt(100L * total \ size)})
                    Dim ab As New AbortCheckEventArgs
                    RaiseEvent OnAbortCheck(Me, ab)
                    If ab.Abort Then _LastErrorText = "Aborted by application." : Return False
                End If
            Loop
            Return True
        End Function
    End Class

End Namespace
