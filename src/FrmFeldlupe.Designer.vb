<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmFeldlupe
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
        Me.txtFeld = New System.Windows.Forms.TextBox()
        Me.CmdOK = New System.Windows.Forms.Button()
        Me.CmdAbbruch = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'txtFeld
        '
        Me.txtFeld.AcceptsReturn = True
        Me.txtFeld.AcceptsTab = True
        Me.txtFeld.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtFeld.Font = New System.Drawing.Font("Courier New", 10.0!)
        Me.txtFeld.Location = New System.Drawing.Point(12, 12)
        Me.txtFeld.Multiline = True
        Me.txtFeld.Name = "txtFeld"
        Me.txtFeld.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.txtFeld.Size = New System.Drawing.Size(660, 400)
        Me.txtFeld.TabIndex = 0
        '
        'CmdOK
        '
        Me.CmdOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CmdOK.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.CmdOK.Location = New System.Drawing.Point(516, 422)
        Me.CmdOK.Name = "CmdOK"
        Me.CmdOK.Size = New System.Drawing.Size(75, 23)
        Me.CmdOK.TabIndex = 1
        Me.CmdOK.Text = "OK"
        '
        'CmdAbbruch
        '
        Me.CmdAbbruch.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CmdAbbruch.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.CmdAbbruch.Location = New System.Drawing.Point(597, 422)
        Me.CmdAbbruch.Name = "CmdAbbruch"
        Me.CmdAbbruch.Size = New System.Drawing.Size(75, 23)
        Me.CmdAbbruch.TabIndex = 2
        Me.CmdAbbruch.Text = "Abbrechen"
        '
        'FrmFeldlupe
        '
        Me.CancelButton = Me.CmdAbbruch
        Me.ClientSize = New System.Drawing.Size(684, 457)
        Me.Controls.Add(Me.txtFeld)
        Me.Controls.Add(Me.CmdOK)
        Me.Controls.Add(Me.CmdAbbruch)
        Me.MinimizeBox = False
        Me.Name = "FrmFeldlupe"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Feldlupe"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents txtFeld As System.Windows.Forms.TextBox
    Friend WithEvents CmdOK As System.Windows.Forms.Button
    Friend WithEvents CmdAbbruch As System.Windows.Forms.Button
End Class
