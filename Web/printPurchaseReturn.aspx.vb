Imports System.Globalization

Partial Public Class printPurchaseReturn
    Inherits AuthenticatedPage

    ''' <summary>
    ''' Each field has to match a server control ID in the markup so the code-behind can reach that
    ''' control.
    ''' </summary>
    Protected WithEvents lblSerialId As System.Web.UI.WebControls.Label
    Protected WithEvents lblInvoiceDate As System.Web.UI.WebControls.Label
    Protected WithEvents lblSupplier As System.Web.UI.WebControls.Label
    Protected WithEvents lblMobile As System.Web.UI.WebControls.Label
    Protected WithEvents lblSourceInvoice As System.Web.UI.WebControls.Label
    Protected WithEvents lblGrossTotal As System.Web.UI.WebControls.Label
    Protected WithEvents lblDiscountTotal As System.Web.UI.WebControls.Label
    Protected WithEvents lblGrandTotal As System.Web.UI.WebControls.Label
    Protected WithEvents gvPrintLines As System.Web.UI.WebControls.GridView
    Protected WithEvents form1 As System.Web.UI.HtmlControls.HtmlForm

    Private ReadOnly _service As New PurchaseReturnService()
    Private ReadOnly _branchSettingsService As New BranchSettingsService()

    ''' <summary>
    ''' Overrides the base page's permission list with only the purchase-return view key.
    ''' </summary>
    Protected Overrides ReadOnly Property RequiredPermissionKeys() As IEnumerable(Of String)
        Get
            Return New String() {"PURCHASE_RETURN_VIEW"}
        End Get
    End Property

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Everything is filled on the first request only, and postbacks return at once.
        If IsPostBack Then Return

        Dim returnId As Integer
        ' Starts as Nothing, so a missing, non-numeric, zero or negative Id falls into the same
        ' 404 branch as a return the service cannot find.
        Dim record As SalesReturnInvoiceRecord = Nothing
        ' Same scope as the purchase returns list that links here.
        If Integer.TryParse(Request.QueryString("Id"), returnId) AndAlso returnId > 0 Then
            record = _service.GetReturnInvoiceById(CurrentUser, returnId, _branchSettingsService.IsAdministrator(CurrentUser))
        End If
        If record Is Nothing Then
            Response.StatusCode = 404
            Response.Write("Purchase return not found.")
            Response.End()
            Return
        End If

        ' The return keeps no mobile number of its own; the supplier's is shown.
        Dim supplier = _service.GetSuppliers(CurrentUser).FirstOrDefault(Function(item) item.AccountId = record.AccountId)
        lblSerialId.Text = record.SerialId.ToString(CultureInfo.InvariantCulture)
        lblInvoiceDate.Text = record.EntryDate.ToString("dd-MMM-yyyy", CultureInfo.InvariantCulture)
        ' Supplier name and mobile are HTML-encoded before they become label text, while the
        ' serial and numbers are formatted with the invariant culture.
        lblSupplier.Text = Server.HtmlEncode(record.CustomerName)
        ' FirstOrDefault yields Nothing when no supplier has this AccountId, which leaves the
        ' mobile label empty.
        lblMobile.Text = If(supplier Is Nothing, String.Empty, Server.HtmlEncode(supplier.MobileNo))
        lblSourceInvoice.Text = record.SourceInvoiceSerialId.ToString(CultureInfo.InvariantCulture)
        ' Header totals are summed from the lines rather than read from a stored total. With no
        ' lines each shows 0.00, and N2 turns 98765.432 into 98,765.43.
        lblGrossTotal.Text = record.Lines.Sum(Function(item) item.GrossAmount).ToString("N2", CultureInfo.InvariantCulture)
        lblDiscountTotal.Text = record.Lines.Sum(Function(item) item.TotalDiscount).ToString("N2", CultureInfo.InvariantCulture)
        lblGrandTotal.Text = record.Lines.Sum(Function(item) item.Amount).ToString("N2", CultureInfo.InvariantCulture)

        ' Each line is projected into PrintLine so the expiry becomes MM/dd/yyyy text, or empty
        ' when there is no date. ToList runs the projection once before binding.
        gvPrintLines.DataSource = record.Lines.Select(Function(item) New PrintLine With {
            .ProductName = item.ProductName,
            .Barcode = item.Barcode,
            .BatchNo = item.BatchNo,
            .ExpiryText = If(item.ExpiryDate.HasValue, item.ExpiryDate.Value.ToString("MM/dd/yyyy", CultureInfo.InvariantCulture), String.Empty),
            .Qty = item.Qty,
            .Rate = item.Rate,
            .DiscountPerUnit = item.DiscountPerUnit,
            .Amount = item.Amount
        }).ToList()
        gvPrintLines.DataBind()
    End Sub

    ''' <summary>
    ''' Row shape for gvPrintLines. The grid reads these properties by name, so renaming one means
    ''' changing the grid's fields too.
    ''' </summary>
    Private NotInheritable Class PrintLine
        Public Property ProductName As String
        Public Property Barcode As String
        Public Property BatchNo As String
        Public Property ExpiryText As String
        Public Property Qty As Decimal
        Public Property Rate As Decimal
        Public Property DiscountPerUnit As Decimal
        Public Property Amount As Decimal
    End Class
End Class
