' Stand-in for the PureComponents EntrySet VisualExtender (not available): only what the program uses.
' The extender and its style classes hold what the designer sets; they draw nothing.
Imports System.ComponentModel

Namespace PureComponents.EntrySet.Extenders.VisualExtender

    Public Enum StyleSource
        Theme
    End Enum

    Public Enum TitleStripAlignment
        Left
    End Enum

    Public Class ImageStyle
    End Class

    Public Class WatermarkStyle
        Public Property Font As Font
    End Class

    Public Class BackgroundStyle
        Public Property BackColor As Color
        Public Property BorderColor As Color
        Public Property FadeColor As Color
        Public Property ImageStyle As New ImageStyle
        Public Property WatermarkStyle As New WatermarkStyle
    End Class

    Public Class Background
        Public Property Visible As Boolean
    End Class

    Public Class Backgrounds
        Public Property Style As New BackgroundStyle
        Public Property Visible As Boolean
    End Class

    Public Class CaptionControlStyle
    End Class

    Public Class CaptionStyle
        Public Property DefaultStyle As New CaptionControlStyle
        Public Property DisabledStyle As New CaptionControlStyle
        Public Property FocusStyle As New CaptionControlStyle
        Public Property HoverStyle As New CaptionControlStyle
    End Class

    Public Class Caption
        Public Property Description As String
        Public Property Text As String
        Public Property Underline As Boolean
        Public Property VisibleCaption As Boolean
        Public Property VisibleShape As Boolean
    End Class

    Public Class Captions
        Public Property Style As New CaptionStyle
        Public Property VisibleCaption As Boolean
        Public Property VisibleShape As Boolean
    End Class

    Public Class Flag
        Public Property Visible As Boolean
    End Class

    Public Class HyperlinkStyle
    End Class

    Public Class Hyperlink
        Public Property Visible As Boolean
    End Class

    Public Class Hyperlinks
        Public Property Style As New HyperlinkStyle
        Public Property Visible As Boolean
    End Class

    Public Class RequiredSignStyle
    End Class

    Public Class RequiredSign
        Public Property Visible As Boolean
    End Class

    Public Class RequiredSigns
        Public Property Style As New RequiredSignStyle
        Public Property Visible As Boolean
    End Class

    Public Class Shadow
        Public Property Visible As Boolean
    End Class

    Public Class Theme
        Public Property BackColor As Color
        Public Property Brightness As Integer
        Public Property ForeColor As Color
        Public Property SelectionColor As Color
    End Class

    Public Class TitleStrip
        Public Property Alignment As TitleStripAlignment
        Public Property BackColor As Color
        Public Property FadeColor As Color
        Public Property FillStyle As FillStyle
        Public Property Size As Integer
    End Class

    Public Class TitleStyle
        Public Property Alignment As ContentAlignment
        Public Property BackColor As Color
        Public Property FadeColor As Color
        Public Property FillStyle As FillStyle
        Public Property SubtitleColor As Color
        Public Property TitleColor As Color
        Public Property TitleStrip As New TitleStrip
    End Class

    Public Class Title
        Public Property SubtitleText As String
        Public Property TitleText As String
        Public Property VisibleTitleStrip As Boolean
    End Class

    Public Class Titles
        Public Property Style As New TitleStyle
        Public Property Visible As Boolean
    End Class

    Public Class VisualExtender
        Inherits Component
        Implements ISupportInitialize

        Public Property Backgrounds As New Backgrounds
        Public Property Captions As New Captions
        Public Property HostingForm As Form
        Public Property Hyperlinks As New Hyperlinks
        Public Property RequiredSigns As New RequiredSigns
        Public Property [Shadows] As New Shadow
        Public Property Theme As New Theme
        Public Property Titles As New Titles

        Public Sub New(Container As IContainer)
            Container.Add(Me)
        End Sub

        Public Sub SetBackground(Ctl As Control, Wert As Background)
        End Sub

        Public Sub SetCaption(Ctl As Control, Wert As Caption)
        End Sub

        Public Sub SetFlag(Ctl As Control, Wert As Flag)
        End Sub

        Public Sub SetHyperlink(Ctl As Control, Wert As Hyperlink)
        End Sub

        Public Sub SetRequiredSign(Ctl As Control, Wert As RequiredSign)
        End Sub

        Public Sub SetShadow(Ctl As Control, Wert As Shadow)
        End Sub

        Public Sub SetStyleSource(Ctl As Control, Wert As StyleSource)
        End Sub

        Public Sub SetTitle(Ctl As Control, Wert As Title)
        End Sub

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub
    End Class

End Namespace
