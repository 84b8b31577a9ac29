''' <summary>
''' Meldungsfenster, das sich nach MessageboxCloseTime Sekunden selbst mit seinem einzigen Knopf
''' bestätigt (0 = wartet auf den Benutzer). Die Aufrufer setzen die öffentlichen Felder vor
''' ShowDialog an der Standardinstanz.
''' </summary>
Public Class FrmMessageboxTimer

    Public Enum ButtonEnum
        OKButton
        CancelButton
    End Enum

    Public Enum BildEnum
        Ausrufezeichen
        Abbruch
    End Enum

    ''' <summary>
    ''' Read only when the form becomes visible, so a change while it is shown has no effect; any
    ''' value of 0 or below starts no countdown.
    ''' </summary>
    Public MessageboxCloseTime As Integer
    Public Messageboxmeldung As String = ""
    Public MessageboxTitel As String = ""
    Public Btn As ButtonEnum = ButtonEnum.OKButton
    Public Bild As BildEnum = BildEnum.Ausrufezeichen

    Private RestSekunden As Integer

    Private Sub FrmMessageboxTimer_VisibleChanged(sender As Object, e As EventArgs) Handles Me.VisibleChanged
        ' Stopping on hide keeps a closed dialog from ticking on and setting DialogResult on the
        ' reused instance later.
        If Not Me.Visible Then
            TimerSchliessen.Stop()
            Exit Sub
        End If
        Me.Text = MessageboxTitel
        LblMeldung.Text = Messageboxmeldung
        If Bild = BildEnum.Abbruch Then
            PicBild.Image = SystemIcons.Error.ToBitmap
        Else
            PicBild.Image = SystemIcons.Exclamation.ToBitmap
        End If
        ' The timer later copies this value, so closing by countdown gives the same result as a
        ' click.
        If Btn = ButtonEnum.CancelButton Then
            CmdKnopf.DialogResult = DialogResult.Cancel
        Else
            CmdKnopf.DialogResult = DialogResult.OK
        End If
        RestSekunden = MessageboxCloseTime
        KnopfBeschriften()
        If RestSekunden > 0 Then TimerSchliessen.Start()
    End Sub

    Private Sub KnopfBeschriften()
        CmdKnopf.Text = If(Btn = ButtonEnum.CancelButton, "Abbrechen", "OK")
        ' For example, CancelButton with 3 reads "Abbrechen (3)", and the plain caption returns at
        ' 0.
        If RestSekunden > 0 Then CmdKnopf.Text &= " (" & RestSekunden.ToString & ")"
    End Sub

    Private Sub TimerSchliessen_Tick(sender As Object, e As EventArgs) Handles TimerSchliessen.Tick
        RestSekunden -= 1
        KnopfBeschriften()
        If RestSekunden <= 0 Then
            TimerSchliessen.Stop()
            ' Setting DialogResult closes the modal dialog.
            Me.DialogResult = CmdKnopf.DialogResult
        End If
    End Sub

End Class
