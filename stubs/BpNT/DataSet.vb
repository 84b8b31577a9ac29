' Stand-in for the office/ERP system's COM object model (BpNT): the dataset, its fields and indices.
' A dataset is a cursor over one table of the data file (Daten.vb). The selected index orders the
' records; SetKey/GotoKey find one by the index fields, SetRangeStart/SetRangeEnd/ApplyRange limit
' them. Edit/Append fill a buffer that Post writes into the table and the data file.
Namespace BpNT

    Public Enum EditTyp
        edtBetragGrp = 1
    End Enum

    Public Interface IAutoIndex
        ReadOnly Property Name As String
        Sub [Select]()
    End Interface

    Public Interface IAutoField
        ReadOnly Property Name As String
        ReadOnly Property Info As String
        ReadOnly Property FieldInfo As AutoFieldInfo
    End Interface

    Public Interface IAutoField5
        Property AsInteger As Integer
        Property Text As String
    End Interface

    Public Class AutoFieldInfo
        Public ReadOnly Property FieldType As AutoFieldType
        Public ReadOnly Property Size As Integer
        Friend Sub New(fd As BpFeldDef)
            FieldType = fd.Typ
            Size = fd.Groesse
        End Sub
    End Class

    Public Class AutoDataSet
        Private Enum Zustand
            Lesen
            Bearbeiten
            Anfuegen
            Schluessel
            BereichAnfang
            BereichEnde
        End Enum

        Friend ReadOnly Daten As BpDaten
        Friend ReadOnly Tabelle As BpTabelle
        Private _Index As BpIndexDef
        Private _Sicht As New List(Of Dictionary(Of String, Object))
        Private _Pos As Integer
        Private _Zustand As Zustand = Zustand.Lesen
        Private _Puffer As Dictionary(Of String, Object)
        Private _PufferVon As Dictionary(Of String, Object)
        Private _Schluessel As New Dictionary(Of String, Object)(StringComparer.OrdinalIgnoreCase)
        Private _BereichAnfang As New Dictionary(Of String, Object)(StringComparer.OrdinalIgnoreCase)
        Private _BereichEnde As New Dictionary(Of String, Object)(StringComparer.OrdinalIgnoreCase)
        Private _Bereich As Boolean
        Private _LtzAend As Date?
        Private ReadOnly _Feldlisten As New List(Of String())

        Public Property KeyFieldCount As Integer
        Public Property AutoSetSatzDatum As Boolean = True
        Public Property Filtered As Boolean
        Public ReadOnly Property Fields As BpCFields
        Public ReadOnly Property Indices As BpCIndices

        Friend Sub New(d As BpDaten, t As BpTabelle)
            Daten = d
            Tabelle = t
            Fields = New BpCFields(Me)
            Indices = New BpCIndices(Me)
            _Index = t.Indices.FirstOrDefault
            KeyFieldCount = If(_Index Is Nothing, 0, _Index.Felder.Length)
            Aufbauen(Nothing)
        End Sub

        ''' <summary>Orders and limits the records after the index, a range or the records changed; stays on Satz if it is still in view.</summary>
        Private Sub Aufbauen(Satz As Dictionary(Of String, Object))
            SyncLock BpDaten.Sperre
                Dim q As IEnumerable(Of Dictionary(Of String, Object)) = Tabelle.Saetze.ToList
                If _Index IsNot Nothing Then
                    If _Bereich Then q = q.Where(Function(s) Schluesselvergleich(s, _BereichAnfang) >= 0 AndAlso Schluesselvergleich(s, _BereichEnde) <= 0)
                    q = q.OrderBy(Function(s) s, Comparer(Of Dictionary(Of String, Object)).Create(AddressOf Satzvergleich))
                End If
                _Sicht = q.ToList
            End SyncLock
            _Pos = If(Satz Is Nothing, 0, Math.Max(0, _Sicht.IndexOf(Satz)))
        End Sub

        Private Function Satzvergleich(a As Dictionary(Of String, Object), b As Dictionary(Of String, Object)) As Integer
            For Each f In _Index.Felder
                Dim c = BpDaten.Vergleichen(Wert(a, f), Wert(b, f))
                If c <> 0 Then Return c
            Next
            Return 0
        End Function

        ''' <summary>Compares a record with a key buffer on the leading index fields the buffer holds.</summary>
        Private Function Schluesselvergleich(s As Dictionary(Of String, Object), Schluessel As Dictionary(Of String, Object), Optional Anzahl As Integer = Integer.MaxValue) As Integer
            For i = 0 To Math.Min(_Index.Felder.Length, Anzahl) - 1
                Dim k As Object = Nothing
                If Not Schluessel.TryGetValue(_Index.Felder(i), k) Then Exit For
                Dim c = BpDaten.Vergleichen(Wert(s, _Index.Felder(i)), k)
                If c <> 0 Then Return c
            Next
            Return 0
        End Function

        Private Shared Function Wert(s As Dictionary(Of String, Object), f As String) As Object
            Dim v As Object = Nothing
            If s IsNot Nothing AndAlso s.TryGetValue(f, v) Then Return v
            Return Nothing
        End Function

        Friend Function Satz() As Dictionary(Of String, Object)
            If _Sicht.Count = 0 Then Return Nothing
            Return _Sicht(Math.Min(_Pos, _Sicht.Count - 1))
        End Function

        ''' <summary>The values a field reads and writes in the current state: key, range, edit buffer or record.</summary>
        Friend Function Werte(Schreiben As Boolean) As Dictionary(Of String, Object)
            Select Case _Zustand
                Case Zustand.Schluessel : Return _Schluessel
                Case Zustand.BereichAnfang : Return _BereichAnfang
                Case Zustand.BereichEnde : Return _BereichEnde
                Case Zustand.Bearbeiten, Zustand.Anfuegen : Return _Puffer
            End Select
            If Schreiben Then Throw New InvalidOperationException("Tabelle " & Tabelle.Name & ": der Datensatz ist nicht im Bearbeitungsmodus (Edit/Append fehlt).")
            Return Satz()
        End Function

        Friend Sub Indexwahl(i As BpIndexDef)
            _Index = i
            KeyFieldCount = i.Felder.Length
            Aufbauen(Satz())
        End Sub

        Public ReadOnly Property Eof As Boolean
            Get
                Return _Pos >= _Sicht.Count
            End Get
        End Property

        Public ReadOnly Property RecordCount As Integer
            Get
                Return _Sicht.Count
            End Get
        End Property

        Public ReadOnly Property IsRanged As Boolean
            Get
                Return _Bereich
            End Get
        End Property

        Public Sub First()
            _Pos = 0
        End Sub

        Public Sub [Next]()
            If _Pos < _Sicht.Count Then _Pos += 1
        End Sub

        Public Sub SetKey()
            _Schluessel.Clear()
            If _Index IsNot Nothing Then KeyFieldCount = _Index.Felder.Length
            _Zustand = Zustand.Schluessel
        End Sub

        ''' <summary>Goes to the first record (in index order) whose leading KeyFieldCount index fields equal the key; False leaves the cursor where it was.</summary>
        Public Function GotoKey() As Boolean
            _Zustand = Zustand.Lesen
            If _Index Is Nothing Then Return False
            For i = 0 To _Sicht.Count - 1
                If Schluesselvergleich(_Sicht(i), _Schluessel, KeyFieldCount) = 0 AndAlso
                   _Index.Felder.Take(KeyFieldCount).All(Function(f) _Schluessel.ContainsKey(f)) Then
                    _Pos = i
                    Return True
                End If
            Next
            Return False
        End Function

        Public Sub SetRangeStart()
            _BereichAnfang.Clear()
            _Zustand = Zustand.BereichAnfang
        End Sub

        Public Sub SetRangeEnd()
            _BereichEnde.Clear()
            _Zustand = Zustand.BereichEnde
        End Sub

        Public Sub ApplyRange()
            _Zustand = Zustand.Lesen
            _Bereich = True
            Aufbauen(Nothing)
        End Sub

        Public Sub CancelRange()
            _Zustand = Zustand.Lesen
            _Bereich = False
            Aufbauen(Satz())
        End Sub

        ''' <summary>Puts the current record into edit mode; the record already being edited keeps its buffer.</summary>
        Public Sub Edit()
            If _Zustand = Zustand.Bearbeiten AndAlso _PufferVon Is Satz() Then Return
            If Eof AndAlso _Sicht.Count = 0 Then Throw New InvalidOperationException("Tabelle " & Tabelle.Name & ": kein Datensatz zum Bearbeiten.")
            _PufferVon = Satz()
            _Puffer = New Dictionary(Of String, Object)(_PufferVon, StringComparer.OrdinalIgnoreCase)
            _Zustand = Zustand.Bearbeiten
        End Sub

        Public Sub Append()
            _Puffer = New Dictionary(Of String, Object)(StringComparer.OrdinalIgnoreCase)
            _Zustand = Zustand.Anfuegen
        End Sub

        Public Sub Cancel()
            _Puffer = Nothing
            _Zustand = Zustand.Lesen
        End Sub

        ''' <summary>Writes the edit buffer into the table (new records get the next ID) and the table into the data file.</summary>
        Public Sub Post()
            If _Zustand <> Zustand.Bearbeiten AndAlso _Zustand <> Zustand.Anfuegen Then Throw New InvalidOperationException("Tabelle " & Tabelle.Name & ": Post ohne Edit/Append.")
            Dim s As Dictionary(Of String, Object)
            SyncLock BpDaten.Sperre
                If Tabelle.Feld("LtzAend") IsNot Nothing Then
                    If _LtzAend.HasValue Then
                        _Puffer("LtzAend") = _LtzAend.Value
                    ElseIf AutoSetSatzDatum Then
                        _Puffer("LtzAend") = Now
                    End If
                End If
                If _Zustand = Zustand.Anfuegen Then
                    For Each fd In Tabelle.Felder.Where(Function(f) f.Typ = AutoFieldType.AutoInc)
                        If Wert(_Puffer, fd.Name) Is Nothing Then _Puffer(fd.Name) = Tabelle.Saetze.Select(Function(r) CLng(If(Wert(r, fd.Name), 0L))).DefaultIfEmpty(0L).Max + 1
                    Next
                    s = _Puffer
                    Tabelle.Saetze.Add(s)
                Else
                    s = Satz()
                    For Each kv In _Puffer
                        s(kv.Key) = kv.Value
                    Next
                End If
                Daten.Speichern()
            End SyncLock
            _Puffer = Nothing
            _LtzAend = Nothing
            _Zustand = Zustand.Lesen
            Aufbauen(s)
        End Sub

        Public Sub Delete()
            Dim s = Satz()
            If s Is Nothing Then Throw New InvalidOperationException("Tabelle " & Tabelle.Name & ": kein Datensatz zum Löschen.")
            SyncLock BpDaten.Sperre
                Tabelle.Saetze.Remove(s)
                Daten.Speichern()
            End SyncLock
            Dim p = _Pos
            _Zustand = Zustand.Lesen
            Aufbauen(Nothing)
            _Pos = Math.Min(p, _Sicht.Count)
        End Sub

        ''' <summary>The LtzAend the next Post writes (used with AutoSetSatzDatum off).</summary>
        Public Sub SetupLtzAendDat(Datum As Date)
            _LtzAend = Datum
        End Sub

        ''' <summary>Gives the appended record the first free number from Ab on, in the first field of index "Nr".</summary>
        Public Function SetupNr(Ab As Object) As String
            Dim i = If(Tabelle.Index("Nr"), _Index)
            Dim f = i.Felder(0)
            Dim n As Long = CLng(Val(Ab))
            SyncLock BpDaten.Sperre
                Dim belegt As New HashSet(Of String)(Tabelle.Saetze.Select(Function(s) CStr(If(Wert(s, f), ""))))
                While belegt.Contains(n.ToString)
                    n += 1
                End While
            End SyncLock
            Werte(True)(Tabelle.Feld(f).Name) = BpDaten.Wandeln(Tabelle.Feld(f).Typ, n.ToString)
            Return n.ToString
        End Function

        ''' <summary>Registers a list "Name:Typ,Name:Typ,…" (type optional) and returns its number.</summary>
        Public Function AcquireFieldList(Liste As String) As Integer
            Dim l = Liste.Split(","c).Where(Function(x) x.Trim <> "").Select(Function(x) x.Trim).ToArray
            For Each e In l
                If Tabelle.Feld(e.Split(":"c)(0)) Is Nothing Then Throw New ArgumentException("Tabelle " & Tabelle.Name & ": Feld " & e & " unbekannt.")
            Next
            _Feldlisten.Add(l)
            Return _Feldlisten.Count
        End Function

        ''' <summary>Reads up to Anzahl records from the cursor on, as an array of value arrays in list order, and moves past them.</summary>
        Public Function ReadFieldListValuesChunk(Liste As Integer, Anzahl As Integer, ByRef Gelesen As Integer) As Object
            Dim l = _Feldlisten(Liste - 1)
            Dim zeilen As New List(Of Object)
            While zeilen.Count < Anzahl AndAlso Not Eof
                Dim s = Satz()
                Dim z(l.Length - 1) As Object
                For i = 0 To l.Length - 1
                    Dim t = l(i).Split(":"c)
                    Dim v = Wert(s, Tabelle.Feld(t(0)).Name)
                    If v Is Nothing Then
                        v = Leerwert(Tabelle.Feld(t(0)).Typ)
                    ElseIf t.Length > 1 Then
                        Select Case t(1).Trim.ToUpper
                            Case "INTEGER" : v = CLng(v)
                            Case "STRING" : v = BpDaten.AlsText(v)
                            Case "DOUBLE", "FLOAT" : v = CDbl(v)
                            Case "BOOLEAN" : v = CBool(v)
                            Case "DATETIME", "DATE" : v = CDate(v)
                        End Select
                    End If
                    z(i) = v
                Next
                zeilen.Add(z)
                _Pos += 1
            End While
            Gelesen = zeilen.Count
            Return zeilen.ToArray
        End Function

        ''' <summary>Writes values in the order of a registered list into the record being edited.</summary>
        Public Sub WriteFieldListValues(Liste As Integer, Werte As Object)
            Dim l = _Feldlisten(Liste - 1)
            Dim a = CType(Werte, System.Array)
            If a.Length <> l.Length Then Throw New ArgumentException("Tabelle " & Tabelle.Name & ": " & a.Length & " Werte für " & l.Length & " Felder.")
            For i = 0 To l.Length - 1
                Fields(l(i).Split(":"c)(0)).Value = a.GetValue(i)
            Next
        End Sub

        Friend Shared Function Leerwert(t As AutoFieldType) As Object
            Select Case t
                Case AutoFieldType.Date, AutoFieldType.DateTime, AutoFieldType.Time : Return DBNull.Value
                Case AutoFieldType.Integer, AutoFieldType.SmallInt, AutoFieldType.Byte, AutoFieldType.AutoInc : Return 0L
                Case AutoFieldType.Double, AutoFieldType.Float : Return 0.0
                Case AutoFieldType.Boolean : Return False
                Case Else : Return ""
            End Select
        End Function
    End Class

    Public Class BpCFields
        Implements IEnumerable
        Private ReadOnly _Ds As AutoDataSet

        Friend Sub New(ds As AutoDataSet)
            _Ds = ds
        End Sub

        ''' <summary>A field by name or by position (from 0).</summary>
        Default Public ReadOnly Property Item(Name As Object) As AutoField
            Get
                Dim fd = If(TypeOf Name Is String, _Ds.Tabelle.Feld(CStr(Name)), _Ds.Tabelle.Felder(CInt(Name)))
                If fd Is Nothing Then Throw New ArgumentException("Tabelle " & _Ds.Tabelle.Name & ": Feld " & CStr(Name) & " unbekannt.")
                Return New AutoField(_Ds, fd)
            End Get
        End Property

        Public ReadOnly Property Count As Integer
            Get
                Return _Ds.Tabelle.Felder.Count
            End Get
        End Property

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return _Ds.Tabelle.Felder.Select(Function(f) New AutoField(_Ds, f)).GetEnumerator
        End Function
    End Class

    ''' <summary>One field of a dataset; it reads and writes whatever the dataset's state points at (record, edit buffer, key or range).</summary>
    Public Class AutoField
        Implements IAutoField, IAutoField5
        Private ReadOnly _Ds As AutoDataSet
        Private ReadOnly _Fd As BpFeldDef

        Friend Sub New(ds As AutoDataSet, fd As BpFeldDef)
            _Ds = ds
            _Fd = fd
        End Sub

        Public ReadOnly Property Name As String Implements IAutoField.Name
            Get
                Return _Fd.Name
            End Get
        End Property

        Public ReadOnly Property Info As String Implements IAutoField.Info
            Get
                Return _Fd.Info
            End Get
        End Property

        Public ReadOnly Property FieldInfo As AutoFieldInfo Implements IAutoField.FieldInfo
            Get
                Return New AutoFieldInfo(_Fd)
            End Get
        End Property

        Public ReadOnly Property CanAccess As Boolean
            Get
                Return _Fd.Zugriff
            End Get
        End Property

        ''' <summary>The field's value; a picture field (Bild) reads as the text "(BLOB)", or "(blob)" when it holds no picture (the picture itself: AsBytes).</summary>
        Public Property Value As Object
            Get
                If Not _Fd.Zugriff Then Throw New UnauthorizedAccessException("Kein Zugriff auf das Feld " & _Fd.Name)
                If _Fd.Typ = AutoFieldType.Bild Then Return If(AsBytes Is Nothing, "(blob)", "(BLOB)")
                Dim w = _Ds.Werte(False)
                Dim v As Object = Nothing
                If w IsNot Nothing AndAlso w.TryGetValue(_Fd.Name, v) AndAlso v IsNot Nothing Then Return v
                Return AutoDataSet.Leerwert(_Fd.Typ)
            End Get
            Set(v As Object)
                _Ds.Werte(True)(_Fd.Name) = BpDaten.Wandeln(_Fd.Typ, v)
            End Set
        End Property

        ''' <summary>The content of a picture field (kept Base64 in the data file); Nothing when it is empty.</summary>
        Public ReadOnly Property AsBytes As Byte()
            Get
                Dim w = _Ds.Werte(False)
                Dim v As Object = Nothing
                If w Is Nothing OrElse Not w.TryGetValue(_Fd.Name, v) OrElse CStr(If(v, "")).Trim = "" Then Return Nothing
                Return Convert.FromBase64String(CStr(v))
            End Get
        End Property

        Public Property AsVariant As Object
            Get
                Return Value
            End Get
            Set(v As Object)
                Value = v
            End Set
        End Property

        Public Property AsString As String
            Get
                Dim v = Value
                Return If(IsDBNull(v), "", BpDaten.AlsText(v))
            End Get
            Set(v As String)
                Value = v
            End Set
        End Property

        Public Property AsInteger As Integer Implements IAutoField5.AsInteger
            Get
                Dim v = Value
                Return If(IsDBNull(v) OrElse (TypeOf v Is String AndAlso CStr(v).Trim = ""), 0, CInt(v))
            End Get
            Set(v As Integer)
                Value = v
            End Set
        End Property

        Public Property AsDateTime As Date
            Get
                Dim v = Value
                Return If(IsDBNull(v), Date.MinValue, CDate(v))
            End Get
            Set(v As Date)
                Value = v
            End Set
        End Property

        ''' <summary>The value as shown: dates as dd.MM.yyyy (with time for DateTime), numbers in the local format.</summary>
        Public Property Text As String Implements IAutoField5.Text
            Get
                Dim v = Value
                If IsDBNull(v) Then Return ""
                If _Fd.Typ = AutoFieldType.Date Then Return CDate(v).ToString("dd.MM.yyyy")
                If TypeOf v Is Date Then Return CDate(v).ToString("dd.MM.yyyy HH:mm:ss")
                Return CStr(v)
            End Get
            Set(v As String)
                Value = v
            End Set
        End Property

        Public Function GetEditObject(Typ As EditTyp) As Object
            Return New AutoBetragGrp(Me)
        End Function
    End Class

    ''' <summary>An amount group on a price field: Save writes the gross or net amount set last into the field.</summary>
    Public Class AutoBetragGrp
        Private ReadOnly _Feld As AutoField
        Private _Betrag As Double?
        Friend Sub New(f As AutoField)
            _Feld = f
        End Sub
        ''' <summary>
        ''' GesBrutto and GesNetto both read and write the same stored amount, so in this stub a net
        ''' amount reads back unchanged as gross and Save writes it as is, unlike the ERP's own
        ''' amount group, which keeps gross and net as separate amounts.
        ''' </summary>
        Public Property GesBrutto As Double
            Get
                Return _Betrag.GetValueOrDefault
            End Get
            Set(v As Double)
                _Betrag = v
            End Set
        End Property
        Public Property GesNetto As Double
            Get
                Return _Betrag.GetValueOrDefault
            End Get
            Set(v As Double)
                _Betrag = v
            End Set
        End Property
        Public Sub Save()
            If _Betrag.HasValue Then _Feld.Value = _Betrag.Value
        End Sub
    End Class

    Public Class BpCIndices
        Implements IEnumerable
        Private ReadOnly _Ds As AutoDataSet

        Friend Sub New(ds As AutoDataSet)
            _Ds = ds
        End Sub

        Default Public ReadOnly Property Item(Name As Object) As AutoIndex
            Get
                Dim i = _Ds.Tabelle.Index(CStr(Name))
                If i Is Nothing Then Throw New ArgumentException("Tabelle " & _Ds.Tabelle.Name & ": Index " & CStr(Name) & " unbekannt.")
                Return New AutoIndex(_Ds, i)
            End Get
        End Property

        Public ReadOnly Property Count As Integer
            Get
                Return _Ds.Tabelle.Indices.Count
            End Get
        End Property

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return _Ds.Tabelle.Indices.Select(Function(i) New AutoIndex(_Ds, i)).GetEnumerator
        End Function
    End Class

    Public Class AutoIndex
        Implements IAutoIndex
        Private ReadOnly _Ds As AutoDataSet
        Private ReadOnly _Def As BpIndexDef

        Friend Sub New(ds As AutoDataSet, d As BpIndexDef)
            _Ds = ds
            _Def = d
        End Sub

        Public ReadOnly Property Name As String Implements IAutoIndex.Name
            Get
                Return _Def.Name
            End Get
        End Property

        ''' <summary>Makes this the dataset's order and key for SetKey/GotoKey and ranges.</summary>
        Public Sub [Select]() Implements IAutoIndex.Select
            _Ds.Indexwahl(_Def)
        End Sub
    End Class

End Namespace
