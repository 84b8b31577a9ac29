' Shows a window listing up to the first 50 entries of the MediaQUEUE table, ordered by priority
' and then change time, with the total queue count in the grid's status row. On each show the grid
' is set up, the cached "MediaQueueanzeige" table in FBDataset is dropped, and DataGridLoadData
' queries and binds it again. DataGridLoadData can also be called again to reload the list. The
' bind events give the five columns fixed widths, and the borderless window is dragged by its top
' panel or headline through shared mouse state.
Imports System.Windows.Forms.ColumnHeader
Imports PureComponents.EntrySet.Lists
Imports PureComponents.EntrySet.Controls

Public Class FrmMediaQueue

    ''' <summary>
    ''' Set while the left or any mouse button is held on PanelOben or LblHeadline; both controls
    ''' share it with LastLocation.
    ''' </summary>
    Private MaustasteGedrückt As Boolean
    ''' <summary>
    ''' Pointer position at mouse-down, in the coordinates of the control that was pressed; used as
    ''' the grab offset while dragging.
    ''' </summary>
    Private LastLocation As Point

    Private Sub CmdExit_Click(sender As Object, e As EventArgs) Handles CmdExit.Click
        Me.Close()
    End Sub

    Private Sub FrmMediaQueue_Shown(sender As Object, e As EventArgs) Handles MyBase.Shown

        ' Columns are cleared so that binding builds them anew and ColumnBound can lay them out
        ' again.
        DGVMediaQueue.Columns.Clear()

        DGVMediaQueue.AllowBanding = False
        DGVMediaQueue.AllowColumnWidthChange = True 'Spaltenbreite kann verandert werden
        DGVMediaQueue.AllowDeleting = False 'erlaubt das Löschen von Datensätzen
        DGVMediaQueue.AllowDrop = False
        DGVMediaQueue.AllowEditing = False
        DGVMediaQueue.AllowFixedColumnChange = False
        DGVMediaQueue.AllowRowHeightChange = False 'Zeilenhöhe kann verändert werden
        DGVMediaQueue.AllowSorting = False 'Reihenfolg kann per Klick auf Spaltenkopf verändert werden
        DGVMediaQueue.SelectionMode = PureComponents.EntrySet.Lists.LightGridSelectionMode.SingleCell
        DGVMediaQueue.ShowAlternateRows = True 'Zeilen in abwechselnden Farbtoenen
        DGVMediaQueue.ShowFilterRow = False 'Filterzeile 
        DGVMediaQueue.ShowFxRow = False
        DGVMediaQueue.ShowFxText = False
        DGVMediaQueue.ShowGridHeader = False 'Kopfzeile
        DGVMediaQueue.ShowInsertRow = False
        DGVMediaQueue.ShowListNavigator = False
        DGVMediaQueue.ShowRowHeader = False 'Spaltenkopf für Zeilenumrandung
        DGVMediaQueue.ShowSelectedCellBorder = False 'Zelle umrahmen
        DGVMediaQueue.StatusRowMode = PureComponents.EntrySet.Lists.LightGridStatusRowMode.AutoFitToParent
        DGVMediaQueue.ShowStatusRow = True
        DGVMediaQueue.ShowTotalRow = False

        DGVMediaQueue.Style.ListStyle.AlternatingRowBackColor = Color.LightYellow 'Zeilenabwechslung
        DGVMediaQueue.Style.ListStyle.TrackingMode = PureComponents.EntrySet.Lists.LightGridTrackingMode.LightGrid

        ' Removing the cached table forces DataGridLoadData into its "no table" branch, so every
        ' show runs a fresh query.
        If Not IsNothing(FBDataset.Tables("MediaQueueanzeige")) Then
            If FBDataset.Tables.Contains("MediaQueueanzeige") Then FBDataset.Tables.Remove("MediaQueueanzeige")
        End If

        DataGridLoadData()
        Me.TopMost = True
    End Sub

    Public Sub DataGridLoadData()
        'aktuelle Anzahl
        Dim qrystr As String
        Dim rows As Integer = 50
        Dim recordcount As Integer = 0
        ' The full queue count goes into the status row, even though at most the number of rows in
        ' rows is loaded.
        recordcount = FBGetRecordcount("MediaQueue", "", Nothing)
        DGVMediaQueue.StatusRowText = "Anzahl: " & recordcount.ToString

        ' The list is reloaded whenever its row count differs from the queue count, which is
        ' always the case while the queue holds more entries than are shown.
        If Not IsNothing(FBDataset.Tables("MediaQueueanzeige")) Then
            If FBDataset.Tables("MediaQueueanzeige").Rows.Count <> recordcount Then
                ' A negative count builds no query, so the grid keeps its current table.
                If recordcount >= 0 Then
                    qrystr = "Select first " + rows.ToString + " MediaQUEUE.BPNR as Nr," _
             + "MediaQUEUE.TABLENAME as Tabelle," _
             + "MediaQUEUE.BILDNUMMER as Bild," _
             + "MediaQUEUE.DATEI as Datei," _
             + "MediaQUEUE.ID as ID" _
             + " FROM MediaQUEUE"
                    qrystr = qrystr & " ORDER BY MediaQUEUE.PRIO,MediaQUEUE.CHANGETIME;"
                Else
                    qrystr = ""
                End If
            Else
                ' Row count equals queue count, e.g. 30 entries loaded and 30 in the queue, so
                ' nothing is queried again.
                qrystr = ""
            End If
        Else
            qrystr = "Select first " + rows.ToString + " MediaQUEUE.BPNR as Nr," _
                        + "MediaQUEUE.TABLENAME as Tabelle," _
                        + "MediaQUEUE.BILDNUMMER as Bild," _
                        + "MediaQUEUE.DATEI as Datei," _
                        + "MediaQUEUE.ID as ID" _
                        + " FROM MediaQUEUE"
            qrystr = qrystr & " ORDER BY MediaQUEUE.PRIO,MediaQUEUE.CHANGETIME;"

        End If

        If Not qrystr = "" Then
            FBFillDataset("MediaQueueanzeige", 15, "", qrystr, "", Nothing, Nothing)
        End If

        ' VB evaluates And before Or, so this binds when a query was run, or when the table exists
        ' but the grid has no DataSource yet. The lookup uses another letter case, which
        ' DataTableCollection still matches when no name matches exactly.
        If Not IsNothing(FBDataset.Tables("MediaQueueAnzeige")) And IsNothing(DGVMediaQueue.DataSource) Or Not qrystr = "" Then
            DGVMediaQueue.DataSource = FBDataset.Tables("MediaQueueanzeige")
            DGVMediaQueue.AutoBinding = True
            ' Any exception thrown while redrawing is caught and discarded here, so loading still
            ' finishes.
            Try
                DGVMediaQueue.Refresh()
            Catch ex As Exception

            End Try
        End If


    End Sub

    Private Sub DGVMediaQueue_ColumnBound(sender As Object, e As LightGrid.ColumnBoundEventArgs) Handles DGVMediaQueue.ColumnBound
        Dim i As Integer
        Dim counter As Integer = DGVMediaQueue.Columns.Count

        ' The layout runs only once all five query columns (Nr, Tabelle, Bild, Datei, ID) are
        ' bound. With counter at 5, every width check below holds.
        If counter = 5 Then
            Try
                For i = 0 To counter - 1
                    DGVMediaQueue.Columns(i).AllowFilterMenu = False
                Next

                If counter >= 0 Then DGVMediaQueue.Columns(0).Width = 50
                If counter >= 1 Then DGVMediaQueue.Columns(1).Width = 130
                If counter >= 2 Then DGVMediaQueue.Columns(2).Width = 50
                If counter >= 3 Then DGVMediaQueue.Columns(3).Width = 150
                ' A width of 0 leaves the ID column bound but gives it no visible space.
                If counter >= 4 Then DGVMediaQueue.Columns(4).Width = 0

            Catch ex As Exception
                Exit Sub
            End Try
        End If

    End Sub

    ''' <summary>
    ''' Repeats the column layout for every bound row, without the count check. If fewer than five
    ''' columns exist, indexing throws and the catch leaves quietly.
    ''' </summary>
    Private Sub DGVMediaQueue_RowBound(sender As Object, e As LightGrid.RowBoundEventArgs) Handles DGVMediaQueue.RowBound

        Try

            For i As Integer = 0 To 4
                Me.DGVMediaQueue.Columns(i).AllowFilterMenu = False
            Next
            Me.DGVMediaQueue.Columns(0).Width = 50
            Me.DGVMediaQueue.Columns(1).Width = 130
            Me.DGVMediaQueue.Columns(2).Width = 50
            Me.DGVMediaQueue.Columns(3).Width = 150
            Me.DGVMediaQueue.Columns(4).Width = 0

        Catch ex As Exception
            Exit Sub
        End Try

    End Sub

    Private Sub PanelOben_MouseDown(sender As Object, e As MouseEventArgs) Handles PanelOben.MouseDown
        MaustasteGedrückt = True
        LastLocation = e.Location
    End Sub

    Private Sub PanelOben_MouseUp(sender As Object, e As MouseEventArgs) Handles PanelOben.MouseUp
        MaustasteGedrückt = False
    End Sub

    Private Sub PanelOben_MouseMove(sender As Object, e As MouseEventArgs) Handles PanelOben.MouseMove
        If MaustasteGedrückt Then
            ' The window moves by how far the pointer has moved from the grab point. Grabbed at
            ' (10,5) and moved to (14,5), it shifts 4 pixels right, and the pointer is again at
            ' (10,5) relative to the panel.
            Me.Location = New Point(Me.Location.X - LastLocation.X + e.X, Me.Location.Y - LastLocation.Y + e.Y)
            Me.Update()
        End If
    End Sub

    Private Sub LblHeadline_MouseDown(sender As Object, e As MouseEventArgs) Handles LblHeadline.MouseDown
        MaustasteGedrückt = True
        LastLocation = e.Location
    End Sub

    Private Sub LblHeadline_MouseUp(sender As Object, e As MouseEventArgs) Handles LblHeadline.MouseUp
        MaustasteGedrückt = False
    End Sub

    Private Sub LblHeadline_MouseMove(sender As Object, e As MouseEventArgs) Handles LblHeadline.MouseMove
        If MaustasteGedrückt Then
            ' Same drag arithmetic, with e and LastLocation both in LblHeadline coordinates, since
            ' the matching MouseDown recorded the grab point on the label.
            Me.Location = New Point(Me.Location.X - LastLocation.X + e.X, Me.Location.Y - LastLocation.Y + e.Y)
            Me.Update()
        End If
    End Sub

End Class
