<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmInfo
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
        Me.LblProgramm = New System.Windows.Forms.Label()
        Me.LblLizenz = New System.Windows.Forms.Label()
        Me.CmdOK = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'LblProgramm
        '
        Me.LblProgramm.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold)
        Me.LblProgramm.Location = New System.Drawing.Point(12, 15)
        Me.LblProgramm.Name = "LblProgramm"
        Me.LblProgramm.Size = New System.Drawing.Size(360, 24)
        '
        'LblLizenz
        '
        Me.LblLizenz.Location = New System.Drawing.Point(12, 50)
        Me.LblLizenz.Name = "LblLizenz"
        Me.LblLizenz.Size = New System.Drawing.Size(360, 20)
        '
        'CmdOK
        '
        Me.CmdOK.Location = New System.Drawing.Point(297, 84)
        Me.CmdOK.Name = "CmdOK"
        Me.CmdOK.Size = New System.Drawing.Size(75, 23)
        Me.CmdOK.TabIndex = 0
        Me.CmdOK.Text = "OK"
        '
        'FrmInfo
        '
        Me.AcceptButton = Me.CmdOK
        Me.CancelButton = Me.CmdOK
        Me.ClientSize = New System.Drawing.Size(384, 119)
        Me.Controls.Add(Me.LblProgramm)
        Me.Controls.Add(Me.LblLizenz)
        Me.Controls.Add(Me.CmdOK)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FrmInfo"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Info"
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents LblProgramm As System.Windows.Forms.Label
    Friend WithEvents LblLizenz As System.Windows.Forms.Label
    Friend WithEvents CmdOK As System.Windows.Forms.Button
End Class
