Imports Xunit

' Rules of the services and records that every page rests on, checked without a database.
Public Class RulesTests
    <Fact>
    Public Sub FormsTicketDataRoundTripsUserTokenAndRoles()
        ' Serializes user 12, a token and two roles, then reads them back; the padded " Sales "
        ' must come back trimmed.
        Dim data = FormsAuthTicketData.Deserialize(FormsAuthTicketData.Serialize(12, "abc", {"Admin", " Sales "}))
        Assert.Equal(12, data.UserId)
        Assert.Equal("abc", data.SessionToken)
        Assert.Equal({"Admin", "Sales"}, data.Roles.ToArray())
        ' A first field that is not a number gives user id 0 rather than an error.
        Assert.Equal(0, FormsAuthTicketData.Deserialize("x|t|").UserId)
        ' An empty ticket string still yields an empty, non-null role list.
        Assert.Empty(FormsAuthTicketData.Deserialize("").Roles)
    End Sub

    <Fact>
    Public Sub PermissionAndRoleChecksIgnoreCaseAndRefuseBlank()
        Dim user As New UserIdentity() With {.RoleName = "Cashier", .PermissionKeys = New List(Of String) From {"SALES_VIEW"}}
        ' Permission keys match regardless of case: the lower-case key finds "SALES_VIEW".
        Assert.True(user.HasPermission("sales_view"))
        Assert.False(user.HasPermission(""))
        Assert.False(user.HasPermission("SALES_VOID"))
        Assert.True(user.HasRole("cashier"))
        ' A role name of only whitespace matches nothing.
        Assert.False(user.HasRole(" "))
    End Sub

    <Fact>
    Public Sub BuiltInAdminHoldsEveryPermissionTheCodeChecks()
        Dim admin = New UserRepository().FindByUserName("admin", False)
        ' Every key in the catalogue must pass for the built-in admin; the key doubles as the
        ' failure message.
        For Each key In SecurityBootstrapService.AllPermissionKeys
            Assert.True(admin.HasPermission(key), key)
        Next
    End Sub

    <Fact>
    Public Sub DiscountPolicyRefusesNegativeMarginAndNonPositiveBarcodeStart()
        Dim service As New SalesDiscountPolicyService()
        Dim message As String = Nothing
        ' Each call breaks exactly one rule and checks that rule's message; a null record is
        ' refused before any field is looked at.
        Assert.False(service.SavePolicy(Nothing, message))
        Assert.Equal("Discount policy details are required.", message)
        Assert.False(service.SavePolicy(New SalesDiscountPolicyRecord() With {.MinimumMarginPercent = -1D, .AutoBarcodeStartingNumber = 1}, message))
        Assert.Equal("Minimum margin percent cannot be negative.", message)
        Assert.False(service.SavePolicy(New SalesDiscountPolicyRecord() With {.MinimumMarginPercent = 0D, .AutoBarcodeStartingNumber = 0}, message))
        Assert.Equal("Auto barcode starting number must be greater than zero.", message)
    End Sub
End Class
