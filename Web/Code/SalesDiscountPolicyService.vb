' Reads the sales discount policy straight through from SalesDiscountPolicyRepository and checks a
' policy before saving it there. SavePolicy reports failure through its Boolean result and a ByRef
' message. It checks, in order, for a missing policy, a negative minimum margin and a non-positive
' barcode start, and only a policy that passes all three reaches the repository.
Option Strict On
Option Explicit On


Public Class SalesDiscountPolicyService
    Private ReadOnly _repository As New SalesDiscountPolicyRepository()

    Public Function GetPolicy() As SalesDiscountPolicyRecord
        Return _repository.GetPolicy()
    End Function

    Public Function SavePolicy(ByVal policy As SalesDiscountPolicyRecord,
                               ByRef validationMessage As String) As Boolean
        ' Cleared first so that a successful save leaves the caller an empty message rather than a
        ' stale one.
        validationMessage = String.Empty

        If policy Is Nothing Then
            validationMessage = "Discount policy details are required."
            Return False
        End If

        If policy.MinimumMarginPercent < 0D Then
            validationMessage = "Minimum margin percent cannot be negative."
            Return False
        End If

        ' A start of 0 fails just as a negative one does, which makes 1 the smallest accepted
        ' value.
        If policy.AutoBarcodeStartingNumber <= 0L Then
            validationMessage = "Auto barcode starting number must be greater than zero."
            Return False
        End If

        _repository.SavePolicy(policy)
        Return True
    End Function
End Class
