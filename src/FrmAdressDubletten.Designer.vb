<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmAdressDubletten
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FrmAdressDubletten))
        Dim TabControlStyle5 As PureComponents.EntrySet.Controls.TabControlStyle = New PureComponents.EntrySet.Controls.TabControlStyle()
        Dim TabButtonStyle5 As PureComponents.EntrySet.Controls.TabButtonStyle = New PureComponents.EntrySet.Controls.TabButtonStyle()
        Dim LightGridImageResources4 As PureComponents.EntrySet.Lists.LightGridImageResources = New PureComponents.EntrySet.Lists.LightGridImageResources()
        Dim LightGridLocalization4 As PureComponents.EntrySet.Lists.LightGridLocalization = New PureComponents.EntrySet.Lists.LightGridLocalization()
        Dim LightGridLocalizationEditorValidation4 As PureComponents.EntrySet.Lists.LightGridLocalizationEditorValidation = New PureComponents.EntrySet.Lists.LightGridLocalizationEditorValidation()
        Dim LightGridLocalizationFilterMenu4 As PureComponents.EntrySet.Lists.LightGridLocalizationFilterMenu = New PureComponents.EntrySet.Lists.LightGridLocalizationFilterMenu()
        Dim LightGridLocalizationFilterRow4 As PureComponents.EntrySet.Lists.LightGridLocalizationFilterRow = New PureComponents.EntrySet.Lists.LightGridLocalizationFilterRow()
        Dim LightGridLocalizationListNavigatorRow4 As PureComponents.EntrySet.Lists.LightGridLocalizationListNavigatorRow = New PureComponents.EntrySet.Lists.LightGridLocalizationListNavigatorRow()
        Dim LightGridLocalizationTotalRow4 As PureComponents.EntrySet.Lists.LightGridLocalizationTotalRow = New PureComponents.EntrySet.Lists.LightGridLocalizationTotalRow()
        Dim LightGridStyle5 As PureComponents.EntrySet.Lists.LightGridStyle = New PureComponents.EntrySet.Lists.LightGridStyle()
        Dim LightGridBackgroundStyle5 As PureComponents.EntrySet.Lists.LightGridBackgroundStyle = New PureComponents.EntrySet.Lists.LightGridBackgroundStyle()
        Dim LightGridBandStyle5 As PureComponents.EntrySet.Lists.LightGridBandStyle = New PureComponents.EntrySet.Lists.LightGridBandStyle()
        Dim LightGridColumnHeaderStyle5 As PureComponents.EntrySet.Lists.LightGridColumnHeaderStyle = New PureComponents.EntrySet.Lists.LightGridColumnHeaderStyle()
        Dim LightGridFilterStyle5 As PureComponents.EntrySet.Lists.LightGridFilterStyle = New PureComponents.EntrySet.Lists.LightGridFilterStyle()
        Dim resources5 As PureComponents.EntrySet.Lists.LightGridFxRowStyle = New PureComponents.EntrySet.Lists.LightGridFxRowStyle()
        Dim LightGridHeaderStyle5 As PureComponents.EntrySet.Lists.LightGridHeaderStyle = New PureComponents.EntrySet.Lists.LightGridHeaderStyle()
        Dim resources6 As PureComponents.EntrySet.Lists.LightGridInsertStyle = New PureComponents.EntrySet.Lists.LightGridInsertStyle()
        Dim LightGridListNavigatorStyle5 As PureComponents.EntrySet.Lists.LightGridListNavigatorStyle = New PureComponents.EntrySet.Lists.LightGridListNavigatorStyle()
        Dim LightGridListStyle5 As PureComponents.EntrySet.Lists.LightGridListStyle = New PureComponents.EntrySet.Lists.LightGridListStyle()
        Dim LightGridRowHeaderStyle5 As PureComponents.EntrySet.Lists.LightGridRowHeaderStyle = New PureComponents.EntrySet.Lists.LightGridRowHeaderStyle()
        Dim LightGridStatusRowStyle5 As PureComponents.EntrySet.Lists.LightGridStatusRowStyle = New PureComponents.EntrySet.Lists.LightGridStatusRowStyle()
        Dim LightGridTotalRowStyle5 As PureComponents.EntrySet.Lists.LightGridTotalRowStyle = New PureComponents.EntrySet.Lists.LightGridTotalRowStyle()
        Dim LightGridImageResources5 As PureComponents.EntrySet.Lists.LightGridImageResources = New PureComponents.EntrySet.Lists.LightGridImageResources()
        Dim LightGridLocalization5 As PureComponents.EntrySet.Lists.LightGridLocalization = New PureComponents.EntrySet.Lists.LightGridLocalization()
        Dim LightGridLocalizationEditorValidation5 As PureComponents.EntrySet.Lists.LightGridLocalizationEditorValidation = New PureComponents.EntrySet.Lists.LightGridLocalizationEditorValidation()
        Dim LightGridLocalizationFilterMenu5 As PureComponents.EntrySet.Lists.LightGridLocalizationFilterMenu = New PureComponents.EntrySet.Lists.LightGridLocalizationFilterMenu()
        Dim LightGridLocalizationFilterRow5 As PureComponents.EntrySet.Lists.LightGridLocalizationFilterRow = New PureComponents.EntrySet.Lists.LightGridLocalizationFilterRow()
        Dim LightGridLocalizationListNavigatorRow5 As PureComponents.EntrySet.Lists.LightGridLocalizationListNavigatorRow = New PureComponents.EntrySet.Lists.LightGridLocalizationListNavigatorRow()
        Dim LightGridLocalizationTotalRow5 As PureComponents.EntrySet.Lists.LightGridLocalizationTotalRow = New PureComponents.EntrySet.Lists.LightGridLocalizationTotalRow()
        Dim LightGridStyle6 As PureComponents.EntrySet.Lists.LightGridStyle = New PureComponents.EntrySet.Lists.LightGridStyle()
        Dim LightGridBackgroundStyle6 As PureComponents.EntrySet.Lists.LightGridBackgroundStyle = New PureComponents.EntrySet.Lists.LightGridBackgroundStyle()
        Dim LightGridBandStyle6 As PureComponents.EntrySet.Lists.LightGridBandStyle = New PureComponents.EntrySet.Lists.LightGridBandStyle()
        Dim LightGridColumnHeaderStyle6 As PureComponents.EntrySet.Lists.LightGridColumnHeaderStyle = New PureComponents.EntrySet.Lists.LightGridColumnHeaderStyle()
        Dim LightGridFilterStyle6 As PureComponents.EntrySet.Lists.LightGridFilterStyle = New PureComponents.EntrySet.Lists.LightGridFilterStyle()
        Dim resources7 As PureComponents.EntrySet.Lists.LightGridFxRowStyle = New PureComponents.EntrySet.Lists.LightGridFxRowStyle()
        Dim LightGridHeaderStyle6 As PureComponents.EntrySet.Lists.LightGridHeaderStyle = New PureComponents.EntrySet.Lists.LightGridHeaderStyle()
        Dim resources8 As PureComponents.EntrySet.Lists.LightGridInsertStyle = New PureComponents.EntrySet.Lists.LightGridInsertStyle()
        Dim LightGridListNavigatorStyle6 As PureComponents.EntrySet.Lists.LightGridListNavigatorStyle = New PureComponents.EntrySet.Lists.LightGridListNavigatorStyle()
        Dim LightGridListStyle6 As PureComponents.EntrySet.Lists.LightGridListStyle = New PureComponents.EntrySet.Lists.LightGridListStyle()
        Dim LightGridRowHeaderStyle6 As PureComponents.EntrySet.Lists.LightGridRowHeaderStyle = New PureComponents.EntrySet.Lists.LightGridRowHeaderStyle()
        Dim LightGridStatusRowStyle6 As PureComponents.EntrySet.Lists.LightGridStatusRowStyle = New PureComponents.EntrySet.Lists.LightGridStatusRowStyle()
        Dim LightGridTotalRowStyle6 As PureComponents.EntrySet.Lists.LightGridTotalRowStyle = New PureComponents.EntrySet.Lists.LightGridTotalRowStyle()
        Dim LightGridImageResources6 As PureComponents.EntrySet.Lists.LightGridImageResources = New PureComponents.EntrySet.Lists.LightGridImageResources()
        Dim LightGridLocalization6 As PureComponents.EntrySet.Lists.LightGridLocalization = New PureComponents.EntrySet.Lists.LightGridLocalization()
        Dim LightGridLocalizationEditorValidation6 As PureComponents.EntrySet.Lists.LightGridLocalizationEditorValidation = New PureComponents.EntrySet.Lists.LightGridLocalizationEditorValidation()
        Dim LightGridLocalizationFilterMenu6 As PureComponents.EntrySet.Lists.LightGridLocalizationFilterMenu = New PureComponents.EntrySet.Lists.LightGridLocalizationFilterMenu()
        Dim LightGridLocalizationFilterRow6 As PureComponents.EntrySet.Lists.LightGridLocalizationFilterRow = New PureComponents.EntrySet.Lists.LightGridLocalizationFilterRow()
        Dim LightGridLocalizationListNavigatorRow6 As PureComponents.EntrySet.Lists.LightGridLocalizationListNavigatorRow = New PureComponents.EntrySet.Lists.LightGridLocalizationListNavigatorRow()
        Dim LightGridLocalizationTotalRow6 As PureComponents.EntrySet.Lists.LightGridLocalizationTotalRow = New PureComponents.EntrySet.Lists.LightGridLocalizationTotalRow()
        Dim LightGridStyle7 As PureComponents.EntrySet.Lists.LightGridStyle = New PureComponents.EntrySet.Lists.LightGridStyle()
        Dim LightGridBackgroundStyle7 As PureComponents.EntrySet.Lists.LightGridBackgroundStyle = New PureComponents.EntrySet.Lists.LightGridBackgroundStyle()
        Dim LightGridBandStyle7 As PureComponents.EntrySet.Lists.LightGridBandStyle = New PureComponents.EntrySet.Lists.LightGridBandStyle()
        Dim LightGridColumnHeaderStyle7 As PureComponents.EntrySet.Lists.LightGridColumnHeaderStyle = New PureComponents.EntrySet.Lists.LightGridColumnHeaderStyle()
        Dim LightGridFilterStyle7 As PureComponents.EntrySet.Lists.LightGridFilterStyle = New PureComponents.EntrySet.Lists.LightGridFilterStyle()
        Dim resources9 As PureComponents.EntrySet.Lists.LightGridFxRowStyle = New PureComponents.EntrySet.Lists.LightGridFxRowStyle()
        Dim LightGridHeaderStyle7 As PureComponents.EntrySet.Lists.LightGridHeaderStyle = New PureComponents.EntrySet.Lists.LightGridHeaderStyle()
        Dim resources10 As PureComponents.EntrySet.Lists.LightGridInsertStyle = New PureComponents.EntrySet.Lists.LightGridInsertStyle()
        Dim LightGridListNavigatorStyle7 As PureComponents.EntrySet.Lists.LightGridListNavigatorStyle = New PureComponents.EntrySet.Lists.LightGridListNavigatorStyle()
        Dim LightGridListStyle7 As PureComponents.EntrySet.Lists.LightGridListStyle = New PureComponents.EntrySet.Lists.LightGridListStyle()
        Dim LightGridRowHeaderStyle7 As PureComponents.EntrySet.Lists.LightGridRowHeaderStyle = New PureComponents.EntrySet.Lists.LightGridRowHeaderStyle()
        Dim LightGridStatusRowStyle7 As PureComponents.EntrySet.Lists.LightGridStatusRowStyle = New PureComponents.EntrySet.Lists.LightGridStatusRowStyle()
        Dim LightGridTotalRowStyle7 As PureComponents.EntrySet.Lists.LightGridTotalRowStyle = New PureComponents.EntrySet.Lists.LightGridTotalRowStyle()
        Me.PanelGanzOben = New System.Windows.Forms.Panel()
        Me.CmdAlleLöschen = New System.Windows.Forms.Button()
        Me.PBoxCS = New System.Windows.Forms.PictureBox()
        Me.CmdExit = New System.Windows.Forms.Button()
        Me.LblBPAdrNr = New System.Windows.Forms.Label()
        Me.LblSWCustomerID = New System.Windows.Forms.Label()
        Me.lblHeadline = New System.Windows.Forms.Label()
        Me.TP_OhneKK = New PureComponents.EntrySet.Controls.TabPage()
        Me.DGVShop_OhneKK = New PureComponents.EntrySet.Lists.LightGrid()
        Me.DGVBP = New PureComponents.EntrySet.Lists.LightGrid()
        Me.DGVSHOP = New PureComponents.EntrySet.Lists.LightGrid()
        Me.Timer_SetLayoutOrderShop = New System.Windows.Forms.Timer(Me.components)
        Me.LblHinweis = New System.Windows.Forms.Label()
        Me.CmdNeueAdr = New System.Windows.Forms.Button()
        Me.CmdNeuerAsp = New System.Windows.Forms.Button()
        Me.CmdDebug = New System.Windows.Forms.Button()
        Me.PanelOben = New System.Windows.Forms.Panel()
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer()
        Me.SplitContainer2 = New System.Windows.Forms.SplitContainer()
        Me.PanelGanzOben.SuspendLayout()
        CType(Me.PBoxCS, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TP_OhneKK.SuspendLayout()
        CType(Me.DGVShop_OhneKK, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DGVBP, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DGVSHOP, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.PanelOben.SuspendLayout()
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.Panel2.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        CType(Me.SplitContainer2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer2.Panel1.SuspendLayout()
        Me.SplitContainer2.Panel2.SuspendLayout()
        Me.SplitContainer2.SuspendLayout()
        Me.SuspendLayout()
        '
        'PanelGanzOben
        '
        Me.PanelGanzOben.BackColor = System.Drawing.Color.SteelBlue
        Me.PanelGanzOben.Controls.Add(Me.CmdAlleLöschen)
        Me.PanelGanzOben.Controls.Add(Me.PBoxCS)
        Me.PanelGanzOben.Controls.Add(Me.CmdExit)
        Me.PanelGanzOben.Controls.Add(Me.LblBPAdrNr)
        Me.PanelGanzOben.Controls.Add(Me.LblSWCustomerID)
        Me.PanelGanzOben.Controls.Add(Me.lblHeadline)
        Me.PanelGanzOben.Dock = System.Windows.Forms.DockStyle.Top
        Me.PanelGanzOben.Location = New System.Drawing.Point(0, 0)
        Me.PanelGanzOben.Name = "PanelGanzOben"
        Me.PanelGanzOben.Size = New System.Drawing.Size(624, 43)
        Me.PanelGanzOben.TabIndex = 1
        '
        'CmdAlleLöschen
        '
        Me.CmdAlleLöschen.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CmdAlleLöschen.Location = New System.Drawing.Point(373, 8)
        Me.CmdAlleLöschen.Name = "CmdAlleLöschen"
        Me.CmdAlleLöschen.Size = New System.Drawing.Size(169, 25)
        Me.CmdAlleLöschen.TabIndex = 27
        Me.CmdAlleLöschen.Text = "Alle Dubletten löschen (klick)"
        Me.CmdAlleLöschen.UseVisualStyleBackColor = True
        '
        'PBoxCS
        '
        Me.PBoxCS.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PBoxCS.Image = CType(resources.GetObject("PBoxCS.Image"), System.Drawing.Image)
        Me.PBoxCS.Location = New System.Drawing.Point(564, 3)
        Me.PBoxCS.Name = "PBoxCS"
        Me.PBoxCS.Size = New System.Drawing.Size(48, 40)
        Me.PBoxCS.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.PBoxCS.TabIndex = 26
        Me.PBoxCS.TabStop = False
        '
        'CmdExit
        '
        Me.CmdExit.Image = My.Resources.Resources.Door
        Me.CmdExit.Location = New System.Drawing.Point(12, 5)
        Me.CmdExit.Name = "CmdExit"
        Me.CmdExit.Size = New System.Drawing.Size(30, 30)
        Me.CmdExit.TabIndex = 11
        Me.CmdExit.UseVisualStyleBackColor = True
        '
        'LblBPAdrNr
        '
        Me.LblBPAdrNr.AutoSize = True
        Me.LblBPAdrNr.Location = New System.Drawing.Point(343, 22)
        Me.LblBPAdrNr.Name = "LblBPAdrNr"
        Me.LblBPAdrNr.Size = New System.Drawing.Size(48, 13)
        Me.LblBPAdrNr.TabIndex = 25
        Me.LblBPAdrNr.Text = "BPAdrNr"
        '
        'LblSWCustomerID
        '
        Me.LblSWCustomerID.AutoSize = True
        Me.LblSWCustomerID.Location = New System.Drawing.Point(343, 9)
        Me.LblSWCustomerID.Name = "LblSWCustomerID"
        Me.LblSWCustomerID.Size = New System.Drawing.Size(80, 13)
        Me.LblSWCustomerID.TabIndex = 24
        Me.LblSWCustomerID.Text = "SWCustomerID"
        '
        'lblHeadline
        '
        Me.lblHeadline.AutoSize = True
        Me.lblHeadline.BackColor = System.Drawing.Color.SteelBlue
        Me.lblHeadline.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblHeadline.ForeColor = System.Drawing.Color.White
        Me.lblHeadline.Location = New System.Drawing.Point(48, 9)
        Me.lblHeadline.Name = "lblHeadline"
        Me.lblHeadline.Size = New System.Drawing.Size(232, 24)
        Me.lblHeadline.TabIndex = 1
        Me.lblHeadline.Text = "Adressdubletten zuweisen"
        '
        'TP_OhneKK
        '
        Me.TP_OhneKK.Controls.Add(Me.DGVShop_OhneKK)
        Me.TP_OhneKK.Location = New System.Drawing.Point(1, 22)
        Me.TP_OhneKK.Name = "TP_OhneKK"
        Me.TP_OhneKK.Size = New System.Drawing.Size(328, 458)
        TabControlStyle5.TabButtonStyle = TabButtonStyle5
        Me.TP_OhneKK.Style = TabControlStyle5
        Me.TP_OhneKK.TabIndex = 1
        Me.TP_OhneKK.Text = "ohne Kundenkonto"
        '
        'DGVShop_OhneKK
        '
        Me.DGVShop_OhneKK.AllowBanding = True
        Me.DGVShop_OhneKK.AllowColumnWidthChange = False
        Me.DGVShop_OhneKK.AllowDeleting = False
        Me.DGVShop_OhneKK.AllowFixedColumnChange = False
        Me.DGVShop_OhneKK.AllowRowHeightChange = False
        Me.DGVShop_OhneKK.AllowSorting = False
        Me.DGVShop_OhneKK.CellWordWrap = True
        Me.DGVShop_OhneKK.Dock = System.Windows.Forms.DockStyle.Fill
        Me.DGVShop_OhneKK.HeaderText = "Adresse im Shop ohne Kundenkonto"
        Me.DGVShop_OhneKK.ImageResources = LightGridImageResources4
        LightGridLocalization4.EditorValidation = LightGridLocalizationEditorValidation4
        LightGridLocalizationFilterMenu4.FxRow = "Fx Row"
        LightGridLocalization4.FilterMenu = LightGridLocalizationFilterMenu4
        LightGridLocalization4.FilterRow = LightGridLocalizationFilterRow4
        LightGridLocalization4.ListNavigatorRow = LightGridLocalizationListNavigatorRow4
        LightGridLocalization4.TotalRow = LightGridLocalizationTotalRow4
        Me.DGVShop_OhneKK.Localization = LightGridLocalization4
        Me.DGVShop_OhneKK.Location = New System.Drawing.Point(0, 0)
        Me.DGVShop_OhneKK.Name = "DGVShop_OhneKK"
        Me.DGVShop_OhneKK.ShowColumnHeader = False
        Me.DGVShop_OhneKK.ShowFilterRow = False
        Me.DGVShop_OhneKK.ShowFxText = False
        Me.DGVShop_OhneKK.ShowInsertRow = False
        Me.DGVShop_OhneKK.ShowListNavigator = False
        Me.DGVShop_OhneKK.ShowSelectedCellBorder = False
        Me.DGVShop_OhneKK.ShowStatusRow = False
        Me.DGVShop_OhneKK.ShowTotalRow = False
        Me.DGVShop_OhneKK.Size = New System.Drawing.Size(328, 458)
        Me.DGVShop_OhneKK.StatusRowText = "Statustext"
        LightGridStyle5.BackgroundStyle = LightGridBackgroundStyle5
        LightGridStyle5.BandStyle = LightGridBandStyle5
        LightGridStyle5.ColumnHeaderStyle = LightGridColumnHeaderStyle5
        LightGridStyle5.FilterStyle = LightGridFilterStyle5
        resources5.FxForeColor = System.Drawing.Color.LightSlateGray
        LightGridStyle5.FxRowStyle = resources5
        LightGridStyle5.GridHeaderStyle = LightGridHeaderStyle5
        resources6.LineColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        LightGridStyle5.InsertStyle = resources6
        LightGridStyle5.ListNavigatorStyle = LightGridListNavigatorStyle5
        LightGridStyle5.ListStyle = LightGridListStyle5
        LightGridStyle5.RowHeaderStyle = LightGridRowHeaderStyle5
        LightGridStyle5.StatusRowStyle = LightGridStatusRowStyle5
        LightGridTotalRowStyle5.Width = 90
        LightGridStyle5.TotalRowStyle = LightGridTotalRowStyle5
        Me.DGVShop_OhneKK.Style = LightGridStyle5
        Me.DGVShop_OhneKK.TabIndex = 3
        '
        'DGVBP
        '
        Me.DGVBP.AllowBanding = True
        Me.DGVBP.AllowColumnWidthChange = False
        Me.DGVBP.AllowDeleting = False
        Me.DGVBP.AllowFixedColumnChange = False
        Me.DGVBP.AllowRowHeightChange = False
        Me.DGVBP.AllowSorting = False
        Me.DGVBP.CellWordWrap = True
        Me.DGVBP.Dock = System.Windows.Forms.DockStyle.Fill
        Me.DGVBP.HeaderText = "Adresse im büro+"
        Me.DGVBP.ImageResources = LightGridImageResources5
        LightGridLocalization5.EditorValidation = LightGridLocalizationEditorValidation5
        LightGridLocalizationFilterMenu5.FxRow = "Fx Row"
        LightGridLocalization5.FilterMenu = LightGridLocalizationFilterMenu5
        LightGridLocalization5.FilterRow = LightGridLocalizationFilterRow5
        LightGridLocalization5.ListNavigatorRow = LightGridLocalizationListNavigatorRow5
        LightGridLocalization5.TotalRow = LightGridLocalizationTotalRow5
        Me.DGVBP.Localization = LightGridLocalization5
        Me.DGVBP.Location = New System.Drawing.Point(0, 0)
        Me.DGVBP.Name = "DGVBP"
        Me.DGVBP.ShowColumnHeader = False
        Me.DGVBP.ShowFilterRow = False
        Me.DGVBP.ShowFxText = False
        Me.DGVBP.ShowInsertRow = False
        Me.DGVBP.ShowListNavigator = False
        Me.DGVBP.ShowSelectedCellBorder = False
        Me.DGVBP.ShowStatusRow = False
        Me.DGVBP.ShowTotalRow = False
        Me.DGVBP.Size = New System.Drawing.Size(219, 342)
        Me.DGVBP.StatusRowText = "Statustext"
        LightGridStyle6.BackgroundStyle = LightGridBackgroundStyle6
        LightGridStyle6.BandStyle = LightGridBandStyle6
        LightGridStyle6.ColumnHeaderStyle = LightGridColumnHeaderStyle6
        LightGridStyle6.FilterStyle = LightGridFilterStyle6
        resources7.FxForeColor = System.Drawing.Color.LightSlateGray
        LightGridStyle6.FxRowStyle = resources7
        LightGridStyle6.GridHeaderStyle = LightGridHeaderStyle6
        resources8.LineColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        LightGridStyle6.InsertStyle = resources8
        LightGridStyle6.ListNavigatorStyle = LightGridListNavigatorStyle6
        LightGridListStyle6.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        LightGridStyle6.ListStyle = LightGridListStyle6
        LightGridStyle6.RowHeaderStyle = LightGridRowHeaderStyle6
        LightGridStyle6.StatusRowStyle = LightGridStatusRowStyle6
        LightGridTotalRowStyle6.Width = 90
        LightGridStyle6.TotalRowStyle = LightGridTotalRowStyle6
        Me.DGVBP.Style = LightGridStyle6
        Me.DGVBP.TabIndex = 6
        '
        'DGVSHOP
        '
        Me.DGVSHOP.AllowBanding = True
        Me.DGVSHOP.AllowColumnWidthChange = False
        Me.DGVSHOP.AllowDeleting = False
        Me.DGVSHOP.AllowFixedColumnChange = False
        Me.DGVSHOP.AllowRowHeightChange = False
        Me.DGVSHOP.AllowSorting = False
        Me.DGVSHOP.CellWordWrap = True
        Me.DGVSHOP.Dock = System.Windows.Forms.DockStyle.Fill
        Me.DGVSHOP.HeaderText = "Adresse im Shop mit Kundenkonto"
        Me.DGVSHOP.ImageResources = LightGridImageResources6
        LightGridLocalization6.EditorValidation = LightGridLocalizationEditorValidation6
        LightGridLocalizationFilterMenu6.FxRow = "Fx Row"
        LightGridLocalization6.FilterMenu = LightGridLocalizationFilterMenu6
        LightGridLocalization6.FilterRow = LightGridLocalizationFilterRow6
        LightGridLocalization6.ListNavigatorRow = LightGridLocalizationListNavigatorRow6
        LightGridLocalization6.TotalRow = LightGridLocalizationTotalRow6
        Me.DGVSHOP.Localization = LightGridLocalization6
        Me.DGVSHOP.Location = New System.Drawing.Point(0, 0)
        Me.DGVSHOP.Name = "DGVSHOP"
        Me.DGVSHOP.ShowColumnHeader = False
        Me.DGVSHOP.ShowFilterRow = False
        Me.DGVSHOP.ShowFxText = False
        Me.DGVSHOP.ShowInsertRow = False
        Me.DGVSHOP.ShowListNavigator = False
        Me.DGVSHOP.ShowSelectedCellBorder = False
        Me.DGVSHOP.ShowStatusRow = False
        Me.DGVSHOP.ShowTotalRow = False
        Me.DGVSHOP.Size = New System.Drawing.Size(221, 342)
        Me.DGVSHOP.StatusRowText = "Statustext"
        LightGridStyle7.BackgroundStyle = LightGridBackgroundStyle7
        LightGridStyle7.BandStyle = LightGridBandStyle7
        LightGridStyle7.ColumnHeaderStyle = LightGridColumnHeaderStyle7
        LightGridStyle7.FilterStyle = LightGridFilterStyle7
        resources9.FxForeColor = System.Drawing.Color.LightSlateGray
        LightGridStyle7.FxRowStyle = resources9
        LightGridStyle7.GridHeaderStyle = LightGridHeaderStyle7
        resources10.LineColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        LightGridStyle7.InsertStyle = resources10
        LightGridStyle7.ListNavigatorStyle = LightGridListNavigatorStyle7
        LightGridListStyle7.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        LightGridStyle7.ListStyle = LightGridListStyle7
        LightGridStyle7.RowHeaderStyle = LightGridRowHeaderStyle7
        LightGridStyle7.StatusRowStyle = LightGridStatusRowStyle7
        LightGridTotalRowStyle7.Width = 90
        LightGridStyle7.TotalRowStyle = LightGridTotalRowStyle7
        Me.DGVSHOP.Style = LightGridStyle7
        Me.DGVSHOP.TabIndex = 9
        '
        'Timer_SetLayoutOrderShop
        '
        '
        'LblHinweis
        '
        Me.LblHinweis.BackColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.LblHinweis.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LblHinweis.Location = New System.Drawing.Point(9, 3)
        Me.LblHinweis.Name = "LblHinweis"
        Me.LblHinweis.Size = New System.Drawing.Size(709, 39)
        Me.LblHinweis.TabIndex = 10
        Me.LblHinweis.Text = "Adresse abcdef wurde angelegt"
        Me.LblHinweis.Visible = False
        '
        'CmdNeueAdr
        '
        Me.CmdNeueAdr.Image = My.Resources.Resources.designer
        Me.CmdNeueAdr.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.CmdNeueAdr.Location = New System.Drawing.Point(15, 4)
        Me.CmdNeueAdr.Name = "CmdNeueAdr"
        Me.CmdNeueAdr.Size = New System.Drawing.Size(128, 64)
        Me.CmdNeueAdr.TabIndex = 11
        Me.CmdNeueAdr.Text = "neue Adresse"
        Me.CmdNeueAdr.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.CmdNeueAdr.UseVisualStyleBackColor = True
        '
        'CmdNeuerAsp
        '
        Me.CmdNeuerAsp.Image = My.Resources.Resources.aim
        Me.CmdNeuerAsp.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.CmdNeuerAsp.Location = New System.Drawing.Point(15, 74)
        Me.CmdNeuerAsp.Name = "CmdNeuerAsp"
        Me.CmdNeuerAsp.Size = New System.Drawing.Size(128, 64)
        Me.CmdNeuerAsp.TabIndex = 12
        Me.CmdNeuerAsp.Text = "neuer Ansprechpartner"
        Me.CmdNeuerAsp.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.CmdNeuerAsp.UseVisualStyleBackColor = True
        '
        'CmdDebug
        '
        Me.CmdDebug.Location = New System.Drawing.Point(46, 144)
        Me.CmdDebug.Name = "CmdDebug"
        Me.CmdDebug.Size = New System.Drawing.Size(73, 61)
        Me.CmdDebug.TabIndex = 13
        Me.CmdDebug.Text = "Debug"
        Me.CmdDebug.UseVisualStyleBackColor = True
        Me.CmdDebug.Visible = False
        '
        'PanelOben
        '
        Me.PanelOben.Controls.Add(Me.LblHinweis)
        Me.PanelOben.Dock = System.Windows.Forms.DockStyle.Top
        Me.PanelOben.Location = New System.Drawing.Point(0, 43)
        Me.PanelOben.Name = "PanelOben"
        Me.PanelOben.Size = New System.Drawing.Size(624, 47)
        Me.PanelOben.TabIndex = 14
        '
        'SplitContainer1
        '
        Me.SplitContainer1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.SplitContainer1.Location = New System.Drawing.Point(12, 90)
        Me.SplitContainer1.Name = "SplitContainer1"
        '
        'SplitContainer1.Panel1
        '
        Me.SplitContainer1.Panel1.Controls.Add(Me.DGVSHOP)
        Me.SplitContainer1.Panel1MinSize = 100
        '
        'SplitContainer1.Panel2
        '
        Me.SplitContainer1.Panel2.Controls.Add(Me.SplitContainer2)
        Me.SplitContainer1.Panel2MinSize = 200
        Me.SplitContainer1.Size = New System.Drawing.Size(600, 342)
        Me.SplitContainer1.SplitterDistance = 221
        Me.SplitContainer1.TabIndex = 15
        '
        'SplitContainer2
        '
        Me.SplitContainer2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer2.FixedPanel = System.Windows.Forms.FixedPanel.Panel1
        Me.SplitContainer2.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainer2.Name = "SplitContainer2"
        '
        'SplitContainer2.Panel1
        '
        Me.SplitContainer2.Panel1.Controls.Add(Me.CmdNeueAdr)
        Me.SplitContainer2.Panel1.Controls.Add(Me.CmdNeuerAsp)
        Me.SplitContainer2.Panel1.Controls.Add(Me.CmdDebug)
        Me.SplitContainer2.Panel1MinSize = 150
        '
        'SplitContainer2.Panel2
        '
        Me.SplitContainer2.Panel2.Controls.Add(Me.DGVBP)
        Me.SplitContainer2.Panel2MinSize = 150
        Me.SplitContainer2.Size = New System.Drawing.Size(375, 342)
        Me.SplitContainer2.SplitterDistance = 152
        Me.SplitContainer2.TabIndex = 0
        '
        'FrmAdressDubletten
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.LightSteelBlue
        Me.ClientSize = New System.Drawing.Size(624, 444)
        Me.ControlBox = False
        Me.Controls.Add(Me.SplitContainer1)
        Me.Controls.Add(Me.PanelOben)
        Me.Controls.Add(Me.PanelGanzOben)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.SizableToolWindow
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(640, 460)
        Me.Name = "FrmAdressDubletten"
        Me.ShowIcon = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.TopMost = True
        Me.PanelGanzOben.ResumeLayout(False)
        Me.PanelGanzOben.PerformLayout()
        CType(Me.PBoxCS, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TP_OhneKK.ResumeLayout(False)
        CType(Me.DGVShop_OhneKK, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DGVBP, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DGVSHOP, System.ComponentModel.ISupportInitialize).EndInit()
        Me.PanelOben.ResumeLayout(False)
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel2.ResumeLayout(False)
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer1.ResumeLayout(False)
        Me.SplitContainer2.Panel1.ResumeLayout(False)
        Me.SplitContainer2.Panel2.ResumeLayout(False)
        CType(Me.SplitContainer2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer2.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents PanelGanzOben As System.Windows.Forms.Panel
    Friend WithEvents lblHeadline As System.Windows.Forms.Label
    Friend WithEvents TP_OhneKK As PureComponents.EntrySet.Controls.TabPage
    Friend WithEvents Timer_SetLayoutOrderShop As System.Windows.Forms.Timer
    Friend WithEvents DGVShop_OhneKK As PureComponents.EntrySet.Lists.LightGrid
    Friend WithEvents DGVBP As PureComponents.EntrySet.Lists.LightGrid
    Friend WithEvents DGVSHOP As PureComponents.EntrySet.Lists.LightGrid
    Friend WithEvents CmdExit As System.Windows.Forms.Button
    Friend WithEvents LblBPAdrNr As System.Windows.Forms.Label
    Friend WithEvents LblSWCustomerID As System.Windows.Forms.Label
    Friend WithEvents LblHinweis As System.Windows.Forms.Label
    Friend WithEvents CmdNeueAdr As System.Windows.Forms.Button
    Friend WithEvents CmdNeuerAsp As System.Windows.Forms.Button
    Friend WithEvents CmdDebug As System.Windows.Forms.Button
    Friend WithEvents PBoxCS As System.Windows.Forms.PictureBox
    Friend WithEvents CmdAlleLöschen As System.Windows.Forms.Button
    Friend WithEvents PanelOben As System.Windows.Forms.Panel
    Friend WithEvents SplitContainer1 As System.Windows.Forms.SplitContainer
    Friend WithEvents SplitContainer2 As System.Windows.Forms.SplitContainer
End Class
