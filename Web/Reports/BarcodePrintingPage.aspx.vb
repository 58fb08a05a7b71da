Imports System.Globalization
Imports System.Web.UI
Imports System.Web.UI.WebControls

''' <summary>
''' Page where the user builds a label sheet: products are picked from a searchable list, each
''' addition is appended to a session-held list, and BindItems redraws both the summary grid and the
''' printable label grid from that list after every change.
''' </summary>
Public Class Reports_BarcodePrintingPage
    Inherits AuthenticatedPage

    ''' <summary>
    ''' Session slot holding the selected items, so the sheet survives postbacks for the whole
    ''' session.
    ''' </summary>
    Private Const SessionKey As String = "BarcodePrintItems"
    ''' <summary>
    ''' Column count used when the per-line box is empty, non-numeric or not positive.
    ''' </summary>
    Private Const DefaultPerLine As Integer = 4

    Private ReadOnly _service As New ReportingService()

    Protected WithEvents txtProductSearch As TextBox
    Protected WithEvents btnSearchProducts As Button
    Protected WithEvents ddlProduct As DropDownList
    Protected WithEvents txtQty As TextBox
    Protected WithEvents txtPerLine As TextBox
    Protected WithEvents btnAdd As Button
    Protected WithEvents btnPrint As Button
    Protected WithEvents btnExportPdf As Button
    Protected WithEvents lblMessage As Label
    Protected WithEvents gvBarcodeItems As GridView
    Protected WithEvents rptLabels As Repeater
    Protected WithEvents pnlBarcodeGrid As Panel

    Protected Overrides ReadOnly Property RequiredPermissionKeys As System.Collections.Generic.IEnumerable(Of String)
        Get
            Return {"REPORTS_VIEW"}
        End Get
    End Property

    ''' <summary>
    ''' The getter creates and stores an empty list on first read, so callers can Add or RemoveAt on
    ''' the returned list and the change is already in session without assigning it back.
    ''' </summary>
    Private Property SelectedItems As List(Of BarcodePrintItemRecord)
        Get
            Dim items As List(Of BarcodePrintItemRecord) = TryCast(Session(SessionKey), List(Of BarcodePrintItemRecord))
            If items Is Nothing Then
                items = New List(Of BarcodePrintItemRecord)()
                Session(SessionKey) = items
            End If

            Return items
        End Get
        Set(value As List(Of BarcodePrintItemRecord))
            Session(SessionKey) = value
        End Set
    End Property

    Protected Sub Page_Load(sender As Object, e As EventArgs) Handles Me.Load
        Title = "Barcode Printing"

        ' Postbacks skip the initial binding and rely on the controls' view state.
        If IsPostBack Then Return

        BindProducts(String.Empty)
        BindItems()
    End Sub

    Protected Sub btnSearchProducts_Click(sender As Object, e As EventArgs) Handles btnSearchProducts.Click
        BindProducts(txtProductSearch.Text)
        ShowMessage(String.Empty, False)
    End Sub

    Protected Sub btnAdd_Click(sender As Object, e As EventArgs) Handles btnAdd.Click
        Dim productId As Integer
        ' This also rejects the "0" placeholder that BindProducts inserts at the top of the list.
        If Not Integer.TryParse(ddlProduct.SelectedValue, productId) OrElse productId <= 0 Then
            ShowMessage("Select a product first.", True)
            Return
        End If

        Dim quantity As Integer
        If Not Integer.TryParse(txtQty.Text, quantity) OrElse quantity <= 0 Then
            ShowMessage("Enter a valid label quantity.", True)
            Return
        End If

        Dim item As BarcodePrintItemRecord = _service.GetBarcodeProductById(CurrentUser, productId)
        If item Is Nothing Then
            ShowMessage("Product was not found.", True)
            Return
        End If

        ' Adding the same product twice appends a second entry rather than merging the counts, so
        ' each appears as its own grid row.
        item.LabelCount = quantity
        item.BarcodeSvg = Code39BarcodeHelper.RenderSvg(item.Barcode)
        SelectedItems.Add(item)

        ' The product list is rebound with the current keyword; BindProducts restores the selected
        ' product if it is still in the results.
        txtQty.Text = "1"
        BindProducts(txtProductSearch.Text)
        BindItems()
        ShowMessage("Product added to barcode sheet.", False)
    End Sub

    Protected Sub gvBarcodeItems_RowCommand(sender As Object, e As GridViewCommandEventArgs) Handles gvBarcodeItems.RowCommand
        If Not String.Equals(e.CommandName, "RemoveRow", StringComparison.OrdinalIgnoreCase) Then
            Return
        End If

        Dim productId As Integer
        If Not Integer.TryParse(Convert.ToString(e.CommandArgument, CultureInfo.InvariantCulture), productId) Then
            Return
        End If

        ' The row index must point inside the list and carry the same product id before anything
        ' is removed, so a stale grid row leaves the list unchanged.
        Dim rowIndex As Integer = CType(CType(e.CommandSource, Control).NamingContainer, GridViewRow).RowIndex
        If rowIndex < SelectedItems.Count AndAlso SelectedItems(rowIndex).ProductId = productId Then
            SelectedItems.RemoveAt(rowIndex)
        End If
        BindItems()
        ShowMessage(String.Empty, False)
    End Sub

    Private Sub BindProducts(keyword As String)
        ' Captured before DataBind replaces the items, so the selection can be restored
        ' afterwards.
        Dim currentValue As String = ddlProduct.SelectedValue
        ddlProduct.DataSource = _service.GetBarcodeProducts(CurrentUser, If(keyword, String.Empty)).Select(Function(item) New LookupItemRecord() With {
            .Id = Convert.ToInt32(item.Value, CultureInfo.InvariantCulture),
            .Name = item.Label
        }).ToList()
        ddlProduct.DataTextField = "Name"
        ddlProduct.DataValueField = "Id"
        ddlProduct.DataBind()
        ' Inserted after DataBind so binding does not discard it; its value "0" is the one
        ' btnAdd_Click treats as no selection.
        ddlProduct.Items.Insert(0, New ListItem("Select product", "0"))

        If Not String.IsNullOrWhiteSpace(currentValue) AndAlso ddlProduct.Items.FindByValue(currentValue) IsNot Nothing Then
            ddlProduct.SelectedValue = currentValue
        End If
    End Sub

    Private Sub BindItems()
        gvBarcodeItems.DataSource = SelectedItems
        gvBarcodeItems.DataBind()

        ' Each entry is expanded into one single-count record per label, e.g. counts of 3 and 2
        ' give 5 repeater items.
        Dim labels As New List(Of BarcodePrintItemRecord)()
        For Each item In SelectedItems
            For labelNumber As Integer = 1 To item.LabelCount
                labels.Add(New BarcodePrintItemRecord() With {
                    .ProductId = item.ProductId,
                    .ProductName = item.ProductName,
                    .Barcode = item.Barcode,
                    .SalePrice = item.SalePrice,
                    .LabelCount = 1,
                    .BarcodeSvg = item.BarcodeSvg
                })
            Next
        Next

        rptLabels.DataSource = labels
        rptLabels.DataBind()

        Dim perLineCount As Integer = GetPerLineCount()
        ' For example, a per-line value of 3 gives "repeat(3, 220px)".
        pnlBarcodeGrid.Style("grid-template-columns") = "repeat(" & perLineCount.ToString(CultureInfo.InvariantCulture) & ", " & GetRecommendedLabelWidth(perLineCount).ToString(CultureInfo.InvariantCulture) & "px)"
        pnlBarcodeGrid.Style("justify-content") = "center"
    End Sub

    Private Function GetPerLineCount() As Integer
        Dim perLineCount As Integer
        If Integer.TryParse(txtPerLine.Text, perLineCount) AndAlso perLineCount > 0 Then
            Return perLineCount
        End If

        ' An invalid entry is written back as the default, so the box shows the value actually
        ' used.
        txtPerLine.Text = DefaultPerLine.ToString(CultureInfo.InvariantCulture)
        Return DefaultPerLine
    End Function

    Private Function GetRecommendedLabelWidth(perLine As Integer) As Integer
        ' Columns get narrower as the count rises; any count of 5 or more uses 180.
        Select Case perLine
            Case 1
                Return 260
            Case 2
                Return 240
            Case 3
                Return 220
            Case 4
                Return 200
            Case Else
                Return 180
        End Select
    End Function

    Private Sub ShowMessage(message As String, isError As Boolean)
        lblMessage.Text = message
        ' An empty or blank message keeps only the base class, so no success or error styling
        ' shows.
        lblMessage.CssClass = If(String.IsNullOrWhiteSpace(message), "status-message", If(isError, "status-message status-error", "status-message status-success"))
    End Sub
End Class
