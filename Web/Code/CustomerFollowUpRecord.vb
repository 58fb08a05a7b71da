' Carries one follow-up row as read by the repository; NextFollowUpDate and EntryTime are nullable
' because their columns can hold NULL.
Imports System

Public Class CustomerFollowUpRecord
    Public Property FollowUpId As Integer
    Public Property InvoiceId As Integer
    Public Property FollowUpDate As DateTime
    Public Property Feedback As String
    Public Property NextFollowUpDate As DateTime?
    Public Property Status As String
    Public Property LoginId As Integer
    Public Property LoginName As String
    Public Property EntryTime As DateTime?
End Class
