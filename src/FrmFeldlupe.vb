''' <summary>
''' Feldlupe (F2): zeigt den Inhalt eines Formelfeldes in einem großen Textfeld. Der Aufrufer legt den
''' Text in txtFeld ab und übernimmt ihn nur bei DialogResult.OK zurück.
''' </summary>
Public Class FrmFeldlupe

End Class
