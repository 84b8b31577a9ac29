' Hosts one settings page at a time in the right panel of a split container, chosen by clicking
' nodes in three tree views grouped in a navigator. All node clicks go through Knotenmausklick2,
' which maps the node's Tag or Text to a form class name and an optional page key, then calls
' Open_Form_by_Name_in_Splitcontainer. That method closes the page held in the shared Einstform,
' records the key in the shared EinstFormName and creates the new form by name. Licence flags
' prune tree entries once the window is shown. On closing, the main window reappears with this
' window's position and size.
Imports System.Reflection

Public Class FrmEinstAllgemein
    ''' <summary>
    ''' Set to True only by a successful password dialog in PBoxCS_DoubleClick and reset on every
    ''' Load. It is read only when the FB-SQL and MySQL maintenance pages open, to colour their
    ''' unlock panel green or pink.
    ''' </summary>
    Private SQLFreischaltung As Boolean = False
    ''' <summary>
    ''' Each of these three fields holds the node last highlighted in its own tree, so that tree's
    ''' AfterSelect handler can restore that node's default colours before highlighting the next
    ''' one. Nothing means no node has been highlighted yet.
    ''' </summary>
    Private SelektierterTNSync As TreeNode = Nothing
    Private SelektierterTNDB As TreeNode = Nothing
    Private SelektierterTNWartung As TreeNode = Nothing

    Private Sub CmdExit_Click(sender As Object, e As EventArgs)

        ' Close below raises FormClosing, which clears the parameter table and writes the same log
        ' entry again.
        FBHashProgrammParameter.Clear()
        Protokoll.WriteEntry("Einstellungen wurden beendet", 999)
        Me.Close()
    End Sub

    Private Sub FrmEinstAllgemein_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        Try
            ' Einstform is the page shared by both open methods. It is closed first so the page
            ' runs its own closing logic, and any failure is swallowed so the main window is still
            ' restored below.
            If Not IsNothing(Einstform) Then
                Einstform.Close()
            End If
        Catch ex As Exception
        End Try
        Try
            ' A failure to reload the background is ignored so that the restore steps after it
            ' still run.
            FrmHauptForm.Hintergrundbild_laden()
        Catch ex As Exception
        End Try
        FBHashProgrammParameter.Clear()
        Protokoll.WriteEntry("Einstellungen wurden beendet", 999)
        FrmHauptForm.Visible = True
        FrmHauptForm.MenueDarstellung(True)
        FrmHauptForm.Statusbar_Eintragen()
        ' The main window takes over this window's bounds, so it reappears exactly where the
        ' settings window was.
        FrmHauptForm.Left = Me.Left
        FrmHauptForm.Top = Me.Top
        FrmHauptForm.Width = Me.Width
        FrmHauptForm.Height = Me.Height

    End Sub

    Private Sub FrmEinst_Load(sender As Object, e As EventArgs) Handles Me.Load
        ' Clears any page reference left from an earlier use of the window, so the open call below
        ' neither compares against nor closes a stale form.
        Einstform = Nothing
        ' The close menu item stays disabled until the first page has been opened, and is enabled
        ' again at the end of Load.
        ToolStripMenuItemSchliessen.Enabled = False

        ' The demo label is visible exactly when the licence is not valid.
        LblDemo.Visible = Not CSProgrammLizenz.LizenzIstGueltig

        ' All three trees share one click handler, which routes by the node's Tag or Text and not
        ' by which tree raised the event.
        AddHandler Me.TVDatenbankzugriff.NodeMouseClick, AddressOf Knotenmausklick2
        AddHandler Me.TVSync.NodeMouseClick, AddressOf Knotenmausklick2
        AddHandler Me.TVWartung.NodeMouseClick, AddressOf Knotenmausklick2

        ' The first navigator group is expanded to match the database page opened below.
        Me.Navigator.Groups(0).Expanded = True

        ' The unlock flag is cleared each time the window loads, so the password has to be entered
        ' again before the SQL panels show as unlocked.
        SQLFreischaltung = False
        Open_Form_by_Name_in_Splitcontainer("FrmEinstAllgMySQL")
        ToolStripMenuItemSchliessen.Enabled = True

    End Sub
    ''' <summary>
    ''' Same flow as Open_Form_by_Name_in_Splitcontainer, but the page is hosted as an MDI child of
    ''' this form. The early exit applies only when no key is given. This mapping has no
    ''' KATEGORIENALLGEMEIN case, so that key yields NICHT_BENANNT here.
    ''' </summary>
    Public Sub Open_MDIForm_by_Name(ByVal Formularname As String, Optional ByVal EinstFormularname As String = "")
        Dim alleKlassen() As Type
        ' The type list is loaded up front for the case-insensitive retry in the Catch block.
        alleKlassen = Assembly.GetExecutingAssembly.GetTypes()
        If (IsNothing(Einstform) = False And EinstFormularname = "") Then
            ' The comparison ignores case, so a hosted "FrmEinstSync" matches a request for
            ' "frmeinstsync" and nothing is reopened.
            If Einstform.Name.ToUpper = Formularname.ToUpper Then Exit Sub
        End If
        Try
            If Not IsNothing(Einstform) Then
                Einstform.Close()
            End If
        Catch ex As Exception
        End Try
        Cursor.Current = Cursors.WaitCursor
        ' The key is recorded in the shared EinstFormName before the form is created. Any key not
        ' listed, including the empty default, becomes NICHT_BENANNT. Key strings and enum names
        ' differ in places, for example POSITIONKORREKTUR becomes POSKORREKTUR.
        Select Case EinstFormularname
            Case "ADRESSEDOWNLOAD"
                EinstFormName = EinstFormluarAufrufName.ADRESSEDOWNLOAD
            Case "ADRESSEUPLOAD"
                EinstFormName = EinstFormluarAufrufName.ADRESSEUPLOAD
            Case "ARTIKELUPLOAD"
                EinstFormName = EinstFormluarAufrufName.ARTIKELUPLOAD
            Case "ARTIKELUPLOADSPRACHE"
                EinstFormName = EinstFormluarAufrufName.ARTIKELUPLOADSPRACHE
            Case "ARTIKELSTAFFELPREISE"
                EinstFormName = EinstFormluarAufrufName.ARTIKELSTAFFELPREISE
            Case "ARTIKELZUBEHÖR"
                EinstFormName = EinstFormluarAufrufName.ARTIKELZUBEHÖR
            Case "ARTIKELKATEGORIENUPLOAD"
                EinstFormName = EinstFormluarAufrufName.ARTIKELKATEGORIENUPLOAD
            Case "ARTIKELKATEGORIENUPLOADSPRACHE"
                EinstFormName = EinstFormluarAufrufName.ARTIKELKATEGORIENUPLOADSPRACHE
            Case "HERSTELLERUPLOAD"
                EinstFormName = EinstFormluarAufrufName.HERSTELLERUPLOAD
            Case "HERSTELLERUPLOADSPRACHE"
                EinstFormName = EinstFormluarAufrufName.HERSTELLERUPLOADSPRACHE
            Case "VORGANGALLGEMEIN"
                EinstFormName = EinstFormluarAufrufName.VORGANGALLGEMEIN
            Case "VORGANGDOWNLOAD"
                EinstFormName = EinstFormluarAufrufName.VORGANGDOWNLOAD
            Case "VORGANGPOSITIONDOWNLOAD"
                EinstFormName = EinstFormluarAufrufName.VORGANGPOSITIONDOWNLOAD
            Case "VORGANGSTATUS"
                EinstFormName = EinstFormluarAufrufName.VORGANGSTATUS
            Case "POSITIONKORREKTUR"
                EinstFormName = EinstFormluarAufrufName.POSKORREKTUR
            Case "SONDERARTNRKORREKTUR"
                EinstFormName = EinstFormluarAufrufName.SONDERARTNRKORREKTUR
            Case "WARTESCHLANGEZUBEHOER"
                EinstFormName = EinstFormluarAufrufName.WARTETABELLE_ZUBEHÖR
            Case "WARTESCHLANGEVARIANTEN"
                EinstFormName = EinstFormluarAufrufName.WARTETABELLE_VARIANTEN
            Case Else
                EinstFormName = EinstFormluarAufrufName.NICHT_BENANNT
        End Select
        Try
            Einstform = ObjectFinder.CreateForm(Formularname)

            Einstform.MdiParent = Me
            Einstform.Dock = DockStyle.Fill
            ' 0 is FormBorderStyle.None, so the page blends into the host without its own frame.
            Einstform.FormBorderStyle = 0
            Einstform.AutoScroll = True
            Einstform.Show()
        Catch ex As Exception
            ' Fallback: this looks for a type whose direct base type is Form and whose name
            ' matches case-insensitively, then retries with the correctly cased class name, for
            ' example "frmeinstallgmail" becomes "FrmEinstAllgMail". A form that derives from
            ' another form class is not found this way.
            For Each cl As Type In alleKlassen
                If UCase(cl.BaseType.ToString) = "SYSTEM.WINDOWS.FORMS.FORM" Then
                    If cl.Name.ToUpper = Formularname.ToUpper Then
                        Formularname = cl.Name
                        Try
                            Einstform = ObjectFinder.CreateForm(Formularname)
                            Einstform.MdiParent = Me
                            Einstform.Dock = DockStyle.Fill
                            Einstform.FormBorderStyle = 0
                            Einstform.AutoScroll = True
                            Einstform.Show()
                            Cursor.Current = Cursors.Default
                            Exit Sub
                        Catch ex2 As Exception
                        End Try
                    End If
                End If
            Next
            Cursor.Current = Cursors.Default
            ' This is reached only if no retry succeeded. The message uses the first exception's
            ' text and the name as last assigned.
            Meldung = "Das eingebettete MDI Formular: " & Formularname & " konnte nicht geöffnet werden - stimmt die Schreibweise?" & vbNewLine & ex.Message
            Protokoll.WriteErrorEntry(Meldung)
            MessageBox.Show(Meldung)
        End Try
        ' This is reached only when the first creation attempt succeeded. Every other path resets
        ' the cursor itself.
        Cursor.Current = Cursors.Default
    End Sub
    ''' <summary>
    ''' The page is hosted as a non-top-level child control of Panel2. There are two skip checks:
    ''' with a key, the hosted form's Name is compared with the key itself; without a key, it is
    ''' compared with the class name. Knotenmausklick2 therefore guards keyed pages that share one
    ''' class, such as FrmEinstSync, against EinstFormName instead.
    ''' </summary>
    Public Sub Open_Form_by_Name_in_Splitcontainer(ByVal Formularname As String, Optional ByVal EinstFormularname As String = "")
        Dim alleKlassen() As Type
        alleKlassen = Assembly.GetExecutingAssembly.GetTypes()
        If (IsNothing(Einstform) = False And EinstFormularname <> "") Then
            If Einstform.Name.ToUpper = EinstFormularname.ToUpper Then Exit Sub
        End If
        If IsNothing(Einstform) = False And EinstFormularname = "" Then
            If Einstform.Name.ToUpper = Formularname.ToUpper Then
                Exit Sub
            End If
        End If
        Try
            If Not IsNothing(Einstform) Then
                Einstform.Close()
            End If
        Catch ex As Exception
        End Try
        Cursor.Current = Cursors.WaitCursor
        ' Same mapping as in the MDI variant, plus KATEGORIENALLGEMEIN. Keys such as
        ' ARTIKELALLGEMEIN, HERSTELLERALLGEMEIN, VORGANGDOKUPLOAD, REORGSTATUS and TESTS are not
        ' listed, so after such a call EinstFormName reads NICHT_BENANNT.
        Select Case EinstFormularname
            Case "ADRESSEDOWNLOAD"
                EinstFormName = EinstFormluarAufrufName.ADRESSEDOWNLOAD
            Case "ADRESSEUPLOAD"
                EinstFormName = EinstFormluarAufrufName.ADRESSEUPLOAD
            Case "ARTIKELUPLOAD"
                EinstFormName = EinstFormluarAufrufName.ARTIKELUPLOAD
            Case "ARTIKELUPLOADSPRACHE"
                EinstFormName = EinstFormluarAufrufName.ARTIKELUPLOADSPRACHE
            Case "ARTIKELSTAFFELPREISE"
                EinstFormName = EinstFormluarAufrufName.ARTIKELSTAFFELPREISE
            Case "ARTIKELZUBEHÖR"
                EinstFormName = EinstFormluarAufrufName.ARTIKELZUBEHÖR
            Case "ARTIKELKATEGORIENUPLOAD"
                EinstFormName = EinstFormluarAufrufName.ARTIKELKATEGORIENUPLOAD
            Case "ARTIKELKATEGORIENUPLOADSPRACHE"
                EinstFormName = EinstFormluarAufrufName.ARTIKELKATEGORIENUPLOADSPRACHE
            Case "KATEGORIENALLGEMEIN"
                EinstFormName = EinstFormluarAufrufName.ARTIKELKATEGORIENALLGEMEIN
            Case "HERSTELLERUPLOAD"
                EinstFormName = EinstFormluarAufrufName.HERSTELLERUPLOAD
            Case "HERSTELLERUPLOADSPRACHE"
                EinstFormName = EinstFormluarAufrufName.HERSTELLERUPLOADSPRACHE
            Case "VORGANGALLGEMEIN"
                EinstFormName = EinstFormluarAufrufName.VORGANGALLGEMEIN
            Case "VORGANGDOWNLOAD"
                EinstFormName = EinstFormluarAufrufName.VORGANGDOWNLOAD
            Case "VORGANGPOSITIONDOWNLOAD"
                EinstFormName = EinstFormluarAufrufName.VORGANGPOSITIONDOWNLOAD
            Case "VORGANGSTATUS"
                EinstFormName = EinstFormluarAufrufName.VORGANGSTATUS
            Case "POSITIONKORREKTUR"
                EinstFormName = EinstFormluarAufrufName.POSKORREKTUR
            Case "SONDERARTNRKORREKTUR"
                EinstFormName = EinstFormluarAufrufName.SONDERARTNRKORREKTUR
            Case "WARTESCHLANGEZUBEHOER"
                EinstFormName = EinstFormluarAufrufName.WARTETABELLE_ZUBEHÖR
            Case "WARTESCHLANGEVARIANTEN"
                EinstFormName = EinstFormluarAufrufName.WARTETABELLE_VARIANTEN
            Case Else
                EinstFormName = EinstFormluarAufrufName.NICHT_BENANNT
        End Select
        Try
            ' The panel is emptied before the new page is added, so it never holds more than the
            ' one page being shown. The previous page was already closed above.
            SplitContainer1.Panel2.Controls.Clear()
        Catch ex As Exception
        End Try
        Try

            Einstform = ObjectFinder.CreateForm(Formularname)

            ' A Form has to stop being top-level before it can be added to another control's
            ' Controls collection; otherwise WinForms throws an ArgumentException.
            Einstform.TopLevel = False
            SplitContainer1.Panel2.Controls.Add(Einstform)

            Einstform.Dock = DockStyle.Fill
            Einstform.FormBorderStyle = 0

            Einstform.AutoScroll = True
            Einstform.Show()
        Catch ex As Exception
            ' Same case-insensitive retry as in the MDI variant, adding the form to Panel2 instead
            ' of setting MdiParent.
            For Each cl As Type In alleKlassen
                If UCase(cl.BaseType.ToString) = "SYSTEM.WINDOWS.FORMS.FORM" Then
                    If cl.Name.ToUpper = Formularname.ToUpper Then
                        Formularname = cl.Name
                        Try
                            Einstform = ObjectFinder.CreateForm(Formularname)
                            Einstform.TopLevel = False
                            SplitContainer1.Panel2.Controls.Add(Einstform)

                            Einstform.Dock = DockStyle.Fill
                            Einstform.FormBorderStyle = 0
                            Einstform.AutoScroll = True
                            Einstform.Show()
                            Cursor.Current = Cursors.Default
                            Exit Sub
                        Catch ex2 As Exception
                        End Try
                    End If
                End If
            Next
            Cursor.Current = Cursors.Default
            Meldung = "Das eingebettete MDI Formular: " & Formularname & " konnte nicht geöffnet werden - stimmt die Schreibweise?" & vbNewLine & ex.Message
            Protokoll.WriteErrorEntry(Meldung)
            MessageBox.Show(Meldung)
        End Try
        Cursor.Current = Cursors.Default
    End Sub

    Private Sub Knotenmausklick2(sender As Object, e As TreeNodeMouseClickEventArgs)
        Dim TextFürSwitch As String
        ' The Tag wins when it is non-blank after trimming. Otherwise the visible Text is used.
        ' For example, Tag "SyncArtikel_Upload" becomes "SYNCARTIKEL_UPLOAD". The Tag itself is
        ' used untrimmed, so surrounding spaces in a Tag lead to Case Else.
        If StringNOTDBNull(e.Node.Tag, "").Trim <> "" Then
            TextFürSwitch = e.Node.Tag.ToString
        Else
            TextFürSwitch = e.Node.Text
        End If
        TextFürSwitch = TextFürSwitch.ToUpper
        Select Case TextFürSwitch
            Case Is = "DB_SHOPWARE MYSQL"
                Open_Form_by_Name_in_Splitcontainer("FrmEinstAllgMySQL")
            Case Is = "DB_EMAIL"
                Open_Form_by_Name_in_Splitcontainer("FrmEinstAllgMail")
            Case Is = "DB_BPFELDER"
                Open_Form_by_Name_in_Splitcontainer("FrmEinstAllgBPFelder")
            Case Is = "DB_ALLGEMEIN"
                ' EinstFormName is reset explicitly because the open call returns early, without
                ' touching EinstFormName, when this page is already hosted.
                EinstFormName = EinstFormluarAufrufName.NICHT_BENANNT
                Open_Form_by_Name_in_Splitcontainer("FrmEinstAllgAllgemein")
            Case Is = "DB_KATEGORIEN"
                EinstFormName = EinstFormluarAufrufName.NICHT_BENANNT
                Open_Form_by_Name_in_Splitcontainer("FrmKategorienverwaltung")
            Case Is = "SYNCALLGEMEIN"
                Open_Form_by_Name_in_Splitcontainer("FrmEinstSyncAllgemein")

            Case Is = "SYNCENTERPRISE"
                Open_Form_by_Name_in_Splitcontainer("FrmEinstSyncEnterprise")

            ' Group nodes only toggle their expansion and open no page.
            Case Is = "ADRESSE"
                If e.Node.IsExpanded Then
                    e.Node.Collapse()
                Else
                    e.Node.Expand()
                End If

            Case Is = "SYNCADRESSE_ALLGEMEIN"
                Open_Form_by_Name_in_Splitcontainer(Formularname:="FrmEinstSyncAdresseAllgemein")
            Case Is = "SYNCADRESSE_DOWNLOAD"
                ' FrmEinstSync serves several keys, and the split method compares its Name with
                ' the key. This guard on EinstFormName is what skips a click on the variant
                ' already showing.
                If EinstFormName = EinstFormluarAufrufName.ADRESSEDOWNLOAD Then Exit Sub
                Open_Form_by_Name_in_Splitcontainer("FrmEinstSync", "ADRESSEDOWNLOAD")

            Case Is = "SYNCADRESSE_UPLOAD"
                If EinstFormName = EinstFormluarAufrufName.ADRESSEUPLOAD Then Exit Sub
                Open_Form_by_Name_in_Splitcontainer("FrmEinstSync", "ADRESSEUPLOAD")
            Case Is = "ARTIKEL"
                If e.Node.IsExpanded Then
                    e.Node.Collapse()
                Else
                    e.Node.Expand()
                End If
            Case Is = "SYNCARTIKEL_ALLGEMEIN"
                ' ARTIKELALLGEMEIN is not in the split method's mapping, so it stores
                ' NICHT_BENANNT. On a later click, the split method's own key check decides
                ' whether to reopen.
                If EinstFormName = EinstFormluarAufrufName.ARTIKELALLGEMEIN Then Exit Sub
                Open_Form_by_Name_in_Splitcontainer("FrmEinstSyncArtikAllgemein", "ARTIKELALLGEMEIN")
            Case Is = "SYNCARTIKEL_UPLOAD"
                If EinstFormName = EinstFormluarAufrufName.ARTIKELUPLOAD Then Exit Sub
                Open_Form_by_Name_in_Splitcontainer("FrmEinstSync", "ARTIKELUPLOAD")
            Case Is = "SYNCARTIKEL_UPLOADSPRACHE"
                If EinstFormName = EinstFormluarAufrufName.ARTIKELUPLOADSPRACHE Then Exit Sub
                Open_Form_by_Name_in_Splitcontainer("FrmEinstSyncSprache", "ARTIKELUPLOADSPRACHE")
            Case Is = "SYNCARTIKEL_STAFFELPREISE"
                ' No EinstFormName guard here, so skipping depends only on the split method's
                ' comparison of the hosted Name with the key.
                Open_Form_by_Name_in_Splitcontainer("FrmEinstSyncArtikPreise", "ARTIKELSTAFFELPREISE")
            Case Is = "SYNCARTIKEL_ZUBEHÖR"
                If EinstFormName = EinstFormluarAufrufName.ARTIKELZUBEHÖR Then Exit Sub
                Open_Form_by_Name_in_Splitcontainer("FrmEinstSyncArtikZubehör", "ARTIKELZUBEHÖR")

            Case Is = "HERSTELLER"
                If e.Node.IsExpanded Then
                    e.Node.Collapse()
                Else
                    e.Node.Expand()
                End If
            Case Is = "SYNCHERSTELLER_ALLGEMEIN"
                If EinstFormName = EinstFormluarAufrufName.HERSTELLERALLGEMEIN Then Exit Sub
                Open_Form_by_Name_in_Splitcontainer("FrmEinstSyncHerstellerAllgemein", "HERSTELLERALLGEMEIN")
            Case Is = "SYNCHERSTELLER_UPLOAD"
                If EinstFormName = EinstFormluarAufrufName.HERSTELLERUPLOAD Then Exit Sub
                Open_Form_by_Name_in_Splitcontainer("FrmEinstSync", "HERSTELLERUPLOAD")
            Case Is = "SYNCHERSTELLER_UPLOADSPRACHE"
                If EinstFormName = EinstFormluarAufrufName.HERSTELLERUPLOADSPRACHE Then Exit Sub
                Open_Form_by_Name_in_Splitcontainer("FrmEinstSyncSprache", "HERSTELLERUPLOADSPRACHE")

            Case Is = "KATEGORIEN"
                If e.Node.IsExpanded Then
                    e.Node.Collapse()
                Else
                    e.Node.Expand()
                End If
            Case Is = "SYNCKATEGORIE_ALLGEMEIN"
                If EinstFormName = EinstFormluarAufrufName.ARTIKELKATEGORIENALLGEMEIN Then Exit Sub
                Open_Form_by_Name_in_Splitcontainer("FrmEinstSyncKategorienAllgemein", "KATEGORIENALLGEMEIN")
            Case Is = "SYNCKATEGORIE_EINSTELLUNGEN"
                ' Reset before opening for the same reason as the other unkeyed pages: an early
                ' return leaves EinstFormName untouched.
                EinstFormName = EinstFormluarAufrufName.NICHT_BENANNT
                Open_Form_by_Name_in_Splitcontainer(Formularname:="FrmEinstSyncKatEinstellungen")
            Case Is = "SYNCKATEGORIE_UPLOAD"
                If EinstFormName = EinstFormluarAufrufName.ARTIKELKATEGORIENUPLOAD Then Exit Sub
                Open_Form_by_Name_in_Splitcontainer("FrmEinstSync", "ARTIKELKATEGORIENUPLOAD")
            Case Is = "SYNCKATEGORIE_UPLOADSPRACHE"
                If EinstFormName = EinstFormluarAufrufName.ARTIKELKATEGORIENUPLOADSPRACHE Then Exit Sub
                Open_Form_by_Name_in_Splitcontainer("FrmEinstSyncSprache", "ARTIKELKATEGORIENUPLOADSPRACHE")
            Case Is = "VORGANG"
                If e.Node.IsExpanded Then
                    e.Node.Collapse()
                Else
                    e.Node.Expand()
                End If
            Case Is = "SYNCVORGANG_ALLGEMEIN"
                If EinstFormName = EinstFormluarAufrufName.VORGANGALLGEMEIN Then Exit Sub
                Open_Form_by_Name_in_Splitcontainer(Formularname:="FrmEinstSyncVorgangAllgemein", EinstFormularname:="VORGANGALLGEMEIN")
            Case Is = "SYNCVORGANG_DOKUPLOAD"
                If EinstFormName = EinstFormluarAufrufName.VORGANGDOKUPLOAD Then Exit Sub
                Open_Form_by_Name_in_Splitcontainer(Formularname:="FrmEinstSyncVorgangDokUpload", EinstFormularname:="VORGANGDOKUPLOAD")
            Case Is = "SYNCVORGANG_VORGANG"
                If EinstFormName = EinstFormluarAufrufName.VORGANGDOWNLOAD Then Exit Sub
                Open_Form_by_Name_in_Splitcontainer("FrmEinstSync", EinstFormularname:="VORGANGDOWNLOAD")

            Case Is = "SYNCVORGANG_VORGANGPOSITION"
                If EinstFormName = EinstFormluarAufrufName.VORGANGPOSITIONDOWNLOAD Then Exit Sub
                Open_Form_by_Name_in_Splitcontainer("FrmEinstSync", EinstFormularname:="VORGANGPOSITIONDOWNLOAD")
            Case Is = "SYNCVORGANG_SONDERARTNR"
                Open_Form_by_Name_in_Splitcontainer(Formularname:="FrmEinstSyncVorgangSonderArtNr")
            Case Is = "SYNCVORGANG_STATUS"
                If EinstFormName = EinstFormluarAufrufName.VORGANGSTATUS Then Exit Sub
                Open_Form_by_Name_in_Splitcontainer(Formularname:="FrmEinstSyncVorgangStatus", EinstFormularname:="VORGANGSTATUS")

            Case Is = "REORG_ZEITEN"
                EinstFormName = EinstFormluarAufrufName.NICHT_BENANNT
                Open_Form_by_Name_in_Splitcontainer(Formularname:="FrmEinstReorgZeiten")

            Case Is = "REORG_ALLGEMEIN"
                EinstFormName = EinstFormluarAufrufName.NICHT_BENANNT
                Open_Form_by_Name_in_Splitcontainer(Formularname:="FrmEinstReorgAllgemein")

            Case Is = "REORG_BPSPEEDTEST"
                EinstFormName = EinstFormluarAufrufName.NICHT_BENANNT
                Open_Form_by_Name_in_Splitcontainer(Formularname:="FrmEinstReorgBPSpeedtest")
            Case Is = "REORG_BPTABELLEN"
                EinstFormName = EinstFormluarAufrufName.NICHT_BENANNT
                Open_Form_by_Name_in_Splitcontainer(Formularname:="FrmEinstReorgBPTabellen")
            Case Is = "REORG_FBSQL"
                EinstFormName = EinstFormluarAufrufName.NICHT_BENANNT
                Open_Form_by_Name_in_Splitcontainer(Formularname:="FrmEinstReorgFBSql")
                ' The colour reflects the flag at the moment the page is opened. Unlocking later
                ' does not recolour a page that is already showing until its node is clicked
                ' again.
                If SQLFreischaltung Then
                    CType(Einstform, FrmEinstReorgFBSql).PanelSQLFreischaltung.BackColor = Color.LightGreen
                Else
                    CType(Einstform, FrmEinstReorgFBSql).PanelSQLFreischaltung.BackColor = Color.LightPink
                End If
            ' Both queue nodes open the same page.
            Case Is = "REORG_MEDIAQUEUE", "REORG_FTPQUEUE"
                EinstFormName = EinstFormluarAufrufName.NICHT_BENANNT
                Open_Form_by_Name_in_Splitcontainer(Formularname:="FrmEinstReorgFTPBPQueue")
            Case Is = "REORG_ZUBEHOER"
                ' The split method maps WARTESCHLANGEZUBEHOER to the same enum value when it opens
                ' the page, so the value set here also stands when the call returns early.
                EinstFormName = EinstFormluarAufrufName.WARTETABELLE_ZUBEHÖR
                Open_Form_by_Name_in_Splitcontainer(Formularname:="FrmEinstReorgWartetabelle", EinstFormularname:="WARTESCHLANGEZUBEHOER")
            Case Is = "REORG_STATUS"
                EinstFormName = EinstFormluarAufrufName.NICHT_BENANNT
                ' REORGSTATUS is not in the mapping, so the split method also leaves NICHT_BENANNT
                ' when it opens the page.
                Open_Form_by_Name_in_Splitcontainer(Formularname:="FrmEinstReorgStatus", EinstFormularname:="REORGSTATUS")
            Case Is = "REORG_VARIANTEN"
                EinstFormName = EinstFormluarAufrufName.WARTETABELLE_VARIANTEN
                Open_Form_by_Name_in_Splitcontainer(Formularname:="FrmEinstReorgWartetabelle", EinstFormularname:="WARTESCHLANGEVARIANTEN")
            Case Is = "REORG_MYSQL"
                EinstFormName = EinstFormluarAufrufName.NICHT_BENANNT
                Open_Form_by_Name_in_Splitcontainer(Formularname:="FrmEinstReorgMySql")
                If SQLFreischaltung Then
                    CType(Einstform, FrmEinstReorgMySql).PanelSQLFreischaltung.BackColor = Color.LightGreen
                Else
                    CType(Einstform, FrmEinstReorgMySql).PanelSQLFreischaltung.BackColor = Color.LightPink
                End If

            Case Is = "REORG_MYSQLSPEEDTEST"
                EinstFormName = EinstFormluarAufrufName.NICHT_BENANNT
                Open_Form_by_Name_in_Splitcontainer(Formularname:="FrmEinstReorgMySQLSpeedtest")
            Case Is = "REORG_POSKORREKTUR"
                EinstFormName = EinstFormluarAufrufName.POSKORREKTUR
                ' Both correction entries use one form class and differ only by key, which the
                ' split method turns into POSKORREKTUR or SONDERARTNRKORREKTUR.
                Open_Form_by_Name_in_Splitcontainer("FrmEinstReorgCS_SC6Korrektur", "POSITIONKORREKTUR")
            Case Is = "REORG_SONDERARTNRKORREKTUR"
                EinstFormName = EinstFormluarAufrufName.SONDERARTNRKORREKTUR
                Open_Form_by_Name_in_Splitcontainer("FrmEinstReorgCS_SC6Korrektur", "SONDERARTNRKORREKTUR")
            Case Is = "REORG_TESTS"
                EinstFormName = EinstFormluarAufrufName.NICHT_BENANNT
                Open_Form_by_Name_in_Splitcontainer(Formularname:="FrmEinstReorgTests", EinstFormularname:="TESTS")
            Case Else
                ' An unrecognised Tag or Text clears EinstFormName and only shows a
                ' not-available-yet message.
                EinstFormName = EinstFormluarAufrufName.NICHT_BENANNT
                MessageBox.Show("Geht noch nicht!")
        End Select
    End Sub
    Private Sub PBoxCS_DoubleClick(sender As Object, e As EventArgs) Handles PBoxCS.DoubleClick
        ' The label text is set on the default instance before the dialog is shown.
        FrmPasswordInputBox.lblKennwortVorgabe.Text = "****"
        If FrmPasswordInputBox.ShowDialog() = Windows.Forms.DialogResult.OK Then
            SQLFreischaltung = True
        End If
        ' Disposing the default instance means the next double-click works with a freshly created
        ' dialog.
        FrmPasswordInputBox.Dispose()
    End Sub

    Private Sub FrmEinstAllgemein_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        ' The menu check mirrors the current log level when the window appears. Only Jede_Menge
        ' counts as maximum logging.
        If Protokoll_Protokollierstufe = DebugLvl.Jede_Menge Then
            ToolStripMenuItemMaximaleProtokollierung.Checked = True
        Else
            ToolStripMenuItemMaximaleProtokollierung.Checked = False
        End If
        Dim TV As TreeView
        Dim ANodesOL As TreeNode()


        ' The tests entry is removed whenever IsIde returns False. This runs after Load has
        ' already opened the first page.
        If IsIde() = False Then
            ANodesOL = TVWartung.Nodes.Find("TVReorg_Tests", True)
            If ANodesOL.Length > 0 Then ANodesOL(0).Remove()
        End If
        TV = TVDatenbankzugriff
        ' Find also searches nested nodes. Each found node is removed from its own parent, so child
        ' entries such as the upload nodes are removed too. The
        ' name strings must match the node names set in the designer; a mismatch simply leaves the
        ' entry visible.
        ANodesOL = TV.Nodes.Find("TVDatenbankzugriff_Kategorien", True)
        If ANodesOL.Length > 0 Then ANodesOL(0).Remove()
        ' Both operands are evaluated. The address upload node is removed only when neither the
        ' enterprise edition nor the module flag is set. For example, EnterpriseEdition False with
        ' ModulAdressupload True keeps the node.
        If CSProgrammLizenz.EnterpriseEdition = False And CSProgrammLizenz.ModulAdressupload = False Then
            TV = TVSync
            ANodesOL = TV.Nodes.Find("TVSync_Adresse_UPLOAD", True)
            If ANodesOL.Length > 0 Then ANodesOL(0).Remove()
        End If
        If CSProgrammLizenz.EnterpriseEdition = False And CSProgrammLizenz.ModulVorgangPDFupload = False Then
            TV = TVSync
            ANodesOL = TV.Nodes.Find("TVSync_VORGANG_DOKUPLOAD2", True)
            If ANodesOL.Length > 0 Then ANodesOL(0).Remove()
        End If

        ' The enterprise settings node is removed whenever the licence is not an enterprise
        ' edition, regardless of module flags.
        If CSProgrammLizenz.EnterpriseEdition = False Then
            TV = TVSync
            ANodesOL = TV.Nodes.Find("TVSync_Enterprise2", True)
            If ANodesOL.Length > 0 Then ANodesOL(0).Remove()
        End If

        ' The title carries the current client so it is clear which client's settings are being
        ' edited.
        Me.Text = "Konfigurationseinstellungen - ShopConnectFlex für Shopware 6 - Mandant: " & BPAktuellerMandant
    End Sub

    Private Sub Navigator_GroupClick(sender As Object, e As PureComponents.ActionSet.Navigators.GroupEventArgs) Handles Navigator.GroupClick
        ' This reads the group that is expanded after the click and opens that group's default
        ' page. Groups with other titles do nothing.
        Select Case Navigator.ExpandedGroup.Text.ToUpper
            Case "SYNCHRONISATION"
                Open_Form_by_Name_in_Splitcontainer("FrmEinstSyncAllgemein")
                ' Setting SelectedNode raises AfterSelect, which highlights the first node; it
                ' does not raise NodeMouseClick, so Knotenmausklick2 does not run. Nodes(0)
                ' requires the tree to have at least one root node.
                TVSync.SelectedNode = TVSync.Nodes(0)
            Case "DATENBANKZUGRIFF"
                Open_Form_by_Name_in_Splitcontainer("FrmEinstAllgMySQL")
                TVDatenbankzugriff.SelectedNode = TVDatenbankzugriff.Nodes(0)
            Case "WARTUNG"
                Open_Form_by_Name_in_Splitcontainer("FrmEinstReorgZeiten")
                TVWartung.SelectedNode = TVWartung.Nodes(0)
                ' Focus is moved only for the maintenance tree.
                TVWartung.Focus()
        End Select

    End Sub

    Private Sub ToolStripMenuItemSchliessen_Click(sender As Object, e As EventArgs) Handles ToolStripMenuItemSchliessen.Click
        Me.Close()
    End Sub

    Private Sub ToolStripMenuItemHilfedateiAufrufen_Click(sender As Object, e As EventArgs) Handles ToolStripMenuItemHilfedateiAufrufen.Click
        PDFdatei_Aufrufen(Application.StartupPath & "\ShopConnectFlex6 Anleitung.pdf")
    End Sub

    Private Sub ToolStripMenuItemProtokollordnerÖffnen_Click(sender As Object, e As EventArgs) Handles ToolStripMenuItemProtokollordnerÖffnen.Click
        Protokollordneröffnen()
    End Sub

    Private Sub ToolStripMenuItemMaximaleProtokollierung_Click(sender As Object, e As EventArgs) Handles ToolStripMenuItemMaximaleProtokollierung.Click
        ' Checked is read after the click. Unchecking always drops the level to Fehler, whatever
        ' level was set before the window opened.
        If ToolStripMenuItemMaximaleProtokollierung.Checked Then
            Protokoll_Protokollierstufe = DebugLvl.Jede_Menge
        Else
            Protokoll_Protokollierstufe = DebugLvl.Fehler
        End If
    End Sub

    Private Sub TVSync_AfterSelect(sender As Object, e As TreeViewEventArgs) Handles TVSync.AfterSelect
        ' In a single-line If, both statements after the colon belong to Then, so the old node is
        ' repainted only when one exists. The node goes back to the default text colour and the
        ' tree's background.
        If Not (IsNothing(SelektierterTNSync)) Then SelektierterTNSync.ForeColor = SystemColors.ControlText : SelektierterTNSync.BackColor = Me.TVSync.BackColor
        ' Colours set on a node stay when the tree loses focus, so the current entry stays marked
        ' while the user works in the hosted page. Each colour assignment is wrapped separately,
        ' so a failure on one still lets the other run.
        If Not (IsNothing(Me.TVSync.SelectedNode)) Then
            SelektierterTNSync = Me.TVSync.SelectedNode
            Try
                SelektierterTNSync.ForeColor = SystemColors.HighlightText
            Catch ex As Exception
            End Try
            Try
                SelektierterTNSync.BackColor = SystemColors.Highlight
            Catch ex As Exception
            End Try
        End If

    End Sub

    Private Sub TVWartung_AfterSelect(sender As Object, e As TreeViewEventArgs) Handles TVWartung.AfterSelect
        ' Same repaint as in TVSync_AfterSelect, applied to the maintenance tree with its own
        ' remembered node.
        If Not (IsNothing(SelektierterTNWartung)) Then SelektierterTNWartung.ForeColor = SystemColors.ControlText : SelektierterTNWartung.BackColor = Me.TVWartung.BackColor
        If Not (IsNothing(Me.TVWartung.SelectedNode)) Then
            SelektierterTNWartung = Me.TVWartung.SelectedNode
            Try
                SelektierterTNWartung.ForeColor = SystemColors.HighlightText
            Catch ex As Exception
            End Try
            Try
                SelektierterTNWartung.BackColor = SystemColors.Highlight
            Catch ex As Exception
            End Try
        End If

    End Sub

    Private Sub TVDatenbankzugriff_AfterSelect(sender As Object, e As TreeViewEventArgs) Handles TVDatenbankzugriff.AfterSelect
        ' Same repaint as in TVSync_AfterSelect, applied to the database tree with its own
        ' remembered node.
        If Not (IsNothing(SelektierterTNDB)) Then SelektierterTNDB.ForeColor = SystemColors.ControlText : SelektierterTNDB.BackColor = Me.TVDatenbankzugriff.BackColor
        If Not (IsNothing(Me.TVDatenbankzugriff.SelectedNode)) Then
            SelektierterTNDB = Me.TVDatenbankzugriff.SelectedNode
            Try
                SelektierterTNDB.ForeColor = SystemColors.HighlightText
            Catch ex As Exception
            End Try
            Try
                SelektierterTNDB.BackColor = SystemColors.Highlight
            Catch ex As Exception
            End Try
        End If
    End Sub

End Class
