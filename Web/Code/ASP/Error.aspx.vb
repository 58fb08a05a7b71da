' Renders the error page inside the site master page and shows a reference code taken from the
' "ref" query string. BuildControlTree sets the master page and registers two content templates.
' When those templates are instantiated, BuildTitleContent adds the heading text, and
' BuildMainContent adds the litReferenceCode literal and hands rendering to RenderMainContent.
' RenderMainContent writes stored UTF-8 markup around that literal, then adds navigation links.
' Page_Load fills the literal later in the lifecycle. The first constructor also loads the string
' resource, which FrameworkInitialize points at before building the tree.
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls

Namespace ASP
<System.Runtime.CompilerServices.CompilerGlobalScope>
Partial Public Class error_aspx
    Inherits System.Web.UI.Page
    Implements System.Web.SessionState.IRequiresSessionState

    Private Shared initialized As Boolean
    Private Shared stringResource As Object
    Private Shared fileDependencies As Object

    Public Sub New()
        Me.AppRelativeVirtualPath = "~/Error.aspx"
        If Not initialized Then
            ' Loaded once, together with the dependency list. SetStringResourcePointer in
            ' FrameworkInitialize needs it to be set before any instance builds its tree.
            stringResource = Me.ReadStringResource()
            Dim dependencies(2) As String
            dependencies(0) = "~/Error.aspx"
            dependencies(1) = "~/MasterPages/Site.master"
            dependencies(2) = "~/MasterPages/Site.master.vb"
            fileDependencies = GetWrappedFileDependencies(dependencies)
            initialized = True
        End If
        Server.ScriptTimeout = 30000000
    End Sub

    Protected ReadOnly Property Profile As System.Web.Profile.DefaultProfile
        Get
            Return CType(Context.Profile, System.Web.Profile.DefaultProfile)
        End Get
    End Property

    Protected Overrides ReadOnly Property SupportAutoEvents As Boolean
        Get
            Return False
        End Get
    End Property

    Protected ReadOnly Property ApplicationInstance As _global_asax
        Get
            Return CType(Context.ApplicationInstance, _global_asax)
        End Get
    End Property

    Protected Sub Page_Load(sender As Object, e As EventArgs) Handles Me.Load
        ' IsNullOrWhiteSpace treats an absent, empty or blank ref the same way, showing "Not
        ' available". For example, ?ref=AB12 shows AB12, and ?ref=%20 shows "Not available".
        Dim referenceCode = Convert.ToString(Request.QueryString("ref"))
        ' Encoding covers both branches, so a ref such as <b> appears as literal characters rather
        ' than markup.
        litReferenceCode.Text = Server.HtmlEncode(If(String.IsNullOrWhiteSpace(referenceCode), "Not available", referenceCode))
    End Sub

    Private Shared Function CreateControl(Of T As {Control, New})() As T
        Dim activator As IServiceProvider = HttpRuntime.WebObjectActivator
        If activator IsNot Nothing Then
            Return CType(activator.GetService(GetType(T)), T)
        End If
        Return New T()
    End Function

    Private Sub BuildTitleContent(container As Control)
        Dim titleLiteral As New LiteralControl(vbLf & "    Something Went Wrong" & vbLf)
        ' Ties the literal to this page rather than to the master that owns the container.
        titleLiteral.TemplateControl = Me
        Dim parser As IParserAccessor = container
        parser.AddParsedSubObject(titleLiteral)
    End Sub

    Private Sub BuildMainContent(container As Control)
        Dim referenceLiteral As Literal = CreateControl(Of Literal)()
        ' The field is assigned only when the template is instantiated. Until the master builds
        ' MainContent, litReferenceCode stays Nothing, and Page_Load depends on that having
        ' already happened.
        litReferenceCode = referenceLiteral
        referenceLiteral.TemplateControl = Me
        referenceLiteral.ID = "litReferenceCode"
        Dim parser As IParserAccessor = container
        parser.AddParsedSubObject(referenceLiteral)
        ' From this point the container renders through RenderMainContent instead of its usual
        ' child loop. The literal therefore appears only where that method draws it.
        container.SetRenderMethodDelegate(AddressOf RenderMainContent)
    End Sub

    Private Sub RenderMainContent(writer As HtmlTextWriter, container As Control)
        ' The offset and length arguments index into the resource set by SetStringResourcePointer.
        ' Controls(0) is the literal, because BuildMainContent adds only that one child.
        Me.WriteUTF8ResourceString(writer, 1641, 773, True)
        container.Controls(0).RenderControl(writer)
        Me.WriteUTF8ResourceString(writer, 2414, 428, True)
        ' ResolveUrl maps each app-relative path against the application root. Each following
        ' Write closes the href quote that the previous chunk opened.
        writer.Write(Me.ResolveUrl("~/Dashboard/Home.aspx"))
        writer.Write(""" class=""button button-primary"">Back to dashboard</a>" & vbLf & "                <a href=""")
        writer.Write(Me.ResolveUrl("~/Reports/SystemErrors.aspx"))
        writer.Write(""" class=""button button-secondary"">View system errors</a>" & vbLf & "                <a href=""")
        writer.Write(Me.ResolveUrl("~/Account/Login.aspx"))
        writer.Write(""" class=""button button-secondary"">Go to login</a>" & vbLf & "            </div>" & vbLf & "        </article>" & vbLf & "    </section>" & vbLf & vbLf & "    ")
    End Sub

    Private Sub BuildControlTree(page As error_aspx)
        ' The master page is chosen during tree construction, before it is applied to the page.
        page.MasterPageFile = "~/MasterPages/Site.master"
        InitializeCulture()
        ' Each name must match a content placeholder in the master. The builders run only when the
        ' master instantiates those regions.
        AddContentTemplate("TitleContent", New CompiledTemplateBuilder(AddressOf BuildTitleContent))
        AddContentTemplate("MainContent", New CompiledTemplateBuilder(AddressOf BuildMainContent))
        Dim parser As IParserAccessor = page
        parser.AddParsedSubObject(New LiteralControl(vbLf & vbLf))
        parser.AddParsedSubObject(New LiteralControl(vbLf))
    End Sub

    Protected Overrides Sub FrameworkInitialize()
        MyBase.FrameworkInitialize()
        ' Offset 0 means the offsets passed to WriteUTF8ResourceString count from the start of the
        ' loaded resource.
        Me.SetStringResourcePointer(stringResource, 0)
        BuildControlTree(Me)
        AddWrappedFileDependencies(fileDependencies)
        Request.ValidateInput()
    End Sub

    Public Overrides Function GetTypeHashCode() As Integer
        Return 1545024462
    End Function

    Public Overrides Sub ProcessRequest(context As HttpContext)
        MyBase.ProcessRequest(context)
    End Sub
End Class
End Namespace
