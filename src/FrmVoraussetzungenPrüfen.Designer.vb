<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmVoraussetzungenPrüfen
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
        Me.CmdPruefen = New System.Windows.Forms.Button()
        Me.CmdSchliessen = New System.Windows.Forms.Button()
        Me.LblGesamt = New System.Windows.Forms.Label()
        Me.LstErgebnis = New System.Windows.Forms.ListBox()
        Me.PanelOben.SuspendLayout()
        Me.SuspendLayout()
        '
        'PanelOben
        '
        Me.PanelOben.BackColor = System.Drawing.Color.SteelBlue
        Me.PanelOben.Controls.Add(Me.LblUeberschrift)
        Me.PanelOben.Controls.Add(Me.CmdPruefen)
        Me.PanelOben.Controls.Add(Me.CmdSchliessen)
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
        Me.LblUeberschrift.Text = "Voraussetzungen prüfen"
        '
        'CmdPruefen
        '
        Me.CmdPruefen.Location = New System.Drawing.Point(400, 9)
        Me.CmdPruefen.Name = "CmdPruefen"
        Me.CmdPruefen.Size = New System.Drawing.Size(120, 25)
        Me.CmdPruefen.TabIndex = 0
        Me.CmdPruefen.Text = "Erneut prüfen"
        '
        'CmdSchliessen
        '
        Me.CmdSchliessen.Location = New System.Drawing.Point(530, 9)
        Me.CmdSchliessen.Name = "CmdSchliessen"
        Me.CmdSchliessen.Size = New System.Drawing.Size(120, 25)
        Me.CmdSchliessen.TabIndex = 2
        Me.CmdSchliessen.Text = "Schliessen"
        '
        'LblGesamt
        '
        Me.LblGesamt.Dock = System.Windows.Forms.DockStyle.Top
        Me.LblGesamt.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold)
        Me.LblGesamt.Name = "LblGesamt"
        Me.LblGesamt.Size = New System.Drawing.Size(800, 30)
        Me.LblGesamt.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'LstErgebnis
        '
        Me.LstErgebnis.Dock = System.Windows.Forms.DockStyle.Fill
        Me.LstErgebnis.Font = New System.Drawing.Font("Courier New", 10.0!)
        Me.LstErgebnis.IntegralHeight = False
        Me.LstErgebnis.Name = "LstErgebnis"
        Me.LstErgebnis.TabIndex = 1
        '
        'FrmVoraussetzungenPrüfen
        '
        Me.ClientSize = New System.Drawing.Size(800, 500)
        Me.Controls.Add(Me.LstErgebnis)
        Me.Controls.Add(Me.LblGesamt)
        Me.Controls.Add(Me.PanelOben)
        Me.Name = "FrmVoraussetzungenPrüfen"
        Me.Text = "Voraussetzungen prüfen"
        Me.PanelOben.ResumeLayout(False)
        Me.PanelOben.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents PanelOben As System.Windows.Forms.Panel
    Friend WithEvents LblUeberschrift As System.Windows.Forms.Label
    Friend WithEvents CmdPruefen As System.Windows.Forms.Button
    Friend WithEvents CmdSchliessen As System.Windows.Forms.Button
    Friend WithEvents LblGesamt As System.Windows.Forms.Label
    Friend WithEvents LstErgebnis As System.Windows.Forms.ListBox
End Class
