' Provides helpers for syncing between a Firebird database and a MySQL shop database.
' SonderArtNrFeldzuweisungladen turns comma-joined program parameters into a list of field names.
' Two category helpers climb the MySQL category tree through parent_id, one to build a path of
' names and one to collect ancestor IDs. Eigenschaften_ohne_Zuweisung reports property options
' that no product uses. IndivPreise_Tabelle_Anlegen creates the Firebird tables, fields and
' indexes for individual prices when they are missing. The MySQL helpers rely on the shared
' MySQLVerbindung and MySQLDataset, and the Firebird helper on the FB* routines.
Imports ShopConnectFlex6.mdlAllgemein
Imports ShopConnectFlex6.mdlFTPFunktionen
Imports System.Net.Mail
Imports System.Security.Cryptography
Imports System.Web
Imports FirebirdSql.Data.FirebirdClient
Imports Microsoft.Win32
Imports MySql.Data.MySqlClient
Imports System.Text.RegularExpressions.Regex

Partial Module MdlSCSWFlex6

    Structure Feldzuweisung_Vorgabe_Struktur
        Dim Feldbeschreibung As String
        Dim Vorgabe As String
        Dim Vorgabebezeichnung As String
    End Structure

    Structure MediaUploadStruct
        Dim MediaID As Int64
        Dim FTPDateinameMitPfadundEndung As String
        Dim Extension As String
        Dim Dateigroesse As Int64
        Dim BildHöhe As Int32
        Dim BildBreite As Int32
    End Structure

    Public Enum Wartetabelle_Bereich
        HAUPTARTIKEL
        ZUBEHÖR
    End Enum
    Public Enum Bestellstatus_Versandstatus
        order
        payment
    End Enum
    ''' <summary>
    ''' Collects the distinct upper-case field names from the twelve SONDERART* parameters that
    ''' refer to "order.order_" columns. An empty list comes back when none match.
    ''' </summary>
    Function SonderArtNrFeldzuweisungladen() As List(Of String)
        SonderArtNrFeldzuweisungladen = New List(Of String)
        ' All twelve parameter values are joined with commas, passed through Replacestr with ",,"
        ' and ",", then split on commas. Empty pieces can still appear, so the loop below skips
        ' zero-length entries.
        Dim SonderartikelNummernFelder() As String = Replacestr(FBGetProgrammParameter("SONDERARTNR1_USED", FBProgramParameterType.STRING).ToString & "," &
                FBGetProgrammParameter("SONDERARTNR2_USED", FBProgramParameterType.STRING).ToString & "," &
                FBGetProgrammParameter("SONDERARTNR3_USED", FBProgramParameterType.STRING).ToString & "," &
                FBGetProgrammParameter("SONDERARTNR4_USED", FBProgramParameterType.STRING).ToString & "," &
                FBGetProgrammParameter("SONDERARTMENGE1_USED", FBProgramParameterType.STRING).ToString & "," &
                FBGetProgrammParameter("SONDERARTMENGE2_USED", FBProgramParameterType.STRING).ToString & "," &
                FBGetProgrammParameter("SONDERARTMENGE3_USED", FBProgramParameterType.STRING).ToString & "," &
                FBGetProgrammParameter("SONDERARTMENGE4_USED", FBProgramParameterType.STRING).ToString & "," &
                FBGetProgrammParameter("SONDERARTPREIS1_USED", FBProgramParameterType.STRING).ToString & "," &
                FBGetProgrammParameter("SONDERARTPREIS2_USED", FBProgramParameterType.STRING).ToString & "," &
                FBGetProgrammParameter("SONDERARTPREIS3_USED", FBProgramParameterType.STRING).ToString & "," &
                FBGetProgrammParameter("SONDERARTPREIS4_USED", FBProgramParameterType.STRING).ToString, ",,", ",").Split(",")
        Dim Sonderartikelfeld As String

        For Each SonderArtikelfeldEintrag As String In SonderartikelNummernFelder
            ' The test matches the prefix anywhere in the entry, and only in all-lower or
            ' all-upper case. Something like "Order.Order_x" does not match.
            If (SonderArtikelfeldEintrag.Length > 0 And (SonderArtikelfeldEintrag.Contains("order.order_") Or SonderArtikelfeldEintrag.Contains("ORDER.ORDER_"))) Then
                ' "order.order_" is 12 characters long, so Mid from position 13 keeps what follows
                ' a leading prefix. For example, "order.order_number " becomes "NUMBER" after
                ' ToUpper and Trim.
                Sonderartikelfeld = Mid(SonderArtikelfeldEintrag, 13).ToUpper.Trim()
                ' Keeps duplicates out, so a field named in several parameters appears once.
                If Not (SonderArtNrFeldzuweisungladen.Contains(Sonderartikelfeld)) Then
                    SonderArtNrFeldzuweisungladen.Add(Sonderartikelfeld)
                End If
            End If
        Next
        Return SonderArtNrFeldzuweisungladen
    End Function

    ''' <summary>
    ''' Returns the category's name followed by the names of all its ancestors, each separated by
    ''' "|", starting at the given category and ending at the root. For example, Shirts under
    ''' Clothing gives "Shirts|Clothing". CatID and Hauptsprache are hex strings of the binary IDs.
    ''' </summary>
    Function MySQL_GetFullCategoryPath(CatID As String, Hauptsprache As String) As String

        Dim SqlCat As String = "Select "
        SqlCat &= " `category_translation`.`name` as CatName,"
        SqlCat &= " Hex(`category`.`id`) As `CatID`,"
        SqlCat &= " Hex(`category_translation`.`language_id`) As `Sprache`,"
        SqlCat &= " Hex(`category`.`parent_id`) As ParentID"
        SqlCat &= " FROM"
        SqlCat &= " `category`"
        SqlCat &= " Left OUTER JOIN `category_translation` ON (`category`.`id` = `category_translation`.`category_id`)"
        SqlCat &= " WHERE"
        ' Values are lower-cased before unhex. Because Hex returns upper case, IDs read back from
        ' ParentID can be passed straight into the recursive call.
        SqlCat &= " `category_translation`.`language_id` = unhex('" & Hauptsprache.ToLower & "')"
        SqlCat &= " and `category`.`id`=unhex('" & CatID.ToLower & "');"

        ' Each call refills the same "category_fullpath" table, so values must be read from
        ' Rows(0) before recursing. The code expects at least one row, meaning the category must
        ' have a translation in Hauptsprache.
        MySQLFillDataset("category_fullpath", 43, "", SqlCat)

        ' Hex(NULL) yields DBNull, and DBNull.ToString gives an empty string. An empty Parent_ID
        ' therefore marks the root and ends the recursion.
        Dim Parent_ID As String = StringNOTDBNull(MySQLDataset.Tables("category_fullpath").Rows(0).Item("ParentID").ToString)
        Dim MyFullPath As String = StringNOTDBNull(MySQLDataset.Tables("category_fullpath").Rows(0).Item("Catname").ToString)
        If Parent_ID = "" Then
            MySQL_GetFullCategoryPath = MyFullPath
        Else
            ' Recurses once per tree level. The parent's whole path is appended after this
            ' category's name.
            MyFullPath = MyFullPath & "|" & MySQL_GetFullCategoryPath(Parent_ID, Hauptsprache)
            MySQL_GetFullCategoryPath = MyFullPath
        End If

    End Function

    ''' <summary>
    ''' Returns one "group --&gt; option" text per property option whose ID appears in no
    ''' product_property row. It also writes these entries to the protocol. The list stays empty
    ''' when the query yields no table or no rows.
    ''' </summary>
    Function Eigenschaften_ohne_Zuweisung() As List(Of String)
        Eigenschaften_ohne_Zuweisung = New List(Of String)
        ' Loads the main language ID from the program parameters only on first use. Later calls
        ' reuse the module-level value.
        If HauptspracheID = "" Then HauptspracheID = FBGetProgrammParameter("HauptspracheID", FBProgramParameterType.STRING).ToString

        Dim SqlOrderItems As String = "SELECT "
        SqlOrderItems &= " `property_group_translation`.`name` as Eigenschaftname,"
        SqlOrderItems &= "   `property_group_option_translation`.`name` as Eigenschaftwert"
        SqlOrderItems &= " FROM"
        SqlOrderItems &= " `property_group_option_translation`"
        SqlOrderItems &= " INNER JOIN `property_group_option` ON (`property_group_option_translation`.`property_group_option_id` = `property_group_option`.`id`)"
        SqlOrderItems &= " INNER JOIN `property_group` ON (`property_group_option`.`property_group_id` = `property_group`.`id`)"
        SqlOrderItems &= " INNER JOIN `property_group_translation` ON (`property_group`.`id` = `property_group_translation`.`property_group_id`)"
        SqlOrderItems &= " WHERE"
        ' Both the option and the group translation are limited to the main language. This keeps
        ' each option to one row per group name.
        SqlOrderItems &= " `property_group_option_translation`.`language_id` = unhex('" & HauptspracheID & "') AND"
        SqlOrderItems &= " `property_group_translation`.`language_id` = unhex('" & HauptspracheID & "')"
        ' This checks single options only. An option used anywhere in product_property drops out
        ' of the result.
        SqlOrderItems &= " and `property_group_option`.`id`  not in (select product_property.property_group_option_id from product_property)"
        MySQLFillDataset("Eigenschaften", 48, "", SqlOrderItems)

        ' Meldung and the protocol entry are produced only when at least one unassigned option
        ' exists.
        If Not IsNothing(MySQLDataset.Tables("Eigenschaften")) Then
            If MySQLDataset.Tables("Eigenschaften").Rows.Count <> 0 Then
                Meldung = "Folgende Eigenschaften / Varianten sind keinem Artikel zugewiesen:" & vbNewLine
                Meldung &= "Es ist aber möglich, dass die Kombination aus mehreren Eigenschaften einem Artikel zugewiesen ist - das kann hier nicht erkannt werden - sorry dafür."
                For Each MyDatenzeile As DataRow In MySQLDataset.Tables("Eigenschaften").Rows
                    Dim fehlendeEigenschaft As String = StringNOTDBNull(MyDatenzeile("Eigenschaftname")) & " --> " & StringNOTDBNull(MyDatenzeile("Eigenschaftwert"))
                    Eigenschaften_ohne_Zuweisung.Add(fehlendeEigenschaft)
                    Meldung &= fehlendeEigenschaft & vbNewLine
                Next
                Protokoll.WriteEntryProcedure(Meldung, 999)
            End If
        End If

    End Function

    ''' <summary>
    ''' Creates any missing parts of SYNC_N_INDIVPREISE (prefix SNIP) and SYNC_S_INDIVPREISE (prefix
    ''' SSIP). Each table, field and index is first checked for existence, so repeated calls add
    ''' only what is absent. Tables come before fields and fields before indexes, because each step
    ''' needs the one before it.
    ''' </summary>
    Sub IndivPreise_Tabelle_Anlegen()

        If FBExistsTable("SYNC_N_INDIVPREISE") = False Then
            FBCreateTable("SYNC_N_INDIVPREISE", "SNIP", ("ID"))
        End If
        If FBExistsField("SYNC_N_INDIVPREISE", "ADRNR") = False Then
            FBCreateTableField("SYNC_N_INDIVPREISE", "ADRNR", FBFeldtypen.TEXT, True)
        End If

        If FBExistsField("SYNC_N_INDIVPREISE", "ARTNR") = False Then
            FBCreateTableField("SYNC_N_INDIVPREISE", "ARTNR", FBFeldtypen.TEXT, True)
        End If

        If FBExistsField("SYNC_N_INDIVPREISE", "ASPID") = False Then
            FBCreateTableField("SYNC_N_INDIVPREISE", "ASPID", FBFeldtypen.BIGINT, True, 0)
        End If
        If FBExistsField("SYNC_N_INDIVPREISE", "CHANGE") = False Then
            FBCreateTableField("SYNC_N_INDIVPREISE", "CHANGE", FBFeldtypen.TEXT, True, 3)
        End If

        If FBExistsField("SYNC_N_INDIVPREISE", "LTZAEND") = False Then
            FBCreateTableField("SYNC_N_INDIVPREISE", "LTZAEND", FBFeldtypen.TIMESTAMP, True)
        End If
        If FBExistsField("SYNC_N_INDIVPREISE", "LTZSYNC") = False Then
            FBCreateTableField("SYNC_N_INDIVPREISE", "LTZSYNC", FBFeldtypen.TIMESTAMP, True)
        End If
        If FBExistsField("SYNC_N_INDIVPREISE", "WSHOPKZ") = False Then
            FBCreateTableField("SYNC_N_INDIVPREISE", "WSHOPKZ", FBFeldtypen.SMALLINT, True)
        End If
        If FBExistsIndex("SYNC_N_INDIVPREISE", "SNIP_ADRNR") = False Then
            Dim SQL As String = "CREATE INDEX SNIP_ADRNR ON SYNC_N_INDIVPREISE (ADRNR);"
            ' An error while creating an index is swallowed. The remaining fields and indexes of
            ' both tables are still attempted.
            Try
                FBExecuteSQLNonQuery(SQL)
            Catch ex As Exception
            End Try
        End If

        If FBExistsIndex("SYNC_N_INDIVPREISE", "SNIP_ARTNR") = False Then
            Dim SQL As String = "CREATE INDEX SNIP_ARTNR ON SYNC_N_INDIVPREISE (ARTNR);"
            Try
                FBExecuteSQLNonQuery(SQL)
            Catch ex As Exception
            End Try
        End If

        If FBExistsIndex("SYNC_N_INDIVPREISE", "SNIP_WSHOPKZ") = False Then
            Dim SQL As String = "CREATE INDEX SNIP_WSHOPKZ ON SYNC_N_INDIVPREISE (WSHOPKZ);"
            Try
                FBExecuteSQLNonQuery(SQL)
            Catch ex As Exception
            End Try
        End If
        If FBExistsIndex("SYNC_N_INDIVPREISE", "SNIP_INDEX_LTZAEND") = False Then
            Dim SQL As String = "CREATE INDEX SNIP_INDEX_LTZAEND ON SYNC_N_INDIVPREISE (LTZAEND);"
            Try
                FBExecuteSQLNonQuery(SQL)
            Catch ex As Exception
            End Try
        End If

        ' The S table keys customers by CUSTID, a text field of length 32, instead of ADRNR as in
        ' the N table.
        If FBExistsTable("SYNC_S_INDIVPREISE") = False Then
            FBCreateTable("SYNC_S_INDIVPREISE", "SSIP", ("ID"))
        End If

        If FBExistsField("SYNC_S_INDIVPREISE", "CUSTID") = False Then
            FBCreateTableField("SYNC_S_INDIVPREISE", "CUSTID", FBFeldtypen.TEXT, True, (32))
        End If
        If FBExistsField("SYNC_S_INDIVPREISE", "ARTNR") = False Then
            FBCreateTableField("SYNC_S_INDIVPREISE", "ARTNR", FBFeldtypen.TEXT, True, 100)
        End If
        If FBExistsField("SYNC_S_INDIVPREISE", "ASPID") = False Then
            FBCreateTableField("SYNC_S_INDIVPREISE", "ASPID", FBFeldtypen.INTEGER, True, 0)
        End If

        If FBExistsField("SYNC_S_INDIVPREISE", "AB_MENGE") = False Then
            FBCreateTableField("SYNC_S_INDIVPREISE", "AB_MENGE", FBFeldtypen.INTEGER, True, 0)
        End If
        If FBExistsField("SYNC_S_INDIVPREISE", "CHANGE") = False Then
            FBCreateTableField("SYNC_S_INDIVPREISE", "CHANGE", FBFeldtypen.TEXT, True, 3)
        End If
        If FBExistsField("SYNC_S_INDIVPREISE", "LTZAEND") = False Then
            FBCreateTableField("SYNC_S_INDIVPREISE", "LTZAEND", FBFeldtypen.TIMESTAMP, True)
        End If

        ' A combined index on customer and article number, alongside the single-column indexes
        ' below.
        If FBExistsIndex("SYNC_S_INDIVPREISE", "SSIP_CUSTIDARTNR") = False Then
            Dim SQL As String = "CREATE INDEX SSIP_CUSTIDARTNR ON SYNC_S_INDIVPREISE (CUSTID,ARTNR);"
            Try
                FBExecuteSQLNonQuery(SQL)
            Catch ex As Exception
            End Try
        End If

        ' Despite its ADRNR name, this index covers the CUSTID column.
        If FBExistsIndex("SYNC_S_INDIVPREISE", "SSIP_ADRNR") = False Then
            Dim SQL As String = "CREATE INDEX SSIP_ADRNR ON SYNC_S_INDIVPREISE (CUSTID);"
            Try
                FBExecuteSQLNonQuery(SQL)
            Catch ex As Exception
            End Try
        End If
        If FBExistsIndex("SYNC_S_INDIVPREISE", "SSIP_ARTNR") = False Then
            Dim SQL As String = "CREATE INDEX SSIP_ARTNR ON SYNC_S_INDIVPREISE (ARTNR);"
            Try
                FBExecuteSQLNonQuery(SQL)
            Catch ex As Exception
            End Try
        End If
        If FBExistsIndex("SYNC_S_INDIVPREISE", "SSIP_INDEX_CHANGE") = False Then
            Dim SQL As String = "CREATE INDEX SSIP_INDEX_CHANGE ON SYNC_S_INDIVPREISE (CHANGE);"
            Try
                FBExecuteSQLNonQuery(SQL)
            Catch ex As Exception
            End Try
        End If
        If FBExistsIndex("SYNC_S_INDIVPREISE", "SSIP_INDEX_LTZAEND") = False Then
            Dim SQL As String = "CREATE INDEX SSIP_INDEX_LTZAEND ON SYNC_S_INDIVPREISE (LTZAEND);"
            Try
                FBExecuteSQLNonQuery(SQL)
            Catch ex As Exception
            End Try
        End If

    End Sub

    ''' <summary>
    ''' Returns the hex IDs of all ancestors of the given category, nearest parent first and root
    ''' last. The category itself is not included, and a root category gives an empty list.
    ''' </summary>
    Function GetAllCategorysPath_SQL(Kategorienummer As String) As List(Of String)
        ' SQL-Query, um die übergeordneten Kategorien aller Ebenen zu erhalten
        GetAllCategorysPath_SQL = New List(Of String)
        FindParentCategoryID(Kategorienummer, GetAllCategorysPath_SQL)
        Return GetAllCategorysPath_SQL
    End Function

    ''' <summary>
    ''' Each level runs a parameterized query on the shared MySQLVerbindung, which must already be
    ''' open. The found parent is added to the list shared by reference, and the search then
    ''' recurses on that parent.
    ''' </summary>
    Private Sub FindParentCategoryID(ByVal Kategorienummer As String, ByRef parentCategories As List(Of String))
        ' SQL-Query, um die übergeordneten Kategorien aller Ebenen zu erhalten
        Dim SQLQry = "SELECT hex(parent_id) FROM category WHERE id = unhex(@Kategorienummer)"

        Using sqlCommand As New MySqlCommand(SQLQry, MySQLVerbindung)
            sqlCommand.Parameters.AddWithValue("@Kategorienummer", Kategorienummer)
            ' ExecuteScalar returns Nothing when no category has this ID, and DBNull when its
            ' parent_id is NULL. Either value ends the recursion. For example, if C has parent B
            ' and B has parent A, the result is [B, A].
            Dim parentId = sqlCommand.ExecuteScalar()

            If parentId IsNot DBNull.Value AndAlso parentId IsNot Nothing Then
                ' The hex text is used as the next level's parameter. unhex accepts the upper case
                ' that hex produces.
                Dim parentIdString As String = Convert.ToString(parentId)
                parentCategories.Add(parentIdString)
                FindParentCategoryID(parentIdString, parentCategories)
            End If
        End Using
    End Sub


End Module
