Imports System.Globalization
Imports System.Web.UI.WebControls

''' <summary>
''' A user with LOYALTY_ADJUSTMENT_VIEW picks a customer, sees their available points and posts a
''' manual points adjustment through LoyaltyService, which returns whether it was saved and a
''' message when not.
''' </summary>
Public Class LoyaltyAdjustmentPage
    Inherits AuthenticatedPage

    Protected WithEvents lblMessage As Label
    Protected WithEvents ddlCustomer As DropDownList
    Protected WithEvents lblAvailablePoints As Label
    Protected WithEvents txtPoints As TextBox
    Protected WithEvents txtRemarks As TextBox
    Protected WithEvents btnSave As Button

    Private ReadOnly _service As New LoyaltyService()

    Protected Overrides ReadOnly Property RequiredPermissionKeys As IEnumerable(Of String)
        Get
            Return {"LOYALTY_ADJUSTMENT_VIEW"}
        End Get
    End Property

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Load
        Title = "Loyalty Adjustment"
        If Not IsPostBack Then
            ' The placeholder's value 0 makes SelectedAccountId return 0, and ShowBalance then
            ' shows 0.00 without querying the service.
            ddlCustomer.Items.Add(New ListItem("Select customer", "0"))
            For Each customer In _service.GetCustomers(CurrentUser, String.Empty)
                ddlCustomer.Items.Add(New ListItem(customer.Name, customer.AccountId.ToString(CultureInfo.InvariantCulture)))
            Next
        End If
    End Sub

    Protected Sub ddlCustomer_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles ddlCustomer.SelectedIndexChanged
        ShowBalance()
    End Sub

    Protected Sub btnSave_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnSave.Click
        Dim points As Decimal
        ' Text that does not parse leaves points at 0, which is still sent to the service. The
        ' invariant culture reads a comma as a thousands separator, so "1,250.5" gives 1250.5.
        Decimal.TryParse(txtPoints.Text, NumberStyles.Number, CultureInfo.InvariantCulture, points)
        Dim message As String = Nothing
        If _service.SaveManualAdjustment(CurrentUser, SelectedAccountId(), points, txtRemarks.Text, message) Then
            txtPoints.Text = String.Empty
            txtRemarks.Text = String.Empty
            lblMessage.Text = "Loyalty adjustment saved."
        Else
            lblMessage.Text = message
        End If
        ' The balance is refreshed after both success and failure so it reflects any adjustment
        ' just saved.
        ShowBalance()
    End Sub

    Private Sub ShowBalance()
        Dim accountId = SelectedAccountId()
        ' N2 with the invariant culture shows 1250.5 as 1,250.50.
        lblAvailablePoints.Text = If(accountId > 0, _service.GetCustomerBalance(CurrentUser, accountId).AvailablePoints, 0D).ToString("N2", CultureInfo.InvariantCulture)
    End Sub

    Private Function SelectedAccountId() As Integer
        Dim accountId As Integer
        Integer.TryParse(ddlCustomer.SelectedValue, accountId)
        Return accountId
    End Function
End Class
