<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmEinstSyncArtikEigenschaften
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
        Dim Mark1 As PureComponents.EntrySet.Mark = New PureComponents.EntrySet.Mark()
        Dim MarkStyle1 As PureComponents.EntrySet.MarkStyle = New PureComponents.EntrySet.MarkStyle()
        Dim Mark2 As PureComponents.EntrySet.Mark = New PureComponents.EntrySet.Mark()
        Dim MarkStyle2 As PureComponents.EntrySet.MarkStyle = New PureComponents.EntrySet.MarkStyle()
        Dim ScreenTip1 As PureComponents.EntrySet.Controls.ScreenTip = New PureComponents.EntrySet.Controls.ScreenTip()
        Dim StickyLabel1 As PureComponents.EntrySet.Controls.StickyLabel = New PureComponents.EntrySet.Controls.StickyLabel()
        Dim ComboBoxStyle1 As PureComponents.EntrySet.Controls.ComboBoxStyle = New PureComponents.EntrySet.Controls.ComboBoxStyle()
        Dim ComboBoxStyleList1 As PureComponents.EntrySet.Controls.ComboBoxStyleList = New PureComponents.EntrySet.Controls.ComboBoxStyleList()
        Dim ComboBoxStyleListItem1 As PureComponents.EntrySet.Controls.ComboBoxStyleListItem = New PureComponents.EntrySet.Controls.ComboBoxStyleListItem()
        Dim ControlProgressStyle1 As PureComponents.EntrySet.Controls.ControlProgressStyle = New PureComponents.EntrySet.Controls.ControlProgressStyle()
        Dim CheckBoxStyle1 As PureComponents.EntrySet.Controls.CheckBoxStyle = New PureComponents.EntrySet.Controls.CheckBoxStyle()
        Dim CheckSignStyle1 As PureComponents.EntrySet.Controls.CheckSignStyle = New PureComponents.EntrySet.Controls.CheckSignStyle()
        Dim CheckBoxLabelStyle1 As PureComponents.EntrySet.Controls.CheckBoxLabelStyle = New PureComponents.EntrySet.Controls.CheckBoxLabelStyle()
        Dim DividerStyle1 As PureComponents.EntrySet.Controls.DividerStyle = New PureComponents.EntrySet.Controls.DividerStyle()
        Me.PanelOben = New System.Windows.Forms.Panel()
        Me.ComboBPVorschauDemoArtikNr = New PureComponents.EntrySet.Controls.ComboBox()
        Me.lblHeadline = New System.Windows.Forms.Label()
        Me.rtfArtikEigenschaftUebernehmen = New System.Windows.Forms.RichTextBox()
        Me.chkNoSyncFilter = New PureComponents.EntrySet.Controls.CheckBox()
        Me.Timer_VorschauDemoNr = New System.Windows.Forms.Timer(Me.components)
        Me.lblSprachreihenfolge = New System.Windows.Forms.Label()
        Me.txtArtikEigenschaftUebernehmen = New System.Windows.Forms.TextBox()
        Me.txtVorschauEigenschaft = New System.Windows.Forms.TextBox()
        Me.SplitContainerEigenschaften = New System.Windows.Forms.SplitContainer()
        Me.Splitterteiler = New PureComponents.EntrySet.Controls.Divider()
        Me.lblSC6_EIGENSCHAFTENSET = New System.Windows.Forms.Label()
        Me.txtSC6_EIGENSCHAFTENSET = New System.Windows.Forms.TextBox()
        Me.lblSC6_EIGENSCHAFTENSET_vorschau = New System.Windows.Forms.Label()
        Me.cmdLL_FX_SC6_EIGENSCHAFTENSET = New System.Windows.Forms.Button()
        Me.cmdHelpSelektionsfelder = New System.Windows.Forms.Button()
        Me.cmdLL_FX_ArtikEigenschaftUebernehmen = New System.Windows.Forms.Button()
        Me.lblBPVorschauDemoArtikNr = New System.Windows.Forms.Label()
        Me.PanelOben.SuspendLayout()
        CType(Me.ComboBPVorschauDemoArtikNr, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SplitContainerEigenschaften, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainerEigenschaften.Panel1.SuspendLayout()
        Me.SplitContainerEigenschaften.Panel2.SuspendLayout()
        Me.SplitContainerEigenschaften.SuspendLayout()
        Me.SuspendLayout()
        '
        'PanelOben
        '
        Me.PanelOben.BackColor = System.Drawing.Color.SteelBlue
        Me.PanelOben.Controls.Add(Me.lblBPVorschauDemoArtikNr)
        Me.PanelOben.Controls.Add(Me.ComboBPVorschauDemoArtikNr)
        Me.PanelOben.Controls.Add(Me.lblHeadline)
        Me.PanelOben.Dock = System.Windows.Forms.DockStyle.Top
        Me.PanelOben.Location = New System.Drawing.Point(0, 0)
        Me.PanelOben.Name = "PanelOben"
        Me.PanelOben.Size = New System.Drawing.Size(975, 41)
        Me.PanelOben.TabIndex = 0
        '
        'ComboBPVorschauDemoArtikNr
        '
        Me.ComboBPVorschauDemoArtikNr.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.None
        Me.ComboBPVorschauDemoArtikNr.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.None
        Me.ComboBPVorschauDemoArtikNr.Description = Nothing
        Me.ComboBPVorschauDemoArtikNr.DropDownVisibleItems = 8
        Me.ComboBPVorschauDemoArtikNr.DropDownWidth = 300
        Mark1.Style = MarkStyle1
        Me.ComboBPVorschauDemoArtikNr.LeftMark = Mark1
        Me.ComboBPVorschauDemoArtikNr.Location = New System.Drawing.Point(281, 12)
        Me.ComboBPVorschauDemoArtikNr.Name = "ComboBPVorschauDemoArtikNr"
        Mark2.Style = MarkStyle2
        Me.ComboBPVorschauDemoArtikNr.RightMark = Mark2
        ScreenTip1.BackColor = System.Drawing.Color.WhiteSmoke
        ScreenTip1.BorderColor = System.Drawing.Color.DarkGray
        ScreenTip1.FadeColor = System.Drawing.Color.White
        ScreenTip1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        ScreenTip1.ForeColor = System.Drawing.Color.Black
        Me.ComboBPVorschauDemoArtikNr.ScreenTip = ScreenTip1
        Me.ComboBPVorschauDemoArtikNr.Size = New System.Drawing.Size(255, 20)
        Me.ComboBPVorschauDemoArtikNr.StickyLabel = StickyLabel1
        ComboBoxStyleList1.ItemStyle = ComboBoxStyleListItem1
        ComboBoxStyle1.ListStyle = ComboBoxStyleList1
        ControlProgressStyle1.BackColor = System.Drawing.Color.FromArgb(CType(CType(187, Byte), Integer), CType(CType(220, Byte), Integer), CType(CType(187, Byte), Integer))
        ControlProgressStyle1.FadeColor = System.Drawing.Color.White
        ComboBoxStyle1.ProgressStyle = ControlProgressStyle1
        Me.ComboBPVorschauDemoArtikNr.Style = ComboBoxStyle1
        Me.ComboBPVorschauDemoArtikNr.TabIndex = 2
        '
        'lblHeadline
        '
        Me.lblHeadline.AutoSize = True
        Me.lblHeadline.BackColor = System.Drawing.Color.SteelBlue
        Me.lblHeadline.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!)
        Me.lblHeadline.ForeColor = System.Drawing.Color.White
        Me.lblHeadline.Location = New System.Drawing.Point(12, 9)
        Me.lblHeadline.Name = "lblHeadline"
        Me.lblHeadline.Size = New System.Drawing.Size(130, 24)
        Me.lblHeadline.TabIndex = 1
        Me.lblHeadline.Text = "Eigenschaften"
        '
        'rtfArtikEigenschaftUebernehmen
        '
        Me.rtfArtikEigenschaftUebernehmen.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.rtfArtikEigenschaftUebernehmen.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.rtfArtikEigenschaftUebernehmen.Location = New System.Drawing.Point(12, 73)
        Me.rtfArtikEigenschaftUebernehmen.Name = "rtfArtikEigenschaftUebernehmen"
        Me.rtfArtikEigenschaftUebernehmen.ReadOnly = True
        Me.rtfArtikEigenschaftUebernehmen.Size = New System.Drawing.Size(951, 231)
        Me.rtfArtikEigenschaftUebernehmen.TabIndex = 10
        Me.rtfArtikEigenschaftUebernehmen.Text = ""
        '
        'chkNoSyncFilter
        '
        Me.chkNoSyncFilter.Description = Nothing
        Me.chkNoSyncFilter.Location = New System.Drawing.Point(12, 47)
        Me.chkNoSyncFilter.Name = "chkNoSyncFilter"
        Me.chkNoSyncFilter.Size = New System.Drawing.Size(300, 20)
        CheckBoxStyle1.CheckStyle = CheckSignStyle1
        CheckBoxStyle1.LabelStyle = CheckBoxLabelStyle1
        Me.chkNoSyncFilter.Style = CheckBoxStyle1
        Me.chkNoSyncFilter.TabIndex = 16
        Me.chkNoSyncFilter.Text = "Niemals Eigenschaften synchronisieren"
        '
        'Timer_VorschauDemoNr
        '
        Me.Timer_VorschauDemoNr.Interval = 300
        '
        'lblSprachreihenfolge
        '
        Me.lblSprachreihenfolge.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblSprachreihenfolge.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblSprachreihenfolge.Location = New System.Drawing.Point(13, 307)
        Me.lblSprachreihenfolge.Name = "lblSprachreihenfolge"
        Me.lblSprachreihenfolge.Size = New System.Drawing.Size(950, 64)
        Me.lblSprachreihenfolge.TabIndex = 19
        Me.lblSprachreihenfolge.Text = "Die Reihenfolge der Sprachen muss so hinterlegt werden:"
        '
        'txtArtikEigenschaftUebernehmen
        '
        Me.txtArtikEigenschaftUebernehmen.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtArtikEigenschaftUebernehmen.Location = New System.Drawing.Point(4, 3)
        Me.txtArtikEigenschaftUebernehmen.Multiline = True
        Me.txtArtikEigenschaftUebernehmen.Name = "txtArtikEigenschaftUebernehmen"
        Me.txtArtikEigenschaftUebernehmen.Size = New System.Drawing.Size(415, 102)
        Me.txtArtikEigenschaftUebernehmen.TabIndex = 21
        '
        'txtVorschauEigenschaft
        '
        Me.txtVorschauEigenschaft.BackColor = System.Drawing.Color.Lavender
        Me.txtVorschauEigenschaft.Dock = System.Windows.Forms.DockStyle.Fill
        Me.txtVorschauEigenschaft.Location = New System.Drawing.Point(0, 0)
        Me.txtVorschauEigenschaft.Multiline = True
        Me.txtVorschauEigenschaft.Name = "txtVorschauEigenschaft"
        Me.txtVorschauEigenschaft.ReadOnly = True
        Me.txtVorschauEigenschaft.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txtVorschauEigenschaft.Size = New System.Drawing.Size(466, 108)
        Me.txtVorschauEigenschaft.TabIndex = 23
        Me.txtVorschauEigenschaft.Tag = "indirekt"
        '
        'SplitContainerEigenschaften
        '
        Me.SplitContainerEigenschaften.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.SplitContainerEigenschaften.Location = New System.Drawing.Point(13, 374)
        Me.SplitContainerEigenschaften.Name = "SplitContainerEigenschaften"
        '
        'SplitContainerEigenschaften.Panel1
        '
        Me.SplitContainerEigenschaften.Panel1.Controls.Add(Me.Splitterteiler)
        Me.SplitContainerEigenschaften.Panel1.Controls.Add(Me.txtArtikEigenschaftUebernehmen)
        Me.SplitContainerEigenschaften.Panel1.Controls.Add(Me.cmdHelpSelektionsfelder)
        Me.SplitContainerEigenschaften.Panel1.Controls.Add(Me.cmdLL_FX_ArtikEigenschaftUebernehmen)
        '
        'SplitContainerEigenschaften.Panel2
        '
        Me.SplitContainerEigenschaften.Panel2.Controls.Add(Me.txtVorschauEigenschaft)
        Me.SplitContainerEigenschaften.Size = New System.Drawing.Size(950, 108)
        Me.SplitContainerEigenschaften.SplitterDistance = 480
        Me.SplitContainerEigenschaften.TabIndex = 24
        '
        'Splitterteiler
        '
        Me.Splitterteiler.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Splitterteiler.Location = New System.Drawing.Point(474, 0)
        Me.Splitterteiler.Name = "Splitterteiler"
        Me.Splitterteiler.Orientation = CType(0, PureComponents.EntrySet.Controls.DividerOrientation)
        Me.Splitterteiler.Size = New System.Drawing.Size(10, 108)
        DividerStyle1.Fading = CType(0, PureComponents.EntrySet.Controls.DividerFading)
        DividerStyle1.Size = 4
        Me.Splitterteiler.Style = DividerStyle1
        Me.Splitterteiler.TabIndex = 29
        Me.Splitterteiler.TabStop = False
        '
        'lblSC6_EIGENSCHAFTENSET
        '
        Me.lblSC6_EIGENSCHAFTENSET.AutoSize = True
        Me.lblSC6_EIGENSCHAFTENSET.Location = New System.Drawing.Point(14, 492)
        Me.lblSC6_EIGENSCHAFTENSET.Name = "lblSC6_EIGENSCHAFTENSET"
        Me.lblSC6_EIGENSCHAFTENSET.Size = New System.Drawing.Size(89, 13)
        Me.lblSC6_EIGENSCHAFTENSET.TabIndex = 25
        Me.lblSC6_EIGENSCHAFTENSET.Text = "Eigenschaftenset"
        '
        'txtSC6_EIGENSCHAFTENSET
        '
        Me.txtSC6_EIGENSCHAFTENSET.Location = New System.Drawing.Point(109, 489)
        Me.txtSC6_EIGENSCHAFTENSET.Name = "txtSC6_EIGENSCHAFTENSET"
        Me.txtSC6_EIGENSCHAFTENSET.Size = New System.Drawing.Size(323, 20)
        Me.txtSC6_EIGENSCHAFTENSET.TabIndex = 26
        '
        'lblSC6_EIGENSCHAFTENSET_vorschau
        '
        Me.lblSC6_EIGENSCHAFTENSET_vorschau.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.lblSC6_EIGENSCHAFTENSET_vorschau.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblSC6_EIGENSCHAFTENSET_vorschau.Location = New System.Drawing.Point(109, 512)
        Me.lblSC6_EIGENSCHAFTENSET_vorschau.Name = "lblSC6_EIGENSCHAFTENSET_vorschau"
        Me.lblSC6_EIGENSCHAFTENSET_vorschau.Size = New System.Drawing.Size(323, 25)
        Me.lblSC6_EIGENSCHAFTENSET_vorschau.TabIndex = 28
        Me.lblSC6_EIGENSCHAFTENSET_vorschau.Text = "Label1"
        Me.lblSC6_EIGENSCHAFTENSET_vorschau.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'cmdLL_FX_SC6_EIGENSCHAFTENSET
        '
        Me.cmdLL_FX_SC6_EIGENSCHAFTENSET.Image = Global.ShopConnectFlex6.My.Resources.Resources.FunctionHS
        Me.cmdLL_FX_SC6_EIGENSCHAFTENSET.Location = New System.Drawing.Point(438, 489)
        Me.cmdLL_FX_SC6_EIGENSCHAFTENSET.Name = "cmdLL_FX_SC6_EIGENSCHAFTENSET"
        Me.cmdLL_FX_SC6_EIGENSCHAFTENSET.Size = New System.Drawing.Size(50, 20)
        Me.cmdLL_FX_SC6_EIGENSCHAFTENSET.TabIndex = 27
        Me.cmdLL_FX_SC6_EIGENSCHAFTENSET.UseVisualStyleBackColor = True
        '
        'cmdHelpSelektionsfelder
        '
        Me.cmdHelpSelektionsfelder.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdHelpSelektionsfelder.Image = Global.ShopConnectFlex6.My.Resources.Resources.help16
        Me.cmdHelpSelektionsfelder.Location = New System.Drawing.Point(425, 65)
        Me.cmdHelpSelektionsfelder.Name = "cmdHelpSelektionsfelder"
        Me.cmdHelpSelektionsfelder.Size = New System.Drawing.Size(50, 40)
        Me.cmdHelpSelektionsfelder.TabIndex = 20
        Me.cmdHelpSelektionsfelder.UseVisualStyleBackColor = True
        '
        'cmdLL_FX_ArtikEigenschaftUebernehmen
        '
        Me.cmdLL_FX_ArtikEigenschaftUebernehmen.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdLL_FX_ArtikEigenschaftUebernehmen.Image = Global.ShopConnectFlex6.My.Resources.Resources.FunctionHS
        Me.cmdLL_FX_ArtikEigenschaftUebernehmen.Location = New System.Drawing.Point(425, 3)
        Me.cmdLL_FX_ArtikEigenschaftUebernehmen.Name = "cmdLL_FX_ArtikEigenschaftUebernehmen"
        Me.cmdLL_FX_ArtikEigenschaftUebernehmen.Size = New System.Drawing.Size(50, 40)
        Me.cmdLL_FX_ArtikEigenschaftUebernehmen.TabIndex = 22
        Me.cmdLL_FX_ArtikEigenschaftUebernehmen.UseVisualStyleBackColor = True
        '
        'lblBPVorschauDemoArtikNr
        '
        Me.lblBPVorschauDemoArtikNr.AutoSize = True
        Me.lblBPVorschauDemoArtikNr.ForeColor = System.Drawing.Color.White
        Me.lblBPVorschauDemoArtikNr.Location = New System.Drawing.Point(166, 17)
        Me.lblBPVorschauDemoArtikNr.Name = "lblBPVorschauDemoArtikNr"
        Me.lblBPVorschauDemoArtikNr.Size = New System.Drawing.Size(109, 13)
        Me.lblBPVorschauDemoArtikNr.TabIndex = 3
        Me.lblBPVorschauDemoArtikNr.Text = "Vorschaudaten: ArtNr"
        '
        'FrmEinstSyncArtikEigenschaften
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.LightSteelBlue
        Me.ClientSize = New System.Drawing.Size(975, 653)
        Me.Controls.Add(Me.lblSC6_EIGENSCHAFTENSET_vorschau)
        Me.Controls.Add(Me.cmdLL_FX_SC6_EIGENSCHAFTENSET)
        Me.Controls.Add(Me.txtSC6_EIGENSCHAFTENSET)
        Me.Controls.Add(Me.lblSC6_EIGENSCHAFTENSET)
        Me.Controls.Add(Me.SplitContainerEigenschaften)
        Me.Controls.Add(Me.lblSprachreihenfolge)
        Me.Controls.Add(Me.chkNoSyncFilter)
        Me.Controls.Add(Me.rtfArtikEigenschaftUebernehmen)
        Me.Controls.Add(Me.PanelOben)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.Name = "FrmEinstSyncArtikEigenschaften"
        Me.Text = "Eigenschaften / Filter"
        Me.PanelOben.ResumeLayout(False)
        Me.PanelOben.PerformLayout()
        CType(Me.ComboBPVorschauDemoArtikNr, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainerEigenschaften.Panel1.ResumeLayout(False)
        Me.SplitContainerEigenschaften.Panel1.PerformLayout()
        Me.SplitContainerEigenschaften.Panel2.ResumeLayout(False)
        Me.SplitContainerEigenschaften.Panel2.PerformLayout()
        CType(Me.SplitContainerEigenschaften, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainerEigenschaften.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents PanelOben As System.Windows.Forms.Panel
    Friend WithEvents lblHeadline As System.Windows.Forms.Label
    Friend WithEvents ComboBPVorschauDemoArtikNr As PureComponents.EntrySet.Controls.ComboBox
    Friend WithEvents rtfArtikEigenschaftUebernehmen As System.Windows.Forms.RichTextBox
    Friend WithEvents Timer_VorschauDemoNr As System.Windows.Forms.Timer
    Friend WithEvents chkNoSyncFilter As PureComponents.EntrySet.Controls.CheckBox
    Friend WithEvents lblSprachreihenfolge As Label
    Friend WithEvents cmdHelpSelektionsfelder As Button
    Friend WithEvents txtArtikEigenschaftUebernehmen As TextBox
    Friend WithEvents cmdLL_FX_ArtikEigenschaftUebernehmen As Button
    Friend WithEvents txtVorschauEigenschaft As TextBox
    Friend WithEvents SplitContainerEigenschaften As SplitContainer
    Friend WithEvents lblSC6_EIGENSCHAFTENSET As Label
    Friend WithEvents txtSC6_EIGENSCHAFTENSET As TextBox
    Friend WithEvents cmdLL_FX_SC6_EIGENSCHAFTENSET As Button
    Friend WithEvents lblSC6_EIGENSCHAFTENSET_vorschau As Label
    Friend WithEvents Splitterteiler As PureComponents.EntrySet.Controls.Divider
    Friend WithEvents lblBPVorschauDemoArtikNr As Label
End Class
