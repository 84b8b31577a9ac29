' Checks every non-empty field assignment in the feldzuweisungen table against its stored
' USEDIDENTIFIERS column and returns True when any mismatch was logged as an error. For each row,
' the target table selects the source table list, and LL19.LL_GET_UsedIdentifierslist_Eigen
' extracts the identifiers the assignment text uses for those tables. That list is compared both
' ways with the comma-separated column. If the column is empty, it is filled with the extracted
' identifiers. Other mismatches are written through Protokoll and the shared Meldung text, and
' they set the result.
Partial Module MdlSCSWFlex6
    Public Function UsedIdentifiersSpalte_Prüfen() As Boolean
        Dim strSQL As String
        Dim fehlerdatensatz As Boolean = False
        Dim lstUI_in_der_Datenbank As New List(Of String) 'gefundene Felder in den LL19-Textdatein
        Dim lstUsedIdentifiers As New List(Of String)
        Dim LL19_UsedIdentifieres_arr As String()
        Dim LL19_UsedIdentifieres_List As New List(Of String)
        Dim strUI_einzel As String = ""


        ' Only rows with an actual assignment text are loaded, so the LL19 extraction always gets
        ' something to parse.
        strSQL = "select * from feldzuweisungen where feldzuweisung<>'';"
        FBFillDataset("Feldzuweisungen", 120, "", strSQL, "", Nothing, Nothing)
        ' An early exit returns the Boolean default False, which counts as no errors found.
        If IsNothing(FBDataset.Tables("Feldzuweisungen")) = True Then Exit Function 'wenn leer - dann gar nihts prüfen
        If FBDataset.Tables("Feldzuweisungen").Rows.Count = 0 Then Exit Function 'wenn leer - dann gar nihts prüfen

        For Each z As DataRow In FBDataset.Tables("Feldzuweisungen").Rows
            ' The comparison is case-insensitive because the target table is uppercased. Each case
            ' passes a different comma-separated source table list, so identifiers from other
            ' tables are not counted for that row.
            Select Case z.Item("ZIELTABELLE").ToString.ToUpper
                Case "ADRESSE", "ANSCHRIFT", "ANSCHRIFT_LI", "ANSCHRIFT_RE", "ANSPRECHPARTNER", "ANSPRECHPARTNER_RE", "ANSPRECHPARTNER_LI"
                    lstUI_in_der_Datenbank = LL19.LL_GET_UsedIdentifierslist_Eigen("CUSTOMER", z.Item("feldzuweisung").ToString)
                Case "VORGANG"
                    lstUI_in_der_Datenbank = LL19.LL_GET_UsedIdentifierslist_Eigen("ORDER", z.Item("feldzuweisung").ToString)
                Case "VORGANGPOSITION"
                    lstUI_in_der_Datenbank = LL19.LL_GET_UsedIdentifierslist_Eigen("ORDERLINEITEM", z.Item("feldzuweisung").ToString)
                Case "PRODUCT", "PRODUCT_TRANSLATION", "PROPERTY_GROUP_TRANSLATION", "PROPERTY_GROUP_OPTION_TRANSLATION"
                    lstUI_in_der_Datenbank = LL19.LL_GET_UsedIdentifierslist_Eigen("ARTIKEL,ARTIKEL_MANDANT_EINH,ARTIKELLIEFERANTEN,WARENGRUPPEN,ARTIKEL_MANDANT_ARTAP1,ARTIKEL_MANDANT_ARTAP2,ARTIKEL_MANDANT_ARTAP3,ARTIKEL_MANDANT_ARTAP4,ARTIKEL_MANDANT_ARTAP5,ARTIKEL_MANDANT_ARTAP6,ARTIKEL_MANDANT_ARTAP7,ARTIKEL_MANDANT_ARTAP8,ARTIKEL_MANDANT_ARTAP9,ARTIKEL_MANDANT_ARTAP10,FREIETABELLE001,FREIETABELLE002,FREIETABELLE003,ARTIKEL_STSCHL_MANDANT_UST,ARTIKELZUSAETZE", z.Item("feldzuweisung").ToString)
                Case "PRODUCT_MANUFACTURER", "PRODUCT_MANUFACTURER_TRANSLATION"
                    lstUI_in_der_Datenbank = LL19.LL_GET_UsedIdentifierslist_Eigen("ADRESSEN,ADRESSEN_RE_ANSCHRIFT,ANSCHRIFTEN_RE", z.Item("feldzuweisung").ToString)
                Case "CATEGORY", "CATEGORY_TRANSLATION"
                    lstUI_in_der_Datenbank = LL19.LL_GET_UsedIdentifierslist_Eigen("ARTIKELKATEGORIEN", z.Item("feldzuweisung").ToString)
                Case "ZUBEHÖR"
                    lstUI_in_der_Datenbank = LL19.LL_GET_UsedIdentifierslist_Eigen("ARTIKELZUSAETZE", z.Item("feldzuweisung").ToString)
                Case Else
                    ' An unknown target table is only logged and the row is skipped. It does not
                    ' set the error result.
                    Protokoll.WriteErrorEntry("Die Zieltabelle: " & z.Item("ZIELTABELLE").ToString & " wurde nicht vordefiniert!")
                    Continue For
            End Select

            ' Splitting an empty column yields a one-element array holding "". The check further
            ' down relies on this to recognise an empty column. For example, "name,ort" becomes
            ' {"NAME","ORT"}.
            LL19_UsedIdentifieres_arr = z.Item("USEDIDENTIFIERS").ToString.ToUpper.Split(","c)
            LL19_UsedIdentifieres_List = ConvertStringArray2ListOfString(LL19_UsedIdentifieres_arr, False) 'String-Array in eine Stringliste umwandeln.
            'Was habe ich: die Cursor-Text (Produktionsfunktion) und die UsedIdentifiersspalte (LL19_UsedIdentifieres_List)
            'Jetzt vergleich.... LL19_UsedIdentifieres_List gegen lstUI_in_der_Datenbank - alles identisch oder gibt es etwas was zuviel in den LL19_UsedIdentifieres_arr steht?

            'Prüfsyntax: ist alles im Textbaustein enthalten, das es in der Spalte der Usedidentifiers gibt?

            For Each strUI_einzel In lstUI_in_der_Datenbank '= von der Datenbank (gefiltert auf die Tabellenfelder/RacheCursortext) 
                'so was würde man dann nicht finden: Ersatz_ZOLLTARIFNUMMER	
                'Ersatz_LAND_URSPRUNG
                'Ersatz_LG_GEWICHT
                'Ersatz_LSTKZ_PAKET
                If Not LL19_UsedIdentifieres_List.Contains(strUI_einzel.ToUpper) And strUI_einzel <> "" Then 'x = Feldliste in der Datenbank(UI/Textdatei), die nicht enthalten sind in der UsedIdentifiers-Liste des Cursors
                    ' This is the first direction of the check. Each extracted identifier must
                    ' appear in the stored column. The message is rebuilt from scratch for every
                    ' identifier that is missing.
                    Meldung = "Bei der Feldzuweisung vom Feld: " & z.Item("Feldname").ToString & " aus der Quelltabelle: " & z.Item("Quelltabelle").ToString & " und der Zieltabelle: " & z.Item("ZIELTABELLE").ToString & " stimmt etwas in der Zuweisung nicht." & vbCrLf
                    Meldung = Meldung & "Die Zuweisung lautet: " & vbCrLf
                    Meldung = Meldung & z.Item("Feldzuweisung").ToString & vbCrLf
                    Meldung = Meldung & "da sollten eigentlich die Tabellenfelder: " & vbCrLf

                    For Each UsedIdentEigen As String In lstUI_in_der_Datenbank
                        Meldung = Meldung & UsedIdentEigen & vbCrLf
                    Next
                    Meldung = Meldung & "verwendet sein und so hinterlegt sein - tatsächlich wurden aber diese Felder hinterlegt: " & vbCrLf
                    For Each UsedIdentEigen As String In LL19_UsedIdentifieres_arr
                        Meldung = Meldung & UsedIdentEigen & vbCrLf
                    Next
                    Meldung = Meldung & "Bitte prüfen Sie die Feldzuweisungen - gehen Sie in den Programmbereich der Feldzuweisung, wo man die Felder der entsprechenden Zieltabelle definiert und klicken da auf die Lupe."""

                    ' The column is only repaired automatically when it is completely empty. Any
                    ' non-empty but differing content is reported instead.
                    If LL19_UsedIdentifieres_arr.Length = 1 And LL19_UsedIdentifieres_arr(0).ToString = "" Then
                        'Usedidentifiers ist leer 
                        'die Daten jetzt in die Spalte schreiben.
                        strSQL = "Update feldzuweisungen set usedidentifiers='"
                        ' The extracted identifiers are joined with commas and single quotes are
                        ' doubled for the SQL literal, so {"NAME","ORT"} gives
                        ' usedidentifiers='NAME,ORT'. With an empty column every extracted
                        ' identifier is missing, so the same UPDATE runs once per identifier.
                        For Each UsedIdentEigen As String In lstUI_in_der_Datenbank
                            strSQL = strSQL & UsedIdentEigen.Replace("'", "''") & ","
                        Next
                        ' Left removes the trailing comma before the closing quote. The list
                        ' cannot be empty here because this code runs inside the loop over it.
                        strSQL = Left(strSQL, strSQL.Length - 1) & "'"

                        ' The row is addressed by its ID column, appended as text.
                        strSQL = strSQL & " where feldzuweisungen.id=" & z.Item("ID").ToString & ";"
                        FBExecuteSQLNonQuery(strSQL, Nothing, "")
                        ' Meldung is overwritten with a short success note. An auto-correction is
                        ' logged as a procedure entry and does not affect the return value.
                        Meldung = "Eine Feldzuweisung im Feld: " & z.Item("Feldname").ToString & " wurde automatisch korrigiert."
                        Protokoll.WriteEntryProcedure("UsedIdentifiers:" & Meldung, 999)

                    Else
                        ' Only this branch of the first check marks the result as failed.
                        Protokoll.WriteErrorEntry(Meldung)
                        fehlerdatensatz = True
                    End If
                End If
            Next
            ' This is the reverse direction: every stored identifier must also be extracted from
            ' the assignment text. Empty entries, such as the single "" from an empty column, are
            ' skipped. The in-memory list is not reloaded after an automatic update.
            For Each strUI_einzel In LL19_UsedIdentifieres_List
                If Not lstUI_in_der_Datenbank.Contains(strUI_einzel.ToUpper) And strUI_einzel <> "" Then
                    Meldung = "Bei der Feldzuweisung vom Feld: " & z.Item("Feldname").ToString & " aus der Quelltabelle: " & z.Item("Quelltabelle").ToString & " und der Zieltabelle: " & z.Item("ZIELTABELLE").ToString & " stimmt etwas in der Zuweisung nicht." & vbCrLf
                    Meldung = Meldung & "Die Zuweisung lautet: " & vbCrLf
                    Meldung = Meldung & z.Item("Feldzuweisung").ToString & vbCrLf
                    Meldung = Meldung & "Das System meldet, dass folgende Tabellenfelder in der Feldzuweisung vorkommen: " & vbCrLf

                    For Each UsedIdentEigen As String In lstUI_in_der_Datenbank
                        Meldung = Meldung & UsedIdentEigen & vbCrLf
                    Next
                    Meldung = Meldung & "tatsächlich wurden aber diese Tabellenfelder gefunden." & vbCrLf
                    For Each UsedIdentEigen As String In LL19_UsedIdentifieres_List
                        Meldung = Meldung & UsedIdentEigen & vbCrLf
                    Next
                    Meldung = Meldung & "Bitte prüfen Sie die Feldzuweisungen - gehen Sie in den Programmbereich der Feldzuweisung, wo man die Felder der entsprechenden Zieltabelle definiert und klicken da auf die Lupe."

                    'diese Meldung wird angezeigt.... 
                    Protokoll.WriteErrorEntry(Meldung)
                    ' A surplus stored identifier always counts as an error. No automatic
                    ' correction happens in this direction.
                    fehlerdatensatz = True
                End If
            Next

        Next
        ' The result is True if any row produced an error entry in either direction, and False
        ' otherwise, including when every mismatch was auto-corrected.
        Return fehlerdatensatz
    End Function
End Module
