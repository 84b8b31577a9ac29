' Saves settings when the form closes: it logs the exit, stores the preview article number and the
' price-rule checkbox as application parameters, then calls FelderSpeichern. The focus handler
' highlights the focused price box, resets the previous one through AktuellesControl, and shows
' the box's text evaluated as an expression in TxtVorschau.
Partial Public Class FrmEinstSyncArtikPreise
    Inherits System.Windows.Forms.Form

    Private Sub FrmEinstSyncArtikelStaffelpreise_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Protokoll.WriteEntry("Modul: Einstellungen->Artikel Preise wird verlassen", 999)

        'Speichern der Vorschau-Artikelnummer
        FBSetProgrammParameter("BPVORSCHAUDEMOARTIKELNR", FBProgramParameterType.STRING, ComboBPVorschauDemoArtikelNr.Text, "APPPARAMETER", Nothing)

        FBSetProgrammParameter("NeverUsePriceRules", FBProgramParameterType.BOOLEAN, ChkNeverUsePriceRules.Checked, "APPPARAMETER", Nothing)

        Call FelderSpeichern()
    End Sub

    Private Sub FrmEinstSyncArtikelStaffelpreise_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
    End Sub

    Private Sub PreisfeldGotFocus(sender As Object, e As EventArgs)
        'Prüfen ob das Control TxtVorschau ist, wenn nein dann weiter
        If sender.GetType().ToString() = "System.Windows.Forms.TextBox" Then
            If CType(sender, TextBox).Name.ToUpper <> "TXTVORSCHAU" Then
                If IsNothing(AktuellesControl) = False Then
                    CType(AktuellesControl, TextBox).BackColor = Color.White
                End If

                CType(sender, TextBox).BackColor = Color.LightGreen
                AktuellesControl = CType(sender, Control)

                If CType(sender, TextBox).Text <> "" Then
                    Try
                        TxtVorschau.Text = CStr(LL19.LL.EvaluateExpression(CType(sender, TextBox).Text, False))
                        TxtVorschau.BackColor = Color.LightGreen
                    Catch ex As Exception
                        ' When evaluation throws, TxtVorschau keeps its previous text and only
                        ' turns pink.
                        TxtVorschau.BackColor = Color.LightPink
                    End Try
                Else
                    ' Empty text clears the preview without evaluating and leaves its colour
                    ' unchanged.
                    TxtVorschau.Text = ""
                End If
            End If
        End If
    End Sub

End Class
