' Records an unhandled exception together with request and user details and returns a reference
' code for display. It also lists stored logs for an enterprise and branch. Each field falls back
' to 0 or an empty string when the context, exception or user is Nothing.
Imports System.Web

Public Class SystemErrorLogService
    Private ReadOnly _repository As New SystemErrorLogRepository()

    Public Function LogUnhandledError(context As HttpContext, ex As Exception, currentUser As UserIdentity) As String
        ' The code is "ERR-", the local time to the second, "-", then the first six hex digits of
        ' a new GUID in upper case, 25 characters in all. The GUID part tells apart errors logged
        ' within the same second.
        Dim referenceCode = "ERR-" & DateTime.Now.ToString("yyyyMMddHHmmss") & "-" & Guid.NewGuid().ToString("N").Substring(0, 6).ToUpperInvariant()
        Dim request = If(context Is Nothing, Nothing, context.Request)

        Dim record As New SystemErrorLogRecord With {
            .ReferenceCode = referenceCode,
            .EnterpriseId = If(currentUser Is Nothing, 0, currentUser.EnterpriseId),
            .BranchId = If(currentUser Is Nothing, 0, currentUser.BranchId),
            .LoginId = If(currentUser Is Nothing, 0, currentUser.UserId),
            .LoginName = If(currentUser Is Nothing, String.Empty, currentUser.UserName),
            .RequestUrl = If(request Is Nothing OrElse request.Url Is Nothing, String.Empty, request.Url.ToString()),
            .HttpMethod = If(request Is Nothing, String.Empty, request.HttpMethod),
            .ErrorMessage = If(ex Is Nothing, String.Empty, ex.Message),
            .InnerErrorMessage = If(ex Is Nothing OrElse ex.InnerException Is Nothing, String.Empty, ex.InnerException.Message),
            .StackTrace = If(ex Is Nothing, String.Empty, ex.ToString()),
            .SourcePage = If(request Is Nothing, String.Empty, request.RawUrl),
            .SourceIp = If(request Is Nothing, String.Empty, request.UserHostAddress),
            .UserAgent = If(request Is Nothing, String.Empty, request.UserAgent),
            .CreatedOn = DateTime.Now
        }

        ' A failed insert is ignored, so the caller still receives a reference code, though no
        ' stored row then carries it.
        Try
            _repository.Insert(record)
        Catch
        End Try

        Return referenceCode
    End Function

    ''' <summary>
    ''' Filtering by date range and keyword is left to the repository.
    ''' </summary>
    Public Function GetLogs(currentUser As UserIdentity, fromDate As Date?, toDate As Date?, keyword As String) As List(Of SystemErrorLogRecord)
        Return _repository.GetLogs(currentUser.EnterpriseId, currentUser.BranchId, fromDate, toDate, keyword)
    End Function
End Class
