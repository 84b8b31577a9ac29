' Stand-in for the PureComponents EntrySet MultiListDropDown (not available): only what the program uses.
' A drop-down field whose list shows the items with check boxes.
Namespace PureComponents.EntrySet.Lists

    Public Class MultiListItem
        Public Property AllowSelect As Boolean = True
        Public Property CheckState As CheckState
        Public Property Description As String
        Public Property Text As String
    End Class

    Public Class MultiListDropDownStyle
        Private ReadOnly Besitzer As Control

        Friend Sub New(Besitzer As Control)
            Me.Besitzer = Besitzer
        End Sub

        Public Property BackColor As Color
            Get
                Return Besitzer.BackColor
            End Get
            Set(value As Color)
                Besitzer.BackColor = value
            End Set
        End Property
    End Class

    ''' <summary>Feld mit Pfeil; ein Klick öffnet die Liste der Einträge zum An- und Abhaken, sie bleibt bis zum Klick daneben offen.</summary>
    Public Class MultiListDropDown
        Inherits Control

        Public ReadOnly Property Items As New List(Of MultiListItem)
        Public ReadOnly Property Style As MultiListDropDownStyle

        Public Sub New()
            SetStyle(ControlStyles.Selectable Or ControlStyles.ResizeRedraw Or ControlStyles.UserPaint Or ControlStyles.AllPaintingInWmPaint Or ControlStyles.OptimizedDoubleBuffer, True)
            BackColor = SystemColors.Window
            Style = New MultiListDropDownStyle(Me)
        End Sub

        Protected Overrides Sub OnMouseDown(e As MouseEventArgs)
            MyBase.OnMouseDown(e)
            Focus()
            Dim Liste As New ContextMenuStrip
            AddHandler Liste.Closing, Sub(s As Object, a As ToolStripDropDownClosingEventArgs) a.Cancel = a.CloseReason = ToolStripDropDownCloseReason.ItemClicked
            For Each Eintrag As MultiListItem In Items
                Dim Punkt As New ToolStripMenuItem(Eintrag.Text) With {.CheckOnClick = True, .Checked = Eintrag.CheckState = CheckState.Checked, .Enabled = Eintrag.AllowSelect, .ToolTipText = Eintrag.Description}
                AddHandler Punkt.CheckedChanged, Sub() Eintrag.CheckState = If(Punkt.Checked, CheckState.Checked, CheckState.Unchecked)
                Liste.Items.Add(Punkt)
            Next
            Liste.Show(Me, 0, Height)
        End Sub

        Protected Overrides Sub OnPaint(e As PaintEventArgs)
            Dim Knopf As Integer = SystemInformation.VerticalScrollBarWidth
            e.Graphics.Clear(If(Enabled, BackColor, SystemColors.Control))
            TextRenderer.DrawText(e.Graphics, Text, Font, New Rectangle(2, 0, Width - Knopf - 4, Height), If(Enabled, ForeColor, SystemColors.GrayText), TextFormatFlags.VerticalCenter Or TextFormatFlags.EndEllipsis)
            ControlPaint.DrawComboButton(e.Graphics, Width - Knopf - 1, 1, Knopf, Height - 2, If(Enabled, ButtonState.Normal, ButtonState.Inactive))
            ControlPaint.DrawBorder(e.Graphics, ClientRectangle, SystemColors.ControlDark, ButtonBorderStyle.Solid)
        End Sub

        Protected Overrides Sub OnTextChanged(e As EventArgs)
            Invalidate()
            MyBase.OnTextChanged(e)
        End Sub
    End Class

End Namespace
