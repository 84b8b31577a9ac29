' Gathers the article numbers whose stock may have changed since the last successful sync and
' passes them in one call to Shipping_Instock_setzen. Runs as a BackgroundWorker: four sources are
' scanned in turn, in chunks, and each one adds to a single HashSet. The sources are stock
' movements, article sales, open documents with their positions, and archived documents with their
' positions. The form's shared table objects BPLager, BPArtikel, BPVorgang, BPVorgangPosition and
' their archive twins are ranged and read here, so no other code may use them during a run. The
' three last-success timestamps are read at the start and written back at the end only if the shop
' update did not fail.
Imports System.ComponentModel
Partial Public Class FrmAbgleich
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Each scan narrows a table to a time window or a document number with
    ''' SetRangeStart/SetRangeEnd/ApplyRange, then pulls rows through a field list in blocks of
    ''' cMAX_ROWS. Cancellation is checked every 100 rows, after every chunk and every 10 documents,
    ''' and leads to an early Exit Sub with e.Cancel set.
    ''' </summary>
    Private Sub BGWUP_LagerUndUmsatz_DoWork(ByVal sender As System.Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles BGWUP_LagerUndUmsatz.DoWork
        Dim BGW As System.ComponentModel.BackgroundWorker = CType(sender, System.ComponentModel.BackgroundWorker)
        Dim Count As Integer
        ' Son is the base for the first run: when a last-success parameter still holds the
        ' 01.01.1900 value, its window starts 20 days before this date.
        Dim Son As DateTime = CDate(FBGetProgrammParameter("DBSYNCDATUM", FBProgramParameterType.DATE, "APPPARAMETER", Nothing))
        ' One BGWProgress object serves every ReportProgress call. Art picks the kind of report:
        ' progress bar (Counter, Rekordanzahl, Labeltext), status line (DGVStatusmeldung) or error
        ' (Meldung).
        Dim BGWResult As mdlAllgemein.BGWProgress
        BGWResult = New mdlAllgemein.BGWProgress

        Dim ArtikelNr As String
        ' Article numbers from all four sources end up here; the HashSet drops duplicates, so an
        ' article found in several sources is sent to the shop once.
        Dim HSetArtikel As New HashSet(Of String)
        Dim FeldListenID As Integer
        Dim PostenCount As Integer
        Dim BelegNr As String
        ' Taken before any table is read, so it marks the lower edge of the next run's windows.
        Dim StartTime As DateTime = Now
        ' Starts True so that a run with no changed articles still advances the timestamps; only a
        ' failed shop update sets it to False.
        Dim LagerImShopGesetzt As Boolean = True
        Dim AnzahlSelect, AnzahlRecords As Integer
        Dim ID As Integer = 0
        ' Chunk size for ReadFieldListValuesChunk and the multiplier in the progress counter.
        Dim cMAX_ROWS As Short = 10000
        Dim FeldList As Object
        Dim Records As Array
        Dim Fields() As Object
        ' Document numbers collected from BPVorgang, and later from BPVorgangArchiv; they are kept
        ' in order and without duplicates.
        Dim Vorgangliste As New List(Of String)
        Dim LtzAbgleichLager As DateTime = CDate(FBGetProgrammParameter("SYNCZEIT_ARTIKLAGER_LTZERFOLG", FBProgramParameterType.DATE, "APPPARAMETER", Nothing))
        Dim LtzAbgleichUmsatz As DateTime = CDate(FBGetProgrammParameter("SYNCZEIT_ARTIKUMSATZ_LTZERFOLG", FBProgramParameterType.DATE, "APPPARAMETER", Nothing))
        Dim LtzAbgleichVorgang As DateTime = CDate(FBGetProgrammParameter("SYNCZEIT_ARTIKVORGANG_LTZERFOLG", FBProgramParameterType.DATE, "APPPARAMETER", Nothing))

        ' The value 01.01.1900 stands for "no successful sync yet". Otherwise the window is moved
        ' back by an overlap, here 2 hours: a last success at 14:00 makes this scan start at
        ' 12:00.
        If LtzAbgleichLager = "01.01.1900" Then
            LtzAbgleichLager = DateAdd(DateInterval.Day, -20, Son)
        Else
            LtzAbgleichLager = DateAdd(DateInterval.Hour, -2, LtzAbgleichLager)
        End If
        Protokoll.WriteEntry("Lager wird geprüft ab: " & LtzAbgleichLager.ToString, 999)
        If LtzAbgleichUmsatz = "01.01.1900" Then
            LtzAbgleichUmsatz = DateAdd(DateInterval.Day, -20, Son)
        Else
            ' Sales get a wider overlap of 2 days, as against 2 hours for stock and 10 minutes for
            ' documents.
            LtzAbgleichUmsatz = DateAdd(DateInterval.Day, -2, LtzAbgleichUmsatz)
        End If

        Protokoll.WriteEntry("Umsatz wird geprüft ab: " & LtzAbgleichUmsatz.ToString, 999)
        If LtzAbgleichVorgang = "01.01.1900" Then
            LtzAbgleichVorgang = DateAdd(DateInterval.Day, -20, Son)
        Else
            LtzAbgleichVorgang = DateAdd(DateInterval.Minute, -10, LtzAbgleichVorgang)
        End If
        Protokoll.WriteEntry("Vorgänge werden geprüft ab: " & LtzAbgleichVorgang.ToString, 999)

        HSetArtikel.Clear()

        '-------------------------------------------------------------------
        'BPLagerbewegung
        '-------------------------------------------------------------------
        BGWResult.Art = BGWProgressArt.FORTSCHRITTSANZEIGE
        BGWResult.Counter = 0
        BGWResult.Rekordanzahl = 1
        BGWResult.Labeltext = "Lager:"
        ' Resets the progress bar to 0 of 1 before the stock pass starts.
        BGW.ReportProgress(0, BGWResult)
        Meldung = "Lagerveränderung ab " & LtzAbgleichLager.ToString() & " wird geprüft."
        BGWResult.Art = BGWProgressArt.DGVSTATUSMELDUNG
        BGWResult.DGVStatusmeldung = MELDUNG
        BGW.ReportProgress(0, BGWResult)

        PostenCount = 0


        ' The shared table may still carry a range from an earlier run, so it is cancelled before
        ' the index is switched and a new range is set.
        If BPLager.IsRanged Then BPLager.CancelRange()
        BPLager.First()

        ' The pattern is the same for every table: select the index, call SetRangeStart and write
        ' the lower key, call SetRangeEnd and write the upper key, then ApplyRange. Here that
        ' selects rows changed between LtzAbgleichLager and now.
        BPLager.Indices("LtzAend").Select()
        BPLager.SetRangeStart()
        BPLager.Fields("LtzAend").AsDateTime = LtzAbgleichLager
        BPLager.SetRangeEnd()
        BPLager.Fields("LtzAend").AsDateTime = Now
        BPLager.ApplyRange()


        ' RecordCount is read after ApplyRange and so counts only rows in the window; it feeds the
        ' messages and the progress total.
        AnzahlRecords = BPLager.RecordCount

        If AnzahlRecords = 1 Then
            Mdlallgemein.Meldung = AnzahlRecords & " Lageränderung wird geprüft"
        Else
            Mdlallgemein.Meldung = AnzahlRecords & " Lageränderungen werden geprüft"
        End If
        If AnzahlRecords = 0 Then
            Mdlallgemein.Meldung = "Keine Lagerveränderung gefunden."
            Mdlallgemein.Protokoll.WriteEntryProcedure(Meldung, 999)
            BGWResult.Art = BGWProgressArt.DGVSTATUSMELDUNG
            BGWResult.DGVStatusmeldung = Meldung
            BGW.ReportProgress(0, BGWResult)
        Else
            Mdlallgemein.Meldung = AnzahlRecords & " Lagerbewegungen werden geprüft."
            Protokoll.WriteEntryProcedure("Lagerbewegung vergleichen: " & Meldung, 999)

            ' The field list names ArtNr twice; only the first column, Fields(0), is used below.
            FeldListenID = BPLager.AcquireFieldList("ArtNr:String,ArtNr:String")
            ID = 0
            AnzahlSelect = 0
            Do
                ' The loop takes ID as the number of rows in the returned chunk; a count of 0 ends
                ' it. With no check for a short chunk, this loop always makes one more read that
                ' returns 0.
                FeldList = BPLager.ReadFieldListValuesChunk(FeldListenID, cMAX_ROWS, ID)
                If ID = 0 Then Exit Do
                Records = FeldList
                ' Records is an array of rows, and each row is an object array ordered as in the
                ' field list.
                For PostenCount = 0 To ID - 1
                    Fields = Records.GetValue(PostenCount)
                    ArtikelNr = StringNOTDBNull(Fields(0).ToString, "")
                    If ArtikelNr <> "" Then HSetArtikel.Add(ArtikelNr)
                    ' Progress is reported at rows 100, 200 and so on within each chunk. The total
                    ' counts earlier chunks: row 300 of the second chunk (AnzahlSelect = 1) gives
                    ' 300 + 1 * 10000 = 10300.
                    If PostenCount Mod 100 = 0 And PostenCount > 0 Then

                        BGWResult.Art = BGWProgressArt.FORTSCHRITTSANZEIGE
                        BGWResult.Counter = PostenCount + (AnzahlSelect * cMAX_ROWS)
                        BGWResult.Rekordanzahl = AnzahlRecords
                        BGWResult.Labeltext = "Lager:"
                        BGW.ReportProgress(0, BGWResult)

                        If BGW.CancellationPending Then
                            e.Cancel = True
                            Exit Sub
                        End If
                    End If
                Next
                ' AnzahlSelect counts the chunks finished so far; it is the chunk offset used in
                ' the progress counter.
                AnzahlSelect += 1
                If BGW.CancellationPending Then
                    e.Cancel = True
                    Exit Sub
                End If
            Loop

            Meldung = PostenCount.ToString & " Lagerveränderungen gefunden."
            BGWResult.Art = BGWProgressArt.DGVSTATUSMELDUNG
            BGWResult.DGVStatusmeldung = Meldung
            BGW.ReportProgress(0, BGWResult)

            Mdlallgemein.Protokoll.WriteEntryProcedure(Meldung, 999)
            BGWResult.Art = BGWProgressArt.FORTSCHRITTSANZEIGE
            ' After the loop the bar is set to full, since the in-loop updates stop at the last
            ' multiple of 100.
            BGWResult.Counter = AnzahlRecords
            BGWResult.Rekordanzahl = AnzahlRecords
            BGWResult.Labeltext = "Lager:"
            BGW.ReportProgress(0, BGWResult)

        End If

        Meldung = "-------- Ende Lagerbewegungprüfung. --------"

        Mdlallgemein.Protokoll.WriteEntry("Lagerbewegung vergleichen: " & Meldung, 999)

        ' Article sales use the LtzUmsatz index, with a window from LtzAbgleichUmsatz to one day
        ' after now.
        If BPArtikel.IsRanged() Then BPArtikel.CancelRange()
        BPArtikel.First()
        BPArtikel.Indices("LtzUmsatz").Select()

        ' SetKey and KeyFieldCount = 1 come before the range calls, so only the first key field,
        ' LtzUmsDat, is written for range start and end.
        BPArtikel.SetKey()
        BPArtikel.KeyFieldCount = 1
        BPArtikel.SetRangeStart()
        BPArtikel.Fields("LtzUmsDat").AsDateTime = LtzAbgleichUmsatz

        BPArtikel.SetRangeEnd()
        ' The upper bound is set to tomorrow, so every sale dated today falls inside the range,
        ' whatever time of day is stored.
        BPArtikel.Fields("LtzUmsDat").AsDateTime = (DateAdd(DateInterval.Day, 1, Now))
        BPArtikel.ApplyRange()

        AnzahlRecords = BPArtikel.RecordCount
        If AnzahlRecords = 0 Then
            Meldung = "Keine Artikelumsätze seit " & LtzAbgleichUmsatz.Day & "." & LtzAbgleichUmsatz.Month & "." & LtzAbgleichUmsatz.Year & " gefunden."
            BGWResult.Art = BGWProgressArt.DGVSTATUSMELDUNG
            BGWResult.DGVStatusmeldung = Meldung
            BGW.ReportProgress(0, BGWResult)
        Else
            If AnzahlRecords = 1 Then
                Mdlallgemein.Meldung = "1 Artikel ab " & LtzAbgleichUmsatz & " wird bzgl. letztem Umsatz geprüft"
            Else
                Mdlallgemein.Meldung = AnzahlRecords.ToString & " Artikel ab " & LtzAbgleichUmsatz & " werden bzgl. letztem Umsatz geprüft"
            End If
            Mdlallgemein.Protokoll.WriteEntryProcedure(Meldung, 999)
            BGWResult.Art = BGWProgressArt.DGVSTATUSMELDUNG
            BGWResult.DGVStatusmeldung = Meldung
            BGW.ReportProgress(0, BGWResult)

            ' The third column is the webshop flag field; its name comes from
            ' BPArtikel_Webshopkennzeichenfeld and it is read as Boolean.
            FeldListenID = BPArtikel.AcquireFieldList("ArtNr:String,LtzUmsDat:DateTime," & BPArtikel_Webshopkennzeichenfeld & ":Boolean")
            ID = 0
            AnzahlSelect = 0
            Do
                FeldList = BPArtikel.ReadFieldListValuesChunk(FeldListenID, cMAX_ROWS, ID)
                If ID = 0 Then Exit Do
                Records = FeldList
                For PostenCount = 0 To ID - 1
                    Fields = Records.GetValue(PostenCount)
                    ' Only articles whose webshop flag is True are collected; a null flag counts
                    ' as False.
                    If BooleanNotDBnull(Fields(2), False) Then
                        ' A null sales date becomes 01.01.1900, and that value is skipped, so
                        ' articles without a real sales date are left out.
                        If DateNOTDBNull(Fields(1), #1/1/1900#) <> "01.01.1900" Then
                            ArtikelNr = StringNOTDBNull(Fields(0).ToString, "")
                            If ArtikelNr <> "" Then HSetArtikel.Add(ArtikelNr)
                            ' These progress and cancellation checks sit inside both filters, so
                            ' rows that fail a filter neither report progress nor check for
                            ' cancellation.
                            If PostenCount Mod 100 = 0 And PostenCount > 0 Then

                                BGWResult.Art = BGWProgressArt.FORTSCHRITTSANZEIGE
                                BGWResult.Counter = PostenCount + (AnzahlSelect * cMAX_ROWS)
                                BGWResult.Rekordanzahl = AnzahlRecords
                                BGWResult.Labeltext = "Artikelumsatz Check:"
                                BGW.ReportProgress(0, BGWResult)

                                If BGW.CancellationPending Then
                                    e.Cancel = True
                                    Exit Sub
                                End If
                            End If
                        End If
                    End If

                Next
                AnzahlSelect += 1
                If BGW.CancellationPending Then
                    e.Cancel = True
                    Exit Sub
                End If
            Loop


            BGWResult.Art = BGWProgressArt.FORTSCHRITTSANZEIGE
            BGWResult.Counter = AnzahlRecords
            BGWResult.Rekordanzahl = AnzahlRecords
            BGWResult.Labeltext = "Artikelumsatz Check:"
            BGW.ReportProgress(0, BGWResult)
        End If
        '-------------------------------------------------------------------
        'BPVorgang
        '-------------------------------------------------------------------
        Meldung = "Vorgänge ab: " & LtzAbgleichVorgang & " werden geprüft."
        Mdlallgemein.Protokoll.WriteEntryProcedure(Meldung, 999)
        BGWResult.Art = BGWProgressArt.DGVSTATUSMELDUNG
        BGWResult.DGVStatusmeldung = Meldung
        BGW.ReportProgress(0, BGWResult)

        ' Documents changed since LtzAbgleichVorgang are found by number first, and their
        ' positions are read in a second step.
        If BPVorgang.IsRanged Then BPVorgang.CancelRange()
        Vorgangliste.Clear()

        BPVorgang.Indices("LtzAend").Select()
        BPVorgang.First()
        BPVorgang.SetRangeStart()
        BPVorgang.Fields("LtzAend").AsDateTime = LtzAbgleichVorgang
        BPVorgang.SetRangeEnd()
        BPVorgang.Fields("LtzAend").AsDateTime = Now
        BPVorgang.ApplyRange()
        ' With 0 records there is no separate branch: the first chunk read returns 0 and the loop
        ' ends at once.
        AnzahlRecords = BPVorgang.RecordCount()

        FeldListenID = BPVorgang.AcquireFieldList("BelegNr:String,Art:Integer")
        ID = 0
        AnzahlSelect = 0
        Do
            FeldList = BPVorgang.ReadFieldListValuesChunk(FeldListenID, cMAX_ROWS, ID)
            If ID = 0 Then Exit Do
            Records = FeldList

            For PostenCount = 0 To ID - 1
                Fields = Records.GetValue(PostenCount)
                BelegNr = StringNOTDBNull(Fields(0).ToString, "")

                ' List.Contains keeps each number once in Vorgangliste, and empty numbers are left
                ' out. Both conditions are evaluated because of And.
                If Not Vorgangliste.Contains(BelegNr) And BelegNr <> "" Then Vorgangliste.Add(BelegNr)

                If PostenCount Mod 100 = 0 And PostenCount > 0 Then
                    BGWResult.Art = BGWProgressArt.FORTSCHRITTSANZEIGE

                    BGWResult.Counter = PostenCount + (AnzahlSelect * cMAX_ROWS)
                    BGWResult.Rekordanzahl = AnzahlRecords
                    BGWResult.Labeltext = "Vorgänge:"
                    BGW.ReportProgress(0, BGWResult)

                    If BGW.CancellationPending Then
                        e.Cancel = True
                        Exit Sub
                    End If
                End If
            Next
            AnzahlSelect += 1
            If BGW.CancellationPending Then
                e.Cancel = True
                Exit Sub
            End If
        Loop

        ' From here the progress bar counts documents, not rows, with the number of distinct
        ' document numbers as total.
        BGWResult.Art = BGWProgressArt.FORTSCHRITTSANZEIGE
        BGWResult.Counter = 0
        BGWResult.Rekordanzahl = Vorgangliste.Count
        BGWResult.Labeltext = "Belegnummern:"
        BGW.ReportProgress(0, BGWResult)
        Count = 0
        For Each BelegNr In Vorgangliste
            Count += 1
            ' For each document, start and end of the Nr range both get the same number, so only
            ' that document's positions are in range. BPVorgangposition_Belegnr is the key field
            ' that is written.
            BPVorgangPosition.Indices("Nr").Select()
            BPVorgangPosition.SetRangeStart()
            BPVorgangposition_Belegnr.AsString = Belegnr
            BPVorgangPosition.KeyFieldCount = 1
            BPVorgangPosition.SetRangeEnd()
            BPVorgangposition_Belegnr.AsString = Belegnr
            BPVorgangPosition.KeyFieldCount = 1
            BPVorgangPosition.ApplyRange()
            ' A field list is acquired anew for each document, after the range for that document
            ' has been applied.
            FeldListenID = BPVorgangPosition.AcquireFieldList("BelegNr:String,ArtNr:String")
            ID = 0
            AnzahlSelect = 0
            Do
                FeldList = BPVorgangPosition.ReadFieldListValuesChunk(FeldListenID, cMAX_ROWS, ID)
                If ID = 0 Then Exit Do
                Records = FeldList

                For PostenCount = 0 To ID - 1
                    Fields = Records.GetValue(PostenCount)
                    ' Positions hold the article number in the second column, Fields(1).
                    ArtikelNr = StringNOTDBNull(Fields(1).ToString, "")
                    If ArtikelNr <> "" Then HSetArtikel.Add(ArtikelNr)

                    If PostenCount Mod 100 = 0 And PostenCount > 0 Then
                        If BGW.CancellationPending Then
                            e.Cancel = True
                            Exit Sub
                        End If
                    End If
                Next
                AnzahlSelect += 1
                ' A chunk shorter than cMAX_ROWS is the last one, so the loop ends without the
                ' extra read that returns 0.
                If ID < cMAX_ROWS Then Exit Do
                If BGW.CancellationPending Then
                    e.Cancel = True
                    Exit Sub
                End If
            Loop
            ' Progress during the position pass is reported once every 10 documents: documents 10,
            ' 20, 30 and so on.
            If Count Mod 10 = 0 Then
                BGWResult.Art = BGWProgressArt.FORTSCHRITTSANZEIGE
                BGWResult.Counter = Count
                BGWResult.Rekordanzahl = Vorgangliste.Count
                BGWResult.Labeltext = "Belegnummern:"
                BGW.ReportProgress(0, BGWResult)
                If BGW.CancellationPending Then
                    e.Cancel = True
                    Exit Sub
                End If
            End If
        Next
        BGWResult.Art = BGWProgressArt.FORTSCHRITTSANZEIGE
        BGWResult.Counter = Vorgangliste.Count
        BGWResult.Rekordanzahl = Vorgangliste.Count
        BGWResult.Labeltext = "Belegnummern:"
        BGW.ReportProgress(0, BGWResult)
        ' Cleared so that the archive pass below collects only its own document numbers in the
        ' same list.
        Vorgangliste.Clear()
        '-------------------------------------------------------------------
        'BPVorg(abschluss)archiv
        '-------------------------------------------------------------------
        If BPVorgangArchiv.IsRanged Then BPVorgangArchiv.CancelRange()

        ' The archive pass repeats the document logic on BPVorgangArchiv and
        ' BPVorgangPositionArchiv, with the same window LtzAbgleichVorgang to now.
        BPVorgangArchiv.Indices("LtzAend").Select()
        BPVorgangArchiv.First()

        BPVorgangArchiv.SetRangeStart()
        BPVorgangArchiv.Fields("LtzAend").AsDateTime = LtzAbgleichVorgang
        BPVorgangArchiv.SetRangeEnd()
        BPVorgangArchiv.Fields("LtzAend").AsDateTime = Now
        BPVorgangArchiv.ApplyRange()
        AnzahlRecords = BPVorgangArchiv.RecordCount

        If AnzahlRecords = 1 Then
            Meldung = "1 Archivvorgang ab: " & LtzAbgleichVorgang & " wird geprüft."
        Else
            Meldung = AnzahlRecords & " Archivvorgänge ab: " & LtzAbgleichVorgang & " werden geprüft."
        End If

        Protokoll.WriteEntryProcedure(Meldung, 999)
        BGWResult.Art = BGWProgressArt.DGVSTATUSMELDUNG
        BGWResult.DGVStatusmeldung = Meldung
        BGW.ReportProgress(0, BGWResult)

        BGWResult.Art = BGWProgressArt.FORTSCHRITTSANZEIGE
        BGWResult.Counter = 0
        BGWResult.Rekordanzahl = AnzahlRecords
        BGWResult.Labeltext = "Vorgangarchiv:"
        BGW.ReportProgress(0, BGWResult)

        FeldListenID = BPVorgangArchiv.AcquireFieldList("BelegNr:String,Art:Integer")
        ID = 0
        AnzahlSelect = 0
        Do
            FeldList = BPVorgangArchiv.ReadFieldListValuesChunk(FeldListenID, cMAX_ROWS, ID)
            If ID = 0 Then Exit Do
            Records = FeldList

            For PostenCount = 0 To ID - 1
                Fields = Records.GetValue(PostenCount)
                BelegNr = StringNOTDBNull(Fields(0).ToString, "")
                If Not Vorgangliste.Contains(BelegNr) And BelegNr <> "" Then Vorgangliste.Add(BelegNr)

                If PostenCount Mod 100 = 0 And PostenCount > 0 Then
                    BGWResult.Art = BGWProgressArt.FORTSCHRITTSANZEIGE
                    BGWResult.Counter = PostenCount + (AnzahlSelect * cMAX_ROWS)
                    BGWResult.Rekordanzahl = AnzahlRecords
                    BGWResult.Labeltext = "Vorgangarchiv:"
                    BGW.ReportProgress(0, BGWResult)
                    If BGW.CancellationPending Then
                        e.Cancel = True
                        Exit Sub
                    End If
                End If
            Next
            ' In this loop the short-chunk exit comes before AnzahlSelect is incremented, so an
            ' archive with 500 matching rows is read in one call.
            If ID < cMAX_ROWS Then Exit Do
            AnzahlSelect += 1
            If BGW.CancellationPending Then
                e.Cancel = True
                Exit Sub
            End If
        Loop

        BGWResult.Art = BGWProgressArt.FORTSCHRITTSANZEIGE
        BGWResult.Counter = AnzahlRecords
        BGWResult.Rekordanzahl = AnzahlRecords
        BGWResult.Labeltext = "Vorgangarchiv:"
        BGW.ReportProgress(0, BGWResult)

        Count = 0
        ' Reads the archived positions of each collected document into HSetArtikel, in the same
        ' way as the open positions above.
        For Each BelegNr In Vorgangliste
            Count += 1
            BPVorgangPositionArchiv.Indices("Nr").Select()
            BPVorgangPositionArchiv.SetRangeStart()
            BPVorgangPositionArchiv_Belegnr.AsString = Belegnr
            BPVorgangPositionArchiv.KeyFieldCount = 1
            BPVorgangPositionArchiv.SetRangeEnd()
            BPVorgangPositionArchiv_Belegnr.AsString = Belegnr
            BPVorgangPositionArchiv.KeyFieldCount = 1
            BPVorgangPositionArchiv.ApplyRange()
            FeldListenID = BPVorgangpositionArchiv.AcquireFieldList("BelegNr:String,ArtNr:String")
            ID = 0
            AnzahlSelect = 0
            Do
                FeldList = BPVorgangpositionArchiv.ReadFieldListValuesChunk(FeldListenID, cMAX_ROWS, ID)
                If ID = 0 Then Exit Do
                Records = FeldList


                For PostenCount = 0 To ID - 1
                    Fields = Records.GetValue(PostenCount)
                    ArtikelNr = StringNOTDBNull(Fields(1).ToString, "")
                    If ArtikelNr <> "" Then HSetArtikel.Add(ArtikelNr)

                    If PostenCount Mod 100 = 0 And PostenCount > 0 Then
                        If BGW.CancellationPending Then
                            e.Cancel = True
                            Exit Sub
                        End If
                    End If
                Next
                AnzahlSelect += 1
                If ID < cMAX_ROWS Then Exit Do
                If BGW.CancellationPending Then
                    e.Cancel = True
                    Exit Sub
                End If
            Loop
            If Count Mod 10 = 0 Then
                BGWResult.Art = BGWProgressArt.FORTSCHRITTSANZEIGE
                BGWResult.Counter = Count
                BGWResult.Rekordanzahl = Vorgangliste.Count
                BGWResult.Labeltext = "Belegnummern:"
                BGW.ReportProgress(0, BGWResult)
                If BGW.CancellationPending Then
                    e.Cancel = True
                    Exit Sub
                End If
            End If
        Next
        ' Last chance to cancel before the shop update; the total of the progress bar is now the
        ' number of distinct articles.
        BGWResult.Art = BGWProgressArt.FORTSCHRITTSANZEIGE
        BGWResult.Counter = 0
        BGWResult.Rekordanzahl = HSetArtikel.Count
        BGWResult.Labeltext = "Lageränderungen..."
        BGW.ReportProgress(0, BGWResult)
        If BGW.CancellationPending Then
            e.Cancel = True
            Exit Sub
        End If
        ' With an empty set the shop is not called, LagerImShopGesetzt stays True and the
        ' timestamps below still move forward.
        If HSetArtikel.Count > 0 Then
            If HSetArtikel.Count = 1 Then
                Meldung = "1 Lageränderung wird in den Shop übertragen."
            Else
                Meldung = HSetArtikel.Count.ToString & " Lageränderungen werden in den Shop übertragen."
            End If
            Protokoll.WriteEntryProcedure(Meldung, 999)
            BGWResult.Art = BGWProgressArt.DGVSTATUSMELDUNG
            BGWResult.DGVStatusmeldung = Meldung
            BGW.ReportProgress(0, BGWResult)
            ' A failed shop update is reported as FEHLER, and the sync times are not recorded.
            If Not Shipping_Instock_setzen(HSetArtikel) Then
                LagerImShopGesetzt = False
                BGWResult.Art = BGWProgressArt.FEHLER
                BGWResult.Meldung = "Fehler beim Setzen vom Lagerbestand im Shop --> Protokoll!"
                BGW.ReportProgress(0, BGWResult)
            End If

        End If


        ' Sets the bar to full whether or not the shop update succeeded.
        BGWResult.Art = BGWProgressArt.FORTSCHRITTSANZEIGE
        BGWResult.Counter = HSetArtikel.Count
        BGWResult.Rekordanzahl = HSetArtikel.Count
        BGWResult.Labeltext = "Lageränderungen"
        BGW.ReportProgress(0, BGWResult)

        ' All three timestamps get StartTime, not Now. Changes written while this run was reading
        ' then fall into the next window. They are written only when Shipping_Instock_setzen did
        ' not fail. Every cancellation exit before this point leaves them unchanged, so the next
        ' run scans the same window again.
        If LagerImShopGesetzt Then
            FBSetProgrammParameter("SYNCZEIT_ARTIKUMSATZ_LTZERFOLG", FBProgramParameterType.DATE, StartTime, "APPPARAMETER", Nothing)
            FBSetProgrammParameter("SYNCZEIT_ARTIKVORGANG_LTZERFOLG", FBProgramParameterType.DATE, StartTime, "APPPARAMETER", Nothing)
            FBSetProgrammParameter("SYNCZEIT_ARTIKLAGER_LTZERFOLG", FBProgramParameterType.DATE, StartTime, "APPPARAMETER", Nothing)
        End If

        ' A cancel request that arrives this late still sets e.Cancel, but the timestamps may
        ' already have been written above.
        If BGW.CancellationPending = True Then
            e.Cancel = True
            Exit Sub
        End If
        ' e.Result is set only when the run gets here with no cancellation pending.
        e.Result = 100
    End Sub
End Class
