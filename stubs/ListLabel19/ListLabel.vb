' Stand-in for the List & Label 19 formula engine (combit.ListLabel19), which cannot be had.
' It holds only what the program uses: variables and fields, the formula evaluator, the
' options, the formula dialog (a plain window with a text box) and the variable help event.

Namespace combit.ListLabel19

    Public Enum LlFieldType
        Text = 1
        Numeric = 2
        [Date] = 3
        [Boolean] = 4
    End Enum

    ' The program sets these two options with the same pair of numbers (8 and 9) elsewhere.
    Public Enum LlOption
        HelpAvailable = 8
        SortVariables = 9
    End Enum

    Public Class ListLabelException
        Inherits Exception
        Public Sub New(message As String)
            MyBase.New(message)
        End Sub
    End Class

    ''' <summary>Named values that formulas can read (variables or fields).</summary>
    Public Class VariableCollection
        Private ReadOnly werte As New Dictionary(Of String, Object)(StringComparer.OrdinalIgnoreCase)
        Private ReadOnly namen As New List(Of String)

        Public Sub Add(name As String, value As Object)
            If Not werte.ContainsKey(name) Then namen.Add(name)
            werte(name) = value
        End Sub

        ''' <summary>Each column of the row becomes the variable "table.column".</summary>
        Public Sub AddFromDataRow(row As DataRow)
            For Each spalte As DataColumn In row.Table.Columns
                Add(row.Table.TableName & "." & spalte.ColumnName, row(spalte))
            Next
        End Sub

        Public Sub Clear()
            werte.Clear()
            namen.Clear()
        End Sub

        Public ReadOnly Property Count As Integer
            Get
                Return namen.Count
            End Get
        End Property

        Public ReadOnly Property Names As IList(Of String)
            Get
                Return namen.AsReadOnly()
            End Get
        End Property

        Public Function Contains(name As String) As Boolean
            Return werte.ContainsKey(name)
        End Function

        Default Public ReadOnly Property Item(name As String) As Object
            Get
                Return werte(name)
            End Get
        End Property
    End Class

    Public Class VariableHelpTextEventArgs
        Inherits EventArgs
        Public Sub New(variableName As String)
            Me.VariableName = variableName
        End Sub
        Public ReadOnly Property VariableName As String
        Public Property HelpText As String = ""
    End Class

    Public Class EvaluateFunctionEventArgs
        Inherits EventArgs
        Public Property Parameter1 As Object
        Public Property Parameter2 As Object
        Public Property Parameter3 As Object
        Public Property Parameter4 As Object
        Public Property ParameterCount As Integer
        Public Property ResultValue As Object
    End Class

    ''' <summary>A function the program adds to the formula language.</summary>
    Public Class DesignerFunction
        Public Property FunctionName As String
        Public Property MinimalParameters As Integer
        Public Property MaximalParameters As Integer
        Public Event EvaluateFunction As EventHandler(Of EvaluateFunctionEventArgs)

        Friend Function Ausführen(parameter As List(Of Object)) As Object
            Dim e As New EvaluateFunctionEventArgs With {.ParameterCount = parameter.Count}
            If parameter.Count > 0 Then e.Parameter1 = parameter(0)
            If parameter.Count > 1 Then e.Parameter2 = parameter(1)
            If parameter.Count > 2 Then e.Parameter3 = parameter(2)
            If parameter.Count > 3 Then e.Parameter4 = parameter(3)
            RaiseEvent EvaluateFunction(Me, e)
            Return e.ResultValue
        End Function
    End Class

    Public Class DesignerFunctionCollection
        Private ReadOnly liste As New Dictionary(Of String, DesignerFunction)(StringComparer.OrdinalIgnoreCase)

        Public Sub Add(funktion As DesignerFunction)
            liste(funktion.FunctionName) = funktion
        End Sub

        Friend Function Suchen(name As String) As DesignerFunction
            Dim f As DesignerFunction = Nothing
            liste.TryGetValue(name, f)
            Return f
        End Function
    End Class

    Public Class LlCore
        Private ReadOnly ll As ListLabel
        Private ReadOnly optionen As New Dictionary(Of LlOption, Integer)

        Friend Sub New(owner As ListLabel)
            ll = owner
        End Sub

        Public Sub LlSetOption(optionNr As LlOption, value As Integer)
            optionen(optionNr) = value
        End Sub

        Friend Function LlGetOption(optionNr As LlOption) As Integer
            Dim wert As Integer = 0
            optionen.TryGetValue(optionNr, wert)
            Return wert
        End Function

        ''' <summary>
        ''' Shows the formula dialog. On OK the edited text is handed back in formula and 0 is
        ''' returned; on cancel formula stays as it was and -99 is returned.
        ''' </summary>
        Public Function LlDlgEditLine(parentHandle As IntPtr, ByRef formula As String, fieldType As LlFieldType, title As String, withFunctions As Boolean) As Integer
            Using dlg As New FormelDialog(ll, formula, title)
                Dim besitzer As IWin32Window = Control.FromHandle(parentHandle)
                If dlg.ShowDialog(besitzer) <> DialogResult.OK Then Return -99
                formula = dlg.Formel
                Return 0
            End Using
        End Function
    End Class

    Public Class ListLabel
        Public ReadOnly Property Variables As New VariableCollection
        Public ReadOnly Property Fields As New VariableCollection
        Public ReadOnly Property DesignerFunctions As New DesignerFunctionCollection
        Public ReadOnly Property Core As LlCore

        Public Event VariableHelpText As EventHandler(Of VariableHelpTextEventArgs)

        Public Sub New()
            Core = New LlCore(Me)
        End Sub

        ''' <summary>
        ''' Evaluates a formula over the current variables; the fields are visible too when
        ''' includeFields is True. Throws ListLabelException on a faulty formula.
        ''' </summary>
        Public Function EvaluateExpression(expression As String, includeFields As Boolean) As Object
            Dim ergebnis As Object = New Formelauswertung(Me, expression, includeFields).Auswerten()
            If ergebnis Is Nothing Then Return ""
            Return ergebnis
        End Function

        Friend Function HilfetextHolen(name As String) As String
            Dim e As New VariableHelpTextEventArgs(name)
            RaiseEvent VariableHelpText(Me, e)
            Return e.HelpText
        End Function
    End Class

End Namespace
