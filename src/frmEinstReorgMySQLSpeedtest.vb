' Measures how long a MySQL connection takes for many small statements, driven from a form through
' a BackgroundWorker. The start button passes the combo box text as the worker argument. The
' worker creates a scratch table CSSPEEDTEST, inserts and then deletes that many rows one
' statement at a time, drops the table and times each phase. It sends BGWProgress objects through
' ReportProgress, which the ProgressChanged handler turns into log lines or progress-bar updates
' on the UI thread. RunWorkerCompleted maps Result 100, Result 10, an exception or a cancellation
' to log entries and messages, and closing the form drops any table a cancelled or failed run left
' behind.
Imports ShopConnectFlex6.mdlAllgemein
Imports ShopConnectFlex6.mdlMySQLDatenbank
Public Class FrmEinstReorgMySQLSpeedtest

    ''' <summary>
    ''' Drops a CSSPEEDTEST table left behind when the worker exits early, for example on cancel,
    ''' which leaves without its own drop. Exceptions are swallowed so the form still closes when
    ''' the database cannot be reached.
    ''' </summary>
    Private Sub FrmEinstReorgMySQLSpeedtest_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        Try
            If MySQLExistsTable("CSSPEEDTEST") Then
                MySQLExecuteSQLNonQuery("Drop table CSSPEEDTEST;", False)
            End If
        Catch ex As Exception
        End Try
    End Sub


    ''' <summary>
    ''' Fills the two explanatory labels and preselects 250 rows, one of the two row counts given in
    ''' the reference timings.
    ''' </summary>
    Private Sub FrmEinstReorgMySQLSpeedtest_Load(sender As Object, e As EventArgs) Handles Me.Load
        Dim Text As String
        Text = "Hier haben Sie die Möglichkeit einen Geschwindigkeitstest zu der MySQL Datenbank zu machen." & vbNewLine
        Text &= "Es ist normal, dass die Geschwindigkeit nicht immer 100%ig identisch ist aber eine grobe Einschätzung können Sie hier schon erkennen."
        Text &= "In der verbundeen Datenbank wird eine neue, leere Datenbanktabelle angelegt. (CSSPEEDTEST)" & vbNewLine
        Text &= "Anschließend werden 2 Felder in der Tabelle angelegt: ID (autowert) und Bezeichnung (string) mit 255 Zeichen" & vbNewLine
        Text &= "Im nächsten Schritt werden x Datensätze einzeln per SQL Befehl in der Datenbank angelegt und wieder gelöscht." & vbNewLine
        Text &= "Im letzten Schritt wird die Tabelle wieder gelöscht." & vbNewLine
        Text &= "Hier wird eher die Internetgeschwindigkeit getestet anstatt die Geschwindigkeit des MySQL Servers!"
        LblHinweis.Text = text
        text = "Referenzgeschwindigkeiten:" & vbNewLine
        text &= "Unsere Testsysteme liegen bei www.profihost.de und www.dogado.de." & vbNewLine
        text &= "Das Hosting-Paket ist nicht auf Geschwindigkeit optimiert - aus Erfahrung wissen wir, dass man unsere gemessenen Werte" & vbNewLine
        text &= "um das 3fache beschleunigen kann, wenn das Hosting-Paket stimmt." & vbNewLine
        text &= "Ist Ihr gemessenes Ergebnis deutlich langsamer als unser Ergebnis, dann stimmt etwas nicht..." & vbNewLine & vbNewLine
        text &= "VDSL 100, Profihost, SSH, 250 Datensätze: 33458ms" & vbNewLine
        text &= "VDSL 100, Profihost, SSH, 500 Datensätze: 66404ms" & vbNewLine
        LblReferenzgeschwindigkeit.Text = text
        ComboAnzahlDatensätze.Text = "250"
    End Sub

    ''' <summary>
    ''' The IsBusy guard ignores clicks during a run, since RunWorkerAsync on a busy worker throws.
    ''' The wait cursor set here is reset in RunWorkerCompleted.
    ''' </summary>
    Private Sub CmdTestStart_Click(sender As Object, e As EventArgs) Handles CmdTestStart.Click
        If Not BGWSpeedtest.IsBusy Then
            CmdAbbruch.Enabled = True
            Me.Refresh()
            Cursor.Current = Cursors.WaitCursor
            BGWSpeedtest.RunWorkerAsync(ComboAnzahlDatensätze.Text)
        End If
    End Sub
    ''' <summary>
    ''' Runs on the worker thread, so it touches no controls and reports everything through
    ''' ReportProgress with percent 0; the BGWProgress object carries the real state. Every error
    ''' path jumps to Fertig, which sets Result 10, while a cancel returns with e.Cancel set and no
    ''' Result.
    ''' </summary>
    Private Sub BGWSpeedtest_DoWork(sender As Object, e As System.ComponentModel.DoWorkEventArgs) Handles BGWSpeedtest.DoWork
        Dim ByteArworker As System.ComponentModel.BackgroundWorker
        Dim SQL As String
        Dim Meldung As String
        Dim Fortschritt As New BGWProgress
        Dim Counter As Integer
        Dim SW1 As Stopwatch = New Stopwatch
        Dim ByteAnzahlDatensätze As Integer
        Dim GesamtDauer As Long
        Dim Dauer As Long
        ByteArworker = CType(sender, System.ComponentModel.BackgroundWorker)
        ' Text that is not a whole number makes CInt throw here; BackgroundWorker then passes the
        ' exception to RunWorkerCompleted as e.Error.
        ByteAnzahlDatensätze = CInt(e.Argument)
        Meldung = "Test mit " & ByteAnzahlDatensätze.ToString & " Datensätzen gestartet: " & Now() & vbNewLine & "--------------"
        Fortschritt.Art = BGWProgressArt.MELDUNG
        Fortschritt.Meldung = Meldung
        ByteArworker.ReportProgress(0, Fortschritt)

        'Gibt es die Tabelle bereits? Dann löschen
        Try
            ' Removes a table left by an earlier run so that CREATE TABLE starts from an empty
            ' schema. Errors raised inside this Try are only logged, and the UI learns of them
            ' through Result 10.
            If MySQLExistsTable("CSSPEEDTEST") Then
                SQL = "Drop table CSSPEEDTEST;"
                If Not MySQLExecuteSQLNonQuery(SQL, False) Then
                    Meldung = "Es gab einen Fehler bei Versuch die Tabelle CSSPEEDTEST zunächst zu löschen."
                    Fortschritt.Art = BGWProgressArt.FEHLER
                    Fortschritt.Meldung = Meldung
                    ByteArworker.ReportProgress(0, Fortschritt)
                    Protokoll.WriteEntryProcedure(Meldung, 999)
                    GoTo Fertig
                End If
            End If
        Catch ex As Exception
            Meldung = "Es gab einen Fehler bei Versuch die Tabelle CSSPEEDTEST zunächst zu löschen."
            Protokoll.WriteEntryProcedure(Meldung, 999)
            GoTo Fertig
        End Try


        '1.Schritt Tabelle CSSPEEDTEST anlegen.
        SW1.Reset()
        SW1.Start()
        SQL = "CREATE TABLE CSSPEEDTEST ("
        SQL &= " id bigint AUTO_INCREMENT NOT NULL PRIMARY KEY,"
        SQL &= " bezeichnung varchar(20)"
        SQL &= " ) ENGINE = InnoDB;"
        Try
            ' A false result from the create call ends the run without a message of its own; any
            ' half-created table is dropped first.
            If Not MySQLExecuteSQLNonQuery(SQL, False) Then
                'Tabelle wurde möglicherweise bereits angelegt und noch nicht gelöscht
                If MySQLExistsTable("CSSPEEDTEST") Then
                    SQL = "Drop table CSSPEEDTEST;"
                    MySQLExecuteSQLNonQuery(SQL, False)
                End If
                GoTo Fertig
            End If
        Catch ex As Exception
            Meldung = "Es gab einen Fehler bei Versuch die Tabelle CSSPEEDTEST neu anzulegen. " & ex.Message
            Protokoll.WriteEntryProcedure(Meldung, 999)
            GoTo Fertig
        End Try
        ' GesamtDauer sums only the create, fill and delete phases; the final drop is not timed.
        ' For example, 40 ms + 33000 ms + 400 ms gives a total of 33440 ms.
        Dauer = SW1.ElapsedMilliseconds
        GesamtDauer = Dauer
        Meldung = "Tabelle anlegen: " & Dauer.ToString & " ms"
        Fortschritt.Art = BGWProgressArt.MELDUNG
        Fortschritt.Meldung = Meldung
        ByteArworker.ReportProgress(0, Fortschritt)

        '2. Fülle die Tabelle CSSPEEDTEST mit X Daten
        SW1.Reset()
        SW1.Start()
        ' Cancellation is only polled between phases and after every hundredth row, so a cancel
        ' click takes effect at the next such check.
        If ByteArworker.CancellationPending Then
            e.Cancel = True
            Exit Sub
        End If
        For Counter = 1 To ByteAnzahlDatensätze
            ' Each row stores its counter as text. The delete loop later matches on that value, so
            ' each delete targets the row inserted under the same counter.
            SQL = "insert into CSSPEEDTEST (Bezeichnung) values ('" & Counter.ToString & "');"
            Try
                ' A failed row ends the test with an error, because its timing would not be valid.
                If Not MySQLExecuteSQLNonQuery(SQL, False) Then GoTo Fertig
            Catch ex As Exception
                Meldung = "Es gab einen Fehler beim Füllen der Tabelle CSSPEEDTEST. " & ex.Message
                Protokoll.WriteEntryProcedure(Meldung, 999)
                GoTo Fertig
            End Try
            ' Reports progress every 100 rows, not on every row, to keep the UI thread from being
            ' flooded. With 250 rows, the bar is updated at 100 and 200.
            If Counter Mod 100 = 0 Then
                Fortschritt.Art = BGWProgressArt.FORTSCHRITTSANZEIGE
                Fortschritt.Counter = Counter
                Fortschritt.Rekordanzahl = ByteAnzahlDatensätze
                ByteArworker.ReportProgress(0, Fortschritt)
                If ByteArworker.CancellationPending Then
                    e.Cancel = True
                    Exit Sub
                End If
            End If
        Next
        Dauer = SW1.ElapsedMilliseconds
        GesamtDauer = Dauer + GesamtDauer
        Meldung = "Tabelle mit " & ByteAnzahlDatensätze.ToString & " Daten füllen: " & Dauer.ToString & " ms"
        Fortschritt.Art = BGWProgressArt.MELDUNG
        Fortschritt.Meldung = Meldung
        ByteArworker.ReportProgress(0, Fortschritt)

        ' After the For loop, Counter is one past the limit, so 251 is sent for 250 rows.
        ' ProgressChanged clamps it to 250, so the bar shows full.
        Fortschritt.Art = BGWProgressArt.FORTSCHRITTSANZEIGE
        Fortschritt.Counter = Counter
        Fortschritt.Rekordanzahl = ByteAnzahlDatensätze
        ByteArworker.ReportProgress(0, Fortschritt)
        If ByteArworker.CancellationPending Then
            e.Cancel = True
            Exit Sub
        End If

        '3. Tabelle wieder leeren

        SW1.Reset()
        SW1.Start()
        ' This loop mirrors the insert loop, with the same failure handling and the same progress
        ' and cancel checks every 100 rows.
        For Counter = 1 To ByteAnzahlDatensätze
            SQL = "delete from CSSPEEDTEST where Bezeichnung='" & Counter.ToString & "';"
            Try
                If Not MySQLExecuteSQLNonQuery(SQL, False) Then GoTo Fertig
            Catch ex As Exception
                Meldung = "Es gab einen Fehler beim Leeren der Tabelle CSSPEEDTEST. " & ex.Message
                Protokoll.WriteEntryProcedure(Meldung, 999)
                GoTo Fertig
            End Try
            If Counter Mod 100 = 0 Then
                Fortschritt.Art = BGWProgressArt.FORTSCHRITTSANZEIGE
                Fortschritt.Counter = Counter
                Fortschritt.Rekordanzahl = ByteAnzahlDatensätze
                ByteArworker.ReportProgress(0, Fortschritt)
                If ByteArworker.CancellationPending Then
                    e.Cancel = True
                    Exit Sub
                End If
            End If
        Next
        Dauer = SW1.ElapsedMilliseconds
        GesamtDauer = Dauer + GesamtDauer
        Meldung = "Tabelle mit " & ByteAnzahlDatensätze.ToString & " Daten einzeln löschen: " & Dauer.ToString & " ms"
        Fortschritt.Art = BGWProgressArt.MELDUNG
        Fortschritt.Meldung = Meldung
        ByteArworker.ReportProgress(0, Fortschritt)

        ' Drops the test table once the timings are recorded; a failure here is shown as an error
        ' even though all timings were already reported.
        Try
            If MySQLExistsTable("CSSPEEDTEST") Then
                SQL = "Drop table CSSPEEDTEST;"
                If Not MySQLExecuteSQLNonQuery(SQL, False) Then
                    Meldung = "Es gab einen Fehler bei Versuch die Tabelle CSSPEEDTEST wieder zu löschen."
                    Fortschritt.Art = BGWProgressArt.FEHLER
                    Fortschritt.Meldung = Meldung
                    ByteArworker.ReportProgress(0, Fortschritt)
                    Protokoll.WriteEntryProcedure(Meldung, 999)
                    GoTo Fertig
                End If
            End If
        Catch ex As Exception
            Meldung = "Es gab einen Fehler bei Versuch die Tabelle CSSPEEDTEST wieder zu löschen."
            Protokoll.WriteEntryProcedure(Meldung, 999)
            GoTo Fertig
        End Try

        ' The total is reported before the last cancellation check, so a late cancel still shows
        ' all timings but ends as cancelled, not finished.
        Meldung = "Test beendet - Testtabelle gelöscht - Gesamtzeit: " & GesamtDauer.ToString & " ms"
        Fortschritt.Art = BGWProgressArt.MELDUNG
        Fortschritt.Meldung = Meldung
        ByteArworker.ReportProgress(0, Fortschritt)
        If ByteArworker.CancellationPending Then
            e.Cancel = True
            Exit Sub
        End If
        ' Result 100 marks success for RunWorkerCompleted; every jump to Fertig yields 10 instead.
        e.Result = 100
        Exit Sub
Fertig:
        e.Result = 10
    End Sub

    ''' <summary>
    ''' Runs on the UI thread. MELDUNG lines are put above the existing text, so the newest line is
    ''' on top, while FEHLER lines are appended below.
    ''' </summary>
    Private Sub BGWSpeedtest_ProgressChanged(sender As Object, e As System.ComponentModel.ProgressChangedEventArgs) Handles BGWSpeedtest.ProgressChanged
        Dim Progress As BGWProgress
        Progress = CType(e.UserState, BGWProgress)
        Select Case Progress.Art
            Case BGWProgressArt.MELDUNG
                txtAblauf.Text = Progress.Meldung & vbNewLine & txtAblauf.Text
            Case BGWProgressArt.FEHLER
                txtAblauf.Text &= vbNewLine & Progress.Meldung
            Case BGWProgressArt.FORTSCHRITTSANZEIGE
                If Not PBarFortschritt.Visible Then PBarFortschritt.Visible = True
                ' With a row count of 0, neither loop runs and Rekordanzahl is 0. The bar is then
                ' set to 1 of 1 so that Maximum never becomes 0 below Value.
                If Not Progress.Rekordanzahl <= 0 Then
                    ' This clamp keeps Value within Maximum, which the ProgressBar requires; it
                    ' covers the one-past-the-end counter sent after the insert loop.
                    If Progress.Counter > Progress.Rekordanzahl Then Progress.Counter = Progress.Rekordanzahl
                    PBarFortschritt.Maximum = CInt(Progress.Rekordanzahl)
                    PBarFortschritt.Value = CInt(Progress.Counter)
                Else
                    PBarFortschritt.Maximum = 1
                    PBarFortschritt.Value = 1
                End If
        End Select
    End Sub

    '' Hier wird der BGW beendet.
    '' Einfache DataGrid Version
    Private Sub BGWSpeedtest_RunWorkerCompleted(sender As Object, e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles BGWSpeedtest.RunWorkerCompleted

        '' Gab es einen Fehler?
        Dim Txt As String
        ''Nachrichten...
        If e.Error IsNot Nothing Then
            Txt = "Ein Fehler ist beim Speedtest aufgetreten." & vbNewLine
            Txt &= e.Error.Message
            txtAblauf.Text = "Fehler!" & vbNewLine & txtAblauf.Text
            Protokoll.WriteErrorEntry("BGWSpeedtest: " & Txt)
            MessageBox.Show(Txt, "FEHLER", MessageBoxButtons.OK, MessageBoxIcon.Error)
            ''Abbruch war das Ergebnis...
        ElseIf e.Cancelled Then
            Protokoll.WriteEntry("BGWSpeedtest: ABBRUCH", 999)
            txtAblauf.Text = "Abbruch" & vbNewLine & txtAblauf.Text
        ElseIf CInt(e.Result) = 100 Then
            Protokoll.WriteEntry("BGWSpeedtest: FERTIG", 999)
        Else
            Txt = "Ein Fehler ist beim Speedtest aufgetreten." & vbNewLine
            txtAblauf.Text = "Fehler!" & vbNewLine & txtAblauf.Text
            Protokoll.WriteErrorEntry("BGWSpeedtest: " & Txt)
            MessageBox.Show(Txt, "FEHLER", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End If
        'Code to update the UI

        PBarFortschritt.Visible = False
        ' This reset runs on every outcome, so the cancel button, the progress bar and the cursor
        ' always return to their idle state.
        CmdAbbruch.Enabled = False
        Cursor.Current = Cursors.Default
    End Sub


    ''' <summary>
    ''' Only sets CancellationPending; the worker checks it at its next check point and then ends
    ''' with e.Cancel set.
    ''' </summary>
    Private Sub CmdAbbruch_Click(sender As Object, e As EventArgs) Handles CmdAbbruch.Click
        BGWSpeedtest.CancelAsync()
    End Sub

End Class
