<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmEinstSyncHerstellerAllgemein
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

    'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
    'Das Bearbeiten ist mit dem Windows Form-Designer möglich.  
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.PanelOben = New System.Windows.Forms.Panel()
        Me.LblHeadline = New System.Windows.Forms.Label()
        Me.ChkBilder_Hersteller_Im_Backend_Pflegen = New System.Windows.Forms.CheckBox()
        Me.PanelOben.SuspendLayout()
        Me.SuspendLayout()
        '
        'PanelOben
        '
        Me.PanelOben.BackColor = System.Drawing.Color.SteelBlue
        Me.PanelOben.Controls.Add(Me.LblHeadline)
        Me.PanelOben.Dock = System.Windows.Forms.DockStyle.Top
        Me.PanelOben.Location = New System.Drawing.Point(0, 0)
        Me.PanelOben.Name = "PanelOben"
        Me.PanelOben.Size = New System.Drawing.Size(718, 46)
        Me.PanelOben.TabIndex = 0
        '
        'LblHeadline
        '
        Me.LblHeadline.AutoSize = True
        Me.LblHeadline.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LblHeadline.ForeColor = System.Drawing.Color.White
        Me.LblHeadline.Location = New System.Drawing.Point(12, 9)
        Me.LblHeadline.Name = "LblHeadline"
        Me.LblHeadline.Size = New System.Drawing.Size(180, 24)
        Me.LblHeadline.TabIndex = 0
        Me.LblHeadline.Text = "Hersteller Allgemein"
        '
        'ChkBilder_Hersteller_Im_Backend_Pflegen
        '
        Me.ChkBilder_Hersteller_Im_Backend_Pflegen.AutoSize = True
        Me.ChkBilder_Hersteller_Im_Backend_Pflegen.Location = New System.Drawing.Point(16, 67)
        Me.ChkBilder_Hersteller_Im_Backend_Pflegen.Name = "ChkBilder_Hersteller_Im_Backend_Pflegen"
        Me.ChkBilder_Hersteller_Im_Backend_Pflegen.Size = New System.Drawing.Size(687, 17)
        Me.ChkBilder_Hersteller_Im_Backend_Pflegen.TabIndex = 4
        Me.ChkBilder_Hersteller_Im_Backend_Pflegen.Text = "Herstellerbilder ausschließlich über das Backend pflegen - es werden keine neuen " & "angelegt und keine vorhandenen verändert oder gelöscht"
        Me.ChkBilder_Hersteller_Im_Backend_Pflegen.UseVisualStyleBackColor = True
        '
        'FrmEinstSyncHerstellerAllgemein
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoScroll = True
        Me.BackColor = System.Drawing.Color.LightSteelBlue
        Me.ClientSize = New System.Drawing.Size(718, 446)
        Me.Controls.Add(Me.ChkBilder_Hersteller_Im_Backend_Pflegen)
        Me.Controls.Add(Me.PanelOben)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.Name = "FrmEinstSyncHerstellerAllgemein"
        Me.Text = "FrmEinstSyncArtikelAllgemein"
        Me.PanelOben.ResumeLayout(False)
        Me.PanelOben.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents PanelOben As Panel
    Friend WithEvents LblHeadline As Label
    Friend WithEvents ChkBilder_Hersteller_Im_Backend_Pflegen As CheckBox
End Class
