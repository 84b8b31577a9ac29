' Writes the price-rule editor controls back to the PREISREGELN row whose id is shown in LblID,
' and saves and reloads when another rule is picked in the list. FelderSpeichern gathers every
' tier text box and link check box into a Hashtable keyed by field name. When the demo-article
' combo is green, it also adds a deduplicated USEDIDENTIFIERS list. It then passes everything to
' FBSQL_UpdateOrInsert_Hash as one UPDATE. The list handler always calls FelderSpeichern before
' Felderladen, so edits to the rule on screen are written before the controls are refilled.
Partial Public Class FrmEinstSyncArtikPreise
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Writes nothing unless LblID holds a real id, so edits made while the label is empty or shows
    ''' the "ID Wert" placeholder are dropped silently.
    ''' </summary>
    Public Sub FelderSpeichern()
        Dim FBValuesPreisregelnUpdate As New Hashtable
        Dim StrUsedIdentifiers As String
        Dim StrUsedID As New HashSet(Of String)
        Dim Identifer As String = ""
        Dim LngID As Long

        If LblID.Text.Trim = "" Or LblID.Text = "ID Wert" Then 'keine ID vergeben fülle keine Felder aus und verwerfe die Änderungen im aktuellen Feld
            Exit Sub
        End If
        ' Only a parsed Long gets past here, which matters because LngID is concatenated straight
        ' into the where clause at the end; a label such as "12a" exits without saving.
        If Not Long.TryParse(LblID.Text, LngID) Then Exit Sub

        FBValuesPreisregelnUpdate.Clear()
        ' Text is stored exactly as typed, with no trimming or number conversion, so an empty box
        ' writes an empty string; Hashtable.Add throws on a repeated key, so each field name may
        ' be added only once.
        FBValuesPreisregelnUpdate.Add("PreisregelArtikelbedingung", TxtPreisregelArtikelbedingung.Text)
        FBValuesPreisregelnUpdate.Add("StaffelpreisAb0", TxtStaffelpreisAb0.Text)
        FBValuesPreisregelnUpdate.Add("StaffelpreisAb1", TxtStaffelpreisAb1.Text)
        FBValuesPreisregelnUpdate.Add("StaffelpreisAb2", TxtStaffelpreisAb2.Text)
        FBValuesPreisregelnUpdate.Add("StaffelpreisAb3", TxtStaffelpreisAb3.Text)
        FBValuesPreisregelnUpdate.Add("StaffelpreisAb4", TxtStaffelpreisAb4.Text)
        FBValuesPreisregelnUpdate.Add("StaffelpreisAb5", TxtStaffelpreisAb5.Text)
        FBValuesPreisregelnUpdate.Add("StaffelpreisAb6", TxtStaffelpreisAb6.Text)
        FBValuesPreisregelnUpdate.Add("StaffelpreisAb7", TxtStaffelpreisAb7.Text)
        FBValuesPreisregelnUpdate.Add("StaffelpreisAb8", TxtStaffelpreisAb8.Text)
        FBValuesPreisregelnUpdate.Add("StaffelpreisAb9", TxtStaffelpreisAb9.Text)
        ' The key casing differs from the control names (Staffelpreisbis versus
        ' TxtStaffelpreisBis); the key string, not the control name, is what reaches the update
        ' call.
        FBValuesPreisregelnUpdate.Add("Staffelpreisbis0", TxtStaffelpreisBis0.Text)
        FBValuesPreisregelnUpdate.Add("Staffelpreisbis1", TxtStaffelpreisBis1.Text)
        FBValuesPreisregelnUpdate.Add("Staffelpreisbis2", TxtStaffelpreisBis2.Text)
        FBValuesPreisregelnUpdate.Add("Staffelpreisbis3", TxtStaffelpreisBis3.Text)
        FBValuesPreisregelnUpdate.Add("Staffelpreisbis4", TxtStaffelpreisBis4.Text)
        FBValuesPreisregelnUpdate.Add("Staffelpreisbis5", TxtStaffelpreisBis5.Text)
        FBValuesPreisregelnUpdate.Add("Staffelpreisbis6", TxtStaffelpreisBis6.Text)
        FBValuesPreisregelnUpdate.Add("Staffelpreisbis7", TxtStaffelpreisBis7.Text)
        FBValuesPreisregelnUpdate.Add("Staffelpreisbis8", TxtStaffelpreisBis8.Text)
        FBValuesPreisregelnUpdate.Add("Staffelpreisbis9", TxtStaffelpreisBis9.Text)
        FBValuesPreisregelnUpdate.Add("StaffelpreisBrutto0", TxtStaffelpreisbrutto0.Text)
        FBValuesPreisregelnUpdate.Add("StaffelpreisBrutto1", TxtStaffelpreisbrutto1.Text)
        FBValuesPreisregelnUpdate.Add("StaffelpreisBrutto2", TxtStaffelpreisbrutto2.Text)
        FBValuesPreisregelnUpdate.Add("StaffelpreisBrutto3", TxtStaffelpreisbrutto3.Text)
        FBValuesPreisregelnUpdate.Add("StaffelpreisBrutto4", TxtStaffelpreisbrutto4.Text)
        FBValuesPreisregelnUpdate.Add("StaffelpreisBrutto5", TxtStaffelpreisbrutto5.Text)
        FBValuesPreisregelnUpdate.Add("StaffelpreisBrutto6", TxtStaffelpreisbrutto6.Text)
        FBValuesPreisregelnUpdate.Add("StaffelpreisBrutto7", TxtStaffelpreisbrutto7.Text)
        FBValuesPreisregelnUpdate.Add("StaffelpreisBrutto8", TxtStaffelpreisbrutto8.Text)
        FBValuesPreisregelnUpdate.Add("StaffelpreisBrutto9", TxtStaffelpreisbrutto9.Text)
        FBValuesPreisregelnUpdate.Add("Staffelpreisnetto0", TxtStaffelpreisnetto0.Text)
        FBValuesPreisregelnUpdate.Add("Staffelpreisnetto1", TxtStaffelpreisnetto1.Text)
        FBValuesPreisregelnUpdate.Add("Staffelpreisnetto2", TxtStaffelpreisnetto2.Text)
        FBValuesPreisregelnUpdate.Add("Staffelpreisnetto3", TxtStaffelpreisnetto3.Text)
        FBValuesPreisregelnUpdate.Add("Staffelpreisnetto4", TxtStaffelpreisnetto4.Text)
        FBValuesPreisregelnUpdate.Add("Staffelpreisnetto5", TxtStaffelpreisnetto5.Text)
        FBValuesPreisregelnUpdate.Add("Staffelpreisnetto6", TxtStaffelpreisnetto6.Text)
        FBValuesPreisregelnUpdate.Add("Staffelpreisnetto7", TxtStaffelpreisnetto7.Text)
        FBValuesPreisregelnUpdate.Add("Staffelpreisnetto8", TxtStaffelpreisnetto8.Text)
        FBValuesPreisregelnUpdate.Add("Staffelpreisnetto9", TxtStaffelpreisnetto9.Text)
        FBValuesPreisregelnUpdate.Add("UVPbrutto0", TxtUVPbrutto0.Text)
        FBValuesPreisregelnUpdate.Add("UVPbrutto1", TxtUVPbrutto1.Text)
        FBValuesPreisregelnUpdate.Add("UVPbrutto2", TxtUVPbrutto2.Text)
        FBValuesPreisregelnUpdate.Add("UVPbrutto3", TxtUVPbrutto3.Text)
        FBValuesPreisregelnUpdate.Add("UVPbrutto4", TxtUVPbrutto4.Text)
        FBValuesPreisregelnUpdate.Add("UVPbrutto5", TxtUVPbrutto5.Text)
        FBValuesPreisregelnUpdate.Add("UVPbrutto6", TxtUVPbrutto6.Text)
        FBValuesPreisregelnUpdate.Add("UVPbrutto7", TxtUVPbrutto7.Text)
        FBValuesPreisregelnUpdate.Add("UVPbrutto8", TxtUVPbrutto8.Text)
        FBValuesPreisregelnUpdate.Add("UVPbrutto9", TxtUVPbrutto9.Text)
        FBValuesPreisregelnUpdate.Add("UVPnetto0", TxtUVPnetto0.Text)
        FBValuesPreisregelnUpdate.Add("UVPnetto1", TxtUVPnetto1.Text)
        FBValuesPreisregelnUpdate.Add("UVPnetto2", TxtUVPnetto2.Text)
        FBValuesPreisregelnUpdate.Add("UVPnetto3", TxtUVPnetto3.Text)
        FBValuesPreisregelnUpdate.Add("UVPnetto4", TxtUVPnetto4.Text)
        FBValuesPreisregelnUpdate.Add("UVPnetto5", TxtUVPnetto5.Text)
        FBValuesPreisregelnUpdate.Add("UVPnetto6", TxtUVPnetto6.Text)
        FBValuesPreisregelnUpdate.Add("UVPnetto7", TxtUVPnetto7.Text)
        FBValuesPreisregelnUpdate.Add("UVPnetto8", TxtUVPnetto8.Text)
        FBValuesPreisregelnUpdate.Add("UVPnetto9", TxtUVPnetto9.Text)
        ' Every Linked and UVPLinked flag is stored as a Boolean taken from its own check box.
        FBValuesPreisregelnUpdate.Add("Linked0", ChkLinked0.Checked)
        FBValuesPreisregelnUpdate.Add("Linked1", ChkLinked1.Checked)
        FBValuesPreisregelnUpdate.Add("Linked2", ChkLinked2.Checked)
        FBValuesPreisregelnUpdate.Add("Linked3", ChkLinked3.Checked)
        FBValuesPreisregelnUpdate.Add("Linked4", ChkLinked4.Checked)
        FBValuesPreisregelnUpdate.Add("Linked5", ChkLinked5.Checked)
        FBValuesPreisregelnUpdate.Add("Linked6", ChkLinked6.Checked)
        FBValuesPreisregelnUpdate.Add("Linked7", ChkLinked7.Checked)
        FBValuesPreisregelnUpdate.Add("Linked8", ChkLinked8.Checked)
        FBValuesPreisregelnUpdate.Add("Linked9", ChkLinked9.Checked)
        FBValuesPreisregelnUpdate.Add("UVPLinked0", ChkUVPLinked0.Checked)
        FBValuesPreisregelnUpdate.Add("UVPLinked1", ChkUVPLinked1.Checked)
        FBValuesPreisregelnUpdate.Add("UVPLinked2", ChkUVPLinked2.Checked)
        FBValuesPreisregelnUpdate.Add("UVPLinked3", ChkUVPLinked3.Checked)
        FBValuesPreisregelnUpdate.Add("UVPLinked4", ChkUVPLinked4.Checked)
        FBValuesPreisregelnUpdate.Add("UVPLinked5", ChkUVPLinked5.Checked)
        FBValuesPreisregelnUpdate.Add("UVPLinked6", ChkUVPLinked6.Checked)
        FBValuesPreisregelnUpdate.Add("UVPLinked7", ChkUVPLinked7.Checked)
        FBValuesPreisregelnUpdate.Add("UVPLinked8", ChkUVPLinked8.Checked)
        FBValuesPreisregelnUpdate.Add("UVPLinked9", ChkUVPLinked9.Checked)

        'USEDIDENTIFIERS editieren
        If ComboBPVorschauDemoArtikelNr.BackColor = Color.LightGreen Then
            'bereite Felder als Suchtermkollektoren vor
            StrUsedIdentifiers = LL19.LL_Get_UsedIdentifierslist(TxtPreisregelArtikelbedingung.Text) 'Start-Condition kann ja auch ein Identifer enthalten

            ' Name matching is case-insensitive through ToUpper and picks the TxtStaffelpreis and
            ' TxtUVP boxes, not the check boxes; CType throws if a control with one of these
            ' prefixes is not a TextBox.
            For Each e As Control In AlleControls
                If e.Name.ToUpper.StartsWith("TXTSTAFFELPREIS") Or e.Name.ToUpper.StartsWith("TXTUVP") Then
                    ' Each box's list is appended after a comma even when it is empty, so the
                    ' combined string can hold blanks and repeats such as "A,,B,A"; the loop below
                    ' removes both.
                    StrUsedIdentifiers = StrUsedIdentifiers & "," & LL19.LL_Get_UsedIdentifierslist(CType(e, TextBox).Text)
                End If
            Next
            'ungleiche ausgeben
            Dim wordsSplit() As String = StrUsedIdentifiers.Split(","c)

            ' Blank or whitespace-only pieces are skipped and the HashSet drops exact repeats, so
            ' "A,,B,A" becomes A and B; pieces are not trimmed, so " A" and "A" would both be
            ' kept.
            For Each word As String In wordsSplit
                Identifer = word
                If Not Identifer.Trim = "" Then StrUsedID.Add(Identifer)
            Next

            ' The set is joined back into a comma list, for example "A,B"; if no box used an
            ' identifier, an empty string is written.
            StrUsedIdentifiers = String.Join(",", StrUsedID)

            FBValuesPreisregelnUpdate.Add("USEDIDENTIFIERS", StrUsedIdentifiers)
        End If

        ' With LngID 42 the condition becomes "where id = 42", so only the rule whose id was shown
        ' on the form is updated.
        FBSQL_UpdateOrInsert_Hash(FBSQLUorI_ENUM.UPDATE, "PREISREGELN", FBValuesPreisregelnUpdate, "where id = " & LngID)

    End Sub

    ''' <summary>
    ''' Shows the wait cursor while the old rule is saved and the newly selected one is loaded, then
    ''' restores the default cursor.
    ''' </summary>
    Private Sub LBoxPreisregeln_SelectedIndexChanged(sender As Object, e As EventArgs) Handles LBoxPreisregeln.SelectedIndexChanged
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor

        ' This must run before Felderladen, because at this point the controls and LblID still
        ' hold the previously shown rule; reversing the order would drop its edits or write the
        ' wrong values.
        FelderSpeichern() 'vor Aktuallisierung noch vorher eingegebeben Felder speichern
        ' Clears the preview so text produced for the previous rule is not left showing with the
        ' new rule's fields.
        TxtVorschau.Text = ""
        Felderladen()

        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default

    End Sub

    ''' <summary>
    ''' Only forwards the selection change to ComboBPVorschauDemoNr_Textchange.
    ''' </summary>
    Private Sub ComboBPVorschauDemoArtikelNr_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ComboBPVorschauDemoArtikelNr.SelectedIndexChanged
        ComboBPVorschauDemoNr_Textchange()
    End Sub
End Class
