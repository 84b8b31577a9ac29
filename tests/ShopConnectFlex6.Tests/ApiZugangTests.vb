Imports System.Reflection
Imports System.Windows.Forms
Imports ShopConnectFlex6
Imports Xunit

''' <summary>
''' Step 5 of the shop connection settings (FrmEinstAllgMySQL, "API Zugang prüfen") against the
''' stand-in shop database "sc6_apitest" (stubs/shop/setup.sh: user admin, access key
''' SWIASTANDINACCESSKEY00000000001 whose secret "standin-secret-key" is stored as a bcrypt hash).
''' </summary>
Public Class ApiZugangTests

    Private Const Datenbank As String = "sc6_apitest"

    Public Sub New()
        NeueDatenbank()
        ShopDatenbank(Datenbank)
        Assert.Equal("", MySQLConnectToDatabase(GetMySQLZugangsdaten(True), False))
    End Sub

    Private Shared Function Pruefen(Form As FrmEinstAllgMySQL, Sicherheitsschluessel As String) As String
        Form.Controls.Find("TxtAPIUsername", True)(0).Text = "admin"
        Form.Controls.Find("TxtAPIPassword", True)(0).Text = "shopware"
        Form.Controls.Find("TxtAPIZugangsschlüssel", True)(0).Text = "SWIASTANDINACCESSKEY00000000001"
        Form.Controls.Find("TxtAPISicherheitsschlüssel", True)(0).Text = Sicherheitsschluessel
        Dim Knopf As Control = Form.Controls.Find("Cmd5_APIPrüfen", True)(0)
        GetType(Control).GetMethod("OnClick", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(Knopf, {EventArgs.Empty})
        Return Form.Controls.Find("LblAPIZustand", True)(0).Text
    End Function

    <Fact>
    Public Sub API_Pruefung_nimmt_nur_den_richtigen_Sicherheitsschluessel_an()
        Using Form As New FrmEinstAllgMySQL
            AnzeigeFormular = Form
            Assert.Equal("API Zugangsdaten korrekt", Pruefen(Form, "standin-secret-key"))
            Assert.Equal("Zugangsdaten nicht korrekt", Pruefen(Form, "standin-secret-kex"))
        End Using
    End Sub

End Class
