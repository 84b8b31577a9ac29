Partial Class FrmAbgleich
    Inherits System.Windows.Forms.Form

    'HINWEIS: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
    'Das Bearbeiten ist mit dem Windows Form-Designer möglich.  
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FrmAbgleich))
        Me.PanelOben = New System.Windows.Forms.Panel()
        Me.CmdMediaQueue = New System.Windows.Forms.Button()
        Me.CmdAdressdublette = New System.Windows.Forms.Button()
        Me.CmdDBSync = New System.Windows.Forms.Button()
        Me.ChkMediaabarbeiten = New System.Windows.Forms.CheckBox()
        Me.GrpBoxDownload = New System.Windows.Forms.GroupBox()
        Me.CmdDownloadAbbruch = New System.Windows.Forms.Button()
        Me.ChkZeitautomatikDownload = New System.Windows.Forms.CheckBox()
        Me.CmdDownload = New System.Windows.Forms.Button()
        Me.LblFortschritt = New System.Windows.Forms.Label()
        Me.GrpBoxUpload = New System.Windows.Forms.GroupBox()
        Me.CmdUploadAbbruch = New System.Windows.Forms.Button()
        Me.ChkZeitautomatikUpload = New System.Windows.Forms.CheckBox()
        Me.CmdUpload = New System.Windows.Forms.Button()
        Me.CmdDebug = New System.Windows.Forms.Button()
        Me.PBarFortschritt = New System.Windows.Forms.ProgressBar()
        Me.BGWUP_ArtikelKategorien = New System.ComponentModel.BackgroundWorker()
        Me.Menueleiste = New System.Windows.Forms.MenuStrip()
        Me.ToolStripMenuItemSchliessen = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItemFragezeichen = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItemHilfedateiAufrufen = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItemProtokollordnerÖffnen = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItemMaximaleProtokollierung = New System.Windows.Forms.ToolStripMenuItem()
        Me.PanelMenü = New System.Windows.Forms.Panel()
        Me.PanelStatusleiste = New System.Windows.Forms.Panel()
        Me.StatusLeiste = New System.Windows.Forms.StatusStrip()
        Me.Statusleiste_Uhrzeit = New System.Windows.Forms.ToolStripStatusLabel()
        Me.Statusleiste_Webshoplink = New System.Windows.Forms.ToolStripStatusLabel()
        Me.Statusleiste_Trenner1 = New System.Windows.Forms.ToolStripStatusLabel()
        Me.Statusleiste_Shopwareversion = New System.Windows.Forms.ToolStripStatusLabel()
        Me.Statusleiste_Trenner2 = New System.Windows.Forms.ToolStripStatusLabel()
        Me.Statusleiste_Programmversion = New System.Windows.Forms.ToolStripStatusLabel()
        Me.BGWUP_Artikel = New System.ComponentModel.BackgroundWorker()
        Me.BGWDown_VPO = New System.ComponentModel.BackgroundWorker()
        Me.BGWDown_Adresse = New System.ComponentModel.BackgroundWorker()
        Me.SplitContainerDownUp = New System.Windows.Forms.SplitContainer()
        Me.DGVDownload = New System.Windows.Forms.DataGridView()
        Me.DGVDownload_ID = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DGVDownload_Uhrzeit = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DGVDownload_Fehlerstatus = New System.Windows.Forms.DataGridViewImageColumn()
        Me.DGVDownload_Ereignis = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.PanelDgvDownStatusbar = New System.Windows.Forms.Panel()
        Me.LblDGVDown_Statusbar = New System.Windows.Forms.Label()
        Me.PanelDgvDownHeader = New System.Windows.Forms.Panel()
        Me.LblDGVDown_Header = New System.Windows.Forms.Label()
        Me.DGVUpload = New System.Windows.Forms.DataGridView()
        Me.DataGridViewTextBoxColumn1 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn2 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewImageColumn1 = New System.Windows.Forms.DataGridViewImageColumn()
        Me.DataGridViewTextBoxColumn3 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.PanelDgvUpStatusbar = New System.Windows.Forms.Panel()
        Me.LblDGVUp_Statusbar = New System.Windows.Forms.Label()
        Me.PanelDgvUpHeader = New System.Windows.Forms.Panel()
        Me.LblDGVUp_Header = New System.Windows.Forms.Label()
        Me.ImageListDGVFarben = New System.Windows.Forms.ImageList(Me.components)
        Me.BGWStatusUpload = New System.ComponentModel.BackgroundWorker()
        Me.TimerAbgleich = New System.Windows.Forms.Timer(Me.components)
        Me.DataGridViewTextBoxColumn4 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn5 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn6 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.BGWUP_LagerUndUmsatz = New System.ComponentModel.BackgroundWorker()
        Me.BGWUP_Adresse = New System.ComponentModel.BackgroundWorker()
        Me.BGWUP_DokUpload = New System.ComponentModel.BackgroundWorker()
        Me.BGWUP_IndivPreise = New System.ComponentModel.BackgroundWorker()
        Me.PanelOben.SuspendLayout()
        Me.GrpBoxDownload.SuspendLayout()
        Me.GrpBoxUpload.SuspendLayout()
        Me.Menueleiste.SuspendLayout()
        Me.PanelMenü.SuspendLayout()
        Me.PanelStatusleiste.SuspendLayout()
        Me.StatusLeiste.SuspendLayout()
        CType(Me.SplitContainerDownUp, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainerDownUp.Panel1.SuspendLayout()
        Me.SplitContainerDownUp.Panel2.SuspendLayout()
        Me.SplitContainerDownUp.SuspendLayout()
        CType(Me.DGVDownload, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.PanelDgvDownStatusbar.SuspendLayout()
        Me.PanelDgvDownHeader.SuspendLayout()
        CType(Me.DGVUpload, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.PanelDgvUpStatusbar.SuspendLayout()
        Me.PanelDgvUpHeader.SuspendLayout()
        Me.SuspendLayout()
        '
        'PanelOben
        '
        Me.PanelOben.BackColor = System.Drawing.Color.LightSteelBlue
        Me.PanelOben.Controls.Add(Me.CmdMediaQueue)
        Me.PanelOben.Controls.Add(Me.CmdAdressdublette)
        Me.PanelOben.Controls.Add(Me.CmdDBSync)
        Me.PanelOben.Controls.Add(Me.ChkMediaabarbeiten)
        Me.PanelOben.Controls.Add(Me.GrpBoxDownload)
        Me.PanelOben.Controls.Add(Me.LblFortschritt)
        Me.PanelOben.Controls.Add(Me.GrpBoxUpload)
        Me.PanelOben.Controls.Add(Me.PBarFortschritt)
        Me.PanelOben.Dock = System.Windows.Forms.DockStyle.Top
        Me.PanelOben.Location = New System.Drawing.Point(0, 25)
        Me.PanelOben.Name = "PanelOben"
        Me.PanelOben.Size = New System.Drawing.Size(886, 141)
        Me.PanelOben.TabIndex = 0
        '
        'CmdMediaQueue
        '
        Me.CmdMediaQueue.BackColor = System.Drawing.SystemColors.InactiveCaption
        Me.CmdMediaQueue.Enabled = False
        Me.CmdMediaQueue.FlatAppearance.BorderColor = System.Drawing.Color.Black
        Me.CmdMediaQueue.FlatAppearance.BorderSize = 3
        Me.CmdMediaQueue.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CmdMediaQueue.Location = New System.Drawing.Point(684, 63)
        Me.CmdMediaQueue.Name = "CmdMediaQueue"
        Me.CmdMediaQueue.Size = New System.Drawing.Size(195, 32)
        Me.CmdMediaQueue.TabIndex = 19
        Me.CmdMediaQueue.Text = "Uploaddateien: ---"
        Me.CmdMediaQueue.UseVisualStyleBackColor = True
        '
        'CmdAdressdublette
        '
        Me.CmdAdressdublette.BackColor = System.Drawing.SystemColors.InactiveCaption
        Me.CmdAdressdublette.Enabled = False
        Me.CmdAdressdublette.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CmdAdressdublette.Location = New System.Drawing.Point(12, 103)
        Me.CmdAdressdublette.Name = "CmdAdressdublette"
        Me.CmdAdressdublette.Size = New System.Drawing.Size(330, 32)
        Me.CmdAdressdublette.TabIndex = 18
        Me.CmdAdressdublette.Text = "Dublette"
        Me.CmdAdressdublette.UseVisualStyleBackColor = False
        '
        'CmdDBSync
        '
        Me.CmdDBSync.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.CmdDBSync.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CmdDBSync.Location = New System.Drawing.Point(684, 103)
        Me.CmdDBSync.Name = "CmdDBSync"
        Me.CmdDBSync.Size = New System.Drawing.Size(195, 32)
        Me.CmdDBSync.TabIndex = 14
        Me.CmdDBSync.Text = "DBSync"
        Me.CmdDBSync.UseVisualStyleBackColor = False
        '
        'ChkMediaabarbeiten
        '
        Me.ChkMediaabarbeiten.AutoSize = True
        Me.ChkMediaabarbeiten.Location = New System.Drawing.Point(684, 7)
        Me.ChkMediaabarbeiten.Name = "ChkMediaabarbeiten"
        Me.ChkMediaabarbeiten.Size = New System.Drawing.Size(183, 17)
        Me.ChkMediaabarbeiten.TabIndex = 17
        Me.ChkMediaabarbeiten.Text = "Media Warteschlange abarbeiten"
        Me.ChkMediaabarbeiten.UseVisualStyleBackColor = True
        '
        'GrpBoxDownload
        '
        Me.GrpBoxDownload.Controls.Add(Me.CmdDownloadAbbruch)
        Me.GrpBoxDownload.Controls.Add(Me.ChkZeitautomatikDownload)
        Me.GrpBoxDownload.Controls.Add(Me.CmdDownload)
        Me.GrpBoxDownload.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GrpBoxDownload.ForeColor = System.Drawing.Color.Black
        Me.GrpBoxDownload.Location = New System.Drawing.Point(12, 7)
        Me.GrpBoxDownload.Name = "GrpBoxDownload"
        Me.GrpBoxDownload.Size = New System.Drawing.Size(330, 90)
        Me.GrpBoxDownload.TabIndex = 16
        Me.GrpBoxDownload.TabStop = False
        Me.GrpBoxDownload.Text = "Down: Bestellungen"
        '
        'CmdDownloadAbbruch
        '
        Me.CmdDownloadAbbruch.Enabled = False
        Me.CmdDownloadAbbruch.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CmdDownloadAbbruch.ForeColor = System.Drawing.Color.Black
        Me.CmdDownloadAbbruch.Image = My.Resources.Resources.abbruch_klein
        Me.CmdDownloadAbbruch.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.CmdDownloadAbbruch.Location = New System.Drawing.Point(127, 26)
        Me.CmdDownloadAbbruch.Name = "CmdDownloadAbbruch"
        Me.CmdDownloadAbbruch.Size = New System.Drawing.Size(115, 24)
        Me.CmdDownloadAbbruch.TabIndex = 6
        Me.CmdDownloadAbbruch.Text = "Abbruch"
        Me.CmdDownloadAbbruch.UseVisualStyleBackColor = True
        '
        'ChkZeitautomatikDownload
        '
        Me.ChkZeitautomatikDownload.FlatAppearance.BorderColor = System.Drawing.Color.Silver
        Me.ChkZeitautomatikDownload.FlatAppearance.BorderSize = 3
        Me.ChkZeitautomatikDownload.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ChkZeitautomatikDownload.ForeColor = System.Drawing.Color.Black
        Me.ChkZeitautomatikDownload.Location = New System.Drawing.Point(6, 60)
        Me.ChkZeitautomatikDownload.Name = "ChkZeitautomatikDownload"
        Me.ChkZeitautomatikDownload.Size = New System.Drawing.Size(318, 18)
        Me.ChkZeitautomatikDownload.TabIndex = 1
        Me.ChkZeitautomatikDownload.Text = "Zeitautomatik deaktiviert."
        Me.ChkZeitautomatikDownload.UseVisualStyleBackColor = True
        '
        'CmdDownload
        '
        Me.CmdDownload.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CmdDownload.ForeColor = System.Drawing.Color.Black
        Me.CmdDownload.Image = My.Resources.Resources.accept
        Me.CmdDownload.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.CmdDownload.Location = New System.Drawing.Point(6, 26)
        Me.CmdDownload.Name = "CmdDownload"
        Me.CmdDownload.Size = New System.Drawing.Size(115, 24)
        Me.CmdDownload.TabIndex = 0
        Me.CmdDownload.Text = "jetzt abgleichen..."
        Me.CmdDownload.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.CmdDownload.UseVisualStyleBackColor = True
        '
        'LblFortschritt
        '
        Me.LblFortschritt.BackColor = System.Drawing.Color.LightSteelBlue
        Me.LblFortschritt.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LblFortschritt.ForeColor = System.Drawing.Color.Black
        Me.LblFortschritt.Location = New System.Drawing.Point(345, 100)
        Me.LblFortschritt.Name = "LblFortschritt"
        Me.LblFortschritt.Size = New System.Drawing.Size(333, 17)
        Me.LblFortschritt.TabIndex = 4
        Me.LblFortschritt.Text = "Fortschritt"
        Me.LblFortschritt.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'GrpBoxUpload
        '
        Me.GrpBoxUpload.Controls.Add(Me.CmdUploadAbbruch)
        Me.GrpBoxUpload.Controls.Add(Me.ChkZeitautomatikUpload)
        Me.GrpBoxUpload.Controls.Add(Me.CmdUpload)
        Me.GrpBoxUpload.Controls.Add(Me.CmdDebug)
        Me.GrpBoxUpload.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GrpBoxUpload.ForeColor = System.Drawing.Color.Black
        Me.GrpBoxUpload.Location = New System.Drawing.Point(348, 7)
        Me.GrpBoxUpload.Name = "GrpBoxUpload"
        Me.GrpBoxUpload.Size = New System.Drawing.Size(330, 90)
        Me.GrpBoxUpload.TabIndex = 15
        Me.GrpBoxUpload.TabStop = False
        Me.GrpBoxUpload.Text = "Up: Artikel + Kategorien"
        '
        'CmdUploadAbbruch
        '
        Me.CmdUploadAbbruch.Enabled = False
        Me.CmdUploadAbbruch.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CmdUploadAbbruch.ForeColor = System.Drawing.Color.Black
        Me.CmdUploadAbbruch.Image = My.Resources.Resources.abbruch_klein
        Me.CmdUploadAbbruch.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.CmdUploadAbbruch.Location = New System.Drawing.Point(127, 26)
        Me.CmdUploadAbbruch.Name = "CmdUploadAbbruch"
        Me.CmdUploadAbbruch.Size = New System.Drawing.Size(115, 24)
        Me.CmdUploadAbbruch.TabIndex = 5
        Me.CmdUploadAbbruch.Text = "Abbruch"
        Me.CmdUploadAbbruch.UseVisualStyleBackColor = True
        '
        'ChkZeitautomatikUpload
        '
        Me.ChkZeitautomatikUpload.FlatAppearance.BorderColor = System.Drawing.Color.Silver
        Me.ChkZeitautomatikUpload.FlatAppearance.BorderSize = 3
        Me.ChkZeitautomatikUpload.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ChkZeitautomatikUpload.ForeColor = System.Drawing.Color.Black
        Me.ChkZeitautomatikUpload.Location = New System.Drawing.Point(6, 60)
        Me.ChkZeitautomatikUpload.Name = "ChkZeitautomatikUpload"
        Me.ChkZeitautomatikUpload.Size = New System.Drawing.Size(318, 18)
        Me.ChkZeitautomatikUpload.TabIndex = 1
        Me.ChkZeitautomatikUpload.Text = "Zeitautomatik deaktiviert."
        Me.ChkZeitautomatikUpload.UseVisualStyleBackColor = True
        '
        'CmdUpload
        '
        Me.CmdUpload.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CmdUpload.ForeColor = System.Drawing.Color.Black
        Me.CmdUpload.Image = My.Resources.Resources.accept
        Me.CmdUpload.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.CmdUpload.Location = New System.Drawing.Point(6, 26)
        Me.CmdUpload.Name = "CmdUpload"
        Me.CmdUpload.Size = New System.Drawing.Size(115, 24)
        Me.CmdUpload.TabIndex = 0
        Me.CmdUpload.Text = "jetzt abgleichen..."
        Me.CmdUpload.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.CmdUpload.UseVisualStyleBackColor = True
        '
        'CmdDebug
        '
        Me.CmdDebug.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CmdDebug.Location = New System.Drawing.Point(274, 27)
        Me.CmdDebug.Name = "CmdDebug"
        Me.CmdDebug.Size = New System.Drawing.Size(50, 27)
        Me.CmdDebug.TabIndex = 1
        Me.CmdDebug.Text = "Dbg"
        Me.CmdDebug.UseVisualStyleBackColor = True
        Me.CmdDebug.Visible = False
        '
        'PBarFortschritt
        '
        Me.PBarFortschritt.Location = New System.Drawing.Point(347, 118)
        Me.PBarFortschritt.Name = "PBarFortschritt"
        Me.PBarFortschritt.Size = New System.Drawing.Size(331, 17)
        Me.PBarFortschritt.TabIndex = 2
        '
        'BGWUP_ArtikelKategorien
        '
        Me.BGWUP_ArtikelKategorien.WorkerReportsProgress = True
        Me.BGWUP_ArtikelKategorien.WorkerSupportsCancellation = True
        '
        'Menueleiste
        '
        Me.Menueleiste.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Menueleiste.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripMenuItemSchliessen, Me.ToolStripMenuItemFragezeichen})
        Me.Menueleiste.Location = New System.Drawing.Point(0, 0)
        Me.Menueleiste.Name = "Menueleiste"
        Me.Menueleiste.Size = New System.Drawing.Size(886, 25)
        Me.Menueleiste.TabIndex = 3
        Me.Menueleiste.Text = "MenuStrip1"
        '
        'ToolStripMenuItemSchliessen
        '
        Me.ToolStripMenuItemSchliessen.Image = My.Resources.Resources.Door
        Me.ToolStripMenuItemSchliessen.MergeAction = System.Windows.Forms.MergeAction.MatchOnly
        Me.ToolStripMenuItemSchliessen.Name = "ToolStripMenuItemSchliessen"
        Me.ToolStripMenuItemSchliessen.Size = New System.Drawing.Size(89, 21)
        Me.ToolStripMenuItemSchliessen.Text = "&Schliessen"
        '
        'ToolStripMenuItemFragezeichen
        '
        Me.ToolStripMenuItemFragezeichen.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripMenuItemHilfedateiAufrufen, Me.ToolStripMenuItemProtokollordnerÖffnen, Me.ToolStripMenuItemMaximaleProtokollierung})
        Me.ToolStripMenuItemFragezeichen.MergeAction = System.Windows.Forms.MergeAction.MatchOnly
        Me.ToolStripMenuItemFragezeichen.Name = "ToolStripMenuItemFragezeichen"
        Me.ToolStripMenuItemFragezeichen.Size = New System.Drawing.Size(24, 21)
        Me.ToolStripMenuItemFragezeichen.Text = "&?"
        '
        'ToolStripMenuItemHilfedateiAufrufen
        '
        Me.ToolStripMenuItemHilfedateiAufrufen.Image = My.Resources.Resources.help16
        Me.ToolStripMenuItemHilfedateiAufrufen.MergeAction = System.Windows.Forms.MergeAction.MatchOnly
        Me.ToolStripMenuItemHilfedateiAufrufen.Name = "ToolStripMenuItemHilfedateiAufrufen"
        Me.ToolStripMenuItemHilfedateiAufrufen.Size = New System.Drawing.Size(211, 22)
        Me.ToolStripMenuItemHilfedateiAufrufen.Text = "&Hilfedatei aufrufen"
        '
        'ToolStripMenuItemProtokollordnerÖffnen
        '
        Me.ToolStripMenuItemProtokollordnerÖffnen.Image = My.Resources.Resources.folder_star
        Me.ToolStripMenuItemProtokollordnerÖffnen.MergeAction = System.Windows.Forms.MergeAction.MatchOnly
        Me.ToolStripMenuItemProtokollordnerÖffnen.Name = "ToolStripMenuItemProtokollordnerÖffnen"
        Me.ToolStripMenuItemProtokollordnerÖffnen.Size = New System.Drawing.Size(211, 22)
        Me.ToolStripMenuItemProtokollordnerÖffnen.Text = "&Protokollordner öffnen..."
        '
        'ToolStripMenuItemMaximaleProtokollierung
        '
        Me.ToolStripMenuItemMaximaleProtokollierung.CheckOnClick = True
        Me.ToolStripMenuItemMaximaleProtokollierung.Name = "ToolStripMenuItemMaximaleProtokollierung"
        Me.ToolStripMenuItemMaximaleProtokollierung.Size = New System.Drawing.Size(211, 22)
        Me.ToolStripMenuItemMaximaleProtokollierung.Text = "maximale Protokollierung"
        '
        'PanelMenü
        '
        Me.PanelMenü.Controls.Add(Me.Menueleiste)
        Me.PanelMenü.Dock = System.Windows.Forms.DockStyle.Top
        Me.PanelMenü.Location = New System.Drawing.Point(0, 0)
        Me.PanelMenü.Name = "PanelMenü"
        Me.PanelMenü.Size = New System.Drawing.Size(886, 25)
        Me.PanelMenü.TabIndex = 0
        '
        'PanelStatusleiste
        '
        Me.PanelStatusleiste.Controls.Add(Me.StatusLeiste)
        Me.PanelStatusleiste.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.PanelStatusleiste.Location = New System.Drawing.Point(0, 503)
        Me.PanelStatusleiste.Name = "PanelStatusleiste"
        Me.PanelStatusleiste.Size = New System.Drawing.Size(886, 29)
        Me.PanelStatusleiste.TabIndex = 1
        '
        'StatusLeiste
        '
        Me.StatusLeiste.BackColor = System.Drawing.SystemColors.ActiveCaption
        Me.StatusLeiste.Dock = System.Windows.Forms.DockStyle.Fill
        Me.StatusLeiste.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.Statusleiste_Uhrzeit, Me.Statusleiste_Webshoplink, Me.Statusleiste_Trenner1, Me.Statusleiste_Shopwareversion, Me.Statusleiste_Trenner2, Me.Statusleiste_Programmversion})
        Me.StatusLeiste.Location = New System.Drawing.Point(0, 0)
        Me.StatusLeiste.Name = "StatusLeiste"
        Me.StatusLeiste.Size = New System.Drawing.Size(886, 29)
        Me.StatusLeiste.TabIndex = 0
        Me.StatusLeiste.Text = "StatusStrip1"
        '
        'Statusleiste_Uhrzeit
        '
        Me.Statusleiste_Uhrzeit.Image = My.Resources.Resources.time
        Me.Statusleiste_Uhrzeit.Name = "Statusleiste_Uhrzeit"
        Me.Statusleiste_Uhrzeit.Size = New System.Drawing.Size(60, 24)
        Me.Statusleiste_Uhrzeit.Text = "Uhrzeit"
        '
        'Statusleiste_Webshoplink
        '
        Me.Statusleiste_Webshoplink.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Underline, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Statusleiste_Webshoplink.ForeColor = System.Drawing.Color.Blue
        Me.Statusleiste_Webshoplink.Image = My.Resources.Resources.world
        Me.Statusleiste_Webshoplink.Name = "Statusleiste_Webshoplink"
        Me.Statusleiste_Webshoplink.Size = New System.Drawing.Size(156, 24)
        Me.Statusleiste_Webshoplink.Text = "Statusleiste_Webshoplink"
        Me.Statusleiste_Webshoplink.Visible = False
        '
        'Statusleiste_Trenner1
        '
        Me.Statusleiste_Trenner1.Name = "Statusleiste_Trenner1"
        Me.Statusleiste_Trenner1.Size = New System.Drawing.Size(16, 24)
        Me.Statusleiste_Trenner1.Text = "   "
        '
        'Statusleiste_Shopwareversion
        '
        Me.Statusleiste_Shopwareversion.Image = My.Resources.Resources.Shopwarelogo15x15
        Me.Statusleiste_Shopwareversion.Name = "Statusleiste_Shopwareversion"
        Me.Statusleiste_Shopwareversion.Size = New System.Drawing.Size(177, 24)
        Me.Statusleiste_Shopwareversion.Text = "Statusleiste_Shopwareversion"
        Me.Statusleiste_Shopwareversion.Visible = False
        '
        'Statusleiste_Trenner2
        '
        Me.Statusleiste_Trenner2.Name = "Statusleiste_Trenner2"
        Me.Statusleiste_Trenner2.Size = New System.Drawing.Size(16, 24)
        Me.Statusleiste_Trenner2.Text = "   "
        '
        'Statusleiste_Programmversion
        '
        Me.Statusleiste_Programmversion.Image = My.Resources.Resources.CS_Blanko_Logo_klein
        Me.Statusleiste_Programmversion.Name = "Statusleiste_Programmversion"
        Me.Statusleiste_Programmversion.Size = New System.Drawing.Size(214, 24)
        Me.Statusleiste_Programmversion.Text = "ShopConnectFlex Programmversion"
        Me.Statusleiste_Programmversion.Visible = False
        '
        'BGWUP_Artikel
        '
        Me.BGWUP_Artikel.WorkerReportsProgress = True
        Me.BGWUP_Artikel.WorkerSupportsCancellation = True
        '
        'BGWDown_VPO
        '
        Me.BGWDown_VPO.WorkerReportsProgress = True
        Me.BGWDown_VPO.WorkerSupportsCancellation = True
        '
        'BGWDown_Adresse
        '
        Me.BGWDown_Adresse.WorkerReportsProgress = True
        Me.BGWDown_Adresse.WorkerSupportsCancellation = True
        '
        'SplitContainerDownUp
        '
        Me.SplitContainerDownUp.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainerDownUp.Location = New System.Drawing.Point(0, 166)
        Me.SplitContainerDownUp.Name = "SplitContainerDownUp"
        '
        'SplitContainerDownUp.Panel1
        '
        Me.SplitContainerDownUp.Panel1.Controls.Add(Me.DGVDownload)
        Me.SplitContainerDownUp.Panel1.Controls.Add(Me.PanelDgvDownStatusbar)
        Me.SplitContainerDownUp.Panel1.Controls.Add(Me.PanelDgvDownHeader)
        '
        'SplitContainerDownUp.Panel2
        '
        Me.SplitContainerDownUp.Panel2.Controls.Add(Me.DGVUpload)
        Me.SplitContainerDownUp.Panel2.Controls.Add(Me.PanelDgvUpStatusbar)
        Me.SplitContainerDownUp.Panel2.Controls.Add(Me.PanelDgvUpHeader)
        Me.SplitContainerDownUp.Size = New System.Drawing.Size(886, 337)
        Me.SplitContainerDownUp.SplitterDistance = 401
        Me.SplitContainerDownUp.TabIndex = 4
        '
        'DGVDownload
        '
        Me.DGVDownload.AllowUserToAddRows = False
        Me.DGVDownload.AllowUserToDeleteRows = False
        Me.DGVDownload.AllowUserToResizeRows = False
        Me.DGVDownload.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.AllCells
        Me.DGVDownload.AutoSizeRowsMode = System.Windows.Forms.DataGridViewAutoSizeRowsMode.AllCells
        Me.DGVDownload.ClipboardCopyMode = System.Windows.Forms.DataGridViewClipboardCopyMode.Disable
        Me.DGVDownload.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.DisableResizing
        Me.DGVDownload.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.DGVDownload_ID, Me.DGVDownload_Uhrzeit, Me.DGVDownload_Fehlerstatus, Me.DGVDownload_Ereignis})
        Me.DGVDownload.Dock = System.Windows.Forms.DockStyle.Fill
        Me.DGVDownload.Location = New System.Drawing.Point(0, 24)
        Me.DGVDownload.Name = "DGVDownload"
        Me.DGVDownload.ReadOnly = True
        Me.DGVDownload.RowHeadersVisible = False
        Me.DGVDownload.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.DGVDownload.Size = New System.Drawing.Size(401, 289)
        Me.DGVDownload.TabIndex = 5
        '
        'DGVDownload_ID
        '
        Me.DGVDownload_ID.HeaderText = "ID"
        Me.DGVDownload_ID.Name = "DGVDownload_ID"
        Me.DGVDownload_ID.ReadOnly = True
        Me.DGVDownload_ID.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Programmatic
        Me.DGVDownload_ID.Width = 43
        '
        'DGVDownload_Uhrzeit
        '
        Me.DGVDownload_Uhrzeit.HeaderText = "Uhrzeit"
        Me.DGVDownload_Uhrzeit.Name = "DGVDownload_Uhrzeit"
        Me.DGVDownload_Uhrzeit.ReadOnly = True
        Me.DGVDownload_Uhrzeit.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.DGVDownload_Uhrzeit.Width = 46
        '
        'DGVDownload_Fehlerstatus
        '
        Me.DGVDownload_Fehlerstatus.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.DGVDownload_Fehlerstatus.HeaderText = ""
        Me.DGVDownload_Fehlerstatus.Name = "DGVDownload_Fehlerstatus"
        Me.DGVDownload_Fehlerstatus.ReadOnly = True
        Me.DGVDownload_Fehlerstatus.Width = 20
        '
        'DGVDownload_Ereignis
        '
        Me.DGVDownload_Ereignis.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.DGVDownload_Ereignis.HeaderText = "Ereignis"
        Me.DGVDownload_Ereignis.Name = "DGVDownload_Ereignis"
        Me.DGVDownload_Ereignis.ReadOnly = True
        Me.DGVDownload_Ereignis.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'PanelDgvDownStatusbar
        '
        Me.PanelDgvDownStatusbar.BackColor = System.Drawing.Color.SteelBlue
        Me.PanelDgvDownStatusbar.Controls.Add(Me.LblDGVDown_Statusbar)
        Me.PanelDgvDownStatusbar.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.PanelDgvDownStatusbar.Location = New System.Drawing.Point(0, 313)
        Me.PanelDgvDownStatusbar.Name = "PanelDgvDownStatusbar"
        Me.PanelDgvDownStatusbar.Size = New System.Drawing.Size(401, 24)
        Me.PanelDgvDownStatusbar.TabIndex = 7
        '
        'LblDGVDown_Statusbar
        '
        Me.LblDGVDown_Statusbar.AutoSize = True
        Me.LblDGVDown_Statusbar.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LblDGVDown_Statusbar.ForeColor = System.Drawing.Color.White
        Me.LblDGVDown_Statusbar.Location = New System.Drawing.Point(15, 5)
        Me.LblDGVDown_Statusbar.Name = "LblDGVDown_Statusbar"
        Me.LblDGVDown_Statusbar.Size = New System.Drawing.Size(129, 13)
        Me.LblDGVDown_Statusbar.TabIndex = 0
        Me.LblDGVDown_Statusbar.Text = "Statusbar - Download"
        '
        'PanelDgvDownHeader
        '
        Me.PanelDgvDownHeader.BackColor = System.Drawing.Color.SteelBlue
        Me.PanelDgvDownHeader.Controls.Add(Me.LblDGVDown_Header)
        Me.PanelDgvDownHeader.Dock = System.Windows.Forms.DockStyle.Top
        Me.PanelDgvDownHeader.Location = New System.Drawing.Point(0, 0)
        Me.PanelDgvDownHeader.Name = "PanelDgvDownHeader"
        Me.PanelDgvDownHeader.Size = New System.Drawing.Size(401, 24)
        Me.PanelDgvDownHeader.TabIndex = 6
        '
        'LblDGVDown_Header
        '
        Me.LblDGVDown_Header.AutoSize = True
        Me.LblDGVDown_Header.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LblDGVDown_Header.ForeColor = System.Drawing.Color.White
        Me.LblDGVDown_Header.Location = New System.Drawing.Point(15, 5)
        Me.LblDGVDown_Header.Name = "LblDGVDown_Header"
        Me.LblDGVDown_Header.Size = New System.Drawing.Size(245, 13)
        Me.LblDGVDown_Header.TabIndex = 0
        Me.LblDGVDown_Header.Text = "Downloadstatus: Adressen + Bestellungen"
        '
        'DGVUpload
        '
        Me.DGVUpload.AllowUserToAddRows = False
        Me.DGVUpload.AllowUserToDeleteRows = False
        Me.DGVUpload.AllowUserToResizeRows = False
        Me.DGVUpload.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.AllCells
        Me.DGVUpload.AutoSizeRowsMode = System.Windows.Forms.DataGridViewAutoSizeRowsMode.AllCells
        Me.DGVUpload.ClipboardCopyMode = System.Windows.Forms.DataGridViewClipboardCopyMode.Disable
        Me.DGVUpload.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.DisableResizing
        Me.DGVUpload.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.DataGridViewTextBoxColumn1, Me.DataGridViewTextBoxColumn2, Me.DataGridViewImageColumn1, Me.DataGridViewTextBoxColumn3})
        Me.DGVUpload.Dock = System.Windows.Forms.DockStyle.Fill
        Me.DGVUpload.Location = New System.Drawing.Point(0, 24)
        Me.DGVUpload.Name = "DGVUpload"
        Me.DGVUpload.ReadOnly = True
        Me.DGVUpload.RowHeadersVisible = False
        Me.DGVUpload.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.DGVUpload.Size = New System.Drawing.Size(481, 289)
        Me.DGVUpload.TabIndex = 9
        '
        'DataGridViewTextBoxColumn1
        '
        Me.DataGridViewTextBoxColumn1.HeaderText = "ID"
        Me.DataGridViewTextBoxColumn1.Name = "DataGridViewTextBoxColumn1"
        Me.DataGridViewTextBoxColumn1.ReadOnly = True
        Me.DataGridViewTextBoxColumn1.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Programmatic
        Me.DataGridViewTextBoxColumn1.Width = 43
        '
        'DataGridViewTextBoxColumn2
        '
        Me.DataGridViewTextBoxColumn2.HeaderText = "Uhrzeit"
        Me.DataGridViewTextBoxColumn2.Name = "DataGridViewTextBoxColumn2"
        Me.DataGridViewTextBoxColumn2.ReadOnly = True
        Me.DataGridViewTextBoxColumn2.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.DataGridViewTextBoxColumn2.Width = 46
        '
        'DataGridViewImageColumn1
        '
        Me.DataGridViewImageColumn1.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.DataGridViewImageColumn1.HeaderText = ""
        Me.DataGridViewImageColumn1.Name = "DataGridViewImageColumn1"
        Me.DataGridViewImageColumn1.ReadOnly = True
        Me.DataGridViewImageColumn1.Width = 20
        '
        'DataGridViewTextBoxColumn3
        '
        Me.DataGridViewTextBoxColumn3.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.DataGridViewTextBoxColumn3.HeaderText = "Ereignis"
        Me.DataGridViewTextBoxColumn3.Name = "DataGridViewTextBoxColumn3"
        Me.DataGridViewTextBoxColumn3.ReadOnly = True
        Me.DataGridViewTextBoxColumn3.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'PanelDgvUpStatusbar
        '
        Me.PanelDgvUpStatusbar.BackColor = System.Drawing.Color.SteelBlue
        Me.PanelDgvUpStatusbar.Controls.Add(Me.LblDGVUp_Statusbar)
        Me.PanelDgvUpStatusbar.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.PanelDgvUpStatusbar.Location = New System.Drawing.Point(0, 313)
        Me.PanelDgvUpStatusbar.Name = "PanelDgvUpStatusbar"
        Me.PanelDgvUpStatusbar.Size = New System.Drawing.Size(481, 24)
        Me.PanelDgvUpStatusbar.TabIndex = 8
        '
        'LblDGVUp_Statusbar
        '
        Me.LblDGVUp_Statusbar.AutoSize = True
        Me.LblDGVUp_Statusbar.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LblDGVUp_Statusbar.ForeColor = System.Drawing.Color.White
        Me.LblDGVUp_Statusbar.Location = New System.Drawing.Point(15, 5)
        Me.LblDGVUp_Statusbar.Name = "LblDGVUp_Statusbar"
        Me.LblDGVUp_Statusbar.Size = New System.Drawing.Size(113, 13)
        Me.LblDGVUp_Statusbar.TabIndex = 0
        Me.LblDGVUp_Statusbar.Text = "Statusbar - Upload"
        '
        'PanelDgvUpHeader
        '
        Me.PanelDgvUpHeader.BackColor = System.Drawing.Color.SteelBlue
        Me.PanelDgvUpHeader.Controls.Add(Me.LblDGVUp_Header)
        Me.PanelDgvUpHeader.Dock = System.Windows.Forms.DockStyle.Top
        Me.PanelDgvUpHeader.Location = New System.Drawing.Point(0, 0)
        Me.PanelDgvUpHeader.Name = "PanelDgvUpHeader"
        Me.PanelDgvUpHeader.Size = New System.Drawing.Size(481, 24)
        Me.PanelDgvUpHeader.TabIndex = 7
        '
        'LblDGVUp_Header
        '
        Me.LblDGVUp_Header.AutoSize = True
        Me.LblDGVUp_Header.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LblDGVUp_Header.ForeColor = System.Drawing.Color.White
        Me.LblDGVUp_Header.Location = New System.Drawing.Point(15, 5)
        Me.LblDGVUp_Header.Name = "LblDGVUp_Header"
        Me.LblDGVUp_Header.Size = New System.Drawing.Size(125, 13)
        Me.LblDGVUp_Header.TabIndex = 0
        Me.LblDGVUp_Header.Text = "Uploadstatus: Artikel"
        '
        'ImageListDGVFarben
        '
        Me.ImageListDGVFarben.ImageStream = CType(resources.GetObject("ImageListDGVFarben.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageListDGVFarben.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageListDGVFarben.Images.SetKeyName(0, "Farbkugel_weiss.png")
        Me.ImageListDGVFarben.Images.SetKeyName(1, "Farbkugel_hellgrün.png")
        Me.ImageListDGVFarben.Images.SetKeyName(2, "Farbkugel_grün.png")
        Me.ImageListDGVFarben.Images.SetKeyName(3, "Farbkugel_hellgelb.png")
        Me.ImageListDGVFarben.Images.SetKeyName(4, "Farbkugel_gelb.png")
        Me.ImageListDGVFarben.Images.SetKeyName(5, "Farbkugel_hellrot.png")
        Me.ImageListDGVFarben.Images.SetKeyName(6, "Farbkugel_rot.png")
        '
        'BGWStatusUpload
        '
        Me.BGWStatusUpload.WorkerReportsProgress = True
        Me.BGWStatusUpload.WorkerSupportsCancellation = True
        '
        'TimerAbgleich
        '
        Me.TimerAbgleich.Enabled = True
        Me.TimerAbgleich.Interval = 1000
        '
        'DataGridViewTextBoxColumn4
        '
        Me.DataGridViewTextBoxColumn4.HeaderText = "ID"
        Me.DataGridViewTextBoxColumn4.Name = "DataGridViewTextBoxColumn4"
        Me.DataGridViewTextBoxColumn4.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Programmatic
        Me.DataGridViewTextBoxColumn4.Width = 43
        '
        'DataGridViewTextBoxColumn5
        '
        Me.DataGridViewTextBoxColumn5.HeaderText = "Uhrzeit"
        Me.DataGridViewTextBoxColumn5.Name = "DataGridViewTextBoxColumn5"
        Me.DataGridViewTextBoxColumn5.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.DataGridViewTextBoxColumn5.Width = 46
        '
        'DataGridViewTextBoxColumn6
        '
        Me.DataGridViewTextBoxColumn6.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.DataGridViewTextBoxColumn6.HeaderText = "Ereignis"
        Me.DataGridViewTextBoxColumn6.Name = "DataGridViewTextBoxColumn6"
        Me.DataGridViewTextBoxColumn6.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'BGWUP_LagerUndUmsatz
        '
        Me.BGWUP_LagerUndUmsatz.WorkerReportsProgress = True
        Me.BGWUP_LagerUndUmsatz.WorkerSupportsCancellation = True
        '
        'BGWUP_Adresse
        '
        Me.BGWUP_Adresse.WorkerReportsProgress = True
        Me.BGWUP_Adresse.WorkerSupportsCancellation = True
        '
        'BGWUP_DokUpload
        '
        Me.BGWUP_DokUpload.WorkerReportsProgress = True
        Me.BGWUP_DokUpload.WorkerSupportsCancellation = True
        '
        'BGWUP_IndivPreise
        '
        Me.BGWUP_IndivPreise.WorkerReportsProgress = True
        Me.BGWUP_IndivPreise.WorkerSupportsCancellation = True
        '
        'FrmAbgleich
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(886, 532)
        Me.Controls.Add(Me.SplitContainerDownUp)
        Me.Controls.Add(Me.PanelStatusleiste)
        Me.Controls.Add(Me.PanelOben)
        Me.Controls.Add(Me.PanelMenü)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "FrmAbgleich"
        Me.Text = " "
        Me.PanelOben.ResumeLayout(False)
        Me.PanelOben.PerformLayout()
        Me.GrpBoxDownload.ResumeLayout(False)
        Me.GrpBoxUpload.ResumeLayout(False)
        Me.Menueleiste.ResumeLayout(False)
        Me.Menueleiste.PerformLayout()
        Me.PanelMenü.ResumeLayout(False)
        Me.PanelMenü.PerformLayout()
        Me.PanelStatusleiste.ResumeLayout(False)
        Me.PanelStatusleiste.PerformLayout()
        Me.StatusLeiste.ResumeLayout(False)
        Me.StatusLeiste.PerformLayout()
        Me.SplitContainerDownUp.Panel1.ResumeLayout(False)
        Me.SplitContainerDownUp.Panel2.ResumeLayout(False)
        CType(Me.SplitContainerDownUp, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainerDownUp.ResumeLayout(False)
        CType(Me.DGVDownload, System.ComponentModel.ISupportInitialize).EndInit()
        Me.PanelDgvDownStatusbar.ResumeLayout(False)
        Me.PanelDgvDownStatusbar.PerformLayout()
        Me.PanelDgvDownHeader.ResumeLayout(False)
        Me.PanelDgvDownHeader.PerformLayout()
        CType(Me.DGVUpload, System.ComponentModel.ISupportInitialize).EndInit()
        Me.PanelDgvUpStatusbar.ResumeLayout(False)
        Me.PanelDgvUpStatusbar.PerformLayout()
        Me.PanelDgvUpHeader.ResumeLayout(False)
        Me.PanelDgvUpHeader.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

End Class
