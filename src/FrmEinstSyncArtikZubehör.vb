''' <summary>
''' Einstellungen zum Zubehör beim Artikelabgleich, so wie der Abgleich sie liest: NeverUseZubehör
''' (Zubehör nie prüfen) und die Formeln der Feldzuweisungen ArtikelZubehörUebernehmen (Bedingung,
''' ob ein Zubehör übernommen wird) und ArtikelZubehörPosition (Reihenfolge).
''' </summary>
Public Class FrmEinstSyncArtikZubehör

    Private Sub FrmEinstSyncArtikZubehör_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ChkNeverUseZubehör.Checked = CBool(FBGetProgrammParameter("NeverUseZubehör", FBProgramParameterType.BOOLEAN, "APPPARAMETER", Nothing))
        TxtArtikelZubehörUebernehmen.Text = FBGetOneStringValue("Select Feldzuweisung from Feldzuweisungen where Feldzuweisungen.Feldname='ArtikelZubehörUebernehmen';", "", Nothing)
        TxtArtikelZubehörPosition.Text = FBGetOneStringValue("Select Feldzuweisung from Feldzuweisungen where Feldzuweisungen.Feldname='ArtikelZubehörPosition';", "", Nothing)
        Protokoll.WriteEntry("Modul: Einstellungen->Artikel Zubehör wurde aufgerufen", 999)
    End Sub

    Private Sub FrmEinstSyncArtikZubehör_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        FBSetProgrammParameter("NeverUseZubehör", FBProgramParameterType.BOOLEAN, ChkNeverUseZubehör.Checked, "APPPARAMETER", Nothing)
        FBSQL_UpdateOrInsert_Hash(FBSQLUorI_ENUM.UPDATE, "Feldzuweisungen", New Hashtable From {{"Feldzuweisung", TxtArtikelZubehörUebernehmen.Text}}, "where Feldname='ArtikelZubehörUebernehmen'")
        FBSQL_UpdateOrInsert_Hash(FBSQLUorI_ENUM.UPDATE, "Feldzuweisungen", New Hashtable From {{"Feldzuweisung", TxtArtikelZubehörPosition.Text}}, "where Feldname='ArtikelZubehörPosition'")
    End Sub

End Class
