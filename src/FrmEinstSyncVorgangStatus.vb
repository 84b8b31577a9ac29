' Partial Windows Forms form that declares its controls as WithEvents fields, so Handles clauses
' can bind to their events, and reads two program parameters as uppercase strings whenever an
' instance is created. Dispose releases the components container before the base form.
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class FrmEinstSyncVorgangStatus
    Inherits System.Windows.Forms.Form

    'Wird vom Windows Form-Designer benötigt.
    Private components As System.ComponentModel.IContainer

    Friend WithEvents ComboUhrzeitBis As System.Windows.Forms.ComboBox
    Friend WithEvents ComboVersand As PureComponents.EntrySet.Lists.MultiListDropDown
    Friend WithEvents ComboVersandarchiv As PureComponents.EntrySet.Lists.MultiListDropDown
    Friend WithEvents TxtPrio As System.Windows.Forms.TextBox
    Friend WithEvents LblPrio As System.Windows.Forms.Label
    Friend WithEvents ComboOP As PureComponents.EntrySet.Lists.MultiListDropDown
    Friend WithEvents ComboOPArchiv As PureComponents.EntrySet.Lists.MultiListDropDown
    Friend WithEvents CmdRefreshGesamtbedingung As System.Windows.Forms.Button
    Friend WithEvents CmdStatusAktualisieren As System.Windows.Forms.Button
    Friend WithEvents LblVorgabe As System.Windows.Forms.Label
    Friend WithEvents ComboVorschauDemoNr As System.Windows.Forms.ComboBox
    Friend WithEvents ChkTrackingIDUebertragen As System.Windows.Forms.CheckBox

    Private AktuellesControl As System.Windows.Forms.Control
    Private AlleControls As ArrayList
    ''' <summary>
    ''' Field initializers run before the constructor body, so this parameter lookup happens before
    ''' InitializeComponent, and the value is stored in uppercase.
    ''' </summary>
    Private BPVorgang_WSHOPIDFeld As String = mdlFBDatenbank.FBGetProgrammParameter("BPVorgang_WSHOPIDFeld", mdlFBDatenbank.FBProgramParameterType.STRING, "APPPARAMETER", Nothing).ToString.ToUpper
    ''' <summary>
    ''' Read the same way as BPVorgang_WSHOPIDFeld, under its own parameter name.
    ''' </summary>
    Private BPVorgang_WSHOPIDIndex As String = mdlFBDatenbank.FBGetProgrammParameter("BPVorgang_WSHOPIDIndex", mdlFBDatenbank.FBProgramParameterType.STRING, "APPPARAMETER", Nothing).ToString.ToUpper

    Public Sub New()
        InitializeComponent()
    End Sub

    'Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            ' Components stays Nothing when no component needed a container, hence the check; it
            ' is released only when disposing is True.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            ' Placed in Finally so the base form is disposed even if releasing the components
            ' throws.
            MyBase.Dispose(disposing)
        End Try
    End Sub
End Class
