<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmFeedback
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
        Me.LblBetreff = New System.Windows.Forms.Label()
        Me.TxtBetreff = New System.Windows.Forms.TextBox()
        Me.LblNachricht = New System.Windows.Forms.Label()
        Me.TxtNachricht = New System.Windows.Forms.TextBox()
        Me.CmdSenden = New System.Windows.Forms.Button()
        Me.CmdAbbruch = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'LblBetreff
        '
        Me.LblBetreff.AutoSize = True
        Me.LblBetreff.Location = New System.Drawing.Point(12, 15)
        Me.LblBetreff.Name = "LblBetreff"
        Me.LblBetreff.Text = "Betreff:"
        '
        'TxtBetreff
        '
        Me.TxtBetreff.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TxtBetreff.Location = New System.Drawing.Point(100, 12)
        Me.TxtBetreff.Name = "TxtBetreff"
        Me.TxtBetreff.Size = New System.Drawing.Size(472, 20)
        Me.TxtBetreff.TabIndex = 0
        '
        'LblNachricht
        '
        Me.LblNachricht.AutoSize = True
        Me.LblNachricht.Location = New System.Drawing.Point(12, 44)
        Me.LblNachricht.Name = "LblNachricht"
        Me.LblNachricht.Text = "Anregung / Problem:"
        '
        'TxtNachricht
        '
        Me.TxtNachricht.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TxtNachricht.Location = New System.Drawing.Point(12, 62)
        Me.TxtNachricht.Multiline = True
        Me.TxtNachricht.Name = "TxtNachricht"
        Me.TxtNachricht.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.TxtNachricht.Size = New System.Drawing.Size(560, 300)
        Me.TxtNachricht.TabIndex = 1
        '
        'CmdSenden
        '
        Me.CmdSenden.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CmdSenden.Location = New System.Drawing.Point(416, 372)
        Me.CmdSenden.Name = "CmdSenden"
        Me.CmdSenden.Size = New System.Drawing.Size(75, 23)
        Me.CmdSenden.TabIndex = 2
        Me.CmdSenden.Text = "Senden"
        '
        'CmdAbbruch
        '
        Me.CmdAbbruch.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CmdAbbruch.Location = New System.Drawing.Point(497, 372)
        Me.CmdAbbruch.Name = "CmdAbbruch"
        Me.CmdAbbruch.Size = New System.Drawing.Size(75, 23)
        Me.CmdAbbruch.TabIndex = 3
        Me.CmdAbbruch.Text = "Abbrechen"
        '
        'FrmFeedback
        '
        Me.ClientSize = New System.Drawing.Size(584, 407)
        Me.Controls.Add(Me.LblBetreff)
        Me.Controls.Add(Me.TxtBetreff)
        Me.Controls.Add(Me.LblNachricht)
        Me.Controls.Add(Me.TxtNachricht)
        Me.Controls.Add(Me.CmdSenden)
        Me.Controls.Add(Me.CmdAbbruch)
        Me.Name = "FrmFeedback"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Anregungen / Probleme melden"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents LblBetreff As System.Windows.Forms.Label
    Friend WithEvents TxtBetreff As System.Windows.Forms.TextBox
    Friend WithEvents LblNachricht As System.Windows.Forms.Label
    Friend WithEvents TxtNachricht As System.Windows.Forms.TextBox
    Friend WithEvents CmdSenden As System.Windows.Forms.Button
    Friend WithEvents CmdAbbruch As System.Windows.Forms.Button
End Class
