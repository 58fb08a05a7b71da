''' <summary>
''' Property holder for an expense with its enterprise, branch, id, name and category.
''' </summary>
Public Class ExpenseRecord
    Public Property EnterpriseId As Integer
    Public Property BranchId As Integer
    Public Property Id As Integer
    Public Property Name As String
    Public Property ExpenseCategoryId As Integer
    Public Property ExpenseCategoryName As String
End Class
