' Scans a configured folder for PDF documents and recognises each file name as a credit note,
' delivery note or invoice number using configurable regular expressions. Each matched document is
' queued for upload to the web shop order it belongs to. The worker first checks all three
' configured folders. For each PDF it then looks the number up in the process archive, reads the
' web shop ID from a configured field, confirms that the order exists in the shop database, moves
' the file into the valid archive and writes a MEDIAQUEUE row. Files that fail any step are
' collected and moved into the invalid archive after the loop. The progress and completion
' handlers run on the form's thread, mirror worker messages into a status grid and the log, and
' set the run status field.
Imports System.ComponentModel
Imports System.IO
Imports System.Text.RegularExpressions

Partial Public Class FrmAbgleich
    Inherits System.Windows.Forms.Form

#Region "Dokumentenupload aus Ordnern"

    ''' <summary>
    ''' Runs on the worker thread. It returns 100 in e.Result when the folder pass finished and 0
    ''' when a required folder is missing. A problem with a single file never stops the loop; it is
    ''' only logged. Folder errors go to ProgressChanged as a FEHLER progress object, and the
    ''' class-level Meldung serves as the message buffer that the Fehler label reads.
    ''' </summary>
    Private Sub BGWUP_DokUpload_DoWork(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles BGWUP_DokUpload.DoWork
        Dim mySender As BackgroundWorker = CType(sender, BackgroundWorker)
        Dim MyProgress As New BGWProgress
        Dim FehlerText As String = ""
        ' The three folder paths come from program parameters and are later joined to file names
        ' with a backslash.
        Dim DokPath As String = FBHashGetProgrammParameter("VorgangDokUpload_OrdnerPDF", FBProgramParameterType.STRING).ToString()
        Dim DokPathArchive As String = FBHashGetProgrammParameter("VorgangDokUpload_OrdnerArchivPDF", FBProgramParameterType.STRING).ToString()
        Dim DokPathNoArchive As String = FBHashGetProgrammParameter("VorgangDokUpload_OrdnerArchivUngültigPDF", FBProgramParameterType.STRING).ToString()
        ' The patterns are trimmed, so a parameter holding only blanks counts as empty and that
        ' document type is skipped.
        Dim DokMatchPatternGS As String = FBHashGetProgrammParameter("VorgangDokUploadGS_RegEx", FBProgramParameterType.STRING).ToString.Trim()
        Dim DokMatchPatternLS As String = FBHashGetProgrammParameter("VorgangDokUploadLS_RegEx", FBProgramParameterType.STRING).ToString.Trim()
        Dim DokMatchPatternRE As String = FBHashGetProgrammParameter("VorgangDokUploadRE_RegEx", FBProgramParameterType.STRING).ToString.Trim()
        Dim BHM As Match
        ' Holds the names, with extension, of files that go to the invalid archive. They are moved
        ' in a second pass after every file has been checked.
        Dim NonMatchedFiles As New List(Of String)
        Dim NONEFile As String
        Dim ARCHIVEFile As String
        Dim NonMatchedFile As String
        Dim MatchedBelegNr As String
        Dim myCounter As Integer = 0
        Dim tempQuery As String

        ' The field name is upper-cased and later used to read the web shop ID from the archive
        ' record.
        Dim WebShopIDFeld As String = FBGetProgrammParameter("BPVorgang_WSHOPIDFeld", FBProgramParameterType.STRING, "APPPARAMETER", Nothing).ToString.ToUpper
        Dim WebShopIDIndex As String = FBGetProgrammParameter("BPVorgang_WSHOPIDIndex", FBProgramParameterType.STRING, "APPPARAMETER", Nothing).ToString.ToUpper
        Dim tempArtikelKategorie As String
        Dim WebShopID As String

        Dim tempBPID As Integer

        ' Each of the three folders must exist. A missing one is reported to the UI as FEHLER and
        ' jumps to Fehler, so no file is touched and the result becomes 0.
        If Not Directory.Exists(DokPath) Then
            Meldung = "Den Ordner, in dem die Dokumente für den Rechnungsupload abgelegt sein sollten gibt es nicht: " & vbNewLine & DokPath
            MyProgress.Art = BGWProgressArt.FEHLER
            MyProgress.Meldung = Meldung
            mySender.ReportProgress(0, MyProgress)

            GoTo Fehler
        End If

        If Not Directory.Exists(DokPathArchive) Then
            Meldung = "Den Ordner, in dem die Archivdokumente für den Rechnungsupload abgelegt werden sollen gibt es nicht: " & vbNewLine & DokPathArchive
            MyProgress.Art = BGWProgressArt.FEHLER
            MyProgress.Meldung = Meldung
            mySender.ReportProgress(0, MyProgress)

            GoTo Fehler
        End If

        If Not Directory.Exists(DokPathNoArchive) Then
            Meldung = "Den Ordner, in dem die ungültigen Dokumente für den Rechnungsupload abgelegt werden sollen gibt es nicht: " & vbNewLine & DokPathNoArchive
            MyProgress.Art = BGWProgressArt.FEHLER
            MyProgress.Meldung = Meldung
            mySender.ReportProgress(0, MyProgress)

            GoTo Fehler
        End If

        ' GetFiles lists only the top level of the source folder. myCounter counts every file, PDF
        ' or not, and later decides whether the invalid-file pass runs.
        Dim di As DirectoryInfo = New DirectoryInfo(DokPath)
        Dim f As FileInfo
        For Each f In di.GetFiles()
            myCounter += 1
            tempArtikelKategorie = ""
            MatchedBelegNr = ""
            ' The extension check ignores case, so 'A.PDF' is processed too. Any other file goes
            ' straight to the invalid list under its full name.
            If f.Extension.ToLower <> ".pdf" Then
                Protokoll.WriteEntry("Die gefundene Datei: " & f.Name & " ist keine .pdf Datei und wird daher hier nicht beachtet und aussortiert.", 999)
                NonMatchedFiles.Add(f.Name)
            Else
                NonMatchedFile = f.Name
                ' Strips the four characters of '.pdf'; for 'RE-4711.pdf' the text tested below is
                ' 'RE-4711'.
                NonMatchedFile = Strings.Left(NonMatchedFile, NonMatchedFile.Length - 4)

                ' Patterns are tried in the order credit note, delivery note, invoice, and the
                ' first success wins. An exception from Regex.Match, such as one caused by a
                ' malformed pattern, is swallowed, so that type simply counts as not matched.
                If DokMatchPatternGS <> "" Then
                    Try
                        BHM = Regex.Match(NonMatchedFile, DokMatchPatternGS)
                        If BHM.Success = True Then
                            '' BelegNr erkannt, merken und weiter gehts 
                            tempArtikelKategorie = "GUTSCHRIFT"
                            ' Only the matched part becomes the document number: a pattern '\d+'
                            ' applied to 'RE-4711' yields '4711', not the whole name.
                            MatchedBelegNr = BHM.ToString
                        End If
                    Catch ex As Exception

                    End Try
                End If

                If tempArtikelKategorie = "" Then
                    If DokMatchPatternLS <> "" Then
                        Try
                            BHM = Regex.Match(NonMatchedFile, DokMatchPatternLS)
                            If BHM.Success = True Then
                                '' BelegNr erkannt, merken und weiter gehts 
                                tempArtikelKategorie = "LIEFERSCHEIN"
                                MatchedBelegNr = BHM.ToString
                            End If
                        Catch ex As Exception

                        End Try
                    End If

                    If tempArtikelKategorie = "" Then
                        If DokMatchPatternRE <> "" Then
                            Try
                                BHM = Regex.Match(NonMatchedFile, DokMatchPatternRE)
                                If BHM.Success = True Then
                                    '' BelegNr erkannt, merken und weiter gehts 
                                    tempArtikelKategorie = "RECHNUNG"
                                    MatchedBelegNr = BHM.ToString
                                End If
                            Catch ex As Exception

                            End Try
                        End If
                    End If
                End If

                ' No pattern matched, so the file is listed for the invalid archive.
                If tempArtikelKategorie = "" Then
                    Meldung = "Im Dateiname: " & NonMatchedFile & " konnte kein Vorgangstyp erkannt werden - die nächste Datei wird geprüft."
                    Protokoll.WriteEntry(Meldung, 999)
                    NonMatchedFiles.Add(NonMatchedFile & ".pdf")

                    Continue For
                End If

                Meldung = "Der Dateiname: '" & NonMatchedFile & "' wurde bereinigt, so dass nur die Belegnummer zu erkennen ist. Erkannt wurde die Belegnummer: " & MatchedBelegNr & " - diese wird nun untersucht."
                Protokoll.WriteEntry(Meldung, 999)


                ' Any active range is cancelled so the key search covers the whole archive. The
                ' BelegNr index is selected before SetKey, and the key value is assigned between
                ' SetKey and GotoKey. GotoKey returning False means no archive record carries this
                ' number.
                BPVorgangarchiv.First()
                If BPVorgangarchiv.IsRanged Then
                    BPVorgangarchiv.CancelRange()
                End If
                BPVorgangarchiv.Indices("BelegNr").Select()
                BPVorgangarchiv.SetKey()
                BPVorgangarchiv.Fields("BelegNr").AsString = MatchedBelegNr
                If BPVorgangarchiv.GotoKey = False Then
                    Meldung = "Ein Vorgang mit der Belegnummer: " & MatchedBelegNr & " kann im Archiv nicht gefunden werden - die Prüfdatei: " & NonMatchedFile & " wird in das 'ungültige Archiv' verschoben."
                    Protokoll.WriteEntry(Meldung, 999)
                    NonMatchedFiles.Add(NonMatchedFile & ".pdf")

                    Continue For
                End If

                ' An empty string is passed as the fallback, so an absent value fails the check
                ' below just like a missing ID.
                WebShopID = StringNOTDBNull(BPVorgangarchiv.Fields(WebShopIDFeld).Text, "")

                '20250429 - der Vorgang im Archiv hat keine WebshopID
                If WebShopID = "" Then
                    Meldung = "Im Vorgangarchiv wurde ein Beleg mit der Nummer: " & MatchedBelegNr & " gefunden - der hat aber keinen Bezug zum Webshop und wird hier ignoriert."
                    Protokoll.WriteEntry(Meldung, 999)
                    NonMatchedFiles.Add(NonMatchedFile & ".pdf")

                    Continue For
                End If

                ' The ID text is turned into binary with UNHEX and compared against the id column
                ' of the shop's order table.
                tempQuery = "SELECT id FROM `order`  WHERE `order`.`id`=UNHEX('" & WebShopID & "');"
                ' OrElse short-circuits, so a value that is not purely hexadecimal is rejected
                ' before the query built above is sent. An empty answer from the shop database
                ' means no such order exists.
                If Not Regex.IsMatch(WebShopID, "^[0-9A-Fa-f]+$") OrElse MySQLGetStringVALUE(tempQuery) = "" Then
                    Meldung = "Eine Bestellung mit der WebshopID: " & WebShopID & " kann nicht gefunden werden. Dieses Dokument kann keinem Vorgang im Shop zugewiesen werden."
                    Protokoll.WriteEntry(Meldung, 999)
                    NonMatchedFiles.Add(NonMatchedFile & ".pdf")

                    Continue For
                End If

                ' The archive record's ID becomes BPID in the queue row, with 0 as the fallback.
                tempBPID = IntegerNotDBNull(BPVorgangarchiv.Fields("ID").Value, 0)

                ' The source and valid-archive paths both use the file's base name with a
                ' lower-case '.pdf'.
                NONEFile = DokPath & "\" & NonMatchedFile & ".pdf"
                ARCHIVEFile = DokPathArchive & "\" & NonMatchedFile & ".pdf"

                ' An older copy in the archive is deleted first because File.Move throws when the
                ' target already exists. A failed delete is only logged, and the following Move
                ' then fails.
                Try
                    If File.Exists(ARCHIVEFile) = True Then
                        File.Delete(ARCHIVEFile)
                    End If
                Catch ex As Exception
                    Protokoll.WriteErrorEntry("Es gab einen Fehler beim Versuch die Datei: " & ARCHIVEFile & " zu löschen: " & ex.Message)
                End Try

                Try
                    File.Move(NONEFile, ARCHIVEFile)
                    Protokoll.WriteEntry("Die Quelldatei: " & NONEFile & " wurde in den gültigen Archivordner verschoben: " & ARCHIVEFile, 10)
                Catch ex As Exception
                    Protokoll.WriteErrorEntry("Es gab einen Fehler die Datei: " & NONEFile & " in den Zielordner: " & ARCHIVEFile & " zu verschieben. Die Datei wird beim nächsten Abgleich erneut gescannt: " & ex.Message)
                    ' When the move fails, the file is not added to the invalid list. It stays in
                    ' the source folder and is scanned again on the next run.
                    Continue For
                End Try

                ' UPDATE OR INSERT ... MATCHING updates the row with the same BPID, TABLENAME,
                ' shop ID and category instead of adding a second one, so re-queuing a document
                ' replaces its path and number. Single quotes are doubled in the path and number.
                ' The shop ID passed the hex check, and the category is one of three fixed words,
                ' so neither contains quotes. PRIO 8 and POS 1 are constant.
                tempQuery = "Update or insert into MEDIAQUEUE " & _
                                "(BPID,TABLENAME,ZUWEISEN_ZU_SWID,DATEI,PRIO,POS,BPNR,META_TITLE)" & _
                                " values (" & _
                            tempBPID.ToString() & "," & _
                                     "'REDOKUPLOAD'," & _
                                     "'" & WebShopID & "'," & _
                                     "'" & ARCHIVEFile.Replace("'", "''") & "'," & _
                                 "8," & _
                                 "1," & _
                                 "'" & MatchedBelegNr.Replace("'", "''") & "'," & _
                                 "'" & tempArtikelKategorie & "'" & _
                          ") matching (BPID,TABLENAME,ZUWEISEN_ZU_SWID,META_TITLE);"

                Dim tempFehler As String = ""
                ' The helper reports failure through tempFehler, and a non-empty text triggers the
                ' rollback below.
                FBExecuteSQLNonQuery(tempQuery, Nothing, tempFehler)
                If tempFehler <> "" Then
                    Protokoll.WriteErrorEntry("Es gab einen Fehler beim Eintragen der Datei: " & ARCHIVEFile & " in die MEDIAQUEUE. Die Datei wird zurück in den Quellordner verschoben: " & tempFehler)
                    Try
                        ' Moving the file back keeps the folders in line with the queue: without a
                        ' queue row, the document is found again in the source folder on the next
                        ' run.
                        File.Move(ARCHIVEFile, NONEFile)
                    Catch ex As Exception
                        Protokoll.WriteErrorEntry("Es gab einen Fehler die Datei: " & ARCHIVEFile & " in den Quellordner: " & NONEFile & " zurück zu verschieben: " & ex.Message)
                    End Try
                End If
            End If
        Next f

        ' The second pass runs only when the folder held at least one file. Each collected name is
        ' moved from the source folder to the invalid archive, replacing an older file of the same
        ' name there. If a move fails, the file stays in the source folder.
        If myCounter <> 0 Then
            For Each NonMatchedFile In NonMatchedFiles
                NONEFile = DokPath & "\" & NonMatchedFile
                ARCHIVEFile = DokPathNoArchive & "\" & NonMatchedFile

                Try
                    If File.Exists(ARCHIVEFile) = True Then
                        File.Delete(ARCHIVEFile)
                    End If
                Catch ex As Exception
                    Protokoll.WriteErrorEntry("Es gab einen Fehler beim Versuch die Datei: " & ARCHIVEFile & " zu löschen: " & ex.Message)
                End Try

                Try
                    File.Move(NONEFile, ARCHIVEFile)
                    Protokoll.WriteEntry("Die Quelldatei: " & NONEFile & " wurde in den ungültigen Archivordner verschoben: " & ARCHIVEFile, 10)
                Catch ex As Exception
                    Protokoll.WriteErrorEntry("Es gab einen Fehler die Datei: " & NONEFile & " in den Zielordner: " & ARCHIVEFile & " zu verschieben. Die Datei wird beim nächsten Abgleich erneut gescannt: " & ex.Message)
                End Try
            Next NonMatchedFile
        End If

        ' The result is set before the cancellation check. Cancellation is only looked at after
        ' the whole folder has been processed, and when it is set, RunWorkerCompleted never reads
        ' the result.
        e.Result = 100

        If mySender.CancellationPending Then
            e.Cancel = True
            Exit Sub
        End If

        Exit Sub

' Reached only through GoTo after a missing folder. Meldung still holds that folder message, which
' is logged once more here as an error.
Fehler:
        FehlerText = Meldung
        Protokoll.WriteErrorEntry(FehlerText)

        If mySender.CancellationPending Then
            e.Cancel = True
            Exit Sub
        End If

        ' The value 0 sends RunWorkerCompleted into its final Else branch.
        e.Result = 0
    End Sub

    ''' <summary>
    ''' Runs on the form's thread for each ReportProgress call. e.UserState must be a BGWProgress,
    ''' and its Art selects how it is shown.
    ''' </summary>
    Private Sub BGWUP_DokUpload_ProgressChanged(ByVal sender As Object, ByVal e As System.ComponentModel.ProgressChangedEventArgs) Handles BGWUP_DokUpload.ProgressChanged
        Dim MyProgress As BGWProgress = CType(e.UserState, BGWProgress)
        Dim tempWatchDGV As New Stopwatch
        tempWatchDGV.Restart()

        Select Case MyProgress.Art
            Case BGWProgressArt.FORTSCHRITTSANZEIGE
                ' The label and bar are made visible on first use, and the form is repainted at
                ' once so they appear immediately.
                If LblFortschritt.Visible = False Or PBarFortschritt.Visible = False Then
                    LblFortschritt.Visible = True
                    PBarFortschritt.Visible = True
                    Me.Refresh()
                End If
                If MyProgress.Rekordanzahl > 0 Then
                    ' The counter is clamped because a ProgressBar throws when Value exceeds
                    ' Maximum. For example, Counter 53 with Rekordanzahl 50 shows '50/50' and a
                    ' full bar.
                    If MyProgress.Counter > MyProgress.Rekordanzahl Then
                        MyProgress.Counter = MyProgress.Rekordanzahl
                    End If
                    LblFortschritt.Text = MyProgress.Labeltext & MyProgress.Counter & "/" & MyProgress.Rekordanzahl
                    PBarFortschritt.Maximum = CInt(MyProgress.Rekordanzahl)
                    PBarFortschritt.Value = CInt(MyProgress.Counter)
                Else
                    ' Without a record count, only the label text is shown and the bar is drawn
                    ' full, with Maximum and Value both 1.
                    LblFortschritt.Text = MyProgress.Labeltext
                    PBarFortschritt.Maximum = 1
                    PBarFortschritt.Value = 1
                End If


            Case BGWProgressArt.DGVSTATUSMELDUNG
                ' Neutral status messages go to the order grid and are also written to the log.
                Abgleich_DGVStatus_Eintragen_Ohne_Datatable(DGVStatustabelle.BESTELLUNG, MyProgress.DGVStatusmeldung, Meldungsfarbe.neutral)
                Protokoll.WriteEntryProcedure(MyProgress.DGVStatusmeldung, 999)

            Case BGWProgressArt.DGVSTATUSMELDUNG_GELB
                ' The yellow variant differs only in the colour used in the grid.
                Abgleich_DGVStatus_Eintragen_Ohne_Datatable(DGVStatustabelle.BESTELLUNG, MyProgress.DGVStatusmeldung, Meldungsfarbe.gelb)
                Protokoll.WriteEntryProcedure(MyProgress.DGVStatusmeldung, 999)

            Case BGWProgressArt.FEHLER
                ' Errors are shown in red in the grid and logged with the worker's name as a
                ' prefix.
                Abgleich_DGVStatus_Eintragen_Ohne_Datatable(DGVStatustabelle.BESTELLUNG, MyProgress.Meldung, Meldungsfarbe.rot)
                Protokoll.WriteErrorEntry("BGWUP_DokUpload:" & MyProgress.Meldung)

            Case BGWProgressArt.MESSAGEBOX
                ' The flag stays raised while the timed dialog is open. The log records the
                ' automatic cancel answer before the dialog is shown, and exceptions from the
                ' dialog are swallowed.
                BGWMessagebox_Is_Visible = True
                Abgleich_DGVStatus_Eintragen_Ohne_Datatable(DGVStatustabelle.BESTELLUNG, MyProgress.Meldung, Meldungsfarbe.rot)

                Try

                    ' The dialog reads its close time, text, title, button and image from these
                    ' properties, so they are set before ShowDialog.
                    FrmMessageboxTimer.MessageboxCloseTime = AutoCloseMessageBoxTime
                    FrmMessageboxTimer.Messageboxmeldung = MyProgress.Meldung
                    FrmMessageboxTimer.MessageboxTitel = "FEHLER"
                    FrmMessageboxTimer.Btn = FrmMessageboxTimer.ButtonEnum.CancelButton
                    FrmMessageboxTimer.Bild = FrmMessageboxTimer.BildEnum.Abbruch
                    Protokoll.WriteErrorEntry(MyProgress.Meldung & " - automatische Bestätigung: Abbruch")
                    FrmMessageboxTimer.ShowDialog()

                    BGWMessagebox_Is_Visible = False

                Catch ex As Exception

                End Try

            Case BGWProgressArt.HINWEISFORMULAR
        End Select
    End Sub

    ''' <summary>
    ''' Runs on the form's thread after DoWork ends and sets BGWUP_DokUpload_Status to FERTIG or
    ''' ABBRUCH.
    ''' </summary>
    Private Sub BGWUP_DokUpload_RunWorkerCompleted(ByVal sender As Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles BGWUP_DokUpload.RunWorkerCompleted
        ' This local Meldung shadows the class-level field that DoWork writes.
        Dim Meldung As String

        LblFortschritt.Text = "Adressen bearbeitet."
        PBarFortschritt.Visible = False
        LblFortschritt.Visible = False

        ' Error is checked before Cancelled, and Cancelled before Result, because reading e.Result
        ' after an exception or a cancellation throws InvalidOperationException.
        If Not e.Error Is Nothing Then ' Es ist ein Fehler aufgetreten
            Meldung = "Ein Fehler ist bei UP_DokUpload aufgetreten. Bitte prüfen Sie das Protokoll und / oder mailen Sie es zur Überprüfung an Allerex."
            Abgleich_DGVStatus_Eintragen_Ohne_Datatable(DGVStatustabelle.BESTELLUNG, Meldung, Meldungsfarbe.rot)
            ' The grid shows only the short text, while the log and the message box also receive
            ' the exception message, stack trace, source and any inner exception.
            Meldung = Meldung & vbNewLine
            Meldung = Meldung & "Message: " & e.Error.Message & vbNewLine
            Meldung = Meldung & "Stacktrace: " & e.Error.StackTrace.ToString() & vbNewLine
            Meldung = Meldung & "Source: " & e.Error.Source & vbNewLine
            If Not IsNothing(e.Error.InnerException) Then
                Meldung = Meldung & "InnerException: " & e.Error.InnerException.ToString() & vbNewLine
            End If
            Protokoll.WriteErrorEntry("BGWUP_DokUpload_RunWorkerCompleted: " & Meldung)
            MessageBox.Show(Meldung, "FEHLER", MessageBoxButtons.OK, MessageBoxIcon.Error)
            BGWUP_DokUpload_Status = BGW_Status.ABBRUCH
        ElseIf e.Cancelled Then ' Der Abgleich wurde abgebrochen
            Protokoll.WriteEntryProcedure("ABBRUCH", 999)
            BGWUP_DokUpload_Status = BGW_Status.ABBRUCH
        ElseIf CInt(e.Result) = 100 Then ' Datenabruf ist fertig
            Protokoll.WriteEntryProcedure("FERTIG", 999)
            Abgleich_DGVStatus_Eintragen_Ohne_Datatable(DGVStatustabelle.BESTELLUNG, "Alle Rechnungsdokumente abgeglichen.", Meldungsfarbe.grün)
            BGWUP_DokUpload_Status = BGW_Status.FERTIG
        Else
            Meldung = "Ein Fehler ist bei UP_DokUpload aufgetreten. Bitte prüfen Sie das Protokoll."
            Abgleich_DGVStatus_Eintragen_Ohne_Datatable(DGVStatustabelle.BESTELLUNG, Meldung, Meldungsfarbe.rot)
            MessageBox.Show(Meldung, "FEHLER", MessageBoxButtons.OK, MessageBoxIcon.Error)
            BGWUP_DokUpload_Status = BGW_Status.ABBRUCH
        End If
    End Sub
#End Region

#Region "BGW Abgleich kundenindividuelle Preise"

    ''' <summary>
    ''' Follows the same completion order as the document upload handler, but for BGWUP_IndivPreise,
    ''' and reports to the article status grid. Unlike the upload handler, a cancellation is also
    ''' shown in the grid in light red.
    ''' </summary>
    Private Sub BGWUP_IndivPreise_RunWorkerCompleted(ByVal sender As Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles BGWUP_IndivPreise.RunWorkerCompleted
        Dim Meldung As String
        LblFortschritt.Text = "Kundenindividuelle Preise bearbeitet."
        PBarFortschritt.Visible = False
        LblFortschritt.Visible = False

        ' Error must be tested first here as well, since e.Result is unreadable after an
        ' exception.
        If Not e.Error Is Nothing Then ' Es ist ein Fehler aufgetreten
            Meldung = "Ein Fehler ist bei UP_IndivPreise aufgetreten. Bitte prüfen Sie das Protokoll und / oder mailen Sie es zur Überprüfung an Allerex."
            Abgleich_DGVStatus_Eintragen_Ohne_Datatable(DGVStatustabelle.ARTIKEL, Meldung, Meldungsfarbe.rot)
            Meldung = Meldung & vbNewLine
            Meldung = Meldung & "Message: " & e.Error.Message & vbNewLine
            Meldung = Meldung & "Stacktrace: " & e.Error.StackTrace.ToString() & vbNewLine
            Meldung = Meldung & "Source: " & e.Error.Source & vbNewLine
            If Not IsNothing(e.Error.InnerException) Then
                Meldung = Meldung & "InnerException: " & e.Error.InnerException.ToString() & vbNewLine
            End If
            Protokoll.WriteErrorEntry("BGWUP_IndivPreise: " & Meldung)
            MessageBox.Show(Meldung, "FEHLER", MessageBoxButtons.OK, MessageBoxIcon.Error)
            BGWUP_IndivPreise_Status = BGW_Status.ABBRUCH
        ElseIf e.Cancelled Then ' Der Abgleich wurde abgebrochen
            Abgleich_DGVStatus_Eintragen_Ohne_Datatable(DGVStatustabelle.ARTIKEL, "Abbruch", Meldungsfarbe.hellrot)
            Protokoll.WriteEntryProcedure("ABBRUCH", 999)
            BGWUP_IndivPreise_Status = BGW_Status.ABBRUCH
        ElseIf CInt(e.Result) = 100 Then ' Datenabruf ist fertig
            Protokoll.WriteEntryProcedure("FERTIG", 999)
            Abgleich_DGVStatus_Eintragen_Ohne_Datatable(DGVStatustabelle.ARTIKEL, "Alle Lager und Umsätze angepasst.", Meldungsfarbe.grün)
            BGWUP_IndivPreise_Status = BGW_Status.FERTIG
        Else
            Meldung = "Ein Fehler ist bei UP_IndivPreise aufgetreten. Bitte prüfen Sie das Protokoll und / oder mailen Sie es zur Überprüfung an Allerex."
            Abgleich_DGVStatus_Eintragen_Ohne_Datatable(DGVStatustabelle.ARTIKEL, Meldung, Meldungsfarbe.rot)
            MessageBox.Show(Meldung, "FEHLER", MessageBoxButtons.OK, MessageBoxIcon.Error)
            BGWUP_IndivPreise_Status = BGW_Status.ABBRUCH
        End If

    End Sub

    ''' <summary>
    ''' Applies the same display rules as the document upload progress handler, but writes to the
    ''' article grid. It has no yellow message type, and MESSAGEBOX and HINWEISFORMULAR requests
    ''' change nothing on screen.
    ''' </summary>
    Private Sub BGWUP_IndivPreise_ProgressChanged(ByVal sender As Object, ByVal e As System.ComponentModel.ProgressChangedEventArgs) Handles BGWUP_IndivPreise.ProgressChanged
        Dim MyProgress As BGWProgress = CType(e.UserState, BGWProgress)

        Select Case MyProgress.Art
            Case BGWProgressArt.FORTSCHRITTSANZEIGE
                If LblFortschritt.Visible = False Or PBarFortschritt.Visible = False Then
                    LblFortschritt.Visible = True
                    PBarFortschritt.Visible = True
                    Me.Refresh()
                End If
                If MyProgress.Rekordanzahl > 0 Then
                    ' The counter is clamped to the record count so the bar's Value stays within
                    ' Maximum.
                    If MyProgress.Counter > MyProgress.Rekordanzahl Then
                        MyProgress.Counter = MyProgress.Rekordanzahl
                    End If
                    LblFortschritt.Text = MyProgress.Labeltext & MyProgress.Counter & "/" & MyProgress.Rekordanzahl
                    PBarFortschritt.Maximum = CInt(MyProgress.Rekordanzahl)
                    PBarFortschritt.Value = CInt(MyProgress.Counter)
                Else
                    LblFortschritt.Text = MyProgress.Labeltext
                    PBarFortschritt.Maximum = 1
                    PBarFortschritt.Value = 1
                End If

            Case BGWProgressArt.DGVSTATUSMELDUNG
                Abgleich_DGVStatus_Eintragen_Ohne_Datatable(DGVStatustabelle.ARTIKEL, MyProgress.DGVStatusmeldung, Meldungsfarbe.neutral)
                Protokoll.WriteEntryProcedure(MyProgress.DGVStatusmeldung, 999)

            Case BGWProgressArt.FEHLER
                Abgleich_DGVStatus_Eintragen_Ohne_Datatable(DGVStatustabelle.ARTIKEL, MyProgress.Meldung, Meldungsfarbe.rot)
                Protokoll.WriteErrorEntry("BGWUP_IndivPreise:" & MyProgress.Meldung)

            Case BGWProgressArt.MESSAGEBOX
                ' Hier nie mehr FEHLER anzeigen - das macht der Datenabruf.
            Case BGWProgressArt.HINWEISFORMULAR

        End Select
    End Sub
#End Region

End Class
