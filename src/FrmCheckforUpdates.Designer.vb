<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmCheckforUpdates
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
        Me.LblStatus = New System.Windows.Forms.Label()
        Me.TxtChangeLog = New System.Windows.Forms.TextBox()
        Me.CmdSchliessen = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'LblStatus
        '
        Me.LblStatus.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LblStatus.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold)
        Me.LblStatus.Location = New System.Drawing.Point(12, 9)
        Me.LblStatus.Name = "LblStatus"
        Me.LblStatus.Size = New System.Drawing.Size(560, 40)
        '
        'TxtChangeLog
        '
        Me.TxtChangeLog.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TxtChangeLog.Location = New System.Drawing.Point(12, 52)
        Me.TxtChangeLog.Multiline = True
        Me.TxtChangeLog.Name = "TxtChangeLog"
        Me.TxtChangeLog.ReadOnly = True
        Me.TxtChangeLog.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.TxtChangeLog.Size = New System.Drawing.Size(560, 360)
        Me.TxtChangeLog.TabIndex = 1
        '
        'CmdSchliessen
        '
        Me.CmdSchliessen.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CmdSchliessen.Location = New System.Drawing.Point(472, 422)
        Me.CmdSchliessen.Name = "CmdSchliessen"
        Me.CmdSchliessen.Size = New System.Drawing.Size(100, 25)
        Me.CmdSchliessen.TabIndex = 0
        Me.CmdSchliessen.Text = "Schließen"
        '
        'FrmCheckforUpdates
        '
        Me.AcceptButton = Me.CmdSchliessen
        Me.ClientSize = New System.Drawing.Size(584, 459)
        Me.Controls.Add(Me.LblStatus)
        Me.Controls.Add(Me.TxtChangeLog)
        Me.Controls.Add(Me.CmdSchliessen)
        Me.MinimizeBox = False
        Me.Name = "FrmCheckforUpdates"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Auf neue Version prüfen"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents LblStatus As System.Windows.Forms.Label
    Friend WithEvents TxtChangeLog As System.Windows.Forms.TextBox
    Friend WithEvents CmdSchliessen As System.Windows.Forms.Button
End Class
