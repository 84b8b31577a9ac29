Partial Class FrmEinstSyncVorgangStatus
    Inherits System.Windows.Forms.Form
#Region "Vom Windows Form Designer generierter Code"
Friend WithEvents PanelOben As System.Windows.Forms.Panel
    Friend WithEvents lblHeadline As System.Windows.Forms.Label
    Friend WithEvents Timer_VorschauDemoNr As System.Windows.Forms.Timer
    Friend WithEvents lblBPVorschauDemoOrderNr As System.Windows.Forms.Label
    Friend WithEvents LblHinweis As System.Windows.Forms.Label
    Friend WithEvents CmdVorgang As System.Windows.Forms.Button
    Friend WithEvents CmdSearchID As System.Windows.Forms.Button
    Friend WithEvents LBoxStatus As System.Windows.Forms.ListBox
    Friend WithEvents ChkStatusNever As System.Windows.Forms.CheckBox
    Friend WithEvents ChkStatusFinal As System.Windows.Forms.CheckBox
    Friend WithEvents LblVorgang As System.Windows.Forms.Label
    Friend WithEvents TxtVorgang As System.Windows.Forms.TextBox
    Friend WithEvents TxtVorgangarchiv As System.Windows.Forms.TextBox
    Friend WithEvents LblVorgangArchiv As System.Windows.Forms.Label
    Friend WithEvents LblVersand As System.Windows.Forms.Label
    Friend WithEvents LblVersandarchiv As System.Windows.Forms.Label
    Friend WithEvents LblBedingung As System.Windows.Forms.Label
    Friend WithEvents GroupBoxStatus As System.Windows.Forms.GroupBox
    Friend WithEvents RadBezahlstatus As System.Windows.Forms.RadioButton
    Friend WithEvents RadLieferstatus As System.Windows.Forms.RadioButton
    Friend WithEvents RadBestellstatus As System.Windows.Forms.RadioButton
    Friend WithEvents LblOP As System.Windows.Forms.Label
    Friend WithEvents LblOPArchiv As System.Windows.Forms.Label
    Friend WithEvents TxtVorgangVorschau As System.Windows.Forms.TextBox
    Friend WithEvents LblVorschau As System.Windows.Forms.Label
    Friend WithEvents LblGesamtbedingung As System.Windows.Forms.Label
    Friend WithEvents TxtVorgangarchivVorschau As System.Windows.Forms.TextBox
    Friend WithEvents TxtVersandVorschau As System.Windows.Forms.TextBox
    Friend WithEvents TxtVersandArchivVorschau As System.Windows.Forms.TextBox
    Friend WithEvents TxtOPVorschau As System.Windows.Forms.TextBox
    Friend WithEvents TxtOPArchivVorschau As System.Windows.Forms.TextBox
    Friend WithEvents TxtGesamtbedingung As System.Windows.Forms.TextBox
    Friend WithEvents CmdVorgangarchiv As System.Windows.Forms.Button
    Friend WithEvents LblNichtVorhanden As System.Windows.Forms.Label
    Friend WithEvents ChkVorgangNichtVorhanden As System.Windows.Forms.CheckBox
    Friend WithEvents ChkVorgangarchivNichtVorhanden As System.Windows.Forms.CheckBox
    Friend WithEvents ChkVersandNichtVorhanden As System.Windows.Forms.CheckBox
    Friend WithEvents ChkVersandArchivNichtVorhanden As System.Windows.Forms.CheckBox
    Friend WithEvents ChkOPNichtVorhanden As System.Windows.Forms.CheckBox
    Friend WithEvents ChkOPArchivNichtVorhanden As System.Windows.Forms.CheckBox
    Friend WithEvents TxtVorgabe As System.Windows.Forms.TextBox
    Friend WithEvents LblID As System.Windows.Forms.Label
    Friend WithEvents ChkVorgangNoCheck As System.Windows.Forms.CheckBox
    Friend WithEvents ChkVorgangArchivNoCheck As System.Windows.Forms.CheckBox
    Friend WithEvents ChkVersandNoCheck As System.Windows.Forms.CheckBox
    Friend WithEvents ChkVersandarchivNoCheck As System.Windows.Forms.CheckBox
    Friend WithEvents ChkOPNoCheck As System.Windows.Forms.CheckBox
    Friend WithEvents ChkOPArchivNoCheck As System.Windows.Forms.CheckBox
    Friend WithEvents LblNoCheck As System.Windows.Forms.Label
    Friend WithEvents LblUhrzeitVon As Label
    Friend WithEvents ComboUhrzeitVon As ComboBox
    Friend WithEvents LblUhrzeitBis As Label
#End Region
    ' Layout mit einer Zeile je Steuerelement (Neu setzt Name, Lage, Größe und Text).
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.Timer_VorschauDemoNr = New System.Windows.Forms.Timer(Me.components)
        Me.SuspendLayout()
        Me.RadBestellstatus = Neu(Of RadioButton)(Me, "RadBestellstatus", 10, 10, 110, 20, "Bestellstatus")
        Me.RadLieferstatus = Neu(Of RadioButton)(Me, "RadLieferstatus", 125, 10, 100, 20, "Lieferstatus")
        Me.RadBezahlstatus = Neu(Of RadioButton)(Me, "RadBezahlstatus", 230, 10, 110, 20, "Bezahlstatus")
        Me.LBoxStatus = Neu(Of ListBox)(Me, "LBoxStatus", 10, 40, 220, 300, "")
        Me.ChkStatusNever = Neu(Of CheckBox)(Me, "ChkStatusNever", 10, 345, 220, 20, "Diesen Status nie setzen")
        Me.ChkStatusFinal = Neu(Of CheckBox)(Me, "ChkStatusFinal", 10, 367, 220, 20, "Endstatus")
        Me.LblPrio = Neu(Of Label)(Me, "LblPrio", 10, 395, 80, 18, "Priorität")
        Me.TxtPrio = Neu(Of TextBox)(Me, "TxtPrio", 95, 392, 60, 20, "")
        Me.LblUhrzeitVon = Neu(Of Label)(Me, "LblUhrzeitVon", 10, 422, 80, 18, "Prüfen von")
        Me.ComboUhrzeitVon = Neu(Of ComboBox)(Me, "ComboUhrzeitVon", 95, 419, 60, 21, "")
        Me.LblUhrzeitBis = Neu(Of Label)(Me, "LblUhrzeitBis", 160, 422, 30, 18, "bis")
        Me.ComboUhrzeitBis = Neu(Of ComboBox)(Me, "ComboUhrzeitBis", 190, 419, 60, 21, "")
        For Stunde As Integer = 0 To 23
            Me.ComboUhrzeitVon.Items.Add(Stunde.ToString("00"))
            Me.ComboUhrzeitBis.Items.Add(Stunde.ToString("00"))
        Next
        Me.ChkTrackingIDUebertragen = Neu(Of CheckBox)(Me, "ChkTrackingIDUebertragen", 10, 448, 240, 20, "Tracking-ID übertragen")
        Me.CmdStatusAktualisieren = Neu(Of Button)(Me, "CmdStatusAktualisieren", 10, 474, 240, 25, "Status aus dem Shop neu einlesen")
        Me.LblBedingung = Neu(Of Label)(Me, "LblBedingung", 345, 40, 330, 18, "Bedingung")
        Me.LblNichtVorhanden = Neu(Of Label)(Me, "LblNichtVorhanden", 705, 40, 35, 18, "fehlt")
        Me.LblNoCheck = Neu(Of Label)(Me, "LblNoCheck", 740, 40, 35, 18, "aus")
        Me.LblVorschau = Neu(Of Label)(Me, "LblVorschau", 775, 40, 200, 18, "Vorschau")
        Me.LblVorgang = Neu(Of Label)(Me, "LblVorgang", 240, 63, 100, 18, "Vorgang")
        Me.TxtVorgang = Neu(Of TextBox)(Me, "TxtVorgang", 345, 60, 330, 22, "")
        Me.TxtVorgang.Tag = "FORMEL"
        Me.CmdVorgang = Neu(Of Button)(Me, "CmdVorgang", 680, 59, 24, 24, "fx")
        Me.ChkVorgangNichtVorhanden = Neu(Of CheckBox)(Me, "ChkVorgangNichtVorhanden", 715, 60, 20, 20, "")
        Me.ChkVorgangNoCheck = Neu(Of CheckBox)(Me, "ChkVorgangNoCheck", 750, 60, 20, 20, "")
        Me.TxtVorgangVorschau = Neu(Of TextBox)(Me, "TxtVorgangVorschau", 775, 60, 200, 20, "")
        Me.TxtVorgangVorschau.ReadOnly = True
        Me.LblVorgangArchiv = Neu(Of Label)(Me, "LblVorgangArchiv", 240, 91, 100, 18, "Vorgangarchiv")
        Me.TxtVorgangarchiv = Neu(Of TextBox)(Me, "TxtVorgangarchiv", 345, 88, 330, 22, "")
        Me.TxtVorgangarchiv.Tag = "FORMEL"
        Me.CmdVorgangarchiv = Neu(Of Button)(Me, "CmdVorgangarchiv", 680, 87, 24, 24, "fx")
        Me.ChkVorgangarchivNichtVorhanden = Neu(Of CheckBox)(Me, "ChkVorgangarchivNichtVorhanden", 715, 88, 20, 20, "")
        Me.ChkVorgangArchivNoCheck = Neu(Of CheckBox)(Me, "ChkVorgangArchivNoCheck", 750, 88, 20, 20, "")
        Me.TxtVorgangarchivVorschau = Neu(Of TextBox)(Me, "TxtVorgangarchivVorschau", 775, 88, 200, 20, "")
        Me.TxtVorgangarchivVorschau.ReadOnly = True
        Me.LblVersand = Neu(Of Label)(Me, "LblVersand", 240, 119, 100, 18, "Versand")
        Me.ComboVersand = Neu(Of PureComponents.EntrySet.Lists.MultiListDropDown)(Me, "ComboVersand", 345, 116, 330, 22, "")
        Me.ComboVersand.Tag = "FORMEL"
        Me.ChkVersandNichtVorhanden = Neu(Of CheckBox)(Me, "ChkVersandNichtVorhanden", 715, 116, 20, 20, "")
        Me.ChkVersandNoCheck = Neu(Of CheckBox)(Me, "ChkVersandNoCheck", 750, 116, 20, 20, "")
        Me.TxtVersandVorschau = Neu(Of TextBox)(Me, "TxtVersandVorschau", 775, 116, 200, 20, "")
        Me.TxtVersandVorschau.ReadOnly = True
        Me.LblVersandarchiv = Neu(Of Label)(Me, "LblVersandarchiv", 240, 147, 100, 18, "Versandarchiv")
        Me.ComboVersandarchiv = Neu(Of PureComponents.EntrySet.Lists.MultiListDropDown)(Me, "ComboVersandarchiv", 345, 144, 330, 22, "")
        Me.ComboVersandarchiv.Tag = "FORMEL"
        Me.ChkVersandArchivNichtVorhanden = Neu(Of CheckBox)(Me, "ChkVersandArchivNichtVorhanden", 715, 144, 20, 20, "")
        Me.ChkVersandarchivNoCheck = Neu(Of CheckBox)(Me, "ChkVersandarchivNoCheck", 750, 144, 20, 20, "")
        Me.TxtVersandArchivVorschau = Neu(Of TextBox)(Me, "TxtVersandArchivVorschau", 775, 144, 200, 20, "")
        Me.TxtVersandArchivVorschau.ReadOnly = True
        Me.LblOP = Neu(Of Label)(Me, "LblOP", 240, 175, 100, 18, "OP")
        Me.ComboOP = Neu(Of PureComponents.EntrySet.Lists.MultiListDropDown)(Me, "ComboOP", 345, 172, 330, 22, "")
        Me.ComboOP.Tag = "FORMEL"
        Me.ChkOPNichtVorhanden = Neu(Of CheckBox)(Me, "ChkOPNichtVorhanden", 715, 172, 20, 20, "")
        Me.ChkOPNoCheck = Neu(Of CheckBox)(Me, "ChkOPNoCheck", 750, 172, 20, 20, "")
        Me.TxtOPVorschau = Neu(Of TextBox)(Me, "TxtOPVorschau", 775, 172, 200, 20, "")
        Me.TxtOPVorschau.ReadOnly = True
        Me.LblOPArchiv = Neu(Of Label)(Me, "LblOPArchiv", 240, 203, 100, 18, "OP-Archiv")
        Me.ComboOPArchiv = Neu(Of PureComponents.EntrySet.Lists.MultiListDropDown)(Me, "ComboOPArchiv", 345, 200, 330, 22, "")
        Me.ComboOPArchiv.Tag = "FORMEL"
        Me.ChkOPArchivNichtVorhanden = Neu(Of CheckBox)(Me, "ChkOPArchivNichtVorhanden", 715, 200, 20, 20, "")
        Me.ChkOPArchivNoCheck = Neu(Of CheckBox)(Me, "ChkOPArchivNoCheck", 750, 200, 20, 20, "")
        Me.TxtOPArchivVorschau = Neu(Of TextBox)(Me, "TxtOPArchivVorschau", 775, 200, 200, 20, "")
        Me.TxtOPArchivVorschau.ReadOnly = True
        Me.LblGesamtbedingung = Neu(Of Label)(Me, "LblGesamtbedingung", 240, 235, 300, 18, "Gesamtbedingung")
        Me.TxtGesamtbedingung = Neu(Of TextBox)(Me, "TxtGesamtbedingung", 240, 253, 735, 60, "")
        Me.TxtGesamtbedingung.Multiline = True
        Me.TxtGesamtbedingung.ReadOnly = True
        Me.CmdRefreshGesamtbedingung = Neu(Of Button)(Me, "CmdRefreshGesamtbedingung", 240, 317, 220, 25, "Gesamtbedingung aktualisieren")
        Me.LblVorgabe = Neu(Of Label)(Me, "LblVorgabe", 240, 350, 300, 18, "Vorgabe")
        Me.TxtVorgabe = Neu(Of TextBox)(Me, "TxtVorgabe", 240, 368, 735, 70, "")
        Me.TxtVorgabe.Multiline = True
        Me.TxtVorgabe.ReadOnly = True
        Me.TxtVorgabe.ScrollBars = ScrollBars.Vertical
        Me.lblBPVorschauDemoOrderNr = Neu(Of Label)(Me, "lblBPVorschauDemoOrderNr", 240, 450, 150, 18, "Vorschau mit Bestellung")
        Me.ComboVorschauDemoNr = Neu(Of ComboBox)(Me, "ComboVorschauDemoNr", 395, 447, 300, 21, "")
        Me.CmdSearchID = Neu(Of Button)(Me, "CmdSearchID", 700, 445, 120, 25, "ID suchen")
        Me.LblID = Neu(Of Label)(Me, "LblID", 240, 478, 100, 18, "ID Wert")
        Me.AutoScroll = True
        Me.ClientSize = New System.Drawing.Size(990, 505)
        Me.Name = "FrmEinstSyncVorgangStatus"
        Me.Text = "Vorgang Status"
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
