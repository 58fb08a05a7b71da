' Backs customer receipt entry with fixed option lists, lookups and history that pass straight to
' the repository, plus guarded save and delete. Save runs its checks in a fixed order (record
' present, posting date allowed for the branch, customer, received-in account, positive amount)
' and stops at the first failure, returning False with the reason in validationMessage. Only after
' every check passes does it persist through the repository and write an audit entry.
' DeleteReceipt checks the id and reason, reloads the stored receipt so the branch delete rule is
' judged on its saved date, then deletes and audits. On success validationMessage is reset to
' Nothing.
Imports System.Web.UI.WebControls

Public Class CustomerPaymentReceiptService
    Private ReadOnly _repository As New CustomerPaymentReceiptRepository()
    Private ReadOnly _branchSettingsService As New BranchSettingsService()
    Private ReadOnly _auditService As New AuditTrailService()

    ''' <summary>
    ''' A new list is built on each call, so a caller may change it without affecting later calls.
    ''' </summary>
    Public Function GetReceiptFromCategories() As List(Of ListItem)
        Dim items As New List(Of ListItem)()
        items.Add(New ListItem("Cash", "CashAccounts"))
        items.Add(New ListItem("Bank Account", "BankAccounts"))
        Return items
    End Function

    Public Function GetChequeStatuses() As List(Of ListItem)
        Dim items As New List(Of ListItem)()
        ' Value "0" marks that no status was chosen; the real statuses use values 1 to 4.
        items.Add(New ListItem("Select status", "0"))
        items.Add(New ListItem("Waiting", "1"))
        items.Add(New ListItem("Honored", "2"))
        items.Add(New ListItem("Bounced", "3"))
        items.Add(New ListItem("Return", "4"))
        Return items
    End Function

    Public Function GetCustomerOptions(currentUser As UserIdentity) As List(Of LookupItemRecord)
        Return _repository.GetCustomerOptions(currentUser)
    End Function

    Public Function GetReceiptAccountOptions(currentUser As UserIdentity, categoryKey As String) As List(Of LookupItemRecord)
        Return _repository.GetReceiptAccountOptions(currentUser, categoryKey)
    End Function

    Public Function Save(currentUser As UserIdentity, receipt As PaymentVoucherRecord, ByRef receiptId As Integer, ByRef validationMessage As String) As Boolean
        If receipt Is Nothing Then
            validationMessage = "Receipt details are missing."
            Return False
        End If

        ' Taken before saving so the audit action reflects the record as the caller sent it: an id
        ' of 0 or less logs "Create", any other id logs "Update".
        Dim isNew As Boolean = receipt.VoucherId <= 0
        ' On refusal the branch settings service fills validationMessage through the ByRef
        ' argument, and that text is returned as is.
        If Not _branchSettingsService.CanPostTransactionDate(currentUser, receipt.VoucherDate, validationMessage) Then
            Return False
        End If

        If receipt.PaidToAccountId <= 0 Then
            validationMessage = "Select a customer."
            Return False
        End If

        If receipt.PaidFromAccountId <= 0 Then
            validationMessage = "Select a received in account."
            Return False
        End If

        ' Zero is rejected as well as negatives, so 0.00 fails here.
        If receipt.Amount <= 0D Then
            validationMessage = "Amount must be greater than zero."
            Return False
        End If

        ' receiptId is only assigned here; every failing path above leaves it as the caller passed
        ' it.
        receiptId = _repository.SaveReceipt(currentUser, receipt)
        ' The amount is written with two decimals, so 1250.5 appears as "1250.50" in the audit
        ' text.
        _auditService.Log(currentUser, If(isNew, "Create", "Update"), "Customer Receipts", "Customer Receipt", receiptId.ToString(), If(isNew, "Customer receipt created.", "Customer receipt updated."), "Customer receipt #" & receiptId.ToString() & " saved for amount " & receipt.Amount.ToString("0.00") & ".")
        validationMessage = Nothing
        Return True
    End Function

    Public Function GetReceiptHistory(currentUser As UserIdentity, fromDate As Date, toDate As Date, keyword As String) As List(Of PaymentVoucherHistoryRecord)
        Return _repository.GetReceiptHistory(currentUser, fromDate, toDate, keyword)
    End Function

    Public Function GetReceiptById(currentUser As UserIdentity, receiptId As Integer) As PaymentVoucherRecord
        Return _repository.GetReceiptById(currentUser, receiptId)
    End Function

    Public Function DeleteReceipt(currentUser As UserIdentity, receiptId As Integer, deleteReason As String, ByRef validationMessage As String) As Boolean
        ' An id of 0 or less gets the same not-found message without touching the database.
        If receiptId <= 0 Then
            validationMessage = "Payment receipt was not found."
            Return False
        End If

        If String.IsNullOrWhiteSpace(deleteReason) Then
            validationMessage = "Delete reason is required."
            Return False
        End If

        ' The stored receipt is loaded because the delete-date rule must use the saved
        ' VoucherDate, not anything the caller supplies.
        Dim receipt As PaymentVoucherRecord = _repository.GetReceiptById(currentUser, receiptId)
        If receipt Is Nothing Then
            validationMessage = "Payment receipt was not found."
            Return False
        End If

        If Not _branchSettingsService.CanDeleteTransactionDate(currentUser, receipt.VoucherDate, validationMessage) Then
            Return False
        End If

        _repository.DeleteReceipt(currentUser, receiptId, deleteReason)
        ' The reason goes into the audit text untrimmed, exactly as passed in.
        _auditService.Log(currentUser, "Delete", "Customer Receipts", "Customer Receipt", receiptId.ToString(), "Customer receipt deleted.", "Customer receipt #" & receiptId.ToString() & " deleted. Reason: " & deleteReason)
        validationMessage = Nothing
        Return True
    End Function
End Class
