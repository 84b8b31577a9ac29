''' <summary>
''' Lets the user inspect and purge pending media-upload entries. It reads the MediaQueue table, or
''' the FTPQueue table when MediaQueue is absent or the program name is SHOPCONNECTOXID. Dgvaufbauen
''' picks the table, stores its name in FBTabellenname, fills the shared FBDataset under the name
''' "MediaQueue" and binds the grid. The delete, repair and export handlers rely on that field and
''' dataset, and the delete and repair handlers call Dgvaufbauen again afterwards. Selected rows
''' become a comma-separated ID list in TxtFTPID, which the single-delete button splits into one
''' DELETE per ID.
''' </summary>
Public Class FrmEinstReorgFTPBPQueue

  ''' <summary>
  ''' Real name of the queue table chosen by the last Dgvaufbauen call; delete-all and CSV export
  ''' use it, while the dataset table is always named "MediaQueue".
  ''' </summary>
  Dim FBTabellenname As String

  Private Sub FrmEinstReorgFTPBPQueue_Load(sender As Object, e As EventArgs) Handles MyBase.Load

  End Sub
  Private Sub FrmEinstReorgFTPBPQueue_Shown(sender As Object, e As EventArgs) Handles MyBase.Shown
    Protokoll.WriteEntry("Modul: Einstellungen->Reorg FTPQueue wurde aufgerufen", 999)
    Meldung = "Hier können Sie einsehen, welche Medien Dateien zum Upload anstehen." & vbNewLine
    Meldung += "die Daten können markiert - und dann gelöscht werden."
    LblHinweis.Text = Meldung
    Call Dgvaufbauen()

    ' The selector is a fixed literal, so only the first case is taken: bottom panel 95 high,
    ' right panel collapsed to zero width.
    Select Case "SC6:"
      Case "SC6:"
        PanelUnten.Height = 95
        PanelRechts.Width = 0
      Case Else
        PanelUnten.Height = 150
        PanelRechts.Width = 30

    End Select

  End Sub

  Sub Dgvaufbauen()
    ' Grid and delete button stay locked during the reload and are re-enabled only once rows were
    ' found.
    DGVKorrekturen.Enabled = False
    CmdKorrektur.Enabled = False
    CmdShopIDZuweisung.Visible = False


    ' The old ID list refers to rows of the previous load, so it is cleared first.
    TxtFTPID.Text = ""
    Dim SQL As String
    ' Both conditions must hold for MediaQueue; in either query the key column comes first, so the
    ' selection handler can read column 0.
    If FBCheckIfTableExists("MediaQueue") And Not CSProgrammName = "SHOPCONNECTOXID" Then
      FBTabellenname = "MediaQueue"
      SQL = "SELECT "
      SQL = SQL & " MEDIAQUEUE.ID,"
      SQL = SQL & " MEDIAQUEUE.BPID,"
      SQL = SQL & " MEDIAQUEUE.TABLENAME,"
      SQL = SQL & " MEDIAQUEUE.ZUWEISEN_ZU_SWID,"
      SQL = SQL & " MEDIAQUEUE.DATEI,"
      SQL = SQL & " MEDIAQUEUE.PRIO,"
      SQL = SQL & " MEDIAQUEUE.CHANGETIME,"
      SQL = SQL & " MEDIAQUEUE.BILDNUMMER,"
      SQL = SQL & " MEDIAQUEUE.META_ALTTEXT,"
      SQL = SQL & " MEDIAQUEUE.META_TITLE,"
      SQL = SQL & " MEDIAQUEUE.BPNR"
      SQL = SQL & " FROM"
      SQL = SQL & " MEDIAQUEUE;"
    Else
      FBTabellenname = "FTPQueue"
      ' The repair button appears only when at least one FTPQUEUE row has an empty SHOPID.
      If FBGetRecordcount("FTPQUEUE", "SELECT COUNT(*) AS ANZ FROM FTPQUEUE where FTPQUEUE.SHOPID='';") > 0 Then
        CmdShopIDZuweisung.Visible = True
      End If
      SQL = " Select "
      SQL = SQL & " FTPQUEUE.FTPID,"
      SQL = SQL & " FTPQUEUE.SHOPID,"
      SQL = SQL & " FTPQUEUE.TABLENAME,"
      SQL = SQL & " FTPQUEUE.FIELDNAME,"
      SQL = SQL & " FTPQUEUE.FILENAME,"
      SQL = SQL & " FTPQUEUE.DESTPATH,"
      SQL = SQL & " FTPQUEUE.DESTTNPATH,"
      SQL = SQL & " FTPQUEUE.ARTNR,"
      SQL = SQL & " FTPQUEUE.DOCTYPE,"
      SQL = SQL & " FTPQUEUE.NR,"
      SQL = SQL & " FTPQUEUE.PRIO,"
      SQL = SQL & " FTPQUEUE.CHECKSIZE,"
      SQL = SQL & " FTPQUEUE.DELETESOURCE,"
      SQL = SQL & " FTPQUEUE.CHANGETIME,"
      SQL = SQL & " FTPQUEUE.UPLOADTIME"
      SQL = SQL & " FROM"
      SQL = SQL & " FTPQUEUE;"
    End If

    ' Both queries land in the dataset table "MediaQueue", so the code below does not depend on
    ' which queue was read.
    FBFillDataset("MediaQueue", 15, "", SQL)
    ' If the fill produced no table, Tables returns Nothing and reading Rows throws; the catch
    ' logs message and SQL, hides the list controls and leaves.
    Try
      Dim Anzahl As Integer = FBDataset.Tables("MediaQueue").Rows.Count
    Catch ex As Exception
      Meldung = "Ein Fehler ist aufgetreten beim Versuch die Medien Warteschlange zu ermitteln."
      Protokoll.WriteErrorEntry(Meldung & ex.Message & vbNewLine & SQL)
      DGVKorrekturen.Visible = False
      LblFTPDaten.Visible = False
      TxtFTPID.Visible = False
      CmdKorrektur.Visible = False
      CmdAllekorrigieren.Visible = False
      MessageBox.Show(Meldung)
      Exit Sub
    End Try

    ' An empty queue hides the same controls as the failure case, so no delete button is offered
    ' with nothing to delete.
    If FBDataset.Tables("MediaQueue").Rows.Count = 0 Then
      Meldung = "Keine Mediendaten in der Warteschlange gefunden."
      DGVKorrekturen.Visible = False
      LblFTPDaten.Visible = False
      TxtFTPID.Visible = False
      CmdKorrektur.Visible = False
      CmdAllekorrigieren.Visible = False
      MessageBox.Show(Meldung)
      Exit Sub
    End If
    DGVKorrekturen.Enabled = True
    DGVKorrekturen.Visible = True
    LblFTPDaten.Visible = True
    TxtFTPID.Visible = True
    CmdKorrektur.Visible = True
    CmdKorrektur.Enabled = True
    CmdAllekorrigieren.Visible = True

    DGVKorrekturen.ShowGridHeader = False
    DGVKorrekturen.ShowInsertRow = False
    DGVKorrekturen.ShowRowHeader = False
    DGVKorrekturen.ShowInsertRow = False
    DGVKorrekturen.ShowTotalRow = False
    DGVKorrekturen.ShowFilterRow = False
    DGVKorrekturen.AllowBanding = False
    DGVKorrekturen.AllowDeleting = False

    DGVKorrekturen.DataSource = FBDataset.Tables("MediaQueue")
    DGVKorrekturen.AutoBinding = True
    DGVKorrekturen.DataBind()
    DGVKorrekturen.ShowStatusRow = True
    DGVKorrekturen.StatusRowText = "Anzahl: " & FBDataset.Tables("MediaQueue").Rows.Count.ToString

  End Sub

  Private Sub DGVKorrekturen_CellClick(source As Object, e As PureComponents.EntrySet.Lists.LightGrid.CellClickEventArgs) Handles DGVKorrekturen.CellClick
    Call DGVTabellenfelderClick(e)

  End Sub

  Private Sub DGVKorrekturen_ColumnBound(sender As Object, e As PureComponents.EntrySet.Lists.LightGrid.ColumnBoundEventArgs) Handles DGVKorrekturen.ColumnBound
    Dim I As Integer = e.Column.Index
    'Des geht so net gscheid
    If DGVKorrekturen.Columns.Item(I).DataType.ToString.ToUpper = "DATE" Then
      ' Only columns whose type name, uppercased, equals "DATE" get the day.month.year time
      ' format.
      DGVKorrekturen.Columns.Item(I).Format = "dd.MM.yyyy HH:mm:ss tt"
    End If
  End Sub

  Private Sub DGVKorrekturen_RowSelected(sender As Object, e As PureComponents.EntrySet.Lists.LightGrid.RowSelectedEventArgs) Handles DGVKorrekturen.RowSelected
    ' Row selection is wrapped into click event arguments so it refreshes the ID list the same way
    ' a cell click does.
    Dim EE As New PureComponents.EntrySet.Lists.LightGrid.CellClickEventArgs(e.Cell)
    Call DGVKorrekturen_CellClick(DGVKorrekturen, EE)
  End Sub
  Private Sub DGVKorrekturen_MouseWheel(sender As Object, e As MouseEventArgs) Handles DGVKorrekturen.MouseWheel
    If PureLightGridMouseScroll(e, DGVKorrekturen) >= 0 Then DGVKorrekturen.Invalidate()
  End Sub

  ''' <summary>
  ''' Ignores its argument and rebuilds the list from every selected row's column 0 text; with rows
  ''' 12 and 15 selected the text becomes "12,15", with none it stays empty.
  ''' </summary>
  Sub DGVTabellenfelderClick(Zelle As PureComponents.EntrySet.Lists.LightGrid.CellClickEventArgs)

    Dim FTPID As String = ""

    Dim p As Integer = 0
    For p = 0 To DGVKorrekturen.Rows.Count - 1
      If DGVKorrekturen.Rows.Item(p).Selected Then
        FTPID = FTPID & StringNOTDBNull(DGVKorrekturen.Rows.Item(p).Cells(0).Text) & ","
      End If
    Next
    If FTPID.EndsWith(",") Then FTPID = Strings.Left(FTPID, FTPID.Length - 1)
    TxtFTPID.Text = FTPID

  End Sub

  Private Sub CmdKorrektur_Click(sender As Object, e As EventArgs) Handles CmdKorrektur.Click
    'Den zu Löschenden Datensatz entfernen
    If TxtFTPID.Text = "" Then
      Meldung = "Es ist keine Zeile mit einer Medien-Datei markiert."
      MessageBox.Show(Meldung)
      Exit Sub
    End If
    Meldung = "Sind Sie sicher, dass die markierten Medien-Daten aus der Uploadwarteschlange gelöscht werden sollen - die Bilder / Dokumente werden dann nicht hochgeladen."
    If MessageBox.Show(Meldung, "löschen?", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2, 0, False) = DialogResult.Yes Then
      Dim SQL As String

      ' Splitting restores one entry per selected row; "12,15" gives two DELETE statements.
      Dim FTPIDS() As String = TxtFTPID.Text.Split(",")
      pbarFortschritt.Visible = True
      pbarFortschritt.Minimum = 0
      ' Maximum is one above the count, so with 3 IDs the bar ends at 3 of 4 and Value never
      ' exceeds Maximum.
      pbarFortschritt.Maximum = FTPIDS.Length + 1
      Dim Zähler As Integer = 0
      For Each FTPID As String In FTPIDS
        If FBTabellenname = "MediaQueue" Then
          ' MediaQueue IDs are compared as numbers via Val and CLng, while FTPQueue IDs are quoted
          ' text with apostrophes doubled.
          SQL = "Delete from MediaQueue where ID=" & CLng(Val(FTPID)).ToString & ";"
        Else
          SQL = "Delete from FTPQueue where FTPID='" & FTPID.Replace("'", "''") & "';"
        End If
        FBExecuteSQLNonQuery(SQL)
        Zähler = Zähler + 1
        pbarFortschritt.Value = Zähler
      Next
      pbarFortschritt.Visible = False
      Call Dgvaufbauen()
    End If
  End Sub
  Private Sub CmdAllekorrigieren_Click(sender As Object, e As EventArgs) Handles CmdAllekorrigieren.Click
    Meldung = "Sollen wirklich alle anstehenden Medien Uploaddaten gelöscht werden?"
    If MessageBox.Show(Meldung, "Alle löschen?", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2, 0, False) = DialogResult.No Then Exit Sub
    Dim SQL As String

    ' Deletes every row of whichever table the last load used.
    SQL = "Delete from " & FBTabellenname & ";"
    FBExecuteSQLNonQuery(SQL)

    Call Dgvaufbauen()

  End Sub
  Private Sub CmdCSVExport_Click(sender As Object, e As EventArgs) Handles CmdCSVExport.Click
    Call ExportDataset2CSV_Dialog(FBDataset, FBTabellenname)
  End Sub

  Private Sub CmdShopIDZuweisung_Click(sender As Object, e As EventArgs) Handles CmdShopIDZuweisung.Click

    Meldung = "Es gibt offensichtlich Einträge in dieser Tabelle, bei denen keine ShopID des Datensatzes vorhanden ist." & vbNewLine
    Meldung += "Dieses Dokument könnte niemals einem Datensatz im Shop zugewiesen werden." & vbNewLine
    Meldung += "Diese Routine versucht die Fehler zu korrigieren." & vbNewLine
    Meldung += "Starten?"


    If MessageBox.Show(Meldung, "Reparieren?", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = DialogResult.No Then Exit Sub

    ' Only entries for table ARTIKEL are handled, since the lookup below goes by article number.
    Dim SQL As String = "Select * from FTPQueue where FTPQueue.ShopID = '' and TABLENAME='ARTIKEL';"
    FBFillDataset("Medien", 29, "", SQL)

    ' No table means the fill failed; zero rows means nothing is left to repair, so the button is
    ' hidden.
    If IsNothing(FBDataset.Tables("Medien")) Then Exit Sub
    If FBDataset.Tables("Medien").Rows.Count = 0 Then
      CmdShopIDZuweisung.Visible = False
      Exit Sub
    End If
    Dim Artnr As String
    pbarFortschritt.Maximum = FBDataset.Tables("Medien").Rows.Count + 1
    pbarFortschritt.Value = 0
    pbarFortschritt.Visible = True
    ' "MEDIEN" finds the table filled as "Medien" because DataSet name lookup falls back to a
    ' case-insensitive match.
    For Each Row As System.Data.DataRow In FBDataset.Tables("MEDIEN").Rows

      ' Backslashes and apostrophes are doubled for the MySQL literal; an empty result leaves the
      ' entry unchanged.
      Artnr = MySQLGetStringVALUE("Select OXID from oxarticles where oxarticles.oxartnum='" & Row("ARTNR").ToString.Trim.Replace("\", "\\").Replace("'", "''") & "';")
      If Not Artnr = "" Then
        SQL = "Update FTPQUEUE set SHOPID='" & Artnr.Replace("'", "''") & "' where FTPQueue.FTPID='" & Row("FTPID").ToString.Replace("'", "''") & "';"
        FBExecuteSQLNonQuery(SQL)
      End If
      ' The progress update is wrapped so a failure there cannot stop the loop; Refresh repaints
      ' the form during the run.
      Try
        pbarFortschritt.Value += 1
        Me.Refresh()
      Catch ex As Exception
      End Try
    Next
    pbarFortschritt.Visible = False
    ' The reload re-checks for empty shop IDs, so the button stays visible only if some entries
    ' could not be matched.
    Call Dgvaufbauen()
    MessageBox.Show("Alles abgearbeitet - wenn jetzt bei einem Artikeldatensatz noch keine ShopID vorhanden ist, dann ist der Artikel nicht im Shop, dann kann hier nichts repariert werden.")

  End Sub
End Class
