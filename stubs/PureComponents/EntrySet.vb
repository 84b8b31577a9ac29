' Stand-in for the PureComponents EntrySet control library (not available): only what the program uses.
' The controls derive from the matching Windows Forms controls; the style classes only hold what the designers set.
Imports System.ComponentModel

Namespace PureComponents.EntrySet

    ''' <summary>Nimmt den Laufzeit-Lizenzschlüssel entgegen; er wird nicht geprüft.</summary>
    Public Class Licensing
        Public Shared Property RunTimeLicenseKey As String
    End Class

    Public Enum FillStyle
        FadeHorizontal
    End Enum

    Public Class MarkStyle
    End Class

    Public Class Mark
        Public Property Style As New MarkStyle
    End Class

End Namespace

Namespace PureComponents.EntrySet.Controls

    Public Class ScreenTip
        Public Property Active As Boolean
        Public Property BackColor As Color
        Public Property BorderColor As Color
        Public Property FadeColor As Color
        Public Property FillStyle As FillStyle
        Public Property Font As Font
        Public Property ForeColor As Color
        Public Property Image As Image
        Public Property Text As String
    End Class

    Public Class StickyLabel
    End Class

    Public Class ButtonBase
        Inherits System.Windows.Forms.Button
    End Class

    <Serializable>
    Public Class CommandButtonItem
        Public Property Text As String
    End Class

    Public Class CommandButtonItemStyle
    End Class

    Public Class CommandButtonMenuStyle
        Public Property ItemStyle As New CommandButtonItemStyle
    End Class

    Public Class CommandButtonStyle
        Public Property Font As Font
        Public Property MenuStyle As New CommandButtonMenuStyle
    End Class

    ''' <summary>Schaltfläche; mit Items zeigt der Pfeil rechts ein Menü, dessen Wahl den Text der Schaltfläche setzt.</summary>
    Public Class CommandButton
        Inherits ButtonBase
        Implements ISupportInitialize

        Private Const PfeilBreite As Integer = 14
        Public Property Description As String
        Public ReadOnly Property Items As New List(Of CommandButtonItem)
        Public Property Style As New CommandButtonStyle

        Protected Overrides Sub OnMouseUp(mevent As MouseEventArgs)
            If Items.Count > 0 AndAlso mevent.X >= Width - PfeilBreite Then
                Dim Menue As New ContextMenuStrip
                For Each Eintrag As CommandButtonItem In Items
                    Menue.Items.Add(Eintrag.Text, Nothing, Sub() Text = Eintrag.Text)
                Next
                Menue.Show(Me, 0, Height)
                Return
            End If
            MyBase.OnMouseUp(mevent)
        End Sub

        Protected Overrides Sub OnPaint(pevent As PaintEventArgs)
            MyBase.OnPaint(pevent)
            If Items.Count = 0 Then Return
            Dim x As Integer = Width - PfeilBreite \ 2 - 3, y As Integer = Height \ 2 - 1
            pevent.Graphics.FillPolygon(SystemBrushes.ControlText, {New Point(x - 3, y), New Point(x + 4, y), New Point(x, y + 4)})
        End Sub

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub
    End Class

    Public Class CheckSignStyle
    End Class

    Public Class CheckBoxLabelStyle
        Public Property Font As Font
    End Class

    Public Class CheckBoxStyle
        Public Property CheckStyle As New CheckSignStyle
        Public Property LabelStyle As New CheckBoxLabelStyle
    End Class

    Public Class CheckBox
        Inherits System.Windows.Forms.CheckBox
        Public Property Description As String
        Public Property Style As New CheckBoxStyle
    End Class

    Public Class ControlProgressStyle
        Public Property BackColor As Color
        Public Property FadeColor As Color
    End Class

    Public Class ComboBoxStyleListItem
    End Class

    Public Class ComboBoxStyleList
        Public Property ItemStyle As New ComboBoxStyleListItem
    End Class

    ''' <summary>Stil eines ComboBox; BackColor färbt das Feld, Transparent gibt ihm die Vorgabefarbe zurück.</summary>
    Public Class ComboBoxStyle
        Friend Besitzer As Control
        Private _BackColor As Color
        Public Property ListStyle As New ComboBoxStyleList
        Public Property ProgressStyle As New ControlProgressStyle

        Public Property BackColor As Color
            Get
                Return _BackColor
            End Get
            Set(value As Color)
                _BackColor = value
                If Besitzer Is Nothing Then Return
                If value.A < 255 Then Besitzer.ResetBackColor() Else Besitzer.BackColor = value
            End Set
        End Property
    End Class

    Public Class ComboBox
        Inherits System.Windows.Forms.ComboBox
        Implements ISupportInitialize

        Private _Style As ComboBoxStyle
        Public Property Description As String
        Public Property LeftMark As New Mark
        Public Property RightMark As New Mark
        ''' <summary>Schreibgeschützt: Eintippen ist gesperrt, die Auswahl aus der Liste nicht.</summary>
        Public Property [ReadOnly] As Boolean
        Public Property ScreenTip As New ScreenTip
        Public Property StickyLabel As New StickyLabel

        Public Sub New()
            Style = New ComboBoxStyle
        End Sub

        Public Property DropDownVisibleItems As Integer
            Get
                Return MaxDropDownItems
            End Get
            Set(value As Integer)
                MaxDropDownItems = value
            End Set
        End Property

        Public Property Style As ComboBoxStyle
            Get
                Return _Style
            End Get
            Set(value As ComboBoxStyle)
                _Style = value
                _Style.Besitzer = Me
            End Set
        End Property

        Protected Overrides Sub OnKeyPress(e As KeyPressEventArgs)
            If [ReadOnly] Then e.Handled = True
            MyBase.OnKeyPress(e)
        End Sub

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub
    End Class

    ''' <summary>Hinterlegt das Eingabefeld, das den Fokus hat, mit FocusBackColor.</summary>
    Public Class ControlHighlight
        Inherits Component
        Implements ISupportInitialize

        Private ReadOnly Farben As New Dictionary(Of Control, Color)
        Public Property DescriptionControl As Control
        Public Property FocusBackColor As Color
        Public Property HostingForm As Form

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
            If HostingForm IsNot Nothing Then Anmelden(HostingForm)
        End Sub

        Private Sub Anmelden(Behaelter As Control)
            For Each Ctl As Control In Behaelter.Controls
                If TypeOf Ctl Is TextBoxBase OrElse TypeOf Ctl Is System.Windows.Forms.ComboBox OrElse TypeOf Ctl Is NumericUpDown Then
                    AddHandler Ctl.Enter, AddressOf Betreten
                    AddHandler Ctl.Leave, AddressOf Verlassen
                End If
                Anmelden(Ctl)
            Next
        End Sub

        Private Sub Betreten(sender As Object, e As EventArgs)
            Dim Ctl As Control = CType(sender, Control)
            Farben(Ctl) = Ctl.BackColor
            Ctl.BackColor = FocusBackColor
        End Sub

        Private Sub Verlassen(sender As Object, e As EventArgs)
            Dim Ctl As Control = CType(sender, Control)
            Dim Farbe As Color
            ' Hat das Programm die Farbe inzwischen selbst gesetzt, bleibt sie.
            If Farben.TryGetValue(Ctl, Farbe) AndAlso Ctl.BackColor = FocusBackColor Then Ctl.BackColor = Farbe
            Farben.Remove(Ctl)
        End Sub
    End Class

    Public Enum DividerOrientation
        Vertical = 0
        Horizontal = 1
    End Enum

    Public Enum DividerFading
        None = 0
    End Enum

    Public Class DividerStyle
        Public Property Fading As DividerFading
        Public Property LineColor As Color = SystemColors.ControlDark
        Public Property Size As Integer = 1
    End Class

    ''' <summary>Trennlinie, waagrecht oder senkrecht durch die Mitte des Controls.</summary>
    Public Class Divider
        Inherits Control

        Private _Orientation As DividerOrientation = DividerOrientation.Horizontal
        Public Property Style As New DividerStyle

        Public Sub New()
            SetStyle(ControlStyles.SupportsTransparentBackColor Or ControlStyles.ResizeRedraw, True)
        End Sub

        Public Property Orientation As DividerOrientation
            Get
                Return _Orientation
            End Get
            Set(value As DividerOrientation)
                _Orientation = value
                Invalidate()
            End Set
        End Property

        Protected Overrides Sub OnPaint(e As PaintEventArgs)
            MyBase.OnPaint(e)
            Dim Dicke As Integer = Math.Max(1, Style.Size)
            Using Pinsel As New SolidBrush(Style.LineColor)
                If Orientation = DividerOrientation.Horizontal Then
                    e.Graphics.FillRectangle(Pinsel, 0, (Height - Dicke) \ 2, Width, Dicke)
                Else
                    e.Graphics.FillRectangle(Pinsel, (Width - Dicke) \ 2, 0, Dicke, Height)
                End If
            End Using
        End Sub
    End Class

    Public Class EditBox
        Inherits TextBox
        Public Property ScreenTip As New ScreenTip
    End Class

    Public Class GroupBoxHeaderStyle
    End Class

    Public Class GroupBoxStyle
        Public Property Font As Font
        Public Property HeaderStyle As New GroupBoxHeaderStyle
    End Class

    Public Class GroupBox
        Inherits System.Windows.Forms.GroupBox
        Public Property Style As New GroupBoxStyle
    End Class

    Public Class LabelStyle
        Public Property Font As Font
    End Class

    Public Class Label
        Inherits System.Windows.Forms.Label
        Implements ISupportInitialize

        Public Property Style As New LabelStyle

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub
    End Class

    Public Enum SystemProgressBarOrientation
        Horizontal = 0
        Vertical = 1
    End Enum

    Public Class SystemProgressBar
        Inherits ProgressBar

        Private Const PBS_VERTICAL As Integer = &H4
        Private _Orientation As SystemProgressBarOrientation

        Public Sub New()
            SetStyle(ControlStyles.SupportsTransparentBackColor, True)
        End Sub

        Public Property Orientation As SystemProgressBarOrientation
            Get
                Return _Orientation
            End Get
            Set(value As SystemProgressBarOrientation)
                _Orientation = value
                If IsHandleCreated Then RecreateHandle()
            End Set
        End Property

        Protected Overrides ReadOnly Property CreateParams As CreateParams
            Get
                Dim Parameter As CreateParams = MyBase.CreateParams
                If _Orientation = SystemProgressBarOrientation.Vertical Then Parameter.Style = Parameter.Style Or PBS_VERTICAL
                Return Parameter
            End Get
        End Property
    End Class

    Public Class TabButtonStyle
    End Class

    Public Class TabControlStyle
        Public Property BackColor As Color
        Public Property TabButtonStyle As New TabButtonStyle
    End Class

    Public Class TabPage
        Inherits System.Windows.Forms.TabPage
        Public Property Style As New TabControlStyle
    End Class

    Public Class TabControl
        Inherits System.Windows.Forms.TabControl
        Implements ISupportInitialize

        Public Property Style As New TabControlStyle

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub
        Public ReadOnly Property Pages As PageCollection

        Public Sub New()
            Pages = New PageCollection(Me)
        End Sub

        ''' <summary>Seitenliste; eine Seite, die schon im TabControl steht, wird nicht ein zweites Mal angehängt.</summary>
        Public Class PageCollection
            Private ReadOnly Besitzer As TabControl

            Friend Sub New(Besitzer As TabControl)
                Me.Besitzer = Besitzer
            End Sub

            Public Sub AddRange(Seiten As TabPage())
                For Each Seite As TabPage In Seiten
                    If Not Besitzer.TabPages.Contains(Seite) Then Besitzer.TabPages.Add(Seite)
                Next
            End Sub
        End Class
    End Class

End Namespace
