' Builds SQL Server connections from the SysConnection configuration entry and fails early when
' that entry is absent or blank.
Imports System.Configuration
Imports System.Data.SqlClient

Public NotInheritable Class DatabaseFactory
    ''' <summary>
    ''' Private so the class is used only through its shared method.
    ''' </summary>
    Private Sub New()
    End Sub

    Public Shared Function CreateConnection() As SqlConnection
        Dim connectionSetting = ConfigurationManager.ConnectionStrings("SysConnection")
        If connectionSetting Is Nothing OrElse String.IsNullOrWhiteSpace(connectionSetting.ConnectionString) Then
            Throw New ConfigurationErrorsException("Missing connection string: SysConnection")
        End If
        ' Returned unopened; the caller opens and disposes it.
        Return New SqlConnection(connectionSetting.ConnectionString)
    End Function

End Class
