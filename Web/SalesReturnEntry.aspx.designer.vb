Partial Public Class SalesReturnEntry

    '''<summary>
    '''hfReturnGstPercent control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents hfReturnGstPercent As Global.System.Web.UI.WebControls.HiddenField

    '''<summary>
    '''hfDraftId control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents hfDraftId As Global.System.Web.UI.WebControls.HiddenField

    '''<summary>
    '''hfReplacementDraftId control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents hfReplacementDraftId As Global.System.Web.UI.WebControls.HiddenField

    '''<summary>
    '''hfDraftLinesSnapshot control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents hfDraftLinesSnapshot As Global.System.Web.UI.WebControls.HiddenField

    '''<summary>
    '''hfSourceInvoiceSnapshot control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents hfSourceInvoiceSnapshot As Global.System.Web.UI.WebControls.HiddenField

    '''<summary>
    '''hfReplacementDraftLinesSnapshot control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents hfReplacementDraftLinesSnapshot As Global.System.Web.UI.WebControls.HiddenField

    '''<summary>
    '''lblInvoiceMessage control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lblInvoiceMessage As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''hidSourceInvoiceId control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents hidSourceInvoiceId As Global.System.Web.UI.WebControls.HiddenField

    '''<summary>
    '''hidReturnInvoiceId control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents hidReturnInvoiceId As Global.System.Web.UI.WebControls.HiddenField

    '''<summary>
    '''litReturnHeading control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents litReturnHeading As Global.System.Web.UI.WebControls.Literal

    '''<summary>
    '''litReturnSubheading control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents litReturnSubheading As Global.System.Web.UI.WebControls.Literal

    '''<summary>
    '''lnkBackToReturns control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lnkBackToReturns As Global.System.Web.UI.WebControls.HyperLink

    '''<summary>
    '''lblCreatedAudit control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lblCreatedAudit As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''lblModifiedAudit control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lblModifiedAudit As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''pnlReturnAudit control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents pnlReturnAudit As Global.System.Web.UI.WebControls.Panel

    '''<summary>
    '''txtSourceInvoiceNo control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtSourceInvoiceNo As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''btnLoadSaleInvoice control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents btnLoadSaleInvoice As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''txtRemarks control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtRemarks As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''lblLoadedSaleInfo control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lblLoadedSaleInfo As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''litReturnGstHeader control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents litReturnGstHeader As Global.System.Web.UI.WebControls.Literal

    '''<summary>
    '''thReturnGstHeader control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents thReturnGstHeader As Global.System.Web.UI.HtmlControls.HtmlTableCell

    '''<summary>
    '''lblGrossAmount control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lblGrossAmount As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''lblLineDiscount control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lblLineDiscount As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''lblReturnGstAmount control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lblReturnGstAmount As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''tdReturnGstAmount control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents tdReturnGstAmount As Global.System.Web.UI.HtmlControls.HtmlTableCell

    '''<summary>
    '''lblGrandTotal control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lblGrandTotal As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''gvSearchProducts control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents gvSearchProducts As Global.System.Web.UI.WebControls.GridView

    '''<summary>
    '''gvInvoiceLines control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents gvInvoiceLines As Global.System.Web.UI.WebControls.GridView

    '''<summary>
    '''txtReplacementBarcodeEntry control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtReplacementBarcodeEntry As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''txtReplacementProductSearch control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtReplacementProductSearch As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''btnSearchReplacementProducts control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents btnSearchReplacementProducts As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''gvReplacementSearchProducts control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents gvReplacementSearchProducts As Global.System.Web.UI.WebControls.GridView

    '''<summary>
    '''gvReplacementLines control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents gvReplacementLines As Global.System.Web.UI.WebControls.GridView

    '''<summary>
    '''ddlReplacementSalesPerson control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents ddlReplacementSalesPerson As Global.System.Web.UI.WebControls.DropDownList

    '''<summary>
    '''ddlReplacementPaymentMethod control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents ddlReplacementPaymentMethod As Global.System.Web.UI.WebControls.DropDownList

    '''<summary>
    '''txtReplacementCashReceived control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtReplacementCashReceived As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''txtReplacementRemarks control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtReplacementRemarks As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''lblReplacementSaleTotal control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lblReplacementSaleTotal As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''litNetSettlementHeader control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents litNetSettlementHeader As Global.System.Web.UI.WebControls.Literal

    '''<summary>
    '''lblNetSettlement control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lblNetSettlement As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''lblReplacementCashReceived control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lblReplacementCashReceived As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''litSettlementResultHeader control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents litSettlementResultHeader As Global.System.Web.UI.WebControls.Literal

    '''<summary>
    '''lblSettlementResult control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lblSettlementResult As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''btnSaveInvoice control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents btnSaveInvoice As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''btnClearInvoice control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents btnClearInvoice As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''pnlReplacementWorkflow control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents pnlReplacementWorkflow As Global.System.Web.UI.WebControls.Panel

    '''<summary>
    '''txtDeleteReason control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtDeleteReason As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''btnDeleteReturn control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents btnDeleteReturn As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''pnlDeleteReturn control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents pnlDeleteReturn As Global.System.Web.UI.WebControls.Panel

    '''<summary>
    '''Profile property.
    '''</summary>
    '''<remarks>
    '''Auto-generated property.
    '''</remarks>
    Protected ReadOnly Property Profile() As Global.System.Web.Profile.DefaultProfile
        Get
            Return CType(Me.Context.Profile, Global.System.Web.Profile.DefaultProfile)
        End Get
    End Property

    '''<summary>
    '''ApplicationInstance property.
    '''</summary>
    '''<remarks>
    '''Auto-generated property.
    '''</remarks>
    Protected ReadOnly Property ApplicationInstance() As Global.ASP._global_asax
        Get
            Return CType(Me.Context.ApplicationInstance, Global.ASP._global_asax)
        End Get
    End Property
End Class
