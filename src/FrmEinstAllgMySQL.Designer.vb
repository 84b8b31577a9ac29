<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class FrmEinstAllgMySQL
    Inherits System.Windows.Forms.Form

    'Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Wird vom Windows Form-Designer benötigt.
    Private components As System.ComponentModel.IContainer

    'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
    'Das Bearbeiten ist mit dem Windows Form-Designer möglich.  
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Dim CheckBoxStyle9 As PureComponents.EntrySet.Controls.CheckBoxStyle = New PureComponents.EntrySet.Controls.CheckBoxStyle()
        Dim CheckSignStyle9 As PureComponents.EntrySet.Controls.CheckSignStyle = New PureComponents.EntrySet.Controls.CheckSignStyle()
        Dim CheckBoxLabelStyle15 As PureComponents.EntrySet.Controls.CheckBoxLabelStyle = New PureComponents.EntrySet.Controls.CheckBoxLabelStyle()
        Dim CheckBoxStyle10 As PureComponents.EntrySet.Controls.CheckBoxStyle = New PureComponents.EntrySet.Controls.CheckBoxStyle()
        Dim CheckSignStyle10 As PureComponents.EntrySet.Controls.CheckSignStyle = New PureComponents.EntrySet.Controls.CheckSignStyle()
        Dim CheckBoxLabelStyle16 As PureComponents.EntrySet.Controls.CheckBoxLabelStyle = New PureComponents.EntrySet.Controls.CheckBoxLabelStyle()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FrmEinstAllgMySQL))
        Me.ChkMYSQLAutoConnectOnOpenSettings = New PureComponents.EntrySet.Controls.CheckBox()
        Me.PanelOben = New System.Windows.Forms.Panel()
        Me.LblHeadline = New System.Windows.Forms.Label()
        Me.ChkSSHUse = New PureComponents.EntrySet.Controls.CheckBox()
        Me.LblMySQLServerIP = New System.Windows.Forms.Label()
        Me.LblMySQLDataBase = New System.Windows.Forms.Label()
        Me.LblMySQLUserID = New System.Windows.Forms.Label()
        Me.LblMySQLPassword = New System.Windows.Forms.Label()
        Me.LblMySQLPort = New System.Windows.Forms.Label()
        Me.LblBemMySQLServerIP = New System.Windows.Forms.Label()
        Me.LblMySQLRetryConnectAttempt = New System.Windows.Forms.Label()
        Me.LblMySQLRetryConnectWaitTimeInSeconds = New System.Windows.Forms.Label()
        Me.LblBemMySQLPort = New System.Windows.Forms.Label()
        Me.LblSSHTunnelHost = New System.Windows.Forms.Label()
        Me.LblSSHTunnelUserName = New System.Windows.Forms.Label()
        Me.LblSSHTunnelPassword = New System.Windows.Forms.Label()
        Me.LblSSHTunnelListenIP = New System.Windows.Forms.Label()
        Me.LblBemSSHHostname = New System.Windows.Forms.Label()
        Me.LblSSHTunnelRemotePort = New System.Windows.Forms.Label()
        Me.LblSSHTunnelPort = New System.Windows.Forms.Label()
        Me.LblBemSSHTunnelListenIP = New System.Windows.Forms.Label()
        Me.LblBemSSHTunnelRemotePort = New System.Windows.Forms.Label()
        Me.LblBemSSHTunnelPort = New System.Windows.Forms.Label()
        Me.LblAPIUsername = New System.Windows.Forms.Label()
        Me.LblAPIZugangsschlüssel = New System.Windows.Forms.Label()
        Me.LBLAPISicherheitsschlüssel = New System.Windows.Forms.Label()
        Me.TxtProtokollSSH = New System.Windows.Forms.TextBox()
        Me.TxtProtokollMySQL = New System.Windows.Forms.TextBox()
        Me.TxtProtokollAPI = New System.Windows.Forms.TextBox()
        Me.LblSSHTunnelzustand = New System.Windows.Forms.Label()
        Me.LblMySQLzustand = New System.Windows.Forms.Label()
        Me.CmdSSHTunnelPasswordView = New System.Windows.Forms.Button()
        Me.CmdMySQLPasswordView = New System.Windows.Forms.Button()
        Me.CmdAPISicherheitsschlüsselView = New System.Windows.Forms.Button()
        Me.LblAPIZustand = New System.Windows.Forms.Label()
        Me.CmdAPIPasswordView = New System.Windows.Forms.Button()
        Me.LblAPIPassword = New System.Windows.Forms.Label()
        Me.Cmd1_SSHTunnelConnectiontest = New System.Windows.Forms.Button()
        Me.Cmd2_MySQLTest = New System.Windows.Forms.Button()
        Me.Cmd3_MySQLDatenbanktest = New System.Windows.Forms.Button()
        Me.Cmd5_APIPrüfen = New System.Windows.Forms.Button()
        Me.PanelShopadresse = New System.Windows.Forms.Panel()
        Me.LblAblauf = New System.Windows.Forms.Label()
        Me.CmdShopadresse = New System.Windows.Forms.Button()
        Me.TxtShopadresse = New System.Windows.Forms.TextBox()
        Me.LblShopadresse = New System.Windows.Forms.Label()
        Me.PanelSSH = New System.Windows.Forms.Panel()
        Me.TxtSSHTunnelPort = New System.Windows.Forms.TextBox()
        Me.TxtSSHTunnelRemotePort = New System.Windows.Forms.TextBox()
        Me.TxtSSHTunnelListenIP = New System.Windows.Forms.TextBox()
        Me.TxtSSHTunnelPassword = New System.Windows.Forms.TextBox()
        Me.TxtSSHTunnelUserName = New System.Windows.Forms.TextBox()
        Me.TxtSSHTunnelHost = New System.Windows.Forms.TextBox()
        Me.PanelMySQL = New System.Windows.Forms.Panel()
        Me.ComboMySQLDataBase = New System.Windows.Forms.ComboBox()
        Me.NudMySQLRetryConnectWaitTimeInSeconds = New System.Windows.Forms.NumericUpDown()
        Me.NUDMySQLRetryConnectAttempt = New System.Windows.Forms.NumericUpDown()
        Me.TxtMySQLPort = New System.Windows.Forms.TextBox()
        Me.TxtMySQLPassword = New System.Windows.Forms.TextBox()
        Me.TxtMySQLUserID = New System.Windows.Forms.TextBox()
        Me.TxtMySQLServerIP = New System.Windows.Forms.TextBox()
        Me.PanelAPI = New System.Windows.Forms.Panel()
        Me.CmdAdminBackend = New System.Windows.Forms.Button()
        Me.TxtAPISicherheitsschlüssel = New System.Windows.Forms.TextBox()
        Me.TxtAPIZugangsschlüssel = New System.Windows.Forms.TextBox()
        Me.TxtAPIPassword = New System.Windows.Forms.TextBox()
        Me.TxtAPIUsername = New System.Windows.Forms.TextBox()
        Me.PanelSC6 = New System.Windows.Forms.Panel()
        Me.TxtSC6DBTabelleTest = New System.Windows.Forms.TextBox()
        Me.Cmd4_SC6DBTabelleTest = New System.Windows.Forms.Button()
        Me.LblSC6DBTabelle = New System.Windows.Forms.Label()
        Me.LbLPunkt = New System.Windows.Forms.Label()
        Me.TxtHTAccessUsername = New System.Windows.Forms.TextBox()
        Me.LblHTAccessPassword = New System.Windows.Forms.Label()
        Me.LblHTAccessUsername = New System.Windows.Forms.Label()
        Me.ChkHTAccessUse = New System.Windows.Forms.CheckBox()
        Me.TxtHTAccessPassword = New System.Windows.Forms.TextBox()
        Me.CmdHTAccessPassword = New System.Windows.Forms.Button()
        Me.PanelOben.SuspendLayout()
        Me.PanelShopadresse.SuspendLayout()
        Me.PanelSSH.SuspendLayout()
        Me.PanelMySQL.SuspendLayout()
        CType(Me.NudMySQLRetryConnectWaitTimeInSeconds, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.NUDMySQLRetryConnectAttempt, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.PanelAPI.SuspendLayout()
        Me.PanelSC6.SuspendLayout()
        Me.SuspendLayout()
        '
        'ChkMYSQLAutoConnectOnOpenSettings
        '
        Me.ChkMYSQLAutoConnectOnOpenSettings.Description = Nothing
        Me.ChkMYSQLAutoConnectOnOpenSettings.Location = New System.Drawing.Point(16, 38)
        Me.ChkMYSQLAutoConnectOnOpenSettings.Name = "ChkMYSQLAutoConnectOnOpenSettings"
        Me.ChkMYSQLAutoConnectOnOpenSettings.Size = New System.Drawing.Size(303, 20)
        CheckBoxStyle9.CheckStyle = CheckSignStyle9
        CheckBoxStyle9.LabelStyle = CheckBoxLabelStyle15
        Me.ChkMYSQLAutoConnectOnOpenSettings.Style = CheckBoxStyle9
        Me.ChkMYSQLAutoConnectOnOpenSettings.TabIndex = 2
        Me.ChkMYSQLAutoConnectOnOpenSettings.Text = "automatisch beim Öffnen der Einstellungen verbinden"
        '
        'PanelOben
        '
        Me.PanelOben.BackColor = System.Drawing.Color.SteelBlue
        Me.PanelOben.Controls.Add(Me.LblHeadline)
        Me.PanelOben.Dock = System.Windows.Forms.DockStyle.Top
        Me.PanelOben.Location = New System.Drawing.Point(0, 0)
        Me.PanelOben.Name = "PanelOben"
        Me.PanelOben.Size = New System.Drawing.Size(919, 41)
        Me.PanelOben.TabIndex = 88
        '
        'LblHeadline
        '
        Me.LblHeadline.BackColor = System.Drawing.Color.SteelBlue
        Me.LblHeadline.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LblHeadline.ForeColor = System.Drawing.Color.White
        Me.LblHeadline.Location = New System.Drawing.Point(12, 9)
        Me.LblHeadline.Name = "LblHeadline"
        Me.LblHeadline.Size = New System.Drawing.Size(827, 23)
        Me.LblHeadline.TabIndex = 1
        Me.LblHeadline.Text = "Hier sind die Einstellungen für den Datenbankzugriff auf die MySQL Datenbank von " &
    "Shopware 6 zu hinterlegen."
        Me.LblHeadline.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'ChkSSHUse
        '
        Me.ChkSSHUse.Description = Nothing
        Me.ChkSSHUse.Location = New System.Drawing.Point(8, 6)
        Me.ChkSSHUse.Name = "ChkSSHUse"
        Me.ChkSSHUse.Size = New System.Drawing.Size(146, 17)
        CheckBoxStyle10.CheckStyle = CheckSignStyle10
        CheckBoxStyle10.LabelStyle = CheckBoxLabelStyle16
        Me.ChkSSHUse.Style = CheckBoxStyle10
        Me.ChkSSHUse.TabIndex = 0
        Me.ChkSSHUse.Text = "SSH Tunnel verwenden"
        '
        'LblMySQLServerIP
        '
        Me.LblMySQLServerIP.AutoSize = True
        Me.LblMySQLServerIP.Location = New System.Drawing.Point(55, 19)
        Me.LblMySQLServerIP.Name = "LblMySQLServerIP"
        Me.LblMySQLServerIP.Size = New System.Drawing.Size(113, 13)
        Me.LblMySQLServerIP.TabIndex = 128
        Me.LblMySQLServerIP.Text = "MySQL Serveradresse"
        '
        'LblMySQLDataBase
        '
        Me.LblMySQLDataBase.AutoSize = True
        Me.LblMySQLDataBase.Location = New System.Drawing.Point(44, 135)
        Me.LblMySQLDataBase.Name = "LblMySQLDataBase"
        Me.LblMySQLDataBase.Size = New System.Drawing.Size(124, 13)
        Me.LblMySQLDataBase.TabIndex = 129
        Me.LblMySQLDataBase.Text = "MySQL Datenbankname"
        '
        'LblMySQLUserID
        '
        Me.LblMySQLUserID.AutoSize = True
        Me.LblMySQLUserID.Location = New System.Drawing.Point(55, 45)
        Me.LblMySQLUserID.Name = "LblMySQLUserID"
        Me.LblMySQLUserID.Size = New System.Drawing.Size(113, 13)
        Me.LblMySQLUserID.TabIndex = 130
        Me.LblMySQLUserID.Text = "MySQL Benutzername"
        '
        'LblMySQLPassword
        '
        Me.LblMySQLPassword.AutoSize = True
        Me.LblMySQLPassword.Location = New System.Drawing.Point(78, 71)
        Me.LblMySQLPassword.Name = "LblMySQLPassword"
        Me.LblMySQLPassword.Size = New System.Drawing.Size(90, 13)
        Me.LblMySQLPassword.TabIndex = 131
        Me.LblMySQLPassword.Text = "MySQL Kennwort"
        '
        'LblMySQLPort
        '
        Me.LblMySQLPort.AutoSize = True
        Me.LblMySQLPort.Location = New System.Drawing.Point(104, 97)
        Me.LblMySQLPort.Name = "LblMySQLPort"
        Me.LblMySQLPort.Size = New System.Drawing.Size(64, 13)
        Me.LblMySQLPort.TabIndex = 132
        Me.LblMySQLPort.Text = "MySQL Port"
        '
        'LblBemMySQLServerIP
        '
        Me.LblBemMySQLServerIP.AutoSize = True
        Me.LblBemMySQLServerIP.Location = New System.Drawing.Point(354, 19)
        Me.LblBemMySQLServerIP.Name = "LblBemMySQLServerIP"
        Me.LblBemMySQLServerIP.Size = New System.Drawing.Size(207, 13)
        Me.LblBemMySQLServerIP.TabIndex = 1
        Me.LblBemMySQLServerIP.Text = "bei SSH Verbindungen meistens 127.0.0.1"
        '
        'LblMySQLRetryConnectAttempt
        '
        Me.LblMySQLRetryConnectAttempt.AutoSize = True
        Me.LblMySQLRetryConnectAttempt.Location = New System.Drawing.Point(408, 46)
        Me.LblMySQLRetryConnectAttempt.Name = "LblMySQLRetryConnectAttempt"
        Me.LblMySQLRetryConnectAttempt.Size = New System.Drawing.Size(145, 13)
        Me.LblMySQLRetryConnectAttempt.TabIndex = 7
        Me.LblMySQLRetryConnectAttempt.Text = "Anzahl Verbindungsversuche"
        '
        'LblMySQLRetryConnectWaitTimeInSeconds
        '
        Me.LblMySQLRetryConnectWaitTimeInSeconds.AutoSize = True
        Me.LblMySQLRetryConnectWaitTimeInSeconds.Location = New System.Drawing.Point(408, 71)
        Me.LblMySQLRetryConnectWaitTimeInSeconds.Name = "LblMySQLRetryConnectWaitTimeInSeconds"
        Me.LblMySQLRetryConnectWaitTimeInSeconds.Size = New System.Drawing.Size(156, 13)
        Me.LblMySQLRetryConnectWaitTimeInSeconds.TabIndex = 8
        Me.LblMySQLRetryConnectWaitTimeInSeconds.Text = "Zeit zw. Verbindungsversuchen"
        '
        'LblBemMySQLPort
        '
        Me.LblBemMySQLPort.AutoSize = True
        Me.LblBemMySQLPort.Location = New System.Drawing.Point(230, 97)
        Me.LblBemMySQLPort.Name = "LblBemMySQLPort"
        Me.LblBemMySQLPort.Size = New System.Drawing.Size(75, 13)
        Me.LblBemMySQLPort.TabIndex = 10
        Me.LblBemMySQLPort.Text = "meistens 3306"
        '
        'LblSSHTunnelHost
        '
        Me.LblSSHTunnelHost.AutoSize = True
        Me.LblSSHTunnelHost.Location = New System.Drawing.Point(68, 26)
        Me.LblSSHTunnelHost.Name = "LblSSHTunnelHost"
        Me.LblSSHTunnelHost.Size = New System.Drawing.Size(100, 13)
        Me.LblSSHTunnelHost.TabIndex = 137
        Me.LblSSHTunnelHost.Text = "SSH Serveradresse"
        '
        'LblSSHTunnelUserName
        '
        Me.LblSSHTunnelUserName.AutoSize = True
        Me.LblSSHTunnelUserName.Location = New System.Drawing.Point(68, 52)
        Me.LblSSHTunnelUserName.Name = "LblSSHTunnelUserName"
        Me.LblSSHTunnelUserName.Size = New System.Drawing.Size(100, 13)
        Me.LblSSHTunnelUserName.TabIndex = 138
        Me.LblSSHTunnelUserName.Text = "SSH Benutzername"
        '
        'LblSSHTunnelPassword
        '
        Me.LblSSHTunnelPassword.AutoSize = True
        Me.LblSSHTunnelPassword.Location = New System.Drawing.Point(91, 78)
        Me.LblSSHTunnelPassword.Name = "LblSSHTunnelPassword"
        Me.LblSSHTunnelPassword.Size = New System.Drawing.Size(77, 13)
        Me.LblSSHTunnelPassword.TabIndex = 139
        Me.LblSSHTunnelPassword.Text = "SSH Kennwort"
        '
        'LblSSHTunnelListenIP
        '
        Me.LblSSHTunnelListenIP.AutoSize = True
        Me.LblSSHTunnelListenIP.Location = New System.Drawing.Point(95, 104)
        Me.LblSSHTunnelListenIP.Name = "LblSSHTunnelListenIP"
        Me.LblSSHTunnelListenIP.Size = New System.Drawing.Size(73, 13)
        Me.LblSSHTunnelListenIP.TabIndex = 140
        Me.LblSSHTunnelListenIP.Text = "SSH Listen IP"
        '
        'LblBemSSHHostname
        '
        Me.LblBemSSHHostname.AutoSize = True
        Me.LblBemSSHHostname.Location = New System.Drawing.Point(362, 26)
        Me.LblBemSSHHostname.Name = "LblBemSSHHostname"
        Me.LblBemSSHHostname.Size = New System.Drawing.Size(216, 13)
        Me.LblBemSSHHostname.TabIndex = 1
        Me.LblBemSSHHostname.Text = "IP Adresse um den SSH Server zu erreichen"
        '
        'LblSSHTunnelRemotePort
        '
        Me.LblSSHTunnelRemotePort.AutoSize = True
        Me.LblSSHTunnelRemotePort.Location = New System.Drawing.Point(77, 130)
        Me.LblSSHTunnelRemotePort.Name = "LblSSHTunnelRemotePort"
        Me.LblSSHTunnelRemotePort.Size = New System.Drawing.Size(91, 13)
        Me.LblSSHTunnelRemotePort.TabIndex = 142
        Me.LblSSHTunnelRemotePort.Text = "SSH Remote Port"
        '
        'LblSSHTunnelPort
        '
        Me.LblSSHTunnelPort.AutoSize = True
        Me.LblSSHTunnelPort.Location = New System.Drawing.Point(117, 156)
        Me.LblSSHTunnelPort.Name = "LblSSHTunnelPort"
        Me.LblSSHTunnelPort.Size = New System.Drawing.Size(51, 13)
        Me.LblSSHTunnelPort.TabIndex = 143
        Me.LblSSHTunnelPort.Text = "SSH Port"
        '
        'LblBemSSHTunnelListenIP
        '
        Me.LblBemSSHTunnelListenIP.AutoSize = True
        Me.LblBemSSHTunnelListenIP.Location = New System.Drawing.Point(362, 104)
        Me.LblBemSSHTunnelListenIP.Name = "LblBemSSHTunnelListenIP"
        Me.LblBemSSHTunnelListenIP.Size = New System.Drawing.Size(96, 13)
        Me.LblBemSSHTunnelListenIP.TabIndex = 6
        Me.LblBemSSHTunnelListenIP.Text = "meistens 127.0.0.1"
        '
        'LblBemSSHTunnelRemotePort
        '
        Me.LblBemSSHTunnelRemotePort.AutoSize = True
        Me.LblBemSSHTunnelRemotePort.Location = New System.Drawing.Point(231, 130)
        Me.LblBemSSHTunnelRemotePort.Name = "LblBemSSHTunnelRemotePort"
        Me.LblBemSSHTunnelRemotePort.Size = New System.Drawing.Size(75, 13)
        Me.LblBemSSHTunnelRemotePort.TabIndex = 8
        Me.LblBemSSHTunnelRemotePort.Text = "meistens 3306"
        '
        'LblBemSSHTunnelPort
        '
        Me.LblBemSSHTunnelPort.AutoSize = True
        Me.LblBemSSHTunnelPort.Location = New System.Drawing.Point(231, 156)
        Me.LblBemSSHTunnelPort.Name = "LblBemSSHTunnelPort"
        Me.LblBemSSHTunnelPort.Size = New System.Drawing.Size(120, 13)
        Me.LblBemSSHTunnelPort.TabIndex = 10
        Me.LblBemSSHTunnelPort.Text = "meistens 22 oder 55555"
        '
        'LblAPIUsername
        '
        Me.LblAPIUsername.AutoSize = True
        Me.LblAPIUsername.Location = New System.Drawing.Point(73, 23)
        Me.LblAPIUsername.Name = "LblAPIUsername"
        Me.LblAPIUsername.Size = New System.Drawing.Size(95, 13)
        Me.LblAPIUsername.TabIndex = 152
        Me.LblAPIUsername.Text = "API Benutzername"
        '
        'LblAPIZugangsschlüssel
        '
        Me.LblAPIZugangsschlüssel.AutoSize = True
        Me.LblAPIZugangsschlüssel.Location = New System.Drawing.Point(56, 75)
        Me.LblAPIZugangsschlüssel.Name = "LblAPIZugangsschlüssel"
        Me.LblAPIZugangsschlüssel.Size = New System.Drawing.Size(112, 13)
        Me.LblAPIZugangsschlüssel.TabIndex = 154
        Me.LblAPIZugangsschlüssel.Text = "API Zugangsschlüssel"
        '
        'LBLAPISicherheitsschlüssel
        '
        Me.LBLAPISicherheitsschlüssel.AutoSize = True
        Me.LBLAPISicherheitsschlüssel.Location = New System.Drawing.Point(46, 101)
        Me.LBLAPISicherheitsschlüssel.Name = "LBLAPISicherheitsschlüssel"
        Me.LBLAPISicherheitsschlüssel.Size = New System.Drawing.Size(122, 13)
        Me.LBLAPISicherheitsschlüssel.TabIndex = 156
        Me.LBLAPISicherheitsschlüssel.Text = "API Sicherheitsschlüssel"
        '
        'TxtProtokollSSH
        '
        Me.TxtProtokollSSH.BackColor = System.Drawing.SystemColors.Control
        Me.TxtProtokollSSH.Location = New System.Drawing.Point(578, 26)
        Me.TxtProtokollSSH.Multiline = True
        Me.TxtProtokollSSH.Name = "TxtProtokollSSH"
        Me.TxtProtokollSSH.ReadOnly = True
        Me.TxtProtokollSSH.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.TxtProtokollSSH.Size = New System.Drawing.Size(331, 146)
        Me.TxtProtokollSSH.TabIndex = 7
        Me.TxtProtokollSSH.Tag = "indirekt"
        Me.TxtProtokollSSH.Text = "SSH Tunnel Protokoll"
        '
        'TxtProtokollMySQL
        '
        Me.TxtProtokollMySQL.BackColor = System.Drawing.SystemColors.Control
        Me.TxtProtokollMySQL.Location = New System.Drawing.Point(570, 32)
        Me.TxtProtokollMySQL.Multiline = True
        Me.TxtProtokollMySQL.Name = "TxtProtokollMySQL"
        Me.TxtProtokollMySQL.ReadOnly = True
        Me.TxtProtokollMySQL.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.TxtProtokollMySQL.Size = New System.Drawing.Size(339, 127)
        Me.TxtProtokollMySQL.TabIndex = 162
        Me.TxtProtokollMySQL.Tag = "indirekt"
        Me.TxtProtokollMySQL.Text = "MySQL Verbindungsprotokoll"
        '
        'TxtProtokollAPI
        '
        Me.TxtProtokollAPI.BackColor = System.Drawing.SystemColors.Control
        Me.TxtProtokollAPI.Location = New System.Drawing.Point(570, 35)
        Me.TxtProtokollAPI.Multiline = True
        Me.TxtProtokollAPI.Name = "TxtProtokollAPI"
        Me.TxtProtokollAPI.ReadOnly = True
        Me.TxtProtokollAPI.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.TxtProtokollAPI.Size = New System.Drawing.Size(339, 82)
        Me.TxtProtokollAPI.TabIndex = 163
        Me.TxtProtokollAPI.Tag = "indirekt"
        Me.TxtProtokollAPI.Text = "API Verbindungsprotokoll"
        '
        'LblSSHTunnelzustand
        '
        Me.LblSSHTunnelzustand.BackColor = System.Drawing.Color.LightPink
        Me.LblSSHTunnelzustand.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.LblSSHTunnelzustand.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LblSSHTunnelzustand.Location = New System.Drawing.Point(578, 6)
        Me.LblSSHTunnelzustand.Name = "LblSSHTunnelzustand"
        Me.LblSSHTunnelzustand.Size = New System.Drawing.Size(331, 17)
        Me.LblSSHTunnelzustand.TabIndex = 166
        Me.LblSSHTunnelzustand.Text = "SSH Tunnel ist nicht aufgebaut"
        Me.LblSSHTunnelzustand.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'LblMySQLzustand
        '
        Me.LblMySQLzustand.BackColor = System.Drawing.Color.LightPink
        Me.LblMySQLzustand.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.LblMySQLzustand.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LblMySQLzustand.Location = New System.Drawing.Point(570, 16)
        Me.LblMySQLzustand.Name = "LblMySQLzustand"
        Me.LblMySQLzustand.Size = New System.Drawing.Size(339, 13)
        Me.LblMySQLzustand.TabIndex = 167
        Me.LblMySQLzustand.Text = "MySQL Verbindung ist nicht aufgebaut"
        Me.LblMySQLzustand.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'CmdSSHTunnelPasswordView
        '
        Me.CmdSSHTunnelPasswordView.Location = New System.Drawing.Point(323, 75)
        Me.CmdSSHTunnelPasswordView.Name = "CmdSSHTunnelPasswordView"
        Me.CmdSSHTunnelPasswordView.Size = New System.Drawing.Size(28, 20)
        Me.CmdSSHTunnelPasswordView.TabIndex = 4
        Me.CmdSSHTunnelPasswordView.Text = "*"
        Me.CmdSSHTunnelPasswordView.UseVisualStyleBackColor = True
        '
        'CmdMySQLPasswordView
        '
        Me.CmdMySQLPasswordView.Location = New System.Drawing.Point(322, 66)
        Me.CmdMySQLPasswordView.Name = "CmdMySQLPasswordView"
        Me.CmdMySQLPasswordView.Size = New System.Drawing.Size(28, 20)
        Me.CmdMySQLPasswordView.TabIndex = 5
        Me.CmdMySQLPasswordView.Text = "*"
        Me.CmdMySQLPasswordView.UseVisualStyleBackColor = True
        '
        'CmdAPISicherheitsschlüsselView
        '
        Me.CmdAPISicherheitsschlüsselView.Location = New System.Drawing.Point(322, 97)
        Me.CmdAPISicherheitsschlüsselView.Name = "CmdAPISicherheitsschlüsselView"
        Me.CmdAPISicherheitsschlüsselView.Size = New System.Drawing.Size(28, 20)
        Me.CmdAPISicherheitsschlüsselView.TabIndex = 5
        Me.CmdAPISicherheitsschlüsselView.Text = "*"
        Me.CmdAPISicherheitsschlüsselView.UseVisualStyleBackColor = True
        '
        'LblAPIZustand
        '
        Me.LblAPIZustand.BackColor = System.Drawing.Color.LightPink
        Me.LblAPIZustand.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.LblAPIZustand.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LblAPIZustand.Location = New System.Drawing.Point(570, 19)
        Me.LblAPIZustand.Name = "LblAPIZustand"
        Me.LblAPIZustand.Size = New System.Drawing.Size(339, 13)
        Me.LblAPIZustand.TabIndex = 179
        Me.LblAPIZustand.Text = "API Zugangsdaten nicht geprüft."
        Me.LblAPIZustand.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'CmdAPIPasswordView
        '
        Me.CmdAPIPasswordView.Location = New System.Drawing.Point(322, 44)
        Me.CmdAPIPasswordView.Name = "CmdAPIPasswordView"
        Me.CmdAPIPasswordView.Size = New System.Drawing.Size(28, 20)
        Me.CmdAPIPasswordView.TabIndex = 2
        Me.CmdAPIPasswordView.Text = "*"
        Me.CmdAPIPasswordView.UseVisualStyleBackColor = True
        '
        'LblAPIPassword
        '
        Me.LblAPIPassword.AutoSize = True
        Me.LblAPIPassword.Location = New System.Drawing.Point(25, 48)
        Me.LblAPIPassword.Name = "LblAPIPassword"
        Me.LblAPIPassword.Size = New System.Drawing.Size(142, 13)
        Me.LblAPIPassword.TabIndex = 181
        Me.LblAPIPassword.Text = "Kennwort des API Benutzers"
        '
        'Cmd1_SSHTunnelConnectiontest
        '
        Me.Cmd1_SSHTunnelConnectiontest.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Cmd1_SSHTunnelConnectiontest.Enabled = False
        Me.Cmd1_SSHTunnelConnectiontest.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.Cmd1_SSHTunnelConnectiontest.Location = New System.Drawing.Point(399, 145)
        Me.Cmd1_SSHTunnelConnectiontest.Name = "Cmd1_SSHTunnelConnectiontest"
        Me.Cmd1_SSHTunnelConnectiontest.Size = New System.Drawing.Size(173, 30)
        Me.Cmd1_SSHTunnelConnectiontest.TabIndex = 6
        Me.Cmd1_SSHTunnelConnectiontest.Text = "1. SSH Verbindungstest"
        Me.Cmd1_SSHTunnelConnectiontest.UseVisualStyleBackColor = False
        '
        'Cmd2_MySQLTest
        '
        Me.Cmd2_MySQLTest.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Cmd2_MySQLTest.Enabled = False
        Me.Cmd2_MySQLTest.Location = New System.Drawing.Point(399, 97)
        Me.Cmd2_MySQLTest.Name = "Cmd2_MySQLTest"
        Me.Cmd2_MySQLTest.Size = New System.Drawing.Size(165, 30)
        Me.Cmd2_MySQLTest.TabIndex = 6
        Me.Cmd2_MySQLTest.Text = "2. MySQL Verbindungstest"
        Me.Cmd2_MySQLTest.UseVisualStyleBackColor = False
        '
        'Cmd3_MySQLDatenbanktest
        '
        Me.Cmd3_MySQLDatenbanktest.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Cmd3_MySQLDatenbanktest.Enabled = False
        Me.Cmd3_MySQLDatenbanktest.Location = New System.Drawing.Point(399, 131)
        Me.Cmd3_MySQLDatenbanktest.Name = "Cmd3_MySQLDatenbanktest"
        Me.Cmd3_MySQLDatenbanktest.Size = New System.Drawing.Size(165, 30)
        Me.Cmd3_MySQLDatenbanktest.TabIndex = 8
        Me.Cmd3_MySQLDatenbanktest.Text = "3. MySQL Datenbanktest"
        Me.Cmd3_MySQLDatenbanktest.UseVisualStyleBackColor = False
        '
        'Cmd5_APIPrüfen
        '
        Me.Cmd5_APIPrüfen.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Cmd5_APIPrüfen.Enabled = False
        Me.Cmd5_APIPrüfen.Location = New System.Drawing.Point(399, 96)
        Me.Cmd5_APIPrüfen.Name = "Cmd5_APIPrüfen"
        Me.Cmd5_APIPrüfen.Size = New System.Drawing.Size(135, 30)
        Me.Cmd5_APIPrüfen.TabIndex = 6
        Me.Cmd5_APIPrüfen.Text = "5. API Zugang prüfen"
        Me.Cmd5_APIPrüfen.UseVisualStyleBackColor = False
        '
        'PanelShopadresse
        '
        Me.PanelShopadresse.BackColor = System.Drawing.Color.LightSteelBlue
        Me.PanelShopadresse.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PanelShopadresse.Controls.Add(Me.LblAblauf)
        Me.PanelShopadresse.Controls.Add(Me.CmdShopadresse)
        Me.PanelShopadresse.Controls.Add(Me.TxtShopadresse)
        Me.PanelShopadresse.Controls.Add(Me.LblShopadresse)
        Me.PanelShopadresse.Controls.Add(Me.ChkMYSQLAutoConnectOnOpenSettings)
        Me.PanelShopadresse.Dock = System.Windows.Forms.DockStyle.Top
        Me.PanelShopadresse.Location = New System.Drawing.Point(0, 41)
        Me.PanelShopadresse.Name = "PanelShopadresse"
        Me.PanelShopadresse.Size = New System.Drawing.Size(919, 64)
        Me.PanelShopadresse.TabIndex = 187
        '
        'LblAblauf
        '
        Me.LblAblauf.Location = New System.Drawing.Point(361, 38)
        Me.LblAblauf.Name = "LblAblauf"
        Me.LblAblauf.Size = New System.Drawing.Size(489, 13)
        Me.LblAblauf.TabIndex = 3
        Me.LblAblauf.Text = "AblaufFehler"
        Me.LblAblauf.Visible = False
        '
        'CmdShopadresse
        '
        Me.CmdShopadresse.Image = My.Resources.Resources.world
        Me.CmdShopadresse.Location = New System.Drawing.Point(555, 8)
        Me.CmdShopadresse.Name = "CmdShopadresse"
        Me.CmdShopadresse.Size = New System.Drawing.Size(24, 24)
        Me.CmdShopadresse.TabIndex = 1
        Me.CmdShopadresse.UseVisualStyleBackColor = True
        '
        'TxtShopadresse
        '
        Me.TxtShopadresse.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TxtShopadresse.Location = New System.Drawing.Point(181, 6)
        Me.TxtShopadresse.Name = "TxtShopadresse"
        Me.TxtShopadresse.Size = New System.Drawing.Size(368, 26)
        Me.TxtShopadresse.TabIndex = 0
        '
        'LblShopadresse
        '
        Me.LblShopadresse.AutoSize = True
        Me.LblShopadresse.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LblShopadresse.Location = New System.Drawing.Point(72, 9)
        Me.LblShopadresse.Name = "LblShopadresse"
        Me.LblShopadresse.Size = New System.Drawing.Size(104, 20)
        Me.LblShopadresse.TabIndex = 0
        Me.LblShopadresse.Text = "Shopadresse"
        '
        'PanelSSH
        '
        Me.PanelSSH.Controls.Add(Me.TxtSSHTunnelPort)
        Me.PanelSSH.Controls.Add(Me.TxtSSHTunnelRemotePort)
        Me.PanelSSH.Controls.Add(Me.TxtSSHTunnelListenIP)
        Me.PanelSSH.Controls.Add(Me.TxtSSHTunnelPassword)
        Me.PanelSSH.Controls.Add(Me.TxtSSHTunnelUserName)
        Me.PanelSSH.Controls.Add(Me.TxtSSHTunnelHost)
        Me.PanelSSH.Controls.Add(Me.ChkSSHUse)
        Me.PanelSSH.Controls.Add(Me.Cmd1_SSHTunnelConnectiontest)
        Me.PanelSSH.Controls.Add(Me.LblSSHTunnelHost)
        Me.PanelSSH.Controls.Add(Me.LblSSHTunnelUserName)
        Me.PanelSSH.Controls.Add(Me.LblSSHTunnelPassword)
        Me.PanelSSH.Controls.Add(Me.LblSSHTunnelListenIP)
        Me.PanelSSH.Controls.Add(Me.LblBemSSHHostname)
        Me.PanelSSH.Controls.Add(Me.LblSSHTunnelRemotePort)
        Me.PanelSSH.Controls.Add(Me.LblSSHTunnelPort)
        Me.PanelSSH.Controls.Add(Me.LblBemSSHTunnelListenIP)
        Me.PanelSSH.Controls.Add(Me.LblBemSSHTunnelRemotePort)
        Me.PanelSSH.Controls.Add(Me.LblBemSSHTunnelPort)
        Me.PanelSSH.Controls.Add(Me.CmdSSHTunnelPasswordView)
        Me.PanelSSH.Controls.Add(Me.TxtProtokollSSH)
        Me.PanelSSH.Controls.Add(Me.LblSSHTunnelzustand)
        Me.PanelSSH.Dock = System.Windows.Forms.DockStyle.Top
        Me.PanelSSH.Location = New System.Drawing.Point(0, 105)
        Me.PanelSSH.Name = "PanelSSH"
        Me.PanelSSH.Size = New System.Drawing.Size(919, 182)
        Me.PanelSSH.TabIndex = 188
        '
        'TxtSSHTunnelPort
        '
        Me.TxtSSHTunnelPort.Location = New System.Drawing.Point(174, 153)
        Me.TxtSSHTunnelPort.Name = "TxtSSHTunnelPort"
        Me.TxtSSHTunnelPort.Size = New System.Drawing.Size(50, 20)
        Me.TxtSSHTunnelPort.TabIndex = 9
        '
        'TxtSSHTunnelRemotePort
        '
        Me.TxtSSHTunnelRemotePort.Location = New System.Drawing.Point(174, 127)
        Me.TxtSSHTunnelRemotePort.Name = "TxtSSHTunnelRemotePort"
        Me.TxtSSHTunnelRemotePort.Size = New System.Drawing.Size(49, 20)
        Me.TxtSSHTunnelRemotePort.TabIndex = 7
        '
        'TxtSSHTunnelListenIP
        '
        Me.TxtSSHTunnelListenIP.Location = New System.Drawing.Point(174, 101)
        Me.TxtSSHTunnelListenIP.Name = "TxtSSHTunnelListenIP"
        Me.TxtSSHTunnelListenIP.Size = New System.Drawing.Size(185, 20)
        Me.TxtSSHTunnelListenIP.TabIndex = 5
        '
        'TxtSSHTunnelPassword
        '
        Me.TxtSSHTunnelPassword.Location = New System.Drawing.Point(174, 74)
        Me.TxtSSHTunnelPassword.Name = "TxtSSHTunnelPassword"
        Me.TxtSSHTunnelPassword.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.TxtSSHTunnelPassword.Size = New System.Drawing.Size(146, 20)
        Me.TxtSSHTunnelPassword.TabIndex = 3
        '
        'TxtSSHTunnelUserName
        '
        Me.TxtSSHTunnelUserName.Location = New System.Drawing.Point(174, 49)
        Me.TxtSSHTunnelUserName.Name = "TxtSSHTunnelUserName"
        Me.TxtSSHTunnelUserName.Size = New System.Drawing.Size(185, 20)
        Me.TxtSSHTunnelUserName.TabIndex = 2
        '
        'TxtSSHTunnelHost
        '
        Me.TxtSSHTunnelHost.Location = New System.Drawing.Point(174, 22)
        Me.TxtSSHTunnelHost.Name = "TxtSSHTunnelHost"
        Me.TxtSSHTunnelHost.Size = New System.Drawing.Size(185, 20)
        Me.TxtSSHTunnelHost.TabIndex = 0
        '
        'PanelMySQL
        '
        Me.PanelMySQL.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PanelMySQL.Controls.Add(Me.ComboMySQLDataBase)
        Me.PanelMySQL.Controls.Add(Me.NudMySQLRetryConnectWaitTimeInSeconds)
        Me.PanelMySQL.Controls.Add(Me.NUDMySQLRetryConnectAttempt)
        Me.PanelMySQL.Controls.Add(Me.TxtMySQLPort)
        Me.PanelMySQL.Controls.Add(Me.TxtMySQLPassword)
        Me.PanelMySQL.Controls.Add(Me.TxtMySQLUserID)
        Me.PanelMySQL.Controls.Add(Me.TxtMySQLServerIP)
        Me.PanelMySQL.Controls.Add(Me.Cmd3_MySQLDatenbanktest)
        Me.PanelMySQL.Controls.Add(Me.Cmd2_MySQLTest)
        Me.PanelMySQL.Controls.Add(Me.LblMySQLServerIP)
        Me.PanelMySQL.Controls.Add(Me.LblMySQLDataBase)
        Me.PanelMySQL.Controls.Add(Me.LblMySQLUserID)
        Me.PanelMySQL.Controls.Add(Me.LblMySQLPassword)
        Me.PanelMySQL.Controls.Add(Me.LblMySQLPort)
        Me.PanelMySQL.Controls.Add(Me.LblBemMySQLServerIP)
        Me.PanelMySQL.Controls.Add(Me.CmdMySQLPasswordView)
        Me.PanelMySQL.Controls.Add(Me.LblMySQLRetryConnectAttempt)
        Me.PanelMySQL.Controls.Add(Me.LblMySQLzustand)
        Me.PanelMySQL.Controls.Add(Me.LblMySQLRetryConnectWaitTimeInSeconds)
        Me.PanelMySQL.Controls.Add(Me.LblBemMySQLPort)
        Me.PanelMySQL.Controls.Add(Me.TxtProtokollMySQL)
        Me.PanelMySQL.Dock = System.Windows.Forms.DockStyle.Top
        Me.PanelMySQL.Location = New System.Drawing.Point(0, 287)
        Me.PanelMySQL.Name = "PanelMySQL"
        Me.PanelMySQL.Size = New System.Drawing.Size(919, 172)
        Me.PanelMySQL.TabIndex = 189
        '
        'ComboMySQLDataBase
        '
        Me.ComboMySQLDataBase.FormattingEnabled = True
        Me.ComboMySQLDataBase.Location = New System.Drawing.Point(173, 132)
        Me.ComboMySQLDataBase.Name = "ComboMySQLDataBase"
        Me.ComboMySQLDataBase.Size = New System.Drawing.Size(178, 21)
        Me.ComboMySQLDataBase.TabIndex = 7
        '
        'NudMySQLRetryConnectWaitTimeInSeconds
        '
        Me.NudMySQLRetryConnectWaitTimeInSeconds.Location = New System.Drawing.Point(357, 67)
        Me.NudMySQLRetryConnectWaitTimeInSeconds.Maximum = New Decimal(New Integer() {10, 0, 0, 0})
        Me.NudMySQLRetryConnectWaitTimeInSeconds.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.NudMySQLRetryConnectWaitTimeInSeconds.Name = "NudMySQLRetryConnectWaitTimeInSeconds"
        Me.NudMySQLRetryConnectWaitTimeInSeconds.Size = New System.Drawing.Size(45, 20)
        Me.NudMySQLRetryConnectWaitTimeInSeconds.TabIndex = 6
        Me.NudMySQLRetryConnectWaitTimeInSeconds.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.NudMySQLRetryConnectWaitTimeInSeconds.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'NUDMySQLRetryConnectAttempt
        '
        Me.NUDMySQLRetryConnectAttempt.Location = New System.Drawing.Point(357, 42)
        Me.NUDMySQLRetryConnectAttempt.Maximum = New Decimal(New Integer() {10, 0, 0, 0})
        Me.NUDMySQLRetryConnectAttempt.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.NUDMySQLRetryConnectAttempt.Name = "NUDMySQLRetryConnectAttempt"
        Me.NUDMySQLRetryConnectAttempt.Size = New System.Drawing.Size(45, 20)
        Me.NUDMySQLRetryConnectAttempt.TabIndex = 3
        Me.NUDMySQLRetryConnectAttempt.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.NUDMySQLRetryConnectAttempt.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'TxtMySQLPort
        '
        Me.TxtMySQLPort.Location = New System.Drawing.Point(174, 94)
        Me.TxtMySQLPort.Name = "TxtMySQLPort"
        Me.TxtMySQLPort.Size = New System.Drawing.Size(48, 20)
        Me.TxtMySQLPort.TabIndex = 9
        '
        'TxtMySQLPassword
        '
        Me.TxtMySQLPassword.Location = New System.Drawing.Point(174, 67)
        Me.TxtMySQLPassword.Name = "TxtMySQLPassword"
        Me.TxtMySQLPassword.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.TxtMySQLPassword.Size = New System.Drawing.Size(145, 20)
        Me.TxtMySQLPassword.TabIndex = 4
        '
        'TxtMySQLUserID
        '
        Me.TxtMySQLUserID.Location = New System.Drawing.Point(174, 42)
        Me.TxtMySQLUserID.Name = "TxtMySQLUserID"
        Me.TxtMySQLUserID.Size = New System.Drawing.Size(177, 20)
        Me.TxtMySQLUserID.TabIndex = 2
        '
        'TxtMySQLServerIP
        '
        Me.TxtMySQLServerIP.Location = New System.Drawing.Point(174, 16)
        Me.TxtMySQLServerIP.Name = "TxtMySQLServerIP"
        Me.TxtMySQLServerIP.Size = New System.Drawing.Size(177, 20)
        Me.TxtMySQLServerIP.TabIndex = 0
        '
        'PanelAPI
        '
        Me.PanelAPI.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PanelAPI.Controls.Add(Me.CmdHTAccessPassword)
        Me.PanelAPI.Controls.Add(Me.TxtHTAccessPassword)
        Me.PanelAPI.Controls.Add(Me.LblHTAccessPassword)
        Me.PanelAPI.Controls.Add(Me.TxtHTAccessUsername)
        Me.PanelAPI.Controls.Add(Me.CmdAdminBackend)
        Me.PanelAPI.Controls.Add(Me.TxtAPISicherheitsschlüssel)
        Me.PanelAPI.Controls.Add(Me.LblHTAccessUsername)
        Me.PanelAPI.Controls.Add(Me.TxtAPIZugangsschlüssel)
        Me.PanelAPI.Controls.Add(Me.ChkHTAccessUse)
        Me.PanelAPI.Controls.Add(Me.TxtAPIPassword)
        Me.PanelAPI.Controls.Add(Me.TxtAPIUsername)
        Me.PanelAPI.Controls.Add(Me.Cmd5_APIPrüfen)
        Me.PanelAPI.Controls.Add(Me.LblAPIUsername)
        Me.PanelAPI.Controls.Add(Me.LblAPIZugangsschlüssel)
        Me.PanelAPI.Controls.Add(Me.CmdAPIPasswordView)
        Me.PanelAPI.Controls.Add(Me.LblAPIPassword)
        Me.PanelAPI.Controls.Add(Me.LBLAPISicherheitsschlüssel)
        Me.PanelAPI.Controls.Add(Me.LblAPIZustand)
        Me.PanelAPI.Controls.Add(Me.TxtProtokollAPI)
        Me.PanelAPI.Controls.Add(Me.CmdAPISicherheitsschlüsselView)
        Me.PanelAPI.Dock = System.Windows.Forms.DockStyle.Top
        Me.PanelAPI.Location = New System.Drawing.Point(0, 504)
        Me.PanelAPI.Name = "PanelAPI"
        Me.PanelAPI.Size = New System.Drawing.Size(919, 134)
        Me.PanelAPI.TabIndex = 190
        '
        'CmdAdminBackend
        '
        Me.CmdAdminBackend.Image = My.Resources.Resources.world
        Me.CmdAdminBackend.Location = New System.Drawing.Point(540, 99)
        Me.CmdAdminBackend.Name = "CmdAdminBackend"
        Me.CmdAdminBackend.Size = New System.Drawing.Size(24, 24)
        Me.CmdAdminBackend.TabIndex = 182
        Me.CmdAdminBackend.UseVisualStyleBackColor = True
        '
        'TxtAPISicherheitsschlüssel
        '
        Me.TxtAPISicherheitsschlüssel.Location = New System.Drawing.Point(174, 97)
        Me.TxtAPISicherheitsschlüssel.Name = "TxtAPISicherheitsschlüssel"
        Me.TxtAPISicherheitsschlüssel.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.TxtAPISicherheitsschlüssel.Size = New System.Drawing.Size(145, 20)
        Me.TxtAPISicherheitsschlüssel.TabIndex = 4
        '
        'TxtAPIZugangsschlüssel
        '
        Me.TxtAPIZugangsschlüssel.Location = New System.Drawing.Point(174, 71)
        Me.TxtAPIZugangsschlüssel.Name = "TxtAPIZugangsschlüssel"
        Me.TxtAPIZugangsschlüssel.Size = New System.Drawing.Size(184, 20)
        Me.TxtAPIZugangsschlüssel.TabIndex = 3
        '
        'TxtAPIPassword
        '
        Me.TxtAPIPassword.Location = New System.Drawing.Point(174, 45)
        Me.TxtAPIPassword.Name = "TxtAPIPassword"
        Me.TxtAPIPassword.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.TxtAPIPassword.Size = New System.Drawing.Size(145, 20)
        Me.TxtAPIPassword.TabIndex = 1
        '
        'TxtAPIUsername
        '
        Me.TxtAPIUsername.Location = New System.Drawing.Point(174, 20)
        Me.TxtAPIUsername.Name = "TxtAPIUsername"
        Me.TxtAPIUsername.Size = New System.Drawing.Size(80, 20)
        Me.TxtAPIUsername.TabIndex = 0
        '
        'PanelSC6
        '
        Me.PanelSC6.Controls.Add(Me.TxtSC6DBTabelleTest)
        Me.PanelSC6.Controls.Add(Me.Cmd4_SC6DBTabelleTest)
        Me.PanelSC6.Controls.Add(Me.LblSC6DBTabelle)
        Me.PanelSC6.Dock = System.Windows.Forms.DockStyle.Top
        Me.PanelSC6.Location = New System.Drawing.Point(0, 459)
        Me.PanelSC6.Name = "PanelSC6"
        Me.PanelSC6.Size = New System.Drawing.Size(919, 45)
        Me.PanelSC6.TabIndex = 191
        '
        'TxtSC6DBTabelleTest
        '
        Me.TxtSC6DBTabelleTest.Location = New System.Drawing.Point(571, 8)
        Me.TxtSC6DBTabelleTest.Name = "TxtSC6DBTabelleTest"
        Me.TxtSC6DBTabelleTest.ReadOnly = True
        Me.TxtSC6DBTabelleTest.Size = New System.Drawing.Size(334, 20)
        Me.TxtSC6DBTabelleTest.TabIndex = 187
        Me.TxtSC6DBTabelleTest.Tag = "indirekt"
        '
        'Cmd4_SC6DBTabelleTest
        '
        Me.Cmd4_SC6DBTabelleTest.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Cmd4_SC6DBTabelleTest.Enabled = False
        Me.Cmd4_SC6DBTabelleTest.Location = New System.Drawing.Point(400, 8)
        Me.Cmd4_SC6DBTabelleTest.Name = "Cmd4_SC6DBTabelleTest"
        Me.Cmd4_SC6DBTabelleTest.Size = New System.Drawing.Size(165, 30)
        Me.Cmd4_SC6DBTabelleTest.TabIndex = 0
        Me.Cmd4_SC6DBTabelleTest.Text = "4. SC6 Tabelle prüfen"
        Me.Cmd4_SC6DBTabelleTest.UseVisualStyleBackColor = False
        '
        'LblSC6DBTabelle
        '
        Me.LblSC6DBTabelle.AutoSize = True
        Me.LblSC6DBTabelle.Location = New System.Drawing.Point(12, 15)
        Me.LblSC6DBTabelle.Name = "LblSC6DBTabelle"
        Me.LblSC6DBTabelle.Size = New System.Drawing.Size(368, 13)
        Me.LblSC6DBTabelle.TabIndex = 0
        Me.LblSC6DBTabelle.Text = "Prüfen und gegebenenfalls Anlegen der ShopConnectFlex Datenbanktabelle"
        '
        'LbLPunkt
        '
        Me.LbLPunkt.AutoSize = True
        Me.LbLPunkt.Location = New System.Drawing.Point(900, 650)
        Me.LbLPunkt.Name = "LbLPunkt"
        Me.LbLPunkt.Size = New System.Drawing.Size(10, 13)
        Me.LbLPunkt.TabIndex = 4
        Me.LbLPunkt.Text = "."
        '
        'TxtHTAccessUsername
        '
        Me.TxtHTAccessUsername.Location = New System.Drawing.Point(500, 44)
        Me.TxtHTAccessUsername.Name = "TxtHTAccessUsername"
        Me.TxtHTAccessUsername.Size = New System.Drawing.Size(57, 20)
        Me.TxtHTAccessUsername.TabIndex = 194
        '
        'LblHTAccessPassword
        '
        Me.LblHTAccessPassword.AutoSize = True
        Me.LblHTAccessPassword.Location = New System.Drawing.Point(396, 71)
        Me.LblHTAccessPassword.Name = "LblHTAccessPassword"
        Me.LblHTAccessPassword.Size = New System.Drawing.Size(74, 13)
        Me.LblHTAccessPassword.TabIndex = 195
        Me.LblHTAccessPassword.Text = ".htaccess PW"
        '
        'LblHTAccessUsername
        '
        Me.LblHTAccessUsername.AutoSize = True
        Me.LblHTAccessUsername.Location = New System.Drawing.Point(396, 48)
        Me.LblHTAccessUsername.Name = "LblHTAccessUsername"
        Me.LblHTAccessUsername.Size = New System.Drawing.Size(98, 13)
        Me.LblHTAccessUsername.TabIndex = 193
        Me.LblHTAccessUsername.Text = ".htaccess Benutzer"
        '
        'ChkHTAccessUse
        '
        Me.ChkHTAccessUse.AutoSize = True
        Me.ChkHTAccessUse.Location = New System.Drawing.Point(399, 22)
        Me.ChkHTAccessUse.Name = "ChkHTAccessUse"
        Me.ChkHTAccessUse.Size = New System.Drawing.Size(121, 17)
        Me.ChkHTAccessUse.TabIndex = 192
        Me.ChkHTAccessUse.Text = "HTAccess Schutz ?"
        Me.ChkHTAccessUse.UseVisualStyleBackColor = True
        '
        'TxtHTAccessPassword
        '
        Me.TxtHTAccessPassword.Location = New System.Drawing.Point(471, 71)
        Me.TxtHTAccessPassword.Name = "TxtHTAccessPassword"
        Me.TxtHTAccessPassword.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.TxtHTAccessPassword.Size = New System.Drawing.Size(63, 20)
        Me.TxtHTAccessPassword.TabIndex = 196
        '
        'CmdHTAccessPassword
        '
        Me.CmdHTAccessPassword.Location = New System.Drawing.Point(536, 71)
        Me.CmdHTAccessPassword.Name = "CmdHTAccessPassword"
        Me.CmdHTAccessPassword.Size = New System.Drawing.Size(28, 20)
        Me.CmdHTAccessPassword.TabIndex = 197
        Me.CmdHTAccessPassword.Text = "*"
        Me.CmdHTAccessPassword.UseVisualStyleBackColor = True
        '
        'FrmEinstAllgMySQL
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoScroll = True
        Me.BackColor = System.Drawing.Color.LightSteelBlue
        Me.ClientSize = New System.Drawing.Size(919, 1000)
        Me.Controls.Add(Me.LbLPunkt)
        Me.Controls.Add(Me.PanelAPI)
        Me.Controls.Add(Me.PanelSC6)
        Me.Controls.Add(Me.PanelMySQL)
        Me.Controls.Add(Me.PanelSSH)
        Me.Controls.Add(Me.PanelShopadresse)
        Me.Controls.Add(Me.PanelOben)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "FrmEinstAllgMySQL"
        Me.Text = " "
        Me.PanelOben.ResumeLayout(False)
        Me.PanelShopadresse.ResumeLayout(False)
        Me.PanelShopadresse.PerformLayout()
        Me.PanelSSH.ResumeLayout(False)
        Me.PanelSSH.PerformLayout()
        Me.PanelMySQL.ResumeLayout(False)
        Me.PanelMySQL.PerformLayout()
        CType(Me.NudMySQLRetryConnectWaitTimeInSeconds, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.NUDMySQLRetryConnectAttempt, System.ComponentModel.ISupportInitialize).EndInit()
        Me.PanelAPI.ResumeLayout(False)
        Me.PanelAPI.PerformLayout()
        Me.PanelSC6.ResumeLayout(False)
        Me.PanelSC6.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents ChkMYSQLAutoConnectOnOpenSettings As PureComponents.EntrySet.Controls.CheckBox
    Friend WithEvents PanelOben As Panel
    Friend WithEvents LblHeadline As Label
    Friend WithEvents ChkSSHUse As PureComponents.EntrySet.Controls.CheckBox
    Friend WithEvents LblSSHTunnelPort As Label
    Friend WithEvents LblSSHTunnelRemotePort As Label
    Friend WithEvents LblBemSSHHostname As Label
    Friend WithEvents LblSSHTunnelListenIP As Label
    Friend WithEvents LblSSHTunnelPassword As Label
    Friend WithEvents LblSSHTunnelUserName As Label
    Friend WithEvents LblSSHTunnelHost As Label
    Friend WithEvents LblBemMySQLPort As Label
    Friend WithEvents LblMySQLRetryConnectWaitTimeInSeconds As Label
    Friend WithEvents LblMySQLRetryConnectAttempt As Label
    Friend WithEvents LblBemMySQLServerIP As Label
    Friend WithEvents LblMySQLPort As Label
    Friend WithEvents LblMySQLPassword As Label
    Friend WithEvents LblMySQLUserID As Label
    Friend WithEvents LblMySQLDataBase As Label
    Friend WithEvents LblMySQLServerIP As Label
    Friend WithEvents LblBemSSHTunnelPort As Label
    Friend WithEvents LblBemSSHTunnelRemotePort As Label
    Friend WithEvents LblBemSSHTunnelListenIP As Label
    Friend WithEvents LBLAPISicherheitsschlüssel As Label
    Friend WithEvents LblAPIZugangsschlüssel As Label
    Friend WithEvents LblAPIUsername As Label
    Friend WithEvents TxtProtokollAPI As TextBox
    Friend WithEvents TxtProtokollMySQL As TextBox
    Friend WithEvents TxtProtokollSSH As TextBox
    Friend WithEvents LblSSHTunnelzustand As Label
    Friend WithEvents LblMySQLzustand As Label
    Friend WithEvents CmdSSHTunnelPasswordView As Button
    Friend WithEvents CmdMySQLPasswordView As Button
    Friend WithEvents CmdAPISicherheitsschlüsselView As Button
    Friend WithEvents LblAPIZustand As Label
    Friend WithEvents CmdAPIPasswordView As Button
    Friend WithEvents LblAPIPassword As Label
    Friend WithEvents Cmd5_APIPrüfen As Button
    Friend WithEvents Cmd3_MySQLDatenbanktest As Button
    Friend WithEvents Cmd2_MySQLTest As Button
    Friend WithEvents Cmd1_SSHTunnelConnectiontest As Button
    Friend WithEvents PanelShopadresse As Panel
    Friend WithEvents CmdShopadresse As Button
    Friend WithEvents TxtShopadresse As TextBox
    Friend WithEvents LblShopadresse As Label
    Friend WithEvents PanelAPI As Panel
    Friend WithEvents PanelMySQL As Panel
    Friend WithEvents PanelSSH As Panel
    Friend WithEvents PanelSC6 As Panel
    Friend WithEvents TxtSC6DBTabelleTest As TextBox
    Friend WithEvents Cmd4_SC6DBTabelleTest As Button
    Friend WithEvents LblSC6DBTabelle As Label
    Friend WithEvents TxtAPISicherheitsschlüssel As TextBox
    Friend WithEvents TxtAPIZugangsschlüssel As TextBox
    Friend WithEvents TxtAPIPassword As TextBox
    Friend WithEvents TxtAPIUsername As TextBox
    Friend WithEvents TxtMySQLPort As TextBox
    Friend WithEvents TxtMySQLPassword As TextBox
    Friend WithEvents TxtMySQLUserID As TextBox
    Friend WithEvents TxtMySQLServerIP As TextBox
    Friend WithEvents TxtSSHTunnelPort As TextBox
    Friend WithEvents TxtSSHTunnelRemotePort As TextBox
    Friend WithEvents TxtSSHTunnelListenIP As TextBox
    Friend WithEvents TxtSSHTunnelPassword As TextBox
    Friend WithEvents TxtSSHTunnelUserName As TextBox
    Friend WithEvents TxtSSHTunnelHost As TextBox
    Friend WithEvents LblAblauf As Label
    Friend WithEvents NudMySQLRetryConnectWaitTimeInSeconds As NumericUpDown
    Friend WithEvents NUDMySQLRetryConnectAttempt As NumericUpDown
    Friend WithEvents CmdAdminBackend As Button
    Friend WithEvents ComboMySQLDataBase As ComboBox
    Friend WithEvents LbLPunkt As Label
    Friend WithEvents CmdHTAccessPassword As Button
    Friend WithEvents TxtHTAccessPassword As TextBox
    Friend WithEvents LblHTAccessPassword As Label
    Friend WithEvents TxtHTAccessUsername As TextBox
    Friend WithEvents LblHTAccessUsername As Label
    Friend WithEvents ChkHTAccessUse As CheckBox
End Class
