' Partial form class declaring the designer-built controls as fields: header label, status strip
' labels, grid text columns, a timer and five background workers. It adds interval counters, two
' last-run timestamps and a string field. The constructor only builds the controls, and Dispose
' frees the designer's component container before the base form.
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class FrmAbgleich
    Inherits System.Windows.Forms.Form

    'Wird vom Windows Form-Designer benötigt.
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' WithEvents lets handlers attach to these controls through Handles clauses.
    ''' </summary>
    Friend WithEvents LblDGVUp_Header As Label
    Friend WithEvents Statusleiste_Shopwareversion As ToolStripStatusLabel
    Friend WithEvents Statusleiste_Trenner1 As ToolStripStatusLabel
    Friend WithEvents Statusleiste_Programmversion As ToolStripStatusLabel
    Friend WithEvents DataGridViewTextBoxColumn4 As DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn5 As DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn6 As DataGridViewTextBoxColumn
    Friend WithEvents Statusleiste_Trenner2 As ToolStripStatusLabel
    Friend WithEvents BGWStatusUpload As System.ComponentModel.BackgroundWorker
    Friend WithEvents TimerAbgleich As Timer
    Friend WithEvents Statusleiste_Uhrzeit As ToolStripStatusLabel
    Friend WithEvents BGWUP_LagerUndUmsatz As System.ComponentModel.BackgroundWorker
    Friend WithEvents BGWUP_Adresse As System.ComponentModel.BackgroundWorker
    Friend WithEvents BGWUP_DokUpload As System.ComponentModel.BackgroundWorker
    Friend WithEvents BGWUP_IndivPreise As System.ComponentModel.BackgroundWorker

    'Intervallzähler
    Private Intervallupload As Integer
    Private IntervallDownload As Integer
    'Uhrzeit letzter Abgleich
    Private AbgleichUhrzeitUpload As DateTime = Convert.ToDateTime("01.01.1900 00:00:00")
    Private AbgleichUhrzeitDownload As DateTime = Convert.ToDateTime("01.01.1900 00:00:00")

    'Programmschließen
    Private UHRZEITPROGRAMMBEENDEN As String = ""

    ''' <summary>
    ''' InitializeComponent must run before any control field is used, since it creates them.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    'Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            ' AndAlso skips the container when it was never created or when called without
            ' disposing.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            ' The Finally block still disposes the base form if disposing the container throws.
            MyBase.Dispose(disposing)
        End Try
    End Sub

End Class
