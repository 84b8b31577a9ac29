' Event handlers for a form that edits field assignments listed in the DGVFelder grid. Clicking or
' selecting a row first saves the previously shown row to the FELDZUWEISUNGEN table and to the
' cached FBDataset row. It then copies the new row's cells into the labels, checkboxes and text
' boxes. The ZelleGeklickt flag keeps RowSelected from repeating work that CellClick has already
' done. The save must run before the controls are overwritten, because it reads LblID and the
' controls, which still hold the old row. Pressing Ctrl+C and then Ctrl+S presses the magic button
' for every row whose default is "<MAGICBUTTON>".
Option Explicit On
Imports PureComponents
Imports PureComponents.EntrySet.Lists.ListsBase

Partial Public Class FrmEinstSync
    Inherits System.Windows.Forms.Form

#Region "FrmKeyDown"

    ''' <summary>
    ''' Escape closes the default editor only while TxtVorgabe is visible. Ctrl+S does nothing until
    ''' Ctrl+C has set Strg_C_gedrückt, and then it asks for confirmation, with "No" as the default
    ''' button.
    ''' </summary>
    Private Sub FrmEinstSync_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        ' Used here as a "Vorgabe column found" flag, not as a key state.
        Dim c_gedrückt As Boolean

        If e.KeyCode = Keys.Escape And TxtVorgabe.Visible Then
            Formular_cmdVorgabeClose_Click(Me, Nothing)
        End If
        If e.Control = True And e.KeyCode = Keys.C Then
            Strg_C_gedrückt = True
        End If
        If e.Control = True And e.KeyCode = Keys.S And Strg_C_gedrückt Then
            Dim Antwort = MessageBox.Show("Sicher, dass alle Magicbuttons geklickt werden sollen - die Einstellungen sind dann zu prüfen !",
                                          "alle MagicButtons setzen?", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2)
            If Antwort <> DialogResult.No Then
                ' Declared outside the loop so that Exit For leaves the found index in it. For
                ' example, with 5 columns and "Vorgabe" at index 3, Spaltenindex stays 3. If no
                ' column matches, the loop ends at 5, an invalid index, which is why the guard
                ' below exits.
                Dim Spaltenindex As Integer
                For Spaltenindex = 0 To DGVFelder.Columns.Count - 1
                    If DGVFelder.Columns(Spaltenindex).Text = "Vorgabe" Then
                        c_gedrückt = True
                        Exit For
                    End If
                Next
                If c_gedrückt = False Then
                    MessageBox.Show("Kann Vorgabespalte nicht finden!")
                    Exit Sub
                End If
                ' Each row is scrolled into view and selected. For matching rows, the normal click
                ' logic saves the previous row and loads this one before CmdMagic is pressed. If
                ' that logic throws, the row is skipped and its button is not pressed.
                For i = 0 To (DGVFelder.Rows.Count - 1)
                    DGVFelder.ScrollToRow(i)
                    DGVFelder.Rows(i).Cells(1).Selected = True
                    If DGVFelder.Rows(i).Cells(Spaltenindex).Text = "<MAGICBUTTON>" Then

                        Try
                            DGVFelder_CellClick(DGVFelder, New PureComponents.EntrySet.Lists.LightGrid.CellClickEventArgs(DGVFelder.Rows(i).Cells(1)))
                        Catch
                            Continue For
                        End Try
                        DGVFelder.Refresh()
                        CmdMagic.PerformClick()
                    End If

                Next
                MessageBox.Show("Alle MagicButton wurden geklickt...")
            End If
        End If

    End Sub

#End Region

#Region "FrmLoad"
    Private Sub CmdAssistent_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdAssistent.Click


    End Sub

#End Region

#Region "Buttons etc"
    Private Sub Chkinaktiv_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Chkinaktiv.CheckedChanged

    End Sub

    Private Sub ChkFeldNoUpdate_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ChkFeldNoUpdate.CheckedChanged


    End Sub

#End Region

    Private Sub DGVFelder_CellClick(ByVal source As Object, ByVal e As PureComponents.EntrySet.Lists.LightGrid.CellClickEventArgs) Handles DGVFelder.CellClick

        ' Negative row indexes are ignored, so nothing is saved or loaded for them.
        If e.Cell.Row.Index >= 0 Then
            ' Tells the following RowSelected handler that the click logic already ran for this
            ' selection.
            ZelleGeklickt = True
            ' Clearing the cached name makes FelderEinlesen define the fields again, even when the
            ' same field is clicked twice.
            Formular_FX_LetztesZielFeld = ""
            ' Set here because FelderEinlesen reads LblFeldname. DGVTabellenfelderClick sets it
            ' again afterwards.
            LblFeldname.Text = mdlAllgemein.StringNOTDBNull(DGVFelder.Rows(e.Cell.Row.Index).Cells(HashSpaltenindex("FELDNAME")).Text, "")
            FelderEinlesen()
            CMDRelationCheck()
            DGVTabellenfelderClick(e)
        End If

    End Sub

    ''' <summary>
    ''' ChkGesperrt reflects the row loaded by the last click, so a locked field cannot open the
    ''' editor.
    ''' </summary>
    Private Sub DGVFelder_CellDoubleClick(ByVal source As Object, ByVal e As PureComponents.EntrySet.Lists.LightGrid.CellDoubleClickEventArgs) Handles DGVFelder.CellDoubleClick
        If ChkGesperrt.Checked Then
            MessageBox.Show("Gesperrt!")
            Exit Sub
        End If
        CmdLL_FX.PerformClick()

    End Sub

    ''' <summary>
    ''' Runs the click logic for selections that did not come through CellClick, and discards its
    ''' exceptions. The flag is reset every time so the next selection is judged on its own.
    ''' </summary>
    Private Sub DGVFelder_RowSelected(sender As Object, e As PureComponents.EntrySet.Lists.LightGrid.RowSelectedEventArgs) Handles DGVFelder.RowSelected
        If ZelleGeklickt = False Then
            Try
                DGVFelder_CellClick(DGVFelder, New PureComponents.EntrySet.Lists.LightGrid.CellClickEventArgs(e.Cell))
            Catch
            End Try
        End If
        ZelleGeklickt = False
    End Sub

#Region "FrmLoad"
    Private Sub FrmEinstSync_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load


    End Sub
#End Region

#Region "Vorgabe"
    ''' <summary>
    ''' Hooks the module-level handlers to the editor's two buttons before Formular_VorgabeClick
    ''' opens it.
    ''' </summary>
    Private Sub CmdVorgabe_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdVorgabe.Click
        AddHandler CmdVorgabeUebernehmen.Click, AddressOf mdlFeldzuweisungen.Formular_CMDVorgabeUebernehmen_click
        AddHandler CmdVorgabeClose.Click, AddressOf mdlFeldzuweisungen.Formular_cmdVorgabeClose_Click
        Formular_VorgabeClick(Me)

    End Sub

#End Region

    ''' <summary>
    ''' Saves the current row unless LupenFeldercheck is set, then fills the controls from the
    ''' clicked row. The focus and check handlers are detached while the checkboxes are set in code
    ''' and reattached at the end.
    ''' </summary>
    Public Sub DGVTabellenfelderClick(ByVal Zelle As PureComponents.EntrySet.Lists.LightGrid.CellClickEventArgs)
        Dim vorgabsplitt(2) As String
        Dim Labelsuffix As String

        If LupenFeldercheck = False Then
            If LblID.Text <> "" And LblID.Text <> "ID" Then
                FeldzuweisungSpeichern()
            End If
        End If
        RemoveHandler ChkFeldNoUpdate.LostFocus, AddressOf ChkFeldNoUpdate_LostFocus
        RemoveHandler ChkHTML.CheckedChanged, AddressOf ChkHTML_CheckedChanged
        RemoveHandler ChkHTML.LostFocus, AddressOf ChkHTML_LostFocus
        RemoveHandler Chkinaktiv.LostFocus, AddressOf Chkinaktiv_LostFocus

        ' Cells are found by column name through HashSpaltenindex. The NotDBNull helpers default
        ' to "", False or 0.
        Feldzuweisung_Ist_Pflichtfeld = BooleanNotDBnull(DGVFelder.Rows(Zelle.Cell.Row.Index).Cells(HashSpaltenindex("PFLICHT")).Text, False)

        LblPossibleValues.Text = StringNOTDBNull(DGVFelder.Rows(Zelle.Cell.Row.Index).Cells(HashSpaltenindex("POSSIBLEVALUES")).Text, "")
        LblFeldname.Text = StringNOTDBNull(DGVFelder.Rows(Zelle.Cell.Row.Index).Cells(HashSpaltenindex("FELDNAME")).Text, "")
        LblID.Text = StringNOTDBNull(DGVFelder.Rows(Zelle.Cell.Row.Index).Cells(HashSpaltenindex("ID")).Text, "")
        LblZielTabelle.Text = StringNOTDBNull(DGVFelder.Rows(Zelle.Cell.Row.Index).Cells(HashSpaltenindex("ZIELTABELLE")).Text, "")
        LblFeldbeschreibung.Text = StringNOTDBNull(DGVFelder.Rows(Zelle.Cell.Row.Index).Cells(HashSpaltenindex("FELDBESCHREIBUNG")).Text, "")
        ChkFeldNoUpdate.Checked = BooleanNotDBnull(DGVFelder.Rows(Zelle.Cell.Row.Index).Cells(HashSpaltenindex("FELDNOUPDATE")).Text, False)
        ChkHTML.Checked = BooleanNotDBnull(DGVFelder.Rows(Zelle.Cell.Row.Index).Cells(HashSpaltenindex("HTML")).Text, False)
        ChkHTML_Schriftart.Checked = BooleanNotDBnull(DGVFelder.Rows(Zelle.Cell.Row.Index).Cells(HashSpaltenindex("HTML_SCHRIFTART")).Text, False)
        Chkinaktiv.Checked = BooleanNotDBnull(DGVFelder.Rows(Zelle.Cell.Row.Index).Cells(HashSpaltenindex("INAKTIV")).Text, False)
        LblFeldTyp.Text = StringNOTDBNull(DGVFelder.Rows(Zelle.Cell.Row.Index).Cells(HashSpaltenindex("FELDTYP")).Text, "")
        TxtVorgabe.Text = StringNOTDBNull(DGVFelder.Rows(Zelle.Cell.Row.Index).Cells(HashSpaltenindex("VORGABE")).Text, "")
        ChkGesperrt.Checked = BooleanNotDBnull(DGVFelder.Rows(Zelle.Cell.Row.Index).Cells(HashSpaltenindex("GESPERRT")).Text, False)
        ' Setting this text raises TextChanged, which calls Feldzuweisung_Textchange. The preview
        ' block below runs afterwards and overrides the result only when the assignment is blank.
        TxtFeldzuweisung.Text = StringNOTDBNull(DGVFelder.Rows(Zelle.Cell.Row.Index).Cells(HashSpaltenindex("FELDZUWEISUNG")).Text, "")
        Dim FeldLaenge = IntegerNotDBNull(DGVFelder.Rows(Zelle.Cell.Row.Index).Cells(HashSpaltenindex("FELDLAENGE")).Text, 0)

        ' For example, field NAME of type VARCHAR, length 50, described as "Artikelname" gives
        ' "NAME - VARCHAR(50) : Artikelname". A DATE field with length 0 still gets "(0)". In both
        ' cases the HTML options are hidden and unchecked.
        Labelsuffix = LblFeldname.Text & " - " & LblFeldTyp.Text
        If FeldLaenge > 0 Or LblFeldTyp.Text.ToUpper = "DATE" Then
            Labelsuffix &= "(" & FeldLaenge.ToString & ")"
            ChkHTML.Visible = False
            ChkHTML_Schriftart.Visible = False
            ChkHTML.Checked = False
            ChkHTML_Schriftart.Checked = False
        Else
            ChkHTML.Visible = True
            ChkHTML_Schriftart.Visible = True
        End If
        Labelsuffix &= " : " & LblFeldbeschreibung.Text

        If ChkGesperrt.Checked = True Then Labelsuffix &= " Das Feld ist gesperrt - eine andere Zuweisung zu hinterlegen ist nicht möglich!"

        ' A blank required field turns the preview pink with an error. A blank optional field
        ' clears it to green. Non-blank assignments keep whatever the preview already shows.
        With LblVorschau
            Select Case Feldzuweisung_Ist_Pflichtfeld
                Case True
                    If TxtFeldzuweisung.Text.Trim = "" Then
                        .Text = "FEHLER: Pflichtfeld nicht gefüllt"
                        LblVorschau.BackColor = Color.LightPink
                    End If
                Case False
                    If TxtFeldzuweisung.Text.Trim = "" Then
                        .Text = ""
                        LblVorschau.BackColor = Color.LightGreen
                    End If
            End Select
        End With


        DGVFelder.StatusRowText = Labelsuffix
        DGVFelder.HeaderText = Labelsuffix
        ' The lock check is skipped in the same mode in which the save is skipped.
        If Not LupenFeldercheck Then
            Formular_CheckGesperrt()
        End If

        AddHandler ChkFeldNoUpdate.LostFocus, AddressOf ChkFeldNoUpdate_LostFocus
        AddHandler ChkHTML.CheckedChanged, AddressOf ChkHTML_CheckedChanged
        AddHandler ChkHTML.LostFocus, AddressOf ChkHTML_LostFocus
        AddHandler Chkinaktiv.LostFocus, AddressOf Chkinaktiv_LostFocus
        TxtFeldzuweisung.AllowDrop = True
    End Sub

    ''' <summary>
    ''' Writes the shown assignment and flags to the row whose ID is in LblID, storing the booleans
    ''' as "True" or "False" text. LblID must hold an integer; the empty value and the "ID"
    ''' placeholder are rejected first.
    ''' </summary>
    Public Sub FeldzuweisungSpeichern()
        If LblID.Text.Trim = "" Then Exit Sub
        If LblID.Text.Trim = "ID" Then Exit Sub
        Dim dgv_Rowc As DataRow
        Dim cmd As FirebirdSql.Data.FirebirdClient.FbCommand

        Dim SQL As String = "Update Feldzuweisungen set "
        SQL &= " Feldzuweisung=@Feldzuweisung,FeldNoUpdate=@FeldNoUpdate,HTML=@HTML,HTML_SCHRIFTART=@HTML_SCHRIFTART,INAKTIV=@INAKTIV "
        SQL &= " where id=@id;"

        cmd = New FirebirdSql.Data.FirebirdClient.FbCommand(SQL)
        cmd.Parameters.AddWithValue("@Feldzuweisung", TxtFeldzuweisung.Text)
        cmd.Parameters.AddWithValue("@FeldNoUpdate", ChkFeldNoUpdate.Checked.ToString)
        cmd.Parameters.AddWithValue("@HTML", ChkHTML.Checked.ToString)
        cmd.Parameters.AddWithValue("@HTML_SCHRIFTART", ChkHTML_Schriftart.Checked.ToString)
        cmd.Parameters.AddWithValue("@INAKTIV", Chkinaktiv.Checked.ToString)
        cmd.Parameters.AddWithValue("@ID", CInt(LblID.Text))
        ' When the result is false, the method returns without touching the cached dataset.
        If Not FBExecuteQueryWithParameter(cmd).Result Then
            cmd.Dispose()
            Exit Sub
        End If

        cmd.Dispose()
        ' Rows.Find looks the row up by the table's primary key. If the row is not cached, only
        ' the database is updated.
        dgv_Rowc = FBDataset.Tables("FELDZUWEISUNGEN").Rows.Find(CInt(LblID.Text))

        With dgv_Rowc
            If Not IsNothing(dgv_Rowc) Then
                .BeginEdit()

                dgv_Rowc("FELDZUWEISUNG") = TxtFeldzuweisung.Text
                dgv_Rowc("FeldNoUpdate") = ChkFeldNoUpdate.Checked.ToString
                dgv_Rowc("HTML") = ChkHTML.Checked.ToString
                dgv_Rowc("HTML_SCHRIFTART") = ChkHTML_Schriftart.Checked.ToString
                dgv_Rowc("INAKTIV") = Chkinaktiv.Checked.ToString
                ' Stamps the cached row with the local time of the save.
                dgv_Rowc("CHANGETIME") = Now
                .EndEdit()
            End If

        End With


    End Sub

#Region "CMD_LL_FX"
    ''' <summary>
    ''' Opens the assignment editor through the shared module routine, passing an empty string.
    ''' </summary>
    Private Sub CmdLL_FX_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdLL_FX.Click

        Formular_LL_FX_Click(Me, "")

    End Sub
#End Region

    Private Sub TxtFeldzuweisung_TextChanged(sender As Object, e As EventArgs) Handles TxtFeldzuweisung.TextChanged
        Feldzuweisung_Textchange()
    End Sub

    ''' <summary>
    ''' Every text change restarts the timer, so it fires one second after the last keystroke.
    ''' </summary>
    Private Sub ComboVorschauDemoNr_TextChanged(sender As Object, e As EventArgs) Handles ComboVorschauDemoNr.TextChanged
        Timer_VorschauDemoNr.Stop()
        Timer_VorschauDemoNr.Interval = 1000
        Timer_VorschauDemoNr.Start()

    End Sub

    ''' <summary>
    ''' The HTML, font and demo-number controls all refresh the preview through
    ''' Feldzuweisung_Textchange.
    ''' </summary>
    Private Sub ChkHTML_CheckedChanged(sender As Object, e As EventArgs) Handles ChkHTML.CheckedChanged
        Feldzuweisung_Textchange()

    End Sub

    Private Sub ChkHTML_Schriftart_CheckedChanged(sender As Object, e As EventArgs) Handles ChkHTML_Schriftart.CheckedChanged
        Feldzuweisung_Textchange()

    End Sub

    Private Sub ComboVorschauDemoNr_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ComboVorschauDemoNr.SelectedIndexChanged
        Feldzuweisung_Textchange()
    End Sub

#Region "FelderEinlesen"

    ''' <summary>
    ''' Skips the work when the field name equals the cached one. Otherwise it defines the fields
    ''' under a table prefix chosen by EinstFormName. For example, ADRESSEDOWNLOAD with field NAME
    ''' gives "CUSTOMER.NAME". Manufacturer and address uploads both use the ADRESSEN prefix.
    ''' </summary>
    Private Sub FelderEinlesen()

        If LblFeldname.Text = Formular_FX_LetztesZielFeld Then
            Exit Sub
        End If
        ' The name is cached before the Select, so an unknown form kind shows its message only
        ' once per field name.
        Formular_FX_LetztesZielFeld = LblFeldname.Text
        Select Case EinstFormName
            Case EinstFormluarAufrufName.ARTIKELUPLOAD
                LL_Define_Fields("ARTIKEL." & LblFeldname.Text, True)
            Case EinstFormluarAufrufName.ARTIKELKATEGORIENUPLOAD
                LL_Define_Fields("ARTIKELKATEGORIEN." & LblFeldname.Text, True)
            Case EinstFormluarAufrufName.HERSTELLERUPLOAD
                LL_Define_Fields("ADRESSEN." & LblFeldname.Text, True)
            Case EinstFormluarAufrufName.ADRESSEUPLOAD
                LL_Define_Fields("ADRESSEN." & LblFeldname.Text, True)
            Case EinstFormluarAufrufName.ADRESSEDOWNLOAD
                LL_Define_Fields("CUSTOMER." & LblFeldname.Text, True)
            Case EinstFormluarAufrufName.VORGANGDOWNLOAD
                LL_Define_Fields("VORGANG." & LblFeldname.Text, True)
            Case EinstFormluarAufrufName.VORGANGPOSITIONDOWNLOAD
                LL_Define_Fields("VORGANGPOSITION." & LblFeldname.Text, True)
            Case Else
                MessageBox.Show("Kein 'EinstFormName' hinterlegt!")
        End Select

    End Sub

#End Region

    ''' <summary>
    ''' Groups a field's name, description, default value and default label as strings.
    ''' </summary>
    Private Structure Feldzuweisung_Struct
        Dim Feldname As String
        Dim Feldbeschreibung As String
        Dim Vorgabe As String
        Dim Vorgabebez As String

    End Structure

End Class
