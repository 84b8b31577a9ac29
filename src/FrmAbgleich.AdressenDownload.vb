' Downloads changed shop customers in a BackgroundWorker, creates or updates the matching
' addresses, and reports progress and outcome back to the form; it also holds the UI-side progress
' and completion handlers of the process-position worker. DoWork reads the last successful sync
' time from the program parameters, queries the customers changed since then, collects their hex
' ids into a lowercase set, and for each id either flags a duplicate or creates the address and
' its booking account. Each step is reported through one BGWProgress object whose Art field
' decides how ProgressChanged shows it: progress bar, neutral or red status-grid row, or a timed
' message box. RunWorkerCompleted then maps an error, a cancellation or a result of 100 to the
' worker's BGW_Status field and a final status row.
Imports System.ComponentModel

Partial Public Class FrmAbgleich
    Inherits System.Windows.Forms.Form

#Region "BGW Down Adressen"

    ''' <summary>
    ''' Runs on the UI thread after DoWork ends and turns its outcome into BGWDown_Adresse_Status.
    ''' An exception or a cancellation (including the e.Cancel set on the DOWNERROR path) gives
    ''' ABBRUCH, and a Result of exactly 100 gives FERTIG. Error and Cancelled are tested before
    ''' e.Result because reading e.Result in those cases throws InvalidOperationException.
    ''' </summary>
    Private Sub BGWDown_Adresse_RunWorkerCompleted(sender As Object, e As RunWorkerCompletedEventArgs) Handles BGWDown_Adresse.RunWorkerCompleted
        Dim Fehlermeldung As String

        LblFortschritt.Text = "Adressen bearbeitet."
        PBarFortschritt.Visible = False
        LblFortschritt.Visible = False

        If Not e.Error Is Nothing Then
            Fehlermeldung = "Ein Fehler ist bei Down_Adresse aufgetreten. Bitte prüfen Sie das Protokoll und / oder mailen Sie es zur Überprüfung an Allerex."

            ' The status grid gets only the short text; the exception details are appended
            ' afterwards, so they reach only the log and the message box.
            Call Abgleich_DGVStatus_Eintragen_Ohne_Datatable(DGVStatustabelle.BESTELLUNG, Fehlermeldung, Meldungsfarbe.rot)

            Fehlermeldung &= vbNewLine
            Fehlermeldung &= "Message: " & e.Error.Message & vbNewLine
            Fehlermeldung &= "Stacktrace: " & e.Error.StackTrace.ToString() & vbNewLine
            Fehlermeldung &= "Source: " & e.Error.Source & vbNewLine
            If Not IsNothing(e.Error.InnerException) Then
                Fehlermeldung &= "InnerException: " & e.Error.InnerException.ToString() & vbNewLine
            End If

            Protokoll.WriteErrorEntry("BGWDown_Adresse_RunWorkerCompleted: " & Fehlermeldung)

            MessageBox.Show(Fehlermeldung, "FEHLER", MessageBoxButtons.OK, MessageBoxIcon.Error)

            BGWDown_Adresse_Status = BGW_Status.ABBRUCH
        ElseIf e.Cancelled Then
            Protokoll.WriteEntryProcedure("ABBRUCH", 999)
            BGWDown_Adresse_Status = BGW_Status.ABBRUCH
        Else
            ' If no result was set, CInt of Nothing gives 0, so that case lands in the failure
            ' branch like any value other than 100.
            If CInt(e.Result) = 100 Then
                Protokoll.WriteEntryProcedure("FERTIG", 999)
                Abgleich_DGVStatus_Eintragen_Ohne_Datatable(DGVStatustabelle.BESTELLUNG, "Alle Adressen abgeglichen.", Meldungsfarbe.grün)
                BGWDown_Adresse_Status = BGW_Status.FERTIG
            Else
                Fehlermeldung = "Ein Fehler ist bei Down_Adresse aufgetreten. Bitte prüfen Sie das Protokoll und / oder mailen Sie es zur Überprüfung an Allerex."
                Abgleich_DGVStatus_Eintragen_Ohne_Datatable(DGVStatustabelle.BESTELLUNG, Fehlermeldung, Meldungsfarbe.rot)
                MessageBox.Show(Fehlermeldung, "FEHLER", MessageBoxButtons.OK, MessageBoxIcon.Error)

                BGWDown_Adresse_Status = BGW_Status.ABBRUCH
            End If
        End If
        ' Runs after every outcome, including errors and cancellation.
        DublettenButton_Anzeige()
    End Sub

    ''' <summary>
    ''' Runs on the UI thread for each ReportProgress call from DoWork. The percentage argument is
    ''' ignored and everything comes from the BGWProgress passed as user state, dispatched on its
    ''' Art field.
    ''' </summary>
    Private Sub BGWDown_Adresse_ProgressChanged(sender As Object, e As ProgressChangedEventArgs) Handles BGWDown_Adresse.ProgressChanged
        Dim BGWResult As BGWProgress = e.UserState
        Dim Stopzeit As New Stopwatch

        Dim Fehlermeldung As String

        Stopzeit.Restart()

        Select Case BGWResult.Art
            Case BGWProgressArt.FORTSCHRITTSANZEIGE
                ' RunWorkerCompleted hides the label and the bar, so the first progress report of
                ' a run shows them again and repaints at once instead of waiting for the next
                ' paint.
                If LblFortschritt.Visible = False Or PBarFortschritt.Visible = False Then
                    LblFortschritt.Visible = True
                    PBarFortschritt.Visible = True
                    Refresh()
                End If

                ' Counter is clamped because ProgressBar.Value must not exceed Maximum: Counter 5
                ' with Rekordanzahl 3 shows "Adressen:3/3" and a full bar instead of throwing.
                ' With a total of 0 or less, only the label text is shown and the bar is set full
                ' with Maximum and Value both 1.
                If BGWResult.Rekordanzahl > 0 Then
                    If BGWResult.Counter > BGWResult.Rekordanzahl Then
                        BGWResult.Counter = BGWResult.Rekordanzahl
                    End If
                    LblFortschritt.Text = BGWResult.Labeltext & BGWResult.Counter & "/" & BGWResult.Rekordanzahl
                    ' Maximum is set before Value, so a total that grew since the last report does
                    ' not leave Value above the old Maximum.
                    PBarFortschritt.Maximum = BGWResult.Rekordanzahl
                    PBarFortschritt.Value = BGWResult.Counter
                Else
                    LblFortschritt.Text = BGWResult.Labeltext
                    PBarFortschritt.Maximum = 1
                    PBarFortschritt.Value = 1
                End If
            Case BGWProgressArt.DGVSTATUSMELDUNG
                MdlSCSWFlex6.Abgleich_DGVStatus_Eintragen_Ohne_Datatable(DGVStatustabelle.BESTELLUNG, BGWResult.DGVStatusmeldung, Meldungsfarbe.neutral)
                ' Status rows from DoWork are logged with their number prefix, for example "16013
                ' Adresse: ...".
                Protokoll.WriteEntryProcedure(BGWResult.Fehlernummer & " " & BGWResult.DGVStatusmeldung, 999)

            Case BGWProgressArt.FEHLER
                MdlSCSWFlex6.Abgleich_DGVStatus_Eintragen_Ohne_Datatable(DGVStatustabelle.BESTELLUNG, BGWResult.Meldung, Meldungsfarbe.rot)
                Protokoll.WriteErrorEntry(BGWResult.Fehlernummer & " BGWDown_Adresse:" & BGWResult.Meldung)

            Case BGWProgressArt.MESSAGEBOX
                ' BGWMessagebox_Is_Visible is true only while the modal dialog below is open. Any
                ' exception from setting up or showing the dialog is swallowed, so the flag is
                ' reset afterwards.
                BGWMessagebox_Is_Visible = True
                MdlSCSWFlex6.Abgleich_DGVStatus_Eintragen_Ohne_Datatable(DGVStatustabelle.BESTELLUNG, BGWResult.Meldung, Meldungsfarbe.rot)

                Try
                    FrmMessageboxTimer.MessageboxCloseTime = AutoCloseMessageBoxTime
                    FrmMessageboxTimer.Messageboxmeldung = BGWResult.Meldung
                    FrmMessageboxTimer.MessageboxTitel = "FEHLER"
                    FrmMessageboxTimer.Btn = FrmMessageboxTimer.ButtonEnum.CancelButton
                    FrmMessageboxTimer.Bild = FrmMessageboxTimer.BildEnum.Abbruch

                    ' The log entry records the message as auto-confirmed with cancel and is
                    ' written before the dialog opens.
                    Protokoll.WriteErrorEntry(BGWResult.Fehlernummer & " " & BGWResult.Meldung & " - automatische Bestätigung: Abbruch")

                    FrmMessageboxTimer.ShowDialog()
                Catch ex As Exception
                End Try

                BGWMessagebox_Is_Visible = False
            Case BGWProgressArt.HINWEISFORMULAR
        End Select
    End Sub

    ''' <summary>
    ''' Runs on the worker thread and reaches the UI only through ReportProgress. The outcome
    ''' reaches RunWorkerCompleted as e.Result = 100 on success. On cancellation or on the DOWNERROR
    ''' path it arrives as e.Cancel = True, which both count as ABBRUCH there.
    ''' </summary>
    Private Sub BGWDown_Adresse_DoWork(sender As Object, e As DoWorkEventArgs) Handles BGWDown_Adresse.DoWork
        Dim cworker As BackgroundWorker = CType(sender, BackgroundWorker)
        Dim BGWResult As New BGWProgress

        Dim VonDatum As Date
        Dim Dauer As String

        Dim Meldungszeile As String
        Dim Sqlcommand As String
        Dim Dataset As DataSet = Nothing

        Dim Zaehler As Integer
        Dim Rekordanzahl As Integer

        Dim DTRow As DataRow
        Dim Customerid As String
        Dim BPTableID As Long
        Dim SworderNr As String

        Dim AdrSyncAll As Boolean
        Dim AdrupAktiv As Boolean
        Dim DublettenCheck As Boolean

        Dim Anzahladressen As Integer
        Dim Adressnummer As String

        Dim StartDateUTC As Date
        Dim WhereCondString As String

        Dim HSCustomerIDs As New HashSet(Of String)

        ' The three switches are read once per run, so a parameter change takes effect only on the
        ' next run.
        AdrSyncAll = CBool(FBHashGetProgrammParameter("AdrSyncAll", FBProgramParameterType.BOOLEAN))
        AdrupAktiv = CBool(FBHashGetProgrammParameter("AdrUp_Aktiv", FBProgramParameterType.BOOLEAN))
        DublettenCheck = CBool(FBHashGetProgrammParameter("DublettenCheckAktiv", FBProgramParameterType.BOOLEAN))

        'Zuerst das Startdatum der Adresssuche einlesen - von Anfang an oder ab letztem erfolgreichem Durchlauf?
        VonDatum = Now()
        ' VonDatum was taken before any query runs and is stored as the new last-success time at
        ' the end, so customers who change while this run is busy fall into the next run's window.
        ' StartDateUTC is the value stored by the previous successful run, and the query treats it
        ' as UTC.
        StartDateUTC = CDate(FBGetProgrammParameter("SYNCZEIT_ADRESSEDOWN_LTZERFOLG", FBProgramParameterType.DATE, "APPPARAMETER", Nothing))

        If AdrSyncAll = False Then
            'Bei AllSync müssen immer alle Adressen abgeglichen werden, egal ob es dazu schon Bestellungen gibt oder nicht
            'Ohne AllSync sollen nur Adressen abgeglichen werden, zu denen es Bestellungen gibt
            Meldungszeile = "Es werden nur Adressen ab: " & StartDateUTC.ToString & " geprüft, zu denen es gültige Bestellungen gibt."

            ' Processing needs only the hex id. The extra columns are selected only when
            ' Protokollfunktion is on, because the logging loop below reads them by name.
            Sqlcommand = "Select "

            Sqlcommand &= " hex(`customer`.`id`) AS `customerID`"

            If Protokollfunktion Then
                Sqlcommand &= ","
                Sqlcommand &= "customer.email AS customeremail,"
                Sqlcommand &= "customer.first_login AS customerfirstlogin,"
                Sqlcommand &= "customer.last_login AS customerlastlogin,"
                If Not AdrupAktiv Then
                    Sqlcommand &= "customer_address.updated_at AS customeraddressupdatedat,"
                End If
                Sqlcommand &= "customer_address.created_at AS customeraddresscreatedat"
            End If

            Sqlcommand &= " FROM"
            Sqlcommand &= " `customer`"
            Sqlcommand &= " Left OUTER JOIN `customer_address` ON (`customer`.`id` = `customer_address`.`customer_id`)"
            Sqlcommand &= " Left OUTER JOIN `order_customer` ON (`customer`.`id` = `order_customer`.`customer_id`)"
            Sqlcommand &= " WHERE"

            ' greatest() takes the latest of the customer's login times and the address
            ' timestamps, and the customer qualifies if that time is at or after the start. NULLs
            ' are replaced by a far-past value so that a single NULL does not make greatest()
            ' return NULL and drop the row. For example, a customer whose last login is an hour
            ' after the stored start qualifies even if the address is much older.
            Sqlcommand &= " greatest("
            Sqlcommand &= " coalesce(`customer`.`first_login`, '1900-01-01 00:00:00'),"
            Sqlcommand &= " coalesce(`customer`.`last_login`, '1900-01-01 00:00:00'),"

            ' With AdrupAktiv, updated_at is left out of the change test and the logged columns,
            ' so an address that was only updated does not qualify on that alone.
            If Not AdrupAktiv Then
                Sqlcommand &= " coalesce(`customer_address`.`updated_at`, '1900-01-01 00:00:00'),"
            End If

            Sqlcommand &= " coalesce(`customer_address`.`created_at`, '1900-01-01 00:00:00')"
            Sqlcommand &= " )"
            ' The stored start is formatted as a MySQL datetime literal and converted from +00:00
            ' to the offset in UTCZeitDifferenz before being compared with the shop timestamps.
            Sqlcommand &= " >= convert_tz('" & StartDateUTC.ToString("yyyy-MM-dd HH:mm:ss") & "','+00:00','" & UTCZeitDifferenz & "') AND "
            ' The order join plus this condition keeps only customers with at least one order.
            ' GROUP BY collapses the rows that the two joins multiply per address and per order
            ' into one row per customer id.
            Sqlcommand &= " `order_customer`.`order_id` Is Not NULL"
            Sqlcommand &= " GROUP BY"
            Sqlcommand &= " customerID;"

        Else
            'Bei AllSync müssen immer alle Adressen abgeglichen werden, egal ob es dazu schon Bestellungen gibt oder nicht
            Meldungszeile = "Es werden alle Adressen ab: " & StartDateUTC.ToString & " geprüft - unabhängig, ob es dazu Bestellungen gibt oder nicht."

            Sqlcommand = "Select "

            Sqlcommand &= " hex(`customer`.`id`) as customerID"

            If Protokollfunktion Then
                Sqlcommand &= ","
                Sqlcommand &= "customer.email AS customeremail,"
                Sqlcommand &= "customer.first_login AS customerfirstlogin,"
                Sqlcommand &= "customer.last_login AS customerlastlogin,"
                If AdrupAktiv Then
                    Sqlcommand &= "customer_address.created_at AS customeraddresscreatedat"
                Else
                    Sqlcommand &= "customer_address.created_at AS customeraddresscreatedat,"
                    Sqlcommand &= "customer_address.updated_at AS customeraddressupdatedat"
                End If
            End If

            Sqlcommand &= " FROM"
            Sqlcommand &= " `customer`"
            ' Without the order join and without GROUP BY, a customer with several addresses
            ' appears once per address; the HashSet below removes the repeats.
            Sqlcommand &= " Left OUTER JOIN `customer_address` ON (`customer`.`id` = `customer_address`.`customer_id`)"
            Sqlcommand &= " Where"
            Sqlcommand &= " greatest("
            Sqlcommand &= " coalesce(customer.first_login,'1899-01-01 00:00:00'),"
            Sqlcommand &= " coalesce(customer.last_login,'1899-01-01 00:00:00'),"
            ' Each branch builds the argument list so that the last coalesce has no trailing comma
            ' before the closing parenthesis.
            If AdrupAktiv Then
                Sqlcommand &= " coalesce(customer_address.created_at,'1899-01-01 00:00:00')"
            Else
                Sqlcommand &= " coalesce(customer_address.updated_at,'1899-01-01 00:00:00'),"
                Sqlcommand &= " coalesce(customer_address.created_at,'1899-01-01 00:00:00')"
            End If
            Sqlcommand &= ") "
            Sqlcommand &= " >= convert_tz('" & StartDateUTC.ToString("yyyy-MM-dd HH:mm:ss") & "','+00:00','" & UTCZeitDifferenz & "');"
        End If

        Protokoll.WriteEntryProcedure("16001 " & Meldungszeile, 999)
        Protokoll.WriteEntry("16002 " & Sqlcommand, 10)

        ' MySQLFillDataset fills the shared MySQLDataset under the name SWNEUEADRESSE. A missing
        ' table afterwards is the failure signal checked here; it aborts the run through DOWNERROR
        ' without moving the sync time.
        MySQLFillDataset("SWNEUEADRESSE", 26, "", Sqlcommand, "")
        If IsNothing(MySQLDataset.Tables("SWNEUEADRESSE")) Then
            Meldungszeile = "Es gab einen Fehler beim Versuch die neuen Adressen auszulesen - Bitte erneut versuchen."

            BGWResult.Art = BGWProgressArt.DGVSTATUSMELDUNG
            BGWResult.DGVStatusmeldung = Meldungszeile
            BGWResult.Fehlernummer = "16004"
            cworker.ReportProgress(0, BGWResult)

            Protokoll.WriteEntry("16005 " & Sqlcommand, 999)
            GoTo DOWNERROR
        End If

        ' An empty result is not an error: the run still ends with Result 100, and the sync time
        ' moves forward to VonDatum.
        If MySQLDataset.Tables("SWNEUEADRESSE").Rows.Count = 0 Then
            Meldungszeile = "Keine neuen Adressen von Bestellungen gefunden, die nicht schon zugewiesen wurden."

            BGWResult.Art = BGWProgressArt.DGVSTATUSMELDUNG
            BGWResult.DGVStatusmeldung = Meldungszeile
            BGWResult.Fehlernummer = "16006"
            cworker.ReportProgress(0, BGWResult)

        Else
            ' Cancellation is checked once before the per-customer work and again after each
            ' customer. Leaving through Exit Sub skips the sync time update.
            If cworker.CancellationPending Then
                e.Cancel = True
                Exit Sub
            End If

            HSCustomerIDs.Clear()

            'Jetzt können alle abzugleichenden CustomerIDs in eine Hashtable eingefügt werden - so sind sie gleich Unique / Distinct     
            For Each DTRow In MySQLDataset.Tables("SWNEUEADRESSE").Rows
                ' Ids are lowercased so hex strings that differ only in case count as one
                ' customer; Add returns False for repeats, which are ignored.
                HSCustomerIDs.Add(CStr(DTRow.Item("CustomerID")).ToLower)

                If (Protokollfunktion = True) Then
                    Meldung = "Diese Adresse wird geprüft, weil eines der DATEN jünger ist als die Vorgabe: " & CStr(StartDateUTC.ToString) & " Uhrzeiten evtl. um Zeitzone unterschiedlich!" & vbNewLine
                    Meldung &= "Customeremail:" & StringNOTDBNull(DTRow.Item("customeremail"), "") & " ### "
                    Meldung &= "CustomerFirstLogin:" & StringNOTDBNull(DTRow.Item("customerfirstlogin"), "") & " ### "
                    Meldung &= "CustomerLastLogin:" & StringNOTDBNull(DTRow.Item("customerlastlogin"), "") & " ### "
                    Meldung &= "CustomerAddressCreatedAt:" & StringNOTDBNull(DTRow.Item("customeraddresscreatedat"), "") & " ### "
                    If AdrupAktiv = False Then
                        Try
                            Meldung &= "CustomerAddressUpdatedAt:" & StringNOTDBNull(DTRow.Item("customeraddressupdatedat"), "")
                        Catch ex As Exception
                        End Try
                    End If

                    Protokoll.WriteEntry(Meldung, 10)
                End If
            Next

            ' The table is disposed once every id is in the set; from here on only HSCustomerIDs
            ' is used.
            MySQLDataset.Tables("SWNEUEADRESSE").Dispose()

            'Jetzt können alle Updates von Adressen abgeglichen werden
            '---------------------------------------------------------------

            If DublettenCheck = True Then
                Protokoll.WriteEntryProcedure("16007 Adressen sollen auf Dubletten geprüft werden.", 999)
            Else
                Protokoll.WriteEntryProcedure("16008 Adressen sollen NICHT auf Dubletten geprüft werden.", 999)
            End If

            ' The total is the number of distinct ids, not query rows, so the progress label
            ' counts customers.
            Rekordanzahl = HSCustomerIDs.Count
            Zaehler = 0

            BGWResult.Art = BGWProgressArt.FORTSCHRITTSANZEIGE
            BGWResult.Counter = Zaehler
            BGWResult.Rekordanzahl = Rekordanzahl
            BGWResult.Labeltext = "Adressen:"

            ' This first report with Counter 0 makes the form show the bar before the first
            ' customer is processed.
            cworker.ReportProgress(0, BGWResult)

            If Protokollfunktion Then
                Meldung = "-------------------------------------------    Es werden insgesamt: " & HSCustomerIDs.Count.ToString & " Adressen geprüft."
                Protokoll.WriteEntry(Meldung, 999)
            End If

            For Each Customerid In HSCustomerIDs
                SworderNr = ""
                BPTableID = 0

                If DublettenCheck = True Then
                    ' With the duplicate check on, a customer already listed in customer_dublette
                    ' is not created again; any id greater than 0 marks it. Doubling apostrophes
                    ' keeps the id inside the SQL string literal.
                    BPTableID = FBGetIDVALUE("Select id from customer_dublette where swcustomerid='" & Customerid.Replace("'", "''") & "';", Nothing)
                End If

                If BPTableID > 0 Then
                    SworderNr = "DUBLETTE"
                Else
                    Try
                        ' The call returns the address number on success or one of the codes
                        ' handled in the Select below. An exception is logged and mapped to "-1",
                        ' so it takes the same abort path.
                        SworderNr = BPAdresse_Anlegen60(Customerid, DublettenCheck, "", 0)
                    Catch ex As Exception
                        Meldungszeile = "16009 Fehler beim Versuch die Adresse: " & Customerid & " anzulegen: " & ex.Message

                        Protokoll.WriteErrorEntry((Meldungszeile))

                        SworderNr = "-1"
                    End Try
                End If

                ' In this Select, only "-1" and "" stop the whole run through DOWNERROR. The
                ' remaining customers are then skipped and the sync time stays unchanged, so they
                ' fall into the next run's window again. Duplicates and the "-2" mail mismatch are
                ' reported in red, but the loop goes on.
                Select Case SworderNr
                    Case "-1", ""
                        Meldungszeile = "Ein Fehler ist aufgetreten beim Versuch die Adresse mit der ID: " & Customerid & " zuzuweisen. " & vbNewLine & "Bitte prüfen Sie das Protokoll."

                        BGWResult.Art = BGWProgressArt.FEHLER
                        BGWResult.Meldung = Meldungszeile
                        BGWResult.Fehlernummer = "16011"
                        cworker.ReportProgress(0, BGWResult)
                        GoTo DOWNERROR
                    Case "DUBLETTE"
                        Meldungszeile = "Eine Adressdublette wurde gefunden - bitte Dubletten zuweisen."

                        BGWResult.Art = BGWProgressArt.FEHLER
                        BGWResult.Meldung = Meldungszeile
                        BGWResult.Fehlernummer = "16010"
                        cworker.ReportProgress(0, BGWResult)
                        ' Called once for each duplicate found in this run.
                        Call Dubletten_SendMailPlaySoundAktion()

                    Case "-2"
                        Meldungszeile = "Zur UserID: " & Customerid & " wurde ein Ansprechpartner im büro+ gefunden - der hat aber eine andere Mailadresse --> Siehe Protokoll."

                        BGWResult.Art = BGWProgressArt.FEHLER
                        BGWResult.Meldung = Meldungszeile
                        BGWResult.Fehlernummer = "16012"
                        cworker.ReportProgress(0, BGWResult)

                    Case Else
                        Meldungszeile = "Adresse: " & SworderNr & " (UserID:" & Customerid & ") wurde angelegt / angepasst."

                        BGWResult.Art = BGWProgressArt.DGVSTATUSMELDUNG
                        BGWResult.DGVStatusmeldung = Meldungszeile
                        BGWResult.Fehlernummer = "16013"
                        cworker.ReportProgress(0, BGWResult)

                        'Nach dem Anlegen oder Updaten muss erneut geprüft werden, ob das Buchungskonto konsistent ist.
                        BPAdressen.First()
                        ' The address is looked up again by selecting the "Nr" index, entering
                        ' SworderNr as key value after SetKey and calling GotoKey, which returns
                        ' True when the record is found.
                        BPAdressen.Indices("Nr").Select()

                        BPAdressen.SetKey()
                        BPAdressen_AdrNr.AsString = SworderNr

                        If BPAdressen.GotoKey = True Then
                            ' BPAdressen_Suchbeg of the found record is passed along with the
                            ' number to create the booking account. A "FEHLER" result is reported
                            ' in red but does not stop the loop.
                            Adressnummer = StringNOTDBNull(BPAdressen_Suchbeg.Text, "")
                            If BPBuchungskonto_Anlegen(SworderNr, Adressnummer, "", "", "") = "FEHLER" Then
                                Protokoll.WriteEntry("Es gab einen Fehler beim Anlegen vom Buchungskonto...", 999)
                                Meldungszeile = "Fehler ein Buchungskonto anzulegen --> Protokoll!"

                                BGWResult.Art = BGWProgressArt.FEHLER
                                BGWResult.Meldung = Meldungszeile
                                BGWResult.Fehlernummer = "16013"
                                cworker.ReportProgress(0, BGWResult)
                            End If
                        Else
                            ' If the address just returned cannot be found, only the error log
                            ' records it; no status row is shown and processing continues.
                            Protokoll.WriteErrorEntry("Das Buchungskonto konnte nicht angelegt werden. Die Adresse mit der Nummer: " & SworderNr & " konnte nicht gefunden werden.")
                        End If
                End Select

                If cworker.CancellationPending Then
                    e.Cancel = True
                    Exit Sub
                End If

                ' The counter advances after each customer whatever the outcome, so the bar
                ' reaches Rekordanzahl when the loop runs to its end.
                Zaehler += 1
                BGWResult.Art = BGWProgressArt.FORTSCHRITTSANZEIGE
                BGWResult.Counter = Zaehler
                BGWResult.Rekordanzahl = Rekordanzahl
                BGWResult.Labeltext = "Adressen:"

                cworker.ReportProgress(0, BGWResult)
            Next
        End If

        ' Meldungszeile holds the last message of the run, either the empty-result notice or the
        ' last customer's message, and is logged as a summary.
        If Meldungszeile <> "" Then
            Protokoll.WriteEntryProcedure("16014 " & Meldungszeile, 999)
        End If

        ' The sync time is stored only when this point is reached, that is, without a DOWNERROR
        ' abort or an early cancel exit. A cancel requested after the loop still moves it forward,
        ' because the check below comes after this call.
        Call FBSetProgrammParameter("SYNCZEIT_ADRESSEDOWN_LTZERFOLG", FBProgramParameterType.DATE, VonDatum, "APPPARAMETER", Nothing)

        If cworker.CancellationPending Then
            e.Cancel = True
        End If
        ' Result is set even when e.Cancel was just set; RunWorkerCompleted checks Cancelled
        ' first, so that case ends as ABBRUCH.
        e.Result = 100

        Exit Sub

        'Abbruch, wenn die Adressen nicht ausgelesen werden konnten.
        '-------------------------------------------------------------------------------------
DOWNERROR:
        ' Reached by GoTo after a failed read or a failed create. e.Cancel makes
        ' RunWorkerCompleted report ABBRUCH, and no new sync time is stored.
        e.Cancel = True
        Protokoll.WriteErrorEntry("16015 " & Meldungszeile)
    End Sub

#End Region

#Region "BGW Down VPO"

    ''' <summary>
    ''' Same dispatch as the address handler, except that status rows are logged without a number
    ''' prefix and errors are prefixed with "BGWDown_VPO:".
    ''' </summary>
    Private Sub BGWDown_VPO_ProgressChanged(sender As Object, e As ProgressChangedEventArgs) Handles BGWDown_VPO.ProgressChanged
        Dim BGWResult As BGWProgress = e.UserState
        Dim Stopzeit As New Stopwatch

        Dim Fehlermeldung As String

        Stopzeit.Restart()

        Select Case BGWResult.Art
            Case BGWProgressArt.FORTSCHRITTSANZEIGE
                If LblFortschritt.Visible = False Or PBarFortschritt.Visible = False Then
                    LblFortschritt.Visible = True
                    PBarFortschritt.Visible = True
                    Refresh()
                End If

                If BGWResult.Rekordanzahl > 0 Then
                    If BGWResult.Counter > BGWResult.Rekordanzahl Then
                        BGWResult.Counter = BGWResult.Rekordanzahl
                    End If
                    LblFortschritt.Text = BGWResult.Labeltext & BGWResult.Counter & "/" & BGWResult.Rekordanzahl
                    PBarFortschritt.Maximum = BGWResult.Rekordanzahl
                    PBarFortschritt.Value = BGWResult.Counter
                Else
                    LblFortschritt.Text = BGWResult.Labeltext
                    PBarFortschritt.Maximum = 1
                    PBarFortschritt.Value = 1
                End If
            Case BGWProgressArt.DGVSTATUSMELDUNG
                MdlSCSWFlex6.Abgleich_DGVStatus_Eintragen_Ohne_Datatable(DGVStatustabelle.BESTELLUNG, BGWResult.DGVStatusmeldung, Meldungsfarbe.neutral)
                Protokoll.WriteEntryProcedure(BGWResult.DGVStatusmeldung, 999)

            Case BGWProgressArt.FEHLER
                MdlSCSWFlex6.Abgleich_DGVStatus_Eintragen_Ohne_Datatable(DGVStatustabelle.BESTELLUNG, BGWResult.Meldung, Meldungsfarbe.rot)
                Protokoll.WriteErrorEntry("BGWDown_VPO:" & BGWResult.Meldung)

            Case BGWProgressArt.MESSAGEBOX
                ' The flag is true only while the modal dialog is open, and swallowing exceptions
                ' from the dialog means it is reset afterwards.
                BGWMessagebox_Is_Visible = True
                MdlSCSWFlex6.Abgleich_DGVStatus_Eintragen_Ohne_Datatable(DGVStatustabelle.BESTELLUNG, BGWResult.Meldung, Meldungsfarbe.rot)

                Try
                    FrmMessageboxTimer.MessageboxCloseTime = AutoCloseMessageBoxTime
                    FrmMessageboxTimer.Messageboxmeldung = BGWResult.Meldung
                    FrmMessageboxTimer.MessageboxTitel = "FEHLER"
                    FrmMessageboxTimer.Btn = FrmMessageboxTimer.ButtonEnum.CancelButton
                    FrmMessageboxTimer.Bild = FrmMessageboxTimer.BildEnum.Abbruch

                    Protokoll.WriteErrorEntry(BGWResult.Meldung & " - automatische Bestätigung: Abbruch")

                    FrmMessageboxTimer.ShowDialog()
                Catch ex As Exception
                End Try

                BGWMessagebox_Is_Visible = False
            Case BGWProgressArt.HINWEISFORMULAR
        End Select
    End Sub

    ''' <summary>
    ''' Same outcome mapping as the address worker, but it sets BGWDown_VPO_Status and does not
    ''' refresh the duplicates button.
    ''' </summary>
    Private Sub BGWDown_VPO_RunWorkerCompleted(sender As Object, e As RunWorkerCompletedEventArgs) Handles BGWDown_VPO.RunWorkerCompleted
        Dim Fehlermeldung As String

        LblFortschritt.Text = "Vorgangpositionen bearbeitet."
        PBarFortschritt.Visible = False
        LblFortschritt.Visible = False

        If Not e.Error Is Nothing Then
            Fehlermeldung = "Ein Fehler ist bei Down_VPO aufgetreten. Bitte prüfen Sie das Protokoll und / oder mailen Sie es zur Überprüfung an Allerex."

            Call Abgleich_DGVStatus_Eintragen_Ohne_Datatable(DGVStatustabelle.BESTELLUNG, Fehlermeldung, Meldungsfarbe.rot)

            Fehlermeldung &= vbNewLine
            Fehlermeldung &= "Message: " & e.Error.Message & vbNewLine
            Fehlermeldung &= "Stacktrace: " & e.Error.StackTrace.ToString() & vbNewLine
            Fehlermeldung &= "Source: " & e.Error.Source & vbNewLine
            If Not IsNothing(e.Error.InnerException) Then
                Fehlermeldung &= "InnerException: " & e.Error.InnerException.ToString() & vbNewLine
            End If

            Protokoll.WriteErrorEntry(("BGWDown_VPO_RunWorkerCompleted: " & Fehlermeldung))

            MessageBox.Show(Fehlermeldung, "FEHLER", MessageBoxButtons.OK, MessageBoxIcon.Error)

            BGWDown_VPO_Status = BGW_Status.ABBRUCH
        ElseIf e.Cancelled Then
            Protokoll.WriteEntryProcedure("ABBRUCH", 999)
            BGWDown_VPO_Status = BGW_Status.ABBRUCH
        Else
            ' e.Result is read only after the error and cancel checks; a missing result becomes 0
            ' through CInt and counts as failure.
            If CInt(e.Result) = 100 Then
                Protokoll.WriteEntryProcedure("FERTIG", 999)
                Abgleich_DGVStatus_Eintragen_Ohne_Datatable(DGVStatustabelle.BESTELLUNG, "Alle Vorgangpositionen abgeglichen.", Meldungsfarbe.grün)
                BGWDown_VPO_Status = BGW_Status.FERTIG
            Else
                Fehlermeldung = "Ein Fehler ist bei Down_VPO aufgetreten. Bitte prüfen Sie das Protokoll und / oder mailen Sie es zur Überprüfung an Allerex."
                Abgleich_DGVStatus_Eintragen_Ohne_Datatable(DGVStatustabelle.BESTELLUNG, Fehlermeldung, Meldungsfarbe.rot)
                MessageBox.Show(Fehlermeldung, "FEHLER", MessageBoxButtons.OK, MessageBoxIcon.Error)

                BGWDown_VPO_Status = BGW_Status.ABBRUCH
            End If
        End If
    End Sub

#End Region

End Class
