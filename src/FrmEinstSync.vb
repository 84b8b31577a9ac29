' Holds the designer half of a settings form: its controls as WithEvents fields, a few private
' state fields, a constructor that runs InitializeComponent, and a Dispose override that releases
' the component container before the base form cleans up.
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Public Class FrmEinstSync
    Inherits System.Windows.Forms.Form

    'Wird vom Windows Form-Designer benötigt.
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' WithEvents lets any method of this partial class bind to these controls' events with a
    ''' Handles clause.
    ''' </summary>
    Friend WithEvents PanelOben As Panel
    Friend WithEvents DGVFelder As PureComponents.EntrySet.Lists.LightGrid
    Friend WithEvents ChkFeldNoUpdate As PureComponents.EntrySet.Controls.CheckBox
    Friend WithEvents TxtFeldzuweisung As TextBox
    Friend WithEvents ChkHTML_Schriftart As PureComponents.EntrySet.Controls.CheckBox
    Friend WithEvents ChkHTML As PureComponents.EntrySet.Controls.CheckBox
    Friend WithEvents Chkinaktiv As PureComponents.EntrySet.Controls.CheckBox
    Friend WithEvents LblZielTabelle As Label
    Friend WithEvents LblFeldTyp As Label
    Friend WithEvents LblFeldname As Label
    Friend WithEvents LblID As Label
    Friend WithEvents LblFeldbeschreibung As Label
    Friend WithEvents CmdLoadDefaultLayout As PureComponents.EntrySet.Controls.CommandButton
    Friend WithEvents ChkGesperrt As PureComponents.EntrySet.Controls.CheckBox
    Friend WithEvents LblPossibleValues As Label
    Friend WithEvents Timer_VorschauDemoNr As Timer
    Friend WithEvents CmdVorgabe As Button
    Friend WithEvents CmdLL_FX As Button
    Friend WithEvents LblVorschau As Label
    Friend WithEvents LblVorschauDemoNr As Label
    Friend WithEvents CmdVorgabeUebernehmen As Button
    Friend WithEvents CmdVorgabeClose As Button
    Friend WithEvents CmdRelations As Button
    Friend WithEvents LblPlausibilitätsprüfung As Label
    Friend WithEvents TxtVorgabe As TextBox
    Friend WithEvents CmdFeldListeAktualisieren As Button
    Friend WithEvents CmdCheckAllForErrors As Button
    Friend WithEvents CmdAssistent As Button
    Friend WithEvents CmdMagic As Button
    Friend WithEvents CmdSearchID As Button
    Friend WithEvents ComboVorschauDemoNr As ComboBox
    Friend WithEvents LblKeineEinstellungenNotwendig As Label

    ''' <summary>
    ''' Created together with the form, so it is never Nothing; its keys and values are untyped
    ''' Object.
    ''' </summary>
    Private HashSpaltenindex As Hashtable = New Hashtable
    ''' <summary>
    ''' These Boolean flags start out False on each new form.
    ''' </summary>
    Private LupenFeldercheck As Boolean
    Private ZelleGeklickt As Boolean
    Private Strg_C_gedrückt As Boolean

    ''' <summary>
    ''' InitializeComponent must run before the WithEvents fields are used, or they are still
    ''' Nothing.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    'Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The Finally makes sure the base Form disposal still runs if disposing the container
        ' throws.
        Try
            ' Only an explicit Dispose (disposing True) releases the container, and only when it
            ' was created.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub
End Class
