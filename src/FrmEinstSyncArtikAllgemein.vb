''' <summary>
''' Edits which article selection field supplies the shop ID and stores it in the field mapping
''' table. Load restores the saved form values from APPPARAMETER and initialises the article data.
''' Shown then fills the combo box with the DOUBLE and FLOAT selection fields and preselects the
''' entry matching the hidden text box. Choosing an entry copies its SEL prefix into that text box.
''' On closing, a non-blank prefix is written into six mapping columns, and the form values are
''' saved back.
''' </summary>
Public Class FrmEinstSyncArtikAllgemein

    Private Sub FrmEinstSyncArtikelAllgemein_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        Dim sql As String
        ' A blank field skips all six updates, but the form values are still saved below.
        If Trim(txtBPARTSelFeld_SCSWWSHOPID.Text) <> "" Then
        ' Each update writes "ARTIKEL." plus the upper-cased field, e.g. "sel3" becomes
        ' "ARTIKEL.SEL3", into one column of the OXID row. Single quotes are doubled so the value
        ' stays inside the SQL literal.
        sql = "Update Feldzuweisungen set " &
            " Feldzuweisung='" & "ARTIKEL." & txtBPARTSelFeld_SCSWWSHOPID.Text.ToUpper.Replace("'", "''") & "'" &
            " where Feldzuweisungen.Quelltabelle='ARTIKEL' and zieltabelle='oxarticles' and Feldname='OXID';"
        Dim xreturn As String = ""
        FBExecuteSQLNonQuery(sql, Nothing, xreturn)

        sql = "Update Feldzuweisungen set " &
            " UsedIdentifiers='" & "ARTIKEL." & txtBPARTSelFeld_SCSWWSHOPID.Text.ToUpper.Replace("'", "''") & "'" &
            " where Feldzuweisungen.Quelltabelle='ARTIKEL' and zieltabelle='oxarticles' and Feldname='OXID';"
        xreturn = ""
        FBExecuteSQLNonQuery(sql, Nothing, xreturn)

        sql = "Update Feldzuweisungen set " &
            " Vorgabe='" & "ARTIKEL." & txtBPARTSelFeld_SCSWWSHOPID.Text.ToUpper.Replace("'", "''") & "'" &
            " where Feldzuweisungen.Quelltabelle='ARTIKEL' and zieltabelle='oxarticles' and Feldname='OXID';"
        xreturn = ""
        FBExecuteSQLNonQuery(sql, Nothing, xreturn)

        ' The same three columns are written again for the oxartextends target row.
        sql = "Update Feldzuweisungen set " &
            " Feldzuweisung='" & "ARTIKEL." & txtBPARTSelFeld_SCSWWSHOPID.Text.ToUpper.Replace("'", "''") & "'" &
            " where Feldzuweisungen.Quelltabelle='ARTIKEL' and zieltabelle='oxartextends' and Feldname='OXID';"
        xreturn = ""
        FBExecuteSQLNonQuery(sql, Nothing, xreturn)

        sql = "Update Feldzuweisungen set " &
           " UsedIdentifiers='" & "ARTIKEL." & txtBPARTSelFeld_SCSWWSHOPID.Text.ToUpper.Replace("'", "''") & "'" &
           " where Feldzuweisungen.Quelltabelle='ARTIKEL' and zieltabelle='oxartextends' and Feldname='OXID';"
        xreturn = ""
        FBExecuteSQLNonQuery(sql, Nothing, xreturn)

        sql = "Update Feldzuweisungen set " &
           " Vorgabe='" & "ARTIKEL." & txtBPARTSelFeld_SCSWWSHOPID.Text.ToUpper.Replace("'", "''") & "'" &
           " where Feldzuweisungen.Quelltabelle='ARTIKEL' and zieltabelle='oxartextends' and Feldname='OXID';"
        xreturn = ""
        FBExecuteSQLNonQuery(sql, Nothing, xreturn)

        End If

        ' This runs whether or not the updates ran, and saves the field that Load restores from
        ' APPPARAMETER.
        Pure_Formularfelder_Schreiben(Me, "APPPARAMETER", Nothing, Nothing)

    End Sub

    Private Sub FrmEinstSyncArtikelAllgemein_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' The hidden text box is restored here, before Shown reads it to preselect the combo
        ' entry.
        Pure_Formularfelder_Laden(Me, "APPPARAMETER", Nothing, Nothing)
        Protokoll.WriteEntry("Modul: Einstellungen->Artikel Allgemein wurde aufgerufen", 999)

        BPArtikel_Initialisieren(True)
    End Sub

    Private Sub FrmEinstSyncArtikelAllgemein_Shown(sender As Object, e As EventArgs) Handles MyBase.Shown
        If IsIde() = False Then
            ' Outside the IDE the text box is shrunk out of sight, but it still holds the value
            ' that closing writes.
            txtBPARTSelFeld_SCSWWSHOPID.Size = New Size(0, 0)
        End If

        Dim BPSelFeldComboString As String

        ComboBPARTSelFeld_SCSWWSHOPID.Items.Clear()

        ' Only DOUBLE or FLOAT fields become entries, in the form "SEL<number> - <info> - <type>".
        For Each kvp As DictionaryEntry In mdlbpkonstArtikel.BPSelFeldArtikel

            BPSelFeld = CType(kvp.Value, mdlBPNext.BPSelFeldStruct)
            ' ComboBox mit Selektionsfelder füllen und der Name hinzufügen
            If BPSelFeld.Fieldtype.ToString().ToUpper = "DOUBLE" Or BPSelFeld.Fieldtype.ToString().ToUpper = "FLOAT" Then
                BPSelFeldComboString = "SEL" & BPSelFeld.SelNumber & " - " & BPSelFeld.Fieldinfo & " - " &
                                        BPSelFeld.Fieldtype.ToString()
                ComboBPARTSelFeld_SCSWWSHOPID.Items.Add(BPSelFeldComboString)
            End If
        Next
        ' The method stops here before Comboseleintragen. Closing the form still writes the
        ' current text box value if it is not empty.
        If ComboBPARTSelFeld_SCSWWSHOPID.Items.Count = 0 Then
            MessageBox.Show("Kein SCSWWSHOPID Selektionsfeld bei den Artikelkategorien gefunden - das muss im büro+ angelegt sein!")
            Exit Sub
        End If

        Comboseleintragen()

    End Sub

    Private Sub ComboBPARTSelFeld_SCSWWSHOPID_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ComboBPARTSelFeld_SCSWWSHOPID.SelectedIndexChanged

        txtBPARTSelFeld_SCSWWSHOPID.Focus()
        ' Steht hier die Nummer drin
        txtBPARTSelFeld_SCSWWSHOPID.Text = Trim(
            Microsoft.VisualBasic.Left(ComboBPARTSelFeld_SCSWWSHOPID.Text,
            InStr(ComboBPARTSelFeld_SCSWWSHOPID.Text, "-") - 1))

    End Sub

    ''' <summary>
    ''' The first entry whose prefix equals the text box is selected. With no match, the selection
    ''' is left unchanged. Setting SelectedIndex raises SelectedIndexChanged, which writes the same
    ''' prefix back into the text box.
    ''' </summary>
    Public Sub Comboseleintragen()
        Dim MItemID As String = ""
        Dim i As Integer = 0

        MItemID = Trim(txtBPARTSelFeld_SCSWWSHOPID.Text)

        For i = 0 To (ComboBPARTSelFeld_SCSWWSHOPID.Items.Count - 1)
            If Trim(Microsoft.VisualBasic.Left(ComboBPARTSelFeld_SCSWWSHOPID.Items(i).ToString(),
                InStr(ComboBPARTSelFeld_SCSWWSHOPID.Items(i).ToString(), "-") - 1)) = MItemID Then
                ComboBPARTSelFeld_SCSWWSHOPID.SelectedIndex = i
                Exit Sub
            End If
        Next

    End Sub

End Class
