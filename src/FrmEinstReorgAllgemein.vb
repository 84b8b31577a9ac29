Imports System.Collections.Generic

Public Class FrmEinstReorgAllgemein

    ''' <summary>
    ''' Runs on every close, whichever way the form is closed, and hands the whole form to
    ''' Pure_Formularfelder_Schreiben under "APPPARAMETER".
    ''' </summary>
    Private Sub FrmEinstReorgAllgemein_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        Call Pure_Formularfelder_Schreiben(Me, "APPPARAMETER", Nothing, Nothing)
    End Sub

    Private Sub FrmEinstReorgAllgemein_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Protokoll.WriteEntry("Modul: Einstellungen->Reorg Allgemein wurde aufgerufen", 999)
    End Sub

    Private Sub CmdEigenschaftenPrüfen_Click(sender As Object, e As EventArgs) Handles CmdEigenschaftenPrüfen.Click
        Dim Rückmeldung As List(Of String)
        Rückmeldung = Eigenschaften_ohne_Zuweisung()
        ' An empty result shows no message at all.
        If Rückmeldung.Count > 0 Then
            Meldung = "Es gibt Eigenschaften / Varianten, die keinem Datensatz zugewiesen sind." & vbNewLine
            Dim zähler As Integer = 0
            For Each key As String In Rückmeldung
                ' The message lists at most ten entries. With 25 entries, entries 0–9 are listed,
                ' the 11th pass adds the "und weitere" hint and the loop ends. With exactly ten
                ' entries, no hint is added.
                If zähler < 10 Then
                    Meldung &= key & vbNewLine
                Else
                    Meldung &= "und weitere... (Siehe Protokoll)" & vbNewLine
                    Exit For
                End If
                zähler += 1
            Next
            MessageBox.Show(Meldung)
        End If
    End Sub

    Private Sub FrmEinstReorgAllgemein_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        Dim meldungbildfehler As String
        Dim Bildzuweisung As New SortedList(Of Integer, Integer)
        ' When images are maintained in the shop backend, the shop check is skipped and the delete
        ' button stays disabled.
        If CBool(FBGetProgrammParameter("Bilder_Artikel_Im_Backend_Pflegen", FBProgramParameterType.[BOOLEAN], "APPPARAMETER", Nothing)) Then
            CmdZuVieleBilder.Enabled = False
            meldungbildfehler = "Bilder werden ausschließlich im Backend gepflegt."
        Else
            Protokoll.WriteEntry("Prüfung auf zu viele Bilder im Shop läuft...", 999)
            Bildzuweisung.Clear()
            Bildzuweisung = SC6_WelcheBildzuweisung_gibt_es()
            ' The label is set here because Exit Sub skips the assignment at the end of the
            ' method.
            If Bildzuweisung.Count = 0 Then
                meldungbildfehler = "Es sind gar keine Artikelbilder im ShopConnect zugewiesen. (Feldzuweisung --> Artikel --> SC6_BILDx"
                CmdZuVieleBilder.Enabled = False
                LblZuVieleBilder.Text = meldungbildfehler
                Exit Sub
            End If
            meldungbildfehler = ("Im ShopConnect haben die Bilder:  ")
            For Each key As KeyValuePair(Of Integer, Integer) In Bildzuweisung
                ' Keys are zero-based positions, so one is added back for display. For example,
                ' active fields SC6_BILD01 and SC6_BILD03 give keys 0 and 2, shown as "1,2,3"
                ' minus the gap: "1,3". The last character is then cut to drop the trailing comma.
                meldungbildfehler &= key.Key + 1 & ","
            Next
            meldungbildfehler = Strings.Left(meldungbildfehler, meldungbildfehler.Length - 1)
            meldungbildfehler &= " eine Zuweisung."
            Dim sqlcommand As String
            sqlcommand = "select "
            sqlcommand &= " `product`.`product_number`"
            sqlcommand &= " FROM "
            sqlcommand &= " `product_media`"
            sqlcommand &= " LEFT OUTER JOIN `product` ON (`product_media`.`product_id` = `product`.`id`)"
            sqlcommand &= " WHERE "
            ' Each assigned position adds "position <> n AND ", so a row matches only if its
            ' position is none of the assigned ones. For keys 0 and 2: "position <> 0 AND position
            ' <> 2".
            For Each key As KeyValuePair(Of Integer, Integer) In Bildzuweisung
                sqlcommand &= "`product_media`.`position` <> " & key.Key.ToString & " AND "
            Next
            ' Cutting four characters removes "AND " from the last condition. A harmless trailing
            ' space remains.
            sqlcommand = Strings.Left(sqlcommand, sqlcommand.Length - 4)
            ' Grouping returns each product number once, so the row count below is a number of
            ' articles, not of surplus images.
            sqlcommand &= " group by product_number;"
            MySQLFillDataset("product_media", 45, "", sqlcommand, "")
            If MySQLDataset.Tables("product_media").Rows.Count = 0 Then
                meldungbildfehler &= "Andere Bildzuweisungen gibt es im Shop auch nicht - alles OK."
                CmdZuVieleBilder.Enabled = False
            Else
                Meldung = "Bei folgenden Artikeln sind mehr Bilder hinterlegt als im ShopConnect zugewiesen sind." & vbNewLine
                Meldung &= "Hintergrund: Ein Bild hat in der Datenbank des Shops eine Positionsnummer. Hier wurden offenbar Bilder entdeckt, die eine höhere Positionsnummer haben, als im büro+ an Bildern tatsächlich vorhanden sind." & vbNewLine
                Meldung &= " Das löst hier den Fehler aus!" & vbNewLine
                Meldung &= "Ein Button wurde freigeschaltet - damit kann man die überflüssigen Bilder löschen. Nach dem Artikelsync wird das ohnehin wieder über die Schnittstelle korrigiert." & vbNewLine
                Meldung &= "SQL Befehl dazu: " & vbNewLine
                Meldung &= sqlcommand & vbNewLine
                Protokoll.WriteEntry("Bei folgenden Artikeln sind mehr Bilder hinterlegt als im ShopConnect zugewiesen sind.", 999)
                For Each row As DataRow In MySQLDataset.Tables("product_media").Rows
                    Protokoll.WriteEntry("  " & row.Item("product_number").ToString, 999)
                Next
                meldungbildfehler &= "Im Shop sind bei " & MySQLDataset.Tables("product_media").Rows.Count.ToString & " Artikeln weitere Bilder zugewiesen. Ein Klick auf 'löschen' löscht die weiteren Bildzuweisungen."
                CmdZuVieleBilder.Enabled = True
            End If
        End If
        LblZuVieleBilder.Text = meldungbildfehler
    End Sub

    Private Sub CmdZuVieleBilder_Click(sender As Object, e As EventArgs) Handles CmdZuVieleBilder.Click
        Dim Bildzuweisung As New SortedList(Of Integer, Integer)
        Dim sqlcommand As String
        Meldung = "Es gibt im Shop Artikel (welche steht im Protokoll), die mehr Bilder zugewiesen haben als hier im ShopConnect hinterlegt sind." & vbNewLine
        Meldung &= "Sollen die Zuweisungen zwischen Artikel und Bildern für die zu vielen Bilder gelöscht werden?"
        ' The default button is No, so pressing Enter does not delete.
        If MessageBox.Show(Meldung, "Löschen", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = DialogResult.No Then Exit Sub
        Protokoll.WriteEntry("Bildzuweisungen sollen gelöscht werden: " & Meldung, 999)
        Bildzuweisung.Clear()
        ' The assignments are read again here instead of reusing the check from Shown, so the
        ' delete condition matches the field assignments as they are now.
        Bildzuweisung = SC6_WelcheBildzuweisung_gibt_es()
        ' Without this guard the loop would add no condition, and cutting four characters would
        ' eat into the WHERE keyword.
        If Bildzuweisung.Count = 0 Then
            CmdZuVieleBilder.Enabled = False
            Exit Sub
        End If
        ' The statement has no product filter. It removes every product_media row in the shop
        ' whose position is not an assigned one, across all articles.
        sqlcommand = "delete from "
        sqlcommand &= " `product_media`"
        sqlcommand &= " WHERE"
        For Each key As KeyValuePair(Of Integer, Integer) In Bildzuweisung
            sqlcommand &= " `product_media`.`position` <> " & key.Key.ToString & " AND "
        Next
        sqlcommand = Strings.Left(sqlcommand, sqlcommand.Length - 4)
        sqlcommand &= ";"
        MySQLExecuteSQLNonQuery(sqlcommand, False)
        MessageBox.Show("überzählige Bildzuweisungen wurden über die Datenbank gelöscht. Nun evtl. Cache leeren im Backend vom Shop.")
        CmdZuVieleBilder.Enabled = False
    End Sub

    ''' <summary>
    ''' Returns the zero-based image positions that have an active, non-blank SC6_BILD field
    ''' assignment for ARTIKEL. Key and value are the same, and the keys are sorted in ascending
    ''' order. Both the check in Shown and the delete use this list.
    ''' </summary>
    Public Function SC6_WelcheBildzuweisung_gibt_es() As SortedList(Of Integer, Integer)
        Dim SC6_Bildnummer As New SortedList(Of Integer, Integer)
        Dim Sqlkommando As String
        Dim Pos As Integer
        SC6_Bildnummer.Clear()

        ' Welche Bilder werden im Shopconnect versucht zuzuweisen? Da gibt es eine Suchmaske über die Feldzuweisungen "ARTIKEL": 
        Sqlkommando = "select Feldname,Feldzuweisung,inaktiv from Feldzuweisungen where Quelltabelle='ARTIKEL' and (Feldname like 'SC6_BILD0%' or Feldname like 'SC6_BILD1%') order by Feldname asc"
        FBFillDataset("Feldzuweisungen", 120, "", Sqlkommando, "", Nothing, Nothing)

        For Each row As DataRow In FBDataset.Tables("Feldzuweisungen").Rows
            ' "SC6_BILD" is eight characters long, so Mid from position 9 yields the number.
            ' "SC6_BILD05" gives 5, which becomes position 4. CInt throws if that suffix is not
            ' numeric.
            Pos = CInt(Mid(row.Item("Feldname").ToString, 9))
            Pos -= 1
            ' The inaktiv flag is compared as text, so only a value reading "false" in any casing
            ' counts as active.
            If row.Item("inaktiv").ToString.ToUpper = "FALSE" And row.Item("Feldzuweisung").ToString.Trim <> "" Then
                ' SortedList.Add throws if two field names yield the same number.
                SC6_Bildnummer.Add(Pos, Pos)
            End If
        Next
        Return SC6_Bildnummer
    End Function

End Class
