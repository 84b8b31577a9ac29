Partial Class FrmEinstSyncArtikPreise
    Inherits System.Windows.Forms.Form

    Friend WithEvents LblPanelOben As System.Windows.Forms.Label
    Friend WithEvents PanelOben As System.Windows.Forms.Panel
    Friend WithEvents Timer_VorschauDemoNr As System.Windows.Forms.Timer
    Friend WithEvents LblBPVORSCHAUDEMOARTIKELNR As System.Windows.Forms.Label
    Friend WithEvents LblPreisregel As System.Windows.Forms.Label
    Friend WithEvents LBoxPreisregeln As System.Windows.Forms.ListBox
    Friend WithEvents LblPreisregelArtikelbedingung As System.Windows.Forms.Label
    Friend WithEvents TxtPreisregelArtikelbedingung As System.Windows.Forms.TextBox
    Friend WithEvents LblAbMenge As System.Windows.Forms.Label
    Friend WithEvents LblBisMenge As System.Windows.Forms.Label
    Friend WithEvents LblPreisbrutto As System.Windows.Forms.Label
    Friend WithEvents LblStaffelpreis0 As System.Windows.Forms.Label
    Friend WithEvents LblStaffelpreis1 As System.Windows.Forms.Label
    Friend WithEvents LblStaffelpreis2 As System.Windows.Forms.Label
    Friend WithEvents LblStaffelpreis3 As System.Windows.Forms.Label
    Friend WithEvents LblStaffelpreis4 As System.Windows.Forms.Label
    Friend WithEvents LblStaffelpreis5 As System.Windows.Forms.Label
    Friend WithEvents LblStaffelpreis6 As System.Windows.Forms.Label
    Friend WithEvents LblStaffelpreis7 As System.Windows.Forms.Label
    Friend WithEvents LblStaffelpreis8 As System.Windows.Forms.Label
    Friend WithEvents LblStaffelpreis9 As System.Windows.Forms.Label
    Friend WithEvents TxtStaffelpreisAb9 As System.Windows.Forms.TextBox
    Friend WithEvents TxtStaffelpreisAb8 As System.Windows.Forms.TextBox
    Friend WithEvents TxtStaffelpreisAb7 As System.Windows.Forms.TextBox
    Friend WithEvents TxtStaffelpreisAb6 As System.Windows.Forms.TextBox
    Friend WithEvents TxtStaffelpreisAb5 As System.Windows.Forms.TextBox
    Friend WithEvents TxtStaffelpreisAb4 As System.Windows.Forms.TextBox
    Friend WithEvents TxtStaffelpreisAb3 As System.Windows.Forms.TextBox
    Friend WithEvents TxtStaffelpreisAb2 As System.Windows.Forms.TextBox
    Friend WithEvents TxtStaffelpreisAb1 As System.Windows.Forms.TextBox
    Friend WithEvents TxtStaffelpreisAb0 As System.Windows.Forms.TextBox
    Friend WithEvents TxtStaffelpreisBis9 As System.Windows.Forms.TextBox
    Friend WithEvents TxtStaffelpreisBis8 As System.Windows.Forms.TextBox
    Friend WithEvents TxtStaffelpreisBis7 As System.Windows.Forms.TextBox
    Friend WithEvents TxtStaffelpreisBis6 As System.Windows.Forms.TextBox
    Friend WithEvents TxtStaffelpreisBis5 As System.Windows.Forms.TextBox
    Friend WithEvents TxtStaffelpreisBis4 As System.Windows.Forms.TextBox
    Friend WithEvents TxtStaffelpreisBis3 As System.Windows.Forms.TextBox
    Friend WithEvents TxtStaffelpreisBis2 As System.Windows.Forms.TextBox
    Friend WithEvents TxtStaffelpreisBis1 As System.Windows.Forms.TextBox
    Friend WithEvents TxtStaffelpreisBis0 As System.Windows.Forms.TextBox
    Friend WithEvents TxtStaffelpreisbrutto9 As System.Windows.Forms.TextBox
    Friend WithEvents TxtStaffelpreisbrutto8 As System.Windows.Forms.TextBox
    Friend WithEvents TxtStaffelpreisbrutto7 As System.Windows.Forms.TextBox
    Friend WithEvents TxtStaffelpreisbrutto6 As System.Windows.Forms.TextBox
    Friend WithEvents TxtStaffelpreisbrutto5 As System.Windows.Forms.TextBox
    Friend WithEvents TxtStaffelpreisbrutto4 As System.Windows.Forms.TextBox
    Friend WithEvents TxtStaffelpreisbrutto3 As System.Windows.Forms.TextBox
    Friend WithEvents TxtStaffelpreisbrutto2 As System.Windows.Forms.TextBox
    Friend WithEvents TxtStaffelpreisbrutto1 As System.Windows.Forms.TextBox
    Friend WithEvents TxtStaffelpreisbrutto0 As System.Windows.Forms.TextBox
    Friend WithEvents LblVorschau As System.Windows.Forms.Label
    Friend WithEvents TxtVorschau As System.Windows.Forms.TextBox
    Friend WithEvents CmdLL_FX As System.Windows.Forms.Button
    Friend WithEvents GrpBoxMagie As System.Windows.Forms.GroupBox
    Friend WithEvents ComboVerkaufspreisgruppe As System.Windows.Forms.ComboBox
    Friend WithEvents RadProzentrabatt As System.Windows.Forms.RadioButton
    Friend WithEvents RadPreisrabatt As System.Windows.Forms.RadioButton
    Friend WithEvents CmdVerkaufspreisgruppeAutofill As System.Windows.Forms.Button
    Friend WithEvents LblVerkaufspreisgruppe As System.Windows.Forms.Label
    Friend WithEvents ChkLinked0 As CheckBox
    Friend WithEvents ChkLinked1 As CheckBox
    Friend WithEvents ChkLinked2 As CheckBox
    Friend WithEvents ChkLinked3 As CheckBox
    Friend WithEvents ChkLinked4 As CheckBox
    Friend WithEvents ChkLinked5 As CheckBox
    ' Layout mit einer Zeile je Steuerelement (Neu setzt Name, Lage, Größe und Text).
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.Timer_VorschauDemoNr = New System.Windows.Forms.Timer(Me.components)
        Me.SuspendLayout()
        Me.LblPreisregel = Neu(Of Label)(Me, "LblPreisregel", 10, 10, 200, 18, "Preisregeln")
        Me.LBoxPreisregeln = Neu(Of ListBox)(Me, "LBoxPreisregeln", 10, 30, 200, 250, "")
        Me.ChkNeverUsePriceRules = Neu(Of CheckBox)(Me, "ChkNeverUsePriceRules", 10, 288, 210, 20, "Preisregeln niemals verwenden")
        Me.LblWährung = Neu(Of Label)(Me, "LblWährung", 10, 318, 200, 18, "Währung")
        Me.ComboWaehrung = Neu(Of ComboBox)(Me, "ComboWaehrung", 10, 336, 200, 21, "")
        Me.TxtWaehrung = Neu(Of TextBox)(Me, "TxtWaehrung", 10, 362, 200, 20, "")
        Me.LblBPVORSCHAUDEMOARTIKELNR = Neu(Of Label)(Me, "LblBPVORSCHAUDEMOARTIKELNR", 10, 390, 200, 18, "Vorschau mit Artikelnummer")
        Me.ComboBPVorschauDemoArtikelNr = Neu(Of ComboBox)(Me, "ComboBPVorschauDemoArtikelNr", 10, 408, 200, 21, "")
        Me.LblID = Neu(Of Label)(Me, "LblID", 10, 436, 200, 18, "ID Wert")
        Me.TxtUsedIdentifiers = Neu(Of TextBox)(Me, "TxtUsedIdentifiers", 10, 456, 200, 20, "")
        Me.LblPreisregelArtikelbedingung = Neu(Of Label)(Me, "LblPreisregelArtikelbedingung", 230, 10, 400, 18, "Artikelbedingung (Formel)")
        Me.TxtPreisregelArtikelbedingung = Neu(Of TextBox)(Me, "TxtPreisregelArtikelbedingung", 230, 28, 700, 20, "")
        Me.CmdLL_FX = Neu(Of Button)(Me, "CmdLL_FX", 935, 26, 30, 24, "fx")
        Me.LblAbMenge = Neu(Of Label)(Me, "LblAbMenge", 230, 60, 60, 18, "ab Menge")
        Me.LblBisMenge = Neu(Of Label)(Me, "LblBisMenge", 295, 60, 60, 18, "bis Menge")
        Me.LblPreisbrutto = Neu(Of Label)(Me, "LblPreisbrutto", 360, 60, 150, 18, "Preis brutto")
        Me.LblPreisnetto = Neu(Of Label)(Me, "LblPreisnetto", 515, 60, 150, 18, "Preis netto")
        Me.LblLinked = Neu(Of Label)(Me, "LblLinked", 670, 60, 25, 18, "V")
        Me.LblUVPbrutto = Neu(Of Label)(Me, "LblUVPbrutto", 695, 60, 120, 18, "UVP brutto")
        Me.LblUVPnetto = Neu(Of Label)(Me, "LblUVPnetto", 820, 60, 120, 18, "UVP netto")
        Me.LblUVPLinked = Neu(Of Label)(Me, "LblUVPLinked", 945, 60, 25, 18, "V")
        Me.TxtStaffelpreisAb0 = Neu(Of TextBox)(Me, "TxtStaffelpreisAb0", 230, 80, 60, 20, "")
        Me.TxtStaffelpreisBis0 = Neu(Of TextBox)(Me, "TxtStaffelpreisBis0", 295, 80, 60, 20, "")
        Me.TxtStaffelpreisbrutto0 = Neu(Of TextBox)(Me, "TxtStaffelpreisbrutto0", 360, 80, 150, 20, "")
        Me.TxtStaffelpreisnetto0 = Neu(Of TextBox)(Me, "TxtStaffelpreisnetto0", 515, 80, 150, 20, "")
        Me.ChkLinked0 = Neu(Of CheckBox)(Me, "ChkLinked0", 670, 80, 20, 20, "")
        Me.TxtUVPbrutto0 = Neu(Of TextBox)(Me, "TxtUVPbrutto0", 695, 80, 120, 20, "")
        Me.TxtUVPnetto0 = Neu(Of TextBox)(Me, "TxtUVPnetto0", 820, 80, 120, 20, "")
        Me.ChkUVPLinked0 = Neu(Of CheckBox)(Me, "ChkUVPLinked0", 945, 80, 20, 20, "")
        Me.TxtStaffelpreisAb1 = Neu(Of TextBox)(Me, "TxtStaffelpreisAb1", 230, 104, 60, 20, "")
        Me.TxtStaffelpreisBis1 = Neu(Of TextBox)(Me, "TxtStaffelpreisBis1", 295, 104, 60, 20, "")
        Me.TxtStaffelpreisbrutto1 = Neu(Of TextBox)(Me, "TxtStaffelpreisbrutto1", 360, 104, 150, 20, "")
        Me.TxtStaffelpreisnetto1 = Neu(Of TextBox)(Me, "TxtStaffelpreisnetto1", 515, 104, 150, 20, "")
        Me.ChkLinked1 = Neu(Of CheckBox)(Me, "ChkLinked1", 670, 104, 20, 20, "")
        Me.TxtUVPbrutto1 = Neu(Of TextBox)(Me, "TxtUVPbrutto1", 695, 104, 120, 20, "")
        Me.TxtUVPnetto1 = Neu(Of TextBox)(Me, "TxtUVPnetto1", 820, 104, 120, 20, "")
        Me.ChkUVPLinked1 = Neu(Of CheckBox)(Me, "ChkUVPLinked1", 945, 104, 20, 20, "")
        Me.TxtStaffelpreisAb2 = Neu(Of TextBox)(Me, "TxtStaffelpreisAb2", 230, 128, 60, 20, "")
        Me.TxtStaffelpreisBis2 = Neu(Of TextBox)(Me, "TxtStaffelpreisBis2", 295, 128, 60, 20, "")
        Me.TxtStaffelpreisbrutto2 = Neu(Of TextBox)(Me, "TxtStaffelpreisbrutto2", 360, 128, 150, 20, "")
        Me.TxtStaffelpreisnetto2 = Neu(Of TextBox)(Me, "TxtStaffelpreisnetto2", 515, 128, 150, 20, "")
        Me.ChkLinked2 = Neu(Of CheckBox)(Me, "ChkLinked2", 670, 128, 20, 20, "")
        Me.TxtUVPbrutto2 = Neu(Of TextBox)(Me, "TxtUVPbrutto2", 695, 128, 120, 20, "")
        Me.TxtUVPnetto2 = Neu(Of TextBox)(Me, "TxtUVPnetto2", 820, 128, 120, 20, "")
        Me.ChkUVPLinked2 = Neu(Of CheckBox)(Me, "ChkUVPLinked2", 945, 128, 20, 20, "")
        Me.TxtStaffelpreisAb3 = Neu(Of TextBox)(Me, "TxtStaffelpreisAb3", 230, 152, 60, 20, "")
        Me.TxtStaffelpreisBis3 = Neu(Of TextBox)(Me, "TxtStaffelpreisBis3", 295, 152, 60, 20, "")
        Me.TxtStaffelpreisbrutto3 = Neu(Of TextBox)(Me, "TxtStaffelpreisbrutto3", 360, 152, 150, 20, "")
        Me.TxtStaffelpreisnetto3 = Neu(Of TextBox)(Me, "TxtStaffelpreisnetto3", 515, 152, 150, 20, "")
        Me.ChkLinked3 = Neu(Of CheckBox)(Me, "ChkLinked3", 670, 152, 20, 20, "")
        Me.TxtUVPbrutto3 = Neu(Of TextBox)(Me, "TxtUVPbrutto3", 695, 152, 120, 20, "")
        Me.TxtUVPnetto3 = Neu(Of TextBox)(Me, "TxtUVPnetto3", 820, 152, 120, 20, "")
        Me.ChkUVPLinked3 = Neu(Of CheckBox)(Me, "ChkUVPLinked3", 945, 152, 20, 20, "")
        Me.TxtStaffelpreisAb4 = Neu(Of TextBox)(Me, "TxtStaffelpreisAb4", 230, 176, 60, 20, "")
        Me.TxtStaffelpreisBis4 = Neu(Of TextBox)(Me, "TxtStaffelpreisBis4", 295, 176, 60, 20, "")
        Me.TxtStaffelpreisbrutto4 = Neu(Of TextBox)(Me, "TxtStaffelpreisbrutto4", 360, 176, 150, 20, "")
        Me.TxtStaffelpreisnetto4 = Neu(Of TextBox)(Me, "TxtStaffelpreisnetto4", 515, 176, 150, 20, "")
        Me.ChkLinked4 = Neu(Of CheckBox)(Me, "ChkLinked4", 670, 176, 20, 20, "")
        Me.TxtUVPbrutto4 = Neu(Of TextBox)(Me, "TxtUVPbrutto4", 695, 176, 120, 20, "")
        Me.TxtUVPnetto4 = Neu(Of TextBox)(Me, "TxtUVPnetto4", 820, 176, 120, 20, "")
        Me.ChkUVPLinked4 = Neu(Of CheckBox)(Me, "ChkUVPLinked4", 945, 176, 20, 20, "")
        Me.TxtStaffelpreisAb5 = Neu(Of TextBox)(Me, "TxtStaffelpreisAb5", 230, 200, 60, 20, "")
        Me.TxtStaffelpreisBis5 = Neu(Of TextBox)(Me, "TxtStaffelpreisBis5", 295, 200, 60, 20, "")
        Me.TxtStaffelpreisbrutto5 = Neu(Of TextBox)(Me, "TxtStaffelpreisbrutto5", 360, 200, 150, 20, "")
        Me.TxtStaffelpreisnetto5 = Neu(Of TextBox)(Me, "TxtStaffelpreisnetto5", 515, 200, 150, 20, "")
        Me.ChkLinked5 = Neu(Of CheckBox)(Me, "ChkLinked5", 670, 200, 20, 20, "")
        Me.TxtUVPbrutto5 = Neu(Of TextBox)(Me, "TxtUVPbrutto5", 695, 200, 120, 20, "")
        Me.TxtUVPnetto5 = Neu(Of TextBox)(Me, "TxtUVPnetto5", 820, 200, 120, 20, "")
        Me.ChkUVPLinked5 = Neu(Of CheckBox)(Me, "ChkUVPLinked5", 945, 200, 20, 20, "")
        Me.TxtStaffelpreisAb6 = Neu(Of TextBox)(Me, "TxtStaffelpreisAb6", 230, 224, 60, 20, "")
        Me.TxtStaffelpreisBis6 = Neu(Of TextBox)(Me, "TxtStaffelpreisBis6", 295, 224, 60, 20, "")
        Me.TxtStaffelpreisbrutto6 = Neu(Of TextBox)(Me, "TxtStaffelpreisbrutto6", 360, 224, 150, 20, "")
        Me.TxtStaffelpreisnetto6 = Neu(Of TextBox)(Me, "TxtStaffelpreisnetto6", 515, 224, 150, 20, "")
        Me.ChkLinked6 = Neu(Of CheckBox)(Me, "ChkLinked6", 670, 224, 20, 20, "")
        Me.TxtUVPbrutto6 = Neu(Of TextBox)(Me, "TxtUVPbrutto6", 695, 224, 120, 20, "")
        Me.TxtUVPnetto6 = Neu(Of TextBox)(Me, "TxtUVPnetto6", 820, 224, 120, 20, "")
        Me.ChkUVPLinked6 = Neu(Of CheckBox)(Me, "ChkUVPLinked6", 945, 224, 20, 20, "")
        Me.TxtStaffelpreisAb7 = Neu(Of TextBox)(Me, "TxtStaffelpreisAb7", 230, 248, 60, 20, "")
        Me.TxtStaffelpreisBis7 = Neu(Of TextBox)(Me, "TxtStaffelpreisBis7", 295, 248, 60, 20, "")
        Me.TxtStaffelpreisbrutto7 = Neu(Of TextBox)(Me, "TxtStaffelpreisbrutto7", 360, 248, 150, 20, "")
        Me.TxtStaffelpreisnetto7 = Neu(Of TextBox)(Me, "TxtStaffelpreisnetto7", 515, 248, 150, 20, "")
        Me.ChkLinked7 = Neu(Of CheckBox)(Me, "ChkLinked7", 670, 248, 20, 20, "")
        Me.TxtUVPbrutto7 = Neu(Of TextBox)(Me, "TxtUVPbrutto7", 695, 248, 120, 20, "")
        Me.TxtUVPnetto7 = Neu(Of TextBox)(Me, "TxtUVPnetto7", 820, 248, 120, 20, "")
        Me.ChkUVPLinked7 = Neu(Of CheckBox)(Me, "ChkUVPLinked7", 945, 248, 20, 20, "")
        Me.TxtStaffelpreisAb8 = Neu(Of TextBox)(Me, "TxtStaffelpreisAb8", 230, 272, 60, 20, "")
        Me.TxtStaffelpreisBis8 = Neu(Of TextBox)(Me, "TxtStaffelpreisBis8", 295, 272, 60, 20, "")
        Me.TxtStaffelpreisbrutto8 = Neu(Of TextBox)(Me, "TxtStaffelpreisbrutto8", 360, 272, 150, 20, "")
        Me.TxtStaffelpreisnetto8 = Neu(Of TextBox)(Me, "TxtStaffelpreisnetto8", 515, 272, 150, 20, "")
        Me.ChkLinked8 = Neu(Of CheckBox)(Me, "ChkLinked8", 670, 272, 20, 20, "")
        Me.TxtUVPbrutto8 = Neu(Of TextBox)(Me, "TxtUVPbrutto8", 695, 272, 120, 20, "")
        Me.TxtUVPnetto8 = Neu(Of TextBox)(Me, "TxtUVPnetto8", 820, 272, 120, 20, "")
        Me.ChkUVPLinked8 = Neu(Of CheckBox)(Me, "ChkUVPLinked8", 945, 272, 20, 20, "")
        Me.TxtStaffelpreisAb9 = Neu(Of TextBox)(Me, "TxtStaffelpreisAb9", 230, 296, 60, 20, "")
        Me.TxtStaffelpreisBis9 = Neu(Of TextBox)(Me, "TxtStaffelpreisBis9", 295, 296, 60, 20, "")
        Me.TxtStaffelpreisbrutto9 = Neu(Of TextBox)(Me, "TxtStaffelpreisbrutto9", 360, 296, 150, 20, "")
        Me.TxtStaffelpreisnetto9 = Neu(Of TextBox)(Me, "TxtStaffelpreisnetto9", 515, 296, 150, 20, "")
        Me.ChkLinked9 = Neu(Of CheckBox)(Me, "ChkLinked9", 670, 296, 20, 20, "")
        Me.TxtUVPbrutto9 = Neu(Of TextBox)(Me, "TxtUVPbrutto9", 695, 296, 120, 20, "")
        Me.TxtUVPnetto9 = Neu(Of TextBox)(Me, "TxtUVPnetto9", 820, 296, 120, 20, "")
        Me.ChkUVPLinked9 = Neu(Of CheckBox)(Me, "ChkUVPLinked9", 945, 296, 20, 20, "")
        Me.LblVorschau = Neu(Of Label)(Me, "LblVorschau", 230, 325, 200, 18, "Vorschau")
        Me.TxtVorschau = Neu(Of TextBox)(Me, "TxtVorschau", 230, 343, 735, 40, "")
        Me.TxtVorschau.Multiline = True
        Me.TxtVorschau.ReadOnly = True
        Me.GrpBoxMagie = Neu(Of GroupBox)(Me, "GrpBoxMagie", 230, 395, 735, 60, "Staffelpreise aus einer Verkaufspreisgruppe füllen")
        Me.LblVerkaufspreisgruppe = Neu(Of Label)(Me.GrpBoxMagie, "LblVerkaufspreisgruppe", 10, 25, 120, 18, "Verkaufspreisgruppe")
        Me.ComboVerkaufspreisgruppe = Neu(Of ComboBox)(Me.GrpBoxMagie, "ComboVerkaufspreisgruppe", 130, 22, 200, 21, "")
        Me.RadPreisrabatt = Neu(Of RadioButton)(Me.GrpBoxMagie, "RadPreisrabatt", 345, 22, 100, 20, "Preisrabatt")
        Me.RadProzentrabatt = Neu(Of RadioButton)(Me.GrpBoxMagie, "RadProzentrabatt", 450, 22, 110, 20, "Prozentrabatt")
        Me.CmdVerkaufspreisgruppeAutofill = Neu(Of Button)(Me.GrpBoxMagie, "CmdVerkaufspreisgruppeAutofill", 570, 20, 150, 24, "Staffeln füllen")
        Me.AutoScroll = True
        Me.ClientSize = New System.Drawing.Size(980, 470)
        Me.Name = "FrmEinstSyncArtikPreise"
        Me.Text = "Artikel Preise"
        Me.ResumeLayout(False)
    End Sub

    ''' <summary>
    ''' Legt ein Steuerelement an, gibt ihm Name, Lage, Größe und Text und hängt es an Behaelter.
    ''' </summary>
    Private Shared Function Neu(Of T As {Control, New})(Behaelter As Control, Name As String, X As Integer, Y As Integer, Breite As Integer, Hoehe As Integer, Text As String) As T
        Dim Ctl As New T
        Ctl.Name = Name
        Ctl.Location = New Point(X, Y)
        Ctl.Size = New Size(Breite, Hoehe)
        Ctl.Text = Text
        Behaelter.Controls.Add(Ctl)
        Return Ctl
    End Function
End Class
