' Makes sure a Shopware 6 custom field set, an integer custom field inside it and the set's link
' to an entity all exist. The GETID functions read the shop's MySQL tables directly and return a
' hex id, or an empty string when nothing is found. The Insert functions create the missing piece
' through the REST API and return a new lowercase id, or the marker "!".
' Shopware6_Zusatzfeld_Anlegen chains them in the order set, field, relation, because the field
' and the relation both need the set id. Every REST call shares ChilkatRest and waits on the
' REST_EXECUTE flag, which is guarded by REST_EXECUTE_Lock.
Imports Chilkat
Imports ShopConnectFlex6.MdlChilkat
Imports ShopConnectFlex6.mdlMySQLDatenbank
Imports ShopConnectFlex6.mdlFBDatenbank
Imports ShopConnectFlex6.mdlAllgemein
Imports ShopConnectFlex6.MdlGlobal6
Imports ShopConnectFlex6.MdlShopware6Rest

Module MdlShopware6Rest_Zusatzfeld

    ''' <summary>
    ''' Looks up the set by exact name. The binary id comes back through hex() as an uppercase hex
    ''' string. No row gives an empty string and a level-999 log entry; a hit is logged at level 10.
    ''' </summary>
    Public Function Shopware6_ZusatzfeldSet_GETID(SETNAME As String) As String
        Dim ExistingID As String

        ' Backslashes are doubled first, then apostrophes, so both reach MySQL as literal
        ' characters inside the quoted name.
        ExistingID = MySQLGetStringVALUE("Select hex(id) from custom_field_set where custom_field_set.name='" & Replace(Replace(SETNAME, "\", "\\"), "'", "''") & "';")
        If ExistingID = "" Then
            Protokoll.WriteEntryProcedure("In der Tabelle custom_field_set gibt es keinen Eintrag mit dem Namen: " & SETNAME.ToLower, 999)
            Return ""
        End If

        Protokoll.WriteEntryProcedure("In der Tabelle custom_field_set gibt es einen Eintrag mit dem Namen: " & SETNAME.ToLower & " - alles in Ordnung", 10)
        Return ExistingID

    End Function

    ''' <summary>
    ''' Compares the lowercased field name and restricts the match to one set. unhex() turns the hex
    ''' set id back into the binary key, so the id may be passed in either letter case.
    ''' </summary>
    Public Function Shopware6_Zusatzfeld_GETID(Feldname As String, SETID As String) As String
        Dim ExistingID As String

        ExistingID = MySQLGetStringVALUE("Select hex(id) from custom_field where custom_field.name='" & Replace(Replace(Feldname.ToLower, "\", "\\"), "'", "''") & "' and set_id = unhex('" & Replace(Replace(SETID, "\", "\\"), "'", "''") & "');")
        If ExistingID = "" Then
            Protokoll.WriteEntryProcedure("In der Tabelle custom_field gibt es keinen Eintrag mit dem Namen: " & Feldname.ToLower & " und der passenden ID: " & SETID, 999)
            Return ""
        End If

        Protokoll.WriteEntryProcedure("In der Tabelle custom_field gibt es einen Eintrag mit dem Namen: " & Feldname.ToLower & " und der passenden ID: " & SETID & " - alles in Ordnung", 10)
        Return ExistingID

    End Function

    ''' <summary>
    ''' Finds the row that assigns the set to an entity, category by default. The entity name is
    ''' lowercased before the comparison.
    ''' </summary>
    Public Function Shopware6_ZusatzfeldRelation_GETID(CustomFieldSetID As String, Optional EntityName As String = "category") As String
        Dim ExistingID As String

        ExistingID = MySQLGetStringVALUE("Select hex(id) from custom_field_set_relation where set_id=unhex('" & Replace(Replace(CustomFieldSetID, "\", "\\"), "'", "''") & "') and entity_name='" & Replace(Replace(EntityName.ToLower, "\", "\\"), "'", "''") & "';")
        If ExistingID = "" Then
            Protokoll.WriteEntryProcedure("In der Tabelle custom_field_set_relation gibt es keinen Eintrag mit dem Bezug zur SetID: : " & CustomFieldSetID.ToLower & " und der Zugehörigkeit zu " & EntityName.ToLower, 999)
            Return ""
        End If

        Protokoll.WriteEntryProcedure("In der Tabelle custom_field_set_relation gibt es einen Eintrag mit dem Bezug zur SetID: : " & CustomFieldSetID.ToLower & " und der Zugehörigkeit zu " & EntityName.ToLower & " - alles in Ordnung", 10)
        Return ExistingID

    End Function

    ''' <summary>
    ''' True only when the set, the field and the entity relation all exist. Stops at the first
    ''' missing one.
    ''' </summary>
    Public Function Shopware6_Zusatzfeld_Vorhanden(Setname As String, Feldname As String, Optional Entityname As String = "category") As Boolean

        Dim SetID As String

        SetID = Shopware6_ZusatzfeldSet_GETID(Setname)

        'existiert das Set
        If SetID = "" Then Return False

        'existiert das Feld
        If Shopware6_Zusatzfeld_GETID(Feldname, SetID) = "" Then Return False

        'existiert die Zuordnung
        If Shopware6_ZusatzfeldRelation_GETID(SetID, Entityname) = "" Then Return False

        'wenn alles da ist
        Return True

    End Function

    ''' <summary>
    ''' POSTs a new custom field set with a generated id, the name, position 999 and an en-GB label.
    ''' A successful create is expected to answer with an empty body. In that case the lowercase id
    ''' is returned; otherwise the details are logged and "!" is returned.
    ''' </summary>
    Public Function Shopware6_ZusatzfeldSet_Insert(SETNAME As String, Labelname As String) As String
        Dim jsonData As New Chilkat.JsonObject
        Dim Result As Boolean
        Dim RESTResult As New StringBuilder
        Dim RequestJSON As New StringBuilder
        Dim SendResult As String
        Dim ACCESSRETRYCounter As Integer = 0
        Dim I As Integer
        Dim NeueGuid As Guid
        Dim NewINSERTID As String
        Dim WS_Base As String
        WS_Base = FBHashGetProgrammParameter("SHOPADRESSE", FBProgramParameterType.STRING).ToString
        WS_Base = ExtractAbsolutePathfromURL(WS_Base)
        NeueGuid = Guid.NewGuid
        NewINSERTID = NeueGuid.ToString
        ' Removing the dashes leaves the GUID's 32 hex digits, which are sent as the id and
        ' lowercased when written.
        NewINSERTID = NewINSERTID.Replace("-", "")

        ' Runs at most a few rounds. An auth-failure text, or ChilkatRest_CheckLastErrors
        ' returning True, raises ACCESSRETRYCounter and repeats; the loop ends once the counter
        ' reaches 3 or the check returns False. Example: two invalid-token replies raise the
        ' counter to 2, and the third round ends the loop either through the check or by the
        ' counter reaching 3.
        Do
            If Shopware6_APIGetAccessToken(ACCESSRETRYCounter) = False Then
                SendResult = "(ZusatzefeldSet_Insert) " & "Ein Fehler ist aufgetreten beim Versuch einen API Zugriffstoken zu bekommen."
                GoTo Fehlerausstieg
            End If

            ' Chilkat reads the dots as a path, so config.label.en-GB becomes nested objects.
            ' Repeating these updates in a retry round overwrites the same keys rather than adding
            ' new ones.
            jsonData.UpdateString("id", NewINSERTID.ToLower)
            jsonData.UpdateString("name", SETNAME)
            jsonData.UpdateInt("position", 999)
            jsonData.UpdateString("config.label.en-GB", Labelname)

            'Content schreiben
            RequestJSON.Clear()
            jsonData.EmitSb(RequestJSON)

            'POST
            Dim WS_POST As String = WS_Base & "/api" & SWApiVersion & "/custom-field-set"
            Protokoll.WriteEntry("Shopware6_ZusatzfeldSet_insert: " & WS_POST & vbNewLine & RequestJSON.ToString, 10)

            ' Waits for a running request to finish. While REST_EXECUTE is True it sleeps 0, 1, 2
            ' … up to 499 ms, about 125 seconds in all (0+1+…+499 = 124,750 ms), then claims the
            ' flag. The lock is held during the wait, so a second caller queues on the lock
            ' itself.
            SyncLock REST_EXECUTE_Lock
                For I = 0 To 499
                    If REST_EXECUTE = False Then Exit For
                    Threading.Thread.Sleep(I)
                Next

                REST_EXECUTE = True
            End SyncLock
            ChilkatRest.AddHeader("Content-Type", "application/json")
            ChilkatRest.AddHeader("Accept", "application/vnd.api+json")
            ChilkatRest.AddHeader("sw-language-id", HauptspracheID)
            Result = ChilkatRest.FullRequestSb("POST", WS_POST, RequestJSON, RESTResult)
            ' The flag is released right after the call, before the response is examined, so each
            ' retry round claims it afresh.
            REST_EXECUTE = False
            ' These two texts signal a rejected or missing token. Below three attempts the loop
            ' restarts, and the restart begins by fetching a token again.
            If RESTResult.ToString.ToLower.Contains("access token is invalid") Or RESTResult.ToString.ToLower.Contains("authorization required") Then
                ACCESSRETRYCounter += 1
                If ACCESSRETRYCounter < 3 Then Continue Do
            End If
            If ChilkatRest_CheckLastErrors(ChilkatRest.LastErrorText, ACCESSRETRYCounter) = False Then Exit Do
            ACCESSRETRYCounter += 1
            If ACCESSRETRYCounter >= 3 Then Exit Do
        Loop

        ' False means the request itself failed. The message gathers request, response, URL, name
        ' and Chilkat's error text for the log.
        If Result = False Then
            SendResult = "Fehler beim Anlegen eines ZusatzfeldSets (APISUCCESS): " & vbNewLine
            SendResult &= "Request: " & RequestJSON.ToString & vbNewLine
            SendResult &= "Response: " & RESTResult.ToString & vbNewLine
            SendResult &= "Post: " & WS_Base & "/api" & SWApiVersion & "/custom-field-set" & vbNewLine
            SendResult &= "Werte: " & "name = " & SETNAME.ToLower & vbNewLine
            SendResult &= ChilkatRest.LastErrorText
            GoTo Fehlerausstieg
        End If

        ' Any non-blank body counts as failure, since a successful create is expected to return no
        ' content. Shopware6_API_CheckResponseBody adds its reading of that body to the message.
        If RESTResult.ToString.Trim <> "" Then
            SendResult = "Fehler beim Anlegen eines ZusatzfeldSets (RESPONSE erhalten): " & vbNewLine
            SendResult &= "Request: " & RequestJSON.ToString & vbNewLine
            SendResult &= Shopware6_API_CheckResponseBody(RESTResult.ToString)
            SendResult &= "Response: " & RESTResult.ToString & vbNewLine
            SendResult &= "Post: " & WS_Base & "/api" & SWApiVersion & "/custom-field-set" & vbNewLine
            SendResult &= "Werte: " & "name = " & SETNAME.ToLower & vbNewLine
            SendResult &= ChilkatRest.LastErrorText
            GoTo Fehlerausstieg
        End If

        Return NewINSERTID.ToLower

' Shared exit for every failure. It logs the collected text as an error and returns "!", which
' callers test for in place of an empty string.
Fehlerausstieg:
        Protokoll.WriteErrorEntry("Shopware6_ZusatzfeldSet_Insert:" & SendResult)

        Return "!"

    End Function

    ''' <summary>
    ''' Uses the same request and retry pattern as the set insert, but posts to the set's
    ''' custom-fields sub-resource, so custom_field_set_ID must already exist. The field is
    ''' described as an integer number input using the sw-field component, labelled with its own
    ''' name.
    ''' </summary>
    Public Function Shopware6_Zusatzfeld_Insert(Feldname As String, custom_field_set_ID As String) As String
        Dim jsonData As New Chilkat.JsonObject
        Dim Result As Boolean
        Dim RESTResult As New StringBuilder
        Dim RequestJSON As New StringBuilder
        Dim SendResult As String
        Dim ACCESSRETRYCounter As Integer = 0
        Dim I As Integer
        Dim NeueGuid As Guid
        Dim NewINSERTID As String
        Dim WS_Base As String
        WS_Base = FBHashGetProgrammParameter("SHOPADRESSE", FBProgramParameterType.STRING).ToString
        WS_Base = ExtractAbsolutePathfromURL(WS_Base)
        NeueGuid = Guid.NewGuid
        NewINSERTID = NeueGuid.ToString
        NewINSERTID = NewINSERTID.Replace("-", "")

        Do
            If Shopware6_APIGetAccessToken(ACCESSRETRYCounter) = False Then
                SendResult = "(Zusatzefeld_Insert) " & "Ein Fehler ist aufgetreten beim Versuch einen API Zugriffstoken zu bekommen."
                GoTo Fehlerausstieg
            End If

            jsonData.UpdateString("id", NewINSERTID.ToLower)
            jsonData.UpdateString("name", Feldname)
            jsonData.UpdateString("type", "int")
            jsonData.UpdateString("config.customFieldType", "number")
            jsonData.UpdateInt("config.customFieldPosition", 999)
            jsonData.UpdateString("config.componentName", "sw-field")
            jsonData.UpdateString("config.label.en-GB", Feldname)
            ' UpdateNull sends placeholder and help text as explicit JSON nulls instead of leaving
            ' the keys out.
            jsonData.UpdateNull("config.placeholder.en-GB")
            jsonData.UpdateNull("config.helpText.en-GB")
            jsonData.UpdateString("config.numbertype", "int")
            jsonData.UpdateString("config.type", "number")

            'Content schreiben
            RequestJSON.Clear()
            jsonData.EmitSb(RequestJSON)

            'POST
            Dim WS_POST As String = WS_Base & "/api" & SWApiVersion & "/custom-field-set/" & custom_field_set_ID.ToLower & "/custom-fields"
            Protokoll.WriteEntry("Shopware6_Zusatzfeld_insert: " & WS_POST & vbNewLine & RequestJSON.ToString, 10)

            SyncLock REST_EXECUTE_Lock
                For I = 0 To 499
                    If REST_EXECUTE = False Then Exit For
                    Threading.Thread.Sleep(I)
                Next

                REST_EXECUTE = True
            End SyncLock
            ChilkatRest.AddHeader("Content-Type", "application/json")
            ChilkatRest.AddHeader("Accept", "application/vnd.api+json")
            ChilkatRest.AddHeader("sw-language-id", HauptspracheID)
            Result = ChilkatRest.FullRequestSb("POST", WS_POST, RequestJSON, RESTResult)
            REST_EXECUTE = False
            If RESTResult.ToString.ToLower.Contains("access token is invalid") Or RESTResult.ToString.ToLower.Contains("authorization required") Then
                ACCESSRETRYCounter += 1
                If ACCESSRETRYCounter < 3 Then Continue Do
            End If
            If ChilkatRest_CheckLastErrors(ChilkatRest.LastErrorText, ACCESSRETRYCounter) = False Then Exit Do
            ACCESSRETRYCounter += 1
            If ACCESSRETRYCounter >= 3 Then Exit Do
        Loop

        If Result = False Then
            SendResult = "Fehler beim Anlegen eines Zusatzfelds (APISUCCESS): " & vbNewLine
            SendResult &= "Request: " & RequestJSON.ToString & vbNewLine
            SendResult &= "Response: " & RESTResult.ToString & vbNewLine
            SendResult &= "Post: " & WS_Base & "/api" & SWApiVersion & "/custom-field-set/" & custom_field_set_ID.ToLower & "/custom-fields" & vbNewLine
            SendResult &= "Werte: " & "name = " & Feldname.ToLower & vbNewLine
            SendResult &= ChilkatRest.LastErrorText
            GoTo Fehlerausstieg
        End If

        If RESTResult.ToString.Trim <> "" Then
            SendResult = "Fehler beim Anlegen eines Zusatzfelds (RESPONSE erhalten): " & vbNewLine
            SendResult &= "Request: " & RequestJSON.ToString & vbNewLine
            SendResult &= Shopware6_API_CheckResponseBody(RESTResult.ToString)
            SendResult &= "Response: " & RESTResult.ToString & vbNewLine
            SendResult &= "Post: " & WS_Base & "/api" & SWApiVersion & "/custom-field-set/" & custom_field_set_ID.ToLower & "/custom-fields" & vbNewLine
            SendResult &= "Werte: " & "name = " & Feldname.ToLower & vbNewLine
            SendResult &= ChilkatRest.LastErrorText
            GoTo Fehlerausstieg
        End If

        Return NewINSERTID.ToLower

Fehlerausstieg:
        Protokoll.WriteErrorEntry("Shopware6_Zusatzfeld_Insert:" & SendResult)

        Return "!"

    End Function

    ''' <summary>
    ''' Links an existing set to the given entity with a PATCH on the set. Returns the id
    ''' generated for the new relation, or "!".
    ''' </summary>
    Public Function Shopware6_ZusatzfeldRelation_Insert(custom_field_set_ID As String, Entityname As String) As String
        Dim jsonData As New Chilkat.JsonObject
        Dim Result As Boolean
        Dim RESTResult As New StringBuilder
        Dim RequestJSON As New StringBuilder
        Dim SendResult As String
        Dim ACCESSRETRYCounter As Integer = 0
        Dim I As Integer
        Dim NeueGuid As Guid
        Dim NewINSERTID As String
        Dim WS_Base As String
        WS_Base = FBHashGetProgrammParameter("SHOPADRESSE", FBProgramParameterType.STRING).ToString
        WS_Base = ExtractAbsolutePathfromURL(WS_Base)
        NeueGuid = Guid.NewGuid
        NewINSERTID = NeueGuid.ToString
        NewINSERTID = NewINSERTID.Replace("-", "")

        Do
            If Shopware6_APIGetAccessToken(ACCESSRETRYCounter) = False Then
                SendResult = "(Zusatzefeld_Insert) " & "Ein Fehler ist aufgetreten beim Versuch einen API Zugriffstoken zu bekommen."
                GoTo Fehlerausstieg
            End If

            ' The body carries the set's own id plus a relations array with a single new entry.
            ' Writing to relations[0] creates that array, and the PATCH goes to the set's URL.
            jsonData.UpdateString("id", custom_field_set_ID.ToLower)
            jsonData.UpdateString("relations[0].id", NewINSERTID.ToLower)
            jsonData.UpdateString("relations[0].entityName", Entityname)

            'Content schreiben
            RequestJSON.Clear()
            jsonData.EmitSb(RequestJSON)

            'PATCH
            Dim WS_POST As String = WS_Base & "/api" & SWApiVersion & "/custom-field-set/" & custom_field_set_ID.ToLower
            Protokoll.WriteEntry("Shopware6_ZusatzfeldRelation_insert: " & WS_POST & vbNewLine & RequestJSON.ToString, 10)

            SyncLock REST_EXECUTE_Lock
                For I = 0 To 499
                    If REST_EXECUTE = False Then Exit For
                    Threading.Thread.Sleep(I)
                Next

                REST_EXECUTE = True
            End SyncLock
            ChilkatRest.AddHeader("Content-Type", "application/json")
            ChilkatRest.AddHeader("Accept", "application/vnd.api+json")
            ChilkatRest.AddHeader("sw-language-id", HauptspracheID)
            Result = ChilkatRest.FullRequestSb("PATCH", WS_POST, RequestJSON, RESTResult)
            REST_EXECUTE = False
            If RESTResult.ToString.ToLower.Contains("access token is invalid") Or RESTResult.ToString.ToLower.Contains("authorization required") Then
                ACCESSRETRYCounter += 1
                If ACCESSRETRYCounter < 3 Then Continue Do
            End If
            If ChilkatRest_CheckLastErrors(ChilkatRest.LastErrorText, ACCESSRETRYCounter) = False Then Exit Do
            ACCESSRETRYCounter += 1
            If ACCESSRETRYCounter >= 3 Then Exit Do
        Loop

        If Result = False Then
            SendResult = "Fehler beim Anlegen einer ZusatzfeldRelation (APISUCCESS): " & vbNewLine
            SendResult &= "Request: " & RequestJSON.ToString & vbNewLine
            SendResult &= "Response: " & RESTResult.ToString & vbNewLine
            SendResult &= "Patch: " & WS_Base & "/api" & SWApiVersion & "/custom-field-set/" & custom_field_set_ID.ToLower & vbNewLine
            SendResult &= ChilkatRest.LastErrorText
            GoTo Fehlerausstieg
        End If

        If RESTResult.ToString.Trim <> "" Then
            SendResult = "Fehler beim Anlegen einer ZusatzfeldRelation  (RESPONSE erhalten): " & vbNewLine
            SendResult &= "Request: " & RequestJSON.ToString & vbNewLine
            SendResult &= Shopware6_API_CheckResponseBody(RESTResult.ToString)
            SendResult &= "Response: " & RESTResult.ToString & vbNewLine
            SendResult &= "Patch: " & WS_Base & "/api" & SWApiVersion & "/custom-field-set/" & custom_field_set_ID.ToLower & vbNewLine
            SendResult &= ChilkatRest.LastErrorText
            GoTo Fehlerausstieg
        End If

        Return NewINSERTID.ToLower

Fehlerausstieg:
        Protokoll.WriteErrorEntry("Shopware6_ZusatzfeldRelation_Insert:" & SendResult)

        Return "!"

    End Function

    ''' <summary>
    ''' Makes sure the set, the field and the entity relation exist, creating each missing part in
    ''' this order. Returns "" on success, or a German message naming the step that failed.
    ''' </summary>
    Public Function Shopware6_Zusatzfeld_Anlegen(Setname As String, Feldname As String, Optional Entityname As String = "category") As String

        Dim SetID As String

        SetID = Shopware6_ZusatzfeldSet_GETID(Setname)

        'existiert das Set
        If SetID = "" Then
            ' The field name also serves as the new set's en-GB label.
            SetID = Shopware6_ZusatzfeldSet_Insert(Setname, Feldname)
            If SetID = "!" Then Return "Es gab einen Fehler das Zusatzfeld-Set anzulegen - prüfen Sie das Protokoll!"
        End If

        'existiert das Feld
        If Shopware6_Zusatzfeld_GETID(Feldname, SetID) = "" Then
            ' A set created just above has no fields yet, so its lookup misses and the field is
            ' inserted. unhex() accepts the lowercase id returned by the insert.
            If Shopware6_Zusatzfeld_Insert(Feldname, SetID) = "!" Then Return "Es gab einen Fehler das Zusatzfeld anzulegen - prüfen Sie das Protokoll!"
        End If

        'existiert die Zuordnung
        If Shopware6_ZusatzfeldRelation_GETID(SetID, Entityname) = "" Then
            ' Example: when set and field already exist but the relation does not, only this PATCH
            ' runs. When nothing exists, all three inserts run in turn.
            If Shopware6_ZusatzfeldRelation_Insert(SetID, Entityname) = "!" Then Return "Es gab einen Fehler die Zugehörigkeit des Zusatzfeldes zur Tabelle anzulegen - prüfen Sie das Protokoll!"
        End If

        ' An empty string signals success; each failure path returns a non-empty German message.
        Return ""

    End Function

End Module
