' Sets up the Firebird table PREISREGELN, which stores price rules, and keeps one row per rule and
' currency in it. DB_PreisregelnTabelle_Anlegen creates the table, the UVP columns, an index and
' two triggers, each only when it is missing, so it can run repeatedly. Preisregelprüfung depends
' on that setup: its insert supplies neither ID nor CHANGETIME and leaves both to the triggers.
' Rows are found by the RegelID and WaehrungID pair.
Imports FirebirdSql.Data.FirebirdClient
Imports ShopConnectFlex6.mdlAllgemein
Imports ShopConnectFlex6.mdlFBDatenbank
Module MdlSW6_Preise
    ''' <summary>
    ''' Checks and creates each schema object on its own, so a partly built database gains only what
    ''' it lacks. Returns True on every path, whatever the executed statements reported into
    ''' Antwort.
    ''' </summary>
    Public Function DB_PreisregelnTabelle_Anlegen() As Boolean
        Dim SQLBefehl As String

        If Not FBExistsTable("PREISREGELN", Nothing) Then
            SQLBefehl = "CREATE TABLE PREISREGELN ("
            SQLBefehl &= " ID BIGINT NOT NULL PRIMARY KEY,"
            SQLBefehl &= " RegelID VARCHAR(40),"
            SQLBefehl &= " RegelName VARCHAR(500),"
            SQLBefehl &= " WaehrungID VARCHAR(40),"
            SQLBefehl &= " PreisRegelArtikelBedingung BLOB SUB_TYPE TEXT SEGMENT SIZE 20,"
            ' Ten price tiers, numbered 0 to 9, get five columns each (from, to, gross, net,
            ' Linked), so this loop adds 50 columns. The tier amounts are stored as text blobs,
            ' not numeric types.
            For I As Integer = 0 To 9
                SQLBefehl &= " StaffelPreisAb" & I.ToString & " BLOB SUB_TYPE TEXT SEGMENT SIZE 20,"
                SQLBefehl &= " StaffelPreisBis" & I.ToString & " BLOB SUB_TYPE TEXT SEGMENT SIZE 20,"
                SQLBefehl &= " StaffelPreisBrutto" & I.ToString & " BLOB SUB_TYPE TEXT SEGMENT SIZE 20,"
                SQLBefehl &= " StaffelPreisnetto" & I.ToString & " BLOB SUB_TYPE TEXT SEGMENT SIZE 20,"
                SQLBefehl &= " Linked" & I.ToString & " Smallint,"
            Next
            SQLBefehl &= " UsedIdentifiers BLOB SUB_TYPE TEXT SEGMENT SIZE 20,"
            SQLBefehl &= " CHANGETIME TIMESTAMP"
            SQLBefehl &= ");"
            Dim Antwort As String = ""
            FBExecuteSQLNonQuery(SQLBefehl, Nothing, Antwort)
        End If

        ' Runs even when the table already existed, so a table without the UVP columns gains them.
        ' For I = 3 it checks UVPBRUTTO3, UVPNETTO3 and UVPLINKED3.
        For I As Integer = 0 To 9
            If Not FBExistsField("PREISREGELN", "UVPBRUTTO" & I.ToString, Nothing, True) Then
                FBCreateTableField("PREISREGELN", "UVPBRUTTO" & I.ToString, FBFeldtypen.MEMO, True, 0, False, Nothing)
            End If
            If Not FBExistsField("PREISREGELN", "UVPNETTO" & I.ToString, Nothing, True) Then
                FBCreateTableField("PREISREGELN", "UVPNETTO" & I.ToString, FBFeldtypen.MEMO, True, 0, False, Nothing)
            End If
            If Not FBExistsField("PREISREGELN", "UVPLINKED" & I.ToString, Nothing, True) Then
                FBCreateTableField("PREISREGELN", "UVPLINKED" & I.ToString, FBFeldtypen.SMALLINT, True, 0, False, Nothing)
            End If
        Next

        If Not FBExistsIndex("PREISREGELN", "PR_REGELIDWAEHR", Nothing) Then
            ' Covers exactly the RegelID/WaehrungID pair that Preisregelprüfung filters on.
            SQLBefehl = "CREATE INDEX PR_REGELIDWAEHR ON PREISREGELN (RegelID,WaehrungID);"
            Dim Antwort As String = ""
            FBExecuteSQLNonQuery(SQLBefehl, Nothing, Antwort)
        End If

        If Not FBExistsTRIGGER("PREISREGELN", "TGPR_CHANGETIME", Nothing) Then
            ' Stamps CHANGETIME with the server time on every insert and update, so callers never
            ' set it themselves.
            SQLBefehl = "CREATE TRIGGER TGPR_CHANGETIME FOR PREISREGELN "
            SQLBefehl &= " ACTIVE BEFORE INSERT OR UPDATE POSITION 0 "
            SQLBefehl &= " AS BEGIN " & vbNewLine
            SQLBefehl &= " new.changetime = current_timestamp;" & vbNewLine
            SQLBefehl &= "  END;"
            Dim Antwort As String = ""
            FBExecuteSQLNonQuery(SQLBefehl, Nothing, Antwort)
        End If

        If Not FBExistsGenerator("GEN_PR_ID", Nothing) Then
            FBCreateGenerator("ID", "EN_PR", Nothing)
        End If
        If Not FBExistsTRIGGER("PREISREGELN", "TGPR_ID", Nothing) Then
            ' Fills ID from generator GEN_PR_ID only when an insert leaves it NULL; an ID given
            ' explicitly is kept.
            SQLBefehl = "CREATE TRIGGER TGPR_ID FOR PREISREGELN "
            SQLBefehl &= " ACTIVE BEFORE INSERT POSITION 0 "
            SQLBefehl &= " AS BEGIN " & vbNewLine
            SQLBefehl &= " IF (NEW.ID IS NULL) THEN "
            SQLBefehl &= "  NEW.ID = GEN_ID(GEN_PR_ID,1);" & vbNewLine
            SQLBefehl &= " END;"
            Dim Antwort As String = ""
            FBExecuteSQLNonQuery(SQLBefehl, Nothing, Antwort)
        End If


        Return True
    End Function

    ''' <summary>
    ''' Upserts by RegelID plus WaehrungID. An existing row only gets its name updated; otherwise a
    ''' new row is inserted with PreisRegelArtikelBedingung set to the text false, and a failed
    ''' insert is logged with level 999.
    ''' </summary>
    Public Sub Preisregelprüfung(ByVal RegelID As String, ByVal RegelName As String, ByVal WaehrungID As String)
        Dim Befehl As String
        Dim RegelDB As Long
        ' Apostrophes are doubled so that a value such as a'b stays inside the quoted SQL literal.
        Befehl = "Select id from Preisregeln where " & _
                 "Preisregeln.Regelid='" & Replace(RegelID, "'", "''") & "' and " & _
                 "Preisregeln.WaehrungID='" & Replace(WaehrungID, "'", "''") & "';"
        RegelDB = FBGetIDVALUE(Befehl, Nothing)
        ' A result above zero is taken as the id of the matching row; zero or less leads to an
        ' insert.
        If RegelDB > 0 Then
            Befehl = "Update Preisregeln set Regelname='" & Replace(RegelName, "'", "''") & "' where Preisregeln.id=" & RegelDB.ToString & ";"
            Dim Antwort As String = ""
            FBExecuteSQLNonQuery(Befehl, Nothing, Antwort)
        Else
            Befehl = "Insert into Preisregeln ("
            Befehl &= "RegelID,Regelname,WaehrungID,PreisRegelArtikelBedingung) values ("
            Befehl &= "@RegelID,@Regelname,@WaehrungID,@PreisRegelArtikelBedingung);"
            ' Values go in as parameters here, so no apostrophe doubling is needed. ID and
            ' CHANGETIME are omitted and filled by the triggers.
            Dim BefehlFB As New FbCommand(Befehl, FB_Tabellen)
            BefehlFB.Parameters.AddWithValue("@RegelID", RegelID)
            BefehlFB.Parameters.AddWithValue("@Regelname", RegelName)
            BefehlFB.Parameters.AddWithValue("@WaehrungID", WaehrungID)
            BefehlFB.Parameters.AddWithValue("@PreisRegelArtikelBedingung", "false")
            FBEQWP = FBExecuteQueryWithParameter(BefehlFB)
            If Not FBEQWP.Result Then Protokoll.WriteEntry("Preisregelprüfung: " & FBEQWP.Message, 999)
            BefehlFB.Dispose()
        End If
    End Sub
End Module
