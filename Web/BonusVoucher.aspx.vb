' Lets a user load bonus calculation rows for a period type, date range and optional salesperson,
' then post a payment for each checked row. The first request fills the dropdowns and sets default
' dates. It then applies any query-string overrides and builds the account list, and it loads the
' grid only when the URL has a query string. Posting walks the grid rows in order and stops at the
' first row the service rejects; rows handled before that one stay posted. The shared parse
' helpers turn bad text into fallbacks (today, 0 or Nothing) instead of throwing, so the services
' get those values.
Imports System.Globalization
Imports System.Web.UI.WebControls

Public Class BonusVoucherPage
    Inherits AuthenticatedPage
    Implements System.Web.SessionState.IRequiresSessionState

    Protected WithEvents lblMessage As Label
    Protected WithEvents ddlPeriodType As DropDownList
    Protected WithEvents txtFromDate As TextBox
    Protected WithEvents txtToDate As TextBox
    Protected WithEvents ddlSalesPerson As DropDownList
    Protected WithEvents txtPaymentDate As TextBox
    Protected WithEvents ddlPaidFromCategory As DropDownList
    Protected WithEvents ddlPaidFromAccount As DropDownList
    Protected WithEvents txtRemarks As TextBox
    Protected WithEvents btnLoad As Button
    Protected WithEvents btnPostSelected As Button
    Protected WithEvents gvBonusVoucher As GridView

    ''' <summary>
    ''' Both services are created with each page instance, so every request gets new ones.
    ''' </summary>
    Private ReadOnly _bonusService As New BonusService()
    Private ReadOnly _paymentVoucherService As New PaymentVoucherService()

    Protected ReadOnly Property Profile() As System.Web.Profile.DefaultProfile
        Get
            Return CType(Me.Context.Profile, System.Web.Profile.DefaultProfile)
        End Get
    End Property

    Protected ReadOnly Property ApplicationInstance() As ASP._global_asax
        Get
            Return CType(Me.Context.ApplicationInstance, ASP._global_asax)
        End Get
    End Property

    Protected Overrides ReadOnly Property RequiredPermissionKeys As IEnumerable(Of String)
        Get
            Return {"BONUS_VOUCHER_VIEW"}
        End Get
    End Property

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Load
        Me.Title = "Bonus Voucher"
        If Not IsPostBack Then
            ddlPeriodType.Items.Add(New ListItem("Daily", "Daily"))
            ddlPeriodType.Items.Add(New ListItem("Weekly", "Weekly"))
            ddlPeriodType.Items.Add(New ListItem("Monthly", "Monthly"))
            ddlPeriodType.SelectedValue = "Monthly"

            ' The empty value of "All salesmen" fails ParseNullableInt, so BindGrid passes Nothing
            ' as the salesperson filter.
            ddlSalesPerson.Items.Add(New ListItem("All salesmen", String.Empty))
            For Each person As LookupItemRecord In _bonusService.GetSalesPersonOptions(CurrentUser)
                ddlSalesPerson.Items.Add(New ListItem(person.Name, person.Id.ToString(CultureInfo.InvariantCulture)))
            Next

            ddlPaidFromCategory.Items.Clear()
            For Each category As ListItem In _paymentVoucherService.GetPaidFromCategories()
                ddlPaidFromCategory.Items.Add(category)
            Next

            ' From defaults to day 1 of the current month and To defaults to today, in yyyy-MM-dd,
            ' which ParseDate reads back with the invariant culture.
            txtFromDate.Text = New Date(Date.Today.Year, Date.Today.Month, 1).ToString("yyyy-MM-dd", CultureInfo.InvariantCulture)
            txtToDate.Text = Date.Today.ToString("yyyy-MM-dd", CultureInfo.InvariantCulture)
            txtPaymentDate.Text = Date.Today.ToString("yyyy-MM-dd", CultureInfo.InvariantCulture)

            ' Runs after the dropdowns are filled, because the overrides check FindByValue against
            ' their items.
            ApplyQueryStringDefaults()
            ' The account list depends on the selected category, so it is built only after the
            ' categories are loaded.
            BindPaidFromAccounts()
            ' A URL with any query parameter loads the grid at once; otherwise the user must click
            ' Load.
            If Request.QueryString.Count > 0 Then
                BindGrid()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Rebuilding the list drops any earlier account choice and selects "Select account" again.
    ''' </summary>
    Protected Sub ddlPaidFromCategory_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles ddlPaidFromCategory.SelectedIndexChanged
        BindPaidFromAccounts()
    End Sub

    Protected Sub btnLoad_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnLoad.Click
        BindGrid()
    End Sub

    Protected Sub btnPostSelected_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnPostSelected.Click
        Dim postedCount As Integer = 0

        For Each row As GridViewRow In gvBonusVoucher.Rows
            Dim chkPost As CheckBox = TryCast(row.FindControl("chkPost"), CheckBox)
            ' Unchecked rows are skipped; if no row is checked, postedCount stays 0 and the prompt
            ' message is shown.
            If chkPost Is Nothing OrElse Not chkPost.Checked Then
                Continue For
            End If

            Dim hfCalculationId As HiddenField = TryCast(row.FindControl("hfCalculationId"), HiddenField)
            Dim hfSalesPersonId As HiddenField = TryCast(row.FindControl("hfSalesPersonId"), HiddenField)
            Dim txtPayAmount As TextBox = TryCast(row.FindControl("txtPayAmount"), TextBox)
            Dim errorMessage As String = Nothing
            ' Each row sends its own hidden ids and pay amount, while the payment date, category,
            ' account and remarks come from the shared header fields. Text that does not parse
            ' reaches the service as 0 or as today.
            Dim paymentId As Integer = _bonusService.PostBonusPayment(CurrentUser, _
                                                                      ParseInt(hfCalculationId.Value), _
                                                                      ParseInt(hfSalesPersonId.Value), _
                                                                      ParseDecimal(txtPayAmount.Text), _
                                                                      ParseDate(txtPaymentDate.Text), _
                                                                      ddlPaidFromCategory.SelectedValue, _
                                                                      ParseInt(ddlPaidFromAccount.SelectedValue), _
                                                                      txtRemarks.Text, _
                                                                      errorMessage)

            ' A non-positive id counts as a failure: the service's message is shown, the grid is
            ' reloaded and the loop ends. Rows posted earlier in this click are not counted in any
            ' message.
            If paymentId <= 0 Then
                lblMessage.Text = errorMessage
                BindGrid()
                Exit Sub
            End If

            postedCount += 1
        Next

        ' For example, three checked rows that all succeed give "3 bonus voucher(s) posted
        ' successfully."
        lblMessage.Text = If(postedCount > 0, _
                             postedCount.ToString(CultureInfo.InvariantCulture) & " bonus voucher(s) posted successfully.", _
                             "Select at least one row to post.")
        ' Reloads the grid so it shows the result of the posts.
        BindGrid()
    End Sub

    ''' <summary>
    ''' The placeholder has an empty value, which ParseInt turns into 0 when a row is posted.
    ''' </summary>
    Private Sub BindPaidFromAccounts()
        ddlPaidFromAccount.Items.Clear()
        ddlPaidFromAccount.Items.Add(New ListItem("Select account", String.Empty))
        For Each account As LookupItemRecord In _paymentVoucherService.GetPaidFromOptions(CurrentUser, ddlPaidFromCategory.SelectedValue)
            ddlPaidFromAccount.Items.Add(New ListItem(account.Name, account.Id.ToString(CultureInfo.InvariantCulture)))
        Next
    End Sub

    ''' <summary>
    ''' Period and salesperson are taken only when they match an existing item, so unknown values
    ''' keep the defaults. Date text is copied as it stands and parsed later by BindGrid.
    ''' </summary>
    Private Sub ApplyQueryStringDefaults()
        Dim period As String = Request.QueryString("period")
        If Not String.IsNullOrWhiteSpace(period) AndAlso ddlPeriodType.Items.FindByValue(period) IsNot Nothing Then
            ddlPeriodType.SelectedValue = period
        End If

        Dim fromDate As String = Request.QueryString("from")
        If Not String.IsNullOrWhiteSpace(fromDate) Then
            txtFromDate.Text = fromDate
        End If

        Dim toDate As String = Request.QueryString("to")
        If Not String.IsNullOrWhiteSpace(toDate) Then
            txtToDate.Text = toDate
        End If

        Dim salesPersonId As String = Request.QueryString("salesPersonId")
        If Not String.IsNullOrWhiteSpace(salesPersonId) AndAlso ddlSalesPerson.Items.FindByValue(salesPersonId) IsNot Nothing Then
            ddlSalesPerson.SelectedValue = salesPersonId
        End If
    End Sub

    ''' <summary>
    ''' The filters are read and parsed each time the grid is bound, so date text that cannot be
    ''' parsed becomes today.
    ''' </summary>
    Private Sub BindGrid()
        gvBonusVoucher.DataSource = _bonusService.GetBonusVoucherCandidates(CurrentUser, _
                                                                            ddlPeriodType.SelectedValue, _
                                                                            ParseDate(txtFromDate.Text), _
                                                                            ParseDate(txtToDate.Text), _
                                                                            ParseNullableInt(ddlSalesPerson.SelectedValue))
        gvBonusVoucher.DataBind()
    End Sub

    ''' <summary>
    ''' Drops the time part. Empty or unreadable text such as "abc" gives today rather than an
    ''' error.
    ''' </summary>
    Private Shared Function ParseDate(ByVal value As String) As Date
        Dim parsedValue As Date
        If Date.TryParse(value, CultureInfo.InvariantCulture, DateTimeStyles.None, parsedValue) Then
            Return parsedValue.Date
        End If

        Return Date.Today
    End Function

    ''' <summary>
    ''' "7" gives 7, while "", "0", "-3" or "x" give Nothing, which BindGrid passes as "no
    ''' salesperson filter".
    ''' </summary>
    Private Shared Function ParseNullableInt(ByVal value As String) As Integer?
        Dim parsedValue As Integer
        If Integer.TryParse(value, NumberStyles.Integer, CultureInfo.InvariantCulture, parsedValue) AndAlso parsedValue > 0 Then
            Return parsedValue
        End If

        Return Nothing
    End Function

    ''' <summary>
    ''' Text that does not parse and a real "0" both give 0, so callers cannot tell them apart.
    ''' </summary>
    Private Shared Function ParseInt(ByVal value As String) As Integer
        Dim parsedValue As Integer
        If Integer.TryParse(value, NumberStyles.Integer, CultureInfo.InvariantCulture, parsedValue) Then
            Return parsedValue
        End If

        Return 0
    End Function

    ''' <summary>
    ''' The invariant culture is tried without thousands separators, then the current culture, so
    ''' "1,250.50" parses to 1250.50 and a comma decimal is read as one. NumberStyles.Any also
    ''' accepts a leading sign and an exponent. Text that does not parse gives 0.
    ''' </summary>
    Private Shared Function ParseDecimal(ByVal value As String) As Decimal
        Dim parsedValue As Decimal
        ' The invariant attempt comes first, so "12.5" reads as 12.5 even when the current culture
        ' uses a comma as its decimal mark.
        If Decimal.TryParse(value, NumberStyles.Any And Not NumberStyles.AllowThousands, CultureInfo.InvariantCulture, parsedValue) OrElse Decimal.TryParse(value, NumberStyles.Any, CultureInfo.CurrentCulture, parsedValue) Then
            Return parsedValue
        End If

        Return 0D
    End Function
End Class
