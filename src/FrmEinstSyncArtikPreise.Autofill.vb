' Fills the ten price tiers of the price-sync settings form with formula text built from ARTIKEL
' fields. The click handler first takes the group key from the combo text, asks for confirmation
' and checks that a discount mode is chosen. It then disables and clears the tier fields, calls
' Set_Mengen_staffel, and writes one gross and one net formula per tier. In percent mode each
' formula subtracts a stage percentage (__Sz) from the list price; in price mode it takes stored
' stage prices (__Pr) and converts between net and gross with the tax rate Sz.
' BPAnzahl_Freigeschalteter_Rabattgruppen decides how many tiers get formulas, and later blocks
' overwrite tiers written by earlier ones, so the order of the If blocks matters.
Imports ShopConnectFlex6.ShopFunctions
Imports ShopConnectFlex6.mdlAllgemein
Imports ShopConnectFlex6.mdlShopTool
Imports ShopConnectFlex6.mdlBPNext


Partial Public Class FrmEinstSyncArtikPreise
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Handles the autofill button click. It writes only form text fields and checkboxes: the
    ''' formulas are stored as plain text and nothing in this method evaluates them, so a mistake
    ''' inside a string is not detected here.
    ''' </summary>
    Private Sub CmdVerkaufspreisgruppeAutofill_Click(sender As Object, e As EventArgs) Handles CmdVerkaufspreisgruppeAutofill.Click
        ' A single buffer serves every formula. Each formula starts from a fresh literal, grows by
        ' appending pieces, and is copied into exactly one text field before the next formula
        ' overwrites the buffer.
        Dim StaffelText As String
        ' The chosen sales price group key is spliced into field names such as
        ' ARTIKEL.Vk<key>__PreisNt. The formulas that name Vk0 directly ignore it and always read
        ' group 0, so if the key is 0 both kinds of formula read the same fields.
        Dim VkpGruppe As String = ComboVerkaufspreisgruppe.Text.Trim
        ' Combo entries may carry a label after " - ", and only the part before the first
        ' occurrence is kept. InStr is 1-based, so for "3 - Händler" it returns 3, Left takes the
        ' 2 characters "3 " and Trim leaves "3". Text without the separator is used whole.
        If InStr(VkpGruppe, " - ") > 0 Then
            VkpGruppe = Strings.Left(VkpGruppe, InStr(VkpGruppe, " - ") - 1).Trim
        End If
        ' The question comes before any field is touched. Button2 makes "No" the default button,
        ' so pressing Enter keeps the existing settings.
        If MessageBox.Show("Felder automatisch füllen? Evtl. vorhandene Einstellungen werden dabei überschrieben!", "Automatisch füllen?", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = DialogResult.No Then
            ' Re-enables the fields even though this path never disabled them, so every way out of
            ' the method leaves the form editable.
            ToggleTextfelder(True)
            Exit Sub
        End If
        ' With neither radio button checked there is no way to choose between the two formula
        ' families below. The method therefore stops here, before any field is cleared.
        If RadPreisrabatt.Checked = False And RadProzentrabatt.Checked = False Then
            MessageBox.Show("Bitte auswählen, ob im büro+ mit Preisrabatt oder Prozentrabatt gearbeitet wird.")
            ToggleTextfelder(True)
            Exit Sub
        End If
        ' Zero enabled groups only produces a warning and the run continues. In percent mode every
        ' block below is guarded by > 0 or >= 1, so all price fields end up empty. In price mode
        ' the >= 0 block still fills tiers 0 and 1.
        If BPAnzahl_Freigeschalteter_Rabattgruppen = 0 Then
            ' Meldung is not declared in this method. It is reassigned here, and the same text
            ' goes both to Protokoll and to the message box.
            Meldung = "Es sind keine Rabattgruppen im büro+ definiert - hier können keine Rabattstaffelpreise hinterlegt werden." & vbNewLine
            Meldung = Meldung & "Wenn für unterschiedliche Preisregeln aus dem Shop unterschiedliche Preise aus büro+ gezogen werden sollen, dann muss mind. 1 Rabattgruppe freigeschaltet sein."
            Protokoll.WriteEntry(Meldung, 999)
            MessageBox.Show(Meldung)
        End If
        ' Disables the text fields while they are rewritten. The ToggleTextfelder(True) call at
        ' the end is the only place on this path that turns them back on.
        ToggleTextfelder(False)
        ' All forty fields (gross, net, from-quantity and to-quantity for tiers 0 to 9) are
        ' emptied first, so tiers that no block below writes do not keep stale formulas. With
        ' three groups in percent mode, for example, tiers 5 to 9 stay blank.
        TxtStaffelpreisbrutto0.Text = ""
        TxtStaffelpreisnetto0.Text = ""
        TxtStaffelpreisAb0.Text = ""
        TxtStaffelpreisBis0.Text = ""
        TxtStaffelpreisbrutto1.Text = ""
        TxtStaffelpreisnetto1.Text = ""
        TxtStaffelpreisAb1.Text = ""
        TxtStaffelpreisBis1.Text = ""
        TxtStaffelpreisbrutto2.Text = ""
        TxtStaffelpreisnetto2.Text = ""
        TxtStaffelpreisAb2.Text = ""
        TxtStaffelpreisBis2.Text = ""
        TxtStaffelpreisbrutto3.Text = ""
        TxtStaffelpreisnetto3.Text = ""
        TxtStaffelpreisAb3.Text = ""
        TxtStaffelpreisBis3.Text = ""
        TxtStaffelpreisbrutto4.Text = ""
        TxtStaffelpreisnetto4.Text = ""
        TxtStaffelpreisAb4.Text = ""
        TxtStaffelpreisBis4.Text = ""
        TxtStaffelpreisbrutto5.Text = ""
        TxtStaffelpreisnetto5.Text = ""
        TxtStaffelpreisAb5.Text = ""
        TxtStaffelpreisBis5.Text = ""
        TxtStaffelpreisbrutto6.Text = ""
        TxtStaffelpreisnetto6.Text = ""
        TxtStaffelpreisAb6.Text = ""
        TxtStaffelpreisBis6.Text = ""
        TxtStaffelpreisbrutto7.Text = ""
        TxtStaffelpreisnetto7.Text = ""
        TxtStaffelpreisAb7.Text = ""
        TxtStaffelpreisBis7.Text = ""
        TxtStaffelpreisbrutto8.Text = ""
        TxtStaffelpreisnetto8.Text = ""
        TxtStaffelpreisAb8.Text = ""
        TxtStaffelpreisBis8.Text = ""
        TxtStaffelpreisbrutto9.Text = ""
        TxtStaffelpreisnetto9.Text = ""
        TxtStaffelpreisAb9.Text = ""
        TxtStaffelpreisBis9.Text = ""

        ' Runs after the quantity fields are emptied. Nothing below writes the Ab or Bis fields,
        ' so whatever they hold afterwards comes from this call alone.
        Set_Mengen_staffel()

        ' In percent mode every formula takes a list price (PreisNt or PreisBt) and subtracts a
        ' stage percentage __Sz from it. Stage prices __Pr and the tax rate are not used in this
        ' branch.
        If RadProzentrabatt.Checked = True Then 'Prozentrabatte
            'Basis ist der VKP0 (Staffelpreis0)
            If BPAnzahl_Freigeschalteter_Rabattgruppen > 0 Then
                ' Tier 0 net falls back to the plain PreisNt in three cases: discounts are off for
                ' the group, Rab0__Mge is 0, or Rab0__Mge is above 1. Only otherwise is stage 0's
                ' percentage taken off. Example: PreisNt 100, Rab0__Sz 10 and Rab0__Mge 1 give 100
                ' - 100 * 0.1 = 90.
                StaffelText = "IF(ARTIKEL.Vk" & VkpGruppe & "__RabKz=False,ARTIKEL.VK" & VkpGruppe & "__PreisNt,"
                StaffelText = StaffelText & "IF(VAL(ARTIKEL.Vk" & VkpGruppe & "__Rab0__Mge)=0,ARTIKEL.VK" & VkpGruppe & "__PreisNt,"
                StaffelText = StaffelText & "IF(VAL(ARTIKEL.Vk" & VkpGruppe & "__Rab0__Mge)>1,ARTIKEL.VK" & VkpGruppe & "__PreisNt,"
                StaffelText = StaffelText & "NULLSAFE(ARTIKEL.VK" & VkpGruppe & "__PreisNt)-(NULLSAFE(ARTIKEL.VK" & VkpGruppe & "__PreisNt) * (NULLSAFE(ARTIKEL.Vk" & VkpGruppe & "__Rab0__Sz)/100)))))"
                ' No later block in this branch writes tier 0, so this is its final net value in
                ' percent mode.
                TxtStaffelpreisnetto0.Text = StaffelText

                ' Gross twin of the tier 0 net formula, with PreisBt in place of PreisNt
                ' everywhere. The percentage is applied directly to the gross price, so no tax
                ' conversion happens.
                StaffelText = "IF(ARTIKEL.Vk" & VkpGruppe & "__RabKz=False,ARTIKEL.VK" & VkpGruppe & "__PreisBt,"
                StaffelText = StaffelText & "IF(VAL(ARTIKEL.Vk" & VkpGruppe & "__Rab0__Mge)=0,ARTIKEL.VK" & VkpGruppe & "__PreisBt,"
                StaffelText = StaffelText & "IF(VAL(ARTIKEL.Vk" & VkpGruppe & "__Rab0__Mge)>1,ARTIKEL.VK" & VkpGruppe & "__PreisBt,"
                StaffelText = StaffelText & "NULLSAFE(ARTIKEL.VK" & VkpGruppe & "__PreisBt)-(NULLSAFE(ARTIKEL.VK" & VkpGruppe & "__PreisBt) * (NULLSAFE(ARTIKEL.Vk" & VkpGruppe & "__Rab0__Sz)/100)))))"
                ' Tier 0 gross is likewise never overwritten in percent mode.
                TxtStaffelpreisbrutto0.Text = StaffelText

                'VKP0
                'Ab Menge von VKP0 gelten Rabattgruppe 0 bis 8
                StaffelText = "If(ARTIKEL.Vk0__RabKz = False, 0,"
                ' Interim tier 1 gross, built from group 0 fields whatever group was chosen. Both
                ' arms of the inner If are the same expression, so the result depends only on
                ' Vk0__RabKz: 0 when it is false, otherwise VK0__PreisBt less Vk0__Rab0__Sz
                ' percent (e.g. 200 less 5 % is 190).
                StaffelText = StaffelText & "If (Val(ARTIKEL.Vk0__Rab0__Mge) > 1, NULLSAFE(ARTIKEL.VK0__PreisBt) - (NULLSAFE(ARTIKEL.VK0__PreisBt) * (NULLSAFE(ARTIKEL.Vk0__Rab0__Sz) / 100)),"
                StaffelText = StaffelText & "NULLSAFE(ARTIKEL.VK0__PreisBt) - (NULLSAFE(ARTIKEL.VK0__PreisBt) * (NULLSAFE(ARTIKEL.Vk0__Rab0__Sz) / 100))))"
                ' This block runs for a count above 0 and the next one for a count of at least 1.
                ' For a whole-number count these are the same test, so the tier 1 values written
                ' here are always replaced below.
                TxtStaffelpreisbrutto1.Text = StaffelText
                ' Net counterpart of the interim tier 1 formula: the same group 0 fields, with
                ' VK0__PreisNt in place of the gross price.
                StaffelText = "If(ARTIKEL.Vk0__RabKz = False, 0,"
                StaffelText = StaffelText & "If (Val(ARTIKEL.Vk0__Rab0__Mge) > 1, NULLSAFE(ARTIKEL.VK0__PreisNt) - (NULLSAFE(ARTIKEL.VK0__PreisNt) * (NULLSAFE(ARTIKEL.Vk0__Rab0__Sz) / 100)),"
                StaffelText = StaffelText & "NULLSAFE(ARTIKEL.VK0__PreisNt) - (NULLSAFE(ARTIKEL.VK0__PreisNt) * (NULLSAFE(ARTIKEL.Vk0__Rab0__Sz) / 100))))"
                ' At this point both tier 1 fields hold group 0 formulas.
                TxtStaffelpreisnetto1.Text = StaffelText

            End If

            'Rabattgruppe 1 bis 8
            If BPAnzahl_Freigeschalteter_Rabattgruppen >= 1 Then
                ' Tier 1 for the chosen group. The stage shifts with Rab0__Mge: above 1 the tier
                ' uses stage 0's percentage, otherwise stage 1's. Example: PreisNt 100, Rab0__Sz
                ' 10, Rab1__Sz 15 gives 90 when Rab0__Mge is 5 and 85 when it is 1. With discounts
                ' off the tier is 0, whereas tier 0 would fall back to the list price.
                StaffelText = "IF(ARTIKEL.Vk" & VkpGruppe & "__RabKz=False,0,"
                StaffelText = StaffelText & "IF(VAL(ARTIKEL.Vk" & VkpGruppe & "__Rab0__Mge)>1, "
                StaffelText = StaffelText & "NULLSAFE(ARTIKEL.VK" & VkpGruppe & "__PreisNt)-(NULLSAFE(ARTIKEL.VK" & VkpGruppe & "__PreisNt) * (NULLSAFE(ARTIKEL.Vk" & VkpGruppe & "__Rab0__Sz)/100)),"
                StaffelText = StaffelText & "NULLSAFE(ARTIKEL.VK" & VkpGruppe & "__PreisNt)-(NULLSAFE(ARTIKEL.VK" & VkpGruppe & "__PreisNt) * (NULLSAFE(ARTIKEL.Vk" & VkpGruppe & "__Rab1__Sz)/100))))"
                ' Each block up to eight groups repeats this shape for its tier k: stage k-1 when
                ' Rab0__Mge is above 1, otherwise stage k.
                TxtStaffelpreisnetto1.Text = StaffelText

                ' Gross version of the chosen group's tier 1, reading PreisBt in place of PreisNt
                ' with the same stage choice.
                StaffelText = "IF(ARTIKEL.Vk" & VkpGruppe & "__RabKz=False,0,"
                StaffelText = StaffelText & "IF(VAL(ARTIKEL.Vk" & VkpGruppe & "__Rab0__Mge)>1, "
                StaffelText = StaffelText & "NULLSAFE(ARTIKEL.VK" & VkpGruppe & "__PreisBt)-(NULLSAFE(ARTIKEL.VK" & VkpGruppe & "__PreisBt) * (NULLSAFE(ARTIKEL.Vk" & VkpGruppe & "__Rab0__Sz)/100)),"
                StaffelText = StaffelText & "NULLSAFE(ARTIKEL.VK" & VkpGruppe & "__PreisBt)-(NULLSAFE(ARTIKEL.VK" & VkpGruppe & "__PreisBt) * (NULLSAFE(ARTIKEL.Vk" & VkpGruppe & "__Rab1__Sz)/100))))"
                TxtStaffelpreisbrutto1.Text = StaffelText

                'Ab Menge von 0 - Rabattgruppe 2 bis 8
                StaffelText = "If(ARTIKEL.Vk0__RabKz = False, 0,"
                ' Tier 2 from group 0's stage 1 percentage, e.g. Vk0__Rab1__Sz 20 on VK0__PreisBt
                ' 50 gives 40. The next block replaces it when two or more groups are enabled.
                ' With exactly one group it is final, so the highest filled tier reads group 0
                ' fields.
                StaffelText = StaffelText & "If (Val(ARTIKEL.Vk0__Rab0__Mge) > 1, NULLSAFE(ARTIKEL.VK0__PreisBt) - (NULLSAFE(ARTIKEL.VK0__PreisBt) * (NULLSAFE(ARTIKEL.Vk0__Rab1__Sz) / 100)),"
                StaffelText = StaffelText & "NULLSAFE(ARTIKEL.VK0__PreisBt) - (NULLSAFE(ARTIKEL.VK0__PreisBt) * (NULLSAFE(ARTIKEL.Vk0__Rab1__Sz) / 100))))"
                ' The inner If is again redundant in effect, since both arms are identical; only
                ' Vk0__RabKz decides between 0 and the discounted price.
                TxtStaffelpreisbrutto2.Text = StaffelText
                StaffelText = "If(ARTIKEL.Vk0__RabKz = False, 0,"
                StaffelText = StaffelText & "If (Val(ARTIKEL.Vk0__Rab0__Mge) > 1, NULLSAFE(ARTIKEL.VK0__PreisNt) - (NULLSAFE(ARTIKEL.VK0__PreisNt) * (NULLSAFE(ARTIKEL.Vk0__Rab1__Sz) / 100)),"
                StaffelText = StaffelText & "NULLSAFE(ARTIKEL.VK0__PreisNt) - (NULLSAFE(ARTIKEL.VK0__PreisNt) * (NULLSAFE(ARTIKEL.Vk0__Rab1__Sz) / 100))))"
                ' Net version of the group 0 tier 2 formula, based on VK0__PreisNt.
                TxtStaffelpreisnetto2.Text = StaffelText

            End If

            'Rabattgruppe 2 bis 8
            If BPAnzahl_Freigeschalteter_Rabattgruppen >= 2 Then
                ' Tier 2 for the chosen group uses stage 1 or stage 2. Example: PreisNt 100 with
                ' Rab1__Sz 15 and Rab2__Sz 20 gives 85 when Rab0__Mge is above 1 and 80 otherwise.
                StaffelText = "IF(ARTIKEL.Vk" & VkpGruppe & "__RabKz=False,0,"
                StaffelText = StaffelText & "IF(VAL(ARTIKEL.Vk" & VkpGruppe & "__Rab0__Mge)>1, "
                StaffelText = StaffelText & "NULLSAFE(ARTIKEL.VK" & VkpGruppe & "__PreisNt)-(NULLSAFE(ARTIKEL.VK" & VkpGruppe & "__PreisNt) * (NULLSAFE(ARTIKEL.Vk" & VkpGruppe & "__Rab1__Sz)/100)),"
                StaffelText = StaffelText & "NULLSAFE(ARTIKEL.VK" & VkpGruppe & "__PreisNt)-(NULLSAFE(ARTIKEL.VK" & VkpGruppe & "__PreisNt) * (NULLSAFE(ARTIKEL.Vk" & VkpGruppe & "__Rab2__Sz)/100))))"
                TxtStaffelpreisnetto2.Text = StaffelText

                ' Gross version of tier 2, reading PreisBt with the same stage 1 or stage 2
                ' choice.
                StaffelText = "IF(ARTIKEL.Vk" & VkpGruppe & "__RabKz=False,0,"
                StaffelText = StaffelText & "IF(VAL(ARTIKEL.Vk" & VkpGruppe & "__Rab0__Mge)>1, "
                StaffelText = StaffelText & "NULLSAFE(ARTIKEL.VK" & VkpGruppe & "__PreisBt)-(NULLSAFE(ARTIKEL.VK" & VkpGruppe & "__PreisBt) * (NULLSAFE(ARTIKEL.Vk" & VkpGruppe & "__Rab1__Sz)/100)),"
                StaffelText = StaffelText & "NULLSAFE(ARTIKEL.VK" & VkpGruppe & "__PreisBt)-(NULLSAFE(ARTIKEL.VK" & VkpGruppe & "__PreisBt) * (NULLSAFE(ARTIKEL.Vk" & VkpGruppe & "__Rab2__Sz)/100))))"
                TxtStaffelpreisbrutto2.Text = StaffelText

                'Ab Menge von 0 - Rabattgruppe 3 bis 8
                StaffelText = "If(ARTIKEL.Vk0__RabKz = False, 0,"
                ' Tier 3 from group 0's stage 2 percentage. It is final only when exactly two
                ' groups are enabled, because the next block rewrites it.
                StaffelText = StaffelText & "If (Val(ARTIKEL.Vk0__Rab0__Mge) > 1, NULLSAFE(ARTIKEL.VK0__PreisBt) - (NULLSAFE(ARTIKEL.VK0__PreisBt) * (NULLSAFE(ARTIKEL.Vk0__Rab2__Sz) / 100)),"
                StaffelText = StaffelText & "NULLSAFE(ARTIKEL.VK0__PreisBt) - (NULLSAFE(ARTIKEL.VK0__PreisBt) * (NULLSAFE(ARTIKEL.Vk0__Rab2__Sz) / 100))))"
                TxtStaffelpreisbrutto3.Text = StaffelText
                StaffelText = "If(ARTIKEL.Vk0__RabKz = False, 0,"
                StaffelText = StaffelText & "If (Val(ARTIKEL.Vk0__Rab0__Mge) > 1, NULLSAFE(ARTIKEL.VK0__PreisNt) - (NULLSAFE(ARTIKEL.VK0__PreisNt) * (NULLSAFE(ARTIKEL.Vk0__Rab2__Sz) / 100)),"
                StaffelText = StaffelText & "NULLSAFE(ARTIKEL.VK0__PreisNt) - (NULLSAFE(ARTIKEL.VK0__PreisNt) * (NULLSAFE(ARTIKEL.Vk0__Rab2__Sz) / 100))))"
                TxtStaffelpreisnetto3.Text = StaffelText

            End If

            'Rabattgruppe 3 bis 8
            If BPAnzahl_Freigeschalteter_Rabattgruppen >= 3 Then
                ' Tier 3 for the chosen group uses stage 2 when Rab0__Mge is above 1, otherwise
                ' stage 3.
                StaffelText = "IF(ARTIKEL.Vk" & VkpGruppe & "__RabKz=False,0,"
                StaffelText = StaffelText & "IF(VAL(ARTIKEL.Vk" & VkpGruppe & "__Rab0__Mge)>1, "
                StaffelText = StaffelText & "NULLSAFE(ARTIKEL.VK" & VkpGruppe & "__PreisNt)-(NULLSAFE(ARTIKEL.VK" & VkpGruppe & "__PreisNt) * (NULLSAFE(ARTIKEL.Vk" & VkpGruppe & "__Rab2__Sz)/100)),"
                StaffelText = StaffelText & "NULLSAFE(ARTIKEL.VK" & VkpGruppe & "__PreisNt)-(NULLSAFE(ARTIKEL.VK" & VkpGruppe & "__PreisNt) * (NULLSAFE(ARTIKEL.Vk" & VkpGruppe & "__Rab3__Sz)/100))))"
                TxtStaffelpreisnetto3.Text = StaffelText

                StaffelText = "IF(ARTIKEL.Vk" & VkpGruppe & "__RabKz=False,0,"
                StaffelText = StaffelText & "IF(VAL(ARTIKEL.Vk" & VkpGruppe & "__Rab0__Mge)>1, "
                StaffelText = StaffelText & "NULLSAFE(ARTIKEL.VK" & VkpGruppe & "__PreisBt)-(NULLSAFE(ARTIKEL.VK" & VkpGruppe & "__PreisBt) * (NULLSAFE(ARTIKEL.Vk" & VkpGruppe & "__Rab2__Sz)/100)),"
                StaffelText = StaffelText & "NULLSAFE(ARTIKEL.VK" & VkpGruppe & "__PreisBt)-(NULLSAFE(ARTIKEL.VK" & VkpGruppe & "__PreisBt) * (NULLSAFE(ARTIKEL.Vk" & VkpGruppe & "__Rab3__Sz)/100))))"
                TxtStaffelpreisbrutto3.Text = StaffelText

                'Ab Menge von 0 - Rabattgruppe 4 bis 8
                StaffelText = "If(ARTIKEL.Vk0__RabKz = False, 0,"
                ' Tier 4 from group 0's stage 3 percentage. It is final only for exactly three
                ' groups.
                StaffelText = StaffelText & "If (Val(ARTIKEL.Vk0__Rab0__Mge) > 1, NULLSAFE(ARTIKEL.VK0__PreisBt) - (NULLSAFE(ARTIKEL.VK0__PreisBt) * (NULLSAFE(ARTIKEL.Vk0__Rab3__Sz) / 100)),"
                StaffelText = StaffelText & "NULLSAFE(ARTIKEL.VK0__PreisBt) - (NULLSAFE(ARTIKEL.VK0__PreisBt) * (NULLSAFE(ARTIKEL.Vk0__Rab3__Sz) / 100))))"
                TxtStaffelpreisbrutto4.Text = StaffelText
                StaffelText = "If(ARTIKEL.Vk0__RabKz = False, 0,"
                StaffelText = StaffelText & "If (Val(ARTIKEL.Vk0__Rab0__Mge) > 1, NULLSAFE(ARTIKEL.VK0__PreisNt) - (NULLSAFE(ARTIKEL.VK0__PreisNt) * (NULLSAFE(ARTIKEL.Vk0__Rab3__Sz) / 100)),"
                StaffelText = StaffelText & "NULLSAFE(ARTIKEL.VK0__PreisNt) - (NULLSAFE(ARTIKEL.VK0__PreisNt) * (NULLSAFE(ARTIKEL.Vk0__Rab3__Sz) / 100))))"
                TxtStaffelpreisnetto4.Text = StaffelText

            End If

            'Rabattgruppe 4 bis 8
            If BPAnzahl_Freigeschalteter_Rabattgruppen >= 4 Then
                ' Tier 4 for the chosen group uses stage 3 or stage 4, depending on whether
                ' Rab0__Mge is above 1.
                StaffelText = "IF(ARTIKEL.Vk" & VkpGruppe & "__RabKz=False,0,"
                StaffelText = StaffelText & "IF(VAL(ARTIKEL.Vk" & VkpGruppe & "__Rab0__Mge)>1, "
                StaffelText = StaffelText & "NULLSAFE(ARTIKEL.VK" & VkpGruppe & "__PreisNt)-(NULLSAFE(ARTIKEL.VK" & VkpGruppe & "__PreisNt) * (NULLSAFE(ARTIKEL.Vk" & VkpGruppe & "__Rab3__Sz)/100)),"
                StaffelText = StaffelText & "NULLSAFE(ARTIKEL.VK" & VkpGruppe & "__PreisNt)-(NULLSAFE(ARTIKEL.VK" & VkpGruppe & "__PreisNt) * (NULLSAFE(ARTIKEL.Vk" & VkpGruppe & "__Rab4__Sz)/100))))"
                TxtStaffelpreisnetto4.Text = StaffelText

                StaffelText = "IF(ARTIKEL.Vk" & VkpGruppe & "__RabKz=False,0,"
                StaffelText = StaffelText & "IF(VAL(ARTIKEL.Vk" & VkpGruppe & "__Rab0__Mge)>1, "
                StaffelText = StaffelText & "NULLSAFE(ARTIKEL.VK" & VkpGruppe & "__PreisBt)-(NULLSAFE(ARTIKEL.VK" & VkpGruppe & "__PreisBt) * (NULLSAFE(ARTIKEL.Vk" & VkpGruppe & "__Rab3__Sz)/100)),"
                StaffelText = StaffelText & "NULLSAFE(ARTIKEL.VK" & VkpGruppe & "__PreisBt)-(NULLSAFE(ARTIKEL.VK" & VkpGruppe & "__PreisBt) * (NULLSAFE(ARTIKEL.Vk" & VkpGruppe & "__Rab4__Sz)/100))))"
                TxtStaffelpreisbrutto4.Text = StaffelText

                'Ab Menge von 0 - Rabattgruppe 5 bis 8
                StaffelText = "If(ARTIKEL.Vk0__RabKz = False, 0,"
                ' Tier 5 from group 0's stage 4 percentage. It is final only for exactly four
                ' groups.
                StaffelText = StaffelText & "If (Val(ARTIKEL.Vk0__Rab0__Mge) > 1, NULLSAFE(ARTIKEL.VK0__PreisBt) - (NULLSAFE(ARTIKEL.VK0__PreisBt) * (NULLSAFE(ARTIKEL.Vk0__Rab4__Sz) / 100)),"
                StaffelText = StaffelText & "NULLSAFE(ARTIKEL.VK0__PreisBt) - (NULLSAFE(ARTIKEL.VK0__PreisBt) * (NULLSAFE(ARTIKEL.Vk0__Rab4__Sz) / 100))))"
                TxtStaffelpreisbrutto5.Text = StaffelText
                StaffelText = "If(ARTIKEL.Vk0__RabKz = False, 0,"
                StaffelText = StaffelText & "If (Val(ARTIKEL.Vk0__Rab0__Mge) > 1, NULLSAFE(ARTIKEL.VK0__PreisNt) - (NULLSAFE(ARTIKEL.VK0__PreisNt) * (NULLSAFE(ARTIKEL.Vk0__Rab4__Sz) / 100)),"
                StaffelText = StaffelText & "NULLSAFE(ARTIKEL.VK0__PreisNt) - (NULLSAFE(ARTIKEL.VK0__PreisNt) * (NULLSAFE(ARTIKEL.Vk0__Rab4__Sz) / 100))))"
                TxtStaffelpreisnetto5.Text = StaffelText

            End If

            'Rabattgruppe 5 bis 8
            If BPAnzahl_Freigeschalteter_Rabattgruppen >= 5 Then
                ' Tier 5 for the chosen group uses stage 4 or stage 5.
                StaffelText = "IF(ARTIKEL.Vk" & VkpGruppe & "__RabKz=False,0,"
                StaffelText = StaffelText & "IF(VAL(ARTIKEL.Vk" & VkpGruppe & "__Rab0__Mge)>1, "
                StaffelText = StaffelText & "NULLSAFE(ARTIKEL.VK" & VkpGruppe & "__PreisNt)-(NULLSAFE(ARTIKEL.VK" & VkpGruppe & "__PreisNt) * (NULLSAFE(ARTIKEL.Vk" & VkpGruppe & "__Rab4__Sz)/100)),"
                StaffelText = StaffelText & "NULLSAFE(ARTIKEL.VK" & VkpGruppe & "__PreisNt)-(NULLSAFE(ARTIKEL.VK" & VkpGruppe & "__PreisNt) * (NULLSAFE(ARTIKEL.Vk" & VkpGruppe & "__Rab5__Sz)/100))))"
                TxtStaffelpreisnetto5.Text = StaffelText

                StaffelText = "IF(ARTIKEL.Vk" & VkpGruppe & "__RabKz=False,0,"
                StaffelText = StaffelText & "IF(VAL(ARTIKEL.Vk" & VkpGruppe & "__Rab0__Mge)>1, "
                StaffelText = StaffelText & "NULLSAFE(ARTIKEL.VK" & VkpGruppe & "__PreisBt)-(NULLSAFE(ARTIKEL.VK" & VkpGruppe & "__PreisBt) * (NULLSAFE(ARTIKEL.Vk" & VkpGruppe & "__Rab4__Sz)/100)),"
                StaffelText = StaffelText & "NULLSAFE(ARTIKEL.VK" & VkpGruppe & "__PreisBt)-(NULLSAFE(ARTIKEL.VK" & VkpGruppe & "__PreisBt) * (NULLSAFE(ARTIKEL.Vk" & VkpGruppe & "__Rab5__Sz)/100))))"
                TxtStaffelpreisbrutto5.Text = StaffelText

                'Ab Menge von 0 - Rabattgruppe 6 bis 8
                StaffelText = "If(ARTIKEL.Vk0__RabKz = False, 0,"
                ' Tier 6 from group 0's stage 5 percentage. It is final only for exactly five
                ' groups.
                StaffelText = StaffelText & "If (Val(ARTIKEL.Vk0__Rab0__Mge) > 1, NULLSAFE(ARTIKEL.VK0__PreisBt) - (NULLSAFE(ARTIKEL.VK0__PreisBt) * (NULLSAFE(ARTIKEL.Vk0__Rab5__Sz) / 100)),"
                StaffelText = StaffelText & "NULLSAFE(ARTIKEL.VK0__PreisBt) - (NULLSAFE(ARTIKEL.VK0__PreisBt) * (NULLSAFE(ARTIKEL.Vk0__Rab5__Sz) / 100))))"
                TxtStaffelpreisbrutto6.Text = StaffelText
                StaffelText = "If(ARTIKEL.Vk0__RabKz = False, 0,"
                StaffelText = StaffelText & "If (Val(ARTIKEL.Vk0__Rab0__Mge) > 1, NULLSAFE(ARTIKEL.VK0__PreisNt) - (NULLSAFE(ARTIKEL.VK0__PreisNt) * (NULLSAFE(ARTIKEL.Vk0__Rab5__Sz) / 100)),"
                StaffelText = StaffelText & "NULLSAFE(ARTIKEL.VK0__PreisNt) - (NULLSAFE(ARTIKEL.VK0__PreisNt) * (NULLSAFE(ARTIKEL.Vk0__Rab5__Sz) / 100))))"
                TxtStaffelpreisnetto6.Text = StaffelText

            End If

            'Rabattgruppe 6 bis 8
            If BPAnzahl_Freigeschalteter_Rabattgruppen >= 6 Then
                ' Tier 6 for the chosen group uses stage 5 or stage 6.
                StaffelText = "IF(ARTIKEL.Vk" & VkpGruppe & "__RabKz=False,0,"
                StaffelText = StaffelText & "IF(VAL(ARTIKEL.Vk" & VkpGruppe & "__Rab0__Mge)>1, "
                StaffelText = StaffelText & "NULLSAFE(ARTIKEL.VK" & VkpGruppe & "__PreisNt)-(NULLSAFE(ARTIKEL.VK" & VkpGruppe & "__PreisNt) * (NULLSAFE(ARTIKEL.Vk" & VkpGruppe & "__Rab5__Sz)/100)),"
                StaffelText = StaffelText & "NULLSAFE(ARTIKEL.VK" & VkpGruppe & "__PreisNt)-(NULLSAFE(ARTIKEL.VK" & VkpGruppe & "__PreisNt) * (NULLSAFE(ARTIKEL.Vk" & VkpGruppe & "__Rab6__Sz)/100))))"
                TxtStaffelpreisnetto6.Text = StaffelText

                StaffelText = "IF(ARTIKEL.Vk" & VkpGruppe & "__RabKz=False,0,"
                StaffelText = StaffelText & "IF(VAL(ARTIKEL.Vk" & VkpGruppe & "__Rab0__Mge)>1, "
                StaffelText = StaffelText & "NULLSAFE(ARTIKEL.VK" & VkpGruppe & "__PreisBt)-(NULLSAFE(ARTIKEL.VK" & VkpGruppe & "__PreisBt) * (NULLSAFE(ARTIKEL.Vk" & VkpGruppe & "__Rab5__Sz)/100)),"
                StaffelText = StaffelText & "NULLSAFE(ARTIKEL.VK" & VkpGruppe & "__PreisBt)-(NULLSAFE(ARTIKEL.VK" & VkpGruppe & "__PreisBt) * (NULLSAFE(ARTIKEL.Vk" & VkpGruppe & "__Rab6__Sz)/100))))"
                TxtStaffelpreisbrutto6.Text = StaffelText

                'Ab Menge von 0 - Rabattgruppe 7 bis 8
                StaffelText = "If(ARTIKEL.Vk0__RabKz = False, 0,"
                ' Tier 7 from group 0's stage 6 percentage. It is final only for exactly six
                ' groups.
                StaffelText = StaffelText & "If (Val(ARTIKEL.Vk0__Rab0__Mge) > 1, NULLSAFE(ARTIKEL.VK0__PreisBt) - (NULLSAFE(ARTIKEL.VK0__PreisBt) * (NULLSAFE(ARTIKEL.Vk0__Rab6__Sz) / 100)),"
                StaffelText = StaffelText & "NULLSAFE(ARTIKEL.VK0__PreisBt) - (NULLSAFE(ARTIKEL.VK0__PreisBt) * (NULLSAFE(ARTIKEL.Vk0__Rab6__Sz) / 100))))"
                TxtStaffelpreisbrutto7.Text = StaffelText
                StaffelText = "If(ARTIKEL.Vk0__RabKz = False, 0,"
                StaffelText = StaffelText & "If (Val(ARTIKEL.Vk0__Rab0__Mge) > 1, NULLSAFE(ARTIKEL.VK0__PreisNt) - (NULLSAFE(ARTIKEL.VK0__PreisNt) * (NULLSAFE(ARTIKEL.Vk0__Rab6__Sz) / 100)),"
                StaffelText = StaffelText & "NULLSAFE(ARTIKEL.VK0__PreisNt) - (NULLSAFE(ARTIKEL.VK0__PreisNt) * (NULLSAFE(ARTIKEL.Vk0__Rab6__Sz) / 100))))"
                TxtStaffelpreisnetto7.Text = StaffelText

            End If

            'Rabattgruppe 7 bis 8
            If BPAnzahl_Freigeschalteter_Rabattgruppen >= 7 Then
                ' Tier 7 for the chosen group uses stage 6 or stage 7.
                StaffelText = "IF(ARTIKEL.Vk" & VkpGruppe & "__RabKz=False,0,"
                StaffelText = StaffelText & "IF(VAL(ARTIKEL.Vk" & VkpGruppe & "__Rab0__Mge)>1, "
                StaffelText = StaffelText & "NULLSAFE(ARTIKEL.VK" & VkpGruppe & "__PreisNt)-(NULLSAFE(ARTIKEL.VK" & VkpGruppe & "__PreisNt) * (NULLSAFE(ARTIKEL.Vk" & VkpGruppe & "__Rab6__Sz)/100)),"
                StaffelText = StaffelText & "NULLSAFE(ARTIKEL.VK" & VkpGruppe & "__PreisNt)-(NULLSAFE(ARTIKEL.VK" & VkpGruppe & "__PreisNt) * (NULLSAFE(ARTIKEL.Vk" & VkpGruppe & "__Rab7__Sz)/100))))"
                TxtStaffelpreisnetto7.Text = StaffelText

                StaffelText = "IF(ARTIKEL.Vk" & VkpGruppe & "__RabKz=False,0,"
                StaffelText = StaffelText & "IF(VAL(ARTIKEL.Vk" & VkpGruppe & "__Rab0__Mge)>1, "
                StaffelText = StaffelText & "NULLSAFE(ARTIKEL.VK" & VkpGruppe & "__PreisBt)-(NULLSAFE(ARTIKEL.VK" & VkpGruppe & "__PreisBt) * (NULLSAFE(ARTIKEL.Vk" & VkpGruppe & "__Rab6__Sz)/100)),"
                StaffelText = StaffelText & "NULLSAFE(ARTIKEL.VK" & VkpGruppe & "__PreisBt)-(NULLSAFE(ARTIKEL.VK" & VkpGruppe & "__PreisBt) * (NULLSAFE(ARTIKEL.Vk" & VkpGruppe & "__Rab7__Sz)/100))))"
                TxtStaffelpreisbrutto7.Text = StaffelText

                'Ab Menge von 0 - Rabattgruppe 8
                StaffelText = "If(ARTIKEL.Vk0__RabKz = False, 0,"
                ' Tier 8 from group 0's stage 7 percentage. It is final only for exactly seven
                ' groups.
                StaffelText = StaffelText & "If (Val(ARTIKEL.Vk0__Rab0__Mge) > 1, NULLSAFE(ARTIKEL.VK0__PreisBt) - (NULLSAFE(ARTIKEL.VK0__PreisBt) * (NULLSAFE(ARTIKEL.Vk0__Rab7__Sz) / 100)),"
                StaffelText = StaffelText & "NULLSAFE(ARTIKEL.VK0__PreisBt) - (NULLSAFE(ARTIKEL.VK0__PreisBt) * (NULLSAFE(ARTIKEL.Vk0__Rab7__Sz) / 100))))"
                TxtStaffelpreisbrutto8.Text = StaffelText
                StaffelText = "If(ARTIKEL.Vk0__RabKz = False, 0,"
                StaffelText = StaffelText & "If (Val(ARTIKEL.Vk0__Rab0__Mge) > 1, NULLSAFE(ARTIKEL.VK0__PreisNt) - (NULLSAFE(ARTIKEL.VK0__PreisNt) * (NULLSAFE(ARTIKEL.Vk0__Rab7__Sz) / 100)),"
                StaffelText = StaffelText & "NULLSAFE(ARTIKEL.VK0__PreisNt) - (NULLSAFE(ARTIKEL.VK0__PreisNt) * (NULLSAFE(ARTIKEL.Vk0__Rab7__Sz) / 100))))"
                TxtStaffelpreisnetto8.Text = StaffelText

            End If

            'Rabattgruppe 8
            If BPAnzahl_Freigeschalteter_Rabattgruppen >= 8 Then
                ' Tier 8 for the chosen group uses stage 7 or stage 8. Percent mode has no block
                ' for more than eight groups, so stage 9 is never read in this branch.
                StaffelText = "IF(ARTIKEL.Vk" & VkpGruppe & "__RabKz=False,0,"
                StaffelText = StaffelText & "IF(VAL(ARTIKEL.Vk" & VkpGruppe & "__Rab0__Mge)>1, "
                StaffelText = StaffelText & "NULLSAFE(ARTIKEL.VK" & VkpGruppe & "__PreisNt)-(NULLSAFE(ARTIKEL.VK" & VkpGruppe & "__PreisNt) * (NULLSAFE(ARTIKEL.Vk" & VkpGruppe & "__Rab7__Sz)/100)),"
                StaffelText = StaffelText & "NULLSAFE(ARTIKEL.VK" & VkpGruppe & "__PreisNt)-(NULLSAFE(ARTIKEL.VK" & VkpGruppe & "__PreisNt) * (NULLSAFE(ARTIKEL.Vk" & VkpGruppe & "__Rab8__Sz)/100))))"
                TxtStaffelpreisnetto8.Text = StaffelText

                StaffelText = "IF(ARTIKEL.Vk" & VkpGruppe & "__RabKz=False,0,"
                StaffelText = StaffelText & "IF(VAL(ARTIKEL.Vk" & VkpGruppe & "__Rab0__Mge)>1, "
                StaffelText = StaffelText & "NULLSAFE(ARTIKEL.VK" & VkpGruppe & "__PreisBt)-(NULLSAFE(ARTIKEL.VK" & VkpGruppe & "__PreisBt) * (NULLSAFE(ARTIKEL.Vk" & VkpGruppe & "__Rab7__Sz)/100)),"
                StaffelText = StaffelText & "NULLSAFE(ARTIKEL.VK" & VkpGruppe & "__PreisBt)-(NULLSAFE(ARTIKEL.VK" & VkpGruppe & "__PreisBt) * (NULLSAFE(ARTIKEL.Vk" & VkpGruppe & "__Rab8__Sz)/100))))"
                TxtStaffelpreisbrutto8.Text = StaffelText

                'Ab Menge von 0 - es gibt keine weitere
                StaffelText = "If(ARTIKEL.Vk0__RabKz = False, 0,"
                ' Tier 9 from group 0's stage 8 percentage. Nothing in percent mode replaces it,
                ' so with eight or more groups the last tier always reads Vk0 fields, whichever
                ' group was chosen.
                StaffelText = StaffelText & "If (Val(ARTIKEL.Vk0__Rab0__Mge) > 1, NULLSAFE(ARTIKEL.VK0__PreisBt) - (NULLSAFE(ARTIKEL.VK0__PreisBt) * (NULLSAFE(ARTIKEL.Vk0__Rab8__Sz) / 100)),"
                StaffelText = StaffelText & "NULLSAFE(ARTIKEL.VK0__PreisBt) - (NULLSAFE(ARTIKEL.VK0__PreisBt) * (NULLSAFE(ARTIKEL.Vk0__Rab8__Sz) / 100))))"
                ' Both tier 9 fields are the last formulas written in percent mode; the checkboxes
                ' below follow for both branches.
                TxtStaffelpreisbrutto9.Text = StaffelText
                StaffelText = "If(ARTIKEL.Vk0__RabKz = False, 0,"
                StaffelText = StaffelText & "If (Val(ARTIKEL.Vk0__Rab0__Mge) > 1, NULLSAFE(ARTIKEL.VK0__PreisNt) - (NULLSAFE(ARTIKEL.VK0__PreisNt) * (NULLSAFE(ARTIKEL.Vk0__Rab8__Sz) / 100)),"
                StaffelText = StaffelText & "NULLSAFE(ARTIKEL.VK0__PreisNt) - (NULLSAFE(ARTIKEL.VK0__PreisNt) * (NULLSAFE(ARTIKEL.Vk0__Rab8__Sz) / 100))))"
                TxtStaffelpreisnetto9.Text = StaffelText

            End If
        Else

            'VK0 (Netto (Brutto wird abgeleitet)) aus ARTIKEL.VK0__Rab0__Pr übertragen. Nicht aus VK0__PreisNt/Brutto, weil es sein kann, dass VK0 als Nettopreis gepflegt wurde, aber im Shop Bruttopreise angezeigt werden. Im Rabatt0__Pr ist der Preis immer so hinterlegt, wie er im Shop angezeigt wird
            'siehe auch bei Änderung CmbVerkaufspreisgruppe.SelectedIndexChanged
            'ABER: Wenn büro im VK0 Rabatte hinterlegt hat, muss der Preis datt dann nich angezeigt werden - siehe unten
            If BPAnzahl_Freigeschalteter_Rabattgruppen >= 0 Then
                ' The >= 0 guard lets this block run even with zero groups, unlike percent mode.
                ' Tier 0 gross uses PreisBt under the same three fallbacks; otherwise it takes the
                ' stage 0 price Rab0__Pr. That price is kept as is when IklStKz is true and
                ' grossed up with tax rate Sz otherwise, e.g. 50 with Sz 19 gives 50 * 119 / 100 =
                ' 59.5.
                StaffelText = "IF(ARTIKEL.Vk" & VkpGruppe & "__RabKz=False,ARTIKEL.VK" & VkpGruppe & "__PreisBt,"
                StaffelText = StaffelText & "IF(VAL(ARTIKEL.Vk" & VkpGruppe & "__Rab0__Mge)=0,ARTIKEL.VK" & VkpGruppe & "__PreisBt,"
                StaffelText = StaffelText & "IF(VAL(ARTIKEL.Vk" & VkpGruppe & "__Rab0__Mge)>1,ARTIKEL.VK" & VkpGruppe & "__PreisBt,"
                StaffelText = StaffelText & "IF(ARTIKEL.VK" & VkpGruppe & "__IklStKz=true,NULLSAFE(ARTIKEL.VK" & VkpGruppe & "__Rab0__Pr),NULLSAFE(ARTIKEL.VK" & VkpGruppe & "__Rab0__Pr) * ((100+NULLSAFE(ARTIKEL_STSCHL_MANDANT_UST.Sz))/100)))))"
                ' No later block in price mode writes tier 0, so both tier 0 fields set here are
                ' final.
                TxtStaffelpreisbrutto0.Text = StaffelText
                StaffelText = "IF(ARTIKEL.Vk" & VkpGruppe & "__RabKz=False,ARTIKEL.VK" & VkpGruppe & "__PreisNt,"
                StaffelText = StaffelText & "IF(VAL(ARTIKEL.Vk" & VkpGruppe & "__Rab0__Mge)=0,ARTIKEL.VK" & VkpGruppe & "__PreisNt,"
                StaffelText = StaffelText & "IF(VAL(ARTIKEL.Vk" & VkpGruppe & "__Rab0__Mge)>1,ARTIKEL.VK" & VkpGruppe & "__PreisNt,"
                StaffelText = StaffelText & "IF(ARTIKEL.VK" & VkpGruppe & "__IklStKz=false,NULLSAFE(ARTIKEL.VK" & VkpGruppe & "__Rab0__Pr),NULLSAFE(ARTIKEL.VK" & VkpGruppe & "__Rab0__Pr) / ((100+NULLSAFE(ARTIKEL_STSCHL_MANDANT_UST.Sz))/100)))))"
                ' Net tier 0 takes Rab0__Pr unchanged when IklStKz is false, else divides by (100 +
                ' Sz)/100. Example: 59.5 / 1.19 = 50. It falls back to PreisNt under the same
                ' three conditions as the gross field.
                TxtStaffelpreisnetto0.Text = StaffelText

                'Ab Menge von VK0 zieht vk0(als Netto)/ 0 (als Brutto)
                'rabattstufe 0 gültig ab 2, 1 ab 3, 2ab4....
                StaffelText = "If (ARTIKEL.Vk0__RabKz = False, 0, If(Val(ARTIKEL.Vk0__Rab0__Mge) > 1, If(ARTIKEL.VK0__IklStKz = True, NULLSAFE(ARTIKEL.VK0__Rab0__Pr), NULLSAFE(ARTIKEL.VK0__Rab0__Pr) * ((100 + NULLSAFE(ARTIKEL_STSCHL_MANDANT_UST.Sz)) / 100)), If(ARTIKEL.VK0__IklStKz = True, NULLSAFE(ARTIKEL.VK0__Rab0__Pr), NULLSAFE(ARTIKEL.VK0__Rab0__Pr) * ((100 + NULLSAFE(ARTIKEL_STSCHL_MANDANT_UST.Sz)) / 100)))) "
                ' Interim tier 1 gross from group 0's stage 0 price. Both arms of the inner If are
                ' identical, so the result is 0 when Vk0__RabKz is false and otherwise
                ' VK0__Rab0__Pr converted to gross. With zero groups nothing replaces it.
                TxtStaffelpreisbrutto1.Text = StaffelText
                ' Net side of the same tier: the price is unchanged when VK0__IklStKz is false and
                ' divided by (100 + Sz) / 100 when true, e.g. 119 / 1.19 = 100.
                StaffelText = "If (ARTIKEL.Vk0__RabKz = False, 0, If(Val(ARTIKEL.Vk0__Rab0__Mge) > 1, If(ARTIKEL.VK0__IklStKz = false, NULLSAFE(ARTIKEL.VK0__Rab0__Pr), NULLSAFE(ARTIKEL.VK0__Rab0__Pr) / ((100 + NULLSAFE(ARTIKEL_STSCHL_MANDANT_UST.Sz)) / 100)), If(ARTIKEL.VK0__IklStKz = false, NULLSAFE(ARTIKEL.VK0__Rab0__Pr), NULLSAFE(ARTIKEL.VK0__Rab0__Pr) / ((100 + NULLSAFE(ARTIKEL_STSCHL_MANDANT_UST.Sz)) / 100)))) "
                TxtStaffelpreisnetto1.Text = StaffelText
            End If


            '4 STAFFELN EINE DEFINITION!!!
            If BPAnzahl_Freigeschalteter_Rabattgruppen >= 1 Then
                ' Tier 1 for the chosen group in price mode, replacing the interim one. It takes
                ' the stage 0 price when Rab0__Mge is above 1 and the stage 1 price otherwise,
                ' each converted to gross. Example: Rab1__Pr 42, IklStKz false, Sz 19 and
                ' Rab0__Mge 1 give 42 * 1.19 = 49.98. Discounts off give 0.
                StaffelText = "IF(ARTIKEL.Vk" & VkpGruppe & "__RabKz=False,0,"
                StaffelText = StaffelText & "IF(VAL(ARTIKEL.Vk" & VkpGruppe & "__Rab0__Mge)>1, "
                StaffelText = StaffelText & "IF(ARTIKEL.VK" & VkpGruppe & "__IklStKz=true,NULLSAFE(ARTIKEL.VK" & VkpGruppe & "__Rab0__Pr),NULLSAFE(ARTIKEL.VK" & VkpGruppe & "__Rab0__Pr) * ((100+NULLSAFE(ARTIKEL_STSCHL_MANDANT_UST.Sz))/100)),"
                StaffelText = StaffelText & "IF(ARTIKEL.VK" & VkpGruppe & "__IklStKz=true,NULLSAFE(ARTIKEL.VK" & VkpGruppe & "__Rab1__Pr),NULLSAFE(ARTIKEL.VK" & VkpGruppe & "__Rab1__Pr) * ((100+NULLSAFE(ARTIKEL_STSCHL_MANDANT_UST.Sz))/100))"
                ' Closes the Rab0__Mge If and the RabKz If; each per-stage tax If is already
                ' closed on its own line.
                StaffelText = StaffelText & "))"
                TxtStaffelpreisbrutto1.Text = StaffelText
                ' Net tier 1 keeps a stage price unchanged when IklStKz is false and divides it
                ' when true. Example: 42 with Sz 19 gives about 35.29.
                StaffelText = "IF(ARTIKEL.Vk" & VkpGruppe & "__RabKz=False,0,"
                StaffelText = StaffelText & "IF(VAL(ARTIKEL.Vk" & VkpGruppe & "__Rab0__Mge)>1, "
                StaffelText = StaffelText & "IF(ARTIKEL.VK" & VkpGruppe & "__IklStKz=false,NULLSAFE(ARTIKEL.VK" & VkpGruppe & "__Rab0__Pr),NULLSAFE(ARTIKEL.VK" & VkpGruppe & "__Rab0__Pr) / ((100+NULLSAFE(ARTIKEL_STSCHL_MANDANT_UST.Sz))/100)),"
                StaffelText = StaffelText & "IF(ARTIKEL.VK" & VkpGruppe & "__IklStKz=false,NULLSAFE(ARTIKEL.VK" & VkpGruppe & "__Rab1__Pr),NULLSAFE(ARTIKEL.VK" & VkpGruppe & "__Rab1__Pr) / ((100+NULLSAFE(ARTIKEL_STSCHL_MANDANT_UST.Sz))/100))"
                StaffelText = StaffelText & "))"
                ' Both tier 1 fields now hold chosen-group formulas and are not touched again.
                TxtStaffelpreisnetto1.Text = StaffelText

                'Ab Menge von 0 - zieht RabattgruppeT1.VK0__Rabatt (Staffel 1 gültig ab 2)
                StaffelText = "If (ARTIKEL.Vk0__RabKz = False, 0, If(Val(ARTIKEL.Vk0__Rab0__Mge) > 1, If(ARTIKEL.VK0__IklStKz = True, NULLSAFE(ARTIKEL.VK0__Rab1__Pr), NULLSAFE(ARTIKEL.VK0__Rab1__Pr) * ((100 + NULLSAFE(ARTIKEL_STSCHL_MANDANT_UST.Sz)) / 100)), If(ARTIKEL.VK0__IklStKz = True, NULLSAFE(ARTIKEL.VK0__Rab1__Pr), NULLSAFE(ARTIKEL.VK0__Rab1__Pr) * ((100 + NULLSAFE(ARTIKEL_STSCHL_MANDANT_UST.Sz)) / 100)))) "
                ' Tier 2 from group 0's stage 1 price, converted to gross. As before, both inner
                ' arms are equal. It is final only when exactly one group is enabled.
                TxtStaffelpreisbrutto2.Text = StaffelText
                StaffelText = "If (ARTIKEL.Vk0__RabKz = False, 0, If(Val(ARTIKEL.Vk0__Rab0__Mge) > 1, If(ARTIKEL.VK0__IklStKz = false, NULLSAFE(ARTIKEL.VK0__Rab1__Pr), NULLSAFE(ARTIKEL.VK0__Rab1__Pr) / ((100 + NULLSAFE(ARTIKEL_STSCHL_MANDANT_UST.Sz)) / 100)), If(ARTIKEL.VK0__IklStKz = false, NULLSAFE(ARTIKEL.VK0__Rab1__Pr), NULLSAFE(ARTIKEL.VK0__Rab1__Pr) / ((100 + NULLSAFE(ARTIKEL_STSCHL_MANDANT_UST.Sz)) / 100)))) "
                TxtStaffelpreisnetto2.Text = StaffelText

            End If

            ' Each block from here rewrites tier k for the chosen group (stages k-1 and k) and
            ' fills tier k+1 from group 0's stage k. The blocks must stay in ascending order,
            ' because each relies on the next one to replace its tier k+1 entry.
            If BPAnzahl_Freigeschalteter_Rabattgruppen >= 2 Then
                ' Tier 2 gross uses the stage 1 price when Rab0__Mge is above 1, otherwise the
                ' stage 2 price. Example: Rab2__Pr 40, IklStKz true and Rab0__Mge 1 give 40
                ' unchanged.
                StaffelText = "IF(ARTIKEL.Vk" & VkpGruppe & "__RabKz=False,0,"
                StaffelText = StaffelText & "IF(VAL(ARTIKEL.Vk" & VkpGruppe & "__Rab0__Mge)>1, "
                StaffelText = StaffelText & "IF(ARTIKEL.VK" & VkpGruppe & "__IklStKz=true,NULLSAFE(ARTIKEL.VK" & VkpGruppe & "__Rab1__Pr),NULLSAFE(ARTIKEL.VK" & VkpGruppe & "__Rab1__Pr) * ((100+NULLSAFE(ARTIKEL_STSCHL_MANDANT_UST.Sz))/100)),"
                StaffelText = StaffelText & "IF(ARTIKEL.VK" & VkpGruppe & "__IklStKz=true,NULLSAFE(ARTIKEL.VK" & VkpGruppe & "__Rab2__Pr),NULLSAFE(ARTIKEL.VK" & VkpGruppe & "__Rab2__Pr) * ((100+NULLSAFE(ARTIKEL_STSCHL_MANDANT_UST.Sz))/100))"
                StaffelText = StaffelText & "))"
                TxtStaffelpreisbrutto2.Text = StaffelText
                ' Net tier 2 from the same stage choice. Example: Rab2__Pr 40 with IklStKz true
                ' and Sz 19 gives 40 / 1.19, about 33.61.
                StaffelText = "IF(ARTIKEL.Vk" & VkpGruppe & "__RabKz=False,0,"
                StaffelText = StaffelText & "IF(VAL(ARTIKEL.Vk" & VkpGruppe & "__Rab0__Mge)>1, "
                StaffelText = StaffelText & "IF(ARTIKEL.VK" & VkpGruppe & "__IklStKz=false,NULLSAFE(ARTIKEL.VK" & VkpGruppe & "__Rab1__Pr),NULLSAFE(ARTIKEL.VK" & VkpGruppe & "__Rab1__Pr) / ((100+NULLSAFE(ARTIKEL_STSCHL_MANDANT_UST.Sz))/100)),"
                StaffelText = StaffelText & "IF(ARTIKEL.VK" & VkpGruppe & "__IklStKz=false,NULLSAFE(ARTIKEL.VK" & VkpGruppe & "__Rab2__Pr),NULLSAFE(ARTIKEL.VK" & VkpGruppe & "__Rab2__Pr) / ((100+NULLSAFE(ARTIKEL_STSCHL_MANDANT_UST.Sz))/100))"
                StaffelText = StaffelText & "))"
                TxtStaffelpreisnetto2.Text = StaffelText

                'Rabattgruppe 2 (Staffel 2 gültig ab 3)
                StaffelText = "If (ARTIKEL.Vk0__RabKz = False, 0, If(Val(ARTIKEL.Vk0__Rab0__Mge) > 1, If(ARTIKEL.VK0__IklStKz = True, NULLSAFE(ARTIKEL.VK0__Rab2__Pr), NULLSAFE(ARTIKEL.VK0__Rab2__Pr) * ((100 + NULLSAFE(ARTIKEL_STSCHL_MANDANT_UST.Sz)) / 100)), If(ARTIKEL.VK0__IklStKz = True, NULLSAFE(ARTIKEL.VK0__Rab2__Pr), NULLSAFE(ARTIKEL.VK0__Rab2__Pr) * ((100 + NULLSAFE(ARTIKEL_STSCHL_MANDANT_UST.Sz)) / 100)))) "
                ' Tier 3 from group 0's stage 2 price. It is final only for exactly two groups.
                TxtStaffelpreisbrutto3.Text = StaffelText
                StaffelText = "If (ARTIKEL.Vk0__RabKz = False, 0, If(Val(ARTIKEL.Vk0__Rab0__Mge) > 1, If(ARTIKEL.VK0__IklStKz = false, NULLSAFE(ARTIKEL.VK0__Rab2__Pr), NULLSAFE(ARTIKEL.VK0__Rab2__Pr) / ((100 + NULLSAFE(ARTIKEL_STSCHL_MANDANT_UST.Sz)) / 100)), If(ARTIKEL.VK0__IklStKz = false, NULLSAFE(ARTIKEL.VK0__Rab2__Pr), NULLSAFE(ARTIKEL.VK0__Rab2__Pr) / ((100 + NULLSAFE(ARTIKEL_STSCHL_MANDANT_UST.Sz)) / 100)))) "
                TxtStaffelpreisnetto3.Text = StaffelText

            End If

            ' Tier 3 for the chosen group uses the stage 2 or stage 3 price, converted by IklStKz
            ' and Sz.
            If BPAnzahl_Freigeschalteter_Rabattgruppen >= 3 Then
                StaffelText = "IF(ARTIKEL.Vk" & VkpGruppe & "__RabKz=False,0,"
                StaffelText = StaffelText & "IF(VAL(ARTIKEL.Vk" & VkpGruppe & "__Rab0__Mge)>1, "
                StaffelText = StaffelText & "IF(ARTIKEL.VK" & VkpGruppe & "__IklStKz=true,NULLSAFE(ARTIKEL.VK" & VkpGruppe & "__Rab2__Pr),NULLSAFE(ARTIKEL.VK" & VkpGruppe & "__Rab2__Pr) * ((100+NULLSAFE(ARTIKEL_STSCHL_MANDANT_UST.Sz))/100)),"
                StaffelText = StaffelText & "IF(ARTIKEL.VK" & VkpGruppe & "__IklStKz=true,NULLSAFE(ARTIKEL.VK" & VkpGruppe & "__Rab3__Pr),NULLSAFE(ARTIKEL.VK" & VkpGruppe & "__Rab3__Pr) * ((100+NULLSAFE(ARTIKEL_STSCHL_MANDANT_UST.Sz))/100))"
                StaffelText = StaffelText & "))"
                TxtStaffelpreisbrutto3.Text = StaffelText

                StaffelText = "IF(ARTIKEL.Vk" & VkpGruppe & "__RabKz=False,0,"
                StaffelText = StaffelText & "IF(VAL(ARTIKEL.Vk" & VkpGruppe & "__Rab0__Mge)>1, "
                StaffelText = StaffelText & "IF(ARTIKEL.VK" & VkpGruppe & "__IklStKz=false,NULLSAFE(ARTIKEL.VK" & VkpGruppe & "__Rab2__Pr),NULLSAFE(ARTIKEL.VK" & VkpGruppe & "__Rab2__Pr) / ((100+NULLSAFE(ARTIKEL_STSCHL_MANDANT_UST.Sz))/100)),"
                StaffelText = StaffelText & "IF(ARTIKEL.VK" & VkpGruppe & "__IklStKz=false,NULLSAFE(ARTIKEL.VK" & VkpGruppe & "__Rab3__Pr),NULLSAFE(ARTIKEL.VK" & VkpGruppe & "__Rab3__Pr) / ((100+NULLSAFE(ARTIKEL_STSCHL_MANDANT_UST.Sz))/100))"
                StaffelText = StaffelText & "))"
                TxtStaffelpreisnetto3.Text = StaffelText

                'Ab Menge von 0 - zieht 3
                StaffelText = "If (ARTIKEL.Vk0__RabKz = False, 0, If(Val(ARTIKEL.Vk0__Rab0__Mge) > 1, If(ARTIKEL.VK0__IklStKz = True, NULLSAFE(ARTIKEL.VK0__Rab3__Pr), NULLSAFE(ARTIKEL.VK0__Rab3__Pr) * ((100 + NULLSAFE(ARTIKEL_STSCHL_MANDANT_UST.Sz)) / 100)), If(ARTIKEL.VK0__IklStKz = True, NULLSAFE(ARTIKEL.VK0__Rab3__Pr), NULLSAFE(ARTIKEL.VK0__Rab3__Pr) * ((100 + NULLSAFE(ARTIKEL_STSCHL_MANDANT_UST.Sz)) / 100)))) "
                ' Tier 4 from group 0's stage 3 price. It is final only for exactly three groups.
                TxtStaffelpreisbrutto4.Text = StaffelText
                StaffelText = "If (ARTIKEL.Vk0__RabKz = False, 0, If(Val(ARTIKEL.Vk0__Rab0__Mge) > 1, If(ARTIKEL.VK0__IklStKz = false, NULLSAFE(ARTIKEL.VK0__Rab3__Pr), NULLSAFE(ARTIKEL.VK0__Rab3__Pr) / ((100 + NULLSAFE(ARTIKEL_STSCHL_MANDANT_UST.Sz)) / 100)), If(ARTIKEL.VK0__IklStKz = false, NULLSAFE(ARTIKEL.VK0__Rab3__Pr), NULLSAFE(ARTIKEL.VK0__Rab3__Pr) / ((100 + NULLSAFE(ARTIKEL_STSCHL_MANDANT_UST.Sz)) / 100)))) "
                TxtStaffelpreisnetto4.Text = StaffelText

            End If

            ' Tier 4 for the chosen group uses the stage 3 or stage 4 price.
            If BPAnzahl_Freigeschalteter_Rabattgruppen >= 4 Then
                StaffelText = "IF(ARTIKEL.Vk" & VkpGruppe & "__RabKz=False,0,"
                StaffelText = StaffelText & "IF(VAL(ARTIKEL.Vk" & VkpGruppe & "__Rab0__Mge)>1, "
                StaffelText = StaffelText & "IF(ARTIKEL.VK" & VkpGruppe & "__IklStKz=true,NULLSAFE(ARTIKEL.VK" & VkpGruppe & "__Rab3__Pr),NULLSAFE(ARTIKEL.VK" & VkpGruppe & "__Rab3__Pr) * ((100+NULLSAFE(ARTIKEL_STSCHL_MANDANT_UST.Sz))/100)),"
                StaffelText = StaffelText & "IF(ARTIKEL.VK" & VkpGruppe & "__IklStKz=true,NULLSAFE(ARTIKEL.VK" & VkpGruppe & "__Rab4__Pr),NULLSAFE(ARTIKEL.VK" & VkpGruppe & "__Rab4__Pr) * ((100+NULLSAFE(ARTIKEL_STSCHL_MANDANT_UST.Sz))/100))"
                StaffelText = StaffelText & "))"
                TxtStaffelpreisbrutto4.Text = StaffelText

                StaffelText = "IF(ARTIKEL.Vk" & VkpGruppe & "__RabKz=False,0,"
                StaffelText = StaffelText & "IF(VAL(ARTIKEL.Vk" & VkpGruppe & "__Rab0__Mge)>1, "
                StaffelText = StaffelText & "IF(ARTIKEL.VK" & VkpGruppe & "__IklStKz=false,NULLSAFE(ARTIKEL.VK" & VkpGruppe & "__Rab3__Pr),NULLSAFE(ARTIKEL.VK" & VkpGruppe & "__Rab3__Pr) / ((100+NULLSAFE(ARTIKEL_STSCHL_MANDANT_UST.Sz))/100)),"
                StaffelText = StaffelText & "IF(ARTIKEL.VK" & VkpGruppe & "__IklStKz=false,NULLSAFE(ARTIKEL.VK" & VkpGruppe & "__Rab4__Pr),NULLSAFE(ARTIKEL.VK" & VkpGruppe & "__Rab4__Pr) / ((100+NULLSAFE(ARTIKEL_STSCHL_MANDANT_UST.Sz))/100))"
                StaffelText = StaffelText & "))"
                TxtStaffelpreisnetto4.Text = StaffelText

                'Ab Menge von 0 - zieht 4
                StaffelText = "If (ARTIKEL.Vk0__RabKz = False, 0, If(Val(ARTIKEL.Vk0__Rab0__Mge) > 1, If(ARTIKEL.VK0__IklStKz = True, NULLSAFE(ARTIKEL.VK0__Rab4__Pr), NULLSAFE(ARTIKEL.VK0__Rab4__Pr) * ((100 + NULLSAFE(ARTIKEL_STSCHL_MANDANT_UST.Sz)) / 100)), If(ARTIKEL.VK0__IklStKz = True, NULLSAFE(ARTIKEL.VK0__Rab4__Pr), NULLSAFE(ARTIKEL.VK0__Rab4__Pr) * ((100 + NULLSAFE(ARTIKEL_STSCHL_MANDANT_UST.Sz)) / 100)))) "
                ' Tier 5 from group 0's stage 4 price. It is final only for exactly four groups.
                TxtStaffelpreisbrutto5.Text = StaffelText
                StaffelText = "If (ARTIKEL.Vk0__RabKz = False, 0, If(Val(ARTIKEL.Vk0__Rab0__Mge) > 1, If(ARTIKEL.VK0__IklStKz = false, NULLSAFE(ARTIKEL.VK0__Rab4__Pr), NULLSAFE(ARTIKEL.VK0__Rab4__Pr) / ((100 + NULLSAFE(ARTIKEL_STSCHL_MANDANT_UST.Sz)) / 100)), If(ARTIKEL.VK0__IklStKz = false, NULLSAFE(ARTIKEL.VK0__Rab4__Pr), NULLSAFE(ARTIKEL.VK0__Rab4__Pr) / ((100 + NULLSAFE(ARTIKEL_STSCHL_MANDANT_UST.Sz)) / 100)))) "
                TxtStaffelpreisnetto5.Text = StaffelText

            End If

            ' Tier 5 for the chosen group uses the stage 4 or stage 5 price.
            If BPAnzahl_Freigeschalteter_Rabattgruppen >= 5 Then
                StaffelText = "IF(ARTIKEL.Vk" & VkpGruppe & "__RabKz=False,0,"
                StaffelText = StaffelText & "IF(VAL(ARTIKEL.Vk" & VkpGruppe & "__Rab0__Mge)>1, "
                StaffelText = StaffelText & "IF(ARTIKEL.VK" & VkpGruppe & "__IklStKz=true,NULLSAFE(ARTIKEL.VK" & VkpGruppe & "__Rab4__Pr),NULLSAFE(ARTIKEL.VK" & VkpGruppe & "__Rab4__Pr) * ((100+NULLSAFE(ARTIKEL_STSCHL_MANDANT_UST.Sz))/100)),"
                StaffelText = StaffelText & "IF(ARTIKEL.VK" & VkpGruppe & "__IklStKz=true,NULLSAFE(ARTIKEL.VK" & VkpGruppe & "__Rab5__Pr),NULLSAFE(ARTIKEL.VK" & VkpGruppe & "__Rab5__Pr) * ((100+NULLSAFE(ARTIKEL_STSCHL_MANDANT_UST.Sz))/100))"
                StaffelText = StaffelText & "))"
                TxtStaffelpreisbrutto5.Text = StaffelText

                StaffelText = "IF(ARTIKEL.Vk" & VkpGruppe & "__RabKz=False,0,"
                StaffelText = StaffelText & "IF(VAL(ARTIKEL.Vk" & VkpGruppe & "__Rab0__Mge)>1, "
                StaffelText = StaffelText & "IF(ARTIKEL.VK" & VkpGruppe & "__IklStKz=false,NULLSAFE(ARTIKEL.VK" & VkpGruppe & "__Rab4__Pr),NULLSAFE(ARTIKEL.VK" & VkpGruppe & "__Rab4__Pr) / ((100+NULLSAFE(ARTIKEL_STSCHL_MANDANT_UST.Sz))/100)),"
                StaffelText = StaffelText & "IF(ARTIKEL.VK" & VkpGruppe & "__IklStKz=false,NULLSAFE(ARTIKEL.VK" & VkpGruppe & "__Rab5__Pr),NULLSAFE(ARTIKEL.VK" & VkpGruppe & "__Rab5__Pr) / ((100+NULLSAFE(ARTIKEL_STSCHL_MANDANT_UST.Sz))/100))"
                StaffelText = StaffelText & "))"
                TxtStaffelpreisnetto5.Text = StaffelText

                'Ab Menge von 0 - zieht 5
                StaffelText = "If (ARTIKEL.Vk0__RabKz = False, 0, If(Val(ARTIKEL.Vk0__Rab0__Mge) > 1, If(ARTIKEL.VK0__IklStKz = True, NULLSAFE(ARTIKEL.VK0__Rab5__Pr), NULLSAFE(ARTIKEL.VK0__Rab5__Pr) * ((100 + NULLSAFE(ARTIKEL_STSCHL_MANDANT_UST.Sz)) / 100)), If(ARTIKEL.VK0__IklStKz = True, NULLSAFE(ARTIKEL.VK0__Rab5__Pr), NULLSAFE(ARTIKEL.VK0__Rab5__Pr) * ((100 + NULLSAFE(ARTIKEL_STSCHL_MANDANT_UST.Sz)) / 100)))) "
                ' Tier 6 from group 0's stage 5 price. It is final only for exactly five groups.
                TxtStaffelpreisbrutto6.Text = StaffelText
                StaffelText = "If (ARTIKEL.Vk0__RabKz = False, 0, If(Val(ARTIKEL.Vk0__Rab0__Mge) > 1, If(ARTIKEL.VK0__IklStKz = false, NULLSAFE(ARTIKEL.VK0__Rab5__Pr), NULLSAFE(ARTIKEL.VK0__Rab5__Pr) / ((100 + NULLSAFE(ARTIKEL_STSCHL_MANDANT_UST.Sz)) / 100)), If(ARTIKEL.VK0__IklStKz = false, NULLSAFE(ARTIKEL.VK0__Rab5__Pr), NULLSAFE(ARTIKEL.VK0__Rab5__Pr) / ((100 + NULLSAFE(ARTIKEL_STSCHL_MANDANT_UST.Sz)) / 100)))) "
                TxtStaffelpreisnetto6.Text = StaffelText

            End If

            ' Tier 6 for the chosen group uses the stage 5 or stage 6 price.
            If BPAnzahl_Freigeschalteter_Rabattgruppen >= 6 Then
                StaffelText = "IF(ARTIKEL.Vk" & VkpGruppe & "__RabKz=False,0,"
                StaffelText = StaffelText & "IF(VAL(ARTIKEL.Vk" & VkpGruppe & "__Rab0__Mge)>1, "
                StaffelText = StaffelText & "IF(ARTIKEL.VK" & VkpGruppe & "__IklStKz=true,NULLSAFE(ARTIKEL.VK" & VkpGruppe & "__Rab5__Pr),NULLSAFE(ARTIKEL.VK" & VkpGruppe & "__Rab5__Pr) * ((100+NULLSAFE(ARTIKEL_STSCHL_MANDANT_UST.Sz))/100)),"
                StaffelText = StaffelText & "IF(ARTIKEL.VK" & VkpGruppe & "__IklStKz=true,NULLSAFE(ARTIKEL.VK" & VkpGruppe & "__Rab6__Pr),NULLSAFE(ARTIKEL.VK" & VkpGruppe & "__Rab6__Pr) * ((100+NULLSAFE(ARTIKEL_STSCHL_MANDANT_UST.Sz))/100))"
                StaffelText = StaffelText & "))"
                TxtStaffelpreisbrutto6.Text = StaffelText

                StaffelText = "IF(ARTIKEL.Vk" & VkpGruppe & "__RabKz=False,0,"
                StaffelText = StaffelText & "IF(VAL(ARTIKEL.Vk" & VkpGruppe & "__Rab0__Mge)>1, "
                StaffelText = StaffelText & "IF(ARTIKEL.VK" & VkpGruppe & "__IklStKz=false,NULLSAFE(ARTIKEL.VK" & VkpGruppe & "__Rab5__Pr),NULLSAFE(ARTIKEL.VK" & VkpGruppe & "__Rab5__Pr) / ((100+NULLSAFE(ARTIKEL_STSCHL_MANDANT_UST.Sz))/100)),"
                StaffelText = StaffelText & "IF(ARTIKEL.VK" & VkpGruppe & "__IklStKz=false,NULLSAFE(ARTIKEL.VK" & VkpGruppe & "__Rab6__Pr),NULLSAFE(ARTIKEL.VK" & VkpGruppe & "__Rab6__Pr) / ((100+NULLSAFE(ARTIKEL_STSCHL_MANDANT_UST.Sz))/100))"
                StaffelText = StaffelText & "))"
                TxtStaffelpreisnetto6.Text = StaffelText

                'Ab Menge von 0 - zieht 6
                StaffelText = "If (ARTIKEL.Vk0__RabKz = False, 0, If(Val(ARTIKEL.Vk0__Rab0__Mge) > 1, If(ARTIKEL.VK0__IklStKz = True, NULLSAFE(ARTIKEL.VK0__Rab6__Pr), NULLSAFE(ARTIKEL.VK0__Rab6__Pr) * ((100 + NULLSAFE(ARTIKEL_STSCHL_MANDANT_UST.Sz)) / 100)), If(ARTIKEL.VK0__IklStKz = True, NULLSAFE(ARTIKEL.VK0__Rab6__Pr), NULLSAFE(ARTIKEL.VK0__Rab6__Pr) * ((100 + NULLSAFE(ARTIKEL_STSCHL_MANDANT_UST.Sz)) / 100)))) "
                ' Tier 7 from group 0's stage 6 price. It is final only for exactly six groups.
                TxtStaffelpreisbrutto7.Text = StaffelText
                StaffelText = "If (ARTIKEL.Vk0__RabKz = False, 0, If(Val(ARTIKEL.Vk0__Rab0__Mge) > 1, If(ARTIKEL.VK0__IklStKz = false, NULLSAFE(ARTIKEL.VK0__Rab6__Pr), NULLSAFE(ARTIKEL.VK0__Rab6__Pr) / ((100 + NULLSAFE(ARTIKEL_STSCHL_MANDANT_UST.Sz)) / 100)), If(ARTIKEL.VK0__IklStKz = false, NULLSAFE(ARTIKEL.VK0__Rab6__Pr), NULLSAFE(ARTIKEL.VK0__Rab6__Pr) / ((100 + NULLSAFE(ARTIKEL_STSCHL_MANDANT_UST.Sz)) / 100)))) "
                TxtStaffelpreisnetto7.Text = StaffelText

            End If

            ' Tier 7 for the chosen group uses the stage 6 or stage 7 price.
            If BPAnzahl_Freigeschalteter_Rabattgruppen >= 7 Then
                StaffelText = "IF(ARTIKEL.Vk" & VkpGruppe & "__RabKz=False,0,"
                StaffelText = StaffelText & "IF(VAL(ARTIKEL.Vk" & VkpGruppe & "__Rab0__Mge)>1, "
                StaffelText = StaffelText & "IF(ARTIKEL.VK" & VkpGruppe & "__IklStKz=true,NULLSAFE(ARTIKEL.VK" & VkpGruppe & "__Rab6__Pr),NULLSAFE(ARTIKEL.VK" & VkpGruppe & "__Rab6__Pr) * ((100+NULLSAFE(ARTIKEL_STSCHL_MANDANT_UST.Sz))/100)),"
                StaffelText = StaffelText & "IF(ARTIKEL.VK" & VkpGruppe & "__IklStKz=true,NULLSAFE(ARTIKEL.VK" & VkpGruppe & "__Rab7__Pr),NULLSAFE(ARTIKEL.VK" & VkpGruppe & "__Rab7__Pr) * ((100+NULLSAFE(ARTIKEL_STSCHL_MANDANT_UST.Sz))/100))"
                StaffelText = StaffelText & "))"
                TxtStaffelpreisbrutto7.Text = StaffelText

                StaffelText = "IF(ARTIKEL.Vk" & VkpGruppe & "__RabKz=False,0,"
                StaffelText = StaffelText & "IF(VAL(ARTIKEL.Vk" & VkpGruppe & "__Rab0__Mge)>1, "
                StaffelText = StaffelText & "IF(ARTIKEL.VK" & VkpGruppe & "__IklStKz=false,NULLSAFE(ARTIKEL.VK" & VkpGruppe & "__Rab6__Pr),NULLSAFE(ARTIKEL.VK" & VkpGruppe & "__Rab6__Pr) / ((100+NULLSAFE(ARTIKEL_STSCHL_MANDANT_UST.Sz))/100)),"
                StaffelText = StaffelText & "IF(ARTIKEL.VK" & VkpGruppe & "__IklStKz=false,NULLSAFE(ARTIKEL.VK" & VkpGruppe & "__Rab7__Pr),NULLSAFE(ARTIKEL.VK" & VkpGruppe & "__Rab7__Pr) / ((100+NULLSAFE(ARTIKEL_STSCHL_MANDANT_UST.Sz))/100))"
                StaffelText = StaffelText & "))"
                TxtStaffelpreisnetto7.Text = StaffelText

                'Ab Menge von 0 - zieht 7
                StaffelText = "If (ARTIKEL.Vk0__RabKz = False, 0, If(Val(ARTIKEL.Vk0__Rab0__Mge) > 1, If(ARTIKEL.VK0__IklStKz = True, NULLSAFE(ARTIKEL.VK0__Rab7__Pr), NULLSAFE(ARTIKEL.VK0__Rab7__Pr) * ((100 + NULLSAFE(ARTIKEL_STSCHL_MANDANT_UST.Sz)) / 100)), If(ARTIKEL.VK0__IklStKz = True, NULLSAFE(ARTIKEL.VK0__Rab7__Pr), NULLSAFE(ARTIKEL.VK0__Rab7__Pr) * ((100 + NULLSAFE(ARTIKEL_STSCHL_MANDANT_UST.Sz)) / 100)))) "
                ' Tier 8 from group 0's stage 7 price. It is final only for exactly seven groups.
                TxtStaffelpreisbrutto8.Text = StaffelText
                StaffelText = "If (ARTIKEL.Vk0__RabKz = False, 0, If(Val(ARTIKEL.Vk0__Rab0__Mge) > 1, If(ARTIKEL.VK0__IklStKz = false, NULLSAFE(ARTIKEL.VK0__Rab7__Pr), NULLSAFE(ARTIKEL.VK0__Rab7__Pr) / ((100 + NULLSAFE(ARTIKEL_STSCHL_MANDANT_UST.Sz)) / 100)), If(ARTIKEL.VK0__IklStKz = false, NULLSAFE(ARTIKEL.VK0__Rab7__Pr), NULLSAFE(ARTIKEL.VK0__Rab7__Pr) / ((100 + NULLSAFE(ARTIKEL_STSCHL_MANDANT_UST.Sz)) / 100)))) "
                TxtStaffelpreisnetto8.Text = StaffelText

            End If

            ' Tier 8 for the chosen group uses the stage 7 or stage 8 price.
            If BPAnzahl_Freigeschalteter_Rabattgruppen >= 8 Then
                StaffelText = "IF(ARTIKEL.Vk" & VkpGruppe & "__RabKz=False,0,"
                StaffelText = StaffelText & "IF(VAL(ARTIKEL.Vk" & VkpGruppe & "__Rab0__Mge)>1, "
                StaffelText = StaffelText & "IF(ARTIKEL.VK" & VkpGruppe & "__IklStKz=true,NULLSAFE(ARTIKEL.VK" & VkpGruppe & "__Rab7__Pr),NULLSAFE(ARTIKEL.VK" & VkpGruppe & "__Rab7__Pr) * ((100+NULLSAFE(ARTIKEL_STSCHL_MANDANT_UST.Sz))/100)),"
                StaffelText = StaffelText & "IF(ARTIKEL.VK" & VkpGruppe & "__IklStKz=true,NULLSAFE(ARTIKEL.VK" & VkpGruppe & "__Rab8__Pr),NULLSAFE(ARTIKEL.VK" & VkpGruppe & "__Rab8__Pr) * ((100+NULLSAFE(ARTIKEL_STSCHL_MANDANT_UST.Sz))/100))"
                StaffelText = StaffelText & "))"
                TxtStaffelpreisbrutto8.Text = StaffelText

                StaffelText = "IF(ARTIKEL.Vk" & VkpGruppe & "__RabKz=False,0,"
                StaffelText = StaffelText & "IF(VAL(ARTIKEL.Vk" & VkpGruppe & "__Rab0__Mge)>1, "
                StaffelText = StaffelText & "IF(ARTIKEL.VK" & VkpGruppe & "__IklStKz=false,NULLSAFE(ARTIKEL.VK" & VkpGruppe & "__Rab7__Pr),NULLSAFE(ARTIKEL.VK" & VkpGruppe & "__Rab7__Pr) / ((100+NULLSAFE(ARTIKEL_STSCHL_MANDANT_UST.Sz))/100)),"
                StaffelText = StaffelText & "IF(ARTIKEL.VK" & VkpGruppe & "__IklStKz=false,NULLSAFE(ARTIKEL.VK" & VkpGruppe & "__Rab8__Pr),NULLSAFE(ARTIKEL.VK" & VkpGruppe & "__Rab8__Pr) / ((100+NULLSAFE(ARTIKEL_STSCHL_MANDANT_UST.Sz))/100))"
                StaffelText = StaffelText & "))"
                TxtStaffelpreisnetto8.Text = StaffelText

                'Ab Menge von 0 - zieht 8
                StaffelText = "If (ARTIKEL.Vk0__RabKz = False, 0, If(Val(ARTIKEL.Vk0__Rab0__Mge) > 1, If(ARTIKEL.VK0__IklStKz = True, NULLSAFE(ARTIKEL.VK0__Rab8__Pr), NULLSAFE(ARTIKEL.VK0__Rab8__Pr) * ((100 + NULLSAFE(ARTIKEL_STSCHL_MANDANT_UST.Sz)) / 100)), If(ARTIKEL.VK0__IklStKz = True, NULLSAFE(ARTIKEL.VK0__Rab8__Pr), NULLSAFE(ARTIKEL.VK0__Rab8__Pr) * ((100 + NULLSAFE(ARTIKEL_STSCHL_MANDANT_UST.Sz)) / 100)))) "
                ' Tier 9 from group 0's stage 8 price. It stays only when exactly eight groups are
                ' enabled, since the block below replaces it for more.
                TxtStaffelpreisbrutto9.Text = StaffelText
                StaffelText = "If (ARTIKEL.Vk0__RabKz = False, 0, If(Val(ARTIKEL.Vk0__Rab0__Mge) > 1, If(ARTIKEL.VK0__IklStKz = false, NULLSAFE(ARTIKEL.VK0__Rab8__Pr), NULLSAFE(ARTIKEL.VK0__Rab8__Pr) / ((100 + NULLSAFE(ARTIKEL_STSCHL_MANDANT_UST.Sz)) / 100)), If(ARTIKEL.VK0__IklStKz = false, NULLSAFE(ARTIKEL.VK0__Rab8__Pr), NULLSAFE(ARTIKEL.VK0__Rab8__Pr) / ((100 + NULLSAFE(ARTIKEL_STSCHL_MANDANT_UST.Sz)) / 100)))) "
                TxtStaffelpreisnetto9.Text = StaffelText

            End If

            ' Runs only for more than eight groups and replaces tier 9 set by the block above. Both
            ' fields get the chosen group's stages 8 and 9.
            If BPAnzahl_Freigeschalteter_Rabattgruppen > 8 Then
                ' Stage price Rab9__Pr is read only here. Example: Rab0__Mge 1, Rab9__Pr 30 and
                ' IklStKz true give a gross tier 9 of 30.
                StaffelText = "IF(ARTIKEL.Vk" & VkpGruppe & "__RabKz=False,0,"
                StaffelText = StaffelText & "IF(VAL(ARTIKEL.Vk" & VkpGruppe & "__Rab0__Mge)>1, "
                StaffelText = StaffelText & "IF(ARTIKEL.VK" & VkpGruppe & "__IklStKz=true,NULLSAFE(ARTIKEL.VK" & VkpGruppe & "__Rab8__Pr),NULLSAFE(ARTIKEL.VK" & VkpGruppe & "__Rab8__Pr) * ((100+NULLSAFE(ARTIKEL_STSCHL_MANDANT_UST.Sz))/100)),"
                StaffelText = StaffelText & "IF(ARTIKEL.VK" & VkpGruppe & "__IklStKz=true,NULLSAFE(ARTIKEL.VK" & VkpGruppe & "__Rab9__Pr),NULLSAFE(ARTIKEL.VK" & VkpGruppe & "__Rab9__Pr) * ((100+NULLSAFE(ARTIKEL_STSCHL_MANDANT_UST.Sz))/100))"
                StaffelText = StaffelText & "))"
                TxtStaffelpreisbrutto9.Text = StaffelText

                ' Net tier 9 with the same inputs: 30 / ((100 + 19) / 100), about 25.21 for Sz 19.
                StaffelText = "IF(ARTIKEL.Vk" & VkpGruppe & "__RabKz=False,0,"
                StaffelText = StaffelText & "IF(VAL(ARTIKEL.Vk" & VkpGruppe & "__Rab0__Mge)>1, "
                StaffelText = StaffelText & "IF(ARTIKEL.VK" & VkpGruppe & "__IklStKz=false,NULLSAFE(ARTIKEL.VK" & VkpGruppe & "__Rab8__Pr),NULLSAFE(ARTIKEL.VK" & VkpGruppe & "__Rab8__Pr) / ((100+NULLSAFE(ARTIKEL_STSCHL_MANDANT_UST.Sz))/100)),"
                StaffelText = StaffelText & "IF(ARTIKEL.VK" & VkpGruppe & "__IklStKz=false,NULLSAFE(ARTIKEL.VK" & VkpGruppe & "__Rab9__Pr),NULLSAFE(ARTIKEL.VK" & VkpGruppe & "__Rab9__Pr) / ((100+NULLSAFE(ARTIKEL_STSCHL_MANDANT_UST.Sz))/100))"
                StaffelText = StaffelText & "))"
                TxtStaffelpreisnetto9.Text = StaffelText

            End If

        End If

        'Haken bei übertragen setzen
        ChkLinked0.Checked = True
        ' Together with ChkLinked0 above, all ten tiers are marked in both modes, including tiers
        ' left blank. With three groups in percent mode, for example, tiers 5 to 9 are checked
        ' even though their price fields are empty.
        ChkLinked1.Checked = True
        ChkLinked2.Checked = True
        ChkLinked3.Checked = True
        ChkLinked4.Checked = True
        ChkLinked5.Checked = True
        ChkLinked6.Checked = True
        ChkLinked7.Checked = True
        ChkLinked8.Checked = True
        ChkLinked9.Checked = True

        ' Re-enables the fields disabled before the fill. Any new early exit placed between the
        ' disable and this line needs its own ToggleTextfelder(True) call.
        ToggleTextfelder(True)

    End Sub

End Class
