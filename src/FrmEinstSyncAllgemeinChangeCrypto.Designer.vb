<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class FrmEinstSyncAllgemeinChangeCrypto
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FrmEinstSyncAllgemeinChangeCrypto))
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.CmdExit = New System.Windows.Forms.Button()
        Me.CmdZielordnerOeffnen = New System.Windows.Forms.Button()
        Me.CmdZielordner = New System.Windows.Forms.Button()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.PBarFortschritt = New System.Windows.Forms.ProgressBar()
        Me.CmdSchritt4 = New System.Windows.Forms.Button()
        Me.CmdSchritt2 = New System.Windows.Forms.Button()
        Me.CmdSchritt1 = New System.Windows.Forms.Button()
        Me.TxtZielordner = New System.Windows.Forms.TextBox()
        Me.LblSchritt4 = New System.Windows.Forms.Label()
        Me.LblSchritt2 = New System.Windows.Forms.Label()
        Me.LblSchritt1 = New System.Windows.Forms.Label()
        Me.TxtAblauf = New System.Windows.Forms.TextBox()
        Me.CmdProtokollordner_Oeffnen = New System.Windows.Forms.Button()
        Me.CmdSchritt5 = New System.Windows.Forms.Button()
        Me.LblSchritt5 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.CmdGesamtanzahlTabellen = New System.Windows.Forms.Button()
        Me.LblAblaufhinweis = New System.Windows.Forms.Label()
        Me.CmdClear = New System.Windows.Forms.Button()
        Me.LblSchritt3 = New System.Windows.Forms.Label()
        Me.CmdSchritt3 = New System.Windows.Forms.Button()
        Me.CmdHinweise = New System.Windows.Forms.Button()
        Me.TxtHinweise = New System.Windows.Forms.TextBox()
        Me.cmdProductStoredProcedure = New System.Windows.Forms.Button()
        Me.CmdCategoryStoredProcedure = New System.Windows.Forms.Button()
        Me.Txt_MysqlProzedur = New System.Windows.Forms.TextBox()
        Me.Panel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'Panel1
        '
        Me.Panel1.BackColor = System.Drawing.Color.SteelBlue
        Me.Panel1.Controls.Add(Me.Label1)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel1.Location = New System.Drawing.Point(0, 0)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(890, 43)
        Me.Panel1.TabIndex = 0
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.ForeColor = System.Drawing.Color.White
        Me.Label1.Location = New System.Drawing.Point(12, 9)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(855, 20)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Hiermit können SQL Statements generiert werden, die vorhandene ID's im Shop gegen " &
    "neue ID's tauscht."
        '
        'CmdExit
        '
        Me.CmdExit.Image = My.Resources.Resources.Door
        Me.CmdExit.Location = New System.Drawing.Point(0, 49)
        Me.CmdExit.Name = "CmdExit"
        Me.CmdExit.Size = New System.Drawing.Size(40, 40)
        Me.CmdExit.TabIndex = 0
        Me.CmdExit.UseVisualStyleBackColor = True
        '
        'CmdZielordnerOeffnen
        '
        Me.CmdZielordnerOeffnen.Image = My.Resources.Resources.folder_star
        Me.CmdZielordnerOeffnen.Location = New System.Drawing.Point(467, 120)
        Me.CmdZielordnerOeffnen.Name = "CmdZielordnerOeffnen"
        Me.CmdZielordnerOeffnen.Size = New System.Drawing.Size(30, 20)
        Me.CmdZielordnerOeffnen.TabIndex = 3
        Me.CmdZielordnerOeffnen.UseVisualStyleBackColor = True
        '
        'CmdZielordner
        '
        Me.CmdZielordner.Location = New System.Drawing.Point(431, 120)
        Me.CmdZielordner.Name = "CmdZielordner"
        Me.CmdZielordner.Size = New System.Drawing.Size(30, 20)
        Me.CmdZielordner.TabIndex = 2
        Me.CmdZielordner.Text = "..."
        Me.CmdZielordner.UseVisualStyleBackColor = True
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(8, 102)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(208, 13)
        Me.Label3.TabIndex = 19
        Me.Label3.Text = "Zielordner für generierte SQL Scriptdateien"
        '
        'PBarFortschritt
        '
        Me.PBarFortschritt.Location = New System.Drawing.Point(550, 118)
        Me.PBarFortschritt.Name = "PBarFortschritt"
        Me.PBarFortschritt.Size = New System.Drawing.Size(325, 22)
        Me.PBarFortschritt.TabIndex = 4
        '
        'CmdSchritt4
        '
        Me.CmdSchritt4.Location = New System.Drawing.Point(305, 322)
        Me.CmdSchritt4.Name = "CmdSchritt4"
        Me.CmdSchritt4.Size = New System.Drawing.Size(77, 20)
        Me.CmdSchritt4.TabIndex = 8
        Me.CmdSchritt4.Text = "4. Schritt"
        Me.CmdSchritt4.UseVisualStyleBackColor = True
        '
        'CmdSchritt2
        '
        Me.CmdSchritt2.Location = New System.Drawing.Point(305, 269)
        Me.CmdSchritt2.Name = "CmdSchritt2"
        Me.CmdSchritt2.Size = New System.Drawing.Size(77, 20)
        Me.CmdSchritt2.TabIndex = 7
        Me.CmdSchritt2.Text = "2. Schritt"
        Me.CmdSchritt2.UseVisualStyleBackColor = True
        '
        'CmdSchritt1
        '
        Me.CmdSchritt1.Location = New System.Drawing.Point(305, 212)
        Me.CmdSchritt1.Name = "CmdSchritt1"
        Me.CmdSchritt1.Size = New System.Drawing.Size(77, 20)
        Me.CmdSchritt1.TabIndex = 6
        Me.CmdSchritt1.Text = "1. Schritt"
        Me.CmdSchritt1.UseVisualStyleBackColor = True
        '
        'TxtZielordner
        '
        Me.TxtZielordner.Location = New System.Drawing.Point(28, 120)
        Me.TxtZielordner.Name = "TxtZielordner"
        Me.TxtZielordner.ReadOnly = True
        Me.TxtZielordner.Size = New System.Drawing.Size(397, 20)
        Me.TxtZielordner.TabIndex = 1
        Me.TxtZielordner.Tag = "indirekt"
        Me.TxtZielordner.Text = "c:\programdata\"
        '
        'LblSchritt4
        '
        Me.LblSchritt4.AutoSize = True
        Me.LblSchritt4.Location = New System.Drawing.Point(121, 326)
        Me.LblSchritt4.Name = "LblSchritt4"
        Me.LblSchritt4.Size = New System.Drawing.Size(178, 13)
        Me.LblSchritt4.TabIndex = 12
        Me.LblSchritt4.Text = "Hersteller, die im büro+ bekannt sind"
        '
        'LblSchritt2
        '
        Me.LblSchritt2.AutoSize = True
        Me.LblSchritt2.Location = New System.Drawing.Point(136, 273)
        Me.LblSchritt2.Name = "LblSchritt2"
        Me.LblSchritt2.Size = New System.Drawing.Size(163, 13)
        Me.LblSchritt2.TabIndex = 13
        Me.LblSchritt2.Text = "Artikel, die im büro+ bekannt sind"
        '
        'LblSchritt1
        '
        Me.LblSchritt1.AutoSize = True
        Me.LblSchritt1.Location = New System.Drawing.Point(114, 216)
        Me.LblSchritt1.Name = "LblSchritt1"
        Me.LblSchritt1.Size = New System.Drawing.Size(185, 13)
        Me.LblSchritt1.TabIndex = 11
        Me.LblSchritt1.Text = "Kategorien, die im büro+ bekannt sind"
        '
        'TxtAblauf
        '
        Me.TxtAblauf.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TxtAblauf.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.TxtAblauf.Location = New System.Drawing.Point(12, 386)
        Me.TxtAblauf.Multiline = True
        Me.TxtAblauf.Name = "TxtAblauf"
        Me.TxtAblauf.ReadOnly = True
        Me.TxtAblauf.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.TxtAblauf.Size = New System.Drawing.Size(864, 155)
        Me.TxtAblauf.TabIndex = 22
        '
        'CmdProtokollordner_Oeffnen
        '
        Me.CmdProtokollordner_Oeffnen.Location = New System.Drawing.Point(634, 185)
        Me.CmdProtokollordner_Oeffnen.Name = "CmdProtokollordner_Oeffnen"
        Me.CmdProtokollordner_Oeffnen.Size = New System.Drawing.Size(138, 27)
        Me.CmdProtokollordner_Oeffnen.TabIndex = 10
        Me.CmdProtokollordner_Oeffnen.Text = "Protokollordner öffnen"
        Me.CmdProtokollordner_Oeffnen.UseVisualStyleBackColor = True
        '
        'CmdSchritt5
        '
        Me.CmdSchritt5.Location = New System.Drawing.Point(478, 355)
        Me.CmdSchritt5.Name = "CmdSchritt5"
        Me.CmdSchritt5.Size = New System.Drawing.Size(77, 20)
        Me.CmdSchritt5.TabIndex = 9
        Me.CmdSchritt5.Text = "5. Schritt"
        Me.CmdSchritt5.UseVisualStyleBackColor = True
        '
        'LblSchritt5
        '
        Me.LblSchritt5.AutoSize = True
        Me.LblSchritt5.Location = New System.Drawing.Point(12, 359)
        Me.LblSchritt5.Name = "LblSchritt5"
        Me.LblSchritt5.Size = New System.Drawing.Size(459, 13)
        Me.LblSchritt5.TabIndex = 12
        Me.LblSchritt5.Text = "Nachdem synchronisiert wurde hat ein Artikel alle Bilder doppelt - das kann hier " &
    "gelöscht werden"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(14, 159)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(285, 13)
        Me.Label2.TabIndex = 11
        Me.Label2.Text = "Gesamtanzahl an Shoptabellen (Im Standard 240 Tabellen)"
        '
        'CmdGesamtanzahlTabellen
        '
        Me.CmdGesamtanzahlTabellen.Location = New System.Drawing.Point(305, 155)
        Me.CmdGesamtanzahlTabellen.Name = "CmdGesamtanzahlTabellen"
        Me.CmdGesamtanzahlTabellen.Size = New System.Drawing.Size(77, 20)
        Me.CmdGesamtanzahlTabellen.TabIndex = 5
        Me.CmdGesamtanzahlTabellen.Text = "prüfen"
        Me.CmdGesamtanzahlTabellen.UseVisualStyleBackColor = True
        '
        'LblAblaufhinweis
        '
        Me.LblAblaufhinweis.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.LblAblaufhinweis.Location = New System.Drawing.Point(86, 49)
        Me.LblAblaufhinweis.Name = "LblAblaufhinweis"
        Me.LblAblaufhinweis.Size = New System.Drawing.Size(789, 40)
        Me.LblAblaufhinweis.TabIndex = 26
        Me.LblAblaufhinweis.Text = "Label4"
        '
        'CmdClear
        '
        Me.CmdClear.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CmdClear.Location = New System.Drawing.Point(806, 359)
        Me.CmdClear.Name = "CmdClear"
        Me.CmdClear.Size = New System.Drawing.Size(69, 22)
        Me.CmdClear.TabIndex = 27
        Me.CmdClear.Text = "clear"
        Me.CmdClear.UseVisualStyleBackColor = True
        '
        'LblSchritt3
        '
        Me.LblSchritt3.AutoSize = True
        Me.LblSchritt3.Location = New System.Drawing.Point(121, 299)
        Me.LblSchritt3.Name = "LblSchritt3"
        Me.LblSchritt3.Size = New System.Drawing.Size(181, 13)
        Me.LblSchritt3.TabIndex = 13
        Me.LblSchritt3.Text = "Hersteller, ohne zugeordnete Artikel?"
        '
        'CmdSchritt3
        '
        Me.CmdSchritt3.Location = New System.Drawing.Point(305, 295)
        Me.CmdSchritt3.Name = "CmdSchritt3"
        Me.CmdSchritt3.Size = New System.Drawing.Size(77, 20)
        Me.CmdSchritt3.TabIndex = 28
        Me.CmdSchritt3.Text = "3. Schritt"
        Me.CmdSchritt3.UseVisualStyleBackColor = True
        '
        'CmdHinweise
        '
        Me.CmdHinweise.Location = New System.Drawing.Point(634, 299)
        Me.CmdHinweise.Name = "CmdHinweise"
        Me.CmdHinweise.Size = New System.Drawing.Size(103, 25)
        Me.CmdHinweise.TabIndex = 29
        Me.CmdHinweise.Text = "Hinweise"
        Me.CmdHinweise.UseVisualStyleBackColor = True
        '
        'TxtHinweise
        '
        Me.TxtHinweise.Location = New System.Drawing.Point(596, 345)
        Me.TxtHinweise.Multiline = True
        Me.TxtHinweise.Name = "TxtHinweise"
        Me.TxtHinweise.Size = New System.Drawing.Size(108, 36)
        Me.TxtHinweise.TabIndex = 30
        Me.TxtHinweise.Visible = False
        '
        'cmdProductStoredProcedure
        '
        Me.cmdProductStoredProcedure.Location = New System.Drawing.Point(28, 243)
        Me.cmdProductStoredProcedure.Name = "cmdProductStoredProcedure"
        Me.cmdProductStoredProcedure.Size = New System.Drawing.Size(353, 20)
        Me.cmdProductStoredProcedure.TabIndex = 31
        Me.cmdProductStoredProcedure.Text = "Product StoredProcedure anlegen"
        Me.cmdProductStoredProcedure.UseVisualStyleBackColor = True
        '
        'CmdCategoryStoredProcedure
        '
        Me.CmdCategoryStoredProcedure.Location = New System.Drawing.Point(29, 186)
        Me.CmdCategoryStoredProcedure.Name = "CmdCategoryStoredProcedure"
        Me.CmdCategoryStoredProcedure.Size = New System.Drawing.Size(353, 20)
        Me.CmdCategoryStoredProcedure.TabIndex = 32
        Me.CmdCategoryStoredProcedure.Text = "Category StoredProcedure anlegen"
        Me.CmdCategoryStoredProcedure.UseVisualStyleBackColor = True
        '
        'Txt_MysqlProzedur
        '
        Me.Txt_MysqlProzedur.Enabled = False
        Me.Txt_MysqlProzedur.Location = New System.Drawing.Point(420, 243)
        Me.Txt_MysqlProzedur.Multiline = True
        Me.Txt_MysqlProzedur.Name = "Txt_MysqlProzedur"
        Me.Txt_MysqlProzedur.Size = New System.Drawing.Size(165, 43)
        Me.Txt_MysqlProzedur.TabIndex = 33
        '
        'FrmEinstSyncAllgemeinChangeCrypto
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.LightSteelBlue
        Me.ClientSize = New System.Drawing.Size(890, 576)
        Me.Controls.Add(Me.Txt_MysqlProzedur)
        Me.Controls.Add(Me.CmdCategoryStoredProcedure)
        Me.Controls.Add(Me.cmdProductStoredProcedure)
        Me.Controls.Add(Me.TxtHinweise)
        Me.Controls.Add(Me.CmdHinweise)
        Me.Controls.Add(Me.CmdSchritt3)
        Me.Controls.Add(Me.CmdClear)
        Me.Controls.Add(Me.LblAblaufhinweis)
        Me.Controls.Add(Me.CmdGesamtanzahlTabellen)
        Me.Controls.Add(Me.CmdSchritt5)
        Me.Controls.Add(Me.CmdProtokollordner_Oeffnen)
        Me.Controls.Add(Me.TxtAblauf)
        Me.Controls.Add(Me.CmdZielordnerOeffnen)
        Me.Controls.Add(Me.CmdZielordner)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.PBarFortschritt)
        Me.Controls.Add(Me.CmdSchritt4)
        Me.Controls.Add(Me.CmdSchritt2)
        Me.Controls.Add(Me.CmdSchritt1)
        Me.Controls.Add(Me.TxtZielordner)
        Me.Controls.Add(Me.LblSchritt5)
        Me.Controls.Add(Me.LblSchritt4)
        Me.Controls.Add(Me.LblSchritt3)
        Me.Controls.Add(Me.LblSchritt2)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.LblSchritt1)
        Me.Controls.Add(Me.CmdExit)
        Me.Controls.Add(Me.Panel1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "FrmEinstSyncAllgemeinChangeCrypto"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Crypto ID's den ID's aus büro+ zuweisen."
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents Panel1 As Panel
    Friend WithEvents Label1 As Label
    Friend WithEvents CmdExit As Button
    Friend WithEvents CmdZielordnerOeffnen As Button
    Friend WithEvents CmdZielordner As Button
    Friend WithEvents Label3 As Label
    Friend WithEvents PBarFortschritt As ProgressBar
    Friend WithEvents CmdSchritt4 As Button
    Friend WithEvents CmdSchritt2 As Button
    Friend WithEvents CmdSchritt1 As Button
    Friend WithEvents TxtZielordner As TextBox
    Friend WithEvents LblSchritt4 As Label
    Friend WithEvents LblSchritt2 As Label
    Friend WithEvents LblSchritt1 As Label
    Friend WithEvents TxtAblauf As TextBox
    Friend WithEvents CmdProtokollordner_Oeffnen As Button
    Friend WithEvents CmdSchritt5 As Button
    Friend WithEvents LblSchritt5 As Label
    Friend WithEvents Label2 As Label
    Friend WithEvents CmdGesamtanzahlTabellen As Button
    Friend WithEvents LblAblaufhinweis As Label
    Friend WithEvents CmdClear As Button
    Friend WithEvents LblSchritt3 As Label
    Friend WithEvents CmdSchritt3 As Button
    Friend WithEvents CmdHinweise As Button
    Friend WithEvents TxtHinweise As TextBox
    Friend WithEvents cmdProductStoredProcedure As Button
    Friend WithEvents CmdCategoryStoredProcedure As Button
    Friend WithEvents Txt_MysqlProzedur As TextBox
End Class
