<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmEinstSyncEnterprise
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
        Me.LblHinweis = New System.Windows.Forms.Label()
        Me.GrpBoxArtKat = New System.Windows.Forms.GroupBox()
        Me.ChkEntUpdateArtKatSpracheUseMySQL = New System.Windows.Forms.CheckBox()
        Me.ChkEntUpdateArtKatUseMySQL = New System.Windows.Forms.CheckBox()
        Me.GrpBoxArt = New System.Windows.Forms.GroupBox()
        Me.ChkEntUpdateArtTranslateUseMySQL = New System.Windows.Forms.CheckBox()
        Me.ChkEntUpdateArtUseMySQL = New System.Windows.Forms.CheckBox()
        Me.ChkEntUpdateArtDelTimeStockUseMySQL = New System.Windows.Forms.CheckBox()
        Me.ChkEntUpdateArtZubehörUseMySQL = New System.Windows.Forms.CheckBox()
        Me.ChkEntUpdateArtStaffelpreiseUseMySQL = New System.Windows.Forms.CheckBox()
        Me.PanelOben.SuspendLayout()
        Me.GrpBoxArtKat.SuspendLayout()
        Me.GrpBoxArt.SuspendLayout()
        Me.SuspendLayout()
        '
        'PanelOben
        '
        Me.PanelOben.BackColor = System.Drawing.Color.SteelBlue
        Me.PanelOben.Controls.Add(Me.LblHeadline)
        Me.PanelOben.Dock = System.Windows.Forms.DockStyle.Top
        Me.PanelOben.Location = New System.Drawing.Point(0, 0)
        Me.PanelOben.Name = "PanelOben"
        Me.PanelOben.Size = New System.Drawing.Size(898, 41)
        Me.PanelOben.TabIndex = 0
        '
        'LblHeadline
        '
        Me.LblHeadline.AutoSize = True
        Me.LblHeadline.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LblHeadline.ForeColor = System.Drawing.Color.White
        Me.LblHeadline.Location = New System.Drawing.Point(12, 9)
        Me.LblHeadline.Name = "LblHeadline"
        Me.LblHeadline.Size = New System.Drawing.Size(216, 24)
        Me.LblHeadline.TabIndex = 1
        Me.LblHeadline.Text = "Enterprise Einstellungen"
        '
        'LblHinweis
        '
        Me.LblHinweis.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.LblHinweis.Location = New System.Drawing.Point(16, 44)
        Me.LblHinweis.Name = "LblHinweis"
        Me.LblHinweis.Size = New System.Drawing.Size(800, 59)
        Me.LblHinweis.TabIndex = 14
        Me.LblHinweis.Text = "Shopware lahmt"
        '
        'GrpBoxArtKat
        '
        Me.GrpBoxArtKat.Controls.Add(Me.ChkEntUpdateArtKatSpracheUseMySQL)
        Me.GrpBoxArtKat.Controls.Add(Me.ChkEntUpdateArtKatUseMySQL)
        Me.GrpBoxArtKat.Location = New System.Drawing.Point(16, 283)
        Me.GrpBoxArtKat.Name = "GrpBoxArtKat"
        Me.GrpBoxArtKat.Size = New System.Drawing.Size(800, 75)
        Me.GrpBoxArtKat.TabIndex = 15
        Me.GrpBoxArtKat.TabStop = False
        Me.GrpBoxArtKat.Text = "Artikelkategorien"
        Me.GrpBoxArtKat.Visible = False
        '
        'ChkEntUpdateArtKatSpracheUseMySQL
        '
        Me.ChkEntUpdateArtKatSpracheUseMySQL.AutoSize = True
        Me.ChkEntUpdateArtKatSpracheUseMySQL.Location = New System.Drawing.Point(6, 42)
        Me.ChkEntUpdateArtKatSpracheUseMySQL.Name = "ChkEntUpdateArtKatSpracheUseMySQL"
        Me.ChkEntUpdateArtKatSpracheUseMySQL.Size = New System.Drawing.Size(337, 17)
        Me.ChkEntUpdateArtKatSpracheUseMySQL.TabIndex = 0
        Me.ChkEntUpdateArtKatSpracheUseMySQL.Text = "Kategoriesprachen bei der Aktualisierung per MySQL aktualisieren"
        Me.ChkEntUpdateArtKatSpracheUseMySQL.UseVisualStyleBackColor = True
        '
        'ChkEntUpdateArtKatUseMySQL
        '
        Me.ChkEntUpdateArtKatUseMySQL.AutoSize = True
        Me.ChkEntUpdateArtKatUseMySQL.Location = New System.Drawing.Point(6, 19)
        Me.ChkEntUpdateArtKatUseMySQL.Name = "ChkEntUpdateArtKatUseMySQL"
        Me.ChkEntUpdateArtKatUseMySQL.Size = New System.Drawing.Size(299, 17)
        Me.ChkEntUpdateArtKatUseMySQL.TabIndex = 0
        Me.ChkEntUpdateArtKatUseMySQL.Text = "Kategorien bei der Aktualisierung per MySQL aktualisieren"
        Me.ChkEntUpdateArtKatUseMySQL.UseVisualStyleBackColor = True
        '
        'GrpBoxArt
        '
        Me.GrpBoxArt.Controls.Add(Me.ChkEntUpdateArtTranslateUseMySQL)
        Me.GrpBoxArt.Controls.Add(Me.ChkEntUpdateArtUseMySQL)
        Me.GrpBoxArt.Controls.Add(Me.ChkEntUpdateArtDelTimeStockUseMySQL)
        Me.GrpBoxArt.Controls.Add(Me.ChkEntUpdateArtZubehörUseMySQL)
        Me.GrpBoxArt.Controls.Add(Me.ChkEntUpdateArtStaffelpreiseUseMySQL)
        Me.GrpBoxArt.Location = New System.Drawing.Point(16, 106)
        Me.GrpBoxArt.Name = "GrpBoxArt"
        Me.GrpBoxArt.Size = New System.Drawing.Size(800, 143)
        Me.GrpBoxArt.TabIndex = 15
        Me.GrpBoxArt.TabStop = False
        Me.GrpBoxArt.Text = "Artikel - Synchronisation über MySQL Befehle direkt in die Datenbank (Keine Trigge" &
    "r werden ausgelöst!)"
        '
        'ChkEntUpdateArtTranslateUseMySQL
        '
        Me.ChkEntUpdateArtTranslateUseMySQL.AutoSize = True
        Me.ChkEntUpdateArtTranslateUseMySQL.Location = New System.Drawing.Point(6, 41)
        Me.ChkEntUpdateArtTranslateUseMySQL.Name = "ChkEntUpdateArtTranslateUseMySQL"
        Me.ChkEntUpdateArtTranslateUseMySQL.Size = New System.Drawing.Size(243, 17)
        Me.ChkEntUpdateArtTranslateUseMySQL.TabIndex = 3
        Me.ChkEntUpdateArtTranslateUseMySQL.Text = "Produkt Sprachen (geändert) (230ms -> 27ms)"
        Me.ChkEntUpdateArtTranslateUseMySQL.UseVisualStyleBackColor = True
        '
        'ChkEntUpdateArtUseMySQL
        '
        Me.ChkEntUpdateArtUseMySQL.AutoSize = True
        Me.ChkEntUpdateArtUseMySQL.Location = New System.Drawing.Point(6, 18)
        Me.ChkEntUpdateArtUseMySQL.Name = "ChkEntUpdateArtUseMySQL"
        Me.ChkEntUpdateArtUseMySQL.Size = New System.Drawing.Size(256, 17)
        Me.ChkEntUpdateArtUseMySQL.TabIndex = 2
        Me.ChkEntUpdateArtUseMySQL.Text = "Produkt Stammdaten (geändert) (230ms -> 50ms)"
        Me.ChkEntUpdateArtUseMySQL.UseVisualStyleBackColor = True
        '
        'ChkEntUpdateArtDelTimeStockUseMySQL
        '
        Me.ChkEntUpdateArtDelTimeStockUseMySQL.AutoSize = True
        Me.ChkEntUpdateArtDelTimeStockUseMySQL.Location = New System.Drawing.Point(6, 110)
        Me.ChkEntUpdateArtDelTimeStockUseMySQL.Name = "ChkEntUpdateArtDelTimeStockUseMySQL"
        Me.ChkEntUpdateArtDelTimeStockUseMySQL.Size = New System.Drawing.Size(750, 17)
        Me.ChkEntUpdateArtDelTimeStockUseMySQL.TabIndex = 2
        Me.ChkEntUpdateArtDelTimeStockUseMySQL.Text = "Lieferzeit und Lagerbestand übertragen (geändert), Abverkaufhaken wird berücksicht" &
    "igt, verfügbare Menge wird auf Lagermenge gesetzt (300ms -> 50ms)"
        Me.ChkEntUpdateArtDelTimeStockUseMySQL.UseVisualStyleBackColor = True
        '
        'ChkEntUpdateArtZubehörUseMySQL
        '
        Me.ChkEntUpdateArtZubehörUseMySQL.AutoSize = True
        Me.ChkEntUpdateArtZubehörUseMySQL.Location = New System.Drawing.Point(6, 87)
        Me.ChkEntUpdateArtZubehörUseMySQL.Name = "ChkEntUpdateArtZubehörUseMySQL"
        Me.ChkEntUpdateArtZubehörUseMySQL.Size = New System.Drawing.Size(283, 17)
        Me.ChkEntUpdateArtZubehörUseMySQL.TabIndex = 1
        Me.ChkEntUpdateArtZubehörUseMySQL.Text = "Zubehör einem Artikel zuweisen (neu) (300ms -> 50ms)"
        Me.ChkEntUpdateArtZubehörUseMySQL.UseVisualStyleBackColor = True
        '
        'ChkEntUpdateArtStaffelpreiseUseMySQL
        '
        Me.ChkEntUpdateArtStaffelpreiseUseMySQL.AutoSize = True
        Me.ChkEntUpdateArtStaffelpreiseUseMySQL.Location = New System.Drawing.Point(6, 64)
        Me.ChkEntUpdateArtStaffelpreiseUseMySQL.Name = "ChkEntUpdateArtStaffelpreiseUseMySQL"
        Me.ChkEntUpdateArtStaffelpreiseUseMySQL.Size = New System.Drawing.Size(299, 17)
        Me.ChkEntUpdateArtStaffelpreiseUseMySQL.TabIndex = 0
        Me.ChkEntUpdateArtStaffelpreiseUseMySQL.Text = "Preisregeln übertragen (neu + geändert) (1000ms -> 50ms)"
        Me.ChkEntUpdateArtStaffelpreiseUseMySQL.UseVisualStyleBackColor = True
        '
        'FrmEinstSyncEnterprise
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.LightSteelBlue
        Me.ClientSize = New System.Drawing.Size(898, 530)
        Me.Controls.Add(Me.GrpBoxArt)
        Me.Controls.Add(Me.GrpBoxArtKat)
        Me.Controls.Add(Me.LblHinweis)
        Me.Controls.Add(Me.PanelOben)
        Me.Name = "FrmEinstSyncEnterprise"
        Me.Text = "FrmEinstSyncEnterprise"
        Me.PanelOben.ResumeLayout(False)
        Me.PanelOben.PerformLayout()
        Me.GrpBoxArtKat.ResumeLayout(False)
        Me.GrpBoxArtKat.PerformLayout()
        Me.GrpBoxArt.ResumeLayout(False)
        Me.GrpBoxArt.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents PanelOben As Panel
    Friend WithEvents LblHeadline As Label
    Friend WithEvents LblHinweis As Label
    Friend WithEvents GrpBoxArtKat As GroupBox
    Friend WithEvents ChkEntUpdateArtKatSpracheUseMySQL As CheckBox
    Friend WithEvents ChkEntUpdateArtKatUseMySQL As CheckBox
    Friend WithEvents GrpBoxArt As GroupBox
    Friend WithEvents ChkEntUpdateArtStaffelpreiseUseMySQL As CheckBox
    Friend WithEvents ChkEntUpdateArtZubehörUseMySQL As CheckBox
    Friend WithEvents ChkEntUpdateArtDelTimeStockUseMySQL As CheckBox
    Friend WithEvents ChkEntUpdateArtUseMySQL As CheckBox
    Friend WithEvents ChkEntUpdateArtTranslateUseMySQL As CheckBox
End Class
