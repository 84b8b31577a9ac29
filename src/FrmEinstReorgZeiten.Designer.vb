<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmEinstReorgZeiten
    Inherits System.Windows.Forms.Form

    'Form überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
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
        Me.PanelOben = New System.Windows.Forms.Panel()
        Me.lblHeadline = New System.Windows.Forms.Label()
        Me.dtpSYNCZEIT_KAT_LTZERFOLG = New System.Windows.Forms.DateTimePicker()
        Me.dtpSYNCZEIT_ART_LTZERFOLG = New System.Windows.Forms.DateTimePicker()
        Me.ChkRedoArtikelkategorien = New System.Windows.Forms.CheckBox()
        Me.ChkRedoArtikel = New System.Windows.Forms.CheckBox()
        Me.LblLtzSync = New System.Windows.Forms.Label()
        Me.LblRedo = New System.Windows.Forms.Label()
        Me.LblHinweis = New System.Windows.Forms.Label()
        Me.LblSYNCZEIT_ADRESSEDOWN_LTZERFOLG = New System.Windows.Forms.Label()
        Me.DtpSYNCZEIT_ADRESSEDOWN_LTZERFOLG = New System.Windows.Forms.DateTimePicker()
        Me.LblSYNCZEIT_VPODOWN_LTZERFOLG = New System.Windows.Forms.Label()
        Me.DtpSYNCZEIT_VPODOWN_LTZERFOLG = New System.Windows.Forms.DateTimePicker()
        Me.lblSYNCZEIT_KAT_LTZERFOLG = New System.Windows.Forms.Label()
        Me.lblSYNCZEIT_ART_LTZERFOLG = New System.Windows.Forms.Label()
        Me.DtpRedoArtikelkategorienDatum = New System.Windows.Forms.DateTimePicker()
        Me.DtpRedoArtikelDatum = New System.Windows.Forms.DateTimePicker()
        Me.DTPSYNCZEIT_ARTIKLAGER_LTZERFOLG = New System.Windows.Forms.DateTimePicker()
        Me.DTPSYNCZEIT_ARTIKUMSATZ_LTZERFOLG = New System.Windows.Forms.DateTimePicker()
        Me.DTPSYNCZEIT_ARTIKVORGANG_LTZERFOLG = New System.Windows.Forms.DateTimePicker()
        Me.LblSYNCZEIT_ARTIKLAGER_LTZERFOLG = New System.Windows.Forms.Label()
        Me.LblSYNCZEIT_ARTIKUMSATZ_LTZERFOLG = New System.Windows.Forms.Label()
        Me.LblSYNCZEIT_ARTIKVORGANG_LTZERFOLG = New System.Windows.Forms.Label()
        Me.GrpBoxLetzterUmsatz = New System.Windows.Forms.GroupBox()
        Me.GrpBoxDown = New System.Windows.Forms.GroupBox()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.LblSYNCZEIT_ADRESSEUP_LTZERFOLGHinweis = New System.Windows.Forms.Label()
        Me.DtpSYNCZEIT_ADRESSEUP_LTZERFOLG = New System.Windows.Forms.DateTimePicker()
        Me.LblSYNCZEIT_ADRESSEUP_LTZERFOLG = New System.Windows.Forms.Label()
        Me.dtpSYNCZEIT_IndivPreise_LTZERFOLG = New System.Windows.Forms.DateTimePicker()
        Me.lblSYNCZEIT_IndivPreise_LTZERFOLG = New System.Windows.Forms.Label()
        Me.lblSYNCZEIT_IndivPreise_LTZERFOLGHinweis = New System.Windows.Forms.Label()
        Me.PanelOben.SuspendLayout()
        Me.GrpBoxLetzterUmsatz.SuspendLayout()
        Me.GrpBoxDown.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'PanelOben
        '
        Me.PanelOben.BackColor = System.Drawing.Color.SteelBlue
        Me.PanelOben.Controls.Add(Me.lblHeadline)
        Me.PanelOben.Dock = System.Windows.Forms.DockStyle.Top
        Me.PanelOben.Location = New System.Drawing.Point(0, 0)
        Me.PanelOben.Name = "PanelOben"
        Me.PanelOben.Size = New System.Drawing.Size(992, 41)
        Me.PanelOben.TabIndex = 0
        '
        'lblHeadline
        '
        Me.lblHeadline.AutoSize = True
        Me.lblHeadline.BackColor = System.Drawing.Color.SteelBlue
        Me.lblHeadline.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!)
        Me.lblHeadline.ForeColor = System.Drawing.Color.White
        Me.lblHeadline.Location = New System.Drawing.Point(12, 9)
        Me.lblHeadline.Name = "lblHeadline"
        Me.lblHeadline.Size = New System.Drawing.Size(102, 24)
        Me.lblHeadline.TabIndex = 1
        Me.lblHeadline.Text = "Synczeiten"
        '
        'dtpSYNCZEIT_KAT_LTZERFOLG
        '
        Me.dtpSYNCZEIT_KAT_LTZERFOLG.CustomFormat = "dd.MM.yyyy    HH:mm:ss"
        Me.dtpSYNCZEIT_KAT_LTZERFOLG.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.dtpSYNCZEIT_KAT_LTZERFOLG.Location = New System.Drawing.Point(121, 65)
        Me.dtpSYNCZEIT_KAT_LTZERFOLG.Name = "dtpSYNCZEIT_KAT_LTZERFOLG"
        Me.dtpSYNCZEIT_KAT_LTZERFOLG.Size = New System.Drawing.Size(160, 20)
        Me.dtpSYNCZEIT_KAT_LTZERFOLG.TabIndex = 3
        '
        'dtpSYNCZEIT_ART_LTZERFOLG
        '
        Me.dtpSYNCZEIT_ART_LTZERFOLG.CustomFormat = "dd.MM.yyyy    HH:mm:ss"
        Me.dtpSYNCZEIT_ART_LTZERFOLG.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.dtpSYNCZEIT_ART_LTZERFOLG.Location = New System.Drawing.Point(121, 39)
        Me.dtpSYNCZEIT_ART_LTZERFOLG.Name = "dtpSYNCZEIT_ART_LTZERFOLG"
        Me.dtpSYNCZEIT_ART_LTZERFOLG.Size = New System.Drawing.Size(160, 20)
        Me.dtpSYNCZEIT_ART_LTZERFOLG.TabIndex = 0
        '
        'ChkRedoArtikelkategorien
        '
        Me.ChkRedoArtikelkategorien.AutoSize = True
        Me.ChkRedoArtikelkategorien.Location = New System.Drawing.Point(317, 67)
        Me.ChkRedoArtikelkategorien.Name = "ChkRedoArtikelkategorien"
        Me.ChkRedoArtikelkategorien.Size = New System.Drawing.Size(15, 14)
        Me.ChkRedoArtikelkategorien.TabIndex = 4
        Me.ChkRedoArtikelkategorien.UseVisualStyleBackColor = True
        '
        'ChkRedoArtikel
        '
        Me.ChkRedoArtikel.AutoSize = True
        Me.ChkRedoArtikel.Location = New System.Drawing.Point(317, 41)
        Me.ChkRedoArtikel.Name = "ChkRedoArtikel"
        Me.ChkRedoArtikel.Size = New System.Drawing.Size(15, 14)
        Me.ChkRedoArtikel.TabIndex = 1
        Me.ChkRedoArtikel.UseVisualStyleBackColor = True
        '
        'LblLtzSync
        '
        Me.LblLtzSync.Location = New System.Drawing.Point(102, 22)
        Me.LblLtzSync.Name = "LblLtzSync"
        Me.LblLtzSync.Size = New System.Drawing.Size(163, 13)
        Me.LblLtzSync.TabIndex = 19
        Me.LblLtzSync.Text = "letzter erfolgreicher Sync"
        Me.LblLtzSync.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'LblRedo
        '
        Me.LblRedo.AutoSize = True
        Me.LblRedo.Location = New System.Drawing.Point(284, 22)
        Me.LblRedo.Name = "LblRedo"
        Me.LblRedo.Size = New System.Drawing.Size(214, 13)
        Me.LblRedo.TabIndex = 19
        Me.LblRedo.Text = "alles ab - unabhängig vom Änderungsdatum"
        '
        'LblHinweis
        '
        Me.LblHinweis.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.LblHinweis.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LblHinweis.Location = New System.Drawing.Point(13, 55)
        Me.LblHinweis.Name = "LblHinweis"
        Me.LblHinweis.Size = New System.Drawing.Size(608, 38)
        Me.LblHinweis.TabIndex = 18
        Me.LblHinweis.Text = "Die Automatik von ShopConnect setzt diese Werte. Bitte ändern Sie nur in Ausnahme" &
    "fällen die Zeiten!"
        Me.LblHinweis.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'LblSYNCZEIT_ADRESSEDOWN_LTZERFOLG
        '
        Me.LblSYNCZEIT_ADRESSEDOWN_LTZERFOLG.AutoSize = True
        Me.LblSYNCZEIT_ADRESSEDOWN_LTZERFOLG.Location = New System.Drawing.Point(27, 50)
        Me.LblSYNCZEIT_ADRESSEDOWN_LTZERFOLG.Name = "LblSYNCZEIT_ADRESSEDOWN_LTZERFOLG"
        Me.LblSYNCZEIT_ADRESSEDOWN_LTZERFOLG.Size = New System.Drawing.Size(88, 13)
        Me.LblSYNCZEIT_ADRESSEDOWN_LTZERFOLG.TabIndex = 11
        Me.LblSYNCZEIT_ADRESSEDOWN_LTZERFOLG.Text = "Adressen (Down)"
        '
        'DtpSYNCZEIT_ADRESSEDOWN_LTZERFOLG
        '
        Me.DtpSYNCZEIT_ADRESSEDOWN_LTZERFOLG.CustomFormat = "dd.MM.yyyy    HH:mm:ss"
        Me.DtpSYNCZEIT_ADRESSEDOWN_LTZERFOLG.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.DtpSYNCZEIT_ADRESSEDOWN_LTZERFOLG.Location = New System.Drawing.Point(121, 44)
        Me.DtpSYNCZEIT_ADRESSEDOWN_LTZERFOLG.Name = "DtpSYNCZEIT_ADRESSEDOWN_LTZERFOLG"
        Me.DtpSYNCZEIT_ADRESSEDOWN_LTZERFOLG.Size = New System.Drawing.Size(160, 20)
        Me.DtpSYNCZEIT_ADRESSEDOWN_LTZERFOLG.TabIndex = 1
        '
        'LblSYNCZEIT_VPODOWN_LTZERFOLG
        '
        Me.LblSYNCZEIT_VPODOWN_LTZERFOLG.AutoSize = True
        Me.LblSYNCZEIT_VPODOWN_LTZERFOLG.Location = New System.Drawing.Point(20, 23)
        Me.LblSYNCZEIT_VPODOWN_LTZERFOLG.Name = "LblSYNCZEIT_VPODOWN_LTZERFOLG"
        Me.LblSYNCZEIT_VPODOWN_LTZERFOLG.Size = New System.Drawing.Size(95, 13)
        Me.LblSYNCZEIT_VPODOWN_LTZERFOLG.TabIndex = 9
        Me.LblSYNCZEIT_VPODOWN_LTZERFOLG.Text = "Vorgangpositionen"
        '
        'DtpSYNCZEIT_VPODOWN_LTZERFOLG
        '
        Me.DtpSYNCZEIT_VPODOWN_LTZERFOLG.CustomFormat = "dd.MM.yyyy    HH:mm:ss"
        Me.DtpSYNCZEIT_VPODOWN_LTZERFOLG.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.DtpSYNCZEIT_VPODOWN_LTZERFOLG.Location = New System.Drawing.Point(121, 17)
        Me.DtpSYNCZEIT_VPODOWN_LTZERFOLG.Name = "DtpSYNCZEIT_VPODOWN_LTZERFOLG"
        Me.DtpSYNCZEIT_VPODOWN_LTZERFOLG.Size = New System.Drawing.Size(160, 20)
        Me.DtpSYNCZEIT_VPODOWN_LTZERFOLG.TabIndex = 0
        '
        'lblSYNCZEIT_KAT_LTZERFOLG
        '
        Me.lblSYNCZEIT_KAT_LTZERFOLG.AutoSize = True
        Me.lblSYNCZEIT_KAT_LTZERFOLG.Location = New System.Drawing.Point(29, 68)
        Me.lblSYNCZEIT_KAT_LTZERFOLG.Name = "lblSYNCZEIT_KAT_LTZERFOLG"
        Me.lblSYNCZEIT_KAT_LTZERFOLG.Size = New System.Drawing.Size(86, 13)
        Me.lblSYNCZEIT_KAT_LTZERFOLG.TabIndex = 6
        Me.lblSYNCZEIT_KAT_LTZERFOLG.Text = "Artikelkategorien"
        '
        'lblSYNCZEIT_ART_LTZERFOLG
        '
        Me.lblSYNCZEIT_ART_LTZERFOLG.AutoSize = True
        Me.lblSYNCZEIT_ART_LTZERFOLG.Location = New System.Drawing.Point(79, 44)
        Me.lblSYNCZEIT_ART_LTZERFOLG.Name = "lblSYNCZEIT_ART_LTZERFOLG"
        Me.lblSYNCZEIT_ART_LTZERFOLG.Size = New System.Drawing.Size(36, 13)
        Me.lblSYNCZEIT_ART_LTZERFOLG.TabIndex = 5
        Me.lblSYNCZEIT_ART_LTZERFOLG.Text = "Artikel"
        '
        'DtpRedoArtikelkategorienDatum
        '
        Me.DtpRedoArtikelkategorienDatum.CustomFormat = "dd.MM.yyyy    HH:mm:ss"
        Me.DtpRedoArtikelkategorienDatum.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.DtpRedoArtikelkategorienDatum.Location = New System.Drawing.Point(338, 65)
        Me.DtpRedoArtikelkategorienDatum.Name = "DtpRedoArtikelkategorienDatum"
        Me.DtpRedoArtikelkategorienDatum.Size = New System.Drawing.Size(160, 20)
        Me.DtpRedoArtikelkategorienDatum.TabIndex = 5
        '
        'DtpRedoArtikelDatum
        '
        Me.DtpRedoArtikelDatum.CustomFormat = "dd.MM.yyyy    HH:mm:ss"
        Me.DtpRedoArtikelDatum.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.DtpRedoArtikelDatum.Location = New System.Drawing.Point(338, 38)
        Me.DtpRedoArtikelDatum.Name = "DtpRedoArtikelDatum"
        Me.DtpRedoArtikelDatum.Size = New System.Drawing.Size(160, 20)
        Me.DtpRedoArtikelDatum.TabIndex = 2
        '
        'DTPSYNCZEIT_ARTIKLAGER_LTZERFOLG
        '
        Me.DTPSYNCZEIT_ARTIKLAGER_LTZERFOLG.CustomFormat = "dd.MM.yyyy    HH:mm:ss"
        Me.DTPSYNCZEIT_ARTIKLAGER_LTZERFOLG.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.DTPSYNCZEIT_ARTIKLAGER_LTZERFOLG.Location = New System.Drawing.Point(121, 19)
        Me.DTPSYNCZEIT_ARTIKLAGER_LTZERFOLG.Name = "DTPSYNCZEIT_ARTIKLAGER_LTZERFOLG"
        Me.DTPSYNCZEIT_ARTIKLAGER_LTZERFOLG.Size = New System.Drawing.Size(160, 20)
        Me.DTPSYNCZEIT_ARTIKLAGER_LTZERFOLG.TabIndex = 0
        '
        'DTPSYNCZEIT_ARTIKUMSATZ_LTZERFOLG
        '
        Me.DTPSYNCZEIT_ARTIKUMSATZ_LTZERFOLG.CustomFormat = "dd.MM.yyyy    HH:mm:ss"
        Me.DTPSYNCZEIT_ARTIKUMSATZ_LTZERFOLG.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.DTPSYNCZEIT_ARTIKUMSATZ_LTZERFOLG.Location = New System.Drawing.Point(121, 45)
        Me.DTPSYNCZEIT_ARTIKUMSATZ_LTZERFOLG.Name = "DTPSYNCZEIT_ARTIKUMSATZ_LTZERFOLG"
        Me.DTPSYNCZEIT_ARTIKUMSATZ_LTZERFOLG.Size = New System.Drawing.Size(160, 20)
        Me.DTPSYNCZEIT_ARTIKUMSATZ_LTZERFOLG.TabIndex = 1
        '
        'DTPSYNCZEIT_ARTIKVORGANG_LTZERFOLG
        '
        Me.DTPSYNCZEIT_ARTIKVORGANG_LTZERFOLG.CustomFormat = "dd.MM.yyyy    HH:mm:ss"
        Me.DTPSYNCZEIT_ARTIKVORGANG_LTZERFOLG.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.DTPSYNCZEIT_ARTIKVORGANG_LTZERFOLG.Location = New System.Drawing.Point(121, 71)
        Me.DTPSYNCZEIT_ARTIKVORGANG_LTZERFOLG.Name = "DTPSYNCZEIT_ARTIKVORGANG_LTZERFOLG"
        Me.DTPSYNCZEIT_ARTIKVORGANG_LTZERFOLG.Size = New System.Drawing.Size(160, 20)
        Me.DTPSYNCZEIT_ARTIKVORGANG_LTZERFOLG.TabIndex = 2
        '
        'LblSYNCZEIT_ARTIKLAGER_LTZERFOLG
        '
        Me.LblSYNCZEIT_ARTIKLAGER_LTZERFOLG.AutoSize = True
        Me.LblSYNCZEIT_ARTIKLAGER_LTZERFOLG.Location = New System.Drawing.Point(19, 25)
        Me.LblSYNCZEIT_ARTIKLAGER_LTZERFOLG.Name = "LblSYNCZEIT_ARTIKLAGER_LTZERFOLG"
        Me.LblSYNCZEIT_ARTIKLAGER_LTZERFOLG.Size = New System.Drawing.Size(96, 13)
        Me.LblSYNCZEIT_ARTIKLAGER_LTZERFOLG.TabIndex = 11
        Me.LblSYNCZEIT_ARTIKLAGER_LTZERFOLG.Text = "Lagerbewegungen"
        '
        'LblSYNCZEIT_ARTIKUMSATZ_LTZERFOLG
        '
        Me.LblSYNCZEIT_ARTIKUMSATZ_LTZERFOLG.AutoSize = True
        Me.LblSYNCZEIT_ARTIKUMSATZ_LTZERFOLG.Location = New System.Drawing.Point(46, 51)
        Me.LblSYNCZEIT_ARTIKUMSATZ_LTZERFOLG.Name = "LblSYNCZEIT_ARTIKUMSATZ_LTZERFOLG"
        Me.LblSYNCZEIT_ARTIKUMSATZ_LTZERFOLG.Size = New System.Drawing.Size(69, 13)
        Me.LblSYNCZEIT_ARTIKUMSATZ_LTZERFOLG.TabIndex = 11
        Me.LblSYNCZEIT_ARTIKUMSATZ_LTZERFOLG.Text = "Artikelumsatz"
        '
        'LblSYNCZEIT_ARTIKVORGANG_LTZERFOLG
        '
        Me.LblSYNCZEIT_ARTIKVORGANG_LTZERFOLG.AutoSize = True
        Me.LblSYNCZEIT_ARTIKVORGANG_LTZERFOLG.Location = New System.Drawing.Point(62, 77)
        Me.LblSYNCZEIT_ARTIKVORGANG_LTZERFOLG.Name = "LblSYNCZEIT_ARTIKVORGANG_LTZERFOLG"
        Me.LblSYNCZEIT_ARTIKVORGANG_LTZERFOLG.Size = New System.Drawing.Size(53, 13)
        Me.LblSYNCZEIT_ARTIKVORGANG_LTZERFOLG.TabIndex = 11
        Me.LblSYNCZEIT_ARTIKVORGANG_LTZERFOLG.Text = "Vorgänge"
        '
        'GrpBoxLetzterUmsatz
        '
        Me.GrpBoxLetzterUmsatz.Controls.Add(Me.DTPSYNCZEIT_ARTIKLAGER_LTZERFOLG)
        Me.GrpBoxLetzterUmsatz.Controls.Add(Me.LblSYNCZEIT_ARTIKLAGER_LTZERFOLG)
        Me.GrpBoxLetzterUmsatz.Controls.Add(Me.DTPSYNCZEIT_ARTIKUMSATZ_LTZERFOLG)
        Me.GrpBoxLetzterUmsatz.Controls.Add(Me.LblSYNCZEIT_ARTIKUMSATZ_LTZERFOLG)
        Me.GrpBoxLetzterUmsatz.Controls.Add(Me.DTPSYNCZEIT_ARTIKVORGANG_LTZERFOLG)
        Me.GrpBoxLetzterUmsatz.Controls.Add(Me.LblSYNCZEIT_ARTIKVORGANG_LTZERFOLG)
        Me.GrpBoxLetzterUmsatz.Location = New System.Drawing.Point(16, 246)
        Me.GrpBoxLetzterUmsatz.Name = "GrpBoxLetzterUmsatz"
        Me.GrpBoxLetzterUmsatz.Size = New System.Drawing.Size(330, 104)
        Me.GrpBoxLetzterUmsatz.TabIndex = 21
        Me.GrpBoxLetzterUmsatz.TabStop = False
        Me.GrpBoxLetzterUmsatz.Text = "Prüfungsdatum für 'letzter Umsatz' und 'letzte Lagerbewegung'"
        '
        'GrpBoxDown
        '
        Me.GrpBoxDown.Controls.Add(Me.DtpSYNCZEIT_ADRESSEDOWN_LTZERFOLG)
        Me.GrpBoxDown.Controls.Add(Me.DtpSYNCZEIT_VPODOWN_LTZERFOLG)
        Me.GrpBoxDown.Controls.Add(Me.LblSYNCZEIT_VPODOWN_LTZERFOLG)
        Me.GrpBoxDown.Controls.Add(Me.LblSYNCZEIT_ADRESSEDOWN_LTZERFOLG)
        Me.GrpBoxDown.Location = New System.Drawing.Point(16, 356)
        Me.GrpBoxDown.Name = "GrpBoxDown"
        Me.GrpBoxDown.Size = New System.Drawing.Size(330, 79)
        Me.GrpBoxDown.TabIndex = 22
        Me.GrpBoxDown.TabStop = False
        Me.GrpBoxDown.Text = "Bestellungen laden ab, Adressen laden ab"
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.lblSYNCZEIT_IndivPreise_LTZERFOLGHinweis)
        Me.GroupBox1.Controls.Add(Me.lblSYNCZEIT_IndivPreise_LTZERFOLG)
        Me.GroupBox1.Controls.Add(Me.dtpSYNCZEIT_IndivPreise_LTZERFOLG)
        Me.GroupBox1.Controls.Add(Me.LblSYNCZEIT_ADRESSEUP_LTZERFOLGHinweis)
        Me.GroupBox1.Controls.Add(Me.DtpSYNCZEIT_ADRESSEUP_LTZERFOLG)
        Me.GroupBox1.Controls.Add(Me.dtpSYNCZEIT_KAT_LTZERFOLG)
        Me.GroupBox1.Controls.Add(Me.ChkRedoArtikelkategorien)
        Me.GroupBox1.Controls.Add(Me.dtpSYNCZEIT_ART_LTZERFOLG)
        Me.GroupBox1.Controls.Add(Me.ChkRedoArtikel)
        Me.GroupBox1.Controls.Add(Me.DtpRedoArtikelDatum)
        Me.GroupBox1.Controls.Add(Me.LblLtzSync)
        Me.GroupBox1.Controls.Add(Me.DtpRedoArtikelkategorienDatum)
        Me.GroupBox1.Controls.Add(Me.LblRedo)
        Me.GroupBox1.Controls.Add(Me.lblSYNCZEIT_ART_LTZERFOLG)
        Me.GroupBox1.Controls.Add(Me.LblSYNCZEIT_ADRESSEUP_LTZERFOLG)
        Me.GroupBox1.Controls.Add(Me.lblSYNCZEIT_KAT_LTZERFOLG)
        Me.GroupBox1.Location = New System.Drawing.Point(16, 96)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(801, 144)
        Me.GroupBox1.TabIndex = 23
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Artikel und Artikelkategorien hochladen ab"
        '
        'LblSYNCZEIT_ADRESSEUP_LTZERFOLGHinweis
        '
        Me.LblSYNCZEIT_ADRESSEUP_LTZERFOLGHinweis.AutoSize = True
        Me.LblSYNCZEIT_ADRESSEUP_LTZERFOLGHinweis.Location = New System.Drawing.Point(314, 97)
        Me.LblSYNCZEIT_ADRESSEUP_LTZERFOLGHinweis.Name = "LblSYNCZEIT_ADRESSEUP_LTZERFOLGHinweis"
        Me.LblSYNCZEIT_ADRESSEUP_LTZERFOLGHinweis.Size = New System.Drawing.Size(376, 13)
        Me.LblSYNCZEIT_ADRESSEUP_LTZERFOLGHinweis.TabIndex = 21
        Me.LblSYNCZEIT_ADRESSEUP_LTZERFOLGHinweis.Text = "(*) Adressen können nur mit dem optionalen Modul im Shop aktualisiert werden"
        '
        'DtpSYNCZEIT_ADRESSEUP_LTZERFOLG
        '
        Me.DtpSYNCZEIT_ADRESSEUP_LTZERFOLG.CustomFormat = "dd.MM.yyyy    HH:mm:ss"
        Me.DtpSYNCZEIT_ADRESSEUP_LTZERFOLG.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.DtpSYNCZEIT_ADRESSEUP_LTZERFOLG.Location = New System.Drawing.Point(121, 91)
        Me.DtpSYNCZEIT_ADRESSEUP_LTZERFOLG.Name = "DtpSYNCZEIT_ADRESSEUP_LTZERFOLG"
        Me.DtpSYNCZEIT_ADRESSEUP_LTZERFOLG.Size = New System.Drawing.Size(160, 20)
        Me.DtpSYNCZEIT_ADRESSEUP_LTZERFOLG.TabIndex = 6
        '
        'LblSYNCZEIT_ADRESSEUP_LTZERFOLG
        '
        Me.LblSYNCZEIT_ADRESSEUP_LTZERFOLG.AutoSize = True
        Me.LblSYNCZEIT_ADRESSEUP_LTZERFOLG.Location = New System.Drawing.Point(64, 97)
        Me.LblSYNCZEIT_ADRESSEUP_LTZERFOLG.Name = "LblSYNCZEIT_ADRESSEUP_LTZERFOLG"
        Me.LblSYNCZEIT_ADRESSEUP_LTZERFOLG.Size = New System.Drawing.Size(51, 13)
        Me.LblSYNCZEIT_ADRESSEUP_LTZERFOLG.TabIndex = 6
        Me.LblSYNCZEIT_ADRESSEUP_LTZERFOLG.Text = "Adressen"
        '
        'dtpSYNCZEIT_IndivPreise_LTZERFOLG
        '
        Me.dtpSYNCZEIT_IndivPreise_LTZERFOLG.CustomFormat = "dd.MM.yyyy    HH:mm:ss"
        Me.dtpSYNCZEIT_IndivPreise_LTZERFOLG.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.dtpSYNCZEIT_IndivPreise_LTZERFOLG.Location = New System.Drawing.Point(121, 117)
        Me.dtpSYNCZEIT_IndivPreise_LTZERFOLG.Name = "dtpSYNCZEIT_IndivPreise_LTZERFOLG"
        Me.dtpSYNCZEIT_IndivPreise_LTZERFOLG.Size = New System.Drawing.Size(160, 20)
        Me.dtpSYNCZEIT_IndivPreise_LTZERFOLG.TabIndex = 22
        '
        'lblSYNCZEIT_IndivPreise_LTZERFOLG
        '
        Me.lblSYNCZEIT_IndivPreise_LTZERFOLG.AutoSize = True
        Me.lblSYNCZEIT_IndivPreise_LTZERFOLG.Location = New System.Drawing.Point(51, 123)
        Me.lblSYNCZEIT_IndivPreise_LTZERFOLG.Name = "lblSYNCZEIT_IndivPreise_LTZERFOLG"
        Me.lblSYNCZEIT_IndivPreise_LTZERFOLG.Size = New System.Drawing.Size(64, 13)
        Me.lblSYNCZEIT_IndivPreise_LTZERFOLG.TabIndex = 23
        Me.lblSYNCZEIT_IndivPreise_LTZERFOLG.Text = "indiv. Preise"
        '
        'lblSYNCZEIT_IndivPreise_LTZERFOLGHinweis
        '
        Me.lblSYNCZEIT_IndivPreise_LTZERFOLGHinweis.AutoSize = True
        Me.lblSYNCZEIT_IndivPreise_LTZERFOLGHinweis.Location = New System.Drawing.Point(314, 123)
        Me.lblSYNCZEIT_IndivPreise_LTZERFOLGHinweis.Name = "lblSYNCZEIT_IndivPreise_LTZERFOLGHinweis"
        Me.lblSYNCZEIT_IndivPreise_LTZERFOLGHinweis.Size = New System.Drawing.Size(452, 13)
        Me.lblSYNCZEIT_IndivPreise_LTZERFOLGHinweis.TabIndex = 24
        Me.lblSYNCZEIT_IndivPreise_LTZERFOLGHinweis.Text = "(*) kundenindividuelle Preise können nur mit dem optionalen Modul im Shop aktuali" &
    "siert werden"
        '
        'FrmEinstReorgZeiten
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.LightSteelBlue
        Me.ClientSize = New System.Drawing.Size(992, 475)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.LblHinweis)
        Me.Controls.Add(Me.GrpBoxDown)
        Me.Controls.Add(Me.PanelOben)
        Me.Controls.Add(Me.GrpBoxLetzterUmsatz)
        Me.Name = "FrmEinstReorgZeiten"
        Me.Text = "Zeiten"
        Me.PanelOben.ResumeLayout(False)
        Me.PanelOben.PerformLayout()
        Me.GrpBoxLetzterUmsatz.ResumeLayout(False)
        Me.GrpBoxLetzterUmsatz.PerformLayout()
        Me.GrpBoxDown.ResumeLayout(False)
        Me.GrpBoxDown.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents PanelOben As System.Windows.Forms.Panel
    Friend WithEvents lblHeadline As System.Windows.Forms.Label
    Friend WithEvents dtpSYNCZEIT_KAT_LTZERFOLG As System.Windows.Forms.DateTimePicker
    Friend WithEvents dtpSYNCZEIT_ART_LTZERFOLG As System.Windows.Forms.DateTimePicker
    Friend WithEvents lblSYNCZEIT_KAT_LTZERFOLG As System.Windows.Forms.Label
    Friend WithEvents lblSYNCZEIT_ART_LTZERFOLG As System.Windows.Forms.Label
    Friend WithEvents LblSYNCZEIT_ADRESSEDOWN_LTZERFOLG As System.Windows.Forms.Label
    Friend WithEvents DtpSYNCZEIT_ADRESSEDOWN_LTZERFOLG As System.Windows.Forms.DateTimePicker
    Friend WithEvents LblSYNCZEIT_VPODOWN_LTZERFOLG As System.Windows.Forms.Label
    Friend WithEvents DtpSYNCZEIT_VPODOWN_LTZERFOLG As System.Windows.Forms.DateTimePicker
    Friend WithEvents LblHinweis As System.Windows.Forms.Label
    Friend WithEvents ChkRedoArtikelkategorien As System.Windows.Forms.CheckBox
    Friend WithEvents ChkRedoArtikel As System.Windows.Forms.CheckBox
    Friend WithEvents LblLtzSync As System.Windows.Forms.Label
    Friend WithEvents LblRedo As System.Windows.Forms.Label
    Friend WithEvents DtpRedoArtikelkategorienDatum As System.Windows.Forms.DateTimePicker
    Friend WithEvents DtpRedoArtikelDatum As System.Windows.Forms.DateTimePicker
    Friend WithEvents GrpBoxLetzterUmsatz As System.Windows.Forms.GroupBox
    Friend WithEvents DTPSYNCZEIT_ARTIKLAGER_LTZERFOLG As System.Windows.Forms.DateTimePicker
    Friend WithEvents LblSYNCZEIT_ARTIKLAGER_LTZERFOLG As System.Windows.Forms.Label
    Friend WithEvents DTPSYNCZEIT_ARTIKUMSATZ_LTZERFOLG As System.Windows.Forms.DateTimePicker
    Friend WithEvents LblSYNCZEIT_ARTIKUMSATZ_LTZERFOLG As System.Windows.Forms.Label
    Friend WithEvents DTPSYNCZEIT_ARTIKVORGANG_LTZERFOLG As System.Windows.Forms.DateTimePicker
    Friend WithEvents LblSYNCZEIT_ARTIKVORGANG_LTZERFOLG As System.Windows.Forms.Label
    Friend WithEvents GrpBoxDown As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents LblSYNCZEIT_ADRESSEUP_LTZERFOLGHinweis As Label
    Friend WithEvents DtpSYNCZEIT_ADRESSEUP_LTZERFOLG As DateTimePicker
    Friend WithEvents LblSYNCZEIT_ADRESSEUP_LTZERFOLG As Label
    Friend WithEvents lblSYNCZEIT_IndivPreise_LTZERFOLGHinweis As Label
    Friend WithEvents lblSYNCZEIT_IndivPreise_LTZERFOLG As Label
    Friend WithEvents dtpSYNCZEIT_IndivPreise_LTZERFOLG As DateTimePicker
End Class
