' When the settings form closes, this saves the column layout of the DGVFelder grid and the
' preview demo number as application parameters, filed under keys chosen by the upload or download
' type the form was opened for, and then saves the field assignments through
' FeldzuweisungSpeichern. None of this runs when the KATPFLEGE parameter reads BACKEND and the
' form was opened for the article category upload.
Imports PureComponents.EntrySet

Partial Public Class FrmEinstSync
    Inherits System.Windows.Forms.Form

    Private Sub FrmEinstSync_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing

        ' VB's And evaluates both operands, so the KATPFLEGE parameter is read on every close,
        ' even when EinstFormName is not ARTIKELKATEGORIENUPLOAD.
        If Not (FBGetProgrammParameter("KATPFLEGE", FBProgramParameterType.STRING, "APPPARAMETER", Nothing).ToString = "BACKEND" And EinstFormName = EinstFormluarAufrufName.ARTIKELKATEGORIENUPLOAD) Then

            ' LupenFeldercheck is cleared on every close that passes the check above, before any
            ' settings are written.
            LupenFeldercheck = False


            ' The relations window is closed along with this form, but only while it is shown.
            If FrmRelationen.Visible = True Then
                FrmRelationen.Close()
            End If

            ' The layout string is taken once from DGVFelder, and that same text is stored under
            ' whichever key the Select Case picks.
            Dim Layout As String = LightGrid_SaveColumnLayoutOrder(DGVFelder)

            ' If the preview number is empty or only whitespace, the layout is not saved. The field
            ' assignments are always saved.
            If ComboVorschauDemoNr.Text.Trim <> "" Then
                ' Each case writes one layout key and one demo-number key. For example,
                ' ADRESSEDOWNLOAD writes LAYOUT_ADRESSE_DOWN and SWVORSCHAUDEMOADRNR. Any
                ' EinstFormName not listed stores neither value.
                Select Case EinstFormName
                    Case EinstFormluarAufrufName.ARTIKELKATEGORIENUPLOAD
                        FBSetProgrammParameter("LAYOUT_KATEGORIE_UPLOAD", FBProgramParameterType.STRING, Layout, "APPPARAMETER", Nothing)
                        FBSetProgrammParameter("BPVORSCHAUDEMOKATEGORIENR", FBProgramParameterType.STRING, ComboVorschauDemoNr.Text, "APPPARAMETER", Nothing)
                    Case EinstFormluarAufrufName.HERSTELLERUPLOAD
                        FBSetProgrammParameter("LAYOUT_HERSTELLER_UPLOAD", FBProgramParameterType.STRING, Layout, "APPPARAMETER", Nothing)
                        FBSetProgrammParameter("BPVORSCHAUDEMOHERSTELLERNR", FBProgramParameterType.STRING, ComboVorschauDemoNr.Text, "APPPARAMETER", Nothing)
                    Case EinstFormluarAufrufName.ARTIKELUPLOAD
                        FBSetProgrammParameter("LAYOUT_ARTIKEL_UPLOAD", FBProgramParameterType.STRING, Layout, "APPPARAMETER", Nothing)
                        FBSetProgrammParameter("BPVORSCHAUDEMOARTIKELNR", FBProgramParameterType.STRING, ComboVorschauDemoNr.Text, "APPPARAMETER", Nothing)
                    Case EinstFormluarAufrufName.ADRESSEDOWNLOAD
                        FBSetProgrammParameter("LAYOUT_ADRESSE_DOWN", FBProgramParameterType.STRING, Layout, "APPPARAMETER", Nothing)
                        FBSetProgrammParameter("SWVORSCHAUDEMOADRNR", FBProgramParameterType.STRING, ComboVorschauDemoNr.Text, "APPPARAMETER", Nothing)
                    Case EinstFormluarAufrufName.ADRESSEUPLOAD
                        FBSetProgrammParameter("LAYOUT_ADRESSE_UPLOAD", FBProgramParameterType.STRING, Layout, "APPPARAMETER", Nothing)
                        FBSetProgrammParameter("BPVORSCHAUDEMOADRESSENR", FBProgramParameterType.STRING, ComboVorschauDemoNr.Text, "APPPARAMETER", Nothing)
                    Case EinstFormluarAufrufName.VORGANGDOWNLOAD
                        FBSetProgrammParameter("LAYOUT_VORGANG_DOWN", FBProgramParameterType.STRING, Layout, "APPPARAMETER", Nothing)
                        FBSetProgrammParameter("SWVORSCHAUDEMOORDERNR", FBProgramParameterType.STRING, ComboVorschauDemoNr.Text, "APPPARAMETER", Nothing)

                    Case EinstFormluarAufrufName.VORGANGPOSITIONDOWNLOAD
                        FBSetProgrammParameter("LAYOUT_VORGANGPOSITION_DOWN", FBProgramParameterType.STRING, Layout, "APPPARAMETER", Nothing)
                        FBSetProgrammParameter("SWVORSCHAUDEMOORDERPOSNR", FBProgramParameterType.STRING, ComboVorschauDemoNr.Text, "APPPARAMETER", Nothing)
                End Select

            End If

            ' The field assignments are saved after the layout and preview number.
            FeldzuweisungSpeichern()
        End If


    End Sub


End Class
