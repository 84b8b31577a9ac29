''' <summary>
''' Prüft die Voraussetzungen, auf denen Artikel- und Bestellabgleich aufbauen: erreichbare
''' Einstellungsdatenbank, erreichbare Shopdatenbank, Shopware ab 6.3.2.0 (6320) und die
''' Zuordnungstabelle CS_SC6 im Shop. Das Ergebnis steht danach in PRECHECKOK; der Abgleich läuft nur
''' mit PRECHECKOK = True.
''' </summary>
Public Class FrmVoraussetzungenPrüfen

    Private Sub FrmVoraussetzungenPrüfen_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        Voraussetzungen_Pruefen()
    End Sub

    Private Sub CmdPruefen_Click(sender As Object, e As EventArgs) Handles CmdPruefen.Click
        Voraussetzungen_Pruefen()
    End Sub

    Private Sub CmdSchliessen_Click(sender As Object, e As EventArgs) Handles CmdSchliessen.Click
        Close()
    End Sub

    ''' <summary>Wie beim Abgleich: nach dem Schließen ist das Menü des Hauptfensters wieder bedienbar.</summary>
    Private Sub FrmVoraussetzungenPrüfen_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        FrmHauptForm.MenueDarstellung(True)
    End Sub

    ''' <summary>
    ''' Führt alle Prüfungen aus, listet ihr Ergebnis und speichert in PRECHECKOK, ob alle bestanden sind.
    ''' </summary>
    Public Function Voraussetzungen_Pruefen() As Boolean
        Dim AlleOK As Boolean
        Dim MySQLOK As Boolean
        Cursor = Cursors.WaitCursor
        LstErgebnis.Items.Clear()
        AlleOK = Pruefschritt("Einstellungsdatenbank erreichbar", FBCheckFBConnection("APPPARAMETER", Nothing))
        MySQLOK = Pruefschritt("Shopdatenbank (MySQL) erreichbar", Mysql_CheckTableState())
        ' Wie in Statusbar_Eintragen wird die Version nur geholt, solange keine bekannt ist.
        If SWVersioninteger < 6000 Then
            Try
                Shopware6_GetSWVersion()
            Catch ex As Exception
            End Try
        End If
        AlleOK = Pruefschritt("Shopware Version mindestens 6320 (erkannt: " & SWVersioninteger.ToString & ")", SWVersioninteger >= 6320) And AlleOK
        AlleOK = Pruefschritt("Zuordnungstabelle CS_SC6 in der Shopdatenbank", MySQLOK AndAlso Shopware6_Check_CS_SC6_Table()) And MySQLOK And AlleOK

        FBSetProgrammParameter("PRECHECKOK", FBProgramParameterType.BOOLEAN, AlleOK, "APPPARAMETER", Nothing)
        If AlleOK Then
            LblGesamt.Text = "Alle Voraussetzungen sind erfüllt."
            LblGesamt.BackColor = Color.LightGreen
        Else
            LblGesamt.Text = "Nicht alle Voraussetzungen sind erfüllt - bitte die bemängelten Punkte korrigieren und erneut prüfen."
            LblGesamt.BackColor = Color.LightPink
        End If
        Protokoll.WriteEntry("Voraussetzungen prüfen: " & LblGesamt.Text, 999)
        Cursor = Cursors.Default
        Return AlleOK
    End Function

    Private Function Pruefschritt(Text As String, Ergebnis As Boolean) As Boolean
        LstErgebnis.Items.Add(If(Ergebnis, "OK       ", "FEHLER   ") & Text)
        Return Ergebnis
    End Function

End Class
