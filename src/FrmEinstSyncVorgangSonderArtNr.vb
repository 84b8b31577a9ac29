' Lets the user edit List & Label expressions for the article number, quantity and price of four
' special order lines, each previewed live against a sample shop order, and saves them as
' application parameters. Shown loads the stored field values and the order column list, fills the
' combo with sample orders and attaches focus, key and text handlers to every TXTSONDER textbox. A
' change of sample order restarts a one-second timer; its tick loads that order's row into the LL
' variables and re-evaluates the current textbox. Closing writes the fields back and stores the
' identifiers each expression uses. AktuellesControl, LL and MySQLDataset are shared by all of
' these steps.
Imports combit.ListLabel19

Public Class FrmEinstSyncVorgangSonderArtNr

    'Modul:     Vorgang
    'Tabelle:   Parameter

    Dim AktuellesControl As Control
    ''' <summary>
    ''' Filled by AllControls(Me) in Shown; the TXTSONDER handlers are attached only in the branch
    ''' that fills it, so SonderGotFocus can rely on it.
    ''' </summary>
    Dim AlleControls As ArrayList

    ''' <summary>
    ''' Form fields are written first, then each of the twelve expressions is parsed against the
    ''' order table and its identifier list stored under NAME_USED, comma-joined: a list {a, b} is
    ''' stored as "a,b", and an empty list as an empty string.
    ''' </summary>
    Private Sub FrmEinstSyncVorgangSondernummern_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing

        Pure_Formularfelder_Schreiben(Me, "APPPARAMETER", Nothing, Nothing)

        'EigeneListe einlesen:
        Dim liste1 As New Generic.List(Of String)

        liste1 = LL_GET_UsedIdentifierslist_Eigen("order", txtSonderArtMenge1.Text)
        FBSetProgrammParameter("SONDERARTMENGE1_USED", FBProgramParameterType.STRING, String.Join(",", liste1), "APPPARAMETER", Nothing)
        liste1 = LL_GET_UsedIdentifierslist_Eigen("order", txtSonderArtMenge2.Text)
        FBSetProgrammParameter("SONDERARTMENGE2_USED", FBProgramParameterType.STRING, String.Join(",", liste1), "APPPARAMETER", Nothing)
        liste1 = LL_GET_UsedIdentifierslist_Eigen("order", txtSonderArtMenge3.Text)
        FBSetProgrammParameter("SONDERARTMENGE3_USED", FBProgramParameterType.STRING, String.Join(",", liste1), "APPPARAMETER", Nothing)
        liste1 = LL_GET_UsedIdentifierslist_Eigen("order", txtSonderArtMenge4.Text)
        FBSetProgrammParameter("SONDERARTMENGE4_USED", FBProgramParameterType.STRING, String.Join(",", liste1), "APPPARAMETER", Nothing)

        liste1 = LL_GET_UsedIdentifierslist_Eigen("order", txtSonderArtNr1.Text)
        FBSetProgrammParameter("SONDERARTNR1_USED", FBProgramParameterType.STRING, String.Join(",", liste1), "APPPARAMETER", Nothing)
        liste1 = LL_GET_UsedIdentifierslist_Eigen("order", txtSonderArtNr2.Text)
        FBSetProgrammParameter("SONDERARTNR2_USED", FBProgramParameterType.STRING, String.Join(",", liste1), "APPPARAMETER", Nothing)
        liste1 = LL_GET_UsedIdentifierslist_Eigen("order", txtSonderArtNr3.Text)
        FBSetProgrammParameter("SONDERARTNR3_USED", FBProgramParameterType.STRING, String.Join(",", liste1), "APPPARAMETER", Nothing)
        liste1 = LL_GET_UsedIdentifierslist_Eigen("order", txtSonderArtNr4.Text)
        FBSetProgrammParameter("SONDERARTNR4_USED", FBProgramParameterType.STRING, String.Join(",", liste1), "APPPARAMETER", Nothing)


        liste1 = LL_GET_UsedIdentifierslist_Eigen("order", txtSonderArtPreis1.Text)
        FBSetProgrammParameter("SONDERARTPREIS1_USED", FBProgramParameterType.STRING, String.Join(",", liste1), "APPPARAMETER", Nothing)
        liste1 = LL_GET_UsedIdentifierslist_Eigen("order", txtSonderArtPreis2.Text)
        FBSetProgrammParameter("SONDERARTPREIS2_USED", FBProgramParameterType.STRING, String.Join(",", liste1), "APPPARAMETER", Nothing)
        liste1 = LL_GET_UsedIdentifierslist_Eigen("order", txtSonderArtPreis3.Text)
        FBSetProgrammParameter("SONDERARTPREIS3_USED", FBProgramParameterType.STRING, String.Join(",", liste1), "APPPARAMETER", Nothing)
        liste1 = LL_GET_UsedIdentifierslist_Eigen("order", txtSonderArtPreis4.Text)
        FBSetProgrammParameter("SONDERARTPREIS4_USED", FBProgramParameterType.STRING, String.Join(",", liste1), "APPPARAMETER", Nothing)

        'VorschauDemoNummer
        FBSetProgrammParameter("SWVORSCHAUDEMOORDERNR", FBProgramParameterType.STRING, ComboVorschauDemoNr.Text, "APPPARAMETER", Nothing)

    End Sub

    ''' <summary>
    ''' Evaluates the current textbox's expression with the LL variables of the loaded sample order.
    ''' A successful evaluation turns the label green and an exception turns it pink. The pilcrow in
    ''' the result becomes CRLF so multi-line output shows as lines.
    ''' </summary>
    Public Sub SetVorschau()

        'setzt die Vorschau für Ausdruck

        Dim key As String
        Dim val As String

        val = ""

        If IsNothing(AktuellesControl) = False Then

            ' AktuellesControl is only ever set to TXTSONDER textboxes, so the cast holds.
            key = CType(AktuellesControl, TextBox).Name

            key = Mid(key, 4).ToLower
            val = CType(AktuellesControl, TextBox).Text

            Try
                Dim aliase1 = LL_Get_UsedIdentifierslist(val)
            Catch ex As Exception
                Protokoll.WriteErrorEntry("VorgangSonderArtNr: SetVorschau: " & ex.Message)
            End Try

            ' For an empty expression only the colour is set; the label keeps its previous text.
            If val.Trim = "" Then
                LblVorschau.BackColor = Color.LightGreen
                Exit Sub
            End If

            Try
                LblVorschau.Text = Replacestr(LL.EvaluateExpression(val, False), "¶", vbCrLf)
                LblVorschau.BackColor = Color.LightGreen
            Catch ex As Exception
                LblVorschau.BackColor = Color.Pink
            End Try
        End If

    End Sub

    ''' <summary>
    ''' Attached in Shown to every TXTSONDER textbox, so the preview follows each keystroke.
    ''' </summary>
    Private Sub SonderTextChanged(ByVal sender As Object, ByVal e As EventArgs)

        SetVorschau()

    End Sub

    ''' <summary>
    ''' Highlights the focused expression box, makes it current and previews it. Unlike SetVorschau,
    ''' an empty text here clears the preview label.
    ''' </summary>
    Private Sub SonderGotFocus(ByVal sender As Object, ByVal e As EventArgs)

        Try
            If CType(sender, TextBox).Name.ToUpper.StartsWith("TXTSONDER") = False Then Exit Sub
        Catch ex As Exception

        End Try

        ' Resets every other expression box to white, so only one box is green at a time.
        For Each ctl In AlleControls
            If ctl.Name.ToUpper.StartsWith("TXTSONDER") Then CType(ctl, TextBox).BackColor = Color.White
        Next
        CType(sender, TextBox).BackColor = Color.LightGreen
        AktuellesControl = CType(sender, TextBox)

        If CType(sender, TextBox).Text <> "" Then
            Try
                LblVorschau.Text = Replacestr(LL.EvaluateExpression(CType(sender, TextBox).Text, False), "¶", vbCrLf)
                LblVorschau.BackColor = Color.LightGreen
            Catch ex As Exception
                LblVorschau.BackColor = Color.Pink
            End Try
        Else
            LblVorschau.Text = ""
        End If

    End Sub

    ''' <summary>
    ''' Runs once when the form is shown. The order column list must be loaded here, before any
    ''' sample order is selected, because ComboSWVorschauDemoNr_Textchange builds its SELECT from
    ''' it. There are three outcomes: no result table shows an error, zero rows disables the form,
    ''' and otherwise the combo and handlers are set up.
    ''' </summary>
    Private Sub FrmEinstSyncVorgangSondernummern_Shown(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Shown

        Cursor.Current = Cursors.WaitCursor

        Pure_Formularfelder_Laden(Me, "APPPARAMETER", Nothing, Nothing)
        Order_FeldnamenListe.Clear()

        ' Names starting with HEX_ are later selected as lowercase hex.
        Order_FeldnamenListe = MySQLGetFieldnames("order", False, True)

        Protokoll.WriteEntry("Modul: Einstellungen->Vorgang Sonderartikelnummer wurde aufgerufen", 999)

        Dim ID1 As String

        ' Previously chosen combo entry, or an empty string if none is stored.
        ID1 = StringNOTDBNull(FBGetProgrammParameter("SWVORSCHAUDEMOORDERNR", FBProgramParameterType.STRING, "APPPARAMETER", Nothing), "").Trim


        ' The inner query takes up to 10 joined order rows. The id is returned as lowercase hex so
        ' it can go back through unhex later. COALESCE keeps a missing customer name from turning
        ' the whole concat result into NULL.
        Dim sql As New Text.StringBuilder
        sql.AppendLine("SELECT")
        sql.AppendLine(" lower(hex(t1.id)) as id,")
        sql.AppendLine(" concat(t1.order_number, ' - ', COALESCE(t1.first_name, ''), ' ', COALESCE(t1.last_name, '')) As Wert1")
        sql.AppendLine(" FROM")
        sql.AppendLine(" (SELECT")
        sql.AppendLine(" o.id,")
        sql.AppendLine(" o.order_number,")
        sql.AppendLine(" oc.first_name,")
        sql.AppendLine(" oc.last_name")
        sql.AppendLine(" FROM")
        sql.AppendLine(" `order` AS o")
        sql.AppendLine(" LEFT OUTER JOIN `order_customer` AS oc ON (o.id = oc.order_id)")
        sql.AppendLine(" LIMIT 10")
        sql.AppendLine(" ) AS t1;")


        Dim sql1 As String

        sql1 = sql.ToString

        MySQLFillDataset("swlimit", 22, "", sql1, "")

        Dim fehler1, sw1 As String
        Dim i1, i2 As Integer

        ' A missing table, as opposed to an empty one, is treated as a failed query.
        If IsNothing(MySQLDataset.Tables("swlimit")) Then
            'Keine Kundenbestellung beim Shop vorhanden!
            If MySQL_Incompatible_SQL_MODE Then
                fehler1 = "ACHTUNG - hier stimmen elementare Einstellungen am MySQL Server nicht." & vbCrLf
                fehler1 += "Eine notwendige MySQL Datenbankabfrage gibt diese Fehlermeldung aus:" & vbCrLf
                fehler1 += "... on columns in GROUP BY clause; this is incompatible with sql_mode=only_full_group_by " & vbCrLf
                fehler1 += "Kontaktieren Sie Allerex für eine Lösung!"
                MessageBox.Show(fehler1)
                ' The flag is reset so the SQL-mode message appears only once per occurrence.
                MySQL_Incompatible_SQL_MODE = False
                ' The SQL is appended only after the message box is shown, so it reaches the log
                ' at the end of the method but not the user.
                fehler1 = fehler1 & vbCrLf & sql1
            Else
                fehler1 = "Fehler beim Öffnen des Formulars: Vorgang --> Sonderartikelnummer"
                fehler1 += "Die Select Abfrage ergibt 0 Datensätze! (Siehe Protokoll)" & vbCrLf
                fehler1 += "Gibt es die Tabelle 'order' überhaupt in der Datenbank?" & vbCrLf
                fehler1 += "Legen Sie mindestens eine Kundenbestellung im Shop an!"
                MessageBox.Show(fehler1)
                fehler1 = fehler1 & vbCrLf & sql1
            End If
        Else

            If MySQLDataset.Tables("swlimit").Rows.Count = 0 Then

                ' With no sample orders every control is disabled one by one, ignoring any that
                ' refuse; no handlers are attached, so the form stays inert.
                AlleControls = AllControls(Me)
                fehler1 = "Es konnten keine Bestellungen als Muster aus dem Shop eingelesen werden." & vbCrLf
                fehler1 += "Legen Sie mindestens eine Kundenbestellung im Shop an!"
                MessageBox.Show(fehler1)
                For Each ctl1 As Control In AlleControls
                    Try
                        ctl1.Enabled = False
                    Catch ex As Exception

                    End Try
                Next

                fehler1 = fehler1 & vbCrLf & sql1

            Else

                i1 = 0
                i2 = 0
                ' Each entry reads "<hex id> - 10001 - A B". If the stored value matches the third
                ' entry, i1 becomes 2. If nothing matches, i1 stays 0 and the first sample is
                ' selected.
                For Each dbrow As DataRow In MySQLDataset.Tables("swlimit").Rows
                    sw1 = StringNOTDBNull(dbrow("id"), "") & " - " & StringNOTDBNull(dbrow("Wert1"), "")
                    If sw1.Trim = ID1 Then i1 = i2
                    i2 += 1
                    ComboVorschauDemoNr.Items.Add(sw1)
                Next

                AlleControls = AllControls(Me)
                For Each ctl As Control In AlleControls
                    If ctl.Name.ToUpper.StartsWith("TXTSONDER") Then
                        AddHandler ctl.GotFocus, AddressOf SonderGotFocus
                        AddHandler ctl.KeyDown, AddressOf SonderKeyDown
                        AddHandler ctl.TextChanged, AddressOf SonderTextChanged
                    End If
                    ' Makes the first article number box the default target of the formula button.
                    If ctl.Name.ToUpper = "TXTSONDERARTNR1" Then AktuellesControl = ctl
                Next

                ' Shows the default expressions as guidance for the user.
                Meldung = "Vorgabe: " & vbCrLf
                Meldung = Meldung & "Artikelnummer: if(order.order_shipping_total=0,'FRACHTFREIARTNR','FRACHT')" & vbCrLf
                Meldung = Meldung & "Menge: 1" & vbCrLf
                Meldung = Meldung & "Preis: order.order_shipping_total"
                LblVorgabe.Text = Meldung

                ' Changing the selection changes the combo text, which starts the debounce timer,
                ' so the sample order loads about a second later.
                ComboVorschauDemoNr.SelectedIndex = i1

                ' Immediate preview before any sample order is loaded; failures are ignored and
                ' the colour is left untouched.
                If txtSonderArtNr1.Text <> "" Then
                    Try
                        LblVorschau.Text = Replacestr(LL.EvaluateExpression(txtSonderArtNr1.Text, False), "¶", vbCrLf)
                    Catch ex As Exception

                    End Try
                Else
                    LblVorschau.Text = ""
                End If

                txtSonderArtNr1.Focus()
                Cursor.Current = Cursors.Default
                ' Leaves the method early so the error logging below is skipped on success.
                Exit Sub

            End If

        End If

        ' Reached only from the two error branches, with the SQL appended to fehler1.
        If IsNothing(Protokoll) = False Then Protokoll.WriteErrorEntry(fehler1)

        Cursor.Current = Cursors.Default

    End Sub

    ''' <summary>
    ''' Debounce: each change restarts the 1000 ms timer, so typing several characters triggers only
    ''' one load, one second after the last change.
    ''' </summary>
    Private Sub ComboVorschauDemoNr_TextChanged(sender As Object, e As EventArgs) Handles ComboVorschauDemoNr.TextChanged

        Timer_VorschauDemoNr.Stop()
        Timer_VorschauDemoNr.Interval = 1000
        Timer_VorschauDemoNr.Start()

    End Sub

    Private Sub SonderKeyDown(ByVal sender As Object, ByVal e As KeyEventArgs)

        ' Ctrl+A selects the whole expression.
        If e.Control And e.KeyCode = Keys.A Then CType(sender, TextBox).SelectAll()

        ' F2 opens the field magnifier with the current text. OK writes the result back, which
        ' raises TextChanged and refreshes the preview. The form is disposed afterwards in either
        ' case.
        If e.KeyCode = Keys.F2 Then

            FrmFeldlupe.txtFeld.Text = CType(sender, TextBox).Text

            If FrmFeldlupe.ShowDialog = Windows.Forms.DialogResult.OK Then
                CType(sender, TextBox).Text = FrmFeldlupe.txtFeld.Text
            End If
            FrmFeldlupe.Dispose()

        End If

    End Sub

    ''' <summary>
    ''' Opens the List &amp; Label line editor for the current box. The field type differs between
    ''' article number boxes and quantity or price boxes. The dialog title comes from the box name's
    ''' last character, so txtSonderArtPreis3 gives "Preis 3".
    ''' </summary>
    Private Sub CmdLL_FX_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdLL_FX.Click

        Dim s1 As String
        Dim optional1 As Boolean
        Dim m1 As String
        Dim typ1 As LlFieldType

        If IsNothing(AktuellesControl) Then Exit Sub

        If CType(AktuellesControl, TextBox).Name.ToUpper.StartsWith("TXTSONDERARTNR") Then
            typ1 = CType(&H10000000, LlFieldType)
        Else
            typ1 = CType(&H8000000, LlFieldType)
        End If

        LL.Core.LlSetOption(CType(8, LlOption), 0)
        LL.Core.LlSetOption(CType(9, LlOption), 0)
        s1 = CType(AktuellesControl, TextBox).Text

        m1 = ""
        If CType(AktuellesControl, TextBox).Name.ToUpper.StartsWith("TXTSONDERARTNR") Then m1 = "Sonderartikelnummer " & Strings.Right(CType(AktuellesControl, TextBox).Name, 1)
        ' The m1 = "" check lets the first matching prefix decide the title.
        If CType(AktuellesControl, TextBox).Name.ToUpper.StartsWith("TXTSONDERARTMENGE") And m1 = "" Then m1 = "Menge " & Strings.Right(CType(AktuellesControl, TextBox).Name, 1)
        If CType(AktuellesControl, TextBox).Name.ToUpper.StartsWith("TXTSONDERARTPREIS") And m1 = "" Then m1 = "Preis " & Strings.Right(CType(AktuellesControl, TextBox).Name, 1)

        ' Fields are cleared before the dialog; variables set by the sample order load stay
        ' registered.
        LL.Fields.Clear()

        optional1 = False
        ' If the dialog call throws, the text and preview stay unchanged.
        Try
            LL.Core.LlDlgEditLine(Handle, s1, typ1, m1, optional1)
            CType(AktuellesControl, TextBox).Text = s1
            SetVorschau()
        Catch ex As Exception

        End Try

    End Sub

    Private Sub Timer_VorschauDemoNr_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles Timer_VorschauDemoNr.Tick
        ' Stopped first so each debounce period loads the order only once.
        Timer_VorschauDemoNr.Stop()
        ComboSWVorschauDemoNr_Textchange()
    End Sub

    ''' <summary>
    ''' Loads the chosen sample order and makes its columns the LL variables for previews. The id is
    ''' the part before the first " - ", so "&lt;hex id&gt; - 10001 - A B" yields "&lt;hex id&gt;".
    ''' An id typed on its own passes through unchanged.
    ''' </summary>
    Public Sub ComboSWVorschauDemoNr_Textchange()

        Dim id1, sql1, version_id As String
        Dim fehler1 As String

        id1 = ""
        fehler1 = ""
        id1 = ComboVorschauDemoNr.Text
        If InStr(id1, " - ") > 0 Then id1 = Strings.Left(id1, InStr(id1, " - ") - 1).Trim
        id1 = Trim(id1)
        If id1 = "" Then Exit Sub

        ' Read from parameters only while still empty.
        If HauptspracheID = "" Then HauptspracheID = FBGetProgrammParameter("HauptspracheID", FBProgramParameterType.STRING, "APPPARAMETER", Nothing).ToString()

        version_id = Shopware6_Order_GetVersionID(id1.ToLower, "")

        ' Both "!" and an empty result are treated as "order not found".
        If version_id = "!" Or version_id = "" Then
            Meldung = "Da stimmt was nicht beim Versuch die Bestellung aus dem Shop für " & ComboVorschauDemoNr.Text & " zu laden. Die Bestellung ist nicht auffindbar."
            MessageBox.Show(Meldung)
            Exit Sub
        End If

        sql1 = "Select "

        ' Every column is aliased order_<name>, so order_number becomes order_order_number. A HEX_
        ' entry such as HEX_id selects lower(hex(`order`.`id`)) aliased order_id.
        For Each feldname1 As String In Order_FeldnamenListe
            If feldname1.StartsWith("HEX_") Then
                sql1 = sql1 & " lower(hex(`order`.`" & Mid(feldname1, 5) & "`)) as order_" & Mid(feldname1, 5) & ","
            Else
                sql1 = sql1 & " `order`.`" & feldname1 & "` as order_" & feldname1 & ","
            End If
        Next
        ' Drops the trailing comma left by the loop.
        sql1 = Strings.Left(sql1, sql1.Length - 1)

        sql1 = sql1 & " FROM "
        sql1 = sql1 & " `order`"
        sql1 = sql1 & " Where ("
        ' Restricts the row to the resolved version, so at most one version of the order is read.
        sql1 = sql1 & " `order`.id=unhex('" & MySql.Data.MySqlClient.MySqlHelper.EscapeString(id1) & "')  and `order`.version_id = unhex('" & version_id & "')  );"

        If IsIde() Then Protokoll.WriteEntry(sql1, 999)
        MySQLFillDataset("order", 610, "", sql1, "")

        If IsNothing(MySQLDataset.Tables("order")) Then

            LblVorschau.Text = "<DIE DEMO ORDER KANN NICHT GEFUNDEN WERDEN - BITTE GÜLTIGE ORDERNR EINTRAGEN>"

        Else
            Try
                If MySQLDataset.Tables("order").Rows.Count = 0 Then

                    LblVorschau.Text = "<DIE DEMO ORDER KANN NICHT GEFUNDEN WERDEN - BITTE GÜLTIGE ORDERNR EINTRAGEN>"
                    ' The fail path marks the combo and preview pink and disables the formula
                    ' button until a valid order loads.
                    GoTo fail
                Else
                    LblVorschau.Text = ""
                    ComboVorschauDemoNr.BackColor = SystemColors.Window
                    cmdLL_FX.Enabled = True
                End If
            Catch ex As Exception
                Meldung = "Ein Fehler ist bei der SQL Abfrage aufgetreten - der Vorgang kann nicht fortgesetzt werden:" & ex.Message & vbCrLf
                Meldung = Meldung & sql1
                Protokoll.WriteErrorEntry(Meldung)
                Exit Sub
            End Try

            ' Replaces all LL variables with the sample row's columns, so later evaluations in
            ' SetVorschau and SonderGotFocus run against this order.
            LL.Variables.Clear()
            LL.Variables.AddFromDataRow(MySQLDataset.Tables("order").Rows(0))
            SetVorschau()

        End If
        Exit Sub

fail:

        ComboVorschauDemoNr.BackColor = Color.LightPink
        LblVorschau.BackColor = Color.LightPink
        cmdLL_FX.Enabled = False
    End Sub

    ''' <summary>
    ''' Resolves an order number entered by the user to its hex id and version. It then adds the
    ''' matching "id - number - name" entries to the combo and puts the last one in the combo text,
    ''' which starts the timer and loads it as the sample order.
    ''' </summary>
    Private Sub CmdSearchID_Click(ByVal sender As Object, ByVal e As EventArgs) Handles CmdSearchID.Click

        Dim ordernum1 As String
        Dim sql1 As String
        Dim ID1 As String
        Dim version_id As String

        ordernum1 = InputBox("Um die passende ID eines Vorgangs zu erhalten geben Sie hier die bekannte ORDERNUMBER / Bestellnummer ein.", "Ordernumber -> ID = ?")
        ' An empty input, including the one returned on cancel, does nothing.
        If ordernum1 <> "" Then

            ordernum1 = Trim(ordernum1)
            sql1 = "Select lower(hex(`order`.`id`)) as id from `order` where `order`.`order_number` = '" & MySql.Data.MySqlClient.MySqlHelper.EscapeString(ordernum1) & "' limit 1;"
            'Es können mehrere Bestellungen unter der selben Nummer zu finden sein - aber das spielt bei der Layout Zuordnung keine Rolle. Limit 1 reicht!

            ID1 = MySQLGetStringVALUE(sql1)
            If ID1 = "!" Or ID1 = "" Then
                Meldung = "Da stimmt was nicht beim Versuch die Bestellung aus dem Shop mit der Bestellnummer: " & ordernum1 & " zu laden. Die Bestellnummer ist nicht auffindbar."
                MessageBox.Show(Meldung)
                Exit Sub
            End If
            If HauptspracheID = "" Then HauptspracheID = FBGetProgrammParameter("HauptspracheID", FBProgramParameterType.STRING, "APPPARAMETER", Nothing).ToString()

            version_id = Shopware6_Order_GetVersionID(ID1.ToLower, "")

            If version_id = "!" Or version_id = "" Then
                Meldung = "Da stimmt was nicht beim Versuch die Bestellung aus dem Shop mit der Bestellnummer: " & ordernum1 & " zu laden. Die Bestellnummer ist nicht auffindbar."
                MessageBox.Show(Meldung)
                Exit Sub
            End If

            sql1 = "Select "
            sql1 = sql1 & " lower(hex(`order`.`id`)) as id,"
            sql1 = sql1 & " concat(`order`.`order_number`,' - ' ,COALESCE(`order_customer`.`first_name`,''), ' ',COALESCE(`order_customer`.`last_name`,'')) As Wert1"
            sql1 = sql1 & " FROM"
            sql1 = sql1 & " `order`"
            ' The customer join is limited to the same order version, so names come from the
            ' version that was looked up.
            sql1 = sql1 & " Left OUTER JOIN `order_customer` ON (`order`.`id` = `order_customer`.`order_id` and order_customer.order_version_id = unhex('" & version_id & "') ) "
            sql1 = sql1 & " where `order`.`order_number`='" & MySql.Data.MySqlClient.MySqlHelper.EscapeString(ordernum1) & "' and `order`.`version_id` = unhex('" & version_id & "');"

            MySQLFillDataset("swlimit", 22, "", sql1, "")

            If IsNothing(MySQLDataset.Tables("swlimit")) Then
                MessageBox.Show("Ordernumber kann nicht gefunden werden.")
                Exit Sub
            End If

            If MySQLDataset.Tables("swlimit").Rows.Count = 0 Then
                MessageBox.Show("Ordernumber kann nicht gefunden werden.")
                Exit Sub
            End If

            ID1 = ""

            For Each dbrow As DataRow In MySQLDataset.Tables("swlimit").Rows

                ID1 = StringNOTDBNull(dbrow("id"), "") & " - " & StringNOTDBNull(dbrow("Wert1"), "")
                ComboVorschauDemoNr.Items.Add(ID1)

            Next

            ' Setting Text raises TextChanged, which starts the one-second load timer.
            If ID1 <> "" Then ComboVorschauDemoNr.Text = ID1

        End If

    End Sub


End Class
