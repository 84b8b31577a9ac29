<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmEinstReorgAllgemein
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
        Me.PanelOben = New System.Windows.Forms.Panel()
        Me.lblHeadline = New System.Windows.Forms.Label()
        Me.CmdEigenschaftenPrüfen = New System.Windows.Forms.Button()
        Me.LblEigenschaftenPrüfen = New System.Windows.Forms.Label()
        Me.CmdZuVieleBilder = New System.Windows.Forms.Button()
        Me.LblZuVieleBilder = New System.Windows.Forms.Label()
        Me.GrpZuVieleBilder = New System.Windows.Forms.GroupBox()
        Me.PanelOben.SuspendLayout()
        Me.GrpZuVieleBilder.SuspendLayout()
        Me.SuspendLayout()
        '
        'PanelOben
        '
        Me.PanelOben.BackColor = System.Drawing.Color.SteelBlue
        Me.PanelOben.Controls.Add(Me.lblHeadline)
        Me.PanelOben.Dock = System.Windows.Forms.DockStyle.Top
        Me.PanelOben.Location = New System.Drawing.Point(0, 0)
        Me.PanelOben.Name = "PanelOben"
        Me.PanelOben.Size = New System.Drawing.Size(992, 41)
        Me.PanelOben.TabIndex = 0
        '
        'lblHeadline
        '
        Me.lblHeadline.AutoSize = True
        Me.lblHeadline.BackColor = System.Drawing.Color.SteelBlue
        Me.lblHeadline.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!)
        Me.lblHeadline.ForeColor = System.Drawing.Color.White
        Me.lblHeadline.Location = New System.Drawing.Point(12, 9)
        Me.lblHeadline.Name = "lblHeadline"
        Me.lblHeadline.Size = New System.Drawing.Size(95, 24)
        Me.lblHeadline.TabIndex = 1
        Me.lblHeadline.Text = "Allgemein"
        '
        'CmdEigenschaftenPrüfen
        '
        Me.CmdEigenschaftenPrüfen.Location = New System.Drawing.Point(407, 52)
        Me.CmdEigenschaftenPrüfen.Name = "CmdEigenschaftenPrüfen"
        Me.CmdEigenschaftenPrüfen.Size = New System.Drawing.Size(77, 24)
        Me.CmdEigenschaftenPrüfen.TabIndex = 1
        Me.CmdEigenschaftenPrüfen.Text = "prüfen"
        Me.CmdEigenschaftenPrüfen.UseVisualStyleBackColor = True
        '
        'LblEigenschaftenPrüfen
        '
        Me.LblEigenschaftenPrüfen.AutoSize = True
        Me.LblEigenschaftenPrüfen.Location = New System.Drawing.Point(13, 58)
        Me.LblEigenschaftenPrüfen.Name = "LblEigenschaftenPrüfen"
        Me.LblEigenschaftenPrüfen.Size = New System.Drawing.Size(388, 13)
        Me.LblEigenschaftenPrüfen.TabIndex = 2
        Me.LblEigenschaftenPrüfen.Text = "Gibt es im Shop Eigenschaften, die evtl. gar keinem Datensatz zugewiesen sind?"
        '
        'CmdZuVieleBilder
        '
        Me.CmdZuVieleBilder.Location = New System.Drawing.Point(397, 13)
        Me.CmdZuVieleBilder.Name = "CmdZuVieleBilder"
        Me.CmdZuVieleBilder.Size = New System.Drawing.Size(75, 23)
        Me.CmdZuVieleBilder.TabIndex = 3
        Me.CmdZuVieleBilder.Text = "löschen"
        Me.CmdZuVieleBilder.UseVisualStyleBackColor = True
        '
        'LblZuVieleBilder
        '
        Me.LblZuVieleBilder.Location = New System.Drawing.Point(6, 18)
        Me.LblZuVieleBilder.Name = "LblZuVieleBilder"
        Me.LblZuVieleBilder.Size = New System.Drawing.Size(374, 55)
        Me.LblZuVieleBilder.TabIndex = 4
        Me.LblZuVieleBilder.Text = "Im Shopconnect sind 6 Bilder zugewiesen - im Shop gibt es aber Artikel mit mehr a" &
    "ls 6 Bildern. Das kann hier korrigiert werden"
        '
        'GrpZuVieleBilder
        '
        Me.GrpZuVieleBilder.Controls.Add(Me.CmdZuVieleBilder)
        Me.GrpZuVieleBilder.Controls.Add(Me.LblZuVieleBilder)
        Me.GrpZuVieleBilder.Location = New System.Drawing.Point(12, 98)
        Me.GrpZuVieleBilder.Name = "GrpZuVieleBilder"
        Me.GrpZuVieleBilder.Size = New System.Drawing.Size(483, 85)
        Me.GrpZuVieleBilder.TabIndex = 5
        Me.GrpZuVieleBilder.TabStop = False
        Me.GrpZuVieleBilder.Text = "zu viele Bilder?"
        '
        'FrmEinstReorgAllgemein
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.LightSteelBlue
        Me.ClientSize = New System.Drawing.Size(992, 475)
        Me.Controls.Add(Me.GrpZuVieleBilder)
        Me.Controls.Add(Me.LblEigenschaftenPrüfen)
        Me.Controls.Add(Me.CmdEigenschaftenPrüfen)
        Me.Controls.Add(Me.PanelOben)
        Me.Name = "FrmEinstReorgAllgemein"
        Me.Text = "Allgemein"
        Me.PanelOben.ResumeLayout(False)
        Me.PanelOben.PerformLayout()
        Me.GrpZuVieleBilder.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents PanelOben As Panel
    Friend WithEvents lblHeadline As Label
    Friend WithEvents CmdEigenschaftenPrüfen As Button
    Friend WithEvents LblEigenschaftenPrüfen As Label
    Friend WithEvents CmdZuVieleBilder As Button
    Friend WithEvents LblZuVieleBilder As Label
    Friend WithEvents GrpZuVieleBilder As GroupBox
End Class
