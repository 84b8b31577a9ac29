<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmMessageboxTimer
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
        Me.components = New System.ComponentModel.Container()
        Me.PicBild = New System.Windows.Forms.PictureBox()
        Me.LblMeldung = New System.Windows.Forms.Label()
        Me.CmdKnopf = New System.Windows.Forms.Button()
        Me.TimerSchliessen = New System.Windows.Forms.Timer(Me.components)
        CType(Me.PicBild, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'PicBild
        '
        Me.PicBild.Location = New System.Drawing.Point(12, 12)
        Me.PicBild.Name = "PicBild"
        Me.PicBild.Size = New System.Drawing.Size(32, 32)
        Me.PicBild.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        '
        'LblMeldung
        '
        Me.LblMeldung.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LblMeldung.Location = New System.Drawing.Point(56, 12)
        Me.LblMeldung.Name = "LblMeldung"
        Me.LblMeldung.Size = New System.Drawing.Size(416, 150)
        '
        'CmdKnopf
        '
        Me.CmdKnopf.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.CmdKnopf.Location = New System.Drawing.Point(192, 172)
        Me.CmdKnopf.Name = "CmdKnopf"
        Me.CmdKnopf.Size = New System.Drawing.Size(100, 25)
        Me.CmdKnopf.TabIndex = 0
        '
        'TimerSchliessen
        '
        Me.TimerSchliessen.Interval = 1000
        '
        'FrmMessageboxTimer
        '
        Me.AcceptButton = Me.CmdKnopf
        Me.ClientSize = New System.Drawing.Size(484, 209)
        Me.Controls.Add(Me.PicBild)
        Me.Controls.Add(Me.LblMeldung)
        Me.Controls.Add(Me.CmdKnopf)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FrmMessageboxTimer"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        CType(Me.PicBild, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents PicBild As System.Windows.Forms.PictureBox
    Friend WithEvents LblMeldung As System.Windows.Forms.Label
    Friend WithEvents CmdKnopf As System.Windows.Forms.Button
    Friend WithEvents TimerSchliessen As System.Windows.Forms.Timer
End Class
