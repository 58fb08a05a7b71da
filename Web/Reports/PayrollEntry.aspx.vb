' A payroll entry form page that creates, edits and deletes one payroll record through a
' PayrollService instance. On the first GET it fills default dates, binds the employee and
' paid-from account lists, and either loads a stored record named by the query string Id or starts
' a blank entry. The record's id travels between postbacks in the hidPayrollId hidden field.
' Saving rebuilds a record from the form and redirects to the saved id, so the page reloads from
' stored data. The net amount is always recalculated from the component fields.
Imports System
Imports System.Collections.Generic
Imports System.Globalization
Imports System.Web.UI.WebControls

Partial Public Class Reports_PayrollEntryPage
    Inherits AuthenticatedPage

    ''' <summary>
    ''' A new service instance is created with each page object, so nothing is shared between
    ''' requests through this field.
    ''' </summary>
    Private ReadOnly _service As New PayrollService()

    Public Sub New()
    End Sub

    Protected Overrides ReadOnly Property RequiredPermissionKeys As IEnumerable(Of String)
        Get
            ' The only permission key this page declares is REPORTS_VIEW; the base page consumes
            ' the list.
            Return New String() {"REPORTS_VIEW"}
        End Get
    End Property

    ''' <summary>
    ''' The hidden field takes precedence over the query string, and 0 means a new record. For
    ''' example, an empty hidden field with ?Id=12 yields 12.
    ''' </summary>
    Private ReadOnly Property CurrentPayrollId As Integer
        Get
            Dim value As Integer
            If Integer.TryParse(hidPayrollId.Value, value) Then
                Return value
            End If
            If Integer.TryParse(Request.QueryString("Id"), value) Then
                Return value
            End If
            Return 0
        End Get
    End Property

    Protected Sub Page_Load(sender As Object, e As EventArgs) Handles Me.Load
        Title = "Payroll Entry"
        ' This runs on every request, postbacks included, before any other service call.
        _service.EnsureSchema()

        ' Defaults and bindings happen only on the first GET; postbacks keep the values held in
        ' view state.
        If Not IsPostBack Then
            txtPayrollDate.Text = Date.Today.ToString("yyyy-MM-dd", CultureInfo.InvariantCulture)
            txtPayrollMonth.Text = Date.Today.ToString("yyyy-MM", CultureInfo.InvariantCulture)

            ' Both lists must be bound before LoadPayroll, because it selects values inside them.
            BindEmployees()
            BindPaidFromAccounts()

            Dim payrollId As Integer
            ' Only a positive Id loads a record. Both ?Id=abc and ?Id=0 fall through to a blank
            ' form whose net amount computes to 0.00.
            If Integer.TryParse(Request.QueryString("Id"), payrollId) AndAlso payrollId > 0 Then
                LoadPayroll(payrollId)
            Else
                ComputeNetAmount()
            End If
        End If
    End Sub

    Protected Sub ddlEmployee_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ddlEmployee.SelectedIndexChanged
        Dim employeeId As Integer
        ' The placeholder item has value 0, so choosing it returns early and leaves the salary
        ' fields unchanged.
        If Not Integer.TryParse(ddlEmployee.SelectedValue, employeeId) OrElse employeeId <= 0 Then
            Return
        End If

        Dim record = _service.GetEmployeeDefaults(CurrentUser, employeeId)
        If record Is Nothing Then
            Return
        End If

        ' Only basic, fuel and mobile are overwritten from the employee's defaults. Bonus and
        ' deductions keep their typed values before the net amount is recomputed.
        txtBasicSalary.Text = record.BasicSalary.ToString("N2", CultureInfo.InvariantCulture)
        txtFuelAllowance.Text = record.FuelAllowance.ToString("N2", CultureInfo.InvariantCulture)
        txtMobileAllowance.Text = record.MobileAllowance.ToString("N2", CultureInfo.InvariantCulture)
        ComputeNetAmount()
    End Sub

    Protected Sub ddlPaidFromCategory_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ddlPaidFromCategory.SelectedIndexChanged
        ' This repopulates the account list for the newly chosen category, with the placeholder
        ' inserted at the top.
        BindPaidFromAccounts()
    End Sub

    Protected Sub btnSave_Click(sender As Object, e As EventArgs) Handles btnSave.Click
        Dim payroll = BuildRecordFromForm()
        Dim message As String = String.Empty
        Dim savedId = _service.Save(CurrentUser, payroll, message)
        ' A non-positive id counts as failure, and whatever text the service left in message is
        ' shown as an error.
        If savedId <= 0 Then
            ShowMessage(message, True)
            Return
        End If

        ' Passing False and then calling CompleteRequest ends the request without the thread abort
        ' that Response.Redirect(url) raises. Reloading with ?Id= sends the saved record back
        ' through LoadPayroll.
        Response.Redirect("~/Reports/PayrollEntry.aspx?Id=" & savedId.ToString(CultureInfo.InvariantCulture), False)
        Context.ApplicationInstance.CompleteRequest()
    End Sub

    Protected Sub btnClear_Click(sender As Object, e As EventArgs) Handles btnClear.Click
        ' Dropping the Id makes the next GET start a blank entry.
        Response.Redirect("~/Reports/PayrollEntry.aspx", False)
        Context.ApplicationInstance.CompleteRequest()
    End Sub

    Protected Sub btnDelete_Click(sender As Object, e As EventArgs) Handles btnDelete.Click
        ' The checks run in this order: admin role, then a selected record, then a non-blank
        ' reason.
        If Not CanAdminister() Then
            ShowMessage("Only admin users can delete payroll registers.", True)
            Return
        End If

        If CurrentPayrollId <= 0 Then
            ShowMessage("Select a payroll first.", True)
            Return
        End If

        If String.IsNullOrWhiteSpace(txtDeleteReason.Text) Then
            ShowMessage("Delete reason is required.", True)
            Return
        End If

        _service.Delete(CurrentUser, CurrentPayrollId, txtDeleteReason.Text.Trim())
        Response.Redirect("~/Reports/PayrollRegisters.aspx", False)
        Context.ApplicationInstance.CompleteRequest()
    End Sub

    Private Sub BindEmployees()
        ddlEmployee.DataSource = _service.GetEmployees(CurrentUser)
        ddlEmployee.DataTextField = "Name"
        ddlEmployee.DataValueField = "Id"
        ddlEmployee.DataBind()
        ' The value "0" matches what ParseInt returns for no selection, so the employee check
        ' above treats it as empty.
        ddlEmployee.Items.Insert(0, New ListItem("Select employee", "0"))
    End Sub

    Private Sub BindPaidFromAccounts()
        ddlPaidFrom.DataSource = _service.GetPaidFromOptions(CurrentUser, ddlPaidFromCategory.SelectedValue)
        ddlPaidFrom.DataTextField = "Name"
        ddlPaidFrom.DataValueField = "Id"
        ddlPaidFrom.DataBind()
        ddlPaidFrom.Items.Insert(0, New ListItem("Select account", "0"))
    End Sub

    Private Sub LoadPayroll(payrollId As Integer)
        Dim payroll = _service.GetPayrollById(CurrentUser, payrollId, CanAdminister())
        If payroll Is Nothing Then
            ShowMessage("Payroll register was not found.", True)
            Return
        End If

        ' Storing the id here lets later Save and Delete postbacks pick it up through
        ' CurrentPayrollId.
        hidPayrollId.Value = payroll.VoucherId.ToString(CultureInfo.InvariantCulture)
        txtPayrollDate.Text = payroll.PayrollDate.ToString("yyyy-MM-dd", CultureInfo.InvariantCulture)
        txtPayrollMonth.Text = payroll.PayrollMonth.ToString("yyyy-MM", CultureInfo.InvariantCulture)
        ddlEmployee.SelectedValue = payroll.EmployeeId.ToString(CultureInfo.InvariantCulture)
        ' An empty stored category falls back to CashAccounts. The category must be set before the
        ' rebind below, so that the account list matches it.
        ddlPaidFromCategory.SelectedValue = If(String.IsNullOrWhiteSpace(payroll.PaidFromCategoryKey), "CashAccounts", payroll.PaidFromCategoryKey)
        BindPaidFromAccounts()
        ' The account is selected only when it exists in the rebound list, because setting
        ' SelectedValue to a missing value throws. Otherwise the placeholder stays selected.
        If ddlPaidFrom.Items.FindByValue(payroll.PaidFromAccountId.ToString(CultureInfo.InvariantCulture)) IsNot Nothing Then
            ddlPaidFrom.SelectedValue = payroll.PaidFromAccountId.ToString(CultureInfo.InvariantCulture)
        End If
        txtInstrumentNo.Text = payroll.InstrumentNo
        txtChequeDate.Text = If(payroll.ChequeDate.HasValue, payroll.ChequeDate.Value.ToString("yyyy-MM-dd", CultureInfo.InvariantCulture), String.Empty)
        ddlChequeStatus.SelectedValue = payroll.ChequeStatus.ToString(CultureInfo.InvariantCulture)
        txtChequeStatusDate.Text = If(payroll.ChequeStatusDate.HasValue, payroll.ChequeStatusDate.Value.ToString("yyyy-MM-dd", CultureInfo.InvariantCulture), String.Empty)
        txtBasicSalary.Text = payroll.BasicSalary.ToString("N2", CultureInfo.InvariantCulture)
        txtFuelAllowance.Text = payroll.FuelAllowance.ToString("N2", CultureInfo.InvariantCulture)
        txtMobileAllowance.Text = payroll.MobileAllowance.ToString("N2", CultureInfo.InvariantCulture)
        txtBonus.Text = payroll.Bonus.ToString("N2", CultureInfo.InvariantCulture)
        txtDeductions.Text = payroll.Deductions.ToString("N2", CultureInfo.InvariantCulture)
        txtRemarks.Text = payroll.Remarks
        ' The net amount shown comes from the loaded components, not from any stored total. For
        ' example, 50,000 + 5,000 + 2,000 + 1,000 - 3,000 gives 55,000.00.
        ComputeNetAmount()

        pnlAudit.Visible = True
        ' Only admin users see the delete panel, which matches the role check in btnDelete_Click.
        pnlDelete.Visible = CanAdminister()
        lblCreatedBy.Text = payroll.CreatedByName
        lblCreatedOn.Text = FormatDateTimeValue(payroll.CreatedOn)
        lblModifiedBy.Text = payroll.ModifiedByName
        lblModifiedOn.Text = FormatDateTimeValue(payroll.ModifiedOn)
    End Sub

    ''' <summary>
    ''' Unparseable input does not raise errors. Payroll date and month fall back to today, cheque
    ''' dates to Nothing, and numbers and ids to 0. NetAmount is read from its text box, so it holds
    ''' the last computed value or whatever was posted.
    ''' </summary>
    Private Function BuildRecordFromForm() As EmployeePayrollRecord
        Return New EmployeePayrollRecord() With {
            .VoucherId = CurrentPayrollId,
            .PayrollDate = ParseDate(txtPayrollDate.Text).GetValueOrDefault(Date.Today),
            .PayrollMonth = ParseMonth(txtPayrollMonth.Text).GetValueOrDefault(Date.Today),
            .EmployeeId = ParseInt(ddlEmployee.SelectedValue),
            .PaidFromCategoryKey = ddlPaidFromCategory.SelectedValue,
            .PaidFromAccountId = ParseInt(ddlPaidFrom.SelectedValue),
            .InstrumentNo = txtInstrumentNo.Text,
            .ChequeDate = ParseDate(txtChequeDate.Text),
            .ChequeStatus = ParseInt(ddlChequeStatus.SelectedValue),
            .ChequeStatusDate = ParseDate(txtChequeStatusDate.Text),
            .BasicSalary = ParseDecimal(txtBasicSalary.Text),
            .FuelAllowance = ParseDecimal(txtFuelAllowance.Text),
            .MobileAllowance = ParseDecimal(txtMobileAllowance.Text),
            .Bonus = ParseDecimal(txtBonus.Text),
            .Deductions = ParseDecimal(txtDeductions.Text),
            .NetAmount = ParseDecimal(txtNetAmount.Text),
            .Remarks = txtRemarks.Text
        }
    End Function

    Private Sub ComputeNetAmount()
        ' The "N2" output uses comma grouping, such as 55,000.00, and ParseDecimal with
        ' NumberStyles.Any reads that back, so the formatted fields round-trip.
        Dim netAmount As Decimal = ParseDecimal(txtBasicSalary.Text) + ParseDecimal(txtFuelAllowance.Text) + ParseDecimal(txtMobileAllowance.Text) + ParseDecimal(txtBonus.Text) - ParseDecimal(txtDeductions.Text)
        txtNetAmount.Text = netAmount.ToString("N2", CultureInfo.InvariantCulture)
    End Sub

    Private Function CanAdminister() As Boolean
        ' Any one of the three role names is enough. With no current user the result is False.
        Return CurrentUser IsNot Nothing AndAlso (CurrentUser.HasRole("Admin") OrElse CurrentUser.HasRole("Administrator") OrElse CurrentUser.HasRole("CEO"))
    End Function

    Private Sub ShowMessage(message As String, isError As Boolean)
        lblMessage.Text = message
        ' An empty message gets only the base class; otherwise the error flag chooses the error or
        ' success style.
        lblMessage.CssClass = If(String.IsNullOrWhiteSpace(message), "status-message", If(isError, "status-message status-error", "status-message status-success"))
    End Sub

    Private Shared Function ParseDate(value As String) As Date?
        Dim parsed As Date
        ' The invariant culture accepts the yyyy-MM-dd text this page writes. Blank or invalid
        ' text returns Nothing.
        If Date.TryParse(value, CultureInfo.InvariantCulture, DateTimeStyles.None, parsed) Then
            Return parsed
        End If
        Return Nothing
    End Function

    Private Shared Function ParseMonth(value As String) As Date?
        Dim parsed As Date
        ' An exact yyyy-MM match yields the first day of that month at midnight. Any other shape
        ' returns Nothing.
        If Date.TryParseExact(value, "yyyy-MM", CultureInfo.InvariantCulture, DateTimeStyles.None, parsed) Then
            Return parsed
        End If
        Return Nothing
    End Function

    Private Shared Function ParseDecimal(value As String) As Decimal
        Dim parsed As Decimal
        ' The invariant culture is tried first, then the current culture, so "1,234.50" reads as
        ' 1234.50. Empty or non-numeric text gives 0.
        If Decimal.TryParse(value, NumberStyles.Any, CultureInfo.InvariantCulture, parsed) OrElse Decimal.TryParse(value, NumberStyles.Any, CultureInfo.CurrentCulture, parsed) Then
            Return parsed
        End If
        Return 0D
    End Function

    Private Shared Function ParseInt(value As String) As Integer
        Dim parsed As Integer
        ' Non-numeric text gives 0, the same as the placeholder values in the lists.
        If Integer.TryParse(value, parsed) Then
            Return parsed
        End If
        Return 0
    End Function

    Private Shared Function FormatDateTimeValue(value As Date?) As String
        If Not value.HasValue Then
            Return String.Empty
        End If
        ' Uses a 12-hour clock with an AM/PM marker. Nothing gives an empty label.
        Return value.Value.ToString("dd-MMM-yyyy hh:mm tt", CultureInfo.InvariantCulture)
    End Function
End Class
