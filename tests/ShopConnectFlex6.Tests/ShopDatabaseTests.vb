Imports ShopConnectFlex6
Imports Xunit

''' <summary>
''' Shop database layer (mdlMySQLDatenbank) against the real MariaDB on 127.0.0.1:3306. Each run loads
''' a fresh stand-in shop database "shoptest" (Testumgebung.ShopDatenbank).
''' </summary>
Public Class ShopDatabaseTests

    ''' <summary>
    ''' The shop database name is loaded fresh for each test.
    ''' </summary>
    Private Const Datenbank As String = "shoptest"

    ''' <summary>
    ''' Both the settings database and the shop database are rebuilt before each test, so a table
    ''' created by one test is not there in the next one. The CS_SC6 test relies on this.
    ''' </summary>
    Public Sub New()
        NeueDatenbank()
        ShopDatenbank(Datenbank)
    End Sub

    <Fact>
    Public Sub Verbindet_mit_den_Einstellungen_und_meldet_falsches_Kennwort()
        ' An empty return means the connection succeeded. MySQLVerbindungSteht is "JA" after a
        ' success and "" after a failure.
        Assert.Equal("", MySQLConnectToDatabase(GetMySQLZugangsdaten(True), False))
        Assert.Equal("JA", MySQLVerbindungSteht)
        Assert.Equal("10000", MySQLGetStringVALUE("select order_number from `order` where id=unhex('e0000000000000000000000000000001');"))

        ' With a wrong MYSQLPASSWORD, the returned text carries the server's "Access denied"
        ' message and the connection flag is cleared.
        FBSetProgrammParameter("MYSQLPASSWORD", FBProgramParameterType.STRING, "falsch")
        Dim Meldung As String = MySQLConnectToDatabase(GetMySQLZugangsdaten(True), False)
        Assert.Contains("Access denied", Meldung)
        Assert.Equal("", MySQLVerbindungSteht)
    End Sub

    <Fact>
    Public Sub UpdateOrInsert_Hash_schreibt_Werte_und_Ausdruecke()
        Assert.Equal("", MySQLConnectToDatabase(GetMySQLZugangsdaten(True), False))
        ' A number, a string containing a quote, and strings such as "unhex(...)" and "NULL". The
        ' check below shows that the quoted string is stored intact and that the unhex string is
        ' written as an SQL expression, not as text.
        Dim Werte As New Hashtable From {{"stock", 7}, {"product_number", "SW-O'Neil"}, {"tax", "unhex('a2000000000000000000000000000007')"}, {"ean", "NULL"}}
        ' The return value is the count of rows changed: 1 for the row matched by the WHERE
        ' clause.
        Assert.Equal(1L, MySQL_UpdateOrInsert_Hash(MySQLUorI_ENUM.UPDATE, "product", Werte, "where product.id=unhex('c0000000000000000000000000000001');"))
        Assert.Equal("SW-O'Neil|7|A2000000000000000000000000000007", MySQLGetStringVALUE(
            "select concat(product_number,'|',stock,'|',hex(tax)) from product where id=unhex('c0000000000000000000000000000001');"))
        ' An unknown column gives 0 instead of an exception.
        Assert.Equal(0L, MySQL_UpdateOrInsert_Hash(MySQLUorI_ENUM.UPDATE, "product", New Hashtable From {{"gibtsnicht", 1}}, "where 1=1;"))
    End Sub

    <Fact>
    Public Sub Check_CS_SC6_Table_legt_die_Zuordnungstabelle_an()
        Assert.Equal("", MySQLConnectToDatabase(GetMySQLZugangsdaten(True), False))
        ' Setting CS_SC6VERSION to 0 makes the check build the table from scratch. Afterwards the
        ' version is 4.
        FBSetProgrammParameter("CS_SC6VERSION", FBProgramParameterType.INTEGER, 0)
        Assert.False(MySQLExistsTable("CS_SC6"))

        Assert.True(Shopware6_Check_CS_SC6_Table())

        Assert.True(MySQLFieldExists("CS_SC6", "swversionid"))
        Assert.True(MySQLIndexExists("CS_SC6", "sc6_swtableswid"))
        ' A row written and then read back by swid and swtable shows that the new columns can be
        ' used.
        Assert.True(MySQLExecuteSQLNonQuery("insert into CS_SC6 (csid,swtable,swid,bptable,bpid) values ('a','customer','d0000000000000000000000000000001','ANSPRECHPARTNER',42);", False))
        Assert.Equal(42L, MySQLGetIDVALUE("Select bpid from CS_SC6 where CS_SC6.swid='d0000000000000000000000000000001' and CS_SC6.swtable='customer';"))
        Assert.Equal(4, CInt(FBGetProgrammParameter("CS_SC6VERSION", FBProgramParameterType.INTEGER, "APPPARAMETER", Nothing)))
    End Sub

End Class
