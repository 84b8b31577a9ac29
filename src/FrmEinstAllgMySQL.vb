' Runs a settings form that checks, one step at a time, the access chain to a remote shop
' database: an optional SSH tunnel, the MySQL server, a chosen database, a required table, and
' finally API credentials stored in that database. Most step handlers validate their fields, save
' all form fields as APPPARAMETER, run the check, and show the result by painting labels, buttons
' and log boxes LightGreen or LightPink. On success, a step enables the next step's button.
' Grundinitialisierung resets the chain to its first step. When the auto-connect box is checked,
' the Shown handler calls the handlers in order and reads those background colours to decide
' whether to continue. Any failure unchecks that box, and its CheckedChanged handler unlocks the
' fields and resets the chain.
Imports MySql.Data.MySqlClient
Imports System.Windows.Forms
Imports SautinSoft
Imports PureComponents.ActionSet.Navigators
Imports Microsoft.VisualBasic.Logging
Imports System.Threading
Imports System.Runtime.InteropServices
Imports PureComponents.EntrySet
Imports CryptSharp

''' <summary>
''' Shares state that lives outside this class: the connection MySQLVerbindung, the builder
''' Mysqlcsb, the flag MySQLVerbindungSteht, the retry settings, MySQLDataset, and
''' FrmEinstAllgemein, whose close menu item is disabled while a test runs and re-enabled on every
''' exit path of the tests that disable it.
''' </summary>
Public Class FrmEinstAllgMySQL
    ''' <summary>
    ''' Tests the server connection without a database and fills the database combo box from SHOW
    ''' DATABASES. All failures jump to Raussprung with the message in AntwortString. The success
    ''' path ends with Exit Sub, so the two paths never mix.
    ''' </summary>
    Private Sub Cmd2_MySQLTest_Click(sender As Object, e As EventArgs) Handles Cmd2_MySQLTest.Click


        Dim SWStopper As New Stopwatch
        Dim MySQLCommand As New MySqlCommand
        Dim MySqlAdapter As New MySqlDataAdapter()
        Dim MySQLTabelle As New DataTable
        Dim AntwortString As String

        ' Clears the connected flag before any attempt, so a failed test cannot leave an earlier
        ' "JA" in place for MySQLEinschalten and the API check.
        MySQLVerbindungSteht = ""

        Windows.Forms.Cursor.Current = Cursors.WaitCursor
        FrmEinstAllgemein.ToolStripMenuItemSchliessen.Enabled = False

        ' Masks all secret fields again before saving, so a password revealed with a view button
        ' is hidden once a test starts.
        Call SetPassWordChar()
        Call Pure_Formularfelder_Schreiben(Me, "APPPARAMETER", Nothing, Nothing)

        Call WriteZugangsdaten2Protokoll("MYSQL")

        ' Closes any earlier connection before reconnecting. Errors while closing are swallowed so
        ' that a broken old connection does not stop the new test.
        If Not IsNothing(MySQLVerbindung) Then

            Try
                MySQLVerbindung.Close()
            Catch ex As Exception

            End Try

        End If

        TxtProtokollMySQL.Text = ""
        Refresh()

        ' The required fields are checked in this order: password, port, server IP, user. The
        ' first empty one gets focus, and its message is the one logged.
        If TxtMySQLPassword.Text.Trim = "" Then
            AntwortString = "Es ist kein Kennwort für die MySQL Datenbanktabelle hinterlegt. Verbindung kann nicht aufgebaut werden."
            TxtMySQLPassword.Select()

            GoTo Raussprung

        End If

        If TxtMySQLPort.Text.Trim = "" Then
            AntwortString = "Es ist kein Datenbankport für die MySQL Datenbanktabelle hinterlegt. Verbindung kann nicht aufgebaut werden."
            TxtMySQLPort.Select()

            GoTo Raussprung

        End If

        If TxtMySQLServerIP.Text.Trim = "" Then
            AntwortString = "Es ist kein ServerIP für die MySQL Datenbanktabelle hinterlegt. Verbindung kann nicht aufgebaut werden."
            TxtMySQLServerIP.Select()

            GoTo Raussprung

        End If

        If TxtMySQLUserID.Text.Trim = "" Then
            AntwortString = "Es ist kein Benutzername für die MySQL Datenbanktabelle hinterlegt. Verbindung kann nicht aufgebaut werden."
            TxtMySQLUserID.Select()

            GoTo Raussprung

        End If

        TxtProtokollMySQL.Text = ""

        If ChkMYSQLAutoConnectOnOpenSettings.Checked = False Then
            If ChkSSHUse.Checked = False Then
                If TxtMySQLServerIP.Text.Trim = "127.0.0.1" Then
                    TxtProtokollMySQL.Text = "!!!" & vbCrLf
                    TxtProtokollMySQL.Text &= "Die MYSQL Serveradresse ist 127.0.0.1, obwohl kein SSH Tunnel gewünscht ist!" & vbCrLf
                    TxtProtokollMySQL.Text &= "!!! (3 Sekunden Pause)"
                    TxtProtokollMySQL.Refresh()
                    Thread.Sleep(3000)
                End If
            End If
        End If

        SWStopper.Reset()
        SWStopper.Start()

        ' Paints the label green while the attempt runs. The failure path repaints it pink, so its
        ' colour is only meaningful once this handler has returned.
        LblMySQLzustand.Text &= "MySQL Verbindung wird aufgebaut..."
        LblMySQLzustand.BackColor = Color.LightGreen

        Refresh()
        Windows.Forms.Cursor.Current = Cursors.WaitCursor

        Mysqlcsb = New MySqlConnectionStringBuilder
        ' Passes False here, while the database test passes True, so the two tests build their
        ' connection data differently.
        Mysqlcsb = GetMySQLZugangsdaten(False)

        AntwortString = MySQLConnectToDatabase(Mysqlcsb, ChkSSHUse.Checked) ' Den Server aufbauen

        ' An empty string from MySQLConnectToDatabase means the connection succeeded. Any other
        ' text is the error message shown in the log.
        If AntwortString = "" Then

            AntwortString &= "Die MySQL Verbindung wurde aufgebaut."

            TxtProtokollMySQL.Text = AntwortString & vbCrLf & "Zeit: " & SWStopper.ElapsedMilliseconds.ToString & " ms" & vbCrLf & "---------------" & vbCrLf & TxtProtokollMySQL.Text


            MySQLCommand.Connection = MySQLVerbindung
            MySQLCommand.CommandText = "Show Databases;"
            MySqlAdapter.SelectCommand = MySQLCommand

            Try
                MySqlAdapter.Fill(MySQLTabelle)

            Catch ex As Exception
                AntwortString = "!Fehler beim Auslesen der möglichen Datenbankdateien: " & ex.Message
                GoTo Raussprung

            End Try

            If IsNothing(MySQLTabelle) Then
                AntwortString = "Es wurde keine Datenbank gefunden. Schon der Versuch diese auszulesen hat nicht funktioniert."
                GoTo Raussprung

            End If

            Dim Datenbankname As String = ComboMySQLDataBase.Text
            ComboMySQLDataBase.Items.Clear()
            Dim Anzahl As Integer = 0

            ' Anzahl counts every row, including information_schema, which is left out of the
            ' combo box. For example, rows information_schema and shopdb give Anzahl 2 and one
            ' combo entry.
            For Each Datensatz As DataRow In MySQLTabelle.Rows
                If Datensatz.Item("Database").ToString <> "information_schema" Then

                    ComboMySQLDataBase.Items.Add(Datensatz.Item("Database").ToString)
                End If

                Anzahl = Anzahl + 1

            Next

            If Anzahl = 0 Then
                AntwortString = "Es wurde keine Datenbank gefunden!"
                GoTo Raussprung
            End If

            ' Anzahl 1 means the server returned exactly one row. That is treated as having
            ' nothing usable to choose.
            If Anzahl = 1 Then
                AntwortString = "Es wurde ausser der 'information_schema' Datenbank keine weitere Datenbank gefunden!"
                GoTo Raussprung
            End If

            If Datenbankname <> "" Then
                ComboMySQLDataBase.Text = Datenbankname

            End If

            LblMySQLzustand.Text = "MySQL Verbindung ist aufgebaut"
            LblMySQLzustand.BackColor = Color.LightGreen
            TxtProtokollMySQL.BackColor = Color.LightGreen
            Cmd2_MySQLTest.BackColor = Color.LightGreen

            ' This success path enables the database test, but not the table or API tests. Those
            ' still wait for their own preceding step.
            FrmEinstAllgemein.ToolStripMenuItemSchliessen.Enabled = True

            Cmd3_MySQLDatenbanktest.Enabled = True

            Windows.Forms.Cursor.Current = Cursors.Default
            Exit Sub

        End If

' Shared failure exit. Unchecking auto-connect comes first because its CheckedChanged handler
' calls Grundinitialisierung, which resets labels and log texts. Writing the failure texts
' afterwards keeps them from being overwritten.
Raussprung:

        If ChkMYSQLAutoConnectOnOpenSettings.Checked = True Then ChkMYSQLAutoConnectOnOpenSettings.Checked = False

        LblMySQLzustand.Text = "MySQL Verbindung ist nicht aufgebaut"
        LblMySQLzustand.BackColor = Color.LightPink
        TxtProtokollMySQL.BackColor = Color.LightPink
        Cmd2_MySQLTest.BackColor = Color.LightPink

        ' Puts the error above whatever the log currently holds, which is the reset text if the
        ' auto-connect box was just unchecked.
        TxtProtokollMySQL.Text = AntwortString & vbCrLf & "---------------" & vbCrLf & TxtProtokollMySQL.Text

        FrmEinstAllgemein.ToolStripMenuItemSchliessen.Enabled = True

        Windows.Forms.Cursor.Current = Cursors.Default

    End Sub

    ''' <summary>
    ''' Runs on close: it masks secrets, fills empty numeric boxes, saves all fields and reloads the
    ''' retry settings into the shared variables.
    ''' </summary>
    Private Sub FrmEinstMySQL_FormClosing(sender As Object, e As FormClosingEventArgs) Handles MyBase.FormClosing

        Call SetPassWordChar()
        ' A NumericUpDown whose text was cleared still has a Value, but the empty text is replaced
        ' with Minimum so that the saved field holds a number.
        If NUDMySQLRetryConnectAttempt.Text = "" Then NUDMySQLRetryConnectAttempt.Value = NUDMySQLRetryConnectAttempt.Minimum
        If NudMySQLRetryConnectWaitTimeInSeconds.Text = "" Then NudMySQLRetryConnectWaitTimeInSeconds.Value = NudMySQLRetryConnectWaitTimeInSeconds.Minimum

        Call Pure_Formularfelder_Schreiben(Me, "APPPARAMETER", Nothing, Nothing)

        ' Reads the saved retry values back as DOUBLE parameters and converts them to integers
        ' with fallback 0. The rest of the program therefore uses what was stored, not the
        ' controls.
        MySQLRetryConnectAttempt = IntegerNotDBNull(FBGetProgrammParameter("MySQLRetryConnectAttempt", FBProgramParameterType.DOUBLE, "APPPARAMETER", Nothing), 0)
        MySQLRetryConnectWaitTimeInSeconds = IntegerNotDBNull(FBGetProgrammParameter("MySQLRetryConnectWaitTimeInSeconds", FBProgramParameterType.DOUBLE, "APPPARAMETER", Nothing), 0)

    End Sub

    ''' <summary>
    ''' Enables or disables the MySQL input fields. The database test and table test buttons are
    ''' enabled only when both enabling is requested and MySQLVerbindungSteht is exactly "JA".
    ''' </summary>
    Sub MySQLEinschalten(Einschalten As Boolean)
        ComboMySQLDataBase.Enabled = Einschalten
        TxtMySQLPassword.Enabled = Einschalten
        TxtMySQLPort.Enabled = Einschalten
        TxtMySQLServerIP.Enabled = Einschalten
        TxtMySQLUserID.Enabled = Einschalten
        NUDMySQLRetryConnectAttempt.Enabled = Einschalten
        NudMySQLRetryConnectWaitTimeInSeconds.Enabled = Einschalten

        CmdMySQLPasswordView.Enabled = Einschalten

        If MySQLVerbindungSteht = "JA" And Einschalten = True Then
            Cmd3_MySQLDatenbanktest.Enabled = Einschalten
            SC6FlexTabelleEinschalten(True)

        Else
            Cmd3_MySQLDatenbanktest.Enabled = False
            SC6FlexTabelleEinschalten(False)

        End If

        Cmd2_MySQLTest.Enabled = Einschalten

    End Sub

    ''' <summary>
    ''' Enables or disables the API and HTAccess fields together with the API check button.
    ''' </summary>
    Sub APIEinschalten(Einschalten As Boolean)

        TxtAPIUsername.Enabled = Einschalten
        TxtAPIZugangsschlüssel.Enabled = Einschalten
        TxtAPISicherheitsschlüssel.Enabled = Einschalten
        TxtAPIPassword.Enabled = Einschalten
        Cmd5_APIPrüfen.Enabled = Einschalten

        ChkHTAccessUse.Enabled = Einschalten
        TxtHTAccessPassword.Enabled = Einschalten
        TxtHTAccessUsername.Enabled = Einschalten

    End Sub

    Sub SC6FlexTabelleEinschalten(Einschalten As Boolean)
        Cmd4_SC6DBTabelleTest.Enabled = Einschalten

    End Sub

    ''' <summary>
    ''' Switches the SSH fields and resets the tunnel status display. It always ends by
    ''' disconnecting the tunnel, whatever the argument.
    ''' </summary>
    Sub SSHEinschalten(Einschalten As Boolean)

        TxtSSHTunnelHost.Enabled = Einschalten
        TxtSSHTunnelPassword.Enabled = Einschalten
        TxtSSHTunnelPort.Enabled = Einschalten
        TxtSSHTunnelUserName.Enabled = Einschalten
        TxtSSHTunnelListenIP.Enabled = Einschalten
        TxtSSHTunnelRemotePort.Enabled = Einschalten
        Cmd1_SSHTunnelConnectiontest.Enabled = Einschalten

        CmdSSHTunnelPasswordView.Enabled = Einschalten
        ChkSSHUse.Enabled = Einschalten

        If Einschalten = True Then
            LblSSHTunnelzustand.Text = "SSH Tunnel nicht aufgebaut"
            LblSSHTunnelzustand.BackColor = Color.LightPink
            TxtProtokollSSH.Text = "SSH Tunnel Protokoll"
            ' With the SSH fields enabled, the server test is locked until the tunnel test
            ' succeeds and enables it again.
            Cmd2_MySQLTest.Enabled = False

        Else
            LblSSHTunnelzustand.Text = "SSH Tunnel nicht notwendig"
            LblSSHTunnelzustand.BackColor = Color.LightGreen
            TxtProtokollSSH.Text = "SSH Tunnel Protokoll"
            Cmd2_MySQLTest.Enabled = True

        End If

        Call ChilkatSSHTunnel_Verbindung_Trennen()

    End Sub

    ''' <summary>
    ''' Checked means auto-connect mode, so all input is locked. Unchecking, which every failed step
    ''' does, unlocks the inputs, resets the chain and disables the box. From then on only a
    ''' successful API check, or reopening the form with the setting saved as checked, enables it
    ''' again.
    ''' </summary>
    Private Sub ChkMYSQLAutoConnectOnOpenSettings_CheckedChanged(sender As Object, e As EventArgs) Handles ChkMYSQLAutoConnectOnOpenSettings.CheckedChanged
        If ChkMYSQLAutoConnectOnOpenSettings.Checked = True Then
            SSHEinschalten(False)
            MySQLEinschalten(False)
            SC6FlexTabelleEinschalten(False)
            APIEinschalten(False)

        Else
            SSHEinschalten(True)
            MySQLEinschalten(True)
            SC6FlexTabelleEinschalten(True)
            APIEinschalten(True)

            Call Grundinitialisierung()

            ChkMYSQLAutoConnectOnOpenSettings.Enabled = False

        End If
    End Sub

    ''' <summary>
    ''' Loads the saved fields, resets the chain and closes any open connection before anything
    ''' else. This happens every time the form is shown, so no earlier connection carries over.
    ''' </summary>
    Private Sub FrmEinstAllgMySQL_Shown(sender As Object, e As EventArgs) Handles Me.Shown

        Protokoll.WriteEntry("Modul Einstellungen MySQL wurde aufgerufen", 999)

        Call SetPassWordChar()

        Call Pure_Formularfelder_Laden(Me, "APPPARAMETER", Nothing, Nothing)

        Call Grundinitialisierung()

        If Not IsNothing(MySQLVerbindung) Then
            MySQLVerbindung.Close()
        End If

        ' A retry count or wait time of 0 is raised to 1 before it is used or saved again.
        If NUDMySQLRetryConnectAttempt.Value = 0 Then
            NUDMySQLRetryConnectAttempt.Value = 1

        End If

        If NudMySQLRetryConnectWaitTimeInSeconds.Value = 0 Then
            NudMySQLRetryConnectWaitTimeInSeconds.Value = 1

        End If

        ' In auto-connect mode, the steps run in a fixed order. Each step runs only if the colour
        ' left by the previous one is LightGreen. DoEvents and Refresh let each result paint
        ' before the next step blocks the UI again.
        If ChkMYSQLAutoConnectOnOpenSettings.Checked = True Then
            ChkMYSQLAutoConnectOnOpenSettings.Enabled = True
            ' Der SSH Tunnel muss direkt eingeschaltet werden
            If ChkSSHUse.Checked = True Then
                ' The handlers are called directly with Nothing for sender and e, which none of
                ' them read.
                Call Cmd1_SSHTunnelConnectiontest_Click(Nothing, Nothing)

            Else
                ' Without SSH, the tunnel label is painted green as a pass, so the chain goes
                ' straight on to the server test.
                LblSSHTunnelzustand.BackColor = Color.LightGreen

            End If

            Application.DoEvents()
            Refresh()

            If LblSSHTunnelzustand.BackColor = Color.LightGreen Then
                Call Cmd2_MySQLTest_Click(Nothing, Nothing)

                Application.DoEvents()
                Refresh()

                If LblMySQLzustand.BackColor = Color.LightGreen Then
                    Call Cmd3_MySQLDatenbanktest_Click(Nothing, Nothing)

                    Application.DoEvents()
                    Refresh()

                    ' The table test runs only if the database test left the MySQL label green.
                    ' The API check then depends on the table test box colour, not on a label.
                    If LblMySQLzustand.BackColor = Color.LightGreen Then
                        Call Cmd4_SC6DBTabelleTest_Click(Nothing, Nothing)

                        Application.DoEvents()
                        Refresh()

                        If TxtSC6DBTabelleTest.BackColor = Color.LightGreen Then
                            Call Cmd5_APIPrüfen_Click(Nothing, Nothing)

                            Application.DoEvents()
                            Refresh()

                        End If

                    End If
                End If
            End If
        Else
            ' In manual mode the box stays disabled and only the first available step is unlocked.
            ' That step is the tunnel test with SSH, or the server test without it.
            ChkMYSQLAutoConnectOnOpenSettings.Enabled = False

            If ChkSSHUse.Checked = True Then
                Cmd1_SSHTunnelConnectiontest.Enabled = True
                Cmd1_SSHTunnelConnectiontest.BackColor = Color.PeachPuff
                Cmd2_MySQLTest.Enabled = False

                LblSSHTunnelzustand.BackColor = Color.LightPink

            Else
                Cmd1_SSHTunnelConnectiontest.Enabled = False
                Cmd1_SSHTunnelConnectiontest.BackColor = Color.LightGreen
                Cmd2_MySQLTest.Enabled = True

                LblSSHTunnelzustand.BackColor = Color.LightGreen

            End If

        End If

    End Sub

    ''' <summary>
    ''' Any change of the SSH option resets the whole chain, because earlier results depend on
    ''' whether a tunnel is used.
    ''' </summary>
    Private Sub ChkSSHUse_CheckedChanged(sender As Object, e As EventArgs) Handles ChkSSHUse.CheckedChanged
        Call Grundinitialisierung()

    End Sub

    ''' <summary>
    ''' Builds the SSH tunnel after checking that host, user, password, port, remote port, listen IP
    ''' and the MySQL port are filled in. Success unlocks the server test, and failure locks it.
    ''' </summary>
    Private Sub Cmd1_SSHTunnelConnectiontest_Click(sender As Object, e As EventArgs) Handles Cmd1_SSHTunnelConnectiontest.Click

        Dim SWStopper As New Stopwatch
        Dim Fehlermeldung As String

        Windows.Forms.Cursor.Current = Cursors.WaitCursor
        FrmEinstAllgemein.ToolStripMenuItemSchliessen.Enabled = False
        FrmEinstAllgemein.Refresh()
        TxtProtokollSSH.Text = ""

        If TxtSSHTunnelHost.Text.Trim = "" Then
            Fehlermeldung = "Hostadresse fehlt"
            TxtSSHTunnelHost.Select()

            GoTo Raussprung

        End If

        If TxtSSHTunnelUserName.Text.Trim = "" Then
            Fehlermeldung = "Username fehlt"
            TxtSSHTunnelUserName.Select()

            GoTo Raussprung

        End If

        If TxtSSHTunnelPassword.Text.Trim = "" Then
            Fehlermeldung = "Kennwort fehlt"
            TxtSSHTunnelPassword.Select()

            GoTo Raussprung

        End If

        If TxtSSHTunnelPort.Text.Trim = "" Then
            Fehlermeldung = "Port fehlt"
            TxtSSHTunnelPort.Select()

            GoTo Raussprung

        End If

        If TxtSSHTunnelRemotePort.Text.Trim = "" Then
            Fehlermeldung = "Remoteport fehlt"
            TxtSSHTunnelRemotePort.Select()

            GoTo Raussprung

        End If

        If TxtSSHTunnelListenIP.Text.Trim = "" Then
            Fehlermeldung = "Listen IP fehlt"
            TxtSSHTunnelListenIP.Select()

            GoTo Raussprung

        End If

        If TxtMySQLPort.Text.Trim = "" Then
            Fehlermeldung = "MySQL Port fehlt"
            TxtMySQLPort.Select()

            GoTo Raussprung

        End If

        ' Tears down any existing tunnel first, then saves the fields, so the new tunnel is built
        ' from the values just saved.
        Call ChilkatSSHTunnel_Verbindung_Trennen()
        Call SetPassWordChar()
        Call Pure_Formularfelder_Schreiben(Me, "APPPARAMETER", Nothing, Nothing)
        Call WriteZugangsdaten2Protokoll("SSH")

        SWStopper.Reset()
        SWStopper.Start()
        LblSSHTunnelzustand.Text = "SSH Tunnel wird aufgebaut..."

        LblSSHTunnelzustand.BackColor = Color.LightGreen

        TxtProtokollSSH.Text = "SSH Tunnel wird aufgebaut..." & vbCrLf & TxtProtokollSSH.Text

        Dim SSHServer As New Chilkat_SSHTunnel_Struktur
        SSHServer = GetSSHTunneldaten()

        ' As with MySQL, an empty string returned by ChilkatSSHTunnel_Verbindung_Aufbauen means
        ' success. Any other text is the error.
        Fehlermeldung = ChilkatSSHTunnel_Verbindung_Aufbauen(True, SSHServer)
        SWStopper.Stop()

        If Fehlermeldung = "" Then  ' Antwortstring leer: alles gut
            Fehlermeldung = "Der SSH Tunnel konnte aufgebaut werden - alles in Ordnung" & vbCrLf
            Fehlermeldung &= "Zeit zum Verbindungsaufbau: " & SWStopper.ElapsedMilliseconds.ToString & " ms"

        Else    ' Es gab eine Fehlermeldung
            ' On failure the elapsed time is placed before the error text, and the combined text
            ' is written to the log at the Raussprung label.
            Fehlermeldung = "Zeit für den Versuch den SSH Tunnel aufzubauen: " & SWStopper.ElapsedMilliseconds.ToString & " ms" & vbCrLf & Fehlermeldung
            GoTo Raussprung

        End If

        TxtProtokollSSH.Text = Fehlermeldung & vbCrLf & "---------------" & TxtProtokollSSH.Text
        TxtProtokollSSH.BackColor = Color.LightGreen

        LblSSHTunnelzustand.Text = "SSH Tunnel ist aufgebaut"
        LblSSHTunnelzustand.BackColor = Color.LightGreen

        Cmd1_SSHTunnelConnectiontest.BackColor = Color.LightGreen

        Cmd2_MySQLTest.Enabled = True
        Cmd2_MySQLTest.BackColor = Color.PeachPuff

        Windows.Forms.Cursor.Current = Cursors.Default
        FrmEinstAllgemein.ToolStripMenuItemSchliessen.Enabled = True

        Exit Sub

' Failure exit. Unchecking auto-connect resets the chain before the tunnel-specific failure state
' is written. The server test stays disabled until a tunnel exists.
Raussprung:

        Windows.Forms.Cursor.Current = Cursors.Default
        If ChkMYSQLAutoConnectOnOpenSettings.Checked = True Then ChkMYSQLAutoConnectOnOpenSettings.Checked = False
        LblSSHTunnelzustand.Text = "SSH Tunnel ist nicht aufgebaut"
        LblSSHTunnelzustand.BackColor = Color.LightPink

        Cmd1_SSHTunnelConnectiontest.BackColor = Color.LightPink

        TxtProtokollSSH.Text = Fehlermeldung & vbCrLf & "---------------" & TxtProtokollSSH.Text
        TxtProtokollSSH.BackColor = Color.LightPink

        Cmd2_MySQLTest.Enabled = False
        Cmd2_MySQLTest.BackColor = Color.PeachPuff

        FrmEinstAllgemein.ToolStripMenuItemSchliessen.Enabled = True

    End Sub

    ''' <summary>
    ''' Toggles masking. PasswordChar equal to vbNullChar means the text is shown, so the toggle
    ''' switches to "*"; otherwise it clears masking. Focus returns to the box.
    ''' </summary>
    Private Sub CmdSSHTunnelPasswordView_Click(sender As Object, e As EventArgs) Handles CmdSSHTunnelPasswordView.Click

        If TxtSSHTunnelPassword.PasswordChar = vbNullChar Then
            TxtSSHTunnelPassword.PasswordChar = "*"c

        Else
            TxtSSHTunnelPassword.PasswordChar = ControlChars.NullChar

        End If

        TxtSSHTunnelPassword.Select()
        TxtSSHTunnelPassword.Refresh()

    End Sub

    Private Sub CmdMySQLPasswordView_Click(sender As Object, e As EventArgs) Handles CmdMySQLPasswordView.Click

        If TxtMySQLPassword.PasswordChar = vbNullChar Then
            TxtMySQLPassword.PasswordChar = "*"c

        Else
            TxtMySQLPassword.PasswordChar = ControlChars.NullChar

        End If

        TxtMySQLPassword.Select()
        TxtMySQLPassword.Refresh()
    End Sub

    ''' <summary>
    ''' Opens the connection with the selected database and counts its tables with SHOW TABLES.
    ''' Success unlocks the table test.
    ''' </summary>
    Private Sub Cmd3_MySQLDatenbanktest_Click(sender As Object, e As EventArgs) Handles Cmd3_MySQLDatenbanktest.Click

        Dim MySQLCommand As New MySqlCommand
        Dim MySqlAdapter As New MySqlDataAdapter()
        Dim MySQLTabelle As New DataTable
        Dim SWStopper As New Stopwatch
        Dim AntwortString As String

        Windows.Forms.Cursor.Current = Cursors.WaitCursor
        FrmEinstAllgemein.ToolStripMenuItemSchliessen.Enabled = False


        ' An empty combo text stops the test before anything is saved or any connection is
        ' attempted.
        If ComboMySQLDataBase.Text = "" Then
            AntwortString = "Keine Datenbanktabelle ausgewählt!"

            GoTo Raussprung

        End If

        Call SetPassWordChar()
        Call Pure_Formularfelder_Schreiben(Me, "APPPARAMETER", Nothing, Nothing)
        ' Logs both the SSH and the MySQL access data, because this test may connect through the
        ' tunnel.
        Call WriteZugangsdaten2Protokoll("SSH")
        Call WriteZugangsdaten2Protokoll("MYSQL")

        Windows.Forms.Cursor.Current = Cursors.WaitCursor
        Mysqlcsb = New MySqlConnectionStringBuilder
        Mysqlcsb = GetMySQLZugangsdaten(True)

        AntwortString = MySQLConnectToDatabase(Mysqlcsb, ChkSSHUse.Checked) ' Den Server aufbauen

        If AntwortString = "" Then

            ' The stopwatch restarts after the connection is made, so the time reported covers
            ' only the SHOW TABLES query.
            SWStopper.Restart()

            MySQLCommand.Connection = MySQLVerbindung
            MySQLCommand.CommandText = "Show Tables;"
            MySqlAdapter.SelectCommand = MySQLCommand

            Try
                MySqlAdapter.Fill(MySQLTabelle)

            Catch ex As Exception
                AntwortString = "!Fehler beim Auslesen der möglichen Datenbanktabellen: " & vbCrLf & ex.Message
                GoTo Raussprung

            End Try

            If IsNothing(MySQLTabelle) Then
                AntwortString = "Keine Datenbanktabelle gefunden."
                GoTo Raussprung

            Else
                ' Any row count, including zero, counts as success here. Reaching this point only
                ' requires that the query did not throw.
                AntwortString = "Es wurden insgesamt: " & MySQLTabelle.Rows.Count().ToString & " Datenbanktabellen gefunden - die Verbindung ist OK." & vbCrLf
                AntwortString &= "Zeit: " & SWStopper.ElapsedMilliseconds.ToString & " ms"

            End If

            LblMySQLzustand.Text = "MySQL DB konnte geöffnet werden."
            LblMySQLzustand.BackColor = Color.LightGreen
            Cmd3_MySQLDatenbanktest.BackColor = Color.LightGreen

            Cmd4_SC6DBTabelleTest.Enabled = True
            Cmd4_SC6DBTabelleTest.BackColor = Color.PeachPuff

            TxtProtokollMySQL.Text = AntwortString & vbCrLf & "---------------" & vbCrLf & TxtProtokollMySQL.Text
            TxtProtokollMySQL.BackColor = Color.LightGreen

            FrmEinstAllgemein.ToolStripMenuItemSchliessen.Enabled = True

            Windows.Forms.Cursor.Current = Cursors.Default
            Exit Sub

        End If

Raussprung:

        Windows.Forms.Cursor.Current = Cursors.Default
        If ChkMYSQLAutoConnectOnOpenSettings.Checked = True Then ChkMYSQLAutoConnectOnOpenSettings.Checked = False
        LblMySQLzustand.Text = "MySQL Datenbankverbindungsfehler"
        LblMySQLzustand.BackColor = Color.LightPink
        Cmd3_MySQLDatenbanktest.BackColor = Color.LightPink

        Cmd4_SC6DBTabelleTest.Enabled = False
        Cmd4_SC6DBTabelleTest.BackColor = Color.PeachPuff

        TxtProtokollMySQL.Text = AntwortString & vbCrLf & "---------------" & vbCrLf & TxtProtokollMySQL.Text
        TxtProtokollMySQL.BackColor = Color.LightPink

        FrmEinstAllgemein.ToolStripMenuItemSchliessen.Enabled = True

    End Sub

    ''' <summary>
    ''' Checks the API credentials against the shop database over the open connection. It finds the
    ''' user, then the user's access keys, then compares the secret key with the stored hash. It
    ''' needs MySQLVerbindungSteht to be "JA".
    ''' </summary>
    Private Sub Cmd5_APIPrüfen_Click(sender As Object, e As EventArgs) Handles Cmd5_APIPrüfen.Click

        Dim Antwortstring As String
        Dim Rowstring As String
        Dim UserID As String
        Dim UserAccesskeyID As String
        Dim UserSecretAccessKey As String
        Dim SWStopper As New Stopwatch

        SWStopper.Restart()
        Windows.Forms.Cursor.Current = Cursors.WaitCursor

        Call WriteZugangsdaten2Protokoll("API")

        ' Only this failure also shows a message box, because the user must first complete the
        ' earlier steps.
        If MySQLVerbindungSteht <> "JA" Then
            Antwortstring = "Die MySQL Verbindung ist nicht aktiv - diese zunächst aufbauen!"
            MessageBox.Show(Antwortstring)

            GoTo Raussprung

        End If

        If TxtAPIUsername.Text.Trim = "" Then
            Antwortstring = "Kein API Username eingetragen!"

            GoTo Raussprung

        End If

        If TxtAPIPassword.Text.Trim = "" Then
            Antwortstring = "Kein API Kennwort eingetragen!"

            GoTo Raussprung

        End If

        If TxtAPIZugangsschlüssel.Text.Trim = "" Then
            Antwortstring = "Kein API Zugangsschlüssel eingetragen!"

            GoTo Raussprung

        End If

        If TxtAPISicherheitsschlüssel.Text.Trim = "" Then
            Antwortstring = "Kein API Sicherheitsschlüssel eingetragen!"

            GoTo Raussprung

        End If

        ' First: In User Tabelle die User_ID zum Username holen. In user_access_key alle vorhanden UserAccess_Keys
        ' zur UserID auslesen. wenn der zur Verfügung gestellte Acces_Key dabei ist, dann die dazu passende
        ' Secret_Access_Key holen. Den eingegebenen einmal prüfen, ob er passt.

        Rowstring = "Select hex(id) as id from user where user.username='" & MySqlHelper.EscapeString(TxtAPIUsername.Text.Trim) & "';"

        ' The user id is read as a hex string, so the next query compares hex(user_id) with it and
        ' avoids binary values in the SQL text.
        UserID = MySQLGetStringVALUE(Rowstring)
        If UserID = "" Then
            Antwortstring = "Kann UserID des hier hinterlegten Benutzers: '" & TxtAPIUsername.Text.Trim & "' nicht in der User Datenbank des Shops finden."

            GoTo Raussprung

        Else
            TxtProtokollAPI.Text = "Der Username wurde in der Shopware Datenbanktabelle 'user' gefunden."

        End If

        Rowstring = "Select hex(id) as id,access_key,secret_access_key from user_access_key where hex(user_access_key.user_id) = '" & MySqlHelper.EscapeString(UserID) & "';"

        ' Loads the user's key rows into the shared MySQLDataset under the name user_access_key.
        ' Both a missing table and an empty table are treated as "no keys".
        MySQLFillDataset("user_access_key", 10, "", Rowstring, "")

        If IsNothing(MySQLDataset.Tables("user_access_key")) Then
            Antwortstring = "Es kann kein einziger hinterlegter Zugangsschlüssel für diesen User in der Tabelle 'user_access_key' gefunden werden! Vergewissern Sie sich, dass im Admin Bereich des Shops für dieseb Benutzer ein API Key hinterlegt ist"

            GoTo Raussprung

        Else
            If MySQLDataset.Tables("user_access_key").Rows.Count = 0 Then
                Antwortstring = "Es kann kein einziger hinterlegter Zugangsschlüssel für diesen User in der Tabelle 'user_access_key' gefunden werden! Vergewissern Sie sich, dass im Admin Bereich des Shops für dieseb Benutzer ein API Key hinterlegt ist"

                GoTo Raussprung

            End If

        End If

        UserAccesskeyID = ""
        UserSecretAccessKey = ""

        ' Searches every row for the entered access key. If several rows match, the last match
        ' decides both the id and the secret.
        For Each Zeile As DataRow In MySQLDataset.Tables("user_access_key").Rows
            If StringNOTDBNull(Zeile("access_key"), "") = TxtAPIZugangsschlüssel.Text.Trim Then
                UserAccesskeyID = StringNOTDBNull(Zeile("id"), "").Trim
                UserSecretAccessKey = StringNOTDBNull(Zeile("secret_access_key"), "").Trim
            End If

        Next

        If UserAccesskeyID = "" Then
            Antwortstring = "Es konnten zu diesem User 'Zugangsschlüssel' gefunden werden - aber keiner, der zu dem hier hinterlegten passt. "

            GoTo Raussprung

        End If

        If UserSecretAccessKey = "" Then
            Antwortstring = "In der Datenbank wurde der Datensatz gefunden - der hinterlegte Secret_Access_Key in der Tabelle user_access_key ist allerdings leer."

            GoTo Raussprung

        End If

        ' Den vorgegebenen Sicherheitsschlüssel überprüfen - liegt er hashed am Shop oder nicht? Das ist hier die Frage.

        If Crypter.CheckPassword(TxtAPISicherheitsschlüssel.Text.Trim, UserSecretAccessKey) = False Then
            Antwortstring = "Der hier eingetragene Sicherheitsschlüssel passt nicht zu dem in der Datenbank hinterlegten Schlüssel!"

            GoTo Raussprung

        End If

        Antwortstring = "Die hinterlegten API Zugangsdaten passen - alles in Ordnung." & vbCrLf & "Zeit: " & SWStopper.ElapsedMilliseconds.ToString & " ms"

        TxtProtokollAPI.BackColor = Color.LightGreen
        Cmd5_APIPrüfen.BackColor = Color.LightGreen

        Me.TxtProtokollAPI.Text = Antwortstring

        LblAPIZustand.Text = "API Zugangsdaten korrekt"
        LblAPIZustand.BackColor = Color.LightGreen

        ' A full successful chain is the only place in this file, besides Shown, that re-enables
        ' the auto-connect box, so that mode can only be turned on after every check has passed.
        ChkMYSQLAutoConnectOnOpenSettings.Enabled = True

        ' Finds the status label and navigator on the main display form by name,
        ' case-insensitively, marks the database as connected and unlocks navigation.
        For Each ControlX As Control In AllControls(AnzeigeFormular)

            If ControlX.Name.ToUpper = "LBLMYSQLVERBINDUNGSSTATUS" Then
                CType(ControlX, Label).Text = "SW-DB verbunden"
                CType(ControlX, Label).BackColor = Color.LightGreen

            End If

            If ControlX.Name.ToUpper = "NAVIGATOR" Then
                CType(ControlX, OutlookNavigator).Enabled = True

            End If

        Next

        Windows.Forms.Cursor.Current = Me.DefaultCursor
        Exit Sub

' Failure exit. The error is placed above the existing API log, after auto-connect is unchecked so
' the reset does not erase it.
Raussprung:

        If ChkMYSQLAutoConnectOnOpenSettings.Checked = True Then ChkMYSQLAutoConnectOnOpenSettings.Checked = False

        TxtProtokollAPI.BackColor = Color.LightPink
        Cmd5_APIPrüfen.BackColor = Color.LightPink

        Me.TxtProtokollAPI.Text = Antwortstring & vbCrLf & Me.TxtProtokollAPI.Text

        LblAPIZustand.Text = "Zugangsdaten nicht korrekt"
        LblAPIZustand.BackColor = Color.LightPink


        Windows.Forms.Cursor.Current = Me.DefaultCursor

    End Sub

    Private Sub CmdAPISicherheitsschlüsselView_Click(sender As Object, e As EventArgs) Handles CmdAPISicherheitsschlüsselView.Click

        If TxtAPISicherheitsschlüssel.PasswordChar = vbNullChar Then
            TxtAPISicherheitsschlüssel.PasswordChar = "*"c

        Else
            TxtAPISicherheitsschlüssel.PasswordChar = ControlChars.NullChar

        End If

        TxtAPISicherheitsschlüssel.Select()
        TxtAPISicherheitsschlüssel.Refresh()

    End Sub

    Private Sub CmdAPIPasswordView_Click(sender As Object, e As EventArgs) Handles CmdAPIPasswordView.Click

        If TxtAPIPassword.PasswordChar = vbNullChar Then
            TxtAPIPassword.PasswordChar = "*"c

        Else
            TxtAPIPassword.PasswordChar = ControlChars.NullChar

        End If

        TxtAPIPassword.Select()
        TxtAPIPassword.Refresh()

    End Sub

    ''' <summary>
    ''' Masks all five secret fields unconditionally, undoing any earlier reveal toggle.
    ''' </summary>
    Private Sub SetPassWordChar()

        TxtSSHTunnelPassword.PasswordChar = "*"c
        TxtMySQLPassword.PasswordChar = "*"c
        TxtAPISicherheitsschlüssel.PasswordChar = "*"c
        TxtAPIPassword.PasswordChar = "*"c
        TxtHTAccessPassword.PasswordChar = "*"c


    End Sub

    Private Sub CmdShopadresse_Click(sender As Object, e As EventArgs) Handles CmdShopadresse.Click

        TxtShopadresse.Text = TxtShopadresse.Text.Trim

        If Not TxtShopadresse.Text.ToLower.StartsWith("http://") And Not TxtShopadresse.Text.ToLower.StartsWith("http:\\") And Not TxtShopadresse.Text.ToLower.StartsWith("https://") And Not TxtShopadresse.Text.ToLower.StartsWith("https:\\") Then
            TxtShopadresse.Text = "http://" & TxtShopadresse.Text

        End If

        Call Webshopadresse_im_Browser_Öffnen(TxtShopadresse.Text)

    End Sub

    ''' <summary>
    ''' The table check decides success. The collation check runs only when the table exists. Only
    ''' success enables the API check, so step five cannot start without this table.
    ''' </summary>
    Private Sub Cmd4_SC6DBTabelleTest_Click(sender As Object, e As EventArgs) Handles Cmd4_SC6DBTabelleTest.Click
        Cursor = Cursors.WaitCursor

        If Shopware6_Check_CS_SC6_Table() = True Then
            Call Shopware6_Check_CS_SC6_Collation() ' Falls die Tabelle manuell angelegt wurde und dadurch die Collation aus Version 5.x immer noch das Problem beinhaltet.

            Cmd4_SC6DBTabelleTest.BackColor = Color.LightGreen
            TxtSC6DBTabelleTest.Text = "SC6 Tabelle vorhanden"
            TxtSC6DBTabelleTest.BackColor = Color.LightGreen
            Cmd5_APIPrüfen.Enabled = True

        Else
            If ChkMYSQLAutoConnectOnOpenSettings.Checked = True Then ChkMYSQLAutoConnectOnOpenSettings.Checked = False
            Cmd4_SC6DBTabelleTest.BackColor = Color.LightPink
            TxtSC6DBTabelleTest.Text = "SC6 Tabelle nicht vorhanden"
            TxtSC6DBTabelleTest.BackColor = Color.LightPink

        End If

        Cursor = Cursors.Default

    End Sub


    ''' <summary>
    ''' Resets every step to "not tested". Only the first step is unlocked: the tunnel test when SSH
    ''' is used, otherwise the server test. Steps three to five are locked, logs get their default
    ''' texts and neutral colours, and the main form shows the database as disconnected with
    ''' navigation locked.
    ''' </summary>
    Public Sub Grundinitialisierung()

        If ChkSSHUse.Checked = True Then
            Cmd1_SSHTunnelConnectiontest.Enabled = True
            Cmd1_SSHTunnelConnectiontest.BackColor = Color.PeachPuff
            Cmd2_MySQLTest.Enabled = False
            LblSSHTunnelzustand.BackColor = Color.LightPink
            LblSSHTunnelzustand.Text = "SSH Tunnel nicht aufgebaut"

        Else
            Cmd1_SSHTunnelConnectiontest.Enabled = False
            Cmd1_SSHTunnelConnectiontest.BackColor = Color.LightGreen
            Cmd2_MySQLTest.Enabled = True
            LblSSHTunnelzustand.BackColor = Color.LightGreen
            LblSSHTunnelzustand.Text = "SSH Tunnel nicht notwendig"

        End If

        Cmd3_MySQLDatenbanktest.Enabled = False
        Cmd4_SC6DBTabelleTest.Enabled = False
        Cmd5_APIPrüfen.Enabled = False

        Cmd2_MySQLTest.BackColor = Color.PeachPuff
        Cmd3_MySQLDatenbanktest.BackColor = Color.PeachPuff
        Cmd4_SC6DBTabelleTest.BackColor = Color.PeachPuff
        Cmd5_APIPrüfen.BackColor = Color.PeachPuff

        TxtProtokollSSH.BackColor = SystemColors.Control
        TxtProtokollMySQL.BackColor = SystemColors.Control
        TxtSC6DBTabelleTest.BackColor = SystemColors.Control
        TxtProtokollAPI.BackColor = SystemColors.Control

        TxtProtokollSSH.Text = "SSH Tunnel Protokoll"
        TxtProtokollMySQL.Text = "MySQL Verbindungsprotokoll"
        TxtSC6DBTabelleTest.Text = ""
        TxtProtokollAPI.Text = "API Verbindungsprotokoll"
        LblMySQLzustand.Text = "MySql Verbindung ist nicht aufgebaut"
        LblAPIZustand.Text = "API Zugangsdaten nicht geprüft."
        LblMySQLzustand.BackColor = Color.LightPink
        LblAPIZustand.BackColor = Color.LightPink

        For Each ControlX As Control In AllControls(AnzeigeFormular)

            If ControlX.Name.ToUpper = "LBLMYSQLVERBINDUNGSSTATUS" Then
                CType(ControlX, Label).Text = "SW-DB getrennt"
                CType(ControlX, Label).BackColor = Color.LightPink

            End If

            If ControlX.Name.ToUpper = "NAVIGATOR" Then
                CType(ControlX, OutlookNavigator).Enabled = False

            End If

        Next

    End Sub

    Private Sub CmdAdminBackend_Click(sender As Object, e As EventArgs) Handles CmdAdminBackend.Click

        TxtShopadresse.Text = TxtShopadresse.Text.Trim

        If Not TxtShopadresse.Text.ToLower.StartsWith("http://") And Not TxtShopadresse.Text.ToLower.StartsWith("http:\\") And Not TxtShopadresse.Text.ToLower.StartsWith("https://") And Not TxtShopadresse.Text.ToLower.StartsWith("https:\\") Then
            TxtShopadresse.Text = "http://" & TxtShopadresse.Text

        End If

        If TxtShopadresse.Text.EndsWith("\") Or TxtShopadresse.Text.EndsWith("/") Then
            Call Webshopadresse_im_Browser_Öffnen(TxtShopadresse.Text & "admin")

        Else
            Call Webshopadresse_im_Browser_Öffnen(TxtShopadresse.Text & "/admin")

        End If

    End Sub

    ''' <summary>
    ''' Same reveal toggle as the other secret fields, applied to the HTAccess password.
    ''' </summary>
    Private Sub CmdHTAccessPassword_Click(sender As Object, e As EventArgs) Handles CmdHTAccessPassword.Click

        If TxtHTAccessPassword.PasswordChar = vbNullChar Then
            TxtHTAccessPassword.PasswordChar = "*"c

        Else
            TxtHTAccessPassword.PasswordChar = ControlChars.NullChar

        End If

        TxtHTAccessPassword.Select()
        TxtHTAccessPassword.Refresh()

    End Sub

End Class
