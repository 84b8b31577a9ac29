#Region "Option/Imports"
Option Explicit On
Option Strict Off

Imports System.Data.OleDb
Imports System.Runtime.InteropServices
Imports System.Security.Cryptography.MD5
Imports System.Security.Cryptography.X509Certificates
Imports System.Net.Sockets
Imports System.Web
Imports System.Drawing
Imports System.Text

#End Region

Partial Module MdlSCSWFlex6
#Region "WooCommerce3"
#End Region
#Region "Shopware6"
    ''' <summary>
    ''' Ersetzt alle unerlaubten Zeichen im übergebenen String zu nicht vorhandenen Zeichen gemäss dem Leitfaden zur korrekten Benamsung von Zieldatein, also in etwa nach dieser Vorstellung: A-Za-z0-9
    ''' </summary>
    ''' <param name="Zielname">Der gewünschte Zieldateiname, der überprüft werden soll</param>
    ''' <returns>Der nun 100% URL freundliche Dateizielpfad</returns>
    Public Function ZielNameKorrektur(ByVal Zielname As String) As String
        ' Removes path, wildcard, quote, bracket and line-break characters outright rather than
        ' mapping them, so "a/b" becomes "ab" and not "a-b".
        Zielname = Zielname.Replace("/", "")                'Schrägstrich
        Zielname = Zielname.Replace("\", "")                'Rückwärts-Schrägstrich
        Zielname = Zielname.Replace(":", "")                'Doppelpunkt
        Zielname = Zielname.Replace("*", "")                'Sternchen
        Zielname = Zielname.Replace("?", "")                'Fragezeichen
        Zielname = Zielname.Replace(Chr(34), "")            'Hochkommata
        Zielname = Zielname.Replace("<", "")                'Kleiner als
        Zielname = Zielname.Replace(">", "")                'Grösser als
        Zielname = Zielname.Replace("|", "")                'Senkrechter Strich
        Zielname = Zielname.Replace("(", "")                '(Klammer
        Zielname = Zielname.Replace(")", "")                ')Klammer
        Zielname = Zielname.Replace(",", "")                'Komma
        Zielname = Zielname.Replace("+", "")                'Pluszeichen
        Zielname = Zielname.Replace("&", "")                'kommerzielles UND
        Zielname = Zielname.Replace(vbCr, "")               'Wagenrücklauf
        Zielname = Zielname.Replace(vbLf, "")               'Zeilenvorschub
        ' Umlauts, sharp s, superscripts and the micro sign are spelled out before the
        ' allowed-character pass below. Without this, "Müller" would end up as "M-ller" instead of
        ' "Mueller".
        Zielname = Zielname.Replace("ü", "ue")              'Sonderzeichen Umlaute, deutsch
        Zielname = Zielname.Replace("ö", "oe")
        Zielname = Zielname.Replace("ä", "ae")
        Zielname = Zielname.Replace("Ü", "UE")
        Zielname = Zielname.Replace("Ö", "OE")
        Zielname = Zielname.Replace("Ä", "AE")
        Zielname = Zielname.Replace("ß", "ss")              'Sonderzeichen scharfes S, deutsch
        Zielname = Zielname.Replace("²", "2")               'Hochstellung 2
        Zielname = Zielname.Replace("³", "3")               'Hochstellung 3
        Zielname = Zielname.Replace("µ", "micro")           'Mikrometer
        ' CleanFilename runs after the explicit replacements, so it only sees characters the list
        ' above has not already removed or spelled out.
        Zielname = CleanFilename(Zielname, "_")             'Alles was nicht im Dateinamen vorkommen darf
        ' Spaces are turned into underscores only after CleanFilename, so they reach this step
        ' unchanged. The following Replacestr then merges doubled underscores, e.g. "a  b" becomes
        ' "a__b" and then "a_b".
        Zielname = Zielname.Replace(" ", "_")               'Leerzeichen in Unterstriche
        Zielname = Replacestr(Zielname, "__", "_")
        ' The whitelist is ASCII letters, digits and underscore only. Anything else still left at
        ' this point, such as "é" or "-" itself, is handled by the loop below.
        Dim strErlaubt As String = "0123456789ABCDEFGHIJKLMNOPQRSTUVWXYZabcdefghijklmnopqrstuvwxyz_"
        ' Each disallowed character is replaced with "-" at every position at once. The
        ' replacement has the same length, so Len and the index i stay valid while the string
        ' changes. Example: "Café" reaches i=4, "é" is not in strErlaubt, and the result is
        ' "Caf-".
        For i As Integer = 1 To Len(Zielname)
            Dim c As String = Mid(Zielname, i, 1)
            If InStr(strErlaubt, c) = 0 Then Zielname = Zielname.Replace(c, "-")
        Next
        Return Zielname
    End Function
    ''' <summary>
    ''' Makes sure the MySQL table CS_SC6 exists with all columns, indexes and collation, and
    ''' records schema version 4 in the program parameters. Returns False and writes an error log
    ''' entry as soon as any step fails.
    ''' </summary>
    Public Function Shopware6_Check_CS_SC6_Table() As Boolean
        Dim str As String
        Dim bool As Boolean
        Dim lngCS_SC6versionFB As Integer

        ' The stored schema version decides whether the full check below runs at all. Only version
        ' 4 together with an existing table skips it.
        lngCS_SC6versionFB = FBGetProgrammParameter("CS_SC6VERSION", FBProgramParameterType.INTEGER, "APPPARAMETER", Nothing)
        bool = MySQLExistsTable("CS_SC6")
        ' Select Case True takes the first case whose expression is True. Any other version, or a
        ' missing table, falls through to the create-and-repair branch.
        Select Case True
            Case lngCS_SC6versionFB = 4 And bool
                Protokoll.WriteEntryProcedure("Die Datenbanktabelle CS_SC6 existiert und hat die richtige Versionnummer.", 10)
            Case Else
                ' The complete CREATE TABLE only runs for a missing table. An existing table of an
                ' older version instead gets its missing columns added one by one by the checks
                ' that follow.
                If Not bool Then
                    If Not MySQLExecuteSQLNonQuery(
                        "CREATE TABLE CS_SC6 (" &
                        " csid varchar(32) NOT NULL," &
                        " swtable varchar(50)," &
                        " swid varchar(32)," &
                        " bptable varchar(50)," &
                        " bpid integer," &
                        " bpaspid integer," &
                        " bpswid varchar(32)," &
                        " reference varchar(250)," &
                        " swversionid varchar(32)," &
                        " created_at timestamp," &
                        " changetime timestamp NOT NULL DEFAULT CURRENT_TIMESTAMP ON UPDATE CURRENT_TIMESTAMP," &
                        " PRIMARY KEY(csid)" &
                        ") ENGINE = InnoDB;", False) Then
                        str = "Fehler beim Erstellen der eigenen CS_SC6 Datenbanktabelle"
                        GoTo Fehler
                    End If
                End If
                ' Every column is created only if MySQLFieldExists reports it missing, so running
                ' this branch again on a complete table changes nothing. The first failure jumps
                ' to Fehler, and the columns after it are not attempted.
                If Not MySQLFieldExists("CS_SC6", "csid") Then
                    If Not MySQLCreateTableField("CS_SC6", "csid", MySQLFeldtypen.VARCHAR, False, True, 32, False, False) Then
                        str = "Fehler beim Erstellen des Feldes: csid in der Tabelle CS_SC6"
                        GoTo Fehler
                    End If
                End If
                If Not MySQLFieldExists("CS_SC6", "swtable") Then
                    If Not MySQLCreateTableField("CS_SC6", "swtable", MySQLFeldtypen.VARCHAR, False, True, 50, False, False) Then
                        str = "Fehler beim Erstellen des Feldes: swtable in der Tabelle CS_SC6"
                        GoTo Fehler
                    End If
                End If
                If Not MySQLFieldExists("CS_SC6", "swid") Then
                    If Not MySQLCreateTableField("CS_SC6", "swid", MySQLFeldtypen.VARCHAR, False, True, 32, False, False) Then
                        str = "Fehler beim Erstellen des Feldes: swid in der Tabelle CS_SC6"
                        GoTo Fehler
                    End If
                End If
                If Not MySQLFieldExists("CS_SC6", "bptable") Then
                    If Not MySQLCreateTableField("CS_SC6", "bptable", MySQLFeldtypen.VARCHAR, False, True, 50, False, False) Then
                        str = "Fehler beim Erstellen des Feldes: bptable in der Tabelle CS_SC6"
                        GoTo Fehler
                    End If
                End If
                If Not MySQLFieldExists("CS_SC6", "bpid") Then
                    If Not MySQLCreateTableField("CS_SC6", "bpid", MySQLFeldtypen.BIGINT, False, True, 50, False, False) Then
                        str = "Fehler beim Erstellen des Feldes: bpid in der Tabelle CS_SC6"
                        GoTo Fehler
                    End If
                End If
                If Not MySQLFieldExists("CS_SC6", "bpaspid") Then
                    If Not MySQLCreateTableField("CS_SC6", "bpaspid", MySQLFeldtypen.BIGINT, False, True, 50, False, False) Then
                        str = "Fehler beim Erstellen des Feldes: bpaspid in der Tabelle CS_SC6"
                        GoTo Fehler
                    End If
                End If
                If Not MySQLFieldExists("CS_SC6", "bpswid") Then
                    If Not MySQLCreateTableField("CS_SC6", "bpswid", MySQLFeldtypen.VARCHAR, False, True, 32, False, False) Then
                        str = "Fehler beim Erstellen des Feldes: bpswid in der Tabelle CS_SC6"
                        GoTo Fehler
                    End If
                End If
                If Not MySQLFieldExists("CS_SC6", "reference") Then
                    If Not MySQLCreateTableField("CS_SC6", "reference", MySQLFeldtypen.VARCHAR, False, True, 250, False, False) Then
                        str = "Fehler beim Erstellen des Feldes: reference in der Tabelle CS_SC6"
                        GoTo Fehler
                    End If
                End If
                If Not MySQLFieldExists("CS_SC6", "swversionid") Then
                    If Not MySQLCreateTableField("CS_SC6", "swversionid", MySQLFeldtypen.VARCHAR, False, True, 32, False, False) Then
                        str = "Fehler beim Erstellen des Feldes: swversionid in der Tabelle CS_SC6"
                        GoTo Fehler
                    End If
                End If
                If Not MySQLFieldExists("CS_SC6", "created_at") Then
                    If Not MySQLCreateTableField("CS_SC6", "created_at", MySQLFeldtypen.TIMESTAMP, False, True, 250, False, False) Then
                        str = "Fehler beim Erstellen des Feldes: created_at in der Tabelle CS_SC6"
                        GoTo Fehler
                    End If
                End If
                If Not MySQLFieldExists("CS_SC6", "changetime") Then
                    ' changetime is added with a raw ALTER statement because it needs the DEFAULT
                    ' CURRENT_TIMESTAMP ON UPDATE CURRENT_TIMESTAMP clause, which matches the
                    ' column definition in the CREATE TABLE above.
                    If Not MySQLExecuteSQLNonQuery("ALTER TABLE CS_SC6 ADD changetime timestamp NOT NULL DEFAULT CURRENT_TIMESTAMP ON UPDATE CURRENT_TIMESTAMP;", False) Then
                        str = "Fehler beim Erstellen des Feldes: changetime in der Tabelle CS_SC6"
                        GoTo Fehler
                    End If

                End If
                ' Each index is looked up by name and created only if absent. The composite
                ' indexes cover the lookup paths by swtable/swid and by bptable/bpid, each
                ' combined with csid and reference.
                If Not MySQLIndexExists("CS_SC6", "sc6_csidswtabswidref") Then
                    If Not MySQLExecuteSQLNonQuery(
                        "CREATE INDEX sc6_csidswtabswidref " &
                        " ON CS_SC6" &
                        " (csid, swtable, swid, reference);",
                        False) Then
                        str = "Fehler beim Erstellen des Indexes: sc6_csidswtabswidref in der Tabelle CS_SC6"
                        GoTo Fehler
                    End If
                End If
                If Not MySQLIndexExists("CS_SC6", "sc6_csidbptabbpidref") Then
                    If Not MySQLExecuteSQLNonQuery(
                        "CREATE INDEX sc6_csidbptabbpidref " &
                        " ON CS_SC6" &
                        " (csid,bptable,bpid,reference);",
                        False) Then
                        str = "Fehler beim Erstellen des Indexes: sc6_csidbptabbpidref in der Tabelle CS_SC6"
                        GoTo Fehler
                    End If
                End If
                If Not MySQLIndexExists("CS_SC6", "sc6_swidswtable") Then
                    If Not MySQLExecuteSQLNonQuery(
                        "CREATE INDEX sc6_swidswtable " &
                        " ON CS_SC6" &
                        " (swid,swtable);",
                        False) Then
                        str = "Fehler beim Erstellen des Indexes: sc6_swidswtable in der Tabelle CS_SC6"
                        GoTo Fehler
                    End If
                End If
                If Not MySQLIndexExists("CS_SC6", "sc6_swidswtablebptable") Then
                    If Not MySQLExecuteSQLNonQuery(
                        "CREATE INDEX sc6_swidswtablebptable " &
                        " ON CS_SC6" &
                        " (swid,swtable,bptable);",
                        False) Then
                        str = "Fehler beim Erstellen des Indexes: sc6_swidswtablebptable in der Tabelle CS_SC6"
                        GoTo Fehler
                    End If
                End If
                If Not MySQLIndexExists("CS_SC6", "sc6_swid") Then
                    If Not MySQLExecuteSQLNonQuery(
                        "CREATE INDEX sc6_swid " &
                        " ON CS_SC6" &
                        " (swid);",
                        False) Then
                        str = "Fehler beim Erstellen des Indexes: sc6_swid in der Tabelle CS_SC6"
                        GoTo Fehler
                    End If
                End If
                If Not MySQLIndexExists("CS_SC6", "sc6_bpid") Then
                    If Not MySQLExecuteSQLNonQuery(
                        "CREATE INDEX sc6_bpid " &
                        " ON CS_SC6" &
                        " (bpid);",
                        False) Then
                        str = "Fehler beim Erstellen des Indexes: sc6_bpid in der Tabelle CS_SC6"
                        GoTo Fehler
                    End If
                End If
                If Not MySQLIndexExists("CS_SC6", "sc6_swtableswidbpasid") Then
                    If Not MySQLExecuteSQLNonQuery(
                        "CREATE INDEX sc6_swtableswidbpasid " &
                        " ON CS_SC6" &
                        " (swtable,swid,bpaspid);",
                        False) Then
                        str = "Fehler beim Erstellen des Indexes: sc6_swtableswidbpasid in der Tabelle CS_SC6"
                        GoTo Fehler
                    End If
                End If
                If Not MySQLIndexExists("CS_SC6", "sc6_swtableswid") Then
                    If Not MySQLExecuteSQLNonQuery(
                        "CREATE INDEX sc6_swtableswid " &
                        " ON CS_SC6" &
                        " (swtable,swid);",
                        False) Then
                        str = "Fehler beim Erstellen des Indexes: sc6_swtableswid in der Tabelle CS_SC6"
                        GoTo Fehler
                    End If
                End If
                ' The collation name is compared in upper case against "UTF8_UNICODE_CI". If it
                ' differs, the table's character set and default collation are set to utf8 /
                ' utf8_unicode_ci.
                If MySQLGetCollationTable("CS_SC6") <> "UTF8_UNICODE_CI" Then
                    If Not MySQLExecuteSQLNonQuery("ALTER TABLE CS_SC6 CHARACTER SET utf8 COLLATE utf8_unicode_ci;", False) Then
                        str = "Fehler beim Setzen des Unicodes der Tabelle CS_SC6 auf utf8_unicode_ci"
                        GoTo Fehler
                    End If
                End If
                'Die Tabelle sollte jetzt vorhanden sein und alle Felder haben:
                If Not MySQLExistsTable("CS_SC6") Then
                    str = "Nachdem die Routine zur Erstellung / Prüfung der eigenen CS_SC6 Datenbanktabelle durchgelaufen ist wurde erneut geprüft, ob die Tabelle korrekt existiert - dabei gab es einen Fehler."
                    GoTo Fehler
                End If
                ' The version is written last, after every step has succeeded. If any step fails,
                ' the version stays old and the whole check runs again on the next call.
                Call FBSetProgrammParameter("CS_SC6VERSION", FBProgramParameterType.INTEGER, 4, "APPPARAMETER", Nothing)
        End Select
        ' Returning here keeps the success path from falling into the Fehler label below. Every
        ' GoTo Fehler sets str beforehand, so the log entry always carries the message of the step
        ' that failed.
        Return True
Fehler:
        Protokoll.WriteErrorEntry(str)
        Return False
    End Function
    ''' <summary>
    ''' Aligns the collation of CS_SC6 with that of the product table. A missing CS_SC6 is logged
    ''' but still returns True, because the result is preset to True before the check.
    ''' </summary>
    Public Function Shopware6_Check_CS_SC6_Collation() As Boolean
        Shopware6_Check_CS_SC6_Collation = True
        Dim strSQL As String
        Dim strCollationIs As String
        Dim strCollationShouldBe As String
        If MySQLExistsTable("CS_SC6") = False Then
            Protokoll.WriteErrorEntry("Es sollte versucht werden die Tabelle CS_SC6 zu finden - die gibt es aber nicht.")
            Exit Function
        End If
        ' Both collation names are upper-cased, so the comparison ignores the case in which
        ' MySQLGetCollationTable returns them.
        strCollationShouldBe = MySQLGetCollationTable("product").ToUpper
        strCollationIs = MySQLGetCollationTable("CS_SC6").ToUpper
        If strCollationIs <> strCollationShouldBe Then
            ' The string columns are changed one by one because ALTER TABLE ... COLLATE alone only
            ' changes the table default for future columns, not existing ones. A failed statement
            ' clears the result but does not stop the remaining ones, so every column is
            ' attempted.
            strSQL = "ALTER TABLE CS_SC6 MODIFY bpswid varchar(32) COLLATE " & strCollationShouldBe
            If Not MySQLExecuteSQLNonQuery(strSQL, False) Then Shopware6_Check_CS_SC6_Collation = False
            strSQL = "ALTER TABLE CS_SC6 MODIFY bptable varchar(50) COLLATE " & strCollationShouldBe
            If Not MySQLExecuteSQLNonQuery(strSQL, False) Then Shopware6_Check_CS_SC6_Collation = False
            strSQL = "ALTER TABLE CS_SC6 MODIFY csid varchar(32) COLLATE " & strCollationShouldBe
            If Not MySQLExecuteSQLNonQuery(strSQL, False) Then Shopware6_Check_CS_SC6_Collation = False
            strSQL = "ALTER TABLE CS_SC6 MODIFY reference varchar(250) COLLATE " & strCollationShouldBe
            If Not MySQLExecuteSQLNonQuery(strSQL, False) Then Shopware6_Check_CS_SC6_Collation = False
            strSQL = "ALTER TABLE CS_SC6 MODIFY swid varchar(32) COLLATE " & strCollationShouldBe
            If Not MySQLExecuteSQLNonQuery(strSQL, False) Then Shopware6_Check_CS_SC6_Collation = False
            strSQL = "ALTER TABLE CS_SC6 MODIFY swtable varchar(50) COLLATE " & strCollationShouldBe
            If Not MySQLExecuteSQLNonQuery(strSQL, False) Then Shopware6_Check_CS_SC6_Collation = False
            strSQL = "ALTER TABLE CS_SC6 COLLATE " & strCollationShouldBe & ";"
            ' The SQL is logged with level 999 before it runs. A single error entry at the end
            ' reports whether any of the seven statements failed.
            Protokoll.WriteEntryProcedure("Collation der Tabelle CS_SC6 wird geändert: " & vbNewLine & strSQL, 999)
            If Not MySQLExecuteSQLNonQuery(strSQL, False) Then Shopware6_Check_CS_SC6_Collation = False
            If Not Shopware6_Check_CS_SC6_Collation Then Protokoll.WriteErrorEntry("Fehler beim Ändern der Collation der Tabelle CS_SC6 auf " & strCollationShouldBe)
        End If
    End Function
    ''' <summary>
    ''' For each given field name, recomputes the UsedIdentifiers column of every matching
    ''' Feldzuweisungen row from that row's Feldzuweisung text and writes it back.
    ''' </summary>
    Public Sub Update_GetUsedIdentifier(ByVal Feldnamenliste As List(Of String))
        Dim strIdentifierList As String
        Dim strSQL As String
        For Each strFeldname As String In Feldnamenliste
            ' Feldname is matched case-insensitively by upper-casing both sides. Single quotes are
            ' doubled so a name such as "O'Neil" stays inside the SQL string literal.
            strSQL = "Select id,Feldzuweisung from Feldzuweisungen where upper(Feldname)='" & strFeldname.ToUpper.Replace("'", "''") & "';"
            ' The rows are loaded into FBDataset under the table name "Feldzuweisung_Ident", which
            ' is then read in the loop below. Each field name reloads this table with its own
            ' result.
            Call FBFillDataset("Feldzuweisung_Ident", 270, "", strSQL, "", Nothing, Nothing)
            Try
                ' The outer Try catches failures while reading the loaded table for one field
                ' name. It logs them and moves on to the next name in Feldnamenliste.
                For Each row As DataRow In FBDataset.Tables("Feldzuweisung_Ident").Rows
                    ' The inner Try is per row, so one row that fails to process or update is
                    ' logged with its ID and does not stop the remaining rows of the same field
                    ' name.
                    Try
                        ' A DBNull in Feldzuweisung is passed on as an empty string through
                        ' StringNOTDBNull.
                        strIdentifierList = LL19.LL_Get_UsedIdentifierslist(StringNOTDBNull(row("Feldzuweisung"), ""))
                        ' Quotes in the identifier list are doubled for the string literal. The
                        ' row ID goes in unquoted as a numeric key.
                        strSQL = "Update Feldzuweisungen set UsedIdentifiers='" & strIdentifierList.Replace("'", "''") & "' where feldzuweisungen.id=" & row("ID").ToString & ";"
                        FBExecuteSQLNonQuery(strSQL, Nothing, "")
                    Catch ex As Exception
                        Protokoll.WriteErrorEntry("Fehler beim Aktualisieren der UsedIdentifiers für Feldzuweisung ID " & row("ID").ToString & " (" & strFeldname & "): " & ex.Message)
                    End Try
                Next
            Catch ex As Exception
                Protokoll.WriteErrorEntry("Fehler beim Lesen der Feldzuweisungen für " & strFeldname & ": " & ex.Message)
            End Try
        Next
    End Sub

#End Region
#Region "PHYLOS"
    ''' <summary>
    ''' Returns the MD5 digest of the UTF-8 bytes of kennwort as lowercase hexadecimal. The 16 hash
    ''' bytes always give 32 characters.
    ''' </summary>
    Public Function MD5Encrypt(ByVal kennwort As String) As String
        Dim encwort As String = ""  'The MD5 digest as a string
        Dim MD5coded() As Byte      'The same hash in byte array
        Dim Md5er As New System.Security.Cryptography.MD5CryptoServiceProvider()   'Hashes it
        ' UTF-8 is used for the bytes, so non-ASCII input such as "ä" is hashed as its two UTF-8
        ' bytes. The same text therefore gives the same digest as other UTF-8 based MD5 tools.
        Dim PlainText() As Byte = System.Text.Encoding.UTF8.GetBytes(kennwort)   'Convert plain to byte array

        'Get the HASH and put it into a string for display
        MD5coded = Md5er.ComputeHash(PlainText)
        Md5er.Clear()   'Release the MD5 provider

        For i = 0 To MD5coded.Length - 1  'Convert to Hex
            ' Format "x" drops leading zeros, so a byte 0x0A gives "a". PadLeft turns it into
            ' "0a", keeping every byte at exactly two hex digits.
            encwort = encwort + MD5coded(i).ToString("x").PadLeft(2, "0"c)
        Next i

        Return encwort
    End Function
#End Region
End Module
