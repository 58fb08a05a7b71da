' Builds the control tree and fixed markup for a printable purchase-return page, whose data is
' filled in by the inherited base class. FrameworkInitialize calls BuildControlTree, which adds
' the doctype, a head, the body start, a form and the closing tags, in that order. The form
' interleaves literal HTML fragments with eight labels and a grid. Each builder stores its control
' in an inherited field so the base class can set text and bind rows. Head output is taken over by
' RenderHead, which writes the meta and title children followed by raw favicon and stylesheet
' markup. The file-dependency list lives in shared fields and is built only by the first instance
' constructed.
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.HtmlControls
Imports System.Web.UI.WebControls

Namespace ASP
    <System.Runtime.CompilerServices.CompilerGlobalScope>
    Public Class printpurchasereturn_aspx
        Inherits Global.printPurchaseReturn
        Implements System.Web.SessionState.IRequiresSessionState

        ''' <summary>
        ''' The constant starts with a quote and "/&gt;" because RenderHead writes it directly after
        ''' the favicon URL. Those characters close the href attribute and the link tag, so this
        ''' text is valid only in that position. The rest is the page stylesheet: a centred shell at
        ''' most 900px wide and a flex header. Below 768px wide, the summary grid collapses to one
        ''' column and the action buttons stack vertically.
        ''' </summary>
        Private Const HeadStyleMarkup As String = """ />
    <style>
        body {
            font-family: Arial, sans-serif;
            color: #212529;
            margin: 0;
        }

        .print-shell {
            max-width: 900px;
            margin: 0 auto;
            padding: 30px 24px 60px;
        }

        .print-header {
            display: flex;
            justify-content: space-between;
            align-items: flex-start;
            border-bottom: 2px solid #edeff2;
            padding-bottom: 16px;
            margin-bottom: 24px;
        }

        .print-header h1 {
            font-size: 26px;
            margin: 0 0 6px;
        }

        .print-meta {
            display: grid;
            gap: 6px;
            font-size: 14px;
        }

        .print-meta span {
            display: inline-block;
            min-width: 180px;
        }

        .print-summary {
            display: grid;
            grid-template-columns: 2fr 1fr;
            gap: 20px;
        }

        .print-card {
            border: 1px solid #dfe3ea;
            border-radius: 12px;
            padding: 16px;
            background: #fff;
        }

        .print-card h2 {
            margin: 0 0 12px;
            font-size: 16px;
        }

        .print-lines {
            margin-top: 24px;
        }

        .print-totals {
            display: grid;
            gap: 6px;
            font-size: 14px;
        }

        .print-totals span.total-line {
            font-weight: 600;
        }

        .print-actions {
            margin: 24px 0 0;
            display: flex;
            gap: 12px;
        }

        .print-actions button {
            padding: 10px 18px;
            font-size: 15px;
            border: 0;
            border-radius: 6px;
            cursor: pointer;
        }

        .print-actions .primary {
            background: #0d6efd;
            color: #fff;
        }

        .print-actions .secondary {
            background: #f8f9fa;
            color: #212529;
        }

        .print-lines table {
            font-size: 11px;
            width: 100%;
            border-collapse: collapse;
        }

        .print-lines th,
        .print-lines td {
            padding: 6px;
            border-bottom: 1px solid #ddd;
        }

        .print-lines th {
            text-align: left;
        }

        @media (max-width: 768px) {
            .print-summary {
                grid-template-columns: 1fr;
            }

            .print-actions {
                flex-direction: column;
            }
        }

        .print-footer {
            position: fixed;
            bottom: 16px;
            left: 0;
            right: 0;
            text-align: center;
            font-size: 11px;
            color: #666;
        }
    </style>
"

        ''' <summary>
        ''' Shared by every instance of this page type; it is set to True once the dependency list
        ''' below exists, so later constructors skip rebuilding it.
        ''' </summary>
        Private Shared s_initialized As Boolean
        ''' <summary>
        ''' Wrapped list holding the page and code-behind virtual paths. It is built once in the
        ''' constructor and passed to AddWrappedFileDependencies during every FrameworkInitialize.
        ''' </summary>
        Private Shared s_fileDependencies As Object

        <DebuggerNonUserCode>
        Public Sub New()
            Me.AppRelativeVirtualPath = "~/printPurchaseReturn.aspx"
            If Not s_initialized Then
                ' Declaring an upper bound of 1 gives exactly two slots, indexes 0 and 1, which
                ' are filled on the next two lines.
                Dim dependencies(1) As String
                dependencies(0) = "~/printPurchaseReturn.aspx"
                dependencies(1) = "~/printPurchaseReturn.aspx.vb"
                s_fileDependencies = GetWrappedFileDependencies(dependencies)
                s_initialized = True
            End If
            Server.ScriptTimeout = 30000000
        End Sub

        ''' <summary>
        ''' Returning False turns off wiring of page event handlers by method name, so handlers in
        ''' the base class run only if they are attached explicitly.
        ''' </summary>
        Protected Overrides ReadOnly Property SupportAutoEvents As Boolean
            Get
                Return False
            End Get
        End Property

        <DebuggerNonUserCode>
        Private Function BuildDocTypeLiteral() As LiteralControl
            Return New LiteralControl(vbLf & "<!DOCTYPE html>" & vbLf & "<html xmlns=""http://www.w3.org/1999/xhtml"">" & vbLf)
        End Function

        <DebuggerNonUserCode>
        Private Function BuildMeta() As HtmlMeta
            Dim meta As HtmlMeta
            ' If an activator is registered with the runtime, it supplies the control instance;
            ' otherwise a plain new control is created. Every builder below follows the same
            ' pattern.
            If HttpRuntime.WebObjectActivator IsNot Nothing Then
                meta = CType(HttpRuntime.WebObjectActivator.GetService(GetType(HtmlMeta)), HtmlMeta)
            Else
                meta = New HtmlMeta()
            End If
            ' Set through IAttributeAccessor so the value renders as a raw charset attribute on
            ' the meta tag.
            CType(meta, IAttributeAccessor).SetAttribute("charset", "utf-8")
            Return meta
        End Function

        <DebuggerNonUserCode>
        Private Function BuildTitleText() As LiteralControl
            Return New LiteralControl("Purchase Return Print")
        End Function

        <DebuggerNonUserCode>
        Private Function BuildTitle() As HtmlTitle
            Dim title As HtmlTitle
            If HttpRuntime.WebObjectActivator IsNot Nothing Then
                title = CType(HttpRuntime.WebObjectActivator.GetService(GetType(HtmlTitle)), HtmlTitle)
            Else
                title = New HtmlTitle()
            End If
            Dim titleText As LiteralControl = BuildTitleText()
            Dim parser As IParserAccessor = title
            ' The title text becomes the title's only child control, and that child is what
            ' RenderHead's second call renders.
            parser.AddParsedSubObject(titleText)
            Return title
        End Function

        <DebuggerNonUserCode>
        Private Function BuildHead() As HtmlHead
            Dim head As New HtmlHead("head")
            Dim meta As HtmlMeta = BuildMeta()
            Dim title As HtmlTitle
            Dim parser As IParserAccessor = head
            ' The order is fixed: meta is added first and title second, because RenderHead renders
            ' Controls(0) and Controls(1) by index. Swapping these calls swaps their output order.
            parser.AddParsedSubObject(meta)
            title = BuildTitle()
            parser.AddParsedSubObject(title)
            ' With this delegate set, the head's content is whatever RenderHead writes. Only the
            ' first two children are emitted, so any child added to the head later is not written
            ' by it.
            head.SetRenderMethodDelegate(AddressOf RenderHead)
            Return head
        End Function

        ''' <summary>
        ''' Renders the meta and title children, then opens a link tag ending in href=". For a
        ''' request to /printPurchaseReturn.aspx in an application at the site root,
        ''' ResolveClientUrl gives "Content/fav.ico". HeadStyleMarkup must follow at once to close
        ''' the attribute and the tag.
        ''' </summary>
        Private Sub RenderHead(writer As HtmlTextWriter, container As Control)
            container.Controls(0).RenderControl(writer)
            container.Controls(1).RenderControl(writer)
            writer.Write(vbLf & "    <link rel=""icon"" type=""image/x-icon"" href=""")
            writer.Write(Me.ResolveClientUrl("~/Content/fav.ico"))
            writer.Write(HeadStyleMarkup)
        End Sub

        <DebuggerNonUserCode>
        Private Function BuildBodyStartLiteral() As LiteralControl
            Return New LiteralControl(vbLf & "<body>" & vbLf)
        End Function

        <DebuggerNonUserCode>
        Private Function BuildShellStartLiteral() As LiteralControl
            ' Opens print-shell, print-header, an unnamed wrapper div, print-meta, and the first
            ' row's span, and leaves all of them open. The serial label renders inside that span,
            ' and each caption literal after it closes the current span and row.
            Return New LiteralControl(vbLf & "<div class=""print-shell"">" & vbLf &
                "    <div class=""print-header"">" & vbLf &
                "        <div>" & vbLf &
                "            <h1>Purchase Return</h1>" & vbLf &
                "            <div class=""print-meta"">" & vbLf &
                "                <div><strong>Return #</strong><span>")
        End Function

        <DebuggerNonUserCode>
        Private Function BuildSerialIdLabel() As Label
            Dim lbl As Label
            If HttpRuntime.WebObjectActivator IsNot Nothing Then
                lbl = CType(HttpRuntime.WebObjectActivator.GetService(GetType(Label)), Label)
            Else
                lbl = New Label()
            End If
            ' Assigned to the inherited field so base-class code can set the label text. The ID is
            ' given only after the stylesheet skin is applied.
            lblSerialId = lbl
            lbl.ApplyStyleSheetSkin(Me)
            lbl.ID = "lblSerialId"
            Return lbl
        End Function

        <DebuggerNonUserCode>
        Private Function BuildDateCaptionLiteral() As LiteralControl
            ' Closes the span around the serial label and its row, then opens the Date row and its
            ' span for the date label.
            Return New LiteralControl("</span></div>" & vbLf & "                <div><strong>Date</strong><span>")
        End Function

        <DebuggerNonUserCode>
        Private Function BuildInvoiceDateLabel() As Label
            Dim lbl As Label
            If HttpRuntime.WebObjectActivator IsNot Nothing Then
                lbl = CType(HttpRuntime.WebObjectActivator.GetService(GetType(Label)), Label)
            Else
                lbl = New Label()
            End If
            lblInvoiceDate = lbl
            lbl.ApplyStyleSheetSkin(Me)
            lbl.ID = "lblInvoiceDate"
            Return lbl
        End Function

        <DebuggerNonUserCode>
        Private Function BuildSupplierCaptionLiteral() As LiteralControl
            Return New LiteralControl("</span></div>" & vbLf & "                <div><strong>Supplier</strong><span>")
        End Function

        <DebuggerNonUserCode>
        Private Function BuildSupplierLabel() As Label
            Dim lbl As Label
            If HttpRuntime.WebObjectActivator IsNot Nothing Then
                lbl = CType(HttpRuntime.WebObjectActivator.GetService(GetType(Label)), Label)
            Else
                lbl = New Label()
            End If
            lblSupplier = lbl
            lbl.ApplyStyleSheetSkin(Me)
            lbl.ID = "lblSupplier"
            Return lbl
        End Function

        <DebuggerNonUserCode>
        Private Function BuildMobileCaptionLiteral() As LiteralControl
            Return New LiteralControl("</span></div>" & vbLf & "                <div><strong>Mobile</strong><span>")
        End Function

        <DebuggerNonUserCode>
        Private Function BuildMobileLabel() As Label
            Dim lbl As Label
            If HttpRuntime.WebObjectActivator IsNot Nothing Then
                lbl = CType(HttpRuntime.WebObjectActivator.GetService(GetType(Label)), Label)
            Else
                lbl = New Label()
            End If
            lblMobile = lbl
            lbl.ApplyStyleSheetSkin(Me)
            lbl.ID = "lblMobile"
            Return lbl
        End Function

        <DebuggerNonUserCode>
        Private Function BuildSourceCaptionLiteral() As LiteralControl
            ' Closes the Mobile row and opens the last meta row; the source-invoice label fills
            ' its span.
            Return New LiteralControl("</span></div>" & vbLf & "                <div><strong>Source purchase</strong><span>")
        End Function

        <DebuggerNonUserCode>
        Private Function BuildSourceInvoiceLabel() As Label
            Dim lbl As Label
            If HttpRuntime.WebObjectActivator IsNot Nothing Then
                lbl = CType(HttpRuntime.WebObjectActivator.GetService(GetType(Label)), Label)
            Else
                lbl = New Label()
            End If
            lblSourceInvoice = lbl
            lbl.ApplyStyleSheetSkin(Me)
            lbl.ID = "lblSourceInvoice"
            Return lbl
        End Function

        <DebuggerNonUserCode>
        Private Function BuildGrossCaptionLiteral() As LiteralControl
            ' Closes the last meta row, print-meta and the wrapper div, then opens print-totals
            ' inside print-header. The header's space-between flex layout then places the totals
            ' on the right, opposite the meta block.
            Return New LiteralControl("</span></div>" & vbLf &
                "            </div>" & vbLf &
                "        </div>" & vbLf &
                "        <div class=""print-totals"">" & vbLf &
                "            <div><strong>Gross</strong><span>")
        End Function

        <DebuggerNonUserCode>
        Private Function BuildGrossTotalLabel() As Label
            Dim lbl As Label
            If HttpRuntime.WebObjectActivator IsNot Nothing Then
                lbl = CType(HttpRuntime.WebObjectActivator.GetService(GetType(Label)), Label)
            Else
                lbl = New Label()
            End If
            lblGrossTotal = lbl
            lbl.ApplyStyleSheetSkin(Me)
            lbl.ID = "lblGrossTotal"
            Return lbl
        End Function

        <DebuggerNonUserCode>
        Private Function BuildDiscountCaptionLiteral() As LiteralControl
            Return New LiteralControl("</span></div>" & vbLf & "            <div><strong>Discount</strong><span>")
        End Function

        <DebuggerNonUserCode>
        Private Function BuildDiscountTotalLabel() As Label
            Dim lbl As Label
            If HttpRuntime.WebObjectActivator IsNot Nothing Then
                lbl = CType(HttpRuntime.WebObjectActivator.GetService(GetType(Label)), Label)
            Else
                lbl = New Label()
            End If
            lblDiscountTotal = lbl
            lbl.ApplyStyleSheetSkin(Me)
            lbl.ID = "lblDiscountTotal"
            Return lbl
        End Function

        <DebuggerNonUserCode>
        Private Function BuildTotalCaptionLiteral() As LiteralControl
            ' Closes the Discount row and opens the Total Return row for the grand-total label.
            Return New LiteralControl("</span></div>" & vbLf & "            <div><strong>Total Return</strong><span>")
        End Function

        <DebuggerNonUserCode>
        Private Function BuildGrandTotalLabel() As Label
            Dim lbl As Label
            If HttpRuntime.WebObjectActivator IsNot Nothing Then
                lbl = CType(HttpRuntime.WebObjectActivator.GetService(GetType(Label)), Label)
            Else
                lbl = New Label()
            End If
            lblGrandTotal = lbl
            lbl.ApplyStyleSheetSkin(Me)
            lbl.ID = "lblGrandTotal"
            Return lbl
        End Function

        <DebuggerNonUserCode>
        Private Function BuildHeaderEndLiteral() As LiteralControl
            ' Closes the Total Return row, print-totals and print-header. print-shell stays open
            ' until BuildShellEndLiteral closes it after the grid and the buttons.
            Return New LiteralControl("</span></div>" & vbLf & "        </div>" & vbLf & "    </div>" & vbLf & "    ")
        End Function

        <DebuggerNonUserCode>
        Private Function BuildProductField() As BoundField
            Dim field As New BoundField()
            ' The bound row source must expose a field with this exact name, and likewise for each
            ' field builder below.
            field.DataField = "ProductName"
            field.HeaderText = "Product"
            Return field
        End Function

        <DebuggerNonUserCode>
        Private Function BuildBarcodeField() As BoundField
            Dim field As New BoundField()
            field.DataField = "Barcode"
            field.HeaderText = "Barcode"
            Return field
        End Function

        <DebuggerNonUserCode>
        Private Function BuildBatchField() As BoundField
            Dim field As New BoundField()
            field.DataField = "BatchNo"
            field.HeaderText = "Batch"
            Return field
        End Function

        <DebuggerNonUserCode>
        Private Function BuildExpiryField() As BoundField
            Dim field As New BoundField()
            ' Binds a field named ExpiryText rather than a date, so the column shows that value as
            ' supplied, with no format string applied here.
            field.DataField = "ExpiryText"
            field.HeaderText = "Expiry"
            Return field
        End Function

        <DebuggerNonUserCode>
        Private Function BuildQtyField() As BoundField
            Dim field As New BoundField()
            field.DataField = "Qty"
            field.HeaderText = "Qty"
            ' N2 gives two decimals with group separators from the current culture; for example
            ' 1234.5 shows as "1,234.50" and 3 as "3.00" under en-US.
            field.DataFormatString = "{0:N2}"
            Return field
        End Function

        <DebuggerNonUserCode>
        Private Function BuildRateField() As BoundField
            Dim field As New BoundField()
            field.DataField = "Rate"
            field.HeaderText = "Rate"
            field.DataFormatString = "{0:N2}"
            Return field
        End Function

        <DebuggerNonUserCode>
        Private Function BuildDiscountField() As BoundField
            Dim field As New BoundField()
            field.DataField = "DiscountPerUnit"
            field.HeaderText = "Discount"
            field.DataFormatString = "{0:N2}"
            Return field
        End Function

        <DebuggerNonUserCode>
        Private Function BuildAmountField() As BoundField
            Dim field As New BoundField()
            field.DataField = "Amount"
            field.HeaderText = "Amount"
            field.DataFormatString = "{0:N2}"
            Return field
        End Function

        <DebuggerNonUserCode>
        Private Sub BuildPrintLineColumns(columns As DataControlFieldCollection)
            ' The order of these Add calls is the left-to-right column order: Product, Barcode,
            ' Batch, Expiry, Qty, Rate, Discount, Amount.
            columns.Add(BuildProductField())
            columns.Add(BuildBarcodeField())
            columns.Add(BuildBatchField())
            columns.Add(BuildExpiryField())
            columns.Add(BuildQtyField())
            columns.Add(BuildRateField())
            columns.Add(BuildDiscountField())
            columns.Add(BuildAmountField())
        End Sub

        <DebuggerNonUserCode>
        Private Function BuildPrintLinesGrid() As GridView
            Dim grid As GridView
            If HttpRuntime.WebObjectActivator IsNot Nothing Then
                grid = CType(HttpRuntime.WebObjectActivator.GetService(GetType(GridView)), GridView)
            Else
                grid = New GridView()
            End If
            gvPrintLines = grid
            grid.ApplyStyleSheetSkin(Me)
            grid.ID = "gvPrintLines"
            ' With auto-generation off, only the eight columns added below appear; any other
            ' fields in the bound data are not shown.
            grid.AutoGenerateColumns = False
            ' No cell borders are drawn by the grid itself.
            grid.GridLines = GridLines.None
            BuildPrintLineColumns(grid.Columns)
            Return grid
        End Function

        <DebuggerNonUserCode>
        Private Function BuildShellEndLiteral() As LiteralControl
            ' The footer is fixed to the bottom of the viewport. Both buttons are type="button",
            ' so clicking them never posts the form: Back steps back in browser history, and Print
            ' opens the browser's print dialog.
            Return New LiteralControl(vbLf & "    <div class=""print-footer"">Powered by Pelnolia Solutions</div>" & vbLf &
                "    <div class=""print-actions"">" & vbLf &
                "        <button type=""button"" class=""secondary"" onclick=""window.history.back();"">Back</button>" & vbLf &
                "        <button type=""button"" class=""primary"" onclick=""window.print();"">Print</button>" & vbLf &
                "    </div>" & vbLf &
                "</div>" & vbLf)
        End Function

        <DebuggerNonUserCode>
        Private Function BuildForm1() As HtmlForm
            Dim form As HtmlForm
            If HttpRuntime.WebObjectActivator IsNot Nothing Then
                form = CType(HttpRuntime.WebObjectActivator.GetService(GetType(HtmlForm)), HtmlForm)
            Else
                form = New HtmlForm()
            End If
            ' Assigned to the inherited form field before its children are added.
            form1 = form
            form.ID = "form1"
            Dim parser As IParserAccessor = form
            ' Child order here is output order. Each literal closes tags opened by the fragment
            ' before it, so moving a label or literal breaks the nesting of the rendered HTML.
            parser.AddParsedSubObject(BuildShellStartLiteral())
            parser.AddParsedSubObject(BuildSerialIdLabel())
            parser.AddParsedSubObject(BuildDateCaptionLiteral())
            parser.AddParsedSubObject(BuildInvoiceDateLabel())
            parser.AddParsedSubObject(BuildSupplierCaptionLiteral())
            parser.AddParsedSubObject(BuildSupplierLabel())
            parser.AddParsedSubObject(BuildMobileCaptionLiteral())
            parser.AddParsedSubObject(BuildMobileLabel())
            parser.AddParsedSubObject(BuildSourceCaptionLiteral())
            parser.AddParsedSubObject(BuildSourceInvoiceLabel())
            parser.AddParsedSubObject(BuildGrossCaptionLiteral())
            parser.AddParsedSubObject(BuildGrossTotalLabel())
            parser.AddParsedSubObject(BuildDiscountCaptionLiteral())
            parser.AddParsedSubObject(BuildDiscountTotalLabel())
            parser.AddParsedSubObject(BuildTotalCaptionLiteral())
            parser.AddParsedSubObject(BuildGrandTotalLabel())
            parser.AddParsedSubObject(BuildHeaderEndLiteral())
            parser.AddParsedSubObject(BuildPrintLinesGrid())
            parser.AddParsedSubObject(BuildShellEndLiteral())
            Return form
        End Function

        <DebuggerNonUserCode>
        Private Function BuildDocumentEndLiteral() As LiteralControl
            ' Closes the body opened by BuildBodyStartLiteral and the html element opened by
            ' BuildDocTypeLiteral.
            Return New LiteralControl(vbLf & "</body>" & vbLf & "</html>" & vbLf)
        End Function

        <DebuggerNonUserCode>
        Private Sub BuildControlTree(page As printpurchasereturn_aspx)
            ' InitializeCulture runs before any control is added, so a culture the base class sets
            ' there applies to this request, including the separators in the N2 columns.
            InitializeCulture()
            Dim parser As IParserAccessor = page
            ' Top-level order: doctype and html start, head, body start, form, then the closing
            ' tags.
            parser.AddParsedSubObject(BuildDocTypeLiteral())
            parser.AddParsedSubObject(BuildHead())
            parser.AddParsedSubObject(BuildBodyStartLiteral())
            parser.AddParsedSubObject(BuildForm1())
            parser.AddParsedSubObject(BuildDocumentEndLiteral())
        End Sub

        <DebuggerNonUserCode>
        Protected Overrides Sub FrameworkInitialize()
            ' The base initialisation runs first, so the page is set up before its children are
            ' built.
            MyBase.FrameworkInitialize()
            BuildControlTree(Me)
            ' Adds the two files in the shared list as dependencies of this response, so a cached
            ' copy of the output is tied to them.
            AddWrappedFileDependencies(s_fileDependencies)
            ' Marks the request's collections for validation, so suspicious form, query string or
            ' cookie input raises an exception when it is first read rather than at this point.
            Request.ValidateInput()
        End Sub

        <DebuggerNonUserCode>
        Public Overrides Function GetTypeHashCode() As Integer
            Return 195295815
        End Function

        <DebuggerNonUserCode>
        Public Overrides Sub ProcessRequest(context As HttpContext)
            ' Adds nothing of its own; the whole request lifecycle runs in the base class.
            MyBase.ProcessRequest(context)
        End Sub
    End Class
End Namespace
