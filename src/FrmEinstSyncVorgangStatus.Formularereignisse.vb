' Sets up the form that configures how order statuses are synchronised, using sample orders read
' from the shop's MySQL database and a preview of the status formulas. The Shown handler reads the
' program parameters, loads up to ten sample orders, fills the four multi-select combos with the
' used Vorgangsarten and wires every control tagged "FORMEL" so that editing it refreshes the
' preview. Typing in the preview combo only restarts a one-second timer. When the timer ticks, the
' hex order id is checked against the database, the combo is coloured and the preview is
' refreshed. The formula buttons open the List & Label expression editor, fed with the current
' Vorgang or Vorgangarchiv record. The three status radio buttons load the status list for their
' area when checked and save the fields for that area when unchecked.
Imports PureComponents.EntrySet.Lists
Imports combit.ListLabel19

Partial Public Class FrmEinstSyncVorgangStatus
    Inherits System.Windows.Forms.Form


#Region "Forms Handles"
    Private Sub FrmEinstSyncVorgangstatus_Shown(sender As Object, e As System.EventArgs) Handles Me.Shown

        ' The wait cursor is reset on the success path just before Exit Sub and again at the end
        ' for both error paths.
        Cursor.Current = Cursors.WaitCursor

        Dim StrResultMessage As String
        Dim strSQL As String
        Dim SWVorschauDemoNrDB As String

        ' A null parameter becomes an empty string, and the value is trimmed. It is later compared
        ' with each sample's combined "id - order text" to choose which entry to preselect.
        SWVorschauDemoNrDB = StringNOTDBNull(FBGetProgrammParameter("SWVORSCHAUDEMOORDERNR", FBProgramParameterType.STRING, "APPPARAMETER", Nothing), "").Trim


        ' In einigen Teilen des Programms könnten feste Previews gebraucht werden, wir brauchen daher eine hauptsprache
        ' Sollte es eine HauptspracheID geben nehme diese ... auf mehrsprachigkeit wird hier nicht eingegangen
        If HauptspracheID = "" Then
            ' The main language is read only while it is still empty, so a value that is already
            ' set is kept.
            HauptspracheID = FBGetProgrammParameter("HauptspracheID", FBProgramParameterType.STRING, "APPPARAMETER", Nothing).ToString
        End If

        LL_Define_Fields_LastField = ""
        ' The control list is collected once and used twice: to disable everything when there are
        ' no sample orders, and to attach handlers to the FORMEL-tagged controls.
        AlleControls = AllControls(Me)

        ' A zero size keeps the label on the form but takes no visible space.
        LblID.Size = New System.Drawing.Size(0, 0)

        ' Wenn diese Option aus ist, dann soll eine Tracking Nummer nicht übertragen werden, aus diversen Gründen
        ChkTrackingIDUebertragen.Checked = FBGetProgrammParameter("TRACKINGIDUEBERTRAGEN", FBProgramParameterType.BOOLEAN, "APPPARAMETER", Nothing)

        ' man will im Vorgang nicht zwingend ein wshopid Feld für die Vorgangsnummer
        If BPVorgang_WSHOPIDFeld = "WSHOPID" Then BPVorgang_WSHOPIDIndex = "WSHOPID"


        ' The inner select takes at most ten orders. With no ORDER BY, the server decides which
        ' ones. The LEFT OUTER JOIN keeps orders that have no customer row, and COALESCE replaces
        ' missing names with empty text, because MySQL CONCAT returns NULL if any argument is
        ' NULL. An order with several customer rows appears once per row. The outer select turns
        ' the binary id into lowercase hex, so each row yields an id like "0a1b…" and a Wert1 like
        ' "10001 - first last".
        Dim stringbuilder As New System.Text.StringBuilder

        stringbuilder.AppendLine("SELECT")
        stringbuilder.AppendLine(" lower(hex(t1.id)) as id,")
        stringbuilder.AppendLine(" concat(t1.order_number, ' - ', COALESCE(t1.first_name, ''), ' ', COALESCE(t1.last_name, '')) As Wert1")
        stringbuilder.AppendLine(" FROM")
        stringbuilder.AppendLine(" (SELECT")
        stringbuilder.AppendLine(" o.id,")
        stringbuilder.AppendLine(" o.order_number,")
        stringbuilder.AppendLine(" oc.first_name,")
        stringbuilder.AppendLine(" oc.last_name")
        stringbuilder.AppendLine(" FROM")
        stringbuilder.AppendLine(" `order` AS o")
        stringbuilder.AppendLine(" LEFT OUTER JOIN `order_customer` AS oc ON (o.id = oc.order_id)")
        stringbuilder.AppendLine(" LIMIT 10")
        stringbuilder.AppendLine(" ) AS t1;")

        strSQL = stringbuilder.ToString

        ' Lade eine Beispieldaten aus dem Webshop (1. Tabelle wird geladen)
        Call MySQLFillDataset("swlimit", 22, "", strSQL, "")

        ' There are three outcomes: no table (the query failed), an empty table, or rows. Only the
        ' rows branch returns early; the other two fall through to the protocol entry at the end.
        If IsNothing(MySQLDataset.Tables("swlimit")) Then
            If MySQL_Incompatible_SQL_MODE Then
                StrResultMessage = "ACHTUNG - hier stimmen elementare Einstellungen am MySQL Server nicht." & vbCrLf
                StrResultMessage &= "Eine notwendige MySQL Datenbankabfrage gibt diese Fehlermeldung aus:" & vbCrLf
                StrResultMessage &= "... on columns in GROUP BY clause; this is incompatible with sql_mode=only_full_group_by " & vbCrLf
                StrResultMessage &= "Kontaktieren Sie Allerex für eine Lösung!"
                MessageBox.Show(StrResultMessage)
                ' The flag is cleared once its message has been shown, so the special SQL-mode
                ' text does not appear again for a later, unrelated failure.
                MySQL_Incompatible_SQL_MODE = False
                ' The query is appended only after the message box, so the user sees the short
                ' text while the log also receives the SQL.
                StrResultMessage = StrResultMessage & vbCrLf & strSQL
            Else
                StrResultMessage = "Fehler beim Öffnen des Formulars: Vorgang --> Sonderartikelnummer"
                StrResultMessage &= "Die Select Abfrage ergibt 0 Datensätze! (Siehe Protokoll)" & vbCrLf
                StrResultMessage &= "Gibt es die Tabelle 'order' überhaupt in der Datenbank?" & vbCrLf
                StrResultMessage &= "Legen Sie mindestens eine Kundenbestellung im Shop an!"
                MessageBox.Show(StrResultMessage)
                StrResultMessage = StrResultMessage & vbCrLf & strSQL
            End If

        ElseIf MySQLDataset.Tables("swlimit").Rows.Count = 0 Then

            StrResultMessage = "Es konnten keine Bestellungen als Muster aus dem Shop eingelesen werden." & vbCrLf
            StrResultMessage &= "Legen Sie mindestens eine Kundenbestellung im Shop an!"
            MessageBox.Show(StrResultMessage)

            StrResultMessage = StrResultMessage & vbCrLf & strSQL

            ' Alle Objekte deaktiveren
            For Each ctl As System.Windows.Forms.Control In AlleControls
                ' Each assignment is wrapped separately, so one control that rejects Enabled does
                ' not stop the others from being disabled.
                Try
                    ctl.Enabled = False
                Catch ex As Exception

                End Try
            Next
        Else

            Dim MyFlexListItem As MultiListItem

            ComboVersand.Items.Clear()
            ComboVersandarchiv.Items.Clear()

            ' zu allen 40/41er Vorgangsarten
            ' 19.05.2010 - Nicht pro mandant, sondern immer alle !!!
            BPVorgangarten.First()
            While Not BPVorgangarten.Eof

                If BooleanNotDBnull(BPVorgangarten.Fields("BenutztKz").Value, False) Then
                    MyFlexListItem = New MultiListItem
                    ' The item text is "NR,Bez". For example, NR 40 with Bez "Auftrag" gives
                    ' "40,Auftrag", and a null NR gives "0,Auftrag". A separate item object is
                    ' built for each of the four combos rather than sharing one.
                    MyFlexListItem.Text = IntegerNotDBNull(BPVorgangarten.Fields("NR").Value, 0).ToString & "," & StringNOTDBNull(BPVorgangarten.Fields("Bez").Text, "")
                    MyFlexListItem.Description = ""
                    MyFlexListItem.CheckState = CheckState.Unchecked
                    MyFlexListItem.AllowSelect = True
                    ComboVersand.Items.Add(MyFlexListItem)

                    MyFlexListItem = New MultiListItem
                    MyFlexListItem.Text = IntegerNotDBNull(BPVorgangarten.Fields("NR").Value, 0).ToString & "," & StringNOTDBNull(BPVorgangarten.Fields("Bez").Text, "")
                    MyFlexListItem.Description = ""
                    MyFlexListItem.CheckState = CheckState.Unchecked
                    MyFlexListItem.AllowSelect = True
                    ComboVersandarchiv.Items.Add(MyFlexListItem)

                    MyFlexListItem = New MultiListItem
                    MyFlexListItem.Text = IntegerNotDBNull(BPVorgangarten.Fields("NR").Value, 0).ToString & "," & StringNOTDBNull(BPVorgangarten.Fields("Bez").Text, "")
                    MyFlexListItem.Description = ""
                    MyFlexListItem.CheckState = CheckState.Unchecked
                    MyFlexListItem.AllowSelect = True
                    ComboOP.Items.Add(MyFlexListItem)

                    MyFlexListItem = New MultiListItem
                    MyFlexListItem.Text = IntegerNotDBNull(BPVorgangarten.Fields("NR").Value, 0).ToString & "," & StringNOTDBNull(BPVorgangarten.Fields("Bez").Text, "")
                    MyFlexListItem.Description = ""
                    MyFlexListItem.CheckState = CheckState.Unchecked
                    MyFlexListItem.AllowSelect = True
                    ComboOPArchiv.Items.Add(MyFlexListItem)
                End If

                ' Without Next the Eof condition would never change and the loop would not end.
                BPVorgangarten.Next()
            End While

            ' Alle koventionelle Status Controls

            For Each ctl As System.Windows.Forms.Control In AlleControls
                ' Tag is tested for Nothing before ToString is called. Afterwards, every text
                ' change in a formula control calls SetVorschau through StatusTextChanged.
                If Not IsNothing(ctl.Tag) AndAlso ctl.Tag.ToString = "FORMEL" Then
                    AddHandler ctl.GotFocus, AddressOf StatusGotFocus
                    AddHandler ctl.TextChanged, AddressOf StatusTextChanged
                End If
            Next

            RadBestellstatus.Select()

            ' Alle Beispiele hinzufügen - (Dient als Lookuptabelle)
            Dim count As Integer = 0
            Dim item As Integer = 0

            ' count is the index each row gets in the combo, and item keeps the index of the last
            ' row matching the saved parameter. When no row matches, item stays 0 and the first
            ' sample is selected. The indexes line up only if the combo is empty before this loop.
            For Each MySQLDataRow As DataRow In MySQLDataset.Tables("swlimit").Rows

                ' kombinierter Key als Vorschau Text
                Dim VorschauID As String = StringNOTDBNull(MySQLDataRow("id"), "") & " - " & StringNOTDBNull(MySQLDataRow("Wert1"), "")

                ' Finde in der DB stehende Vorschau Ordernummer heraus
                If VorschauID.Trim = SWVorschauDemoNrDB Then
                    ' A match needs the whole saved parameter, id plus order text, to equal the
                    ' combined text exactly. Both values are trimmed before the comparison.
                    item = count
                End If

                count += 1
                ComboVorschauDemoNr.Items.Add(VorschauID)
            Next
            ' wähle eine SW Vorschau Ordner Nummer aus - meist die Letzte
            ComboVorschauDemoNr.SelectedIndex = item

            Cursor.Current = Cursors.Default
            ' Leaving here skips the protocol entry, which is written only for the two error
            ' branches.
            Exit Sub
        End If

        ' Bei Fehlern zurets - Protokoll schreiben
        If Not IsNothing(Protokoll) Then Protokoll.WriteErrorEntry(StrResultMessage)

        Cursor.Current = Cursors.Default

    End Sub
    ''' <summary>
    ''' Each text change restarts the one-second timer, so the database lookup runs only after
    ''' typing pauses. Pasting a whole id and then adding one character, for example, causes a
    ''' single lookup.
    ''' </summary>
    Private Sub ComboVorschauDemoNr_TextChanged(sender As Object, e As System.EventArgs) Handles ComboVorschauDemoNr.TextChanged
        Timer_VorschauDemoNr.Stop()
        Timer_VorschauDemoNr.Interval = 1000
        Timer_VorschauDemoNr.Start()
    End Sub
    Private Sub StatusKeyDown(sender As Object, e As KeyEventArgs) Handles TxtVorgang.KeyDown, TxtVorgangarchiv.KeyDown
        ' Ctrl+A selects all the text. F2 opens the magnifier form on the current text and copies
        ' the edited text back only when the dialog returns OK.
        If e.Control And e.KeyCode = Keys.A Then
            CType(sender, System.Windows.Forms.TextBox).SelectAll()
        End If

        If e.KeyCode = Keys.F2 Then
            FrmFeldlupe.txtFeld.Text = CType(sender, System.Windows.Forms.TextBox).Text
            If FrmFeldlupe.ShowDialog = Windows.Forms.DialogResult.OK Then
                CType(sender, System.Windows.Forms.TextBox).Text = FrmFeldlupe.txtFeld.Text
            End If
            ' The form is used through its default instance, so after Dispose the next access
            ' creates a fresh form.
            FrmFeldlupe.Dispose()
        End If
    End Sub
    Private Sub CmdLL_FX_Click(sender As Object, e As System.EventArgs) Handles CmdVorgang.Click, CmdVorgangarchiv.Click
        Dim Name As String
        Dim WhatToCheck As String

        ' Boolean type: the expression edited in the dialog is a condition that must give true or
        ' false.
        Dim MyLlFieldType As LlFieldType = LlFieldType.Boolean
        ' The name test is case-insensitive, so any button whose name contains "archiv" edits the
        ' archive textbox.
        If DirectCast(sender, System.Windows.Forms.Button).Name.ToLower.Contains("archiv") Then
            AktuellesControl = TxtVorgangarchiv
        Else
            AktuellesControl = TxtVorgang
        End If

        LL19.LL.Core.LlSetOption(LlOption.HelpAvailable, 0)
        LL19.LL.Core.LlSetOption(LlOption.SortVariables, 0)

        Name = CType(AktuellesControl, System.Windows.Forms.TextBox).Text
        ' Mid from position 4 drops the three-letter prefix. For example, "TxtVorgangarchiv"
        ' becomes "Vorgangarchiv" in the dialog's description.
        WhatToCheck = "Bedingung, die in der Tabelle: " & Mid(CType(AktuellesControl, System.Windows.Forms.TextBox).Name, 4) & " existiert (true oder false)"

        'Wichtig - da es nur 1 Formel gibt, müssen HIER die spezifischen Tabellen zugewiesen werden
        '          da BMDs nicht - 1 Tabellig sein können          
        LL19.LL.Variables.Clear()
        ' The variables are cleared and then refilled from the current record, with a prefix
        ' matching the chosen table. Null fields become 0 or False. Only these two exact button
        ' names add variables.
        Select Case DirectCast(sender, System.Windows.Forms.Button).Name.ToUpper
            Case "CMDVORGANG"
                LL19.LL.Variables.Add("VORGANG.ART", IntegerNotDBNull(BPVorgang.Fields("Art").Value, 0))
                LL19.LL.Variables.Add("VORGANG.GEBUCHTKZ", BooleanNotDBnull(BPVorgang.Fields("GEBUCHTKZ").Value, False))
                LL19.LL.Variables.Add("VORGANG.ERLEDIGTKZ", BooleanNotDBnull(BPVorgang.Fields("ERLEDIGTKZ").Value, False))
                LL19.LL.Variables.Add("VORGANG.GPREISBT", DoubleNOTDBNull(BPVorgang.Fields("GPREISBT").Value, 0))
                LL19.LL.Variables.Add("VORGANG.KDBEZBET", DoubleNOTDBNull(BPVorgang.Fields("KDBEZBET").Value, 0))
                Call LL_Define_Fields("VORGANG.ART", True)
            Case "CMDVORGANGARCHIV"
                LL19.LL.Variables.Add("VORGANGARCHIV.ART", IntegerNotDBNull(BPVorgangArchiv.Fields("Art").Value, 0))
                LL19.LL.Variables.Add("VORGANGARCHIV.GEBUCHTKZ", BooleanNotDBnull(BPVorgangArchiv.Fields("GEBUCHTKZ").Value, False))
                LL19.LL.Variables.Add("VORGANGARCHIV.ERLEDIGTKZ", BooleanNotDBnull(BPVorgangArchiv.Fields("ERLEDIGTKZ").Value, False))
                LL19.LL.Variables.Add("VORGANGARCHIV.GPREISBT", DoubleNOTDBNull(BPVorgangArchiv.Fields("GPREISBT").Value, 0))
                LL19.LL.Variables.Add("VORGANGARCHIV.KDBEZBET", DoubleNOTDBNull(BPVorgangArchiv.Fields("KDBEZBET").Value, 0))
                Call LL_Define_Fields("VORGANGARCHIV.ART", True)
        End Select

        Try
            ' The textbox receives Name after the dialog returns. If an exception is raised, both
            ' the write-back and the preview refresh are skipped silently.
            LL19.LL.Core.LlDlgEditLine(Handle, Name, MyLlFieldType, WhatToCheck, True)
            CType(AktuellesControl, System.Windows.Forms.TextBox).Text = Name

            Call SetVorschau()

        Catch ex As Exception

        End Try


    End Sub
    Private Sub Timer_VorschauDemoNr_Tick(sender As Object, e As EventArgs) Handles Timer_VorschauDemoNr.Tick
        ' The timer is stopped first, so each pause in typing causes exactly one lookup.
        Timer_VorschauDemoNr.Stop()
        Call ComboSWVorschauDemoNr_Textchange()
    End Sub
#End Region

    ''' <summary>
    ''' The id is the text before the first " - ". For example, "0a1b2c - 10001 - A B" gives
    ''' "0a1b2c", and text without the separator is taken whole. An empty result leaves the colour
    ''' unchanged.
    ''' </summary>
    Public Sub ComboSWVorschauDemoNr_Textchange()

        Dim item As String = ""

        ' den Wert des ersten Spaltenname aus dem ComboSW aus den man eine SW BestellNr macht auslesen
        item = ComboVorschauDemoNr.Text

        If InStr(item, " - ") > 0 Then
            Try
                ' InStr is greater than zero here, so Left receives a length of at least zero. Any
                ' failure is logged with the text that was being parsed.
                item = Trim(Microsoft.VisualBasic.Left(item, InStr(item, " - ") - 1))
            Catch ex As Exception
                Protokoll.WriteErrorEntry("Fehler beim Versuch eine Demo Ordernummer zu finden: " & item & vbCrLf & ex.Message)
            End Try
        End If

        item = Trim(item)

        If item <> "" Then
            ' nur eine hexadezimale ID wird an die Datenbank übergeben
            If System.Text.RegularExpressions.Regex.IsMatch(item, "^[0-9A-Fa-f]*$") Then
                item = MySQLGetStringVALUE("Select hex(id) from `order` where id=unhex('" & item & "');")
            Else
                item = ""
            End If

            If item = "" Then
                ComboVorschauDemoNr.BackColor = Color.LightPink
            Else
                ComboVorschauDemoNr.BackColor = Color.LightGreen
                Call SetVorschau()
            End If
        End If

    End Sub
    ''' <summary>
    ''' This handler is attached in the Shown handler to every control tagged "FORMEL".
    ''' </summary>
    Private Sub StatusTextChanged(ByVal sender As Object, ByVal e As EventArgs)
        Call SetVorschau()
    End Sub
    Private Sub CmdSearchID_Click(sender As Object, e As EventArgs) Handles CmdSearchID.Click

        ' Sucht zu einem ordernumber in SW die ID
        Dim Bearbeitungsident As String, Bearbeitung As String
        Dim item As String

        ' InputBox returns an empty string on Cancel, which ends the search here.
        Bearbeitungsident = InputBox("Um die passende ID eines Vorgangs zu erhalten geben Sie hier die bekannte ORDERNUMBER / Bestellnummer ein.", "Ordernumber -> ID = ?", "")

        If Bearbeitungsident = "" Then Exit Sub

        ' Alles wegräumen, was eine Bestellnummer ausmacht ...
        Bearbeitungsident = Trim(Bearbeitungsident)

        Bearbeitung = "Select "
        Bearbeitung &= " lower(hex(`order`.`id`)) as id,"
        Bearbeitung &= " concat(`order`.`order_number`,' - ' ,COALESCE(`order_customer`.`first_name`,''), ' ',COALESCE(`order_customer`.`last_name`,'')) As Wert1"
        Bearbeitung &= " FROM"
        Bearbeitung &= " `order`"
        Bearbeitung &= " Left OUTER JOIN `order_customer` ON (`order`.`id` = `order_customer`.`order_id`)"
        ' Backslashes are doubled and single quotes are doubled, so the input stays inside the
        ' MySQL string literal. For example, O'1 becomes O''1.
        Bearbeitung &= " where `order`.`order_number`='" & Bearbeitungsident.Replace("\", "\\").Replace("'", "''") & "';" & vbCrLf

        ' Lade eine Beispieldaten aus dem Webshop
        Call MySQLFillDataset("swlimit", 22, "", Bearbeitung, "")

        ' A missing table means the query failed, and an empty table means no order has that
        ' number. Both cases show the same message.
        If IsNothing(MySQLDataset.Tables("swlimit")) Then
            MessageBox.Show("Ordernumber kann nicht gefunden werden.")
            Exit Sub
        End If

        If MySQLDataset.Tables("swlimit").Rows.Count = 0 Then
            MessageBox.Show("Ordernumber kann nicht gefunden werden.")
            Exit Sub
        End If

        ' Alle Beispiele hinzufügen - (Dient als Lookuptabelle) ' und auswählen
        item = ""
        ' Every matching row is appended to the combo. item ends up holding the last row's text,
        ' and setting the combo text starts the debounced validation through TextChanged.
        For Each MySQLDataRow As DataRow In MySQLDataset.Tables("swlimit").Rows
            ' kombinierter Key als Vorschau Text
            item = StringNOTDBNull(MySQLDataRow.Item("id"), "") & " - " & StringNOTDBNull(MySQLDataRow.Item("Wert1"), "")

            ComboVorschauDemoNr.Items.Add(item)
        Next

        If item <> "" Then ComboVorschauDemoNr.Text = item

        ' jetzt ist das Sync Feld dran
        CmdRefreshGesamtbedingung.PerformClick()

    End Sub

    ''' <summary>
    ''' When checked, the tracking option is hidden and the status list is reloaded for area
    ''' BESTELL. "in bearbeitung" is preselected case-insensitively; if several rows match, the last
    ''' one wins, and with no match nothing is selected.
    ''' </summary>
    Private Sub RadBestellstatus_CheckedChanged(sender As Object, e As EventArgs) Handles RadBestellstatus.CheckedChanged
        Dim strSQl As String
        Dim DatenRow As DataRow, zaehler As Integer

        ' ichste Änderung 05 06 2021 - Ich habe die Daten nicht nur aktualisiert, sie werden gleich gespeichert !
        If RadBestellstatus.Checked Then

            ' Beim Bestellstatus kann eine TrackingID nicht übertragen werden
            ChkTrackingIDUebertragen.Visible = False

            ' Es wurde auf den Bestellstatus umgeschaltet
            LBoxStatus.Items.Clear()
            strSQl = "Select Vorgangstatus.Vorgangstatus from Vorgangstatus where Vorgangstatus.Bereich = 'BESTELL';"
            ' The rows land in FBDataset under the table name VORGANGSTATUS, which all three
            ' status handlers share.
            Call FBFillDataset("VORGANGSTATUS", 28, "", strSQl, "", Nothing, Nothing)
            zaehler = 0

            For Each DatenRow In FBDataset.Tables("VORGANGSTATUS").Rows
                LBoxStatus.Items.Add(DatenRow("Vorgangstatus").ToString)

                ' Automatising 06/2021 - vorher wurde ein Item gegebenenfalls ausgewählt - jetzt automatischer Soll Status  
                If DatenRow("Vorgangstatus").ToString.ToLower = "in bearbeitung" Then LBoxStatus.SelectedIndex = zaehler
                zaehler += 1
            Next

            ' Aktuelle Farbe plus Markieren
            RadBestellstatus.BackColor = Color.LightGreen
            RadBezahlstatus.BackColor = Color.LightBlue
            RadLieferstatus.BackColor = Color.LightBlue

        Else
            ' When unchecked, the fields are saved under the area key of the button being left,
            ' here BESTELL.
            Call FelderSpeichern("BESTELL")
        End If

    End Sub
    ''' <summary>
    ''' Delivery status is the only area that shows the tracking option. "offen" is preselected the
    ''' same way, and unchecking saves under LIEFER.
    ''' </summary>
    Private Sub RadLieferstatus_CheckedChanged(sender As Object, e As EventArgs) Handles RadLieferstatus.CheckedChanged
        Dim strSQl As String, DatenRow As DataRow, zaehler As Integer

        If RadLieferstatus.Checked Then

            ' Bei Lieferstatus sollte eine TrackingID übertragen werden oder nicht - Kunde entscheidet
            ChkTrackingIDUebertragen.Visible = True

            LBoxStatus.Items.Clear()
            strSQl = "select Vorgangstatus.Vorgangstatus from Vorgangstatus where Vorgangstatus.Bereich = 'LIEFER';"
            Call FBFillDataset("VORGANGSTATUS", 28, "", strSQl, "", Nothing, Nothing)
            zaehler = 0

            ' automatising 06/2021 - vorher war kein item selected - jetzt offen

            For Each DatenRow In FBDataset.Tables("VORGANGSTATUS").Rows
                LBoxStatus.Items.Add(DatenRow("Vorgangstatus").ToString)

                ' Automatising 06/2021 - vorher wurde ein Item gegebenenfalls ausgewählt - jetzt automatischer Soll Status
                If DatenRow("Vorgangstatus").ToString.ToLower = "offen" Then LBoxStatus.SelectedIndex = zaehler
                zaehler += 1
            Next

            ' Aktuelle Farbe plus Markieren
            RadBestellstatus.BackColor = Color.LightBlue
            RadBezahlstatus.BackColor = Color.LightBlue
            RadLieferstatus.BackColor = Color.LightGreen
        Else
            Call FelderSpeichern("LIEFER")
        End If

    End Sub
    ''' <summary>
    ''' Payment status hides the tracking option, preselects "offen" and saves under BEZAHL when
    ''' unchecked.
    ''' </summary>
    Private Sub RadBezahlstatus_CheckedChanged(sender As Object, e As EventArgs) Handles RadBezahlstatus.CheckedChanged
        Dim strSQl As String, DatenRow As DataRow, zaehler As Integer

        If RadBezahlstatus.Checked Then

            ' Bei Bezahlstatus kann keine TrackingID übertragen werden
            ChkTrackingIDUebertragen.Visible = False

            LBoxStatus.Items.Clear()
            strSQl = "select Vorgangstatus.Vorgangstatus from Vorgangstatus where Vorgangstatus.Bereich = 'BEZAHL';"
            Call FBFillDataset("VORGANGSTATUS", 28, "", strSQl, "", Nothing, Nothing)
            zaehler = 0

            ' Automatising 06/2021 - vorher war kein item selected - jetzt offen

            For Each DatenRow In FBDataset.Tables("VORGANGSTATUS").Rows
                LBoxStatus.Items.Add(DatenRow("Vorgangstatus").ToString)

                ' Automatising 06/2021 - vorher wurde ein Item gegebenenfalls ausgewählt - jetzt automatischer Soll Status
                If DatenRow("Vorgangstatus").ToString.ToLower = "offen" Then LBoxStatus.SelectedIndex = zaehler
                zaehler += 1
            Next

            ' Aktuelle Farbe plus Markieren
            RadBestellstatus.BackColor = Color.LightBlue
            RadBezahlstatus.BackColor = Color.LightGreen
            RadLieferstatus.BackColor = Color.LightBlue
        Else
            Call FelderSpeichern("BEZAHL")
        End If

    End Sub

    ''' <summary>
    ''' Checking the box disables every condition, combo, option and formula button, and unchecking
    ''' it enables them again. The tracking option's visibility is still controlled separately by
    ''' the status radio buttons.
    ''' </summary>
    Private Sub ChkStatusNever_CheckedChanged(sender As Object, e As EventArgs) Handles ChkStatusNever.CheckedChanged
        ' This is a very specific case

        TxtVorgang.Enabled = Not ChkStatusNever.Checked
        TxtVorgangarchiv.Enabled = Not ChkStatusNever.Checked
        ComboVersand.Enabled = Not ChkStatusNever.Checked
        ComboVersandarchiv.Enabled = Not ChkStatusNever.Checked
        ComboOP.Enabled = Not ChkStatusNever.Checked
        ComboOPArchiv.Enabled = Not ChkStatusNever.Checked
        ChkVorgangNichtVorhanden.Enabled = Not ChkStatusNever.Checked
        ChkVorgangarchivNichtVorhanden.Enabled = Not ChkStatusNever.Checked
        ChkVersandNichtVorhanden.Enabled = Not ChkStatusNever.Checked
        ChkVersandArchivNichtVorhanden.Enabled = Not ChkStatusNever.Checked
        ChkOPNichtVorhanden.Enabled = Not ChkStatusNever.Checked
        ChkOPArchivNichtVorhanden.Enabled = Not ChkStatusNever.Checked
        ChkVorgangNoCheck.Enabled = Not ChkStatusNever.Checked
        ChkVorgangArchivNoCheck.Enabled = Not ChkStatusNever.Checked
        ChkVersandNoCheck.Enabled = Not ChkStatusNever.Checked
        ChkVersandarchivNoCheck.Enabled = Not ChkStatusNever.Checked
        ChkOPNoCheck.Enabled = Not ChkStatusNever.Checked
        ChkOPArchivNoCheck.Enabled = Not ChkStatusNever.Checked

        CmdVorgang.Enabled = Not ChkStatusNever.Checked
        CmdVorgangarchiv.Enabled = Not ChkStatusNever.Checked
        ChkTrackingIDUebertragen.Enabled = Not ChkStatusNever.Checked

    End Sub
End Class
