' Renders a payment-method summary grid for the current user, filtered by a date range, a sales
' user and a payment method. On the first request it fills both dropdowns from ReportingService,
' defaults the range to the last 30 days and binds the grid. The Load and Clear buttons rebind
' through the same BindGrid path. BindGrid converts the text and selected values into nullable
' arguments with ParseDate and ParseInt, so a blank or unparseable input is passed as Nothing.
Option Strict On
Option Explicit On

Imports System
Imports System.Collections.Generic
Imports System.Globalization
Imports System.Linq
Imports System.Web.UI.WebControls

Partial Public Class Reports_PaymentMethodReportPage
    Inherits AuthenticatedPage

    Private ReadOnly _reportingService As New ReportingService()

    Protected Overrides ReadOnly Property RequiredPermissionKeys() As IEnumerable(Of String)
        Get
            Return New String() {"PAYMENT_METHOD_REPORT_VIEW"}
        End Get
    End Property

    Protected Sub Page_Load(sender As Object, e As EventArgs) Handles Me.Load
        Me.Title = "Payment Method Report"

        ' Postbacks keep the dropdown and textbox values through view state, so rebuilding the
        ' filters here only on the first request keeps the user's selections.
        If Not IsPostBack Then
            BindFilters()
            ' The invariant yyyy-MM-dd format is one that ParseDate reads back with the invariant
            ' culture.
            txtFromDate.Text = DateTime.Today.AddDays(-30).ToString("yyyy-MM-dd", CultureInfo.InvariantCulture)
            txtToDate.Text = DateTime.Today.ToString("yyyy-MM-dd", CultureInfo.InvariantCulture)
            BindGrid()
        End If
    End Sub

    Protected Sub btnLoad_Click(sender As Object, e As EventArgs) Handles btnLoad.Click
        BindGrid()
    End Sub

    Protected Sub btnClear_Click(sender As Object, e As EventArgs) Handles btnClear.Click
        txtFromDate.Text = String.Empty
        txtToDate.Text = String.Empty
        ' Index 0 is the prompt item with an empty value, which ParseInt turns into Nothing.
        ddlUser.SelectedIndex = 0
        ddlPaymentMethod.SelectedIndex = 0
        BindGrid()
    End Sub

    Private Sub BindFilters()
        BindLookup(ddlUser, _reportingService.GetSalesUserOptions(CurrentUser), "All users")
        BindLookup(ddlPaymentMethod, _reportingService.GetPaymentMethodOptions(CurrentUser), "All payment methods")
    End Sub

    Private Sub BindGrid()
        Dim rows As List(Of PaymentMethodReportRecord) = _reportingService.GetPaymentMethodReport(
            CurrentUser,
            ParseDate(txtFromDate.Text),
            ParseDate(txtToDate.Text),
            ParseInt(ddlPaymentMethod.SelectedValue),
            ParseInt(ddlUser.SelectedValue))

        gvPaymentMethods.DataSource = rows
        gvPaymentMethods.DataBind()

        ' The footer row exists only when the grid shows a footer. Its sums cover every returned
        ' row, and an empty list shows 0 and 0.00.
        If gvPaymentMethods.FooterRow IsNot Nothing Then
            gvPaymentMethods.FooterRow.CssClass = "grid-footer-row"
            gvPaymentMethods.FooterRow.Cells(0).Text = "Subtotal"
            gvPaymentMethods.FooterRow.Cells(1).Text = rows.Sum(Function(item) item.TransactionCount).ToString("N0", CultureInfo.InvariantCulture)
            gvPaymentMethods.FooterRow.Cells(2).Text = rows.Sum(Function(item) item.TotalAmount).ToString("N2", CultureInfo.InvariantCulture)
            gvPaymentMethods.FooterRow.Cells(3).Text = String.Empty
        End If
    End Sub

    Private Shared Sub BindLookup(dropdown As DropDownList, items As IEnumerable(Of LookupItemRecord), prompt As String)
        dropdown.Items.Clear()
        ' The prompt item always comes first with an empty value, which btnClear relies on when it
        ' selects index 0.
        dropdown.Items.Add(New ListItem(prompt, String.Empty))

        For Each item In items
            dropdown.Items.Add(New ListItem(item.Name, item.Id.ToString(CultureInfo.InvariantCulture)))
        Next
    End Sub

    Private Shared Function ParseDate(value As String) As DateTime?
        Dim parsed As DateTime
        If DateTime.TryParse(value, CultureInfo.InvariantCulture, DateTimeStyles.None, parsed) Then
            Return parsed
        End If

        Return Nothing
    End Function

    Private Shared Function ParseInt(value As String) As Integer?
        Dim parsed As Integer
        ' "" and "0" both give Nothing, and "5" gives 5.
        If Integer.TryParse(value, NumberStyles.Integer, CultureInfo.InvariantCulture, parsed) AndAlso parsed > 0 Then
            Return parsed
        End If

        Return Nothing
    End Function
End Class
