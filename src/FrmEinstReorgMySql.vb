''' <summary>
''' Freie SQL-Befehle auf die MySQL (Shopdatenbank). Ausgeführt wird nur, wenn die SQL-Freischaltung
''' (Kennwort nach Doppelklick auf das Logo der Einstellungen) PanelSQLFreischaltung grün gefärbt hat.
''' </summary>
Public Class FrmEinstReorgMySql

    Private Sub CmdSQLAusfuehren_Click(sender As Object, e As EventArgs) Handles CmdSQLAusfuehren.Click
        If PanelSQLFreischaltung.BackColor <> Color.LightGreen Then
            MessageBox.Show("Freie SQL Befehle sind nicht freigeschaltet.", "SQL", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Exit Sub
        End If
        Protokoll.WriteEntry("Freier SQL Befehl: " & TxtSQLBefehl.Text, 999)
        If MySQLFillDataset("FreiesSQL", 0, "", TxtSQLBefehl.Text, "") Then
            DGVErgebnis.DataSource = MySQLDataset.Tables("FreiesSQL")
            If IsNothing(DGVErgebnis.DataSource) Then
                LblErgebnis.Text = "Der Befehl wurde ausgeführt."
            Else
                LblErgebnis.Text = MySQLDataset.Tables("FreiesSQL").Rows.Count.ToString & " Datenzeilen"
            End If
        Else
            DGVErgebnis.DataSource = Nothing
            LblErgebnis.Text = "Der Befehl konnte nicht ausgeführt werden - Einzelheiten stehen im Protokoll."
        End If
    End Sub

End Class
