' Code-behind for a form's field-assignment editor that previews expressions, refreshes the field
' list and resets the grid layout. Feldzuweisung_Textchange checks that a target row (LblID) and a
' usable preview number exist, then calls FelderEinlesen. It saves the used identifiers of the
' assignment text into that Feldzuweisungen row and evaluates the text into LblVorschau, coloured
' pink on error, skip value or an invalid listed value and green otherwise.
' CmdFeldListeAktualisieren_Click refreshes the field list for the current EinstFormName and keeps
' the DGVFelder column layout across DGVFuellen. CmdLoadDefaultLayout_Click replaces that layout
' with a stored default for the same form kind.
Imports combit.ListLabel19
Imports FirebirdSql.Data.FirebirdClient
Imports System.Web
Imports System.Xml.Serialization
Imports Microsoft.VisualBasic.FileIO
Imports PureComponents.EntrySet.Lists

Partial Public Class FrmEinstSync
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Rebuilds the preview for the current assignment text. The two guards below exit before any
    ''' database write and leave CmdLL_FX disabled, so the user cannot continue with an unknown
    ''' preview number or with no target row.
    ''' </summary>
    Public Sub Feldzuweisung_Textchange()
        'die Relationscheck-Anzeige wird zurückgenommen
        CMDRelationCheck()
        ' The plausibility warning from the previous text is hidden first; only the
        ' possible-values check further down shows it again.
        LblPlausibilitätsprüfung.Visible = False
        'es wird geprüft ob die Vorschaunummer überhaupt gefunden wird im Textbaustein
        If ComboVorschauDemoNr.BackColor = Color.LightPink Then
            LblVorschau.Text = "<DIE VORSCHAUNUMMER KANN NICHT GEFUNDEN WERDEN - BITTE GÜLTIGE NUMMER EINTRAGEN>"
            LblVorschau.BackColor = Color.LightPink
            CmdLL_FX.Enabled = False
            Exit Sub
        End If
        ' An empty label or the placeholder text "ID" means no row is selected; LblID.Text is
        ' concatenated into the UPDATE statements below, so without this exit they would end in
        ' "where ID=;".
        If LblID.Text = "" Or LblID.Text = "ID" Then
            LblVorschau.Text = "<KEIN ZIELFELD AUSGEWÄHLT>"
            LblVorschau.BackColor = Color.LightPink
            CmdLL_FX.Enabled = False
            Exit Sub
        End If


        'Farben zurücksetzen
        Dim strMessage As String

        'die Feldzuweisung wird zwischengespeichert
        Dim strBuffer As String = TxtFeldzuweisung.Text
        Dim strFeldname As String = LblFeldname.Text

        strMessage = "Daten für " & ComboVorschauDemoNr.Text & " werden eingelesen."
        Protokoll.WriteEntryProcedure(strMessage, Protokoll.ReportLevel.Alle)

        ' Past the guards, the button is re-enabled and the preview is reset to white; its final
        ' colour is decided by the checks at the end of the method.
        CmdLL_FX.Enabled = True
        TxtFeldzuweisung.BackColor = Color.LightGreen
        LblVorschau.BackColor = Color.White

        'erster Versuch den Feldtypen zu bestimmen:
        Try
            ' The return value is not used; if the type cannot be determined the exception is only
            ' logged and evaluation carries on.
            LL19.LL_GET_Feldtyp(LblFeldTyp.Text.ToUpper)
        Catch ex As Exception
            strMessage = "'" & LblFeldTyp.Text & "' - Feldtyp kann nicht bestimmt werden: " & ex.Message
            Protokoll.WriteErrorEntry(strMessage)

        End Try

        ' FelderEinlesen runs before the field count is read, so boolDefaultFVariables is True
        ' only when at least one field was loaded; it is passed on to EvaluateExpression.
        FelderEinlesen()
        Dim boolDefaultFVariables = LL19.LL.Fields.Count > 0

        'Test ob die Feldzuweisung leer ist oder nicht ermöglist auch das löschen des Eintrages in der Datenbank
        Dim StrErg As String
        ' An empty assignment clears UsedIdentifiers for the row instead of evaluating anything,
        ' so deleting the text also deletes the stored identifiers; the preview stays blank, which
        ' the mandatory-field check below can turn into an error.
        If strBuffer = "" Then
            'die Vorschau wird geleert
            LblVorschau.Text = ""

            'der Eintrag in der Datenbank wird geleert
            Try
                'der Eintrag wird geleert
                Dim strSQL As String = "Update Feldzuweisungen set UsedIdentifiers='' where ID=" & LblID.Text & ";"
                ' StrErg is reset before each call because the call reports failure by filling it;
                ' a non-empty value is turned into an exception so the shared Catch handles it.
                StrErg = ""
                ' An error text returned in StrErg is shown in the preview and written to the log.
                FBExecuteSQLNonQuery(strSQL, Nothing, StrErg)
                If StrErg <> "" Then Throw New Exception(StrErg)
            Catch ex As Exception
                strMessage = "FEHLER:" & ex.Message
                LblVorschau.Text = strMessage
                Protokoll.WriteErrorEntry("Feldzuweisung_Textchange:" & strMessage)
            End Try


        Else


            'speichern der Feldzuweisung in die Datenbank - aber nur wenn es verwendete Identifikatoren gibt
            Try
                ' Single quotes in the identifier list are doubled so they stay inside the SQL
                ' literal, e.g. O'Neil is written as O''Neil. The row is saved before evaluation,
                ' so the stored identifiers are updated even if evaluation then throws.
                Dim StrSQL As String = "Update Feldzuweisungen set UsedIdentifiers='" & LL19.LL_Get_UsedIdentifierslist(strBuffer).Replace("'", "''") & "' where ID=" & LblID.Text & ";"
                StrErg = ""
                FBExecuteSQLNonQuery(StrSQL, Nothing, StrErg)
                ' After a successful save the text is evaluated, and each ¶ in the result is
                ' replaced by a line break before it becomes the preview.
                If StrErg <> "" Then Throw New Exception(StrErg)

                'hier wird ausgewertet:
                LblVorschau.Text = Replacestr(LL19.LL.EvaluateExpression(strBuffer, boolDefaultFVariables), "¶", vbCrLf)


                'wenn die Werte für das Relationscheck einem Listenset zugewiesen wurden, dann wird auch geprüft ob der Wert sich tatsächlich in der Liste befindet:

                If LblPossibleValues.Text.Trim <> "" Then
                    'es sind möglichen Werte vorhanden
                    Dim PossibleValuesList() As String = Split(LblPossibleValues.Text.ToUpper, ",")

                    ' The check is case-insensitive but otherwise exact, because both sides are
                    ' upper-cased. "ja,nein" with preview "Ja" matches at index 0; "ja, nein" with
                    ' preview "nein" does not, since Split keeps the leading space of " NEIN".
                    If Array.IndexOf(PossibleValuesList, LblVorschau.Text.ToUpper) >= 0 Then
                        'der Wert ist in den möglichen Werten vorhanden

                        LblPlausibilitätsprüfung.Visible = False

                    Else
                        'der Wert ist NICHT in den möglichen Werten vorhanden


                        LblPlausibilitätsprüfung.Text = "Der Vorschauwert ist ungültig." & vbNewLine _
                                                        & "Die möglichen Werte wären: " & vbNewLine _
                                                        & LblPossibleValues.Text

                        ' The warning is placed 50 pixels above the bottom edge of DGVFelder,
                        ' aligned with the left edge of the assignment text box.
                        LblPlausibilitätsprüfung.Top = DGVFelder.Location.Y + DGVFelder.Height - 50
                        LblPlausibilitätsprüfung.Left = TxtFeldzuweisung.Left
                        LblPlausibilitätsprüfung.Visible = True

                        ' The pink set here survives, because the green colour at the end is only
                        ' applied while the warning label is hidden.
                        LblVorschau.BackColor = Color.LightPink

                    End If

                Else
                    'wenn es keine möglichen Werte gibt, dann wird auch nicht geprüft.

                    LblPlausibilitätsprüfung.Visible = False

                End If

            Catch ex As Exception
                ' Any failure in saving, evaluating or checking puts a "FEHLER:" text into the
                ' preview; the StartsWith("FEHLER") test below then colours it pink and skips the
                ' HTML step.
                strMessage = "FEHLER:" & ex.Message
                LblVorschau.Text = strMessage

                Protokoll.WriteErrorEntry("Feldzuweisung_Textchange:" & strMessage)

            End Try
        End If


        ' When Feldzuweisung_Ist_Pflichtfeld is True, a blank preview, including one from an empty
        ' assignment, becomes an error text that starts with "FEHLER" and is handled like any
        ' other error below.
        If Feldzuweisung_Ist_Pflichtfeld Then
            If LblVorschau.Text.Trim = "" Then
                LblVorschau.Text = "FEHLER: Pflichtfeld nicht gefüllt"
            End If

        End If


        ' This matches a preview of the form "!!! FEHLER BEIM ... --> PROTOKOLL ANSEHEN!",
        ' compared in upper case; the preview turns pink and the HTML step is skipped.
        If LblVorschau.Text.ToUpper.StartsWith("!!! FEHLER BEIM") And LblVorschau.Text.ToUpper.EndsWith(" --> PROTOKOLL ANSEHEN!") Then
            LblVorschau.BackColor = Color.LightPink
            Exit Sub
        End If

        'im Fall einer Überspringung:
        If LblVorschau.Text = "-12341234" Then
            '--> Überspringungswert

            LblVorschau.BackColor = Color.LightPink
            ' The preview must equal exactly "-12341234"; it is left pink and unconverted, before
            ' the general error test runs.
            Exit Sub

        End If

        'sobald es ein Fehler gibt wird das Vorschaufeld auf 'rot' gestellt und es gibt auch kein "HTML" machen - außer in den Fällen mit der Überspringung
        If LblVorschau.Text.StartsWith("FEHLER") Then
            ' Unlike the test above, this comparison is case-sensitive: a preview beginning with
            ' lower-case "fehler" is not caught here.
            LblVorschau.BackColor = Color.LightPink
            Exit Sub

        End If

        'nur wenn kein Fehler - dann wird halt "auf grün" gestellt
        If LblPlausibilitätsprüfung.Visible = False Then LblVorschau.BackColor = Color.LightGreen

        ' Only previews that passed every error test reach the conversion, and it runs after
        ' colouring, so the colour reflects the raw value. The font checkbox is passed on as the
        ' string "TRUE" or "FALSE".
        If ChkHTML.Checked = True Then
            If ChkHTML_Schriftart.Checked = True Then
                LblVorschau.Text = ConvertRTF2HTML(LblVorschau.Text, "TRUE")
            Else
                LblVorschau.Text = ConvertRTF2HTML(LblVorschau.Text, "FALSE")
            End If


        End If

    End Sub

    ''' <summary>
    ''' Asks for confirmation, then refreshes the field list for the tables of the current
    ''' EinstFormName. On success it refills the grid and re-applies the column layout saved
    ''' beforehand; on failure it jumps to fertig, leaving the grid and the version parameter
    ''' unchanged.
    ''' </summary>
    Private Sub CmdFeldListeAktualisieren_Click(sender As Object, e As EventArgs) Handles CmdFeldListeAktualisieren.Click
        Dim ZieltabellenListe As New List(Of String)
        Dim AnspechpartnerZieltabelle As New List(Of String)
        ' No is the default button. Answering No jumps to fertig, which only restores the default
        ' cursor.
        If MessageBox.Show("Soll die Feldliste aktualisiert werden?", "Feldliste aktualisieren?", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = DialogResult.No Then
            GoTo fertig
        End If

        'dem User Bescheid geben, dass was passiert
        Cursor.Current = Cursors.WaitCursor

        'laden der Datenbank-Spalten

        Dim LayooutMem As String = LightGrid_SaveColumnLayoutOrder(DGVFelder)


        ZieltabellenListe.Clear()

        ' The upload kinds call Feldzuweisungsliste_SW_aktualisieren with a category name and
        ' lower-case table names. The download kinds call Feldzuweisungsliste_BP_aktualisieren
        ' with upper-case table names only.
        Select Case EinstFormName
            Case EinstFormluarAufrufName.ARTIKELUPLOAD
                ZieltabellenListe.Add("product")

                If Feldzuweisungsliste_SW_aktualisieren("ARTIKEL", ZieltabellenListe, Nothing) = False Then
                    MessageBox.Show("Es gab einen Fehler beim Versuch die Feldliste einzulesen - Schauen Sie bitte ins Protokoll!")
                    GoTo fertig
                End If

                ' The version parameter is written only after a successful refresh, under a key
                ' specific to the form kind; the download cases below follow the same rule.
                FBSetProgrammParameter("FELDLISTEVERSION_ART_UP", FBProgramParameterType.INTEGER, SWVersioninteger, "APPPARAMETER", Nothing)

            Case EinstFormluarAufrufName.ARTIKELKATEGORIENUPLOAD
                ZieltabellenListe.Add("category")

                If Feldzuweisungsliste_SW_aktualisieren("ARTIKELKATEGORIEN", ZieltabellenListe, Nothing) = False Then
                    MessageBox.Show("Es gab einen Fehler beim Versuch die Feldliste einzulesen - Schauen Sie bitte ins Protokoll!")
                    GoTo fertig
                End If

                FBSetProgrammParameter("FELDLISTEVERSION_KAT_UP", FBProgramParameterType.INTEGER, SWVersioninteger, "APPPARAMETER", Nothing)

            Case EinstFormluarAufrufName.HERSTELLERUPLOAD
                ZieltabellenListe.Add("product_manufacturer")

                If Feldzuweisungsliste_SW_aktualisieren("HERSTELLER", ZieltabellenListe, Nothing) = False Then
                    MessageBox.Show("Es gab einen Fehler beim Versuch die Feldliste einzulesen - Schauen Sie bitte ins Protokoll!")
                    GoTo fertig
                End If

                FBSetProgrammParameter("FELDLISTEVERSION_HST_UP", FBProgramParameterType.INTEGER, SWVersioninteger, "APPPARAMETER", Nothing)

            ' The address upload is the only case that covers two tables and that post-processes
            ' the refreshed rows.
            Case EinstFormluarAufrufName.ADRESSEUPLOAD
                'Checken ob es Adressen Felder gibt
                Dim AnzahlAdresse As Integer = FBGetRecordcount("Feldzuweisungen", "Select count(*) As anz From Feldzuweisungen where Feldzuweisungen.zieltabelle='customer';", Nothing)

                ZieltabellenListe.Add("customer")
                ZieltabellenListe.Add("customer_address")

                If Feldzuweisungsliste_SW_aktualisieren("ADRESSEN", ZieltabellenListe, Nothing) = False Then
                    MessageBox.Show("Es gab einen Fehler beim Versuch die Feldliste einzulesen - Schauen Sie bitte ins Protokoll!")
                    GoTo fertig
                End If

                ' AnzahlAdresse was counted before the refresh. If no customer rows existed then,
                ' every customer and customer_address row present after the refresh is set to
                ' Inaktiv and FeldNoUpdate.
                If AnzahlAdresse = 0 Then
                    'Inaktiv-Markierung auch setzen, denn wir haben jetzt kein Feld mehr in der Adresse.....
                    Dim StrSql As String = "Update Feldzuweisungen set Inaktiv='True',FeldNoUpdate='True' where Feldzuweisungen.zieltabelle='customer';"
                    Dim strError As String = ""
                    FBExecuteSQLNonQuery(StrSql, Nothing, strError)

                    StrSql = "Update Feldzuweisungen set Inaktiv='True',FeldNoUpdate='True' where Feldzuweisungen.zieltabelle='customer_address';"
                    strError = ""
                    FBExecuteSQLNonQuery(StrSql, Nothing, strError)
                End If
                FBSetProgrammParameter("FELDLISTEVERSION_ADR_UP", FBProgramParameterType.INTEGER, SWVersioninteger, "APPPARAMETER", Nothing)

            Case EinstFormluarAufrufName.ADRESSEDOWNLOAD

                ZieltabellenListe.Add("ADRESSE")
                ZieltabellenListe.Add("ANSCHRIFT")
                ZieltabellenListe.Add("ANSPRECHPARTNER")

                If Feldzuweisungsliste_BP_aktualisieren(ZieltabellenListe) = False Then
                    MessageBox.Show("Es gab einen Fehler beim Versuch die Feldliste einzulesen - Schauen Sie bitte ins Protokoll!")
                    GoTo fertig
                End If

                FBSetProgrammParameter("FELDLISTEVERSION_ADR_DOWN", FBProgramParameterType.INTEGER, SWVersioninteger, "APPPARAMETER", Nothing)

            Case EinstFormluarAufrufName.VORGANGDOWNLOAD
                ZieltabellenListe.Add("VORGANG")

                If Feldzuweisungsliste_BP_aktualisieren(ZieltabellenListe) = False Then
                    MessageBox.Show("Es gab einen Fehler beim Versuch die Feldliste einzulesen - Schauen Sie bitte ins Protokoll!")
                    GoTo fertig
                End If

                FBSetProgrammParameter("FELDLISTEVERSION_VORG", FBProgramParameterType.INTEGER, SWVersioninteger, "APPPARAMETER", Nothing)

            Case EinstFormluarAufrufName.VORGANGPOSITIONDOWNLOAD
                ZieltabellenListe.Add("VORGANGPOSITION")

                If Feldzuweisungsliste_BP_aktualisieren(ZieltabellenListe) = False Then
                    MessageBox.Show("Es gab einen Fehler beim Versuch die Feldliste einzulesen - Schauen Sie bitte ins Protokoll!")
                    GoTo fertig
                End If

                FBSetProgrammParameter("FELDLISTEVERSION_VORGPOS", FBProgramParameterType.INTEGER, SWVersioninteger, "APPPARAMETER", Nothing)

            ' With no known form kind only a message is shown; execution still continues to
            ' DGVFuellen and the layout restore.
            Case Else
                MessageBox.Show("Kein 'EinstFormName' hinterlegt!")

        End Select

        ' The grid is refilled after any case that did not jump to fertig.
        DGVFuellen()

        ' The saved layout is re-applied only if one was captured before the refresh; an empty
        ' string leaves the refilled grid as it is.
        If LayooutMem <> "" Then LightGrid_LoadColumnLayoutOrder(DGVFelder, LayooutMem)

        'Wieder normal weitermachen anzeigen
fertig:
        Cursor.Current = Cursors.Default

    End Sub

    ''' <summary>
    ''' Replaces the DGVFelder column layout with a default stored as a program parameter. Button
    ''' text "LAYOUT" returns immediately, "2 ZEILEN" selects the key ending in VORGABE2, and any
    ''' other text selects VORGABE1. The key prefix is chosen by EinstFormName.
    ''' </summary>
    Private Sub CmdLoadDefaultLayout_Click(sender As Object, e As EventArgs) Handles CmdLoadDefaultLayout.Click
        'Das Standard-Layout wird geladen

        'nur wenn es gedrückt ist
        If CType(sender, PureComponents.EntrySet.Controls.ButtonBase).Text.ToUpper = "LAYOUT" Then Exit Sub

        Dim StrMessage As String
        Dim strLayoutRegistry As String = ""

        ' The button text is read again in each case below, so the question asked here and the key
        ' loaded there always refer to the same variant.
        If CType(sender, PureComponents.EntrySet.Controls.ButtonBase).Text.ToUpper = "2 ZEILEN" Then
            StrMessage = "Soll die Standardansicht (2 Zeilen) der Tabelle geladen werden?"
        Else
            StrMessage = "Soll die Standardansicht (1 Zeile) der Tabelle geladen werden?"
        End If


        If MessageBox.Show(StrMessage, "Layout zurücksetzen?", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = DialogResult.No Then
            'keine Änderung
            Exit Sub
        End If


        'denn hier wird das aktuelle Layout gelöscht und durch das Standard-Layout ersetzt


        Select Case EinstFormName


            Case EinstFormluarAufrufName.ARTIKELUPLOAD
                If CType(sender, PureComponents.EntrySet.Controls.ButtonBase).Text.ToUpper = "2 ZEILEN" Then
                    strLayoutRegistry = FBGetProgrammParameter("LAYOUT_ARTIKEL_UPLOAD_VORGABE2", FBProgramParameterType.STRING, "APPPARAMETER", Nothing)
                Else
                    strLayoutRegistry = FBGetProgrammParameter("LAYOUT_ARTIKEL_UPLOAD_VORGABE1", FBProgramParameterType.STRING, "APPPARAMETER", Nothing)
                End If

            Case EinstFormluarAufrufName.ARTIKELKATEGORIENUPLOAD
                If CType(sender, PureComponents.EntrySet.Controls.ButtonBase).Text.ToUpper = "2 ZEILEN" Then
                    strLayoutRegistry = FBGetProgrammParameter("LAYOUT_KATEGORIE_UPLOAD_VORGABE2", FBProgramParameterType.STRING, "APPPARAMETER", Nothing)
                Else
                    strLayoutRegistry = FBGetProgrammParameter("LAYOUT_KATEGORIE_UPLOAD_VORGABE1", FBProgramParameterType.STRING, "APPPARAMETER", Nothing)
                End If

            Case EinstFormluarAufrufName.HERSTELLERUPLOAD

                If CType(sender, PureComponents.EntrySet.Controls.ButtonBase).Text.ToUpper = "2 ZEILEN" Then
                    strLayoutRegistry = FBGetProgrammParameter("LAYOUT_HERSTELLER_UPLOAD_VORGABE2", FBProgramParameterType.STRING, "APPPARAMETER", Nothing)
                Else
                    strLayoutRegistry = FBGetProgrammParameter("LAYOUT_HERSTELLER_UPLOAD_VORGABE1", FBProgramParameterType.STRING, "APPPARAMETER", Nothing)
                End If

            Case EinstFormluarAufrufName.ADRESSEUPLOAD
                If CType(sender, PureComponents.EntrySet.Controls.ButtonBase).Text.ToUpper = "2 ZEILEN" Then
                    strLayoutRegistry = FBGetProgrammParameter("LAYOUT_ADRESSE_UPLOAD_VORGABE2", FBProgramParameterType.STRING, "APPPARAMETER", Nothing)
                Else
                    strLayoutRegistry = FBGetProgrammParameter("LAYOUT_ADRESSE_UPLOAD_VORGABE1", FBProgramParameterType.STRING, "APPPARAMETER", Nothing)
                End If

            Case EinstFormluarAufrufName.ADRESSEDOWNLOAD
                If CType(sender, PureComponents.EntrySet.Controls.ButtonBase).Text.ToUpper = "2 ZEILEN" Then
                    strLayoutRegistry = FBGetProgrammParameter("LAYOUT_ADRESSE_DOWNLOAD_VORGABE2", FBProgramParameterType.STRING, "APPPARAMETER", Nothing)
                Else
                    strLayoutRegistry = FBGetProgrammParameter("LAYOUT_ADRESSE_DOWNLOAD_VORGABE1", FBProgramParameterType.STRING, "APPPARAMETER", Nothing)
                End If

            Case EinstFormluarAufrufName.VORGANGDOWNLOAD
                If CType(sender, PureComponents.EntrySet.Controls.ButtonBase).Text.ToUpper = "2 ZEILEN" Then
                    strLayoutRegistry = FBGetProgrammParameter("LAYOUT_VORGANG_DOWNLOAD_VORGABE2", FBProgramParameterType.STRING, "APPPARAMETER", Nothing)
                Else
                    strLayoutRegistry = FBGetProgrammParameter("LAYOUT_VORGANG_DOWNLOAD_VORGABE1", FBProgramParameterType.STRING, "APPPARAMETER", Nothing)
                End If

            Case EinstFormluarAufrufName.VORGANGPOSITIONDOWNLOAD
                If CType(sender, PureComponents.EntrySet.Controls.ButtonBase).Text.ToUpper = "2 ZEILEN" Then
                    strLayoutRegistry = FBGetProgrammParameter("LAYOUT_VORGANGPOSITION_DOWNLOAD_VORGABE2", FBProgramParameterType.STRING, "APPPARAMETER", Nothing)
                Else
                    strLayoutRegistry = FBGetProgrammParameter("LAYOUT_VORGANGPOSITION_DOWNLOAD_VORGABE1", FBProgramParameterType.STRING, "APPPARAMETER", Nothing)
                End If

            Case Else
                MessageBox.Show("Kein 'EinstFormName' hinterlegt")

        End Select

        ' An empty result leaves the current layout untouched; this happens when no default is
        ' stored or when EinstFormName matched no case.
        If strLayoutRegistry <> "" Then
            LightGrid_LoadColumnLayoutOrder(DGVFelder, strLayoutRegistry)
        End If


    End Sub


End Class
