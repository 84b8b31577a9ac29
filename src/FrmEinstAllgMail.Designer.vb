<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmEinstAllgMail
    Inherits System.Windows.Forms.Form

    'Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
    <System.Diagnostics.DebuggerNonUserCode()> _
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
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FrmEinstAllgMail))
        Me.PanelOben = New System.Windows.Forms.Panel()
        Me.lblHeadline = New System.Windows.Forms.Label()
        Me.ControlHighlight = New PureComponents.EntrySet.Controls.ControlHighlight()
        Me.lblSMTPServer = New System.Windows.Forms.Label()
        Me.lblSMTPAuthUser = New System.Windows.Forms.Label()
        Me.lblSMTPAuthPassword = New System.Windows.Forms.Label()
        Me.lblSMTPPort = New System.Windows.Forms.Label()
        Me.lblSMTPAbsender = New System.Windows.Forms.Label()
        Me.lblSMTPEmpfaenger = New System.Windows.Forms.Label()
        Me.lblSMTPVerbindungMeldung = New System.Windows.Forms.Label()
        Me.CmdFTPPasswordView = New System.Windows.Forms.Button()
        Me.TxtSMTPServer = New System.Windows.Forms.TextBox()
        Me.TxtSMTPAuthUser = New System.Windows.Forms.TextBox()
        Me.TxtSMTPAuthPassword = New System.Windows.Forms.TextBox()
        Me.TxtSMTPPort = New System.Windows.Forms.TextBox()
        Me.TxtSMTPAbsender = New System.Windows.Forms.TextBox()
        Me.TxtSMTPEmpfaenger = New System.Windows.Forms.TextBox()
        Me.CmdMailTest = New System.Windows.Forms.Button()
        Me.chkSMTPEnableSSL = New System.Windows.Forms.CheckBox()
        Me.chkEmailNotice_Hard_Error = New System.Windows.Forms.CheckBox()
        Me.chkEmailNotice_10plus = New System.Windows.Forms.CheckBox()
        Me.PanelOben.SuspendLayout()
        CType(Me.ControlHighlight, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'PanelOben
        '
        Me.PanelOben.BackColor = System.Drawing.Color.SteelBlue
        Me.PanelOben.Controls.Add(Me.lblHeadline)
        Me.PanelOben.Dock = System.Windows.Forms.DockStyle.Top
        Me.PanelOben.Location = New System.Drawing.Point(0, 0)
        Me.PanelOben.Name = "PanelOben"
        Me.PanelOben.Size = New System.Drawing.Size(675, 41)
        Me.PanelOben.TabIndex = 87
        '
        'lblHeadline
        '
        Me.lblHeadline.AutoSize = True
        Me.lblHeadline.BackColor = System.Drawing.Color.SteelBlue
        Me.lblHeadline.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblHeadline.ForeColor = System.Drawing.Color.White
        Me.lblHeadline.Location = New System.Drawing.Point(6, 9)
        Me.lblHeadline.Name = "lblHeadline"
        Me.lblHeadline.Size = New System.Drawing.Size(657, 20)
        Me.lblHeadline.TabIndex = 1
        Me.lblHeadline.Text = "Hier sind die Einstellungen für den Versand von Mails aus dieser Anwendung zu hin" &
    "terlegen."
        '
        'ControlHighlight
        '
        Me.ControlHighlight.DescriptionControl = Nothing
        Me.ControlHighlight.FocusBackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.ControlHighlight.HostingForm = Me
        '
        'lblSMTPServer
        '
        Me.lblSMTPServer.AutoSize = True
        Me.lblSMTPServer.Location = New System.Drawing.Point(6, 53)
        Me.lblSMTPServer.Name = "lblSMTPServer"
        Me.lblSMTPServer.Size = New System.Drawing.Size(145, 13)
        Me.lblSMTPServer.TabIndex = 88
        Me.lblSMTPServer.Text = "SMTP Server (IP oder Name)"
        '
        'lblSMTPAuthUser
        '
        Me.lblSMTPAuthUser.AutoSize = True
        Me.lblSMTPAuthUser.Location = New System.Drawing.Point(48, 79)
        Me.lblSMTPAuthUser.Name = "lblSMTPAuthUser"
        Me.lblSMTPAuthUser.Size = New System.Drawing.Size(103, 13)
        Me.lblSMTPAuthUser.TabIndex = 89
        Me.lblSMTPAuthUser.Text = "Auth. Benutzername"
        '
        'lblSMTPAuthPassword
        '
        Me.lblSMTPAuthPassword.AutoSize = True
        Me.lblSMTPAuthPassword.Location = New System.Drawing.Point(71, 105)
        Me.lblSMTPAuthPassword.Name = "lblSMTPAuthPassword"
        Me.lblSMTPAuthPassword.Size = New System.Drawing.Size(80, 13)
        Me.lblSMTPAuthPassword.TabIndex = 90
        Me.lblSMTPAuthPassword.Text = "Auth. Kennwort"
        '
        'lblSMTPPort
        '
        Me.lblSMTPPort.AutoSize = True
        Me.lblSMTPPort.Location = New System.Drawing.Point(125, 131)
        Me.lblSMTPPort.Name = "lblSMTPPort"
        Me.lblSMTPPort.Size = New System.Drawing.Size(26, 13)
        Me.lblSMTPPort.TabIndex = 91
        Me.lblSMTPPort.Text = "Port"
        '
        'lblSMTPAbsender
        '
        Me.lblSMTPAbsender.AutoSize = True
        Me.lblSMTPAbsender.Location = New System.Drawing.Point(30, 183)
        Me.lblSMTPAbsender.Name = "lblSMTPAbsender"
        Me.lblSMTPAbsender.Size = New System.Drawing.Size(121, 13)
        Me.lblSMTPAbsender.TabIndex = 92
        Me.lblSMTPAbsender.Text = "Absender Email Adresse"
        '
        'lblSMTPEmpfaenger
        '
        Me.lblSMTPEmpfaenger.AutoSize = True
        Me.lblSMTPEmpfaenger.Location = New System.Drawing.Point(24, 209)
        Me.lblSMTPEmpfaenger.Name = "lblSMTPEmpfaenger"
        Me.lblSMTPEmpfaenger.Size = New System.Drawing.Size(127, 13)
        Me.lblSMTPEmpfaenger.TabIndex = 93
        Me.lblSMTPEmpfaenger.Text = "Empfänger Email Adresse"
        '
        'lblSMTPVerbindungMeldung
        '
        Me.lblSMTPVerbindungMeldung.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblSMTPVerbindungMeldung.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblSMTPVerbindungMeldung.Location = New System.Drawing.Point(9, 293)
        Me.lblSMTPVerbindungMeldung.Name = "lblSMTPVerbindungMeldung"
        Me.lblSMTPVerbindungMeldung.Size = New System.Drawing.Size(636, 70)
        Me.lblSMTPVerbindungMeldung.TabIndex = 94
        Me.lblSMTPVerbindungMeldung.Text = "SMTP Verbindung"
        Me.lblSMTPVerbindungMeldung.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'CmdFTPPasswordView
        '
        Me.CmdFTPPasswordView.Location = New System.Drawing.Point(384, 101)
        Me.CmdFTPPasswordView.Name = "CmdFTPPasswordView"
        Me.CmdFTPPasswordView.Size = New System.Drawing.Size(28, 21)
        Me.CmdFTPPasswordView.TabIndex = 3
        Me.CmdFTPPasswordView.Text = "*"
        Me.CmdFTPPasswordView.UseVisualStyleBackColor = True
        '
        'TxtSMTPServer
        '
        Me.TxtSMTPServer.Location = New System.Drawing.Point(157, 50)
        Me.TxtSMTPServer.Name = "TxtSMTPServer"
        Me.TxtSMTPServer.Size = New System.Drawing.Size(255, 20)
        Me.TxtSMTPServer.TabIndex = 0
        '
        'TxtSMTPAuthUser
        '
        Me.TxtSMTPAuthUser.Location = New System.Drawing.Point(157, 75)
        Me.TxtSMTPAuthUser.Name = "TxtSMTPAuthUser"
        Me.TxtSMTPAuthUser.Size = New System.Drawing.Size(255, 20)
        Me.TxtSMTPAuthUser.TabIndex = 1
        '
        'TxtSMTPAuthPassword
        '
        Me.TxtSMTPAuthPassword.Location = New System.Drawing.Point(157, 102)
        Me.TxtSMTPAuthPassword.Name = "TxtSMTPAuthPassword"
        Me.TxtSMTPAuthPassword.Size = New System.Drawing.Size(220, 20)
        Me.TxtSMTPAuthPassword.TabIndex = 2
        '
        'TxtSMTPPort
        '
        Me.TxtSMTPPort.Location = New System.Drawing.Point(157, 127)
        Me.TxtSMTPPort.Name = "TxtSMTPPort"
        Me.TxtSMTPPort.Size = New System.Drawing.Size(56, 20)
        Me.TxtSMTPPort.TabIndex = 4
        '
        'TxtSMTPAbsender
        '
        Me.TxtSMTPAbsender.Location = New System.Drawing.Point(157, 176)
        Me.TxtSMTPAbsender.Name = "TxtSMTPAbsender"
        Me.TxtSMTPAbsender.Size = New System.Drawing.Size(255, 20)
        Me.TxtSMTPAbsender.TabIndex = 6
        '
        'TxtSMTPEmpfaenger
        '
        Me.TxtSMTPEmpfaenger.Location = New System.Drawing.Point(157, 202)
        Me.TxtSMTPEmpfaenger.Name = "TxtSMTPEmpfaenger"
        Me.TxtSMTPEmpfaenger.Size = New System.Drawing.Size(255, 20)
        Me.TxtSMTPEmpfaenger.TabIndex = 7
        '
        'CmdMailTest
        '
        Me.CmdMailTest.Image = CType(resources.GetObject("CmdMailTest.Image"), System.Drawing.Image)
        Me.CmdMailTest.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.CmdMailTest.Location = New System.Drawing.Point(157, 251)
        Me.CmdMailTest.Name = "CmdMailTest"
        Me.CmdMailTest.Size = New System.Drawing.Size(141, 31)
        Me.CmdMailTest.TabIndex = 10
        Me.CmdMailTest.Text = "testen"
        Me.CmdMailTest.UseVisualStyleBackColor = True
        '
        'chkSMTPEnableSSL
        '
        Me.chkSMTPEnableSSL.AutoSize = True
        Me.chkSMTPEnableSSL.Location = New System.Drawing.Point(157, 153)
        Me.chkSMTPEnableSSL.Name = "chkSMTPEnableSSL"
        Me.chkSMTPEnableSSL.Size = New System.Drawing.Size(318, 17)
        Me.chkSMTPEnableSSL.TabIndex = 5
        Me.chkSMTPEnableSSL.Text = "SSL (STARTTLS) ? - Für Office 365 beispielsweise ntowendig"
        Me.chkSMTPEnableSSL.UseVisualStyleBackColor = True
        '
        'chkEmailNotice_Hard_Error
        '
        Me.chkEmailNotice_Hard_Error.AutoSize = True
        Me.chkEmailNotice_Hard_Error.Location = New System.Drawing.Point(157, 228)
        Me.chkEmailNotice_Hard_Error.Name = "chkEmailNotice_Hard_Error"
        Me.chkEmailNotice_Hard_Error.Size = New System.Drawing.Size(187, 17)
        Me.chkEmailNotice_Hard_Error.TabIndex = 8
        Me.chkEmailNotice_Hard_Error.Text = "Mail bei Ausnahmefehler schicken"
        Me.chkEmailNotice_Hard_Error.UseVisualStyleBackColor = True
        '
        'chkEmailNotice_10plus
        '
        Me.chkEmailNotice_10plus.AutoSize = True
        Me.chkEmailNotice_10plus.Location = New System.Drawing.Point(382, 227)
        Me.chkEmailNotice_10plus.Name = "chkEmailNotice_10plus"
        Me.chkEmailNotice_10plus.Size = New System.Drawing.Size(230, 17)
        Me.chkEmailNotice_10plus.TabIndex = 9
        Me.chkEmailNotice_10plus.Text = "Mehr als 10 Mails / Programmstart zulassen"
        Me.chkEmailNotice_10plus.UseVisualStyleBackColor = True
        '
        'FrmEinstAllgMail
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.LightSteelBlue
        Me.ClientSize = New System.Drawing.Size(675, 421)
        Me.Controls.Add(Me.chkEmailNotice_10plus)
        Me.Controls.Add(Me.chkEmailNotice_Hard_Error)
        Me.Controls.Add(Me.chkSMTPEnableSSL)
        Me.Controls.Add(Me.CmdMailTest)
        Me.Controls.Add(Me.TxtSMTPEmpfaenger)
        Me.Controls.Add(Me.TxtSMTPAbsender)
        Me.Controls.Add(Me.TxtSMTPPort)
        Me.Controls.Add(Me.TxtSMTPAuthPassword)
        Me.Controls.Add(Me.TxtSMTPAuthUser)
        Me.Controls.Add(Me.TxtSMTPServer)
        Me.Controls.Add(Me.CmdFTPPasswordView)
        Me.Controls.Add(Me.lblSMTPVerbindungMeldung)
        Me.Controls.Add(Me.lblSMTPEmpfaenger)
        Me.Controls.Add(Me.lblSMTPAbsender)
        Me.Controls.Add(Me.lblSMTPPort)
        Me.Controls.Add(Me.lblSMTPAuthPassword)
        Me.Controls.Add(Me.lblSMTPAuthUser)
        Me.Controls.Add(Me.lblSMTPServer)
        Me.Controls.Add(Me.PanelOben)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "FrmEinstAllgMail"
        Me.Text = "FrmEinstAllgMail"
        Me.PanelOben.ResumeLayout(False)
        Me.PanelOben.PerformLayout()
        CType(Me.ControlHighlight, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents ControlHighlight As PureComponents.EntrySet.Controls.ControlHighlight
    Friend WithEvents PanelOben As Panel
    Friend WithEvents lblHeadline As Label
    Friend WithEvents lblSMTPVerbindungMeldung As Label
    Friend WithEvents lblSMTPEmpfaenger As Label
    Friend WithEvents lblSMTPAbsender As Label
    Friend WithEvents lblSMTPPort As Label
    Friend WithEvents lblSMTPAuthPassword As Label
    Friend WithEvents lblSMTPAuthUser As Label
    Friend WithEvents lblSMTPServer As Label
    Friend WithEvents CmdFTPPasswordView As Button
    Friend WithEvents CmdMailTest As Button
    Friend WithEvents TxtSMTPEmpfaenger As TextBox
    Friend WithEvents TxtSMTPAbsender As TextBox
    Friend WithEvents TxtSMTPPort As TextBox
    Friend WithEvents TxtSMTPAuthPassword As TextBox
    Friend WithEvents TxtSMTPAuthUser As TextBox
    Friend WithEvents TxtSMTPServer As TextBox
    Friend WithEvents chkEmailNotice_10plus As CheckBox
    Friend WithEvents chkEmailNotice_Hard_Error As CheckBox
    Friend WithEvents chkSMTPEnableSSL As CheckBox
End Class
