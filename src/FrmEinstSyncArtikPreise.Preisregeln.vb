' Turns price-rule handling on or off: the checkbox passes the inverse of its state to
' PreisregelnAktivieren, and ToggleTextfelder attaches or detaches the price-field handlers on
' text boxes.
Partial Public Class FrmEinstSyncArtikPreise
    Inherits System.Windows.Forms.Form

    Private Sub ChkNeverUsePriceRules_CheckedChanged(sender As Object, e As EventArgs) Handles ChkNeverUsePriceRules.CheckedChanged
        ' The box means "never use", so checking it passes False.
        PreisregelnAktivieren(Not ChkNeverUsePriceRules.Checked)
    End Sub

    Public Sub ToggleTextfelder(Einschalten As Boolean)
        For Each ctl As System.Windows.Forms.Control In AlleControls
            ' Exact type-name match, so controls derived from TextBox are skipped.
            If ctl.GetType.ToString = "System.Windows.Forms.TextBox" Then
                ' Empty branch leaves the preview box alone; the name check ignores case.
                If ctl.Name.ToUpper = "TXTVORSCHAU" Then
                Else
                    ' AddHandler does not skip duplicates, so calls should alternate True and
                    ' False or each event fires repeatedly.
                    If Einschalten Then
                        AddHandler ctl.GotFocus, AddressOf PreisfeldGotFocus
                        AddHandler ctl.KeyDown, AddressOf PreisfeldKeyDown
                        AddHandler ctl.TextChanged, AddressOf PreisTextChanged
                    Else
                        RemoveHandler ctl.GotFocus, AddressOf PreisfeldGotFocus
                        RemoveHandler ctl.KeyDown, AddressOf PreisfeldKeyDown
                        RemoveHandler ctl.TextChanged, AddressOf PreisTextChanged
                    End If
                End If
            End If
        Next
    End Sub
End Class
