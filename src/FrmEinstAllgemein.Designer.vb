<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmEinstAllgemein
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
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FrmEinstAllgemein))
        Dim ActionScreenTip1 As PureComponents.ActionSet.Controls.ActionScreenTip = New PureComponents.ActionSet.Controls.ActionScreenTip()
        Dim TreeNode22 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Shopware MySQL", 0, 0)
        Dim TreeNode23 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("eMail", 1, 1)
        Dim TreeNode24 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("büro+ Felder", 2, 2)
        Dim TreeNode25 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Allgemein", 3, 3)
        Dim TreeNode26 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Kategorien", 4, 4)
        Dim ActionScreenTip2 As PureComponents.ActionSet.Controls.ActionScreenTip = New PureComponents.ActionSet.Controls.ActionScreenTip()
        Dim TreeNode27 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Allgemein", 0, 0)
        Dim TreeNode28 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Enterprise", 1, 1)
        Dim TreeNode29 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Allgemein", 0, 0)
        Dim TreeNode30 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Shopware to büro+", 4, 4)
        Dim TreeNode31 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("büro+ to Shopware", 5, 5)
        Dim TreeNode32 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Adresse", 2, 2, New System.Windows.Forms.TreeNode() {TreeNode29, TreeNode30, TreeNode31})
        Dim TreeNode33 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Allgemein", 0, 0)
        Dim TreeNode34 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Artikel", 7, 7)
        Dim TreeNode35 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Artikel Sprache", 7, 7)
        Dim TreeNode36 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Staffelpreise", 8, 8)
        Dim TreeNode37 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Zubehör", 9, 9)
        Dim TreeNode38 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Artikel", 6, 6, New System.Windows.Forms.TreeNode() {TreeNode33, TreeNode34, TreeNode35, TreeNode36, TreeNode37})
        Dim TreeNode39 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Allgemein", 0, 0)
        Dim TreeNode40 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Hersteller", 10, 10)
        Dim TreeNode41 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Hersteller Sprache", 10, 10)
        Dim TreeNode42 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Hersteller", 10, 10, New System.Windows.Forms.TreeNode() {TreeNode39, TreeNode40, TreeNode41})
        Dim TreeNode43 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Allgemein", 0, 0)
        Dim TreeNode44 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Einstellungen", 19, 19)
        Dim TreeNode45 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Kategorien", 12, 12)
        Dim TreeNode46 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Kategorien Sprache", 12, 12)
        Dim TreeNode47 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Kategorien", 11, 11, New System.Windows.Forms.TreeNode() {TreeNode43, TreeNode44, TreeNode45, TreeNode46})
        Dim TreeNode48 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Allgemein", 0, 0)
        Dim TreeNode49 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Vorgang", 14, 14)
        Dim TreeNode50 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Vorgangposition", 15, 15)
        Dim TreeNode51 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Sondernummer", 16, 16)
        Dim TreeNode52 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Status", 17, 17)
        Dim TreeNode53 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Dokument Upload", 18, 18)
        Dim TreeNode54 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Vorgang", 13, 13, New System.Windows.Forms.TreeNode() {TreeNode48, TreeNode49, TreeNode50, TreeNode51, TreeNode52, TreeNode53})
        Dim ActionScreenTip3 As PureComponents.ActionSet.Controls.ActionScreenTip = New PureComponents.ActionSet.Controls.ActionScreenTip()
        Dim TreeNode1 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Zeiten", 0, 0)
        Dim TreeNode2 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Allgemein")
        Dim TreeNode3 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Medien Warteschlange", 1, 1)
        Dim TreeNode4 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Bst.Position Korrektur", 2, 2)
        Dim TreeNode5 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("SonderArtNr Korrektur", 3, 3)
        Dim TreeNode6 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Varianten Warteschl.", 4, 4)
        Dim TreeNode7 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Zubehör Warteschl.", 5, 5)
        Dim TreeNode8 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Status", 6, 6)
        Dim TreeNode9 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("FBSql", 10, 10)
        Dim TreeNode10 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("MySql", 11, 11)
        Dim TreeNode11 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("büro+ Tabellen", 8, 8)
        Dim TreeNode12 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("büro+ Speedtest", 7, 7)
        Dim TreeNode13 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("MySQL Speedtest", 9, 9)
        Dim TreeNode14 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Tests", 1, 1)
        Dim ActionScreenTip4 As PureComponents.ActionSet.Controls.ActionScreenTip = New PureComponents.ActionSet.Controls.ActionScreenTip()
        Me.PanelMenü = New System.Windows.Forms.Panel()
        Me.Menueleiste = New System.Windows.Forms.MenuStrip()
        Me.ToolStripMenuItemSchliessen = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItemFragezeichen = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItemHilfedateiAufrufen = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItemProtokollordnerÖffnen = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItemMaximaleProtokollierung = New System.Windows.Forms.ToolStripMenuItem()
        Me.PanelHeadline = New System.Windows.Forms.Panel()
        Me.LblUeberschrift = New System.Windows.Forms.Label()
        Me.LblDemo = New System.Windows.Forms.Label()
        Me.LblMySQLVerbindungsstatus = New System.Windows.Forms.Label()
        Me.PBoxCS = New System.Windows.Forms.PictureBox()
        Me.Navigator = New PureComponents.ActionSet.Navigators.OutlookNavigator()
        Me.NavDatenbankzugriff = New PureComponents.ActionSet.Navigators.Items.NavigatorControlGroup()
        Me.PanelZugriff = New System.Windows.Forms.Panel()
        Me.TVDatenbankzugriff = New System.Windows.Forms.TreeView()
        Me.ImageListDatenbankzugriff = New System.Windows.Forms.ImageList(Me.components)
        Me.NavSynchronisation = New PureComponents.ActionSet.Navigators.Items.NavigatorControlGroup()
        Me.PanelSyncronisation = New System.Windows.Forms.Panel()
        Me.TVSync = New System.Windows.Forms.TreeView()
        Me.ImageListSynchronisation = New System.Windows.Forms.ImageList(Me.components)
        Me.NavWartung = New PureComponents.ActionSet.Navigators.Items.NavigatorControlGroup()
        Me.PanelWartung = New System.Windows.Forms.Panel()
        Me.TVWartung = New System.Windows.Forms.TreeView()
        Me.ImageListWartung = New System.Windows.Forms.ImageList(Me.components)
        Me.Panel4 = New System.Windows.Forms.Panel()
        Me.NavAllgemein = New PureComponents.ActionSet.Navigators.Items.NavigatorControlGroup()
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer()
        Me.PanelMenü.SuspendLayout()
        Me.Menueleiste.SuspendLayout()
        Me.PanelHeadline.SuspendLayout()
        CType(Me.PBoxCS, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Navigator, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Navigator.SuspendLayout()
        Me.PanelZugriff.SuspendLayout()
        Me.PanelSyncronisation.SuspendLayout()
        Me.PanelWartung.SuspendLayout()
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        Me.SuspendLayout()
        '
        'PanelMenü
        '
        Me.PanelMenü.Controls.Add(Me.Menueleiste)
        Me.PanelMenü.Dock = System.Windows.Forms.DockStyle.Top
        Me.PanelMenü.Location = New System.Drawing.Point(0, 0)
        Me.PanelMenü.Name = "PanelMenü"
        Me.PanelMenü.Size = New System.Drawing.Size(1098, 25)
        Me.PanelMenü.TabIndex = 0
        '
        'Menueleiste
        '
        Me.Menueleiste.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Menueleiste.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripMenuItemSchliessen, Me.ToolStripMenuItemFragezeichen})
        Me.Menueleiste.Location = New System.Drawing.Point(0, 0)
        Me.Menueleiste.Name = "Menueleiste"
        Me.Menueleiste.Size = New System.Drawing.Size(1098, 25)
        Me.Menueleiste.TabIndex = 0
        Me.Menueleiste.Text = "MenuStrip1"
        '
        'ToolStripMenuItemSchliessen
        '
        Me.ToolStripMenuItemSchliessen.Enabled = False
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
        Me.ToolStripMenuItemHilfedateiAufrufen.Size = New System.Drawing.Size(210, 22)
        Me.ToolStripMenuItemHilfedateiAufrufen.Text = "&Hilfedatei aufrufen"
        '
        'ToolStripMenuItemProtokollordnerÖffnen
        '
        Me.ToolStripMenuItemProtokollordnerÖffnen.Image = My.Resources.Resources.folder_star
        Me.ToolStripMenuItemProtokollordnerÖffnen.MergeAction = System.Windows.Forms.MergeAction.MatchOnly
        Me.ToolStripMenuItemProtokollordnerÖffnen.Name = "ToolStripMenuItemProtokollordnerÖffnen"
        Me.ToolStripMenuItemProtokollordnerÖffnen.Size = New System.Drawing.Size(210, 22)
        Me.ToolStripMenuItemProtokollordnerÖffnen.Text = "&Protokollordner öffnen..."
        '
        'ToolStripMenuItemMaximaleProtokollierung
        '
        Me.ToolStripMenuItemMaximaleProtokollierung.CheckOnClick = True
        Me.ToolStripMenuItemMaximaleProtokollierung.Name = "ToolStripMenuItemMaximaleProtokollierung"
        Me.ToolStripMenuItemMaximaleProtokollierung.Size = New System.Drawing.Size(210, 22)
        Me.ToolStripMenuItemMaximaleProtokollierung.Text = "maximale Protokollierung"
        '
        'PanelHeadline
        '
        Me.PanelHeadline.BackColor = System.Drawing.Color.SteelBlue
        Me.PanelHeadline.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PanelHeadline.Controls.Add(Me.LblUeberschrift)
        Me.PanelHeadline.Controls.Add(Me.LblDemo)
        Me.PanelHeadline.Controls.Add(Me.LblMySQLVerbindungsstatus)
        Me.PanelHeadline.Controls.Add(Me.PBoxCS)
        Me.PanelHeadline.Dock = System.Windows.Forms.DockStyle.Top
        Me.PanelHeadline.Location = New System.Drawing.Point(0, 25)
        Me.PanelHeadline.Name = "PanelHeadline"
        Me.PanelHeadline.Size = New System.Drawing.Size(1098, 50)
        Me.PanelHeadline.TabIndex = 1
        '
        'LblUeberschrift
        '
        Me.LblUeberschrift.AutoSize = True
        Me.LblUeberschrift.Font = New System.Drawing.Font("Microsoft Sans Serif", 15.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LblUeberschrift.ForeColor = System.Drawing.Color.White
        Me.LblUeberschrift.Location = New System.Drawing.Point(3, 12)
        Me.LblUeberschrift.Name = "LblUeberschrift"
        Me.LblUeberschrift.Size = New System.Drawing.Size(259, 25)
        Me.LblUeberschrift.TabIndex = 22
        Me.LblUeberschrift.Text = "Programmeinstellungen"
        '
        'LblDemo
        '
        Me.LblDemo.BackColor = System.Drawing.Color.Red
        Me.LblDemo.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LblDemo.Location = New System.Drawing.Point(419, 6)
        Me.LblDemo.Name = "LblDemo"
        Me.LblDemo.Size = New System.Drawing.Size(80, 40)
        Me.LblDemo.TabIndex = 21
        Me.LblDemo.Text = "DEMO"
        Me.LblDemo.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'LblMySQLVerbindungsstatus
        '
        Me.LblMySQLVerbindungsstatus.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LblMySQLVerbindungsstatus.BackColor = System.Drawing.Color.LightPink
        Me.LblMySQLVerbindungsstatus.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LblMySQLVerbindungsstatus.Location = New System.Drawing.Point(900, 6)
        Me.LblMySQLVerbindungsstatus.Name = "LblMySQLVerbindungsstatus"
        Me.LblMySQLVerbindungsstatus.Size = New System.Drawing.Size(80, 40)
        Me.LblMySQLVerbindungsstatus.TabIndex = 20
        Me.LblMySQLVerbindungsstatus.Text = "SW-DB getrennt"
        Me.LblMySQLVerbindungsstatus.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'PBoxCS
        '
        Me.PBoxCS.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PBoxCS.Image = CType(resources.GetObject("PBoxCS.Image"), System.Drawing.Image)
        Me.PBoxCS.Location = New System.Drawing.Point(1002, 4)
        Me.PBoxCS.Name = "PBoxCS"
        Me.PBoxCS.Size = New System.Drawing.Size(48, 40)
        Me.PBoxCS.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.PBoxCS.TabIndex = 19
        Me.PBoxCS.TabStop = False
        '
        'Navigator
        '
        Me.Navigator.AllowAnimations = False
        Me.Navigator.Cursor = System.Windows.Forms.Cursors.Default
        Me.Navigator.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Navigator.Enabled = False
        Me.Navigator.Groups.Add(Me.NavDatenbankzugriff)
        Me.Navigator.Groups.Add(Me.NavSynchronisation)
        Me.Navigator.Groups.Add(Me.NavWartung)
        Me.Navigator.Location = New System.Drawing.Point(0, 0)
        Me.Navigator.Maximalized = True
        Me.Navigator.Name = "Navigator"
        Me.Navigator.NavigatorMinimalizable = False
        Me.Navigator.Size = New System.Drawing.Size(200, 688)
        Me.Navigator.TabIndex = 0
        Me.Navigator.Text = "Navigator"
        Me.Navigator.VisibleGroupCount = 3
        '
        'NavDatenbankzugriff
        '
        Me.NavDatenbankzugriff.Control = Me.PanelZugriff
        Me.NavDatenbankzugriff.Expanded = True
        Me.NavDatenbankzugriff.Image = CType(resources.GetObject("NavDatenbankzugriff.Image"), System.Drawing.Image)
        Me.NavDatenbankzugriff.ScreenTip = ActionScreenTip1
        Me.NavDatenbankzugriff.Text = "Datenbankzugriff"
        '
        'PanelZugriff
        '
        Me.PanelZugriff.Controls.Add(Me.TVDatenbankzugriff)
        Me.PanelZugriff.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PanelZugriff.Location = New System.Drawing.Point(1, 29)
        Me.PanelZugriff.Name = "PanelZugriff"
        Me.PanelZugriff.Size = New System.Drawing.Size(198, 523)
        Me.PanelZugriff.TabIndex = 15
        '
        'TVDatenbankzugriff
        '
        Me.TVDatenbankzugriff.BackColor = System.Drawing.Color.Azure
        Me.TVDatenbankzugriff.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.TVDatenbankzugriff.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TVDatenbankzugriff.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TVDatenbankzugriff.FullRowSelect = True
        Me.TVDatenbankzugriff.ImageIndex = 0
        Me.TVDatenbankzugriff.ImageList = Me.ImageListDatenbankzugriff
        Me.TVDatenbankzugriff.ItemHeight = 35
        Me.TVDatenbankzugriff.Location = New System.Drawing.Point(0, 0)
        Me.TVDatenbankzugriff.Name = "TVDatenbankzugriff"
        TreeNode22.ImageIndex = 0
        TreeNode22.Name = "TVDatenbankzugriff_SW2"
        TreeNode22.SelectedImageIndex = 0
        TreeNode22.Tag = "DB_SHOPWARE MySQL"
        TreeNode22.Text = "Shopware MySQL"
        TreeNode23.ImageIndex = 1
        TreeNode23.Name = "TVDatenbankzugriff_Mail2"
        TreeNode23.SelectedImageIndex = 1
        TreeNode23.Tag = "DB_EMAIL"
        TreeNode23.Text = "eMail"
        TreeNode24.ImageIndex = 2
        TreeNode24.Name = "TVDatenbankzugriff_BPFelder2"
        TreeNode24.SelectedImageIndex = 2
        TreeNode24.Tag = "DB_BPFELDER"
        TreeNode24.Text = "büro+ Felder"
        TreeNode25.ImageIndex = 3
        TreeNode25.Name = "TVDatenbankzugriff_Allgemein2"
        TreeNode25.SelectedImageIndex = 3
        TreeNode25.Tag = "DB_ALLGEMEIN"
        TreeNode25.Text = "Allgemein"
        TreeNode26.ImageIndex = 4
        TreeNode26.Name = "TVDatenbankzugriff_Kategorien"
        TreeNode26.SelectedImageIndex = 4
        TreeNode26.Tag = "DB_KATEGORIEN"
        TreeNode26.Text = "Kategorien"
        Me.TVDatenbankzugriff.Nodes.AddRange(New System.Windows.Forms.TreeNode() {TreeNode22, TreeNode23, TreeNode24, TreeNode25, TreeNode26})
        Me.TVDatenbankzugriff.Scrollable = False
        Me.TVDatenbankzugriff.SelectedImageIndex = 0
        Me.TVDatenbankzugriff.ShowLines = False
        Me.TVDatenbankzugriff.ShowPlusMinus = False
        Me.TVDatenbankzugriff.ShowRootLines = False
        Me.TVDatenbankzugriff.Size = New System.Drawing.Size(198, 523)
        Me.TVDatenbankzugriff.TabIndex = 3
        '
        'ImageListDatenbankzugriff
        '
        Me.ImageListDatenbankzugriff.ImageStream = CType(resources.GetObject("ImageListDatenbankzugriff.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageListDatenbankzugriff.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageListDatenbankzugriff.Images.SetKeyName(0, "Shopwarelogo15x15.bmp")
        Me.ImageListDatenbankzugriff.Images.SetKeyName(1, "email.png")
        Me.ImageListDatenbankzugriff.Images.SetKeyName(2, "microtechKlein.PNG")
        Me.ImageListDatenbankzugriff.Images.SetKeyName(3, "bookmark.png")
        Me.ImageListDatenbankzugriff.Images.SetKeyName(4, "icons8-baumstruktur-office-32.png")
        '
        'NavSynchronisation
        '
        Me.NavSynchronisation.Control = Me.PanelSyncronisation
        Me.NavSynchronisation.Expanded = False
        Me.NavSynchronisation.Image = CType(resources.GetObject("NavSynchronisation.Image"), System.Drawing.Image)
        Me.NavSynchronisation.ScreenTip = ActionScreenTip2
        Me.NavSynchronisation.Text = "Synchronisation"
        '
        'PanelSyncronisation
        '
        Me.PanelSyncronisation.Controls.Add(Me.TVSync)
        Me.PanelSyncronisation.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PanelSyncronisation.Location = New System.Drawing.Point(1, 29)
        Me.PanelSyncronisation.Name = "PanelSyncronisation"
        Me.PanelSyncronisation.Size = New System.Drawing.Size(198, 523)
        Me.PanelSyncronisation.TabIndex = 14
        '
        'TVSync
        '
        Me.TVSync.BackColor = System.Drawing.Color.Azure
        Me.TVSync.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.TVSync.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TVSync.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TVSync.FullRowSelect = True
        Me.TVSync.ImageIndex = 0
        Me.TVSync.ImageList = Me.ImageListSynchronisation
        Me.TVSync.ItemHeight = 30
        Me.TVSync.LineColor = System.Drawing.Color.Empty
        Me.TVSync.Location = New System.Drawing.Point(0, 0)
        Me.TVSync.Name = "TVSync"
        TreeNode27.ImageIndex = 0
        TreeNode27.Name = "TVSync_Allgemein2"
        TreeNode27.SelectedImageIndex = 0
        TreeNode27.Tag = "SYNCALLGEMEIN"
        TreeNode27.Text = "Allgemein"
        TreeNode28.ImageIndex = 1
        TreeNode28.Name = "TVSync_Enterprise2"
        TreeNode28.SelectedImageIndex = 1
        TreeNode28.Tag = "SYNCENTERPRISE"
        TreeNode28.Text = "Enterprise"
        TreeNode29.ImageIndex = 0
        TreeNode29.Name = "TVSync_Adresse_Allgemein"
        TreeNode29.SelectedImageIndex = 0
        TreeNode29.Tag = "SYNCADRESSE_ALLGEMEIN"
        TreeNode29.Text = "Allgemein"
        TreeNode30.ImageIndex = 4
        TreeNode30.Name = "TVSync_Adresse_DOWNLOAD2"
        TreeNode30.SelectedImageIndex = 4
        TreeNode30.Tag = "SYNCADRESSE_DOWNLOAD"
        TreeNode30.Text = "Shopware to büro+"
        TreeNode31.ImageIndex = 5
        TreeNode31.Name = "TVSync_Adresse_UPLOAD"
        TreeNode31.SelectedImageIndex = 5
        TreeNode31.Tag = "SYNCADRESSE_UPLOAD"
        TreeNode31.Text = "büro+ to Shopware"
        TreeNode32.ImageIndex = 2
        TreeNode32.Name = "TVSync_Adresse2"
        TreeNode32.SelectedImageIndex = 2
        TreeNode32.Tag = ""
        TreeNode32.Text = "Adresse"
        TreeNode33.ImageIndex = 0
        TreeNode33.Name = "TVSync_Artikel_Allgemein2"
        TreeNode33.SelectedImageIndex = 0
        TreeNode33.Tag = "SYNCARTIKEL_ALLGEMEIN"
        TreeNode33.Text = "Allgemein"
        TreeNode34.ImageIndex = 7
        TreeNode34.Name = "TVSync_Artikel_Upload2"
        TreeNode34.SelectedImageIndex = 7
        TreeNode34.Tag = "SYNCARTIKEL_UPLOAD"
        TreeNode34.Text = "Artikel"
        TreeNode35.ImageIndex = 7
        TreeNode35.Name = "TVSync_Artikel_UploadSPRACHE2"
        TreeNode35.SelectedImageIndex = 7
        TreeNode35.Tag = "SYNCARTIKEL_UPLOADSPRACHE"
        TreeNode35.Text = "Artikel Sprache"
        TreeNode36.ImageIndex = 8
        TreeNode36.Name = "TVSync_Artikel_UploadSTAFFELPREISE"
        TreeNode36.SelectedImageIndex = 8
        TreeNode36.Tag = "SYNCARTIKEL_STAFFELPREISE"
        TreeNode36.Text = "Staffelpreise"
        TreeNode37.ImageIndex = 9
        TreeNode37.Name = "TVSync_Artikel_UploadZubehör2"
        TreeNode37.SelectedImageIndex = 9
        TreeNode37.Tag = "SYNCARTIKEL_ZUBEHÖR"
        TreeNode37.Text = "Zubehör"
        TreeNode38.ImageIndex = 6
        TreeNode38.Name = "TVSync_Artikel2"
        TreeNode38.SelectedImageIndex = 6
        TreeNode38.Text = "Artikel"
        TreeNode39.ImageIndex = 0
        TreeNode39.Name = "TVSync_Artikel_Hersteller_Allgemein"
        TreeNode39.SelectedImageIndex = 0
        TreeNode39.Tag = "SYNCHERSTELLER_ALLGEMEIN"
        TreeNode39.Text = "Allgemein"
        TreeNode40.ImageIndex = 10
        TreeNode40.Name = "TVSync_Artikel_Hersteller_Upload2"
        TreeNode40.SelectedImageIndex = 10
        TreeNode40.Tag = "SYNCHERSTELLER_UPLOAD"
        TreeNode40.Text = "Hersteller"
        TreeNode41.ImageIndex = 10
        TreeNode41.Name = "TVSync_Artikel_Hersteller_UploadSprache2"
        TreeNode41.SelectedImageIndex = 10
        TreeNode41.Tag = "SYNCHERSTELLER_UPLOADSPRACHE"
        TreeNode41.Text = "Hersteller Sprache"
        TreeNode42.ImageIndex = 10
        TreeNode42.Name = "TVSync_Hersteller2"
        TreeNode42.SelectedImageIndex = 10
        TreeNode42.Text = "Hersteller"
        TreeNode43.ImageIndex = 0
        TreeNode43.Name = "TVSync_Kategorie_Allgemein"
        TreeNode43.SelectedImageIndex = 0
        TreeNode43.Tag = "SYNCKATEGORIE_ALLGEMEIN"
        TreeNode43.Text = "Allgemein"
        TreeNode44.ImageIndex = 19
        TreeNode44.Name = "TVSync_Kategorie_Einstellungen"
        TreeNode44.SelectedImageIndex = 19
        TreeNode44.Tag = "SYNCKATEGORIE_EINSTELLUNGEN"
        TreeNode44.Text = "Einstellungen"
        TreeNode45.ImageIndex = 12
        TreeNode45.Name = "TVSync_Kategorie_Upload2"
        TreeNode45.SelectedImageIndex = 12
        TreeNode45.Tag = "SYNCKATEGORIE_UPLOAD"
        TreeNode45.Text = "Kategorien"
        TreeNode46.ImageIndex = 12
        TreeNode46.Name = "TVSync_Kategorie_UploadSprache2"
        TreeNode46.SelectedImageIndex = 12
        TreeNode46.Tag = "SYNCKATEGORIE_UPLOADSPRACHE"
        TreeNode46.Text = "Kategorien Sprache"
        TreeNode47.ImageIndex = 11
        TreeNode47.Name = "TVSync_Kategorie"
        TreeNode47.SelectedImageIndex = 11
        TreeNode47.Text = "Kategorien"
        TreeNode48.ImageIndex = 0
        TreeNode48.Name = "TVSync_VORGANG_ALLGEMEIN2"
        TreeNode48.SelectedImageIndex = 0
        TreeNode48.Tag = "SYNCVORGANG_ALLGEMEIN"
        TreeNode48.Text = "Allgemein"
        TreeNode49.ImageIndex = 14
        TreeNode49.Name = "TVSync_VORGANG_VORGANG2"
        TreeNode49.SelectedImageIndex = 14
        TreeNode49.Tag = "SYNCVORGANG_VORGANG"
        TreeNode49.Text = "Vorgang"
        TreeNode50.ImageIndex = 15
        TreeNode50.Name = "TVSync_VORGANG_VORGANGPOSITION2"
        TreeNode50.SelectedImageIndex = 15
        TreeNode50.Tag = "SYNCVORGANG_VORGANGPOSITION"
        TreeNode50.Text = "Vorgangposition"
        TreeNode51.ImageIndex = 16
        TreeNode51.Name = "TVSync_VORGANG_SONDERARTNR2"
        TreeNode51.SelectedImageIndex = 16
        TreeNode51.Tag = "SYNCVORGANG_SONDERARTNR"
        TreeNode51.Text = "Sondernummer"
        TreeNode52.ImageIndex = 17
        TreeNode52.Name = "TVSync_VORGANG_STATUS2"
        TreeNode52.SelectedImageIndex = 17
        TreeNode52.Tag = "SYNCVORGANG_STATUS"
        TreeNode52.Text = "Status"
        TreeNode53.ImageIndex = 18
        TreeNode53.Name = "TVSync_VORGANG_DOKUPLOAD2"
        TreeNode53.SelectedImageIndex = 18
        TreeNode53.Tag = "SYNCVORGANG_DOKUPLOAD"
        TreeNode53.Text = "Dokument Upload"
        TreeNode54.ImageIndex = 13
        TreeNode54.Name = "TVSync_VORGANG"
        TreeNode54.SelectedImageIndex = 13
        TreeNode54.Text = "Vorgang"
        Me.TVSync.Nodes.AddRange(New System.Windows.Forms.TreeNode() {TreeNode27, TreeNode28, TreeNode32, TreeNode38, TreeNode42, TreeNode47, TreeNode54})
        Me.TVSync.SelectedImageIndex = 0
        Me.TVSync.Size = New System.Drawing.Size(198, 523)
        Me.TVSync.TabIndex = 4
        '
        'ImageListSynchronisation
        '
        Me.ImageListSynchronisation.ImageStream = CType(resources.GetObject("ImageListSynchronisation.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageListSynchronisation.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageListSynchronisation.Images.SetKeyName(0, "Options.png")
        Me.ImageListSynchronisation.Images.SetKeyName(1, "key.png")
        Me.ImageListSynchronisation.Images.SetKeyName(2, "user_female.png")
        Me.ImageListSynchronisation.Images.SetKeyName(3, "kontact_journal.png")
        Me.ImageListSynchronisation.Images.SetKeyName(4, "user_add.png")
        Me.ImageListSynchronisation.Images.SetKeyName(5, "user_green.png")
        Me.ImageListSynchronisation.Images.SetKeyName(6, "application_view_detail.png")
        Me.ImageListSynchronisation.Images.SetKeyName(7, "world.png")
        Me.ImageListSynchronisation.Images.SetKeyName(8, "money_euro.png")
        Me.ImageListSynchronisation.Images.SetKeyName(9, "attach.png")
        Me.ImageListSynchronisation.Images.SetKeyName(10, "house.png")
        Me.ImageListSynchronisation.Images.SetKeyName(11, "layout.png")
        Me.ImageListSynchronisation.Images.SetKeyName(12, "page_world.png")
        Me.ImageListSynchronisation.Images.SetKeyName(13, "newspaper_add.png")
        Me.ImageListSynchronisation.Images.SetKeyName(14, "basket.png")
        Me.ImageListSynchronisation.Images.SetKeyName(15, "basket_add.png")
        Me.ImageListSynchronisation.Images.SetKeyName(16, "PushpinHS.png")
        Me.ImageListSynchronisation.Images.SetKeyName(17, "drive.png")
        Me.ImageListSynchronisation.Images.SetKeyName(18, "books_016.png")
        Me.ImageListSynchronisation.Images.SetKeyName(19, "settings.png")
        '
        'NavWartung
        '
        Me.NavWartung.Control = Me.PanelWartung
        Me.NavWartung.Expanded = False
        Me.NavWartung.Image = CType(resources.GetObject("NavWartung.Image"), System.Drawing.Image)
        Me.NavWartung.ScreenTip = ActionScreenTip3
        Me.NavWartung.Text = "Wartung"
        '
        'PanelWartung
        '
        Me.PanelWartung.Controls.Add(Me.TVWartung)
        Me.PanelWartung.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PanelWartung.Location = New System.Drawing.Point(1, 29)
        Me.PanelWartung.Name = "PanelWartung"
        Me.PanelWartung.Size = New System.Drawing.Size(198, 523)
        Me.PanelWartung.TabIndex = 13
        '
        'TVWartung
        '
        Me.TVWartung.BackColor = System.Drawing.Color.Azure
        Me.TVWartung.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.TVWartung.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TVWartung.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TVWartung.FullRowSelect = True
        Me.TVWartung.ImageIndex = 0
        Me.TVWartung.ImageList = Me.ImageListWartung
        Me.TVWartung.ItemHeight = 30
        Me.TVWartung.LineColor = System.Drawing.Color.Empty
        Me.TVWartung.Location = New System.Drawing.Point(0, 0)
        Me.TVWartung.Name = "TVWartung"
        TreeNode1.ImageIndex = 0
        TreeNode1.Name = "TVReorg_Zeiten2"
        TreeNode1.SelectedImageIndex = 0
        TreeNode1.Tag = "REORG_ZEITEN"
        TreeNode1.Text = "Zeiten"
        TreeNode2.ImageKey = "Options.png"
        TreeNode2.Name = "TVReorg_Allgemein"
        TreeNode2.SelectedImageKey = "Options.png"
        TreeNode2.Tag = "REORG_ALLGEMEIN"
        TreeNode2.Text = "Allgemein"
        TreeNode3.ImageIndex = 1
        TreeNode3.Name = "TVReorg_MEDIAQUEUE2"
        TreeNode3.SelectedImageIndex = 1
        TreeNode3.Tag = "REORG_MEDIAQUEUE"
        TreeNode3.Text = "Medien Warteschlange"
        TreeNode4.ImageIndex = 2
        TreeNode4.Name = "TVReorg_PosKorrektur2"
        TreeNode4.SelectedImageIndex = 2
        TreeNode4.Tag = "REORG_POSKORREKTUR"
        TreeNode4.Text = "Bst.Position Korrektur"
        TreeNode5.ImageIndex = 3
        TreeNode5.Name = "TVReorg_SondKorrektur2"
        TreeNode5.SelectedImageIndex = 3
        TreeNode5.Tag = "REORG_SONDERARTNRKORREKTUR"
        TreeNode5.Text = "SonderArtNr Korrektur"
        TreeNode6.ImageIndex = 4
        TreeNode6.Name = "TVReorg_VariantenWarteschlange2"
        TreeNode6.SelectedImageIndex = 4
        TreeNode6.Tag = "REORG_VARIANTEN"
        TreeNode6.Text = "Varianten Warteschl."
        TreeNode7.ImageIndex = 5
        TreeNode7.Name = "TVReorg_ZubehörWarteschlange2"
        TreeNode7.SelectedImageIndex = 5
        TreeNode7.Tag = "REORG_ZUBEHOER"
        TreeNode7.Text = "Zubehör Warteschl."
        TreeNode8.ImageIndex = 6
        TreeNode8.Name = "TVReorg_Status"
        TreeNode8.SelectedImageIndex = 6
        TreeNode8.Tag = "REORG_STATUS"
        TreeNode8.Text = "Status"
        TreeNode9.ImageIndex = 10
        TreeNode9.Name = "TVReorg_FBsql"
        TreeNode9.SelectedImageIndex = 10
        TreeNode9.Tag = "REORG_FBSQL"
        TreeNode9.Text = "FBSql"
        TreeNode10.ImageIndex = 11
        TreeNode10.Name = "TVReorg_Mysql"
        TreeNode10.SelectedImageIndex = 11
        TreeNode10.Tag = "REORG_MYSQL"
        TreeNode10.Text = "MySql"
        TreeNode11.ImageIndex = 8
        TreeNode11.Name = "TVReorg_BPTabellen2"
        TreeNode11.SelectedImageIndex = 8
        TreeNode11.Tag = "REORG_BPTABELLEN"
        TreeNode11.Text = "büro+ Tabellen"
        TreeNode12.ImageIndex = 7
        TreeNode12.Name = "TVReorg_BPSpeedtest2"
        TreeNode12.SelectedImageIndex = 7
        TreeNode12.Tag = "REORG_BPSPEEDTEST"
        TreeNode12.Text = "büro+ Speedtest"
        TreeNode13.ImageIndex = 9
        TreeNode13.Name = "TVReorg_MySQLSpeedtest2"
        TreeNode13.SelectedImageIndex = 9
        TreeNode13.Tag = "REORG_MYSQLSPEEDTEST"
        TreeNode13.Text = "MySQL Speedtest"
        TreeNode14.ImageIndex = 1
        TreeNode14.Name = "TVReorg_Tests"
        TreeNode14.SelectedImageIndex = 1
        TreeNode14.Tag = "REORG_TESTS"
        TreeNode14.Text = "Tests"
        Me.TVWartung.Nodes.AddRange(New System.Windows.Forms.TreeNode() {TreeNode1, TreeNode2, TreeNode3, TreeNode4, TreeNode5, TreeNode6, TreeNode7, TreeNode8, TreeNode9, TreeNode10, TreeNode11, TreeNode12, TreeNode13, TreeNode14})
        Me.TVWartung.SelectedImageIndex = 0
        Me.TVWartung.ShowLines = False
        Me.TVWartung.ShowPlusMinus = False
        Me.TVWartung.Size = New System.Drawing.Size(198, 523)
        Me.TVWartung.TabIndex = 5
        '
        'ImageListWartung
        '
        Me.ImageListWartung.ImageStream = CType(resources.GetObject("ImageListWartung.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageListWartung.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageListWartung.Images.SetKeyName(0, "time.png")
        Me.ImageListWartung.Images.SetKeyName(1, "world.png")
        Me.ImageListWartung.Images.SetKeyName(2, "basket_go.png")
        Me.ImageListWartung.Images.SetKeyName(3, "PushpinHS.png")
        Me.ImageListWartung.Images.SetKeyName(4, "color_swatch.png")
        Me.ImageListWartung.Images.SetKeyName(5, "attach.png")
        Me.ImageListWartung.Images.SetKeyName(6, "drive.png")
        Me.ImageListWartung.Images.SetKeyName(7, "chart_curve.png")
        Me.ImageListWartung.Images.SetKeyName(8, "application_view_detail.png")
        Me.ImageListWartung.Images.SetKeyName(9, "Run.png")
        Me.ImageListWartung.Images.SetKeyName(10, "database.png")
        Me.ImageListWartung.Images.SetKeyName(11, "calendar.png")
        Me.ImageListWartung.Images.SetKeyName(12, "Options.png")
        '
        'Panel4
        '
        Me.Panel4.Location = New System.Drawing.Point(0, 0)
        Me.Panel4.Name = "Panel4"
        Me.Panel4.Size = New System.Drawing.Size(200, 100)
        Me.Panel4.TabIndex = 0
        '
        'NavAllgemein
        '
        Me.NavAllgemein.Control = Nothing
        Me.NavAllgemein.Expanded = True
        Me.NavAllgemein.Image = CType(resources.GetObject("NavAllgemein.Image"), System.Drawing.Image)
        Me.NavAllgemein.ScreenTip = ActionScreenTip4
        Me.NavAllgemein.Text = "Datenzugriff"
        '
        'SplitContainer1
        '
        Me.SplitContainer1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer1.Location = New System.Drawing.Point(0, 75)
        Me.SplitContainer1.Name = "SplitContainer1"
        '
        'SplitContainer1.Panel1
        '
        Me.SplitContainer1.Panel1.Controls.Add(Me.Navigator)
        Me.SplitContainer1.Panel1MinSize = 100
        Me.SplitContainer1.Size = New System.Drawing.Size(1098, 688)
        Me.SplitContainer1.SplitterDistance = 200
        Me.SplitContainer1.SplitterWidth = 2
        Me.SplitContainer1.TabIndex = 4
        '
        'FrmEinstAllgemein
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.LightSteelBlue
        Me.ClientSize = New System.Drawing.Size(1098, 763)
        Me.Controls.Add(Me.SplitContainer1)
        Me.Controls.Add(Me.PanelHeadline)
        Me.Controls.Add(Me.PanelMenü)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.IsMdiContainer = True
        Me.Name = "FrmEinstAllgemein"
        Me.Tag = ""
        Me.Text = "Konfigurationseinstellungen - ShopConnectFlex für Shopware 6"
        Me.PanelMenü.ResumeLayout(False)
        Me.PanelMenü.PerformLayout()
        Me.Menueleiste.ResumeLayout(False)
        Me.Menueleiste.PerformLayout()
        Me.PanelHeadline.ResumeLayout(False)
        Me.PanelHeadline.PerformLayout()
        CType(Me.PBoxCS, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Navigator, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Navigator.ResumeLayout(False)
        Me.PanelZugriff.ResumeLayout(False)
        Me.PanelSyncronisation.ResumeLayout(False)
        Me.PanelWartung.ResumeLayout(False)
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents PanelMenü As System.Windows.Forms.Panel
    Friend WithEvents PanelHeadline As System.Windows.Forms.Panel
    Friend WithEvents Navigator As PureComponents.ActionSet.Navigators.OutlookNavigator
    Friend WithEvents NavAllgemein As PureComponents.ActionSet.Navigators.Items.NavigatorControlGroup
    Friend WithEvents NavWartung As PureComponents.ActionSet.Navigators.Items.NavigatorControlGroup
    Friend WithEvents PanelWartung As System.Windows.Forms.Panel
    Friend WithEvents NavSynchronisation As PureComponents.ActionSet.Navigators.Items.NavigatorControlGroup
    Friend WithEvents PanelSyncronisation As System.Windows.Forms.Panel
    Friend WithEvents Panel4 As System.Windows.Forms.Panel
    Friend WithEvents NavDatenbankzugriff As PureComponents.ActionSet.Navigators.Items.NavigatorControlGroup
    Friend WithEvents PanelZugriff As System.Windows.Forms.Panel
    Friend WithEvents PBoxCS As PictureBox
    Friend WithEvents Menueleiste As MenuStrip
    Friend WithEvents ToolStripMenuItemSchliessen As ToolStripMenuItem
    Friend WithEvents ToolStripMenuItemFragezeichen As ToolStripMenuItem
    Friend WithEvents ToolStripMenuItemHilfedateiAufrufen As ToolStripMenuItem
    Friend WithEvents ToolStripMenuItemProtokollordnerÖffnen As ToolStripMenuItem
    Friend WithEvents LblMySQLVerbindungsstatus As Label
    Friend WithEvents LblUeberschrift As Label
    Friend WithEvents LblDemo As Label
    Friend WithEvents ToolStripMenuItemMaximaleProtokollierung As ToolStripMenuItem
    Friend WithEvents ImageListSynchronisation As ImageList
    Friend WithEvents TVDatenbankzugriff As TreeView
    Friend WithEvents ImageListDatenbankzugriff As ImageList
    Friend WithEvents TVSync As TreeView
    Friend WithEvents TVWartung As TreeView
    Friend WithEvents ImageListWartung As ImageList
    Friend WithEvents SplitContainer1 As SplitContainer
End Class
