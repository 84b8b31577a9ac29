''' <summary>
''' Fortschrittsfenster der Dateiübertragungen in mdlChilkat (Datei, Geschwindigkeit, Restzeit,
''' Vorschaubild). Abbrechen meldet den Abbruch über Chilkatftp_AbortButtonPressed an die Übertragung.
''' </summary>
Public Class FrmChilkat

    Public Sub FrmChilkatSetTopMost()
        Me.TopMost = True
    End Sub

    Private Sub CmdAbbruch_Click(sender As Object, e As EventArgs) Handles cmdAbbruch.Click
        Chilkatftp_AbortButtonPressed = True
    End Sub

End Class
