Imports combit.ListLabel19

''' <summary>
''' The ERP's fields in the formula engine: LL_GetVariables_From_BP offers the current record of a
''' table as variables PRÄFIX.FELD, LL_GetFXValue works out a field assignment's formula for the
''' target field's type.
''' </summary>
Public Module mdlBP_LL_Felder

    Public Structure LL_FXWertStruct
        Public Feldname As String
        Public FeldTyp As String
        Public Feldlänge As Integer
        Public FXFormel As String
        Public FXWert As Object
        Public Meldung As String
        Public Fehler_erhalten As Boolean
        Public AddFeldTyp2Feldname As Boolean
        Public Zieltabelle As String
        Public Zieldataset As BpNT.AutoDataSet
        Public Zielobjekt As Object
    End Structure

    Public LL_FXWert As LL_FXWertStruct

    ''' <summary>Evaluates FXFormel and turns the result into FeldTyp (cut to Feldlänge for text); AddFeldTyp2Feldname puts the type prefix before Feldname; an error sets Fehler_erhalten and Meldung.</summary>
    Public Function LL_GetFXValue(Wert As LL_FXWertStruct) As LL_FXWertStruct
        Try
            Dim Ergebnis As Object = LL.EvaluateExpression(Wert.FXFormel, True)
            Select Case StringNOTDBNull(Wert.FeldTyp, "").ToUpper
                Case "BOOLEAN" : Ergebnis = CBool(Ergebnis)
                Case "INTEGER" : Ergebnis = CLng(Ergebnis)
                Case "DOUBLE" : Ergebnis = CDbl(Ergebnis)
                Case "DATE", "DATETIME" : Ergebnis = CDate(Ergebnis)
                Case Else
                    Ergebnis = StringNOTDBNull(Ergebnis, "")
                    If Wert.Feldlänge > 0 AndAlso CStr(Ergebnis).Length > Wert.Feldlänge Then Ergebnis = CStr(Ergebnis).Substring(0, Wert.Feldlänge)
            End Select
            Wert.FXWert = Ergebnis
            If Wert.AddFeldTyp2Feldname Then Wert.Feldname = LL_FeldTypPräfix(Wert.FeldTyp) & Wert.Feldname
        Catch ex As Exception
            Wert.Fehler_erhalten = True
            Wert.Meldung = "Feld " & Wert.Feldname & " (" & Wert.Zieltabelle & "): Formel " & Wert.FXFormel & " - " & ex.Message
        End Try
        Return Wert
    End Function

    ''' <summary>The type prefix the shop fields' readers dispatch on (b_, i_, z_, d_, s_; see Shopware6_JsonObjectZusammenstellen).</summary>
    Private Function LL_FeldTypPräfix(FeldTyp As String) As String
        Select Case StringNOTDBNull(FeldTyp, "").ToUpper
            Case "BOOLEAN" : Return "b_"
            Case "INTEGER" : Return "i_"
            Case "DOUBLE" : Return "z_"
            Case "DATE", "DATETIME", "TIMESTAMP" : Return "d_"
        End Select
        Return "s_"
    End Function

    ''' <summary>The dataset behind a table name of the field assignments (LAGER1, MANDANT_ARTAP2, … share one dataset).</summary>
    Private Function LL_BPDataset(Tabelle As String) As BpNT.AutoDataSet
        Dim T = Tabelle.ToUpper
        If T.StartsWith("LAGER") Then Return BPLager
        If T.Contains("MANDANT_ARTAP") Then Return BPMandant_ArtAP
        Select Case T
            Case "ARTIKEL" : Return BPArtikel
            Case "ADRESSEN" : Return BPAdressen
            Case "ANSCHRIFTEN" : Return BPAnschriften
            Case "ANSCHRIFTEN2" : Return BPAnschriften2
            Case "ANSPRECHPARTNER" : Return BPAnsprechpartner
            Case "ARTIKELKATEGORIEN" : Return BPArtikelKategorien
            Case "ARTIKELLIEFERANTEN" : Return BPArtikelLieferanten
            Case "ARTIKELZUSAETZE" : Return BPArtikelZusaetze
            Case "WARENGRUPPEN" : Return BPWarengruppen
            Case "DOKUMENTE" : Return BPDokumente
            Case "ARTIKEL_STSCHL_MANDANT_UST", "MANDANT_UST" : Return BPMandant_UST
            Case "VORGANG" : Return BPVorgang
            Case "VORGANGPOSITION" : Return BPVorgangPosition
        End Select
        Return Nothing
    End Function

    ''' <summary>
    ''' Offers every field of the table's current record as variable Präfix.Feld, the ERP's dotted
    ''' sub-fields with "__" (Vk0.PreisNt as ARTIKEL.Vk0__PreisNt; Leeren empties the variables
    ''' first). With Benoetigt only those names are added (entries may be comma-joined lists of
    ''' TABELLE.FELD:Typ); LeereWerte adds the names with empty values; AlsVariablen False adds
    ''' them as fields instead.
    ''' </summary>
    Public Sub LL_GetVariables_From_BP(Tabelle As String, Präfix As String, Leeren As Boolean, Benoetigt As IEnumerable(Of String), LeereWerte As Boolean, AlsVariablen As Boolean)
        ' the fields that LL_Define_Fields set up once for the run (shop lookups such as Währung:EUR) stay
        If Leeren Then LL.Variables.Clear()
        Dim DS = LL_BPDataset(Tabelle)
        If DS Is Nothing Then Exit Sub
        Dim Liste As HashSet(Of String) = Nothing
        If Benoetigt IsNot Nothing Then Liste = New HashSet(Of String)(Benoetigt.SelectMany(Function(b) b.Split(","c)).Select(Function(b) b.Split(":"c)(0).Trim), StringComparer.OrdinalIgnoreCase)
        For Each Feld As BpNT.AutoField In DS.Fields
            Dim Name = Präfix.ToUpper & "." & Feld.Name.Replace(".", "__")
            If Liste IsNot Nothing AndAlso Not Liste.Contains(Name) Then Continue For
            Dim Wert As Object = ""
            If Not LeereWerte AndAlso Feld.CanAccess AndAlso Not DS.Eof Then Wert = Feld.Value
            If AlsVariablen Then LL.Variables.Add(Name, Wert) Else LL.Fields.Add(Name, Wert)
        Next
    End Sub

    ''' <summary>Help text in the formula dialog for an ERP variable: the field's description.</summary>
    Public Sub LL_VariableHelpText_BP(sender As Object, e As VariableHelpTextEventArgs)
        Dim Teile = e.VariableName.Split("."c)
        If Teile.Length < 2 Then Exit Sub
        Dim DS = LL_BPDataset(Teile(0))
        If DS Is Nothing Then Exit Sub
        Try
            e.HelpText = DS.Fields(Teile(1).Replace("__", ".")).Info
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>Formula function CS_Vorgangart_vorhanden(Nr): True when the document type exists in the ERP (Vorgangarten).</summary>
    Public Sub LL_CS_Vorgangart_vorhanden_Funktionen_Hinzufügen()
        Dim Funktion As New DesignerFunction With {.FunctionName = "CS_Vorgangart_vorhanden", .MinimalParameters = 1, .MaximalParameters = 1}
        AddHandler Funktion.EvaluateFunction, AddressOf CS_Vorgangart_vorhanden
        LL.DesignerFunctions.Add(Funktion)
    End Sub

    Private Sub CS_Vorgangart_vorhanden(sender As Object, e As EvaluateFunctionEventArgs)
        e.ResultValue = False
        If BPVorgangarten Is Nothing Then Exit Sub
        BPVorgangarten.First()
        Do Until BPVorgangarten.Eof
            If BPVorgangarten.Fields("Nr").AsString = StringNOTDBNull(e.Parameter1, "").Trim Then
                e.ResultValue = True
                Exit Do
            End If
            BPVorgangarten.Next()
        Loop
    End Sub

End Module
