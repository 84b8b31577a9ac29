<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmEinstSyncArtikAllgemein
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
        Dim Backgrounds1 As PureComponents.EntrySet.Extenders.VisualExtender.Backgrounds = New PureComponents.EntrySet.Extenders.VisualExtender.Backgrounds()
        Dim BackgroundStyle1 As PureComponents.EntrySet.Extenders.VisualExtender.BackgroundStyle = New PureComponents.EntrySet.Extenders.VisualExtender.BackgroundStyle()
        Dim ImageStyle1 As PureComponents.EntrySet.Extenders.VisualExtender.ImageStyle = New PureComponents.EntrySet.Extenders.VisualExtender.ImageStyle()
        Dim WatermarkStyle1 As PureComponents.EntrySet.Extenders.VisualExtender.WatermarkStyle = New PureComponents.EntrySet.Extenders.VisualExtender.WatermarkStyle()
        Dim Captions1 As PureComponents.EntrySet.Extenders.VisualExtender.Captions = New PureComponents.EntrySet.Extenders.VisualExtender.Captions()
        Dim CaptionStyle1 As PureComponents.EntrySet.Extenders.VisualExtender.CaptionStyle = New PureComponents.EntrySet.Extenders.VisualExtender.CaptionStyle()
        Dim CaptionControlStyle1 As PureComponents.EntrySet.Extenders.VisualExtender.CaptionControlStyle = New PureComponents.EntrySet.Extenders.VisualExtender.CaptionControlStyle()
        Dim CaptionControlStyle2 As PureComponents.EntrySet.Extenders.VisualExtender.CaptionControlStyle = New PureComponents.EntrySet.Extenders.VisualExtender.CaptionControlStyle()
        Dim CaptionControlStyle3 As PureComponents.EntrySet.Extenders.VisualExtender.CaptionControlStyle = New PureComponents.EntrySet.Extenders.VisualExtender.CaptionControlStyle()
        Dim CaptionControlStyle4 As PureComponents.EntrySet.Extenders.VisualExtender.CaptionControlStyle = New PureComponents.EntrySet.Extenders.VisualExtender.CaptionControlStyle()
        Dim Hyperlinks1 As PureComponents.EntrySet.Extenders.VisualExtender.Hyperlinks = New PureComponents.EntrySet.Extenders.VisualExtender.Hyperlinks()
        Dim HyperlinkStyle1 As PureComponents.EntrySet.Extenders.VisualExtender.HyperlinkStyle = New PureComponents.EntrySet.Extenders.VisualExtender.HyperlinkStyle()
        Dim RequiredSigns1 As PureComponents.EntrySet.Extenders.VisualExtender.RequiredSigns = New PureComponents.EntrySet.Extenders.VisualExtender.RequiredSigns()
        Dim RequiredSignStyle1 As PureComponents.EntrySet.Extenders.VisualExtender.RequiredSignStyle = New PureComponents.EntrySet.Extenders.VisualExtender.RequiredSignStyle()
        Dim Shadow1 As PureComponents.EntrySet.Extenders.VisualExtender.Shadow = New PureComponents.EntrySet.Extenders.VisualExtender.Shadow()
        Dim Theme1 As PureComponents.EntrySet.Extenders.VisualExtender.Theme = New PureComponents.EntrySet.Extenders.VisualExtender.Theme()
        Dim Titles1 As PureComponents.EntrySet.Extenders.VisualExtender.Titles = New PureComponents.EntrySet.Extenders.VisualExtender.Titles()
        Dim TitleStyle1 As PureComponents.EntrySet.Extenders.VisualExtender.TitleStyle = New PureComponents.EntrySet.Extenders.VisualExtender.TitleStyle()
        Dim TitleStrip1 As PureComponents.EntrySet.Extenders.VisualExtender.TitleStrip = New PureComponents.EntrySet.Extenders.VisualExtender.TitleStrip()
        Dim Background13 As PureComponents.EntrySet.Extenders.VisualExtender.Background = New PureComponents.EntrySet.Extenders.VisualExtender.Background()
        Dim Caption13 As PureComponents.EntrySet.Extenders.VisualExtender.Caption = New PureComponents.EntrySet.Extenders.VisualExtender.Caption()
        Dim Flag13 As PureComponents.EntrySet.Extenders.VisualExtender.Flag = New PureComponents.EntrySet.Extenders.VisualExtender.Flag()
        Dim Hyperlink13 As PureComponents.EntrySet.Extenders.VisualExtender.Hyperlink = New PureComponents.EntrySet.Extenders.VisualExtender.Hyperlink()
        Dim RequiredSign13 As PureComponents.EntrySet.Extenders.VisualExtender.RequiredSign = New PureComponents.EntrySet.Extenders.VisualExtender.RequiredSign()
        Dim Shadow13 As PureComponents.EntrySet.Extenders.VisualExtender.Shadow = New PureComponents.EntrySet.Extenders.VisualExtender.Shadow()
        Dim Title1 As PureComponents.EntrySet.Extenders.VisualExtender.Title = New PureComponents.EntrySet.Extenders.VisualExtender.Title()
        Dim Caption14 As PureComponents.EntrySet.Extenders.VisualExtender.Caption = New PureComponents.EntrySet.Extenders.VisualExtender.Caption()
        Dim Flag14 As PureComponents.EntrySet.Extenders.VisualExtender.Flag = New PureComponents.EntrySet.Extenders.VisualExtender.Flag()
        Dim Hyperlink14 As PureComponents.EntrySet.Extenders.VisualExtender.Hyperlink = New PureComponents.EntrySet.Extenders.VisualExtender.Hyperlink()
        Dim RequiredSign14 As PureComponents.EntrySet.Extenders.VisualExtender.RequiredSign = New PureComponents.EntrySet.Extenders.VisualExtender.RequiredSign()
        Dim Shadow14 As PureComponents.EntrySet.Extenders.VisualExtender.Shadow = New PureComponents.EntrySet.Extenders.VisualExtender.Shadow()
        Dim caption15 As PureComponents.EntrySet.Extenders.VisualExtender.Caption = New PureComponents.EntrySet.Extenders.VisualExtender.Caption()
        Dim Flag15 As PureComponents.EntrySet.Extenders.VisualExtender.Flag = New PureComponents.EntrySet.Extenders.VisualExtender.Flag()
        Dim Hyperlink15 As PureComponents.EntrySet.Extenders.VisualExtender.Hyperlink = New PureComponents.EntrySet.Extenders.VisualExtender.Hyperlink()
        Dim Mark1 As PureComponents.EntrySet.Mark = New PureComponents.EntrySet.Mark()
        Dim MarkStyle1 As PureComponents.EntrySet.MarkStyle = New PureComponents.EntrySet.MarkStyle()
        Dim RequiredSign15 As PureComponents.EntrySet.Extenders.VisualExtender.RequiredSign = New PureComponents.EntrySet.Extenders.VisualExtender.RequiredSign()
        Dim Mark2 As PureComponents.EntrySet.Mark = New PureComponents.EntrySet.Mark()
        Dim MarkStyle2 As PureComponents.EntrySet.MarkStyle = New PureComponents.EntrySet.MarkStyle()
        Dim ScreenTip1 As PureComponents.EntrySet.Controls.ScreenTip = New PureComponents.EntrySet.Controls.ScreenTip()
        Dim Shadow15 As PureComponents.EntrySet.Extenders.VisualExtender.Shadow = New PureComponents.EntrySet.Extenders.VisualExtender.Shadow()
        Dim StickyLabel1 As PureComponents.EntrySet.Controls.StickyLabel = New PureComponents.EntrySet.Controls.StickyLabel()
        Dim ComboBoxStyle1 As PureComponents.EntrySet.Controls.ComboBoxStyle = New PureComponents.EntrySet.Controls.ComboBoxStyle()
        Dim ComboBoxStyleList1 As PureComponents.EntrySet.Controls.ComboBoxStyleList = New PureComponents.EntrySet.Controls.ComboBoxStyleList()
        Dim ComboBoxStyleListItem1 As PureComponents.EntrySet.Controls.ComboBoxStyleListItem = New PureComponents.EntrySet.Controls.ComboBoxStyleListItem()
        Dim ControlProgressStyle1 As PureComponents.EntrySet.Controls.ControlProgressStyle = New PureComponents.EntrySet.Controls.ControlProgressStyle()
        Dim Caption16 As PureComponents.EntrySet.Extenders.VisualExtender.Caption = New PureComponents.EntrySet.Extenders.VisualExtender.Caption()
        Dim Flag16 As PureComponents.EntrySet.Extenders.VisualExtender.Flag = New PureComponents.EntrySet.Extenders.VisualExtender.Flag()
        Dim Hyperlink16 As PureComponents.EntrySet.Extenders.VisualExtender.Hyperlink = New PureComponents.EntrySet.Extenders.VisualExtender.Hyperlink()
        Dim RequiredSign16 As PureComponents.EntrySet.Extenders.VisualExtender.RequiredSign = New PureComponents.EntrySet.Extenders.VisualExtender.RequiredSign()
        Dim Shadow16 As PureComponents.EntrySet.Extenders.VisualExtender.Shadow = New PureComponents.EntrySet.Extenders.VisualExtender.Shadow()
        Dim LabelStyle1 As PureComponents.EntrySet.Controls.LabelStyle = New PureComponents.EntrySet.Controls.LabelStyle()
        Dim Caption17 As PureComponents.EntrySet.Extenders.VisualExtender.Caption = New PureComponents.EntrySet.Extenders.VisualExtender.Caption()
        Dim Flag17 As PureComponents.EntrySet.Extenders.VisualExtender.Flag = New PureComponents.EntrySet.Extenders.VisualExtender.Flag()
        Dim Hyperlink17 As PureComponents.EntrySet.Extenders.VisualExtender.Hyperlink = New PureComponents.EntrySet.Extenders.VisualExtender.Hyperlink()
        Dim RequiredSign17 As PureComponents.EntrySet.Extenders.VisualExtender.RequiredSign = New PureComponents.EntrySet.Extenders.VisualExtender.RequiredSign()
        Dim Shadow17 As PureComponents.EntrySet.Extenders.VisualExtender.Shadow = New PureComponents.EntrySet.Extenders.VisualExtender.Shadow()
        Dim Caption18 As PureComponents.EntrySet.Extenders.VisualExtender.Caption = New PureComponents.EntrySet.Extenders.VisualExtender.Caption()
        Dim Flag18 As PureComponents.EntrySet.Extenders.VisualExtender.Flag = New PureComponents.EntrySet.Extenders.VisualExtender.Flag()
        Dim Hyperlink18 As PureComponents.EntrySet.Extenders.VisualExtender.Hyperlink = New PureComponents.EntrySet.Extenders.VisualExtender.Hyperlink()
        Dim RequiredSign18 As PureComponents.EntrySet.Extenders.VisualExtender.RequiredSign = New PureComponents.EntrySet.Extenders.VisualExtender.RequiredSign()
        Dim Shadow18 As PureComponents.EntrySet.Extenders.VisualExtender.Shadow = New PureComponents.EntrySet.Extenders.VisualExtender.Shadow()
        Dim CheckBoxStyle1 As PureComponents.EntrySet.Controls.CheckBoxStyle = New PureComponents.EntrySet.Controls.CheckBoxStyle()
        Dim CheckSignStyle1 As PureComponents.EntrySet.Controls.CheckSignStyle = New PureComponents.EntrySet.Controls.CheckSignStyle()
        Dim CheckBoxLabelStyle1 As PureComponents.EntrySet.Controls.CheckBoxLabelStyle = New PureComponents.EntrySet.Controls.CheckBoxLabelStyle()
        Dim Caption19 As PureComponents.EntrySet.Extenders.VisualExtender.Caption = New PureComponents.EntrySet.Extenders.VisualExtender.Caption()
        Dim Flag19 As PureComponents.EntrySet.Extenders.VisualExtender.Flag = New PureComponents.EntrySet.Extenders.VisualExtender.Flag()
        Dim Hyperlink19 As PureComponents.EntrySet.Extenders.VisualExtender.Hyperlink = New PureComponents.EntrySet.Extenders.VisualExtender.Hyperlink()
        Dim RequiredSign19 As PureComponents.EntrySet.Extenders.VisualExtender.RequiredSign = New PureComponents.EntrySet.Extenders.VisualExtender.RequiredSign()
        Dim Shadow19 As PureComponents.EntrySet.Extenders.VisualExtender.Shadow = New PureComponents.EntrySet.Extenders.VisualExtender.Shadow()
        Dim CheckBoxStyle2 As PureComponents.EntrySet.Controls.CheckBoxStyle = New PureComponents.EntrySet.Controls.CheckBoxStyle()
        Dim CheckSignStyle2 As PureComponents.EntrySet.Controls.CheckSignStyle = New PureComponents.EntrySet.Controls.CheckSignStyle()
        Dim CheckBoxLabelStyle2 As PureComponents.EntrySet.Controls.CheckBoxLabelStyle = New PureComponents.EntrySet.Controls.CheckBoxLabelStyle()
        Dim caption20 As PureComponents.EntrySet.Extenders.VisualExtender.Caption = New PureComponents.EntrySet.Extenders.VisualExtender.Caption()
        Dim Flag20 As PureComponents.EntrySet.Extenders.VisualExtender.Flag = New PureComponents.EntrySet.Extenders.VisualExtender.Flag()
        Dim Hyperlink20 As PureComponents.EntrySet.Extenders.VisualExtender.Hyperlink = New PureComponents.EntrySet.Extenders.VisualExtender.Hyperlink()
        Dim RequiredSign20 As PureComponents.EntrySet.Extenders.VisualExtender.RequiredSign = New PureComponents.EntrySet.Extenders.VisualExtender.RequiredSign()
        Dim Shadow20 As PureComponents.EntrySet.Extenders.VisualExtender.Shadow = New PureComponents.EntrySet.Extenders.VisualExtender.Shadow()
        Dim GroupBoxStyle1 As PureComponents.EntrySet.Controls.GroupBoxStyle = New PureComponents.EntrySet.Controls.GroupBoxStyle()
        Dim GroupBoxHeaderStyle1 As PureComponents.EntrySet.Controls.GroupBoxHeaderStyle = New PureComponents.EntrySet.Controls.GroupBoxHeaderStyle()
        Dim Caption21 As PureComponents.EntrySet.Extenders.VisualExtender.Caption = New PureComponents.EntrySet.Extenders.VisualExtender.Caption()
        Dim Flag21 As PureComponents.EntrySet.Extenders.VisualExtender.Flag = New PureComponents.EntrySet.Extenders.VisualExtender.Flag()
        Dim Hyperlink21 As PureComponents.EntrySet.Extenders.VisualExtender.Hyperlink = New PureComponents.EntrySet.Extenders.VisualExtender.Hyperlink()
        Dim RequiredSign21 As PureComponents.EntrySet.Extenders.VisualExtender.RequiredSign = New PureComponents.EntrySet.Extenders.VisualExtender.RequiredSign()
        Dim Shadow21 As PureComponents.EntrySet.Extenders.VisualExtender.Shadow = New PureComponents.EntrySet.Extenders.VisualExtender.Shadow()
        Dim CheckBoxStyle3 As PureComponents.EntrySet.Controls.CheckBoxStyle = New PureComponents.EntrySet.Controls.CheckBoxStyle()
        Dim CheckSignStyle3 As PureComponents.EntrySet.Controls.CheckSignStyle = New PureComponents.EntrySet.Controls.CheckSignStyle()
        Dim CheckBoxLabelStyle3 As PureComponents.EntrySet.Controls.CheckBoxLabelStyle = New PureComponents.EntrySet.Controls.CheckBoxLabelStyle()
        Dim Background14 As PureComponents.EntrySet.Extenders.VisualExtender.Background = New PureComponents.EntrySet.Extenders.VisualExtender.Background()
        Dim Caption22 As PureComponents.EntrySet.Extenders.VisualExtender.Caption = New PureComponents.EntrySet.Extenders.VisualExtender.Caption()
        Dim Flag22 As PureComponents.EntrySet.Extenders.VisualExtender.Flag = New PureComponents.EntrySet.Extenders.VisualExtender.Flag()
        Dim Hyperlink22 As PureComponents.EntrySet.Extenders.VisualExtender.Hyperlink = New PureComponents.EntrySet.Extenders.VisualExtender.Hyperlink()
        Dim RequiredSign22 As PureComponents.EntrySet.Extenders.VisualExtender.RequiredSign = New PureComponents.EntrySet.Extenders.VisualExtender.RequiredSign()
        Dim Shadow22 As PureComponents.EntrySet.Extenders.VisualExtender.Shadow = New PureComponents.EntrySet.Extenders.VisualExtender.Shadow()
        Dim Title2 As PureComponents.EntrySet.Extenders.VisualExtender.Title = New PureComponents.EntrySet.Extenders.VisualExtender.Title()
        Me.VisualExtender = New PureComponents.EntrySet.Extenders.VisualExtender.VisualExtender(Me.components)
        Me.PanelOben = New System.Windows.Forms.Panel()
        Me.lblHeadline = New System.Windows.Forms.Label()
        Me.ComboBPARTSelFeld_SCSWWSHOPID = New PureComponents.EntrySet.Controls.ComboBox()
        Me.lblBPARTSelFeld_SCSWWSHOPID = New PureComponents.EntrySet.Controls.Label()
        Me.txtBPARTSelFeld_SCSWWSHOPID = New System.Windows.Forms.TextBox()
        Me.chkImageThumbnailAlwaysCreate = New PureComponents.EntrySet.Controls.CheckBox()
        Me.chkImageAlwaysCheckFTPSize = New PureComponents.EntrySet.Controls.CheckBox()
        Me.grpBoxBilder = New PureComponents.EntrySet.Controls.GroupBox()
        Me.chkNoLagerFeldzuweisung = New PureComponents.EntrySet.Controls.CheckBox()
        CType(Me.VisualExtender, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.PanelOben.SuspendLayout()
        CType(Me.ComboBPARTSelFeld_SCSWWSHOPID, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.lblBPARTSelFeld_SCSWWSHOPID, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.grpBoxBilder.SuspendLayout()
        Me.SuspendLayout()
        '
        'VisualExtender
        '
        BackgroundStyle1.BackColor = System.Drawing.Color.FromArgb(CType(CType(225, Byte), Integer), CType(CType(234, Byte), Integer), CType(CType(251, Byte), Integer))
        BackgroundStyle1.BorderColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(160, Byte), Integer))
        BackgroundStyle1.FadeColor = System.Drawing.Color.FromArgb(CType(CType(130, Byte), Integer), CType(CType(169, Byte), Integer), CType(CType(240, Byte), Integer))
        BackgroundStyle1.ImageStyle = ImageStyle1
        WatermarkStyle1.Font = New System.Drawing.Font("Wingdings", 8.25!)
        BackgroundStyle1.WatermarkStyle = WatermarkStyle1
        Backgrounds1.Style = BackgroundStyle1
        Backgrounds1.Visible = True
        Me.VisualExtender.Backgrounds = Backgrounds1
        CaptionStyle1.DefaultStyle = CaptionControlStyle1
        CaptionStyle1.DisabledStyle = CaptionControlStyle2
        CaptionStyle1.FocusStyle = CaptionControlStyle3
        CaptionStyle1.HoverStyle = CaptionControlStyle4
        Captions1.Style = CaptionStyle1
        Captions1.VisibleCaption = True
        Captions1.VisibleShape = True
        Me.VisualExtender.Captions = Captions1
        Me.VisualExtender.HostingForm = Me
        Hyperlinks1.Style = HyperlinkStyle1
        Hyperlinks1.Visible = True
        Me.VisualExtender.Hyperlinks = Hyperlinks1
        RequiredSigns1.Style = RequiredSignStyle1
        RequiredSigns1.Visible = True
        Me.VisualExtender.RequiredSigns = RequiredSigns1
        Shadow1.Visible = True
        Me.VisualExtender.Shadows = Shadow1
        Theme1.BackColor = System.Drawing.Color.FromArgb(CType(CType(100, Byte), Integer), CType(CType(149, Byte), Integer), CType(CType(237, Byte), Integer))
        Theme1.Brightness = 0
        Theme1.ForeColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Theme1.SelectionColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(111, Byte), Integer))
        Me.VisualExtender.Theme = Theme1
        TitleStyle1.Alignment = System.Drawing.ContentAlignment.TopLeft
        TitleStyle1.BackColor = System.Drawing.Color.FromArgb(CType(CType(145, Byte), Integer), CType(CType(179, Byte), Integer), CType(CType(242, Byte), Integer))
        TitleStyle1.FadeColor = System.Drawing.Color.FromArgb(CType(CType(26, Byte), Integer), CType(CType(97, Byte), Integer), CType(CType(226, Byte), Integer))
        TitleStyle1.FillStyle = PureComponents.EntrySet.FillStyle.FadeHorizontal
        TitleStyle1.SubtitleColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        TitleStyle1.TitleColor = System.Drawing.Color.White
        TitleStrip1.Alignment = PureComponents.EntrySet.Extenders.VisualExtender.TitleStripAlignment.Left
        TitleStrip1.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        TitleStrip1.FadeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer))
        TitleStrip1.FillStyle = PureComponents.EntrySet.FillStyle.FadeHorizontal
        TitleStrip1.Size = 5
        TitleStyle1.TitleStrip = TitleStrip1
        Titles1.Style = TitleStyle1
        Titles1.Visible = True
        Me.VisualExtender.Titles = Titles1
        '
        'PanelOben
        '
        Me.PanelOben.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Background13.Visible = False
        Me.VisualExtender.SetBackground(Me.PanelOben, Background13)
        Caption13.Description = ""
        Caption13.Text = "Caption"
        Caption13.Underline = False
        Caption13.VisibleCaption = False
        Caption13.VisibleShape = False
        Me.VisualExtender.SetCaption(Me.PanelOben, Caption13)
        Me.PanelOben.Controls.Add(Me.lblHeadline)
        Me.PanelOben.Dock = System.Windows.Forms.DockStyle.Top
        Flag13.Visible = False
        Me.VisualExtender.SetFlag(Me.PanelOben, Flag13)
        Hyperlink13.Visible = False
        Me.VisualExtender.SetHyperlink(Me.PanelOben, Hyperlink13)
        Me.PanelOben.Location = New System.Drawing.Point(0, 0)
        Me.PanelOben.Name = "PanelOben"
        RequiredSign13.Visible = False
        Me.VisualExtender.SetRequiredSign(Me.PanelOben, RequiredSign13)
        Shadow13.Visible = False
        Me.VisualExtender.SetShadow(Me.PanelOben, Shadow13)
        Me.PanelOben.Size = New System.Drawing.Size(722, 41)
        Me.VisualExtender.SetStyleSource(Me.PanelOben, PureComponents.EntrySet.Extenders.VisualExtender.StyleSource.Theme)
        Me.PanelOben.TabIndex = 0
        Title1.SubtitleText = "Subtitle text / description"
        Title1.TitleText = "Title"
        Title1.VisibleTitleStrip = False
        Me.VisualExtender.SetTitle(Me.PanelOben, Title1)
        '
        'lblHeadline
        '
        Me.lblHeadline.AutoSize = True
        Me.lblHeadline.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Caption14.Description = ""
        Caption14.Text = "Caption"
        Caption14.Underline = False
        Caption14.VisibleCaption = False
        Caption14.VisibleShape = False
        Me.VisualExtender.SetCaption(Me.lblHeadline, Caption14)
        Flag14.Visible = False
        Me.VisualExtender.SetFlag(Me.lblHeadline, Flag14)
        Me.lblHeadline.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!)
        Hyperlink14.Visible = False
        Me.VisualExtender.SetHyperlink(Me.lblHeadline, Hyperlink14)
        Me.lblHeadline.Location = New System.Drawing.Point(12, 9)
        Me.lblHeadline.Name = "lblHeadline"
        RequiredSign14.Visible = False
        Me.VisualExtender.SetRequiredSign(Me.lblHeadline, RequiredSign14)
        Shadow14.Visible = False
        Me.VisualExtender.SetShadow(Me.lblHeadline, Shadow14)
        Me.lblHeadline.Size = New System.Drawing.Size(275, 24)
        Me.VisualExtender.SetStyleSource(Me.lblHeadline, PureComponents.EntrySet.Extenders.VisualExtender.StyleSource.Theme)
        Me.lblHeadline.TabIndex = 1
        Me.lblHeadline.Text = "Allgemeine Artikeleinstellungen"
        '
        'ComboBPARTSelFeld_SCSWWSHOPID
        '
        Me.ComboBPARTSelFeld_SCSWWSHOPID.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.None
        Me.ComboBPARTSelFeld_SCSWWSHOPID.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.None
        caption15.Description = ""
        caption15.Text = "Caption"
        caption15.Underline = False
        caption15.VisibleCaption = False
        caption15.VisibleShape = False
        Me.VisualExtender.SetCaption(Me.ComboBPARTSelFeld_SCSWWSHOPID, caption15)
        Me.ComboBPARTSelFeld_SCSWWSHOPID.Description = Nothing
        Flag15.Visible = False
        Me.VisualExtender.SetFlag(Me.ComboBPARTSelFeld_SCSWWSHOPID, Flag15)
        Hyperlink15.Visible = False
        Me.VisualExtender.SetHyperlink(Me.ComboBPARTSelFeld_SCSWWSHOPID, Hyperlink15)
        Mark1.Style = MarkStyle1
        Me.ComboBPARTSelFeld_SCSWWSHOPID.LeftMark = Mark1
        Me.ComboBPARTSelFeld_SCSWWSHOPID.Location = New System.Drawing.Point(16, 72)
        Me.ComboBPARTSelFeld_SCSWWSHOPID.Name = "ComboBPARTSelFeld_SCSWWSHOPID"
        Me.ComboBPARTSelFeld_SCSWWSHOPID.ReadOnly = True
        RequiredSign15.Visible = False
        Me.VisualExtender.SetRequiredSign(Me.ComboBPARTSelFeld_SCSWWSHOPID, RequiredSign15)
        Mark2.Style = MarkStyle2
        Me.ComboBPARTSelFeld_SCSWWSHOPID.RightMark = Mark2
        ScreenTip1.BackColor = System.Drawing.Color.WhiteSmoke
        ScreenTip1.BorderColor = System.Drawing.Color.DarkGray
        ScreenTip1.FadeColor = System.Drawing.Color.White
        ScreenTip1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        ScreenTip1.ForeColor = System.Drawing.Color.Black
        Me.ComboBPARTSelFeld_SCSWWSHOPID.ScreenTip = ScreenTip1
        Shadow15.Visible = False
        Me.VisualExtender.SetShadow(Me.ComboBPARTSelFeld_SCSWWSHOPID, Shadow15)
        Me.ComboBPARTSelFeld_SCSWWSHOPID.Size = New System.Drawing.Size(387, 20)
        Me.ComboBPARTSelFeld_SCSWWSHOPID.StickyLabel = StickyLabel1
        ComboBoxStyleList1.ItemStyle = ComboBoxStyleListItem1
        ComboBoxStyle1.ListStyle = ComboBoxStyleList1
        ControlProgressStyle1.BackColor = System.Drawing.Color.FromArgb(CType(CType(187, Byte), Integer), CType(CType(220, Byte), Integer), CType(CType(187, Byte), Integer))
        ControlProgressStyle1.FadeColor = System.Drawing.Color.White
        ComboBoxStyle1.ProgressStyle = ControlProgressStyle1
        Me.ComboBPARTSelFeld_SCSWWSHOPID.Style = ComboBoxStyle1
        Me.VisualExtender.SetStyleSource(Me.ComboBPARTSelFeld_SCSWWSHOPID, PureComponents.EntrySet.Extenders.VisualExtender.StyleSource.Theme)
        Me.ComboBPARTSelFeld_SCSWWSHOPID.TabIndex = 10
        Me.ComboBPARTSelFeld_SCSWWSHOPID.Tag = "indirekt"
        '
        'lblBPARTSelFeld_SCSWWSHOPID
        '
        Me.lblBPARTSelFeld_SCSWWSHOPID.BackColor = System.Drawing.Color.Transparent
        Caption16.Description = ""
        Caption16.Text = "Caption"
        Caption16.Underline = False
        Caption16.VisibleCaption = False
        Caption16.VisibleShape = False
        Me.VisualExtender.SetCaption(Me.lblBPARTSelFeld_SCSWWSHOPID, Caption16)
        Flag16.Visible = False
        Me.VisualExtender.SetFlag(Me.lblBPARTSelFeld_SCSWWSHOPID, Flag16)
        Me.lblBPARTSelFeld_SCSWWSHOPID.ForeColor = System.Drawing.Color.Black
        Hyperlink16.Visible = False
        Me.VisualExtender.SetHyperlink(Me.lblBPARTSelFeld_SCSWWSHOPID, Hyperlink16)
        Me.lblBPARTSelFeld_SCSWWSHOPID.Location = New System.Drawing.Point(16, 47)
        Me.lblBPARTSelFeld_SCSWWSHOPID.Name = "lblBPARTSelFeld_SCSWWSHOPID"
        RequiredSign16.Visible = False
        Me.VisualExtender.SetRequiredSign(Me.lblBPARTSelFeld_SCSWWSHOPID, RequiredSign16)
        Shadow16.Visible = False
        Me.VisualExtender.SetShadow(Me.lblBPARTSelFeld_SCSWWSHOPID, Shadow16)
        Me.lblBPARTSelFeld_SCSWWSHOPID.Size = New System.Drawing.Size(487, 20)
        LabelStyle1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblBPARTSelFeld_SCSWWSHOPID.Style = LabelStyle1
        Me.VisualExtender.SetStyleSource(Me.lblBPARTSelFeld_SCSWWSHOPID, PureComponents.EntrySet.Extenders.VisualExtender.StyleSource.Theme)
        Me.lblBPARTSelFeld_SCSWWSHOPID.TabIndex = 12
        Me.lblBPARTSelFeld_SCSWWSHOPID.TabStop = False
        Me.lblBPARTSelFeld_SCSWWSHOPID.Text = "Selektionsfeld des Artikels, in dem die Shopware ArtikelDetailsID steht"
        '
        'txtBPARTSelFeld_SCSWWSHOPID
        '
        Me.txtBPARTSelFeld_SCSWWSHOPID.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer))
        Caption17.Description = ""
        Caption17.Text = "Caption"
        Caption17.Underline = False
        Caption17.VisibleCaption = False
        Caption17.VisibleShape = False
        Me.VisualExtender.SetCaption(Me.txtBPARTSelFeld_SCSWWSHOPID, Caption17)
        Flag17.Visible = False
        Me.VisualExtender.SetFlag(Me.txtBPARTSelFeld_SCSWWSHOPID, Flag17)
        Hyperlink17.Visible = False
        Me.VisualExtender.SetHyperlink(Me.txtBPARTSelFeld_SCSWWSHOPID, Hyperlink17)
        Me.txtBPARTSelFeld_SCSWWSHOPID.Location = New System.Drawing.Point(409, 73)
        Me.txtBPARTSelFeld_SCSWWSHOPID.Name = "txtBPARTSelFeld_SCSWWSHOPID"
        RequiredSign17.Visible = False
        Me.VisualExtender.SetRequiredSign(Me.txtBPARTSelFeld_SCSWWSHOPID, RequiredSign17)
        Shadow17.Visible = False
        Me.VisualExtender.SetShadow(Me.txtBPARTSelFeld_SCSWWSHOPID, Shadow17)
        Me.txtBPARTSelFeld_SCSWWSHOPID.Size = New System.Drawing.Size(77, 20)
        Me.VisualExtender.SetStyleSource(Me.txtBPARTSelFeld_SCSWWSHOPID, PureComponents.EntrySet.Extenders.VisualExtender.StyleSource.Theme)
        Me.txtBPARTSelFeld_SCSWWSHOPID.TabIndex = 14
        '
        'chkImageThumbnailAlwaysCreate
        '
        Caption18.Description = ""
        Caption18.Text = "Caption"
        Caption18.Underline = False
        Caption18.VisibleCaption = False
        Caption18.VisibleShape = False
        Me.VisualExtender.SetCaption(Me.chkImageThumbnailAlwaysCreate, Caption18)
        Me.chkImageThumbnailAlwaysCreate.Description = Nothing
        Flag18.Visible = False
        Me.VisualExtender.SetFlag(Me.chkImageThumbnailAlwaysCreate, Flag18)
        Hyperlink18.Visible = False
        Me.VisualExtender.SetHyperlink(Me.chkImageThumbnailAlwaysCreate, Hyperlink18)
        Me.chkImageThumbnailAlwaysCreate.Location = New System.Drawing.Point(14, 29)
        Me.chkImageThumbnailAlwaysCreate.Name = "chkImageThumbnailAlwaysCreate"
        RequiredSign18.Visible = False
        Me.VisualExtender.SetRequiredSign(Me.chkImageThumbnailAlwaysCreate, RequiredSign18)
        Shadow18.Visible = False
        Me.VisualExtender.SetShadow(Me.chkImageThumbnailAlwaysCreate, Shadow18)
        Me.chkImageThumbnailAlwaysCreate.Size = New System.Drawing.Size(403, 20)
        CheckBoxStyle1.CheckStyle = CheckSignStyle1
        CheckBoxStyle1.LabelStyle = CheckBoxLabelStyle1
        Me.chkImageThumbnailAlwaysCreate.Style = CheckBoxStyle1
        Me.VisualExtender.SetStyleSource(Me.chkImageThumbnailAlwaysCreate, PureComponents.EntrySet.Extenders.VisualExtender.StyleSource.Theme)
        Me.chkImageThumbnailAlwaysCreate.TabIndex = 16
        Me.chkImageThumbnailAlwaysCreate.Text = "Thumbnailbilder immer neu erzeugen, auch wenn sie schon im Shop sind"
        '
        'chkImageAlwaysCheckFTPSize
        '
        Me.chkImageAlwaysCheckFTPSize.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Caption19.Description = ""
        Caption19.Text = "Caption"
        Caption19.Underline = False
        Caption19.VisibleCaption = False
        Caption19.VisibleShape = False
        Me.VisualExtender.SetCaption(Me.chkImageAlwaysCheckFTPSize, Caption19)
        Me.chkImageAlwaysCheckFTPSize.Description = Nothing
        Flag19.Visible = False
        Me.VisualExtender.SetFlag(Me.chkImageAlwaysCheckFTPSize, Flag19)
        Hyperlink19.Visible = False
        Me.VisualExtender.SetHyperlink(Me.chkImageAlwaysCheckFTPSize, Hyperlink19)
        Me.chkImageAlwaysCheckFTPSize.Location = New System.Drawing.Point(14, 55)
        Me.chkImageAlwaysCheckFTPSize.Name = "chkImageAlwaysCheckFTPSize"
        RequiredSign19.Visible = False
        Me.VisualExtender.SetRequiredSign(Me.chkImageAlwaysCheckFTPSize, RequiredSign19)
        Shadow19.Visible = False
        Me.VisualExtender.SetShadow(Me.chkImageAlwaysCheckFTPSize, Shadow19)
        Me.chkImageAlwaysCheckFTPSize.Size = New System.Drawing.Size(453, 20)
        CheckBoxStyle2.CheckStyle = CheckSignStyle2
        CheckBoxStyle2.LabelStyle = CheckBoxLabelStyle2
        Me.chkImageAlwaysCheckFTPSize.Style = CheckBoxStyle2
        Me.VisualExtender.SetStyleSource(Me.chkImageAlwaysCheckFTPSize, PureComponents.EntrySet.Extenders.VisualExtender.StyleSource.Theme)
        Me.chkImageAlwaysCheckFTPSize.TabIndex = 17
        Me.chkImageAlwaysCheckFTPSize.Text = "vor dem Bildupload IMMER per FTP prüfen, ob das Bild schon vorhanden ist."
        '
        'grpBoxBilder
        '
        caption20.Description = ""
        caption20.Text = "Caption"
        caption20.Underline = False
        caption20.VisibleCaption = False
        caption20.VisibleShape = False
        Me.VisualExtender.SetCaption(Me.grpBoxBilder, caption20)
        Me.grpBoxBilder.Controls.Add(Me.chkImageThumbnailAlwaysCreate)
        Me.grpBoxBilder.Controls.Add(Me.chkImageAlwaysCheckFTPSize)
        Flag20.Visible = False
        Me.VisualExtender.SetFlag(Me.grpBoxBilder, Flag20)
        Hyperlink20.Visible = False
        Me.VisualExtender.SetHyperlink(Me.grpBoxBilder, Hyperlink20)
        Me.grpBoxBilder.Location = New System.Drawing.Point(16, 99)
        Me.grpBoxBilder.Name = "grpBoxBilder"
        RequiredSign20.Visible = False
        Me.VisualExtender.SetRequiredSign(Me.grpBoxBilder, RequiredSign20)
        Shadow20.Visible = False
        Me.VisualExtender.SetShadow(Me.grpBoxBilder, Shadow20)
        Me.grpBoxBilder.Size = New System.Drawing.Size(470, 92)
        GroupBoxStyle1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        GroupBoxStyle1.HeaderStyle = GroupBoxHeaderStyle1
        Me.grpBoxBilder.Style = GroupBoxStyle1
        Me.VisualExtender.SetStyleSource(Me.grpBoxBilder, PureComponents.EntrySet.Extenders.VisualExtender.StyleSource.Theme)
        Me.grpBoxBilder.TabIndex = 18
        Me.grpBoxBilder.Text = "Bilder"
        '
        'chkNoLagerFeldzuweisung
        '
        Caption21.Description = ""
        Caption21.Text = "Caption"
        Caption21.Underline = False
        Caption21.VisibleCaption = False
        Caption21.VisibleShape = False
        Me.VisualExtender.SetCaption(Me.chkNoLagerFeldzuweisung, Caption21)
        Me.chkNoLagerFeldzuweisung.Description = Nothing
        Flag21.Visible = False
        Me.VisualExtender.SetFlag(Me.chkNoLagerFeldzuweisung, Flag21)
        Hyperlink21.Visible = False
        Me.VisualExtender.SetHyperlink(Me.chkNoLagerFeldzuweisung, Hyperlink21)
        Me.chkNoLagerFeldzuweisung.Location = New System.Drawing.Point(30, 197)
        Me.chkNoLagerFeldzuweisung.Name = "chkNoLagerFeldzuweisung"
        RequiredSign21.Visible = False
        Me.VisualExtender.SetRequiredSign(Me.chkNoLagerFeldzuweisung, RequiredSign21)
        Shadow21.Visible = False
        Me.VisualExtender.SetShadow(Me.chkNoLagerFeldzuweisung, Shadow21)
        Me.chkNoLagerFeldzuweisung.Size = New System.Drawing.Size(456, 18)
        CheckBoxStyle3.CheckStyle = CheckSignStyle3
        CheckBoxStyle3.LabelStyle = CheckBoxLabelStyle3
        Me.chkNoLagerFeldzuweisung.Style = CheckBoxStyle3
        Me.VisualExtender.SetStyleSource(Me.chkNoLagerFeldzuweisung, PureComponents.EntrySet.Extenders.VisualExtender.StyleSource.Theme)
        Me.chkNoLagerFeldzuweisung.TabIndex = 19
        Me.chkNoLagerFeldzuweisung.Text = "Keine individuellen Lager für Feldzuweisung einblenden"
        '
        'frmEinstSyncArtikAllgemein
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Background14.Visible = True
        Me.VisualExtender.SetBackground(Me, Background14)
        Caption22.Description = ""
        Caption22.Text = "Caption"
        Caption22.Underline = False
        Caption22.VisibleCaption = False
        Caption22.VisibleShape = False
        Me.VisualExtender.SetCaption(Me, Caption22)
        Me.ClientSize = New System.Drawing.Size(722, 507)
        Me.Controls.Add(Me.chkNoLagerFeldzuweisung)
        Me.Controls.Add(Me.grpBoxBilder)
        Me.Controls.Add(Me.txtBPARTSelFeld_SCSWWSHOPID)
        Me.Controls.Add(Me.lblBPARTSelFeld_SCSWWSHOPID)
        Me.Controls.Add(Me.ComboBPARTSelFeld_SCSWWSHOPID)
        Me.Controls.Add(Me.PanelOben)
        Flag22.Visible = False
        Me.VisualExtender.SetFlag(Me, Flag22)
        Hyperlink22.Visible = False
        Me.VisualExtender.SetHyperlink(Me, Hyperlink22)
        Me.Name = "frmEinstSyncArtikAllgemein"
        RequiredSign22.Visible = False
        Me.VisualExtender.SetRequiredSign(Me, RequiredSign22)
        Shadow22.Visible = False
        Me.VisualExtender.SetShadow(Me, Shadow22)
        Me.VisualExtender.SetStyleSource(Me, PureComponents.EntrySet.Extenders.VisualExtender.StyleSource.Theme)
        Me.Text = "Allgemeine Artikeleinstellungen"
        Title2.SubtitleText = "Subtitle text / description"
        Title2.TitleText = "Title"
        Title2.VisibleTitleStrip = False
        Me.VisualExtender.SetTitle(Me, Title2)
        CType(Me.VisualExtender, System.ComponentModel.ISupportInitialize).EndInit()
        Me.PanelOben.ResumeLayout(False)
        Me.PanelOben.PerformLayout()
        CType(Me.ComboBPARTSelFeld_SCSWWSHOPID, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.lblBPARTSelFeld_SCSWWSHOPID, System.ComponentModel.ISupportInitialize).EndInit()
        Me.grpBoxBilder.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents VisualExtender As PureComponents.EntrySet.Extenders.VisualExtender.VisualExtender
    Friend WithEvents PanelOben As System.Windows.Forms.Panel
    Friend WithEvents lblHeadline As System.Windows.Forms.Label
    Friend WithEvents lblBPARTSelFeld_SCSWWSHOPID As PureComponents.EntrySet.Controls.Label
    Friend WithEvents ComboBPARTSelFeld_SCSWWSHOPID As PureComponents.EntrySet.Controls.ComboBox
    Friend WithEvents txtBPARTSelFeld_SCSWWSHOPID As System.Windows.Forms.TextBox
    Friend WithEvents grpBoxBilder As PureComponents.EntrySet.Controls.GroupBox
    Friend WithEvents chkImageThumbnailAlwaysCreate As PureComponents.EntrySet.Controls.CheckBox
    Friend WithEvents chkImageAlwaysCheckFTPSize As PureComponents.EntrySet.Controls.CheckBox
    Friend WithEvents chkNoLagerFeldzuweisung As PureComponents.EntrySet.Controls.CheckBox
End Class
