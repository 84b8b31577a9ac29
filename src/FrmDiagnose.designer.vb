<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmDiagnose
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
        Dim Divider1Style1 As PureComponents.EntrySet.Controls.DividerStyle = New PureComponents.EntrySet.Controls.DividerStyle()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FrmDiagnose))
        Me.cmdDelete_s_categories = New System.Windows.Forms.Button()
        Me.cmdDeleteVorgang = New System.Windows.Forms.Button()
        Me.cmdDBSync = New System.Windows.Forms.Button()
        Me.cmdBPArtKatChange = New System.Windows.Forms.Button()
        Me.lblHinweis = New System.Windows.Forms.Label()
        Me.cmdEXIT = New System.Windows.Forms.Button()
        Me.PBarFortschritt = New System.Windows.Forms.ProgressBar()
        Me.cmdBPAdrDelete = New System.Windows.Forms.Button()
        Me.CmdDeleteCache = New System.Windows.Forms.Button()
        Me.CmdGetShopwareVersion = New System.Windows.Forms.Button()
        Me.Divider1 = New PureComponents.EntrySet.Controls.Divider()
        Me.CmdDeleteFTPQueue = New System.Windows.Forms.Button()
        Me.CmdDeleteManufacturer = New System.Windows.Forms.Button()
        Me.CmdArtikelÄndern = New System.Windows.Forms.Button()
        Me.CmdDeleteShopartikel = New System.Windows.Forms.Button()
        Me.CmdShopAdresseEinlesen = New System.Windows.Forms.Button()
        Me.Cmd2KatÄndern = New System.Windows.Forms.Button()
        Me.CmdDGVDownloadfüllen = New System.Windows.Forms.Button()
        Me.CmdAusprägungenAnlegen = New System.Windows.Forms.Button()
        Me.CmdVarianteAnlegen = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'cmdDelete_s_categories
        '
        Me.cmdDelete_s_categories.Location = New System.Drawing.Point(238, 45)
        Me.cmdDelete_s_categories.Name = "cmdDelete_s_categories"
        Me.cmdDelete_s_categories.Size = New System.Drawing.Size(186, 24)
        Me.cmdDelete_s_categories.TabIndex = 1
        Me.cmdDelete_s_categories.Text = "Artikelkategorien im Shop löschen"
        Me.cmdDelete_s_categories.UseVisualStyleBackColor = True
        '
        'cmdDeleteVorgang
        '
        Me.cmdDeleteVorgang.Enabled = False
        Me.cmdDeleteVorgang.Location = New System.Drawing.Point(14, 511)
        Me.cmdDeleteVorgang.Name = "cmdDeleteVorgang"
        Me.cmdDeleteVorgang.Size = New System.Drawing.Size(154, 36)
        Me.cmdDeleteVorgang.TabIndex = 3
        Me.cmdDeleteVorgang.Text = "Vorgang löschen"
        Me.cmdDeleteVorgang.UseVisualStyleBackColor = True
        '
        'cmdDBSync
        '
        Me.cmdDBSync.Location = New System.Drawing.Point(115, 120)
        Me.cmdDBSync.Name = "cmdDBSync"
        Me.cmdDBSync.Size = New System.Drawing.Size(184, 20)
        Me.cmdDBSync.TabIndex = 4
        Me.cmdDBSync.Text = "DBSync neu machen"
        Me.cmdDBSync.UseVisualStyleBackColor = True
        '
        'cmdBPArtKatChange
        '
        Me.cmdBPArtKatChange.Location = New System.Drawing.Point(238, 75)
        Me.cmdBPArtKatChange.Name = "cmdBPArtKatChange"
        Me.cmdBPArtKatChange.Size = New System.Drawing.Size(186, 24)
        Me.cmdBPArtKatChange.TabIndex = 5
        Me.cmdBPArtKatChange.Text = "BP ArtikelKategorie alle ändern"
        Me.cmdBPArtKatChange.UseVisualStyleBackColor = True
        '
        'lblHinweis
        '
        Me.lblHinweis.AutoSize = True
        Me.lblHinweis.BackColor = System.Drawing.Color.White
        Me.lblHinweis.Location = New System.Drawing.Point(12, 9)
        Me.lblHinweis.Name = "lblHinweis"
        Me.lblHinweis.Size = New System.Drawing.Size(339, 13)
        Me.lblHinweis.TabIndex = 11
        Me.lblHinweis.Text = "Achtung - hiermit löscht man Daten - entweder im büro+ oder im Shop !"
        '
        'cmdEXIT
        '
        Me.cmdEXIT.Location = New System.Drawing.Point(382, 8)
        Me.cmdEXIT.Name = "cmdEXIT"
        Me.cmdEXIT.Size = New System.Drawing.Size(67, 31)
        Me.cmdEXIT.TabIndex = 12
        Me.cmdEXIT.Text = "E&xit"
        Me.cmdEXIT.UseVisualStyleBackColor = True
        '
        'PBarFortschritt
        '
        Me.PBarFortschritt.Location = New System.Drawing.Point(12, 25)
        Me.PBarFortschritt.Name = "PBarFortschritt"
        Me.PBarFortschritt.Size = New System.Drawing.Size(339, 14)
        Me.PBarFortschritt.TabIndex = 13
        Me.PBarFortschritt.Visible = False
        '
        'cmdBPAdrDelete
        '
        Me.cmdBPAdrDelete.Location = New System.Drawing.Point(7, 146)
        Me.cmdBPAdrDelete.Name = "cmdBPAdrDelete"
        Me.cmdBPAdrDelete.Size = New System.Drawing.Size(154, 29)
        Me.cmdBPAdrDelete.TabIndex = 14
        Me.cmdBPAdrDelete.Text = "BPAdr löschen"
        Me.cmdBPAdrDelete.UseVisualStyleBackColor = True
        '
        'CmdDeleteCache
        '
        Me.CmdDeleteCache.Location = New System.Drawing.Point(249, 303)
        Me.CmdDeleteCache.Name = "CmdDeleteCache"
        Me.CmdDeleteCache.Size = New System.Drawing.Size(175, 33)
        Me.CmdDeleteCache.TabIndex = 16
        Me.CmdDeleteCache.Text = "Cache leeren"
        Me.CmdDeleteCache.UseVisualStyleBackColor = True
        '
        'CmdGetShopwareVersion
        '
        Me.CmdGetShopwareVersion.Location = New System.Drawing.Point(248, 342)
        Me.CmdGetShopwareVersion.Name = "CmdGetShopwareVersion"
        Me.CmdGetShopwareVersion.Size = New System.Drawing.Size(175, 28)
        Me.CmdGetShopwareVersion.TabIndex = 17
        Me.CmdGetShopwareVersion.Text = "Shopware Version"
        Me.CmdGetShopwareVersion.UseVisualStyleBackColor = True
        '
        'Divider1
        '
        Me.Divider1.Location = New System.Drawing.Point(13, 376)
        Me.Divider1.Name = "Divider1"
        Me.Divider1.Size = New System.Drawing.Size(410, 10)
        Me.Divider1.Style = Divider1Style1
        Me.Divider1.TabIndex = 18
        Me.Divider1.TabStop = False
        '
        'CmdDeleteFTPQueue
        '
        Me.CmdDeleteFTPQueue.Location = New System.Drawing.Point(238, 146)
        Me.CmdDeleteFTPQueue.Name = "CmdDeleteFTPQueue"
        Me.CmdDeleteFTPQueue.Size = New System.Drawing.Size(186, 29)
        Me.CmdDeleteFTPQueue.TabIndex = 19
        Me.CmdDeleteFTPQueue.Text = "FTP Queue leeren"
        Me.CmdDeleteFTPQueue.UseVisualStyleBackColor = True
        '
        'CmdDeleteManufacturer
        '
        Me.CmdDeleteManufacturer.Location = New System.Drawing.Point(238, 181)
        Me.CmdDeleteManufacturer.Name = "CmdDeleteManufacturer"
        Me.CmdDeleteManufacturer.Size = New System.Drawing.Size(186, 27)
        Me.CmdDeleteManufacturer.TabIndex = 20
        Me.CmdDeleteManufacturer.Text = "Hersteller im Shop löschen"
        Me.CmdDeleteManufacturer.UseVisualStyleBackColor = True
        '
        'CmdArtikelÄndern
        '
        Me.CmdArtikelÄndern.Location = New System.Drawing.Point(238, 214)
        Me.CmdArtikelÄndern.Name = "CmdArtikelÄndern"
        Me.CmdArtikelÄndern.Size = New System.Drawing.Size(186, 27)
        Me.CmdArtikelÄndern.TabIndex = 21
        Me.CmdArtikelÄndern.Text = "einige BP Artikel ändern"
        Me.CmdArtikelÄndern.UseVisualStyleBackColor = True
        '
        'CmdDeleteShopartikel
        '
        Me.CmdDeleteShopartikel.Location = New System.Drawing.Point(238, 247)
        Me.CmdDeleteShopartikel.Name = "CmdDeleteShopartikel"
        Me.CmdDeleteShopartikel.Size = New System.Drawing.Size(185, 22)
        Me.CmdDeleteShopartikel.TabIndex = 22
        Me.CmdDeleteShopartikel.Text = "Shopartikel löschen"
        Me.CmdDeleteShopartikel.UseVisualStyleBackColor = True
        '
        'CmdShopAdresseEinlesen
        '
        Me.CmdShopAdresseEinlesen.Location = New System.Drawing.Point(30, 190)
        Me.CmdShopAdresseEinlesen.Name = "CmdShopAdresseEinlesen"
        Me.CmdShopAdresseEinlesen.Size = New System.Drawing.Size(130, 24)
        Me.CmdShopAdresseEinlesen.TabIndex = 23
        Me.CmdShopAdresseEinlesen.Text = "Shopadr einlesen"
        Me.CmdShopAdresseEinlesen.UseVisualStyleBackColor = True
        '
        'Cmd2KatÄndern
        '
        Me.Cmd2KatÄndern.Location = New System.Drawing.Point(335, 108)
        Me.Cmd2KatÄndern.Name = "Cmd2KatÄndern"
        Me.Cmd2KatÄndern.Size = New System.Drawing.Size(103, 32)
        Me.Cmd2KatÄndern.TabIndex = 24
        Me.Cmd2KatÄndern.Text = "2 Kat ändern"
        Me.Cmd2KatÄndern.UseVisualStyleBackColor = True
        '
        'CmdDGVDownloadfüllen
        '
        Me.CmdDGVDownloadfüllen.Location = New System.Drawing.Point(42, 245)
        Me.CmdDGVDownloadfüllen.Name = "CmdDGVDownloadfüllen"
        Me.CmdDGVDownloadfüllen.Size = New System.Drawing.Size(117, 23)
        Me.CmdDGVDownloadfüllen.TabIndex = 25
        Me.CmdDGVDownloadfüllen.Text = "DownloadFüllen"
        Me.CmdDGVDownloadfüllen.UseVisualStyleBackColor = True
        '
        'CmdAusprägungenAnlegen
        '
        Me.CmdAusprägungenAnlegen.Location = New System.Drawing.Point(451, 152)
        Me.CmdAusprägungenAnlegen.Name = "CmdAusprägungenAnlegen"
        Me.CmdAusprägungenAnlegen.Size = New System.Drawing.Size(155, 29)
        Me.CmdAusprägungenAnlegen.TabIndex = 26
        Me.CmdAusprägungenAnlegen.Text = "AusprägungenAnlegen"
        Me.CmdAusprägungenAnlegen.UseVisualStyleBackColor = True
        '
        'CmdVarianteAnlegen
        '
        Me.CmdVarianteAnlegen.Location = New System.Drawing.Point(451, 190)
        Me.CmdVarianteAnlegen.Name = "CmdVarianteAnlegen"
        Me.CmdVarianteAnlegen.Size = New System.Drawing.Size(155, 29)
        Me.CmdVarianteAnlegen.TabIndex = 27
        Me.CmdVarianteAnlegen.Text = "VarianteAnlegen"
        Me.CmdVarianteAnlegen.UseVisualStyleBackColor = True
        '
        'FrmDiagnose
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(655, 606)
        Me.Controls.Add(Me.CmdVarianteAnlegen)
        Me.Controls.Add(Me.CmdAusprägungenAnlegen)
        Me.Controls.Add(Me.CmdDGVDownloadfüllen)
        Me.Controls.Add(Me.Cmd2KatÄndern)
        Me.Controls.Add(Me.CmdShopAdresseEinlesen)
        Me.Controls.Add(Me.CmdDeleteShopartikel)
        Me.Controls.Add(Me.CmdArtikelÄndern)
        Me.Controls.Add(Me.CmdDeleteManufacturer)
        Me.Controls.Add(Me.CmdDeleteFTPQueue)
        Me.Controls.Add(Me.Divider1)
        Me.Controls.Add(Me.CmdGetShopwareVersion)
        Me.Controls.Add(Me.CmdDeleteCache)
        Me.Controls.Add(Me.cmdBPAdrDelete)
        Me.Controls.Add(Me.PBarFortschritt)
        Me.Controls.Add(Me.cmdEXIT)
        Me.Controls.Add(Me.lblHinweis)
        Me.Controls.Add(Me.cmdBPArtKatChange)
        Me.Controls.Add(Me.cmdDBSync)
        Me.Controls.Add(Me.cmdDeleteVorgang)
        Me.Controls.Add(Me.cmdDelete_s_categories)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "FrmDiagnose"
        Me.Text = "Diagnose"
        Me.TopMost = True
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents cmdDelete_s_categories As Button
    Friend WithEvents cmdDeleteVorgang As Button
    Friend WithEvents cmdDBSync As Button
    Friend WithEvents cmdBPArtKatChange As Button
    Friend WithEvents lblHinweis As Label
    Friend WithEvents cmdEXIT As Button
    Friend WithEvents PBarFortschritt As ProgressBar
    Friend WithEvents cmdBPAdrDelete As Button
    Friend WithEvents CmdDeleteCache As Button
    Friend WithEvents CmdGetShopwareVersion As Button
    Friend WithEvents Divider1 As PureComponents.EntrySet.Controls.Divider
    Friend WithEvents CmdDeleteFTPQueue As Button
    Friend WithEvents CmdDeleteManufacturer As Button
    Friend WithEvents CmdArtikelÄndern As Button
    Friend WithEvents CmdDeleteShopartikel As Button
    Friend WithEvents CmdShopAdresseEinlesen As Button
    Friend WithEvents Cmd2KatÄndern As Button
    Friend WithEvents CmdDGVDownloadfüllen As Button
    Friend WithEvents CmdAusprägungenAnlegen As Button
    Friend WithEvents CmdVarianteAnlegen As Button
End Class
