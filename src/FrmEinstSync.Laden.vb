' Prepares the field-assignment settings form for whichever sync direction EinstFormName selects.
' When categories are maintained in the shop backend, it only shows an info label. Otherwise it
' loads up to ten sample records into the preview combo box: download modes query the shop's MySQL
' database into the "swlimit" table, and upload modes read from the büro+ record objects.
' DGVFuellen then binds the Feldzuweisungen rows for the same mode and rebuilds HashSpaltenindex,
' which the layout, colouring and first-row steps rely on. The combo's TextChanged handler is
' detached while entries are added and reattached only after the grid is ready, and every early
' failure jumps to a label that logs the collected reason.
Imports System.Text

Partial Public Class FrmEinstSync
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Runs when the form is first shown, after its controls exist. Every exit path either returns
    ''' normally at the end or goes to NotFoundAReasonExit.
    ''' </summary>
    Private Sub FrmEinstSync_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        ' Used as the loop bound when filling the combo for upload modes. It is never assigned in
        ' the download branches, so there it stays 0.
        Dim AnzahlDatensaetze As Integer

        ' Receives the chunk read from a büro+ object. It is later cast to an Array whose elements
        ' are Object() rows.
        Dim ÜberschriftenFeldliste As Object = New Object
        Dim WerteArray As Array
        ' Holds the handle from AcquireFieldList in every upload branch, whatever table is read,
        ' and is passed on to ReadFieldListValuesChunk.
        Dim ListenindexKundennummer As Integer

        Dim FelderListe As String
        Dim default_column_string As String

        Dim SBSQLString As New StringBuilder

        ' Only assigned in the download branches, so it stays 0 for uploads. The combined check
        ' after the Select depends on this.
        Dim rCountFromLimit As Integer
        Dim sqlSWLimitString As String

        Dim NewValueDemonr As String
        Dim ComboEintrag As String

        Dim AbortReason As String

        ' Because And is used instead of AndAlso, the parameter lookup runs in every mode. For
        ' category upload with BACKEND maintenance, the form shows only the info label and returns
        ' before any data is loaded or any handler is attached.
        If FBGetProgrammParameter("KATPFLEGE", FBProgramParameterType.STRING, "APPPARAMETER", Nothing).ToString = "BACKEND" And EinstFormName = EinstFormluarAufrufName.ARTIKELKATEGORIENUPLOAD Then
            '================================================================================
            'Verzweig zum Infotext, dass die Kategoriepflege nicht im Datenlayout geschiet
            '================================================================================
            LblKeineEinstellungenNotwendig.Visible = True
            LblKeineEinstellungenNotwendig.Dock = DockStyle.Fill
            PanelOben.Visible = False
            LblKeineEinstellungenNotwendig.Text = "Keine Einstellungen hier notwendig. Die Kategorien werden über das BACKEND des Shops direkt gepflegt."

            Exit Sub
        Else
            ' Restores the normal layout in every other case, so the info label never overlaps the
            ' settings panel.
            PanelOben.Visible = True
            LblKeineEinstellungenNotwendig.Visible = False
        End If

        '===============================================================================================
        'Alle Formularcontrols im Label LblFeldname verzeichen - wird für Textfarbendifferenzierung gebraucht
        '===============================================================================================
        GetAlleFormularControls(Me)
        Formular_DontShowIDEInformation(Me)


        LupenFeldercheck = False

        ' Editing controls are switched on unconditionally here; Formular_CheckGesperrt runs only
        ' after the grid has been filled.
        CmdFeldListeAktualisieren.Enabled = True
        CmdCheckAllForErrors.Enabled = True
        DGVFelder.Enabled = True
        ChkFeldNoUpdate.Enabled = True
        ChkFeldNoUpdate.Visible = True
        ChkHTML.Enabled = True
        ChkHTML_Schriftart.Enabled = True
        Chkinaktiv.Enabled = True
        TxtFeldzuweisung.Enabled = True
        LblVorschau.Enabled = True
        CmdLL_FX.Enabled = True
        CmdVorgabe.Enabled = True
        ComboVorschauDemoNr.Enabled = True


        ' Shrinking the label to zero size hides it while leaving it in place among the form's
        ' controls.
        LblFeldname.Size = New Size(0, 0)

        '20220506_Neues_Feld_primary_order_transaction_id
        If Not Das_Shopware_Feld_Ist_Vorhanden.Contains("order.primary_order_transaction_id") Then
            If MySQLFieldExists("order", "primary_order_transaction_id") = True Then
                Das_Shopware_Feld_Ist_Vorhanden.Add("order.primary_order_transaction_id")
            End If
        End If

        Strg_C_gedrückt = False

        ' Each branch reads its saved column layout and preview-number parameter, sets the preview
        ' caption and loads sample records. Download branches query MySQL into "swlimit"; upload
        ' branches read two fields from a büro+ object.
        Select Case EinstFormName
            Case EinstFormluarAufrufName.ADRESSEDOWNLOAD
                Protokoll.WriteEntry("Modul: Einstellungen->Adresse Download wurde aufgerufen", 999)

                default_column_string = FBGetProgrammParameter("LAYOUT_ADRESSE_DOWNLOAD", FBProgramParameterType.STRING, "APPPARAMETER", Nothing)
                NewValueDemonr = StringNOTDBNull(FBGetProgrammParameter("SWVORSCHAUDEMOADRNR", FBProgramParameterType.STRING, "APPPARAMETER", Nothing), "").Trim

                '------------------
                'Bei CustomerAdr nicht der Suchbegriff angezeigt sondern die ID des Artikels
                ChkHTML.Size = New Size(0, 0)
                ChkHTML_Schriftart.Size = New Size(0, 0)

                LblVorschauDemoNr.Text = "Kunde"

                CmdAssistent.Visible = False
                CmdSearchID.Visible = False

                Me.Refresh()

                ' The inner query takes ten customers. The outer query turns the binary id into
                ' lowercase hex and builds Wert1 from the names with COALESCE, so a first name
                ' "Anna" with a NULL last name gives "Anna " instead of NULL.
                SBSQLString.AppendLine("SELECT")
                SBSQLString.AppendLine(" lower(hex(t1.id)) as id,")
                SBSQLString.AppendLine(" concat(COALESCE(t1.first_name,''),' ',COALESCE(t1.last_name,'')) AS Wert1,")
                SBSQLString.AppendLine(" t1.email as Wert2")
                SBSQLString.AppendLine(" FROM")
                SBSQLString.AppendLine(" (SELECT")
                SBSQLString.AppendLine(" id,")
                SBSQLString.AppendLine(" first_name,")
                SBSQLString.AppendLine(" last_name,")
                SBSQLString.AppendLine(" email")
                SBSQLString.AppendLine(" FROM")
                SBSQLString.AppendLine(" customer")
                SBSQLString.AppendLine(" LIMIT 10) as t1;")

                sqlSWLimitString = SBSQLString.ToString
                ' The result lands in MySQLDataset under "swlimit", which the combo-filling loop
                ' reads later.
                MySQLFillDataset("swlimit", 22, "", sqlSWLimitString, "")

                ' A missing table means the query itself failed, while zero rows is handled
                ' separately below. In both cases the SQL text is appended after the message box,
                ' so it reaches the log but not the user.
                If IsNothing(MySQLDataset.Tables("swlimit")) Then
                    AbortReason = "Fehler beim Öffnen des Formulars: Adresse --> Download"
                    AbortReason &= "Die Select Abfrage ergibt 0 Datensätze! (Siehe Protokoll)" & vbNewLine
                    AbortReason &= "Gibt es die Tabelle customer überhaupt in der Datenbank?" & vbNewLine
                    AbortReason &= "Legen Sie mindestens eine Kundenbestellung im Shop an!"
                    MessageBox.Show(AbortReason)
                    AbortReason &= vbNewLine & sqlSWLimitString

                    GoTo NotFoundAReasonExit
                End If

                ' Records the sample count; zero rows ends loading through the shared exit label.
                rCountFromLimit = MySQLDataset.Tables("swlimit").Rows.Count
                If rCountFromLimit = 0 Then
                    AbortReason = "Es konnten keine Kundendaten als Muster aus dem Shop eingelesen werden." & vbNewLine
                    AbortReason &= "Legen Sie mindestens eine Kundenbestellung im Shop an!"
                    MessageBox.Show(AbortReason)
                    AbortReason &= vbNewLine & sqlSWLimitString
                    GoTo NotFoundAReasonExit
                End If

            Case EinstFormluarAufrufName.ARTIKELUPLOAD
                Protokoll.WriteEntry("Modul: Einstellungen->Artikel Upload wurde aufgerufen", 999)

                default_column_string = FBGetProgrammParameter("LAYOUT_ARTIKEL_UPLOAD", FBProgramParameterType.STRING, "APPPARAMETER", Nothing)
                NewValueDemonr = StringNOTDBNull(FBGetProgrammParameter("BPVORSCHAUDEMOARTIKELNR", FBProgramParameterType.STRING, "APPPARAMETER", Nothing), "").Trim

                LblVorschauDemoNr.Text = "Artikel"


                CmdAssistent.Visible = False
                CmdSearchID.Visible = False

                Me.Refresh()

                ' Cancelling any active range makes First and RecordCount cover the whole article
                ' table instead of a filtered part.
                If BPArtikel.IsRanged Then BPArtikel.CancelRange()
                BPArtikel.First()

                If BPArtikel.RecordCount = 0 Then
                    AbortReason = "Bitte legen Sie im büro+ einen Artikel an - nur so können Sie die Funktionsweise richtig erkennen."
                    MessageBox.Show(AbortReason)
                    GoTo NotFoundAReasonExit
                End If

                ' The field spec is comma-separated "name:type" pairs. Field 0 (the number) and
                ' field 1 (the search term) are later joined as "number - text" for the combo.
                FelderListe = "ArtNr:String,Suchbeg:Text"

                ' The returned handle selects this field list for the following chunk read, which
                ' asks for at most 10 records.
                ListenindexKundennummer = BPArtikel.AcquireFieldList(FelderListe)

                ÜberschriftenFeldliste = BPArtikel.ReadFieldListValuesChunk(ListenindexKundennummer, 10, AnzahlDatensaetze)
            Case EinstFormluarAufrufName.ARTIKELKATEGORIENUPLOAD
                Protokoll.WriteEntry("Modul: Einstellungen->Kategorie Upload wurde aufgerufen", 999)

                default_column_string = FBGetProgrammParameter("LAYOUT_KATEGORIE_UPLOAD", FBProgramParameterType.STRING, "APPPARAMETER", Nothing)
                NewValueDemonr = StringNOTDBNull(FBGetProgrammParameter("BPVORSCHAUDEMOKATEGORIENR", FBProgramParameterType.STRING, "APPPARAMETER", Nothing), "").Trim

                LblVorschauDemoNr.Text = "Artikelkategorie"

                CmdAssistent.Visible = False
                CmdSearchID.Visible = False

                Me.Refresh()

                If BPArtikelkategorien.IsRanged Then BPArtikelkategorien.CancelRange()
                BPArtikelkategorien.First()

                If BPArtikelkategorien.RecordCount = 0 Then
                    AbortReason = "Bitte legen Sie im büro+ eine Artikelkategorie an - nur so können Sie die Funktionsweise richtig erkennen."
                    MessageBox.Show(AbortReason)
                    GoTo NotFoundAReasonExit
                End If

                ' Categories use an integer number and a description, but the combo formatting
                ' stays the same as for the other upload modes.
                FelderListe = "Nr:Integer,Bez:Text"

                ListenindexKundennummer = BPArtikelkategorien.AcquireFieldList(FelderListe)

                ÜberschriftenFeldliste = BPArtikelkategorien.ReadFieldListValuesChunk(ListenindexKundennummer, 10, AnzahlDatensaetze)

            Case EinstFormluarAufrufName.HERSTELLERUPLOAD
                Protokoll.WriteEntry("Modul: Einstellungen->Hersteller Upload wurde aufgerufen", 999)

                default_column_string = FBGetProgrammParameter("LAYOUT_HERSTELLER_UPLOAD", FBProgramParameterType.STRING, "APPPARAMETER", Nothing)
                NewValueDemonr = StringNOTDBNull(FBGetProgrammParameter("BPVORSCHAUDEMOHERSTELLERNR", FBProgramParameterType.STRING, "APPPARAMETER", Nothing), "").Trim
                LblVorschauDemoNr.Text = "Hersteller"


                CmdAssistent.Visible = False
                CmdSearchID.Visible = False

                Me.Refresh()

                ' Manufacturer upload reads from the address object with the same two fields as
                ' address upload.
                If BPAdressen.IsRanged Then BPAdressen.CancelRange()
                BPAdressen.First()

                If BPAdressen.RecordCount = 0 Then
                    AbortReason = "Bitte legen Sie im büro+ eine Adresse an - nur so können Sie die Funktionsweise richtig erkennen."
                    MessageBox.Show(AbortReason)
                    GoTo NotFoundAReasonExit
                End If

                FelderListe = "AdrNr:String,Suchbeg:Text"

                ListenindexKundennummer = BPAdressen.AcquireFieldList(FelderListe)

                ÜberschriftenFeldliste = BPAdressen.ReadFieldListValuesChunk(ListenindexKundennummer, 10, AnzahlDatensaetze)

            Case EinstFormluarAufrufName.ADRESSEUPLOAD
                Protokoll.WriteEntry("Modul: Einstellungen->Adresse Upload wurde aufgerufen", 999)

                default_column_string = FBGetProgrammParameter("LAYOUT_ADRESSE_UPLOAD", FBProgramParameterType.STRING, "APPPARAMETER", Nothing)
                NewValueDemonr = StringNOTDBNull(FBGetProgrammParameter("BPVORSCHAUDEMOADRESSENR", FBProgramParameterType.STRING, "APPPARAMETER", Nothing), "").Trim
                LblVorschauDemoNr.Text = "Adresse"

                CmdAssistent.Visible = False
                CmdSearchID.Visible = False

                Me.Refresh()

                If BPAdressen.IsRanged Then BPAdressen.CancelRange()
                BPAdressen.First()

                If BPAdressen.RecordCount = 0 Then
                    AbortReason = "Bitte legen Sie im büro+ eine Adresse an - nur so können Sie die Funktionsweise richtig erkennen."
                    MessageBox.Show(AbortReason)
                    GoTo NotFoundAReasonExit
                End If

                FelderListe = "AdrNr:String,Suchbeg:Text"

                ListenindexKundennummer = BPAdressen.AcquireFieldList(FelderListe)

                ÜberschriftenFeldliste = BPAdressen.ReadFieldListValuesChunk(ListenindexKundennummer, 10, AnzahlDatensaetze)

            Case EinstFormluarAufrufName.VORGANGDOWNLOAD
                Protokoll.WriteEntry("Modul: Einstellungen->Vorgang Download wurde aufgerufen", 999)

                default_column_string = FBGetProgrammParameter("LAYOUT_VORGANG_DOWNLOAD", FBProgramParameterType.STRING, "APPPARAMETER", Nothing)
                NewValueDemonr = StringNOTDBNull(FBGetProgrammParameter("SWVORSCHAUDEMOORDERNR", FBProgramParameterType.STRING, "APPPARAMETER", Nothing), "").Trim

                '------------------
                'Bei CustomerAdr/order nicht der Suchbegriff angezeigt sondern die ID des Artikels
                ChkHTML.Size = New Size(0, 0)
                ChkHTML_Schriftart.Size = New Size(0, 0)

                LblVorschauDemoNr.Text = "Bestellung"

                CmdAssistent.Visible = False
                CmdSearchID.Visible = True

                Me.Refresh()

                SBSQLString.Clear()
                SBSQLString.AppendLine("Select ")
                SBSQLString.AppendLine(" lower(hex(`order`.`id`)) as id,")
                ' The table names are quoted with backticks because order is a reserved word in
                ' MySQL. The LEFT OUTER JOIN keeps orders that have no order_customer row, which
                ' then show as "number - " followed by blanks.
                SBSQLString.AppendLine(" concat(`order`.`order_number`,' - ' ,COALESCE(`order_customer`.`first_name`,''), ' ',COALESCE(`order_customer`.`last_name`,'')) As Wert1")
                SBSQLString.AppendLine(" FROM")
                SBSQLString.AppendLine(" `order`")
                SBSQLString.AppendLine(" Left OUTER JOIN `order_customer` ON (`order`.`id` = `order_customer`.`order_id`)")
                SBSQLString.AppendLine(" limit 10;")

                sqlSWLimitString = SBSQLString.ToString


                MySQLFillDataset("swlimit", 22, "", sqlSWLimitString, "")

                If IsNothing(MySQLDataset.Tables("swlimit")) Then
                    AbortReason = "Fehler beim Öffnen des Formulars: Vorgang --> Vorgang"
                    AbortReason &= "Die Select Abfrage ergibt 0 Datensätze! (Siehe Protokoll)" & vbNewLine
                    AbortReason &= "Gibt es die Tabelle order überhaupt in der Datenbank?" & vbNewLine
                    AbortReason &= "Legen Sie mindestens eine Kundenbestellung im Shop an!"
                    MessageBox.Show(AbortReason)
                    AbortReason &= vbNewLine & sqlSWLimitString
                    GoTo NotFoundAReasonExit
                End If

                rCountFromLimit = MySQLDataset.Tables("swlimit").Rows.Count
                If rCountFromLimit = 0 Then
                    AbortReason = "Es konnten keine Bestellungen als Muster aus dem Shop eingelesen werden." & vbNewLine
                    AbortReason &= "Legen Sie mindestens eine Kundenbestellung im Shop an!"
                    MessageBox.Show(AbortReason)
                    AbortReason &= vbNewLine & sqlSWLimitString
                    GoTo NotFoundAReasonExit
                End If

            Case EinstFormluarAufrufName.VORGANGPOSITIONDOWNLOAD
                Protokoll.WriteEntry("Modul: Einstellungen->Vorgangposition Download wurde aufgerufen", 999)

                default_column_string = FBGetProgrammParameter("LAYOUT_VORGANGPOSITION_DOWNLOAD", FBProgramParameterType.STRING, "APPPARAMETER", Nothing)
                NewValueDemonr = StringNOTDBNull(FBGetProgrammParameter("SWVORSCHAUDEMOORDERPOSNR", FBProgramParameterType.STRING, "APPPARAMETER", Nothing), "").Trim

                '------------------
                'Bei CustomerAdr/order nicht der Suchbegriff angezeigt sondern die ID des Artikels
                ChkHTML.Size = New Size(0, 0)
                ChkHTML_Schriftart.Size = New Size(0, 0)

                LblVorschauDemoNr.Text = "Bestellposition"

                CmdAssistent.Visible = False
                CmdSearchID.Visible = True

                Me.Refresh()

                SBSQLString.Clear()

                ' The inner query picks the first ten line items by ascending order number. The
                ' outer LEFT JOIN keeps items without a product and shows '?????' for them, so
                ' order 10001 with no product and label "Versand" becomes "10001 - ????? Versand".
                ' The final list is sorted by order number descending.
                SBSQLString.AppendLine("SELECT")
                SBSQLString.AppendLine(" LCase(Hex(t1.id)) AS id,")
                SBSQLString.AppendLine(" CONCAT(")
                SBSQLString.AppendLine(" t1.order_number, ")
                SBSQLString.AppendLine(" ' - ',")
                SBSQLString.AppendLine(" COALESCE(t2.product_number, '?????'),")
                SBSQLString.AppendLine(" ' ',")
                SBSQLString.AppendLine(" COALESCE(t1.label, '')")
                SBSQLString.AppendLine(" ) AS Wert1")
                SBSQLString.AppendLine(" FROM")
                SBSQLString.AppendLine(" (")
                SBSQLString.AppendLine(" SELECT")
                SBSQLString.AppendLine(" oli.id,")
                SBSQLString.AppendLine(" oli.product_id,")
                SBSQLString.AppendLine(" oli.order_id,")
                SBSQLString.AppendLine(" oli.label,")
                SBSQLString.AppendLine(" o.order_number ")
                SBSQLString.AppendLine(" FROM")
                SBSQLString.AppendLine(" `order_line_item` AS oli")
                SBSQLString.AppendLine(" INNER join")
                SBSQLString.AppendLine(" `order` AS o ON oli.order_id = o.id")
                SBSQLString.AppendLine(" ORDER BY")
                SBSQLString.AppendLine(" o.order_number")
                SBSQLString.AppendLine(" LIMIT 10")
                SBSQLString.AppendLine(" ) AS t1")
                SBSQLString.AppendLine(" LEFT  JOIN")
                SBSQLString.AppendLine(" `product` AS t2 ON t1.product_id = t2.id")
                SBSQLString.AppendLine(" ORDER BY")
                SBSQLString.AppendLine(" t1.order_number DESC;")


                sqlSWLimitString = SBSQLString.ToString

                MySQLFillDataset("swlimit", 22, "", sqlSWLimitString, "")

                If IsNothing(MySQLDataset.Tables("swlimit")) Then
                    AbortReason = "Fehler beim Öffnen des Formulars: Vorgang --> Vorgangposition"
                    AbortReason &= "Die Select Abfrage ergibt 0 Datensätze! (Siehe Protokoll)" & vbNewLine
                    AbortReason &= "Gibt es die Tabelle order_line_item überhaupt in der Datenbank?" & vbNewLine
                    AbortReason &= "Legen Sie mindestens eine Kundenbestellung im Shop an!"
                    MessageBox.Show(AbortReason)
                    AbortReason &= vbNewLine & sqlSWLimitString
                    GoTo NotFoundAReasonExit
                End If

                rCountFromLimit = MySQLDataset.Tables("swlimit").Rows.Count
                If rCountFromLimit = 0 Then
                    AbortReason = "Es konnten keine Bestellungpositionen als Muster aus dem Shop eingelesen werden." & vbNewLine
                    AbortReason &= "Legen Sie mindestens eine Kundenbestellung im Shop an!"
                    MessageBox.Show(AbortReason)
                    AbortReason &= vbNewLine & sqlSWLimitString
                    GoTo NotFoundAReasonExit
                End If

            ' Reached when EinstFormName matches none of the known modes, so there is nothing to
            ' load.
            Case Else
                AbortReason = "Da stimmt was nicht beim Formularaufruf - Protokoll prüfen!" & vbNewLine
                AbortReason &= "Der Aufrufparameter, welche Felder angezeigt werden sollen existiert nicht."
                MessageBox.Show(AbortReason)
                GoTo NotFoundAReasonExit
        End Select

        ' Since upload branches leave rCountFromLimit at 0 and download branches leave
        ' AnzahlDatensaetze at 0, this catches the case where the branch that ran produced no
        ' records. In practice that is an upload chunk returning zero, because empty download
        ' results have already exited above.
        If AnzahlDatensaetze = 0 And rCountFromLimit = 0 Then
            AbortReason = "Es konnten keine Musterdaten im büro+ erkannt werden - bitte im Shop bzw. büro+ zunächst wenigstens 1 Musterdatensatz für alle Bereiche anlegen."
            MessageBox.Show(AbortReason)
            GoTo NotFoundAReasonExit
        End If

        'Combo Text Change Event vorübergehend entfernen
        RemoveHandler ComboVorschauDemoNr.TextChanged, AddressOf ComboVorschauDemoNr_TextChanged

        ' Both groups add entries of the form "key - text", for example "4711 - Schraube M4".
        ' Upload modes take them from the chunk array, download modes from the swlimit rows.
        Select Case EinstFormName
            Case EinstFormluarAufrufName.ADRESSEUPLOAD, EinstFormluarAufrufName.ARTIKELUPLOAD, EinstFormluarAufrufName.ARTIKELKATEGORIENUPLOAD, EinstFormluarAufrufName.HERSTELLERUPLOAD

                Dim RecordValue() As Object

                'ComboVorschauDemoNr
                WerteArray = CType(ÜberschriftenFeldliste, Array)
                ' With AnzahlDatensaetze at 0 the loop body never runs.
                For i As Integer = 0 To AnzahlDatensaetze - 1
                    RecordValue = CType(WerteArray.GetValue(i), Object())
                    ' ToString is called on each value before StringNOTDBNull sees it, so the null
                    ' handling applies to the string result.
                    ComboEintrag = StringNOTDBNull(RecordValue(0).ToString, "") & " - " & StringNOTDBNull(RecordValue(1).ToString, "")
                    ComboVorschauDemoNr.Items.Add(ComboEintrag)
                Next

            Case EinstFormluarAufrufName.ADRESSEDOWNLOAD, EinstFormluarAufrufName.VORGANGDOWNLOAD, EinstFormluarAufrufName.VORGANGPOSITIONDOWNLOAD


                ' Download entries start with the hex id from the query, not with a customer or
                ' order number.
                For Each zeilen As DataRow In MySQLDataset.Tables("swlimit").Rows
                    'Einlesen der ListBox 
                    ComboEintrag = StringNOTDBNull(zeilen.Item("id"), "") & " - " & StringNOTDBNull(zeilen.Item("Wert1"), "")
                    ComboVorschauDemoNr.Items.Add(ComboEintrag)
                Next

        End Select

        ' While the handler is detached, neither assignment raises the preview update. Any
        ' exception here, for example from selecting index 0 of an empty list, is ignored and
        ' loading continues.
        Try

            If NewValueDemonr = "" Then

                ComboVorschauDemoNr.SelectedIndex = 0

            Else

                ' The saved preview number becomes the combo text directly, even if it matches no
                ' list entry.
                ComboVorschauDemoNr.Text = NewValueDemonr

            End If


        Catch ex As Exception


        End Try

        ' Must run before the layout, colouring and first-row steps, because it rebuilds
        ' HashSpaltenindex, which they index by column name.
        DGVFuellen()

        ' Applies the column order read from the mode's LAYOUT_ parameter to the freshly bound
        ' grid.
        LightGrid_LoadColumnLayoutOrder(DGVFelder, default_column_string)

        Formular_CheckGesperrt()


        ' The column indices for FELDZUWEISUNG and VORGABE come from the map DGVFuellen just
        ' rebuilt, so renaming those columns breaks this lookup.
        LightGrid_Unterschiede_einfaerben(DGVFelder, CInt(HashSpaltenindex.Item("FELDZUWEISUNG")), CInt(HashSpaltenindex.Item("VORGABE")), True)

        ' Both handlers are attached only after the combo and grid are filled, so loading raises
        ' no change events.
        AddHandler CmdLoadDefaultLayout.TextChanged, AddressOf CmdLoadDefaultLayout_TextChanged
        AddHandler ComboVorschauDemoNr.TextChanged, AddressOf ComboVorschauDemoNr_TextChanged

        ' Runs the preview update once by hand, since the text was set while the handler was
        ' detached.
        ComboVorschauDemoNr_Textchange()

        ' The field-assignment preview is refreshed only when Formular_DGVShowFirstRow reports a
        ' shown row.
        If Formular_DGVShowFirstRow(HashSpaltenindex) Then
            Feldzuweisung_Textchange()
        End If

        '==================================================================================================
        'Label und ComboVorschauNr Nachjustieren wegen der Breite
        '======================================================
        ComboVorschauDemoNr.Left = LblVorschauDemoNr.Left + LblVorschauDemoNr.Width + 5
        ' Each control is placed 5 pixels to the right of the previous one. This depends on the
        ' label width that results from the caption set for the mode, such as "Artikelkategorie"
        ' versus "Kunde".
        CmdAssistent.Left = ComboVorschauDemoNr.Left + ComboVorschauDemoNr.Width + 5
        CmdSearchID.Left = CmdAssistent.Left + CmdAssistent.Width + 5

        ' Keeps the normal path from falling through into the error label.
        Exit Sub

' Every jump to this label comes before RemoveHandler, so no handler is left detached when loading
' aborts.
NotFoundAReasonExit:

        ' Writes the abort reason, including any appended SQL text, only when the log object
        ' exists.
        If Not IsNothing(Protokoll) Then
            Protokoll.WriteErrorEntry(AbortReason)
        End If

    End Sub

    ''' <summary>
    ''' Builds a WHERE clause on Zieltabelle and UPORDOWN for the current mode, loads the matching
    ''' Feldzuweisungen rows into FBDataset and binds them to DGVFelder. For an unknown mode it only
    ''' shows a message.
    ''' </summary>
    Sub DGVFuellen()

        ' Cleared first so that no column indices from an earlier fill survive; the map is
        ' replaced again after the dataset is loaded.
        HashSpaltenindex.Clear()

        Dim SqlString As String = "Select * from Feldzuweisungen where "

        Select Case EinstFormName
            Case EinstFormluarAufrufName.ARTIKELUPLOAD
                SqlString &= " (Zieltabelle='product') AND UPORDOWN='UP'"
            Case EinstFormluarAufrufName.ARTIKELKATEGORIENUPLOAD
                SqlString &= " (Zieltabelle='category' AND Quelltabelle='ARTIKELKATEGORIEN') AND UPORDOWN='UP' "
            Case EinstFormluarAufrufName.HERSTELLERUPLOAD
                SqlString &= " (Zieltabelle='product_manufacturer') AND UPORDOWN='UP' "
            Case EinstFormluarAufrufName.ADRESSEUPLOAD
                ' Address upload shows the assignments for both the customer and customer_address
                ' target tables.
                SqlString &= " ((Zieltabelle='customer' AND UPORDOWN='UP') or (Zieltabelle='customer_address' AND UPORDOWN='UP')) "
            Case EinstFormluarAufrufName.ADRESSEDOWNLOAD
                ' Address download combines the assignments for three büro+ target tables.
                SqlString &= " (Zieltabelle='ADRESSE' or Zieltabelle='ANSCHRIFT' or ZIELTABELLE='ANSPRECHPARTNER') AND UPORDOWN='DOWN' "
            Case EinstFormluarAufrufName.VORGANGDOWNLOAD
                SqlString &= " (Zieltabelle='VORGANG') AND UPORDOWN='DOWN' "
            Case EinstFormluarAufrufName.VORGANGPOSITIONDOWNLOAD
                SqlString &= " (Zieltabelle='VORGANGPOSITION') AND UPORDOWN='DOWN' "
            Case Else
                MessageBox.Show("Kein 'EinstFormName' hinterlegt!")
        End Select
        ' Hidden assignments are excluded in every mode, and rows are sorted by field name.
        SqlString &= " and invisible=0 "
        SqlString &= " order by feldname;"


        ' Fills the "FELDZUWEISUNGEN" table, which is then used as the grid's data source.
        FBFillDataset("FELDZUWEISUNGEN", 16, "", SqlString, "", Nothing, Nothing)

        ' The returned map replaces HashSpaltenindex, and the Shown handler reads column indices
        ' such as FELDZUWEISUNG and VORGABE from it.
        HashSpaltenindex = Formular_DGVFuellen(Nothing, "")

        DGVFelder.DataSource = FBDataset.Tables("FELDZUWEISUNGEN")

    End Sub


End Class
