<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmEinstAllgBPFelder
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
    'Das Bearbeiten ist mit dem Windows Form-Designer möglich. Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.PanelOben = New System.Windows.Forms.Panel()
        Me.LblHeadline = New System.Windows.Forms.Label()
        Me.LblBPArtikel_Webshopkennzeichenfeld = New System.Windows.Forms.Label()
        Me.ComboBPArtikel_Webshopkennzeichenfeld = New System.Windows.Forms.ComboBox()
        Me.LblBPArtikel_WebshopkennzeichenIndexfeld = New System.Windows.Forms.Label()
        Me.ComboBPArtikel_WebshopkennzeichenIndexfeld = New System.Windows.Forms.ComboBox()
        Me.LblSWArtURL_in_BPArtikel = New System.Windows.Forms.Label()
        Me.ComboSWArtURL_in_BPArtikel = New System.Windows.Forms.ComboBox()
        Me.LblBPAnspSelFeld_RE = New System.Windows.Forms.Label()
        Me.ComboBPAnspSelFeld_RE = New System.Windows.Forms.ComboBox()
        Me.LblBPAnspSelFeld_LI = New System.Windows.Forms.Label()
        Me.ComboBPAnspSelFeld_LI = New System.Windows.Forms.ComboBox()
        Me.LblBPVPOSelFeld_WSHOPID = New System.Windows.Forms.Label()
        Me.ComboBPVPOSelFeld_WSHOPID = New System.Windows.Forms.ComboBox()
        Me.PanelOben.SuspendLayout()
        Me.SuspendLayout()
        '
        'PanelOben
        '
        Me.PanelOben.BackColor = System.Drawing.Color.SteelBlue
        Me.PanelOben.Controls.Add(Me.LblHeadline)
        Me.PanelOben.Dock = System.Windows.Forms.DockStyle.Top
        Me.PanelOben.Location = New System.Drawing.Point(0, 0)
        Me.PanelOben.Name = "PanelOben"
        Me.PanelOben.Size = New System.Drawing.Size(800, 41)
        Me.PanelOben.TabIndex = 0
        '
        'LblHeadline
        '
        Me.LblHeadline.AutoSize = True
        Me.LblHeadline.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LblHeadline.ForeColor = System.Drawing.Color.White
        Me.LblHeadline.Location = New System.Drawing.Point(12, 9)
        Me.LblHeadline.Name = "LblHeadline"
        Me.LblHeadline.Size = New System.Drawing.Size(320, 24)
        Me.LblHeadline.TabIndex = 1
        Me.LblHeadline.Text = "Felder in büro+, die ShopConnect liest"
        '
        'LblBPArtikel_Webshopkennzeichenfeld
        '
        Me.LblBPArtikel_Webshopkennzeichenfeld.AutoSize = True
        Me.LblBPArtikel_Webshopkennzeichenfeld.Location = New System.Drawing.Point(25, 64)
        Me.LblBPArtikel_Webshopkennzeichenfeld.Name = "LblBPArtikel_Webshopkennzeichenfeld"
        Me.LblBPArtikel_Webshopkennzeichenfeld.Size = New System.Drawing.Size(380, 13)
        Me.LblBPArtikel_Webshopkennzeichenfeld.TabIndex = 2
        Me.LblBPArtikel_Webshopkennzeichenfeld.Text = "Artikel: Feld des Webshopkennzeichens (Ja/Nein)"
        '
        'ComboBPArtikel_Webshopkennzeichenfeld
        '
        Me.ComboBPArtikel_Webshopkennzeichenfeld.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBPArtikel_Webshopkennzeichenfeld.FormattingEnabled = True
        Me.ComboBPArtikel_Webshopkennzeichenfeld.Location = New System.Drawing.Point(420, 60)
        Me.ComboBPArtikel_Webshopkennzeichenfeld.Name = "ComboBPArtikel_Webshopkennzeichenfeld"
        Me.ComboBPArtikel_Webshopkennzeichenfeld.Size = New System.Drawing.Size(250, 21)
        Me.ComboBPArtikel_Webshopkennzeichenfeld.TabIndex = 3
        '
        'LblBPArtikel_WebshopkennzeichenIndexfeld
        '
        Me.LblBPArtikel_WebshopkennzeichenIndexfeld.AutoSize = True
        Me.LblBPArtikel_WebshopkennzeichenIndexfeld.Location = New System.Drawing.Point(25, 98)
        Me.LblBPArtikel_WebshopkennzeichenIndexfeld.Name = "LblBPArtikel_WebshopkennzeichenIndexfeld"
        Me.LblBPArtikel_WebshopkennzeichenIndexfeld.Size = New System.Drawing.Size(380, 13)
        Me.LblBPArtikel_WebshopkennzeichenIndexfeld.TabIndex = 4
        Me.LblBPArtikel_WebshopkennzeichenIndexfeld.Text = "Artikel: Index auf dem Webshopkennzeichen"
        '
        'ComboBPArtikel_WebshopkennzeichenIndexfeld
        '
        Me.ComboBPArtikel_WebshopkennzeichenIndexfeld.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBPArtikel_WebshopkennzeichenIndexfeld.FormattingEnabled = True
        Me.ComboBPArtikel_WebshopkennzeichenIndexfeld.Location = New System.Drawing.Point(420, 94)
        Me.ComboBPArtikel_WebshopkennzeichenIndexfeld.Name = "ComboBPArtikel_WebshopkennzeichenIndexfeld"
        Me.ComboBPArtikel_WebshopkennzeichenIndexfeld.Size = New System.Drawing.Size(250, 21)
        Me.ComboBPArtikel_WebshopkennzeichenIndexfeld.TabIndex = 5
        '
        'LblSWArtURL_in_BPArtikel
        '
        Me.LblSWArtURL_in_BPArtikel.AutoSize = True
        Me.LblSWArtURL_in_BPArtikel.Location = New System.Drawing.Point(25, 132)
        Me.LblSWArtURL_in_BPArtikel.Name = "LblSWArtURL_in_BPArtikel"
        Me.LblSWArtURL_in_BPArtikel.Size = New System.Drawing.Size(380, 13)
        Me.LblSWArtURL_in_BPArtikel.TabIndex = 6
        Me.LblSWArtURL_in_BPArtikel.Text = "Artikel: Feld für die URL des Produkts im Shop (NIE = keins)"
        '
        'ComboSWArtURL_in_BPArtikel
        '
        Me.ComboSWArtURL_in_BPArtikel.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboSWArtURL_in_BPArtikel.FormattingEnabled = True
        Me.ComboSWArtURL_in_BPArtikel.Location = New System.Drawing.Point(420, 128)
        Me.ComboSWArtURL_in_BPArtikel.Name = "ComboSWArtURL_in_BPArtikel"
        Me.ComboSWArtURL_in_BPArtikel.Size = New System.Drawing.Size(250, 21)
        Me.ComboSWArtURL_in_BPArtikel.TabIndex = 7
        '
        'LblBPAnspSelFeld_RE
        '
        Me.LblBPAnspSelFeld_RE.AutoSize = True
        Me.LblBPAnspSelFeld_RE.Location = New System.Drawing.Point(25, 166)
        Me.LblBPAnspSelFeld_RE.Name = "LblBPAnspSelFeld_RE"
        Me.LblBPAnspSelFeld_RE.Size = New System.Drawing.Size(380, 13)
        Me.LblBPAnspSelFeld_RE.TabIndex = 8
        Me.LblBPAnspSelFeld_RE.Text = "Ansprechpartner: Selektionsfeld für den Rechnungskontakt"
        '
        'ComboBPAnspSelFeld_RE
        '
        Me.ComboBPAnspSelFeld_RE.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBPAnspSelFeld_RE.FormattingEnabled = True
        Me.ComboBPAnspSelFeld_RE.Location = New System.Drawing.Point(420, 162)
        Me.ComboBPAnspSelFeld_RE.Name = "ComboBPAnspSelFeld_RE"
        Me.ComboBPAnspSelFeld_RE.Size = New System.Drawing.Size(250, 21)
        Me.ComboBPAnspSelFeld_RE.TabIndex = 9
        '
        'LblBPAnspSelFeld_LI
        '
        Me.LblBPAnspSelFeld_LI.AutoSize = True
        Me.LblBPAnspSelFeld_LI.Location = New System.Drawing.Point(25, 200)
        Me.LblBPAnspSelFeld_LI.Name = "LblBPAnspSelFeld_LI"
        Me.LblBPAnspSelFeld_LI.Size = New System.Drawing.Size(380, 13)
        Me.LblBPAnspSelFeld_LI.TabIndex = 10
        Me.LblBPAnspSelFeld_LI.Text = "Ansprechpartner: Selektionsfeld für den Lieferkontakt"
        '
        'ComboBPAnspSelFeld_LI
        '
        Me.ComboBPAnspSelFeld_LI.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBPAnspSelFeld_LI.FormattingEnabled = True
        Me.ComboBPAnspSelFeld_LI.Location = New System.Drawing.Point(420, 196)
        Me.ComboBPAnspSelFeld_LI.Name = "ComboBPAnspSelFeld_LI"
        Me.ComboBPAnspSelFeld_LI.Size = New System.Drawing.Size(250, 21)
        Me.ComboBPAnspSelFeld_LI.TabIndex = 11
        '
        'LblBPVPOSelFeld_WSHOPID
        '
        Me.LblBPVPOSelFeld_WSHOPID.AutoSize = True
        Me.LblBPVPOSelFeld_WSHOPID.Location = New System.Drawing.Point(25, 234)
        Me.LblBPVPOSelFeld_WSHOPID.Name = "LblBPVPOSelFeld_WSHOPID"
        Me.LblBPVPOSelFeld_WSHOPID.Size = New System.Drawing.Size(380, 13)
        Me.LblBPVPOSelFeld_WSHOPID.TabIndex = 12
        Me.LblBPVPOSelFeld_WSHOPID.Text = "Vorgangsposition: Selektionsfeld für die Shop-ID"
        '
        'ComboBPVPOSelFeld_WSHOPID
        '
        Me.ComboBPVPOSelFeld_WSHOPID.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBPVPOSelFeld_WSHOPID.FormattingEnabled = True
        Me.ComboBPVPOSelFeld_WSHOPID.Location = New System.Drawing.Point(420, 230)
        Me.ComboBPVPOSelFeld_WSHOPID.Name = "ComboBPVPOSelFeld_WSHOPID"
        Me.ComboBPVPOSelFeld_WSHOPID.Size = New System.Drawing.Size(250, 21)
        Me.ComboBPVPOSelFeld_WSHOPID.TabIndex = 13
        '
        'FrmEinstAllgBPFelder
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(800, 450)
        Me.Controls.Add(Me.ComboBPVPOSelFeld_WSHOPID)
        Me.Controls.Add(Me.LblBPVPOSelFeld_WSHOPID)
        Me.Controls.Add(Me.ComboBPAnspSelFeld_LI)
        Me.Controls.Add(Me.LblBPAnspSelFeld_LI)
        Me.Controls.Add(Me.ComboBPAnspSelFeld_RE)
        Me.Controls.Add(Me.LblBPAnspSelFeld_RE)
        Me.Controls.Add(Me.ComboSWArtURL_in_BPArtikel)
        Me.Controls.Add(Me.LblSWArtURL_in_BPArtikel)
        Me.Controls.Add(Me.ComboBPArtikel_WebshopkennzeichenIndexfeld)
        Me.Controls.Add(Me.LblBPArtikel_WebshopkennzeichenIndexfeld)
        Me.Controls.Add(Me.ComboBPArtikel_Webshopkennzeichenfeld)
        Me.Controls.Add(Me.LblBPArtikel_Webshopkennzeichenfeld)
        Me.Controls.Add(Me.PanelOben)
        Me.Name = "FrmEinstAllgBPFelder"
        Me.Text = "FrmEinstAllgBPFelder"
        Me.PanelOben.ResumeLayout(False)
        Me.PanelOben.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents PanelOben As Panel
    Friend WithEvents LblHeadline As Label
    Friend WithEvents LblBPArtikel_Webshopkennzeichenfeld As Label
    Friend WithEvents ComboBPArtikel_Webshopkennzeichenfeld As ComboBox
    Friend WithEvents LblBPArtikel_WebshopkennzeichenIndexfeld As Label
    Friend WithEvents ComboBPArtikel_WebshopkennzeichenIndexfeld As ComboBox
    Friend WithEvents LblSWArtURL_in_BPArtikel As Label
    Friend WithEvents ComboSWArtURL_in_BPArtikel As ComboBox
    Friend WithEvents LblBPAnspSelFeld_RE As Label
    Friend WithEvents ComboBPAnspSelFeld_RE As ComboBox
    Friend WithEvents LblBPAnspSelFeld_LI As Label
    Friend WithEvents ComboBPAnspSelFeld_LI As ComboBox
    Friend WithEvents LblBPVPOSelFeld_WSHOPID As Label
    Friend WithEvents ComboBPVPOSelFeld_WSHOPID As ComboBox
End Class
