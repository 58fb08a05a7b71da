Namespace ASP
    ''' <summary>
    ''' The precompiled views ask HttpRuntime.WebObjectActivator (System.Web 4.7.2) for every control
    ''' they create; Mono's System.Web has no such member, so the views fail with MissingMethodException.
    ''' Inside Namespace ASP this class answers for it: no activator, so each control is created with New,
    ''' as .NET does when none is set.
    ''' </summary>
    Public NotInheritable Class HttpRuntime
        Public Shared ReadOnly Property WebObjectActivator As System.IServiceProvider
            Get
                Return Nothing
            End Get
        End Property
    End Class
End Namespace
