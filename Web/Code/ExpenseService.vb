' Validates expense records for the signed-in user and passes them to an ExpenseRepository this
' class creates, with every call scoped by the user's enterprise and branch. Save stops at the
' first failed check and reports it through a ByRef message, which is cleared on success.
Imports System
Imports System.Collections.Generic

Public Class ExpenseService

    Private ReadOnly _repository As New ExpenseRepository()

    Public Function GetExpenses(currentUser As UserIdentity) As List(Of ExpenseRecord)
        Return _repository.GetExpenses(currentUser.EnterpriseId, currentUser.BranchId)
    End Function

    Public Function GetExpense(currentUser As UserIdentity, id As Integer) As ExpenseRecord
        Return _repository.GetExpense(currentUser.EnterpriseId, currentUser.BranchId, id)
    End Function

    Public Function GetExpenseCategories(currentUser As UserIdentity) As List(Of LookupItemRecord)
        Return _repository.GetExpenseCategories(currentUser.EnterpriseId, currentUser.BranchId)
    End Function

    Public Function Save(currentUser As UserIdentity, record As ExpenseRecord, ByRef validationMessage As String) As Boolean
        If record Is Nothing Then
            validationMessage = "Expense details are missing."
            Return False
        End If

        ' The name is checked but not trimmed, so surrounding spaces reach the duplicate check and
        ' the stored record.
        If String.IsNullOrWhiteSpace(record.Name) Then
            validationMessage = "Expense name is required."
            Return False
        End If

        If record.ExpenseCategoryId <= 0 Then
            validationMessage = "Select an expense category."
            Return False
        End If

        ' Uniqueness is per enterprise and branch. The check runs before a new id is assigned, so
        ' a new record still carries its zero or negative id at this point.
        If _repository.NameExists(currentUser.EnterpriseId, currentUser.BranchId, record.Name, record.Id) Then
            validationMessage = "An expense with the same name already exists."
            Return False
        End If

        record.EnterpriseId = currentUser.EnterpriseId
        record.BranchId = currentUser.BranchId
        ' Any id of zero or less counts as new and gets the next id from the repository before
        ' saving.
        If record.Id <= 0 Then
            record.Id = _repository.GetNextId(currentUser.EnterpriseId, currentUser.BranchId)
        End If

        _repository.Save(record)
        validationMessage = Nothing
        Return True
    End Function

    Public Function Delete(currentUser As UserIdentity, id As Integer, ByRef validationMessage As String) As Boolean
        ' Only the id is checked here, and no usage check is made before the record is removed.
        If id <= 0 Then
            validationMessage = "Select an expense before deleting."
            Return False
        End If

        _repository.Delete(currentUser.EnterpriseId, currentUser.BranchId, id)
        validationMessage = Nothing
        Return True
    End Function

End Class
