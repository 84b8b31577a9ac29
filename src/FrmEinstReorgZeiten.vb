''' <summary>
''' Settings form whose field values are read through Pure_Formularfelder_Laden when it loads and
''' written back through Pure_Formularfelder_Schreiben when it closes, both with the key
''' "APPPARAMETER". Two date pickers are enabled only while their checkboxes are ticked, and two
''' sync-time pickers are locked, with a hint label shown, when the licence lacks the matching
''' module.
''' </summary>
Public Class FrmEinstReorgZeiten

    Private Sub FrmEinstReorgZeiten_FormClosing(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' Runs on every kind of closing, so values are written back however the form is dismissed.
        Pure_Formularfelder_Schreiben(Me, "APPPARAMETER", Nothing, Nothing)
    End Sub

    Private Sub FrmEinstReorgZeiten_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Pure_Formularfelder_Laden(Me, "APPPARAMETER", Nothing, Nothing)
        Call Protokoll.WriteEntry("Modul: Einstellungen->Reorg Zeiten wurde aufgerufen", 999)

        ' This comes after loading so the pickers match the checkbox states just read.
        DtpRedoArtikelDatum.Enabled = ChkRedoArtikel.Checked
        DtpRedoArtikelkategorienDatum.Enabled = ChkRedoArtikelkategorien.Checked

        ' Both branches set Enabled and Visible explicitly, so no designer default can leave the
        ' picker and its hint out of step.
        If CSProgrammLizenz.ModulAdressupload = False Then
            DtpSYNCZEIT_ADRESSEUP_LTZERFOLG.Enabled = False
            LblSYNCZEIT_ADRESSEUP_LTZERFOLGHinweis.Visible = True
        Else
            DtpSYNCZEIT_ADRESSEUP_LTZERFOLG.Enabled = True
            LblSYNCZEIT_ADRESSEUP_LTZERFOLGHinweis.Visible = False
        End If

        If CSProgrammLizenz.ModulKundenspezifischePreise = False Then
            dtpSYNCZEIT_IndivPreise_LTZERFOLG.Enabled = False
            lblSYNCZEIT_IndivPreise_LTZERFOLGHinweis.Visible = True
        Else
            dtpSYNCZEIT_IndivPreise_LTZERFOLG.Enabled = True
            lblSYNCZEIT_IndivPreise_LTZERFOLGHinweis.Visible = False
        End If

    End Sub

    Private Sub ChkRedoArtikel_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChkRedoArtikel.CheckedChanged
        ' Keeps the picker in step after load, matching the rule set in Load.
        DtpRedoArtikelDatum.Enabled = ChkRedoArtikel.Checked
    End Sub

    Private Sub ChkRedoArtikelkategorien_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChkRedoArtikelkategorien.CheckedChanged
        ' The same rule as for the article date picker.
        DtpRedoArtikelkategorienDatum.Enabled = ChkRedoArtikelkategorien.Checked
    End Sub

End Class
