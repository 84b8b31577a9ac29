' Keeps the Firebird table FELDZUWEISUNGEN in step with the fields that the BpNT datasets
' currently expose, for every target table name passed in. For each name the matching AutoDataSet
' is walked field by field behind a progress window: accessible, mappable fields get their DOWN
' row inserted or refreshed, and stored DOWN rows whose field the dataset can no longer resolve
' are marked invisible. Afterwards a fixed set of default expressions and mandatory flags is
' written into existing rows. Standard fields are then hidden and a few re-shown. The steps share
' the local HashSets and run in this order because later updates override earlier ones.
Imports System.Data.SqlClient
Imports System.Net.Mail
Imports System.Xml.XPath

Imports FirebirdSql.Data.FirebirdClient
Imports BpNT
Imports System.Drawing.Imaging
Imports System.Text.RegularExpressions
Imports System.Web

Partial Module MdlSCSWFlex6

    ''' <summary>
    ''' Returns True whenever execution reaches the end; there is no path in this method that
    ''' returns False. Every statement goes through the FB helper routines or an FbCommand on
    ''' FB_Tabellen, so that connection and the module datasets BPAdressen, BPAnschriften,
    ''' BpAnsprechpartner, BPVorgang and BPVorgangposition must be ready before the call.
    ''' </summary>
    Public Function Feldzuweisungsliste_BP_aktualisieren(Tabellennamen As List(Of String)) As Boolean
        'Entkoppelt am 13.10.2021
        Dim neueZuweisungen As List(Of String) = New List(Of String)
        ' Collects "Zieltabelle,Feldname" keys to be set invisible=1 near the end; being a
        ' HashSet, a key added twice is applied once.
        Dim neueFelderinvisible As HashSet(Of String) = New HashSet(Of String)
        ' Keys in this set are applied after neueFelderinvisible and set invisible=0, so they win
        ' over any hiding pattern that also matches them.
        Dim neueFelderinvisibleOFF As HashSet(Of String) = New HashSet(Of String)


        ' Reused as the split result in both string loops: five ';'-separated parts for the
        ' defaults, two ','-separated parts for the visibility keys.
        Dim CommonZiele As String()

        Dim Ads As BpNT.AutoDataSet = Nothing
        Dim oField As BpNT.IAutoField
        Dim BPSQLBefehl As String

        Dim Newpos As Point = New Point
        Dim Felderzaehlen As Integer
        Dim CheckSQLId As Long

        ' These three program parameters are read as strings and used only as extra field names to
        ' hide for the ANSPRECHPARTNER and VORGANGPOSITION variants further down.
        Dim BPAnspSelFeld_RE = FBGetProgrammParameter("BPAnspSelFeld_RE", FBProgramParameterType.STRING, "APPPARAMETER", Nothing).ToString
        Dim BPAnspSelFeld_LI = FBGetProgrammParameter("BPAnspSelFeld_LI", FBProgramParameterType.STRING, "APPPARAMETER", Nothing).ToString
        Dim BPVPOSelFeld_WSHOPID = FBGetProgrammParameter("BPVPOSelFeld_WSHOPID", FBProgramParameterType.STRING, "APPPARAMETER", Nothing).ToString


        neueFelderinvisible.Clear()
        'Diese Felder sollen bei den Toplevel angezeigt werden
        'Item1/Item2

        'Neue Felder in der Feldzuweisung hinzufügen
        neueZuweisungen.Clear()

        'Format: Zieltabelle;Feldname;Feldbeschreibung;Vorgabe;Pflicht;
        'Format: Zieltabelle,Feldname;Feldname;Feldname.. wenn beim gewählten Feld nachfolgende Felder invsibile gemacht werden sollen


        For Each BPTabelle In Tabellennamen
            ' Several target names share one dataset, for example ANSCHRIFT_RE and
            ' ANSCHRIFT_LI_OHNEKK both read BPAnschriften, while the rows written below stay keyed
            ' by the exact name in BPTabelle.
            Select Case BPTabelle
                Case "ADRESSE", "ADRESSE_OHNEKK"

                    Ads = BPAdressen


                Case "ANSCHRIFT_RE", "ANSCHRIFT_LI", "ANSCHRIFT_RE_OHNEKK", "ANSCHRIFT_LI_OHNEKK", "ANSCHRIFT"

                    Ads = BPAnschriften

                Case "ANSPRECHPARTNER_RE", "ANSPRECHPARTNER_LI", "ANSPRECHPARTNER_RE_OHNEKK", "ANSPRECHPARTNER_LI_OHNEKK", "ANSPRECHPARTNER"
                    Ads = BpAnsprechpartner

                Case "VORGANG"
                    Ads = BPVorgang

                Case "VORGANGPOSITION"
                    Ads = BPVorgangposition
            End Select

            ' Places the progress window at the mouse, moved back 100 pixels if it would come
            ' within 100 of the right or bottom edge of the primary working area; e.g. width 1920
            ' and mouse X 1850 gives 1950 > 1920, so X becomes 1750.
            Newpos.X = Control.MousePosition.X
            If Newpos.X + 100 > Screen.PrimaryScreen.WorkingArea.Width Then Newpos.X -= 100
            Newpos.Y = Control.MousePosition.Y
            If Newpos.Y + 100 > Screen.PrimaryScreen.WorkingArea.Height Then Newpos.Y -= 100

            'Fortschrittsanzeige
            Dim Fortschrittsanzeige As New FrmFortschrittsanzeige
            ' Try/Finally makes sure the progress form created for this table is disposed even if
            ' processing of the table throws.
            Try
            Fortschrittsanzeige.LblFortschritt.Text = BPTabelle
            Fortschrittsanzeige.PBarFortschritt.Minimum = 0
            ' Maximum is the field count plus one, and Value is raised once per field, so it ends
            ' at the field count; e.g. 40 fields give Maximum 41 and a last Value of 40, never
            ' past the limit.
            Fortschrittsanzeige.PBarFortschritt.Maximum = Ads.Fields.Count + 1

            Fortschrittsanzeige.PBarFortschritt.Value = 0
            Fortschrittsanzeige.Visible = True
            Fortschrittsanzeige.Left = Newpos.X
            Fortschrittsanzeige.Top = Newpos.Y
            Fortschrittsanzeige.BringToFront()
            Felderzaehlen = 0

            ' Positions the dataset on its first record so that the later reads of a field's Text
            ' have a record; any exception from this move is ignored and field processing
            ' continues.
            Try
                Ads.First()
            Catch ex As System.Exception

            End Try

            For Each oField In Ads.Fields

                'alle Infos in die Feldzuweisung eintragen
                'Das Label mit den Informationen wird über den Popup eingetragen
                'Update der Feldzuweisungen
                'Update
                Try
                    ' Only fields reporting CanAccess True reach the update; False jumps straight
                    ' to skipupdate, which still advances the progress bar.
                    Select Case Ads.Fields(oField.Name).CanAccess
                        Case True


                        Case False 'Zugriff verwehrt
                            GoTo skipupdate
                    End Select
                Catch ex As Exception
                    ' If CanAccess itself throws, the field's Text is read instead; when that read
                    ' also fails X_Text keeps the marker text and the field is skipped, otherwise
                    ' the field is processed normally.
                    Dim X_Text = "(Zugriff verwährt!)"
                    Try
                        X_Text = StringNOTDBNull(Ads.Fields.Item(oField.Name).Text, "")
                    Catch ex2 As Exception
                    End Try
                    If X_Text = "(Zugriff verwährt!)" Then GoTo skipupdate


                End Try
                Dim blnnoUpdate As Boolean = False
                ' Table, blob, picture, array, string-list and autoincrement fields are never
                ' written to FELDZUWEISUNGEN; their upper-cased name is queued for hiding instead,
                ' which only affects a row if one already exists for that name.
                If oField.FieldInfo.FieldType.ToString.ToUpper = "TABLE" Then blnnoUpdate = True
                If oField.FieldInfo.FieldType.ToString.ToUpper = "BLOBTABLE" Then blnnoUpdate = True
                If oField.FieldInfo.FieldType.ToString.ToUpper = "BILD" Then blnnoUpdate = True
                If oField.FieldInfo.FieldType.ToString.ToUpper = "ARRAY" Then blnnoUpdate = True
                If oField.FieldInfo.FieldType.ToString.ToUpper = "BLOB" Then blnnoUpdate = True
                If oField.FieldInfo.FieldType.ToString.ToUpper = "STRINGLIST" Then blnnoUpdate = True
                If oField.FieldInfo.FieldType.ToString.ToUpper = "AUTOINC" Then blnnoUpdate = True
                If blnnoUpdate = True Then neueFelderinvisible.Add(BPTabelle & "," & oField.Name.ToUpper) : GoTo skipupdate
                'Update der Datensätze außer diese die Blobtablewerte enthalten die lassen wir
                BPSQLBefehl = "Select ID from Feldzuweisungen where Feldname='" & oField.Name.ToUpper.Replace("'", "''") & "' and "
                BPSQLBefehl = BPSQLBefehl & "Zieltabelle='" & BPTabelle.Replace("'", "''") & "' and UpOrDown='DOWN';"

                CheckSQLId = FBGetIDVALUE(BPSQLBefehl, Nothing)

                ' A result of 0 is treated as no existing row, which leads to an insert; any other
                ' value is the ID that the update below targets.
                If CheckSQLId = 0 Then
                    ' The VALUES list supplies 15 values in the same order as the 15 columns:
                    ' name, type, description, target, empty Quelltabelle, size, empty
                    ' Feldzuweisung and Vorgabe, four 'False' flags, 'DOWN', Inaktiv 'False' and
                    ' Invisible 0.
                    BPSQLBefehl = "Insert into FELDZUWEISUNGEN "
                    BPSQLBefehl &= "("
                    BPSQLBefehl &= " Feldname, Feldtyp, Feldbeschreibung, Zieltabelle,Quelltabelle,Feldlaenge, Feldzuweisung, "
                    BPSQLBefehl &= "Vorgabe,FeldNoUpdate,HTML,HTML_Schriftart,Pflicht,UpOrDown,Inaktiv,Invisible"
                    BPSQLBefehl &= ") values ("
                    BPSQLBefehl &= "'" & oField.Name.ToString.ToUpper.Replace("'", "''") & "',"

                    Protokoll.WriteEntry("Das neue Feld: " & oField.Name.ToString.ToUpper & " wurde gefunden.", 999)
                    ' Maps the dataset's type name to the five stored kinds; TIME is stored as
                    ' DATETIME, FLOAT and SINGLE as DOUBLE, BYTE and SMALLINT as INTEGER, and any
                    ' other type name falls back to STRING.
                    Select Case oField.FieldInfo.FieldType.ToString.ToUpper
                        Case "BOOLEAN"
                            BPSQLBefehl &= "'BOOLEAN',"
                        Case "DATE"
                            BPSQLBefehl &= "'DATE',"
                        Case "DATETIME", "TIME"
                            BPSQLBefehl &= "'DATETIME',"
                        Case "DOUBLE", "FLOAT", "SINGLE"
                            BPSQLBefehl &= "'DOUBLE',"
                        Case "INTEGER", "BYTE", "SMALLINT"
                            BPSQLBefehl &= "'INTEGER',"
                        Case Else
                            BPSQLBefehl &= "'STRING',"

                    End Select

                    ' The description comes from the field's Info text in upper case, not from its
                    ' name.
                    BPSQLBefehl &= "'" & oField.Info.ToUpper.Replace("'", "''") & "',"
                    BPSQLBefehl &= "'" & BPTabelle.Replace("'", "''") & "',"
                    BPSQLBefehl &= "'',"
                    ' The size is inserted as an unquoted number, since Feldlaenge is written
                    ' without apostrophes.
                    BPSQLBefehl &= oField.FieldInfo.Size.ToString & ","
                    BPSQLBefehl &= "'',"
                    BPSQLBefehl &= "'',"
                    BPSQLBefehl &= "'False',"
                    BPSQLBefehl &= "'False',"
                    BPSQLBefehl &= "'False',"
                    BPSQLBefehl &= "'False',"

                    BPSQLBefehl &= "'DOWN',"
                    BPSQLBefehl &= "'False',"
                    BPSQLBefehl &= "0);"

                    FBExecuteSQLNonQuery(BPSQLBefehl, Nothing, "")
                Else
                    ' For an existing row only description, type, length, an emptied Quelltabelle
                    ' and invisible=0 are rewritten, so a field that reappears becomes visible
                    ' again while Vorgabe, Pflicht and the other settings stay as they were.
                    BPSQLBefehl = "Update Feldzuweisungen set "
                    BPSQLBefehl &= "Feldbeschreibung ='" & oField.Info.ToUpper.Replace("'", "''") & "',"
                    BPSQLBefehl &= "Feldtyp = "
                    ' Same type mapping as in the insert branch; both branches must be changed
                    ' together to keep stored types consistent.
                    Select Case oField.FieldInfo.FieldType.ToString.ToUpper
                        Case "BOOLEAN"
                            BPSQLBefehl &= "'BOOLEAN',"
                        Case "DATE"
                            BPSQLBefehl &= "'DATE',"
                        Case "DATETIME", "TIME"
                            BPSQLBefehl &= "'DATETIME',"
                        Case "DOUBLE", "FLOAT", "SINGLE"
                            BPSQLBefehl &= "'DOUBLE',"
                        Case "INTEGER", "BYTE", "SMALLINT"
                            BPSQLBefehl &= "'INTEGER',"
                        Case Else
                            BPSQLBefehl &= "'STRING',"
                    End Select
                    BPSQLBefehl &= "Feldlaenge=" & oField.FieldInfo.Size.ToString & ","
                    BPSQLBefehl &= "Quelltabelle='',"
                    BPSQLBefehl &= "invisible=0"
                    BPSQLBefehl &= " where Feldzuweisungen.id=" & CheckSQLId & ";"
                    FBExecuteSQLNonQuery(BPSQLBefehl, Nothing, "")

                End If
' Both the skipped fields and the processed ones land here, so the progress count covers every
' field of the dataset.
skipupdate:
                Felderzaehlen = Felderzaehlen + 1
                Fortschrittsanzeige.PBarFortschritt.Value = Felderzaehlen
            Next
            ' Loads the Feldzuweisungen table into FBDataset so that rows inserted for this target
            ' in the loop above are included in the check that follows.
            FBFillDataset("Feldzuweisungen", 100, "", "", "", Nothing, Nothing)
            For Each row As DataRow In FBDataset.Tables("Feldzuweisungen").Rows
                'Existiert der Feldname
                If row.Item("Feldname").ToString.ToUpper = row.Item("Feldname").ToString And row.Item("ZIELTABELLE").ToString = BPTabelle And row.Item("UpOrDown").ToString.ToUpper = "DOWN" Then
                    Try
                        ' The read is only a probe: if the dataset can no longer resolve the
                        ' stored field name, the exception branch hides that row.
                        Dim Vorgabe As String = StringNOTDBNull(Ads.Fields.Item(row.Item("Feldname").ToString).Text, "")

                    Catch exs As Exception
                        Meldung = "Das Feld: '" & row.Item("Feldname").ToString & "' aus der Tabelle: '" & BPTabelle & "' gibt es im büro+ nicht mehr - es wird unsichtbar gemacht." & exs.Message
                        Protokoll.WriteEntry(Meldung, 999)
                        ' This update matches Feldname and ZielTabelle without the DOWN condition,
                        ' so rows of the same name and target in either direction are hidden.
                        BPSQLBefehl = "Update Feldzuweisungen set invisible=1 where Feldname='" & row.Item("Feldname").ToString.Replace("'", "''") & "' and ZielTabelle='" & row.Item("ZIELTabelle").ToString.Replace("'", "''") & "';"
                        FBExecuteSQLNonQuery(BPSQLBefehl, Nothing, "")

                    End Try
                End If
            Next

            Fortschrittsanzeige.Visible = False
            Finally
                Fortschrittsanzeige.Dispose()
            End Try

        Next 'Schleife bis zum nächsten Ziel

        '**********************************************************************************
        '                   Feldvorgaben ansetzen
        '**********************************************************************************
        'Wenn das Feld leer ist, wird es mit dem Inhalt gespeichert!
        'Format: Zieltabelle;Feldname;Feldbeschreibung;Vorgabe;Pflicht;
        If SWVersioninteger >= 6500 Then
            ' Added only when SWVersioninteger is at least 6500; the concatenation yields the
            ' expression
            ' StrSubst$(StrSubst$(StrSubst$(customer.customer_vat_ids,chr$(34),""),"[",""),"]","")
            ' followed by the Pflicht part False.
            neueZuweisungen.Add(
                "ADRESSE;USTID;UMSATZSTEUERIDENTNUMMER;StrSubst$(StrSubst$(StrSubst$(customer.customer_vat_ids,chr$(34),"""")," &
                """[""," &
                """"")" &
                ",""]"",""""" & ");False")
        End If

        ' Each entry has five ';'-separated parts,
        ' Zieltabelle;Feldname;Feldbeschreibung;Vorgabe;Pflicht, and the Vorgabe text is stored
        ' verbatim, so an expression must not contain a ';' of its own or every later part shifts.
        neueZuweisungen.Add("ANSPRECHPARTNER;VNA;VORNAME;customer.customeraddress_first_name;False")
        neueZuweisungen.Add("ANSPRECHPARTNER;ANSP;ANSPRECHPARTNER;customer.customeraddress_first_name + ' ' + customer.customeraddress_last_name;False")

        neueZuweisungen.Add("VORGANGPOSITION;LEISTDAT;LEISTUNGSDATUM;date(orderlineitem.order_order_date_time);False")
        ' The VB doubled quotes become plain quotes in the stored text, e.g. ""de-de"" is saved as
        ' "de-de", while the single-quoted literals pass through unchanged.
        neueZuweisungen.Add("VORGANG;BEZ;VORGANGSBEZEICHNUNG;'Shopbestellung vom: ' + locdate$(date(order.order_order_date_time),""de-de"") + "" "" + loctime$(addhours(date(order.order_order_date_time),2),""de-de"")+' Bestellnummer: ' + order.order_order_number;False")
        neueZuweisungen.Add("VORGANG;SUCHBEG;Suchbegriff;upper$(order.order_order_number + order.orderbillingaddress_last_name + order.orderbillingaddress_first_name);False")

        ' This is the only default here with Pflicht TRUE, so ARTNR becomes mandatory for
        ' VORGANGPOSITION.
        neueZuweisungen.Add("VORGANGPOSITION;ARTNR;ARTIKELNUMMER;CS_JSON_GetStringValue (""productNumber"", orderlineitem.orderlineitem_payload);TRUE")
        ' The stored expression appends up to four option pairs to the line label; each pair
        ' "group : option" is added only when its group lookup does not return "!NV!", otherwise
        ' an empty string is added.
        neueZuweisungen.Add("VORGANGPOSITION;BEZ;BEZEICHNUNG;orderlineitem.orderlineitem_label + "" "" + if(CS_JSON_GetStringValue (""options[0].group"",orderlineitem.orderlineitem_payload)<>""!NV!"",CS_JSON_GetStringValue (""options[0].group"",orderlineitem.orderlineitem_payload) + "" : "" + CS_JSON_GetStringValue (""options[0].option"",orderlineitem.orderlineitem_payload),"""")" &
                            "+if(CS_JSON_GetStringValue (""options[1].group"",orderlineitem.orderlineitem_payload)<>""!NV!"",CS_JSON_GetStringValue (""options[1].group"",orderlineitem.orderlineitem_payload) + "" : "" + CS_JSON_GetStringValue (""options[1].option"",orderlineitem.orderlineitem_payload),"""")" &
                            "+if(CS_JSON_GetStringValue (""options[2].group"",orderlineitem.orderlineitem_payload)<>""!NV!"",CS_JSON_GetStringValue (""options[2].group"",orderlineitem.orderlineitem_payload) + "" : "" + CS_JSON_GetStringValue (""options[2].option"",orderlineitem.orderlineitem_payload),"""")" &
                            "+if(CS_JSON_GetStringValue (""options[3].group"",orderlineitem.orderlineitem_payload)<>""!NV!"",CS_JSON_GetStringValue (""options[3].group"",orderlineitem.orderlineitem_payload) + "" : "" + CS_JSON_GetStringValue (""options[3].option"",orderlineitem.orderlineitem_payload),"""") ;FALSE")
        ' Three conditional lookups are concatenated, each used only when the transaction custom
        ' fields contain its key; the mollie branch reads the payment id from order_custom_fields
        ' rather than ordertransaction_custom_fields.
        neueZuweisungen.Add(
            "VORGANG;TRANSAKTNR;Transaktionsnummer;if(contains(order.ordertransaction_custom_fields,""swag_paypal_resource_id"")=true, CS_JSON_GetStringValue ( ""swag_paypal_resource_id"",order.ordertransaction_custom_fields)) + if(contains(order.ordertransaction_custom_fields,""mollie_payments"")=true, CS_JSON_GetStringValue ( ""mollie_payments.payment_id"",order.order_custom_fields)) +  if(contains(order.ordertransaction_custom_fields,""klarna_order_id"")=true, CS_JSON_GetStringValue ( ""klarna_order_id"",order.ordertransaction_custom_fields))  ;FALSE")


        ' Only rows that already exist are changed; an entry whose field or target has no row
        ' updates nothing and inserts nothing.
        For Each ZuweisungsString As String In neueZuweisungen


            ' An entry with fewer than five parts would make the index accesses below throw,
            ' ending the whole method.
            CommonZiele = ZuweisungsString.Split(";")
            ' The statement has no UpOrDown condition and no check of the current content, so
            ' description, Vorgabe and Pflicht are overwritten on every matching row.
            BPSQLBefehl = "Update Feldzuweisungen set Feldbeschreibung=@Feldbeschreibung,Vorgabe=@Vorgabe,Pflicht=@Pflicht where Feldname=@Feldname and Zieltabelle=@Zieltabelle"
            ' Parameters are used here, so the quotes and apostrophes inside the expressions need
            ' no escaping, unlike the concatenated statements elsewhere in this method.
            Dim SQLCmd As New FbCommand(BPSQLBefehl, FB_Tabellen)
            SQLCmd.Parameters.AddWithValue("@Zieltabelle", CommonZiele(0))
            SQLCmd.Parameters.AddWithValue("@Feldname", CommonZiele(1))
            SQLCmd.Parameters.AddWithValue("@Feldbeschreibung", CommonZiele(2))
            SQLCmd.Parameters.AddWithValue("@Vorgabe", CommonZiele(3))
            SQLCmd.Parameters.AddWithValue("@Pflicht", CommonZiele(4))
            FBExecuteQueryWithParameter(SQLCmd)
            SQLCmd.Dispose()

        Next

        'So jetzt die standard felder anzeigen und die nicht benötigten invisible machen. 
        'erstmal alles invisible machen
        For Each BPTabelle In Tabellennamen
            ' Second pass over the same target names: each recognised name adds its fixed list of
            ' housekeeping fields to be hidden, and names without a case add nothing.
            Select Case BPTabelle
                Case "ADRESSE"
                    neueFelderinvisible.Add("ADRESSE,ID")
                    neueFelderinvisible.Add("ADRESSE,IDSTRING")
                    neueFelderinvisible.Add("ADRESSE,ADRNR")
                    neueFelderinvisible.Add("ADRESSE,ADRR")
                    neueFelderinvisible.Add("ADRESSE,ANS")
                    neueFelderinvisible.Add("ADRESSE,ASP")
                    neueFelderinvisible.Add("ADRESSE,REANSNR")
                    neueFelderinvisible.Add("ADRESSE,LIANSNR")

                Case "ADRESSE_OHNEKK"
                    neueFelderinvisible.Add("ADRESSE_OHNEKK,ID")
                    neueFelderinvisible.Add("ADRESSE_OHNEKK,IDSTRING")
                    neueFelderinvisible.Add("ADRESSE_OHNEKK,ADRNR")
                    neueFelderinvisible.Add("ADRESSE_OHNEKK,ADRR")
                    neueFelderinvisible.Add("ADRESSE_OHNEKK,ANS")
                    neueFelderinvisible.Add("ADRESSE_OHNEKK,ASP")
                    neueFelderinvisible.Add("ADRESSE_OHNEKK,REANSNR")
                    neueFelderinvisible.Add("ADRESSE_OHNEKK,LIANSNR")


                Case "ANSCHRIFT"
                    neueFelderinvisible.Add("ANSCHRIFT,IDSTRING")
                    neueFelderinvisible.Add("ANSCHRIFT,ADRNR")
                    neueFelderinvisible.Add("ANSCHRIFT,ANSNR")
                    neueFelderinvisible.Add("ANSCHRIFT,ART")
                    neueFelderinvisible.Add("ANSCHRIFT,ASP")
                    neueFelderinvisible.Add("ANSCHRIFT,ASPNR")
                    neueFelderinvisible.Add("ANSCHRIFT,STDLIKZ")
                    neueFelderinvisible.Add("ANSCHRIFT,STDREKZ")

                Case "ANSCHRIFT_RE"
                    neueFelderinvisible.Add("ANSCHRIFT_RE,IDSTRING")
                    neueFelderinvisible.Add("ANSCHRIFT_RE,ADRNR")
                    neueFelderinvisible.Add("ANSCHRIFT_RE,ANSNR")
                    neueFelderinvisible.Add("ANSCHRIFT_RE,ART")
                    neueFelderinvisible.Add("ANSCHRIFT_RE,ASP")
                    neueFelderinvisible.Add("ANSCHRIFT_RE,ASPNR")
                    neueFelderinvisible.Add("ANSCHRIFT_RE,STDLIKZ")
                    neueFelderinvisible.Add("ANSCHRIFT_RE,STDREKZ")

                Case "ANSCHRIFT_LI"
                    neueFelderinvisible.Add("ANSCHRIFT_LI,IDSTRING")
                    neueFelderinvisible.Add("ANSCHRIFT_LI,ADRNR")
                    neueFelderinvisible.Add("ANSCHRIFT_LI,ANSNR")
                    neueFelderinvisible.Add("ANSCHRIFT_LI,ART")
                    neueFelderinvisible.Add("ANSCHRIFT_LI,ASP")
                    neueFelderinvisible.Add("ANSCHRIFT_LI,ASPNR")
                    neueFelderinvisible.Add("ANSCHRIFT_LI,STDLIKZ")
                    neueFelderinvisible.Add("ANSCHRIFT_LI,STDREKZ")

                Case "ANSCHRIFT_RE_OHNEKK"
                    neueFelderinvisible.Add("ANSCHRIFT_RE_OHNEKK,IDSTRING")
                    neueFelderinvisible.Add("ANSCHRIFT_RE_OHNEKK,ADRNR")
                    neueFelderinvisible.Add("ANSCHRIFT_RE_OHNEKK,ANSNR")
                    neueFelderinvisible.Add("ANSCHRIFT_RE_OHNEKK,ART")
                    neueFelderinvisible.Add("ANSCHRIFT_RE_OHNEKK,ASP")
                    neueFelderinvisible.Add("ANSCHRIFT_RE_OHNEKK,ASPNR")
                    neueFelderinvisible.Add("ANSCHRIFT_RE_OHNEKK,STDLIKZ")
                    neueFelderinvisible.Add("ANSCHRIFT_RE_OHNEKK,STDREKZ")

                Case "ANSCHRIFT_LI_OHNEKK"
                    neueFelderinvisible.Add("ANSCHRIFT_LI_OHNEKK,IDSTRING")
                    neueFelderinvisible.Add("ANSCHRIFT_LI_OHNEKK,ADRNR")
                    neueFelderinvisible.Add("ANSCHRIFT_LI_OHNEKK,ANSNR")
                    neueFelderinvisible.Add("ANSCHRIFT_LI_OHNEKK,ART")
                    neueFelderinvisible.Add("ANSCHRIFT_LI_OHNEKK,ASP")
                    neueFelderinvisible.Add("ANSCHRIFT_LI_OHNEKK,ASPNR")
                    neueFelderinvisible.Add("ANSCHRIFT_LI_OHNEKK,STDLIKZ")
                    neueFelderinvisible.Add("ANSCHRIFT_LI_OHNEKK,STDREKZ")

                Case "ANSPRECHPARTNER"
                    neueFelderinvisible.Add("ANSPRECHPARTNER,IDSTRING")
                    neueFelderinvisible.Add("ANSPRECHPARTNER,ADRNR")
                    neueFelderinvisible.Add("ANSPRECHPARTNER,ANSNR")
                    neueFelderinvisible.Add("ANSPRECHPARTNER,ASPNR")
                    neueFelderinvisible.Add("ANSPRECHPARTNER,STDKZ")
                    ' Both configured selection fields are hidden for every ANSPRECHPARTNER
                    ' variant; if the two parameters hold the same name the HashSet keeps it once.
                    neueFelderinvisible.Add("ANSPRECHPARTNER," & BPAnspSelFeld_RE)
                    neueFelderinvisible.Add("ANSPRECHPARTNER," & BPAnspSelFeld_LI)

                Case "ANSPRECHPARTNER_RE"
                    neueFelderinvisible.Add("ANSPRECHPARTNER_RE,IDSTRING")
                    neueFelderinvisible.Add("ANSPRECHPARTNER_RE,ADRNR")
                    neueFelderinvisible.Add("ANSPRECHPARTNER_RE,ANSNR")
                    neueFelderinvisible.Add("ANSPRECHPARTNER_RE,ASPNR")
                    neueFelderinvisible.Add("ANSPRECHPARTNER_RE,STDKZ")
                    neueFelderinvisible.Add("ANSPRECHPARTNER_RE," & BPAnspSelFeld_RE)
                    neueFelderinvisible.Add("ANSPRECHPARTNER_RE," & BPAnspSelFeld_LI)

                Case "ANSPRECHPARTNER_LI"
                    neueFelderinvisible.Add("ANSPRECHPARTNER_LI,IDSTRING")
                    neueFelderinvisible.Add("ANSPRECHPARTNER_LI,ADRNR")
                    neueFelderinvisible.Add("ANSPRECHPARTNER_LI,ANSNR")
                    neueFelderinvisible.Add("ANSPRECHPARTNER_LI,ASPNR")
                    neueFelderinvisible.Add("ANSPRECHPARTNER_LI,STDKZ")
                    neueFelderinvisible.Add("ANSPRECHPARTNER_LI," & BPAnspSelFeld_LI)
                    neueFelderinvisible.Add("ANSPRECHPARTNER_LI," & BPAnspSelFeld_RE)
                Case "ANSPRECHPARTNER_RE_OHNEKK"
                    neueFelderinvisible.Add("ANSPRECHPARTNER_RE_OHNEKK,IDSTRING")
                    neueFelderinvisible.Add("ANSPRECHPARTNER_RE_OHNEKK,ADRNR")
                    neueFelderinvisible.Add("ANSPRECHPARTNER_RE_OHNEKK,ANSNR")
                    neueFelderinvisible.Add("ANSPRECHPARTNER_RE_OHNEKK,ASPNR")
                    neueFelderinvisible.Add("ANSPRECHPARTNER_RE_OHNEKK," & BPAnspSelFeld_RE)
                    neueFelderinvisible.Add("ANSPRECHPARTNER_RE_OHNEKK," & BPAnspSelFeld_LI)

                Case "ANSPRECHPARTNER_LI_OHNEKK"
                    neueFelderinvisible.Add("ANSPRECHPARTNER_LI_OHNEKK,IDSTRING")
                    neueFelderinvisible.Add("ANSPRECHPARTNER_LI_OHNEKK,ADRNR")
                    neueFelderinvisible.Add("ANSPRECHPARTNER_LI_OHNEKK,ANSNR")
                    neueFelderinvisible.Add("ANSPRECHPARTNER_LI_OHNEKK,ASPNR")
                    neueFelderinvisible.Add("ANSPRECHPARTNER_LI_OHNEKK," & BPAnspSelFeld_LI)
                    neueFelderinvisible.Add("ANSPRECHPARTNER_LI_OHNEKK," & BPAnspSelFeld_RE)


                Case "VORGANG"
                    neueFelderinvisible.Add("VORGANG,ADRNR")
                    neueFelderinvisible.Add("VORGANG,ANSNR")
                    ' A trailing '%' is a LIKE wildcard in the update below, so "GPREIS%" hides
                    ' GPREIS and every field starting with it, e.g. GPREISNT, GPREISST and
                    ' GPREISBT.
                    neueFelderinvisible.Add("VORGANG,GPREIS%")
                    neueFelderinvisible.Add("VORGANG,GPR%")
                    neueFelderinvisible.Add("VORGANG,GRAB%")
                    neueFelderinvisible.Add("VORGANG,GROH%")
                    neueFelderinvisible.Add("VORGANG,GSKTO%")
                    neueFelderinvisible.Add("VORGANG,KALK%")
                    neueFelderinvisible.Add("VORGANG,LIADRNR")
                    neueFelderinvisible.Add("VORGANG,LIANSNR")
                    neueFelderinvisible.Add("VORGANG,LIASPANSP")
                    neueFelderinvisible.Add("VORGANG,REASPANSP")
                    ' These three are caught by the GPREIS% pattern above and are switched back to
                    ' visible by the later loop over neueFelderinvisibleOFF.
                    neueFelderinvisibleOFF.Add("VORGANG,GPREISNT")
                    neueFelderinvisibleOFF.Add("VORGANG,GPREISST")
                    neueFelderinvisibleOFF.Add("VORGANG,GPREISBT")

                Case "VORGANGPOSITION"
                    neueFelderinvisible.Add("VORGANGPOSITION,ABRPOSKZ")
                    neueFelderinvisible.Add("VORGANGPOSITION,ABSCHLTXT")
                    neueFelderinvisible.Add("VORGANGPOSITION,ABWARTNR")
                    neueFelderinvisible.Add("VORGANGPOSITION,ABWWDLART")
                    neueFelderinvisible.Add("VORGANGPOSITION,ABWWDLVOGKZ")
                    neueFelderinvisible.Add("VORGANGPOSITION,AORGPOSKZ")
                    neueFelderinvisible.Add("VORGANGPOSITION,ARTARTINFOIMG")
                    neueFelderinvisible.Add("VORGANGPOSITION,ARTKZ")
                    neueFelderinvisible.Add("VORGANGPOSITION,ARTMITVARKZ")
                    neueFelderinvisible.Add("VORGANGPOSITION,ARTSLIKZ")
                    neueFelderinvisible.Add("VORGANGPOSITION,ARTSLIPOSKZ")
                    neueFelderinvisible.Add("VORGANGPOSITION,ARTVARIANTEKZ")
                    neueFelderinvisible.Add("VORGANGPOSITION,ASLID")
                    neueFelderinvisible.Add("VORGANGPOSITION,AUSBLENDENKZ")
                    neueFelderinvisible.Add("VORGANGPOSITION,BELEGNR")
                    neueFelderinvisible.Add("VORGANGPOSITION,BELEGPOSNR")
                    neueFelderinvisible.Add("VORGANGPOSITION,BEZKZ")
                    ' As with the VORGANG entries, names ending in '%' act as prefix patterns;
                    ' "KALK.%" matches names that start with KALK followed by a literal dot.
                    neueFelderinvisible.Add("VORGANGPOSITION,BILD%")
                    neueFelderinvisible.Add("VORGANGPOSITION,BSEID")
                    neueFelderinvisible.Add("VORGANGPOSITION,CHARGEHINZU")
                    neueFelderinvisible.Add("VORGANGPOSITION,EBENE")
                    neueFelderinvisible.Add("VORGANGPOSITION,EBENENNR")
                    neueFelderinvisible.Add("VORGANGPOSITION,EEK%")
                    neueFelderinvisible.Add("VORGANGPOSITION,EINH")
                    neueFelderinvisible.Add("VORGANGPOSITION,EKKALK")
                    neueFelderinvisible.Add("VORGANGPOSITION,EKROH")
                    neueFelderinvisible.Add("VORGANGPOSITION,EKROHBRT")
                    neueFelderinvisible.Add("VORGANGPOSITION,EPRALSEKKZ")
                    neueFelderinvisible.Add("VORGANGPOSITION,EPRB%")
                    neueFelderinvisible.Add("VORGANGPOSITION,EPRE%")
                    neueFelderinvisible.Add("VORGANGPOSITION,EPREISOMF")
                    neueFelderinvisible.Add("VORGANGPOSITION,EPREV%")
                    neueFelderinvisible.Add("VORGANGPOSITION,EPRISTGPRKZ")
                    neueFelderinvisible.Add("VORGANGPOSITION,EPRM%")
                    neueFelderinvisible.Add("VORGANGPOSITION,EPRNETOR")
                    neueFelderinvisible.Add("VORGANGPOSITION,EPROS%")
                    neueFelderinvisible.Add("VORGANGPOSITION,EPRR%")
                    neueFelderinvisible.Add("VORGANGPOSITION,EPRU%")
                    neueFelderinvisible.Add("VORGANGPOSITION,EPRV%")
                    neueFelderinvisible.Add("VORGANGPOSITION,FAKTLBE")
                    neueFelderinvisible.Add("VORGANGPOSITION,FERTARTINFOIMG")
                    neueFelderinvisible.Add("VORGANGPOSITION,FLOSKELKZ")
                    neueFelderinvisible.Add("VORGANGPOSITION,GAEBID")
                    neueFelderinvisible.Add("VORGANGPOSITION,GAEBKZ")
                    neueFelderinvisible.Add("VORGANGPOSITION,GBSUMKZ")
                    neueFelderinvisible.Add("VORGANGPOSITION,GRPPOSKZ")
                    neueFelderinvisible.Add("VORGANGPOSITION,GRPSUMKZ")
                    neueFelderinvisible.Add("VORGANGPOSITION,HATZUSKZ")
                    neueFelderinvisible.Add("VORGANGPOSITION,INTBELEGNR")
                    neueFelderinvisible.Add("VORGANGPOSITION,ISTZUSKZ")
                    neueFelderinvisible.Add("VORGANGPOSITION,KALK.%")
                    neueFelderinvisible.Add("VORGANGPOSITION,LAGBSTINFOIMG")
                    neueFelderinvisible.Add("VORGANGPOSITION,NEUESEITEKZ")
                    neueFelderinvisible.Add("VORGANGPOSITION,NURBSEBUCHENKZ")
                    neueFelderinvisible.Add("VORGANGPOSITION,OPKZ")
                    neueFelderinvisible.Add("VORGANGPOSITION,PATXTNR")
                    neueFelderinvisible.Add("VORGANGPOSITION,POSABWWDLVOGKZ")
                    neueFelderinvisible.Add("VORGANGPOSITION,POSNR")
                    neueFelderinvisible.Add("VORGANGPOSITION,PRB%")
                    neueFelderinvisible.Add("VORGANGPOSITION,PREF%")
                    neueFelderinvisible.Add("VORGANGPOSITION,PREM%")
                    neueFelderinvisible.Add("VORGANGPOSITION,PREV%")
                    neueFelderinvisible.Add("VORGANGPOSITION,PRM%")
                    neueFelderinvisible.Add("VORGANGPOSITION,PRR%")
                    neueFelderinvisible.Add("VORGANGPOSITION,PRUS%")
                    neueFelderinvisible.Add("VORGANGPOSITION,PRV%")
                    neueFelderinvisible.Add("VORGANGPOSITION,RABINRABSUMKZ")
                    neueFelderinvisible.Add("VORGANGPOSITION,RABSUMKZ")
                    neueFelderinvisible.Add("VORGANGPOSITION,RADIOSELKZ")
                    neueFelderinvisible.Add("VORGANGPOSITION,ROHBET")
                    neueFelderinvisible.Add("VORGANGPOSITION,ROHSZ")
                    neueFelderinvisible.Add("VORGANGPOSITION,STGESCHKZ")
                    neueFelderinvisible.Add("VORGANGPOSITION,SVTID")
                    neueFelderinvisible.Add("VORGANGPOSITION,TITELFUSKZ")
                    neueFelderinvisible.Add("VORGANGPOSITION,TITELKZ")
                    neueFelderinvisible.Add("VORGANGPOSITION,TITELNR")
                    neueFelderinvisible.Add("VORGANGPOSITION,TZPOSKZ")
                    neueFelderinvisible.Add("VORGANGPOSITION,VARINFO")
                    neueFelderinvisible.Add("VORGANGPOSITION,VOGGPREISGRABBET")
                    neueFelderinvisible.Add("VORGANGPOSITION,VOGNACHLBET")
                    neueFelderinvisible.Add("VORGANGPOSITION,WANDELNKZ")
                    neueFelderinvisible.Add("VORGANGPOSITION,ZUSBETEPR")
                    neueFelderinvisible.Add("VORGANGPOSITION,ZUSCHLBET")
                    neueFelderinvisible.Add("VORGANGPOSITION,ZUSCHLFL")
                    neueFelderinvisible.Add("VORGANGPOSITION,ZUSCHLGRP")
                    neueFelderinvisible.Add("VORGANGPOSITION,ZUSCHLSZ")
                    neueFelderinvisible.Add("VORGANGPOSITION,ZWSUMKZ")
                    ' The configured WSHOPID field name is hidden along with the fixed list, so
                    ' whatever name the parameter holds is treated the same way.
                    neueFelderinvisible.Add("VORGANGPOSITION," & BPVPOSelFeld_WSHOPID)

            End Select

        Next

        ' Runs after the default expressions, so the visibility changes here do not depend on
        ' them; this set also holds the unsupported-type fields queued in the first loop.
        For Each Feld As String In neueFelderinvisible
            ' Splits on ',' into target and field name pattern; the key is built as
            ' "Zieltabelle,Feldname", so a name containing a comma would be cut.
            CommonZiele = Feld.Split(",")
            ' Uses LIKE with the name as pattern and touches only DOWN rows; a name without '%' or
            ' '_' behaves as an exact match.
            BPSQLBefehl = "Update Feldzuweisungen set invisible=1 where Feldzuweisungen.Zieltabelle='" & CommonZiele(0).ToString.Replace("'", "''") & "' AND Feldzuweisungen.Feldname like '" & CommonZiele(1).ToString.Replace("'", "''") & "' and UpOrDown='DOWN';"
            FBExecuteSQLNonQuery(BPSQLBefehl, Nothing, "")
        Next

        'Es gibt einige Fields die standardmäßig angezeigt werden müssen. Diese stehen in der neueFelderinvisibleOFF
        For Each Feld As String In neueFelderinvisibleOFF
            CommonZiele = Feld.Split(",")
            ' Must run after the hiding loop: reversing the order would let the prefix patterns
            ' hide these fields again.
            BPSQLBefehl = "Update Feldzuweisungen set invisible=0 where Feldzuweisungen.Zieltabelle='" & CommonZiele(0).ToString.Replace("'", "''") & "' AND Feldzuweisungen.Feldname like '" & CommonZiele(1).ToString.Replace("'", "''") & "' and UpOrDown='DOWN';"
            FBExecuteSQLNonQuery(BPSQLBefehl, Nothing, "")
        Next
        'EINH Pflicht auf False setzen
        BPSQLBefehl = "Update Feldzuweisungen set Pflicht='False' where Feldzuweisungen.Feldname='EINH' and Feldzuweisungen.Zieltabelle='VORGANGPOSITION';"
        FBExecuteSQLNonQuery(BPSQLBefehl, Nothing, "")

        ' ART on VORGANG is forced to mandatory and active, again for every direction, as the
        ' final state after all earlier updates.
        BPSQLBefehl = "Update Feldzuweisungen set Pflicht='True',Inaktiv='False' where Feldzuweisungen.Feldname='ART' and Feldzuweisungen.Zieltabelle='VORGANG';"
        FBExecuteSQLNonQuery(BPSQLBefehl, Nothing, "")


        Return True

    End Function


End Module
