' Stand-in for the office/ERP system's COM object model (BpNT): the application object and its
' special objects. The program gets it as it gets the ERP's COM API, with
' CreateObject("BpNT.Application"): the ProgId attribute below names this class for that call.
' Company name and version can be read before sign-in; the tables only after Anmelden with a
' user and password of the data file's table "Benutzer" (fields Name, Kennwort, Berechtigung)
' and one of its clients (<Mandant Name=…/>). The data file: see Daten.vb / README.md.
Imports System.Runtime.InteropServices

Namespace BpNT

    Public Enum SpecialObjects
        soVorgang = 1
        obVorgang = 2
        bpsoDoublette = 3
    End Enum

    Public Interface IAutoApplication21
        Function GetVersionEx() As String
    End Interface

    <ProgId("BpNT.Application")>
    Public Class AutoApplication
        Implements IAutoApplication21

        Private ReadOnly _Daten As BpDaten = BpDaten.Aktuell()
        Private _Angemeldet As Boolean

        Public ReadOnly Property Firmenname As String
            Get
                Return _Daten.Firmenname
            End Get
        End Property

        ''' <summary>The version number, e.g. 7200.</summary>
        Public ReadOnly Property Version As String
            Get
                Return _Daten.Version
            End Get
        End Property

        Public Function GetVersionEx() As String Implements IAutoApplication21.GetVersionEx
            Return "Version " & _Daten.Version
        End Function

        Public ReadOnly Property Mandanten As String()
            Get
                Return _Daten.Mandanten.ToArray
            End Get
        End Property

        ''' <summary>Signs in: the company name and client must be the data file's, user and password a row of table Benutzer (exact case). False refuses.</summary>
        Public Function Anmelden(Firma As String, Mandant As String, Benutzer As String, Kennwort As String) As Boolean
            _Angemeldet = False
            If Not String.Equals(Firma, _Daten.Firmenname, StringComparison.OrdinalIgnoreCase) Then Return False
            If Not _Daten.Mandanten.Any(Function(m) String.Equals(m, Mandant, StringComparison.OrdinalIgnoreCase)) Then Return False
            Dim b = Benutzersatz(Benutzer)
            If b Is Nothing OrElse Not String.Equals(CStr(If(b("Kennwort"), "")), Kennwort, StringComparison.Ordinal) Then Return False
            _Angemeldet = True
            Return True
        End Function

        ''' <summary>The rights description of a user (field Berechtigung), "" when unknown.</summary>
        Public Function Berechtigung(Benutzer As String) As String
            Dim b = Benutzersatz(Benutzer)
            Return If(b Is Nothing, "", CStr(If(b("Berechtigung"), "")))
        End Function

        Private Function Benutzersatz(Benutzer As String) As Dictionary(Of String, Object)
            Dim t As BpTabelle = Nothing
            If Not _Daten.Tabellen.TryGetValue("Benutzer", t) Then Return Nothing
            Dim b = t.Saetze.FirstOrDefault(Function(s) s.ContainsKey("Name") AndAlso String.Equals(CStr(s("Name")), Benutzer, StringComparison.Ordinal))
            If b Is Nothing Then Return Nothing
            Dim r As New Dictionary(Of String, Object)(StringComparer.OrdinalIgnoreCase) From {{"Kennwort", ""}, {"Berechtigung", ""}}
            For Each kv In b
                r(kv.Key) = kv.Value
            Next
            Return r
        End Function

        Public ReadOnly Property DataSetInfos As AutoDataSetInfos
            Get
                If Not _Angemeldet Then Throw New InvalidOperationException("Nicht angemeldet.")
                Return New AutoDataSetInfos(_Daten)
            End Get
        End Property

        Public Function GetSpecialObject(Art As SpecialObjects) As Object
            If Not _Angemeldet Then Throw New InvalidOperationException("Nicht angemeldet.")
            If Art = SpecialObjects.bpsoDoublette Then Return New AutoSpecialDoublette(_Daten)
            Return New AutoSpecialVorgang(_Daten)
        End Function
    End Class

    Public Class AutoDataSetInfos
        Private ReadOnly _Daten As BpDaten
        Friend Sub New(d As BpDaten)
            _Daten = d
        End Sub
        Default Public ReadOnly Property Item(Name As Object) As AutoDataSetInfo
            Get
                Dim t As BpTabelle = Nothing
                If Not _Daten.Tabellen.TryGetValue(CStr(Name), t) Then Throw New ArgumentException("Die Tabelle " & CStr(Name) & " gibt es nicht.")
                Return New AutoDataSetInfo(_Daten, t)
            End Get
        End Property
    End Class

    Public Class AutoDataSetInfo
        Private ReadOnly _Daten As BpDaten
        Private ReadOnly _Tabelle As BpTabelle
        Friend Sub New(d As BpDaten, t As BpTabelle)
            _Daten = d
            _Tabelle = t
        End Sub
        Public ReadOnly Property Name As String
            Get
                Return _Tabelle.Name
            End Get
        End Property
        ''' <summary>A new cursor over the table; several datasets of one table share its records.</summary>
        Public Function CreateDataSet() As AutoDataSet
            Return New AutoDataSet(_Daten, _Tabelle)
        End Function
        Public ReadOnly Property Indices As List(Of AutoIndexInfo)
            Get
                Return _Tabelle.Indices.Select(Function(i) New AutoIndexInfo(i)).ToList
            End Get
        End Property
    End Class

    Public Class AutoIndexInfo
        Public ReadOnly Property Name As String
        Public ReadOnly Property Info As String
        ''' <summary>The index fields; item(i).Name is the i-th field's name.</summary>
        Public ReadOnly Property IndexFields As AutoIndexFields
        Friend Sub New(d As BpIndexDef)
            Name = d.Name
            Info = d.Info
            IndexFields = New AutoIndexFields(d.Felder)
        End Sub
    End Class

    Public Class AutoIndexFields
        Private ReadOnly _Felder As String()
        Friend Sub New(f As String())
            _Felder = f
        End Sub
        Public ReadOnly Property Count As Integer
            Get
                Return _Felder.Length
            End Get
        End Property
        Default Public ReadOnly Property Item(i As Object) As AutoIndexField
            Get
                Return New AutoIndexField With {.Name = _Felder(CInt(i))}
            End Get
        End Property
    End Class

    Public Class AutoIndexField
        Public Property Name As String
    End Class

    ''' <summary>
    ''' Creates and edits a document (table Vorgang) with its positions (table VorgangPosition).
    ''' Append takes the next free BelegNr; Positionen.Add appends a line for an existing article;
    ''' Post saves the document and the pending line.
    ''' </summary>
    Public Class AutoSpecialVorgang
        Private ReadOnly _Daten As BpDaten
        Public ReadOnly Property DataSet As AutoDataSet
        Public ReadOnly Property Positionen As AutoSpecialPositionen

        Friend Sub New(d As BpDaten)
            _Daten = d
            DataSet = New AutoDataSet(d, d.Tabellen("Vorgang"))
            Positionen = New AutoSpecialPositionen(d, Me)
        End Sub

        Public Sub Append(Art As Object, AdrNr As Object)
            Dim n As Long = 1
            SyncLock BpDaten.Sperre
                For Each s In DataSet.Tabelle.Saetze
                    Dim v As Object = Nothing
                    If s.TryGetValue("BelegNr", v) AndAlso IsNumeric(v) Then n = Math.Max(n, CLng(v) + 1)
                Next
            End SyncLock
            DataSet.Append()
            DataSet.Fields("BelegNr").Value = n.ToString
            DataSet.Fields("Art").Value = Art
            DataSet.Fields("AdrNr").Value = AdrNr
            If DataSet.Tabelle.Feld("Dat") IsNot Nothing Then DataSet.Fields("Dat").Value = Today
        End Sub

        Public Sub Edit(BelegNr As Object)
            DataSet.CancelRange()
            DataSet.Indices("BelegNr").Select()
            DataSet.SetKey()
            DataSet.Fields("BelegNr").Value = BelegNr
            If Not DataSet.GotoKey() Then Throw New ArgumentException("Vorgang " & CStr(BelegNr) & " nicht gefunden.")
            DataSet.Edit()
        End Sub

        Public Sub Post()
            DataSet.Post()
            Positionen.Speichern()
        End Sub

        ''' <summary>Posts the document being edited: its GebuchtKz is set.</summary>
        Public Sub Buchen()
            DataSet.Fields("GebuchtKz").Value = True
        End Sub

        ''' <summary>Recalculates the document being edited: its total GPreisBt is the sum of its positions' quantity × unit price.</summary>
        Public Sub Berechnen()
            Dim Beleg = DataSet.Fields("BelegNr").AsString
            Dim Zahl = Function(s As Dictionary(Of String, Object), f As String) If(s.ContainsKey(f) AndAlso s(f) IsNot Nothing, CDbl(s(f)), 0.0)
            SyncLock BpDaten.Sperre
                DataSet.Fields("GPreisBt").Value = Positionen.DataSet.Tabelle.Saetze.Where(Function(s) s.ContainsKey("BelegNr") AndAlso CStr(s("BelegNr")) = Beleg).Sum(Function(s) Zahl(s, "Mge") * Zahl(s, "EPr"))
            End SyncLock
        End Sub

        Public Sub Cancel()
            DataSet.Cancel()
            Positionen.DataSet.Cancel()
            Positionen.Offen = False
        End Sub
    End Class

    Public Class AutoSpecialPositionen
        Private ReadOnly _Daten As BpDaten
        Private ReadOnly _Vorgang As AutoSpecialVorgang
        Friend Offen As Boolean
        Public ReadOnly Property DataSet As AutoDataSet

        Friend Sub New(d As BpDaten, v As AutoSpecialVorgang)
            _Daten = d
            _Vorgang = v
            DataSet = New AutoDataSet(d, d.Tabellen("VorgangPosition"))
        End Sub

        Public Sub Add(Menge As Object, Einheit As Object, ArtNr As Object)
            Dim artikel = _Daten.Tabellen("Artikel").Saetze.FirstOrDefault(Function(s) s.ContainsKey("ArtNr") AndAlso String.Equals(CStr(s("ArtNr")), CStr(ArtNr), StringComparison.OrdinalIgnoreCase))
            If artikel Is Nothing Then Throw New ArgumentException("Artikel " & CStr(ArtNr) & " nicht gefunden.")
            Dim beleg = _Vorgang.DataSet.Fields("BelegNr").AsString
            Dim zeile As Long = 0
            SyncLock BpDaten.Sperre
                For Each s In DataSet.Tabelle.Saetze
                    Dim v As Object = Nothing
                    If s.ContainsKey("BelegNr") AndAlso CStr(s("BelegNr")) = beleg AndAlso s.TryGetValue("ZeilenNr", v) Then zeile = Math.Max(zeile, CLng(v))
                Next
            End SyncLock
            DataSet.Append()
            DataSet.Fields("BelegNr").Value = beleg
            DataSet.Fields("ZeilenNr").Value = zeile + 1
            DataSet.Fields("ArtNr").Value = artikel("ArtNr")
            DataSet.Fields("Mge").Value = Menge
            If DataSet.Tabelle.Feld("Einh") IsNot Nothing Then DataSet.Fields("Einh").Value = Einheit
            Offen = True
        End Sub

        Friend Sub Speichern()
            If Offen Then DataSet.Post()
            Offen = False
        End Sub
    End Class

    ''' <summary>Finds addresses (table Anschriften) with the same country, PLZ, city and street, trimmed and without case.</summary>
    Public Class AutoSpecialDoublette
        Private ReadOnly _Daten As BpDaten
        Private _Treffer As Integer = -1
        Private _PLZ As String = ""
        Public ReadOnly Property LastAdrNr As String = ""
        Public ReadOnly Property LastAnsNr As String = ""

        Friend Sub New(d As BpDaten)
            _Daten = d
        End Sub

        Public Function FindFirstDoublette(Land As Object, PLZ As Object, Ort As Object, Str As Object) As Boolean
            _Treffer = -1
            _PLZ = CStr(PLZ)
            Return Suchen(Land, Ort, Str)
        End Function

        ''' <summary>The next hit after the last one, with the PLZ of FindFirstDoublette.</summary>
        Public Function FindNextDoublette(Land As Object, Ort As Object, Str As Object) As Boolean
            Return Suchen(Land, Ort, Str)
        End Function

        Private Function Suchen(Land As Object, Ort As Object, Str As Object) As Boolean
            Dim t = _Daten.Tabellen("Anschriften").Saetze
            Dim gleich = Function(s As Dictionary(Of String, Object), f As String, w As Object) String.Equals(
                If(s.ContainsKey(f), BpDaten.AlsText(s(f)), "").Trim, CStr(w).Trim, StringComparison.OrdinalIgnoreCase)
            For i = _Treffer + 1 To t.Count - 1
                Dim s = t(i)
                If gleich(s, "Land", Land) AndAlso gleich(s, "PLZ", _PLZ) AndAlso gleich(s, "Ort", Ort) AndAlso gleich(s, "Str", Str) Then
                    _Treffer = i
                    _LastAdrNr = If(s.ContainsKey("AdrNr"), BpDaten.AlsText(s("AdrNr")), "")
                    _LastAnsNr = If(s.ContainsKey("AnsNr"), BpDaten.AlsText(s("AnsNr")), "")
                    Return True
                End If
            Next
            _Treffer = t.Count
            Return False
        End Function
    End Class

End Namespace
