<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmEinstSyncArtikDokumente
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
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim CheckBoxStyle1 As PureComponents.EntrySet.Controls.CheckBoxStyle = New PureComponents.EntrySet.Controls.CheckBoxStyle()
        Dim CheckSignStyle1 As PureComponents.EntrySet.Controls.CheckSignStyle = New PureComponents.EntrySet.Controls.CheckSignStyle()
        Dim CheckBoxLabelStyle1 As PureComponents.EntrySet.Controls.CheckBoxLabelStyle = New PureComponents.EntrySet.Controls.CheckBoxLabelStyle()
        Dim Mark11 As PureComponents.EntrySet.Mark = New PureComponents.EntrySet.Mark()
        Dim MarkStyle11 As PureComponents.EntrySet.MarkStyle = New PureComponents.EntrySet.MarkStyle()
        Dim Mark12 As PureComponents.EntrySet.Mark = New PureComponents.EntrySet.Mark()
        Dim MarkStyle12 As PureComponents.EntrySet.MarkStyle = New PureComponents.EntrySet.MarkStyle()
        Dim ScreenTip2 As PureComponents.EntrySet.Controls.ScreenTip = New PureComponents.EntrySet.Controls.ScreenTip()
        Dim StickyLabel2 As PureComponents.EntrySet.Controls.StickyLabel = New PureComponents.EntrySet.Controls.StickyLabel()
        Dim ComboBoxStyle2 As PureComponents.EntrySet.Controls.ComboBoxStyle = New PureComponents.EntrySet.Controls.ComboBoxStyle()
        Dim ComboBoxStyleList2 As PureComponents.EntrySet.Controls.ComboBoxStyleList = New PureComponents.EntrySet.Controls.ComboBoxStyleList()
        Dim ComboBoxStyleListItem2 As PureComponents.EntrySet.Controls.ComboBoxStyleListItem = New PureComponents.EntrySet.Controls.ComboBoxStyleListItem()
        Dim ControlProgressStyle2 As PureComponents.EntrySet.Controls.ControlProgressStyle = New PureComponents.EntrySet.Controls.ControlProgressStyle()
        Dim Mark13 As PureComponents.EntrySet.Mark = New PureComponents.EntrySet.Mark()
        Dim MarkStyle13 As PureComponents.EntrySet.MarkStyle = New PureComponents.EntrySet.MarkStyle()
        Dim Mark14 As PureComponents.EntrySet.Mark = New PureComponents.EntrySet.Mark()
        Dim MarkStyle14 As PureComponents.EntrySet.MarkStyle = New PureComponents.EntrySet.MarkStyle()
        Dim ScreenTip1 As PureComponents.EntrySet.Controls.ScreenTip = New PureComponents.EntrySet.Controls.ScreenTip()
        Dim StickyLabel1 As PureComponents.EntrySet.Controls.StickyLabel = New PureComponents.EntrySet.Controls.StickyLabel()
        Dim ComboBoxStyle1 As PureComponents.EntrySet.Controls.ComboBoxStyle = New PureComponents.EntrySet.Controls.ComboBoxStyle()
        Dim ComboBoxStyleList1 As PureComponents.EntrySet.Controls.ComboBoxStyleList = New PureComponents.EntrySet.Controls.ComboBoxStyleList()
        Dim ComboBoxStyleListItem1 As PureComponents.EntrySet.Controls.ComboBoxStyleListItem = New PureComponents.EntrySet.Controls.ComboBoxStyleListItem()
        Dim ControlProgressStyle1 As PureComponents.EntrySet.Controls.ControlProgressStyle = New PureComponents.EntrySet.Controls.ControlProgressStyle()
        Me.ChkNoSyncFiles = New PureComponents.EntrySet.Controls.CheckBox()
        Me.LblHeadline = New System.Windows.Forms.Label()
        Me.PanelOben = New System.Windows.Forms.Panel()
        Me.LblBPVorschauDemoDokument = New System.Windows.Forms.Label()
        Me.LblBPVorschauDemoArtikNr = New System.Windows.Forms.Label()
        Me.ComboBPVorschauDemoDokument = New PureComponents.EntrySet.Controls.ComboBox()
        Me.ComboBPVorschauDemoArtikNr = New PureComponents.EntrySet.Controls.ComboBox()
        Me.Timer_VorschauDemoNr = New System.Windows.Forms.Timer(Me.components)
        Me.LblArtikDokumentUebernehmen_Hinweis = New System.Windows.Forms.Label()
        Me.LblSC6_DOK_UEBERNEHMEN = New System.Windows.Forms.Label()
        Me.LblSC6_DOK_NAME = New System.Windows.Forms.Label()
        Me.TxtSC6_DOK_UEBERNEHMEN = New System.Windows.Forms.TextBox()
        Me.LblSC6_DOK_UEBERNEHMEN_Vorschau = New System.Windows.Forms.Label()
        Me.LblSC6_DOK_NAME_VORSCHAU = New System.Windows.Forms.Label()
        Me.TxtSC6_DOK_NAME = New System.Windows.Forms.TextBox()
        Me.LblHinweis = New System.Windows.Forms.Label()
        Me.LblSC6_DOK_METATITEL_Vorschau = New System.Windows.Forms.Label()
        Me.TxtSC6_DOK_METATITEL = New System.Windows.Forms.TextBox()
        Me.LblSC6_DOK_METATITEL = New System.Windows.Forms.Label()
        Me.LblSC6_DOK_METAALTTEXT_Vorschau = New System.Windows.Forms.Label()
        Me.TXTSC6_DOK_METAALTTEXT = New System.Windows.Forms.TextBox()
        Me.LBLSC6_DOK_METAALTTEXT = New System.Windows.Forms.Label()
        Me.CmdSC6_DOK_METAALTTEXT = New System.Windows.Forms.Button()
        Me.CmdLL_FX_SC6_DOK_METATITEL = New System.Windows.Forms.Button()
        Me.CmdLL_FX_SC6_DOK_NAME = New System.Windows.Forms.Button()
        Me.CmdLL_FX_SC6_DOK_UEBERNEHMEN = New System.Windows.Forms.Button()
        Me.PanelOben.SuspendLayout()
        CType(Me.ComboBPVorschauDemoDokument, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ComboBPVorschauDemoArtikNr, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'ChkNoSyncFiles
        '
        Me.ChkNoSyncFiles.Description = Nothing
        Me.ChkNoSyncFiles.Location = New System.Drawing.Point(16, 47)
        Me.ChkNoSyncFiles.Name = "ChkNoSyncFiles"
        Me.ChkNoSyncFiles.Size = New System.Drawing.Size(300, 20)
        CheckBoxStyle1.CheckStyle = CheckSignStyle1
        CheckBoxStyle1.LabelStyle = CheckBoxLabelStyle1
        Me.ChkNoSyncFiles.Style = CheckBoxStyle1
        Me.ChkNoSyncFiles.TabIndex = 32
        Me.ChkNoSyncFiles.Text = "Niemals Dokumente synchronisieren"
        '
        'LblHeadline
        '
        Me.LblHeadline.AutoSize = True
        Me.LblHeadline.BackColor = System.Drawing.Color.SteelBlue
        Me.LblHeadline.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!)
        Me.LblHeadline.ForeColor = System.Drawing.Color.White
        Me.LblHeadline.Location = New System.Drawing.Point(12, 9)
        Me.LblHeadline.Name = "LblHeadline"
        Me.LblHeadline.Size = New System.Drawing.Size(107, 24)
        Me.LblHeadline.TabIndex = 1
        Me.LblHeadline.Text = "Dokumente"
        '
        'PanelOben
        '
        Me.PanelOben.BackColor = System.Drawing.Color.SteelBlue
        Me.PanelOben.Controls.Add(Me.LblBPVorschauDemoDokument)
        Me.PanelOben.Controls.Add(Me.LblBPVorschauDemoArtikNr)
        Me.PanelOben.Controls.Add(Me.ComboBPVorschauDemoDokument)
        Me.PanelOben.Controls.Add(Me.ComboBPVorschauDemoArtikNr)
        Me.PanelOben.Controls.Add(Me.LblHeadline)
        Me.PanelOben.Dock = System.Windows.Forms.DockStyle.Top
        Me.PanelOben.Location = New System.Drawing.Point(0, 0)
        Me.PanelOben.Name = "PanelOben"
        Me.PanelOben.Size = New System.Drawing.Size(722, 41)
        Me.PanelOben.TabIndex = 33
        '
        'LblBPVorschauDemoDokument
        '
        Me.LblBPVorschauDemoDokument.AutoSize = True
        Me.LblBPVorschauDemoDokument.Location = New System.Drawing.Point(491, 15)
        Me.LblBPVorschauDemoDokument.Name = "LblBPVorschauDemoDokument"
        Me.LblBPVorschauDemoDokument.Size = New System.Drawing.Size(56, 13)
        Me.LblBPVorschauDemoDokument.TabIndex = 34
        Me.LblBPVorschauDemoDokument.Text = "Dokument"
        '
        'LblBPVorschauDemoArtikNr
        '
        Me.LblBPVorschauDemoArtikNr.AutoSize = True
        Me.LblBPVorschauDemoArtikNr.Location = New System.Drawing.Point(137, 15)
        Me.LblBPVorschauDemoArtikNr.Name = "LblBPVorschauDemoArtikNr"
        Me.LblBPVorschauDemoArtikNr.Size = New System.Drawing.Size(109, 13)
        Me.LblBPVorschauDemoArtikNr.TabIndex = 34
        Me.LblBPVorschauDemoArtikNr.Text = "Vorschaudaten: ArtNr"
        '
        'ComboBPVorschauDemoDokument
        '
        Me.ComboBPVorschauDemoDokument.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.None
        Me.ComboBPVorschauDemoDokument.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.None
        Me.ComboBPVorschauDemoDokument.Description = Nothing
        Me.ComboBPVorschauDemoDokument.DropDownVisibleItems = 8
        Me.ComboBPVorschauDemoDokument.DropDownWidth = 300
        Mark11.Style = MarkStyle11
        Me.ComboBPVorschauDemoDokument.LeftMark = Mark11
        Me.ComboBPVorschauDemoDokument.Location = New System.Drawing.Point(558, 12)
        Me.ComboBPVorschauDemoDokument.Name = "ComboBPVorschauDemoDokument"
        Me.ComboBPVorschauDemoDokument.ReadOnly = True
        Mark12.Style = MarkStyle12
        Me.ComboBPVorschauDemoDokument.RightMark = Mark12
        ScreenTip2.BackColor = System.Drawing.Color.WhiteSmoke
        ScreenTip2.BorderColor = System.Drawing.Color.DarkGray
        ScreenTip2.FadeColor = System.Drawing.Color.White
        ScreenTip2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        ScreenTip2.ForeColor = System.Drawing.Color.Black
        Me.ComboBPVorschauDemoDokument.ScreenTip = ScreenTip2
        Me.ComboBPVorschauDemoDokument.Size = New System.Drawing.Size(102, 20)
        Me.ComboBPVorschauDemoDokument.StickyLabel = StickyLabel2
        ComboBoxStyleList2.ItemStyle = ComboBoxStyleListItem2
        ComboBoxStyle2.ListStyle = ComboBoxStyleList2
        ControlProgressStyle2.BackColor = System.Drawing.Color.FromArgb(CType(CType(187, Byte), Integer), CType(CType(220, Byte), Integer), CType(CType(187, Byte), Integer))
        ControlProgressStyle2.FadeColor = System.Drawing.Color.White
        ComboBoxStyle2.ProgressStyle = ControlProgressStyle2
        Me.ComboBPVorschauDemoDokument.Style = ComboBoxStyle2
        Me.ComboBPVorschauDemoDokument.TabIndex = 3
        '
        'ComboBPVorschauDemoArtikNr
        '
        Me.ComboBPVorschauDemoArtikNr.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.None
        Me.ComboBPVorschauDemoArtikNr.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.None
        Me.ComboBPVorschauDemoArtikNr.Description = Nothing
        Me.ComboBPVorschauDemoArtikNr.DropDownVisibleItems = 8
        Me.ComboBPVorschauDemoArtikNr.DropDownWidth = 300
        Mark13.Style = MarkStyle13
        Me.ComboBPVorschauDemoArtikNr.LeftMark = Mark13
        Me.ComboBPVorschauDemoArtikNr.Location = New System.Drawing.Point(252, 12)
        Me.ComboBPVorschauDemoArtikNr.Name = "ComboBPVorschauDemoArtikNr"
        Mark14.Style = MarkStyle14
        Me.ComboBPVorschauDemoArtikNr.RightMark = Mark14
        ScreenTip1.BackColor = System.Drawing.Color.WhiteSmoke
        ScreenTip1.BorderColor = System.Drawing.Color.DarkGray
        ScreenTip1.FadeColor = System.Drawing.Color.White
        ScreenTip1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        ScreenTip1.ForeColor = System.Drawing.Color.Black
        Me.ComboBPVorschauDemoArtikNr.ScreenTip = ScreenTip1
        Me.ComboBPVorschauDemoArtikNr.Size = New System.Drawing.Size(226, 20)
        Me.ComboBPVorschauDemoArtikNr.StickyLabel = StickyLabel1
        ComboBoxStyleList1.ItemStyle = ComboBoxStyleListItem1
        ComboBoxStyle1.ListStyle = ComboBoxStyleList1
        ControlProgressStyle1.BackColor = System.Drawing.Color.FromArgb(CType(CType(187, Byte), Integer), CType(CType(220, Byte), Integer), CType(CType(187, Byte), Integer))
        ControlProgressStyle1.FadeColor = System.Drawing.Color.White
        ComboBoxStyle1.ProgressStyle = ControlProgressStyle1
        Me.ComboBPVorschauDemoArtikNr.Style = ComboBoxStyle1
        Me.ComboBPVorschauDemoArtikNr.TabIndex = 2
        '
        'Timer_VorschauDemoNr
        '
        Me.Timer_VorschauDemoNr.Interval = 300
        '
        'LblArtikDokumentUebernehmen_Hinweis
        '
        Me.LblArtikDokumentUebernehmen_Hinweis.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LblArtikDokumentUebernehmen_Hinweis.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.LblArtikDokumentUebernehmen_Hinweis.Location = New System.Drawing.Point(16, 70)
        Me.LblArtikDokumentUebernehmen_Hinweis.Name = "LblArtikDokumentUebernehmen_Hinweis"
        Me.LblArtikDokumentUebernehmen_Hinweis.Size = New System.Drawing.Size(692, 83)
        Me.LblArtikDokumentUebernehmen_Hinweis.TabIndex = 34
        Me.LblArtikDokumentUebernehmen_Hinweis.Text = "Dokument übernehmen wenn..."
        '
        'LblSC6_DOK_UEBERNEHMEN
        '
        Me.LblSC6_DOK_UEBERNEHMEN.AutoSize = True
        Me.LblSC6_DOK_UEBERNEHMEN.Location = New System.Drawing.Point(62, 169)
        Me.LblSC6_DOK_UEBERNEHMEN.Name = "LblSC6_DOK_UEBERNEHMEN"
        Me.LblSC6_DOK_UEBERNEHMEN.Size = New System.Drawing.Size(72, 13)
        Me.LblSC6_DOK_UEBERNEHMEN.TabIndex = 35
        Me.LblSC6_DOK_UEBERNEHMEN.Text = "übernehmen?"
        '
        'LblSC6_DOK_NAME
        '
        Me.LblSC6_DOK_NAME.AutoSize = True
        Me.LblSC6_DOK_NAME.Location = New System.Drawing.Point(76, 230)
        Me.LblSC6_DOK_NAME.Name = "LblSC6_DOK_NAME"
        Me.LblSC6_DOK_NAME.Size = New System.Drawing.Size(58, 13)
        Me.LblSC6_DOK_NAME.TabIndex = 36
        Me.LblSC6_DOK_NAME.Text = "Dateiname"
        '
        'TxtSC6_DOK_UEBERNEHMEN
        '
        Me.TxtSC6_DOK_UEBERNEHMEN.Location = New System.Drawing.Point(140, 166)
        Me.TxtSC6_DOK_UEBERNEHMEN.Name = "TxtSC6_DOK_UEBERNEHMEN"
        Me.TxtSC6_DOK_UEBERNEHMEN.Size = New System.Drawing.Size(414, 20)
        Me.TxtSC6_DOK_UEBERNEHMEN.TabIndex = 38
        '
        'LblSC6_DOK_UEBERNEHMEN_Vorschau
        '
        Me.LblSC6_DOK_UEBERNEHMEN_Vorschau.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.LblSC6_DOK_UEBERNEHMEN_Vorschau.Location = New System.Drawing.Point(140, 189)
        Me.LblSC6_DOK_UEBERNEHMEN_Vorschau.Name = "LblSC6_DOK_UEBERNEHMEN_Vorschau"
        Me.LblSC6_DOK_UEBERNEHMEN_Vorschau.Size = New System.Drawing.Size(414, 19)
        Me.LblSC6_DOK_UEBERNEHMEN_Vorschau.TabIndex = 42
        Me.LblSC6_DOK_UEBERNEHMEN_Vorschau.Text = "Vorschau Dokument"
        '
        'LblSC6_DOK_NAME_VORSCHAU
        '
        Me.LblSC6_DOK_NAME_VORSCHAU.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.LblSC6_DOK_NAME_VORSCHAU.Location = New System.Drawing.Point(141, 250)
        Me.LblSC6_DOK_NAME_VORSCHAU.Name = "LblSC6_DOK_NAME_VORSCHAU"
        Me.LblSC6_DOK_NAME_VORSCHAU.Size = New System.Drawing.Size(413, 20)
        Me.LblSC6_DOK_NAME_VORSCHAU.TabIndex = 43
        Me.LblSC6_DOK_NAME_VORSCHAU.Text = "Label 1"
        Me.LblSC6_DOK_NAME_VORSCHAU.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'TxtSC6_DOK_NAME
        '
        Me.TxtSC6_DOK_NAME.Location = New System.Drawing.Point(140, 227)
        Me.TxtSC6_DOK_NAME.Name = "TxtSC6_DOK_NAME"
        Me.TxtSC6_DOK_NAME.Size = New System.Drawing.Size(414, 20)
        Me.TxtSC6_DOK_NAME.TabIndex = 45
        '
        'LblHinweis
        '
        Me.LblHinweis.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LblHinweis.BackColor = System.Drawing.Color.Moccasin
        Me.LblHinweis.Location = New System.Drawing.Point(12, 430)
        Me.LblHinweis.Name = "LblHinweis"
        Me.LblHinweis.Size = New System.Drawing.Size(696, 87)
        Me.LblHinweis.TabIndex = 48
        Me.LblHinweis.Text = "Hinweis"
        '
        'LblSC6_DOK_METATITEL_Vorschau
        '
        Me.LblSC6_DOK_METATITEL_Vorschau.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.LblSC6_DOK_METATITEL_Vorschau.Location = New System.Drawing.Point(141, 314)
        Me.LblSC6_DOK_METATITEL_Vorschau.Name = "LblSC6_DOK_METATITEL_Vorschau"
        Me.LblSC6_DOK_METATITEL_Vorschau.Size = New System.Drawing.Size(413, 20)
        Me.LblSC6_DOK_METATITEL_Vorschau.TabIndex = 52
        Me.LblSC6_DOK_METATITEL_Vorschau.Text = "Label 1"
        Me.LblSC6_DOK_METATITEL_Vorschau.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'TxtSC6_DOK_METATITEL
        '
        Me.TxtSC6_DOK_METATITEL.Location = New System.Drawing.Point(140, 291)
        Me.TxtSC6_DOK_METATITEL.Name = "TxtSC6_DOK_METATITEL"
        Me.TxtSC6_DOK_METATITEL.Size = New System.Drawing.Size(414, 20)
        Me.TxtSC6_DOK_METATITEL.TabIndex = 51
        '
        'LblSC6_DOK_METATITEL
        '
        Me.LblSC6_DOK_METATITEL.AutoSize = True
        Me.LblSC6_DOK_METATITEL.Location = New System.Drawing.Point(80, 295)
        Me.LblSC6_DOK_METATITEL.Name = "LblSC6_DOK_METATITEL"
        Me.LblSC6_DOK_METATITEL.Size = New System.Drawing.Size(54, 13)
        Me.LblSC6_DOK_METATITEL.TabIndex = 49
        Me.LblSC6_DOK_METATITEL.Text = "Meta Titel"
        '
        'LblSC6_DOK_METAALTTEXT_Vorschau
        '
        Me.LblSC6_DOK_METAALTTEXT_Vorschau.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.LblSC6_DOK_METAALTTEXT_Vorschau.Location = New System.Drawing.Point(141, 377)
        Me.LblSC6_DOK_METAALTTEXT_Vorschau.Name = "LblSC6_DOK_METAALTTEXT_Vorschau"
        Me.LblSC6_DOK_METAALTTEXT_Vorschau.Size = New System.Drawing.Size(413, 20)
        Me.LblSC6_DOK_METAALTTEXT_Vorschau.TabIndex = 56
        Me.LblSC6_DOK_METAALTTEXT_Vorschau.Text = "Label 1"
        Me.LblSC6_DOK_METAALTTEXT_Vorschau.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'TXTSC6_DOK_METAALTTEXT
        '
        Me.TXTSC6_DOK_METAALTTEXT.Location = New System.Drawing.Point(140, 354)
        Me.TXTSC6_DOK_METAALTTEXT.Name = "TXTSC6_DOK_METAALTTEXT"
        Me.TXTSC6_DOK_METAALTTEXT.Size = New System.Drawing.Size(414, 20)
        Me.TXTSC6_DOK_METAALTTEXT.TabIndex = 55
        '
        'LBLSC6_DOK_METAALTTEXT
        '
        Me.LBLSC6_DOK_METAALTTEXT.AutoSize = True
        Me.LBLSC6_DOK_METAALTTEXT.Location = New System.Drawing.Point(62, 358)
        Me.LBLSC6_DOK_METAALTTEXT.Name = "LBLSC6_DOK_METAALTTEXT"
        Me.LBLSC6_DOK_METAALTTEXT.Size = New System.Drawing.Size(72, 13)
        Me.LBLSC6_DOK_METAALTTEXT.TabIndex = 53
        Me.LBLSC6_DOK_METAALTTEXT.Text = "Meta alt. Text"
        '
        'CmdSC6_DOK_METAALTTEXT
        '
        Me.CmdSC6_DOK_METAALTTEXT.Image = Global.ShopConnectFlex6.My.Resources.Resources.FunctionHS
        Me.CmdSC6_DOK_METAALTTEXT.Location = New System.Drawing.Point(573, 354)
        Me.CmdSC6_DOK_METAALTTEXT.Name = "CmdSC6_DOK_METAALTTEXT"
        Me.CmdSC6_DOK_METAALTTEXT.Size = New System.Drawing.Size(33, 20)
        Me.CmdSC6_DOK_METAALTTEXT.TabIndex = 54
        Me.CmdSC6_DOK_METAALTTEXT.UseVisualStyleBackColor = True
        '
        'CmdLL_FX_SC6_DOK_METATITEL
        '
        Me.CmdLL_FX_SC6_DOK_METATITEL.Image = Global.ShopConnectFlex6.My.Resources.Resources.FunctionHS
        Me.CmdLL_FX_SC6_DOK_METATITEL.Location = New System.Drawing.Point(573, 291)
        Me.CmdLL_FX_SC6_DOK_METATITEL.Name = "CmdLL_FX_SC6_DOK_METATITEL"
        Me.CmdLL_FX_SC6_DOK_METATITEL.Size = New System.Drawing.Size(33, 20)
        Me.CmdLL_FX_SC6_DOK_METATITEL.TabIndex = 50
        Me.CmdLL_FX_SC6_DOK_METATITEL.UseVisualStyleBackColor = True
        '
        'CmdLL_FX_SC6_DOK_NAME
        '
        Me.CmdLL_FX_SC6_DOK_NAME.Image = Global.ShopConnectFlex6.My.Resources.Resources.FunctionHS
        Me.CmdLL_FX_SC6_DOK_NAME.Location = New System.Drawing.Point(573, 227)
        Me.CmdLL_FX_SC6_DOK_NAME.Name = "CmdLL_FX_SC6_DOK_NAME"
        Me.CmdLL_FX_SC6_DOK_NAME.Size = New System.Drawing.Size(33, 20)
        Me.CmdLL_FX_SC6_DOK_NAME.TabIndex = 40
        Me.CmdLL_FX_SC6_DOK_NAME.UseVisualStyleBackColor = True
        '
        'CmdLL_FX_SC6_DOK_UEBERNEHMEN
        '
        Me.CmdLL_FX_SC6_DOK_UEBERNEHMEN.Image = Global.ShopConnectFlex6.My.Resources.Resources.FunctionHS
        Me.CmdLL_FX_SC6_DOK_UEBERNEHMEN.Location = New System.Drawing.Point(573, 166)
        Me.CmdLL_FX_SC6_DOK_UEBERNEHMEN.Name = "CmdLL_FX_SC6_DOK_UEBERNEHMEN"
        Me.CmdLL_FX_SC6_DOK_UEBERNEHMEN.Size = New System.Drawing.Size(33, 20)
        Me.CmdLL_FX_SC6_DOK_UEBERNEHMEN.TabIndex = 39
        Me.CmdLL_FX_SC6_DOK_UEBERNEHMEN.UseVisualStyleBackColor = True
        '
        'FrmEinstSyncArtikDokumente
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.LightSteelBlue
        Me.ClientSize = New System.Drawing.Size(722, 551)
        Me.Controls.Add(Me.LblSC6_DOK_METAALTTEXT_Vorschau)
        Me.Controls.Add(Me.TXTSC6_DOK_METAALTTEXT)
        Me.Controls.Add(Me.CmdSC6_DOK_METAALTTEXT)
        Me.Controls.Add(Me.LBLSC6_DOK_METAALTTEXT)
        Me.Controls.Add(Me.LblSC6_DOK_METATITEL_Vorschau)
        Me.Controls.Add(Me.TxtSC6_DOK_METATITEL)
        Me.Controls.Add(Me.CmdLL_FX_SC6_DOK_METATITEL)
        Me.Controls.Add(Me.LblSC6_DOK_METATITEL)
        Me.Controls.Add(Me.LblHinweis)
        Me.Controls.Add(Me.TxtSC6_DOK_NAME)
        Me.Controls.Add(Me.LblSC6_DOK_NAME_VORSCHAU)
        Me.Controls.Add(Me.LblSC6_DOK_UEBERNEHMEN_Vorschau)
        Me.Controls.Add(Me.CmdLL_FX_SC6_DOK_NAME)
        Me.Controls.Add(Me.CmdLL_FX_SC6_DOK_UEBERNEHMEN)
        Me.Controls.Add(Me.TxtSC6_DOK_UEBERNEHMEN)
        Me.Controls.Add(Me.LblSC6_DOK_NAME)
        Me.Controls.Add(Me.LblSC6_DOK_UEBERNEHMEN)
        Me.Controls.Add(Me.LblArtikDokumentUebernehmen_Hinweis)
        Me.Controls.Add(Me.PanelOben)
        Me.Controls.Add(Me.ChkNoSyncFiles)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.Name = "FrmEinstSyncArtikDokumente"
        Me.Text = "Dokumente"
        Me.PanelOben.ResumeLayout(False)
        Me.PanelOben.PerformLayout()
        CType(Me.ComboBPVorschauDemoDokument, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ComboBPVorschauDemoArtikNr, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents Timer_VorschauDemoNr As System.Windows.Forms.Timer
    Friend WithEvents ChkNoSyncFiles As PureComponents.EntrySet.Controls.CheckBox
    Friend WithEvents PanelOben As Panel
    Friend WithEvents ComboBPVorschauDemoDokument As PureComponents.EntrySet.Controls.ComboBox
    Friend WithEvents ComboBPVorschauDemoArtikNr As PureComponents.EntrySet.Controls.ComboBox
    Friend WithEvents LblHeadline As Label
    Friend WithEvents LblBPVorschauDemoDokument As Label
    Friend WithEvents LblBPVorschauDemoArtikNr As Label
    Friend WithEvents LblArtikDokumentUebernehmen_Hinweis As Label
    Friend WithEvents LblSC6_DOK_UEBERNEHMEN As Label
    Friend WithEvents LblSC6_DOK_NAME As Label
    Friend WithEvents TxtSC6_DOK_UEBERNEHMEN As TextBox
    Friend WithEvents CmdLL_FX_SC6_DOK_UEBERNEHMEN As Button
    Friend WithEvents CmdLL_FX_SC6_DOK_NAME As Button
    Friend WithEvents LblSC6_DOK_UEBERNEHMEN_Vorschau As Label
    Friend WithEvents LblSC6_DOK_NAME_VORSCHAU As Label
    Friend WithEvents TxtSC6_DOK_NAME As TextBox
    Friend WithEvents LblHinweis As Label
    Friend WithEvents LblSC6_DOK_METATITEL_Vorschau As Label
    Friend WithEvents TxtSC6_DOK_METATITEL As TextBox
    Friend WithEvents CmdLL_FX_SC6_DOK_METATITEL As Button
    Friend WithEvents LblSC6_DOK_METATITEL As Label
    Friend WithEvents LblSC6_DOK_METAALTTEXT_Vorschau As Label
    Friend WithEvents TXTSC6_DOK_METAALTTEXT As TextBox
    Friend WithEvents CmdSC6_DOK_METAALTTEXT As Button
    Friend WithEvents LBLSC6_DOK_METAALTTEXT As Label
End Class
