' Resets the form after an aborted article or order sync and fills the upload and download status
' bars with counts from the shop's MySQL database and the local article tables. The two abort
' routines return the buttons, the abort counter, the progress display, the shared MySQL
' connection field and the worker status fields to idle values, so a new sync can start.
' DGVSync_Statusleiste_Setzen reads the last successful sync times from Firebird program
' parameters and runs count queries against MySQL. It writes the results into the group box titles
' and status labels. A second copy of that method does the same steps with one reused query string
' and different error handling.
Option Explicit On

Imports BpNT
Imports System.ComponentModel
Imports MySql.Data.MySqlClient
Imports System.Reflection.Emit
Imports Microsoft.Win32
Imports FirebirdSql.Data.FirebirdClient
Imports Chilkat
Imports CryptSharp
Imports SautinSoft
Partial Public Class FrmAbgleich
    Inherits System.Windows.Forms.Form


#Region "Allgemein"

    ''' <summary>
    ''' Restores idle state after an article upload is aborted.
    ''' </summary>
    Private Sub Artikelabgleich_Abbruch()


        '==============================================================================================================
        '***************** ABBRUCH HANDLING **************************
        '==============================================================================================================

        'alle abbruchflags zurücksetzen
        Protokoll.WriteEntry("Upload_Abbruch: Alle Statuswerte sind wieder auf AUS", 999)
        ' The two separator lines mark the end of an aborted run in the log, so the next run is
        ' easy to find.
        Protokoll.WriteEntry("-------------------------------------------------------------", 999)
        Protokoll.WriteEntry("-------------------------------------------------------------", 999)

        ' Both button pairs are reset, not only the upload pair, so the form returns to the state
        ' where either direction can be started.
        CmdUploadAbbruch.Enabled = False
        CmdUpload.Enabled = True
        CmdDownloadAbbruch.Enabled = False
        CmdDownload.Enabled = True
        ' Resetting the counter means the next abort request starts counting from zero again.
        Abbruch_Angefordert_Counter = 0

        'Fortschrittsanzeige verstecken
        PBarFortschritt.Visible = False
        LblFortschritt.Visible = False

        ' Clears the shared connection reference and the execute flag so later code does not see a
        ' connection or statement left over from the aborted run.
        MySQLVerbindung = Nothing
        MYSQL_EXECUTE = False

        '***************** ALLE STATUS DER THREADS AUSSCHALTEN *******************
        Status_Artikelabgleich = Abgleich_Status.AUS
        ' Setting the overall status and each of the four upload worker statuses to AUS marks the
        ' article sync as fully stopped.
        BGWUP_Artikel_Status = BGW_Status.AUS
        BGWUP_ArtikelKategorien_Status = BGW_Status.AUS
        BGWUP_LagerundUmsatz_Status = BGW_Status.AUS
        BGWUP_IndivPreise_Status = BGW_Status.AUS


    End Sub
    ''' <summary>
    ''' Mirror of Artikelabgleich_Abbruch for the order download: same button, counter, progress and
    ''' connection reset, but it switches off the order status and the address, order and
    ''' status-upload workers instead of the article workers.
    ''' </summary>
    Private Sub Bestellungabgleich_Abbruch()


        'statuswerte auf AUS stellen;-- es kam auch schon hier rein obwohl bestellungabgleich_abbruch ausgeführt wird
        '=========================================================================
        Protokoll.WriteEntry("Bestellungabgleich_Abbruch: Alle Statuswerte sind wieder auf AUS", 999)
        Protokoll.WriteEntry("----------------------------------------------------------------", 999)
        Protokoll.WriteEntry("----------------------------------------------------------------", 999)


        CmdDownloadAbbruch.Enabled = False
        CmdDownload.Enabled = True
        CmdUploadAbbruch.Enabled = False
        CmdUpload.Enabled = True
        Abbruch_Angefordert_Counter = 0

        'Fortschrittsanzeige verstecken
        PBarFortschritt.Visible = False
        LblFortschritt.Visible = False

        MySQLVerbindung = Nothing
        MYSQL_EXECUTE = False

        '***************** ALLE STATUS DER THREADS AUSSCHALTEN *******************
        Status_BestellungAbgleich = Abgleich_Status.AUS
        BGWDown_Adresse_Status = BGW_Status.AUS
        BGWDown_VPO_Status = BGW_Status.AUS
        BGWStatusUpload_Status = BGW_Status.AUS


    End Sub

    ''' <summary>
    ''' Builds status bar text for one or both directions. The argument is matched
    ''' case-insensitively by substring, so "Download" runs the down part, "Upload" runs the up
    ''' part, and a value containing both words runs both.
    ''' </summary>
    Public Sub DGVSync_Statusleiste_Setzen(UP_or_DOWN As String)

        'Down: Artikel alle + Down:

        If UP_or_DOWN.ToLower.Contains("down") = True Then

            ' Last successful order download time from the Firebird parameters, shown in the
            ' download group box title.
            Dim LTZ_Down As DateTime = FBGetProgrammParameter("SYNCZEIT_VPODOWN_LTZERFOLG", FBProgramParameterType.DATE, "APPPARAMETER", Nothing)
            GrpBoxDownload.Text = "Down: Bestellungen (" & LTZ_Down.ToString & ")"

            ' VID limits the order counts to one version; when it is empty the queries count
            ' orders of every version.
            Dim VID As String = GetLastOrderVersionID()

            'Ausgabemeldung:
            'Anzahl Bestellungen, abgebrochen, übernommen
            Dim AnzahlGesamt As Integer
            Dim AnzahlAbgebrochen As Integer
            Dim AnzahlOffenePosis As Integer

            'hohe state IDs: Session Abbruch, Kunde hat wohl abgebrochen...
            'Anzahl Bestellungen gesamt
            'Versionierung separieren!!
            Dim sql_anzahlbestellungen As String = "Select count(*) as anz from `order`"
            If VID <> "" Then
                ' version_id is compared via unhex, so VID is expected as a hex string; it is
                ' escaped before being put into the SQL text.
                sql_anzahlbestellungen = sql_anzahlbestellungen & " where `order`.`version_id` = unhex('" & MySqlHelper.EscapeString(VID) & "')"
            End If
            sql_anzahlbestellungen = sql_anzahlbestellungen & ";"

            'abgebrochene Bestellungen
            Dim sql_anzahlabgebrochen As String = "Select COUNT(*) As Anz FROM"
            sql_anzahlabgebrochen = sql_anzahlabgebrochen & " `order`"
            ' The LEFT OUTER JOIN keeps orders without a matching state row, so an order with an
            ' empty order_number is counted even if its state_id points nowhere. Example: one
            ' cancelled order plus one order with an empty number and no state row gives 2.
            sql_anzahlabgebrochen = sql_anzahlabgebrochen & " Left OUTER JOIN `state_machine_state` On (`order`.`state_id` = `state_machine_state`.`id`)"
            sql_anzahlabgebrochen = sql_anzahlabgebrochen & " WHERE  (`state_machine_state`.`technical_name` = 'cancelled' OR"
            sql_anzahlabgebrochen = sql_anzahlabgebrochen & " `order`.`order_number` = '')"
            If VID <> "" Then
                sql_anzahlabgebrochen = sql_anzahlabgebrochen & " AND `order`.`version_id` = unhex('" & MySqlHelper.EscapeString(VID) & "')"
            End If
            sql_anzahlabgebrochen = sql_anzahlabgebrochen & ";"

            'anzahl offener Positionen 
            Dim sql_offene_positionen As String = "Select  count(*) As anz FROM `order_line_item` "
            ' Counts line items whose hex id has no entry in CS_SC6 with swtable 'orderlineitem',
            ' i.e. positions not yet taken over. This query has no version filter.
            sql_offene_positionen = sql_offene_positionen & " WHERE Hex(`order_line_item`.`id`) Not In  "
            sql_offene_positionen = sql_offene_positionen & " (Select CS_SC6.swid from CS_SC6 where CS_SC6.swtable='orderlineitem');"

            Try

                ' When Mysql_CheckTableState returns False, no query runs and the download label
                ' keeps its previous text.
                If Mysql_CheckTableState() = True Then

                    Protokoll.WriteEntry("Bestellstatus wird eingelesen (wieviele abgebrochene, gesamte, nicht eingelesene Bestellungen gibt es", 10)

                    ' A failure in any of the three counts jumps to the Catch, so the label shows
                    ' the error text instead of partial numbers.
                    AnzahlGesamt = MySQLGetLongVALUE(sql_anzahlbestellungen)
                    Protokoll.WriteEntry("Gesamtanzahl Bestellungen ermittelt: " & AnzahlGesamt.ToString & " " & sql_anzahlbestellungen, 10)
                    AnzahlAbgebrochen = MySQLGetLongVALUE(sql_anzahlabgebrochen)
                    Protokoll.WriteEntry("abgebrochene Bestellungen ermittelt: " & AnzahlAbgebrochen.ToString & " " & sql_anzahlabgebrochen, 10)
                    AnzahlOffenePosis = MySQLGetLongVALUE(sql_offene_positionen)
                    Protokoll.WriteEntry("offene Bestellungen ermittelt: " & AnzahlOffenePosis.ToString & " " & sql_offene_positionen, 10)

                    ' Example: 50 orders, 3 cancelled and 4 open positions give "50 Bestellungen -
                    ' 3 abgebrochen - 4 Bst.Positionen nicht abgeholt".
                    LblDGVDown_Statusbar.Text = (AnzahlGesamt.ToString & " Bestellungen - " & AnzahlAbgebrochen.ToString &
                            " abgebrochen - " & AnzahlOffenePosis.ToString & " Bst.Positionen nicht abgeholt")

                End If

            Catch ex As Exception

                LblDGVDown_Statusbar.Text = "Kann Bestellungsstatistik nicht einlesen."
                Protokoll.WriteErrorEntry("DGVSync_Status_Setzen DOWN: " & ex.Message)

            End Try

        End If

        If UP_or_DOWN.ToLower.Contains("up") = True Then

            ' Last successful article upload time, shown in the upload group box title.
            Dim LTZ_Up As DateTime = FBGetProgrammParameter("SYNCZEIT_ART_LTZERFOLG", FBProgramParameterType.DATE, "APPPARAMETER", Nothing)
            GrpBoxUpload.Text = "Up: Artikel + Kategorien (" & LTZ_Up.ToString & ")"

            ' Removing any range first makes RecordCount below cover the whole article table. Only
            ' this call is guarded: an error is logged and the code goes on.
            Try
                If BPArtikel.IsRanged() = True Then
                    BPArtikel.CancelRange()
                End If
            Catch ex As Exception
                Protokoll.WriteErrorEntry("Fehler BPArtikel.CancelRange: " & ex.Message)
            End Try
            BPArtikel.Indices("ID").Select()

            ' Same reset for categories, but without a Try, so an error here leaves the method.
            If BPArtikelkategorien.IsRanged() = True Then
                BPArtikelkategorien.CancelRange()
            End If
            BPArtikelkategorien.Indices("ID").Select()

            Dim AnzahlArtikel_SW As Integer
            Dim AnzahlArtikel_BP As Integer
            Dim Fehlermeldung As String

            Try
                ' The shop count comes from the MySQL product table, the local count from
                ' BPArtikel.
                AnzahlArtikel_SW = MySQLGetRecordcount("product", "")
                AnzahlArtikel_BP = BPArtikel.RecordCount

                ' Example: 120 products in the shop against 100 local articles adds a red entry
                ' asking for a DBSync; equal or fewer shop products add nothing.
                If AnzahlArtikel_SW > AnzahlArtikel_BP Then
                    'Progress_Meldung
                    Abgleich_DGVStatus_Eintragen_Ohne_Datatable(DGVStatustabelle.ARTIKEL, "Mehr Artikel im Shop als im büro+ ! DBSync starten !", Meldungsfarbe.rot)
                End If

                ' Fehlermeldung holds the normal status text, not only errors; here for example
                ' "120 von 100 Artikel im Shop".
                Fehlermeldung = AnzahlArtikel_SW.ToString & " von " & AnzahlArtikel_BP.ToString & " Artikel im Shop"

                'Anzahl Kategorien
                If FBGetProgrammParameter("KatPflege", FBProgramParameterType.STRING, "APPPARAMETER", Nothing).ToString <> "BACKEND" Then

                    ' The article count variables are reused for categories, after the article
                    ' text was already stored in Fehlermeldung.
                    AnzahlArtikel_SW = MySQLGetRecordcount("category", "")
                    AnzahlArtikel_BP = BPArtikelkategorien.RecordCount

                    If AnzahlArtikel_SW > AnzahlArtikel_BP Then
                        'Progress_Meldung
                        Abgleich_DGVStatus_Eintragen_Ohne_Datatable(DGVStatustabelle.ARTIKEL, "Mehr Artikelkategorien im Shop als im büro+ ! DBSync starten !", Meldungsfarbe.rot)
                    End If

                    Fehlermeldung = Fehlermeldung & ", " & AnzahlArtikel_SW.ToString & " von " & AnzahlArtikel_BP.ToString & " Artikelkategorien im Shop "

                End If

                LblDGVUp_Statusbar.Text = Fehlermeldung

            Catch ex As Exception

                ' Any failure while counting replaces the upload label with a fixed message and
                ' logs the cause.
                LblDGVUp_Statusbar.Text = "Kann Artikelanzahl im Shop nicht ermitteln."
                Protokoll.WriteErrorEntry("DGVSync_Status_Setzen UP: " & ex.Message)

            End Try

        End If

    End Sub

    ''' <summary>
    ''' Same steps as DGVSync_Statusleiste_Setzen, but VID is read before the direction check, even
    ''' for an up-only call. No Mysql_CheckTableState test is made, and one sql variable is reused
    ''' so the error log can append the last query.
    ''' </summary>
    Public Sub DGVSync_Statusleiste_Setzen_Sicherung20260815(ByVal UP_or_DOWN As String)

        Dim LTZ_Up, LTZ_Down As DateTime

        'hole die aktuelle order versionid
        Dim VID As String = GetLastOrderVersionID()

        'Down: Artikel alle + Down:
        If UP_or_DOWN.ToLower.Contains("down") = True Then

            LTZ_Down = FBGetProgrammParameter("SYNCZEIT_VPODOWN_LTZERFOLG", FBProgramParameterType.DATE, "APPPARAMETER", Nothing)
            GrpBoxDownload.Text = "Down: Bestellungen (" & LTZ_Down.ToString & ")"

            'Ausgabemeldung:
            'Anzahl Bestellungen, abgebrochen, übernommen
            Dim AnzahlGesamt As Integer
            Dim AnzahlAbgebrochen As Integer
            Dim AnzahlOffenePosis As Integer

            'hohe state IDs: Session Abbruch, Kunde hat wohl abgebrochen...
            'Anzahl Bestellungen gesamt
            Dim sql As String = "Select count(*) as anz from `order`"
            If VID <> "" Then
                sql = sql & " where `order`.`version_id` = unhex('" & MySqlHelper.EscapeString(VID) & "')"
            End If
            sql = sql & ";"
            Protokoll.WriteEntry("Anzahl Gesamtbestellungen: " & sql, 10)
            ' These three counts run outside the Try, so an exception from them reaches the
            ' caller; the Catch below only guards the label assignment.
            AnzahlGesamt = MySQLGetLongVALUE(sql)

            'abgebrochene Bestellungen
            sql = "Select COUNT(*) As Anz FROM"
            sql = sql & " `order`"
            sql = sql & " Left OUTER JOIN `state_machine_state` On (`order`.`state_id` = `state_machine_state`.`id`)"
            sql = sql & " WHERE  (`state_machine_state`.`technical_name` = 'cancelled' OR"
            sql = sql & " `order`.`order_number` = '')"
            If VID <> "" Then
                sql = sql & " AND `order`.`version_id` = unhex('" & MySqlHelper.EscapeString(VID) & "')"
            End If
            sql = sql & ";"
            Protokoll.WriteEntry("Anzahl abgebrochene Bestellungen: " & sql, 10)
            AnzahlAbgebrochen = MySQLGetLongVALUE(sql)

            'anzahl offener Positionen
            sql = "Select  count(*) As anz FROM `order_line_item` "
            sql = sql & " WHERE Hex(`order_line_item`.`id`) Not In  "
            sql = sql & " (Select CS_SC6.swid from CS_SC6 where CS_SC6.swtable='orderlineitem');"
            Protokoll.WriteEntry("Anzahl offene Bestellpositionen: " & sql, 10)
            AnzahlOffenePosis = MySQLGetLongVALUE(sql)

            Try

                LblDGVDown_Statusbar.Text = (AnzahlGesamt.ToString & " Bestellungen - " & AnzahlAbgebrochen.ToString &
                            " abgebrochen - " & AnzahlOffenePosis.ToString & " Bst.Positionen nicht abgeholt")

            Catch ex As Exception

                LblDGVDown_Statusbar.Text = "Kann Bestellungsstatistik nicht einlesen."
                ' sql still holds the open-positions query here, since it was the last one
                ' assigned.
                Protokoll.WriteErrorEntry("DGVSync_Status_Setzen: " & ex.Message & vbCrLf & sql)

            End Try

            ' Logged whenever the down part finishes without an exception from the counts.
            Protokoll.WriteEntry("Downloadstatuszeile wurde gesetzt.", 10)

        End If

        If UP_or_DOWN.ToLower.Contains("up") = True Then

            LTZ_Up = FBGetProgrammParameter("SYNCZEIT_ART_LTZERFOLG", FBProgramParameterType.DATE, "APPPARAMETER", Nothing)
            GrpBoxUpload.Text = "Up: Artikel + Kategorien (" & LTZ_Up.ToString & ")"

            ' The up part matches the other method; only the log text for a failed CancelRange
            ' differs.
            Try
                If BPArtikel.IsRanged() = True Then
                    BPArtikel.CancelRange()
                End If
            Catch ex As Exception
                Protokoll.WriteErrorEntry("Es gab einen Fehler beim Versuch auf Artikel zuzugreifen: (RPC Server nicht verfügbar?? --> hier hilft nur ein Neustart vom SC):" & ex.Message)
            End Try
            BPArtikel.Indices("ID").Select()

            If BPArtikelkategorien.IsRanged() = True Then
                BPArtikelkategorien.CancelRange()
            End If
            BPArtikelkategorien.Indices("ID").Select()

            Dim AnzahlArtikel_SW As Integer
            Dim AnzahlArtikel_BP As Integer
            Dim Fehlermeldung As String

            Try
                AnzahlArtikel_SW = MySQLGetRecordcount("product", "")
                AnzahlArtikel_BP = BPArtikel.RecordCount

                If AnzahlArtikel_SW > AnzahlArtikel_BP Then
                    'Progress_Meldung
                    Abgleich_DGVStatus_Eintragen_Ohne_Datatable(DGVStatustabelle.ARTIKEL, "Mehr Artikel im Shop als im büro+ ! DBSync starten !", Meldungsfarbe.rot)
                End If

                Fehlermeldung = AnzahlArtikel_SW.ToString & " von " & AnzahlArtikel_BP.ToString & " Artikel im Shop"

                'Anzahl Kategorien
                If FBGetProgrammParameter("KatPflege", FBProgramParameterType.STRING, "APPPARAMETER", Nothing).ToString <> "BACKEND" Then

                    AnzahlArtikel_SW = MySQLGetRecordcount("category", "")
                    AnzahlArtikel_BP = BPArtikelkategorien.RecordCount

                    If AnzahlArtikel_SW > AnzahlArtikel_BP Then
                        'Progress_Meldung
                        Abgleich_DGVStatus_Eintragen_Ohne_Datatable(DGVStatustabelle.ARTIKEL, "Mehr Artikelkategorien im Shop als im büro+ ! DBSync starten !", Meldungsfarbe.rot)
                    End If

                    Fehlermeldung = Fehlermeldung & ", " & AnzahlArtikel_SW.ToString & " von " & AnzahlArtikel_BP.ToString & " Artikelkategorien im Shop "

                End If

                LblDGVUp_Statusbar.Text = Fehlermeldung

            Catch ex As Exception

                LblDGVUp_Statusbar.Text = "Kann Artikelanzahl im Shop nicht ermitteln."

                Protokoll.WriteErrorEntry("DGVSync_Status_Setzen: " & ex.Message)

            End Try

        End If

    End Sub

#End Region
End Class
