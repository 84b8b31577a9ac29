' Runs the login form: on load it checks the external application version read from the registry,
' connects to the Firebird database (optionally compacting it first), applies database updates,
' reconciles the stored program version and restores saved form fields. CmdOK_Click performs the
' login through BPInitialisieren, a license check and BP_Tabellen_Initialisieren, which
' initializes a per-program table set in a fixed order and stops at the first failure. On success
' the main form opens and this form hides; on failure the COM object is released and the form
' stays open. State is shared through module values such as Meldung, FBcsb, ProgrammStartParameter
' and CSProgrammName, and through APPPARAMETER settings.
Imports System.Windows
Public Class FrmLogin

    ''' <summary>
    ''' Holds the client selected when Load split a comma-separated client list; it stays empty when
    ''' the saved text had no comma. CmdOK_Click compares it with the confirmed client, so change
    ''' detection only happens after a list was loaded.
    ''' </summary>
    Private BPBisherigerMandant As String = ""
    ''' <summary>
    ''' Collected once in FrmLogin_Load and reused for loading and saving form fields and by
    ''' ToolTipSetzen; it is Nothing until Load has run, so ToolTipSetzen must not be called
    ''' earlier.
    ''' </summary>
    Private AlleControls As ArrayList

    Private Sub CmdBPFirmenname_Click(ByVal sender As Object, ByVal e As EventArgs) Handles CmdBPFirmenname.Click

        Cursor = Cursors.WaitCursor

        ' The text box is enabled only long enough to write the fetched company name and is then
        ' disabled again, so the user can fill it only through this button; on failure the old
        ' text stays.
        If BPGetKundendaten() Then
            TxtBPFirmenname.Enabled = True
            ' StringNOTDBNull gets "" as its fallback, so a database-null company name leaves an
            ' empty field, which CmdOK_Click later rejects.
            TxtBPFirmenname.Text = StringNOTDBNull(BPKundendaten.Firmenname, "")
            TxtBPFirmenname.Enabled = False
        End If

        Cursor = Cursors.Default

    End Sub

    Private Sub FrmLogin_FormClosing(ByVal sender As Object, ByVal e As FormClosingEventArgs) Handles Me.FormClosing
        Try
            ' Any exception while hiding the splash screen is swallowed so that closing the login
            ' form is never interrupted by it.
            FrmSplashScreen.Hide()
        Catch ex As Exception

        End Try
    End Sub

    Private Sub FrmLogin_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load

        ' The diagnostic button only shows when running in the development environment; its
        ' handler hides the splash screen.
        CmdDiag.Visible = IsIde()

        Dim BPProgrammversionszahl As String

        Dim ProgrammStarten As Boolean
        Dim bpz As Integer
        Dim i As Integer

        ' The registry value is expected in the form "name|number": for "X|7200" the part before
        ' the pipe becomes "X" and the part after it "7200".
        Dim BPVersion As String = BPVersion_Registry()
        Dim BPVersionFirmenname As String = Strings.Left(BPVersion, InStr(BPVersion, "|") - 1)
        BPProgrammversionszahl = Mid(BPVersion, InStr(BPVersion, "|") + 1)

        Dim BPMandantNummern() As String

        '###################################################################
        '###################################################################
        '### Prozeduren, die überall im Programm vorhanden sein müssen. ####
        '###################################################################
        '###################################################################

        LblVersion.Text = GetProgrammversion(False)
        Text = CSProgrammName & " - Login"

        ' Any external application version below 7115 ends the program before the database is
        ' touched.
        If Val(BPProgrammversionszahl) < "7115" Then
            Meldung = "ACHTUNG - Ihre Version vom büro+ ist zu alt." & vbCrLf
            Meldung = Meldung & "Ihr Versionsstand: " & BPProgrammversionszahl & vbCrLf
            Meldung = Meldung & "Mindestversionsstand: 7115" & vbCrLf
            Meldung = Meldung & "Das Programm kann nicht fortgesetzt werden."
            MessageBox.Show(Meldung, "Programmversion zu alt!", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1, CType(0, MessageBoxOptions), False)
            MdlLoginAllgemein.Programm_beenden()
        End If

        ' Runs before every use of FBcsb below, which supplies server type, data source, port and
        ' database for all later connection steps.
        MdlLoginAllgemein.FB_Database_Connectionstring()

        'Aktuell wird das Compactieren nur über einen Startaufruf mit dem Parameter 'DBCompact' eingeleitet.
        If ProgrammStartParameter.ToLower = "dbcompact" Then
            ' Compaction is only offered for the embedded server type; on any other server the
            ' user is told how to fall back to embedded mode and the program ends.
            If Not FBcsb.ServerType = FirebirdSql.Data.FirebirdClient.FbServerType.Embedded Then

                'Wir sind in keiner Embedded Umgebung - Datenbanken lassen sich hier dann nicht compactieren.

                Meldung = "Die Datenbankdatei soll komprimiert werden. Das funktioniert nur, wenn mit der Embedded Datenbankversion gearbeitet wird!" & vbCrLf _
                        & "Trick: Auf dem Rechner, auf dem die Datenbankdatei liegt im Ordner" & vbCrLf _
                        & "c:\programdata\allerex\shopconnectflex6\datenbank  Die Datei: shopconnectflex.ini kurzzeitig umbenennen. Dann hier nochmals starten."
                MessageBox.Show(Meldung)
                MdlLoginAllgemein.Programm_beenden()
            End If

            'Datenbank komprimieren...
            If Not FBCompactDatabase(FBcsb.ToString) Then

                ' A failed compaction is only a warning; loading continues against the existing
                ' database file.
                MessageBox.Show("Warnung: Die Datenbank-Komprimierung ist fehlgeschlagen. Es wird mit der bestehenden Datenbank fortgefahren.",
                                "Wartung", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            End If
        End If

        ' When the connection fails, the form is shown with every input and OK disabled and Load
        ' exits early, so the only way out is the cancel button.
        If Not FBConnectToDatabase(FBcsb.ToString) Then

            Meldung = "Fehler beim Versuch die Datenbank zu initialisieren."
            ' Reading the data source and port is guarded separately, so a failing property only
            ' drops that detail from the message instead of aborting the message build.
            Try
                Meldung = Meldung & vbCrLf & "Datasource: " & FBcsb.DataSource
            Catch ex As Exception
            End Try

            Try
                Meldung = Meldung & vbCrLf & "Port: " & CStr(FBcsb.Port)
            Catch ex As Exception
            End Try

            Meldung = Meldung & vbCrLf & "Datenbankaliasname: " & FBcsb.Database
            ' The extra hints about the server name, port and alias files are only added for the
            ' Default (server) type, not for embedded mode.
            If FBcsb.ServerType = FirebirdSql.Data.FirebirdClient.FbServerType.Default Then
                Meldung = Meldung & vbCrLf & vbCrLf & "Zugriff über Firebird Server nicht möglich!" & vbCrLf _
                            & "Prüfen Sie den Servernamen: " & FBcsb.DataSource.ToString & ", den Port: " & FBcsb.Port.ToString _
                            & " und die aliases.conf Datei (bzw. die databases.conf bei einem Firebird 3 Server), ob es da einen Verweis auf: " _
                            & FBcsb.Database.ToString & " gibt."
            End If

            ' The splash screen is moved to the left edge and the login form shown so the error
            ' dialog appears over a visible form.
            FrmSplashScreen.Left = 2
            Me.Show()
            Refresh()
            Protokoll.WriteEntry("FrmLogin_Load: " & Meldung, 999)

            TxtBPAnmeldename.Enabled = False
            TxtBPFirmenname.Enabled = False
            TxtBPKennwort.Enabled = False
            ComboBPMandant.Enabled = False
            CmdOK.Enabled = False
            CmdDatensicherung.Enabled = False

            MsgBox(Meldung, MsgBoxStyle.Information, "FEHLER!")
            Exit Sub
        End If
        ' Failing the computer-name check ends the program right after the connection succeeds.
        If Not FBCheckComputerName() Then
            'Fehlermeldung übernimmt Funktion
            MdlLoginAllgemein.Programm_beenden()
        End If

        ' Assembled once here, after the database is reachable, because it reads stored settings.
        MdlLoginAllgemein.Email_ProtokollParameter_Zusammenstellen()

        '##############################################################################################
        '### Datenbankupdates durchführen, wenn notwendig - immer direkt und mit Abbruch am Fehler ####
        '##############################################################################################
        Call Datenbank_auf_Updates_Pruefen()

        'Protokolldateien älter als x Tage löschen:
        bpz = FBGetProgrammParameter("Protokolldateien_Loeschen_Tage", FBProgramParameterType.INTEGER, "APPPARAMETER", Nothing)
        ' A stored value of 0 means the setting was never written; it becomes 60 days and is saved
        ' so later starts read 60 directly.
        If bpz = 0 Then
            bpz = 60
            FBSetProgrammParameter("Protokolldateien_Loeschen_Tage", FBProgramParameterType.INTEGER, 60, "APPPARAMETER", Nothing)
        End If
        ' Deletes files with the TXT extension in the protocol folder that are older than bpz
        ' days.
        Call DeleteFilesAfterXDays(CommonAppDataFolder & "\Protokoll", bpz, "TXT")


        ' PROGRAMMVERSION stores the version of the build that last started against this database;
        ' 6064001 is the value this build reports as its own in the messages below.
        bpz = FBGetProgrammParameter("PROGRAMMVERSION", FBProgramParameterType.INTEGER, "APPPARAMETER", Nothing)
        ' A missing value (0) is treated as this build's version and written back, so a fresh
        ' database never triggers the version warnings.
        If bpz = 0 Then
            bpz = 6064001
            FBSetProgrammParameter("PROGRAMMVERSION", FBProgramParameterType.INTEGER, bpz, "APPPARAMETER", Nothing)

        End If

        ' For this one program, an older stored version or the "dbsync" start parameter forces a
        ' fresh synchronisation by resetting the sync date.
        If CSProgrammName.ToUpper = "SHOPCONNECTFLEX6" AndAlso (bpz < 6064001 Or ProgrammStartParameter.ToLower = "dbsync") Then

            ' PRECHECKOK is only cleared on a version change; a plain "dbsync" start keeps an
            ' already passed pre-check.
            If ProgrammStartParameter.ToLower <> "dbsync" Then
                FBSetProgrammParameter("PRECHECKOK", FBProgramParameterType.BOOLEAN, False, "APPPARAMETER", Nothing)
            End If
            ' The sync date is set to a fixed early date, so everything is treated as newer than
            ' the last sync.
            FBSetProgrammParameter("DBSYNCDATUM", FBProgramParameterType.DATE, CDate("01.01.1900"), "APPPARAMETER", Nothing)
        End If

        ' A larger stored value means a newer build already used this database: the user is warned
        ' and the value is left as it is. Example: stored 6065000 keeps 6065000.
        If bpz > 6064001 Then
            Meldung = "Laut Datenbank wurde diese Software zuletzt mit der Version: " & bpz.ToString & " gestartet." & vbCrLf
            Meldung = Meldung & "Ihre Programmversion hier ist aber die veraltete Version: " & (6064001).ToString & vbCrLf

            Meldung = Meldung & "Sie müssen auch die gleiche " & CSProgrammName & " Version auf diesem Rechner aktualisieren - ansonsten kann es zu Fehlern kommen!" & vbCrLf
            Protokoll.WriteErrorEntry(Meldung)
            MessageBox.Show(Meldung)
        ElseIf bpz < 6064001 Then
            ' An older stored value is raised to this build's version, so the reset in the block
            ' above only happens once per upgrade.
            FBSetProgrammParameter("PROGRAMMVERSION", FBProgramParameterType.INTEGER, 6064001, "APPPARAMETER", Nothing)

        End If

        ' With the "noauto" start parameter, each program passes its own list of auto-start
        ' setting names to FB_NoAutoStart_Update; unknown program names pass an empty list.
        If ProgrammStartParameter.ToLower = "noauto" Then

            Dim NoAutoAnzeigenVariable As New List(Of String)
            Select Case CSProgrammName.ToUpper
                Case "SAHNE4"
                    NoAutoAnzeigenVariable.Add("AUTOLOGON")
                Case "YEASTARBP"
                    NoAutoAnzeigenVariable.Add("AUTOLOGON")
                    NoAutoAnzeigenVariable.Add("AUTOSTARTABGLEICH")
                Case "SHOPCONNECTFLEX6"
                    NoAutoAnzeigenVariable.Add("AUTOLOGON")
                    NoAutoAnzeigenVariable.Add("AUTOSTARTABGLEICH")
                    NoAutoAnzeigenVariable.Add("AUTOSTARTARTIKELABGLEICH")
                    NoAutoAnzeigenVariable.Add("AUTOSTARTBESTELLUNGABGLEICH")
                    NoAutoAnzeigenVariable.Add("MYSQLAUTOCONNECTONOPENSETTINGS")
            End Select
            FB_NoAutoStart_Update(NoAutoAnzeigenVariable)

        End If

        ShowInTaskbar = True

        '########################################################
        '### Ende der üBERALL Prozeduren ########################
        '########################################################

        LblVersion.Text = GetProgrammversion(False)

        ' The splash screen is moved to the left edge and kept in front while the remaining
        ' startup steps run.
        FrmSplashScreen.Left = 2
        FrmSplashScreen.Refresh()
        FrmSplashScreen.BringToFront()

        '########################################################
        '### Prozeduren, die in jedem Formular vorhanden ####
        '########################################################
        'Alle Formulareinstellungen hier laden, wenn das Formular startet:
        AlleControls = PureAllControls(Me)

        'ALLGEMEIN #######################################################
        Call Pure_Formularfelder_Laden(Me, "APPPARAMETER", Nothing, AlleControls)

        ' A saved client text like "001,002" is split into combo items "001" and "002"; the first
        ' becomes selected and is remembered as the previous client for the change check in
        ' CmdOK_Click.
        If InStr(ComboBPMandant.Text, ",") > 0 Then
            BPMandantNummern = ComboBPMandant.Text.Split(CChar(","))

            For i = 0 To BPMandantNummern.Length - 1
                ComboBPMandant.Items.Add(BPMandantNummern(i))
            Next
            ' Selecting index 0 replaces the comma-separated text with the first entry, so Text no
            ' longer holds the whole list.
            ComboBPMandant.SelectedIndex = 0

            BPBisherigerMandant = ComboBPMandant.Text
        End If

        ' Repaints the form so restored field values appear before the decimal-separator check
        ' runs.
        Refresh()
        ' Dezimaltrennerzeichen ermitteln
        Call Dezimaltrennerzeichen_Pruefen()


        '########################################################
        '### Ende der üBERALL Prozeduren ########################
        '########################################################
        FrmSplashScreen.Left = 2
        FrmSplashScreen.TopMost = True

        ' The stored AUTOLOGON flag is the default decision; the start parameters below can only
        ' switch automatic login on for specific programs, never off.
        ProgrammStarten = CBool(FBGetProgrammParameter("AUTOLOGON", FBProgramParameterType.BOOLEAN, "APPPARAMETER", Nothing))

        ' "auto" forces automatic login only for YEASTARBP; for the other programs it has no
        ' effect here.
        If ProgrammStartParameter.ToLower = "auto" Then

            Select Case CSProgrammName.ToUpper
                Case "YEASTARBP"
                    ProgrammStarten = True
            End Select

        End If

        ' "importh134" forces automatic login only for CYVENOIMPORT2.
        If ProgrammStartParameter.ToLower = "importh134" Then

            Select Case CSProgrammName.ToUpper
                Case "CYVENOIMPORT2"
                    ProgrammStarten = True
            End Select

        End If

        ' Automatic login runs the same code as a manual click; a "dbsync" start also logs in
        ' automatically.
        If ProgrammStarten Or ProgrammStartParameter = "dbsync" Then

            '######################################################################################################
            '### Programm soll sich selbstständig anmelden...                                                   ###
            '######################################################################################################

            Text &= " - AUTOLOGON läuft..."
            Refresh()

            ' Both buttons are disabled so the user cannot start a second login or cancel while
            ' CmdOK_Click runs from inside Load.
            CmdAbbruch.Enabled = False
            CmdOK.Enabled = False

            ' Called synchronously from Load, so the whole login, table initialization and
            ' main-form display happen before Load returns.
            Call CmdOK_Click(Nothing, Nothing)

        Else
            '############################################################################################
            '### Version prüfen - gibt es eine aktuellere Version?
            '############################################################################################
            Select Case CSProgrammName.ToUpper
                Case "CYVENOIMPORT2"
                    'Keine Versionsprüfung bei meinem Onlinewartungsprogramm.
                Case Else
                    ' The update check is skipped for CYVENOIMPORT2; every other program queries a
                    ' program-specific address with the number 6064 and only shows a notice when
                    ' CheckForUpdate returns True.
                    If CheckForUpdate("https://www.softwarehaus.example/Dateien/V5/" & CSProgrammName & "/" & CSProgrammName & ".php",
CInt(6064)) Then
                        Meldung = "Eine neue Programmversion ist verfügbar." & vbCrLf &
                                                                                "https://www.softwarehaus.example"
                        MessageBox.Show(Meldung, "Neue Version verfügbar", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1, CType(0, MessageBoxOptions), False)
                    End If
            End Select


            ' The password is always cleared on a manual start, so a restored field value is never
            ' reused.
            TxtBPKennwort.Text = ""

            ' Focus requests made during Load may have no effect because the form is not visible
            ' yet; FrmLogin_Shown repeats it.
            TxtBPKennwort.Focus()
        End If

    End Sub

    ''' <summary>
    ''' Handles both the OK button and automatic login from Load (sender and e are Nothing then). OK
    ''' is disabled first and every exit path that keeps the form open re-enables it.
    ''' </summary>
    Private Sub CmdOK_Click(ByVal sender As Object, ByVal e As EventArgs) Handles CmdOK.Click

        Dim BPHauptMandantenliste As String
        Dim BPAngemeldeterBenutzername As String
        Dim DaSiScript As FBDasiScriptStruct
        Dim BPProgrammversionszahl As Integer
        Dim MyProcessStartInfo As New ProcessStartInfo()

        CmdOK.Enabled = False

        '#########################################################################################
        '### Login starten: Daten aus dem Login in die Konstantendatei übertragen und testen  ####
        '#########################################################################################
        If TxtBPFirmenname.Text = "" Then
            ' An empty company name stops the login before any connection attempt; the value is
            ' fetched with CmdBPFirmenname.
            MessageBox.Show("Der Firmenname darf nicht leer sein. Klicken Sie auf den Button mit den 3 Punkten.")
            CmdOK.Enabled = True
            Exit Sub
        End If
        ' The placeholder text is compared case-insensitively, so "<FIRMENNAME>" is rejected as
        ' well.
        If TxtBPFirmenname.Text.ToLower = "<firmenname>" Then
            MessageBox.Show("Der Firmenname ist noch nicht korrekt. Klicken Sie auf den Button mit den 3 Punkten.")
            CmdOK.Enabled = True
            Exit Sub
        End If
        Cursor = Cursors.WaitCursor
        ' The bar starts at 1 of 100 only as a visible sign of activity;
        ' BP_Tabellen_Initialisieren later resets the maximum to the table count.
        PBarFortschritt.Minimum = 0
        PBarFortschritt.Maximum = 100
        PBarFortschritt.Value = 1
        PBarFortschritt.Visible = True
        Refresh()

        Protokoll.WriteEntry("Login: Initialisierung startet...", 999)
        ' BPInitialisieren gets the login name, password, client and company name plus the fixed
        ' "NEXT"; a False result skips to the failure handling at the end of this method.
        If BPInitialisieren(TxtBPAnmeldename.Text, TxtBPKennwort.Text, ComboBPMandant.Text, TxtBPFirmenname.Text, "NEXT") Then

            'Programm Lizenz festlegen:
            CSProgrammLizenzcheck()

            ' An invalid license does not stop the login by itself: OK continues in demo mode,
            ' Cancel ends the program.
            If Not CSProgrammLizenz.LizenzIstGueltig Then

                Meldung = "Entweder ist das Lizenzdatum überschritten oder es wurde keine gültige Lizenzdatei gefunden." & vbCrLf
                Meldung = Meldung & vbCrLf
                Meldung = Meldung & vbCrLf & "Bitte setzen Sie sich mit der Firma Allerex Hard- & Software GmbH in Verbindung." & vbCrLf
                Meldung = Meldung & vbCrLf & "Die Lizenzdatei muss in folgenden Ordner kopiert werden: "
                Meldung = Meldung & vbCrLf & CommonAppDataFolder & "\Lizenz"
                Meldung = Meldung & vbCrLf & vbCrLf
                Meldung = Meldung & "Das Programm startet als DEMO VERSION." & vbCrLf
                Meldung = Meldung & "Bitte bestätigen oder abbrechen."

                ' Opens the license folder in the shell so the user can place the license file; a
                ' missing folder is ignored here.
                MyProcessStartInfo.FileName = CommonAppDataFolder & "\Lizenz"
                MyProcessStartInfo.WindowStyle = ProcessWindowStyle.Normal

                Try
                    Process.Start(MyProcessStartInfo)
                Catch ex As Exception
                End Try

                Protokoll.WriteEntryProcedure(Meldung, 999)
                ' Only the Cancel result ends the program; closing the dialog otherwise counts as
                ' confirming demo mode.
                If MessageBox.Show(Meldung, "Ungültige Lizenz", MessageBoxButtons.OKCancel, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1, CType(0, MessageBoxOptions), False) = DialogResult.Cancel Then
                    Protokoll.WriteEntry("Das Programm wurde beendet.", 999)
                    Protokoll.Close()
                    ' The protocol is closed before the form and the program end, so the final
                    ' entry is written.
                    Close()
                    MdlLoginAllgemein.Programm_beenden()
                Else
                    Protokoll.WriteEntry("Das Programm startet im DEMO Modus - das wurde bestätigt.", 999)
                End If

            End If


            MdlLoginAllgemein.Tempordner_Initialisieren()
            ' The client is stored in upper case from here on; the change check and window titles
            ' below use this form.
            ComboBPMandant.Text = ComboBPMandant.Text.ToUpper

            ' Form fields are saved before the tables are initialized, so the entered values are
            ' kept even when the following step fails.
            Call Pure_Formularfelder_Schreiben(Me, "APPPARAMETER", Nothing, AlleControls)

            ' A False result falls through to the same failure handling as a failed
            ' BPInitialisieren.
            If BP_Tabellen_Initialisieren() Then

                'Lizenz sollte gültig sein - hole das Ablaufdatum und mache gfs. eine Meldung:
                If CSProgrammLizenz.LizenzIstGueltig Then

                    ' An expiry date that CheckAblaufdatum rejects ends the program even after a
                    ' successful login.
                    If Not CheckAblaufdatum(CSProgrammLizenz.LizenzEndeDatum) Then
                        MdlLoginAllgemein.Programm_beenden()
                        Exit Sub
                    Else
                        If CSProgrammLizenz.LizenzIstGueltig Then
                            Dim bpz As Long

                            ' The warning appears once fewer than five days remain. Example: an
                            ' end date exactly 3 days from now gives DateDiff 3, plus 1, so the
                            ' message says 4 days.
                            If DateAdd(DateInterval.Day, 5, Now) > CSProgrammLizenz.LizenzEndeDatum Then
                                bpz = DateDiff(DateInterval.Day, Now, CSProgrammLizenz.LizenzEndeDatum) + 1

                                Meldung = "Die Lizenz von " & CSProgrammName & " läuft in " & bpz & " Tagen ab - bitte setzen Sie sich rechtzeitig mit der Firma Allerex Hard- & Software GmbH in Verbindung." & vbCrLf _
                                        & "Das Programm wird sonst nicht starten."
                                Protokoll.WriteEntryProcedure(Meldung, 999)
                                ' The timed message form is configured through its shared
                                ' properties before ShowDialog; MessageboxCloseTime is set to 20.
                                FrmMessageboxTimer.Messageboxmeldung = Meldung
                                FrmMessageboxTimer.MessageboxTitel = "Lizenz läuft ab..."
                                FrmMessageboxTimer.Bild = FrmMessageboxTimer.BildEnum.Ausrufezeichen
                                FrmMessageboxTimer.MessageboxCloseTime = 20
                                FrmMessageboxTimer.Btn = FrmMessageboxTimer.ButtonEnum.OKButton
                                FrmMessageboxTimer.ShowInTaskbar = True

                                FrmMessageboxTimer.BringToFront()
                                FrmMessageboxTimer.TopMost = True
                                FrmMessageboxTimer.ShowDialog()
                            End If

                        End If

                    End If
                End If

                ' Both the database file name and program name of the backup script are set to
                ' CSProgrammName before FBDaSiScript_erstellen builds it.
                DaSiScript.Datenbankdateiname = CSProgrammName
                DaSiScript.ProgrammName = CSProgrammName
                FBDaSiScript_erstellen(DaSiScript)

                ' Only SHOPCONNECTFLEX6 has extra post-login steps; SAHNE4 and every other program
                ' skip this block.
                Select Case CSProgrammName.ToUpper

                    Case "SAHNE4"

                    Case "SHOPCONNECTFLEX6"
                        'Protokollieren, wenn ein Mandantenwechsel stattgefunden hat:
                        If BPBisherigerMandant.ToUpper <> "" AndAlso BPBisherigerMandant <> ComboBPMandant.Text.ToUpper Then

                            ' Changing the client, for example from "001" to "002", invalidates
                            ' the pre-check and resets the sync date so the next synchronisation
                            ' starts from scratch.
                            FBSetProgrammParameter("PRECHECKOK", FBProgramParameterType.BOOLEAN, False, "APPPARAMETER", Nothing)
                            FBSetProgrammParameter("DBSYNCDATUM", FBProgramParameterType.DATE, CDate("01.01.1900"), "APPPARAMETER", Nothing)

                            Meldung = "Sie haben den Mandanten gewechselt - Prüfen Sie die Feldzuweisungen!" & vbCrLf
                            Meldung = Meldung & "der bisherige Mandant war: " & BPBisherigerMandant & vbCrLf
                            Meldung = Meldung & "der neue Mandant ist: " & ComboBPMandant.Text.ToUpper
                            Protokoll.WriteEntryProcedure(Meldung, 999)
                            MessageBox.Show(Meldung)
                        End If
                        ' The stored version is read again because Load may have written it; 0 is
                        ' again treated as this build's version.
                        BPProgrammversionszahl = CInt(FBGetProgrammParameter("PROGRAMMVERSION", FBProgramParameterType.INTEGER, "APPPARAMETER", Nothing))
                        If BPProgrammversionszahl = 0 Then
                            BPProgrammversionszahl = 6064001
                            FBSetProgrammParameter("PROGRAMMVERSION", FBProgramParameterType.INTEGER, BPProgrammversionszahl, "APPPARAMETER", Nothing)
                        End If

                        ' Any stored version other than this build's, such as a newer 6065000 that
                        ' Load leaves unchanged, resets the sync date on every login; "dbsync"
                        ' does so too but keeps PRECHECKOK.
                        If BPProgrammversionszahl <> 6064001 Or (ProgrammStartParameter.ToLower = "dbsync") Then

                            'Prüfen, ob das abgeglichen werden muss
                            If ProgrammStartParameter.ToLower <> "dbsync" Then
                                FBSetProgrammParameter("PRECHECKOK", FBProgramParameterType.BOOLEAN, False, "APPPARAMETER", Nothing)
                            End If

                            FBSetProgrammParameter("DBSYNCDATUM", FBProgramParameterType.DATE, CDate("01.01.1900"), "APPPARAMETER", Nothing)
                        End If

                End Select

                ' The client list returned by BPMandanten_Auflisten for the chosen client is saved
                ' as BPMANDANT for later starts.
                BPHauptMandantenliste = BPMandanten_Auflisten(ComboBPMandant.Text)
                FBSetProgrammParameter("BPMANDANT", FBProgramParameterType.STRING, BPHauptMandantenliste, "APPPARAMETER", Nothing)

                Meldung = BPProgrammversion & " wurde erfolgreich initialisiert."
                Protokoll.WriteEntryProcedure(Meldung, 999)

                FrmSplashScreen.Hide()

                ' When the table exists, every row's Protokollstufe is set to 0 at each successful
                ' login; the result text returned in SQLUpdateErfolgt is not checked.
                If FBCheckIfTableExists("Feldzuweisungen", Nothing) Then
                    Dim SQLUpdateBefehl As String = "Update Feldzuweisungen set Protokollstufe=0;"
                    Dim SQLUpdateErfolgt As String = ""
                    FBExecuteSQLNonQuery(SQLUpdateBefehl, Nothing, SQLUpdateErfolgt)
                End If

                ' The main form is shown before its title and status bar are filled, so these
                ' assignments update a visible form.
                FrmHauptForm.Show()

                ' The start parameter is compared exactly here, without lowercasing.
                If ProgrammStartParameter = "noshutdown" Then
                    FrmHauptForm.Text = CSProgrammName & " - Mandant: " & ComboBPMandant.Text & " !!! noshutdown !!! keine Uhrzeitabschaltung aktiv !!!"
                Else
                    FrmHauptForm.Text = CSProgrammName & " - Mandant: " & ComboBPMandant.Text
                End If

                Protokoll.WriteEntry("büro+ Mandant: " & ComboBPMandant.Text, 999)
                'ALLGEMEIN #######################################################

                BPAktuellerMandant = ComboBPMandant.Text

                'Benutzername auswerten:
                BPAngemeldeterBenutzername = BPBenutzer_Berechtigungsbezeichnung(TxtBPAnmeldename.Text)
                ' An empty authorization name shows only "ANGEMELDET"; otherwise it is appended
                ' after a comma.
                If BPAngemeldeterBenutzername.Length > 0 Then
                    FrmHauptForm.lblToolStripStatusAnmeldestatus.Text = "ANGEMELDET," & BPAngemeldeterBenutzername
                Else
                    FrmHauptForm.lblToolStripStatusAnmeldestatus.Text = "ANGEMELDET"
                End If
                ' Only the green status light stays visible after a successful login.
                FrmHauptForm.ToolStripStatusAmpelGelb.Visible = False
                FrmHauptForm.ToolStripStatusAmpelGrün.Visible = True
                FrmHauptForm.ToolStripStatusAmpelRot.Visible = False
                'Versionsstand Programm darstellen

                FrmHauptForm.lblToolStripStatusBPversion.Text = CType(BPapp, BpNT.IAutoApplication21).GetVersionEx()
                FrmHauptForm.LblStatusleiste_Programmversion.Text = GetProgrammversion(False)

                FrmHauptForm.StatusStrip.Refresh()
                FrmHauptForm.StatusStrip.Update()


                ' The success path returns here; the code below runs only when BPInitialisieren or
                ' BP_Tabellen_Initialisieren returned False.
                CmdOK.Enabled = True
                Cursor = Cursors.Default
                Me.Hide()
                FrmSplashScreen.Hide()
                Exit Sub
            End If
        End If

        'Sollte nur dann aufgerufen werden, wenn das Paßwort nicht übereinstimmt...
        If CBool(FBGetProgrammParameter("AUTOLOGON", FBProgramParameterType.BOOLEAN, "APPPARAMETER", Nothing)) Then
            ' A failed login switches AUTOLOGON off so the next start does not try the same
            ' failing login again.
            FBSetProgrammParameter("AUTOLOGON", FBProgramParameterType.BOOLEAN, False, "APPPARAMETER", Nothing)
            ' Cuts the last 21 characters, the length of the " - AUTOLOGON läuft..." suffix Load
            ' appends, before adding the failure note.
            Text = Strings.Left(Text, Len(Text) - 21) & " Autologon fehlgeschlagen!"
        End If

        PBarFortschritt.Visible = False

        ' Meldung is only written to the protocol here; the user sees the reset form rather than a
        ' dialog.
        Meldung = "Fehler beim Versuch eine Verbindung zu " & BPProgrammversion & " herzustellen."
        If Not IsNothing(Protokoll) Then
            Protokoll.WriteEntry("Login: OK: " & Meldung, 999)
        End If

        ' Releases the COM object so the next attempt starts with a fresh connection; after a
        ' failed table initialization it has already been released once.
        BPAPP_ComObject_loeschen(True)

        Cursor = Cursors.Default

        ' The password is cleared and both buttons re-enabled so the user can retry.
        TxtBPKennwort.Text = ""

        CmdOK.Enabled = True
        CmdAbbruch.Enabled = True
    End Sub

    Private Sub CmdAbbruch_Click(ByVal sender As Object, ByVal e As EventArgs) Handles CmdAbbruch.Click

        ' The only exit offered when the database connection failed in Load.
        MdlLoginAllgemein.Programm_beenden()

    End Sub
    ''' <summary>
    ''' Opens the license folder; if starting it fails, the user is told to create it and the parent
    ''' data folder is opened instead.
    ''' </summary>
    Private Sub LblLizenzordnerOeffnen_Click(ByVal sender As Object, ByVal e As EventArgs) Handles LblLizenzordnerOeffnen.Click
        Dim ordnername As String = CommonAppDataFolder & "\Lizenz"

        Dim MyProcessStartInfo As New ProcessStartInfo()
        MyProcessStartInfo.FileName = ordnername
        MyProcessStartInfo.WindowStyle = ProcessWindowStyle.Normal

        Try

            Process.Start(MyProcessStartInfo)
        Catch ex As Exception
            Meldung = "Der Ordner 'LIZENZ' existiert nicht." & vbCrLf
            Meldung = Meldung & "Bitte erstellen Sie einen neuen Ordner 'Lizenz' und kopieren da die Lizenzdatei von Allerex rein." & vbCrLf
            Meldung = Meldung & "Der Ordner, in dem der Unterordner erstellt werden muss öffnet sich bei OK."

            MessageBox.Show(Meldung, "Ordner fehlt", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1, CType(0, MessageBoxOptions), False)

            'Programmdatenpfad:

            Dim ordnername2 As String = CommonAppDataFolder

            ' The same ProcessStartInfo is reused with only the file name changed to the parent
            ' folder.
            MyProcessStartInfo.FileName = ordnername2
            MyProcessStartInfo.WindowStyle = ProcessWindowStyle.Normal

            ' A second failure only shows the exception message; nothing is logged.
            Try
                Process.Start(MyProcessStartInfo)
            Catch ex2 As Exception
                Meldung = "Der Ordner " + CommonAppDataFolder + " kann nicht geöffnet werden: " + ex2.Message
                MessageBox.Show(Meldung)
            End Try

        End Try

    End Sub

    ''' <summary>
    ''' Needs AlleControls, so it may only be called after FrmLogin_Load has filled it.
    ''' </summary>
    Public Sub ToolTipSetzen()

        TT.SetToolTip(LblLizenzordnerOeffnen, "Öffnet den Ordner, in dem die Lizenzdatei enthalten ist.")
        TT.SetToolTip(CmdAbbruch, "ABBRUCH")

        TT.SetToolTip(CmdOK, "OK - die Anmeldung an " & BPProgrammversion & " wird versucht.")

        TT.SetToolTip(CmdDatensicherung, "Hinweise für die Datensicherung.")

        TT.SetToolTip(TxtBPAnmeldename, "Hier geben Sie den " & BPProgrammversion & " Anmeldename ein, wie Sie ihn auch eingeben, wenn Sie Ihr büro+ starten. Beachten Sie Groß- & Kleinschreibung!")
        TT.SetToolTip(TxtBPFirmenname, "Klicken Sie auf die 3 Punkte rechts auf dem Button - dann wird der Firmenname automatisch geholt.")
        TT.SetToolTip(TxtBPKennwort, "Das Kennwort ist identisch zum Kennwort, das Sie benötigen, wenn Sie Ihr büro+ starten. Beachten Sie Groß- & Kleinschreibung!")
        TT.SetToolTip(ComboBPMandant, "Hier ist die Mandant-Nummer bzw. der Mandantname einzutragen - so wie er bei der Anmeldung am büro+ vorgegeben ist.")

        ' Every control whose name starts with "txt" is cast to the control library's EditBox, so
        ' such names must only be used for that control type or the cast throws.
        For Each ctl In AlleControls
            If ctl.Name.ToLower.StartsWith("txt") Then
                With CType(ctl, PureComponents.EntrySet.Controls.EditBox)
                    ' Only screen tips that are already active are styled; inactive ones are left
                    ' untouched.
                    If .ScreenTip.Active Then
                        .ScreenTip.FadeColor = Color.LightYellow
                        .ScreenTip.FillStyle = CType(4, PureComponents.EntrySet.FillStyle)
                        .ScreenTip.Image = ILScreentip.Images.Item(0)
                        ' The title is the control name without its three-character prefix,
                        ' upper-cased: "TxtBPKennwort" becomes "BPKENNWORT:".
                        .ScreenTip.Text = Mid(ctl.Name, 4).ToUpper() & ":"
                    End If
                End With
            End If
        Next

        TT.SetToolTip(CmdHilfe, "Öffnet die Hilfedatei")
        TT.SetToolTip(CmdBPFirmenname, "Holt den im " & BPProgrammversion & " hinterlegten Firmenname")
    End Sub

    Private Sub CmdHilfe_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdHilfe.Click
        ' The help file is expected next to the executable as "<program name> Anleitung.pdf".
        Dim ordnername As String = Application.StartupPath & "\" & CSProgrammName & " Anleitung.pdf"

        ' An existing file is opened with its associated viewer; errors while starting it are
        ' swallowed, a missing file is logged and reported.
        If IO.File.Exists(ordnername) Then

            Try
                Process.Start(ordnername)
            Catch ex As Exception

            End Try
        Else
            Meldung = "Kann Hilfedatei: " & ordnername & " nicht finden."
            Protokoll.WriteEntryProcedure(Meldung, 999)
            MsgBox(Meldung)
        End If

    End Sub

    ''' <summary>
    ''' Builds the list of tables for the current program and initializes them in a fixed order; the
    ''' first failing call jumps to kennwort_falsch, which releases the COM object and returns
    ''' False. True is returned only after every listed table succeeded and the lower-case list was
    ''' rebuilt.
    ''' </summary>
    Public Function BP_Tabellen_Initialisieren() As Boolean

        ' A new list per call, so the Clear below has nothing to remove.
        Dim InitialisierungsListe As New List(Of BPTabellenname_Auswahl)

        InitialisierungsListe.Clear()


        ' An unknown program name leaves the list empty; only the article table is then
        ' initialized.
        Select Case CSProgrammName.ToUpper

            Case "SAHNE4"
                InitialisierungsListe.Add(BPTabellenname_Auswahl.ARTIKEL)
                InitialisierungsListe.Add(BPTabellenname_Auswahl.ADRESSEN)
                InitialisierungsListe.Add(BPTabellenname_Auswahl.GLOBALDATA_LAE)
                InitialisierungsListe.Add(BPTabellenname_Auswahl.MANDANT)
                InitialisierungsListe.Add(BPTabellenname_Auswahl.VORGANGARCHIV)
                InitialisierungsListe.Add(BPTabellenname_Auswahl.VORGANGPOSITIONARCHIV)
                InitialisierungsListe.Add(BPTabellenname_Auswahl.VORGANGARTEN)

            Case "CYVENOIMPORT2"
                InitialisierungsListe.Add(BPTabellenname_Auswahl.ADRESSEN)
                InitialisierungsListe.Add(BPTabellenname_Auswahl.ARTIKEL)
                InitialisierungsListe.Add(BPTabellenname_Auswahl.MANDANT)
                InitialisierungsListe.Add(BPTabellenname_Auswahl.MANDANT_UST)
                InitialisierungsListe.Add(BPTabellenname_Auswahl.VORGANG)
                InitialisierungsListe.Add(BPTabellenname_Auswahl.VORGANGARTEN)
                InitialisierungsListe.Add(BPTabellenname_Auswahl.VORGANGPOSITION)

            Case "SHOPCONNECTFLEX6"
                InitialisierungsListe.Add(BPTabellenname_Auswahl.ABWARTIKELDATEN)
                InitialisierungsListe.Add(BPTabellenname_Auswahl.ADRESSEN)
                InitialisierungsListe.Add(BPTabellenname_Auswahl.ANSCHRIFTEN)
                InitialisierungsListe.Add(BPTabellenname_Auswahl.ANSCHRIFTEN2)
                InitialisierungsListe.Add(BPTabellenname_Auswahl.ANSPRECHPARTNER)
                InitialisierungsListe.Add(BPTabellenname_Auswahl.ANSPRECHPARTNER2)
                InitialisierungsListe.Add(BPTabellenname_Auswahl.ARTIKEL)
                InitialisierungsListe.Add(BPTabellenname_Auswahl.ARTIKEL2)
                InitialisierungsListe.Add(BPTabellenname_Auswahl.ARTIKELKATEGORIEN)
                InitialisierungsListe.Add(BPTabellenname_Auswahl.ARTIKELKATEGORIEN2)
                InitialisierungsListe.Add(BPTabellenname_Auswahl.ARTIKELLIEFERANTEN)
                InitialisierungsListe.Add(BPTabellenname_Auswahl.ARTIKELSTUECKLISTE)
                InitialisierungsListe.Add(BPTabellenname_Auswahl.ARTIKELZUSAETZE)
                InitialisierungsListe.Add(BPTabellenname_Auswahl.BILDER)
                InitialisierungsListe.Add(BPTabellenname_Auswahl.DOKUMENTE)
                InitialisierungsListe.Add(BPTabellenname_Auswahl.GLOBALDATA)
                InitialisierungsListe.Add(BPTabellenname_Auswahl.GLOBALDATA_LAE)
                InitialisierungsListe.Add(BPTabellenname_Auswahl.KONTENPLAN)
                InitialisierungsListe.Add(BPTabellenname_Auswahl.LAGER)
                InitialisierungsListe.Add(BPTabellenname_Auswahl.LAGER2)
                InitialisierungsListe.Add(BPTabellenname_Auswahl.LAGERBESTAND)
                InitialisierungsListe.Add(BPTabellenname_Auswahl.MANDANT)
                InitialisierungsListe.Add(BPTabellenname_Auswahl.MANDANT_AVKBEZ)
                InitialisierungsListe.Add(BPTabellenname_Auswahl.MANDANT_ARTAP)
                InitialisierungsListe.Add(BPTabellenname_Auswahl.MANDANT_LAGS)
                InitialisierungsListe.Add(BPTabellenname_Auswahl.MANDANT_STS)
                InitialisierungsListe.Add(BPTabellenname_Auswahl.MANDANT_UST)
                InitialisierungsListe.Add(BPTabellenname_Auswahl.MANDANT_ZAB)
                InitialisierungsListe.Add(BPTabellenname_Auswahl.MANDANT_ZAZVK)
                InitialisierungsListe.Add(BPTabellenname_Auswahl.OFFENEPOSTEN)
                InitialisierungsListe.Add(BPTabellenname_Auswahl.OFFENEPOSTENHISTORY)
                InitialisierungsListe.Add(BPTabellenname_Auswahl.VERSAND)
                InitialisierungsListe.Add(BPTabellenname_Auswahl.VERSANDARCHIV)
                InitialisierungsListe.Add(BPTabellenname_Auswahl.VERSANDARTEN)
                InitialisierungsListe.Add(BPTabellenname_Auswahl.VORGANG)
                InitialisierungsListe.Add(BPTabellenname_Auswahl.VORGANGARCHIV)
                InitialisierungsListe.Add(BPTabellenname_Auswahl.VORGANGARTEN)
                InitialisierungsListe.Add(BPTabellenname_Auswahl.VORGANGPOSITION)
                InitialisierungsListe.Add(BPTabellenname_Auswahl.VORGANGPOSITIONARCHIV)
                InitialisierungsListe.Add(BPTabellenname_Auswahl.WARENGRUPPEN)

            Case "SHOPCONNECTFLEXSHOPIFY"
                InitialisierungsListe.Add(BPTabellenname_Auswahl.ADRESSEN)
                InitialisierungsListe.Add(BPTabellenname_Auswahl.ANSCHRIFTEN)
                InitialisierungsListe.Add(BPTabellenname_Auswahl.ANSCHRIFTEN2)
                InitialisierungsListe.Add(BPTabellenname_Auswahl.ANSPRECHPARTNER)
                InitialisierungsListe.Add(BPTabellenname_Auswahl.ANSPRECHPARTNER2)
                InitialisierungsListe.Add(BPTabellenname_Auswahl.ARTIKEL)
                InitialisierungsListe.Add(BPTabellenname_Auswahl.ARTIKEL2)
                InitialisierungsListe.Add(BPTabellenname_Auswahl.ARTIKELKATEGORIEN)
                InitialisierungsListe.Add(BPTabellenname_Auswahl.ARTIKELKATEGORIEN2)
                InitialisierungsListe.Add(BPTabellenname_Auswahl.ARTIKELLIEFERANTEN)
                InitialisierungsListe.Add(BPTabellenname_Auswahl.ARTIKELSTUECKLISTE)
                InitialisierungsListe.Add(BPTabellenname_Auswahl.BILDER)
                InitialisierungsListe.Add(BPTabellenname_Auswahl.KONTENPLAN)
                InitialisierungsListe.Add(BPTabellenname_Auswahl.LAGER)
                InitialisierungsListe.Add(BPTabellenname_Auswahl.LAGER2)
                InitialisierungsListe.Add(BPTabellenname_Auswahl.MANDANT)
                InitialisierungsListe.Add(BPTabellenname_Auswahl.MANDANT_ARTAP)
                InitialisierungsListe.Add(BPTabellenname_Auswahl.MANDANT_LAGS)
                InitialisierungsListe.Add(BPTabellenname_Auswahl.VORGANG)
                InitialisierungsListe.Add(BPTabellenname_Auswahl.VORGANGARCHIV)
                InitialisierungsListe.Add(BPTabellenname_Auswahl.VORGANGARTEN)
                InitialisierungsListe.Add(BPTabellenname_Auswahl.VORGANGPOSITION)
                InitialisierungsListe.Add(BPTabellenname_Auswahl.VORGANGPOSITIONARCHIV)
                InitialisierungsListe.Add(BPTabellenname_Auswahl.WARENGRUPPEN)
            Case "YEASTARBP"

                InitialisierungsListe.Add(BPTabellenname_Auswahl.ADRESSEN)
                InitialisierungsListe.Add(BPTabellenname_Auswahl.ANSCHRIFTEN)
                InitialisierungsListe.Add(BPTabellenname_Auswahl.ANSCHRIFTEN2)
                InitialisierungsListe.Add(BPTabellenname_Auswahl.ANSPRECHPARTNER)
                InitialisierungsListe.Add(BPTabellenname_Auswahl.ANSPRECHPARTNER2)
                InitialisierungsListe.Add(BPTabellenname_Auswahl.KONTAKTE)
                InitialisierungsListe.Add(BPTabellenname_Auswahl.KONTAKTEARCHIV)
                InitialisierungsListe.Add(BPTabellenname_Auswahl.VORGANG)
                InitialisierungsListe.Add(BPTabellenname_Auswahl.VORGANGARCHIV)

        End Select

        PBarFortschritt.Minimum = 0
        ' The maximum equals the list length, but the article step always counts and some blocks
        ' count twice, so PBarPlus grows the maximum when needed.
        PBarFortschritt.Maximum = InitialisierungsListe.Count
        ' An empty list only shows a warning; initialization still continues with the article
        ' table.
        If InitialisierungsListe.Count = 0 Then

            MessageBox.Show("ACHTUNG - keine büro+ Tabelle konnte initialisiert werden")
            PBarFortschritt.Value = 0
        Else
            PBarFortschritt.Value = 1
        End If
        PBarFortschritt.Visible = True

        ' The article table is always initialized first with True, whether or not ARTIKEL is in
        ' the list; failing it skips everything and returns False.
        If BPArtikel_Initialisieren(True) Then

            PBarPlus()
            ' Each block below runs only when its entry is in the list, and any False result
            ' aborts the whole initialization through kennwort_falsch.
            If InitialisierungsListe.Contains(BPTabellenname_Auswahl.ABWARTIKELDATEN) Then
                If BPAbwArtikelDaten_Initialisieren(False) Then
                    PBarPlus()
                Else
                    GoTo kennwort_falsch
                End If
            End If
            If InitialisierungsListe.Contains(BPTabellenname_Auswahl.ADRESSEN) Then
                If BPAdressen_Initialisieren(False, False) Then
                    PBarPlus()
                Else
                    GoTo kennwort_falsch
                End If
            End If
            If InitialisierungsListe.Contains(BPTabellenname_Auswahl.ADRESSEN_BNKVB) Then
                If BPAdressen_BnkVb_Initialisieren() Then
                    PBarPlus()
                Else
                    GoTo kennwort_falsch
                End If
            End If
            If InitialisierungsListe.Contains(BPTabellenname_Auswahl.ADRESSEN_UMS) Then
                If BPAdressen_Ums_Initialisieren(False) Then
                    PBarPlus()
                Else
                    GoTo kennwort_falsch
                End If
            End If
            If InitialisierungsListe.Contains(BPTabellenname_Auswahl.ANSCHRIFTEN) Then
                If BPAnschriften_Initialisieren(False, False) Then
                    PBarPlus()
                Else
                    GoTo kennwort_falsch
                End If
            End If
            If InitialisierungsListe.Contains(BPTabellenname_Auswahl.ANSCHRIFTEN2) Then
                If BPAnschriften2_Initialisieren(False) Then
                    PBarPlus()
                Else
                    GoTo kennwort_falsch
                End If
            End If
            If InitialisierungsListe.Contains(BPTabellenname_Auswahl.ANSPRECHPARTNER) Then
                If BPAnsprechpartner_Initialisieren(False, False) Then
                    PBarPlus()
                Else
                    GoTo kennwort_falsch
                End If
            End If
            If InitialisierungsListe.Contains(BPTabellenname_Auswahl.ANSPRECHPARTNER2) Then
                If BPAnsprechpartner2_Initialisieren(False) Then
                    PBarPlus()
                Else
                    GoTo kennwort_falsch
                End If
            End If
            If InitialisierungsListe.Contains(BPTabellenname_Auswahl.ARTIKEL2) Then
                If BPArtikel2_Initialisieren(False) Then
                    PBarPlus()
                Else
                    GoTo kennwort_falsch
                End If
            End If
            If InitialisierungsListe.Contains(BPTabellenname_Auswahl.ARTIKELKATEGORIEN) Then
                If BPArtikelKategorien_Initialisieren(False, True) Then
                    PBarPlus()
                Else
                    GoTo kennwort_falsch
                End If
            End If
            If InitialisierungsListe.Contains(BPTabellenname_Auswahl.ARTIKELKATEGORIEN2) Then
                If BPArtikelKategorien2_Initialisieren(False, False) Then
                    PBarPlus()
                Else
                    GoTo kennwort_falsch
                End If

                'Artikelkategoriezuordnung nur Initialisieren, wenn keine fixe Kategoriezuordnung festgelegt wurde
                If BPArtikelKategorie_Fixe_Zuordnung = 0 Then
                    ' A fixed category assignment (non-zero) skips the assignment table; a failure
                    ' inside it is only logged and does not abort the login.
                    Protokoll.WriteEntryProcedure("Die Kategoriezuordnung ist variabel eingestellt.", 999)
                    Try

                        BPArtikelKategorienZO_Initialisieren(False)

                    Catch ex As Exception
                        Protokoll.WriteErrorEntry("BPArtikelKategorienZO_Initialisieren: " & ex.Message)
                    End Try
                Else
                    Protokoll.WriteEntryProcedure("Die Kategoriezuordnung im büro+ ist nicht Variabel eingestellt (freie Zuordnung).", 999)
                End If

                ' Counts once more for this entry, after the increment for ARTIKELKATEGORIEN2
                ' itself.
                PBarPlus()
            End If
            If InitialisierungsListe.Contains(BPTabellenname_Auswahl.ARTIKELLIEFERANTEN) Then
                If BPArtikelLieferanten_Initialisieren(False) Then
                    PBarPlus()
                Else
                    GoTo kennwort_falsch
                End If
            End If
            If InitialisierungsListe.Contains(BPTabellenname_Auswahl.ARTIKELSTUECKLISTE) Then
                If BPArtikelStueckliste_Initialisieren(False) Then
                    PBarPlus()
                Else
                    GoTo kennwort_falsch
                End If
            End If
            If InitialisierungsListe.Contains(BPTabellenname_Auswahl.ARTIKELZUSAETZE) Then
                If BPArtikelzusaetze_Initialisieren(False) Then
                    PBarPlus()
                Else
                    GoTo kennwort_falsch
                End If
            End If

            If InitialisierungsListe.Contains(BPTabellenname_Auswahl.BENUTZER) Then
                If BPBenutzer_Initialisieren(False) Then
                    PBarPlus()
                Else
                    GoTo kennwort_falsch
                End If
            End If
            If InitialisierungsListe.Contains(BPTabellenname_Auswahl.BESTELLEINGANG) Then
                If BPBestelleingang_Initialisieren(False) Then
                    PBarPlus()
                Else
                    GoTo kennwort_falsch
                End If
            End If
            If InitialisierungsListe.Contains(BPTabellenname_Auswahl.BILDER) Then
                If BPBilder_Initialisieren(False) Then
                    PBarPlus()
                Else
                    GoTo kennwort_falsch
                End If
            End If
            If InitialisierungsListe.Contains(BPTabellenname_Auswahl.DOKUMENTE) Then
                If BPDokumente_Initialisieren(False) Then
                    PBarPlus()
                Else
                    GoTo kennwort_falsch
                End If
            End If
            If InitialisierungsListe.Contains(BPTabellenname_Auswahl.FREIETABELLE) Then
                If BPFreieTabelle_Initialisieren() Then
                    PBarPlus()
                Else
                    GoTo kennwort_falsch
                End If
            End If
            If InitialisierungsListe.Contains(BPTabellenname_Auswahl.GLOBALDATA) Then
                If BPGlobalData_Initialisieren() Then
                    PBarPlus()
                Else
                    GoTo kennwort_falsch
                End If
            End If
            If InitialisierungsListe.Contains(BPTabellenname_Auswahl.KONTAKTE) Then
                If BPKontakte_Initialisieren(False) Then
                    PBarPlus()
                Else
                    GoTo kennwort_falsch
                End If
            End If
            If InitialisierungsListe.Contains(BPTabellenname_Auswahl.KONTAKTEARCHIV) Then
                If BPKontakteArchiv_Initialisieren(False) Then
                    PBarPlus()
                Else
                    GoTo kennwort_falsch
                End If
            End If
            If InitialisierungsListe.Contains(BPTabellenname_Auswahl.KONTENPLAN) Then
                If BPKontenplan_Initialisieren() Then
                    PBarPlus()
                Else
                    GoTo kennwort_falsch
                End If
            End If
            If InitialisierungsListe.Contains(BPTabellenname_Auswahl.LAGER) Then
                If BPLager_Initialisieren(False) Then
                    PBarPlus()
                Else
                    GoTo kennwort_falsch
                End If
            End If
            If InitialisierungsListe.Contains(BPTabellenname_Auswahl.LAGER2) Then
                If BPLager2_Initialisieren(False) Then
                    PBarPlus()
                Else
                    GoTo kennwort_falsch
                End If
            End If
            If InitialisierungsListe.Contains(BPTabellenname_Auswahl.LAGERBESTAND) Then
                If BPLagerbestand_Initialisieren(False) Then
                    PBarPlus()
                Else
                    GoTo kennwort_falsch
                End If
            End If

            ' Listing only GLOBALDATA_LAE still initializes GLOBALDATA first, because the former
            ' depends on it.
            If InitialisierungsListe.Contains(BPTabellenname_Auswahl.GLOBALDATA_LAE) Then

                'Wenn nur BPGlobalData_Lae initialisiert werden soll, dann muss zusätzlich die BPGlobalData initialisiert werden.
                If Not InitialisierungsListe.Contains(BPTabellenname_Auswahl.GLOBALDATA) Then
                    If Not BPGlobalData_Initialisieren() Then
                        GoTo kennwort_falsch
                    End If
                End If

                ' Both global-data steps count as a single progress step.
                If Not BPGlobalData_Lae_Initialisieren() Then
                    GoTo kennwort_falsch
                End If
                PBarPlus()

            End If

            ' Initialized with False when MANDANT is listed; the sub-tables below call it with
            ' True themselves when it is not listed.
            If InitialisierungsListe.Contains(BPTabellenname_Auswahl.MANDANT) Then
                If BPMandant_Initialisieren(False) Then
                    PBarPlus()
                Else
                    GoTo kennwort_falsch
                End If
            End If
            ' Every MANDANT_ sub-table follows this pattern: without MANDANT in the list,
            ' BPMandant_Initialisieren(True) runs again for each listed sub-table before the
            ' sub-table itself.
            If InitialisierungsListe.Contains(BPTabellenname_Auswahl.MANDANT_ADRVTL) Then

                'Die Mandanten müssen vorher initialisert worden sein.
                If Not InitialisierungsListe.Contains(BPTabellenname_Auswahl.MANDANT) Then
                    If Not BPMandant_Initialisieren(True) Then
                        GoTo kennwort_falsch
                    End If
                End If

                If Not BPMandant_AdrVtl_Initialisieren(False) Then
                    GoTo kennwort_falsch
                End If
                PBarPlus()
            End If

            If InitialisierungsListe.Contains(BPTabellenname_Auswahl.MANDANT_ARTAP) Then

                'Die Mandanten müssen vorher initialisert worden sein.
                If Not InitialisierungsListe.Contains(BPTabellenname_Auswahl.MANDANT) Then
                    If Not BPMandant_Initialisieren(True) Then
                        GoTo kennwort_falsch
                    End If
                End If

                If Not BPMandant_ArtAP_Initialisieren(False) Then
                    GoTo kennwort_falsch
                End If
                PBarPlus()
            End If

            If InitialisierungsListe.Contains(BPTabellenname_Auswahl.MANDANT_AVKBEZ) Then

                'Die Mandanten müssen vorher initialisert worden sein.
                If Not InitialisierungsListe.Contains(BPTabellenname_Auswahl.MANDANT) Then
                    If Not BPMandant_Initialisieren(True) Then
                        GoTo kennwort_falsch
                    End If
                End If

                If Not BPMandant_AVkBez_Initialisieren(False) Then
                    GoTo kennwort_falsch
                End If
                PBarPlus()
            End If
            If InitialisierungsListe.Contains(BPTabellenname_Auswahl.MANDANT_EINH) Then
                'Die Mandanten müssen vorher initialisert worden sein.
                If Not InitialisierungsListe.Contains(BPTabellenname_Auswahl.MANDANT) Then
                    If Not BPMandant_Initialisieren(True) Then
                        GoTo kennwort_falsch
                    End If
                End If

                If Not BPMandant_Einh_Initialisieren(False) Then
                    GoTo kennwort_falsch
                End If
                PBarPlus()
            End If
            If InitialisierungsListe.Contains(BPTabellenname_Auswahl.MANDANT_FRW) Then
                'Die Mandanten müssen vorher initialisert worden sein.
                If Not InitialisierungsListe.Contains(BPTabellenname_Auswahl.MANDANT) Then
                    If Not BPMandant_Initialisieren(True) Then
                        GoTo kennwort_falsch
                    End If
                End If

                If Not BPMandant_FRW_Initialisieren(False) Then
                    GoTo kennwort_falsch
                End If
                PBarPlus()
            End If

            If InitialisierungsListe.Contains(BPTabellenname_Auswahl.MANDANT_LAGS) Then
                'Die Mandanten müssen vorher initialisert worden sein.
                If Not InitialisierungsListe.Contains(BPTabellenname_Auswahl.MANDANT) Then
                    If Not BPMandant_Initialisieren(True) Then
                        GoTo kennwort_falsch
                    End If
                End If
                ' The main warehouse list is read once right after this table and kept in
                ' BPLager_Stammlagerliste for later use.
                If Not BPMandant_Lags_Initialisieren(False) Then
                    GoTo kennwort_falsch
                End If

                'Stammlagerliste einmal auslesen und zur Verfügung stellen.
                BPLager_Stammlagerliste = BPGetLager_Stammlagerliste()

                PBarPlus()
            End If
            If InitialisierungsListe.Contains(BPTabellenname_Auswahl.MANDANT_STS) Then
                'Die Mandanten müssen vorher initialisert worden sein.
                If Not InitialisierungsListe.Contains(BPTabellenname_Auswahl.MANDANT) Then
                    If Not BPMandant_Initialisieren(True) Then
                        GoTo kennwort_falsch
                    End If
                End If

                If Not BPMandant_STS_Initialisieren(False) Then
                    GoTo kennwort_falsch
                End If
                PBarPlus()
            End If
            ' Apart from the CYVENOIMPORT2 branch this step matches the other client sub-tables.
            If InitialisierungsListe.Contains(BPTabellenname_Auswahl.MANDANT_UST) Then
                'Die Mandanten müssen vorher initialisert worden sein.
                If Not InitialisierungsListe.Contains(BPTabellenname_Auswahl.MANDANT) Then
                    If Not BPMandant_Initialisieren(True) Then
                        GoTo kennwort_falsch
                    End If
                End If
                ' CYVENOIMPORT2 is the only program that loads the VAT table with True.
                Select Case CSProgrammName.ToUpper
                    Case "CYVENOIMPORT2"
                        If Not BPMandant_UST_Initialisieren(True) Then
                            GoTo kennwort_falsch
                        End If
                    Case Else
                        If Not BPMandant_UST_Initialisieren(False) Then
                            GoTo kennwort_falsch
                        End If
                End Select
                PBarPlus()
            End If

            If InitialisierungsListe.Contains(BPTabellenname_Auswahl.MANDANT_ZAB) Then
                'Die Mandanten müssen vorher initialisert worden sein.
                If Not InitialisierungsListe.Contains(BPTabellenname_Auswahl.MANDANT) Then
                    If Not BPMandant_Initialisieren(True) Then
                        GoTo kennwort_falsch
                    End If
                End If

                If Not BPMandant_Zab_Initialisieren(False) Then
                    GoTo kennwort_falsch
                End If
                PBarPlus()
            End If
            If InitialisierungsListe.Contains(BPTabellenname_Auswahl.MANDANT_ZAZVK) Then
                'Die Mandanten müssen vorher initialisert worden sein.
                If Not InitialisierungsListe.Contains(BPTabellenname_Auswahl.MANDANT) Then
                    If Not BPMandant_Initialisieren(True) Then
                        GoTo kennwort_falsch
                    End If
                End If

                If Not BPMandant_ZAZvk_Initialisieren(False) Then
                    GoTo kennwort_falsch
                End If
                PBarPlus()
            End If
            If InitialisierungsListe.Contains(BPTabellenname_Auswahl.OFFENEPOSTEN) Then
                If BPOffenePosten_Initialisieren() Then
                    PBarPlus()
                Else
                    GoTo kennwort_falsch
                End If
            End If
            If InitialisierungsListe.Contains(BPTabellenname_Auswahl.OFFENEPOSTENHISTORY) Then
                If BPOffenePostenHistory_Initialisieren() Then
                    PBarPlus()
                Else
                    GoTo kennwort_falsch
                End If
            End If

            If InitialisierungsListe.Contains(BPTabellenname_Auswahl.SEPAMANDATE) Then
                If BPSepaMandate_Initialisieren(False) Then
                    PBarPlus()
                Else
                    GoTo kennwort_falsch
                End If
            End If

            If InitialisierungsListe.Contains(BPTabellenname_Auswahl.VERSAND) Then
                If BPVersand_Initialisieren(False) Then
                    PBarPlus()
                Else
                    GoTo kennwort_falsch
                End If
            End If
            If InitialisierungsListe.Contains(BPTabellenname_Auswahl.VERSANDARCHIV) Then
                If BPVersandArchiv_Initialisieren(False) Then
                    PBarPlus()
                Else
                    GoTo kennwort_falsch
                End If
            End If

            If InitialisierungsListe.Contains(BPTabellenname_Auswahl.VERSANDARTEN) Then
                If BPVersandarten_Initialisieren(False) Then
                    PBarPlus()
                Else
                    GoTo kennwort_falsch
                End If
            End If
            If InitialisierungsListe.Contains(BPTabellenname_Auswahl.VORGANG) Then
                If BPVorgang_Initialisieren(False) Then
                    PBarPlus()
                Else
                    GoTo kennwort_falsch
                End If
            End If
            If InitialisierungsListe.Contains(BPTabellenname_Auswahl.VORGANGARCHIV) Then
                If BPVorgangArchiv_Initialisieren(False) Then
                    PBarPlus()
                Else
                    GoTo kennwort_falsch
                End If
            End If

            If InitialisierungsListe.Contains(BPTabellenname_Auswahl.VORGANGARTEN) Then
                If BPVorgangarten_Initialisieren(False) Then
                    PBarPlus()
                Else
                    GoTo kennwort_falsch
                End If
            End If

            If InitialisierungsListe.Contains(BPTabellenname_Auswahl.VORGANGPOSITION) Then
                If BPVorgangPosition_Initialisieren(False) Then
                    PBarPlus()
                Else
                    GoTo kennwort_falsch
                End If
            End If
            If InitialisierungsListe.Contains(BPTabellenname_Auswahl.VORGANGPOSITIONARCHIV) Then
                If BPVorgangpositionArchiv_Initialisieren(False) Then
                    PBarPlus()
                Else
                    GoTo kennwort_falsch
                End If
            End If
            If InitialisierungsListe.Contains(BPTabellenname_Auswahl.WARENGRUPPEN) Then
                If BPWarengruppen_Initialisieren(False) Then
                    PBarPlus()
                Else
                    GoTo kennwort_falsch
                End If
            End If

            '###########################################################################
            '### Listenbestimmungen
            '###########################################################################
            BPTabelleInitialisiert_Lower.Clear()
            ' Rebuilds the lower-case copy of BPTabelleInitialisiert from scratch on every
            ' successful call, so entries from an earlier login do not remain.
            For Each s As String In BPTabelleInitialisiert

                BPTabelleInitialisiert_Lower.Add(s.ToLower)
            Next
            ' Helper and secondary table names are removed from the lower-case list; Remove drops
            ' only the first matching entry and ignores names that are not present.
            BPTabelleInitialisiert_Lower.Remove("anschriften2")
            BPTabelleInitialisiert_Lower.Remove("ansprechpartner2")
            BPTabelleInitialisiert_Lower.Remove("artikelkategorien2")
            BPTabelleInitialisiert_Lower.Remove("artikel2")
            BPTabelleInitialisiert_Lower.Remove("artikel_init")
            BPTabelleInitialisiert_Lower.Remove("adressenftp")
            BPTabelleInitialisiert_Lower.Remove("artikelftp")
            BPTabelleInitialisiert_Lower.Remove("artikelkategorienftp")
            BPTabelleInitialisiert_Lower.Remove("bilderftp")
            BPTabelleInitialisiert_Lower.Remove("dokumenteftp")
            BPTabelleInitialisiert_Lower.Remove("lager2")
            BPTabelleInitialisiert_Lower.Remove("mandant_ust_init")
            BPTabelleInitialisiert_Lower.Remove("vorgang2")
            BPTabelleInitialisiert_Lower.Remove("vorgangarchiv2")

            ' Reached only when every listed table initialized successfully.
            PBarFortschritt.Visible = False
            Return True
        End If
' Shared exit for every failed initialization step: hides the bar, releases the COM object and
' returns False so CmdOK_Click runs its failure handling.
kennwort_falsch:
        PBarFortschritt.Visible = False
        BPAPP_ComObject_loeschen(True) 'Objekt wieder entfernen


        Return False
    End Function

    ''' <summary>
    ''' Advances the progress bar by one; at the maximum the maximum is raised first so setting
    ''' Value never goes out of range. Example: Maximum 9 and Value 9 become 10 and 10.
    ''' </summary>
    Public Sub PBarPlus()
        If PBarFortschritt.Value = PBarFortschritt.Maximum Then
            PBarFortschritt.Maximum += 1
        End If
        PBarFortschritt.Value += 1
    End Sub

    Private Sub CmdDatensicherung_Click(ByVal sender As Object, ByVal e As EventArgs) Handles CmdDatensicherung.Click
        Dim ordnername As String

        ' The message names the whole data folder; for a non-embedded server the database file on
        ' the server must be backed up separately.
        Meldung = "Zur Datensicherung beenden Sie bitte die Anwendung und sichern Sie folgenden Ordner komplett inkl. Unterordnern: " & vbCrLf
        Meldung = Meldung & CommonAppDataFolder & vbCrLf & vbCrLf

        If Not FBcsb.ServerType = FirebirdSql.Data.FirebirdClient.FbServerType.Embedded Then
            Meldung = Meldung & "Da der Datenbankzugriff über einen Firebirdserver erfolgt, ist die entsprechende Datenbankdatei auf dem Firebirdserver zusätzlich zu sichern."
        End If


        ordnername = CommonAppDataFolder

        Dim MyProcessStartInfo As New ProcessStartInfo()
        MyProcessStartInfo.FileName = ordnername
        MyProcessStartInfo.WindowStyle = ProcessWindowStyle.Normal

        ' The folder is opened before the message is shown, so the user sees both at once.
        Process.Start(MyProcessStartInfo)

        MessageBox.Show(Meldung, "Datensicherung", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1, CType(0, MessageBoxOptions), False)

    End Sub

    ''' <summary>
    ''' Only visible in the development environment (see Load); hides the splash screen and then the
    ''' button itself.
    ''' </summary>
    Private Sub CmdDiag_Click(ByVal sender As Object, ByVal e As EventArgs) Handles CmdDiag.Click
        FrmSplashScreen.Hide()
        CmdDiag.Visible = False
    End Sub

    ''' <summary>
    ''' The control library's runtime license key is set before InitializeComponent, so it is in
    ''' place when the form's controls are created.
    ''' </summary>
    Public Sub New()
        'Setzen des Lizenzschlüssels...
        PureComponents.EntrySet.Licensing.RunTimeLicenseKey = "<PURECOMPONENTS-LICENSE-KEY>"

        InitializeComponent()

    End Sub

    Private Sub FrmLogin_Shown(sender As Object, e As EventArgs) Handles Me.Shown

        ' Repeats the focus request from Load now that the form is visible, so the password field
        ' receives the cursor.
        TxtBPKennwort.Focus()
    End Sub
End Class
