''' <summary>
''' Kennwortabfrage. Der Aufrufer legt das erwartete Kennwort in lblKennwortVorgabe ab; OK mit dem
''' richtigen Kennwort gibt DialogResult.OK, mit einem falschen DialogResult.No, Abbrechen
''' DialogResult.Cancel.
''' </summary>
Public Class FrmPasswordInputBox

    Private Sub FrmPasswordInputBox_VisibleChanged(sender As Object, e As EventArgs) Handles Me.VisibleChanged
        ' Die Standardinstanz wird wiederverwendet: jede Abfrage beginnt mit einem leeren Feld.
        If Me.Visible Then
            TxtKennwort.Text = ""
            TxtKennwort.Select()
        End If
    End Sub

    Private Sub CmdOK_Click(sender As Object, e As EventArgs) Handles CmdOK.Click
        If TxtKennwort.Text = lblKennwortVorgabe.Text Then
            Me.DialogResult = DialogResult.OK
        Else
            Me.DialogResult = DialogResult.No
        End If
    End Sub

End Class
