Partial Public Class Setup_CustomerInvestmentBenchmarkPage

    '''<summary>
    '''lblMessage control.
    '''</summary>
    Protected WithEvents lblMessage As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''hfBenchmarkId control.
    '''</summary>
    Protected WithEvents hfBenchmarkId As Global.System.Web.UI.WebControls.HiddenField

    '''<summary>
    '''txtBenchmarkName control.
    '''</summary>
    Protected WithEvents txtBenchmarkName As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''txtExpectedMultiple control.
    '''</summary>
    Protected WithEvents txtExpectedMultiple As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''chkIsActive control.
    '''</summary>
    Protected WithEvents chkIsActive As Global.System.Web.UI.WebControls.CheckBox

    '''<summary>
    '''chkIsDefault control.
    '''</summary>
    Protected WithEvents chkIsDefault As Global.System.Web.UI.WebControls.CheckBox

    '''<summary>
    '''btnSave control.
    '''</summary>
    Protected WithEvents btnSave As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''btnClear control.
    '''</summary>
    Protected WithEvents btnClear As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''gvBenchmarks control.
    '''</summary>
    Protected WithEvents gvBenchmarks As Global.System.Web.UI.WebControls.GridView

End Class
