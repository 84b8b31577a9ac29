' Evaluates configurable order-status conditions for one shop order against the current Vorgänge,
' the Vorgangarchiv, the Versand and the Versandarchiv tables, driven by the columns of a workflow
' row (Ablaufrow). It also holds the duplicate-address notification, a database reconnect check
' and a cached lookup of field assignments. The three Bestellstatus functions follow the same
' sequence: read the shop-id field and index names from program parameters, cancel any range,
' select the index, fill the key with "SC6:" plus the shop order id, and call GotoKey. They share
' the module-level cursors BPVorgang, BPVorgangarchiv, BPVersand and BPVersandArchiv, so every
' call moves those cursors. They report through the shared Meldung variable and Protokoll, and the
' Versand check additionally leaves its package numbers in BestellstatusTrackingnummer.
Imports System.IO
Imports System.Math
Imports BpNT
Imports System.Runtime.CompilerServices
Imports System.Security

Module mdlConnectProgramme

    ''' <summary>
    ''' Written only by BestellstatusPruefenVersand on its Versandarchiv path: either the
    ''' comma-joined package numbers, or "" when an archive record was found but must not exist.
    ''' Every other path leaves the value from an earlier call in place.
    ''' </summary>
    Public BestellstatusTrackingnummer As String = ""

#Region "SendMail Playsound aktion"

    ''' <summary>
    ''' Mail and sound are controlled by separate program parameters and run independently of each
    ''' other. Exceptions from either are swallowed, so a failing notification never interrupts the
    ''' caller.
    ''' </summary>
    Public Sub Dubletten_SendMailPlaySoundAktion()
        Dim SendMail As Boolean = FBHashGetProgrammParameter("DublettenSendMail", FBProgramParameterType.BOOLEAN)
        Dim PlaySound As Boolean = FBHashGetProgrammParameter("DublettenPlaySound", FBProgramParameterType.BOOLEAN)
        Dim DubletteKlangdatei As String = FBHashGetProgrammParameter("DublettenKLANGDATEI", FBProgramParameterType.STRING)

        Dim RetVal As String = ""


        If SendMail Then
            Try
                ' The subject is built from the running assembly's name. If the call throws,
                ' RetVal keeps its initial "" and the check below logs an error with no detail
                ' text.
                RetVal = SendSMTPeMail(SMTPProtokollParameter.Mailto, SMTPProtokollParameter.Mailfrom, "Adressdublette im " + System.Reflection.Assembly.GetExecutingAssembly().GetName().Name, "Adressdublette gefunden", SMTPProtokollParameter.SMTPServer, SMTPProtokollParameter.Prio, Nothing, SMTPProtokollParameter.AuthUser, SMTPProtokollParameter.AuthPassword, SMTPProtokollParameter.SMTPPort, "", SMTPProtokollParameter.EnableSSL)
            Catch ex As Exception

            End Try
            ' Success is recognised only by an exact match with this message text from
            ' SendSMTPeMail; any other returned text is written to the error log.
            If RetVal <> "Mail wurde verschickt." Then Protokoll.WriteErrorEntry("Adressdublette Emailversand: " + RetVal)
        End If

        If PlaySound Then
            Try
                ' Background mode returns at once without waiting for the sound to finish. A
                ' missing file only produces a log entry and overwrites the shared Meldung.
                If System.IO.File.Exists(DubletteKlangdatei) Then
                    My.Computer.Audio.Play(DubletteKlangdatei, AudioPlayMode.Background)
                Else
                    Meldung = "Kann die angegebene Klangdatei nicht finden."
                    Protokoll.WriteErrorEntry("Dubletten Klang abspielen: " + Meldung)
                End If
            Catch ex As Exception

            End Try
        End If
    End Sub

#End Region


    ''' <summary>
    ''' Result of BestellstatusPruefenVorgangArchiv. BPBelegNr is non-empty only when
    ''' BedingungVorgangArchiv_erfüllt is True, because the function clears it on every failing
    ''' path.
    ''' </summary>
    Structure BestellstatusVorgangArchivStruktur
        Public BedingungVorgangArchiv_erfüllt As Boolean
        Public BPBelegNr As String
    End Structure


    ''' <summary>
    ''' OderVorgang switches every column read from Ablaufrow to its "...OR" twin, so one row
    ''' carries two alternative condition sets. The result is True in three cases: the search art is
    ''' "-----"; it is "KEIN VORGANG VORHANDEN" and no record has this shop id; or a record with
    ''' this shop id and Art exists and passes both the gebucht and the erledigt checks.
    ''' </summary>
    Public Function BestellstatusPruefenVorgang(Ablaufrow As DataRow, ShopOrderID As String, ShopAuftragnummer As String, OderVorgang As Boolean) As Boolean

        '// Bedingungen im Vorgang erfüllt, oder nicht erfüllt.
        '// Keine Überprüfung der Archivs - das geschieht in einer anderen methode.

        Dim Bedingung_Vorgang_erfüllt As Boolean

        Dim Suchvorgangart As String
        Dim SuchvorgangartNr As Integer
        Dim BV_gebuchtKZ As String
        Dim BV_Erledigt_KZ As String

        Dim prüfen_GebuchtKz As Boolean
        Dim prüfen_ErledigtKZ As Boolean
        Dim Vorgang_gefunden As Boolean
        Dim WShopID As String
        Dim WShopIDIndex As String

        ' The field name and index name are configurable and upper-cased. When a parameter is
        ' empty, "WShopID" is used and also stored, so later calls read the stored value instead
        ' of repeating the default.
        WShopID = FBGetProgrammParameter("BPVorgang_WSHOPIDFeld", FBProgramParameterType.STRING, "APPPARAMETER", Nothing).ToString.ToUpper
        WShopIDIndex = FBGetProgrammParameter("BPVorgang_WSHOPIDIndex", FBProgramParameterType.STRING, "APPPARAMETER", Nothing).ToString.ToUpper

        If WShopID = "" Then
            WShopID = "WShopID"
            FBSetProgrammParameter("BPVorgang_WSHOPIDFeld", FBProgramParameterType.STRING, "WShopID", "APPPARAMETER", Nothing)
        End If

        If WShopIDIndex = "" Then
            WShopIDIndex = "WShopID"
            FBSetProgrammParameter("BPVorgang_WSHOPIDIndex", FBProgramParameterType.STRING, "WShopID", "APPPARAMETER", Nothing)
        End If


        If Not OderVorgang Then
            Suchvorgangart = StringNOTDBNull(Ablaufrow("VVart"), "").Trim
        Else
            Suchvorgangart = StringNOTDBNull(Ablaufrow("VVartOR"), "").Trim
        End If

        ' Val takes the leading number of the configured text, so a value like "10 Auftrag" yields
        ' 10. Text without a leading number yields 0.
        SuchvorgangartNr = Val(Suchvorgangart)

        ' "-----" means no condition at all. It is checked before any table access, so no cursor
        ' moves in this case.
        If Suchvorgangart = "-----" Then
            Bedingung_Vorgang_erfüllt = True
            Meldung = "Die zu suchende Vorgangart in den aktuellen Vorgängen steht auf '-----' - Diese Bedingung ist in jedem Fall erfüllt."
            Protokoll.WriteEntryProcedure(Meldung, 10)
            Return Bedingung_Vorgang_erfüllt
        End If

        ' With KeyFieldCount set to 1, only the shop-id part of the key is matched, so a record of
        ' any Art counts as existing.
        If Suchvorgangart = "KEIN VORGANG VORHANDEN" Then

            Meldung = "Suche nach Auftragsnummer: " + ShopAuftragnummer + " (ID:" + ShopOrderID + ") in den aktuellen Vorgängen (darf es nicht geben!)"

            ' Cancelling the range lets GotoKey search the whole table rather than a range left by
            ' an earlier call on the same shared cursor.
            If BPVorgang.IsRanged Then
                BPVorgang.CancelRange()
            End If

            BPVorgang.First()
            BPVorgang.Indices(WShopIDIndex).Select()
            BPVorgang.SetKey()
            BPVorgang.KeyFieldCount = 1
            ' The key value is the fixed prefix "SC6:" followed by the trimmed shop order id.
            ' Stored records must carry exactly this form to be found.
            BPVorgang.Fields(WShopID).AsString = "SC6:" + ShopOrderID.Trim

            If BPVorgang.GotoKey = False Then
                Meldung = "Laut Einstellung darf kein Vorgang in den aktuellen Vorgängen gefunden werden - diese Bedingung ist erfüllt."
                Bedingung_Vorgang_erfüllt = True
            Else
                Meldung = "Bedingung ist, dass kein Vorgang gefunden wird - es wurde aber einer gefunden (" + StringNOTDBNull(BPVorgang_BelegNr.Text, "") + ")"
            End If

            Protokoll.WriteEntryProcedure(Meldung, 10)
            Return Bedingung_Vorgang_erfüllt


        End If


        Meldung = "Suche nach der Vorgangart: " + Suchvorgangart + "(" + SuchvorgangartNr.ToString + "), Auftragsnummer: " + ShopAuftragnummer + " (ID:" + ShopOrderID + ") in den aktuellen Vorgängen."
        Protokoll.WriteEntryProcedure(Meldung, 10)

        If BPVorgang.IsRanged Then
            BPVorgang.CancelRange()
        End If

        ' Unlike the "KEIN VORGANG VORHANDEN" lookup, this one also puts the numeric Art into the
        ' key buffer, so the record must match both the shop id and the search art.
        BPVorgang.First()
        BPVorgang.Indices(WShopIDIndex).Select()
        BPVorgang.SetKey()
        BPVorgang.Fields(WShopID).AsString = "SC6:" + ShopOrderID.Trim
        BPVorgang.Fields("Art").AsInteger = SuchvorgangartNr

        ' Starting at False means the result is False whenever the gebucht check fails or the
        ' erledigt column holds none of the three recognised texts.
        prüfen_ErledigtKZ = False
        If BPVorgang.GotoKey Then

            Meldung = "Ein passender Vorgang wurde gefunden (" + StringNOTDBNull(BPVorgang_BelegNr.Text, "") + ")"
            Vorgang_gefunden = True
        Else
            Meldung = "Ein passender Vorgang wurde nicht gefunden."
            Vorgang_gefunden = False

        End If

        Protokoll.WriteEntryProcedure(Meldung, 10)

        If Vorgang_gefunden Then
            ' Kriterien: gebuchtKZ
            If Not OderVorgang Then
                BV_gebuchtKZ = StringNOTDBNull(Ablaufrow("VGebuchtKZ"), "")
            Else
                BV_gebuchtKZ = StringNOTDBNull(Ablaufrow("VGebuchtKZOR"), "")
            End If

            ' The gebucht column has three outcomes: "ist gesetzt", "ist nicht gesetzt", and any
            ' other text, including an empty one, which counts as no requirement. A null GebuchtKz
            ' field is read as False.
            If BV_gebuchtKZ = "ist gesetzt" Then
                If BooleanNotDBnull(BPVorgang.Fields("GebuchtKz").Value, False) = True Then
                    prüfen_GebuchtKz = True
                    Meldung = "Bedingung ist, dass der Vorgang gebucht ist - er ist es. (Bedingung erfüllt)"

                Else
                    prüfen_GebuchtKz = False
                    Meldung = "Bedingung ist, dass der Vorgang gebucht ist - er ist es aber NICHT. (Bedingung nicht erfüllt)"
                End If
            ElseIf BV_gebuchtKZ = "ist nicht gesetzt" Then
                If BooleanNotDBnull(BPVorgang.Fields("GebuchtKz").Value, False) = False Then
                    prüfen_GebuchtKz = True
                    Meldung = "Bedingung ist, dass der Vorgang nicht gebucht ist - er ist es. (Bedingung erfüllt)"

                Else
                    prüfen_GebuchtKz = False
                    Meldung = "Bedingung ist, dass der Vorgang nicht gebucht ist - er ist aber gebucht. (Bedingung nicht erfüllt)"

                End If

            Else
                prüfen_GebuchtKz = True
                Meldung = "es ist egal, ob der Vorgang gebucht ist oder nicht."
            End If

            Protokoll.WriteEntryProcedure(Meldung, 10)

            If prüfen_GebuchtKz = True Then

                ' Kriterien: Ist Erledigt KZ
                If Not OderVorgang Then
                    BV_Erledigt_KZ = StringNOTDBNull(Ablaufrow("VErledigtKz"), "")
                Else
                    BV_Erledigt_KZ = StringNOTDBNull(Ablaufrow("VErledigtKzOR"), "")
                End If

                ' Unlike the gebucht check, "don't care" must be spelled exactly "egal". An empty
                ' or unknown value leaves prüfen_ErledigtKZ False, so the whole condition fails.
                If BV_Erledigt_KZ = "ist gesetzt" Then

                    If BooleanNotDBnull(BPVorgang.Fields("ErledigtKZ").Value, False) = True Then
                        Meldung = "Der Vorgang muss als 'erledigt' gekennzeichnet sein - er ist es. (Bedingung erfüllt)"
                        prüfen_ErledigtKZ = True
                    Else
                        Meldung = "Der Vorgang ist muss als 'erledigt' gekennzeichnet sein - er ist es aber nicht. (Bedingung nicht erfüllt)"
                        prüfen_ErledigtKZ = False
                    End If

                ElseIf BV_Erledigt_KZ = "ist nicht gesetzt" Then

                    If BooleanNotDBnull(BPVorgang.Fields("ErledigtKZ").Value, False) = False Then
                        prüfen_ErledigtKZ = True
                        Meldung = "Der Vorgang darf nicht auf erledigt gesetzt sein. (Bedingung erfüllt)"
                    Else
                        Meldung = "Der Vorgang darf nicht auf erledigt gesetzt sein - er ist er aber. (Bedingung nicht erfüllt)"
                        prüfen_ErledigtKZ = False
                    End If

                ElseIf BV_Erledigt_KZ = "egal" Then
                    prüfen_ErledigtKZ = True
                    Meldung = "Es wird nicht geprüft, ob der Vorgang auf 'erledigt' gesetzt ist."
                End If

                Protokoll.WriteEntryProcedure(Meldung, 10)
            End If

            ' Both flag checks must hold. When no matching record was found, this is never reached
            ' and the function returns the default False.
            If prüfen_ErledigtKZ And prüfen_GebuchtKz Then

                Bedingung_Vorgang_erfüllt = True

            End If
        End If

        Return Bedingung_Vorgang_erfüllt

    End Function


    ''' <summary>
    ''' Archive counterpart of BestellstatusPruefenVorgang, reading the "VA..." columns and
    ''' returning the found archive Belegnr alongside the result. It adds the VANichtVorhanden flag:
    ''' when that flag is set, finding a matching archive record makes the condition fail.
    ''' </summary>
    Public Function BestellstatusPruefenVorgangArchiv(Ablaufrow As DataRow, ShopOrderID As String, ShopAuftragnummer As String, OderVorgang As Boolean) As BestellstatusVorgangArchivStruktur

        '// Bedingungen im Vorgang erfüllt, oder nicht erfüllt.
        '// Keine Überprüfung der Archivs - das geschieht in einer anderen methode.


        Dim Suchvorgangart As String
        Dim SuchvorgangartNr As Integer
        Dim BPBelegNr As String


        Dim prüfen_GebuchtKz As Boolean
        Dim prüfen_ErledigtKZ As Boolean
        Dim Vorgang_gefunden As Boolean
        Dim BV_gebuchtKZ As String
        Dim BV_Erledigt_KZ As String

        Dim WShopID As String
        Dim WShopIDIndex As String

        WShopID = FBGetProgrammParameter("BPVorgang_WSHOPIDFeld", FBProgramParameterType.STRING, "APPPARAMETER", Nothing).ToString.ToUpper
        WShopIDIndex = FBGetProgrammParameter("BPVorgang_WSHOPIDIndex", FBProgramParameterType.STRING, "APPPARAMETER", Nothing).ToString.ToUpper

        If WShopID = "" Then
            WShopID = "WShopID"
            FBSetProgrammParameter("BPVorgang_WSHOPIDFeld", FBProgramParameterType.STRING, "WShopID", "APPPARAMETER", Nothing)
        End If

        If WShopIDIndex = "" Then
            WShopIDIndex = "WShopID"
            FBSetProgrammParameter("BPVorgang_WSHOPIDIndex", FBProgramParameterType.STRING, "WShopID", "APPPARAMETER", Nothing)
        End If


        ' Starts as not fulfilled with an empty Belegnr, so every early return below reports
        ' failure unless a branch explicitly sets it.
        Dim Rückgabe As New BestellstatusVorgangArchivStruktur
        Rückgabe.BedingungVorgangArchiv_erfüllt = False
        Rückgabe.BPBelegNr = ""


        If Not OderVorgang Then
            Suchvorgangart = StringNOTDBNull(Ablaufrow("VAVart"), "")
        Else
            Suchvorgangart = StringNOTDBNull(Ablaufrow("VAVartOR"), "")
        End If

        SuchvorgangartNr = Val(Suchvorgangart)

        If Suchvorgangart = "-----" Then
            Rückgabe.BedingungVorgangArchiv_erfüllt = True
            Meldung = "Die zu suchende Vorgangart im Vorgangarchiv steht auf '-----' - Diese Bedingung ist in jedem Fall erfüllt."
            Protokoll.WriteEntryProcedure(Meldung, 10)
            Return Rückgabe
        End If


        ' Same existence test as in the current Vorgänge, but against BPVorgangarchiv, with only
        ' the shop-id part of the key matched.
        If Suchvorgangart = "KEIN VORGANG VORHANDEN" Then
            If BPVorgangarchiv.IsRanged Then
                BPVorgangarchiv.CancelRange()
            End If

            BPVorgangarchiv.First()
            BPVorgangarchiv.Indices(WShopIDIndex).Select()
            BPVorgangarchiv.SetKey()
            BPVorgangarchiv.KeyFieldCount = 1
            BPVorgangarchiv.Fields(WShopID).AsString = "SC6:" + ShopOrderID.Trim

            If BPVorgangarchiv.GotoKey = False Then
                Meldung = "Laut Einstellung darf kein Vorgang im Vorgangarchiv gefunden werden - (Bedingung erfüllt)"
                Rückgabe.BedingungVorgangArchiv_erfüllt = True

            Else
                Meldung = "Bedingung ist, dass kein Vorgang im Vorgangarchiv gefunden wird - es wurde aber einer gefunden (" + StringNOTDBNull(BPVorgang_BelegNr.Text, "") + ")"
            End If

            Protokoll.WriteEntryProcedure(Meldung, 10)
            Return Rückgabe
        End If


        Meldung = "Suche nach der Vorgangart: " + Suchvorgangart + "(" + SuchvorgangartNr.ToString + "), Auftragsnummer: " + ShopAuftragnummer + " (ID:" + ShopOrderID + ") im Vorgangarchiv"
        Protokoll.WriteEntryProcedure(Meldung, 10)

        If BPVorgangarchiv.IsRanged Then
            BPVorgangarchiv.CancelRange()
        End If

        BPVorgangarchiv.First()
        BPVorgangarchiv.Indices(WShopIDIndex).Select()
        BPVorgangarchiv.SetKey()
        BPVorgangarchiv.Fields(WShopID).AsString = "SC6:" + ShopOrderID.Trim
        ' Fills the Art part of the key, so the archive record must match both the shop id and the
        ' search art.
        BPVorgangarchiv_Art.AsInteger = SuchvorgangartNr


        prüfen_ErledigtKZ = False

        If BPVorgangarchiv.GotoKey Then
            ' The Belegnr is read right after GotoKey, while the cursor still sits on the matching
            ' record.
            BPBelegNr = StringNOTDBNull(BPVorgangarchiv_Belegnr.Text, "")
            Meldung = "Ein passender Vorgang wurde gefunden (" + BPBelegNr + ")"
            Rückgabe.BPBelegNr = BPBelegNr
            Vorgang_gefunden = True
        Else
            Meldung = "Ein passender Vorgang wurde nicht gefunden."
            Vorgang_gefunden = False

        End If

        Protokoll.WriteEntryProcedure(Meldung, 10)

        'Checke Vorgang archiv NICHT vorhanden - mit gefundenem Vorgang:
        If Vorgang_gefunden = True Then
            ' The OderVorgang switch picks "VANichtVorhandenOR" or "VANichtVorhanden". When that
            ' flag is set, a found record means failure: Vorgang_gefunden is reset, so the flag
            ' checks are skipped and the result stays not fulfilled.
            If BooleanNotDBnull(Ablaufrow(If(OderVorgang, "VANichtVorhandenOR", "VANichtVorhanden")), False) Then
                Meldung = "Ein Vorgang im Archiv wurde gefunden - diese Vorgangart darf aber nicht vorkommen - Bedingung nicht erfüllt."
                Protokoll.WriteEntryProcedure(Meldung, 10)
                Vorgang_gefunden = False
                Rückgabe.BPBelegNr = ""
            End If
        End If

        If Vorgang_gefunden Then
            Meldung = "Ein passender Vorgang wurde gefunden."
            Protokoll.WriteEntryProcedure(Meldung, 10)

            ' Same three-way rule as in the current Vorgänge: an unrecognised or empty value means
            ' no gebucht requirement.
            BV_gebuchtKZ = StringNOTDBNull(Ablaufrow(If(OderVorgang, "VAGebuchtKZOR", "VAGebuchtKZ")), "")


            If BV_gebuchtKZ = "ist gesetzt" Then
                If BooleanNotDBnull(BPVorgangarchiv.Fields("GebuchtKZ").Value, False) = True Then
                    prüfen_GebuchtKz = True
                    Meldung = "Bedingung ist, dass der Vorgang gebucht ist - er ist es. (Bedingung erfüllt)"

                Else
                    prüfen_GebuchtKz = False
                    Meldung = "Bedingung ist, dass der Vorgang gebucht ist - er ist es NICHT. (Bedingung nicht erfüllt)"
                End If
            ElseIf BV_gebuchtKZ = "ist nicht gesetzt" Then
                If BooleanNotDBnull(BPVorgangarchiv.Fields("GebuchtKZ").Value, False) = False Then
                    prüfen_GebuchtKz = True
                    Meldung = "Bedingung ist, dass der Vorgang nicht gebucht ist - er ist es. (Bedingung erfüllt)"

                Else
                    prüfen_GebuchtKz = False
                    Meldung = "Bedingung ist, dass der Vorgang nicht gebucht ist - er ist aber gebucht. (Bedingung nicht erfüllt)"

                End If

            Else
                prüfen_GebuchtKz = True
                Meldung = "es ist egal, ob der Vorgang gebucht ist oder nicht."
            End If

            Protokoll.WriteEntryProcedure(Meldung, 10)


            If prüfen_GebuchtKz Then

                ' As before, only "ist gesetzt", "ist nicht gesetzt" and "egal" can make the
                ' erledigt check pass.
                BV_Erledigt_KZ = StringNOTDBNull(Ablaufrow(If(OderVorgang, "VAErledigtKzOR", "VAErledigtKz")), "")

                If BV_Erledigt_KZ = "ist gesetzt" Then

                    If BooleanNotDBnull(BPVorgangarchiv.Fields("ErledigtKZ").Value, False) = True Then
                        Meldung = "Der Vorgang muss als 'erledigt' gekennzeichnet sein - er ist es. (Bedingung erfüllt)"
                        prüfen_ErledigtKZ = True
                    Else
                        Meldung = "Der Vorgang ist muss als 'erledigt' gekennzeichnet sein - er ist es nicht. (Bedingung nicht erfüllt)"
                        prüfen_ErledigtKZ = False
                    End If

                ElseIf BV_Erledigt_KZ = "ist nicht gesetzt" Then

                    If BooleanNotDBnull(BPVorgangarchiv.Fields("ErledigtKZ").Value, False) = False Then
                        prüfen_ErledigtKZ = True
                        Meldung = "Der Vorgang darf nicht auf erledigt gesetzt sein - OK. (Bedingung erfüllt)"

                    Else
                        Meldung = "Der Vorgang darf nicht auf erledigt gesetzt sein - das ist er aber. - NICHT OK (Bedingung nicht erfüllt)"
                        prüfen_ErledigtKZ = False

                    End If

                ElseIf BV_Erledigt_KZ = "egal" Then
                    prüfen_ErledigtKZ = True
                    Meldung = "Es wird nicht geprüft, ob der Vorgang auf 'erledigt' gesetzt ist. (Bedingung erfüllt)"
                End If

                Protokoll.WriteEntryProcedure(Meldung, 10)

            End If

            If prüfen_ErledigtKZ And prüfen_GebuchtKz Then

                Rückgabe.BedingungVorgangArchiv_erfüllt = True

            End If
        End If

        ' A found Belegnr is returned only together with success. For example, if record "A123" is
        ' found but its gebucht check fails, the caller receives "".
        If Rückgabe.BedingungVorgangArchiv_erfüllt = False Then
            Rückgabe.BPBelegNr = ""
        End If
        Return Rückgabe

    End Function


    ''' <summary>
    ''' Works in two stages. It first collects the Belegnr of every Vorgangarchiv record carrying
    ''' this shop id, then looks those numbers up in Versand, or in Versandarchiv when
    ''' VersandArchivpruefen is True. The "NichtVorhanden" flag inverts the expected outcome: with
    ''' it set, success means no shipping record was found.
    ''' </summary>
    Public Function BestellstatusPruefenVersand(Ablaufrow As DataRow, ShopOrderID As String, ShopAuftragnummer As String, VersandArchivpruefen As Boolean) As Boolean
        'Einlesen der Structur:
        'worst case: ein Vorgang/Auftrag wird in den Vorgängen gefunden, es wird (employiert durch die Einstellung) kein Vorgangsarchiv gesucht. es kann daher keine relevante Belegnr. gemeldet werden. 

        Dim VsdNichtVorhanden As Boolean
        ' Despite its name, this set holds archive Belegnummern. Being a HashSet, it drops
        ' duplicates, so each number is looked up only once.
        Dim PaketNummern As New HashSet(Of String)
        ' Collects the non-blank PktNr values of every Versandarchiv row matching a found Belegnr.
        ' These are joined into BestellstatusTrackingnummer at the end.
        Dim AlleBPPaketnummern As New HashSet(Of String)
        Dim VsdBelegnrVorhanden As Boolean
        Dim BPBelegnr As String
        Dim BestenthaltendeBelegarten As String
        Dim BPBelegArt As String
        Dim BestenthaltendeBelegart As Integer
        Dim WShopID As String
        Dim WShopIDIndex As String

        WShopID = FBGetProgrammParameter("BPVorgang_WSHOPIDFeld", FBProgramParameterType.STRING, "APPPARAMETER", Nothing).ToString.ToUpper
        WShopIDIndex = FBGetProgrammParameter("BPVorgang_WSHOPIDIndex", FBProgramParameterType.STRING, "APPPARAMETER", Nothing).ToString.ToUpper

        If WShopID = "" Then
            WShopID = "WShopID"
            FBSetProgrammParameter("BPVorgang_WSHOPIDFeld", FBProgramParameterType.STRING, "WShopID", "APPPARAMETER", Nothing)
        End If

        If WShopIDIndex = "" Then
            WShopIDIndex = "WShopID"
            FBSetProgrammParameter("BPVorgang_WSHOPIDIndex", FBProgramParameterType.STRING, "WShopID", "APPPARAMETER", Nothing)
        End If

        ' VersandArchivpruefen chooses which flag column applies: VsdNichtVorhanden for Versand,
        ' or VsdaNichtVorhanden for Versandarchiv.
        If VersandArchivpruefen = False Then

            VsdNichtVorhanden = BooleanNotDBnull(Ablaufrow("VsdNichtVorhanden"), False)
            BestenthaltendeBelegarten = ""

            ' With an empty Belegarten value, BestenthaltendeBelegart becomes 0, which disables
            ' the Art filter in the collection loop below.
            If BestenthaltendeBelegarten = "" Or BestenthaltendeBelegarten = "-----" Then
                BestenthaltendeBelegart = 0
                Protokoll.WriteEntryProcedure("Die Belegart, aus der der Versanddatensatz generiert wurde spielt keine Rolle - alle Belegarten werden geprüft.", 10)
            Else
                BestenthaltendeBelegart = Left(BestenthaltendeBelegarten, InStr(BestenthaltendeBelegarten, " "))
                Protokoll.WriteEntryProcedure("Die Belegart, aus der der Versanddatensatz generiert wurde ist die: " + BestenthaltendeBelegart.ToString + ",10", 999)
            End If

        Else

            VsdNichtVorhanden = BooleanNotDBnull(Ablaufrow("VsdaNichtVorhanden"), False)
            BestenthaltendeBelegarten = ""

            If BestenthaltendeBelegarten = "" Or BestenthaltendeBelegarten = "-----" Then
                BestenthaltendeBelegart = 0
                Protokoll.WriteEntryProcedure("Die Belegart, nach der im Versandarchiv gesucht werden soll spielt keine Rolle - alle Belegarten werden geprüft.", 10)
            Else
                BestenthaltendeBelegart = Left(BestenthaltendeBelegarten, InStr(BestenthaltendeBelegarten, " "))
                Protokoll.WriteEntryProcedure("Die Belegart, nach der im Versandarchiv gesucht werden soll ist die: " + BestenthaltendeBelegart.ToString + ",10", 999)
            End If

        End If


        Meldung = "Im Vorgangarchiv wird nach einem Beleg mit WebshopID: SC6:" + ShopOrderID.ToString + " gesucht um daraus die Belegnummer zu bekommen um diese dann im Versand / Versandarchiv zu finden."
        Protokoll.WriteEntryProcedure(Meldung, 999)

        If BPVorgangarchiv.IsRanged Then BPVorgangarchiv.CancelRange()

        BPVorgangarchiv.First()

        BPVorgangarchiv.Indices(WShopIDIndex).Select()
        BPVorgangarchiv.SetKey()
        ' Only the shop-id field is part of the key, so GotoKey lands on the first archive record
        ' with this id, whatever its Art.
        BPVorgangarchiv.Fields(WShopID).AsString = "SC6:" + ShopOrderID.ToString
        BPVorgangarchiv.KeyFieldCount = 1

        If BPVorgangarchiv.GotoKey = False Then
            VsdBelegnrVorhanden = False
        Else

            ' Walks forward from the first hit for as long as the shop-id field still holds the
            ' same value. This relies on the selected index keeping records with equal ids next to
            ' each other, and it stops at end of table.
            Do Until BPVorgangarchiv.Eof Or BPVorgangarchiv.Fields(WShopID).AsString <> "SC6:" + ShopOrderID
                BPBelegnr = StringNOTDBNull(BPVorgangarchiv.Fields("Belegnr").Text, "")

                ' A Belegart of 0 lets every record through. Otherwise, only records whose Art
                ' equals it are collected.
                If BestenthaltendeBelegart <> 0 AndAlso IntegerNotDBNull(BPVorgangarchiv.Fields("Art").Value, 0) <> BestenthaltendeBelegart Then
                    Protokoll.WriteEntryProcedure("  Die Belegart des Belegs mit der Nummer: " + BPBelegnr + " ist keine relevante Belegart und wird nicht geprüft.", 10)
                Else

                    PaketNummern.Add(BPBelegnr)

                    Protokoll.WriteEntryProcedure("Die Belegnummer: " + BPBelegnr + " wurde im Vorgangarchiv gefunden - nach der wird im Versand bzw. Versandarchiv gesucht", 10)
                End If

                BPVorgangarchiv.Next()
            Loop

            If PaketNummern.Count > 0 Then
                VsdBelegnrVorhanden = True
            Else
                VsdBelegnrVorhanden = False
            End If

        End If

        '////Auswertung der Suche nach der Belegnr:
        If VsdBelegnrVorhanden = False Then
            '////////////// suche nach Belegnummer erfolglos //////////////
            Meldung = "Es kann kein passender Beleg zum Shop-Auftrag: " + ShopAuftragnummer + " mit der angegebenenen Belegart im Vorgangarchiv gefunden werden."

            ' With no Belegnr found, nothing can exist in shipping either, so the result is True
            ' only when the configuration demands absence.
            If VsdNichtVorhanden = True Then
                Meldung = Meldung + vbCrLf + "Im Versand kann der Beleg somit auch nicht vorhanden sein - Bedingung ist erfüllt."
                Protokoll.WriteEntryProcedure(Meldung, 999)
                Return True
            Else
                Protokoll.WriteEntryProcedure(Meldung, 999)
                Return False
            End If

        Else
            '////////////// suche nach Belegnummer ist erfolgreich gewesen //////////////

            VsdBelegnrVorhanden = False

            ' From here on, VsdBelegnrVorhanden is reused to mean that at least one Belegnr was
            ' found in the Versandarchiv.
            If VersandArchivpruefen = False Then

                ' The first Belegnr found in Versand decides the result immediately, and any
                ' remaining numbers are not looked up. Only when none is found does the code fall
                ' through to the absence rule below.
                For Each BPBelegnr In PaketNummern
                    Protokoll.WriteEntry("Im Versand wird die Belegnummer: " + BPBelegnr + " gesucht...", 999)

                    ' The Belegnr index is selected before positioning, so the key set next is
                    ' read against that index.
                    BPVersand.Indices("Belegnr").Select()
                    BPVersand.First()
                    BPVersand.SetKey()
                    BPVersand.Fields("BelegNr").AsString = BPBelegnr

                    If BPVersand.GotoKey Then
                        Meldung = "Die Belegnummer: " + BPBelegnr + " wurde im Versand gefunden."

                        If VsdNichtVorhanden = True Then
                            Meldung = Meldung + vbCrLf + "Im Versand darf es keinen Beleg zur Shopbestellung geben ! Prüfbedingung ist nicht erfüllt."
                            Protokoll.WriteEntryProcedure(Meldung, 999)
                            Return False
                        Else
                            Protokoll.WriteEntryProcedure(Meldung, 999)
                            Return True
                        End If
                    Else
                        Meldung = "Belegnummer: " + BPBelegnr + " im Versand NICHT gefunden."
                        Protokoll.WriteEntry(Meldung, 10)

                    End If
                Next



                '/// kein Vorgang im Versand gefunden


                If VsdNichtVorhanden = True Then 'nicht gefunden im Versand
                    ' Reached only when none of the collected numbers exists in Versand. The
                    ' expected-absence flag alone decides the result.
                    Meldung = "Im Versand darf es keinen Beleg geben - Bedingung ist erfüllt."
                    Protokoll.WriteEntryProcedure(Meldung, 999)
                    Return True
                Else
                    Meldung = "Es wurde kein Beleg im Versand gefunden - es sollte aber einen geben - Bedingung ist somit nicht erfüllt."
                    Protokoll.WriteEntryProcedure(Meldung, 999)
                    Return False
                End If


            Else


                '/// Versandarchiv >>> Nach Gefunder Belegnr. wird nun im Versandarchiv gesucht

                For Each BPBelegnr In PaketNummern
                    Protokoll.WriteEntry("Im Versandarchiv wird die Belegnummer: " + BPBelegnr + " gesucht...", 999)
                    ' Each number is searched separately. A hit with the absence flag set returns
                    ' False at once, while a hit without it collects package numbers and continues
                    ' with the next Belegnr.
                    BPVersandArchiv.Indices("Belegnr").Select()
                    BPVersandArchiv.First()
                    BPVersandArchiv.SetKey()
                    BPVersandarchiv_BelegNr.AsString = BPBelegnr

                    If BPVersandArchiv.GotoKey Then
                        Meldung = "Belegnummer: " + BPBelegnr + " im Versandarchiv gefunden."
                        If VsdNichtVorhanden = True Then
                            Meldung = Meldung + vbCrLf + "Im Versandarchiv darf der Beleg nicht vorhanden sein - Bedingung ist nicht erfüllt."
                            Protokoll.WriteEntryProcedure(Meldung, 999)
                            Return False
                        Else
                            ' Several archive rows can share one Belegnr, one per package, so all
                            ' consecutive rows with that number are read. Blank PktNr values are
                            ' skipped, and the HashSet removes repeated ones.
                            Do Until BPVersandArchiv.Eof Or BPVersandarchiv_BelegNr.AsString <> BPBelegnr
                                If StringNOTDBNull(BPVersandArchiv.Fields("PktNr").Text, "").Trim <> "" Then
                                    AlleBPPaketnummern.Add(StringNOTDBNull(BPVersandArchiv.Fields("PktNr").Text, ""))
                                End If
                                BPVersandArchiv.Next()
                            Loop
                            VsdBelegnrVorhanden = True
                        End If
                    Else
                        Meldung = "Belegnummer: " + BPBelegnr + " im Versandarchiv NICHT gefunden."
                        Protokoll.WriteEntry(Meldung, 999)
                    End If
                Next

                ' No Belegnr was found in the archive, so the absence flag decides the result,
                ' mirroring the Versand branch.
                If VsdBelegnrVorhanden = False Then
                    If VsdNichtVorhanden = True Then
                        Meldung = "Im Versandarchiv darf der Beleg nicht vorhanden sein - Bedingung ist  erfüllt."
                        Protokoll.WriteEntryProcedure(Meldung, 999)
                        Return True
                    Else
                        Meldung = "Im Versandarchiv sollte es einen Datensatz zu der Shopbestellung geben - gibt es aber nicht - Bedingung ist nicht erfüllt."
                        Protokoll.WriteEntryProcedure(Meldung, 999)
                        Return False
                    End If
                Else
                    If VsdNichtVorhanden = True Then
                        Meldung = "Es wurde ein Versand-Archivdatensatz gefunden - den sollte es aber nicht geben - Bedingung ist nicht erfüllt."
                        Protokoll.WriteEntryProcedure(Meldung, 999)
                        BestellstatusTrackingnummer = ""
                        Return False
                    Else

                        ' For example, the package numbers {"P1","P2"} become "P1,P2". An empty
                        ' set yields "" and the result is still True, because finding the archive
                        ' record was the actual condition.
                        BestellstatusTrackingnummer = String.Join(",", AlleBPPaketnummern)



                        If BestellstatusTrackingnummer <> "" Then
                            Meldung = "Gefundene Paketnummern: " + BestellstatusTrackingnummer
                        Else
                            Meldung = "Keine Paketnummern gefunden."
                        End If

                        Protokoll.WriteEntryProcedure(Meldung, 999)

                        Return True
                    End If
                End If

            End If
        End If

    End Function


    ''' <summary>
    ''' Returns True at once while the connection check succeeds. Otherwise, it rebuilds the
    ''' connection string, reconnects, and checks again. Each failure path logs an error, increments
    ''' AutomaticShutDownCounter and returns False.
    ''' </summary>
    Public Function ReCheckFBConnection() As Boolean

        If FBCheckFBConnection("APPPARAMETER", Nothing) = False Then

            ' Each teardown step has its own Try, so an exception in one step does not skip the
            ' following ones.
            Try
                FB_Tabellen = Nothing
            Catch ex As Exception

            End Try
            Try
                FB_Tabellen.Dispose()
            Catch ex As Exception

            End Try
            Try
                FBcsb = Nothing
            Catch ex As Exception

            End Try
            Try
                ' FBcsb is read right after this call to obtain the connection string for the new
                ' connection attempt.
                FB_Database_Connectionstring()
            Catch ex As Exception

            End Try

            If FBConnectToDatabase(FBcsb.ToString) = False Then

                Meldung = "Fehler beim Versuch die Datenbank zu initialisieren."
                ' The error text lists data source, port and database, one per line. Data source
                ' and port are each guarded so that a failure reading one does not drop the rest
                ' of the message.
                Try
                    Meldung = Meldung + FBcsb.DataSource + vbCrLf
                Catch ex As Exception

                End Try
                Try
                    Meldung = Meldung & FBcsb.Port & vbCrLf
                Catch ex As Exception

                End Try

                Meldung = Meldung + FBcsb.Database + vbCrLf


                Protokoll.WriteErrorEntry(Meldung)

                AutomaticShutDownCounter = AutomaticShutDownCounter + 1
                Return False
            End If

            ' A successful connect is verified with the same check used at entry. If that check
            ' still fails, the error is treated as one needing a program restart.
            If FBCheckFBConnection("APPPARAMETER", Nothing) Then
                Return True
            Else
                Meldung = "Die Datenbankverbindung wurde unerwartet unterbrochen - und lässt sich auch nicht neu aufbauen. Bitte beenden Sie das Programm und starten es erneut."
                Protokoll.WriteErrorEntry(Meldung)
                AutomaticShutDownCounter = AutomaticShutDownCounter + 1
                Return False

            End If
        Else
            Return True

        End If
    End Function


    ''' <summary>
    ''' Looks up the Feldzuweisung for a "Tabelle.Feldname" key, optionally for one price group.
    ''' Results are cached under the key, or under key + "_" + PriceGroup, so each combination hits
    ''' the database only once. For example, "Artikel.Preis" with PriceGroup "2" is cached as
    ''' "Artikel.Preis_2" and queried with zieltabelle 'artikel' and Feldname 'Preis'.
    ''' </summary>
    Public Function HashGetFeldzuweisung(Zieltabelle_Feldname As String, Optional PriceGroup As String = "") As String
        'Bestellstatus - Check:
        If PriceGroup = "" Then
            If FeldzuweisungenHash.Contains(Zieltabelle_Feldname) Then
                Return FeldzuweisungenHash.Item(Zieltabelle_Feldname)
            End If
        Else
            If FeldzuweisungenHash.Contains(Zieltabelle_Feldname + "_" + PriceGroup) Then
                Return FeldzuweisungenHash.Item(Zieltabelle_Feldname + "_" + PriceGroup)
            End If
        End If


        Dim Feldzuweisung As String = ""
        Dim FeldzuweisungFB As String = ""
        Dim sqlCommand As String = ""
        Dim Tabelle As String = ""
        Dim Feldname As String = ""
        ' A name without a dot returns "" and is not cached, so such calls never reach the
        ' database.
        If Zieltabelle_Feldname.Contains(".") = False Then
            HashGetFeldzuweisung = ""
            Exit Function
        End If

        ' The split happens at the first dot, using 1-based InStr positions: "a.b.c" gives Tabelle
        ' "a" and Feldname "b.c". Only the table part is lower-cased for the query.
        Tabelle = Left(Zieltabelle_Feldname, InStr(Zieltabelle_Feldname, ".") - 1)
        Feldname = Mid(Zieltabelle_Feldname, InStr(Zieltabelle_Feldname, ".") + 1)
        'Aufbau der Funktion:
        If PriceGroup <> "" Then
            ' Single quotes in table, field and price group are doubled so they stay inside the
            ' SQL string literals. Only rows with invisible=0 are considered.
            sqlCommand = "Select Feldzuweisung from Feldzuweisungen where zieltabelle='" + Tabelle.ToLower.Replace("'", "''") + "' and Feldname='" + Feldname.Replace("'", "''") + "' and invisible=0 and Preisgruppe='" + PriceGroup.Replace("'", "''") + "';"
        Else
            sqlCommand = "Select Feldzuweisung from Feldzuweisungen where zieltabelle='" + Tabelle.ToLower.Replace("'", "''") + "' and Feldname='" + Feldname.Replace("'", "''") + "' and invisible=0;"
        End If
        ' When no value is found, the fallback text "FEHLERFEHLERFEHLER" is returned. It is cached
        ' like any other result, so later calls return it without querying again.
        FeldzuweisungFB = FBGetOneStringValue(sqlCommand, "FEHLERFEHLERFEHLER", Nothing)

        If PriceGroup <> "" Then
            ' The cache key built here must match the one tested at the top of the function, or
            ' the cache would never be hit.
            FeldzuweisungenHash.Add(Zieltabelle_Feldname + "_" + PriceGroup, FeldzuweisungFB)
        Else
            FeldzuweisungenHash.Add(Zieltabelle_Feldname, FeldzuweisungFB)
        End If

        Return FeldzuweisungFB

    End Function


End Module
