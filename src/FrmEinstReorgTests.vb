''' <summary>
''' On a click, creates a test tree of shop categories and logs how long each step takes. Work
''' happens only when chkVerfahren is unchecked. It first makes a fixed root category named
''' SCFTEST_ADMINAPI. Then, for each requested top category, it builds one top node, five children
''' and five grandchildren under each child. Every node is created with Shopware6_Category_Insert
''' and then named with Shopware6_Category_Update in the main language, and in English too when
''' Chk2Sprache is checked. KategorieCounter is shared by all levels, so each node gets a distinct
''' ID suffix and name number.
''' </summary>
Public Class FrmEinstReorgTests
    Private Sub CmdAnlegen_Click(sender As Object, e As EventArgs) Handles CmdAnlegen.Click
        Dim Stopuhr As Stopwatch = New Stopwatch
        Dim GesamtZeit As Stopwatch = New Stopwatch
        Dim SubKatID As String
        Dim SubSubKatID As String
        Dim ZeichenFolge As String

        Dim i As Integer
        Dim j As Integer
        Dim k As Integer
        Dim KategorieCounter As Integer = 0 'jede Kategorie soll eine eindeutige Nummer bekommen
        Dim EnglishLanguageID As String
        Dim FeldWert As String
        Dim UpdateFelder As SortedDictionary(Of String, Object) = New SortedDictionary(Of String, Object)

        ' The main language ID is read from the program parameters only while HauptspracheID is
        ' empty, so later clicks reuse the stored value.
        If HauptspracheID = "" Then
            HauptspracheID = FBGetProgrammParameter("HauptspracheID", FBProgramParameterType.STRING, "APPPARAMETER", Nothing).ToString
        End If


        ' The count shown is the number of top categories, not the total; 3 top categories produce
        ' 3 × 31 = 93 categories.
        Meldung = "Es werden: " & NudKatAnzahl.Value.ToString & " Kategorien angelegt."
        Protokoll.WriteEntry(Meldung, 999)
        TxtProtokoll.Text = Meldung & vbNewLine & TxtProtokoll.Text

        ' Application.DoEvents runs inside the loops, so a second click could re-enter this
        ' handler while it runs. The button stays disabled until the Finally block, which also
        ' runs if an insert or update throws.
        CmdAnlegen.Enabled = False
        Try
        GesamtZeit.Start()
        'enlische LanguageID holen
        EnglishLanguageID = MySQLGetStringVALUE("Select hex(id) from language where language.name='English';").ToLower

        ' When chkVerfahren is checked, nothing is created and only the final timing message is
        ' written.
        If chkVerfahren.Checked = False Then
            'Sonderfall "Hauptkategorie" beim Adminapiverfahren:
            'Kategorien anlegen per Euleneintrag mit Punkt als parent; dann entsteht eine Top Kategorie die dann mit Update beschrieben wird

            Shopware6_Category_Insert("12345678901234567890123456789012", "")
            ' UpdateFelder is reused by every update call and is cleared first, so each call sends
            ' only the single s_name entry.
            UpdateFelder.Clear()
            UpdateFelder.Add("s_name", "SCFTEST_ADMINAPI")
            Shopware6_Category_Update("12345678901234567890123456789012", HauptspracheID, UpdateFelder, Nothing)


            ' Both bounds are inclusive, so this runs NudKatAnzahl.Value times, and a value of
            ' 0 creates no top category. Each pass creates 1 + 5 + 25 = 31 categories, so 2
            ' passes make 62 and leave KategorieCounter at 62.
            For i = 10000 To CInt(NudKatAnzahl.Value) + 9999

                ' Each ID is the 22-character prefix plus the counter padded to 10 digits, giving
                ' 32 characters like the root ID; counter 7 appends "0000000007". The first
                ' character of the prefix differs per level.
                ZeichenFolge = "1234567890123456789012"
                FeldWert = KategorieCounter.ToString
                FeldWert = FeldWert.PadLeft(10, "0"c)
                ZeichenFolge &= FeldWert

                Stopuhr.Restart()
                ' Every top category gets the fixed root ID as its parent, so all of them hang
                ' under SCFTEST_ADMINAPI.
                Shopware6_Category_Insert(ZeichenFolge, "12345678901234567890123456789012")
                Meldung = KategorieCounter.ToString & ". Kategorie Grundgerüst angelegt (Ebene 0), Zeit: " & Stopuhr.ElapsedMilliseconds.ToString & "ms"
                Protokoll.WriteEntry(Meldung, 999)

                ' The watch is restarted after the insert time is logged, so the second message
                ' measures only the name update or updates.
                Stopuhr.Restart()
                UpdateFelder.Clear()
                UpdateFelder.Add("s_name", "SCFTEST_ADMINAPI_" & KategorieCounter.ToString)
                Shopware6_Category_Update(ZeichenFolge, HauptspracheID, UpdateFelder, Nothing)
                ' With the checkbox set, a second update writes the Sprache2 name under
                ' EnglishLanguageID, and the message reports both updates in one time.
                If Chk2Sprache.Checked = True Then
                    UpdateFelder.Clear()
                    UpdateFelder.Add("s_name", "SCFTEST_ADMINAPI_Sprache2_" & KategorieCounter.ToString)
                    Shopware6_Category_Update(ZeichenFolge, EnglishLanguageID, UpdateFelder, Nothing)
                    Meldung = KategorieCounter.ToString & ". Kategorie 2 Sprachen angelegt (Ebene 0), Zeit: " & Stopuhr.ElapsedMilliseconds.ToString & "ms"
                Else
                    Meldung = KategorieCounter.ToString & ". Kategorie 1 Sprache angelegt (Ebene 0), Zeit: " & Stopuhr.ElapsedMilliseconds.ToString & "ms"
                End If
                ' The counter is raised only after the node is named, so the ID and the name share
                ' one number, and the next level starts from the new value.
                KategorieCounter += 1
                Protokoll.WriteEntry(Meldung, 999)
                TxtProtokoll.Text = Meldung & vbNewLine & TxtProtokoll.Text
                ' Refresh and DoEvents let the log box repaint during the long run on the UI
                ' thread.
                Refresh()
                Application.DoEvents()

                ' The values of j and k are never used in IDs; the ranges only repeat five times
                ' each, so i = 10000 gives j from 20000 to 20004.
                For j = i + 10000 To i + 10004
                    SubKatID = "2234567890123456789012" ' wird ab Position eins 4 Hochgesetzt
                    FeldWert = KategorieCounter.ToString
                    FeldWert = FeldWert.PadLeft(10, "0"c)
                    SubKatID &= FeldWert

                    Stopuhr.Restart()
                    ' The parent is the top category created in this pass of the outer loop.
                    Shopware6_Category_Insert(SubKatID, ZeichenFolge)
                    Meldung = KategorieCounter.ToString & ". Kategorie Grundgerüst angelegt (Ebene 1), Zeit: " & Stopuhr.ElapsedMilliseconds.ToString & "ms"
                    Protokoll.WriteEntry(Meldung, 999)

                    Stopuhr.Restart()
                    UpdateFelder.Clear()
                    UpdateFelder.Add("s_name", "SCFTEST_ADMINAPI_" & KategorieCounter.ToString)
                    Shopware6_Category_Update(SubKatID, HauptspracheID, UpdateFelder, Nothing)
                    If Chk2Sprache.Checked = True Then
                        UpdateFelder.Clear()
                        UpdateFelder.Add("s_name", "SCFTEST_ADMINAPI_Sprache2_" & KategorieCounter.ToString)
                        Shopware6_Category_Update(SubKatID, EnglishLanguageID, UpdateFelder, Nothing)
                        Meldung = KategorieCounter.ToString & ". Kategorie 2 Sprachen angelegt (Ebene 0), Zeit: " & Stopuhr.ElapsedMilliseconds.ToString & "ms"
                    Else
                        Meldung = KategorieCounter.ToString & ". Kategorie 1 Sprache angelegt (Ebene 0), Zeit: " & Stopuhr.ElapsedMilliseconds.ToString & "ms"
                    End If
                    KategorieCounter += 1
                    Protokoll.WriteEntry(Meldung, 999)
                    TxtProtokoll.Text = Meldung & vbNewLine & TxtProtokoll.Text
                    Refresh()
                    Application.DoEvents()


                    ' Five grandchildren per child give 25 per top category.
                    For k = j + 10000 To j + 10004
                        SubSubKatID = "3234567890123456789012" ' wird ab Position eins 4 Hochgesetzt
                        FeldWert = KategorieCounter.ToString
                        FeldWert = FeldWert.PadLeft(10, "0"c)
                        SubSubKatID &= FeldWert

                        Stopuhr.Restart()
                        ' SubKatID still holds the child created in the current j pass, so each
                        ' grandchild is attached to that child.
                        Shopware6_Category_Insert(SubSubKatID, SubKatID)
                        Meldung = KategorieCounter.ToString & ". Kategorie Grundgerüst angelegt (Ebene 2), Zeit: " & Stopuhr.ElapsedMilliseconds.ToString & "ms"
                        Protokoll.WriteEntry(Meldung, 999)

                        Stopuhr.Restart()
                        UpdateFelder.Clear()
                        UpdateFelder.Add("s_name", "SCFTEST_ADMINAPI_" & KategorieCounter.ToString)
                        Shopware6_Category_Update(SubSubKatID, HauptspracheID, UpdateFelder, Nothing)
                        If Chk2Sprache.Checked = True Then
                            UpdateFelder.Clear()
                            UpdateFelder.Add("s_name", "SCFTEST_ADMINAPI_Sprache2_" & KategorieCounter.ToString)
                            Shopware6_Category_Update(SubSubKatID, EnglishLanguageID, UpdateFelder, Nothing)
                            Meldung = KategorieCounter.ToString & ". Kategorie 2 Sprachen angelegt (Ebene 0), Zeit: " & Stopuhr.ElapsedMilliseconds.ToString & "ms"
                        Else
                            Meldung = KategorieCounter.ToString & ". Kategorie 1 Sprache angelegt (Ebene 0), Zeit: " & Stopuhr.ElapsedMilliseconds.ToString & "ms"
                        End If

                        ' In the first pass, the top category is 0, the first child is 1, its
                        ' grandchildren are 2 to 6, and the second child is 7.
                        KategorieCounter += 1
                        Protokoll.WriteEntry(Meldung, 999)
                        TxtProtokoll.Text = Meldung & vbNewLine & TxtProtokoll.Text
                        Refresh()
                        Application.DoEvents()

                    Next

                Next

            Next

        End If

        ' The total time is read before Stop and covers everything after the watch was started,
        ' including the English ID lookup and the root category.
        Meldung = "Alle Kategorien angelegt. Gesamtzeit: " & GesamtZeit.ElapsedMilliseconds.ToString & " ms"
        Protokoll.WriteEntry(Meldung, 999)
        TxtProtokoll.Text = Meldung & vbNewLine & TxtProtokoll.Text
        GesamtZeit.Stop()
        Finally
            ' The button is re-enabled on success and on failure alike.
            CmdAnlegen.Enabled = True
        End Try


    End Sub

    Private Sub FrmEinstReorgTests_Load(sender As Object, e As EventArgs) Handles MyBase.Load

    End Sub
End Class
