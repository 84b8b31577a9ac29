' Pushes stock levels and delivery-time IDs for a set of articles, plus the bill-of-material
' parents that use them, to the shop. The one function has two phases. First it looks up each
' article, loads the report variables needed by the "stock" and "delivery_time_id" field
' assignments, evaluates those expressions and collects one record per article number in a
' Hashtable. Then it sends every collected record, through the API or through MySQL. The same
' BPArtikel, BPArtikelLieferanten and BPLager cursors are repositioned for the component and then
' for each parent, so variables must be loaded right after positioning and before evaluating the
' expressions.
Imports System.Security.Cryptography

Imports akbTransfer
Imports ChilkatDotNet47
Imports CryptSharp
Imports FirebirdSql.Data.FirebirdClient
Imports LL19
Imports LL19.LL
Imports MySql.Data
Imports PureComponents.Common
Imports PureComponents.EntrySet
Imports SautinSoft
Imports ShopConnectFlex6.mdlAllgemein
Imports ShopConnectFlex6.mdlBP_LL_Felder
Imports ShopConnectFlex6.mdlBPKonstArtikellieferanten
Imports ShopConnectFlex6.mdlBPKonstFreifelder
Imports ShopConnectFlex6.mdlBPKonstLager
Imports ShopConnectFlex6.mdlFBDatenbank
Imports ShopConnectFlex6.mdlLL_Felder
Imports ShopConnectFlex6.mdlMySQL

Partial Module MdlSCSWFlex6
    Public Function Shipping_Instock_setzen(BPArtNrliste As HashSet(Of String)) As Boolean
        ' Times each single transfer in the second phase; Laufzeit measures the whole run.
        Dim StopUhr As New Stopwatch

        'SIB beim Artikel wird nur mit einer Exe gesetzt!
        'SIT beim Artikel wird nur mit einer Exe gesetzt!

        Dim ArtNr As String
        Dim Msg As String
        Dim Jsonzeile As String
        Dim Fehler As Boolean

        ' The MySQL path is used only if this parameter is true and the licence is Enterprise, as
        ' checked in the transfer loop.
        Dim UseMySQL As Boolean = FBHashGetProgrammParameter("EntUpdateArtDelTimeStockUseMySQL", FBProgramParameterType.BOOLEAN)

        ' Expression text assigned to the shop field product.stock; an empty result means stock is
        ' never evaluated, and records keep the initial stock value.
        Dim Stocknew As String = mdlLL_Felder.GetFeldzuweisung("product", "stock", -100, Nothing)
        ' Expression text for product.delivery_time_id; an empty result leaves DeliveryTimeID as
        ' an empty string in every record.
        Dim Deliverytimenew As String = mdlLL_Felder.GetFeldzuweisung("product", "delivery_time_id", -100, Nothing)

        Dim tabellenliste As New HashSet(Of String)
        Dim feldliste As New HashSet(Of String)
        Dim benötigtevariablen As HashSet(Of String)
        Dim benötigtevariablenstring As String
        Dim isartikelparentaktiv_sedungskategorie As Boolean
        Dim addallecategory As Boolean

        ' Maps article number (component or BOM parent) to its collected record; it prevents
        ' duplicate records and is the work list for the transfer phase.
        Dim StructListeparentID的NummerSC As New Hashtable
        ''Neuerung 27.05.2022:
        Dim struct的ProductStockDeliveryTimeID As ProductID_Stock_DeliverytimeID_Struct = Nothing


        Dim Laufzeit As New Stopwatch

        ' Clears the work list and the table and field sets before they are filled, so each call
        ' starts empty.
        StructListeparentID的NummerSC.Clear()

        feldliste.Clear()
        feldliste.Add("stock")
        feldliste.Add("delivery_time_id")

        tabellenliste.Clear()
        tabellenliste.Add("product")

        ' Finds which report variables the two product field assignments reference, so only those
        ' sources (article, suppliers, warehouses) are loaded per article.
        benötigtevariablen = GetBenötigteZuweisungsVariablen(tabellenliste, feldliste, "", "", False, Nothing)
        ' Joined with commas so the checks below can test for a source with a simple substring
        ' search, e.g. "ARTIKEL_LAGER_" & lager.
        benötigtevariablenstring = String.Join(",", benötigtevariablen)

        Protokoll.WriteEntryProcedure("Lager und Umsatz wird bei den Artikeln im Shop hinterlegt.", 999)

        ' Defines all report fields once before the loop; the per-article variable loads and
        ' EvaluateExpression calls below rely on them.
        LL_Define_Fields("ALLEFELDER", True)

        Laufzeit.Reset()
        Laufzeit.Start()
        ' Phase one: each given article yields at most one record for itself and, through the BOM
        ' table, records for the parent articles that contain it.
        For Each ArtNr In BPArtNrliste
            ' Blank article numbers are skipped without a log entry.
            If ArtNr.Trim = "" Then
                Continue For
            End If
            ' Positions the article table on the "Nr" index by key; if there is no exact match,
            ' the article is logged and skipped.
            BPArtikel.Indices.Item("Nr").Select()
            BPArtikel.First()
            BPArtikel.SetKey()
            BPARTIKEL_ARTNR.AsString = ArtNr
            If BPArtikel.GotoKey = False Then
                Msg = "! Shipping_Instock: Der Artikel mit der ArtNr: " & ArtNr & " kann nicht gefunden werden."
                Protokoll.WriteEntry(Msg, 999)
                Continue For
            End If

            ' An article without the webshop flag gets no record of its own but still falls
            ' through to the BOM lookup, because a parent containing it may be in the shop.
            If BooleanNotDBnull(BPArtikel.Fields.Item(BPArtikel_Webshopkennzeichenfeld).Value, False) = False Then 'Artikel ist nicht mehr im Shop eingestellt
                Msg = "Der Artikel mit der ArtNr: " & ArtNr & " ist nicht im Shop - es wird geprüft, ob er Bestandteil eines Stücklistenartikel ist."
                Protokoll.WriteEntryProcedure(Msg, 10)
                'Trotzdem weitermachen 's könnte ja ein berücksichtigungswürdiger Stücklistenartikel sein

            Else
            ' Skips the article entirely, including its BOM lookup, if it was already collected,
            ' for example as the parent of an earlier component.
            If StructListeparentID的NummerSC.ContainsKey(ArtNr) = True Then 'Artikel wurde schon als parent behandelt.
                Continue For
            End If

            ' Loads this article's variables into the report engine so the expressions evaluated
            ' below see its values.
            LL_GetVariables_From_BP("ARTIKEL", "ARTIKEL", True, benötigtevariablen, False, False)


            ' Supplier variables are loaded only when an expression references them.
            If benötigtevariablenstring.Contains("ARTIKELLIEFERANTEN") = True Then
                'Lieferant muss bei Bearbeitung des Artikels ermittelt werden, weil die Kunden bei jedem Artikel die Preise pflegen wollen
                isartikelparentaktiv_sedungskategorie = True
                addallecategory = False

                ' The ArtNrAdrNr index is searched with only its first key field (KeyFieldCount =
                ' 1), so GotoKey lands on the first supplier row of this upper-cased article
                ' number.
                BPArtikelLieferanten.First()
                BPArtikelLieferanten.Indices.Item("ArtNrAdrNr").Select()
                BPArtikelLieferanten.SetKey()
                BPArtikelLieferanten.Fields.Item("ArtNr").AsString = ArtNr.ToUpper
                BPArtikelLieferanten.KeyFieldCount = 1
                If BPArtikelLieferanten.GotoKey = True Then
                    ' Walks the article's supplier rows and stops on the first with StdKz set,
                    ' leaving the cursor on that standard supplier for the variable load.
                    Do Until BPArtikelLieferanten.Eof = True Or StringNOTDBNull(BPArtikelLieferanten.Fields.Item("ArtNr").Text, "") <> ArtNr.ToUpper
                        If BooleanNotDBnull(BPArtikelLieferanten.Fields.Item("StdKz").Value, False) = True Then
                            addallecategory = True
                            isartikelparentaktiv_sedungskategorie = False
                            Exit Do
                        End If
                        BPArtikelLieferanten.Next()
                    Loop
                End If
                ' With no standard supplier, the flag passed to LL_GetVariables_From_BP stays
                ' True, which the warning describes as using dummy data.
                If addallecategory = False Then
                    'Warnung bringen
                    Msg = "!! Shipping_Instock_Setzen: Kein Standard-Lieferant bei diesem Artikel " & ArtNr & " hinterlegt - Dummy-Daten werden verwendet."
                    Protokoll.WriteEntry(Msg, 999)
                End If
                LL_GetVariables_From_BP("ARTIKELLIEFERANTEN", "ARTIKELLIEFERANTEN", False, benötigtevariablen, isartikelparentaktiv_sedungskategorie, False)
            End If

            ' For each master warehouse referenced by the expressions, positions BPLager on
            ' warehouse number plus article number before loading that warehouse's variables.
            If benötigtevariablenstring.Contains("ARTIKEL_LAGER") = True Then
                For Each lager In BPLager_Stammlagerliste
                    If benötigtevariablenstring.Contains("ARTIKEL_LAGER_" & lager) = True Then


                        BPLager.First()
                        BPLager.Indices.Item("LagNr").Select()
                        BPLager.SetKey()
                        BPLager.Fields.Item("LagNR").AsString = lager
                        BPLager.Fields.Item("ArtNR").AsString = ArtNr
                        ' A missing stock row sets the flag to True so the variables are loaded
                        ' with substitute data instead of another article's row.
                        If BPLager.GotoKey = True Then
                            isartikelparentaktiv_sedungskategorie = False
                        Else
                            isartikelparentaktiv_sedungskategorie = True
                            Msg = "Shipping_Instock_setzen: Bei dem Artikel " & ArtNr & " gibt es kein Stammlager: " & lager
                            Protokoll.WriteEntryProcedure(Msg, 999)
                        End If
                        ' Variables are named per warehouse, e.g. for warehouse "1" the prefix is
                        ' "ARTIKEL_LAGER_1", matching the check above.
                        LL_GetVariables_From_BP("LAGER" & lager, "ARTIKEL_LAGER_" & lager, False, benötigtevariablen, isartikelparentaktiv_sedungskategorie, False)
                    End If
                Next
            End If

            ' The shop product ID is generated from the article's database ID, not from its
            ' article number.
            struct的ProductStockDeliveryTimeID.ProductID = GenerateIDfromBPID(BPTabellenname_Auswahl.ARTIKEL, BPArtikel.Fields.Item("ID").Value, IDCrypto, 1)
            ' Stock and DeliveryTimeID start from fixed initial values; if an expression is empty
            ' or throws, these values stay in the record and are still transferred.
            struct的ProductStockDeliveryTimeID.Stock = -99999999
            struct的ProductStockDeliveryTimeID.DeliveryTimeID = ""
            struct的ProductStockDeliveryTimeID.BPArtNR = ArtNr

            ' An evaluation failure is logged as an error but does not stop the run or set the
            ' function's return value.
            If Stocknew <> "" Then
                Try
                    If StructListeparentID的NummerSC.ContainsKey(ArtNr) = False Then
                        struct的ProductStockDeliveryTimeID.Stock = LL.EvaluateExpression(Stocknew, True)
                        Msg = ArtNr & " (Standardartikel) stock: " & struct的ProductStockDeliveryTimeID.Stock.ToString
                        Protokoll.WriteEntry(Msg, 10)
                    End If
                Catch ex As Exception
                    Msg = "Ein Fehler ist aufgetreten beim Versuch den (stock (Lagerbestand)) für Artikel: " & ArtNr & " zu besorgen. Er wird nicht neu übertragen: " & ex.Message & vbCrLf & Stocknew
                    Protokoll.WriteErrorEntry("Shipping_Instock_Setzen:" & Msg)
                End Try
            End If
            If Deliverytimenew <> "" Then
                Try
                    If StructListeparentID的NummerSC.ContainsKey(ArtNr) = False Then

                        struct的ProductStockDeliveryTimeID.DeliveryTimeID = LL.EvaluateExpression(Deliverytimenew, True)
                        Msg = ArtNr & " (Standardartikel) Delivery_Time_ID: " & struct的ProductStockDeliveryTimeID.DeliveryTimeID
                        Protokoll.WriteEntry(Msg, 10)
                    End If
                Catch ex As Exception
                    Msg = "Ein Fehler ist aufgetreten beim Versuch die Lieferzeit (Delivery Time ID) für Artikel: " & ArtNr & " zu besorgen. Wird nicht neu übertragen " & ex.Message & vbCrLf & Deliverytimenew
                    Protokoll.WriteErrorEntry("Shipping_Instock_Setzen:" & Msg)
                End Try
            End If
            ' The record is stored under the article number; the check keeps a later duplicate
            ' from raising an exception on Add.
            If StructListeparentID的NummerSC.ContainsKey(ArtNr) = False Then
                StructListeparentID的NummerSC.Add(ArtNr, struct的ProductStockDeliveryTimeID)
            End If
            End If

            ' Finds BOM rows that list the current article as a component, with the parent article
            ' in SlArtNr, by searching only on the first key field.
            BPArtikelStueckliste.Indices.Item("ArtNr").Select()
            BPArtikelStueckliste.SetKey()
            BPArtikelStueckliste.Fields.Item("Artnr").AsString = ArtNr
            BPArtikelStueckliste.KeyFieldCount = 1
            If BPArtikelStueckliste.GotoKey = True Then
                ' Loops while the component number still matches; the comparison is case-sensitive
                ' on the text, unlike the upper-cased supplier search.
                Do Until BPArtikelStueckliste.Fields.Item("ArtNr").Text <> ArtNr Or BPArtikelStueckliste.Eof = True
                    Msg = "Der Artikel " & ArtNr & " ist Bestandteil des Stücklistenartikels: " & StringNOTDBNull(BPArtikelStueckliste.Fields.Item("SlArtNr").Text, "") & " - auch bei diesem Artikel wird die Verfügbarkeit geprüft."
                    Protokoll.WriteEntryProcedure(Msg, 999)
                    ' Repositions the shared article cursor onto the parent article; from here on
                    ' BPArtikel reads the parent, not the component.
                    BPArtikel.Indices.Item("Nr").Select()
                    BPArtikel.First()
                    BPArtikel.SetKey()
                    BPARTIKEL_ARTNR.AsString = BPArtikelStueckliste.Fields.Item("SlArtNr").Text
                    If BPArtikel.GotoKey = True Then
                        Dim Stuecklistenartikelnummer As String = BPARTIKEL_ARTNR.Text
                        ' A parent already collected is not evaluated again, so a parent shared by
                        ' several changed components is sent once.
                        If StructListeparentID的NummerSC.ContainsKey(Stuecklistenartikelnummer) = False Then

                            'Sonstige Voraussetzungen (aktiv in Shopkennzeichen, nicht fertigungsartikel prüfen

                            If BooleanNotDBnull(BPArtikel.Fields.Item(BPArtikel_Webshopkennzeichenfeld).Value, False) = False Then 'Artikel ist nicht mehr im Shop eingestellt
                                Msg = "  Der Stücklistenartikel mit der ArtNr: " & Stuecklistenartikelnummer & " ist nicht im Shop - er braucht hier nicht bzgl. Bestandsänderung geprüft werden."
                                Protokoll.WriteEntryProcedure(Msg, 10)
                            ElseIf BooleanNotDBnull(BPArtikel.Fields.Item("FertArtKz").Value, False) = True Then
                                Msg = "  Der Stücklistenartikel ist ein Fertigungsartikel - Stücklistenprüfung unnötig!"
                                Protokoll.WriteEntryProcedure(Msg, 999)
                            Else


                                ' Same loading sequence as for the component (article, standard
                                ' supplier, master warehouses), now applied to the parent's number
                                ' and record.
                                LL_GetVariables_From_BP("ARTIKEL", "ARTIKEL", True, benötigtevariablen, False, False)

                                If benötigtevariablenstring.Contains("ARTIKELLIEFERANTEN") = True Then
                                    isartikelparentaktiv_sedungskategorie = True
                                    addallecategory = False

                                    BPArtikelLieferanten.First()
                                    BPArtikelLieferanten.Indices.Item("ArtNrAdrNr").Select()
                                    BPArtikelLieferanten.SetKey()
                                    BPArtikelLieferanten.Fields.Item("ArtNr").AsString = Stuecklistenartikelnummer.ToUpper
                                    BPArtikelLieferanten.KeyFieldCount = 1
                                    If BPArtikelLieferanten.GotoKey = True Then
                                        Do Until BPArtikelLieferanten.Eof = True Or StringNOTDBNull(BPArtikelLieferanten.Fields.Item("ArtNr").Text, "") <> Stuecklistenartikelnummer.ToUpper
                                            If BooleanNotDBnull(BPArtikelLieferanten.Fields.Item("StdKz").Value, False) = True Then
                                                addallecategory = True
                                                isartikelparentaktiv_sedungskategorie = False
                                                Exit Do
                                            End If
                                            BPArtikelLieferanten.Next()
                                        Loop
                                    End If
                                    If addallecategory = False Then
                                        'Warnung bringen
                                        Msg = "Kein Standard-Lieferant bei diesem Stücklistenartikel (" & Stuecklistenartikelnummer & ") hinterlegt - Dummy-Daten werden verwendet."
                                        Protokoll.WriteEntryProcedure(Msg, 999)
                                    End If
                                    LL_GetVariables_From_BP("ARTIKELLIEFERANTEN", "ARTIKELLIEFERANTEN", False, benötigtevariablen, isartikelparentaktiv_sedungskategorie, False)
                                End If

                                If benötigtevariablenstring.Contains("ARTIKEL_LAGER") = True Then
                                    For Each lager In BPLager_Stammlagerliste
                                        If benötigtevariablenstring.Contains("ARTIKEL_LAGER_" & lager) = True Then


                                            BPLager.First()
                                            BPLager.Indices.Item("LagNr").Select()
                                            BPLager.SetKey()
                                            ' Uses the BPLager_LagNR and BPLager_ArtNR field
                                            ' references instead of looking fields up by name as
                                            ' in the component branch; both set the same two key
                                            ' parts.
                                            BPLager_LagNR.AsString = lager
                                            BPLager_ArtNR.AsString = Stuecklistenartikelnummer
                                            If BPLager.GotoKey = True Then
                                                isartikelparentaktiv_sedungskategorie = False
                                            Else
                                                isartikelparentaktiv_sedungskategorie = True
                                                Msg = "Bei diesem Artikel gibt es kein Stammlager: " & lager
                                                Protokoll.WriteEntryProcedure(Msg, 999)
                                            End If
                                            LL_GetVariables_From_BP("LAGER" & lager, "ARTIKEL_LAGER_" & lager, False, benötigtevariablen, isartikelparentaktiv_sedungskategorie, False)
                                        End If
                                    Next
                                End If

                                ' Reuses the record variable; its fields are fully reset here, so
                                ' nothing from the component's record carries over.
                                struct的ProductStockDeliveryTimeID.ProductID = GenerateIDfromBPID(BPTabellenname_Auswahl.ARTIKEL, BPArtikel.Fields.Item("ID").Value, IDCrypto, 1)
                                struct的ProductStockDeliveryTimeID.Stock = -99999999
                                struct的ProductStockDeliveryTimeID.DeliveryTimeID = ""
                                struct的ProductStockDeliveryTimeID.BPArtNR = Stuecklistenartikelnummer

                                If Stocknew <> "" Then
                                    Try
                                        If StructListeparentID的NummerSC.ContainsKey(Stuecklistenartikelnummer) = False Then
                                            struct的ProductStockDeliveryTimeID.Stock = LL.EvaluateExpression(Stocknew, True)
                                            Msg = Stuecklistenartikelnummer & " (Stückliste) instock: " & struct的ProductStockDeliveryTimeID.Stock.ToString
                                            Protokoll.WriteEntry(Msg, 10)
                                        End If
                                    Catch ex As Exception
                                        ' On failure, the parent's Stock keeps the value it was
                                        ' given before evaluation, and the message is logged as an
                                        ' ordinary entry rather than an error entry.
                                        Msg = "!! Ein Fehler ist aufgetreten beim Versuch den (instock Stückliste) zu besorgen für ArtNr: " & Stuecklistenartikelnummer & "  Er wird auf 0 gesetzt: " & ex.Message & vbCrLf & Stocknew
                                        Protokoll.WriteEntry("Shipping_Instock_Setzen:" & Msg, 999)
                                    End Try

                                End If
                                If Deliverytimenew <> "" Then
                                    Try
                                        If StructListeparentID的NummerSC.ContainsKey(Stuecklistenartikelnummer) = False Then
                                            struct的ProductStockDeliveryTimeID.DeliveryTimeID = LL.EvaluateExpression(Deliverytimenew, True)
                                            Msg = Stuecklistenartikelnummer & " (Stückliste) shippingtime: " & struct的ProductStockDeliveryTimeID.DeliveryTimeID.ToString
                                            Protokoll.WriteEntry(Msg, 10)
                                        End If

                                    Catch ex As Exception
                                        Msg = "!! Ein Fehler ist aufgetreten beim Versuch die Lieferzeit (shippingtime Stückliste) zu besorgen für ArtNr: " & Stuecklistenartikelnummer & " Wird auf 0 gesetzt " & ex.Message & vbCrLf & Deliverytimenew
                                        Protokoll.WriteEntry("Shipping_Instock_Setzen:" & Msg, 999)
                                    End Try
                                End If
                                ' Adds the parent only once, even if it appears in BOM rows of
                                ' several components in this run.
                                If StructListeparentID的NummerSC.ContainsKey(Stuecklistenartikelnummer) = False Then
                                    StructListeparentID的NummerSC.Add(Stuecklistenartikelnummer, struct的ProductStockDeliveryTimeID)
                                End If
                            End If

                        End If

                    End If
                    ' Advances to the next BOM row of the same component; the loop ends when the
                    ' component number changes or the table ends.
                    BPArtikelStueckliste.Next()
                Loop
            Else
                ' Components without BOM rows are only logged; their own record, if any, was
                ' already added above.
                Msg = "Der Artikel " & ArtNr & " ist nicht Bestandteil einer Stückliste."
                Protokoll.WriteEntryProcedure(Msg, 10)
            End If
        Next

        ' Phase two: every collected record is transferred in Hashtable enumeration order, which
        ' is not the order in which records were added.
        Fehler = False
        Protokoll.WriteEntry("Es werden nun " & StructListeparentID的NummerSC.Count.ToString & " Lageränderungen bei Artikeln im Shop gesetzt.", 999)
        'Übertragung Stückzahl, Liefervzeit Startet
        For Each Eintrag As DictionaryEntry In StructListeparentID的NummerSC
            ' Restart resets and starts the timer, so each logged duration covers one transfer
            ' only.
            StopUhr.Restart()
            ' Uses the API unless both the MySQL parameter and the Enterprise licence are true;
            ' e.g. MySQL enabled without Enterprise still goes through the API.
            If UseMySQL = False Or CSProgrammLizenz.EnterpriseEdition = False Then
                Jsonzeile = Shopware6_Product_UpdateStockDeliverytime(Eintrag.Value)
                Protokoll.WriteEntry("Lieferzeit und Lagerbestand über API übertragen: " & StopUhr.Elapsed.TotalMilliseconds.ToString & " ms", 10)
            Else
                Jsonzeile = Shopware6_Product_UpdateStockDeliverytime_MySQL(Eintrag.Value)
                Protokoll.WriteEntry("Lieferzeit und Lagerbestand über MySQL übertragen: " & StopUhr.Elapsed.TotalMilliseconds.ToString & " ms", 10)
            End If
            StopUhr.Stop()

            ' Both transfer functions return an empty string on success; any other text is treated
            ' as an error, logged together with the record's values and remembered in Fehler.
            If Jsonzeile <> "" Then
                Msg = "Ein Fehler ist aufgetreten beim Versuch den Lagerbestand / die Lieferzeit beim Artikel: " & Eintrag.Key.ToString & " zu aktualisieren:" & vbCrLf
                Msg &= "ProductID: " & CType(Eintrag.Value, ProductID_Stock_DeliverytimeID_Struct).ProductID & vbCrLf
                Msg &= "Stock: " & CType(Eintrag.Value, ProductID_Stock_DeliverytimeID_Struct).Stock.ToString & vbCrLf
                Msg &= "DeliveryTimeID: " & CType(Eintrag.Value, ProductID_Stock_DeliverytimeID_Struct).DeliveryTimeID
                Protokoll.WriteErrorEntry(Msg)
                Fehler = True
            End If
        Next

        ' The total runtime is logged only when running inside the IDE.
        If IsIde() = True Then Protokoll.WriteEntry("Shipping_Instock_Setzen: ---------------------------------------------------------- " & Laufzeit.ElapsedMilliseconds & " ms", 999)

        ' Returns False if at least one transfer reported an error; evaluation errors from phase
        ' one do not affect the result.
        If Fehler = True Then
            Return False
        End If

        Return True

    End Function
End Module
