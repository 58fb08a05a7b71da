''' <summary>
''' Passes transaction-list queries to the repository. canUndo is True only for a non-null user with
''' REPORTS_VIEW or SECURITY_MANAGE; a Nothing user still reaches the repository, with False.
''' </summary>
Public Class TransactionService
    Private ReadOnly _repository As TransactionRepository

    Public Sub New()
        _repository = New TransactionRepository()
    End Sub

    Public Function GetTransactions(currentUser As UserIdentity, fromDate As Date?, toDate As Date?, invoiceType As Integer?, searchText As String) As List(Of TransactionListRecord)
        Dim canUndo = currentUser IsNot Nothing AndAlso (currentUser.HasPermission("REPORTS_VIEW") OrElse currentUser.HasPermission("SECURITY_MANAGE"))
        Return _repository.GetTransactions(currentUser, fromDate, toDate, invoiceType, searchText, canUndo)
    End Function

End Class
