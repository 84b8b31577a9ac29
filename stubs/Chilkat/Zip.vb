' Working replacement for the Chilkat Zip class the program calls, handed on to
' System.IO.Compression. ZipArchive has no encryption: password-protected archives are refused
' with a LastErrorText instead of being written or read without the password.
Imports System.IO
Imports System.IO.Compression

Namespace Chilkat

    Public Class Zip
        Implements IDisposable

        Public Property EnableEvents As Boolean
        Public Property PasswordProtect As Boolean
        Public Property DecryptPassword As String = ""
        Public ReadOnly Property LastErrorText As String = ""

        Private _zipPath As String
        Private ReadOnly _files As New List(Of String)

        ''' <summary>
        ''' Accepts any unlock code and always returns True, whereas Chilkat checks the code and can
        ''' return False.
        ''' </summary>
        Public Function UnlockComponent(unlockCode As String) As Boolean
            Return True
        End Function

        Public Sub SetPassword(password As String)
            DecryptPassword = password
        End Sub

        Public Function NewZip(zipPath As String) As Boolean
            _zipPath = zipPath
            _files.Clear()
            Return True
        End Function

        ''' <summary>
        ''' saveExtraPath is ignored here, unlike Chilkat, which keeps the fuller path of the entry
        ''' when it is True. WriteZipAndClose stores a file under its bare name and a directory's
        ''' files under the directory name.
        ''' </summary>
        Public Function AppendOneFileOrDir(path As String, saveExtraPath As Boolean) As Boolean
            If Not File.Exists(path) AndAlso Not Directory.Exists(path) Then
                _LastErrorText = "AppendOneFileOrDir: not found: " & path
                Return False
            End If
            _files.Add(path)
            Return True
        End Function

        Public Function WriteZipAndClose() As Boolean
            If PasswordProtect Then
                _LastErrorText = "WriteZipAndClose: password-protected zip files are not supported."
                Return False
            End If
            Try
                Using z = ZipFile.Open(_zipPath, ZipArchiveMode.Create)
                    For Each f In _files
                        If File.Exists(f) Then
                            z.CreateEntryFromFile(f, Path.GetFileName(f))
                        Else
                            For Each sf In Directory.GetFiles(f, "*", SearchOption.AllDirectories)
                                z.CreateEntryFromFile(sf, Path.GetFileName(f) & "/" & sf.Substring(f.Length).TrimStart(Path.DirectorySeparatorChar).Replace(Path.DirectorySeparatorChar, "/"c))
                            Next
                        End If
                    Next
                End Using
                Return True
            Catch ex As Exception
                _LastErrorText = "WriteZipAndClose: " & ex.Message
                Return False
            End Try
        End Function

        Public Function OpenZip(zipPath As String) As Boolean
            If Not File.Exists(zipPath) Then
                _LastErrorText = "OpenZip: not found: " & zipPath
                Return False
            End If
            _zipPath = zipPath
            Return True
        End Function

        ' number of files unzipped, -1 on failure
        Public Function Unzip(dirPath As String) As Integer
            Try
                Dim n = 0
                Using z = ZipFile.OpenRead(_zipPath)
                    For Each e In z.Entries
                        Dim target = Path.GetFullPath(Path.Combine(dirPath, e.FullName))
                        If e.Name = "" Then Directory.CreateDirectory(target) : Continue For
                        Directory.CreateDirectory(Path.GetDirectoryName(target))
                        e.ExtractToFile(target, True)
                        n += 1
                    Next
                End Using
                Return n
            Catch ex As Exception
                _LastErrorText = "Unzip: " & ex.Message
                Return -1
            End Try
        End Function

        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class

End Namespace
