' Stand-in for the List & Label 19 formula dialog: a plain window with a text box for the
' formula, the list of variables and fields (double-click inserts a name, selecting one shows
' its help text from the VariableHelpText event) and a line with the current result or error.

Namespace combit.ListLabel19

    Friend Class FormelDialog
        Inherits Form

        Private ReadOnly ll As ListLabel
        Private ReadOnly txtFormel As New TextBox With {.Multiline = True, .AcceptsReturn = True, .ScrollBars = ScrollBars.Both, .Dock = DockStyle.Fill}
        Private ReadOnly lstNamen As New ListBox With {.Dock = DockStyle.Right, .Width = 240}
        Private ReadOnly lblHinweis As New Label With {.Dock = DockStyle.Bottom, .Height = 48}
        Private ReadOnly pnlKnöpfe As New FlowLayoutPanel With {.Dock = DockStyle.Bottom, .Height = 36, .FlowDirection = FlowDirection.RightToLeft}
        Private ReadOnly cmdOK As New Button With {.Text = "OK", .DialogResult = DialogResult.OK}
        Private ReadOnly cmdAbbrechen As New Button With {.Text = "Abbrechen", .DialogResult = DialogResult.Cancel}

        Public Sub New(owner As ListLabel, formel As String, titel As String)
            ll = owner
            Text = titel
            Size = New Size(780, 440)
            StartPosition = FormStartPosition.CenterParent
            txtFormel.Text = formel

            ' The list offers only the names of variables and fields, whereas the List & Label
            ' formula dialog also lists the functions of the formula language.
            Dim namen As List(Of String) = ll.Variables.Names.Concat(ll.Fields.Names).ToList
            If ll.Core.LlGetOption(LlOption.SortVariables) <> 0 Then namen.Sort(StringComparer.OrdinalIgnoreCase)
            lstNamen.Items.AddRange(namen.ToArray)

            pnlKnöpfe.Controls.Add(cmdAbbrechen)
            pnlKnöpfe.Controls.Add(cmdOK)
            Controls.Add(txtFormel)
            Controls.Add(lstNamen)
            Controls.Add(lblHinweis)
            Controls.Add(pnlKnöpfe)
            AcceptButton = Nothing
            CancelButton = cmdAbbrechen

            AddHandler lstNamen.SelectedIndexChanged, Sub() lblHinweis.Text = ll.HilfetextHolen(CStr(lstNamen.SelectedItem))
            AddHandler lstNamen.DoubleClick, Sub()
                                                 If lstNamen.SelectedItem IsNot Nothing Then txtFormel.SelectedText = CStr(lstNamen.SelectedItem)
                                             End Sub
            AddHandler txtFormel.TextChanged, Sub() Prüfen()
            Prüfen()
        End Sub

        Public ReadOnly Property Formel As String
            Get
                Return txtFormel.Text
            End Get
        End Property

        Private Sub Prüfen()
            Try
                lblHinweis.Text = "Ergebnis: " & CStr(ll.EvaluateExpression(txtFormel.Text, True))
                lblHinweis.ForeColor = Color.DarkGreen
            Catch ex As Exception
                lblHinweis.Text = ex.Message
                lblHinweis.ForeColor = Color.DarkRed
            End Try
        End Sub

    End Class

End Namespace
