' Lets a user resolve suspected address duplicates between shop customers and BP address records.
' Datagridview_initialisieren reads up to 25 pending entries from the CUSTOMER_DUBLETTE table and
' queries the matching shop customers into DGVSHOP. Clicking a shop row makes BPAdressen_holen
' list that entry's candidate BP addresses, taken from its comma-separated "AdrNr/AnsNr" list, in
' DGVBP. The two hidden labels LblSWCustomerID and LblBPAdrNr carry the current selection between
' handlers, and either action button passes the shop ID to BPAdresse_Anlegen60; on success
' Dublette_entfernen deletes the entry and resets both grids. Window geometry is stored on closing
' and restored when shown, and column layouts are applied through a one-shot timer.
Imports BpNT

Public Class FrmAdressDubletten
    ''' <summary>
    ''' Holds only the BPDublette table, which BPAdressen_holen drops and rebuilds on each lookup
    ''' that finds a BPAdrNr list, so DGVBP shows the candidates of the latest such selection.
    ''' </summary>
    Private ReadOnly BPDubletteDataset As New DataSet

    ''' <summary>
    ''' Escapes a value for a single-quoted SQL literal by doubling each quote, e.g. O'Neil becomes
    ''' O''Neil. With MySQL set, backslashes are doubled first as well, so a\b becomes a\\b;
    ''' statements against CUSTOMER_DUBLETTE call it without the flag.
    ''' </summary>
    Private Function SQLWert(ByVal Wert As String, Optional ByVal MySQL As Boolean = False) As String
        If MySQL Then Wert = Replace(Wert, "\", "\\")
        Return Replace(Wert, "'", "''")
    End Function

    ''' <summary>
    ''' Stores the window position and size as program parameters, which FrmAdressDubletten_Shown
    ''' reads back to restore the geometry on the next opening.
    ''' </summary>
    Private Sub FrmAdressDubletten_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        FBSetProgrammParameter("FRMDUBLETTE_LEFT", FBProgramParameterType.INTEGER, Me.Left, "APPPARAMETER", Nothing)
        FBSetProgrammParameter("FRMDUBLETTE_TOP", FBProgramParameterType.INTEGER, Me.Top, "APPPARAMETER", Nothing)
        FBSetProgrammParameter("FRMDUBLETTE_HEIGHT", FBProgramParameterType.INTEGER, Me.Height, "APPPARAMETER", Nothing)
        FBSetProgrammParameter("FRMDUBLETTE_WIDTH", FBProgramParameterType.INTEGER, Me.Width, "APPPARAMETER", Nothing)

        My.Forms.FrmHauptForm.BringToFront()
    End Sub

    ''' <summary>
    ''' The two labels hold the selected shop customer ID and BP address number; they start empty so
    ''' the action buttons refuse to act until a row is picked.
    ''' </summary>
    Private Sub FrmAdressDubletten_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        LblSWCustomerID.Text = ""
        LblBPAdrNr.Text = ""

        LblHinweis.Visible = False
    End Sub

    ''' <summary>
    ''' Builds one query for the shop customers of up to 25 CUSTOMER_DUBLETTE entries and binds the
    ''' result to DGVSHOP.
    ''' </summary>
    Public Sub Datagridview_initialisieren()
        Dim i As Integer = 0
        Dim Sql As String
        Dim Meldung As String
        Dim Geprueft As String = ""

        ' Reads at most 28 entries; rows with an empty SWCUSTOMERID are skipped below, so fewer
        ' than 25 may be queried even when the table holds more.
        FBFillDataset("CUSTOMER_DUBLETTE", 25, "", "Select first 28 * from Customer_DUBLETTE;", "", Nothing, Nothing)

        i = 0
        Sql = "SELECT "
        ' The ID is returned as lowercase hex text; DGVSHOP_CellClick copies it into
        ' LblSWCustomerID, and the later lookups compare it with SWCUSTOMERID as text.
        Sql = Sql & " lcase(hex(`customer`.`id`)) as ID,"
        Sql = Sql & " COALESCE(`customer_address`.`company`, '') AS `Firma`,"
        Sql = Sql & " concat(coalesce(`customer_address`.`first_name`, ''), ' ', Coalesce(`customer_address`.`last_name`, '')) AS `Kundenname`,"
        Sql = Sql & " coalesce(`customer_address`.`street`, '') AS `Strasse`,"
        Sql = Sql & " concat(coalesce(`customer_address`.`zipcode`, ''), ' ', Coalesce(`customer_address`.`city`, '')) AS `Ort`,"
        Sql = Sql & " coalesce(`customer`.`email`, '') AS `Mail`"
        Sql = Sql & " FROM"
        Sql = Sql & " `customer_address`"
        ' The right join keeps customers without any address row; COALESCE then turns their
        ' missing address fields into empty strings.
        Sql = Sql & "   RIGHT OUTER JOIN `customer` ON (`customer_address`.`customer_id` = `customer`.`id`)"
        Sql = Sql & " where "

        ' Each usable entry appends one parenthesised condition ending in OR; the trailing OR is
        ' cut off after the loop.
        For Each rowDUBLETTE As DataRow In FBDataset.Tables("CUSTOMER_DUBLETTE").Rows
            Dim addressid As String

            If StringNOTDBNull(rowDUBLETTE("SWCUSTOMERID"), "") <> "" Then
                addressid = StringNOTDBNull(rowDUBLETTE("swcustomeraddressid"), "")
                ' Without an address id every address of the customer is listed; with one, only
                ' that address row matches.
                If addressid = "" Then
                    Sql = Sql & " ( customer.id=unhex('" & SQLWert(StringNOTDBNull(rowDUBLETTE("SWCUSTOMERID"), ""), True) & "')  ) OR"
                Else
                    Sql = Sql & " ( customer.id=unhex('" & SQLWert(StringNOTDBNull(rowDUBLETTE("SWCUSTOMERID"), ""), True) & "') AND customer_address.id=unhex('" & SQLWert(addressid, True) & "') ) OR"
                End If

                ' Collects the same IDs as a quoted, comma-separated list for the cleanup delete
                ' below, escaped without the MySQL flag because it goes into the CUSTOMER_DUBLETTE
                ' statement.
                Geprueft &= If(Geprueft = "", "", ",") & "'" & SQLWert(StringNOTDBNull(rowDUBLETTE("SWCUSTOMERID"), "")) & "'"
                i += 1
            End If

            ' i only grows for used entries, so the loop stops right after the 25th condition and
            ' shows the hint once.
            If i = 25 Then
                If i = 25 Then
                    Meldung = "Wenn Sie alle Dubletten zugewiesen haben, dann beenden Sie das Formular und öffnen Sie es erneut." & vbNewLine
                    Meldung = Meldung & "Die Beschränkung hier auf nur 25 Einträge erhöht die Geschwindigkeit der Abarbeitung."
                    MessageBox.Show(Meldung, "Nur 25 werden angezeigt...", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)

                End If

                Exit For
            End If
        Next

        ' Only true when at least one condition was added; otherwise the statement ends in
        ' "where", nothing is queried and DGVSHOP keeps its previous binding.
        If Sql.EndsWith("OR") Then
            ' Example: after one entry the text ends in "unhex('ab12')  ) OR"; removing the last
            ' two characters leaves a valid WHERE clause.
            Sql = Microsoft.VisualBasic.Left(Sql, Sql.Length - 2)

            MySQLFillDataset("Dubletten", 430, "", Sql, "")

            ' The grid is bound before the check below, so on a failed read it is bound to
            ' Nothing.
            DGVSHOP.DataSource = MySQLDataset.Tables("Dubletten")
            DGVSHOP.AutoBinding = True
            LblSWCustomerID.Text = ""
            If IsNothing(MySQLDataset.Tables("Dubletten")) Then
                Meldung = "Es gab einen Fehler beim Versuch die Adressdubletten einzulesen."
                MessageBox.Show(Meldung)

                ' Logging the full statement keeps the exact WHERE clause built from the entries
                ' available for checking.
                Protokoll.WriteErrorEntry(Meldung & vbNewLine & Sql)
                Exit Sub
            End If

            Try
                ' Removes only the CUSTOMER_DUBLETTE rows of the customers that were queried.
                If MySQLDataset.Tables("Dubletten").Rows.Count = 0 Then
                    MessageBox.Show("In der Dublettentabelle sind Datensätze enthalten, die es im Shop als Adresse gar nicht mehr gibt. Die Dublettentabelle wurde bereinigt.")
                    '-- ist ja richtig, wenn nach dem Einlesen alle gelöscht werden würden, dann ist kein Shopkunde - also keine Dublette mehr..
                    Sql = "Delete from Customer_DUBLETTE where SWCUSTOMERID in (" & Geprueft & ")"
                    Call FBExecuteSQLNonQuery(Sql, Nothing, "")
                End If
            Catch ex As Exception

            End Try
        End If
    End Sub
    ''' <summary>
    ''' Refreshes the duplicate button on the FrmAbgleich instance in AnzeigeFormular before
    ''' closing; CmdAlleLöschen reuses this handler through PerformClick so the refresh also follows
    ''' a full clear.
    ''' </summary>
    Private Sub CmdExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdExit.Click
        DirectCast(AnzeigeFormular, FrmAbgleich).DublettenButton_Anzeige()
        Try
            Me.Close()
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Lists the BP candidates for the shop customer in LblSWCustomerID. Each "AdrNr/AnsNr" pair is
    ''' looked up in BPAdressen for the blocked flag, price group and status, then in BPAnschriften
    ''' for name, street, place and email, giving one DGVBP row per found address.
    ''' </summary>
    Public Sub BPAdressen_holen()
        Dim bpAdressNr As String = ""
        Dim BPAdrNr As String = ""
        Dim BPAnrNr As Integer = 0
        Dim i As Integer = 0
        Dim dsQuery As New DataSet
        Dim myRow As DataRow
        Dim BP_Konto As Boolean
        Dim SQLString As String
        Dim Meldung As String

        bpAdressNr = FBGetOneStringValue("Select BPAdrNr from CUSTOMER_DUBLETTE where SWCUSTOMERID='" & SQLWert(LblSWCustomerID.Text) & "';", "", Nothing)
        ' An entry without candidates cannot be assigned, so it is deleted right away and DGVBP
        ' keeps its previous content.
        If bpAdressNr = "" Then
            Meldung = "Keine büro+ Adressnummer zu dieser Shopware CustomerID gefunden..." & vbCrLf
            Meldung = Meldung & "Die Dublette wird entfernt."
            MessageBox.Show(Meldung)
            SQLString = "Delete from CUSTOMER_DUBLETTE where SWCUSTOMERID='" & SQLWert(LblSWCustomerID.Text) & "';"
            Call FBExecuteSQLNonQuery(SQLString, Nothing, "")

            Exit Sub
        End If

        Dim dubletten() As String
        Try
            dubletten = Split(bpAdressNr, ",")
        Catch ex As Exception
            Exit Sub
        End Try

        ' Remove throws when the table does not exist yet, as on the first call; that error is
        ' ignored.
        Try
            BPDubletteDataset.Tables.Remove("BPDublette")
        Catch ex As Exception

        End Try

        BPDubletteDataset.Tables.Add("BPDublette")

        ' Nine columns; the coloring loop further down addresses cells 0 to 8 of each row.
        With BPDubletteDataset.Tables("BPDublette")
            .Columns.Add("BPAdrNr", GetType(String))
            .Columns.Add("NA1", GetType(String))
            .Columns.Add("NA2", GetType(String))
            .Columns.Add("NA3", GetType(String))
            .Columns.Add("STRASSE", GetType(String))
            .Columns.Add("ORT", GetType(String))
            .Columns.Add("EMAIL", GetType(String))
            .Columns.Add("PREISGRUPPE", GetType(String))
            .Columns.Add("STATUS", GetType(String))
        End With

        For i = 0 To dubletten.Length - 1
            ' An entry without "/" is only logged and produces no row.
            If InStr(dubletten(i), "/") = 0 Then
                Meldung = "Da stimmt was nicht mit Dublettennummern: " & dubletten(i)
                Protokoll.WriteErrorEntry(Meldung)
            Else
                Try
                    ' Example: "12345/2" gives BPAdrNr "12345" and BPAnrNr 2; everything after the
                    ' first "/" must convert to an integer.
                    BPAdrNr = Microsoft.VisualBasic.Left(dubletten(i), InStr(dubletten(i), "/") - 1)
                    BPAnrNr = CInt(Mid(dubletten(i), InStr(dubletten(i), "/") + 1))
                Catch ex As Exception

                End Try

                BP_Konto = False

                ' Positions BPAdressen on the address number through the "Nr" index; a set GSPKZ
                ' marks a blocked account.
                BPAdressen.Indices("Nr").Select()
                BPAdressen.SetKey()
                BPAdressen.Fields("AdrNr").AsString = BPAdrNr

                If BPAdressen.GotoKey Then
                    If BooleanNotDBnull(BPAdressen.Fields("GSPKZ").Value, False) = True Then
                        '---- Kunde mit gesperrtem Konto!
                        BP_Konto = True
                    End If
                End If

                ' The address row itself is found through the combined address and address-number
                ' index; a missing one is logged and reported but does not stop the loop.
                BPAnschriften.Indices("AdrNrAnsNr").Select()
                BPAnschriften.SetKey()
                BPAnschriften_AdrNr.AsString = BPAdrNr
                BPAnschriften_AnsNr.AsInteger = BPAnrNr
                If BPAnschriften.GotoKey = False Then
                    '-- das sollte auch nicht passieren. Wenn die Konstellation erkannt wurde, dann muss die auch noch existieren im büro+...
                    '-- man weiss ja nie....
                    Meldung = "Kann die Adresse: " & BPAdrNr & " mit der Anschrift: " & BPAnrNr.ToString & " im büro+ nicht finden..."
                    Protokoll.WriteErrorEntry(Meldung)
                    MessageBox.Show(Meldung)
                Else
                    myRow = BPDubletteDataset.Tables("BPDublette").NewRow

                    If BP_Konto = True Then
                        ' The " - GESPERRT!" suffix is what the coloring loop below looks for and
                        ' what DGVBP_CellClick strips again before the number is used.
                        myRow("BPAdrNr") = BPAdrNr & "/" & BPAnrNr.ToString & " - GESPERRT!"
                    Else
                        myRow("BPAdrNr") = BPAdrNr & "/" & BPAnrNr.ToString
                    End If

                    myRow("NA1") = StringNOTDBNull(BPAnschriften.Fields("Na1").Text, "")
                    myRow("NA2") = StringNOTDBNull(BPAnschriften.Fields("Na2").Text, "")
                    myRow("NA3") = StringNOTDBNull(BPAnschriften.Fields("Na3").Text, "")
                    myRow("STRASSE") = StringNOTDBNull(BPAnschriften.Fields("STR").Text, "")
                    myRow("ORT") = StringNOTDBNull(BPAnschriften.Fields("PLZ").Text, "") & " " & StringNOTDBNull(BPAnschriften.Fields("ORT").Text, "")
                    myRow("EMAIL") = StringNOTDBNull(BPAnschriften.Fields("EMAIL1").Text, "")
                    myRow("PREISGRUPPE") = "Preisgruppe:" & StringNOTDBNull(BPAdressen.Fields("ArtPrGrp").Text, "")
                    myRow("STATUS") = "Status:" & StringNOTDBNull(BPAdressen.Fields("STATUS").Text, "")

                    BPDubletteDataset.Tables("BPDublette").Rows.Add(myRow)
                End If

            End If
        Next

        DGVBP.DataSource = BPDubletteDataset.Tables("BPDublette")
        DGVBP.AutoBinding = True

        ' Re-applies the column layout to the freshly bound grid on the next timer tick.
        Timer_SetLayoutOrderShop.Enabled = True

        ' When no candidate could be found, the entry is deleted and the shop list is rebuilt, so
        ' the customer disappears from DGVSHOP.
        If BPDubletteDataset.Tables("BPDublette").Rows.Count = 0 Then
            Meldung = "Da stimmt was nicht beim Zuweisen der Dubletten." & vbCrLf
            Meldung = Meldung & "Zur Shop-Adresse: " & LblSWCustomerID.Text & " wurde versucht eine der büro+ Anschrift bei Adresse:" & vbCrLf
            Meldung = Meldung & bpAdressNr & vbCrLf
            Meldung = Meldung & "zu finden - keine davon kann aber gefunden werden. Diese Dublette kann nicht zugewiesen werden und wird entfernt."
            MessageBox.Show(Meldung)

            SQLString = "Delete from CUSTOMER_DUBLETTE where SWcustomerID='" & SQLWert(LblSWCustomerID.Text) & "';"
            Call FBExecuteSQLNonQuery(SQLString, Nothing, "")

            Datagridview_initialisieren()

            LblSWCustomerID.Text = ""
        End If

        DGVBP.Refresh()

        Try
            ' Rows whose first cell carries the blocked suffix get a red background on all nine
            ' cells; any error here leaves the remaining rows uncolored.
            For i = 0 To DGVBP.Rows.Count - 1
                If DGVBP.Rows(i).Cells(0).Text.Contains("GESPERRT") Then
                    For j As Integer = 0 To 8
                        DGVBP.Rows(i).Cells(j).UseLocalStyle = True

                        DGVBP.Rows(i).Cells(j).Style.BackColor = Color.Red
                    Next
                End If
            Next

        Catch ex As Exception

        End Try

    End Sub
    ''' <summary>
    ''' Reads the ID column of the clicked row into LblSWCustomerID and reloads candidates only when
    ''' the ID differs from the previous selection, so clicking the same row twice does not rebuild
    ''' DGVBP.
    ''' </summary>
    Private Sub DGVSHOP_CellClick(ByVal source As System.Object, ByVal e As PureComponents.EntrySet.Lists.LightGrid.CellClickEventArgs) Handles DGVSHOP.CellClick
        Dim i As Integer = 0
        Dim alt As String = LblSWCustomerID.Text

        LblSWCustomerID.Text = ""
        ' i starts at 0, so when no column is titled ID the first column is read instead.
        For Each col As PureComponents.EntrySet.Lists.LightGridColumn In DGVSHOP.Columns
            If col.Text.ToUpper = "ID" Then
                i = col.Index
                Exit For
            End If
        Next

        If i >= 0 Then
            LblSWCustomerID.Text = StringNOTDBNull(DGVSHOP.Rows(e.Cell.Row.Index).Cells(i).Text, "")
        End If

        If LblSWCustomerID.Text <> "" Then
            If alt <> LblSWCustomerID.Text Then
                BPAdressen_holen()
            End If
        End If
    End Sub
    ''' <summary>
    ''' Applies fixed column layouts to both grids, each line describing one column as
    ''' "@@@"-separated Key:Value pairs for LightGrid_LoadColumnLayoutOrder; afterwards every column
    ''' of both grids is made read-only.
    ''' </summary>
    Public Sub SetLayOutOrder()
        Dim strLayoutOrder As String

        strLayoutOrder = "Text:Mail@@@Width:300@@@BandVerticalIndex:0@@@BandHorizontalIndex:0@@@Expanded:True@@@IsSorted:False@@@LastSortState:Descending@@@BandName:@@@Visible:True" & vbNewLine
        strLayoutOrder &= "Text:Firma@@@Width:300@@@BandVerticalIndex:1@@@BandHorizontalIndex:0@@@Expanded:True@@@IsSorted:False@@@LastSortState:Descending@@@BandName:@@@Visible:True" & vbNewLine
        strLayoutOrder &= "Text:Kundenname@@@Width:300@@@BandVerticalIndex:2@@@BandHorizontalIndex:0@@@Expanded:True@@@IsSorted:False@@@LastSortState:Descending@@@BandName:@@@Visible:True" & vbNewLine
        strLayoutOrder &= "Text:Strasse@@@Width:300@@@BandVerticalIndex:3@@@BandHorizontalIndex:0@@@Expanded:True@@@IsSorted:False@@@LastSortState:Descending@@@BandName:@@@Visible:True" & vbNewLine
        strLayoutOrder &= "Text:Ort@@@Width:300@@@BandVerticalIndex:4@@@BandHorizontalIndex:-1@@@Expanded:True@@@IsSorted:False@@@LastSortState:Descending@@@BandName:@@@Visible:True" & vbNewLine
        ' The id column gets width 0; its cell text is still what DGVSHOP_CellClick reads.
        strLayoutOrder &= "Text:id@@@Width:0@@@BandVerticalIndex:4@@@BandHorizontalIndex:0@@@Expanded:True@@@IsSorted:False@@@LastSortState:Descending@@@BandName:@@@Visible:True" & vbNewLine

        LightGrid_LoadColumnLayoutOrder(DGVSHOP, strLayoutOrder)

        Dim i As Integer

        For i = 0 To DGVSHOP.Columns.Count - 1
            DGVSHOP.Columns(i).ReadOnly = True
        Next

        ' Column texts match the BPDublette column names created in BPAdressen_holen, with
        ' vertical indices 0 to 8 in table order.
        strLayoutOrder = "Text:BPAdrNr@@@Width:300@@@BandVerticalIndex:0@@@BandHorizontalIndex:0@@@Expanded:True@@@IsSorted:False@@@LastSortState:Descending@@@BandName:@@@Visible:True" & vbNewLine
        strLayoutOrder &= "Text:NA1@@@Width:300@@@BandVerticalIndex:1@@@BandHorizontalIndex:0@@@Expanded:True@@@IsSorted:False@@@LastSortState:Descending@@@BandName:@@@Visible:True" & vbNewLine
        strLayoutOrder &= "Text:NA2@@@Width:300@@@BandVerticalIndex:2@@@BandHorizontalIndex:0@@@Expanded:True@@@IsSorted:False@@@LastSortState:Descending@@@BandName:@@@Visible:True" & vbNewLine
        strLayoutOrder &= "Text:NA3@@@Width:300@@@BandVerticalIndex:3@@@BandHorizontalIndex:0@@@Expanded:True@@@IsSorted:False@@@LastSortState:Descending@@@BandName:@@@Visible:True" & vbNewLine
        strLayoutOrder &= "Text:STRASSE@@@Width:300@@@BandVerticalIndex:4@@@BandHorizontalIndex:0@@@Expanded:True@@@IsSorted:False@@@LastSortState:Descending@@@BandName:@@@Visible:True" & vbNewLine
        strLayoutOrder &= "Text:ORT@@@Width:300@@@BandVerticalIndex:5@@@BandHorizontalIndex:0@@@Expanded:True@@@IsSorted:False@@@LastSortState:Descending@@@BandName:@@@Visible:True" & vbNewLine
        strLayoutOrder &= "Text:EMAIL@@@Width:300@@@BandVerticalIndex:6@@@BandHorizontalIndex:0@@@Expanded:True@@@IsSorted:False@@@LastSortState:Descending@@@BandName:@@@Visible:True" & vbNewLine
        strLayoutOrder &= "Text:PREISGRUPPE@@@Width:300@@@BandVerticalIndex:7@@@BandHorizontalIndex:0@@@Expanded:True@@@IsSorted:False@@@LastSortState:Descending@@@BandName:@@@Visible:True" & vbNewLine
        strLayoutOrder &= "Text:STATUS@@@Width:300@@@BandVerticalIndex:8@@@BandHorizontalIndex:0@@@Expanded:True@@@IsSorted:False@@@LastSortState:Descending@@@BandName:@@@Visible:True" & vbNewLine

        LightGrid_LoadColumnLayoutOrder(DGVBP, strLayoutOrder)

        For i = 0 To DGVBP.Columns.Count - 1
            DGVBP.Columns(i).ReadOnly = True
        Next
    End Sub

    ''' <summary>
    ''' Restores the geometry saved on closing, then loads the shop grid and schedules the layout.
    ''' </summary>
    Private Sub FrmAdressDubletten_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown

        ' The selection labels are only visible in the IDE; otherwise they are shrunk to zero size
        ' but keep holding their text.
        If IsIde() = False Then
            LblSWCustomerID.Size = New Size(0, 0)
            LblBPAdrNr.Size = New Size(0, 0)
        End If

        Dim Hoehe As Integer = CInt(FBGetProgrammParameter("FRMDUBLETTE_HEIGHT", FBProgramParameterType.INTEGER, "APPPARAMETER", Nothing))
        Dim Breite As Integer = CInt(FBGetProgrammParameter("FRMDUBLETTE_WIDTH", FBProgramParameterType.INTEGER, "APPPARAMETER", Nothing))
        Me.Height = Hoehe
        Me.Top = CInt(FBGetProgrammParameter("FRMDUBLETTE_TOP", FBProgramParameterType.INTEGER, "APPPARAMETER", Nothing))
        Me.Left = CInt(FBGetProgrammParameter("FRMDUBLETTE_LEFT", FBProgramParameterType.INTEGER, "APPPARAMETER", Nothing))
        Me.Width = Breite

        ' Height and width both 0 count as no saved geometry and maximize the window; otherwise it
        ' is kept at least 640 by 460 and on non-negative coordinates, e.g. a saved width of 500
        ' becomes 640 and a left of -8 becomes 0.
        If Hoehe = 0 And Breite = 0 Then
            Me.WindowState = FormWindowState.Maximized
        Else
            If Me.Height < 460 Then Me.Height = 460
            If Me.Width < 640 Then Me.Width = 640
            If Me.Left < 0 Then Me.Left = 0
            If Me.Top < 0 Then Me.Top = 0
        End If

        Datagridview_initialisieren()

        Timer_SetLayoutOrderShop.Enabled = True
    End Sub

    ''' <summary>
    ''' Runs once per enabling: applies the layout and switches the timer off, so each place that
    ''' sets Enabled to True gets one layout pass.
    ''' </summary>
    Private Sub Timer_SetLayoutOrder_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles Timer_SetLayoutOrderShop.Tick
        SetLayOutOrder()

        Timer_SetLayoutOrderShop.Enabled = False
    End Sub

    ''' <summary>
    ''' Creates a new BP address from the selected shop customer; it passes an empty address number
    ''' and 0 to BPAdresse_Anlegen60, where CmdNeuerAsp passes existing numbers.
    ''' </summary>
    Private Sub CmdNeueAdr_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdNeueAdr.Click
        Dim Antwort As DialogResult
        Dim Meldung As String
        Dim Rückgabe As String

        LblHinweis.Visible = False
        If LblSWCustomerID.Text.Length = 0 Then
            MessageBox.Show("Bitte erst die Adresse auswählen.")
            Exit Sub
        End If

        Meldung = "Sind Sie sicher, dass die Shopware Adresse als komplett neue Adresse im büro+ angelegt werden soll?"
        Antwort = MessageBox.Show(Meldung, "Adresse neu anlegen?", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1)
        If Antwort = Windows.Forms.DialogResult.No Then
            ' Both answers are written to the log together with the question.
            Protokoll.WriteEntry("Dublette: Neue Adresse: NEIN wurde gewählt " & Meldung, 999)
            Exit Sub
        End If
        Protokoll.WriteEntry("Dublette: Neue Adresse: JA wurde gewählt " & Meldung, 999)

        Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
        Rückgabe = BPAdresse_Anlegen60(LblSWCustomerID.Text, False, "", 0)
        Cursor.Current = System.Windows.Forms.Cursors.Default

        ' "-1" or an empty string counts as failure; any other return is shown as the new address
        ' number and the entry is resolved.
        If Rückgabe = "-1" OrElse Rückgabe = "" Then
            Meldung = "Dublette: Neue Adresse: Ein Fehler ist aufgetreten beim Versuch die Adresse zuzuweisen. " & vbCrLf & "Bitte prüfen Sie das Protokoll."
            Protokoll.WriteEntryProcedure(Meldung, 999)
            LblHinweis.Text = Meldung
            LblHinweis.Visible = True
        Else
            LblHinweis.Text = "Dublette: Neue Adresse: " & Rückgabe & " wurde angelegt."
            LblHinweis.Visible = True

            Call Dublette_entfernen()

        End If
    End Sub

    ''' <summary>
    ''' Marks the current shop customer as resolved: deletes its CUSTOMER_DUBLETTE entry and its row
    ''' in the loaded Dubletten table, then clears both selections and empties DGVBP.
    ''' </summary>
    Sub Dublette_entfernen()
        Dim i As Integer

        Dim SQLString As String
        Dim Rows() As DataRow
        Dim Criteria As String

        SQLString = "delete from CUSTOMER_DUBLETTE where SWCUSTOMERID='" & SQLWert(LblSWCustomerID.Text) & "';"
        Call FBExecuteSQLNonQuery(SQLString, Nothing, "")

        ' The DataTable filter uses the same quote doubling as SQL literals, so an ID containing a
        ' quote still matches.
        Criteria = "ID = '" & SQLWert(LblSWCustomerID.Text) & "'"
        Rows = MySQLDataset.Tables("Dubletten").Select(Criteria)
        If Rows.Length > 0 Then
            Rows(0).Delete()
        End If

        DGVSHOP.Refresh()

        LblSWCustomerID.Text = ""
        LblBPAdrNr.Text = ""

        DGVSHOP.Rows.ClearSelection()

        ' Always removes index 0 because the rows shift up after each removal; the loop bound is
        ' evaluated once before the first pass.
        For i = 0 To DGVBP.Rows.Count - 1
            DGVBP.Rows.RemoveAt(0)
        Next

        DGVBP.DataSource = Nothing

        DGVBP.Refresh()

        ' Triggers a layout pass through the timer after the grids changed.
        Timer_SetLayoutOrderShop.Enabled = True
    End Sub

    ''' <summary>
    ''' Adds the shop customer as a further address under an existing BP address, taken from the
    ''' "AdrNr/AnsNr" text in LblBPAdrNr.
    ''' </summary>
    Private Sub CmdNeuerAsp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdNeuerAsp.Click
        Dim Neu_bpAdrNr As String
        Dim Neu_bpAnrNr As Integer = 0
        Dim Antwort As DialogResult
        Dim Meldung As String
        Dim Rückgabe As String

        LblHinweis.Visible = False

        If LblSWCustomerID.Text.Length = 0 Then
            MessageBox.Show("Bitte erst die Adresse vom Shop auswählen.")
            Exit Sub
        End If

        ' At least two characters are required before the text is split.
        If LblBPAdrNr.Text.Length < 2 Then
            MessageBox.Show("Bitte erst die Adresse vom büro+ auswählen.")
            Exit Sub
        End If

        '---- bzw., es wird gesucht nach dem ersten /, danach Links - und da sollte die bpAdresse stehen.
        Try
            ' Example: "12345/2" gives "12345". Without "/", InStr returns 0, Left receives -1 and
            ' throws, which empties the number.
            Neu_bpAdrNr = Microsoft.VisualBasic.Left(LblBPAdrNr.Text, InStr(LblBPAdrNr.Text, "/") - 1)
        Catch ex As Exception
            Protokoll.WriteErrorEntry("Fehler beim Versuch die Adressnummer zu bekommen: " & LblBPAdrNr.Text &
                             " die müsste 11111/1 beispielsweise aussehen - und alles vor dem / ist die Adressnummer...")
            Neu_bpAdrNr = ""
        End Try

        '---- die Zahl ist nachträglich, also irgendwann hinter dem ersten /
        Try
            ' Without "/", Mid starts at 1 and CInt gets the whole text; a failing conversion also
            ' empties the address number so the handler stops below.
            Neu_bpAnrNr = CInt(Mid(LblBPAdrNr.Text, InStr(LblBPAdrNr.Text, "/") + 1))
        Catch ex As Exception
            Protokoll.WriteErrorEntry("Fehler beim Versuch die Anschriftnummer zu bekommen: " & LblBPAdrNr.Text &
                             " die müsste 22222/2 beispielsweise aussen und alles nach dem / ist die Anschriftnummer...")
            Neu_bpAdrNr = ""
        End Try

        If Neu_bpAdrNr = "" Then
            MessageBox.Show("Kann die passende Adressnummer im büro+ nicht finden!")
            Exit Sub
        End If

        Meldung = "Sind Sie sicher, dass die Shopware Adresse der büro+ Adresse: " & Neu_bpAdrNr & " hinzugefügt werden soll?"
        Antwort = MessageBox.Show(Meldung, "Anschrift neu anlegen?", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1)
        If Antwort = Windows.Forms.DialogResult.No Then
            Protokoll.WriteEntry("Dublette: Neuer Ansprechpartner: NEIN wurde gewählt: " & Meldung, 999)
            Exit Sub
        End If
        Protokoll.WriteEntry("Dublette: Neuer Ansprechpartner: JA wurde gewählt: " & Meldung, 999)

        Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
        Rückgabe = BPAdresse_Anlegen60(LblSWCustomerID.Text, False, Neu_bpAdrNr, Neu_bpAnrNr)
        Cursor.Current = System.Windows.Forms.Cursors.Default

        ' Same failure rule as in CmdNeueAdr; here the hint label is also colored pink on failure
        ' and light green on success.
        If Rückgabe = "-1" OrElse Rückgabe = "" Then
            Meldung = "Dublette: Neuer ASP: Ein Fehler ist aufgetreten beim Versuch die Adresse zuzuweisen / neue Anschrift hinzuzufügen. - Prüfen Sie das Protokoll."
            Protokoll.WriteEntryProcedure(Meldung, 999)

            LblHinweis.Text = Meldung
            LblHinweis.Visible = True
            LblHinweis.BackColor = Color.Pink
        Else
            LblHinweis.Text = "Dublette: Neue Anschrift der Adresse: " & Rückgabe & " wurde angelegt."
            LblHinweis.Visible = True
            LblHinweis.BackColor = Color.LightGreen

            Call Dublette_entfernen()
        End If
    End Sub

    ''' <summary>
    ''' Copies the BPAdrNr cell of the clicked row without the blocked suffix, so LblBPAdrNr holds
    ''' the plain "AdrNr/AnsNr" text CmdNeuerAsp splits; blocked addresses can be selected like any
    ''' other.
    ''' </summary>
    Private Sub DGVBP_CellClick(ByVal source As Object, ByVal e As PureComponents.EntrySet.Lists.LightGrid.CellClickEventArgs) Handles DGVBP.CellClick
        ' Unlike DGVSHOP_CellClick, i starts at -1, so nothing is copied when the column is
        ' missing.
        Dim i As Integer = -1

        For Each col As PureComponents.EntrySet.Lists.LightGridColumn In DGVBP.Columns
            If col.Text.ToUpper = "BPADRNR" Then
                i = col.Index
                Exit For
            End If
        Next

        If i >= 0 Then
            LblBPAdrNr.Text = Replace(StringNOTDBNull(DGVBP.Rows(e.Cell.Row.Index).Cells(i).Text, ""), " - GESPERRT!", "")
        End If
    End Sub

    ''' <summary>
    ''' Shared by the panel and headline drag handlers: whether a mouse button is held on either
    ''' control, and the press point in that control's coordinates.
    ''' </summary>
    Private MaustasteGedrückt As Boolean
    Private LastLocation As Point
    Private Sub PanelOben_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PanelGanzOben.MouseDown
        MaustasteGedrückt = True
        LastLocation = e.Location
    End Sub

    Private Sub PanelOben_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PanelGanzOben.MouseUp
        MaustasteGedrückt = False
    End Sub

    Private Sub PanelOben_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PanelGanzOben.MouseMove
        If MaustasteGedrückt Then
            ' Moves the form by the distance the pointer travelled from the press point, e.g.
            ' pressed at (10,5) and now at (15,7) moves it by (5,2).
            Me.Location = New Point(Me.Location.X - LastLocation.X + e.X, Me.Location.Y - LastLocation.Y + e.Y)
            Me.Update()
        End If
    End Sub

    Private Sub LblHeadline_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lblHeadline.MouseDown
        MaustasteGedrückt = True
        LastLocation = e.Location
    End Sub

    Private Sub LblHeadline_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lblHeadline.MouseUp
        MaustasteGedrückt = False
    End Sub

    ''' <summary>
    ''' Same dragging logic as for PanelGanzOben, using the same two fields.
    ''' </summary>
    Private Sub LblHeadline_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lblHeadline.MouseMove
        If MaustasteGedrückt Then
            Me.Location = New Point(Me.Location.X - LastLocation.X + e.X, Me.Location.Y - LastLocation.Y + e.Y)
            Me.Update()
        End If
    End Sub

    ''' <summary>
    ''' Saves the current layouts of both grids through LightGrid_SaveColumnLayoutOrder.
    ''' </summary>
    Private Sub CmdDebug_Click(sender As Object, e As EventArgs) Handles CmdDebug.Click
        Call LightGrid_SaveColumnLayoutOrder(DGVSHOP)
        Call LightGrid_SaveColumnLayoutOrder(DGVBP)
    End Sub

    ''' <summary>
    ''' Clears the whole CUSTOMER_DUBLETTE table, not only the entries shown; No is preselected, and
    ''' any answer other than No proceeds to the delete, the button refresh and closing.
    ''' </summary>
    Private Sub PBoxCS_DoubleClick(sender As Object, e As EventArgs) Handles PBoxCS.DoubleClick
        Dim Meldung As String

        Meldung = "Sollen wirklich alle erkannten Dubletten (hier in der linken Auflistung) gelöscht werden?" & vbNewLine
        Meldung &= "Das ist nur für Testzwecke sinnvoll, um nochmals alle fraglichen Bestellungen, zu denen keine Dublette automatisch zugewiesen wurde, neu erkennen zu lassen."

        If MessageBox.Show(Meldung, "Wirklich alle löschen?", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) <> DialogResult.No Then
            FBDeleteTableContent("CUSTOMER_DUBLETTE", Nothing)

            Try
                DirectCast(AnzeigeFormular, FrmAbgleich).DublettenButton_Anzeige()
            Catch ex As Exception

            End Try

            Try
                Me.Close()
            Catch ex As Exception

            End Try
        End If

    End Sub

    ''' <summary>
    ''' Clears the whole CUSTOMER_DUBLETTE table after confirmation with No preselected, then closes
    ''' through CmdExit so the button on FrmAbgleich is refreshed as well.
    ''' </summary>
    Private Sub CmdAlleLöschen_Click(sender As Object, e As EventArgs) Handles CmdAlleLöschen.Click
        Meldung = "Insbesondere in der Testphase kann es notwendig sein, alle Merker, welche Adresse noch einer möglichen Dublette zuzuweisen ist zu löschen." & vbNewLine
        Meldung = Meldung & "Sollen alle Informationen zu Adressdubletten gelöscht werden?"

        If MessageBox.Show(Meldung, "Löschen?", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = DialogResult.No Then
            Exit Sub
        End If

        FBDeleteTableContent("CUSTOMER_DUBLETTE", Nothing)

        MessageBox.Show("Alle Werte wurden gelöscht - dieses Formular wird nun geschlossen.")

        CmdExit.PerformClick()

    End Sub
End Class
