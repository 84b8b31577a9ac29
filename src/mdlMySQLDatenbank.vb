Imports System.Globalization
Imports System.Threading
Imports MySql.Data.MySqlClient

''' <summary>
''' Zugriff auf die MySQL Datenbank des Shops: eine gemeinsame Verbindung (MySQLVerbindung), auf Wunsch
''' durch den SSH Tunnel aus mdlChilkat, und die Abfragehelfer, die das Programm überall verwendet.
''' Abfrageergebnisse landen als Tabelle unter ihrem Namen in MySQLDataset. MYSQL_EXECUTE hält
''' gleichzeitige Befehle auf der einen Verbindung auseinander.
''' </summary>
Public Module mdlMySQLDatenbank

    ''' <summary>
    ''' Shared by every helper here: MySQLConnectToDatabase opens it, MySQLVerbindung_Trennen
    ''' disposes it and sets it to Nothing, and MySQLBefehl calls Mysql_CheckTableState whenever it
    ''' is Nothing or not open.
    ''' </summary>
    Public MySQLVerbindung As MySqlConnection
    Public Mysqlcsb As MySqlConnectionStringBuilder
    ''' <summary>
    ''' MySQLFillDataset replaces tables by name, so fills under the same name overwrite each other;
    ''' MySQLGetFieldnamesWithDatatype always uses "MySQLFelder" and MySQLGetAllTablenames always
    ''' uses "MySQLTabellen".
    ''' </summary>
    Public MySQLDataset As New DataSet
    Public MySQLZeilenReader As MySqlDataReader
    ''' <summary>
    ''' Busy flag. MySQLBefehl sets it under MYSQL_EXECUTE_Lock, and the Finally block of each
    ''' helper that executes the command clears it. If a caller of MySQLBefehl never clears it, the
    ''' next caller waits 500 × 250 ms = 125 s and then proceeds anyway.
    ''' </summary>
    Public MYSQL_EXECUTE As Boolean = False
    Private ReadOnly MYSQL_EXECUTE_Lock As New Object
    ''' <summary>
    ''' Set by MySQLFehler when an error message mentions only_full_group_by; nothing here resets
    ''' it.
    ''' </summary>
    Public MySQL_Incompatible_SQL_MODE As Boolean = False
    ''' <summary>"JA", sobald MySQLConnectToDatabase die Verbindung geöffnet hat.</summary>
    Public MySQLVerbindungSteht As String = ""
    ''' <summary>
    ''' Number of connect attempts; values below 1 count as one attempt.
    ''' </summary>
    Public MySQLRetryConnectAttempt As Integer = 0
    ''' <summary>
    ''' Pause between attempts; values below 1 count as one second.
    ''' </summary>
    Public MySQLRetryConnectWaitTimeInSeconds As Integer = 0

    ''' <summary>
    ''' MySQLCreateTableField writes the member name straight into ALTER TABLE, so each name must be
    ''' a valid MySQL type; only VARCHAR gets a length.
    ''' </summary>
    Public Enum MySQLFeldtypen
        VARCHAR
        BIGINT
        TIMESTAMP
    End Enum

    ''' <summary>Adapternummern der Auswahllisten (zweiter Parameter von MySQLFillDataset).</summary>
    Public Enum mySQLTabellenIndex
        Tax = 17
        Currency = 18
        Country = 25
        Customer_group_translation = 26
        Payment_method_translation = 27
        Shipping_method_translation = 28
        Sales_channel_translation = 31
        Salutation_translation = 32
        Cms_Page_translation = 33
        State_machine_state_translation = 39
    End Enum

    ''' <summary>
    ''' MySQL_UpdateOrInsert_Hash builds an update only for UPDATE; any other value builds an
    ''' insert.
    ''' </summary>
    Public Enum MySQLUorI_ENUM
        INSERT
        UPDATE
    End Enum

#Region "Verbindung"

    ''' <summary>
    ''' Baut die Zugangsdaten aus den Programmeinstellungen. Ohne MitDatenbank wird nur der Server
    ''' angesprochen (Auswahl der Datenbank im Einstellungsformular).
    ''' </summary>
    Public Function GetMySQLZugangsdaten(ByVal MitDatenbank As Boolean) As MySqlConnectionStringBuilder
        Dim csb As New MySqlConnectionStringBuilder
        csb.Server = StringNOTDBNull(FBGetProgrammParameter("MYSQLSERVERIP", FBProgramParameterType.STRING, "APPPARAMETER", Nothing), "").Trim
        ' Val reads the leading number, so an empty or non-numeric setting gives 0 and the next
        ' line falls back to 3306; for example "3307" gives 3307, while "" or "-5" gives 3306.
        Dim Port As Integer = CInt(Val(StringNOTDBNull(FBGetProgrammParameter("MYSQLPORT", FBProgramParameterType.STRING, "APPPARAMETER", Nothing), "")))
        csb.Port = CUInt(If(Port > 0, Port, 3306))
        csb.UserID = StringNOTDBNull(FBGetProgrammParameter("MYSQLUSERID", FBProgramParameterType.STRING, "APPPARAMETER", Nothing), "").Trim
        ' Unlike the other settings, the password is not trimmed, so leading and trailing spaces
        ' are kept.
        csb.Password = StringNOTDBNull(FBGetProgrammParameter("MYSQLPASSWORD", FBProgramParameterType.STRING, "APPPARAMETER", Nothing), "")
        ' Without MitDatenbank, Database stays unset and the connection reaches only the server.
        If MitDatenbank Then
            csb.Database = StringNOTDBNull(FBGetProgrammParameter("MYSQLDATABASE", FBProgramParameterType.STRING, "APPPARAMETER", Nothing), "").Trim
        End If
        Return csb
    End Function

    ''' <summary>
    ''' Öffnet MySQLVerbindung mit den Zugangsdaten, vorher auf Wunsch den SSH Tunnel. Gibt "" bei
    ''' Erfolg zurück, sonst den Fehlertext. Versucht es MySQLRetryConnectAttempt mal.
    ''' </summary>
    Public Function MySQLConnectToDatabase(ByVal csb As MySqlConnectionStringBuilder, ByVal SSHUse As Boolean) As String
        Dim Fehlertext As String = ""
        ' Cleared first, so after any failure the flag stays "" and only a successful Open sets it
        ' to "JA".
        MySQLVerbindungSteht = ""

        ' The tunnel is built before any connect attempt; if it returns an error text, that text
        ' is returned and MySQL is never tried.
        If SSHUse Then
            Fehlertext = ChilkatSSHTunnel_Verbindung_Aufbauen(False, GetSSHTunneldaten())
            If Fehlertext <> "" Then Return Fehlertext
        End If

        ' Example: MySQLRetryConnectAttempt 3 with a wait of 5 s means three attempts and up to 10
        ' s of sleeping, because there is no pause after the last attempt.
        Dim Versuche As Integer = Math.Max(1, MySQLRetryConnectAttempt)
        For Versuch As Integer = 1 To Versuche
            Try
                If IsNothing(MySQLVerbindung) Then MySQLVerbindung = New MySqlConnection
                ' ADO.NET lets ConnectionString change only on a closed connection, so an open
                ' connection is closed before reuse.
                If MySQLVerbindung.State <> ConnectionState.Closed Then MySQLVerbindung.Close()
                MySQLVerbindung.ConnectionString = csb.ConnectionString
                MySQLVerbindung.Open()
                MySQLVerbindungSteht = "JA"
                Return ""
            Catch ex As Exception
                Fehlertext = ex.Message
            End Try
            If Versuch < Versuche Then Thread.Sleep(Math.Max(1, MySQLRetryConnectWaitTimeInSeconds) * 1000)
        Next

        ' Only the message of the last failed attempt is included, together with the server and
        ' port.
        Return "Die MySQL Verbindung zum Server " & csb.Server & ":" & csb.Port.ToString & " konnte nicht aufgebaut werden:" & vbCrLf & Fehlertext
    End Function

    ''' <summary>
    ''' Errors from Close/Dispose are swallowed, so the field is always reset and the SSH tunnel is
    ''' always closed; the next MySQLBefehl then goes through Mysql_CheckTableState.
    ''' </summary>
    Public Sub MySQLVerbindung_Trennen()
        MySQLVerbindungSteht = ""
        Try
            If Not IsNothing(MySQLVerbindung) Then
                MySQLVerbindung.Close()
                MySQLVerbindung.Dispose()
            End If
        Catch ex As Exception
        End Try
        MySQLVerbindung = Nothing
        ChilkatSSHTunnel_Verbindung_Trennen()
    End Sub

    ''' <summary>Sorgt für eine offene Verbindung und wartet, bis kein anderer Befehl mehr läuft.</summary>
    Private Function MySQLBefehl(ByVal SQL As String) As MySqlCommand
        ' Runs before the busy wait, so a lost connection is handled before the flag is taken.
        If IsNothing(MySQLVerbindung) OrElse MySQLVerbindung.State <> ConnectionState.Open Then
            Mysql_CheckTableState()
        End If
        Dim Warten As Integer = 0
        ' While one thread is waiting inside this lock, other threads queue on the lock itself;
        ' after at most 500 polls the flag is taken whether or not it was cleared.
        SyncLock MYSQL_EXECUTE_Lock
            Do While MYSQL_EXECUTE And Warten < 500
                Thread.Sleep(250)
                Warten += 1
            Loop
            MYSQL_EXECUTE = True
        End SyncLock
        ' The caller owns this command and must clear MYSQL_EXECUTE when it is done;
        ' MySQLGetScalar does both for the helpers that use it.
        Return New MySqlCommand(SQL, MySQLVerbindung)
    End Function

    ''' <summary>
    ''' Logs only when Protokoll exists, and shows a message box only on request; the SQL text is
    ''' appended to both.
    ''' </summary>
    Private Sub MySQLFehler(ByVal Routine As String, ByVal SQL As String, ByVal ex As Exception, ByVal MeldungAnzeigen As Boolean)
        If ex.Message.Contains("only_full_group_by") Then MySQL_Incompatible_SQL_MODE = True
        Dim Meldung As String = "Fehler in " & Routine & ": " & ex.Message & vbCrLf & SQL
        If Not IsNothing(Protokoll) Then Protokoll.WriteErrorEntry(Meldung)
        If MeldungAnzeigen Then MessageBox.Show(Meldung)
    End Sub

    Public Function MySQLGetVersion() As String
        Return MySQLGetStringVALUE("select version();")
    End Function

#End Region

#Region "Befehle und Abfragen"

    ''' <summary>
    ''' Returns False on error instead of throwing; the Finally block releases the busy flag on both
    ''' paths.
    ''' </summary>
    Public Function MySQLExecuteSQLNonQuery(ByVal SQL As String, ByVal MeldungAnzeigen As Boolean) As Boolean
        Try
            Using Befehl As MySqlCommand = MySQLBefehl(SQL)
                Befehl.ExecuteNonQuery()
            End Using
            Return True
        Catch ex As Exception
            MySQLFehler("MySQLExecuteSQLNonQuery", SQL, ex, MeldungAnzeigen)
            Return False
        Finally
            MYSQL_EXECUTE = False
        End Try
    End Function

    Public Function MySQLExecuteQueryWithParameter(ByVal Befehl As MySqlCommand, ByVal MeldungAnzeigen As Boolean) As Boolean
        Try
            ' A command is built through MySQLBefehl only to get a ready connection and take the
            ' busy flag; the caller's command keeps its own text and parameters.
            Befehl.Connection = MySQLBefehl(Befehl.CommandText).Connection
            Befehl.ExecuteNonQuery()
            Return True
        Catch ex As Exception
            MySQLFehler("MySQLExecuteQueryWithParameter", Befehl.CommandText, ex, MeldungAnzeigen)
            Return False
        Finally
            MYSQL_EXECUTE = False
        End Try
    End Function

    ''' <summary>
    ''' Füllt MySQLDataset.Tables(Tabellenname) neu mit dem Ergebnis von SQL. Schlägt die Abfrage fehl,
    ''' gibt es die Tabelle danach nicht (Tables(Tabellenname) ist Nothing).
    ''' </summary>
    Public Function MySQLFillDataset(ByVal Tabellenname As String, ByVal AdapterIndex As Integer, ByVal Filter As String,
                                     ByVal SQL As String, Optional ByVal Sortierung As String = "", Optional ByVal Parameter As Hashtable = Nothing) As Boolean
        ' Dropping the old table first matters because Fill appends to an existing table, which
        ' would mix old and new rows.
        If MySQLDataset.Tables.Contains(Tabellenname) Then MySQLDataset.Tables.Remove(Tabellenname)
        Try
            Using Adapter As New MySqlDataAdapter(MySQLBefehl(SQL))
                If Parameter IsNot Nothing Then
                    For Each Paar As DictionaryEntry In Parameter
                        Adapter.SelectCommand.Parameters.AddWithValue(Paar.Key.ToString, Paar.Value)
                    Next
                End If
                Adapter.Fill(MySQLDataset, Tabellenname)
            End Using
            ' Filter and sort are applied to the new table's DefaultView only if at least one of
            ' them is set.
            If Filter <> "" Or Sortierung <> "" Then
                MySQLDataset.Tables(Tabellenname).DefaultView.RowFilter = Filter
                MySQLDataset.Tables(Tabellenname).DefaultView.Sort = Sortierung
            End If
            Return True
        Catch ex As Exception
            ' Removes a half-filled table, so callers can detect failure through a missing table
            ' as well as through the return value.
            If MySQLDataset.Tables.Contains(Tabellenname) Then MySQLDataset.Tables.Remove(Tabellenname)
            MySQLFehler("MySQLFillDataset (" & Tabellenname & ")", SQL, ex, False)
            Return False
        Finally
            MYSQL_EXECUTE = False
        End Try
    End Function

    ''' <summary>
    ''' Takes a command from MySQLBefehl, then clears the busy flag and disposes the command, so
    ''' callers must not use the command afterwards. Errors are logged as "MySQLGetValue" and give
    ''' Nothing.
    ''' </summary>
    Private Function MySQLGetScalar(ByVal Befehl As MySqlCommand) As Object
        Try
            Return Befehl.ExecuteScalar()
        Catch ex As Exception
            MySQLFehler("MySQLGetValue", Befehl.CommandText, ex, False)
            Return Nothing
        Finally
            MYSQL_EXECUTE = False
            Befehl.Dispose()
        End Try
    End Function

    ''' <summary>
    ''' A failed query, no row or NULL all fall back to "".
    ''' </summary>
    Public Function MySQLGetStringVALUE(ByVal SQL As String) As String
        Return StringNOTDBNull(MySQLGetScalar(MySQLBefehl(SQL)), "")
    End Function

    Public Function MySQLGetStringValue_With_Parameter(ByVal SQL As String, ByVal Parameter As Hashtable) As String
        Dim Befehl As MySqlCommand = MySQLBefehl(SQL)
        For Each Paar As DictionaryEntry In Parameter
            Befehl.Parameters.AddWithValue(Paar.Key.ToString, Paar.Value)
        Next
        Return StringNOTDBNull(MySQLGetScalar(Befehl), "")
    End Function

    ''' <summary>
    ''' No row, NULL and errors all give 0, so a real 0 cannot be told apart from a failure.
    ''' </summary>
    Public Function MySQLGetLongVALUE(ByVal SQL As String) As Long
        Dim Wert As Object = MySQLGetScalar(MySQLBefehl(SQL))
        If IsNothing(Wert) OrElse IsDBNull(Wert) Then Return 0
        Return CLng(Wert)
    End Function

    Public Function MySQLGetIDVALUE(ByVal SQL As String) As Long
        Return MySQLGetLongVALUE(SQL)
    End Function

    ''' <summary>Liest ein Datum; Texte wie '31.12.2025 10:00:00' oder '2025-12-31 10:00:00' gelten. Ohne Wert: 01.01.1900.</summary>
    Public Function MySQLGetDateVALUE(ByVal SQL As String) As Date
        ' The 1900-01-01 default also covers a query error. Only the scalar read is guarded, so
        ' text that de-DE parsing rejects throws out of this function.
        Dim Wert As Object = MySQLGetScalar(MySQLBefehl(SQL))
        If IsNothing(Wert) OrElse IsDBNull(Wert) Then Return #1/1/1900#
        If TypeOf Wert Is Date Then Return CDate(Wert)
        Return Date.Parse(Wert.ToString, New CultureInfo("de-DE"))
    End Function

    ''' <summary>Anzahl Datensätze: mit SQL das Ergebnis dieser Zählabfrage, sonst alle der Tabelle.</summary>
    Public Function MySQLGetRecordcount(ByVal Tabellenname As String, ByVal SQL As String) As Integer
        ' The table name is only wrapped in backticks. CInt throws for counts above 2,147,483,647.
        If SQL = "" Then SQL = "select count(*) from `" & Tabellenname & "`;"
        Return CInt(MySQLGetLongVALUE(SQL))
    End Function

    ''' <summary>
    ''' UPDATE (mit Where) oder INSERT der Spalten aus dem Hash. Werte "NULL" und unhex(…) gehen als
    ''' SQL Ausdruck ein, alle anderen als Parameter. Gibt die Anzahl betroffener Zeilen zurück.
    ''' </summary>
    Public Function MySQL_UpdateOrInsert_Hash(ByVal Art As MySQLUorI_ENUM, ByVal Tabellenname As String, ByVal Werte As Hashtable,
                                              ByVal WhereString As String) As Long
        Dim Befehl As New MySqlCommand
        Dim Spalten As New List(Of String)
        Dim Ausdruecke As New List(Of String)
        For Each Paar As DictionaryEntry In Werte
            ' Nothing becomes the literal text NULL, so it goes into the SQL as an expression and
            ' not as a parameter.
            Dim Wert As String = If(IsNothing(Paar.Value), "NULL", Paar.Value.ToString)
            Spalten.Add("`" & Paar.Key.ToString & "`")
            ' The match is exact and case-sensitive for "NULL" and case-insensitive for a leading
            ' unhex('; such values are pasted into the SQL unescaped.
            If Wert = "NULL" Or Wert.ToLower.StartsWith("unhex('") Then
                Ausdruecke.Add(Wert)
            Else
                ' Placeholders are numbered by position in Ausdruecke, so raw expressions also use
                ' up numbers. Example: b=Nothing then a="x" gives values (NULL,@p1), with
                ' parameter @p1 = "x".
                Ausdruecke.Add("@p" & Ausdruecke.Count.ToString)
                Befehl.Parameters.AddWithValue("@p" & (Ausdruecke.Count - 1).ToString, Paar.Value)
            End If
        Next
        If Art = MySQLUorI_ENUM.UPDATE Then
            ' Spalten(i) pairs with Ausdruecke(i) because both lists are filled in the same loop.
            ' WhereString is appended as given, so it must contain "where"; if it is empty, every
            ' row is updated.
            Befehl.CommandText = "update `" & Tabellenname & "` set " &
                String.Join(",", Spalten.Select(Function(s, i) s & "=" & Ausdruecke(i))) & " " & WhereString
        Else
            Befehl.CommandText = "insert into `" & Tabellenname & "` (" & String.Join(",", Spalten) & ") values (" & String.Join(",", Ausdruecke) & ");"
        End If
        Try
            ' Borrows the shared connection and the busy flag the same way
            ' MySQLExecuteQueryWithParameter does.
            Befehl.Connection = MySQLBefehl(Befehl.CommandText).Connection
            ' Returns the number of affected rows, or 0 on error.
            Return Befehl.ExecuteNonQuery()
        Catch ex As Exception
            MySQLFehler("MySQL_UpdateOrInsert_Hash", Befehl.CommandText, ex, False)
            Return 0
        Finally
            MYSQL_EXECUTE = False
            Befehl.Dispose()
        End Try
    End Function

#End Region

#Region "Struktur"

    Private Function MySQLSchemaAnzahl(ByVal SQL As String, ByVal ParamArray Namen() As String) As Long
        Dim Befehl As MySqlCommand = MySQLBefehl(SQL)
        For i As Integer = 0 To Namen.Length - 1
            Befehl.Parameters.AddWithValue("@n" & i.ToString, Namen(i))
        Next
        Dim Wert As Object = MySQLGetScalar(Befehl)
        Return If(IsNothing(Wert) OrElse IsDBNull(Wert), 0, CLng(Wert))
    End Function

    Public Function MySQLExistsTable(ByVal Tabellenname As String) As Boolean
        Return MySQLSchemaAnzahl("select count(*) from information_schema.tables where table_schema=database() and table_name=@n0;", Tabellenname) > 0
    End Function

    Public Function MySQLFieldExists(ByVal Tabellenname As String, ByVal Feldname As String) As Boolean
        Return MySQLSchemaAnzahl("select count(*) from information_schema.columns where table_schema=database() and table_name=@n0 and column_name=@n1;", Tabellenname, Feldname) > 0
    End Function

    Public Function MySQLIndexExists(ByVal Tabellenname As String, ByVal Indexname As String) As Boolean
        Return MySQLSchemaAnzahl("select count(*) from information_schema.statistics where table_schema=database() and table_name=@n0 and index_name=@n1;", Tabellenname, Indexname) > 0
    End Function

    Public Function MySQLExistsStoredProcedure(ByVal Prozedurname As String) As Boolean
        Return MySQLSchemaAnzahl("select count(*) from information_schema.routines where routine_schema=database() and routine_type='PROCEDURE' and routine_name=@n0;", Prozedurname) > 0
    End Function

    ''' <summary>Collation der Tabelle in Großbuchstaben, z.B. UTF8MB4_UNICODE_CI.</summary>
    Public Function MySQLGetCollationTable(ByVal Tabellenname As String) As String
        ' Upper-cased so callers can compare without regard to case; an unknown table gives "".
        Dim Befehl As MySqlCommand = MySQLBefehl("select table_collation from information_schema.tables where table_schema=database() and table_name=@n0;")
        Befehl.Parameters.AddWithValue("@n0", Tabellenname)
        Return StringNOTDBNull(MySQLGetScalar(Befehl), "").ToUpper
    End Function

    Public Function MySQLCreateTableField(ByVal Tabellenname As String, ByVal Feldname As String, ByVal Feldtyp As MySQLFeldtypen,
                                          ByVal NichtNull As Boolean, ByVal NullErlaubt As Boolean, ByVal Feldlaenge As Integer,
                                          ByVal Primaerschluessel As Boolean, ByVal AutoIncrement As Boolean) As Boolean
        Dim SQL As String = "ALTER TABLE `" & Tabellenname & "` ADD `" & Feldname & "` " & Feldtyp.ToString
        If Feldtyp = MySQLFeldtypen.VARCHAR Then SQL &= "(" & Feldlaenge.ToString & ")"
        ' NULL is written only when NichtNull is False and NullErlaubt is True; every other
        ' combination gives NOT NULL.
        SQL &= If(NichtNull Or Not NullErlaubt, " NOT NULL", " NULL")
        If AutoIncrement Then SQL &= " AUTO_INCREMENT"
        ' The primary key is added in the same ALTER statement, so column and key either both
        ' succeed or both fail.
        If Primaerschluessel Then SQL &= ", ADD PRIMARY KEY (`" & Feldname & "`)"
        Return MySQLExecuteSQLNonQuery(SQL & ";", False)
    End Function

    ''' <summary>
    ''' Spaltennamen der Tabelle; mit BinaerMitHEX bekommen binäre Spalten (Ids) das Präfix HEX_.
    ''' </summary>
    Public Function MySQLGetFieldnames(ByVal Tabellenname As String, ByVal Grossbuchstaben As Boolean, ByVal BinaerMitHEX As Boolean) As HashSet(Of String)
        Dim Namen As New HashSet(Of String)
        ' The source is a Hashtable, so the set does not keep column order.
        For Each Paar As DictionaryEntry In MySQLGetFieldnamesWithDatatype(Tabellenname)
            Dim Name As String = If(Grossbuchstaben, Paar.Key.ToString.ToUpper, Paar.Key.ToString)
            ' The substring test matches both binary(16) and varbinary. The prefix is added after
            ' upper-casing, so a column id of type binary(16) becomes HEX_ID when Grossbuchstaben
            ' is set.
            If BinaerMitHEX And Paar.Value.ToString.Contains("binary") Then Name = "HEX_" & Name
            Namen.Add(Name)
        Next
        Return Namen
    End Function

    ''' <summary>Spaltenname → Spaltentyp, z.B. id → binary(16).</summary>
    Public Function MySQLGetFieldnamesWithDatatype(ByVal Tabellenname As String) As Hashtable
        Dim Felder As New Hashtable
        ' The table name is escaped into a string literal. If the fill fails, an empty Hashtable
        ' is returned.
        If MySQLFillDataset("MySQLFelder", 0, "", "select column_name as name, column_type as typ from information_schema.columns where table_schema=database() and table_name='" & MySqlHelper.EscapeString(Tabellenname) & "' order by ordinal_position;") Then
            For Each Zeile As DataRow In MySQLDataset.Tables("MySQLFelder").Rows
                Felder(Zeile("name").ToString) = Zeile("typ").ToString
            Next
        End If
        Return Felder
    End Function

    Public Function MySQLGetAllTablenames() As HashSet(Of String)
        Dim Namen As New HashSet(Of String)
        ' Only base tables are listed; views are excluded.
        If MySQLFillDataset("MySQLTabellen", 0, "", "select table_name as name from information_schema.tables where table_schema=database() and table_type='BASE TABLE';") Then
            For Each Zeile As DataRow In MySQLDataset.Tables("MySQLTabellen").Rows
                Namen.Add(Zeile("name").ToString)
            Next
        End If
        Return Namen
    End Function

#End Region

End Module
