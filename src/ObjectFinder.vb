''' <summary>
''' Erzeugt ein Formular dieses Programms aus seinem Klassennamen; der Einstellungsbaum öffnet seine
''' Seiten so. Groß-/Kleinschreibung zählt nicht; gibt es die Klasse nicht, wird eine Ausnahme geworfen.
''' </summary>
Public Class ObjectFinder

    Public Shared Function CreateForm(ByVal Name As String) As Form
        Dim Typ As Type = GetType(ObjectFinder).Assembly.GetType(GetType(ObjectFinder).Namespace & "." & Name, True, True)
        Return CType(Activator.CreateInstance(Typ), Form)
    End Function

End Class
