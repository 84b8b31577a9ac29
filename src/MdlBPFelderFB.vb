''' <summary>The program's own table BPFELDER: the fields of the ERP tables (table, field, type, length, description).</summary>
Public Module MdlBPFelderFB

    ''' <summary>Creates BPFELDER when it is missing.</summary>
    Public Sub BPFelder_TabelleAnlegen()
        If FBExistsTable("BPFELDER") Then Exit Sub
        FBCreateTable("BPFELDER", "BPF", "ID")
        FBCreateTableField("BPFELDER", "TABELLE", FBFeldtypen.TEXT, True, 60)
        FBCreateTableField("BPFELDER", "FELDNAME", FBFeldtypen.TEXT, True, 60)
        FBCreateTableField("BPFELDER", "FELDTYP", FBFeldtypen.TEXT, True, 30)
        FBCreateTableField("BPFELDER", "FELDLAENGE", FBFeldtypen.INTEGER)
        FBCreateTableField("BPFELDER", "FELDBESCHREIBUNG", FBFeldtypen.TEXT, True, 255)
    End Sub

End Module
