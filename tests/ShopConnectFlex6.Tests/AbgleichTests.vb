''' <summary>
''' Die Abgleichsansicht (FrmAbgleich) und ihre Fenster, wie das Programm sie nach der Anmeldung öffnet:
''' Statuszeilen beim Öffnen, Adressen und Dubletten im Download, das Download-Kennwort, Vorgangsdokumente
''' in die Medienwarteschlange und von dort in den Shop, das Dublettenfenster, das Fenster der
''' Warteschlange und der Haken "Media Warteschlange abarbeiten". Jede Prüfung arbeitet auf einer neuen
''' Programmdatenbank, der Shopdatenbank shop_tababgleich mit der Shop-API (Ports 80/443) und einer Kopie
''' der ERP-Daten.
''' </summary>
Public Class AbgleichTests
    Implements IDisposable

    ''' <summary>
    ''' Name of the shop database for this class; the constructor creates it with ShopDatenbank and
    ''' hands it to ShopApi, so both work on the same database.
    ''' </summary>
    Private Const Shop As String = "shop_tababgleich"
    ''' <summary>
    ''' A new GUID in the file name gives each test instance its own copy of the ERP data, so no
    ''' instance sees another's writes; Saetze reads this file back after the program has written to
    ''' it.
    ''' </summary>
    Private ReadOnly Erp As String = Path.Combine(Path.GetTempPath(), "sc6_bpnt_" & Guid.NewGuid.ToString("N") & ".xml")
    Private ReadOnly Api As ShopApi
    ''' <summary>
    ''' Set only by Anmelden; stays Nothing in tests that never log in, which is why Dispose checks
    ''' it before disposing.
    ''' </summary>
    Private Haupt As FrmHauptForm

    ''' <summary>
    ''' The order matters: the program database comes first, then the ERP copy, and BPNT_DATA is
    ''' pointed at that copy before the shop database and API come up.
    ''' </summary>
    Public Sub New()
        NeueDatenbank()
        File.Copy(Path.Combine(Projektordner, "stubs", "BpNT", "BpNT.xml"), Erp)
        ' The variable is process-wide, so the instance constructed last decides which ERP file
        ' the program reads.
        Environment.SetEnvironmentVariable("BPNT_DATA", Erp)
        ShopDatenbank(Shop)
        Api = New ShopApi(Shop)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Dispose undoes the global state a test leaves behind: it stops the media timer, turns
        ' off both licence flags so the next test starts unlicensed, then drops the form, the
        ' MySQL connection and the API.
        MediaQueueStartTimer("STOP")
        CSProgrammLizenz.LizenzIstGueltig = False
        CSProgrammLizenz.ModulVorgangPDFupload = False
        ' das Hauptfenster zu schliessen beendet das Programm, es wird nur verworfen
        If Haupt IsNot Nothing Then Haupt.Dispose()
        ' The connection is cut before the shop API is disposed, so the program no longer holds
        ' the shop database while the API is torn down.
        MySQLVerbindung_Trennen()
        Api.Dispose()
    End Sub

    ''' <summary>
    ''' Anmeldung wie mit OK im Anmeldefenster (DEMO-Frage mit OK), danach wie nach der Anmeldung die
    ''' Lizenz und wie nach bestandener Prüfung PRECHECKOK; die Tabelle CS_SC6 wie Schritt 4 der Einstellungen.
    ''' </summary>
    Private Sub Anmelden()
        ' Both objects are released at the end of the block, so the answering of prompts ends once
        ' the login click has returned.
        Using M As New Meldungen("OK"), Login As New FrmLogin
            Datenbank_auf_Updates_Pruefen()
            Login.TxtBPFirmenname.Text = "Muster GmbH"
            Login.ComboBPMandant.Text = "MUSTER"
            Login.TxtBPAnmeldename.Text = "Admin"
            Login.TxtBPKennwort.Text = "geheim"
            ' CmdOK_Click is not public, so it is invoked through reflection with no sender and no
            ' event arguments, just as if the button had been pressed.
            GetType(FrmLogin).GetMethod("CmdOK_Click", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(Login, {Nothing, Nothing})
        End Using
        ' Single() fails the test if the login opened no main form or opened more than one.
        Haupt = Windows.Forms.Application.OpenForms.OfType(Of FrmHauptForm).Single()
        CSProgrammLizenz.LizenzIstGueltig = True
        ' These parameters are set only after the login, because the login itself ran before them;
        ' PRECHECKOK stands for a passed prerequisite check.
        FBSetProgrammParameter("PRECHECKOK", FBProgramParameterType.BOOLEAN, True)
        FBSetProgrammParameter("SWVERSION", FBProgramParameterType.STRING, "6.5.8.0")
        FBHashProgrammParameter.Clear()
        ' An empty return string counts as a successful connection with the stored MySQL
        ' credentials; any text fails the test.
        Assert.Equal("", MySQLConnectToDatabase(GetMySQLZugangsdaten(True), False))
        Assert.True(Shopware6_Check_CS_SC6_Table())
    End Sub

    ''' <summary>Öffnet die Abgleichsansicht über das Menü Abgleichen und wartet, bis ihr Shown durch ist.</summary>
    Private Function Oeffnen() As FrmAbgleich
        ' The click opens the view, and the form is then taken from AnzeigeFormular; CType throws
        ' if something other than an FrmAbgleich is shown there.
        Haupt.ToolStripMenuItemAbgleichen.PerformClick()
        Dim Abgleich As FrmAbgleich = CType(AnzeigeFormular, FrmAbgleich)
        ' The label holds its placeholder text until the view fills it on Shown, so a changed text
        ' means the opening work is done.
        Warten(Function() Abgleich.LblDGVDown_Statusbar.Text <> "Statusbar - Download")
        Return Abgleich
    End Function

    ''' <summary>
    ''' Polls every 20 ms and pumps the message loop with DoEvents in between, so form events and
    ''' BackgroundWorker completions can run on this thread; the default timeout is 60 seconds.
    ''' </summary>
    Private Shared Sub Warten(Bedingung As Func(Of Boolean), Optional Sekunden As Integer = 60)
        Dim Ende As Date = Now.AddSeconds(Sekunden)
        Do Until Bedingung() OrElse Now > Ende
            Windows.Forms.Application.DoEvents()
            Threading.Thread.Sleep(20)
        Loop
        ' The condition is checked once more after the loop, so a timeout fails with "nicht
        ' eingetreten"; conditions must therefore be free of side effects.
        Assert.True(Bedingung(), "nicht eingetreten")
    End Sub

    ''' <summary>Die Meldungen der Download-Statustabelle, älteste zuerst.</summary>
    Private Shared Function Statuszeilen(Abgleich As FrmAbgleich) As List(Of String)
        ' Column 3 holds the message text; the grid shows the newest row first, so Reverse gives
        ' chronological order, and Last() in the tests is the newest message.
        Return Abgleich.DGVDownload.Rows.Cast(Of Windows.Forms.DataGridViewRow).Select(Function(r) CStr(r.Cells(3).Value)).Reverse().ToList()
    End Function

    ''' <summary>Die Anschrift aus der Kundenadresse; PLZ, Strasse, Ort und Land sind auch die Schlüssel der Dublettenprüfung.</summary>
    Private Shared Sub Anschriftzuweisungen()
        ' Each call maps an address field to a shop column; PLZ, STR and ORT take their values
        ' from the customer address.
        Zuweisung("ANSCHRIFT", "PLZ", "STRING", "customer.customeraddress_zipcode")
        Zuweisung("ANSCHRIFT", "STR", "STRING", "customer.customeraddress_street")
        Zuweisung("ANSCHRIFT", "ORT", "STRING", "customer.customeraddress_city")
        ' The country is the fixed INTEGER value "1", not a shop field; this is the trailing "1"
        ' expected in the address text of the download test.
        Zuweisung("ANSCHRIFT", "LAND", "INTEGER", "1")
    End Sub

    ''' <summary>Eine Zeile der Medienwarteschlange zur Bestellung 10001, wie der Dokumentupload sie einreiht.</summary>
    Private Shared Sub Einreihen(Tabelle As String, Nr As String, Prio As Integer, Datei As String)
        ' BPID, POS, META_TITLE and the target order id are fixed; only the table, file, priority
        ' and number vary per call, so every row belongs to the same order.
        Using Befehl As New FirebirdSql.Data.FirebirdClient.FbCommand("insert into MEDIAQUEUE (BPID, TABLENAME, ZUWEISEN_ZU_SWID, DATEI, PRIO, POS, BPNR, META_TITLE) " &
                                      "values (1, @Tabelle, 'e0000000000000000000000000000002', @Datei, @Prio, 1, @Nr, 'RECHNUNG')", FB_Tabellen)
            Befehl.Parameters.AddWithValue("@Tabelle", Tabelle)
            Befehl.Parameters.AddWithValue("@Datei", Datei)
            Befehl.Parameters.AddWithValue("@Prio", Prio)
            Befehl.Parameters.AddWithValue("@Nr", Nr)
            Befehl.ExecuteNonQuery()
        End Using
    End Sub

    ''' <summary>Ein Shopkunde als Dublette der ERP-Anschrift 10001/1, wie der Download ihn einträgt.</summary>
    Private Shared Sub Dublette(Kunde As String, Adresse As String)
        ' The ERP address is always '10001/1', so every duplicate entered here points at the same
        ' ERP contact.
        Using Befehl As New FirebirdSql.Data.FirebirdClient.FbCommand("insert into CUSTOMER_DUBLETTE (SWCUSTOMERID, BPADRNR, SWCUSTOMERADDRESSID) values (@Kunde, '10001/1', @Adresse)", FB_Tabellen)
            Befehl.Parameters.AddWithValue("@Kunde", Kunde)
            Befehl.Parameters.AddWithValue("@Adresse", Adresse)
            Befehl.ExecuteNonQuery()
        End Using
    End Sub

    ''' <summary>Die Sätze einer Tabelle der ERP-Daten (Post schreibt sie zurück).</summary>
    Private Function Saetze(Tabelle As String) As IEnumerable(Of Xml.Linq.XElement)
        ' The file is loaded fresh on each call so that the program's latest writes are seen;
        ' Single throws if the named table is missing or appears twice.
        Return Xml.Linq.XDocument.Load(Erp).Root.Elements("Tabelle").Single(Function(t) t.@Name = Tabelle).Elements("Satz")
    End Function

    ''' <summary>Die Zeilen einer Liste (LightGrid), ihre Zellen mit "|" verbunden.</summary>
    Private Shared Function Zeilen(Liste As Windows.Forms.Control) As List(Of String)
        ' The list control wraps exactly one DataGridView; Convert.ToString turns empty cells into
        ' "", so they show up as "||" in the joined text.
        Return Liste.Controls.OfType(Of Windows.Forms.DataGridView).Single().Rows.Cast(Of Windows.Forms.DataGridViewRow).
            Select(Function(r) String.Join("|", r.Cells.Cast(Of Windows.Forms.DataGridViewCell).Select(Function(c) Convert.ToString(c.Value)))).ToList()
    End Function

    ''' <summary>Klickt in einer Liste (LightGrid) die Zeile an, in der Text steht, wie mit der Maus.</summary>
    Private Shared Sub Anklicken(Liste As Windows.Forms.Control, Text As String)
        ' Splitting on "|" means the text must equal a whole cell, not just part of one.
        Dim Zeile As Integer = Zeilen(Liste).FindIndex(Function(z) z.Split("|"c).Contains(Text))
        ' OnCellClick is protected, so it is called through reflection on column 0 of the found
        ' row; this raises CellClick as a mouse click would.
        GetType(Windows.Forms.DataGridView).GetMethod("OnCellClick", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).
            Invoke(Liste.Controls.OfType(Of Windows.Forms.DataGridView).Single(), {New Windows.Forms.DataGridViewCellEventArgs(0, Zeile)})
    End Sub

    <Fact>
    Public Sub Oeffnen_zaehlt_Bestellungen_offene_Positionen_Artikel_und_Kategorien_in_die_Statuszeilen()
        Anmelden()
        ' These two statements change the shop data from which the status lines are counted; the
        ' expected texts below depend on both of them.
        MySQLExecuteSQLNonQuery("update `order` set state_id=unhex('b1000000000000000000000000000004') where order_number='10000';", False)
        MySQLExecuteSQLNonQuery("insert into CS_SC6 (csid, swtable, swid) values ('x1', 'orderlineitem', 'E5000000000000000000000000000001');", False)

        Dim Abgleich As FrmAbgleich = Oeffnen()

        Assert.Equal("2 Bestellungen - 1 abgebrochen - 2 Bst.Positionen nicht abgeholt", Abgleich.LblDGVDown_Statusbar.Text)
        Assert.Equal("2 von 6 Artikel im Shop, 1 von 2 Artikelkategorien im Shop ", Abgleich.LblDGVUp_Statusbar.Text)
        Assert.True(Abgleich.CmdDownload.Enabled)
    End Sub

    <Fact>
    Public Sub Download_legt_neue_Kunden_als_Adressen_an_und_traegt_Dubletten_ein()
        Anmelden()
        Anschriftzuweisungen()
        ' The duplicate check is switched on here, so a shop customer whose address matches an ERP
        ' address becomes a duplicate rather than a new address.
        FBSetProgrammParameter("DublettenCheckAktiv", FBProgramParameterType.BOOLEAN, True)
        ' Erika Musterfrau wohnt im Shop wie die ERP-Anschrift 10001/1
        MySQLExecuteSQLNonQuery("update customer_address set street='Hauptstr. 1', zipcode='12345', city='Musterstadt' where customer_id=unhex('d0000000000000000000000000000002');", False)
        Dim Abgleich As FrmAbgleich = Oeffnen()

        Using M As New Meldungen("OK")
            Abgleich.CmdDownload.PerformClick()
        End Using

        ' Max Mustermann wird die neue Adresse 10002 mit seiner Anschrift und dem Verweis in CS_SC6
        Assert.Contains("Adresse: 10002 (UserID:d0000000000000000000000000000001) wurde angelegt / angepasst.", Statuszeilen(Abgleich))
        ' This expects exactly one address line for 10002, with its fields joined as postcode,
        ' city, street, country; the final "1" is the fixed country value.
        Assert.Equal("80331 München Hauptstraße 1 1", Saetze("Anschriften").Where(Function(s) s.@AdrNr = "10002").Select(Function(s) s.@PLZ & " " & s.@Ort & " " & s.@Str & " " & s.@Land).Single())
        Assert.Equal("d0000000000000000000000000000001", MySQLGetStringVALUE("select swid from CS_SC6 where swtable='customer' and bptable='ANSPRECHPARTNER';"))
        ' Erika Musterfrau wird keine Adresse, sondern eine Dublette zu 10001/1
        Assert.Contains("Eine Adressdublette wurde gefunden - bitte Dubletten zuweisen.", Statuszeilen(Abgleich))
        ' FBGetOneStringValue returns a single value, so this checks the first duplicate row,
        ' Erika against 10001/1.
        Assert.Equal("d0000000000000000000000000000002 10001/1", FBGetOneStringValue("select SWCUSTOMERID || ' ' || BPADRNR from CUSTOMER_DUBLETTE;", "", Nothing))
        ' Only Max gained an address; Erika's stayed a duplicate, so the address count is 3.
        Assert.Equal(3, Saetze("Adressen").Count())
        Assert.Equal("1 Adressdublette gefunden", Abgleich.CmdAdressdublette.Text)
    End Sub

    <Fact>
    Public Sub Download_verweigert_ein_falsches_Kennwort_und_startet_mit_dem_richtigen()
        Anmelden()
        ' The stored password is "Geheim1", while the first input "geheim1" differs only in its
        ' first letter's case; the expected rejection shows the comparison is case-sensitive.
        FBSetProgrammParameter("SyncBestellungenKennwort", FBProgramParameterType.PASSWORD, "Geheim1")
        Dim Abgleich As FrmAbgleich = Oeffnen()
        ' die Kennwortabfrage bekommt die Eingabe, sobald sie sich zeigt
        Dim Box As FrmPasswordInputBox = Global.ShopConnectFlex6.My.MyProject.Forms.FrmPasswordInputBox
        Dim Eingabe As String = "geheim1"
        ' BeginInvoke delays the input until the dialog's own message loop is running, so
        ' TxtKennwort is filled and OK is pressed inside its modal display; Eingabe is captured by
        ' reference, so changing it later changes the next answer.
        AddHandler Box.VisibleChanged, Sub()
                                           If Box.Visible Then Box.BeginInvoke(Sub()
                                                                                   Box.TxtKennwort.Text = Eingabe
                                                                                   Box.CmdOK.PerformClick()
                                                                               End Sub)
                                       End Sub

        Try
            Abgleich.CmdDownload.PerformClick()
            ' The newest status line must be the rejection, and no order sync may have started
            ' after it.
            Assert.Equal("Bei der Eingabe des Kennworts zum Abgleichen wurde ein falsches Kennwort eingegeben.", Statuszeilen(Abgleich).Last())
            Assert.DoesNotContain(Statuszeilen(Abgleich), Function(z) z.StartsWith("Bestellabgleich gestartet"))
            ' No address 10002 exists, which shows the download did not run.
            Assert.Empty(Saetze("Adressen").Where(Function(s) s.@AdrNr = "10002"))

            Eingabe = "Geheim1"
            Using M As New Meldungen("OK")
                Abgleich.CmdDownload.PerformClick()
            End Using
            Dim Liste As List(Of String) = Statuszeilen(Abgleich)
            Dim Korrekt As Integer = Liste.IndexOf("Das eingegebene Kennwort für den Abgleich ist korrekt.")
            ' The index must be found and not be the first line, and the line right after it must
            ' start the order sync.
            Assert.True(Korrekt > 0)
            Assert.StartsWith("Bestellabgleich gestartet", Liste(Korrekt + 1))
        Finally
            ' The dialog is the project's default form instance, so it is disposed here even when
            ' an assertion fails.
            Box.Dispose()
        End Try
    End Sub

    <Fact>
    Public Sub Dokumentupload_reiht_erkannte_Rechnungen_ein_und_sortiert_die_uebrigen_aus()
        ' der archivierte Beleg 900 gehört im ERP zur Shopbestellung 10001
        Dim Daten As Xml.Linq.XDocument = Xml.Linq.XDocument.Load(Erp)
        ' The ERP file is edited and saved before Anmelden, so the program reads the document
        ' already linked to the shop order.
        Daten.Root.Elements("Tabelle").Single(Function(t) t.@Name = "VorgangArchiv").Elements("Satz").Single(Function(s) s.@BelegNr = "900").@WSHOPID = "e0000000000000000000000000000002"
        Daten.Save(Erp)
        Anmelden()
        CSProgrammLizenz.ModulVorgangPDFupload = True
        Dim Ordner As String = Path.Combine(Path.GetTempPath(), "sc6_dok_" & Guid.NewGuid.ToString("N"))
        For Each Name As String In {"Eingang", "Archiv", "Ungueltig"}
            Directory.CreateDirectory(Path.Combine(Ordner, Name))
        Next
        ' The three folders are the PDF inbox, the archive for processed files and the folder for
        ' files that cannot be used.
        FBSetProgrammParameter("VorgangDokUpload_OrdnerPDF", FBProgramParameterType.STRING, Path.Combine(Ordner, "Eingang"))
        FBSetProgrammParameter("VorgangDokUpload_OrdnerArchivPDF", FBProgramParameterType.STRING, Path.Combine(Ordner, "Archiv"))
        FBSetProgrammParameter("VorgangDokUpload_OrdnerArchivUngültigPDF", FBProgramParameterType.STRING, Path.Combine(Ordner, "Ungueltig"))
        ' The lookbehind keeps only the digits: "RE900.pdf" gives 900 through the RE pattern, and
        ' "GS901.pdf" gives 901 through the GS pattern.
        FBSetProgrammParameter("VorgangDokUploadGS_RegEx", FBProgramParameterType.STRING, "(?<=^GS)\d+")
        FBSetProgrammParameter("VorgangDokUploadRE_RegEx", FBProgramParameterType.STRING, "(?<=^RE)\d+")
        ' RE900 hat Archivbeleg und Bestellung, zu GS901 gibt es keinen Beleg, Notiz.txt ist kein PDF
        For Each Name As String In {"RE900.pdf", "GS901.pdf", "Notiz.txt"}
            ' Each of the three files gets the same short PDF header as its content, the text file
            ' included.
            File.WriteAllText(Path.Combine(Ordner, "Eingang", Name), "%PDF-1.4")
        Next
        Dim Abgleich As FrmAbgleich = Oeffnen()

        ' die vierte Phase von Down, wie CmdDownload sie startet und abwartet
        BGWUP_DokUpload_Status = BGW_Status.LAEUFT
        ' The status is set to LAEUFT before the worker starts, because Warten waits for it to
        ' leave LAEUFT; setting it afterwards could let the wait end before the worker has begun.
        Abgleich.BGWUP_DokUpload.RunWorkerAsync()
        Warten(Function() BGWUP_DokUpload_Status <> BGW_Status.LAEUFT)

        Assert.Equal(BGW_Status.FERTIG, BGWUP_DokUpload_Status)
        ' The inbox must be empty: RE900 is archived, while GS901, which has no document, and
        ' Notiz.txt go to the invalid folder, sorted here so their order does not matter.
        Assert.Empty(Directory.GetFiles(Path.Combine(Ordner, "Eingang")))
        Assert.Equal({"RE900.pdf"}, Directory.GetFiles(Path.Combine(Ordner, "Archiv")).Select(Function(d) Path.GetFileName(d)))
        Assert.Equal({"GS901.pdf", "Notiz.txt"}, Directory.GetFiles(Path.Combine(Ordner, "Ungueltig")).Select(Function(d) Path.GetFileName(d)).OrderBy(Function(d) d))
        ' The queued path joins the archive folder and the file name with a backslash, so this
        ' check assumes Windows path separators.
        Assert.Equal("1 REDOKUPLOAD e0000000000000000000000000000002 900 RECHNUNG " & Path.Combine(Ordner, "Archiv") & "\RE900.pdf",
                     FBGetOneStringValue("select BPID || ' ' || TABLENAME || ' ' || ZUWEISEN_ZU_SWID || ' ' || BPNR || ' ' || META_TITLE || ' ' || DATEI from MEDIAQUEUE;", "", Nothing))
    End Sub

    <Fact>
    Public Sub Statusupload_ohne_finalen_Bestellstatus_meldet_es_in_der_Statustabelle()
        Anmelden()
        ' nur die Bestellstatusprüfung, rund um die Uhr; kein Status mit dem Haken "Endstatus"
        FBSetProgrammParameter("STATUS_BESTELL_UHRZEITVON", FBProgramParameterType.STRING, "0")
        FBSetProgrammParameter("STATUS_BESTELL_UHRZEITBIS", FBProgramParameterType.STRING, "23")
        Dim Abgleich As FrmAbgleich = Oeffnen()

        ' die dritte Phase von Down, wie CmdDownload sie startet und abwartet
        BGWStatusUpload_Status = BGW_Status.LAEUFT
        Abgleich.BGWStatusUpload.RunWorkerAsync()
        Warten(Function() BGWStatusUpload_Status <> BGW_Status.LAEUFT)

        Assert.Contains("kein finaler Bestellstatus hinterlegt!", Statuszeilen(Abgleich))
    End Sub

    <Fact>
    Public Sub Statusupload_ohne_finalen_Bezahlstatus_meldet_es_trotz_Versionsfilter()
        Anmelden()
        ' nur die Bezahlstatusprüfung; die Bestellungen des Shops haben eine Live-Version, deren Filter auf " AND " endet
        FBSetProgrammParameter("STATUS_BEZAHL_UHRZEITVON", FBProgramParameterType.STRING, "0")
        FBSetProgrammParameter("STATUS_BEZAHL_UHRZEITBIS", FBProgramParameterType.STRING, "23")
        Dim Abgleich As FrmAbgleich = Oeffnen()

        BGWStatusUpload_Status = BGW_Status.LAEUFT
        Abgleich.BGWStatusUpload.RunWorkerAsync()
        Warten(Function() BGWStatusUpload_Status <> BGW_Status.LAEUFT)

        Assert.Contains("kein finaler Bezahlstatus hinterlegt!", Statuszeilen(Abgleich))
    End Sub

    <Fact>
    Public Sub Warteschlange_laedt_ein_eingereihtes_Dokument_als_Rechnung_der_Bestellung_hoch()
        Anmelden()
        Dim Datei As String = Path.Combine(Path.GetTempPath(), "sc6_dok_" & Guid.NewGuid.ToString("N") & ".pdf")
        File.WriteAllText(Datei, "%PDF-1.4 Rechnung 900")
        ' The size is measured before the upload, because the file is deleted afterwards.
        Dim Groesse As Long = New FileInfo(Datei).Length
        Einreihen("REDOKUPLOAD", "900", 8, Datei)
        Dim Abgleich As FrmAbgleich = Oeffnen()

        ' der Haken startet den Zeitgeber, dessen Takt die Warteschlange abarbeitet
        Abgleich.ChkMediaabarbeiten.Checked = True
        ' Waiting on both the idle worker and the empty queue avoids checking the shop while an
        ' upload is still finishing.
        Warten(Function() Not BGW_MediaQueueUpload.IsBusy AndAlso FBGetRecordcount("MEDIAQUEUE", "", Nothing) = 0)

        ' This expects exactly one shop document: it belongs to the order, has type invoice and
        ' number 900, is marked as sent, and its media size equals the local file's size.
        Assert.Equal("e0000000000000000000000000000002 invoice 900 1 " & Groesse.ToString,
                     MySQLGetStringVALUE("select concat(lower(hex(d.order_id)), ' ', t.technical_name, ' ', d.document_number, ' ', d.sent, ' ', m.file_size) " &
                                         "from document d join document_type t on t.id=d.document_type_id join media m on m.id=d.document_media_file_id;"))
        Assert.False(File.Exists(Datei))
        Assert.Equal("Uploaddateien:0", Abgleich.CmdMediaQueue.Text)
    End Sub

    <Fact>
    Public Sub Haken_Media_Warteschlange_startet_den_Zeitgeber_und_bleibt_nach_dem_Schliessen_gesetzt()
        Anmelden()
        Dim Abgleich As FrmAbgleich = Oeffnen()
        Assert.False(Abgleich.ChkMediaabarbeiten.Checked)

        Abgleich.ChkMediaabarbeiten.Checked = True
        Assert.True(MediaQueueTimer.Enabled)
        ' Closing through the menu stops the timer, but the setting is kept as the MEDIAABARBEITEN
        ' parameter.
        Abgleich.ToolStripMenuItemSchliessen.PerformClick()
        Assert.False(MediaQueueTimer.Enabled)
        Assert.True(CBool(FBGetProgrammParameter("MEDIAABARBEITEN", FBProgramParameterType.BOOLEAN, "APPPARAMETER", Nothing)))

        ' beim nächsten Öffnen ist der Haken gesetzt und der Zeitgeber läuft
        Abgleich = Oeffnen()
        Assert.True(Abgleich.ChkMediaabarbeiten.Checked)
        Assert.True(MediaQueueTimer.Enabled)
    End Sub

    <Fact>
    Public Sub Uploaddateien_zeigt_die_Warteschlange_nach_Prioritaet()
        Anmelden()
        ' The priorities 5 and 1 are given in reverse order of listing; the window is expected to
        ' show PRIO 1 before PRIO 5.
        Einreihen("ARTIKEL", "A-100", 5, "(blob)Bild1")
        Einreihen("REDOKUPLOAD", "900", 1, "RE900.pdf")
        Dim Abgleich As FrmAbgleich = Oeffnen()
        Assert.Equal("Uploaddateien: 2", Abgleich.CmdMediaQueue.Text)

        Abgleich.CmdMediaQueue.PerformClick()
        Dim Fenster As FrmMediaQueue = MediaQueueFormular
        ' The status row stays empty until the grid has been filled, so this waits for the
        ' window's loading to finish.
        Warten(Function() Fenster.DGVMediaQueue.StatusRowText <> "")
        Try
            Assert.True(Fenster.Visible)
            Assert.Equal("Anzahl: 2", Fenster.DGVMediaQueue.StatusRowText)
            ' The last column is cut off at its final "|"; the empty third cell shows up as "||".
            Assert.Equal({"900|REDOKUPLOAD||RE900.pdf", "A-100|ARTIKEL||(blob)Bild1"}, Zeilen(Fenster.DGVMediaQueue).Select(Function(z) z.Substring(0, z.LastIndexOf("|"c))))
        Finally
            ' The window is closed even when an assertion fails.
            Fenster.Close()
        End Try
    End Sub

    <Fact>
    Public Sub Dublettenfenster_listet_die_Dubletten_und_legt_Anschrift_und_Adresse_an()
        Anmelden()
        Anschriftzuweisungen()
        ' beide Shopkunden als Dublette der ERP-Anschrift 10001/1, wie der Download sie einträgt
        Dublette("d0000000000000000000000000000001", "d1000000000000000000000000000001")
        Dublette("d0000000000000000000000000000002", "d1000000000000000000000000000002")
        Dim Abgleich As FrmAbgleich = Oeffnen()
        Assert.Equal("2 Adressdubletten gefunden", Abgleich.CmdAdressdublette.Text)

        Abgleich.CmdAdressdublette.PerformClick()
        ' Single fails the test unless exactly one duplicate window is open.
        Dim Fenster As FrmAdressDubletten = Windows.Forms.Application.OpenForms.OfType(Of FrmAdressDubletten).Single()
        Try
            Warten(Function() Zeilen(Fenster.DGVSHOP).Count = 2)
            Assert.Contains("d0000000000000000000000000000002|Muster GmbH|Erika Musterfrau|Industrieweg 5|50667 Köln|erika@example.test", Zeilen(Fenster.DGVSHOP))
            ' Erika: ihre Shopadressen werden neue Anschriften der ERP-Adresse 10001
            Anklicken(Fenster.DGVSHOP, "d0000000000000000000000000000002")
            Assert.Equal("10001/1|Erika|Muster||Hauptstr. 1|12345 Musterstadt|erika@example.com|Preisgruppe:0|Status:0", Zeilen(Fenster.DGVBP).Single())
            ' The ERP contact must be selected as well as the shop customer before CmdNeuerAsp can
            ' add an address to it; the "Yes" answers its question.
            Anklicken(Fenster.DGVBP, "10001/1")
            Using M As New Meldungen("Yes")
                Fenster.CmdNeuerAsp.PerformClick()
            End Using
            Assert.Equal("Dublette: Neue Anschrift der Adresse: 10001 wurde angelegt.", Fenster.LblHinweis.Text)
            ' AnsNr 1 is the existing address and is left out; sorting makes the check independent
            ' of the order in which rows were written.
            Assert.Equal({"1010 Wien", "50667 Köln"}, Saetze("Anschriften").Where(Function(s) s.@AdrNr = "10001" AndAlso s.@AnsNr <> "1").Select(Function(s) s.@PLZ & " " & s.@Ort).OrderBy(Function(a) a))
            ' Max: eine ganz neue Adresse
            Anklicken(Fenster.DGVSHOP, "d0000000000000000000000000000001")
            Using M As New Meldungen("Yes")
                Fenster.CmdNeueAdr.PerformClick()
            End Using
            Assert.Equal("Dublette: Neue Adresse: 10002 wurde angelegt.", Fenster.LblHinweis.Text)
            Assert.Equal("80331 München", Saetze("Anschriften").Where(Function(s) s.@AdrNr = "10002").Select(Function(s) s.@PLZ & " " & s.@Ort).Single())
            ' After both customers have been assigned, no duplicate rows remain.
            Assert.Equal(0, FBGetRecordcount("CUSTOMER_DUBLETTE", "", Nothing))
        Finally
            ' Disposing in Finally keeps a failed test from leaving the window open.
            Fenster.Dispose()
        End Try
    End Sub

    <Fact>
    Public Sub Dublettenfenster_Alle_loeschen_leert_die_Dubletten_und_schliesst_mit_gespeicherter_Lage()
        Anmelden()
        Dublette("d0000000000000000000000000000002", "d1000000000000000000000000000002")
        Dim Abgleich As FrmAbgleich = Oeffnen()
        Abgleich.CmdAdressdublette.PerformClick()
        Dim Fenster As FrmAdressDubletten = Windows.Forms.Application.OpenForms.OfType(Of FrmAdressDubletten).Single()
        Warten(Function() Zeilen(Fenster.DGVSHOP).Count = 1)

        ' "Nein" lässt alles stehen, "Ja" löscht und schliesst
        Using M As New Meldungen("No")
            ' Answering "No" must leave the single duplicate row in place.
            Fenster.CmdAlleLöschen.PerformClick()
        End Using
        Assert.Equal(1, FBGetRecordcount("CUSTOMER_DUBLETTE", "", Nothing))
        ' The width is read while the window is still open, so it can be compared with the stored
        ' FRMDUBLETTE_WIDTH afterwards.
        Dim Breite As Integer = Fenster.Width
        ' Two answers are supplied, in order: "Yes" to confirm deleting everything and "OK" for
        ' the message that follows.
        Using M As New Meldungen("Yes", "OK")
            Fenster.CmdAlleLöschen.PerformClick()
        End Using

        Assert.Equal(0, FBGetRecordcount("CUSTOMER_DUBLETTE", "", Nothing))
        Assert.False(Fenster.Visible)
        Assert.Equal(Breite, CInt(FBGetProgrammParameter("FRMDUBLETTE_WIDTH", FBProgramParameterType.INTEGER, "APPPARAMETER", Nothing)))
        ' After the window closes, the view's button text no longer counts any duplicates.
        Assert.Equal("keine Adressdublette zuzuweisen", Abgleich.CmdAdressdublette.Text)
    End Sub

End Class
