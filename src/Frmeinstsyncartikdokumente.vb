' Edits and previews four document-sync formulas: when a document is taken over, its file name,
' its meta title and its meta alt text. On Load the sample-article combo is filled from BPArtikel,
' and the four formulas are read from the Feldzuweisungen table. A change of sample article
' restarts a one-second timer. Its tick looks up the article and its BPDokumente rows, loads the
' chosen document as variables and calls SetVorschau, which evaluates each formula into its
' preview label. On close the sample article and the NoSyncFiles switch are stored as program
' parameters; the four formulas are written back only while sync is on.
Imports System.Runtime.CompilerServices
Imports BpNT
Imports combit.ListLabel19
Imports combit.ListLabel19.DataProviders
Imports System.Data.SqlClient
Imports System.Math
Imports FirebirdSql.Data.FirebirdClient
Imports System.Web
Imports Microsoft.Win32
Public Class FrmEinstSyncArtikDokumente

    Private Sub FrmEinstSyncArtikDokumente_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        '///////////////////////////////////
        '// Vorschau Artikelnummer für Vorschaufenster
        FBSetProgrammParameter("BPVORSCHAUDEMOARTIKNR", FBProgramParameterType.STRING, ComboBPVorschauDemoArtikNr.Text, "APPPARAMETER", Nothing)
        ' Saved on every close, independent of the condition below.
        FBSetProgrammParameter("NoSyncFiles", FBProgramParameterType.BOOLEAN, ChkNoSyncFiles.Checked, "APPPARAMETER", Nothing)

        '//////////////////////////////////
        '// SC6_DOK_UEBERNEHMEN
        '// SC6_DOK_NAME
        '// SC6_DOK_METATITEL
        '// SC6_DOK_METAALTTEXT

        'DOKUMENTE-Verarbeitung - Wird nur ausgeführt, wenn die Dokument-Synchronisation nicht abgeschaltet ist.
        'LL-Felderzuweisungen in DB ablegen
        If Not ChkNoSyncFiles.Checked Then
            'UI2DB
            Dim SQLCmd As String
            Dim Errmesg As String
            Dim ReadWrite As String
            Dim UsedIdentifiers As String

            ' Doubling each single quote lets the formula sit inside the SQL string literal, e.g.
            ' O'Neil becomes O''Neil.
            ReadWrite = ReplaceStr(TxtSC6_DOK_UEBERNEHMEN.Text, "'", "''")
            ' Each of the four updates has its own Try. A failure on one is logged with its
            ' numbered tag (_1 to _4), and the remaining updates still run.
            Try
                '//////////////
                'DOKUMENTE-Verarbeitung - 2 Spalten auswerten: Feldzuweisung, UsedIdentifiers (META-Info)

                UsedIdentifiers = LL19.LL_Get_UsedIdentifierslist(TxtSC6_DOK_UEBERNEHMEN.Text)
                ' UsedIdentifiers is taken from the raw text, not the escaped copy, and is escaped
                ' on its own. The WHERE clause matches the row by field name, so if no such row
                ' exists, the UPDATE changes nothing.
                SQLCmd = "Update Feldzuweisungen " &
                        "set Feldzuweisung='" & ReadWrite & "', " &
                        "UsedIdentifiers='" & ReplaceStr(UsedIdentifiers, "'", "''") & "' " &
                        "where Feldzuweisungen.feldname='SC6_DOK_UEBERNEHMEN';"
                Errmesg = ""
                FBExecuteSQLNonQuery(SQLCmd, Nothing, Errmesg)

            Catch ex As Exception
                ' The exception text goes through Meldung into the error log, prefixed with a tag
                ' that names the failing field.
                Meldung = ex.Message
                Protokoll.WriteErrorEntry("ArtikDokumentFormClosing_1:" & Meldung)
            End Try

            Try
                'DOKUMENTE-Verarbeitung - 2 Spalten auswerten: Feldzuweisung, UsedIdentifiers (META-Info)
                ReadWrite = ReplaceStr(TxtSC6_DOK_NAME.Text, "'", "''")
                UsedIdentifiers = LL19.LL_Get_UsedIdentifierslist(TxtSC6_DOK_NAME.Text)
                SQLCmd = "Update Feldzuweisungen " &
                            "set Feldzuweisung='" & ReadWrite & "', " &
                            "UsedIdentifiers='" & ReplaceStr(UsedIdentifiers, "'", "''") & "' " &
                            "where Feldzuweisungen.feldname='SC6_DOK_NAME';"
                Errmesg = ""
                FBExecuteSQLNonQuery(SQLCmd, Nothing, Errmesg)

            Catch ex As Exception
                Meldung = ex.Message
                Protokoll.WriteErrorEntry("ArtikDokumentFormClosing_2:" & Meldung)
            End Try

            Try
                'DOKUMENTE-Verarbeitung - 2 Spalten auswerten: Feldzuweisung, UsedIdentifiers (META-Info)

                ReadWrite = ReplaceStr(TxtSC6_DOK_METATITEL.Text, "'", "''")
                UsedIdentifiers = LL19.LL_Get_UsedIdentifierslist(TxtSC6_DOK_METATITEL.Text)
                SQLCmd = "Update Feldzuweisungen " &
                        "set Feldzuweisung='" & ReadWrite & "', " &
                        "UsedIdentifiers='" & ReplaceStr(UsedIdentifiers, "'", "''") & "' " &
                        "where Feldzuweisungen.feldname='SC6_DOK_METATITEL';"
                Errmesg = ""
                FBExecuteSQLNonQuery(SQLCmd, Nothing, Errmesg)

            Catch ex As Exception
                Meldung = ex.Message
                Protokoll.WriteErrorEntry("ArtikDokumentFormClosing_3:" & Meldung)
            End Try

            Try
                'DOKUMENTE-Verarbeitung - 2 Spalten auswerten: Feldzuweisung, UsedIdentifiers (META-Info)
                ReadWrite = ReplaceStr(TXTSC6_DOK_METAALTTEXT.Text, "'", "''")
                UsedIdentifiers = LL19.LL_Get_UsedIdentifierslist(TXTSC6_DOK_METAALTTEXT.Text)
                SQLCmd = "Update Feldzuweisungen " &
                            "set Feldzuweisung='" & ReadWrite & "', " &
                            "UsedIdentifiers='" & ReplaceStr(UsedIdentifiers, "'", "''") & "' " &
                            "where Feldzuweisungen.feldname='SC6_DOK_METAALTTEXT';"
                Errmesg = ""
                FBExecuteSQLNonQuery(SQLCmd, Nothing, Errmesg)

            Catch ex As Exception
                Meldung = ex.Message
                Protokoll.WriteErrorEntry("ArtikDokumentFormClosing_4:" & Meldung)
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Order matters here: handlers are attached before the formulas are loaded, so each assignment
    ''' to a formula box already fires Txt_TextChanged and a preview.
    ''' </summary>
    Private Sub FrmEinstSyncArtikDokumente_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Records in the protocol that this settings page was opened.
        Protokoll.WriteEntry("Modul: Einstellungen->Artikel Dokumente wurde aufgerufen", EnumProtokollLog.EnumNormalLog)

        '/////////////////////////////////////////////////
        ' Demo Artikel füllen
        ComboBPVorschauDemoArtikNr.Items.Clear()
        ' Cancelling any range and selecting the Nr index makes First start at the lowest article
        ' number of the whole table.
        If BPArtikel.IsRanged Then BPArtikel.CancelRange()
        BPArtikel.Indices("Nr").Select()
        BPArtikel.First()

        ' x starts at 0, so the loop adds at most 10 articles and stops earlier at Eof. Each item
        ' reads "ArtNr - Suchbeg", e.g. "1001 - SCHRAUBE"; later code cuts at " - " to get the
        ' number back.
        Dim x As Integer
        Dim tmp As String
        While Not BPArtikel.Eof And x < 10
            tmp = StringNOTDBNull(BPARTIKEL_ARTNR.Text, "") & " - " & StringNOTDBNull(BPArtikel.Fields.Item("Suchbeg").Text, "")
            ComboBPVorschauDemoArtikNr.Items.Add(tmp)
            x += 1
            BPArtikel.Next()
        End While
        ' The stored value is the combo text saved on close, so it has the same "ArtNr - Suchbeg"
        ' form. Setting Text fires TextChanged, which starts the lookup timer.
        Dim tmpBPVorschauDemoArtikNr As String = StringNOTDBNull(FBGetProgrammParameter("BPVORSCHAUDEMOARTIKNR", FBProgramParameterType.STRING, "APPPARAMETER", Nothing), "").Trim
        If tmpBPVorschauDemoArtikNr <> "" Then
            ComboBPVorschauDemoArtikNr.Text = tmpBPVorschauDemoArtikNr
        End If

        '/////////////////////////////////////////////////
        ' Dokumente
        Meldung = "Dokument übernehmen wenn... " & vbCrLf
        Meldung &= "geben Sie hier an, welches Feld 'True' ist bzw. welche Bedingung 'True' ist," & vbCrLf
        Meldung &= "damit ein Dokument eines Artikels übernommen wird. Geben Sie direkt True ein, um immer alle Dokumente zu übernehmen." & vbCrLf
        Meldung &= "Eine mögliche Zuweisung wäre auch: DOKUMENTE.WShopKz"
        LblArtikDokumentUebernehmen_Hinweis.Text = Meldung

        ' Every control whose name starts with TXT gets the Ctrl+A/F2 key handler and a preview
        ' refresh on each text change. The CMDLL_FX_ buttons and the alt-text button share one
        ' click handler, which tells them apart by name.
        For Each cntrl As Control In AllControls(Me)
            'Textboxen mit KeyDown
            If cntrl.Name.ToUpper.StartsWith("TXT") Then
                AddHandler cntrl.KeyDown, AddressOf TxtKeyDown
                AddHandler cntrl.TextChanged, AddressOf Txt_TextChanged
            End If
            'Funktions-Buttons für Textboxen - CmdLL_... als Prefix
            If cntrl.Name.ToUpper.StartsWith("CMDLL_FX_") Or cntrl.Name.ToUpper = "CMDSC6_DOK_METAALTTEXT" Then
                AddHandler cntrl.Click, AddressOf CmdLL_FX_Klick
            End If
        Next

        '///////////////////////
        ' Feldzuweisungen aus der FIREBIRD-DB lesen
        Dim SQLCmd As String

        ' Dokumente
        SQLCmd = "Select Feldzuweisung from Feldzuweisungen " &
                "where Feldname='SC6_DOK_UEBERNEHMEN';"
        ' Each box receives the Feldzuweisung stored under its field name, with
        ' "FEHLERFEHLERFEHLER" passed to FBGetOneStringValue as the second argument.
        TxtSC6_DOK_UEBERNEHMEN.Text = FBGetOneStringValue(SQLCmd, "FEHLERFEHLERFEHLER", Nothing)

        SQLCmd = "Select Feldzuweisung from Feldzuweisungen " &
        "where Feldname='SC6_DOK_NAME';"
        TxtSC6_DOK_NAME.Text = FBGetOneStringValue(SQLCmd, "FEHLERFEHLERFEHLER", Nothing)

        SQLCmd = "Select Feldzuweisung from Feldzuweisungen " &
        "where Feldname='SC6_DOK_METATITEL';"
        TxtSC6_DOK_METATITEL.Text = FBGetOneStringValue(SQLCmd, "FEHLERFEHLERFEHLER", Nothing)

        SQLCmd = "Select Feldzuweisung from Feldzuweisungen " &
        "where Feldname='SC6_DOK_METAALTTEXT';"
        TXTSC6_DOK_METAALTTEXT.Text = FBGetOneStringValue(SQLCmd, "FEHLERFEHLERFEHLER", Nothing)
    End Sub

    ''' <summary>
    ''' Runs after Load, so the combo items already exist when the saved selection is matched
    ''' against them.
    ''' </summary>
    Private Sub FrmEinstSyncArtikDokumente_Shown(sender As Object, e As EventArgs) Handles MyBase.Shown
        If BPArtikel.IsRanged Then BPArtikel.CancelRange()
        BPArtikel.Indices("Nr").Select()
        BPArtikel.First()

        ' Only warns when the article table is empty. The preview then has no article to evaluate
        ' against.
        If BPArtikel.RecordCount = 0 Then
            Try
                If BPArtikel.RecordCount = 0 Then
                    MessageBox.Show("Bitte legen Sie im büro+ einen Artikel an - nur so können Sie die Funktionsweise richtig erkennen.")
                End If
            Catch ex As Exception

            End Try
        End If

        ' Setting Checked can raise CheckStateChanged. That enables or disables the editors and,
        ' when the box ends up unchecked, starts a lookup.
        ChkNoSyncFiles.Checked = CBool(FBGetProgrammParameter("NoSyncFiles", FBProgramParameterType.BOOLEAN, "APPPARAMETER", Nothing))

        ' VORSCHAU-BEREICH: Test der LL-Formeln direkt anzeigen
        Dim BPVorschauArtikelNr As String = StringNOTDBNull(FBGetProgrammParameter("BPVORSCHAUDEMOARTIKNR", FBProgramParameterType.STRING, "APPPARAMETER", Nothing), "").Trim
        ' With no saved article, the first item is selected. The empty Try absorbs the
        ' out-of-range error when the combo has no items.
        If BPVorschauArtikelNr = "" Then
            Try
                ComboBPVorschauDemoArtikNr.SelectedIndex = 0
            Catch ex As Exception

            End Try
        Else
            ' The saved text is cut at " -" to get the article number, e.g. "1001 - SCHRAUBE"
            ' gives "1001". The item starting with "1001 -" is then selected; if none matches, the
            ' selection stays as it is.
            If InStr(BPVorschauArtikelNr, " -") > 0 Then
                BPVorschauArtikelNr = Strings.Left(BPVorschauArtikelNr, InStr(BPVorschauArtikelNr, " -") - 1)
                BPVorschauArtikelNr = Trim(BPVorschauArtikelNr)
            End If
            Dim Z As Integer
            For Z = 0 To ComboBPVorschauDemoArtikNr.Items.Count - 1
                If ComboBPVorschauDemoArtikNr.Items.Item(Z).ToString.StartsWith(BPVorschauArtikelNr & " -") Then
                    ComboBPVorschauDemoArtikNr.SelectedIndex = Z
                    Exit For
                End If
            Next
        End If

        ' A preview needs both an article and a document in the combos. Otherwise the three
        ' CMDLL_FX_ formula buttons are disabled.
        If ComboBPVorschauDemoArtikNr.Items.Count > 0 And ComboBPVorschauDemoDokument.Items.Count > 0 Then
            SetVorschau()
        Else
            CmdLL_FX_SC6_DOK_UEBERNEHMEN.Enabled = False
            CmdLL_FX_SC6_DOK_NAME.Enabled = False
            CmdLL_FX_SC6_DOK_METATITEL.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Debounce: every keystroke or selection restarts the 1000 ms timer, so the lookup runs once,
    ''' one second after the last change.
    ''' </summary>
    Private Sub ComboBPVorschauDemoArtikNr_TextChanged(sender As Object, e As EventArgs) Handles ComboBPVorschauDemoArtikNr.TextChanged
        Timer_VorschauDemoNr.Stop()
        Timer_VorschauDemoNr.Interval = 1000
        Timer_VorschauDemoNr.Start()
    End Sub

    ''' <summary>
    ''' Two shortcuts for the formula boxes: Ctrl+A selects all, and F2 opens FrmFeldlupe with the
    ''' box text. The sender is told apart by its full type name: the EditBox type or else TextBox,
    ''' so any other type fails the cast.
    ''' </summary>
    Private Sub TxtKeyDown(sender As Object, e As KeyEventArgs)
        If e.Control = True And e.KeyCode = Keys.A Then
            If sender.GetType().ToString = "PureComponents.EntrySet.Controls.EditBox" Then
                CType(sender, PureComponents.EntrySet.Controls.EditBox).SelectAll()
            Else
                CType(sender, TextBox).SelectAll()
            End If
        End If

        If e.KeyCode = Keys.F2 Then
            If sender.GetType().ToString = "PureComponents.EntrySet.Controls.EditBox" Then
                FrmFeldlupe.txtFeld.Text = CType(sender, PureComponents.EntrySet.Controls.EditBox).Text
            Else
                FrmFeldlupe.txtFeld.Text = CType(sender, TextBox).Text
            End If

            ' The edited text is written back only when the dialog returns OK. FrmFeldlupe is
            ' disposed after every F2, whether or not the edit was accepted.
            If FrmFeldlupe.ShowDialog() = Windows.Forms.DialogResult.OK Then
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
    ''' Fires on every keystroke in any TXT box, so all four previews are re-evaluated each time.
    ''' </summary>
    Private Sub Txt_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        SetVorschau()
    End Sub

    ''' <summary>
    ''' Evaluates each formula with LL19.LL.EvaluateExpression against whatever variables were last
    ''' loaded by LL_GetVariables_From_BP. Each result goes to its label, with ¶ replaced by a line
    ''' break.
    ''' </summary>
    Sub SetVorschau()
        Dim LL_Term As String

        Dim ObjektFormel As String

        '/////// SC6_DOK_UEBERNEHMEN
        LL_Term = TxtSC6_DOK_UEBERNEHMEN.Text

        '/////// Zulässige Dateitypen für SC6_DOK_NAME
        Dim allowedExtensions As New List(Of String)
        Dim lowercaseFileName As String
        Dim extensionFound As Boolean = False
        allowedExtensions.Add(".jpg")
        allowedExtensions.Add(".jpeg")
        allowedExtensions.Add(".png")
        allowedExtensions.Add(".webp")
        allowedExtensions.Add(".gif")
        allowedExtensions.Add(".svg")
        allowedExtensions.Add(".bmp")
        allowedExtensions.Add(".tiff")
        allowedExtensions.Add(".tif")
        allowedExtensions.Add(".eps")

        allowedExtensions.Add(".webm")
        allowedExtensions.Add(".mkv")
        allowedExtensions.Add(".flv")
        allowedExtensions.Add(".ogv")
        allowedExtensions.Add(".ogg")
        allowedExtensions.Add(".mov")
        allowedExtensions.Add(".mp4")
        allowedExtensions.Add(".avi")
        allowedExtensions.Add(".wmv")

        allowedExtensions.Add(".pdf")

        allowedExtensions.Add(".aac")
        allowedExtensions.Add(".mp3")
        allowedExtensions.Add(".wav")
        allowedExtensions.Add(".flac")
        allowedExtensions.Add(".oga")
        allowedExtensions.Add(".wma")

        allowedExtensions.Add(".txt")
        allowedExtensions.Add(".doc")


        '/////// SC6_DOK_UEBERNEHMEN
        Try
            ' The result is read as a string and compared in upper case, so "True" and "TRUE" both
            ' match. The green background is set before the check; any evaluation exception turns
            ' the label pink and keeps its previous text.
            LblSC6_DOK_UEBERNEHMEN_Vorschau.Text = ReplaceStr(CStr(LL19.LL.EvaluateExpression(LL_Term, False)), "¶", vbCrLf)
            LblSC6_DOK_UEBERNEHMEN_Vorschau.BackColor = Color.LightGreen
            Select Case LblSC6_DOK_UEBERNEHMEN_Vorschau.Text.ToUpper
                Case "TRUE"
                    LblSC6_DOK_UEBERNEHMEN_Vorschau.Text &= " (Dokument würde übernommen werden - Die Formel ist korrekt)"
                Case "FALSE"

                    LblSC6_DOK_UEBERNEHMEN_Vorschau.Text &= " (Dokument würde NICHT übernommen werden - Die Formel ist korrekt)"
                Case Else
                    LblSC6_DOK_UEBERNEHMEN_Vorschau.Text &= " (das Ergebnis ist nicht 'TRUE' oder 'FALSE'!"
            End Select
        Catch ex As Exception
            LblSC6_DOK_UEBERNEHMEN_Vorschau.BackColor = Color.Pink
        End Try

        '/////// SC6_DOK_NAME
        Try
            ' The name is passed through BPBildnameKorrektur before the extension check, so the
            ' check sees the corrected name.
            ObjektFormel = ReplaceStr(CStr(LL19.LL.EvaluateExpression(TxtSC6_DOK_NAME.Text, False)), "¶", vbCrLf)
            ObjektFormel = BPBildnameKorrektur(ObjektFormel, True)
            LblSC6_DOK_NAME_VORSCHAU.Text = ObjektFormel
            ' The suffix test ignores case, e.g. "Bild.JPG" becomes "bild.jpg" and matches ".jpg".
            ' "datei.docx" matches no entry, since it ends in "docx", not ".doc", so the hint is
            ' shown. A name without any extension also shows the hint.
            lowercaseFileName = LCase(ObjektFormel)
            For Each s As String In allowedExtensions
                If lowercaseFileName.EndsWith(s) Then
                    extensionFound = True
                    Exit For
                End If
            Next

            If Not extensionFound Then
                Meldung = "Der Dateiname ist ungültig - Folgende Dateitypen sind zulässig:" & vbCrLf
                Meldung &= "jpg, jpeg, png, webp, gif, svg, bmp, tiff, tif, eps, webm, mkv, flv, ogv, ogg, mov, mp4, avi, wmv, pdf, aac, mp3, wav, flac, oga, wma, txt, doc"
                LblHinweis.Text = Meldung
                LblHinweis.Visible = True
            Else
                LblHinweis.Visible = False
            End If

        Catch ex As Exception
            ' On an evaluation error only the name preview is cleared; LblHinweis keeps its
            ' previous visibility.
            LblSC6_DOK_NAME_VORSCHAU.Text = ""
        End Try

        '/////// SC6_DOK_METATITEL
        Try
            ' The meta title and alt text get no extension or TRUE/FALSE check; an error just
            ' clears the label.
            LblSC6_DOK_METATITEL_Vorschau.Text = ReplaceStr(CStr(LL19.LL.EvaluateExpression(TxtSC6_DOK_METATITEL.Text, False)), "¶", vbCrLf)
        Catch ex As Exception
            LblSC6_DOK_METATITEL_Vorschau.Text = ""
        End Try

        '/////// SC6_DOK_METAALTTEXT
        Try
            LblSC6_DOK_METAALTTEXT_Vorschau.Text = ReplaceStr(CStr(LL19.LL.EvaluateExpression(TXTSC6_DOK_METAALTTEXT.Text, False)), "¶", vbCrLf)
        Catch ex As Exception
            LblSC6_DOK_METAALTTEXT_Vorschau.Text = ""
        End Try

    End Sub


    ''' <summary>
    ''' Opens the formula editor for the box that belongs to the clicked button. The button name
    ''' decides the caption, the start expression and the field type. For an unknown name the
    ''' expression and caption are empty and FieldType keeps its default value.
    ''' </summary>
    Private Sub CmdLL_FX_Klick(ByVal sender As Object, ByVal e As EventArgs)
        Dim CmdSubject As String
        Dim exp As String
        Dim FieldType As LlFieldType
        Dim mitFunktion As Boolean

        Select Case CType(sender, Button).Name.ToUpper()
            Case "CMDLL_FX_SC6_DOK_NAME"
                CmdSubject = "Dateiname "
                exp = TxtSC6_DOK_NAME.Text
                FieldType = CType(268435456, LlFieldType) 'MEMO, da ¶ gesetzt werden muss
            Case "CMDLL_FX_SC6_DOK_METATITEL"
                CmdSubject = "Meta Titel "
                exp = TxtSC6_DOK_METATITEL.Text
                FieldType = CType(268435456, LlFieldType) 'MEMO, da ¶ gesetzt werden muss
            Case "CMDSC6_DOK_METAALTTEXT"
                CmdSubject = "Meta alt. Text "
                exp = TXTSC6_DOK_METAALTTEXT.Text
                FieldType = CType(268435456, LlFieldType) 'MEMO, da ¶ gesetzt werden muss
            Case "CMDLL_FX_SC6_DOK_UEBERNEHMEN"
                CmdSubject = "Dokument übernehmen?"
                exp = TxtSC6_DOK_UEBERNEHMEN.Text
                FieldType = CType(33554432, LlFieldType)
            Case Else
                CmdSubject = ""
                exp = ""
                Exit Select
        End Select

        ' The Fields collection is emptied before the editor opens.
        LL19.LL.Fields.Clear()
        mitFunktion = False

        Try
            ' The edited expression comes back through exp. The second name switch writes it into
            ' the matching box, which already triggers a preview through TextChanged. Any
            ' exception leaves every box unchanged.
            LL19.LL.Core.LlDlgEditLine(Me.Handle, exp, FieldType, CmdSubject, mitFunktion)
            Select Case CType(sender, Button).Name.ToUpper()
                Case "CMDLL_FX_SC6_DOK_NAME"
                    TxtSC6_DOK_NAME.Text = exp
                Case "CMDLL_FX_SC6_DOK_METATITEL"
                    TxtSC6_DOK_METATITEL.Text = exp
                Case "CMDSC6_DOK_METAALTTEXT"
                    TXTSC6_DOK_METAALTTEXT.Text = exp
                Case "CMDLL_FX_SC6_DOK_UEBERNEHMEN"
                    TxtSC6_DOK_UEBERNEHMEN.Text = exp
                Case Else
            End Select
            SetVorschau()
        Catch ex As Exception

        End Try


    End Sub

    ''' <summary>
    ''' Moves BPDokumente to the document picked in the combo, then reloads the DOKUMENTE variables
    ''' and the preview. The article number is cut from the combo text and upper-cased the same way
    ''' as in the timer lookup.
    ''' </summary>
    Private Sub ComboBPVorschauDemoDokument_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ComboBPVorschauDemoDokument.SelectedIndexChanged
        Dim tmpBPVorschauDemoArtikNr As String = ComboBPVorschauDemoArtikNr.Text

        If InStr(tmpBPVorschauDemoArtikNr, " - ") > 0 Then
            tmpBPVorschauDemoArtikNr = Strings.Left(tmpBPVorschauDemoArtikNr, InStr(tmpBPVorschauDemoArtikNr, " - ") - 1).Trim
        End If
        tmpBPVorschauDemoArtikNr = Trim(tmpBPVorschauDemoArtikNr).ToUpper

        ' First comes before the index change here. KeyFieldCount = 1 limits GotoKey to the Nr
        ' field, so it lands on the first document of the article.
        BPDokumente.First()
        BPDokumente.Indices("Nr").Select()
        BPDokumente.SetKey()
        BPDokumente_Nr.AsString = tmpBPVorschauDemoArtikNr
        BPDokumente.KeyFieldCount = 1
        BPDokumente.GotoKey()
        ' Walks forward through the article's documents until Na equals the selected name, or
        ' until Eof or the next article is reached.
        While Not BPDokumente.Eof And BPDokumente_Nr.AsString = tmpBPVorschauDemoArtikNr
            If StringNOTDBNull(BPDokumente.Fields.Item("Na").Text, "") = ComboBPVorschauDemoDokument.Text Then
                Exit While
            Else
                BPDokumente.Next()
            End If
        End While

        ' Loads the fields of the current BPDokumente record as DOKUMENTE variables, so
        ' SetVorschau evaluates against this document.
        LL_GetVariables_From_BP("DOKUMENTE", "DOKUMENTE", True, Nothing, False, True)
        SetVorschau()

    End Sub

    ''' <summary>
    ''' Stopping the timer first makes each pause in typing trigger exactly one lookup.
    ''' </summary>
    Private Sub Timer_VorschauDemoNr_Tick(sender As Object, e As EventArgs) Handles Timer_VorschauDemoNr.Tick
        Timer_VorschauDemoNr.Stop()
        ComboBPVorschauDemoNr_Textchange()
    End Sub

    ''' <summary>
    ''' Looks up the sample article, fills the document combo, enables or disables the formula
    ''' buttons and, when documents exist, loads the first one and refreshes the preview. Nothing
    ''' happens while sync is switched off.
    ''' </summary>
    Sub ComboBPVorschauDemoNr_Textchange()
        Cursor.Current = Cursors.WaitCursor
        If ChkNoSyncFiles.Checked Then GoTo currexit

        Dim tmpBPVorschauDemoArtikNr As String = ""

        '/////////////////////////////////////
        '// ARTIKELNUMMER GÜLTIG?
        '//
        tmpBPVorschauDemoArtikNr = ComboBPVorschauDemoArtikNr.Text
        ' "1001 - SCHRAUBE" becomes "1001". The text is then upper-cased, and the key lookups
        ' below use this form.
        If InStr(tmpBPVorschauDemoArtikNr, " - ") > 0 Then
            tmpBPVorschauDemoArtikNr = Strings.Left(tmpBPVorschauDemoArtikNr, InStr(tmpBPVorschauDemoArtikNr, " - ") - 1).Trim
        End If
        tmpBPVorschauDemoArtikNr = Trim(tmpBPVorschauDemoArtikNr).ToUpper

        '/////////////////////////////////////////////
        ' Setzen des neuen key-Feldes und Aktualisieren der Variablen
        If BPArtikel.IsRanged Then BPArtikel.CancelRange()
        BPArtikel.First()
        BPArtikel.Indices("Nr").Select()
        BPArtikel.SetKey()

        BPARTIKEL_ARTNR.AsString = tmpBPVorschauDemoArtikNr
        ' Unknown article: both the combo and the preview turn pink, the three formula buttons are
        ' disabled, and the document combo is cleared and locked.
        If Not BPArtikel.GotoKey Then
            LblSC6_DOK_UEBERNEHMEN_Vorschau.Text = "<DER DEMO ARTIKEL KANN NICHT GEFUNDEN WERDEN - BITTE GÜLTIGE ARTNR EINTRAGEN>"
            Protokoll.WriteErrorEntry("DemoArtikel: *" & tmpBPVorschauDemoArtikNr & "* kann nicht gefunden werden.")
            ComboBPVorschauDemoArtikNr.Style.BackColor = Color.LightPink
            LblSC6_DOK_UEBERNEHMEN_Vorschau.BackColor = Color.LightPink

            CmdLL_FX_SC6_DOK_UEBERNEHMEN.Enabled = False
            CmdLL_FX_SC6_DOK_NAME.Enabled = False
            CmdLL_FX_SC6_DOK_METATITEL.Enabled = False

            ComboBPVorschauDemoDokument.Style.BackColor = Color.LightGreen
            ComboBPVorschauDemoDokument.Items.Clear()
            ComboBPVorschauDemoDokument.Enabled = False
        Else
            ComboBPVorschauDemoArtikNr.Style.BackColor = Color.LightGreen

            '/////////////////////////////////////

            ComboBPVorschauDemoDokument.Items.Clear()
            ComboBPVorschauDemoDokument.Style.BackColor = Color.Transparent
            ComboBPVorschauDemoDokument.Enabled = True

            BPDokumente.First()
            If BPDokumente.IsRanged Then BPDokumente.CancelRange()
            BPDokumente.Indices("Nr").Select()
            BPDokumente.SetKey()

            BPDokumente_Nr.AsString = tmpBPVorschauDemoArtikNr
            BPDokumente.KeyFieldCount = 1
            ' The article exists but has no BPDokumente row under its number, so the same disabled
            ' state is set, with its own message.
            If Not BPDokumente.GotoKey Then
                LblSC6_DOK_UEBERNEHMEN_Vorschau.Text = "<DER DEMO ARTIKEL HAT KEINE DOKUMENTE>"
                ComboBPVorschauDemoArtikNr.Style.BackColor = Color.LightPink
                LblSC6_DOK_UEBERNEHMEN_Vorschau.BackColor = Color.LightPink

                ComboBPVorschauDemoDokument.Text = ""

                CmdLL_FX_SC6_DOK_UEBERNEHMEN.Enabled = False
                CmdLL_FX_SC6_DOK_NAME.Enabled = False
                CmdLL_FX_SC6_DOK_METATITEL.Enabled = False

                ComboBPVorschauDemoDokument.Style.BackColor = Color.LightGreen
                ComboBPVorschauDemoDokument.Items.Clear()
                ComboBPVorschauDemoDokument.Enabled = False
            Else
                ' Collects the names of all documents of this article, in index order, until the
                ' number changes or Eof is reached. This leaves the cursor past the article's
                ' documents.
                While StringNOTDBNull(BPDokumente_Nr.Text, "") = tmpBPVorschauDemoArtikNr And Not BPDokumente.Eof
                    ComboBPVorschauDemoDokument.Items.Add(StringNOTDBNull(BPDokumente.Fields.Item("Na").Text, ""))
                    BPDokumente.Next()
                End While
                LblSC6_DOK_UEBERNEHMEN_Vorschau.Text = ""

                ComboBPVorschauDemoDokument.Enabled = True

                If ComboBPVorschauDemoDokument.Items.Count = 0 Then
                    LblSC6_DOK_UEBERNEHMEN_Vorschau.BackColor = Color.LightPink
                    LblSC6_DOK_UEBERNEHMEN_Vorschau.Text = "<KEIN DOKUMENT AUSGEWÄHLT>"
                Else
                    ' Changing SelectedIndex raises SelectedIndexChanged, which positions the
                    ' cursor, loads the variables and previews on its own before the code below
                    ' repeats those steps.
                    ComboBPVorschauDemoDokument.SelectedIndex = 0 ' Das löst das manuelle Änderungen verwerfen aus
                    ComboBPVorschauDemoDokument.Text = ComboBPVorschauDemoDokument.Items(0).ToString ' Das überschreibt das BP-Feld
                    LblSC6_DOK_UEBERNEHMEN_Vorschau.BackColor = Color.LightGreen

                    CmdLL_FX_SC6_DOK_UEBERNEHMEN.Enabled = True
                    CmdLL_FX_SC6_DOK_NAME.Enabled = True
                    CmdLL_FX_SC6_DOK_METATITEL.Enabled = True

                    ' The listing loop moved the cursor past the article, so it is positioned
                    ' again on the document named in the combo before the variables are read.
                    BPDokumente.First()
                    BPDokumente.Indices("Nr").Select()
                    BPDokumente.SetKey()
                    BPDokumente_Nr.AsString = tmpBPVorschauDemoArtikNr
                    BPDokumente.KeyFieldCount = 1
                    BPDokumente.GotoKey()
                    While Not BPDokumente.Eof And BPDokumente_Nr.AsString = tmpBPVorschauDemoArtikNr
                        If BPDokumente.Fields.Item("Na").Text = ComboBPVorschauDemoDokument.Text Then
                            Exit While
                        Else
                            BPDokumente.Next()
                        End If
                    End While
                    ' Variables come from the repositioned record, so the preview matches the
                    ' selected document.
                    LL_GetVariables_From_BP("DOKUMENTE", "DOKUMENTE", True, Nothing, False, True)
                    SetVorschau()
                End If
            End If
        End If
' Both the early GoTo and the normal end of the method arrive here, so the wait cursor is reset on
' both paths.
currexit:
        Cursor.Current = Cursors.Default
    End Sub


    ''' <summary>
    ''' Checking the box disables the title button and the saving of formulas in
    ''' FormClosing. Unchecking reruns the lookup, which sets the buttons and preview for the
    ''' current article again.
    ''' </summary>
    Private Sub ChkNoSyncFiles_CheckStateChanged(sender As Object, e As EventArgs) Handles ChkNoSyncFiles.CheckStateChanged
        ' Each control's Enabled is the inverse of the check box, so checking disables them and
        ' unchecking enables them again.
        ComboBPVorschauDemoArtikNr.Enabled = Not ChkNoSyncFiles.Checked
        TxtSC6_DOK_UEBERNEHMEN.Enabled = Not ChkNoSyncFiles.Checked
        TxtSC6_DOK_METATITEL.Enabled = Not ChkNoSyncFiles.Checked
        TxtSC6_DOK_NAME.Enabled = Not ChkNoSyncFiles.Checked
        CmdLL_FX_SC6_DOK_METATITEL.Enabled = Not ChkNoSyncFiles.Checked
        CmdLL_FX_SC6_DOK_NAME.Enabled = Not ChkNoSyncFiles.Checked
        CmdLL_FX_SC6_DOK_UEBERNEHMEN.Enabled = Not ChkNoSyncFiles.Checked
        ' Repaints the enabled states before the lookup below, which may take a moment.
        Me.Refresh()
        ' Only unchecking reruns the lookup; checking leaves the previews as they are.
        If Not ChkNoSyncFiles.Checked Then
            ComboBPVorschauDemoNr_Textchange()
        End If
    End Sub


End Class
