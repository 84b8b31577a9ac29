Imports System.Drawing
Imports System.Reflection
Imports System.Windows.Forms
Imports ShopConnectFlex6
Imports Xunit

''' <summary>
''' Field mapping formulas (LL19 over the formula engine stand-in): the preview of the special
''' article settings computed over shop orders, its error path, and the check of the stored
''' identifier lists of FELDZUWEISUNGEN in the program's own (embedded) Firebird database.
''' </summary>
Public Class FormulaTests

    Public Sub New()
        NeueDatenbank()
    End Sub

    ' The order columns come in as the program reads them from the shop: table "order".
    Private Shared Function Bestellungen() As DataTable
        Dim Tabelle As New DataTable("order")
        Tabelle.Columns.Add("order_order_number", GetType(String))
        Tabelle.Columns.Add("order_shipping_total", GetType(Decimal))
        Tabelle.Rows.Add("10001", 0D)
        Tabelle.Rows.Add("10002", 4.9D)
        Return Tabelle
    End Function

    ' The field gets the focus as in the form; SonderGotFocus is attached only once sample orders
    ' were read from the shop.
    Private Shared Function Formular(Formel As String) As FrmEinstSyncVorgangSonderArtNr
        Dim Form As New FrmEinstSyncVorgangSonderArtNr
        Dim Feld As TextBox = CType(Form.Controls.Find("txtSonderArtNr1", True)(0), TextBox)
        Feld.Text = Formel
        GetType(FrmEinstSyncVorgangSonderArtNr).GetField("AktuellesControl", BindingFlags.NonPublic Or BindingFlags.Instance).SetValue(Form, Feld)
        Return Form
    End Function

    <Fact>
    Public Sub Vorschau_rechnet_die_Sonderartikelformel_ueber_jede_Bestellung()
        Using Form = Formular("if(order.order_shipping_total=0,'FRACHTFREIARTNR','FRACHT')")
            Dim Vorschau As Label = CType(Form.Controls.Find("LblVorschau", True)(0), Label)
            Dim Ergebnisse As New List(Of String)
            For Each Bestellung As DataRow In Bestellungen().Rows
                LL19.LL.Variables.Clear()
                LL19.LL.Variables.AddFromDataRow(Bestellung)
                Form.SetVorschau()
                Ergebnisse.Add(Vorschau.Text)
            Next
            Assert.Equal({"FRACHTFREIARTNR", "FRACHT"}, Ergebnisse.ToArray)
            Assert.Equal(Color.LightGreen, Vorschau.BackColor)
        End Using
    End Sub

    <Fact>
    Public Sub Vorschau_einer_fehlerhaften_Formel_wird_rosa()
        Using Form = Formular("if(order.order_shipping_total=0,'FRACHTFREIARTNR'")
            Dim Vorschau As Label = CType(Form.Controls.Find("LblVorschau", True)(0), Label)
            Vorschau.Text = "alt"
            LL19.LL.Variables.AddFromDataRow(Bestellungen().Rows(0))
            Form.SetVorschau()
            Assert.Equal(Color.Pink, Vorschau.BackColor)
            Assert.Equal("alt", Vorschau.Text)
        End Using
    End Sub

    <Fact>
    Public Sub Bezeichnerpruefung_ergaenzt_leere_Listen_und_meldet_veraltete()
        Assert.True(FBExecuteSQLNonQuery("insert into Feldzuweisungen (Feldname, Zieltabelle, Feldzuweisung, UsedIdentifiers, UpOrDown, Inaktiv) " &
            "values ('ART', 'VORGANG', 'if(order.order_amount_total>100 and order.order_order_number<>''X'',2,1)', '', 'DOWN', 'False');"))

        Assert.False(UsedIdentifiersSpalte_Prüfen())
        Assert.Equal("ORDER.ORDER_AMOUNT_TOTAL,ORDER.ORDER_ORDER_NUMBER", FBGetOneStringValue("select UsedIdentifiers from Feldzuweisungen where Feldname='ART';", ""))

        Assert.True(FBExecuteSQLNonQuery("update Feldzuweisungen set Feldzuweisung='order.order_order_number' where Feldname='ART';"))
        Assert.True(UsedIdentifiersSpalte_Prüfen())
    End Sub

End Class
