<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmEinstSyncVorgangAllgemein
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
    'Das Bearbeiten ist mit dem Windows Form-Designer möglich. Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FrmEinstSyncVorgangAllgemein))
        Me.PanelOben = New System.Windows.Forms.Panel()
        Me.LblHeadline = New System.Windows.Forms.Label()
        Me.ChkVorgangSperrenBisKomplett = New System.Windows.Forms.CheckBox()
        Me.LblVorgangEinlesenTagePrüfen = New System.Windows.Forms.Label()
        Me.NudVorgangEinlesenTagePrüfen = New System.Windows.Forms.NumericUpDown()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.ChkVorgangBuchen = New System.Windows.Forms.CheckBox()
        Me.GrpBoxWebshopIDVorgang = New System.Windows.Forms.GroupBox()
        Me.PBarFortschritt = New System.Windows.Forms.ProgressBar()
        Me.TxtBPVorgang_WSHOPIDIndex = New System.Windows.Forms.TextBox()
        Me.TxtBPVorgang_WSHOPIDFeld = New System.Windows.Forms.TextBox()
        Me.CmdBearbeitungFreischalten = New System.Windows.Forms.Button()
        Me.CmdWebshopInSelFeld = New System.Windows.Forms.Button()
        Me.LblWebshopInSelFeld = New System.Windows.Forms.Label()
        Me.LblBPVorgang_WSHOPIDIndex = New System.Windows.Forms.Label()
        Me.ComboBPVorgang_WSHOPIDIndex = New System.Windows.Forms.ComboBox()
        Me.LblBPVorgang_WSHOPIDFeld = New System.Windows.Forms.Label()
        Me.ComboBPVorgang_WSHOPIDFeld = New System.Windows.Forms.ComboBox()
        Me.ChkVorgangPreisNeuBerechnen = New System.Windows.Forms.CheckBox()
        Me.PanelOben.SuspendLayout()
        CType(Me.NudVorgangEinlesenTagePrüfen, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GrpBoxWebshopIDVorgang.SuspendLayout()
        Me.SuspendLayout()
        '
        'PanelOben
        '
        Me.PanelOben.BackColor = System.Drawing.Color.SteelBlue
        Me.PanelOben.Controls.Add(Me.LblHeadline)
        Me.PanelOben.Dock = System.Windows.Forms.DockStyle.Top
        Me.PanelOben.Location = New System.Drawing.Point(0, 0)
        Me.PanelOben.Name = "PanelOben"
        Me.PanelOben.Size = New System.Drawing.Size(800, 41)
        Me.PanelOben.TabIndex = 0
        '
        'LblHeadline
        '
        Me.LblHeadline.AutoSize = True
        Me.LblHeadline.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LblHeadline.ForeColor = System.Drawing.Color.White
        Me.LblHeadline.Location = New System.Drawing.Point(12, 9)
        Me.LblHeadline.Name = "LblHeadline"
        Me.LblHeadline.Size = New System.Drawing.Size(492, 24)
        Me.LblHeadline.TabIndex = 1
        Me.LblHeadline.Text = "Allgemeine Einstellungen für die Vorgangsynchronisation"
        '
        'ChkVorgangSperrenBisKomplett
        '
        Me.ChkVorgangSperrenBisKomplett.AutoSize = True
        Me.ChkVorgangSperrenBisKomplett.Location = New System.Drawing.Point(28, 47)
        Me.ChkVorgangSperrenBisKomplett.Name = "ChkVorgangSperrenBisKomplett"
        Me.ChkVorgangSperrenBisKomplett.Size = New System.Drawing.Size(632, 17)
        Me.ChkVorgangSperrenBisKomplett.TabIndex = 0
        Me.ChkVorgangSperrenBisKomplett.Text = "Ein Vorgang wird so lange gesperrt, bis alle seine Positionen und Sonderartikelnu" &
    "mmern dazu aus dem Shop eingelesen wurden. "
        Me.ChkVorgangSperrenBisKomplett.UseVisualStyleBackColor = True
        '
        'LblVorgangEinlesenTagePrüfen
        '
        Me.LblVorgangEinlesenTagePrüfen.Location = New System.Drawing.Point(25, 120)
        Me.LblVorgangEinlesenTagePrüfen.Name = "LblVorgangEinlesenTagePrüfen"
        Me.LblVorgangEinlesenTagePrüfen.Size = New System.Drawing.Size(635, 45)
        Me.LblVorgangEinlesenTagePrüfen.TabIndex = 3
        Me.LblVorgangEinlesenTagePrüfen.Text = resources.GetString("LblVorgangEinlesenTagePrüfen.Text")
        '
        'NudVorgangEinlesenTagePrüfen
        '
        Me.NudVorgangEinlesenTagePrüfen.Location = New System.Drawing.Point(28, 168)
        Me.NudVorgangEinlesenTagePrüfen.Maximum = New Decimal(New Integer() {999, 0, 0, 0})
        Me.NudVorgangEinlesenTagePrüfen.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.NudVorgangEinlesenTagePrüfen.Name = "NudVorgangEinlesenTagePrüfen"
        Me.NudVorgangEinlesenTagePrüfen.Size = New System.Drawing.Size(79, 20)
        Me.NudVorgangEinlesenTagePrüfen.TabIndex = 4
        Me.NudVorgangEinlesenTagePrüfen.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.NudVorgangEinlesenTagePrüfen.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(113, 170)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(315, 13)
        Me.Label1.TabIndex = 5
        Me.Label1.Text = "Tage lang wird versucht die Bestellposition doch noch einzulesen"
        '
        'ChkVorgangBuchen
        '
        Me.ChkVorgangBuchen.AutoSize = True
        Me.ChkVorgangBuchen.Location = New System.Drawing.Point(28, 70)
        Me.ChkVorgangBuchen.Name = "ChkVorgangBuchen"
        Me.ChkVorgangBuchen.Size = New System.Drawing.Size(432, 17)
        Me.ChkVorgangBuchen.TabIndex = 1
        Me.ChkVorgangBuchen.Text = "Vorgang buchen, wenn alle Positionen und Sonderartikelnummern eingelesen wurden."
        Me.ChkVorgangBuchen.UseVisualStyleBackColor = True
        '
        'GrpBoxWebshopIDVorgang
        '
        Me.GrpBoxWebshopIDVorgang.Controls.Add(Me.PBarFortschritt)
        Me.GrpBoxWebshopIDVorgang.Controls.Add(Me.TxtBPVorgang_WSHOPIDIndex)
        Me.GrpBoxWebshopIDVorgang.Controls.Add(Me.TxtBPVorgang_WSHOPIDFeld)
        Me.GrpBoxWebshopIDVorgang.Controls.Add(Me.CmdBearbeitungFreischalten)
        Me.GrpBoxWebshopIDVorgang.Controls.Add(Me.CmdWebshopInSelFeld)
        Me.GrpBoxWebshopIDVorgang.Controls.Add(Me.LblWebshopInSelFeld)
        Me.GrpBoxWebshopIDVorgang.Controls.Add(Me.LblBPVorgang_WSHOPIDIndex)
        Me.GrpBoxWebshopIDVorgang.Controls.Add(Me.ComboBPVorgang_WSHOPIDIndex)
        Me.GrpBoxWebshopIDVorgang.Controls.Add(Me.LblBPVorgang_WSHOPIDFeld)
        Me.GrpBoxWebshopIDVorgang.Controls.Add(Me.ComboBPVorgang_WSHOPIDFeld)
        Me.GrpBoxWebshopIDVorgang.Location = New System.Drawing.Point(28, 215)
        Me.GrpBoxWebshopIDVorgang.Name = "GrpBoxWebshopIDVorgang"
        Me.GrpBoxWebshopIDVorgang.Size = New System.Drawing.Size(686, 149)
        Me.GrpBoxWebshopIDVorgang.TabIndex = 6
        Me.GrpBoxWebshopIDVorgang.TabStop = False
        Me.GrpBoxWebshopIDVorgang.Text = "In welchem Feld wird die WebshopID gespeichert?"
        '
        'PBarFortschritt
        '
        Me.PBarFortschritt.Location = New System.Drawing.Point(491, 107)
        Me.PBarFortschritt.Name = "PBarFortschritt"
        Me.PBarFortschritt.Size = New System.Drawing.Size(189, 29)
        Me.PBarFortschritt.TabIndex = 4
        Me.PBarFortschritt.Visible = False
        '
        'TxtBPVorgang_WSHOPIDIndex
        '
        Me.TxtBPVorgang_WSHOPIDIndex.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.TxtBPVorgang_WSHOPIDIndex.Location = New System.Drawing.Point(25, 80)
        Me.TxtBPVorgang_WSHOPIDIndex.Name = "TxtBPVorgang_WSHOPIDIndex"
        Me.TxtBPVorgang_WSHOPIDIndex.Size = New System.Drawing.Size(51, 20)
        Me.TxtBPVorgang_WSHOPIDIndex.TabIndex = 5
        '
        'TxtBPVorgang_WSHOPIDFeld
        '
        Me.TxtBPVorgang_WSHOPIDFeld.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.TxtBPVorgang_WSHOPIDFeld.Location = New System.Drawing.Point(565, 27)
        Me.TxtBPVorgang_WSHOPIDFeld.Name = "TxtBPVorgang_WSHOPIDFeld"
        Me.TxtBPVorgang_WSHOPIDFeld.Size = New System.Drawing.Size(115, 20)
        Me.TxtBPVorgang_WSHOPIDFeld.TabIndex = 5
        '
        'CmdBearbeitungFreischalten
        '
        Me.CmdBearbeitungFreischalten.Location = New System.Drawing.Point(10, 19)
        Me.CmdBearbeitungFreischalten.Name = "CmdBearbeitungFreischalten"
        Me.CmdBearbeitungFreischalten.Size = New System.Drawing.Size(161, 34)
        Me.CmdBearbeitungFreischalten.TabIndex = 0
        Me.CmdBearbeitungFreischalten.Text = "Bearbeitung freischalten"
        Me.CmdBearbeitungFreischalten.UseVisualStyleBackColor = True
        '
        'CmdWebshopInSelFeld
        '
        Me.CmdWebshopInSelFeld.Enabled = False
        Me.CmdWebshopInSelFeld.Location = New System.Drawing.Point(353, 107)
        Me.CmdWebshopInSelFeld.Name = "CmdWebshopInSelFeld"
        Me.CmdWebshopInSelFeld.Size = New System.Drawing.Size(122, 29)
        Me.CmdWebshopInSelFeld.TabIndex = 3
        Me.CmdWebshopInSelFeld.Text = "einmalig übernehmen"
        Me.CmdWebshopInSelFeld.UseVisualStyleBackColor = True
        '
        'LblWebshopInSelFeld
        '
        Me.LblWebshopInSelFeld.AutoSize = True
        Me.LblWebshopInSelFeld.Enabled = False
        Me.LblWebshopInSelFeld.Location = New System.Drawing.Point(7, 115)
        Me.LblWebshopInSelFeld.Name = "LblWebshopInSelFeld"
        Me.LblWebshopInSelFeld.Size = New System.Drawing.Size(340, 13)
        Me.LblWebshopInSelFeld.TabIndex = 2
        Me.LblWebshopInSelFeld.Text = "Übertragungsassistent - vom bisherigen Feld WSHOP in das neue Feld"
        '
        'LblBPVorgang_WSHOPIDIndex
        '
        Me.LblBPVorgang_WSHOPIDIndex.AutoSize = True
        Me.LblBPVorgang_WSHOPIDIndex.Enabled = False
        Me.LblBPVorgang_WSHOPIDIndex.Location = New System.Drawing.Point(121, 83)
        Me.LblBPVorgang_WSHOPIDIndex.Name = "LblBPVorgang_WSHOPIDIndex"
        Me.LblBPVorgang_WSHOPIDIndex.Size = New System.Drawing.Size(226, 13)
        Me.LblBPVorgang_WSHOPIDIndex.TabIndex = 1
        Me.LblBPVorgang_WSHOPIDIndex.Text = "wie heisst der Index, der auf dieses Feld zeigt?"
        '
        'ComboBPVorgang_WSHOPIDIndex
        '
        Me.ComboBPVorgang_WSHOPIDIndex.Enabled = False
        Me.ComboBPVorgang_WSHOPIDIndex.FormattingEnabled = True
        Me.ComboBPVorgang_WSHOPIDIndex.Location = New System.Drawing.Point(353, 80)
        Me.ComboBPVorgang_WSHOPIDIndex.Name = "ComboBPVorgang_WSHOPIDIndex"
        Me.ComboBPVorgang_WSHOPIDIndex.Size = New System.Drawing.Size(327, 21)
        Me.ComboBPVorgang_WSHOPIDIndex.Sorted = True
        Me.ComboBPVorgang_WSHOPIDIndex.TabIndex = 2
        Me.ComboBPVorgang_WSHOPIDIndex.Tag = "INDIREKT"
        '
        'LblBPVorgang_WSHOPIDFeld
        '
        Me.LblBPVorgang_WSHOPIDFeld.AutoSize = True
        Me.LblBPVorgang_WSHOPIDFeld.Enabled = False
        Me.LblBPVorgang_WSHOPIDFeld.Location = New System.Drawing.Point(85, 56)
        Me.LblBPVorgang_WSHOPIDFeld.Name = "LblBPVorgang_WSHOPIDFeld"
        Me.LblBPVorgang_WSHOPIDFeld.Size = New System.Drawing.Size(260, 13)
        Me.LblBPVorgang_WSHOPIDFeld.TabIndex = 1
        Me.LblBPVorgang_WSHOPIDFeld.Text = "in welchem Feld steht beim Vorgang die WebshopID?"
        '
        'ComboBPVorgang_WSHOPIDFeld
        '
        Me.ComboBPVorgang_WSHOPIDFeld.Enabled = False
        Me.ComboBPVorgang_WSHOPIDFeld.FormattingEnabled = True
        Me.ComboBPVorgang_WSHOPIDFeld.Location = New System.Drawing.Point(353, 53)
        Me.ComboBPVorgang_WSHOPIDFeld.Name = "ComboBPVorgang_WSHOPIDFeld"
        Me.ComboBPVorgang_WSHOPIDFeld.Size = New System.Drawing.Size(327, 21)
        Me.ComboBPVorgang_WSHOPIDFeld.TabIndex = 1
        Me.ComboBPVorgang_WSHOPIDFeld.Tag = "INDIREKT"
        '
        'ChkVorgangPreisNeuBerechnen
        '
        Me.ChkVorgangPreisNeuBerechnen.AutoSize = True
        Me.ChkVorgangPreisNeuBerechnen.Location = New System.Drawing.Point(28, 93)
        Me.ChkVorgangPreisNeuBerechnen.Name = "ChkVorgangPreisNeuBerechnen"
        Me.ChkVorgangPreisNeuBerechnen.Size = New System.Drawing.Size(553, 17)
        Me.ChkVorgangPreisNeuBerechnen.TabIndex = 2
        Me.ChkVorgangPreisNeuBerechnen.Text = "Vorgang (Gesamtpreis etc.) neu berechnen, wenn alle Positionen und Sonderartikeln" &
    "ummern eingelesen wurden"
        Me.ChkVorgangPreisNeuBerechnen.UseVisualStyleBackColor = True
        '
        'FrmEinstSyncVorgangAllgemein
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.LightSteelBlue
        Me.ClientSize = New System.Drawing.Size(800, 530)
        Me.Controls.Add(Me.ChkVorgangPreisNeuBerechnen)
        Me.Controls.Add(Me.GrpBoxWebshopIDVorgang)
        Me.Controls.Add(Me.ChkVorgangBuchen)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.NudVorgangEinlesenTagePrüfen)
        Me.Controls.Add(Me.LblVorgangEinlesenTagePrüfen)
        Me.Controls.Add(Me.ChkVorgangSperrenBisKomplett)
        Me.Controls.Add(Me.PanelOben)
        Me.Name = "FrmEinstSyncVorgangAllgemein"
        Me.Text = "FrmEinstSyncAllgemein"
        Me.PanelOben.ResumeLayout(False)
        Me.PanelOben.PerformLayout()
        CType(Me.NudVorgangEinlesenTagePrüfen, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GrpBoxWebshopIDVorgang.ResumeLayout(False)
        Me.GrpBoxWebshopIDVorgang.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents PanelOben As Panel
    Friend WithEvents LblHeadline As Label
    Friend WithEvents ChkVorgangSperrenBisKomplett As CheckBox
    Friend WithEvents LblVorgangEinlesenTagePrüfen As Label
    Friend WithEvents NudVorgangEinlesenTagePrüfen As NumericUpDown
    Friend WithEvents Label1 As Label
    Friend WithEvents ChkVorgangBuchen As CheckBox
    Friend WithEvents GrpBoxWebshopIDVorgang As GroupBox
    Friend WithEvents PBarFortschritt As ProgressBar
    Friend WithEvents TxtBPVorgang_WSHOPIDIndex As TextBox
    Friend WithEvents TxtBPVorgang_WSHOPIDFeld As TextBox
    Friend WithEvents CmdBearbeitungFreischalten As Button
    Friend WithEvents CmdWebshopInSelFeld As Button
    Friend WithEvents LblWebshopInSelFeld As Label
    Friend WithEvents LblBPVorgang_WSHOPIDIndex As Label
    Friend WithEvents ComboBPVorgang_WSHOPIDIndex As ComboBox
    Friend WithEvents LblBPVorgang_WSHOPIDFeld As Label
    Friend WithEvents ComboBPVorgang_WSHOPIDFeld As ComboBox
    Friend WithEvents ChkVorgangPreisNeuBerechnen As CheckBox
End Class
