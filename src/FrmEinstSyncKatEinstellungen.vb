''' <summary>
''' Lets the user choose between classic and backend category maintenance and, in backend mode,
''' prepares the shop's MySQL category data for it. The backend path checks that the category custom
''' field exists, that every category has a Kategorienummer and that none is duplicated. Missing
''' numbers are filled by SQL, counting up from the shop's highest number. Reloading the category
''' tree starts that fill when a node lacks a number, and the fill reruns the backend check, so
''' FuellenLaeuft keeps this from looping. Two bulk routines write each article's category numbers,
''' comma-separated, into the chosen selection field and keep its last-change date.
''' </summary>
Public Class FrmEinstSyncKatEinstellungen

    ''' <summary>
    ''' Set only while the fill routine reruns the backend check. PopulateTreeView reads it so that
    ''' the tree reload inside that rerun does not start a second fill.
    ''' </summary>
    Private FuellenLaeuft As Boolean = False
    ''' <summary>
    ''' Collects, across the recursive PopulateTreeView calls of one tree load, whether any row
    ''' lacked a number. Only the top-level call reads and resets it.
    ''' </summary>
    Private KatNrFehlt As Boolean = False

    Private Sub FrmEinstSyncKatEinstellungen_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        ' Empty values get defaults before writing: CLASSIC for the mode and ????? for the field
        ' key. ????? is the same key the placeholder combo entry maps to.
        If TxtKatPflege.Text = "" Then TxtKatPflege.Text = "CLASSIC"
        If TxtArtikel_KatSelFeld.Text = "" Then TxtArtikel_KatSelFeld.Text = "?????"
        ' Counterpart of the Pure_Formularfelder_Laden call in the Shown handler, which passes the
        ' same APPPARAMETER argument.
        Pure_Formularfelder_Schreiben(Me, "APPPARAMETER", Nothing, Nothing)
    End Sub

    ''' <summary>
    ''' Runs the full backend check and paints each step's button green or pink. It is also reached
    ''' by PerformClick from Shown, the create and duplicate buttons, and the end of the fill
    ''' routine. The steps are ordered: numbers are checked only when the custom field exists, and
    ''' duplicates only when no category lacks a number.
    ''' </summary>
    Private Sub RadKatPflege_backend_Click(sender As Object, e As EventArgs) Handles RadKatPflege_backend.Click
        Dim x As Integer = 0

        ' The cursor is reset at Fertig, and also just before the duplicate message so that the
        ' dialog does not appear with a wait cursor.
        Cursor.Current = Cursors.WaitCursor
        TxtKatPflege.Text = "BACKEND"
        RadKatPflege_backend.Checked = True
        RadKatPflege_classic.Checked = False
        ' Enables all step controls first; the branches below then disable the ones that do not
        ' apply.
        FelderAktivieren(True)

        ' Prüfen, ob die Feldinhalte schon gefüllt sind - wenn NEIN, dann hinweisen und anbieten bzw. die Felder automatisch ausfüllen.

        'Prüfen, ob es Doppelte KatNr gibt
        CmdKatFelderDoppelt.Enabled = False
        CmdKatFelderFüllen.Enabled = False
        ComboArtikel_KatSelFeld.Enabled = True
        LblArtikel_KatSelFeld.Enabled = True
        ' Every later step depends on this custom field. Without it, all other steps are disabled
        ' and marked FEHLER!.
        If Not (Shopware6_Zusatzfeld_Vorhanden("CS_SC6_KatNr", "Kategorienummer", "category")) Then
            CmdKatFelderAnlegen.Text = "ANLEGEN"
            CmdKatFelderAnlegen.BackColor = Color.LightPink
            CmdKatFelderAnlegen.Enabled = True
            LblKatFelderAnlegen.Text = "Die notwendigen Zusatzfelder im Shopware Backend existieren nicht - bitte anlegen."
            CmdKatFelderFüllen.Enabled = False
            CmdKatFelderFüllen.Text = "FEHLER!"
            LblKatFelderFüllen.Text = "Legen Sie zunächst die notwendigen Zusatzfelder an!"
            CmdKatFelderDoppelt.Enabled = False
            CmdKatFelderDoppelt.Text = "FEHLER!"
            LblCmdKatFelderDoppelt.Text = "Prüfen Sie zunächst die Zusatzfelder und die Kategorienummern."
            CmdKategoriebaumAktualisieren.Enabled = False
        Else
            CmdKatFelderAnlegen.Text = "angelegt"
            CmdKatFelderAnlegen.BackColor = Color.LightGreen
            CmdKatFelderAnlegen.Enabled = False
            CmdKategoriebaumAktualisieren.Enabled = True
            ' Loading the tree may itself start the fill routine through PopulateTreeView, and the
            ' fill ends by clicking this handler again. The checks below can therefore run on
            ' numbers that were just written.
            CmdKategoriebaumAktualisieren.PerformClick()
            LblKatFelderAnlegen.Text = "Die notwendigen Zusatzfelder im Shopware Backend sind vorhanden."
            CmdKatFelderFüllen.Enabled = True
            ' A non-empty list means some categories have no number. The fill routine reads the
            ' entries of the same check as category IDs.
            If Kategorien_KatNr_vorhanden_Check(True).Count > 0 Then
                CmdKatFelderFüllen.Enabled = True
                CmdKatFelderFüllen.BackColor = Color.LightPink
                CmdKatFelderFüllen.Text = "füllen"
                LblKatFelderFüllen.Text = "Es gibt Kategorien im Shop, die keine Kategorienummer im Zusatzfeld hinterlegt haben. (Siehe Protokoll)"
            Else
                CmdKatFelderFüllen.Enabled = False
                CmdKatFelderFüllen.BackColor = Color.LightGreen
                CmdKatFelderFüllen.Text = "geprüft"
                LblKatFelderFüllen.Text = "Es gibt keine Kategorie, die nicht auch eine Kategorienummer hinterlegt hat."
                'Prüfen auf Doppelte KAtNr 
                CmdKatFelderDoppelt.Enabled = True
                CmdKatFelderDoppelt.Text = "prüfen"
                LblCmdKatFelderDoppelt.Text = "prüfen, ob es eine Kategorienummer doppelt gibt."
                ' Each entry is one message line. An entry starting with 999999 signals that the
                ' check itself failed.
                Dim Fehler As List(Of String) = Kategorien_Doppelte_KatNr()
                If Fehler.Count = 0 Then
                    CmdKatFelderDoppelt.Enabled = False
                    CmdKatFelderDoppelt.Text = "OK"
                    CmdDoppelteFehler.Visible = False
                    CmdKatFelderDoppelt.BackColor = Color.LightGreen
                    LblCmdKatFelderDoppelt.Text = "Keine doppelt vergebenen Kategorienummern gefunden."
                Else
                    Dim TextMessage As String = "Es gibt ein Problem mit folgenden Kategorien:" & vbNewLine
                    For Each Fehlerdetail As String In Fehler
                        ' On a failed check the remaining entries are not shown. GoTo Fertig skips
                        ' the pink marking and goes straight to the cursor reset and
                        ' ArtZuKatCheck.
                        If Fehlerdetail.StartsWith("999999") Then
                            MessageBox.Show("Es gab einen Fehler beim Prüfen, ob es doppelte Kategorienummern im Shop gibt - Protokoll anschauen!")
                            GoTo Fertig
                        End If
                        x += 1
                        TextMessage &= vbNewLine & Fehlerdetail
                        ' The message lists at most eight entries: with 20 duplicates, entries 1
                        ' to 8 appear, followed by the extra line.
                        If x = 8 Then
                            TextMessage &= vbNewLine & "... und noch einige mehr..."
                            Exit For
                        End If
                    Next
                    ' This button opens the full duplicate list through CmdDoppelteFehler_Click.
                    CmdDoppelteFehler.Visible = True
                    CmdKatFelderDoppelt.BackColor = Color.LightPink
                    Cursor.Current = Cursors.Default
                    MessageBox.Show(TextMessage)
                End If
            End If

        End If
Fertig:
        Cursor.Current = Cursors.Default
        ' Runs last, so the tree and selection controls follow the mode and the checkbox after the
        ' step buttons were set.
        ArtZuKatCheck()
    End Sub

    ''' <summary>
    ''' Switching to classic disables the step controls. Through ArtZuKatCheck it also unchecks and
    ''' disables the deactivation checkbox.
    ''' </summary>
    Private Sub RadKatPflege_classic_Click(sender As Object, e As EventArgs) Handles RadKatPflege_classic.Click
        TxtKatPflege.Text = "CLASSIC"
        RadKatPflege_backend.Checked = False
        RadKatPflege_classic.Checked = True
        FelderAktivieren(False)
        ArtZuKatCheck()
    End Sub

    Private Sub FrmEinstSyncKatEinstellungen_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        If Not IsIde() Then
            ' Outside the IDE the two text boxes shrink to zero size. They stay on the form and
            ' keep holding the mode and the field key.
            TxtKatPflege.Size = New Size(0, 0)
            TxtArtikel_KatSelFeld.Size = New Size(0, 0)
        End If
        Pure_Formularfelder_Laden(Me, "APPPARAMETER", Nothing, Nothing)
        Dim SelFeldName As String
        ComboArtikel_KatSelFeld.Items.Clear()
        ' Index 0 is the placeholder. Its text before the dash, ?????, matches the default key.
        ComboArtikel_KatSelFeld.Items.Add("????? - KEIN FELD AUSGEWÄHLT!")
        ' Füllen der Dropdown`s
        For Each BPSelFeldKvP As DictionaryEntry In BPSelFeldArtikel
            ' Daten des Zusatzfeldes aus dem Dictionary übernehmen
            BPSelFeld = BPSelFeldKvP.Value
            ' Only WideString selection fields are listed, because the bulk routines write
            ' comma-separated text into the chosen one. Entries look like SEL3 - Fieldinfo.
            If BPSelFeld.Fieldtype = "WideString" Then
                ' Suchschlüssel für dieses Feld = Key in der Struktur
                SelFeldName = "SEL" & BPSelFeld.SelNumber & " - " & BPSelFeld.Fieldinfo
                ComboArtikel_KatSelFeld.Items.Add(SelFeldName)
            End If
        Next


        If TxtArtikel_KatSelFeld.Text = "" Then TxtArtikel_KatSelFeld.Text = "?????"
        Dim Suchtext As String = Trim(TxtArtikel_KatSelFeld.Text)
        ' Compares the stored key with the text before the first dash, so SEL3 - Farbe gives SEL3.
        ' An entry without a dash makes InStr return 0, and Strings.Left then throws on length -1;
        ' the empty Catch skips that entry. If nothing matches, no item is selected.
        For i = 0 To ComboArtikel_KatSelFeld.Items.Count - 1
            Try
                If Trim(Strings.Left(ComboArtikel_KatSelFeld.Items.Item(i).ToString, InStr(ComboArtikel_KatSelFeld.Items.Item(i).ToString, "-") - 1)) = Suchtext Then
                    ComboArtikel_KatSelFeld.SelectedIndex = i
                    Exit For
                End If
            Catch w As Exception

            End Try
        Next

        ' PerformClick runs the full mode handler. Opening the form in backend mode therefore runs
        ' all shop checks and may start the fill.
        Select Case TxtKatPflege.Text
            Case "BACKEND"
                RadKatPflege_backend.PerformClick()
            Case Else
                RadKatPflege_classic.PerformClick()
        End Select

        ArtZuKatCheck()
    End Sub

    ''' <summary>
    ''' Sets the tree, combo, progress bar and export controls from the mode and the deactivation
    ''' checkbox. In backend mode the first block enables everything, and the second block disables
    ''' all but the checkbox when it is checked. The tree refresh button also needs
    ''' CmdKatFelderAnlegen disabled, which happens once the custom field exists.
    ''' </summary>
    Public Sub ArtZuKatCheck()

        If TxtKatPflege.Text = "BACKEND" Then
            ChkArtikelZuKategoriezuweisung_Deaktivieren.Enabled = True
            ComboArtikel_KatSelFeld.Enabled = True
            TVSW6Kategorien.Enabled = True
            CmdKategoriebaumAktualisieren.Enabled = True
            CmdTreeviewToText.Enabled = True
            ComboArtikel_KatSelFeld.Enabled = Not ChkArtikelZuKategoriezuweisung_Deaktivieren.Checked
            PBarFortschritt.Enabled = Not ChkArtikelZuKategoriezuweisung_Deaktivieren.Checked
            CmdKategoriebaumAktualisieren.Enabled = Not ChkArtikelZuKategoriezuweisung_Deaktivieren.Checked AndAlso Not CmdKatFelderAnlegen.Enabled
            TVSW6Kategorien.Enabled = Not ChkArtikelZuKategoriezuweisung_Deaktivieren.Checked
            CmdTreeviewToText.Enabled = Not ChkArtikelZuKategoriezuweisung_Deaktivieren.Checked
        Else
            ' Classic mode also unchecks the checkbox, so returning to backend mode starts with
            ' all tree controls enabled.
            ChkArtikelZuKategoriezuweisung_Deaktivieren.Enabled = False
            ChkArtikelZuKategoriezuweisung_Deaktivieren.Checked = False
            ComboArtikel_KatSelFeld.Enabled = False
            TVSW6Kategorien.Enabled = False
            CmdKategoriebaumAktualisieren.Enabled = False
            ComboArtikel_KatSelFeld.Enabled = False
            PBarFortschritt.Enabled = False
            CmdKategoriebaumAktualisieren.Enabled = False
            TVSW6Kategorien.Enabled = False
            CmdTreeviewToText.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Enables or disables the step buttons, their labels and the combo. Disabling also hides the
    ''' duplicate-detail button, which only the backend check shows again.
    ''' </summary>
    Public Sub FelderAktivieren(Aktiv As Boolean)
        ' Artikelfelder aktivieren/deaktvieren
        CmdKatFelderAnlegen.Enabled = Aktiv
        LblKatFelderAnlegen.Enabled = Aktiv
        CmdKatFelderFüllen.Enabled = Aktiv
        LblKatFelderFüllen.Enabled = Aktiv
        CmdKatFelderDoppelt.Enabled = Aktiv
        LblCmdKatFelderDoppelt.Enabled = Aktiv
        ComboArtikel_KatSelFeld.Enabled = Aktiv
        LblArtikel_KatSelFeld.Enabled = Aktiv
        If Not Aktiv Then CmdDoppelteFehler.Visible = False
    End Sub

    ''' <summary>
    ''' An empty return text means success. The handler then reruns the backend check, which now
    ''' finds the field and moves on to numbering. Any other text is shown as the error, and the
    ''' button stays enabled for another try.
    ''' </summary>
    Private Sub CmdKatFelderAnlegen_Click(sender As Object, e As EventArgs) Handles CmdKatFelderAnlegen.Click
        Dim ergText As String = Shopware6_Zusatzfeld_Anlegen("CS_SC6_KatNr", "Kategorienummer", "category")
        If ergText = "" Then
            CmdKatFelderAnlegen.BackColor = Color.LightGreen
            CmdKatFelderAnlegen.Enabled = False
            LblKatFelderAnlegen.Text = "Die notwendigen Zusatzfelder im Shopware Backend sind vorhanden."
            MessageBox.Show("Das notwendige Zusatzfeld wurden angelegt.")
            RadKatPflege_backend.PerformClick()
        Else
            CmdKatFelderAnlegen.BackColor = Color.LightPink
            CmdKatFelderAnlegen.Enabled = True
            LblKatFelderAnlegen.Text = "Die notwendigen Zusatzfelder im Shopware Backend konnten nicht angelegt werden."
            MessageBox.Show(ergText, "FEHLER", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End If
    End Sub

    ''' <summary>
    ''' Gives consecutive numbers to categories whose main-language translation lacks one, starting
    ''' above the shop's highest number. It always ends by rerunning the backend check with
    ''' FuellenLaeuft set, even when there is nothing to fill or the maximum query fails.
    ''' </summary>
    Private Sub CmdKatFelderFüllen_Click(sender As Object, e As EventArgs) Handles CmdKatFelderFüllen.Click
        Dim x As Integer
        Dim ShCID As String
        Dim ShKatNr As String
        Dim intShopKatNr As Integer = 0
        Dim sql As String


        Protokoll.WriteEntry("Kategoriefelder füllen wurde aufgerufen.", 999)
        ' Each entry must be a 32-character hex category ID followed by a dash at position 33.
        ' Other entries are logged and skipped below.
        Dim KeineZusatzFelder As List(Of String) = Kategorien_KatNr_vorhanden_Check(False)
        If KeineZusatzFelder.Count = 0 Then
            CmdKatFelderFüllen.Enabled = False
            CmdKatFelderFüllen.BackColor = Color.LightGreen
            CmdKatFelderFüllen.Text = "geprüft"
            Meldung = "Es gibt keine Kategorie, die nicht auch eine Kategorienummer hinterlegt hat."
            LblKatFelderFüllen.Text = Meldung
            Protokoll.WriteEntry(Meldung, 10)
            GoTo Fertig
        End If

        ' The main language ID is loaded only when HauptspracheID is empty, then reused. The
        ' updates below touch only translations of that language.
        If HauptspracheID = "" Then HauptspracheID = FBGetProgrammParameter("HauptspracheID", FBProgramParameterType.STRING, "APPPARAMETER", Nothing).ToString
        ' Die Höchste Kategorienummer ermitteln
        sql = "SELECT MAX(CAST(JSON_UNQUOTE(JSON_EXTRACT(category_translation.custom_fields, '$.Kategorienummer')) AS UNSIGNED)) AS MaxShopKatNr"
        ' The maximum is taken over the translations of every language, and only over values that
        ' cast to a positive integer.
        sql &= " FROM category_translation"
        sql &= " WHERE CAST(JSON_UNQUOTE(JSON_EXTRACT(category_translation.custom_fields, '$.Kategorienummer')) AS UNSIGNED) > 0;"
        Protokoll.WriteEntry("Höchste Kategorienummer finden: " & sql, 10)
        Try
            ' Numbering continues after the maximum: if 41 is the highest, the first category gets
            ' 42 and the next 43. A failing query sets 0, reports the error and skips all updates.
            intShopKatNr = CInt(MySQLGetLongVALUE(sql)) + 1
        Catch ex As Exception
            intShopKatNr = 0
            Meldung = "Es gab einen Fehler: " & ex.Message & " SQLAbfrage" & vbNewLine & sql
            Protokoll.WriteErrorEntry(Meldung)
            MessageBox.Show(Meldung)
            GoTo Fertig
        End Try
        Protokoll.WriteEntry("Die höchste erkannte Kategorienummer aus dem Shop ist die: " & intShopKatNr.ToString, 10)

        For Each ShCID In KeineZusatzFelder
            If ShCID.Length < 32 Then
                Protokoll.WriteEntry("Die ausgelesene ID eines fehlerhaften Datensatzes ist kürzer als 32 Zeichen - das kann es nicht geben." & ShCID, 999)
                Continue For
            End If
            If Mid(ShCID, 33, 1) <> "-" Then
                Protokoll.WriteErrorEntry("in der ausgelesenen Kategorie-ID ist kein Bindestrich enthalten - das kann es nicht geben." & ShCID)
                Continue For
            End If
            ' ShCID is cut to its 32 hex characters, so that unhex() yields the binary category
            ' id.
            ShKatNr = Strings.Left(ShCID, 32)
            ShCID = ShKatNr
            ShKatNr = Mid(ShKatNr, 32)
            Try
                Dim intKatNrT As Integer = CInt(ShKatNr)
            Catch ex As Exception
            End Try
            ' x is this category's number. The counter moves on whatever the updates return,
            ' because their results are not checked.
            x = intShopKatNr
            intShopKatNr += 1

            ' JSON_INSERT adds the key only when it is missing, and IFNULL turns a NULL
            ' custom_fields into an empty object. The following JSON_SET overwrites an existing
            ' value. Together they store x whether the key was absent or present, or custom_fields
            ' was NULL.
            sql = "UPDATE category_translation SET category_translation.custom_fields = JSON_INSERT(IFNULL(category_translation.custom_fields, ""{}""), '$.Kategorienummer', " & x.ToString & ")  where category_translation.category_id =unhex('" & ShCID & "') and category_translation.language_id=unhex('" & HauptspracheID & "');"
            MySQLExecuteSQLNonQuery(sql, False)
            sql = "UPDATE category_translation SET category_translation.custom_fields = JSON_SET(category_translation.custom_fields, '$.Kategorienummer', " & x.ToString & ")  where category_translation.category_id =unhex('" & ShCID & "') and category_translation.language_id=unhex('" & HauptspracheID & "');"
            MySQLExecuteSQLNonQuery(sql, False)
        Next

Fertig:
        ' FuellenLaeuft is set for the rerun so that its tree reload does not call this routine
        ' again. Finally clears the flag even if the rerun throws.
        FuellenLaeuft = True
        Try
            RadKatPflege_backend.PerformClick()
        Finally
            FuellenLaeuft = False
        End Try

    End Sub


    ''' <summary>
    ''' Stores the text before the first space, so SEL3 - Farbe becomes SEL3 and the placeholder
    ''' becomes ?????. The bulk routines write to the field named by this text.
    ''' </summary>
    Private Sub ComboArtikel_KatSelFeld_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ComboArtikel_KatSelFeld.SelectedIndexChanged
        TxtArtikel_KatSelFeld.Text = Strings.Left(ComboArtikel_KatSelFeld.Text, InStr(ComboArtikel_KatSelFeld.Text, " ")).Trim
    End Sub

    ''' <summary>
    ''' Rechecking duplicates reruns the whole backend check, because the duplicate test is part of
    ''' that check.
    ''' </summary>
    Private Sub CmdKatFelderDoppelt_Click(sender As Object, e As EventArgs) Handles CmdKatFelderDoppelt.Click
        RadKatPflege_backend.PerformClick()
    End Sub

    ''' <summary>
    ''' Fills the Relationen table with categories that share a number, then opens FrmRelationen.
    ''' </summary>
    Private Sub CmdDoppelteFehler_Click(sender As Object, e As EventArgs) Handles CmdDoppelteFehler.Click
        Dim Titel As String
        Dim sql As String
        Dim Anzahl As Integer

        Try
            ' Any error from closing the form is ignored.
            FrmRelationen.Close()
        Catch ex As Exception

        End Try
        Titel = "Bei diesen Kategorien wurden doppelte Kategorienummern gefunden - bitte über das Backend korrigieren!"
        ' The inner query t2 groups the translation rows of every language by number and keeps
        ' numbers counted more than once; t1 pairs each translation name with its number. Rows
        ' without a number never join, since NULL does not equal NULL. Anzahl counts translation
        ' rows, so number 7 on two rows lists both names with Anzahl 2.
        sql = "SELECT  Kategoriename,Anzahl,Kategorienummer"
        sql &= " from (select `name` AS Kategoriename,json_extract(category_translation.custom_fields,'$.Kategorienummer') as dup_v"
        sql &= " from category_translation) t1 "
        sql &= " join"
        sql &= " (select count(category_id) Anzahl, json_extract(category_translation.custom_fields,'$.Kategorienummer') as Kategorienummer"
        sql &= " from category_translation  "
        sql &= " group by json_extract(category_translation.custom_fields,'$.Kategorienummer') "
        sql &= " having Anzahl>1) t2"
        sql &= " on t1.dup_v=t2.Kategorienummer order BY kategorienummer"

        ' The old table is disposed before it is refilled under the same name.
        If Not IsNothing(MySQLDataset.Tables("Relationen")) Then MySQLDataset.Tables("Relationen").Dispose()
        MySQLFillDataset("Relationen", 350, "", sql, "")

        ' A missing table and a table with no rows end with the same message. A failing Rows.Count
        ' also counts as zero.
        If IsNothing(MySQLDataset.Tables("Relationen")) Then
            MessageBox.Show("Kann keine Einträge finden.")
            Exit Sub
        End If
        Try
            Anzahl = MySQLDataset.Tables("Relationen").Rows.Count
        Catch ex As Exception
            Anzahl = 0
        End Try
        If Anzahl = 0 Then
            MessageBox.Show("Kann keine Einträge finden.")
            Exit Sub
        End If
        ' Anzeige der Relationen-Ansicht
        FrmRelationen.Show()
        Try
            ' The window opens at the main form's left edge, 100 pixels below its top. Positioning
            ' errors are ignored.
            FrmRelationen.Left = FrmHauptForm.Left
            FrmRelationen.Top = FrmHauptForm.Top + 100
            If Titel.Length > 0 Then FrmRelationen.Text = Titel
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Reloads the tree from all categories together with their main-language translation. IDs come
    ''' back as hex text, so child rows can be matched to parent rows by string.
    ''' </summary>
    Private Sub CmdKategoriebaumAktualisieren_Click(sender As Object, e As EventArgs) Handles CmdKategoriebaumAktualisieren.Click
        If HauptspracheID = "" Then HauptspracheID = FBGetProgrammParameter("HauptspracheID", FBProgramParameterType.STRING, "APPPARAMETER", Nothing).ToString
        Dim sql As String = "SELECT"
        sql &= " HEX(`category`.`id`) AS id,"
        sql &= "  HEX(`category`.`parent_id`) AS parentid,"
        sql &= "  `category_translation`.`name`,"
        sql &= "  json_extract(`category_translation`.`custom_fields`,'$.Kategorienummer') AS KatNr"
        sql &= " FROM"
        sql &= "   `category`"
        sql &= "   INNER JOIN `category_translation` ON (`category`.`id` = `category_translation`.`category_id`) WHERE language_id=UNHEX('" & HauptspracheID & "')  "
        ' The tree is built from the roots. The top-level call passes the empty string, which is
        ' also the default StringNOTDBNull is given for parentid.
        MySQLFillDataset("category", 14, "", sql, "")
        ' Die TreeView löschen
        TVSW6Kategorien.Nodes.Clear()
        ' Die TreeView befüllen
        PopulateTreeView(TVSW6Kategorien.Nodes, "", MySQLDataset.Tables("category"))
    End Sub

    ''' <summary>
    ''' Adds under parentNode every row whose parent id equals parentID, then recurses into each new
    ''' node with that row's id; each level scans the whole table again. Node keys are the hex ids.
    ''' The text is the number in brackets plus the name, such as (12) Schuhe, or () Schuhe when no
    ''' number is set.
    ''' </summary>
    Sub PopulateTreeView(ByVal parentNode As TreeNodeCollection, ByVal parentID As String, Kateorietabelle As DataTable)
        Dim lngcurrent As String
        Dim doppelteKatNr As Boolean = False
        For Each r As DataRow In Kateorietabelle.Rows
            lngcurrent = StringNOTDBNull(r("id"), "")
            Dim lngparent As String = StringNOTDBNull(r("parentid"), "")
            If lngparent = parentID Then
                ' Add the node to the TreeView
                Dim name As String = r("id").ToString
                Dim KatNr As String = "(" & StringNOTDBNull(r("KatNr"), "") & ") " & r("name").ToString
                If StringNOTDBNull(r("KatNr"), "") = "" Then doppelteKatNr = True
                Dim newNode As TreeNodeCollection = parentNode.Add(name, KatNr).Nodes
                ' Find searches the whole collection by key to reach the node just added. Nodes
                ' without a number turn red and are expanded.
                Dim tNodes() As TreeNode = parentNode.Find(name, True)
                If tNodes.Length > 0 Then
                    If r("KatNr").ToString = "" Then
                        tNodes(0).ForeColor = Color.Red
                        tNodes(0).ExpandAll()
                    Else
                        tNodes(0).ForeColor = Color.Black
                    End If

                End If
                PopulateTreeView(newNode, lngcurrent, Kateorietabelle)
            End If
        Next
        ' If any row in the tree has no number, the fill routine runs once the top level is done. The fill ends by
        ' rerunning the backend check, which reloads this tree.
        If doppelteKatNr Then KatNrFehlt = True
        If parentID = "" Then
            ' KatNrFehlt is reset before the fill so that a later load starts clean. No fill
            ' starts while FuellenLaeuft is set.
            Dim Fuellen As Boolean = KatNrFehlt AndAlso Not FuellenLaeuft
            KatNrFehlt = False
            If Fuellen Then CmdKatFelderFüllen_Click(Me, Nothing)
        End If
    End Sub

    ''' <summary>
    ''' Builds each article's category list from the article's own data, either the fixed ARTKAT
    ''' fields or the assignment table, and overwrites the selected field with it. The SortedSet
    ''' removes repeats and sorts, so categories 7, 3 and 7 become 3,7.
    ''' </summary>
    Private Sub CmdKatÜbertragen_Click(sender As Object, e As EventArgs)
        Dim intKategorie As Integer
        Dim strArtikelnummer As String
        Dim ltzAend As Date
        Dim IntegerHashSet As New SortedSet(Of Integer)
        Dim HökArtikelKat As String = ""
        Meldung = "Mit dieser Funktion haben Sie die Möglichkeit alle bei einem Artikel hinterlegte Kategorien in das ausgewählte Selektionsfeld: " & TxtArtikel_KatSelFeld.Text & " zu übertragen." & vbNewLine
        Meldung &= "Diese Funktion überschreibt alle Werte, die im Zielfeld möglicherweise vorhanden sind und kann somit beliebig oft wiederholt werden." & vbNewLine
        Meldung &= "Das letzte Änderungsdatum des Artikels wird dabei nicht angetastet - somit müssen die Artikel nicht neu hochgeladen werden." & vbNewLine
        Meldung &= "Starten?"


        If MessageBox.Show(Meldung, "übertragen?", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = DialogResult.No Then Exit Sub

        PBarFortschritt.Minimum = 0
        PBarFortschritt.Maximum = BPArtikel.RecordCount
        PBarFortschritt.Value = 0
        PBarFortschritt.Visible = True
        ' The index is selected, any range cancelled and the cursor set to the first record, so
        ' the loop covers every article.
        BPArtikel.Indices("ID").Select()

        If BPArtikel.IsRanged Then BPArtikel.CancelRange()
        BPArtikel.First()

        Do While Not BPArtikel.Eof
            strArtikelnummer = StringNOTDBNull(BPArtikel.Fields("ArtNr").Text, "")
            IntegerHashSet.Clear()

            If BPArtikelKategorie_Fixe_Zuordnung Then
                For i = 1 To BPAnzahl_freigeschalteter_Artikelwebshopkategorien
                    intKategorie = 0
                    Try
                        ' Fixed mode reads ARTKAT1 up to the number of enabled categories. Fields
                        ' that are empty or fail to read give 0 and are skipped.
                        intKategorie = IntegerNotDBNull(BPArtikel.Fields("ARTKAT" & i.ToString).Value, 0)
                    Catch ex As Exception
                        intKategorie = 0
                    End Try
                    If intKategorie = 0 Then Continue For
                    If Not IntegerHashSet.Contains(intKategorie) Then IntegerHashSet.Add(intKategorie)
                Next
            Else

                ' Finds the first assignment for this article number through a one-field key
                ' search on ArtNrZoNr, then reads forward while the number still matches.
                BPArtikelkategorienZO.First()
                BPArtikelkategorienZO.Indices("ArtNrZoNr").Select()
                BPArtikelkategorienZO.SetKey()
                BPArtikelkategorienZO.KeyFieldCount = 1
                BPArtikelkategorienZO.Fields("ArtNr").AsString = strArtikelnummer
                If BPArtikelkategorienZO.GotoKey() Then

                    Do While BPArtikelkategorienZO.Fields("ArtNr").AsString = strArtikelnummer And Not BPArtikelkategorienZO.Eof
                        intKategorie = IntegerNotDBNull(BPArtikelkategorienZO.Fields("ArtKat").Value, 0)
                        ' Prüfen, ob die Kategoriezuordnung bekannt ist
                        If Not IntegerHashSet.Contains(intKategorie) Then IntegerHashSet.Add(intKategorie)
                        BPArtikelkategorienZO.Next()
                    Loop
                End If
            End If
            HökArtikelKat = ""
            For Each Kat As Integer In IntegerHashSet
                HökArtikelKat &= Kat & ","
            Next
            If HökArtikelKat.EndsWith(",") Then HökArtikelKat = Strings.Left(HökArtikelKat, HökArtikelKat.Length - 1)
            ' The last-change date is read before editing and passed back through SetupLtzAendDat
            ' while AutoSetSatzDatum is off. An empty date becomes 1 January 1900.
            ltzAend = DateNOTDBNull(BPArtikel.Fields("LtzAend").Value, #1/1/1900#)
            ' Die neue Artikel-Kategoriezuordnung schreiben

            BPArtikel.Edit()
            BPArtikel.AutoSetSatzDatum = False
            ' An empty set writes an empty string, which clears the field.
            BPArtikel.Fields(TxtArtikel_KatSelFeld.Text).Value = HökArtikelKat
            BPArtikel.SetupLtzAendDat(ltzAend)
            BPArtikel.Post()

            PBarFortschritt.Value += 1
            BPArtikel.Next()
        Loop
        PBarFortschritt.Visible = False
    End Sub

    Private Sub ChkArtikelZuKategoriezuweisung_Deaktivieren_Click(sender As Object, e As EventArgs) Handles ChkArtikelZuKategoriezuweisung_Deaktivieren.Click
        ArtZuKatCheck()
    End Sub

    ''' <summary>
    ''' Writes the current tree to a chosen .txt file. Cancelling the dialog writes nothing.
    ''' </summary>
    Private Sub CmdTreeviewToText_Click(sender As Object, e As EventArgs) Handles CmdTreeviewToText.Click
        Dim saveFileDialog1 As New SaveFileDialog()

        saveFileDialog1.Filter = "Text Files (*.txt)|*.txt"
        saveFileDialog1.DefaultExt = "txt"
        saveFileDialog1.AddExtension = True


        If saveFileDialog1.ShowDialog() = DialogResult.OK Then
            CS_ExportTreeViewToTextFile(TVSW6Kategorien, saveFileDialog1.FileName)
            MessageBox.Show("TreeView exportiert!")
        End If
    End Sub

    ''' <summary>
    ''' Takes the article-to-category links from the shop instead. It first maps each category's hex
    ''' id to its main-language number, then writes, for each article, the numbers of its linked
    ''' categories. Categories without a number are left out, and articles with no links get an
    ''' empty field.
    ''' </summary>
    Private Sub CmdKatÜbernehmen_Click(sender As Object, e As EventArgs) Handles CmdKatÜbernehmen.Click
        Dim sql As String
        Dim ShCID As String
        Dim shNr As Integer
        Dim SP6Cat As New Hashtable
        Dim strArtikelnummer As String
        Dim ContentPosn As String
        Dim ContentPosnR() As DataRow
        Dim ltzAend As Date

        Meldung = "Diese Funktion geht alle Artikel im büro+ durch." & vbNewLine
        Meldung &= "Im ausgewählten Selektionsfeld beim Artikel wird die Artikelkategoriezuordnung hinterlegt, wie sie aktuell im Shop ist." & vbNewLine
        Meldung &= "Alle bisherigen Kategoriezuordnungen, die evtl. beim Artikel in diesem Selektionsfeld hinterlegt sind werden dabei überschrieben." & vbNewLine
        Meldung &= "Der Vorgang kann nicht abgebrochen werden - könnte aber beliebig oft wiederholt werden." & vbNewLine
        Meldung &= "Nochmals der Hinweis: Die Zuweisung zwischen Artikel und Kategorie wird aus dem Shop einmalig eingelesen." & vbNewLine
        Meldung &= "Soll der Vorgang gestartet werden?"

        If (MessageBox.Show(Meldung, "Artikel zu Kategorien zuweisen?", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = DialogResult.Yes) Then
            If HauptspracheID = "" Then HauptspracheID = FBGetProgrammParameter("HauptspracheID", FBProgramParameterType.STRING, "APPPARAMETER", Nothing).ToString
            sql = "Select "
            sql &= " Hex(`category`.`id`) As id,"
            sql &= " json_extract(`category_translation`.`custom_fields`,'$.Kategorienummer') AS KatNr"
            sql &= " FROM"
            sql &= " `category`"
            sql &= " INNER Join `category_translation` ON (`category`.`id` = `category_translation`.`category_id`) WHERE language_id=UNHEX('" & HauptspracheID & "')  "
            MySQLFillDataset("category", 14, "", sql, "")
            SP6Cat.Clear()
            For Each r As DataRow In MySQLDataset.Tables("category").Rows
                ShCID = r("id").ToString
                shNr = IntegerNotDBNull(r("KatNr"), 0)
                ' Only nonzero numbers enter the map, so a category whose number is missing or
                ' zero never appears in the result.
                If shNr <> 0 Then SP6Cat.Add(ShCID, shNr)
            Next
            ' The map now holds everything needed, so the category rows are cleared.
            MySQLDataset.Tables("category").Clear()

            If BPArtikel.IsRanged Then BPArtikel.CancelRange()
            BPArtikel.Indices("ID").Select()
            BPArtikel.First()

            PBarFortschritt.Value = 0
            PBarFortschritt.Minimum = 0
            ' The maximum is one above the record count, and a failing increment is ignored, so
            ' the progress bar cannot stop the loop.
            PBarFortschritt.Maximum = BPArtikel.RecordCount + 1
            PBarFortschritt.Visible = True
            ' All product-category links are loaded once and then filtered per article in memory.
            sql = "SELECT product.product_number,hex(product_category.category_id) as CatID FROM product INNER JOIN product_category ON (product.id = product_category.product_id)"
            MySQLFillDataset("ArtKat", 19, "", sql, "")
            While Not BPArtikel.Eof
                ContentPosn = ""
                strArtikelnummer = StringNOTDBNull(BPArtikel.Fields("ArtNr").Text, "")
                ' Single quotes are doubled so that article numbers containing ' do not break the
                ' DataTable filter.
                ContentPosnR = MySQLDataset.Tables("ArtKat").Select("product_number = '" & strArtikelnummer.Replace("'", "''") & "'")
                If ContentPosnR.Length Then
                    For Each dr As DataRow In ContentPosnR
                        ' Numbers follow the order of the link rows and are not sorted. Links to
                        ' categories numbered 12 and 5 give 12,5.
                        If SP6Cat.ContainsKey(dr("CatID").ToString) Then ContentPosn &= SP6Cat.Item(dr("CatID").ToString).ToString & ","
                    Next
                    If ContentPosn.EndsWith(",") Then ContentPosn = ContentPosn.Substring(0, ContentPosn.Length - 1)
                End If

                ltzAend = DateNOTDBNull(BPArtikel.Fields("LtzAend").Value, #1/1/1900#)
                ' BPArtikel überschreiben
                BPArtikel.Edit()
                BPArtikel.AutoSetSatzDatum = False
                BPArtikel.Fields(TxtArtikel_KatSelFeld.Text).Text = ContentPosn
                BPArtikel.SetupLtzAendDat(ltzAend)
                BPArtikel.Post()

                BPArtikel.Next()
                Try
                    PBarFortschritt.Value += 1
                Catch ex As Exception

                End Try

            End While
            MessageBox.Show("Alles abgearbeitet.")
            PBarFortschritt.Visible = False
        End If
    End Sub

End Class
