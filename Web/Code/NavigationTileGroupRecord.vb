''' <summary>
''' Titled, described group of navigation tiles; Tiles stays Nothing until assigned.
''' </summary>
Public Class NavigationTileGroupRecord
    Public Property Title As String
    Public Property Description As String
    Public Property Tiles As List(Of NavigationTileRecord)
End Class
