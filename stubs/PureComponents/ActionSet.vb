' Stand-in for the PureComponents ActionSet library (not available): only what the program uses.
' OutlookNavigator shows one header per group; the open group's control fills the space below its header.
Imports System.ComponentModel

Namespace PureComponents.ActionSet

    ''' <summary>Nimmt den Laufzeit-Lizenzschlüssel entgegen; er wird nicht geprüft.</summary>
    Public Class Licensing
        Public Shared Property RunTimeLicenseKey As String
    End Class

End Namespace

Namespace PureComponents.ActionSet.Controls

    Public Class ActionScreenTip
    End Class

End Namespace

Namespace PureComponents.ActionSet.Navigators.Items

    Public Class NavigatorControlGroup
        Inherits Component

        Friend Navigator As OutlookNavigator
        Friend ReadOnly Kopf As New Button With {.TextImageRelation = TextImageRelation.ImageBeforeText, .TextAlign = ContentAlignment.MiddleLeft, .ImageAlign = ContentAlignment.MiddleLeft}
        Private _Control As Control
        Private _Expanded As Boolean
        Public Property ScreenTip As ActionSet.Controls.ActionScreenTip

        Public Sub New()
            AddHandler Kopf.Click, Sub() Navigator?.Gruppe_Geklickt(Me)
        End Sub

        Public Property Text As String
            Get
                Return Kopf.Text
            End Get
            Set(value As String)
                Kopf.Text = value
            End Set
        End Property

        Public Property Image As Image
            Get
                Return Kopf.Image
            End Get
            Set(value As Image)
                Kopf.Image = value
            End Set
        End Property

        Public Property Control As Control
            Get
                Return _Control
            End Get
            Set(value As Control)
                _Control = value
                Navigator?.Anordnen()
            End Set
        End Property

        ''' <summary>Offen ist im Navigator immer nur eine Gruppe.</summary>
        Public Property Expanded As Boolean
            Get
                Return _Expanded
            End Get
            Set(value As Boolean)
                If value AndAlso Navigator IsNot Nothing Then
                    For Each Gruppe As NavigatorControlGroup In Navigator.Groups
                        Gruppe._Expanded = False
                    Next
                End If
                _Expanded = value
                Navigator?.Anordnen()
            End Set
        End Property
    End Class

End Namespace

Namespace PureComponents.ActionSet.Navigators

    Public Class GroupEventArgs
        Inherits EventArgs
    End Class

    Public Class OutlookNavigator
        Inherits Control
        Implements ISupportInitialize

        Private Const KopfHoehe As Integer = 30
        Public Event GroupClick(sender As Object, e As GroupEventArgs)
        Public ReadOnly Property Groups As NavigatorGroupCollection
        Public Property AllowAnimations As Boolean
        Public Property Maximalized As Boolean
        Public Property NavigatorMinimalizable As Boolean
        Public Property VisibleGroupCount As Integer

        Public Sub New()
            Groups = New NavigatorGroupCollection(Me)
        End Sub

        Public ReadOnly Property ExpandedGroup As Items.NavigatorControlGroup
            Get
                Return Groups.FirstOrDefault(Function(Gruppe) Gruppe.Expanded)
            End Get
        End Property

        Friend Sub Gruppe_Geklickt(Gruppe As Items.NavigatorControlGroup)
            Gruppe.Expanded = True
            RaiseEvent GroupClick(Me, New GroupEventArgs)
        End Sub

        ''' <summary>Köpfe untereinander; unter dem Kopf der offenen Gruppe steht ihr Control im verbleibenden Platz.</summary>
        Friend Sub Anordnen()
            Dim Offen As Items.NavigatorControlGroup = ExpandedGroup
            Dim Rest As Integer = Math.Max(0, ClientSize.Height - Groups.Count * KopfHoehe)
            Dim y As Integer = 0
            For Each Gruppe As Items.NavigatorControlGroup In Groups
                If Gruppe.Kopf.Parent IsNot Me Then Controls.Add(Gruppe.Kopf)
                Gruppe.Kopf.SetBounds(0, y, ClientSize.Width, KopfHoehe)
                y += KopfHoehe
                If Gruppe.Control Is Nothing Then Continue For
                If Gruppe.Control.Parent IsNot Me Then Gruppe.Control.Dock = DockStyle.None : Controls.Add(Gruppe.Control)
                Gruppe.Control.Visible = Gruppe Is Offen
                If Gruppe Is Offen Then
                    Gruppe.Control.SetBounds(0, y, ClientSize.Width, Rest)
                    y += Rest
                End If
            Next
        End Sub

        Protected Overrides Sub OnResize(e As EventArgs)
            MyBase.OnResize(e)
            Anordnen()
        End Sub

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
            Anordnen()
        End Sub

        Public Class NavigatorGroupCollection
            Inherits System.Collections.ObjectModel.Collection(Of Global.PureComponents.ActionSet.Navigators.Items.NavigatorControlGroup)

            Private ReadOnly Besitzer As OutlookNavigator

            Friend Sub New(Besitzer As OutlookNavigator)
                Me.Besitzer = Besitzer
            End Sub

            Protected Overrides Sub InsertItem(index As Integer, item As Global.PureComponents.ActionSet.Navigators.Items.NavigatorControlGroup)
                MyBase.InsertItem(index, item)
                item.Navigator = Besitzer
                Besitzer.Anordnen()
            End Sub
        End Class
    End Class

End Namespace
