<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmHauptForm
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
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

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FrmHauptForm))
        Me.Menueleiste = New System.Windows.Forms.MenuStrip()
        Me.ToolStripMenuItemBeenden = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItemKonfiguration = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItemKonfigurationEinstellungen = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItemVoraussetzungenPrüfen = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItemAutoLogonEinAusschalten = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItemAbgleichen = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItemFragezeichen = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItemProtokollordnerÖffnen = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItemAufNeueVersionPrüfen = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItemChangeLogNeuerungenAnsehen = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItemHilfedateiAufrufen = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItemAnregungenProblemeMelden = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItemLizenzordnerÖffnen = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItemFernwartungStarten = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItemInfo = New System.Windows.Forms.ToolStripMenuItem()
        Me.StatusStrip = New System.Windows.Forms.StatusStrip()
        Me.Statusleiste_Uhrzeit = New System.Windows.Forms.ToolStripStatusLabel()
        Me.lblToolStripStatusAnmeldestatuslabel = New System.Windows.Forms.ToolStripStatusLabel()
        Me.ToolStripStatusAmpelGrün = New System.Windows.Forms.ToolStripStatusLabel()
        Me.ToolStripStatusAmpelGelb = New System.Windows.Forms.ToolStripStatusLabel()
        Me.ToolStripStatusAmpelRot = New System.Windows.Forms.ToolStripStatusLabel()
        Me.lblToolStripStatusAnmeldestatus = New System.Windows.Forms.ToolStripStatusLabel()
        Me.lblToolStripStatusBPversion = New System.Windows.Forms.ToolStripStatusLabel()
        Me.lblToolStripStatusLizenzende = New System.Windows.Forms.ToolStripStatusLabel()
        Me.Statusleiste_Webshoplink = New System.Windows.Forms.ToolStripStatusLabel()
        Me.Statusleiste_Shopwareversion = New System.Windows.Forms.ToolStripStatusLabel()
        Me.LblStatusleiste_Programmversion = New System.Windows.Forms.ToolStripStatusLabel()
        Me.Timer_Uhrzeit = New System.Windows.Forms.Timer(Me.components)
        Me.cmdDiag = New System.Windows.Forms.Button()
        Me.Menueleiste.SuspendLayout()
        Me.StatusStrip.SuspendLayout()
        Me.SuspendLayout()
        '
        'Menueleiste
        '
        Me.Menueleiste.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripMenuItemBeenden, Me.ToolStripMenuItemKonfiguration, Me.ToolStripMenuItemAbgleichen, Me.ToolStripMenuItemFragezeichen})
        Me.Menueleiste.Location = New System.Drawing.Point(0, 0)
        Me.Menueleiste.Name = "Menueleiste"
        Me.Menueleiste.Size = New System.Drawing.Size(1084, 24)
        Me.Menueleiste.TabIndex = 1
        Me.Menueleiste.Text = "MenuStrip1"
        '
        'ToolStripMenuItemBeenden
        '
        Me.ToolStripMenuItemBeenden.Image = Global.ShopConnectFlex6.My.Resources.Resources.Door
        Me.ToolStripMenuItemBeenden.Name = "ToolStripMenuItemBeenden"
        Me.ToolStripMenuItemBeenden.Size = New System.Drawing.Size(81, 20)
        Me.ToolStripMenuItemBeenden.Text = "&Beenden"
        '
        'ToolStripMenuItemKonfiguration
        '
        Me.ToolStripMenuItemKonfiguration.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripMenuItemKonfigurationEinstellungen, Me.ToolStripMenuItemVoraussetzungenPrüfen, Me.ToolStripMenuItemAutoLogonEinAusschalten})
        Me.ToolStripMenuItemKonfiguration.Image = Global.ShopConnectFlex6.My.Resources.Resources.wrench
        Me.ToolStripMenuItemKonfiguration.Name = "ToolStripMenuItemKonfiguration"
        Me.ToolStripMenuItemKonfiguration.ShortcutKeys = CType((System.Windows.Forms.Keys.Alt Or System.Windows.Forms.Keys.K), System.Windows.Forms.Keys)
        Me.ToolStripMenuItemKonfiguration.Size = New System.Drawing.Size(108, 20)
        Me.ToolStripMenuItemKonfiguration.Text = "&Konfiguration"
        '
        'ToolStripMenuItemKonfigurationEinstellungen
        '
        Me.ToolStripMenuItemKonfigurationEinstellungen.Image = Global.ShopConnectFlex6.My.Resources.Resources.wrench_orange
        Me.ToolStripMenuItemKonfigurationEinstellungen.Name = "ToolStripMenuItemKonfigurationEinstellungen"
        Me.ToolStripMenuItemKonfigurationEinstellungen.ShortcutKeyDisplayString = ""
        Me.ToolStripMenuItemKonfigurationEinstellungen.Size = New System.Drawing.Size(224, 22)
        Me.ToolStripMenuItemKonfigurationEinstellungen.Text = "&Einstellungen"
        '
        'ToolStripMenuItemVoraussetzungenPrüfen
        '
        Me.ToolStripMenuItemVoraussetzungenPrüfen.Image = CType(resources.GetObject("ToolStripMenuItemVoraussetzungenPrüfen.Image"), System.Drawing.Image)
        Me.ToolStripMenuItemVoraussetzungenPrüfen.Name = "ToolStripMenuItemVoraussetzungenPrüfen"
        Me.ToolStripMenuItemVoraussetzungenPrüfen.Size = New System.Drawing.Size(224, 22)
        Me.ToolStripMenuItemVoraussetzungenPrüfen.Text = "&Voraussetzungen prüfen"
        '
        'ToolStripMenuItemAutoLogonEinAusschalten
        '
        Me.ToolStripMenuItemAutoLogonEinAusschalten.Checked = True
        Me.ToolStripMenuItemAutoLogonEinAusschalten.CheckState = System.Windows.Forms.CheckState.Checked
        Me.ToolStripMenuItemAutoLogonEinAusschalten.Name = "ToolStripMenuItemAutoLogonEinAusschalten"
        Me.ToolStripMenuItemAutoLogonEinAusschalten.ShowShortcutKeys = False
        Me.ToolStripMenuItemAutoLogonEinAusschalten.Size = New System.Drawing.Size(224, 22)
        Me.ToolStripMenuItemAutoLogonEinAusschalten.Text = "Auto&Logon ein- / ausschalten"
        '
        'ToolStripMenuItemAbgleichen
        '
        Me.ToolStripMenuItemAbgleichen.Image = Global.ShopConnectFlex6.My.Resources.Resources.arrow_refresh_small
        Me.ToolStripMenuItemAbgleichen.Name = "ToolStripMenuItemAbgleichen"
        Me.ToolStripMenuItemAbgleichen.Size = New System.Drawing.Size(95, 20)
        Me.ToolStripMenuItemAbgleichen.Text = "&Abgleichen"
        '
        'ToolStripMenuItemFragezeichen
        '
        Me.ToolStripMenuItemFragezeichen.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripMenuItemProtokollordnerÖffnen, Me.ToolStripMenuItemAufNeueVersionPrüfen, Me.ToolStripMenuItemChangeLogNeuerungenAnsehen, Me.ToolStripMenuItemHilfedateiAufrufen, Me.ToolStripMenuItemAnregungenProblemeMelden, Me.ToolStripMenuItemLizenzordnerÖffnen, Me.ToolStripMenuItemFernwartungStarten, Me.ToolStripMenuItemInfo})
        Me.ToolStripMenuItemFragezeichen.Name = "ToolStripMenuItemFragezeichen"
        Me.ToolStripMenuItemFragezeichen.Size = New System.Drawing.Size(24, 20)
        Me.ToolStripMenuItemFragezeichen.Text = "&?"
        '
        'ToolStripMenuItemProtokollordnerÖffnen
        '
        Me.ToolStripMenuItemProtokollordnerÖffnen.Image = Global.ShopConnectFlex6.My.Resources.Resources.folder_star
        Me.ToolStripMenuItemProtokollordnerÖffnen.Name = "ToolStripMenuItemProtokollordnerÖffnen"
        Me.ToolStripMenuItemProtokollordnerÖffnen.Size = New System.Drawing.Size(259, 22)
        Me.ToolStripMenuItemProtokollordnerÖffnen.Text = "&Protokollordner öffnen..."
        '
        'ToolStripMenuItemAufNeueVersionPrüfen
        '
        Me.ToolStripMenuItemAufNeueVersionPrüfen.Image = CType(resources.GetObject("ToolStripMenuItemAufNeueVersionPrüfen.Image"), System.Drawing.Image)
        Me.ToolStripMenuItemAufNeueVersionPrüfen.Name = "ToolStripMenuItemAufNeueVersionPrüfen"
        Me.ToolStripMenuItemAufNeueVersionPrüfen.Size = New System.Drawing.Size(259, 22)
        Me.ToolStripMenuItemAufNeueVersionPrüfen.Text = "Auf neue &Version prüfen"
        '
        'ToolStripMenuItemChangeLogNeuerungenAnsehen
        '
        Me.ToolStripMenuItemChangeLogNeuerungenAnsehen.Image = Global.ShopConnectFlex6.My.Resources.Resources.star
        Me.ToolStripMenuItemChangeLogNeuerungenAnsehen.Name = "ToolStripMenuItemChangeLogNeuerungenAnsehen"
        Me.ToolStripMenuItemChangeLogNeuerungenAnsehen.Size = New System.Drawing.Size(259, 22)
        Me.ToolStripMenuItemChangeLogNeuerungenAnsehen.Text = "&ChangeLog - Neuerungen ansehen"
        '
        'ToolStripMenuItemHilfedateiAufrufen
        '
        Me.ToolStripMenuItemHilfedateiAufrufen.Image = Global.ShopConnectFlex6.My.Resources.Resources.help16
        Me.ToolStripMenuItemHilfedateiAufrufen.Name = "ToolStripMenuItemHilfedateiAufrufen"
        Me.ToolStripMenuItemHilfedateiAufrufen.Size = New System.Drawing.Size(259, 22)
        Me.ToolStripMenuItemHilfedateiAufrufen.Text = "&Hilfedatei aufrufen"
        '
        'ToolStripMenuItemAnregungenProblemeMelden
        '
        Me.ToolStripMenuItemAnregungenProblemeMelden.Image = CType(resources.GetObject("ToolStripMenuItemAnregungenProblemeMelden.Image"), System.Drawing.Image)
        Me.ToolStripMenuItemAnregungenProblemeMelden.Name = "ToolStripMenuItemAnregungenProblemeMelden"
        Me.ToolStripMenuItemAnregungenProblemeMelden.Size = New System.Drawing.Size(259, 22)
        Me.ToolStripMenuItemAnregungenProblemeMelden.Text = "&Anregungen / Probleme melden"
        '
        'ToolStripMenuItemLizenzordnerÖffnen
        '
        Me.ToolStripMenuItemLizenzordnerÖffnen.Image = Global.ShopConnectFlex6.My.Resources.Resources.color_swatch
        Me.ToolStripMenuItemLizenzordnerÖffnen.Name = "ToolStripMenuItemLizenzordnerÖffnen"
        Me.ToolStripMenuItemLizenzordnerÖffnen.Size = New System.Drawing.Size(259, 22)
        Me.ToolStripMenuItemLizenzordnerÖffnen.Text = "&Lizenzordner öffnen"
        '
        'ToolStripMenuItemFernwartungStarten
        '
        Me.ToolStripMenuItemFernwartungStarten.Image = Global.ShopConnectFlex6.My.Resources.Resources.TeamviewerIcon
        Me.ToolStripMenuItemFernwartungStarten.Name = "ToolStripMenuItemFernwartungStarten"
        Me.ToolStripMenuItemFernwartungStarten.Size = New System.Drawing.Size(259, 22)
        Me.ToolStripMenuItemFernwartungStarten.Text = "&Fernwartung starten"
        '
        'ToolStripMenuItemInfo
        '
        Me.ToolStripMenuItemInfo.Image = CType(resources.GetObject("ToolStripMenuItemInfo.Image"), System.Drawing.Image)
        Me.ToolStripMenuItemInfo.Name = "ToolStripMenuItemInfo"
        Me.ToolStripMenuItemInfo.Size = New System.Drawing.Size(259, 22)
        Me.ToolStripMenuItemInfo.Text = "&Info"
        '
        'StatusStrip
        '
        Me.StatusStrip.AutoSize = False
        Me.StatusStrip.GripStyle = System.Windows.Forms.ToolStripGripStyle.Visible
        Me.StatusStrip.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.Statusleiste_Uhrzeit, Me.lblToolStripStatusAnmeldestatuslabel, Me.ToolStripStatusAmpelGrün, Me.ToolStripStatusAmpelGelb, Me.ToolStripStatusAmpelRot, Me.lblToolStripStatusAnmeldestatus, Me.lblToolStripStatusBPversion, Me.lblToolStripStatusLizenzende, Me.Statusleiste_Webshoplink, Me.Statusleiste_Shopwareversion, Me.LblStatusleiste_Programmversion})
        Me.StatusStrip.Location = New System.Drawing.Point(0, 737)
        Me.StatusStrip.Name = "StatusStrip"
        Me.StatusStrip.Size = New System.Drawing.Size(1084, 24)
        Me.StatusStrip.Stretch = False
        Me.StatusStrip.TabIndex = 3
        Me.StatusStrip.Text = "StatusStrip"
        '
        'Statusleiste_Uhrzeit
        '
        Me.Statusleiste_Uhrzeit.BackColor = System.Drawing.SystemColors.Control
        Me.Statusleiste_Uhrzeit.BorderSides = CType((System.Windows.Forms.ToolStripStatusLabelBorderSides.Left Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Right), System.Windows.Forms.ToolStripStatusLabelBorderSides)
        Me.Statusleiste_Uhrzeit.BorderStyle = System.Windows.Forms.Border3DStyle.Sunken
        Me.Statusleiste_Uhrzeit.Name = "Statusleiste_Uhrzeit"
        Me.Statusleiste_Uhrzeit.Size = New System.Drawing.Size(48, 19)
        Me.Statusleiste_Uhrzeit.Text = "Uhrzeit"
        '
        'lblToolStripStatusAnmeldestatuslabel
        '
        Me.lblToolStripStatusAnmeldestatuslabel.BackColor = System.Drawing.SystemColors.Control
        Me.lblToolStripStatusAnmeldestatuslabel.BorderSides = CType((System.Windows.Forms.ToolStripStatusLabelBorderSides.Left Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Right), System.Windows.Forms.ToolStripStatusLabelBorderSides)
        Me.lblToolStripStatusAnmeldestatuslabel.BorderStyle = System.Windows.Forms.Border3DStyle.Sunken
        Me.lblToolStripStatusAnmeldestatuslabel.Name = "lblToolStripStatusAnmeldestatuslabel"
        Me.lblToolStripStatusAnmeldestatuslabel.Size = New System.Drawing.Size(93, 19)
        Me.lblToolStripStatusAnmeldestatuslabel.Text = "Anmeldestatus:"
        '
        'ToolStripStatusAmpelGrün
        '
        Me.ToolStripStatusAmpelGrün.BackColor = System.Drawing.SystemColors.Control
        Me.ToolStripStatusAmpelGrün.BorderSides = CType((System.Windows.Forms.ToolStripStatusLabelBorderSides.Left Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Right), System.Windows.Forms.ToolStripStatusLabelBorderSides)
        Me.ToolStripStatusAmpelGrün.BorderStyle = System.Windows.Forms.Border3DStyle.Sunken
        Me.ToolStripStatusAmpelGrün.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripStatusAmpelGrün.Image = CType(resources.GetObject("ToolStripStatusAmpelGrün.Image"), System.Drawing.Image)
        Me.ToolStripStatusAmpelGrün.Name = "ToolStripStatusAmpelGrün"
        Me.ToolStripStatusAmpelGrün.Size = New System.Drawing.Size(20, 19)
        Me.ToolStripStatusAmpelGrün.Text = "ToolStripStatusAmpelGrün"
        '
        'ToolStripStatusAmpelGelb
        '
        Me.ToolStripStatusAmpelGelb.BackColor = System.Drawing.SystemColors.Control
        Me.ToolStripStatusAmpelGelb.BorderSides = CType((System.Windows.Forms.ToolStripStatusLabelBorderSides.Left Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Right), System.Windows.Forms.ToolStripStatusLabelBorderSides)
        Me.ToolStripStatusAmpelGelb.BorderStyle = System.Windows.Forms.Border3DStyle.Sunken
        Me.ToolStripStatusAmpelGelb.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripStatusAmpelGelb.Image = CType(resources.GetObject("ToolStripStatusAmpelGelb.Image"), System.Drawing.Image)
        Me.ToolStripStatusAmpelGelb.Name = "ToolStripStatusAmpelGelb"
        Me.ToolStripStatusAmpelGelb.Size = New System.Drawing.Size(20, 19)
        Me.ToolStripStatusAmpelGelb.Text = "ToolStripStatusLabel1"
        '
        'ToolStripStatusAmpelRot
        '
        Me.ToolStripStatusAmpelRot.BackColor = System.Drawing.SystemColors.Control
        Me.ToolStripStatusAmpelRot.BorderSides = CType((System.Windows.Forms.ToolStripStatusLabelBorderSides.Left Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Right), System.Windows.Forms.ToolStripStatusLabelBorderSides)
        Me.ToolStripStatusAmpelRot.BorderStyle = System.Windows.Forms.Border3DStyle.Sunken
        Me.ToolStripStatusAmpelRot.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripStatusAmpelRot.Image = CType(resources.GetObject("ToolStripStatusAmpelRot.Image"), System.Drawing.Image)
        Me.ToolStripStatusAmpelRot.Name = "ToolStripStatusAmpelRot"
        Me.ToolStripStatusAmpelRot.Size = New System.Drawing.Size(20, 19)
        Me.ToolStripStatusAmpelRot.Text = "ToolStripStatusLabel1"
        '
        'lblToolStripStatusAnmeldestatus
        '
        Me.lblToolStripStatusAnmeldestatus.BackColor = System.Drawing.SystemColors.Control
        Me.lblToolStripStatusAnmeldestatus.BorderSides = CType((System.Windows.Forms.ToolStripStatusLabelBorderSides.Left Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Right), System.Windows.Forms.ToolStripStatusLabelBorderSides)
        Me.lblToolStripStatusAnmeldestatus.BorderStyle = System.Windows.Forms.Border3DStyle.Sunken
        Me.lblToolStripStatusAnmeldestatus.Name = "lblToolStripStatusAnmeldestatus"
        Me.lblToolStripStatusAnmeldestatus.Size = New System.Drawing.Size(76, 19)
        Me.lblToolStripStatusAnmeldestatus.Text = "Angemeldet"
        '
        'lblToolStripStatusBPversion
        '
        Me.lblToolStripStatusBPversion.BackColor = System.Drawing.SystemColors.Control
        Me.lblToolStripStatusBPversion.BorderSides = CType((System.Windows.Forms.ToolStripStatusLabelBorderSides.Left Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Right), System.Windows.Forms.ToolStripStatusLabelBorderSides)
        Me.lblToolStripStatusBPversion.BorderStyle = System.Windows.Forms.Border3DStyle.Sunken
        Me.lblToolStripStatusBPversion.Name = "lblToolStripStatusBPversion"
        Me.lblToolStripStatusBPversion.Size = New System.Drawing.Size(63, 19)
        Me.lblToolStripStatusBPversion.Text = "BPversion"
        '
        'lblToolStripStatusLizenzende
        '
        Me.lblToolStripStatusLizenzende.BackColor = System.Drawing.SystemColors.Control
        Me.lblToolStripStatusLizenzende.BorderSides = CType((System.Windows.Forms.ToolStripStatusLabelBorderSides.Left Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Right), System.Windows.Forms.ToolStripStatusLabelBorderSides)
        Me.lblToolStripStatusLizenzende.BorderStyle = System.Windows.Forms.Border3DStyle.Sunken
        Me.lblToolStripStatusLizenzende.Name = "lblToolStripStatusLizenzende"
        Me.lblToolStripStatusLizenzende.Size = New System.Drawing.Size(61, 19)
        Me.lblToolStripStatusLizenzende.Text = "Lizenz bis"
        '
        'Statusleiste_Webshoplink
        '
        Me.Statusleiste_Webshoplink.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Underline, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Statusleiste_Webshoplink.ForeColor = System.Drawing.Color.Blue
        Me.Statusleiste_Webshoplink.Image = Global.ShopConnectFlex6.My.Resources.Resources.world
        Me.Statusleiste_Webshoplink.Name = "Statusleiste_Webshoplink"
        Me.Statusleiste_Webshoplink.Size = New System.Drawing.Size(156, 19)
        Me.Statusleiste_Webshoplink.Text = "Statusleiste_Webshoplink"
        '
        'Statusleiste_Shopwareversion
        '
        Me.Statusleiste_Shopwareversion.Image = Global.ShopConnectFlex6.My.Resources.Resources.Shopwarelogo15x15
        Me.Statusleiste_Shopwareversion.Name = "Statusleiste_Shopwareversion"
        Me.Statusleiste_Shopwareversion.Size = New System.Drawing.Size(177, 19)
        Me.Statusleiste_Shopwareversion.Text = "Statusleiste_Shopwareversion"
        '
        'LblStatusleiste_Programmversion
        '
        Me.LblStatusleiste_Programmversion.Image = Global.ShopConnectFlex6.My.Resources.Resources.CS_Blanko_Logo_klein
        Me.LblStatusleiste_Programmversion.Name = "LblStatusleiste_Programmversion"
        Me.LblStatusleiste_Programmversion.Size = New System.Drawing.Size(214, 19)
        Me.LblStatusleiste_Programmversion.Text = "ShopConnectFlex Programmversion"
        '
        'Timer_Uhrzeit
        '
        Me.Timer_Uhrzeit.Enabled = True
        Me.Timer_Uhrzeit.Interval = 1000
        '
        'cmdDiag
        '
        Me.cmdDiag.Location = New System.Drawing.Point(633, 188)
        Me.cmdDiag.Name = "cmdDiag"
        Me.cmdDiag.Size = New System.Drawing.Size(103, 35)
        Me.cmdDiag.TabIndex = 4
        Me.cmdDiag.Text = "Diagnose"
        Me.cmdDiag.UseVisualStyleBackColor = True
        '
        'FrmHauptForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.LightSteelBlue
        Me.ClientSize = New System.Drawing.Size(1084, 761)
        Me.Controls.Add(Me.cmdDiag)
        Me.Controls.Add(Me.StatusStrip)
        Me.Controls.Add(Me.Menueleiste)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.IsMdiContainer = True
        Me.MainMenuStrip = Me.Menueleiste
        Me.MinimumSize = New System.Drawing.Size(1100, 800)
        Me.Name = "FrmHauptForm"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "ShopConnect 6 für Shopware"
        Me.Menueleiste.ResumeLayout(False)
        Me.Menueleiste.PerformLayout()
        Me.StatusStrip.ResumeLayout(False)
        Me.StatusStrip.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Menueleiste As MenuStrip
    Friend WithEvents ToolStripMenuItemBeenden As ToolStripMenuItem
    Friend WithEvents ToolStripMenuItemKonfiguration As ToolStripMenuItem
    Friend WithEvents ToolStripMenuItemKonfigurationEinstellungen As ToolStripMenuItem
    Friend WithEvents ToolStripMenuItemVoraussetzungenPrüfen As ToolStripMenuItem
    Friend WithEvents ToolStripMenuItemAutoLogonEinAusschalten As ToolStripMenuItem
    Friend WithEvents ToolStripMenuItemFragezeichen As ToolStripMenuItem
    Friend WithEvents ToolStripMenuItemInfo As ToolStripMenuItem
    Friend WithEvents ToolStripMenuItemAufNeueVersionPrüfen As ToolStripMenuItem
    Friend WithEvents ToolStripMenuItemChangeLogNeuerungenAnsehen As ToolStripMenuItem
    Friend WithEvents ToolStripMenuItemHilfedateiAufrufen As ToolStripMenuItem
    Friend WithEvents ToolStripMenuItemFernwartungStarten As ToolStripMenuItem
    Friend WithEvents ToolStripMenuItemProtokollordnerÖffnen As ToolStripMenuItem
    Friend WithEvents ToolStripMenuItemAnregungenProblemeMelden As ToolStripMenuItem
    Friend WithEvents StatusStrip As StatusStrip
    Friend WithEvents Statusleiste_Uhrzeit As ToolStripStatusLabel
    Friend WithEvents lblToolStripStatusAnmeldestatuslabel As ToolStripStatusLabel
    Friend WithEvents ToolStripStatusAmpelGrün As ToolStripStatusLabel
    Friend WithEvents ToolStripStatusAmpelGelb As ToolStripStatusLabel
    Friend WithEvents ToolStripStatusAmpelRot As ToolStripStatusLabel
    Friend WithEvents lblToolStripStatusAnmeldestatus As ToolStripStatusLabel
    Friend WithEvents lblToolStripStatusBPversion As ToolStripStatusLabel
    Friend WithEvents lblToolStripStatusLizenzende As ToolStripStatusLabel
    Friend WithEvents ToolStripMenuItemAbgleichen As ToolStripMenuItem
    Friend WithEvents Timer_Uhrzeit As Timer
    Friend WithEvents cmdDiag As Button
    Friend WithEvents ToolStripMenuItemLizenzordnerÖffnen As ToolStripMenuItem
    Friend WithEvents LblStatusleiste_Programmversion As ToolStripStatusLabel
    Friend WithEvents Statusleiste_Shopwareversion As ToolStripStatusLabel
    Friend WithEvents Statusleiste_Webshoplink As ToolStripStatusLabel
End Class
