' Lets the user start a database sync from the reconciliation form and decides whether a sync is
' due. The sync button handler pauses media processing and the reconciliation timer. It refuses to
' start while any upload or download background worker reports LAEUFT. Otherwise it clears three
' lists, sets DBSync_gestartet and shows FrmDBSync. It then colours the button from DBSyncCheck
' and restores the paused state. DGVEinstellen sets up both grids and shows the stored
' last-success times in the status tables and group box captions.
Option Explicit On

Imports MySql.Data.MySqlClient
Imports FirebirdSql.Data.FirebirdClient
Imports System.ComponentModel

Partial Public Class FrmAbgleich
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The button caption is the only state kept: "Debug" switches to SC6Icon and caption "Dbg",
    ''' and any other caption switches back to SC6IconROT and "Debug".
    ''' </summary>
    Private Sub CmdDebug_Click(sender As Object, e As EventArgs) Handles CmdDebug.Click
        If CmdDebug.Text = "Debug" Then
            FrmHauptForm.Icon = My.Resources.SC6Icon
            CmdDebug.Text = "Dbg"
        Else
            FrmHauptForm.Icon = My.Resources.SC6IconROT
            CmdDebug.Text = "Debug"
        End If
    End Sub


    Private Sub CmdDBSync_Click(sender As Object, e As EventArgs) Handles CmdDBSync.Click
        Dim Meldung As String
        ' The checkbox state is saved before it is cleared, so it can be restored at the end
        ' whichever branch runs.
        Dim ChkMediaaubarbeitenchecked As Boolean
        ChkMediaaubarbeitenchecked = ChkMediaabarbeiten.Checked
        ChkMediaabarbeiten.Checked = False
        ' Media queue and reconciliation timer are paused here, and TimerAbgleich is re-enabled at
        ' the end even if it was off before the click.
        MediaQueueStartTimer("STOP")
        TimerAbgleich.Enabled = False

        'Hier wird 6002 oder 6001 oder 6004 geliefert - bis V5 gab es mal SWVersioninteger 506001
        If SWVersioninteger < 6000 Then
            ' Any value below 6000, such as 0, stops here; the older 506001 form is above 6000 and
            ' would pass this check.
            MessageBox.Show("Shopware Version kann nicht ausgelesen werden!")
        ElseIf BGWUP_ArtikelKategorien_Status = BGW_Status.LAEUFT Or BGWUP_Artikel_Status = BGW_Status.LAEUFT Or
               BGWUP_Adresse_Status = BGW_Status.LAEUFT Or BGWUP_DokUpload_Status = BGW_Status.LAEUFT Or
               BGWUP_IndivPreise_Status = BGW_Status.LAEUFT Or BGWUP_LagerundUmsatz_Status = BGW_Status.LAEUFT Then
            ' Any running upload worker blocks the sync; the message goes to both status tables
            ' and to the log.
            Meldung = "Während eines Artikelabgleichs kann kein DBSync erstellt werden"
            Abgleich_DGVStatus_Eintragen_Ohne_Datatable(DGVStatustabelle.BESTELLUNG, Meldung, Meldungsfarbe.hellrot)
            Abgleich_DGVStatus_Eintragen_Ohne_Datatable(DGVStatustabelle.ARTIKEL, Meldung, Meldungsfarbe.hellrot)
            Protokoll.WriteEntryProcedure(Meldung, 999)
        ElseIf BGWDown_Adresse_Status = BGW_Status.LAEUFT Or BGWDown_VPO_Status = BGW_Status.LAEUFT Or
               BGWStatusUpload_Status = BGW_Status.LAEUFT Then
            ' Running download or status-upload workers block the sync in the same way.
            Meldung = "Während eines Bestellabgleichs kann kein DBSync erstellt werden"
            Abgleich_DGVStatus_Eintragen_Ohne_Datatable(DGVStatustabelle.BESTELLUNG, Meldung, Meldungsfarbe.hellrot)
            Abgleich_DGVStatus_Eintragen_Ohne_Datatable(DGVStatustabelle.ARTIKEL, Meldung, Meldungsfarbe.hellrot)
            Protokoll.WriteEntryProcedure(Meldung, 999)
        Else
            ' These lists are cleared before FrmDBSync is shown, so the sync starts with empty
            ' lists.
            HerstellerBereitsBearbeitetList.Clear()
            CategoryBereitsGeprüftList.Clear()
            ProductIDBereitsGeprüftList.Clear()
            DBSync_gestartet = True
            ' An exception while showing the form is swallowed, and the code after the If still
            ' runs.
            Try
                FrmDBSync.Visible = True
            Catch ex As Exception
            End Try

        End If

        ' Runs in every branch, including refusals: pink means a sync is due, green means it is
        ' not.
        If DBSyncCheck() = True Then
            CmdDBSync.BackColor = Color.LightPink
        Else
            CmdDBSync.BackColor = Color.LightGreen
        End If

        ' These four buttons are enabled after every click, whatever branch ran.
        CmdAdressdublette.Enabled = True
        CmdDownload.Enabled = True
        CmdMediaQueue.Enabled = True
        CmdUpload.Enabled = True

        ' The checkbox is only set back when it was checked before; otherwise it stays cleared.
        If ChkMediaaubarbeitenchecked = True Then ChkMediaabarbeiten.Checked = True
        TimerAbgleich.Enabled = True
    End Sub

    ''' <summary>
    ''' Returns True when a sync is due; as a side effect it always makes CmdDBSync visible.
    ''' </summary>
    Public Function DBSyncCheck() As Boolean
        Dim tageseit As Integer
        Dim DBSyncLetzteZeit As Date

        'Unterscheiden, ob es ein automatischer Abgleich ist, oder ein Abgleich gestartet von Aussen (Prozessaufruf) 
        If ProgrammStartParameter = "dbsync" Then
            ' A process start with the parameter "dbsync" forces True without reading the stored
            ' interval or date.
            DBSyncCheck = True
        Else
            ' The interval is read as a double and converted to an integer, with 0 used when the
            ' value is DBNull; 0 means never sync.
            tageseit = IntegerNotDBNull(FBGetProgrammParameter("INTERVALLDBSYNCTAGE", FBProgramParameterType.DOUBLE, "APPPARAMETER", Nothing), 0)
            If tageseit = 0 Then
                Protokoll.WriteEntry("Es ist explizit eingestellt, dass niemals ein DBSync zu machen ist!", 999)
                DBSyncCheck = False
            Else
                DBSyncLetzteZeit = CDate(FBGetProgrammParameter("DBSyncDatum", FBProgramParameterType.DATE, "APPPARAMETER", Nothing))
                ' The sync is due once last sync plus the interval lies in the past, e.g. last
                ' sync Monday 10:00 with an interval of 7 becomes due after the next Monday 10:00.
                If DateAdd(DateInterval.Day, tageseit, DBSyncLetzteZeit) < Now() Then
                    DBSyncCheck = True 'Ein DBSync muss stattfinden!
                Else
                    DBSyncCheck = False
                End If
            End If
        End If
        CmdDBSync.Visible = True
    End Function

    ''' <summary>
    ''' Reads four last-success timestamps, then gives the download and upload grids the same layout
    ''' and status lines.
    ''' </summary>
    Public Sub DGVEinstellen()
        'Download = Bestellungen
        Dim VPODOWN_LTZERFOLG As Date
        Dim ADRESSEDOWN_LTZERFOLG As Date
        VPODOWN_LTZERFOLG = CDate(FBGetProgrammParameter("SYNCZEIT_VPODOWN_LTZERFOLG", FBProgramParameterType.DATE, "APPPARAMETER", Nothing))
        ADRESSEDOWN_LTZERFOLG = CDate(FBGetProgrammParameter("SYNCZEIT_ADRESSEDOWN_LTZERFOLG", FBProgramParameterType.DATE, "APPPARAMETER", Nothing))
        Dim SYNCZEIT_ART_LTZERFOLG As Date
        Dim SYNCZEIT_KAT_LTZERFOLG As Date
        SYNCZEIT_ART_LTZERFOLG = CDate(FBGetProgrammParameter("SYNCZEIT_ART_LTZERFOLG", FBProgramParameterType.DATE, "APPPARAMETER", Nothing))
        SYNCZEIT_KAT_LTZERFOLG = CDate(FBGetProgrammParameter("SYNCZEIT_KAT_LTZERFOLG", FBProgramParameterType.DATE, "APPPARAMETER", Nothing))
        ' Programmatic sort mode lets column 0 be sorted from code; it sorts descending and is
        ' then hidden, so the order stays while the internal ID is not shown.
        DGVDownload.Columns(0).SortMode = DataGridViewColumnSortMode.Programmatic 'ProgrammaticSortAllowed
        DGVDownload.Sort(DGVDownload.Columns(0), ListSortDirection.Descending) 'Sortierspalte definieren
        DGVDownload.RowHeadersVisible = False ' Zeilenkopfspalte nicht anzeigen
        DGVDownload.AlternatingRowsDefaultCellStyle.BackColor = Color.Gainsboro
        ' Column 3 wraps its text, and AllCells row sizing lets rows grow to fit the wrapped text.
        DGVDownload.Columns(3).DefaultCellStyle.WrapMode = DataGridViewTriState.True
        DGVDownload.AutoSizeRowsMode = DataGridViewAutoSizeRowsMode.AllCells ' Zeilenhöhe automatisch anpassen
        DGVDownload.SelectionMode = DataGridViewSelectionMode.FullRowSelect  'Ganze Zeile wird markiert/selektiert beim Click irgendwo in eine Zeile
        DGVDownload.Columns(0).Visible = False ' Bei Dokumentnummern interne VorgangsID nicht zeigen
        DGVDownload.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.AllCells
        DGVDownload.AllowUserToResizeColumns = True
        DGVDownload.Columns(3).ReadOnly = False
        DGVDownload.Columns(3).Resizable = DataGridViewTriState.True
        ' Two timestamps and a separator are appended to the order status table in this order.
        Abgleich_DGVStatus_Eintragen_Ohne_Datatable(DGVStatustabelle.BESTELLUNG, "Letzter Abgleich Adressen: " & ADRESSEDOWN_LTZERFOLG.ToString(), Meldungsfarbe.hellgrün)
        Abgleich_DGVStatus_Eintragen_Ohne_Datatable(DGVStatustabelle.BESTELLUNG, "Letzter Abgleich Vorgangpositionen: " & VPODOWN_LTZERFOLG.ToString(), Meldungsfarbe.hellgrün)
        Abgleich_DGVStatus_Eintragen_Ohne_Datatable(DGVStatustabelle.BESTELLUNG, "-----------------------------------------", Meldungsfarbe.hellgrün)
        ' The caption uses the order-position time, not the address time.
        GrpBoxDownload.Text = "Down: Bestellungen (" & VPODOWN_LTZERFOLG.ToString() & ")"

        'Upload = Artikel und Kategorien  - wir setzen auch den Artikel Upload Zeit Aufzeichung mit ein
        DGVUpload.Columns(0).SortMode = DataGridViewColumnSortMode.Programmatic 'ProgrammaticSortAllowed
        ' These settings mirror the download grid's, so a layout change in one grid usually
        ' belongs in the other too.
        DGVUpload.Sort(DGVUpload.Columns(0), ListSortDirection.Descending) 'Sortierspalte definieren
        DGVUpload.RowHeadersVisible = False ' Zeilenkopfspalte nicht anzeigen
        DGVUpload.AlternatingRowsDefaultCellStyle.BackColor = Color.Gainsboro
        DGVUpload.Columns(3).DefaultCellStyle.WrapMode = DataGridViewTriState.True
        DGVUpload.AutoSizeRowsMode = DataGridViewAutoSizeRowsMode.AllCells ' Zeilenhöhe automatisch anpassen
        DGVUpload.SelectionMode = DataGridViewSelectionMode.FullRowSelect  'Ganze Zeile wird markiert/selektiert beim Click irgendwo in eine Zeile
        DGVUpload.Columns(0).Visible = False ' Bei Dokumentnummern interne VorgangsID nicht zeigen
        DGVUpload.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.AllCells
        DGVUpload.AllowUserToResizeColumns = True
        DGVUpload.Columns(3).ReadOnly = False
        DGVUpload.Columns(3).Resizable = DataGridViewTriState.True
        ' Both article and category times are listed, but the caption below shows only the article
        ' time.
        Abgleich_DGVStatus_Eintragen_Ohne_Datatable(DGVStatustabelle.ARTIKEL, "Letzter Abgleich Artikel: " & SYNCZEIT_ART_LTZERFOLG.ToString(), Meldungsfarbe.hellgrün)
        Abgleich_DGVStatus_Eintragen_Ohne_Datatable(DGVStatustabelle.ARTIKEL, "Letzter Abgleich Kategorien: " & SYNCZEIT_KAT_LTZERFOLG.ToString(), Meldungsfarbe.hellgrün)
        Abgleich_DGVStatus_Eintragen_Ohne_Datatable(DGVStatustabelle.ARTIKEL, "-----------------------------------------", Meldungsfarbe.hellgrün)
        GrpBoxUpload.Text = "Up: Artikel + Kategorien (" & SYNCZEIT_ART_LTZERFOLG.ToString() & ")"
    End Sub

End Class
