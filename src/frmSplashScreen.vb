Public NotInheritable Class FrmSplashScreen
    Dim MaustasteGedrückt As Boolean
    Dim LastLocation As Point

    Private Sub SplashScreen_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Dim ProgrammName As String = ""

        ' With white as the TransparencyKey, the white form and logo backgrounds are drawn
        ' see-through, leaving only the logo and labels visible.
        BackColor = Color.White
        TransparencyKey = Color.White
        PBoxLogo.BackColor = Color.White
        Version.Text = GetProgrammversion(False)
        LblCopyright.Text = My.Application.Info.Copyright
        ' Repaints now so the splash content shows before the slower startup work below runs.
        Refresh()

        CSProgrammName = "ShopConnectFlex6"
        CSProgrammLizenz.LizenzMindestDatum = "01.03.2026"

        ProgrammName = System.IO.Path.GetFileNameWithoutExtension(Application.ExecutablePath)

        ' The list from GetProcessesByName includes this process, so a count above 1 means another
        ' process with the same executable name is already running.
        If System.Diagnostics.Process.GetProcessesByName(ProgrammName).Length > 1 Then
            Meldung = "Das Programm (" & ProgrammName & ") ist bereits gestartet. Es kann nur einmal gestartet sein."
            MessageBox.Show(Meldung, "ShopConnectFlex6 läuft bereits.", MessageBoxButtons.OK, MessageBoxIcon.Stop, MessageBoxDefaultButton.Button1, CType(0, MessageBoxOptions), False)
            Programm_beenden()
        End If

        Call StartParameterCheck()

        Protokolldatei_erstellen()

        ' Together with the tick handler disabling the timer, this gives a one-time delay before
        ' the login opens: 1 ms under the IDE, 500 ms otherwise.
        Starttimer.Enabled = True

        If IsIde() = True Then
            Starttimer.Interval = 1
        Else
            Starttimer.Interval = 500
        End If
    End Sub

    Private Sub Starttimer_Tick(sender As Object, e As EventArgs) Handles Starttimer.Tick

        ' The timer is disabled first so FrmLogin is shown only once.
        Starttimer.Enabled = False

        FrmLogin.Show()
    End Sub

    Public Sub New()

        PureComponents.EntrySet.Licensing.RunTimeLicenseKey = "YOUR-ENTRYSET-LICENSE-KEY"
        PureComponents.ActionSet.Licensing.RunTimeLicenseKey = "YOUR-ACTIONSET-LICENSE-KEY"

        LL_Initialisieren()

        RemoveHandler LL.VariableHelpText, AddressOf LL_VariableHelpText
        AddHandler LL.VariableHelpText, AddressOf LL_VariableHelpText_BP

        LL.Core.LlSetOption(combit.ListLabel19.LlOption.HelpAvailable, 0)

        LL_CS_JSON_Funktionen_Hinzufügen()
        LL_CS_Vorgangart_vorhanden_Funktionen_Hinzufügen()

        ChilkatGLOB_Unlock_and_initialize()

        ' Starting the expiry two hours before now means any check against the current time sees
        ' the token as already expired.
        Shopware6_ExpireToken = DateAdd(DateInterval.Hour, -2, Now)

        ' Dieser Aufruf ist für den Designer erforderlich.
        InitializeComponent()

    End Sub

    Private Sub PBoxLogo_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) _
                Handles PBoxLogo.MouseDown

        MaustasteGedrückt = True
        'Position des Mauszeigers
        LastLocation = e.Location

    End Sub

    Private Sub PBoxLogo_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) _
                Handles PBoxLogo.MouseUp

        MaustasteGedrückt = False

    End Sub

    Private Sub PBoxLogo_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) _
                Handles PBoxLogo.MouseMove

        ' Both LastLocation and e are relative to the logo, so their difference is the drag
        ' distance. For example, with the form at (100,100), a press at (10,10) and the mouse at
        ' (15,12), the form moves to (105,102).
        If MaustasteGedrückt = True Then
            'Form um die Differenz der aktuellen Position des Mauszeigers zu 
            'der Position in _LastLocation verschieben
            Me.Location = New Point((Me.Location.X - LastLocation.X) + e.X, (Me.Location.Y - LastLocation.Y) + e.Y)
            Me.Update()
        End If

    End Sub

    Private Sub LblCopyright_MouseDoubleClick(sender As Object, e As MouseEventArgs) Handles LblCopyright.MouseDoubleClick
        Me.Hide()
    End Sub
End Class
