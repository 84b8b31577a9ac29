''' <summary>
''' Synchronises product options and properties of articles with a Shopware 6 shop. It reads from
''' and writes to the shop's MySQL tables directly, and calls the Admin API through the shared
''' ChilkatRest client. Names are resolved per language to hex IDs, first through module-level
''' hashtables, then by SQL. Missing groups, values and translations are created through the insert
''' helpers, which return a new ID or "" on success and "!" on failure. The main language must be
''' resolved first, because every other language's translation is written against main-language IDs.
''' The resulting comma-separated option IDs feed the routines that attach options or properties to
''' a product or variant, and every API routine serialises on REST_EXECUTE and makes up to three
''' attempts.
''' </summary>
Module MdlShopware6Rest_Property
    ''' <summary>
    ''' Cache from "&lt;language id&gt;-&lt;group name in lower case&gt;" to the hex ID of that
    ''' property group, for example "&lt;id&gt;-farbe". Nothing in this module clears it, so an ID
    ''' found once is reused by later calls in the same process. Entries are added only when the ID
    ''' is non-empty.
    ''' </summary>
    Public VariantenHash_Sprache_Auspraegung As New Hashtable
    Public VariantenHash_Sprache_Variante As New Hashtable
    ''' <summary>
    ''' Cache from "&lt;language id&gt;-&lt;group name lower&gt;-&lt;option name lower&gt;" to the
    ''' hex ID of the option, for example "&lt;id&gt;-farbe-rot". Like the group cache, it lives for
    ''' the whole process and saves the join query on later lookups.
    ''' </summary>
    Public VariantenHash_Sprache_Auspraegung_Variante As New Hashtable


    ''' <summary>
    ''' Callers index both arrays from 1 to 10, so each array needs at least 11 elements, and every
    ''' element from 1 to 10 must be a string rather than Nothing, because the code calls Trim and
    ''' ToUpper on it. Slot s of Ausprägung belongs to slot s of Variante.
    ''' </summary>
    Public Structure Ausprägung_Variante_Struct
        Dim Ausprägung As String()
        Dim Variante As String()
    End Structure

    ''' <summary>
    ''' Both arrays are read at indices 1 to 60, so they need at least 61 non-Nothing elements. An
    ''' Eigenschaftwert entry may hold several values separated by "|", and every one of them
    ''' belongs to the Eigenschaft at the same index.
    ''' </summary>
    Public Structure Eigenschaft_Eigenschaftwert_Struct
        Dim Eigenschaft As String()
        Dim Eigenschaftwert As String()
    End Structure

    ''' <summary>
    ''' Es soll in einem Artikel (in der Hauptsprache) geprüft werden, ob die Ausprägungen/Varianten existieren.
    ''' </summary>
    ''' <returns>Die VariantenID der Hauptsprache oder "!" im Fehlerfall</returns>
    Public Function Shopware6_Ausprägung_und_Variante_Setzen(ByVal Ausprägung_Variante_Hashtable As Hashtable) As String
        ' Works in two passes. The first pass walks slots 1 to 10 of the main language: it
        ' resolves each group/option pair to IDs from cache or SQL, creating the group and option
        ' through the API when missing, and records them per slot. The second pass writes each
        ' other language's names as translations onto those main-language IDs. The result is the
        ' main-language option IDs joined by commas, or "!" when the main language is absent or
        ' creating a main-language group or option fails.
        Dim Sql As String
        Dim GroupIDHauptsprache As String
        Dim GroupOptionIDHauptsprache As String
        Dim DictionaryEntry As DictionaryEntry
        Dim Ausprägung_Variante_StructHauptsprache As Ausprägung_Variante_Struct
        Dim Ausprägung_Variante_StructSprache As Ausprägung_Variante_Struct
        ' Declared with an upper bound of 10, so indices 0 to 10 exist and index 0 stays unused.
        ' Slot s holds the main-language group ID and option ID for input slot s. The second pass
        ' relies on these slots lining up with the same slots of the other languages.
        Dim AusprägungArray_Hauptsprache(10) As String
        Dim VarianteArray_Hauptsprache(10) As String
        Dim Var As String
        Dim s As Integer
        Dim LogText As String
        Dim ParameterHash As New Hashtable
        Dim Key As String = ""
        Dim KeySprache As String
        Dim Zeitmessung As Stopwatch = New Stopwatch


        ' The stopwatch serves only the elapsed-time figure in the two exit log entries.
        Zeitmessung.Restart()


        '' erstmal alle Ausprägungen blank machen (aber nicht löschen, denn mit Loop-Index gehts nicht)
        For s = 1 To 10
            AusprägungArray_Hauptsprache(s) = ""
            VarianteArray_Hauptsprache(s) = ""
        Next

        ''In Ausprägung_Variante_Hashtable steht pro Option (Ausprägung-Variante) ein Eintrag.
        ''Zu einer Sprache gibt es keine Translation bei Ausprägungen/Varianten, sondern nur bei Eigenschaft und Eigenschaft-Wert

        '' zunächst muss geprüft werden, dass sowohl die Hauptsprache als auch alle Zusatzsprachen die selbe Anzahl an Ausprägungen und Varianten haben.
        '' Daher zunächst die Prüfung ob es die Hauptsprache in den Eigenschaften und den Eigenschaftwerten gibt.


        If Ausprägung_Variante_Hashtable.ContainsKey(HauptspracheID) = False Then
            ' Without a main-language entry nothing can be resolved, because other languages are
            ' only translated onto main-language IDs. The method returns "!" before any query
            ' runs.
            LogText = "Es sollen Ausprägungen und Varianten geprüft werden - aber für die Hauptsprache sind keine Ausprägungen und Varianten definiert - hier kann nichts geprüft werden."
            Protokoll.WriteErrorEntry(LogText)
            GoTo Fehler
        Else
            ' The struct is copied out of the Hashtable, but its array fields still refer to the
            ' caller's arrays. The Trim assignments below therefore also change the strings the
            ' caller holds.
            Ausprägung_Variante_StructHauptsprache = Ausprägung_Variante_Hashtable.Item(HauptspracheID)
            For s = 1 To 10
                ' An empty group name skips the slot. Both ID arrays keep "" for it, so the slot
                ' is missing from the result and ignored for every other language.
                If Ausprägung_Variante_StructHauptsprache.Ausprägung(s).ToUpper.Trim = "" Then
                    Protokoll.WriteEntryProcedure("Es gibt keine Ausprägung Nummer: " & s.ToString & " bei diesem Artikel.", 10)
                    Continue For
                End If

                ' A group name without an option name is skipped the same way, so no group ID is
                ' recorded for the slot either.
                If Ausprägung_Variante_StructHauptsprache.Variante(s).ToUpper.Trim = "" Then
                    Protokoll.WriteEntryProcedure("Es gibt zwar die Ausprägung: " & Ausprägung_Variante_StructHauptsprache.Ausprägung(s).ToUpper & " bei diesem Artikel, aber dazu keine Variante.", 10)
                    Continue For
                End If

                ''LeerZeichen Sebst entfernen
                Ausprägung_Variante_StructHauptsprache.Ausprägung(s) = Ausprägung_Variante_StructHauptsprache.Ausprägung(s).Trim
                Ausprägung_Variante_StructHauptsprache.Variante(s) = Ausprägung_Variante_StructHauptsprache.Variante(s).Trim

                LogText = "Geprüft wird, ob es die Ausprägung: '" & Ausprägung_Variante_StructHauptsprache.Ausprägung(s) & "' mit der Variante: '" & Ausprägung_Variante_StructHauptsprache.Variante(s) & "' gibt."
                Protokoll.WriteEntryProcedure(LogText, 10)

                '' VariantenHash_Sprache_Auspraegung_Variante füllen, damit es schneller geht
                Key = HauptspracheID & "-" & Ausprägung_Variante_StructHauptsprache.Ausprägung(s).ToLower & "-" & Ausprägung_Variante_StructHauptsprache.Variante(s).ToLower

                ' The key uses HauptspracheID exactly as given plus both names in lower case. A
                ' hit reuses the cached option ID and skips the join query entirely.
                If VariantenHash_Sprache_Auspraegung_Variante.ContainsKey(Key) = True Then
                    '' Result über Hash holen
                    GroupOptionIDHauptsprache = VariantenHash_Sprache_Auspraegung_Variante.Item(Key).ToString
                Else
                    ''Gibt es eine gleiche option_group und option auf Shopseite (ohne Sprachparameter ?)
                    Sql = "Select "
                    ' The joins tie the option to its group, and both translation tables are
                    ' restricted to the main language. An option is therefore found only when the
                    ' group name and the option name both match in the main language.
                    Sql = Sql & " Hex(`property_group_option_translation`.`property_group_option_id`) As `GroupOptionID`"
                    Sql = Sql & " FROM"
                    Sql = Sql & " `property_group_option`"
                    Sql = Sql & " INNER Join `property_group` ON (`property_group_option`.`property_group_id` = `property_group`.`id`)"
                    Sql = Sql & " INNER Join `property_group_option_translation` ON (`property_group_option`.`id` = `property_group_option_translation`.`property_group_option_id`)"
                    Sql = Sql & " INNER Join `property_group_translation` ON (`property_group`.`id` = `property_group_translation`.`property_group_id`)"
                    Sql = Sql & " WHERE"
                    Sql = Sql & " `property_group_translation`.`language_id` = unhex('" & HauptspracheID & "') AND "
                    Sql = Sql & " `property_group_option_translation`.`language_id` = unhex('" & HauptspracheID & "') AND "
                    Sql = Sql & " `property_group_option_translation`.`name` = @property_group_option_translation_name AND "
                    Sql = Sql & " `property_group_translation`.`name` = @property_group_translation_name;"

                    ParameterHash.Clear()
                    ParameterHash.Add("@property_group_translation_name", Ausprägung_Variante_StructHauptsprache.Ausprägung(s))
                    ParameterHash.Add("@property_group_option_translation_name", Ausprägung_Variante_StructHauptsprache.Variante(s))
                    Protokoll.WriteEntry(Sql, 10)
                    ' An empty string is treated as "not found". Only non-empty IDs are cached, so
                    ' a miss is queried again on the next call.
                    GroupOptionIDHauptsprache = MySQLGetStringValue_With_Parameter(Sql, ParameterHash)

                    If GroupOptionIDHauptsprache <> "" Then
                        VariantenHash_Sprache_Auspraegung_Variante.Add(Key, GroupOptionIDHauptsprache)
                    End If
                End If

                ' The pair does not exist yet. The group is resolved or created first, because the
                ' new option must be posted under a group ID.
                If GroupOptionIDHauptsprache = "" Then
                    '' keine Kombination aus Option_Group und Option - dann gibt es gegebenfalls die Option_Group alleine
                    Protokoll.WriteEntryProcedure("Die Kombination aus Ausprägung und Variante gibt es nicht - gibt es die Ausprägung: " & Ausprägung_Variante_StructHauptsprache.Ausprägung(s) & " alleine ?", 10)

                    '' Result über Hash holen
                    Key = HauptspracheID & "-" & Ausprägung_Variante_StructHauptsprache.Ausprägung(s).ToLower

                    ' Key now switches to the group-only form. The combination key is rebuilt
                    ' further down before it is used again.
                    If VariantenHash_Sprache_Auspraegung.ContainsKey(Key) = True Then
                        GroupIDHauptsprache = VariantenHash_Sprache_Auspraegung.Item(Key).ToString
                    Else
                        ''Gibt es eine gleiche Option_Group auf Shopseite (ohne Sprachparameter ?)
                        Sql = "Select Hex(property_group_id) from property_group_translation where ("
                        Sql = Sql & " property_group_translation.name = @property_group_translation_name and property_group_translation.language_id=unhex('" & HauptspracheID & "'));"

                        ParameterHash.Clear()
                        ParameterHash.Add("@property_group_translation_name", Ausprägung_Variante_StructHauptsprache.Ausprägung(s))
                        GroupIDHauptsprache = MySQLGetStringValue_With_Parameter(Sql, ParameterHash)
                        Protokoll.WriteEntry(Sql, 10)

                        If GroupIDHauptsprache <> "" Then
                            VariantenHash_Sprache_Auspraegung.Add(Key, GroupIDHauptsprache)
                        End If
                    End If

                    ' Creating the group through the API returns its new ID. On "!" the whole
                    ' method returns "!", and IDs already created for earlier slots stay in the
                    ' shop and in the caches.
                    If GroupIDHauptsprache = "" Then
                        Protokoll.WriteEntry("Die Ausprägung ist nicht vorhanden - es wird versucht diese anzulegen.", 10)
                        GroupIDHauptsprache = Shopware6_Property_AusprägungInsert(Ausprägung_Variante_StructHauptsprache.Ausprägung(s))

                        If GroupIDHauptsprache = "!" Then
                            Protokoll.WriteErrorEntry("Es gab einen Fehler beim Versuch die Ausprägung: '" & Ausprägung_Variante_StructHauptsprache.Ausprägung(s) & "' der Hauptsprache anzulegen.")
                            GoTo Fehler
                        Else
                            Protokoll.WriteEntryProcedure("Die Ausprägung: " & Ausprägung_Variante_StructHauptsprache.Ausprägung(s) & " wurde neu angelegt - AusprägungID: " & GroupIDHauptsprache, 10)
                            ' The new group ID goes into the cache so the next slot or article
                            ' with the same group name finds it without SQL.
                            If VariantenHash_Sprache_Auspraegung.ContainsKey(Key) = False Then
                                VariantenHash_Sprache_Auspraegung.Add(Key, GroupIDHauptsprache)
                            End If
                        End If
                    Else
                        '' Ausprägung ist vorhanden - nur noch Variante ?
                    End If

                    ' An option is always created in this branch, whether the group was found or
                    ' just created. The helper returns the ID it generated, or "!".
                    GroupOptionIDHauptsprache = Shopware6_Property_VarianteInsert(Ausprägung_Variante_StructHauptsprache.Ausprägung(s), GroupIDHauptsprache, Ausprägung_Variante_StructHauptsprache.Variante(s))

                    If GroupOptionIDHauptsprache = "!" Then
                        Protokoll.WriteErrorEntry("Es gab einen Fehler beim Versuch die Variante: '" & Ausprägung_Variante_StructHauptsprache.Variante(s) & "' der Ausprägung: '" & Ausprägung_Variante_StructHauptsprache.Ausprägung(s) & "' der Hauptsprache anzulegen.")
                        GoTo Fehler
                    End If
                    '' VariantenHash_Sprache_Auspraegung_Variante füllen, damit es schneller geht
                    Key = HauptspracheID & "-" & Ausprägung_Variante_StructHauptsprache.Ausprägung(s).ToLower & "-" & Ausprägung_Variante_StructHauptsprache.Variante(s).ToLower
                    ' The combination key is rebuilt here because Key was overwritten with the
                    ' group-only key above. The ContainsKey guard keeps Add from throwing on an
                    ' existing key.
                    If VariantenHash_Sprache_Auspraegung_Variante.ContainsKey(Key) = False Then
                        VariantenHash_Sprache_Auspraegung_Variante.Add(Key, GroupOptionIDHauptsprache)
                    End If
                    Protokoll.WriteEntryProcedure("Die Variante: " & Ausprägung_Variante_StructHauptsprache.Variante(s) & " wurde neu angelegt - VarianteID: " & GroupOptionIDHauptsprache, 10)

                    '' Damit wird die ID der Ausprägung gemerkt, die für diese Variante gilt
                    AusprägungArray_Hauptsprache(s) = GroupIDHauptsprache
                Else
                    '' Kombination aus Ausprägung und Variante ist vorhanden (in der Hauptsprache), dann erstmal die AusprägungsID holen.
                    If Ausprägung_Variante_Hashtable.Count > 1 Then
                        ' The group ID is only needed by the second pass, which handles the other
                        ' languages, so it is fetched only when the Hashtable holds more than the
                        ' main language. With one language the slot's group ID stays "" here.
                        Sql = "Select Hex(property_group_id) from property_group_translation where ("
                        Sql = Sql & " property_group_translation.name = @property_group_translation_name and property_group_translation.language_id=unhex('" & HauptspracheID & "'));"

                        ParameterHash.Clear()
                        ParameterHash.Add("@property_group_translation_name", Ausprägung_Variante_StructHauptsprache.Ausprägung(s))
                        GroupIDHauptsprache = MySQLGetStringValue_With_Parameter(Sql, ParameterHash)
                        Protokoll.WriteEntry(Sql, 10)

                        '' Damit wird die ID der Ausprägung gemerkt, die für diese Variante gilt
                        AusprägungArray_Hauptsprache(s) = GroupIDHauptsprache '' ein Eintrag im Array entspricht einer VarianteID der Hauptsprache - in der Hauptsprache soll zu jeder Variante auch die Ausprägung existieren
                    End If
                End If

                '' jetzt müsste in GroupOptionIDHauptsprache die ID der Varianten der Hauptsprache vorhanden sein.
                VarianteArray_Hauptsprache(s) = GroupOptionIDHauptsprache

                ' At this point VarianteArray_Hauptsprache(s) holds the option ID used in the
                ' return value. This holds whether the ID came from cache, SQL or creation.
                Protokoll.WriteEntry("Variante " & s.ToString & ": gefundene VarianteID " & GroupOptionIDHauptsprache, 10)
            Next
        End If

        ''jetzt kann geprüft werden, ob in der Hauptsprache und anderen Sprachen die selben Varianten und Ausprägungen vorhanden sind
        ''Es wird die VarianteID für die weiteren Sprachen gesetzt.


        For Each DictionaryEntry In Ausprägung_Variante_Hashtable
            ' The language keys are compared case-sensitively with HauptspracheID, so only an
            ' exact match counts as the main language and is left out of this pass.
            If DictionaryEntry.Key.ToString <> HauptspracheID Then
                Ausprägung_Variante_StructSprache = DictionaryEntry.Value

                ' The lower-cased language key is used in the unhex SQL, in the cache keys and as
                ' the sw-language-id header of the translation calls.
                KeySprache = DictionaryEntry.Key.ToString.ToLower

                For s = 1 To 10
                    ' A slot can only be translated when the first pass recorded both a
                    ' main-language group ID and an option ID for it. Slots skipped or unresolved
                    ' there are skipped here too.
                    If AusprägungArray_Hauptsprache(s) = "" Then
                        LogText = "Für die Ausprägung (bsp. das Wort 'Farbe'): " & s & " ist für die Hauptsprache kein Wert hinterlegt - somit kann auch keine Übersetzung hinterlegt werden"
                        Protokoll.WriteEntry(LogText, 10)
                        Continue For
                    End If

                    If VarianteArray_Hauptsprache(s) = "" Then
                        LogText = "Für die Variante (bsp. das Wort 'rot'): " & s & " ist für die Hauptsprache kein Wert hinterlegt - somit kann auch keine Übersetzung hinterlegt werden"
                        Protokoll.WriteEntry(LogText, 10)
                        Continue For
                    End If

                    ' Empty names in this language skip only this slot. The main-language IDs stay
                    ' untouched and no translation is written.
                    If Ausprägung_Variante_StructSprache.Ausprägung(s).Trim = "" Then
                        LogText = "Für die Ausprägung (bsp. das Wort 'Farbe'): " & s & " ist für die Sprache: " & KeySprache & " kein Wert hinterlegt."
                        Protokoll.WriteEntry(LogText, 10)
                        Continue For
                    End If

                    If Ausprägung_Variante_StructSprache.Variante(s).Trim = "" Then
                        LogText = "Für die Variante (bsp. das Wort 'rot'): " & s & " ist für die Sprache: " & KeySprache & " kein Wert hinterlegt."
                        Protokoll.WriteEntry(LogText, 10)
                        Continue For
                    End If

                    ''Prüfen, ob es eine Ausprägung in dieser Sprache gibt
                    LogText = "Prüfen, ob es eine Ausprägung '" & Ausprägung_Variante_StructSprache.Ausprägung(s) & "' in der Sprache: " & KeySprache & " schon gibt."
                    ' The log level here differs from the surrounding entries, so this check
                    ' appears only under a different logging setting.
                    Protokoll.WriteEntry(LogText, 999)

                    ''erstmal den Hash checken
                    Key = KeySprache & "-" & Ausprägung_Variante_StructSprache.Ausprägung(s).ToLower

                    ' The cache key is per language, so "Farbe" in the main language and "Color"
                    ' in another language are separate entries.
                    If VariantenHash_Sprache_Auspraegung.ContainsKey(Key) = True Then
                        '' Result über Hash holen
                        GroupIDHauptsprache = VariantenHash_Sprache_Auspraegung.Item(Key).ToString
                    Else
                        ''Gibt es eine gleiche Option_Group auf Shopseite (ohne Sprachparameter ?)
                        Sql = "Select Hex(property_group_id) from property_group_translation where ("
                        ' GroupIDHauptsprache is reused here for the group ID found in this
                        ' language. A hit means the group already has a translation with this
                        ' name.
                        Sql = Sql & " property_group_translation.name = @property_group_translation_name and property_group_translation.language_id=unhex('" & KeySprache & "'));"

                        ParameterHash.Clear()
                        ParameterHash.Add("@property_group_translation_name", Ausprägung_Variante_StructSprache.Ausprägung(s))
                        GroupIDHauptsprache = MySQLGetStringValue_With_Parameter(Sql, ParameterHash)
                        Protokoll.WriteEntry(Sql, 10)

                        If GroupIDHauptsprache <> "" Then
                            VariantenHash_Sprache_Auspraegung.Add(Key, GroupIDHauptsprache)
                        End If

                    End If

                    ' No group with this name exists in this language. The name is patched as a
                    ' translation onto the main-language group recorded for this slot; for
                    ' example, "Color" is patched onto the group whose main-language name is
                    ' "Farbe". On "!" only this slot is skipped, and the method carries on with
                    ' the next slot and language.
                    If GroupIDHauptsprache = "" Then
                        '' Ausprägung Anlegen bei fremder Sprache
                        GroupIDHauptsprache = Shopware6_Property_AusprägungInsertSprache(Ausprägung_Variante_StructSprache.Ausprägung(s), KeySprache, AusprägungArray_Hauptsprache(s))
                        If GroupIDHauptsprache = "!" Then
                            Protokoll.WriteErrorEntry("Es gab einen Fehler beim Versuch die Ausprägung: '" & Ausprägung_Variante_StructSprache.Ausprägung(s) & "' der Sprache: " & KeySprache & " anzulegen.")
                            GoTo nächstesVariantenPaar
                        Else
                            Protokoll.WriteEntryProcedure("Die Ausprägung: " & Ausprägung_Variante_StructSprache.Ausprägung(s) & " für die Sprache: " & KeySprache & " wurde neu angelegt - AusprägungID: " & GroupIDHauptsprache, 10)
                        End If
                    Else
                        '' Ausprägung ist vorhanden - nur noch Variante ?
                    End If


                    ''Prüfen, ob es eine Variante in dieser Sprache gibt
                    LogText = "Prüfen, ob es eine Variante '" & Ausprägung_Variante_StructSprache.Variante(s) & "' in der Sprache: " & KeySprache & " schon gibt."
                    Protokoll.WriteEntry(LogText, 999)

                    '' VariantenHash_Sprache_Auspraegung_Variante füllen, damit es schneller geht
                    Key = KeySprache & "-" & Ausprägung_Variante_StructSprache.Ausprägung(s).ToLower & "-" & Ausprägung_Variante_StructSprache.Variante(s).ToLower

                    ' The combination cache for this language is checked before the join query,
                    ' exactly as in the main-language pass.
                    If VariantenHash_Sprache_Auspraegung_Variante.ContainsKey(Key) = True Then
                        '' Result über Hash holen
                        GroupOptionIDHauptsprache = VariantenHash_Sprache_Auspraegung_Variante.Item(Key).ToString
                    Else
                        ''Gibt es eine gleiche option_group und option auf Shopseite (ohne Sprachparameter ?)
                        Sql = "Select "
                        Sql = Sql & " Hex(`property_group_option_translation`.`property_group_option_id`) As `GroupOptionID`"
                        Sql = Sql & " FROM"
                        Sql = Sql & " `property_group_option`"
                        Sql = Sql & " INNER Join `property_group` ON (`property_group_option`.`property_group_id` = `property_group`.`id`)"
                        Sql = Sql & " INNER Join `property_group_option_translation` ON (`property_group_option`.`id` = `property_group_option_translation`.`property_group_option_id`)"
                        Sql = Sql & " INNER Join `property_group_translation` ON (`property_group`.`id` = `property_group_translation`.`property_group_id`)"
                        Sql = Sql & " WHERE"
                        ' Both translations must exist in this language under these names. An
                        ' option is found only after the group translation and the option
                        ' translation have both been written.
                        Sql = Sql & " `property_group_translation`.`language_id` = unhex('" & KeySprache & "') AND "
                        Sql = Sql & " `property_group_option_translation`.`language_id` = unhex('" & KeySprache & "') AND "
                        Sql = Sql & " `property_group_option_translation`.`name` = @property_group_option_translation_name AND "
                        Sql = Sql & " `property_group_translation`.`name` = @property_group_translation_name;"

                        ParameterHash.Clear()
                        ParameterHash.Add("@property_group_translation_name", Ausprägung_Variante_StructSprache.Ausprägung(s))
                        ParameterHash.Add("@property_group_option_translation_name", Ausprägung_Variante_StructSprache.Variante(s))

                        Protokoll.WriteEntry(Sql, 10)

                        GroupOptionIDHauptsprache = MySQLGetStringValue_With_Parameter(Sql, ParameterHash)

                        If GroupOptionIDHauptsprache <> "" Then
                            VariantenHash_Sprache_Auspraegung_Variante.Add(Key, GroupOptionIDHauptsprache)
                        End If
                    End If

                    ' The option name is patched as a translation onto the main-language option of
                    ' this slot, addressed through the main-language group ID. A failure skips
                    ' only this slot.
                    If GroupOptionIDHauptsprache = "" Then
                        '' Variante Anlegen bei fremder Sprache
                        '' mit der richtigen Ausprägung Ausprägung_Variante_StructSprache.Ausprägung
                        '' der Hauptsprache Ausprägunge zuordnen: VarianteArray_Hauptsprache(s)
                        GroupOptionIDHauptsprache = Shopware6_Property_VarianteInsertSprache(Ausprägung_Variante_StructSprache.Variante(s), KeySprache, AusprägungArray_Hauptsprache(s), VarianteArray_Hauptsprache(s))
                        If GroupOptionIDHauptsprache = "!" Then
                            Protokoll.WriteErrorEntry("Es gab einen Fehler beim Versuch die Variante: '" & Ausprägung_Variante_StructSprache.Variante(s) & "' der Sprache: " & KeySprache & " anzulegen.")
                            GoTo nächstesVariantenPaar
                        Else
                            Protokoll.WriteEntryProcedure("Die Variante: " & Ausprägung_Variante_StructSprache.Variante(s) & " für die Sprache: " & KeySprache & " wurde neu angelegt", 10)
                            If VariantenHash_Sprache_Auspraegung_Variante.ContainsKey(Key) = False Then
                                VariantenHash_Sprache_Auspraegung_Variante.Add(Key, GroupOptionIDHauptsprache)
                            End If

                        End If
                    Else
                        ''Variante ist vorhanden (die passende Ausprägung vorhanden) - weiter geht's
                    End If
' Failures in the second pass jump here, so they never change the return value, which depends only
' on the first pass.
nächstesVariantenPaar:

                Next
            End If
        Next

        '' in VarianteArray_Hauptsprache() stehen jetzt die VariantenIDs
        Var = ""
        ' Only non-empty slots are joined. For example, slot 1 "AB" and slot 3 "CD" give "AB,CD,",
        ' and the trailing comma is cut below. With no resolved slot the result is "".
        For s = 1 To 10
            If VarianteArray_Hauptsprache(s) <> "" Then
                Var = Var & VarianteArray_Hauptsprache(s) & ","
            End If
        Next

        ' Left cuts exactly the one trailing comma the loop always appends after the last ID.
        If Var.EndsWith(",") Then
            Var = Left(Var, Var.Length - 1)
        End If
        Protokoll.WriteEntry("(Shopware6_Ausprägung_und_Variante_Setzen) Rückgabewert: " & Var, 999)


        Protokoll.WriteEntry("Routine: Shopware6_Ausprägung_und_Variante_Setzen wird verlassen. Zeit hier: " & Zeitmessung.ElapsedMilliseconds.ToString & " ms", 10)



        ' A successful run returns here. The Fehler label below is reached only through GoTo from
        ' the main-language checks.
        Return Var
Fehler:

        Protokoll.WriteEntry("Routine: Shopware6_Ausprägung_und_Variante_Setzen wird mit einem Fehler verlassen. Zeit hier: " & Zeitmessung.ElapsedMilliseconds.ToString & " ms", 10)


        Return "!"
    End Function

    ''' <summary>
    ''' Es soll geprüft werden, ob beim Artikel die Ausprägungen/Varianten die richtigen sind.
    ''' </summary>
    ''' <param name="BPHauptArtID"></param>
    ''' <param name="Sprache_AusVar_Hash"></param>
    ''' <param name="OptionIDs"></param>
    ''' <returns></returns>
    Public Function Shopware6_Auspraegungen_am_Hauptartikel_Gegenprüfen(BPHauptArtID As String, Sprache_AusVar_Hash As Hashtable, OptionIDs As String) As Boolean
        ' Builds one SELECT for the product's configurator settings whose group, named in the main
        ' language, is not among the requested main-language group names. The matching rows are
        ' then deleted directly in the database. The method returns True when there is nothing to
        ' check or delete, and False when no group name is given or the query yields no table.
        Dim FBTableName As String = "product_configurator_setting"
        '' Sprache_AusVar_Hash enthält alle Sprache, diese Abfrage jedoch soll nur bei der Hauptsprache erfolgen - also Hash muss eingeschränkt werden.
        Dim WhereString As String
        Dim WherePart As String
        Dim s As Integer
        Dim Ausprägung_Variante_StructHauptsprache As Ausprägung_Variante_Struct
        Dim LogText As String = "Es wird geprüft, dass es nur diese Ausprägungen beim Artikel gibt:" & vbNewLine

        ' An empty Hashtable returns True without any query.
        If Sprache_AusVar_Hash.Count = 0 Then GoTo Exit_Function

        ' The SQL and the language match below both need the main language ID, so it is loaded
        ' from the program parameter when it is still empty.
        If HauptspracheID = "" Then
            HauptspracheID = FBGetProgrammParameter("HauptspracheID", FBProgramParameterType.STRING, "APPPARAMETER", Nothing).ToString
        End If

        ' Settings whose group has no main-language translation do not pass the language
        ' condition, so they are never selected for deletion.
        WhereString = " SELECT "
        WhereString = WhereString & "   hex(`product_configurator_setting`.`id`) AS `pcs_id`"
        WhereString = WhereString & " FROM"
        WhereString = WhereString & "  `product`"
        WhereString = WhereString & "  INNER JOIN `product_configurator_setting` ON (`product`.`id` = `product_configurator_setting`.`product_id`)"
        WhereString = WhereString & "  INNER JOIN `property_group_option` ON (`product_configurator_setting`.`property_group_option_id` = `property_group_option`.`id`)"
        WhereString = WhereString & "  INNER JOIN `property_group` ON (`property_group_option`.`property_group_id` = `property_group`.`id`)"
        WhereString = WhereString & "  INNER JOIN `property_group_translation` ON (`property_group_translation`.`property_group_id` = `property_group`.`id`)"
        WhereString = WhereString & " WHERE"
        WhereString = WhereString & " `product`.`id` = unhex('" & BPHauptArtID & "') AND "
        ' This fragment ends with "AND" followed by three spaces, not with " AND ". If no name is
        ' appended, the EndsWith check below fails and the method returns False.
        WhereString = WhereString & " `property_group_translation`.`language_id` = unhex('" & HauptspracheID & "') AND   "

        For Each oDE As DictionaryEntry In Sprache_AusVar_Hash
            ' Unlike the other routines here, this language match ignores case.
            If oDE.Key.ToString.ToLower = HauptspracheID.ToLower Then

                Ausprägung_Variante_StructHauptsprache = oDE.Value

                For s = 1 To 10
                    WherePart = Ausprägung_Variante_StructHauptsprache.Ausprägung(s)
                    If WherePart.Trim <> "" Then
                        ' The name is inlined as a literal, so backslashes are doubled and single
                        ' quotes doubled; "O'Neil" becomes 'O''Neil'. Both sides are compared in
                        ' upper case, so "farbe" also excludes a group named "Farbe".
                        WhereString = WhereString & " upper(`property_group_translation`.`name`) <> upper('" & WherePart.ToString.Trim.Replace("\", "\\").Replace("'", "''") & "') AND "
                        LogText = LogText & WherePart.ToString.Trim & vbNewLine
                    End If
                Next
            End If
        Next

        '' jetzt muss noch das letzte " AND " entfernt werden.
        If WhereString.EndsWith(" AND ") Then
            ' Removing four characters from the trailing " AND " leaves a single space, so the
            ' GROUP BY can follow directly.
            WhereString = Left(WhereString, WhereString.Length - 4)
        Else
            '' hier keine Ausprägungen und Varianten anzugeben ist auch nicht erlaubt.
            GoTo Fehler
        End If

        ' Grouping by the setting ID yields each configurator setting at most once, so each is
        ' deleted at most once.
        WhereString = WhereString & " GROUP BY"
        WhereString = WhereString & "   hex(`product_configurator_setting`.`id`)"

        MySQLFillDataset("pcs", 41, "", WhereString, "")

        ' A missing result table is treated as failure rather than as "nothing found".
        If IsNothing(MySQLDataset.Tables("pcs")) Then
            GoTo Fehler
        End If

        ' No surplus settings: the product already has only the requested groups, which counts as
        ' success.
        If MySQLDataset.Tables("pcs").Rows.Count = 0 Then
            '' Nichts zu tun - es gibt nichts zu überprüfen, also alles OK
            GoTo Exit_Function
        End If

        Protokoll.WriteEntryProcedure(LogText, 999)
        Protokoll.WriteEntryProcedure("Gegenprüfung: Es wurde festgestellt, dass es Ausprägungen beim Artikel gibt, die nicht mehr gewünscht werden.", 999)
        ' Each surplus setting is deleted by its ID directly in the shop table, not through the
        ' API.
        For Each oDR As DataRow In MySQLDataset.Tables("pcs").Rows
            WhereString = "delete from " & FBTableName & " where " & FBTableName & ".id=unhex('" & oDR.Item("pcs_id").ToString & "');"
            MySQLExecuteSQLNonQuery(WhereString, False)
        Next

        ' Disposing the result table is best effort; any exception is swallowed, and the result
        ' stays True.
        Try
            MySQLDataset.Tables("pcs").Dispose()
        Catch ex As Exception
        End Try

Exit_Function:
        Return True
Fehler:
        Return False
    End Function

    ''' <summary>
    ''' Die SpracheID und OptionIDs sind die IDs der Eigenschaften.
    ''' </summary>
    ''' <param name="Eigenschaft_Eigenschaftwert_Hash">HauptspracheID|Eigenschaft|Eigenschaftwert</param>
    Public Function Shopware6_Eigenschaft_und_Eigenschaftwert_Setzen_angepasst(Eigenschaft_Eigenschaftwert_Hash As Hashtable) As String
        ' Flattens each language's properties into numbered property/value pairs, one pair per
        ' "|"-separated value. It resolves or creates every main-language pair and records its
        ' group and option IDs by pair number. It then upserts each other language's pair number i
        ' as translations onto the IDs of main-language pair i. It returns the distinct
        ' main-language option IDs joined by commas, or "!" when the main language is missing.
        Dim LogText As String
        Dim PropertyOptionsidHashAus_allen_Sprachen As New HashSet(Of String)
        Dim PropertyGroupsIDhauptsprache As String
        Dim PropertyGroupOptionsIDhauptsprache As String
        ' Upper bound 1000 gives indices 0 to 1000. Position i holds the IDs of flattened
        ' main-language pair i, and index 0 stays unused.
        Dim PropertyGroupsIDhauptsprache_Array As String() = New String(1000) {}
        Dim PropertyGroupOptionsIDhauptsprache_Array As String() = New String(1000) {}
        Dim Sql As String
        Dim DictionaryEntry As DictionaryEntry
        Dim SpracheKey As String = ""
        Dim Eigenschaft_Eigenschaftwert_StructHauptsprache As Eigenschaft_Eigenschaftwert_Struct
        Dim Eigenschaft As String
        Dim Eigenschaftwert As String
        Dim Eigenschaft_Eigenschaftwert_StructSprache As Eigenschaft_Eigenschaftwert_Struct
        Dim Eigenschaft_Eigenschaftwert_StructVergleich As Eigenschaft_Eigenschaftwert_Struct
        Dim EigenschaftwertArray() As String
        Dim einzelnerEigenschaftwert As String
        Dim PropertyGroupsID As String
        Dim PropertyGroupOptionsID As String
        Dim ParameterHash As New Hashtable
        Dim Zeitmessung As Stopwatch = New Stopwatch

        ' The HashSet keeps each option ID only once, even when two pairs resolve to the same
        ' option.
        PropertyOptionsidHashAus_allen_Sprachen.Clear()
        Zeitmessung.Restart()

        '' die Daten die übergeben werden:
        '' HauptspracheID|Eigenschaft|Eigenschaftwert
        '' HauptspracheID|Eigenschaft|Eigenschaftwert1|Eigenschaftwert2... bei mehrere Eigenschaftwerte
        '' HauptsparacheID|Eigenschaft1|Eigenschaftwert1 ... bei mehreren Eigenschaften
        '' SpracheID|Eigenschaft|Eigenschaftwert
        '' SpracheID|Eigenschaft|Eigenschaftwert1|Eigenschaftwert2... bei mehrere Eigenschaftwerte
        '' SpracheID|Eigenschaft1|Eigenschaftwert1 ... bei mehreren Eigenschaften

        ''macht derzeit keinen Sinn mehrere Eigenschaften in eine Hashtable zu kippen - da die ja nicht sprachunabhängig ist ...

        ''In Eigenschaft_Eigenschaftwert_Hash steht pro Option (Ausprägung-Variante) ein Eintrag.
        ''Zu einer Sprache gibt es keine Translation bei Ausprägungen/Varianten, sondern nur bei Eigenschaft und Eigenschaft-Wert

        '' zunächst muss geprüft werden, dass sowohl die Hauptsprache als auch alle Zusatzsprachen die selbe Anzahl an Eigenschaften und Eigenschaftwerten haben.
        '' da die Eigenschaften ja sprachunabhängig sein müssen, muss als Erstes geprüft werden, ob die Eigenschaften und Eigenschaftwerte vorhanden sind.

        '' Daher zunächst die Prüfung ob es die Hauptsprache im Hash gibt - nur für die Hauptsprache gibt's ja auch immer Eigenschaften und Eigenschaftwerten.
        If Eigenschaft_Eigenschaftwert_Hash.ContainsKey(HauptspracheID) = False Then
            LogText = "Es sollen Eigenschaft und Eigenschaftwert geprüft werden - aber für die Hauptsprache sind keine Eigenschaft definiert. Eigenschaften für weitere Sprachen funktioniert nur, wenn auch die Hauptsprache Eigenschaften hat."
            Protokoll.WriteErrorEntry(LogText)
            GoTo Fehler
        Else
            '' es gibt die Hauptsprache - also zunächst erstmal alle Eigenschaften und Eigenschaftwerte anlegen ...

            Eigenschaft_Eigenschaftwert_StructHauptsprache = Eigenschaft_Eigenschaftwert_Hash.Item(HauptspracheID)

            '' es wird eine HashTable durchsucht. Ein Pärchen in der Hash-Table besteht aus HauptsprachenID und Eigenschaft_Eigenschaftwert_Struct
            '' Eigenschaft_Eigenschaftwert_Struct  ist eine Struktur, in der Eigenschaftsarray und Eigenschaftwertsarray enthalten sind.
            '' Eigenschaft_Eigenschaftwert_Hash
            ''    Hash HauptsprachenID
            ''        Eigenschaft_Eigenschaftwert_StructHauptsprache
            ''           Eigenschaft(Index)     - bsp. Material
            ''           Eigenschaftwert(Index) - bsp. Holz|Aluminium
            '' in der Hauptsprache darf nur eine Eigenschaft in Eigenschaft_Eigenschaftwert_StructHauptsprache.Eigenschaft(Index) stehen - diese wird dann gesucht.
            Dim Index As Integer = 1

            ''die eigenschaften wurden in eigenschaft and eigenschaftwert aufgesplittet
            ''die eigenschaftwerte wurden mithilfe des Trennzeichens '|' getrennt
            '' zuerst soll geprüft werden und die Eigenschaft-Eigenschaftswerte in die Datenbank eingetragen werden
            Dim x1, x2 As Integer
            Dim EigenschaftString As String
            Dim EigenschaftwertString As String
            ' These scratch arrays are filled first from the main language and refilled for each
            ' other language. Entries past the current language's count can still hold earlier
            ' values.
            Eigenschaft_Eigenschaftwert_StructVergleich.Eigenschaft = New String(1000) {}
            Eigenschaft_Eigenschaftwert_StructVergleich.Eigenschaftwert = New String(1000) {}
            ' x1 counts pairs starting at 1. After the loop it equals the number of pairs plus
            ' one.
            x1 = 1

            ' Indices 1 to 60 of the input struct are read, and an empty property name or value
            ' skips that index without using a pair number.
            For Index = 1 To 60

                EigenschaftString = Eigenschaft_Eigenschaftwert_StructHauptsprache.Eigenschaft(Index).Trim

                If EigenschaftString <> "" Then ''eigenschaftswerten werden für eigenschaften geprüft

                    EigenschaftwertString = Eigenschaft_Eigenschaftwert_StructHauptsprache.Eigenschaftwert(Index).Trim

                    If EigenschaftwertString <> "" Then ''nur die gefüllte eigenschaftswerte werden gesucht
                        ' Each value becomes its own pair. For example, Material with
                        ' "Holz|Aluminium" plus Farbe with "rot" gives pairs 1 Material/Holz, 2
                        ' Material/Aluminium and 3 Farbe/rot, leaving x1 at 4. An empty piece such
                        ' as in "Holz||Alu" still takes a number.
                        EigenschaftwertArray = EigenschaftwertString.Split("|"c)

                        For x2 = 0 To EigenschaftwertArray.Length - 1

                            einzelnerEigenschaftwert = EigenschaftwertArray(x2)
                            Eigenschaft_Eigenschaftwert_StructVergleich.Eigenschaft(x1) = EigenschaftString
                            Eigenschaft_Eigenschaftwert_StructVergleich.Eigenschaftwert(x1) = einzelnerEigenschaftwert
                            x1 = x1 + 1

                        Next

                    End If

                End If

            Next

            ' The loop runs up to x1 inclusive, one past the last pair. In the main language that
            ' slot is still Nothing and is skipped by the IsNothing test.
            Dim Maximum As Integer = x1

            For Index = 1 To Maximum
                '' Index entspricht der aktuellen Eigenschaft und dem Eigenschaftwert, sie werden in abstrahierten onjekten in der Hauptsprache geprüft.
                Eigenschaft = Eigenschaft_Eigenschaftwert_StructVergleich.Eigenschaft(Index)
                Eigenschaftwert = Eigenschaft_Eigenschaftwert_StructVergleich.Eigenschaftwert(Index)

                ' Pairs with an empty name or value are passed over, and their ID slots stay
                ' empty, so the same pair number is skipped for other languages as well.
                If Not IsNothing(Eigenschaft) AndAlso
                Eigenschaft <> "" AndAlso
                Not IsNothing(Eigenschaftwert) AndAlso
                Eigenschaftwert.Trim <> "" Then
                    ''Eigenschaft und Eigenschaftwert sind erst mal beide gefüllt, also von eigentlichem Interesse

                    LogText = Index.ToString & ". Eigenschaft: geprüft wird, ob es die Eigenschaft: '" & Eigenschaft & "' mit dem Eigenschaftwert: '" & Eigenschaftwert & "' in der Hauptsprache gibt."
                    Protokoll.WriteEntryProcedure(LogText, 10)

                    ''Abfrage ob es eine gleiche Eigenschaft (Property_Group) in der Hauptsprache auf Shopseite gibt
                    If Eigenschaft_Sprache_ID_Hash.ContainsKey(Eigenschaft.ToUpper & "@@@@" & HauptspracheID) Then
                        '' Result über Hash holen
                        ''Neu: für Eigenschaft/Sprache soll 'property_groupID' verwendet werden - die ID der Eigenschaft in der Spache
                        PropertyGroupsIDhauptsprache = Eigenschaft_Sprache_ID_Hash.Item(Eigenschaft.ToUpper & "@@@@" & HauptspracheID).ToString.Trim
                    Else
                        ' The group is looked up by its main-language name only. The cache key
                        ' upper-cases the property name, so Material and MATERIAL share one cache
                        ' entry.
                        Sql = "Select"
                        Sql = Sql & " Hex(`property_group_translation`.`property_group_id`) As `PropertyGroupID`"
                        Sql = Sql & " FROM"
                        Sql = Sql & " `property_group_translation`"
                        Sql = Sql & " WHERE"
                        Sql = Sql & " hex(`property_group_translation`.`language_id`) = '" & HauptspracheID & "' AND"
                        Sql = Sql & " `property_group_translation`.`name` = @property_group_translation_name ;"

                        ParameterHash.Clear()
                        ParameterHash.Add("@property_group_translation_name", Eigenschaft)
                        PropertyGroupsIDhauptsprache = MySQLGetStringValue_With_Parameter(Sql, ParameterHash).Trim

                        If PropertyGroupsIDhauptsprache <> "" Then
                            Eigenschaft_Sprache_ID_Hash.Add(Eigenschaft.ToUpper & "@@@@" & HauptspracheID, PropertyGroupsIDhauptsprache)
                        End If

                    End If

                    ' A missing group is created through the API. On "" or "!" the pair is
                    ' skipped, leaving its ID slots empty, and other languages later log an error
                    ' for that pair number.
                    If PropertyGroupsIDhauptsprache = "" Then
                        '' die Eigenschaft ist im Shopsystem noch nicht vorhanden - soll Sie angelegt werden ?
                        ''wenn die Eigenschaft noch nicht im Shop vorliegt, dann fügt sie die funktion Shopware6_Property_AusprägungInsert hinzu
                        PropertyGroupsIDhauptsprache = Shopware6_Property_AusprägungInsert(Eigenschaft)

                        If PropertyGroupsIDhauptsprache <> "" AndAlso PropertyGroupsIDhauptsprache <> "!" Then
                            Eigenschaft_Sprache_ID_Hash.Add(Eigenschaft.ToUpper & "@@@@" & HauptspracheID, PropertyGroupsIDhauptsprache)
                        Else
                            Protokoll.WriteErrorEntry("Es gab einen Fehler die Eigenschaft: " & Eigenschaft & " im Shop in der Standardsprache anzulegen.")
                            GoTo nächsteEigenschaftspaar
                        End If
                    Else
                        ''Eigenschaft (PropertyGroup) ist vorhanden, weiter ...
                    End If

                    ''Beide IDs in einem Array speichern - damit die anderen Sprachen angepasst werden können
                    '' ein Eintrag im Array entspricht dem Index bei einer zusammengehörenden Eigenschaft/Eigenschaftwert
                    ''die hinterlegten propertyIds in der Hauptsprache werden im Array gespeichert, dieser Array dient als Zugriff für die weiteren Sprachen
                    PropertyGroupsIDhauptsprache_Array(Index) = PropertyGroupsIDhauptsprache

                    ''Abfrage ob es eine variantenID (Option_Group_Option) in der Hauptsprache auf Shopseite gibt
                    If Eigenschaft_Eigenschaftwert_Sprache_GroupOptionID_Hash.ContainsKey(Eigenschaft & "@@@@" & Eigenschaftwert & "@@@@" & HauptspracheID) Then
                        '' Result über Hash holen
                        PropertyGroupOptionsIDhauptsprache = Eigenschaft_Eigenschaftwert_Sprache_GroupOptionID_Hash.Item(Eigenschaft & "@@@@" & Eigenschaftwert & "@@@@" & HauptspracheID).ToString.Trim
                    Else
                        ''wenn die Eigenschaft (PropertyGroup) schon vorhanden ist, fügt er den eigenschaftswert(PropertyGroupOption) hinzu
                        Sql = "Select"
                        ' Unlike the option lookup for variants, this query restricts the option
                        ' to the group just resolved, so equal value names in different groups
                        ' stay apart.
                        Sql = Sql & " Hex(`property_group_option_translation`.`property_group_option_id`) As `GroupOptionID`"
                        Sql = Sql & " FROM"
                        Sql = Sql & " `property_group_option`"
                        Sql = Sql & " INNER Join `property_group_option_translation` ON (`property_group_option`.`id` = `property_group_option_translation`.`property_group_option_id`)"
                        Sql = Sql & " WHERE"
                        Sql = Sql & " hex(`property_group_option_translation`.`language_id`) = '" & HauptspracheID & "' AND"
                        Sql = Sql & " `property_group_option_translation`.`name` = @property_group_option_translation_name  AND"
                        Sql = Sql & " HEX(`property_group_option`.`property_group_id`)='" & PropertyGroupsIDhauptsprache & "';"

                        ParameterHash.Clear()
                        ParameterHash.Add("@property_group_option_translation_name", Eigenschaftwert)
                        PropertyGroupOptionsIDhauptsprache = MySQLGetStringValue_With_Parameter(Sql, ParameterHash).Trim

                        If PropertyGroupOptionsIDhauptsprache <> "" Then
                            Eigenschaft_Eigenschaftwert_Sprache_GroupOptionID_Hash.Add(Eigenschaft & "@@@@" & Eigenschaftwert & "@@@@" & HauptspracheID, PropertyGroupOptionsIDhauptsprache)
                        Else
                            ' The option is created under the resolved group. The empty first
                            ' argument only appears in the helper's log text.
                            PropertyGroupOptionsIDhauptsprache = Shopware6_Property_VarianteInsert("", PropertyGroupsIDhauptsprache, Eigenschaftwert).Trim
                            ' Mapping "!" to "" lets the single empty check below handle both
                            ' failure forms.
                            If PropertyGroupOptionsIDhauptsprache = "!" Then PropertyGroupOptionsIDhauptsprache = ""
                            If PropertyGroupOptionsIDhauptsprache <> "" Then
                                Eigenschaft_Eigenschaftwert_Sprache_GroupOptionID_Hash.Add(Eigenschaft & "@@@@" & Eigenschaftwert & "@@@@" & HauptspracheID, PropertyGroupOptionsIDhauptsprache)
                            End If
                        End If
                    End If

                    ' Without an option ID the pair is neither added to the result nor recorded
                    ' for the other languages.
                    If PropertyGroupOptionsIDhauptsprache = "" Then
                        Protokoll.WriteErrorEntry("Es gab einen Fehler den Eigenschaftwert: " & Eigenschaftwert & " für die Eigenschaft: " & Eigenschaft & " im Shop in der Standardsprache anzulegen.")
                        GoTo nächsteEigenschaftspaar
                    End If

                    ''Sammelt alle ID der Eigenschaften in einem Hash_set- damit alle Eigenschaften aller Sprachen gesichert ist.
                    ''die Haupsprachenwert werden hier keine Probleme verursachen, da die IDs kein Wert bestätigen.
                    PropertyOptionsidHashAus_allen_Sprachen.Add(PropertyGroupOptionsIDhauptsprache)

                    ''Beide IDs in einem Array speichern - damit die anderen Sprachen angepasst werden können
                    PropertyGroupOptionsIDhauptsprache_Array(Index) = PropertyGroupOptionsIDhauptsprache

nächsteEigenschaftspaar:
                Else
                    ''hier soll nichts getan werden - dann sind Eigenschaft und Eigenschaftwert für den Index nicht gefüllt.
                End If
            Next

            '' jetzt soll geprüft werden, ob es diese Eigenschaften und Eigenschaftswerte für andere Sprachen vorhanden sind
            ''die Haupteigenschaftswerte wurden für die Datenbank gespeichert und setzen GroupOptionArray, GroupIDArray
            For Each DictionaryEntry In Eigenschaft_Eigenschaftwert_Hash
                ' The exact-case match excludes the main language, and every other key is handled
                ' as a language ID in the SQL.
                If DictionaryEntry.Key.ToString <> HauptspracheID Then

                    SpracheKey = DictionaryEntry.Key.ToString

                    ''die restlichen Eigenschaften werden in die Datenbank gepsiechert
                    Eigenschaft_Eigenschaftwert_StructSprache = DictionaryEntry.Value

                    '' die Eigenschaften und Eigenschaftwerte der Sprache genauso aufsplitten wie in der Hauptsprache
                    Dim EigenschaftwertArraySprache() As String
                    Dim x3 As Integer
                    ' Resetting x1 restarts the numbering, so this language's pair i is matched to
                    ' main-language pair i. The value order in each language must therefore follow
                    ' the main language; "Wood|Aluminium" translates "Holz|Aluminium", while
                    ' "Aluminium|Wood" would cross the translations.
                    x1 = 1

                    For Index = 1 To 60

                        EigenschaftString = Eigenschaft_Eigenschaftwert_StructSprache.Eigenschaft(Index).Trim

                        If EigenschaftString <> "" Then

                            EigenschaftwertString = Eigenschaft_Eigenschaftwert_StructSprache.Eigenschaftwert(Index).Trim

                            If EigenschaftwertString <> "" Then
                                EigenschaftwertArraySprache = EigenschaftwertString.Split("|"c)

                                For x3 = 0 To EigenschaftwertArraySprache.Length - 1

                                    einzelnerEigenschaftwert = EigenschaftwertArraySprache(x3)
                                    Eigenschaft_Eigenschaftwert_StructVergleich.Eigenschaft(x1) = EigenschaftString
                                    Eigenschaft_Eigenschaftwert_StructVergleich.Eigenschaftwert(x1) = einzelnerEigenschaftwert
                                    x1 = x1 + 1

                                Next

                            End If

                        End If

                    Next

                    ' The loop below stops at MaximumSprache - 1, the last pair of this language,
                    ' so leftover entries from longer languages are not read.
                    Dim MaximumSprache As Integer = x1
                    Dim Index_Eigenschaft As Integer

                    '' in der gefundenen Translation nach Property-Group (Eigenschaft) und Property-Group-Option (Eigenschaftwert) suchen
                    For Index_Eigenschaft = 1 To MaximumSprache - 1
                        ''Die Eigenschaft und der Eigenschaftwert in dieser Sprache
                        Eigenschaft = Eigenschaft_Eigenschaftwert_StructVergleich.Eigenschaft(Index_Eigenschaft)
                        Eigenschaftwert = Eigenschaft_Eigenschaftwert_StructVergleich.Eigenschaftwert(Index_Eigenschaft)

                        If Not IsNothing(Eigenschaft) AndAlso
                        Eigenschaft <> "" AndAlso
                        Not IsNothing(Eigenschaftwert) AndAlso
                        Eigenschaftwert.Trim <> "" Then
                            ''für den Index sind sowohl Eigenschaft als auch Eigenschaftwert in der Sprache vorhanden

                            LogText = Index_Eigenschaft.ToString & ". Spracheeigenschaft: geprüft wird, ob es die Eigenschaft: '" & Eigenschaft & "' mit dem Eigenschaftwert: '" & Eigenschaftwert & "' in der Sprache: " & SpracheKey & " gibt."
                            Protokoll.WriteEntryProcedure(LogText, 10)

                            Try
                                ' A failed array read is turned into an empty ID, which is then
                                ' logged and the pair skipped.
                                PropertyGroupsID = PropertyGroupsIDhauptsprache_Array(Index_Eigenschaft)
                            Catch
                                PropertyGroupsID = ""
                            End Try

                            If PropertyGroupsID = "" Then
                                LogText = "Es gab ein Problem zur Eigenschaft: " & Eigenschaft & " (in einer anderen Sprache) die richtige ID zu erkennen (erkannte ID ist leer, das darf nicht sein). Diese Eigenschaft wird nicht geprüft."
                                Protokoll.WriteErrorEntry(LogText)
                                GoTo nächsteEigenschaft
                            End If

                            ' When the row already exists, only the name is replaced and
                            ' created_at keeps its earlier value. A property with several values
                            ' gets this upsert once per value, each time with the same name.
                            Sql = "INSERT INTO property_group_translation (property_group_id,language_id, `name`,created_at)"
                            Sql = Sql & " VALUES (unhex('" & PropertyGroupsID & "'),unhex('" & SpracheKey & "'), @property_group_translation_name,now())"
                            Sql = Sql & " ON DUPLICATE KEY UPDATE"
                            Sql = Sql & " `property_group_translation`.`name` = VALUES(`name`),"
                            Sql = Sql & " created_at=created_at;"
                            ParameterHash.Clear()
                            ParameterHash.Add("@property_group_translation_name", Eigenschaft)
                            ' The statement runs through the string helper only for its effect,
                            ' and its return value is ignored.
                            MySQLGetStringValue_With_Parameter(Sql, ParameterHash)

                            '' jetzt die Eigenschaftswerte in die Datenbank eintragen - es wird vorausgesetzt dass Index so übereinstimmt wie in der Hauptsprache - es wird auch nicht geprüft ob alle Eigenschaftswerte in der Hauptsprache eine Übersetzung haben.
                            Try
                                PropertyGroupOptionsID = PropertyGroupOptionsIDhauptsprache_Array(Index_Eigenschaft)
                            Catch
                                PropertyGroupOptionsID = ""
                            End Try

                            If PropertyGroupOptionsID = "" Then
                                LogText = "Es gab ein Problem zum Eigenschaftwert: " & Eigenschaftwert & " (in einer anderen Sprache) die richtige ID zu erkennen (erkannte ID ist leer, das darf nicht sein). Dieser Eigenschaftwert wird nicht geprüft."
                                Protokoll.WriteErrorEntry(LogText)
                                GoTo nächsteEigenschaft
                            End If

                            ' The option translation is upserted the same way, keyed by the
                            ' main-language option ID of the same pair number.
                            Sql = "INSERT INTO property_group_option_translation (property_group_option_id,language_id, `name`,created_at)"
                            Sql = Sql & " VALUES (unhex('" & PropertyGroupOptionsID & "'),unhex('" & SpracheKey & "'), @property_group_option_translation_name,now())"
                            Sql = Sql & " ON DUPLICATE KEY UPDATE"
                            Sql = Sql & " `property_group_option_translation`.`name` = VALUES(`name`),"
                            Sql = Sql & " created_at=created_at;"
                            ParameterHash.Clear()
                            ParameterHash.Add("@property_group_option_translation_name", Eigenschaftwert)
                            MySQLGetStringValue_With_Parameter(Sql, ParameterHash)

nächsteEigenschaft:
                        End If


                    Next

                End If

            Next

        End If

        Protokoll.WriteEntry("Routine: Shopware6_Eigenschaft_und_Eigenschaftwert_Setzen wird verlassen. Zeit hier: " & Zeitmessung.ElapsedMilliseconds.ToString & " ms", 10)

        ' Returns the IDs in the HashSet's enumeration order. With no resolved pair the result is
        ' "", which callers can tell apart from the "!" error value.
        Return String.Join(",", PropertyOptionsidHashAus_allen_Sprachen)

Fehler:

        Protokoll.WriteEntry("Routine: Shopware6_Eigenschaft_und_Eigenschaftwert_Setzen wird mit einem Fehler verlassen. Zeit hier: " & Zeitmessung.ElapsedMilliseconds.ToString & " ms", 10)

        Return "!"
    End Function


    ''' <summary>
    ''' Eine Ausprägung/Variante wird vom Artikel entfernt (nicht löschen - nur Beziehung)
    ''' </summary>
    ''' <param name="ArtikelID"></param>
    ''' <param name="PropertyID">Die GroupOptionID</param>
    Public Function Shopware6_Property_Delete_beim_Artikel(ArtikelID As String, PropertyID As String) As String
        ' Removes one property assignment from a product through a DELETE on the product's
        ' properties association. It returns "" when the shop confirms the removal or reports the
        ' assignment as not found, and "!" otherwise.
        Dim ResultString, LogText As String
        Dim APICommand As String
        Dim RetryCounter As Integer = 0
        Dim x As Integer
        Dim ShopAdresse As String = FBHashGetProgrammParameter("SHOPADRESSE", FBProgramParameterType.STRING).ToString
        Dim ShopAbsoluteAdresse As String = ExtractAbsolutePathfromURL(ShopAdresse)

        Protokoll.WriteEntry("Shopware6_Property_Delete_beim_Artikel wurde aufgerufen. ArtikelID: " & ArtikelID & " - PropertyID: " & PropertyID, 10)

        ' Each attempt first refreshes the access token and passes the attempt number along. At
        ' most three attempts are made.
        While RetryCounter < 3

            If Shopware6_APIGetAccessToken(RetryCounter) = False Then

                LogText = "(Shopware6_Property_Delete): Ein Fehler ist aufgetreten beim Versuch einen API Zugriffstoken zu bekommen."
                GoTo Fehler
            End If

            ' Wie schaut denn der API-Befehl für Löschen aus:
            APICommand = ShopAbsoluteAdresse & "/api" & SWApiVersion & "/product/" & ArtikelID.ToLower & "/properties/" & PropertyID.ToLower

            Protokoll.WriteEntry("Shopware6_Property_Delete_beim_Artikel:" & APICommand, 10)
            ' The lock lets one thread at a time check the busy flag. If the flag stays set, the
            ' thread sleeps 0, 1, 2 up to 499 ms, about 125 seconds in total, and then takes the
            ' flag anyway.
            SyncLock REST_EXECUTE_Lock
                For x = 0 To 499
                    If Not REST_EXECUTE Then Exit For
                    System.Threading.Thread.Sleep(x)
                Next
                REST_EXECUTE = True
            End SyncLock
            ' ChilkatRest is shared between all routines here. The language header left by an
            ' earlier call is removed so this request carries none.
            ChilkatRest.AddHeader("Content-Type", "application/json")
            ChilkatRest.AddHeader("Accept", "application/vnd.api+json")
            ChilkatRest.RemoveHeader("sw-language-id")

            ResultString = ChilkatRest.FullRequestNoBody("DELETE", APICommand)

            ' The busy flag is released right after the request and outside the lock, so the next
            ' waiting call can proceed.
            REST_EXECUTE = False

            ' When the error check returns False the loop ends. Otherwise the attempt counter
            ' rises and the request is repeated.
            If ChilkatRest_CheckLastErrors(ChilkatRest.LastErrorText, RetryCounter) = False Then Exit While

            RetryCounter = RetryCounter + 1
        End While


        ' An empty body or a not-found message both count as success, so removing an assignment
        ' that is already gone does not fail.
        If ChilkatRest.LastMethodSuccess AndAlso (ResultString = "" OrElse (ResultString.ToLower.Contains("not found") Or ResultString.ToUpper.Contains("RESOURCE_NOT_FOUND"))) Then
            GoTo Finish
        Else
            LogText = "Fehler beim Löschen einer Eigenschaftzuordnung (RESPONSE erhalten): " & vbNewLine
            LogText = LogText & "Request: " & "(DELETE) " & APICommand & vbNewLine
            LogText = LogText & "Response: " & ResultString & vbNewLine
            LogText = LogText & ChilkatRest.LastErrorText
            GoTo Fehler
        End If


Finish:

        Return ""
Fehler:
        Protokoll.WriteErrorEntry("Shopware6_Property_Delete:" & LogText)
        Return "!"
    End Function

    '''<summary>
    ''' Eine neue Ausprägung(Property) wird in Shopware angelegt
    '''</summary>
    '''<param name="Ausprägung">Der Name der neuen Ausprägung</param>
    '''<returns>PropertyID oder "!" im Fehlerfall</returns>
    Public Function Shopware6_Property_AusprägungInsert(ByVal Ausprägung As String) As String
        '''{
        '''  "displayType": "text",
        '''  "id": "1c67324c80b547e19733ab673fd1fe8a",
        '''  "name": "neu",
        '''  "position": 1,
        '''  "sortingType": "alphanumeric"
        '''}
        Dim JsonObject As New Chilkat.JsonObject

        ' Creates a new property group with a locally generated ID and the given name, posted
        ' under the main language. On success it returns that ID, so no response parsing is
        ' needed; on failure it returns "!".
        Dim APICommand As String
        Dim Erfolg As Boolean
        Dim ResponsJSON As New Chilkat.StringBuilder
        Dim RequestString As New Chilkat.StringBuilder
        Dim LogText As String
        Dim UUID As Guid
        Dim PropertyID As String
        Dim x As Integer
        Dim RetryCounter As Integer = 0
        Dim ShopAdresse As String = FBHashGetProgrammParameter("SHOPADRESSE", FBProgramParameterType.STRING).ToString
        Dim ShopAbsoluteAdresse As String = ExtractAbsolutePathfromURL(ShopAdresse)

        Protokoll.WriteEntry("Routine: Shopware6_Property_AusprägungInsert wurde aufgerufen mit Ausprägung: " & Ausprägung, 10)

        ' Für ein Update ist die ID des Bereichs zu ermitteln.
        UUID = Guid.NewGuid
        ' The GUID text loses its four hyphens, turning 36 characters into the 32 hex characters
        ' used as the shop ID.
        PropertyID = UUID.ToString
        PropertyID = PropertyID.Replace("-", "")

        While RetryCounter < 3

            If Shopware6_APIGetAccessToken(RetryCounter) = False Then

                LogText = "Ausprägung Insert: Ein Fehler ist aufgetreten beim Versuch einen API Zugriffstoken zu bekommen."
                GoTo Fehler
            End If

            ' The body is rebuilt on every attempt. The same ID is sent each time, so a repeated
            ' post refers to the same group.
            RequestString.Clear()

            JsonObject.Clear()
            JsonObject.AddStringAt(-1, "displayType", "text")
            JsonObject.AddStringAt(-1, "id", PropertyID.ToLower)
            JsonObject.AddStringAt(-1, "name", Ausprägung)
            JsonObject.AddIntAt(-1, "position", 1)
            JsonObject.AddStringAt(-1, "sortingType", "alphanumeric")
            RequestString.Clear()
            JsonObject.EmitSb(RequestString)

            APICommand = ShopAbsoluteAdresse & "/api" & SWApiVersion & "/property-group"
            Protokoll.WriteEntry("Shopware6_Property_AusprägungInsert:" & APICommand & vbNewLine & RequestString.ToString, 10)
            SyncLock REST_EXECUTE_Lock
                For x = 0 To 499
                    If Not REST_EXECUTE Then Exit For
                    System.Threading.Thread.Sleep(x)
                Next
                REST_EXECUTE = True
            End SyncLock
            ChilkatRest.AddHeader("Accept", "application/vnd.api+json")
            ChilkatRest.AddHeader("Content-Type", "application/json")
            ' The main-language header makes the given name the main-language translation of the
            ' new group.
            ChilkatRest.AddHeader("sw-language-id", HauptspracheID)
            Erfolg = ChilkatRest.FullRequestSb("POST", APICommand, RequestString, ResponsJSON)
            REST_EXECUTE = False

            ' An invalid or missing token only counts up the attempts and retries at once,
            ' skipping the general error check, until three attempts are used.
            If ResponsJSON.ToString.ToLower.Contains("access token is invalid") = True Or ResponsJSON.ToString.ToLower.Contains("authorization required") Then
                RetryCounter = RetryCounter + 1
                If RetryCounter < 3 Then Continue While
            End If
            ' False from the error check ends the loop. Otherwise the counter rises and the loop
            ' stops at three.
            If ChilkatRest_CheckLastErrors(ChilkatRest.LastErrorText, RetryCounter) = False Then Exit While

            RetryCounter = RetryCounter + 1
            If RetryCounter >= 3 Then Exit While
        End While


        ' A request that failed at the transport level is logged with request, response and the
        ' Chilkat error text.
        If Erfolg = False Then
            LogText = "Fehler beim Anlegen einer Eigenschaft (Ausprägung) (APISUCCESS): " & vbNewLine
            LogText = LogText & "Request: " & RequestString.ToString & vbNewLine
            LogText = LogText & "Response: " & ResponsJSON.ToString & vbNewLine
            LogText = LogText & "Post: " & ShopAbsoluteAdresse & "/api" & SWApiVersion & "/property-group" & vbNewLine
            LogText = LogText & ChilkatRest.LastErrorText
            GoTo Fehler
        ElseIf ResponsJSON.ToString.Trim <> "" Then
            LogText = "Fehler beim Anlegen einer Eigenschaft (Ausprägung) (RESPONSE erhalten): " & vbNewLine
            LogText = LogText & "Request: " & RequestString.ToString & vbNewLine
            LogText = LogText & Shopware6_API_CheckResponseBody(ResponsJSON.ToString)
            LogText = LogText & "Response: " & ResponsJSON.ToString & vbNewLine
            LogText = LogText & "Post: " & ShopAbsoluteAdresse & "/api" & SWApiVersion & "/property-group" & vbNewLine
            LogText = LogText & ChilkatRest.LastErrorText
            GoTo Fehler
        End If


Finish:
        ' Returns the ID generated above, which the callers cache and use as the group ID.
        Return PropertyID
Fehler:
        Protokoll.WriteErrorEntry("Shopware6_Property_AusprägungInsert:" & LogText)
        Return "!"
    End Function

    '''<summary>
    ''' Eine neue Ausprägung wird in Shopware in einer Fremdsprache angelegt
    '''</summary>
    '''<param name="Ausprägung">Der Name der neuen Ausprägung</param>
    '''<param name="SpracheID">Die ID der fremden Sprache</param>
    '''<param name="HauptspracheAusprägungID">Die ID der Ausprägung in der Hauptsprache</param>
    '''<returns>PropertyID "" oder "!" im Fehlerfall</returns>
    '''<remarks>Eine Übersetzung kann nur angelegt werden, wenn es die Ausprägng in der Hauptsprache bereits gibt</remarks>
    Public Function Shopware6_Property_AusprägungInsertSprache(ByVal Ausprägung As String, SpracheID As String, HauptspracheAusprägungID As String) As String
        '''{
        '''  "displayType": "text",
        '''  "id": "1c67324c80b547e19733ab673fd1fe8a",
        '''  "name": "neu",
        '''  "position": 1,
        '''  "sortingType": "alphanumeric"
        '''}
        Dim JsonObject As New Chilkat.JsonObject

        ' Writes the name as a translation onto an existing group by patching the main-language
        ' group ID under another language header. It returns "" on success, not an ID, or "!" on
        ' failure.
        Dim success As Boolean
        Dim APICommand As String
        Dim ResponsJSON As New Chilkat.StringBuilder
        Dim RequestString As New Chilkat.StringBuilder
        Dim LogText As String
        Dim x As Integer
        Dim RetryCounter As Integer = 0
        Dim ShopAdresse As String = FBHashGetProgrammParameter("SHOPADRESSE", FBProgramParameterType.STRING).ToString
        Dim ShopAbsoluteAdresse As String = ExtractAbsolutePathfromURL(ShopAdresse)

        Protokoll.WriteEntry("Routine: Shopware6_Property_AusprägungInsertSprache wurde aufgerufen mit Ausprägung: " & Ausprägung & " - Sprache: " & SpracheID & " - HauptspracheausprägungID: " & HauptspracheAusprägungID, 10)

        While RetryCounter < 3

            If Shopware6_APIGetAccessToken(RetryCounter) = False Then

                LogText = "Ausprägung Insert Sprache: Ein Fehler ist aufgetreten beim Versuch einen API Zugriffstoken zu bekommen."
                GoTo Fehler
            End If

            RequestString.Clear()
            JsonObject.Clear()
            ' The body carries only the name, so the other fields of the group stay as they are.
            JsonObject.AddStringAt(-1, "name", Ausprägung)
            RequestString.Clear()
            JsonObject.EmitSb(RequestString)

            APICommand = ShopAbsoluteAdresse & "/api" & SWApiVersion & "/property-group/" & HauptspracheAusprägungID.ToLower
            Protokoll.WriteEntry("Shopware6_Property_AusprägungInsertSprache:" & APICommand & vbNewLine & RequestString.ToString, 10)
            SyncLock REST_EXECUTE_Lock
                For x = 0 To 499
                    If Not REST_EXECUTE Then Exit For
                    System.Threading.Thread.Sleep(x)
                Next
                REST_EXECUTE = True
            End SyncLock
            ChilkatRest.AddHeader("Accept", "application/vnd.api+json")
            ChilkatRest.AddHeader("Content-Type", "application/json")
            ' The language header decides which translation of the group receives the name.
            ChilkatRest.AddHeader("sw-language-id", SpracheID.ToLower)
            success = ChilkatRest.FullRequestSb("PATCH", APICommand, RequestString, ResponsJSON)
            REST_EXECUTE = False

            If ResponsJSON.ToString.ToLower.Contains("access token is invalid") = True Or ResponsJSON.ToString.ToLower.Contains("authorization required") Then
                RetryCounter = RetryCounter + 1
                If RetryCounter < 3 Then Continue While
            End If
            If ChilkatRest_CheckLastErrors(ChilkatRest.LastErrorText, RetryCounter) = False Then Exit While

            RetryCounter = RetryCounter + 1
            If RetryCounter >= 3 Then Exit While
        End While


        If success = False Then
            LogText = "Fehler beim Anlegen einer Eigenschaft (Ausprägung Sprache) (APISUCCESS): " & vbNewLine
            LogText = LogText & "Request: " & RequestString.ToString & vbNewLine
            LogText = LogText & "Response: " & ResponsJSON.ToString & vbNewLine
            LogText = LogText & "Patch: " & ShopAbsoluteAdresse & "/api" & SWApiVersion & "/property-group/" & HauptspracheAusprägungID & vbNewLine
            LogText = LogText & ChilkatRest.LastErrorText
            GoTo Fehler
        ElseIf ResponsJSON.ToString.Trim <> "" Then
            LogText = "Fehler beim Anlegen einer Eigenschaft (Ausprägung Sprache) (RESPONSE erhalten): " & vbNewLine
            LogText = LogText & "Request: " & RequestString.ToString & vbNewLine
            LogText = LogText & Shopware6_API_CheckResponseBody(ResponsJSON.ToString)
            LogText = LogText & "Response: " & ResponsJSON.ToString & vbNewLine
            LogText = LogText & "Patch: " & ShopAbsoluteAdresse & "/api" & SWApiVersion & "/property-group/" & HauptspracheAusprägungID.ToLower & vbNewLine
            LogText = LogText & ChilkatRest.LastErrorText
            GoTo Fehler
        End If

Finish:
        ' Success yields an empty string. Callers can test only for "!", not for a returned ID.
        Return ""
Fehler:
        Protokoll.WriteErrorEntry("Shopware6_Property_AusprägungInsertSprache:" & LogText)
        Return "!"
    End Function

    ''' <summary>
    ''' Eine neue Variante wird in Shopware angelegt.
    ''' Funkiton holt für die Ausprägung eine ID, die auch hier wieder der Hauptsprache entsprechen mus.
    ''' </summary>
    ''' <param name="Ausprägung">group_optiosID und group_id</param>
    ''' <param name="AusprägungID"></param>
    ''' <param name="Variante"></param>
    ''' <returns></returns>
    Public Function Shopware6_Property_VarianteInsert(ByVal Ausprägung As String, ByVal AusprägungID As String, Variante As String) As String
        '''{
        '''   "property_group_id": "7e33ccb9b12a42beaeb172c924f0cd28",
        '''  "displayType": "text",
        '''  "id": "1c67324c80b547e19733ab673fd1fe8a",
        '''  "name": "neu",
        '''  "position": 1,
        '''  "sortingType": "alphanumeric"
        ''' }
        Dim JsonObject As New Chilkat.JsonObject

        ' Creates a new option under the given group through the group's options association,
        ' using a locally generated ID and the main-language header. It returns that ID, or "!" on
        ' failure. The group name parameter appears only in log text.
        Dim APICommand As String
        Dim Erfolg As Boolean
        Dim ResponsJSON As New Chilkat.StringBuilder
        Dim RequestString As New Chilkat.StringBuilder
        Dim LogText As String
        Dim x As Integer
        Dim UUID As Guid
        Dim AuspraegungVariante_ID As String
        Dim RetryCounter As Integer = 0
        Dim ShopAdresse As String = FBHashGetProgrammParameter("SHOPADRESSE", FBProgramParameterType.STRING).ToString
        Dim ShopAbsoluteAdresse As String = ExtractAbsolutePathfromURL(ShopAdresse)

        Protokoll.WriteEntry("Routine: Shopware6_Property_VarianteInsert wurde aufgerufen mit Ausprägung: " & Ausprägung & " - ID:" & AusprägungID & " - Variante:" & Variante, 10)


        ' Für ein Update ist die ID des Bereichs zu ermitteln.
        UUID = Guid.NewGuid
        AuspraegungVariante_ID = UUID.ToString
        AuspraegungVariante_ID = AuspraegungVariante_ID.Replace("-", "")

        While RetryCounter < 3

            If Shopware6_APIGetAccessToken(RetryCounter) = False Then

                LogText = "Variante Insert: Ein Fehler ist aufgetreten beim Versuch einen API Zugriffstoken zu bekommen."
                GoTo Fehler
            End If

            RequestString.Clear()
            JsonObject.Clear()
            ' The generated ID is sent in lower case, while the returned string is the same GUID
            ' text without hyphens.
            JsonObject.AddStringAt(-1, "id", AuspraegungVariante_ID.ToLower)
            JsonObject.AddStringAt(-1, "name", Variante)
            RequestString.Clear()
            JsonObject.EmitSb(RequestString)

            ' Posting to the group's options endpoint attaches the new option to that group.
            APICommand = ShopAbsoluteAdresse & "/api" & SWApiVersion & "/property-group" & "/" & AusprägungID.ToLower & "/options"
            Protokoll.WriteEntry("Shopware6_Property_VarianteInsert:" & APICommand & vbNewLine & RequestString.ToString, 10)
            SyncLock REST_EXECUTE_Lock
                For x = 0 To 499
                    If Not REST_EXECUTE Then Exit For
                    System.Threading.Thread.Sleep(x)
                Next
                REST_EXECUTE = True
            End SyncLock
            ChilkatRest.AddHeader("Accept", "application/vnd.api+json")
            ChilkatRest.AddHeader("Content-Type", "application/json")
            ChilkatRest.AddHeader("sw-language-id", HauptspracheID)
            Erfolg = ChilkatRest.FullRequestSb("POST", APICommand, RequestString, ResponsJSON)
            REST_EXECUTE = False


            If ResponsJSON.ToString.ToLower.Contains("access token is invalid") = True Or ResponsJSON.ToString.ToLower.Contains("authorization required") Then
                RetryCounter = RetryCounter + 1
                If RetryCounter < 3 Then Continue While
            End If
            If ChilkatRest_CheckLastErrors(ChilkatRest.LastErrorText, RetryCounter) = False Then Exit While

            RetryCounter = RetryCounter + 1
            If RetryCounter >= 3 Then Exit While
        End While


        If Erfolg = False Then
            LogText = "Fehler beim Anlegen eines Eigenschaftwertes (Variante) (APISUCCESS): " & Variante & vbNewLine
            LogText = LogText & "Request: " & RequestString.ToString & vbNewLine
            LogText = LogText & "Response: " & ResponsJSON.ToString & vbNewLine
            LogText = LogText & "Post: " & ShopAbsoluteAdresse & "/api" & SWApiVersion & "/property-group" & "/" & AusprägungID & "/options" & vbNewLine
            LogText = LogText & "Ausprägung: " & Ausprägung & " - Variante: " & Variante & vbNewLine
            LogText = LogText & ChilkatRest.LastErrorText
            GoTo Fehler
        ElseIf ResponsJSON.ToString.Trim <> "" Then
            LogText = "Fehler beim Anlegen eine Eigenschaftwertes (Variante) (RESPONSE erhalten): " & Variante & vbNewLine
            LogText = LogText & "Request: " & RequestString.ToString & vbNewLine
            LogText = LogText & Shopware6_API_CheckResponseBody(ResponsJSON.ToString)
            LogText = LogText & "Response: " & ResponsJSON.ToString & vbNewLine
            LogText = LogText & "Post: " & ShopAbsoluteAdresse & "/api" & SWApiVersion & "/property-group" & "/" & AusprägungID & "/options" & vbNewLine
            LogText = LogText & "Ausprägung: " & Ausprägung & " - Variante: " & Variante & vbNewLine
            LogText = LogText & ChilkatRest.LastErrorText
            GoTo Fehler
        End If


Finish:
        ' Callers use this returned ID as the option ID and cache it.
        Return AuspraegungVariante_ID
Fehler:
        Protokoll.WriteErrorEntry("Shopware6_Property_VarianteInsert:" & LogText)
        Return "!"
    End Function

    ''' <summary>
    ''' Writes a translated option name by patching the existing option, addressed as main-language
    ''' group ID plus main-language option ID, under the given language header. It returns "" on
    ''' success or "!" on failure.
    ''' </summary>
    Public Function Shopware6_Property_VarianteInsertSprache(ByVal Variante As String, ByVal SpracheID As String, ByVal AusprägungHauptspracheID As String, VarianteHauptspracheID As String) As String
        Dim JsonObject As New Chilkat.JsonObject

        Dim success As Boolean
        Dim APICommand As String
        Dim ResponsJSON As New Chilkat.StringBuilder
        Dim RequestString As New Chilkat.StringBuilder
        Dim LogText As String
        Dim x As Integer
        Dim ParameterHash As New Hashtable
        Dim RetryCounter As Integer = 0
        Dim ShopAdresse As String = FBHashGetProgrammParameter("SHOPADRESSE", FBProgramParameterType.STRING).ToString
        Dim ShopAbsoluteAdresse As String = ExtractAbsolutePathfromURL(ShopAdresse)

        Protokoll.WriteEntry("Routine: Shopware6_Property_VarianteInsertSprache wurde aufgerufen mit Variante: " & Variante & " - Sprache: " & SpracheID & " - Hauptsprache:" & AusprägungHauptspracheID & " und VariantehauptspracheID:" & VarianteHauptspracheID, 10)

        While RetryCounter < 3

            If Shopware6_APIGetAccessToken(RetryCounter) = False Then

                LogText = "Variante Insert Sprache: Ein Fehler ist aufgetreten beim Versuch einen API Zugriffstoken zu bekommen."
                GoTo Fehler
            End If

            RequestString.Clear()
            JsonObject.Clear()
            JsonObject.AddStringAt(-1, "name", Variante)
            RequestString.Clear()
            JsonObject.EmitSb(RequestString)

            ' Both IDs must be main-language IDs of an existing group and option. The translation
            ' in this language is then created or replaced by the name in the body.
            APICommand = ShopAbsoluteAdresse & "/api" & SWApiVersion & "/property-group/" & AusprägungHauptspracheID.ToLower & "/options/" & VarianteHauptspracheID.ToLower
            Protokoll.WriteEntry("Shopware6_Property_VarianteInsertSprache:" & APICommand & vbNewLine & RequestString.ToString, 10)
            SyncLock REST_EXECUTE_Lock
                For x = 0 To 499
                    If Not REST_EXECUTE Then Exit For
                    System.Threading.Thread.Sleep(x)
                Next
                REST_EXECUTE = True
            End SyncLock
            ChilkatRest.AddHeader("Accept", "application/vnd.api+json")
            ChilkatRest.AddHeader("Content-Type", "application/json")
            ' The language ID is sent as given here, while the group variant of this call
            ' lower-cases it.
            ChilkatRest.AddHeader("sw-language-id", SpracheID)
            success = ChilkatRest.FullRequestSb("PATCH", APICommand, RequestString, ResponsJSON)
            REST_EXECUTE = False

            If ResponsJSON.ToString.ToLower.Contains("access token is invalid") = True Or ResponsJSON.ToString.ToLower.Contains("authorization required") Then
                RetryCounter = RetryCounter + 1
                If RetryCounter < 3 Then Continue While
            End If
            If ChilkatRest_CheckLastErrors(ChilkatRest.LastErrorText, RetryCounter) = False Then Exit While

            RetryCounter = RetryCounter + 1
            If RetryCounter >= 3 Then Exit While
        End While


        If success = False Then
            LogText = "Fehler beim Anlegen einer Eigenschaft (Variante in Sprache) (APISUCCESS): " & Variante & " / " & SpracheID & vbNewLine
            LogText = LogText & "Request: " & RequestString.ToString & vbNewLine
            LogText = LogText & "Response: " & ResponsJSON.ToString & vbNewLine
            LogText = LogText & "Patch: " & APICommand & vbNewLine
            LogText = LogText & "Variante: " & Variante & vbNewLine
            LogText = LogText & ChilkatRest.LastErrorText
            GoTo Fehler
        ElseIf ResponsJSON.ToString.Trim <> "" Then

            LogText = "Fehler beim Anlegen einer Eigenschaft (Variante in Sprache) (RESPONSE erhalten): " & Variante & " / " & SpracheID & vbNewLine
            LogText = LogText & "Request: " & RequestString.ToString & vbNewLine
            LogText = LogText & Shopware6_API_CheckResponseBody(ResponsJSON.ToString)
            LogText = LogText & "Response: " & ResponsJSON.ToString & vbNewLine
            LogText = LogText & "Patch: " & APICommand & vbNewLine
            LogText = LogText & "Variante: " & Variante & vbNewLine
            LogText = LogText & ChilkatRest.LastErrorText
            GoTo Fehler
        End If


Finish:
        ' As with the group translation, success returns "" rather than an ID.
        Return ""
Fehler:
        Protokoll.WriteErrorEntry("Shopware6_Property_VarianteInsertSprache:" & LogText)
        Return "!"

    End Function


    '''<summary>
    ''' Fügt Optionen an die Configuratorsets hinzu - eine Option ist eine Variante
    '''</summary>
    '''<param name="HauptartikelID">Der Artikel der konfiguriert wird</param>
    '''<param name="OptionIDsString">String mit kommagetrennten IDs der Varianten(options)</param>
    Public Function Shopware6_Property_SetConfiguratorset(ByVal HauptartikelID As String, ByVal OptionIDsString As String) As String
        ' Adds every option from the comma-separated list that the product's configurator settings
        ' do not yet contain. It sends them in one PATCH of the product and then writes the
        ' product's previous updated_at back. It returns "" when done or when there is nothing to
        ' add, and "!" on failure.
        Dim ResponsJSON As New Chilkat.StringBuilder
        Dim JsonObject As New Chilkat.JsonObject
        Dim Varianten As String()
        Dim APICommand As String
        Dim Erfolg As Boolean
        Dim RequestString As New Chilkat.StringBuilder
        Dim LogText As String
        Dim Index As Integer
        Dim UUID As Guid
        Dim ConfiguratorSet_ID As String
        Dim OptionID As String
        Dim x As Integer
        Dim RetryCounter As Integer = 0
        Dim ShopAdresse As String = FBHashGetProgrammParameter("SHOPADRESSE", FBProgramParameterType.STRING).ToString
        Dim ShopAbsoluteAdresse As String = ExtractAbsolutePathfromURL(ShopAdresse)
        Dim OriginalUpdatedDatum As Date

        '' deshalb muss der multiple Eintrag erkannt werden und gelöscht/korrigiert werden (in MappingFunktionen_Holen_Daten_Aus_Shopware6)
        ''' Array wird aus kommagetrennter Liste gemacht
        Varianten = OptionIDsString.Split(","c)

        '' Datum merken
        OriginalUpdatedDatum = MySQLGetDateVALUE("Select date_format(updated_at,'%d.%m.%Y %H:%i:%S') from product where product.id=unhex('" & HauptartikelID.ToLower & "');")

        ' Index counts only the options being added, so the JSON array stays without gaps.
        Index = 0
        '' über alle (im Array gespeicherte) Varianten gehen
        For Each OptionID In Varianten
            '' nur wenn die ID der Variante noch nciht in den ConfiguratorSets eingetragen ist, dann eintragen
            If MySQLGetStringVALUE("Select hex(id) from product_configurator_setting where product_configurator_setting.product_id=unhex('" & HauptartikelID.ToLower & "') and" & " product_configurator_setting.property_group_option_id=unhex('" & OptionID.ToLower & "');") = "" Then
                ' Only options without a configurator row for this product reach here. Each new
                ' setting gets its own GUID without hyphens as its ID.
                UUID = Guid.NewGuid
                ConfiguratorSet_ID = UUID.ToString
                ConfiguratorSet_ID = ConfiguratorSet_ID.Replace("-", "")

                '' property_group_option_id eintragen
                JsonObject.UpdateString("configuratorSettings[" & Index.ToString & "].optionId", OptionID.ToLower)

                '' ID des Eintrages pbst_id anlegen
                JsonObject.UpdateString("configuratorSettings[" & Index.ToString & "].id", ConfiguratorSet_ID.ToLower)

                ' With the options A, B and C where B already exists, the body gets
                ' configuratorSettings[0] for A and configuratorSettings[1] for C.
                Index = Index + 1
            End If
        Next

        ''Configuratarray leer schon beachtet

        If Index = 0 Then
            '' wenn kein Eintrag gibt, soll auch nichts eingetragen werden (sonst Fehlermeldung)
            Return ""

        End If
        ''Nur den leeren ConfiguratorArray muss beachtet werden

        RequestString.Clear()
        ' The body is built once, before the retry loop, and every attempt sends the same IDs.
        JsonObject.EmitSb(RequestString)

        While RetryCounter < 3

            If Shopware6_APIGetAccessToken(RetryCounter) = False Then

                LogText = "Property_SetConfiguratorSet: Ein Fehler ist aufgetreten beim Versuch einen API Zugriffstoken zu bekommen."
                GoTo Fehler
            End If

            'https://demo.shopware.com/api/v3/product/{primary key}
            APICommand = ShopAbsoluteAdresse & "/api" & SWApiVersion & "/product/" & HauptartikelID.ToLower

            ' The log entry joins the URL and the body without a line break.
            Protokoll.WriteEntry("Shopware6_Property_SetConfiguratorset:" & APICommand & RequestString.ToString, 10)

            SyncLock REST_EXECUTE_Lock
                For x = 0 To 499
                    If Not REST_EXECUTE Then Exit For
                    System.Threading.Thread.Sleep(x)
                Next
                REST_EXECUTE = True
            End SyncLock
            ChilkatRest.AddHeader("Accept", "application/vnd.api+json")
            ChilkatRest.AddHeader("Content-Type", "application/json")
            ChilkatRest.AddHeader("sw-language-id", HauptspracheID)
            Erfolg = ChilkatRest.FullRequestSb("PATCH", APICommand, RequestString, ResponsJSON)
            REST_EXECUTE = False
            If ResponsJSON.ToString.ToLower.Contains("access token is invalid") = True Or ResponsJSON.ToString.ToLower.Contains("authorization required") Then
                RetryCounter = RetryCounter + 1
                If RetryCounter < 3 Then Continue While
            End If

            If ChilkatRest_CheckLastErrors(ChilkatRest.LastErrorText, RetryCounter) = False Then Exit While

            RetryCounter = RetryCounter + 1
            If RetryCounter >= 3 Then Exit While
        End While

        ' On any failure the Fehler branch below also restores the remembered date.
        If Erfolg = False Then
            LogText = "Fehler beim Anlegen eine PropertyConfiguratorSets (Variante) (APISUCCESS): " & OptionIDsString & vbNewLine
            LogText = LogText & "Request: " & RequestString.ToString & vbNewLine
            LogText = LogText & "Response: " & ResponsJSON.ToString & vbNewLine
            LogText = LogText & "Patch: " & ShopAbsoluteAdresse & "/api" & SWApiVersion & "/product/" & HauptartikelID & vbNewLine
            LogText = LogText & ChilkatRest.LastErrorText
            GoTo Fehler
        ElseIf ResponsJSON.ToString.Trim <> "" Then
            LogText = "Fehler beim Anlegen eine PropertyConfiguratorSets (Variante) (RESPONSE erhalten): " & OptionIDsString & vbNewLine
            LogText = LogText & "Request: " & RequestString.ToString & vbNewLine
            LogText = LogText & Shopware6_API_CheckResponseBody(ResponsJSON.ToString)
            LogText = LogText & "Response: " & ResponsJSON.ToString & vbNewLine
            LogText = LogText & "Patch: " & ShopAbsoluteAdresse & "/api" & SWApiVersion & "/product/" & HauptartikelID & vbNewLine
            LogText = LogText & ChilkatRest.LastErrorText
            GoTo Fehler
        Else
            '' ursprüngliches Datum wieder setzen
            If Year(OriginalUpdatedDatum) > 1920 Then
                ' The date read before the PATCH is written back, so updated_at after the call
                ' equals the earlier value. The write is made only when the read date lies after
                ' 1920; its format changes from day.month.year to the MySQL form.
                MySQLExecuteSQLNonQuery("update product set updated_at='" & OriginalUpdatedDatum.ToString("yyyy-MM-dd HH:mm:ss") & "' where product.id=unhex('" & HauptartikelID & "');", False)
            End If
        End If

Finish:
        Return ""
Fehler:
        ' The date is restored on failure as well, because the PATCH may have reached the shop
        ' before the error was detected.
        If Year(OriginalUpdatedDatum) > 1920 Then
            MySQLExecuteSQLNonQuery("update product set updated_at='" & OriginalUpdatedDatum.ToString("yyyy-MM-dd HH:mm:ss") & "' where product.id=unhex('" & HauptartikelID & "');", False)
        End If

        Protokoll.WriteErrorEntry("Shopware6_Property_SetConfiguratorset:" & LogText)
        Return "!"
    End Function
    ''' <summary>
    ''' Eine Eigenschaft (Propertygroup) wird an den Artikel zugeordnet - Varianten werden mit zugeordnet ...
    ''' </summary>
    ''' <param name="ArtikelID"></param>
    ''' <param name="EigenschaftenIDsString"></param>
    ''' <returns></returns>
    Public Function Shopware6_Property_Eigenschaftsetzen(ByVal ArtikelID As String, ByVal EigenschaftenIDsString As String) As String
        '' EigenschaftenIDsString sind die IDs der Eigenschaften = property_group_option_ids
        Dim Eigenschaften As String()
        ' Makes the product's properties match the comma-separated list of option IDs. Assignments
        ' missing from the list are first removed one by one through the delete routine, then the
        ' list is set with one PATCH. It returns "" when done, including when there is nothing to
        ' set, and "!" when the PATCH fails.
        Dim JsonObject As New Chilkat.JsonObject
        Dim APICommand As String
        Dim Erfolg As Boolean
        Dim ResponsJSON As New Chilkat.StringBuilder
        Dim RequestString As New Chilkat.StringBuilder
        Dim LogText As String
        Dim Index As Integer
        Dim Eigenschaft_ID As String
        Dim AlleLoeschenSql, PropertyGroupID As String
        Dim OldPropertyHashSet As New HashSet(Of String)
        Dim x As Integer
        Dim RetryCounter As Integer = 0
        Dim ShopAdresse As String = FBHashGetProgrammParameter("SHOPADRESSE", FBProgramParameterType.STRING).ToString
        Dim ShopAbsoluteAdresse As String = ExtractAbsolutePathfromURL(ShopAdresse)

        OldPropertyHashSet.Clear()


        ''erzeugt array mit einzelnen id der komma getrennten 
        Eigenschaften = EigenschaftenIDsString.Split(","c)

        '' zuerst soll geprüft werden, ob es bereits Eigenschaften, die es nicht mehr geben soll.
        AlleLoeschenSql = "Select hex(product_property.property_group_option_id) as id from product_property where hex(product_property.product_id)='" & ArtikelID.ToLower & "';"
        ' The current assignments are read straight from the shop table as hex option IDs.
        MySQLFillDataset("product_property", 35, "", AlleLoeschenSql, "")
        For Each oDR As DataRow In MySQLDataset.Tables("product_property").Rows
            PropertyGroupID = oDR.Item("id").ToString.ToLower
            ' The test is a substring search in the lower-cased list, so an ID counts as wanted
            ' whenever its text appears anywhere in the list.
            If Not EigenschaftenIDsString.ToLower.Contains(PropertyGroupID) Then
                OldPropertyHashSet.Add(PropertyGroupID)
            End If
        Next

        ' No old assignment to remove and nothing to set: the method finishes without any API
        ' call.
        If OldPropertyHashSet.Count = 0 And EigenschaftenIDsString = "" Then
            '' Es gibt keine Eigenschaften und es soll auch keine gesetzt werden.
            Protokoll.WriteEntry("Es gibt keine Eigenschaften - und es gab auch keine Eigenschaften, die man vielleicht löschen müsste.", 10)
            GoTo Finish
        End If

        '' jetzt durchgehen und die nicht gewünschten löschen

        If OldPropertyHashSet.Count > 0 Then
            ' A failed removal is logged inside the delete routine and does not stop this method.
            For Each PropertyGroupID In OldPropertyHashSet
                Shopware6_Property_Delete_beim_Artikel(ArtikelID, PropertyGroupID)
            Next
        End If

        '' soll es am Ende keine Eigenschaften geben - dann muss hier raus
        If EigenschaftenIDsString = "" Then
            ' An empty list ends here after the old assignments have been removed.
            Protokoll.WriteEntry("Es gab bislang Eigenschaften bei diesem Artikel, die es nun aber nicht mehr gibt.", 10)
            GoTo Finish
        End If

        ' Every ID in the list becomes one properties entry, in list order starting at index 0.
        Index = 0
        'Die Eigenschaft_id
        'The Option array simply has property_group_option_id in our DB design
        For Each Eigenschaft_ID In Eigenschaften
            JsonObject.UpdateString("properties[" & Index.ToString & "].id", Eigenschaft_ID.ToLower)
            Index = Index + 1
        Next

        RequestString.Clear()
        ' The body is built once, before the retry loop, and each attempt sends the same body.
        JsonObject.EmitSb(RequestString)

        While RetryCounter < 3

            If Shopware6_APIGetAccessToken(RetryCounter) = False Then

                LogText = "Property_Eigenschaftensetzen: Ein Fehler ist aufgetreten beim Versuch einen API Zugriffstoken zu bekommen."
                GoTo Fehler
            End If

            '"/api" + "/v3/product/{primary key}"
            APICommand = ShopAbsoluteAdresse & "/api" & SWApiVersion & "/product/" & ArtikelID.ToLower

            Protokoll.WriteEntry("Shopware6_Property_Eigenschaftsetzen:" & APICommand & vbNewLine & RequestString.ToString, 10)
            SyncLock REST_EXECUTE_Lock
                For x = 0 To 499
                    If Not REST_EXECUTE Then Exit For
                    System.Threading.Thread.Sleep(x)
                Next
                REST_EXECUTE = True
            End SyncLock
            ChilkatRest.AddHeader("Accept", "application/vnd.api+json")
            ChilkatRest.AddHeader("Content-Type", "application/json")
            ChilkatRest.AddHeader("sw-language-id", HauptspracheID)
            ' The PATCH sends the properties association for this product under the main-language
            ' header.
            Erfolg = ChilkatRest.FullRequestSb("PATCH", APICommand, RequestString, ResponsJSON)
            REST_EXECUTE = False

            If ResponsJSON.ToString.ToLower.Contains("access token is invalid") = True Or ResponsJSON.ToString.ToLower.Contains("authorization required") Then
                RetryCounter = RetryCounter + 1
                If RetryCounter < 3 Then Continue While
            End If
            If ChilkatRest_CheckLastErrors(ChilkatRest.LastErrorText, RetryCounter) = False Then Exit While

            RetryCounter = RetryCounter + 1
            If RetryCounter >= 3 Then Exit While
        End While


        If Erfolg = False Then
            LogText = "Fehler beim Anlegen einer Eigenschaft beim Artikel (APISUCCESS): " & EigenschaftenIDsString & vbNewLine
            LogText = LogText & "Request: " & RequestString.ToString & vbNewLine
            LogText = LogText & "Response: " & ResponsJSON.ToString & vbNewLine
            LogText = LogText & "Patch: " & ShopAbsoluteAdresse & "/api" & SWApiVersion & "/product/" & ArtikelID & vbNewLine
            LogText = LogText & ChilkatRest.LastErrorText
            GoTo Fehler
        ElseIf ResponsJSON.ToString.Trim <> "" Then
            LogText = "Fehler beim Anlegen einer Eigenschaft beim Artikel (RESPONSE erhalten): " & EigenschaftenIDsString & vbNewLine
            LogText = LogText & "Request: " & RequestString.ToString & vbNewLine
            LogText = LogText & Shopware6_API_CheckResponseBody(ResponsJSON.ToString)
            LogText = LogText & "Response: " & ResponsJSON.ToString & vbNewLine
            LogText = LogText & "Patch: " & ShopAbsoluteAdresse & "/api" & SWApiVersion & "/product/" & ArtikelID & vbNewLine
            LogText = LogText & ChilkatRest.LastErrorText
            GoTo Fehler
        End If

Finish:

        ' Both the early exits and a successful PATCH return "".
        Return ""
Fehler:
        Protokoll.WriteErrorEntry("Shopware6_Property_Eigenschaftsetzen:" & LogText)
        Return "!"
    End Function

    ''' <summary>
    ''' Optionen(Varianten) an Variant/Artikel hinzufügen und ParentID eintragen.
    ''' </summary>
    ''' <param name="VarianteID"></param>
    ''' <param name="OptionIDsString"></param>
    ''' <param name="ParentID"></param>
    ''' <returns></returns>
    Public Function Shopware6_Property_SetParent_And_Option_On_Variant(VarianteID As String, OptionIDsString As String, ParentID As String) As String
        '' OptionIDsString ist kommagetrennte Liste von OptionIDs
        Dim Optionen As String()
        ' Sends one PATCH that sets the variant's parent and its options, then writes the
        ' variant's previous updated_at back. It returns "" on success and "!" on failure.
        Dim LogText, APICommand As String
        Dim JsonObject As New Chilkat.JsonObject
        Dim RequestString As New Chilkat.StringBuilder
        Dim ResponsJSON As New Chilkat.StringBuilder
        Dim Erfolg As Boolean
        Dim Index As Integer
        Dim Wartezeit As Integer
        Dim RetryCounter As Integer = 0
        Dim ShopAdresse As String = FBHashGetProgrammParameter("SHOPADRESSE", FBProgramParameterType.STRING).ToString
        Dim ShopAbsoluteAdresse As String = ExtractAbsolutePathfromURL(ShopAdresse)
        Dim OriginalUpdatedDatum As Date

        '' deshalb muss der multiple Eintrag erkannt werden und gelöscht/korrigiert werden (in MappingFunktionen_Holen_Daten_Aus_Shopware6)
        ''' Array wird aus kommagetrennter Liste gemacht
        Optionen = OptionIDsString.Split(","c)

        '' Datum merken
        OriginalUpdatedDatum = MySQLGetDateVALUE("Select date_format(updated_at,'%d.%m.%Y %H:%i:%S') from product where product.id=unhex('" & VarianteID & "');")

        ' The body holds parentId, sent exactly as given, followed by options[0], options[1] and
        ' so on, in list order.
        JsonObject.Clear()
        '' zunächst ParentID eintragen
        JsonObject.UpdateString("parentId", ParentID)

        ' Unlike the configurator routine, every ID in the list is sent without checking the
        ' database first.
        Index = 0
        For Each option_id As String In Optionen
            JsonObject.UpdateString("options[" & Index.ToString & "].id", option_id.ToLower)

            Index = Index + 1
        Next

        RequestString.Clear()
        JsonObject.EmitSb(RequestString)

        While RetryCounter < 3

            If Shopware6_APIGetAccessToken(RetryCounter) = False Then

                LogText = "Property_SetParent_And_Option_On_Variant: Ein Fehler ist aufgetreten beim Versuch einen API Zugriffstoken zu bekommen."
                GoTo Fehler
            End If

            ''prüft leider nur ob es fehler gibt, aber nicht ob die eigenschaftswerte tatsächlich ausgegeben wurden
            APICommand = ShopAbsoluteAdresse & "/api" & SWApiVersion & "/product/" & VarianteID.ToLower

            Protokoll.WriteEntry("Shopware6_Property_SetParent_And_Option_On_Variant:" & APICommand & vbNewLine & RequestString.ToString, 10)
            SyncLock REST_EXECUTE_Lock
                ' This is the same busy-flag wait as in the other routines, up to about 125
                ' seconds before the flag is taken anyway.
                For Wartezeit = 0 To 499
                    If Not REST_EXECUTE Then Exit For
                    System.Threading.Thread.Sleep(Wartezeit)
                Next

                REST_EXECUTE = True
            End SyncLock
            ChilkatRest.AddHeader("Accept", "application/vnd.api+json")
            ChilkatRest.AddHeader("Content-Type", "application/json")
            ChilkatRest.AddHeader("sw-language-id", HauptspracheID)
            ' The options are sent under the main-language header, like the other product patches
            ' here.
            Erfolg = ChilkatRest.FullRequestSb("PATCH", APICommand, RequestString, ResponsJSON)
            REST_EXECUTE = False
            If ResponsJSON.ToString.ToLower.Contains("access token is invalid") = True Or ResponsJSON.ToString.ToLower.Contains("authorization required") Then
                RetryCounter = RetryCounter + 1
                If RetryCounter < 3 Then Continue While
            End If
            If ChilkatRest_CheckLastErrors(ChilkatRest.LastErrorText, RetryCounter) = False Then Exit While

            RetryCounter = RetryCounter + 1
            If RetryCounter >= 3 Then Exit While
        End While


        If Erfolg = False Then
            LogText = "Fehler beim Anlegen eine Property_SetParent_And_Option_On_Variant (Variante) (APISUCCESS): " & OptionIDsString & vbNewLine
            LogText = LogText & "Request: " & RequestString.ToString & vbNewLine
            LogText = LogText & "Response: " & ResponsJSON.ToString & vbNewLine
            LogText = LogText & "Patch: " & ShopAbsoluteAdresse & "/api" & SWApiVersion & "/product/" & VarianteID & vbNewLine
            LogText = LogText & ChilkatRest.LastErrorText
            GoTo Fehler
        ElseIf ResponsJSON.ToString.Trim <> "" Then
            LogText = "Fehler beim Anlegen eine Property_SetParent_And_Option_On_Variant (Variante) (RESPONSE erhalten): " & OptionIDsString & vbNewLine
            LogText = LogText & "Request: " & RequestString.ToString & vbNewLine
            LogText = LogText & Shopware6_API_CheckResponseBody(ResponsJSON.ToString)
            LogText = LogText & "Response: " & ResponsJSON.ToString & vbNewLine
            LogText = LogText & "Patch: " & ShopAbsoluteAdresse & "/api" & SWApiVersion & "/product/" & VarianteID & vbNewLine
            LogText = LogText & ChilkatRest.LastErrorText
            GoTo Fehler
        Else
            ' The date is restored only when it was read with a year after 1920, both on success
            ' and in the Fehler branch below.
            If Year(OriginalUpdatedDatum) > 1920 Then
                MySQLExecuteSQLNonQuery("update product set updated_at='" & OriginalUpdatedDatum.ToString("yyyy-MM-dd HH:mm:ss") & "' where product.id=unhex('" & VarianteID & "');", False)
            End If
        End If


Finish:
        Return ""
Fehler:
        If Year(OriginalUpdatedDatum) > 1920 Then
            MySQLExecuteSQLNonQuery("update product set updated_at='" & OriginalUpdatedDatum.ToString("yyyy-MM-dd HH:mm:ss") & "' where product.id=unhex('" & VarianteID & "');", False)
        End If

        Protokoll.WriteErrorEntry("Shopware6_Property_SetParent_And_Option_On_Variant:" & LogText)
        Return "!"
    End Function

    '''<summary>
    ''' Wenn es versehntlich passiert ist, können im ConfiguratorSet für einen Artikel multiple bereits vergebene PropertyOptions existieren. 
    ''' Diese werden hierdurch gelöscht. Durch diese Fehlkonstellation gibt Shopware bei den VarianteIDs doppelte Einträge.
    '''</summary>
    Public Sub Shopware6_Property_SetConfiguratorset_Korrektur()
        ' Finds product/option pairs that have more than one configurator setting and deletes all
        ' rows but one for each pair. Any exception is caught and logged, so callers never see it.
        Dim SQL As String
        Dim Anzahl As Integer
        Dim od As DataRow
        Try
            ' Grouping by product and option with HAVING Anzahl > 1 returns only duplicated pairs,
            ' together with their row count.
            SQL = "SELECT count(id) as Anzahl,hex(product_id) as pid,hex(property_group_option_id) as pgoid FROM product_configurator_setting GROUP BY product_configurator_setting.product_id,property_group_option_id HAVING Anzahl > 1"
            MySQLFillDataset("product_configurator_setting", 41, "", SQL, "")

            If IsNothing(MySQLDataset.Tables("product_configurator_setting")) = False Then
                If MySQLDataset.Tables("product_configurator_setting").Rows.Count > 0 Then
                    For Each od In MySQLDataset.Tables("product_configurator_setting").Rows
                        Anzahl = IntegerNotDBNull(od.Item("Anzahl"), 0)
                        SQL = "Delete from product_configurator_setting where " & " product_id = unhex('" & StringNOTDBNull(od.Item("pid"), "") & "') and "
                        ' LIMIT Anzahl - 1 keeps one row. With three rows for a pair, two are
                        ' deleted and one remains.
                        SQL = SQL & " property_group_option_id = unhex('" & StringNOTDBNull(od.Item("pgoid"), "") & "') limit " & Anzahl - 1 & ";"
                        MySQLExecuteSQLNonQuery(SQL, False)
                    Next
                End If
            End If
        Catch ex As Exception
            ' An error stops the remaining deletions, and only the exception message is logged.
            Protokoll.WriteErrorEntry("Es gab einen Fehler im Modul: Shopware6_Property_SetConfiguratorset_Korrektur:" & ex.Message)
        End Try
    End Sub

End Module
