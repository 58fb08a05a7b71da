' Manages customer follow-ups on invoices by passing calls to a repository and adding rules on
' top. The branch settings service decides whether the caller is an administrator, which the
' repository receives for invoice queries. It also decides whether a follow-up date may be posted.
' An auto-follow-up period in days, read through the repository, is used to fill in a projected
' next follow-up date for invoices shown without one. The save methods report a rejection through
' a ByRef message and a False result, and clear the message on success.
Imports Microsoft.VisualBasic
Imports System.Collections.Generic

Public Class CustomerFollowUpService
    Private ReadOnly _repository As New CustomerFollowUpRepository()
    Private ReadOnly _branchSettingsService As New BranchSettingsService()

    Public Function GetAutoDays() As Integer
        Return _repository.GetAutoDays()
    End Function

    Public Function SaveAutoDays(ByVal autoDays As Integer, ByRef validationMessage As String) As Boolean
        ' Zero is accepted and switches off the derived dates in the read methods, since they act
        ' only when the period is above zero.
        If autoDays < 0 Then
            validationMessage = "Auto follow up period cannot be negative."
            Return False
        End If

        _repository.SaveAutoDays(autoDays)
        validationMessage = Nothing
        Return True
    End Function

    Public Function GetInvoiceFollowUps(ByVal currentUser As UserIdentity, ByVal fromDate As Date?, ByVal toDate As Date?, ByVal searchText As String) As List(Of CustomerFollowUpInvoiceRecord)
        Dim rows As List(Of CustomerFollowUpInvoiceRecord) = _repository.GetInvoiceFollowUps(currentUser, _branchSettingsService.IsAdministrator(currentUser), fromDate, toDate, searchText)
        Dim autoDays As Integer = GetAutoDays()

        For Each record As CustomerFollowUpInvoiceRecord In rows
            ' Only rows with no stored next date get a derived one. With a 7-day period, an
            ' invoice dated 3 March at 15:40 gets 10 March at midnight, because the time is
            ' dropped first.
            If Not record.NextFollowUpDate.HasValue AndAlso autoDays > 0 Then
                record.NextFollowUpDate = record.InvoiceDate.Date.AddDays(autoDays)
                ' An existing status is kept here; only a blank one becomes Pending.
                If String.IsNullOrWhiteSpace(record.FollowUpStatus) Then
                    record.FollowUpStatus = "Pending"
                End If
            End If
        Next

        Return rows
    End Function

    Public Function GetInvoiceInfo(ByVal currentUser As UserIdentity, ByVal invoiceId As Integer) As CustomerFollowUpInvoiceRecord
        Dim invoice As CustomerFollowUpInvoiceRecord = _repository.GetInvoiceInfo(currentUser, invoiceId, _branchSettingsService.IsAdministrator(currentUser))
        If invoice Is Nothing Then
            Return Nothing
        End If

        Dim followUps As List(Of CustomerFollowUpRecord) = _repository.GetFollowUps(currentUser, invoiceId)
        ' This tests for the absence of any follow-up records rather than for a missing next date,
        ' and it overwrites the status with Pending.
        If followUps.Count = 0 AndAlso GetAutoDays() > 0 Then
            invoice.NextFollowUpDate = invoice.InvoiceDate.Date.AddDays(GetAutoDays())
            invoice.FollowUpStatus = "Pending"
        End If

        Return invoice
    End Function

    Public Function GetFollowUps(ByVal currentUser As UserIdentity, ByVal invoiceId As Integer) As List(Of CustomerFollowUpRecord)
        Return _repository.GetFollowUps(currentUser, invoiceId)
    End Function

    Public Function SaveFollowUp(ByVal currentUser As UserIdentity, ByVal invoiceId As Integer, ByVal followUpDate As Date, ByVal feedback As String, ByVal nextFollowUpDate As Date?, ByVal status As String, ByRef validationMessage As String) As Boolean
        If invoiceId <= 0 Then
            validationMessage = "Invoice was not found."
            Return False
        End If

        If String.IsNullOrWhiteSpace(feedback) Then
            validationMessage = "Customer feedback is required."
            Return False
        End If

        ' validationMessage is passed on ByRef, so any reason the settings service sets reaches
        ' the caller unchanged.
        If Not _branchSettingsService.CanPostTransactionDate(currentUser, followUpDate, validationMessage) Then
            Return False
        End If

        _repository.SaveFollowUp(currentUser, invoiceId, followUpDate, feedback, nextFollowUpDate, status)
        validationMessage = Nothing
        Return True
    End Function
End Class
