Imports System.IO

''' <summary>
''' Programmname und Lizenz des Programms.
''' Einstellungen vom Typ PASSWORD werden in APPPARAMETER als Klartext gehalten, wie STRING.
''' </summary>
Public Module mdlVerschlüsselung

    ''' <summary>Der Programmname; FrmSplashScreen setzt ihn beim Start. Er benennt Datenordner und Datenbankdatei.</summary>
    Public CSProgrammName As String = "ShopConnectFlex6"

    ''' <summary>
    ''' Die Lizenz des Programms. Ohne gültige Lizenz läuft das Programm im DEMO Modus und alle
    ''' Module bleiben aus.
    ''' </summary>
    Public Class ProgrammLizenz
        Public LizenzIstGueltig As Boolean = False
        Public LizenzEndeDatum As Date = Date.MinValue
        ''' <summary>Das Enddatum einer Lizenz muss mindestens dieses Datum erreichen.</summary>
        Public LizenzMindestDatum As Date = Date.MinValue
        Public EnterpriseEdition As Boolean = False
        Public ModulAdressupload As Boolean = False
        Public ModulB2BVorgang As Boolean = False
        Public ModulKundenspezifischePreise As Boolean = False
        Public ModulVorgangPDFupload As Boolean = False
    End Class

    Public CSProgrammLizenz As New ProgrammLizenz

    ''' <summary>
    ''' Sucht die Lizenz im Ordner CommonAppDataFolder\Lizenz. Das Programm kennt kein
    ''' Lizenzdateiformat, das es prüfen könnte; eine gefundene Datei wird daher nicht als gültig
    ''' erkannt. Die Lizenz bleibt ungültig, die Module bleiben aus.
    ''' </summary>
    Public Sub CSProgrammLizenzcheck()
        Dim Ordner As String = Path.Combine(CommonAppDataFolder, "Lizenz")
        Dim MindestDatum As Date = CSProgrammLizenz.LizenzMindestDatum
        CSProgrammLizenz = New ProgrammLizenz With {.LizenzMindestDatum = MindestDatum}

        If Not Directory.Exists(Ordner) Then
            Protokoll.WriteEntry("Lizenz: Der Ordner " & Ordner & " existiert nicht.")
        ElseIf Directory.GetFiles(Ordner).Length = 0 Then
            Protokoll.WriteEntry("Lizenz: Im Ordner " & Ordner & " liegt keine Lizenzdatei.")
        Else
            Protokoll.WriteEntry("Lizenz: Im Ordner " & Ordner & " wurde keine gültige Lizenzdatei gefunden.")
        End If
    End Sub

    ''' <summary>
    ''' True, solange die Lizenz nicht abgelaufen ist und ihr Ende das Mindestdatum erreicht. Sonst
    ''' kommt eine Meldung und False.
    ''' </summary>
    Public Function CheckAblaufdatum(ByVal LizenzEnde As Date) As Boolean
        If LizenzEnde >= Today AndAlso LizenzEnde >= CSProgrammLizenz.LizenzMindestDatum Then Return True
        Meldung = "Die Lizenz von " & CSProgrammName & " ist am " & LizenzEnde.ToShortDateString & " abgelaufen oder gilt nicht für diese Programmversion." & vbCrLf &
                  "Das Programm wird beendet."
        Protokoll.WriteErrorEntry(Meldung)
        MessageBox.Show(Meldung, "Lizenz abgelaufen", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Return False
    End Function

End Module
