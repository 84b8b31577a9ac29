''' <summary>
''' Form class whose load handler is empty, so loading it runs no code of its own.
''' </summary>
Public Class FrmFortschrittsanzeige

    Private Sub FrmFortschrittsanzeige_Load(sender As Object, e As EventArgs) Handles MyBase.Load
    End Sub

End Class
