<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmEinstSyncKatEinstellungen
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
        Me.LblKatFelderAnlegen = New System.Windows.Forms.Label()
        Me.CmdKatFelderAnlegen = New System.Windows.Forms.Button()
        Me.CmdKatFelderFüllen = New System.Windows.Forms.Button()
        Me.LblKatFelderFüllen = New System.Windows.Forms.Label()
        Me.ComboArtikel_KatSelFeld = New System.Windows.Forms.ComboBox()
        Me.LblArtikel_KatSelFeld = New System.Windows.Forms.Label()
        Me.RadKatPflege_backend = New System.Windows.Forms.RadioButton()
        Me.TxtKatPflege = New System.Windows.Forms.TextBox()
        Me.RadKatPflege_classic = New System.Windows.Forms.RadioButton()
        Me.CmdKatFelderDoppelt = New System.Windows.Forms.Button()
        Me.LblCmdKatFelderDoppelt = New System.Windows.Forms.Label()
        Me.TxtArtikel_KatSelFeld = New System.Windows.Forms.TextBox()
        Me.CmdDoppelteFehler = New System.Windows.Forms.Button()
        Me.TVSW6Kategorien = New System.Windows.Forms.TreeView()
        Me.LblSW6Kategorien = New System.Windows.Forms.Label()
        Me.CmdKategoriebaumAktualisieren = New System.Windows.Forms.Button()
        Me.PBarFortschritt = New System.Windows.Forms.ProgressBar()
        Me.ChkArtikelZuKategoriezuweisung_Deaktivieren = New System.Windows.Forms.CheckBox()
        Me.CmdTreeviewToText = New System.Windows.Forms.Button()
        Me.CmdKatÜbernehmen = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'LblKatFelderAnlegen
        '
        Me.LblKatFelderAnlegen.AutoSize = True
        Me.LblKatFelderAnlegen.Enabled = False
        Me.LblKatFelderAnlegen.Location = New System.Drawing.Point(116, 68)
        Me.LblKatFelderAnlegen.Name = "LblKatFelderAnlegen"
        Me.LblKatFelderAnlegen.Size = New System.Drawing.Size(134, 13)
        Me.LblKatFelderAnlegen.TabIndex = 1
        Me.LblKatFelderAnlegen.Text = "Zusatzfelder für Kategorien"
        '
        'CmdKatFelderAnlegen
        '
        Me.CmdKatFelderAnlegen.Enabled = False
        Me.CmdKatFelderAnlegen.Location = New System.Drawing.Point(30, 62)
        Me.CmdKatFelderAnlegen.Name = "CmdKatFelderAnlegen"
        Me.CmdKatFelderAnlegen.Size = New System.Drawing.Size(80, 25)
        Me.CmdKatFelderAnlegen.TabIndex = 2
        Me.CmdKatFelderAnlegen.Text = "anlegen ?"
        Me.CmdKatFelderAnlegen.UseVisualStyleBackColor = True
        '
        'CmdKatFelderFüllen
        '
        Me.CmdKatFelderFüllen.Enabled = False
        Me.CmdKatFelderFüllen.Location = New System.Drawing.Point(30, 93)
        Me.CmdKatFelderFüllen.Name = "CmdKatFelderFüllen"
        Me.CmdKatFelderFüllen.Size = New System.Drawing.Size(80, 25)
        Me.CmdKatFelderFüllen.TabIndex = 3
        Me.CmdKatFelderFüllen.Text = "füllen"
        Me.CmdKatFelderFüllen.UseVisualStyleBackColor = True
        '
        'LblKatFelderFüllen
        '
        Me.LblKatFelderFüllen.AutoSize = True
        Me.LblKatFelderFüllen.Enabled = False
        Me.LblKatFelderFüllen.Location = New System.Drawing.Point(116, 99)
        Me.LblKatFelderFüllen.Name = "LblKatFelderFüllen"
        Me.LblKatFelderFüllen.Size = New System.Drawing.Size(354, 13)
        Me.LblKatFelderFüllen.TabIndex = 1
        Me.LblKatFelderFüllen.Text = "ist bei allen Kategorien ist eine Kategorienummer im Zusatzfeld hinterlegt ?"
        '
        'ComboArtikel_KatSelFeld
        '
        Me.ComboArtikel_KatSelFeld.Enabled = False
        Me.ComboArtikel_KatSelFeld.FormattingEnabled = True
        Me.ComboArtikel_KatSelFeld.Location = New System.Drawing.Point(30, 206)
        Me.ComboArtikel_KatSelFeld.Name = "ComboArtikel_KatSelFeld"
        Me.ComboArtikel_KatSelFeld.Size = New System.Drawing.Size(418, 21)
        Me.ComboArtikel_KatSelFeld.TabIndex = 4
        Me.ComboArtikel_KatSelFeld.Tag = "indirekt"
        '
        'LblArtikel_KatSelFeld
        '
        Me.LblArtikel_KatSelFeld.AutoSize = True
        Me.LblArtikel_KatSelFeld.Enabled = False
        Me.LblArtikel_KatSelFeld.Location = New System.Drawing.Point(27, 190)
        Me.LblArtikel_KatSelFeld.Name = "LblArtikel_KatSelFeld"
        Me.LblArtikel_KatSelFeld.Size = New System.Drawing.Size(409, 13)
        Me.LblArtikel_KatSelFeld.TabIndex = 1
        Me.LblArtikel_KatSelFeld.Text = "Selektionsfeld des Artikels, in dem kommagetrennt die Kategorie-Nummer hinterlegt" &
    " ist"
        '
        'RadKatPflege_backend
        '
        Me.RadKatPflege_backend.AutoSize = True
        Me.RadKatPflege_backend.Location = New System.Drawing.Point(12, 40)
        Me.RadKatPflege_backend.Name = "RadKatPflege_backend"
        Me.RadKatPflege_backend.Size = New System.Drawing.Size(257, 17)
        Me.RadKatPflege_backend.TabIndex = 5
        Me.RadKatPflege_backend.TabStop = True
        Me.RadKatPflege_backend.Tag = "indirekt"
        Me.RadKatPflege_backend.Text = "Kategorien über das Backend des Shops pflegen"
        Me.RadKatPflege_backend.UseVisualStyleBackColor = True
        '
        'TxtKatPflege
        '
        Me.TxtKatPflege.Location = New System.Drawing.Point(491, 39)
        Me.TxtKatPflege.Name = "TxtKatPflege"
        Me.TxtKatPflege.Size = New System.Drawing.Size(80, 20)
        Me.TxtKatPflege.TabIndex = 6
        '
        'RadKatPflege_classic
        '
        Me.RadKatPflege_classic.AutoSize = True
        Me.RadKatPflege_classic.Location = New System.Drawing.Point(12, 12)
        Me.RadKatPflege_classic.Name = "RadKatPflege_classic"
        Me.RadKatPflege_classic.Size = New System.Drawing.Size(594, 17)
        Me.RadKatPflege_classic.TabIndex = 5
        Me.RadKatPflege_classic.TabStop = True
        Me.RadKatPflege_classic.Tag = "indirekt"
        Me.RadKatPflege_classic.Text = "Kategorien über die vorhandene Artikelkategorietabelle pflegen (evtl. ist ein eC" &
    "ommerceModul von microtech erforderlich)"
        Me.RadKatPflege_classic.UseVisualStyleBackColor = True
        '
        'CmdKatFelderDoppelt
        '
        Me.CmdKatFelderDoppelt.Enabled = False
        Me.CmdKatFelderDoppelt.Location = New System.Drawing.Point(30, 124)
        Me.CmdKatFelderDoppelt.Name = "CmdKatFelderDoppelt"
        Me.CmdKatFelderDoppelt.Size = New System.Drawing.Size(80, 25)
        Me.CmdKatFelderDoppelt.TabIndex = 7
        Me.CmdKatFelderDoppelt.Text = "doppelte ?"
        Me.CmdKatFelderDoppelt.UseVisualStyleBackColor = True
        '
        'LblCmdKatFelderDoppelt
        '
        Me.LblCmdKatFelderDoppelt.AutoSize = True
        Me.LblCmdKatFelderDoppelt.Enabled = False
        Me.LblCmdKatFelderDoppelt.Location = New System.Drawing.Point(116, 130)
        Me.LblCmdKatFelderDoppelt.Name = "LblCmdKatFelderDoppelt"
        Me.LblCmdKatFelderDoppelt.Size = New System.Drawing.Size(247, 13)
        Me.LblCmdKatFelderDoppelt.TabIndex = 1
        Me.LblCmdKatFelderDoppelt.Text = "sind die hinterlegten Kategorienummern eindeutig ?"
        '
        'TxtArtikel_KatSelFeld
        '
        Me.TxtArtikel_KatSelFeld.Location = New System.Drawing.Point(442, 181)
        Me.TxtArtikel_KatSelFeld.Name = "TxtArtikel_KatSelFeld"
        Me.TxtArtikel_KatSelFeld.Size = New System.Drawing.Size(48, 20)
        Me.TxtArtikel_KatSelFeld.TabIndex = 8
        '
        'CmdDoppelteFehler
        '
        Me.CmdDoppelteFehler.Location = New System.Drawing.Point(478, 126)
        Me.CmdDoppelteFehler.Name = "CmdDoppelteFehler"
        Me.CmdDoppelteFehler.Size = New System.Drawing.Size(106, 20)
        Me.CmdDoppelteFehler.TabIndex = 9
        Me.CmdDoppelteFehler.Text = "Fehler ansehen"
        Me.CmdDoppelteFehler.UseVisualStyleBackColor = True
        Me.CmdDoppelteFehler.Visible = False
        '
        'TVSW6Kategorien
        '
        Me.TVSW6Kategorien.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.TVSW6Kategorien.Location = New System.Drawing.Point(30, 317)
        Me.TVSW6Kategorien.Name = "TVSW6Kategorien"
        Me.TVSW6Kategorien.Size = New System.Drawing.Size(554, 120)
        Me.TVSW6Kategorien.TabIndex = 10
        Me.TVSW6Kategorien.Tag = "indirekt"
        '
        'LblSW6Kategorien
        '
        Me.LblSW6Kategorien.AutoSize = True
        Me.LblSW6Kategorien.Location = New System.Drawing.Point(55, 289)
        Me.LblSW6Kategorien.Name = "LblSW6Kategorien"
        Me.LblSW6Kategorien.Size = New System.Drawing.Size(308, 13)
        Me.LblSW6Kategorien.TabIndex = 11
        Me.LblSW6Kategorien.Text = "Shopware 6 Kategoriebaum (KatNr / Kategoriename in deutsch)"
        '
        'CmdKategoriebaumAktualisieren
        '
        Me.CmdKategoriebaumAktualisieren.Image = My.Resources.Resources.arrow_refresh_small
        Me.CmdKategoriebaumAktualisieren.Location = New System.Drawing.Point(28, 285)
        Me.CmdKategoriebaumAktualisieren.Name = "CmdKategoriebaumAktualisieren"
        Me.CmdKategoriebaumAktualisieren.Size = New System.Drawing.Size(21, 20)
        Me.CmdKategoriebaumAktualisieren.TabIndex = 12
        Me.CmdKategoriebaumAktualisieren.UseVisualStyleBackColor = True
        '
        'PBarFortschritt
        '
        Me.PBarFortschritt.Location = New System.Drawing.Point(30, 233)
        Me.PBarFortschritt.Name = "PBarFortschritt"
        Me.PBarFortschritt.Size = New System.Drawing.Size(418, 16)
        Me.PBarFortschritt.TabIndex = 14
        Me.PBarFortschritt.Visible = False
        '
        'ChkArtikelZuKategoriezuweisung_Deaktivieren
        '
        Me.ChkArtikelZuKategoriezuweisung_Deaktivieren.AutoSize = True
        Me.ChkArtikelZuKategoriezuweisung_Deaktivieren.Location = New System.Drawing.Point(30, 165)
        Me.ChkArtikelZuKategoriezuweisung_Deaktivieren.Name = "ChkArtikelZuKategoriezuweisung_Deaktivieren"
        Me.ChkArtikelZuKategoriezuweisung_Deaktivieren.Size = New System.Drawing.Size(298, 17)
        Me.ChkArtikelZuKategoriezuweisung_Deaktivieren.TabIndex = 15
        Me.ChkArtikelZuKategoriezuweisung_Deaktivieren.Text = "Artikel zu Kategorien ausschließlich im Backend zuweisen"
        Me.ChkArtikelZuKategoriezuweisung_Deaktivieren.UseVisualStyleBackColor = True
        '
        'CmdTreeviewToText
        '
        Me.CmdTreeviewToText.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CmdTreeviewToText.Image = My.Resources.Resources.page_white_word
        Me.CmdTreeviewToText.Location = New System.Drawing.Point(555, 280)
        Me.CmdTreeviewToText.Name = "CmdTreeviewToText"
        Me.CmdTreeviewToText.Size = New System.Drawing.Size(29, 31)
        Me.CmdTreeviewToText.TabIndex = 16
        Me.CmdTreeviewToText.UseVisualStyleBackColor = True
        '
        'CmdKatÜbernehmen
        '
        Me.CmdKatÜbernehmen.Location = New System.Drawing.Point(402, 289)
        Me.CmdKatÜbernehmen.Name = "CmdKatÜbernehmen"
        Me.CmdKatÜbernehmen.Size = New System.Drawing.Size(147, 22)
        Me.CmdKatÜbernehmen.TabIndex = 17
        Me.CmdKatÜbernehmen.Text = "einmalig übernehmen ?"
        Me.CmdKatÜbernehmen.UseVisualStyleBackColor = True
        '
        'FrmEinstSyncKatEinstellungen
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.LightSteelBlue
        Me.ClientSize = New System.Drawing.Size(607, 450)
        Me.Controls.Add(Me.CmdKatÜbernehmen)
        Me.Controls.Add(Me.CmdTreeviewToText)
        Me.Controls.Add(Me.ChkArtikelZuKategoriezuweisung_Deaktivieren)
        Me.Controls.Add(Me.PBarFortschritt)
        Me.Controls.Add(Me.CmdKategoriebaumAktualisieren)
        Me.Controls.Add(Me.LblSW6Kategorien)
        Me.Controls.Add(Me.TVSW6Kategorien)
        Me.Controls.Add(Me.CmdDoppelteFehler)
        Me.Controls.Add(Me.TxtArtikel_KatSelFeld)
        Me.Controls.Add(Me.CmdKatFelderDoppelt)
        Me.Controls.Add(Me.TxtKatPflege)
        Me.Controls.Add(Me.RadKatPflege_classic)
        Me.Controls.Add(Me.RadKatPflege_backend)
        Me.Controls.Add(Me.ComboArtikel_KatSelFeld)
        Me.Controls.Add(Me.CmdKatFelderFüllen)
        Me.Controls.Add(Me.CmdKatFelderAnlegen)
        Me.Controls.Add(Me.LblArtikel_KatSelFeld)
        Me.Controls.Add(Me.LblCmdKatFelderDoppelt)
        Me.Controls.Add(Me.LblKatFelderFüllen)
        Me.Controls.Add(Me.LblKatFelderAnlegen)
        Me.Name = "FrmEinstSyncKatEinstellungen"
        Me.Text = "FrmEinstSyncKatEinstellungen"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents LblKatFelderAnlegen As Label
    Friend WithEvents CmdKatFelderAnlegen As Button
    Friend WithEvents CmdKatFelderFüllen As Button
    Friend WithEvents LblKatFelderFüllen As Label
    Friend WithEvents ComboArtikel_KatSelFeld As ComboBox
    Friend WithEvents LblArtikel_KatSelFeld As Label
    Friend WithEvents RadKatPflege_backend As RadioButton
    Friend WithEvents TxtKatPflege As TextBox
    Friend WithEvents RadKatPflege_classic As RadioButton
    Friend WithEvents CmdKatFelderDoppelt As Button
    Friend WithEvents LblCmdKatFelderDoppelt As Label
    Friend WithEvents TxtArtikel_KatSelFeld As TextBox
    Friend WithEvents CmdDoppelteFehler As Button
    Friend WithEvents TVSW6Kategorien As TreeView
    Friend WithEvents LblSW6Kategorien As Label
    Friend WithEvents CmdKategoriebaumAktualisieren As Button
    Friend WithEvents PBarFortschritt As ProgressBar
    Friend WithEvents ChkArtikelZuKategoriezuweisung_Deaktivieren As CheckBox
    Friend WithEvents CmdTreeviewToText As Button
    Friend WithEvents CmdKatÜbernehmen As Button
End Class
