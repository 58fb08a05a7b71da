Imports System.Data.SqlClient
Imports System.Web.UI.WebControls

Partial Class Products_Index
    Inherits AuthenticatedPage

    ''' <summary>
    ''' One instance of each service per page object. The catalog service supplies lookups,
    ''' families, variants, variant defaults and barcodes.
    ''' </summary>
    Private ReadOnly _service As New ProductCatalogService()
    Private ReadOnly _currentUserService As New CurrentUserService()
    Private ReadOnly _branchSettingsService As New BranchSettingsService()

    ''' <summary>
    ''' Binding happens only on the first request; later postbacks rely on control state. Lookups
    ''' must be bound before ClearFamilyForm so ResetLookup has items to select. ClearFamilyForm
    ''' sets the family id to "0" before ClearVariantForm reads it, so the first defaults are
    ''' requested for family 0. BindFamilies(False) with an empty search box leaves the family grid
    ''' empty.
    ''' </summary>
    Protected Sub Page_Load(sender As Object, e As EventArgs) Handles Me.Load
        Title = "Products"

        ' Returning on postback keeps the handlers below from being overwritten by a fresh bind of
        ' the forms.
        If IsPostBack Then Return
        Try
            BindLookups()
            BindFamilies(False)
            ClearFamilyForm()
            ClearVariantForm()
        Catch ex As SqlException
            ShowMigrationNotice(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' forceLoad is True, so an empty search box still queries the service instead of clearing the
    ''' grid.
    ''' </summary>
    Protected Sub btnSearchFamilies_Click(sender As Object, e As EventArgs) Handles btnSearchFamilies.Click
        Try
            BindFamilies(True)
        Catch ex As SqlException
            ShowMigrationNotice(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Turning the checkbox on fetches a fresh barcode into the box. Turning it off keeps whatever
    ''' barcode is shown but makes it editable.
    ''' </summary>
    Protected Sub chkAutoBarcode_CheckedChanged(sender As Object, e As EventArgs) Handles chkAutoBarcode.CheckedChanged
        Try
            If chkAutoBarcode.Checked Then
                AssignNextBarcode()
            End If
            ApplyBarcodeMode()
            ShowVariantMessage(String.Empty, False)
        Catch ex As SqlException
            ShowMigrationNotice(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' The family id comes from the grid's data key, not from the row text. When the family is not
    ''' found the forms are left as they were. Otherwise the form is filled, the variants are bound,
    ''' and the variant form is reset with defaults taken from this family.
    ''' </summary>
    Protected Sub gvFamilies_SelectedIndexChanged(sender As Object, e As EventArgs) Handles gvFamilies.SelectedIndexChanged
        Try
            Dim familyId As Integer = Convert.ToInt32(gvFamilies.SelectedDataKey.Value)
            Dim user As UserIdentity = _currentUserService.GetCurrentUser()
            Dim productFamily As ProductFamilyRecord = _service.GetFamily(user, familyId)
            If productFamily Is Nothing Then
                ShowFamilyMessage("Product family was not found.", True)
                Return
            End If

            FillFamilyForm(productFamily)
            BindVariants(familyId)
            ' Passing familyId explicitly makes the variant defaults follow the newly opened
            ' family.
            ClearVariantForm(familyId)
        Catch ex As SqlException
            ShowMigrationNotice(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Loads the clicked variant into the variant form. FillVariantForm switches off auto-barcode
    ''' so the stored barcode is shown and kept.
    ''' </summary>
    Protected Sub gvVariants_SelectedIndexChanged(sender As Object, e As EventArgs) Handles gvVariants.SelectedIndexChanged
        Try
            Dim productId As Integer = Convert.ToInt32(gvVariants.SelectedDataKey.Value)
            Dim user As UserIdentity = _currentUserService.GetCurrentUser()
            Dim productVariant As ProductVariantRecord = _service.GetVariant(user, productId)
            If productVariant Is Nothing Then
                ShowVariantMessage("Variant was not found.", True)
                Return
            End If

            FillVariantForm(productVariant)
        Catch ex As SqlException
            ShowMigrationNotice(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Makes each data row act as a click on its row-select button.
    ''' </summary>
    Protected Sub gvFamilies_RowDataBound(sender As Object, e As GridViewRowEventArgs) Handles gvFamilies.RowDataBound
        WireClickableGridRow(gvFamilies, e, "Open family")
    End Sub

    Protected Sub gvVariants_RowDataBound(sender As Object, e As GridViewRowEventArgs) Handles gvVariants.RowDataBound
        WireClickableGridRow(gvVariants, e, "Edit variant")
    End Sub

    ''' <summary>
    ''' SaveFamily reports failure through its ByRef message argument. The message is shown as an
    ''' error and nothing is rebound.
    ''' </summary>
    Protected Sub btnSaveFamily_Click(sender As Object, e As EventArgs) Handles btnSaveFamily.Click
        Try
            Dim user As UserIdentity = _currentUserService.GetCurrentUser()
            Dim family As ProductFamilyRecord = BuildFamilyFromForm()
            Dim message As String = Nothing
            If Not _service.SaveFamily(user, family, message) Then
                ShowFamilyMessage(message, True)
                Return
            End If

            ' The hidden id is rewritten from the record after saving, so later variant operations
            ' target family.FamilyId.
            hfFamilyId.Value = family.FamilyId.ToString(Globalization.CultureInfo.InvariantCulture)
            ' Searching by the saved family's name brings it into the grid, and passing its id
            ' reselects its row.
            RefreshFamilyGrid(family.FamilyName, family.FamilyId)
            BindVariants(family.FamilyId)
            ShowFamilyMessage("Product family saved.", False)
        Catch ex As SqlException
            ShowMigrationNotice(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' The owning family is reloaded from the hidden id rather than trusted from the form, and the
    ''' variant is built from the current inputs.
    ''' </summary>
    Protected Sub btnSaveVariant_Click(sender As Object, e As EventArgs) Handles btnSaveVariant.Click
        Try
            Dim user As UserIdentity = _currentUserService.GetCurrentUser()
            Dim family As ProductFamilyRecord = _service.GetFamily(user, ParseInteger(hfFamilyId.Value))
            Dim [variant] As ProductVariantRecord = BuildVariantFromForm()
            Dim message As String = Nothing
            ' In auto mode the barcode is fetched again at save time instead of using the one
            ' displayed earlier. It is echoed into the box so the user sees the value that was
            ' actually submitted.
            If chkAutoBarcode.Checked Then
                [variant].Barcode = _service.GetNextBarcode(user)
                txtVariantBarcode.Text = [variant].Barcode
            End If

            If Not _service.SaveVariant(user, family, [variant], message) Then
                ShowVariantMessage(message, True)
                ' On failure, reapplies the read-only state and style of the barcode box to match
                ' the checkbox.
                ApplyBarcodeMode()
                Return
            End If

            RefreshFamilyGrid(family.FamilyName, family.FamilyId)
            BindVariants(family.FamilyId)
            ' The variant form is reset for another entry under the same family, which also draws
            ' a new auto barcode.
            ClearVariantForm(family.FamilyId)
            ShowVariantMessage("Variant saved.", False)
        Catch ex As SqlException
            ShowMigrationNotice(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Deletes the variant whose id is in the hidden field. With nothing selected that id parses to
    ''' 0, and the service's message decides what is shown.
    ''' </summary>
    Protected Sub btnDeleteVariant_Click(sender As Object, e As EventArgs) Handles btnDeleteVariant.Click
        Try
            Dim user As UserIdentity = _currentUserService.GetCurrentUser()
            Dim message As String = Nothing
            If Not _service.DeleteVariant(user, ParseInteger(hfVariantId.Value), message) Then
                ShowVariantMessage(message, True)
                Return
            End If

            Dim familyId As Integer = ParseInteger(hfFamilyId.Value)
            Dim family As ProductFamilyRecord = _service.GetFamily(user, familyId)
            ' If the family can no longer be loaded, the name typed in the family form is used as
            ' the search text for the refresh.
            RefreshFamilyGrid(If(family Is Nothing, txtFamilyName.Text, family.FamilyName), familyId)
            BindVariants(familyId)
            ClearVariantForm()
            ShowVariantMessage("Variant deleted.", False)
        Catch ex As SqlException
            ShowMigrationNotice(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Resets both forms and empties the variant grid without touching the database for grids.
    ''' ClearVariantForm still asks the service for defaults and a barcode.
    ''' </summary>
    Protected Sub btnClearFamily_Click(sender As Object, e As EventArgs) Handles btnClearFamily.Click
        ClearFamilyForm()
        ClearVariantForm()
        gvFamilies.SelectedIndex = -1
        gvVariants.DataSource = Nothing
        gvVariants.DataBind()
        ShowFamilyMessage(String.Empty, False)
    End Sub

    Protected Sub btnClearVariant_Click(sender As Object, e As EventArgs) Handles btnClearVariant.Click
        ClearVariantForm()
        ShowVariantMessage(String.Empty, False)
    End Sub

    ''' <summary>
    ''' Fills the group, sub group and company dropdowns, each from its own service call for the
    ''' current user.
    ''' </summary>
    Private Sub BindLookups()
        Dim user As UserIdentity = _currentUserService.GetCurrentUser()

        BindLookup(ddlGroup, _service.GetGroups(user))
        BindLookup(ddlSubGroup, _service.GetSubGroups(user))
        BindLookup(ddlCompany, _service.GetCompanies(user))
    End Sub

    ''' <summary>
    ''' With forceLoad False and a blank search, the grid is cleared rather than listing every
    ''' family. Any non-blank text, or forceLoad True, queries the service.
    ''' </summary>
    Private Sub BindFamilies(forceLoad As Boolean)
        Dim user As UserIdentity = _currentUserService.GetCurrentUser()
        Dim searchText As String = txtFamilySearch.Text

        If Not forceLoad AndAlso String.IsNullOrWhiteSpace(searchText) Then
            gvFamilies.DataSource = Nothing
            gvFamilies.DataBind()
            Return
        End If

        gvFamilies.DataSource = _service.GetFamilies(user, searchText)
        gvFamilies.DataBind()
    End Sub

    ''' <summary>
    ''' Puts the search text (Nothing becomes empty, then trimmed) into the search box, rebinds, and
    ''' selects the row whose key matches. For example, keys [17, 42] with selectedFamilyId 42 give
    ''' SelectedIndex 1. An id of 0 or less leaves no row selected.
    ''' </summary>
    Private Sub RefreshFamilyGrid(searchText As String, selectedFamilyId As Integer)
        txtFamilySearch.Text = If(searchText, String.Empty).Trim()
        BindFamilies(True)
        gvFamilies.SelectedIndex = -1

        If selectedFamilyId <= 0 Then
            Return
        End If

        For rowIndex As Integer = 0 To gvFamilies.Rows.Count - 1
            ' Guards against a row that has no matching data key entry.
            If rowIndex >= gvFamilies.DataKeys.Count Then
                Continue For
            End If

            If Convert.ToInt32(gvFamilies.DataKeys(rowIndex).Value, Globalization.CultureInfo.InvariantCulture) = selectedFamilyId Then
                gvFamilies.SelectedIndex = rowIndex
                Exit For
            End If
        Next
    End Sub

    ''' <summary>
    ''' An id of 0 or less empties the grid instead of querying, which is the case for an unsaved
    ''' family.
    ''' </summary>
    Private Sub BindVariants(familyId As Integer)
        If familyId <= 0 Then
            gvVariants.DataSource = Nothing
            gvVariants.DataBind()
            Return
        End If

        Dim user As UserIdentity = _currentUserService.GetCurrentUser()
        gvVariants.DataSource = _service.GetVariants(user, familyId)
        gvVariants.DataBind()
    End Sub

    ''' <summary>
    ''' Each item is read through its Name property for the text and its Id property for the value.
    ''' </summary>
    Private Sub BindLookup(dropdown As DropDownList, items As List(Of LookupOption))
        dropdown.DataSource = items
        dropdown.DataTextField = "Name"
        dropdown.DataValueField = "Id"
        dropdown.DataBind()
    End Sub

    ''' <summary>
    ''' ParseInteger turns blank or invalid text into 0, so an unsaved family is sent with FamilyId
    ''' 0 and an empty dropdown gives id 0.
    ''' </summary>
    Private Function BuildFamilyFromForm() As ProductFamilyRecord
        Return New ProductFamilyRecord() With {
            .FamilyId = ParseInteger(hfFamilyId.Value),
            .FamilyName = txtFamilyName.Text,
            .Description = txtFamilyDescription.Text,
            .CategoryId = ParseInteger(ddlProductCategory.SelectedValue),
            .GroupId = ParseInteger(ddlGroup.SelectedValue),
            .SubGroupId = ParseInteger(ddlSubGroup.SelectedValue),
            .CompanyId = ParseInteger(ddlCompany.SelectedValue)
        }
    End Function

    ''' <summary>
    ''' A blank or invalid tax box becomes Nothing rather than 0. Other numeric boxes fall back to 0
    ''' through ParseDecimal. The item type value "1" maps to a service item and "0" to a normal
    ''' item, the same mapping FillVariantForm writes.
    ''' </summary>
    Private Function BuildVariantFromForm() As ProductVariantRecord
        Return New ProductVariantRecord() With {
            .ProductId = ParseInteger(hfVariantId.Value),
            .ProductFamilyId = ParseInteger(hfFamilyId.Value),
            .VariantName = txtVariantName.Text,
            .VariantCode = txtVariantCode.Text,
            .Barcode = txtVariantBarcode.Text,
            .TaxPercent = ParseNullableDecimal(txtTaxPercent.Text),
            .PurchasePrice = ParseDecimal(txtPurchasePrice.Text),
            .SalePrice = ParseDecimal(txtSalePrice.Text),
            .DiscountPercent = ParseDecimal(txtDiscountPercent.Text),
            .MarketSalePrice = ParseDecimal(txtMarketSalePrice.Text),
            .MinimumStockLimit = ParseDecimal(txtMinimumStock.Text),
            .UnitOfMeasure = txtUnitOfMeasure.Text,
            .IsServiceItem = ParseInteger(ddlItemType.SelectedValue) > 0,
            .TrackInventory = chkTrackInventory.Checked,
            .AlternateSaleUnit = txtAlternateSaleUnit.Text,
            .AlternateSaleQty = ParseDecimal(txtAlternateSaleQty.Text),
            .AlternateSalePrice = ParseDecimal(txtAlternateSalePrice.Text),
            .StatusId = ParseInteger(ddlVariantStatus.SelectedValue),
            .Expirable = chkExpirable.Checked,
            .IsPrimaryVariant = chkPrimaryVariant.Checked,
            .VariantSortOrder = ParseInteger(txtVariantSortOrder.Text)
        }
    End Function

    ''' <summary>
    ''' Category is selected silently. Group, sub group and company failures are collected because
    ''' SafeSelectValue falls back to the first entry, and a re-save would then store that entry's
    ''' id. For example, a GroupId of 9 that is not in the list produces a message naming "group".
    ''' </summary>
    Private Sub FillFamilyForm(productFamily As ProductFamilyRecord)
        hfFamilyId.Value = productFamily.FamilyId.ToString(Globalization.CultureInfo.InvariantCulture)
        txtFamilyName.Text = productFamily.FamilyName
        txtFamilyDescription.Text = productFamily.Description
        SafeSelectValue(ddlProductCategory, productFamily.CategoryId.ToString(Globalization.CultureInfo.InvariantCulture))

        Dim missingItems As New List(Of String)()
        If Not SafeSelectValue(ddlGroup, productFamily.GroupId.ToString(Globalization.CultureInfo.InvariantCulture)) Then
            missingItems.Add("group")
        End If

        If Not SafeSelectValue(ddlSubGroup, productFamily.SubGroupId.ToString(Globalization.CultureInfo.InvariantCulture)) Then
            missingItems.Add("sub group")
        End If

        If Not SafeSelectValue(ddlCompany, productFamily.CompanyId.ToString(Globalization.CultureInfo.InvariantCulture)) Then
            missingItems.Add("company")
        End If

        If missingItems.Count > 0 Then
            ShowFamilyMessage("This product still points to missing setup value(s): " & String.Join(", ", missingItems.ToArray()) & ". Re-save the family after selecting valid values.", True)
        Else
            ShowFamilyMessage(String.Empty, False)
        End If
    End Sub

    ''' <summary>
    ''' Numbers are written with the invariant "0.00" format so ParseDecimal reads them back
    ''' unchanged, for example 12.5 is shown as "12.50". A missing tax percent shows the branch
    ''' default instead.
    ''' </summary>
    Private Sub FillVariantForm(productVariant As ProductVariantRecord)
        hfVariantId.Value = productVariant.ProductId.ToString(Globalization.CultureInfo.InvariantCulture)
        txtVariantName.Text = productVariant.VariantName
        txtVariantCode.Text = productVariant.VariantCode
        ' Auto-barcode is switched off before the barcode is shown, so an existing variant keeps
        ' its own barcode and it stays editable.
        chkAutoBarcode.Checked = False
        txtVariantBarcode.Text = productVariant.Barcode
        txtTaxPercent.Text = If(productVariant.TaxPercent.HasValue, productVariant.TaxPercent.Value.ToString("0.00", Globalization.CultureInfo.InvariantCulture), ResolveDefaultTaxPercent().ToString("0.00", Globalization.CultureInfo.InvariantCulture))
        txtPurchasePrice.Text = productVariant.PurchasePrice.ToString("0.00", Globalization.CultureInfo.InvariantCulture)
        txtSalePrice.Text = productVariant.SalePrice.ToString("0.00", Globalization.CultureInfo.InvariantCulture)
        txtDiscountPercent.Text = productVariant.DiscountPercent.ToString("0.00", Globalization.CultureInfo.InvariantCulture)
        txtMarketSalePrice.Text = productVariant.MarketSalePrice.ToString("0.00", Globalization.CultureInfo.InvariantCulture)
        txtMinimumStock.Text = productVariant.MinimumStockLimit.ToString("0.00", Globalization.CultureInfo.InvariantCulture)
        txtUnitOfMeasure.Text = productVariant.UnitOfMeasure
        ddlItemType.SelectedValue = If(productVariant.IsServiceItem, "1", "0")
        chkTrackInventory.Checked = productVariant.TrackInventory
        txtAlternateSaleUnit.Text = productVariant.AlternateSaleUnit
        txtAlternateSaleQty.Text = productVariant.AlternateSaleQty.ToString("0.00", Globalization.CultureInfo.InvariantCulture)
        txtAlternateSalePrice.Text = productVariant.AlternateSalePrice.ToString("0.00", Globalization.CultureInfo.InvariantCulture)
        ddlVariantStatus.SelectedValue = productVariant.StatusId.ToString(Globalization.CultureInfo.InvariantCulture)
        chkExpirable.Checked = productVariant.Expirable
        chkPrimaryVariant.Checked = productVariant.IsPrimaryVariant
        txtVariantSortOrder.Text = productVariant.VariantSortOrder.ToString(Globalization.CultureInfo.InvariantCulture)
        ApplyBarcodeMode()
        ShowVariantMessage(String.Empty, False)
    End Sub

    ''' <summary>
    ''' Selects category value "1" and the first entry of each lookup, and sets the family id to "0"
    ''' so the next save is treated as new.
    ''' </summary>
    Private Sub ClearFamilyForm()
        hfFamilyId.Value = "0"
        txtFamilyName.Text = String.Empty
        txtFamilyDescription.Text = String.Empty
        ddlProductCategory.SelectedValue = "1"
        ResetLookup(ddlGroup)
        ResetLookup(ddlSubGroup)
        ResetLookup(ddlCompany)
    End Sub

    ''' <summary>
    ''' With no familyId argument, the family in the hidden field supplies the defaults.
    ''' Auto-barcode is switched on, so a fresh barcode is requested.
    ''' </summary>
    Private Sub ClearVariantForm(Optional familyId As Integer = 0)
        hfVariantId.Value = "0"
        txtVariantName.Text = String.Empty
        txtVariantCode.Text = String.Empty
        chkAutoBarcode.Checked = True
        txtVariantBarcode.Text = String.Empty
        ApplyVariantDefaults(If(familyId > 0, familyId, ParseInteger(hfFamilyId.Value)))
        gvVariants.SelectedIndex = -1
        ' A database failure while fetching the barcode only blanks the box, so clearing the form
        ' still completes.
        Try
            AssignNextBarcode()
        Catch ex As SqlException
            txtVariantBarcode.Text = String.Empty
        End Try
        ApplyBarcodeMode()
    End Sub

    ''' <summary>
    ''' Whenever auto-barcode is on, the box is read-only and styled as read-only, so the generated
    ''' value cannot be hand-edited.
    ''' </summary>
    Private Sub ApplyBarcodeMode()
        txtVariantBarcode.ReadOnly = chkAutoBarcode.Checked
        txtVariantBarcode.CssClass = If(chkAutoBarcode.Checked, "text-input text-input-readonly", "text-input")
    End Sub

    ''' <summary>
    ''' Prefills a new variant from the service's defaults for the family. When there are no
    ''' defaults, prices are 0.00, status is "1" and sort order is 1. A missing tax falls back to
    ''' the branch GST percentage. Primary is always unchecked.
    ''' </summary>
    Private Sub ApplyVariantDefaults(familyId As Integer)
        Dim defaults As ProductVariantRecord = _service.GetVariantDefaults(_currentUserService.GetCurrentUser(), familyId)
        txtTaxPercent.Text = If(defaults Is Nothing OrElse Not defaults.TaxPercent.HasValue, ResolveDefaultTaxPercent().ToString("0.00", Globalization.CultureInfo.InvariantCulture), defaults.TaxPercent.Value.ToString("0.00", Globalization.CultureInfo.InvariantCulture))
        txtPurchasePrice.Text = If(defaults Is Nothing, "0.00", defaults.PurchasePrice.ToString("0.00", Globalization.CultureInfo.InvariantCulture))
        txtSalePrice.Text = If(defaults Is Nothing, "0.00", defaults.SalePrice.ToString("0.00", Globalization.CultureInfo.InvariantCulture))
        txtDiscountPercent.Text = If(defaults Is Nothing, "0.00", defaults.DiscountPercent.ToString("0.00", Globalization.CultureInfo.InvariantCulture))
        txtMarketSalePrice.Text = If(defaults Is Nothing, "0.00", defaults.MarketSalePrice.ToString("0.00", Globalization.CultureInfo.InvariantCulture))
        txtMinimumStock.Text = If(defaults Is Nothing, "0.00", defaults.MinimumStockLimit.ToString("0.00", Globalization.CultureInfo.InvariantCulture))
        txtUnitOfMeasure.Text = If(defaults Is Nothing, String.Empty, defaults.UnitOfMeasure)
        ddlItemType.SelectedValue = If(defaults IsNot Nothing AndAlso defaults.IsServiceItem, "1", "0")
        chkTrackInventory.Checked = defaults IsNot Nothing AndAlso defaults.TrackInventory
        txtAlternateSaleUnit.Text = If(defaults Is Nothing, String.Empty, defaults.AlternateSaleUnit)
        txtAlternateSaleQty.Text = If(defaults Is Nothing, "0.00", defaults.AlternateSaleQty.ToString("0.00", Globalization.CultureInfo.InvariantCulture))
        txtAlternateSalePrice.Text = If(defaults Is Nothing, "0.00", defaults.AlternateSalePrice.ToString("0.00", Globalization.CultureInfo.InvariantCulture))
        ddlVariantStatus.SelectedValue = If(defaults Is Nothing, "1", defaults.StatusId.ToString(Globalization.CultureInfo.InvariantCulture))
        chkExpirable.Checked = defaults IsNot Nothing AndAlso defaults.Expirable
        chkPrimaryVariant.Checked = False
        ' The sort order is raised to at least 1, so a default of 0 appears as "1".
        txtVariantSortOrder.Text = If(defaults Is Nothing, "1", Math.Max(defaults.VariantSortOrder, 1).ToString(Globalization.CultureInfo.InvariantCulture))
    End Sub

    Private Sub AssignNextBarcode()
        Dim user As UserIdentity = _currentUserService.GetCurrentUser()
        txtVariantBarcode.Text = _service.GetNextBarcode(user)
    End Sub

    ''' <summary>
    ''' Picks the first entry only when the list has items, so an empty lookup does not throw.
    ''' </summary>
    Private Sub ResetLookup(dropdown As DropDownList)
        If dropdown.Items.Count > 0 Then
            dropdown.SelectedIndex = 0
        End If
    End Sub

    ''' <summary>
    ''' Returns True only when the value exists in the list. A Nothing value is searched as an empty
    ''' string. A miss selects the first item, if there is one, and returns False so callers can
    ''' report it.
    ''' </summary>
    Private Function SafeSelectValue(dropdown As DropDownList, value As String) As Boolean
        If dropdown Is Nothing Then
            Return False
        End If

        Dim item As ListItem = dropdown.Items.FindByValue(If(value, String.Empty))
        If item Is Nothing Then
            If dropdown.Items.Count > 0 Then
                dropdown.SelectedIndex = 0
            End If
            Return False
        End If

        ' The existing selection is cleared first because a DropDownList with two selected items
        ' throws when it renders.
        dropdown.ClearSelection()
        item.Selected = True
        Return True
    End Function

    ''' <summary>
    ''' Uses the current culture. TryParse leaves 0 on failure, so blank or invalid text yields 0.
    ''' </summary>
    Private Function ParseInteger(value As String) As Integer
        Dim parsed As Integer
        Integer.TryParse(value, parsed)
        Return parsed
    End Function

    ''' <summary>
    ''' Header and footer rows are skipped. Rows without a LinkButton named btnRowSelect are left
    ''' unchanged. The client-side onclick clicks that button, so a click anywhere in the row acts
    ''' as a click on that button.
    ''' </summary>
    Private Sub WireClickableGridRow(grid As GridView, e As GridViewRowEventArgs, title As String)
        If e.Row.RowType <> DataControlRowType.DataRow Then
            Return
        End If

        Dim rowSelectButton As LinkButton = TryCast(e.Row.FindControl("btnRowSelect"), LinkButton)
        If rowSelectButton Is Nothing Then
            Return
        End If

        ' Trim keeps the class attribute tidy when the row had no class before.
        e.Row.CssClass = (e.Row.CssClass & " clickable-grid-row").Trim()
        e.Row.Attributes("onclick") = "document.getElementById('" & rowSelectButton.ClientID & "').click();"
        e.Row.Attributes("title") = title
        e.Row.Style("cursor") = "pointer"
    End Sub

    ''' <summary>
    ''' Uses the invariant culture with NumberStyles.Any, so "1,250.50" parses as 1250.50. Text that
    ''' cannot be parsed gives 0.
    ''' </summary>
    Private Function ParseDecimal(value As String) As Decimal
        Dim parsed As Decimal
        Decimal.TryParse(value, Globalization.NumberStyles.Any, Globalization.CultureInfo.InvariantCulture, parsed)
        Return parsed
    End Function

    ''' <summary>
    ''' Unlike ParseDecimal, blank or unparsable input gives Nothing, which keeps "no tax entered"
    ''' separate from a tax of 0.
    ''' </summary>
    Private Function ParseNullableDecimal(value As String) As Decimal?
        If String.IsNullOrWhiteSpace(value) Then
            Return Nothing
        End If

        Dim parsed As Decimal
        If Decimal.TryParse(value, Globalization.NumberStyles.Any, Globalization.CultureInfo.InvariantCulture, parsed) Then
            Return parsed
        End If

        Return Nothing
    End Function

    ''' <summary>
    ''' Reads the GST percentage from the current branch's settings, or 0 when no settings record is
    ''' returned.
    ''' </summary>
    Private Function ResolveDefaultTaxPercent() As Decimal
        Dim branchSettings As BranchSettingsRecord = _branchSettingsService.GetCurrentBranchSettings(_currentUserService.GetCurrentUser())
        Return If(branchSettings Is Nothing, 0D, branchSettings.GSTPercentage)
    End Function

    ''' <summary>
    ''' An empty message gets the neutral class alone. Otherwise an error or success class is added.
    ''' </summary>
    Private Sub ShowFamilyMessage(message As String, isError As Boolean)
        lblFamilyMessage.Text = message
        lblFamilyMessage.CssClass = If(String.IsNullOrWhiteSpace(message), "status-message", If(isError, "status-message status-error", "status-message status-success"))
    End Sub

    Private Sub ShowVariantMessage(message As String, isError As Boolean)
        lblVariantMessage.Text = message
        lblVariantMessage.CssClass = If(String.IsNullOrWhiteSpace(message), "status-message", If(isError, "status-message status-error", "status-message status-success"))
    End Sub

    ''' <summary>
    ''' Hides the whole products workspace and shows the raw SqlException message in the notice
    ''' panel.
    ''' </summary>
    Private Sub ShowMigrationNotice(errorMessage As String)
        pnlProductsWorkspace.Visible = False
        pnlMigrationNotice.Visible = True
        lblMigrationError.Text = errorMessage
    End Sub

End Class
