' Lets a signed-in user view and edit the loyalty rule and its tier table through LoyaltyService.
' On the first request BindForm fills every field and the tier grid from the stored rule. On Save,
' btnSave_Click rebuilds a LoyaltyRuleRecord from the text boxes and sends it with ReadTiers' grid
' rows to SaveRule. Invalid numbers become zero and invalid dates become empty rather than raising
' errors. Any further checks happen in SaveRule.
Imports System.Web.UI.WebControls

Partial Public Class Setup_LoyaltyRuleSetupPage
    Inherits AuthenticatedPage

    Private ReadOnly _service As New LoyaltyService()

    ''' <summary>
    ''' Returns the single key this page requires; AuthenticatedPage consumes it.
    ''' </summary>
    Protected Overrides ReadOnly Property RequiredPermissionKeys As IEnumerable(Of String)
        Get
            Return {"LOYALTY_RULE_SETUP_VIEW"}
        End Get
    End Property

    Protected Sub Page_Load(sender As Object, e As EventArgs) Handles Me.Load
        Title = "Loyalty Rule Setup"
        ' Binding only on the first request keeps posted-back text intact; rebinding on postback
        ' would overwrite the user's edits before btnSave_Click reads them.
        If Not IsPostBack Then
            BindForm()
        End If
    End Sub

    Protected Sub btnSave_Click(sender As Object, e As EventArgs) Handles btnSave.Click
        Dim errorMessage As String = Nothing
        ' Blank or unparseable numeric fields arrive as 0 and unparseable dates as Nothing, so
        ' SaveRule sees defaults rather than parse errors.
        Dim rule As New LoyaltyRuleRecord() With {
            .RuleName = txtRuleName.Text.Trim(),
            .IsActive = chkIsActive.Checked,
            .PointsPerAmount = ParseDecimal(txtPointsPerAmount.Text),
            .AmountPerPointStep = ParseDecimal(txtAmountPerPointStep.Text),
            .FixedPointsPerInvoice = ParseDecimal(txtFixedPointsPerInvoice.Text),
            .MinimumInvoiceAmount = ParseDecimal(txtMinimumInvoiceAmount.Text),
            .PointsExpiryDays = ParseInt(txtPointsExpiryDays.Text),
            .RedemptionValuePerPoint = ParseDecimal(txtRedemptionValuePerPoint.Text),
            .MinimumRedemptionPoints = ParseDecimal(txtMinimumRedemptionPoints.Text),
            .MaximumRedemptionAmountPerInvoice = ParseDecimal(txtMaximumRedemptionAmountPerInvoice.Text),
            .EnableTierBenefits = chkEnableTierBenefits.Checked,
            .SpecialBonusPoints = ParseDecimal(txtSpecialBonusPoints.Text),
            .SpecialBonusCategory = txtSpecialBonusCategory.Text.Trim(),
            .SpecialBonusStartDate = ParseDate(txtSpecialBonusStartDate.Text),
            .SpecialBonusEndDate = ParseDate(txtSpecialBonusEndDate.Text)
        }

        ' SaveRule reports failure through errorMessage, which stays Nothing unless the service
        ' sets it.
        If _service.SaveRule(CurrentUser, rule, ReadTiers(), errorMessage) Then
            lblMessage.Text = "Loyalty setup saved successfully."
            lblMessage.CssClass = "status-message status-success"
            ' Rebinding after success shows the values as stored, reformatted by BindForm.
            BindForm()
        Else
            ' On failure the form is not rebound, so the user's entries stay on screen for
            ' correction.
            lblMessage.Text = errorMessage
            lblMessage.CssClass = "status-message status-error"
        End If
    End Sub

    Private Sub BindForm()
        Dim rule = _service.GetRule(CurrentUser)
        txtRuleName.Text = rule.RuleName
        chkIsActive.Checked = rule.IsActive
        ' Values stored with four decimals are shown with up to four, so a stored 0.005 shows as
        ' "0.005" and is saved unchanged on the next save; the others keep their two.
        txtPointsPerAmount.Text = rule.PointsPerAmount.ToString("0.####", System.Globalization.CultureInfo.InvariantCulture)
        txtAmountPerPointStep.Text = rule.AmountPerPointStep.ToString("0.##", System.Globalization.CultureInfo.InvariantCulture)
        txtFixedPointsPerInvoice.Text = rule.FixedPointsPerInvoice.ToString("0.##", System.Globalization.CultureInfo.InvariantCulture)
        txtMinimumInvoiceAmount.Text = rule.MinimumInvoiceAmount.ToString("0.##", System.Globalization.CultureInfo.InvariantCulture)
        txtPointsExpiryDays.Text = rule.PointsExpiryDays.ToString(System.Globalization.CultureInfo.InvariantCulture)
        txtRedemptionValuePerPoint.Text = rule.RedemptionValuePerPoint.ToString("0.####", System.Globalization.CultureInfo.InvariantCulture)
        txtMinimumRedemptionPoints.Text = rule.MinimumRedemptionPoints.ToString("0.##", System.Globalization.CultureInfo.InvariantCulture)
        txtMaximumRedemptionAmountPerInvoice.Text = rule.MaximumRedemptionAmountPerInvoice.ToString("0.##", System.Globalization.CultureInfo.InvariantCulture)
        chkEnableTierBenefits.Checked = rule.EnableTierBenefits
        txtSpecialBonusPoints.Text = rule.SpecialBonusPoints.ToString("0.##", System.Globalization.CultureInfo.InvariantCulture)
        txtSpecialBonusCategory.Text = rule.SpecialBonusCategory
        ' Dates are written as yyyy-MM-dd in invariant culture, a form ParseDate reads back, so an
        ' unchanged date round-trips on save.
        txtSpecialBonusStartDate.Text = If(rule.SpecialBonusStartDate.HasValue, rule.SpecialBonusStartDate.Value.ToString("yyyy-MM-dd", System.Globalization.CultureInfo.InvariantCulture), String.Empty)
        txtSpecialBonusEndDate.Text = If(rule.SpecialBonusEndDate.HasValue, rule.SpecialBonusEndDate.Value.ToString("yyyy-MM-dd", System.Globalization.CultureInfo.InvariantCulture), String.Empty)

        Dim tiers = _service.GetTiers(CurrentUser)
        ' With no stored tiers, three defaults are shown; they exist only in the grid until the
        ' user saves, when ReadTiers sends them to SaveRule. Their minimum sales and points
        ' thresholds are left unset.
        If tiers.Count = 0 Then
            tiers = New List(Of LoyaltyTierRecord) From {
                New LoyaltyTierRecord() With {.TierName = "Silver", .EarnMultiplier = 1D, .RedemptionMultiplier = 1D, .IsActive = True},
                New LoyaltyTierRecord() With {.TierName = "Gold", .EarnMultiplier = 1.1D, .RedemptionMultiplier = 1D, .IsActive = True},
                New LoyaltyTierRecord() With {.TierName = "Platinum", .EarnMultiplier = 1.25D, .RedemptionMultiplier = 1D, .IsActive = True}
            }
        End If

        gvTiers.DataSource = tiers
        gvTiers.DataBind()
    End Sub

    ''' <summary>
    ''' Builds one tier per grid row from its template controls. Every row must contain txtTierName,
    ''' txtMinSales, txtMinPoints, txtEarnMultiplier, txtRedeemMultiplier and chkTierActive, or the
    ''' CType result is Nothing and reading it fails.
    ''' </summary>
    Private Function ReadTiers() As List(Of LoyaltyTierRecord)
        Dim tiers As New List(Of LoyaltyTierRecord)()

        For Each row As GridViewRow In gvTiers.Rows
            tiers.Add(New LoyaltyTierRecord() With {
                .TierName = CType(row.FindControl("txtTierName"), TextBox).Text.Trim(),
                .MinLifetimeSales = ParseDecimal(CType(row.FindControl("txtMinSales"), TextBox).Text),
                .MinPointsBalance = ParseDecimal(CType(row.FindControl("txtMinPoints"), TextBox).Text),
                .EarnMultiplier = ParseDecimal(CType(row.FindControl("txtEarnMultiplier"), TextBox).Text),
                .RedemptionMultiplier = ParseDecimal(CType(row.FindControl("txtRedeemMultiplier"), TextBox).Text),
                .IsActive = CType(row.FindControl("chkTierActive"), CheckBox).Checked
            })
        Next

        Return tiers
    End Function

    Private Shared Function ParseDecimal(value As String) As Decimal
        Dim result As Decimal
        ' NumberStyles.Any with invariant culture reads comma as a group separator and allows
        ' parentheses for negatives: "1,250.5" gives 1250.5 and "(5)" gives -5. The TryParse
        ' result is ignored, so failure leaves 0.
        Decimal.TryParse(value, System.Globalization.NumberStyles.Any, System.Globalization.CultureInfo.InvariantCulture, result)
        Return result
    End Function

    Private Shared Function ParseInt(value As String) As Integer
        Dim result As Integer
        ' Integer style permits only whitespace and a sign, so "30.5", an empty field or a value
        ' beyond Integer range all give 0.
        Integer.TryParse(value, System.Globalization.NumberStyles.Integer, System.Globalization.CultureInfo.InvariantCulture, result)
        Return result
    End Function

    Private Shared Function ParseDate(value As String) As Date?
        Dim result As Date
        ' An empty or unrecognised value fails here and the function returns a Nothing Date?,
        ' which leaves that special bonus date unset.
        If Date.TryParse(value, System.Globalization.CultureInfo.InvariantCulture, System.Globalization.DateTimeStyles.None, result) Then
            Return result
        End If

        Return Nothing
    End Function
End Class
