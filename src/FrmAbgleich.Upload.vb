' Runs the whole upload to the shop from the form's button, on the UI thread. It first refuses to
' start while an order download runs or the pre-check has not passed, and may ask for a password.
' It then marks the configured test articles as changed and, if needed, checks backend category
' numbers. After that, up to five background workers run strictly one after another: categories,
' articles, stock and sales, addresses, and customer prices. Each worker is started after its
' shared status field is set to LAEUFT, then waited on by pumping messages until that field
' changes, while Abbruch_Angefordert_Counter carries cancel requests. Every outcome leaves through
' one of three labelled endings that write the final status line and re-enable the buttons.
Imports System.ComponentModel

Partial Public Class FrmAbgleich
    Inherits Form


    ''' <summary>
    ''' Every exit written in this method goes through one of the labelled endings at its bottom
    ''' (Abgleich_ende, Abgleich_abgebrochen_ende, Abgleich_fehler_ende). A new early exit must jump
    ''' to one of them, or CmdUpload stays disabled and CmdUploadAbbruch stays enabled.
    ''' </summary>
    Private Sub CmdUpload_Click(sender As Object, e As EventArgs) Handles CmdUpload.Click
        Dim S As String

        Dim StpWatch As New Stopwatch

        Dim TestArtNr As String

        Dim TestartikelListe As List(Of String)

        Dim TestartikelZaehlen As Integer

        Dim TestArtikelNeueitems As String

        Dim Testlisteexklusiv As Boolean

        ' Read once at the start; below it only decides whether a status line announcing
        ' test-list-only mode is written.
        Testlisteexklusiv = FBGetProgrammParameter("BPTestartikellisteExklusiv", FBProgramParameterType.BOOLEAN, "APPPARAMETER", Nothing)

        ' The buttons are switched before any check runs, so a second click cannot start a
        ' parallel run while the guards and dialogs below are shown.
        CmdUpload.Enabled = False
        CmdUploadAbbruch.Enabled = True
        CmdAdressdublette.Enabled = False

        ' The order-side worker status fields are the guard here: if any of them reports LAEUFT,
        ' the run is refused. Control goes to Abgleich_ende, which restores the buttons without
        ' writing an error ending.
        If BGWDown_Adresse_Status = BGW_Status.LAEUFT Or
            BGWDown_VPO_Status = BGW_Status.LAEUFT Or
            BGWStatusUpload_Status = BGW_Status.LAEUFT Then

            S = "Während eines Bestellabgleichs können keine Artikel abgeglichen werden"

            Abgleich_DGVStatus_Eintragen_Ohne_Datatable(DGVStatustabelle.ARTIKEL, S, Meldungsfarbe.hellrot)

            Protokoll.WriteEntryProcedure(S, 999)

            GoTo Abgleich_ende
        End If

        ' A missing pre-check result is reported in both the article and the order status tables.
        ' The run then leaves through the error ending.
        If CBool(FBGetProgrammParameter("PRECHECKOK", FBProgramParameterType.BOOLEAN, "APPPARAMETER", Nothing)) = False Then

            Abgleich_DGVStatus_Eintragen_Ohne_Datatable(DGVStatustabelle.ARTIKEL, _
                                                         "Voraussetzungen prüfen wurde nicht ausgeführt!", _
                                                         Meldungsfarbe.hellrot)

            Abgleich_DGVStatus_Eintragen_Ohne_Datatable(DGVStatustabelle.BESTELLUNG, _
                                                         "Voraussetzungen prüfen wurde nicht ausgeführt!", _
                                                         Meldungsfarbe.hellrot)

            MessageBox.Show("Nicht alle Voraussetzungen für einen reibungslosen Ablauf sind erfüllt. Bitte starten Sie 'Voraussetzungen prüfen' und korrigieren Sie die bemängelten Fehler.",
                            "Nicht alle Voraussetzungen sind erfüllt...",
                            MessageBoxButtons.OK,
                            MessageBoxIcon.Exclamation)

            GoTo Abgleich_fehler_ende
        End If

        Dim AdrUpload As Boolean

        AdrUpload = FBGetProgrammParameter("AdrUp_Aktiv", FBProgramParameterType.BOOLEAN, "APPPARAMETER", Nothing)

        Dim IndivPreiseUpload As Boolean

        IndivPreiseUpload = FBGetProgrammParameter("KundenspezifischePreiseUebertragen", FBProgramParameterType.BOOLEAN, "APPPARAMETER", Nothing)

        Dim Kennwort As String

        ' If the stored value is empty after Trim, no dialog is shown and the run continues
        ' directly.
        Kennwort = FBHashGetProgrammParameter("SYNCUPLOADKENNWORT", FBProgramParameterType.PASSWORD).ToString.Trim

        If Kennwort <> "" Then

            ' The stored value is passed to the dialog through its label, and the dialog decides
            ' the result. Only Cancel and No stop the run; any other result, such as OK, is logged
            ' as a correct entry.
            FrmPasswordInputBox.lblKennwortVorgabe.Text = Kennwort

            Dim Antwort As DialogResult

            Antwort = FrmPasswordInputBox.ShowDialog

            If Antwort = Windows.Forms.DialogResult.Cancel Then

                Meldung = "Bei der Eingabe des Kennworts zum Abgleichen wurde Abbruch geklickt..."

                Abgleich_DGVStatus_Eintragen_Ohne_Datatable(DGVStatustabelle.ARTIKEL, _
                                                                Meldung, _
                                                                Meldungsfarbe.gelb)

                GoTo Abgleich_ende

            ElseIf Antwort = Windows.Forms.DialogResult.No Then

                Meldung = "Bei der Eingabe des Kennworts zum Abgleichen wurde ein falsches Kennwort eingegeben."

                Abgleich_DGVStatus_Eintragen_Ohne_Datatable(DGVStatustabelle.ARTIKEL, _
                                                                Meldung, _
                                                                Meldungsfarbe.rot)

                GoTo Abgleich_ende
            End If

            Meldung = "Das eingegebene Kennwort für den Abgleich ist korrekt."

            Abgleich_DGVStatus_Eintragen_Ohne_Datatable(DGVStatustabelle.ARTIKEL, _
                                                            Meldung, _
                                                            Meldungsfarbe.grün)


        End If

        S = "-------------------------------------------------------------------------" & vbNewLine
        S &= "----------------                                  -----------------------" & vbNewLine
        S &= "----------------                                  -----------------------" & vbNewLine
        S &= "----------------    Artikelabgleich gestartet     -----------------------" & vbNewLine
        S &= "----------------                                  -----------------------" & vbNewLine
        S &= "----------------                                  -----------------------" & vbNewLine
        S &= "-------------------------------------------------------------------------" & vbNewLine

        Protokoll.WriteEntry(S, 999)

        Protokoll.WriteEntry(vbNewLine & "Die maximale Protokollierung ist eingeschaltet !!!" & vbNewLine, 10)

        ' For versions below 6320 only a message box appears. The whole sync block is skipped and
        ' control falls through to Abgleich_ende, so no error ending is written to the status
        ' table.
        If SWVersioninteger < 6320 Then

            MessageBox.Show("Die erkannte Shopware Version ist zu alt - es benötigt mind. " & 6320.ToString & "!")


        Else

            ' The category-number checks run only when categories are maintained in the backend
            ' and article-to-category assignment is not switched off. Each failing check ends the
            ' run with the error ending before anything is uploaded.
            If FBGetProgrammParameter("KatPflege", FBProgramParameterType.STRING, "APPPARAMETER", Nothing).ToString = "BACKEND" _
                AndAlso CBool(FBGetProgrammParameter("ArtikelZuKategoriezuweisung_Deaktivieren", FBProgramParameterType.BOOLEAN, "APPPARAMETER", Nothing)) = False Then

                If Shopware6_Zusatzfeld_Vorhanden("CS_SC6_KatNr", "Kategorienummer", "category") = False Then

                    S = "Kategorienpflege erfolgt über Backend, das notwendige Zusatzfeld ist aber nicht vorhanden! (Konfiguration --> Einstellungen --> Synchronisation --> Kategorien --> Einstellungen)"

                    Abgleich_DGVStatus_Eintragen_Ohne_Datatable(DGVStatustabelle.ARTIKEL,
                                                                    S,
                                                                    Meldungsfarbe.rot)


                    GoTo Abgleich_fehler_ende
                End If

                Dim KatNrFehlende As List(Of String)

                ' Only the count of the returned list is used. Any category without its number
                ' stops the run, and the entries themselves are not reported here.
                KatNrFehlende = Kategorien_KatNr_vorhanden_Check(True)

                If KatNrFehlende.Count > 0 Then

                    S = "Kategorienpflege erfolgt über Backend, bei einigen Kategorien fehlt die individuelle Kategorienummer! (Konfiguration --> Einstellungen --> Synchronisation --> Kategorien --> Einstellungen)"

                    Abgleich_DGVStatus_Eintragen_Ohne_Datatable(DGVStatustabelle.ARTIKEL,
                                                                    S,
                                                                    Meldungsfarbe.rot)


                    GoTo Abgleich_fehler_ende
                End If

                Dim KatNrdoppelt As List(Of String)

                ' Same handling as the missing-number check: one duplicate entry is enough to stop
                ' the run.
                KatNrdoppelt = Kategorien_Doppelte_KatNr()

                If KatNrdoppelt.Count > 0 Then

                    S = "Kategorienpflege erfolgt über Backend, es gibt doppelte Kategorienummer! (Konfiguration --> Einstellungen --> Synchronisation --> Kategorien --> Einstellungen)"

                    Abgleich_DGVStatus_Eintragen_Ohne_Datatable(DGVStatustabelle.ARTIKEL,
                                                                    S,
                                                                    Meldungsfarbe.rot)


                    GoTo Abgleich_fehler_ende
                End If

            End If

            'Ermitteln der Testartikel, welche in jedem Fall übertragen werden sollen

            'Megrere Testartikel mit Komma getrennt im Parameter hinterlegt.
            'Leerzeichen werden entfernt

            TestArtikelNeueitems = FBGetProgrammParameter("BPTESTARTIKELLISTE", FBProgramParameterType.STRING, "APPPARAMETER", Nothing).ToString

            ' Spaces are removed and the text is upper-cased before splitting. For example, " ab 1
            ' , c2 " becomes "AB1,C2", giving the entries "AB1" and "C2".
            TestArtikelNeueitems = Replacestr(TestArtikelNeueitems, " ", "").Trim.ToUpper

            TestartikelZaehlen = 0

            ' Splitting an empty string yields one empty entry, so the list is never empty at this
            ' point; the ElseIf below tests the raw string instead. An input such as "A1,,B2" also
            ' yields an empty middle entry, which the loop skips.
            TestartikelListe = New List(Of String)(TestArtikelNeueitems.Split(CType(",", Char())))

            If IsNothing(TestartikelListe) Then

                Protokoll.WriteEntry("Kann keine Liste mit gewünschten Testartikeln erkennen.", 10)

            ElseIf TestArtikelNeueitems = "" Then
                Protokoll.WriteEntry("Keine Artikel in der Testartikelliste gefunden", 10)

            Else

                ' The count logged here is the raw number of entries, including empty and unknown
                ' ones. Only articles actually found are counted in TestartikelZaehlen.
                Protokoll.WriteEntry("Bei insgesamt " & TestartikelListe.Count.ToString & " Artikeln wird das LtzAend Datum im büro+ auf 'jetzt' gesetzt.", 999)

                'Ändern des ltzaend Datum der Testartikel zur nächsten Ausführung  dieser mitzusynchronisieren
                For Each TestArtNr In TestartikelListe

                    TestArtNr = TestArtNr.Trim

                    If TestArtNr = "" Then

                        GoTo Aktivierung_nexttestartikel
                    End If

                    ' An active range on BPArtikel is cancelled before each lookup, so the key
                    ' search below is not confined to a previous range.
                    If BPArtikel.IsRanged Then
                        BPArtikel.CancelRange()
                    End If

                    ' Only an exception whose message contains "RPC-Server" stops the run. Any
                    ' other exception from selecting the index is swallowed, and the lookup
                    ' continues with SetKey.
                    Try
                        BPArtikel.Indices("Nr").Select()

                    Catch ex As Exception

                        If ex.Message.Contains("RPC-Server") Then
                            MessageBox.Show("Der büro+ Datenbankserver ist nicht mehr erreichbar. Bitte starten Sie ShopConnectFlex neu!")
                            ' Leaves through Abgleich_ende, so the buttons come back even though
                            ' the run stopped on a lost connection.
                            GoTo Abgleich_ende
                        End If

                    End Try

                    ' SetKey, writing the key field and GotoKey must happen in this order. The
                    ' article number is the key value searched for.
                    BPArtikel.SetKey()

                    BPArtikel.Fields("ArtNr").AsString = TestArtNr

                    If BPArtikel.GotoKey Then

                        BPArtikel.AutoSetSatzDatum = True

                        BPArtikel_Edit()

                        BPArtikel.Fields("LtzAend").Value = Now

                        ' Post writes the changed date at once, so test articles stay touched even
                        ' if a later step of this run fails or is cancelled.
                        BPArtikel.Post()

                        Protokoll.WriteEntry(TestArtNr & ": Testartikel - Datum geändert", 999)

                        TestartikelZaehlen += 1

                    Else

                        Protokoll.WriteEntry(TestArtNr & ": Dieser Testartikel ist nicht vorhanden!", 999)

                    End If

Aktivierung_nexttestartikel:

                Next

            End If

            ' If no test article was found, the list is emptied, which suppresses the "Testartikel
            ' ... geprüft" status line. When at least one was found, the list keeps every entry.
            ' For example, with "A1,B2" and only A1 present, the line still reports 2.
            If TestartikelZaehlen = 0 Then

                If IsNothing(TestartikelListe) Then GoTo Testartikelliste_Check_Ende

                TestartikelListe.Clear()

            End If

Testartikelliste_Check_Ende:

            S = "Abgleich gestartet" & vbNewLine & "---------------------------------------"

            Abgleich_DGVStatus_Eintragen_Ohne_Datatable(DGVStatustabelle.ARTIKEL,
                                                                                 S,
                                                                                 Meldungsfarbe.neutral)

            If TestartikelListe.Count > 0 Then

                If TestartikelListe.Count = 1 Then
                    S = TestartikelListe.Count.ToString & " Testartikel wird in jedem Fall geprüft"

                Else
                    S = TestartikelListe.Count.ToString & " Testartikel werden in jedem Fall geprüft"

                End If

                Abgleich_DGVStatus_Eintragen_Ohne_Datatable(DGVStatustabelle.ARTIKEL,
                                                                                     S,
                                                                                     Meldungsfarbe.grün)

            End If

            If Testlisteexklusiv = True Then

                S = "Es werden ausschließlich die Artikel aus der Testliste geprüft!"


                Abgleich_DGVStatus_Eintragen_Ohne_Datatable(DGVStatustabelle.ARTIKEL,
                                                                                      S,
                                                                                      Meldungsfarbe.grün)

            End If

            ' KatPflege is read again here. With BACKEND the category worker does not run at all;
            ' with any other value the category upload runs before the article upload.
            If FBGetProgrammParameter("KatPflege", FBProgramParameterType.STRING, "APPPARAMETER", Nothing).ToString = "BACKEND" Then

                S = "Artikelkategorien werden im Backend gepflegt."

                Abgleich_DGVStatus_Eintragen_Ohne_Datatable(DGVStatustabelle.ARTIKEL,
                                                                                      S,
                                                                                      Meldungsfarbe.grün)


            Else

                Dim LtzZeitKat As DateTime

                ' The timestamp of the last successful category run is only displayed in the
                ' status line here.
                LtzZeitKat = FBGetProgrammParameter("SYNCZEIT_KAT_LTZERFOLG", FBProgramParameterType.DATE, "APPPARAMETER", Nothing)

                S = "Artikelkategorien werden abgeglichen ab: " & LtzZeitKat.ToString

                Abgleich_DGVStatus_Eintragen_Ohne_Datatable(DGVStatustabelle.ARTIKEL,
                                                             S,
                                                             Meldungsfarbe.grün)


                ' On a lost database connection, Programm_beenden is called and the method still
                ' jumps to Abgleich_ende to restore the buttons.
                If ReCheckFBConnection() = False Then

                    Abgleich_DGVStatus_Eintragen_Ohne_Datatable(DGVStatustabelle.ARTIKEL,
                                                            "Verbindung zur eigenen Firebirddatenbank getrennt. ShopConnectFlex6 muss neu gestartet werden",
                                                            Meldungsfarbe.rot)

                    Programm_beenden()
                    GoTo Abgleich_ende
                End If

                StpWatch.Restart()

                Protokoll.WriteEntryProcedure("BGWUP_ArtikelKategorien_Status = LAEUFT", 999)

                ' The status is set before the worker starts, so the wait loop below does not exit
                ' on its first check. The loop ends only once the status is changed away from
                ' LAEUFT elsewhere, or on a forced exit.
                BGWUP_ArtikelKategorien_Status = BGW_Status.LAEUFT

                ' RunWorkerAsync cannot be called on a worker that is still busy. A busy worker is
                ' therefore cancelled and awaited, then replaced by a new one with progress reporting and
                ' cancellation enabled again.
                If BGWUP_ArtikelKategorien.IsBusy Then

                    BGWUP_ArtikelKategorien.CancelAsync()
                    While BGWUP_ArtikelKategorien.IsBusy
                        Application.DoEvents()
                    End While
                    BGWUP_ArtikelKategorien.Dispose()

                    BGWUP_ArtikelKategorien = New BackgroundWorker
                    BGWUP_ArtikelKategorien.WorkerReportsProgress = True
                    BGWUP_ArtikelKategorien.WorkerSupportsCancellation = True
                    ' The status is set again after the pump loop, because DoEvents let other
                    ' handlers run while the old worker was finishing.
                    BGWUP_ArtikelKategorien_Status = BGW_Status.LAEUFT
                End If

                BGWUP_ArtikelKategorien.RunWorkerAsync()

                ' Waits on the UI thread by pumping messages, so the form and the cancel button
                ' stay responsive. While Abbruch_Angefordert_Counter is above 0, CancelAsync is
                ' sent on every pass; above 3 the loop gives up waiting. An exception in DoEvents
                ' sets the counter to 10, so the next pass exits. For example, with the counter at
                ' 4 and the status still LAEUFT, the loop exits and the check below sends the run
                ' to the error ending.
                Do Until BGWUP_ArtikelKategorien_Status <> BGW_Status.LAEUFT

                    If Abbruch_Angefordert_Counter > 0 Then
                        BGWUP_ArtikelKategorien.CancelAsync()
                    End If

                    If Abbruch_Angefordert_Counter > 3 Then
                        Exit Do
                    End If

                    Try
                        Application.DoEvents()

                    Catch ex As Exception
                        Abbruch_Angefordert_Counter = 10

                    End Try

                Loop

                ' A status of ABBRUCH leads to the cancelled ending. Any other status except
                ' FERTIG, including LAEUFT after a forced loop exit, leads to the error ending.
                ' Artikelabgleich_Abbruch runs in both cases.
                If BGWUP_ArtikelKategorien_Status <> BGW_Status.FERTIG Then

                    Artikelabgleich_Abbruch()

                    If BGWUP_ArtikelKategorien_Status <> BGW_Status.ABBRUCH Then

                        GoTo Abgleich_fehler_ende
                    End If

                    GoTo Abgleich_abgebrochen_ende

                Else

                    ' The worker finished, but a cancel was requested meanwhile. This is treated
                    ' as a cancelled run, and all later steps are skipped.
                    If Abbruch_Angefordert_Counter > 0 Then

                        Artikelabgleich_Abbruch()

                        GoTo Abgleich_abgebrochen_ende

                    Else

                        DGVSync_Statusleiste_Setzen("UP")

                    End If
                End If

            End If


            Dim LtzZeit As DateTime

            ' The timestamp of the last successful article run is only displayed in the status
            ' line here.
            LtzZeit = FBGetProgrammParameter("SYNCZEIT_ART_LTZERFOLG", FBProgramParameterType.DATE, "APPPARAMETER", Nothing)

            S = "Artikel werden abgeglichen ab: " & LtzZeit

            Abgleich_DGVStatus_Eintragen_Ohne_Datatable(DGVStatustabelle.ARTIKEL,
                                                         S,
                                                         Meldungsfarbe.grün)


            ' Same connection check as before the category step. Programm_beenden runs and the
            ' buttons are then restored via Abgleich_ende.
            If ReCheckFBConnection() = False Then

                Abgleich_DGVStatus_Eintragen_Ohne_Datatable(DGVStatustabelle.ARTIKEL,
                                                            "Verbindung zur eigenen Firebirddatenbank getrennt. ShopConnectFlex6 muss neu gestartet werden",
                                                            Meldungsfarbe.rot)

                Programm_beenden()
                GoTo Abgleich_ende
            End If

            StpWatch.Restart()

            Protokoll.WriteEntryProcedure("BGWUP_Artikel_Status = LAEUFT", 999)

            ' Same start sequence as the category worker: status first, then replace a busy
            ' worker, then RunWorkerAsync.
            BGWUP_Artikel_Status = BGW_Status.LAEUFT

            If BGWUP_Artikel.IsBusy Then

                BGWUP_Artikel.CancelAsync()
                While BGWUP_Artikel.IsBusy
                    Application.DoEvents()
                End While
                BGWUP_Artikel.Dispose()

                BGWUP_Artikel = New BackgroundWorker
                BGWUP_Artikel.WorkerReportsProgress = True
                BGWUP_Artikel.WorkerSupportsCancellation = True
                BGWUP_Artikel_Status = BGW_Status.LAEUFT
            End If

            BGWUP_Artikel.RunWorkerAsync()

            ' Same wait pattern and counter thresholds as the category loop.
            Do Until BGWUP_Artikel_Status <> BGW_Status.LAEUFT

                If Abbruch_Angefordert_Counter > 0 Then
                    BGWUP_Artikel.CancelAsync()
                End If

                If Abbruch_Angefordert_Counter > 3 Then
                    Exit Do
                End If

                Try
                    Application.DoEvents()

                Catch ex As Exception
                    Abbruch_Angefordert_Counter = 10

                End Try

            Loop

            ' Same status mapping as for categories: ABBRUCH leads to the cancelled ending,
            ' anything else except FERTIG leads to the error ending.
            If BGWUP_Artikel_Status <> BGW_Status.FERTIG Then

                Artikelabgleich_Abbruch()

                If BGWUP_Artikel_Status <> BGW_Status.ABBRUCH Then

                    GoTo Abgleich_fehler_ende
                End If

                GoTo Abgleich_abgebrochen_ende
            Else

                ' Unlike the category step, a cancel request after a finished article run leads to
                ' the error ending rather than the cancelled ending.
                If Abbruch_Angefordert_Counter > 0 Then

                    Artikelabgleich_Abbruch()

                    GoTo Abgleich_fehler_ende

                End If


                Protokoll.WriteEntry("Artikelabgleich fertig - nun werden noch offene Zubehörzuweisungen geprüft.", 999)

                ' Runs synchronously on the UI thread, only after a fully finished article run,
                ' and before the status bar is recalculated.
                Call Shopware6_Wartetabelle_abarbeiten()


                Protokoll.WriteEntry("Statuszeile wird neu berechnet und gesetzt.", 999)

                DGVSync_Statusleiste_Setzen("UP")

            End If

            Dim PhaseUHRZEITVON As String
            Dim PhaseUHRZEITBIS As String


            ' The hour limits are stored as strings. Empty values default to 0 and 23 below, which
            ' together let every hour pass. A non-numeric value makes CInt throw.
            PhaseUHRZEITVON = FBGetProgrammParameter("LagerabgleichUhrzeitVon", FBProgramParameterType.STRING, "APPPARAMETER", Nothing).ToString
            PhaseUHRZEITBIS = FBGetProgrammParameter("LagerabgleichUhrzeitBis", FBProgramParameterType.STRING, "APPPARAMETER", Nothing).ToString

            If PhaseUHRZEITVON = "" Then PhaseUHRZEITVON = "0"
            If PhaseUHRZEITBIS = "" Then PhaseUHRZEITBIS = "23"

            ' Both limits at 0 switch the stock step off completely. Control jumps past it to the
            ' address step.
            If CInt(PhaseUHRZEITVON) = 0 And CInt(PhaseUHRZEITBIS) = 0 Then

                S = "Prüfzeiten für Lagerabgleich sind beide auf 0 Uhr - Lagerbestand wird nicht übertragen."

                Protokoll.WriteEntryProcedure(S, 999)

                Abgleich_DGVStatus_Eintragen_Ohne_Datatable(DGVStatustabelle.ARTIKEL, _
                                                             S, _
                                                             Meldungsfarbe.grün)
                GoTo Lagerabgleich_Umsatz_not_OK

            End If


            ' A start hour greater than the end hour means a window across midnight, with the end
            ' hour exclusive. For example, with 22 and 6, hours 22, 23 and 0 to 5 pass, while
            ' hours 6 to 21 skip the stock step.
            If CInt(PhaseUHRZEITVON) > CInt(PhaseUHRZEITBIS) Then

                If Not ((Hour(Now) >= CInt(PhaseUHRZEITVON) And Hour(Now) <= 23) Or (Hour(Now) >= 0 And
                                    Hour(Now) < CInt(PhaseUHRZEITBIS))) Then

                    S = "Die aktuelle Uhrzeit (Stunde) liegt ausserhalb der definierten Zeiten, wann der Lagerbestand abgeglichen werden soll."

                    Protokoll.WriteEntryProcedure(S, 999)

                    Abgleich_DGVStatus_Eintragen_Ohne_Datatable(DGVStatustabelle.ARTIKEL, _
                                                                        "kein Lagerbestandabgleich (Uhrzeit)", _
                                                                        Meldungsfarbe.grün)

                    GoTo Lagerabgleich_Umsatz_not_OK

                End If

            Else

                ' In a normal window both limits are inclusive. For example, with 8 and 18, hours
                ' 8 through 18 pass, while hour 7 and hour 19 skip the stock step.
                If (Hour(Now) < CInt(PhaseUHRZEITVON) Or Hour(Now) > CInt(PhaseUHRZEITBIS)) Then


                    S = "Die aktuelle Uhrzeit (Stunde) liegt ausserhalb der definierten Zeiten, wann der Lagerbestand abgeglichen werden soll."

                    Protokoll.WriteEntryProcedure(S, 999)

                    Abgleich_DGVStatus_Eintragen_Ohne_Datatable(DGVStatustabelle.ARTIKEL, _
                                                                        "kein Lagerbestandabgleich (Uhrzeit)", _
                                                                        Meldungsfarbe.grün)

                    GoTo Lagerabgleich_Umsatz_not_OK
                End If
            End If


' Reached by falling through when the current hour lies inside the configured window.
Lagerabgleich_Umsatz_uebertragen:

            S = "Lager und Umsatz werden geprüft"

            Abgleich_DGVStatus_Eintragen_Ohne_Datatable(DGVStatustabelle.ARTIKEL, _
                                                     S, _
                                                     Meldungsfarbe.grün)


            If ReCheckFBConnection() = False Then

                Abgleich_DGVStatus_Eintragen_Ohne_Datatable(DGVStatustabelle.ARTIKEL,
                                                       "Verbindung zur Datenbank getrennt. SC6 muss neu gestartet werden",
                                                       Meldungsfarbe.rot)

                Programm_beenden()
                GoTo Abgleich_ende
            End If

            Protokoll.WriteEntryProcedure("BGWUP_LagerundUmsatz_Status = LAEUFT", 999)

            ' Same start sequence as the earlier workers, with the status set before any busy
            ' worker is replaced.
            BGWUP_LagerundUmsatz_Status = BGW_Status.LAEUFT

            If BGWUP_LagerUndUmsatz.IsBusy Then

                BGWUP_LagerUndUmsatz.CancelAsync()
                While BGWUP_LagerUndUmsatz.IsBusy
                    Application.DoEvents()
                End While
                BGWUP_LagerUndUmsatz.Dispose()

                BGWUP_LagerUndUmsatz = New BackgroundWorker
                BGWUP_LagerUndUmsatz.WorkerReportsProgress = True
                BGWUP_LagerUndUmsatz.WorkerSupportsCancellation = True
                BGWUP_LagerundUmsatz_Status = BGW_Status.LAEUFT
            End If


            BGWUP_LagerUndUmsatz.RunWorkerAsync()

            ' Same wait pattern and counter thresholds as the earlier worker loops.
            Do Until BGWUP_LagerundUmsatz_Status <> BGW_Status.LAEUFT

                If Abbruch_Angefordert_Counter > 0 Then
                    BGWUP_LagerUndUmsatz.CancelAsync()
                End If

                If Abbruch_Angefordert_Counter > 3 Then

                    Exit Do

                End If

                Try
                    Application.DoEvents()

                Catch ex As Exception
                    Abbruch_Angefordert_Counter = 10

                End Try

            Loop

            ' Same mapping as before. After a finished run, a pending cancel request leads to the
            ' error ending.
            If BGWUP_LagerundUmsatz_Status <> BGW_Status.FERTIG Then

                Artikelabgleich_Abbruch()

                If BGWUP_LagerundUmsatz_Status <> BGW_Status.ABBRUCH Then
                    GoTo Abgleich_fehler_ende

                End If

                GoTo Abgleich_abgebrochen_ende

            Else

                If Abbruch_Angefordert_Counter > 0 Then

                    Artikelabgleich_Abbruch()

                    GoTo Abgleich_fehler_ende

                Else

                    DGVSync_Statusleiste_Setzen("UP")

                End If
            End If

' Reached both after the stock step and when the time window skipped it. The address and price
' steps therefore run regardless of the stock window.
Lagerabgleich_Umsatz_not_OK:

            ' Either the Enterprise licence or the address module enables this step. The AdrUpload
            ' parameter read at the start then decides whether the step actually runs.
            If CSProgrammLizenz.EnterpriseEdition = False And CSProgrammLizenz.ModulAdressupload = False Then

                Protokoll.WriteEntry("Weder Enterprise Edition Lizenz noch Adressuploaderweiterung gefunden - kein Abgleich von Adressen in den Shop möglich.", 10)

            Else

                If AdrUpload = False Then


                    Protokoll.WriteEntry("Eine Adressupload Lizenz wurde gefunden - Adressen sollen aber nicht im Shop aktualisiert werden.", 10)

                    GoTo Adressupload_end

                End If

                S = "Adressen werden im Shop angepasst"

                Abgleich_DGVStatus_Eintragen_Ohne_Datatable(DGVStatustabelle.ARTIKEL, _
                                             S, _
                                             Meldungsfarbe.grün)


                If ReCheckFBConnection() = False Then

                    Abgleich_DGVStatus_Eintragen_Ohne_Datatable(DGVStatustabelle.ARTIKEL,
                                                       "Verbindung zur Datenbank getrennt. SC6 muss neu gestartet werden",
                                                       Meldungsfarbe.rot)

                    Programm_beenden()
                    GoTo Abgleich_ende
                End If

                Protokoll.WriteEntryProcedure("BGWUP_Adressen_Status = LAEUFT", 999)

                ' Same start sequence as the earlier workers: status first, then replace a busy
                ' worker, then RunWorkerAsync.
                BGWUP_Adresse_Status = BGW_Status.LAEUFT

                If BGWUP_Adresse.IsBusy Then

                    BGWUP_Adresse.CancelAsync()
                    While BGWUP_Adresse.IsBusy
                        Application.DoEvents()
                    End While
                    BGWUP_Adresse.Dispose()

                    BGWUP_Adresse = New BackgroundWorker
                    BGWUP_Adresse.WorkerReportsProgress = True
                    BGWUP_Adresse.WorkerSupportsCancellation = True
                    BGWUP_Adresse_Status = BGW_Status.LAEUFT
                End If


                BGWUP_Adresse.RunWorkerAsync()


                ' Same wait pattern and counter thresholds as the earlier worker loops.
                Do Until BGWUP_Adresse_Status <> BGW_Status.LAEUFT

                    If Abbruch_Angefordert_Counter > 0 Then
                        BGWUP_Adresse.CancelAsync()
                    End If

                    If Abbruch_Angefordert_Counter > 3 Then
                        Exit Do
                    End If

                    Try
                        Application.DoEvents()

                    Catch ex As Exception
                        Abbruch_Angefordert_Counter = 10

                    End Try

                Loop

                ' ABBRUCH leads to the cancelled ending, any other status except FERTIG to the
                ' error ending, and a cancel request after a finished run to the error ending.
                If BGWUP_Adresse_Status <> BGW_Status.FERTIG Then

                    Artikelabgleich_Abbruch()

                    If BGWUP_Adresse_Status <> BGW_Status.ABBRUCH Then
                        GoTo Abgleich_fehler_ende

                    End If

                    GoTo Abgleich_abgebrochen_ende
                Else

                    If Abbruch_Angefordert_Counter > 0 Then

                        Artikelabgleich_Abbruch()

                        GoTo Abgleich_fehler_ende

                    End If

                End If

Adressupload_end:

            End If

            ' This step needs the customer-price module licence, and then the IndivPreiseUpload
            ' parameter read at the start.
            If CSProgrammLizenz.ModulKundenspezifischePreise = False Then

                Protokoll.WriteEntry("Die Lizenz für kundenindividuelle Preise wurde nicht gefunden - kein Abgleich möglich.", 10)

            Else

                If IndivPreiseUpload = False Then

                    Protokoll.WriteEntry("Eine Lizenz für den Abgleich kundenindividueller Presie wurde gefunden - diese sollen aber nicht in den Shop übertragen werden.", 10)

                    GoTo IndivPreiseUpload_end

                End If

                S = "kundenindividuelle Preise werden im Shop angepasst"

                Abgleich_DGVStatus_Eintragen_Ohne_Datatable(DGVStatustabelle.ARTIKEL, _
                                             S, _
                                             Meldungsfarbe.grün)

                If ReCheckFBConnection() = False Then

                    Abgleich_DGVStatus_Eintragen_Ohne_Datatable(DGVStatustabelle.ARTIKEL,
                                                "Verbindung zur Datenbank getrennt. SC6 muss neu gestartet werden",
                                                Meldungsfarbe.rot)

                    Programm_beenden()
                    GoTo Abgleich_ende
                End If


                Protokoll.WriteEntryProcedure("BGWUP_IndivPreise_Status = LAEUFT", 999)

                ' Same start sequence as the earlier workers, with the status set before any busy
                ' worker is replaced.
                BGWUP_IndivPreise_Status = BGW_Status.LAEUFT

                If BGWUP_IndivPreise.IsBusy Then

                    BGWUP_IndivPreise.CancelAsync()
                    While BGWUP_IndivPreise.IsBusy
                        Application.DoEvents()
                    End While
                    BGWUP_IndivPreise.Dispose()

                    BGWUP_IndivPreise = New BackgroundWorker
                    BGWUP_IndivPreise.WorkerReportsProgress = True
                    BGWUP_IndivPreise.WorkerSupportsCancellation = True
                    BGWUP_IndivPreise_Status = BGW_Status.LAEUFT

                End If

                BGWUP_IndivPreise.RunWorkerAsync()


                ' Same wait pattern and counter thresholds as the earlier worker loops.
                Do Until BGWUP_IndivPreise_Status <> BGW_Status.LAEUFT

                    If Abbruch_Angefordert_Counter > 0 Then
                        BGWUP_IndivPreise.CancelAsync()
                    End If

                    If Abbruch_Angefordert_Counter > 3 Then
                        Exit Do
                    End If

                    Try
                        Application.DoEvents()

                    Catch ex As Exception
                        Abbruch_Angefordert_Counter = 10

                    End Try

                Loop

                ' Same outcome mapping as for the address worker.
                If BGWUP_IndivPreise_Status <> BGW_Status.FERTIG Then

                    Artikelabgleich_Abbruch()

                    If BGWUP_IndivPreise_Status <> BGW_Status.ABBRUCH Then
                        GoTo Abgleich_fehler_ende

                    End If

                    GoTo Abgleich_abgebrochen_ende
                Else

                    If Abbruch_Angefordert_Counter > 0 Then

                        Artikelabgleich_Abbruch()

                        GoTo Abgleich_fehler_ende

                    End If

                End If

IndivPreiseUpload_end:
            End If


            ' Written only when every enabled step ended without jumping away. Control then falls
            ' through to Abgleich_ende.
            S = "---------------------------------------" & vbNewLine & "Abgleich beendet"

            Abgleich_DGVStatus_Eintragen_Ohne_Datatable(DGVStatustabelle.ARTIKEL,
                                                         S,
                                                         Meldungsfarbe.grün)


        End If

' Normal exit. It is also used for the early refusals, the password dialog results, the version
' check and lost connections.
Abgleich_ende:

        CmdUploadAbbruch.Enabled = False

        CmdUpload.Enabled = True
        ' Stays off while an order sync, which switched it off, still runs.
        CmdAdressdublette.Enabled = CmdDownload.Enabled

        Exit Sub

' Cancelled ending: writes a red closing line and, unlike Abgleich_ende, enables the duplicate
' button unconditionally.
Abgleich_abgebrochen_ende:

        S = "---------------------------------------" & vbNewLine & "Abgleich abgebrochen"

        Abgleich_DGVStatus_Eintragen_Ohne_Datatable(DGVStatustabelle.ARTIKEL,
                                                     S,
                                                     Meldungsfarbe.rot)

        CmdUploadAbbruch.Enabled = False
        CmdUpload.Enabled = True
        CmdAdressdublette.Enabled = True


        Exit Sub


' Error ending: reached by failed checks and by workers ending with a status other than FERTIG or
' ABBRUCH. Button handling is the same as in the cancelled ending.
Abgleich_fehler_ende:

        S = "---------------------------------------" & vbNewLine & "Abgleich mit Fehler beendet"

        Abgleich_DGVStatus_Eintragen_Ohne_Datatable(DGVStatustabelle.ARTIKEL,
                             S,
                             Meldungsfarbe.rot)

        CmdUploadAbbruch.Enabled = False

        CmdUpload.Enabled = True
        CmdAdressdublette.Enabled = True


    End Sub




End Class
