' Carries one AI help reply's answer text, source and error flag.
Imports System

Public Class AiHelpReplyRecord
    Public Property Answer As String
    Public Property Source As String
    Public Property IsError As Boolean
End Class
