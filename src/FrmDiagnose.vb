' Gathers one-off maintenance actions for the sync between the local business database and the
' shop, each behind a button on this form. The actions delete or re-post local records, remove
' shop entities through the Shopware6_* helpers, clear sync and mapping tables, and roll back sync
' parameters. They share the global table objects (BPVorgang, BPAdressen, BPArtikelkategorien and
' others) and the global MySQLDataset, so each handler first selects the index it needs. A handler
' whose work finishes without a message turns its own button light green as a done marker.
Imports System.ComponentModel
Imports BpNT.BpCFields
Imports BpNT.BpCIndices
Imports System
Imports System.Drawing
Imports BpNT
Public Class FrmDiagnose
    Private Sub FrmDiagnose_Load(sender As Object, e As EventArgs) Handles Me.Load
        ' Only these four buttons are reset to the neutral color on load; the other buttons keep
        ' whatever color the designer gave them.
        cmdDelete_s_categories.BackColor = SystemColors.Control
        cmdDBSync.BackColor = SystemColors.Control
        cmdBPArtKatChange.BackColor = SystemColors.Control
        CmdDeleteManufacturer.BackColor = SystemColors.Control


        ' Docks the form 10 pixels from the right screen edge, e.g. screen width 1920 and form
        ' width 400 give Left = 1510.
        Me.Left = My.Computer.Screen.Bounds.Size.Width - Me.Width - 10
        Me.Top = 300
    End Sub

    Private Sub CmdDelete_s_categories_Click(sender As Object, e As EventArgs) Handles cmdDelete_s_categories.Click
        Dim sql As String


        ' hex() returns uppercase hex text, which is why each id is lowercased before it is passed
        ' on or compared with swid.
        sql = "select hex(id) as id from category;"
        Call MySQLFillDataset("category", 14, "", sql, "")
        'Mit MySQL : holen der s_categories swid

        If IsNothing(MySQLDataset.Tables("category")) = False Then
            For Each row As DataRow In MySQLDataset.Tables("category").Rows
                ' A category whose delete call returns "!" keeps its sync_s_categories row, and
                ' every other result removes the row by swid.
                If Shopware6_Category_Delete(row("id").ToString.ToLower) <> "!" Then
                    ' Single quotes are doubled so the id stays inside the SQL string literal.
                    sql = "Delete from sync_s_categories where swid ='" & row("id").ToString.ToLower.Replace("'", "''") & "';"
                    Call FBExecuteSQLNonQuery(sql, Nothing, "")
                End If
            Next
        End If

        cmdDelete_s_categories.BackColor = System.Drawing.Color.LightGreen

        ' Runs CmdDBSync_Click, so clearing categories also resets DBSYNCDATUM and marks that
        ' button green.
        cmdDBSync.PerformClick()
    End Sub

    Private Sub CmdDeleteVorgang_Click(sender As Object, e As EventArgs) Handles cmdDeleteVorgang.Click
        Dim Sql As String

        ' Walks the whole table in ID order and removes documents whose BelegNr starts with
        ' "BEK12-", case-insensitively.
        BPVorgang.Indices("ID").Select()
        BPVorgang.SetKey()
        BPVorgang.First()

        While BPVorgang.Eof = False
            If BPVorgang_BelegNr.Text.ToUpper.StartsWith("BEK12-") Then
                BPVorgang.Delete()
            Else
                ' Next runs only when a record is kept, so each pass either deletes the current
                ' record or steps past it.
                BPVorgang.Next()
            End If
        End While

        ' A second full pass handles the "VBEK12-" prefix.
        BPVorgang.First()


        While BPVorgang.Eof = False
            If BPVorgang_BelegNr.Text.ToUpper.StartsWith("VBEK12-") Then
                BPVorgang.Delete()
            Else
                BPVorgang.Next()
            End If
        End While
        ' Drops the order and order-detail rows from scswflex for the deleted documents, then sets
        ' SYNCZEIT_BESTELLUNGEN_LTZERFOLG back to 2001-01-01.
        Call MySQLExecuteSQLNonQuery("Delete from scswflex where swtable='s_order';", False)
        Call MySQLExecuteSQLNonQuery("Delete from scswflex where swtable='s_order_details';", False)
        Sql = "Update APPParameter set datevalue='2001-01-01' where paraname='SYNCZEIT_BESTELLUNGEN_LTZERFOLG';"
        Call FBExecuteSQLNonQuery(Sql, Nothing, "")
        cmdDeleteVorgang.BackColor = Color.LightGreen
    End Sub

    Private Sub CmdDBSync_Click(sender As Object, e As EventArgs) Handles cmdDBSync.Click

        ' Stores 01/01/1900 as DBSYNCDATUM through the shared parameter helper.
        Call FBSetProgrammParameter("DBSYNCDATUM", FBProgramParameterType.DATE, "01/01/1900", "APPPARAMETER", Nothing)
        cmdDBSync.BackColor = Color.LightGreen
    End Sub

    Private Sub CmdBPArtKatChange_Click(sender As Object, e As EventArgs) Handles cmdBPArtKatChange.Click
        PBarFortschritt.Minimum = 0
        PBarFortschritt.Value = 0
        ' The bar gets one more step than there are records, and the Try below swallows any
        ' overflow of Value past Maximum.
        PBarFortschritt.Maximum = BPArtikelkategorien.RecordCount + 1
        PBarFortschritt.Visible = True

        BPArtikelkategorien.Indices("Nr").Select()
        BPArtikelkategorien.First()
        While BPArtikelkategorien.Eof = False
            ' Each category in Nr order is opened with BPArtikelkategorien_Edit and posted
            ' unchanged by this loop. Next then moves on.
            BPArtikelkategorien_Edit()
            BPArtikelkategorien.Post()
            BPArtikelkategorien.Next()
            Try
                PBarFortschritt.Value += 1
            Catch ex As Exception

            End Try
        End While
        PBarFortschritt.Visible = False
        cmdBPArtKatChange.BackColor = Color.LightGreen
    End Sub

    Private Sub CmdEXIT_Click(sender As Object, e As EventArgs) Handles cmdEXIT.Click
        Me.Close()
    End Sub

    Private Sub CmdBPAdrDelete_Click(sender As Object, e As EventArgs) Handles cmdBPAdrDelete.Click
        Dim von, i As Integer

        ' Range and filter are lifted first so the key lookups below see every address.
        If BPAdressen.IsRanged Then
            BPAdressen.CancelRange()
        End If

        If BPAdressen.Filtered Then BPAdressen.Filtered = False
        ' Lavender marks the run as in progress until the final green.
        cmdBPAdrDelete.BackColor = Color.Lavender

        ' Covers address numbers 10016 through 10042, 27 addresses. For each one it deletes, in
        ' order, its documents, contacts, postal addresses and finally the address record.
        von = 10016
        For i = von To 10042
            If BPVorgang.IsRanged Then BPVorgang.CancelRange()
            BPVorgang.First()
            BPVorgang.Indices("AdrNr").Select()
            BPVorgang.SetKey()
            BPVorgang.Fields("AdrNr").AsString = i.ToString
            ' KeyFieldCount = 1 matches on AdrNr alone, so GotoKey lands on the first document of
            ' that address. The loop stops once AdrNr changes or the table ends.
            BPVorgang.KeyFieldCount = 1
            If BPVorgang.GotoKey() = True Then
                While BPVorgang.Eof = False And BPVorgang.Fields("AdrNr").AsString = i.ToString
                    BPVorgang.Edit()
                    BPVorgang.Delete()

                End While
            End If
            BPAnsprechpartner.Indices("AdrNrAnsNrAspNr").Select()
            BPAnsprechpartner.SetKey()
            BPAnsprechpartner_AdrNr.AsString = i.ToString
            BPAnsprechpartner.KeyFieldCount = 1
            If BPAnsprechpartner.GotoKey() = True Then
                While BPAnsprechpartner.Eof = False And BPAnsprechpartner_AdrNr.AsString = i.ToString
                    BPAnsprechpartner.Delete()
                End While
            End If

            BPAnschriften.Indices("AdrNrAnsNr").Select()
            BPAnschriften.SetKey()
            BPAnschriften_AdrNr.AsString = i.ToString
            BPAnschriften.KeyFieldCount = 1
            If BPAnschriften.GotoKey() = True Then
                While BPAnschriften.Eof = False And BPAnschriften_AdrNr.AsString = i.ToString
                    BPAnschriften.Delete()
                End While
            End If

            BPAdressen.Indices("Nr").Select()
            BPAdressen.SetKey()
            BPAdressen_AdrNr.AsString = i.ToString
            ' No KeyFieldCount is set here, and a failing Delete is ignored so the remaining
            ' numbers still get processed.
            If BPAdressen.GotoKey = True Then
                Try
                    BPAdressen.Delete()
                Catch ex As Exception

                End Try

            End If
        Next
        ' BPADRNR_NEU_AB is set back to 10016, the first number of the removed block. The address
        ' download time goes to 01.01.2000 and CUSTOMER_DUBLETTE is emptied.
        Call FBExecuteSQLNonQuery("Update APPParameter set Stringvalue='10016' where paraname='BPADRNR_NEU_AB';", Nothing, "")
        Call FBSetProgrammParameter("SYNCZEIT_ADRESSEDOWN_LTZERFOLG", FBProgramParameterType.DATE, "01.01.2000", "APPPARAMETER", Nothing)
        Call FBDeleteTableContent("CUSTOMER_DUBLETTE", Nothing)

        ' Removes contacts left without any AdrNr. A null or empty AdrNr counts as missing through
        ' StringNOTDBNull.
        BPAnsprechpartner.First()
        While BPAnsprechpartner.Eof = False
            If StringNOTDBNull(BPAnsprechpartner.Fields("AdrNr").Text, "") = "" Then
                BPAnsprechpartner.Edit()
                BPAnsprechpartner.Delete()
            Else
                BPAnsprechpartner.Next()
            End If
        End While

        ' Does the same cleanup for postal addresses with no AdrNr.
        BPAnschriften.First()
        While BPAnschriften.Eof = False
            If StringNOTDBNull(BPAnschriften.Fields("AdrNr").Text, "") = "" Then
                BPAnschriften.Edit()
                BPAnschriften.Delete()
            Else
                BPAnschriften.Next()
            End If
        End While
        ' Clears the CS_SC6 mapping rows for customers, customer addresses, orders and order line
        ' items, then empties HashSWorderidBPBelegNr. Any exception from Clear is ignored.
        MySQLExecuteSQLNonQuery("Delete from CS_SC6 where swtable='customer' or swtable='customer_address' or swtable='order' or swtable='orderlineitem';", False)
        Try
            HashSWorderidBPBelegNr.Clear()
        Catch ex As Exception

        End Try

        cmdBPAdrDelete.BackColor = Color.LightGreen

    End Sub


    Private Sub CmdDeleteCache_Click(sender As Object, e As EventArgs) Handles CmdDeleteCache.Click
        Dim result As String
        ' An empty result counts as success and turns the button green. Any other text is shown to
        ' the user instead.
        result = Shopware6_APICacheLeeren()
        If result = "" Then
            CmdDeleteCache.BackColor = Color.LightGreen
        Else
            MessageBox.Show(result)
        End If
    End Sub

    Private Sub CmdGetShopwareVersion_Click(sender As Object, e As EventArgs) Handles CmdGetShopwareVersion.Click


    End Sub

    Private Sub CmdDeleteFTPQueue_Click(sender As Object, e As EventArgs) Handles CmdDeleteFTPQueue.Click
        ' Empties MEDIAQUEUE, and the button color stays unchanged here.
        FBDeleteTableContent("MEDIAQUEUE", Nothing)
    End Sub

    Private Sub CmdDeleteManufacturer_Click(sender As Object, e As EventArgs) Handles CmdDeleteManufacturer.Click


        ' Deletes four fixed manufacturer ids, lowercased like the category ids. Each call's
        ' result is ignored.
        Shopware6_Manufacturer_Delete("07AFCFEB9725469CACB0030000003183".ToLower)
        Shopware6_Manufacturer_Delete("07AFCFEB9725469CACB0030000003464".ToLower)
        Shopware6_Manufacturer_Delete("07AFCFEB9725469CACB0030000007328".ToLower)
        Shopware6_Manufacturer_Delete("07AFCFEB9725469CACB0030000007332".ToLower)


        CmdDeleteManufacturer.BackColor = Color.LightGreen
    End Sub

    Private Sub CmdArtikelÄndern_Click(sender As Object, e As EventArgs) Handles CmdArtikelÄndern.Click
        Dim alartikel As New List(Of String)

        alartikel.Add("WT-1000100")
        alartikel.Add("WT-1000102")
        alartikel.Add("WT-1000103")

        ' The three article numbers are looked up one at a time on the Nr index. A number that is
        ' not found is skipped, and each found article goes through BPArtikel_Edit and is posted.
        BPArtikel.Indices("Nr").Select()
        For Each datensatz In alartikel
            BPArtikel.SetKey()
            BPArtikel.Fields("ArtNr").AsString = datensatz
            If BPArtikel.GotoKey() Then
                BPArtikel_Edit()

                BPArtikel.Post()
            End If

        Next

    End Sub


    Private Sub CmdDeleteShopartikel_Click(sender As Object, e As EventArgs) Handles CmdDeleteShopartikel.Click
        ' Deletes three fixed product ids in the shop, lowercased before the call. Each call's
        ' result is ignored.
        Dim listeswid As List(Of String) = New List(Of String)

        listeswid.Clear()


        listeswid.Add("07AFCFEB9725469CACB0010000531301")
        listeswid.Add("07AFCFEB9725469CACB0010000611987")
        listeswid.Add("07AFCFEB9725469CACB0010000711863")


        For Each swid In listeswid
            Shopware6_Product_Delete(swid.ToLower)
        Next
    End Sub

    Private Sub CmdShopAdresseEinlesen_Click(sender As Object, e As EventArgs) Handles CmdShopAdresseEinlesen.Click
        'Ruft ein Adressobjekt ab (temporär).

        Dim sql, a As String
        Dim MyTimerBP As New Stopwatch

        ' Loads the active, visible, download-direction field mappings with a non-empty
        ' FELDZUWEISUNG for ADRESSE, ANSCHRIFT and ANSPRECHPARTNER into three named datasets,
        ' sorted by feldname. This happens before the two BPAdresse_Anlegen60 calls.
        sql = "Select * from Feldzuweisungen where UPPER(Feldzuweisungen.zielTabelle)='" & "ADRESSE" & "' and char_length(FELDZUWEISUNG)>0 and UPPER(Feldzuweisungen.upordown)='DOWN' and UPPER(Feldzuweisungen.inaktiv)='FALSE' " & " and invisible=0 order by feldname;"
        FBFillDataset("FELDZUWEISUNGEN_ADRESSE", 21, "", sql, "", Nothing, Nothing)
        sql = "Select * from Feldzuweisungen where UPPER(Feldzuweisungen.zielTabelle)='" & "ANSCHRIFT" & "' and char_length(FELDZUWEISUNG)>0 and UPPER(Feldzuweisungen.upordown)='DOWN' and UPPER(Feldzuweisungen.inaktiv)='FALSE'" & " and invisible=0 order by feldname;"
        FBFillDataset("Feldzuweisungen_Anschrift", 22, "", sql, "", Nothing, Nothing)
        sql = "Select * from Feldzuweisungen where UPPER(Feldzuweisungen.zielTabelle)='" & "ANSPRECHPARTNER" & "' and char_length(FELDZUWEISUNG)>0 and UPPER(Feldzuweisungen.upordown)='DOWN' and UPPER(Feldzuweisungen.inaktiv)='FALSE'" & " and invisible=0 order by feldname;"
        FBFillDataset("Feldzuweisungen_Ansprechpartner", 23, "", sql, "", Nothing, Nothing)

        ' Sets custom_fields to NULL for one fixed customer and all its addresses before that
        ' customer is read.
        Call MySQLExecuteSQLNonQuery("Update customer set customer.custom_fields=NULL where customer.id=unhex('d1a6d880edd843f38d28738729b59e63');", False)
        Call MySQLExecuteSQLNonQuery("Update customeraddress set customeraddress.custom_fields=NULL where customeraddress.customer_id=unhex('d1a6d880edd843f38d28738729b59e63');", False)


        ' Each BPAdresse_Anlegen60 call is timed separately with a restarted stopwatch. Both
        ' results and times go into one message.
        MyTimerBP.Restart()
        a = BPAdresse_Anlegen60("d1a6d880edd843f38d28738729b59e63", False, "", 0)
        a = "1. Fertig - " & a & " Zeit: " & MyTimerBP.ElapsedMilliseconds.ToString & " ms"

        MyTimerBP.Restart()
        a &= vbCrLf & "2. Fertig - " & BPAdresse_Anlegen60("653fab1124de4f1795faadf1c1416d48", False, "", 0) & " Zeit: " & MyTimerBP.ElapsedMilliseconds.ToString & " ms"

        MessageBox.Show(a)
    End Sub

    Private Sub Cmd2KatÄndern_Click(sender As Object, e As EventArgs) Handles Cmd2KatÄndern.Click
        If BPArtikelkategorien.IsRanged Then
            BPArtikelkategorien.CancelRange()
        End If
        ' Looks up categories 1011 and 1014 by Nr and posts each after Edit without setting any
        ' field.
        BPArtikelkategorien.Indices("Nr").Select()
        BPArtikelkategorien.SetKey()
        BPArtikelkategorien.Fields("Nr").AsInteger = 1011
        BPArtikelkategorien.GotoKey()
        BPArtikelkategorien.Edit()
        BPArtikelkategorien.Post()

        BPArtikelkategorien.Indices("Nr").Select()
        BPArtikelkategorien.SetKey()
        BPArtikelkategorien.Fields("Nr").AsInteger = 1014
        BPArtikelkategorien.SetKey()
        BPArtikelkategorien.GotoKey()
        BPArtikelkategorien.Edit()
        BPArtikelkategorien.Post()

    End Sub

    Private Sub CmdDGVDownloadfüllen_Click(sender As Object, e As EventArgs) Handles CmdDGVDownloadfüllen.Click
        ' Writes 150 numbered green status lines into the BESTELLUNG status table, e.g. "1 - Alle
        ' Adressen abgeglichen." up to "150 - …".
        For i As Integer = 1 To 150

            Abgleich_DGVStatus_Eintragen_Ohne_Datatable(DGVStatustabelle.BESTELLUNG, i.ToString & " - Alle Adressen abgeglichen.", Meldungsfarbe.grün)
        Next
    End Sub

    Private Sub CmdAusprägungenAnlegen_Click(sender As Object, e As EventArgs) Handles CmdAusprägungenAnlegen.Click
        ' The form is hidden during the inserts. FARBECS2 is created only when the FARBECS1 insert
        ' returned an empty string.
        Me.Visible = False

        If Shopware6_Property_AusprägungInsert("FARBECS1") = "" Then
            If Shopware6_Property_AusprägungInsert("FARBECS2") = "" Then
            End If
        End If
        Me.Visible = True
    End Sub

    Private Sub CmdVarianteAnlegen_Click(sender As Object, e As EventArgs) Handles CmdVarianteAnlegen.Click
        Me.Visible = False
        ' Each value is inserted only if the previous insert returned an empty string. The chain
        ' covers rot, gelb and blau under FARBECS1, then grau and schwarz under FARBECS2, each
        ' with its fixed id.
        If Shopware6_Property_VarianteInsert("FARBECS1", "c36e3f98925941ed84256dc069a28297", "rot") = "" Then
            If Shopware6_Property_VarianteInsert("FARBECS1", "c36e3f98925941ed84256dc069a28297", "gelb") = "" Then
                If Shopware6_Property_VarianteInsert("FARBECS1", "c36e3f98925941ed84256dc069a28297", "blau") = "" Then
                    If Shopware6_Property_VarianteInsert("FARBECS2", "cfa1a50c53224ae49b8163bc66b9a1c0", "grau") = "" Then
                        If Shopware6_Property_VarianteInsert("FARBECS2", "cfa1a50c53224ae49b8163bc66b9a1c0", "schwarz") = "" Then
                        End If
                    End If
                End If
            End If
        End If
        Me.Visible = True
    End Sub
End Class
