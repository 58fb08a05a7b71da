' Holds one damage entry's header fields with its line items. The creation and modification times
' are nullable, so either can be empty.
Option Strict On
Option Explicit On

Imports System
Imports System.Collections.Generic

Public Class DamageItemRecord
    Public Property DamageId As Integer
    Public Property SerialId As Integer
    Public Property EntryDate As Date
    Public Property Remarks As String
    Public Property TotalAmount As Decimal
    Public Property LoginId As Integer
    Public Property LoginName As String
    Public Property CreatedOn As Date?
    Public Property ModifiedOn As Date?
    ''' <summary>
    ''' Nothing until a caller assigns a list, because the class never creates one itself.
    ''' </summary>
    Public Property Lines As List(Of DamageItemLineRecord)
End Class
