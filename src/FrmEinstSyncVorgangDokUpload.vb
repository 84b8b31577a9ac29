' Settings dialog for a document upload: three folder paths, three filename patterns (the GS, LS
' and RE boxes), an on/off checkbox and a sample filename. On Shown it fills the help labels,
' loads the fields through Pure_Formularfelder_Laden, applies the checkbox state and makes the RE
' pattern box the active one. AktuellesControl holds whichever pattern box last got focus; that
' box is painted cyan, and Vorschau tests its pattern against the sample filename. On closing,
' trailing backslashes are stripped and the fields are saved through
' Pure_Formularfelder_Schreiben.
Imports System.Text.RegularExpressions

Public Class FrmEinstSyncVorgangDokUpload
    ''' <summary>
    ''' Pattern box whose text Vorschau uses; the GotFocus handlers cast it to TextBox to reset its
    ''' colour, so it must only ever hold one of the pattern TextBoxes.
    ''' </summary>
    Private AktuellesControl As Control


    Private Sub FrmEinstSyncVorgangDokUpload_Shown(sender As Object, e As EventArgs) Handles MyBase.Shown
        ' Hinweis anwachsen lassen
        Meldung = "Prinzip wie folgt:" & vbCrLf
        Meldung += "Es gibt einen Ordner, in dem alle Rechnungen, Lieferscheine, Gutschriften und Stornorechnungen als PDF gesammelt werden." & vbCrLf
        Meldung += "Das System scannt nun alle Dateien in diesem Ordner durch und versucht eine Verbindung zu einer vorhandenen Shop Bestellung herzustellen." & vbCrLf
        Meldung += "Alle Dateien, die zuweisbar sind werden zu der entsprechenden Bestellung im Shop hochgeladen. Im Anschluß wird diese Datei in den Archivordner verschoben." & vbCrLf
        Meldung += "Alle Dateien, die nicht zugewiesen werden können, werden in einen anderen Archivordner verschoben." & vbCrLf
        Meldung += "Somit ist der eigentliche Ordner nach einer Abarbeitung üblicherweise leer." & vbCrLf
        LblHinweis.Text = Meldung

        ' Hinweis Reg EX
        Meldung = "Setzen Sie jeweils den 'Regulären Ausdruck' um aus einem vorhandenen Dateinamen zu der Belegnummer zu kommen." & vbCrLf
        Meldung += "Beispiel: Dateiname: 'Rechnung RE22-12345 für Kunde 10123.pdf' ergibt regulären Ausdruck: 'RE\d{2}-\d{5}'" & vbCrLf
        Meldung += "Beispiel: Dateiname: 'Rechnung RE12345.pdf'  ergibt regulären Ausdruck: 'RE\d{5}'" & vbCrLf
        Meldung += "Beispiel: Dateiname: 'Gutschrift GS2022-12345.pdf'  ergibt regulären Ausdruck: 'GS\d{4}-\d{5}'" & vbCrLf
        Meldung += "Geben Sie unsinnige Sachen ein, wenn es beispielsweise gar keine Gutschriftdateien gibt. Beispielsweise: GutschriftNichtVorhanden"
        LblRegExHinweis.Text = Meldung

        ' Laden 
        Pure_Formularfelder_Laden(Me, "APPPARAMETER", Nothing, Nothing)

        ' Runs after the load call, so the enabled state follows whatever checkbox value that call
        ' leaves behind.
        FelderAktivieren(ChkVorgangDokUpload_Aktiv.Checked)

        LblVorschau.Text = ""

        ' The sample is overwritten on every Shown, so any stored sample value is replaced; with
        ' the default RE pattern from the help text it would preview "RE22-12345".
        TxtVorgangDokUpload_Musterdateiname.Text = "Rechnung RE22-12345 Kunde 10212.pdf"
        ' Setting this only after loading matters: TextChanged events raised during loading reach
        ' Vorschau while this is still Nothing, so they exit early instead of testing a
        ' half-loaded pattern.
        AktuellesControl = TxtVorgangDokUploadRE_RegEx                        ' Default Blödsinn einsetzen
        TxtVorgangDokUploadRE_RegEx.BackColor = Color.Cyan

        Vorschau()
    End Sub

    Private Sub FrmEinstSyncVorgangDokUpload_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        Dim Verz As String

        Verz = TxtVorgangDokUpload_OrdnerPDF.Text.Trim
        ' Only one trailing backslash is removed, e.g. "D:\Scan\" becomes "D:\Scan" but
        ' "D:\Scan\\" becomes "D:\Scan\"; the trimmed spaces are written back only when a
        ' backslash was found.
        If Verz.EndsWith("\") Then TxtVorgangDokUpload_OrdnerPDF.Text = Strings.Left(Verz, Len(Verz) - 1)

        Verz = TxtVorgangDokUpload_OrdnerArchivPDF.Text.Trim
        If Verz.EndsWith("\") Then TxtVorgangDokUpload_OrdnerArchivPDF.Text = Strings.Left(Verz, Len(Verz) - 1)

        Verz = TxtVorgangDokUpload_OrdnerArchivUngültigPDF.Text.Trim
        If Verz.EndsWith("\") Then TxtVorgangDokUpload_OrdnerArchivUngültigPDF.Text = Strings.Left(Verz, Len(Verz) - 1)

        ' Writing happens after the three trims, so the stored paths carry no single trailing
        ' backslash.
        Pure_Formularfelder_Schreiben(Me, "APPPARAMETER", Nothing, Nothing)
    End Sub

    Private Sub ChkVorgangDokUpload_Aktiv_CheckedChanged(sender As Object, e As EventArgs) Handles ChkVorgangDokUpload_Aktiv.CheckedChanged
        FelderAktivieren(ChkVorgangDokUpload_Aktiv.Checked)
    End Sub

    Public Sub FelderAktivieren(Einschalten As Boolean)
        TxtVorgangDokUpload_OrdnerArchivPDF.Enabled = Einschalten
        TxtVorgangDokUpload_OrdnerArchivUngültigPDF.Enabled = Einschalten
        TxtVorgangDokUpload_OrdnerPDF.Enabled = Einschalten

        CmdVorgangDokUpload_OrdnerArchivPDF.Enabled = Einschalten
        CmdVorgangDokUpload_OrdnerArchivUngültigPDF.Enabled = Einschalten
        CmdVorgangDokUpload_OrdnerPDF.Enabled = Einschalten

        TxtVorgangDokUploadGS_RegEx.Enabled = Einschalten
        TxtVorgangDokUploadLS_RegEx.Enabled = Einschalten
        TxtVorgangDokUploadRE_RegEx.Enabled = Einschalten

        TxtVorgangDokUpload_Musterdateiname.Enabled = Einschalten
    End Sub

    Private Sub CmdVorgangDokUpload_OrdnerPDF_Click(sender As Object, e As EventArgs) Handles CmdVorgangDokUpload_OrdnerPDF.Click
        Dim folder As FolderBrowserDialog = New FolderBrowserDialog

        Cursor.Current = Cursors.WaitCursor

        folder.ShowNewFolderButton = True

        ' An empty box leaves SelectedPath unset, so the dialog opens at its default location.
        If Len(TxtVorgangDokUpload_OrdnerPDF.Text) > 0 Then
            ' An exception from assigning SelectedPath is swallowed, and the dialog simply opens
            ' without a preselected folder.
            Try
                folder.SelectedPath = TxtVorgangDokUpload_OrdnerPDF.Text
            Catch ex As Exception
                'Irgendwie versucht das Selectedpath Verzeichnis zu lesen. Da hat der Pfad anscheinend irgend ein Sonderzeichen
            End Try
        End If

        Cursor.Current = Cursors.Default

        ' On Cancel the text box keeps its previous path.
        If folder.ShowDialog = DialogResult.OK Then
            TxtVorgangDokUpload_OrdnerPDF.Text = folder.SelectedPath
        End If

        folder.Dispose()
    End Sub

    Private Sub CmdVorgangDokUpload_OrdnerArchivPDF_Click(sender As Object, e As EventArgs) Handles CmdVorgangDokUpload_OrdnerArchivPDF.Click
        Dim folder As FolderBrowserDialog = New FolderBrowserDialog

        Cursor.Current = Cursors.WaitCursor

        folder.ShowNewFolderButton = True

        If Len(TxtVorgangDokUpload_OrdnerArchivPDF.Text) > 0 Then
            Try
                folder.SelectedPath = TxtVorgangDokUpload_OrdnerArchivPDF.Text
            Catch ex As Exception
                'Irgendwie versucht das Selectedpath Verzeichnis zu lesen. Da hat der Pfad anscheinend irgend ein Sonderzeichen
            End Try
        End If

        Cursor.Current = Cursors.Default

        If folder.ShowDialog = DialogResult.OK Then
            TxtVorgangDokUpload_OrdnerArchivPDF.Text = folder.SelectedPath
        End If

        folder.Dispose()
    End Sub

    Private Sub CmdVorgangDokUpload_OrdnerArchivUngültigPDF_Click(sender As Object, e As EventArgs) Handles CmdVorgangDokUpload_OrdnerArchivUngültigPDF.Click
        Dim folder As FolderBrowserDialog = New FolderBrowserDialog

        Cursor.Current = Cursors.WaitCursor

        folder.ShowNewFolderButton = True

        If Len(TxtVorgangDokUpload_OrdnerArchivUngültigPDF.Text) > 0 Then
            Try
                folder.SelectedPath = TxtVorgangDokUpload_OrdnerArchivUngültigPDF.Text
            Catch ex As Exception
                'Irgendwie versucht das Selectedpath Verzeichnis zu lesen. Da hat der Pfad anscheinend irgend ein Sonderzeichen
            End Try
        End If

        Cursor.Current = Cursors.Default

        If folder.ShowDialog = DialogResult.OK Then
            TxtVorgangDokUpload_OrdnerArchivUngültigPDF.Text = folder.SelectedPath
        End If

        folder.Dispose()
    End Sub

    ''' <summary>
    ''' Any text change, including changes made while loading, reruns the preview; Vorschau always
    ''' uses the active box, which for typing is this one because focus made it active.
    ''' </summary>
    Private Sub TxtVorgangDokUploadGS_Dateiname_TextChanged(sender As Object, e As EventArgs) Handles TxtVorgangDokUploadGS_RegEx.TextChanged
        Vorschau()
    End Sub

    Private Sub TxtVorgangDokUploadGS_RegEx_GotFocus(sender As Object, e As EventArgs) Handles TxtVorgangDokUploadGS_RegEx.GotFocus
        ' Resets the previous active box to white before switching, so only one pattern box is
        ' cyan at a time.
        CType(AktuellesControl, TextBox).BackColor = Color.White
        AktuellesControl = TxtVorgangDokUploadGS_RegEx
        TxtVorgangDokUploadGS_RegEx.BackColor = Color.Cyan
        Vorschau()
    End Sub

    Private Sub TxtVorgangDokUploadLS_Dateiname_TextChanged(sender As Object, e As EventArgs) Handles TxtVorgangDokUploadLS_RegEx.TextChanged
        Vorschau()
    End Sub

    Private Sub TxtVorgangDokUploadLS_RegEx_GotFocus(sender As Object, e As EventArgs) Handles TxtVorgangDokUploadLS_RegEx.GotFocus
        CType(AktuellesControl, TextBox).BackColor = Color.White
        AktuellesControl = TxtVorgangDokUploadLS_RegEx
        TxtVorgangDokUploadLS_RegEx.BackColor = Color.Cyan
        Vorschau()
    End Sub

    Private Sub TxtVorgangDokUploadRE_Dateiname_TextChanged(sender As Object, e As EventArgs) Handles TxtVorgangDokUploadRE_RegEx.TextChanged
        Vorschau()
    End Sub

    Private Sub TxtVorgangDokUploadre_RegEx_GotFocus(sender As Object, e As EventArgs) Handles TxtVorgangDokUploadRE_RegEx.GotFocus
        CType(AktuellesControl, TextBox).BackColor = Color.White
        AktuellesControl = TxtVorgangDokUploadRE_RegEx
        TxtVorgangDokUploadRE_RegEx.BackColor = Color.Cyan
        Vorschau()
    End Sub

    ''' <summary>
    ''' Shows in LblVorschau what the active pattern extracts from the sample filename: green with
    ''' the matched text, or pink with a notice.
    ''' </summary>
    Public Sub Vorschau()
        Dim Matches As Match


        ' Guards the time before Shown sets the active box, when the casts below would have
        ' nothing to work on.
        If IsNothing(AktuellesControl) Then Exit Sub
        Try
            ' A syntactically invalid pattern, e.g. an unclosed "RE\d{2", makes Regex.Match throw;
            ' the catch then leaves LblVorschau showing its previous result.
            Matches = Regex.Match(TxtVorgangDokUpload_Musterdateiname.Text, CType(AktuellesControl, TextBox).Text)
        Catch ex As Exception
            Exit Sub
        End Try


        ' Only the first match counts: for "Rechnung RE22-12345 Kunde 10212.pdf" and
        ' "RE\d{2}-\d{5}", Matches.ToString gives "RE22-12345". An empty pattern succeeds with an
        ' empty match, giving a blank green label.
        If Matches.Success Then
            LblVorschau.Text = Matches.ToString
            LblVorschau.BackColor = Color.LightGreen
        Else
            ' Reached for a valid pattern that finds nothing, such as the help text's
            ' "GutschriftNichtVorhanden".
            LblVorschau.Text = "<Im Musterdateinamen kann keine Belegnummer erkannt werden>"
            LblVorschau.BackColor = Color.LightPink
        End If
    End Sub

    ''' <summary>
    ''' Editing the sample filename retests it against whichever pattern box is currently active.
    ''' </summary>
    Private Sub TxtMusterdateiname_TextChanged(sender As Object, e As EventArgs) Handles TxtVorgangDokUpload_Musterdateiname.TextChanged
        Vorschau()
    End Sub
End Class
