Imports System.Data.SqlClient
Imports System.Globalization
Imports System.IO
Imports System.Text.RegularExpressions
Imports System.Threading
Imports Xunit

' The application shell through the running site, signed in as the built-in users: sign-in, the
' dashboard, sign out, search, help, the change-password page, AI help and the error page.
Public Class ShellTests
    <Fact>
    Public Sub SignInGoesToTheDashboardOrTheReturnUrl()
        Dim client = SiteClient.SignedIn()
        Assert.EndsWith("/Dashboard/Home.aspx", client.Url)
        Assert.Equal("System Administrator", client.Text("lblUser"))

        Dim manager As New SiteClient()
        ' The return path is escaped so its own "?q=" stays inside the ReturnUrl value rather than
        ' splitting the login page's query string; after sign-in the URL must end with that path
        ' and query unchanged.
        manager.Get("/Account/Login.aspx?ReturnUrl=" & Uri.EscapeDataString("/Search.aspx?q=Reports"))
        manager.Post(Fields("txtUserName", "manager", "txtPassword", "admin123"), "btnLogin")
        Assert.EndsWith("/Search.aspx?q=Reports", manager.Url)
        Assert.Equal("General Manager", manager.Text("lblUser"))
    End Sub

    <Fact>
    Public Sub SignInRefusesAWrongPasswordAndEmptyFields()
        Dim client As New SiteClient()
        client.Get("/Account/Login.aspx")
        ' A password one character longer than the right one is refused with the generic message,
        ' which does not say which field was wrong.
        client.Post(Fields("txtUserName", "admin", "txtPassword", "admin1234"), "btnLogin")
        Assert.Equal("Invalid username or password.", client.Text("lblMessage"))

        ' With an empty user name the required-field validator fires, and the empty lblMessage
        ' shows the credential check never ran, so the earlier refusal text does not linger.
        client.Post(Fields("txtUserName", "", "txtPassword", "admin123"), "btnLogin")
        Assert.Equal("Username is required.", client.Text("rfvUserName"))
        Assert.Equal("", client.Text("lblMessage"))

        client.Post(Fields("txtUserName", "admin", "txtPassword", ""), "btnLogin")
        Assert.Equal("Password is required.", client.Text("rfvPassword"))
        ' Once the user name is filled its validator must clear, leaving only the password
        ' validator reporting.
        Assert.Equal("", client.Text("rfvUserName"))

        ' After these refused posts no sign-in exists, so a protected page sends the client back
        ' to login; Contains is used because that URL can carry more than the path.
        client.Get("/Dashboard/Home.aspx")
        Assert.Contains("/Account/Login.aspx", client.Url)
    End Sub

    <Fact>
    Public Sub DashboardAddsTodaysInvoicesToItsFigures()
        Dim client = SiteClient.SignedIn()
        ' Figures are captured before any invoice is added, because the shared database already
        ' holds other invoices for today; every assert below compares a change rather than an
        ' absolute value.
        Dim before = client.PlainText
        Dim customer = "Dashboard buyer " & Suffix()
        ' The deltas below show how each invoice type counts: type 4 is a sale, 5 a return, 2 a
        ' purchase. Net sales rises by 1000.50 - 150.25 = 850.25, and only the type 4 invoice adds
        ' to the invoice count and to the daily and 30-day sales.
        AddInvoice(4, 1000.5D, customer)
        AddInvoice(5, 150.25D, customer)
        AddInvoice(2, 300D, customer)

        client.Get("/Dashboard/Home.aspx")
        Dim after = client.PlainText
        Assert.Equal(Amount(before, "Today's sales") + 1000.5D, Amount(after, "Today's sales"))
        Assert.Equal(Count(before, "Today's sales") + 1, Count(after, "Today's sales"))
        Assert.Equal(Amount(before, "Today's returns") + 150.25D, Amount(after, "Today's returns"))
        Assert.Equal(Amount(before, "Net sales") + 850.25D, Amount(after, "Net sales"))
        Assert.Equal(Amount(before, "Today's purchases") + 300D, Amount(after, "Today's purchases"))
        ' The chart label for today is built with "dd MMM" and the invariant culture, so the
        ' lookup does not depend on the machine's culture settings.
        Dim today = DateTime.Today.ToString("dd MMM", CultureInfo.InvariantCulture)
        Assert.Equal(Amount(before, today & " Sales") + 1000.5D, Amount(after, today & " Sales"))
        Assert.Equal(Amount(before, "Last 30 days sales") + 1000.5D, Amount(after, "Last 30 days sales"))
        ' Recent activity lists the signed-in user's own invoices, newest first.
        Assert.Contains(customer, after)
        Assert.Equal("", client.Text("lblDashboardMessage"))

        ' The denied=1 query flag alone makes the dashboard show the access message that is empty
        ' on a plain visit.
        client.Get("/Dashboard/Home.aspx?denied=1")
        Assert.Equal("You don't have access to this feature.", client.Text("lblDashboardMessage"))
    End Sub

    <Fact>
    Public Sub SignOutReturnsToTheLoginPageAndEndsTheSignIn()
        Dim client = SiteClient.SignedIn()
        ' Sign out is a postback with no form fields, raised through the event target only.
        client.Post(Nothing, eventTarget:="btnLogout")
        Assert.EndsWith("/Account/Login.aspx", client.Url)
        ' Reopening a protected page shows that the sign-in itself ended, not just that the
        ' browser moved to the login page.
        client.Get("/Dashboard/Home.aspx")
        Assert.Contains("/Account/Login.aspx", client.Url)
    End Sub

    <Fact>
    Public Sub SearchFindsInvoicesAndTheAreasTheRoleMayOpen()
        Dim customer = "Search buyer " & Suffix()
        ' The customer name carries a unique suffix, so search hits exactly this test's invoice
        ' among the shared data.
        AddInvoice(4, 75D, customer)
        Dim client = SiteClient.SignedIn()
        client.Get("/Search.aspx")
        Assert.Equal("Enter a keyword to search across the areas available to your role.", client.Text("lblSearchMessage"))

        ' The search results are reached at a URL carrying the term in q, so the manager below can
        ' open the same results by URL alone.
        client.Post(Fields("txtSearchTerm", customer), "btnSearch")
        Assert.Contains("/Search.aspx?q=", client.Url)
        ' The count is matched by pattern, not by value, since areas and other rows in the shared
        ' data can also match the term.
        Assert.Matches("^\d+ result\(s\) found\.$", client.Text("lblSearchMessage"))
        Assert.Contains("Sales Invoice", client.Text("gvSearchResults"))
        Assert.Contains(customer, client.Text("gvSearchResults"))
        Assert.Contains("Open Setup", client.Text("gvSearchResults"))

        ' The manager holds no SECURITY_MANAGE, so the Setup area is not offered.
        Dim manager = SiteClient.SignedIn("manager")
        manager.Get("/Search.aspx?q=" & Uri.EscapeDataString(customer))
        Assert.Contains(customer, manager.Text("gvSearchResults"))
        Assert.DoesNotContain("Open Setup", manager.Text("gvSearchResults"))
    End Sub

    <Fact>
    Public Sub TopSearchSuggestsAreasOrOpensTheResults()
        Dim client = SiteClient.SignedIn()
        ' A term that matches an area makes the top-bar search show suggestions on the current
        ' page instead of leaving it.
        client.Post(Fields("txtGlobalSearch", "daily summary"), eventTarget:="btnGlobalSearch")
        Assert.Contains("Daily Summary Review daily business totals.", client.PlainText)
        Assert.Contains("View all search results", client.PlainText)

        Dim term = "nothing-" & Suffix()
        ' A random term matches no area, so the top search opens the full results page; the term
        ' is letters, digits and a hyphen and needs no escaping for the URL compare.
        client.Post(Fields("txtGlobalSearch", term), eventTarget:="btnGlobalSearch")
        Assert.EndsWith("/Search.aspx?q=" & term, client.Url)
        Assert.Matches("^\d+ result\(s\) found\.$", client.Text("lblSearchMessage"))
    End Sub

    <Fact>
    Public Sub HelpGuideIsInTheMenuAndShowsItsSections()
        Dim client = SiteClient.SignedIn("manager")
        ' The link is checked in the raw HTML so the exact href of the menu entry is verified for
        ' the manager.
        Assert.Contains("href=""/Help/Index.aspx""", client.Html)
        client.Get("/Help/Index.aspx")
        Assert.Contains("Getting Started", client.PlainText)
        Assert.Contains("Daily startup workflow", client.PlainText)
    End Sub

    <Fact>
    Public Sub BackLinkPointsToThePageOpenedJustBefore()
        Dim client = SiteClient.SignedIn()
        client.Get("/Help/Index.aspx")
        ' This search URL carries a random q; the back link on the next page is expected to hold
        ' only the path.
        client.Get("/Search.aspx?q=" & Suffix())
        ' Each page's back link names the page opened just before it: Help before Search here,
        ' then Search before Setup with its query dropped.
        Assert.Equal("/Help/Index.aspx", BackLink(client))
        client.Get("/Setup/Index.aspx")
        Assert.Equal("/Search.aspx", BackLink(client))
    End Sub

    <Fact>
    Public Sub ChangePasswordChecksTheFormAndTheCurrentPassword()
        Dim client = SiteClient.SignedIn("manager")
        client.Get("/Account/ResetPassword.aspx")
        ' The rule order shows here: a mismatch and a new password under 4 characters are reported
        ' even though the current password cannot match, so the form checks run before the current
        ' password is compared.
        client.Post(Fields("txtCurrentPassword", "admin123", "txtNewPassword", "fresh-pass", "txtConfirmPassword", "other-pass"), "btnChangePassword")
        Assert.Equal("New password and confirm password do not match.", client.Text("lblMessage"))
        client.Post(Fields("txtCurrentPassword", "admin123", "txtNewPassword", "abc", "txtConfirmPassword", "abc"), "btnChangePassword")
        Assert.Equal("New password must be at least 4 characters.", client.Text("lblMessage"))
        ' The built-in users have no Logins row, so no current password matches.
        client.Post(Fields("txtCurrentPassword", "wrong-" & Suffix(), "txtNewPassword", "fresh-pass", "txtConfirmPassword", "fresh-pass"), "btnChangePassword")
        Assert.Equal("Current password is incorrect.", client.Text("lblMessage"))
    End Sub

    <Fact>
    Public Sub AiHelpAnswersWithBuiltInGuidanceWithoutAnAiKey()
        Dim client = SiteClient.SignedIn()
        ' The JSON body names the page and asks a question; the expected answer is the built-in
        ' guidance for the dashboard path.
        Dim question = "{""pagePath"":""/Dashboard/Home.aspx"",""pageTitle"":""Dashboard"",""question"":""What does this page show?""}"
        ' The handler and the page must give the same replies, so one loop runs identical checks
        ' on each endpoint.
        For Each endpoint In {"/Scripts/AiHelp.ashx", "/AiHelp.aspx"}
            client.PostJson(endpoint, question)
            Assert.Equal(200, client.Status)
            ' Both ends of the raw body are asserted, so the reply must open with ok and answer
            ' and close with source.
            Assert.StartsWith("{""ok"":true,""answer"":""This is the dashboard.", client.Html)
            Assert.EndsWith("""source"":""built-in help""}", client.Html)

            ' A GET is refused with 405 and a text stating that only POST is accepted.
            client.Get(endpoint)
            Assert.Equal(405, client.Status)
            Assert.Contains("AI Help only accepts POST requests.", client.Html)
        Next
    End Sub

    <Fact>
    Public Sub UnhandledErrorIsLoggedAndShownWithItsReference()
        Dim client = SiteClient.SignedIn()
        ' Request validation refuses markup in the query string: an unhandled error.
        client.Get("/Search.aspx?q=" & Uri.EscapeDataString("<b>" & Suffix() & "</b>"))
        ' The reference is "ERR-", fourteen digits, a hyphen and six uppercase hex digits; if the
        ' URL does not match, the group is empty and the next assert fails.
        Dim reference = Regex.Match(client.Url, "/Error\.aspx\?ref=(ERR-\d{14}-[0-9A-F]{6})$").Groups(1).Value
        Assert.NotEqual("", reference)
        ' The page shows the same reference the URL carries.
        Assert.Equal(reference, client.Text("errorReference"))
        Assert.Contains("Back to dashboard", client.PlainText)

        ' The log row is read straight from the database to prove the error was stored under that
        ' reference with the signed-in login, the request path and the validation message.
        Using connection = DatabaseFactory.CreateConnection()
            connection.Open()
            Using command As New SqlCommand("SELECT LoginName, RequestUrl, InnerErrorMessage FROM SystemErrorLogs WHERE ReferenceCode=@Reference", connection)
                command.Parameters.AddWithValue("@Reference", reference)
                Using reader = command.ExecuteReader()
                    Assert.True(reader.Read())
                    Assert.Equal("admin", reader.GetString(0))
                    Assert.Contains("/Search.aspx", reader.GetString(1))
                    Assert.Contains("A potentially dangerous Request.QueryString value", reader.GetString(2))
                End Using
            End Using
        End Using

        ' Without a ref parameter the page shows a placeholder instead of a reference.
        client.Get("/Error.aspx")
        Assert.Equal("Not available", client.Text("errorReference"))
    End Sub

    ''' <summary>
    ''' Arguments are read as name, value, name, value; a name given twice keeps its later value.
    ''' </summary>
    Friend Shared Function Fields(ParamArray nameValues As String()) As Dictionary(Of String, String)
        Dim result As New Dictionary(Of String, String)()
        For index = 0 To nameValues.Length - 1 Step 2
            result(nameValues(index)) = nameValues(index + 1)
        Next
        Return result
    End Function

    ''' <summary>
    ''' Eight hex characters from a new GUID's "N" form, appended to names and values so each run's
    ''' data is told apart in the shared database.
    ''' </summary>
    Friend Shared Function Suffix() As String
        Return Guid.NewGuid().ToString("N").Substring(0, 8)
    End Function

    ' The href of the breadcrumb bar's back link.
    Private Shared Function BackLink(client As SiteClient) As String
        ' Takes the href of an anchor whose id ends in lnkBreadcrumbBack; the pattern needs id to
        ' come before href in the tag, and with no such link the result is an empty string.
        Return Regex.Match(client.Html, "<a[^>]*\sid=""[^""]*lnkBreadcrumbBack""[^>]*\shref=""([^""]*)""").Groups(1).Value
    End Function

    ' The figure that follows a label on the page, e.g. "Today's sales 1,000.50 1 invoices".
    Private Shared Function Amount(text As String, label As String) As Decimal
        ' The figure must have exactly two decimals and may carry thousands commas and a minus
        ' sign, e.g. "Net sales 1,234.50" gives 1234.50; if the label is absent the test fails
        ' with the label as its message.
        Dim m = Regex.Match(text, Regex.Escape(label) & " (-?[\d,]+\.\d\d)")
        Assert.True(m.Success, label)
        Return Decimal.Parse(m.Groups(1).Value, NumberStyles.Number, CultureInfo.InvariantCulture)
    End Function

    Private Shared Function Count(text As String, label As String) As Integer
        ' Skips the amount after the label and takes the whole number before "invoices", e.g.
        ' "Today's sales 1,000.50 1 invoices" gives 1; with no match an empty string is parsed and
        ' throws.
        Return Integer.Parse(Regex.Match(text, Regex.Escape(label) & " [-\d,.]+ (\d+) invoices").Groups(1).Value, CultureInfo.InvariantCulture)
    End Function

    ' An invoice header of today for the built-in admin (enterprise 0, branch 0, LoginId 1).
    Private Shared Sub AddInvoice(invoiceType As Integer, total As Decimal, customerName As String)
        Using connection = DatabaseFactory.CreateConnection()
            connection.Open()
            ' The next Id is MAX(Id) + 1 within enterprise 0, worked out in the same INSERT ...
            ' SELECT and reused as SerialId; on an empty table ISNULL makes it 1. Total fills
            ' gross, total, net, cash received and payment, with balance 0.
            Using command As New SqlCommand("INSERT INTO Invoice01 (EnterpriseId, BranchId, Id, SerialId, [Date], InvoiceType, CustomerName, GrossAmountTotal, ProductWiseDiscountTotal, Discount, Total, NetAmount, CashReceived, Payment, Balance, LoginId, EntryTime, Deleted) " &
                                            "SELECT 0, 0, ISNULL(MAX(Id), 0) + 1, ISNULL(MAX(Id), 0) + 1, @Date, @InvoiceType, @CustomerName, @Total, 0, 0, @Total, @Total, @Total, @Total, 0, 1, @Date, 0 FROM Invoice01 WHERE EnterpriseId = 0", connection)
                ' DateTime.Now is both the invoice date and entry time, so the row falls on today
                ' for the dashboard figures.
                command.Parameters.AddWithValue("@Date", DateTime.Now)
                command.Parameters.AddWithValue("@InvoiceType", invoiceType)
                command.Parameters.AddWithValue("@CustomerName", customerName)
                command.Parameters.AddWithValue("@Total", total)
                command.ExecuteNonQuery()
            End Using
        End Using
    End Sub
End Class

' Sign-in from the Logins table: the site runs with UseLegacySqlAuth=true while these tests run.
Public Class LegacySignInTests
    Implements IClassFixture(Of LegacyModeFixture)

    ''' <summary>
    ''' xUnit makes one fixture for the whole class, so its branches and logins are written once and
    ''' web.config stays switched for every test here.
    ''' </summary>
    Private ReadOnly _fixture As LegacyModeFixture

    Public Sub New(fixture As LegacyModeFixture)
        _fixture = fixture
    End Sub

    <Fact>
    Public Sub LoginsRowSignsInAndBuiltInOrBlockedUsersDoNot()
        ' The display name shown after sign-in comes from the linked account, which the fixture
        ' named DisplayName.
        Dim client = SiteClient.SignedIn(_fixture.LoginName, _fixture.Password)
        Assert.EndsWith("/Dashboard/Home.aspx", client.Url)
        Assert.Equal(_fixture.DisplayName, client.Text("lblUser"))

        ' Each pair is a name then a password: the built-in admin and the login with status 2 both
        ' get the generic refusal.
        For Each refused In {({"admin", "admin123"}), ({_fixture.BlockedName, _fixture.Password})}
            Dim other As New SiteClient()
            other.Get("/Account/Login.aspx")
            other.Post(ShellTests.Fields("txtUserName", refused(0), "txtPassword", refused(1)), "btnLogin")
            Assert.Equal("Invalid username or password.", other.Text("lblMessage"))
        Next
    End Sub

    <Fact>
    Public Sub BranchSwitchChangesTheWorkingBranchAndItsRole()
        Dim client = SiteClient.SignedIn(_fixture.LoginName, _fixture.Password)
        ' The login's default BranchId is the cashier branch, so the switcher starts there and the
        ' Cashier role hides the customers link.
        Assert.Equal(_fixture.CashierBranchId.ToString(), client.Field("ddlBranchSwitcher"))
        Assert.DoesNotContain("id=""ctl00_lnkCustomers""", client.Html)

        ' Changing the dropdown posts back with itself as event target; the site returns to the
        ' dashboard under the Manager role of that branch, which shows the link.
        client.Post(ShellTests.Fields("ddlBranchSwitcher", _fixture.ManagerBranchId.ToString()), eventTarget:="ddlBranchSwitcher")
        Assert.EndsWith("/Dashboard/Home.aspx", client.Url)
        Assert.Equal(_fixture.ManagerBranchId.ToString(), client.Field("ddlBranchSwitcher"))
        Assert.Contains("id=""ctl00_lnkCustomers""", client.Html)
    End Sub

    <Fact>
    Public Sub PasswordChangeNeedsTheCurrentPasswordAndTakesEffect()
        Dim newPassword = "pw-" & ShellTests.Suffix()
        ' A login of its own keeps the password change from touching the clerk login the other
        ' tests sign in with.
        Dim client = SiteClient.SignedIn(_fixture.ChangerName, _fixture.Password)
        client.Get("/Account/ResetPassword.aspx")
        client.Post(ShellTests.Fields("txtCurrentPassword", "not-" & _fixture.Password, "txtNewPassword", newPassword, "txtConfirmPassword", newPassword), "btnChangePassword")
        Assert.Equal("Current password is incorrect.", client.Text("lblMessage"))
        client.Post(ShellTests.Fields("txtCurrentPassword", _fixture.Password, "txtNewPassword", newPassword, "txtConfirmPassword", newPassword), "btnChangePassword")
        Assert.Equal("Password changed successfully.", client.Text("lblMessage"))

        ' A fresh client signing in with the new password proves the change was stored, not only
        ' reported.
        Dim again = SiteClient.SignedIn(_fixture.ChangerName, newPassword)
        Assert.EndsWith("/Dashboard/Home.aspx", again.Url)
    End Sub

    <Fact>
    Public Sub UsersPageLoginTakesARoleInABranchItAddsAndSeesATransferLeaveMainBranchAndArriveThere()
        ' The login the built-in admin made on the users page works in Main Branch: it buys 10 there.
        Dim user = New UserRepository().FindByUserName(_fixture.OwnerName, True)
        Dim message As String = Nothing
        Dim family As New ProductFamilyRecord() With {.FamilyName = "Owner goods " & ShellTests.Suffix(), .GroupId = 1, .SubGroupId = 1, .CompanyId = 1}
        ' The product family and variant are saved through the services as the owner loaded from
        ' the repository, not through pages.
        Assert.True(New ProductCatalogService().SaveFamily(user, family, message), message)
        Dim item As New ProductVariantRecord() With {.VariantName = "Tea", .Barcode = "OW" & ShellTests.Suffix(), .UnitOfMeasure = "Pcs", .PurchasePrice = 40D, .SalePrice = 70D, .NetSalePrice = 70D, .MarketSalePrice = 70D, .TrackInventory = True, .StatusId = 1}
        Assert.True(New ProductCatalogService().SaveVariant(user, family, item, message), message)
        Dim owner = SiteClient.SignedIn(_fixture.OwnerName, _fixture.Password)
        ' OptionValue finds the value of the option whose text is "Main Branch"; the owner starts
        ' there because that branch holds its only role.
        Assert.Equal(owner.OptionValue("ddlBranchSwitcher", "Main Branch"), owner.Field("ddlBranchSwitcher"))
        owner.Get("/PurchaseInvoiceEntry.aspx")
        ' Entering the barcode posts back to add the line, then the quantity is set and the
        ' invoice saved: 10 units bought in Main Branch.
        owner.Post(ShellTests.Fields("txtBarcodeEntry", item.Barcode), eventTarget:="txtBarcodeEntry")
        owner.Post(ShellTests.Fields("txtLineQty", "10"), "btnSaveInvoice")

        ' It adds a branch and gives itself a role there.
        Dim branch = "Owner Store " & ShellTests.Suffix()
        owner.Get("/Setup/Branches.aspx")
        owner.Post(ShellTests.Fields("txtBranchName", branch), "btnSave")
        owner.Get("/Security/Users.aspx")
        ' Finds the owner's row in the users grid and takes the postback target from the first
        ' __doPostBack after its name; &#39; is the HTML-encoded quote around that target, and
        ' Singleline lets .*? cross line breaks.
        owner.Post(Nothing, eventTarget:=Regex.Match(owner.Html, ">" & _fixture.OwnerName & "<.*?__doPostBack\(&#39;([^&]+)", RegexOptions.Singleline).Groups(1).Value)
        ' BranchRow resolves the new branch's row controls; ticking it and choosing Manager adds a
        ' second assignment for the owner.
        owner.Post(ShellTests.Fields(LegacyModeFixture.BranchRow(owner, branch, "chkBranchEnabled"), "on", LegacyModeFixture.BranchRow(owner, branch, "ddlBranchRole"), owner.OptionValue("ddlBranchRole", "Manager")), "btnSaveUser")
        ' Column 5 of the owner's grid row lists assignments as "branch - role" joined by commas,
        ' Main Branch first.
        Assert.Equal("Main Branch - Admin, " & branch & " - Manager", owner.GridRows("gvUsers").Single(Function(row) row(1) = _fixture.OwnerName)(5))

        ' Signed in again, it sends 4 to that branch: they leave Main Branch and, after the switch, arrive.
        owner = SiteClient.SignedIn(_fixture.OwnerName, _fixture.Password)
        ' Signing in again puts the new branch in the switcher, whose option value is the branch
        ' id the transfer needs.
        Dim branchId = owner.OptionValue("ddlBranchSwitcher", branch)
        owner.Get("/InventoryTransferEntry.aspx")
        owner.Post(ShellTests.Fields("txtBarcodeEntry", item.Barcode), eventTarget:="txtBarcodeEntry")
        ' Quantity 4 with the destination branch id moves stock out of the current branch, Main
        ' Branch.
        owner.Post(ShellTests.Fields("txtLineQty", "4", "ddlToBranch", branchId), "btnSaveTransfer")
        ' Purchased, transfer in, transfer out and on hand of the item on the inventory report.
        Dim quantities = Function()
                             owner.Post(ShellTests.Fields("txtSearch", item.Barcode), "btnSearch")
                             Dim cells = owner.GridRows("gvInventory")(0)
                             Return {cells(6), cells(12), cells(13), cells(14)}
                         End Function
        owner.Get("/Reports/InventoryReports.aspx")
        ' In Main Branch: 10 bought, 0 in, 4 out, so 10 + 0 - 4 = 6 on hand.
        Assert.Equal({"10.00", "0.00", "4.00", "6.00"}, quantities())
        owner.Post(ShellTests.Fields("ddlBranchSwitcher", branchId), eventTarget:="ddlBranchSwitcher")
        Assert.Equal(branchId, owner.Field("ddlBranchSwitcher"))
        ' In the new branch: 0 bought, 4 in, 0 out, so 4 on hand.
        Assert.Equal({"0.00", "4.00", "0.00", "4.00"}, quantities())
    End Sub
End Class

''' <summary>
''' Writes, through the application's own services, two branches, a linked account and logins
''' (Cashier in one branch and Manager in the other; one more to change its password; one blocked),
''' has the built-in admin make one more on the users page (Admin on Main Branch), then turns
''' UseLegacySqlAuth on in Web/web.config until the class is done.
''' </summary>
Public Class LegacyModeFixture
    Implements IDisposable

    ''' <summary>
    ''' Two folders up from the test binaries, then Web/web.config: the file the fixture edits.
    ''' </summary>
    Private Shared ReadOnly WebConfigPath As String = Path.GetFullPath(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "..", "..", "Web", "web.config"))
    ''' <summary>
    ''' The exact text read before the edit, written back as it was by Dispose.
    ''' </summary>
    Private ReadOnly _originalConfig As String
    Public ReadOnly LoginName As String = "clerk" & ShellTests.Suffix()
    Public ReadOnly ChangerName As String = "changer" & ShellTests.Suffix()
    Public ReadOnly BlockedName As String = "blocked" & ShellTests.Suffix()
    Public ReadOnly OwnerName As String = "owner" & ShellTests.Suffix()
    Public ReadOnly Password As String = "pass-" & ShellTests.Suffix()
    Public ReadOnly DisplayName As String = "Legacy Clerk " & ShellTests.Suffix()
    ''' <summary>
    ''' Set from BranchId, which SaveBranch fills on each saved record.
    ''' </summary>
    Public ReadOnly CashierBranchId As Integer
    Public ReadOnly ManagerBranchId As Integer

    Public Sub New()
        Dim admin = New UserRepository().FindByUserName("admin", False)
        Dim message As String = Nothing
        Dim cashierBranch As New BranchSettingsRecord() With {.BranchName = "Shell Till " & ShellTests.Suffix()}
        Dim managerBranch As New BranchSettingsRecord() With {.BranchName = "Shell Office " & ShellTests.Suffix()}
        Assert.True(New BranchSettingsService().SaveBranch(admin, cashierBranch, message), message)
        Assert.True(New BranchSettingsService().SaveBranch(admin, managerBranch, message), message)
        CashierBranchId = cashierBranch.BranchId
        ManagerBranchId = managerBranch.BranchId

        Dim account As New CustomerRecord() With {.Name = DisplayName}
        ' The account named DisplayName is linked to every login, and its name is what lblUser
        ' shows after a legacy sign-in.
        Assert.True(New CustomerService().Save(admin, account, message, True), message)

        Dim security As New SecurityService()
        Dim roles = security.GetRoles()
        ' Looks a role up by name; Single throws if no role or more than one has that name.
        Dim roleId = Function(name As String) roles.Single(Function(r) r.RoleName = name).RoleId
        ' Each pair is a login name and a status id: 1 for the two usable logins, 2 for the
        ' blocked one. All share the password, the account, the cashier branch as default and the
        ' two branch roles.
        For Each login In {({LoginName, "1"}), ({ChangerName, "1"}), ({BlockedName, "2"})}
            Dim record As New ManagedLoginRecord() With {
                .LoginName = login(0), .Password = Password, .AccountId = account.AccountId, .StatusId = CInt(login(1)),
                .BranchId = CashierBranchId,
                .BranchAssignments = New List(Of BranchAccessRecord) From {
                    New BranchAccessRecord() With {.BranchId = CashierBranchId, .RoleId = roleId("Cashier")},
                    New BranchAccessRecord() With {.BranchId = ManagerBranchId, .RoleId = roleId("Manager")}}}
            ' SaveUser's result must be above 0, and message is the failure text shown otherwise.
            Assert.True(security.SaveUser(record, admin, message) > 0, message)
        Next

        ' The owner is made through the page before the config switch, because in legacy mode the
        ' built-in admin can no longer sign in.
        Dim site = SiteClient.SignedIn()
        site.Get("/Security/Users.aspx")
        ' The account and status values come from the page's options, the Admin role id from the
        ' role list, and the Main Branch row controls from BranchRow.
        site.Post(ShellTests.Fields("txtLoginName", OwnerName, "txtPassword", Password, "ddlAccount", site.OptionValue("ddlAccount", DisplayName), "ddlStatus", "1",
                                    BranchRow(site, "Main Branch", "chkBranchEnabled"), "on", BranchRow(site, "Main Branch", "ddlBranchRole"), roleId("Admin").ToString()), "btnSaveUser")
        Assert.Equal("Login saved successfully.", site.Text("lblUsersMessage"))

        _originalConfig = File.ReadAllText(WebConfigPath)
        ' Whatever word follows value=" for that key is replaced by true, leaving the rest of the
        ' file untouched.
        File.WriteAllText(WebConfigPath, Regex.Replace(_originalConfig, "(key=""UseLegacySqlAuth"" value="")\w+", "${1}true"))
        ' Waits until the site accepts the clerk's sign-in after the restart.
        WaitForSignIn(LoginName, Password)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' The original text goes back, then the wait for the built-in admin, which signs in again
        ' once legacy mode is off, leaves a running site for later classes.
        File.WriteAllText(WebConfigPath, _originalConfig)
        WaitForSignIn("admin", "admin123")
    End Sub

    ''' <summary>Full name of a control in the users page's row of the given branch.</summary>
    Friend Shared Function BranchRow(site As SiteClient, branchName As String, idEnd As String) As String
        ' Finds the branch name ending a span, then the first name attribute after it that ends
        ' with idEnd; Singleline lets the search cross line breaks, so the control is taken from
        ' the first match after that label.
        Return Regex.Match(site.Html, Regex.Escape(branchName) & "</span>.*?name=""([^""]*" & idEnd & ")""", RegexOptions.Singleline).Groups(1).Value
    End Function

    ' The site restarts when web.config changes (a request that comes while it unloads can hang, hence
    ' the pause); wait until the given sign-in works there.
    Private Shared Sub WaitForSignIn(userName As String, password As String)
        Thread.Sleep(3000)
        ' Up to 120 tries a second apart after the pause, about two minutes in all.
        For attempt = 1 To 120
            Try
                SiteClient.SignedIn(userName, password)
                Return
            Catch ex As Exception When attempt < 120
                Thread.Sleep(1000)
            End Try
        Next
    End Sub
End Class
