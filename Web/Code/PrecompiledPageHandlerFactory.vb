''' <summary>
''' Handler factory registered in web.config for *.aspx. Where the requested .aspx exists on disk, the
''' page is compiled from its markup as usual (PageHandlerFactory). Where it does not, the precompiled
''' page class ASP.&lt;path&gt;_aspx in this assembly serves it (path = app-relative path lower-cased,
''' "/" and "." as "_": ~/Reports/SalesSummary.aspx is ASP.reports_salessummary_aspx). Neither: 404.
''' </summary>
Public Class PrecompiledPageHandlerFactory
    Inherits System.Web.UI.PageHandlerFactory

    Public Overrides Function GetHandler(context As System.Web.HttpContext, requestType As String, virtualPath As String, path As String) As System.Web.IHttpHandler
        If System.Web.Hosting.HostingEnvironment.VirtualPathProvider.FileExists(virtualPath) Then
            Return MyBase.GetHandler(context, requestType, virtualPath, path)
        End If

        Dim pageType As System.Type = FindPrecompiledPageType(virtualPath)
        If pageType Is Nothing Then
            Throw New System.Web.HttpException(404, "The resource cannot be found: " & virtualPath)
        End If
        Return DirectCast(System.Activator.CreateInstance(pageType), System.Web.IHttpHandler)
    End Function

    ''' <summary>The ASP.*_aspx class for an app-relative or absolute virtual path, or Nothing.</summary>
    Public Shared Function FindPrecompiledPageType(virtualPath As String) As System.Type
        Dim relativePath As String = System.Web.VirtualPathUtility.ToAppRelative(virtualPath)
        If relativePath.StartsWith("~/", System.StringComparison.Ordinal) Then
            relativePath = relativePath.Substring(2)
        End If
        Dim typeName As String = "ASP." & System.Text.RegularExpressions.Regex.Replace(relativePath.ToLowerInvariant(), "[^a-z0-9_]", "_")

        Dim pageType As System.Type = GetType(PrecompiledPageHandlerFactory).Assembly.GetType(typeName, False, True)
        If pageType Is Nothing OrElse Not GetType(System.Web.UI.Page).IsAssignableFrom(pageType) Then
            Return Nothing
        End If
        Return pageType
    End Function

End Class
