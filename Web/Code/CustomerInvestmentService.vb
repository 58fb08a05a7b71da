''' <summary>
''' Validates and saves customer investments and their sales benchmarks, and passes list, analysis
''' and dashboard reads straight through to CustomerInvestmentRepository. Each save or delete checks
''' its input in a fixed order and stops at the first failure, putting a message in the ByRef
''' validationMessage. Only when every check passes does it write through the repository and then
''' record an entry with AuditTrailService. Both collaborators are created in the constructor and
''' kept for the life of the instance. Type keys offered by GetInvestmentTypes are turned back into
''' display names by ResolveInvestmentTypeName.
''' </summary>
Public Class CustomerInvestmentService
    Private ReadOnly _repository As CustomerInvestmentRepository
    Private ReadOnly _auditService As AuditTrailService

    Public Sub New()
        _repository = New CustomerInvestmentRepository()
        _auditService = New AuditTrailService()
    End Sub

    ''' <summary>
    ''' The value strings are the type keys that ResolveInvestmentTypeName maps back to these texts.
    ''' CUSTOM is the only key for which SaveInvestment also demands a custom type name.
    ''' </summary>
    Public Function GetInvestmentTypes() As List(Of System.Web.UI.WebControls.ListItem)
        Return New List(Of System.Web.UI.WebControls.ListItem) From {
            New System.Web.UI.WebControls.ListItem("Cash bonus", "CASH_BONUS"),
            New System.Web.UI.WebControls.ListItem("Shopping voucher", "SHOPPING_VOUCHER"),
            New System.Web.UI.WebControls.ListItem("Discount support", "DISCOUNT_SUPPORT"),
            New System.Web.UI.WebControls.ListItem("Custom", "CUSTOM")
        }
    End Function

    Public Function GetCustomerOptions(currentUser As UserIdentity) As List(Of LookupItemRecord)
        Return _repository.GetCustomerOptions(currentUser)
    End Function

    ''' <summary>
    ''' Each label is the name plus the multiple, formatted with up to two decimals in invariant
    ''' culture. For example, 2.5 gives "Name (2.5x)", 3 gives "Name (3x)" and 1.256 gives "Name
    ''' (1.26x)".
    ''' </summary>
    Public Function GetBenchmarkOptions(currentUser As UserIdentity, includeInactive As Boolean) As List(Of LookupItemRecord)
        Return _repository.GetBenchmarks(currentUser, includeInactive).Select(Function(item) New LookupItemRecord With {
            .Id = item.BenchmarkId,
            .Name = item.BenchmarkName & " (" & item.ExpectedSalesMultiple.ToString("0.##", Globalization.CultureInfo.InvariantCulture) & "x)"
        }).ToList()
    End Function

    Public Function GetBenchmarks(currentUser As UserIdentity, includeInactive As Boolean) As List(Of CustomerInvestmentBenchmarkRecord)
        Return _repository.GetBenchmarks(currentUser, includeInactive)
    End Function

    Public Function GetBenchmarkById(currentUser As UserIdentity, benchmarkId As Integer) As CustomerInvestmentBenchmarkRecord
        Return _repository.GetBenchmarkById(currentUser, benchmarkId)
    End Function

    ''' <summary>
    ''' On any failed check this returns False and leaves benchmarkId as the caller passed it. On
    ''' success benchmarkId holds the id returned by the repository and validationMessage is set to
    ''' Nothing.
    ''' </summary>
    Public Function SaveBenchmark(currentUser As UserIdentity, benchmark As CustomerInvestmentBenchmarkRecord, ByRef benchmarkId As Integer, ByRef validationMessage As String) As Boolean
        If benchmark Is Nothing Then
            validationMessage = "Benchmark details are missing."
            Return False
        End If

        If String.IsNullOrWhiteSpace(benchmark.BenchmarkName) Then
            validationMessage = "Benchmark name is required."
            Return False
        End If

        If benchmark.ExpectedSalesMultiple <= 0D Then
            validationMessage = "Expected sales multiple must be greater than zero."
            Return False
        End If

        ' The name is trimmed before saving, so the stored name and the audit text both lack
        ' surrounding spaces.
        benchmark.BenchmarkName = benchmark.BenchmarkName.Trim()
        benchmarkId = _repository.SaveBenchmark(currentUser, benchmark)
        ' Create or Update is chosen from the BenchmarkId the incoming record carries: 0 logs
        ' Create and 12 logs Update. The logged key is the id the repository returned.
        _auditService.Log(currentUser, If(benchmark.BenchmarkId > 0, "Update", "Create"), "Customer Investments", "Benchmark Setup", benchmarkId.ToString(Globalization.CultureInfo.InvariantCulture), "Customer investment benchmark saved.", "Customer investment benchmark '" & benchmark.BenchmarkName & "' saved with expected multiple " & benchmark.ExpectedSalesMultiple.ToString("0.##", Globalization.CultureInfo.InvariantCulture) & "x.")
        validationMessage = Nothing
        Return True
    End Function

    Public Function GetInvestments(currentUser As UserIdentity, fromDate As Date?, toDate As Date?, accountId As Integer?, typeKey As String) As List(Of CustomerInvestmentRecord)
        Return _repository.GetInvestments(currentUser, fromDate, toDate, accountId, typeKey)
    End Function

    Public Function GetInvestmentById(currentUser As UserIdentity, investmentId As Integer) As CustomerInvestmentRecord
        Return _repository.GetInvestmentById(currentUser, investmentId)
    End Function

    ''' <summary>
    ''' Checks run in order: record, customer, dates, type, then amount. The first one that fails
    ''' sets the message and returns False without touching investmentId.
    ''' </summary>
    Public Function SaveInvestment(currentUser As UserIdentity, record As CustomerInvestmentRecord, ByRef investmentId As Integer, ByRef validationMessage As String) As Boolean
        If record Is Nothing Then
            validationMessage = "Investment details are missing."
            Return False
        End If

        If record.AccountId <= 0 Then
            validationMessage = "Select a customer."
            Return False
        End If

        ' A Date that was never set holds Date.MinValue, so that value is treated as a missing
        ' transaction date.
        If record.InvestmentDate = Date.MinValue Then
            validationMessage = "Transaction date is required."
            Return False
        End If

        If Not record.PeriodStartDate.HasValue Then
            validationMessage = "Investment period start date is required."
            Return False
        End If

        If Not record.PeriodEndDate.HasValue Then
            validationMessage = "Investment period end date is required."
            Return False
        End If

        ' The comparison uses .Date, so times of day are ignored and a one-day period (start equal
        ' to end) is allowed.
        If record.PeriodEndDate.Value.Date < record.PeriodStartDate.Value.Date Then
            validationMessage = "Investment period end date must be on or after the start date."
            Return False
        End If

        ' Both ends of the period are inclusive. With a period from the 1st to the 31st, a
        ' transaction on the 1st or the 31st passes, but one on the following day is refused.
        If record.InvestmentDate.Date < record.PeriodStartDate.Value.Date OrElse record.InvestmentDate.Date > record.PeriodEndDate.Value.Date Then
            validationMessage = "Transaction date must fall inside the investment period."
            Return False
        End If

        If String.IsNullOrWhiteSpace(record.InvestmentTypeKey) Then
            validationMessage = "Select an investment type."
            Return False
        End If

        ' The key is compared case-insensitively, so "custom" also requires a custom type name.
        If String.Equals(record.InvestmentTypeKey, "CUSTOM", StringComparison.OrdinalIgnoreCase) AndAlso String.IsNullOrWhiteSpace(record.CustomTypeName) Then
            validationMessage = "Enter a custom type name."
            Return False
        End If

        If record.InvestedAmount <= 0D Then
            validationMessage = "Invested amount must be greater than zero."
            Return False
        End If

        investmentId = _repository.SaveInvestment(currentUser, record)
        ' The display name is resolved only for the audit text, after the repository has saved the
        ' record.
        Dim typeName As String = ResolveInvestmentTypeName(record.InvestmentTypeKey, record.CustomTypeName)
        ' The amount always shows two decimals and the dates use yyyy-MM-dd in invariant culture,
        ' so the audit text does not depend on the server culture. For example, 150 is written as
        ' "150.00".
        _auditService.Log(currentUser, If(record.InvestmentId > 0, "Update", "Create"), "Customer Investments", "Investment Entry", investmentId.ToString(Globalization.CultureInfo.InvariantCulture), "Customer investment saved.", "Customer investment " & typeName & " saved for amount " & record.InvestedAmount.ToString("0.00", Globalization.CultureInfo.InvariantCulture) & " with period " & record.PeriodStartDate.Value.ToString("yyyy-MM-dd", Globalization.CultureInfo.InvariantCulture) & " to " & record.PeriodEndDate.Value.ToString("yyyy-MM-dd", Globalization.CultureInfo.InvariantCulture) & ".")
        validationMessage = Nothing
        Return True
    End Function

    ''' <summary>
    ''' A non-positive id and an id the repository cannot find both give the same "not found"
    ''' message. A blank reason is refused before the repository is queried at all.
    ''' </summary>
    Public Function DeleteInvestment(currentUser As UserIdentity, investmentId As Integer, deleteReason As String, ByRef validationMessage As String) As Boolean
        If investmentId <= 0 Then
            validationMessage = "Investment record was not found."
            Return False
        End If

        If String.IsNullOrWhiteSpace(deleteReason) Then
            validationMessage = "Delete reason is required."
            Return False
        End If

        ' The record is read first so that a missing or unreachable record is reported as a
        ' validation failure and no delete is attempted.
        Dim existing As CustomerInvestmentRecord = _repository.GetInvestmentById(currentUser, investmentId)
        If existing Is Nothing Then
            validationMessage = "Investment record was not found."
            Return False
        End If

        ' The trimmed reason is used both for the stored delete and in the audit text.
        _repository.DeleteInvestment(currentUser, investmentId, deleteReason.Trim())
        _auditService.Log(currentUser, "Delete", "Customer Investments", "Investment Entry", investmentId.ToString(Globalization.CultureInfo.InvariantCulture), "Customer investment deleted.", "Customer investment deleted. Reason: " & deleteReason.Trim())
        validationMessage = Nothing
        Return True
    End Function

    Public Function GetAnalysis(currentUser As UserIdentity, fromDate As Date?, toDate As Date?, accountId As Integer?, typeKey As String, benchmarkId As Integer?) As List(Of CustomerInvestmentAnalysisRecord)
        Return _repository.GetAnalysis(currentUser, fromDate, toDate, accountId, typeKey, benchmarkId)
    End Function

    ''' <summary>
    ''' Both dashboard lists use the same repository call and differ only in the final flag: False
    ''' here for top performers and True below for low performers.
    ''' </summary>
    Public Function GetDashboardTopPerformers(currentUser As UserIdentity, fromDate As Date?, toDate As Date?, maxRows As Integer) As List(Of CustomerInvestmentDashboardRecord)
        Return _repository.GetDashboardSummary(currentUser, fromDate, toDate, maxRows, False)
    End Function

    Public Function GetDashboardLowPerformers(currentUser As UserIdentity, fromDate As Date?, toDate As Date?, maxRows As Integer) As List(Of CustomerInvestmentDashboardRecord)
        Return _repository.GetDashboardSummary(currentUser, fromDate, toDate, maxRows, True)
    End Function

    ''' <summary>
    ''' The key is trimmed and upper-cased before matching, so " cash_bonus " gives "Cash bonus".
    ''' CUSTOM falls back to "Custom" when no name is given.
    ''' </summary>
    Public Shared Function ResolveInvestmentTypeName(typeKey As String, customTypeName As String) As String
        Select Case If(typeKey, String.Empty).Trim().ToUpperInvariant()
            Case "CASH_BONUS"
                Return "Cash bonus"
            Case "SHOPPING_VOUCHER"
                Return "Shopping voucher"
            Case "DISCOUNT_SUPPORT"
                Return "Discount support"
            Case "CUSTOM"
                Return If(String.IsNullOrWhiteSpace(customTypeName), "Custom", customTypeName.Trim())
            Case Else
                ' For an unrecognised key, a non-blank custom name is used, trimmed. Otherwise the
                ' key is returned exactly as passed, untrimmed, so a Nothing key with no custom
                ' name returns Nothing.
                Return If(String.IsNullOrWhiteSpace(customTypeName), typeKey, customTypeName.Trim())
        End Select
    End Function
End Class
