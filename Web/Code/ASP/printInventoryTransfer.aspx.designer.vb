Option Strict On
Option Explicit On

Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.HtmlControls
Imports System.Web.UI.WebControls

Namespace ASP
<System.Runtime.CompilerServices.CompilerGlobalScope>
Public Class printinventorytransfer_aspx
    Inherits Global.printInventoryTransfer
    Implements System.Web.SessionState.IRequiresSessionState

    Private Shared initialized As Boolean
    Private Shared fileDependencies As Object

    <DebuggerNonUserCode>
    Public Sub New()
        Me.AppRelativeVirtualPath = "~/printInventoryTransfer.aspx"
        If Not initialized Then
            Dim dependencies(1) As String
            dependencies(0) = "~/printInventoryTransfer.aspx"
            dependencies(1) = "~/printInventoryTransfer.aspx.vb"
            fileDependencies = Me.GetWrappedFileDependencies(dependencies)
            initialized = True
        End If
        Me.Server.ScriptTimeout = 30000000
    End Sub

    Protected Overrides ReadOnly Property SupportAutoEvents As Boolean
        Get
            Return False
        End Get
    End Property

    <DebuggerNonUserCode>
    Private Function BuildDocumentStart() As LiteralControl
        Dim literal As New LiteralControl(vbLf & "<!DOCTYPE html>" & vbLf & "<html xmlns=""http://www.w3.org/1999/xhtml"">" & vbLf)
        Return literal
    End Function

    <DebuggerNonUserCode>
    Private Function BuildCharsetMeta() As HtmlMeta
        Dim activator As IServiceProvider = HttpRuntime.WebObjectActivator
        Dim meta As HtmlMeta
        If activator IsNot Nothing Then
            meta = DirectCast(HttpRuntime.WebObjectActivator.GetService(GetType(HtmlMeta)), HtmlMeta)
        Else
            meta = New HtmlMeta()
        End If
        DirectCast(meta, IAttributeAccessor).SetAttribute("charset", "utf-8")
        Return meta
    End Function

    <DebuggerNonUserCode>
    Private Function BuildTitleText() As LiteralControl
        Dim literal As New LiteralControl("Inventory Transfer Print")
        Return literal
    End Function

    <DebuggerNonUserCode>
    Private Function BuildTitle() As HtmlTitle
        Dim activator As IServiceProvider = HttpRuntime.WebObjectActivator
        Dim title As HtmlTitle
        If activator IsNot Nothing Then
            title = DirectCast(HttpRuntime.WebObjectActivator.GetService(GetType(HtmlTitle)), HtmlTitle)
        Else
            title = New HtmlTitle()
        End If
        Dim text As LiteralControl = BuildTitleText()
        Dim parser As IParserAccessor = title
        parser.AddParsedSubObject(text)
        Return title
    End Function

    <DebuggerNonUserCode>
    Private Function BuildHead() As HtmlHead
        Dim head As New HtmlHead("head")
        Dim meta As HtmlMeta = BuildCharsetMeta()
        Dim title As HtmlTitle
        Dim parser As IParserAccessor = head
        parser.AddParsedSubObject(meta)
        title = BuildTitle()
        parser.AddParsedSubObject(title)
        head.SetRenderMethodDelegate(New RenderMethod(AddressOf RenderHead))
        Return head
    End Function

    Private Sub RenderHead(ByVal writer As HtmlTextWriter, ByVal parameterContainer As Control)
        parameterContainer.Controls(0).RenderControl(writer)
        parameterContainer.Controls(1).RenderControl(writer)
        writer.Write(vbLf & "    <link rel=""icon"" type=""image/x-icon"" href=""")
        writer.Write(Me.ResolveClientUrl("~/Content/fav.ico"))
        ' The resource's head style block is not written; only the link tag is closed.
        writer.Write(""" />" & vbLf)
    End Sub

    <DebuggerNonUserCode>
    Private Function BuildBodyStart() As LiteralControl
        Dim literal As New LiteralControl(vbLf & "<body>" & vbLf)
        Return literal
    End Function

    <DebuggerNonUserCode>
    Private Function BuildHeaderStart() As LiteralControl
        Dim literal As New LiteralControl(vbLf & "<div class=""print-shell"">" & vbLf & "    <div class=""print-header"">" & vbLf & "        <div>" & vbLf & "            <h1>Inventory Transfer</h1>" & vbLf & "            <div class=""print-meta"">" & vbLf & "                <div><strong>Transfer #</strong><span>")
        Return literal
    End Function

    <DebuggerNonUserCode>
    Private Function BuildLblSerialId() As Label
        Dim activator As IServiceProvider = HttpRuntime.WebObjectActivator
        Dim label As Label
        If activator IsNot Nothing Then
            label = DirectCast(HttpRuntime.WebObjectActivator.GetService(GetType(Label)), Label)
        Else
            label = New Label()
        End If
        lblSerialId = label
        label.ApplyStyleSheetSkin(Me)
        label.ID = "lblSerialId"
        Return label
    End Function

    <DebuggerNonUserCode>
    Private Function BuildDateCaption() As LiteralControl
        Dim literal As New LiteralControl("</span></div>" & vbLf & "                <div><strong>Date</strong><span>")
        Return literal
    End Function

    <DebuggerNonUserCode>
    Private Function BuildLblTransferDate() As Label
        Dim activator As IServiceProvider = HttpRuntime.WebObjectActivator
        Dim label As Label
        If activator IsNot Nothing Then
            label = DirectCast(HttpRuntime.WebObjectActivator.GetService(GetType(Label)), Label)
        Else
            label = New Label()
        End If
        lblTransferDate = label
        label.ApplyStyleSheetSkin(Me)
        label.ID = "lblTransferDate"
        Return label
    End Function

    <DebuggerNonUserCode>
    Private Function BuildFromBranchCaption() As LiteralControl
        Dim literal As New LiteralControl("</span></div>" & vbLf & "                <div><strong>From branch</strong><span>")
        Return literal
    End Function

    <DebuggerNonUserCode>
    Private Function BuildLblFromBranch() As Label
        Dim activator As IServiceProvider = HttpRuntime.WebObjectActivator
        Dim label As Label
        If activator IsNot Nothing Then
            label = DirectCast(HttpRuntime.WebObjectActivator.GetService(GetType(Label)), Label)
        Else
            label = New Label()
        End If
        lblFromBranch = label
        label.ApplyStyleSheetSkin(Me)
        label.ID = "lblFromBranch"
        Return label
    End Function

    <DebuggerNonUserCode>
    Private Function BuildToBranchCaption() As LiteralControl
        Dim literal As New LiteralControl("</span></div>" & vbLf & "                <div><strong>To branch</strong><span>")
        Return literal
    End Function

    <DebuggerNonUserCode>
    Private Function BuildLblToBranch() As Label
        Dim activator As IServiceProvider = HttpRuntime.WebObjectActivator
        Dim label As Label
        If activator IsNot Nothing Then
            label = DirectCast(HttpRuntime.WebObjectActivator.GetService(GetType(Label)), Label)
        Else
            label = New Label()
        End If
        lblToBranch = label
        label.ApplyStyleSheetSkin(Me)
        label.ID = "lblToBranch"
        Return label
    End Function

    <DebuggerNonUserCode>
    Private Function BuildRemarksCaption() As LiteralControl
        Dim literal As New LiteralControl("</span></div>" & vbLf & "                <div><strong>Remarks</strong><span>")
        Return literal
    End Function

    <DebuggerNonUserCode>
    Private Function BuildLblRemarks() As Label
        Dim activator As IServiceProvider = HttpRuntime.WebObjectActivator
        Dim label As Label
        If activator IsNot Nothing Then
            label = DirectCast(HttpRuntime.WebObjectActivator.GetService(GetType(Label)), Label)
        Else
            label = New Label()
        End If
        lblRemarks = label
        label.ApplyStyleSheetSkin(Me)
        label.ID = "lblRemarks"
        Return label
    End Function

    <DebuggerNonUserCode>
    Private Function BuildTotalCaption() As LiteralControl
        Dim literal As New LiteralControl("</span></div>" & vbLf & "            </div>" & vbLf & "        </div>" & vbLf & "        <div class=""print-totals"">" & vbLf & "            <div><strong>Total</strong><span>")
        Return literal
    End Function

    <DebuggerNonUserCode>
    Private Function BuildLblGrandTotal() As Label
        Dim activator As IServiceProvider = HttpRuntime.WebObjectActivator
        Dim label As Label
        If activator IsNot Nothing Then
            label = DirectCast(HttpRuntime.WebObjectActivator.GetService(GetType(Label)), Label)
        Else
            label = New Label()
        End If
        lblGrandTotal = label
        label.ApplyStyleSheetSkin(Me)
        label.ID = "lblGrandTotal"
        Return label
    End Function

    <DebuggerNonUserCode>
    Private Function BuildHeaderEnd() As LiteralControl
        Dim literal As New LiteralControl("</span></div>" & vbLf & "        </div>" & vbLf & "    </div>" & vbLf & "    ")
        Return literal
    End Function

    <DebuggerNonUserCode>
    Private Function BuildProductColumn() As BoundField
        Dim field As New BoundField()
        field.DataField = "ProductName"
        field.HeaderText = "Product"
        Return field
    End Function

    <DebuggerNonUserCode>
    Private Function BuildBarcodeColumn() As BoundField
        Dim field As New BoundField()
        field.DataField = "Barcode"
        field.HeaderText = "Barcode"
        Return field
    End Function

    <DebuggerNonUserCode>
    Private Function BuildBatchColumn() As BoundField
        Dim field As New BoundField()
        field.DataField = "BatchNo"
        field.HeaderText = "Batch"
        Return field
    End Function

    <DebuggerNonUserCode>
    Private Function BuildExpiryColumn() As BoundField
        Dim field As New BoundField()
        field.DataField = "ExpiryText"
        field.HeaderText = "Expiry"
        Return field
    End Function

    <DebuggerNonUserCode>
    Private Function BuildQtyColumn() As BoundField
        Dim field As New BoundField()
        field.DataField = "Qty"
        field.HeaderText = "Qty"
        field.DataFormatString = "{0:N2}"
        Return field
    End Function

    <DebuggerNonUserCode>
    Private Function BuildRateColumn() As BoundField
        Dim field As New BoundField()
        field.DataField = "Rate"
        field.HeaderText = "Rate"
        field.DataFormatString = "{0:N2}"
        Return field
    End Function

    <DebuggerNonUserCode>
    Private Function BuildAmountColumn() As BoundField
        Dim field As New BoundField()
        field.DataField = "Amount"
        field.HeaderText = "Amount"
        field.DataFormatString = "{0:N2}"
        Return field
    End Function

    <DebuggerNonUserCode>
    Private Sub BuildGridColumns(ByVal columns As DataControlFieldCollection)
        Dim productColumn As BoundField = BuildProductColumn()
        columns.Add(productColumn)
        Dim barcodeColumn As BoundField = BuildBarcodeColumn()
        columns.Add(barcodeColumn)
        Dim batchColumn As BoundField = BuildBatchColumn()
        columns.Add(batchColumn)
        Dim expiryColumn As BoundField = BuildExpiryColumn()
        columns.Add(expiryColumn)
        Dim qtyColumn As BoundField = BuildQtyColumn()
        columns.Add(qtyColumn)
        Dim rateColumn As BoundField = BuildRateColumn()
        columns.Add(rateColumn)
        Dim amountColumn As BoundField = BuildAmountColumn()
        columns.Add(amountColumn)
    End Sub

    <DebuggerNonUserCode>
    Private Function BuildGvPrintLines() As GridView
        Dim activator As IServiceProvider = HttpRuntime.WebObjectActivator
        Dim grid As GridView
        If activator IsNot Nothing Then
            grid = DirectCast(HttpRuntime.WebObjectActivator.GetService(GetType(GridView)), GridView)
        Else
            grid = New GridView()
        End If
        gvPrintLines = grid
        grid.ApplyStyleSheetSkin(Me)
        grid.ID = "gvPrintLines"
        grid.AutoGenerateColumns = False
        grid.GridLines = GridLines.None
        BuildGridColumns(grid.Columns)
        Return grid
    End Function

    <DebuggerNonUserCode>
    Private Function BuildFooter() As LiteralControl
        Dim literal As New LiteralControl(vbLf & "    <div class=""print-footer"">Powered by Pelnolia Solutions</div>" & vbLf & "    <div class=""print-actions"">" & vbLf & "        <button type=""button"" class=""secondary"" onclick=""window.history.back();"">Back</button>" & vbLf & "        <button type=""button"" class=""primary"" onclick=""window.print();"">Print</button>" & vbLf & "    </div>" & vbLf & "</div>" & vbLf)
        Return literal
    End Function

    <DebuggerNonUserCode>
    Private Function BuildForm1() As HtmlForm
        Dim activator As IServiceProvider = HttpRuntime.WebObjectActivator
        Dim form As HtmlForm
        If activator IsNot Nothing Then
            form = DirectCast(HttpRuntime.WebObjectActivator.GetService(GetType(HtmlForm)), HtmlForm)
        Else
            form = New HtmlForm()
        End If
        form1 = form
        form.ID = "form1"
        Dim headerStart As LiteralControl = BuildHeaderStart()
        Dim parser As IParserAccessor = form
        parser.AddParsedSubObject(headerStart)
        Dim serialIdLabel As Label = BuildLblSerialId()
        parser.AddParsedSubObject(serialIdLabel)
        Dim dateCaption As LiteralControl = BuildDateCaption()
        parser.AddParsedSubObject(dateCaption)
        Dim transferDateLabel As Label = BuildLblTransferDate()
        parser.AddParsedSubObject(transferDateLabel)
        Dim fromBranchCaption As LiteralControl = BuildFromBranchCaption()
        parser.AddParsedSubObject(fromBranchCaption)
        Dim fromBranchLabel As Label = BuildLblFromBranch()
        parser.AddParsedSubObject(fromBranchLabel)
        Dim toBranchCaption As LiteralControl = BuildToBranchCaption()
        parser.AddParsedSubObject(toBranchCaption)
        Dim toBranchLabel As Label = BuildLblToBranch()
        parser.AddParsedSubObject(toBranchLabel)
        Dim remarksCaption As LiteralControl = BuildRemarksCaption()
        parser.AddParsedSubObject(remarksCaption)
        Dim remarksLabel As Label = BuildLblRemarks()
        parser.AddParsedSubObject(remarksLabel)
        Dim totalCaption As LiteralControl = BuildTotalCaption()
        parser.AddParsedSubObject(totalCaption)
        Dim grandTotalLabel As Label = BuildLblGrandTotal()
        parser.AddParsedSubObject(grandTotalLabel)
        Dim headerEnd As LiteralControl = BuildHeaderEnd()
        parser.AddParsedSubObject(headerEnd)
        Dim grid As GridView = BuildGvPrintLines()
        parser.AddParsedSubObject(grid)
        Dim footer As LiteralControl = BuildFooter()
        parser.AddParsedSubObject(footer)
        Return form
    End Function

    <DebuggerNonUserCode>
    Private Function BuildDocumentEnd() As LiteralControl
        Dim literal As New LiteralControl(vbLf & "</body>" & vbLf & "</html>" & vbLf)
        Return literal
    End Function

    <DebuggerNonUserCode>
    Private Sub BuildControlTree(ByVal ctrl As printinventorytransfer_aspx)
        Me.InitializeCulture()
        Dim documentStart As LiteralControl = BuildDocumentStart()
        Dim parser As IParserAccessor = ctrl
        parser.AddParsedSubObject(documentStart)
        Dim head As HtmlHead = BuildHead()
        parser.AddParsedSubObject(head)
        Dim bodyStart As LiteralControl = BuildBodyStart()
        parser.AddParsedSubObject(bodyStart)
        Dim form As HtmlForm = BuildForm1()
        parser.AddParsedSubObject(form)
        Dim documentEnd As LiteralControl = BuildDocumentEnd()
        parser.AddParsedSubObject(documentEnd)
    End Sub

    <DebuggerNonUserCode>
    Protected Overrides Sub FrameworkInitialize()
        MyBase.FrameworkInitialize()
        BuildControlTree(Me)
        Me.AddWrappedFileDependencies(fileDependencies)
        Me.Request.ValidateInput()
    End Sub

    <DebuggerNonUserCode>
    Public Overrides Function GetTypeHashCode() As Integer
        Return 2058209085
    End Function

    <DebuggerNonUserCode>
    Public Overrides Sub ProcessRequest(ByVal context As HttpContext)
        MyBase.ProcessRequest(context)
    End Sub
End Class
End Namespace
