' Lists loyalty balances in a grid, querying on the first request and again on each click of the
' load button, with the current user and the keyword box as inputs.
Imports System.Web.UI
Imports System.Web.UI.WebControls

Partial Public Class LoyaltyBalanceInquiryPage
    Inherits AuthenticatedPage

    Protected WithEvents txtKeyword As TextBox
    Protected WithEvents btnLoad As Button
    Protected WithEvents gvBalances As GridView

    Private ReadOnly _service As New LoyaltyService()

    Protected Overrides ReadOnly Property RequiredPermissionKeys As IEnumerable(Of String)
        Get
            Return {"LOYALTY_BALANCE_VIEW"}
        End Get
    End Property

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Load
        Title = "Loyalty Balance Inquiry"
        ' Skipping postbacks keeps a button click from querying twice, once here and once in
        ' btnLoad_Click.
        If Not IsPostBack Then
            BindGrid()
        End If
    End Sub

    Protected Sub btnLoad_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnLoad.Click
        BindGrid()
    End Sub

    Private Sub BindGrid()
        gvBalances.DataSource = _service.GetBalances(CurrentUser, txtKeyword.Text)
        gvBalances.DataBind()
    End Sub
End Class
