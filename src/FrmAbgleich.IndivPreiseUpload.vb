' Copies customer-specific article prices from the BpNT table BPAbwArtikelDaten into the shop's
' MySQL table vio_customer_price, running as a BackgroundWorker's DoWork handler. A first pass
' walks every record changed since the last successful run and upserts one row per article,
' address and contact into the Firebird table SYNC_N_INDIVPREISE. SQL updates then compare that
' table with SYNC_S_INDIVPREISE, which mirrors what was last sent, and mark rows as new (N),
' changed (C) or deleted (D). A second pass rebuilds the shop rows of each N or C entry from the
' record's base price and discount tiers and rewrites the matching SYNC_S rows, and a third pass
' removes shop prices for D rows. The start time is stored as the new last-success time only after
' all passes, so a cancelled run repeats the same window.
Imports System.ComponentModel
Imports System.Globalization
Imports System.Runtime.CompilerServices
Imports BpNT

Partial Public Class FrmAbgleich
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The same BGWProgress object is reused for every ReportProgress call, so each call sends
    ''' whatever Art and text it holds at that moment. After each record the handler checks
    ''' CancellationPending, and on a cancel it sets e.Cancel and returns at once.
    ''' </summary>
    Private Sub BGWUP_IndivPreise_DoWork(sender As Object, e As System.ComponentModel.DoWorkEventArgs) Handles BGWUP_IndivPreise.DoWork
        Dim worker As System.ComponentModel.BackgroundWorker = CType(sender, System.ComponentModel.BackgroundWorker)
        Dim SQLString, SQLString1, MySQLString As String
        Dim BGWProgress As New BGWProgress
        ' Start of the change window. Each run reads the value that the previous complete run
        ' stored at its own start.
        Dim KundenspezifischePreiseAb As DateTime = FBGetProgrammParameter("SYNCZEIT_INDIVPREISE_LTZERFOLG", FBProgramParameterType.DATE, "APPPARAMETER", Nothing)
        ' Taken before any work, so that this time and not the end time becomes the next window's
        ' start, and records edited during the run are checked again.
        Dim Startsync As DateTime = Now
        Dim DBSyncDatum As DateTime = FBGetProgrammParameter("DBSYNCDATUM", FBProgramParameterType.DATE, "APPPARAMETER", Nothing)
        Dim Mehrwertsteuersatz As Double
        Dim aktuelleZeit, LtzAendBPArtikelDaten As DateTime
        Dim rc_fb, AnzahllDS1 As Integer
        Dim indiZeilen As DataRow
        Dim AdrNummer, ArtikelNummer As String
        Dim lngASPID As Long
        Dim indiprice, Rabatt_pr, Ab_Menge As Double
        ' Despite its name, this caches the gross-to-net divisor per article number (for example
        ' 1.19), used for prices that include tax.
        Dim HashChangedSHAGCustSpecificPrices As New Hashtable
        ' When set, a price of 0 is not sent to the shop. For discount tiers this applies when
        ' both price and discount are 0.
        Dim NoKundenspezifische0EuroPreise As Boolean = FBGetProgrammParameter("NoKundenspezifische0EuroPreise", FBProgramParameterType.BOOLEAN, "APPPARAMETER", Nothing)
        Dim HashAnspIDs As New HashSet(Of Long)
        Dim ArtIDProduct, CustomerID As String
        Dim Pricing_ID As Long = 0
        ' These sets cache shop lookups by article number, so each product is queried in MySQL at
        ' most once per pass. Known-missing articles also skip the query on later records.
        Dim HashNotCorrectAssignedProducts As New HashSet(Of String)
        Dim HashVerifiedCorrectAssignedProducts As New HashSet(Of String)
        Dim HashNotCorrectAssignedAspIDs As New HashSet(Of Long)
        ' Maps a contact ID to the lower-case hex customer id found in the shop, so each contact
        ' is resolved once per run.
        Dim hashcustomerid As New Hashtable
        Dim RabattGruppenID As Integer
        Dim ArtikelImShop As Boolean
        Dim SteuersatzGefunden As Boolean

        ' Removes any range still set on the table, so RecordCount and the range built below start
        ' from the whole table.
        If BPAbwArtikelDaten.IsRanged Then BPAbwArtikelDaten.CancelRange()

        rc_fb = BPAbwArtikelDaten.RecordCount
        aktuelleZeit = KundenspezifischePreiseAb

        Protokoll.WriteEntryProcedure("büro+ kundenspezifische Artikelpreise (abweichende Artikeldaten) prüfen ab: " & aktuelleZeit.ToString, 999)
        Meldung = rc_fb.ToString & " kundenspezifische Artikelpreise ab " & aktuelleZeit.ToString & " werden geprüft."

        ' The first report shows the status text. The second switches Art and resets the progress
        ' display with counter and total set to 0.
        BGWProgress.Art = BGWProgressArt.DGVSTATUSMELDUNG
        BGWProgress.DGVStatusmeldung = Meldung
        worker.ReportProgress(0, BGWProgress)
        BGWProgress.Art = BGWProgressArt.FORTSCHRITTSANZEIGE
        BGWProgress.Counter = 0
        BGWProgress.Rekordanzahl = 0
        BGWProgress.Labeltext = "Kundenspezifische Preise:"
        worker.ReportProgress(0, BGWProgress)

        'Alle abweichenden Artikeldaten seit dem letzten erfolgreichen Abgleich in die Vergleichstabelle übernehmen
        BPAbwArtikelDaten.First()
        ' Limits the table through the LtzAend index to records changed between the stored start
        ' time and now. For example, with a stored 08:00 and a run at 09:00, only records touched
        ' in that hour are visited.
        BPAbwArtikelDaten.Indices("LtzAend").Select()
        BPAbwArtikelDaten.SetRangeStart()
        BPAbwArtikelDaten.Fields("LtzAend").AsDateTime = aktuelleZeit
        BPAbwArtikelDaten.SetRangeEnd()
        BPAbwArtikelDaten.Fields("LtzAend").AsDateTime = Now
        BPAbwArtikelDaten.ApplyRange()

        HashNotCorrectAssignedProducts.Clear()

        While Not BPAbwArtikelDaten.Eof
            ' Article numbers are trimmed and, for the caches, upper-cased, so "abc " and "ABC"
            ' count as the same article.
            ArtikelNummer = StringNOTDBNull(BPAbwArtikelDaten.Fields("ArtNr").Text, "").Trim
            ArtikelImShop = True

            ' Verified articles go straight on, and known-missing ones only drop their comparison
            ' rows. Unknown ones are looked up by product_number in the shop's product table, and
            ' the result is remembered in one of the two sets.
            If Not HashVerifiedCorrectAssignedProducts.Contains(ArtikelNummer.ToUpper) Then
                If HashNotCorrectAssignedProducts.Contains(ArtikelNummer.ToUpper) Then
                    ' Removing all comparison rows of a missing article means any SYNC_S rows for
                    ' it get marked D below, so their shop prices are deleted in the last pass.
                    SQLString = "Delete from SYNC_N_INDIVPREISE where ArtNr='" & ArtikelNummer.Replace("'", "''") & "';"
                    FBExecuteSQLNonQuery(SQLString, Nothing, "")
                    Protokoll.WriteEntry("Den Artikel: " & ArtikelNummer & " gibt es im Shop nicht - Indivpreis wird nicht übertragen.", 999)
                    ArtikelImShop = False
                Else
                    ' Backslashes are doubled for the MySQL string literal and single quotes
                    ' doubled. hex(id) returns the binary product id as text, lowered to match the
                    ' lower-case ids used elsewhere.
                    MySQLString = "Select hex(id) from product where product.product_number='" & ArtikelNummer.Replace("\", "\\").Replace("'", "''") & "';"
                    ArtIDProduct = MySQLGetStringVALUE(MySQLString).ToLower

                    If ArtIDProduct = "" Then
                        SQLString = "Delete from SYNC_N_INDIVPREISE where ArtNr='" & ArtikelNummer.Replace("'", "''") & "';"
                        FBExecuteSQLNonQuery(SQLString, Nothing, "")
                        Protokoll.WriteEntry("Den Artikel: " & ArtikelNummer & " gibt es im Shop nicht - Indivpreis wird nicht übertragen.", 999)
                        HashNotCorrectAssignedProducts.Add(ArtikelNummer.ToUpper)
                        ArtikelImShop = False
                    Else
                        HashVerifiedCorrectAssignedProducts.Add(ArtikelNummer.ToUpper)
                    End If
                End If
            End If

            If ArtikelImShop Then
                ' The address number is needed both for the delete statements below and for
                ' finding the address's contacts.
                AdrNummer = StringNOTDBNull(BPAbwArtikelDaten.Fields("AdrNr").Text, "").Trim

                ' A zero price while zero prices are excluded, or a blocked price (GspKz), removes
                ' the comparison row for this article and address, so a price already sent becomes
                ' D. A record without an address is only logged and leaves existing rows
                ' untouched.
                If DoubleNOTDBNull(BPAbwArtikelDaten.Fields("AbwPr").Value, 0) = 0 And NoKundenspezifische0EuroPreise Then
                    SQLString = "Delete from SYNC_N_INDIVPREISE where ArtNr='" & ArtikelNummer.Replace("'", "''") & "' and AdrNR='" & AdrNummer.Replace("'", "''") & "';"
                    FBExecuteSQLNonQuery(SQLString, Nothing, "")
                    Protokoll.WriteEntry("Der Artikel: " & ArtikelNummer & " ist bei der Adresse: " & AdrNummer & " mit 0,- Euro als abweichender Preis hinterlegt - er soll nicht übernommen werden.", 999)
                ElseIf BooleanNotDBnull(BPAbwArtikelDaten.Fields("GspKz").Value, False) Then
                    Meldung = ""
                    SQLString = "Delete from SYNC_N_INDIVPREISE where ArtNr='" & ArtikelNummer.Replace("'", "''") & "' and AdrNR='" & AdrNummer.Replace("'", "''") & "';"
                    FBExecuteSQLNonQuery(SQLString, Nothing, "")
                    Protokoll.WriteEntry("Der Artikel: " & ArtikelNummer & " ist bei der Adresse: " & AdrNummer & " als abweichender Preis hinterlegt - der abw. Preis ist aber gesperrt und wird daher hier nicht übernommen.", 999)
                ElseIf AdrNummer = "" Then
                    Protokoll.WriteEntry("Beim Artikel: " & ArtikelNummer & " ist zwar ein individueller Preis in der Datenbank - dazu fehlt aber eine Adressnummer - daher wird er hier nicht übernommen.", 10)
                Else
                    'Alle Ansprechpartner der Adresse ermitteln
                    BPAnsprechpartner.First()
                    ' With KeyFieldCount 1, only AdrNr of the three-field index is matched.
                    ' GotoKey lands on the address's first contact, and the loop collects IDs
                    ' until the address number changes or the table ends.
                    BPAnsprechpartner.Indices("AdrNrAnsNrAspNr").Select()
                    BPAnsprechpartner.SetKey()
                    BPAnsprechpartner.Fields("AdrNr").AsString = AdrNummer
                    BPAnsprechpartner.KeyFieldCount = 1

                    If BPAnsprechpartner.GotoKey Then
                        ' Cleared per address, so contacts of an earlier address never receive
                        ' this price.
                        HashAnspIDs.Clear()
                        While BPAnsprechpartner.Fields("AdrNr").AsString = AdrNummer And Not BPAnsprechpartner.Eof
                            ' The set keeps each contact ID once, even if the index yields it more
                            ' than once.
                            HashAnspIDs.Add(CLng(BPAnsprechpartner.Fields("ID").Value))
                            BPAnsprechpartner.Next()
                        End While

                        ' Writes one comparison row per contact. Firebird's UPDATE OR INSERT ...
                        ' MATCHING updates the row with the same address, article and contact or
                        ' adds a new one. It stores the record's LtzAend, Change '0' and WShopKZ
                        ' 1, which also clears a -1 flag set by an earlier run.
                        For Each lngASPID In HashAnspIDs
                            SQLString = "update or insert into SYNC_N_INDIVPREISE (AdrNr,ArtNr,ASPID,LtzAend,Change,WShopKZ) values "
                            SQLString += "("
                            SQLString += "'" & AdrNummer.Replace("'", "''") & "',"
                            SQLString += "'" & ArtikelNummer.Replace("'", "''") & "',"
                            SQLString += lngASPID & ","
                            SQLString += "'" & BPAbwArtikelDaten.Fields("LtzAend").Value.ToString & "',"
                            SQLString += "'0',"
                            SQLString += "1"
                            SQLString += " ) matching (AdrNr,ArtNr,ASPID)"
                            FBExecuteSQLNonQuery(SQLString, Nothing, "")
                        Next
                    End If
                End If
            End If

            ' Stopping here skips classification and leaves the stored time unchanged, so the next
            ' run walks the same window again.
            If worker.CancellationPending Then
                e.Cancel = True
                Exit Sub
            End If
            BPAbwArtikelDaten.Next()
        End While

        Meldung = FBGetRecordcount("SYNC_N_INDIVPREISE", "", Nothing).ToString & " kundenspezifische Preise in Vergleichstabelle vorhanden."
        Protokoll.WriteEntry(Meldung, 999)

        ' Rows whose article is missing from SYNC_N_ARTIKEL get WSHOPKZ 0. The second pass still
        ' reads them, since it excludes only -1.
        SQLString = "update sync_n_indivpreise set wshopkz=0 where (artnr) not in (Select Artnr from sync_n_artikel)"
        FBExecuteSQLNonQuery(SQLString, Nothing, "")

        ' All flags are reset before classification, so marks from the previous run cannot linger.
        SQLString = "Update SYNC_N_INDIVPREISE set Change = '0';"
        FBExecuteSQLNonQuery(SQLString, Nothing, "")
        SQLString = "Update SYNC_S_INDIVPREISE set Change = '0';"
        FBExecuteSQLNonQuery(SQLString, Nothing, "")

        'Neue Preise
        SQLString = "Update sync_n_indivpreise set change='N' where "
        ' New means there is no SYNC_S row for the same article and contact. For example, a
        ' contact added to an address yields N rows for all of that address's prices.
        SQLString += " (sync_n_indivpreise.artnr) not in "
        SQLString += " (Select artnr from sync_s_indivpreise where sync_s_indivpreise.artnr=sync_n_indivpreise.artnr and sync_s_indivpreise.aspid=sync_n_indivpreise.aspid);"
        FBExecuteSQLNonQuery(SQLString, Nothing, "")

        'Gelöschte Preise
        SQLString = "Update sync_s_indivpreise set change='D' where "
        ' Deleted means a sent SYNC_S row no longer has a SYNC_N row for the same article and
        ' contact, for example after the deletions in the first pass.
        SQLString += " (sync_S_indivpreise.artnr) not in "
        SQLString += " (Select artnr from sync_N_indivpreise where sync_N_indivpreise.artnr=sync_S_indivpreise.artnr and sync_N_indivpreise.aspid=sync_S_indivpreise.aspid);"
        FBExecuteSQLNonQuery(SQLString, Nothing, "")

        'Geänderte Preise
        SQLString = " UPDATE sync_n_indivpreise"
        ' Changed means a sent row for the same article and contact exists and the LtzAend values
        ' differ by more than 999 ms, or the sent row has no LtzAend. For example, 10:00:00.000
        ' against 10:00:00.500 counts as unchanged, while 10:00:01.200 counts as changed. The
        ' outer IN compares only article numbers, so every SYNC_N row of such an article gets C.
        SQLString += " SET CHANGE='C' where (sync_n_indivpreise.artnr) IN ("
        SQLString += " SELECT sync_n_indivpreise.artnr FROM sync_n_indivpreise,sync_s_indivpreise WHERE "
        SQLString += " ((sync_n_indivpreise.artnr=sync_s_indivpreise.artnr and sync_n_indivpreise.aspid = sync_s_indivpreise.aspid)"
        SQLString += " AND (abs(Datediff(millisecond,sync_n_indivpreise.LTZAEND,sync_s_indivpreise.LTZAEND))>999))"
        SQLString += " OR "
        SQLString += " ((sync_n_indivpreise.artnr=sync_s_indivpreise.artnr and sync_n_indivpreise.aspid = sync_s_indivpreise.aspid) AND "
        SQLString += " (sync_s_indivpreise.LTZAEND is null)));"
        FBExecuteSQLNonQuery(SQLString, Nothing, "")

        ' Only N and C rows not flagged -1 are processed. The rows are read back from FBDataset
        ' under the table name given here.
        SQLString = "Select ID,ArtNr,ADRNR,ASPID,Change,Ltzaend,WSHOPKZ from sync_n_IndivPreise where (sync_n_IndivPreise.change='N' or sync_n_IndivPreise.change='C') and WSHOPKZ<>-1;"
        FBFillDataset("sync_n_IndivPreise", 72, "", SQLString, "", Nothing, Nothing)

        AnzahllDS1 = FBDataset.Tables("sync_n_IndivPreise").Rows.Count

        If AnzahllDS1 = 1 Then
            Meldung = "Ein kundenspezifischer Preis wird geprüft."
        Else
            Meldung = "Es werden " & AnzahllDS1.ToString & " kundenspezifische Preise geprüft."
        End If

        BGWProgress.Art = BGWProgressArt.DGVSTATUSMELDUNG
        BGWProgress.DGVStatusmeldung = Meldung
        BGWProgress.Labeltext = "Kundenspezifische Preise:"
        worker.ReportProgress(0, BGWProgress)

        If AnzahllDS1 <> 0 Then
            ' All per-run caches are emptied, because the first pass filled
            ' HashNotCorrectAssignedProducts with upper-cased keys while this pass uses the
            ' article numbers as stored.
            HashChangedSHAGCustSpecificPrices.Clear()
            HashNotCorrectAssignedProducts.Clear()
            HashNotCorrectAssignedAspIDs.Clear()
            hashcustomerid.Clear()

            For Each indiZeilen In FBDataset.Tables("sync_n_IndivPreise").Rows

                If IntegerNotDBNull(indiZeilen("WSHOPKZ"), 0) <> -1 Then

                    ArtikelNummer = indiZeilen("ArtNr").ToString.Trim

                    ' A product missing from the shop is queried once per pass. Its rows keep
                    ' their N or C mark and are not flagged -1, so they are tried again on later
                    ' runs.
                    If HashNotCorrectAssignedProducts.Contains(ArtikelNummer) Then
                        Protokoll.WriteEntry("Den Artikel: " & ArtikelNummer & " gibt es im Shop nicht - Indivpreis wird nicht übertragen.", 999)
                    Else
                        MySQLString = "Select hex(id) from product where product.product_number='" & ArtikelNummer.Replace("\", "\\").Replace("'", "''") & "';"
                        ArtIDProduct = MySQLGetStringVALUE(MySQLString).ToLower

                        If ArtIDProduct = "" Then
                            Protokoll.WriteEntry("Den Artikel: " & ArtikelNummer & " gibt es im Shop nicht - Indivpreis wird nicht übertragen.", 999)
                            HashNotCorrectAssignedProducts.Add(ArtikelNummer)
                        Else
                            AdrNummer = indiZeilen("AdrNr").ToString.Trim
                            lngASPID = CLng(indiZeilen("aspid"))

                            ' Contacts already found missing in the shop are skipped without
                            ' another query.
                            If HashNotCorrectAssignedAspIDs.Contains(lngASPID) Then
                                Protokoll.WriteEntry("Der Ansprechpartner: " & lngASPID.ToString & " ist nicht im Shop - Indivpreis wird nicht übertragen.", 999)
                                HashNotCorrectAssignedAspIDs.Add(lngASPID)
                            Else
                                Pricing_ID = CLng(indiZeilen("id"))

                                ' Lifts the first pass's LtzAend range, so the key search on
                                ' AdrNrArtNr is not limited to that window.
                                If BPAbwArtikelDaten.IsRanged Then BPAbwArtikelDaten.CancelRange()
                                BPAbwArtikelDaten.First()
                                BPAbwArtikelDaten.Indices("AdrNrArtNr").Select()
                                BPAbwArtikelDaten.SetKey()

                                BPAbwArtikelDaten.Fields("AdrNr").AsString = AdrNummer
                                BPAbwArtikelDaten.Fields("ArtNr").AsString = ArtikelNummer

                                ' The price record may have been deleted since its comparison row
                                ' was written. In that case it is only logged and nothing is sent.
                                If Not BPAbwArtikelDaten.GotoKey Then
                                    Protokoll.WriteErrorEntry("Der abweichende Preis des Artikels: " & ArtikelNummer & " vom Kunden: " & AdrNummer & " kann nicht mehr gefunden werden")
                                Else

                                    ' Records without LtzAend use 1 January 1900. The value
                                    ' becomes updated_at in the shop and LTZAEND in SYNC_S, which
                                    ' the next run's C check compares against.
                                    LtzAendBPArtikelDaten = DateNOTDBNull(BPAbwArtikelDaten.Fields("LtzAend").Value, #1/1/1900#)

                                    'zugehörigen Shop-Kunden ermitteln
                                    If hashcustomerid.ContainsKey(lngASPID) Then
                                        ' Reuses the customer id already resolved for this contact
                                        ' during this run.
                                        CustomerID = hashcustomerid(lngASPID).ToString
                                    Else

                                        ' Contacts are mapped through CS_SC6: the row with bptable
                                        ' ANSPRECHPARTNER and bpid equal to the contact ID holds
                                        ' the shop id as hex in swid. That value is unhexed to
                                        ' join customer.id and returned as lower-case hex.
                                        MySQLString = "SELECT "
                                        MySQLString += " lower(hex( `customer`.`id`)) as customer_id"
                                        MySQLString += " FROM"
                                        MySQLString += " `CS_SC6`"
                                        MySQLString += " LEFT OUTER JOIN `customer` ON (unhex(`CS_SC6`.`swid`) = `customer`.`id`)"
                                        MySQLString += " WHERE"
                                        MySQLString += " `CS_SC6`.`bptable` = 'ANSPRECHPARTNER' AND "
                                        MySQLString += " `CS_SC6`.`bpid` =" & lngASPID.ToString

                                        CustomerID = MySQLGetStringVALUE(MySQLString)

                                        ' An unmapped contact gets WSHOPKZ -1 on this comparison
                                        ' row, so later runs skip it until the first pass rewrites
                                        ' the row with WShopKZ 1.
                                        If CustomerID = "" Then
                                            Protokoll.WriteEntry("Der Ansprechpartner: " & lngASPID.ToString & " ist nicht im Shop - Indivpreis wird nicht übertragen.", 999)

                                            SQLString = "Update SYNC_N_INDIVPREISE set WSHOPKZ=-1 where SYNC_N_INDIVPREISE.ID=" & Pricing_ID.ToString
                                            HashNotCorrectAssignedAspIDs.Add(lngASPID)
                                            FBExecuteSQLNonQuery(SQLString, Nothing, "")
                                        Else
                                            hashcustomerid.Add(lngASPID, CustomerID)
                                        End If
                                    End If

                                    If CustomerID <> "" Then
                                        ' Prices stored including tax are divided by a factor
                                        ' derived from the article's tax key. Net prices keep the
                                        ' factor 1, so they are sent unchanged.
                                        Dim InklusiveSteuer As Boolean = BooleanNotDBnull(BPAbwArtikelDaten.Fields("IklStKz").Value, False)
                                        Mehrwertsteuersatz = 1
                                        SteuersatzGefunden = True

                                        'Bruttopreise werden über den Mehrwertsteuersatz des Artikels auf Netto umgerechnet
                                        If InklusiveSteuer Then

                                            ' The factor is computed once per article: find the
                                            ' article by number, read its tax key StSchl, find
                                            ' that key in the tax table and take its rate SZ.
                                            If HashChangedSHAGCustSpecificPrices.ContainsKey(ArtikelNummer) Then
                                                Mehrwertsteuersatz = HashChangedSHAGCustSpecificPrices(ArtikelNummer)
                                            Else
                                                BPArtikel.Indices("Nr").Select()
                                                BPArtikel.SetKey()
                                                BPARTIKEL_ARTNR.AsString = ArtikelNummer

                                                If Not BPArtikel.GotoKey Then
                                                    Protokoll.WriteErrorEntry("Der Artikel " & ArtikelNummer & " für den ein kundenspezifischer Preis hinterlegt ist existiert nicht.")
                                                    ' Without the article, no factor is known, and no
                                                    ' shop or SYNC_S rows are rebuilt for this record.
                                                    SteuersatzGefunden = False
                                                Else
                                                    If BPMandant_UST.IsRanged Then BPMandant_UST.CancelRange()
                                                    BPMandant_UST.Indices("NR").Select()
                                                    BPMandant_UST.SetKey()
                                                    ' Val turns the tax key text into a number, so an
                                                    ' empty key becomes 0.
                                                    BPMandant_UST.Fields("StSchl").AsInteger = Val(StringNOTDBNull(BPARTIKEL_STSCHL.Text, ""))
                                                    If Not BPMandant_UST.GotoKey Then
                                                        ' A missing tax key and a rate of 0 both fall back
                                                        ' to 19 %, so a gross price is always divided by
                                                        ' more than 1.
                                                        Protokoll.WriteErrorEntry("Zur Artikelnummer: " & ArtikelNummer & " wurde kein Steuerschlüssel gefunden. Annahme: 19%")
                                                        Mehrwertsteuersatz = 19.0
                                                    Else
                                                        Mehrwertsteuersatz = DoubleNOTDBNull(BPMandant_UST.Fields("SZ").Value, 19)
                                                        Protokoll.WriteEntry("erkannter Mehrwertsteuersatz beim Artikel: " & ArtikelNummer & ": " & Mehrwertsteuersatz.ToString & " %", 999)
                                                    End If

                                                    'falls 0 als Mehrwertsteuer angegeben ist
                                                    If Mehrwertsteuersatz = 0 Then Mehrwertsteuersatz = 19

                                                    ' Turns the percentage into a divisor: 19 gives (100
                                                    ' + 19) / 100 = 1.19, so a gross price of 11.90 is
                                                    ' sent as 11.90 / 1.19 = 10.00.
                                                    Mehrwertsteuersatz = (100 + Mehrwertsteuersatz) / 100
                                                    HashChangedSHAGCustSpecificPrices.Add(ArtikelNummer, Mehrwertsteuersatz)
                                                End If
                                            End If
                                        End If

                                        If SteuersatzGefunden Then

                                            ' MySQLString collects one multi-row INSERT for the
                                            ' shop, and SQLString1 collects one INSERT ... SELECT
                                            ' for SYNC_S. Both statements run only after all tiers
                                            ' have been added.
                                            MySQLString = "insert into vio_customer_price (id,customer_id,product_id,product_version_id,quantity_start,quantity_end,price,discount,updated_at) values "

                                            SQLString1 = "insert into sync_s_indivpreise (CUSTID,ARTNR,AB_MENGE,CHANGE,LTZAEND,ASPID) "

                                            ' When Rab0.Mge is not 1 (including an empty first
                                            ' tier), the deviating price AbwPr applies from 1
                                            ' piece up to one below the first tier, followed by
                                            ' each tier. For example, Rab0.Mge 10 and Rab1.Mge 50,
                                            ' with Rab1 as the last enabled tier, give rows for
                                            ' 1–9 at AbwPr, 10–49 at Rab0's price and 50 upward at
                                            ' Rab1's.
                                            If DoubleNOTDBNull(BPAbwArtikelDaten.Fields("Rab0.Mge").Value, 0) <> 1 Then
                                                'Der abweichende Preis gilt ab 1 Stück bis zur ersten Rabattstaffel
                                                indiprice = DoubleNOTDBNull(BPAbwArtikelDaten.Fields("AbwPr").Value, 0)
                                                Rabatt_pr = 0

                                                ' With zero prices excluded, a zero base price skips
                                                ' the tiers too. No rows are appended, and the
                                                ' deletes below leave the customer without prices
                                                ' for this product.
                                                If indiprice = 0 AndAlso NoKundenspezifische0EuroPreise Then
                                                    Protokoll.WriteEntry("Der hinterlegte Sonderpreis ist 0,- Euro und wird daher nicht übernommen.", 999)
                                                Else
                                                    MySQLString += "("
                                                    ' Each shop row gets a fresh random id. The
                                                    ' customer, product and product version ids are hex
                                                    ' strings that unhex turns into binary.
                                                    MySQLString += "unhex('" & System.Guid.NewGuid.ToString("N") & "'),"
                                                    MySQLString += "unhex('" & CustomerID & "'),unhex('" & ArtIDProduct & "'),unhex('" & Product_Version_ID & "'),"

                                                    MySQLString += "1,"

                                                    ' quantity_end is one below the first tier's
                                                    ' quantity. When that quantity is 1 or less, the end
                                                    ' is NULL, meaning open-ended.
                                                    If DoubleNOTDBNull(BPAbwArtikelDaten.Fields("Rab0.Mge").Value, 0) > 1 Then
                                                        MySQLString += (DoubleNOTDBNull(BPAbwArtikelDaten.Fields("Rab0.Mge").Value, 0) - 1).ToString & ","
                                                    Else
                                                        MySQLString += "NULL,"
                                                    End If

                                                    ' The price is rounded to cents before dividing, so
                                                    ' the net value sent is not itself rounded.
                                                    ' InvariantCulture keeps the decimal point MySQL
                                                    ' expects.
                                                    MySQLString += (Math.Round(indiprice, 2) / Mehrwertsteuersatz).ToString(CultureInfo.InvariantCulture) & ","

                                                    ' The base price row carries no discount.
                                                    MySQLString += "NULL,"

                                                    MySQLString += "'" & LtzAendBPArtikelDaten.ToString("yyyy-MM-dd HH:mm:ss") & "'"
                                                    MySQLString += ")"

                                                    ' Each SYNC_S row is built as SELECT ... FROM
                                                    ' RDB$DATABASE, Firebird's one-row system table, and
                                                    ' chained to the next with UNION ALL.
                                                    SQLString1 += " SELECT "
                                                    SQLString1 += "'" & CustomerID & "',"
                                                    SQLString1 += "'" & ArtikelNummer.Replace("'", "''") & "',"
                                                    SQLString1 += "1,"
                                                    SQLString1 += "'0',"
                                                    SQLString1 += "'" & LtzAendBPArtikelDaten & "',"
                                                    SQLString1 += lngASPID.ToString
                                                    SQLString1 += " FROM RDB$DATABASE UNION ALL "

                                                    ' Tiers 0 up to
                                                    ' BPAnzahl_Freigeschalteter_Rabattgruppen inclusive
                                                    ' are read from the fields Rab<n>.Mge, .Pr and .Sz.
                                                    ' Tiers with a quantity of 0 are skipped.
                                                    If BPAnzahl_Freigeschalteter_Rabattgruppen > 0 Then
                                                        For RabattGruppenID = 0 To BPAnzahl_Freigeschalteter_Rabattgruppen
                                                            Ab_Menge = DoubleNOTDBNull(BPAbwArtikelDaten.Fields("Rab" & RabattGruppenID.ToString & ".Mge").Value, 0)

                                                            If Ab_Menge > 0 Then
                                                                indiprice = DoubleNOTDBNull(BPAbwArtikelDaten.Fields("Rab" & RabattGruppenID.ToString & ".Pr").Value, 0)
                                                                Rabatt_pr = DoubleNOTDBNull(BPAbwArtikelDaten.Fields("Rab" & RabattGruppenID.ToString & ".Sz").Value, 0)

                                                                ' A tier is sent unless both its price and discount
                                                                ' are 0 while zero prices are excluded. A tier with
                                                                ' only a discount is sent with price NULL and its
                                                                ' discount.
                                                                If Not (indiprice = 0 And Rabatt_pr = 0) OrElse Not NoKundenspezifische0EuroPreise Then

                                                                    MySQLString += ",("
                                                                    MySQLString += "unhex('" & System.Guid.NewGuid.ToString("N") & "'),"
                                                                    MySQLString += "unhex('" & CustomerID & "'),unhex('" & ArtIDProduct & "'),unhex('" & Product_Version_ID & "'),"

                                                                    MySQLString += Ab_Menge.ToString & ","

                                                                    ' The last enabled tier is open-ended. Otherwise the
                                                                    ' range ends one below the next tier's quantity; for
                                                                    ' example, a next tier at 100 gives an end of 99.
                                                                    If RabattGruppenID = BPAnzahl_Freigeschalteter_Rabattgruppen Then
                                                                        MySQLString += "NULL,"
                                                                    Else
                                                                        If DoubleNOTDBNull(BPAbwArtikelDaten.Fields("Rab" & (RabattGruppenID + 1).ToString & ".Mge").Value, 0) > 1 Then
                                                                            MySQLString += (DoubleNOTDBNull(BPAbwArtikelDaten.Fields("Rab" & (RabattGruppenID + 1).ToString & ".Mge").Value, 0) - 1).ToString & ","
                                                                        Else
                                                                            MySQLString += "NULL,"
                                                                        End If
                                                                    End If

                                                                    If indiprice = 0 Then
                                                                        MySQLString += "NULL,"
                                                                    Else
                                                                        MySQLString += (Math.Round(indiprice, 2) / Mehrwertsteuersatz).ToString(CultureInfo.InvariantCulture) & ","
                                                                    End If

                                                                    If Rabatt_pr = 0 Then
                                                                        MySQLString += "NULL,"
                                                                    Else
                                                                        MySQLString += Math.Round(Rabatt_pr, 2).ToString(CultureInfo.InvariantCulture) & ","
                                                                    End If

                                                                    MySQLString += "'" & LtzAendBPArtikelDaten.ToString("yyyy-MM-dd HH:mm:ss") & "'"
                                                                    MySQLString += ")"

                                                                    SQLString1 += " SELECT "
                                                                    SQLString1 += "'" & CustomerID & "',"
                                                                    SQLString1 += "'" & ArtikelNummer.Replace("'", "''") & "',"
                                                                    SQLString1 += Ab_Menge.ToString & ","
                                                                    SQLString1 += "'0',"
                                                                    SQLString1 += "'" & LtzAendBPArtikelDaten & "',"
                                                                    SQLString1 += lngASPID.ToString
                                                                    SQLString1 += " FROM RDB$DATABASE UNION ALL "

                                                                End If
                                                            End If
                                                        Next
                                                    End If
                                                End If

                                            Else

                                                ' Here the first tier already starts at 1. The first
                                                ' row takes Rab0's price and discount and ends one
                                                ' below Rab1.Mge, and the loop below starts at tier
                                                ' 1.
                                                Protokoll.WriteEntry("Bei diesem Artikel beginnt die Rabattstaffel bei 1 Stück - daher wird der 1. Preis direkt aus den Rabattstaffelpreisen geladen.", 999)
                                                indiprice = DoubleNOTDBNull(BPAbwArtikelDaten.Fields("Rab0.Pr").Value, 0)
                                                Rabatt_pr = DoubleNOTDBNull(BPAbwArtikelDaten.Fields("Rab0.Sz").Value, 0)

                                                If Not (indiprice = 0 And Rabatt_pr = 0) OrElse Not NoKundenspezifische0EuroPreise Then
                                                    MySQLString += "("
                                                    MySQLString += "unhex('" & System.Guid.NewGuid.ToString("N") & "'),"
                                                    MySQLString += "unhex('" & CustomerID & "'),unhex('" & ArtIDProduct & "'),unhex('" & Product_Version_ID & "'),"

                                                    MySQLString += "1,"

                                                    If DoubleNOTDBNull(BPAbwArtikelDaten.Fields("Rab1.Mge").Value, 0) > 1 Then
                                                        MySQLString += (DoubleNOTDBNull(BPAbwArtikelDaten.Fields("Rab1.Mge").Value, 0) - 1).ToString & ","
                                                    Else
                                                        MySQLString += "NULL,"
                                                    End If

                                                    MySQLString += (Math.Round(indiprice, 2) / Mehrwertsteuersatz).ToString(CultureInfo.InvariantCulture) & ","

                                                    If Rabatt_pr = 0 Then
                                                        MySQLString += "NULL,"
                                                    Else
                                                        MySQLString += Math.Round(Rabatt_pr, 2).ToString(CultureInfo.InvariantCulture) & ","
                                                    End If

                                                    MySQLString += "'" & LtzAendBPArtikelDaten.ToString("yyyy-MM-dd HH:mm:ss") & "'"
                                                    MySQLString += ")"

                                                    SQLString1 += " SELECT "
                                                    SQLString1 += "'" & CustomerID & "',"
                                                    SQLString1 += "'" & ArtikelNummer.Replace("'", "''") & "',"
                                                    SQLString1 += "1,"
                                                    SQLString1 += "'0',"
                                                    SQLString1 += "'" & LtzAendBPArtikelDaten & "',"
                                                    SQLString1 += lngASPID.ToString
                                                    SQLString1 += " FROM RDB$DATABASE UNION ALL "

                                                    'weitere Rabattstaffeln ab Staffel 1
                                                    If BPAnzahl_Freigeschalteter_Rabattgruppen > 0 Then
                                                        ' Uses the same range rules as the loop above,
                                                        ' except that a tier's price is always divided here,
                                                        ' so a price of 0 is sent as 0 rather than NULL.
                                                        For RabattGruppe As Integer = 1 To BPAnzahl_Freigeschalteter_Rabattgruppen
                                                            Ab_Menge = DoubleNOTDBNull(BPAbwArtikelDaten.Fields("Rab" & RabattGruppe.ToString & ".Mge").Value, 0)

                                                            If Ab_Menge > 0 Then
                                                                indiprice = DoubleNOTDBNull(BPAbwArtikelDaten.Fields("Rab" & RabattGruppe.ToString & ".Pr").Value, 0)
                                                                Rabatt_pr = DoubleNOTDBNull(BPAbwArtikelDaten.Fields("Rab" & RabattGruppe.ToString & ".Sz").Value, 0)

                                                                If Not (indiprice = 0 And Rabatt_pr = 0) OrElse Not NoKundenspezifische0EuroPreise Then

                                                                    MySQLString += ",("
                                                                    MySQLString += "unhex('" & System.Guid.NewGuid.ToString("N") & "'),"
                                                                    MySQLString += "unhex('" & CustomerID & "'),unhex('" & ArtIDProduct & "'),unhex('" & Product_Version_ID & "'),"
                                                                    MySQLString += Ab_Menge.ToString & ","

                                                                    If RabattGruppe = BPAnzahl_Freigeschalteter_Rabattgruppen Then
                                                                        MySQLString += "NULL,"
                                                                    Else
                                                                        If DoubleNOTDBNull(BPAbwArtikelDaten.Fields("Rab" & (RabattGruppe + 1).ToString & ".Mge").Value, 0) > 1 Then
                                                                            MySQLString += (DoubleNOTDBNull(BPAbwArtikelDaten.Fields("Rab" & (RabattGruppe + 1).ToString & ".Mge").Value, 0) - 1).ToString & ","
                                                                        Else
                                                                            MySQLString += "NULL,"
                                                                        End If
                                                                    End If

                                                                    MySQLString += (Math.Round(indiprice, 2) / Mehrwertsteuersatz).ToString(CultureInfo.InvariantCulture) & ","

                                                                    If Rabatt_pr = 0 Then
                                                                        MySQLString += "NULL,"
                                                                    Else
                                                                        MySQLString += Math.Round(Rabatt_pr, 2).ToString(CultureInfo.InvariantCulture) & ","
                                                                    End If

                                                                    MySQLString += "'" & LtzAendBPArtikelDaten.ToString("yyyy-MM-dd HH:mm:ss") & "'"
                                                                    MySQLString += ")"

                                                                    SQLString1 += " SELECT "
                                                                    SQLString1 += "'" & CustomerID & "',"
                                                                    SQLString1 += "'" & ArtikelNummer.Replace("'", "''") & "',"
                                                                    SQLString1 += Ab_Menge.ToString & ","
                                                                    SQLString1 += "'0',"
                                                                    SQLString1 += "'" & LtzAendBPArtikelDaten & "',"
                                                                    SQLString1 += lngASPID.ToString
                                                                    SQLString1 += " FROM RDB$DATABASE UNION ALL "

                                                                End If
                                                            End If
                                                        Next
                                                    End If
                                                End If
                                            End If

                                            'Alle kundenspezifischen Preise des Kunden zu diesem Artikel löschen und neu anlegen
                                            MySQLExecuteSQLNonQuery("Delete from vio_customer_price where customer_id=unhex('" & CustomerID & "') and product_id=unhex('" & ArtIDProduct & "');", False)
                                            ' The shop rows for this customer and product are
                                            ' always deleted first, so tiers that no longer exist
                                            ' disappear. The insert runs only if a value row was
                                            ' appended, which this check detects because the
                                            ' INSERT header holds no customer id.
                                            If MySQLString.Contains(CustomerID) Then
                                                Protokoll.WriteEntry(MySQLString, 10)
                                                MySQLExecuteSQLNonQuery(MySQLString, False)
                                            Else
                                                Protokoll.WriteEntry("Kein individueller Preis bei diesem Kunden gefunden.", 10)
                                            End If

                                            ' SYNC_S is rewritten the same way: all rows of this
                                            ' customer and article are deleted and then
                                            ' re-inserted. This keeps the mirror equal to what the
                                            ' shop now holds.
                                            SQLString = "Delete from sync_s_indivpreise where custid='" & CustomerID & "' and ARTNR='" & ArtikelNummer.Replace("'", "''") & "';"
                                            FBExecuteSQLNonQuery(SQLString, Nothing, "")

                                            If SQLString1.Contains(CustomerID) Then
                                                If SQLString1.EndsWith("FROM RDB$DATABASE UNION ALL ") Then
                                                    ' Cutting the last 11 characters removes the
                                                    ' trailing " UNION ALL ", so the statement ends in
                                                    ' "FROM RDB$DATABASE;".
                                                    SQLString1 = Strings.Left(SQLString1, SQLString1.Length - 11) & ";"
                                                    FBExecuteSQLNonQuery(SQLString1, Nothing, "")
                                                Else
                                                    Protokoll.WriteErrorEntry("Die SQL Abfrage scheint einen Fehler zu haben: " & SQLString1)
                                                End If
                                                Protokoll.WriteEntry(SQLString1, 10)
                                            End If
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If

                ' Stopping mid-pass leaves some N or C rows unsent. Because the stored time is not
                ' updated and Change is reclassified on every run, they are picked up again next
                ' time.
                If worker.CancellationPending Then
                    e.Cancel = True
                    Exit Sub
                End If
            Next
        End If

        'Gelöschte kundenspezifische Preise im Shop entfernen
        SQLString = "Select ID, CustID, ArtNr From sync_s_IndivPreise Where sync_s_IndivPreise.change ='D';"
        ' Rows marked D are removed from the shop by product and customer, then from SYNC_S. If
        ' the product no longer exists in the shop, the SYNC_S row is kept and is marked D again
        ' on the next run.
        FBFillDataset("sync_S_IndivPreise", 73, "", SQLString, "", Nothing, Nothing)

        For Each indiZeilen In FBDataset.Tables("sync_s_indivpreise").Rows
            MySQLString = "Select hex(id) from product where product.product_number='" & indiZeilen("ArtNr").ToString.Trim.Replace("\", "\\").Replace("'", "''") & "';"
            ArtIDProduct = MySQLGetStringVALUE(MySQLString).ToLower

            If ArtIDProduct <> "" Then
                MySQLString = "delete from vio_customer_price where product_id=unhex('" & ArtIDProduct & "') and customer_id=unhex('" & indiZeilen("Custid").ToString & "');"
                MySQLExecuteSQLNonQuery(MySQLString, False)

                FBExecuteSQLNonQuery("Delete from sync_s_indivpreise where id=" & indiZeilen("ID").ToString, Nothing, "")
            End If
        Next

        ' Written only after all passes finish, using the time taken at the start, so changes made
        ' during the run fall into the next window.
        FBSetProgrammParameter("SYNCZEIT_IndivPreise_LTZERFOLG", FBProgramParameterType.DATE, Startsync, "APPPARAMETER", Nothing)

        If FBHashProgrammParameter.ContainsKey("SYNCZEIT_IndivPreise_LTZERFOLG") Then
            FBHashProgrammParameter.Remove("SYNCZEIT_IndivPreise_LTZERFOLG")
        End If

        ' A cancel requested during the last pass is still reported, even though the new start
        ' time has already been stored.
        If worker.CancellationPending Then
            e.Cancel = True
            Exit Sub
        End If
        e.Result = 100

    End Sub


End Class
