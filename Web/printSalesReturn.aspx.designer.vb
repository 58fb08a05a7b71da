Partial Public Class printSalesReturn

    Protected WithEvents lblSerialId As Global.System.Web.UI.WebControls.Label

    Protected WithEvents lblInvoiceDate As Global.System.Web.UI.WebControls.Label

    Protected WithEvents lblCustomer As Global.System.Web.UI.WebControls.Label

    Protected WithEvents lblMobile As Global.System.Web.UI.WebControls.Label

    Protected WithEvents lblGrossTotal As Global.System.Web.UI.WebControls.Label

    Protected WithEvents lblDiscountTotal As Global.System.Web.UI.WebControls.Label

    Protected WithEvents lblGstTitle As Global.System.Web.UI.WebControls.Label

    Protected WithEvents lblGstTotal As Global.System.Web.UI.WebControls.Label

    Protected WithEvents gstRow As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    Protected WithEvents lblGrandTotal As Global.System.Web.UI.WebControls.Label

    Protected WithEvents gvPrintLines As Global.System.Web.UI.WebControls.GridView

    Protected WithEvents lnkEmail As Global.System.Web.UI.WebControls.HyperLink

    Protected WithEvents lnkSms As Global.System.Web.UI.WebControls.HyperLink

    Protected WithEvents lnkWhatsApp As Global.System.Web.UI.WebControls.HyperLink

    Protected WithEvents form1 As Global.System.Web.UI.HtmlControls.HtmlForm

End Class
