' Builds a field-assignment formula for the field named in LblFeldname and writes it into
' TxtFeldzuweisung once the user confirms a Yes/No prompt. A first Select on the upper-cased field
' name only picks the prompt text and jumps to Ende for any other name. A second Select on the
' same name builds the string Wert from shop rows (loaded through MySQLFillDataset or
' MySQLGetStringVALUE) and from local records read through BPGlobalData_Lae, BPMandant_Ust and
' BPVersandarten. Most branches chain nested if(...) calls and close them by appending one ')' per
' opened if, using a counter that grows with the chain. EinstFormName decides whether customer.*
' or order.* source fields are referenced, and boError collects failures for a single message at
' Ende.
Imports System.Windows.Forms.DialogResult
Imports BpNT
Imports FirebirdSql.Data.FirebirdClient
Imports MySql.Data.MySqlClient
Imports System.Web
Imports ShopConnectFlex6.mdlMySQLDatenbank
Partial Public Class FrmEinstSync
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Handles the CmdMagic button. The text box is written only when Wert is non-empty at the end.
    ''' Paths that stop before adding anything to Wert leave the text box's current content in
    ''' place.
    ''' </summary>
    Private Sub CmdMagic_Click(sender As Object, e As EventArgs) Handles CmdMagic.Click
        Dim sSQL As String
        ' lCount counts the if( calls opened in a chain, so it gives the number of closing
        ' parentheses. Count receives the number of rows reported by ReadFieldListValuesChunk. In
        ' the COUNTRY_ID branch Count is used as its own if counter. It starts there at the
        ' default 0 because only one branch runs per click.
        Dim lCount, Count As Integer
        Dim arrayFieldList As Integer
        Dim arrayFields As Array
        Dim arrayFields1() As Object
        Dim sISOKennz As String
        Dim bEUKz As Boolean
        Dim Row As DataRow
        Dim Wert As String = ""
        Dim Msg As DialogResult
        Dim arrayNamen As New List(Of String)
        Dim arrayISOKennz As New List(Of String)
        Dim arrayISOEUKennz As New List(Of String)
        Dim myID As String
        ' Set only in the AUSLKDEUKZ and IKLSTKZ branches. The other branches report problems
        ' through their own message boxes or simply stop.
        Dim boError As Boolean = False

        Dim sMessage As String

        ' The main language id is loaded once, the first time it is empty. It is passed as a hex
        ' string into unhex() to filter the translation tables in the IKLSTKZ, ZAHLBED,
        ' DELIVERY_TIME_ID, UNIT_ID and VSDART queries, escaped with MySqlHelper.EscapeString each
        ' time. It is fetched even for field names that later fall through to Ende.
        If HauptspracheID = "" Then HauptspracheID = FBGetProgrammParameter("HauptspracheID", FBProgramParameterType.STRING, "APPPARAMETER", Nothing).ToString

        ' This Select only chooses the question text. Every name listed here needs a matching case
        ' in the second Select below, otherwise the user confirms and nothing is built. The ANRSB
        ' variants share the salutation question with ANR.
        Select Case LblFeldname.Text.ToUpper
            Case "AUSLKDEUKZ"
                sMessage = "Soll das Kennzeichen EU Ausland automatisch gesetzt werden?"
            Case "IKLSTKZ"
                sMessage = "Soll das Feld automatisch gefüllt werden?"
            Case "ANR", "LIASPANR", "REASPANR", "ANRSB", "LIASPANRSB", "REASPANRSB"
                sMessage = "Soll das Anredefeld automatisch gefüllt werden?"
            Case "LAND", "LILAND", "RELAND"
                sMessage = "Soll das Land automatisch gefüllt werden?"
            Case "NA1", "LINA1", "RENA1"
                sMessage = "Soll das Feld " & LblFeldname.Text.ToUpper & " (üblicherweise die Anrede) automatisch gefüllt werden?"
            Case "NA3", "LINA3", "RENA3"
                sMessage = "Soll das Feld " & LblFeldname.Text.ToUpper & " automatisch gefüllt werden?"
            Case "USTKAT"
                sMessage = "Soll die Umsatzsteuerkategorie automatisch gefüllt werden?"
            Case "ZAHLBED"
                sMessage = "Soll die verwendete Zahlart als Zahlungsbedingung übernommen werden?"
            Case "TAX_ID"
                sMessage = "Soll eine Steuersatzzuweisung automatisch erfolgen?"
            Case "UNIT_ID"
                sMessage = "Soll eine Zuweisungsvorlage für Maßeinheiten vorgegeben werden?"
            Case "DELIVERY_TIME_ID"
                sMessage = "Soll eine Zuweisungsvorlage für Lieferzeiten vorgegeben werden?"
            Case "COUNTRY_ID"
                sMessage = "Soll eine Zuweisungsvorlage für Länder vorgegeben werden?"
            Case "VSDART"
                sMessage = "Soll eine Zuweisungsvorlage für Versandarten vorgegeben werden?"
            Case Else
                GoTo Ende
        End Select


        ' Button2 is the default, so No is preselected and Enter cancels. A No answer jumps
        ' straight to Ende, before the wait cursor is set.
        Msg = MessageBox.Show(sMessage, LblFeldname.Text & " - " & "Automatisch setzen?", MessageBoxButtons.YesNo, MessageBoxIcon.Question,
                                MessageBoxDefaultButton.Button2, 0, False)
        If Msg = DialogResult.No Then
            GoTo Ende
        End If

        Cursor.Current = Cursors.WaitCursor

        ' The prompt text is logged, so the log shows which automatic assignment was run.
        Protokoll.WriteEntry("MagicButton wird ausgeführt: " & vbNewLine & sMessage, 999)


        ' Second dispatch on the same upper-cased name. Each case fills Wert or leaves it empty.
        Select Case LblFeldname.Text.ToUpper
            ' The chain yields True for every EU-flagged local country except DE that also exists
            ' in the shop's country table, and false for everything else. Example with FR and AT:
            ' "if(...=Land:FR,True," and "if(...=Land:AT,True," followed by "false" and then "))".
            Case "AUSLKDEUKZ"
                '   Array mit allen vorhandenen Ländern abrufen.
                sSQL = "Select lower(hex(id)) As id,iso from country;"

                ' A table that is Nothing afterwards counts as a failed query. This is the only
                ' check on the shop data before the per-country lookups below.
                MySQLFillDataset("country", 25, "", sSQL, "")
                If IsNothing(MySQLDataset.Tables("country")) Then
                    sMessage = "Kann keine Länder aus dem Shop einlesen..."
                    Protokoll.WriteErrorEntry(sMessage & vbNewLine & sSQL)
                    boError = True
                    Exit Select
                End If
                ' The record pointer is set to the first country before reading. The field list
                ' fixes the order inside each row array: index 0 is LandISOKennz and index 1 is
                ' EUKz. The loop below unpacks each row in exactly that order, and Count bounds
                ' it.
                BPGlobalData_Lae.First()
                arrayFieldList = BPGlobalData_Lae.AcquireFieldList("LandISOKennz:String,EUKz:Boolean")

                arrayFields = BPGlobalData_Lae.ReadFieldListValuesChunk(arrayFieldList, 10000, Count)
                lCount = 0
                For cnt = 0 To Count - 1
                    '   im BP den Eintrag mit der ISO Kennz. suchen
                    arrayFields1 = arrayFields.GetValue(cnt)
                    sISOKennz = CType(arrayFields1(0), String)
                    bEUKz = CType(arrayFields1(1), Boolean)
                    '   geht nur bei DE EU Ausland
                    If Not bEUKz Then
                        Protokoll.WriteEntry("Das gefunde Land: " & sISOKennz & " hat nicht den Haken: EU Ausland und wird hier übersprungen.", 999)
                        Continue For
                    ElseIf sISOKennz = "" Then
                        Protokoll.WriteErrorEntry("Ein EU Ausland wurde gefunden - das hat aber keine ISO Bezeichnung. Prüfen Sie die Länderliste im Büro+!")
                        Continue For
                    ElseIf sISOKennz = "DE" Then
                        Protokoll.WriteEntry("Das gefunden Lang Deutschland wird ausgenommen.", 999)
                        Continue For
                    End If

                    ' DataTable.Select filters the loaded shop countries by ISO code. A local EU
                    ' country missing from the shop sets boError, but the loop continues, so the
                    ' formula still holds all the countries that matched.
                    If MySQLDataset.Tables("country").Select("iso='" & sISOKennz & "'").Length = 0 Then
                        sMessage = "Das gefundene Büro+ Land: " & sISOKennz & " kann in der Länderliste des Shops nicht gefunden werden."
                        Protokoll.WriteErrorEntry(sMessage)
                        boError = True
                        Continue For
                    End If

                    ' The address download form tests the customer address country, while the
                    ' order download form tests the order shipping address country.
                    Select Case EinstFormName
                        Case EinstFormluarAufrufName.ADRESSEDOWNLOAD
                            Wert = Wert & "if(customer.customeraddress_country_id=Land:" & sISOKennz & ",True," & vbNewLine
                        Case EinstFormluarAufrufName.VORGANGDOWNLOAD
                            Wert = Wert & "if(order.ordershippingaddress_country_id=Land:" & sISOKennz & ",True," & vbNewLine
                        Case Else
                            Wert = ""
                    End Select
                    lCount += 1

                Next
                ' With no country added, the chain would be only "false". The branch stops and
                ' flags an error instead, and the text box is not touched.
                If lCount = 0 Then
                    boError = True
                    Exit Select
                End If

                ' "false" is the final else value. PadRight to length + lCount appends exactly
                ' lCount ')' characters, one for each if( opened in the loop.
                Wert = Wert & "false"
                Wert = Wert.PadRight(Wert.Length + lCount, ")")

            ' Reads the shop customer groups that show gross prices. The resulting chain yields
            ' True when the customer's group is one of them, and false otherwise.
            Case "IKLSTKZ"
                sSQL = "SELECT  `customer_group`.`display_gross`, `customer_group`.`id`, `customer_group_translation`.`name` FROM `customer_group_translation`"
                sSQL = sSQL & "  RIGHT OUTER JOIN `customer_group` ON (`customer_group_translation`.`customer_group_id` = `customer_group`.`id`)"
                ' Because the WHERE clause tests a translation column, only groups that have a
                ' translation in the main language are returned.
                sSQL = sSQL & " where customer_group_translation.language_id=unhex('" & MySqlHelper.EscapeString(HauptspracheID) & "') and  `customer_group`.`display_gross` = 1;"

                MySQLFillDataset("customer_group", 25, "", sSQL, "")
                If IsNothing(MySQLDataset.Tables("customer_group")) Then
                    Protokoll.WriteErrorEntry("Die MySQL Abfrage zum Einlesen von Customer_Groups ist fehlgeschlagen." & vbNewLine & sSQL)
                    boError = True
                    Exit Select
                End If
                lCount = 0
                For Each Row In MySQLDataset.Tables("customer_group").Rows
                    ' Group names become Kundengruppe identifiers: '.' becomes '_', and spaces and
                    ' '-' are removed. Example: "Standard-Kunden 1.0" turns into
                    ' Kundengruppe:StandardKunden1_0.
                    Wert = Wert & "if(customer.customergroup_id=Kundengruppe:" & Replace(Replace(Replace(StringNOTDBNull(Row("name"), ""), ".", "_"), " ", ""), "-", "") & ",True," & vbNewLine

                    lCount += 1
                Next
                ' An empty result is logged separately from a failed query and also sets boError.
                If lCount = 0 Then
                    Protokoll.WriteErrorEntry("Eine Liste mit Customer_Groups konnte zwar eingelesen werden - diese ist aber leer." & vbNewLine & sSQL)
                    boError = True
                    Exit Select
                End If

                Wert = Wert & "false"
                Wert = Wert.PadRight(Wert.Length + lCount, ")")

            ' Maps each local country to its Landnr when it has an ISO code, a non-zero Landnr and
            ' a matching shop country. Example: local ISO AT with Landnr 7 gives
            ' "if(customer.customeraddress_country_id=Land:AT,7,". Unlike AUSLKDEUKZ, failures
            ' here stop silently, without setting boError.
            Case "LAND", "LILAND", "RELAND"
                ' die Liste der Länder suchen:

                sSQL = "Select lower(hex(id)) as id,iso from country;"

                MySQLFillDataset("country", 25, "", sSQL, "")
                If IsNothing(MySQLDataset.Tables("country")) Then
                    Exit Select
                End If

                BPGlobaldata_Lae.First()
                ' The field list fixes index 0 as the ISO code and index 1 as Landnr for each row
                ' array.
                arrayFieldList = BPGlobalData_Lae.AcquireFieldList("LandISOKennz:String,Landnr:Integer")
                arrayFields = BPGlobalData_Lae.ReadFieldListValuesChunk(arrayFieldList, 10000, Count)
                lCount = 0

                For cnt = 0 To Count - 1
                    '   im BP den Eintrag mit der ISO Kennz. suchen
                    arrayFields1 = arrayFields.GetValue(cnt)
                    sISOKennz = CType(arrayFields1(0), String)
                    If sISOKennz = "" Then Continue For
                    ' Countries whose Landnr is empty or "0" cannot be a result value, so they are
                    ' left out of the chain.
                    If arrayFields1(1).ToString = "" Or arrayFields1(1).ToString = "0" Then Continue For
                    If MySQLDataset.Tables("country").Select("iso='" & sISOKennz & "'").Length = 0 Then

                        Continue For
                    End If

                    ' On the order form, LILAND reads the shipping address. LAND and RELAND both
                    ' read the billing address. On the address form, all three names use the
                    ' customer address.
                    Select Case EinstFormName
                        Case EinstFormluarAufrufName.ADRESSEDOWNLOAD
                            Wert = Wert & "if(customer.customeraddress_country_id=Land:" & sISOKennz & "," & arrayFields1(1).ToString & "," & vbNewLine
                        Case EinstFormluarAufrufName.VORGANGDOWNLOAD
                            If LblFeldname.Text.ToUpper = "LILAND" Then
                                Wert = Wert & "if(order.ordershippingaddress_country_id=Land:" & sISOKennz & "," & arrayFields1(1).ToString & "," & vbNewLine
                            Else
                                Wert = Wert & "if(order.orderbillingaddress_country_id=Land:" & sISOKennz & "," & arrayFields1(1).ToString & "," & vbNewLine
                            End If
                        Case Else
                            Wert = ""
                    End Select

                    lCount += 1

                Next
                If lCount = 0 Then
                    Exit Select
                Else
                    ' "276" is appended as the final else value for addresses whose country
                    ' matched none of the tests. lCount then closes every opened if.
                    Wert = Wert & "276"
                    Wert = Wert.PadRight(Wert.Length + lCount, ")")
                End If

            ' A single if compares the address salutation id with the shop id for key 'mrs'. It
            ' yields 'Frau' on a match and 'Herr' for anything else, including an address with no
            ' salutation. Ids are compared as lower-case hex, the same form the query returns.
            Case "ANR", "LIASPANR", "REASPANR"  ' Anredefeld Musterbrief
                sSQL = "select lower(hex(id)) as id from salutation where salutation.salutation_key='mrs';"
                myID = MySQLGetStringVALUE(sSQL)
                ' An empty result is treated as a missing salutation. Wert stays empty in that
                ' case, so the text box keeps its content.
                If myID = "" Then
                    MessageBox.Show("Anrede kann nicht automatisch gefüllt werden - die Anrede 'mrs' = 'Frau' kann im Shop nicht gefunden werden.")
                    Exit Select
                End If
                Select Case EinstFormName
                    Case EinstFormluarAufrufName.ADRESSEDOWNLOAD
                        Wert = "if(customer.customeraddress_salutation_id='" & myID & "','Frau','Herr')"
                    Case EinstFormluarAufrufName.VORGANGDOWNLOAD
                        If LblFeldname.Text.ToUpper = "LIASPANR" Then
                            Wert = "if(order.ordershippingaddress_salutation_id='" & myID & "','Frau','Herr')"
                        Else
                            Wert = "if(order.orderbillingaddress_salutation_id='" & myID & "','Frau','Herr')"
                        End If
                    Case Else
                        Wert = ""
                End Select


            ' Builds a letter greeting: the 'mr' id gives "Sehr geehrter ...", the 'mrs' id gives
            ' "Sehr geehrte ...", and any other value gives the general greeting. Only the 'mr'
            ' lookup is checked for an empty result. The 'mrs' id is fetched again inside each
            ' form case and inserted as returned.
            Case "ANRSB", "LIASPANRSB", "REASPANRSB" 'Anredefeld Serienbrief
                sSQL = "select lower(hex(id)) as id from salutation where salutation.salutation_key='mr';"
                myID = MySQLGetStringVALUE(sSQL)
                If myID = "" Then
                    MessageBox.Show("Anrede Serienbrief kann nicht automatisch gefüllt werden - die Anrede 'mr' = 'Herr' im Shop kann nicht gefunden werden.")
                    Exit Select
                End If
                Select Case EinstFormName
                    Case EinstFormluarAufrufName.ADRESSEDOWNLOAD
                        Wert = "if (customer.customeraddress_salutation_id='" & myID & "', 'Sehr geehrter #ANR #AVN #ANN', " & vbNewLine
                        ' Anrede weiblich:
                        sSQL = "select lower(hex(id)) as id from salutation where salutation.salutation_key='mrs';"
                        myID = MySQLGetStringVALUE(sSQL)
                        Wert = Wert & "if (customer.customeraddress_salutation_id='" & myID & "', 'Sehr geehrte #ANR #AVN #ANN', " & vbNewLine
                        ' The two opened ifs are closed with a fixed "))".
                        Wert = Wert & "'Sehr geehrte Damen und Herren'))"
                    Case EinstFormluarAufrufName.VORGANGDOWNLOAD
                        If LblFeldname.Text.ToUpper = "LIASPANRSB" Then
                            Wert = "if (order.ordershippingaddress_salutation_id='" & myID & "', 'Sehr geehrter #ANR #AVN #ANN', " & vbNewLine
                            ' Anrede weiblich:
                            sSQL = "select lower(hex(id)) as id from salutation where salutation.salutation_key='mrs';"
                            myID = MySQLGetStringVALUE(sSQL)
                            Wert = Wert & "if (order.ordershippingaddress_salutation_id='" & myID & "', 'Sehr geehrte #ANR #AVN #ANN', " & vbNewLine
                            Wert = Wert & "'Sehr geehrte Damen und Herren'))"
                        Else
                            Wert = "if (order.orderbillingaddress_salutation_id='" & myID & "', 'Sehr geehrter #ANR #AVN #ANN', " & vbNewLine
                            ' Anrede weiblich:
                            sSQL = "select lower(hex(id)) as id from salutation where salutation.salutation_key='mrs';"
                            myID = MySQLGetStringVALUE(sSQL)
                            Wert = Wert & "if (order.orderbillingaddress_salutation_id='" & myID & "', 'Sehr geehrte #ANR #AVN #ANN', " & vbNewLine
                            Wert = Wert & "'Sehr geehrte Damen und Herren'))"
                        End If
                    Case Else
                        Wert = ""
                End Select

            Case "NA1"
                ' The chain has three levels: a non-empty company gives 'Firma', the 'mrs' id
                ' gives 'Frau', an empty salutation gives '', and anything else gives 'Herr'. The
                ' fixed ")))" closes the three ifs. Wert already holds the company test before the
                ' salutation lookup runs.
                Wert = "if(customer.customeraddress_company<>'','Firma'," & vbNewLine
                sSQL = "select lower(hex(id)) as id from salutation where salutation.salutation_key='mrs';"
                myID = MySQLGetStringVALUE(sSQL)
                If myID = "" Then
                    MessageBox.Show("Anrede (Na1) kann nicht automatisch gefüllt werden - die Anrede 'mrs' = 'Frau' kann im Shop nicht gefunden werden.")
                    Exit Select
                End If
                Wert = Wert & "if(customer.customeraddress_salutation_id='" & myID & "','Frau'," & vbNewLine
                Wert = Wert & "if(nullsafe(customer.customeraddress_salutation_id)='','','Herr')))"

            Case "LINA1"
                ' Same logic as NA1, applied to the order shipping address.
                Wert = "if(order.ordershippingaddress_company<>'','Firma'," & vbNewLine
                sSQL = "select lower(hex(id)) as id from salutation where salutation.salutation_key='mrs';"
                myID = MySQLGetStringVALUE(sSQL)
                If myID = "" Then
                    MessageBox.Show("Anrede (LiNa1) kann nicht automatisch gefüllt werden - die Anrede 'mrs' = 'Frau' kann im Shop nicht gefunden werden.")
                    Exit Select
                End If
                Wert = Wert & "if(order.ordershippingaddress_salutation_id='" & myID & "','Frau'," & vbNewLine
                Wert = Wert & "if(nullsafe(order.ordershippingaddress_salutation_id)='','','Herr')))"

            Case "RENA1"
                ' Same logic as NA1, applied to the order billing address.
                Wert = "if(order.orderbillingaddress_company<>'','Firma'," & vbNewLine
                sSQL = "select lower(hex(id)) as id from salutation where salutation.salutation_key='mrs';"
                myID = MySQLGetStringVALUE(sSQL)
                If myID = "" Then
                    MessageBox.Show("Anrede (ReNa1) kann nicht automatisch gefüllt werden - die Anrede 'mrs' = 'Frau' kann im Shop nicht gefunden werden.")
                    Exit Select
                End If
                Wert = Wert & "if(order.orderbillingaddress_salutation_id='" & myID & "','Frau'," & vbNewLine
                Wert = Wert & "if(nullsafe(order.orderbillingaddress_salutation_id)='','','Herr')))"

            Case "NA3"
                ' Yields '' when there is no company. With a company, it yields the salutation
                ' word followed by first and last name, joined with spaces, for example "Frau
                ' <first name> <last name>". The outer if is closed by the ')' at the end of the
                ' name expression.
                Wert = "if(customer.customeraddress_company=''," & "''," & vbNewLine
                sSQL = "select lower(hex(id)) as id from salutation where salutation.salutation_key='mrs';"
                myID = MySQLGetStringVALUE(sSQL)
                If myID = "" Then
                    MessageBox.Show("Feld Na3 kann nicht automatisch gefüllt werden - die Anrede 'mrs' = 'Frau' kann im Shop nicht gefunden werden.")
                    Exit Select
                End If

                Wert = Wert & "if(customer.customeraddress_salutation_id='" & myID & "','Frau','Herr')" & vbNewLine
                Wert = Wert & " + ' ' + customer.customeraddress_first_name + ' ' + customer.customeraddress_last_name)"

            Case "LINA3"
                ' Same pattern as NA3, applied to the order shipping address.
                Wert = "if(order.ordershippingaddress_company=''," & "''," & vbNewLine
                sSQL = "select lower(hex(id)) as id from salutation where salutation.salutation_key='mrs';"
                myID = MySQLGetStringVALUE(sSQL)
                If myID = "" Then
                    MessageBox.Show("Feld Na3 kann nicht automatisch gefüllt werden - die Anrede 'mrs' = 'Frau' kann im Shop nicht gefunden werden.")
                    Exit Select
                End If

                Wert = Wert & "if(order.ordershippingaddress_salutation_id='" & myID & "','Frau','Herr')" & vbNewLine
                Wert = Wert & " + ' ' + order.ordershippingaddress_first_name + ' ' + order.ordershippingaddress_last_name)"

            Case "RENA3"
                ' Same pattern as NA3, applied to the order billing address.
                Wert = "if(order.orderbillingaddress_company=''," & "''," & vbNewLine
                sSQL = "select lower(hex(id)) as id from salutation where salutation.salutation_key='mrs';"
                myID = MySQLGetStringVALUE(sSQL)
                If myID = "" Then
                    MessageBox.Show("Feld Na3 kann nicht automatisch gefüllt werden - die Anrede 'mrs' = 'Frau' kann im Shop nicht gefunden werden.")
                    Exit Select
                End If

                Wert = Wert & "if(order.orderbillingaddress_salutation_id='" & myID & "','Frau','Herr')" & vbNewLine
                Wert = Wert & " + ' ' + order.orderbillingaddress_first_name + ' ' + order.orderbillingaddress_last_name)"

            ' Builds a tax category chain over the EU-flagged countries that exist in the shop: DE
            ' yields 1, entries in arrayISOKennz yield 2, entries in arrayISOEUKennz yield 3, and
            ' 2 is the final else value. Example with DE and FR: "if(...Land:DE,1," then
            ' "if(...Land:FR,3," then "2))".
            Case "USTKAT"   '   UstKa
                sSQL = "Select lower(hex(id)) as id,iso from country;"

                MySQLFillDataset("country", 25, "", sSQL, "")
                If IsNothing(MySQLDataset.Tables("country")) Then
                    Exit Select
                End If

                ' Any range set on BPGlobaldata and BPGlobaldata_Lae is cancelled first, and each
                ' object is then moved to its first record before the country fields are read.
                If BPGlobaldata.IsRanged Then BPGlobaldata.CancelRange()
                BPGlobaldata.First()

                If BPGlobaldata_Lae.IsRanged Then BPGlobaldata_Lae.CancelRange()
                BPGlobaldata_Lae.First()
                arrayFieldList = BPGlobalData_Lae.AcquireFieldList("LandISOKennz:String,EUKz:Boolean")
                arrayFields = BPGlobalData_Lae.ReadFieldListValuesChunk(arrayFieldList, 10000, Count)

                lCount = 0
                arrayNamen.Clear()
                arrayISOKennz.Clear()
                arrayISOEUKennz.Clear()

                Wert = ""
                For cnt = 0 To Count - 1
                    '   im BP den Eintrag mit der ISO Kennz. suchen
                    arrayFields1 = arrayFields.GetValue(cnt)
                    sISOKennz = CType(arrayFields1(0), String)
                    bEUKz = CType(arrayFields1(1), Boolean)
                    '   geht nur bei DE EU Ausland
                    If Not bEUKz Then Continue For
                    If sISOKennz = "" Then Continue For

                    If MySQLDataset.Tables("country").Select("iso='" & sISOKennz & "'").Length = 0 Then
                        Continue For
                    End If
                    ' Hier jetzt eigenen Block bei DE 
                    If sISOKennz = "DE" Then
                        Wert = Wert & "if(customer.customeraddress_country_id=Land:DE,1," & vbNewLine
                        lCount = lCount + 1
                        Continue For
                    End If

                    If bEUKz Then
                        arrayISOEUKennz.Add(sISOKennz)
                        ' lCount grows once per country that ends up in the chain. DE is counted
                        ' above, so the padding matches all opened ifs.
                        lCount = lCount + 1
                    Else
                        arrayISOKennz.Add(sISOKennz)
                        lCount = lCount + 1
                    End If
                Next

                For Each sISOKennz In arrayISOKennz
                    Wert = Wert & "if(customer.customeraddress_country_id=Land:" & sISOKennz & ",2," & vbNewLine
                Next
                For Each sISOKennz In arrayISOEUKennz
                    Wert = Wert & "if(customer.customeraddress_country_id=Land:" & sISOKennz & ",3," & vbNewLine
                Next
                If lCount = 0 Then Exit Select

                Wert = Wert & "2"
                Wert = Wert.PadRight(Wert.Length + lCount, ")")
                ' For orders, a text replace turns customer.customeraddress_country_id into
                ' order.ordershippingaddress_country_id, so the category follows the shipping
                ' address. This works because every generated test starts with
                ' "customer.customer".
                If EinstFormName = EinstFormluarAufrufName.VORGANGDOWNLOAD Then
                    Wert = Replace(Wert, "customer.customer", "order.ordershipping")
                End If

            ' Maps a payment method id to its name in the main language, with 'unbekannt' as the
            ' final else value. The address form tests the customer's default payment method, and
            ' the order form tests the order transaction's payment method. For any other form
            ' lCount stays 0, and the branch ends with Wert empty.
            Case "ZAHLBED"  '   Zahlungsbedingungen
                '   die Zahlarten sind im Shop definiert:
                sSQL = "Select lcase(hex(payment_method_id)) as id,name from payment_method_translation"
                sSQL = sSQL & " where language_id=unhex('" & MySqlHelper.EscapeString(HauptspracheID) & "');"

                MySQLFillDataset("paymentmethod", 27, "", sSQL, "")
                If IsNothing(MySQLDataset.Tables("paymentmethod")) Then
                    Exit Select
                End If
                If MySQLDataset.Tables("paymentmethod").Rows.Count = 0 Then
                    Exit Select
                End If
                Wert = ""
                lCount = 0
                Select Case EinstFormName
                    Case EinstFormluarAufrufName.ADRESSEDOWNLOAD
                        For Each Row In MySQLDataset.Tables("paymentmethod").Rows
                            ' Names are inserted between single quotes exactly as stored in the
                            ' shop.
                            Wert = Wert & "IF(customer.customer_default_payment_method_id='" & Row("id").ToString & "','" & Row("name").ToString & "'," & vbNewLine
                            lCount = lCount + 1
                        Next
                    Case EinstFormluarAufrufName.VORGANGDOWNLOAD
                        For Each Row In MySQLDataset.Tables("paymentmethod").Rows
                            Wert = Wert & "IF(order.ordertransaction_payment_method_id='" & Row("id").ToString & "','" & Row("name").ToString & "'," & vbNewLine
                            lCount = lCount + 1
                        Next
                End Select

                If lCount = 0 Then Exit Select
                ' The newline comes before the padding, so all closing ')' characters land
                ' together on the last line.
                Wert = Wert & "'unbekannt'" & vbNewLine
                Wert = Wert.PadRight(Wert.Length + lCount, ")")

            ' Produces a template rather than a finished formula. There is one IF per local tax
            ' key, comparing the trimmed first two characters of Artikel.StSchl and holding a
            ' placeholder for the shop id, followed by reference lists of shop tax ids and local
            ' tax keys. The user has to put in the real ids by hand.
            Case "TAX_ID"   '   Steuerid zur Ameise
                Wert = "Es muss eine Wenn -> Dann Abfrage erstellt werden etwa wie folgt:" & vbNewLine
                ' BPMandant_Ust is walked from First to Eof here and walked again from First for
                ' the reference list below, so both passes cover the same records.
                BPMandant_Ust.First()
                lCount = 0
                While Not BPMandant_Ust.Eof
                    Wert = Wert & "IF(Atrim$(Left$(Artikel.StSchl,2))='" & StringNOTDBNull(BPMandant_Ust.Fields("StSchl").Text, "") & "','<id aus dem Shop>'," & vbNewLine
                    lCount = lCount + 1
                    BPMandant_Ust.Next()
                End While
                Wert = Wert & "'<Standard ID>'" & vbNewLine
                Wert = Wert.PadRight(Wert.Length + lCount, ")")

                Wert = Wert & vbNewLine
                Wert = Wert & "Das sind die IDs der jeweiligen Steuern aus dem Shop:" & vbNewLine
                sSQL = "Select lcase(hex(id)) as id,name,tax_rate from tax;"

                MySQLFillDataset("tax", 17, "", sSQL, "")
                ' If the tax query fails, Wert already holds the template, so that part is still
                ' written to the text box without the shop list.
                If IsNothing(MySQLDataset.Tables("tax")) Then
                    Exit Select
                End If
                For Each Row In MySQLDataset.Tables("tax").Rows
                    Wert = Wert & Row("name").ToString & "(" & Row("tax_rate").ToString & "): " & Row("id").ToString & vbNewLine
                Next

                Wert = Wert & vbNewLine
                Wert = Wert & "Das sind die Nummern aus büro+:" & vbNewLine
                BPMandant_Ust.First()
                While Not BPMandant_Ust.Eof
                    Wert = Wert & StringNOTDBNull(BPMandant_Ust.Fields("StSchl").Text, "") & ": " & BPMandant_Ust.Fields("bez").Text &
                    " (" & DoubleNOTDBNull(BPMandant_Ust.Fields("Sz").Value, 0).ToString & ")" & vbNewLine
                    BPMandant_Ust.Next()
                End While
            ' A template that checks whether the sum of the two availability quantities is above
            ' zero, with placeholder ids for the in-stock and not-in-stock cases, followed by the
            ' shop's delivery time ids in the main language.
            Case "DELIVERY_TIME_ID"   '   Lieferzeit
                Wert = "Es muss eine Wenn -> Dann Abfrage erstellt werden etwa wie folgt:" & vbNewLine
                Wert = Wert & "IF(ARTIKEL.VerfMge + ARTIKEL.SLiVerfMge>0 , '<id aus dem Shop für sofort verfügbar>'," & vbNewLine
                Wert = Wert & "'<id aus dem Shop, wenn nicht sofort verfügbar>')" & vbNewLine
                Wert = Wert & vbNewLine
                Wert = Wert & "Das sind die IDs der möglichen Lieferzeitangaben aus dem Shop:" & vbNewLine

                sSQL = "Select lcase(hex(delivery_time_id)) as id,name from delivery_time_translation"
                sSQL = sSQL & " where language_id=unhex('" & MySqlHelper.EscapeString(HauptspracheID) & "');"

                MySQLFillDataset("deliverytime", 37, "", sSQL, "")
                If IsNothing(MySQLDataset.Tables("deliverytime")) Then
                    Exit Select
                End If

                For Each Row In MySQLDataset.Tables("deliverytime").Rows
                    Wert = Wert & Row("name").ToString & "(" & Row("name").ToString & "): " & Row("id").ToString & vbNewLine
                Next
                Wert = Wert & vbNewLine
            ' A template that maps the content unit codes 1 to 6 in ARTIKEL.InhaltEinh to
            ' placeholder shop unit ids, followed by the shop units and the local code list. It is
            ' text for the user to edit, not a usable formula.
            Case "UNIT_ID"   '   Maßeinheit
                Wert = "Hier geht es um die Maßeinheit - nicht die eigentliche Einheit des Artikels: " & vbNewLine
                Wert = Wert & "also die Bezeichnung 'Liter' bei der Inhaltsangabe einer Flasche" & vbNewLine
                Wert = Wert & "Es muss eine IF Abfrage zusammengestellt werden ähnlich wie folgt:" & vbNewLine
                Wert = Wert & vbNewLine
                Wert = Wert & "IF(ARTIKEL.InhaltEinh=1,'<die kryptische ID für 'Gramm' aus dem Shop>'," & vbNewLine
                Wert = Wert & "IF(ARTIKEL.InhaltEinh=2,'<die kryptische ID für 'Kilogramm' aus dem Shop>'" & vbNewLine
                Wert = Wert & "IF(ARTIKEL.InhaltEinh=3,'<die kryptische ID für 'Milliliter' aus dem Shop>'" & vbNewLine
                Wert = Wert & "IF(ARTIKEL.InhaltEinh=4,'<die kryptische ID für 'Liter' aus dem Shop>'" & vbNewLine
                Wert = Wert & "IF(ARTIKEL.InhaltEinh=5,'<die kryptische ID für 'Meter' aus dem Shop>'" & vbNewLine
                Wert = Wert & "IF(ARTIKEL.InhaltEinh=6,'<die kryptische ID für 'Quadratmeter' aus dem Shop>'" & vbNewLine
                Wert = Wert & "<Standard-ID aus dem Shop oder leer>" & vbNewLine
                Wert = Wert & "))))))" & vbNewLine
                Wert = Wert & "Also immer eine IF Abfrage mit einer Zieleinheit, am Ende eine Standard-Einheit, die verwendet wird, wenn keine Einheit zugewiesen werden kann."
                Wert = Wert & vbNewLine
                Wert = Wert & vbNewLine & "Die möglichen Einheiten im Shop:" & vbNewLine
                sSQL = "Select lcase(hex(unit_id)) as id,name from unit_translation"
                sSQL = sSQL & " where language_id=unhex('" & MySqlHelper.EscapeString(HauptspracheID) & "');"

                MySQLFillDataset("unit", 34, "", sSQL, "")
                If IsNothing(MySQLDataset.Tables("unit")) Then
                    Exit Select
                End If
                ' When the shop has no translated units, the user is told so. Wert already holds
                ' the template head, so the template is still written.
                If MySQLDataset.Tables("unit").Rows.Count = 0 Then
                    MsgBox("Keine Maßeinheiten im Shop definiert - diese müssen erst über den Admin Bereich im Shop definiert und übersetzt werden!")
                    Exit Select
                End If

                For Each Row In MySQLDataset.Tables("unit").Rows
                    Wert = Wert & "'" & Row("name").ToString & "' -> '" & Row("id").ToString & "'," & vbNewLine
                Next
                Try
                    Wert = Wert & vbNewLine & vbNewLine & "Die möglichen Einheiten im büro+ / ERP-Complete für Artikel.InhaltEinh" & vbNewLine
                    Wert = Wert & "0 = unbelegt - hier nicht verwendet" & vbNewLine
                    Wert = Wert & "1 = Gramm" & vbNewLine
                    Wert = Wert & "2 = Kilogramm" & vbNewLine
                    Wert = Wert & "3 = Milliliter" & vbNewLine
                    Wert = Wert & "4 = Liter" & vbNewLine
                    Wert = Wert & "5 = Meter" & vbNewLine
                    Wert = Wert & "6 = Quadratmeter" & vbNewLine

                Catch ex As Exception

                End Try
                Wert = Wert & vbNewLine
                ' The closing hint tells the user to delete all helper text, so that the field
                ' keeps only the expression from the first IF to its last ')'.
                Wert = Wert & "Der gesamte Hinweis-Zusatztext darf in der Feldformel natürlich nicht drin stehen und muss wieder entfernt werden - er dient nur als Hilfestellung. Die Funktion muss direkt mit ""IF"" abfangen und mit "")"" aufhören. Jede Klammer, die geöffnet wird muss auch geschlossen werden!"

            ' Walks all local countries. Each one whose ISO code exists in the shop adds an IF on
            ' ANSCHRIFTEN.Land. The final else value is Land:DE when the shop has DE, otherwise a
            ' single double-quote character. Example: LandNr 3 with ISO AT gives
            ' "IF(ANSCHRIFTEN.Land=3,Land:AT," followed by "Land:DE" and ")".
            Case "COUNTRY_ID" ' Länder
                Wert = ""
                Try
                    BPGlobalData_Lae.First()
                    Do Until BPGlobalData_Lae.Eof
                        If StringNOTDBNull(BPGlobalData_Lae.Fields("LandISOKennz").Text, "").Length > 0 Then
                            ' There is one shop query per local country with an ISO code. The code
                            ' is escaped before it is placed in the SQL text.
                            sSQL = "Select lcase(hex(id)) from country where iso='" & MySqlHelper.EscapeString(BPGlobalData_Lae.Fields("LandISOKennz").Text) & "';"
                            If MySQLGetStringVALUE(sSQL) <> "" Then
                                Count = Count + 1
                                Wert = Wert & "IF(ANSCHRIFTEN.Land=" & BPGlobalData_Lae.Fields("LandNr").Text & ",Land:" & BPGlobalData_Lae.Fields("LandISOKennz").Text & "," & vbNewLine
                            End If
                        End If
                        BPGlobalData_Lae.Next()
                    Loop
                    sSQL = "Select lcase(hex(id)) from country where iso='DE';"
                    If MySQLGetStringVALUE(sSQL) <> "" Then
                        Wert = Wert & "Land:DE" & vbNewLine
                    Else
                        Wert = Wert & """" & vbNewLine
                    End If
                    For i As Integer = 1 To Count
                        Wert = Wert & ")"
                    Next
                Catch ex As Exception
                    Wert = ""
                End Try
            Case "VSDART" ' Versandarten
                ' A template with one IF per shop shipping method, using the placeholder
                ' Versandart:bbbb as the target and Versandart:ffff as the default. It is followed
                ' by the shop methods as id and name and by the local shipping method names,
                ' written with the Versandart: prefix used in the formula.
                sSQL = "Select lcase(hex(shipping_method_id)) as id,name from shipping_method_translation "
                sSQL = sSQL & " WHERE `shipping_method_translation`.`language_id` = unhex('" & MySqlHelper.EscapeString(HauptspracheID) & "');"
                MySQLFillDataset("shippingmethod", 28, "", sSQL, "")
                Wert = "Es muss eine IF Abfrage zusammengestellt werden ähnlich wie folgt:" & vbNewLine
                For Each Row In MySQLDataset.Tables("shippingmethod").Rows
                    Wert = Wert & "IF(order.orderdelivery_shipping_method_id='" & StringNOTDBNull(Row("id"), "") & "', Versandart:bbbb ," & vbNewLine
                Next
                Wert = Wert & "Versandart:ffff" & vbNewLine
                ' One ')' per shop row, matching the one IF written per row above.
                For i As Integer = 1 To MySQLDataset.Tables("shippingmethod").Rows.Count
                    Wert = Wert & ")"
                Next
                Wert = Wert & vbNewLine
                Wert = Wert & "Also immer eine IF Abfrage mit einer Zielversandart, am Ende eine Standard-Versandart (Platzhalter ffff), die verwendet wird, wenn keine Versandart zugewiesen werden kann." & vbNewLine
                Wert = Wert & "Versandarten im Shop:" & vbNewLine
                For Each Row In MySQLDataset.Tables("shippingmethod").Rows
                    Wert = Wert & StringNOTDBNull(Row("id"), "") & " - " & StringNOTDBNull(Row("name"), "") & vbNewLine
                Next

                Try
                    Wert = Wert & vbNewLine & "Die möglichen Versandarten im büro+:" & vbNewLine
                    BPVersandarten.First()
                    Do Until BPVersandarten.Eof
                        Wert = Wert & "Versandart:" & Replacestr(StringNOTDBNull(BPVersandarten.Fields("Bez").Text, ""), " ", "_") & vbNewLine
                        BPVersandarten.Next()
                    Loop
                Catch ex As Exception

                End Try

                Wert = Wert & vbNewLine
                Wert = Wert & "Der gesamte Hinweis-Zusatztext darf in der Feldformel natürlich nicht drin stehen und muss wieder entfernt werden - er dient nur als Hilfestellung. Die Funktion muss direkt mit ""IF"" abfangen und mit "")"" aufhören. Jede Klammer, die geöffnet wird muss auch geschlossen werden!"

            Case Else
                Wert = ""
        End Select
        ' Only a non-empty result replaces the text box content.
        If Wert.Length > 0 Then

            TxtFeldzuweisung.Text = Wert
        End If
' Every path ends here, including a declined prompt and an unknown field name. The summary message
' appears only when boError was set. The cursor is reset whether or not the wait cursor was ever
' shown.
Ende:
        If boError Then
            MessageBox.Show("Es gab Fehler beim MagicButton --> Protokoll anschauen!")
        End If
        Cursor.Current = Cursors.Default
    End Sub

End Class
