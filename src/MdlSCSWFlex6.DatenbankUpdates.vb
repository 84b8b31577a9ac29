' Brings the program's database up to the current schema and configuration level in numbered
' steps. The stored DBVERSION parameter is read once into a local counter. Each following If block
' handles one version: it runs its SQL statements or table helpers, raises the counter by one,
' writes it back and logs the new version. Because the blocks test with <= and sit in ascending
' order, a database at any older version passes through every later block in the same call, and
' one already at 27 runs none. Most statements rewrite rows of Feldzuweisungen or delete rows from
' APPParameter; the rest add, drop or resize columns and indexes.
Partial Module MdlSCSWFlex6

	''' <summary>
	''' Takes no arguments and returns nothing. Its effects are the rewritten tables, the DBVERSION
	''' parameter, log entries and the SWApiVersion assignment at the end. Most steps check for
	''' existence before creating or dropping columns and indexes, or use UPDATE and DELETE
	''' statements that affect no rows when the target is absent. This lets a step that stops before
	''' its version is written run again on the next call.
	''' </summary>
	Public Sub Datenbank_auf_Updates_Pruefen()
		' Holds the schema version, not a row count. It starts as the stored DBVERSION and each
		' block advances it, so the next block's test sees the version the previous block just
		' reached. Example: a stored 25 skips every block up to the one for 24, then runs the
		' block for 25 (to 26) and the block for 26 (to 27).
		Dim recordcount As Integer
		' Batch of SQL texts for the list-driven blocks. Because it is a HashSet, adding an
		' identical string a second time leaves a single copy, so each distinct statement in a
		' batch is sent once.
		Dim Updateliste As New HashSet(Of String)

		' Ggf. Datenbankstruktur anpassen:
		recordcount = FBGetProgrammParameter("DBVERSION", FBProgramParameterType.INTEGER)

		' Entered for stored versions 0 and 1, the oldest level this method handles.
		If recordcount <= 1 Then
			Updateliste.Clear()
			' The starting value is written only when the parameter is empty, so a value that is
			' already configured survives this block.
			If FBGetProgrammParameter("BPADRNR_NEU_AB", FBProgramParameterType.STRING).ToString = "" Then
				FBSetProgrammParameter("BPADRNR_NEU_AB", FBProgramParameterType.STRING, "10001")
			End If

			' Empties the assignment expression for these address, contact and order fields but
			' keeps the rows. The two flagging statements at the end of this batch then mark such
			' empty rows as no-update and inactive.
			Updateliste.Add("Update Feldzuweisungen set Feldzuweisung='' where Feldzuweisungen.Feldname='ANR' and Zieltabelle='ANSPRECHPARTNER';")
			Updateliste.Add("Update Feldzuweisungen set Feldzuweisung='' where Feldzuweisungen.Feldname='ANRSB' and Zieltabelle='ANSPRECHPARTNER';")
			' Only Vorgabe receives a Name:Value default here; the row's Feldzuweisung is left as
			' it was.
			Updateliste.Add("Update Feldzuweisungen set Vorgabe='Preisgruppe:0' where Feldzuweisungen.Feldname='ARTPRGRP' and Zieltabelle='ADRESSE';")
			Updateliste.Add("Update Feldzuweisungen set Feldzuweisung='' where Feldzuweisungen.Feldname='AUSLKDEUKZ' and Zieltabelle='ADRESSE';")
			Updateliste.Add("Update Feldzuweisungen set Feldzuweisung='' where Feldzuweisungen.Feldname='AUSLKDEUKZ' and Zieltabelle='VORGANG';")
			Updateliste.Add("Update Feldzuweisungen set Feldzuweisung='' where Feldzuweisungen.Feldname='IKLSTKZ' and Zieltabelle='ADRESSE';")
			Updateliste.Add("Update Feldzuweisungen set Feldzuweisung='' where Feldzuweisungen.Feldname='LAND' and Zieltabelle='ANSCHRIFT';")
			Updateliste.Add("Update Feldzuweisungen set Feldzuweisung='' where Feldzuweisungen.Feldname='NA1' and Zieltabelle='ANSCHRIFT';")
			Updateliste.Add("Update Feldzuweisungen set Feldzuweisung='' where Feldzuweisungen.Feldname='NA3' and Zieltabelle='ANSCHRIFT';")
			Updateliste.Add("Update Feldzuweisungen set Vorgabe='Status:Kunde' where Feldzuweisungen.Feldname='STATUS' and Zieltabelle='ADRESSE';")
			Updateliste.Add("Update Feldzuweisungen set Feldzuweisung='' where Feldzuweisungen.Feldname='USTKAT' and Zieltabelle='ADRESSE';")
			' The product rows receive ARTIKEL column expressions as their Vorgabe only. They keep
			' whatever Feldzuweisung they had, so the empty-assignment filter at the end catches
			' them only if it was already empty.
			Updateliste.Add("Update Feldzuweisungen set Vorgabe='ARTIKEL.Vk0__PreisBt' where Feldzuweisungen.Feldname='SC6_PREISBRUTTO' and Zieltabelle='product';")
			Updateliste.Add("Update Feldzuweisungen set Vorgabe='ARTIKEL.Vk0__PreisNt' where Feldzuweisungen.Feldname='SC6_PREISNETTO' and Zieltabelle='product';")
			' Both stock fields, available_stock and stock, get the sum of the two ARTIKEL
			' quantity columns as their default.
			Updateliste.Add("Update Feldzuweisungen set Vorgabe='ARTIKEL.VerfMge+ARTIKEL.SLiVerfMge' where Feldzuweisungen.Feldname='available_stock' and Zieltabelle='product';")
			Updateliste.Add("Update Feldzuweisungen set Vorgabe='ARTIKEL.BarCd' where Feldzuweisungen.Feldname='ean' and Zieltabelle='product';")
			Updateliste.Add("Update Feldzuweisungen set Vorgabe='ARTIKEL.Hoehe' where Feldzuweisungen.Feldname='height' and Zieltabelle='product';")
			Updateliste.Add("Update Feldzuweisungen set Vorgabe='ARTIKEL.Laenge' where Feldzuweisungen.Feldname='length' and Zieltabelle='product';")
			Updateliste.Add("Update Feldzuweisungen set Vorgabe='ARTIKEL.HstArtNr' where Feldzuweisungen.Feldname='manufacturer_number' and Zieltabelle='product';")
			Updateliste.Add("Update Feldzuweisungen set Vorgabe='ARTIKEL.HstAdrNr' where Feldzuweisungen.Feldname='product_manufacturer_id' and Zieltabelle='product';")
			Updateliste.Add("Update Feldzuweisungen set Vorgabe='ARTIKEL.VerfMge+ARTIKEL.SLiVerfMge' where Feldzuweisungen.Feldname='stock' and Zieltabelle='product';")
			Updateliste.Add("Update Feldzuweisungen set Vorgabe='ARTIKEL.LtzAend' where Feldzuweisungen.Feldname='updated_at' and Zieltabelle='product';")
			' The placeholder default is set before the assignment is emptied. Since the
			' placeholder is not '<MAGICBUTTON>', the visibilities row is afterwards flagged
			' no-update and inactive by the last two statements.
			Updateliste.Add("Update Feldzuweisungen set Vorgabe='<KANAL AUSWÄHLEN>' where Feldzuweisungen.Feldname='visibilities' and Zieltabelle='product';")
			Updateliste.Add("Update Feldzuweisungen set Feldzuweisung='' where Feldzuweisungen.Feldname='visibilities' and Zieltabelle='product';")
			Updateliste.Add("Update Feldzuweisungen set Vorgabe='ARTIKEL.Gew' where Feldzuweisungen.Feldname='weight' and Zieltabelle='product';")
			Updateliste.Add("Update Feldzuweisungen set Vorgabe='ARTIKEL.Breite' where Feldzuweisungen.Feldname='width' and Zieltabelle='product';")
			Updateliste.Add("Update Feldzuweisungen set Vorgabe='ANSCHRIFTEN_RE.WSeite' where Feldzuweisungen.Feldname='link' and Zieltabelle='product_manufacturer';")
			' Placeholder default for the category row only; the step ending at 6 applies the same
			' placeholder to every cms_page_id row.
			Updateliste.Add("Update Feldzuweisungen set Vorgabe='<CMSPAGEID WÄHLEN>' where Feldzuweisungen.Feldname='cms_page_id' and Zieltabelle='category';")
			Updateliste.Add("Update Feldzuweisungen set Vorgabe='TYPE:KATEGORIE' where Feldzuweisungen.Feldname='type' and Zieltabelle='category';")
			' This text is identical to the VORGANG statement added further up, so the set holds
			' one copy and it runs once.
			Updateliste.Add("Update Feldzuweisungen set Feldzuweisung='' where Feldzuweisungen.Feldname='AUSLKDEUKZ' and Zieltabelle='VORGANG';")
			Updateliste.Add("Update Feldzuweisungen set Feldzuweisung='' where Feldzuweisungen.Feldname='LIASPANR' and Zieltabelle='VORGANG';")
			Updateliste.Add("Update Feldzuweisungen set Feldzuweisung='' where Feldzuweisungen.Feldname='LIASPANRSB' and Zieltabelle='VORGANG';")
			Updateliste.Add("Update Feldzuweisungen set Feldzuweisung='' where Feldzuweisungen.Feldname='LILAND' and Zieltabelle='VORGANG';")
			Updateliste.Add("Update Feldzuweisungen set Feldzuweisung='' where Feldzuweisungen.Feldname='LINA1' and Zieltabelle='VORGANG';")
			Updateliste.Add("Update Feldzuweisungen set Feldzuweisung='' where Feldzuweisungen.Feldname='LINA3' and Zieltabelle='VORGANG';")
			Updateliste.Add("Update Feldzuweisungen set Feldzuweisung='' where Feldzuweisungen.Feldname='REASPANR' and Zieltabelle='VORGANG';")
			Updateliste.Add("Update Feldzuweisungen set Feldzuweisung='' where Feldzuweisungen.Feldname='REASPANRSB' and Zieltabelle='VORGANG';")
			Updateliste.Add("Update Feldzuweisungen set Feldzuweisung='' where Feldzuweisungen.Feldname='RELAND' and Zieltabelle='VORGANG';")
			Updateliste.Add("Update Feldzuweisungen set Feldzuweisung='' where Feldzuweisungen.Feldname='RENA1' and Zieltabelle='VORGANG';")
			Updateliste.Add("Update Feldzuweisungen set Feldzuweisung='' where Feldzuweisungen.Feldname='RENA3' and Zieltabelle='VORGANG';")
			Updateliste.Add("Update Feldzuweisungen set Feldzuweisung='' where Feldzuweisungen.Feldname='USTKAT' and Zieltabelle='VORGANG';")
			' For VSDART the default shipping type is written first and the assignment is emptied
			' afterwards, for both ADRESSE and VORGANG.
			Updateliste.Add("Update Feldzuweisungen set Vorgabe='Versandart:Post_Paket__national_' where Feldzuweisungen.Feldname='VSDART' and Zieltabelle='VORGANG';")
			Updateliste.Add("Update Feldzuweisungen set Vorgabe='Versandart:Post_Paket__national_' where Feldzuweisungen.Feldname='VSDART' and Zieltabelle='ADRESSE';")
			Updateliste.Add("Update Feldzuweisungen set Feldzuweisung='' where Feldzuweisungen.Feldname='VSDART' and Zieltabelle='ADRESSE';")
			Updateliste.Add("Update Feldzuweisungen set Feldzuweisung='' where Feldzuweisungen.Feldname='VSDART' and Zieltabelle='VORGANG';")
			' ZAHLBED is only emptied here. The step ending at 6 later gives every ZAHLBED row the
			' '<MAGICBUTTON>' default.
			Updateliste.Add("Update Feldzuweisungen set Feldzuweisung='' where Feldzuweisungen.Feldname='ZAHLBED' and Zieltabelle='VORGANG';")

			' tax_id gets the '<MAGICBUTTON>' marker together with an empty assignment. The marker
			' is what keeps it out of the two flagging statements that follow.
			Updateliste.Add("Update Feldzuweisungen set Vorgabe='<MAGICBUTTON>' where Feldzuweisungen.Feldname='tax_id' and Zieltabelle='product';")
			Updateliste.Add("Update Feldzuweisungen set Feldzuweisung='' where Feldzuweisungen.Feldname='tax_id' and Zieltabelle='product';")
			Updateliste.Add("Update Feldzuweisungen set Vorgabe='Währung:EUR' where Feldzuweisungen.Feldname='SC6_WÄHRUNG' and Zieltabelle='product';")
			' coalesce treats NULL like an empty string, so rows whose assignment is NULL or ''
			' are flagged unless their Vorgabe is exactly '<MAGICBUTTON>'. Example: the
			' visibilities row (assignment '', Vorgabe '<KANAL AUSWÄHLEN>') gets Feldnoupdate
			' 'True', but the tax_id row (Vorgabe '<MAGICBUTTON>') does not. These statements must
			' run after the clearing statements above in order to see their results.
			Updateliste.Add("Update Feldzuweisungen set Feldnoupdate='True' where coalesce(Feldzuweisungen.Feldzuweisung,'')='' and coalesce(feldzuweisungen.vorgabe,'')<>'<MAGICBUTTON>';")
			' Uses the same filter to set Inaktiv. Both flags are stored as the text 'True'.
			Updateliste.Add("Update Feldzuweisungen set Inaktiv='True' where coalesce(Feldzuweisungen.Feldzuweisung,'')='' and coalesce(feldzuweisungen.vorgabe,'')<>'<MAGICBUTTON>';")

			' Each statement gets a fresh errtxt, which is not read afterwards. The loop therefore
			' goes on to the next statement, and the block advances the version whatever the
			' individual outcomes were.
			For Each strSQL As String In Updateliste
				Dim errtxt As String = ""
				FBExecuteSQLNonQuery(strSQL, , errtxt)
			Next

			' Shown once per database, because the version is stored as 2 right after and this
			' block is skipped on later calls.
			MessageBox.Show("Wichtige Info: " & vbCrLf &
							"Die Datenbankstruktur wurde angepasst. Alle Feldzuweisungen, die einen 'Magic Button' haben wurden geleert und müssen neu gesetzt werden" & vbCrLf)
			' The version is written immediately after the block so that a failure further down
			' does not repeat this block on the next start.
			recordcount = 2
			FBSetProgrammParameter("DBVERSION", FBProgramParameterType.INTEGER, recordcount)
			Protokoll.WriteEntry("Datenbank wurde auf Version " & recordcount.ToString & " angepasst.")
		End If
		If recordcount <= 2 Then
			Updateliste.Clear()
			' The outcome of dropping the generator lands in errtxt, like the deletes that follow.
			Updateliste.Add("DROP GENERATOR GBPF_ID;")

			' Deletes obsolete APPParameter rows by name. A name that is not present deletes
			' nothing, so the list can hold parameters that a given database never had.
			Updateliste.Add("Delete from APPParameter where APPParameter.ParaName='LAYOUT_KATEGORIE_UPLOAD_VORGABE1';")
			Updateliste.Add("Delete from APPParameter where APPParameter.ParaName='LAYOUT_KATEGORIE_UPLOAD_VORGABE2';")
			Updateliste.Add("Delete from APPParameter where APPParameter.ParaName='LAYOUT_ARTIKEL_UPLOAD_VORGABE1';")
			Updateliste.Add("Delete from APPParameter where APPParameter.ParaName='LAYOUT_ARTIKEL_UPLOAD_VORGABE2';")
			Updateliste.Add("Delete from APPParameter where APPParameter.ParaName='LAYOUT_VORGANG_VORGABE1';")
			Updateliste.Add("Delete from APPParameter where APPParameter.ParaName='LAYOUT_VORGANG_VORGABE2';")
			Updateliste.Add("Delete from APPParameter where APPParameter.ParaName='LAYOUT_HERSTELLER_UPLOAD_VORGABE1';")
			Updateliste.Add("Delete from APPParameter where APPParameter.ParaName='LAYOUT_HERSTELLER_UPLOAD_VORGABE2';")
			Updateliste.Add("Delete from APPParameter where APPParameter.ParaName='BPARTSELFELD_WSHOPID';")
			Updateliste.Add("Delete from APPParameter where APPParameter.ParaName='BPHSTADRSELFELD_WSHOPID';")
			Updateliste.Add("Delete from APPParameter where APPParameter.ParaName='BPARTKATSELFELD_WSHOPID';")
			Updateliste.Add("Delete from APPParameter where APPParameter.ParaName='SCOHINTERGRUNDBILD';")
			Updateliste.Add("Delete from APPParameter where APPParameter.ParaName='LAYOUT_ARTIKELTRANSLATE_UPLOAD_VORGABE1';")
			Updateliste.Add("Delete from APPParameter where APPParameter.ParaName='LAYOUT_ARTIKELTRANSLATE_UPLOAD_VORGABE2';")
			Updateliste.Add("Delete from APPParameter where APPParameter.ParaName='FTPHOSTKENNWORT';")
			Updateliste.Add("Delete from APPParameter where APPParameter.ParaName='VORGABE';")
			Updateliste.Add("Delete from APPParameter where APPParameter.ParaName='FT01REFINDEX';")
			Updateliste.Add("Delete from APPParameter where APPParameter.ParaName='FT01REFFIELD';")
			Updateliste.Add("Delete from APPParameter where APPParameter.ParaName='FT01USE';")
			Updateliste.Add("Delete from APPParameter where APPParameter.ParaName='BPVORSCHAUDEMOBELEGNR';")
			Updateliste.Add("Delete from APPParameter where APPParameter.ParaName='FTPUSEQUEUE';")
			Updateliste.Add("Delete from APPParameter where APPParameter.ParaName='ASPWANDERN';")
			Updateliste.Add("Delete from APPParameter where APPParameter.ParaName='NOSYNCSHIPPINGADDRESS';")
			Updateliste.Add("Delete from APPParameter where APPParameter.ParaName='BKTONRFELDZUWEISUNG';")
			Updateliste.Add("Delete from APPParameter where APPParameter.ParaName='ARTIKLIVESHOPPINGAKTIV';")
			Updateliste.Add("Delete from APPParameter where APPParameter.ParaName='ARTIKBUNDLEAKTIV';")
			Updateliste.Add("Delete from APPParameter where APPParameter.ParaName='NOSYNCBUNDLE';")
			Updateliste.Add("Delete from APPParameter where APPParameter.ParaName='ARTIKBUNDLEKUERZEL';")
			Updateliste.Add("Delete from APPParameter where APPParameter.ParaName='ALWAYSSYNCFILTER';")
			Updateliste.Add("Delete from APPParameter where APPParameter.ParaName='NOSYNCLINKS';")
			Updateliste.Add("Delete from APPParameter where APPParameter.ParaName='BPARTKATSELFELD_SCSWWSHOPID';")
			Updateliste.Add("Delete from APPParameter where APPParameter.ParaName='NOSYNCSEOCATEGORIES';")
			Updateliste.Add("Delete from APPParameter where APPParameter.ParaName='ZUWEISUNGSUBSHOP';")
			Updateliste.Add("Delete from APPParameter where APPParameter.ParaName='KUNDENSPEZIFISCHEPREISEÜBERTRAGEN';")
			Updateliste.Add("Delete from APPParameter where APPParameter.ParaName='NOKUNDENSPEZIFISCHE0EUROPREISE';")
			Updateliste.Add("Delete from APPParameter where APPParameter.ParaName='FT003REFINDEX';")
			Updateliste.Add("Delete from APPParameter where APPParameter.ParaName='FT003REFFIELD';")
			Updateliste.Add("Delete from APPParameter where APPParameter.ParaName='FT003USE';")
			Updateliste.Add("Delete from APPParameter where APPParameter.ParaName='FT002REFINDEX';")
			Updateliste.Add("Delete from APPParameter where APPParameter.ParaName='FT002REFFIELD';")
			Updateliste.Add("Delete from APPParameter where APPParameter.ParaName='FT002USE';")
			Updateliste.Add("Delete from APPParameter where APPParameter.ParaName='FT001REFINDEX';")
			Updateliste.Add("Delete from APPParameter where APPParameter.ParaName='FT001REFFIELD';")
			Updateliste.Add("Delete from APPParameter where APPParameter.ParaName='FT001USE';")
			Updateliste.Add("Delete from APPParameter where APPParameter.ParaName='FELDLISTEVERSION_ADR_UP';")
			Updateliste.Add("Delete from APPParameter where APPParameter.ParaName='NOSYNCREFERENCE';")
			Updateliste.Add("Delete from APPParameter where APPParameter.ParaName='ZAHLARTLASTSCHRIFTMANDAT';")
			Updateliste.Add("Delete from APPParameter where APPParameter.ParaName='LAYOUT_VORGANG';")
			Updateliste.Add("Delete from APPParameter where APPParameter.ParaName='BSTSTAT_IN_ATTR';")
			Updateliste.Add("Delete from APPParameter where APPParameter.ParaName='SWVERSION';")
			Updateliste.Add("Delete from APPParameter where APPParameter.ParaName='BPVORSCHAUDEMOBELEGNRARCHIV';")
			Updateliste.Add("Delete from APPParameter where APPParameter.ParaName='TRIGGERBEZAHLSTATUSBEDINGUNG_USEDIDENTIFIERS';")
			Updateliste.Add("Delete from APPParameter where APPParameter.ParaName='BPVPOSELFELD_WSHOPID';")
			Updateliste.Add("Delete from APPParameter where APPParameter.ParaName='BPVORSCHAUDEMOASPNR';")
			Updateliste.Add("Delete from APPParameter where APPParameter.ParaName='BPVORSCHAUDEMOANSNR';")
			Updateliste.Add("Delete from APPParameter where APPParameter.ParaName='BPADRSELFELD';")
			Updateliste.Add("Delete from APPParameter where APPParameter.ParaName='ADRUPLOADVORGABE';")
			Updateliste.Add("Delete from APPParameter where APPParameter.ParaName='BKTONRFELDZUWEISUNG_USEDIDENTIFIER';")
			Updateliste.Add("Delete from APPParameter where APPParameter.ParaName='BPANSPSELFELD_LI';")
			Updateliste.Add("Delete from APPParameter where APPParameter.ParaName='BPANSPSELFELD_RE';")
			Updateliste.Add("Delete from APPParameter where APPParameter.ParaName='BPHSTADRSELFELD_SCSWWSHOPID';")
			Updateliste.Add("Delete from APPParameter where APPParameter.ParaName='PLINKFILE';")
			Updateliste.Add("Delete from APPParameter where APPParameter.ParaName='BPARTSELFELD_SCSWWSHOPID';")
			Updateliste.Add("Delete from APPParameter where APPParameter.ParaName='NOLAGERFELDZUWEISUNG';")
			Updateliste.Add("Delete from APPParameter where APPParameter.ParaName='IMAGEALWAYSCHECKFTPSIZE';")
			Updateliste.Add("Delete from APPParameter where APPParameter.ParaName='IMAGETHUMBNAILALWAYSCREATE';")
			Updateliste.Add("Delete from APPParameter where APPParameter.ParaName='LAYOUT_ADRESSE_DOWNLOAD';")
			Updateliste.Add("Delete from APPParameter where APPParameter.ParaName='BPVORSCHAUDEMOADRNR';")
			Updateliste.Add("Delete from APPParameter where APPParameter.ParaName='LAYOUT_ADRESSE_UPLOAD';")
			Updateliste.Add("Delete from APPParameter where APPParameter.ParaName='ARTIKELNEUHOCHLADEN';")
			Updateliste.Add("Delete from APPParameter where APPParameter.ParaName='ARTKATNEUHOCHLADEN';")
			Updateliste.Add("Delete from APPParameter where APPParameter.ParaName='QUICKUPDATENOTRANSLATION';")
			Updateliste.Add("Delete from APPParameter where APPParameter.ParaName='QUICKUPDATENOVARIANTS';")
			Updateliste.Add("Delete from APPParameter where APPParameter.ParaName='QUICKUPDATENOATTRIBUTES';")
			Updateliste.Add("Delete from APPParameter where APPParameter.ParaName='QUICKUPDATENOCATEGORIES';")
			Updateliste.Add("Delete from APPParameter where APPParameter.ParaName='QUICKUPDATENOPRICE';")
			Updateliste.Add("Delete from APPParameter where APPParameter.ParaName='QUICKUPDATENOLIVESHOPPING';")
			Updateliste.Add("Delete from APPParameter where APPParameter.ParaName='QUICKUPDATENOCUSTOMERGROUPS';")
			Updateliste.Add("Delete from APPParameter where APPParameter.ParaName='QUICKUPDATENOFILTER';")
			Updateliste.Add("Delete from APPParameter where APPParameter.ParaName='QUICKUPDATENOPIC';")
			Updateliste.Add("Delete from APPParameter where APPParameter.ParaName='QUICKUPDATENOCROSSSELLING';")
			Updateliste.Add("Delete from APPParameter where APPParameter.ParaName='QUICKUPDATENOLINKS';")
			Updateliste.Add("Delete from APPParameter where APPParameter.ParaName='QUICKUPDATENOREFERENCE';")
			Updateliste.Add("Delete from APPParameter where APPParameter.ParaName='QUICKUPDATENOFILES';")
			Updateliste.Add("Delete from APPParameter where APPParameter.ParaName='LAYOUT_ARTIKELTRANSLATE_UPLOAD';")
			Updateliste.Add("Delete from APPParameter where APPParameter.ParaName='LAYOUT_HERSTELLERTRANSLATE_UPLOAD';")
			Updateliste.Add("Delete from APPParameter where APPParameter.ParaName='LAYOUT_KATEGORIETRANSLATE_UPLOAD';")
			Updateliste.Add("Delete from APPParameter where APPParameter.ParaName='LAYOUT_VORGANGPOSITION_DOWNLOAD_VORGABE1';")
			Updateliste.Add("Delete from APPParameter where APPParameter.ParaName='LAYOUT_VORGANGPOSITION_DOWNLOAD_VORGABE2';")
			Updateliste.Add("Delete from APPParameter where APPParameter.ParaName='LAYOUT_VORGANGPOSITION_DOWNLOAD';")
			Updateliste.Add("Delete from APPParameter where APPParameter.ParaName='LAYOUT_VORGANG_DOWNLOAD';")

			For Each strSQL As String In Updateliste
				Dim errtxt As String = ""
				FBExecuteSQLNonQuery(strSQL, , errtxt)
			Next

			' These two table helpers run only on the way from version 2 to 3, before that version
			' is stored.
			DB_WarteTabelle_Anlegen()
			MdlBPFelderFB.BPFelder_TabelleAnlegen()

			recordcount = 3
			FBSetProgrammParameter("DBVERSION", FBProgramParameterType.INTEGER, recordcount)
			Protokoll.WriteEntry("Datenbank wurde auf Version " & recordcount.ToString & " angepasst.")
		End If

		' The price-rule table helper is called here and again in the step from 17 to 18, so a
		' database at 3 or lower reaches it twice in one call.
		If recordcount <= 3 Then
			Updateliste.Clear()
			MdlSW6_Preise.DB_PreisregelnTabelle_Anlegen()
			recordcount = 4
			FBSetProgrammParameter("DBVERSION", FBProgramParameterType.INTEGER, recordcount)
			Protokoll.WriteEntry("Datenbank wurde auf Version " & recordcount.ToString & " angepasst.")
		End If

		If recordcount <= 4 Then
			Updateliste.Clear()

			' Each statement sets eight columns of one row at once. Assignment and default point
			' to the same creation or change timestamp, the field is locked through Gesperrt, and
			' UsedIdentifiers names the source column. The filter is on Quelltabelle, so these
			' rows are found by their source table; for HERSTELLER the values come from ADRESSEN.
			Updateliste.Add("Update Feldzuweisungen set Feldzuweisungen.Feldzuweisung='ADRESSEN.ErstDat',Feldzuweisungen.Vorgabe='ADRESSEN.ErstDat',Feldzuweisungen.Vorgabebez='erstellt am...',Feldzuweisungen.Feldbeschreibung='erstellt am',Feldzuweisungen.Feldnoupdate='False',Feldzuweisungen.inaktiv='False',Feldzuweisungen.Gesperrt='True',Feldzuweisungen.UsedIdentifiers='ADRESSEN.ErstDat' where Feldzuweisungen.Feldname='created_at' and Feldzuweisungen.Quelltabelle='HERSTELLER';")
			Updateliste.Add("Update Feldzuweisungen set Feldzuweisungen.Feldzuweisung='ADRESSEN.LtzAend',Feldzuweisungen.Vorgabe='ADRESSEN.LtzAend',Feldzuweisungen.Vorgabebez='aktualisiert am...',Feldzuweisungen.Feldbeschreibung='aktualisiert am',Feldzuweisungen.Feldnoupdate='False',Feldzuweisungen.inaktiv='False',Feldzuweisungen.Gesperrt='True',Feldzuweisungen.UsedIdentifiers='ADRESSEN.LtzAend' where Feldzuweisungen.Feldname='updated_at' and Feldzuweisungen.Quelltabelle='HERSTELLER';")

			' Same pattern for the category rows, and below it for the article rows.
			Updateliste.Add("Update Feldzuweisungen set Feldzuweisungen.Feldzuweisung='ARTIKELKATEGORIEN.ErstDat',Feldzuweisungen.Vorgabe='ARTIKELKATEGORIEN.ErstDat',Feldzuweisungen.Vorgabebez='erstellt am...',Feldzuweisungen.Feldbeschreibung='erstellt am',Feldzuweisungen.Feldnoupdate='False',Feldzuweisungen.inaktiv='False',Feldzuweisungen.Gesperrt='True',Feldzuweisungen.UsedIdentifiers='ARTIKELKATEGORIEN.ErstDat' where Feldzuweisungen.Feldname='created_at' and Feldzuweisungen.Quelltabelle='ARTIKELKATEGORIEN';")
			Updateliste.Add("Update Feldzuweisungen set Feldzuweisungen.Feldzuweisung='ARTIKELKATEGORIEN.LtzAend',Feldzuweisungen.Vorgabe='ARTIKELKATEGORIEN.LtzAend',Feldzuweisungen.Vorgabebez='aktualisiert am...',Feldzuweisungen.Feldbeschreibung='aktualisiert am',Feldzuweisungen.Feldnoupdate='False',Feldzuweisungen.inaktiv='False',Feldzuweisungen.Gesperrt='True',Feldzuweisungen.UsedIdentifiers='ARTIKELKATEGORIEN.LtzAend' where Feldzuweisungen.Feldname='updated_at' and Feldzuweisungen.Quelltabelle='ARTIKELKATEGORIEN';")

			Updateliste.Add("Update Feldzuweisungen set Feldzuweisungen.Feldzuweisung='ARTIKEL.ErstDat',Feldzuweisungen.Vorgabe='ARTIKEL.ErstDat',Feldzuweisungen.Vorgabebez='erstellt am...',Feldzuweisungen.Feldbeschreibung='erstellt am',Feldzuweisungen.Feldnoupdate='False',Feldzuweisungen.inaktiv='False',Feldzuweisungen.Gesperrt='True',Feldzuweisungen.UsedIdentifiers='ARTIKEL.ErstDat' where Feldzuweisungen.Feldname='created_at' and Feldzuweisungen.Quelltabelle='ARTIKEL';")
			Updateliste.Add("Update Feldzuweisungen set Feldzuweisungen.Feldzuweisung='ARTIKEL.LtzAend',Feldzuweisungen.Vorgabe='ARTIKEL.LtzAend',Feldzuweisungen.Vorgabebez='aktualisiert am...',Feldzuweisungen.Feldbeschreibung='aktualisiert am',Feldzuweisungen.Feldnoupdate='False',Feldzuweisungen.inaktiv='False',Feldzuweisungen.Gesperrt='True',Feldzuweisungen.UsedIdentifiers='ARTIKEL.LtzAend' where Feldzuweisungen.Feldname='updated_at' and Feldzuweisungen.Quelltabelle='ARTIKEL';")

			For Each strSQL As String In Updateliste
				Dim errtxt As String = ""
				FBExecuteSQLNonQuery(strSQL, , errtxt)
			Next
			recordcount = 5
			FBSetProgrammParameter("DBVERSION", FBProgramParameterType.INTEGER, recordcount)
			Protokoll.WriteEntry("Datenbank wurde auf Version " & recordcount.ToString & " angepasst.")
		End If

		If recordcount <= 5 Then
			' A result of 0 is taken to mean there is no such row. The insert happens only then,
			' so a repeated run adds no second row.
			If FBGetIntegerVALUE("Select id from Feldzuweisungen where Feldzuweisungen.Feldname='ArtikelZubehörUebernehmen';") = 0 Then
				Dim strSQL As String
				strSQL = "Insert into Feldzuweisungen (Feldname,Feldtyp,QUELLTABELLE,Zieltabelle,Vorgabe,Feldnoupdate,HTML,HTML_SCHRIFTART,PFLICHT,UPORDOWN,INAKTIV,FELDLAENGE,GESPERRT,HISTORY,INVISIBLE) values "
				' Values follow the column list above: type STRING, source ARTIKEL, target
				' ZUBEHÖR, Vorgabe 'True', field length 255 and INVISIBLE 0. The flag columns are
				' stored as text.
				strSQL = strSQL & "('ArtikelZubehörUebernehmen','STRING','ARTIKEL','ZUBEHÖR','True','FALSE','FALSE','FALSE','FALSE','UP','FALSE',255,'FALSE','FALSE',0);"
				Dim errtxt As String = ""
				FBExecuteSQLNonQuery(strSQL, , errtxt)
			End If
			' Same guarded insert for the accessory position field, with identical values apart
			' from the name.
			If FBGetIntegerVALUE("Select id from Feldzuweisungen where Feldzuweisungen.Feldname='ArtikelZubehörPosition';") = 0 Then
				Dim strSQL As String
				strSQL = "Insert into Feldzuweisungen (Feldname,Feldtyp,Quelltabelle,Zieltabelle,Vorgabe,Feldnoupdate,HTML,HTML_SCHRIFTART,PFLICHT,UPORDOWN,INAKTIV,FELDLAENGE,GESPERRT,HISTORY,INVISIBLE) values "
				strSQL = strSQL & "('ArtikelZubehörPosition','STRING','ARTIKEL','ZUBEHÖR','True','FALSE','FALSE','FALSE','FALSE','UP','FALSE',255,'FALSE','FALSE',0);"
				Dim errtxt As String = ""
				FBExecuteSQLNonQuery(strSQL, , errtxt)
			End If
			Dim strSQL1 As String
			' There is no Zieltabelle filter, so every ZAHLBED row gets the '<MAGICBUTTON>'
			' default, in whichever target table it lives.
			strSQL1 = "Update Feldzuweisungen set Vorgabe='<MAGICBUTTON>' where Feldzuweisungen.Feldname='ZAHLBED';"
			Dim errtxt1 As String = ""
			FBExecuteSQLNonQuery(strSQL1, , errtxt1)

			Dim strSQL8 As String
			' delivery_time_id and, below, unit_id also get the marker across all target tables.
			strSQL8 = "Update Feldzuweisungen set Vorgabe='<MAGICBUTTON>' where Feldzuweisungen.Feldname='delivery_time_id';"
			Dim errtxt8 As String = ""
			FBExecuteSQLNonQuery(strSQL8, , errtxt8)

			Dim strSQL9 As String
			strSQL9 = "Update Feldzuweisungen set Vorgabe='<MAGICBUTTON>' where Feldzuweisungen.Feldname='unit_id';"
			Dim errtxt9 As String = ""
			FBExecuteSQLNonQuery(strSQL9, , errtxt9)

			Dim strSQL2 As String
			' Extends the placeholder from the category row set in the first step to every
			' cms_page_id row.
			strSQL2 = "Update Feldzuweisungen set Vorgabe='<CMSPAGEID WÄHLEN>' where Feldzuweisungen.Feldname='cms_page_id';"
			Dim errtxt2 As String = ""
			FBExecuteSQLNonQuery(strSQL2, , errtxt2)
			Dim strSQL3 As String
			' The Vorgabe becomes a nested If expression stored as plain text. It yields true for
			' Nachnahme, Lastschrift, Rechnung and Rechnungskauf, true for Paypal only when the
			' state is Bezahlt, and false for anything else. Example: Paypal with any other state
			' falls through all five tests to false. The text contains no single quote, which
			' would end the SQL literal. The steps ending at 24 and 27 write the same expression
			' again.
			strSQL3 = "Update Feldzuweisungen set Vorgabe='" &
			"If (orderlineitem.ordertransaction_payment_method_id=SWZahlart:Nachnahme,true, " &
			" If (orderlineitem.ordertransaction_payment_method_id = SWZahlart:Lastschrift, True," &
			" If (orderlineitem.ordertransaction_payment_method_id = SWZahlart:Rechnung, True," &
			" If (orderlineitem.ordertransaction_payment_method_id = SWZahlart:Rechnungskauf, True," &
			" If ((orderlineitem.ordertransaction_payment_method_id = SWZahlart:Paypal And orderlineitem.ordertransaction_state_id = SWBezahlstatus:Bezahlt),true," &
			" false)))))" &
			"' where Feldzuweisungen.Feldname='sc6_abholung';"
			Dim errtxt3 As String = ""
			FBExecuteSQLNonQuery(strSQL3, , errtxt3)
			' The column is created only when the check finds it missing, so a rerun of this block
			' leaves an existing column alone.
			If FBExistsField("WARTETABELLE", "POSITIONSWERT") = False Then
				FBCreateTableField("WARTETABELLE", "POSITIONSWERT", FBFeldtypen.INTEGER)
			End If
			recordcount = 6
			FBSetProgrammParameter("DBVERSION", FBProgramParameterType.INTEGER, recordcount)
			Protokoll.WriteEntry("Datenbank wurde auf Version " & recordcount.ToString & " angepasst.")
		End If

		If recordcount <= 6 Then
			' Each index is created only when no index of that name exists: SWID on SYNC_N_ARTIKEL
			' and LTZAEND on SYNC_S_PRODUCTS.
			If FBExistsIndex("SYNC_N_ARTIKEL", "SYNC_N_ARTIKEL_SWID") = False Then
				FBCreateTableFieldIndex("SYNC_N_ARTIKEL", "SWID", "SYNC_N_ARTIKEL_SWID", True)
			End If
			If FBExistsIndex("SYNC_S_PRODUCTS", "SYNC_S_PRODUCTS_LTZAEND") = False Then
				FBCreateTableFieldIndex("SYNC_S_PRODUCTS", "LTZAEND", "SYNC_S_PRODUCTS_LTZAEND", False)
			End If
			recordcount = 7
			FBSetProgrammParameter("DBVERSION", FBProgramParameterType.INTEGER, recordcount)
			Protokoll.WriteEntry("Datenbank wurde auf Version " & recordcount.ToString & " angepasst.")
		End If

		If recordcount <= 7 Then
			' Runs in the step from 7 to 8, before the later steps that add and drop VORGANGSTATUS
			' columns.
			DB_VorgangstatusTabelle_Anlegen()
			recordcount = 8
			FBSetProgrammParameter("DBVERSION", FBProgramParameterType.INTEGER, recordcount)
			Protokoll.WriteEntry("Datenbank wurde auf Version " & recordcount.ToString & " angepasst.")
		End If
		If recordcount <= 8 Then

			Dim strSQL4 As String
			' Maps the VORGANG WSHOPID row to order.order_id, locks it and sets Feldnoupdate to
			' 'true'. The filter here is on Zieltabelle, unlike the timestamp rows in the step
			' ending at 5.
			strSQL4 = "Update Feldzuweisungen set Feldzuweisungen.Feldzuweisung='order.order_id',Feldzuweisungen.Vorgabe='order.order_id',Feldzuweisungen.Vorgabebez='ID des Datensatzes aus dem Shop',Feldzuweisungen.Feldbeschreibung='ID Webshop',Feldzuweisungen.Feldnoupdate='true',Feldzuweisungen.inaktiv='False',Feldzuweisungen.Gesperrt='True',Feldzuweisungen.UsedIdentifiers='order.order_id' where Feldzuweisungen.Feldname='WSHOPID' and Feldzuweisungen.Zieltabelle='VORGANG';"
			Dim errtxt4 As String = ""
			FBExecuteSQLNonQuery(strSQL4, , errtxt4)
			recordcount = 9
			FBSetProgrammParameter("DBVERSION", FBProgramParameterType.INTEGER, recordcount)
			Protokoll.WriteEntry("Datenbank wurde auf Version " & recordcount.ToString & " angepasst.")
		End If

		If recordcount <= 9 Then

			Dim strSQL4 As String
			' Stores an expression that cuts the value following the key productNumber out of the
			' JSON text in orderlineitem_payload. The start is the key position plus 16, and the
			' end is the next quote-comma-quote. 13 is the length of the word productNumber, and
			' the extra 3 step over the quote, colon and quote that follow the key in compact
			' JSON. The step ending at 17 replaces this expression.
			strSQL4 = "Update Feldzuweisungen set Feldzuweisungen.Feldzuweisung=" & "'Left$(Mid$(orderlineitem.orderlineitem_payload,strpos(orderlineitem.orderlineitem_payload,""productNumber"")+16),StrPos(Mid$(orderlineitem.orderlineitem_payload,StrPos(orderlineitem.orderlineitem_payload,""productNumber"")+16),chr$(34)+"",""+chr$(34)))'," &
			"Feldzuweisungen.Vorgabe=" & "'Left$(Mid$(orderlineitem.orderlineitem_payload,strpos(orderlineitem.orderlineitem_payload,""productNumber"")+16),StrPos(Mid$(orderlineitem.orderlineitem_payload,StrPos(orderlineitem.orderlineitem_payload,""productNumber"")+16),chr$(34)+"",""+chr$(34)))'," &
			" Feldzuweisungen.Feldnoupdate='true'," &
			" Feldzuweisungen.inaktiv='False'," &
			"Feldzuweisungen.Gesperrt='True'," &
			 "Feldzuweisungen.UsedIdentifiers='orderlineitem.orderlineitem_payload'" &
			 " where Feldzuweisungen.Feldname='ARTNR' and Feldzuweisungen.Zieltabelle='VORGANGPOSITION';"
			Dim errtxt4 As String = ""
			FBExecuteSQLNonQuery(strSQL4, , errtxt4)
			recordcount = 10
			FBSetProgrammParameter("DBVERSION", FBProgramParameterType.INTEGER, recordcount)
			Protokoll.WriteEntry("Datenbank wurde auf Version " & recordcount.ToString & " angepasst.")
		End If
		If recordcount <= 10 Then
			' PRIO is added as SMALLINT only if the column is missing.
			If FBExistsField("VORGANGSTATUS", "PRIO") = False Then
				FBCreateTableField("VORGANGSTATUS", "PRIO", FBFeldtypen.SMALLINT)
			End If
			recordcount = 11
			FBSetProgrammParameter("DBVERSION", FBProgramParameterType.INTEGER, recordcount)
			Protokoll.WriteEntry("Datenbank wurde auf Version " & recordcount.ToString & " angepasst.")
		End If
		If recordcount <= 11 Then
			' Drops the two time columns if present and adds STATUSID as 32-character text. Each
			' change has its own existence check, so a rerun skips whatever is already done.
			If FBExistsField("VORGANGSTATUS", "UHRZEITVON") = True Then
				FBDeleteTableField("VORGANGSTATUS", "UHRZEITVON")
			End If
			If FBExistsField("VORGANGSTATUS", "UHRZEITBIS") = True Then
				FBDeleteTableField("VORGANGSTATUS", "UHRZEITBIS")
			End If
			If FBExistsField("VORGANGSTATUS", "STATUSID") = False Then
				FBCreateTableField("VORGANGSTATUS", "STATUSID", FBFeldtypen.TEXT, True, 32)
			End If

			recordcount = 12
			FBSetProgrammParameter("DBVERSION", FBProgramParameterType.INTEGER, recordcount)
			Protokoll.WriteEntry("Datenbank wurde auf Version " & recordcount.ToString & " angepasst.")
		End If
		If recordcount <= 12 Then
			' Adds VORGABE as MEMO and TECHNICAL_NAME as 255-character text, each only when
			' missing.
			If FBExistsField("VORGANGSTATUS", "VORGABE") = False Then
				FBCreateTableField("VORGANGSTATUS", "VORGABE", FBFeldtypen.MEMO)
			End If
			If FBExistsField("VORGANGSTATUS", "TECHNICAL_NAME") = False Then
				FBCreateTableField("VORGANGSTATUS", "TECHNICAL_NAME", FBFeldtypen.TEXT, True, 255)
			End If

			recordcount = 13
			FBSetProgrammParameter("DBVERSION", FBProgramParameterType.INTEGER, recordcount)
			Protokoll.WriteEntry("Datenbank wurde auf Version " & recordcount.ToString & " angepasst.")
		End If
		If recordcount <= 13 Then
			' Both metadata columns are dropped if present and then created again as MEMO, so any
			' values they held are discarded. On a database without them, only the create part
			' runs.
			If FBExistsField("MEDIAQUEUE", "META_ALTTEXT") = True Then
				FBDeleteTableField("MEDIAQUEUE", "META_ALTTEXT")
			End If
			If FBExistsField("MEDIAQUEUE", "META_TITLE") = True Then
				FBDeleteTableField("MEDIAQUEUE", "META_TITLE")
			End If
			If FBExistsField("MEDIAQUEUE", "META_TITLE") = False Then
				FBCreateTableField("MEDIAQUEUE", "META_TITLE", FBFeldtypen.MEMO)
			End If
			If FBExistsField("MEDIAQUEUE", "META_ALTTEXT") = False Then
				FBCreateTableField("MEDIAQUEUE", "META_ALTTEXT", FBFeldtypen.MEMO)
			End If

			recordcount = 14
			FBSetProgrammParameter("DBVERSION", FBProgramParameterType.INTEGER, recordcount)
			Protokoll.WriteEntry("Datenbank wurde auf Version " & recordcount.ToString & " angepasst.")
		End If
		If recordcount <= 14 Then
			' Removes the stored last-success times of the sync runs, by parameter name.
			Updateliste.Add("Delete from APPParameter where APPParameter.ParaName='SYNCZEIT_ADRESSEN_LTZERFOLG';")
			Updateliste.Add("Delete from APPParameter where APPParameter.ParaName='SYNCZEIT_ARTIKLAGER_LTZERFOLG';")
			Updateliste.Add("Delete from APPParameter where APPParameter.ParaName='SYNCZEIT_ARTIKUMSATZ_LTZERFOLG';")
			Updateliste.Add("Delete from APPParameter where APPParameter.ParaName='SYNCZEIT_ARTIKVORGANG_LTZERFOLG';")
			Updateliste.Add("Delete from APPParameter where APPParameter.ParaName='SYNCZEIT_BESTELLUNGEN_LTZERFOLG';")
			Updateliste.Add("Delete from APPParameter where APPParameter.ParaName='SYNCZEIT_INDIVPREISE_LTZERFOLG';")
			Updateliste.Add("Delete from APPParameter where APPParameter.ParaName='SYNCZEIT_ARTIK_LTZERFOLG';")
			For Each strSQL As String In Updateliste
				Dim errtxt As String = ""
				FBExecuteSQLNonQuery(strSQL, , errtxt)
			Next

			recordcount = 15
			FBSetProgrammParameter("DBVERSION", FBProgramParameterType.INTEGER, recordcount)
			Protokoll.WriteEntry("Datenbank wurde auf Version " & recordcount.ToString & " angepasst.")
		End If
		If recordcount <= 15 Then
			' Resizes BPADRNR to 255. The return value is not checked here, unlike the resize to
			' 3000 in the step from 22 to 23.
			FBFeldgroesse_Aendern("CUSTOMER_DUBLETTE", "BPADRNR", 255)
			recordcount = 16
			FBSetProgrammParameter("DBVERSION", FBProgramParameterType.INTEGER, recordcount)
			Protokoll.WriteEntry("Datenbank wurde auf Version " & recordcount.ToString & " angepasst.")
		End If
		If recordcount <= 16 Then

			Dim strSQL4 As String
			' Replaces the article number expression from the step ending at 10. The cut now
			' starts at the key position plus 13, just after the key word, and ends at the next
			' quote followed by a comma. StrSubst$ then removes every quote and colon from the
			' result. The row is also unlocked by setting Gesperrt to 'False'.
			strSQL4 = "Update Feldzuweisungen set Feldzuweisungen.Feldzuweisung=" &
			"'StrSubst$(StrSubst$(Left$(Mid$(orderlineitem.orderlineitem_payload,StrPos(orderlineitem.orderlineitem_payload,""productNumber"")+13),StrPos(Mid$(orderlineitem.orderlineitem_payload,StrPos(orderlineitem.orderlineitem_payload,""productNumber"")+13),Chr$(34)+"","")),Chr$(34),""""),"":"","""")'," &
			"Feldzuweisungen.Vorgabe=" & "'StrSubst$(StrSubst$(Left$(Mid$(orderlineitem.orderlineitem_payload,StrPos(orderlineitem.orderlineitem_payload,""productNumber"")+13),StrPos(Mid$(orderlineitem.orderlineitem_payload,StrPos(orderlineitem.orderlineitem_payload,""productNumber"")+13),Chr$(34)+"","")),Chr$(34),""""),"":"","""")'," &
			" Feldzuweisungen.Feldnoupdate='true'," &
			" Feldzuweisungen.inaktiv='False'," &
			"Feldzuweisungen.Gesperrt='False'," &
			 "Feldzuweisungen.UsedIdentifiers='orderlineitem.orderlineitem_payload'" &
			 " where Feldzuweisungen.Feldname='ARTNR' and Feldzuweisungen.Zieltabelle='VORGANGPOSITION';"
			Dim errtxt4 As String = ""
			FBExecuteSQLNonQuery(strSQL4, , errtxt4)

			' Adds the LTZSYNC timestamp column to the category sync table when it is missing.
			If FBExistsField("SYNC_N_ARTIKELKATEGORIEN", "LTZSYNC") = False Then
				FBCreateTableField("SYNC_N_ARTIKELKATEGORIEN", "LTZSYNC", FBFeldtypen.TIMESTAMP)
			End If
			recordcount = 17
			FBSetProgrammParameter("DBVERSION", FBProgramParameterType.INTEGER, recordcount)
			Protokoll.WriteEntry("Datenbank wurde auf Version " & recordcount.ToString & " angepasst.")
		End If
		If recordcount <= 17 Then
			Updateliste.Clear()
			' Second call of the price-rule table helper; the first one is in the step from 3 to
			' 4.
			MdlSW6_Preise.DB_PreisregelnTabelle_Anlegen()
			recordcount = 18
			FBSetProgrammParameter("DBVERSION", FBProgramParameterType.INTEGER, recordcount)
			Protokoll.WriteEntry("Datenbank wurde auf Version " & recordcount.ToString & " angepasst.")
		End If

		If recordcount <= 18 Then
			' Adds SWCUSTOMERADDRESSID as 32-character text. The fourth argument is False here,
			' whereas the other TEXT columns in this method pass True.
			If FBExistsField("CUSTOMER_DUBLETTE", "SWCUSTOMERADDRESSID") = False Then
				FBCreateTableField("CUSTOMER_DUBLETTE", "SWCUSTOMERADDRESSID", FBFeldtypen.TEXT, False, 32)
			End If
			recordcount = 19
			FBSetProgrammParameter("DBVERSION", FBProgramParameterType.INTEGER, recordcount)
			Protokoll.WriteEntry("Datenbank wurde auf Version " & recordcount.ToString & " angepasst.")
		End If
		If recordcount <= 19 Then

			Dim strSQL4 As String
			' Empties the list of allowed values for the ARTPRGRP address row, whose default was
			' set to Preisgruppe:0 in the first step.
			strSQL4 = "Update Feldzuweisungen set POSSIBLEVALUES='' where Feldzuweisungen.Feldname='ARTPRGRP' and Feldzuweisungen.Zieltabelle='ADRESSE';"
			Dim errtxt4 As String = ""
			FBExecuteSQLNonQuery(strSQL4, , errtxt4)

			recordcount = 20
			FBSetProgrammParameter("DBVERSION", FBProgramParameterType.INTEGER, recordcount)
			Protokoll.WriteEntry("Datenbank wurde auf Version " & recordcount.ToString & " angepasst.")
		End If
		If recordcount <= 20 Then

			Dim strSQL4 As String
			' Marks IKLSTKZ as required for VORGANGPOSITION and, in the second statement, for
			' VORGANG. errtxt4 is reset between the two.
			strSQL4 = "Update Feldzuweisungen set PFLICHT='True' where Feldzuweisungen.Feldname='IKLSTKZ' and Feldzuweisungen.Zieltabelle='VORGANGPOSITION';"
			Dim errtxt4 As String = ""
			FBExecuteSQLNonQuery(strSQL4, , errtxt4)

			strSQL4 = "Update Feldzuweisungen set PFLICHT='True' where Feldzuweisungen.Feldname='IKLSTKZ' and Feldzuweisungen.Zieltabelle='VORGANG';"
			errtxt4 = ""
			FBExecuteSQLNonQuery(strSQL4, , errtxt4)

			recordcount = 21
			FBSetProgrammParameter("DBVERSION", FBProgramParameterType.INTEGER, recordcount)
			Protokoll.WriteEntry("Datenbank wurde auf Version " & recordcount.ToString & " angepasst.")
		End If
		If recordcount <= 21 Then
			' This step tests with FBCheckIfFieldExists. The version is stored only when POS is
			' created successfully. If POS already exists or creation fails, recordcount stays 21,
			' the block below still runs, and if it succeeds it writes 23 directly.
			If FBCheckIfFieldExists("MEDIAQUEUE", "POS") = False Then
				If FBCreateTableField("MEDIAQUEUE", "POS", FBFeldtypen.INTEGER, True, 5) = True Then
					' The new version is written before the Pos values are filled in.
					recordcount = 22
					FBSetProgrammParameter("DBVERSION", FBProgramParameterType.INTEGER, recordcount)
					Protokoll.WriteEntry("Datenbank wurde auf Version " & recordcount.ToString & " angepasst.")
					' The loop body runs for count1 from 1 to 10. The condition is tested after
					' each pass, so the body always runs at least once.
					Dim count1 As Integer = 1
					Do
						Dim strSQL As String
						strSQL = "Update Mediaqueue set Pos = " & count1.ToString & " where mediaqueue.prio=1" & count1.ToString & ";"
						Dim errtxt As String = ""
						FBExecuteSQLNonQuery(strSQL, , errtxt)
						count1 += 1
					Loop While count1 <= 10
				End If
			End If
		End If
		If recordcount <= 22 Then
			' Version 23 is written only when both the index drop and the resize to 3000 report
			' True. If the index drop returns False, nothing is shown or logged; if the resize
			' fails, the user sees a message and an error entry is logged. In either case
			' recordcount keeps its value, so the following blocks still run and each stores its
			' own higher version.
			If FBDeleteIndex("CUSTOMER_DUBLETTE_BPADRNR") = True Then
				If FBFeldgroesse_Aendern("CUSTOMER_DUBLETTE", "BPADRNR", 3000) = True Then
					recordcount = 23
					FBSetProgrammParameter("DBVERSION", FBProgramParameterType.INTEGER, recordcount)
					Protokoll.WriteEntry("Datenbank wurde auf Version " & recordcount.ToString & " angepasst.")
				Else
					MessageBox.Show("Ein Fehler ist aufgetreten beim Versuch die Feldgröße im Feld: BPADRNR in der Tabelle CUSTOMER_DUBLETTE zu ändern (Siehe Protokoll)")
					Protokoll.WriteErrorEntry("Beim Ändern der Feldgröße ist ein Fehler aufgetreten - das Feld konnte nicht geändert werden!")
				End If
			End If
		End If
		If recordcount <= 23 Then

			Dim strSQL4 As String
			' Same payment expression as in the step ending at 6, but with vbCrLf between the
			' nested Ifs, so the stored text spans several lines. The step ending at 27 writes it
			' back without line breaks.
			strSQL4 = "Update Feldzuweisungen set Vorgabe='" &
			"If (orderlineitem.ordertransaction_payment_method_id = SWZahlart:Nachnahme,true, " & vbCrLf &
			"If (orderlineitem.ordertransaction_payment_method_id = SWZahlart:Lastschrift, True," & vbCrLf &
			"If (orderlineitem.ordertransaction_payment_method_id = SWZahlart:Rechnung, True," & vbCrLf &
			"If (orderlineitem.ordertransaction_payment_method_id = SWZahlart:Rechnungskauf, True," & vbCrLf &
			"If ((orderlineitem.ordertransaction_payment_method_id = SWZahlart:Paypal And orderlineitem.ordertransaction_state_id = SWBezahlstatus:Bezahlt),true," & vbCrLf &
			"false)))))" &
			"' where Feldzuweisungen.Feldname='sc6_abholung';"
			Dim errtxt4 As String = ""
			FBExecuteSQLNonQuery(strSQL4, , errtxt4)

			recordcount = 24
			FBSetProgrammParameter("DBVERSION", FBProgramParameterType.INTEGER, recordcount)
			Protokoll.WriteEntry("Datenbank wurde auf Version " & recordcount.ToString & " angepasst.")
		End If

		If recordcount <= 24 Then
			' Called once, on the way from version 24 to 25.
			IndivPreise_Tabelle_Anlegen()
			recordcount = 25
			FBSetProgrammParameter("DBVERSION", FBProgramParameterType.INTEGER, recordcount)
			Protokoll.WriteEntry("Datenbank wurde auf Version " & recordcount.ToString & " angepasst.")
		End If
		If recordcount <= 25 Then

			Dim strSQL4 As String
			' Vorgabe evaluates to false when the order's shipping country is DE and to true for
			' any other country. Only the VORGANG row of AUSLKDKZ is changed.
			strSQL4 = "Update Feldzuweisungen set Feldzuweisungen.Vorgabe='" &
			"if(order.ordershippingaddress_country_id=Land:DE,false,true)" &
			"'" &
			" where Feldzuweisungen.Feldname='AUSLKDKZ' and Feldzuweisungen.Zieltabelle='VORGANG';"
			Dim errtxt4 As String = ""
			FBExecuteSQLNonQuery(strSQL4, , errtxt4)

			recordcount = 26
			FBSetProgrammParameter("DBVERSION", FBProgramParameterType.INTEGER, recordcount)
			Protokoll.WriteEntry("Datenbank wurde auf Version " & recordcount.ToString & " angepasst.")
		End If
		If recordcount <= 26 Then
			Dim strSQL4 As String
			' Writes the single-line form of the payment expression again, replacing the
			' multi-line text from the step ending at 24. Any database at 26 or lower ends up with
			' this form.
			strSQL4 = "Update Feldzuweisungen set Vorgabe='" &
						"If (orderlineitem.ordertransaction_payment_method_id=SWZahlart:Nachnahme,true, " &
						" If (orderlineitem.ordertransaction_payment_method_id = SWZahlart:Lastschrift, True," &
						" If (orderlineitem.ordertransaction_payment_method_id = SWZahlart:Rechnung, True," &
						" If (orderlineitem.ordertransaction_payment_method_id = SWZahlart:Rechnungskauf, True," &
						" If ((orderlineitem.ordertransaction_payment_method_id = SWZahlart:Paypal And orderlineitem.ordertransaction_state_id = SWBezahlstatus:Bezahlt),true," &
						" false)))))" &
			"' where Feldzuweisungen.Feldname='sc6_abholung';"
			Dim errtxt4 As String = ""
			FBExecuteSQLNonQuery(strSQL4, , errtxt4)
			recordcount = 27
			FBSetProgrammParameter("DBVERSION", FBProgramParameterType.INTEGER, recordcount)
			Protokoll.WriteEntry("Datenbank wurde auf Version " & recordcount.ToString & " angepasst.")
		End If
		' Assigned at the end of every call, whether or not any upgrade block ran.
		SWApiVersion = "/v3"
	End Sub

End Module
