Imports System.Globalization
Imports System.Web.UI.WebControls

''' <summary>
''' Handles both creating and editing bonus targets on one form. The hidden field hfTargetId carries
''' the id of the row being edited between postbacks.
''' </summary>
Public Class Setup_BonusTargetSetupPage
    Inherits AuthenticatedPage
    Implements System.Web.SessionState.IRequiresSessionState

    ''' <summary>
    ''' A new service instance is created with each page object, so it holds no state across
    ''' requests.
    ''' </summary>
    Private ReadOnly _bonusService As New BonusService()

    Protected Overrides ReadOnly Property RequiredPermissionKeys As IEnumerable(Of String)
        Get
            ' This is the only permission key the page asks for.
            Return New String() {"BONUS_TARGET_SETUP_VIEW"}
        End Get
    End Property

    Protected Sub Page_Load(sender As Object, e As EventArgs) Handles Me.Load
        Title = "Bonus Target Setup"
        ' Skip rebinding on postback: BindFilters clears and refills both lists, which would drop
        ' the user's selections before the click handlers read them.
        If IsPostBack Then
            Return
        End If

        BindFilters()
        ' The grid is bound only here and after a successful save. Other postbacks rely on the
        ' grid's view state.
        BindGrid()
    End Sub

    Protected Sub btnSave_Click(sender As Object, e As EventArgs) Handles btnSave.Click
        Dim message As String = Nothing
        ' An empty or invalid hidden id parses to 0. ClearForm empties it after every save.
        Dim targetId = ParseInt(hfTargetId.Value)
        Dim target = New BonusTargetRecord With {
            .TargetId = targetId,
            .TargetName = txtTargetName.Text.Trim(),
            .PeriodType = ddlPeriodType.SelectedValue,
            .TargetAmount = ParseDecimal(txtTargetAmount.Text),
            .BonusPercent = ParseDecimal(txtBonusPercent.Text),
            .FixedBonusAmount = ParseDecimal(txtFixedBonus.Text),
            .SalesPersonId = ParseInt(ddlSalesPerson.SelectedValue),
            .ApplyToAllSalesPersons = chkApplyToAll.Checked,
            .IsActive = chkIsActive.Checked,
            .StartDate = ParseDate(txtStartDate.Text),
            .EndDate = ParseDate(txtEndDate.Text)
        }

        ' The id is passed both inside the record and as its own argument. On failure the form
        ' keeps its values, so the user can correct them and resubmit.
        If _bonusService.SaveBonusTarget(CurrentUser, target, targetId, message) Then
            lblMessage.Text = "Bonus target saved successfully."
            ' The form is cleared before the grid is rebound, so the next save starts with an
            ' empty hidden id and the grid shows the saved change.
            ClearForm()
            BindGrid()
        Else
            lblMessage.Text = message
        End If
    End Sub

    Protected Sub btnClear_Click(sender As Object, e As EventArgs) Handles btnClear.Click
        ClearForm()
    End Sub

    Protected Sub gvTargets_RowCommand(sender As Object, e As GridViewCommandEventArgs) Handles gvTargets.RowCommand
        ' Any other grid command is ignored.
        If Not String.Equals(e.CommandName, "EditTarget", StringComparison.OrdinalIgnoreCase) Then
            Return
        End If

        ' A non-numeric command argument becomes id 0 through ParseInt.
        Dim target = _bonusService.GetBonusTargetById(CurrentUser, ParseInt(Convert.ToString(e.CommandArgument, CultureInfo.InvariantCulture)))
        ' If no target comes back, the form is left exactly as it was.
        If target Is Nothing Then
            Return
        End If

        ' Filling the hidden id means the next save carries this target's id rather than 0.
        hfTargetId.Value = target.TargetId.ToString(CultureInfo.InvariantCulture)
        txtTargetName.Text = target.TargetName
        ' The stored PeriodType must match one of the names added in BindFilters for the selection
        ' to apply.
        ddlPeriodType.SelectedValue = target.PeriodType
        ' Invariant "0.##" keeps at most two decimals, e.g. 1500.50 shows as "1500.5", and
        ' ParseDecimal reads it back in the same culture.
        txtTargetAmount.Text = target.TargetAmount.ToString("0.##", CultureInfo.InvariantCulture)
        txtBonusPercent.Text = target.BonusPercent.ToString("0.##", CultureInfo.InvariantCulture)
        txtFixedBonus.Text = target.FixedBonusAmount.ToString("0.##", CultureInfo.InvariantCulture)
        ' A SalesPersonId of 0 or less maps to the empty "All salesmen" entry. That entry's empty
        ' value parses back to 0 on save, so the choice round-trips.
        ddlSalesPerson.SelectedValue = If(target.SalesPersonId > 0, target.SalesPersonId.ToString(CultureInfo.InvariantCulture), String.Empty)
        chkApplyToAll.Checked = target.ApplyToAllSalesPersons
        chkIsActive.Checked = target.IsActive
        ' "yyyy-MM-dd" in invariant culture round-trips through ParseDate.
        txtStartDate.Text = If(target.StartDate.HasValue, target.StartDate.Value.ToString("yyyy-MM-dd", CultureInfo.InvariantCulture), String.Empty)
        txtEndDate.Text = If(target.EndDate.HasValue, target.EndDate.Value.ToString("yyyy-MM-dd", CultureInfo.InvariantCulture), String.Empty)
    End Sub

    Private Sub BindFilters()
        ' Clearing first keeps the lists from collecting duplicate entries if this method runs
        ' again.
        ddlPeriodType.Items.Clear()
        ddlPeriodType.Items.Add(New ListItem("Select period", String.Empty))
        ' Both the text and the value of each period item are its Name, so PeriodType is saved and
        ' matched by name.
        For Each item In _bonusService.GetPeriodTypes()
            ddlPeriodType.Items.Add(New ListItem(item.Name, item.Name))
        Next

        ddlSalesPerson.Items.Clear()
        ddlSalesPerson.Items.Add(New ListItem("All salesmen", String.Empty))
        For Each item In _bonusService.GetSalesPersonOptions(CurrentUser)
            ddlSalesPerson.Items.Add(New ListItem(item.Name, item.Id.ToString(CultureInfo.InvariantCulture)))
        Next
    End Sub

    ''' <summary>
    ''' The grid is always bound to a fresh service call rather than to a cached list.
    ''' </summary>
    Private Sub BindGrid()
        gvTargets.DataSource = _bonusService.GetBonusTargets(CurrentUser)
        gvTargets.DataBind()
    End Sub

    Private Sub ClearForm()
        hfTargetId.Value = String.Empty
        txtTargetName.Text = String.Empty
        ' Index 0 is the empty-value placeholder added first in BindFilters.
        ddlPeriodType.SelectedIndex = 0
        ' A "0" default parses straight to 0D, the same value ParseDecimal returns for blank
        ' input.
        txtTargetAmount.Text = "0"
        txtBonusPercent.Text = "0"
        txtFixedBonus.Text = "0"
        ddlSalesPerson.SelectedIndex = 0
        ' A cleared form defaults to a target that applies to everyone and is active.
        chkApplyToAll.Checked = True
        chkIsActive.Checked = True
        txtStartDate.Text = String.Empty
        txtEndDate.Text = String.Empty
    End Sub

    ''' <summary>
    ''' Amounts loaded by EditTarget are written in invariant "0.##" form, so they always succeed on
    ''' the first TryParse.
    ''' </summary>
    Private Shared Function ParseDecimal(value As String) As Decimal
        Dim parsed As Decimal
        ' The invariant culture is tried without group separators, then the current culture, so
        ' "1,250.50" gives 1250.50 and a comma decimal is read as one. Empty or invalid input
        ' silently becomes 0.
        If Decimal.TryParse(value, NumberStyles.Any And Not NumberStyles.AllowThousands, CultureInfo.InvariantCulture, parsed) OrElse Decimal.TryParse(value, NumberStyles.Any, CultureInfo.CurrentCulture, parsed) Then
            Return parsed
        End If

        Return 0D
    End Function

    Private Shared Function ParseInt(value As String) As Integer
        Dim parsed As Integer
        ' NumberStyles.Integer allows surrounding whitespace and a leading sign, so " -3 " gives
        ' -3. Input such as "12.5" or "abc" fails and gives 0.
        If Integer.TryParse(value, NumberStyles.Integer, CultureInfo.InvariantCulture, parsed) Then
            Return parsed
        End If

        Return 0
    End Function

    ''' <summary>
    ''' Returns a nullable Date so an unset date stays distinct from any real date.
    ''' </summary>
    Private Shared Function ParseDate(value As String) As Date?
        Dim parsed As Date
        ' Empty or invalid text yields Nothing, leaving the date unset.
        If Date.TryParse(value, CultureInfo.InvariantCulture, DateTimeStyles.None, parsed) Then
            Return parsed
        End If

        Return Nothing
    End Function
End Class
