' Declares shared data shapes that carry no behaviour of their own. They cover a JSON type tag
' with a key/value holder, pairings of a field name with a Chilkat JSON object or array, SMTP
' settings for feedback mail, an FTP directory entry, FTP and HTTP login data, SSH tunnel settings
' and an upload outcome code. FeedbackReceiver is the single module-level instance declared here.
Imports FirebirdSql.Data.FirebirdClient
Imports ShopConnectFlex6.mdlFBDatenbank
''' <summary>
''' Each value is numbered explicitly, so the integer behind a type stays fixed even if members are
''' reordered.
''' </summary>
Public Enum JsonFeldTypEnum
    [STRING] = 0
    NUMBER = 1
    INT = 2
    BOOL = 3
    ARRAY = 4
End Enum


#Region "Arrays"
''' <summary>
''' Pairs a key with a value typed as Object and a tag from JsonFeldTypEnum.
''' </summary>
Structure JsonWerteStrukt
    Dim JsonFeldTyp As JsonFeldTypEnum
    Dim JSonKey As String
    Dim JSonValue As Object
End Structure

Structure ChilkatJSonObjectFeldNameInhaltStrukt
    Dim JsonFeldname As String
    Dim JSonobjekt As Chilkat.JsonObject
End Structure
Structure ChilkatJSonArrayFeldNameInhaltStrukt
    Dim JsonFeldname As String
    Dim JSonArray As Chilkat.JsonArray
End Structure
#End Region

Module mdlFeedback

    ''' <summary>
    ''' FeedbackReceiver is a structure, so assigning it elsewhere makes a copy; changes must be
    ''' written to this field to be seen by others.
    ''' </summary>
    Public FeedbackReceiver As FeedbackStruct

    Public Structure FeedbackStruct
        Dim SMTPAbsender As String
        Dim SMTPPort As Integer
        Dim SMTPEmpfaenger As String
        Dim SMTPAuthPassword As String
        Dim SMTPAuthUser As String
        Dim SMTPServer As String
        Dim SMTPEnableSSL As Boolean
    End Structure
End Module

' *-----------------------------------------------------------------------------------------*
' Structure für das Speichern der FileObjects
' *-----------------------------------------------------------------------------------------*

Public Structure Chilkat_FTPDatei_struktur
    Public FullFileName As String
    Public Pathname As String
    Public Filename As String
    Public FileLength As Long
    Public Permissions As String
    Public IsDirectory As Boolean
    Public LastWriteTime As Date
End Structure

' *-----------------------------------------------------------------------------------------*
' Structure für das Speichern der Login-Daten eines FTP-Zugangs
' *-----------------------------------------------------------------------------------------*

Structure Chilkat_FTPZugang_Struktur
    Dim FTP_Benutzername As String
    Dim FTP_Kennwort As String
    Dim FTP_Ordneradresse As System.Uri
    Dim FTP_Rootfolder As String
    Dim FTP_UsePassive As Boolean
    Dim FTP_Hostname As String
    Dim FTP_Port As Integer
    Dim FTP_SSLArt As String
    Dim FTP_TimeOut As Integer
    Dim FTP_SSH As Boolean

End Structure

' *-----------------------------------------------------------------------------------------*
' Structure für das Speichern der Login-Daten zur Shopadresse
' *-----------------------------------------------------------------------------------------*


Structure Chilkat_HTTPDaten_Struktur
    Dim Shopadresse As String
    Dim APIUser As String
    Dim APIPassword As String
    Dim UseDigestAuth As Boolean
    Dim UseBasicAuth As Boolean
End Structure

Structure Chilkat_SSHTunnel_Struktur
    Dim SSHTunnelUsername As String
    Dim SSHTunnelPassword As String
    Dim SSHTunnelHost As String
    Dim SSHTunnelListenIP As String
    Dim SSHTunnelRemotePort As Integer
    Dim SSHTunnelPort As Integer
    Dim SSHTunnelLocalPort As Integer
End Structure

''' <summary>
''' empty is 0, the enum's default value, so an unset result reads as empty rather than success or
''' error.
''' </summary>
Public Enum Chilkat_Upload_Result
    empty = 0
    sourcenotfound = 1
    success = 2
    existing = 3
    [error] = 4
End Enum
