' Computes the preview result of one status condition on this settings form for a sample web shop
' order ID. It writes "true", "false" or "FEHLER", with a matching colour, into the preview box of
' whichever condition control is active. The ID comes from the demo combo, and the branch is
' chosen by the active control's name. The two formula branches evaluate the entered List & Label
' formula against fields of the Vorgang or Vorgangarchiv record carrying that ID. The four combo
' branches walk every active and archived Vorgang with that ID to see whether one of a checked
' Vorgangart has a row, by Belegnr, in Versand, Versandarchiv, OffenePosten or
' OffenePostenHistory. Each step is logged to Protokoll; the method moves the shared BP table
' cursors and clears the shared LL19 variables before it finishes with Refreshgesamtbedingung.
Imports BpNT
Imports combit.ListLabel19
Imports PureComponents.EntrySet.Lists

Partial Public Class FrmEinstSyncVorgangStatus
    Inherits Form

    ''' <summary>
    ''' Takes no parameters: input comes from AktuellesControl, ComboVorschauDemoNr and the check
    ''' boxes and combos of the matching section, and output is that section's preview box plus the
    ''' shared Shopware_OrderID_Suche. When AktuellesControl is Nothing the whole body is skipped,
    ''' including the closing refresh.
    ''' </summary>
    Public Sub SetVorschau()

        ' Sample WebshopID used as the lookup key by every branch; after cleaning it is the text
        ' before the first " - " of the combo entry, trimmed.
        Dim vorschaudemonr As String

        ' This flag has two meanings. In the two formula branches it records that the special
        ' *_vorgangart_vorhanden command is in the formula, which suppresses the record variables.
        ' In the four combo branches it records that a matching dependent row was found.
        Dim hastagfoundVersand As Boolean
        ' Diagnostic text built only when a formula fails to evaluate; it is written to the log
        ' and not shown to the user.
        Dim hasFehlercheck As String
        ' Vorgangart keys taken from the checked combo items and kept as text, so they can be
        ' compared with the integer Art field after ToString; as a HashSet it ignores duplicate
        ' keys from two items.
        Dim erkannteVorgangarten As HashSet(Of String) = New HashSet(Of String)

        hasFehlercheck = ""
        'hier geht es los ------------------------------------------------------------------------------------------
        If IsNothing(AktuellesControl) = False Then
            'Eine Demonummer für die Vorschau Versuchen zu verwerten

            Dim AktuelleNummer As String
            ' Each combo branch uses its own one of these name variables only to hold the current
            ' item's text while its Vorgangarten are collected.
            Dim AktuelleVersandartName As String
            Dim AktuelleOPArtName As String
            Dim AktuelleVersandArchivartName As String
            Dim AktuelleOPArchivArtName As String

            hastagfoundVersand = False

            ' Demo entries are expected as "<ID> - <text>", but a plain ID without the separator
            ' is accepted too.
            vorschaudemonr = ComboVorschauDemoNr.Text

            ' Only the text before the first " - " is kept. Example: "100234 - Muster" gives InStr
            ' 7, so Left takes 6 characters, "100234".
            If InStr(vorschaudemonr, " - ") > 0 Then
                ' If cutting fails, the error is logged and vorschaudemonr keeps the uncut combo
                ' text, so the search then runs with the full text.
                Try
                    vorschaudemonr = Strings.Left(vorschaudemonr, InStr(vorschaudemonr, " - ") - 1).Trim
                Catch ex As Exception
                    ' Written as an error entry, unlike the step messages below, which all go
                    ' through WriteEntry.
                    Protokoll.WriteErrorEntry("Fehler beim Versuch eine Demo Ordernummer / ID zu erkennen " & vbNewLine & ex.Message)

                End Try

            End If

            ' A second trim so that an entry without " - " also loses surrounding spaces before it
            ' becomes the key.
            vorschaudemonr = Trim(vorschaudemonr)
            ' The cleaned ID is published before the empty check, so the shared value is updated
            ' even when no search will run.
            Shopware_OrderID_Suche = vorschaudemonr

            ' With no ID there is nothing to look up: no preview box changes and control drops
            ' straight to the refresh at the end.
            If vorschaudemonr <> "" Then
                ' Variables left from an earlier preview are removed first, so a formula cannot
                ' pick up values from another section or another record.
                LL19.LL.Variables.Clear()

                ' The upper-cased control name picks the section, so the match ignores the case of
                ' the designer name. A control with any other name changes no preview box.
                Select Case AktuellesControl.Name.ToUpper
                    ' Each branch runs in the same order: the NoCheck short-cut, then the record
                    ' search by WebshopID, then either formula evaluation or the found/not-found
                    ' decision.
                    Case "TXTVORGANG" ''''''''''''''''''''''''''''''''''''Vorgang -----------------------------
                        Protokoll.WriteEntry("Geprüft wird der Status für 'VORGANG' ----------------------------------------------------------------------", 999)
                        'Hier Vorgang suchen

                        If ChkVorgangNoCheck.Checked = True Then
                            Protokoll.WriteEntry("'Vorgang' soll nicht geprüft werden.", 999)

                            ' A section that is not to be checked counts as passed: green "true",
                            ' with no record search and no formula evaluation.
                            TxtVorgangVorschau.Text = "true"
                            TxtVorgangVorschau.BackColor = Color.LightGreen
                            ' Ausgang and weiter mark the same statement, so this jump ends the
                            ' method through the refresh like every other exit.
                            GoTo Ausgang

                        End If

                        ' The test is case-insensitive because the formula is lowered first. With
                        ' the command present no Vorgang record is looked up, and the formula is
                        ' evaluated further down without any VORGANG.* variables.
                        If TxtVorgang.Text.ToLower.Contains("cs_vorgang_vorgangart_vorhanden") = True Then
                            Protokoll.WriteEntry("Die Formel für Vorgangprüfung enthält den Befehl: 'cs_vorgang_vorgangart_vorhanden' Es findet eine gesonderte Prüfung statt", 999)
                            ' Here the flag means only that the command was found. Further down it
                            ' stops the record variables from being added and leaves the record
                            ' details out of the error text.
                            hastagfoundVersand = True
                            ' The message box is only a warning; the preview continues. A formula
                            ' mixing the command with VORGANG.* fields then refers to variables
                            ' this method never adds.
                            If TxtVorgang.Text.ToLower.Contains("vorgang.") Then
                                MessageBox.Show("Es kann nicht gleichzeitig geprüft werden, ob es eine Vorgangart überhaupt gibt und ob diese das Gebucht Kennzeichen hat.")
                            End If

                        Else

                            ' Normal case: the formula works on the Vorgang record carrying the
                            ' sample WebshopID, so that record must be found first.
                            Protokoll.WriteEntry("Ein Vorgang mit der WehshopID: " & vorschaudemonr & " wird gesucht...", 999)

                            ' The shared cursor is freed from any range left by other code and
                            ' moved to its first record before the key search.
                            If BPVorgang.IsRanged Then BPVorgang.CancelRange()
                            BPVorgang.First()

                            ' The search uses the index and field named by BPVorgang_WSHOPIDIndex
                            ' and BPVorgang_WSHOPIDFeld. Only this one field is put into the key,
                            ' and KeyFieldCount is set to one to match.
                            BPVorgang.Indices(BPVorgang_WSHOPIDIndex).Select()
                            BPVorgang.SetKey()
                            BPVorgang.Fields(BPVorgang_WSHOPIDFeld).AsString = vorschaudemonr

                            BPVorgang.KeyFieldCount = 1

                            ' A missing record decides the result at once from
                            ' ChkVorgangNichtVorhanden. Checked means the order must not exist, so
                            ' the result is "true"; unchecked means it must exist, so the result
                            ' is "false". The formula is not evaluated in either case.
                            If BPVorgang.GotoKey() = False Then
                                Protokoll.WriteEntry("Ein Vorgang mit der WebshopID: " & vorschaudemonr & " konnte nicht gefunden werden", 999)

                                If ChkVorgangNichtVorhanden.Checked = True Then
                                    Protokoll.WriteEntry("Die Einstellungen sind: Es darf auch keiner gefunden werden - Bedindung ist somit erfüllt.", 999)

                                    TxtVorgangVorschau.Text = "true"
                                    TxtVorgangVorschau.BackColor = Color.LightGreen

                                Else
                                    Protokoll.WriteEntry("Die Einstellungen sind: Es muss einer gefunden werden - Bedindung ist somit nicht erfüllt.", 999)

                                    TxtVorgangVorschau.Text = "false"
                                    TxtVorgangVorschau.BackColor = Color.LightPink

                                End If
                                ' Leaves the branch so the formula below is never evaluated
                                ' against a record that was not found.
                                GoTo weiter

                            Else
                                ' The cursor now stands on the found record, and its fields feed
                                ' the variables below; Belegnr is read only for the log.
                                AktuelleNummer = StringNOTDBNull(BPVorgang.Fields("Belegnr").Text, "")
                                Protokoll.WriteEntry("Ein Vorgang mit der WebshopID: " & vorschaudemonr & " wurde gefunden: " & AktuelleNummer, 999)

                                ' If the order must not exist, finding it fails the condition with
                                ' pink "false" and skips the formula.
                                If ChkVorgangNichtVorhanden.Checked = True Then
                                    Protokoll.WriteEntry("Die Einstellungen sind: Es darf keiner gefunden werden - Bedindung ist somit nicht erfüllt.", 999)

                                    TxtVorgangVorschau.Text = "false"
                                    TxtVorgangVorschau.BackColor = Color.LightPink

                                    GoTo weiter

                                End If
                            End If

                        End If

                        ' An empty formula adds no condition, so the section passes. This test
                        ' comes after the search, so a missing or forbidden record has already
                        ' produced its own result.
                        If TxtVorgang.Text.Trim = "" Then

                            Protokoll.WriteEntry("Es ist keine Formel bei 'Vorgang' hinterlegt - die Bedingung ist somit erfüllt.", 999)
                            TxtVorgangVorschau.Text = "true"
                            TxtVorgangVorschau.BackColor = Color.LightGreen
                            GoTo weiter

                        Else
                            If hastagfoundVersand = False Then
                                ' Without the command, values of the current record are handed to
                                ' the evaluator under VORGANG.* names.
                                LL_Define_Fields("VORGANG.ART", True)

                                ' ART is passed as an integer, with 0 when the field is DBNull, so
                                ' a formula compares it as a number.
                                LL19.LL.Variables.Add("VORGANG.ART", IntegerNotDBNull(BPVorgang.Fields("ART").Value, 0))

                                ' GEBUCHTKZ and ERLEDIGT are Booleans, defaulting to False on
                                ' DBNull; ERLEDIGT is filled from the ERLEDIGTKZ field.
                                LL19.LL.Variables.Add("VORGANG.GEBUCHTKZ", BooleanNotDBnull(BPVorgang.Fields("gebuchtkz").Value, False))
                                LL19.LL.Variables.Add("VORGANG.ERLEDIGT", BooleanNotDBnull(BPVorgang.Fields("ERLEDIGTKZ").Value, False))

                                ' GPREISBT and KDBEZBET are passed as Doubles, with 0 on DBNull.
                                LL19.LL.Variables.Add("VORGANG.GPREISBT", DoubleNOTDBNull(BPVorgang.Fields("GPREISBT").Value, 0))
                                LL19.LL.Variables.Add("VORGANG.KDBEZBET", DoubleNOTDBNull(BPVorgang.Fields("KDBEZBET").Value, 0))

                            End If

                            ' Evaluation failures are caught here, so a bad formula marks the
                            ' preview box instead of raising an error to the caller.
                            Try
                                ' The result goes through CBool, so the box shows the Boolean's
                                ' ToString, "True" or "False", not the lowercase text the other
                                ' paths write. The box turns green whenever evaluation succeeds,
                                ' even when the value is False.
                                TxtVorgangVorschau.Text = CBool(LL19.LL.EvaluateExpression(TxtVorgang.Text, True)).ToString
                                TxtVorgangVorschau.BackColor = Color.LightGreen
                                Protokoll.WriteEntry("Die Vorschau für die Bedingung konnte aufgelöst werden - Einstellungen korrekt.", 999)

                            Catch ex As Exception
                                ' Any failure, whether in the evaluation or in the CBool
                                ' conversion, gives pink "FEHLER".
                                TxtVorgangVorschau.Text = "FEHLER"
                                TxtVorgangVorschau.BackColor = Color.LightPink
                                ' The message starts with the formula and the exception text so
                                ' the log shows what was evaluated.
                                hasFehlercheck = "Es gab einen Fehler beim Versuch die Formel: " & TxtVorgang.Text & " aufzulösen: " & vbNewLine & ex.Message & vbNewLine

                                ' Record details are appended only in the normal case, because
                                ' with the command no record was searched for in this call.
                                If hastagfoundVersand = False Then
                                    ' The record values logged here are converted exactly as they
                                    ' were when passed as variables, so the log shows what the
                                    ' formula saw.
                                    hasFehlercheck = hasFehlercheck & "Vorgangart aus dem gefundenen Vorgang: " & IntegerNotDBNull(BPVorgang.Fields("ART").Value, 0).ToString

                                    ' Each flag is spelled out as set or not set rather than
                                    ' printed as a Boolean.
                                    If BooleanNotDBnull(BPVorgang.Fields("gebuchtkz").Value, False) = True Then
                                        hasFehlercheck = hasFehlercheck & "Gebucht Kennzeichen ist gesetzt." & vbNewLine

                                    Else
                                        hasFehlercheck = hasFehlercheck & "Gebuchtkennzeichen ist nicht gesetzt." & vbNewLine

                                    End If
                                    If BooleanNotDBnull(BPVorgang.Fields("ERLEDIGTKZ").Value, False) = True Then
                                        hasFehlercheck = hasFehlercheck & "Erledigt Kennzeichen ist gesetzt." & vbNewLine

                                    Else
                                        hasFehlercheck = hasFehlercheck & "Erledigt Kennzeichen ist nicht gesetzt." & vbNewLine
                                    End If

                                    hasFehlercheck = hasFehlercheck & "GPREISBT: " & DoubleNOTDBNull(BPVorgang.Fields("GPREISBT").Value, 0).ToString & vbNewLine
                                    hasFehlercheck = hasFehlercheck & "KDBEZBET: " & DoubleNOTDBNull(BPVorgang.Fields("KDBEZBET").Value, 0).ToString

                                End If
                                ' The diagnostic text is only logged; the visible result is the
                                ' "FEHLER" box.
                                Protokoll.WriteEntry(hasFehlercheck, 999)
                            End Try

                        End If

                    ''''''''''''''''''''''' Vorgangarchiv
                    Case "TXTVORGANGARCHIV" ''''''''''''''''''''''''''''''''''''Vorgangarchiv -----------------------------
                        ' The archive branch follows the Vorgang branch step for step, but reads
                        ' BPVorgangarchiv, uses the Vorgangarchiv check boxes and adds the
                        ' VORGANGARCHIV.* variable names.
                        Protokoll.WriteEntry("Geprüft wird der Status für 'VORGANGARCHIV' ----------------------------------------------------------------------", 999)

                        ' NoCheck counts as passed here too and skips the search and the formula.
                        If ChkVorgangArchivNoCheck.Checked = True Then
                            Protokoll.WriteEntry("Vorgangarchiv soll nicht geprüft werden", 999)
                            TxtVorgangarchivVorschau.Text = "true"
                            TxtVorgangarchivVorschau.BackColor = Color.LightGreen
                            GoTo Ausgang

                        End If

                        ' The same command test, on the archive form of the command name; it also
                        ' removes the archive search and the VORGANGARCHIV.* variables.
                        If TxtVorgangarchiv.Text.ToLower.Contains("cs_vorgangarchiv_vorgangart_vorhanden") = True Then
                            Protokoll.WriteEntry("Die Formel für Vorgangprüfung enthält den Befehl: 'cs_vorgangarchiv_vorgangart_vorhanden' Es findet eine gesonderte Prüfung statt", 999)
                            hastagfoundVersand = True

                            ' Only a warning, as in the Vorgang branch; the preview continues.
                            If TxtVorgangarchiv.Text.ToLower.Contains("vorgangarchiv.") Then
                                MessageBox.Show("Es kann nicht gleichzeitig geprüft werden, ob es eine Vorgangart überhaupt gibt und ob diese das Gebucht Kennzeichen hat.")
                            End If

                        Else

                            Protokoll.WriteEntry("Vorgangarchiv mit der WehshopID: " & vorschaudemonr & " wird gesucht...", 999)

                            ' The archive cursor is also shared, so any range is cancelled and the
                            ' cursor reset before searching.
                            If BPVorgangarchiv.IsRanged Then BPVorgangarchiv.CancelRange()
                            BPVorgangarchiv.First()

                            ' The archive table is searched with the same index and field
                            ' constants as the active Vorgang table.
                            BPVorgangarchiv.Indices(BPVorgang_WSHOPIDIndex).Select()
                            BPVorgangarchiv.SetKey()
                            BPVorgangarchiv.Fields(BPVorgang_WSHOPIDFeld).AsString = vorschaudemonr

                            BPVorgangarchiv.KeyFieldCount = 1

                            ' As in the Vorgang branch, the NichtVorhanden box alone decides the
                            ' result when nothing is found: checked gives "true", unchecked gives
                            ' "false".
                            If BPVorgangarchiv.GotoKey() = False Then

                                Protokoll.WriteEntry("Im Vorgangarchiv wurde kein Beleg mit der WebshopID: " & vorschaudemonr & " gefunden.", 999)

                                If ChkVorgangarchivNichtVorhanden.Checked = True Then
                                    Protokoll.WriteEntry("Die Einstellungen sind: Es darf auch keiner gefunden werden - Bedindung ist somit erfüllt.", 999)

                                    TxtVorgangarchivVorschau.Text = "true"
                                    TxtVorgangarchivVorschau.BackColor = Color.LightGreen

                                Else
                                    Protokoll.WriteEntry("Die Einstellungen sind: Es muss einer gefunden werden - Bedindung ist somit nicht erfüllt.", 999)

                                    TxtVorgangarchivVorschau.Text = "false"
                                    TxtVorgangarchivVorschau.BackColor = Color.LightPink

                                End If
                                GoTo weiter

                            Else
                                ' The found archive record stays current so its fields can feed
                                ' the variables below.
                                AktuelleNummer = StringNOTDBNull(BPVorgangarchiv.Fields("Belegnr").Text, "")
                                Protokoll.WriteEntry("Im Vorgangarchiv wurde mit der WebshopID: " & vorschaudemonr & " ein Vorgang gefunden: " & AktuelleNummer, 999)

                                ' Finding a record that must not exist ends the branch with
                                ' "false" before the formula is reached.
                                If ChkVorgangarchivNichtVorhanden.Checked = True Then
                                    Protokoll.WriteEntry("Die Einstellungen sind: Es darf keiner gefunden werden - Bedindung ist somit nicht erfüllt.", 999)

                                    TxtVorgangarchivVorschau.Text = "false"
                                    TxtVorgangarchivVorschau.BackColor = Color.LightPink

                                    GoTo weiter

                                End If
                            End If

                        End If

                        ' An empty archive formula adds no condition and passes.
                        If TxtVorgangarchiv.Text.Trim = "" Then

                            Protokoll.WriteEntry("Es ist keine Formel bei 'Vorgangarchiv' hinterlegt - die Bedingung ist somit erfüllt.", 999)
                            TxtVorgangarchivVorschau.Text = "true"
                            TxtVorgangarchivVorschau.BackColor = Color.LightGreen
                            GoTo weiter

                        Else
                            ' The archive record's values go in under VORGANGARCHIV.* names, with
                            ' the same types and DBNull defaults as in the Vorgang branch.
                            If hastagfoundVersand = False Then
                                LL_Define_Fields("VORGANGARCHIV.ART", True)

                                LL19.LL.Variables.Add("VORGANGARCHIV.ART", IntegerNotDBNull(BPVorgangarchiv.Fields("ART").Value, 0))

                                LL19.LL.Variables.Add("VORGANGARCHIV.GEBUCHTKZ", BooleanNotDBnull(BPVorgangarchiv.Fields("gebuchtkz").Value, False))
                                ' ERLEDIGT is again filled from ERLEDIGTKZ.
                                LL19.LL.Variables.Add("VORGANGARCHIV.ERLEDIGT", BooleanNotDBnull(BPVorgangarchiv.Fields("ERLEDIGTKZ").Value, False))

                                LL19.LL.Variables.Add("VORGANGARCHIV.GPREISBT", DoubleNOTDBNull(BPVorgangarchiv.Fields("GPREISBT").Value, 0))
                                LL19.LL.Variables.Add("VORGANGARCHIV.KDBEZBET", DoubleNOTDBNull(BPVorgangarchiv.Fields("KDBEZBET").Value, 0))

                            End If

                            'Hier ist der Vorgang gefunden
                            Try
                                ' Unlike the Vorgang branch, there is no CBool: whatever
                                ' EvaluateExpression returns is shown through ToString. A formula
                                ' that yields a number or text therefore also ends green.
                                TxtVorgangarchivVorschau.Text = LL19.LL.EvaluateExpression(TxtVorgangarchiv.Text, True).ToString
                                TxtVorgangarchivVorschau.BackColor = Color.LightGreen
                                Protokoll.WriteEntry("Die Vorschau für die Bedingung konnte aufgelöst werden - Einstellungen korrekt.", 999)

                            Catch ex As Exception
                                ' A failure gives pink "FEHLER", and the log entry is built as in
                                ' the Vorgang branch.
                                TxtVorgangarchivVorschau.Text = "FEHLER"
                                TxtVorgangarchivVorschau.BackColor = Color.LightPink
                                hasFehlercheck = "Es gab einen Fehler beim Versuch die Formel: " & TxtVorgangarchiv.Text & " aufzulösen: " & vbNewLine & ex.Message & vbNewLine

                                ' Record details are logged only when a record was searched for in
                                ' this call.
                                If hastagfoundVersand = False Then
                                    hasFehlercheck = hasFehlercheck & "Vorgangart aus dem gefundenen Vorgang: " & IntegerNotDBNull(BPVorgangarchiv.Fields("ART").Value, 0).ToString

                                    If BooleanNotDBnull(BPVorgangarchiv.Fields("gebuchtkz").Value, False) = True Then
                                        hasFehlercheck = hasFehlercheck & "Gebucht Kennzeichen ist gesetzt." & vbNewLine

                                    Else
                                        hasFehlercheck = hasFehlercheck & "Gebuchtkennzeichen ist nicht gesetzt." & vbNewLine

                                    End If
                                    If BooleanNotDBnull(BPVorgangarchiv.Fields("ERLEDIGTKZ").Value, False) = True Then
                                        hasFehlercheck = hasFehlercheck & "Erledigt Kennzeichen ist gesetzt." & vbNewLine

                                    Else
                                        hasFehlercheck = hasFehlercheck & "Erledigt Kennzeichen ist nicht gesetzt." & vbNewLine
                                    End If

                                    hasFehlercheck = hasFehlercheck & "GPREISBT: " & DoubleNOTDBNull(BPVorgangarchiv.Fields("GPREISBT").Value, 0).ToString & vbNewLine
                                    hasFehlercheck = hasFehlercheck & "KDBEZBET: " & DoubleNOTDBNull(BPVorgangarchiv.Fields("KDBEZBET").Value, 0).ToString

                                End If
                                ' As in the Vorgang branch, the diagnostic text is logged but not
                                ' shown.
                                Protokoll.WriteEntry(hasFehlercheck, 999)
                            End Try

                        End If
                    'Vorgangarchiv End
                    Case "COMBOVERSAND"

                        ' The Versand branch needs no formula. It passes or fails only on whether
                        ' a Vorgang with the sample ID, of a checked Vorgangart, has a Versand row
                        ' with its Belegnr.
                        Protokoll.WriteEntry("Geprüft wird der Status für 'VERSAND' ----------------------------------------------------------------------", 999)

                        ' NoCheck passes at once, so the checked Vorgangarten are not even
                        ' collected.
                        If ChkVersandNoCheck.Checked = True Then
                            Protokoll.WriteEntry("Der Versand soll nicht geprüft werden.", 999)
                            TxtVersandVorschau.Text = "true"
                            TxtVersandVorschau.BackColor = Color.LightGreen
                            GoTo Ausgang

                        End If

                        ' Hier in der Tabelle des Vorgangs suchen.
                        erkannteVorgangarten.Clear()
                        ' The set is cleared and refilled from ComboVersand on each call, so only
                        ' the current check marks count.
                        Dim AktMLI As MultiListItem
                        For Each AktMLI In ComboVersand.Items
                            AktuelleVersandartName = AktMLI.Text

                            ' Only items that are fully checked and contain a comma add a key;
                            ' checked items without a comma are ignored.
                            If AktuelleVersandartName.Contains(",") AndAlso AktMLI.CheckState = CheckState.Checked Then

                                Try

                                    ' The key is the untrimmed text before the first comma.
                                    ' Example: "12,Rechnung" has the comma at position 3, so "12"
                                    ' is stored. "12 ,x" would store "12 ", which never equals the
                                    ' "12" built from the Art field.
                                    erkannteVorgangarten.Add(Strings.Left(AktuelleVersandartName, InStr(AktuelleVersandartName, ",") - 1))

                                Catch ex As Exception

                                    ' A failing item is logged and skipped; the other checked
                                    ' items are still collected.
                                    Protokoll.WriteErrorEntry("Fehler beim Versuch eine mögliche Vorgangart aufzunehmen: " & AktuelleVersandartName & vbNewLine & ex.Message)

                                End Try
                            End If
                        Next

                        ' Both are reset because this branch uses them as search results:
                        ' AktuelleNummer holds the Belegnr just examined, and the flag turns True
                        ' once a Versand row is found.
                        AktuelleNummer = ""
                        hastagfoundVersand = False

                        BPVorgang.First()
                        Protokoll.WriteEntry("In den Vorgängen wird nach einem Vorgang mit der WebshopID: " & vorschaudemonr & " gesucht.", 999)

                        ' Same positioning as in the formula branches: cancel any range, go to the
                        ' first record, then search by key.
                        If BPVorgang.IsRanged Then BPVorgang.CancelRange()
                        BPVorgang.First()

                        BPVorgang.Indices(BPVorgang_WSHOPIDIndex).Select()
                        BPVorgang.SetKey()
                        BPVorgang.Fields(BPVorgang_WSHOPIDFeld).AsString = vorschaudemonr

                        BPVorgang.KeyFieldCount = 1

                        ' GotoKey lands on the first record with the sample WebshopID; no match
                        ' skips the active records and goes on to the archive.
                        If BPVorgang.GotoKey = True Then
                            ' The loop stops at the first record whose WebshopID differs, or at
                            ' Eof, so it relies on records with the same WebshopID following each
                            ' other in this index. It also leaves early once a Versand row is
                            ' found.
                            While BPVorgang.Eof = False And BPVorgang.Fields(BPVorgang_WSHOPIDFeld).AsString = vorschaudemonr
                                ' Gibt es bei den durchlaufenen Vorgängen auch einen Versand? Wenn ja, ist die Bedingung erfüllt!
                                AktuelleNummer = StringNOTDBNull(BPVorgang.Fields("Belegnr").Text, "")
                                ' Belegnr is read for each record because it is the key into the
                                ' Versand table.
                                Protokoll.WriteEntry("Ein Vorgang mit der Belegnummer: " & AktuelleNummer & " hat die gesuchte Shop-ID... Die Vorgangart ist: " & StringNOTDBNull(BPVorgang.Fields("Art").Text, ""), 999)
                                ' Art is read as an integer, defaulting to 0, and compared as text
                                ' with the checked keys. Example: Art 12 becomes "12" and matches
                                ' a checked "12,…" item; a DBNull Art is treated as "0".
                                If erkannteVorgangarten.Contains(IntegerNotDBNull(BPVorgang.Fields("Art").Value, 0).ToString) Then
                                    Protokoll.WriteEntry("Die Vorgangart passt zu einer gesuchten Vorgangart", 999)

                                    ' The Versand lookup uses the Belegnr index and the current
                                    ' Belegnr; GotoKey succeeding means this document has a
                                    ' Versand row.
                                    If BPVersand.IsRanged = True Then BPVersand.CancelRange()
                                    BPVersand.Indices("Belegnr").Select()
                                    BPVersand.SetKey()
                                    BPVersand.Fields("BelegNr").AsString = AktuelleNummer
                                    If BPVersand.GotoKey = True Then
                                        Protokoll.WriteEntry("Die Belegnummer " & AktuelleNummer & " gibt es bei einem Versanddatensatz", 999)

                                        ' The first matching document is enough; Exit While skips
                                        ' the remaining Vorgang records with the same ID.
                                        hastagfoundVersand = True
                                        Exit While
                                    Else
                                        Protokoll.WriteEntry("Die Belegnummer " & AktuelleNummer & " gibt es bei keinem Versanddatensatz.", 999)

                                    End If
                                Else
                                    Protokoll.WriteEntry("Die erkannte Vorgangart bei diesem Beleg ist keine der möglichen Vorgangarten...", 999)

                                End If

                                ' Moves to the next record in WebshopID order; without it the loop
                                ' would test the same record forever.
                                BPVorgang.Next()

                            End While
                            ' This line is also logged when the loop ended early through a found
                            ' Versand row.
                            Protokoll.WriteEntry("Es wurden keine weiteren Vorgänge mit der Shopware WebshopID: " & vorschaudemonr & " mehr gefunden.", 999)
                        Else
                            Protokoll.WriteEntry("Ein aktiver Vorgang mit der WebshopID: " & vorschaudemonr & " konnte nicht gefunden werden.", 999)

                        End If

                        ' The archive is searched only when no active Vorgang led to a Versand
                        ' row. Both passes check the same Versand table, so an order counts as
                        ' shipped whether its document is active or archived.
                        If hastagfoundVersand = False Then
                            Protokoll.WriteEntry("Über einen aktiven Vorgang konnte kein Versanddatensatz erkannt werden - nun wird im Vorgangarchiv geschaut, ob da was passt...Gesucht wird ein Vorgangarchivdatensatz mit der Webshopid: " & vorschaudemonr, 999)

                            ' Cleared so the log and lookups below never reuse a Belegnr from the
                            ' active pass.
                            AktuelleNummer = ""

                            ' The archive search repeats the active search exactly, including the
                            ' WebshopID index constants.
                            If BPVorgangarchiv.IsRanged Then BPVorgangarchiv.CancelRange()
                            BPVorgangarchiv.First()

                            BPVorgangarchiv.Indices(BPVorgang_WSHOPIDIndex).Select()
                            BPVorgangarchiv.SetKey()
                            BPVorgangarchiv.Fields(BPVorgang_WSHOPIDFeld).AsString = vorschaudemonr

                            BPVorgangarchiv.KeyFieldCount = 1
                            If BPVorgangarchiv.GotoKey = True Then
                                ' The same stop rules as the active loop: a different WebshopID,
                                ' Eof, or a found Versand row.
                                While BPVorgangarchiv.Eof = False And BPVorgangarchiv.Fields(BPVorgang_WSHOPIDFeld).AsString = vorschaudemonr
                                    ' Gibt es bei den durchlaufenen Vorgängen auch einen Versand? Wenn ja, ist die Bedingung erfüllt!
                                    AktuelleNummer = StringNOTDBNull(BPVorgangarchiv.Fields("Belegnr").Text, "")

                                    Protokoll.WriteEntry("Ein Vorgang im Archiv mit der Belegnummer: " & AktuelleNummer & " hat die gesuchte Shop-ID... Die Vorgangart ist: " & StringNOTDBNull(BPVorgangarchiv.Fields("Art").Text, ""), 999)
                                    ' The same text comparison of Art against the checked keys as
                                    ' for active records.
                                    If erkannteVorgangarten.Contains(IntegerNotDBNull(BPVorgangarchiv.Fields("Art").Value, 0).ToString) Then

                                        Protokoll.WriteEntry("Die Vorgangart passt zu einer gesuchten Vorgangart", 999)

                                        ' Archived documents are checked against the active
                                        ' Versand table, not the Versandarchiv.
                                        If BPVersand.IsRanged = True Then BPVersand.CancelRange()
                                        BPVersand.Indices("Belegnr").Select()
                                        BPVersand.SetKey()
                                        BPVersand.Fields("BelegNr").AsString = AktuelleNummer
                                        If BPVersand.GotoKey = True Then
                                            Protokoll.WriteEntry("Die Belegnummer gibt es bei einem Versanddatensatz", 999)

                                            ' The flag set here drives the final decision just
                                            ' like a hit among active records.
                                            hastagfoundVersand = True

                                            Exit While
                                        Else
                                            Protokoll.WriteEntry("Die Belegnummer gibt es bei keinem Versanddatensatz.", 999)

                                        End If
                                    Else
                                        Protokoll.WriteEntry("Die erkannte Vorgangart bei diesem Beleg ist keine der möglichen Vorgangarten...", 999)

                                    End If

                                    ' Steps to the next archived record with the same WebshopID.
                                    BPVorgangarchiv.Next()
                                End While
                                Protokoll.WriteEntry("Es wurden keine weiteren Vorgangarchivdatensätze mit der Shopware WebshopID: " & vorschaudemonr & " mehr gefunden.", 999)
                            Else
                                ' This entry is written with level 10 instead of the 999 used by
                                ' the other entries here.
                                Protokoll.WriteEntry("Kein Vorgang im Archiv zur WebshopID gefunden.", 10)

                            End If
                        End If

                        ' With NichtVorhanden checked, an empty set of Vorgangarten is reported as
                        ' a setup error in red before the decision. With NichtVorhanden unchecked
                        ' an empty set is not caught here: nothing can match, so the result is
                        ' "false".
                        If ChkVersandNichtVorhanden.Checked = True And erkannteVorgangarten.Count = 0 Then
                            Protokoll.WriteErrorEntry("Keine Vorgangart angekreuzt, die es nicht geben darf, um den Versand zu prüfen !")
                            TxtVersandVorschau.Text = "FEHLER"
                            TxtVersandVorschau.BackColor = Color.Red
                            GoTo weiter

                        End If

                        ' The four checks below form a truth table, and exactly one of them holds.
                        ' The result is "true" when the found flag differs from
                        ' ChkVersandNichtVorhanden and "false" when they are equal. Example: box
                        ' checked and nothing found gives "true".
                        If ChkVersandNichtVorhanden.Checked = True And hastagfoundVersand = False Then
                            Protokoll.WriteEntry("Es wurde kein Beleg im Versand gefunden - es soll auch kein Beleg gefunden werden. Bedingung ist erfüllt.", 999)
                            TxtVersandVorschau.Text = "true"
                            TxtVersandVorschau.BackColor = Color.LightGreen
                            GoTo weiter

                        End If
                        ' Box checked and a Versand row found: the forbidden row exists, so the
                        ' condition fails.
                        If ChkVersandNichtVorhanden.Checked = True And hastagfoundVersand = True Then
                            Protokoll.WriteEntry("Es wurde ein Beleg gefunden - es darf aber keiner gefunden werden. Bedingung ist nicht erfüllt.", 999)
                            TxtVersandVorschau.Text = "false"
                            TxtVersandVorschau.BackColor = Color.LightPink
                            GoTo weiter

                        End If
                        ' Box unchecked and nothing found: a required row is missing, so the
                        ' condition fails.
                        If ChkVersandNichtVorhanden.Checked = False And hastagfoundVersand = False Then
                            Protokoll.WriteEntry("Es wurde kein Beleg gefunden - es sollte aber einer da sein. Bedingung ist nicht erfüllt.", 999)
                            TxtVersandVorschau.Text = "false"
                            TxtVersandVorschau.BackColor = Color.LightPink
                            GoTo weiter

                        End If
                        ' Box unchecked and a row found: the required row exists, so the condition
                        ' passes.
                        If ChkVersandNichtVorhanden.Checked = False And hastagfoundVersand = True Then
                            Protokoll.WriteEntry("Es muss einen Beleg geben - und es gibt einen Beleg. Bedingung ist erfüllt.", 999)
                            TxtVersandVorschau.Text = "true"
                            TxtVersandVorschau.BackColor = Color.LightGreen
                            GoTo weiter

                        End If

                    ' The Versandarchiv branch follows the Versand branch, with ComboVersandarchiv
                    ' supplying the Vorgangarten and BPVersandArchiv as the Belegnr lookup for
                    ' both active and archived Vorgang records.
                    Case "COMBOVERSANDARCHIV"
                        Protokoll.WriteEntry("Geprüft wird der Status für 'VERSANDARCHIV' ----------------------------------------------------------------------", 999)

                        ' NoCheck passes and skips collecting and searching.
                        If ChkVersandarchivNoCheck.Checked = True Then
                            Protokoll.WriteEntry("Das Versandarchiv soll nicht geprüft werden", 999)

                            TxtVersandArchivVorschau.Text = "true"
                            TxtVersandArchivVorschau.BackColor = Color.LightGreen
                            GoTo Ausgang

                        End If

                        ' Hier in der Tabelle des Vorgangs suchen.
                        erkannteVorgangarten.Clear()
                        ' Keys are built from checked items exactly as in the Versand branch: the
                        ' untrimmed text before the first comma.
                        Dim AktMLI As MultiListItem
                        For Each AktMLI In ComboVersandarchiv.Items
                            AktuelleVersandArchivartName = AktMLI.Text

                            If AktuelleVersandArchivartName.Contains(",") AndAlso AktMLI.CheckState = CheckState.Checked Then

                                Try

                                    erkannteVorgangarten.Add(Strings.Left(AktuelleVersandArchivartName, InStr(AktuelleVersandArchivartName, ",") - 1))

                                Catch ex As Exception

                                    Protokoll.WriteErrorEntry("Fehler beim Versuch eine Vorgangart aufzunehmen: " & AktuelleVersandArchivartName & vbNewLine & ex.Message)

                                End Try
                            End If
                        Next

                        ' Reset before reuse as the Belegnr being examined and as the found flag
                        ' for Versandarchiv rows.
                        AktuelleNummer = ""
                        hastagfoundVersand = False

                        BPVorgang.First()
                        Protokoll.WriteEntry("In den Vorgängen wird nach einem Vorgang mit der WebshopID: " & vorschaudemonr & " gesucht.", 999)

                        If BPVorgang.IsRanged Then BPVorgang.CancelRange()
                        BPVorgang.First()

                        BPVorgang.Indices(BPVorgang_WSHOPIDIndex).Select()
                        BPVorgang.SetKey()
                        BPVorgang.Fields(BPVorgang_WSHOPIDFeld).AsString = vorschaudemonr

                        BPVorgang.KeyFieldCount = 1

                        ' No active Vorgang with the ID skips this loop, and the archive pass
                        ' below runs instead.
                        If BPVorgang.GotoKey = True Then
                            While BPVorgang.Eof = False And BPVorgang.Fields(BPVorgang_WSHOPIDFeld).AsString = vorschaudemonr
                                ' Gibt es bei den durchlaufenen Vorgängen auch einen Versandarchiv? Wenn ja, ist die Bedingung erfüllt!
                                AktuelleNummer = StringNOTDBNull(BPVorgang.Fields("Belegnr").Text, "")
                                Protokoll.WriteEntry("Ein Vorgang mit der Belegnummer: " & AktuelleNummer & " hat die gesuchte Shop-ID... Die Vorgangart ist: " & StringNOTDBNull(BPVorgang.Fields("Art").Text, ""), 999)
                                ' Only documents whose Art matches a checked key are looked up in
                                ' the Versandarchiv.
                                If erkannteVorgangarten.Contains(IntegerNotDBNull(BPVorgang.Fields("Art").Value, 0).ToString) Then

                                    Protokoll.WriteEntry("Die Vorgangart passt zu einer gesuchten Vorgangart", 999)

                                    ' Here the Versandarchiv cursor is moved to its first record
                                    ' before its range is cancelled and the Belegnr key is
                                    ' searched.
                                    BPVersandArchiv.First()
                                    If BPVersandArchiv.IsRanged = True Then BPVersandArchiv.CancelRange()
                                    BPVersandArchiv.Indices("Belegnr").Select()
                                    BPVersandArchiv.SetKey()
                                    BPVersandArchiv.Fields("BelegNr").AsString = AktuelleNummer
                                    ' A successful GotoKey means this active document has a
                                    ' Versandarchiv row, and the search ends.
                                    If BPVersandArchiv.GotoKey = True Then
                                        Protokoll.WriteEntry("Die Belegnummer " & AktuelleNummer & " gibt es bei einem Versandarchivdatensatz", 999)

                                        hastagfoundVersand = True

                                        Exit While
                                    Else
                                        Protokoll.WriteEntry("Die Belegnummer gibt es bei keinem Versandarchivdatensatz.", 999)

                                    End If
                                Else
                                    Protokoll.WriteEntry("Die erkannte Vorgangart ist keine der möglichen Vorgangarten...", 999)

                                End If

                                BPVorgang.Next()
                            End While
                            Protokoll.WriteEntry("Es wurden keine weiteren Vorgänge mit der Shopware WebshopID: " & vorschaudemonr & " mehr gefunden.", 999)
                        Else
                            Protokoll.WriteEntry("Ein aktiver Vorgang mit der WebshopID: " & vorschaudemonr & " konnte nicht gefunden werden.", 999)
                        End If

                        ' Archived Vorgang records are checked against the same Versandarchiv
                        ' table only when no active document matched.
                        If hastagfoundVersand = False Then
                            Protokoll.WriteEntry("Über einen aktiven Vorgang konnte kein Versandarchivdatensatz erkannt werden - nun wird im Vorgangarchiv geschaut, ob da was passt...Gesucht wird ein Vorgangarchivdatensatz mit der Webshopid: " & vorschaudemonr, 999)

                            AktuelleNummer = ""

                            ' The archive search uses the same WebshopID lookup as all other
                            ' branches.
                            If BPVorgangarchiv.IsRanged Then BPVorgangarchiv.CancelRange()
                            BPVorgangarchiv.First()

                            BPVorgangarchiv.Indices(BPVorgang_WSHOPIDIndex).Select()
                            BPVorgangarchiv.SetKey()
                            BPVorgangarchiv.Fields(BPVorgang_WSHOPIDFeld).AsString = vorschaudemonr

                            BPVorgangarchiv.KeyFieldCount = 1
                            ' No archived Vorgang with the ID leaves the flag False, and the
                            ' decision below runs.
                            If BPVorgangarchiv.GotoKey = True Then
                                While BPVorgangarchiv.Eof = False And BPVorgangarchiv.Fields(BPVorgang_WSHOPIDFeld).AsString = vorschaudemonr
                                    ' Gibt es bei den durchlaufenen Vorgängen auch einen Versand? Wenn ja, ist die Bedingung erfüllt!
                                    AktuelleNummer = StringNOTDBNull(BPVorgangarchiv.Fields("Belegnr").Text, "")

                                    Protokoll.WriteEntry("Ein Vorgang im Archiv mit der Belegnummer: " & AktuelleNummer & " hat die gesuchte Shop-ID... Die Vorgangart ist: " & StringNOTDBNull(BPVorgangarchiv.Fields("Art").Text, ""), 999)
                                    ' The same Art comparison as in every combo branch.
                                    If erkannteVorgangarten.Contains(IntegerNotDBNull(BPVorgangarchiv.Fields("Art").Value, 0).ToString) Then

                                        Protokoll.WriteEntry("Die Vorgangart passt zu einer gesuchten Vorgangart", 999)

                                        If BPVersandArchiv.IsRanged = True Then BPVersandArchiv.CancelRange()
                                        BPVersandArchiv.Indices("Belegnr").Select()
                                        BPVersandArchiv.SetKey()
                                        BPVersandArchiv.Fields("BelegNr").AsString = AktuelleNummer
                                        ' A hit ends the archive loop with the flag set.
                                        If BPVersandArchiv.GotoKey = True Then
                                            Protokoll.WriteEntry("Die Belegnummer gibt es bei einem Versandarchivdatensatz", 999)

                                            hastagfoundVersand = True

                                            Exit While
                                        Else
                                            Protokoll.WriteEntry("Die Belegnummer gibt es bei keinem Versandarchivdatensatz.", 999)

                                        End If
                                    Else
                                        Protokoll.WriteEntry("Die erkannte Vorgangart bei diesem Beleg ist keine der möglichen Vorgangarten...", 999)

                                    End If

                                    ' Steps to the next archived record with the same WebshopID.
                                    BPVorgangarchiv.Next()
                                End While
                                Protokoll.WriteEntry("Es wurden keine weiteren Vorgangarchivdatensätze mit der Shopware WebshopID: " & vorschaudemonr & " mehr gefunden.", 999)
                            Else
                                Protokoll.WriteEntry("Kein Vorgang im Archiv zur WebshopID gefunden.", 999)

                            End If
                        End If

                        ' The same setup-error check as in the Versand branch, based on
                        ' ChkVersandArchivNichtVorhanden.
                        If ChkVersandArchivNichtVorhanden.Checked = True And erkannteVorgangarten.Count = 0 Then
                            Protokoll.WriteErrorEntry("Keine Vorgangart angekreuzt, die es nicht geben darf, um das Versandarchiv zu prüfen !")
                            TxtVersandArchivVorschau.Text = "FEHLER"
                            TxtVersandArchivVorschau.BackColor = Color.Red
                            GoTo weiter

                        End If

                        ' The same truth table: "true" when the found flag differs from
                        ' ChkVersandArchivNichtVorhanden, otherwise "false".
                        If ChkVersandArchivNichtVorhanden.Checked = True And hastagfoundVersand = False Then
                            Protokoll.WriteEntry("Es wurde kein Beleg im Versandarchiv gefunden - es soll auch kein Beleg gefunden werden. Bedingung ist erfüllt.", 999)
                            TxtVersandArchivVorschau.Text = "true"
                            TxtVersandArchivVorschau.BackColor = Color.LightGreen
                            GoTo weiter

                        End If
                        If ChkVersandArchivNichtVorhanden.Checked = True And hastagfoundVersand = True Then
                            Protokoll.WriteEntry("Es wurde ein Beleg gefunden - es darf aber keiner gefunden werden. Bedingung ist nicht erfüllt.", 999)
                            TxtVersandArchivVorschau.Text = "false"
                            TxtVersandArchivVorschau.BackColor = Color.LightPink
                            GoTo weiter

                        End If
                        ' Unchecked box and no Versandarchiv row found means a required row is
                        ' missing.
                        If ChkVersandArchivNichtVorhanden.Checked = False And hastagfoundVersand = False Then
                            Protokoll.WriteEntry("Es wurde kein Beleg gefunden - es sollte aber einer da sein. Bedingung ist nicht erfüllt.", 999)
                            TxtVersandArchivVorschau.Text = "false"
                            TxtVersandArchivVorschau.BackColor = Color.LightPink
                            GoTo weiter

                        End If
                        ' Unchecked box and a row found means the requirement is met.
                        If ChkVersandArchivNichtVorhanden.Checked = False And hastagfoundVersand = True Then
                            Protokoll.WriteEntry("Es muss einen Beleg geben - und es gibt einen Beleg. Bedingung ist erfüllt.", 999)
                            TxtVersandArchivVorschau.Text = "true"
                            TxtVersandArchivVorschau.BackColor = Color.LightGreen
                            GoTo weiter

                        End If

                    ' The OP branch follows the same procedure, with ComboOP supplying the
                    ' Vorgangarten and BPOffenePosten as the Belegnr lookup.
                    Case "COMBOOP"
                        Protokoll.WriteEntry("Geprüft wird der Status für 'OP' ----------------------------------------------------------------------", 999)

                        ' NoCheck passes at once.
                        If ChkOPNoCheck.Checked = True Then
                            Protokoll.WriteEntry("Der OP soll nicht geprüft werden.", 999)

                            TxtOPVorschau.Text = "true"
                            TxtOPVorschau.BackColor = Color.LightGreen
                            GoTo Ausgang

                        End If

                        ' Hier in der Tabelle des Vorgangs suchen.
                        erkannteVorgangarten.Clear()
                        ' Keys come from the checked OP items, as the untrimmed text before the
                        ' first comma.
                        Dim AktMLI As MultiListItem
                        For Each AktMLI In ComboOP.Items
                            AktuelleOPArtName = AktMLI.Text

                            If AktuelleOPArtName.Contains(",") AndAlso AktMLI.CheckState = CheckState.Checked Then

                                Try

                                    erkannteVorgangarten.Add(Strings.Left(AktuelleOPArtName, InStr(AktuelleOPArtName, ",") - 1))

                                Catch ex As Exception

                                    Protokoll.WriteErrorEntry("Fehler beim Versuch eine Vorgangart aufzunehmen: " & AktuelleOPArtName & vbNewLine & ex.Message)

                                End Try
                            End If
                        Next

                        ' Reset so the flag now means that an OffenePosten row was found.
                        AktuelleNummer = ""
                        hastagfoundVersand = False

                        BPVorgang.First()
                        Protokoll.WriteEntry("In den Vorgängen wird nach einem Vorgang mit der WebshopID: " & vorschaudemonr & " gesucht.", 999)

                        If BPVorgang.IsRanged Then BPVorgang.CancelRange()
                        BPVorgang.First()

                        BPVorgang.Indices(BPVorgang_WSHOPIDIndex).Select()
                        BPVorgang.SetKey()
                        BPVorgang.Fields(BPVorgang_WSHOPIDFeld).AsString = vorschaudemonr

                        BPVorgang.KeyFieldCount = 1

                        ' A failed GotoKey skips straight to the archive pass, as the log entry in
                        ' the Else states.
                        If BPVorgang.GotoKey = True Then
                            While BPVorgang.Eof = False And BPVorgang.Fields(BPVorgang_WSHOPIDFeld).AsString = vorschaudemonr
                                ' Gibt es bei den durchlaufenen Vorgängen auch einen Versand? Wenn ja, ist die Bedingung erfüllt!
                                AktuelleNummer = StringNOTDBNull(BPVorgang.Fields("Belegnr").Text, "")
                                Protokoll.WriteEntry("Ein Vorgang mit der Belegnummer: " & AktuelleNummer & " hat die gesuchte Shop-ID... Die Vorgangart ist: " & StringNOTDBNull(BPVorgang.Fields("Art").Text, ""), 999)
                                If erkannteVorgangarten.Contains(IntegerNotDBNull(BPVorgang.Fields("Art").Value, 0).ToString) Then
                                    Protokoll.WriteEntry("Die Vorgangart passt zu einer gesuchten Vorgangart", 999)

                                    ' Unlike the Versand lookups, this Belegnr search also sets
                                    ' KeyFieldCount to one.
                                    If BPOffenePosten.IsRanged = True Then BPOffenePosten.CancelRange()
                                    BPOffenePosten.Indices("Belegnr").Select()
                                    BPOffenePosten.SetKey()
                                    BPOffenePosten.Fields("BelegNr").AsString = AktuelleNummer
                                    BPOffenePosten.KeyFieldCount = 1

                                    ' Any OffenePosten row with the Belegnr satisfies the search,
                                    ' and the loop ends.
                                    If BPOffenePosten.GotoKey = True Then
                                        Protokoll.WriteEntry("Die Belegnummer " & AktuelleNummer & " gibt es bei einem offenen Posten", 999)

                                        hastagfoundVersand = True

                                        Exit While
                                    Else
                                        Protokoll.WriteEntry("Die Belegnummer " & AktuelleNummer & " gibt es bei keinem offenen Posten.", 999)

                                    End If
                                Else
                                    Protokoll.WriteEntry("Die erkannte Vorgangart bei diesem Beleg ist keine der möglichen Vorgangarten...", 999)

                                End If

                                ' Steps to the next active Vorgang with the same WebshopID.
                                BPVorgang.Next()
                            End While
                            Protokoll.WriteEntry("Es wurden keine weiteren Vorgänge mit der Shopware WebshopID: " & vorschaudemonr & " mehr gefunden.", 999)
                        Else
                            Protokoll.WriteEntry("Ein Vorgang mit der WebshopID: " & vorschaudemonr & " konnte nicht gefunden werden - somit kann nicht nach einem OP Datensatz geschaut werden.", 999)
                        End If

                        ' Archived documents are checked against the same OffenePosten table when
                        ' no active document matched.
                        If hastagfoundVersand = False Then
                            Protokoll.WriteEntry("Über einen aktiven Vorgang konnte kein OP Datensatz erkannt werden - nun wird im Vorgangarchiv geschaut, ob da was passt...Gesucht wird ein Vorgangarchivdatensatz mit der Webshopid: " & vorschaudemonr, 999)

                            AktuelleNummer = ""

                            ' The archive cursor is repositioned and searched by WebshopID exactly
                            ' as in the other branches.
                            If BPVorgangarchiv.IsRanged Then BPVorgangarchiv.CancelRange()
                            BPVorgangarchiv.First()

                            BPVorgangarchiv.Indices(BPVorgang_WSHOPIDIndex).Select()
                            BPVorgangarchiv.SetKey()
                            BPVorgangarchiv.Fields(BPVorgang_WSHOPIDFeld).AsString = vorschaudemonr

                            BPVorgangarchiv.KeyFieldCount = 1
                            If BPVorgangarchiv.GotoKey = True Then
                                While BPVorgangarchiv.Eof = False And BPVorgangarchiv.Fields(BPVorgang_WSHOPIDFeld).AsString = vorschaudemonr
                                    ' Gibt es bei den durchlaufenen Vorgängen auch einen Versand? Wenn ja, ist die Bedingung erfüllt!
                                    AktuelleNummer = StringNOTDBNull(BPVorgangarchiv.Fields("Belegnr").Text, "")

                                    Protokoll.WriteEntry("Ein Vorgang im Archiv mit der Belegnummer: " & AktuelleNummer & " hat die gesuchte Shop-ID... Die Vorgangart ist: " & StringNOTDBNull(BPVorgangarchiv.Fields("Art").Text, ""), 999)
                                    If erkannteVorgangarten.Contains(IntegerNotDBNull(BPVorgangarchiv.Fields("Art").Value, 0).ToString) Then

                                        Protokoll.WriteEntry("Die Vorgangart passt zu einer gesuchten Vorgangart", 999)

                                        ' Here the OffenePosten cursor is moved to its first
                                        ' record before its range is cancelled, as the
                                        ' Versandarchiv lookup does.
                                        BPOffenePosten.First()
                                        If BPOffenePosten.IsRanged = True Then BPOffenePosten.CancelRange()
                                        BPOffenePosten.Indices("Belegnr").Select()
                                        BPOffenePosten.SetKey()
                                        BPOffenePosten.Fields("BelegNr").AsString = AktuelleNummer
                                        ' One key field, matching the single Belegnr value set
                                        ' just above.
                                        BPOffenePosten.KeyFieldCount = 1
                                        If BPOffenePosten.GotoKey = True Then
                                            Protokoll.WriteEntry("Die Belegnummer gibt es bei einem offenen Posten", 999)

                                            hastagfoundVersand = True

                                            Exit While
                                        Else
                                            Protokoll.WriteEntry("Die Belegnummer gibt es bei keinem offenen Posten.", 999)

                                        End If
                                    Else
                                        Protokoll.WriteEntry("Die erkannte Vorgangart bei diesem Beleg ist keine der möglichen Vorgangarten...", 999)

                                    End If

                                    ' Steps to the next archived record with the same WebshopID.
                                    BPVorgangarchiv.Next()
                                End While
                                Protokoll.WriteEntry("Es wurden keine weiteren Vorgangarchivdatensätze mit der Shopware WebshopID: " & vorschaudemonr & " mehr gefunden.", 999)
                            Else
                                Protokoll.WriteEntry("Kein Vorgang im Archiv zur WebshopID gefunden.", 10)

                            End If
                        End If

                        ' The same setup-error check, based on ChkOPNichtVorhanden: no checked
                        ' Vorgangart gives red "FEHLER".
                        If ChkOPNichtVorhanden.Checked = True And erkannteVorgangarten.Count = 0 Then
                            Protokoll.WriteErrorEntry("Keine Vorgangart angekreuzt, die es nicht geben darf, um die OP zu prüfen !")
                            TxtOPVorschau.Text = "FEHLER"
                            TxtOPVorschau.BackColor = Color.Red
                            GoTo weiter
                        End If

                        ' The usual truth table: "true" when the found flag differs from
                        ' ChkOPNichtVorhanden, otherwise "false".
                        If ChkOPNichtVorhanden.Checked = True And hastagfoundVersand = False Then
                            Protokoll.WriteEntry("Es wurde kein Beleg unter offene Posten gefunden - es soll auch kein Beleg gefunden werden. Bedingung ist erfüllt.", 999)
                            TxtOPVorschau.Text = "true"
                            TxtOPVorschau.BackColor = Color.LightGreen
                            GoTo weiter

                        End If
                        If ChkOPNichtVorhanden.Checked = True And hastagfoundVersand = True Then
                            Protokoll.WriteEntry("Es wurde ein Beleg gefunden - es darf aber keiner gefunden werden. Bedingung ist nicht erfüllt.", 999)
                            TxtOPVorschau.Text = "false"
                            TxtOPVorschau.BackColor = Color.LightPink
                            GoTo weiter

                        End If
                        If ChkOPNichtVorhanden.Checked = False And hastagfoundVersand = False Then
                            Protokoll.WriteEntry("Es wurde kein Beleg gefunden - es sollte aber einer da sein. Bedingung ist nicht erfüllt.", 999)
                            TxtOPVorschau.Text = "false"
                            TxtOPVorschau.BackColor = Color.LightPink
                            GoTo weiter

                        End If
                        ' Unchecked box and an OffenePosten row found: the condition passes.
                        If ChkOPNichtVorhanden.Checked = False And hastagfoundVersand = True Then
                            Protokoll.WriteEntry("Es muss einen Beleg geben - und es gibt einen Beleg. Bedingung ist erfüllt.", 999)
                            TxtOPVorschau.Text = "true"
                            TxtOPVorschau.BackColor = Color.LightGreen
                            GoTo weiter

                        End If
                    ' The OPArchiv branch follows the same procedure with ComboOPArchiv and
                    ' BPOffenePostenHistory, but is written with nested If and ElseIf instead of
                    ' GoTo.
                    Case "COMBOOPARCHIV"
                        Protokoll.WriteEntry("Geprüft wird der Status für 'OPARCHIV' ----------------------------------------------------------------------", 999)

                        ' NoCheck does not jump here, yet it still reaches the refresh, because
                        ' nothing follows this branch inside the Select.
                        If ChkOPArchivNoCheck.Checked = True Then
                            Protokoll.WriteEntry("Das OPArchiv soll nicht geprüft werden.", 999)

                            TxtOPArchivVorschau.Text = "true"
                            TxtOPArchivVorschau.BackColor = Color.LightGreen
                        Else

                            ' Hier in der Tabelle des Vorgangs suchen.
                            erkannteVorgangarten.Clear()
                            Dim AktMLI As MultiListItem
                            ' Keys are built from the checked OPArchiv items as the untrimmed text
                            ' before the first comma.
                            For Each AktMLI In ComboOPArchiv.Items
                                AktuelleOPArchivArtName = AktMLI.Text

                                If AktuelleOPArchivArtName.Contains(",") AndAlso AktMLI.CheckState = CheckState.Checked Then
                                    Try

                                        erkannteVorgangarten.Add(Strings.Left(AktuelleOPArchivArtName, InStr(AktuelleOPArchivArtName, ",") - 1))

                                    Catch ex As Exception

                                        Protokoll.WriteErrorEntry("Fehler beim Versuch eine Vorgangart aufzunehmen: " & AktuelleOPArchivArtName & vbNewLine & ex.Message)

                                    End Try
                                End If
                            Next

                            ' Reset so the flag means that an OffenePostenHistory row was found.
                            AktuelleNummer = ""
                            hastagfoundVersand = False

                            BPVorgang.First()
                            Protokoll.WriteEntry("In den Vorgängen wird nach einem Vorgang mit der WebshopID: " & vorschaudemonr & " gesucht.", 999)

                            If BPVorgang.IsRanged Then BPVorgang.CancelRange()
                            BPVorgang.First()

                            BPVorgang.Indices(BPVorgang_WSHOPIDIndex).Select()
                            BPVorgang.SetKey()
                            BPVorgang.Fields(BPVorgang_WSHOPIDFeld).AsString = vorschaudemonr

                            BPVorgang.KeyFieldCount = 1

                            ' No active Vorgang with the ID skips the loop, and the archive pass
                            ' runs instead.
                            If BPVorgang.GotoKey = True Then
                                While BPVorgang.Eof = False And BPVorgang.Fields(BPVorgang_WSHOPIDFeld).AsString = vorschaudemonr
                                    ' Gibt es bei den durchlaufenen Vorgängen auch einen Versand? Wenn ja, ist die Bedingung erfüllt!
                                    AktuelleNummer = StringNOTDBNull(BPVorgang.Fields("Belegnr").Text, "")
                                    Protokoll.WriteEntry("Ein Vorgang mit der Belegnummer: " & AktuelleNummer & " hat die gesuchte Shop-ID... Die Vorgangart ist: " & StringNOTDBNull(BPVorgang.Fields("Art").Text, ""), 999)
                                    If erkannteVorgangarten.Contains(IntegerNotDBNull(BPVorgang.Fields("Art").Value, 0).ToString) Then

                                        Protokoll.WriteEntry("Die Vorgangart passt zu einer gesuchten Vorgangart", 999)

                                        ' The history cursor is moved to its first record, freed
                                        ' from any range and searched on Belegnr with one key
                                        ' field.
                                        BPOffenePostenHistory.First()
                                        If BPOffenePostenHistory.IsRanged = True Then BPOffenePostenHistory.CancelRange()
                                        BPOffenePostenHistory.Indices("Belegnr").Select()
                                        BPOffenePostenHistory.SetKey()
                                        BPOffenePostenHistory.Fields("BelegNr").AsString = AktuelleNummer
                                        BPOffenePostenHistory.KeyFieldCount = 1
                                        ' A hit on an active document ends the loop with the flag
                                        ' set.
                                        If BPOffenePostenHistory.GotoKey = True Then
                                            Protokoll.WriteEntry("Die Belegnummer " & AktuelleNummer & " gibt es bei einem offenen Postenarchiv", 999)

                                            hastagfoundVersand = True

                                            Exit While
                                        Else
                                            Protokoll.WriteEntry("Die Belegnummer " & AktuelleNummer & " gibt es bei keinem offenen Postenarchiv.", 999)

                                        End If
                                    Else
                                        Protokoll.WriteEntry("Die erkannte Vorgangart bei diesem Beleg ist keine der möglichen Vorgangarten...", 999)

                                    End If

                                    ' Steps to the next active Vorgang with the same WebshopID.
                                    BPVorgang.Next()
                                End While
                                Protokoll.WriteEntry("Es wurden keine weiteren Vorgänge mit der Shopware WebshopID: " & vorschaudemonr & " mehr gefunden.", 999)
                            Else
                                Protokoll.WriteEntry("Ein Vorgang mit der WebshopID: " & vorschaudemonr & " konnte nicht gefunden werden - somit kann nicht nach einem OPArchiv Datensatz geschaut werden.", 999)

                            End If

                            ' Archived Vorgang records are checked against OffenePostenHistory
                            ' only when no active document matched.
                            If hastagfoundVersand = False Then
                                Protokoll.WriteEntry("Über einen aktiven Vorgang konnte kein OPArchiv Datensatz erkannt werden - nun wird im Vorgangarchiv geschaut, ob da was passt...Gesucht wird ein Vorgangarchivdatensatz mit der Webshopid: " & vorschaudemonr, 999)

                                AktuelleNummer = ""

                                ' The same archive positioning and WebshopID key as in every other
                                ' branch.
                                If BPVorgangarchiv.IsRanged Then BPVorgangarchiv.CancelRange()
                                BPVorgangarchiv.First()

                                BPVorgangarchiv.Indices(BPVorgang_WSHOPIDIndex).Select()
                                BPVorgangarchiv.SetKey()
                                BPVorgangarchiv.Fields(BPVorgang_WSHOPIDFeld).AsString = vorschaudemonr

                                BPVorgangarchiv.KeyFieldCount = 1
                                ' A failed GotoKey leaves the flag False for the decision below.
                                If BPVorgangarchiv.GotoKey = True Then
                                    While BPVorgangarchiv.Eof = False And BPVorgangarchiv.Fields(BPVorgang_WSHOPIDFeld).AsString = vorschaudemonr
                                        ' Gibt es bei den durchlaufenen Vorgängen auch einen Versand? Wenn ja, ist die Bedingung erfüllt!
                                        AktuelleNummer = StringNOTDBNull(BPVorgangarchiv.Fields("Belegnr").Text, "")
                                        Protokoll.WriteEntry("Ein Vorgang im Archiv mit der Belegnummer: " & AktuelleNummer & " hat die gesuchte Shop-ID... Die Vorgangart ist: " & StringNOTDBNull(BPVorgangarchiv.Fields("Art").Text, ""), 999)
                                        If erkannteVorgangarten.Contains(IntegerNotDBNull(BPVorgangarchiv.Fields("Art").Value, 0).ToString) Then

                                            Protokoll.WriteEntry("Die Vorgangart passt zu einer gesuchten Vorgangart", 999)

                                            ' Here the range is cancelled without a preceding
                                            ' First, before the Belegnr search.
                                            If BPOffenePostenHistory.IsRanged = True Then BPOffenePostenHistory.CancelRange()
                                            BPOffenePostenHistory.Indices("Belegnr").Select()
                                            BPOffenePostenHistory.SetKey()
                                            BPOffenePostenHistory.Fields("BelegNr").AsString = AktuelleNummer
                                            BPOffenePostenHistory.KeyFieldCount = 1
                                            ' A hit among archived documents counts the same as
                                            ' one among active documents.
                                            If BPOffenePostenHistory.GotoKey = True Then
                                                Protokoll.WriteEntry("Die Belegnummer gibt es bei einem offenen Postenarchiv", 999)

                                                hastagfoundVersand = True

                                                Exit While
                                            Else
                                                Protokoll.WriteEntry("Die Belegnummer gibt es bei keinem offenen Postenarchiv.", 999)

                                            End If
                                        Else
                                            Protokoll.WriteEntry("Die erkannte Vorgangart bei diesem Beleg ist keine der möglichen Vorgangarten...", 999)

                                        End If

                                        ' Steps to the next archived record with the same
                                        ' WebshopID.
                                        BPVorgangarchiv.Next()
                                    End While
                                    Protokoll.WriteEntry("Es wurden keine weiteren Vorgangarchivdatensätze mit der Shopware WebshopID: " & vorschaudemonr & " mehr gefunden.", 999)
                                Else
                                    Protokoll.WriteEntry("Kein Vorgang im Archiv zur WebshopID gefunden.", 999)

                                End If
                            End If

                            ' The setup error and the four-way decision are kept apart by Else and
                            ' ElseIf, which gives the same outcome as the GoTo chains of the other
                            ' combo branches.
                            If ChkOPArchivNichtVorhanden.Checked = True And erkannteVorgangarten.Count = 0 Then
                                Protokoll.WriteErrorEntry("Keine Vorgangart angekreuzt, die es nicht geben darf, um das OPArchiv zu prüfen !")
                                TxtOPArchivVorschau.Text = "FEHLER"
                                TxtOPArchivVorschau.BackColor = Color.Red

                            Else

                                ' Checked box and nothing found: no forbidden row exists, so the
                                ' condition passes.
                                If ChkOPArchivNichtVorhanden.Checked = True And hastagfoundVersand = False Then
                                    Protokoll.WriteEntry("Es wurde kein Beleg unter offene Postenarchiv gefunden - es soll auch kein Beleg gefunden werden. Bedingung ist erfüllt.", 999)
                                    TxtOPArchivVorschau.Text = "true"
                                    TxtOPArchivVorschau.BackColor = Color.LightGreen

                                ElseIf ChkOPArchivNichtVorhanden.Checked = True And hastagfoundVersand = True Then
                                    ' Checked box and a row found: the forbidden row exists, so
                                    ' the condition fails.
                                    Protokoll.WriteEntry("Es wurde ein Beleg gefunden - es darf aber keiner gefunden werden. Bedingung ist nicht erfüllt.", 999)
                                    TxtOPArchivVorschau.Text = "false"
                                    TxtOPArchivVorschau.BackColor = Color.LightPink

                                ElseIf ChkOPArchivNichtVorhanden.Checked = False And hastagfoundVersand = False Then
                                    ' Unchecked box and nothing found: a required row is missing,
                                    ' so the condition fails.
                                    Protokoll.WriteEntry("Es wurde kein Beleg gefunden - es sollte aber einer da sein. Bedingung ist nicht erfüllt.", 999)
                                    TxtOPArchivVorschau.Text = "false"
                                    TxtOPArchivVorschau.BackColor = Color.LightPink

                                ElseIf ChkOPArchivNichtVorhanden.Checked = False And hastagfoundVersand = True Then
                                    ' Unchecked box and a row found: the required row exists, so
                                    ' the condition passes.
                                    Protokoll.WriteEntry("Es muss einen Beleg geben - und es gibt einen Beleg. Bedingung ist erfüllt.", 999)
                                    TxtOPArchivVorschau.Text = "true"
                                    TxtOPArchivVorschau.BackColor = Color.LightGreen

                                End If
                            End If
                        End If
                End Select
            End If
            'hier findet die Aktualisierung des Feldes Bedingungsformel Vorschau im oberen Tab statt

weiter:
' Both labels mark this statement, so GoTo weiter and GoTo Ausgang end the same way.
Ausgang:
            ' The overall condition display is refreshed after every branch, and also when the
            ' demo ID was empty. It is not refreshed when AktuellesControl is Nothing, because
            ' this call sits inside that test.
            Refreshgesamtbedingung()
        End If
    End Sub

End Class
