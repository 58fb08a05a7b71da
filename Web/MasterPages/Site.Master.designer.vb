Partial Public Class SiteMaster

    '''<summary>
    '''TitleContent control.
    '''</summary>
    Protected WithEvents TitleContent As Global.System.Web.UI.WebControls.ContentPlaceHolder

    '''<summary>
    '''lblBrandTitle control.
    '''</summary>
    Protected WithEvents lblBrandTitle As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''lnkDashboard control.
    '''</summary>
    Protected WithEvents lnkDashboard As Global.System.Web.UI.HtmlControls.HtmlAnchor

    '''<summary>
    '''lnkCustomers control.
    '''</summary>
    Protected WithEvents lnkCustomers As Global.System.Web.UI.HtmlControls.HtmlAnchor

    '''<summary>
    '''lnkSuppliers control.
    '''</summary>
    Protected WithEvents lnkSuppliers As Global.System.Web.UI.HtmlControls.HtmlAnchor

    '''<summary>
    '''lnkEmployees control.
    '''</summary>
    Protected WithEvents lnkEmployees As Global.System.Web.UI.HtmlControls.HtmlAnchor

    '''<summary>
    '''lnkProducts control.
    '''</summary>
    Protected WithEvents lnkProducts As Global.System.Web.UI.HtmlControls.HtmlAnchor

    '''<summary>
    '''lnkPurchase control.
    '''</summary>
    Protected WithEvents lnkPurchase As Global.System.Web.UI.HtmlControls.HtmlAnchor

    '''<summary>
    '''lnkPurchaseReturns control.
    '''</summary>
    Protected WithEvents lnkPurchaseReturns As Global.System.Web.UI.HtmlControls.HtmlAnchor

    '''<summary>
    '''lnkSales control.
    '''</summary>
    Protected WithEvents lnkSales As Global.System.Web.UI.HtmlControls.HtmlAnchor

    '''<summary>
    '''lnkInventoryTransfers control.
    '''</summary>
    Protected WithEvents lnkInventoryTransfers As Global.System.Web.UI.HtmlControls.HtmlAnchor

    '''<summary>
    '''lnkPaymentVoucher control.
    '''</summary>
    Protected WithEvents lnkPaymentVoucher As Global.System.Web.UI.HtmlControls.HtmlAnchor

    '''<summary>
    '''lnkCustomerPaymentReceipt control.
    '''</summary>
    Protected WithEvents lnkCustomerPaymentReceipt As Global.System.Web.UI.HtmlControls.HtmlAnchor

    '''<summary>
    '''lnkCashSessions control.
    '''</summary>
    Protected WithEvents lnkCashSessions As Global.System.Web.UI.HtmlControls.HtmlAnchor

    '''<summary>
    '''lnkCustomerFollowUp control.
    '''</summary>
    Protected WithEvents lnkCustomerFollowUp As Global.System.Web.UI.HtmlControls.HtmlAnchor

    '''<summary>
    '''lnkSalesReturn control.
    '''</summary>
    Protected WithEvents lnkSalesReturn As Global.System.Web.UI.HtmlControls.HtmlAnchor

    '''<summary>
    '''lnkDamageItems control.
    '''</summary>
    Protected WithEvents lnkDamageItems As Global.System.Web.UI.HtmlControls.HtmlAnchor

    '''<summary>
    '''lnkAnalytics control.
    '''</summary>
    Protected WithEvents lnkAnalytics As Global.System.Web.UI.HtmlControls.HtmlAnchor

    '''<summary>
    '''lnkHelpGuide control.
    '''</summary>
    Protected WithEvents lnkHelpGuide As Global.System.Web.UI.HtmlControls.HtmlAnchor

    '''<summary>
    '''lnkReportsRoot control.
    '''</summary>
    Protected WithEvents lnkReportsRoot As Global.System.Web.UI.HtmlControls.HtmlAnchor

    '''<summary>
    '''lnkSetupRoot control.
    '''</summary>
    Protected WithEvents lnkSetupRoot As Global.System.Web.UI.HtmlControls.HtmlAnchor

    '''<summary>
    '''lnkPasswordReset control.
    '''</summary>
    Protected WithEvents lnkPasswordReset As Global.System.Web.UI.HtmlControls.HtmlAnchor

    '''<summary>
    '''litUserInitial control.
    '''</summary>
    Protected WithEvents litUserInitial As Global.System.Web.UI.WebControls.Literal

    '''<summary>
    '''lblSidebarUser control.
    '''</summary>
    Protected WithEvents lblSidebarUser As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''lblPageKicker control.
    '''</summary>
    Protected WithEvents lblPageKicker As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''lblPageTitle control.
    '''</summary>
    Protected WithEvents lblPageTitle As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''txtGlobalSearch control.
    '''</summary>
    Protected WithEvents txtGlobalSearch As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''btnGlobalSearch control.
    '''</summary>
    Protected WithEvents btnGlobalSearch As Global.System.Web.UI.WebControls.LinkButton

    '''<summary>
    '''lnkQuickSale control.
    '''</summary>
    Protected WithEvents lnkQuickSale As Global.System.Web.UI.WebControls.HyperLink

    '''<summary>
    '''lnkQuickReturn control.
    '''</summary>
    Protected WithEvents lnkQuickReturn As Global.System.Web.UI.WebControls.HyperLink

    '''<summary>
    '''lnkQuickPurchase control.
    '''</summary>
    Protected WithEvents lnkQuickPurchase As Global.System.Web.UI.WebControls.HyperLink

    '''<summary>
    '''lnkQuickPurchaseReturn control.
    '''</summary>
    Protected WithEvents lnkQuickPurchaseReturn As Global.System.Web.UI.WebControls.HyperLink

    '''<summary>
    '''lnkQuickVoucher control.
    '''</summary>
    Protected WithEvents lnkQuickVoucher As Global.System.Web.UI.WebControls.HyperLink

    '''<summary>
    '''rptTopSearchRecommendations control.
    '''</summary>
    Protected WithEvents rptTopSearchRecommendations As Global.System.Web.UI.WebControls.Repeater

    '''<summary>
    '''lnkTopSearchAllResults control.
    '''</summary>
    Protected WithEvents lnkTopSearchAllResults As Global.System.Web.UI.WebControls.HyperLink

    '''<summary>
    '''pnlTopSearchRecommendations control.
    '''</summary>
    Protected WithEvents pnlTopSearchRecommendations As Global.System.Web.UI.WebControls.Panel

    '''<summary>
    '''lblUser control.
    '''</summary>
    Protected WithEvents lblUser As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''ddlBranchSwitcher control.
    '''</summary>
    Protected WithEvents ddlBranchSwitcher As Global.System.Web.UI.WebControls.DropDownList

    '''<summary>
    '''lnkUserPassword control.
    '''</summary>
    Protected WithEvents lnkUserPassword As Global.System.Web.UI.WebControls.HyperLink

    '''<summary>
    '''btnLogout control.
    '''</summary>
    Protected WithEvents btnLogout As Global.System.Web.UI.WebControls.LinkButton

    '''<summary>
    '''lblBreadcrumbBackText control.
    '''</summary>
    Protected WithEvents lblBreadcrumbBackText As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''lnkBreadcrumbBack control.
    '''</summary>
    Protected WithEvents lnkBreadcrumbBack As Global.System.Web.UI.WebControls.HyperLink

    '''<summary>
    '''lblBreadcrumbSection control.
    '''</summary>
    Protected WithEvents lblBreadcrumbSection As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''lblBreadcrumbCurrent control.
    '''</summary>
    Protected WithEvents lblBreadcrumbCurrent As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''pnlBreadcrumbBar control.
    '''</summary>
    Protected WithEvents pnlBreadcrumbBar As Global.System.Web.UI.WebControls.Panel

    '''<summary>
    '''imgReportPrintLogo control.
    '''</summary>
    Protected WithEvents imgReportPrintLogo As Global.System.Web.UI.WebControls.Image

    '''<summary>
    '''lblReportPrintCompanyName control.
    '''</summary>
    Protected WithEvents lblReportPrintCompanyName As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''lblReportPrintCompanyDetails control.
    '''</summary>
    Protected WithEvents lblReportPrintCompanyDetails As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''pnlReportPrintHeader control.
    '''</summary>
    Protected WithEvents pnlReportPrintHeader As Global.System.Web.UI.WebControls.Panel

    '''<summary>
    '''MainContent control.
    '''</summary>
    Protected WithEvents MainContent As Global.System.Web.UI.WebControls.ContentPlaceHolder

    '''<summary>
    '''aiHelpToggle control.
    '''</summary>
    Protected WithEvents aiHelpToggle As Global.System.Web.UI.HtmlControls.HtmlButton

    '''<summary>
    '''MainForm control.
    '''</summary>
    Protected WithEvents MainForm As Global.System.Web.UI.HtmlControls.HtmlForm
End Class
