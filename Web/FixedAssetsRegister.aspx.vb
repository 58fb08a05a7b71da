' Lets a user list, edit, save and delete fixed assets through a grid and a form, with
' FixedAssetRegisterService doing the storage work and each call receiving CurrentUser. The hidden
' field hidAssetId carries the selected asset's id across postbacks. LoadAsset sets it after an
' edit command or a successful save, and Clear and Delete empty it. The schema is ensured on every
' request before any handler runs, and the grid is bound on the first load and again after each
' save or delete.
Imports System
Imports System.Globalization
Imports System.Web.UI.WebControls

Public Partial Class FixedAssetsRegisterPage
    Inherits AuthenticatedPage

    Private ReadOnly _service As FixedAssetRegisterService = New FixedAssetRegisterService()

    Protected Overrides ReadOnly Property RequiredPermissionKeys() As IEnumerable(Of String)
        Get
            Return New String() {"SECURITY_MANAGE"}
        End Get
    End Property

    ''' <summary>
    ''' Represents CurrentAssetId.
    ''' </summary>
    Private ReadOnly Property CurrentAssetId() As Integer
        Get
            ' An empty or non-numeric hidden value, as left by Clear, yields 0, which the delete
            ' handler treats as "nothing selected".
            Dim value As Integer
            If Integer.TryParse(hidAssetId.Value, value) Then
                Return value
            End If

            Return 0
        End Get
    End Property

    ''' <summary>
    ''' Handles sender, e. Represents Page Load.
    ''' </summary>
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Load
        Me.Title = "Fixed Assets"
        ' This runs on postbacks too, so the schema exists before any button handler calls the
        ' service.
        _service.EnsureSchema()

        ' Postbacks keep the grid from view state, so only the first request binds it here.
        If Not IsPostBack Then
            BindGrid()
        End If
    End Sub

    ''' <summary>
    ''' Handles sender, e. Represents Gv Assets Row Command.
    ''' </summary>
    Protected Sub gvAssets_RowCommand(ByVal sender As Object, ByVal e As GridViewCommandEventArgs) Handles gvAssets.RowCommand
        ' Any other command name is ignored. The comparison is case-insensitive.
        If Not String.Equals(e.CommandName, "EditRow", StringComparison.OrdinalIgnoreCase) Then
            Return
        End If

        Dim assetId As Integer
        ' A command argument that is not an integer is silently ignored.
        If Not Integer.TryParse(Convert.ToString(e.CommandArgument, CultureInfo.InvariantCulture), assetId) Then
            Return
        End If

        LoadAsset(assetId)
    End Sub

    ''' <summary>
    ''' Handles sender, e. Represents Btn Save Click.
    ''' </summary>
    Protected Sub btnSave_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnSave.Click
        Dim message As String = String.Empty
        ' The date and cost text is parsed leniently. Unreadable input reaches Save as no date or
        ' as 0 rather than raising a page error.
        Dim id As Integer = _service.Save(CurrentUser, New FixedAssetRegisterRecord With {
            .Id = CurrentAssetId,
            .AssetCode = txtAssetCode.Text,
            .Name = txtAssetName.Text,
            .PurchaseDate = ParseDate(txtPurchaseDate.Text),
            .Cost = ParseDecimal(txtCost.Text),
            .Remarks = txtRemarks.Text
        }, message)

        ' A non-positive id signals failure. The service's message is shown, and the typed values
        ' are left in place for correction.
        If id <= 0 Then
            lblFormMessage.Text = message
            lblFormMessage.CssClass = "status-message status-error"
            Return
        End If

        lblFormMessage.Text = "Asset saved successfully."
        lblFormMessage.CssClass = "status-message status-success"
        BindGrid()
        ' Reloading puts the saved id into the hidden field, so a second save updates this same
        ' record. It also reformats the fields.
        LoadAsset(id)
    End Sub

    ''' <summary>
    ''' Handles sender, e. Represents Btn Clear Click.
    ''' </summary>
    Protected Sub btnClear_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnClear.Click
        hidAssetId.Value = String.Empty
        txtAssetCode.Text = String.Empty
        txtAssetName.Text = String.Empty
        txtPurchaseDate.Text = String.Empty
        txtCost.Text = "0"
        txtRemarks.Text = String.Empty
        lblFormMessage.Text = String.Empty
    End Sub

    ''' <summary>
    ''' Handles sender, e. Represents Btn Delete Click.
    ''' </summary>
    Protected Sub btnDelete_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnDelete.Click
        If CurrentAssetId <= 0 Then
            lblFormMessage.Text = "Select an asset first."
            lblFormMessage.CssClass = "status-message status-error"
            Return
        End If

        _service.Delete(CurrentUser, CurrentAssetId)
        ' The clear handler is reused to reset the form, and its emptied message is then
        ' overwritten.
        btnClear_Click(sender, e)
        lblFormMessage.Text = "Asset deleted successfully."
        lblFormMessage.CssClass = "status-message status-success"
        BindGrid()
    End Sub

    ''' <summary>
    ''' Represents Bind Grid.
    ''' </summary>
    Private Sub BindGrid()
        gvAssets.DataSource = _service.GetAssets(CurrentUser)
        gvAssets.DataBind()
    End Sub

    ''' <summary>
    ''' Handles assetId. Represents Load Asset.
    ''' </summary>
    Private Sub LoadAsset(ByVal assetId As Integer)
        Dim row As FixedAssetRegisterRecord = _service.GetAsset(CurrentUser, assetId)
        ' If the id is unknown, the form keeps its current contents.
        If row Is Nothing Then
            Return
        End If

        hidAssetId.Value = row.Id.ToString(CultureInfo.InvariantCulture)
        txtAssetCode.Text = row.AssetCode
        txtAssetName.Text = row.Name
        txtPurchaseDate.Text = If(row.PurchaseDate.HasValue, row.PurchaseDate.Value.ToString("yyyy-MM-dd", CultureInfo.InvariantCulture), String.Empty)
        ' N2 with the invariant culture turns 1234.5 into "1,234.50". ParseDecimal accepts that
        ' thousands separator because it uses NumberStyles.Any.
        txtCost.Text = row.Cost.ToString("N2", CultureInfo.InvariantCulture)
        txtRemarks.Text = row.Remarks
    End Sub

    ''' <summary>
    ''' Handles value. Represents Parse Date.
    ''' </summary>
    Private Shared Function ParseDate(ByVal value As String) As Date?
        Dim parsedDate As Date
        ' The invariant culture reads back the yyyy-MM-dd text that LoadAsset writes.
        If Date.TryParse(value, CultureInfo.InvariantCulture, DateTimeStyles.None, parsedDate) Then
            Return parsedDate
        End If

        Return Nothing
    End Function

    ''' <summary>
    ''' Handles value. Represents Parse Decimal.
    ''' </summary>
    Private Shared Function ParseDecimal(ByVal value As String) As Decimal
        Dim parsedValue As Decimal
        If Decimal.TryParse(value, NumberStyles.Any, CultureInfo.InvariantCulture, parsedValue) Then
            Return parsedValue
        End If

        ' Input rejected by the invariant culture gets a second try in the server's current
        ' culture. Only if both attempts fail does the value become 0.
        If Decimal.TryParse(value, NumberStyles.Any, CultureInfo.CurrentCulture, parsedValue) Then
            Return parsedValue
        End If

        Return 0D
    End Function
End Class
