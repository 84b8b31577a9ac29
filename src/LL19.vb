Imports combit.ListLabel19
Imports FirebirdSql.Data.FirebirdClient
Imports System.Text.RegularExpressions

''' <summary>
''' The shared formula engine object and the helpers around it: which variables a formula uses,
''' the field type of a mapping, the program's own formula functions.
''' </summary>
Public Module LL19

    Public WithEvents LL As ListLabel

    ' A variable in a formula is written TABELLE.FELD; texts in quotes are not searched.
    Private ReadOnly RegexText As New Regex("'[^']*'|""[^""]*""")
    Private ReadOnly RegexBezeichner As New Regex("(?<![\w.:$])[\p{L}_]\w*(?:\.\w+)+(?![\w.$])(?!\s*\()")

    Public Sub LL_Initialisieren()
        LL = New ListLabel
        AddHandler LL.VariableHelpText, AddressOf LL_VariableHelpText
    End Sub

    ''' <summary>Help text in the formula dialog: the value the variable holds right now.</summary>
    Public Sub LL_VariableHelpText(sender As Object, e As VariableHelpTextEventArgs)
        If LL.Variables.Contains(e.VariableName) Then
            e.HelpText = "Vorschauwert: " & Convert.ToString(LL.Variables(e.VariableName))
        ElseIf LL.Fields.Contains(e.VariableName) Then
            e.HelpText = "Wert: " & Convert.ToString(LL.Fields(e.VariableName))
        End If
    End Sub

    ''' <summary>Adds CS_JSON_GetStringValue(Pfad, JSON-Text) to the formula language.</summary>
    Public Sub LL_CS_JSON_Funktionen_Hinzufügen()
        Dim Funktion As New DesignerFunction With {.FunctionName = "CS_JSON_GetStringValue", .MinimalParameters = 2, .MaximalParameters = 2}
        AddHandler Funktion.EvaluateFunction, AddressOf CS_JSON_GetStringValue
        LL.DesignerFunctions.Add(Funktion)
    End Sub

    ''' <summary>
    ''' The value at a path such as "options[0].group" of a JSON text, or "!NV!" when the text is
    ''' no JSON or the path does not exist.
    ''' </summary>
    Private Sub CS_JSON_GetStringValue(sender As Object, e As EvaluateFunctionEventArgs)
        Dim Json As New Chilkat.JsonObject
        Dim Wert As String = Nothing
        If Json.Load(Convert.ToString(e.Parameter2)) Then Wert = Json.StringOf(Convert.ToString(e.Parameter1))
        e.ResultValue = If(Wert, "!NV!")
    End Sub

    ''' <summary>The formula type for a FELDTYP of the field mappings; throws for an unknown one.</summary>
    Public Function LL_GET_Feldtyp(Feldtyp As String) As LlFieldType
        Select Case Feldtyp.Trim.ToUpper
            Case "STRING"
                Return LlFieldType.Text
            Case "INTEGER", "DOUBLE"
                Return LlFieldType.Numeric
            Case "DATE", "DATETIME", "TIMESTAMP"
                Return LlFieldType.Date
            Case "BOOLEAN"
                Return LlFieldType.Boolean
        End Select
        Throw New ArgumentException("unbekannter Feldtyp '" & Feldtyp & "'")
    End Function

    Private Function Bezeichner_Suchen(Formel As String) As List(Of String)
        Dim Liste As New List(Of String)
        For Each Treffer As Match In RegexBezeichner.Matches(RegexText.Replace(Formel, " "))
            If Not Liste.Contains(Treffer.Value, StringComparer.OrdinalIgnoreCase) Then Liste.Add(Treffer.Value)
        Next
        Return Liste
    End Function

    ''' <summary>The variables (TABELLE.FELD) a formula uses, comma-separated.</summary>
    Public Function LL_Get_UsedIdentifierslist(Formel As String) As String
        Return String.Join(",", Bezeichner_Suchen(Formel))
    End Function

    ''' <summary>
    ''' The variables of the given tables (comma-separated list) a formula uses, in upper case.
    ''' </summary>
    Public Function LL_GET_UsedIdentifierslist_Eigen(Tabellen As String, Formel As String) As List(Of String)
        Dim Erlaubt As String() = Tabellen.ToUpper.Split(","c).Select(Function(t) t.Trim).ToArray
        Dim Liste As New List(Of String)
        For Each Bezeichner As String In Bezeichner_Suchen(Formel)
            Bezeichner = Bezeichner.ToUpper
            If Erlaubt.Contains(Bezeichner.Substring(0, Bezeichner.IndexOf("."c))) Then Liste.Add(Bezeichner)
        Next
        Return Liste
    End Function

    ''' <summary>
    ''' The fields of one shop table (e.g. CUSTOMER) that the stored active mappings use, upper
    ''' case and without the table name, so only these are read from the shop.
    ''' </summary>
    Public Function GetAllUsedIdentifiers(Tabelle As String) As List(Of String)
        Dim Liste As New List(Of String)
        Dim Präfix As String = Tabelle.ToUpper & "."
        Using Befehl As New FbCommand("Select UsedIdentifiers from Feldzuweisungen where char_length(UsedIdentifiers)>0 and upper(coalesce(Inaktiv,'False'))<>'TRUE';", FB_Tabellen)
            Using Leser As FbDataReader = Befehl.ExecuteReader()
                While Leser.Read()
                    For Each Bezeichner As String In Leser.GetString(0).ToUpper.Split(","c)
                        Bezeichner = Bezeichner.Trim
                        If Bezeichner.StartsWith(Präfix) AndAlso Bezeichner.Length > Präfix.Length AndAlso Not Liste.Contains(Bezeichner.Substring(Präfix.Length)) Then
                            Liste.Add(Bezeichner.Substring(Präfix.Length))
                        End If
                    Next
                End While
            End Using
        End Using
        Return Liste
    End Function

    Public Sub LL_DebugPrint_Variables()
        For Each Name As String In LL.Variables.Names
            Debug.Print(Name & " = " & Convert.ToString(LL.Variables(Name)))
        Next
    End Sub

End Module
