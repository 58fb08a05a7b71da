' Builds the default page's control tree in code: a head with a charset meta tag and a title, then
' a body holding a server form with an empty placeholder, surrounded by literal markup. The first
' constructor records the page and its code file as dependencies, guarded by the shared
' initialized flag. FrameworkInitialize then builds the tree, attaches those dependencies and
' validates request input, in that order. Each control comes from CreateControl. The Page_Load in
' the inherited _Default runs after this tree exists.
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.HtmlControls
Imports System.Web.UI.WebControls

Namespace ASP
<System.Runtime.CompilerServices.CompilerGlobalScope>
Public Class default_aspx
    Inherits Global._Default

    ''' <summary>
    ''' Set once the first constructor has filled fileDependencies, so later instances reuse the
    ''' same wrapped list.
    ''' </summary>
    Private Shared initialized As Boolean
    Private Shared stringResource As Object
    Private Shared fileDependencies As Object

    Public Sub New()
        Me.AppRelativeVirtualPath = "~/Default.aspx"
        ' Only the first instance builds the dependency list. Every instance still sets the
        ' timeout below, because that line is outside this guard.
        If Not initialized Then
            Dim dependencies(1) As String
            dependencies(0) = "~/Default.aspx"
            dependencies(1) = "~/Default.aspx.vb"
            fileDependencies = Me.GetWrappedFileDependencies(dependencies)
            initialized = True
        End If
        Me.Server.ScriptTimeout = 30000000
    End Sub

    ''' <summary>
    ''' Returning False turns off automatic event wiring, so Page_Load only runs through an explicit
    ''' Handles clause like the one in _Default.
    ''' </summary>
    Protected Overrides ReadOnly Property SupportAutoEvents As Boolean
        Get
            Return False
        End Get
    End Property

    ''' <summary>
    ''' When HttpRuntime.WebObjectActivator is set, the control is resolved through it and cast to
    ''' T. Otherwise it is built with its parameterless constructor.
    ''' </summary>
    Private Shared Function CreateControl(Of T As {Control, New})() As T
        Dim activator As IServiceProvider = HttpRuntime.WebObjectActivator
        If activator IsNot Nothing Then
            Return CType(activator.GetService(GetType(T)), T)
        End If
        Return New T()
    End Function

    Private Function BuildHead() As HtmlHead
        Dim head As New HtmlHead("head")
        Dim meta As HtmlMeta = CreateControl(Of HtmlMeta)()
        CType(meta, IAttributeAccessor).SetAttribute("charset", "utf-8")
        Dim headParser As IParserAccessor = head
        headParser.AddParsedSubObject(meta)

        Dim title As HtmlTitle = CreateControl(Of HtmlTitle)()
        Dim titleParser As IParserAccessor = title
        titleParser.AddParsedSubObject(New LiteralControl("Pelnolia Solutions"))
        headParser.AddParsedSubObject(title)
        Return head
    End Function

    Private Function BuildForm() As HtmlForm
        Dim form As HtmlForm = CreateControl(Of HtmlForm)()
        ' Stores the form in form1 before its children are added, so that member and the tree
        ' share one instance.
        form1 = form
        form.ID = "form1"
        Dim parser As IParserAccessor = form
        parser.AddParsedSubObject(New LiteralControl(vbLf & "        "))
        parser.AddParsedSubObject(CreateControl(Of PlaceHolder)())
        parser.AddParsedSubObject(New LiteralControl(vbLf & "    "))
        Return form
    End Function

    ''' <summary>
    ''' Render order follows the order of the AddParsedSubObject calls: the doctype and opening html
    ''' tag, the head, the opening body tag, the form, then the closing tags.
    ''' </summary>
    Private Sub BuildControlTree(page As default_aspx)
        Me.InitializeCulture()
        Dim parser As IParserAccessor = page
        parser.AddParsedSubObject(New LiteralControl(vbLf & vbLf & "<!DOCTYPE html>" & vbLf & "<html xmlns=""http://www.w3.org/1999/xhtml"">" & vbLf))
        parser.AddParsedSubObject(BuildHead())
        parser.AddParsedSubObject(New LiteralControl(vbLf & "<body>" & vbLf & "    "))
        parser.AddParsedSubObject(BuildForm())
        parser.AddParsedSubObject(New LiteralControl(vbLf & "</body>" & vbLf & "</html>" & vbLf & vbCrLf & vbCrLf))
    End Sub

    ''' <summary>
    ''' Base initialization must run first. The tree has to exist before dependencies are attached
    ''' and input validation is requested.
    ''' </summary>
    Protected Overrides Sub FrameworkInitialize()
        MyBase.FrameworkInitialize()
        BuildControlTree(Me)
        Me.AddWrappedFileDependencies(fileDependencies)
        Me.Request.ValidateInput()
    End Sub

    Public Overrides Function GetTypeHashCode() As Integer
        Return -1173274311
    End Function

    Public Overrides Sub ProcessRequest(context As HttpContext)
        MyBase.ProcessRequest(context)
    End Sub
End Class
End Namespace
