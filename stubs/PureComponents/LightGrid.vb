' Stand-in for the PureComponents EntrySet lists (LightGrid and its styles; not available): only what the program uses.
' LightGrid is a DataGridView bound to the program's DataTable, with a header line and a status line.
Imports System.ComponentModel

Namespace PureComponents.EntrySet.Lists

    Public Enum LightGridSelectionMode
        SingleCell = 0
        Row = 1
        FullRow = 2
        Multiple = 3
    End Enum

    Public Enum LightGridStatusRowMode
        Always
        AutoFitToParent
        ShowText
    End Enum

    Public Enum LightGridTrackingMode
        LightGrid
    End Enum

    Public Class LightGrid
        Inherits UserControl
        Implements ISupportInitialize

        Public Class CellClickEventArgs
            Inherits EventArgs
            Public ReadOnly Property Cell As LightGridCell
            Public Sub New(Cell As LightGridCell)
                Me.Cell = Cell
            End Sub
        End Class

        Public Class CellDoubleClickEventArgs
            Inherits EventArgs
        End Class

        Public Class ColumnBoundEventArgs
            Inherits EventArgs
            Public ReadOnly Property Column As LightGridColumn
            Public Sub New(Column As LightGridColumn)
                Me.Column = Column
            End Sub
        End Class

        Public Class RowBoundEventArgs
            Inherits EventArgs
        End Class

        Public Class RowSelectedEventArgs
            Inherits EventArgs
            Public ReadOnly Property Cell As LightGridCell
            Public Sub New(Cell As LightGridCell)
                Me.Cell = Cell
            End Sub
        End Class

        Public Event CellClick(source As Object, e As CellClickEventArgs)
        Public Event CellDoubleClick(source As Object, e As CellDoubleClickEventArgs)
        Public Event ColumnBound(sender As Object, e As ColumnBoundEventArgs)
        Public Event RowBound(sender As Object, e As RowBoundEventArgs)
        Public Event RowSelected(sender As Object, e As RowSelectedEventArgs)

        Friend WithEvents Tabelle As New DataGridView
        Private ReadOnly Kopfzeile As New System.Windows.Forms.Label With {.Dock = DockStyle.Top, .Height = 20, .TextAlign = ContentAlignment.MiddleLeft}
        Private ReadOnly Statuszeile As New System.Windows.Forms.Label With {.Dock = DockStyle.Bottom, .Height = 20, .TextAlign = ContentAlignment.MiddleLeft}
        Private _DataSource As Object
        Private _SelectionMode As LightGridSelectionMode
        Private Bindet As Boolean
        Private LetzteZeile As Integer = -1
        Private RowSelectedNachKlick As Boolean

        Public Property AllowAutomaticColumnResizing As Boolean
        Public Property AllowBanding As Boolean
        Public Property AllowFixedColumnChange As Boolean
        Public Property AutoBinding As Boolean = True
        Public Property ImageResources As New LightGridImageResources
        Public Property Localization As New LightGridLocalization
        Public Property ShowAlternateRows As Boolean
        Public Property ShowFilterRow As Boolean
        Public Property ShowFxRow As Boolean
        Public Property ShowFxText As Boolean
        Public Property ShowInsertRow As Boolean
        Public Property ShowListNavigator As Boolean
        Public Property ShowSelectedCellBorder As Boolean
        Public Property ShowTotalRow As Boolean
        Public Property StatusRowMode As LightGridStatusRowMode
        Public Property Style As New LightGridStyle
        Public ReadOnly Property Columns As LightGridColumnCollection
        Public ReadOnly Property Rows As LightGridRowCollection

        Public Sub New()
            Columns = New LightGridColumnCollection(Tabelle)
            Rows = New LightGridRowCollection(Tabelle)
            With Tabelle
                .Dock = DockStyle.Fill
                .AutoGenerateColumns = False
                .AllowUserToAddRows = False
                .AllowUserToDeleteRows = False
                .BackgroundColor = SystemColors.Window
                .RowHeadersVisible = False
            End With
            Controls.Add(Tabelle)
            Controls.Add(Kopfzeile)
            Controls.Add(Statuszeile)
        End Sub

        Public Property DataSource As Object
            Get
                Return _DataSource
            End Get
            Set(value As Object)
                _DataSource = value
                If AutoBinding OrElse value Is Nothing Then DataBind()
            End Set
        End Property

        ''' <summary>Legt für jede Spalte der Tabelle eine Gridspalte mit ihrer Caption als Überschrift an (ColumnBound), bindet die Tabelle und meldet jede Zeile (RowBound).</summary>
        Public Sub DataBind()
            Bindet = True
            Try
                Tabelle.DataSource = Nothing
                Tabelle.Columns.Clear()
                Dim Daten As DataTable = TryCast(_DataSource, DataTable)
                If Daten Is Nothing Then Return
                For Each Feld As DataColumn In Daten.Columns
                    Dim Spalte As New DataGridViewTextBoxColumn With {.Name = Feld.ColumnName, .HeaderText = Feld.Caption, .DataPropertyName = Feld.ColumnName, .ValueType = Feld.DataType,
                        .SortMode = If(AllowSorting, DataGridViewColumnSortMode.Automatic, DataGridViewColumnSortMode.NotSortable)}
                    Spalte.Tag = New LightGridColumn(Spalte)
                    Tabelle.Columns.Add(Spalte)
                    RaiseEvent ColumnBound(Me, New ColumnBoundEventArgs(CType(Spalte.Tag, LightGridColumn)))
                Next
                If ShowAlternateRows AndAlso Not Style.ListStyle.AlternatingRowBackColor.IsEmpty Then Tabelle.AlternatingRowsDefaultCellStyle.BackColor = Style.ListStyle.AlternatingRowBackColor
                Tabelle.DataSource = Daten
                For i As Integer = 0 To Tabelle.Rows.Count - 1
                    RaiseEvent RowBound(Me, New RowBoundEventArgs)
                Next
            Finally
                Bindet = False
                LetzteZeile = If(Tabelle.CurrentCell Is Nothing, -1, Tabelle.CurrentCell.RowIndex)
            End Try
        End Sub

        Public WriteOnly Property CurrentRow As LightGridRow
            Set(value As LightGridRow)
                For Each Zelle As DataGridViewCell In Tabelle.Rows(value.Index).Cells
                    If Zelle.Visible Then Tabelle.CurrentCell = Zelle : Exit For
                Next
            End Set
        End Property

        Public Sub ScrollToRow(Index As Integer)
            If Tabelle.Rows.Count = 0 Then Return
            Tabelle.FirstDisplayedScrollingRowIndex = Math.Max(0, Math.Min(Index, Tabelle.Rows.Count - 1))
        End Sub

        Public Property HeaderText As String
            Get
                Return Kopfzeile.Text
            End Get
            Set(value As String)
                Kopfzeile.Text = value
            End Set
        End Property

        Public Property ShowGridHeader As Boolean
            Get
                Return Kopfzeile.Visible
            End Get
            Set(value As Boolean)
                Kopfzeile.Visible = value
            End Set
        End Property

        Public Property StatusRowText As String
            Get
                Return Statuszeile.Text
            End Get
            Set(value As String)
                Statuszeile.Text = value
            End Set
        End Property

        Public Property ShowStatusRow As Boolean
            Get
                Return Statuszeile.Visible
            End Get
            Set(value As Boolean)
                Statuszeile.Visible = value
            End Set
        End Property

        Public Property ShowColumnHeader As Boolean
            Get
                Return Tabelle.ColumnHeadersVisible
            End Get
            Set(value As Boolean)
                Tabelle.ColumnHeadersVisible = value
            End Set
        End Property

        Public Property ShowRowHeader As Boolean
            Get
                Return Tabelle.RowHeadersVisible
            End Get
            Set(value As Boolean)
                Tabelle.RowHeadersVisible = value
            End Set
        End Property

        Public Property AllowEditing As Boolean
            Get
                Return Not Tabelle.ReadOnly
            End Get
            Set(value As Boolean)
                Tabelle.ReadOnly = Not value
            End Set
        End Property

        Public Property AllowDeleting As Boolean
            Get
                Return Tabelle.AllowUserToDeleteRows
            End Get
            Set(value As Boolean)
                Tabelle.AllowUserToDeleteRows = value
            End Set
        End Property

        Public Property AllowColumnWidthChange As Boolean
            Get
                Return Tabelle.AllowUserToResizeColumns
            End Get
            Set(value As Boolean)
                Tabelle.AllowUserToResizeColumns = value
            End Set
        End Property

        Public Property AllowRowHeightChange As Boolean
            Get
                Return Tabelle.AllowUserToResizeRows
            End Get
            Set(value As Boolean)
                Tabelle.AllowUserToResizeRows = value
            End Set
        End Property

        Public Property AllowSorting As Boolean = True

        Public Property CellWordWrap As Boolean
            Get
                Return Tabelle.DefaultCellStyle.WrapMode = DataGridViewTriState.True
            End Get
            Set(value As Boolean)
                Tabelle.DefaultCellStyle.WrapMode = If(value, DataGridViewTriState.True, DataGridViewTriState.False)
            End Set
        End Property

        Public Property SelectionMode As LightGridSelectionMode
            Get
                Return _SelectionMode
            End Get
            Set(value As LightGridSelectionMode)
                _SelectionMode = value
                Tabelle.SelectionMode = If(value = LightGridSelectionMode.SingleCell, DataGridViewSelectionMode.CellSelect, DataGridViewSelectionMode.FullRowSelect)
                Tabelle.MultiSelect = value <> LightGridSelectionMode.SingleCell
            End Set
        End Property

        Protected Overrides Sub OnContextMenuStripChanged(e As EventArgs)
            Tabelle.ContextMenuStrip = ContextMenuStrip
            MyBase.OnContextMenuStripChanged(e)
        End Sub

        Private Function Zelle(Zeile As Integer, Spalte As Integer) As LightGridCell
            Return New LightGridCell(Tabelle.Rows(Zeile).Cells(Spalte))
        End Function

        Private Sub Tabelle_CellClick(sender As Object, e As DataGridViewCellEventArgs) Handles Tabelle.CellClick
            If e.RowIndex >= 0 AndAlso e.ColumnIndex >= 0 Then RaiseEvent CellClick(Me, New CellClickEventArgs(Zelle(e.RowIndex, e.ColumnIndex)))
            RowSelectedMelden()
        End Sub

        Private Sub Tabelle_CellDoubleClick(sender As Object, e As DataGridViewCellEventArgs) Handles Tabelle.CellDoubleClick
            If e.RowIndex >= 0 AndAlso e.ColumnIndex >= 0 Then RaiseEvent CellDoubleClick(Me, New CellDoubleClickEventArgs)
        End Sub

        ' Ein Zeilenwechsel mit der Maus wird erst nach CellClick gemeldet, einer mit Tastatur oder Code sofort.
        Private Sub Tabelle_CurrentCellChanged(sender As Object, e As EventArgs) Handles Tabelle.CurrentCellChanged
            If Bindet OrElse Tabelle.CurrentCell Is Nothing OrElse Tabelle.CurrentCell.RowIndex = LetzteZeile Then Return
            LetzteZeile = Tabelle.CurrentCell.RowIndex
            RowSelectedNachKlick = True
            If Control.MouseButtons = MouseButtons.None Then RowSelectedMelden()
        End Sub

        Private Sub Tabelle_MouseUp(sender As Object, e As MouseEventArgs) Handles Tabelle.MouseUp
            RowSelectedMelden()
        End Sub

        Private Sub RowSelectedMelden()
            If Not RowSelectedNachKlick OrElse Tabelle.CurrentCell Is Nothing Then Return
            RowSelectedNachKlick = False
            RaiseEvent RowSelected(Me, New RowSelectedEventArgs(Zelle(Tabelle.CurrentCell.RowIndex, Tabelle.CurrentCell.ColumnIndex)))
        End Sub

        Private Sub Tabelle_MouseWheel(sender As Object, e As MouseEventArgs) Handles Tabelle.MouseWheel
            OnMouseWheel(e)
        End Sub

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub
    End Class

    ''' <summary>Spalte des LightGrid; sie hängt als Tag an ihrer DataGridView-Spalte.</summary>
    Public Class LightGridColumn

        Public Enum ColumnDataType
            Text = 0
            Number = 1
            [Date] = 2
        End Enum

        Friend ReadOnly Spalte As DataGridViewColumn
        Public Property AllowFilterMenu As Boolean = True
        Public Property DataType As ColumnDataType

        Friend Sub New(Spalte As DataGridViewColumn)
            Me.Spalte = Spalte
            Dim Typ As Type = If(Spalte.ValueType, GetType(String))
            If Typ Is GetType(DateTime) Then
                DataType = ColumnDataType.Date
            ElseIf Typ.IsPrimitive OrElse Typ Is GetType(Decimal) Then
                DataType = ColumnDataType.Number
            End If
        End Sub

        Public ReadOnly Property Index As Integer
            Get
                Return Spalte.Index
            End Get
        End Property

        Public ReadOnly Property Text As String
            Get
                Return Spalte.HeaderText
            End Get
        End Property

        ''' <summary>Breite 0 blendet die Spalte aus.</summary>
        Public Property Width As Integer
            Get
                Return If(Spalte.Visible, Spalte.Width, 0)
            End Get
            Set(value As Integer)
                Spalte.Visible = value >= Spalte.MinimumWidth
                If Spalte.Visible Then Spalte.Width = value
            End Set
        End Property

        Public Property Visible As Boolean
            Get
                Return Spalte.Visible
            End Get
            Set(value As Boolean)
                Spalte.Visible = value
            End Set
        End Property

        Public Property [ReadOnly] As Boolean
            Get
                Return Spalte.ReadOnly
            End Get
            Set(value As Boolean)
                Spalte.ReadOnly = value
            End Set
        End Property

        Public Property Format As String
            Get
                Return Spalte.DefaultCellStyle.Format
            End Get
            Set(value As String)
                Spalte.DefaultCellStyle.Format = value
            End Set
        End Property
    End Class

    Public Class LightGridColumnCollection
        Implements IEnumerable(Of LightGridColumn)

        Private ReadOnly Tabelle As DataGridView

        Friend Sub New(Tabelle As DataGridView)
            Me.Tabelle = Tabelle
        End Sub

        Default Public ReadOnly Property Item(Index As Integer) As LightGridColumn
            Get
                Return CType(Tabelle.Columns(Index).Tag, LightGridColumn)
            End Get
        End Property

        Public ReadOnly Property Count As Integer
            Get
                Return Tabelle.Columns.Count
            End Get
        End Property

        Public Sub Clear()
            Tabelle.Columns.Clear()
        End Sub

        Public Function GetEnumerator() As IEnumerator(Of LightGridColumn) Implements IEnumerable(Of LightGridColumn).GetEnumerator
            Return Tabelle.Columns.Cast(Of DataGridViewColumn).Select(Function(Spalte) CType(Spalte.Tag, LightGridColumn)).GetEnumerator()
        End Function

        Private Function GetEnumerator1() As IEnumerator Implements IEnumerable.GetEnumerator
            Return GetEnumerator()
        End Function
    End Class

    Public Class LightGridRow
        Friend ReadOnly Zeile As DataGridViewRow

        Friend Sub New(Zeile As DataGridViewRow)
            Me.Zeile = Zeile
        End Sub

        Public ReadOnly Property Index As Integer
            Get
                Return Zeile.Index
            End Get
        End Property

        Public Property Selected As Boolean
            Get
                Return Zeile.Selected
            End Get
            Set(value As Boolean)
                Zeile.Selected = value
            End Set
        End Property

        Public Property BackColor As Color
            Get
                Return Zeile.DefaultCellStyle.BackColor
            End Get
            Set(value As Color)
                Zeile.DefaultCellStyle.BackColor = value
            End Set
        End Property

        Public ReadOnly Property Cells As LightGridCellCollection
            Get
                Return New LightGridCellCollection(Zeile)
            End Get
        End Property
    End Class

    Public Class LightGridRowCollection
        Implements IEnumerable(Of LightGridRow)

        Private ReadOnly Tabelle As DataGridView

        Friend Sub New(Tabelle As DataGridView)
            Me.Tabelle = Tabelle
        End Sub

        Default Public ReadOnly Property Item(Index As Integer) As LightGridRow
            Get
                Return New LightGridRow(Tabelle.Rows(Index))
            End Get
        End Property

        Public ReadOnly Property Count As Integer
            Get
                Return Tabelle.Rows.Count
            End Get
        End Property

        ''' <summary>Die Indizes der markierten Zeilen, aufsteigend.</summary>
        Public ReadOnly Property SelectedIndicies As List(Of Integer)
            Get
                Return Tabelle.Rows.Cast(Of DataGridViewRow).Where(Function(Zeile) Zeile.Selected).Select(Function(Zeile) Zeile.Index).OrderBy(Function(i) i).ToList()
            End Get
        End Property

        Public Sub Clear()
            Tabelle.Rows.Clear()
        End Sub

        Public Sub RemoveAt(Index As Integer)
            Tabelle.Rows.RemoveAt(Index)
        End Sub

        Public Sub ClearSelection()
            Tabelle.ClearSelection()
        End Sub

        Public Function GetEnumerator() As IEnumerator(Of LightGridRow) Implements IEnumerable(Of LightGridRow).GetEnumerator
            Return Tabelle.Rows.Cast(Of DataGridViewRow).Select(Function(Zeile) New LightGridRow(Zeile)).GetEnumerator()
        End Function

        Private Function GetEnumerator1() As IEnumerator Implements IEnumerable.GetEnumerator
            Return GetEnumerator()
        End Function
    End Class

    Public Class LightGridCell
        Private ReadOnly Zelle As DataGridViewCell

        Friend Sub New(Zelle As DataGridViewCell)
            Me.Zelle = Zelle
        End Sub

        Public ReadOnly Property Row As LightGridRow
            Get
                Return New LightGridRow(Zelle.OwningRow)
            End Get
        End Property

        Public ReadOnly Property Column As LightGridColumn
            Get
                Return CType(Zelle.OwningColumn.Tag, LightGridColumn)
            End Get
        End Property

        Public ReadOnly Property Value As Object
            Get
                Return Zelle.Value
            End Get
        End Property

        ''' <summary>Der Wert als Text, im Format der Spalte; DBNull gibt "".</summary>
        Public ReadOnly Property Text As String
            Get
                Dim Formatierbar As IFormattable = TryCast(Zelle.Value, IFormattable)
                Dim Format As String = Zelle.OwningColumn.DefaultCellStyle.Format
                If Formatierbar IsNot Nothing AndAlso Format <> "" Then Return Formatierbar.ToString(Format, Nothing)
                Return Convert.ToString(Zelle.Value)
            End Get
        End Property

        Public Property Selected As Boolean
            Get
                Return Zelle.Selected
            End Get
            Set(value As Boolean)
                Zelle.Selected = value
            End Set
        End Property

        ''' <summary>False nimmt der Zelle ihren eigenen Stil.</summary>
        Public Property UseLocalStyle As Boolean
            Get
                Return Zelle.HasStyle
            End Get
            Set(value As Boolean)
                If Not value Then Zelle.Style = Nothing
            End Set
        End Property

        Public ReadOnly Property Style As DataGridViewCellStyle
            Get
                Return Zelle.Style
            End Get
        End Property
    End Class

    Public Class LightGridCellCollection
        Private ReadOnly Zeile As DataGridViewRow

        Friend Sub New(Zeile As DataGridViewRow)
            Me.Zeile = Zeile
        End Sub

        Default Public ReadOnly Property Item(Index As Integer) As LightGridCell
            Get
                Return New LightGridCell(Zeile.Cells(Index))
            End Get
        End Property

        Public ReadOnly Property Count As Integer
            Get
                Return Zeile.Cells.Count
            End Get
        End Property
    End Class

    Public Class LightGridImageResources
    End Class

    Public Class LightGridLocalizationEditorValidation
    End Class

    Public Class LightGridLocalizationFilterMenu
        Public Property FxRow As String
    End Class

    Public Class LightGridLocalizationFilterRow
    End Class

    Public Class LightGridLocalizationListNavigatorRow
    End Class

    Public Class LightGridLocalizationTotalRow
    End Class

    Public Class LightGridLocalization
        Public Property EditorValidation As New LightGridLocalizationEditorValidation
        Public Property FilterMenu As New LightGridLocalizationFilterMenu
        Public Property FilterRow As New LightGridLocalizationFilterRow
        Public Property ListNavigatorRow As New LightGridLocalizationListNavigatorRow
        Public Property TotalRow As New LightGridLocalizationTotalRow
    End Class

    Public Class LightGridBackgroundStyle
    End Class

    Public Class LightGridBandStyle
    End Class

    Public Class LightGridColumnHeaderStyle
    End Class

    Public Class LightGridFilterStyle
    End Class

    Public Class LightGridFxRowStyle
        Public Property FxForeColor As Color
    End Class

    Public Class LightGridHeaderStyle
    End Class

    Public Class LightGridInsertStyle
        Public Property LineColor As Color
    End Class

    Public Class LightGridListNavigatorStyle
    End Class

    Public Class LightGridListStyle
        Public Property AlternatingRowBackColor As Color
        Public Property Font As Font
        Public Property TrackingMode As LightGridTrackingMode
    End Class

    Public Class LightGridRowHeaderStyle
    End Class

    Public Class LightGridStatusRowStyle
    End Class

    Public Class LightGridTotalRowStyle
        Public Property Width As Integer
    End Class

    Public Class LightGridStyle
        Public Property BackgroundStyle As New LightGridBackgroundStyle
        Public Property BandStyle As New LightGridBandStyle
        Public Property ColumnHeaderStyle As New LightGridColumnHeaderStyle
        Public Property FilterStyle As New LightGridFilterStyle
        Public Property FxRowStyle As New LightGridFxRowStyle
        Public Property GridHeaderStyle As New LightGridHeaderStyle
        Public Property InsertStyle As New LightGridInsertStyle
        Public Property ListNavigatorStyle As New LightGridListNavigatorStyle
        Public Property ListStyle As New LightGridListStyle
        Public Property RowHeaderStyle As New LightGridRowHeaderStyle
        Public Property StatusRowStyle As New LightGridStatusRowStyle
        Public Property TotalRowStyle As New LightGridTotalRowStyle
    End Class

End Namespace
