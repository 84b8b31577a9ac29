' Stand-in for the CryptSharp library, which cannot be had: the one member the program calls,
' handing on to BCrypt.Net-Next (the shop keeps its API secrets as bcrypt hashes).

Namespace CryptSharp

    Public Class Crypter
        ''' <summary>True when password matches the bcrypt hash cryptedPassword.</summary>
        Public Shared Function CheckPassword(password As String, cryptedPassword As String) As Boolean
            Return Global.BCrypt.Net.BCrypt.Verify(password, cryptedPassword)
        End Function
    End Class

End Namespace
