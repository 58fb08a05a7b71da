Imports System.Data.SqlClient
Imports System.Net
Imports System.Text.RegularExpressions
Imports Xunit

' Customers, suppliers, employees, products, fixed assets and the security screens, driven through
' the running site as the built-in admin (EnterpriseId 0, BranchId 0). What these pages read but
' other pages write is made through those pages' services (account categories, product groups) or,
' for invoices and vouchers, with SQL.
Public Class MasterDataTests
    ''' <summary>
    ''' Eight hex digits from a new GUID, shared by every test in the run. Names, mobiles, barcodes,
    ''' logins and keys built from it stay apart from earlier runs' rows. Tests within one run keep
    ''' apart through their own prefixes (" A ", " B ", "M1", "MD2" and so on).
    ''' </summary>
    Private Shared ReadOnly Suffix As String = Guid.NewGuid().ToString("N").Substring(0, 8)

    ' ---- Customers, suppliers, employees ----

    <Theory>
    <InlineData("Customers", "Customer")>
    <InlineData("Suppliers", "Supplier")>
    <InlineData("Employees", "Employee")>
    Public Sub AccountPageSavesFindsOpensAndDeletes(folder As String, kind As String)
        ' AccountPage creates the run's account category before loading the page, so the category
        ' dropdown lists it when SaveAccount picks it by text.
        Dim site = AccountPage(folder)
        Dim name = kind & " A " & Suffix
        ' The mobile and email are built from Suffix, so later assertions can find exactly this
        ' account's values.
        SaveAccount(site, kind, name, "0300" & Suffix, "a" & Suffix & "@example.com")
        Assert.Contains(kind & " saved successfully.", site.Text("lblMessage"))

        ' The search is raised by the textbox's own postback (eventTarget) rather than a button.
        site.Post(New Dictionary(Of String, String) From {{"txt" & kind & "Search", name}}, eventTarget:="txt" & kind & "Search")
        Assert.Contains(name, site.Text("gv" & folder))
        ' Exactly one row-select link must remain, which proves the search narrowed the grid to
        ' the account just saved. The pattern expects the apostrophe HTML-encoded as &#39; in the
        ' rendered onclick.
        Assert.Single(Regex.Matches(site.Html, "__doPostBack\(&#39;[^&]*btnRowSelect"))
        ' RowTarget returns the postback target of the grid row showing the name. Posting it opens
        ' that account into the form fields read below.
        site.Post(Nothing, eventTarget:=RowTarget(site, name))
        Assert.Equal(name, site.Field("txtName"))
        Assert.Equal("a" & Suffix & "@example.com", site.Field("txtEmailAddress"))

        ' Delete acts on the account opened by the row click above.
        site.Post(Nothing, "btnDelete")
        Assert.Contains(kind & " deleted successfully.", site.Text("lblMessage"))
        ' The search is repeated so the grid is rebuilt after the delete.
        site.Post(New Dictionary(Of String, String) From {{"txt" & kind & "Search", name}}, eventTarget:="txt" & kind & "Search")
        Assert.DoesNotContain(name, site.Text("gv" & folder))
    End Sub

    <Theory>
    <InlineData("Customers", "Customer", "Customer name already exists.")>
    <InlineData("Suppliers", "Supplier", "Another account with this name already exists.")>
    <InlineData("Employees", "Employee", "Another account with this name already exists.")>
    Public Sub AccountSaveRefusesMissingNameOrCategoryDuplicateNameAndBadEmail(folder As String, kind As String, duplicateMessage As String)
        ' " B " keeps this theory's names apart from the first theory's " A " accounts under the
        ' same Suffix.
        Dim site = AccountPage(folder)
        Dim name = kind & " B " & Suffix
        ' A first save with blank mobile and email shows that both fields are optional.
        SaveAccount(site, kind, name, "", "")
        Assert.Contains(kind & " saved successfully.", site.Text("lblMessage"))

        ' The required-name message is looked for in the whole page text, not only lblMessage.
        SaveAccount(site, kind, "", "", "")
        Assert.Contains(kind & " name is required.", site.PlainText)
        ' The name " x" is new, so only the empty category choice can fail this save.
        site.Post(New Dictionary(Of String, String) From {{"txtName", name & " x"}, {"ddl" & kind & "Category", ""}}, "btnSave")
        Assert.Contains(kind & " category is required.", site.PlainText)
        ' Saving the same name again hits the duplicate rule. The wording differs per page, so
        ' InlineData passes it in.
        SaveAccount(site, kind, name, "", "")
        Assert.Contains(duplicateMessage, site.Text("lblMessage"))
        ' The name " y" is new and the email is the only bad field. The second assert shows
        ' nothing was saved.
        SaveAccount(site, kind, name & " y", "", "not-an-email")
        Assert.Contains("valid email address", site.PlainText)
        Assert.DoesNotContain("saved successfully", site.PlainText)
    End Sub

    <Fact>
    Public Sub SupplierWithoutACategoryOpensWithNoCategoryChosen()
        Dim site = AccountPage("Suppliers")
        Dim name = "Supplier C " & Suffix
        ' Both suppliers are saved with the category. Only the second has it removed below, so
        ' that supplier looks like a row this page never wrote.
        SaveAccount(site, "Supplier", name & " 1", "", "")
        SaveAccount(site, "Supplier", name & " 2", "", "")
        ' SQL clears the category, because the page itself always requires one.
        Sql("UPDATE Accounts SET MasterCategoryId = NULL WHERE Name = @p0", name & " 2")
        ' Both names share this prefix, so the search lists both rows.
        site.Post(New Dictionary(Of String, String) From {{"txtSupplierSearch", name}}, eventTarget:="txtSupplierSearch")
        ' The supplier that has a category is opened first. Opening the second afterwards
        ' therefore also shows that the dropdown does not keep the previous selection.
        site.Post(Nothing, eventTarget:=RowTarget(site, name & " 1"))
        Assert.NotEqual("", site.Field("ddlSupplierCategory"))
        site.Post(Nothing, eventTarget:=RowTarget(site, name & " 2"))
        Assert.Equal("", site.Field("ddlSupplierCategory"))
    End Sub

    <Fact>
    Public Sub CustomerMobileMustBeUniqueInTheBranch()
        Dim site = AccountPage("Customers")
        Dim mobile = "0399" & Suffix
        ' The two names differ but the mobile is the same, so only the mobile rule can refuse the
        ' second save.
        SaveAccount(site, "Customer", "Customer M1 " & Suffix, mobile, "")
        Assert.Contains("Customer saved successfully.", site.Text("lblMessage"))
        SaveAccount(site, "Customer", "Customer M2 " & Suffix, mobile, "")
        Assert.Contains("Customer mobile number already exists.", site.Text("lblMessage"))
    End Sub

    <Fact>
    Public Sub CustomerDeleteIsRefusedWhileAnInvoiceOrVoucherUsesIt()
        Dim site = AccountPage("Customers")
        Dim name = "Customer D " & Suffix
        SaveAccount(site, "Customer", name, "", "")
        ' Sql returns the scalar as Object, hence CInt. EnterpriseId 0 matches the admin that
        ' saved the account.
        Dim accountId = CInt(Sql("SELECT Id FROM Accounts WHERE EnterpriseId = 0 AND Name = @p0", name))
        ' Random.Next(99999999) gives 0 to 99,999,998, so ids fall between 900,000,000 and
        ' 999,999,998. That is still inside Int32. For example, Next returning 12345 gives
        ' 900012345.
        Dim documentId = 900000000 + New Random().Next(99999999)
        Try
            ' An invoice header pointing at the customer, with only the columns this statement
            ' sets and Deleted = 0.
            Sql("INSERT INTO Invoice01 (EnterpriseId, BranchId, Id, InvoiceType, AccountId, Deleted) VALUES (0, 0, @p0, 1, @p1, 0)", documentId, accountId)
            ' OpenAccount reloads the page and selects the customer, so the delete below targets
            ' it.
            OpenAccount(site, "Customer", "Customers", name)
            site.Post(Nothing, "btnDelete")
            Assert.Contains("Cannot delete this customer because related records exist in invoices.", site.Text("lblMessage"))

            ' The invoice is removed before the voucher is added, so the second refusal can come
            ' only from the voucher. The voucher reuses the same id and names the customer as
            ' DrAccountId.
            Sql("DELETE FROM Invoice01 WHERE EnterpriseId = 0 AND Id = @p0", documentId)
            Sql("INSERT INTO Vouchers (EnterpriseId, BranchId, Id, VoucherType, DrAccountId, Deleted) VALUES (0, 0, @p0, 1, @p1, 0)", documentId, accountId)
            ' No reopen here: the test expects the form to still hold the customer after the
            ' refused delete.
            site.Post(Nothing, "btnDelete")
            Assert.Contains("Cannot delete this customer because related records exist in vouchers.", site.Text("lblMessage"))
        Finally
            ' Cleanup runs whichever assertion failed. The invoice delete is repeated because the
            ' try block may have stopped before its own delete. A DELETE that matches no row does
            ' nothing.
            Sql("DELETE FROM Invoice01 WHERE EnterpriseId = 0 AND Id = @p0", documentId)
            Sql("DELETE FROM Vouchers WHERE EnterpriseId = 0 AND BranchId = 0 AND Id = @p0", documentId)
        End Try
        ' With both linked rows gone the delete succeeds. This shows the refusals came only from
        ' them, and again relies on the form still holding the customer.
        site.Post(Nothing, "btnDelete")
        Assert.Contains("Customer deleted successfully.", site.Text("lblMessage"))
    End Sub

    ' ---- Products ----

    <Fact>
    Public Sub ProductsPageSavesAFamilyAndItsVariantThenDeletesTheVariant()
        Dim site = SiteClient.SignedIn()
        Dim family = "Family A " & Suffix
        ' SaveFamily opens ProductsIndex.aspx itself and creates the group, sub group and company
        ' lookups on first use.
        SaveFamily(site, family)
        Assert.Contains("Product family saved.", site.Text("lblFamilyMessage"))

        ' A fresh GET clears the form, so finding and opening the family is done through the
        ' search and not through state left by the save.
        site.Get("/ProductsIndex.aspx")
        site.Post(New Dictionary(Of String, String) From {{"txtFamilySearch", family}}, "btnSearchFamilies")
        site.Post(Nothing, eventTarget:=RowTarget(site, family))
        Assert.Equal(family, site.Field("txtFamilyName"))

        ' A barcode of Nothing leaves automatic barcodes on. Sale 15 above purchase 10 satisfies
        ' the price rule.
        SaveVariant(site, "Small " & Suffix, Nothing, "10", "15", "pcs")
        Assert.Contains("Variant saved.", site.Text("lblVariantMessage"))
        Assert.Contains("Small " & Suffix, site.Text("gvVariants"))
        ' RowTarget scans every grid on the page, so the variant name alone must identify the row.
        site.Post(Nothing, eventTarget:=RowTarget(site, "Small " & Suffix))
        Assert.Equal("Small " & Suffix, site.Field("txtVariantName"))
        site.Post(Nothing, "btnDeleteVariant")
        Assert.Contains("Variant deleted.", site.Text("lblVariantMessage"))
        Assert.DoesNotContain("Small " & Suffix, site.Text("gvVariants"))
    End Sub

    <Fact>
    Public Sub FamilySaveRefusesMissingNameMissingLookupsAndDuplicateName()
        Dim site = SiteClient.SignedIn()
        Dim family = "Family B " & Suffix
        SaveFamily(site, family)
        Assert.Contains("Product family saved.", site.Text("lblFamilyMessage"))

        site.Get("/ProductsIndex.aspx")
        ' A single space must count as a missing name.
        site.Post(New Dictionary(Of String, String) From {{"txtFamilyName", " "}}, "btnSaveFamily")
        Assert.Contains("Family name is required.", site.Text("lblFamilyMessage"))
        ' A Nothing value is how this file clears a field; the same is done to checkboxes
        ' elsewhere. Here it leaves the group unselected while the name is new.
        site.Post(New Dictionary(Of String, String) From {{"txtFamilyName", family & " x"}, {"ddlGroup", Nothing}}, "btnSaveFamily")
        Assert.Contains("Select group, sub group, and company for the product family.", site.Text("lblFamilyMessage"))
        ' The family saved above is saved again under the same name.
        SaveFamily(site, family)
        Assert.Contains("Family name already exists.", site.Text("lblFamilyMessage"))
    End Sub

    <Fact>
    Public Sub VariantSaveChecksPricesUnitsAlternateUnitAndDuplicateBarcode()
        Dim site = SiteClient.SignedIn()
        ' No search follows. The variant saves below rely on SaveFamily leaving the new family
        ' open.
        SaveFamily(site, "Family C " & Suffix)
        Dim barcode = "MD" & Suffix
        ' A given barcode makes SaveVariant switch automatic barcodes off first, so this exact
        ' value is stored and can be duplicated later.
        SaveVariant(site, "Base " & Suffix, barcode, "10", "12", "pcs")
        Assert.Contains("Variant saved.", site.Text("lblVariantMessage"))

        ' Equal prices (10 and 10) are refused, so sale must be strictly greater than purchase.
        SaveVariant(site, "Cheap " & Suffix, "MD2" & Suffix, "10", "10", "pcs")
        Assert.Contains("Sale price must be greater than purchase price.", site.Text("lblVariantMessage"))
        ' A blank unit fails while the prices are valid.
        SaveVariant(site, "NoUnit " & Suffix, "MD3" & Suffix, "10", "12", "")
        Assert.Contains("Unit of measure is required.", site.Text("lblVariantMessage"))
        ' The alternate unit is set with a quantity of 0, so the quantity rule fires before the
        ' price rule.
        SaveVariant(site, "Box " & Suffix, "MD4" & Suffix, "10", "12", "pcs", New Dictionary(Of String, String) From {{"txtAlternateSaleUnit", "box"}, {"txtAlternateSaleQty", "0"}})
        Assert.Contains("Alternate sale qty must be greater than zero.", site.Text("lblVariantMessage"))
        ' Quantity 6 passes and price 0 fails. The name "Box" can be reused because the previous
        ' attempt did not save.
        SaveVariant(site, "Box " & Suffix, "MD4" & Suffix, "10", "12", "pcs", New Dictionary(Of String, String) From {{"txtAlternateSaleUnit", "box"}, {"txtAlternateSaleQty", "6"}, {"txtAlternateSalePrice", "0"}})
        Assert.Contains("Alternate sale price must be greater than zero.", site.Text("lblVariantMessage"))
        ' A new name with the first variant's barcode leaves only the barcode rule to fail.
        SaveVariant(site, "Twin " & Suffix, barcode, "10", "12", "pcs")
        Assert.Contains("Barcode already exists.", site.Text("lblVariantMessage"))
    End Sub

    <Fact>
    Public Sub AutomaticBarcodeCountsFromTheDiscountPolicyStartingNumber()
        ' The setting read by automatic barcoding, which the test overwrites and restores in
        ' Finally.
        Const key As String = "SalesDiscountPolicy.AutoBarcodeStartingNumber"
        ' Gives 7,000,000,000 to 7,999,999,000 in steps of 1000. For example, Next returning 42
        ' gives 7,000,042,000. The L literal makes the sum Long, beyond Int32.
        Dim start = 7000000000L + New Random().Next(1000000) * 1000L
        ' The current value, or Nothing when the key has no row (Sql maps both no row and DBNull
        ' to Nothing).
        Dim before = Sql("SELECT SettingValue FROM AppSystemSettings WHERE SettingKey = @p0", key)
        Try
            ' Delete then insert works whether or not the key already existed.
            Sql("DELETE FROM AppSystemSettings WHERE SettingKey = @p0", key)
            Sql("INSERT INTO AppSystemSettings (SettingKey, SettingValue, ModifiedTime) VALUES (@p0, @p1, GETDATE())", key, start.ToString())
            Dim site = SiteClient.SignedIn()
            SaveFamily(site, "Family E " & Suffix)
            ' Both variants use automatic barcodes. Only the second save's message is checked.
            SaveVariant(site, "First " & Suffix, Nothing, "1", "2", "pcs")
            SaveVariant(site, "Second " & Suffix, Nothing, "1", "2", "pcs")
            Assert.Contains("Variant saved.", site.Text("lblVariantMessage"))
            Dim grid = site.Text("gvVariants")
            ' The first automatic barcode is the starting number itself and the next is one
            ' higher. With start 7,000,042,000 the grid shows 7000042000 and 7000042001.
            Assert.Contains(start.ToString(), grid)
            Assert.Contains((start + 1).ToString(), grid)
        Finally
            ' The run's value is always removed. The earlier value is put back only if one
            ' existed, so a missing key stays missing.
            Sql("DELETE FROM AppSystemSettings WHERE SettingKey = @p0", key)
            If before IsNot Nothing Then Sql("INSERT INTO AppSystemSettings (SettingKey, SettingValue, ModifiedTime) VALUES (@p0, @p1, GETDATE())", key, before)
        End Try
    End Sub

    <Fact>
    Public Sub VariantDeleteIsRefusedWhileAnInvoiceUsesIt()
        Dim site = SiteClient.SignedIn()
        SaveFamily(site, "Family D " & Suffix)
        SaveVariant(site, "Sold " & Suffix, "MS" & Suffix, "10", "12", "pcs")
        ' The product id is found by the variant's unique barcode.
        Dim productId = CInt(Sql("SELECT Id FROM Products WHERE EnterpriseId = 0 AND Barcode = @p0", "MS" & Suffix))
        Dim invoiceId = 900000000 + New Random().Next(99999999)
        Try
            ' An invoice line (SrNo 1) that refers to the product is enough for the test to expect
            ' the refusal.
            Sql("INSERT INTO Invoice11 (EnterpriseId, BranchId, Id, InvoiceType, SrNo, ProductId, Deleted) VALUES (0, 0, @p0, 1, 1, @p1, 0)", invoiceId, productId)
            ' The variant row is still in the grid after SaveVariant, so it can be opened without
            ' a search.
            site.Post(Nothing, eventTarget:=RowTarget(site, "Sold " & Suffix))
            site.Post(Nothing, "btnDeleteVariant")
            Assert.Contains("Cannot delete this variant because related invoice records exist.", site.Text("lblVariantMessage"))
        Finally
            Sql("DELETE FROM Invoice11 WHERE EnterpriseId = 0 AND Id = @p0", invoiceId)
        End Try
        ' Clearing the variant form leaves nothing selected, so delete must ask for a selection.
        site.Post(Nothing, "btnClearVariant")
        site.Post(Nothing, "btnDeleteVariant")
        Assert.Contains("Select a variant first.", site.Text("lblVariantMessage"))
    End Sub

    ' ---- Fixed assets ----

    <Fact>
    Public Sub FixedAssetsRegisterSavesListsOpensAndDeletes()
        Dim site = SiteClient.SignedIn()
        Dim name = "Asset A " & Suffix
        site.Get("/FixedAssetsRegister.aspx")
        ' The cost has one decimal and the date is ISO, so the read-back below shows how the page
        ' formats them.
        site.Post(New Dictionary(Of String, String) From {{"txtAssetCode", "FA" & Suffix}, {"txtAssetName", name}, {"txtPurchaseDate", "2024-03-05"}, {"txtCost", "1250.5"}}, "btnSave")
        Assert.Contains("Asset saved successfully.", site.Text("lblFormMessage"))
        Assert.Contains(name, site.Text("gvAssets"))

        ' A reload clears the form, so the values read below come from opening the row.
        site.Get("/FixedAssetsRegister.aspx")
        site.Post(Nothing, eventTarget:=RowTarget(site, name))
        Assert.Equal(name, site.Field("txtAssetName"))
        ' The expected value shows the page's formatting: 1250.5 is displayed with a thousands
        ' separator and two decimals as "1,250.50".
        Assert.Equal("1,250.50", site.Field("txtCost"))
        ' The date comes back in the same yyyy-MM-dd form it was entered in.
        Assert.Equal("2024-03-05", site.Field("txtPurchaseDate"))
        site.Post(Nothing, "btnDelete")
        Assert.Contains("Asset deleted successfully.", site.Text("lblFormMessage"))
        Assert.DoesNotContain(name, site.Text("gvAssets"))
    End Sub

    <Fact>
    Public Sub FixedAssetNeedsANameAndDeleteNeedsASelection()
        Dim site = SiteClient.SignedIn()
        site.Get("/FixedAssetsRegister.aspx")
        ' A single space must count as a missing name.
        site.Post(New Dictionary(Of String, String) From {{"txtAssetName", " "}}, "btnSave")
        Assert.Contains("Asset name is required.", site.Text("lblFormMessage"))
        ' The failed save left no asset selected, so delete must ask for one.
        site.Post(Nothing, "btnDelete")
        Assert.Contains("Select an asset first.", site.Text("lblFormMessage"))
    End Sub

    ' ---- Users ----

    <Fact>
    Public Sub UsersPageCreatesListsOpensUpdatesAndResetsALogin()
        Dim site = SiteClient.SignedIn()
        Dim login = "md" & Suffix
        ' The linked customer must exist before the Users page is loaded, because its account list
        ' is read on that GET.
        EnsureLinkedAccount(site)
        site.Get("/Security/Users.aspx")
        ' UserForm reads option values and control names from the loaded page, so it must run
        ' after the GET.
        site.Post(UserForm(site, login, "pass1234", "Cashier"), "btnSaveUser")
        Assert.Contains("Login saved successfully.", site.Text("lblUsersMessage"))
        Assert.Contains(login, site.Text("gvUsers"))
        ' RowText flattens the login's row to text, so the role shown in that row is checked, not
        ' any other row.
        Assert.Contains("Cashier", RowText(site, login))

        site.Get("/Security/Users.aspx")
        site.Post(Nothing, eventTarget:=RowTarget(site, login))
        Assert.Equal(login, site.Field("txtLoginName"))
        ' Only the discount is sent explicitly. The test expects the opened login's other fields
        ' to stay as loaded and pass every rule.
        site.Post(New Dictionary(Of String, String) From {{"txtMaxSalesDiscountPercent", "7.5"}}, "btnSaveUser")
        Assert.Contains("Login saved successfully.", site.Text("lblUsersMessage"))
        ' 7.5 is shown in the grid with two decimals as "7.50".
        Assert.Contains("7.50", RowText(site, login))

        ' The reset acts on the login still open from the row click.
        site.Post(New Dictionary(Of String, String) From {{"txtResetPassword", "newpass1"}}, "btnResetPassword")
        Assert.Contains("Password reset successfully.", site.Text("lblUsersMessage"))
        ' The reset is checked against this login's row in the Logins table.
        Assert.Equal("newpass1", CStr(Sql("SELECT [Password] FROM Logins WHERE LoginName = @p0", login)))

        ' New clears the form, which drops the open login.
        site.Post(Nothing, "btnNewUser")
        Assert.Equal(String.Empty, site.Field("txtLoginName"))
    End Sub

    <Fact>
    Public Sub UserSaveChecksEachFieldAndRefusesADuplicateName()
        Dim site = SiteClient.SignedIn()
        Dim login = "mdu" & Suffix
        EnsureLinkedAccount(site)
        site.Get("/Security/Users.aspx")
        site.Post(UserForm(site, login, "pass1234", "Cashier"), "btnSaveUser")
        Assert.Contains("Login saved successfully.", site.Text("lblUsersMessage"))

        ' Each pair holds the changes applied to an otherwise valid form and the message expected.
        ' " abc " is 5 characters but 3 after trimming, so the length rule counts trimmed text.
        ' The upper-cased existing login shows that the uniqueness check ignores case.
        Dim cases As New List(Of KeyValuePair(Of Dictionary(Of String, String), String)) From {
            Pair(New Dictionary(Of String, String) From {{"txtLoginName", " "}}, "Username is required."),
            Pair(New Dictionary(Of String, String) From {{"ddlAccount", ""}}, "Linked account is required."),
            Pair(New Dictionary(Of String, String) From {{"txtPassword", ""}}, "Password is required for a new login."),
            Pair(New Dictionary(Of String, String) From {{"txtPassword", " abc "}}, "Password must be at least 4 characters."),
            Pair(New Dictionary(Of String, String) From {{"ddlStatus", ""}}, "Status is required."),
            Pair(New Dictionary(Of String, String) From {{MainBranchRow(site, "chkBranchEnabled"), Nothing}}, "Assign at least one branch role."),
            Pair(New Dictionary(Of String, String) From {{"txtMaxSalesDiscountPercent", "-1"}}, "Max sales discount percent cannot be negative."),
            Pair(New Dictionary(Of String, String) From {{"txtLoginName", login.ToUpperInvariant()}}, "This username already exists.")}
        For Each c In cases
            ' Starting from New each time makes every case a new-login save, so the new-login
            ' password rule applies and no previous case's state is carried over.
            site.Post(Nothing, "btnNewUser")
            ' The "mdx" login is never stored, since every case is expected to be refused.
            Dim form = UserForm(site, "mdx" & Suffix, "pass1234", "Cashier")
            For Each change In c.Key
                ' A Nothing value replaces the field too, which is how the branch checkbox is
                ' cleared.
                form(change.Key) = change.Value
            Next
            site.Post(form, "btnSaveUser")
            Assert.Contains(c.Value, site.Text("lblUsersMessage"))
        Next

        ' With no login open, a password reset has no target.
        site.Post(Nothing, "btnNewUser")
        site.Post(New Dictionary(Of String, String) From {{"txtResetPassword", "abcd1234"}}, "btnResetPassword")
        ' The whole page text is searched, not only lblUsersMessage.
        Assert.Contains("Select a user first.", site.PlainText)
    End Sub

    ' ---- Roles and menu ----

    <Fact>
    Public Sub RolesPageCreatesRenamesAndSavesPermissions()
        Dim site = SiteClient.SignedIn()
        Dim role = "Role " & Suffix
        site.Get("/Security/Roles.aspx")
        site.Post(New Dictionary(Of String, String) From {{"txtRoleName", role}}, "btnSaveRole")
        Assert.Contains("Role saved successfully.", site.Text("lblRoleMessage"))
        ' The newly saved role becomes the selected one.
        Assert.Equal(role, site.Text("lblSelectedRole"))

        ' The role is still selected, so this save renames it instead of adding a second role.
        site.Post(New Dictionary(Of String, String) From {{"txtRoleName", role & " renamed"}}, "btnSaveRole")
        Assert.Contains(role & " renamed", site.Text("bltRoles"))

        ' Maps each permission id to its checkbox name on the current page.
        Dim boxes = PermissionBoxes(site)
        ' Ids are looked up by key, so the test does not depend on the ids of a given database.
        Dim customerView = Sql("SELECT PermissionId FROM AppPermissions WHERE PermissionKey = 'CUSTOMER_VIEW'").ToString()
        Dim productView = Sql("SELECT PermissionId FROM AppPermissions WHERE PermissionKey = 'PRODUCT_VIEW'").ToString()
        ' Only these two boxes are sent as "on". The check below expects exactly these two to be
        ' stored.
        site.Post(New Dictionary(Of String, String) From {{boxes(customerView), "on"}, {boxes(productView), "on"}}, "btnSavePermissions")
        Assert.Contains("Role permissions saved successfully.", site.Text("lblRoleMessage"))

        site.Get("/Security/Roles.aspx")
        ' The role list posts back with the item's index as its argument. RoleIndex finds that
        ' index by the list's visible text and returns -1 when the text is missing.
        site.Post(Nothing, eventTarget:="bltRoles", eventArgument:=RoleIndex(site, role & " renamed").ToString())
        Assert.Equal(role & " renamed", site.Field("txtRoleName"))
        Dim fields = SiteClient.ReadFormFields(site.Html)
        ' A checkbox whose name appears among the read form fields counts as checked. The sorted
        ' ids of those boxes must equal exactly the two saved.
        Assert.Equal({customerView, productView}.OrderBy(Function(k) k), PermissionBoxes(site).Where(Function(b) fields.ContainsKey(b.Value)).Select(Function(b) b.Key).OrderBy(Function(k) k))

        site.Post(Nothing, "btnNewRole")
        Assert.Equal(String.Empty, site.Field("txtRoleName"))
    End Sub

    <Fact>
    Public Sub RoleNeedsANameAUniqueNameAndASelectionForPermissions()
        Dim site = SiteClient.SignedIn()
        site.Get("/Security/Roles.aspx")
        site.Post(New Dictionary(Of String, String) From {{"txtRoleName", " "}}, "btnSaveRole")
        Assert.Contains("Role name is required.", site.Text("lblRoleMessage"))
        ' Lower case with a trailing space still clashes with the existing Cashier role, so names
        ' are compared trimmed and without case.
        site.Post(New Dictionary(Of String, String) From {{"txtRoleName", "cashier "}}, "btnSaveRole")
        Assert.Contains("This role name already exists.", site.Text("lblRoleMessage"))
        ' Both saves failed, so no role is selected.
        site.Post(Nothing, "btnSavePermissions")
        Assert.Contains("Select a role first.", site.Text("lblRoleMessage"))
    End Sub

    <Fact>
    Public Sub MenuConfigurationSetsEachRowsPermissionAndEnabledFlagForTheMenuAndTiles()
        Dim admin = SiteClient.SignedIn()
        ' A second session as "manager" shows what a non-admin sees after the change.
        Dim manager = SiteClient.SignedIn("manager")
        admin.Get("/Security/MenuConfiguration.aspx")
        ' The control names of each menu row are read from the page by the row's key.
        Dim suppliers = MenuRow(admin, "Suppliers")
        Dim fixedAssets = MenuRow(admin, "MenuSetupFixedAssets")
        Try
            ' The Suppliers entry is moved to a permission the assertions expect the manager to
            ' lack, while the admin still sees it.
            admin.Post(New Dictionary(Of String, String) From {{suppliers.Item2, "AUDIT_TRAIL_VIEW"}}, "btnSaveMenus")
            Assert.Contains("Menu configuration saved successfully.", admin.Text("lblMenuMessage"))
            Assert.Equal("AUDIT_TRAIL_VIEW", admin.Field(suppliers.Item2))
            Assert.DoesNotContain("lnkSuppliers", manager.Get("/Customers/Index.aspx"))
            Assert.Contains("lnkSuppliers", admin.Get("/Customers/Index.aspx"))

            admin.Get("/Security/MenuConfiguration.aspx")
            ' The permission is restored, but Suppliers and Fixed Assets are disabled. A disabled
            ' row is expected to hide the menu link and the Setup tile even from the admin.
            admin.Post(New Dictionary(Of String, String) From {{suppliers.Item2, "SUPPLIER_VIEW"}, {suppliers.Item3, Nothing}, {fixedAssets.Item3, Nothing}}, "btnSaveMenus")
            Assert.DoesNotContain("lnkSuppliers", admin.Get("/Customers/Index.aspx"))
            Assert.DoesNotContain("FixedAssetsRegister.aspx", admin.Get("/Setup/Index.aspx"))
        Finally
            admin.Get("/Security/MenuConfiguration.aspx")
            ' The restore runs whatever failed, setting SUPPLIER_VIEW and enabling both rows
            ' again.
            admin.Post(New Dictionary(Of String, String) From {{suppliers.Item2, "SUPPLIER_VIEW"}, {suppliers.Item3, "on"}, {fixedAssets.Item3, "on"}}, "btnSaveMenus")
        End Try
        ' After the restore both the manager's link and the admin's tile must be back.
        Assert.Contains("lnkSuppliers", manager.Get("/Customers/Index.aspx"))
        Assert.Contains("FixedAssetsRegister.aspx", admin.Get("/Setup/Index.aspx"))
    End Sub

    ' ---- Helpers ----

    ''' <summary>The signed-in admin on the folder's Index page, with this run's account category in its list.</summary>
    Private Shared Function AccountPage(folder As String) As SiteClient
        ' The category must exist before the GET so the dropdown is built with it.
        AccountCategory()
        Dim site = SiteClient.SignedIn()
        site.Get("/" & folder & "/Index.aspx")
        Return site
    End Function

    Private Shared Sub SaveAccount(site As SiteClient, kind As String, name As String, mobile As String, email As String)
        ' kind completes the control names, so "Supplier" gives ddlSupplierCategory. OptionValue
        ' picks the category's value by its visible text.
        site.Post(New Dictionary(Of String, String) From {
            {"txtName", name}, {"txtMobile", mobile}, {"txtEmailAddress", email},
            {"ddl" & kind & "Category", site.OptionValue("ddl" & kind & "Category", AccountCategory())}}, "btnSave")
    End Sub

    ''' <summary>A customer for the Users page's linked-account list, saved once per run.</summary>
    Private Shared Sub EnsureLinkedAccount(site As SiteClient)
        ' Only live (Deleted = 0) rows count. COUNT comes back as an Object and is compared as
        ' text.
        If Sql("SELECT COUNT(*) FROM Accounts WHERE Name = @p0 AND Deleted = 0", LinkedAccount).ToString() <> "0" Then Return
        ' The category is needed for SaveAccount's dropdown choice.
        AccountCategory()
        site.Get("/Customers/Index.aspx")
        SaveAccount(site, "Customer", LinkedAccount, "", "")
    End Sub

    Private Shared Sub OpenAccount(site As SiteClient, kind As String, folder As String, name As String)
        site.Get("/" & folder & "/Index.aspx")
        ' The search postback filters the grid so RowTarget finds the row.
        site.Post(New Dictionary(Of String, String) From {{"txt" & kind & "Search", name}}, eventTarget:="txt" & kind & "Search")
        site.Post(Nothing, eventTarget:=RowTarget(site, name))
    End Sub

    ''' <summary>Opens the products page and saves a new family with this run's group, sub group and company.</summary>
    Private Shared Sub SaveFamily(site As SiteClient, family As String)
        ' The lookups are created before the GET so the dropdowns list them.
        Dim lookups = ProductLookups()
        site.Get("/ProductsIndex.aspx")
        ' The record ids from ProductLookups are posted directly as option values, in order:
        ' group, sub group, company.
        site.Post(New Dictionary(Of String, String) From {
            {"txtFamilyName", family}, {"ddlGroup", lookups(0)}, {"ddlSubGroup", lookups(1)}, {"ddlCompany", lookups(2)}}, "btnSaveFamily")
    End Sub

    ''' <summary>Saves a variant of the open family; a barcode of Nothing keeps the automatic barcode on.</summary>
    Private Shared Sub SaveVariant(site As SiteClient, name As String, barcode As String, purchase As String, sale As String, unit As String, Optional more As Dictionary(Of String, String) = Nothing)
        ' Only a given barcode turns automatic barcodes off, through the checkbox's own postback.
        ' This lets the barcode box be used.
        If barcode IsNot Nothing Then
            site.Post(New Dictionary(Of String, String) From {{"chkAutoBarcode", Nothing}}, eventTarget:="chkAutoBarcode")
        End If
        ' The alternate fields default to blank and zero, so alternate-unit rules come into play
        ' only through more.
        Dim form As New Dictionary(Of String, String) From {
            {"txtVariantName", name}, {"txtPurchasePrice", purchase}, {"txtSalePrice", sale}, {"txtUnitOfMeasure", unit},
            {"txtAlternateSaleUnit", ""}, {"txtAlternateSaleQty", "0"}, {"txtAlternateSalePrice", "0"}}
        ' With automatic barcodes on, no barcode field is sent.
        If barcode IsNot Nothing Then form("txtVariantBarcode") = barcode
        If more IsNot Nothing Then
            ' Entries in more replace or add form values, including Nothing.
            For Each change In more
                form(change.Key) = change.Value
            Next
        End If
        site.Post(form, "btnSaveVariant")
    End Sub

    ''' <summary>The Users form filled for a new login with the first account and one branch role.</summary>
    Private Shared Function UserForm(site As SiteClient, login As String, password As String, role As String) As Dictionary(Of String, String)
        ' Values are looked up on the loaded Users page: the linked customer, Active status, and
        ' the role named for the Main Branch row.
        Return New Dictionary(Of String, String) From {
            {"txtLoginName", login}, {"txtPassword", password}, {"ddlAccount", site.OptionValue("ddlAccount", LinkedAccount)},
            {"ddlStatus", site.OptionValue("ddlStatus", "Active")}, {MainBranchRow(site, "chkBranchEnabled"), "on"},
            {MainBranchRow(site, "ddlBranchRole"), site.OptionValue("ddlBranchRole", role)}, {"txtMaxSalesDiscountPercent", "0"}}
    End Function

    ''' <summary>Full name of a control in the "Main Branch" row of the Users page's branch list (branch 1 of enterprise 1, from the schema).</summary>
    Private Shared Function MainBranchRow(site As SiteClient, idEnd As String) As String
        ' Singleline and the lazy .*? take the first name attribute ending in idEnd after the
        ' "Main Branch" label. The result is that control's full name, or "" when nothing matches.
        Return Regex.Match(site.Html, "Main Branch</span>.*?name=""([^""]*" & idEnd & ")""", RegexOptions.Singleline).Groups(1).Value
    End Function

    Private Shared Function Pair(changes As Dictionary(Of String, String), message As String) As KeyValuePair(Of Dictionary(Of String, String), String)
        Return New KeyValuePair(Of Dictionary(Of String, String), String)(changes, message)
    End Function

    ''' <summary>The postback target of the row (of any grid on the page) that shows the text.</summary>
    Private Shared Function RowTarget(site As SiteClient, text As String) As String
        Dim row = RowHtml(site, text)
        ' Takes the first __doPostBack in the row, with a raw or encoded quote, up to the next
        ' quote or ampersand. A row without a postback gives "".
        Return Regex.Match(row, "__doPostBack\((?:'|&#39;)([^'&]+)").Groups(1).Value
    End Function

    Private Shared Function RowText(site As SiteClient, text As String) As String
        ' Tags are replaced with spaces and entities decoded, so cell texts stay separate words.
        Return WebUtility.HtmlDecode(Regex.Replace(RowHtml(site, text), "<[^>]+>", " "))
    End Function

    Private Shared Function RowHtml(site As SiteClient, text As String) As String
        ' Scans table rows lazily, one tr at a time. The text must be a whole element's content
        ' between > and <, so a longer name containing it does not match. The first such row wins.
        For Each m As Match In Regex.Matches(site.Html, "<tr[^>]*>.*?</tr>", RegexOptions.Singleline)
            If WebUtility.HtmlDecode(m.Value).Contains(">" & text & "<") Then Return m.Value
        Next
        ' A missing row fails the test at once, rather than letting an empty target be posted.
        Throw New InvalidOperationException("No row shows " & text)
    End Function

    ''' <summary>Permission id → name of its checkbox on the Roles page.</summary>
    Private Shared Function PermissionBoxes(site As SiteClient) As Dictionary(Of String, String)
        Dim boxes As New Dictionary(Of String, String)()
        ' The hidden field's name and value can appear in either attribute order. Groups 1 and 2
        ' or 3 and 4 are filled, and unmatched groups are "", so the concatenations pick the
        ' filled pair.
        For Each m As Match In Regex.Matches(site.Html, "name=""([^""]*)hidPermissionId""[^>]*value=""(\d+)""|value=""(\d+)""[^>]*name=""([^""]*)hidPermissionId""")
            ' The checkbox shares the hidden field's row prefix, with hidPermissionId replaced by
            ' chkPermission.
            boxes(m.Groups(2).Value & m.Groups(3).Value) = m.Groups(1).Value & m.Groups(4).Value & "chkPermission"
        Next
        Return boxes
    End Function

    Private Shared Function RoleIndex(site As SiteClient, role As String) As Integer
        ' Items of the bltRoles list, with tags stripped, entities decoded and text trimmed, in
        ' page order.
        Dim items = Regex.Matches(Regex.Match(site.Html, "<ul[^>]*bltRoles.*?</ul>", RegexOptions.Singleline).Value, "<li[^>]*>(.*?)</li>", RegexOptions.Singleline).
            Cast(Of Match)().Select(Function(m) WebUtility.HtmlDecode(Regex.Replace(m.Groups(1).Value, "<[^>]+>", "")).Trim()).ToList()
        Return items.IndexOf(role)
    End Function

    ''' <summary>(key field, permission select, enabled box) of the menu row with this key.</summary>
    Private Shared Function MenuRow(site As SiteClient, menuKey As String) As Tuple(Of String, String, String)
        ' The hidden key field is found by its value. Its name minus "hidMenuKey" is the row
        ' prefix shared by the other controls in that row.
        Dim hidden = Regex.Match(site.Html, "name=""([^""]*hidMenuKey)""[^>]*value=""" & menuKey & """")
        Dim prefix = hidden.Groups(1).Value.Replace("hidMenuKey", "")
        Return Tuple.Create(hidden.Groups(1).Value, prefix & "ddlPermissionKey", prefix & "chkIsEnabled")
    End Function

    ' ---- Data the pages read that other pages write: made through their services ----

    Private Shared ReadOnly Admin As New UserIdentity() With {.UserId = 1, .EnterpriseId = 0, .BranchId = 0}
    ''' <summary>
    ''' Shared and filled on first use, so every test in the run reuses one category.
    ''' </summary>
    Private Shared _category As String
    ''' <summary>
    ''' One linked customer per run, found again by EnsureLinkedAccount before it saves a new one.
    ''' </summary>
    Private Shared ReadOnly LinkedAccount As String = "Linked " & Suffix
    ''' <summary>
    ''' Group, sub group and company ids, created once per run.
    ''' </summary>
    Private Shared _lookups As String()

    ''' <summary>An account category for customers, suppliers and employees of the admin's enterprise 0, branch 0.</summary>
    Private Shared Function AccountCategory() As String
        If _category Is Nothing Then
            Dim message As String = Nothing
            Dim category As New AccountCategoryRecord() With {.CategoryName = "MD category " & Suffix, .AppliesToCustomer = True, .AppliesToSupplier = True, .AppliesToEmployee = True}
            ' Save reports success and fills message. Assert.True shows that message if the save
            ' fails.
            Assert.True(New AccountCategoryService().Save(Admin, category, message), message)
            _category = category.CategoryName
        End If
        Return _category
    End Function

    ''' <summary>Ids of a product group, sub group and company of enterprise 0 made for this run.</summary>
    Private Shared Function ProductLookups() As String()
        If _lookups Is Nothing Then
            ' One record is saved per key. The order matches the indexes SaveFamily uses: 0 group,
            ' 1 sub group, 2 company.
            _lookups = {"ProductGroups", "ProductSubGroups", "Companies"}.Select(Function(key)
                Dim record As New MasterDataRecord() With {.Name = "MD " & key & " " & Suffix}
                Dim message As String = Nothing
                Assert.True(New MasterDataService().Save(Admin, key, record, message), message)
                ' Id is read after Save, which the test expects to fill it.
                Return record.Id.ToString()
            End Function).ToArray()
        End If
        Return _lookups
    End Function

    Private Shared Function Sql(text As String, ParamArray args() As Object) As Object
        ' A new connection per statement, closed by Using.
        Using connection = DatabaseFactory.CreateConnection()
            connection.Open()
            Using command As New SqlCommand(text, connection)
                For i = 0 To args.Length - 1
                    ' Arguments bind by position: args(0) is @p0, args(1) is @p1, and so on.
                    command.Parameters.AddWithValue("@p" & i, args(i))
                Next
                ' ExecuteScalar returns the first column of the first row, or Nothing when there
                ' is none, as for INSERT and DELETE.
                Dim result = command.ExecuteScalar()
                ' DBNull becomes Nothing, so callers such as the setting restore test a single
                ' value for "no value".
                Return If(result Is DBNull.Value, Nothing, result)
            End Using
        End Using
    End Function
End Class
