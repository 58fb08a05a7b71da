''' <summary>
''' Plain data holder for one dashboard link: key, title, description and target URL.
''' </summary>
Public Class AnalyticsDashboardLinkRecord
    Public Property [Key] As String
    Public Property Title As String
    Public Property Description As String
    Public Property NavigateUrl As String
End Class
