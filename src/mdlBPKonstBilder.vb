Imports System.IO

''' <summary>
''' Pictures of the ERP: BPBild_extrahieren writes the picture of a record's picture field
''' (picture 1 is the field Bild, the others Bild&lt;Nummer&gt;) to a file and tells its type and extension.
''' </summary>
Public Module mdlBPKonstBilder

    ''' <summary>
    ''' Input and output of BPBild_extrahieren: the caller fills the SET_ fields and the function
    ''' fills the GET_ fields. It is a Structure passed by value, so the results reach the caller
    ''' only through the returned copy.
    ''' </summary>
    Public Structure BPBildstruktur
        Public SET_Tabellenname As BPTabellenname_Auswahl
        Public SET_BPID As Long
        Public SET_Bildnummer As Integer
        Public SET_IDFeld As String
        Public SET_MitGotoKeySuche As Boolean
        Public SET_Speicherort_mit_Name_ohne_Endung As String
        Public SET_USEQUEUE As Boolean
        Public SET_BPTAB_UND_NUMMER_ALS_INFO As String
        Public GET_Bildtyp As BPBildType
        Public GET_Endung As String
    End Structure

    ''' <summary>
    ''' Opens the Bilder table once and records it under "BILDER" in the shared
    ''' BPTabelleInitialisiert list, following the same steps as BPTabelle_Oeffnen. After
    ''' BPAPP_ComObject_loeschen(True) clears that list, the next call opens the table again. A
    ''' failure is logged, leaves BPBilder as it was and returns False.
    ''' </summary>
    Public Function BPBilder_Initialisieren(Optional MitInit As Boolean = True) As Boolean
        If Not BPTabelleInitialisiert.Contains("BILDER") Then
            Try
                BPBilder = BPapp.DataSetInfos.Item("Bilder").CreateDataSet
            Catch ex As Exception
                Meldung = "Fehler beim Versuch die Tabelle Bilder zu initialisieren." & vbCrLf & ex.Message
                Protokoll.WriteEntry("BPBilder_Initialisieren: " & Meldung, 999)
                Return False
            End Try
            BPTabelleInitialisiert.Add("BILDER")
            BPBilder.First()
        End If
        Return True
    End Function

    ''' <summary>
    ''' Finds the record by its ID (with SET_MitGotoKeySuche; otherwise the current record is
    ''' taken), writes picture SET_Bildnummer to SET_Speicherort_mit_Name_ohne_Endung plus the
    ''' extension of its type and returns the type in GET_Bildtyp / GET_Endung.
    ''' </summary>
    Public Function BPBild_extrahieren(Bild As BPBildstruktur) As BPBildstruktur
        Dim DS As BpNT.AutoDataSet
        ' The dataset is chosen by table. Category choices use BPArtikelKategorien, manufacturer
        ' and address choices use BPAdressen, and every other choice, ARTIKEL and ARTIKELBILD
        ' among them, uses BPArtikel. The chosen dataset must already be open; otherwise the field
        ' access throws and the result is UNKNOWN.
        Select Case Bild.SET_Tabellenname
            Case BPTabellenname_Auswahl.ARTIKELKATEGORIEN, BPTabellenname_Auswahl.ARTIKELKATEGORIENBILD : DS = BPArtikelKategorien
            Case BPTabellenname_Auswahl.HERSTELLER, BPTabellenname_Auswahl.HERSTELLERBILD, BPTabellenname_Auswahl.ADRESSEN : DS = BPAdressen
            Case Else : DS = BPArtikel
        End Select
        ' Resetting the GET_ fields first means a record that isn't found, or an empty field,
        ' returns EMPTY with no extension and writes no file.
        Bild.GET_Bildtyp = BPBildType.EMPTY
        Bild.GET_Endung = ""
        Try
            ' GotoKey moves the current record of the shared dataset and leaves the ID index
            ' selected with no range, and later users of that dataset see this. CInt throws for an
            ' ID outside the Integer range, which ends as UNKNOWN.
            If Bild.SET_MitGotoKeySuche Then
                If DS.IsRanged Then DS.CancelRange()
                DS.Indices("ID").Select()
                DS.SetKey()
                DS.Fields("ID").AsInteger = CInt(Bild.SET_BPID)
                If Not DS.GotoKey() Then Return Bild
            End If
            ' Picture number 1, or any number below 2, reads the field Bild; picture 3 reads
            ' Bild3.
            Dim Daten = DS.Fields(If(Bild.SET_Bildnummer > 1, "Bild" & Bild.SET_Bildnummer.ToString, "Bild")).AsBytes
            If Daten Is Nothing Then Return Bild
            ' The leading bytes are compared with each type's signature in the order below, and
            ' the first matching case wins. For example, data starting FF D8 gives JPEG with
            ' extension "jpg" and is written to SET_Speicherort_mit_Name_ohne_Endung & ".jpg".
            Select Case True
                Case Daten.Length > 3 AndAlso Daten(0) = &HFF AndAlso Daten(1) = &HD8
                    Bild.GET_Bildtyp = BPBildType.JPEG : Bild.GET_Endung = "jpg"
                Case Daten.Length > 4 AndAlso Daten(0) = &H89 AndAlso Daten(1) = &H50 AndAlso Daten(2) = &H4E AndAlso Daten(3) = &H47
                    Bild.GET_Bildtyp = BPBildType.PNG : Bild.GET_Endung = "png"
                Case Daten.Length > 4 AndAlso Daten(0) = &H47 AndAlso Daten(1) = &H49 AndAlso Daten(2) = &H46
                    Bild.GET_Bildtyp = BPBildType.GIF : Bild.GET_Endung = "gif"
                Case Daten.Length > 2 AndAlso Daten(0) = &H42 AndAlso Daten(1) = &H4D
                    Bild.GET_Bildtyp = BPBildType.BITMAP : Bild.GET_Endung = "bmp"
                Case Daten.Length > 4 AndAlso Daten(0) = 0 AndAlso Daten(1) = 0 AndAlso Daten(2) = 1 AndAlso Daten(3) = 0
                    Bild.GET_Bildtyp = BPBildType.ICON : Bild.GET_Endung = "ico"
                Case Daten.Length > 4 AndAlso ((Daten(0) = &HD7 AndAlso Daten(1) = &HCD) OrElse (Daten(0) = 1 AndAlso Daten(1) = 0 AndAlso Daten(2) = 0 AndAlso Daten(3) = 0))
                    Bild.GET_Bildtyp = BPBildType.METAFILE : Bild.GET_Endung = "wmf"
                Case Else
                    Bild.GET_Bildtyp = BPBildType.UNKNOWN
            End Select
            ' Only a recognised type is written. UNKNOWN leaves GET_Endung empty, so no file
            ' appears. An existing file with the same name is overwritten.
            If Bild.GET_Endung <> "" Then File.WriteAllBytes(Bild.SET_Speicherort_mit_Name_ohne_Endung & "." & Bild.GET_Endung, Daten)
        Catch ex As Exception
            ' Any failure, whether in the record search, the field access or the file write, is
            ' logged with the caller's info text and reported as UNKNOWN instead of being thrown.
            Protokoll.WriteErrorEntry("BPBild_extrahieren: " & Bild.SET_BPTAB_UND_NUMMER_ALS_INFO & " " & ex.Message)
            Bild.GET_Bildtyp = BPBildType.UNKNOWN
        End Try
        Return Bild
    End Function

    ''' <summary>A picture or document name usable as a file name: characters a file name can't hold become "_"; without MitEndung the extension is dropped.</summary>
    Public Function BPBildnameKorrektur(Name As String, MitEndung As Boolean) As String
        ' Without MitEndung the directory part is dropped along with the extension:
        ' "Ordner\Bild.png" becomes "Bild". With MitEndung it becomes "Ordner_Bild.png".
        Dim Ergebnis = If(MitEndung, Name, Path.GetFileNameWithoutExtension(Name))
        ' The platform's invalid characters are extended by the ones Windows forbids, so these
        ' also become "_" where the platform list lacks them. Surrounding spaces are trimmed only
        ' after the replacement.
        For Each Zeichen As Char In Path.GetInvalidFileNameChars().Concat({"\"c, "/"c, ":"c, "*"c, "?"c, """"c, "<"c, ">"c, "|"c})
            Ergebnis = Ergebnis.Replace(Zeichen, "_"c)
        Next
        Return Ergebnis.Trim
    End Function

End Module
