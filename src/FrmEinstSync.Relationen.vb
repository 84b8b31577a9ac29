' Decides which helper buttons the sync settings form offers for the field named in LblFeldname.
' It first hides both buttons and the FrmRelationen window, then uses a single Select Case on the
' field name to show CmdRelations with a caption for the kind of value list that fits. Some cases
' also show CmdMagic.
Imports MySql.Data.MySqlClient

Partial Public Class FrmEinstSync
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Both buttons are reset before matching, so a field name that matches no case leaves both
    ''' hidden, and each case only turns on what it needs.
    ''' </summary>
    Public Sub CMDRelationCheck()
        CmdRelations.Visible = False
        CmdMagic.Visible = False
        ' Hides any open relations window before the buttons are set up again for the current
        ' field.
        If FrmRelationen.Visible = True Then
            FrmRelationen.Hide()
        End If

        ' Upper-casing makes the match ignore case, so a label reading "Land" still hits the
        ' "LAND" case and shows the countries caption.
        Select Case LblFeldname.Text.ToUpper
            Case "AUSLKDEUKZ", "USTKAT", "LAND", "LILAND", "RELAND"
                CmdMagic.Visible = True
                CmdRelations.Text = "mögliche Länder"
                CmdRelations.Visible = True

            Case "IKLSTKZ"
                CmdMagic.Visible = True
                CmdRelations.Text = "mögliche Kundengruppen"
                CmdRelations.Visible = True

            ' The LI and RE prefixed names share the same salutation list as their base fields
            ' ANR, NA1 and so on.
            Case "ANR", "ANRSB", "NA1", "NA3", "LIASPANR", "LIASPANRSB", "LINA1", "LINA3", "REASPANR", "REASPANRSB", "RENA1", "RENA3"
                CmdMagic.Visible = True
                CmdRelations.Text = "mögliche Anreden"
                CmdRelations.Visible = True

            Case "SALUTATION_ID" ' Api mögliche Anreden (noch keine Übertragung)
                CmdMagic.Visible = False
                CmdRelations.Text = "mögliche Anreden"
                CmdRelations.Visible = True

            Case "ZAHLBED"
                CmdMagic.Visible = True
                CmdRelations.Text = "mögliche Zahlarten"
                CmdRelations.Visible = True

            ' CmdMagic is not set here, so it stays hidden from the reset above; "ZAHLART" shows
            ' only the relations button, while "ZAHLBED" shows both.
            Case "ART", "GSPINFO", "GSPKZ", "ZAHLART"
                CmdRelations.Text = "mögliche Zahlarten"
                CmdRelations.Visible = True

            Case "TAX_ID" ' api: HerkunftslandID anderer Name über Tabelle tax_rates
                CmdMagic.Visible = True
                CmdRelations.Text = "mögliche Steuersätze"
                CmdRelations.Visible = True

            Case "UNIT_ID" ' Api: UnitID, mögliche Masseinheiten für Gestaltung der Freitextfelder
                CmdMagic.Visible = True
                CmdRelations.Text = "mögliche Maßeinheiten"
                CmdRelations.Visible = True
            Case "DELIVERY_TIME_ID" ' Api: Lieferstatus
                CmdMagic.Visible = True
                CmdRelations.Text = "mögliche Lieferzeiten"
                CmdRelations.Visible = True
            Case "COUNTRY_ID" ' Api: CountryID, mögliche Länder
                CmdMagic.Visible = True
                CmdRelations.Text = "mögliche Länder"
                CmdRelations.Visible = True

            Case "COUNTRY_STATE_ID" 'nicht mehr im Sync Api: CountryStateID, mögliche Bundesländer
                ' Setting False explicitly gives the same result as the reset at the top; only the
                ' relations button appears.
                CmdMagic.Visible = False
                CmdRelations.Text = "mögliche Bundesländer"
                CmdRelations.Visible = True

            Case "CUSTOMER_GROUP_ID" 'Api: mögliche Kundengruppen
                CmdMagic.Visible = False
                CmdRelations.Text = "mögliche Kundengruppen"
                CmdRelations.Visible = True


            Case "DEFAULT_PAYMENT_METHOD_ID"
                CmdMagic.Visible = False
                CmdRelations.Text = "mögliche Zahlungsarten"
                CmdRelations.Visible = True

            Case "LANGUAGE_ID"  'Api: mögliche Sprachen für Kunden bei ShopV2
                CmdMagic.Visible = False
                CmdRelations.Text = "mögliche Sprachen"
                CmdRelations.Visible = True

            Case "FEATURESET" 'Api: mögliche FeatureSet IDs
                CmdMagic.Visible = False
                CmdRelations.Text = "mögliche Feature Set IDs"
                CmdRelations.Visible = True

            Case "VSDART" 'Api: mögliche Versandarten für Artikel
                CmdMagic.Visible = True
                CmdRelations.Text = "mögliche Versandarten"
                CmdRelations.Visible = True
        End Select

    End Sub


End Class
