<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class FrmEinstSyncVorgangSonderArtNr
    Inherits System.Windows.Forms.Form

    'Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
    <System.Diagnostics.DebuggerNonUserCode()>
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FrmEinstSyncVorgangSonderArtNr))
        Me.PanelOben = New System.Windows.Forms.Panel()
        Me.ComboVorschauDemoNr = New System.Windows.Forms.ComboBox()
        Me.CmdSearchID = New System.Windows.Forms.Button()
        Me.lblBPVorschauDemoOrderNr = New System.Windows.Forms.Label()
        Me.lblHeadline = New System.Windows.Forms.Label()
        Me.Timer_VorschauDemoNr = New System.Windows.Forms.Timer(Me.components)
        Me.Lbl1 = New System.Windows.Forms.Label()
        Me.Lbl2 = New System.Windows.Forms.Label()
        Me.Lbl3 = New System.Windows.Forms.Label()
        Me.Lbl4 = New System.Windows.Forms.Label()
        Me.Lbl5 = New System.Windows.Forms.Label()
        Me.Lbl6 = New System.Windows.Forms.Label()
        Me.Lbl7 = New System.Windows.Forms.Label()
        Me.Lbl8 = New System.Windows.Forms.Label()
        Me.LblArtNr = New System.Windows.Forms.Label()
        Me.LblMenge = New System.Windows.Forms.Label()
        Me.LblPreis = New System.Windows.Forms.Label()
        Me.LblHinweis = New System.Windows.Forms.Label()
        Me.LblVorschau = New System.Windows.Forms.Label()
        Me.txtSonderArtNr8 = New System.Windows.Forms.TextBox()
        Me.txtSonderArtNr7 = New System.Windows.Forms.TextBox()
        Me.txtSonderArtNr6 = New System.Windows.Forms.TextBox()
        Me.txtSonderArtNr5 = New System.Windows.Forms.TextBox()
        Me.txtSonderArtNr4 = New System.Windows.Forms.TextBox()
        Me.txtSonderArtNr3 = New System.Windows.Forms.TextBox()
        Me.txtSonderArtNr2 = New System.Windows.Forms.TextBox()
        Me.txtSonderArtNr1 = New System.Windows.Forms.TextBox()
        Me.txtSonderArtMenge8 = New System.Windows.Forms.TextBox()
        Me.txtSonderArtMenge7 = New System.Windows.Forms.TextBox()
        Me.txtSonderArtMenge6 = New System.Windows.Forms.TextBox()
        Me.txtSonderArtMenge5 = New System.Windows.Forms.TextBox()
        Me.txtSonderArtMenge4 = New System.Windows.Forms.TextBox()
        Me.txtSonderArtMenge3 = New System.Windows.Forms.TextBox()
        Me.txtSonderArtMenge2 = New System.Windows.Forms.TextBox()
        Me.txtSonderArtMenge1 = New System.Windows.Forms.TextBox()
        Me.txtSonderArtPreis8 = New System.Windows.Forms.TextBox()
        Me.txtSonderArtPreis7 = New System.Windows.Forms.TextBox()
        Me.txtSonderArtPreis6 = New System.Windows.Forms.TextBox()
        Me.txtSonderArtPreis5 = New System.Windows.Forms.TextBox()
        Me.txtSonderArtPreis4 = New System.Windows.Forms.TextBox()
        Me.txtSonderArtPreis3 = New System.Windows.Forms.TextBox()
        Me.txtSonderArtPreis2 = New System.Windows.Forms.TextBox()
        Me.txtSonderArtPreis1 = New System.Windows.Forms.TextBox()
        Me.LblVorgabe = New System.Windows.Forms.Label()
        Me.cmdLL_FX = New System.Windows.Forms.Button()
        Me.PanelOben.SuspendLayout()
        Me.SuspendLayout()
        '
        'PanelOben
        '
        Me.PanelOben.BackColor = System.Drawing.Color.SteelBlue
        Me.PanelOben.Controls.Add(Me.ComboVorschauDemoNr)
        Me.PanelOben.Controls.Add(Me.CmdSearchID)
        Me.PanelOben.Controls.Add(Me.lblBPVorschauDemoOrderNr)
        Me.PanelOben.Controls.Add(Me.lblHeadline)
        Me.PanelOben.Dock = System.Windows.Forms.DockStyle.Top
        Me.PanelOben.Location = New System.Drawing.Point(0, 0)
        Me.PanelOben.Name = "PanelOben"
        Me.PanelOben.Size = New System.Drawing.Size(858, 41)
        Me.PanelOben.TabIndex = 0
        '
        'ComboVorschauDemoNr
        '
        Me.ComboVorschauDemoNr.FormattingEnabled = True
        Me.ComboVorschauDemoNr.Location = New System.Drawing.Point(398, 12)
        Me.ComboVorschauDemoNr.Name = "ComboVorschauDemoNr"
        Me.ComboVorschauDemoNr.Size = New System.Drawing.Size(359, 21)
        Me.ComboVorschauDemoNr.TabIndex = 0
        '
        'CmdSearchID
        '
        Me.CmdSearchID.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CmdSearchID.BackColor = System.Drawing.Color.Blue
        Me.CmdSearchID.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CmdSearchID.ForeColor = System.Drawing.Color.White
        Me.CmdSearchID.Location = New System.Drawing.Point(763, 9)
        Me.CmdSearchID.Name = "CmdSearchID"
        Me.CmdSearchID.Size = New System.Drawing.Size(51, 25)
        Me.CmdSearchID.TabIndex = 1
        Me.CmdSearchID.Text = "ID=?"
        Me.CmdSearchID.UseVisualStyleBackColor = False
        '
        'lblBPVorschauDemoOrderNr
        '
        Me.lblBPVorschauDemoOrderNr.AutoSize = True
        Me.lblBPVorschauDemoOrderNr.ForeColor = System.Drawing.Color.White
        Me.lblBPVorschauDemoOrderNr.Location = New System.Drawing.Point(258, 17)
        Me.lblBPVorschauDemoOrderNr.Name = "lblBPVorschauDemoOrderNr"
        Me.lblBPVorschauDemoOrderNr.Size = New System.Drawing.Size(134, 13)
        Me.lblBPVorschauDemoOrderNr.TabIndex = 59
        Me.lblBPVorschauDemoOrderNr.Text = "OrderID für Vorschaudaten"
        '
        'lblHeadline
        '
        Me.lblHeadline.AutoSize = True
        Me.lblHeadline.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblHeadline.ForeColor = System.Drawing.Color.White
        Me.lblHeadline.Location = New System.Drawing.Point(12, 9)
        Me.lblHeadline.Name = "lblHeadline"
        Me.lblHeadline.Size = New System.Drawing.Size(240, 24)
        Me.lblHeadline.TabIndex = 0
        Me.lblHeadline.Text = "besondere Artikelnummern"
        '
        'Timer_VorschauDemoNr
        '
        Me.Timer_VorschauDemoNr.Interval = 300
        '
        'Lbl1
        '
        Me.Lbl1.AutoSize = True
        Me.Lbl1.Location = New System.Drawing.Point(21, 152)
        Me.Lbl1.Name = "Lbl1"
        Me.Lbl1.Size = New System.Drawing.Size(13, 13)
        Me.Lbl1.TabIndex = 47
        Me.Lbl1.Text = "1"
        '
        'Lbl2
        '
        Me.Lbl2.AutoSize = True
        Me.Lbl2.Location = New System.Drawing.Point(21, 178)
        Me.Lbl2.Name = "Lbl2"
        Me.Lbl2.Size = New System.Drawing.Size(13, 13)
        Me.Lbl2.TabIndex = 49
        Me.Lbl2.Text = "2"
        '
        'Lbl3
        '
        Me.Lbl3.AutoSize = True
        Me.Lbl3.Location = New System.Drawing.Point(21, 204)
        Me.Lbl3.Name = "Lbl3"
        Me.Lbl3.Size = New System.Drawing.Size(13, 13)
        Me.Lbl3.TabIndex = 50
        Me.Lbl3.Text = "3"
        '
        'Lbl4
        '
        Me.Lbl4.AutoSize = True
        Me.Lbl4.Location = New System.Drawing.Point(21, 230)
        Me.Lbl4.Name = "Lbl4"
        Me.Lbl4.Size = New System.Drawing.Size(13, 13)
        Me.Lbl4.TabIndex = 51
        Me.Lbl4.Text = "4"
        '
        'Lbl5
        '
        Me.Lbl5.AutoSize = True
        Me.Lbl5.Location = New System.Drawing.Point(21, 342)
        Me.Lbl5.Name = "Lbl5"
        Me.Lbl5.Size = New System.Drawing.Size(13, 13)
        Me.Lbl5.TabIndex = 52
        Me.Lbl5.Text = "5"
        Me.Lbl5.Visible = False
        '
        'Lbl6
        '
        Me.Lbl6.AutoSize = True
        Me.Lbl6.Location = New System.Drawing.Point(21, 368)
        Me.Lbl6.Name = "Lbl6"
        Me.Lbl6.Size = New System.Drawing.Size(13, 13)
        Me.Lbl6.TabIndex = 53
        Me.Lbl6.Text = "6"
        Me.Lbl6.Visible = False
        '
        'Lbl7
        '
        Me.Lbl7.AutoSize = True
        Me.Lbl7.Location = New System.Drawing.Point(21, 394)
        Me.Lbl7.Name = "Lbl7"
        Me.Lbl7.Size = New System.Drawing.Size(13, 13)
        Me.Lbl7.TabIndex = 54
        Me.Lbl7.Text = "7"
        Me.Lbl7.Visible = False
        '
        'Lbl8
        '
        Me.Lbl8.AutoSize = True
        Me.Lbl8.Location = New System.Drawing.Point(21, 420)
        Me.Lbl8.Name = "Lbl8"
        Me.Lbl8.Size = New System.Drawing.Size(13, 13)
        Me.Lbl8.TabIndex = 55
        Me.Lbl8.Text = "8"
        Me.Lbl8.Visible = False
        '
        'LblArtNr
        '
        Me.LblArtNr.AutoSize = True
        Me.LblArtNr.Location = New System.Drawing.Point(37, 125)
        Me.LblArtNr.Name = "LblArtNr"
        Me.LblArtNr.Size = New System.Drawing.Size(73, 13)
        Me.LblArtNr.TabIndex = 56
        Me.LblArtNr.Text = "Artikelnummer"
        '
        'LblMenge
        '
        Me.LblMenge.AutoSize = True
        Me.LblMenge.Location = New System.Drawing.Point(223, 126)
        Me.LblMenge.Name = "LblMenge"
        Me.LblMenge.Size = New System.Drawing.Size(40, 13)
        Me.LblMenge.TabIndex = 57
        Me.LblMenge.Text = "Menge"
        '
        'LblPreis
        '
        Me.LblPreis.AutoSize = True
        Me.LblPreis.Location = New System.Drawing.Point(409, 126)
        Me.LblPreis.Name = "LblPreis"
        Me.LblPreis.Size = New System.Drawing.Size(30, 13)
        Me.LblPreis.TabIndex = 58
        Me.LblPreis.Text = "Preis"
        '
        'LblHinweis
        '
        Me.LblHinweis.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.LblHinweis.Location = New System.Drawing.Point(12, 44)
        Me.LblHinweis.Name = "LblHinweis"
        Me.LblHinweis.Size = New System.Drawing.Size(643, 34)
        Me.LblHinweis.TabIndex = 60
        Me.LblHinweis.Text = resources.GetString("LblHinweis.Text")
        '
        'LblVorschau
        '
        Me.LblVorschau.BackColor = System.Drawing.Color.Lime
        Me.LblVorschau.Location = New System.Drawing.Point(82, 81)
        Me.LblVorschau.Name = "LblVorschau"
        Me.LblVorschau.Size = New System.Drawing.Size(324, 24)
        Me.LblVorschau.TabIndex = 61
        Me.LblVorschau.Text = "Vorschau"
        '
        'txtSonderArtNr8
        '
        Me.txtSonderArtNr8.Location = New System.Drawing.Point(40, 417)
        Me.txtSonderArtNr8.Name = "txtSonderArtNr8"
        Me.txtSonderArtNr8.Size = New System.Drawing.Size(180, 20)
        Me.txtSonderArtNr8.TabIndex = 22
        Me.txtSonderArtNr8.Visible = False
        '
        'txtSonderArtNr7
        '
        Me.txtSonderArtNr7.Location = New System.Drawing.Point(40, 391)
        Me.txtSonderArtNr7.Name = "txtSonderArtNr7"
        Me.txtSonderArtNr7.Size = New System.Drawing.Size(180, 20)
        Me.txtSonderArtNr7.TabIndex = 19
        Me.txtSonderArtNr7.Visible = False
        '
        'txtSonderArtNr6
        '
        Me.txtSonderArtNr6.Location = New System.Drawing.Point(40, 365)
        Me.txtSonderArtNr6.Name = "txtSonderArtNr6"
        Me.txtSonderArtNr6.Size = New System.Drawing.Size(180, 20)
        Me.txtSonderArtNr6.TabIndex = 16
        Me.txtSonderArtNr6.Visible = False
        '
        'txtSonderArtNr5
        '
        Me.txtSonderArtNr5.Location = New System.Drawing.Point(40, 339)
        Me.txtSonderArtNr5.Name = "txtSonderArtNr5"
        Me.txtSonderArtNr5.Size = New System.Drawing.Size(180, 20)
        Me.txtSonderArtNr5.TabIndex = 13
        Me.txtSonderArtNr5.Visible = False
        '
        'txtSonderArtNr4
        '
        Me.txtSonderArtNr4.Location = New System.Drawing.Point(40, 227)
        Me.txtSonderArtNr4.Name = "txtSonderArtNr4"
        Me.txtSonderArtNr4.Size = New System.Drawing.Size(180, 20)
        Me.txtSonderArtNr4.TabIndex = 10
        '
        'txtSonderArtNr3
        '
        Me.txtSonderArtNr3.Location = New System.Drawing.Point(40, 201)
        Me.txtSonderArtNr3.Name = "txtSonderArtNr3"
        Me.txtSonderArtNr3.Size = New System.Drawing.Size(180, 20)
        Me.txtSonderArtNr3.TabIndex = 7
        '
        'txtSonderArtNr2
        '
        Me.txtSonderArtNr2.Location = New System.Drawing.Point(40, 175)
        Me.txtSonderArtNr2.Name = "txtSonderArtNr2"
        Me.txtSonderArtNr2.Size = New System.Drawing.Size(180, 20)
        Me.txtSonderArtNr2.TabIndex = 4
        '
        'txtSonderArtNr1
        '
        Me.txtSonderArtNr1.Location = New System.Drawing.Point(40, 149)
        Me.txtSonderArtNr1.Name = "txtSonderArtNr1"
        Me.txtSonderArtNr1.Size = New System.Drawing.Size(180, 20)
        Me.txtSonderArtNr1.TabIndex = 1
        '
        'txtSonderArtMenge8
        '
        Me.txtSonderArtMenge8.Location = New System.Drawing.Point(226, 417)
        Me.txtSonderArtMenge8.Name = "txtSonderArtMenge8"
        Me.txtSonderArtMenge8.Size = New System.Drawing.Size(180, 20)
        Me.txtSonderArtMenge8.TabIndex = 23
        Me.txtSonderArtMenge8.Visible = False
        '
        'txtSonderArtMenge7
        '
        Me.txtSonderArtMenge7.Location = New System.Drawing.Point(226, 391)
        Me.txtSonderArtMenge7.Name = "txtSonderArtMenge7"
        Me.txtSonderArtMenge7.Size = New System.Drawing.Size(180, 20)
        Me.txtSonderArtMenge7.TabIndex = 20
        Me.txtSonderArtMenge7.Visible = False
        '
        'txtSonderArtMenge6
        '
        Me.txtSonderArtMenge6.Location = New System.Drawing.Point(226, 365)
        Me.txtSonderArtMenge6.Name = "txtSonderArtMenge6"
        Me.txtSonderArtMenge6.Size = New System.Drawing.Size(180, 20)
        Me.txtSonderArtMenge6.TabIndex = 17
        Me.txtSonderArtMenge6.Visible = False
        '
        'txtSonderArtMenge5
        '
        Me.txtSonderArtMenge5.Location = New System.Drawing.Point(226, 339)
        Me.txtSonderArtMenge5.Name = "txtSonderArtMenge5"
        Me.txtSonderArtMenge5.Size = New System.Drawing.Size(180, 20)
        Me.txtSonderArtMenge5.TabIndex = 14
        Me.txtSonderArtMenge5.Visible = False
        '
        'txtSonderArtMenge4
        '
        Me.txtSonderArtMenge4.Location = New System.Drawing.Point(226, 227)
        Me.txtSonderArtMenge4.Name = "txtSonderArtMenge4"
        Me.txtSonderArtMenge4.Size = New System.Drawing.Size(180, 20)
        Me.txtSonderArtMenge4.TabIndex = 11
        '
        'txtSonderArtMenge3
        '
        Me.txtSonderArtMenge3.Location = New System.Drawing.Point(226, 201)
        Me.txtSonderArtMenge3.Name = "txtSonderArtMenge3"
        Me.txtSonderArtMenge3.Size = New System.Drawing.Size(180, 20)
        Me.txtSonderArtMenge3.TabIndex = 8
        '
        'txtSonderArtMenge2
        '
        Me.txtSonderArtMenge2.Location = New System.Drawing.Point(226, 175)
        Me.txtSonderArtMenge2.Name = "txtSonderArtMenge2"
        Me.txtSonderArtMenge2.Size = New System.Drawing.Size(180, 20)
        Me.txtSonderArtMenge2.TabIndex = 5
        '
        'txtSonderArtMenge1
        '
        Me.txtSonderArtMenge1.Location = New System.Drawing.Point(226, 149)
        Me.txtSonderArtMenge1.Name = "txtSonderArtMenge1"
        Me.txtSonderArtMenge1.Size = New System.Drawing.Size(180, 20)
        Me.txtSonderArtMenge1.TabIndex = 2
        '
        'txtSonderArtPreis8
        '
        Me.txtSonderArtPreis8.Location = New System.Drawing.Point(412, 417)
        Me.txtSonderArtPreis8.Name = "txtSonderArtPreis8"
        Me.txtSonderArtPreis8.Size = New System.Drawing.Size(180, 20)
        Me.txtSonderArtPreis8.TabIndex = 24
        Me.txtSonderArtPreis8.Visible = False
        '
        'txtSonderArtPreis7
        '
        Me.txtSonderArtPreis7.Location = New System.Drawing.Point(412, 391)
        Me.txtSonderArtPreis7.Name = "txtSonderArtPreis7"
        Me.txtSonderArtPreis7.Size = New System.Drawing.Size(180, 20)
        Me.txtSonderArtPreis7.TabIndex = 21
        Me.txtSonderArtPreis7.Visible = False
        '
        'txtSonderArtPreis6
        '
        Me.txtSonderArtPreis6.Location = New System.Drawing.Point(412, 365)
        Me.txtSonderArtPreis6.Name = "txtSonderArtPreis6"
        Me.txtSonderArtPreis6.Size = New System.Drawing.Size(180, 20)
        Me.txtSonderArtPreis6.TabIndex = 18
        Me.txtSonderArtPreis6.Visible = False
        '
        'txtSonderArtPreis5
        '
        Me.txtSonderArtPreis5.Location = New System.Drawing.Point(412, 339)
        Me.txtSonderArtPreis5.Name = "txtSonderArtPreis5"
        Me.txtSonderArtPreis5.Size = New System.Drawing.Size(180, 20)
        Me.txtSonderArtPreis5.TabIndex = 15
        Me.txtSonderArtPreis5.Visible = False
        '
        'txtSonderArtPreis4
        '
        Me.txtSonderArtPreis4.Location = New System.Drawing.Point(412, 227)
        Me.txtSonderArtPreis4.Name = "txtSonderArtPreis4"
        Me.txtSonderArtPreis4.Size = New System.Drawing.Size(180, 20)
        Me.txtSonderArtPreis4.TabIndex = 12
        '
        'txtSonderArtPreis3
        '
        Me.txtSonderArtPreis3.Location = New System.Drawing.Point(412, 201)
        Me.txtSonderArtPreis3.Name = "txtSonderArtPreis3"
        Me.txtSonderArtPreis3.Size = New System.Drawing.Size(180, 20)
        Me.txtSonderArtPreis3.TabIndex = 9
        '
        'txtSonderArtPreis2
        '
        Me.txtSonderArtPreis2.Location = New System.Drawing.Point(412, 175)
        Me.txtSonderArtPreis2.Name = "txtSonderArtPreis2"
        Me.txtSonderArtPreis2.Size = New System.Drawing.Size(180, 20)
        Me.txtSonderArtPreis2.TabIndex = 6
        '
        'txtSonderArtPreis1
        '
        Me.txtSonderArtPreis1.Location = New System.Drawing.Point(412, 149)
        Me.txtSonderArtPreis1.Name = "txtSonderArtPreis1"
        Me.txtSonderArtPreis1.Size = New System.Drawing.Size(180, 20)
        Me.txtSonderArtPreis1.TabIndex = 3
        '
        'LblVorgabe
        '
        Me.LblVorgabe.BackColor = System.Drawing.Color.SkyBlue
        Me.LblVorgabe.Location = New System.Drawing.Point(37, 250)
        Me.LblVorgabe.Name = "LblVorgabe"
        Me.LblVorgabe.Size = New System.Drawing.Size(555, 71)
        Me.LblVorgabe.TabIndex = 96
        Me.LblVorgabe.Text = "Vorgabe:"
        '
        'cmdLL_FX
        '
        Me.cmdLL_FX.Image = My.Resources.Resources.FunctionHS
        Me.cmdLL_FX.Location = New System.Drawing.Point(12, 81)
        Me.cmdLL_FX.Name = "cmdLL_FX"
        Me.cmdLL_FX.Size = New System.Drawing.Size(64, 24)
        Me.cmdLL_FX.TabIndex = 0
        Me.cmdLL_FX.UseVisualStyleBackColor = True
        '
        'FrmEinstSyncVorgangSonderArtNr
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.LightSteelBlue
        Me.ClientSize = New System.Drawing.Size(858, 467)
        Me.Controls.Add(Me.LblVorgabe)
        Me.Controls.Add(Me.txtSonderArtPreis8)
        Me.Controls.Add(Me.txtSonderArtPreis7)
        Me.Controls.Add(Me.txtSonderArtPreis6)
        Me.Controls.Add(Me.txtSonderArtPreis5)
        Me.Controls.Add(Me.txtSonderArtPreis4)
        Me.Controls.Add(Me.txtSonderArtPreis3)
        Me.Controls.Add(Me.txtSonderArtPreis2)
        Me.Controls.Add(Me.txtSonderArtPreis1)
        Me.Controls.Add(Me.txtSonderArtMenge8)
        Me.Controls.Add(Me.txtSonderArtMenge7)
        Me.Controls.Add(Me.txtSonderArtMenge6)
        Me.Controls.Add(Me.txtSonderArtMenge5)
        Me.Controls.Add(Me.txtSonderArtMenge4)
        Me.Controls.Add(Me.txtSonderArtMenge3)
        Me.Controls.Add(Me.txtSonderArtMenge2)
        Me.Controls.Add(Me.txtSonderArtMenge1)
        Me.Controls.Add(Me.txtSonderArtNr8)
        Me.Controls.Add(Me.txtSonderArtNr7)
        Me.Controls.Add(Me.txtSonderArtNr6)
        Me.Controls.Add(Me.txtSonderArtNr5)
        Me.Controls.Add(Me.txtSonderArtNr4)
        Me.Controls.Add(Me.txtSonderArtNr3)
        Me.Controls.Add(Me.txtSonderArtNr2)
        Me.Controls.Add(Me.txtSonderArtNr1)
        Me.Controls.Add(Me.cmdLL_FX)
        Me.Controls.Add(Me.LblVorschau)
        Me.Controls.Add(Me.LblHinweis)
        Me.Controls.Add(Me.LblPreis)
        Me.Controls.Add(Me.LblMenge)
        Me.Controls.Add(Me.LblArtNr)
        Me.Controls.Add(Me.Lbl8)
        Me.Controls.Add(Me.Lbl7)
        Me.Controls.Add(Me.Lbl6)
        Me.Controls.Add(Me.Lbl5)
        Me.Controls.Add(Me.Lbl4)
        Me.Controls.Add(Me.Lbl3)
        Me.Controls.Add(Me.Lbl2)
        Me.Controls.Add(Me.Lbl1)
        Me.Controls.Add(Me.PanelOben)
        Me.Name = "FrmEinstSyncVorgangSonderArtNr"
        Me.Text = "frmEinstSyncVorgangSondernummern"
        Me.PanelOben.ResumeLayout(False)
        Me.PanelOben.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents PanelOben As Panel
    Friend WithEvents lblHeadline As Label
    Friend WithEvents Timer_VorschauDemoNr As Timer
    Friend WithEvents lblBPVorschauDemoOrderNr As Label
    Friend WithEvents Lbl1 As Label
    Friend WithEvents Lbl2 As Label
    Friend WithEvents Lbl3 As Label
    Friend WithEvents Lbl4 As Label
    Friend WithEvents Lbl5 As Label
    Friend WithEvents Lbl6 As Label
    Friend WithEvents Lbl7 As Label
    Friend WithEvents Lbl8 As Label
    Friend WithEvents LblArtNr As Label
    Friend WithEvents LblMenge As Label
    Friend WithEvents LblPreis As Label
    Friend WithEvents LblHinweis As Label
    Friend WithEvents LblVorschau As Label
    Friend WithEvents cmdLL_FX As Button
    Friend WithEvents txtSonderArtNr8 As TextBox
    Friend WithEvents txtSonderArtNr7 As TextBox
    Friend WithEvents txtSonderArtNr6 As TextBox
    Friend WithEvents txtSonderArtNr5 As TextBox
    Friend WithEvents txtSonderArtNr4 As TextBox
    Friend WithEvents txtSonderArtNr3 As TextBox
    Friend WithEvents txtSonderArtNr2 As TextBox
    Friend WithEvents txtSonderArtNr1 As TextBox
    Friend WithEvents txtSonderArtMenge8 As TextBox
    Friend WithEvents txtSonderArtMenge7 As TextBox
    Friend WithEvents txtSonderArtMenge6 As TextBox
    Friend WithEvents txtSonderArtMenge5 As TextBox
    Friend WithEvents txtSonderArtMenge4 As TextBox
    Friend WithEvents txtSonderArtMenge3 As TextBox
    Friend WithEvents txtSonderArtMenge2 As TextBox
    Friend WithEvents txtSonderArtMenge1 As TextBox
    Friend WithEvents txtSonderArtPreis8 As TextBox
    Friend WithEvents txtSonderArtPreis7 As TextBox
    Friend WithEvents txtSonderArtPreis6 As TextBox
    Friend WithEvents txtSonderArtPreis5 As TextBox
    Friend WithEvents txtSonderArtPreis4 As TextBox
    Friend WithEvents txtSonderArtPreis3 As TextBox
    Friend WithEvents txtSonderArtPreis2 As TextBox
    Friend WithEvents txtSonderArtPreis1 As TextBox
    Friend WithEvents LblVorgabe As Label
    Friend WithEvents CmdSearchID As Button
    Friend WithEvents ComboVorschauDemoNr As ComboBox
End Class
