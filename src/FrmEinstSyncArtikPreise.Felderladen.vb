' Loads the price rule settings form and fills its editors. On Shown, the form reads up to ten
' büro+ articles into the preview combo and loads the currencies and price rules from the shop
' database. It then calls Preisregelprüfung once for every rule and currency pair and lists the
' büro+ sales price groups. The rule list and the currency combo both hold entries of the form
' "text - ID", and Felderladen and the pairing loop cut the ID off after " - ". Felderladen reads
' the Preisregeln row for the selected rule and the currency in ComboWaehrung.Text, which Shown
' sets to the main currency and then locks. PreisregelnAktivieren switches all rule editors on or
' off together.
Imports System.Data.OleDb
Imports ShopConnectFlex6.Shopware.Galerie
Imports CryptSharp
Imports ShopConnectFlex6.Shopify.GraphQL
Partial Public Class FrmEinstSyncArtikPreise
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Zeigt die Felder der angegeben Preisregel an
    ''' </summary>
    Sub Felderladen()

        'applying the selected rule to view in dropdown-screens
        Dim SelectedRule As String

        Dim SelectedRuleID As String
        Dim SQL As String

        Dim ri As DataRow

        Dim SelectedWaehrungID As String

        ' Expects a selected list item, because SelectedItem.ToString is called without a check.
        SelectedRule = LBoxPreisregeln.SelectedItem.ToString()

        ' InStrRev finds the last " - ", so a rule name that itself contains " - " still yields
        ' the right ID. For "AB - 12", InStrRev returns 3, Mid from 5 gives " 12" and Trim gives
        ' "12".
        SelectedRuleID = Mid(SelectedRule, InStrRev(SelectedRule, " - ") + 2).Trim()

        ' InStr finds the first " - " here, which fits the "ISO - HEXID" entries built in Shown.
        ' For "EUR - 12" this gives "12".
        SelectedWaehrungID = Mid(ComboWaehrung.Text, InStr(ComboWaehrung.Text, " - ") + 2).Trim()

        ' If the ID is empty, no fields are touched and only the cursor is reset below.
        If SelectedRuleID <> "" Then

            'Auslesen des angewählten Eintrages

            SQL = "Select * from Preisregeln where Preisregeln.Regelid='" &
                SelectedRuleID.Replace("'", "''") & "' and Preisregeln.WaehrungID='" & SelectedWaehrungID.Replace("'", "''") & "';"

            ' Single quotes are doubled in both IDs before they are embedded in the SQL string.
            ' The row is looked up by rule and currency together, so each currency has its own set
            ' of values for the same rule. The result lands in FBDataset under the table name
            ' "Preisregeln", which the next line reads back.
            Call FBFillDataset("Preisregeln", 27, "", SQL, "", Nothing, Nothing)

            ' With no matching row, the message is shown and every editor keeps the values of the
            ' previously shown rule.
            If FBDataset.Tables("Preisregeln").Rows.Count = 0 Then
                MessageBox.Show("Hier stimmt was nicht - der Eintrag konnte nicht gefunden werden. Bitte schließen Sie das Formular und öffnen es erneut!")
            Else

                ' Only the first row is used, so any further rows with the same rule and currency
                ' are ignored.
                ri = FBDataset.Tables("Preisregeln").Rows(0)

                'Wertezuweisung
                LblID.Text = ri.Item("ID").ToString()

                TxtUsedIdentifiers.Text = ri.Item("UsedIdentifiers").ToString

                ' The first tier always starts at quantity 1 and is locked. A later
                ' PreisregelnAktivieren(True) sets TxtStaffelpreisAb0.Enabled again, so the order
                ' of these calls decides whether the box stays locked.
                TxtStaffelpreisAb0.Text = "1"

                TxtStaffelpreisAb0.Enabled = False

                ' The tiers run from index 0 to 9. Values are copied as text through ToString, so
                ' a DBNull column shows as an empty box. The "from" quantities come from the row
                ' only for tiers 1 to 9.
                TxtStaffelpreisAb1.Text = ri.Item("StaffelpreisAb1").ToString()
                TxtStaffelpreisAb2.Text = ri.Item("StaffelpreisAb2").ToString()
                TxtStaffelpreisAb3.Text = ri.Item("StaffelpreisAb3").ToString()
                TxtStaffelpreisAb4.Text = ri.Item("StaffelpreisAb4").ToString()
                TxtStaffelpreisAb5.Text = ri.Item("StaffelpreisAb5").ToString()
                TxtStaffelpreisAb6.Text = ri.Item("StaffelpreisAb6").ToString()
                TxtStaffelpreisAb7.Text = ri.Item("StaffelpreisAb7").ToString()
                TxtStaffelpreisAb8.Text = ri.Item("StaffelpreisAb8").ToString()
                TxtStaffelpreisAb9.Text = ri.Item("StaffelpreisAb9").ToString()

                TxtStaffelpreisBis0.Text = ri.Item("StaffelPreisBis0").ToString()
                TxtStaffelpreisBis1.Text = ri.Item("StaffelPreisBis1").ToString()
                TxtStaffelpreisBis2.Text = ri.Item("StaffelPreisBis2").ToString()
                TxtStaffelpreisBis3.Text = ri.Item("StaffelPreisBis3").ToString()
                TxtStaffelpreisBis4.Text = ri.Item("StaffelPreisBis4").ToString()
                TxtStaffelpreisBis5.Text = ri.Item("StaffelPreisBis5").ToString()
                TxtStaffelpreisBis6.Text = ri.Item("StaffelPreisBis6").ToString()
                TxtStaffelpreisBis7.Text = ri.Item("StaffelPreisBis7").ToString()
                TxtStaffelpreisBis8.Text = ri.Item("StaffelPreisBis8").ToString()
                TxtStaffelpreisBis9.Text = ri.Item("StaffelPreisBis9").ToString()


                TxtStaffelpreisbrutto0.Text = ri.Item("StaffelpreisBrutto0").ToString()
                TxtStaffelpreisbrutto1.Text = ri.Item("StaffelpreisBrutto1").ToString()
                TxtStaffelpreisbrutto2.Text = ri.Item("StaffelpreisBrutto2").ToString()
                TxtStaffelpreisbrutto3.Text = ri.Item("StaffelpreisBrutto3").ToString()
                TxtStaffelpreisbrutto4.Text = ri.Item("StaffelpreisBrutto4").ToString()
                TxtStaffelpreisbrutto5.Text = ri.Item("StaffelpreisBrutto5").ToString()
                TxtStaffelpreisbrutto6.Text = ri.Item("StaffelpreisBrutto6").ToString()
                TxtStaffelpreisbrutto7.Text = ri.Item("StaffelpreisBrutto7").ToString()
                TxtStaffelpreisbrutto8.Text = ri.Item("StaffelpreisBrutto8").ToString()
                TxtStaffelpreisbrutto9.Text = ri.Item("StaffelpreisBrutto9").ToString()

                TxtStaffelpreisnetto0.Text = ri.Item("Staffelpreisnetto0").ToString()
                TxtStaffelpreisnetto1.Text = ri.Item("Staffelpreisnetto1").ToString()
                TxtStaffelpreisnetto2.Text = ri.Item("Staffelpreisnetto2").ToString()
                TxtStaffelpreisnetto3.Text = ri.Item("Staffelpreisnetto3").ToString()
                TxtStaffelpreisnetto4.Text = ri.Item("Staffelpreisnetto4").ToString()
                TxtStaffelpreisnetto5.Text = ri.Item("Staffelpreisnetto5").ToString()
                TxtStaffelpreisnetto6.Text = ri.Item("Staffelpreisnetto6").ToString()
                TxtStaffelpreisnetto7.Text = ri.Item("Staffelpreisnetto7").ToString()
                TxtStaffelpreisnetto8.Text = ri.Item("Staffelpreisnetto8").ToString()
                TxtStaffelpreisnetto9.Text = ri.Item("Staffelpreisnetto9").ToString()

                TxtUVPbrutto0.Text = ri.Item("UVPBRUTTO0").ToString()
                TxtUVPbrutto1.Text = ri.Item("UVPBRUTTO1").ToString()

                TxtUVPbrutto2.Text = ri.Item("UVPBRUTTO2").ToString()
                TxtUVPbrutto3.Text = ri.Item("UVPBRUTTO3").ToString()
                TxtUVPbrutto4.Text = ri.Item("UVPBRUTTO4").ToString()
                TxtUVPbrutto5.Text = ri.Item("UVPBRUTTO5").ToString()
                TxtUVPbrutto6.Text = ri.Item("UVPBRUTTO6").ToString()
                TxtUVPbrutto7.Text = ri.Item("UVPBRUTTO7").ToString()

                TxtUVPbrutto8.Text = ri.Item("UVPBRUTTO8").ToString()
                TxtUVPbrutto9.Text = ri.Item("UVPBRUTTO9").ToString()

                TxtUVPnetto0.Text = ri.Item("UVPNETTO0").ToString()
                TxtUVPnetto1.Text = ri.Item("UVPNETTO1").ToString()
                TxtUVPnetto2.Text = ri.Item("UVPNETTO2").ToString()
                TxtUVPnetto3.Text = ri.Item("UVPNETTO3").ToString()
                TxtUVPnetto4.Text = ri.Item("UVPNETTO4").ToString()
                TxtUVPnetto5.Text = ri.Item("UVPNETTO5").ToString()
                TxtUVPnetto6.Text = ri.Item("UVPNETTO6").ToString()
                TxtUVPnetto7.Text = ri.Item("UVPNETTO7").ToString()
                TxtUVPnetto8.Text = ri.Item("UVPNETTO8").ToString()
                TxtUVPnetto9.Text = ri.Item("UVPNETTO9").ToString()

                ' A box is ticked only when the stored value is exactly 1. DBNull becomes the
                ' default 0, and any other number such as 2 also leaves the box unticked.
                ChkLinked0.Checked = (IntegerNotDBNull(ri.Item("Linked0"), 0) = 1)
                ChkLinked1.Checked = (IntegerNotDBNull(ri.Item("Linked1"), 0) = 1)
                ChkLinked2.Checked = (IntegerNotDBNull(ri.Item("Linked2"), 0) = 1)
                ChkLinked3.Checked = (IntegerNotDBNull(ri.Item("Linked3"), 0) = 1)
                ChkLinked4.Checked = (IntegerNotDBNull(ri.Item("Linked4"), 0) = 1)
                ChkLinked5.Checked = (IntegerNotDBNull(ri.Item("Linked5"), 0) = 1)
                ChkLinked6.Checked = (IntegerNotDBNull(ri.Item("Linked6"), 0) = 1)
                ChkLinked7.Checked = (IntegerNotDBNull(ri.Item("Linked7"), 0) = 1)
                ChkLinked8.Checked = (IntegerNotDBNull(ri.Item("Linked8"), 0) = 1)
                ChkLinked9.Checked = (IntegerNotDBNull(ri.Item("Linked9"), 0) = 1)

                ChkUVPLinked0.Checked = (IntegerNotDBNull(ri.Item("UVPLinked0"), 0) = 1)
                ChkUVPLinked1.Checked = (IntegerNotDBNull(ri.Item("UVPLinked1"), 0) = 1)
                ChkUVPLinked2.Checked = (IntegerNotDBNull(ri.Item("UVPLinked2"), 0) = 1)
                ChkUVPLinked3.Checked = (IntegerNotDBNull(ri.Item("UVPLinked3"), 0) = 1)
                ChkUVPLinked4.Checked = (IntegerNotDBNull(ri.Item("UVPLinked4"), 0) = 1)
                ChkUVPLinked5.Checked = (IntegerNotDBNull(ri.Item("UVPLinked5"), 0) = 1)
                ChkUVPLinked6.Checked = (IntegerNotDBNull(ri.Item("UVPLinked6"), 0) = 1)
                ChkUVPLinked7.Checked = (IntegerNotDBNull(ri.Item("UVPLinked7"), 0) = 1)
                ChkUVPLinked8.Checked = (IntegerNotDBNull(ri.Item("UVPLinked8"), 0) = 1)
                ChkUVPLinked9.Checked = (IntegerNotDBNull(ri.Item("UVPLinked9"), 0) = 1)

                ' Loads the rule's item condition text, the last value taken from the row.
                TxtPreisregelArtikelbedingung.Text = ri.Item("PreisregelArtikelbedingung").ToString

            End If

        End If

        ' Runs on every path, including an empty ID and a missing row.
        Cursor = Cursors.Default

    End Sub
    ''' <summary>
    ''' Builds all lists in a fixed order: articles, currencies, rules with their rule and currency
    ''' checks, and price groups. It then enables or disables the editors. An empty büro+ article
    ''' table jumps to Weiter and skips every list.
    ''' </summary>
    Private Sub FrmEinstSyncArtikepreise_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        Dim SQL As String
        Dim KontrollId As String
        Dim RuleId As String
        Dim Rowzähler As Integer
        Dim Rulename As String = ""
        Dim Meldung As String
        Dim Currency_Identifier As String

        Dim VorschauDemoArtikelnr As String

        Dim BP_ArtikelDaten As New Object
        ' Only one chunk is read below, so the preview combo receives at most ten articles.
        Dim BP_ReadChunkSize% = 10


        Dim BP_ReadChunkSizeCurrent%
        Dim BP_ArtikelDatenM As System.Array
        Dim BP_FieldRow As Object()

        Dim BP_ArtNr As String
        Dim BP_SuchBeg As String

        Dim CurrencyIsSet As Boolean
        Dim ri As DataRow
        Dim j As Integer

        Dim WaehrungsCode As String

        Dim WaehrungsIDDefault As String

        Dim ri2 As DataRow

        Dim MandantKundengruppeBezeichnung As String

        Dim NeverUsePriceRules As Boolean

        CurrencyIsSet = False

        NeverUsePriceRules = FBGetProgrammParameter("NeverUsePriceRules",
                                                    FBProgramParameterType.BOOLEAN, "APPPARAMETER", Nothing)

        ' Mirrors the stored program parameter in the checkbox. PreisregelnAktivieren reads the
        ' checkbox, not the variable.
        ChkNeverUsePriceRules.Checked = NeverUsePriceRules

        ' Removes any active range so that the record count and the read below cover the whole
        ' article table.
        If BPArtikel.IsRanged() = True Then
            BPArtikel.CancelRange()
        End If

        ' Selects the Nr index and moves to the first record before counting and reading.
        CType(BPArtikel.Indices.Item("Nr"), BpNT.IAutoIndex).Select()
        BPArtikel.First()

        ' With no articles, the user is asked to create one and the code jumps to Weiter. Meldung
        ' is set, so Weiter can log it.
        If BPArtikel.RecordCount = 0 Then
            ' Any exception from the inner check is swallowed, and the code then carries on with
            ' the article read.
            Try
                If BPArtikel.RecordCount = 0 Then
                    Meldung = "Bitte legen Sie im büro+ einen Artikel an - " &
                        "nur so können Sie die Funktionsweise richtig erkennen."

                    MessageBox.Show(Meldung)
                    GoTo Weiter
                End If

            Catch ex As Exception

            End Try
        End If

        'Lesen aller Artikel um eine Auswahl anzubieten -------------------------------------------

        VorschauDemoArtikelnr = StringNOTDBNull(FBGetProgrammParameter("BPVORSCHAUDEMOARTIKELNR",
                    FBProgramParameterType.STRING, "APPPARAMETER", Nothing), "").Trim

        ' The field list has two columns: index 0 is the article number and index 1 is the search
        ' term, which matches the row access in the loop below.
        Dim BP_FieldListRowSuchBeg As Integer = BPArtikel.AcquireFieldList("ArtNr:String,Suchbeg:Text")
        BP_ArtikelDaten = BPArtikel.ReadFieldListValuesChunk(BP_FieldListRowSuchBeg, BP_ReadChunkSize, BP_ReadChunkSizeCurrent)

        ' The out value reports how many rows the chunk returned. Zero leads to the same message
        ' and jump as an empty table.
        If BP_ReadChunkSizeCurrent = 0 Then
            Meldung = "Bitte legen Sie im büro+ einen Artikel an - " &
                   "nur so können Sie die Funktionsweise richtig erkennen."
            MessageBox.Show(Meldung)
            GoTo Weiter
        End If

        BP_ArtikelDatenM = DirectCast(BP_ArtikelDaten, Array)

        ' Each combo entry has the form "ArtNr - Suchbeg", built from the returned array rows.
        For j = 0 To BP_ReadChunkSizeCurrent - 1
            BP_FieldRow = BP_ArtikelDatenM.GetValue(j)
            BP_ArtNr = StringNOTDBNull(BP_FieldRow(0).ToString, "") ' Artikelnummer
            BP_SuchBeg = StringNOTDBNull(BP_FieldRow(1).ToString, "") ' Suchbegriff
            KontrollId = BP_ArtNr & " - " & BP_SuchBeg
            ComboBPVorschauDemoArtikelNr.Items.Add(KontrollId)
        Next

        Try
            ' The stored preview article number is placed as free text. Without one, the first
            ' entry is selected. Errors, such as an empty combo, are swallowed.
            If VorschauDemoArtikelnr <> "" Then
                ComboBPVorschauDemoArtikelNr.Text = VorschauDemoArtikelnr
            Else
                ComboBPVorschauDemoArtikelNr.SelectedIndex = 0
            End If

        Catch ex As Exception

        End Try


        'Währungsliste aufbauen --------------------------------

        WaehrungsIDDefault = FBGetProgrammParameter("HauptwaehrungID",
            FBProgramParameterType.STRING, "APPPARAMETER", Nothing).ToString.ToUpper

        ' Reset before the search for the main currency below.
        CurrencyIsSet = False

        ComboWaehrung.Items.Clear()
        ' The IDs are read as hex text, so they can be compared as strings with the upper-cased
        ' HauptwaehrungID.
        SQL = "Select hex(id) as id ,iso_code from currency;"

        Call MySQLFillDataset("currency", 18, "", SQL, "")

        For Each ri In MySQLDataset.Tables("currency").Rows

            ' Builds entries of the form "ISO - HEXID", both upper case, which is the format that
            ' Felderladen and the pairing loop split.
            Currency_Identifier = ri.Item("iso_code").ToString.ToUpper & " - " & ri.Item("id").ToString.ToUpper
            ComboWaehrung.Items.Add(Currency_Identifier)

        Next

        'Auswahl der Standardwährung



        For j = 0 To ComboWaehrung.Items.Count - 1
            ' A substring test on " - " plus the main currency ID. The first item in query order
            ' that matches is selected, and the loop stops there.
            If ComboWaehrung.Items.Item(j).ToString().Contains(" - " & WaehrungsIDDefault) Then

                ComboWaehrung.SelectedIndex = j
                CurrencyIsSet = True
                Exit For
            End If
        Next

        ' Without a match, the combo keeps no selection, so Felderladen would read an empty or
        ' unrelated currency ID. The problem is only reported and logged.
        If CurrencyIsSet = False Then

            Meldung = "Es konnte keine Standardwährung hinterlegt werden - die muss es aber geben !"
            MessageBox.Show(Meldung)

            'Protokoll
            Protokoll.WriteErrorEntry(Meldung)

        End If

        ' The currency cannot be changed by the user. The two text boxes are hidden by giving them
        ' zero size, while their values stay in the form.
        ComboWaehrung.Enabled = False
        TxtWaehrung.Size = New Size(0, 0)
        TxtUsedIdentifiers.Size = New Size(0, 0)


        'Lesen aller in Shopware angelegten Preisregeln -----------------------------

        LBoxPreisregeln.Items.Clear()

        ' Reads the rules whose module_types column is NULL or contains "price". The ID is
        ' returned as hex text, like the currency IDs.
        SQL = " Select "
        SQL &= " `rule`.`name`,"
        SQL &= "  Hex(`rule`.`id`) As `id`"
        SQL &= " FROM"
        SQL &= " `rule`"
        SQL &= " WHERE"
        SQL &= " `rule`.`module_types` Is NULL Or "
        SQL &= " `rule`.`module_types` Like '%price%';"

        Call MySQLFillDataset("rule", 36, "", SQL, "")

        For Each ri2 In MySQLDataset.Tables("rule").Rows

            ' Currency_Identifier is reused here to build "name - HEXID" entries for the rule
            ' list.
            Currency_Identifier = ri2.Item("name").ToString & " - " & ri2.Item("id").ToString
            LBoxPreisregeln.Items.Add(Currency_Identifier)

        Next

        ' Counts rule and currency pairs. For example, 3 rules and 2 currencies give 6 calls of
        ' Preisregelprüfung.
        Rowzähler = 0

        For Each rulenamesinsert As String In LBoxPreisregeln.Items

            'Name und ID trennen

            Rulename = Strings.Left(rulenamesinsert, InStrRev(rulenamesinsert, " - ")).Trim()
            ' The split uses the last " - ". For "AB - 12", Left up to position 3 gives "AB ",
            ' which is trimmed to "AB" as the name, and Mid from 5 gives "12" as the ID.
            RuleId = Mid(rulenamesinsert, InStrRev(rulenamesinsert, " - ") + 2).Trim()

            For Each currencyentry As String In ComboWaehrung.Items

                ' Takes the hex currency ID after the last " - ". Every currency entry is used,
                ' not only the selected main currency.
                WaehrungsCode = Mid(currencyentry.ToString, InStrRev(currencyentry.ToString, " - ") + 2).Trim()

                ' Called for every pair, so the work grows with rules times currencies.
                Preisregelprüfung(RuleId, Rulename, WaehrungsCode)
                Rowzähler = Rowzähler + 1

            Next

        Next

        'Verkaufsgruppenbezeichnung
        ComboVerkaufspreisgruppe.Items.Clear()

        'First read all price-groups in büro+ - the prices must end up in ShopWare

        Dim Preisgruppe_counter As Integer

        'Lesen aus BP, da die Preisgruppen von Mandanten abhängen
        '21 Beta 2 Bug

        For Preisgruppe_counter = 0 To BPAnzahl_freigeschalteter_Preise

            ' Both tables are set to their first record on each pass before the keyed lookup.
            BPMandant.First()
            BPMandant_AVkBez.First()

            ' Keyed lookup on the Nr index. SetKey opens the key buffer, the group number is
            ' written into Nr, and GotoKey reports whether a record was found.
            CType(BPMandant_AVkBez.Indices.Item("Nr"), BpNT.IAutoIndex).Select()
            BPMandant_AVkBez.SetKey()
            CType(BPMandant_AVkBez.Fields.Item("Nr"), BpNT.IAutoField5).AsInteger = Preisgruppe_counter

            If BPMandant_AVkBez.GotoKey Then

                MandantKundengruppeBezeichnung = StringNOTDBNull(
                    CType(BPMandant_AVkBez.Fields.Item("Bez"), BpNT.IAutoField5).Text, "")
                ' The placeholder text is replaced so that an unnamed group shows a clearer label.
                ' An empty name falls through to the bare number.
                If MandantKundengruppeBezeichnung = "(Nicht angegeben)" Then MandantKundengruppeBezeichnung = "(keine VK Preisbezeichnung angegeben)"
                If MandantKundengruppeBezeichnung <> "" Then
                    ComboVerkaufspreisgruppe.Items.Add(Preisgruppe_counter.ToString & " - " & MandantKundengruppeBezeichnung)

                Else
                    ComboVerkaufspreisgruppe.Items.Add(Preisgruppe_counter.ToString)
                End If


            Else
                ' A group without a record is still listed by its number, so the combo index
                ' always equals the group number.
                ComboVerkaufspreisgruppe.Items.Add(Preisgruppe_counter.ToString)
            End If

        Next

        ' Selects group 0 whenever the loop produced entries.
        If ComboVerkaufspreisgruppe.Items.Count > 0 Then
            ComboVerkaufspreisgruppe.SelectedIndex = 0

        End If


        ' The controls are collected only after every list is filled, just before ToggleTextfelder
        ' is called.
        AlleControls = AllControls(Me)
        ToggleTextfelder(True)

        AddHandler ComboBPVorschauDemoArtikelNr.TextChanged, AddressOf ComboBPVorschauDemoArtikelNr_TextChanged

        ' Restarts the one-second preview timer after the initial article text has been set.
        Timer_VorschauDemoNr.Stop()
        Timer_VorschauDemoNr.Interval = 1000
        Timer_VorschauDemoNr.Start()

        ' Selects the first rule, if any, before the editors are switched.
        If LBoxPreisregeln.Items.Count > 0 Then LBoxPreisregeln.SelectedIndex = 0


        TxtPreisregelArtikelbedingung.Select()

        'Wenn der Mandantparamter f Preisregel mit Bed
        PreisregelnAktivieren(Not ChkNeverUsePriceRules.Checked)
        ' Hides the ID label by giving it zero size. Its text is still set by Felderladen.
        LblID.Size = New Size(0, 0)
        ' Ends the normal path so that the Weiter block runs only after one of the GoTo jumps.
        Exit Sub

Weiter:
        ' On the early-exit path, the lists stay unfilled, but the editors are still enabled or
        ' disabled, and the message set before the jump is logged when Protokoll exists.
        PreisregelnAktivieren(Not ChkNeverUsePriceRules.Checked)

        If IsNothing(Protokoll) = False Then Protokoll.WriteErrorEntry(Meldung)

    End Sub
    ''' <summary>
    ''' The argument is only a request. Each of the two checks below can force it to False, so the
    ''' editors are never enabled while the checkbox is ticked or the preview combo is marked light
    ''' pink.
    ''' </summary>
    Sub PreisregelnAktivieren(Einschalten As Boolean)

        ' A light pink preview combo switches the editors off, whatever the caller asked for.
        If ComboBPVorschauDemoArtikelNr.BackColor = Color.LightPink Then
            Einschalten = False
        End If

        'immer ausgestellt-
        If ChkNeverUsePriceRules.Checked = True Then
            ' The checkbox overrides the argument, even when the caller passes True.
            Einschalten = False
        End If

        LBoxPreisregeln.Enabled = Einschalten
        TxtPreisregelArtikelbedingung.Enabled = Einschalten
        GrpBoxMagie.Enabled = Einschalten
        CmdLL_FX.Enabled = Einschalten
        ' The preview combo always stays enabled, so the user can still pick another article while
        ' the rule editors are disabled.
        ComboBPVorschauDemoArtikelNr.Enabled = True
        TxtVorschau.Enabled = Einschalten
        ' This also unlocks the first "from" quantity that Felderladen locks at 1.
        TxtStaffelpreisAb0.Enabled = Einschalten

        TxtStaffelpreisAb1.Enabled = Einschalten
        TxtStaffelpreisAb2.Enabled = Einschalten
        TxtStaffelpreisAb3.Enabled = Einschalten
        TxtStaffelpreisAb4.Enabled = Einschalten
        TxtStaffelpreisAb5.Enabled = Einschalten
        TxtStaffelpreisAb6.Enabled = Einschalten
        TxtStaffelpreisAb7.Enabled = Einschalten
        TxtStaffelpreisAb8.Enabled = Einschalten
        TxtStaffelpreisAb9.Enabled = Einschalten

        TxtStaffelpreisBis0.Enabled = Einschalten
        TxtStaffelpreisBis1.Enabled = Einschalten
        TxtStaffelpreisBis2.Enabled = Einschalten
        TxtStaffelpreisBis3.Enabled = Einschalten
        TxtStaffelpreisBis4.Enabled = Einschalten
        TxtStaffelpreisBis5.Enabled = Einschalten
        TxtStaffelpreisBis6.Enabled = Einschalten
        TxtStaffelpreisBis7.Enabled = Einschalten
        TxtStaffelpreisBis8.Enabled = Einschalten
        TxtStaffelpreisBis9.Enabled = Einschalten

        TxtStaffelpreisbrutto0.Enabled = Einschalten
        TxtStaffelpreisbrutto1.Enabled = Einschalten
        TxtStaffelpreisbrutto2.Enabled = Einschalten
        TxtStaffelpreisbrutto3.Enabled = Einschalten
        TxtStaffelpreisbrutto4.Enabled = Einschalten
        TxtStaffelpreisbrutto5.Enabled = Einschalten
        TxtStaffelpreisbrutto6.Enabled = Einschalten
        TxtStaffelpreisbrutto7.Enabled = Einschalten
        TxtStaffelpreisbrutto8.Enabled = Einschalten
        TxtStaffelpreisbrutto9.Enabled = Einschalten

        TxtStaffelpreisnetto0.Enabled = Einschalten
        TxtStaffelpreisnetto1.Enabled = Einschalten
        TxtStaffelpreisnetto2.Enabled = Einschalten
        TxtStaffelpreisnetto3.Enabled = Einschalten
        TxtStaffelpreisnetto4.Enabled = Einschalten
        TxtStaffelpreisnetto5.Enabled = Einschalten
        TxtStaffelpreisnetto6.Enabled = Einschalten
        TxtStaffelpreisnetto7.Enabled = Einschalten
        TxtStaffelpreisnetto8.Enabled = Einschalten
        TxtStaffelpreisnetto9.Enabled = Einschalten

        TxtUVPbrutto0.Enabled = Einschalten
        TxtUVPbrutto1.Enabled = Einschalten
        TxtUVPbrutto2.Enabled = Einschalten
        TxtUVPbrutto3.Enabled = Einschalten
        TxtUVPbrutto4.Enabled = Einschalten
        TxtUVPbrutto5.Enabled = Einschalten
        TxtUVPbrutto6.Enabled = Einschalten
        TxtUVPbrutto7.Enabled = Einschalten
        TxtUVPbrutto8.Enabled = Einschalten
        TxtUVPbrutto9.Enabled = Einschalten

        TxtUVPnetto0.Enabled = Einschalten
        TxtUVPnetto1.Enabled = Einschalten
        TxtUVPnetto2.Enabled = Einschalten
        TxtUVPnetto3.Enabled = Einschalten
        TxtUVPnetto4.Enabled = Einschalten
        TxtUVPnetto5.Enabled = Einschalten
        TxtUVPnetto6.Enabled = Einschalten
        TxtUVPnetto7.Enabled = Einschalten
        TxtUVPnetto8.Enabled = Einschalten
        TxtUVPnetto9.Enabled = Einschalten

        ChkUVPLinked0.Enabled = Einschalten
        ChkUVPLinked1.Enabled = Einschalten
        ChkUVPLinked2.Enabled = Einschalten
        ChkUVPLinked3.Enabled = Einschalten
        ChkUVPLinked4.Enabled = Einschalten
        ChkUVPLinked5.Enabled = Einschalten
        ChkUVPLinked6.Enabled = Einschalten
        ChkUVPLinked7.Enabled = Einschalten
        ChkUVPLinked8.Enabled = Einschalten
        ChkUVPLinked9.Enabled = Einschalten

        ChkLinked0.Enabled = Einschalten
        ChkLinked1.Enabled = Einschalten
        ChkLinked2.Enabled = Einschalten
        ChkLinked3.Enabled = Einschalten
        ChkLinked4.Enabled = Einschalten
        ChkLinked5.Enabled = Einschalten
        ChkLinked6.Enabled = Einschalten
        ChkLinked7.Enabled = Einschalten
        ChkLinked8.Enabled = Einschalten
        ChkLinked9.Enabled = Einschalten


    End Sub

    ''' <summary>
    ''' Each text change restarts the one-second countdown. The timer's Tick therefore comes only
    ''' one second after the last change, not once per keystroke.
    ''' </summary>
    Private Sub ComboBPVorschauDemoArtikelNr_TextChanged(sender As Object, e As EventArgs) Handles ComboBPVorschauDemoArtikelNr.TextChanged


        Timer_VorschauDemoNr.Stop()
        Timer_VorschauDemoNr.Interval = 1000
        Timer_VorschauDemoNr.Start()

    End Sub
End Class
