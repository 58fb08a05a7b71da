' Records audit entries and reads them back through AuditTrailRepository, adding the client IP
' address of the current web request to each insert. Log catches and discards any exception from
' the insert, so a logging failure never reaches the caller.
Imports System
Imports System.Collections.Generic
Imports System.Web

Public Class AuditTrailService
    Private ReadOnly _repository As New AuditTrailRepository()

    Public Sub Log(currentUser As UserIdentity, actionType As String, moduleName As String, entityType As String, entityId As String, summary As String, detail As String)
        Try
            _repository.InsertLog(currentUser, actionType, moduleName, entityType, entityId, summary, detail, GetCurrentIpAddress())
        Catch
        End Try
    End Sub

    Public Function GetAuditLogs(currentUser As UserIdentity, fromDate As Date?, toDate As Date?, keyword As String, loginId As Integer?) As List(Of AuditLogRecord)
        Return _repository.GetAuditLogs(currentUser, fromDate, toDate, keyword, loginId)
    End Function

    ''' <summary>
    ''' Returns an empty string when there is no current HTTP request, such as outside request
    ''' processing, or when UserHostAddress is Nothing.
    ''' </summary>
    Private Shared Function GetCurrentIpAddress() As String
        Dim context = HttpContext.Current
        If context Is Nothing OrElse context.Request Is Nothing Then
            Return String.Empty
        End If

        Return If(context.Request.UserHostAddress, String.Empty)
    End Function
End Class
