Imports Xunit

' Services of part 001 reading and writing through SqlClient against the database stand-in, so that a
' broken T-SQL translation fails here.
Public Class DatabaseTests
    ''' <summary>
    ''' One identity serves every call in this class; its enterprise and branch of 0 scope each read
    ''' and write below.
    ''' </summary>
    Private Shared ReadOnly User As New UserIdentity() With {.UserId = 1, .EnterpriseId = 0, .BranchId = 0}

    <Fact>
    Public Sub AccountCategorySavesListsRefusesDuplicateAndDeletes()
        Dim service As New AccountCategoryService()
        ' The eight hex digits of a new Guid make the name unique per run, so the duplicate check
        ' on the upper-cased name can only meet the row saved here.
        Dim name = "Wholesale " & Guid.NewGuid().ToString("N").Substring(0, 8)
        Dim message As String = Nothing
        ' The name is saved with spaces around it, but the lookup below matches the bare name, so
        ' the test passes only if Save trims it; a refusal's text comes back through message.
        Assert.True(service.Save(User, New AccountCategoryRecord() With {.CategoryName = "  " & name & " ", .AppliesToCustomer = True}, message), message)

        Dim saved = service.GetCategories(User, False, "Customer").Single(Function(c) c.CategoryName = name)
        Assert.True(saved.AppliesToCustomer)
        Assert.False(saved.AppliesToSupplier)
        Assert.Equal(name, service.GetCategory(User, saved.CategoryId).CategoryName)

        ' SQL Server compares names case-insensitively.
        Assert.False(service.Save(User, New AccountCategoryRecord() With {.CategoryName = name.ToUpperInvariant(), .AppliesToSupplier = True}, message))
        ' The refusal reason comes back through the same message argument that Save fills on
        ' failure.
        Assert.Equal("Category name already exists.", message)

        Assert.True(service.Delete(User, saved.CategoryId, message))
        ' After the delete, even the listing called with True no longer holds the id.
        Assert.DoesNotContain(service.GetCategories(User, True, "Customer"), Function(c) c.CategoryId = saved.CategoryId)
    End Sub

    <Fact>
    Public Sub AccountCategoryChecksComeBeforeTheDatabase()
        Dim service As New AccountCategoryService()
        Dim message As String = Nothing
        ' A name of a single space counts as missing, and the later calls show that the area and
        ' selection checks each have their own message.
        Assert.False(service.Save(User, New AccountCategoryRecord() With {.CategoryName = " ", .AppliesToCustomer = True}, message))
        Assert.Equal("Category name is required.", message)
        Assert.False(service.Save(User, New AccountCategoryRecord() With {.CategoryName = "Any"}, message))
        Assert.Equal("Select at least one applicable area.", message)
        Assert.False(service.Delete(User, 0, message))
        Assert.Equal("Select a category first.", message)
    End Sub

    <Fact>
    Public Sub FollowUpDaysAreInsertedThenUpdatedByKey()
        Dim repository As New CustomerFollowUpRepository()
        ' The current value is kept so that the Finally block puts the shared setting back
        ' whatever the asserts do.
        Dim original = repository.GetAutoDays()
        Try
            repository.SaveAutoDays(9)
            Assert.Equal(9, repository.GetAutoDays())
            ' A negative count is stored as 0: -4 is read back as 0.
            repository.SaveAutoDays(-4)
            Assert.Equal(0, repository.GetAutoDays())
        Finally
            repository.SaveAutoDays(original)
        End Try
    End Sub
End Class
