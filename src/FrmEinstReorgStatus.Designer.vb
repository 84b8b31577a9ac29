<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmEinstReorgStatus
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
        Me.PanelOben = New System.Windows.Forms.Panel()
        Me.lblHeadline = New System.Windows.Forms.Label()
        Me.LblGesamtanzahl = New System.Windows.Forms.Label()
        Me.PanelOben2 = New System.Windows.Forms.Panel()
        Me.NudSkipLimiter = New System.Windows.Forms.NumericUpDown()
        Me.NudLimit = New System.Windows.Forms.NumericUpDown()
        Me.LblMySQLSkip = New System.Windows.Forms.Label()
        Me.LblLimit = New System.Windows.Forms.Label()
        Me.PBarFortschritt = New System.Windows.Forms.ProgressBar()
        Me.CmdDatenErneutHolen = New System.Windows.Forms.Button()
        Me.RadBezahlstatus = New System.Windows.Forms.RadioButton()
        Me.RadLieferstatus = New System.Windows.Forms.RadioButton()
        Me.RadBestellstatus = New System.Windows.Forms.RadioButton()
        Me.PanelLinks = New System.Windows.Forms.Panel()
        Me.CmdSetStatus = New System.Windows.Forms.Button()
        Me.LBoxStatus = New System.Windows.Forms.ListBox()
        Me.PanelUnten = New System.Windows.Forms.Panel()
        Me.PanelRechts = New System.Windows.Forms.Panel()
        Me.DGVOrder = New PureComponents.EntrySet.Lists.LightGrid()
        Me.PanelOben.SuspendLayout()
        Me.PanelOben2.SuspendLayout()
        CType(Me.NudSkipLimiter, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.NudLimit, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.PanelLinks.SuspendLayout()
        CType(Me.DGVOrder, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'PanelOben
        '
        Me.PanelOben.BackColor = System.Drawing.Color.SteelBlue
        Me.PanelOben.Controls.Add(Me.lblHeadline)
        Me.PanelOben.Controls.Add(Me.LblGesamtanzahl)
        Me.PanelOben.Dock = System.Windows.Forms.DockStyle.Top
        Me.PanelOben.Location = New System.Drawing.Point(0, 0)
        Me.PanelOben.Name = "PanelOben"
        Me.PanelOben.Size = New System.Drawing.Size(800, 41)
        Me.PanelOben.TabIndex = 3
        '
        'lblHeadline
        '
        Me.lblHeadline.AutoSize = True
        Me.lblHeadline.BackColor = System.Drawing.Color.SteelBlue
        Me.lblHeadline.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!)
        Me.lblHeadline.ForeColor = System.Drawing.Color.White
        Me.lblHeadline.Location = New System.Drawing.Point(12, 9)
        Me.lblHeadline.Name = "lblHeadline"
        Me.lblHeadline.Size = New System.Drawing.Size(138, 24)
        Me.lblHeadline.TabIndex = 1
        Me.lblHeadline.Text = "Statuskorrektur:"
        '
        'LblGesamtanzahl
        '
        Me.LblGesamtanzahl.AutoSize = True
        Me.LblGesamtanzahl.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!)
        Me.LblGesamtanzahl.ForeColor = System.Drawing.Color.White
        Me.LblGesamtanzahl.Location = New System.Drawing.Point(156, 9)
        Me.LblGesamtanzahl.Name = "LblGesamtanzahl"
        Me.LblGesamtanzahl.Size = New System.Drawing.Size(129, 24)
        Me.LblGesamtanzahl.TabIndex = 12
        Me.LblGesamtanzahl.Text = "Gesamtanzahl"
        '
        'PanelOben2
        '
        Me.PanelOben2.Controls.Add(Me.NudSkipLimiter)
        Me.PanelOben2.Controls.Add(Me.NudLimit)
        Me.PanelOben2.Controls.Add(Me.LblMySQLSkip)
        Me.PanelOben2.Controls.Add(Me.LblLimit)
        Me.PanelOben2.Controls.Add(Me.PBarFortschritt)
        Me.PanelOben2.Controls.Add(Me.CmdDatenErneutHolen)
        Me.PanelOben2.Controls.Add(Me.RadBezahlstatus)
        Me.PanelOben2.Controls.Add(Me.RadLieferstatus)
        Me.PanelOben2.Controls.Add(Me.RadBestellstatus)
        Me.PanelOben2.Dock = System.Windows.Forms.DockStyle.Top
        Me.PanelOben2.Location = New System.Drawing.Point(0, 41)
        Me.PanelOben2.Name = "PanelOben2"
        Me.PanelOben2.Size = New System.Drawing.Size(800, 44)
        Me.PanelOben2.TabIndex = 4
        '
        'NudSkipLimiter
        '
        Me.NudSkipLimiter.Location = New System.Drawing.Point(405, 8)
        Me.NudSkipLimiter.Name = "NudSkipLimiter"
        Me.NudSkipLimiter.Size = New System.Drawing.Size(70, 20)
        Me.NudSkipLimiter.TabIndex = 44
        Me.NudSkipLimiter.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'NudLimit
        '
        Me.NudLimit.Location = New System.Drawing.Point(277, 8)
        Me.NudLimit.Maximum = New Decimal(New Integer() {10000, 0, 0, 0})
        Me.NudLimit.Minimum = New Decimal(New Integer() {100, 0, 0, 0})
        Me.NudLimit.Name = "NudLimit"
        Me.NudLimit.Size = New System.Drawing.Size(70, 20)
        Me.NudLimit.TabIndex = 43
        Me.NudLimit.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.NudLimit.Value = New Decimal(New Integer() {100, 0, 0, 0})
        '
        'LblMySQLSkip
        '
        Me.LblMySQLSkip.AutoSize = True
        Me.LblMySQLSkip.Location = New System.Drawing.Point(353, 12)
        Me.LblMySQLSkip.Name = "LblMySQLSkip"
        Me.LblMySQLSkip.Size = New System.Drawing.Size(46, 13)
        Me.LblMySQLSkip.TabIndex = 42
        Me.LblMySQLSkip.Text = "Start bei"
        '
        'LblLimit
        '
        Me.LblLimit.AutoSize = True
        Me.LblLimit.Location = New System.Drawing.Point(243, 13)
        Me.LblLimit.Name = "LblLimit"
        Me.LblLimit.Size = New System.Drawing.Size(28, 13)
        Me.LblLimit.TabIndex = 41
        Me.LblLimit.Text = "Limit"
        '
        'PBarFortschritt
        '
        Me.PBarFortschritt.Location = New System.Drawing.Point(512, 11)
        Me.PBarFortschritt.Name = "PBarFortschritt"
        Me.PBarFortschritt.Size = New System.Drawing.Size(202, 17)
        Me.PBarFortschritt.TabIndex = 23
        Me.PBarFortschritt.Visible = False
        '
        'CmdDatenErneutHolen
        '
        Me.CmdDatenErneutHolen.Image = My.Resources.Resources.arrow_refresh_small
        Me.CmdDatenErneutHolen.Location = New System.Drawing.Point(481, 6)
        Me.CmdDatenErneutHolen.Name = "CmdDatenErneutHolen"
        Me.CmdDatenErneutHolen.Size = New System.Drawing.Size(25, 25)
        Me.CmdDatenErneutHolen.TabIndex = 14
        Me.CmdDatenErneutHolen.UseVisualStyleBackColor = True
        '
        'RadBezahlstatus
        '
        Me.RadBezahlstatus.Appearance = System.Windows.Forms.Appearance.Button
        Me.RadBezahlstatus.AutoSize = True
        Me.RadBezahlstatus.BackColor = System.Drawing.Color.LightBlue
        Me.RadBezahlstatus.Location = New System.Drawing.Point(160, 8)
        Me.RadBezahlstatus.Name = "RadBezahlstatus"
        Me.RadBezahlstatus.Size = New System.Drawing.Size(77, 23)
        Me.RadBezahlstatus.TabIndex = 0
        Me.RadBezahlstatus.Text = "Bezahlstatus"
        Me.RadBezahlstatus.UseVisualStyleBackColor = False
        '
        'RadLieferstatus
        '
        Me.RadLieferstatus.Appearance = System.Windows.Forms.Appearance.Button
        Me.RadLieferstatus.AutoSize = True
        Me.RadLieferstatus.BackColor = System.Drawing.Color.LightBlue
        Me.RadLieferstatus.Location = New System.Drawing.Point(83, 8)
        Me.RadLieferstatus.Name = "RadLieferstatus"
        Me.RadLieferstatus.Size = New System.Drawing.Size(71, 23)
        Me.RadLieferstatus.TabIndex = 0
        Me.RadLieferstatus.Text = "Lieferstatus"
        Me.RadLieferstatus.UseVisualStyleBackColor = False
        '
        'RadBestellstatus
        '
        Me.RadBestellstatus.Appearance = System.Windows.Forms.Appearance.Button
        Me.RadBestellstatus.AutoSize = True
        Me.RadBestellstatus.BackColor = System.Drawing.Color.LightGreen
        Me.RadBestellstatus.Checked = True
        Me.RadBestellstatus.Location = New System.Drawing.Point(1, 8)
        Me.RadBestellstatus.Name = "RadBestellstatus"
        Me.RadBestellstatus.Size = New System.Drawing.Size(76, 23)
        Me.RadBestellstatus.TabIndex = 0
        Me.RadBestellstatus.TabStop = True
        Me.RadBestellstatus.Text = "Bestellstatus"
        Me.RadBestellstatus.UseVisualStyleBackColor = False
        '
        'PanelLinks
        '
        Me.PanelLinks.Controls.Add(Me.CmdSetStatus)
        Me.PanelLinks.Controls.Add(Me.LBoxStatus)
        Me.PanelLinks.Dock = System.Windows.Forms.DockStyle.Left
        Me.PanelLinks.Location = New System.Drawing.Point(0, 85)
        Me.PanelLinks.Name = "PanelLinks"
        Me.PanelLinks.Size = New System.Drawing.Size(195, 308)
        Me.PanelLinks.TabIndex = 5
        '
        'CmdSetStatus
        '
        Me.CmdSetStatus.Location = New System.Drawing.Point(3, 229)
        Me.CmdSetStatus.Name = "CmdSetStatus"
        Me.CmdSetStatus.Size = New System.Drawing.Size(186, 43)
        Me.CmdSetStatus.TabIndex = 1
        Me.CmdSetStatus.Text = "Status setzen"
        Me.CmdSetStatus.UseVisualStyleBackColor = True
        '
        'LBoxStatus
        '
        Me.LBoxStatus.Dock = System.Windows.Forms.DockStyle.Fill
        Me.LBoxStatus.FormattingEnabled = True
        Me.LBoxStatus.Location = New System.Drawing.Point(0, 0)
        Me.LBoxStatus.Name = "LBoxStatus"
        Me.LBoxStatus.Size = New System.Drawing.Size(195, 308)
        Me.LBoxStatus.TabIndex = 0
        '
        'PanelUnten
        '
        Me.PanelUnten.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.PanelUnten.Location = New System.Drawing.Point(0, 393)
        Me.PanelUnten.Name = "PanelUnten"
        Me.PanelUnten.Size = New System.Drawing.Size(800, 57)
        Me.PanelUnten.TabIndex = 6
        '
        'PanelRechts
        '
        Me.PanelRechts.Dock = System.Windows.Forms.DockStyle.Right
        Me.PanelRechts.Location = New System.Drawing.Point(719, 85)
        Me.PanelRechts.Name = "PanelRechts"
        Me.PanelRechts.Size = New System.Drawing.Size(81, 308)
        Me.PanelRechts.TabIndex = 7
        '
        'DGVOrder
        '
        Me.DGVOrder.AllowAutomaticColumnResizing = True
        Me.DGVOrder.AllowDeleting = False
        Me.DGVOrder.AllowEditing = False
        Me.DGVOrder.AllowFixedColumnChange = False
        Me.DGVOrder.Dock = System.Windows.Forms.DockStyle.Fill
        Me.DGVOrder.HeaderText = "LightGrid"
        Me.DGVOrder.ImageResources = LightGridImageResources1
        LightGridLocalization1.EditorValidation = LightGridLocalizationEditorValidation1
        LightGridLocalizationFilterMenu1.FxRow = "Fx Row"
        LightGridLocalization1.FilterMenu = LightGridLocalizationFilterMenu1
        LightGridLocalization1.FilterRow = LightGridLocalizationFilterRow1
        LightGridLocalization1.ListNavigatorRow = LightGridLocalizationListNavigatorRow1
        LightGridLocalization1.TotalRow = LightGridLocalizationTotalRow1
        Me.DGVOrder.Localization = LightGridLocalization1
        Me.DGVOrder.Location = New System.Drawing.Point(195, 85)
        Me.DGVOrder.Name = "DGVOrder"
        Me.DGVOrder.SelectionMode = PureComponents.EntrySet.Lists.LightGridSelectionMode.FullRow
        Me.DGVOrder.ShowFxText = False
        Me.DGVOrder.ShowGridHeader = False
        Me.DGVOrder.ShowInsertRow = False
        Me.DGVOrder.ShowListNavigator = False
        Me.DGVOrder.ShowRowHeader = False
        Me.DGVOrder.ShowStatusRow = False
        Me.DGVOrder.ShowTotalRow = False
        Me.DGVOrder.Size = New System.Drawing.Size(524, 308)
        Me.DGVOrder.StatusRowText = "PureComponents LightGrid Status Row"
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
        LightGridStyle1.TotalRowStyle = LightGridTotalRowStyle1
        Me.DGVOrder.Style = LightGridStyle1
        Me.DGVOrder.TabIndex = 8
        '
        'FrmEinstReorgStatus
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.LightSteelBlue
        Me.ClientSize = New System.Drawing.Size(800, 450)
        Me.Controls.Add(Me.DGVOrder)
        Me.Controls.Add(Me.PanelRechts)
        Me.Controls.Add(Me.PanelLinks)
        Me.Controls.Add(Me.PanelUnten)
        Me.Controls.Add(Me.PanelOben2)
        Me.Controls.Add(Me.PanelOben)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.Name = "FrmEinstReorgStatus"
        Me.Text = "FrmEinstReorgStatus"
        Me.PanelOben.ResumeLayout(False)
        Me.PanelOben.PerformLayout()
        Me.PanelOben2.ResumeLayout(False)
        Me.PanelOben2.PerformLayout()
        CType(Me.NudSkipLimiter, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.NudLimit, System.ComponentModel.ISupportInitialize).EndInit()
        Me.PanelLinks.ResumeLayout(False)
        CType(Me.DGVOrder, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents PanelOben As Panel
    Friend WithEvents lblHeadline As Label
    Friend WithEvents PanelOben2 As Panel
    Friend WithEvents RadBestellstatus As RadioButton
    Friend WithEvents RadBezahlstatus As RadioButton
    Friend WithEvents RadLieferstatus As RadioButton
    Friend WithEvents PanelLinks As Panel
    Friend WithEvents PanelUnten As Panel
    Friend WithEvents LBoxStatus As ListBox
    Friend WithEvents PanelRechts As Panel
    Friend WithEvents DGVOrder As PureComponents.EntrySet.Lists.LightGrid
    Friend WithEvents CmdSetStatus As Button
    Friend WithEvents CmdDatenErneutHolen As Button
    Friend WithEvents LblGesamtanzahl As Label
    Friend WithEvents PBarFortschritt As ProgressBar
    Friend WithEvents LblMySQLSkip As Label
    Friend WithEvents LblLimit As Label
    Friend WithEvents NudSkipLimiter As NumericUpDown
    Friend WithEvents NudLimit As NumericUpDown
End Class
