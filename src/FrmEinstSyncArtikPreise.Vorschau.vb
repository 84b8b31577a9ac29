' Lets the form's price formulas be edited with the List & Label 19 formula dialog and previewed
' live in TxtVorschau. ComboBPVorschauDemoNr_Textchange finds a demo article in BPArtikel, plus
' its BPMandant_Ust and BPWarengruppen rows, and loads their fields as List & Label variables, so
' that formulas have data to evaluate against. SetVorschau is the common end point: it runs after
' the editor closes, on every price text change and after a demo article loads. It evaluates
' whichever TextBox AktuellesControl holds, so that field must point at the box being worked on.
' Set_Mengen_staffel fills the ten quantity-tier From/To boxes with constants or generated
' formulas.
Imports combit.ListLabel19

Partial Public Class FrmEinstSyncArtikPreise
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Opens the List &amp; Label single-line formula dialog for the TextBox in AktuellesControl.
    ''' It writes the edited formula back to that box and refreshes the preview.
    ''' </summary>
    Private Sub CmdLL_FX_Click(sender As Object, e As EventArgs) Handles CmdLL_FX.Click

        'Aufruf des LL Formeleditors
        Dim Typ As combit.ListLabel19.LlFieldType = LlFieldType.Text
        ' Both options are set before the dialog opens, so they apply to the dialog shown below.
        LL19.LL.Core.LlSetOption(LlOption.HelpAvailable, 0)
        LL19.LL.Core.LlSetOption(LlOption.SortVariables, 0)
        Dim Caption As String

        ' The check compares the exact runtime type name, so a control of a class derived from
        ' TextBox is not accepted, and nothing happens at all.
        If IsNothing(AktuellesControl) = False AndAlso AktuellesControl.GetType.ToString() = "System.Windows.Forms.TextBox" Then

            If IsIde() Then LL_DebugPrint_Variables()

            Dim FormelText As String
            Try
                ' If the cast fails, the dialog starts with an empty formula instead of stopping.
                FormelText = CType(AktuellesControl, TextBox).Text
            Catch ex As Exception
                FormelText = ""
            End Try

            Caption = ""

            ' Select Case True takes the first name prefix that matches. Any name not listed keeps
            ' an empty caption and the Text type.
            Select Case True
                Case CType(AktuellesControl, TextBox).Name().ToUpper.StartsWith("TXTSTAFFELPREISAB")
                    ' The caption uses the last character of the control name as the tier number,
                    ' e.g. TxtStaffelpreisAb3 gives "Staffelpreis 3 Menge ab". This relies on tier
                    ' boxes ending in a single digit 0 to 9.
                    Caption = "Staffelpreis " & Microsoft.VisualBasic.Strings.Right(CType(AktuellesControl, TextBox).Name(), 1) & " Menge ab"
                    Typ = LlFieldType.Text
                Case CType(AktuellesControl, TextBox).Name().ToUpper.StartsWith("TXTSTAFFELPREISBIS")
                    Caption = "Staffelpreis " & Microsoft.VisualBasic.Strings.Right(CType(AktuellesControl, TextBox).Name(), 1) & " Menge bis"
                    Typ = LlFieldType.Text
                Case CType(AktuellesControl, TextBox).Name().ToUpper.StartsWith("TXTSTAFFELPREISBRUTTO")
                    Caption = "Staffelpreis " & Microsoft.VisualBasic.Strings.Right(CType(AktuellesControl, TextBox).Name(), 1) & " Brutto"
                    Typ = LlFieldType.Text
                Case CType(AktuellesControl, TextBox).Name().ToUpper.StartsWith("TXTSTAFFELPREISNETTO")
                    Caption = "Staffelpreis " & Microsoft.VisualBasic.Strings.Right(CType(AktuellesControl, TextBox).Name(), 1) & " Netto"
                    Typ = LlFieldType.Text
                Case CType(AktuellesControl, TextBox).Name().ToUpper.StartsWith("TXTUVPBRUTTO")
                    Caption = "Streichpreis " & Microsoft.VisualBasic.Strings.Right(CType(AktuellesControl, TextBox).Name(), 1) & " Brutto"
                    Typ = LlFieldType.Text
                Case CType(AktuellesControl, TextBox).Name().ToUpper.StartsWith("TXTUVPNETTO")
                    Caption = "Streichpreis " & Microsoft.VisualBasic.Strings.Right(CType(AktuellesControl, TextBox).Name(), 1) & " Netto"
                    Typ = LlFieldType.Text
                ' Only the rule-condition box asks the dialog for a Boolean expression. All price
                ' and quantity boxes edit text-typed formulas.
                Case CType(AktuellesControl, TextBox).Name().ToUpper.StartsWith("TXTPREISREGELARTIKELBEDINGUNG")
                    Caption = "Bedingung für Preisregelübernahme"
                    Typ = LlFieldType.Boolean
            End Select

            ' Fields are cleared before the dialog opens, so only variables already registered,
            ' such as the demo article's, are on offer.
            LL19.LL.Fields.Clear()
            Dim showVariables As Boolean = False
            Try
                ' FormelText goes in as the starting formula and is read back afterwards as the
                ' edited result.
                LL19.LL.Core.LlDlgEditLine(Me.Handle(), FormelText, Typ, Caption, showVariables)
                ' If the dialog throws, the exception is swallowed: the TextBox keeps its old text
                ' and no preview update runs.
                CType(AktuellesControl, TextBox).Text = FormelText
                'Label für Vorschau des aktuellen Ausdrucks setzen
                SetVorschau()
            Catch ex As Exception
            End Try

        End If
    End Sub

    ''' <summary>
    ''' Key handler for the price TextBoxes. Ctrl+A selects all the text; F2 opens FrmFeldlupe, a
    ''' larger editor for the same text.
    ''' </summary>
    Private Sub PreisfeldKeyDown(sender As Object, e As KeyEventArgs)

        ' And is not short-circuiting here, but both operands are plain Booleans, so the result is
        ' the same as AndAlso.
        If e.Control And e.KeyCode = Keys.A Then
            CType(sender, TextBox).SelectAll()
        ElseIf e.KeyCode = Keys.F2 Then
            'Beim Pressen der F2 Taste die Eingabe ins grosse Fenster übertragen
            FrmFeldlupe.txtFeld.Text = CType(sender, TextBox).Text
            'Wenn ESC gedrückt wird, erfolgt Mitteilung durch FormClosing Ereigniss
            If FrmFeldlupe.ShowDialog() = DialogResult.OK Then
                'Ergebniss zurückschreiben
                CType(sender, TextBox).Text = FrmFeldlupe.txtFeld.Text
            End If
            ' The dialog is disposed after each use, whether it closed with OK or not.
            FrmFeldlupe.Dispose()
        End If
    End Sub

    ''' <summary>
    ''' Evaluates the formula in the current TextBox against the loaded List &amp; Label variables
    ''' and shows the result in TxtVorschau. Green means it evaluated; pink means it threw.
    ''' </summary>
    Public Sub SetVorschau()
        Dim L_List_Feld_gefunden As New HashSet(Of String)
        Dim L_Listete_Nicht_Gefundener_Feldnamen As New HashSet(Of String)
        Dim L_List_LL_Feld_typ As New HashSet(Of String)

        ' When no TextBox is current, nothing changes: the preview keeps its previous text and
        ' colour.
        If IsNothing(AktuellesControl) = False AndAlso AktuellesControl.GetType.ToString() = "System.Windows.Forms.TextBox" Then
            Dim Formel As String
            'Formel
            Formel = CType(AktuellesControl, TextBox).Text
            'Ergebniss
            Try
                ' The evaluated result goes through Replacestr with the pilcrow and vbCrLf before
                ' display in the multi-line preview.
                TxtVorschau.Text = Replacestr(CStr(LL19.LL.EvaluateExpression(Formel, False)), "¶", vbCrLf)
                TxtVorschau.BackColor = Color.LightGreen
            Catch ex As Exception
                ' On failure only the colour changes, so the text still shows the last successful
                ' result.
                TxtVorschau.BackColor = Color.Pink
            End Try

        End If
    End Sub

    ''' <summary>
    ''' Runs on every keystroke in a price box, so the preview follows the formula as it is typed.
    ''' </summary>
    Private Sub PreisTextChanged(sender As Object, e As EventArgs)
        'Uebersetzung ins Lesbare und in Vorschaubox anzeigen
        SetVorschau()
    End Sub

    ''' <summary>
    ''' Rebuilds all ten quantity tiers (0 to 9). It first writes defaults, then, for each enabled
    ''' discount group, formulas that read the article's discount quantities for the chosen
    ''' sales-price group.
    ''' </summary>
    Public Sub Set_Mengen_staffel()
        Dim L_VKText As String
        Dim L_Verkaufsgruppen_nummer As String

        ' Tier 0 always starts at quantity 1, even when formulas are generated, because no block
        ' below overwrites TxtStaffelpreisAb0.
        TxtStaffelpreisAb0.Text = "1"

        If ComboVerkaufspreisgruppe.Text.Contains(" - ") Then
            ' The group number is the text before the first hyphen, trimmed. For example, "3 -
            ' Händler" has its hyphen at position 3, so Left takes 2 characters, "3 ", which trims
            ' to "3".
            L_Verkaufsgruppen_nummer = Microsoft.VisualBasic.Strings.Left(ComboVerkaufspreisgruppe.Text, InStr(ComboVerkaufspreisgruppe.Text, "-") - 1)
            L_Verkaufsgruppen_nummer = L_Verkaufsgruppen_nummer.Trim
        Else
            L_Verkaufsgruppen_nummer = ComboVerkaufspreisgruppe.Text.Trim
        End If

        ' 99999999 serves as the open upper bound, both here and inside the generated formulas.
        TxtStaffelpreisBis0.Text = "99999999"

        ' Tiers 1 to 9 default to start 0 and end 99999999. These values match what the formulas
        ' yield when the group's RabKz flag is False.
        TxtStaffelpreisAb1.Text = "0"
        TxtStaffelpreisBis1.Text = "99999999"
        TxtStaffelpreisAb2.Text = "0"
        TxtStaffelpreisBis2.Text = "99999999"
        TxtStaffelpreisAb3.Text = "0"
        TxtStaffelpreisBis3.Text = "99999999"
        TxtStaffelpreisAb4.Text = "0"
        TxtStaffelpreisBis4.Text = "99999999"
        TxtStaffelpreisAb5.Text = "0"
        TxtStaffelpreisBis5.Text = "99999999"
        TxtStaffelpreisAb6.Text = "0"
        TxtStaffelpreisBis6.Text = "99999999"
        TxtStaffelpreisAb7.Text = "0"
        TxtStaffelpreisBis7.Text = "99999999"
        TxtStaffelpreisAb8.Text = "0"
        TxtStaffelpreisBis8.Text = "99999999"
        TxtStaffelpreisAb9.Text = "0"
        TxtStaffelpreisBis9.Text = "99999999"

        ' With no enabled discount group nothing below runs, so every tier keeps the
        ' constant defaults above. Each block writes the upper bound of tier k and the start of
        ' tier k+1 from the discount quantities Rab k and Rab k+1.
        If BPAnzahl_Freigeschalteter_Rabattgruppen > 0 Then
            If BPAnzahl_Freigeschalteter_Rabattgruppen > 0 Then
                ' Upper bound of tier 0. If RabKz is False, it is 99999999. If Rab0 quantity is at
                ' most 1, Rab0 counts as the base tier, so the bound is Rab1 - 1. Otherwise it is
                ' Rab0 - 1. A quantity of 0 gives 99999999. Example: Rab0=1, Rab1=10 gives 9;
                ' Rab0=5 gives 4.
                L_VKText = "IF(ARTIKEL.Vk" & L_Verkaufsgruppen_nummer & "__RabKz = False, 99999999,"
                L_VKText = L_VKText & "IF(Val(ARTIKEL.Vk" & L_Verkaufsgruppen_nummer & "__Rab0__Mge) <= 1,"
                L_VKText = L_VKText & "(IF(Val(ARTIKEL.Vk" & L_Verkaufsgruppen_nummer & "__Rab1__Mge) > 0,"
                L_VKText = L_VKText & "Val(ARTIKEL.Vk" & L_Verkaufsgruppen_nummer & "__Rab1__Mge) - 1, 99999999)),"
                L_VKText = L_VKText & "IF(Val(ARTIKEL.Vk" & L_Verkaufsgruppen_nummer & "__Rab0__Mge) > 0,"
                L_VKText = L_VKText & "Val(ARTIKEL.Vk" & L_Verkaufsgruppen_nummer & "__Rab0__Mge) - 1, 99999999))) "
                TxtStaffelpreisBis0.Text = L_VKText

                ' Start of tier 1, using the same shift. It is 0 if RabKz is False, Rab1 if Rab0
                ' is at most 1, otherwise Rab0. With Rab0=1, Rab1=10 it is 10, which follows the
                ' bound of 9 above. Unlike the upper bound, a zero quantity here gives start 0,
                ' not a fallback.
                L_VKText = "IF(ARTIKEL.Vk" & L_Verkaufsgruppen_nummer & "__RabKz=False,0,"
                L_VKText = L_VKText & "IF(VAL(ARTIKEL.Vk" & L_Verkaufsgruppen_nummer & "__Rab0__Mge)<=1,"
                L_VKText = L_VKText & "VAL(ARTIKEL.Vk" & L_Verkaufsgruppen_nummer & "__Rab1__Mge),"
                L_VKText = L_VKText & "VAL(ARTIKEL.Vk" & L_Verkaufsgruppen_nummer & "__Rab0__Mge)"
                L_VKText = L_VKText & "))"
                TxtStaffelpreisAb1.Text = L_VKText
            End If

            ' Same pair of formulas moved up one index: Bis1 from Rab2 or Rab1, and Ab2 from Rab2
            ' or Rab1. Each following block moves up one more.
            If BPAnzahl_Freigeschalteter_Rabattgruppen > 1 Then
                L_VKText = "IF(ARTIKEL.Vk" & L_Verkaufsgruppen_nummer & "__RabKz = False, 99999999,"
                L_VKText = L_VKText & "IF(Val(ARTIKEL.Vk" & L_Verkaufsgruppen_nummer & "__Rab0__Mge) <= 1,"
                L_VKText = L_VKText & "(IF(Val(ARTIKEL.Vk" & L_Verkaufsgruppen_nummer & "__Rab2__Mge) > 0,"
                L_VKText = L_VKText & "Val(ARTIKEL.Vk" & L_Verkaufsgruppen_nummer & "__Rab2__Mge) - 1, 99999999)),"
                L_VKText = L_VKText & "IF(Val(ARTIKEL.Vk" & L_Verkaufsgruppen_nummer & "__Rab1__Mge) > 0,"
                L_VKText = L_VKText & "Val(ARTIKEL.Vk" & L_Verkaufsgruppen_nummer & "__Rab1__Mge) - 1, 99999999))) "
                TxtStaffelpreisBis1.Text = L_VKText

                L_VKText = "IF(ARTIKEL.Vk" & L_Verkaufsgruppen_nummer & "__RabKz=False,0,"
                L_VKText = L_VKText & "IF(VAL(ARTIKEL.Vk" & L_Verkaufsgruppen_nummer & "__Rab0__Mge)<=1,"
                L_VKText = L_VKText & "VAL(ARTIKEL.Vk" & L_Verkaufsgruppen_nummer & "__Rab2__Mge),"
                L_VKText = L_VKText & "VAL(ARTIKEL.Vk" & L_Verkaufsgruppen_nummer & "__Rab1__Mge)"
                L_VKText = L_VKText & "))"
                TxtStaffelpreisAb2.Text = L_VKText
            End If

            ' Example with 3 enabled groups: this block sets Bis2 and Ab3. Bis3 to Bis9 and Ab4 to
            ' Ab9 keep the constant defaults.
            If BPAnzahl_Freigeschalteter_Rabattgruppen > 2 Then
                L_VKText = "IF(ARTIKEL.Vk" & L_Verkaufsgruppen_nummer & "__RabKz = False, 99999999,"
                L_VKText = L_VKText & "IF(Val(ARTIKEL.Vk" & L_Verkaufsgruppen_nummer & "__Rab0__Mge) <= 1,"
                L_VKText = L_VKText & "(IF(Val(ARTIKEL.Vk" & L_Verkaufsgruppen_nummer & "__Rab3__Mge) > 0,"
                L_VKText = L_VKText & "Val(ARTIKEL.Vk" & L_Verkaufsgruppen_nummer & "__Rab3__Mge) - 1, 99999999)),"
                L_VKText = L_VKText & "IF(Val(ARTIKEL.Vk" & L_Verkaufsgruppen_nummer & "__Rab2__Mge) > 0,"
                L_VKText = L_VKText & "Val(ARTIKEL.Vk" & L_Verkaufsgruppen_nummer & "__Rab2__Mge) - 1, 99999999))) "
                TxtStaffelpreisBis2.Text = L_VKText

                L_VKText = "IF(ARTIKEL.Vk" & L_Verkaufsgruppen_nummer & "__RabKz=False,0,"
                L_VKText = L_VKText & "IF(VAL(ARTIKEL.Vk" & L_Verkaufsgruppen_nummer & "__Rab0__Mge)<=1,"
                L_VKText = L_VKText & "VAL(ARTIKEL.Vk" & L_Verkaufsgruppen_nummer & "__Rab3__Mge),"
                L_VKText = L_VKText & "VAL(ARTIKEL.Vk" & L_Verkaufsgruppen_nummer & "__Rab2__Mge)"
                L_VKText = L_VKText & "))"
                TxtStaffelpreisAb3.Text = L_VKText
            End If

            If BPAnzahl_Freigeschalteter_Rabattgruppen > 3 Then
                L_VKText = "IF(ARTIKEL.Vk" & L_Verkaufsgruppen_nummer & "__RabKz = False, 99999999,"
                L_VKText = L_VKText & "IF(Val(ARTIKEL.Vk" & L_Verkaufsgruppen_nummer & "__Rab0__Mge) <= 1,"
                L_VKText = L_VKText & "(IF(Val(ARTIKEL.Vk" & L_Verkaufsgruppen_nummer & "__Rab4__Mge) > 0,"
                L_VKText = L_VKText & "Val(ARTIKEL.Vk" & L_Verkaufsgruppen_nummer & "__Rab4__Mge) - 1, 99999999)),"
                L_VKText = L_VKText & "IF(Val(ARTIKEL.Vk" & L_Verkaufsgruppen_nummer & "__Rab3__Mge) > 0,"
                L_VKText = L_VKText & "Val(ARTIKEL.Vk" & L_Verkaufsgruppen_nummer & "__Rab3__Mge) - 1, 99999999))) "
                TxtStaffelpreisBis3.Text = L_VKText

                L_VKText = "IF(ARTIKEL.Vk" & L_Verkaufsgruppen_nummer & "__RabKz=False,0,"
                L_VKText = L_VKText & "IF(VAL(ARTIKEL.Vk" & L_Verkaufsgruppen_nummer & "__Rab0__Mge)<=1,"
                L_VKText = L_VKText & "VAL(ARTIKEL.Vk" & L_Verkaufsgruppen_nummer & "__Rab4__Mge),"
                L_VKText = L_VKText & "VAL(ARTIKEL.Vk" & L_Verkaufsgruppen_nummer & "__Rab3__Mge)"
                L_VKText = L_VKText & "))"
                TxtStaffelpreisAb4.Text = L_VKText
            End If

            If BPAnzahl_Freigeschalteter_Rabattgruppen > 4 Then
                L_VKText = "IF(ARTIKEL.Vk" & L_Verkaufsgruppen_nummer & "__RabKz = False, 99999999,"
                L_VKText = L_VKText & "IF(Val(ARTIKEL.Vk" & L_Verkaufsgruppen_nummer & "__Rab0__Mge) <= 1,"
                L_VKText = L_VKText & "(IF(Val(ARTIKEL.Vk" & L_Verkaufsgruppen_nummer & "__Rab5__Mge) > 0,"
                L_VKText = L_VKText & "Val(ARTIKEL.Vk" & L_Verkaufsgruppen_nummer & "__Rab5__Mge) - 1, 99999999)),"
                L_VKText = L_VKText & "IF(Val(ARTIKEL.Vk" & L_Verkaufsgruppen_nummer & "__Rab4__Mge) > 0,"
                L_VKText = L_VKText & "Val(ARTIKEL.Vk" & L_Verkaufsgruppen_nummer & "__Rab4__Mge) - 1, 99999999))) "
                TxtStaffelpreisBis4.Text = L_VKText

                L_VKText = "IF(ARTIKEL.Vk" & L_Verkaufsgruppen_nummer & "__RabKz=False,0,"
                L_VKText = L_VKText & "IF(VAL(ARTIKEL.Vk" & L_Verkaufsgruppen_nummer & "__Rab0__Mge)<=1,"
                L_VKText = L_VKText & "VAL(ARTIKEL.Vk" & L_Verkaufsgruppen_nummer & "__Rab5__Mge),"
                L_VKText = L_VKText & "VAL(ARTIKEL.Vk" & L_Verkaufsgruppen_nummer & "__Rab4__Mge)"
                L_VKText = L_VKText & "))"
                TxtStaffelpreisAb5.Text = L_VKText
            End If

            If BPAnzahl_Freigeschalteter_Rabattgruppen > 5 Then
                L_VKText = "IF(ARTIKEL.Vk" & L_Verkaufsgruppen_nummer & "__RabKz = False, 99999999,"
                L_VKText = L_VKText & "IF(Val(ARTIKEL.Vk" & L_Verkaufsgruppen_nummer & "__Rab0__Mge) <= 1,"
                L_VKText = L_VKText & "(IF(Val(ARTIKEL.Vk" & L_Verkaufsgruppen_nummer & "__Rab6__Mge) > 0,"
                L_VKText = L_VKText & "Val(ARTIKEL.Vk" & L_Verkaufsgruppen_nummer & "__Rab6__Mge) - 1, 99999999)),"
                L_VKText = L_VKText & "IF(Val(ARTIKEL.Vk" & L_Verkaufsgruppen_nummer & "__Rab5__Mge) > 0,"
                L_VKText = L_VKText & "Val(ARTIKEL.Vk" & L_Verkaufsgruppen_nummer & "__Rab5__Mge) - 1, 99999999))) "
                TxtStaffelpreisBis5.Text = L_VKText

                L_VKText = "IF(ARTIKEL.Vk" & L_Verkaufsgruppen_nummer & "__RabKz=False,0,"
                L_VKText = L_VKText & "IF(VAL(ARTIKEL.Vk" & L_Verkaufsgruppen_nummer & "__Rab0__Mge)<=1,"
                L_VKText = L_VKText & "VAL(ARTIKEL.Vk" & L_Verkaufsgruppen_nummer & "__Rab6__Mge),"
                L_VKText = L_VKText & "VAL(ARTIKEL.Vk" & L_Verkaufsgruppen_nummer & "__Rab5__Mge)"
                L_VKText = L_VKText & "))"
                TxtStaffelpreisAb6.Text = L_VKText
            End If

            If BPAnzahl_Freigeschalteter_Rabattgruppen > 6 Then
                L_VKText = "IF(ARTIKEL.Vk" & L_Verkaufsgruppen_nummer & "__RabKz = False, 99999999,"
                L_VKText = L_VKText & "IF(Val(ARTIKEL.Vk" & L_Verkaufsgruppen_nummer & "__Rab0__Mge) <= 1,"
                L_VKText = L_VKText & "(IF(Val(ARTIKEL.Vk" & L_Verkaufsgruppen_nummer & "__Rab7__Mge) > 0,"
                L_VKText = L_VKText & "Val(ARTIKEL.Vk" & L_Verkaufsgruppen_nummer & "__Rab7__Mge) - 1, 99999999)),"
                L_VKText = L_VKText & "IF(Val(ARTIKEL.Vk" & L_Verkaufsgruppen_nummer & "__Rab6__Mge) > 0,"
                L_VKText = L_VKText & "Val(ARTIKEL.Vk" & L_Verkaufsgruppen_nummer & "__Rab6__Mge) - 1, 99999999))) "
                TxtStaffelpreisBis6.Text = L_VKText

                L_VKText = "IF(ARTIKEL.Vk" & L_Verkaufsgruppen_nummer & "__RabKz=False,0,"
                L_VKText = L_VKText & "IF(VAL(ARTIKEL.Vk" & L_Verkaufsgruppen_nummer & "__Rab0__Mge)<=1,"
                L_VKText = L_VKText & "VAL(ARTIKEL.Vk" & L_Verkaufsgruppen_nummer & "__Rab7__Mge),"
                L_VKText = L_VKText & "VAL(ARTIKEL.Vk" & L_Verkaufsgruppen_nummer & "__Rab6__Mge)"
                L_VKText = L_VKText & "))"
                TxtStaffelpreisAb7.Text = L_VKText
            End If

            If BPAnzahl_Freigeschalteter_Rabattgruppen > 7 Then
                L_VKText = "IF(ARTIKEL.Vk" & L_Verkaufsgruppen_nummer & "__RabKz = False, 99999999,"
                L_VKText = L_VKText & "IF(Val(ARTIKEL.Vk" & L_Verkaufsgruppen_nummer & "__Rab0__Mge) <= 1,"
                L_VKText = L_VKText & "(IF(Val(ARTIKEL.Vk" & L_Verkaufsgruppen_nummer & "__Rab8__Mge) > 0,"
                L_VKText = L_VKText & "Val(ARTIKEL.Vk" & L_Verkaufsgruppen_nummer & "__Rab8__Mge) - 1, 99999999)),"
                L_VKText = L_VKText & "IF(Val(ARTIKEL.Vk" & L_Verkaufsgruppen_nummer & "__Rab7__Mge) > 0,"
                L_VKText = L_VKText & "Val(ARTIKEL.Vk" & L_Verkaufsgruppen_nummer & "__Rab7__Mge) - 1, 99999999))) "
                TxtStaffelpreisBis7.Text = L_VKText

                L_VKText = "IF(ARTIKEL.Vk" & L_Verkaufsgruppen_nummer & "__RabKz=False,0,"
                L_VKText = L_VKText & "IF(VAL(ARTIKEL.Vk" & L_Verkaufsgruppen_nummer & "__Rab0__Mge)<=1,"
                L_VKText = L_VKText & "VAL(ARTIKEL.Vk" & L_Verkaufsgruppen_nummer & "__Rab8__Mge),"
                L_VKText = L_VKText & "VAL(ARTIKEL.Vk" & L_Verkaufsgruppen_nummer & "__Rab7__Mge)"
                L_VKText = L_VKText & "))"
                TxtStaffelpreisAb8.Text = L_VKText
            End If

            ' The last block can read Rab9 when Rab0 is at most 1. Beyond it, TxtStaffelpreisBis9
            ' is never given a formula and always stays 99999999.
            If BPAnzahl_Freigeschalteter_Rabattgruppen > 8 Then
                L_VKText = "IF(ARTIKEL.Vk" & L_Verkaufsgruppen_nummer & "__RabKz = False, 99999999,"
                L_VKText = L_VKText & "IF(Val(ARTIKEL.Vk" & L_Verkaufsgruppen_nummer & "__Rab0__Mge) <= 1,"
                L_VKText = L_VKText & "(IF(Val(ARTIKEL.Vk" & L_Verkaufsgruppen_nummer & "__Rab9__Mge) > 0,"
                L_VKText = L_VKText & "Val(ARTIKEL.Vk" & L_Verkaufsgruppen_nummer & "__Rab9__Mge) - 1, 99999999)),"
                L_VKText = L_VKText & "IF(Val(ARTIKEL.Vk" & L_Verkaufsgruppen_nummer & "__Rab8__Mge) > 0,"
                L_VKText = L_VKText & "Val(ARTIKEL.Vk" & L_Verkaufsgruppen_nummer & "__Rab8__Mge) - 1, 99999999))) "

                TxtStaffelpreisBis8.Text = L_VKText

                L_VKText = "IF(ARTIKEL.Vk" & L_Verkaufsgruppen_nummer & "__RabKz=False,0,"
                ' Same start formula as the earlier blocks, only joined in fewer pieces: Ab9
                ' becomes Rab9 or Rab8, or 0 when RabKz is False.
                L_VKText = L_VKText & "IF(VAL(ARTIKEL.Vk" & L_Verkaufsgruppen_nummer & "__Rab0__Mge)<=1,VAL(ARTIKEL.Vk" & L_Verkaufsgruppen_nummer & "__Rab9__Mge),"
                L_VKText = L_VKText & "VAL(ARTIKEL.Vk" & L_Verkaufsgruppen_nummer & "__Rab8__Mge)))"

                TxtStaffelpreisAb9.Text = L_VKText
            End If
        End If

    End Sub

    Private Sub Timer_VorschauDemoNr_Tick(sender As Object, e As EventArgs) Handles Timer_VorschauDemoNr.Tick
        ' The timer is stopped before the update runs, so each Start produces one update and not a
        ' repeating one.
        Timer_VorschauDemoNr.Stop()
        ComboBPVorschauDemoNr_Textchange()
    End Sub
    ''' <summary>
    ''' Loads the demo article named in the combo, with its BPMandant_Ust and BPWarengruppen rows,
    ''' into List &amp; Label variables, then re-enables editing and refreshes the preview. If the
    ''' article is missing, it stops and marks the form as invalid.
    ''' </summary>
    Public Sub ComboBPVorschauDemoNr_Textchange()

        'Artikelnummer fürr Demozwecke in LL Felder setzen
        Dim LArtNr As String = ""

        Dim Abbruch As Boolean = False
        LArtNr = ComboBPVorschauDemoArtikelNr.Text

        ' Combo entries look like "number - text"; only the part before " - " is used as the key.
        ' For example, "4711 - Schraube" gives "4711".
        If InStr(LArtNr, " - ") > 0 Then
            LArtNr = Microsoft.VisualBasic.Left(LArtNr, InStr(LArtNr, " - ") - 1).Trim
        End If

        LArtNr = Trim(LArtNr)

        ' Any active range is cancelled first, so it cannot hide the searched record. The key
        ' search then runs on the "Nr" index with the number assigned between SetKey and GotoKey.
        If BPArtikel.IsRanged Then BPArtikel.CancelRange()
        BPArtikel.First()
        BPArtikel.Indices("Nr").Select()
        BPArtikel.SetKey()
        BPARTIKEL_ARTNR.AsString = LArtNr

        ' On a miss, price rules are switched off. CmdLL_FX is left as it was, since only the
        ' success path sets Enabled.
        If BPArtikel.GotoKey = False Then
            TxtVorschau.Text = "<DER DEMO ARTIKEL KANN NICHT GEFUNDEN WERDEN - BITTE GÜLTIGE ARTNR EINTRAGEN>"
            Protokoll.WriteErrorEntry("DemoArtikel: *" & LArtNr & "* kann nicht gefunden werden.")
            ComboBPVorschauDemoArtikelNr.BackColor = Color.LightPink
            TxtVorschau.BackColor = Color.LightPink
            ' Repaints at once, so the pink state shows before PreisregelnAktivieren runs.
            Me.Refresh()
            PreisregelnAktivieren(False)
            Exit Sub
        End If
        ' Clears the not-found message left from an earlier failed lookup.
        TxtVorschau.Text = ""

        ' The article must be positioned before this call. The two lookups below read its STSCHL
        ' and WgrNr fields.
        LL_GetVariables_From_BP("ARTIKEL", "ARTIKEL", True, Nothing, False, True)

        Abbruch = False

        If BPMandant_Ust.IsRanged Then BPMandant_Ust.CancelRange()
        BPMandant_Ust.Indices("NR").Select()
        BPMandant_Ust.SetKey()
        ' The tax key is taken from the article's STSCHL text through Val and CInt, so non-numeric
        ' text becomes 0 and is looked up as key 0.
        BPMandant_Ust.Fields("StSchl").AsInteger = CInt(Val(StringNOTDBNull(BPARTIKEL_STSCHL.Text, "")))
        If BPMandant_Ust.GotoKey = False Then
            Abbruch = True
            Protokoll.WriteEntry("Zur Artikelnummer " & LArtNr & " wurde kein Steuerschlüssel gefunden. Wählen Sie einen Artikel aus, der einen Eintrag hat.", 999)
        End If

        ' The tax row's variables go under the name ARTIKEL_STSCHL_MANDANT_UST. Abbruch tells the
        ' loader whether the lookup failed.
        LL_GetVariables_From_BP("MANDANT_UST", "ARTIKEL_STSCHL_MANDANT_UST", False, Nothing, Abbruch, True)

        ' Abbruch is reset so the goods-group result does not inherit a tax-key failure.
        Abbruch = False
        If BPWarengruppen.IsRanged Then BPWarengruppen.CancelRange()
        BPWarengruppen.Indices("NR").Select()
        BPWarengruppen.SetKey()
        ' The goods-group key is the article's WgrNr text, with "" as the fallback passed to
        ' StringNOTDBNull.
        BPWarengruppen.Fields("WgrNr").AsString = StringNOTDBNull(BPArtikel.Fields("WgrNr").Text, "")
        If BPWarengruppen.GotoKey = False Then
            Abbruch = True
            Protokoll.WriteErrorEntry("Zu dieser Artikelnummer wurde keine Warengruppe gefunden. Wählen Sie einen Artikel aus, der einen Eintrag hat.")
        End If
        ' A missing goods group or tax key does not stop the flow. Both still load variables with
        ' Abbruch set, and the demo article counts as valid.
        LL_GetVariables_From_BP("WARENGRUPPEN", "WARENGRUPPEN", False, Nothing, Abbruch, True)

        ' Only reached when the article was found, so green and the enabled controls show a usable
        ' demo article.
        ComboBPVorschauDemoArtikelNr.BackColor = Color.LightGreen
        CmdLL_FX.Enabled = True
        PreisregelnAktivieren(True)

        ' Re-evaluates the current formula against the newly loaded variables.
        SetVorschau()

    End Sub


End Class
