Partial Public Class Dashboard_Home
    Implements System.Web.SessionState.IRequiresSessionState

    '''<summary>
    '''lblDashboardMessage control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lblDashboardMessage As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''litWeeklyTrendPeriod control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents litWeeklyTrendPeriod As Global.System.Web.UI.WebControls.Literal

    '''<summary>
    '''rptWeeklyTrend control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents rptWeeklyTrend As Global.System.Web.UI.WebControls.Repeater

    '''<summary>
    '''litTotalSales control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents litTotalSales As Global.System.Web.UI.WebControls.Literal

    '''<summary>
    '''litSalesCount control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents litSalesCount As Global.System.Web.UI.WebControls.Literal

    '''<summary>
    '''litTotalReturns control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents litTotalReturns As Global.System.Web.UI.WebControls.Literal

    '''<summary>
    '''litReturnCount control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents litReturnCount As Global.System.Web.UI.WebControls.Literal

    '''<summary>
    '''litNetSales control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents litNetSales As Global.System.Web.UI.WebControls.Literal

    '''<summary>
    '''pnlNetSalesCard control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents pnlNetSalesCard As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    '''<summary>
    '''litTotalPurchases control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents litTotalPurchases As Global.System.Web.UI.WebControls.Literal

    '''<summary>
    '''litPurchaseCount control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents litPurchaseCount As Global.System.Web.UI.WebControls.Literal

    '''<summary>
    '''pnlPurchasesCard control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents pnlPurchasesCard As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    '''<summary>
    '''lnkNewSale control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lnkNewSale As Global.System.Web.UI.WebControls.HyperLink

    '''<summary>
    '''lnkNewPurchase control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lnkNewPurchase As Global.System.Web.UI.WebControls.HyperLink

    '''<summary>
    '''lnkSalesReturn control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lnkSalesReturn As Global.System.Web.UI.WebControls.HyperLink

    '''<summary>
    '''lnkTransactions control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lnkTransactions As Global.System.Web.UI.WebControls.HyperLink

    '''<summary>
    '''lnkCustomerReceipts control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lnkCustomerReceipts As Global.System.Web.UI.WebControls.HyperLink

    '''<summary>
    '''rptRecentActivity control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents rptRecentActivity As Global.System.Web.UI.WebControls.Repeater

    '''<summary>
    '''pnlNoRecentActivity control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents pnlNoRecentActivity As Global.System.Web.UI.WebControls.Panel

    '''<summary>
    '''litManagementSales control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents litManagementSales As Global.System.Web.UI.WebControls.Literal

    '''<summary>
    '''litManagementInvoices control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents litManagementInvoices As Global.System.Web.UI.WebControls.Literal

    '''<summary>
    '''litManagementAverageBill control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents litManagementAverageBill As Global.System.Web.UI.WebControls.Literal

    '''<summary>
    '''litManagementGrossSales control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents litManagementGrossSales As Global.System.Web.UI.WebControls.Literal

    '''<summary>
    '''litManagementTax control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents litManagementTax As Global.System.Web.UI.WebControls.Literal

    '''<summary>
    '''rptTopProducts control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents rptTopProducts As Global.System.Web.UI.WebControls.Repeater

    '''<summary>
    '''pnlNoTopProducts control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents pnlNoTopProducts As Global.System.Web.UI.WebControls.Panel

    '''<summary>
    '''rptSlowStock control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents rptSlowStock As Global.System.Web.UI.WebControls.Repeater

    '''<summary>
    '''pnlNoSlowStock control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents pnlNoSlowStock As Global.System.Web.UI.WebControls.Panel

    '''<summary>
    '''rptTopInvestmentCustomers control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents rptTopInvestmentCustomers As Global.System.Web.UI.WebControls.Repeater

    '''<summary>
    '''pnlNoTopInvestmentCustomers control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents pnlNoTopInvestmentCustomers As Global.System.Web.UI.WebControls.Panel

    '''<summary>
    '''rptLowInvestmentCustomers control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents rptLowInvestmentCustomers As Global.System.Web.UI.WebControls.Repeater

    '''<summary>
    '''pnlNoLowInvestmentCustomers control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents pnlNoLowInvestmentCustomers As Global.System.Web.UI.WebControls.Panel

    '''<summary>
    '''pnlCustomerInvestmentSummary control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents pnlCustomerInvestmentSummary As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    '''<summary>
    '''Profile property.
    '''</summary>
    '''<remarks>
    '''Auto-generated property.
    '''</remarks>
    Protected ReadOnly Property Profile() As Global.System.Web.Profile.DefaultProfile
        Get
            Return CType(Context.Profile, Global.System.Web.Profile.DefaultProfile)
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
            Return CType(Context.ApplicationInstance, Global.ASP._global_asax)
        End Get
    End Property
End Class
