<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmLogin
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
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FrmLogin))
        Me.LblVersion = New System.Windows.Forms.Label()
        Me.CmdDiag = New System.Windows.Forms.Button()
        Me.PBarFortschritt = New System.Windows.Forms.ProgressBar()
        Me.TT = New System.Windows.Forms.ToolTip(Me.components)
        Me.ILScreentip = New System.Windows.Forms.ImageList(Me.components)
        Me.LblBPAnmeldename = New System.Windows.Forms.Label()
        Me.LblBPKennwort = New System.Windows.Forms.Label()
        Me.LblBPMandant = New System.Windows.Forms.Label()
        Me.LblBPFirmenname = New System.Windows.Forms.Label()
        Me.CmdBPFirmenname = New System.Windows.Forms.Button()
        Me.ComboBPMandant = New System.Windows.Forms.ComboBox()
        Me.TxtBPAnmeldename = New System.Windows.Forms.TextBox()
        Me.TxtBPKennwort = New System.Windows.Forms.TextBox()
        Me.TxtBPFirmenname = New System.Windows.Forms.TextBox()
        Me.CmdOK = New System.Windows.Forms.Button()
        Me.CmdAbbruch = New System.Windows.Forms.Button()
        Me.CmdHilfe = New System.Windows.Forms.Button()
        Me.CmdDatensicherung = New System.Windows.Forms.Button()
        Me.PBoxCS = New System.Windows.Forms.PictureBox()
        Me.LblLizenzordnerOeffnen = New System.Windows.Forms.Label()
        CType(Me.PBoxCS, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'LblVersion
        '
        Me.LblVersion.AutoSize = True
        Me.LblVersion.BackColor = System.Drawing.Color.Transparent
        Me.LblVersion.Location = New System.Drawing.Point(12, 126)
        Me.LblVersion.Name = "LblVersion"
        Me.LblVersion.Size = New System.Drawing.Size(106, 13)
        Me.LblVersion.TabIndex = 33
        Me.LblVersion.Text = "GetProgrammVersion"
        '
        'CmdDiag
        '
        Me.CmdDiag.Location = New System.Drawing.Point(332, 147)
        Me.CmdDiag.Name = "CmdDiag"
        Me.CmdDiag.Size = New System.Drawing.Size(31, 22)
        Me.CmdDiag.TabIndex = 7
        Me.CmdDiag.Text = "D"
        Me.CmdDiag.UseVisualStyleBackColor = True
        Me.CmdDiag.Visible = False
        '
        'PBarFortschritt
        '
        Me.PBarFortschritt.BackColor = System.Drawing.Color.GreenYellow
        Me.PBarFortschritt.Location = New System.Drawing.Point(215, 117)
        Me.PBarFortschritt.Name = "PBarFortschritt"
        Me.PBarFortschritt.Size = New System.Drawing.Size(263, 21)
        Me.PBarFortschritt.TabIndex = 8
        Me.PBarFortschritt.Visible = False
        '
        'ILScreentip
        '
        Me.ILScreentip.ColorDepth = System.Windows.Forms.ColorDepth.Depth8Bit
        Me.ILScreentip.ImageSize = New System.Drawing.Size(16, 16)
        Me.ILScreentip.TransparentColor = System.Drawing.Color.Transparent
        '
        'LblBPAnmeldename
        '
        Me.LblBPAnmeldename.AutoSize = True
        Me.LblBPAnmeldename.Location = New System.Drawing.Point(141, 15)
        Me.LblBPAnmeldename.Name = "LblBPAnmeldename"
        Me.LblBPAnmeldename.Size = New System.Drawing.Size(74, 13)
        Me.LblBPAnmeldename.TabIndex = 43
        Me.LblBPAnmeldename.Text = "Anmeldename"
        Me.LblBPAnmeldename.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'LblBPKennwort
        '
        Me.LblBPKennwort.AutoSize = True
        Me.LblBPKennwort.Location = New System.Drawing.Point(163, 42)
        Me.LblBPKennwort.Name = "LblBPKennwort"
        Me.LblBPKennwort.Size = New System.Drawing.Size(52, 13)
        Me.LblBPKennwort.TabIndex = 44
        Me.LblBPKennwort.Text = "Kennwort"
        Me.LblBPKennwort.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'LblBPMandant
        '
        Me.LblBPMandant.AutoSize = True
        Me.LblBPMandant.Location = New System.Drawing.Point(166, 68)
        Me.LblBPMandant.Name = "LblBPMandant"
        Me.LblBPMandant.Size = New System.Drawing.Size(49, 13)
        Me.LblBPMandant.TabIndex = 45
        Me.LblBPMandant.Text = "Mandant"
        Me.LblBPMandant.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'LblBPFirmenname
        '
        Me.LblBPFirmenname.AutoSize = True
        Me.LblBPFirmenname.Location = New System.Drawing.Point(151, 94)
        Me.LblBPFirmenname.Name = "LblBPFirmenname"
        Me.LblBPFirmenname.Size = New System.Drawing.Size(64, 13)
        Me.LblBPFirmenname.TabIndex = 46
        Me.LblBPFirmenname.Text = "Firmenname"
        Me.LblBPFirmenname.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'CmdBPFirmenname
        '
        Me.CmdBPFirmenname.Location = New System.Drawing.Point(449, 91)
        Me.CmdBPFirmenname.Name = "CmdBPFirmenname"
        Me.CmdBPFirmenname.Size = New System.Drawing.Size(30, 20)
        Me.CmdBPFirmenname.TabIndex = 5
        Me.CmdBPFirmenname.Text = "..."
        Me.CmdBPFirmenname.UseVisualStyleBackColor = True
        '
        'ComboBPMandant
        '
        Me.ComboBPMandant.FormattingEnabled = True
        Me.ComboBPMandant.Location = New System.Drawing.Point(216, 64)
        Me.ComboBPMandant.Name = "ComboBPMandant"
        Me.ComboBPMandant.Size = New System.Drawing.Size(262, 21)
        Me.ComboBPMandant.TabIndex = 3
        '
        'TxtBPAnmeldename
        '
        Me.TxtBPAnmeldename.Location = New System.Drawing.Point(216, 12)
        Me.TxtBPAnmeldename.Name = "TxtBPAnmeldename"
        Me.TxtBPAnmeldename.Size = New System.Drawing.Size(226, 20)
        Me.TxtBPAnmeldename.TabIndex = 0
        '
        'TxtBPKennwort
        '
        Me.TxtBPKennwort.Location = New System.Drawing.Point(216, 38)
        Me.TxtBPKennwort.Name = "TxtBPKennwort"
        Me.TxtBPKennwort.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.TxtBPKennwort.Size = New System.Drawing.Size(261, 20)
        Me.TxtBPKennwort.TabIndex = 2
        '
        'TxtBPFirmenname
        '
        Me.TxtBPFirmenname.Enabled = False
        Me.TxtBPFirmenname.Location = New System.Drawing.Point(216, 91)
        Me.TxtBPFirmenname.Name = "TxtBPFirmenname"
        Me.TxtBPFirmenname.Size = New System.Drawing.Size(226, 20)
        Me.TxtBPFirmenname.TabIndex = 4
        '
        'CmdOK
        '
        Me.CmdOK.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.CmdOK.Image = CType(resources.GetObject("CmdOK.Image"), System.Drawing.Image)
        Me.CmdOK.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.CmdOK.Location = New System.Drawing.Point(399, 143)
        Me.CmdOK.Name = "CmdOK"
        Me.CmdOK.Size = New System.Drawing.Size(78, 31)
        Me.CmdOK.TabIndex = 8
        Me.CmdOK.Text = "&OK"
        Me.CmdOK.UseVisualStyleBackColor = True
        '
        'CmdAbbruch
        '
        Me.CmdAbbruch.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.CmdAbbruch.Image = CType(resources.GetObject("CmdAbbruch.Image"), System.Drawing.Image)
        Me.CmdAbbruch.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.CmdAbbruch.Location = New System.Drawing.Point(216, 143)
        Me.CmdAbbruch.Name = "CmdAbbruch"
        Me.CmdAbbruch.Size = New System.Drawing.Size(78, 31)
        Me.CmdAbbruch.TabIndex = 6
        Me.CmdAbbruch.Text = "&Abbruch"
        Me.CmdAbbruch.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.CmdAbbruch.UseVisualStyleBackColor = True
        '
        'CmdHilfe
        '
        Me.CmdHilfe.Image = CType(resources.GetObject("CmdHilfe.Image"), System.Drawing.Image)
        Me.CmdHilfe.Location = New System.Drawing.Point(449, 12)
        Me.CmdHilfe.Name = "CmdHilfe"
        Me.CmdHilfe.Size = New System.Drawing.Size(29, 20)
        Me.CmdHilfe.TabIndex = 1
        Me.CmdHilfe.UseVisualStyleBackColor = True
        '
        'CmdDatensicherung
        '
        Me.CmdDatensicherung.Image = CType(resources.GetObject("CmdDatensicherung.Image"), System.Drawing.Image)
        Me.CmdDatensicherung.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.CmdDatensicherung.Location = New System.Drawing.Point(12, 152)
        Me.CmdDatensicherung.Name = "CmdDatensicherung"
        Me.CmdDatensicherung.Size = New System.Drawing.Size(120, 22)
        Me.CmdDatensicherung.TabIndex = 9
        Me.CmdDatensicherung.Text = "Datensicherung"
        Me.CmdDatensicherung.UseVisualStyleBackColor = True
        '
        'PBoxCS
        '
        Me.PBoxCS.Image = CType(resources.GetObject("PBoxCS.Image"), System.Drawing.Image)
        Me.PBoxCS.Location = New System.Drawing.Point(12, 12)
        Me.PBoxCS.Name = "PBoxCS"
        Me.PBoxCS.Size = New System.Drawing.Size(120, 100)
        Me.PBoxCS.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.PBoxCS.TabIndex = 36
        Me.PBoxCS.TabStop = False
        '
        'LblLizenzordnerOeffnen
        '
        Me.LblLizenzordnerOeffnen.BackColor = System.Drawing.Color.Transparent
        Me.LblLizenzordnerOeffnen.Image = CType(resources.GetObject("LblLizenzordnerOeffnen.Image"), System.Drawing.Image)
        Me.LblLizenzordnerOeffnen.Location = New System.Drawing.Point(138, 149)
        Me.LblLizenzordnerOeffnen.Name = "LblLizenzordnerOeffnen"
        Me.LblLizenzordnerOeffnen.Size = New System.Drawing.Size(25, 24)
        Me.LblLizenzordnerOeffnen.TabIndex = 10
        '
        'FrmLogin
        '
        Me.AcceptButton = Me.CmdOK
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.LightSteelBlue
        Me.CancelButton = Me.CmdAbbruch
        Me.ClientSize = New System.Drawing.Size(489, 182)
        Me.ControlBox = False
        Me.Controls.Add(Me.CmdHilfe)
        Me.Controls.Add(Me.TxtBPFirmenname)
        Me.Controls.Add(Me.TxtBPKennwort)
        Me.Controls.Add(Me.TxtBPAnmeldename)
        Me.Controls.Add(Me.ComboBPMandant)
        Me.Controls.Add(Me.CmdBPFirmenname)
        Me.Controls.Add(Me.CmdOK)
        Me.Controls.Add(Me.CmdDatensicherung)
        Me.Controls.Add(Me.CmdAbbruch)
        Me.Controls.Add(Me.LblBPFirmenname)
        Me.Controls.Add(Me.LblBPMandant)
        Me.Controls.Add(Me.LblBPKennwort)
        Me.Controls.Add(Me.LblBPAnmeldename)
        Me.Controls.Add(Me.PBarFortschritt)
        Me.Controls.Add(Me.CmdDiag)
        Me.Controls.Add(Me.PBoxCS)
        Me.Controls.Add(Me.LblVersion)
        Me.Controls.Add(Me.LblLizenzordnerOeffnen)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Fixed3D
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FrmLogin"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Login - <CSProgrammname>"
        CType(Me.PBoxCS, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents LblLizenzordnerOeffnen As Label
    Friend WithEvents LblVersion As Label
    Friend WithEvents PBoxCS As PictureBox
    Friend WithEvents CmdDiag As Button
    Friend WithEvents PBarFortschritt As ProgressBar
    Friend WithEvents TT As ToolTip
    Friend WithEvents ILScreentip As ImageList
    Friend WithEvents LblBPFirmenname As Label
    Friend WithEvents LblBPMandant As Label
    Friend WithEvents LblBPKennwort As Label
    Friend WithEvents LblBPAnmeldename As Label
    Friend WithEvents CmdDatensicherung As Button
    Friend WithEvents CmdAbbruch As Button
    Friend WithEvents CmdOK As Button
    Friend WithEvents CmdBPFirmenname As Button
    Friend WithEvents TxtBPFirmenname As TextBox
    Friend WithEvents TxtBPKennwort As TextBox
    Friend WithEvents TxtBPAnmeldename As TextBox
    Friend WithEvents ComboBPMandant As ComboBox
    Friend WithEvents CmdHilfe As Button
End Class
