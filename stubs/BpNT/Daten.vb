' Stand-in for the office/ERP system's COM object model (BpNT): the in-memory data store.
' The tables, users and clients come from one XML data file (see BpNT.xml and README.md):
'   1. the file named by the environment variable BPNT_DATA, if it is set;
'   2. otherwise BpNT.xml beside BpNT.dll.
' Every Post and Delete writes all tables back into that same file.
Imports System.Globalization
Imports System.IO

Namespace BpNT

    ''' <summary>Field types as the program reads them through FieldInfo.FieldType.ToString.</summary>
    Public Enum AutoFieldType
        [String]
        WideString
        [Integer]
        SmallInt
        [Byte]
        AutoInc
        [Double]
        Float
        [Boolean]
        [Date]
        DateTime
        Time
        Memo
        Blob
        BlobTable
        Table
        Bild
        Array
        StringList
    End Enum

    Friend Class BpFeldDef
        Public Name As String
        Public Typ As AutoFieldType
        Public Groesse As Integer
        Public Info As String
        Public Zugriff As Boolean = True
    End Class

    Friend Class BpIndexDef
        Public Name As String
        Public Felder As String()
        Public Info As String
    End Class

    Friend Class BpTabelle
        Public Name As String
        Public Felder As New List(Of BpFeldDef)
        Public Indices As New List(Of BpIndexDef)
        Public Saetze As New List(Of Dictionary(Of String, Object))

        Public Function Feld(FeldName As String) As BpFeldDef
            Return Felder.FirstOrDefault(Function(f) String.Equals(f.Name, FeldName, StringComparison.OrdinalIgnoreCase))
        End Function

        Public Function Index(IndexName As String) As BpIndexDef
            Return Indices.FirstOrDefault(Function(i) String.Equals(i.Name, IndexName, StringComparison.OrdinalIgnoreCase))
        End Function
    End Class

    ''' <summary>All tables of the data file, loaded once per process and written back on Post.</summary>
    Friend Class BpDaten
        Public Shared ReadOnly Sperre As New Object
        Private Shared _Aktuell As BpDaten

        Public Datei As String
        Public Firmenname As String = ""
        Public Version As String = ""
        Public Mandanten As New List(Of String)
        Public Tabellen As New Dictionary(Of String, BpTabelle)(StringComparer.OrdinalIgnoreCase)

        Public Shared Function Dateipfad() As String
            Dim p = Environment.GetEnvironmentVariable("BPNT_DATA")
            If Not String.IsNullOrEmpty(p) Then Return p
            Return Path.Combine(Path.GetDirectoryName(GetType(BpDaten).Assembly.Location), "BpNT.xml")
        End Function

        ''' <summary>The store for the current data file; a changed BPNT_DATA loads the new file.</summary>
        Public Shared Function Aktuell() As BpDaten
            SyncLock Sperre
                Dim p = Dateipfad()
                If _Aktuell Is Nothing OrElse _Aktuell.Datei <> p Then _Aktuell = Laden(p)
                Return _Aktuell
            End SyncLock
        End Function

        Private Shared Function Laden(p As String) As BpDaten
            If Not File.Exists(p) Then Throw New FileNotFoundException("Datendatei der ERP-Schnittstelle nicht gefunden: " & p, p)
            Dim d As New BpDaten With {.Datei = p}
            Dim x = XDocument.Load(p).Root
            d.Firmenname = CStr(x.Attribute("Firmenname"))
            d.Version = CStr(x.Attribute("Version"))
            For Each m In x.Elements("Mandant")
                d.Mandanten.Add(CStr(m.Attribute("Name")))
            Next
            For Each t In x.Elements("Tabelle")
                Dim tab As New BpTabelle With {.Name = CStr(t.Attribute("Name"))}
                For Each f In t.Elements("Feld")
                    tab.Felder.Add(New BpFeldDef With {
                        .Name = CStr(f.Attribute("Name")),
                        .Typ = CType([Enum].Parse(GetType(AutoFieldType), If(CStr(f.Attribute("Typ")), "String"), True), AutoFieldType),
                        .Groesse = CInt(If(CStr(f.Attribute("Groesse")), "0")),
                        .Info = If(CStr(f.Attribute("Info")), CStr(f.Attribute("Name"))),
                        .Zugriff = If(CStr(f.Attribute("Zugriff")), "1") <> "0"})
                Next
                For Each i In t.Elements("Index")
                    tab.Indices.Add(New BpIndexDef With {
                        .Name = CStr(i.Attribute("Name")),
                        .Felder = CStr(i.Attribute("Felder")).Split(","c).Select(Function(s) s.Trim).ToArray,
                        .Info = If(CStr(i.Attribute("Info")), "")})
                Next
                For Each s In t.Elements("Satz")
                    Dim satz As New Dictionary(Of String, Object)(StringComparer.OrdinalIgnoreCase)
                    For Each a In s.Attributes
                        Dim fd = tab.Feld(a.Name.LocalName)
                        If fd IsNot Nothing Then satz(fd.Name) = AusText(fd.Typ, a.Value)
                    Next
                    tab.Saetze.Add(satz)
                Next
                d.Tabellen(tab.Name) = tab
            Next
            Return d
        End Function

        ''' <summary>Writes every table back into the data file.</summary>
        Public Sub Speichern()
            SyncLock Sperre
                Dim x = XDocument.Load(Datei)
                For Each t In x.Root.Elements("Tabelle")
                    Dim tab As BpTabelle = Nothing
                    If Not Tabellen.TryGetValue(CStr(t.Attribute("Name")), tab) Then Continue For
                    t.Elements("Satz").Remove()
                    For Each satz In tab.Saetze
                        Dim e As New XElement("Satz")
                        For Each fd In tab.Felder
                            Dim v As Object = Nothing
                            If satz.TryGetValue(fd.Name, v) AndAlso v IsNot Nothing AndAlso Not IsDBNull(v) Then e.SetAttributeValue(fd.Name, AlsText(v))
                        Next
                        t.Add(e)
                    Next
                Next
                x.Save(Datei)
            End SyncLock
        End Sub

        Public Shared Function AlsText(v As Object) As String
            If TypeOf v Is Date Then Return CDate(v).ToString("yyyy-MM-ddTHH:mm:ss", CultureInfo.InvariantCulture)
            If TypeOf v Is Double Then Return CDbl(v).ToString(CultureInfo.InvariantCulture)
            Return CStr(v)
        End Function

        Public Shared Function AusText(Typ As AutoFieldType, s As String) As Object
            Select Case Typ
                Case AutoFieldType.Integer, AutoFieldType.SmallInt, AutoFieldType.Byte, AutoFieldType.AutoInc
                    Return Long.Parse(s, CultureInfo.InvariantCulture)
                Case AutoFieldType.Double, AutoFieldType.Float
                    Return Double.Parse(s, CultureInfo.InvariantCulture)
                Case AutoFieldType.Boolean
                    Return s = "1" OrElse s.Equals("True", StringComparison.OrdinalIgnoreCase)
                Case AutoFieldType.Date, AutoFieldType.DateTime, AutoFieldType.Time
                    Return Date.Parse(s, CultureInfo.InvariantCulture)
                Case Else
                    Return s
            End Select
        End Function

        ''' <summary>Turns an assigned value into the field's type; Nothing, DBNull and "" clear non-text fields.</summary>
        Public Shared Function Wandeln(Typ As AutoFieldType, v As Object) As Object
            If v Is Nothing OrElse IsDBNull(v) Then Return Nothing
            Select Case Typ
                Case AutoFieldType.Integer, AutoFieldType.SmallInt, AutoFieldType.Byte, AutoFieldType.AutoInc
                    If TypeOf v Is String AndAlso CStr(v).Trim = "" Then Return Nothing
                    Return CLng(v)
                Case AutoFieldType.Double, AutoFieldType.Float
                    If TypeOf v Is String AndAlso CStr(v).Trim = "" Then Return Nothing
                    Return CDbl(v)
                Case AutoFieldType.Boolean
                    If TypeOf v Is String Then Return AusText(Typ, CStr(v).Trim)
                    Return CBool(v)
                Case AutoFieldType.Date, AutoFieldType.DateTime, AutoFieldType.Time
                    If TypeOf v Is String AndAlso CStr(v).Trim = "" Then Return Nothing
                    Return CDate(v)
                Case Else
                    Return CStr(v)
            End Select
        End Function

        ''' <summary>Order of two field values: empty first, text without case.</summary>
        Public Shared Function Vergleichen(a As Object, b As Object) As Integer
            Dim aLeer = a Is Nothing OrElse IsDBNull(a), bLeer = b Is Nothing OrElse IsDBNull(b)
            If aLeer OrElse bLeer Then Return If(aLeer, If(bLeer, 0, -1), 1)
            If TypeOf a Is String OrElse TypeOf b Is String Then Return String.Compare(CStr(a), CStr(b), StringComparison.OrdinalIgnoreCase)
            Return Comparer.Default.Compare(If(TypeOf a Is Long, CDbl(a), a), If(TypeOf b Is Long, CDbl(b), b))
        End Function
    End Class

End Namespace
