' Runs a database sync inside a window. On load it decides whether a sync is due and builds a
' checklist of sync tables. It then reads each table into the local Firebird store through
' Sync_Tabelle_N_einlesen or Sync_Tabelle_S_einlesen, and compares record counts taken before and
' after the run to warn about suspicious results. Every path past the early index check ends at
' the BeendeDenVorgang label, which re-enables closing and starts a countdown timer. When that
' countdown runs out, the timer either ends the program or closes the window. The enabled state of
' CmdSchliessen doubles as a "sync running" marker that FormClosing reads.
Imports System
Imports System.Drawing
Imports System.Windows.Forms
Public Class FrmDBSync
    ''' <summary>
    ''' Countdown value for the auto-close timer: set to 20 or 10 at the end of Load, shown and
    ''' decremented on each tick, and acted on when it reaches 0.
    ''' </summary>
    Dim AutoschliessenZEIT As Integer = 0
    ''' <summary>
    ''' Drag state shared by the header panel and the headline label handlers, so a press on either
    ''' control followed by a move on the same control drags the window.
    ''' </summary>
    Dim MaustasteGedrückt As Boolean
    Dim LastLocation As Point
    ''' <summary>
    ''' While CmdSchliessen is disabled, Load is still working through the tables; in that state the
    ''' handler returns early and DBSync_gestartet stays as it is.
    ''' </summary>
    Private Sub FrmSynceinlesen_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        If CmdSchliessen.Enabled = False Then
            e.Cancel = False
            Exit Sub
        End If
        ' Only reached when closing is allowed, so the flag is cleared once the window really goes
        ' away after a finished or aborted run.
        DBSync_gestartet = False
    End Sub
    ''' <summary>
    ''' Does the whole sync synchronously. It asks for confirmation when DBSyncCheck says no sync is
    ''' needed, and fills the checklist. It takes "before" counts, processes each list item in order
    ''' and saves the start time as DBSyncDatum only after all items succeed. Finally it runs the
    ''' plausibility warnings and falls through to BeendeDenVorgang.
    ''' </summary>
    Private Sub FrmDBSynceinlesen_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Dim Meldung As String
        Dim hstartzeit As Date = Now
        Dim AnzBPArtikel As Integer = 0
        Dim AnzBPArtikel_Neuboden As Integer = 0
        Dim AnzBPArtikelkategorien As Integer = 0
        Dim AnzBPArtikelkategorien_Neuboden As Integer = 0
        Dim AnzBPIndivPreise As Integer = 0
        Dim AnzSWProducts As Integer = 0
        Dim AnzSWProducts_Neuboden As Integer = 0
        Dim AnzSWCategories As Integer = 0
        Dim AnzSWCategories_Neuboden As Integer = 0
        ' Read once here; it gates both the price items in the list (together with the license
        ' flag) and the before/after price counts, which depend on this parameter alone.
        Dim KundenspezifischePreise As Boolean = CBool(FBGetProgrammParameter("KundenspezifischePreiseUebertragen", FBProgramParameterType.BOOLEAN, "APPPARAMETER", Nothing))
        Dim AnzBPIndivPreisDatensaetze As Integer = 0
        Dim AnzSWIndivPreisDatensaetze As Integer = 0
        Dim DBSyncDatum As Date = CDate(FBGetProgrammParameter("DBSyncDatum", FBProgramParameterType.DATE, "APPPARAMETER", Nothing))
        ' Enabled before the possible early Me.Close below, so FormClosing passes its check and
        ' resets DBSync_gestartet when the user declines the sync.
        CmdSchliessen.Enabled = True
        ' Because Or does not short-circuit, DBSyncCheck runs even when the program was started
        ' with "dbsync". That comparison is case-sensitive here, unlike the ToUpper and ToLower
        ' checks at the end.
        If FrmAbgleich.DBSyncCheck() = True Or ProgrammStartParameter = "dbsync" Then
            'Start des Vorganges
        Else
            Meldung = "Der letzte DBSync war am: " & DBSyncDatum.ToString _
                    & " ein DBSync wäre somit nicht notwendig" _
                    & " - dennoch DBSync durchführen?"
            If MessageBox.Show(Meldung, "Wirklich?", MessageBoxButtons.YesNo, MessageBoxIcon.Question, _
                                                       MessageBoxDefaultButton.Button2) = DialogResult.Yes Then
                'Start des Vorganges
            Else
                'Vorgang beenden
                Me.Close()
                Exit Sub
            End If
        End If
        ' The list order fixes the processing order: all N-side tables first, then the S-side
        ' ones. Items left out here are simply never read.
        checkLBTabellen.Items.Add("büro+ Artikel")
        ' With KatPflege set to "BACKEND", category tables are neither listed nor counted, and the
        ' category warnings further down are skipped as well.
        If FBGetProgrammParameter("KatPflege", FBProgramParameterType.STRING, "APPPARAMETER", Nothing).ToString <> "BACKEND" Then
            checkLBTabellen.Items.Add("büro+ Artikelkategorien")
        End If
        If (CSProgrammLizenz.ModulKundenspezifischePreise = True) And KundenspezifischePreise = True Then
            checkLBTabellen.Items.Add("büro+ IndivPreise")
        End If
        checkLBTabellen.Items.Add("Shopware Artikel")
        If FBGetProgrammParameter("KatPflege", FBProgramParameterType.STRING, "APPPARAMETER", Nothing).ToString <> "BACKEND" Then
            checkLBTabellen.Items.Add("Shopware Artikelkategorien")
        End If
        If (CSProgrammLizenz.ModulKundenspezifischePreise = True) And KundenspezifischePreise = True Then
            checkLBTabellen.Items.Add("Shopware IndivPreise")
        End If
        'Form "frmHauptFomrm" zentrieren
        Me.Left = CInt((FrmHauptForm.Width - Me.Width) / 2) + FrmHauptForm.Left
        Me.Top = (FrmHauptForm.Top + 100)
        LblUeberschrift.Text = "Der letzte DBSync lief am: " & FBGetProgrammParameter("DBSYNCDATUM", FBProgramParameterType.DATE, "APPPARAMETER", Nothing).ToString
        PBarFortschritt.Minimum = 0
        PBarFortschritt.Maximum = 100
        PBarFortschritt.Step = 1
        LblFortschritt.Text = ""
        lblFortschrittZeit.Text = ""
        ' Disabled for the duration of the run, which makes FormClosing skip its reset and marks
        ' the sync as in progress.
        CmdSchliessen.Enabled = False
        ' Load runs before the form is visible; showing and repainting it now lets the label and
        ' checklist updates during the long synchronous loop appear on screen.
        Me.Show()
        Me.Refresh()
        ' Without the shop-marker index on the article table nothing is read. Exit Sub skips
        ' BeendeDenVorgang, so closing is enabled but no auto-close countdown starts.
        If BPIstIndexFreigeschaltet(BPTabellenname_Auswahl.ARTIKEL, BPArtikel_WebshopkennzeichenIndexfeld) = False Then
            Meldung = "Es ist kein Index (Sortierung) auf das Feld WSHOPKZ (Erweiterung für Webshop) in der Artikeltabelle gesetzt. Der Vorgang kann nicht fortgesetzt werden."
            MessageBox.Show(Meldung, "FEHLER!", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1, CType(0, MessageBoxOptions), False)
            CmdSchliessen.Enabled = True
            Exit Sub
        End If
        LblFortschritt.Visible = True
        lblFortschrittZeit.Visible = True
        PBarFortschritt.Visible = True
        CmdAbbruch.Visible = True
        FrmHauptForm.Refresh()
        Me.Refresh()
        ' Processes pending window messages so that the repaints requested just above take effect
        ' before the blocking work begins.
        Application.DoEvents()
        Protokoll.WriteEntry("----------------------------------------------------------", MeldungsTyp.Kritisch)
        Protokoll.WriteEntryProcedure("DBSync gestartet.", MeldungsTyp.Kritisch)
        Protokoll.WriteEntry("----------------------------------------------------------", MeldungsTyp.Kritisch)
        ' The "before" N-article count only includes rows with wshopkz=1, while the S-product
        ' count below takes every row. The after-counts at the end repeat these exact queries so
        ' the pairs stay comparable.
        AnzBPArtikel_Neuboden = FBGetRecordcount("SYNC_N_ARTIKEL", "Select * from Sync_N_Artikel where sync_n_artikel.wshopkz=1", Nothing)
        Protokoll.WriteEntry("SYNC_N_ARTIKEL: Vorher: Es sind aktuell: " & AnzBPArtikel_Neuboden.ToString & " büro+ Artikel in der eigenen Firebird Datenbankdatei bekannt.", MeldungsTyp.Information)
        AnzSWProducts_Neuboden = FBGetRecordcount("SYNC_S_PRODUCTS", "Select * from SYNC_S_PRODUCTS", Nothing)
        Protokoll.WriteEntry("SYNC_S_PRODUCTS: Vorher: Es sind aktuell: " & AnzSWProducts_Neuboden.ToString & " Shopware Artikel in der eigenen Firebird Datenbankdatei bekannt.", MeldungsTyp.Information)
        If FBGetProgrammParameter("KatPflege", FBProgramParameterType.STRING, "APPPARAMETER", Nothing).ToString <> "BACKEND" Then
            AnzBPArtikelkategorien_Neuboden = FBGetRecordcount("SYNC_N_ARTIKELKATEGORIEN", "Select * from Sync_N_Artikelkategorien;", Nothing)
            AnzSWCategories_Neuboden = FBGetRecordcount("SYNC_S_CATEGORIES", "Select * from SYNC_S_CATEGORIES;", Nothing)
        End If
        ' These pre-run price counts feed the vanished-data checks for individual prices at the
        ' end.
        If KundenspezifischePreise = True Then
            AnzBPIndivPreisDatensaetze = FBGetRecordcount("SYNC_N_INDIVPREISE", "Select * from Sync_N_INDIVPREISE;", Nothing)
            AnzSWIndivPreisDatensaetze = FBGetRecordcount("SYNC_S_INDIVPREISE", "Select * from Sync_S_INDIVPREISE;", Nothing)
        End If
        ' Reset just before the loop, so the DBSyncDatum saved later marks the start of table
        ' reading rather than the opening of the window.
        hstartzeit = Now
        For Index As Integer = 0 To checkLBTabellen.Items.Count - 1
            ' Selecting the row highlights the table currently being processed.
            checkLBTabellen.SelectedIndex = Index
            Protokoll.WriteEntry("Geprüft wird die " & Index.ToString & ". Tabelle:" & CStr(checkLBTabellen.Items(Index)), MeldungsTyp.Information)
            ' Any item whose label starts with "Shop" (case-insensitive) triggers a connection
            ' check first, and this happens again for every such item.
            Select Case UCase(Microsoft.VisualBasic.Left(CStr(checkLBTabellen.Items(Index)), 4))
                Case "SHOP"
                    LblAbarbeitung.Text = "Verbindung zur Shopware Datenbank wird hergestellt..."
                    Me.Refresh()
                    ' A failed check is retried once. Only a second failure writes the red status
                    ' entry and aborts through BeendeDenVorgang.
                    If Mysql_CheckTableState() = False Then
                        If Mysql_CheckTableState() = False Then
                            Protokoll.WriteErrorEntry("Fataler Fehler - die Mysql Verbindung ist gestört - hier wird abgebrochen.")
                            Meldung = "FEHLER bei der Anmeldung an die Shopware Datenbank."
                            Abgleich_DGVStatus_Eintragen_Ohne_Datatable(DGVStatustabelle.ARTIKEL, Meldung, Meldungsfarbe.rot)
                            Protokoll.WriteErrorEntry(Meldung)
                            LblAbarbeitung.Text = "Verbindung zur Shopware Datenbank konnte nicht hergestellt werden."
                            GoTo BeendeDenVorgang
                        End If
                    End If
            End Select
            ' Matches the original label text. Relabeling only touches the current item after it
            ' is processed, so later items still match their Case.
            Select Case CStr(checkLBTabellen.Items(Index))
                Case "büro+ Artikel"
                    LblAbarbeitung.Text = "büro+ Artikel werden eingelesen."
                    Protokoll.WriteEntryProcedure(LblAbarbeitung.Text, MeldungsTyp.Information)
                    ' On success the item is relabeled with its new row count, e.g. the label
                    ' followed by ": 250". On failure the run jumps to the end without saving
                    ' DBSyncDatum and without the plausibility checks.
                    If Sync_Tabelle_N_einlesen("ARTIKEL") = True Then
                        checkLBTabellen.Items(Index) = CStr(checkLBTabellen.Items(Index)) & ": " & _
                            FBGetRecordcount("SYNC_N_ARTIKEL", "", Nothing)
                    Else
                        Protokoll.WriteEntryProcedure(LblAbarbeitung.Text & " Abbruch", MeldungsTyp.Kritisch)
                        LblAbarbeitung.Text = "Abbruch"
                        GoTo BeendeDenVorgang
                    End If
                Case "büro+ Artikelkategorien"
                    LblAbarbeitung.Text = "büro+ Artikelkategorien werden eingelesen."
                    Protokoll.WriteEntryProcedure(LblAbarbeitung.Text, MeldungsTyp.Information)
                    If Sync_Tabelle_N_einlesen("ARTIKELKATEGORIEN") = True Then
                        checkLBTabellen.Items(Index) = CStr(checkLBTabellen.Items(Index)) & ": " & _
                            FBGetRecordcount("SYNC_N_ARTIKELKATEGORIEN", "", Nothing)
                    Else
                        Protokoll.WriteEntryProcedure(LblAbarbeitung.Text & " Abbruch", MeldungsTyp.Kritisch)
                        LblAbarbeitung.Text = "Abbruch"
                        GoTo BeendeDenVorgang
                    End If
                Case "büro+ IndivPreise"
                    LblAbarbeitung.Text = "büro+ kundenspezifische Preise werden eingelesen."
                    Protokoll.WriteEntryProcedure(LblAbarbeitung.Text, MeldungsTyp.Information)
                    If Sync_Tabelle_N_einlesen("INDIVPREISE") = True Then
                        checkLBTabellen.Items(Index) = CStr(checkLBTabellen.Items(Index)) & ": " & _
                           FBGetRecordcount("SYNC_N_INDIVPREISE", "", Nothing)
                    Else
                        Protokoll.WriteEntryProcedure(LblAbarbeitung.Text & " Abbruch", MeldungsTyp.Kritisch)
                        LblAbarbeitung.Text = "Abbruch"
                        GoTo BeendeDenVorgang
                    End If
                Case "Shopware Artikelkategorien"
                    LblAbarbeitung.Text = "Shopware Artikelkategorien werden eingelesen."
                    Protokoll.WriteEntryProcedure(LblAbarbeitung.Text, MeldungsTyp.Information)
                    ' S-side categories are read through the same "ARTIKELKATEGORIEN" key, but the
                    ' count comes from SYNC_S_categories.
                    If Sync_Tabelle_S_einlesen("ARTIKELKATEGORIEN") = True Then
                        checkLBTabellen.Items(Index) = CStr(checkLBTabellen.Items(Index)) & ": " & _
                           FBGetRecordcount("SYNC_S_categories", "", Nothing)
                    Else
                        Protokoll.WriteEntryProcedure(LblAbarbeitung.Text & " Abbruch", MeldungsTyp.Kritisch)
                        LblAbarbeitung.Text = "Abbruch"
                        GoTo BeendeDenVorgang
                    End If
                Case "Shopware Artikel"
                    LblAbarbeitung.Text = "Shopware Artikel werden eingelesen."
                    Protokoll.WriteEntryProcedure(LblAbarbeitung.Text, MeldungsTyp.Information)
                    If Sync_Tabelle_S_einlesen("ARTIKEL") = True Then
                        checkLBTabellen.Items(Index) = CStr(checkLBTabellen.Items(Index)) & ": " & _
                           FBGetRecordcount("SYNC_S_products", "", Nothing)
                    Else
                        Protokoll.WriteEntryProcedure(LblAbarbeitung.Text & " Abbruch", MeldungsTyp.Kritisch)
                        LblAbarbeitung.Text = "Abbruch"
                        GoTo BeendeDenVorgang
                    End If
                Case "Shopware IndivPreise"
                    LblAbarbeitung.Text = "Shopware kundenspezifische Preise werden eingelesen."
                    Protokoll.WriteEntryProcedure(LblAbarbeitung.Text, MeldungsTyp.Information)
                    If Sync_Tabelle_S_einlesen("INDIVPREISE") = True Then
                        checkLBTabellen.Items(Index) = CStr(checkLBTabellen.Items(Index)) & ": " & _
                           FBGetRecordcount("SYNC_S_INDIVPREISE", "", Nothing)
                    Else
                        Protokoll.WriteEntryProcedure(LblAbarbeitung.Text & " Abbruch", MeldungsTyp.Kritisch)
                        LblAbarbeitung.Text = "Abbruch"
                        GoTo BeendeDenVorgang
                    End If
            End Select
            ' The check mark is only set after a successful read, so unchecked items show where an
            ' aborted run stopped.
            checkLBTabellen.SetItemChecked(Index, True)
            checkLBTabellen.Refresh()
        Next Index
        LblAbarbeitung.Text = "Alle Tabellen korrekt eingelesen."
        Protokoll.WriteEntryProcedure(LblAbarbeitung.Text, MeldungsTyp.Information)
        ' Saved only after every listed table was read; any GoTo above leaves the previous sync
        ' date in place.
        FBSetProgrammParameter("DBSyncDatum", FBProgramParameterType.DATE, hstartzeit, "APPPARAMETER", Nothing)
        AnzBPArtikel = FBGetRecordcount("SYNC_N_ARTIKEL", "Select * from Sync_N_Artikel where sync_n_artikel.wshopkz=1", Nothing)
        Protokoll.WriteEntry("SYNC_N_ARTIKEL: Nachher: Es sind jetzt: " & AnzBPArtikel.ToString & " büro+ Artikel in der eigenen Firebird Datenbankdatei bekannt.", MeldungsTyp.Information)
        AnzSWProducts = FBGetRecordcount("SYNC_S_PRODUCTS", "Select * from Sync_S_PRODUCTS", Nothing)
        Protokoll.WriteEntry("SYNC_S_PRODUCTS: Nachher: Es sind jetzt: " & AnzSWProducts.ToString & " Shopware Artikel in der eigenen Firebird Datenbankdatei bekannt.", MeldungsTyp.Information)
        ' These after-counts stay 0 when categories are maintained in the backend, which is why
        ' the category checks below are gated by the same condition.
        If FBGetProgrammParameter("KatPflege", FBProgramParameterType.STRING, "APPPARAMETER", Nothing).ToString <> "BACKEND" Then
            AnzBPArtikelkategorien = FBGetRecordcount("SYNC_N_ARTIKELKATEGORIEN", "Select * from Sync_N_Artikelkategorien;", Nothing)
            AnzSWCategories = FBGetRecordcount("SYNC_S_CATEGORIES", "Select * from Sync_S_Categories;", Nothing)
        End If
        ' An absolute threshold that is independent of the before-count. For example, 7
        ' shop-marked articles trigger the warning even if there were 7 before as well.
        If AnzBPArtikel < 10 Then
            Meldung = "ShopConnectFlex6 hat weniger als 10 gültige Artikel im büro+ gefunden, die in den Shop übertragen werden sollen."
            Meldung &= vbNewLine & "Evtl. liegt hier ein Programmfehler vor." & vbNewLine
            Meldung &= "Starten Sie keinen Artikelabgleich, wenn es eigentlich mehr als 10 Artikel sein sollten," & vbNewLine
            Meldung &= "die Sie im Shop platzieren wollen!" & vbNewLine
            Meldung &= "Empfehlung: Starten Sie ShopConnectFlex erneut und machen Sie abermals einen DBSYNC." & vbNewLine
            Meldung &= "Kontaktieren Sie Allerex, wenn das Problem weiterhin besteht." & vbNewLine
            ' These threshold warnings use a close time of 60 and are not written to the error
            ' log, unlike the vanished-data warnings below, which use 0 and also call
            ' WriteErrorEntry.
            FrmMessageboxTimer.MessageboxCloseTime = 60
            FrmMessageboxTimer.Messageboxmeldung = Meldung
            FrmMessageboxTimer.MessageboxTitel = "HINWEIS - Fehler ?"
            FrmMessageboxTimer.Bild = FrmMessageboxTimer.BildEnum.Ausrufezeichen
            FrmMessageboxTimer.ShowDialog()
        End If
        If FBGetProgrammParameter("KatPflege", FBProgramParameterType.STRING, "APPPARAMETER", Nothing).ToString <> "BACKEND" Then
            If AnzBPArtikelkategorien < 3 Then
                Meldung = "ShopConnectFlex6 hat weniger als 3 gültige Artikelkategorien im büro+ gefunden, die in den Shop übertragen werden sollen." & vbNewLine
                Meldung &= "Evtl. liegt hier ein Programmfehler vor. Starten Sie keinen Artikelabgleich," & vbNewLine
                Meldung &= "wenn es eigentlich mehr als 3 Artikelkategorien sein sollten, die Sie im Shop platzieren wollen!" & vbNewLine
                Meldung &= "Empfehlung: Starten Sie ShopConnectFlex erneut und machen Sie abermals einen DBSYNC." & vbNewLine
                Meldung &= "Kontaktieren Sie Allerex, wenn das Problem weiterhin besteht."
                FrmMessageboxTimer.MessageboxCloseTime = 60
                FrmMessageboxTimer.Messageboxmeldung = Meldung
                FrmMessageboxTimer.MessageboxTitel = "HINWEIS - Fehler ?"
                FrmMessageboxTimer.Bild = FrmMessageboxTimer.BildEnum.Ausrufezeichen
                FrmMessageboxTimer.ShowDialog()
            End If
            ' Warns only when data disappeared. For example, 120 categories before and 0 after
            ' triggers it, while 0 before and 0 after, or 120 before and 5 after, does not.
            If (AnzSWCategories_Neuboden > 0) And (AnzSWCategories = 0) Then
                Meldung = "ShopConnectFlex6 hat keine Artikelkategorien aus dem Shop einlesen können." & vbNewLine
                Meldung &= "Beim letzten Abgleich waren aber: " & AnzSWCategories_Neuboden & " vorhanden." & vbNewLine
                Meldung &= "Hier könnte was nicht stimmen !" & vbNewLine
                Meldung &= "Empfehlung: Starten Sie ShopConnectFlex erneut und machen Sie abermals einen DBSYNC." & vbNewLine
                Meldung &= "Kontaktieren Sie Allerex, wenn das Problem weiterhin besteht."
                Protokoll.WriteErrorEntry(Meldung)
                FrmMessageboxTimer.MessageboxCloseTime = 0
                FrmMessageboxTimer.Messageboxmeldung = Meldung
                FrmMessageboxTimer.MessageboxTitel = "HINWEIS - Fehler ?"
                FrmMessageboxTimer.Bild = FrmMessageboxTimer.BildEnum.Ausrufezeichen
                FrmMessageboxTimer.ShowDialog()
            End If
        End If
        ' Same disappearance rule for N-side articles, using the wshopkz=1 counts from before and
        ' after the run.
        If (AnzBPArtikel_Neuboden > 0) And (AnzBPArtikel = 0) Then
            Meldung = "ShopConnectFlex hat keine Artikel aus büro+ einlesen können." & vbNewLine
            Meldung &= "Beim letzten Abgleich waren aber: " & AnzBPArtikel_Neuboden & " vorhanden." & vbNewLine
            Meldung &= "Hier könnte was nicht stimmen !" & vbNewLine
            Meldung &= "Empfehlung: Starten Sie ShopConnectFlex erneut und machen Sie abermals einen DBSYNC." & vbNewLine
            Meldung &= "Kontaktieren Sie Allerex, wenn das Problem weiterhin besteht."
            Protokoll.WriteErrorEntry(Meldung)
            FrmMessageboxTimer.MessageboxCloseTime = 0
            FrmMessageboxTimer.Messageboxmeldung = Meldung
            FrmMessageboxTimer.MessageboxTitel = "HINWEIS - Fehler ?"
            FrmMessageboxTimer.Bild = FrmMessageboxTimer.BildEnum.Ausrufezeichen
            FrmMessageboxTimer.ShowDialog()
        End If
        ' Same disappearance rule for S-side products, comparing unfiltered row counts.
        If (AnzSWProducts_Neuboden > 0) And (AnzSWProducts = 0) Then
            Meldung = "ShopConnectFlex hat keine Artikel aus aus dem Shop einlesen können." & vbNewLine
            Meldung &= "Beim letzten Abgleich waren aber: " & AnzSWProducts_Neuboden & " vorhanden." & vbNewLine
            Meldung &= "Hier könnte was nicht stimmen !" & vbNewLine
            Meldung &= "Empfehlung: Starten Sie ShopConnectFlex erneut und machen Sie abermals einen DBSYNC." & vbNewLine
            Meldung &= "Kontaktieren Sie Allerex, wenn das Problem weiterhin besteht."
            Protokoll.WriteErrorEntry(Meldung)
            FrmMessageboxTimer.MessageboxCloseTime = 0
            FrmMessageboxTimer.Messageboxmeldung = Meldung
            FrmMessageboxTimer.MessageboxTitel = "HINWEIS - Fehler ?"
            FrmMessageboxTimer.Bild = FrmMessageboxTimer.BildEnum.Ausrufezeichen
            FrmMessageboxTimer.ShowDialog()
        End If
        ' The price counts are re-taken here rather than earlier, and they depend only on the
        ' parameter. Without the license module the price tables were not re-read, so their counts
        ' are compared unchanged.
        If KundenspezifischePreise = True Then
            AnzBPIndivPreise = FBGetRecordcount("SYNC_N_INDIVPREISE", "Select * from Sync_N_INDIVPREISE;", Nothing)
            If (AnzBPIndivPreisDatensaetze > 0) And (AnzBPIndivPreise = 0) Then
                Meldung = "ShopConnectFlex hat keine individuellen Artikelpreise aus büro+ einlesen können." & vbNewLine
                Meldung &= "Beim letzten Abgleich waren aber: " & AnzBPIndivPreisDatensaetze & " vorhanden." & vbNewLine
                Meldung &= "Hier könnte was nicht stimmen !" & vbNewLine
                Meldung &= "Empfehlung: Starten Sie ShopConnectFlex erneut und machen Sie abermals einen DBSYNC." & vbNewLine
                Meldung &= "Kontaktieren Sie Allerex, wenn das Problem weiterhin besteht."
                Protokoll.WriteErrorEntry(Meldung)
                FrmMessageboxTimer.MessageboxCloseTime = 0
                FrmMessageboxTimer.Messageboxmeldung = Meldung
                FrmMessageboxTimer.MessageboxTitel = "HINWEIS - Fehler ?"
                FrmMessageboxTimer.Bild = FrmMessageboxTimer.BildEnum.Ausrufezeichen
                FrmMessageboxTimer.ShowDialog()
            End If
            Dim AnzSWIndivPreise As Integer = FBGetRecordcount("SYNC_S_INDIVPREISE", "Select * from Sync_S_INDIVPREISE;", Nothing)
            If (AnzSWIndivPreisDatensaetze > 0) And (AnzSWIndivPreise = 0) Then
                Meldung = "ShopConnectFlex hat keine individuellen Artikelpreise aus dem Shop einlesen können." & vbNewLine
                Meldung &= "Beim letzten Abgleich waren aber: " & AnzSWIndivPreisDatensaetze & " vorhanden." & vbNewLine
                Meldung &= "Hier könnte was nicht stimmen !" & vbNewLine
                Meldung &= "Empfehlung: Starten Sie ShopConnectFlex erneut und machen Sie abermals einen DBSYNC." & vbNewLine
                Meldung &= "Kontaktieren Sie Allerex, wenn das Problem weiterhin besteht."
                Protokoll.WriteErrorEntry(Meldung)
                FrmMessageboxTimer.MessageboxCloseTime = 0
                FrmMessageboxTimer.Messageboxmeldung = Meldung
                FrmMessageboxTimer.MessageboxTitel = "HINWEIS - Fehler ?"
                FrmMessageboxTimer.Bild = FrmMessageboxTimer.BildEnum.Ausrufezeichen
                FrmMessageboxTimer.ShowDialog()
            End If
        End If
        ' Reached only after a complete run, so the sync button on the comparison form is shown
        ' only then.
        CType(AnzeigeFormular, FrmAbgleich).CmdDBSync.Visible = True
        Protokoll.WriteEntry("----------------------------------------------------------", MeldungsTyp.Kritisch)
        Protokoll.WriteEntryProcedure("DBSync erledigt.", MeldungsTyp.Kritisch)
        Protokoll.WriteEntry("----------------------------------------------------------", MeldungsTyp.Kritisch)
' Common exit for success and for every abort inside the loop: it hides the progress controls,
' enables closing and starts the auto-close countdown.
BeendeDenVorgang:
        PBarFortschritt.Visible = False
        LblFortschritt.Visible = False
        lblFortschrittZeit.Visible = False
        CmdSchliessen.Enabled = True
        CmdAbbruch.Visible = False
        ' A program started only for syncing gets the longer countdown of 20, because its timer
        ' tick ends the whole program instead of just closing this window.
        If ProgrammStartParameter.ToUpper = "DBSYNC" Then
            AutoschliessenZEIT = 20
        Else
            AutoschliessenZEIT = 10
        End If
        lblAutoSchliessen.Text = "Dieses Fenster schließt sich in " & AutoschliessenZEIT.ToString _
                    & " Sekunden."
        If lblAutoSchliessen.Visible = False Then lblAutoSchliessen.Visible = True
        TimerAutoSchliessen.Enabled = True
        TimerAutoSchliessen.Start()
    End Sub
    ''' <summary>
    ''' Each tick first shows the current value and then decrements it, so the close happens on the
    ''' tick after the label shows 1. Starting at 10, that is the eleventh tick.
    ''' </summary>
    Private Sub TimerAutoSchliessen_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles TimerAutoSchliessen.Tick
        If AutoschliessenZEIT = 0 Then
            TimerAutoSchliessen.Enabled = False
            ' Started with "dbsync", the program ends here. Otherwise DBSyncCheck runs before the
            ' close button is clicked, and the click handler calls it a second time.
            If ProgrammStartParameter.ToLower = "dbsync" Then
                Call Programm_beenden()
            Else
                Call FrmAbgleich.DBSyncCheck()
                CmdSchliessen.PerformClick()
            End If
        Else
            lblAutoSchliessen.Text = "Dieses Fenster schließt sich in " & AutoschliessenZEIT.ToString _
                        & " Sekunden."
            AutoschliessenZEIT -= 1
            ' Keeps the login form hidden for as long as the countdown runs.
            If FrmLogin.Visible = True Then FrmLogin.Hide()
        End If
    End Sub
    Private Sub FrmSynceinlesen_Resize(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Resize
        ' Minimizing this window also minimizes the main form, so the pair leaves and returns
        ' together.
        If Me.WindowState = FormWindowState.Minimized Then FrmHauptForm.WindowState = FormWindowState.Minimized
    End Sub
    Private Sub CmdAbbruch_Click(sender As System.Object, e As System.EventArgs) Handles CmdAbbruch.Click
        ' Only asks the background worker to stop if it is running; it does not touch the
        ' synchronous loop in Load.
        If BGWBPSynceinlesen.IsBusy Then
            BGWBPSynceinlesen.CancelAsync()
        End If
        ' Enabling the button also lets FormClosing clear DBSync_gestartet when the window closes.
        CmdSchliessen.Enabled = True
    End Sub
    Private Sub CmdSchliessen_Click(sender As System.Object, e As System.EventArgs) Handles CmdSchliessen.Click
        Try
            ' The timer is stopped first so that a pending tick cannot call PerformClick on this
            ' button again while the window is closing.
            TimerAutoSchliessen.Stop()
            TimerAutoSchliessen.Enabled = False
            Call FrmAbgleich.DBSyncCheck()
            Me.Close()
        Catch ex As Exception
            ' The failure is logged and closing is tried once more; any error from that second
            ' attempt is swallowed so the handler never throws.
            Protokoll.WriteErrorEntry("Ein Fehler ist aufgetreten beim Versuch das Synchronisationsfenster zu schließen: " & vbNewLine & ex.Message)
            Try
                Me.Close()
            Catch ex2 As Exception

            End Try
        End Try
    End Sub
    Private Sub PanelOben_MouseDown(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles PanelOben.MouseDown
        MaustasteGedrückt = True
        ' Stores where the cursor sits inside the panel, in control coordinates, as the anchor for
        ' the move handler.
        LastLocation = e.Location
    End Sub
    Private Sub PanelOben_MouseUp(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles PanelOben.MouseUp
        MaustasteGedrückt = False
    End Sub
    Private Sub PanelOben_MouseMove(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles PanelOben.MouseMove
        If MaustasteGedrückt Then
            ' Shifts the form by how far the cursor moved from the anchor. For example, pressed at
            ' (30,10) and moved to (35,12), the form moves 5 right and 2 down.
            Me.Location = New Point((Me.Location.X - LastLocation.X) + e.X, (Me.Location.Y - LastLocation.Y) + e.Y)
            Me.Update()
        End If
    End Sub
    Private Sub LblHeadline_MouseDown(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles LblHeadline.MouseDown
        MaustasteGedrückt = True
        ' Same anchor as for the panel, taken relative to the label, so dragging works from the
        ' headline as well.
        LastLocation = e.Location
    End Sub
    Private Sub LblHeadline_MouseUp(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles LblHeadline.MouseUp
        MaustasteGedrückt = False
    End Sub
    Private Sub LblHeadline_MouseMove(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles LblHeadline.MouseMove
        If MaustasteGedrückt Then
            ' Same offset arithmetic as the panel drag, using the anchor stored by the label's
            ' MouseDown.
            Me.Location = New Point((Me.Location.X - LastLocation.X) + e.X, (Me.Location.Y - LastLocation.Y) + e.Y)
            Me.Update()
        End If
    End Sub
End Class
