Namespace ASP
    ''' <summary>
    ''' The application class under the names the precompiled views give it (their unused
    ''' ApplicationInstance properties); at run time Mono compiles its own from Web/Global.asax.
    ''' </summary>
    Public Class global_asax
        Inherits Global.Global_asax
    End Class

    Public Class _global_asax
        Inherits global_asax
    End Class
End Namespace
