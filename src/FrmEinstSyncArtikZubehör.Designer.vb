<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmEinstSyncArtikZubehör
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

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.PanelOben = New System.Windows.Forms.Panel()
        Me.LblUeberschrift = New System.Windows.Forms.Label()
        Me.ChkNeverUseZubehör = New System.Windows.Forms.CheckBox()
        Me.LblUebernehmen = New System.Windows.Forms.Label()
        Me.TxtArtikelZubehörUebernehmen = New System.Windows.Forms.TextBox()
        Me.LblPosition = New System.Windows.Forms.Label()
        Me.TxtArtikelZubehörPosition = New System.Windows.Forms.TextBox()
        Me.PanelOben.SuspendLayout()
        Me.SuspendLayout()
        '
        'PanelOben
        '
        Me.PanelOben.BackColor = System.Drawing.Color.SteelBlue
        Me.PanelOben.Controls.Add(Me.LblUeberschrift)
        Me.PanelOben.Dock = System.Windows.Forms.DockStyle.Top
        Me.PanelOben.Name = "PanelOben"
        Me.PanelOben.Size = New System.Drawing.Size(800, 42)
        '
        'LblUeberschrift
        '
        Me.LblUeberschrift.AutoSize = True
        Me.LblUeberschrift.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!)
        Me.LblUeberschrift.ForeColor = System.Drawing.Color.White
        Me.LblUeberschrift.Location = New System.Drawing.Point(52, 9)
        Me.LblUeberschrift.Name = "LblUeberschrift"
        Me.LblUeberschrift.Text = "Artikel Zubehör"
        '
        'ChkNeverUseZubehör
        '
        Me.ChkNeverUseZubehör.AutoSize = True
        Me.ChkNeverUseZubehör.Location = New System.Drawing.Point(12, 55)
        Me.ChkNeverUseZubehör.Name = "ChkNeverUseZubehör"
        Me.ChkNeverUseZubehör.TabIndex = 0
        Me.ChkNeverUseZubehör.Text = "Zubehör niemals abgleichen"
        '
        'LblUebernehmen
        '
        Me.LblUebernehmen.AutoSize = True
        Me.LblUebernehmen.Location = New System.Drawing.Point(12, 90)
        Me.LblUebernehmen.Name = "LblUebernehmen"
        Me.LblUebernehmen.Text = "Zubehör übernehmen, wenn (Formel, leer = immer):"
        '
        'TxtArtikelZubehörUebernehmen
        '
        Me.TxtArtikelZubehörUebernehmen.Location = New System.Drawing.Point(12, 108)
        Me.TxtArtikelZubehörUebernehmen.Name = "TxtArtikelZubehörUebernehmen"
        Me.TxtArtikelZubehörUebernehmen.Size = New System.Drawing.Size(700, 20)
        Me.TxtArtikelZubehörUebernehmen.TabIndex = 1
        '
        'LblPosition
        '
        Me.LblPosition.AutoSize = True
        Me.LblPosition.Location = New System.Drawing.Point(12, 140)
        Me.LblPosition.Name = "LblPosition"
        Me.LblPosition.Text = "Position des Zubehörs (Formel):"
        '
        'TxtArtikelZubehörPosition
        '
        Me.TxtArtikelZubehörPosition.Location = New System.Drawing.Point(12, 158)
        Me.TxtArtikelZubehörPosition.Name = "TxtArtikelZubehörPosition"
        Me.TxtArtikelZubehörPosition.Size = New System.Drawing.Size(700, 20)
        Me.TxtArtikelZubehörPosition.TabIndex = 2
        '
        'FrmEinstSyncArtikZubehör
        '
        Me.ClientSize = New System.Drawing.Size(800, 500)
        Me.Controls.Add(Me.ChkNeverUseZubehör)
        Me.Controls.Add(Me.LblUebernehmen)
        Me.Controls.Add(Me.TxtArtikelZubehörUebernehmen)
        Me.Controls.Add(Me.LblPosition)
        Me.Controls.Add(Me.TxtArtikelZubehörPosition)
        Me.Controls.Add(Me.PanelOben)
        Me.Name = "FrmEinstSyncArtikZubehör"
        Me.Text = "FrmEinstSyncArtikZubehör"
        Me.PanelOben.ResumeLayout(False)
        Me.PanelOben.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents PanelOben As System.Windows.Forms.Panel
    Friend WithEvents LblUeberschrift As System.Windows.Forms.Label
    Friend WithEvents ChkNeverUseZubehör As System.Windows.Forms.CheckBox
    Friend WithEvents LblUebernehmen As System.Windows.Forms.Label
    Friend WithEvents TxtArtikelZubehörUebernehmen As System.Windows.Forms.TextBox
    Friend WithEvents LblPosition As System.Windows.Forms.Label
    Friend WithEvents TxtArtikelZubehörPosition As System.Windows.Forms.TextBox
End Class
