''' <summary>Felder und Selektionsfelder der büro+ Tabelle ARTIKEL.</summary>
Public Module mdlbpkonstArtikel

    ''' <summary>Die Selektionsfelder der Tabelle ARTIKEL (Schlüssel: Feldname, Wert: BPSelFeldStruct).</summary>
    Public BPSelFeldArtikel As New Hashtable

    Public ReadOnly Property BPARTIKEL_ARTNR As Object
        Get
            Return BPArtikel.Fields("ArtNr")
        End Get
    End Property

    Public ReadOnly Property BPARTIKEL_STSCHL As Object
        Get
            Return BPArtikel.Fields("StSchl")
        End Get
    End Property

    Public ReadOnly Property BPARTIKEL_EINH As Object
        Get
            Return BPArtikel.Fields("Einh")
        End Get
    End Property

End Module
