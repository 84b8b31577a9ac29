' Stand-in for the List & Label 19 formula engine: the evaluator of the formula language as the
' program writes it (texts in '…' or "…", numbers, variable and field names, + - * / %,
' comparisons, and/or/not, IF and the functions its own default formulas use, plus the
' functions the program adds through DesignerFunctions). Positions in texts count from 0.

Imports System.Globalization
Imports System.Text

Namespace combit.ListLabel19

    Friend Class Formelauswertung

        Private Enum Art
            Konstante
            Bezeichner
            Funktion
            Op
            Auf
            Zu
            Komma
            Ende
        End Enum

        Private Class Token
            Public Art As Art
            Public Text As String
            Public Wert As Object
            Public Pos As Integer
            Public Bekannt As Boolean
        End Class

        Private Shared ReadOnly Inv As CultureInfo = CultureInfo.InvariantCulture

        ' name -> minimal and maximal number of parameters
        Private Shared ReadOnly Eingebaut As New Dictionary(Of String, Integer())(StringComparer.OrdinalIgnoreCase) From {
            {"IF", {2, 3}}, {"NULLSAFE", {1, 1}}, {"VAL", {1, 1}}, {"STR$", {1, 3}},
            {"LEFT$", {2, 2}}, {"MID$", {2, 3}}, {"STRPOS", {2, 2}}, {"STRSUBST$", {3, 3}},
            {"CHR$", {1, 1}}, {"UPPER$", {1, 1}}, {"ATRIM$", {1, 1}}, {"CONTAINS", {2, 2}},
            {"DATE", {1, 1}}, {"ADDHOURS", {2, 2}}, {"LOCDATE$", {1, 2}}, {"LOCTIME$", {1, 2}}}

        Private ReadOnly ll As ListLabel
        Private ReadOnly mitFeldern As Boolean
        Private ReadOnly formel As String
        Private ReadOnly tokens As New List(Of Token)
        Private p As Integer

        Public Sub New(owner As ListLabel, expression As String, includeFields As Boolean)
            ll = owner
            mitFeldern = includeFields
            formel = If(expression, "")
            Zerlegen()
        End Sub

        Public Function Auswerten() As Object
            p = 0
            Dim wert As Object = Oder(True)
            If tokens(p).Art <> Art.Ende Then Fehler("Operator erwartet", tokens(p).Pos)
            Return wert
        End Function

#Region "Zerlegen"

        Private Shared Function IstNamenszeichen(c As Char) As Boolean
            Return Char.IsLetterOrDigit(c) OrElse c = "_"c OrElse c = "."c OrElse c = "$"c OrElse c = ":"c
        End Function

        Private Sub Hinzufügen(a As Art, text As String, pos As Integer, Optional wert As Object = Nothing)
            tokens.Add(New Token With {.Art = a, .Text = text, .Pos = pos, .Wert = wert})
        End Sub

        Private Sub Zerlegen()
            Dim s As String = formel
            Dim i As Integer = 0
            While i < s.Length
                Dim c As Char = s(i)
                Dim start As Integer = i
                If Char.IsWhiteSpace(c) Then
                    i += 1
                ElseIf c = "'"c OrElse c = """"c Then
                    Dim ende As Integer = s.IndexOf(c, i + 1)
                    If ende < 0 Then Fehler("Zeichenkette nicht abgeschlossen", start)
                    Hinzufügen(Art.Konstante, s.Substring(i, ende - i + 1), start, s.Substring(i + 1, ende - i - 1))
                    i = ende + 1
                ElseIf Char.IsDigit(c) Then
                    While i < s.Length AndAlso (Char.IsDigit(s(i)) OrElse s(i) = "."c)
                        i += 1
                    End While
                    Dim zahl As Double
                    If Not Double.TryParse(s.Substring(start, i - start), NumberStyles.Float, Inv, zahl) Then Fehler("Ungültige Zahl", start)
                    Hinzufügen(Art.Konstante, s.Substring(start, i - start), start, zahl)
                ElseIf Char.IsLetter(c) OrElse c = "_"c Then
                    i = NameLesen(start)
                ElseIf c = "."c AndAlso System.Text.RegularExpressions.Regex.IsMatch(s.Substring(i), "^\.(and|or|not)\.", System.Text.RegularExpressions.RegexOptions.IgnoreCase) Then
                    Dim wort As String = s.Substring(i + 1, s.IndexOf("."c, i + 1) - i - 1).ToLower
                    Hinzufügen(Art.Op, wort, start)
                    i += wort.Length + 2
                ElseIf i + 1 < s.Length AndAlso {"<=", ">=", "<>", "!=", "==", "&&", "||"}.Contains(s.Substring(i, 2)) Then
                    Dim op As String = s.Substring(i, 2)
                    Hinzufügen(Art.Op, If(op = "!=", "<>", If(op = "==", "=", If(op = "&&", "and", If(op = "||", "or", op)))), start)
                    i += 2
                ElseIf "+-*/%=<>!".IndexOf(c) >= 0 Then
                    Hinzufügen(Art.Op, If(c = "!"c, "not", c.ToString), start)
                    i += 1
                ElseIf c = "("c Then
                    Hinzufügen(Art.Auf, "(", start) : i += 1
                ElseIf c = ")"c Then
                    Hinzufügen(Art.Zu, ")", start) : i += 1
                ElseIf c = ","c Then
                    Hinzufügen(Art.Komma, ",", start) : i += 1
                Else
                    Fehler("Unerwartetes Zeichen '" & c & "'", start)
                End If
            End While
            Hinzufügen(Art.Ende, "", s.Length)
        End Sub

        ' Reads a name from position start and returns the position after it. Spaces after a ':'
        ' are dropped ("Vorgangart: Rechnung_I"). Names of variables or fields that hold other
        ' characters (spaces, '-', '/') are found by matching the known names at this position.
        Private Function NameLesen(start As Integer) As Integer
            Dim s As String = formel
            Dim i As Integer = start
            Dim sb As New StringBuilder
            While i < s.Length AndAlso IstNamenszeichen(s(i))
                sb.Append(s(i))
                i += 1
                If s(i - 1) = ":"c Then
                    While i < s.Length AndAlso s(i) = " "c
                        i += 1
                    End While
                End If
            End While
            Dim roh As String = sb.ToString

            Dim j As Integer = i
            While j < s.Length AndAlso Char.IsWhiteSpace(s(j))
                j += 1
            End While
            If j < s.Length AndAlso s(j) = "("c Then
                Hinzufügen(Art.Funktion, roh, start)
                Return i
            End If

            Select Case roh.ToLower
                Case "and", "or", "not"
                    Hinzufügen(Art.Op, roh.ToLower, start)
                    Return i
                Case "true", "false"
                    Hinzufügen(Art.Konstante, roh, start, roh.ToLower = "true")
                    Return i
            End Select

            Dim name As String = If(ll.Variables.Contains(roh) OrElse (mitFeldern AndAlso ll.Fields.Contains(roh)), roh, Nothing)
            If name Is Nothing Then
                Dim länge As Integer = 0
                For Each kandidat In BekannteNamen()
                    If kandidat.Length > länge AndAlso start + kandidat.Length <= s.Length _
                       AndAlso String.Compare(s, start, kandidat, 0, kandidat.Length, StringComparison.OrdinalIgnoreCase) = 0 _
                       AndAlso (start + kandidat.Length = s.Length OrElse Not (Char.IsLetterOrDigit(s(start + kandidat.Length)) OrElse s(start + kandidat.Length) = "_"c)) Then
                        name = kandidat
                        länge = kandidat.Length
                    End If
                Next
                If name IsNot Nothing Then i = start + länge
            End If
            tokens.Add(New Token With {.Art = Art.Bezeichner, .Text = If(name, roh), .Pos = start, .Bekannt = name IsNot Nothing})
            Return i
        End Function

        Private Function BekannteNamen() As IEnumerable(Of String)
            If mitFeldern Then Return ll.Variables.Names.Concat(ll.Fields.Names)
            Return ll.Variables.Names
        End Function

        Private Function Wert(name As String) As Object
            If ll.Variables.Contains(name) Then Return Normalisieren(ll.Variables(name))
            Return Normalisieren(ll.Fields(name))
        End Function

#End Region

#Region "Parser"

        Private Sub Fehler(meldung As String, pos As Integer)
            Throw New ListLabelException(meldung & " (Position " & (pos + 1).ToString & ") in der Formel: " & formel)
        End Sub

        Private Function IstOp(ParamArray ops() As String) As Boolean
            Return tokens(p).Art = Art.Op AndAlso ops.Contains(tokens(p).Text)
        End Function

        Private Sub Erwarten(a As Art, zeichen As String)
            If tokens(p).Art <> a Then Fehler("'" & zeichen & "' erwartet", tokens(p).Pos)
            p += 1
        End Sub

        Private Function Oder(ev As Boolean) As Object
            Dim l As Object = Und(ev)
            While IstOp("or")
                p += 1
                Dim r As Object = Und(ev)
                If ev Then l = Bool(l) OrElse Bool(r)
            End While
            Return l
        End Function

        Private Function Und(ev As Boolean) As Object
            Dim l As Object = Nicht(ev)
            While IstOp("and")
                p += 1
                Dim r As Object = Nicht(ev)
                If ev Then l = Bool(l) AndAlso Bool(r)
            End While
            Return l
        End Function

        Private Function Nicht(ev As Boolean) As Object
            If IstOp("not") Then
                p += 1
                Dim w As Object = Nicht(ev)
                Return If(ev, CObj(Not Bool(w)), Nothing)
            End If
            Return Vergleich(ev)
        End Function

        Private Function Vergleich(ev As Boolean) As Object
            Dim l As Object = Summe(ev)
            If IstOp("=", "<>", "<", "<=", ">", ">=") Then
                Dim op As String = tokens(p).Text
                p += 1
                Dim r As Object = Summe(ev)
                If Not ev Then Return Nothing
                Dim c As Integer = Vergleichen(l, r)
                Select Case op
                    Case "=" : Return c = 0
                    Case "<>" : Return c <> 0
                    Case "<" : Return c < 0
                    Case "<=" : Return c <= 0
                    Case ">" : Return c > 0
                    Case Else : Return c >= 0
                End Select
            End If
            Return l
        End Function

        Private Function Summe(ev As Boolean) As Object
            Dim l As Object = Produkt(ev)
            While IstOp("+", "-")
                Dim op As String = tokens(p).Text
                p += 1
                Dim r As Object = Produkt(ev)
                If Not ev Then Continue While
                If op = "-" Then
                    l = Zahl(l) - Zahl(r)
                ElseIf l Is Nothing AndAlso r Is Nothing Then
                    l = Nothing
                ElseIf (l Is Nothing OrElse TypeOf l Is Double) AndAlso (r Is Nothing OrElse TypeOf r Is Double) Then
                    l = Zahl(l) + Zahl(r)
                ElseIf TypeOf l Is DateTime AndAlso TypeOf r Is Double Then
                    l = CDate(l).AddDays(CDbl(r))
                Else
                    l = Txt(l) & Txt(r)
                End If
            End While
            Return l
        End Function

        Private Function Produkt(ev As Boolean) As Object
            Dim l As Object = Vorzeichen(ev)
            While IstOp("*", "/", "%")
                Dim op As String = tokens(p).Text
                Dim pos As Integer = tokens(p).Pos
                p += 1
                Dim r As Object = Vorzeichen(ev)
                If Not ev Then Continue While
                If op = "*" Then
                    l = Zahl(l) * Zahl(r)
                Else
                    If Zahl(r) = 0 Then Fehler("Division durch 0", pos)
                    l = If(op = "/", Zahl(l) / Zahl(r), Zahl(l) Mod Zahl(r))
                End If
            End While
            Return l
        End Function

        Private Function Vorzeichen(ev As Boolean) As Object
            If IstOp("-", "+") Then
                Dim minus As Boolean = tokens(p).Text = "-"
                p += 1
                Dim w As Object = Vorzeichen(ev)
                If Not ev Then Return Nothing
                Return If(minus, -Zahl(w), Zahl(w))
            End If
            Return Primär(ev)
        End Function

        Private Function Primär(ev As Boolean) As Object
            Dim t As Token = tokens(p)
            Select Case t.Art
                Case Art.Konstante
                    p += 1
                    Return t.Wert
                Case Art.Bezeichner
                    If Not t.Bekannt Then Fehler("Unbekannter Bezeichner '" & t.Text & "'", t.Pos)
                    p += 1
                    Return If(ev, Wert(t.Text), Nothing)
                Case Art.Auf
                    p += 1
                    Dim w As Object = Oder(ev)
                    Erwarten(Art.Zu, ")")
                    Return w
                Case Art.Funktion
                    Return Funktion(ev)
            End Select
            Fehler("Ausdruck erwartet", t.Pos)
            Return Nothing
        End Function

        Private Function Funktion(ev As Boolean) As Object
            Dim t As Token = tokens(p)
            p += 1
            Erwarten(Art.Auf, "(")
            Dim designer As DesignerFunction = ll.DesignerFunctions.Suchen(t.Text)
            Dim grenzen As Integer() = Nothing
            If designer IsNot Nothing Then
                grenzen = {designer.MinimalParameters, designer.MaximalParameters}
            ElseIf Not Eingebaut.TryGetValue(t.Text, grenzen) Then
                ' A function that is neither in Eingebaut nor added through DesignerFunctions
                ' fails here. The List & Label formula language has many more functions, Cond and
                ' Round among them.
                Fehler("Unbekannte Funktion '" & t.Text & "'", t.Pos)
            End If

            Dim args As New List(Of Object)
            If t.Text.ToUpper = "IF" Then
                ' Only the branch the condition picks is computed.
                Dim bedingung As Object = Oder(ev)
                Erwarten(Art.Komma, ",")
                Dim wahr As Boolean = ev AndAlso Bool(bedingung)
                args.Add(Oder(wahr))
                If tokens(p).Art = Art.Komma Then
                    p += 1
                    args.Add(Oder(ev AndAlso Not wahr))
                End If
                Erwarten(Art.Zu, ")")
                If Not ev Then Return Nothing
                If wahr Then Return args(0)
                Return If(args.Count > 1, args(1), "")
            End If

            If tokens(p).Art <> Art.Zu Then
                args.Add(Oder(ev))
                While tokens(p).Art = Art.Komma
                    p += 1
                    args.Add(Oder(ev))
                End While
            End If
            Erwarten(Art.Zu, ")")
            If args.Count < grenzen(0) OrElse args.Count > grenzen(1) Then Fehler("Falsche Anzahl Parameter für '" & t.Text & "'", t.Pos)
            If Not ev Then Return Nothing
            If designer IsNot Nothing Then Return Normalisieren(designer.Ausführen(args))

            Select Case t.Text.ToUpper
                Case "NULLSAFE"
                    Return If(args(0), "")
                Case "VAL"
                    Return Zahl(args(0))
                Case "STR$"
                    Dim nachkomma As Integer = If(args.Count > 2, CInt(Zahl(args(2))), -1)
                    Dim s As String = If(nachkomma >= 0, Zahl(args(0)).ToString("F" & nachkomma.ToString, Inv), Zahl(args(0)).ToString(Inv))
                    If args.Count > 1 AndAlso Zahl(args(1)) > 0 Then s = s.PadLeft(CInt(Zahl(args(1))))
                    Return s
                Case "LEFT$"
                    Dim s As String = Txt(args(0))
                    Return s.Substring(0, Math.Max(0, Math.Min(CInt(Zahl(args(1))), s.Length)))
                Case "MID$"
                    Dim s As String = Txt(args(0))
                    Dim ab As Integer = Math.Max(0, CInt(Zahl(args(1))))
                    If ab >= s.Length Then Return ""
                    If args.Count = 2 Then Return s.Substring(ab)
                    Return s.Substring(ab, Math.Max(0, Math.Min(CInt(Zahl(args(2))), s.Length - ab)))
                Case "STRPOS"
                    Return CDbl(Txt(args(0)).IndexOf(Txt(args(1)), StringComparison.Ordinal))
                Case "STRSUBST$"
                    Dim suche As String = Txt(args(1))
                    Return If(suche = "", Txt(args(0)), Txt(args(0)).Replace(suche, Txt(args(2))))
                Case "CHR$"
                    Return ChrW(CInt(Zahl(args(0)))).ToString
                Case "UPPER$"
                    Return Txt(args(0)).ToUpper
                Case "ATRIM$"
                    Return Txt(args(0)).Trim
                Case "CONTAINS"
                    Return Txt(args(0)).Contains(Txt(args(1)))
                Case "DATE"
                    Return Datum(args(0), t.Pos)
                Case "ADDHOURS"
                    Return Datum(args(0), t.Pos).AddHours(Zahl(args(1)))
                Case Else ' LOCDATE$, LOCTIME$
                    Dim kultur As CultureInfo = If(args.Count > 1, CultureInfo.GetCultureInfo(Txt(args(1))), CultureInfo.CurrentCulture)
                    Return Datum(args(0), t.Pos).ToString(If(t.Text.ToUpper = "LOCDATE$", "d", "T"), kultur)
            End Select
        End Function

#End Region

#Region "Werte"

        Private Shared Function Normalisieren(w As Object) As Object
            If w Is Nothing OrElse TypeOf w Is DBNull Then Return Nothing
            If TypeOf w Is String OrElse TypeOf w Is Boolean OrElse TypeOf w Is DateTime Then Return w
            If TypeOf w Is Byte OrElse TypeOf w Is SByte OrElse TypeOf w Is Short OrElse TypeOf w Is UShort OrElse TypeOf w Is Integer OrElse
               TypeOf w Is UInteger OrElse TypeOf w Is Long OrElse TypeOf w Is ULong OrElse TypeOf w Is Single OrElse TypeOf w Is Double OrElse TypeOf w Is Decimal Then
                Return Convert.ToDouble(w, Inv)
            End If
            Return Convert.ToString(w, Inv)
        End Function

        Private Shared Function Txt(w As Object) As String
            If w Is Nothing Then Return ""
            If TypeOf w Is Double Then Return CDbl(w).ToString(Inv)
            Return w.ToString
        End Function

        Private Shared Function Zahl(w As Object) As Double
            If w Is Nothing Then Return 0
            If TypeOf w Is Double Then Return CDbl(w)
            If TypeOf w Is Boolean Then Return If(CBool(w), 1, 0)
            If TypeOf w Is DateTime Then Return CDate(w).ToOADate
            Return Val(CStr(w))
        End Function

        Private Shared Function Bool(w As Object) As Boolean
            If w Is Nothing Then Return False
            If TypeOf w Is Boolean Then Return CBool(w)
            If TypeOf w Is Double Then Return CDbl(w) <> 0
            Return CStr(w).Trim.ToLower = "true"
        End Function

        Private Function Datum(w As Object, pos As Integer) As DateTime
            If TypeOf w Is DateTime Then Return CDate(w)
            Dim d As DateTime
            If DateTime.TryParse(Txt(w), Inv, DateTimeStyles.None, d) OrElse DateTime.TryParse(Txt(w), CultureInfo.GetCultureInfo("de-DE"), DateTimeStyles.None, d) Then Return d
            Fehler("Kein Datum: '" & Txt(w) & "'", pos)
            Return d
        End Function

        Private Shared Function IstZahlartig(w As Object) As Boolean
            Return w Is Nothing OrElse TypeOf w Is Double OrElse (TypeOf w Is String AndAlso IsNumeric(w))
        End Function

        Private Function Vergleichen(l As Object, r As Object) As Integer
            If TypeOf l Is Boolean OrElse TypeOf r Is Boolean Then Return Bool(l).CompareTo(Bool(r))
            If (TypeOf l Is Double OrElse TypeOf r Is Double) AndAlso IstZahlartig(l) AndAlso IstZahlartig(r) Then Return Zahl(l).CompareTo(Zahl(r))
            If TypeOf l Is DateTime AndAlso TypeOf r Is DateTime Then Return CDate(l).CompareTo(CDate(r))
            Return String.CompareOrdinal(Txt(l), Txt(r))
        End Function

#End Region

    End Class

End Namespace
