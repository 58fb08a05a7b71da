Option Strict On
Option Explicit On

Partial Public Class Reports_CategoryBrandPerformancePage

    '''<summary>
    '''txtFromDate-Steuerelement.
    '''</summary>
    '''<remarks>
    '''Automatisch generiertes Designfeld.
    '''Zum Ändern Feldumwandlung (Field Conversion) aus Designfeld in vorab deklariertes Feld in separatem Codedateinhaber verschieben.
    '''</remarks>
    Protected WithEvents txtFromDate As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''txtToDate-Steuerelement.
    '''</summary>
    '''<remarks>
    '''Automatisch generiertes Designfeld.
    '''Zum Ändern Feldumwandlung (Field Conversion) aus Designfeld in vorab deklariertes Feld in separatem Codedateinhaber verschieben.
    '''</remarks>
    Protected WithEvents txtToDate As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''ddlDimension-Steuerelement.
    '''</summary>
    '''<remarks>
    '''Automatisch generiertes Designfeld.
    '''Zum Ändern Feldumwandlung (Field Conversion) aus Designfeld in vorab deklariertes Feld in separatem Codedateinhaber verschieben.
    '''</remarks>
    Protected WithEvents ddlDimension As Global.System.Web.UI.WebControls.DropDownList

    '''<summary>
    '''ddlUser-Steuerelement.
    '''</summary>
    '''<remarks>
    '''Automatisch generiertes Designfeld.
    '''Zum Ändern Feldumwandlung (Field Conversion) aus Designfeld in vorab deklariertes Feld in separatem Codedateinhaber verschieben.
    '''</remarks>
    Protected WithEvents ddlUser As Global.System.Web.UI.WebControls.DropDownList

    '''<summary>
    '''ddlCategory-Steuerelement.
    '''</summary>
    '''<remarks>
    '''Automatisch generiertes Designfeld.
    '''Zum Ändern Feldumwandlung (Field Conversion) aus Designfeld in vorab deklariertes Feld in separatem Codedateinhaber verschieben.
    '''</remarks>
    Protected WithEvents ddlCategory As Global.System.Web.UI.WebControls.DropDownList

    '''<summary>
    '''txtSearch-Steuerelement.
    '''</summary>
    '''<remarks>
    '''Automatisch generiertes Designfeld.
    '''Zum Ändern Feldumwandlung (Field Conversion) aus Designfeld in vorab deklariertes Feld in separatem Codedateinhaber verschieben.
    '''</remarks>
    Protected WithEvents txtSearch As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''btnLoad-Steuerelement.
    '''</summary>
    '''<remarks>
    '''Automatisch generiertes Designfeld.
    '''Zum Ändern Feldumwandlung (Field Conversion) aus Designfeld in vorab deklariertes Feld in separatem Codedateinhaber verschieben.
    '''</remarks>
    Protected WithEvents btnLoad As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''btnClear-Steuerelement.
    '''</summary>
    '''<remarks>
    '''Automatisch generiertes Designfeld.
    '''Zum Ändern Feldumwandlung (Field Conversion) aus Designfeld in vorab deklariertes Feld in separatem Codedateinhaber verschieben.
    '''</remarks>
    Protected WithEvents btnClear As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''lblMessage-Steuerelement.
    '''</summary>
    '''<remarks>
    '''Automatisch generiertes Designfeld.
    '''Zum Ändern Feldumwandlung (Field Conversion) aus Designfeld in vorab deklariertes Feld in separatem Codedateinhaber verschieben.
    '''</remarks>
    Protected WithEvents lblMessage As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''gvPerformance-Steuerelement.
    '''</summary>
    '''<remarks>
    '''Automatisch generiertes Designfeld.
    '''Zum Ändern Feldumwandlung (Field Conversion) aus Designfeld in vorab deklariertes Feld in separatem Codedateinhaber verschieben.
    '''</remarks>
    Protected WithEvents gvPerformance As Global.System.Web.UI.WebControls.GridView

    '''<summary>
    '''Profile-Eigenschaft.
    '''</summary>
    '''<remarks>
    '''Automatisch generierte Eigenschaft.
    '''</remarks>
    Protected ReadOnly Property Profile() As Global.System.Web.Profile.DefaultProfile
        Get
            Return CType(Context.Profile, Global.System.Web.Profile.DefaultProfile)
        End Get
    End Property

    '''<summary>
    '''ApplicationInstance-Eigenschaft.
    '''</summary>
    '''<remarks>
    '''Automatisch generierte Eigenschaft.
    '''</remarks>
    Protected ReadOnly Property ApplicationInstance() As Global.ASP._global_asax
        Get
            Return CType(Context.ApplicationInstance, Global.ASP._global_asax)
        End Get
    End Property
End Class
