Imports System.Globalization
Imports System.Web.UI.WebControls

Public Class LoyaltyLedgerPage
    Inherits AuthenticatedPage

    Protected WithEvents txtFromDate As TextBox
    Protected WithEvents txtToDate As TextBox
    Protected WithEvents ddlCustomer As DropDownList
    Protected WithEvents txtKeyword As TextBox
    Protected WithEvents btnLoad As Button
    Protected WithEvents gvLedger As GridView

    Private ReadOnly _service As New LoyaltyService()

    ''' <summary>
    ''' The only permission key this page declares is LOYALTY_LEDGER_VIEW.
    ''' </summary>
    Protected Overrides ReadOnly Property RequiredPermissionKeys As IEnumerable(Of String)
        Get
            Return {"LOYALTY_LEDGER_VIEW"}
        End Get
    End Property

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Load
        Title = "Loyalty Ledger"
        ' The default dates and the customer list are set only on the first request, so a postback
        ' keeps the user's filter choices and does not add the customer entries a second time.
        If Not IsPostBack Then
            txtFromDate.Text = Date.Today.AddDays(-30).ToString("yyyy-MM-dd", CultureInfo.InvariantCulture)
            txtToDate.Text = Date.Today.ToString("yyyy-MM-dd", CultureInfo.InvariantCulture)
            ' Value "0" becomes account id 0 in BindGrid, the id passed when no single customer is
            ' picked.
            ddlCustomer.Items.Add(New ListItem("All customers", "0"))
            For Each customer In _service.GetCustomers(CurrentUser, String.Empty)
                ddlCustomer.Items.Add(New ListItem(customer.Name, customer.AccountId.ToString(CultureInfo.InvariantCulture)))
            Next
            BindGrid()
        End If
    End Sub

    Protected Sub btnLoad_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnLoad.Click
        BindGrid()
    End Sub

    Private Sub BindGrid()
        Dim accountId As Integer
        ' If SelectedValue is not an integer, TryParse leaves accountId at 0, the same id as "All
        ' customers".
        Integer.TryParse(ddlCustomer.SelectedValue, accountId)
        gvLedger.DataSource = _service.GetLedger(CurrentUser, ParseDate(txtFromDate.Text), ParseDate(txtToDate.Text), accountId, txtKeyword.Text)
        gvLedger.DataBind()
    End Sub

    Private Shared Function ParseDate(value As String) As Date?
        Dim parsed As Date
        ' CType gives both branches the Date? type, so a failed parse returns Nothing; without it
        ' the If would be typed Date and return Date.MinValue instead.
        Return If(Date.TryParse(value, CultureInfo.InvariantCulture, DateTimeStyles.None, parsed), CType(parsed, Date?), Nothing)
    End Function
End Class
