''' <summary>
''' Creates the shared dataset for the Bestelleingang table on first use and, unless told not to,
''' binds its ArtNr field, with entries in BPTabelleInitialisiert ensuring each step runs once. Call
''' BPBestelleingang_Initialisieren before using BPBestelleingang or BPBestelleingang_ArtNr.
''' </summary>
Module mdlbpkonstBestelleingang
    Public BPBestelleingang As BpNT.AutoDataSet
    Public BPBestelleingang_ArtNr As BpNT.AutoField = Nothing
    Public Sub BPKonstBestelleingang_init()
        ' A failed field lookup is silently skipped, so BPBestelleingang_ArtNr can remain Nothing.
        On Error Resume Next
        BPBestelleingang_ArtNr = BPBestelleingang.Fields("ArtNr")
    End Sub

    Function BPBestelleingang_Initialisieren(Optional MitInit As Boolean = True) As Boolean
        If Not BPTabelleInitialisiert.Contains("BESTELLEINGANG") Then
            Try
                BPBestelleingang = BPapp.DataSetInfos.Item("Bestelleingang").CreateDataSet
            Catch ex As Exception
                Meldung = "Fehler beim Versuch die Tabelle Bestelleingang zu initialisieren." & vbCrLf
                Meldung &= ex.Message
                Protokoll.WriteEntry("BPBestelleingang_Initialisieren: " & Meldung, 999)

                MsgBox(Meldung, MsgBoxStyle.Critical, "Fehler beim Zugriff auf " & BPProgrammversion)
                Return False
            End Try

            ' The flag is added only after creation succeeds, so a failed attempt is retried on
            ' the next call.
            BPTabelleInitialisiert.Add("BESTELLEINGANG")
            BPBestelleingang.First()
        End If

        ' The binding has its own flag, so a call with MitInit False followed by one with True
        ' still binds the field, exactly once.
        If MitInit And Not BPTabelleInitialisiert.Contains("BESTELLEINGANG_INIT") Then
            BPKonstBestelleingang_init()
            BPTabelleInitialisiert.Add("BESTELLEINGANG_INIT")
        End If

        Return True
    End Function
End Module
