<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmPasswordInputBox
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
        Me.LblKennwort = New System.Windows.Forms.Label()
        Me.TxtKennwort = New System.Windows.Forms.TextBox()
        Me.lblKennwortVorgabe = New System.Windows.Forms.Label()
        Me.CmdOK = New System.Windows.Forms.Button()
        Me.CmdAbbruch = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'LblKennwort
        '
        Me.LblKennwort.AutoSize = True
        Me.LblKennwort.Location = New System.Drawing.Point(12, 15)
        Me.LblKennwort.Name = "LblKennwort"
        Me.LblKennwort.Text = "Bitte geben Sie das Kennwort ein:"
        '
        'TxtKennwort
        '
        Me.TxtKennwort.Location = New System.Drawing.Point(12, 36)
        Me.TxtKennwort.Name = "TxtKennwort"
        Me.TxtKennwort.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.TxtKennwort.Size = New System.Drawing.Size(260, 20)
        Me.TxtKennwort.TabIndex = 0
        '
        'lblKennwortVorgabe
        '
        Me.lblKennwortVorgabe.Location = New System.Drawing.Point(12, 70)
        Me.lblKennwortVorgabe.Name = "lblKennwortVorgabe"
        Me.lblKennwortVorgabe.Size = New System.Drawing.Size(10, 10)
        Me.lblKennwortVorgabe.Visible = False
        '
        'CmdOK
        '
        Me.CmdOK.Location = New System.Drawing.Point(116, 66)
        Me.CmdOK.Name = "CmdOK"
        Me.CmdOK.Size = New System.Drawing.Size(75, 23)
        Me.CmdOK.TabIndex = 1
        Me.CmdOK.Text = "OK"
        '
        'CmdAbbruch
        '
        Me.CmdAbbruch.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.CmdAbbruch.Location = New System.Drawing.Point(197, 66)
        Me.CmdAbbruch.Name = "CmdAbbruch"
        Me.CmdAbbruch.Size = New System.Drawing.Size(75, 23)
        Me.CmdAbbruch.TabIndex = 2
        Me.CmdAbbruch.Text = "Abbrechen"
        '
        'FrmPasswordInputBox
        '
        Me.AcceptButton = Me.CmdOK
        Me.CancelButton = Me.CmdAbbruch
        Me.ClientSize = New System.Drawing.Size(284, 101)
        Me.Controls.Add(Me.LblKennwort)
        Me.Controls.Add(Me.TxtKennwort)
        Me.Controls.Add(Me.lblKennwortVorgabe)
        Me.Controls.Add(Me.CmdOK)
        Me.Controls.Add(Me.CmdAbbruch)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FrmPasswordInputBox"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Kennwort erforderlich"
        Me.TopMost = True
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents LblKennwort As System.Windows.Forms.Label
    Friend WithEvents TxtKennwort As System.Windows.Forms.TextBox
    Friend WithEvents lblKennwortVorgabe As System.Windows.Forms.Label
    Friend WithEvents CmdOK As System.Windows.Forms.Button
    Friend WithEvents CmdAbbruch As System.Windows.Forms.Button
End Class
