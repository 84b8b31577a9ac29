Imports FirebirdSql.Data.FirebirdClient

''' <summary>
''' States and colours of the sync view, and reading a stored field mapping formula.
''' </summary>
Public Module mdlLL_Felder

    Public Enum Abgleich_Status
        AUS
        GESTARTET
    End Enum

    Public Enum DGVStatustabelle
        ARTIKEL
        BESTELLUNG
    End Enum

    ' In the order of the images 0 to 6 of FrmAbgleich.ImageListDGVFarben.
    Public Enum Meldungsfarbe
        neutral
        hellgrün
        grün
        hellgelb
        gelb
        hellrot
        rot
    End Enum

    ''' <summary>
    ''' The formula of the active mapping for Zieltabelle and Feldname (both without regard to
    ''' case), or "" when there is none. Preisgruppe -100 means any price group.
    ''' </summary>
    Public Function GetFeldzuweisung(Zieltabelle As String, Feldname As String, Preisgruppe As Integer, Transaktion As FbTransaction) As String
        Dim SQL As String = "Select Feldzuweisung from Feldzuweisungen where upper(Zieltabelle)=@Zieltabelle and upper(Feldname)=@Feldname" &
            " and upper(coalesce(Inaktiv,'False'))<>'TRUE'"
        If Preisgruppe <> -100 Then SQL &= " and Preisgruppe=@Preisgruppe"
        Try
            Using Befehl As New FbCommand(SQL, FB_Tabellen, Transaktion)
                Befehl.Parameters.AddWithValue("@Zieltabelle", Zieltabelle.ToUpper)
                Befehl.Parameters.AddWithValue("@Feldname", Feldname.ToUpper)
                If Preisgruppe <> -100 Then Befehl.Parameters.AddWithValue("@Preisgruppe", Preisgruppe.ToString)
                Return Convert.ToString(Befehl.ExecuteScalar()).Trim
            End Using
        Catch ex As Exception
            Protokoll.WriteErrorEntry("GetFeldzuweisung (" & Zieltabelle & "." & Feldname & "): " & ex.Message)
            Return ""
        End Try
    End Function

End Module
