<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmDownload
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
        Me.LblDatei = New System.Windows.Forms.Label()
        Me.PBFortschritt = New System.Windows.Forms.ProgressBar()
        Me.SuspendLayout()
        '
        'LblDatei
        '
        Me.LblDatei.Location = New System.Drawing.Point(12, 9)
        Me.LblDatei.Name = "LblDatei"
        Me.LblDatei.Size = New System.Drawing.Size(400, 20)
        '
        'PBFortschritt
        '
        Me.PBFortschritt.Location = New System.Drawing.Point(12, 32)
        Me.PBFortschritt.Name = "PBFortschritt"
        Me.PBFortschritt.Size = New System.Drawing.Size(400, 18)
        '
        'FrmDownload
        '
        Me.ClientSize = New System.Drawing.Size(424, 62)
        Me.ControlBox = False
        Me.Controls.Add(Me.LblDatei)
        Me.Controls.Add(Me.PBFortschritt)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Name = "FrmDownload"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Download..."
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents LblDatei As System.Windows.Forms.Label
    Friend WithEvents PBFortschritt As System.Windows.Forms.ProgressBar
End Class
