''' <summary>
''' Minimal id-and-name pair for lookup lists.
''' </summary>
Public Class LookupItemRecord
    Public Property Id As Integer
    Public Property Name As String
End Class
