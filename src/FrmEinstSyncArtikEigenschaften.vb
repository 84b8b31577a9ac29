' Form for editing two List & Label formulas, the article property assignment and the property
' set, which are stored in the Feldzuweisungen table and previewed live against a demo article.
' Load fills the combo with up to ten articles, reads both formulas, and shows an RTF help text
' and the language order. Shown restores saved parameters and runs both previews. Typing in the
' combo restarts a one-second timer, and its tick looks up the article, loads article and
' goods-group variables into LL, and re-evaluates both formulas. Every formula edit writes the
' text back with its used identifiers before evaluating it, turning the preview green on success
' and pink on failure.
Imports combit.ListLabel19

Public Class FrmEinstSyncArtikEigenschaften
    ''' <summary>
    ''' The combo text is saved in upper case and may still hold the "ARTNR - Suchbeg" form picked
    ''' from the list. The lookup strips that suffix again. Under Wunschkorb6 only the demo article
    ''' number is saved.
    ''' </summary>
    Private Sub FrmEinstSyncArtikEigenschaften_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        FBSetProgrammParameter("BPVORSCHAUDEMOARTIKNR", FBProgramParameterType.STRING, ComboBPVorschauDemoArtikNr.Text.ToUpper(), "APPPARAMETER", Nothing)
#If Wunschkorb6 Then

#Else        
        FBSetProgrammParameter("NoSyncFilter", FBProgramParameterType.BOOLEAN, chkNoSyncFilter.Checked, "APPPARAMETER", Nothing)
#End If
    End Sub

    Private Sub FrmEinstSyncArtikEigenschaften_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Protokoll.WriteEntry("Modul: Einstellungen->Artikel Eigenschaften wurde aufgerufen", 999)

        ComboBPVorschauDemoArtikNr.Items.Clear()

        ' The range is cancelled and the Nr index selected before First, so the list starts at the
        ' lowest article number of the whole table and not of a filtered subset.
        If BPArtikel.IsRanged Then BPArtikel.CancelRange()
        BPArtikel.Indices("Nr").Select()
        BPArtikel.First()
        Dim i As Integer
        Dim MySelection As String
        ' i starts at 0, so at most ten entries are added. Eof ends the loop earlier when there
        ' are fewer articles, and the combo stays empty when there are none.
        Do While Not BPArtikel.Eof And i < 10

            ' Entries look like "4711 - SCHRAUBE". ComboBPVorschauDemoNr_Textchange cuts at the
            ' first " - " to get back "4711", so the separator must stay exactly like this.
            MySelection = StringNOTDBNull(BPARTIKEL_ARTNR.Text, "") & " - " & StringNOTDBNull(BPArtikel.Fields("Suchbeg").Text, "")
            ComboBPVorschauDemoArtikNr.Items.Add(MySelection)
            i += 1
            BPArtikel.Next()
        Loop

        ' Meldung is a shared field that also carries error and message texts elsewhere, so it is
        ' simply overwritten here.
        Meldung = "{\rtf1\ansi "
        Meldung &= "\ul Eigenschaften (Artikelfilter) übernehmen\ul0 \par "
        Meldung &= "Die Formatierung des Selektionsfeldes muss wie folgt aussehen: \par " & vbCrLf
        Meldung &= "\b ATTRIBUT:EIGENSCHAFT\b0 \par "
        Meldung &= "also zunächst das eigentliche Attribut, dann ein Doppelpunkt und dann die Eigenschaft.\par " & vbCrLf
        Meldung &= "beispielsweise so:\par "
        Meldung &= "\b Bildschirmdiagonale:42 Zoll\b0 \par "
        Meldung &= "\b Auflösung:1920x1080 (FullHD)\b0 \par "
        Meldung &= "usw.\par "
        Meldung &= "Wenn Sie die Attributfelder in mehrere Selektionsfelder hinterlegt haben, dann beachten Sie die Formatierung mit dem Doppelpunkt.\par "
        Meldung &= "Wenn Sie Attributfelder mehrsprachig übertragen möchten, dann sieht es so aus:\par "
        Meldung &= "\b Größe:55cm:Size:22Inch\b0 \par "
        Meldung &= "immer erst deutsch Attribut : Eigenschaft : Attribut in englisch : Eigenschaft in englisch usw.\par "
        Meldung &= "Bitte achten Sie darauf, dass das Trennzeichen (der Doppelpunkt) \b NICHT \b0 im Attribut und \b NICHT \b0 in der Eigenschaft enthalten sein darf!\par "
        Meldung &= "Das Attribut muss eindeutig sein. Der Shop zeigt sonst immer nur das jeweils erste Attribut an."
        Meldung &= "}"

        rtfArtikEigenschaftUebernehmen.Rtf = Meldung

        Dim FBSQLText As String
        FBSQLText = "Select Feldzuweisung from Feldzuweisungen where Feldname='artikeigenschaftuebernehmen';"
        ' Strings.Left keeps at most the first 61000 characters and returns shorter texts
        ' unchanged. The property-set formula below is not truncated.
        txtArtikEigenschaftUebernehmen.Text = Strings.Left(FBGetOneStringValue(FBSQLText, "FEHLERFEHLERFEHLER", Nothing), 61000)

        FBSQLText = "Select Feldzuweisung from Feldzuweisungen where Feldname='SC6_EIGENSCHAFTENSET';"
        txtSC6_EIGENSCHAFTENSET.Text = FBGetOneStringValue(FBSQLText, "FEHLERFEHLERFEHLER", Nothing)

        Dim MySelect As String
        Dim MyDataRow As DataRow

        ' The loop appends "name -> " per language row, and the trailing four-character " -> " is
        ' cut afterwards. With rows A and B the label ends "A -> B". With no rows it ends at the
        ' colon, so nothing is cut.
        MySelect = "Die Reihenfolge der Sprachen muss so hinterlegt werden:"
        Dim MySQLText As String = "Select name from language;"
        MySQLFillDataset("language", 11, "", MySQLText, "")
        ' The rows are read from the shared MySQLDataset table that the preceding MySQLFillDataset
        ' call fills under the same name "language".
        For Each MyDataRow In MySQLDataset.Tables("language").Rows
            MySelect &= StringNOTDBNull(MyDataRow("name"), "") & " -> "
        Next
        If MySelect.EndsWith(" -> ") Then MySelect = Strings.Left(MySelect, MySelect.Length - 4)
        lblSprachreihenfolge.Text = MySelect

    End Sub

    Private Sub FrmEinstSyncArtikEigenschaften_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        ' The article table is repositioned here as well, because RecordCount is only checked to
        ' warn that previews make no sense without any article.
        If BPArtikel.IsRanged Then BPArtikel.CancelRange()
        BPArtikel.Indices("Nr").Select()
        BPArtikel.First()

        If BPArtikel.RecordCount = 0 Then
            Try
                ' Any exception while showing the hint is swallowed so the form still opens.
                If BPArtikel.RecordCount = 0 Then MessageBox.Show("Bitte legen Sie im büro+ einen Artikel an - nur so können Sie die Funktionsweise richtig erkennen.")
            Catch ex As Exception

            End Try
        End If


#If Wunschkorb6 Then

#Else           
        ' Changing Checked raises CheckStateChanged, which enables or disables the formula
        ' controls. When the box ends up unchecked, it also runs the article lookup at once.
        chkNoSyncFilter.Checked = FBGetProgrammParameter("NoSyncFilter", FBProgramParameterType.BOOLEAN, "APPPARAMETER", Nothing)
#End If
        Dim MyDummyArtNr As String = StringNOTDBNull(FBGetProgrammParameter("BPVORSCHAUDEMOARTIKNR", FBProgramParameterType.STRING, "APPPARAMETER", Nothing), "").Trim
        ' Only a non-empty saved value replaces the combo text. Setting it raises TextChanged and
        ' starts the one-second timer, so the article-based preview follows later. The two calls
        ' below show an immediate preview with whatever LL variables are currently set.
        If MyDummyArtNr <> "" Then ComboBPVorschauDemoArtikNr.Text = MyDummyArtNr
        SetVorschauEigenschaft()

        SetVorschauEigenschaftSet()
    End Sub

    Private Sub ComboBPVorschauDemoArtikNr_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboBPVorschauDemoArtikNr.TextChanged
        ' Debounce: each keystroke stops and restarts the timer, so the lookup runs only after
        ' typing has paused for 1000 ms.
        Timer_VorschauDemoNr.Stop()
        Timer_VorschauDemoNr.Interval = 1000
        Timer_VorschauDemoNr.Start()
    End Sub

    Private Sub CmdLL_FX_ArtikEigenschaftUebernehmen_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdLL_FX_ArtikEigenschaftUebernehmen.Click
        Dim flags As LlFieldType = CType(268435456, LlFieldType)

        Dim replace As String = txtArtikEigenschaftUebernehmen.Text
        Dim title As String = "Feld für Artikeleigenschaften"
        Dim allowreplace As Boolean

        ' The LL field list is cleared before the editor opens. Exceptions from the dialog are
        ' swallowed, leaving the formula text unchanged.
        LL.Fields.Clear()
        allowreplace = False

        Try
            LL.Core.LlDlgEditLine(Me.Handle, replace, flags, title, allowreplace)
            ' The dialog hands the edited text back through replace. Assigning it raises
            ' TextChanged, which already calls SetVorschauEigenschaft, so the explicit call
            ' evaluates it a second time.
            txtArtikEigenschaftUebernehmen.Text = replace
            SetVorschauEigenschaft()
        Catch ex As Exception

        End Try
    End Sub

    Private Sub TxtArtikEigenschaftenUebernehmen_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtArtikEigenschaftUebernehmen.KeyDown
        ' Ctrl+A selects everything in either supported control type. F2 opens FrmFeldlupe
        ' prefilled with the text and copies the text back only on OK.
        If e.Control And e.KeyCode = Keys.A Then
            If TypeOf sender Is PureComponents.EntrySet.Controls.EditBox Then
                CType(sender, PureComponents.EntrySet.Controls.EditBox).SelectAll()
            Else
                CType(sender, TextBox).SelectAll()
            End If
        End If

        'F2 prüfen
        If e.KeyCode = Keys.F2 Then
            If sender.GetType().ToString = "PureComponents.EntrySet.Controls.EditBox" Then
                FrmFeldlupe.txtFeld.Text = CType(sender, PureComponents.EntrySet.Controls.EditBox).Text
            Else
                FrmFeldlupe.txtFeld.Text = CType(sender, TextBox).Text
            End If

            If FrmFeldlupe.ShowDialog() = DialogResult.OK Then
                If sender.GetType().ToString = "PureComponents.EntrySet.Controls.EditBox" Then
                    CType(sender, PureComponents.EntrySet.Controls.EditBox).Text = FrmFeldlupe.txtFeld.Text
                Else
                    CType(sender, TextBox).Text = FrmFeldlupe.txtFeld.Text
                End If
            End If
            ' The default instance of FrmFeldlupe is disposed after each use, so the next F2 works
            ' on a freshly created form.
            FrmFeldlupe.Dispose()
        End If
    End Sub

    ''' <summary>
    ''' Runs on every keystroke, so every change issues an UPDATE and a re-evaluation.
    ''' </summary>
    Private Sub TxtArtikAttributeUebernehmen_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtArtikEigenschaftUebernehmen.TextChanged
        SetVorschauEigenschaft()
    End Sub

    ''' <summary>
    ''' Two independent steps. A database failure is only logged, and the preview is still
    ''' attempted. An evaluation failure turns the box pink but keeps the previous preview text.
    ''' </summary>
    Sub SetVorschauEigenschaft()
        Dim MyText As String
        Dim MyEigenschaft As String

        MyEigenschaft = txtArtikEigenschaftUebernehmen.Text
        Try

            Dim MyIdentifierslist As String
            MyIdentifierslist = LL_Get_UsedIdentifierslist(MyEigenschaft)
            Dim MyFBSQLText As String
            ' Single quotes are doubled for the SQL literal, so O'Neil becomes 'O''Neil'. Only an
            ' existing row named artikeigenschaftuebernehmen is updated, and without that row
            ' nothing is stored.
            MyFBSQLText = "update Feldzuweisungen set Feldzuweisung='" & Replacestr(MyEigenschaft, "'", "''") & "', UsedIdentifiers='" & Replacestr(MyIdentifierslist, "'", "''") & "' where Feldzuweisungen.feldname='artikeigenschaftuebernehmen';"
            FBExecuteSQLNonQuery(MyFBSQLText, Nothing, "")
        Catch ex As Exception
            Meldung = ex.Message
            Protokoll.WriteErrorEntry("SetVorschauEigenschaft:" & Meldung)
        End Try

        Try
            ' Every "¶" in the evaluated result becomes a CRLF line break.
            MyText = Replacestr(LL.EvaluateExpression(MyEigenschaft, False), "¶", vbCrLf)

            ' Normalises line breaks by collapsing CRLF to CR first and then expanding every CR to
            ' CRLF. For example, a CRLF b CR c becomes a CRLF b CRLF c, while a lone LF stays
            ' unchanged.
            MyText = Replacestr(Replacestr(MyText, vbCrLf, vbCr), vbCr, vbCrLf)

            txtVorschauEigenschaft.Text = MyText
            txtVorschauEigenschaft.BackColor = System.Drawing.Color.LightGreen

        Catch ex As Exception
            txtVorschauEigenschaft.BackColor = System.Drawing.Color.Pink
            Exit Sub
        End Try
    End Sub

    ''' <summary>
    ''' Same save-then-preview sequence as SetVorschauEigenschaft, but for the row
    ''' SC6_EIGENSCHAFTENSET, with the result shown in the label.
    ''' </summary>
    Sub SetVorschauEigenschaftSet()
        Dim MyText As String
        Dim MyEigenschaft As String

        MyEigenschaft = txtSC6_EIGENSCHAFTENSET.Text
        Try

            Dim MyIdentifierslist As String
            MyIdentifierslist = LL_Get_UsedIdentifierslist(MyEigenschaft)
            Dim MyFBSQLText As String
            MyFBSQLText = "update Feldzuweisungen set Feldzuweisung='" & Replacestr(MyEigenschaft, "'", "''") & "', UsedIdentifiers='" & Replacestr(MyIdentifierslist, "'", "''") & "' where Feldzuweisungen.feldname='SC6_EIGENSCHAFTENSET';"
            FBExecuteSQLNonQuery(MyFBSQLText, Nothing, "")
        Catch ex As Exception
            Meldung = ex.Message
            Protokoll.WriteErrorEntry("SetVorschauEigenschaftSet:" & Meldung)
        End Try

        Try
            MyText = Replacestr(LL.EvaluateExpression(MyEigenschaft, False), "¶", vbCrLf)

            MyText = Replacestr(Replacestr(MyText, vbCrLf, vbCr), vbCr, vbCrLf)

            lblSC6_EIGENSCHAFTENSET_vorschau.Text = MyText
            lblSC6_EIGENSCHAFTENSET_vorschau.BackColor = System.Drawing.Color.LightGreen

        Catch ex As Exception
            lblSC6_EIGENSCHAFTENSET_vorschau.BackColor = System.Drawing.Color.Pink
            Exit Sub
        End Try

    End Sub

    Private Sub Timer_VorschauDemoNr_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles Timer_VorschauDemoNr.Tick
        ' The timer is stopped first so it fires only once per pause in typing.
        Timer_VorschauDemoNr.Stop()
        ComboBPVorschauDemoNr_Textchange()
    End Sub

    ''' <summary>
    ''' Under Wunschkorb6 the body is empty. With NoSyncFilter checked, only the cursor is toggled.
    ''' </summary>
    Sub ComboBPVorschauDemoNr_Textchange()
        Dim MyArtNR As String
#If Wunschkorb6 Then

#Else         
        System.Windows.Forms.Cursor.Current = Cursors.WaitCursor
        If chkNoSyncFilter.Checked = False Then
            MyArtNR = ComboBPVorschauDemoArtikNr.Text
            ' InStr is 1-based, so for "4711 - SCHRAUBE" it returns 5 and Left(…, 4) gives "4711".
            ' Text without " - " is taken as the article number as typed.
            If InStr(MyArtNR, " - ") > 0 Then MyArtNR = Strings.Left(MyArtNR, InStr(MyArtNR, " - ") - 1).Trim

            MyArtNR = Trim(MyArtNR).ToUpper
            If BPArtikel.IsRanged Then BPArtikel.CancelRange()
            BPArtikel.First()
            BPArtikel.Indices("Nr").Select()
            ' The search value is assigned to the ArtNr field between SetKey and GotoKey, and a
            ' False result from GotoKey is treated as not found.
            BPArtikel.SetKey()
            BPARTIKEL_ARTNR.AsString = MyArtNR
            If Not BPArtikel.GotoKey Then
                txtVorschauEigenschaft.Text = "<DER DEMO ARTIKEL KANN NICHT GEFUNDEN WERDEN - BITTE GÜLTIGE ARTNR EINTRAGEN>"
                Protokoll.WriteErrorEntry("DemoArtikel: *" & MyArtNR & "* kann nicht gefunden werden.")
                ComboBPVorschauDemoArtikNr.Style.BackColor = Color.LightPink
                txtVorschauEigenschaft.BackColor = Color.LightPink

                ' Without a found article the formula editor button is disabled and the previews
                ' are not recomputed.
                cmdLL_FX_ArtikEigenschaftUebernehmen.Enabled = False
            Else
                ComboBPVorschauDemoArtikNr.Style.BackColor = Color.LightGreen
                cmdLL_FX_ArtikEigenschaftUebernehmen.Enabled = True

                txtVorschauEigenschaft.BackColor = System.Drawing.Color.LightGreen

                txtVorschauEigenschaft.Text = ""
                ' Article variables are loaded into LL first. The goods-group variables follow,
                ' and only then are the formulas evaluated.
                LL_GetVariables_From_BP("ARTIKEL", "ARTIKEL", True, Nothing, False, True)

                'WICHTIG - Im Shop wird immer die Warengruppen BB Matrix abgefragt, desalb müssen die Daten hier gesetzt werden, damit sie von der Formel und LL auch ermittelt werden können
                Dim MyWGRNr As String
                Try
                    MyWGRNr = StringNOTDBNull(BPArtikel.Fields("WgrNr").Text, "")
                Catch ex As Exception
                    ' If WgrNr cannot be read, "0" is used as the search key.
                    MyWGRNr = "0"
                End Try

                ' Stays True unless the goods group is found. It is then passed to
                ' LL_GetVariables_From_BP, in line with the logged message that dummy data is
                ' used.
                Dim MyWGRDummy As Boolean = True
                BPWarengruppen.First()
                BPWarengruppen.Indices("Nr").Select()
                BPWarengruppen.SetKey()
                BPWarengruppen.Fields("WgrNr").AsString = MyWGRNr
                If BPWarengruppen.GotoKey Then
                    MyWGRDummy = False
                Else
                    Meldung = "Keine gültige Warengruppennummer bei diesem Artikel hinterlegt (" & MyArtNR & ") - Dummy-Daten werden verwendet."
                    Protokoll.WriteErrorEntry(Meldung)
                End If
                LL_GetVariables_From_BP("WARENGRUPPEN", "WARENGRUPPEN", False, Nothing, MyWGRDummy, True)
                ' Both previews run only after article and goods-group variables are in place.
                SetVorschauEigenschaft()

                SetVorschauEigenschaftSet()
            End If
        End If
        System.Windows.Forms.Cursor.Current = Cursors.Default
#End If
    End Sub

    Private Sub CmdLL_FX_SC6_EIGENSCHAFTENSET_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdLL_FX_SC6_EIGENSCHAFTENSET.Click
        ' Same editor flow as the article button, but for the property-set formula and its
        ' preview.
        Dim flags As LlFieldType = CType(268435456, LlFieldType)

        Dim replace As String = txtSC6_EIGENSCHAFTENSET.Text
        Dim title As String = "Feld für Eigenschaftenset"
        Dim allowreplace As Boolean

        LL.Fields.Clear()
        allowreplace = False

        Try
            LL.Core.LlDlgEditLine(Me.Handle, replace, flags, title, allowreplace)
            txtSC6_EIGENSCHAFTENSET.Text = replace
            SetVorschauEigenschaftSet()
        Catch ex As Exception

        End Try

    End Sub

    Private Sub TxtSC6_EIGENSCHAFTENSET_KeyDown(sender As Object, e As KeyEventArgs) Handles txtSC6_EIGENSCHAFTENSET.KeyDown
        ' Same Ctrl+A and F2 handling as the article formula box.
        If e.Control And e.KeyCode = Keys.A Then
            If TypeOf sender Is PureComponents.EntrySet.Controls.EditBox Then
                CType(sender, PureComponents.EntrySet.Controls.EditBox).SelectAll()
            Else
                CType(sender, TextBox).SelectAll()
            End If
        End If

        'F2 prüfen
        If e.KeyCode = Keys.F2 Then
            If sender.GetType().ToString = "PureComponents.EntrySet.Controls.EditBox" Then
                FrmFeldlupe.txtFeld.Text = CType(sender, PureComponents.EntrySet.Controls.EditBox).Text
            Else
                FrmFeldlupe.txtFeld.Text = CType(sender, TextBox).Text
            End If

            If FrmFeldlupe.ShowDialog() = DialogResult.OK Then
                If sender.GetType().ToString = "PureComponents.EntrySet.Controls.EditBox" Then
                    CType(sender, PureComponents.EntrySet.Controls.EditBox).Text = FrmFeldlupe.txtFeld.Text
                Else
                    CType(sender, TextBox).Text = FrmFeldlupe.txtFeld.Text
                End If
            End If
            FrmFeldlupe.Dispose()
        End If
    End Sub

    ''' <summary>
    ''' Every change saves the property-set formula and re-evaluates its preview.
    ''' </summary>
    Private Sub TxtSC6_EIGENSCHAFTENSET_TextChanged(sender As Object, e As EventArgs) Handles txtSC6_EIGENSCHAFTENSET.TextChanged
        SetVorschauEigenschaftSet()
    End Sub

    Private Sub CmdHelpSelektionsfelder_Click(sender As Object, e As EventArgs) Handles cmdHelpSelektionsfelder.Click
        ' The question shows a template with SELxx placeholders. Each line adds "<Attribut>:value"
        ' plus CRLF only when its field is not empty, and the "+" joins the lines.
        Meldung = "Kommen die Werte aus unterschiedlichen Selektionsfeldern, dann muss die Zuweisung in etwa so aussehen:" & vbCrLf

        Meldung &= "IF(NULLSAFE(ARTIKEL.SELxx)<>'','<Attribut>:' + Artikel.SELxx + CHR$(13) + CHR$(10)) +" & vbCrLf
        Meldung &= "IF(NULLSAFE(ARTIKEL.SELxx)<>'','<Attribut>:' + Artikel.SELxx + CHR$(13) + CHR$(10))" & vbCrLf
        Meldung &= vbCrLf
        Meldung &= "Soll das als Vorgabe übernommen werden?"
        ' The default button is No. Yes replaces the whole article formula rather than appending
        ' to it, and TextChanged then saves and previews the template.
        If MessageBox.Show(Meldung, "Daten aus separaten Selektionsfeldern übernehmen?", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2, 0, False) = DialogResult.Yes Then

            Meldung = "IF(NULLSAFE(ARTIKEL.SELxx)<>'','<Attribut>:' + Artikel.SELxx + CHR$(13) + CHR$(10)) +" & vbCrLf
            Meldung &= "IF(NULLSAFE(ARTIKEL.SELxx)<>'','<Attribut>:' + Artikel.SELxx + CHR$(13) + CHR$(10))" & vbCrLf
            txtArtikEigenschaftUebernehmen.Text = Meldung
        End If

    End Sub

    Private Sub ChkNoSyncFilter_CheckStateChanged(sender As Object, e As EventArgs) Handles chkNoSyncFilter.CheckStateChanged
        ' All formula inputs, buttons and previews follow the inverse of the checkbox.
        ComboBPVorschauDemoArtikNr.Enabled = Not chkNoSyncFilter.Checked
        txtArtikEigenschaftUebernehmen.Enabled = Not chkNoSyncFilter.Checked
        cmdLL_FX_ArtikEigenschaftUebernehmen.Enabled = Not chkNoSyncFilter.Checked
        txtVorschauEigenschaft.Enabled = Not chkNoSyncFilter.Checked

        txtSC6_EIGENSCHAFTENSET.Enabled = Not chkNoSyncFilter.Checked
        lblSC6_EIGENSCHAFTENSET_vorschau.Enabled = Not chkNoSyncFilter.Checked


        cmdHelpSelektionsfelder.Enabled = Not chkNoSyncFilter.Checked
        cmdLL_FX_SC6_EIGENSCHAFTENSET.Enabled = Not chkNoSyncFilter.Checked

        ' The form is repainted before the possibly slow lookup. Unchecking runs the lookup at
        ' once instead of waiting for the combo timer.
        Me.Refresh()
        If chkNoSyncFilter.Checked = False Then
            ComboBPVorschauDemoNr_Textchange()
        End If
    End Sub

End Class
