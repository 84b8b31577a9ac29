Imports ShopConnectFlex6.mdlAllgemein
Imports ShopConnectFlex6.mdlFBDatenbank
Imports BpNT
Imports System.Runtime.InteropServices
Imports System.Data.SqlClient
Imports MySql.Data.MySqlClient
Imports FirebirdSql.Data.FirebirdClient
Imports System.Security.Cryptography
Imports CryptSharp
Imports combit.ListLabel19
Imports System.Web.HttpUtility


Module MdlBPGetOrderStatus
    ''' <summary>
    ''' Decides the open-items rule for an order. Document numbers of the configured kinds are
    ''' gathered by webshop ID from both the current and the archived documents, and then each
    ''' number is looked up in the open items. Outcomes: hit, not inverted gives true; hit, inverted
    ''' gives false; no hit, not inverted gives false; no hit, inverted gives true. No matching
    ''' document at all gives false, whatever the inverted flag says. With OPNoCheck = 1 the result
    ''' is true.
    ''' </summary>
    Function BPGetOPStatus(ByVal Statusrow As DataRow, ByVal OrderID As String) As Boolean
        Dim Belegnummerliste As New HashSet(Of String)
        Dim tmpBelegnummer As String
        Dim VorgangsListe As List(Of String)
        Dim FXFormel As String
        Dim BelegNummer As String
        Dim Ausgabe As String = ""
        Dim OPStatus As Boolean
        Dim WHDIDFeld As String
        Dim WHDIDIndex As String
        ' The field and index names come from program parameters and are upper-cased, so they are
        ' looked up in upper case however they are stored.
        WHDIDFeld = FBGetProgrammParameter("BPVorgang_WSHOPIDFeld", FBProgramParameterType.STRING, "APPPARAMETER", Nothing).ToString.ToUpper
        WHDIDIndex = FBGetProgrammParameter("BPVorgang_WSHOPIDIndex", FBProgramParameterType.STRING, "APPPARAMETER", Nothing).ToString.ToUpper

        OPStatus = False
        Protokoll.WriteEntry("- - - OP Status prüfen - geprüft wird die Tabelle VORGANG, WSHOPID = " & OrderID, 10)

        If IntegerNotDBNull(Statusrow("OPNoCheck"), 0) = 1 Then
            Ausgabe = "offene Posten soll nicht geprüft werden - die Bedingung ist erfüllt."
            OPStatus = True
        Else
            FXFormel = StringNOTDBNull(Statusrow("OP"), "")
            If IsNothing(FXFormel) Then
                FXFormel = ""
            End If

            ' The configured kinds are compared as text with each record's numeric kind, so
            ' entries must be bare numbers. For example, "1,2" accepts kinds 1 and 2, but "1, 2"
            ' does not accept kind 2. A record with no kind counts as kind 0.
            VorgangsListe = New List(Of String)(FXFormel.Split(","))
            If VorgangsListe.Count = 0 Then
                Ausgabe = "Es wurde kein Vorgang hinterlegt, der zu prüfen ist, ob daraus ein offener Posten generiert wurde - die Bedingung ist falsch."

            Else
                ' The document cursors are shared with the other checks. A range left by an
                ' earlier call is cancelled so that it cannot limit this key search.
                If BPVorgang.IsRanged Then
                    BPVorgang.CancelRange()
                End If
                BPVorgang.First()
                BPVorgang.Indices.Item(WHDIDIndex).Select()
                BPVorgang.SetKey()
                BPVorgang.Fields.Item(WHDIDFeld).AsString = OrderID
                ' Only the one key field set above takes part in the search. All records of this
                ' webshop ID are then reached by stepping forward from the first match.
                BPVorgang.KeyFieldCount = 1
                Belegnummerliste.Clear()
                ' The loop ends at the first record whose webshop ID differs (compared
                ' case-sensitively) or at the end of the table. This relies on the selected index
                ' keeping the records of one ID together.
                If BPVorgang.GotoKey Then
                    'Der Vorgang wurde gefunden
                    Do While StringNOTDBNull(BPVorgang.Fields.Item(WHDIDFeld).Text, "") = OrderID And Not BPVorgang.Eof
                        BelegNummer = StringNOTDBNull(BPVorgang.Fields.Item("BelegNr").Text, "")
                        If VorgangsListe.Contains(IntegerNotDBNull(BPVorgang.Fields.Item("Art").Value, 0).ToString) Then
                            ' The HashSet keeps each number once, so a document found in both the
                            ' current and archive tables is looked up only once.
                            Belegnummerliste.Add(BelegNummer)
                            Protokoll.WriteEntry("Gefundene Belegnummer: " & BelegNummer, 10)
                        Else
                            Protokoll.WriteEntry("Die WebshopID wurde gefunden (" & BelegNummer & ") - die Vorgangart des Vorgangs ist aber keine gültige Vorgangart.", 10)
                        End If

                        BPVorgang.Next()
                    Loop
                Else
                    Protokoll.WriteEntry("es wurde kein Vorgang gefunden, der bei WSHOPID die " & OrderID & " hat", 10)
                End If

                ' Das Gleiche machen wir auch noch einmal für das Vorgangsarchiv
                Protokoll.WriteEntry("Es wird in der Tabelle Vorgangarchiv nach der WebshopID: " & OrderID.ToString & " gesucht.", 10)
                If BPVorgangarchiv.IsRanged Then
                    BPVorgangarchiv.CancelRange()
                End If

                BPVorgangarchiv.First()
                BPVorgangarchiv.Indices.Item(WHDIDIndex).Select()
                BPVorgangarchiv.SetKey()
                BPVorgangarchiv.Fields.Item(WHDIDFeld).AsString = OrderID
                BPVorgangarchiv.KeyFieldCount = 1
                If BPVorgangarchiv.GotoKey Then
                    'Der Vorgang wurde gefunden
                    Do While StringNOTDBNull(BPVorgangarchiv.Fields.Item(WHDIDFeld).Text, "") = OrderID And Not BPVorgangarchiv.Eof
                        BelegNummer = StringNOTDBNull(BPVorgangarchiv.Fields.Item("BelegNr").Text, "")
                        If VorgangsListe.Contains(IntegerNotDBNull(BPVorgangarchiv.Fields.Item("Art").Value, 0).ToString) Then
                            Belegnummerliste.Add(BelegNummer)
                            Protokoll.WriteEntry("Gefundene Belegnummer: " & BelegNummer, 10)
                        Else
                            Protokoll.WriteEntry("Die WebshopID wurde im Vorgangarchiv gefunden (" & BelegNummer & ") - die Vorgangart des Vorgangs ist aber keine gültige Vorgangart.", 10)
                        End If
                        BPVorgangarchiv.Next()
                    Loop
                Else
                    Protokoll.WriteEntry("es wurde kein Vorgangarchivdatensatz gefunden, der bei WSHOPID die " & OrderID & " hat", 10)
                End If

                ' Wir prüfen, ob über der oder den Datensätze(n) aus dem Vorgang und Vorgangsarchiv auch ein offener Posten Datensatz anzufinden ist.

                If Belegnummerliste.Count = 0 Then
                    'Es wurde weder im Vorgang noch VorgangArchiv ein Datensatz zur Bestellung gefunden.
                    'Damit sind die OP schon einmal "draußen"
                    Ausgabe = "Es wurde weder im Vorgang noch Vorgangarchiv ein passender Datensatz zur Bestellung gefunden - Offene Posten können nicht geprüft werden - Bedingung ist falsch"

                Else
                    ' hier haben wir konkret etwas zu prüfen. Wir durchlaufen die gesamte Belegnummerliste und prüfen in den OP
                    For Each tmpBelegnummer In Belegnummerliste
                        Protokoll.WriteEntry("Es wird geprüft, ob es bei den offenen Posten einen Datensatz mit der BelegNr: " & tmpBelegnummer & " gibt", 10)
                        ' hier könnte mal mit result function gesucht werden, geht aber aus irgendeinem Grund nicht. evtl Collision mit FBGetrecord ?
                        BPOffenePosten.First()
                        If BPOffenePosten.IsRanged Then
                            BPOffenePosten.CancelRange()
                        End If
                        BPOffenePosten.Indices.Item("BelegNr").Select()
                        BPOffenePosten.SetKey()
                        BPOffenePosten.Fields.Item("BelegNr").AsString = tmpBelegnummer
                        BPOffenePosten.KeyFieldCount = 1

                        ' The first document with an open item decides, and the remaining numbers
                        ' are not looked up.
                        If BPOffenePosten.GotoKey Then
                            Protokoll.WriteEntry("Es wurde für die Belegnummer: " & tmpBelegnummer & " in den Offenen Posten ein Datensatz gefunden - Bedingung ist (vielleicht) erfüllt.", 999)
                            OPStatus = True ' dann ist die Bedingung schon erfüllt
                            Exit For ' wir machen an der Stelle einen Abbruch, damit wir aus der for next loop rauskommen. Wir haben, was wir brauchen.
                        Else
                            Protokoll.WriteEntry("Mit der BelegNr: " & tmpBelegnummer & " wurde kein Datensatz in den OP gefunden", 10)
                        End If
                    Next

                    ' jetzt prüfen wir, ob wir es bei der OPStatusprüfung mit einer invertierten Prüfung zu tun haben oder nicht.
                    ' Eine invertierte Prüfung ist "OP darf nicht vorhanden sein"
                    If OPStatus = False Then
                        ' wir haben keinen oder zumindest nicht den gesuchten Datensatz in den OP gefunden
                        ' jetzt wird geprüft, ob "OP Darf nciht vorhanden sein" in der Tabelle AutoExport auf True steht.
                        If Not IntegerNotDBNull(Statusrow("OPNichtVorhanden"), 0) = 1 Then
                            'Wir haben keinen OP gefunden, der einen Datensatz aus dem Vorgang hat. Dann greift hier die
                            'normale Prüfung, d.h. es ist alles OK - wir sind auf der richtigen Seite. Wenn der OP da ist, soll etwas passieren.
                            Ausgabe = "Es konnte in den offenen Posten kein Vorgang zur Shopbestellung gefunden werden - die Bedingung ist nicht erfüllt."
                        Else
                            ' in diesem Fall besagt "OP darf nicht vorhanden sein" dass kein OP vorhanden sein darf. Wenn das hier dann der Fall ist, ist die Bedingung eigentlich erfüllt.
                            Ausgabe = "Es darf kein OP Datensatz vorhanden sein - das ist er nicht - die Bedingung ist erfüllt."
                            ' The inverted flag turns "no open item for any found document" into a
                            ' pass.
                            OPStatus = True
                        End If
                    Else
                        ' Hier wurde eine Zeile für den Vorgang in den offenen Posten gefunden.
                        ' wenn OP erfüllt ist, dann können wir prüfen, ob wir eine invertierte Prüfung haben.
                        If IntegerNotDBNull(Statusrow("OPNichtVorhanden"), 0) = 1 Then
                            ' Wir haben einen Datensatz der offenen Posten gefunden, obwohl das nicht gewünscht war - damit ist die Bedingung falsch. --> dann muss die Ausgabe nur entsprechend angepasst werden, wenn es für den Nutzer verständlicher ausgegeben werden soll.
                            Ausgabe = "ein offener Posten für die Vorgangart wurde gefunden - darf aber nicht sein - Bedingung ist somit nicht erfüllt."
                            ' The inverted flag turns a found open item into a failure.
                            OPStatus = False
                        Else
                            ' Wir haben eine Zeile in den offenen Posten gefunden und Eine Zeile wird auch erwartet. --> Alles OK
                            Ausgabe = "offener Posten wurde gefunden - soll auch so sein - Bedingung ist erfüllt."
                        End If
                    End If
                End If
            End If
        End If

        ' Every path except an exception reaches this point, so the summary is logged once at
        ' level 999.
        Protokoll.WriteEntry(Ausgabe, 999)
        Return OPStatus
    End Function

    ''' <summary>
    ''' Same procedure and outcome table as BPGetOPStatus, but it looks in the open-items archive
    ''' and reads the OPArchiv columns and the OPARCHIV kind list of the status row. It gathers the
    ''' document numbers again itself rather than sharing them with the open-items check.
    ''' </summary>
    Function BPGetOPArchivStatus(ByVal Statusrow As DataRow, ByVal OrderID As String) As Boolean
        Dim Belegnummerliste As New HashSet(Of String)
        Dim VorgangsListe As List(Of String)
        Dim FXFormel As String
        Dim BelegNummer As String
        Dim Ausgabe As String = ""
        Dim OPStatus As Boolean
        Dim tmpBelegnummer As String
        Dim WHDIDFeld As String
        Dim WHDIDIndex As String
        WHDIDFeld = FBGetProgrammParameter("BPVorgang_WSHOPIDFeld", FBProgramParameterType.STRING, "APPPARAMETER", Nothing).ToString.ToUpper
        WHDIDIndex = FBGetProgrammParameter("BPVorgang_WSHOPIDIndex", FBProgramParameterType.STRING, "APPPARAMETER", Nothing).ToString.ToUpper

        OPStatus = False
        Protokoll.WriteEntry("- - - OPArchiv Status prüfen - geprüft wird die Tabelle VORGANG, WSHOPID = " & OrderID, 10)

        If IntegerNotDBNull(Statusrow("OPArchivNoCheck"), 0) = 1 Then
            Ausgabe = "offene Postenarchiv soll nicht geprüft werden - die Bedingung ist erfüllt."
            OPStatus = True
        Else
            FXFormel = StringNOTDBNull(Statusrow("OPARCHIV"), "")
            If IsNothing(FXFormel) Then
                FXFormel = ""
            End If

            VorgangsListe = New List(Of String)(FXFormel.Split(","))
            If VorgangsListe.Count = 0 Then
                Ausgabe = "Es wurde kein Vorgang hinterlegt, der zu prüfen ist, ob daraus ein offener Postenarchiv Datensatz generiert wurde - die Bedingung ist falsch."
            Else
                If BPVorgang.IsRanged Then
                    BPVorgang.CancelRange()
                End If
                BPVorgang.First()
                BPVorgang.Indices.Item(WHDIDIndex).Select()
                BPVorgang.SetKey()
                BPVorgang.Fields.Item(WHDIDFeld).AsString = OrderID
                BPVorgang.KeyFieldCount = 1
                Belegnummerliste.Clear()
                If BPVorgang.GotoKey Then
                    'Der Vorgang wurde gefunden
                    Do While StringNOTDBNull(BPVorgang.Fields.Item(WHDIDFeld).Text, "") = OrderID And Not BPVorgang.Eof
                        BelegNummer = StringNOTDBNull(BPVorgang.Fields.Item("BelegNr").Text, "")
                        If VorgangsListe.Contains(IntegerNotDBNull(BPVorgang.Fields.Item("Art").Value, 0).ToString) Then
                            Belegnummerliste.Add(BelegNummer)
                            Protokoll.WriteEntry("Gefundene Belegnummer: " & BelegNummer, 10)
                        Else
                            Protokoll.WriteEntry("Die WebshopID wurde gefunden (" & BelegNummer & ") - die Vorgangart des Vorgangs ist aber keine gültige Vorgangart.", 10)
                        End If
                        BPVorgang.Next()
                    Loop
                Else
                    Protokoll.WriteEntry("es wurde kein Vorgang gefunden, der bei WSHOPID die " & OrderID & " hat", 10)
                End If

                ' Das Gleiche machen wir auch noch einmal für das Vorgangsarchiv
                Protokoll.WriteEntry("Es wird in der Tabelle Vorgangarchiv nach der WebshopID: " & OrderID.ToString & " gesucht.", 10)
                If BPVorgangarchiv.IsRanged Then
                    BPVorgangarchiv.CancelRange()
                End If

                BPVorgangarchiv.First()
                BPVorgangarchiv.Indices.Item(WHDIDIndex).Select()
                BPVorgangarchiv.SetKey()
                BPVorgangarchiv.Fields.Item(WHDIDFeld).AsString = OrderID
                BPVorgangarchiv.KeyFieldCount = 1
                If BPVorgangarchiv.GotoKey Then
                    'Der Vorgang wurde gefunden
                    Do While StringNOTDBNull(BPVorgangarchiv.Fields.Item(WHDIDFeld).Text, "") = OrderID And Not BPVorgangarchiv.Eof
                        BelegNummer = StringNOTDBNull(BPVorgangarchiv.Fields.Item("BelegNr").Text, "")
                        If VorgangsListe.Contains(IntegerNotDBNull(BPVorgangarchiv.Fields.Item("Art").Value, 0).ToString) Then
                            Belegnummerliste.Add(BelegNummer)
                            Protokoll.WriteEntry("Gefundene Belegnummer: " & BelegNummer, 10)
                        Else
                            Protokoll.WriteEntry("Die WebshopID wurde gefunden (" & BelegNummer & ") - die Vorgangart des Vorgangarchivdatensatzes ist aber keine gültige Vorgangart.", 10)
                        End If
                        BPVorgangarchiv.Next()
                    Loop
                Else
                    Protokoll.WriteEntry("es wurde kein Vorgangarchivdatensatz gefunden, der bei WSHOPID die " & OrderID & " hat", 10)
                End If

                ' Wir prüfen, ob über der oder den Datensätze(n) aus dem Vorgang und Vorgangsarchiv auch ein offener Posten Datensatz anzufinden ist.

                If Belegnummerliste.Count = 0 Then
                    'Es wurde weder im Vorgang noch VorgangArchiv ein Datensatz zur Bestellung gefunden.
                    'Damit sind die OP schon einmal "draußen"
                    Ausgabe = "Es wurde weder im Vorgang noch Vorgangarchiv ein passender Datensatz zur Bestellung gefunden - Offene Posten Archiv können nicht geprüft werden - Bedingung ist falsch"
                Else
                    ' hier haben wir konkret etwas zu prüfen. Wir durchlaufen die gesamte Belegnummerliste und prüfen in den OP
                    For Each tmpBelegnummer In Belegnummerliste
                        Protokoll.WriteEntry("Es wird geprüft, ob es im OPArchiv einen Datensatz mit der BelegNr: " & tmpBelegnummer & " gibt", 10)
                        ' hier könnte mal mit result function gesucht werden, geht aber aus irgendeinem Grund nicht. evtl Collision mit FBGetrecord ?
                        BPOffenePostenHistory.First()
                        If BPOffenePostenHistory.IsRanged Then
                            BPOffenePostenHistory.CancelRange()
                        End If
                        BPOffenePostenHistory.Indices.Item("BelegNr").Select()
                        BPOffenePostenHistory.SetKey()
                        BPOffenePostenHistory.Fields.Item("BelegNr").AsString = tmpBelegnummer
                        BPOffenePostenHistory.KeyFieldCount = 1

                        ' The first document found in the archive decides, and the remaining
                        ' numbers are not looked up.
                        If BPOffenePostenHistory.GotoKey Then
                            Protokoll.WriteEntry("Es wurde für die Belegnummer: " & tmpBelegnummer & " in den Offenen Posten Archiv ein Datensatz gefunden - Bedingung ist erfüllt.", 999)
                            OPStatus = True ' dann ist die Bedingung schon erfüllt
                            Exit For ' wir machen an der Stelle einen Abbruch, damit wir aus der for next loop rauskommen. Wir haben, was wir brauchen.
                        Else
                            Protokoll.WriteEntry("Mit der BelegNr: " & tmpBelegnummer & " wurde kein Datensatz im OPArchiv gefunden", 10)
                        End If

                    Next

                    ' jetzt prüfen wir, ob wir es bei der OPStatusprüfung mit einer invertierten Prüfung zu tun haben oder nicht.
                    ' Eine invertierte Prüfung ist "OP darf nicht vorhanden sein"
                    If OPStatus = False Then
                        ' wir haben keinen oder zumindest nicht den gesuchten Datensatz in den OP gefunden
                        ' jetzt wird geprüft, ob "OP Darf nciht vorhanden sein" in der Tabelle AutoExport auf True steht.
                        If Not IntegerNotDBNull(Statusrow("OPArchivNichtVorhanden"), 0) = 1 Then
                            'Wir haben keinen OP gefunden, der einen Datensatz aus dem Vorgang hat. Dann greift hier die
                            'normale Prüfung, d.h. es ist alles OK - wir sind auf der richtigen Seite. Wenn der OP da ist, soll etwas passieren.
                            Ausgabe = "Es konnte im offene Posten Archiv kein Vorgang zur Shopbestellung gefunden werden (es soll aber einer vorhanden sein!) - die Bedingung ist nicht erfüllt."
                        Else
                            ' in diesem Fall besagt "OP darf nicht vorhanden sein" dass kein OP vorhanden sein darf. Wenn das hier dann der Fall ist, ist die Bedingung eigentlich erfüllt.
                            Ausgabe = "Es konnte im OP Archiv kein Vorgang zur Shopbestellung gefunden werden - das soll auch so sein - die Bedingung ist erfüllt."
                            ' The inverted flag turns "nothing in the archive" into a pass.
                            OPStatus = True
                        End If
                    Else
                        ' Hier wurde eine Zeile für den Vorgang in den offenen Posten Archiv gefunden.
                        ' wenn OPArchiv erfüllt ist, dann können wir prüfen, ob wir eine invertierte Prüfung haben.
                        If IntegerNotDBNull(Statusrow("OPArchivNichtVorhanden"), 0) = 1 Then
                            ' Wir haben einen Datensatz der offenen Posten Archiv gefunden, obwohl das nicht gewünscht war - damit ist die Bedingung falsch. --> dann muss die Ausgabe nur entsprechend angepasst werden, wenn es für den Nutzer verständlicher ausgegeben werden soll.
                            Ausgabe = "ein offener Posten im Archiv für die Vorgangart wurde gefunden - darf aber nicht sein - Bedingung ist somit nicht erfüllt."
                            OPStatus = False
                        Else
                            ' Wir haben eine Zeile in den offenen Posten gefunden und Eine Zeile wird auch erwartet. --> Alles OK
                            Ausgabe = "offener Posten im Archiv wurde gefunden - soll auch so sein - Bedingung ist erfüllt"
                        End If
                    End If
                End If
            End If
        End If
        Protokoll.WriteEntry(Ausgabe, 999)
        Return OPStatus
    End Function

    ''' <summary>
    ''' Evaluates the document rule for an order. If the check is switched off or no formula is
    ''' stored, the result is true. If the formula contains cs_vorgang_vorgangart_vorhanden, no
    ''' table search happens and the formula is evaluated once. Otherwise the records of this
    ''' webshop ID are searched. With the inverted flag, presence alone decides. Without it, the
    ''' formula is evaluated per record and the first true result wins.
    ''' </summary>
    Function BPGetVorgangStatus(ByVal Statusrow As DataRow, OrderID As String) As Boolean
        ' Prüft, ob zu der gefunden Shop-Order ID ein Vorgang existiert (Shop/Web/Ebay/Amazon o.Ä.)
        Dim FXForumla As String    ' Auszuwertende Formel
        Dim BelegNummer As String 'Hier wird die Vorgangsnummer rein geschrieben, die (falls) gefunden wird.
        Dim LL_Result As String 'Stellt das Ergebnis der Map Formel dar
        Dim Ausgabe As String

        Dim WHDIDFeld As String
        Dim WHDIDIndex As String

        WHDIDFeld = FBGetProgrammParameter("BPVorgang_WSHOPIDFeld", FBProgramParameterType.STRING, "APPPARAMETER", Nothing).ToString.ToUpper
        WHDIDIndex = FBGetProgrammParameter("BPVorgang_WSHOPIDIndex", FBProgramParameterType.STRING, "APPPARAMETER", Nothing).ToString.ToUpper

        Dim VorgangStatus As Boolean
        VorgangStatus = False
        Protokoll.WriteEntry("- - - Vorgang Status prüfen - geprüft wird die Tabelle VORGANG, WSHOPID = " & OrderID, 10)

        If IntegerNotDBNull(Statusrow("VorgangNoCheck"), 0) = 1 Then
            Ausgabe = "Vorgänge sollen nicht geprüft werden --> Bedingung ist erfüllt."
            VorgangStatus = True
            GoTo ende
        End If


        FXForumla = StringNOTDBNull(Statusrow("VORGANG"), "")

        ' Unlike the open-item and shipment checks, a missing formula lets the rule pass.
        If FXForumla = "" Then
            '   Es wurde kein Vorgang geprüft
            Ausgabe = "Keine Formel für Vorgangprüfung hinterlegt --> keine weitere Prüfung!"
            VorgangStatus = True
            GoTo ende
        End If

        ' The keyword test ignores case and matches anywhere in the formula, so the keyword can
        ' sit inside a longer expression.
        If FXForumla.ToLower.Contains("cs_vorgang_vorgangart_vorhanden") Then
            Protokoll.WriteEntry("BPGetVorgangStatus: Die Formel für Vorgangprüfung enthält den Befehl: 'cs_vorgang_vorgangart_vorhanden' Es findet eine gesonderte Prüfung statt", 10)
        Else
            Protokoll.WriteEntry("Es wird in der Tabelle Vorgang nach der WebshopID: " & OrderID.ToString & " gesucht.", 10)
            If BPVorgang.IsRanged Then
                BPVorgang.CancelRange()
            End If
            BPVorgang.First()
            BPVorgang.Indices.Item(WHDIDIndex).Select()
            BPVorgang.SetKey()
            BPVorgang.Fields.Item(WHDIDFeld).AsString = OrderID
            BPVorgang.KeyFieldCount = 1

            If BPVorgang.GotoKey Then
                ' Der Vorgang wurde gefunden
                BelegNummer = StringNOTDBNull(BPVorgang.Fields.Item("BelegNr").Text, "")
                ' Mal grundsätzlich prüfen, ob ein Vorgang überhaupt vorhanden sein darf oder das Gegenteil erwartet wird
                If IntegerNotDBNull(Statusrow("VorgangNichtVorhanden"), 0) = 1 Then
                    Ausgabe = "Es darf kein Vorgang geben - es wurde aber einer gefunden (" & BelegNummer & ") --> Bedingung ist nicht erfüllt."
                    VorgangStatus = False
                    GoTo ende
                End If
            Else
                ' Hier wurde kein passender Eintrag gefunden 
                ' Mal grundsätzlich prüfen, ob ein Vorgang überhaupt vorhanden sein darf oder das Gegenteil erwartet wird
                If IntegerNotDBNull(Statusrow("VorgangNichtVorhanden"), 0) = 1 Then
                    Ausgabe = "Es darf kein Vorgang geben - es wurde keiner gefunden --> Bedingung ist erfüllt."
                    VorgangStatus = True
                    GoTo ende
                Else
                    Ausgabe = "Ein Vorgang ist nicht vorhanden - es sollte aber einen geben --> Bedingung ist nicht erfüllt."
                    ' VorgangStatus is still False at this point, so a missing document fails the
                    ' normal check.
                    GoTo ende
                End If
            End If

            'Der Vorgang wurde gefunden, aber die Art kann hinsichtlich der Formel noch falsch sein.
            Protokoll.WriteEntry("Beim Vorgang: " & BelegNummer & " wurde die Shop-OrderID gefunden.", 10)
            'loop durch alle Vorgänge
            Do While Not BPVorgang.Eof And StringNOTDBNull(BPVorgang.Fields.Item(WHDIDFeld).AsString, "").ToLower = OrderID.ToLower

                ' Records are taken while their webshop ID matches the order ID ignoring case. The
                ' document-number loops of the other checks compare case-sensitively.
                BelegNummer = StringNOTDBNull(BPVorgang.Fields.Item("BelegNr").Text, "")
                Protokoll.WriteEntry("Belegnummer: " & BelegNummer & " wird genauer geprüft...(Art, Gebucht, Erledigt...)", 10)
                'Werte einlesen
                Protokoll.WriteEntry("Ergibt diese Formel True oder False ?" & vbNewLine & FXForumla, 10)
                ' Variables are cleared and set anew for each record, so the formula never sees
                ' values from the previous record. Only these five values are available. A null
                ' becomes 0 or False.
                LL19.LL.Variables.Clear()
                LL19.LL.Variables.Add("VORGANG.ART", IntegerNotDBNull(BPVorgang.Fields.Item("Art").Value, 0))
                LL19.LL.Variables.Add("VORGANG.GEBUCHTKZ", BooleanNotDBnull(BPVorgang.Fields.Item("GEBUCHTKZ").Value, False))
                LL19.LL.Variables.Add("VORGANG.ERLEDIGTKZ", BooleanNotDBnull(BPVorgang.Fields.Item("ERLEDIGTKZ").Value, False))
                LL19.LL.Variables.Add("VORGANG.GPREISBT", DoubleNOTDBNull(BPVorgang.Fields.Item("GPREISBT").Value, 0))
                LL19.LL.Variables.Add("VORGANG.KDBEZBET", DoubleNOTDBNull(BPVorgang.Fields.Item("KDBEZBET").Value, 0))

                ' Jetzt Map-Formel auswerten

                Try
                    ' A result counts as true only if its text, trimmed and lower-cased, is
                    ' exactly "true". A Boolean True gives "True" and passes; for example,
                    ' "VORGANG.ART=1" on a record of kind 1 passes. A numeric 1 counts as false.
                    LL_Result = LL19.LL.EvaluateExpression(FXForumla, True).ToString.Trim.ToLower
                Catch ex As Exception
                    ' An expression that throws is logged as an error and counts as false for
                    ' this record, and the next record is tried.
                    Protokoll.WriteErrorEntry("Fehler beim Auflösen der Formel: " & FXForumla & " " & ex.Message)
                    LL_Result = "false"
                End Try

                If LL_Result = "true" Then
                    VorgangStatus = True
                    Protokoll.WriteEntry("Das Ergebnis der FXFormel ist true --> Ein Vorgang (" & BelegNummer & ") wurde gefunden -> Bedingung ist erfüllt", 10)
                    ' The first record that makes the formula true decides, and later records are
                    ' not evaluated.
                    Exit Do 'Schleife verlassen.
                Else
                    Protokoll.WriteEntry("Das Ergebnis der FX Formel ist false --> Ein Vorgang (" & BelegNummer & ") wurde gefunden - die hinterlegte Bedingung aber dennoch nicht erfüllt. (Gebucht, Erledigt, weitere Vorgangarten?)", 10)
                    ' The rule passes only if some record made the formula true. If every record
                    ' gives false, the result is false.
                    VorgangStatus = False
                End If
                BPVorgang.Next()
            Loop
            Ausgabe = "Alle Möglichkeiten der Statusbedingungen für VORGANG sind analysiert. Diese Bedingung hier ist: " & VorgangStatus.ToString
            GoTo ende
        End If

        ' This point is reached only on the keyword path. Variables are neither cleared nor set
        ' here, so the expression sees whatever LL19.LL currently holds.
        Try
            LL_Result = LL19.LL.EvaluateExpression(FXForumla, True).ToString.Trim.ToLower
        Catch ex As Exception
            ' On this path a failed expression is logged as an error and then treated as false.
            Protokoll.WriteErrorEntry("Fehler beim Auflösen der Formel: " & FXForumla & " " & ex.Message)
            LL_Result = "false"
        End Try

        If LL_Result = "true" Then
            VorgangStatus = True
            Ausgabe = "BPGetVorgangStatus: LL: Das Ergebnis der FXFormel ist true"

        Else
            Ausgabe = "BPGetVorgangStatus: LL: Das Ergebnis der FX Formel ist false"
            VorgangStatus = False
        End If

' All paths jump here, so the summary in Ausgabe is logged once at level 999.
ende:
        Protokoll.WriteEntry(Ausgabe, 999)
        Return VorgangStatus


    End Function

    ''' <summary>
    ''' Archive counterpart of BPGetVorgangStatus. It uses the VorgangArchiv columns, the
    ''' VORGANGARCHIV formula and the keyword cs_vorgangarchiv_vorgangart_vorhanden. The formula
    ''' variables are named VORGANGARCHIV.*, so a formula written with VORGANG.* names does not find
    ''' its values here.
    ''' </summary>
    Function BPGetVorgangArchivStatus(ByVal Statusrow As DataRow, OrderID As String) As Boolean
        ' Prüft, ob zu der gefunden Shop-Order ID ein Vorgang im Archiv existiert (Shop/Web/Ebay/Amazon o.Ä.)
        Dim FXForumla As String    ' Auszuwertende Formel
        Dim BelegNummer As String 'Hier wird die Vorgangsnummer rein geschrieben, die (falls) gefunden wird.
        Dim LL_Result As String 'Stellt das Ergebnis der Map Formel dar
        Dim Ausgabe As String
        Dim WHDIDFeld As String
        Dim WHDIDIndex As String
        WHDIDFeld = FBGetProgrammParameter("BPVorgang_WSHOPIDFeld", FBProgramParameterType.STRING, "APPPARAMETER", Nothing).ToString.ToUpper
        WHDIDIndex = FBGetProgrammParameter("BPVorgang_WSHOPIDIndex", FBProgramParameterType.STRING, "APPPARAMETER", Nothing).ToString.ToUpper

        Dim VorgangStatus As Boolean
        VorgangStatus = False
        Protokoll.WriteEntry("- - - Vorgangarchiv Status prüfen - geprüft wird die Tabelle VORGANGARCHIV, WSHOPID = " & OrderID, 10)

        If IntegerNotDBNull(Statusrow("VorgangArchivNoCheck"), 0) = 1 Then
            Ausgabe = "Vorgangarchiv soll nicht geprüft werden --> Bedingung ist erfüllt."
            VorgangStatus = True
            GoTo ende
        End If


        FXForumla = StringNOTDBNull(Statusrow("VORGANGARCHIV"), "")

        If FXForumla = "" Then
            '   Es wurde kein Vorgang geprüft
            Ausgabe = "Keine Formel für Vorgangprüfung hinterlegt --> keine weitere Prüfung!"
            VorgangStatus = True
            GoTo ende
        End If

        ' The keyword test ignores case and matches anywhere in the formula. When it matches, the
        ' archive table is not searched.
        If FXForumla.ToLower.Contains("cs_vorgangarchiv_vorgangart_vorhanden") Then
            Protokoll.WriteEntry("BPGetVorgangArchivStatus: Die Formel für Vorgangarchivprüfung enthält den Befehl: 'cs_vorgangarchiv_vorgangart_vorhanden' Es findet eine gesonderte Prüfung statt", 10)
        Else
            Protokoll.WriteEntry("Es wird in der Tabelle Vorgangarchiv nach der WebshopID: " & OrderID.ToString & " gesucht.", 10)
            If BPVorgangarchiv.IsRanged Then
                BPVorgangarchiv.CancelRange()
            End If
            BPVorgangarchiv.First()
            BPVorgangarchiv.Indices.Item(WHDIDIndex).Select()
            BPVorgangarchiv.SetKey()
            BPVorgangarchiv.Fields.Item(WHDIDFeld).AsString = OrderID
            BPVorgangarchiv.KeyFieldCount = 1

            If BPVorgangarchiv.GotoKey Then
                ' Der Vorgang wurde gefunden
                BelegNummer = StringNOTDBNull(BPVorgangarchiv.Fields.Item("BelegNr").Text, "")
                ' Mal grundsätzlich prüfen, ob ein Vorgang überhaupt vorhanden sein darf oder das Gegenteil erwartet wird
                If IntegerNotDBNull(Statusrow("VorgangArchivNichtVorhanden"), 0) = 1 Then
                    Ausgabe = "Es darf kein Vorgang im Archiv geben - es wurde aber einer gefunden (" & BelegNummer & ") --> Bedingung nicht erfüllt."
                    VorgangStatus = False
                    GoTo ende
                End If
            Else
                ' Hier wurde kein passender Eintrag gefunden 
                ' Mal grundsätzlich prüfen, ob ein Vorgang überhaupt vorhanden sein darf oder das Gegenteil erwartet wird
                If IntegerNotDBNull(Statusrow("VorgangArchivNichtVorhanden"), 0) = 1 Then
                    Ausgabe = "Es darf kein Vorgang im Archiv geben - es wurde keiner gefunden --> Bedingung ist erfüllt."
                    VorgangStatus = True
                    GoTo ende
                Else
                    Ausgabe = "Ein Vorgang im Archiv ist nicht vorhanden - es müsste aber einen geben --> Bedingung nicht erfüllt."
                    GoTo ende
                End If
            End If

            'Der Vorgang wurde gefunden, aber die Art kann hinsichtlich der Formel noch falsch sein.
            Protokoll.WriteEntry("Beim Vorgangarchiv: " & BelegNummer & " wurde die Shop-OrderID gefunden.", 10)
            'loop durch alle Vorgänge
            'hier wird weiter mit der Variable Vorgangarchiv gearbeitet und nicht mehr mit der Variable Vorgang.
            Do While Not BPVorgangarchiv.Eof And StringNOTDBNull(BPVorgangarchiv.Fields.Item(WHDIDFeld).AsString, "").ToLower = OrderID.ToLower
                ' Records are taken while the archived webshop ID matches the order ID ignoring
                ' case.
                BelegNummer = StringNOTDBNull(BPVorgangarchiv.Fields.Item("BelegNr").Text, "")
                Protokoll.WriteEntry("Belegnummer: " & BelegNummer & " wird genauer geprüft (Art, Gebucht, Erledigt...)", 10)

                'Werte einlesen
                Protokoll.WriteEntry("Ergibt diese Formel True oder False ?" & vbNewLine & FXForumla, 10)
                ' Variables are reset for each archived record. A null becomes 0 or False.
                LL19.LL.Variables.Clear()
                LL19.LL.Variables.Add("VORGANGARCHIV.ART", IntegerNotDBNull(BPVorgangarchiv.Fields.Item("Art").Value, 0))
                LL19.LL.Variables.Add("VORGANGARCHIV.GEBUCHTKZ", BooleanNotDBnull(BPVorgangarchiv.Fields.Item("GEBUCHTKZ").Value, False))
                LL19.LL.Variables.Add("VORGANGARCHIV.ERLEDIGTKZ", BooleanNotDBnull(BPVorgangarchiv.Fields.Item("ERLEDIGTKZ").Value, False))
                LL19.LL.Variables.Add("VORGANGARCHIV.GPREISBT", DoubleNOTDBNull(BPVorgangarchiv.Fields.Item("GPREISBT").Value, 0))
                LL19.LL.Variables.Add("VORGANGARCHIV.KDBEZBET", DoubleNOTDBNull(BPVorgangarchiv.Fields.Item("KDBEZBET").Value, 0))

                ' Jetzt Map-Formel auswerten


                Try
                    ' As in BPGetVorgangStatus, only the text "true" after trimming and
                    ' lower-casing counts as a pass.
                    LL_Result = LL19.LL.EvaluateExpression(FXForumla, True).ToString.Trim.ToLower
                Catch ex As Exception
                    ' A throwing expression is logged as an error and counts as false for this record.
                    Protokoll.WriteErrorEntry("Fehler beim Auflösen der Formel: " & FXForumla & " " & ex.Message)
                    LL_Result = "false"
                End Try
                If LL_Result = "true" Then
                    VorgangStatus = True
                    Protokoll.WriteEntry("Das Ergebnis der FXFormel ist true --> Ein Vorgang im Archiv (" & BPVorgangarchiv.Fields.Item("Belegnr").Text & ") wurde gefunden - die Bedingung ist erfüllt", 10)
                    Exit Do 'Schleife verlassen.
                Else
                    Protokoll.WriteEntry("Das Ergebnis der FXFormel ist false --> Ein Vorgang im Archiv (" & BPVorgangarchiv.Fields.Item("Belegnr").Text & ") wurde gefunden - die hinterlegte Bedingung aber nicht erfüllt.", 10)
                    VorgangStatus = False
                End If
                BPVorgangarchiv.Next()
            Loop
            Ausgabe = "Alle Möglichkeiten der Statusbedingungen für VORGANGARCHIV sind analysiert. Diese Bedingung hier ist: " & VorgangStatus.ToString
            GoTo ende
        End If

        ' This point is reached only on the keyword path. The expression sees whatever variables
        ' LL19.LL currently holds.
        Try
            LL_Result = LL19.LL.EvaluateExpression(FXForumla, True).ToString.Trim.ToLower
        Catch ex As Exception
            Protokoll.WriteErrorEntry("Fehler beim Auflösen der Formel: " & FXForumla & " " & ex.Message)
            LL_Result = "false"
        End Try

        If LL_Result = "true" Then
            VorgangStatus = True
            Ausgabe = "BPGetVorgangStatus: LL: Das Ergebnis der FXFormel ist true"

        Else
            Ausgabe = "BPGetVorgangStatus: LL: Das Ergebnis der FX Formel ist false"
            VorgangStatus = False
        End If

ende:
        Protokoll.WriteEntry(Ausgabe, 999)
        Return VorgangStatus


    End Function

    ''' <summary>
    ''' Decides the shipment rule for an order, with the same outcome table as BPGetOPStatus. It
    ''' returns from several places and logs each outcome directly instead of through one summary
    ''' line.
    ''' </summary>
    Function BPGetVersandStatus(ByVal Statusrow As DataRow, ByVal OrderID As String) As Boolean
        Dim Belegnummerliste As New HashSet(Of String)
        Dim VorgangsListe As List(Of String)
        Dim FXFormel As String
        Dim BelegNummer As String
        Dim Ausgabe As String = ""
        Dim VersandStatus As Boolean
        Dim tmpBelegnummer As String
        Dim WHDIDFeld As String
        Dim WHDIDIndex As String
        WHDIDFeld = FBGetProgrammParameter("BPVorgang_WSHOPIDFeld", FBProgramParameterType.STRING, "APPPARAMETER", Nothing).ToString.ToUpper
        WHDIDIndex = FBGetProgrammParameter("BPVorgang_WSHOPIDIndex", FBProgramParameterType.STRING, "APPPARAMETER", Nothing).ToString.ToUpper

        ' Hier soll der Versandstatus geprüft werden. 
        VersandStatus = False
        Protokoll.WriteEntry("- - - Versand Status prüfen - geprüft wird die Tabelle VORGANG, WSHOPID = " & OrderID, 10)

        ' A switched-off check passes at once, without touching any cursor.
        If IntegerNotDBNull(Statusrow("VersandNoCheck"), 0) = 1 Then
            Ausgabe = "Versand soll nicht geprüft werden - die Bedingung ist erfüllt."
            Protokoll.WriteEntry(Ausgabe, 999)
            VersandStatus = True
            Return VersandStatus
        End If
        FXFormel = StringNOTDBNull(Statusrow("Versand"), "")
        Protokoll.WriteEntry("Alle Versandvorgänge: " & FXFormel, 10)
        If IsNothing(FXFormel) Then
            FXFormel = ""
        End If

        ' Kinds must be bare numbers separated by commas, with no spaces. A record without a kind
        ' matches the entry 0.
        VorgangsListe = New List(Of String)(FXFormel.Split(","))
        If VorgangsListe.Count = 0 Then
            Protokoll.WriteEntry("Es wurde kein Vorgang hinterlegt, der zu prüfen ist, ob daraus ein Versanddatensatz generiert wurde - die Bedingung ist falsch.", 999)
            VersandStatus = False
            Return VersandStatus
        End If

        ' The accepted kinds are listed only when the log level is exactly 10.
        If Protokoll_Protokollierstufe = 10 Then
            Protokoll.WriteEntry("Es wird in der Tabelle Vorgang nach der WebshopID: " & OrderID.ToString & " gesucht.", 10)
            For Each Vorgangsart As String In VorgangsListe
                Protokoll.WriteEntry("Gültige Vorgangart zu der ein Versanddatensatz gesucht wird: " & Vorgangsart, 999)
            Next
        End If


        ' The range is cancelled first so that an earlier call on the shared cursor cannot limit
        ' this search.
        If BPVorgang.IsRanged Then
            BPVorgang.CancelRange()
        End If
        BPVorgang.First()
        BPVorgang.Indices.Item(WHDIDIndex).Select()
        BPVorgang.SetKey()
        BPVorgang.Fields.Item(WHDIDFeld).AsString = OrderID
        BPVorgang.KeyFieldCount = 1
        Belegnummerliste.Clear()
        If BPVorgang.GotoKey Then

            'Der Vorgang wurde gefunden
            Do While StringNOTDBNull(BPVorgang.Fields.Item(WHDIDFeld).Text, "") = OrderID And Not BPVorgang.Eof
                BelegNummer = StringNOTDBNull(BPVorgang.Fields.Item("BelegNr").Text, "")
                If VorgangsListe.Contains(IntegerNotDBNull(BPVorgang.Fields.Item("Art").Value, 0).ToString) Then
                    Belegnummerliste.Add(BelegNummer)
                    Protokoll.WriteEntry("Gefundene Belegnummer: " & BelegNummer, 10)
                Else
                    Protokoll.WriteEntry("Die WebshopID wurde gefunden (" & BelegNummer & ") - die Vorgangart (" & IntegerNotDBNull(BPVorgang.Fields.Item("Art").Value, 0).ToString & ") des Vorgangs ist aber keine gültige Vorgangart.", 10)
                End If
                BPVorgang.Next()
            Loop
        Else
            Protokoll.WriteEntry("Es wurde kein Vorgang mit der WebshopID: " & OrderID & " gefunden.", 10)
        End If

        ' Das Gleiche machen wir auch noch einmal für das Vorgangsarchiv
        Protokoll.WriteEntry("Es wird in der Tabelle Vorgangarchiv nach der WebshopID: " & OrderID.ToString & " gesucht.", 10)

        If BPVorgangarchiv.IsRanged Then
            BPVorgangarchiv.CancelRange()
        End If
        BPVorgangarchiv.First()
        BPVorgangarchiv.Indices.Item(WHDIDIndex).Select()
        BPVorgangarchiv.SetKey()
        BPVorgangarchiv.Fields.Item(WHDIDFeld).AsString = OrderID
        BPVorgangarchiv.KeyFieldCount = 1
        If BPVorgangarchiv.GotoKey Then

            'Der Vorgang wurde gefunden
            Do While StringNOTDBNull(BPVorgangarchiv.Fields.Item(WHDIDFeld).Text, "") = OrderID And Not BPVorgangarchiv.Eof
                BelegNummer = StringNOTDBNull(BPVorgangarchiv.Fields.Item("BelegNr").Text, "")
                If VorgangsListe.Contains(IntegerNotDBNull(BPVorgangarchiv.Fields.Item("Art").Value, 0).ToString) Then
                    Belegnummerliste.Add(BelegNummer)
                    Protokoll.WriteEntry("Gefundene Belegnummer: " & BelegNummer, 10)
                Else
                    Protokoll.WriteEntry("Die WebshopID wurde im Vorgangarchiv gefunden (" & BelegNummer & ") - die Vorgangart (" & IntegerNotDBNull(BPVorgangarchiv.Fields.Item("Art").Value, 0).ToString & ") des Vorgangs ist aber keine gültige Vorgangart.", 10)
                End If
                BPVorgangarchiv.Next()
            Loop
        Else
            Protokoll.WriteEntry("Es wurde kein Vorgang im Archiv mit der WebshopID: " & OrderID & " gefunden.", 10)
        End If

        ' Wir prüfen, ob über der oder den Datensätze(n) aus dem Vorgang und Vorgangsarchiv auch ein Eintrag im Versand anzufinden ist.

        If Belegnummerliste.Count = 0 Then
            'Es wurde weder im Vorgang noch VorgangArchiv ein Datensatz zur Bestellung gefunden.
            'Damit ist die Versand/Versandarchiv schon einmal "draußen"
            Protokoll.WriteEntry("Es wurde weder im Vorgang noch Vorgangarchiv ein passender Datensatz zur Bestellung gefunden - Versand kann nicht geprüft werden - Bedingung ist falsch", 999)
            ' With no matching document the result is false, even with the inverted flag set.
            VersandStatus = False

            Return VersandStatus
        End If

        ' hier haben wir konkret etwas zu prüfen. Wir durchlaufen die gesamte Belegnummerliste und prüfen in den Versand
        For Each tmpBelegnummer In Belegnummerliste
            Protokoll.WriteEntry("Es wird geprüft, ob es im Versand einen Datensatz mit der BelegNr: " & tmpBelegnummer & " gibt", 10)

            ' hier könnte mal mit result function gesucht werden, geht aber aus irgendeinem Grund nicht. evtl Collision mit FBGetrecord ?
            If BPVersand.IsRanged Then
                BPVersand.CancelRange()
            End If
            BPVersand.First()
            BPVersand.Indices("BelegNr").Select()

            BPVersand.SetKey()
            BPVersand.Fields("BelegNr").AsString = tmpBelegnummer

            ' A shipment row for any one document number is enough.
            If BPVersand.GotoKey Then
                Protokoll.WriteEntry("Es wurde für die Belegnummer: " & tmpBelegnummer & " im Versand ein Datensatz gefunden - Bedingung ist erfüllt.", 999)
                VersandStatus = True ' dann ist die Bedingung schon erfüllt
                ' Remaining document numbers are not looked up after the first hit.
                Exit For ' wir machen an der Stelle einen Abbruch, damit wir aus der for next loop rauskommen. Wir haben, was wir brauchen.
            Else
                Protokoll.WriteEntry("Mit der BelegNr: " & tmpBelegnummer & " wurde kein Datensatz im Versand gefunden", 10)
            End If

        Next

        ' jetzt prüfen wir, ob wir es bei der Versandstatusprüfung mit einer invertierten Prüfung zu tun haben oder nicht.
        ' Eine invertierte Prüfung ist "Versand darf nicht vorhanden sein"
        If VersandStatus = False Then
            ' wir haben keinen oder zumindest nicht den gesuchten Datensatz im Versand gefunden
            ' jetzt wird geprüft, ob "Versand Darf nciht vorhanden sein" in der Tabelle AutoExport auf True steht.
            If Not IntegerNotDBNull(Statusrow("VersandNichtVorhanden"), 0) = 1 Then
                'Wir haben keinen Versand gefunden, der einen Datensatz aus dem Vorgang hat. Dann greift hier die
                'normale Prüfung, d.h. es ist alles OK - wir sind auf der richtigen Seite. Wenn der Versand da ist, soll etwas passieren.
                Protokoll.WriteEntry("Es konnte im Versand kein Vorgang zur Shopbestellung gefunden werden - die Bedingung ist nicht erfüllt.", 999)
            Else
                ' in diesem Fall besagt "Versand darf nicht vorhanden sein" dass kein Versand vorhanden sein darf. Wenn das hier dann der Fall ist, ist die Bedingung eigentlich erfüllt.
                Protokoll.WriteEntry("Es darf kein Versanddatensazu vorhanden sein - das ist er nicht - die Bedingung ist erfüllt.", 999)
                ' The inverted flag turns "no shipment for any found document" into a pass.
                VersandStatus = True
            End If
        Else
            ' Hier wurde eine Zeile für den Vorgang im Versand gefunden.
            ' wenn Versand erfüllt ist, dann können wir prüfen, ob wir eine invertierte Prüfung haben.
            If IntegerNotDBNull(Statusrow("VersandNichtVorhanden"), 0) = 1 Then
                ' Wir haben einen Datensatz im Versand gefunden, obwohl das nicht gewünscht war - damit ist die Bedingung falsch. --> dann muss die Ausgabe nur entsprechend angepasst werden, wenn es für den Nutzer verständlicher ausgegeben werden soll.
                Protokoll.WriteEntry("Ein Datensatz im Versand wurde gefunden - es soll aber keiner vorhanden sein - Bedingung ist nicht erfüllt.", 999)
                ' The inverted flag turns a found shipment into a failure.
                VersandStatus = False
            Else
                ' Wir haben eine Zeile im Versand gefunden und Eine Zeile wird auch erwartet. --> Alles OK
                Protokoll.WriteEntry("Ein Datensatz im Versand wurde gefunden.", 999)
            End If
        End If
        Return VersandStatus
    End Function


    ''' <summary>
    ''' Checks archived shipments for the order's documents and collects their tracking numbers into
    ''' TrackingnummernHashset. Unlike the other checks, it does not stop at the first document with
    ''' a hit, so tracking numbers from every matching document end up in the set. The outcome table
    ''' is the same as in BPGetVersandStatus.
    ''' </summary>
    Function BPGetVersandArchivStatus(ByVal Statusrow As DataRow, ByVal OrderID As String, ByRef TrackingnummernHashset As HashSet(Of String)) As Boolean
        Dim Belegnummerliste As New HashSet(Of String)
        Dim VorgangsListe As List(Of String)
        Dim FXFormel As String
        Dim BelegNummer As String
        Dim tmpBelegnummer As String
        Dim VersandArchivStatus As Boolean
        Dim WHDIDFeld As String
        Dim WHDIDIndex As String
        WHDIDFeld = FBGetProgrammParameter("BPVorgang_WSHOPIDFeld", FBProgramParameterType.STRING, "APPPARAMETER", Nothing).ToString.ToUpper
        WHDIDIndex = FBGetProgrammParameter("BPVorgang_WSHOPIDIndex", FBProgramParameterType.STRING, "APPPARAMETER", Nothing).ToString.ToUpper

        VersandArchivStatus = False
        ' The caller's set is emptied on every call, even when the check is switched off.
        ' Afterwards it holds only numbers found for this order.
        TrackingnummernHashset.Clear()
        Protokoll.WriteEntry("- - - Versandarchiv Status prüfen - geprüft wird die Tabelle VORGANG, WSHOPID = " & OrderID, 10)


        ' A switched-off check passes and leaves the tracking set empty.
        If IntegerNotDBNull(Statusrow("VersandArchivNoCheck"), 0) = 1 Then
            Protokoll.WriteEntry("Versandarchiv soll nicht geprüft werden - die Bedingung ist erfüllt.", 999)
            VersandArchivStatus = True
        Else
            FXFormel = StringNOTDBNull(Statusrow("Versandarchiv"), "")
            Protokoll.WriteEntry("Alle Versandarchivvorgänge: " & FXFormel, 10)

            If IsNothing(FXFormel) Then
                FXFormel = ""
            End If

            ' Kinds must be bare numbers separated by commas. A record without a kind matches the
            ' entry 0.
            VorgangsListe = New List(Of String)(FXFormel.Split(","))
            If VorgangsListe.Count = 0 Then
                Protokoll.WriteEntry("Es wurde kein Vorgang hinterlegt, der zu prüfen ist, ob daraus ein Versandarchivdatensatz generiert wurde - die Bedingung ist falsch.", 999)
            Else
                ' The accepted kinds are listed only when the log level is exactly 10.
                If Protokoll_Protokollierstufe = 10 Then
                    Protokoll.WriteEntry("Es wird in der Tabelle Vorgang nach der WebshopID: " & OrderID.ToString & " gesucht.", 999)
                    For Each Vorgangsart As String In VorgangsListe
                        Protokoll.WriteEntry("Gültige Vorgangart zu der ein Versandarchivdatensatz gesucht wird: " & Vorgangsart, 999)
                    Next
                End If

                Belegnummerliste.Clear()
                If BPVorgang.IsRanged Then
                    BPVorgang.CancelRange()
                End If
                BPVorgang.First()

                BPVorgang.Indices.Item(WHDIDIndex).Select()
                BPVorgang.SetKey()
                BPVorgang.Fields.Item(WHDIDFeld).AsString = OrderID
                BPVorgang.KeyFieldCount = 1
                If BPVorgang.GotoKey Then
                    'Der Vorgang wurde gefunden
                    Do While StringNOTDBNull(BPVorgang.Fields.Item(WHDIDFeld).Text, "") = OrderID And Not BPVorgang.Eof
                        BelegNummer = StringNOTDBNull(BPVorgang.Fields.Item("BelegNr").Text, "")
                        If VorgangsListe.Contains(IntegerNotDBNull(BPVorgang.Fields.Item("Art").Value, 0).ToString) Then
                            Belegnummerliste.Add(BelegNummer)
                            Protokoll.WriteEntry("Die WebshopID wurde gefunden bei der Belegnummer:" & BelegNummer, 10)
                        Else
                            Protokoll.WriteEntry("Die WebshopID wurde gefunden (" & BelegNummer & ") - die Vorgangart (" & IntegerNotDBNull(BPVorgang.Fields.Item("Art").Value, 0).ToString & ") des Vorgangs ist aber keine gültige Vorgangart.", 10)
                        End If
                        BPVorgang.Next()
                    Loop
                Else
                    Protokoll.WriteEntry("Es wurde kein Vorgang mit der WebshopID: " & OrderID & " gefunden.", 10)
                End If

                ' Das Gleiche machen wir auch noch einmal für das Vorgangsarchiv
                Protokoll.WriteEntry("Es wird in der Tabelle Vorgangarchiv nach der WebshopID: " & OrderID.ToString & " gesucht.", 10)

                If BPVorgangarchiv.IsRanged Then
                    BPVorgangarchiv.CancelRange()
                End If
                BPVorgangarchiv.First()
                BPVorgangarchiv.Indices.Item(WHDIDIndex).Select()
                BPVorgangarchiv.SetKey()
                BPVorgangarchiv.Fields.Item(WHDIDFeld).AsString = OrderID
                BPVorgangarchiv.KeyFieldCount = 1
                If BPVorgangarchiv.GotoKey Then
                    'Der Vorgang wurde gefunden
                    Do While StringNOTDBNull(BPVorgangarchiv.Fields.Item(WHDIDFeld).Text, "") = OrderID And Not BPVorgangarchiv.Eof
                        BelegNummer = StringNOTDBNull(BPVorgangarchiv.Fields.Item("BelegNr").Text, "")
                        If VorgangsListe.Contains(IntegerNotDBNull(BPVorgangarchiv.Fields.Item("Art").Value, 0).ToString) Then
                            Belegnummerliste.Add(BelegNummer)
                            Protokoll.WriteEntry("Die WebshopID wurde gefunden bei der Belegnummer:" & BelegNummer, 10)
                        Else
                            Protokoll.WriteEntry("Die WebshopID wurde im Vorgangarchiv gefunden (" & BelegNummer & ") - die Vorgangart (" & IntegerNotDBNull(BPVorgangarchiv.Fields.Item("Art").Value, 0).ToString & ") des Vorgangs ist aber keine gültige Vorgangart.", 10)
                        End If
                        BPVorgangarchiv.Next()
                    Loop
                Else
                    Protokoll.WriteEntry("Es wurde kein Vorgang im Archiv mit der WebshopID: " & OrderID & " gefunden.", 10)
                End If

                ' If neither document table yields a document of an accepted kind, the result
                ' stays false even when the inverted flag is set. The inversion only applies once
                ' at least one document number exists.
                If Belegnummerliste.Count = 0 Then
                    'Es wurde weder im Vorgang noch VorgangArchiv ein Datensatz zur Bestellung gefunden.
                    'Damit ist die Versand/Versandarchiv schon einmal "draußen"
                    Protokoll.WriteEntry("Es wurde weder im Vorgang noch Vorgangarchiv ein passender Datensatz zur Bestellung gefunden - Versandarchiv kann nicht geprüft werden - Bedingung ist falsch", 999)


                Else
                    ' hier haben wir konkret etwas zu prüfen. Wir durchlaufen die gesamte Belegnummerliste und prüfen im Versandarchiv
                    For Each tmpBelegnummer In Belegnummerliste
                        Protokoll.WriteEntry("Es wird geprüft, ob es im Versandarchiv einen Datensatz mit der BelegNr: " & tmpBelegnummer & " gibt", 10)
                        ' hier könnte mal mit result function gesucht werden, geht aber aus irgendeinem Grund nicht. evtl Collision mit FBGetrecord ?
                        BPVersandArchiv.First()
                        If BPVersandArchiv.IsRanged Then
                            BPVersandArchiv.CancelRange()
                        End If
                        BPVersandArchiv.Indices.Item("BelegNr").Select()
                        BPVersandArchiv.SetKey()
                        BPVersandArchiv.Fields.Item("BelegNr").AsString = tmpBelegnummer

                        ' hier kann es mehr als einen Datensatz geben
                        If BPVersandArchiv.GotoKey Then
                            ' One document can have several archived shipment rows. The loop walks
                            ' them until the document number changes or the table ends.
                            Do While Not BPVersandArchiv.Eof And BPVersandarchiv_BelegNr.AsString = tmpBelegnummer
                                ' Blank or whitespace-only package numbers are skipped, but a
                                ' non-blank number is added exactly as read, without trimming. The
                                ' set drops repeats, so a number on two rows appears once.
                                If Not StringNOTDBNull(BPVersandArchiv.Fields.Item("PktNr").Text, "").Trim = "" Then
                                    TrackingnummernHashset.Add(StringNOTDBNull(BPVersandArchiv.Fields.Item("PktNr").Text, ""))
                                End If
                                BPVersandArchiv.Next()
                            Loop
                            Protokoll.WriteEntry("Es wurde für die Belegnummer: " & tmpBelegnummer & " im Versandarchiv mind. ein Datensatz gefunden - Bedingung ist erfüllt.", 999)
                            ' There is no Exit For here. The remaining document numbers are still
                            ' scanned so that their tracking numbers are collected too.
                            VersandArchivStatus = True ' dann ist die Bedingung schon erfüllt
                        Else
                            Protokoll.WriteEntry("Mit der BelegNr: " & tmpBelegnummer & " wurde kein Datensatz im VersandArchiv gefunden", 10)
                        End If
                    Next
                    ' jetzt prüfen wir, ob wir es bei der Versandstatusprüfung mit einer invertierten Prüfung zu tun haben oder nicht.
                    ' Eine invertierte Prüfung ist "Versand darf nicht vorhanden sein"
                    If VersandArchivStatus = False Then
                        ' wir haben keinen oder zumindest nicht den gesuchten Datensatz im Versandarchiv gefunden
                        ' jetzt wird geprüft, ob "Versand Darf nicht vorhanden sein" in der Tabelle AutoExport auf True steht.
                        If Not IntegerNotDBNull(Statusrow("VersandArchivNichtVorhanden"), 0) = 1 Then
                            'Wir haben keinen Versandarchiv gefunden, der einen Datensatz aus dem Vorgang hat. Dann greift hier die
                            'normale Prüfung, d.h. es ist alles OK - wir sind auf der richtigen Seite. Wenn der Versand da ist, soll etwas passieren.
                            Protokoll.WriteEntry("Es konnte im Versandarchiv kein Vorgang zur Shopbestellung gefunden werden - die Bedingung ist nicht erfüllt.", 999)
                        Else
                            ' in diesem Fall besagt "Versand darf nicht vorhanden sein" dass kein Versand vorhanden sein darf. Wenn das hier dann der Fall ist, ist die Bedingung eigentlich erfüllt.
                            Protokoll.WriteEntry("Es darf kein Versandarchivdatensatz vorhanden sein - das ist er nicht - die Bedingung ist erfüllt.", 999)
                            ' The inverted flag turns "no archived shipment for any found
                            ' document" into a pass. The tracking set is then empty.
                            VersandArchivStatus = True
                        End If
                    Else
                        ' Hier wurde eine Zeile für den Vorgang im Versandarchiv gefunden.
                        ' wenn VersandArchiv erfüllt ist, dann können wir prüfen, ob wir eine invertierte Prüfung haben.
                        If IntegerNotDBNull(Statusrow("VersandArchivNichtVorhanden"), 0) = 1 Then
                            ' Wir haben einen Datensatz im Versandarchiv gefunden, obwohl das nicht gewünscht war - damit ist die Bedingung falsch. --> dann muss die Ausgabe nur entsprechend angepasst werden, wenn es für den Nutzer verständlicher ausgegeben werden soll.
                            Protokoll.WriteEntry("Ein Datensatz im Versandarchiv wurde gefunden - es soll aber keiner vorhanden sein - Bedingung ist nicht erfüllt.", 999)
                            ' With the inverted flag a hit turns the result false, but the
                            ' tracking numbers gathered above stay in the set.
                            VersandArchivStatus = False
                        Else
                            ' Wir haben eine Zeile im Versandarchiv gefunden und Eine Zeile wird auch erwartet. --> Alles OK
                            Protokoll.WriteEntry("Ein Datensatz im Versandarchiv wurde gefunden - das soll auch so sein - Bedingung erfüllt.", 999)
                        End If
                    End If
                End If
            End If
        End If
        Return VersandArchivStatus

    End Function


End Module
