' Validates payment vouchers and passes them to a repository. It also supplies the fixed dropdown
' lists the voucher page needs and forwards lookup, history and single-voucher reads unchanged.
' Save and DeleteVoucher run their checks in a fixed order, including a branch-settings date
' check, then write through the repository and record an audit entry. A failed check returns False
' with a message in the ByRef validationMessage; success returns True and clears it.
Imports System.Web.UI.WebControls

Public Class PaymentVoucherService
    ''' <summary>
    ''' Each service instance creates its own repository, branch-settings service and audit service.
    ''' </summary>
    Private ReadOnly _repository As New PaymentVoucherRepository()
    Private ReadOnly _branchSettingsService As New BranchSettingsService()
    Private ReadOnly _auditService As New AuditTrailService()

    ''' <summary>
    ''' Text is what the user sees, and Value is the key passed to GetPaidToOptions. The two differ
    ''' for several entries, such as "Fixed Asset" with the key "FixedAssets".
    ''' </summary>
    Public Function GetPaidToCategories() As List(Of ListItem)
        Return New List(Of ListItem) From {
            New ListItem("Customer", "Customer"),
            New ListItem("Supplier", "Supplier"),
            New ListItem("Expenses", "Expenses"),
            New ListItem("Employee", "Employee"),
            New ListItem("Investor", "Investor"),
            New ListItem("Miscellaneous Categories", "MiscellaneousCategories"),
            New ListItem("Fixed Asset", "FixedAssets"),
            New ListItem("Bank Account", "BankAccounts")
        }
    End Function

    Public Function GetPaidFromCategories() As List(Of ListItem)
        Return New List(Of ListItem) From {
            New ListItem("Cash", "CashAccounts"),
            New ListItem("Bank Account", "BankAccounts")
        }
    End Function

    ''' <summary>
    ''' Value "0" is the placeholder entry; the real statuses are the strings "1" to "4".
    ''' </summary>
    Public Function GetChequeStatuses() As List(Of ListItem)
        Return New List(Of ListItem) From {
            New ListItem("Select status", "0"),
            New ListItem("Waiting", "1"),
            New ListItem("Honored", "2"),
            New ListItem("Bounced", "3"),
            New ListItem("Return", "4")
        }
    End Function

    Public Function GetPaidToOptions(currentUser As UserIdentity, categoryKey As String) As List(Of LookupItemRecord)
        Return _repository.GetPaidToOptions(currentUser, categoryKey)
    End Function

    Public Function GetPaidFromOptions(currentUser As UserIdentity, categoryKey As String) As List(Of LookupItemRecord)
        Return _repository.GetPaidFromOptions(currentUser, categoryKey)
    End Function

    Public Function Save(currentUser As UserIdentity, voucher As PaymentVoucherRecord, ByRef voucherId As Integer, ByRef validationMessage As String) As Boolean
        If voucher Is Nothing Then
            validationMessage = "Voucher details are missing."
            Return False
        End If

        ' Computed before saving because SaveVoucher supplies the id afterwards. Zero or a
        ' negative id means a new voucher.
        Dim isCreate As Boolean = voucher.VoucherId <= 0

        ' The date check runs first, so its message takes priority over the account and amount
        ' messages. On failure, whatever message it produced is returned unchanged.
        If Not _branchSettingsService.CanPostTransactionDate(currentUser, voucher.VoucherDate, validationMessage) Then
            Return False
        End If

        If voucher.PaidToAccountId <= 0 Then
            validationMessage = "Select a paid to account."
            Return False
        End If

        If voucher.PaidFromAccountId <= 0 Then
            validationMessage = "Select a paid from account."
            Return False
        End If

        If voucher.Amount <= 0D Then
            validationMessage = "Amount must be greater than zero."
            Return False
        End If

        ' voucherId is assigned only on this path, so early returns leave the caller's value
        ' unchanged.
        voucherId = _repository.SaveVoucher(currentUser, voucher)
        ' The entry is logged only after the save returns. The amount is shown with two decimals,
        ' so 1234.5 appears as 1234.50.
        _auditService.Log(currentUser,
                          If(isCreate, "Create", "Update"),
                          "Payment Vouchers",
                          "Payment Voucher",
                          voucherId.ToString(),
                          If(isCreate, "Payment voucher created.", "Payment voucher updated."),
                          "Payment voucher #" & voucherId.ToString() & " saved for amount " & voucher.Amount.ToString("0.00") & ".")
        ' Clears validationMessage so a successful call does not return text left by the date
        ' check.
        validationMessage = Nothing
        Return True
    End Function

    Public Function GetVoucherHistory(currentUser As UserIdentity, fromDate As Date, toDate As Date, keyword As String) As List(Of PaymentVoucherHistoryRecord)
        Return _repository.GetVoucherHistory(currentUser, fromDate, toDate, keyword)
    End Function

    Public Function GetVoucherById(currentUser As UserIdentity, voucherId As Integer) As PaymentVoucherRecord
        Return _repository.GetVoucherById(currentUser, voucherId)
    End Function

    Public Function DeleteVoucher(currentUser As UserIdentity, voucherId As Integer, deleteReason As String, ByRef validationMessage As String) As Boolean
        If voucherId <= 0 Then
            validationMessage = "Payment voucher was not found."
            Return False
        End If

        If String.IsNullOrWhiteSpace(deleteReason) Then
            validationMessage = "Delete reason is required."
            Return False
        End If

        ' The voucher is loaded so the delete-date rule is checked against the stored VoucherDate
        ' rather than a date the caller supplies.
        Dim voucher = _repository.GetVoucherById(currentUser, voucherId)
        If voucher Is Nothing Then
            validationMessage = "Payment voucher was not found."
            Return False
        End If

        If Not _branchSettingsService.CanDeleteTransactionDate(currentUser, voucher.VoucherDate, validationMessage) Then
            Return False
        End If

        ' The reason is stored and logged untrimmed.
        _repository.DeleteVoucher(currentUser, voucherId, deleteReason)
        _auditService.Log(currentUser,
                          "Delete",
                          "Payment Vouchers",
                          "Payment Voucher",
                          voucherId.ToString(),
                          "Payment voucher deleted.",
                          "Payment voucher #" & voucherId.ToString() & " deleted. Reason: " & deleteReason)
        validationMessage = Nothing
        Return True
    End Function
End Class
