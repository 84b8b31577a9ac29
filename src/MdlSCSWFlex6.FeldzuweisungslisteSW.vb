Imports FirebirdSql.Data.FirebirdClient

Partial Module MdlSCSWFlex6


    ''' <summary>
    ''' Brings Feldzuweisungen in line with the shop tables for one source table. It registers or
    ''' refreshes one mapping per shop column and language, and syncs the shop's custom fields. It
    ''' upserts the SC6_ fields, refreshes descriptions and defaults, and hides mappings whose
    ''' column is gone or that are listed as not to be mapped. Returns False only when a column list
    ''' cannot be read. Every other failed statement is passed over, and the function still returns
    ''' True.
    ''' </summary>
    Public Function Feldzuweisungsliste_SW_aktualisieren(Quelltabelle As String, Zieltabellen As List(Of String), Optional SprachenStringlist As List(Of String) = Nothing) As Boolean
        ''' <summary>
        ''' hier werden die Feldzuweisungen aktualisiert
        ''' </summary>

        Dim q As String
        ' Holds the number Val reads after the first "(" of a MySQL column type. The insert branch
        ' and the update branch of the column pass each set it right before they use it, so a
        ' length never carries over from one column to the next.
        Dim ii As Long
        ' ID of the mapping that FBGetIDVALUE found, or 0 when there is none. The column pass and
        ' the custom-field pass both set it right before they choose between insert and update.
        ' The update statements paste it into their WHERE clause as a bare number.
        Dim SpalteID As Long

        ' Starts as the loop variable over Zieltabellen, so after the column pass it holds the
        ' last listed table. The custom-field block then overwrites it with the one table its
        ' mappings are filed under. The hide query after that block reads this value again.
        Dim Zieltabelle As String
        ' Loop variable shared by every per-language loop in the function. An empty string stands
        ' for the language-neutral mapping, and several blocks test for it to decide which fields
        ' they write.
        Dim Sprache As String

        ' Rebuilt for every parameterised statement and disposed after it runs. No command object
        ' is kept from one statement to the next.
        Dim fbCommand As FbCommand
        ' Row variable reused for three different tables: the SHOW COLUMNS result, the Firebird
        ' mapping rows and the shop's custom-field rows. Column names such as Field, Feldname or
        ' name are only valid for the table the current loop walks through.
        Dim zeile As DataRow
        ' The languages every per-language loop walks through. The code just below fills it either
        ' with one empty entry or with the caller's list.
        Dim sprachenliste As List(Of String) = New List(Of String)
        ' Maps a field name to its description, default formula and default text. Each block fills
        ' it for one target table and then sends every entry through the parameterised Update that
        ' q holds at that moment.
        Dim myHashtable As Hashtable = New Hashtable
        ' Collects "table,field" pairs whose mappings are hidden together in one statement at the
        ' very end. Entries come from the ADRESSEN block and from the per-target-table lists near
        ' the end of the function.
        Dim FeldZuweisungen_deaktivieren As HashSet(Of String) = New HashSet(Of String)

        ' Without a language list, the function works with a single empty language, which stands
        ' for language-neutral mappings. A passed list is used as is. An empty list makes every
        ' per-language loop run zero times, so no column or custom-field mappings and no
        ' language-bound SC6_ fields are written, and the price block below is skipped too.
        If IsNothing(SprachenStringlist) Then
            sprachenliste.Add("")
        Else
            ' The caller's list object is used directly and only read, so sprachenliste and
            ' SprachenStringlist refer to the same list for the rest of the function.
            sprachenliste = SprachenStringlist
        End If
        ''' <summary>
        ''' hier wird eingelesen, welche Felder in der Zieltabelle, die bisher noch nicht als Zuweisungen zugeordnet sind
        ''' </summary>

        Dim FZQuelluelle As List(Of String) = New List(Of String)

        FZQuelluelle.Clear()
        FeldZuweisungen_deaktivieren.Clear()

        ' Each target table is read into the same ALLEFELDER table of MySQLDataset, so the rows
        ' below always belong to the table of the current pass. A list such as product and
        ' product_translation gives two passes, each with its own column list.
        For Each Zieltabelle In Zieltabellen
            ' Logged at level 999, the level this function uses for every informational entry.
            Protokoll.WriteEntry("Feldliste wird eingelesen für die Tabelle: " & Zieltabelle, 999)
            ' On failure the function stops at once with False after showing a message box, so
            ' this path needs an interactive session. Mappings already written for earlier tables
            ' in Zieltabellen are kept.
            If Not MySQLFillDataset("ALLEFELDER", 300, "", "Show columns from " & Zieltabelle, "") Then
                Meldung = "Konnte keine Feldliste für Tabelle: " & Zieltabelle & " einlesen. Bitte prüfen Sie das Protokoll."
                Protokoll.WriteErrorEntry(Meldung)

                MessageBox.Show(Meldung)
                Return False
            End If
            ' Each row is one column of the shop table as returned by SHOW COLUMNS, with the
            ' column name in Field and the MySQL type in Type.
            For Each zeile In MySQLDataset.Tables("ALLEFELDER").Rows '' alle Datensätze der Tabelle Feldzuweisungen werden durchlaufen

                ' The inner loop runs once per language for every column, so the number of lookups
                ' is columns times languages. For example, 30 columns and 2 languages give 60
                ' lookups, each followed by exactly one insert or one update.
                For Each Sprache In sprachenliste
                    ' A mapping is identified by Feldname, Zieltabelle, Sprache and Quelltabelle,
                    ' so each shop column gets one row per language. Single quotes are doubled for
                    ' the SQL literal, so it's becomes it''s.
                    q = "Select ID from Feldzuweisungen where Feldname='" & Replace(zeile("Field").ToString, "'", "''") & "' and "
                    q = q & "Zieltabelle='" & Replace(Zieltabelle, "'", "''") & "' "
                    If Not Sprache = "" Then
                        q = q & " and Sprache='" & Replace(Sprache, "'", "''") & "'"
                    Else
                        ' The empty language also matches rows whose Sprache is NULL. Such rows
                        ' count as the language-neutral mapping and are updated rather than
                        ' inserted a second time.
                        q = q & " and (Sprache='' or Sprache is NULL)"
                    End If
                    q = q & " and Quelltabelle='" & Replace(Quelltabelle, "'", "''") & "';"
                    ' An ID of 0 is taken to mean that no mapping exists yet and leads to an
                    ' insert.
                    SpalteID = FBGetIDVALUE(q, Nothing)

                    If SpalteID = 0 Then
                        ' The sixteen values below are positional and must line up with this
                        ' column list. A new mapping starts with empty description, assignment and
                        ' default, all flags 'False', direction 'UP', visible, and the Sprache of
                        ' the current loop pass.
                        q = "Insert into FELDZUWEISUNGEN "
                        q = q & "("
                        q = q & " Feldname, Feldtyp, Feldbeschreibung,Quelltabelle, ZielTabelle,Feldlaenge, Feldzuweisung, "
                        q = q & "Vorgabe,FeldNoUpdate,HTML,HTML_Schriftart,Pflicht,UpOrDown,Inaktiv,Invisible,Sprache"
                        q = q & ") values ("
                        ' Feldname is the shop column name exactly as SHOW COLUMNS reports it.
                        ' Later lookups and the missing-column check compare against this text, so
                        ' it must not be altered beyond the quote doubling.
                        q = q & "'" & Replace(zeile("Field").ToString, "'", "''") & "',"

                        ' Only new mappings are logged. Refreshing an existing one writes no log
                        ' entry.
                        Protokoll.WriteEntry("Das neue Feld: " & zeile("Field").ToString & " wurde gefunden.", 999)

                        ' Matching is by lower-case prefix of the MySQL type. "date" also catches
                        ' datetime, which becomes DATE, and "time" catches timestamp. Types with
                        ' other prefixes such as bigint, smallint, varchar, text or binary fall
                        ' through to STRING. The update branch below repeats this table and has to
                        ' stay identical to it.
                        If zeile("Type").ToString.ToLower.StartsWith("date") Then
                            q = q & "'DATE',"
                        ElseIf zeile("Type").ToString.ToLower.StartsWith("time") Then
                            q = q & "'TIMESTAMP',"
                        ElseIf zeile("Type").ToString.ToLower.StartsWith("tiny") Then
                            q = q & "'BOOLEAN',"
                        ElseIf zeile("Type").ToString.ToLower.StartsWith("double") Then
                            q = q & "'DOUBLE',"
                        ElseIf zeile("Type").ToString.ToLower.StartsWith("int") Then
                            q = q & "'INTEGER',"
                        ElseIf zeile("Type").ToString.ToLower.StartsWith("float") Then
                            q = q & "'DOUBLE',"
                        ElseIf zeile("Type").ToString.ToLower.StartsWith("numeric") Or zeile("Type").ToString.ToLower.StartsWith("decimal") Then
                            q = q & "'DOUBLE',"
                        Else
                            q = q & "'STRING',"
                        End If
                        ' Feldbeschreibung starts empty. For several fields, the description chain
                        ' further down fills it in during the same run.
                        q = q & "'',"
                        ' Quelltabelle and Zieltabelle are written with the same quote doubling as
                        ' the lookup. That way the next run finds this row and updates it instead
                        ' of inserting a second one.
                        q = q & "'" & Replace(Quelltabelle, "'", "''") & "',"
                        q = q & "'" & Replace(Zieltabelle, "'", "''") & "',"
                        'schauen ob das Feld eine Länge hat
                        If InStr(zeile("Type").ToString, "(") > 0 Then
                            ' Val reads the leading number after the first "(" and stops at the
                            ' first character it cannot parse. Examples: "varchar(255)" gives 255,
                            ' "int(11) unsigned" gives 11, "decimal(10,2)" gives 10 (the scale is
                            ' dropped) and "enum('a','b')" gives 0.
                            ii = Val(Mid(zeile("Type").ToString, InStr(zeile("Type").ToString, "(") + 1))
                            ' The parsed length becomes Feldlaenge. A column type without
                            ' parentheses, such as text or datetime, goes to the Else branch and
                            ' gets 0.
                            q = q & ii.ToString & ","
                        Else
                            q = q & "0,"
                        End If
                        ' Positions 7 and 8 are Feldzuweisung and Vorgabe, both empty. The four
                        ' 'False' values that follow are FeldNoUpdate, HTML, HTML_Schriftart and
                        ' Pflicht, in that order.
                        q = q & "'',"
                        q = q & "'',"
                        q = q & "'False',"
                        q = q & "'False',"
                        q = q & "'False',"
                        q = q & "'False',"
                        q = q & "'UP',"
                        ' Inaktiv is 'False' and Invisible is 0. A newly found column therefore
                        ' shows up at once as an active, visible mapping, unless the final
                        ' deactivation pass of this same run hides it.
                        q = q & "'False',"
                        q = q & "0,"
                        ' Sprache is the current loop value. For the language-neutral pass it is
                        ' written as an empty string, not as NULL, which the lookup's Sprache=''
                        ' test then matches.
                        q = q & "'" & Replace(Sprache, "'", "''") & "');"
                        ' The outcome is not examined. If the insert fails, the next run again
                        ' finds no ID for this column and language and tries the insert once more.
                        FBExecuteSQLNonQuery(q, Nothing, "")
                    Else
                        ' An existing mapping only gets its type, length and visibility refreshed.
                        ' Feldbeschreibung, Feldzuweisung, Vorgabe and all flags a user may have
                        ' set stay as they are. INVISIBLE=0 shows a column again if an earlier run
                        ' hid it; the final pass below hides it again if it is on the list.
                        q = "Update FELDZUWEISUNGEN SET "
                        If zeile("Type").ToString.ToLower.StartsWith("date") Then
                            q = q & " FELDTYP='DATE',"
                        ElseIf zeile("Type").ToString.ToLower.StartsWith("time") Then
                            q = q & " FELDTYP='TIMESTAMP',"
                        ElseIf zeile("Type").ToString.ToLower.StartsWith("tiny") Then
                            q = q & " FELDTYP='BOOLEAN',"
                        ElseIf zeile("Type").ToString.ToLower.StartsWith("double") Then
                            q = q & " FELDTYP='DOUBLE',"
                        ElseIf zeile("Type").ToString.ToLower.StartsWith("int") Then
                            q = q & " FELDTYP='INTEGER',"
                        ElseIf zeile("Type").ToString.ToLower.StartsWith("float") Then
                            q = q & " FELDTYP='DOUBLE',"
                        ElseIf zeile("Type").ToString.ToLower.StartsWith("numeric") Or zeile("Type").ToString.ToLower.StartsWith("decimal") Then
                            q = q & " FELDTYP='DOUBLE',"
                        Else
                            q = q & " FELDTYP='STRING',"
                        End If
                        q = q & " INVISIBLE=0,"

                        'schauen ob das Feld eine Länge hat
                        If InStr(zeile("Type").ToString, "(") > 0 Then
                            ' Same parsing as in the insert branch. A column changed from
                            ' varchar(100) to varchar(200) therefore gets Feldlaenge 200 on the
                            ' next run, and the stored value follows the shop.
                            ii = Val(Mid(zeile("Type").ToString, InStr(zeile("Type").ToString, "(") + 1))
                            ' FELDLAENGE is the last SET item, so neither this branch nor the Else
                            ' adds a trailing comma before the WHERE clause appended next.
                            q = q & " FELDLAENGE=" & ii.ToString
                        Else
                            q = q & " FELDLAENGE=0"
                        End If
                        ' The ID comes from FBGetIDVALUE as a number and is pasted without quotes,
                        ' so exactly one row is updated.
                        q = q & " where Feldzuweisungen.id = " & SpalteID.ToString & ";"
                        FBExecuteSQLNonQuery(q, Nothing, "")
                    End If
                Next
            Next
        Next

        ' Only mappings for the listed target tables are read. With an empty Zieltabellen, q never
        ' gets " OR" and the fallback reads all mappings. The Contains check below then hides none
        ' of them.
        q = "Select * from Feldzuweisungen where ("

        ' Builds one OR term per target table. With product and product_translation, the text
        ' reads "where ( ...Zieltabelle='product' OR ...Zieltabelle='product_translation' OR"
        ' before the trailing OR is trimmed below.
        For Each Zieltabelle In Zieltabellen

            ' Each table name has its quotes doubled like in the lookups, so the literal stays
            ' well-formed for any name.
            q = q & " Feldzuweisungen.Zieltabelle='" & Replace(Zieltabelle, "'", "''") & "' OR"
        Next
        ''' <summary>
        ''' alle Feldzuweisungen, deren Ziel- und Zielspalte nicht (mehr) existiert werden hier unsichtbar gemacht
        ''' </summary>
        If q.EndsWith(" OR") Then
            ' Cuts the trailing " OR" (3 characters): "...Zieltabelle='product' OR" becomes
            ' "...Zieltabelle='product'" before the closing ");" is appended.
            q = Left(q, q.Length - 3)
            q = q & ");"
        Else
            q = "Select * from Feldzuweisungen;"
        End If

        ' The result replaces the Feldzuweisungen table of FBDataset. The custom-field block later
        ' refills the same table name, so this pass has to finish before that block runs.
        FBFillDataset("Feldzuweisungen", 100, "", q, "", Nothing, Nothing)
        ' The query has no Quelltabelle or Sprache condition. Mappings of other source tables that
        ' point at the same shop table are checked too, and each language row is checked on its
        ' own.
        For Each zeile In FBDataset.Tables("Feldzuweisungen").Rows
            ' Fields with the SC6_ prefix are created by this function and are not shop columns.
            ' They are skipped so the column check does not hide them on every run. custom: names
            ' are not skipped and go through the column check as well. The custom-field block
            ' below sets INVISIBLE=0 again for those still defined in the shop, so that block has
            ' to run after this pass.
            If Not zeile("Feldname").ToString.StartsWith("SC6_") Then
                ' List.Contains compares exactly and is case-sensitive. A stored Zieltabelle that
                ' differs from the list entry in letter case is not checked.
                If Zieltabellen.Contains(zeile("ZIELTABELLE").ToString) Then
                    ' MySQLFieldExists is called once per mapping row. A table with many mappings
                    ' in several languages therefore causes as many checks against the shop
                    ' database.
                    If Not MySQLFieldExists(zeile("ZIELTabelle").ToString, zeile("Feldname").ToString) Then
                        ' Only Invisible is set, and the row keeps its assignment and flags. If
                        ' the column comes back, the column pass sets INVISIBLE=0 on its next run
                        ' and the old assignment shows again.
                        q = "Update Feldzuweisungen set Invisible=1 where ID=" & zeile("ID").ToString & ";"
                        FBExecuteSQLNonQuery(q, Nothing, "")
                        ' The message names field, target table and source table, so the log shows
                        ' which of several mappings with the same name was hidden.
                        Meldung = "Die Feldzuweisung für " & zeile("Feldname").ToString & ", aus Zieltabelle: " & zeile("Zieltabelle").ToString & ",Quelltabelle: " & zeile("Quelltabelle").ToString &
                                  " wurde unsichtbar gemacht."
                        ' One log entry per hidden row. A field with three language rows produces
                        ' three entries.
                        Protokoll.WriteEntry(Meldung, 999)
                    End If
                End If
            End If

        Next
        ''' <summary>
        ''' zusätzlich werden hier die Felder von Shopware 6 mit "custom:" mit in die Feldliste aufgenommen, da diese
        ''' nicht falsch verstanden werden sollen.
        ''' </summary>
        Dim CustomFieldsDatensatzTabellen As Boolean = False

        ' Custom fields are synced only for these source/target pairs, and ADRESSEN takes part
        ' whatever the target tables are. These conditions and the branch below have to stay the
        ' same, since the branch picks the entity filter and Zieltabelle from them in the same
        ' order.
        If Quelltabelle = "ARTIKELKATEGORIEN" And Zieltabellen.Contains("category_translation") Then
            CustomFieldsDatensatzTabellen = True
        End If
        If Quelltabelle = "HERSTELLER" And Zieltabellen.Contains("product_manufacturer_translation") Then
            CustomFieldsDatensatzTabellen = True
        End If
        If Quelltabelle = "ARTIKEL" And Zieltabellen.Contains("product_translation") Then
            CustomFieldsDatensatzTabellen = True
        End If
        If Quelltabelle = "ADRESSEN" Then
            CustomFieldsDatensatzTabellen = True
        End If

        ' When no source/target pair matched above, the flag stays False. No custom-field mapping
        ' is then looked up, written or hidden in this call.
        If CustomFieldsDatensatzTabellen Then

            ' The inner join gives one row per field and linked entity. A field set bound to both
            ' customer and customer_address yields two rows for the same name. Each row is handled
            ' on its own, with the Zieltabelle that fits its entity.
            q = "SELECT `custom_field`.`name`, `custom_field`.`type`,`custom_field`.`config`,`custom_field_set_relation`.`entity_name` FROM"
            q = q & " `custom_field`"
            ' The join key is set_id. A field belongs to a set, and the set's relation rows name
            ' the entities it is attached to.
            q = q & " INNER JOIN `custom_field_set_relation` ON (`custom_field`.`set_id` = `custom_field_set_relation`.`set_id`)"
            q = q & " WHERE "
            ' Only one entity group is queried per call. For ADRESSEN, both customer and
            ' customer_address fields are read; Zieltabelle starts as customer, and
            ' customer_address rows are redirected per row below.
            If Quelltabelle = "ARTIKELKATEGORIEN" And Zieltabellen.Contains("category_translation") Then
                q = q & " `custom_field_set_relation`.`entity_name` = 'category' AND " & " `custom_field`.`active` = 1"
                ' From here on, Zieltabelle no longer holds the last table of the column pass. It
                ' names the table under which the custom mappings of this call are looked up and
                ' stored.
                Zieltabelle = "category_translation"
            ElseIf Quelltabelle = "HERSTELLER" And Zieltabellen.Contains("product_manufacturer_translation") Then
                q = q & " `custom_field_set_relation`.`entity_name` = 'product_manufacturer' AND " & " `custom_field`.`active` = 1"
                Zieltabelle = "product_manufacturer_translation"
            ElseIf Quelltabelle = "ARTIKEL" And Zieltabellen.Contains("product_translation") Then
                q = q & " `custom_field_set_relation`.`entity_name` = 'product' AND " & " `custom_field`.`active` = 1"
                Zieltabelle = "product_translation"
            ElseIf Quelltabelle = "ADRESSEN" Then
                ' Both halves carry their own active test, so an inactive field is left out for
                ' either entity.
                q = q & " (`custom_field_set_relation`.`entity_name` = 'customer' AND " & " `custom_field`.`active` = 1) "
                q = q & " OR "
                q = q & " (`custom_field_set_relation`.`entity_name` = 'customer_address' AND " & " `custom_field`.`active` = 1) "
                Zieltabelle = "customer"
            Else
                ' Reached only if this branch and the conditions above drift apart.
                Zieltabelle = "UNBEKANNT"
                If IsIde() Then
                    Debugger.Break()
                End If
            End If


            ' The custom table filled here is read again by the hide pass below. The FBFillDataset
            ' in between fills FBDataset, so this table is still in place then.
            MySQLFillDataset("custom", 16, "", q, "")
            ' When the dataset holds no custom table, this whole block is skipped. That includes
            ' the pass that hides custom: mappings no longer defined in the shop, so their
            ' visibility stays as the column pass above left it.
            If Not IsNothing(MySQLDataset.Tables("custom")) Then
                ' Each active custom field of the chosen entities, in the order the shop returns
                ' them.
                For Each zeile In MySQLDataset.Tables("custom").Rows

                    ' As in the column pass, every custom field gets one mapping per language.
                    For Each Sprache In sprachenliste


                        ' Custom-field mappings are stored as "custom:" followed by the shop's
                        ' field name. The hide pass below depends on this prefix being exactly
                        ' seven characters.
                        q = "Select ID from Feldzuweisungen where Feldname='custom:" & Replacestr(zeile("name").ToString, "'", "''") & "' and "
                        ' Fields of the customer_address entity are looked up and stored under
                        ' their own Zieltabelle. All other fields use the table chosen above.
                        If zeile("entity_name").ToString = "customer_address" Then
                            ' This literal matches the value the insert below writes for such
                            ' rows. Lookup and insert therefore agree, and the next run finds the
                            ' row.
                            q = q & "Zieltabelle='customer_address' "
                        Else
                            q = q & "Zieltabelle='" & Replace(Zieltabelle, "'", "''") & "' "
                        End If

                        If Not Sprache = "" Then
                            q = q & " and Sprache='" & Replace(Sprache, "'", "''") & "'"
                        Else
                            q = q & " and (Sprache='' or Sprache is NULL)"
                        End If
                        ' Quelltabelle is part of the key, so the same custom field used by two
                        ' source tables has two independent mappings.
                        q = q & " and Quelltabelle='" & Replace(Quelltabelle, "'", "''") & "';"
                        ' Again 0 means that no mapping exists, which leads to the insert below.
                        SpalteID = FBGetIDVALUE(q, Nothing)

                        If SpalteID = 0 Then
                            q = "Insert into FELDZUWEISUNGEN "
                            q = q & "("
                            q = q & "Feldname,Feldtyp,Feldbeschreibung,Quelltabelle,ZielTabelle,Feldlaenge,Feldzuweisung, "
                            q = q & "Vorgabe,FeldNoUpdate,HTML,HTML_Schriftart,Pflicht,UpOrDown,Inaktiv,Invisible,Sprache"
                            q = q & ") values ("
                            ' Sixteen placeholders, one per column in the list above. The
                            ' AddWithValue calls below supply a value for each.
                            q = q & "@Feldname,@Feldtyp,@Feldbeschreibung,@Quelltabelle,@ZielTabelle,@Feldlaenge,@Feldzuweisung, "
                            q = q & "@Vorgabe,@FeldNoUpdate,@HTML,@HTML_Schriftart,@Pflicht,@UpOrDown,@Inaktiv,@Invisible,@Sprache);"
                            ' From here on, values go in as command parameters. The column path
                            ' above builds literal SQL and doubles quotes instead.
                            fbCommand = New FbCommand(q, FB_Tabellen)


                            ' The field name goes in as a parameter, so it needs no quote
                            ' doubling, while the lookup above doubles quotes inside its literal.
                            ' Both end with the same stored text, for example custom:size for a
                            ' field named size.
                            fbCommand.Parameters.AddWithValue("@Feldname", "custom:" & zeile("name").ToString)

                            ' Logged only when a mapping is created for the field in this
                            ' language. A field added in two languages is logged twice.
                            Protokoll.WriteEntry("Das Zusatzfeld: " & zeile("name").ToString & " wurde neu erkannt.", 999)

                            ' Unlike the column path above, a custom field of type date is
                            ' registered as TIMESTAMP, and the description shows the expected
                            ' date-time form with offset. Select fields are stored as STRING and
                            ' described as not supported.
                            If zeile("Type").ToString.ToLower.StartsWith("date") Then
                                ' A date custom field becomes TIMESTAMP. Its description carries
                                ' the example form with T and a time offset.
                                fbCommand.Parameters.AddWithValue("@Feldtyp", "TIMESTAMP")
                                fbCommand.Parameters.AddWithValue("@FELDBESCHREIBUNG", "Ein Datum-Wert in folgendem Format:2020-05-20T12:24:00+00:00")
                            ElseIf zeile("Type").ToString.ToLower.StartsWith("int") Then
                                ' Prefix int maps to INTEGER. The description tells the user that
                                ' decimals are not accepted.
                                fbCommand.Parameters.AddWithValue("@Feldtyp", "INTEGER")
                                fbCommand.Parameters.AddWithValue("@FELDBESCHREIBUNG", "eine ganze Zahl (Kommazahlen sind nicht zugelassen!)")
                            ElseIf zeile("Type").ToString.ToLower.StartsWith("float") Then
                                fbCommand.Parameters.AddWithValue("@Feldtyp", "DOUBLE")
                                fbCommand.Parameters.AddWithValue("@FELDBESCHREIBUNG", "eine Fließkommazahl")
                            ElseIf zeile("Type").ToString.ToLower.StartsWith("bool") Then
                                ' bool and the following checkb both map to BOOLEAN with the same
                                ' description. checkb is a prefix, so any type that begins with
                                ' those letters matches.
                                fbCommand.Parameters.AddWithValue("@Feldtyp", "BOOLEAN")
                                fbCommand.Parameters.AddWithValue("@FELDBESCHREIBUNG", "Der Wert (das Wort) true oder false")
                            ElseIf zeile("Type").ToString.ToLower.StartsWith("checkb") Then
                                fbCommand.Parameters.AddWithValue("@Feldtyp", "BOOLEAN")
                                fbCommand.Parameters.AddWithValue("@FELDBESCHREIBUNG", "Der Wert (das Wort) true oder false")
                            ElseIf zeile("Type").ToString.ToLower.StartsWith("select") Then
                                ' Select fields get type STRING, and their description tells the
                                ' user that the selection is not supported.
                                fbCommand.Parameters.AddWithValue("@Feldtyp", "STRING")
                                fbCommand.Parameters.AddWithValue("@FELDBESCHREIBUNG", "Eine Auswahl wird aktuell nicht unterstützt.")
                            Else
                                ' Every type not caught above is stored as STRING. Only the
                                ' description depends on the config text.
                                fbCommand.Parameters.AddWithValue("@Feldtyp", "STRING")
                                ' The config text is searched as plain lower-case text, so any
                                ' occurrence of texteditor or colorpicker anywhere in it selects
                                ' that description.
                                If zeile("config").ToString.ToLower.Contains("texteditor") Then
                                    fbCommand.Parameters.AddWithValue("@FELDBESCHREIBUNG", "ein beliebiger Text - auch HTML Quellcode - max. 64000 Zeichen")
                                ElseIf zeile("config").ToString.ToLower.Contains("colorpicker") Then
                                    fbCommand.Parameters.AddWithValue("@FELDBESCHREIBUNG", "Eine RGB Farbangabe - beispielsweise so: #40b0bf")
                                Else
                                    fbCommand.Parameters.AddWithValue("@FELDBESCHREIBUNG", "ein beliebiger Text - max. 255 Zeichen")
                                End If

                            End If
                            ' Quelltabelle is the caller's value, unchanged, so it matches the
                            ' Quelltabelle condition of the lookup.
                            fbCommand.Parameters.AddWithValue("@Quelltabelle", Quelltabelle)
                            ' Mirrors the redirect in the lookup. If insert and lookup disagreed
                            ' on the table, the next run would not find the row and would insert
                            ' another one.
                            If zeile("entity_name").ToString = "customer_address" Then
                                fbCommand.Parameters.AddWithValue("@Zieltabelle", "customer_address")
                            Else
                                fbCommand.Parameters.AddWithValue("@Zieltabelle", Zieltabelle)
                            End If

                            ' The length is decided by config before type. A texteditor field gets
                            ' 0 whatever its type, bool and checkbox fields get 5 (the length of
                            ' the word false), and everything else gets 255, matching the "max.
                            ' 255 Zeichen" description.
                            If zeile("config").ToString.ToLower.Contains("texteditor") Then
                                fbCommand.Parameters.AddWithValue("@Feldlaenge", 0)
                            ElseIf zeile("Type").ToString.ToLower.StartsWith("bool") Or zeile("Type").ToString.ToLower.StartsWith("checkb") Then
                                ' 5 characters fit the longer of the two words true and false.
                                fbCommand.Parameters.AddWithValue("@Feldlaenge", 5)
                            Else
                                ' 255 matches the "max. 255 Zeichen" in the plain-text
                                ' description.
                                fbCommand.Parameters.AddWithValue("@Feldlaenge", 255)
                            End If
                            ' The remaining values are the ones the column insert writes: empty
                            ' assignment and default, flags as the text 'False', direction 'UP'
                            ' and visible.
                            fbCommand.Parameters.AddWithValue("@Feldzuweisung", "")
                            fbCommand.Parameters.AddWithValue("@Vorgabe", "")
                            fbCommand.Parameters.AddWithValue("@FeldNoUpdate", "False")
                            fbCommand.Parameters.AddWithValue("@HTML", "False")
                            fbCommand.Parameters.AddWithValue("@HTML_SCHRIFTART", "False")
                            fbCommand.Parameters.AddWithValue("@PFLICHT", "False")
                            fbCommand.Parameters.AddWithValue("@UPORDOWN", "UP")
                            fbCommand.Parameters.AddWithValue("@INAKTIV", "False")
                            fbCommand.Parameters.AddWithValue("@INVISIBLE", 0)
                            ' The current language, empty for the language-neutral pass, is part
                            ' of what the lookup compares against.
                            fbCommand.Parameters.AddWithValue("@SPRACHE", Sprache)


                        Else
                            ' An existing custom-field mapping gets type, description and length
                            ' refreshed and is made visible. Feldzuweisung, Vorgabe and the flags
                            ' stay as the user left them. The type table here and the one in the
                            ' Insert above have to be kept identical.
                            q = "Update FELDZUWEISUNGEN SET FELDTYP=@FELDTYP,FELDBESCHREIBUNG=@FELDBESCHREIBUNG,INVISIBLE=@INVISIBLE,FELDLAENGE=@FELDLAENGE"

                            ' SpalteID is pasted as a number. All other values go in as
                            ' parameters.
                            q = q & " where Feldzuweisungen.id = " & SpalteID.ToString & ";"
                            ' This Update takes four parameters. The type, description, visibility
                            ' and length values added below fill them.
                            fbCommand = New FbCommand(q, FB_Tabellen)

                            If zeile("Type").ToString.ToLower.StartsWith("date") Then
                                fbCommand.Parameters.AddWithValue("@Feldtyp", "TIMESTAMP")
                                fbCommand.Parameters.AddWithValue("@FELDBESCHREIBUNG", "Ein Datum-Wert in folgendem Format:2020-05-20T12:24:00+00:00")
                            ElseIf zeile("Type").ToString.ToLower.StartsWith("int") Then
                                fbCommand.Parameters.AddWithValue("@Feldtyp", "INTEGER")
                                fbCommand.Parameters.AddWithValue("@FELDBESCHREIBUNG", "eine ganze Zahl (Kommazahlen sind nicht zugelassen!)")
                            ElseIf zeile("Type").ToString.ToLower.StartsWith("float") Then
                                fbCommand.Parameters.AddWithValue("@Feldtyp", "DOUBLE")
                                fbCommand.Parameters.AddWithValue("@FELDBESCHREIBUNG", "eine Fließkommazahl")
                            ElseIf zeile("Type").ToString.ToLower.StartsWith("bool") Then
                                fbCommand.Parameters.AddWithValue("@Feldtyp", "BOOLEAN")
                                fbCommand.Parameters.AddWithValue("@FELDBESCHREIBUNG", "Der Wert (das Wort) true oder false")
                            ElseIf zeile("Type").ToString.ToLower.StartsWith("checkb") Then
                                fbCommand.Parameters.AddWithValue("@Feldtyp", "BOOLEAN")
                                fbCommand.Parameters.AddWithValue("@FELDBESCHREIBUNG", "Der Wert (das Wort) true oder false")
                            ElseIf zeile("Type").ToString.ToLower.StartsWith("select") Then
                                fbCommand.Parameters.AddWithValue("@Feldtyp", "STRING")
                                fbCommand.Parameters.AddWithValue("@FELDBESCHREIBUNG", "Eine Auswahl wird aktuell nicht unterstützt.")
                            Else
                                fbCommand.Parameters.AddWithValue("@Feldtyp", "STRING")
                                If zeile("config").ToString.ToLower.Contains("texteditor") Then
                                    fbCommand.Parameters.AddWithValue("@FELDBESCHREIBUNG", "ein beliebiger Text - auch HTML Quellcode - max. 64000 Zeichen")
                                ElseIf zeile("config").ToString.ToLower.Contains("colorpicker") Then
                                    fbCommand.Parameters.AddWithValue("@FELDBESCHREIBUNG", "Eine RGB Farbangabe - beispielsweise so: #40b0bf")
                                Else
                                    fbCommand.Parameters.AddWithValue("@FELDBESCHREIBUNG", "ein beliebiger Text - max. 255 Zeichen")
                                End If

                            End If
                            ' INVISIBLE=0 here undoes a hide from the earlier column pass, which
                            ' checks custom: names against shop columns as well.
                            fbCommand.Parameters.AddWithValue("@INVISIBLE", 0)
                            ' Same length rule as the insert: texteditor config first, then bool
                            ' or checkbox type, and 255 for everything else.
                            If zeile("config").ToString.ToLower.Contains("texteditor") Then
                                fbCommand.Parameters.AddWithValue("@Feldlaenge", 0)
                            ElseIf zeile("Type").ToString.ToLower.StartsWith("bool") Or zeile("Type").ToString.ToLower.StartsWith("checkb") Then
                                fbCommand.Parameters.AddWithValue("@Feldlaenge", 5)
                            Else
                                fbCommand.Parameters.AddWithValue("@Feldlaenge", 255)
                            End If
                        End If

                        ' One call serves whichever command the branch above built. A failed
                        ' statement is passed over, and the loop goes on with the next language.
                        If Not FBExecuteQueryWithParameter(fbCommand).Result Then
                            fbCommand.Dispose()
                        End If
                        fbCommand.Dispose()

                    Next

                Next
                ' Only custom: mappings of the one Zieltabelle chosen above are checked, across
                ' all source tables and languages. Mappings stored under customer_address fall
                ' outside this query.
                q = "Select feldname,id from Feldzuweisungen where (Feldzuweisungen.Zieltabelle="
                ' Uses the Zieltabelle chosen in the branch above, for example product_translation
                ' when the source is ARTIKEL.
                q = q & "'" & Replace(Zieltabelle, "'", "''") & "'"

                ' In LIKE, % stands for any run of characters, so every Feldname that begins with
                ' custom: matches.
                q = q & ") and feldzuweisungen.feldname like 'custom:%';"

                ' Refills the Feldzuweisungen table of FBDataset. The first hide pass is finished
                ' by now, and the custom table in MySQLDataset is a separate dataset that this
                ' call leaves alone.
                FBFillDataset("Feldzuweisungen", 100, "", q, "", Nothing, Nothing)
                ' Each custom: mapping of that table, across all source tables and languages.
                For Each zeile In FBDataset.Tables("Feldzuweisungen").Rows
                    Dim wherestr As String
                    ' Mid is 1-based, so starting at 8 drops the seven characters of "custom:".
                    ' For example, "custom:color_code" becomes "color_code", which is then looked
                    ' up by name in the custom-field rows read above. Quotes are doubled because
                    ' DataTable.Select takes a filter expression with single-quoted literals.
                    wherestr = "name='" & Replacestr(Mid(zeile("feldname").ToString, 8), "'", "''") & "'"
                    ' The shop query only returned active custom fields. A field that is inactive
                    ' in the shop therefore counts as absent and its mapping is hidden. A name
                    ' found for any of the queried entities keeps the mapping visible.
                    If MySQLDataset.Tables("custom").Select(wherestr).Length = 0 Then
                        ' As in the column pass, only Invisible is set. The row and its assignment
                        ' stay, so the mapping shows again once the field is active in the shop.
                        q = "Update Feldzuweisungen set Invisible=1 where ID=" & zeile("ID").ToString & ";"
                        FBExecuteSQLNonQuery(q, Nothing, "")
                        ' The table part of the message is chosen by the same conditions as the
                        ' entity branch above. For ADRESSEN it is only added when customer or
                        ' customer_address is listed; otherwise the text goes straight on to the
                        ' closing words.
                        Meldung = "Die Feldzuweisung für " & zeile("feldname").ToString & ", aus Zieltabelle:"
                        If Quelltabelle = "ARTIKELKATEGORIEN" And Zieltabellen.Contains("category_translation") Then
                            Meldung = Meldung & "category_translation,Quelltabelle: ARTIKELKATEGORIEN"
                        ElseIf Quelltabelle = "HERSTELLER" And Zieltabellen.Contains("product_manufacturer_translation") Then
                            Meldung = Meldung & "product_manufacturer_translation,Quelltabelle: HERSTELLER"
                        ElseIf Quelltabelle = "ARTIKEL" And Zieltabellen.Contains("product_translation") Then
                            Meldung = Meldung & "product_translation,Quelltabelle: ARTIKEL"

                        ElseIf Quelltabelle = "ADRESSEN" And (Zieltabellen.Contains("customer") Or Zieltabellen.Contains("customer_address")) Then
                            Meldung = Meldung & "customer + customeraddress,Quelltabelle: ADRESSEN"
                        End If
                        Meldung = Meldung & " wurde unsichtbar gemacht."
                        ' One log entry per hidden mapping. A field in three languages gives three
                        ' entries.
                        Protokoll.WriteEntry(Meldung, 999)
                    End If
                Next

            End If
        End If

        ' Synthetic SC6_ fields for articles. They are not shop columns, and their prefix keeps
        ' them out of the missing-column pass above.
        If Quelltabelle = "ARTIKEL" Then
            ' The language loop covers the variant, property and image meta fields. The fields
            ' after the loop are language-neutral.
            For Each Sprache In sprachenliste
                ' Only real languages pass this test. With the default single empty language,
                ' these four groups are skipped.
                If Not Sprache = "" Then
                    ' Each real language gets 10 Ausprägungen, 10 Varianten, 60 Eigenschaften and
                    ' 60 Eigenschaftwerte, which is 140 upserts per language. The empty language
                    ' gets none of them.
                    For i As Integer = 1 To 10
                        ' Firebird's UPDATE OR INSERT ... MATCHING updates the row with the same
                        ' Feldname, Quelltabelle and Sprache, or inserts one if none exists, so
                        ' repeated runs do not add rows. Zieltabelle is not part of the key, so an
                        ' existing row with the same three values is moved to the target table
                        ' given here. The column list leaves out Feldzuweisung, FeldNoUpdate and
                        ' Inaktiv, so a user's assignment and inactive flag survive. Every listed
                        ' column, including Vorgabe, Pflicht and invisible, is reset on each run.
                        q = "update or insert into Feldzuweisungen (Feldname,Feldtyp,Feldbeschreibung,Quelltabelle,Zieltabelle,Vorgabe,Vorgabebez,HTML,HTML_Schriftart,Pflicht,upordown,feldlaenge,gesperrt,protokollstufe,history,invisible,sprache) "
                        q = q & " values "
                        q = q & " (@Feldname,@Feldtyp,@Feldbeschreibung,@Quelltabelle,@Zieltabelle,@Vorgabe,@Vorgabebez,@HTML,@HTML_Schriftart,@Pflicht,@upordown,@feldlaenge,@gesperrt,@protokollstufe,@history,@invisible,@sprache) "
                        q = q & " matching (Feldname,Quelltabelle,Sprache)"
                        fbCommand = New FbCommand(q, FB_Tabellen)
                        ' The names carry no leading zero: i = 3 gives SC6_AUSPRAEGUNG3, unlike
                        ' the two-digit image names.
                        fbCommand.Parameters.AddWithValue("@Feldname", "SC6_AUSPRAEGUNG" & i.ToString)
                        fbCommand.Parameters.AddWithValue("@Feldtyp", "STRING")
                        fbCommand.Parameters.AddWithValue("@Feldbeschreibung", i.ToString & ". Ausprägung (bspw. 'FARBE' bzw. 'Color')")
                        fbCommand.Parameters.AddWithValue("@Quelltabelle", "ARTIKEL")
                        ' Ausprägungen and Eigenschaften both go under property_group_translation.
                        ' Varianten and Eigenschaftwerte go under
                        ' property_group_option_translation.
                        fbCommand.Parameters.AddWithValue("@Zieltabelle", "property_group_translation")
                        ' Vorgabe is built from i: i = 2 gives ARTIKEL_MANDANT_ARTAP2.Bez.
                        fbCommand.Parameters.AddWithValue("@Vorgabe", "ARTIKEL_MANDANT_ARTAP" & i.ToString & ".Bez")
                        fbCommand.Parameters.AddWithValue("@Vorgabebez", "Die " & i.ToString & ". Ausprägung in der jeweiligen Sprache. Werte die nicht benötigt werden auf 'inaktiv' setzen")
                        fbCommand.Parameters.AddWithValue("@HTML", "False")
                        fbCommand.Parameters.AddWithValue("@HTML_Schriftart", "False")
                        fbCommand.Parameters.AddWithValue("@Pflicht", "False")
                        fbCommand.Parameters.AddWithValue("@upordown", "UP")
                        ' Length 255 and the remaining flags are the same for every SC6_ upsert in
                        ' this block.
                        fbCommand.Parameters.AddWithValue("@feldlaenge", 255)
                        fbCommand.Parameters.AddWithValue("@gesperrt", "False")
                        fbCommand.Parameters.AddWithValue("@protokollstufe", 0)
                        fbCommand.Parameters.AddWithValue("@history", "False")
                        fbCommand.Parameters.AddWithValue("@invisible", 0)
                        ' Sprache is part of the MATCHING key, so each language keeps its own row
                        ' for the same field name.
                        fbCommand.Parameters.AddWithValue("@Sprache", Sprache)
                        If Not FBExecuteQueryWithParameter(fbCommand).Result Then
                            fbCommand.Dispose()
                        Else
                            fbCommand.Dispose()
                        End If

                    Next
                    ' Ten variant fields per language, one for each of the ten Ausprägungen above.
                    For i As Integer = 1 To 10
                        q = "update or insert into Feldzuweisungen (Feldname,Feldtyp,Feldbeschreibung,Quelltabelle,Zieltabelle,Vorgabe,Vorgabebez,HTML,HTML_Schriftart,Pflicht,upordown,feldlaenge,gesperrt,protokollstufe,history,invisible,sprache) "
                        q = q & " values "
                        q = q & " (@Feldname,@Feldtyp,@Feldbeschreibung,@Quelltabelle,@Zieltabelle,@Vorgabe,@Vorgabebez,@HTML,@HTML_Schriftart,@Pflicht,@upordown,@feldlaenge,@gesperrt,@protokollstufe,@history,@invisible,@sprache) "
                        q = q & " matching (Feldname,Quelltabelle,Sprache)"
                        fbCommand = New FbCommand(q, FB_Tabellen)
                        fbCommand.Parameters.AddWithValue("@Feldname", "SC6_VARIANTE" & i.ToString)
                        fbCommand.Parameters.AddWithValue("@Feldtyp", "STRING")
                        fbCommand.Parameters.AddWithValue("@Feldbeschreibung", i.ToString & ". Variante (bspw. 'rot' bzw. 'red')")
                        fbCommand.Parameters.AddWithValue("@Quelltabelle", "ARTIKEL")
                        fbCommand.Parameters.AddWithValue("@Zieltabelle", "property_group_option_translation")
                        ' i = 4 gives the default ARTIKEL.ArtAusPVarBez4.
                        fbCommand.Parameters.AddWithValue("@Vorgabe", "ARTIKEL.ArtAusPVarBez" & i.ToString)
                        fbCommand.Parameters.AddWithValue("@Vorgabebez", "Die " & i.ToString & ". Variante in der jeweiligen Sprache. Werte die nicht benötigt werden auf 'inaktiv' setzen")
                        fbCommand.Parameters.AddWithValue("@HTML", "False")
                        fbCommand.Parameters.AddWithValue("@HTML_Schriftart", "False")
                        fbCommand.Parameters.AddWithValue("@Pflicht", "False")
                        fbCommand.Parameters.AddWithValue("@upordown", "UP")
                        fbCommand.Parameters.AddWithValue("@feldlaenge", 255)
                        fbCommand.Parameters.AddWithValue("@gesperrt", "False")
                        fbCommand.Parameters.AddWithValue("@protokollstufe", 0)
                        fbCommand.Parameters.AddWithValue("@history", "False")
                        fbCommand.Parameters.AddWithValue("@invisible", 0)
                        fbCommand.Parameters.AddWithValue("@Sprache", Sprache)
                        If Not FBExecuteQueryWithParameter(fbCommand).Result Then
                            fbCommand.Dispose()
                        Else
                            fbCommand.Dispose()
                        End If

                    Next
                    ' Sixty property fields per language. Unlike Ausprägungen and Varianten, they
                    ' get an empty default.
                    For i As Integer = 1 To 60
                        q = "update or insert into Feldzuweisungen (Feldname,Feldtyp,Feldbeschreibung,Quelltabelle,Zieltabelle,Vorgabe,Vorgabebez,HTML,HTML_Schriftart,Pflicht,upordown,feldlaenge,gesperrt,protokollstufe,history,invisible,sprache) "
                        q = q & " values "
                        q = q & " (@Feldname,@Feldtyp,@Feldbeschreibung,@Quelltabelle,@Zieltabelle,@Vorgabe,@Vorgabebez,@HTML,@HTML_Schriftart,@Pflicht,@upordown,@feldlaenge,@gesperrt,@protokollstufe,@history,@invisible,@sprache) "
                        q = q & " matching (Feldname,Quelltabelle,Sprache)"
                        fbCommand = New FbCommand(q, FB_Tabellen)
                        fbCommand.Parameters.AddWithValue("@Feldname", "SC6_EIGENSCHAFT" & i.ToString)
                        fbCommand.Parameters.AddWithValue("@Feldtyp", "STRING")
                        fbCommand.Parameters.AddWithValue("@Feldbeschreibung", i.ToString & ". Eigenschaft (bspw. 'Stromverbrauch' oder 'Bildschirmdiagonale')")
                        fbCommand.Parameters.AddWithValue("@Quelltabelle", "ARTIKEL")
                        fbCommand.Parameters.AddWithValue("@Zieltabelle", "property_group_translation")
                        fbCommand.Parameters.AddWithValue("@Vorgabe", "")
                        fbCommand.Parameters.AddWithValue("@Vorgabebez", "Die " & i.ToString & ". Eigenschaft in der jeweiligen Sprache. Werte die nicht benötigt werden auf 'inaktiv' setzen")
                        fbCommand.Parameters.AddWithValue("@HTML", "False")
                        fbCommand.Parameters.AddWithValue("@HTML_Schriftart", "False")
                        fbCommand.Parameters.AddWithValue("@Pflicht", "False")
                        fbCommand.Parameters.AddWithValue("@upordown", "UP")
                        fbCommand.Parameters.AddWithValue("@feldlaenge", 255)
                        fbCommand.Parameters.AddWithValue("@gesperrt", "False")
                        fbCommand.Parameters.AddWithValue("@protokollstufe", 0)
                        fbCommand.Parameters.AddWithValue("@history", "False")
                        fbCommand.Parameters.AddWithValue("@invisible", 0)
                        fbCommand.Parameters.AddWithValue("@Sprache", Sprache)
                        If Not FBExecuteQueryWithParameter(fbCommand).Result Then
                            fbCommand.Dispose()
                        Else
                            fbCommand.Dispose()
                        End If

                    Next
                    For i As Integer = 1 To 60
                        q = "update or insert into Feldzuweisungen (Feldname,Feldtyp,Feldbeschreibung,Quelltabelle,Zieltabelle,Vorgabe,Vorgabebez,HTML,HTML_Schriftart,Pflicht,upordown,feldlaenge,gesperrt,protokollstufe,history,invisible,sprache) "
                        q = q & " values "
                        q = q & " (@Feldname,@Feldtyp,@Feldbeschreibung,@Quelltabelle,@Zieltabelle,@Vorgabe,@Vorgabebez,@HTML,@HTML_Schriftart,@Pflicht,@upordown,@feldlaenge,@gesperrt,@protokollstufe,@history,@invisible,@sprache) "
                        q = q & " matching (Feldname,Quelltabelle,Sprache)"
                        fbCommand = New FbCommand(q, FB_Tabellen)
                        ' i = 60 gives SC6_EIGENSCHAFTWERT60, the highest name written.
                        fbCommand.Parameters.AddWithValue("@Feldname", "SC6_EIGENSCHAFTWERT" & i.ToString)
                        fbCommand.Parameters.AddWithValue("@Feldtyp", "STRING")
                        fbCommand.Parameters.AddWithValue("@Feldbeschreibung", i.ToString & ". Eigenschaftwert (bspw. '120 Watt' oder '55 cm')")
                        fbCommand.Parameters.AddWithValue("@Quelltabelle", "ARTIKEL")
                        ' Values go under the option table, while their property names above go
                        ' under the group table.
                        fbCommand.Parameters.AddWithValue("@Zieltabelle", "property_group_option_translation")
                        fbCommand.Parameters.AddWithValue("@Vorgabe", "")
                        fbCommand.Parameters.AddWithValue("@Vorgabebez", "Die " & i.ToString & ". Eigenschaftwert in der jeweiligen Sprache. Werte die nicht benötigt werden auf 'inaktiv' setzen")
                        fbCommand.Parameters.AddWithValue("@HTML", "False")
                        fbCommand.Parameters.AddWithValue("@HTML_Schriftart", "False")
                        fbCommand.Parameters.AddWithValue("@Pflicht", "False")
                        fbCommand.Parameters.AddWithValue("@upordown", "UP")
                        fbCommand.Parameters.AddWithValue("@feldlaenge", 255)
                        fbCommand.Parameters.AddWithValue("@gesperrt", "False")
                        fbCommand.Parameters.AddWithValue("@protokollstufe", 0)
                        fbCommand.Parameters.AddWithValue("@history", "False")
                        fbCommand.Parameters.AddWithValue("@invisible", 0)
                        fbCommand.Parameters.AddWithValue("@Sprache", Sprache)
                        If Not FBExecuteQueryWithParameter(fbCommand).Result Then
                            fbCommand.Dispose()
                        Else
                            fbCommand.Dispose()
                        End If

                    Next
                End If
                ' The image meta fields sit outside the language check, so they are also written
                ' for the empty language. Format(i, "00") gives 01 to 12, the same two-digit
                ' suffix as SC6_BILD01 to SC6_BILD12 further down.
                For i As Integer = 1 To 12
                    ' Runs for every language, including the empty one. It writes 12 titles here
                    ' and 12 alt texts in the next loop, so 24 upserts per language pass.
                    q = "update or insert into Feldzuweisungen (Feldname,Feldtyp,Feldbeschreibung,Quelltabelle,Zieltabelle,Vorgabe,Vorgabebez,HTML,HTML_Schriftart,Pflicht,upordown,feldlaenge,gesperrt,protokollstufe,history,invisible,sprache) "
                    q = q & " values "
                    q = q & " (@Feldname,@Feldtyp,@Feldbeschreibung,@Quelltabelle,@Zieltabelle,@Vorgabe,@Vorgabebez,@HTML,@HTML_Schriftart,@Pflicht,@upordown,@feldlaenge,@gesperrt,@protokollstufe,@history,@invisible,@sprache) "
                    q = q & " matching (Feldname,Quelltabelle,Sprache)"
                    fbCommand = New FbCommand(q, FB_Tabellen)
                    ' i = 7 gives SC6_BILD_META_TITLE07.
                    fbCommand.Parameters.AddWithValue("@Feldname", "SC6_BILD_META_TITLE" & Format(i, "00"))
                    fbCommand.Parameters.AddWithValue("@Feldtyp", "STRING")
                    fbCommand.Parameters.AddWithValue("@Feldbeschreibung", "Der Meta Titel des Bildes (SEO relevant)")
                    fbCommand.Parameters.AddWithValue("@Quelltabelle", "ARTIKEL")
                    ' These rows belong under product_translation. The deletes after the language
                    ' loop remove rows with the same names under product.
                    fbCommand.Parameters.AddWithValue("@Zieltabelle", "product_translation")
                    fbCommand.Parameters.AddWithValue("@Vorgabe", "")
                    fbCommand.Parameters.AddWithValue("@Vorgabebez", "Wenn Sie dem Bild noch einen Meta-Titel zuweisen wollen, dann füllen Sie hier die Feldzuweisung aus - eine Vorgabe gibt es hier nicht - das Feld kann aber sinnvoll nur aus einem Selektionsfeld kommen.")
                    fbCommand.Parameters.AddWithValue("@HTML", "False")
                    fbCommand.Parameters.AddWithValue("@HTML_Schriftart", "False")
                    fbCommand.Parameters.AddWithValue("@Pflicht", "False")
                    fbCommand.Parameters.AddWithValue("@upordown", "UP")
                    fbCommand.Parameters.AddWithValue("@feldlaenge", 255)
                    fbCommand.Parameters.AddWithValue("@gesperrt", "False")
                    fbCommand.Parameters.AddWithValue("@protokollstufe", 0)
                    fbCommand.Parameters.AddWithValue("@history", "False")
                    fbCommand.Parameters.AddWithValue("@invisible", 0)
                    ' For the empty language the parameter is an empty string, and MATCHING
                    ' compares it as part of the key.
                    fbCommand.Parameters.AddWithValue("@Sprache", Sprache)
                    If Not FBExecuteQueryWithParameter(fbCommand).Result Then
                        fbCommand.Dispose()
                    Else
                        fbCommand.Dispose()
                    End If

                Next
                ' Same as the title loop, with the alt-text names and descriptions.
                For i As Integer = 1 To 12
                    q = "update or insert into Feldzuweisungen (Feldname,Feldtyp,Feldbeschreibung,Quelltabelle,Zieltabelle,Vorgabe,Vorgabebez,HTML,HTML_Schriftart,Pflicht,upordown,feldlaenge,gesperrt,protokollstufe,history,invisible,sprache) "
                    q = q & " values "
                    q = q & " (@Feldname,@Feldtyp,@Feldbeschreibung,@Quelltabelle,@Zieltabelle,@Vorgabe,@Vorgabebez,@HTML,@HTML_Schriftart,@Pflicht,@upordown,@feldlaenge,@gesperrt,@protokollstufe,@history,@invisible,@sprache) "
                    q = q & " matching (Feldname,Quelltabelle,Sprache)"
                    fbCommand = New FbCommand(q, FB_Tabellen)
                    ' i = 12 gives SC6_BILD_META_ALTTEXT12.
                    fbCommand.Parameters.AddWithValue("@Feldname", "SC6_BILD_META_ALTTEXT" & Format(i, "00"))
                    fbCommand.Parameters.AddWithValue("@Feldtyp", "STRING")
                    fbCommand.Parameters.AddWithValue("@Feldbeschreibung", "Der alternative Meta-Text des Bildes (SEO relevant)")
                    fbCommand.Parameters.AddWithValue("@Quelltabelle", "ARTIKEL")
                    fbCommand.Parameters.AddWithValue("@Zieltabelle", "product_translation")
                    fbCommand.Parameters.AddWithValue("@Vorgabe", "")
                    fbCommand.Parameters.AddWithValue("@Vorgabebez", "Wenn Sie dem Bild noch einen alternativen Meta-Text zuweisen wollen, dann füllen Sie hier die Feldzuweisung aus - eine Vorgabe gibt es hier nicht - das Feld kann aber sinnvoll nur aus einem Selektionsfeld kommen.")
                    fbCommand.Parameters.AddWithValue("@HTML", "False")
                    fbCommand.Parameters.AddWithValue("@HTML_Schriftart", "False")
                    fbCommand.Parameters.AddWithValue("@Pflicht", "False")
                    fbCommand.Parameters.AddWithValue("@upordown", "UP")
                    fbCommand.Parameters.AddWithValue("@feldlaenge", 255)
                    fbCommand.Parameters.AddWithValue("@gesperrt", "False")
                    fbCommand.Parameters.AddWithValue("@protokollstufe", 0)
                    fbCommand.Parameters.AddWithValue("@history", "False")
                    fbCommand.Parameters.AddWithValue("@invisible", 0)
                    fbCommand.Parameters.AddWithValue("@Sprache", Sprache)
                    If Not FBExecuteQueryWithParameter(fbCommand).Result Then
                        fbCommand.Dispose()
                    Else
                        fbCommand.Dispose()
                    End If

                Next

            Next
            ' Sprache is neither in the column list nor in the MATCHING key. That gives one such
            ' row per Quelltabelle for all languages, and an insert leaves Sprache unset. This
            ' upsert runs once after the language loop, and its result is not checked.
            q = "update or insert into Feldzuweisungen (Feldname,Feldtyp,Feldbeschreibung,Quelltabelle,Zieltabelle,Vorgabe,Vorgabebez,HTML,HTML_Schriftart,Pflicht,upordown,feldlaenge,gesperrt,protokollstufe,history,invisible) "
            q = q & " values "
            q = q & " (@Feldname,@Feldtyp,@Feldbeschreibung,@Quelltabelle,@Zieltabelle,@Vorgabe,@Vorgabebez,@HTML,@HTML_Schriftart,@Pflicht,@upordown,@feldlaenge,@gesperrt,@protokollstufe,@history,@invisible) "
            q = q & " matching (Feldname,Quelltabelle)"
            fbCommand = New FbCommand(q, FB_Tabellen)
            ' One row per source table, shared by all languages, of type BOOLEAN.
            fbCommand.Parameters.AddWithValue("@Feldname", "SC6_STOREFRONTDARSTELLUNG_EINZELPRODUKT")
            fbCommand.Parameters.AddWithValue("@Feldtyp", "BOOLEAN")
            fbCommand.Parameters.AddWithValue("@Feldbeschreibung", "Variantendarstellung als Einzelprodukt?")
            fbCommand.Parameters.AddWithValue("@Quelltabelle", "ARTIKEL")
            fbCommand.Parameters.AddWithValue("@Zieltabelle", "product")
            fbCommand.Parameters.AddWithValue("@Vorgabe", "")
            fbCommand.Parameters.AddWithValue("@Vorgabebez", "Varianten Ausspielung (Storefront Darstellung) Ist true, wenn ein Einzelprodukt (Hauptprodukt) angezeigt werden soll.")
            fbCommand.Parameters.AddWithValue("@HTML", "False")
            fbCommand.Parameters.AddWithValue("@HTML_Schriftart", "False")
            fbCommand.Parameters.AddWithValue("@Pflicht", "False")
            fbCommand.Parameters.AddWithValue("@upordown", "UP")
            fbCommand.Parameters.AddWithValue("@feldlaenge", 255)
            fbCommand.Parameters.AddWithValue("@gesperrt", "False")
            fbCommand.Parameters.AddWithValue("@protokollstufe", 0)
            fbCommand.Parameters.AddWithValue("@history", "False")
            fbCommand.Parameters.AddWithValue("@invisible", 0)
            FBExecuteQueryWithParameter(fbCommand)
            fbCommand.Dispose()
            ' The upserts above put the image meta fields under product_translation. Rows with
            ' these names under product are deleted here, in every language and source table.
            For i As Integer = 1 To 12
                ' Format gives the same names, SC6_BILD_META_ALTTEXT01 to SC6_BILD_META_ALTTEXT12,
                ' as the upserts above. The names are fixed text, so the literal needs no quote
                ' doubling.
                q = "Delete From Feldzuweisungen where Feldzuweisungen.Feldname = '" & "SC6_BILD_META_ALTTEXT" & Format(i, "00") & "' and Zieltabelle='product';"
                FBExecuteSQLNonQuery(q, Nothing, "")
                ' The matching delete for the title rows under product.
                q = "Delete From Feldzuweisungen where Feldzuweisungen.Feldname = '" & "SC6_BILD_META_TITLE" & Format(i, "00") & "' and Zieltabelle='product';"
                FBExecuteSQLNonQuery(q, Nothing, "")
            Next
            ' This block runs only when the language list is exactly one empty entry, which is
            ' what a missing SprachenStringlist produces. With a single real language, or with two
            ' or more entries, none of the price and variant flag fields below are written or
            ' refreshed.
            If sprachenliste.Count = 1 Then
                ' The single entry is the empty language, so this loop runs once.
                For Each Sprache In sprachenliste

                    If Sprache = "" Then

                        ' This and every other upsert of the chain leaves Sprache out of the
                        ' column list and the key, like the storefront upsert. One row per source
                        ' table serves all languages.
                        q = "update or insert into Feldzuweisungen (Feldname,Feldtyp,Feldbeschreibung,Quelltabelle,Zieltabelle,Vorgabe,Vorgabebez,HTML,HTML_Schriftart,Pflicht,upordown,feldlaenge,gesperrt,protokollstufe,history,invisible) "
                        q = q & " values "
                        q = q & " (@Feldname,@Feldtyp,@Feldbeschreibung,@Quelltabelle,@Zieltabelle,@Vorgabe,@Vorgabebez,@HTML,@HTML_Schriftart,@Pflicht,@upordown,@feldlaenge,@gesperrt,@protokollstufe,@history,@invisible) "
                        q = q & " matching (Feldname,Quelltabelle)"
                        fbCommand = New FbCommand(q, FB_Tabellen)
                        fbCommand.Parameters.AddWithValue("@Feldname", "SC6_STREICHPREISBRUTTO")
                        ' Price fields are DOUBLE with Feldlaenge 255 and an empty default, so the
                        ' user picks the source field.
                        fbCommand.Parameters.AddWithValue("@Feldtyp", "DOUBLE")
                        fbCommand.Parameters.AddWithValue("@Feldbeschreibung", "Streichpreis (brutto)")
                        fbCommand.Parameters.AddWithValue("@Quelltabelle", "ARTIKEL")
                        fbCommand.Parameters.AddWithValue("@Zieltabelle", "product")
                        fbCommand.Parameters.AddWithValue("@Vorgabe", "")
                        fbCommand.Parameters.AddWithValue("@Vorgabebez", "Keine Vorgabe - das Feld könnte aus einem Selektionsfeld oder beispielsweise einem Preisfeld kommen")
                        fbCommand.Parameters.AddWithValue("@HTML", "False")
                        fbCommand.Parameters.AddWithValue("@HTML_Schriftart", "False")
                        fbCommand.Parameters.AddWithValue("@Pflicht", "False")
                        fbCommand.Parameters.AddWithValue("@upordown", "UP")
                        fbCommand.Parameters.AddWithValue("@feldlaenge", 255)
                        fbCommand.Parameters.AddWithValue("@gesperrt", "False")
                        fbCommand.Parameters.AddWithValue("@protokollstufe", 0)
                        fbCommand.Parameters.AddWithValue("@history", "False")
                        fbCommand.Parameters.AddWithValue("@invisible", 0)
                        ' The price fields form a chain. Each upsert runs only if the one before
                        ' it reported success. A failure on SC6_STREICHPREISBRUTTO therefore
                        ' leaves the netto price, both purchase prices, the 30-day prices,
                        ' SC6_VARISTSTANDARD and SC6_VARHAUPTARTIKELNUMMER untouched for this run.
                        ' A field appended to the chain only runs when every earlier step
                        ' succeeded.
                        If Not FBExecuteQueryWithParameter(fbCommand).Result Then
                            fbCommand.Dispose()
                        Else
                            fbCommand.Dispose()
                            ' Runs only after the gross strike price succeeded. Each further link
                            ' follows the same pattern.
                            q = "update or insert into Feldzuweisungen (Feldname,Feldtyp,Feldbeschreibung,Quelltabelle,Zieltabelle,Vorgabe,Vorgabebez,HTML,HTML_Schriftart,Pflicht,upordown,feldlaenge,gesperrt,protokollstufe,history,invisible) "
                            q = q & " values "
                            q = q & " (@Feldname,@Feldtyp,@Feldbeschreibung,@Quelltabelle,@Zieltabelle,@Vorgabe,@Vorgabebez,@HTML,@HTML_Schriftart,@Pflicht,@upordown,@feldlaenge,@gesperrt,@protokollstufe,@history,@invisible) "
                            q = q & " matching (Feldname,Quelltabelle)"
                            fbCommand = New FbCommand(q, FB_Tabellen)
                            fbCommand.Parameters.AddWithValue("@Feldname", "SC6_STREICHPREISNETTO")
                            fbCommand.Parameters.AddWithValue("@Feldtyp", "DOUBLE")
                            fbCommand.Parameters.AddWithValue("@Feldbeschreibung", "Streichpreis (netto)")
                            fbCommand.Parameters.AddWithValue("@Quelltabelle", "ARTIKEL")
                            fbCommand.Parameters.AddWithValue("@Zieltabelle", "product")
                            fbCommand.Parameters.AddWithValue("@Vorgabe", "")
                            fbCommand.Parameters.AddWithValue("@Vorgabebez", "Keine Vorgabe - das Feld könnte aus einem Selektionsfeld oder beispielsweise einem Preisfeld kommen")
                            fbCommand.Parameters.AddWithValue("@HTML", "False")
                            fbCommand.Parameters.AddWithValue("@HTML_Schriftart", "False")
                            fbCommand.Parameters.AddWithValue("@Pflicht", "False")
                            fbCommand.Parameters.AddWithValue("@upordown", "UP")
                            fbCommand.Parameters.AddWithValue("@feldlaenge", 255)
                            fbCommand.Parameters.AddWithValue("@gesperrt", "False")
                            fbCommand.Parameters.AddWithValue("@protokollstufe", 0)
                            fbCommand.Parameters.AddWithValue("@history", "False")
                            fbCommand.Parameters.AddWithValue("@invisible", 0)
                            If Not FBExecuteQueryWithParameter(fbCommand).Result Then
                                fbCommand.Dispose()
                            Else
                                fbCommand.Dispose()
                                ' Purchase price gross, reached only after both strike prices
                                ' succeeded.
                                q = "update or insert into Feldzuweisungen (Feldname,Feldtyp,Feldbeschreibung,Quelltabelle,Zieltabelle,Vorgabe,Vorgabebez,HTML,HTML_Schriftart,Pflicht,upordown,feldlaenge,gesperrt,protokollstufe,history,invisible) "
                                q = q & " values "
                                q = q & " (@Feldname,@Feldtyp,@Feldbeschreibung,@Quelltabelle,@Zieltabelle,@Vorgabe,@Vorgabebez,@HTML,@HTML_Schriftart,@Pflicht,@upordown,@feldlaenge,@gesperrt,@protokollstufe,@history,@invisible) "
                                q = q & " matching (Feldname,Quelltabelle)"
                                fbCommand = New FbCommand(q, FB_Tabellen)
                                fbCommand.Parameters.AddWithValue("@Feldname", "SC6_EKBRUTTO")
                                fbCommand.Parameters.AddWithValue("@Feldtyp", "DOUBLE")
                                fbCommand.Parameters.AddWithValue("@Feldbeschreibung", "Einkaufspreis (brutto)")
                                fbCommand.Parameters.AddWithValue("@Quelltabelle", "ARTIKEL")
                                fbCommand.Parameters.AddWithValue("@Zieltabelle", "product")
                                fbCommand.Parameters.AddWithValue("@Vorgabe", "")
                                fbCommand.Parameters.AddWithValue("@Vorgabebez", "Keine Vorgabe - das Feld könnte aus einem Selektionsfeld oder beispielsweise einem Preisfeld kommen")
                                fbCommand.Parameters.AddWithValue("@HTML", "False")
                                fbCommand.Parameters.AddWithValue("@HTML_Schriftart", "False")
                                fbCommand.Parameters.AddWithValue("@Pflicht", "False")
                                fbCommand.Parameters.AddWithValue("@upordown", "UP")
                                fbCommand.Parameters.AddWithValue("@feldlaenge", 255)
                                fbCommand.Parameters.AddWithValue("@gesperrt", "False")
                                fbCommand.Parameters.AddWithValue("@protokollstufe", 0)
                                fbCommand.Parameters.AddWithValue("@history", "False")
                                fbCommand.Parameters.AddWithValue("@invisible", 0)
                                If Not FBExecuteQueryWithParameter(fbCommand).Result Then
                                    fbCommand.Dispose()
                                Else
                                    fbCommand.Dispose()
                                    ' Purchase price net. Its success opens the optional 30-day
                                    ' block and the variant flags.
                                    q = "update or insert into Feldzuweisungen (Feldname,Feldtyp,Feldbeschreibung,Quelltabelle,Zieltabelle,Vorgabe,Vorgabebez,HTML,HTML_Schriftart,Pflicht,upordown,feldlaenge,gesperrt,protokollstufe,history,invisible) "
                                    q = q & " values "
                                    q = q & " (@Feldname,@Feldtyp,@Feldbeschreibung,@Quelltabelle,@Zieltabelle,@Vorgabe,@Vorgabebez,@HTML,@HTML_Schriftart,@Pflicht,@upordown,@feldlaenge,@gesperrt,@protokollstufe,@history,@invisible) "
                                    q = q & " matching (Feldname,Quelltabelle)"
                                    fbCommand = New FbCommand(q, FB_Tabellen)
                                    fbCommand.Parameters.AddWithValue("@Feldname", "SC6_EKNETTO")
                                    fbCommand.Parameters.AddWithValue("@Feldtyp", "DOUBLE")
                                    fbCommand.Parameters.AddWithValue("@Feldbeschreibung", "Einkaufspreis (netto)")
                                    fbCommand.Parameters.AddWithValue("@Quelltabelle", "ARTIKEL")
                                    fbCommand.Parameters.AddWithValue("@Zieltabelle", "product")
                                    fbCommand.Parameters.AddWithValue("@Vorgabe", "")
                                    fbCommand.Parameters.AddWithValue("@Vorgabebez", "Keine Vorgabe - das Feld könnte aus einem Selektionsfeld oder beispielsweise einem Preisfeld kommen")
                                    fbCommand.Parameters.AddWithValue("@HTML", "False")
                                    fbCommand.Parameters.AddWithValue("@HTML_Schriftart", "False")
                                    fbCommand.Parameters.AddWithValue("@Pflicht", "False")
                                    fbCommand.Parameters.AddWithValue("@upordown", "UP")
                                    fbCommand.Parameters.AddWithValue("@feldlaenge", 255)
                                    fbCommand.Parameters.AddWithValue("@gesperrt", "False")
                                    fbCommand.Parameters.AddWithValue("@protokollstufe", 0)
                                    fbCommand.Parameters.AddWithValue("@history", "False")
                                    fbCommand.Parameters.AddWithValue("@invisible", 0)
                                    If Not FBExecuteQueryWithParameter(fbCommand).Result Then
                                        fbCommand.Dispose()
                                    Else
                                        fbCommand.Dispose()
                                        ' The two 30-day price fields are registered only when
                                        ' product has a cheapest_price column; without it, the
                                        ' chain goes straight on to SC6_VARISTSTANDARD. A failure
                                        ' on either of them jumps to Variantenkennzeichen and
                                        ' skips SC6_VARISTSTANDARD and SC6_VARHAUPTARTIKELNUMMER.
                                        If MySQLFieldExists("product", "cheapest_price") Then
                                            ' The net 30-day price comes first. The gross one
                                            ' follows only if this one succeeds.
                                            q = "update or insert into Feldzuweisungen (Feldname,Feldtyp,Feldbeschreibung,Quelltabelle,Zieltabelle,Vorgabe,Vorgabebez,HTML,HTML_Schriftart,Pflicht,upordown,feldlaenge,gesperrt,protokollstufe,history,invisible) "
                                            q = q & " values "
                                            q = q & " (@Feldname,@Feldtyp,@Feldbeschreibung,@Quelltabelle,@Zieltabelle,@Vorgabe,@Vorgabebez,@HTML,@HTML_Schriftart,@Pflicht,@upordown,@feldlaenge,@gesperrt,@protokollstufe,@history,@invisible) "
                                            q = q & " matching (Feldname,Quelltabelle)"
                                            fbCommand = New FbCommand(q, FB_Tabellen)
                                            fbCommand.Parameters.AddWithValue("@Feldname", "SC6_GUENSTIGSTER30TAGEPREISNETTO")
                                            fbCommand.Parameters.AddWithValue("@Feldtyp", "DOUBLE")
                                            fbCommand.Parameters.AddWithValue("@Feldbeschreibung", "günstigster Preis 30 Tage (netto)")
                                            fbCommand.Parameters.AddWithValue("@Quelltabelle", "ARTIKEL")
                                            fbCommand.Parameters.AddWithValue("@Zieltabelle", "product")
                                            fbCommand.Parameters.AddWithValue("@Vorgabe", "")
                                            fbCommand.Parameters.AddWithValue("@Vorgabebez", "Keine Vorgabe - das Feld könnte aus einem Selektionsfeld oder beispielsweise einem Preisfeld kommen")
                                            fbCommand.Parameters.AddWithValue("@HTML", "False")
                                            fbCommand.Parameters.AddWithValue("@HTML_Schriftart", "False")
                                            fbCommand.Parameters.AddWithValue("@Pflicht", "False")
                                            fbCommand.Parameters.AddWithValue("@upordown", "UP")
                                            fbCommand.Parameters.AddWithValue("@feldlaenge", 255)
                                            fbCommand.Parameters.AddWithValue("@gesperrt", "False")
                                            fbCommand.Parameters.AddWithValue("@protokollstufe", 0)
                                            fbCommand.Parameters.AddWithValue("@history", "False")
                                            fbCommand.Parameters.AddWithValue("@invisible", 0)
                                            If Not FBExecuteQueryWithParameter(fbCommand).Result Then
                                                fbCommand.Dispose()
                                                ' GoTo leaves all enclosing Ifs and resumes at
                                                ' Variantenkennzeichen, so the flag fields below the
                                                ' chain are still written.
                                                GoTo Variantenkennzeichen
                                            Else
                                                fbCommand.Dispose()
                                                q = "update or insert into Feldzuweisungen (Feldname,Feldtyp,Feldbeschreibung,Quelltabelle,Zieltabelle,Vorgabe,Vorgabebez,HTML,HTML_Schriftart,Pflicht,upordown,feldlaenge,gesperrt,protokollstufe,history,invisible) "
                                                q = q & " values "
                                                q = q & " (@Feldname,@Feldtyp,@Feldbeschreibung,@Quelltabelle,@Zieltabelle,@Vorgabe,@Vorgabebez,@HTML,@HTML_Schriftart,@Pflicht,@upordown,@feldlaenge,@gesperrt,@protokollstufe,@history,@invisible) "
                                                q = q & " matching (Feldname,Quelltabelle)"
                                                fbCommand = New FbCommand(q, FB_Tabellen)
                                                fbCommand.Parameters.AddWithValue("@Feldname", "SC6_GUENSTIGSTER30TAGEPREISBRUTTO")
                                                fbCommand.Parameters.AddWithValue("@Feldtyp", "DOUBLE")
                                                fbCommand.Parameters.AddWithValue("@Feldbeschreibung", "günstigster Preis 30 Tage (brutto)")
                                                fbCommand.Parameters.AddWithValue("@Quelltabelle", "ARTIKEL")
                                                fbCommand.Parameters.AddWithValue("@Zieltabelle", "product")
                                                fbCommand.Parameters.AddWithValue("@Vorgabe", "")
                                                fbCommand.Parameters.AddWithValue("@Vorgabebez", "Keine Vorgabe - das Feld könnte aus einem Selektionsfeld oder beispielsweise einem Preisfeld kommen")
                                                fbCommand.Parameters.AddWithValue("@HTML", "False")
                                                fbCommand.Parameters.AddWithValue("@HTML_Schriftart", "False")
                                                fbCommand.Parameters.AddWithValue("@Pflicht", "False")
                                                fbCommand.Parameters.AddWithValue("@upordown", "UP")
                                                fbCommand.Parameters.AddWithValue("@feldlaenge", 255)
                                                fbCommand.Parameters.AddWithValue("@gesperrt", "False")
                                                fbCommand.Parameters.AddWithValue("@protokollstufe", 0)
                                                fbCommand.Parameters.AddWithValue("@history", "False")
                                                fbCommand.Parameters.AddWithValue("@invisible", 0)
                                                If Not FBExecuteQueryWithParameter(fbCommand).Result Then
                                                    fbCommand.Dispose()
                                                    GoTo Variantenkennzeichen
                                                Else
                                                    fbCommand.Dispose()
                                                End If

                                            End If
                                        End If
                                        ' Reached when product has no cheapest_price column, or
                                        ' when both 30-day upserts succeeded.
                                        q = "update or insert into Feldzuweisungen (Feldname,Feldtyp,Feldbeschreibung,Quelltabelle,Zieltabelle,Vorgabe,Vorgabebez,HTML,HTML_Schriftart,Pflicht,upordown,feldlaenge,gesperrt,protokollstufe,history,invisible) "
                                        q = q & " values "
                                        q = q & " (@Feldname,@Feldtyp,@Feldbeschreibung,@Quelltabelle,@Zieltabelle,@Vorgabe,@Vorgabebez,@HTML,@HTML_Schriftart,@Pflicht,@upordown,@feldlaenge,@gesperrt,@protokollstufe,@history,@invisible) "
                                        q = q & " matching (Feldname,Quelltabelle)"
                                        fbCommand = New FbCommand(q, FB_Tabellen)
                                        fbCommand.Parameters.AddWithValue("@Feldname", "SC6_VARISTSTANDARD")
                                        fbCommand.Parameters.AddWithValue("@Feldtyp", "BOOLEAN")
                                        fbCommand.Parameters.AddWithValue("@Feldbeschreibung", "ist dies die Standardvariante?")
                                        fbCommand.Parameters.AddWithValue("@Quelltabelle", "ARTIKEL")
                                        fbCommand.Parameters.AddWithValue("@Zieltabelle", "product")
                                        ' With the default 0, a product counts as not the standard
                                        ' variant unless its assignment says otherwise.
                                        fbCommand.Parameters.AddWithValue("@Vorgabe", "0")
                                        fbCommand.Parameters.AddWithValue("@Vorgabebez", "Keine Vorgabe - das Feld könnte aus einem Selektionsfeld kommen. Dieses Feld ist 1, wenn genau diese Variante als erste Variante im Shop geöffnet werden soll, wenn der Artikel geöffnet wird.")
                                        fbCommand.Parameters.AddWithValue("@HTML", "False")
                                        fbCommand.Parameters.AddWithValue("@HTML_Schriftart", "False")
                                        fbCommand.Parameters.AddWithValue("@Pflicht", "False")
                                        fbCommand.Parameters.AddWithValue("@upordown", "UP")
                                        ' Length 1 fits the single digit 0 or 1 this flag takes,
                                        ' with 0 as the default.
                                        fbCommand.Parameters.AddWithValue("@feldlaenge", 1)
                                        fbCommand.Parameters.AddWithValue("@gesperrt", "False")
                                        fbCommand.Parameters.AddWithValue("@protokollstufe", 0)
                                        fbCommand.Parameters.AddWithValue("@history", "False")
                                        fbCommand.Parameters.AddWithValue("@invisible", 0)
                                        If Not FBExecuteQueryWithParameter(fbCommand).Result Then
                                            fbCommand.Dispose()
                                        Else
                                            fbCommand.Dispose()
                                            ' When product has no main_variant_id column,
                                            ' SC6_VARISTSTANDARD is hidden, set to no-update and
                                            ' made inactive. This must stay after the full upsert
                                            ' above, because that one sets invisible back to 0.
                                            ' The short upsert here only touches the five listed
                                            ' columns and keeps type, Vorgabe and descriptions
                                            ' from the upsert before it.
                                            If Not MySQLFieldExists("product", "main_variant_id") Then
                                                ' The full upsert has just succeeded, so the row
                                                ' exists. MATCHING turns this into an update of
                                                ' invisible, feldnoupdate and inaktiv only.
                                                q = "update or insert into Feldzuweisungen (Feldname,Quelltabelle,invisible,feldnoupdate,inaktiv) "
                                                q = q & " values "
                                                q = q & " (@Feldname,@Quelltabelle,@invisible,@feldnoupdate,@inaktiv) "
                                                q = q & " matching (Feldname,Quelltabelle)"
                                                fbCommand = New FbCommand(q, FB_Tabellen)
                                                fbCommand.Parameters.AddWithValue("@Feldname", "SC6_VARISTSTANDARD")
                                                fbCommand.Parameters.AddWithValue("@Quelltabelle", "ARTIKEL")
                                                fbCommand.Parameters.AddWithValue("@invisible", 1)
                                                fbCommand.Parameters.AddWithValue("@feldnoupdate", "True")
                                                fbCommand.Parameters.AddWithValue("@inaktiv", "True")
                                                ' A failure here jumps past the
                                                ' variant_listing_config update and
                                                ' SC6_VARHAUPTARTIKELNUMMER.
                                                If Not FBExecuteQueryWithParameter(fbCommand).Result Then
                                                    fbCommand.Dispose()
                                                    GoTo Variantenkennzeichen
                                                End If
                                                fbCommand.Dispose()
                                                ' The WHERE matches every row named
                                                ' variant_listing_config, whatever its Quelltabelle,
                                                ' Zieltabelle or Sprache.
                                                q = "Update Feldzuweisungen set invisible=1,feldnoupdate='True',inaktiv='True' where "
                                                q = q & "Feldzuweisungen.Feldname = 'variant_listing_config';"
                                                ' Hides and deactivates variant_listing_config as
                                                ' well, and again only when product has no
                                                ' main_variant_id column.
                                                FBExecuteSQLNonQuery(q, Nothing, "")
                                            End If
                                            ' Written whenever SC6_VARISTSTANDARD succeeded,
                                            ' whether or not main_variant_id exists.
                                            q = "update or insert into Feldzuweisungen (Feldname,Feldtyp,Feldbeschreibung,Quelltabelle,Zieltabelle,Vorgabe,Vorgabebez,HTML,HTML_Schriftart,Pflicht,upordown,feldlaenge,gesperrt,protokollstufe,history,invisible) "
                                            q = q & " values "
                                            q = q & " (@Feldname,@Feldtyp,@Feldbeschreibung,@Quelltabelle,@Zieltabelle,@Vorgabe,@Vorgabebez,@HTML,@HTML_Schriftart,@Pflicht,@upordown,@feldlaenge,@gesperrt,@protokollstufe,@history,@invisible) "
                                            q = q & " matching (Feldname,Quelltabelle)"
                                            fbCommand = New FbCommand(q, FB_Tabellen)
                                            fbCommand.Parameters.AddWithValue("@Feldname", "SC6_VARHAUPTARTIKELNUMMER")
                                            fbCommand.Parameters.AddWithValue("@Feldtyp", "STRING")
                                            fbCommand.Parameters.AddWithValue("@Feldbeschreibung", "Hauptartikelnummer (eines Variantenartikels)")
                                            fbCommand.Parameters.AddWithValue("@Quelltabelle", "ARTIKEL")
                                            fbCommand.Parameters.AddWithValue("@Zieltabelle", "product")
                                            ' Chr(34) & Chr(34) is the empty string literal of the
                                            ' formula. When nullsafe(ARTIKEL.ArtNrAMV) is empty,
                                            ' the main article number falls back to ARTIKEL.ARTNR,
                                            ' so an article without a main number refers to
                                            ' itself, as the description demands.
                                            fbCommand.Parameters.AddWithValue("@Vorgabe", "if(nullsafe(ARTIKEL.ArtNrAMV)=" & Chr(34) & Chr(34) & ",ARTIKEL.ARTNR,ARTIKEL.ArtNrAMV)")
                                            fbCommand.Parameters.AddWithValue("@Vorgabebez", "Verweis auf die Hauptartikelnummer des Variantenartikels - wenn es kein Variantenartikel ist oder gar der Hauptartikel selbst muss das Ergebnis (Vorschau) die gleiche Nummer wie die Artikelnummer sein. Das Feld muss zugewiesen sein - wenn Sie gar nicht mit Varianten arbeiten lautet die Zuweisung: ARTIKEL.ArtNr")
                                            fbCommand.Parameters.AddWithValue("@HTML", "False")
                                            fbCommand.Parameters.AddWithValue("@HTML_Schriftart", "False")
                                            ' Pflicht is set to 'True' on every run, so a user
                                            ' cannot keep this field optional.
                                            fbCommand.Parameters.AddWithValue("@Pflicht", "True")
                                            fbCommand.Parameters.AddWithValue("@upordown", "UP")
                                            fbCommand.Parameters.AddWithValue("@feldlaenge", 255)
                                            fbCommand.Parameters.AddWithValue("@gesperrt", "False")
                                            fbCommand.Parameters.AddWithValue("@protokollstufe", 0)
                                            fbCommand.Parameters.AddWithValue("@history", "False")
                                            fbCommand.Parameters.AddWithValue("@invisible", 0)
                                            If Not FBExecuteQueryWithParameter(fbCommand).Result Then
                                                fbCommand.Dispose()
                                            Else
                                                fbCommand.Dispose()
                                            End If
                                        End If
                                    End If
                                End If
                            End If
                        End If
' Every path through the price chain above ends here: a failed step, a GoTo out of the chain, or
' all steps done. So SC6_VARISTHAUPTARTIKEL and SC6_VARISTVARIANTE are always upserted whenever
' the language-neutral block runs. Only the chain steps after a failed one are skipped.
Variantenkennzeichen:
                        ' The first of two variant flag fields. Both are STRING with Pflicht
                        ' 'True' and are reset on each run.
                        q = "update or insert into Feldzuweisungen (Feldname,Feldtyp,Feldbeschreibung,Quelltabelle,Zieltabelle,Vorgabe,Vorgabebez,HTML,HTML_Schriftart,Pflicht,upordown,feldlaenge,gesperrt,protokollstufe,history,invisible) "
                        q = q & " values "
                        q = q & " (@Feldname,@Feldtyp,@Feldbeschreibung,@Quelltabelle,@Zieltabelle,@Vorgabe,@Vorgabebez,@HTML,@HTML_Schriftart,@Pflicht,@upordown,@feldlaenge,@gesperrt,@protokollstufe,@history,@invisible) "
                        q = q & " matching (Feldname,Quelltabelle)"
                        fbCommand = New FbCommand(q, FB_Tabellen)
                        fbCommand.Parameters.AddWithValue("@Feldname", "SC6_VARISTHAUPTARTIKEL")
                        fbCommand.Parameters.AddWithValue("@Feldtyp", "STRING")
                        fbCommand.Parameters.AddWithValue("@Feldbeschreibung", "Ist das ein Hauptartikel mit Varianten?")
                        fbCommand.Parameters.AddWithValue("@Quelltabelle", "ARTIKEL")
                        fbCommand.Parameters.AddWithValue("@Zieltabelle", "product")
                        ' The formula yields true when ARTIKEL.VariantenKz is true, and false
                        ' otherwise.
                        fbCommand.Parameters.AddWithValue("@Vorgabe", "if(ARTIKEL.VariantenKz=true,true,false)")
                        fbCommand.Parameters.AddWithValue("@Vorgabebez", "ist True, wenn es ein Hauptartikel mit zugehörigen Varianten ist - ist False, wenn es ein Variantenartikel ist. Wenn Sie nicht mit Varianten arbeiten, dann ist hier 0 (False) zu hinterlegen.")
                        fbCommand.Parameters.AddWithValue("@HTML", "False")
                        fbCommand.Parameters.AddWithValue("@HTML_Schriftart", "False")
                        fbCommand.Parameters.AddWithValue("@Pflicht", "True")
                        fbCommand.Parameters.AddWithValue("@upordown", "UP")
                        fbCommand.Parameters.AddWithValue("@feldlaenge", 255)
                        fbCommand.Parameters.AddWithValue("@gesperrt", "False")
                        fbCommand.Parameters.AddWithValue("@protokollstufe", 0)
                        fbCommand.Parameters.AddWithValue("@history", "False")
                        fbCommand.Parameters.AddWithValue("@invisible", 0)
                        If Not FBExecuteQueryWithParameter(fbCommand).Result Then
                            fbCommand.Dispose()
                        Else
                            fbCommand.Dispose()
                        End If
                        q = "update or insert into Feldzuweisungen (Feldname,Feldtyp,Feldbeschreibung,Quelltabelle,Zieltabelle,Vorgabe,Vorgabebez,HTML,HTML_Schriftart,Pflicht,upordown,feldlaenge,gesperrt,protokollstufe,history,invisible) "
                        q = q & " values "
                        q = q & " (@Feldname,@Feldtyp,@Feldbeschreibung,@Quelltabelle,@Zieltabelle,@Vorgabe,@Vorgabebez,@HTML,@HTML_Schriftart,@Pflicht,@upordown,@feldlaenge,@gesperrt,@protokollstufe,@history,@invisible) "
                        q = q & " matching (Feldname,Quelltabelle)"
                        fbCommand = New FbCommand(q, FB_Tabellen)
                        fbCommand.Parameters.AddWithValue("@Feldname", "SC6_VARISTVARIANTE")
                        fbCommand.Parameters.AddWithValue("@Feldtyp", "STRING")
                        fbCommand.Parameters.AddWithValue("@Feldbeschreibung", "Ist das eine Variante eines Hauptartikels?")
                        fbCommand.Parameters.AddWithValue("@Quelltabelle", "ARTIKEL")
                        fbCommand.Parameters.AddWithValue("@Zieltabelle", "product")
                        ' The formula yields true for ArtikelArt 5 or 2 and false for any other
                        ' value, so ArtikelArt 3 gives false.
                        fbCommand.Parameters.AddWithValue("@Vorgabe", "if(ARTIKEL.ArtikelArt=5 or ARTIKEL.ArtikelArt=2,true,false)")
                        fbCommand.Parameters.AddWithValue("@Vorgabebez", "Ist True, wenn es ein Variantenartikel ist. False, wenn es kein Variantenartikel ist. Nutzt man keine Varianten muss das Ergebnis 0 (False) sein.")
                        fbCommand.Parameters.AddWithValue("@HTML", "False")
                        fbCommand.Parameters.AddWithValue("@HTML_Schriftart", "False")
                        fbCommand.Parameters.AddWithValue("@Pflicht", "True")
                        fbCommand.Parameters.AddWithValue("@upordown", "UP")
                        fbCommand.Parameters.AddWithValue("@feldlaenge", 255)
                        fbCommand.Parameters.AddWithValue("@gesperrt", "False")
                        fbCommand.Parameters.AddWithValue("@protokollstufe", 0)
                        fbCommand.Parameters.AddWithValue("@history", "False")
                        fbCommand.Parameters.AddWithValue("@invisible", 0)
                        If Not FBExecuteQueryWithParameter(fbCommand).Result Then
                            fbCommand.Dispose()
                        Else
                            fbCommand.Dispose()
                        End If
                    End If

                Next
            End If
        End If

        ' Manufacturers only get the two image meta fields, and only for real languages.
        If Quelltabelle = "HERSTELLER" Then
            ' Every language of the list is visited, but the test below lets only real ones write.
            For Each Sprache In sprachenliste
                If Not Sprache = "" Then
                    q = "update or insert into Feldzuweisungen (Feldname,Feldtyp,Feldbeschreibung,Quelltabelle,Zieltabelle,Vorgabe,Vorgabebez,HTML,HTML_Schriftart,Pflicht,upordown,feldlaenge,gesperrt,protokollstufe,history,invisible,sprache) "
                    q = q & " values "
                    q = q & " (@Feldname,@Feldtyp,@Feldbeschreibung,@Quelltabelle,@Zieltabelle,@Vorgabe,@Vorgabebez,@HTML,@HTML_Schriftart,@Pflicht,@upordown,@feldlaenge,@gesperrt,@protokollstufe,@history,@invisible,@sprache) "
                    q = q & " matching (Feldname,Quelltabelle,Sprache)"
                    fbCommand = New FbCommand(q, FB_Tabellen)
                    ' The names have no number suffix: each manufacturer gets one title and one
                    ' alt text per language.
                    fbCommand.Parameters.AddWithValue("@Feldname", "SC6_BILD_META_TITLE")
                    fbCommand.Parameters.AddWithValue("@Feldtyp", "STRING")
                    fbCommand.Parameters.AddWithValue("@Feldbeschreibung", "Der Meta Titel des Bildes (SEO relevant)")
                    fbCommand.Parameters.AddWithValue("@Quelltabelle", "HERSTELLER")
                    fbCommand.Parameters.AddWithValue("@Zieltabelle", "product_manufacturer_translation")
                    fbCommand.Parameters.AddWithValue("@Vorgabe", "")
                    fbCommand.Parameters.AddWithValue("@Vorgabebez", "Wenn Sie dem Bild noch einen Meta-Titel zuweisen wollen, dann füllen Sie hier die Feldzuweisung aus - eine Vorgabe gibt es hier nicht - das Feld kann aber sinnvoll nur aus einem Selektionsfeld kommen.")
                    fbCommand.Parameters.AddWithValue("@HTML", "False")
                    fbCommand.Parameters.AddWithValue("@HTML_Schriftart", "False")
                    fbCommand.Parameters.AddWithValue("@Pflicht", "False")
                    fbCommand.Parameters.AddWithValue("@upordown", "UP")
                    fbCommand.Parameters.AddWithValue("@feldlaenge", 255)
                    fbCommand.Parameters.AddWithValue("@gesperrt", "False")
                    fbCommand.Parameters.AddWithValue("@protokollstufe", 0)
                    fbCommand.Parameters.AddWithValue("@history", "False")
                    fbCommand.Parameters.AddWithValue("@invisible", 0)
                    fbCommand.Parameters.AddWithValue("@Sprache", Sprache)
                    ' The alt text is only written when the title upsert for the same language
                    ' succeeded.
                    If Not FBExecuteQueryWithParameter(fbCommand).Result Then
                        fbCommand.Dispose()
                    Else
                        fbCommand.Dispose()
                        q = "update or insert into Feldzuweisungen (Feldname,Feldtyp,Feldbeschreibung,Quelltabelle,Zieltabelle,Vorgabe,Vorgabebez,HTML,HTML_Schriftart,Pflicht,upordown,feldlaenge,gesperrt,protokollstufe,history,invisible,sprache) "
                        q = q & " values "
                        q = q & " (@Feldname,@Feldtyp,@Feldbeschreibung,@Quelltabelle,@Zieltabelle,@Vorgabe,@Vorgabebez,@HTML,@HTML_Schriftart,@Pflicht,@upordown,@feldlaenge,@gesperrt,@protokollstufe,@history,@invisible,@sprache) "
                        q = q & " matching (Feldname,Quelltabelle,Sprache)"
                        fbCommand = New FbCommand(q, FB_Tabellen)
                        fbCommand.Parameters.AddWithValue("@Feldname", "SC6_BILD_META_ALTTEXT")
                        fbCommand.Parameters.AddWithValue("@Feldtyp", "STRING")
                        fbCommand.Parameters.AddWithValue("@Feldbeschreibung", "Der alternative Meta-Text des Bildes (SEO relevant)")
                        fbCommand.Parameters.AddWithValue("@Quelltabelle", "HERSTELLER")
                        fbCommand.Parameters.AddWithValue("@Zieltabelle", "product_manufacturer_translation")
                        fbCommand.Parameters.AddWithValue("@Vorgabe", "")
                        fbCommand.Parameters.AddWithValue("@Vorgabebez", "Wenn Sie dem Bild noch einen alternativen Meta-Text zuweisen wollen, dann füllen Sie hier die Feldzuweisung aus - eine Vorgabe gibt es hier nicht - das Feld kann aber sinnvoll nur aus einem Selektionsfeld kommen.")
                        fbCommand.Parameters.AddWithValue("@HTML", "False")
                        fbCommand.Parameters.AddWithValue("@HTML_Schriftart", "False")
                        fbCommand.Parameters.AddWithValue("@Pflicht", "False")
                        fbCommand.Parameters.AddWithValue("@upordown", "UP")
                        fbCommand.Parameters.AddWithValue("@feldlaenge", 255)
                        fbCommand.Parameters.AddWithValue("@gesperrt", "False")
                        fbCommand.Parameters.AddWithValue("@protokollstufe", 0)
                        fbCommand.Parameters.AddWithValue("@history", "False")
                        fbCommand.Parameters.AddWithValue("@invisible", 0)
                        fbCommand.Parameters.AddWithValue("@Sprache", Sprache)
                        If Not FBExecuteQueryWithParameter(fbCommand).Result Then
                            fbCommand.Dispose()
                        Else
                            fbCommand.Dispose()
                        End If

                    End If
                End If

            Next
            ' For manufacturers the meta fields live under product_manufacturer_translation. Rows
            ' with these names under product_manufacturer are deleted, regardless of source table
            ' and language.
            q = "Delete From Feldzuweisungen where Feldzuweisungen.Feldname='" & "SC6_BILD_META_ALTTEXT" & "' and Zieltabelle='product_manufacturer';"
            ' Deletes every SC6_BILD_META_ALTTEXT row under product_manufacturer, in any language
            ' and source table. The title delete follows.
            FBExecuteSQLNonQuery(q, Nothing, "")
            q = "Delete From Feldzuweisungen where Feldzuweisungen.Feldname='" & "SC6_BILD_META_TITLE" & "' and Zieltabelle='product_manufacturer';"
            FBExecuteSQLNonQuery(q, Nothing, "")


        End If
        ' Categories get the same two meta fields as manufacturers, under category_translation and
        ' only for real languages.
        If Quelltabelle = "ARTIKELKATEGORIEN" Then
            For Each Sprache In sprachenliste
                If Not Sprache = "" Then
                    q = "update or insert into Feldzuweisungen (Feldname,Feldtyp,Feldbeschreibung,Quelltabelle,Zieltabelle,Vorgabe,Vorgabebez,HTML,HTML_Schriftart,Pflicht,upordown,feldlaenge,gesperrt,protokollstufe,history,invisible,sprache) "
                    q = q & " values "
                    q = q & " (@Feldname,@Feldtyp,@Feldbeschreibung,@Quelltabelle,@Zieltabelle,@Vorgabe,@Vorgabebez,@HTML,@HTML_Schriftart,@Pflicht,@upordown,@feldlaenge,@gesperrt,@protokollstufe,@history,@invisible,@sprache) "
                    q = q & " matching (Feldname,Quelltabelle,Sprache)"
                    fbCommand = New FbCommand(q, FB_Tabellen)
                    ' Same title field as for manufacturers, filed under category_translation.
                    fbCommand.Parameters.AddWithValue("@Feldname", "SC6_BILD_META_TITLE")
                    fbCommand.Parameters.AddWithValue("@Feldtyp", "STRING")
                    fbCommand.Parameters.AddWithValue("@Feldbeschreibung", "Der Meta Titel des Bildes (SEO relevant)")
                    fbCommand.Parameters.AddWithValue("@Quelltabelle", "ARTIKELKATEGORIEN")
                    fbCommand.Parameters.AddWithValue("@Zieltabelle", "category_translation")
                    fbCommand.Parameters.AddWithValue("@Vorgabe", "")
                    fbCommand.Parameters.AddWithValue("@Vorgabebez", "Wenn Sie dem Bild noch einen Meta-Titel zuweisen wollen, dann füllen Sie hier die Feldzuweisung aus - eine Vorgabe gibt es hier nicht - das Feld kann aber sinnvoll nur aus einem Selektionsfeld kommen.")
                    fbCommand.Parameters.AddWithValue("@HTML", "False")
                    fbCommand.Parameters.AddWithValue("@HTML_Schriftart", "False")
                    fbCommand.Parameters.AddWithValue("@Pflicht", "False")
                    fbCommand.Parameters.AddWithValue("@upordown", "UP")
                    fbCommand.Parameters.AddWithValue("@feldlaenge", 255)
                    fbCommand.Parameters.AddWithValue("@gesperrt", "False")
                    fbCommand.Parameters.AddWithValue("@protokollstufe", 0)
                    fbCommand.Parameters.AddWithValue("@history", "False")
                    fbCommand.Parameters.AddWithValue("@invisible", 0)
                    fbCommand.Parameters.AddWithValue("@Sprache", Sprache)
                    If Not FBExecuteQueryWithParameter(fbCommand).Result Then
                        fbCommand.Dispose()
                    Else
                        fbCommand.Dispose()
                        q = "update or insert into Feldzuweisungen (Feldname,Feldtyp,Feldbeschreibung,Quelltabelle,Zieltabelle,Vorgabe,Vorgabebez,HTML,HTML_Schriftart,Pflicht,upordown,feldlaenge,gesperrt,protokollstufe,history,invisible,sprache) "
                        q = q & " values "
                        q = q & " (@Feldname,@Feldtyp,@Feldbeschreibung,@Quelltabelle,@Zieltabelle,@Vorgabe,@Vorgabebez,@HTML,@HTML_Schriftart,@Pflicht,@upordown,@feldlaenge,@gesperrt,@protokollstufe,@history,@invisible,@sprache) "
                        q = q & " matching (Feldname,Quelltabelle,Sprache)"
                        fbCommand = New FbCommand(q, FB_Tabellen)
                        fbCommand.Parameters.AddWithValue("@Feldname", "SC6_BILD_META_ALTTEXT")
                        fbCommand.Parameters.AddWithValue("@Feldtyp", "STRING")
                        fbCommand.Parameters.AddWithValue("@Feldbeschreibung", "Der alternative Meta-Text des Bildes (SEO relevant)")
                        fbCommand.Parameters.AddWithValue("@Quelltabelle", "ARTIKELKATEGORIEN")
                        fbCommand.Parameters.AddWithValue("@Zieltabelle", "category_translation")
                        fbCommand.Parameters.AddWithValue("@Vorgabe", "")
                        fbCommand.Parameters.AddWithValue("@Vorgabebez", "Wenn Sie dem Bild noch einen alternativen Meta-Text zuweisen wollen, dann füllen Sie hier die Feldzuweisung aus - eine Vorgabe gibt es hier nicht - das Feld kann aber sinnvoll nur aus einem Selektionsfeld kommen.")
                        fbCommand.Parameters.AddWithValue("@HTML", "False")
                        fbCommand.Parameters.AddWithValue("@HTML_Schriftart", "False")
                        fbCommand.Parameters.AddWithValue("@Pflicht", "False")
                        fbCommand.Parameters.AddWithValue("@upordown", "UP")
                        fbCommand.Parameters.AddWithValue("@feldlaenge", 255)
                        fbCommand.Parameters.AddWithValue("@gesperrt", "False")
                        fbCommand.Parameters.AddWithValue("@protokollstufe", 0)
                        fbCommand.Parameters.AddWithValue("@history", "False")
                        fbCommand.Parameters.AddWithValue("@invisible", 0)
                        fbCommand.Parameters.AddWithValue("@Sprache", Sprache)
                        If Not FBExecuteQueryWithParameter(fbCommand).Result Then
                            fbCommand.Dispose()
                        Else
                            fbCommand.Dispose()
                        End If

                    End If
                End If

            Next
            ' For categories, rows under category are deleted; the ones under category_translation
            ' stay.
            q = "Delete From Feldzuweisungen where Feldzuweisungen.Feldname='" & "SC6_BILD_META_ALTTEXT" & "' and Zieltabelle='category';"
            ' Deletes every category-level alt-text row. The title delete follows.
            FBExecuteSQLNonQuery(q, Nothing, "")
            q = "Delete From Feldzuweisungen where Feldzuweisungen.Feldname='" & "SC6_BILD_META_TITLE" & "' and Zieltabelle='category';"
            FBExecuteSQLNonQuery(q, Nothing, "")

        End If
        ' No entry was added before this point, so the chain below starts with an empty table.
        myHashtable.Clear()
        ' The variable is used without New and its fields are set directly, so it is a value type.
        ' Each Hashtable.Add stores a boxed copy, so refilling the same variable for the next key
        ' leaves earlier entries unchanged.
        Dim myFeldzuweisungsStrukt As Feldzuweisung_Vorgabe_Struktur

        ' Only the first matching branch of this chain runs, so a list holding both product and
        ' product_translation gets only the product texts. These are plain Updates: a key with no
        ' matching row changes nothing. The WHERE ignores Quelltabelle and Sprache, so all
        ' languages of a field get the same texts. Feldbeschreibung, Vorgabe and Vorgabebez are
        ' overwritten on every run; Feldzuweisung is not touched.
        If Zieltabellen.Contains("category") Then
            ' The default for product_assignment_type is the quoted literal 'product', so the
            ' formula yields the text product rather than a field value.
            q = "Update Feldzuweisungen set Feldbeschreibung=@Feldbeschreibung,Vorgabe=@Vorgabe,Vorgabebez=@Vorgabebez where Feldzuweisungen.Feldname=@Feldname and Feldzuweisungen.Zieltabelle='category';"
            ' Feldbeschreibung goes to the column of the same name. Vorgabebezeichnung goes to
            ' Vorgabebez.
            myFeldzuweisungsStrukt.Feldbeschreibung = "ProduktzuweisungTyp"
            myFeldzuweisungsStrukt.Vorgabebezeichnung = "manuelle Auswahl oder dynamische Produktgruppe (product oder product_stream)"
            myFeldzuweisungsStrukt.Vorgabe = "'product'"
            ' The key becomes @Feldname in the Update, so it must equal the stored Feldname
            ' exactly.
            myHashtable.Add("product_assignment_type", myFeldzuweisungsStrukt)

            myFeldzuweisungsStrukt.Feldbeschreibung = "dynamische Produktgruppe"
            myFeldzuweisungsStrukt.Vorgabebezeichnung = "ID der dynamischen Produktgruppe - kann aktuell nicht gesetzt werden"
            ' An empty Vorgabe clears any default the row held before.
            myFeldzuweisungsStrukt.Vorgabe = ""
            myHashtable.Add("product_stream_id", myFeldzuweisungsStrukt)
        ElseIf Zieltabellen.Contains("category_translation") Then
            q = "Update Feldzuweisungen set Feldbeschreibung=@Feldbeschreibung,Vorgabe=@Vorgabe,Vorgabebez=@Vorgabebez where Feldzuweisungen.Feldname=@Feldname and Feldzuweisungen.Zieltabelle='category_translation';"
            myFeldzuweisungsStrukt.Feldbeschreibung = "Beschreibung"
            myFeldzuweisungsStrukt.Vorgabebezeichnung = "die Beschreibung der Kategorie in der gewählten Sprache"
            myFeldzuweisungsStrukt.Vorgabe = ""
            myHashtable.Add("description", myFeldzuweisungsStrukt)

            myFeldzuweisungsStrukt.Feldbeschreibung = "Meta-Keywords"
            myFeldzuweisungsStrukt.Vorgabebezeichnung = "die Meta-Keywords dieser Kategorie in der gewählten Sprache"
            myFeldzuweisungsStrukt.Vorgabe = ""
            myHashtable.Add("keywords", myFeldzuweisungsStrukt)

            myFeldzuweisungsStrukt.Feldbeschreibung = "Meta-Beschreibung"
            myFeldzuweisungsStrukt.Vorgabebezeichnung = "die Meta-Beschreibung der Kategorie in der gewählten Sprache"
            myFeldzuweisungsStrukt.Vorgabe = ""
            myHashtable.Add("meta_description", myFeldzuweisungsStrukt)

            myFeldzuweisungsStrukt.Feldbeschreibung = "Meta-Titel"
            myFeldzuweisungsStrukt.Vorgabebezeichnung = "der Meta-Titel der Kategorie in der gewählten Sprache"
            myFeldzuweisungsStrukt.Vorgabe = ""
            myHashtable.Add("meta_title", myFeldzuweisungsStrukt)

            myFeldzuweisungsStrukt.Feldbeschreibung = "Kurzbezeichnung"
            myFeldzuweisungsStrukt.Vorgabebezeichnung = "Kurzbezeichnung der Kategorie - erscheint dann so im Shop als Kategorieauswahl - in der jeweiligen Sprache"
            ' The default formula reads ARTIKELKATEGORIEN.Bez for the category's short name.
            myFeldzuweisungsStrukt.Vorgabe = "ARTIKELKATEGORIEN.Bez"
            myHashtable.Add("name", myFeldzuweisungsStrukt)

            ' The text ?? is written as it stands into both description columns.
            myFeldzuweisungsStrukt.Feldbeschreibung = "??"
            myFeldzuweisungsStrukt.Vorgabebezeichnung = "??"
            myFeldzuweisungsStrukt.Vorgabe = ""
            myHashtable.Add("slot_config", myFeldzuweisungsStrukt)

            myFeldzuweisungsStrukt.Feldbeschreibung = "erstellt am"
            myFeldzuweisungsStrukt.Vorgabebezeichnung = "erstellt am - dieses Feld sollte auf 'nicht aktualisieren' stehen?"
            ' created_at and updated_at take their defaults from the category's own date fields.
            myFeldzuweisungsStrukt.Vorgabe = "ARTIKELKATEGORIEN.ErstDat"
            myHashtable.Add("created_at", myFeldzuweisungsStrukt)

            myFeldzuweisungsStrukt.Feldbeschreibung = "aktualisiert am"
            myFeldzuweisungsStrukt.Vorgabebezeichnung = "wann wurde der Datensatz zuletzt aktualisiert?"
            myFeldzuweisungsStrukt.Vorgabe = "ARTIKELKATEGORIEN.LtzAend"
            myHashtable.Add("updated_at", myFeldzuweisungsStrukt)

            myFeldzuweisungsStrukt.Feldbeschreibung = "??"
            myFeldzuweisungsStrukt.Vorgabebezeichnung = "??"
            myFeldzuweisungsStrukt.Vorgabe = ""
            myHashtable.Add("external_link", myFeldzuweisungsStrukt)

        ElseIf Zieltabellen.Contains("product_manufacturer_translation") Then
            q = "Update Feldzuweisungen set Feldbeschreibung=@Feldbeschreibung,Vorgabe=@Vorgabe,Vorgabebez=@Vorgabebez where Feldzuweisungen.Feldname=@Feldname and Feldzuweisungen.Zieltabelle='product_manufacturer_translation';"
            myFeldzuweisungsStrukt.Feldbeschreibung = "Beschreibung"
            myFeldzuweisungsStrukt.Vorgabebezeichnung = "die Beschreibung des Herstellers in der gewählten Sprache"
            myFeldzuweisungsStrukt.Vorgabe = ""
            myHashtable.Add("description", myFeldzuweisungsStrukt)
            myFeldzuweisungsStrukt.Feldbeschreibung = "Kurzbezeichnung"
            myFeldzuweisungsStrukt.Vorgabebezeichnung = "Kurzbezeichnung des Herstellers - erscheint dann so im Shop als Herstellerauswahl - in der jeweiligen Sprache"
            ' Manufacturer defaults read from ADRESSEN fields: the name from SuchBeg, the dates
            ' from ErstDat and LtzAend.
            myFeldzuweisungsStrukt.Vorgabe = "ADRESSEN.SuchBeg"
            myHashtable.Add("name", myFeldzuweisungsStrukt)
            myFeldzuweisungsStrukt.Feldbeschreibung = "erstellt am"
            myFeldzuweisungsStrukt.Vorgabebezeichnung = "erstellt am - dieses Feld sollte auf 'nicht aktualisieren' stehen?"
            myFeldzuweisungsStrukt.Vorgabe = "ADRESSEN.ErstDat"
            myHashtable.Add("created_at", myFeldzuweisungsStrukt)
            myFeldzuweisungsStrukt.Feldbeschreibung = "aktualisiert am"
            myFeldzuweisungsStrukt.Vorgabebezeichnung = "wann wurde der Datensatz zuletzt aktualisiert?"
            myFeldzuweisungsStrukt.Vorgabe = "ADRESSEN.LtzAend"
            myHashtable.Add("updated_at", myFeldzuweisungsStrukt)

        ElseIf Zieltabellen.Contains("product") Then
            q = "Update Feldzuweisungen set Feldbeschreibung=@Feldbeschreibung,Vorgabe=@Vorgabe,Vorgabebez=@Vorgabebez where Feldzuweisungen.Feldname=@Feldname and Feldzuweisungen.Zieltabelle='product';"
            ' Image 1 is built outside the loops because its source field is ARTIKEL.Bild, which
            ' has no number.
            myFeldzuweisungsStrukt.Feldbeschreibung = "Artikelbild 1"
            ' vbNewLine joins the four sentences into one multi-line text for Vorgabebez.
            myFeldzuweisungsStrukt.Vorgabebezeichnung = "Eine zusammengesetzte Feldzuweisung. Als erstes kommt das Bild, welches bei dem Artikel hinterlegt ist." & vbNewLine &
                "Dann kommt die Kurzbezeichnung." & vbNewLine &
                "Das zusammen ergibt den Dateinamen, mit dem das Bild im Shop Ordner gespeichert wird." & vbNewLine &
                "Wenn Sie kein Bild darstellen wollen, dann muss die Feldzuweisung hier das Wort 'KEIN' als Ergebnis liefern."
            ' Vorgabe is a formula of the merchandise system, and Chr(34) supplies its double
            ' quotes. For image 1 it reads ARTIKEL.Bild + ARTIKEL.ARTNR + " - " + ARTIKEL.KuBez1 +
            ' "-1". Images 2 to 12 use ARTIKEL.Bild2 and so on, with the suffixes "-2" to "-12".
            myFeldzuweisungsStrukt.Vorgabe = "ARTIKEL.Bild + ARTIKEL.ARTNR + " & Chr(34) & " - " & Chr(34) & " + ARTIKEL.KuBez1 + " & Chr(34) & "-1" & Chr(34) & ""
            ' An Update only acts on rows that exist. A SC6_BILD01 row under product must already
            ' be present for this key to change anything.
            myHashtable.Add("SC6_BILD01", myFeldzuweisungsStrukt)
            ' Keys keep two digits: 2 to 9 get a leading zero (SC6_BILD02), and 10 to 12 need none
            ' (SC6_BILD10). All twelve keys therefore run SC6_BILD01 to SC6_BILD12.
            For i As Integer = 2 To 9
                myFeldzuweisungsStrukt.Feldbeschreibung = "Artikelbild " & i.ToString
                myFeldzuweisungsStrukt.Vorgabebezeichnung = "Eine zusammengesetzte Feldzuweisung. Als erstes kommt das Bild, welches bei dem Artikel hinterlegt ist." & vbNewLine &
                "Dann kommt die Kurzbezeichnung." & vbNewLine &
                "Das zusammen ergibt den Dateinamen, mit dem das Bild im Shop Ordner gespeichert wird." & vbNewLine &
                "Wenn Sie kein Bild darstellen wollen, dann muss die Feldzuweisung hier das Wort 'KEIN' als Ergebnis liefern."
                ' i = 3 gives ARTIKEL.Bild3 + ARTIKEL.ARTNR + " - " + ARTIKEL.KuBez1 + "-3".
                myFeldzuweisungsStrukt.Vorgabe = "ARTIKEL.Bild" & i.ToString & " + ARTIKEL.ARTNR + " & Chr(34) & " - " & Chr(34) & " + ARTIKEL.KuBez1 + " & Chr(34) & "-" & i.ToString & Chr(34) & ""
                ' i = 3 gives the key SC6_BILD03.
                myHashtable.Add("SC6_BILD0" & i.ToString, myFeldzuweisungsStrukt)
            Next
            For i As Integer = 10 To 12
                myFeldzuweisungsStrukt.Feldbeschreibung = "Artikelbild " & i.ToString
                myFeldzuweisungsStrukt.Vorgabebezeichnung = "Eine zusammengesetzte Feldzuweisung. Als erstes kommt das Bild, welches bei dem Artikel hinterlegt ist." & vbNewLine &
                "Dann kommt die Kurzbezeichnung." & vbNewLine &
                "Das zusammen ergibt den Dateinamen, mit dem das Bild im Shop Ordner gespeichert wird." & vbNewLine &
                "Wenn Sie kein Bild darstellen wollen, dann muss die Feldzuweisung hier das Wort 'KEIN' als Ergebnis liefern."
                myFeldzuweisungsStrukt.Vorgabe = "ARTIKEL.Bild" & i.ToString & " + ARTIKEL.ARTNR + " & Chr(34) & " - " & Chr(34) & " + ARTIKEL.KuBez1 + " & Chr(34) & "-" & i.ToString & Chr(34) & ""
                ' i = 10 gives SC6_BILD10, with no extra zero.
                myHashtable.Add("SC6_BILD" & i.ToString, myFeldzuweisungsStrukt)
            Next


            myFeldzuweisungsStrukt.Feldbeschreibung = "Wesentliches Merkmal"
            myFeldzuweisungsStrukt.Vorgabebezeichnung = "Klicken Sie auf den roten Button, dann werden alle möglichen wesentlichen Merkmale eingeblendet."
            myFeldzuweisungsStrukt.Vorgabe = ""
            myHashtable.Add("featureSet", myFeldzuweisungsStrukt)

            myFeldzuweisungsStrukt.Feldbeschreibung = "Verkaufseinheit"
            myFeldzuweisungsStrukt.Vorgabebezeichnung = "Beispiel: in der Flasche sind 0,75 Liter, dann wird hier das Feld für die 0,75 abgefragt. Ein Zahlenfeld wird erwartet! Hinweis: Seit Mai darf nur noch 1 KG und 1 Liter als Grundeinheit angegeben werden - Rechnen Sie möglicherweise Ihre Werte auf volle Liter/KG um!"
            myFeldzuweisungsStrukt.Vorgabe = "ARTIKEL.InhaltMge"
            myHashtable.Add("purchase_unit", myFeldzuweisungsStrukt)

            myFeldzuweisungsStrukt.Feldbeschreibung = "Grundeinheit"
            myFeldzuweisungsStrukt.Vorgabebezeichnung = "Beispiel: in der Flasche sind 0,75 Liter Die Grundeinheit sind 1 Liter - hier wird das Feld mit dem Inhalt 1 abgefragt. Da seit Mai 2022 alles nur auf 1KG oder 1 Liter angegeben werden muss kann die Zahl 1 als Vorgabe verwendet werden."
            ' The default is the number 1, which matches the single base unit named in the
            ' description.
            myFeldzuweisungsStrukt.Vorgabe = "1"
            myHashtable.Add("reference_unit", myFeldzuweisungsStrukt)

            myFeldzuweisungsStrukt.Feldbeschreibung = "Garantiemonate"
            myFeldzuweisungsStrukt.Vorgabebezeichnung = "Dauer der herstellerseitigen Garantie in Monaten (nur fixe Werte möglich: 30,36 usw)"
            myFeldzuweisungsStrukt.Vorgabe = "nullsafe(ARTIKEL.SELxx)"
            myHashtable.Add("guarantee_months", myFeldzuweisungsStrukt)
            myFeldzuweisungsStrukt.Feldbeschreibung = "Garantielabel"
            myFeldzuweisungsStrukt.Vorgabebezeichnung = "Garantielabel in der Storefront anzeigen"
            ' The formula returns true only when nullsafe of the field is true.
            myFeldzuweisungsStrukt.Vorgabe = "if(nullsafe(ARTIKEL.SELxx)=true,true,false)"
            myHashtable.Add("guarantee_confirmed", myFeldzuweisungsStrukt)

            'für die Tabelle "product_translation"
        ElseIf Zieltabellen.Contains("product_translation") Then
            q = "Update Feldzuweisungen set Feldbeschreibung=@Feldbeschreibung,Vorgabe=@Vorgabe,Vorgabebez=@Vorgabebez where Feldzuweisungen.Feldname=@Feldname and Feldzuweisungen.Zieltabelle='product_translation';"
            myFeldzuweisungsStrukt.Feldbeschreibung = "Beschreibung"
            myFeldzuweisungsStrukt.Vorgabebezeichnung = "die Beschreibung des Artikels in der gewählten Sprache - auch als HTML übertragbar"
            ' The default reads ARTIKEL.Bez1_RTF, and the description says the text may also be
            ' sent as HTML.
            myFeldzuweisungsStrukt.Vorgabe = "ARTIKEL.Bez1_RTF"
            myHashtable.Add("description", myFeldzuweisungsStrukt)
            myFeldzuweisungsStrukt.Feldbeschreibung = "erstellt am"
            myFeldzuweisungsStrukt.Vorgabebezeichnung = "erstellt am - dieses Feld sollte auf 'nicht aktualisieren' stehen?"
            myFeldzuweisungsStrukt.Vorgabe = "Artikel.ErstDat"
            myHashtable.Add("created_at", myFeldzuweisungsStrukt)
            myFeldzuweisungsStrukt.Feldbeschreibung = "aktualisiert am"
            myFeldzuweisungsStrukt.Vorgabebezeichnung = "wann wurde der Datensatz zuletzt aktualisiert?"
            myFeldzuweisungsStrukt.Vorgabe = "Artikel.LtzAend"
            myHashtable.Add("updated_at", myFeldzuweisungsStrukt)

            myFeldzuweisungsStrukt.Feldbeschreibung = "Meta-Keywords"
            myFeldzuweisungsStrukt.Vorgabebezeichnung = "die Meta-Keywords dieses Artikels in der gewählten Sprache"
            myFeldzuweisungsStrukt.Vorgabe = ""
            myHashtable.Add("keywords", myFeldzuweisungsStrukt)

            myFeldzuweisungsStrukt.Feldbeschreibung = "Meta-Beschreibung"
            myFeldzuweisungsStrukt.Vorgabebezeichnung = "die Meta-Beschreibung dieses Artikels in der gewählten Sprache"
            myFeldzuweisungsStrukt.Vorgabe = ""
            myHashtable.Add("meta_description", myFeldzuweisungsStrukt)

            myFeldzuweisungsStrukt.Feldbeschreibung = "Meta-Titel"
            myFeldzuweisungsStrukt.Vorgabebezeichnung = "der Meta-Titel dieses Artikels in der gewählten Sprache"
            myFeldzuweisungsStrukt.Vorgabe = ""
            myHashtable.Add("meta_title", myFeldzuweisungsStrukt)

            myFeldzuweisungsStrukt.Feldbeschreibung = "Kurzbezeichnung"
            myFeldzuweisungsStrukt.Vorgabebezeichnung = "Kurzbezeichnung des Artikels - in der jeweiligen Sprache"
            myFeldzuweisungsStrukt.Vorgabe = "Artikel.KuBez1"
            myHashtable.Add("name", myFeldzuweisungsStrukt)

            myFeldzuweisungsStrukt.Feldbeschreibung = "Verpackungseinheit"
            myFeldzuweisungsStrukt.Vorgabebezeichnung = "Verpackungseinheit des Artikels - in der jeweiligen Sprache"
            myFeldzuweisungsStrukt.Vorgabe = ""
            myHashtable.Add("pack_unit", myFeldzuweisungsStrukt)

            myFeldzuweisungsStrukt.Feldbeschreibung = "Verpackungseinheit Mehrzahl"
            myFeldzuweisungsStrukt.Vorgabebezeichnung = "Mehrzahl der Verpackungseinheit des Artikels - in der jeweiligen Sprache"
            myFeldzuweisungsStrukt.Vorgabe = ""
            myHashtable.Add("pack_unit_plural", myFeldzuweisungsStrukt)

            myFeldzuweisungsStrukt.Feldbeschreibung = "Maßeinheit"
            myFeldzuweisungsStrukt.Vorgabebezeichnung = "Maßeinheit - in der jeweiligen Sprache"
            myFeldzuweisungsStrukt.Vorgabe = ""
            ' unit and unit_id receive identical texts.
            myHashtable.Add("unit", myFeldzuweisungsStrukt)
            myFeldzuweisungsStrukt.Feldbeschreibung = "Maßeinheit"
            myFeldzuweisungsStrukt.Vorgabebezeichnung = "Maßeinheit - in der jeweiligen Sprache"
            myFeldzuweisungsStrukt.Vorgabe = ""
            myHashtable.Add("unit_id", myFeldzuweisungsStrukt)

            myFeldzuweisungsStrukt.Feldbeschreibung = "Such Schlagwörter"
            myFeldzuweisungsStrukt.Vorgabebezeichnung = "Schlagwörter sind mit Komma getrennt im büro+ zu hinterlegen."
            ' When ARTIKEL.Selx is empty after atrim$, the formula returns a single space.
            ' Otherwise it returns the field's value.
            myFeldzuweisungsStrukt.Vorgabe = "if(atrim$(ARTIKEL.Selx)='',' ',ARTIKEL.SELx)"
            myHashtable.Add("custom_search_keywords", myFeldzuweisungsStrukt)
        End If
        ' Hashtable order is not defined, which does not matter because each entry is its own
        ' Update. q must still hold the Update of the branch above at this point. When no branch
        ' matched, the table is empty and nothing runs.
        For Each feldEintrag As DictionaryEntry In myHashtable
            ' A fresh command per entry. Each uses the same Update text in q with different
            ' parameter values.
            fbCommand = New FbCommand(q, FB_Tabellen)
            fbCommand.Parameters.AddWithValue("@Feldname", feldEintrag.Key.ToString)
            ' CType unboxes the stored structure so its fields can be read.
            fbCommand.Parameters.AddWithValue("@Feldbeschreibung", CType(feldEintrag.Value, MdlSCSWFlex6.Feldzuweisung_Vorgabe_Struktur).Feldbeschreibung)
            fbCommand.Parameters.AddWithValue("@Vorgabe", CType(feldEintrag.Value, MdlSCSWFlex6.Feldzuweisung_Vorgabe_Struktur).Vorgabe)
            fbCommand.Parameters.AddWithValue("@Vorgabebez", CType(feldEintrag.Value, MdlSCSWFlex6.Feldzuweisung_Vorgabe_Struktur).Vorgabebezeichnung)
            ' A failed Update is passed over, and the loop goes on with the next entry.
            If Not FBExecuteQueryWithParameter(fbCommand).Result Then
                fbCommand.Dispose()
            End If
            fbCommand.Dispose()
        Next
        ''' <summary>
        ''' zusätzlich werden die Pflichtfelder befüllt
        ''' </summary>
        If Zieltabellen.Contains("product_translation") Then
            ' Forces Pflicht 'True' and Inaktiv 'False' for the name mapping on every run,
            ' whatever the user set. The WHERE has no Sprache condition, so all language rows
            ' change.
            q = "Update Feldzuweisungen set Pflicht='True',Inaktiv='False' where Feldzuweisungen.Feldname='name' and Feldzuweisungen.Zieltabelle='product_translation';"
            FBExecuteSQLNonQuery(q, Nothing, "")
        End If
        If Zieltabellen.Contains("product_manufacturer_translation") Then
            q = "Update Feldzuweisungen set Pflicht='True',Inaktiv='False' where Feldzuweisungen.Feldname='name' and Feldzuweisungen.Zieltabelle='product_manufacturer_translation';"
            FBExecuteSQLNonQuery(q, Nothing, "")
        End If
        If Zieltabellen.Contains("category_translation") Then
            q = "Update Feldzuweisungen set Pflicht='True',Inaktiv='False' where Feldzuweisungen.Feldname='name' and Feldzuweisungen.Zieltabelle='category_translation';"
            FBExecuteSQLNonQuery(q, Nothing, "")
        End If
        If Zieltabellen.Contains("category") Then
            ' For categories and manufacturers, the required field is updated_at.
            q = "Update Feldzuweisungen set Pflicht='True',Inaktiv='False' where Feldzuweisungen.Feldname='updated_at' and Feldzuweisungen.Zieltabelle='category';"
            FBExecuteSQLNonQuery(q, Nothing, "")
        End If
        If Zieltabellen.Contains("product_manufacturer") Then
            q = "Update Feldzuweisungen set Pflicht='True',Inaktiv='False' where Feldzuweisungen.Feldname='updated_at' and Feldzuweisungen.Zieltabelle='product_manufacturer';"
            FBExecuteSQLNonQuery(q, Nothing, "")
        End If
        If Zieltabellen.Contains("product") Then
            ' stock, tax_id and name become required for product. If no such row exists, the
            ' Update changes nothing.
            q = "Update Feldzuweisungen set Pflicht='True',Inaktiv='False' where Feldzuweisungen.Feldname='stock' and Feldzuweisungen.Zieltabelle='product';"
            FBExecuteSQLNonQuery(q, Nothing, "")
            q = "Update Feldzuweisungen set Pflicht='True',Inaktiv='False' where Feldzuweisungen.Feldname='tax_id' and Feldzuweisungen.Zieltabelle='product';"
            FBExecuteSQLNonQuery(q, Nothing, "")
            q = "Update Feldzuweisungen set Pflicht='True',Inaktiv='False' where Feldzuweisungen.Feldname='name' and Feldzuweisungen.Zieltabelle='product';"
            FBExecuteSQLNonQuery(q, Nothing, "")

            ' SC6_PREISBRUTTO and SC6_PREISNETTO are not created in this function. These Updates
            ' only take effect once those rows exist.
            q = "Update Feldzuweisungen set Pflicht='True',Inaktiv='False' where Feldzuweisungen.Feldname='SC6_PREISBRUTTO' and Feldzuweisungen.Zieltabelle='product';"
            FBExecuteSQLNonQuery(q, Nothing, "")

            q = "Update Feldzuweisungen set Pflicht='True',Inaktiv='False' where Feldzuweisungen.Feldname='SC6_PREISNETTO' and Feldzuweisungen.Zieltabelle='product';"
            FBExecuteSQLNonQuery(q, Nothing, "")
            ' Only Feldbeschreibung changes for these product columns; Vorgabe, the assignment and
            ' the flags stay untouched.
            q = "Update Feldzuweisungen set Feldbeschreibung='Verfügbarer Bestand' where Feldzuweisungen.Feldname='available_stock' and Feldzuweisungen.Zieltabelle='product';"
            FBExecuteSQLNonQuery(q, Nothing, "")
            ' These description texts are replaced on every run, so edits a user makes to them do
            ' not last past the next run.
            q = "Update Feldzuweisungen set Feldbeschreibung='Wann wurde der Datensatz erstellt (wird automatisch vom System eingetragen)' where Feldzuweisungen.Feldname='created_at' and Feldzuweisungen.Zieltabelle='product';"
            FBExecuteSQLNonQuery(q, Nothing, "")
            q = "Update Feldzuweisungen set Feldbeschreibung='Freitextfelder-Set (nicht vergeben)' where Feldzuweisungen.Feldname='customFieldSets' and Feldzuweisungen.Zieltabelle='product';"
            FBExecuteSQLNonQuery(q, Nothing, "")
            q = "Update Feldzuweisungen set Feldbeschreibung='Lieferzeit mit ID verschlüsselt' where Feldzuweisungen.Feldname='delivery_time_id' and Feldzuweisungen.Zieltabelle='product';"
            FBExecuteSQLNonQuery(q, Nothing, "")
            q = "Update Feldzuweisungen set Feldbeschreibung='Barcode' where Feldzuweisungen.Feldname='ean' and Feldzuweisungen.Zieltabelle='product';"
            FBExecuteSQLNonQuery(q, Nothing, "")
            q = "Update Feldzuweisungen set Feldbeschreibung='Höhe' where Feldzuweisungen.Feldname='height' and Feldzuweisungen.Zieltabelle='product';"
            FBExecuteSQLNonQuery(q, Nothing, "")
            q = "Update Feldzuweisungen set Feldbeschreibung='Abverkauf' where Feldzuweisungen.Feldname='is_closeout' and Feldzuweisungen.Zieltabelle='product';"
            FBExecuteSQLNonQuery(q, Nothing, "")
            q = "Update Feldzuweisungen set Feldbeschreibung='Länge' where Feldzuweisungen.Feldname='length' and Feldzuweisungen.Zieltabelle='product';"
            FBExecuteSQLNonQuery(q, Nothing, "")
            q = "Update Feldzuweisungen set Feldbeschreibung='Artikel-Herstellernummer' where Feldzuweisungen.Feldname='manufacturer_number' and Feldzuweisungen.Zieltabelle='product';"
            FBExecuteSQLNonQuery(q, Nothing, "")
            q = "Update Feldzuweisungen set Feldbeschreibung='als Topseller markieren?' where Feldzuweisungen.Feldname='mark_as_topseller' and Feldzuweisungen.Zieltabelle='product';"
            FBExecuteSQLNonQuery(q, Nothing, "")
            q = "Update Feldzuweisungen set Feldbeschreibung='Maximalabnahme' where Feldzuweisungen.Feldname='max_purchase' and Feldzuweisungen.Zieltabelle='product';"
            FBExecuteSQLNonQuery(q, Nothing, "")
            q = "Update Feldzuweisungen set Feldbeschreibung='Mindestabnahme' where Feldzuweisungen.Feldname='min_purchase' and Feldzuweisungen.Zieltabelle='product';"
            FBExecuteSQLNonQuery(q, Nothing, "")
            q = "Update Feldzuweisungen set Feldbeschreibung='Hersteller-ID (hier wird die Adressnummer des Herstellers erwartet)' where Feldzuweisungen.Feldname='product_manufacturer_id' and Feldzuweisungen.Zieltabelle='product';"
            FBExecuteSQLNonQuery(q, Nothing, "")
            q = "Update Feldzuweisungen set Feldbeschreibung='Einkaufspreis' where Feldzuweisungen.Feldname='purchase_price' and Feldzuweisungen.Zieltabelle='product';"
            FBExecuteSQLNonQuery(q, Nothing, "")
            q = "Update Feldzuweisungen set Feldbeschreibung='Staffelung' where Feldzuweisungen.Feldname='purchase_steps' and Feldzuweisungen.Zieltabelle='product';"
            FBExecuteSQLNonQuery(q, Nothing, "")
            q = "Update Feldzuweisungen set Feldbeschreibung='Verkaufseinheit' where Feldzuweisungen.Feldname='purchase_unit' and Feldzuweisungen.Zieltabelle='product';"
            FBExecuteSQLNonQuery(q, Nothing, "")
            q = "Update Feldzuweisungen set Feldbeschreibung='(berechnete Durchschnittsbewertung, nicht füllen!)' where Feldzuweisungen.Feldname='rating_average' and Feldzuweisungen.Zieltabelle='product';"
            FBExecuteSQLNonQuery(q, Nothing, "")
            q = "Update Feldzuweisungen set Feldbeschreibung='Grundeinheit' where Feldzuweisungen.Feldname='reference_unit' and Feldzuweisungen.Zieltabelle='product';"
            FBExecuteSQLNonQuery(q, Nothing, "")
            q = "Update Feldzuweisungen set Feldbeschreibung='Erscheinungsdatum' where Feldzuweisungen.Feldname='release_date' and Feldzuweisungen.Zieltabelle='product';"
            FBExecuteSQLNonQuery(q, Nothing, "")
            q = "Update Feldzuweisungen set Feldbeschreibung='Wiederauffüllzeit in Tagen' where Feldzuweisungen.Feldname='restock_time' and Feldzuweisungen.Zieltabelle='product';"
            FBExecuteSQLNonQuery(q, Nothing, "")


            q = "Update Feldzuweisungen set Feldbeschreibung='frachtfrei?' where Feldzuweisungen.Feldname='shipping_free' and Feldzuweisungen.Zieltabelle='product';"
            FBExecuteSQLNonQuery(q, Nothing, "")

            q = "Update Feldzuweisungen set Feldbeschreibung='Steuersatz' where Feldzuweisungen.Feldname='tax_id ' and Feldzuweisungen.Zieltabelle='product';"
            FBExecuteSQLNonQuery(q, Nothing, "")
            q = "Update Feldzuweisungen set Feldbeschreibung='Maßeinheit' where Feldzuweisungen.Feldname='unit_id' and Feldzuweisungen.Zieltabelle='product';"
            FBExecuteSQLNonQuery(q, Nothing, "")

            q = "Update Feldzuweisungen set Feldbeschreibung='aktualisiert am...' where Feldzuweisungen.Feldname='updated_at' and Feldzuweisungen.Zieltabelle='product';"
            FBExecuteSQLNonQuery(q, Nothing, "")

            q = "Update Feldzuweisungen set Feldbeschreibung='Gewicht' where Feldzuweisungen.Feldname='weight' and Feldzuweisungen.Zieltabelle='product';"
            FBExecuteSQLNonQuery(q, Nothing, "")
            q = "Update Feldzuweisungen set Feldbeschreibung='Breite' where Feldzuweisungen.Feldname='width' and Feldzuweisungen.Zieltabelle='product';"
            FBExecuteSQLNonQuery(q, Nothing, "")
        End If


        ' myHashtable is not cleared before this block, and Hashtable.Add throws on a key that is
        ' already present. This block therefore relies on the description chain above having added
        ' none of these keys. That holds when Zieltabellen names none of the tables of that chain.
        ' Anything still in the table would also be sent with the customer Update below.
        If Quelltabelle = "ADRESSEN" Then ' 'Wenn die Adressen in Shopware umtransferiert werden sollen
            ' The customer Update. Its entries are sent by the loop that follows the last Add.
            q = "Update Feldzuweisungen set Feldbeschreibung=@Feldbeschreibung,Vorgabe=@Vorgabe,Vorgabebez=@Vorgabebez where Feldzuweisungen.Feldname=@Feldname and Feldzuweisungen.Zieltabelle='customer';"
            myFeldzuweisungsStrukt.Feldbeschreibung = "Kontostatus aktiv"
            myFeldzuweisungsStrukt.Vorgabebezeichnung = "ist das Konto aktiv? 1 für ja, 0 für nein"
            ' The default is 1, which the description calls an active account.
            myFeldzuweisungsStrukt.Vorgabe = "1"
            myHashtable.Add("active", myFeldzuweisungsStrukt)
            ' FeldZuweisungen_deaktivieren collects "table,field" pairs, and the HashSet ignores
            ' repeats. The pairs are hidden together at the end of the function, after all upserts
            ' and updates. This list therefore wins over any INVISIBLE=0 set earlier in the same
            ' run, including the one from the column refresh.
            FeldZuweisungen_deaktivieren.Add("customer,affiliate_code")
            ' Pairs for the final hide are mixed in among the description entries. Their order has
            ' no effect, since they all go into one statement.
            FeldZuweisungen_deaktivieren.Add("customer,auto_increment")

            myFeldzuweisungsStrukt.Feldbeschreibung = "Geburtsdatum"
            myFeldzuweisungsStrukt.Vorgabebezeichnung = "Geburtsdatum"
            ' Customer defaults mostly come from the ANSPRECHPARTNER and ANSCHRIFTEN tables.
            myFeldzuweisungsStrukt.Vorgabe = "ANSPRECHPARTNER.GebDat"
            myHashtable.Add("birthday", myFeldzuweisungsStrukt)
            FeldZuweisungen_deaktivieren.Add("customer,bound_sales_channel_id")
            FeldZuweisungen_deaktivieren.Add("customer,campaign_code")

            myFeldzuweisungsStrukt.Feldbeschreibung = "Firma"
            myFeldzuweisungsStrukt.Vorgabebezeichnung = "Firma"
            ' The company is taken from Na2 only when Na1 reads FIRMA in any letter case, since
            ' both sides are compared after Upper$. For any other Na1 the result is the empty
            ' string.
            myFeldzuweisungsStrukt.Vorgabe = "IF(Upper$(ANSCHRIFTEN.Na1)=" & Chr(34) & "FIRMA" & Chr(34) & ",ANSCHRIFTEN.Na2," & Chr(34) & Chr(34) & ")"
            myHashtable.Add("company", myFeldzuweisungsStrukt)

            FeldZuweisungen_deaktivieren.Add("customer,created_at")
            FeldZuweisungen_deaktivieren.Add("customer,custom_fields")

            myFeldzuweisungsStrukt.Feldbeschreibung = "Kundengruppe"
            myFeldzuweisungsStrukt.Vorgabebezeichnung = "Standard-Kundengruppe - über FX Button als Feld setzbar. Das könnte auch eine wenn->dann Abfrage sein symbolisch: If Kundenstatus='HÄNDLER', dann Kundegruppe 'HANDEL, ansonsten 'Standardkunde'"
            myFeldzuweisungsStrukt.Vorgabe = ""
            myHashtable.Add("customer_group_id", myFeldzuweisungsStrukt)

            myFeldzuweisungsStrukt.Feldbeschreibung = "Kundennummer"
            myFeldzuweisungsStrukt.Vorgabebezeichnung = "Die Kundennummer des Kunden - hier empfehlen wir die Adressnummer aus büro+ + Anschriftnummer + Ansprechpartnernummer, sonst kommt es im Fall von Dubletten zu doppelten Kundennummern im Shop."
            ' Address, Anschrift and Ansprechpartner numbers are joined with hyphens. Two contacts
            ' of the same address therefore get different customer numbers.
            myFeldzuweisungsStrukt.Vorgabe = "ADRESSEN.AdrNr+" & Chr(34) & "-" & Chr(34) & "+str$(ANSPRECHPARTNER.AnsNr,0,0)+" & Chr(34) & "-" & Chr(34) & "+str$(ANSPRECHPARTNER.AspNr,0,0)"
            myHashtable.Add("customer_number", myFeldzuweisungsStrukt)

            FeldZuweisungen_deaktivieren.Add("customer,default_billing_address_id")

            myFeldzuweisungsStrukt.Feldbeschreibung = "Standardzahlungsart"
            myFeldzuweisungsStrukt.Vorgabebezeichnung = "Die Vorgabe, wie der Kunde standardmäßig zahlt - ist aber nur eine Vorgabe, letztendlich entscheidet der Kunde selbst beim Checkout" & vbNewLine & "<FX Button Feld auswählen>"
            myFeldzuweisungsStrukt.Vorgabe = ""
            myHashtable.Add("default_payment_method_id", myFeldzuweisungsStrukt)

            FeldZuweisungen_deaktivieren.Add("customer,default_shipping_address_id")
            FeldZuweisungen_deaktivieren.Add("customer,double_opt_in_confirm_date")
            FeldZuweisungen_deaktivieren.Add("customer,double_opt_in_email_sent_date")
            FeldZuweisungen_deaktivieren.Add("customer,double_opt_in_registration")

            myFeldzuweisungsStrukt.Feldbeschreibung = "e-Mail Adresse"
            myFeldzuweisungsStrukt.Vorgabebezeichnung = "Da die e-Mail Adresse automatisch der Login Name ist sollte dieses Feld nicht geändert werden. inaktiv und nicht aktualisieren ist angehakt."
            myFeldzuweisungsStrukt.Vorgabe = ""
            ' Only the texts are written here. The inactive and no-update flags mentioned in the
            ' description are not set by this Update.
            myHashtable.Add("email", myFeldzuweisungsStrukt)

            FeldZuweisungen_deaktivieren.Add("customer,first_login")

            myFeldzuweisungsStrukt.Feldbeschreibung = "Vorname"
            myFeldzuweisungsStrukt.Vorgabebezeichnung = "Der Vorname des Kunden."
            myFeldzuweisungsStrukt.Vorgabe = "ANSPRECHPARTNER.VNa"
            myHashtable.Add("first_name", myFeldzuweisungsStrukt)

            FeldZuweisungen_deaktivieren.Add("customer,guest")
            FeldZuweisungen_deaktivieren.Add("customer,hash")
            FeldZuweisungen_deaktivieren.Add("customer,id")

            myFeldzuweisungsStrukt.Feldbeschreibung = "Sprache"
            myFeldzuweisungsStrukt.Vorgabebezeichnung = "wird üblicherweise direkt vom Kunden eingestellt - inaktiv und nicht aktualisieren ist angehakt."
            myFeldzuweisungsStrukt.Vorgabe = ""
            ' As with email, the flags named in the description are not set here, only the texts.
            myHashtable.Add("language_id", myFeldzuweisungsStrukt)

            FeldZuweisungen_deaktivieren.Add("customer,last_login")

            myFeldzuweisungsStrukt.Feldbeschreibung = "Nachname"
            myFeldzuweisungsStrukt.Vorgabebezeichnung = "Der Nachname des Kunden."
            myFeldzuweisungsStrukt.Vorgabe = "ANSPRECHPARTNER.NNa"
            myHashtable.Add("last_name", myFeldzuweisungsStrukt)

            FeldZuweisungen_deaktivieren.Add("customer,last_order_date")
            FeldZuweisungen_deaktivieren.Add("customer,last_payment_method_id")
            FeldZuweisungen_deaktivieren.Add("customer,legacy_encoder")
            FeldZuweisungen_deaktivieren.Add("customer,legacy_password")
            FeldZuweisungen_deaktivieren.Add("customer,newsletter")
            FeldZuweisungen_deaktivieren.Add("customer,newsletter_sales_channel_ids")
            FeldZuweisungen_deaktivieren.Add("customer,order_count")
            FeldZuweisungen_deaktivieren.Add("customer,order_total_amount")
            FeldZuweisungen_deaktivieren.Add("customer,password")
            FeldZuweisungen_deaktivieren.Add("customer,remote_address")
            FeldZuweisungen_deaktivieren.Add("customer,requested_customer_group_id")
            FeldZuweisungen_deaktivieren.Add("customer,sales_channel_id")

            myFeldzuweisungsStrukt.Feldbeschreibung = "Anrede"
            myFeldzuweisungsStrukt.Vorgabebezeichnung = "Die Anrede des Kunden - über FX Button als Feld setzbar" & vbNewLine & "<FX Button Feld auswählen>, Wenn Dann Formel hinterlegen"
            myFeldzuweisungsStrukt.Vorgabe = ""
            myHashtable.Add("salutation_id", myFeldzuweisungsStrukt)

            FeldZuweisungen_deaktivieren.Add("customer,tag_ids")

            myFeldzuweisungsStrukt.Feldbeschreibung = "Titel"
            myFeldzuweisungsStrukt.Vorgabebezeichnung = "der Titel des Kunden"
            myFeldzuweisungsStrukt.Vorgabe = "ANSPRECHPARTNER.Tit"
            myHashtable.Add("title", myFeldzuweisungsStrukt)

            myFeldzuweisungsStrukt.Feldbeschreibung = "aktualisiert am"
            myFeldzuweisungsStrukt.Vorgabebezeichnung = "wann wurde der Datensatz zuletzt aktualisiert?"
            myFeldzuweisungsStrukt.Vorgabe = "ADRESSEN.LtzAend"
            myHashtable.Add("updated_at", myFeldzuweisungsStrukt)

            myFeldzuweisungsStrukt.Feldbeschreibung = "USt-IdNr."
            myFeldzuweisungsStrukt.Vorgabebezeichnung = "die UmsatzsteuerID Nummer des Kunden"
            myFeldzuweisungsStrukt.Vorgabe = "ADRESSEN.UStId"
            ' vat_ids gets ADRESSEN.UStId as its default.
            myHashtable.Add("vat_ids", myFeldzuweisungsStrukt)

            ' Same loop as above, now with the customer Update in q.
            For Each feldEintrag As DictionaryEntry In myHashtable
                fbCommand = New FbCommand(q, FB_Tabellen)
                fbCommand.Parameters.AddWithValue("@Feldname", feldEintrag.Key.ToString)
                fbCommand.Parameters.AddWithValue("@Feldbeschreibung", CType(feldEintrag.Value, MdlSCSWFlex6.Feldzuweisung_Vorgabe_Struktur).Feldbeschreibung)
                fbCommand.Parameters.AddWithValue("@Vorgabe", CType(feldEintrag.Value, MdlSCSWFlex6.Feldzuweisung_Vorgabe_Struktur).Vorgabe)
                fbCommand.Parameters.AddWithValue("@Vorgabebez", CType(feldEintrag.Value, MdlSCSWFlex6.Feldzuweisung_Vorgabe_Struktur).Vorgabebezeichnung)
                If Not FBExecuteQueryWithParameter(fbCommand).Result Then
                    fbCommand.Dispose()
                End If
                fbCommand.Dispose()
            Next
            ' This Clear is required. The customer_address set reuses company, first_name,
            ' last_name, salutation_id, title and updated_at, which Add would reject. It also
            ' keeps the customer entries from being sent with the customer_address Update.
            myHashtable.Clear()

            ' The customer_address Update: the same columns as for customer, with a different
            ' Zieltabelle.
            q = "Update Feldzuweisungen set Feldbeschreibung=@Feldbeschreibung,Vorgabe=@Vorgabe,Vorgabebez=@Vorgabebez where Feldzuweisungen.Feldname=@Feldname and Feldzuweisungen.Zieltabelle='customer_address';"

            myFeldzuweisungsStrukt.Feldbeschreibung = "Adresszusatz 1"
            myFeldzuweisungsStrukt.Vorgabebezeichnung = "inaktiv und nicht aktualisieren ist angehakt"
            myFeldzuweisungsStrukt.Vorgabe = ""
            myHashtable.Add("additional_address_line1", myFeldzuweisungsStrukt)

            myFeldzuweisungsStrukt.Feldbeschreibung = "Adresszusatz 2"
            myFeldzuweisungsStrukt.Vorgabebezeichnung = "inaktiv und nicht aktualisieren ist angehakt"
            myFeldzuweisungsStrukt.Vorgabe = ""
            myHashtable.Add("additional_address_line2", myFeldzuweisungsStrukt)

            myFeldzuweisungsStrukt.Feldbeschreibung = "Stadt"
            myFeldzuweisungsStrukt.Vorgabebezeichnung = "die Stadt des Kunden"
            myFeldzuweisungsStrukt.Vorgabe = "ANSCHRIFTEN.Ort"
            myHashtable.Add("city", myFeldzuweisungsStrukt)

            myFeldzuweisungsStrukt.Feldbeschreibung = "Firma"
            myFeldzuweisungsStrukt.Vorgabebezeichnung = "die Firma des Kunden"
            ' The same company formula as for customer.
            myFeldzuweisungsStrukt.Vorgabe = "IF(Upper$(ANSCHRIFTEN.Na1)=" & Chr(34) & "FIRMA" & Chr(34) & ",ANSCHRIFTEN.Na2," & Chr(34) & Chr(34) & ")"
            myHashtable.Add("company", myFeldzuweisungsStrukt)

            myFeldzuweisungsStrukt.Feldbeschreibung = "Land"
            myFeldzuweisungsStrukt.Vorgabebezeichnung = "das Land des Kunden - über FX Formel auswählbar"
            ' The text <MAGICBUTTON> is stored as the Vorgabe, exactly as written.
            myFeldzuweisungsStrukt.Vorgabe = "<MAGICBUTTON>"
            myHashtable.Add("country_id", myFeldzuweisungsStrukt)

            myFeldzuweisungsStrukt.Feldbeschreibung = "Bundesland"
            myFeldzuweisungsStrukt.Vorgabebezeichnung = "Keine sinnvolle Zuweisung möglich - das Bundesland steht als Quellfeld nicht zur Verfügung... inaktiv und nicht aktualisieren"
            myFeldzuweisungsStrukt.Vorgabe = ""
            myHashtable.Add("country_state_id", myFeldzuweisungsStrukt)

            ' customer_address pairs are added only when Quelltabelle is ADRESSEN, like the
            ' customer pairs above.
            FeldZuweisungen_deaktivieren.Add("customer_address,created_at")
            FeldZuweisungen_deaktivieren.Add("customer_address,custom_fields")
            FeldZuweisungen_deaktivieren.Add("customer_address,customer_id")

            myFeldzuweisungsStrukt.Feldbeschreibung = "Abteilung"
            myFeldzuweisungsStrukt.Vorgabebezeichnung = "Abteilung"
            myFeldzuweisungsStrukt.Vorgabe = "ANSPRECHPARTNER.Abt"
            myHashtable.Add("department", myFeldzuweisungsStrukt)

            myFeldzuweisungsStrukt.Feldbeschreibung = "Vorname"
            myFeldzuweisungsStrukt.Vorgabebezeichnung = "der Vorname des Kunden"
            myFeldzuweisungsStrukt.Vorgabe = "ANSPRECHPARTNER.VNa"
            myHashtable.Add("first_name", myFeldzuweisungsStrukt)

            FeldZuweisungen_deaktivieren.Add("customer_address,id")

            myFeldzuweisungsStrukt.Feldbeschreibung = "Nachname"
            myFeldzuweisungsStrukt.Vorgabebezeichnung = "der Nachname des Kunden"
            myFeldzuweisungsStrukt.Vorgabe = "ANSPRECHPARTNER.NNa"
            myHashtable.Add("last_name", myFeldzuweisungsStrukt)

            myFeldzuweisungsStrukt.Feldbeschreibung = "Telefonnummer"
            myFeldzuweisungsStrukt.Vorgabebezeichnung = "die Telefonnummer des Ansprechpartners"
            myFeldzuweisungsStrukt.Vorgabe = "ANSPRECHPARTNER.Tel1"
            ' The phone number comes from ANSPRECHPARTNER.Tel1.
            myHashtable.Add("phone_number", myFeldzuweisungsStrukt)

            myFeldzuweisungsStrukt.Feldbeschreibung = "Anrede"
            myFeldzuweisungsStrukt.Vorgabebezeichnung = "Die Anrede des Kunden - über FX Button als Feld setzbar" & vbNewLine & "<FX Button Feld auswählen>, Wenn Dann Formel hinterlegen"
            myFeldzuweisungsStrukt.Vorgabe = ""
            myHashtable.Add("salutation_id", myFeldzuweisungsStrukt)


            myFeldzuweisungsStrukt.Feldbeschreibung = "Strasse inkl. Hausnummer"
            myFeldzuweisungsStrukt.Vorgabebezeichnung = "Strasse inkl. Hausnummer"
            myFeldzuweisungsStrukt.Vorgabe = "ANSCHRIFTEN.Str"
            myHashtable.Add("street", myFeldzuweisungsStrukt)

            myFeldzuweisungsStrukt.Feldbeschreibung = "Titel"
            myFeldzuweisungsStrukt.Vorgabebezeichnung = "der Titel des Kunden"
            myFeldzuweisungsStrukt.Vorgabe = "ANSPRECHPARTNER.Tit"
            myHashtable.Add("title", myFeldzuweisungsStrukt)

            myFeldzuweisungsStrukt.Feldbeschreibung = "aktualisiert am"
            myFeldzuweisungsStrukt.Vorgabebezeichnung = "wann wurde der Datensatz zuletzt aktualisiert?"
            myFeldzuweisungsStrukt.Vorgabe = "ADRESSEN.LtzAend"
            myHashtable.Add("updated_at", myFeldzuweisungsStrukt)

            FeldZuweisungen_deaktivieren.Add("customer_address,vat_id")

            myFeldzuweisungsStrukt.Feldbeschreibung = "Postleitzahl"
            myFeldzuweisungsStrukt.Vorgabebezeichnung = "Die Postleitzahl des Kunden"
            myFeldzuweisungsStrukt.Vorgabe = "ANSCHRIFTEN.PLZ"
            myHashtable.Add("zipcode", myFeldzuweisungsStrukt)

            ' Same loop again, with the customer_address Update in q and only the entries added
            ' since the Clear.
            For Each feldEintrag As DictionaryEntry In myHashtable
                fbCommand = New FbCommand(q, FB_Tabellen)
                fbCommand.Parameters.AddWithValue("@Feldname", feldEintrag.Key.ToString)
                fbCommand.Parameters.AddWithValue("@Feldbeschreibung", CType(feldEintrag.Value, MdlSCSWFlex6.Feldzuweisung_Vorgabe_Struktur).Feldbeschreibung)
                fbCommand.Parameters.AddWithValue("@Vorgabe", CType(feldEintrag.Value, MdlSCSWFlex6.Feldzuweisung_Vorgabe_Struktur).Vorgabe)
                fbCommand.Parameters.AddWithValue("@Vorgabebez", CType(feldEintrag.Value, MdlSCSWFlex6.Feldzuweisung_Vorgabe_Struktur).Vorgabebezeichnung)
                If Not FBExecuteQueryWithParameter(fbCommand).Result Then
                    fbCommand.Dispose()
                End If
                fbCommand.Dispose()
            Next
        End If
        ''' <summary>
        ''' hier werden die Felder für die id aus der Feldzuweisungen_deaktivieren.Add(XY) aufgerufen
        ''' </summary>
        If Zieltabellen.Contains("product") Then
            ' Product pairs are added whenever product is a target, whatever the source table. A
            ' pair with no matching mapping row only adds an OR term that matches nothing.
            FeldZuweisungen_deaktivieren.Add("product,available")
            FeldZuweisungen_deaktivieren.Add("product,auto_increment")
            FeldZuweisungen_deaktivieren.Add("product,blacklist_ids")
            FeldZuweisungen_deaktivieren.Add("product,categories")
            FeldZuweisungen_deaktivieren.Add("product,category_tree")
            FeldZuweisungen_deaktivieren.Add("product,category_ids")
            FeldZuweisungen_deaktivieren.Add("product,canonicalProduct")
            FeldZuweisungen_deaktivieren.Add("product,cmsPage")
            FeldZuweisungen_deaktivieren.Add("product,cms_page_version_id")
            FeldZuweisungen_deaktivieren.Add("product,stream_ids")
            FeldZuweisungen_deaktivieren.Add("product,cheapest_price")
            FeldZuweisungen_deaktivieren.Add("product,cheapest_price_accessor")
            FeldZuweisungen_deaktivieren.Add("product,child_count")
            FeldZuweisungen_deaktivieren.Add("product,configurator_group_config")
            FeldZuweisungen_deaktivieren.Add("product,cover")
            FeldZuweisungen_deaktivieren.Add("product,crossSellings")
            FeldZuweisungen_deaktivieren.Add("product,deliveryTime")
            FeldZuweisungen_deaktivieren.Add("product,display_group")
            FeldZuweisungen_deaktivieren.Add("product,id")
            FeldZuweisungen_deaktivieren.Add("product,listing_prices")
            ' Hiding the main_variant_id and cheapest_price mappings does not affect the
            ' MySQLFieldExists checks in the price chain, which look at shop columns, not at these
            ' rows.
            FeldZuweisungen_deaktivieren.Add("product,main_variant_id")
            FeldZuweisungen_deaktivieren.Add("product,manufacturer")
            FeldZuweisungen_deaktivieren.Add("product,media")
            FeldZuweisungen_deaktivieren.Add("product,option_ids")
            FeldZuweisungen_deaktivieren.Add("product,parent_id")
            FeldZuweisungen_deaktivieren.Add("product,parent_version_id")
            FeldZuweisungen_deaktivieren.Add("product,price")
            FeldZuweisungen_deaktivieren.Add("product,prices")
            FeldZuweisungen_deaktivieren.Add("product,product_manufacturer_version_id")
            FeldZuweisungen_deaktivieren.Add("product,product_media_id")
            FeldZuweisungen_deaktivieren.Add("product,product_media_version_id")
            FeldZuweisungen_deaktivieren.Add("product,properties")
            FeldZuweisungen_deaktivieren.Add("product,property_ids")
            FeldZuweisungen_deaktivieren.Add("product,tags")
            FeldZuweisungen_deaktivieren.Add("product,tag_ids")
            FeldZuweisungen_deaktivieren.Add("product,tax")
            FeldZuweisungen_deaktivieren.Add("product,translations")
            FeldZuweisungen_deaktivieren.Add("product,variant_restrictions")
            FeldZuweisungen_deaktivieren.Add("product,version_id")
            FeldZuweisungen_deaktivieren.Add("product,whitelist_ids")
            FeldZuweisungen_deaktivieren.Add("product,unit")

        End If

        ' Hides the key and language columns of product_translation together with its
        ' custom_fields.
        If Zieltabellen.Contains("product_translation") Then
            FeldZuweisungen_deaktivieren.Add("product_translation,custom_fields")
            FeldZuweisungen_deaktivieren.Add("product_translation,language_id")
            FeldZuweisungen_deaktivieren.Add("product_translation,product_id")
            FeldZuweisungen_deaktivieren.Add("product_translation,product_version_id")
        End If

        ' These pairs are added only when category is a target.
        If Zieltabellen.Contains("category") Then
            FeldZuweisungen_deaktivieren.Add("category,id")                         'dieses Feld ist nicht relevant
            FeldZuweisungen_deaktivieren.Add("category,version_id")                 'dieses Feld ist nicht relevant
            FeldZuweisungen_deaktivieren.Add("category,auto_increment")             'dieses Feld ist nicht relevant
            FeldZuweisungen_deaktivieren.Add("category,parent_id")                  'dieses Feld ist nicht relevant
            FeldZuweisungen_deaktivieren.Add("category,parent_version_id")          'dieses Feld ist nicht relevant
            FeldZuweisungen_deaktivieren.Add("category,media_id")                   'dieses Feld ist nicht relevant
            FeldZuweisungen_deaktivieren.Add("category,level")                      'dieses Feld ist nicht relevant
            FeldZuweisungen_deaktivieren.Add("category,path")                       'dieses Feld ist nicht relevant
            FeldZuweisungen_deaktivieren.Add("category,after_category_id")          'dieses Feld ist nicht relevant
            FeldZuweisungen_deaktivieren.Add("category,after_category_version_id")  'dieses Feld ist nicht relevant
            FeldZuweisungen_deaktivieren.Add("category,child_count")                'dieses Feld ist nicht relevant
        End If

        ' Hides the key, language and breadcrumb columns of category_translation.
        If Zieltabellen.Contains("category_translation") Then
            FeldZuweisungen_deaktivieren.Add("category_translation,category_id")
            FeldZuweisungen_deaktivieren.Add("category_translation,category_version_id")
            FeldZuweisungen_deaktivieren.Add("category_translation,language_id")
            FeldZuweisungen_deaktivieren.Add("category_translation,custom_fields")
            FeldZuweisungen_deaktivieren.Add("category_translation,breadcrumb")
        End If

        ' Hides the ID, version and media columns of product_manufacturer.
        If Zieltabellen.Contains("product_manufacturer") Then
            FeldZuweisungen_deaktivieren.Add("product_manufacturer,id")
            FeldZuweisungen_deaktivieren.Add("product_manufacturer,version_id")
            FeldZuweisungen_deaktivieren.Add("product_manufacturer,media_id")
        End If

        ' Hides the key and language columns of product_manufacturer_translation.
        If Zieltabellen.Contains("product_manufacturer_translation") Then
            FeldZuweisungen_deaktivieren.Add("product_manufacturer_translation,custom_fields")
            FeldZuweisungen_deaktivieren.Add("product_manufacturer_translation,product_manufacturer_id")
            FeldZuweisungen_deaktivieren.Add("product_manufacturer_translation,product_manufacturer_version_id")
            FeldZuweisungen_deaktivieren.Add("product_manufacturer_translation,language_id")
        End If
        ' All collected pairs go into one Update joined with OR. Each entry must hold exactly one
        ' comma and no single quote, since it is split on the comma and pasted into the literals
        ' without doubling quotes. Only Invisible is set; Inaktiv and the assignment stay as they
        ' are. Quelltabelle and Sprache are not in the condition, so the pair is hidden for every
        ' source table and language.
        q = "Update Feldzuweisungen set Invisible = 1 where "
        ' HashSet enumeration order is not defined, which does not matter for an OR chain.
        For Each Eintrag As String In FeldZuweisungen_deaktivieren
            Dim temp() As String
            ' Example: "customer,affiliate_code" splits into customer in temp(0) and
            ' affiliate_code in temp(1).
            temp = Eintrag.Split(","c)
            ' Each pair becomes one bracketed AND term.
            q = q & "(Feldzuweisungen.zieltabelle='" & temp(0).ToString & "' AND Feldzuweisungen.Feldname='" & temp(1).ToString & "') OR "

        Next
        ' With an empty set, q still ends in "where " rather than "OR ", and no statement is sent.
        ' Otherwise the trailing "OR " (3 characters) is cut: "...Feldname='id') OR " becomes
        ' "...Feldname='id') " followed by ";".
        If q.EndsWith("OR ") Then
            q = Left(q, q.Length - 3)
            q = q & ";"
            ' All pairs go into one statement, however many there are.
            FBExecuteSQLNonQuery(q, Nothing, "")
        End If

        ' Reached on every path except the failed column read. Failed statements along the way do
        ' not change the result.
        Return True
    End Function


End Module
