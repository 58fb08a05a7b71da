Imports System
Imports System.Collections.Generic

Public Class DashboardService

    ' Service dependencies for business rules and repository persistence.
    Private ReadOnly _repository As DashboardRepository

    ' Initialize service dependencies.
    Public Sub New()
        _repository = New DashboardRepository()
    End Sub

    ' Provide dashboard KPI snapshot data for unified dashboard.
    Public Function GetSnapshot(currentUser As UserIdentity) As DashboardSnapshotRecord
        ' The snapshot date is always the server's local current date; enterprise and branch come
        ' from the user.
        Return _repository.GetSnapshot(currentUser.EnterpriseId, currentUser.BranchId, DateTime.Today)
    End Function

    ' List latest business activities across modules.
    Public Function ListRecentActivity(currentUser As UserIdentity) As List(Of DashboardActivityRecord)
        ' Recent activity is fixed at eight rows.
        Return _repository.ListRecentActivity(currentUser, 8)
    End Function

    ' Provide sales and return trend points for charting.
    Public Function GetSalesReturnTrend(currentUser As UserIdentity, fromDate As Date, toDate As Date) As List(Of DashboardTrendRecord)
        ' The date range is passed through unchanged; no ordering or bounds check happens here.
        Return _repository.GetSalesReturnTrend(currentUser.EnterpriseId, currentUser.BranchId, fromDate, toDate)
    End Function

End Class
