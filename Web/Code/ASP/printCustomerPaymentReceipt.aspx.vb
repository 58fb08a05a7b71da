' Builds the control tree for a printable customer payment receipt page. The tree has fixed HTML
' markup with embedded print styles, seven labels for the receipt fields and three hidden send
' links for email, SMS and WhatsApp. FrameworkInitialize drives the construction by calling
' BuildControlTree, which adds markup and controls to the page in document order. BuildHead and
' BuildForm supply the head and form subtrees. Each control is stored in a field declared in the
' inherited base class, so that class's code can set label text and link visibility once the tree
' exists.
Imports System.Web.UI
Imports System.Web.UI.HtmlControls
Imports System.Web.UI.WebControls

Namespace ASP
    Public Class printcustomerpaymentreceipt_aspx
        Inherits Global.printCustomerPaymentReceipt
        Implements System.Web.SessionState.IRequiresSessionState

        Public Sub New()
            ' The page resolves relative URLs against this app-relative path, so it must match
            ' where the page is served.
            Me.AppRelativeVirtualPath = "~/printCustomerPaymentReceipt.aspx"
        End Sub

        Protected Overrides ReadOnly Property SupportAutoEvents As Boolean
            Get
                ' Returning False turns off automatic wiring of handlers by method name, such as
                ' Page_Load, so only handlers attached explicitly will run.
                Return False
            End Get
        End Property

        Protected Overrides Sub FrameworkInitialize()
            ' The base initialization runs first, then the tree is built, then request validation
            ' is switched on. With validation on, reading form, query string or cookie values that
            ' contain markup-like input throws an exception.
            MyBase.FrameworkInitialize()
            BuildControlTree(Me)
            Request.ValidateInput()
        End Sub

        Private Shared Sub AddChild(parent As Control, child As Object)
            ' AddParsedSubObject appends the child to the parent's Controls collection, so the
            ' order of AddChild calls is the order in which the markup renders.
            Dim accessor As IParserAccessor = CType(parent, IParserAccessor)
            accessor.AddParsedSubObject(child)
        End Sub

        Private Shared Function BuildLiteral(text As String) As LiteralControl
            Return New LiteralControl(text)
        End Function

        Private Function BuildLabel(id As String) As Label
            Dim label As New Label()
            ' The page's stylesheet theme skin is applied before any properties are set, so
            ' assignments made afterwards override skin values.
            label.ApplyStyleSheetSkin(Me)
            label.ID = id
            Return label
        End Function

        Private Function BuildHyperLink(id As String, cssClass As String, text As String) As HyperLink
            Dim link As New HyperLink()
            link.ApplyStyleSheetSkin(Me)
            link.ID = id
            link.CssClass = cssClass
            ' The link starts hidden and renders nothing until other code sets Visible to True.
            ' The literal added next becomes the link's visible text.
            link.Visible = False
            AddChild(link, BuildLiteral(text))
            Return link
        End Function

        Private Function BuildHead() As HtmlHead
            Dim head As New HtmlHead("head")

            Dim meta As New HtmlMeta()
            ' The charset attribute is set through IAttributeAccessor because HtmlMeta exposes no
            ' property for it.
            CType(meta, IAttributeAccessor).SetAttribute("charset", "utf-8")
            AddChild(head, meta)

            Dim title As New HtmlTitle()
            AddChild(title, BuildLiteral("Customer Payment Receipt Print"))
            AddChild(head, title)

            ' The @media print rule hides .print-actions and removes the shell's border and
            ' padding, so the printout shows only the receipt content.
            AddChild(head, BuildLiteral(vbLf &
                "    <style>" & vbLf &
                "        body { margin: 0; padding: 24px; font-family: ""Segoe UI"", Tahoma, sans-serif; color: #1b232c; background: #f4f0e8; }" & vbLf &
                "        .print-shell { max-width: 860px; margin: 0 auto; background: #fff; border: 1px solid #d8d0c2; border-radius: 20px; padding: 28px; }" & vbLf &
                "        .print-header { display: flex; justify-content: space-between; gap: 24px; margin-bottom: 24px; }" & vbLf &
                "        .print-header h1 { margin: 0 0 6px; font-size: 2rem; }" & vbLf &
                "        .print-meta, .print-totals { display: grid; gap: 8px; }" & vbLf &
                "        .print-meta div, .print-totals div { display: flex; gap: 12px; justify-content: space-between; border-bottom: 1px solid #ece4d7; padding-bottom: 6px; }" & vbLf &
                "        .print-actions { display: flex; gap: 12px; justify-content: flex-end; margin-top: 24px; }" & vbLf &
                "        .print-actions button { border: none; border-radius: 999px; padding: 10px 18px; cursor: pointer; font-weight: 700; }" & vbLf &
                "        .print-actions a { display: inline-flex; align-items: center; justify-content: center; border: none; border-radius: 999px; padding: 10px 18px; cursor: pointer; font-weight: 700; text-decoration: none; }" & vbLf &
                "        .print-actions .primary { background: #0d5c63; color: #fff; }" & vbLf &
                "        .print-actions .email { background: #2563eb; color: #fff; }" & vbLf &
                "        .print-actions .sms { background: #7c3aed; color: #fff; }" & vbLf &
                "        .print-actions .whatsapp { background: #25d366; color: #fff; }" & vbLf &
                "        .print-actions .secondary { background: #ece4d7; color: #1b232c; }" & vbLf &
                "        @media print { body { background: #fff; padding: 0; } .print-shell { border: none; border-radius: 0; padding: 0; } .print-actions { display: none; } }" & vbLf &
                "    </style>" & vbLf))

            Return head
        End Function

        Private Function BuildForm() As HtmlForm
            Dim form As New HtmlForm()
            ' The form is stored in the inherited field before its ID is set, so code in the base
            ' class can reach the same instance.
            form1 = form
            form.ID = "form1"

            ' Each literal ends by opening a span, and the next literal begins by closing it. For
            ' example, lblSerialId sits between "<span>" and "</span></div>", so removing or
            ' reordering a label call breaks this pairing.
            AddChild(form, BuildLiteral(vbLf &
                "<div class=""print-shell"">" & vbLf &
                "    <div class=""print-header"">" & vbLf &
                "        <div>" & vbLf &
                "            <h1>Customer Payment Receipt</h1>" & vbLf &
                "            <div class=""print-meta"">" & vbLf &
                "                <div><strong>Receipt #</strong><span>"))

            lblSerialId = BuildLabel("lblSerialId")
            AddChild(form, lblSerialId)
            AddChild(form, BuildLiteral("</span></div>" & vbLf & "                <div><strong>Date</strong><span>"))

            lblVoucherDate = BuildLabel("lblVoucherDate")
            AddChild(form, lblVoucherDate)
            AddChild(form, BuildLiteral("</span></div>" & vbLf & "                <div><strong>Customer</strong><span>"))

            lblPaidTo = BuildLabel("lblPaidTo")
            AddChild(form, lblPaidTo)
            AddChild(form, BuildLiteral("</span></div>" & vbLf & "                <div><strong>Mobile</strong><span>"))

            lblMobile = BuildLabel("lblMobile")
            AddChild(form, lblMobile)
            AddChild(form, BuildLiteral("</span></div>" & vbLf & "                <div><strong>Received In</strong><span>"))

            lblPaidFrom = BuildLabel("lblPaidFrom")
            AddChild(form, lblPaidFrom)
            AddChild(form, BuildLiteral("</span></div>" & vbLf & "                <div><strong>Remarks</strong><span>"))

            lblRemarks = BuildLabel("lblRemarks")
            AddChild(form, lblRemarks)
            AddChild(form, BuildLiteral("</span></div>" & vbLf &
                "            </div>" & vbLf &
                "        </div>" & vbLf &
                "        <div class=""print-totals"">" & vbLf &
                "            <div><strong>Amount</strong><span>"))

            lblAmount = BuildLabel("lblAmount")
            AddChild(form, lblAmount)
            ' The Back and Print buttons are type "button", so clicking them runs only their
            ' inline script and never submits the form.
            AddChild(form, BuildLiteral("</span></div>" & vbLf &
                "        </div>" & vbLf &
                "    </div>" & vbLf &
                "    <div class=""print-actions"">" & vbLf &
                "        <button type=""button"" class=""secondary"" onclick=""window.history.back();"">Back</button>" & vbLf &
                "        "))

            lnkEmail = BuildHyperLink("lnkEmail", "button email", "Send Email")
            AddChild(form, lnkEmail)
            AddChild(form, BuildLiteral(vbLf & "        "))

            lnkSms = BuildHyperLink("lnkSms", "button sms", "Send SMS")
            AddChild(form, lnkSms)
            AddChild(form, BuildLiteral(vbLf & "        "))

            lnkWhatsApp = BuildHyperLink("lnkWhatsApp", "button whatsapp", "Send WhatsApp")
            ' Only the WhatsApp link opens in a new browser tab. The email and SMS links navigate
            ' in the current window.
            lnkWhatsApp.Target = "_blank"
            AddChild(form, lnkWhatsApp)
            AddChild(form, BuildLiteral(vbLf &
                "        <button type=""button"" class=""primary"" onclick=""window.print();"">Print</button>" & vbLf &
                "    </div>" & vbLf &
                "</div>" & vbLf))

            Return form
        End Function

        Private Sub BuildControlTree(page As printcustomerpaymentreceipt_aspx)
            ' InitializeCulture runs before any control is created, so culture-dependent setup
            ' applies to the whole tree.
            InitializeCulture()
            ' The doctype and the opening html tag come first. BuildHead then adds the head, a
            ' literal opens body, BuildForm adds the form and a final literal closes both tags.
            AddChild(page, BuildLiteral(vbLf & "<!DOCTYPE html>" & vbLf & "<html xmlns=""http://www.w3.org/1999/xhtml"">" & vbLf))
            AddChild(page, BuildHead())
            AddChild(page, BuildLiteral(vbLf & "<body>" & vbLf))
            AddChild(page, BuildForm())
            AddChild(page, BuildLiteral(vbLf & "</body>" & vbLf & "</html>" & vbLf))
        End Sub
    End Class
End Namespace
