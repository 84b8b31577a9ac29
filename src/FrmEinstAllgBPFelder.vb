''' <summary>
''' Einstellungen → Datenbankzugriff → büro+ Felder: die Felder des ERP, die das Programm liest. Jede Auswahl
''' bietet die Felder (beim Webshopkennzeichen auch die Indizes) der Tabelle an, wie das Objektmodell sie nennt;
''' gespeichert wird der Name unter dem Parameter, den das Programm liest.
''' </summary>
Public Class FrmEinstAllgBPFelder

    Private Sub FrmEinstAllgBPFelder_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        Pure_Formularfelder_Schreiben(Me, "APPPARAMETER", Nothing, Nothing)
    End Sub

    Private Sub FrmEinstAllgBPFelder_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        ' Fill the lists before loading, because a DropDownList only accepts stored values that
        ' match an item.
        Felder(ComboBPArtikel_Webshopkennzeichenfeld, "Artikel", "", "BOOLEAN")
        For Each Index As BpNT.AutoIndexInfo In BPapp.DataSetInfos("Artikel").Indices
            ComboBPArtikel_WebshopkennzeichenIndexfeld.Items.Add(Index.Name)
        Next
        ComboSWArtURL_in_BPArtikel.Items.Add("NIE")
        Felder(ComboSWArtURL_in_BPArtikel, "Artikel", "", "STRING", "WIDESTRING", "MEMO")
        Felder(ComboBPAnspSelFeld_RE, "Ansprechpartner", "SEL", "STRING", "WIDESTRING")
        Felder(ComboBPAnspSelFeld_LI, "Ansprechpartner", "SEL", "STRING", "WIDESTRING")
        Felder(ComboBPVPOSelFeld_WSHOPID, "VorgangPosition", "SEL", "STRING", "WIDESTRING")
        Pure_Formularfelder_Laden(Me, "APPPARAMETER", Nothing, Nothing)

        Protokoll.WriteEntry("Modul Einstellungen büro+ Felder wurde aufgerufen", 999)
    End Sub

    ''' <summary>Offers the names of the table's fields of these types whose names start with Vorsilbe.</summary>
    Private Sub Felder(Auswahl As ComboBox, Tabelle As String, Vorsilbe As String, ParamArray Typen As String())
        For Each Feld As BpNT.AutoField In BPapp.DataSetInfos(Tabelle).CreateDataSet.Fields
            If Typen.Contains(Feld.FieldInfo.FieldType.ToString.ToUpper) AndAlso Feld.Name.ToUpper.StartsWith(Vorsilbe) Then Auswahl.Items.Add(Feld.Name)
        Next
    End Sub

End Class
