''' <summary>
''' Lists waiting rows of the WARTETABELLE table for either the accessory or the variant area, lets
''' the user mark rows, and deletes the marked rows by ID. When the form is shown it sets its texts
''' from EinstFormName and calls DGVDarstellen, which queries the table and binds the grid. Clicking
''' or selecting rows runs DGVTabellenfelderClick, which writes the selected IDs as a comma list
''' into TxtDatensätze. CmdKorrektur_Click reads only that text box, so deletion acts on whatever
''' IDs it holds, and the grid is reloaded afterwards.
''' </summary>
Public Class FrmEinstReorgWartetabelle
    Private Sub FrmEinstReorgWartetabell_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        CmdKorrektur.Visible = True
        CMSContextMenuStrip.Visible = True
        LblDatensätze.Visible = True
        TxtDatensätze.Visible = True

        ' EinstFormName must be set before the form is shown. For any other value the headline and
        ' button keep their current texts, and the hint shows whatever Meldung last held.
        Select Case EinstFormName
            Case EinstFormluarAufrufName.WARTETABELLE_ZUBEHÖR
                lblHeadline.Text = "Zubehör, das noch zugewiesen werden muss."
                CmdKorrektur.Text = "Zubehör aus Wartetabelle löschen"
                Meldung = "Hier können Sie einsehen, welches Zubehör einem Artikel noch zuzuweisen wäre." & vbNewLine
                Meldung += "Das Zuweisen klappt deswegen nicht, weil der eigentliche Zubehörartikel noch gar nicht im Shop ist." & vbNewLine
                Meldung += "Setzen Sie im büro+ beim entsprechenden Zubehörartikel den Haken, dass dieser auch im Webshop sein soll oder verändern Sie die Formel, dass dieser Zubehördatensatz gar nicht im Shop zuzuweisen ist." & vbNewLine
                Meldung += "Ansonsten wird bis zum Nimmerleinstag versucht das Zubehör zuzuweisen, was niemals gelingen wird - aber einfach Zeit kostet..."
            Case EinstFormluarAufrufName.WARTETABELLE_VARIANTEN
                lblHeadline.Text = "Variantenartikelnummer"
                CmdKorrektur.Text = "Varianten aus Wartetabelle löschen"
                Meldung = "Hier können Sie einsehen, welche aktuellen Einzelartikel eigentlich einem Varianten-Hauptartikel untergeordnet werden sollten." & vbNewLine
                Meldung += "Das klappt aber nicht, weil es den zugehörigen Haupt- bzw. Vaterartikel dazu gar nicht im Shop gibt."
        End Select
        ' The context menu entry copies the button caption, so both name the same action.
        CMS_Korrektur.Text = CmdKorrektur.Text
        LblHinweis.Text = Meldung
        ' The bottom panel is enlarged to give room for the multi-line hint, and the right panel
        ' is collapsed.
        PanelUnten.Height = 95
        PanelRechts.Width = 0

        DGVDarstellen()
    End Sub

    Private Sub DGVKorrekturen_CellClick(ByVal source As Object, ByVal e As PureComponents.EntrySet.Lists.LightGrid.CellClickEventArgs) Handles DGVKorrekturen.CellClick
        DGVTabellenfelderClick(e)
    End Sub
    Private Sub DGVKorrekturen_ColumnBound(ByVal sender As Object, ByVal e As PureComponents.EntrySet.Lists.LightGrid.ColumnBoundEventArgs) Handles DGVKorrekturen.ColumnBound
        ' Columns whose data type name is Date are shown day-first with the time, as
        ' day.month.year hours:minutes:seconds.
        If DGVKorrekturen.Columns(e.Column.Index).DataType.ToString.ToUpper = "DATE" Then DGVKorrekturen.Columns(e.Column.Index).Format = "dd.MM.yyyy HH:mm:ss tt"
    End Sub
    Private Sub DGVKorrekturen_RowSelected(ByVal sender As Object, ByVal e As PureComponents.EntrySet.Lists.LightGrid.RowSelectedEventArgs) Handles DGVKorrekturen.RowSelected
        ' Selecting a row reuses the click path, so TxtDatensätze stays in step with the
        ' selection.
        DGVKorrekturen_CellClick(DGVKorrekturen, New PureComponents.EntrySet.Lists.LightGrid.CellClickEventArgs(e.Cell))
    End Sub
    Private Sub DGVKorrekturen_MouseWheel(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles DGVKorrekturen.MouseWheel
        ' The grid is redrawn only when the scroll helper returns zero or more.
        If PureLightGridMouseScroll(e, DGVKorrekturen) >= 0 Then DGVKorrekturen.Invalidate()
    End Sub
    Public Sub DGVTabellenfelderClick(ByVal Zelle As PureComponents.EntrySet.Lists.LightGrid.CellClickEventArgs)
        ' The list is built from the first cell of every selected row, which is the ID column in
        ' both queries. For example, selected IDs 4 and 9 give "4,9". With no selection the text
        ' box becomes empty, and that blocks deletion.
        Dim Selektierung As String = ""
        For i As Integer = 0 To DGVKorrekturen.Rows.Count - 1
            If DGVKorrekturen.Rows(i).Selected Then
                Selektierung += StringNOTDBNull(DGVKorrekturen.Rows(i).Cells(0).Text, "") & ","
            End If
        Next
        ' Removes the trailing comma left by the loop.
        If Selektierung.EndsWith(",") Then Selektierung = Microsoft.VisualBasic.Left(Selektierung, Selektierung.Length - 1)
        TxtDatensätze.Text = Selektierung
    End Sub

    Public Sub DGVDarstellen()
        Dim strTMP As String
        Select Case EinstFormName
            Case EinstFormluarAufrufName.WARTETABELLE_ZUBEHÖR
                ' Both queries return ID first, so column 0 holds the key used for deletion. The
                ' aliases swap roles between the two areas: for accessories ARTNR is the main
                ' article, while for variants REFERENZARTNR is.
                strTMP = "SELECT  WARTETABELLE.ID,"
                strTMP += "  WARTETABELLE.ARTNR as Hauptartikelnummer,"
                strTMP += " WARTETABELLE.REFERENZARTNR as Zubehoeartikelnummer"
                strTMP += " FROM  WARTETABELLE WHERE"
                strTMP += " (WARTETABELLE.BEREICH = 'ZUBEHÖR');"
            Case EinstFormluarAufrufName.WARTETABELLE_VARIANTEN
                strTMP = "SELECT  WARTETABELLE.ID,"
                strTMP += "  WARTETABELLE.ARTNR as Variantenartikelnummer,"
                strTMP += " WARTETABELLE.REFERENZARTNR as Hauptartikelnummer"
                strTMP += " FROM  WARTETABELLE WHERE"
                strTMP += " (WARTETABELLE.BEREICH = 'HAUPTARTIKEL');"
            Case Else
                strTMP = ""
        End Select
        ' The result is read from FBDataset under the table name "Wartetabelle", which the check
        ' below uses.
        FBFillDataset("Wartetabelle", 26, "", strTMP, "", Nothing, Nothing)

        ' A missing or empty table hides the grid and shows the not-found message. This also
        ' happens after the last rows have been deleted.
        If Not IsNothing(FBDataset.Tables("Wartetabelle")) AndAlso FBDataset.Tables("Wartetabelle").Rows.Count <> 0 Then
            DGVKorrekturen.Enabled = True
            DGVKorrekturen.Visible = True
            DGVKorrekturen.ShowGridHeader = False
            DGVKorrekturen.ShowInsertRow = False
            DGVKorrekturen.ShowRowHeader = False
            DGVKorrekturen.ShowInsertRow = False
            DGVKorrekturen.ShowTotalRow = False
            DGVKorrekturen.ShowFilterRow = True
            DGVKorrekturen.AllowBanding = False
            DGVKorrekturen.AllowDeleting = False
            DGVKorrekturen.AllowAutomaticColumnResizing = True
            DGVKorrekturen.AllowColumnWidthChange = True
            DGVKorrekturen.DataSource = FBDataset.Tables("Wartetabelle")
            DGVKorrekturen.AutoBinding = True
            DGVKorrekturen.DataBind()
            DGVKorrekturen.ShowStatusRow = True
            DGVKorrekturen.StatusRowText = "Anzahl: " & FBDataset.Tables("Wartetabelle").Rows.Count.ToString

        Else
            DGVKorrekturen.Visible = False
            Meldung = "Kann keine ungültigen Datensätze finden."
            MessageBox.Show(Meldung)
        End If
    End Sub

    Private Sub CmdKorrektur_Click(sender As Object, e As EventArgs) Handles CmdKorrektur.Click
        ' At least one marked ID is required, and the IDs are taken from TxtDatensätze, not from
        ' the grid.
        If TxtDatensätze.Text = "" Then
            Meldung = "Keine Zeile ist markiert."
            MessageBox.Show(Meldung)
            Exit Sub
        End If
        Meldung = "Sind Sie sicher, dass die markierten Zeilen aus der Wartetabelle gelöscht werden sollen?"

        ' No is the default button, so pressing Enter does not delete.
        If MessageBox.Show(Meldung, "löschen?", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = System.Windows.Forms.DialogResult.Yes Then
            Dim arrID As String() = TxtDatensätze.Text.Split(","c)
            pbarFortschritt.Visible = True
            pbarFortschritt.Minimum = 0
            ' The maximum is one more than the ID count, and the bar moves only at every tenth ID.
            ' With 25 IDs the maximum is 26, and the bar is set to 10 and then 20.
            pbarFortschritt.Maximum = arrID.Length + 1
            Dim strTMP As String
            Dim lngID As Long
            Dim iValue As Integer = 0
            For Each strID As String In arrID
                ' Parts that are not whole numbers are skipped, so only parsed numbers go into a
                ' statement. Each row is deleted by its own statement.
                If Long.TryParse(strID, lngID) Then
                    strTMP = "Delete from Wartetabelle where Wartetabelle.id=" & lngID.ToString
                    FBExecuteSQLNonQuery(strTMP, Nothing, "")
                End If
                iValue += 1
                If iValue Mod 10 = 0 Then pbarFortschritt.Value = iValue
            Next
            pbarFortschritt.Visible = False
            MessageBox.Show("Die Zeilen wurden gelöscht")
            ' Reloads the grid so the deleted rows disappear.
            DGVDarstellen()
        End If
    End Sub

    Private Sub CMS_Korrektur_Click(sender As Object, e As EventArgs) Handles CMS_Korrektur.Click
        ' The context menu delegates to the button, so the empty check and the confirmation run
        ' the same way.
        CmdKorrektur.PerformClick()
    End Sub
End Class
