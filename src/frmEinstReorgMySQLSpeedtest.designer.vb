<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmEinstReorgMySQLSpeedtest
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FrmEinstReorgMySQLSpeedtest))
        Me.PanelOben = New System.Windows.Forms.Panel()
        Me.lblHeadline = New System.Windows.Forms.Label()
        Me.txtAblauf = New System.Windows.Forms.TextBox()
        Me.PBarFortschritt = New System.Windows.Forms.ProgressBar()
        Me.BGWSpeedtest = New System.ComponentModel.BackgroundWorker()
        Me.LblHinweis = New System.Windows.Forms.Label()
        Me.LblAnzahlDatensätze = New System.Windows.Forms.Label()
        Me.ComboAnzahlDatensätze = New System.Windows.Forms.ComboBox()
        Me.LblReferenzgeschwindigkeit = New System.Windows.Forms.Label()
        Me.CmdTestStart = New System.Windows.Forms.Button()
        Me.CmdAbbruch = New System.Windows.Forms.Button()
        Me.PanelOben.SuspendLayout()
        Me.SuspendLayout()
        '
        'PanelOben
        '
        Me.PanelOben.BackColor = System.Drawing.Color.SteelBlue
        Me.PanelOben.Controls.Add(Me.lblHeadline)
        Me.PanelOben.Dock = System.Windows.Forms.DockStyle.Top
        Me.PanelOben.Location = New System.Drawing.Point(0, 0)
        Me.PanelOben.Name = "PanelOben"
        Me.PanelOben.Size = New System.Drawing.Size(605, 41)
        Me.PanelOben.TabIndex = 2
        '
        'lblHeadline
        '
        Me.lblHeadline.AutoSize = True
        Me.lblHeadline.BackColor = System.Drawing.Color.SteelBlue
        Me.lblHeadline.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!)
        Me.lblHeadline.ForeColor = System.Drawing.Color.White
        Me.lblHeadline.Location = New System.Drawing.Point(12, 9)
        Me.lblHeadline.Name = "lblHeadline"
        Me.lblHeadline.Size = New System.Drawing.Size(161, 24)
        Me.lblHeadline.TabIndex = 1
        Me.lblHeadline.Text = "MySQL Speedtest"
        '
        'txtAblauf
        '
        Me.txtAblauf.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.txtAblauf.Location = New System.Drawing.Point(16, 226)
        Me.txtAblauf.Multiline = True
        Me.txtAblauf.Name = "txtAblauf"
        Me.txtAblauf.ReadOnly = True
        Me.txtAblauf.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txtAblauf.Size = New System.Drawing.Size(315, 147)
        Me.txtAblauf.TabIndex = 7
        '
        'PBarFortschritt
        '
        Me.PBarFortschritt.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PBarFortschritt.Location = New System.Drawing.Point(533, 200)
        Me.PBarFortschritt.Name = "PBarFortschritt"
        Me.PBarFortschritt.Size = New System.Drawing.Size(33, 20)
        Me.PBarFortschritt.TabIndex = 11
        '
        'BGWSpeedtest
        '
        Me.BGWSpeedtest.WorkerReportsProgress = True
        Me.BGWSpeedtest.WorkerSupportsCancellation = True
        '
        'LblHinweis
        '
        Me.LblHinweis.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LblHinweis.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.LblHinweis.Location = New System.Drawing.Point(12, 47)
        Me.LblHinweis.Name = "LblHinweis"
        Me.LblHinweis.Size = New System.Drawing.Size(554, 140)
        Me.LblHinweis.TabIndex = 12
        Me.LblHinweis.Text = "Hinweis"
        '
        'LblAnzahlDatensätze
        '
        Me.LblAnzahlDatensätze.AutoSize = True
        Me.LblAnzahlDatensätze.Location = New System.Drawing.Point(13, 204)
        Me.LblAnzahlDatensätze.Name = "LblAnzahlDatensätze"
        Me.LblAnzahlDatensätze.Size = New System.Drawing.Size(115, 13)
        Me.LblAnzahlDatensätze.TabIndex = 13
        Me.LblAnzahlDatensätze.Text = "Anzahl Testdatensätze"
        '
        'ComboAnzahlDatensätze
        '
        Me.ComboAnzahlDatensätze.FormattingEnabled = True
        Me.ComboAnzahlDatensätze.Items.AddRange(New Object() {"250", "500"})
        Me.ComboAnzahlDatensätze.Location = New System.Drawing.Point(134, 199)
        Me.ComboAnzahlDatensätze.Name = "ComboAnzahlDatensätze"
        Me.ComboAnzahlDatensätze.Size = New System.Drawing.Size(68, 21)
        Me.ComboAnzahlDatensätze.TabIndex = 14
        '
        'LblReferenzgeschwindigkeit
        '
        Me.LblReferenzgeschwindigkeit.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LblReferenzgeschwindigkeit.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.LblReferenzgeschwindigkeit.Location = New System.Drawing.Point(337, 226)
        Me.LblReferenzgeschwindigkeit.Name = "LblReferenzgeschwindigkeit"
        Me.LblReferenzgeschwindigkeit.Size = New System.Drawing.Size(229, 147)
        Me.LblReferenzgeschwindigkeit.TabIndex = 15
        Me.LblReferenzgeschwindigkeit.Text = "Referenzgeschwindigkeit"
        '
        'CmdTestStart
        '
        Me.CmdTestStart.Location = New System.Drawing.Point(340, 199)
        Me.CmdTestStart.Name = "CmdTestStart"
        Me.CmdTestStart.Size = New System.Drawing.Size(88, 24)
        Me.CmdTestStart.TabIndex = 16
        Me.CmdTestStart.Text = "&Test starten"
        Me.CmdTestStart.UseVisualStyleBackColor = True
        '
        'CmdAbbruch
        '
        Me.CmdAbbruch.Location = New System.Drawing.Point(434, 198)
        Me.CmdAbbruch.Name = "CmdAbbruch"
        Me.CmdAbbruch.Size = New System.Drawing.Size(83, 24)
        Me.CmdAbbruch.TabIndex = 17
        Me.CmdAbbruch.Text = "&Abbruch"
        Me.CmdAbbruch.UseVisualStyleBackColor = True
        '
        'frmEinstReorgMySQLSpeedtest
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.LightSteelBlue
        Me.ClientSize = New System.Drawing.Size(605, 427)
        Me.Controls.Add(Me.CmdAbbruch)
        Me.Controls.Add(Me.CmdTestStart)
        Me.Controls.Add(Me.LblReferenzgeschwindigkeit)
        Me.Controls.Add(Me.ComboAnzahlDatensätze)
        Me.Controls.Add(Me.LblAnzahlDatensätze)
        Me.Controls.Add(Me.LblHinweis)
        Me.Controls.Add(Me.PBarFortschritt)
        Me.Controls.Add(Me.txtAblauf)
        Me.Controls.Add(Me.PanelOben)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "frmEinstReorgMySQLSpeedtest"
        Me.Text = "frmEinstReorgMySQLSpeedtest"
        Me.PanelOben.ResumeLayout(False)
        Me.PanelOben.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents PanelOben As Panel
    Friend WithEvents lblHeadline As Label
    Friend WithEvents txtAblauf As TextBox
    Friend WithEvents BGWSpeedtest As System.ComponentModel.BackgroundWorker
    Friend WithEvents PBarFortschritt As ProgressBar
    Friend WithEvents LblHinweis As Label
    Friend WithEvents LblAnzahlDatensätze As Label
    Friend WithEvents ComboAnzahlDatensätze As ComboBox
    Friend WithEvents LblReferenzgeschwindigkeit As Label
    Friend WithEvents CmdTestStart As Button
    Friend WithEvents CmdAbbruch As Button
End Class
