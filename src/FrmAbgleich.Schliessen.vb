' When the form closes, it stores the media checkbox state as a boolean application parameter and
' restores the main form's background, menu, status bar and icon.
Imports System.ComponentModel

Partial Public Class FrmAbgleich
    Inherits System.Windows.Forms.Form

    Private Sub FrmAbgleich_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        LL_Define_Fields_LastField = ""
        BooleanNotDBnull(FBGetProgrammParameter("MEDIAABARBEITEN", FBProgramParameterType.BOOLEAN, "APPPARAMETER", Nothing), False)
        FBSetProgrammParameter("MEDIAABARBEITEN", FBProgramParameterType.BOOLEAN, ChkMediaabarbeiten.Checked, "APPPARAMETER", Nothing)
        ' Any exception while loading the background image is swallowed, so the main form's menu,
        ' status bar and icon are still restored.
        Try
            FrmHauptForm.Hintergrundbild_laden()
        Catch ex As Exception
        End Try
        FrmHauptForm.MenueDarstellung(True)
        FrmHauptForm.Statusbar_Eintragen()
        FrmHauptForm.Icon = My.Resources.SC6Icon
    End Sub
End Class
