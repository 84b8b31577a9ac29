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
End Class
