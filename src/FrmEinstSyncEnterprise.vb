' When the form is shown it puts a notice into LblHinweis, calls Pure_Formularfelder_Laden with
' "APPPARAMETER", then unchecks and disables two MySQL checkboxes; on closing it calls
' Pure_Formularfelder_Schreiben with the same key.
Imports ShopConnectFlex6.mdlAllgemein

Public Class FrmEinstSyncEnterprise
    Private Sub FrmEinstSyncAllgemein_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        ' This runs on every close, so the two disabled checkboxes are still unchecked when the
        ' form is passed in.
        Pure_Formularfelder_Schreiben(Me, "APPPARAMETER", Nothing, Nothing)
    End Sub
    Private Sub FrmEinstSyncAllgemein_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        Meldung = "Shopware lahmt bei gewissen Routinen, weil die API viele Dinge im Hintergrund - teilweise unnötig abarbeitet. Hier haben Sie die Möglichkeit einzelne Updateprozesse via direktem MySQL Datenbankzugriff vorzunehmen." & vbCrLf
        Meldung &= "Das beschleunigt die Prozesse um ein Vielfaches - aber es werden im Shop keine Trigger ausgelöst, die üblicherweise starten würden, wenn man einen Datensatz aktualisiert."
        LblHinweis.Text = Meldung

        ' Loading has to come before the checkbox lines below, because those lines override
        ' whatever it sets on the two boxes.
        Pure_Formularfelder_Laden(Me, "APPPARAMETER", Nothing, Nothing)

        'Im Moment deaktivieren:
        ChkEntUpdateArtKatSpracheUseMySQL.Checked = False
        ChkEntUpdateArtKatSpracheUseMySQL.Enabled = False

        ChkEntUpdateArtKatUseMySQL.Checked = False
        ChkEntUpdateArtKatUseMySQL.Enabled = False
    End Sub
End Class
