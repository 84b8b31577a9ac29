' Main window of the program. It hosts one child view at a time through the shared AnzeigeFormular
' reference, fills the status strip and routes menu commands. Its own bounds and settings live in
' the program parameter store under "APPPARAMETER": they are read on Load and written on
' FormClosing. Opening a child view disables most menus and the clock timer through
' MenueDarstellung(False). Closing goes through Beenden or FormClosing, which close any child,
' release the MySQL connection and call Programm_beenden. The clock timer also polls a configured
' shutdown time and quits once no sync run is marked as started.
Imports System.Text
Imports ShopConnectFlex6.MdlGlobal6


Public Class FrmHauptForm

    Private Sub CMDToolStripDropDownShopOeffnen_Click(sender As Object, e As EventArgs)
        Dim Shopadresse As String
        ' Process.Start hands the address string to the shell, which opens it with its default
        ' handler. Any failure is logged with code 999 and shown in a message box instead of
        ' propagating.
        Shopadresse = FBGetProgrammParameter("Shopadresse", FBProgramParameterType.STRING, "APPPARAMETER")
        Try
            Process.Start(Shopadresse)
            Me.BringToFront()
        Catch ex As Exception
            Meldung = "Fehler beim Versuch die Shopadresse im Standard-Browser zu öffnen."
            Protokoll.WriteEntry("cmdInternetShopoeffnen_Click: " & Meldung, 999)
            MessageBox.Show(Meldung, "FEHLER", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
        End Try
    End Sub

    Private Sub FrmHauptForm_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        ' Bounds are saved on every close so the next Load can restore the window where it was.
        FBSetProgrammParameter("FRMHAUPTFORM_LEFT", FBProgramParameterType.INTEGER, Me.Left, "APPPARAMETER")
        FBSetProgrammParameter("FRMHAUPTFORM_TOP", FBProgramParameterType.INTEGER, Me.Top, "APPPARAMETER")
        FBSetProgrammParameter("FRMHAUPTFORM_HEIGHT", FBProgramParameterType.INTEGER, Me.Height, "APPPARAMETER")
        FBSetProgrammParameter("FRMHAUPTFORM_WIDTH", FBProgramParameterType.INTEGER, Me.Width, "APPPARAMETER")

        ' FormIsLoaded checks by form name, but AnzeigeFormular is the only reference to the
        ' hosted child, so each matching branch closes whatever that reference currently holds.
        If FormIsLoaded("frmEinstAllgemein") Then
            AnzeigeFormular.Close()
        End If

        If FormIsLoaded("frmAbgleich") Then
            AnzeigeFormular.Close()
        End If

        If FormIsLoaded("frmVoraussetzungenPrüfen") Then
            AnzeigeFormular.Close()
        End If

        ' Errors from Close are swallowed so that Dispose and the reset to Nothing still run
        ' before the program is ended.
        If Not IsNothing(MySQLVerbindung) Then
            Try
                MySQLVerbindung.Close()
            Catch ex As Exception

            End Try
            MySQLVerbindung.Dispose()
            Try
                MySQLVerbindung = Nothing
            Catch ex As Exception

            End Try
        End If
        ' Runs last, after the bounds are saved and the database connection is released.
        MdlLoginAllgemein.Programm_beenden()
    End Sub

    Private Sub FrmHauptForm_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Height and width are set before the position, and all four come from the values
        ' FormClosing stored.
        Me.Height = FBGetProgrammParameter("FRMHAUPTFORM_HEIGHT", FBProgramParameterType.INTEGER, "APPPARAMETER")
        Me.Top = FBGetProgrammParameter("FRMHAUPTFORM_TOP", FBProgramParameterType.INTEGER, "APPPARAMETER")
        Me.Left = FBGetProgrammParameter("FRMHAUPTFORM_LEFT", FBProgramParameterType.INTEGER, "APPPARAMETER")
        Me.Width = FBGetProgrammParameter("FRMHAUPTFORM_WIDTH", FBProgramParameterType.INTEGER, "APPPARAMETER")

        ' When both height and width come back as 0, the window is maximized instead of sized.
        ' Otherwise the size is clamped to at least 200 by 400 and the position to non-negative
        ' values, so a stored Left of -8 becomes 0.
        If Me.Height = 0 And Me.Width = 0 Then
            Me.WindowState = FormWindowState.Maximized
        Else
            If Me.Height < 200 Then Me.Height = 200
            If Me.Width < 400 Then Me.Width = 400
            If Me.Left < 0 Then Me.Left = 0
            If Me.Top < 0 Then Me.Top = 0

        End If

        ' The diagnostic button is only reachable when IsIde is true.
        If Not IsIde() Then
            cmdDiag.Visible = False
        End If

        Hintergrundbild_laden()
        Statusbar_Eintragen()

        ' Keeps a maximized state from the check above and forces Normal in every other case.
        If Me.WindowState <> FormWindowState.Maximized Then Me.WindowState = FormWindowState.Normal
        Me.BringToFront()
        ' With the "dbsync" start parameter the sync view opens at once. Returning here also skips
        ' the autologon menu state, the auto-start check and the update check.
        If ProgrammStartParameter = "dbsync" Then
            Call Me.ToolStripMenuItemAbgleichen.PerformClick()
            Exit Sub
        End If

        CheckAutologonMenüeintrag()
        ' Auto-start opens the sync view through the same menu click and also skips the update
        ' check.
        If FBGetProgrammParameter("AutoStartAbgleich", FBProgramParameterType.BOOLEAN, "APPPARAMETER") Then
            Call Me.ToolStripMenuItemAbgleichen.PerformClick()
            Exit Sub
        End If
        ' The first dialog runs silently. Only if it returns Yes are the flags switched to
        ' non-silent and the same form shown again, so the user then sees the full result.
        If FBGetProgrammParameter("AutoCheckForOnlineupdate", FBProgramParameterType.BOOLEAN, "APPPARAMETER") And Not IsIde() Then
            Updatecheck.CheckforFull = True
            Updatecheck.URL_PHP_BETA = ""
            Updatecheck.CurrentFullVersion = 6064

            ' Both addresses are built from CSProgrammName, so the update script and change log
            ' path follow the program name.
            Updatecheck.URL_PHP_FULL = "https://downloads.example/Dateien/V5/" & CSProgrammName & "/" & CSProgrammName & ".php"
            Updatecheck.ChangeURLPath = "https://downloads.example/Dateien/V5/" & CSProgrammName & "/" & CSProgrammName & "Change.txt"
            Updatecheck.CheckforBeta = False
            Updatecheck.Silent = True
            Dim frm As New FrmCheckforUpdates
            If frm.ShowDialog = DialogResult.Yes Then
                Updatecheck.CheckforBeta = False
                Updatecheck.CheckforFull = True
                Updatecheck.Silent = False
                frm.ShowDialog()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Mirrors the stored AUTOLOGON flag in the menu check mark. MenueDarstellung also calls it, so
    ''' the mark is refreshed whenever the menus are re-enabled.
    ''' </summary>
    Sub CheckAutologonMenüeintrag()
        If FBGetProgrammParameter("AUTOLOGON", FBProgramParameterType.BOOLEAN, "APPPARAMETER") Then
            Me.ToolStripMenuItemAutoLogonEinAusschalten.Checked = True
        Else
            Me.ToolStripMenuItemAutoLogonEinAusschalten.Checked = False
        End If
    End Sub

    Sub Statusbar_Eintragen()
        Dim Shopadresse As String
        ' A version below 6000 triggers a fetch. Any error is ignored so the rest of the status
        ' bar is still filled.
        If SWVersioninteger < 6000 Then
            Try
                Shopware6_GetSWVersion()
            Catch ex As Exception

            End Try
        End If

        ' Trimmed, so an address of only spaces hides the link the same way an empty one does.
        Shopadresse = FBGetProgrammParameter("Shopadresse", FBProgramParameterType.STRING, "APPPARAMETER").ToString.Trim
        If Not Shopadresse = "" Then
            Statusleiste_Webshoplink.Text = Shopadresse
            Statusleiste_Webshoplink.Visible = True
            Statusleiste_Webshoplink.BackColor = System.Drawing.Color.FromKnownColor(System.Drawing.KnownColor.Control)
        Else
            Statusleiste_Webshoplink.Visible = False
        End If
        ' Values up to and including 6000 count as unknown. For example, 0 after a failed fetch
        ' shows "???" on a pink background.
        If SWVersioninteger <= 6000 Then
            Statusleiste_Shopwareversion.Text = "  Shopware Version: ???"
            Statusleiste_Shopwareversion.BackColor = System.Drawing.Color.LightPink

        Else
            Statusleiste_Shopwareversion.Text = "  Shopware Version: " & SWVersioninteger.ToString
            Statusleiste_Shopwareversion.BackColor = System.Drawing.Color.FromKnownColor(System.Drawing.KnownColor.Control)

        End If
        Statusleiste_Shopwareversion.Visible = True
        LblStatusleiste_Programmversion.Text = GetProgrammversion()
        LblStatusleiste_Programmversion.Visible = True
        LblStatusleiste_Programmversion.BackColor = System.Drawing.Color.FromKnownColor(System.Drawing.KnownColor.Control)

        ' With a valid license the label shows the end date. Without one it shows a fixed text,
        ' and the pink background marks the missing license.
        If CSProgrammLizenz.LizenzIstGueltig Then
            lblToolStripStatusLizenzende.Text = "Lizenz bis: " & Trim(CSProgrammLizenz.LizenzEndeDatum.ToShortDateString)
            Try

                ' DateDiff gives now minus end date in days, and Math.Abs makes the check
                ' symmetric. An end date 7 days ahead gives -7, which becomes 7 and is below 10,
                ' so the label turns pink. The same happens 7 days after the end date.
                If Math.Abs(DateDiff(DateInterval.Day, CSProgrammLizenz.LizenzEndeDatum, Now)) < 10 Then
                    lblToolStripStatusLizenzende.BackColor = System.Drawing.Color.Pink
                End If
            Catch ex As Exception

            End Try

        Else

            lblToolStripStatusLizenzende.Text = "Keine Lizenz gefunden"
            lblToolStripStatusLizenzende.BackColor = System.Drawing.Color.Pink

        End If

    End Sub

    Sub Hintergrundbild_laden()
        ' Zoom scales the resource image to the client area and keeps its aspect ratio.
        Me.BackgroundImage = My.Resources.Hintergrund
        Me.BackgroundImageLayout = ImageLayout.Zoom

    End Sub

    Private Sub FrmHauptform_Resize(sender As Object, e As EventArgs) Handles Me.Resize
        ResizeFormular()
    End Sub

    ''' <summary>
    ''' Resets the background image so it is redrawn for the new size. It then re-fits an embedded
    ''' child view. Settings is skipped because it is shown as its own sizable window, not parented
    ''' to this form.
    ''' </summary>
    Sub ResizeFormular()
        Me.BackgroundImage = Nothing
        Me.BackgroundImage = My.Resources.Hintergrund
        Me.BackgroundImageLayout = ImageLayout.Zoom
        If IsNothing(AnzeigeFormular) Then Exit Sub
        ' frmEinstAllgemein hat keine Windowstates
        If TypeOf (AnzeigeFormular) Is FrmEinstAllgemein Then
            Exit Sub
        End If
        ' Switching to Normal first means the following Maximized assignment is a real change, so
        ' the embedded child is re-fitted to the current client area.
        AnzeigeFormular.WindowState = FormWindowState.Normal
        AnzeigeFormular.WindowState = FormWindowState.Maximized


        Me.BackgroundImageLayout = ImageLayout.Zoom
        AnzeigeFormular.Refresh()

    End Sub

    ''' <summary>
    ''' Enables or disables the main commands together with the clock timer. While a child view has
    ''' them disabled, the timer tick, and with it the automatic shutdown check, does not run.
    ''' </summary>
    Sub MenueDarstellung(ByVal wirdDargestellt As Boolean)

        ToolStripMenuItemKonfiguration.Enabled = wirdDargestellt
        ToolStripMenuItemBeenden.Enabled = wirdDargestellt
        ToolStripMenuItemAbgleichen.Enabled = wirdDargestellt
        ToolStripMenuItemInfo.Enabled = wirdDargestellt
        ToolStripMenuItemAufNeueVersionPrüfen.Enabled = wirdDargestellt
        ToolStripMenuItemChangeLogNeuerungenAnsehen.Enabled = wirdDargestellt
        ToolStripMenuItemAnregungenProblemeMelden.Enabled = wirdDargestellt

        If wirdDargestellt Then
            Timer_Uhrzeit.Enabled = True
        Else
            Timer_Uhrzeit.Enabled = False
        End If

        CheckAutologonMenüeintrag()
    End Sub

    Private Sub FrmHauptform_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        ' The login form is only hidden because, per the timer's own note, it must not be closed.
        FrmLogin.Hide()
    End Sub

    ''' <summary>
    ''' Settings require supervisor rights unless NoSuperVisorNeeded is set.
    ''' </summary>
    Private Sub MenuItemKonfigurationEinstellungen_Click(sender As Object, e As EventArgs) Handles ToolStripMenuItemKonfigurationEinstellungen.Click
        Dim NoSuperVisorNeeded As Boolean
        ' BooleanNotDBnull falls back to False, so a missing parameter keeps the supervisor check
        ' active.
        NoSuperVisorNeeded = BooleanNotDBnull(FBGetProgrammParameter("NoSuperVisorNeeded", FBProgramParameterType.BOOLEAN, "APPPARAMETER"), False)
        ' A status text with a comma is treated as "user,role". "NAME,USER" is blocked,
        ' "NAME,SUPERVISOR" passes, and a text without any comma is never blocked.
        If InStr(lblToolStripStatusAnmeldestatus.Text, ",") > 0 AndAlso Not NoSuperVisorNeeded AndAlso InStr(lblToolStripStatusAnmeldestatus.Text.ToUpper(), ",SUPER") = 0 Then
            Meldung = "Sie benötigen einen büro+ Supervisor Account um die Einstellungen ändern zu können." & vbNewLine

            Meldung &= "Starten Sie ShopConnectSWFlex erneut und melden Sie sich mit einem Benutzernamen an, der im büro+ Supervisorrechte hat."
            MessageBox.Show(Meldung, "Kein Supervisor...", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)

        Else

            ' Menus are disabled and any sync view is closed before the settings form replaces it
            ' in AnzeigeFormular.
            MenueDarstellung(False)
            If FormIsLoaded("frmAbgleich") Then AnzeigeFormular.Close()
            AnzeigeFormular = New FrmEinstAllgemein
            AnzeigeFormular.FormBorderStyle = FormBorderStyle.Sizable
            AnzeigeFormular.Show()
            ' The settings form is a separate top-level window, so it is laid over the main
            ' window's bounds, and the main window is then hidden.
            AnzeigeFormular.Left = Me.Left
            AnzeigeFormular.Width = Me.Width
            AnzeigeFormular.Top = Me.Top
            AnzeigeFormular.Height = Me.Height

            Me.Visible = False
        End If
    End Sub

    ''' <summary>
    ''' Beenden first closes any known child view and leaves the main window open. Only when none
    ''' was found does it close the main window, so with a view open, one click returns to the main
    ''' view and a second click exits.
    ''' </summary>
    Private Sub ToolStripMenuItemBeenden_Click(sender As Object, e As EventArgs) Handles ToolStripMenuItemBeenden.Click
        Dim FormularGefunden As Boolean = False
        If FormIsLoaded("frmEinstAllgemein") Then
            If Not IsNothing(AnzeigeFormular) Then
                AnzeigeFormular.Close()
            End If
            FormularGefunden = True

        End If
        If FormIsLoaded("frmAbgleich") Then
            FormularGefunden = True
            ' Menus are re-enabled here only for the sync view.
            MenueDarstellung(True)
            If Not IsNothing(AnzeigeFormular) Then
                AnzeigeFormular.Close()
            End If

        End If
        If FormIsLoaded("frmVoraussetzungenPrüfen") Then
            FormularGefunden = True
            If Not IsNothing(AnzeigeFormular) Then
                AnzeigeFormular.Close()
            End If

        End If

        If Not FormularGefunden Then
            Try
                If Not IsNothing(AnzeigeFormular) Then
                    AnzeigeFormular.Close()
                End If

            Catch
            End Try

            Me.Close()

        End If
    End Sub


    Private Sub ToolStripMenuItemAbgleichen_Click(sender As Object, e As EventArgs) Handles ToolStripMenuItemAbgleichen.Click
        ' Without a valid license the sync area is blocked before any form is touched.
        If Not CSProgrammLizenz.LizenzIstGueltig Then
            MessageBox.Show("Keine gültige Lizenzdatei gefunden - dieser Programmbereich ist gesperrt.")
            Exit Sub
        End If
        If FormIsLoaded("FrmEinstAllgemein") Then
            AnzeigeFormular.Close()
        End If
        ' A new sync view is created only if none is loaded, so repeated clicks do not stack
        ' instances. It is embedded borderless inside this form.
        If Not FormIsLoaded("FrmAbgleich") Then
            MenueDarstellung(False)


            AnzeigeFormular = New FrmAbgleich With {
                .TopLevel = False,
                .Parent = Me,
                .FormBorderStyle = FormBorderStyle.None,
                .WindowState = FormWindowState.Maximized
            }
            AnzeigeFormular.Show()
            ' Fits the new child to the current client area.
            ResizeFormular()
        End If
    End Sub

    Private Sub ToolStripMenuItemHilfedateiAufrufen_Click(sender As Object, e As EventArgs) Handles ToolStripMenuItemHilfedateiAufrufen.Click
        ' The manual is expected next to the executable.
        PDFdatei_Aufrufen(Application.StartupPath & "\ShopConnectFlex6 Anleitung.pdf")
    End Sub

    Private Sub FernwartungStartenToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ToolStripMenuItemFernwartungStarten.Click
        FrmDownload.Fernwartung_starten()

    End Sub

    ''' <summary>
    ''' Updatecheck is shared state. Silent is set to False here, so the user always sees the
    ''' result.
    ''' </summary>
    Private Sub ToolStripMenuItemAufNeueVersionPrüfen_Click(sender As Object, e As EventArgs) Handles ToolStripMenuItemAufNeueVersionPrüfen.Click
        Updatecheck.Silent = False

        Updatecheck.CheckforBeta = False
        Updatecheck.CheckforFull = True
        Updatecheck.URL_PHP_BETA = ""

        Updatecheck.URL_PHP_FULL = "https://downloads.example/Dateien/V5/" & CSProgrammName & "/" & CSProgrammName & ".php"
        Updatecheck.ChangeURLPath = "https://downloads.example/Dateien/V5/" & CSProgrammName & "/" & CSProgrammName & "Change.txt"

        ' Under IsIde the current version is set lower than the one shown in the message, so the
        ' check always reports a newer version.
        If IsIde() Then
            MessageBox.Show("Bei der ISIDE Version wird immer eine neue Version gefunden: Aktuelle Version: " & (6064).ToString)
            Updatecheck.CurrentFullVersion = 6062

        Else
            Updatecheck.CurrentFullVersion = 6064 'Dieser Wert wird vom Batch Skript gepatcht....
        End If
        Dim frmx As New FrmCheckforUpdates
        frmx.ShowDialog()


    End Sub

    Private Sub ToolStripMenuItemProtokollordnerÖffnen_Click(sender As Object, e As EventArgs) Handles ToolStripMenuItemProtokollordnerÖffnen.Click
        Protokollordneröffnen()
    End Sub

    Private Sub ToolStripMenuItem_AnregungenProblemeMelden_Click(sender As Object, e As EventArgs) Handles ToolStripMenuItemAnregungenProblemeMelden.Click
        ' Mail settings come from the parameter store, and the recipient depends on IsIde.
        FeedbackReceiver.SMTPAbsender = FBGetProgrammParameter("SMTPAbsender", FBProgramParameterType.STRING, "APPPARAMETER")
        FeedbackReceiver.SMTPAuthPassword = FBGetProgrammParameter("SMTPAuthPassword", FBProgramParameterType.PASSWORD, "APPPARAMETER")
        FeedbackReceiver.SMTPAuthUser = FBGetProgrammParameter("SMTPAuthUser", FBProgramParameterType.STRING, "APPPARAMETER")
        If IsIde() Then
            FeedbackReceiver.SMTPEmpfaenger = "service@vendor.example"
        Else
            FeedbackReceiver.SMTPEmpfaenger = "info@vendor.example"
        End If

        ' The port is stored as text and converted, with 25 used when the value is DBNull.
        FeedbackReceiver.SMTPPort = IntegerNotDBNull(FBGetProgrammParameter("SMTPPort", FBProgramParameterType.STRING, "APPPARAMETER"), 25)
        FeedbackReceiver.SMTPServer = FBGetProgrammParameter("SMTPServer", FBProgramParameterType.STRING, "APPPARAMETER")
        Try
            ' Errors while showing the feedback form are ignored.
            FrmFeedback.Show()
            FrmFeedback.BringToFront()

        Catch ex As Exception

        End Try

    End Sub

    Private Sub ToolStripMenuItemVoraussetzungenPrüfen_Click(sender As Object, e As EventArgs) Handles ToolStripMenuItemVoraussetzungenPrüfen.Click
        ' Unlike the sync view, a new prerequisites view is always created. It starts as Normal,
        ' and ResizeFormular then maximizes it into the client area.
        MenueDarstellung(False)
        AnzeigeFormular = New FrmVoraussetzungenPrüfen With {
            .TopLevel = False,
            .Parent = Me,
            .FormBorderStyle = FormBorderStyle.None,
            .WindowState = FormWindowState.Normal
        }
        AnzeigeFormular.Show()

        ResizeFormular()
    End Sub

    Private Sub Timer_Uhrzeit_Tick(sender As Object, e As EventArgs) Handles Timer_Uhrzeit.Tick
        ' Only minutes are shown. The automation checks below run only in seconds divisible by
        ' five.
        Statusleiste_Uhrzeit.Text = Format(Now(), "HH:mm")
        ' Alle 5 Sekunden die Automatik-Einstellungen prüfen
        If Val(Format(Now, "ss")) Mod 5 = 0 Then
            ' Sonderbehandlung für Weitere Programmstartparameter (Uhrzeiten für automatisches Herunterfahren, Programme starten usw)
            Dim UhrzeitProgrammBeenden As String = FBHashGetProgrammParameter("UHRZEITPROGRAMMBEENDEN", FBProgramParameterType.STRING)
            ' A shutdown time of "-----" or empty, or the "noshutdown" start parameter, disables
            ' automatic shutdown.
            If Not UhrzeitProgrammBeenden = "-----" And Not UhrzeitProgrammBeenden = "" And Not ProgrammStartParameter = "noshutdown" Then

                ' Once triggered, AutomaticShutDownCounter stays above 0, so every later check
                ' keeps trying to shut down even after the configured minute has passed.
                If Format(Now(), "HH:mm") = UhrzeitProgrammBeenden Or AutomaticShutDownCounter > 0 Then

                    Meldung = "In den Automatik Einstellungen ist hinterlegt, dass das Programm nun automatisch beendet werden soll."
                    Protokoll.WriteEntry(Meldung, 999)
                    ' Counts shutdown attempts. Above 60 attempts the program is forced closed,
                    ' and at five seconds apart that matches the five minutes in the message.
                    AutomaticShutDownCounter += 1


                    ' Without a database connection the program is ended at once.
                    If Not FBCheckFBConnection("APPPARAMETER", Nothing) Then
                        Programm_beenden()

                    End If
                    ' No hosted view, or a hidden one, means nothing is in progress, so the
                    ' program is ended.
                    If IsNothing(AnzeigeFormular) Then
                        Programm_beenden()
                    Else
                        If Not AnzeigeFormular.Visible Then
                            Programm_beenden()
                        End If
                    End If
                    ' If neither the order sync nor the article sync is marked GESTARTET, the view
                    ' is closed and the program is ended. Otherwise the next check tries again.
                    If Not Status_BestellungAbgleich = Abgleich_Status.GESTARTET And Not Status_ArtikelAbgleich = Abgleich_Status.GESTARTET Then
                        AnzeigeFormular.Close()
                        Programm_beenden()
                    End If

                    ' Forced path: every known child is closed and then the main form, which runs
                    ' FormClosing and its cleanup.
                    If AutomaticShutDownCounter > 60 Then
                        Meldung = "Die Automatik konnte auch nach 5 Minuten das Programm nicht beenden - es wird nun zwangsweise beendet."
                        Protokoll.WriteEntry(Meldung, 999)
                        If FormIsLoaded("frmEinstAllgemein") Then AnzeigeFormular.Close()
                        If FormIsLoaded("frmAbgleich") Then
                            MenueDarstellung(True)
                            AnzeigeFormular.Close()
                        End If
                        If FormIsLoaded("frmVoraussetzungenPrüfen") Then AnzeigeFormular.Close()
                        Try
                            AnzeigeFormular.Close()
                        Catch ex As Exception

                        End Try
                        Me.Close()

                    End If
                End If

            End If


            ' Der Login darf NICHT geschlossen werden!
            FrmLogin.Hide()


        End If

    End Sub

    Private Sub ToolStripMenuItemChangeLogNeuerungenAnsehen_Click(sender As Object, e As EventArgs) Handles ToolStripMenuItemChangeLogNeuerungenAnsehen.Click
        ' Pre Init:
        Updatecheck.CheckforBeta = False
        ' Only the change log is wanted. The version numbers and the full-version script address
        ' are cleared, and only ChangeURLPath is set.
        Updatecheck.CheckforFull = True
        Updatecheck.URL_PHP_BETA = ""

        Updatecheck.URL_PHP_FULL = ""
        Updatecheck.CurrentBETAVersion = 0
        Updatecheck.CurrentFullVersion = 0

        Updatecheck.ChangeURLPath = "https://downloads.example/Dateien/V5/" & CSProgrammName & "/" & CSProgrammName & "Change.txt"
        Updatecheck.Silent = False
        ' The dialog starts minimized.
        Dim myform = New FrmCheckforUpdates With {
            .WindowState = FormWindowState.Minimized
        }

        myform.ShowDialog()


    End Sub

    Private Sub ToolStripMenuItemInfo_Click(sender As Object, e As EventArgs) Handles ToolStripMenuItemInfo.Click
        FrmInfo.Show()
    End Sub

    Private Sub ToolStripMenuItemStatistik_Click(sender As Object, e As EventArgs)
        FrmStatistik.Show()
    End Sub

    Private Sub ToolStripMenuItemAutoLogonEinAusschalten_Click(sender As Object, e As EventArgs) Handles ToolStripMenuItemAutoLogonEinAusschalten.Click
        ' Flips the stored AUTOLOGON flag and the check mark together, so the menu matches the
        ' store without re-reading it.
        If ToolStripMenuItemAutoLogonEinAusschalten.Checked Then
            FBSetProgrammParameter("AUTOLOGON", FBProgramParameterType.BOOLEAN, False, "APPPARAMETER")
            ToolStripMenuItemAutoLogonEinAusschalten.Checked = False
        Else
            FBSetProgrammParameter("AUTOLOGON", FBProgramParameterType.BOOLEAN, True, "APPPARAMETER")
            ToolStripMenuItemAutoLogonEinAusschalten.Checked = True
        End If
    End Sub

    Private Sub ToolStripMenuItemLizenzordnerÖffnen_Click(sender As Object, e As EventArgs) Handles ToolStripMenuItemLizenzordnerÖffnen.Click
        Dim startinfo As New ProcessStartInfo()
        Try
            ' Opens the Lizenz folder under CommonAppDataFolder in the shell. Errors are ignored.
            startinfo.FileName = CommonAppDataFolder & "\Lizenz"
            startinfo.WindowStyle = ProcessWindowStyle.Normal
            Process.Start(startinfo)
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Times 5000 builds of a 1001-character string, first by concatenation and then with a reused
    ''' StringBuilder. Both timings are written to the console.
    ''' </summary>
    Private Sub CmdDiag_Click(sender As Object, e As EventArgs) Handles cmdDiag.Click
        Dim SW As New Stopwatch

        Dim testData As String
        Dim qualityCheck As Int32 = 5000
        ' HauptspracheID is loaded from the parameter store only when it is still empty.
        If HauptspracheID = "" Then HauptspracheID = FBGetProgrammParameter("HauptspracheID", FBProgramParameterType.STRING, "APPPARAMETER").ToString
        Dim Sb As New StringBuilder()
        Console.WriteLine("Methode 1 Klassisch")
        ' Reset and Start before each loop, so each printed time covers only its own method.
        SW.Reset()
        SW.Start()
        For i = 1 To qualityCheck
            testData = "1"
            For j = 1 To 1000
                testData &= "1"
            Next
        Next
        Console.WriteLine("Methode 1: " & qualityCheck.ToString & " getestet " & SW.ElapsedMilliseconds.ToString)
        Console.Write("Methode 2 Stringbuilder")
        SW.Reset()
        SW.Start()
        For i = 1 To qualityCheck
            Sb.Clear()
            Sb.Append("1")
            For j = 1 To 1000
                Sb.Append("1")
            Next
            testData = Sb.ToString

        Next
        Console.WriteLine("Methode 2: " & qualityCheck.ToString & " getestet " & SW.ElapsedMilliseconds.ToString)
    End Sub

    Private Sub ToolStripMenuItemAbgleichen6_Click(sender As Object, e As EventArgs)

        MessageBox.Show("Noch nicht programmiert")
        Exit Sub
    End Sub



    Private Sub ToolStripMenuItemAbgleichen4_Click(sender As Object, e As EventArgs)
        MessageBox.Show("Noch nicht programmiert")
        Exit Sub
    End Sub

    Private Sub Statusleiste_Webshoplink_Click(sender As Object, e As EventArgs) Handles Statusleiste_Webshoplink.Click
        ' Opens the address currently shown in the link.
        Webshopadresse_im_Browser_Öffnen(Me.Statusleiste_Webshoplink.Text)
    End Sub
End Class
