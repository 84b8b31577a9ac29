' Works through the WARTETABELLE rows loaded by FBFillDataset and tries each deferred shop link:
' attaching a variant to its parent product (HAUPTARTIKEL) or adding an accessory through
' cross-selling (ZUBEHÖR). MySQLGetStringVALUE checks whether the products exist in the shop
' database, and FBExecuteSQLNonQuery deletes or updates the row. A row is deleted once its link
' succeeds. Otherwise its Retrycounter goes up by one and the row stays for a later run. Rows with
' any other BEREICH are left unchanged.
Partial Module MdlSCSWFlex6
	Public Function Shopware6_Wartetabelle_abarbeiten() As Boolean
		Dim Zähler As Integer
		FBFillDataset("WARTETABELLE", 26, "", "", "", Nothing, Nothing)

		Dim zeilen As Integer
		Dim ssql As String
		Dim phrase As String

		If IsNothing(FBDataset.Tables("WARTETABELLE")) = False Then
			phrase = "Es gibt: "
			zeilen = FBDataset.Tables("WARTETABELLE").Rows.Count
			Meldung = phrase + zeilen.ToString + " Datensätze in der Wartetabelle - das ist die Tabelle, die nach dem Artikelupload erneut prüft, " +
					 "ob evtl. Varianten noch zu Hauptartikeln zugewiesen werden müssen oder ob Zubehör zu einem Artikel hinzuzufügen ist."
			Protokoll.WriteEntry(Meldung, 999)

			For Each WAR As DataRow In FBDataset.Tables("WARTETABELLE").Rows
				' A value of -1 means "no retry update". Only the failure branches set it to the
				' stored counter (0 when the counter is null), so a null counter is written back
				' as 1.
				Zähler = -1

				Select Case WAR("BEREICH").ToString
					Case "HAUPTARTIKEL"
						Protokoll.WriteEntry("Hauptartikel --> Variante? " + StringNOTDBNull(WAR("ARTNR"), "") + " --> " + StringNOTDBNull(WAR("REFERENZARTNR"), "") + " wird geprüft", 10)
						' If the variant product no longer exists in the shop, the row is deleted
						' with no retry, since there is nothing left to attach.
						If MySQLGetStringVALUE("Select hex(id) from product where product.id=unhex('" + WAR("PRODUCTID").ToString + "');") <> "" Then
							If MySQLGetStringVALUE("Select hex(id) from product where product.id=unhex('" + WAR("ReferenzID").ToString + "');") <> "" Then
								' The code treats an empty string from each helper as success. Any
								' other result counts as a failure and leads to a retry.
								If Shopware6_Property_SetConfiguratorset(WAR("ReferenzID").ToString, WAR("OptionIDs").ToString) = "" Then
									If Shopware6_Property_SetParent_And_Option_On_Variant(WAR("ProductID").ToString, WAR("OptionIDs").ToString, WAR("ReferenzID").ToString) = "" Then
										ssql = "delete from Wartetabelle where Wartetabelle.ID=" + WAR("Id").ToString
										phrase = ""
										FBExecuteSQLNonQuery(ssql, Nothing, phrase)
									Else
										Zähler = IntegerNotDBNull(WAR("Retrycounter"), 0)
									End If
								Else
									Zähler = IntegerNotDBNull(WAR("Retrycounter"), 0)
								End If
							Else
								Zähler = IntegerNotDBNull(WAR("Retrycounter"), 0)
							End If

							If Zähler >= 0 Then
								ssql = "Update Wartetabelle set Retrycounter = " + (Zähler + 1).ToString + " where id=" + WAR("ID").ToString + ";"
								phrase = ""
								FBExecuteSQLNonQuery(ssql, Nothing, phrase)
							End If
						Else
							ssql = "delete from Wartetabelle where Wartetabelle.ID=" + WAR("Id").ToString
							phrase = ""
							FBExecuteSQLNonQuery(ssql, Nothing, phrase)
						End If

					Case "ZUBEHÖR"
						Protokoll.WriteEntry("Artikel --> Zubehör? " + StringNOTDBNull(WAR("ARTNR"), "") + " --> " + StringNOTDBNull(WAR("REFERENZARTNR"), "") + " wird geprüft", 10)
						' Unlike HAUPTARTIKEL, a missing reference product here is kept for retry
						' rather than deleted, and the IDs are lowercased before use.
						If MySQLGetStringVALUE("Select hex(id) from product where product.id=unhex('" + WAR("REFERENZID").ToString.ToLower + "');") <> "" Then
							If Shopware6_CrossSelling_Update(WAR("productid").ToString.ToLower, WAR("optionids").ToString.ToLower, WAR("REFERENZID").ToString.ToLower, IntegerNotDBNull(WAR("Positionswert"), 0)) = "" Then
								ssql = "delete from Wartetabelle where Wartetabelle.ID=" + WAR("Id").ToString
								phrase = ""
								FBExecuteSQLNonQuery(ssql, Nothing, phrase)
							Else
								Zähler = IntegerNotDBNull(WAR("Retrycounter"), 0)
								' The logged number is the counter before the increment, so the
								' first failure is logged as "0.".
								Protokoll.WriteErrorEntry((Zähler).ToString + ". Fehlversuch beim Artikel:  " + StringNOTDBNull(WAR("ARTNR"), "") + " den Zubehörartikel: " + StringNOTDBNull(WAR("REFERENZARTNR"), "") + " hinzuzufügen.")
							End If
						Else
							Zähler = IntegerNotDBNull(WAR("Retrycounter"), 0)
						End If

						If Zähler >= 0 Then
							ssql = "Update Wartetabelle set Retrycounter = " + (Zähler + 1).ToString + " where id=" + WAR("ID").ToString + ";"
							phrase = ""
							FBExecuteSQLNonQuery(ssql, Nothing, phrase)
						End If
				End Select
			Next
		End If
		' Returns True on every path. Failures show only in Retrycounter and the log.
		Return True
	End Function
End Module
