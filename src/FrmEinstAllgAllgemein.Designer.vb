<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmEinstAllgAllgemein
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FrmEinstAllgAllgemein))
        Me.PanelOben = New System.Windows.Forms.Panel()
        Me.lblHeadline = New System.Windows.Forms.Label()
        Me.ControlHighlight = New PureComponents.EntrySet.Controls.ControlHighlight()
        Me.ChkNoSuperVisorNeeded = New System.Windows.Forms.CheckBox()
        Me.ChkAutologon = New System.Windows.Forms.CheckBox()
        Me.nudIntervallDBSyncTage = New System.Windows.Forms.NumericUpDown()
        Me.lblIntervallDBSyncTage = New System.Windows.Forms.Label()
        Me.lblDBSyncLetzterGueltigerAbgleich = New System.Windows.Forms.Label()
        Me.LblBPTestartikelliste = New System.Windows.Forms.Label()
        Me.TxtBPTestartikelliste = New System.Windows.Forms.TextBox()
        Me.NudIntervallUpload = New System.Windows.Forms.NumericUpDown()
        Me.LblIntervallUpload = New System.Windows.Forms.Label()
        Me.NudIntervallDownload = New System.Windows.Forms.NumericUpDown()
        Me.LblIntervallDownload = New System.Windows.Forms.Label()
        Me.LblDivider1 = New System.Windows.Forms.Label()
        Me.LblDivider2 = New System.Windows.Forms.Label()
        Me.LblDivider3 = New System.Windows.Forms.Label()
        Me.ChkAutoStartAbgleich = New System.Windows.Forms.CheckBox()
        Me.LblDivider4 = New System.Windows.Forms.Label()
        Me.ComboUhrzeitProgrammBeenden = New System.Windows.Forms.ComboBox()
        Me.lblUhrzeitProgrammBeenden = New System.Windows.Forms.Label()
        Me.ChkBPTestartikellisteExklusiv = New System.Windows.Forms.CheckBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.LblSyncUploadBestellungenKennwortHinweis = New System.Windows.Forms.Label()
        Me.LblSyncUploadKennwort = New System.Windows.Forms.Label()
        Me.TxtSyncUploadKennwort = New System.Windows.Forms.TextBox()
        Me.LblSyncBestellungenKennwort = New System.Windows.Forms.Label()
        Me.TxtSyncBestellungenKennwort = New System.Windows.Forms.TextBox()
        Me.PanelOben.SuspendLayout()
        CType(Me.ControlHighlight, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.nudIntervallDBSyncTage, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.NudIntervallUpload, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.NudIntervallDownload, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'PanelOben
        '
        Me.PanelOben.BackColor = System.Drawing.Color.SteelBlue
        Me.PanelOben.Controls.Add(Me.lblHeadline)
        Me.PanelOben.Dock = System.Windows.Forms.DockStyle.Top
        Me.PanelOben.Location = New System.Drawing.Point(0, 0)
        Me.PanelOben.Name = "PanelOben"
        Me.PanelOben.Size = New System.Drawing.Size(893, 41)
        Me.PanelOben.TabIndex = 87
        '
        'lblHeadline
        '
        Me.lblHeadline.AutoSize = True
        Me.lblHeadline.BackColor = System.Drawing.Color.SteelBlue
        Me.lblHeadline.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblHeadline.ForeColor = System.Drawing.Color.White
        Me.lblHeadline.Location = New System.Drawing.Point(6, 9)
        Me.lblHeadline.Name = "lblHeadline"
        Me.lblHeadline.Size = New System.Drawing.Size(258, 20)
        Me.lblHeadline.TabIndex = 1
        Me.lblHeadline.Text = "Allgemeine Programmeinstellungen"
        '
        'ControlHighlight
        '
        Me.ControlHighlight.DescriptionControl = Nothing
        Me.ControlHighlight.FocusBackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.ControlHighlight.HostingForm = Me
        '
        'ChkNoSuperVisorNeeded
        '
        Me.ChkNoSuperVisorNeeded.AutoSize = True
        Me.ChkNoSuperVisorNeeded.Location = New System.Drawing.Point(12, 289)
        Me.ChkNoSuperVisorNeeded.Name = "ChkNoSuperVisorNeeded"
        Me.ChkNoSuperVisorNeeded.Size = New System.Drawing.Size(430, 17)
        Me.ChkNoSuperVisorNeeded.TabIndex = 6
        Me.ChkNoSuperVisorNeeded.Text = "Konfigurationseinstellungen dürfen auch ohne Supervisor Account aufgerufen werden"
        Me.ChkNoSuperVisorNeeded.UseVisualStyleBackColor = True
        '
        'ChkAutologon
        '
        Me.ChkAutologon.AutoSize = True
        Me.ChkAutologon.Location = New System.Drawing.Point(12, 184)
        Me.ChkAutologon.Name = "ChkAutologon"
        Me.ChkAutologon.Size = New System.Drawing.Size(503, 17)
        Me.ChkAutologon.TabIndex = 3
        Me.ChkAutologon.Text = "Autologon bei Programmstart - meldet automatisch mit dem Kennwort an und startet S" & _
    "hopConnectFlex"
        Me.ChkAutologon.UseVisualStyleBackColor = True
        '
        'nudIntervallDBSyncTage
        '
        Me.nudIntervallDBSyncTage.Location = New System.Drawing.Point(12, 121)
        Me.nudIntervallDBSyncTage.Maximum = New Decimal(New Integer() {7, 0, 0, 0})
        Me.nudIntervallDBSyncTage.Name = "nudIntervallDBSyncTage"
        Me.nudIntervallDBSyncTage.Size = New System.Drawing.Size(46, 20)
        Me.nudIntervallDBSyncTage.TabIndex = 2
        Me.nudIntervallDBSyncTage.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'lblIntervallDBSyncTage
        '
        Me.lblIntervallDBSyncTage.AutoSize = True
        Me.lblIntervallDBSyncTage.Location = New System.Drawing.Point(64, 123)
        Me.lblIntervallDBSyncTage.Name = "lblIntervallDBSyncTage"
        Me.lblIntervallDBSyncTage.Size = New System.Drawing.Size(451, 13)
        Me.lblIntervallDBSyncTage.TabIndex = 91
        Me.lblIntervallDBSyncTage.Text = "DBSync: Alle wieviel Tage soll die komplette Datenbank synchronisiert werden? (0 " & _
    "für niemals)"
        '
        'lblDBSyncLetzterGueltigerAbgleich
        '
        Me.lblDBSyncLetzterGueltigerAbgleich.Location = New System.Drawing.Point(64, 145)
        Me.lblDBSyncLetzterGueltigerAbgleich.Name = "lblDBSyncLetzterGueltigerAbgleich"
        Me.lblDBSyncLetzterGueltigerAbgleich.Size = New System.Drawing.Size(442, 13)
        Me.lblDBSyncLetzterGueltigerAbgleich.TabIndex = 92
        Me.lblDBSyncLetzterGueltigerAbgleich.Text = "Der letzte komplette Abgleich war am..."
        '
        'LblBPTestartikelliste
        '
        Me.LblBPTestartikelliste.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LblBPTestartikelliste.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.LblBPTestartikelliste.Location = New System.Drawing.Point(12, 400)
        Me.LblBPTestartikelliste.Name = "LblBPTestartikelliste"
        Me.LblBPTestartikelliste.Size = New System.Drawing.Size(844, 81)
        Me.LblBPTestartikelliste.TabIndex = 93
        Me.LblBPTestartikelliste.Text = resources.GetString("LblBPTestartikelliste.Text")
        '
        'TxtBPTestartikelliste
        '
        Me.TxtBPTestartikelliste.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TxtBPTestartikelliste.Location = New System.Drawing.Point(15, 452)
        Me.TxtBPTestartikelliste.Name = "TxtBPTestartikelliste"
        Me.TxtBPTestartikelliste.Size = New System.Drawing.Size(826, 20)
        Me.TxtBPTestartikelliste.TabIndex = 9
        '
        'NudIntervallUpload
        '
        Me.NudIntervallUpload.Location = New System.Drawing.Point(12, 52)
        Me.NudIntervallUpload.Maximum = New Decimal(New Integer() {120, 0, 0, 0})
        Me.NudIntervallUpload.Name = "NudIntervallUpload"
        Me.NudIntervallUpload.Size = New System.Drawing.Size(46, 20)
        Me.NudIntervallUpload.TabIndex = 0
        Me.NudIntervallUpload.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'LblIntervallUpload
        '
        Me.LblIntervallUpload.AutoSize = True
        Me.LblIntervallUpload.Location = New System.Drawing.Point(64, 54)
        Me.LblIntervallUpload.Name = "LblIntervallUpload"
        Me.LblIntervallUpload.Size = New System.Drawing.Size(320, 13)
        Me.LblIntervallUpload.TabIndex = 95
        Me.LblIntervallUpload.Text = "Automatikmodus: Intervall Artikelabgleich in Minuten (0 für niemals)"
        '
        'NudIntervallDownload
        '
        Me.NudIntervallDownload.Location = New System.Drawing.Point(12, 77)
        Me.NudIntervallDownload.Maximum = New Decimal(New Integer() {120, 0, 0, 0})
        Me.NudIntervallDownload.Name = "NudIntervallDownload"
        Me.NudIntervallDownload.Size = New System.Drawing.Size(46, 20)
        Me.NudIntervallDownload.TabIndex = 1
        Me.NudIntervallDownload.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'LblIntervallDownload
        '
        Me.LblIntervallDownload.AutoSize = True
        Me.LblIntervallDownload.Location = New System.Drawing.Point(64, 79)
        Me.LblIntervallDownload.Name = "LblIntervallDownload"
        Me.LblIntervallDownload.Size = New System.Drawing.Size(340, 13)
        Me.LblIntervallDownload.TabIndex = 95
        Me.LblIntervallDownload.Text = "Automatikmodus: Intervall Bestellungabgleich in Minuten (0 für niemals)"
        '
        'LblDivider1
        '
        Me.LblDivider1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LblDivider1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.LblDivider1.Location = New System.Drawing.Point(12, 109)
        Me.LblDivider1.Name = "LblDivider1"
        Me.LblDivider1.Size = New System.Drawing.Size(865, 2)
        Me.LblDivider1.TabIndex = 96
        '
        'LblDivider2
        '
        Me.LblDivider2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LblDivider2.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.LblDivider2.Location = New System.Drawing.Point(12, 275)
        Me.LblDivider2.Name = "LblDivider2"
        Me.LblDivider2.Size = New System.Drawing.Size(865, 2)
        Me.LblDivider2.TabIndex = 96
        '
        'LblDivider3
        '
        Me.LblDivider3.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LblDivider3.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.LblDivider3.Location = New System.Drawing.Point(10, 168)
        Me.LblDivider3.Name = "LblDivider3"
        Me.LblDivider3.Size = New System.Drawing.Size(865, 2)
        Me.LblDivider3.TabIndex = 96
        '
        'ChkAutoStartAbgleich
        '
        Me.ChkAutoStartAbgleich.AutoSize = True
        Me.ChkAutoStartAbgleich.Location = New System.Drawing.Point(12, 207)
        Me.ChkAutoStartAbgleich.Name = "ChkAutoStartAbgleich"
        Me.ChkAutoStartAbgleich.Size = New System.Drawing.Size(254, 17)
        Me.ChkAutoStartAbgleich.TabIndex = 4
        Me.ChkAutoStartAbgleich.Text = "Automatisch 'Abgleich' starten bei Programmstart"
        Me.ChkAutoStartAbgleich.UseVisualStyleBackColor = True
        '
        'LblDivider4
        '
        Me.LblDivider4.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LblDivider4.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.LblDivider4.Location = New System.Drawing.Point(12, 320)
        Me.LblDivider4.Name = "LblDivider4"
        Me.LblDivider4.Size = New System.Drawing.Size(865, 2)
        Me.LblDivider4.TabIndex = 96
        '
        'ComboUhrzeitProgrammBeenden
        '
        Me.ComboUhrzeitProgrammBeenden.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboUhrzeitProgrammBeenden.FormattingEnabled = True
        Me.ComboUhrzeitProgrammBeenden.Location = New System.Drawing.Point(12, 230)
        Me.ComboUhrzeitProgrammBeenden.Name = "ComboUhrzeitProgrammBeenden"
        Me.ComboUhrzeitProgrammBeenden.Size = New System.Drawing.Size(70, 21)
        Me.ComboUhrzeitProgrammBeenden.TabIndex = 5
        '
        'lblUhrzeitProgrammBeenden
        '
        Me.lblUhrzeitProgrammBeenden.AutoSize = True
        Me.lblUhrzeitProgrammBeenden.Location = New System.Drawing.Point(88, 233)
        Me.lblUhrzeitProgrammBeenden.Name = "lblUhrzeitProgrammBeenden"
        Me.lblUhrzeitProgrammBeenden.Size = New System.Drawing.Size(651, 13)
        Me.lblUhrzeitProgrammBeenden.TabIndex = 98
        Me.lblUhrzeitProgrammBeenden.Text = "Um eine externe Datensicherung zu ermöglichen können Sie hier eine Uhrzeit einste" & _
    "llen, wann das Programm zeitgesteuert beendet wird."
        '
        'ChkBPTestartikellisteExklusiv
        '
        Me.ChkBPTestartikellisteExklusiv.AutoSize = True
        Me.ChkBPTestartikellisteExklusiv.Location = New System.Drawing.Point(15, 484)
        Me.ChkBPTestartikellisteExklusiv.Name = "ChkBPTestartikellisteExklusiv"
        Me.ChkBPTestartikellisteExklusiv.Size = New System.Drawing.Size(473, 17)
        Me.ChkBPTestartikellisteExklusiv.TabIndex = 10
        Me.ChkBPTestartikellisteExklusiv.Text = "Ist der Haken gesetzt werden ausschließlich diese Artikel aus der Liste geprüft -" & _
    " keine anderen."
        Me.ChkBPTestartikellisteExklusiv.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label1.Location = New System.Drawing.Point(10, 388)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(865, 2)
        Me.Label1.TabIndex = 100
        '
        'LblSyncUploadBestellungenKennwortHinweis
        '
        Me.LblSyncUploadBestellungenKennwortHinweis.AutoSize = True
        Me.LblSyncUploadBestellungenKennwortHinweis.Location = New System.Drawing.Point(12, 332)
        Me.LblSyncUploadBestellungenKennwortHinweis.Name = "LblSyncUploadBestellungenKennwortHinweis"
        Me.LblSyncUploadBestellungenKennwortHinweis.Size = New System.Drawing.Size(597, 13)
        Me.LblSyncUploadBestellungenKennwortHinweis.TabIndex = 101
        Me.LblSyncUploadBestellungenKennwortHinweis.Text = "Optional: Geben Sie hier ein Kennwort, das vor dem Up- oder Download eingegeben we" & _
    "rden muss, damit der Vorgang startet."
        '
        'LblSyncUploadKennwort
        '
        Me.LblSyncUploadKennwort.AutoSize = True
        Me.LblSyncUploadKennwort.Location = New System.Drawing.Point(12, 358)
        Me.LblSyncUploadKennwort.Name = "LblSyncUploadKennwort"
        Me.LblSyncUploadKennwort.Size = New System.Drawing.Size(119, 13)
        Me.LblSyncUploadKennwort.TabIndex = 102
        Me.LblSyncUploadKennwort.Text = "Artikelupload Kennwort:"
        '
        'TxtSyncUploadKennwort
        '
        Me.TxtSyncUploadKennwort.Location = New System.Drawing.Point(137, 355)
        Me.TxtSyncUploadKennwort.Name = "TxtSyncUploadKennwort"
        Me.TxtSyncUploadKennwort.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.TxtSyncUploadKennwort.Size = New System.Drawing.Size(127, 20)
        Me.TxtSyncUploadKennwort.TabIndex = 7
        '
        'LblSyncBestellungenKennwort
        '
        Me.LblSyncBestellungenKennwort.AutoSize = True
        Me.LblSyncBestellungenKennwort.Location = New System.Drawing.Point(301, 358)
        Me.LblSyncBestellungenKennwort.Name = "LblSyncBestellungenKennwort"
        Me.LblSyncBestellungenKennwort.Size = New System.Drawing.Size(153, 13)
        Me.LblSyncBestellungenKennwort.TabIndex = 104
        Me.LblSyncBestellungenKennwort.Text = "Bestellungdownload Kennwort:"
        '
        'TxtSyncBestellungenKennwort
        '
        Me.TxtSyncBestellungenKennwort.Location = New System.Drawing.Point(460, 355)
        Me.TxtSyncBestellungenKennwort.Name = "TxtSyncBestellungenKennwort"
        Me.TxtSyncBestellungenKennwort.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.TxtSyncBestellungenKennwort.Size = New System.Drawing.Size(127, 20)
        Me.TxtSyncBestellungenKennwort.TabIndex = 8
        '
        'FrmEinstAllgAllgemein
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.LightSteelBlue
        Me.ClientSize = New System.Drawing.Size(893, 531)
        Me.Controls.Add(Me.TxtSyncBestellungenKennwort)
        Me.Controls.Add(Me.LblSyncBestellungenKennwort)
        Me.Controls.Add(Me.TxtSyncUploadKennwort)
        Me.Controls.Add(Me.LblSyncUploadKennwort)
        Me.Controls.Add(Me.LblSyncUploadBestellungenKennwortHinweis)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.ChkBPTestartikellisteExklusiv)
        Me.Controls.Add(Me.lblUhrzeitProgrammBeenden)
        Me.Controls.Add(Me.ComboUhrzeitProgrammBeenden)
        Me.Controls.Add(Me.ChkAutoStartAbgleich)
        Me.Controls.Add(Me.LblDivider4)
        Me.Controls.Add(Me.LblDivider2)
        Me.Controls.Add(Me.LblDivider3)
        Me.Controls.Add(Me.LblDivider1)
        Me.Controls.Add(Me.LblIntervallDownload)
        Me.Controls.Add(Me.LblIntervallUpload)
        Me.Controls.Add(Me.TxtBPTestartikelliste)
        Me.Controls.Add(Me.LblBPTestartikelliste)
        Me.Controls.Add(Me.lblDBSyncLetzterGueltigerAbgleich)
        Me.Controls.Add(Me.lblIntervallDBSyncTage)
        Me.Controls.Add(Me.NudIntervallDownload)
        Me.Controls.Add(Me.NudIntervallUpload)
        Me.Controls.Add(Me.nudIntervallDBSyncTage)
        Me.Controls.Add(Me.ChkAutologon)
        Me.Controls.Add(Me.ChkNoSuperVisorNeeded)
        Me.Controls.Add(Me.PanelOben)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MinimumSize = New System.Drawing.Size(550, 420)
        Me.Name = "FrmEinstAllgAllgemein"
        Me.Text = "FrmEinstAllgAllgemein"
        Me.PanelOben.ResumeLayout(False)
        Me.PanelOben.PerformLayout()
        CType(Me.ControlHighlight, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.nudIntervallDBSyncTage, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.NudIntervallUpload, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.NudIntervallDownload, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents ControlHighlight As PureComponents.EntrySet.Controls.ControlHighlight
    Friend WithEvents PanelOben As System.Windows.Forms.Panel
    Friend WithEvents lblHeadline As System.Windows.Forms.Label
    Friend WithEvents ChkNoSuperVisorNeeded As System.Windows.Forms.CheckBox
    Friend WithEvents ChkAutologon As System.Windows.Forms.CheckBox
    Friend WithEvents lblDBSyncLetzterGueltigerAbgleich As System.Windows.Forms.Label
    Friend WithEvents lblIntervallDBSyncTage As System.Windows.Forms.Label
    Friend WithEvents nudIntervallDBSyncTage As System.Windows.Forms.NumericUpDown
    Friend WithEvents TxtBPTestartikelliste As System.Windows.Forms.TextBox
    Friend WithEvents LblBPTestartikelliste As System.Windows.Forms.Label
    Friend WithEvents NudIntervallUpload As System.Windows.Forms.NumericUpDown
    Friend WithEvents LblIntervallDownload As System.Windows.Forms.Label
    Friend WithEvents LblIntervallUpload As System.Windows.Forms.Label
    Friend WithEvents NudIntervallDownload As System.Windows.Forms.NumericUpDown
    Friend WithEvents LblDivider1 As System.Windows.Forms.Label
    Friend WithEvents LblDivider2 As System.Windows.Forms.Label
    Friend WithEvents LblDivider3 As System.Windows.Forms.Label
    Friend WithEvents ChkAutoStartAbgleich As System.Windows.Forms.CheckBox
    Friend WithEvents LblDivider4 As System.Windows.Forms.Label
    Friend WithEvents lblUhrzeitProgrammBeenden As System.Windows.Forms.Label
    Friend WithEvents ComboUhrzeitProgrammBeenden As System.Windows.Forms.ComboBox
    Friend WithEvents ChkBPTestartikellisteExklusiv As System.Windows.Forms.CheckBox
    Friend WithEvents LblSyncUploadKennwort As System.Windows.Forms.Label
    Friend WithEvents LblSyncUploadBestellungenKennwortHinweis As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents TxtSyncBestellungenKennwort As System.Windows.Forms.TextBox
    Friend WithEvents LblSyncBestellungenKennwort As System.Windows.Forms.Label
    Friend WithEvents TxtSyncUploadKennwort As System.Windows.Forms.TextBox
End Class
