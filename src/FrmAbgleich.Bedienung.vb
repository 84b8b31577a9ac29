' Handles user actions on the sync form and loads the field-mapping tables. Logging can be
' switched between verbose and off, and running download and upload workers can be cancelled, with
' repeated clicks escalating to a forced abort. The duplicate-address dialog opens only while no
' order or article sync worker is active. Nine queries against FELDZUWEISUNGEN are loaded into
' named datasets, split by target table and direction. DublettenButton_Anzeige and
' CmdAdressdublette_Click share the button text as state: the click handler ignores clicks while
' the text is exactly the zero-duplicates wording that the display routine sets.
Imports System.ComponentModel
Imports combit.ListLabel19
Imports FirebirdSql.Data.FirebirdClient
Imports MySql.Data.MySqlClient
Imports PureComponents.EntrySet
Imports PureComponents.VatValidator
Imports SautinSoft


Partial Public Class FrmAbgleich
  Inherits System.Windows.Forms.Form

  ''' <summary>
  ''' Sets the logging level from the menu item's check mark: level 10 while it is checked,
  ''' otherwise 0.
  ''' </summary>
  Private Sub ToolStripMenuItemMaximaleProtokollierung_Click(sender As Object, e As EventArgs) Handles ToolStripMenuItemMaximaleProtokollierung.Click

    If ToolStripMenuItemMaximaleProtokollierung.Checked Then
      Protokoll_Protokollierstufe = 10
    Else
      Protokoll_Protokollierstufe = 0
    End If

  End Sub
  ''' <summary>
  ''' Escalating cancel: each click raises Abbruch_Angefordert_Counter, and the counter is never
  ''' reset in this handler. The first three clicks only request cooperative cancellation. From the
  ''' fourth click on, any worker that is still busy is replaced and the sync is torn down.
  ''' </summary>
  Private Sub CmdDownloadAbbruch_Click(Sender As Object, e As EventArgs) Handles CmdDownloadAbbruch.Click


    Abbruch_Angefordert_Counter += 1

    ' CancelAsync only sets CancellationPending, so a worker stops only when its DoWork code
    ' checks that flag. That is why repeated clicks can still find the workers busy.
    If BGWDown_Adresse.IsBusy Then BGWDown_Adresse.CancelAsync()
    If BGWDown_VPO.IsBusy Then BGWDown_VPO.CancelAsync()

    If BGWStatusUpload.IsBusy Then BGWStatusUpload.CancelAsync()

    ' The running count is shown in the status grid, so a user sees "Abbruch (1)", "Abbruch (2)"
    ' and so on.
    Abgleich_DGVStatus_Eintragen_Ohne_Datatable(DGVStatustabelle.BESTELLUNG, "Abbruch (" & Abbruch_Angefordert_Counter.ToString & ")", Meldungsfarbe.hellrot)

    ' Example: clicks one to three only log "Abbruch (n)". The fourth click logs "Abbruch (4)"
    ' followed by "Abbruch erzwungen!", and every later click repeats the forced path.
    If Abbruch_Angefordert_Counter > 3 Then

      Abgleich_DGVStatus_Eintragen_Ohne_Datatable(DGVStatustabelle.BESTELLUNG, "Abbruch erzwungen!", Meldungsfarbe.rot)

      ' Dispose does not stop a DoWork thread that is already running; the field simply points to
      ' a fresh worker afterwards. The new instance enables progress and cancellation, so a later
      ' ReportProgress or CancelAsync on it does not throw InvalidOperationException.
      If BGWDown_Adresse.IsBusy Then
        BGWDown_Adresse.Dispose()
        BGWDown_Adresse = New BackgroundWorker
        BGWDown_Adresse.WorkerReportsProgress = True
        BGWDown_Adresse.WorkerSupportsCancellation = True
      End If
      If BGWDown_VPO.IsBusy Then
        BGWDown_VPO.Dispose()
        BGWDown_VPO = New BackgroundWorker
        BGWDown_VPO.WorkerReportsProgress = True
        BGWDown_VPO.WorkerSupportsCancellation = True
      End If

      If BGWStatusUpload.IsBusy Then
        BGWStatusUpload.Dispose()
        BGWStatusUpload = New BackgroundWorker
        BGWStatusUpload.WorkerReportsProgress = True
        BGWStatusUpload.WorkerSupportsCancellation = True
      End If
      ' Both flags are cleared before the MySQL connection is closed and
      ' Bestellungabgleich_Abbruch runs.
      MYSQL_EXECUTE = False
      FB_EXECUTE = False
      MySQLVerbindung_Trennen()

      Bestellungabgleich_Abbruch()
    End If

  End Sub
  ''' <summary>
  ''' Runs nine selects with an identical column list, each filling one named dataset. Every query
  ''' keeps only rows whose FELDZUWEISUNG is non-empty and whose invisible is 0, sorted by Feldname.
  ''' Callers that use these datasets depend on this having run first.
  ''' </summary>
  Public Sub Feldzuweisungen_Einmalig_Einlesen()

    'Einmalig beim Programmstart auszuführen
    Dim SQL As String = "Select "
    SQL &= " FELDZUWEISUNGEN.ID,FELDZUWEISUNGEN.FELDNAME, FELDZUWEISUNGEN.FELDTYP, FELDZUWEISUNGEN.QUELLTABELLE, FELDZUWEISUNGEN.ZIELTABELLE, FELDZUWEISUNGEN.FELDZUWEISUNG, FELDZUWEISUNGEN.FELDNOUPDATE,"
    SQL &= " FELDZUWEISUNGEN.HTML, FELDZUWEISUNGEN.HTML_SCHRIFTART, FELDZUWEISUNGEN.CHANGETIME, FELDZUWEISUNGEN.INAKTIV, FELDZUWEISUNGEN.FELDLAENGE, FELDZUWEISUNGEN.USEDIDENTIFIERS, FELDZUWEISUNGEN.SUBSHOP,"
    SQL &= " FELDZUWEISUNGEN.PROTOKOLLSTUFE,FELDZUWEISUNGEN.PREISGRUPPE,FELDZUWEISUNGEN.SPRACHE"
    ' The UP queries match zielTabelle case-sensitively in lower case and exclude inactive rows
    ' with UPPER(INAKTIV)<>'TRUE'. The DOWN queries further below use UPPER() on the table name
    ' and demand UPPER(inaktiv)='FALSE'. So an INAKTIV value of 'x' is loaded here but dropped by
    ' the DOWN queries. A NULL value is dropped by both, because the comparison yields unknown.
    SQL &= " from Feldzuweisungen where (zielTabelle='category') and char_length(FELDZUWEISUNG)>0 and UPPER(INAKTIV)<>'TRUE' and UPORDOWN='UP' and invisible=0 Order by Feldname;"
    FBFillDataset("Feldzuweisungen_category", 14, "", SQL, "", Nothing, Nothing)

    SQL = "Select "
    SQL &= " FELDZUWEISUNGEN.ID,FELDZUWEISUNGEN.FELDNAME, FELDZUWEISUNGEN.FELDTYP, FELDZUWEISUNGEN.QUELLTABELLE, FELDZUWEISUNGEN.ZIELTABELLE, FELDZUWEISUNGEN.FELDZUWEISUNG, FELDZUWEISUNGEN.FELDNOUPDATE,"
    SQL &= " FELDZUWEISUNGEN.HTML, FELDZUWEISUNGEN.HTML_SCHRIFTART, FELDZUWEISUNGEN.CHANGETIME, FELDZUWEISUNGEN.INAKTIV, FELDZUWEISUNGEN.FELDLAENGE, FELDZUWEISUNGEN.USEDIDENTIFIERS, FELDZUWEISUNGEN.SUBSHOP,"
    SQL &= " FELDZUWEISUNGEN.PROTOKOLLSTUFE,FELDZUWEISUNGEN.PREISGRUPPE,FELDZUWEISUNGEN.SPRACHE"
    SQL &= "  from Feldzuweisungen where (zielTabelle='category_translation') and char_length(FELDZUWEISUNG)>0 and UPPER(INAKTIV)<>'TRUE' and UPORDOWN='UP' and invisible=0 Order by Feldname;"
    ' Both category datasets pass 14 as the second argument; the later datasets use 19 to 24 and
    ' finally 180.
    FBFillDataset("Feldzuweisungen_categorytrans", 14, "", SQL, "", Nothing, Nothing)

    SQL = "Select "
    SQL &= " FELDZUWEISUNGEN.ID,FELDZUWEISUNGEN.FELDNAME, FELDZUWEISUNGEN.FELDTYP, FELDZUWEISUNGEN.QUELLTABELLE, FELDZUWEISUNGEN.ZIELTABELLE, FELDZUWEISUNGEN.FELDZUWEISUNG, FELDZUWEISUNGEN.FELDNOUPDATE,"
    SQL &= " FELDZUWEISUNGEN.HTML, FELDZUWEISUNGEN.HTML_SCHRIFTART, FELDZUWEISUNGEN.CHANGETIME, FELDZUWEISUNGEN.INAKTIV, FELDZUWEISUNGEN.FELDLAENGE, FELDZUWEISUNGEN.USEDIDENTIFIERS, FELDZUWEISUNGEN.SUBSHOP,"
    SQL &= " FELDZUWEISUNGEN.PROTOKOLLSTUFE,FELDZUWEISUNGEN.PREISGRUPPE,FELDZUWEISUNGEN.SPRACHE"
    SQL &= " from Feldzuweisungen where (zielTabelle='product') and char_length(FELDZUWEISUNG)>0 and UPPER(INAKTIV)<>'TRUE' and UPORDOWN='UP' and invisible=0 Order by Feldname;"
    FBFillDataset("Feldzuweisungen_product", 19, "", SQL, "", Nothing, Nothing)

    SQL = "Select "
    SQL &= " FELDZUWEISUNGEN.ID,FELDZUWEISUNGEN.FELDNAME, FELDZUWEISUNGEN.FELDTYP, FELDZUWEISUNGEN.QUELLTABELLE, FELDZUWEISUNGEN.ZIELTABELLE, FELDZUWEISUNGEN.FELDZUWEISUNG, FELDZUWEISUNGEN.FELDNOUPDATE,"
    SQL &= " FELDZUWEISUNGEN.HTML, FELDZUWEISUNGEN.HTML_SCHRIFTART, FELDZUWEISUNGEN.CHANGETIME, FELDZUWEISUNGEN.INAKTIV, FELDZUWEISUNGEN.FELDLAENGE, FELDZUWEISUNGEN.USEDIDENTIFIERS, FELDZUWEISUNGEN.SUBSHOP,"
    SQL &= " FELDZUWEISUNGEN.PROTOKOLLSTUFE,FELDZUWEISUNGEN.PREISGRUPPE,FELDZUWEISUNGEN.SPRACHE"
    ' Three translation target tables are merged into one dataset, so code reading
    ' Feldzuweisungen_producttrans must check ZIELTABELLE to tell product, property group and
    ' property option rows apart.
    SQL &= " from Feldzuweisungen where (zielTabelle='product_translation' or zieltabelle='property_group_translation' or zieltabelle='property_group_option_translation') and char_length(FELDZUWEISUNG)>0 and UPPER(INAKTIV)<>'TRUE' and UPORDOWN='UP' and invisible=0 Order by Feldname;"
    FBFillDataset("Feldzuweisungen_producttrans", 20, "", SQL, "", Nothing, Nothing)

    SQL = "Select "
    SQL &= " FELDZUWEISUNGEN.ID,FELDZUWEISUNGEN.FELDNAME, FELDZUWEISUNGEN.FELDTYP, FELDZUWEISUNGEN.QUELLTABELLE, FELDZUWEISUNGEN.ZIELTABELLE, FELDZUWEISUNGEN.FELDZUWEISUNG, FELDZUWEISUNGEN.FELDNOUPDATE,"
    SQL &= " FELDZUWEISUNGEN.HTML, FELDZUWEISUNGEN.HTML_SCHRIFTART, FELDZUWEISUNGEN.CHANGETIME, FELDZUWEISUNGEN.INAKTIV, FELDZUWEISUNGEN.FELDLAENGE, FELDZUWEISUNGEN.USEDIDENTIFIERS, FELDZUWEISUNGEN.SUBSHOP,"
    SQL &= " FELDZUWEISUNGEN.PROTOKOLLSTUFE,FELDZUWEISUNGEN.PREISGRUPPE,FELDZUWEISUNGEN.SPRACHE"
    ' From here on the queries select DOWN mappings, for address, postal address, contact, order
    ' position and order data.
    SQL &= " from Feldzuweisungen where UPPER(Feldzuweisungen.zielTabelle)='ADRESSE' and char_length(FELDZUWEISUNG)>0 and UPPER(Feldzuweisungen.upordown)='DOWN' and UPPER(Feldzuweisungen.inaktiv)='FALSE'  and invisible=0 order by feldname;"
    FBFillDataset("FELDZUWEISUNGEN_ADRESSE", 21, "", SQL, "", Nothing, Nothing)

    SQL = "Select "
    SQL &= " FELDZUWEISUNGEN.ID,FELDZUWEISUNGEN.FELDNAME, FELDZUWEISUNGEN.FELDTYP, FELDZUWEISUNGEN.QUELLTABELLE, FELDZUWEISUNGEN.ZIELTABELLE, FELDZUWEISUNGEN.FELDZUWEISUNG, FELDZUWEISUNGEN.FELDNOUPDATE,"
    SQL &= " FELDZUWEISUNGEN.HTML, FELDZUWEISUNGEN.HTML_SCHRIFTART, FELDZUWEISUNGEN.CHANGETIME, FELDZUWEISUNGEN.INAKTIV, FELDZUWEISUNGEN.FELDLAENGE, FELDZUWEISUNGEN.USEDIDENTIFIERS, FELDZUWEISUNGEN.SUBSHOP,"
    SQL &= " FELDZUWEISUNGEN.PROTOKOLLSTUFE,FELDZUWEISUNGEN.PREISGRUPPE,FELDZUWEISUNGEN.SPRACHE"
    SQL &= " from Feldzuweisungen where UPPER(Feldzuweisungen.zielTabelle)='ANSCHRIFT' and char_length(FELDZUWEISUNG)>0 and UPPER(Feldzuweisungen.upordown)='DOWN' and UPPER(Feldzuweisungen.inaktiv)='FALSE' and invisible=0 order by feldname;"
    FBFillDataset("Feldzuweisungen_Anschrift", 22, "", SQL, "", Nothing, Nothing)

    SQL = "Select "
    SQL &= " FELDZUWEISUNGEN.ID,FELDZUWEISUNGEN.FELDNAME, FELDZUWEISUNGEN.FELDTYP, FELDZUWEISUNGEN.QUELLTABELLE, FELDZUWEISUNGEN.ZIELTABELLE, FELDZUWEISUNGEN.FELDZUWEISUNG, FELDZUWEISUNGEN.FELDNOUPDATE,"
    SQL &= " FELDZUWEISUNGEN.HTML, FELDZUWEISUNGEN.HTML_SCHRIFTART, FELDZUWEISUNGEN.CHANGETIME, FELDZUWEISUNGEN.INAKTIV, FELDZUWEISUNGEN.FELDLAENGE, FELDZUWEISUNGEN.USEDIDENTIFIERS, FELDZUWEISUNGEN.SUBSHOP,"
    SQL &= " FELDZUWEISUNGEN.PROTOKOLLSTUFE,FELDZUWEISUNGEN.PREISGRUPPE,FELDZUWEISUNGEN.SPRACHE"
    SQL &= " from Feldzuweisungen where UPPER(Feldzuweisungen.zielTabelle)='ANSPRECHPARTNER' and char_length(FELDZUWEISUNG)>0 and UPPER(Feldzuweisungen.upordown)='DOWN' and UPPER(Feldzuweisungen.inaktiv)='FALSE' and invisible=0 order by feldname;"
    FBFillDataset("Feldzuweisungen_Ansprechpartner", 23, "", SQL, "", Nothing, Nothing)

    SQL = "Select "
    SQL &= " FELDZUWEISUNGEN.ID,FELDZUWEISUNGEN.FELDNAME, FELDZUWEISUNGEN.FELDTYP, FELDZUWEISUNGEN.QUELLTABELLE, FELDZUWEISUNGEN.ZIELTABELLE, FELDZUWEISUNGEN.FELDZUWEISUNG, FELDZUWEISUNGEN.FELDNOUPDATE,"
    SQL &= " FELDZUWEISUNGEN.HTML, FELDZUWEISUNGEN.HTML_SCHRIFTART, FELDZUWEISUNGEN.CHANGETIME, FELDZUWEISUNGEN.INAKTIV, FELDZUWEISUNGEN.FELDLAENGE, FELDZUWEISUNGEN.USEDIDENTIFIERS, FELDZUWEISUNGEN.SUBSHOP,"
    SQL &= " FELDZUWEISUNGEN.PROTOKOLLSTUFE,FELDZUWEISUNGEN.PREISGRUPPE,FELDZUWEISUNGEN.SPRACHE"
    SQL &= " from Feldzuweisungen where UPPER(Feldzuweisungen.zielTabelle)='VORGANGPOSITION' and char_length(FELDZUWEISUNG)>0 and UPPER(Feldzuweisungen.upordown)='DOWN' and UPPER(Feldzuweisungen.inaktiv)='FALSE' and invisible=0 order by feldname;"
    FBFillDataset("FELDZUWEISUNGEN_VPO", 24, "", SQL, "", Nothing, Nothing)

    SQL = "Select "
    SQL &= " FELDZUWEISUNGEN.ID,FELDZUWEISUNGEN.FELDNAME, FELDZUWEISUNGEN.FELDTYP, FELDZUWEISUNGEN.QUELLTABELLE, FELDZUWEISUNGEN.ZIELTABELLE, FELDZUWEISUNGEN.FELDZUWEISUNG, FELDZUWEISUNGEN.FELDNOUPDATE,"
    SQL &= " FELDZUWEISUNGEN.HTML, FELDZUWEISUNGEN.HTML_SCHRIFTART, FELDZUWEISUNGEN.CHANGETIME, FELDZUWEISUNGEN.INAKTIV, FELDZUWEISUNGEN.FELDLAENGE, FELDZUWEISUNGEN.USEDIDENTIFIERS, FELDZUWEISUNGEN.SUBSHOP,"
    SQL &= " FELDZUWEISUNGEN.PROTOKOLLSTUFE,FELDZUWEISUNGEN.PREISGRUPPE,FELDZUWEISUNGEN.SPRACHE"
    SQL &= " from Feldzuweisungen where UPPER(Feldzuweisungen.zielTabelle)='VORGANG' and char_length(FELDZUWEISUNG)>0 and UPPER(Feldzuweisungen.upordown)='DOWN' and UPPER(Feldzuweisungen.inaktiv)='FALSE' and invisible=0 order by feldname;"
    FBFillDataset("FELDZUWEISUNGEN_VORGANG", 180, "", SQL, "", Nothing, Nothing)


  End Sub
  ''' <summary>
  ''' Compares against the exact text set by DublettenButton_Anzeige for zero duplicates. Changing
  ''' that wording in one place without the other re-enables the button on an empty list.
  ''' </summary>
  Private Sub CmdAdressdublette_Click(sender As Object, e As EventArgs) Handles CmdAdressdublette.Click
    If CmdAdressdublette.Text = "keine Adressdublette zuzuweisen" Then Return

    Dim Meldung As String

    ' Uses Or rather than OrElse, so every status field and IsBusy value is evaluated. Either a
    ' status of LAEUFT or a busy worker blocks the dialog. Order-sync workers are tested before
    ' article-sync workers; this only decides which message is shown.
    If BGWDown_Adresse_Status = BGW_Status.LAEUFT Or BGWDown_Adresse.IsBusy Or BGWDown_VPO_Status = BGW_Status.LAEUFT Or BGWDown_VPO.IsBusy Or
       BGWStatusUpload_Status = BGW_Status.LAEUFT Or BGWStatusUpload.IsBusy Or BGWUP_DokUpload_Status = BGW_Status.LAEUFT Or BGWUP_DokUpload.IsBusy Then
      Meldung = "Während eines Bestellabgleichs können keine Dubletten zugewiesen werden"
      Abgleich_DGVStatus_Eintragen_Ohne_Datatable(DGVStatustabelle.BESTELLUNG, Meldung, Meldungsfarbe.hellrot)
      ' The refusal is written both to the status grid and to the log at level 999.
      Protokoll.WriteEntryProcedure(Meldung, 999)
      Return
    ElseIf BGWUP_ArtikelKategorien_Status = BGW_Status.LAEUFT Or BGWUP_ArtikelKategorien.IsBusy Or
        BGWUP_Artikel_Status = BGW_Status.LAEUFT Or BGWUP_Artikel.IsBusy Or
        BGWUP_LagerundUmsatz_Status = BGW_Status.LAEUFT Or BGWUP_LagerUndUmsatz.IsBusy Or
        BGWUP_Adresse_Status = BGW_Status.LAEUFT Or BGWUP_Adresse.IsBusy Or
        BGWUP_IndivPreise_Status = BGW_Status.LAEUFT Or BGWUP_IndivPreise.IsBusy Then
      Meldung = "Während eines Artikelabgleichs können keine Dubletten zugewiesen werden"
      Abgleich_DGVStatus_Eintragen_Ohne_Datatable(DGVStatustabelle.BESTELLUNG, Meldung, Meldungsfarbe.hellrot)
      Protokoll.WriteEntryProcedure(Meldung, 999)
      Return
    End If

    Protokoll.WriteEntry("Der Button: Adressdublette zuweisen wurde geklickt.", 10)


    ' Any exception from showing the dialog is swallowed, so a failed open leaves no trace in the
    ' log or the status grid.
    Try
      FrmAdressDubletten.Show()
    Catch ex As Exception
    End Try
  End Sub
  ''' <summary>
  ''' Refreshes the duplicate button and the main window icon from the count returned by
  ''' DublettenPruefung. Since the click handler relies on the button text, this should run whenever
  ''' duplicates may have changed.
  ''' </summary>
  Public Sub DublettenButton_Anzeige()

    Dim Anzahl As Integer = DublettenPruefung()

    ' Example: a count of 1 gives "1 Adressdublette gefunden" and 3 gives "3 Adressdubletten
    ' gefunden", both with a pink button and the red icon. A count of 0, or any negative value,
    ' falls to the neutral state.
    If Anzahl > 0 Then
      If Anzahl = 1 Then
        CmdAdressdublette.Text = "1 Adressdublette gefunden"
      Else
        CmdAdressdublette.Text = Anzahl.ToString & " Adressdubletten gefunden"
      End If
      CmdAdressdublette.BackColor = Color.LightPink
      ' The icon is changed on FrmHauptForm, not on this form, so duplicates show in the main
      ' window too.
      FrmHauptForm.Icon = My.Resources.SC6IconROT

    Else
      CmdAdressdublette.BackColor = Color.LightSteelBlue
      CmdAdressdublette.Text = "keine Adressdublette zuzuweisen"
      FrmHauptForm.Icon = My.Resources.SC6Icon
    End If


  End Sub
  ''' <summary>
  ''' The status-bar label's current text is used as the address passed to the browser helper.
  ''' </summary>
  Private Sub Statusleiste_Webshoplink_Click(sender As Object, e As EventArgs) Handles Statusleiste_Webshoplink.Click
    Webshopadresse_im_Browser_Öffnen(Statusleiste_Webshoplink.Text)
  End Sub
  Private Sub FrmAbgleich_MaximizedBoundsChanged(sender As Object, e As EventArgs) Handles Me.MaximizedBoundsChanged

  End Sub

End Class
