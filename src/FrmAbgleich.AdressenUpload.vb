' Sends changes from büro+ address data to an online store's customer records, running as a
' BackgroundWorker job. The job takes every büro+ address whose LtzAend lies between the last
' successful run and the moment the job began. For each contact person of such an address that has
' a CS_SC6 link, it builds one sorted key/value list. That list holds the mapped customer fields,
' one block per linked customer address, and the custom_fields already stored online, and it is
' passed to Shopware6_Customer_Update. Progress and errors go to the GUI only through
' ReportProgress. The end of the time window is saved as the new start only when the run reaches
' the end without being cancelled.
Imports System.ComponentModel
Imports BpNT

Partial Public Class FrmAbgleich
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' DoWork handler: all work runs on the worker thread, so the GUI is only touched through
    ''' worker.ReportProgress. A cancel request is checked after each mapping row, each contact and
    ''' each address, and it leaves through Exit Sub, which skips the timestamp update at Abschluss.
    ''' </summary>
    Private Sub BGWUP_Adresse_DoWork(sender As Object, e As System.ComponentModel.DoWorkEventArgs) Handles BGWUP_Adresse.DoWork
        Dim worker As BackgroundWorker = CType(sender, BackgroundWorker)
        ' One progress object is reused for every report. Art selects which of its fields the
        ' receiver reads, for example DGVStatusmeldung, Meldung or the counter fields.
        Dim Statusmeldung As New BGWProgress
        Dim UpdateLtztePruefung As DateTime
        ' Start of the time window: the date of the last successful upload, read from the program
        ' parameters.
        Dim LtztePruefungParameter As DateTime = CDate(FBGetProgrammParameter("SYNCZEIT_ADRESSEUP_LTZERFOLG", FBProgramParameterType.DATE, "APPPARAMETER", Nothing))
        ' Set to Now here, but replaced by the stored parameter once both record counts have been
        ' checked.
        Dim NewLtztePruefung As DateTime = Now
        Dim Rekordanzahl As Integer = 0
        Dim Adressenzaehler As Integer
        Dim BPRekordanzahl As Integer
        Dim FelderFehlerzaehler As Integer
        Dim BpAdrId As Integer
        Dim BpAspId As Integer
        ' Restarted for each address, so the logged time covers one address and all of its
        ' contacts.
        Dim Laufzeitanzeiger As New Stopwatch

        ' holt sich seine Parameter aus der Datenbank.
        ' Eine Statusmeldung an das GUI wird an das backgroundWorker geschickt, die dann erst das GUI betreffen.
        Dim AdrNr As String
        Dim AnsNr As Integer
        Dim CS_SC6_BP_ID As String ' SWID von cs_sc6

        Dim AdressSuchstring As String
        Dim CS_SC6_SW_ID As String ' ID von cs_sc6
        Dim SQL As String
        ' Holds the two target table names, customer and customer_address, used to look up which
        ' formula variables the mappings need.
        Dim BpFeldnameObjektarray As New HashSet(Of String)
        Dim BpFeldNameListJson As String = "" ' die Felder werden in einer durch Kommatrennung zusammengefassten Form abgelegt

        ' The variable names returned for the mappings. The same set is passed to every
        ' LL_GetVariables_From_BP call.
        Dim LLZielFeldnameObjektarray As New HashSet(Of String) ' hier werden die SchnittstellenfelderObject aus den Tabellen Feldzuweisungen für die Tabellen ADRESSEN, ANSCHRIFTEN und ine Json Zeile geschrieben
        Dim LLZielFeldnameListJson As String = "" ' die Felder werden in einer durch Kommatrennung zusammengefassten Form abgelegt
        Dim Feldzuweisungsrow As DataRow
        Dim Bestandteil As String
        Dim Zuweisung As String

        ' Collects everything for one contact's update, keyed by a target path that starts with a
        ' type letter, such as s_customFields.x or i_addresses[0].customFields.y. Because each Add
        ' is guarded by ContainsKey, the first value stored under a key wins. Mapped values are
        ' added before the values read online, so a mapped value always takes priority over the
        ' stored one.
        Dim SortedList As New SortedDictionary(Of String, Object)
        ' A single Chilkat JSON object, reused to parse the online custom_fields first of the
        ' customer and then of each address. It is cleared before every Load.
        Dim CustomFields_JSON_Controller As New Chilkat.JsonObject
        Dim SClink As String, SW_Customer_ID As String, Value1 As String
        Dim ErrorText As String
        ' Removes any range left on BPAdressen, so that RecordCount below counts all addresses and
        ' not just a filtered subset.
        If BPAdressen.IsRanged Then
            BPAdressen.CancelRange()
        End If
        BPAdressen.First()

        ' Total count of addresses, used only in the status text that compares the changed count
        ' with the total.
        BPRekordanzahl = BPAdressen.RecordCount
        ' With no addresses at all, the job jumps straight to Abschluss.
        If BPRekordanzahl = 0 Then
            Meldung = "Keine Adressen im büro+ gefunden."
            Protokoll.WriteEntryProcedure(Meldung, 999)
            Statusmeldung.Art = BGWProgressArt.DGVSTATUSMELDUNG
            Statusmeldung.DGVStatusmeldung = Meldung
            worker.ReportProgress(0, Statusmeldung)
            GoTo Abschluss
        End If

        ' The contacts table must also contain data. If it is empty, nothing could be linked, and
        ' the job jumps to Abschluss.
        BPAnsprechpartner.First()
        If BPAnsprechpartner.RecordCount = 0 Then
            Meldung = "Keine Ansprechpartner im büro+ gefunden."
            Protokoll.WriteEntryProcedure(Meldung, 999)
            Statusmeldung.Art = BGWProgressArt.DGVSTATUSMELDUNG
            Statusmeldung.DGVStatusmeldung = Meldung
            worker.ReportProgress(0, Statusmeldung)
            GoTo Abschluss
        End If

        ' The window runs from the last stored success time to the time captured now. Changes
        ' saved in büro+ while the loop is running fall after this upper bound and are picked up
        ' by the next run.
        NewLtztePruefung = LtztePruefungParameter
        UpdateLtztePruefung = Now

        BPAdressen.First()

        ' A range on the LtzAend index limits the loop to changed addresses. For example, with a
        ' stored time of 08:00 and a start at 09:30, only addresses changed in that span are
        ' visited.
        BPAdressen.Indices("LtzAend").Select()
        BPAdressen.SetRangeStart()
        BPAdressen.Fields("LtzAend").AsDateTime = NewLtztePruefung
        BPAdressen.SetRangeEnd()
        BPAdressen.Fields("LtzAend").AsDateTime = UpdateLtztePruefung
        BPAdressen.ApplyRange()

        ' Number of addresses inside the range. It is the divisor for the progress percentage and
        ' is known to be non-zero after the check below.
        Rekordanzahl = BPAdressen.RecordCount

        ' With nothing changed, the job still passes through Abschluss, so the stored time moves
        ' forward to this run's start.
        If Rekordanzahl = 0 Then
            Meldung = "Seit der letzten Prüfung vom " + NewLtztePruefung.ToString + " gab es keine Änderungen."
            Protokoll.WriteEntryProcedure(Meldung, 999)
            Statusmeldung.Art = BGWProgressArt.DGVSTATUSMELDUNG
            Statusmeldung.DGVStatusmeldung = Meldung
            worker.ReportProgress(0, Statusmeldung)
            GoTo Abschluss
        End If

        BpFeldnameObjektarray.Clear()
        BpFeldnameObjektarray.Add("customer")
        BpFeldnameObjektarray.Add("customer_address")


        LLZielFeldnameObjektarray.Clear()
        ' Finds the formula variables that the customer and customer_address mappings refer to, so
        ' that only those are loaded from büro+.
        LLZielFeldnameObjektarray = GetBenötigteZuweisungsVariablen(BpFeldnameObjektarray, Nothing, "", "", True, Nothing)
        ' Customer-Updates
        SQL = "Select * from Feldzuweisungen where ( Zieltabelle='customer' or Zieltabelle='customer_address') and char_length(FELDZUWEISUNG )>0 and UPPER(INAKTIV)<>'TRUE' and UPORDOWN='UP' and invisible=0 order by feldname;"
        ' Loads the active upload mappings for both target tables that have a non-empty
        ' assignment, ordered by field name. Both passes below walk this same table; each pass
        ' filters by ZIELTABELLE itself.
        FBFillDataset("FeldzuweisungenCustomer", 281, "", SQL, "", Nothing, Nothing)

        Protokoll.WriteEntryProcedure("büro+ Uploadadressen prüfen ab: " & NewLtztePruefung.ToString, 999)

        Meldung = BPAdressen.RecordCount.ToString + " Adressen von insgesamt " + BPRekordanzahl.ToString + " Adressen werden ab " + NewLtztePruefung.ToString + " geprüft."
        Statusmeldung.Art = BGWProgressArt.DGVSTATUSMELDUNG
        Statusmeldung.DGVStatusmeldung = Meldung
        worker.ReportProgress(0, Statusmeldung)
        ' Counts visited addresses for the progress bar. It counts addresses, not contacts.
        Adressenzaehler = 0

#Region "Adressen"
        ' Nun werden die Felder mit FIX-Zuweisungen aktualisiert
        While Not BPAdressen.Eof
            ' Reset and Start together make the stopwatch measure only the current address.
            Laufzeitanzeiger.Reset()
            Laufzeitanzeiger.Start()

            ' The address number is the key that links the address to its contacts and postal
            ' addresses. DBNull becomes an empty string.
            AdrNr = StringNOTDBNull(BPAdressen_AdrNr.Text, "")
            Protokoll.WriteEntryProcedure("Adresse: " & AdrNr & " wird geprüft.", 999)


            ' A range left from an earlier step would hide contacts from the key search, so it is
            ' removed first.
            If BPAnsprechpartner.IsRanged Then
                BPAnsprechpartner.CancelRange()
            End If
            ' The index is ordered by AdrNr, AnsNr and AspNr. With KeyFieldCount = 1, GotoKey
            ' matches on AdrNr only and lands on the first contact of this address.
            BPAnsprechpartner.Indices("AdrNrAnsNrAspNr").Select()
            BPAnsprechpartner.First()
            BPAnsprechpartner.SetKey()
            BPAnsprechpartner.Fields("AdrNr").AsString = AdrNr
            BPAnsprechpartner.KeyFieldCount = 1
            If BPAnsprechpartner.GotoKey Then
                ' Walks the contacts in index order while AdrNr still matches. For example, for
                ' address 10010 it visits (10010,0,1) and (10010,1,1), then stops at the first
                ' record of 10011.
                While Not BPAnsprechpartner.Eof And BPAnsprechpartner.Fields("AdrNr").AsString = AdrNr

                    ' Suche in CS_SC6_SW nach der Adresse, dort kann als bpaspid nur die Stelle "AnsNr" aus BP sein.
                    AdressSuchstring = "Select swid from CS_SC6 where bptable='ANSPRECHPARTNER' and bpid = " & BPAnsprechpartner.Fields("Id").Value.ToString & ";"
                    ' Looks up the online id linked to this contact's büro+ Id. An empty result
                    ' means the contact is not linked, so it is skipped without any update.
                    CS_SC6_SW_ID = MySQLGetStringVALUE(AdressSuchstring)
                    If CS_SC6_SW_ID <> "" Then

                        ' AnsNr tells which postal address of this büro+ address the contact
                        ' belongs to. DBNull becomes 0.
                        AnsNr = IntegerNotDBNull(BPAnsprechpartner.Fields("AnsNr").Value, 0)
                        ' nun Anschrift, auf die der Ansprechpartner verweist auswählen.
                        If BPAnschriften.IsRanged Then
                            BPAnschriften.CancelRange()
                        End If
                        BPAnschriften.First()
                        ' Positions BPAnschriften on the postal address with the same AdrNr and
                        ' AnsNr, so the ANSCHRIFTEN variables below are read from the right
                        ' record.
                        BPAnschriften.Indices("AdrNrAnsNr").Select()
                        BPAnschriften.SetKey()
                        BPAnschriften.Fields("AdrNr").AsString = AdrNr
                        BPAnschriften.Fields("AnsNr").AsInteger = AnsNr

                        ' If no postal address exists, an error is logged and the contact is
                        ' skipped. No update is sent for it.
                        If Not BPAnschriften.GotoKey Then
                            Meldung = "Zum Ansprechpartner mit der Anschriftnummer: " & AnsNr.ToString & " und der Adressnummer: " & AdrNr & " kann keine Anschrift gefunden werden." + vbNewLine
                            Meldung = Meldung & "Dieses Problem kann es eigentlich gar nicht geben. Eine Anschrift hat einen Ansprechpartner. Gibt es einen Ansprechpartner, dann MUSS es dazu eine Anschrift geben." + vbNewLine
                            Meldung = Meldung & "Prüfen Sie die Daten im büro+!"
                            Protokoll.WriteErrorEntry(Meldung)
                            ' an dieser Stelle ist eine Abhandlung überflüssig.
                            GoTo sofortspeichern
                        End If

                        BpAspId = IntegerNotDBNull(BPAnsprechpartner.Fields("ID").Value, 0)

                        ' Loads the formula variables from the current records of the three büro+
                        ' tables. The cursors must already be on this address, contact and postal
                        ' address, because every formula below is evaluated against these values.
                        LL_GetVariables_From_BP("ADRESSEN", "ADRESSEN", True, LLZielFeldnameObjektarray, False, True)
                        LL_GetVariables_From_BP("ANSCHRIFTEN", "ANSCHRIFTEN", False, LLZielFeldnameObjektarray, False, True)
                        LL_GetVariables_From_BP("ANSPRECHPARTNER", "ANSPRECHPARTNER", False, LLZielFeldnameObjektarray, False, True)

                        ' der Algorythmus ist für die JSON-Zeilen ähnlich, jedoch muss, vor allem bei den Arrays für die Adressen/Anschriften
                        ' und für die Ansprechpartner der Array-Index angehangen werden. Z.B. customFields[1].Feldname... 
                        ' Alles was nicht für die Adresse gilt, wird anhand der Adresse in einer Array-Liste ermittelt. 
                        ' Die Reihenfolge spielt dabei prinzipiell keine Rolle, nur das Hinzufügen des Anschriftindex ist als Stringwert bei Adressen in der Mehrzahl sehr wichtig.
                        SortedList.Clear()
                        ' Customer pass: evaluates each mapping against the loaded variables. The
                        ' list was emptied just before, so it holds nothing from the previous
                        ' contact.
                        For Each Feldzuweisungsrow In FBDataset.Tables("FeldzuweisungenCustomer").Rows
                            ' Rows flagged FELDNOUPDATE are used when records are created, but
                            ' never in this update.
                            If Feldzuweisungsrow("FELDNOUPDATE").ToString.ToUpper <> "TRUE" Then
                                Zuweisung = CType(Feldzuweisungsrow.Item("Feldzuweisung"), String)
                                ' LL_FXWert is a shared structure. Every input and output is reset
                                ' here, so a value, message or error flag from the previous field
                                ' cannot carry over.
                                LL_FXWert.Fehler_erhalten = False
                                LL_FXWert.FeldTyp = Feldzuweisungsrow("FELDTYP").ToString.ToUpper
                                LL_FXWert.FXFormel = Zuweisung
                                LL_FXWert.FXWert = ""
                                LL_FXWert.Meldung = ""
                                LL_FXWert.AddFeldTyp2Feldname = True
                                LL_FXWert.Zieltabelle = "customer"
                                LL_FXWert.Zieldataset = Nothing
                                LL_FXWert.Feldname = Feldzuweisungsrow("Feldname").ToString

                                ' The evaluated result comes back in the returned structure:
                                ' FXWert holds the value, and Fehler_erhalten and Meldung report
                                ' problems.
                                LL_FXWert = LL_GetFXValue(LL_FXWert)
                                ' A field whose formula failed adds nothing to the list. The GUI
                                ' is told only when the logging level is above zero.
                                If LL_FXWert.Fehler_erhalten Then
                                    If Protokoll_Protokollierstufe > 0 Then ' jetzt erscheint die Fehlermeldung also nur noch kurz im DebugFenster. Es wird keine Maske mehr aufgerufen. Im Protokoll steht dann: Fehler beim Feld: ....
                                        Statusmeldung.Art = BGWProgressArt.FEHLER
                                        Statusmeldung.Meldung = AdrNr.ToString + " Fehler beim Feld: " + LL_FXWert.Feldname + "--> Protokoll!"
                                        worker.ReportProgress(0, Statusmeldung)
                                    End If
                                Else
                                    ' A message without an error flag is reported, but the value
                                    ' is still used.
                                    If LL_FXWert.Meldung <> "" Then
                                        Statusmeldung.Art = BGWProgressArt.FEHLER
                                        Statusmeldung.Meldung = LL_FXWert.Meldung
                                        worker.ReportProgress(0, Statusmeldung)
                                    End If
                                    ' The first Case only catches a FELDNAME equal to that exact
                                    ' literal text, so normal rows take Case Else.
                                    Select Case Feldzuweisungsrow("FELDNAME").ToString
                                        Case "<hier besonderen Namen eintragen, falls es was besonderes gibt"



                                        Case Else
                                            ' customfields die auch Felder enthalten können z.B. (_custom.Feldname.) 
                                            ' Bei customer_address wird es zwar nie eine Anschriftennummer geben, das ist irgendwie blöd, aber es passt zur Verwaltung bei Integration/Anlegen
                                            If (LL_FXWert.Feldname.ToLower.StartsWith("s_custom:") And Feldzuweisungsrow("ZIELTABELLE").ToString.ToUpper = "CUSTOMER") Then
                                                Try
                                                    Value1 = "s_customFields." + Mid(LL_FXWert.Feldname, 10)
                                                    If Not SortedList.ContainsKey(Value1) Then
                                                        SortedList.Add(Value1, LL_FXWert.FXWert)
                                                    End If
                                                Catch Exception As Exception
                                                    ErrorText = "Customer: " + AdrNr.ToString + ": Es gab einen Fehler ein String Custom-Feldwert bei customer hinzuzufügen: " + LL_FXWert.Feldname + " - " + LL_FXWert.FXWert.ToString
                                                    Protokoll.WriteErrorEntry(ErrorText)
                                                End Try
                                                Exit Select
                                            End If

                                            ' Same as the string case, but the key is prefixed i_
                                            ' so that the value is filed as an integer custom
                                            ' field.
                                            If (LL_FXWert.Feldname.ToLower.StartsWith("i_custom:") And Feldzuweisungsrow("ZIELTABELLE").ToString.ToUpper = "CUSTOMER") Then
                                                Try
                                                    Value1 = "i_customFields." + Mid(LL_FXWert.Feldname, 10)
                                                    If Not SortedList.ContainsKey(Value1) Then
                                                        SortedList.Add(Value1, LL_FXWert.FXWert)
                                                    End If
                                                Catch Exception As Exception
                                                    ErrorText = "Customer: " + AdrNr.ToString + ": Es gab einen Fehler ein Integer Custom-Feldwert bei customer hinzuzufügen: " + LL_FXWert.Feldname + " - " + LL_FXWert.FXWert.ToString
                                                    Protokoll.WriteErrorEntry(ErrorText)
                                                End Try
                                                Exit Select
                                            End If

                                            ' Same pattern, with a b_ prefix for boolean custom
                                            ' fields.
                                            If (LL_FXWert.Feldname.ToLower.StartsWith("b_custom:") And Feldzuweisungsrow("ZIELTABELLE").ToString.ToUpper = "CUSTOMER") Then
                                                Try
                                                    Value1 = "b_customFields." + Mid(LL_FXWert.Feldname, 10)
                                                    If Not SortedList.ContainsKey(Value1) Then
                                                        SortedList.Add(Value1, LL_FXWert.FXWert)
                                                    End If
                                                Catch Exception As Exception
                                                    ErrorText = "Customer: " + AdrNr.ToString + ": Es gab einen Fehler ein Boolean Custom-Feldwert bei customer hinzuzufügen: " + LL_FXWert.Feldname + " - " + LL_FXWert.FXWert.ToString
                                                    Protokoll.WriteErrorEntry(ErrorText)
                                                End Try
                                                Exit Select
                                            End If

                                            ' Same pattern, with a z_ prefix. The error text for
                                            ' this case calls the value a double.
                                            If (LL_FXWert.Feldname.ToLower.StartsWith("z_custom:") And Feldzuweisungsrow("ZIELTABELLE").ToString.ToUpper = "CUSTOMER") Then
                                                Try
                                                    Value1 = "z_customFields." + Mid(LL_FXWert.Feldname, 10)
                                                    If Not SortedList.ContainsKey(Value1) Then
                                                        SortedList.Add(Value1, LL_FXWert.FXWert)
                                                    End If
                                                Catch Exception As Exception
                                                    ErrorText = "Customer: " + AdrNr.ToString + ": Es gab einen Fehler ein Double Custom-Feldwert bei customer hinzuzufügen: " + LL_FXWert.Feldname + " - " + LL_FXWert.FXWert.ToString
                                                    Protokoll.WriteErrorEntry(ErrorText)
                                                End Try
                                                Exit Select
                                            End If

                                            ' Custom fields of customer_address are left to the
                                            ' address pass. Here they only need to be kept out of
                                            ' the customer-level keys.
                                            If (LL_FXWert.Feldname.ToLower.StartsWith("s_custom:") And Feldzuweisungsrow("ZIELTABELLE").ToString.ToUpper = "CUSTOMER_ADDRESS") Then
                                                ' das wird der Normalfall sein, der Admin muss sich selbst kümmmern, hier kümmern wir uns nicht um eine Anschriftennummer.
                                                Exit Select
                                            End If

                                            If (LL_FXWert.Feldname.ToLower.StartsWith("i_custom:") And Feldzuweisungsrow("ZIELTABELLE").ToString.ToUpper = "CUSTOMER_ADDRESS") Then
                                                Exit Select
                                            End If

                                            If (LL_FXWert.Feldname.ToLower.StartsWith("b_custom:") And Feldzuweisungsrow("ZIELTABELLE").ToString.ToUpper = "CUSTOMER_ADDRESS") Then
                                                Exit Select
                                            End If

                                            If (LL_FXWert.Feldname.ToLower.StartsWith("z_custom:") And Feldzuweisungsrow("ZIELTABELLE").ToString.ToUpper = "CUSTOMER_ADDRESS") Then
                                                Exit Select
                                            End If

                                            ' Plain address fields are sent per address below, not as customer fields.
                                            If Feldzuweisungsrow("ZIELTABELLE").ToString.ToUpper = "CUSTOMER_ADDRESS" Then
                                                Exit Select
                                            End If

                                            ' Every remaining customer field keeps its name, type
                                            ' letter included, as its key.
                                            Try
                                                ' In der Ansprechpartneradresse oder auch in der Ansprechpartnergruppe steht das NICHT zur Verfügung und kann als String formatiert werden.
                                                If Not SortedList.ContainsKey(LL_FXWert.Feldname) Then
                                                    SortedList.Add(LL_FXWert.Feldname, LL_FXWert.FXWert)
                                                End If
                                            Catch Exception As Exception
                                                ErrorText = "Adresse: " + AdrNr.ToString + ": Es gab einen Fehler ein Feldwert bei Adresse (hier Kundenkonto) zu ändern: " + LL_FXWert.Feldname + " - " + LL_FXWert.FXWert.ToString + vbNewLine + Exception.Message
                                                Protokoll.WriteErrorEntry(ErrorText)
                                            End Try

                                    End Select
                                End If
                            End If
                            ' Checked after each mapping row, so a cancel stops the job within one
                            ' field evaluation.
                            If worker.CancellationPending Then
                                e.Cancel = True
                                Exit Sub
                            End If
                        Next
#Region "Online Customer Select see BP to MySQLTransfer"
                        ' Reads the customer's current custom_fields from the online database. The
                        ' linked id is a hex string, and unhex turns it back into the binary id.
                        ' Backslashes and single quotes are doubled before the value is placed
                        ' into the SQL text. DBNull becomes an empty string.
                        Value1 = StringNOTDBNull(MySQLGetStringVALUE("Select custom_fields from customer where customer.id=unhex('" + CS_SC6_SW_ID.Replace("\", "\\").Replace("'", "''") + "');"), "")

                        CustomFields_JSON_Controller.Clear()
                        Protokoll.WriteEntry("Ausgelesene customfields aus der Tabelle Customer: " + Value1, 10)
                        CustomFields_JSON_Controller.Load(Value1)
                        Dim i As Integer
                        Dim FeldName As String
                        Dim FeldValue As String

                        ' Walk the members from the last index down. DeleteAt(i) shifts only the
                        ' members after i, so the ones still to visit keep their index. The
                        ' deleted member is added back by UpdateInt as a JSON number, e.g. the
                        ' text "5" becomes 5; a text that is not a number stays as it is. Names
                        ' are compared in lower case, so the set must hold lower-case names.
                        If CustomFields_Alle_Integer_Felder.Count > 0 And CustomFields_JSON_Controller.Size > 0 Then
                            i = CustomFields_JSON_Controller.Size - 1
                            While i >= 0
                                FeldName = CustomFields_JSON_Controller.NameAt(i)
                                If CustomFields_Alle_Integer_Felder.Contains(FeldName.ToLower) AndAlso IsNumeric(CustomFields_JSON_Controller.StringAt(i)) Then
                                    FeldValue = CustomFields_JSON_Controller.StringAt(i)
                                    CustomFields_JSON_Controller.DeleteAt(i)
                                    CustomFields_JSON_Controller.UpdateInt(FeldName, CInt(FeldValue))
                                End If
                                i -= 1
                            End While
                        End If

                        ' Members named in the boolean set are turned into JSON booleans. Only 1
                        ' or TRUE in any case gives true; anything else gives false. For example,
                        ' "1" becomes true, while "yes" and "0" become false. The walk runs
                        ' backwards, as in the integer loop above.
                        If CustomFields_Alle_Boolean_Felder.Count > 0 And CustomFields_JSON_Controller.Size > 0 Then
                            i = CustomFields_JSON_Controller.Size - 1
                            While i >= 0
                                FeldName = CustomFields_JSON_Controller.NameAt(i)
                                If CustomFields_Alle_Boolean_Felder.Contains(FeldName.ToLower) Then
                                    FeldValue = CustomFields_JSON_Controller.StringAt(i)
                                    CustomFields_JSON_Controller.DeleteAt(i)
                                    If FeldValue = "1" Or FeldValue.ToUpper = "TRUE" Then
                                        CustomFields_JSON_Controller.UpdateBool(FeldName, True)
                                    Else
                                        CustomFields_JSON_Controller.UpdateBool(FeldName, False)
                                    End If
                                End If
                                i -= 1
                            End While
                        End If


                        ' Adds the stored custom fields that no mapping has set, so the update
                        ' carries them as well. Keys already filled by a mapping keep the mapped
                        ' value. The type is looked up by the member name.
                        For i = 0 To CustomFields_JSON_Controller.Size - 1
                            FeldName = CustomFields_JSON_Controller.NameAt(i)
                            Select Case CustomFields_JSON_Controller.JsonTypeOf(FeldName)
                                ' Array members are skipped and are not part of the update.
                                Case 4 'Array
                                    ' macht man nicht, können ja auch nicht geändert werden
                                    Continue For
                                ' A numeric member is read with IntAt and filed under
                                ' i_customFields.
                                Case 2 ' Integer
                                    Dim FeldwertInteger As Integer = CInt(CustomFields_JSON_Controller.IntAt(i))
                                    If Not SortedList.ContainsKey("i_customFields." + FeldName) Then
                                        SortedList.Add("i_customFields." + FeldName, FeldwertInteger)
                                    End If
                                    Continue For
                                ' This type is read with StringAt and filed under s_customFields.
                                Case 1
                                    Dim FeldwertString As String = CType(CustomFields_JSON_Controller.StringAt(i), String)
                                    If Not SortedList.ContainsKey("s_customFields." + FeldName) Then
                                        SortedList.Add("s_customFields." + FeldName, FeldwertString)
                                    End If
                                    Continue For
                                ' These two type codes add nothing to the list. The value read in
                                ' the first of them is not used.
                                Case 5
                                    Dim FeldwertBoolean As Boolean = CBool(CustomFields_JSON_Controller.BoolAt(i))
                                    Continue For
                                Case 6
                                    Continue For
                            End Select
                        Next

#End Region

                        ' nun  müssen die zu einer Anschrift gehörenden Customer_Addresses
                        ' ermittelt werden.
                        ' bei vorhandener Liste enthält sie den ersten Array der Anschriften, der "addresses".
                        SQL = "SELECT `CS_SC6`.`swid`, `CS_SC6`.`bpid`, `CS_SC6`.`bpaspid`"
                        SQL += " FROM"
                        SQL += " `customer_address`"
                        SQL += " INNER JOIN `customer` ON (`customer_address`.`customer_id` = `customer`.`id`)"
                        SQL += " INNER JOIN `CS_SC6` ON (hex(`customer_address`.`id`) = `CS_SC6`.`swid`)"
                        SQL += " WHERE"
                        SQL += " `customer`.`id` = unhex('" + CS_SC6_SW_ID.Replace("\", "\\").Replace("'", "''") + "');"

                        ' Fills MySQLDataset table CS_SC6 with the rows from the query above,
                        ' which the loop below reads.
                        MySQLFillDataset("CS_SC6", 31, "", SQL, "")
                        ' nur weitermachen, wenn es Anschriften gibt.
                        If MySQLDataset.Tables("CS_SC6").Rows.Count = 0 Then
                            GoTo sofortspeichern
                        End If
                        ' j counts only addresses found in büro+, so the array indices have no
                        ' gaps. For example, with three rows where the second is missing in büro+,
                        ' the indices used are 0 and 1.
                        Dim j As Integer = -1
                        For Each row As DataRow In MySQLDataset.Tables("CS_SC6").Rows
                            BPAnschriften2.First()
                            If BPAnschriften2.IsRanged Then
                                BPAnschriften.CancelRange()
                            End If
                            ' Looks up the postal address by its own Id through the second table
                            ' cursor, so BPAnschriften stays where it was.
                            BPAnschriften2.Indices("ID").Select()
                            BPAnschriften2.SetKey()
                            BPAnschriften2.Fields("ID").AsInteger = row("bpid").ToString
                            If Not BPAnschriften2.GotoKey() Then
                                Protokoll.WriteEntry("Die Anschrift mit der ID: " + row("bpaspid").ToString + " kann im büro+ nicht gefunden werden.", 999)
                                Continue For
                            End If
                            ' Incremented only after a successful lookup, so the first address
                            ' found gets index 0.
                            j += 1
                            ' Reloads the variables with ANSCHRIFTEN taken from BPAnschriften2.
                            ' Formulas in this pass see the linked address, while ADRESSEN and
                            ' ANSPRECHPARTNER stay on the current contact.
                            LL_GetVariables_From_BP("ADRESSEN", "ADRESSEN", True, LLZielFeldnameObjektarray, False, True)
                            LL_GetVariables_From_BP("ANSCHRIFTEN2", "ANSCHRIFTEN", False, LLZielFeldnameObjektarray, False, True)
                            LL_GetVariables_From_BP("ANSPRECHPARTNER", "ANSPRECHPARTNER", False, LLZielFeldnameObjektarray, False, True)

                            ' Address pass over the same mapping rows. This time only
                            ' customer_address rows add values, and each key is indexed by j.
                            For Each Feldzuweisungsrow In FBDataset.Tables("FeldzuweisungenCustomer").Rows
                                If Feldzuweisungsrow("FELDNOUPDATE").ToString.ToUpper <> "TRUE" Then
                                    Zuweisung = CType(Feldzuweisungsrow.Item("Feldzuweisung"), String)
                                    LL_FXWert.Fehler_erhalten = False
                                    LL_FXWert.FeldTyp = Feldzuweisungsrow("FELDTYP").ToString.ToUpper
                                    LL_FXWert.FXFormel = Zuweisung
                                    LL_FXWert.FXWert = ""
                                    LL_FXWert.Meldung = ""
                                    LL_FXWert.AddFeldTyp2Feldname = True
                                    ' The target table given to the evaluation is
                                    ' customer_address, whereas the customer pass gave customer.
                                    LL_FXWert.Zieltabelle = "customer_address"
                                    LL_FXWert.Zieldataset = Nothing
                                    LL_FXWert.Feldname = Feldzuweisungsrow("Feldname").ToString

                                    LL_FXWert = LL_GetFXValue(LL_FXWert)
                                    If LL_FXWert.Fehler_erhalten Then
                                        If Protokoll_Protokollierstufe > 0 Then ' jetzt erscheint die Fehlermeldung also nur noch kurz im DebugFenster. Es wird keine Maske mehr aufgerufen. Im Protokoll steht dann: Fehler beim Feld: ....
                                            Statusmeldung.Art = BGWProgressArt.FEHLER
                                            Statusmeldung.Meldung = AdrNr.ToString + " Fehler beim Feld: " + LL_FXWert.Feldname + "--> Protokoll!"
                                            worker.ReportProgress(0, Statusmeldung)
                                        End If
                                    Else
                                        If LL_FXWert.Meldung <> "" Then
                                            Statusmeldung.Art = BGWProgressArt.FEHLER
                                            Statusmeldung.Meldung = LL_FXWert.Meldung
                                            worker.ReportProgress(0, Statusmeldung)
                                        End If
                                        Select Case Feldzuweisungsrow("FELDNAME").ToString
                                            Case "<hier besonderen Namen eintragen, falls es was besonderes gibt"

                                            Case Else
                                                ' customfields die auch Felder enthalten können z.B. (_custom.Feldname.) 
                                                ' Bei customer_address wird es zwar nie eine Anschriftennummer geben, das ist irgendwie blöd, aber es passt zur Verwaltung bei Integration/Anlegen
                                                If (LL_FXWert.Feldname.ToLower.StartsWith("s_custom:") And Feldzuweisungsrow("ZIELTABELLE").ToString.ToUpper = "CUSTOMER_ADDRESS") Then
                                                    Try
                                                        ' Same nine-character prefix cut as in the customer
                                                        ' pass. For example, s_custom:farbe with j = 1
                                                        ' becomes s_addresses[1].customFields.farbe.
                                                        Value1 = "s_addresses[" & j.ToString & "].customFields." + Mid(LL_FXWert.Feldname, 10)
                                                        If Not SortedList.ContainsKey(Value1) Then
                                                            SortedList.Add(Value1, LL_FXWert.FXWert)
                                                        End If
                                                    Catch Exception As Exception
                                                        ErrorText = "CustomerAddress: " + AdrNr.ToString + ": Es gab einen Fehler ein String Custom-Feldwert bei CustomerAddress hinzuzufügen: " + LL_FXWert.Feldname + " - " + LL_FXWert.FXWert.ToString
                                                        Protokoll.WriteErrorEntry(ErrorText)
                                                    End Try
                                                    Exit Select
                                                End If

                                                If (LL_FXWert.Feldname.ToLower.StartsWith("i_custom:") And Feldzuweisungsrow("ZIELTABELLE").ToString.ToUpper = "CUSTOMER_ADDRESS") Then
                                                    Try
                                                        Value1 = "i_addresses[" & j.ToString & "].customFields." + Mid(LL_FXWert.Feldname, 10)
                                                        If Not SortedList.ContainsKey(Value1) Then
                                                            SortedList.Add(Value1, LL_FXWert.FXWert)
                                                        End If
                                                    Catch Exception As Exception
                                                        ErrorText = "CustomerAddress: " + AdrNr.ToString + ": Es gab einen Fehler ein Integer Custom-Feldwert bei CustomerAddress hinzuzufügen: " + LL_FXWert.Feldname + " - " + LL_FXWert.FXWert.ToString
                                                        Protokoll.WriteErrorEntry(ErrorText)
                                                    End Try
                                                    Exit Select
                                                End If

                                                If (LL_FXWert.Feldname.ToLower.StartsWith("b_custom:") And Feldzuweisungsrow("ZIELTABELLE").ToString.ToUpper = "CUSTOMER_ADDRESS") Then
                                                    ' The key is built before the Try, unlike the string
                                                    ' and integer cases; the result is the same.
                                                    Value1 = "b_addresses[" & j.ToString & "].customFields." + Mid(LL_FXWert.Feldname, 10)
                                                    Try
                                                        If Not SortedList.ContainsKey(Value1) Then
                                                            SortedList.Add(Value1, LL_FXWert.FXWert)
                                                        End If
                                                    Catch Exception As Exception
                                                        ErrorText = "CustomerAddress: " + AdrNr.ToString + ": Es gab einen Fehler ein Boolean Custom-Feldwert bei CustomerAddress hinzuzufügen: " + LL_FXWert.Feldname + " - " + LL_FXWert.FXWert.ToString
                                                        Protokoll.WriteErrorEntry(ErrorText)
                                                    End Try
                                                    Exit Select
                                                End If

                                                If (LL_FXWert.Feldname.ToLower.StartsWith("z_custom:") And Feldzuweisungsrow("ZIELTABELLE").ToString.ToUpper = "CUSTOMER_ADDRESS") Then
                                                    Value1 = "z_addresses[" & j.ToString & "].customFields." + Mid(LL_FXWert.Feldname, 10)
                                                    Try
                                                        If Not SortedList.ContainsKey(Value1) Then
                                                            SortedList.Add(Value1, LL_FXWert.FXWert)
                                                        End If
                                                    Catch Exception As Exception
                                                        ErrorText = "CustomerAddress: " + AdrNr.ToString + ": Es gab einen Fehler ein Double Custom-Feldwert bei CustomerAddress hinzuzufügen: " + LL_FXWert.Feldname + " - " + LL_FXWert.FXWert.ToString
                                                        Protokoll.WriteErrorEntry(ErrorText)
                                                    End Try
                                                    Exit Select
                                                End If

                                                ' Custom fields and plain fields meant for the
                                                ' customer were added in the customer pass and are
                                                ' skipped here.
                                                If (LL_FXWert.Feldname.ToLower.StartsWith("s_custom:") And Feldzuweisungsrow("ZIELTABELLE").ToString.ToUpper = "CUSTOMER") Then
                                                    Exit Select
                                                End If

                                                If (LL_FXWert.Feldname.ToLower.StartsWith("i_custom:") And Feldzuweisungsrow("ZIELTABELLE").ToString.ToUpper = "CUSTOMER") Then
                                                    Exit Select
                                                End If

                                                If (LL_FXWert.Feldname.ToLower.StartsWith("b_custom:") And Feldzuweisungsrow("ZIELTABELLE").ToString.ToUpper = "CUSTOMER") Then
                                                    Exit Select
                                                End If

                                                If (LL_FXWert.Feldname.ToLower.StartsWith("z_custom:") And Feldzuweisungsrow("ZIELTABELLE").ToString.ToUpper = "CUSTOMER") Then
                                                    Exit Select
                                                End If

                                                ' Plain customer fields were sent in the customer pass.
                                                If Feldzuweisungsrow("ZIELTABELLE").ToString.ToUpper = "CUSTOMER" Then
                                                    Exit Select
                                                End If

                                                Try
                                                    ' Inserts the array path after the two-character
                                                    ' type prefix. For example, s_street with j = 0
                                                    ' becomes s_addresses[0].street.
                                                    Value1 = Strings.Left(LL_FXWert.Feldname, 2) & "addresses[" & j.ToString & "]." & Mid(LL_FXWert.Feldname, 3)
                                                    If Not SortedList.ContainsKey(Value1) Then
                                                        SortedList.Add(Value1, LL_FXWert.FXWert)
                                                    End If
                                                Catch Exception As Exception
                                                    ErrorText = "Adresse: " + AdrNr.ToString + ": Es gab einen Fehler ein Feldwert bei Adresse zu ändern: " + LL_FXWert.Feldname + " - " + LL_FXWert.FXWert.ToString + vbNewLine + Exception.Message
                                                    Protokoll.WriteErrorEntry(ErrorText)
                                                End Try

                                        End Select
                                    End If
                                End If
                                ' The same cancellation point as in the customer pass, checked
                                ' after each mapping row.
                                If worker.CancellationPending Then
                                    e.Cancel = True
                                    Exit Sub
                                End If
                            Next
                            ' Identifies array element j by its online id. This key has no type
                            ' prefix.
                            SortedList.Add("addresses[" & j.ToString & "].id", row("swid").ToString)
#Region "Online Customer_Address Select see BP to MySQLTransfer"
                            CustomFields_JSON_Controller.Clear()
                            ' Reads this address's stored custom_fields from the online database,
                            ' using the same hex-to-binary lookup and quoting as for the customer.
                            Value1 = MySQLGetStringVALUE("Select custom_fields from customer_address where customer_address.id=unhex('" + row("swid").ToString.Replace("\", "\\").Replace("'", "''") + "');")
                            ' An empty JSON object is treated as empty text before it is loaded.
                            If Value1 = "{}" Then
                                Value1 = ""
                            End If
                            Protokoll.WriteEntry("Ausgelesene customfields aus der Tabelle Customer_Address: " + Value1, 10)
                            CustomFields_JSON_Controller.Load(Value1)

                            ' The same integer normalisation as for the customer, now applied to
                            ' this address's custom fields.
                            If CustomFields_Alle_Integer_Felder.Count > 0 And CustomFields_JSON_Controller.Size > 0 Then
                                i = CustomFields_JSON_Controller.Size - 1
                                While i >= 0
                                    FeldName = CustomFields_JSON_Controller.NameAt(i)
                                    If CustomFields_Alle_Integer_Felder.Contains(FeldName.ToLower) AndAlso IsNumeric(CustomFields_JSON_Controller.StringAt(i)) Then
                                        FeldValue = CustomFields_JSON_Controller.StringAt(i)
                                        CustomFields_JSON_Controller.DeleteAt(i)
                                        CustomFields_JSON_Controller.UpdateInt(FeldName, CInt(FeldValue))
                                    End If
                                    i -= 1
                                End While
                            End If


                            ' The same boolean normalisation as for the customer: only 1 or TRUE
                            ' in any case gives true.
                            If CustomFields_Alle_Boolean_Felder.Count > 0 And CustomFields_JSON_Controller.Size > 0 Then
                                i = CustomFields_JSON_Controller.Size - 1
                                While i >= 0
                                    FeldName = CustomFields_JSON_Controller.NameAt(i)
                                    If CustomFields_Alle_Boolean_Felder.Contains(FeldName.ToLower) Then
                                        FeldValue = CustomFields_JSON_Controller.StringAt(i)
                                        CustomFields_JSON_Controller.DeleteAt(i)
                                        If FeldValue = "1" Or FeldValue.ToUpper = "TRUE" Then
                                            CustomFields_JSON_Controller.UpdateBool(FeldName, True)
                                        Else
                                            CustomFields_JSON_Controller.UpdateBool(FeldName, False)
                                        End If
                                    End If
                                    i -= 1
                                End While
                            End If
                            ' Stored address custom fields are merged under s_addresses[j] or
                            ' i_addresses[j] keys. Mapped values added above win for the same key,
                            ' and arrays, together with type codes 5 and 6, add nothing.
                            For i = 0 To CustomFields_JSON_Controller.Size - 1
                                FeldName = CustomFields_JSON_Controller.NameAt(i)
                                Select Case CustomFields_JSON_Controller.JsonTypeOf(FeldName)
                                    Case 4 'Array
                                        Continue For
                                    Case 2 ' Integer
                                        Dim FeldwertInteger As Integer = CInt(CustomFields_JSON_Controller.IntAt(i))
                                        If Not SortedList.ContainsKey("i_addresses[" & j.ToString & "].customFields." + FeldName) Then
                                            SortedList.Add("i_addresses[" & j.ToString & "].customFields." + FeldName, FeldwertInteger)
                                        End If
                                        Continue For
                                    Case 1
                                        Dim FeldwertString As String = CType(CustomFields_JSON_Controller.StringAt(i), String)
                                        If Not SortedList.ContainsKey("s_addresses[" & j.ToString & "].customFields." + FeldName) Then
                                            SortedList.Add("s_addresses[" & j.ToString & "].customFields." + FeldName, FeldwertString)
                                        End If
                                        Continue For
                                    Case 5
                                        Dim FeldwertBoolean As Boolean = CBool(CustomFields_JSON_Controller.BoolAt(i))
                                        Continue For
                                    Case 6
                                        Continue For
                                End Select

                            Next
#End Region

                        Next


                        ' One update per contact carries the customer fields and every linked
                        ' address block together. The update is not called when the list is empty.
                        ' A return value of "!" counts as failure, which is logged and reported,
                        ' and the loop goes on with the next contact.
                        If SortedList.Count > 0 AndAlso (Shopware6_Customer_Update(CS_SC6_SW_ID, SortedList) = "!") Then
                            ErrorText = "Adresse: " + AdrNr.ToString + ": (Customer Update) Beim Aktualisieren einer Anschrift des Ansprechpartners ist ein Fehler aufgetreten - die nächste Anschrift wird bearbeitet!"
                            Protokoll.WriteErrorEntry(ErrorText)
                            Statusmeldung.Art = BGWProgressArt.FEHLER
                            Statusmeldung.Meldung = "Asp " + AdrNr.ToString + " Updatefehler -> Protokoll!"
                            worker.ReportProgress(0, Statusmeldung)
                        End If
' Jump target for contacts skipped before their update. From here, execution continues with the
' cancellation check and the move to the next contact.
sofortspeichern:

                    End If
                    If worker.CancellationPending Then
                        e.Cancel = True
                        Exit Sub
                    End If
                    ' Moves to the next contact. The While condition then stops once AdrNr changes
                    ' or the table ends.
                    BPAnsprechpartner.Next()

                End While
            Else
                ' Addresses without any contact are only logged and still count toward progress.
                Protokoll.WriteEntry("-- Zur Adresse konnte kein Ansprechpartner gefunden werden.", 999)
            End If


            Adressenzaehler += 1
            If worker.CancellationPending Then
                e.Cancel = True
                Exit Sub
            Else
                ' den Fortschrittbalken füllen
                Statusmeldung.Art = BGWProgressArt.FORTSCHRITTSANZEIGE
                Statusmeldung.Counter = Adressenzaehler
                Statusmeldung.Rekordanzahl = Rekordanzahl
                Statusmeldung.Labeltext = "Adresse:"
                ' Percentage of changed addresses done. For example, 3 of 8 gives 37.5, which CInt
                ' rounds to 38.
                worker.ReportProgress(CInt(Adressenzaehler * 100 / Rekordanzahl), Statusmeldung)
            End If
            ' The time is logged at level 10 and covers all contacts of this address.
            Protokoll.WriteEntry("-- Zeit für diese Adresse: " + Laufzeitanzeiger.ElapsedMilliseconds.ToString + " ms", 10)
            ' Moves to the next address within the LtzAend range.
            BPAdressen.Next()
        End While

' Reached after the loop or from the early exits. A cancelled run never gets here, so its window
' is checked again next time.
Abschluss:
        Protokoll.WriteEntry("Die Uhrzeit, bis wann geprüft wurde wird gesetzt auf: " + UpdateLtztePruefung.ToString, 999)
        ' Stores the upper bound of this run's window, which the next run reads as its starting
        ' point.
        FBSetProgrammParameter("SYNCZEIT_ADRESSEUP_LTZERFOLG", FBProgramParameterType.DATE, UpdateLtztePruefung, "APPPARAMETER", Nothing)
#End Region

        ' Reports completion as 100, the same scale as the progress percentage.
        e.Result = 100

        ' A cancel requested after the last check in the loop is still marked on the result.
        If worker.CancellationPending Then
            e.Cancel = True
        End If
    End Sub
End Class
