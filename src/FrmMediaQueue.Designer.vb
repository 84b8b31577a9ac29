<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmMediaQueue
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
        Dim LightGridImageResources3 As PureComponents.EntrySet.Lists.LightGridImageResources = New PureComponents.EntrySet.Lists.LightGridImageResources()
        Dim LightGridLocalization8 As PureComponents.EntrySet.Lists.LightGridLocalization = New PureComponents.EntrySet.Lists.LightGridLocalization()
        Dim LightGridLocalizationEditorValidation3 As PureComponents.EntrySet.Lists.LightGridLocalizationEditorValidation = New PureComponents.EntrySet.Lists.LightGridLocalizationEditorValidation()
        Dim LightGridLocalizationFilterMenu3 As PureComponents.EntrySet.Lists.LightGridLocalizationFilterMenu = New PureComponents.EntrySet.Lists.LightGridLocalizationFilterMenu()
        Dim LightGridLocalizationFilterRow3 As PureComponents.EntrySet.Lists.LightGridLocalizationFilterRow = New PureComponents.EntrySet.Lists.LightGridLocalizationFilterRow()
        Dim LightGridLocalizationListNavigatorRow3 As PureComponents.EntrySet.Lists.LightGridLocalizationListNavigatorRow = New PureComponents.EntrySet.Lists.LightGridLocalizationListNavigatorRow()
        Dim LightGridLocalizationTotalRow3 As PureComponents.EntrySet.Lists.LightGridLocalizationTotalRow = New PureComponents.EntrySet.Lists.LightGridLocalizationTotalRow()
        Dim LightGridStyle2 As PureComponents.EntrySet.Lists.LightGridStyle = New PureComponents.EntrySet.Lists.LightGridStyle()
        Dim LightGridBackgroundStyle3 As PureComponents.EntrySet.Lists.LightGridBackgroundStyle = New PureComponents.EntrySet.Lists.LightGridBackgroundStyle()
        Dim LightGridBandStyle3 As PureComponents.EntrySet.Lists.LightGridBandStyle = New PureComponents.EntrySet.Lists.LightGridBandStyle()
        Dim LightGridColumnHeaderStyle3 As PureComponents.EntrySet.Lists.LightGridColumnHeaderStyle = New PureComponents.EntrySet.Lists.LightGridColumnHeaderStyle()
        Dim LightGridFilterStyle3 As PureComponents.EntrySet.Lists.LightGridFilterStyle = New PureComponents.EntrySet.Lists.LightGridFilterStyle()
        Dim LightGridFxRowStyle3 As PureComponents.EntrySet.Lists.LightGridFxRowStyle = New PureComponents.EntrySet.Lists.LightGridFxRowStyle()
        Dim LightGridHeaderStyle3 As PureComponents.EntrySet.Lists.LightGridHeaderStyle = New PureComponents.EntrySet.Lists.LightGridHeaderStyle()
        Dim LightGridInsertStyle3 As PureComponents.EntrySet.Lists.LightGridInsertStyle = New PureComponents.EntrySet.Lists.LightGridInsertStyle()
        Dim LightGridListNavigatorStyle3 As PureComponents.EntrySet.Lists.LightGridListNavigatorStyle = New PureComponents.EntrySet.Lists.LightGridListNavigatorStyle()
        Dim LightGridListStyle3 As PureComponents.EntrySet.Lists.LightGridListStyle = New PureComponents.EntrySet.Lists.LightGridListStyle()
        Dim LightGridRowHeaderStyle3 As PureComponents.EntrySet.Lists.LightGridRowHeaderStyle = New PureComponents.EntrySet.Lists.LightGridRowHeaderStyle()
        Dim LightGridStatusRowStyle3 As PureComponents.EntrySet.Lists.LightGridStatusRowStyle = New PureComponents.EntrySet.Lists.LightGridStatusRowStyle()
        Dim LightGridTotalRowStyle3 As PureComponents.EntrySet.Lists.LightGridTotalRowStyle = New PureComponents.EntrySet.Lists.LightGridTotalRowStyle()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FrmMediaQueue))
        Me.SplitContainerObenUnten = New System.Windows.Forms.SplitContainer()
        Me.DGVMediaQueue = New PureComponents.EntrySet.Lists.LightGrid()
        Me.SplitContainerUntenLinksRechts = New System.Windows.Forms.SplitContainer()
        Me.PBoxVorschaubild = New System.Windows.Forms.PictureBox()
        Me.PBarFortschritt = New PureComponents.EntrySet.Controls.SystemProgressBar()
        Me.ImageList = New System.Windows.Forms.ImageList(Me.components)
        Me.PanelOben = New System.Windows.Forms.Panel()
        Me.CmdExit = New System.Windows.Forms.Button()
        Me.LblHeadline = New System.Windows.Forms.Label()
        CType(Me.SplitContainerObenUnten, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainerObenUnten.Panel1.SuspendLayout()
        Me.SplitContainerObenUnten.Panel2.SuspendLayout()
        Me.SplitContainerObenUnten.SuspendLayout()
        CType(Me.DGVMediaQueue, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SplitContainerUntenLinksRechts, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainerUntenLinksRechts.Panel1.SuspendLayout()
        Me.SplitContainerUntenLinksRechts.Panel2.SuspendLayout()
        Me.SplitContainerUntenLinksRechts.SuspendLayout()
        CType(Me.PBoxVorschaubild, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.PanelOben.SuspendLayout()
        Me.SuspendLayout()
        '
        'SplitContainerObenUnten
        '
        Me.SplitContainerObenUnten.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainerObenUnten.Location = New System.Drawing.Point(0, 33)
        Me.SplitContainerObenUnten.Name = "SplitContainerObenUnten"
        Me.SplitContainerObenUnten.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'SplitContainerObenUnten.Panel1
        '
        Me.SplitContainerObenUnten.Panel1.Controls.Add(Me.DGVMediaQueue)
        '
        'SplitContainerObenUnten.Panel2
        '
        Me.SplitContainerObenUnten.Panel2.Controls.Add(Me.SplitContainerUntenLinksRechts)
        Me.SplitContainerObenUnten.Size = New System.Drawing.Size(342, 379)
        Me.SplitContainerObenUnten.SplitterDistance = 182
        Me.SplitContainerObenUnten.TabIndex = 1
        '
        'DGVMediaQueue
        '
        Me.DGVMediaQueue.AllowDeleting = False
        Me.DGVMediaQueue.AllowSorting = False
        Me.DGVMediaQueue.Dock = System.Windows.Forms.DockStyle.Fill
        Me.DGVMediaQueue.HeaderText = "Dateien, die auf den Upload warten..."
        Me.DGVMediaQueue.ImageResources = LightGridImageResources3
        LightGridLocalization8.EditorValidation = LightGridLocalizationEditorValidation3
        LightGridLocalizationFilterMenu3.FxRow = "Fx Row"
        LightGridLocalization8.FilterMenu = LightGridLocalizationFilterMenu3
        LightGridLocalization8.FilterRow = LightGridLocalizationFilterRow3
        LightGridLocalization8.ListNavigatorRow = LightGridLocalizationListNavigatorRow3
        LightGridLocalization8.TotalRow = LightGridLocalizationTotalRow3
        Me.DGVMediaQueue.Localization = LightGridLocalization8
        Me.DGVMediaQueue.Location = New System.Drawing.Point(0, 0)
        Me.DGVMediaQueue.Name = "DGVMediaQueue"
        Me.DGVMediaQueue.ShowGridHeader = False
        Me.DGVMediaQueue.ShowListNavigator = False
        Me.DGVMediaQueue.ShowStatusRow = False
        Me.DGVMediaQueue.ShowTotalRow = False
        Me.DGVMediaQueue.Size = New System.Drawing.Size(342, 182)
        Me.DGVMediaQueue.StatusRowText = "PureComponents LightGrid Status Row"
        LightGridStyle2.BackgroundStyle = LightGridBackgroundStyle3
        LightGridStyle2.BandStyle = LightGridBandStyle3
        LightGridStyle2.ColumnHeaderStyle = LightGridColumnHeaderStyle3
        LightGridStyle2.FilterStyle = LightGridFilterStyle3
        LightGridFxRowStyle3.FxForeColor = System.Drawing.Color.LightSlateGray
        LightGridStyle2.FxRowStyle = LightGridFxRowStyle3
        LightGridStyle2.GridHeaderStyle = LightGridHeaderStyle3
        LightGridInsertStyle3.LineColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        LightGridStyle2.InsertStyle = LightGridInsertStyle3
        LightGridStyle2.ListNavigatorStyle = LightGridListNavigatorStyle3
        LightGridStyle2.ListStyle = LightGridListStyle3
        LightGridStyle2.RowHeaderStyle = LightGridRowHeaderStyle3
        LightGridStyle2.StatusRowStyle = LightGridStatusRowStyle3
        LightGridTotalRowStyle3.Width = 90
        LightGridStyle2.TotalRowStyle = LightGridTotalRowStyle3
        Me.DGVMediaQueue.Style = LightGridStyle2
        Me.DGVMediaQueue.TabIndex = 0
        '
        'SplitContainerUntenLinksRechts
        '
        Me.SplitContainerUntenLinksRechts.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainerUntenLinksRechts.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainerUntenLinksRechts.Name = "SplitContainerUntenLinksRechts"
        '
        'SplitContainerUntenLinksRechts.Panel1
        '
        Me.SplitContainerUntenLinksRechts.Panel1.Controls.Add(Me.PBoxVorschaubild)
        '
        'SplitContainerUntenLinksRechts.Panel2
        '
        Me.SplitContainerUntenLinksRechts.Panel2.Controls.Add(Me.PBarFortschritt)
        Me.SplitContainerUntenLinksRechts.Panel2MinSize = 50
        Me.SplitContainerUntenLinksRechts.Size = New System.Drawing.Size(342, 193)
        Me.SplitContainerUntenLinksRechts.SplitterDistance = 284
        Me.SplitContainerUntenLinksRechts.TabIndex = 0
        '
        'PBoxVorschaubild
        '
        Me.PBoxVorschaubild.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PBoxVorschaubild.Image = My.Resources.Resources.cslogo100
        Me.PBoxVorschaubild.Location = New System.Drawing.Point(0, 0)
        Me.PBoxVorschaubild.Name = "PBoxVorschaubild"
        Me.PBoxVorschaubild.Size = New System.Drawing.Size(284, 193)
        Me.PBoxVorschaubild.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.PBoxVorschaubild.TabIndex = 0
        Me.PBoxVorschaubild.TabStop = False
        '
        'PBarFortschritt
        '
        Me.PBarFortschritt.BackColor = System.Drawing.Color.Transparent
        Me.PBarFortschritt.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PBarFortschritt.Location = New System.Drawing.Point(0, 0)
        Me.PBarFortschritt.Name = "PBarFortschritt"
        Me.PBarFortschritt.Orientation = PureComponents.EntrySet.Controls.SystemProgressBarOrientation.Vertical
        Me.PBarFortschritt.Size = New System.Drawing.Size(54, 193)
        Me.PBarFortschritt.TabIndex = 1
        Me.PBarFortschritt.Text = "PBarFortschritt"
        '
        'ImageList
        '
        Me.ImageList.ImageStream = CType(resources.GetObject("ImageList.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageList.Images.SetKeyName(0, "cslogo100.jpg")
        Me.ImageList.Images.SetKeyName(1, "acroread.png")
        '
        'PanelOben
        '
        Me.PanelOben.BackColor = System.Drawing.Color.SteelBlue
        Me.PanelOben.Controls.Add(Me.LblHeadline)
        Me.PanelOben.Controls.Add(Me.CmdExit)
        Me.PanelOben.Dock = System.Windows.Forms.DockStyle.Top
        Me.PanelOben.Location = New System.Drawing.Point(0, 0)
        Me.PanelOben.Name = "PanelOben"
        Me.PanelOben.Size = New System.Drawing.Size(342, 33)
        Me.PanelOben.TabIndex = 2
        '
        'CmdExit
        '
        Me.CmdExit.Image = My.Resources.Resources.Door
        Me.CmdExit.Location = New System.Drawing.Point(3, 3)
        Me.CmdExit.Name = "CmdExit"
        Me.CmdExit.Size = New System.Drawing.Size(25, 25)
        Me.CmdExit.TabIndex = 0
        Me.CmdExit.UseVisualStyleBackColor = True
        '
        'LblHeadline
        '
        Me.LblHeadline.AutoSize = True
        Me.LblHeadline.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LblHeadline.ForeColor = System.Drawing.Color.White
        Me.LblHeadline.Location = New System.Drawing.Point(34, 8)
        Me.LblHeadline.Name = "LblHeadline"
        Me.LblHeadline.Size = New System.Drawing.Size(191, 20)
        Me.LblHeadline.TabIndex = 1
        Me.LblHeadline.Text = "Upload Warteschlange"
        '
        'FrmMediaQueue
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.LightSteelBlue
        Me.ClientSize = New System.Drawing.Size(342, 412)
        Me.ControlBox = False
        Me.Controls.Add(Me.SplitContainerObenUnten)
        Me.Controls.Add(Me.PanelOben)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.SizableToolWindow
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "FrmMediaQueue"
        Me.ShowInTaskbar = False
        Me.SplitContainerObenUnten.Panel1.ResumeLayout(False)
        Me.SplitContainerObenUnten.Panel2.ResumeLayout(False)
        CType(Me.SplitContainerObenUnten, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainerObenUnten.ResumeLayout(False)
        CType(Me.DGVMediaQueue, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainerUntenLinksRechts.Panel1.ResumeLayout(False)
        Me.SplitContainerUntenLinksRechts.Panel2.ResumeLayout(False)
        CType(Me.SplitContainerUntenLinksRechts, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainerUntenLinksRechts.ResumeLayout(False)
        CType(Me.PBoxVorschaubild, System.ComponentModel.ISupportInitialize).EndInit()
        Me.PanelOben.ResumeLayout(False)
        Me.PanelOben.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents SplitContainerObenUnten As System.Windows.Forms.SplitContainer
    Friend WithEvents SplitContainerUntenLinksRechts As System.Windows.Forms.SplitContainer
    Friend WithEvents PBoxVorschaubild As System.Windows.Forms.PictureBox
    Friend WithEvents PBarFortschritt As PureComponents.EntrySet.Controls.SystemProgressBar
    Friend WithEvents DGVMediaQueue As PureComponents.EntrySet.Lists.LightGrid
    Friend WithEvents ImageList As System.Windows.Forms.ImageList
    Friend WithEvents PanelOben As Panel
    Friend WithEvents CmdExit As Button
    Friend WithEvents LblHeadline As Label
End Class
