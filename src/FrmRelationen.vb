''' <summary>
''' Nachschlagefenster: zeigt die Tabelle "Relationen", die der Aufrufer vor dem Anzeigen in
''' MySQLDataset füllt (mögliche Werte eines Feldes, z.B. Länder- oder Kundengruppen-IDs).
''' </summary>
Public Class FrmRelationen

    Private Sub FrmRelationen_VisibleChanged(sender As Object, e As EventArgs) Handles Me.VisibleChanged
        If Me.Visible Then DGVRelationen.DataSource = MySQLDataset.Tables("Relationen")
    End Sub

End Class
