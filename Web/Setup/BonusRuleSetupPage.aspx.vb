' Code-behind for a web form that lists bonus rules in a grid and edits one rule at a time.
' Dropdowns and the grid are filled only on the first request, and later postbacks rely on view
' state. The edit command copies a stored rule into the form and records its id in a hidden field.
' Save reads that id and the form text through the tolerant parse helpers, then clears the form
' and rebinds the grid when the service reports success.
Imports System
Imports System.Collections.Generic
Imports System.Globalization
Imports System.Web.UI
Imports System.Web.UI.WebControls

Partial Public Class Setup_BonusRuleSetupPage
    Inherits AuthenticatedPage
    Implements System.Web.SessionState.IRequiresSessionState

    Protected WithEvents lblMessage As Global.System.Web.UI.WebControls.Label
    Protected WithEvents hfRuleId As Global.System.Web.UI.WebControls.HiddenField
    Protected WithEvents txtRuleName As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents ddlRuleType As Global.System.Web.UI.WebControls.DropDownList
    Protected WithEvents ddlPeriodType As Global.System.Web.UI.WebControls.DropDownList
    Protected WithEvents txtBonusPercent As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents txtFixedBonus As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents txtThresholdAmount As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents txtTargetAmount As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents ddlSalesPerson As Global.System.Web.UI.WebControls.DropDownList
    Protected WithEvents txtStartDate As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents txtEndDate As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents chkApplyToAll As Global.System.Web.UI.WebControls.CheckBox
    Protected WithEvents chkIsActive As Global.System.Web.UI.WebControls.CheckBox
    Protected WithEvents btnSave As Global.System.Web.UI.WebControls.Button
    Protected WithEvents btnClear As Global.System.Web.UI.WebControls.Button
    Protected WithEvents gvRules As Global.System.Web.UI.WebControls.GridView

    ''' <summary>
    ''' A page object is created for each request, so every request gets its own service instance.
    ''' </summary>
    Private ReadOnly _bonusService As New BonusService()

    Protected ReadOnly Property Profile() As Global.System.Web.Profile.DefaultProfile
        Get
            Return CType(Me.Context.Profile, Global.System.Web.Profile.DefaultProfile)
        End Get
    End Property

    Protected ReadOnly Property ApplicationInstance() As Global.ASP.global_asax
        Get
            Return CType(Me.Context.ApplicationInstance, Global.ASP.global_asax)
        End Get
    End Property

    Protected Overrides ReadOnly Property RequiredPermissionKeys() As IEnumerable(Of String)
        Get
            ' The page declares a single permission key.
            Return New String() {"BONUS_RULE_SETUP_VIEW"}
        End Get
    End Property

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Load
        Title = "Bonus Rule Setup"

        ' Binding only on the first load keeps postback selections intact; calling BindFilters on
        ' a postback would clear the items, and their selection with them, before the click
        ' handlers read the form.
        If Not IsPostBack Then
            BindFilters()
            BindGrid()
        End If
    End Sub

    Protected Sub btnSave_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnSave.Click
        Dim errorMessage As String = Nothing
        ' An empty hidden field parses to 0, and that 0 is passed both inside the record and as
        ' the separate id argument.
        Dim ruleId As Integer = ParseInt(hfRuleId.Value)
        Dim record = New BonusRuleRecord() With {
            .RuleId = ruleId,
            .RuleName = txtRuleName.Text.Trim(),
            .RuleType = ddlRuleType.SelectedValue,
            .PeriodType = ddlPeriodType.SelectedValue,
            .BonusPercent = ParseDecimal(txtBonusPercent.Text),
            .FixedBonusAmount = ParseDecimal(txtFixedBonus.Text),
            .ThresholdAmount = ParseDecimal(txtThresholdAmount.Text),
            .TargetAmount = ParseDecimal(txtTargetAmount.Text),
            .SalesPersonId = ParseInt(ddlSalesPerson.SelectedValue),
            .ApplyToAllSalesPersons = chkApplyToAll.Checked,
            .IsActive = chkIsActive.Checked,
            .StartDate = ParseDate(txtStartDate.Text),
            .EndDate = ParseDate(txtEndDate.Text)
        }

        ' errorMessage is filled through the ByRef argument, and only the failure branch shows it.
        If _bonusService.SaveBonusRule(CurrentUser, record, ruleId, errorMessage) Then
            lblMessage.Text = "Bonus rule saved successfully."
            ' The form is reset and the grid is refetched only after a successful save, so a
            ' failed save leaves the user's input in place for correction.
            ClearForm()
            BindGrid()
        Else
            lblMessage.Text = errorMessage
        End If
    End Sub

    Protected Sub btnClear_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnClear.Click
        ClearForm()
    End Sub

    Protected Sub gvRules_RowCommand(ByVal sender As Object, ByVal e As GridViewCommandEventArgs) Handles gvRules.RowCommand
        ' Any other grid command returns without changes, and the name match ignores case.
        If Not String.Equals(e.CommandName, "EditRule", StringComparison.OrdinalIgnoreCase) Then
            Return
        End If

        ' A command argument that does not parse becomes id 0, and a lookup that returns Nothing
        ' leaves the form untouched.
        Dim record = _bonusService.GetBonusRuleById(CurrentUser, ParseInt(Convert.ToString(e.CommandArgument, CultureInfo.InvariantCulture)))
        If record Is Nothing Then
            Return
        End If

        hfRuleId.Value = record.RuleId.ToString(CultureInfo.InvariantCulture)
        txtRuleName.Text = record.RuleName
        ddlRuleType.SelectedValue = record.RuleType
        ddlPeriodType.SelectedValue = record.PeriodType
        ' The "0.##" pattern keeps at most two decimals, so 12.5 shows "12.5", 3 shows "3" and
        ' 1.239 rounds to "1.24". The invariant culture lets the first pass of ParseDecimal read
        ' the text back on save.
        txtBonusPercent.Text = record.BonusPercent.ToString("0.##", CultureInfo.InvariantCulture)
        txtFixedBonus.Text = record.FixedBonusAmount.ToString("0.##", CultureInfo.InvariantCulture)
        txtThresholdAmount.Text = record.ThresholdAmount.ToString("0.##", CultureInfo.InvariantCulture)
        txtTargetAmount.Text = record.TargetAmount.ToString("0.##", CultureInfo.InvariantCulture)
        ' An id of 0 or less selects the blank "All salesmen" item that BindFilters adds first.
        ddlSalesPerson.SelectedValue = If(record.SalesPersonId > 0, record.SalesPersonId.ToString(CultureInfo.InvariantCulture), String.Empty)
        chkApplyToAll.Checked = record.ApplyToAllSalesPersons
        chkIsActive.Checked = record.IsActive
        ' The yyyy-MM-dd text is the form ParseDate reads back with the invariant culture, and a
        ' missing date leaves the box blank so it saves as Nothing.
        txtStartDate.Text = If(record.StartDate.HasValue, record.StartDate.Value.ToString("yyyy-MM-dd", CultureInfo.InvariantCulture), String.Empty)
        txtEndDate.Text = If(record.EndDate.HasValue, record.EndDate.Value.ToString("yyyy-MM-dd", CultureInfo.InvariantCulture), String.Empty)
    End Sub

    ''' <summary>
    ''' Each list starts with a placeholder whose value is empty, and ClearForm relies on that by
    ''' selecting index 0. Rule and period items use the name as both text and value, which the edit
    ''' handler matches through SelectedValue.
    ''' </summary>
    Private Sub BindFilters()
        ddlRuleType.Items.Clear()
        ddlRuleType.Items.Add(New ListItem("Select type", String.Empty))
        For Each item In _bonusService.GetRuleTypes()
            ddlRuleType.Items.Add(New ListItem(item.Name, item.Name))
        Next

        ddlPeriodType.Items.Clear()
        ddlPeriodType.Items.Add(New ListItem("Select period", String.Empty))
        For Each item In _bonusService.GetPeriodTypes()
            ddlPeriodType.Items.Add(New ListItem(item.Name, item.Name))
        Next

        ddlSalesPerson.Items.Clear()
        ddlSalesPerson.Items.Add(New ListItem("All salesmen", String.Empty))
        For Each item In _bonusService.GetSalesPersonOptions(CurrentUser)
            ddlSalesPerson.Items.Add(New ListItem(item.Name, item.Id.ToString(CultureInfo.InvariantCulture)))
        Next
    End Sub

    Private Sub BindGrid()
        gvRules.DataSource = _bonusService.GetBonusRules(CurrentUser)
        gvRules.DataBind()
    End Sub

    Private Sub ClearForm()
        hfRuleId.Value = String.Empty
        txtRuleName.Text = String.Empty
        ' Index 0 is the placeholder item added first in BindFilters.
        ddlRuleType.SelectedIndex = 0
        ddlPeriodType.SelectedIndex = 0
        ' The amount boxes are reset to "0", which ParseDecimal reads as zero, the same result it
        ' gives for blank text.
        txtBonusPercent.Text = "0"
        txtFixedBonus.Text = "0"
        txtThresholdAmount.Text = "0"
        txtTargetAmount.Text = "0"
        ddlSalesPerson.SelectedIndex = 0
        ' A cleared form starts with apply-to-all and active both checked.
        chkApplyToAll.Checked = True
        chkIsActive.Checked = True
        txtStartDate.Text = String.Empty
        txtEndDate.Text = String.Empty
    End Sub

    Private Shared Function ParseDecimal(ByVal value As String) As Decimal
        Dim parsed As Decimal
        ' The invariant culture is tried without group separators, then the current culture, so
        ' "1,234.5" gives 1234.5 and a comma decimal is read as one. Blank or unreadable text becomes
        ' 0 rather than an error.
        If Decimal.TryParse(value, Globalization.NumberStyles.Any And Not Globalization.NumberStyles.AllowThousands, CultureInfo.InvariantCulture, parsed) OrElse Decimal.TryParse(value, Globalization.NumberStyles.Any, CultureInfo.CurrentCulture, parsed) Then
            Return parsed
        End If
        Return 0D
    End Function

    Private Shared Function ParseInt(ByVal value As String) As Integer
        Dim parsed As Integer
        ' NumberStyles.Integer allows surrounding spaces and a leading sign, so " -7 " gives -7.
        ' Blank text, "12.0", and values outside the Integer range all fail and return 0.
        If Integer.TryParse(value, Globalization.NumberStyles.Integer, CultureInfo.InvariantCulture, parsed) Then
            Return parsed
        End If
        Return 0
    End Function

    Private Shared Function ParseDate(ByVal value As String) As Date?
        Dim parsed As Date
        ' DateTimeStyles.None with the invariant culture reads the yyyy-MM-dd text the edit
        ' handler writes. Blank or unreadable text returns Nothing, which leaves the nullable date
        ' unset.
        If Date.TryParse(value, CultureInfo.InvariantCulture, Globalization.DateTimeStyles.None, parsed) Then
            Return parsed
        End If
        Return Nothing
    End Function
End Class
