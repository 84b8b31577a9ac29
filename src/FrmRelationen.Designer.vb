<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmRelationen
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
        Me.DGVRelationen = New System.Windows.Forms.DataGridView()
        CType(Me.DGVRelationen, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'DGVRelationen
        '
        Me.DGVRelationen.AllowUserToAddRows = False
        Me.DGVRelationen.AllowUserToDeleteRows = False
        Me.DGVRelationen.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.AllCells
        Me.DGVRelationen.Dock = System.Windows.Forms.DockStyle.Fill
        Me.DGVRelationen.Name = "DGVRelationen"
        Me.DGVRelationen.ReadOnly = True
        Me.DGVRelationen.TabIndex = 0
        '
        'FrmRelationen
        '
        Me.ClientSize = New System.Drawing.Size(600, 400)
        Me.Controls.Add(Me.DGVRelationen)
        Me.Name = "FrmRelationen"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "Relationen"
        Me.TopMost = True
        CType(Me.DGVRelationen, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents DGVRelationen As System.Windows.Forms.DataGridView
End Class
