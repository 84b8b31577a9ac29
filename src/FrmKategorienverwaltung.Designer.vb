Imports PureComponents.EntrySet.Controls
Imports PureComponents.EntrySet
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmKategorienverwaltung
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
        Dim TreeNode1 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Kategorien werden geladen...", 0, 0)
        Dim DividerStyle1 As PureComponents.EntrySet.Controls.DividerStyle = New PureComponents.EntrySet.Controls.DividerStyle()
        Dim DividerStyle2 As PureComponents.EntrySet.Controls.DividerStyle = New PureComponents.EntrySet.Controls.DividerStyle()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FrmKategorienverwaltung))
        Me.PanelOben = New System.Windows.Forms.Panel()
        Me.CmdImport = New System.Windows.Forms.Button()
        Me.CmdLoeschen = New System.Windows.Forms.Button()
        Me.CmdNeu = New System.Windows.Forms.Button()
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer()
        Me.TVKategorienliste = New System.Windows.Forms.TreeView()
        Me.TVPanelOben = New System.Windows.Forms.Panel()
        Me.CmdFilterLeeren = New System.Windows.Forms.Button()
        Me.TxtFilterTree = New System.Windows.Forms.TextBox()
        Me.LblFilter = New System.Windows.Forms.Label()
        Me.TVPanelHeader = New System.Windows.Forms.Panel()
        Me.ChkVisible = New System.Windows.Forms.CheckBox()
        Me.CmdFeldListeAktualisieren = New System.Windows.Forms.Button()
        Me.Divider2 = New PureComponents.EntrySet.Controls.Divider()
        Me.Divider1 = New PureComponents.EntrySet.Controls.Divider()
        Me.ComboSprache = New System.Windows.Forms.ComboBox()
        Me.LblKatBildHinweis = New System.Windows.Forms.Label()
        Me.LblKatNr = New System.Windows.Forms.Label()
        Me.PBoxKatBild = New System.Windows.Forms.PictureBox()
        Me.LblSprache = New System.Windows.Forms.Label()
        Me.LblBez = New System.Windows.Forms.Label()
        Me.LblBild1 = New System.Windows.Forms.Label()
        Me.CmdBild1 = New System.Windows.Forms.Button()
        Me.TxtID = New System.Windows.Forms.TextBox()
        Me.TxtBild1 = New System.Windows.Forms.TextBox()
        Me.TxtBez = New System.Windows.Forms.TextBox()
        Me.TxtNr = New System.Windows.Forms.TextBox()
        Me.LblID = New System.Windows.Forms.Label()
        Me.ImageList = New System.Windows.Forms.ImageList(Me.components)
        Me.PanelOben.SuspendLayout()
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.Panel2.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        Me.TVPanelOben.SuspendLayout()
        Me.TVPanelHeader.SuspendLayout()
        CType(Me.PBoxKatBild, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'PanelOben
        '
        Me.PanelOben.BackColor = System.Drawing.Color.SteelBlue
        Me.PanelOben.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PanelOben.Controls.Add(Me.CmdImport)
        Me.PanelOben.Controls.Add(Me.CmdLoeschen)
        Me.PanelOben.Controls.Add(Me.CmdNeu)
        Me.PanelOben.Dock = System.Windows.Forms.DockStyle.Top
        Me.PanelOben.Location = New System.Drawing.Point(0, 0)
        Me.PanelOben.Name = "PanelOben"
        Me.PanelOben.Size = New System.Drawing.Size(800, 78)
        Me.PanelOben.TabIndex = 2
        '
        'CmdImport
        '
        Me.CmdImport.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CmdImport.Image = My.Resources.Resources.icons8_import_40
        Me.CmdImport.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.CmdImport.Location = New System.Drawing.Point(720, 7)
        Me.CmdImport.Name = "CmdImport"
        Me.CmdImport.Size = New System.Drawing.Size(60, 65)
        Me.CmdImport.TabIndex = 5
        Me.CmdImport.Text = "Import"
        Me.CmdImport.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.CmdImport.UseVisualStyleBackColor = True
        '
        'CmdLoeschen
        '
        Me.CmdLoeschen.Image = My.Resources.Resources.icons8_delete_document_48
        Me.CmdLoeschen.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.CmdLoeschen.Location = New System.Drawing.Point(91, 7)
        Me.CmdLoeschen.Name = "CmdLoeschen"
        Me.CmdLoeschen.Size = New System.Drawing.Size(60, 65)
        Me.CmdLoeschen.TabIndex = 4
        Me.CmdLoeschen.Text = "löschen"
        Me.CmdLoeschen.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.CmdLoeschen.UseVisualStyleBackColor = True
        '
        'CmdNeu
        '
        Me.CmdNeu.Image = My.Resources.Resources.icons8_add_properies_48
        Me.CmdNeu.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.CmdNeu.Location = New System.Drawing.Point(12, 7)
        Me.CmdNeu.Name = "CmdNeu"
        Me.CmdNeu.Size = New System.Drawing.Size(60, 65)
        Me.CmdNeu.TabIndex = 4
        Me.CmdNeu.Text = "neu"
        Me.CmdNeu.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.CmdNeu.UseVisualStyleBackColor = True
        '
        'SplitContainer1
        '
        Me.SplitContainer1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer1.Location = New System.Drawing.Point(0, 78)
        Me.SplitContainer1.Name = "SplitContainer1"
        '
        'SplitContainer1.Panel1
        '
        Me.SplitContainer1.Panel1.Controls.Add(Me.TVKategorienliste)
        Me.SplitContainer1.Panel1.Controls.Add(Me.TVPanelOben)
        '
        'SplitContainer1.Panel2
        '
        Me.SplitContainer1.Panel2.AutoScroll = True
        Me.SplitContainer1.Panel2.BackColor = System.Drawing.Color.LightSteelBlue
        Me.SplitContainer1.Panel2.Controls.Add(Me.TVPanelHeader)
        Me.SplitContainer1.Size = New System.Drawing.Size(800, 447)
        Me.SplitContainer1.SplitterDistance = 266
        Me.SplitContainer1.TabIndex = 3
        '
        'TVKategorienliste
        '
        Me.TVKategorienliste.AllowDrop = True
        Me.TVKategorienliste.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TVKategorienliste.ImageIndex = 0
        Me.TVKategorienliste.ImageList = Me.ImageList
        Me.TVKategorienliste.Location = New System.Drawing.Point(0, 43)
        Me.TVKategorienliste.Name = "TVKategorienliste"
        TreeNode1.ImageIndex = 0
        TreeNode1.Name = "WirdGeladen"
        TreeNode1.SelectedImageIndex = 0
        TreeNode1.Text = "Kategorien werden geladen..."
        Me.TVKategorienliste.Nodes.AddRange(New System.Windows.Forms.TreeNode() {TreeNode1})
        Me.TVKategorienliste.SelectedImageIndex = 0
        Me.TVKategorienliste.ShowRootLines = False
        Me.TVKategorienliste.Size = New System.Drawing.Size(266, 404)
        Me.TVKategorienliste.TabIndex = 7
        '
        'TVPanelOben
        '
        Me.TVPanelOben.BackColor = System.Drawing.Color.LightSteelBlue
        Me.TVPanelOben.Controls.Add(Me.CmdFilterLeeren)
        Me.TVPanelOben.Controls.Add(Me.TxtFilterTree)
        Me.TVPanelOben.Controls.Add(Me.LblFilter)
        Me.TVPanelOben.Dock = System.Windows.Forms.DockStyle.Top
        Me.TVPanelOben.Location = New System.Drawing.Point(0, 0)
        Me.TVPanelOben.Name = "TVPanelOben"
        Me.TVPanelOben.Size = New System.Drawing.Size(266, 43)
        Me.TVPanelOben.TabIndex = 6
        '
        'CmdFilterLeeren
        '
        Me.CmdFilterLeeren.BackColor = System.Drawing.Color.White
        Me.CmdFilterLeeren.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.CmdFilterLeeren.Location = New System.Drawing.Point(153, 12)
        Me.CmdFilterLeeren.Name = "CmdFilterLeeren"
        Me.CmdFilterLeeren.Size = New System.Drawing.Size(33, 19)
        Me.CmdFilterLeeren.TabIndex = 3
        Me.CmdFilterLeeren.Text = "X"
        Me.CmdFilterLeeren.UseVisualStyleBackColor = False
        '
        'TxtFilterTree
        '
        Me.TxtFilterTree.Location = New System.Drawing.Point(38, 11)
        Me.TxtFilterTree.Name = "TxtFilterTree"
        Me.TxtFilterTree.Size = New System.Drawing.Size(148, 20)
        Me.TxtFilterTree.TabIndex = 2
        '
        'LblFilter
        '
        Me.LblFilter.AutoSize = True
        Me.LblFilter.Location = New System.Drawing.Point(3, 14)
        Me.LblFilter.Name = "LblFilter"
        Me.LblFilter.Size = New System.Drawing.Size(29, 13)
        Me.LblFilter.TabIndex = 1
        Me.LblFilter.Text = "Filter"
        '
        'TVPanelHeader
        '
        Me.TVPanelHeader.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TVPanelHeader.BackColor = System.Drawing.Color.SteelBlue
        Me.TVPanelHeader.Controls.Add(Me.ChkVisible)
        Me.TVPanelHeader.Controls.Add(Me.CmdFeldListeAktualisieren)
        Me.TVPanelHeader.Controls.Add(Me.Divider2)
        Me.TVPanelHeader.Controls.Add(Me.Divider1)
        Me.TVPanelHeader.Controls.Add(Me.ComboSprache)
        Me.TVPanelHeader.Controls.Add(Me.LblKatBildHinweis)
        Me.TVPanelHeader.Controls.Add(Me.LblKatNr)
        Me.TVPanelHeader.Controls.Add(Me.PBoxKatBild)
        Me.TVPanelHeader.Controls.Add(Me.LblSprache)
        Me.TVPanelHeader.Controls.Add(Me.LblBez)
        Me.TVPanelHeader.Controls.Add(Me.LblBild1)
        Me.TVPanelHeader.Controls.Add(Me.CmdBild1)
        Me.TVPanelHeader.Controls.Add(Me.TxtID)
        Me.TVPanelHeader.Controls.Add(Me.TxtBild1)
        Me.TVPanelHeader.Controls.Add(Me.TxtBez)
        Me.TVPanelHeader.Controls.Add(Me.TxtNr)
        Me.TVPanelHeader.Controls.Add(Me.LblID)
        Me.TVPanelHeader.Location = New System.Drawing.Point(0, 0)
        Me.TVPanelHeader.Name = "TVPanelHeader"
        Me.TVPanelHeader.Size = New System.Drawing.Size(530, 189)
        Me.TVPanelHeader.TabIndex = 5
        '
        'ChkVisible
        '
        Me.ChkVisible.AutoSize = True
        Me.ChkVisible.ForeColor = System.Drawing.Color.White
        Me.ChkVisible.Location = New System.Drawing.Point(326, 46)
        Me.ChkVisible.Name = "ChkVisible"
        Me.ChkVisible.Size = New System.Drawing.Size(69, 17)
        Me.ChkVisible.TabIndex = 8
        Me.ChkVisible.Text = "sichtbar?"
        Me.ChkVisible.UseVisualStyleBackColor = True
        '
        'CmdFeldListeAktualisieren
        '
        Me.CmdFeldListeAktualisieren.Image = My.Resources.Resources.arrow_refresh_small
        Me.CmdFeldListeAktualisieren.Location = New System.Drawing.Point(425, 148)
        Me.CmdFeldListeAktualisieren.Name = "CmdFeldListeAktualisieren"
        Me.CmdFeldListeAktualisieren.Size = New System.Drawing.Size(30, 30)
        Me.CmdFeldListeAktualisieren.TabIndex = 7
        Me.CmdFeldListeAktualisieren.UseVisualStyleBackColor = True
        '
        'Divider2
        '
        Me.Divider2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Divider2.Location = New System.Drawing.Point(0, 0)
        Me.Divider2.Name = "Divider2"
        Me.Divider2.Size = New System.Drawing.Size(530, 10)
        DividerStyle1.Fading = PureComponents.EntrySet.Controls.DividerFading.None
        DividerStyle1.LineColor = System.Drawing.Color.White
        Me.Divider2.Style = DividerStyle1
        Me.Divider2.TabIndex = 6
        Me.Divider2.TabStop = False
        '
        'Divider1
        '
        Me.Divider1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Divider1.Location = New System.Drawing.Point(0, 138)
        Me.Divider1.Name = "Divider1"
        Me.Divider1.Size = New System.Drawing.Size(530, 10)
        DividerStyle2.Fading = PureComponents.EntrySet.Controls.DividerFading.None
        DividerStyle2.LineColor = System.Drawing.Color.White
        Me.Divider1.Style = DividerStyle2
        Me.Divider1.TabIndex = 6
        Me.Divider1.TabStop = False
        '
        'ComboSprache
        '
        Me.ComboSprache.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ComboSprache.FormattingEnabled = True
        Me.ComboSprache.Location = New System.Drawing.Point(60, 154)
        Me.ComboSprache.Name = "ComboSprache"
        Me.ComboSprache.Size = New System.Drawing.Size(359, 21)
        Me.ComboSprache.TabIndex = 5
        '
        'LblKatBildHinweis
        '
        Me.LblKatBildHinweis.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.LblKatBildHinweis.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LblKatBildHinweis.Location = New System.Drawing.Point(60, 92)
        Me.LblKatBildHinweis.Name = "LblKatBildHinweis"
        Me.LblKatBildHinweis.Size = New System.Drawing.Size(359, 43)
        Me.LblKatBildHinweis.TabIndex = 4
        Me.LblKatBildHinweis.Text = "Der Pfad zum Bild muss ein UNC Pfad auf ein Netzlaufwerk sein!"
        Me.LblKatBildHinweis.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'LblKatNr
        '
        Me.LblKatNr.AutoSize = True
        Me.LblKatNr.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.LblKatNr.ForeColor = System.Drawing.Color.White
        Me.LblKatNr.Location = New System.Drawing.Point(5, 22)
        Me.LblKatNr.Name = "LblKatNr"
        Me.LblKatNr.Size = New System.Drawing.Size(46, 13)
        Me.LblKatNr.TabIndex = 0
        Me.LblKatNr.Text = "Nummer"
        '
        'PBoxKatBild
        '
        Me.PBoxKatBild.Location = New System.Drawing.Point(431, 66)
        Me.PBoxKatBild.Name = "PBoxKatBild"
        Me.PBoxKatBild.Size = New System.Drawing.Size(81, 69)
        Me.PBoxKatBild.TabIndex = 3
        Me.PBoxKatBild.TabStop = False
        '
        'LblSprache
        '
        Me.LblSprache.AutoSize = True
        Me.LblSprache.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LblSprache.ForeColor = System.Drawing.Color.White
        Me.LblSprache.Location = New System.Drawing.Point(5, 157)
        Me.LblSprache.Name = "LblSprache"
        Me.LblSprache.Size = New System.Drawing.Size(47, 13)
        Me.LblSprache.TabIndex = 0
        Me.LblSprache.Text = "Sprache"
        '
        'LblBez
        '
        Me.LblBez.AutoSize = True
        Me.LblBez.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.LblBez.ForeColor = System.Drawing.Color.White
        Me.LblBez.Location = New System.Drawing.Point(5, 46)
        Me.LblBez.Name = "LblBez"
        Me.LblBez.Size = New System.Drawing.Size(42, 13)
        Me.LblBez.TabIndex = 0
        Me.LblBez.Text = "int. Bez"
        '
        'LblBild1
        '
        Me.LblBild1.AutoSize = True
        Me.LblBild1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.LblBild1.ForeColor = System.Drawing.Color.White
        Me.LblBild1.Location = New System.Drawing.Point(5, 72)
        Me.LblBild1.Name = "LblBild1"
        Me.LblBild1.Size = New System.Drawing.Size(24, 13)
        Me.LblBild1.TabIndex = 0
        Me.LblBild1.Text = "Bild"
        '
        'CmdBild1
        '
        Me.CmdBild1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CmdBild1.Location = New System.Drawing.Point(395, 69)
        Me.CmdBild1.Name = "CmdBild1"
        Me.CmdBild1.Size = New System.Drawing.Size(24, 20)
        Me.CmdBild1.TabIndex = 2
        Me.CmdBild1.Text = "..."
        Me.CmdBild1.UseVisualStyleBackColor = True
        '
        'TxtID
        '
        Me.TxtID.Enabled = False
        Me.TxtID.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.TxtID.Location = New System.Drawing.Point(443, 16)
        Me.TxtID.Name = "TxtID"
        Me.TxtID.Size = New System.Drawing.Size(69, 20)
        Me.TxtID.TabIndex = 1
        '
        'TxtBild1
        '
        Me.TxtBild1.Enabled = False
        Me.TxtBild1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.TxtBild1.Location = New System.Drawing.Point(60, 69)
        Me.TxtBild1.Name = "TxtBild1"
        Me.TxtBild1.Size = New System.Drawing.Size(329, 20)
        Me.TxtBild1.TabIndex = 1
        '
        'TxtBez
        '
        Me.TxtBez.Enabled = False
        Me.TxtBez.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.TxtBez.Location = New System.Drawing.Point(60, 43)
        Me.TxtBez.Name = "TxtBez"
        Me.TxtBez.Size = New System.Drawing.Size(161, 20)
        Me.TxtBez.TabIndex = 1
        '
        'TxtNr
        '
        Me.TxtNr.Enabled = False
        Me.TxtNr.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.TxtNr.Location = New System.Drawing.Point(60, 19)
        Me.TxtNr.Name = "TxtNr"
        Me.TxtNr.Size = New System.Drawing.Size(69, 20)
        Me.TxtNr.TabIndex = 1
        '
        'LblID
        '
        Me.LblID.AutoSize = True
        Me.LblID.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.LblID.ForeColor = System.Drawing.Color.White
        Me.LblID.Location = New System.Drawing.Point(384, 19)
        Me.LblID.Name = "LblID"
        Me.LblID.Size = New System.Drawing.Size(53, 13)
        Me.LblID.TabIndex = 0
        Me.LblID.Text = "interne ID"
        '
        'ImageList
        '
        Me.ImageList.ImageStream = CType(resources.GetObject("ImageList.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageList.Images.SetKeyName(0, "folder.png")
        Me.ImageList.Images.SetKeyName(1, "Blank.ico")
        Me.ImageList.Images.SetKeyName(2, "Farbkugel_blau.png")
        Me.ImageList.Images.SetKeyName(3, "accept.png")
        '
        'FrmKategorienverwaltung
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoScroll = True
        Me.ClientSize = New System.Drawing.Size(800, 525)
        Me.ControlBox = False
        Me.Controls.Add(Me.SplitContainer1)
        Me.Controls.Add(Me.PanelOben)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.SizableToolWindow
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "FrmKategorienverwaltung"
        Me.Text = "Kategorien"
        Me.PanelOben.ResumeLayout(False)
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel2.ResumeLayout(False)
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer1.ResumeLayout(False)
        Me.TVPanelOben.ResumeLayout(False)
        Me.TVPanelOben.PerformLayout()
        Me.TVPanelHeader.ResumeLayout(False)
        Me.TVPanelHeader.PerformLayout()
        CType(Me.PBoxKatBild, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents PanelOben As Panel
    Friend WithEvents SplitContainer1 As SplitContainer
    Friend WithEvents TVKategorienliste As TreeView
    Friend WithEvents TVPanelOben As Panel
    Friend WithEvents CmdFilterLeeren As Button
    Friend WithEvents TxtFilterTree As TextBox
    Friend WithEvents LblFilter As Label
    Friend WithEvents LblID As Label
    Friend WithEvents TVPanelHeader As Panel
    Friend WithEvents Divider2 As Divider
    Friend WithEvents Divider1 As Divider
    Friend WithEvents ComboSprache As ComboBox
    Friend WithEvents LblKatBildHinweis As Label
    Friend WithEvents LblKatNr As Label
    Friend WithEvents PBoxKatBild As PictureBox
    Friend WithEvents LblSprache As Label
    Friend WithEvents LblBild1 As Label
    Friend WithEvents CmdBild1 As Button
    Friend WithEvents TxtID As TextBox
    Friend WithEvents TxtBild1 As TextBox
    Friend WithEvents TxtNr As TextBox
    Friend WithEvents CmdFeldListeAktualisieren As Button
    Friend WithEvents TxtBez As TextBox
    Friend WithEvents ChkVisible As CheckBox
    Friend WithEvents LblBez As Label
    Friend WithEvents CmdNeu As Button
    Friend WithEvents CmdLoeschen As Button
    Friend WithEvents CmdImport As Button
    Friend WithEvents ImageList As ImageList
End Class
