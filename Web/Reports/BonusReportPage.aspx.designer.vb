Partial Public Class Reports_BonusReportPage

    '''<summary>
    '''lblMessage control.
    '''</summary>
    Protected WithEvents lblMessage As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''litCalculationId control.
    '''</summary>
    Protected WithEvents litCalculationId As Global.System.Web.UI.WebControls.Literal

    '''<summary>
    '''litCalculationMeta control.
    '''</summary>
    Protected WithEvents litCalculationMeta As Global.System.Web.UI.WebControls.Literal

    '''<summary>
    '''litNetPayable control.
    '''</summary>
    Protected WithEvents litNetPayable As Global.System.Web.UI.WebControls.Literal

    '''<summary>
    '''litPaidAmount control.
    '''</summary>
    Protected WithEvents litPaidAmount As Global.System.Web.UI.WebControls.Literal

    '''<summary>
    '''ddlPeriodType control.
    '''</summary>
    Protected WithEvents ddlPeriodType As Global.System.Web.UI.WebControls.DropDownList

    '''<summary>
    '''txtFromDate control.
    '''</summary>
    Protected WithEvents txtFromDate As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''txtToDate control.
    '''</summary>
    Protected WithEvents txtToDate As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''ddlSalesPerson control.
    '''</summary>
    Protected WithEvents ddlSalesPerson As Global.System.Web.UI.WebControls.DropDownList

    '''<summary>
    '''btnLoad control.
    '''</summary>
    Protected WithEvents btnLoad As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''gvSummary control.
    '''</summary>
    Protected WithEvents gvSummary As Global.System.Web.UI.WebControls.GridView

    '''<summary>
    '''gvDetails control.
    '''</summary>
    Protected WithEvents gvDetails As Global.System.Web.UI.WebControls.GridView

    '''<summary>
    '''gvPayments control.
    '''</summary>
    Protected WithEvents gvPayments As Global.System.Web.UI.WebControls.GridView
End Class
