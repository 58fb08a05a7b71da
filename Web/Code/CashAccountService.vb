' Validates cash account records (customer records) for the signed-in user and passes them to a
' repository this class creates, with every read scoped by the user's enterprise and branch. Save
' and Delete report failure through a ByRef message that is cleared to Nothing on success, so
' callers should check the returned Boolean first.
Imports System.Collections.Generic

Public Class CashAccountService

    Private ReadOnly _repository As New CashAccountRepository()

    Public Function GetCashAccounts(currentUser As UserIdentity) As List(Of CustomerRecord)
        Return _repository.GetCashAccounts(currentUser.EnterpriseId, currentUser.BranchId)
    End Function

    Public Function GetSalesPaymentCashAccounts(currentUser As UserIdentity) As List(Of CustomerRecord)
        Return _repository.GetSalesPaymentCashAccounts(currentUser.EnterpriseId, currentUser.BranchId)
    End Function

    Public Function GetCashAccount(currentUser As UserIdentity, accountId As Integer) As CustomerRecord
        Return _repository.GetCashAccount(currentUser.EnterpriseId, currentUser.BranchId, accountId)
    End Function

    Public Function Save(currentUser As UserIdentity, account As CustomerRecord, ByRef validationMessage As String) As Boolean
        ' Trimming comes before validation, so a whitespace-only name fails as empty and null
        ' fields become empty strings. The duplicate check also sees the trimmed name. The
        ' caller's object is changed even when Save returns False.
        account.Name = SafeTrim(account.Name)
        account.PhoneNo = SafeTrim(account.PhoneNo)
        account.MobileNo = SafeTrim(account.MobileNo)
        account.Address = SafeTrim(account.Address)
        If String.IsNullOrWhiteSpace(account.Name) Then
            validationMessage = "Cash account name is required."
            Return False
        End If
        ' Uniqueness is checked across the whole enterprise, not per branch, with the account's
        ' own AccountId passed along.
        If _repository.NameExists(currentUser.EnterpriseId, account.Name, account.AccountId) Then
            validationMessage = "Cash account name already exists."
            Return False
        End If
        ' Enterprise, branch, creator and entry time are overwritten on every save, including
        ' edits of an existing account, so values set by the caller do not survive.
        account.EnterpriseId = currentUser.EnterpriseId
        account.BranchId = currentUser.BranchId
        account.CreatedByLoginId = currentUser.UserId
        account.EntryTime = DateTime.Now
        ' Only an AccountId of exactly 0 gets a new id, from the repository as it saves.
        _repository.Save(account)
        validationMessage = Nothing
        Return True
    End Function

    Public Function Delete(currentUser As UserIdentity, accountId As Integer, ByRef validationMessage As String) As Boolean
        If accountId <= 0 Then
            validationMessage = "Select a cash account first."
            Return False
        End If
        ' When CanDelete refuses, the caller gets whatever validationMessage holds after that
        ' call, because Delete adds no message of its own. The removal itself is scoped by
        ' enterprise only.
        If Not _repository.CanDelete(currentUser.EnterpriseId, currentUser.BranchId, accountId, validationMessage) Then
            Return False
        End If
        _repository.Delete(currentUser.EnterpriseId, accountId)
        validationMessage = Nothing
        Return True
    End Function

    Private Function SafeTrim(value As String) As String
        If value Is Nothing Then Return String.Empty
        Return value.Trim()
    End Function

End Class
