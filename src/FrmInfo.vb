''' <summary>
''' Info-Fenster: Programmname, Version und Stand der Lizenz.
''' </summary>
Public Class FrmInfo

    Private Sub FrmInfo_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        LblProgramm.Text = CSProgrammName & " - Version " & Application.ProductVersion
        ' The license label depends only on LizenzIstGueltig; the end date is shown only when it
        ' is true.
        If CSProgrammLizenz.LizenzIstGueltig Then
            ' ToShortDateString uses the current culture's short date pattern.
            LblLizenz.Text = "Lizenz gültig bis: " & CSProgrammLizenz.LizenzEndeDatum.ToShortDateString
        Else
            LblLizenz.Text = "Keine gültige Lizenz gefunden - Demoversion"
        End If
    End Sub

    Private Sub CmdOK_Click(sender As Object, e As EventArgs) Handles CmdOK.Click
        Me.Close()
    End Sub

End Class
