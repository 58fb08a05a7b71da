Option Strict On
Option Explicit On

Partial Public Class Reports_PayrollEntryPage

    '''<summary>
    '''hidPayrollId control.
    '''</summary>
    Protected WithEvents hidPayrollId As Global.System.Web.UI.WebControls.HiddenField

    '''<summary>
    '''lblMessage control.
    '''</summary>
    Protected WithEvents lblMessage As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''txtPayrollDate control.
    '''</summary>
    Protected WithEvents txtPayrollDate As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''txtPayrollMonth control.
    '''</summary>
    Protected WithEvents txtPayrollMonth As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''ddlEmployee control.
    '''</summary>
    Protected WithEvents ddlEmployee As Global.System.Web.UI.WebControls.DropDownList

    '''<summary>
    '''ddlPaidFromCategory control.
    '''</summary>
    Protected WithEvents ddlPaidFromCategory As Global.System.Web.UI.WebControls.DropDownList

    '''<summary>
    '''ddlPaidFrom control.
    '''</summary>
    Protected WithEvents ddlPaidFrom As Global.System.Web.UI.WebControls.DropDownList

    '''<summary>
    '''txtInstrumentNo control.
    '''</summary>
    Protected WithEvents txtInstrumentNo As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''txtChequeDate control.
    '''</summary>
    Protected WithEvents txtChequeDate As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''ddlChequeStatus control.
    '''</summary>
    Protected WithEvents ddlChequeStatus As Global.System.Web.UI.WebControls.DropDownList

    '''<summary>
    '''txtChequeStatusDate control.
    '''</summary>
    Protected WithEvents txtChequeStatusDate As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''txtBasicSalary control.
    '''</summary>
    Protected WithEvents txtBasicSalary As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''txtFuelAllowance control.
    '''</summary>
    Protected WithEvents txtFuelAllowance As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''txtMobileAllowance control.
    '''</summary>
    Protected WithEvents txtMobileAllowance As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''txtBonus control.
    '''</summary>
    Protected WithEvents txtBonus As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''txtDeductions control.
    '''</summary>
    Protected WithEvents txtDeductions As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''txtNetAmount control.
    '''</summary>
    Protected WithEvents txtNetAmount As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''txtRemarks control.
    '''</summary>
    Protected WithEvents txtRemarks As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''btnSave control.
    '''</summary>
    Protected WithEvents btnSave As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''btnClear control.
    '''</summary>
    Protected WithEvents btnClear As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''lblCreatedBy control.
    '''</summary>
    Protected WithEvents lblCreatedBy As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''lblCreatedOn control.
    '''</summary>
    Protected WithEvents lblCreatedOn As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''lblModifiedBy control.
    '''</summary>
    Protected WithEvents lblModifiedBy As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''lblModifiedOn control.
    '''</summary>
    Protected WithEvents lblModifiedOn As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''pnlAudit control.
    '''</summary>
    Protected WithEvents pnlAudit As Global.System.Web.UI.WebControls.Panel

    '''<summary>
    '''txtDeleteReason control.
    '''</summary>
    Protected WithEvents txtDeleteReason As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''btnDelete control.
    '''</summary>
    Protected WithEvents btnDelete As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''pnlDelete control.
    '''</summary>
    Protected WithEvents pnlDelete As Global.System.Web.UI.WebControls.Panel
End Class
