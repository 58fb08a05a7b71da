' Carries one help topic: a title, a summary, and lists of feature, usage-step and related-page
' strings.
Imports Microsoft.VisualBasic
Imports System.Collections.Generic

Public Class HelpGuideTopicRecord
    Public Property Title As String
    Public Property Summary As String
    Public Property Features As List(Of String)
    Public Property HowToUse As List(Of String)
    Public Property RelatedPages As List(Of String)
End Class
