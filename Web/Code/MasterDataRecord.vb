''' <summary>
''' Plain data holder for one master-data row, scoped by enterprise and branch.
''' </summary>
Public Class MasterDataRecord
    Public Property EnterpriseId As Integer
    Public Property BranchId As Integer
    Public Property Id As Integer
    Public Property Name As String
    Public Property Abbreviation As String
End Class
