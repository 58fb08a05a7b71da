' Holds the plain data shapes used by analytics dashboards, error logging, product sales and
' payment reports, plus a service that checks account categories and scopes them to the user. An
' analytics page record gathers metric cards, panels of bars and rows, branch cards, links and
' trend bars into one object. The category service reads the current user's enterprise and branch
' from UserIdentity and passes them with each repository call, so callers never supply that scope
' themselves. Save and Delete report failure through a ByRef message and a False result, and set
' the message to Nothing on success.
Imports Microsoft.VisualBasic
Imports System
Imports System.Collections.Generic

#Region " AnalyticsDashboardPageRecord "
Public Class AnalyticsDashboardPageRecord
    Public Property Key As String
    Public Property Title As String
    Public Property Description As String
    Public Property Eyebrow As String
    Public Property PeriodLabel As String
    Public Property ScopeLabel As String
    Public Property FromDate As Date
    Public Property ToDate As Date
    ''' <summary>
    ''' Each collection starts as an empty list, so a new page can be filled with Add without first
    ''' creating the list.
    ''' </summary>
    Public Property Metrics As New List(Of AnalyticsMetricCardRecord)
    Public Property Panels As New List(Of AnalyticsPanelRecord)
    Public Property BranchCards As New List(Of AnalyticsBranchCardRecord)
    Public Property DashboardLinks As New List(Of AnalyticsDashboardLinkRecord)
    Public Property TrendTitle As String
    Public Property TrendBars As New List(Of AnalyticsTrendBarRecord)
End Class
#End Region

#Region " AnalyticsMetricCardRecord "
Public Class AnalyticsMetricCardRecord
    Public Property Label As String
    Public Property Value As String
    Public Property Note As String
    Public Property AccentClass As String
End Class
#End Region

#Region " AnalyticsPanelRecord "
Public Class AnalyticsPanelRecord
    Public Property Title As String
    Public Property Subtitle As String
    Public Property Bars As New List(Of AnalyticsBarRecord)
    Public Property Rows As New List(Of AnalyticsRowRecord)
    Public Property Note As String
End Class
#End Region

#Region " AnalyticsBarRecord "
Public Class AnalyticsBarRecord
    Public Property Label As String
    Public Property Value As String
    Public Property Note As String
    ''' <summary>
    ''' The width is kept apart from the display text in Value, so a bar can show a formatted string
    ''' while its drawn length comes from this number.
    ''' </summary>
    Public Property WidthPercent As Decimal
End Class
#End Region

#Region " AnalyticsRowRecord "
Public Class AnalyticsRowRecord
    Public Property PrimaryText As String
    Public Property SecondaryText As String
    Public Property ValueText As String
    Public Property NoteText As String
End Class
#End Region

#Region " AnalyticsBranchCardRecord "
Public Class AnalyticsBranchCardRecord
    Public Property BranchName As String
    Public Property PrimaryValue As String
    Public Property SecondaryValue As String
    Public Property TertiaryValue As String
    Public Property Note As String
End Class
#End Region

#Region " AnalyticsTrendBarRecord "
Public Class AnalyticsTrendBarRecord
    Public Property Label As String
    Public Property SalesValue As String
    Public Property ReturnValue As String
    ''' <summary>
    ''' Sales and returns each carry their own width, so one label can hold two bars sized
    ''' separately.
    ''' </summary>
    Public Property SalesWidthPercent As Decimal
    Public Property ReturnWidthPercent As Decimal
End Class
#End Region

#Region " SystemErrorLogRecord "
Public Class SystemErrorLogRecord
    Public Property ErrorLogId As Integer
    Public Property ReferenceCode As String
    Public Property EnterpriseId As Integer
    Public Property BranchId As Integer
    Public Property LoginId As Integer
    Public Property LoginName As String
    Public Property RequestUrl As String
    Public Property HttpMethod As String
    Public Property ErrorMessage As String
    Public Property InnerErrorMessage As String
    Public Property StackTrace As String
    Public Property SourcePage As String
    Public Property SourceIp As String
    Public Property UserAgent As String
    Public Property CreatedOn As Date
End Class
#End Region


#Region " AccountCategoryService "
Public Class AccountCategoryService
    ''' <summary>
    ''' The repository is created along with the service, so each service instance uses its own
    ''' repository.
    ''' </summary>
    Private ReadOnly _repository As New AccountCategoryRepository()

    Public Function GetCategories(currentUser As UserIdentity, includeInactive As Boolean, entityArea As String) As List(Of AccountCategoryRecord)
        Return _repository.GetCategories(currentUser.EnterpriseId, currentUser.BranchId, includeInactive, entityArea)
    End Function

    Public Function GetCategory(currentUser As UserIdentity, categoryId As Integer) As AccountCategoryRecord
        Return _repository.GetCategory(currentUser.EnterpriseId, currentUser.BranchId, categoryId)
    End Function

    ''' <summary>
    ''' The checks run in this order: missing record, blank name, no applicable area, then duplicate
    ''' name. The first failure sets the message and returns before anything is written.
    ''' </summary>
    Public Function Save(currentUser As UserIdentity, record As AccountCategoryRecord, ByRef validationMessage As String) As Boolean
        If record Is Nothing Then
            validationMessage = "Category details are missing."
            Return False
        End If

        ' If() turns a Nothing name into an empty string, so Trim cannot fail. For example, "
        ' Retail " is stored as "Retail", and a name of only spaces becomes empty and is rejected
        ' below.
        record.CategoryName = (If(record.CategoryName, String.Empty)).Trim()

        If String.IsNullOrWhiteSpace(record.CategoryName) Then
            validationMessage = "Category name is required."
            Return False
        End If

        ' At least one of the three area flags must be set, so a record with all three False is
        ' refused.
        If Not record.AppliesToCustomer AndAlso Not record.AppliesToSupplier AndAlso Not record.AppliesToEmployee Then
            validationMessage = "Select at least one applicable area."
            Return False
        End If

        ' The scope and audit fields are overwritten from the current user, so any values the
        ' caller set on the record for them are ignored.
        record.EnterpriseId = currentUser.EnterpriseId
        record.BranchId = currentUser.BranchId
        record.CreatedByLoginId = currentUser.UserId
        record.EntryTime = Date.Now

        ' This check runs after trimming, so the name it compares is the trimmed one. The record's
        ' own CategoryId is passed along with it.
        If _repository.NameExists(currentUser.EnterpriseId, currentUser.BranchId, record.CategoryName, record.CategoryId) Then
            validationMessage = "Category name already exists."
            Return False
        End If

        _repository.Save(record)
        validationMessage = Nothing
        Return True
    End Function

    Public Function Delete(currentUser As UserIdentity, categoryId As Integer, ByRef validationMessage As String) As Boolean
        ' Only ids of zero or below are rejected here, such as 0 when nothing is selected. Any
        ' positive id is passed on together with the user's enterprise and branch.
        If categoryId <= 0 Then
            validationMessage = "Select a category first."
            Return False
        End If

        _repository.Delete(currentUser.EnterpriseId, currentUser.BranchId, categoryId)
        validationMessage = Nothing
        Return True
    End Function

    Public Function GetLookupOptions(currentUser As UserIdentity, entityArea As String) As List(Of LookupItemRecord)
        ' Passes False for includeInactive and keeps only each category's id and name as a lookup
        ' item.
        Return _repository.GetCategories(currentUser.EnterpriseId, currentUser.BranchId, False, entityArea).
            Select(Function(item) New LookupItemRecord() With {.Id = item.CategoryId, .Name = item.CategoryName}).
            ToList()
    End Function
End Class
#End Region

#Region " SalesProductRecord "
Public Class SalesProductRecord
    Public Property ProductId As Integer
    Public Property ProductName As String
    Public Property Barcode As String
    Public Property VariantCode As String
    Public Property BatchNo As String
    ''' <summary>
    ''' These are nullable, so a product with no expiry or no tax rate holds Nothing rather than a
    ''' date or zero.
    ''' </summary>
    Public Property ExpiryDate As Date?
    Public Property QtyOnHand As Decimal
    Public Property TaxPercent As Decimal?
    Public Property SalePrice As Decimal
    Public Property DiscountPercent As Decimal
    Public Property DiscountAmount As Decimal
    Public Property NetSalePrice As Decimal
    Public Property MarketSalePrice As Decimal
    Public Property PurchasePrice As Decimal
    Public Property UnitOfMeasure As String
    Public Property IsServiceItem As Boolean
    Public Property TrackInventory As Boolean
    Public Property AlternateSaleUnit As String
    Public Property AlternateSaleQty As Decimal
    Public Property AlternateSalePrice As Decimal
End Class
#End Region

#Region " PaymentMethodReportRecord "
Public Class PaymentMethodReportRecord
    Public Property PaymentMethodId As Integer
    Public Property PaymentMethodName As String
    Public Property TransactionCount As Integer
    Public Property TotalAmount As Decimal
    Public Property AverageAmount As Decimal
End Class
#End Region
