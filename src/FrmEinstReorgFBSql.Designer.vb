<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmEinstReorgFBSql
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
        Me.PanelSQLFreischaltung = New System.Windows.Forms.Panel()
        Me.TxtSQLBefehl = New System.Windows.Forms.TextBox()
        Me.CmdSQLAusfuehren = New System.Windows.Forms.Button()
        Me.LblErgebnis = New System.Windows.Forms.Label()
        Me.DGVErgebnis = New System.Windows.Forms.DataGridView()
        Me.PanelOben.SuspendLayout()
        Me.PanelSQLFreischaltung.SuspendLayout()
        CType(Me.DGVErgebnis, System.ComponentModel.ISupportInitialize).BeginInit()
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
        Me.LblUeberschrift.Text = "SQL Firebird (Einstellungsdatenbank)"
        '
        'PanelSQLFreischaltung
        '
        Me.PanelSQLFreischaltung.BackColor = System.Drawing.Color.LightPink
        Me.PanelSQLFreischaltung.Controls.Add(Me.TxtSQLBefehl)
        Me.PanelSQLFreischaltung.Controls.Add(Me.CmdSQLAusfuehren)
        Me.PanelSQLFreischaltung.Dock = System.Windows.Forms.DockStyle.Top
        Me.PanelSQLFreischaltung.Name = "PanelSQLFreischaltung"
        Me.PanelSQLFreischaltung.Size = New System.Drawing.Size(800, 130)
        '
        'TxtSQLBefehl
        '
        Me.TxtSQLBefehl.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TxtSQLBefehl.Location = New System.Drawing.Point(12, 10)
        Me.TxtSQLBefehl.Multiline = True
        Me.TxtSQLBefehl.Name = "TxtSQLBefehl"
        Me.TxtSQLBefehl.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.TxtSQLBefehl.Size = New System.Drawing.Size(776, 80)
        Me.TxtSQLBefehl.TabIndex = 0
        '
        'CmdSQLAusfuehren
        '
        Me.CmdSQLAusfuehren.Location = New System.Drawing.Point(12, 98)
        Me.CmdSQLAusfuehren.Name = "CmdSQLAusfuehren"
        Me.CmdSQLAusfuehren.Size = New System.Drawing.Size(120, 25)
        Me.CmdSQLAusfuehren.TabIndex = 1
        Me.CmdSQLAusfuehren.Text = "Ausführen"
        '
        'LblErgebnis
        '
        Me.LblErgebnis.Dock = System.Windows.Forms.DockStyle.Top
        Me.LblErgebnis.Name = "LblErgebnis"
        Me.LblErgebnis.Size = New System.Drawing.Size(800, 20)
        '
        'DGVErgebnis
        '
        Me.DGVErgebnis.AllowUserToAddRows = False
        Me.DGVErgebnis.AllowUserToDeleteRows = False
        Me.DGVErgebnis.Dock = System.Windows.Forms.DockStyle.Fill
        Me.DGVErgebnis.Name = "DGVErgebnis"
        Me.DGVErgebnis.ReadOnly = True
        Me.DGVErgebnis.TabIndex = 2
        '
        'FrmEinstReorgFBSql
        '
        Me.ClientSize = New System.Drawing.Size(800, 500)
        Me.Controls.Add(Me.DGVErgebnis)
        Me.Controls.Add(Me.LblErgebnis)
        Me.Controls.Add(Me.PanelSQLFreischaltung)
        Me.Controls.Add(Me.PanelOben)
        Me.Name = "FrmEinstReorgFBSql"
        Me.Text = "FrmEinstReorgFBSql"
        Me.PanelOben.ResumeLayout(False)
        Me.PanelOben.PerformLayout()
        Me.PanelSQLFreischaltung.ResumeLayout(False)
        Me.PanelSQLFreischaltung.PerformLayout()
        CType(Me.DGVErgebnis, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents PanelOben As System.Windows.Forms.Panel
    Friend WithEvents LblUeberschrift As System.Windows.Forms.Label
    Friend WithEvents PanelSQLFreischaltung As System.Windows.Forms.Panel
    Friend WithEvents TxtSQLBefehl As System.Windows.Forms.TextBox
    Friend WithEvents CmdSQLAusfuehren As System.Windows.Forms.Button
    Friend WithEvents LblErgebnis As System.Windows.Forms.Label
    Friend WithEvents DGVErgebnis As System.Windows.Forms.DataGridView
End Class
