''' <summary>
''' Shows a small window of shop statistics built when the form loads. Each count query runs through
''' MySQLGetRecordcount in its own Try, so a failing query turns only its own line into "FEHLER".
''' The order counts form the first block and the article figures the second, with a dashed
''' separator between them. The best-selling article is read from the "swstatistik" table that
''' MySQLFillDataset fills in MySQLDataset. The window is then sized to the label and kept from
''' sitting above or left of FrmHauptForm.
''' </summary>
Public Class FrmStatistik

    Private Sub FrmStatistik_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Dim SQLString As String = ""
        Dim Anzahl As Integer

        Dim sInfoStr1 As String
        Dim sInfoStr2 As String

        ' Orders whose ordernumber is '0' are left out of this count and of the best-seller query
        ' below.
        SQLString = "SELECT COUNT(*) AS ANZ from s_order where ordernumber<>'0';"

        Try
            Anzahl = MySQLGetRecordcount("s_order", SQLString)
            sInfoStr1 = "Bestellungen gesamt: " & Anzahl.ToString & vbNewLine
        Catch ex As Exception
            sInfoStr1 = "Bestellungen gesamt: FEHLER" & vbNewLine
        End Try

        ' DATE() drops the time part, so only orders on today's calendar date match.
        SQLString = "SELECT COUNT(*) AS ANZ from s_order where DATE(s_order.ordertime) = current_date"
        Try
            Anzahl = MySQLGetRecordcount("s_order", SQLString)
            sInfoStr1 &= "Bestellungen heute: " & Anzahl.ToString & vbNewLine
        Catch ex As Exception
            sInfoStr1 &= "Bestellungen heute: FEHLER" & vbNewLine
        End Try

        ' adddate(current_date,-7) is midnight seven days back, so the window covers today plus
        ' the seven previous days.
        SQLString = "SELECT COUNT(*) AS ANZ from s_order where s_order.ordertime > adddate(current_date,-7)"
        Try
            Anzahl = MySQLGetRecordcount("s_order", SQLString)
            ' This line has no trailing newline because it ends the first block; the separator is
            ' added at display time.
            sInfoStr1 &= "Bestellungen letzten 7 Tage: " & Anzahl.ToString
        Catch ex As Exception
            sInfoStr1 &= "Bestellungen letzten 7 Tage: FEHLER"
        End Try


        Try
            Anzahl = MySQLGetRecordcount("s_articles_details", "")
            sInfoStr2 = "Artikel gesamt: " & Anzahl.ToString & vbNewLine
        Catch ex As Exception
            sInfoStr2 = "Artikel gesamt: FEHLER" & vbNewLine
        End Try

        ' The inner query counts order lines per article number; the outer query keeps the one
        ' row with the highest count.
        SQLString = "SELECT  `Anz` AS `Verkaufsanzahl`, `articleordernumber` FROM "
        SQLString &= " (SELECT count(*) AS `Anz`,`s_order_details`.`articleordernumber` FROM "
        SQLString &= " `s_order_details` where s_order_details.ordernumber<>'0' GROUP BY `s_order_details`.`articleordernumber` ORDER BY `anz` DESC"
        SQLString &= " ) as `a` ORDER BY `Anz` DESC LIMIT 1"


        Try
            MySQLFillDataset("swstatistik", 490, "", SQLString, "")
            ' If no rows come back, or reading them fails in the inner Try, the best-seller line
            ' is left out entirely rather than marked as an error.
            If MySQLDataset.Tables("swstatistik").Rows.Count > 0 Then
                Try
                    sInfoStr2 &= "meistverkaufter Artikel: " & MySQLDataset.Tables("swstatistik").Rows(0).Item("articleordernumber").ToString & " (" & MySQLDataset.Tables("swstatistik").Rows(0).Item("Verkaufsanzahl").ToString & ")"
                Catch ex As Exception

                End Try
            End If

        Catch ex As Exception
            sInfoStr2 &= "meistverkaufter Artikel: FEHLER"
        End Try

        lblStatistik.Text = sInfoStr1 & vbNewLine & "------------------" & vbNewLine & sInfoStr2

        lblStatistik.Left = 0
        lblStatistik.Top = 0

        ' The label sits at 0,0, and the extra 20 and 40 pixels leave room around it inside the
        ' window frame.
        Width = lblStatistik.Width + 20
        Height = lblStatistik.Height + 40
        FormBorderStyle = FormBorderStyle.FixedToolWindow

        ' For example, if the main form's Top is 200 and this window's Top is 150, Top becomes
        ' 250.
        If Left < FrmHauptForm.Left Then Left = FrmHauptForm.Left + 30
        If Top < FrmHauptForm.Top Then Top = FrmHauptForm.Top + 50 'Fenster nicht über der Titelleiste

    End Sub

    ''' <summary>
    ''' Clicking the label, which fills the window, closes the statistics.
    ''' </summary>
    Private Sub LblStatistik_Click(sender As Object, e As EventArgs) Handles lblStatistik.Click
        Me.Close()
    End Sub
End Class
