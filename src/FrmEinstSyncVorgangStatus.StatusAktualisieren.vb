' Synchronises the local VORGANGSTATUS table with the order, payment and delivery states read from
' the shop's MySQL database, then writes fixed rule texts into the Vorgabe column and saves time
' settings for each status area. The refresh handler runs three phases in a fixed order. First it
' inserts or updates each shop state, keyed by its hex StatusID. Then it deletes local rows whose
' StatusID is empty or no longer exists in the shop. Finally it overwrites Vorgabe for a fixed
' list of technical names. The three area radio buttons also decide which parameter key the two
' time combo boxes write to.
Partial Public Class FrmEinstSyncVorgangStatus
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Each click repeats the full synchronisation, so running it twice gives the same result. Rows
    ''' already present keep their id and Bereich, but their Vorgabe texts for the listed technical
    ''' names are rewritten every time.
    ''' </summary>
    Private Sub CmdStatusAktualisieren_Click(sender As System.Object, e As System.EventArgs) Handles CmdStatusAktualisieren.Click
        Dim SQLStatement As String
        Dim V As String

        Dim Myrow As System.Data.DataRow

        Dim drow As System.Data.DataRow

        Dim StatusNeuAnlegen As Boolean
        Dim StatusWertGrund As String

        ' The wait cursor is reset both inside the success branch and at the end of the method, so
        ' it is restored even when the shop table cannot be read.
        Cursor.Current = Cursors.WaitCursor

        SQLStatement = "SELECT "
        SQLStatement = SQLStatement & " `state_machine_state_translation`.`name` AS `Statusbezeichnung`,"
        ' hex() turns the binary shop id into text, so it can be stored in the local StatusID
        ' column and compared as a quoted string. The delete check turns it back with unhex().
        SQLStatement = SQLStatement & " hex(`state_machine_state`.`id`) as StatusID,"
        SQLStatement = SQLStatement & " `state_machine`.`technical_name` AS `Bereich`,"
        SQLStatement = SQLStatement & " `state_machine_state`.`technical_name`"
        SQLStatement = SQLStatement & " FROM"
        SQLStatement = SQLStatement & " `state_machine_state`"
        SQLStatement = SQLStatement & " INNER JOIN `state_machine` ON (`state_machine_state`.`state_machine_id` = `state_machine`.`id`)"
        SQLStatement = SQLStatement & " INNER JOIN `state_machine_state_translation` ON (`state_machine_state`.`id` = `state_machine_state_translation`.`state_machine_state_id`)"
        SQLStatement = SQLStatement & " WHERE"
        ' The inner join on translations in the main language means a shop state with no
        ' translation in that language returns no row at all. Such a state is never inserted, and
        ' its local row is not refreshed by name.
        SQLStatement = SQLStatement & " `state_machine_state_translation`.`language_id` = unhex('" & HauptspracheID & "')"
        SQLStatement = SQLStatement & " AND "
        ' Only these three state machines are read; they are the same three names the Select Case
        ' below maps to BESTELL, BEZAHL and LIEFER.
        SQLStatement = SQLStatement & " (`state_machine`.`technical_name`='order.state' or `state_machine`.`technical_name`='order_transaction.state' or `state_machine`.`technical_name`='order_delivery.state');"
        ' The result is read back by the table name "state" from MySQLDataset; if that table is
        ' absent, the whole refresh is skipped silently.
        MySQLFillDataset("state", 39, "", SQLStatement, "")
        'Prüfen ob die Datentabelle Status abgefragt werden kann
        If IsNothing(MySQLDataset.Tables("state")) = True Then
        Else
            Protokoll.WriteEntry("Anzahl: " & MySQLDataset.Tables("state").Rows.Count.ToString & " Status wurden aus dem Shop eingelesen - Gegenprüfung mit der lokalen Datenbanktabelle wird gestartet.", Logfile.EreignisTypen.Information)
            'Gehe alle ShopStati durch
            For Each Myrow In MySQLDataset.Tables("state").Rows
                ' StatusID is the only matching key between shop and local data. Single quotes are
                ' doubled so the value stays inside the SQL string literal.
                SQLStatement = "Select id from VORGANGSTATUS where Vorgangstatus.StatusID='" & Myrow("StatusID").ToString.Replace("'", "''") & "';"
                ' A returned id of 0 is taken to mean no local row exists yet for this StatusID,
                ' which leads to an insert instead of an update.
                If FBGetIDVALUE(SQLStatement, Nothing) = 0 Then
                    'Anlegen - ist es neu gibt es natürlich nicht im Sprachsystem
                    SQLStatement = "Insert into Vorgangstatus (Bereich,Vorgangstatus,StatusID,TECHNICAL_NAME) values ("
                    ' Lower-casing lets the Select Case match the technical name even if the shop
                    ' returns it in different case.
                    V = Myrow("Bereich").ToString.ToLower
                    Select Case V
                        Case "order.state"
                            SQLStatement = SQLStatement & "'BESTELL',"
                        Case "order_transaction.state"
                            SQLStatement = SQLStatement & "'BEZAHL',"
                        Case "order_delivery.state"
                            SQLStatement = SQLStatement & "'LIEFER',"
                        Case Else
                            ' This marker is a sentinel, not SQL. The statement is checked for it
                            ' below and is never executed while it is present, so an unknown area
                            ' creates no row.
                            SQLStatement = SQLStatement & "FEHLERFEHLERFEHLER"
                    End Select
                    ' The values are appended in the same order as the column list: Bereich,
                    ' Vorgangstatus, StatusID, TECHNICAL_NAME. Each one is quoted and has its
                    ' single quotes doubled.
                    SQLStatement = SQLStatement & "'" & Myrow("Statusbezeichnung").ToString.Replace("'", "''") & "',"
                    SQLStatement = SQLStatement & "'" & Myrow("StatusID").ToString.Replace("'", "''") & "',"
                    SQLStatement = SQLStatement & "'" & Myrow("TECHNICAL_NAME").ToString.Replace("'", "''") & "'"
                    SQLStatement = SQLStatement & " );"
                    If SQLStatement.Contains("FEHLERFEHLERFEHLER") = False Then
                        FBExecuteSQLNonQuery(SQLStatement, Nothing, "")
                    Else
                        ' The row is skipped with a message, and the loop continues with the next
                        ' shop state.
                        MessageBox.Show("Der Status: " & Myrow("Statusbezeichnung").ToString & " konnte nicht angelegt werden - der Bereich wurde nicht erkannt. Erst auf Bestell- / Liefer- / Bezahlstatus klicken!")
                    End If

                Else
                    'Update
                    SQLStatement = "Update Vorgangstatus set Vorgangstatus.TECHNICAL_NAME = '" & Myrow("Technical_Name").ToString.Replace("'", "''") & "', Vorgangstatus.Vorgangstatus='" & Myrow("Statusbezeichnung").ToString.Replace("'", "''") & "' where Vorgangstatus.StatusID='" & Myrow("StatusID").ToString.Replace("'", "''") & "';"
                    ' An update refreshes only the display name and the technical name. Bereich
                    ' and the local id stay as they were, so references to the id are kept.
                    FBExecuteSQLNonQuery(SQLStatement, Nothing, "")
                End If
            Next Myrow
            'Löschprozess anschmeißen
            SQLStatement = "Select ID,StatusID from Vorgangstatus;"
            ' The local table is reloaded after the inserts, so new rows are checked as well. They
            ' are found in the shop and survive the delete pass.
            FBFillDataset("VORGANGSTATUS", 28, "", SQLStatement, "", Nothing, Nothing)
            'Prüfen ob die Datentabelle Vorgangstatus abgefragt werden kann
            If IsNothing(FBDataset.Tables("VORGANGSTATUS")) = True Then
            Else
                'Gehe alle lokalen Status durch und suche im Shop
                For Each drow In FBDataset.Tables("Vorgangstatus").Rows
                    ' True marks the current local row for deletion further down; it is reset for
                    ' every row.
                    StatusNeuAnlegen = False
                    ' StatusID is read as text. An empty or null value becomes an empty string and
                    ' goes straight to deletion without a shop query.
                    StatusWertGrund = drow("StatusID").ToString

                    If StatusWertGrund <> "" Then
                        ' This is one shop query per local row. Backslashes are doubled before
                        ' quotes, which keeps the value intact inside a MySQL string literal. For
                        ' example, StatusID 0A1B becomes unhex('0A1B').
                        SQLStatement = "Select hex(id) from state_machine_state where state_machine_state.id=unhex('" & StatusWertGrund.Replace("\", "\\").Replace("'", "''") & "');"
                        ' An empty result is treated as "not found in the shop". The local row is
                        ' then deleted, because it refers to a state the shop no longer has.
                        If MySQLGetStringVALUE(SQLStatement) = "" Then
                            'Es wurde kein DB-Eintrag gefunden
                            StatusNeuAnlegen = True
                        End If
                    Else
                        'Es wird kein Status vorgehalten - darf nicht sein - muss gelöscht werden
                        StatusNeuAnlegen = True
                    End If
                    If StatusNeuAnlegen = True Then
                        ' The local id is numeric and is appended without quotes.
                        SQLStatement = "Delete from Vorgangstatus where Vorgangstatus.id=" & drow("id").ToString
                        FBExecuteSQLNonQuery(SQLStatement, Nothing, "")
                    End If
                Next drow

                ' Each Vorgabe text is built from "key: value" lines joined with vbNewLine. It is
                ' written by matching Bereich and technical_name, so if no such row exists, the
                ' update simply changes nothing. Any hand-made change to these rows is overwritten
                ' on every refresh.
                Dim Vorgabestring As String

                'Bestellstatus: cancelled (Storniert)
                'Angepasste Vorgabe: diesen Status niemals setzen "angehakt"
                Vorgabestring = "Priorität: 100" & vbNewLine
                Vorgabestring = Vorgabestring & "diesen Status niemals setzen: angehakt"

                SQLStatement = "Update Vorgangstatus set Vorgabe='" & Vorgabestring & "' where Vorgangstatus.Bereich='BESTELL' and Vorgangstatus.technical_name='cancelled';"
                FBExecuteSQLNonQuery(SQLStatement, Nothing, "")

                'Bestellstatus: open (Offen)
                'Angepasste Vorgabe: diesen Status niemals setzen "angehakt"
                Vorgabestring = "Priorität: 100" & vbNewLine
                Vorgabestring = Vorgabestring & "diesen Status niemals setzen: angehakt"

                SQLStatement = "Update Vorgangstatus set Vorgabe='" & Vorgabestring & "' where Vorgangstatus.Bereich='BESTELL' and Vorgangstatus.technical_name='open';"
                FBExecuteSQLNonQuery(SQLStatement, Nothing, "")


                'Angepasste Vorgabe "completed (abgeschlossen)"
                Vorgabestring = "Priorität: 10" & vbNewLine
                Vorgabestring = Vorgabestring & "Finaler Status: angehakt" & vbNewLine
                Vorgabestring = Vorgabestring & "Vorgang: nicht vorhanden" & vbNewLine
                ' The IF expression is stored as plain text; nothing in this method evaluates it.
                Vorgabestring = Vorgabestring & "Vorgangarchiv: IF(CS_VORGANGARCHIV_Vorgangart_vorhanden(Vorgangart: Rechnung_I)=True,True,False)" & vbNewLine
                Vorgabestring = Vorgabestring & "Versand: nicht vorhanden" & vbNewLine
                Vorgabestring = Vorgabestring & "Versandarchiv: Lieferschein und Rechnung angehakt" & vbNewLine
                Vorgabestring = Vorgabestring & "offene Posten: nicht vorhanden" & vbNewLine
                Vorgabestring = Vorgabestring & "offene Postenarchiv: Lieferschein und Rechnung angehakt" & vbNewLine

                SQLStatement = "Update Vorgangstatus set Vorgabe='" & Vorgabestring & "' where Vorgangstatus.Bereich='BESTELL' and Vorgangstatus.technical_name='completed';"
                FBExecuteSQLNonQuery(SQLStatement, Nothing, "")


                'Angepasste Vorgabe "in_progress (In Bearbeitung)"
                Vorgabestring = "Priorität: 20" & vbNewLine
                Vorgabestring = Vorgabestring & "Vorgang: IF(CS_VORGANG_Vorgangart_vorhanden(Vorgangart:Bestellung_vom_Kunden)=True,True,False)" & vbNewLine
                Vorgabestring = Vorgabestring & "Vorgangarchiv: nicht vorhanden" & vbNewLine
                Vorgabestring = Vorgabestring & "Versand: nicht prüfen" & vbNewLine
                Vorgabestring = Vorgabestring & "Versandarchiv: nicht prüfen" & vbNewLine
                Vorgabestring = Vorgabestring & "offene Posten: nicht prüfen" & vbNewLine
                Vorgabestring = Vorgabestring & "offene Postenarchiv: nicht prüfen"

                SQLStatement = "Update Vorgangstatus set Vorgabe='" & Vorgabestring & "' where Vorgangstatus.Bereich='BESTELL' and Vorgangstatus.technical_name='in_progress';"
                FBExecuteSQLNonQuery(SQLStatement, Nothing, "")


                'Lieferstatus: returned (Retourniert)
                'Angepasste Vorgabe: diesen Status niemals setzen "angehakt"
                Vorgabestring = "Priorität: 100" & vbNewLine
                Vorgabestring = Vorgabestring & "diesen Status niemals setzen: angehakt"

                SQLStatement = "Update Vorgangstatus set Vorgabe='" & Vorgabestring & "' where Vorgangstatus.Bereich='LIEFER' and Vorgangstatus.technical_name='returned';"
                FBExecuteSQLNonQuery(SQLStatement, Nothing, "")

                'Lieferstatus: open (Offen)
                'Angepasste Vorgabe: diesen Status niemals setzen "angehakt"
                Vorgabestring = "Priorität: 100" & vbNewLine
                Vorgabestring = Vorgabestring & "diesen Status niemals setzen: angehakt"

                SQLStatement = "Update Vorgangstatus set Vorgabe='" & Vorgabestring & "' where Vorgangstatus.Bereich='LIEFER' and Vorgangstatus.technical_name='open';"
                FBExecuteSQLNonQuery(SQLStatement, Nothing, "")

                'Lieferstatus: returned_partially (Teilweise retourniert)
                'Angepasste Vorgabe: diesen Status niemals setzen "angehakt"
                Vorgabestring = "Priorität: 100" & vbNewLine
                Vorgabestring = Vorgabestring & "diesen Status niemals setzen: angehakt"

                SQLStatement = "Update Vorgangstatus set Vorgabe='" & Vorgabestring & "' where Vorgangstatus.Bereich='LIEFER' and Vorgangstatus.technical_name='returned_partially';"
                FBExecuteSQLNonQuery(SQLStatement, Nothing, "")

                'Lieferstatus: cancelled (Storniert)
                'Angepasste Vorgabe: diesen Status niemals setzen "angehakt"
                Vorgabestring = "Priorität: 100" & vbNewLine
                Vorgabestring = Vorgabestring & "diesen Status niemals setzen: angehakt"

                SQLStatement = "Update Vorgangstatus set Vorgabe='" & Vorgabestring & "' where Vorgangstatus.Bereich='LIEFER' and Vorgangstatus.technical_name='cancelled';"
                FBExecuteSQLNonQuery(SQLStatement, Nothing, "")


                'Angepasste Vorgabe: shipped_partially (Teilweise versandt)
                Vorgabestring = "Priorität: 20" & vbNewLine
                Vorgabestring = Vorgabestring & "Vorgang: nicht prüfen" & vbNewLine
                Vorgabestring = Vorgabestring & "Vorgangarchiv: nicht prüfen" & vbNewLine
                Vorgabestring = Vorgabestring & "Versand: Lieferschein und Rechnung angehakt" & vbNewLine
                Vorgabestring = Vorgabestring & "Versandarchiv: Lieferschein und Rechnung angehakt" & vbNewLine
                Vorgabestring = Vorgabestring & "offene Posten: nicht prüfen" & vbNewLine
                Vorgabestring = Vorgabestring & "offene Postenarchiv: nicht prüfen"

                SQLStatement = "Update Vorgangstatus set Vorgabe='" & Vorgabestring & "' where Vorgangstatus.Bereich='LIEFER' and Vorgangstatus.technical_name='shipped_partially';"
                FBExecuteSQLNonQuery(SQLStatement, Nothing, "")


                'Angepasste Vorgabe: shipped (Versandt)
                Vorgabestring = "Priorität: 10" & vbNewLine
                Vorgabestring = Vorgabestring & "Finaler Status: angehakt" & vbNewLine
                Vorgabestring = Vorgabestring & "Vorgang: nicht prüfen" & vbNewLine
                Vorgabestring = Vorgabestring & "Vorgangarchiv: nicht prüfen" & vbNewLine
                Vorgabestring = Vorgabestring & "Versand: nicht vorhanden" & vbNewLine
                Vorgabestring = Vorgabestring & "Versandarchiv: Lieferschein und Rechnung angehakt" & vbNewLine
                Vorgabestring = Vorgabestring & "offene Posten: nicht prüfen" & vbNewLine
                Vorgabestring = Vorgabestring & "offene Postenarchiv: nicht prüfen"

                SQLStatement = "Update Vorgangstatus set Vorgabe='" & Vorgabestring & "' where Vorgangstatus.Bereich='LIEFER' and Vorgangstatus.technical_name='shipped';"
                FBExecuteSQLNonQuery(SQLStatement, Nothing, "")


                'Bezahlstatus: cancelled (Storniert)
                'Angepasste Vorgabe: diesen Status niemals setzen "angehakt"
                Vorgabestring = "Priorität: 100" & vbNewLine
                Vorgabestring = Vorgabestring & "diesen Status niemals setzen: angehakt"

                SQLStatement = "Update Vorgangstatus set Vorgabe='" & Vorgabestring & "' where Vorgangstatus.Bereich='BEZAHL' and Vorgangstatus.technical_name='cancelled';"
                FBExecuteSQLNonQuery(SQLStatement, Nothing, "")


                'Bezahlstatus: reminded (Erinnert)
                'Angepasste Vorgabe: diesen Status niemals setzen "angehakt"
                Vorgabestring = "Priorität: 100" & vbNewLine
                Vorgabestring = Vorgabestring & "diesen Status niemals setzen: angehakt"

                SQLStatement = "Update Vorgangstatus set Vorgabe='" & Vorgabestring & "' where Vorgangstatus.Bereich='BEZAHL' and Vorgangstatus.technical_name='reminded';"
                FBExecuteSQLNonQuery(SQLStatement, Nothing, "")

                'Bezahlstatus: chargeback (Rückbuchung)
                'Angepasste Vorgabe: diesen Status niemals setzen "angehakt"
                Vorgabestring = "Priorität: 100" & vbNewLine
                Vorgabestring = Vorgabestring & "diesen Status niemals setzen: angehakt"

                SQLStatement = "Update Vorgangstatus set Vorgabe='" & Vorgabestring & "' where Vorgangstatus.Bereich='BEZAHL' and Vorgangstatus.technical_name='chargeback';"
                FBExecuteSQLNonQuery(SQLStatement, Nothing, "")

                'Bezahlstatus: in_progress (In Bearbeitung)
                'Angepasste Vorgabe: diesen Status niemals setzen "angehakt"
                Vorgabestring = "Priorität: 100" & vbNewLine
                Vorgabestring = Vorgabestring & "diesen Status niemals setzen: angehakt"

                SQLStatement = "Update Vorgangstatus set Vorgabe='" & Vorgabestring & "' where Vorgangstatus.Bereich='BEZAHL' and Vorgangstatus.technical_name='in_progress';"
                FBExecuteSQLNonQuery(SQLStatement, Nothing, "")

                'Bezahlstatus: authorized (Genehmigt)
                'Angepasste Vorgabe: diesen Status niemals setzen "angehakt"
                Vorgabestring = "Priorität: 100" & vbNewLine
                Vorgabestring = Vorgabestring & "diesen Status niemals setzen: angehakt"

                SQLStatement = "Update Vorgangstatus set Vorgabe='" & Vorgabestring & "' where Vorgangstatus.Bereich='BEZAHL' and Vorgangstatus.technical_name='authorized';"
                FBExecuteSQLNonQuery(SQLStatement, Nothing, "")


                'Bezahlstatus: paid (Bezahlt)
                Vorgabestring = "Priorität: 10" & vbNewLine
                Vorgabestring = Vorgabestring & "Finaler Status: angehakt" & vbNewLine
                Vorgabestring = Vorgabestring & "Vorgang: nicht prüfen" & vbNewLine
                Vorgabestring = Vorgabestring & "Vorgangarchiv: nicht prüfen" & vbNewLine
                Vorgabestring = Vorgabestring & "Versand: nicht prüfen" & vbNewLine
                Vorgabestring = Vorgabestring & "Versandarchiv: nicht prüfen" & vbNewLine


                ' Unlike paid_partially further down, this line also ticks "nicht vorhanden" for
                ' the open items.
                Vorgabestring = Vorgabestring & "offene Posten: Lieferschein und Rechnung angehakt, nicht vorhanden angehakt" & vbNewLine
                Vorgabestring = Vorgabestring & "offene Postenarchiv: Lieferschein und Rechnung angehakt"

                SQLStatement = "Update Vorgangstatus set Vorgabe='" & Vorgabestring & "' where Vorgangstatus.Bereich='BEZAHL' and Vorgangstatus.technical_name='paid';"
                FBExecuteSQLNonQuery(SQLStatement, Nothing, "")


                'Bezahlstatus: refunded_partially (Teilweise erstattet)
                'Angepasste Vorgabe: diesen Status niemals setzen "angehakt"
                Vorgabestring = "Priorität: 100" & vbNewLine
                Vorgabestring = Vorgabestring & "diesen Status niemals setzen: angehakt"

                SQLStatement = "Update Vorgangstatus set Vorgabe='" & Vorgabestring & "' where Vorgangstatus.Bereich='BEZAHL' and Vorgangstatus.technical_name='refunded_partially';"
                FBExecuteSQLNonQuery(SQLStatement, Nothing, "")

                'Bezahlstatus: refunded (Erstattet)
                'Angepasste Vorgabe: diesen Status niemals setzen "angehakt"
                Vorgabestring = "Priorität: 100" & vbNewLine
                Vorgabestring = Vorgabestring & "diesen Status niemals setzen: angehakt"

                SQLStatement = "Update Vorgangstatus set Vorgabe='" & Vorgabestring & "' where Vorgangstatus.Bereich='BEZAHL' and Vorgangstatus.technical_name='refunded';"
                FBExecuteSQLNonQuery(SQLStatement, Nothing, "")


                'Bezahlstatus: failed (Fehlgeschlagen)
                'Angepasste Vorgabe: diesen Status niemals setzen "angehakt"
                Vorgabestring = "Priorität: 100" & vbNewLine
                Vorgabestring = Vorgabestring & "diesen Status niemals setzen: angehakt"

                SQLStatement = "Update Vorgangstatus set Vorgabe='" & Vorgabestring & "' where Vorgangstatus.Bereich='BEZAHL' and Vorgangstatus.technical_name='failed';"
                FBExecuteSQLNonQuery(SQLStatement, Nothing, "")


                'Bezahlstatus: open (Offen)
                'Angepasste Vorgabe: diesen Status niemals setzen "angehakt"
                Vorgabestring = "Priorität: 100" & vbNewLine
                Vorgabestring = Vorgabestring & "diesen Status niemals setzen: angehakt"

                SQLStatement = "Update Vorgangstatus set Vorgabe='" & Vorgabestring & "' where Vorgangstatus.Bereich='BEZAHL' and Vorgangstatus.technical_name='open';"
                FBExecuteSQLNonQuery(SQLStatement, Nothing, "")

                'Paid_partially
                Vorgabestring = "Priorität: 20" & vbNewLine
                Vorgabestring = Vorgabestring & "Vorgang: nicht prüfen" & vbNewLine
                Vorgabestring = Vorgabestring & "Vorgangarchiv: nicht prüfen" & vbNewLine
                Vorgabestring = Vorgabestring & "Versand: nicht prüfen" & vbNewLine
                Vorgabestring = Vorgabestring & "Versandarchiv: nicht prüfen" & vbNewLine

                Vorgabestring = Vorgabestring & "offene Posten: Lieferschein und Rechnung angehakt" & vbNewLine
                Vorgabestring = Vorgabestring & "offene Postenarchiv: Lieferschein und Rechnung angehakt"

                SQLStatement = "Update Vorgangstatus set Vorgabe='" & Vorgabestring & "' where Vorgangstatus.Bereich='BEZAHL' and Vorgangstatus.technical_name='paid_partially';"
                FBExecuteSQLNonQuery(SQLStatement, Nothing, "")

                ' Lieferstatus is checked first and Bestellstatus last, so Bestellstatus is the
                ' selection left after the refresh.
                RadLieferstatus.Checked = True
                RadBestellstatus.Checked = True
                ' The cursor is reset before the message box, so the wait cursor is not shown
                ' while the user reads the confirmation.
                Cursor.Current = Cursors.Default
                MessageBox.Show("Status wurden aktualisiert")

            End If

        End If
        ' This line is reached on both paths, including the one where the shop table could not be
        ' read and no message was shown.
        Cursor.Current = Cursors.Default

    End Sub


    ''' <summary>
    ''' The chosen start time is saved as a string under the key of the checked area. For example,
    ''' with RadBezahlstatus checked and "08:00" selected, STATUS_BEZAHL_UHRZEITVON is set to
    ''' "08:00". If no area button is checked, nothing is saved.
    ''' </summary>
    Private Sub ComboUhrzeitVon_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles ComboUhrzeitVon.SelectedIndexChanged
        If RadBestellstatus.Checked = True Then
            FBSetProgrammParameter("STATUS_BESTELL_UHRZEITVON", FBProgramParameterType.STRING, ComboUhrzeitVon.Text, "APPPARAMETER", Nothing)
        End If
        If RadBezahlstatus.Checked = True Then
            FBSetProgrammParameter("STATUS_BEZAHL_UHRZEITVON", FBProgramParameterType.STRING, ComboUhrzeitVon.Text, "APPPARAMETER", Nothing)
        End If
        If RadLieferstatus.Checked = True Then
            FBSetProgrammParameter("STATUS_LIEFER_UHRZEITVON", FBProgramParameterType.STRING, ComboUhrzeitVon.Text, "APPPARAMETER", Nothing)
        End If
    End Sub

    ''' <summary>
    ''' This mirrors the start-time handler for the end time and writes the matching ...UHRZEITBIS
    ''' key. Each of the three checks runs on its own, so the key written depends only on which
    ''' button is checked when the selection changes.
    ''' </summary>
    Private Sub ComboUhrzeitBis_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles ComboUhrzeitBis.SelectedIndexChanged
        If RadBestellstatus.Checked = True Then
            FBSetProgrammParameter("STATUS_BESTELL_UHRZEITBIS", FBProgramParameterType.STRING, ComboUhrzeitBis.Text, "APPPARAMETER", Nothing)
        End If
        If RadBezahlstatus.Checked = True Then
            FBSetProgrammParameter("STATUS_BEZAHL_UHRZEITBIS", FBProgramParameterType.STRING, ComboUhrzeitBis.Text, "APPPARAMETER", Nothing)
        End If
        If RadLieferstatus.Checked = True Then
            FBSetProgrammParameter("STATUS_LIEFER_UHRZEITBIS", FBProgramParameterType.STRING, ComboUhrzeitBis.Text, "APPPARAMETER", Nothing)
        End If

    End Sub
End Class
