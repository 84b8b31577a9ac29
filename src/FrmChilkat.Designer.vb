<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmChilkat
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
        Me.lblDateiFortschritt = New System.Windows.Forms.Label()
        Me.lblSpeed = New System.Windows.Forms.Label()
        Me.lblTimeLeft = New System.Windows.Forms.Label()
        Me.PBFortschritt = New System.Windows.Forms.ProgressBar()
        Me.cmdAbbruch = New System.Windows.Forms.Button()
        Me.PicBoxUpload = New System.Windows.Forms.PictureBox()
        Me.ImageList = New System.Windows.Forms.ImageList(Me.components)
        CType(Me.PicBoxUpload, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'lblDateiFortschritt
        '
        Me.lblDateiFortschritt.Location = New System.Drawing.Point(12, 9)
        Me.lblDateiFortschritt.Name = "lblDateiFortschritt"
        Me.lblDateiFortschritt.Size = New System.Drawing.Size(180, 18)
        '
        'lblSpeed
        '
        Me.lblSpeed.Location = New System.Drawing.Point(198, 9)
        Me.lblSpeed.Name = "lblSpeed"
        Me.lblSpeed.Size = New System.Drawing.Size(110, 18)
        '
        'lblTimeLeft
        '
        Me.lblTimeLeft.Location = New System.Drawing.Point(12, 30)
        Me.lblTimeLeft.Name = "lblTimeLeft"
        Me.lblTimeLeft.Size = New System.Drawing.Size(296, 18)
        '
        'PBFortschritt
        '
        Me.PBFortschritt.Location = New System.Drawing.Point(12, 52)
        Me.PBFortschritt.Name = "PBFortschritt"
        Me.PBFortschritt.Size = New System.Drawing.Size(296, 18)
        '
        'cmdAbbruch
        '
        Me.cmdAbbruch.Location = New System.Drawing.Point(233, 74)
        Me.cmdAbbruch.Name = "cmdAbbruch"
        Me.cmdAbbruch.Size = New System.Drawing.Size(75, 23)
        Me.cmdAbbruch.TabIndex = 0
        Me.cmdAbbruch.Text = "Abbrechen"
        '
        'PicBoxUpload
        '
        Me.PicBoxUpload.Location = New System.Drawing.Point(12, 103)
        Me.PicBoxUpload.Name = "PicBoxUpload"
        Me.PicBoxUpload.Size = New System.Drawing.Size(296, 115)
        Me.PicBoxUpload.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        '
        'ImageList
        '
        Me.ImageList.ColorDepth = System.Windows.Forms.ColorDepth.Depth32Bit
        Me.ImageList.ImageSize = New System.Drawing.Size(64, 64)
        '
        'FrmChilkat
        '
        Me.ClientSize = New System.Drawing.Size(320, 226)
        Me.ControlBox = False
        Me.Controls.Add(Me.lblDateiFortschritt)
        Me.Controls.Add(Me.lblSpeed)
        Me.Controls.Add(Me.lblTimeLeft)
        Me.Controls.Add(Me.PBFortschritt)
        Me.Controls.Add(Me.cmdAbbruch)
        Me.Controls.Add(Me.PicBoxUpload)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Name = "FrmChilkat"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "Übertragung..."
        CType(Me.PicBoxUpload, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents lblDateiFortschritt As System.Windows.Forms.Label
    Friend WithEvents lblSpeed As System.Windows.Forms.Label
    Friend WithEvents lblTimeLeft As System.Windows.Forms.Label
    Friend WithEvents PBFortschritt As System.Windows.Forms.ProgressBar
    Friend WithEvents cmdAbbruch As System.Windows.Forms.Button
    Friend WithEvents PicBoxUpload As System.Windows.Forms.PictureBox
    Friend WithEvents ImageList As System.Windows.Forms.ImageList
End Class
