Imports FirebirdSql.Data.FirebirdClient
Imports ShopConnectFlex6
Imports Xunit

''' <summary>
''' The program's own Firebird database (mdlFBDatenbank) on a new embedded database file in the temp
''' folder, opened as FrmLogin opens it: FBConnectToDatabase creates the file and its first tables.
''' </summary>
Public Class FirebirdTests

    ''' <summary>
    ''' Writes one setting of each FBProgramParameterType, reads each back, checks what a name that
    ''' was never written returns, and shows that the cached password read keeps its old value.
    ''' </summary>
    <Fact>
    Public Sub Einstellungen_jedes_Typs_werden_zurueckgelesen()
        ' The never-written reads below expect defaults, so the test starts from a new database
        ' with no earlier settings.
        NeueDatenbank()
        ' The umlauts and the single quote check that non-ASCII text and quote characters come
        ' back unchanged.
        FBSetProgrammParameter("Test_Text", FBProgramParameterType.STRING, "Grüße 'x'", "APPPARAMETER", Nothing)
        FBSetProgrammParameter("Test_Zahl", FBProgramParameterType.INTEGER, 6064001, "APPPARAMETER")
        FBSetProgrammParameter("Test_Ja", FBProgramParameterType.BOOLEAN, True)
        FBSetProgrammParameter("Test_Komma", FBProgramParameterType.DOUBLE, 2.5)
        FBSetProgrammParameter("Test_Datum", FBProgramParameterType.DATE, #3/4/2025 10:11:12 AM#)
        ' A PASSWORD setting is read back through FBHashGetProgrammParameter as the plain text it
        ' was given.
        FBSetProgrammParameter("Test_Kennwort", FBProgramParameterType.PASSWORD, "geheim")

        ' names are kept upper-case, so the program's mixed spellings of one key meet
        Assert.Equal("Grüße 'x'", FBGetProgrammParameter("TEST_TEXT", FBProgramParameterType.STRING, "APPPARAMETER", Nothing).ToString)
        Assert.Equal(6064001, CInt(FBGetProgrammParameter("test_zahl", FBProgramParameterType.INTEGER)))
        Assert.True(CBool(FBGetProgrammParameter("Test_Ja", FBProgramParameterType.BOOLEAN)))
        Assert.Equal(2.5, CDbl(FBGetProgrammParameter("Test_Komma", FBProgramParameterType.DOUBLE)))
        Assert.Equal(#3/4/2025 10:11:12 AM#, CDate(FBGetProgrammParameter("Test_Datum", FBProgramParameterType.DATE)))
        ' This read also fills the cache, and the check after Clear depends on that entry.
        Assert.Equal("geheim", FBHashGetProgrammParameter("Test_Kennwort", FBProgramParameterType.PASSWORD).ToString)

        ' never written: "", 0, False, 0 and the 01.01.1900 the sync dates start from
        Assert.Equal("", FBGetProgrammParameter("NIE", FBProgramParameterType.STRING).ToString)
        Assert.Equal(0, CInt(FBGetProgrammParameter("NIE", FBProgramParameterType.INTEGER)))
        Assert.False(CBool(FBGetProgrammParameter("NIE", FBProgramParameterType.BOOLEAN)))
        Assert.Equal(0.0, CDbl(FBGetProgrammParameter("NIE", FBProgramParameterType.DOUBLE)))
        Assert.Equal(#1/1/1900#, CDate(FBGetProgrammParameter("NIE", FBProgramParameterType.DATE)))

        ' the cached read keeps its value until the hash is cleared
        FBSetProgrammParameter("Test_Kennwort", FBProgramParameterType.PASSWORD, "neu")
        ' The upper-case name finds the entry cached by the mixed-case read, so "geheim" comes
        ' back although "neu" was just stored.
        Assert.Equal("geheim", FBHashGetProgrammParameter("TEST_KENNWORT", FBProgramParameterType.PASSWORD).ToString)
        ' Once the cache is empty, the next read reaches the database and sees "neu".
        FBHashProgrammParameter.Clear()
        Assert.Equal("neu", FBHashGetProgrammParameter("Test_Kennwort", FBProgramParameterType.PASSWORD).ToString)
    End Sub

    ''' <summary>
    ''' Runs the database update on a new database and checks the settings, tables, field, index,
    ''' column length and rows the update steps leave behind.
    ''' </summary>
    <Fact>
    Public Sub Neue_Datenbank_wird_bis_DBVERSION_27_migriert()
        NeueDatenbank()
        ' the first step shows a message box; a timer closes it
        Using Schliesser As New System.Windows.Forms.Timer With {.Interval = 200}
            ' The handler closes every open form, not only modal ones.
            AddHandler Schliesser.Tick, Sub()
                                            For Each F As System.Windows.Forms.Form In System.Windows.Forms.Application.OpenForms.Cast(Of System.Windows.Forms.Form).ToList()
                                                F.Close()
                                            Next
                                        End Sub
            ' The timer starts before the update call, because that call blocks in the message
            ' box, and only that box's message loop lets the timer tick.
            Schliesser.Start()
            Datenbank_auf_Updates_Pruefen()
        End Using

        Assert.Equal(27, CInt(FBGetProgrammParameter("DBVERSION", FBProgramParameterType.INTEGER)))
        ' The setting is read as STRING, so the expected value is the text "10001".
        Assert.Equal("10001", FBGetProgrammParameter("BPADRNR_NEU_AB", FBProgramParameterType.STRING).ToString)
        ' Each table name is passed as the assertion message, so a failure names the missing
        ' table.
        For Each Tabelle As String In {"WARTETABELLE", "PREISREGELN", "VORGANGSTATUS", "SYNC_N_INDIVPREISE", "SYNC_S_INDIVPREISE"}
            Assert.True(FBExistsTable(Tabelle), Tabelle)
        Next
        Assert.True(FBExistsField("MEDIAQUEUE", "POS"))
        Assert.True(FBExistsIndex("SYNC_N_ARTIKEL", "SYNC_N_ARTIKEL_SWID"))
        ' Takes the declared length of CUSTOMER_DUBLETTE.BPADRNR from the Firebird system tables
        ' by joining the relation field to its field source.
        Assert.Equal(3000, FBGetIntegerVALUE("select f.RDB$CHARACTER_LENGTH from RDB$RELATION_FIELDS r join RDB$FIELDS f on f.RDB$FIELD_NAME=r.RDB$FIELD_SOURCE " &
                                             "where r.RDB$RELATION_NAME='CUSTOMER_DUBLETTE' and r.RDB$FIELD_NAME='BPADRNR';"))
        ' Exactly one row is expected, so this mapping must not be inserted twice.
        Assert.Equal(1, FBGetRecordcount("FELDZUWEISUNGEN", "select * from Feldzuweisungen where Feldname='ArtikelZubehörUebernehmen';", Nothing))
        Assert.True(FBGetRecordcount("VORGANGSTATUS", "", Nothing) > 0)
    End Sub

    <Fact>
    Public Sub Zwischentabellen_werden_verglichen_und_markiert()
        NeueDatenbank()
        ' Both tables are emptied so that only the rows inserted below take part in the compare.
        FBDeleteTableContent("SYNC_N_ARTIKEL", Nothing)
        FBDeleteTableContent("SYNC_S_PRODUCTS", Nothing)
        ' office side written as BGWBPSynceinlesen does: one EXECUTE BLOCK in a transaction
        Dim Trans As FbTransaction = FB_Tabellen.BeginTransaction()
        Using Befehl As New FbCommand("EXECUTE BLOCK AS BEGIN" & vbCrLf &
                " INSERT into SYNC_N_ARTIKEL (SWID,ARTNR,BPID,LTZAEND,LTZUMSDAT,CHANGE,WSHOPKZ)  VALUES ('a1', 'A',1 ,'2025-01-02 10:00:00', NULL, '0','1');" & vbCrLf &
                " INSERT into SYNC_N_ARTIKEL (SWID,ARTNR,BPID,LTZAEND,LTZUMSDAT,CHANGE,WSHOPKZ)  VALUES ('b1', 'B',2 ,'2025-01-02 10:00:00', '01.02.2024', '0','1');" & vbCrLf &
                " INSERT into SYNC_N_ARTIKEL (SWID,ARTNR,BPID,LTZAEND,LTZUMSDAT,CHANGE,WSHOPKZ)  VALUES ('c1', 'C',3 ,'2025-01-02 10:00:00', NULL, '0','1');" & vbCrLf &
                "END", FB_Tabellen, Trans)
            ' The block runs inside Trans, and nothing is kept until the commit.
            Befehl.ExecuteNonQuery()
        End Using
        Trans.Commit()
        ' Each SELECT from RDB$DATABASE, a one-row system table, yields one row, so this single
        ' INSERT writes three shop rows.
        Assert.True(FBExecuteSQLNonQuery("INSERT INTO SYNC_S_PRODUCTS (SWID, LTZAEND, PRODUCT_NUMBER, CHANGE) " &
            "SELECT 'b1', '2025-01-01 10:00:00', 'B', '0' FROM RDB$DATABASE UNION ALL SELECT 'c1', '2025-01-02 10:00:00', 'C', '0' FROM RDB$DATABASE " &
            "UNION ALL SELECT 'd1', '2025-01-02 10:00:00', 'D', '0' FROM RDB$DATABASE;", Nothing, ""))
        Assert.Equal(3, FBGetRecordcount("SYNC_N_ARTIKEL", "", Nothing))

        ' Matches the two tables on SWID; Prüfdatum_String is left empty.
        Assert.True(BP_SW_DBCompare(New BP_SW_Tabellenvergleich_sync_struct With {
            .BPTabellenname = "SYNC_N_ARTIKEL", .BPFeldname = "SWID", .SWTabellenname = "SYNC_S_PRODUCTS", .SWFeldname = "SWID", .Prüfdatum_String = ""}))

        ' a1 exists only in SYNC_N_ARTIKEL and is marked N.
        Assert.Equal("a1", FBGetOneStringValue("select swid from sync_n_artikel where change='N';", "", Nothing))
        ' b1 is newer on the office side (2025-01-02 against 2025-01-01) and is marked C.
        Assert.Equal("b1", FBGetOneStringValue("select swid from sync_n_artikel where change='C';", "", Nothing))
        ' d1 exists only in SYNC_S_PRODUCTS and is marked D there.
        Assert.Equal("d1", FBGetOneStringValue("select swid from sync_s_products where change='D';", "", Nothing))
        ' Only c1, with equal dates on both sides, keeps the mark '0'.
        Assert.Equal(1, FBGetIntegerVALUE("select count(*) as anz from sync_n_artikel where sync_n_artikel.change='0';", Nothing))
    End Sub

End Class
