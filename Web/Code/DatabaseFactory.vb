Imports System.Configuration
Imports System.Data.SqlClient

Public NotInheritable Class DatabaseFactory
    Private Sub New()
    End Sub

    Public Shared Function CreateConnection() As SqlConnection
        Dim ci = ConfigurationManager.ConnectionStrings("SysConnection")
        ' A missing or blank entry fails here with a clear configuration error, not later when the
        ' connection opens.
        If ci Is Nothing OrElse String.IsNullOrWhiteSpace(ci.ConnectionString) Then
            Throw New ConfigurationErrorsException("Missing connection string: SysConnection")
        End If
        ' Returned unopened; the caller opens and disposes it.
        Return New SqlConnection(ci.ConnectionString)
    End Function

End Class
