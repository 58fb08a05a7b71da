''' <summary>
''' Plain data holder for one navigation tile, with no validation.
''' </summary>
Public Class NavigationTileRecord
    Public Property Title As String
    Public Property Description As String
    Public Property NavigateUrl As String
End Class
