' A settings dialog for the Shopware 6 sync that shows and edits the Crypto-ID prefix, the main
' language ID, the main currency ID and the detected Shopware version. On Shown, stored field
' values are loaded under "APPPARAMETER", the version is read, and the language and currency
' combos are filled from the shop database; only then does Comboseleintragen match the loaded IDs
' against the combo items, so that order matters. Each combo entry has the form "hexid - text",
' and whenever a combo selection changes, its hidden text box receives the part before the first
' dash. Those text boxes, not the combos, hold the values written back on FormClosing. Fields that
' already hold a value are locked and can only be unlocked through the confirm-guarded buttons.
Imports Chilkat
Imports PureComponents.EntrySet
Imports System.Data.Common

Public Class FrmEinstSyncAllgemein
    ''' <summary>
    ''' Generates a new Crypto-ID only after the confirmations below. Button2 makes "No" the
    ''' default, so pressing Enter cancels.
    ''' </summary>
    Private Sub CmdCryptoGenerieren_Click(sender As Object, e As EventArgs) Handles CmdCryptoGenerieren.Click
        ' The first warning is only shown when a Crypto-ID already exists; the second confirmation
        ' below is always shown, even for a first-time ID.
        If TxtIDCrypto.Text.Trim <> "" Then
            Meldung = "ACHTUNG !" & vbNewLine
            Meldung = Meldung & "Wenn Sie die CryptoID neu generieren, dann verlieren alle Datensätze, die durch ShopConnectFlex6 im Shopware 6 Shop angelegt wurden ihren Bezug." & vbNewLine
            Meldung = Meldung & "Das betrifft Adressen, Artikel, Kategorien und alles, was irgend wie synchronisiert wurde." & vbNewLine
            Meldung = Meldung & "Sind Sie sicher, dass die Crypto-ID neu generiert werden soll?"
            Dim ANTWORT As MsgBoxResult = MessageBox.Show(Meldung, "ACHTUNG", MessageBoxButtons.YesNo, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button2)
            If ANTWORT = MsgBoxResult.No Then
                Exit Sub
            End If
        End If
        Meldung = "Nochmals die Sicherheitsabfrage!" & vbNewLine
        Meldung = Meldung & "Sind Sie wirklich sicher, dass Sie die Crypto-ID ändern wollen?"
        Dim ANTWORT1 As MsgBoxResult = MessageBox.Show(Meldung, "ACHTUNG", MessageBoxButtons.YesNo, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button2)
        If ANTWORT1 = MsgBoxResult.No Then
            Exit Sub
        End If

        ' The GUID's 32 hex digits lose their dashes and are cut to 19 characters. For example,
        ' 1b4e28ba-2fa1-11d2-883f-0016d3cca427 becomes 1b4e28ba2fa111d2883f0016d3cca427 and then
        ' 1b4e28ba2fa111d2883.
        Dim NeueID As Guid
        NeueID = Guid.NewGuid()
        Dim strID As String
        strID = NeueID.ToString
        strID = Replace(strID, "-", "")
        strID = Microsoft.VisualBasic.Left(strID, 19)
        strID = strID.ToLower
        TxtIDCrypto.Text = strID
        ' Locking the box keeps the new ID from being edited by hand. It is stored together with
        ' the other fields when the form closes.
        TxtIDCrypto.Enabled = False
    End Sub

    Private Sub FrmEinstSyncAllgemein_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        ' Writes the form's field values back under "APPPARAMETER", the same key the Shown handler
        ' loads from, so IDs picked in the combos are stored here.
        Pure_Formularfelder_Schreiben(Me, "APPPARAMETER", Nothing, Nothing)
    End Sub

    Private Sub ComboHauptspracheID_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ComboHauptspracheID.SelectedIndexChanged
        TxtHauptspracheID.Focus()
        Try
            ' Takes the text before the first dash and trims it, so "abc123 - Deutsch,de-DE" gives
            ' "abc123"; the locale's own dash comes after the separator and is ignored. With no
            ' dash, InStr returns 0 and Left gets -1 and throws. The empty Catch then leaves the
            ' text box unchanged.
            TxtHauptspracheID.Text = Trim(Microsoft.VisualBasic.Left(ComboHauptspracheID.Text, InStr(ComboHauptspracheID.Text, "-") - 1))
        Catch ex As Exception

        End Try
    End Sub

    Private Sub ComboHauptwaehrungID_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ComboHauptWaehrungID.SelectedIndexChanged
        TxtHauptWaehrungID.Focus()
        Try
            ' Same extraction as for the language: "def456 - EUR" yields "def456", and an entry
            ' without a dash leaves the text box unchanged.
            TxtHauptWaehrungID.Text = Trim(Microsoft.VisualBasic.Left(ComboHauptWaehrungID.Text, InStr(ComboHauptWaehrungID.Text, "-") - 1))
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Selects the combo entries whose ID part equals the stored IDs, then colours each combo green
    ''' when a match is found and pink otherwise. Setting SelectedIndex fires the
    ''' SelectedIndexChanged handlers above, which write the matched ID back into the text boxes.
    ''' </summary>
    Sub Comboseleintragen()
        Dim strSuche As String = ""
        Dim n As Integer = 0
        Dim blnGefunden As Boolean = False
        strSuche = TxtHauptspracheID.Text.Trim
        If strSuche <> "" Then
            For n = 0 To ComboHauptspracheID.Items.Count - 1
                Try
                    ' Entries without a dash are skipped, so the Left call below never receives a
                    ' negative length for them.
                    If ComboHauptspracheID.Items.Item(n).ToString.Contains("-") = True Then
                        If Trim(Microsoft.VisualBasic.Left(ComboHauptspracheID.Items.Item(n).ToString, InStr(ComboHauptspracheID.Items.Item(n).ToString, "-") - 1)) = strSuche Then
                            ComboHauptspracheID.SelectedIndex = n
                            blnGefunden = True
                            Exit For
                        End If
                    End If
                Catch ex As Exception

                End Try
            Next
        End If

        ' An empty stored language ID skips the search, so the combo also turns pink.
        If blnGefunden = False Then
            ComboHauptspracheID.BackColor = Color.LightPink
        Else
            ComboHauptspracheID.BackColor = Color.LightGreen
        End If

        blnGefunden = False
        strSuche = TxtHauptWaehrungID.Text.Trim
        ' Unlike the language block, the colouring sits inside this If. An empty currency ID
        ' therefore leaves the combo's colour as it was and triggers no EUR fallback.
        If strSuche <> "" Then
            For n = 0 To ComboHauptWaehrungID.Items.Count - 1
                Try
                    If ComboHauptWaehrungID.Items.Item(n).ToString.Contains("-") = True Then
                        If Trim(Microsoft.VisualBasic.Left(ComboHauptWaehrungID.Items.Item(n).ToString, InStr(ComboHauptWaehrungID.Items.Item(n).ToString, "-") - 1)) = strSuche Then
                            ComboHauptWaehrungID.SelectedIndex = n
                            blnGefunden = True
                            Exit For
                        End If
                    End If
                Catch ex As Exception

                End Try
            Next
            ' If the stored currency ID matches no entry, the first EUR entry is selected instead.
            ' Its change handler then overwrites TxtHauptWaehrungID with that entry's ID, and the
            ' combo turns green.
            If blnGefunden = False Then
                For n = 0 To ComboHauptWaehrungID.Items.Count - 1
                    ' Matches the " - iso_code" suffix of the "id - iso_code" entries built in
                    ' FrmEinstSyncAllgemein_Shown.
                    If ComboHauptWaehrungID.Items.Item(n).ToString.ToUpper.Contains(" - EUR") Then
                        ComboHauptWaehrungID.SelectedIndex = n
                        blnGefunden = True
                        Exit For
                    End If
                Next
            End If

            If blnGefunden = False Then
                ComboHauptWaehrungID.BackColor = Color.LightPink
            Else
                ComboHauptWaehrungID.BackColor = Color.LightGreen
            End If
        End If

    End Sub

    Private Sub FrmEinstSyncAllgemein_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        ' Loads the stored field values first, because the locking checks and Comboseleintragen
        ' read TxtIDCrypto, TxtHauptspracheID and TxtHauptWaehrungID.
        Pure_Formularfelder_Laden(Me, "APPPARAMETER", Nothing, Nothing)
        ' Show and Refresh paint the form before the database reads start, and the wait cursor
        ' covers the version query.
        Me.Show()
        Me.Refresh()
        Cursor.Current = Cursors.WaitCursor


        Shopwareversion_einlesen()


        Cursor.Current = Cursors.Default

        LblIDCrypto.Text = "Die eindeutigen ID's, die der Shop für Artikel, Kategorien etc. erfordert werden aus den ID's von büro+ gebildet." & vbNewLine
        LblIDCrypto.Text = LblIDCrypto.Text & "Damit das funktioniert wird eine kryptische Zahlen- / Buchstabenkombination vor die ID gesetzt." & vbNewLine
        LblIDCrypto.Text = LblIDCrypto.Text & "Diese zusammengesetzte ID wird als ID im Shop verwendet." & vbNewLine
        LblIDCrypto.Text = LblIDCrypto.Text & "Hier können Sie die Crypto-ID festlegen - aber ACHTUNG: wenn bereits einmal Daten zum Shop synchronisiert wurden," & vbNewLine
        LblIDCrypto.Text = LblIDCrypto.Text & "dann darf diese ID unter keinen Umständen mehr verändert werden - ansonsten würden alle Datensätze als 'neu' in den Shop gelangen und alle bestehenden Datensätze im Shop gelöscht werden!"

        ' A saved Crypto-ID locks the box, so after that only CmdCryptoGenerieren can replace it.
        If TxtIDCrypto.Text.Trim <> "" Then
            TxtIDCrypto.Enabled = False
        End If


        LblHauptspracheID.Text = "Eine Sprache aus dem Shop muss die Hauptsprache sein." & vbNewLine
        LblHauptspracheID.Text = LblHauptspracheID.Text & "Alle Variablen und Felder, die man im ShopConnectFlex6 zufügen kann haben als Standard diese hier hinterlegte Sprache." & vbNewLine
        LblHauptspracheID.Text = LblHauptspracheID.Text & "Eine einmal eingestellte Sprache sollte nicht wieder verändert werden, weil sonst viele Feldzuweisungen angepasst werden müssen." & vbNewLine
        LblHauptspracheID.Text = LblHauptspracheID.Text & "Üblicherweise ist die Sprache hier: Deutsch" & vbNewLine
        LblHauptspracheID.Text = LblHauptspracheID.Text & "Die Einstellung hier hat keinen Einfluß auf die Mehrsprachigkeit des Shops!"

        ' The zero size hides the text box while it still holds the ID that is saved on closing;
        ' the combo is what the user sees.
        TxtHauptspracheID.Size = New Size(0, 0)
        Dim SQL As String
        SQL = "Select "
        ' Hex() returns uppercase digits, and ToLower in the fill loop below makes them lowercase.
        ' Stored IDs are taken from the combo text, so both sides of the comparison in
        ' Comboseleintragen are lowercase.
        SQL = SQL & " Hex(`language`.`id`) As id, `language`.`name`, `locale`.`code` FROM"
        SQL = SQL & " `language`"
        SQL = SQL & " INNER Join `locale` ON (`language`.`locale_id` = `locale`.`id`)"
        ' Languages whose name contains '!' are left out of the list.
        SQL = SQL & "  where instr(`language`.`name`,'!')=0;"
        MySQLFillDataset("LANGUAGE", 11, "", SQL, "")
        ComboHauptspracheID.Items.Clear()
        If Not IsNothing(MySQLDataset.Tables("LANGUAGE")) Then
            Dim row As DataRow
            For Each row In MySQLDataset.Tables("LANGUAGE").Rows
                Dim Eintrag As String
                ' Builds "hexid - name,code", for example "abc123 - Deutsch,de-DE". DBNull columns
                ' become empty strings.
                Eintrag = StringNOTDBNull(row("ID"), "").ToLower & " - " & StringNOTDBNull(row("name"), "") & "," & StringNOTDBNull(row("code"), "")
                ComboHauptspracheID.Items.Add(Eintrag)
            Next
        End If


        TxtHauptWaehrungID.Size = New Size(0, 0)
        SQL = "Select "
        SQL = SQL & " Hex(`currency`.`id`) As id, `currency`.`iso_code` FROM"
        SQL = SQL & " `currency`;"
        MySQLFillDataset("CURRENCY", 18, "", SQL, "")
        ComboHauptWaehrungID.Items.Clear()
        If Not IsNothing(MySQLDataset.Tables("CURRENCY")) Then
            Dim row As DataRow
            For Each row In MySQLDataset.Tables("CURRENCY").Rows
                Dim Eintrag As String
                ' Builds "hexid - iso_code", for example "def456 - EUR", which is the form the " -
                ' EUR" fallback in Comboseleintragen searches for.
                Eintrag = StringNOTDBNull(row("ID"), "").ToLower & " - " & StringNOTDBNull(row("iso_code"), "")
                ComboHauptWaehrungID.Items.Add(Eintrag)
            Next
        End If

        ' Must run after both lists are filled, since it searches their items.
        Comboseleintragen()

        ' A combo is disabled once its ID is set, including an ID set by the EUR fallback. The two
        ' ändern buttons are the way to enable it again.
        If TxtHauptWaehrungID.Text.Trim <> "" Then
            ComboHauptWaehrungID.Enabled = False
        End If

        If TxtHauptspracheID.Text.Trim <> "" Then
            ComboHauptspracheID.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Re-enables the language combo, asking first only when an ID is already stored. Picking a new
    ''' entry then updates TxtHauptspracheID through the change handler.
    ''' </summary>
    Private Sub CmdHauptspracheIDändern_Click(sender As Object, e As EventArgs) Handles CmdHauptspracheIDändern.Click
        If TxtHauptspracheID.Text.Trim <> "" Then
            Meldung = "ACHTUNG !" & vbNewLine
            Meldung = Meldung & "Wenn Sie die Hauptsprache ändern, dann müssen bei vielen Feldzuweisungen die Zuweisungen neu gemacht werden." & vbNewLine
            Meldung = Meldung & "Sind Sie sicher, dass Sie die hinterlegte Hauptsprache anpassen wollen?"
            Dim ANTWORT As MsgBoxResult = MessageBox.Show(Meldung, "ACHTUNG", MessageBoxButtons.YesNo, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button2)
            If ANTWORT = MsgBoxResult.No Then
                Exit Sub
            End If
        End If
        ComboHauptspracheID.Enabled = True
    End Sub

    ''' <summary>
    ''' Re-enables the currency combo the same way, with a warning only when a currency ID is
    ''' already stored.
    ''' </summary>
    Private Sub CmdHauptwaehrungIDändern_Click(sender As Object, e As EventArgs) Handles CmdHauptwaehrungIDändern.Click
        If TxtHauptWaehrungID.Text.Trim <> "" Then
            Meldung = "ACHTUNG !" & vbNewLine
            Meldung = Meldung & "Wenn Sie die Hauptwährung ändern, dann müssen bei vielen Feldzuweisungen die Zuweisungen neu gemacht werden." & vbNewLine
            Meldung = Meldung & "Sind Sie sicher, dass Sie die hinterlegte Hauptwährung anpassen wollen?"
            Dim ANTWORT As MsgBoxResult = MessageBox.Show(Meldung, "ACHTUNG", MessageBoxButtons.YesNo, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button2)
            If ANTWORT = MsgBoxResult.No Then
                Exit Sub
            End If
        End If
        ComboHauptWaehrungID.Enabled = True
    End Sub
    ''' <summary>
    ''' Reads the version through Shopware6_GetSWVersion and spreads it over four text boxes. The
    ''' green or pink background set here is what CmdSWVersionsetzen later checks to choose its
    ''' path.
    ''' </summary>
    Private Sub Shopwareversion_einlesen()
        Dim objJson As New Chilkat.JsonObject

        Dim strversion As String
        strversion = Shopware6_GetSWVersion()
        ' A SWVersioninteger of 1000 after the call is treated as a failed read. All four boxes
        ' show X in pink, and the hint asks for manual entry.
        If SWVersioninteger = 1000 Then
            TxtSWVersion_1.Text = "X"
            TxtSWVersion_2.Text = "X"
            TxtSWVersion_3.Text = "X"
            TxtSWVersion_4.Text = "X"
            TxtSWVersion_1.BackColor = Color.LightPink
            TxtSWVersion_2.BackColor = Color.LightPink
            TxtSWVersion_3.BackColor = Color.LightPink
            TxtSWVersion_4.BackColor = Color.LightPink
            LblSWVersionHinweis.Text = "Die Shopware Version konnte nicht ausgelesen werden - hier bitte manuell setzen!"
            Exit Sub
        End If

        If strversion.Contains(".") Then
            Dim SWSplit() As String
            SWSplit = strversion.Split(".")
            If SWSplit.Length >= 0 + 1 Then
                TxtSWVersion_1.Text = SWSplit(0)
            End If
            If SWSplit.Length >= 1 + 1 Then
                TxtSWVersion_2.Text = SWSplit(1)
            End If
            If SWSplit.Length >= 2 + 1 Then
                TxtSWVersion_3.Text = SWSplit(2)
            End If
            If SWSplit.Length >= 3 + 1 Then
                TxtSWVersion_4.Text = SWSplit(3)
            End If
        Else
            ' Without dots, each of the first four characters becomes one part, so "6420" gives 6,
            ' 4, 2, 0. Mid past the end of the string yields an empty string.
            TxtSWVersion_1.Text = Microsoft.VisualBasic.Left(strversion, 1)
            TxtSWVersion_2.Text = Mid(strversion, 2, 1)
            TxtSWVersion_3.Text = Mid(strversion, 3, 1)
            TxtSWVersion_4.Text = Mid(strversion, 4, 1)
        End If
        TxtSWVersion_1.BackColor = Color.LightGreen
        TxtSWVersion_2.BackColor = Color.LightGreen
        TxtSWVersion_3.BackColor = Color.LightGreen
        TxtSWVersion_4.BackColor = Color.LightGreen
        LblSWVersionHinweis.Text = "Die Shopware Version konnte ausgelesen werden - setzen Sie sie nur dann neu, wenn Sie sicher sind, dass der ausgelesene Wert nicht stimmt."


    End Sub

    ''' <summary>
    ''' Writes the version typed into the four boxes to the shop's system_config table, then reads
    ''' it back.
    ''' </summary>
    Private Sub CmdSWVersionsetzen_Click(sender As Object, e As EventArgs) Handles CmdSWVersionsetzen.Click
        Dim SWVersion As String
        Dim strID As String = ""
        SWVersion = TxtSWVersion_1.Text & "." & TxtSWVersion_2.Text & "." & TxtSWVersion_3.Text & "." & TxtSWVersion_4.Text
        SWVersion = MySql.Data.MySqlClient.MySqlHelper.EscapeString(SWVersion)
        Dim sSQL As String
        ' A green background means the version was read successfully, so this branch asks for a
        ' stronger confirmation before overriding it.
        If TxtSWVersion_1.BackColor = Color.LightGreen Then
            Meldung = "Die Shopware Version konnte direkt aus der Shopware Datenbanktabelle ausgelesen werden." & vbNewLine
            Meldung = Meldung & "Sie sollten die Version nur neu setzen, wenn Sie sicher sind, dass das, was ausgelesen wurde nicht stimmt."
            Meldung = Meldung & "Soll die (offensichtlich falsch) ausgelesene Shopware Version wirklich neu gesetzt werden ?"
            Dim ANTWORT As MsgBoxResult = MessageBox.Show(Meldung, "Neu setzen?", MessageBoxButtons.YesNo, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button2)
            If ANTWORT = MsgBoxResult.No Then
                Exit Sub
            End If
            ' On the green path an existing row is updated and a new one is only inserted when
            ' none exists. The pink path in the Else branch below always inserts.
            If MySQLGetLongVALUE("SELECT COUNT(*) FROM system_config WHERE system_config.configuration_key='core.update.previousVersion';") = 0 Then
                ' The dashless GUID has 32 hex digits, which unhex turns into the 16-byte id
                ' column value.
                strID = Replace(Guid.NewGuid().ToString, "-", "")
                sSQL = "insert into system_config (id,configuration_key,configuration_value,created_at) values (unhex('" & strID & "'), 'core.update.previousVersion','{""_value"":""" & SWVersion & """}',now());"
            Else
                sSQL = "Update system_config set configuration_value='{""_value"":""" & SWVersion & """}',updated_at=now()  where system_config.configuration_key='core.update.previousVersion';"
            End If

        Else
            Meldung = "Offensichtlich konnte die korrekte Shopware Version nicht ausgelesen werden." & vbNewLine
            Meldung = Meldung & "Sicher, dass sie hier manuell in der Shopware Datenbanktabelle hinterlegt werden soll?"
            Dim ANTWORT As MsgBoxResult = MessageBox.Show(Meldung, "Neu setzen?", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2)
            If ANTWORT = MsgBoxResult.No Then
                Exit Sub
            End If
            Dim NeueID As Guid
            NeueID = Guid.NewGuid()

            strID = NeueID.ToString
            strID = Replace(strID, "-", "")
            sSQL = "insert into system_config (id,configuration_key,configuration_value,created_at) values (unhex('" & strID & "'), 'core.update.previousVersion','{""_value"":""" & SWVersion & """}',now());"

        End If
        ' After the write the version is read again, so the boxes and their colours show what the
        ' database now returns.
        MySQLExecuteSQLNonQuery(sSQL, False)
        Shopwareversion_einlesen()
    End Sub

    ''' <summary>
    ''' Opens FrmEinstSyncAllgemeinChangeCrypto only when the password dialog returns OK.
    ''' </summary>
    Private Sub CmdChangeCrypto_Click(sender As Object, e As EventArgs) Handles CmdChangeCrypto.Click
        Dim Changen As Boolean = False

        Meldung = "Mit dieser Funktion ist es mögich vorhandene ID's, die die Kategorien, Artikel und Hersteller im Shop bereits haben zu tauschen." & vbNewLine
        Meldung = Meldung & "Zugang nur mit Kennwort möglich!"

        ' The explanatory message is skipped when IsIde returns True; the password dialog is shown
        ' either way.
        If IsIde() = False Then
            MessageBox.Show(Meldung, "Kennwort erforderlich!", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End If

        FrmPasswordInputBox.lblKennwortVorgabe.Text = "****"

        If FrmPasswordInputBox.ShowDialog() = Windows.Forms.DialogResult.OK Then
            Changen = True
        End If

        ' Disposing the default instance means the next use of FrmPasswordInputBox creates a fresh
        ' form.
        FrmPasswordInputBox.Dispose()

        If Changen = True Then
            ' The current field values are written first, as on closing, before the change form is
            ' shown.
            Pure_Formularfelder_Schreiben(Me, "APPPARAMETER", Nothing, Nothing)
            FrmEinstSyncAllgemeinChangeCrypto.Show()
            FrmEinstSyncAllgemeinChangeCrypto.BringToFront()
        End If


    End Sub

End Class
