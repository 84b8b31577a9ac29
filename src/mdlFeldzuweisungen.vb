Imports combit.ListLabel19
Imports FirebirdSql.Data.FirebirdClient

''' <summary>
''' Formularfelder speichern und laden, und was die Feldzuweisungs-Formulare gemeinsam nutzen.
''' </summary>
Public Module mdlFeldzuweisungen

    ''' <summary>Das zuletzt gewählte Zielfeld des Formeleditors.</summary>
    Public Formular_FX_LetztesZielFeld As String = ""
    ''' <summary>True, wenn das gerade bearbeitete Feld ein Pflichtfeld ist.</summary>
    Public Feldzuweisung_Ist_Pflichtfeld As Boolean = False

    ''' <summary>Alle Controls des Formulars, auch die in Containern, als Liste.</summary>
    Public Function AllControls(ByVal Formular As Control) As ArrayList
        Dim Liste As New ArrayList
        For Each Ctl As Control In Formular.Controls
            Liste.Add(Ctl)
            Liste.AddRange(AllControls(Ctl))
        Next
        Return Liste
    End Function

    Public Function PureAllControls(ByVal Formular As Control) As ArrayList
        Return AllControls(Formular)
    End Function

    ''' <summary>
    ''' Der Parametername eines Formularfeldes: der Name ohne Vorsilbe Txt/Chk/Combo/Nud/Dtp/Rad in
    ''' Großbuchstaben (TxtMySQLPassword gibt MYSQLPASSWORD); "" für andere Controls. Eine ComboX,
    ''' die nur für die TxtX des Formulars auswählt, hat keinen eigenen Parameter: den Wert hält TxtX.
    ''' </summary>
    Private Function Parametername(ByVal Ctl As Control, ByVal Formular As Control) As String
        For Each Vorsilbe As String In {"Combo", "Txt", "Chk", "Nud", "Dtp", "Rad"}
            If Ctl.Name.StartsWith(Vorsilbe, StringComparison.OrdinalIgnoreCase) AndAlso Ctl.Name.Length > Vorsilbe.Length Then
                Dim Name As String = Ctl.Name.Substring(Vorsilbe.Length)
                If TypeOf Ctl Is ComboBox AndAlso Formular.Controls.Find("Txt" & Name, True).Length > 0 Then Return ""
                Return Name.ToUpper
            End If
        Next
        Return ""
    End Function

    Private Function IstKennwortfeld(ByVal Ctl As Control) As Boolean
        Dim Box As TextBox = TryCast(Ctl, TextBox)
        Return Box IsNot Nothing AndAlso (Box.UseSystemPasswordChar OrElse Box.PasswordChar <> vbNullChar)
    End Function

    ''' <summary>Speichert jedes Formularfeld unter seinem Parameternamen in der Tabelle.</summary>
    Public Sub Pure_Formularfelder_Schreiben(ByVal Formular As Control, ByVal Tabellenname As String, ByVal FBTrans As FbTransaction, ByVal Controls As ArrayList)
        If Controls Is Nothing Then Controls = AllControls(Formular)
        For Each Ctl As Control In Controls
            Dim Name As String = Parametername(Ctl, Formular)
            If Name = "" Then Continue For
            If TypeOf Ctl Is CheckBox Then
                FBSetProgrammParameter(Name, FBProgramParameterType.BOOLEAN, CType(Ctl, CheckBox).Checked, Tabellenname, FBTrans)
            ElseIf TypeOf Ctl Is RadioButton Then
                FBSetProgrammParameter(Name, FBProgramParameterType.BOOLEAN, CType(Ctl, RadioButton).Checked, Tabellenname, FBTrans)
            ElseIf TypeOf Ctl Is NumericUpDown Then
                FBSetProgrammParameter(Name, FBProgramParameterType.DOUBLE, CType(Ctl, NumericUpDown).Value, Tabellenname, FBTrans)
            ElseIf TypeOf Ctl Is DateTimePicker Then
                FBSetProgrammParameter(Name, FBProgramParameterType.DATE, CType(Ctl, DateTimePicker).Value, Tabellenname, FBTrans)
            ElseIf TypeOf Ctl Is TextBox OrElse TypeOf Ctl Is ComboBox Then
                FBSetProgrammParameter(Name, If(IstKennwortfeld(Ctl), FBProgramParameterType.PASSWORD, FBProgramParameterType.STRING), Ctl.Text, Tabellenname, FBTrans)
            End If
        Next
        FBHashProgrammParameter.Clear()
    End Sub

    ''' <summary>Lädt jedes Formularfeld aus der Tabelle; ein leerer Text lässt die Vorgabe des Formulars stehen.</summary>
    Public Sub Pure_Formularfelder_Laden(ByVal Formular As Control, ByVal Tabellenname As String, ByVal FBTrans As FbTransaction, ByVal Controls As ArrayList)
        If Controls Is Nothing Then Controls = AllControls(Formular)
        For Each Ctl As Control In Controls
            Dim Name As String = Parametername(Ctl, Formular)
            If Name = "" Then Continue For
            Try
                If TypeOf Ctl Is CheckBox Then
                    CType(Ctl, CheckBox).Checked = CBool(FBGetProgrammParameter(Name, FBProgramParameterType.BOOLEAN, Tabellenname, FBTrans))
                ElseIf TypeOf Ctl Is RadioButton Then
                    CType(Ctl, RadioButton).Checked = CBool(FBGetProgrammParameter(Name, FBProgramParameterType.BOOLEAN, Tabellenname, FBTrans))
                ElseIf TypeOf Ctl Is NumericUpDown Then
                    With CType(Ctl, NumericUpDown)
                        .Value = Math.Min(.Maximum, Math.Max(.Minimum, CDec(FBGetProgrammParameter(Name, FBProgramParameterType.DOUBLE, Tabellenname, FBTrans))))
                    End With
                ElseIf TypeOf Ctl Is DateTimePicker Then
                    CType(Ctl, DateTimePicker).Value = CDate(FBGetProgrammParameter(Name, FBProgramParameterType.DATE, Tabellenname, FBTrans))
                ElseIf TypeOf Ctl Is TextBox OrElse TypeOf Ctl Is ComboBox Then
                    Dim Text As String = CStr(FBGetProgrammParameter(Name, If(IstKennwortfeld(Ctl), FBProgramParameterType.PASSWORD, FBProgramParameterType.STRING), Tabellenname, FBTrans))
                    If Text <> "" Then Ctl.Text = Text
                End If
            Catch ex As Exception
                Protokoll.WriteErrorEntry("Pure_Formularfelder_Laden " & Formular.Name & "." & Ctl.Name & ": " & ex.Message)
            End Try
        Next
    End Sub

#Region "Feldzuweisungs-Formulare"

    ' Das Formular, dessen Controls GetAlleFormularControls zuletzt verzeichnet hat; die Formular_…
    ' Helfer ohne Formular-Argument arbeiten darauf.
    Private Formular_Aktuell As Form
    Private Formular_Controls As New ArrayList

    ''' <summary>Das Control mit diesem Namen im Formular (auch in Containern), sonst Nothing.</summary>
    Private Function FormularFeld(ByVal Formular As Control, ByVal Name As String) As Object
        Dim Treffer As Control() = Formular.Controls.Find(Name, True)
        If Treffer.Length = 0 Then Return Nothing
        Return Treffer(0)
    End Function

    Private Function FormularVon(ByVal sender As Object) As Form
        If TypeOf sender Is Control Then Return CType(sender, Control).FindForm()
        Return Formular_Aktuell
    End Function

    ''' <summary>Die Controls mit Tag "INDIREKT": sie werden über die Zeile der Feldzuweisung gespeichert.</summary>
    Private Function IstIndirekt(ByVal Ctl As Control) As Boolean
        Return StringNOTDBNull(Ctl.Tag, "").ToUpper = "INDIREKT"
    End Function

    ''' <summary>Verzeichnet alle Controls des Feldzuweisungs-Formulars für die übrigen Formular_… Helfer.</summary>
    Public Sub GetAlleFormularControls(ByVal Formular As Form)
        Formular_Aktuell = Formular
        Formular_Controls = AllControls(Formular)
    End Sub

    ''' <summary>Außerhalb der IDE werden die internen Angaben der Zeile (ID, Tabelle, Typ, …) ausgeblendet.</summary>
    Public Sub Formular_DontShowIDEInformation(ByVal Formular As Form)
        If IsIde() Then Exit Sub
        For Each Name As String In {"LblID", "LblZielTabelle", "LblFeldTyp", "LblPossibleValues", "LblFeldbeschreibung"}
            FormularFeld(Formular, Name).Visible = False
        Next
    End Sub

    ''' <summary>
    ''' Während der Vorschaudatensatz geladen wird (False), erscheinen Zuweisung und Vorschau in grauer
    ''' Schrift; mit True wieder in der normalen Farbe.
    ''' </summary>
    Public Sub Formular_Felddarstellung(ByVal Darstellen As Boolean)
        For Each Ctl As Control In Formular_Controls
            If IstIndirekt(Ctl) OrElse Ctl.Name = "LblVorschau" Then
                Ctl.ForeColor = If(Darstellen, Color.Empty, SystemColors.GrayText)
            End If
        Next
        Formular_Aktuell.Refresh()
    End Sub

    ''' <summary>
    ''' Ein gesperrtes Feld (ChkGesperrt) lässt keine andere Zuweisung zu: die Eingaben der Zeile, die
    ''' Vorgabe und der Formeleditor werden gesperrt und der Sperrhinweis gezeigt.
    ''' </summary>
    Public Sub Formular_CheckGesperrt()
        Dim Gesperrt As Boolean = CBool(FormularFeld(Formular_Aktuell, "ChkGesperrt").Checked)
        For Each Ctl As Control In Formular_Controls
            If IstIndirekt(Ctl) Then Ctl.Enabled = Not Gesperrt
        Next
        FormularFeld(Formular_Aktuell, "CmdVorgabe").Enabled = Not Gesperrt
        ' Freigegeben wird der Formeleditor von der Vorschau, die auch den Vorschaudatensatz prüft.
        If Gesperrt Then FormularFeld(Formular_Aktuell, "CmdLL_FX").Enabled = False
        FormularFeld(Formular_Aktuell, "ChkGesperrt").Visible = Gesperrt
    End Sub

    ''' <summary>
    ''' Spaltenname (groß) → Spaltenindex der Tabelle, an die das Raster gebunden wird; ohne Tabelle
    ''' die Tabelle Tabellenname (leer: FELDZUWEISUNGEN) aus FBDataset. Das Raster zeigt die Spalten mit
    ''' ihrer Überschrift (VORGABE als "Vorgabe"), nach der Strg+C, Strg+S die Vorgabespalte sucht.
    ''' </summary>
    Public Function Formular_DGVFuellen(ByVal Tabelle As DataTable, ByVal Tabellenname As String) As Hashtable
        Dim Spaltenindex As New Hashtable
        If Tabelle Is Nothing Then Tabelle = FBDataset.Tables(If(Tabellenname = "", "FELDZUWEISUNGEN", Tabellenname))
        For Each Spalte As DataColumn In Tabelle.Columns
            Spaltenindex(Spalte.ColumnName.ToUpper) = Spalte.Ordinal
            Spalte.Caption = StrConv(Spalte.ColumnName, VbStrConv.ProperCase)
        Next
        Return Spaltenindex
    End Function

    ''' <summary>
    ''' Wählt die erste Zeile des Rasters DGVFelder und lädt sie in die Eingaben des Formulars; False,
    ''' wenn das Raster leer ist.
    ''' </summary>
    Public Function Formular_DGVShowFirstRow(ByVal HashSpaltenindex As Hashtable) As Boolean
        Dim Raster As Object = FormularFeld(Formular_Aktuell, "DGVFelder")
        If Raster.Rows.Count = 0 Then Return False
        Dim Zelle As Object = Raster.Rows(0).Cells(CInt(HashSpaltenindex("FELDNAME")))
        Zelle.Selected = True
        Formular_FX_LetztesZielFeld = ""
        CallByName(Formular_Aktuell, "DGVTabellenfelderClick", CallType.Method, New PureComponents.EntrySet.Lists.LightGrid.CellClickEventArgs(Zelle))
        Return True
    End Function

    ''' <summary>Strg+A markiert alles; F2 öffnet den Text in der Feldlupe und übernimmt ihn bei OK.</summary>
    Public Sub Formular_Lupe(ByVal sender As Object, ByVal e As KeyEventArgs)
        If e.Control And e.KeyCode = Keys.A Then sender.SelectAll()
        If e.KeyCode = Keys.F2 Then
            Using Lupe As New FrmFeldlupe
                Lupe.txtFeld.Text = sender.Text
                If Lupe.ShowDialog() = DialogResult.OK Then sender.Text = Lupe.txtFeld.Text
            End Using
        End If
    End Sub

    ''' <summary>Öffnet den Formeleditor für die Zuweisung der gewählten Zeile und übernimmt die Formel bei OK.</summary>
    Public Sub Formular_LL_FX_Click(ByVal Formular As Form, ByVal Titel As String)
        If FormularFeld(Formular, "ChkGesperrt").Checked Then
            MessageBox.Show("Gesperrt!")
            Exit Sub
        End If
        Dim TxtFeldzuweisung As Object = FormularFeld(Formular, "TxtFeldzuweisung")
        Dim Formel As String = TxtFeldzuweisung.Text
        Dim Feldtyp As LlFieldType
        Try
            Feldtyp = LL_GET_Feldtyp(FormularFeld(Formular, "LblFeldTyp").Text)
        Catch ex As Exception
            Feldtyp = LlFieldType.Text
        End Try
        If Titel = "" Then Titel = "Feldzuweisung: " & FormularFeld(Formular, "LblFeldname").Text
        Try
            If LL.Core.LlDlgEditLine(Formular.Handle, Formel, Feldtyp, Titel, True) = 0 Then TxtFeldzuweisung.Text = Formel
        Catch ex As Exception
            Protokoll.WriteErrorEntry("Formular_LL_FX_Click: " & ex.Message)
        End Try
    End Sub

    ''' <summary>Zeigt die Vorgabe-Zuweisung der Zeile (TxtVorgabe) mit den Knöpfen Übernehmen und Schließen.</summary>
    Public Sub Formular_VorgabeClick(ByVal Formular As Form)
        For Each Name As String In {"TxtVorgabe", "CmdVorgabeUebernehmen", "CmdVorgabeClose"}
            FormularFeld(Formular, Name).Visible = True
            FormularFeld(Formular, Name).BringToFront()
        Next
        FormularFeld(Formular, "TxtVorgabe").Focus()
    End Sub

    ''' <summary>Blendet die Vorgabe wieder aus und löst die Knöpfe, die CmdVorgabe_Click verbunden hat.</summary>
    Public Sub Formular_cmdVorgabeClose_Click(ByVal sender As Object, ByVal e As EventArgs)
        Dim Formular As Form = FormularVon(sender)
        For Each Name As String In {"TxtVorgabe", "CmdVorgabeUebernehmen", "CmdVorgabeClose"}
            FormularFeld(Formular, Name).Visible = False
        Next
        RemoveHandler CType(FormularFeld(Formular, "CmdVorgabeUebernehmen"), Button).Click, AddressOf Formular_CMDVorgabeUebernehmen_click
        RemoveHandler CType(FormularFeld(Formular, "CmdVorgabeClose"), Button).Click, AddressOf Formular_cmdVorgabeClose_Click
    End Sub

    ''' <summary>
    ''' Übernimmt die Vorgabe als Zuweisung; die Vorgabe &lt;MAGICBUTTON&gt; lässt den Magic-Knopf die
    ''' Zuweisung vorschlagen.
    ''' </summary>
    Public Sub Formular_CMDVorgabeUebernehmen_click(ByVal sender As Object, ByVal e As EventArgs)
        Dim Formular As Form = FormularVon(sender)
        Dim Vorgabe As String = FormularFeld(Formular, "TxtVorgabe").Text
        Formular_cmdVorgabeClose_Click(sender, e)
        Dim CmdMagic As Object = FormularFeld(Formular, "CmdMagic")
        If Vorgabe.Trim = "<MAGICBUTTON>" AndAlso CmdMagic IsNot Nothing Then
            CmdMagic.PerformClick()
        Else
            FormularFeld(Formular, "TxtFeldzuweisung").Text = Vorgabe
        End If
    End Sub

#End Region

    ''' <summary>
    ''' Die Variablen (TABELLE.FELD, groß geschrieben), die die Zuweisungen der Zieltabellen brauchen:
    ''' nur die Felder Feldnamen (Nothing: alle), nur Quelltabelle und Sprache, wenn angegeben, mit
    ''' NurAktive nur aktive, sichtbare Zuweisungen; dazu die Zusatzvariablen.
    ''' </summary>
    Public Function GetBenötigteZuweisungsVariablen(ByVal Zieltabellen As HashSet(Of String), ByVal Feldnamen As HashSet(Of String), ByVal Quelltabelle As String,
                                                    ByVal Sprache As String, ByVal NurAktive As Boolean, ByVal Zusatzvariablen As HashSet(Of String)) As HashSet(Of String)
        Dim Variablen As New HashSet(Of String)
        Dim SQL As String = "Select Zieltabelle, Feldname, Feldzuweisung from Feldzuweisungen where char_length(Feldzuweisung)>0"
        If Quelltabelle <> "" Then SQL &= " and upper(Quelltabelle)=@Quelltabelle"
        If Sprache <> "" Then SQL &= " and Sprache=@Sprache"
        If NurAktive Then SQL &= " and upper(coalesce(Inaktiv,'False'))<>'TRUE' and coalesce(invisible,0)=0"
        Try
            Using Befehl As New FbCommand(SQL, FB_Tabellen)
                If Quelltabelle <> "" Then Befehl.Parameters.AddWithValue("@Quelltabelle", Quelltabelle.ToUpper)
                If Sprache <> "" Then Befehl.Parameters.AddWithValue("@Sprache", Sprache)
                Using Leser As FbDataReader = Befehl.ExecuteReader()
                    While Leser.Read()
                        If Not Zieltabellen.Contains(Convert.ToString(Leser("ZIELTABELLE")), StringComparer.OrdinalIgnoreCase) Then Continue While
                        If Feldnamen IsNot Nothing AndAlso Not Feldnamen.Contains(Convert.ToString(Leser("FELDNAME")), StringComparer.OrdinalIgnoreCase) Then Continue While
                        For Each Bezeichner As String In LL_Get_UsedIdentifierslist(Convert.ToString(Leser("FELDZUWEISUNG"))).Split(","c)
                            If Bezeichner.Trim <> "" Then Variablen.Add(Bezeichner.Trim.ToUpper)
                        Next
                    End While
                End Using
            End Using
        Catch ex As Exception
            Protokoll.WriteErrorEntry("GetBenötigteZuweisungsVariablen: " & ex.Message)
        End Try
        If Zusatzvariablen IsNot Nothing Then
            For Each Bezeichner As String In Zusatzvariablen
                If Bezeichner.Trim <> "" Then Variablen.Add(Bezeichner.Trim.ToUpper)
            Next
        End If
        Return Variablen
    End Function

End Module
