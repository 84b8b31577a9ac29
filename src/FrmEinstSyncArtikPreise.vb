' Declares the controls and cleanup for a Windows Forms dialog whose layout is mostly parallel
' sets of text boxes and check boxes numbered 0 to 9, plus currency, identifier and option fields.
' The constructor builds the form through InitializeComponent, and Dispose releases the designer's
' component container before handing cleanup to the base form. Two private fields hold a single
' control and a list of controls for the class's other members.
Imports pcAs = PureComponents.ActionSet

Imports System.ComponentModel
Imports System.Threading

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class FrmEinstSyncArtikPreise
    Inherits System.Windows.Forms.Form

    Private components As System.ComponentModel.IContainer
    ''' <summary>
    ''' Each WithEvents field is Nothing until a control is assigned to it; assigning one attaches
    ''' any handlers declared with Handles for that field.
    ''' </summary>
    Friend WithEvents ChkLinked6 As System.Windows.Forms.CheckBox
    Friend WithEvents ChkLinked7 As System.Windows.Forms.CheckBox
    Friend WithEvents ChkLinked8 As System.Windows.Forms.CheckBox
    Friend WithEvents ChkLinked9 As System.Windows.Forms.CheckBox
    Friend WithEvents LblLinked As System.Windows.Forms.Label
    ''' <summary>
    ''' The suffixes 0 to 9 pair this column row by row with the other numbered columns below, so a
    ''' number refers to the same row in each set.
    ''' </summary>
    Friend WithEvents TxtStaffelpreisnetto0 As System.Windows.Forms.TextBox
    Friend WithEvents TxtStaffelpreisnetto1 As System.Windows.Forms.TextBox
    Friend WithEvents TxtStaffelpreisnetto2 As System.Windows.Forms.TextBox
    Friend WithEvents TxtStaffelpreisnetto3 As System.Windows.Forms.TextBox
    Friend WithEvents TxtStaffelpreisnetto4 As System.Windows.Forms.TextBox
    Friend WithEvents TxtStaffelpreisnetto5 As System.Windows.Forms.TextBox
    Friend WithEvents TxtStaffelpreisnetto6 As System.Windows.Forms.TextBox
    Friend WithEvents TxtStaffelpreisnetto7 As System.Windows.Forms.TextBox
    Friend WithEvents TxtStaffelpreisnetto8 As System.Windows.Forms.TextBox
    Friend WithEvents TxtStaffelpreisnetto9 As System.Windows.Forms.TextBox
    Friend WithEvents LblPreisnetto As System.Windows.Forms.Label
    Friend WithEvents LblWährung As System.Windows.Forms.Label
    ''' <summary>
    ''' The currency combo box, the panel and the currency text box are separate fields, so each can
    ''' be read or shown on its own.
    ''' </summary>
    Friend WithEvents ComboWaehrung As System.Windows.Forms.ComboBox
    Friend WithEvents PanelWährung As System.Windows.Forms.Panel
    Friend WithEvents TxtWaehrung As System.Windows.Forms.TextBox
    Friend WithEvents TxtUsedIdentifiers As System.Windows.Forms.TextBox
    Friend WithEvents LblID As System.Windows.Forms.Label
    Friend WithEvents ChkNeverUsePriceRules As System.Windows.Forms.CheckBox
    Friend WithEvents ComboBPVorschauDemoArtikelNr As System.Windows.Forms.ComboBox
    Friend WithEvents LblUVPbrutto As System.Windows.Forms.Label
    ''' <summary>
    ''' Ten text boxes, one per numbered row, matching the TxtStaffelpreisnetto and TxtUVPnetto
    ''' sets.
    ''' </summary>
    Friend WithEvents TxtUVPbrutto0 As System.Windows.Forms.TextBox
    Friend WithEvents TxtUVPbrutto1 As System.Windows.Forms.TextBox
    Friend WithEvents TxtUVPbrutto2 As System.Windows.Forms.TextBox
    Friend WithEvents TxtUVPbrutto3 As System.Windows.Forms.TextBox
    Friend WithEvents TxtUVPbrutto4 As System.Windows.Forms.TextBox
    Friend WithEvents TxtUVPbrutto5 As System.Windows.Forms.TextBox
    Friend WithEvents TxtUVPbrutto6 As System.Windows.Forms.TextBox
    Friend WithEvents TxtUVPbrutto7 As System.Windows.Forms.TextBox
    Friend WithEvents TxtUVPbrutto8 As System.Windows.Forms.TextBox
    Friend WithEvents TxtUVPbrutto9 As System.Windows.Forms.TextBox
    ''' <summary>
    ''' One check box per numbered row, sitting beside the text box columns with the same suffix.
    ''' </summary>
    Friend WithEvents ChkUVPLinked0 As System.Windows.Forms.CheckBox
    Friend WithEvents ChkUVPLinked1 As System.Windows.Forms.CheckBox
    Friend WithEvents ChkUVPLinked2 As System.Windows.Forms.CheckBox
    Friend WithEvents ChkUVPLinked3 As System.Windows.Forms.CheckBox
    Friend WithEvents ChkUVPLinked4 As System.Windows.Forms.CheckBox
    Friend WithEvents ChkUVPLinked5 As System.Windows.Forms.CheckBox
    Friend WithEvents ChkUVPLinked6 As System.Windows.Forms.CheckBox
    Friend WithEvents ChkUVPLinked7 As System.Windows.Forms.CheckBox
    Friend WithEvents ChkUVPLinked8 As System.Windows.Forms.CheckBox
    Friend WithEvents ChkUVPLinked9 As System.Windows.Forms.CheckBox
    Friend WithEvents LblUVPLinked As System.Windows.Forms.Label
    Friend WithEvents LblUVPnetto As System.Windows.Forms.Label
    Friend WithEvents TxtUVPnetto0 As System.Windows.Forms.TextBox
    Friend WithEvents TxtUVPnetto1 As System.Windows.Forms.TextBox
    Friend WithEvents TxtUVPnetto2 As System.Windows.Forms.TextBox
    Friend WithEvents TxtUVPnetto3 As System.Windows.Forms.TextBox
    Friend WithEvents TxtUVPnetto4 As System.Windows.Forms.TextBox
    Friend WithEvents TxtUVPnetto5 As System.Windows.Forms.TextBox
    Friend WithEvents TxtUVPnetto6 As System.Windows.Forms.TextBox
    Friend WithEvents TxtUVPnetto7 As System.Windows.Forms.TextBox
    Friend WithEvents TxtUVPnetto8 As System.Windows.Forms.TextBox
    Friend WithEvents TxtUVPnetto9 As System.Windows.Forms.TextBox

    ''' <summary>
    ''' Holds one control reference for the rest of the class; it stays Nothing until some member
    ''' assigns it.
    ''' </summary>
    Private AktuellesControl As Control
    ''' <summary>
    ''' Untyped ArrayList, so items come back as Object and need a cast before use as controls.
    ''' </summary>
    Private AlleControls As ArrayList

    ''' <summary>
    ''' Anything that reads the control fields must run after InitializeComponent, since they are
    ''' not created before that call.
    ''' </summary>
    Public Sub New()

        ' Dieser Aufruf ist für den Designer erforderlich.
        InitializeComponent()

    End Sub

    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            ' Components are released only when disposing is True; on the finalizer path (False)
            ' other managed objects may already be gone. components is Nothing if the designer
            ' added no components to it.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            ' Inside Finally, so the base form still releases its handle and child controls even
            ' if disposing the container throws.
            MyBase.Dispose(disposing)
        End Try
    End Sub

End Class
