<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmEinstReorgWartetabelle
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
        Dim LightGridImageResources1 As PureComponents.EntrySet.Lists.LightGridImageResources = New PureComponents.EntrySet.Lists.LightGridImageResources()
        Dim LightGridLocalization1 As PureComponents.EntrySet.Lists.LightGridLocalization = New PureComponents.EntrySet.Lists.LightGridLocalization()
        Dim LightGridLocalizationEditorValidation1 As PureComponents.EntrySet.Lists.LightGridLocalizationEditorValidation = New PureComponents.EntrySet.Lists.LightGridLocalizationEditorValidation()
        Dim LightGridLocalizationFilterMenu1 As PureComponents.EntrySet.Lists.LightGridLocalizationFilterMenu = New PureComponents.EntrySet.Lists.LightGridLocalizationFilterMenu()
        Dim LightGridLocalizationFilterRow1 As PureComponents.EntrySet.Lists.LightGridLocalizationFilterRow = New PureComponents.EntrySet.Lists.LightGridLocalizationFilterRow()
        Dim LightGridLocalizationListNavigatorRow1 As PureComponents.EntrySet.Lists.LightGridLocalizationListNavigatorRow = New PureComponents.EntrySet.Lists.LightGridLocalizationListNavigatorRow()
        Dim LightGridLocalizationTotalRow1 As PureComponents.EntrySet.Lists.LightGridLocalizationTotalRow = New PureComponents.EntrySet.Lists.LightGridLocalizationTotalRow()
        Dim LightGridStyle1 As PureComponents.EntrySet.Lists.LightGridStyle = New PureComponents.EntrySet.Lists.LightGridStyle()
        Dim LightGridBackgroundStyle1 As PureComponents.EntrySet.Lists.LightGridBackgroundStyle = New PureComponents.EntrySet.Lists.LightGridBackgroundStyle()
        Dim LightGridBandStyle1 As PureComponents.EntrySet.Lists.LightGridBandStyle = New PureComponents.EntrySet.Lists.LightGridBandStyle()
        Dim LightGridColumnHeaderStyle1 As PureComponents.EntrySet.Lists.LightGridColumnHeaderStyle = New PureComponents.EntrySet.Lists.LightGridColumnHeaderStyle()
        Dim LightGridFilterStyle1 As PureComponents.EntrySet.Lists.LightGridFilterStyle = New PureComponents.EntrySet.Lists.LightGridFilterStyle()
        Dim LightGridFxRowStyle1 As PureComponents.EntrySet.Lists.LightGridFxRowStyle = New PureComponents.EntrySet.Lists.LightGridFxRowStyle()
        Dim LightGridHeaderStyle1 As PureComponents.EntrySet.Lists.LightGridHeaderStyle = New PureComponents.EntrySet.Lists.LightGridHeaderStyle()
        Dim LightGridInsertStyle1 As PureComponents.EntrySet.Lists.LightGridInsertStyle = New PureComponents.EntrySet.Lists.LightGridInsertStyle()
        Dim LightGridListNavigatorStyle1 As PureComponents.EntrySet.Lists.LightGridListNavigatorStyle = New PureComponents.EntrySet.Lists.LightGridListNavigatorStyle()
        Dim LightGridListStyle1 As PureComponents.EntrySet.Lists.LightGridListStyle = New PureComponents.EntrySet.Lists.LightGridListStyle()
        Dim LightGridRowHeaderStyle1 As PureComponents.EntrySet.Lists.LightGridRowHeaderStyle = New PureComponents.EntrySet.Lists.LightGridRowHeaderStyle()
        Dim LightGridStatusRowStyle1 As PureComponents.EntrySet.Lists.LightGridStatusRowStyle = New PureComponents.EntrySet.Lists.LightGridStatusRowStyle()
        Dim LightGridTotalRowStyle1 As PureComponents.EntrySet.Lists.LightGridTotalRowStyle = New PureComponents.EntrySet.Lists.LightGridTotalRowStyle()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FrmEinstReorgWartetabelle))
        Me.PanelOben = New System.Windows.Forms.Panel()
        Me.lblHeadline = New System.Windows.Forms.Label()
        Me.DGVKorrekturen = New PureComponents.EntrySet.Lists.LightGrid()
        Me.CMSContextMenuStrip = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.CMS_Korrektur = New System.Windows.Forms.ToolStripMenuItem()
        Me.pbarFortschritt = New System.Windows.Forms.ProgressBar()
        Me.PanelUnten = New System.Windows.Forms.Panel()
        Me.TxtDatensätze = New System.Windows.Forms.TextBox()
        Me.LblDatensätze = New System.Windows.Forms.Label()
        Me.CmdKorrektur = New System.Windows.Forms.Button()
        Me.PanelHinweis = New System.Windows.Forms.Panel()
        Me.LblHinweis = New System.Windows.Forms.Label()
        Me.PanelRechts = New System.Windows.Forms.Panel()
        Me.PanelOben.SuspendLayout()
        CType(Me.DGVKorrekturen, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.CMSContextMenuStrip.SuspendLayout()
        Me.PanelUnten.SuspendLayout()
        Me.PanelHinweis.SuspendLayout()
        Me.SuspendLayout()
        '
        'PanelOben
        '
        Me.PanelOben.BackColor = System.Drawing.Color.SteelBlue
        Me.PanelOben.Controls.Add(Me.lblHeadline)
        Me.PanelOben.Dock = System.Windows.Forms.DockStyle.Top
        Me.PanelOben.Location = New System.Drawing.Point(0, 0)
        Me.PanelOben.Name = "PanelOben"
        Me.PanelOben.Size = New System.Drawing.Size(859, 41)
        Me.PanelOben.TabIndex = 2
        '
        'lblHeadline
        '
        Me.lblHeadline.AutoSize = True
        Me.lblHeadline.BackColor = System.Drawing.Color.SteelBlue
        Me.lblHeadline.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!)
        Me.lblHeadline.ForeColor = System.Drawing.Color.White
        Me.lblHeadline.Location = New System.Drawing.Point(12, 9)
        Me.lblHeadline.Name = "lblHeadline"
        Me.lblHeadline.Size = New System.Drawing.Size(86, 24)
        Me.lblHeadline.TabIndex = 1
        Me.lblHeadline.Text = "Korrektur"
        '
        'DGVKorrekturen
        '
        Me.DGVKorrekturen.AllowAutomaticColumnResizing = True
        Me.DGVKorrekturen.AllowDeleting = False
        Me.DGVKorrekturen.AllowEditing = False
        Me.DGVKorrekturen.AllowFixedColumnChange = False
        Me.DGVKorrekturen.ContextMenuStrip = Me.CMSContextMenuStrip
        Me.DGVKorrekturen.Dock = System.Windows.Forms.DockStyle.Fill
        Me.DGVKorrekturen.HeaderText = "LightGrid"
        Me.DGVKorrekturen.ImageResources = LightGridImageResources1
        LightGridLocalization1.EditorValidation = LightGridLocalizationEditorValidation1
        LightGridLocalizationFilterMenu1.FxRow = "Fx Row"
        LightGridLocalization1.FilterMenu = LightGridLocalizationFilterMenu1
        LightGridLocalization1.FilterRow = LightGridLocalizationFilterRow1
        LightGridLocalization1.ListNavigatorRow = LightGridLocalizationListNavigatorRow1
        LightGridLocalization1.TotalRow = LightGridLocalizationTotalRow1
        Me.DGVKorrekturen.Localization = LightGridLocalization1
        Me.DGVKorrekturen.Location = New System.Drawing.Point(0, 135)
        Me.DGVKorrekturen.Name = "DGVKorrekturen"
        Me.DGVKorrekturen.SelectionMode = PureComponents.EntrySet.Lists.LightGridSelectionMode.Multiple
        Me.DGVKorrekturen.ShowFxText = False
        Me.DGVKorrekturen.ShowGridHeader = False
        Me.DGVKorrekturen.ShowInsertRow = False
        Me.DGVKorrekturen.ShowListNavigator = False
        Me.DGVKorrekturen.ShowRowHeader = False
        Me.DGVKorrekturen.ShowStatusRow = False
        Me.DGVKorrekturen.ShowTotalRow = False
        Me.DGVKorrekturen.Size = New System.Drawing.Size(809, 191)
        Me.DGVKorrekturen.StatusRowText = "PureComponents LightGrid Status Row"
        LightGridStyle1.BackgroundStyle = LightGridBackgroundStyle1
        LightGridStyle1.BandStyle = LightGridBandStyle1
        LightGridStyle1.ColumnHeaderStyle = LightGridColumnHeaderStyle1
        LightGridStyle1.FilterStyle = LightGridFilterStyle1
        LightGridFxRowStyle1.FxForeColor = System.Drawing.Color.LightSlateGray
        LightGridStyle1.FxRowStyle = LightGridFxRowStyle1
        LightGridStyle1.GridHeaderStyle = LightGridHeaderStyle1
        LightGridInsertStyle1.LineColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        LightGridStyle1.InsertStyle = LightGridInsertStyle1
        LightGridStyle1.ListNavigatorStyle = LightGridListNavigatorStyle1
        LightGridStyle1.ListStyle = LightGridListStyle1
        LightGridStyle1.RowHeaderStyle = LightGridRowHeaderStyle1
        LightGridStyle1.StatusRowStyle = LightGridStatusRowStyle1
        LightGridTotalRowStyle1.Width = 90
        LightGridStyle1.TotalRowStyle = LightGridTotalRowStyle1
        Me.DGVKorrekturen.Style = LightGridStyle1
        Me.DGVKorrekturen.TabIndex = 3
        '
        'CMSContextMenuStrip
        '
        Me.CMSContextMenuStrip.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.CMS_Korrektur})
        Me.CMSContextMenuStrip.Name = "ContextMenuStrip"
        Me.CMSContextMenuStrip.Size = New System.Drawing.Size(181, 48)
        '
        'CMS_Korrektur
        '
        Me.CMS_Korrektur.Name = "CMS_Korrektur"
        Me.CMS_Korrektur.Size = New System.Drawing.Size(180, 22)
        Me.CMS_Korrektur.Text = "CMS_Korrektur"
        '
        'pbarFortschritt
        '
        Me.pbarFortschritt.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pbarFortschritt.Location = New System.Drawing.Point(321, 48)
        Me.pbarFortschritt.Name = "pbarFortschritt"
        Me.pbarFortschritt.Size = New System.Drawing.Size(489, 20)
        Me.pbarFortschritt.TabIndex = 15
        Me.pbarFortschritt.Visible = False
        '
        'PanelUnten
        '
        Me.PanelUnten.Controls.Add(Me.TxtDatensätze)
        Me.PanelUnten.Controls.Add(Me.LblDatensätze)
        Me.PanelUnten.Controls.Add(Me.CmdKorrektur)
        Me.PanelUnten.Controls.Add(Me.pbarFortschritt)
        Me.PanelUnten.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.PanelUnten.Location = New System.Drawing.Point(0, 326)
        Me.PanelUnten.Name = "PanelUnten"
        Me.PanelUnten.Size = New System.Drawing.Size(859, 154)
        Me.PanelUnten.TabIndex = 16
        '
        'TxtDatensätze
        '
        Me.TxtDatensätze.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TxtDatensätze.Location = New System.Drawing.Point(482, 9)
        Me.TxtDatensätze.Name = "TxtDatensätze"
        Me.TxtDatensätze.ReadOnly = True
        Me.TxtDatensätze.Size = New System.Drawing.Size(328, 20)
        Me.TxtDatensätze.TabIndex = 17
        '
        'LblDatensätze
        '
        Me.LblDatensätze.AutoSize = True
        Me.LblDatensätze.Location = New System.Drawing.Point(318, 12)
        Me.LblDatensätze.Name = "LblDatensätze"
        Me.LblDatensätze.Size = New System.Drawing.Size(99, 13)
        Me.LblDatensätze.TabIndex = 16
        Me.LblDatensätze.Text = "ausgewählte Zeilen"
        '
        'CmdKorrektur
        '
        Me.CmdKorrektur.Location = New System.Drawing.Point(12, 3)
        Me.CmdKorrektur.Name = "CmdKorrektur"
        Me.CmdKorrektur.Size = New System.Drawing.Size(300, 65)
        Me.CmdKorrektur.TabIndex = 1
        Me.CmdKorrektur.Text = "ausgewähltes Zubehör aus der Wartetabelle entfernen"
        Me.CmdKorrektur.UseVisualStyleBackColor = True
        '
        'PanelHinweis
        '
        Me.PanelHinweis.Controls.Add(Me.LblHinweis)
        Me.PanelHinweis.Dock = System.Windows.Forms.DockStyle.Top
        Me.PanelHinweis.Location = New System.Drawing.Point(0, 41)
        Me.PanelHinweis.Name = "PanelHinweis"
        Me.PanelHinweis.Size = New System.Drawing.Size(859, 94)
        Me.PanelHinweis.TabIndex = 17
        '
        'LblHinweis
        '
        Me.LblHinweis.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LblHinweis.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.LblHinweis.Location = New System.Drawing.Point(12, 12)
        Me.LblHinweis.Name = "LblHinweis"
        Me.LblHinweis.Size = New System.Drawing.Size(798, 79)
        Me.LblHinweis.TabIndex = 5
        Me.LblHinweis.Text = "LblHinweis"
        '
        'PanelRechts
        '
        Me.PanelRechts.BackColor = System.Drawing.Color.LightSteelBlue
        Me.PanelRechts.Dock = System.Windows.Forms.DockStyle.Right
        Me.PanelRechts.Location = New System.Drawing.Point(809, 135)
        Me.PanelRechts.Name = "PanelRechts"
        Me.PanelRechts.Size = New System.Drawing.Size(50, 191)
        Me.PanelRechts.TabIndex = 18
        '
        'FrmEinstReorgWartetabelle
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.LightSteelBlue
        Me.ClientSize = New System.Drawing.Size(859, 480)
        Me.Controls.Add(Me.DGVKorrekturen)
        Me.Controls.Add(Me.PanelRechts)
        Me.Controls.Add(Me.PanelHinweis)
        Me.Controls.Add(Me.PanelOben)
        Me.Controls.Add(Me.PanelUnten)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "FrmEinstReorgWartetabelle"
        Me.Text = "FrmEinstReorgFTPBPQueue"
        Me.PanelOben.ResumeLayout(False)
        Me.PanelOben.PerformLayout()
        CType(Me.DGVKorrekturen, System.ComponentModel.ISupportInitialize).EndInit()
        Me.CMSContextMenuStrip.ResumeLayout(False)
        Me.PanelUnten.ResumeLayout(False)
        Me.PanelUnten.PerformLayout()
        Me.PanelHinweis.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents PanelOben As System.Windows.Forms.Panel
    Friend WithEvents lblHeadline As System.Windows.Forms.Label
    Friend WithEvents DGVKorrekturen As PureComponents.EntrySet.Lists.LightGrid
    Friend WithEvents pbarFortschritt As System.Windows.Forms.ProgressBar
    Friend WithEvents PanelUnten As System.Windows.Forms.Panel
    Friend WithEvents TxtDatensätze As System.Windows.Forms.TextBox
    Friend WithEvents LblDatensätze As System.Windows.Forms.Label
    Friend WithEvents CmdKorrektur As System.Windows.Forms.Button
    Friend WithEvents PanelHinweis As System.Windows.Forms.Panel
    Friend WithEvents LblHinweis As System.Windows.Forms.Label
    Friend WithEvents PanelRechts As System.Windows.Forms.Panel
    Friend WithEvents CMSContextMenuStrip As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents CMS_Korrektur As System.Windows.Forms.ToolStripMenuItem
End Class
