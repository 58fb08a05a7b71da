Imports System.Text.RegularExpressions
Imports Xunit

' Setup and master data through the running site, signed in as the built-in admin: the setup tiles,
' enterprise information, branches, account categories, bonus rules and targets, the follow-up,
' benchmark, loyalty and discount policies, the master-data editor pages, cash accounts, expenses
' and investors. Global settings that other areas read are put back as they were.
Public Class SetupTests
    ' ---- one test per job ----

    <Fact>
    Public Sub SetupIndexShowsTheTilesTheUserMayOpen()
        ' The admin account (SignedIn with no name) must see a link to each listed page, matched
        ' in the single-quoted href form the tiles render.
        Dim admin = SiteClient.SignedIn()
        admin.Get("/Setup/Index.aspx")
        For Each page In {"/Setup/Branches.aspx", "/Setup/EnterpriseInformation.aspx", "/Setup/AccountCategories.aspx", "/Setup/BonusTargetSetup.aspx", "/MenuSetup/Companies.aspx", "/MenuSetup/Investors.aspx"}
            Assert.Contains("href='" & page & "'", admin.Html)
        Next

        ' The manager account may still open the index itself, since its Url stays there, but the
        ' branch tile is left out for it.
        Dim manager = SiteClient.SignedIn("manager")
        manager.Get("/Setup/Index.aspx")
        Assert.EndsWith("/Setup/Index.aspx", manager.Url)
        Assert.DoesNotContain("href='/Setup/Branches.aspx'", manager.Html)
    End Sub

    <Fact>
    Public Sub EnterpriseInformationShowsAndSavesTheProfile()
        Dim client = SiteClient.SignedIn()
        client.Get("/Setup/EnterpriseInformation.aspx")
        Assert.NotEqual("", client.Field("txtName"))
        Assert.NotEqual("", client.Field("txtEmailSmtpPort"))
        ' The current city is kept so the Finally block can put it back, because the profile is
        ' one shared record.
        Dim city = client.Field("txtCity")
        Try
            Dim newCity = "City " & Suffix()
            client.Post(Fields("txtCity", newCity), "btnSave")
            Assert.Equal("Enterprise information saved successfully.", client.Text("lblMessage"))

            ' A second signed-in client reads the page fresh, so the check proves the city was
            ' stored and not just echoed back in this client's own posted form.
            Dim other = SiteClient.SignedIn()
            other.Get("/Setup/EnterpriseInformation.aspx")
            Assert.Equal(newCity, other.Field("txtCity"))

            ' Text saved with spaces around it shows as it was stored, trimmed.
            client.Post(Fields("txtCity", "  " & newCity & "  "), "btnSave")
            Assert.Equal(newCity, client.Field("txtCity"))
        Finally
            ' Reloads before restoring, so the restore posts a freshly loaded form whatever state
            ' a failed assertion left the page in.
            client.Get("/Setup/EnterpriseInformation.aspx")
            client.Post(Fields("txtCity", city), "btnSave")
        End Try
    End Sub

    <Fact>
    Public Sub BranchesAddsOpensAndEditsABranch()
        Dim client = SiteClient.SignedIn()
        Dim name = "Branch " & Suffix()
        client.Get("/Setup/Branches.aspx")
        ' Check builds the box's full posted name and "on" ticks it; Field on the same name reads
        ' "on" back when the box is ticked.
        client.Post(Fields("txtBranchName", name, "txtGstPercentage", "17", "txtSalesReturnDaysLimit", "7", "txtSalesInvoiceTerms1", "No refunds", Check("chkShowBatchOnSalesInvoice"), "on"), "btnSave")
        ' status=saved in the Url shows the save ends by landing back on the editor, which is
        ' where the new hidBranchId is then read from.
        Assert.Contains("status=saved", client.Url)
        Assert.Equal("Branch saved successfully.", client.Text("lblMessage"))
        Dim branchId = client.Field("hidBranchId")

        ' The list without an Id must show the new branch; opening the page with ?Id= loads that
        ' branch into the editor.
        client.Get("/Setup/Branches.aspx")
        Assert.Contains(name, client.PlainText)
        client.Get("/Setup/Branches.aspx?Id=" & branchId)
        Assert.Equal(name, client.Field("txtBranchName"))
        Assert.Equal("17", client.Field("txtGstPercentage"))
        Assert.Equal("7", client.Field("txtSalesReturnDaysLimit"))
        Assert.Equal("No refunds", client.Field("txtSalesInvoiceTerms1"))
        Assert.Equal("on", client.Field(Check("chkShowBatchOnSalesInvoice")))

        ' Only GST is overridden and Post sends the rest of the current form, so the name check
        ' below shows an edit keeps the fields it did not touch.
        client.Post(Fields("txtGstPercentage", "5.5"), "btnSave")
        client.Get("/Setup/Branches.aspx?Id=" & branchId)
        Assert.Equal("5.5", client.Field("txtGstPercentage"))
        Assert.Equal(name, client.Field("txtBranchName"))
    End Sub

    <Fact>
    Public Sub BranchLogoIsUploadedSavedAndDeleted()
        Dim client = NewBranch()
        client.PostFile("fuBranchLogo", "logo.svg", "<svg xmlns=""http://www.w3.org/2000/svg"" width=""1"" height=""1""/>", "btnUploadLogo")
        Assert.Equal("Branch logo uploaded successfully.", client.Text("lblMessage"))
        Dim logoUrl = client.Field("txtLogoUrl")
        ' The stored URL keeps the uploaded file's .svg extension and sits under
        ' /Content/branch-logos, named "branch-" with two numbers.
        Assert.Matches("^/Content/branch-logos/branch-\d+-\d+\.svg$", logoUrl)
        client.Post(Nothing, "btnSave")
        Assert.Equal(logoUrl, client.Field("txtLogoUrl"))
        ' A SiteClient that never signed in fetches the file, so the logo is served to requests
        ' without a session.
        Dim browser As New SiteClient()
        browser.Get(logoUrl)
        Assert.Equal(200, browser.Status)

        ' A delete whose branch save is refused keeps the logo, on the branch and on disk.
        client.Post(Fields("txtEmailAddress", "branch@"), "btnDeleteLogo")
        Assert.Equal("Enter a valid branch email address.", client.Text("lblMessage"))
        Assert.Equal(logoUrl, client.Field("txtLogoUrl"))
        browser.Get(logoUrl)
        Assert.Equal(200, browser.Status)

        ' Clearing the bad email lets the branch save go through: the file is then gone (404) and
        ' the URL stays empty on a fresh load.
        client.Post(Fields("txtEmailAddress", ""), "btnDeleteLogo")
        Assert.Equal("Branch logo deleted.", client.Text("lblMessage"))
        Assert.Equal("", client.Field("txtLogoUrl"))
        browser.Get(logoUrl)
        Assert.Equal(404, browser.Status)
        client.Get("/Setup/Branches.aspx?Id=" & client.Field("hidBranchId"))
        Assert.Equal("", client.Field("txtLogoUrl"))
    End Sub

    <Fact>
    Public Sub NewBranchEmptiesTheEditor()
        Dim client = NewBranch()
        ' After a save hidBranchId holds the new branch's Id; "0" is what an unsaved, empty editor
        ' carries.
        Assert.NotEqual("0", client.Field("hidBranchId"))
        client.Post(Nothing, "btnClear")
        Assert.EndsWith("/Setup/Branches.aspx", client.Url)
        Assert.Equal("0", client.Field("hidBranchId"))
        Assert.Equal("", client.Field("txtBranchName"))
    End Sub

    <Fact>
    Public Sub AccountCategoriesSavesSearchesOpensAndDeletes()
        Dim client = SiteClient.SignedIn()
        Dim name = "Category " & Suffix()
        client.Get("/Setup/AccountCategories.aspx")
        ' The category is saved for two areas, and reopening it below must bring back both boxes
        ' ticked.
        client.Post(Fields("txtCategoryName", name, Check("chkCustomer"), "on", Check("chkSalesPerson"), "on"), "btnSave")
        Assert.Equal("Account category saved successfully.", client.Text("lblMessage"))

        ' Posting with txtCategorySearch as the event target runs the search the way the box's own
        ' change postback does, without pressing a button.
        client.Post(Fields("txtCategorySearch", name), eventTarget:="txtCategorySearch")
        ' Each grid row carries one select link whose postback call ends in $btnRowSelect and an
        ' encoded quote, so a single match means the unique name filtered the list to one row.
        Assert.Single(Regex.Matches(client.Html, "\$btnRowSelect&#39;"))
        client.Post(Nothing, eventTarget:=RowTarget(client, name, "btnRowSelect"))
        Assert.Equal(name, client.Field("txtCategoryName"))
        Assert.Equal("on", client.Field(Check("chkCustomer")))
        Assert.Equal("on", client.Field(Check("chkSalesPerson")))

        ' Delete acts on the category opened by the row select above, and its name must be gone
        ' from the page.
        client.Post(Nothing, "btnDelete")
        Assert.Equal("Account category deleted successfully.", client.Text("lblMessage"))
        Assert.DoesNotContain(name, client.PlainText)
    End Sub

    <Fact>
    Public Sub BonusRuleIsSavedAndEdited()
        Dim client = SiteClient.SignedIn()
        Dim name = "Rule " & Suffix()
        client.Get("/Setup/BonusRuleSetup.aspx")
        ' Pairing chkIsActive's posted name with Nothing is how these tests turn a box off; the
        ' check tests below rely on the same pairing for chkApplyToAll.
        client.Post(Fields("txtRuleName", name, "ddlRuleType", "Flat", "ddlPeriodType", "Monthly", "txtBonusPercent", "2.5", "txtStartDate", "2026-01-01", "txtEndDate", "2026-12-31", Check("chkApplyToAll"), "on", Check("chkIsActive"), Nothing), "btnSave")
        Assert.Equal("Bonus rule saved successfully.", client.Text("lblMessage"))

        ' The edit link's postback target is read from the new row in the grid and loads the rule
        ' back into the form.
        client.Post(Nothing, eventTarget:=RowTarget(client, name, "btnEditRule"))
        Assert.Equal(name, client.Field("txtRuleName"))
        Assert.Equal("2.5", client.Field("txtBonusPercent"))
        Assert.Equal("2026-01-01", client.Field("txtStartDate"))
        Assert.Equal("2026-12-31", client.Field("txtEndDate"))
        ' Only the percent changes; reopening must show the start date as it was.
        client.Post(Fields("txtBonusPercent", "3"), "btnSave")
        Assert.Equal("Bonus rule saved successfully.", client.Text("lblMessage"))
        client.Post(Nothing, eventTarget:=RowTarget(client, name, "btnEditRule"))
        Assert.Equal("3", client.Field("txtBonusPercent"))
        Assert.Equal("2026-01-01", client.Field("txtStartDate"))
    End Sub

    <Fact>
    Public Sub BonusTargetIsSavedAndEdited()
        Dim client = SiteClient.SignedIn()
        Dim name = "Target " & Suffix()
        client.Get("/Setup/BonusTargetSetup.aspx")
        client.Post(Fields("txtTargetName", name, "ddlPeriodType", "Weekly", "txtTargetAmount", "5000", "txtBonusPercent", "1.5", "txtStartDate", "2026-02-01", Check("chkApplyToAll"), "on", Check("chkIsActive"), Nothing), "btnSave")
        Assert.Equal("Bonus target saved successfully.", client.Text("lblMessage"))

        client.Post(Nothing, eventTarget:=RowTarget(client, name, "btnEditTarget"))
        ' The editor shows the amount as entered, 5000, while the grid shows amounts with a
        ' thousands separator and two decimals, so the edited 6000 appears there as 6,000.00.
        Assert.Equal("5000", client.Field("txtTargetAmount"))
        Assert.Equal("Weekly", client.Field("ddlPeriodType"))
        Assert.Equal("2026-02-01", client.Field("txtStartDate"))
        client.Post(Fields("txtTargetAmount", "6000"), "btnSave")
        Assert.Equal("Bonus target saved successfully.", client.Text("lblMessage"))
        Assert.Contains("6,000.00", RowText(client, name))
    End Sub

    <Fact>
    Public Sub CustomerFollowUpPolicyShowsAndSavesTheDays()
        Dim client = SiteClient.SignedIn()
        client.Get("/Setup/CustomerFollowUpPolicy.aspx")
        ' The current day count is kept for the Finally block, since the policy is one global
        ' value.
        Dim days = client.Field("txtAutoDays")
        Try
            client.Post(Fields("txtAutoDays", "9"), "btnSave")
            Assert.Equal("Customer follow up setup saved successfully.", client.Text("lblMessage"))
            ' A fresh GET shows the value came from storage, not from the posted form.
            client.Get("/Setup/CustomerFollowUpPolicy.aspx")
            Assert.Equal("9", client.Field("txtAutoDays"))
        Finally
            client.Get("/Setup/CustomerFollowUpPolicy.aspx")
            client.Post(Fields("txtAutoDays", days), "btnSave")
        End Try
    End Sub

    <Fact>
    Public Sub InvestmentBenchmarksAreSavedEditedWithOneDefault()
        Dim client = SiteClient.SignedIn()
        client.Get("/Setup/CustomerInvestmentBenchmark.aspx")
        ' Finds the current default: a row whose third cell holds a span around a checked input,
        ' capturing the first cell's text as the name. FirstOrDefault gives Nothing when no row is
        ' checked, and then nothing is restored.
        Dim formerDefault = Regex.Matches(client.Html, "<tr[^>]*>\s*<td>([^<]*)</td><td>[^<]*</td><td><span[^>]*><input[^>]*checked").Cast(Of Match)().Select(Function(m) m.Groups(1).Value).FirstOrDefault()
        Dim first = "Benchmark " & Suffix()
        Dim second = "Benchmark " & Suffix()
        Try
            client.Post(Fields("txtBenchmarkName", first, "txtExpectedMultiple", "2.5", Check("chkIsDefault"), "on"), "btnSave")
            Assert.Equal("Customer investment benchmark saved successfully.", client.Text("lblMessage"))
            ' Saving a second default must clear the first, so at most one benchmark stays
            ' default, read from each row's first check box.
            client.Post(Fields("txtBenchmarkName", second, "txtExpectedMultiple", "3", Check("chkIsDefault"), "on"), "btnSave")
            ' The grid shows a multiple with two decimals and an x, so 2.5 appears as 2.50x, while
            ' the editor below shows it as entered.
            Assert.Contains("2.50x", RowText(client, first))
            Assert.False(IsDefault(Row(client, first)))
            Assert.True(IsDefault(Row(client, second)))

            client.Post(Nothing, eventTarget:=RowTarget(client, first, "btnEditBenchmark"))
            Assert.Equal("2.5", client.Field("txtExpectedMultiple"))
            client.Post(Fields("txtExpectedMultiple", "4"), "btnSave")
            Assert.Contains("4.00x", RowText(client, first))
            ' A multiple with more than two decimals shows as stored when opened again.
            client.Post(Nothing, eventTarget:=RowTarget(client, first, "btnEditBenchmark"))
            client.Post(Fields("txtExpectedMultiple", "1.125"), "btnSave")
            client.Post(Nothing, eventTarget:=RowTarget(client, first, "btnEditBenchmark"))
            Assert.Equal("1.125", client.Field("txtExpectedMultiple"))
        Finally
            ' Reopens the former default and saves it with the box ticked, which by the
            ' one-default rule shown above takes the default off this test's benchmarks.
            If formerDefault IsNot Nothing Then
                client.Get("/Setup/CustomerInvestmentBenchmark.aspx")
                client.Post(Nothing, eventTarget:=RowTarget(client, formerDefault, "btnEditBenchmark"))
                client.Post(Fields(Check("chkIsDefault"), "on"), "btnSave")
            End If
        End Try
    End Sub

    <Fact>
    Public Sub LoyaltyRuleIsShownAndSavedWithItsTiers()
        Dim client = SiteClient.SignedIn()
        client.Get("/Setup/LoyaltyRuleSetup.aspx")
        ' All four values are kept so the Finally block can restore the shared loyalty setup.
        Dim ruleName = client.Field("txtRuleName")
        Dim pointsPerAmount = client.Field("txtPointsPerAmount")
        Dim redemptionValue = client.Field("txtRedemptionValuePerPoint")
        Dim earnMultiplier = client.Field("txtEarnMultiplier")
        ' Each tier row posts a field whose name ends in $txtTierName, so counting that ending
        ' counts tiers; requiring at least one makes the later comparison cover real tiers.
        Dim tiers = Regex.Matches(client.Html, "\$txtTierName""").Count
        Assert.True(tiers > 0)
        Try
            Dim newName = "Loyalty " & Suffix()
            ' Four-decimal values are kept through the form, not rounded to two by the next save.
            client.Post(Fields("txtRuleName", newName, "txtPointsPerAmount", "0.0125", "txtRedemptionValuePerPoint", "0.005", "txtEarnMultiplier", "1.125"), "btnSave")
            Assert.Equal("Loyalty setup saved successfully.", client.Text("lblMessage"))
            ' A second save with nothing overridden sends back exactly what the form showed after
            ' the first save.
            client.Post(Nothing, "btnSave")
            Assert.Equal("Loyalty setup saved successfully.", client.Text("lblMessage"))

            Dim other = SiteClient.SignedIn()
            other.Get("/Setup/LoyaltyRuleSetup.aspx")
            Assert.Equal(newName, other.Field("txtRuleName"))
            Assert.Equal("0.0125", other.Field("txtPointsPerAmount"))
            Assert.Equal("0.005", other.Field("txtRedemptionValuePerPoint"))
            Assert.Equal("1.125", other.Field("txtEarnMultiplier"))
            ' The tier count seen by another client is unchanged, so saving the header values
            ' keeps the tiers.
            Assert.Equal(tiers, Regex.Matches(other.Html, "\$txtTierName""").Count)
        Finally
            client.Get("/Setup/LoyaltyRuleSetup.aspx")
            ' Only the four header fields are restored, since the test never edits the tiers.
            client.Post(Fields("txtRuleName", ruleName, "txtPointsPerAmount", pointsPerAmount, "txtRedemptionValuePerPoint", redemptionValue, "txtEarnMultiplier", earnMultiplier), "btnSave")
        End Try
    End Sub

    <Fact>
    Public Sub SalesDiscountPolicyShowsAndSavesMarginAndBarcodeStart()
        Dim client = SiteClient.SignedIn()
        client.Get("/Setup/SalesDiscountPolicy.aspx")
        ' Both values are kept for the Finally block, since this policy is shared by every user.
        Dim margin = client.Field("txtMinimumMarginPercent")
        Dim start = client.Field("txtAutoBarcodeStartingNumber")
        Try
            client.Post(Fields("txtMinimumMarginPercent", "12.5", "txtAutoBarcodeStartingNumber", "100500"), "btnSave")
            Assert.Equal("Sales discount setup saved successfully.", client.Text("lblMessage"))
            client.Get("/Setup/SalesDiscountPolicy.aspx")
            Assert.Equal("12.5", client.Field("txtMinimumMarginPercent"))
            Assert.Equal("100500", client.Field("txtAutoBarcodeStartingNumber"))
        Finally
            client.Get("/Setup/SalesDiscountPolicy.aspx")
            client.Post(Fields("txtMinimumMarginPercent", margin, "txtAutoBarcodeStartingNumber", start), "btnSave")
        End Try
    End Sub

    <Theory>
    <InlineData("BankAccounts", "Bank Account")>
    <InlineData("PLAccounts", "P/L Account")>
    <InlineData("Companies", "Company")>
    <InlineData("ExpenseCategories", "Expense Category")>
    <InlineData("ProductGroups", "Product Group")>
    <InlineData("FixedAssets", "Fixed Asset")>
    <InlineData("MiscellaneousCategories", "Miscellaneous Category")>
    <InlineData("ProductSubGroups", "Product Sub Group")>
    Public Sub MasterDataEditorListsSavesOpensAndDeletes(page As String, singular As String)
        Dim client = SiteClient.SignedIn()
        Dim name = page & " " & Suffix()
        ' The theory runs once per editor: page gives the URL under /MenuSetup and singular is the
        ' word on the Save button and in both messages, as in "Bank Account saved successfully.".
        client.Get("/MenuSetup/" & page & ".aspx")
        ' The caption is matched without regard to case.
        Assert.Contains("value=""Save " & singular, client.Html, StringComparison.OrdinalIgnoreCase)
        ' Other areas' tests make product families with group, sub group and company 1 that they
        ' never save here, so a first record takes the lowest free Id before the one deleted below.
        client.Post(Fields("txtName", name & " first"), "btnSave")
        client.Post(Fields("txtName", name), "btnSave")
        Assert.Equal(singular & " saved successfully.", client.Text("lblMessage"))

        client.Get("/MenuSetup/" & page & ".aspx")
        client.Post(Nothing, eventTarget:=RowTarget(client, name, "btnRowSelect"))
        Assert.Equal(name, client.Field("txtName"))
        client.Post(Nothing, "btnDelete")
        Assert.Equal(singular & " deleted successfully.", client.Text("lblMessage"))
        ' Matches the name as a whole element's text, because the record saved with the " first"
        ' ending stays listed and contains this name as a prefix, so a plain-text search would
        ' still find it.
        Assert.DoesNotContain(">" & name & "<", client.Html)
    End Sub

    <Fact>
    Public Sub CashAccountsSavesSearchesOpensAndDeletes()
        Dim client = SiteClient.SignedIn()
        Dim name = "Cash " & Suffix()
        ' The mobile takes its own random suffix, so searching by it below leaves only this
        ' account.
        Dim mobile = "0300" & Suffix()
        client.Get("/MenuSetup/CashAccounts.aspx")
        client.Post(Fields("txtName", name, "txtMobile", mobile, "txtOpeningBalance", "150"), "btnSave")
        Assert.Equal("Cash account saved successfully.", client.Text("lblMessage"))

        client.Post(Fields("txtCashAccountSearch", mobile), eventTarget:="txtCashAccountSearch")
        Assert.Single(Regex.Matches(client.Html, "\$btnRowSelect&#39;"))
        client.Post(Nothing, eventTarget:=RowTarget(client, name, "btnRowSelect"))
        Assert.Equal(name, client.Field("txtName"))
        ' The balance entered as 150 comes back with two decimals.
        Assert.Equal("150.00", client.Field("txtOpeningBalance"))

        client.Post(Nothing, "btnDelete")
        Assert.Equal("Cash account deleted successfully.", client.Text("lblMessage"))
        Assert.DoesNotContain(name, client.PlainText)
    End Sub

    <Fact>
    Public Sub ExpensesSavesOpensAndDeletes()
        Dim client = SiteClient.SignedIn()
        ' AddExpenseCategory leaves the client on the category editor, so the expense page is
        ' opened next.
        Dim category = AddExpenseCategory(client)
        Dim name = "Expense " & Suffix()
        client.Get("/MenuSetup/Expenses.aspx")
        ' OptionValue turns the category's shown text into the value the dropdown posts.
        client.Post(Fields("txtName", name, "ddlExpenseCategory", client.OptionValue("ddlExpenseCategory", category)), "btnSave")
        Assert.Equal("Expense saved successfully.", client.Text("lblMessage"))
        ' The expense's grid row shows its category by name.
        Assert.Contains(category, RowText(client, name))

        client.Post(Nothing, eventTarget:=RowTarget(client, name, "btnRowSelect"))
        Assert.Equal(name, client.Field("txtName"))
        Assert.Equal(client.OptionValue("ddlExpenseCategory", category), client.Field("ddlExpenseCategory"))
        client.Post(Nothing, "btnDelete")
        Assert.Equal("Expense deleted successfully.", client.Text("lblMessage"))
        Assert.DoesNotContain(name, client.PlainText)
    End Sub

    <Fact>
    Public Sub InvestorsShowsSharesAndSavesSearchesOpensAndDeletes()
        Dim client = SiteClient.SignedIn()
        Dim first = "Investor " & Suffix()
        Dim second = "Investor " & Suffix()
        client.Get("/MenuSetup/Investors.aspx")
        client.Post(Fields("txtName", first, "txtInvestmentAmount", "300"), "btnSave")
        Assert.Equal("Investor saved successfully.", client.Text("lblMessage"))
        client.Post(Fields("txtName", second, "txtInvestmentAmount", "100"), "btnSave")
        ' Shares follow amounts, so 300 against 100 gives 3:1 whatever other investors exist. With
        ' a total of 400 the rows read 75.00 and 25.00, and 75 − 3 × 25 = 0. The ±0.05 range
        ' covers two-decimal rounding of up to 0.005 + 3 × 0.005 = 0.02.
        Dim firstShare = Share(RowText(client, first))
        Assert.InRange(firstShare - 3D * Share(RowText(client, second)), -0.05D, 0.05D)

        ' Filtering by the second name must leave exactly one row.
        client.Post(Fields("txtInvestorSearch", second), eventTarget:="txtInvestorSearch")
        Assert.Single(Regex.Matches(client.Html, "\$btnRowSelect&#39;"))
        client.Post(Nothing, eventTarget:=RowTarget(client, second, "btnRowSelect"))
        Assert.Equal(second, client.Field("txtName"))
        Assert.Equal("100.00", client.Field("txtInvestmentAmount"))
        client.Post(Nothing, "btnDelete")
        Assert.Equal("Investor deleted successfully.", client.Text("lblMessage"))

        client.Get("/MenuSetup/Investors.aspx")
        ' With the second investor deleted the total falls, so the first's share must rise.
        Assert.True(Share(RowText(client, first)) > firstShare)
        ' Deletes the first investor too, so no test investor stays in the total that other shares
        ' are computed from.
        client.Post(Nothing, eventTarget:=RowTarget(client, first, "btnRowSelect"))
        client.Post(Nothing, "btnDelete")
    End Sub

    ' ---- rules and error paths ----

    <Fact>
    Public Sub SetupPagesSendUsersWithoutThePermissionToTheDashboard()
        Dim manager = SiteClient.SignedIn("manager")
        For Each page In {"/Setup/Branches.aspx", "/Setup/EnterpriseInformation.aspx", "/Setup/AccountCategories.aspx", "/Setup/BonusRuleSetup.aspx",
                          "/Setup/BonusTargetSetup.aspx", "/Setup/CustomerFollowUpPolicy.aspx", "/Setup/CustomerInvestmentBenchmark.aspx",
                          "/Setup/LoyaltyRuleSetup.aspx", "/Setup/SalesDiscountPolicy.aspx", "/MenuSetup/Companies.aspx", "/MenuSetup/ProductSubGroups.aspx",
                          "/MenuSetup/Expenses.aspx", "/MenuSetup/Investors.aspx"}
            manager.Get(page)
            ' Each listed page must send the manager to the dashboard with denied=1 in the query.
            Assert.Contains("/Dashboard/Home.aspx?denied=1", manager.Url)
        Next
        ' The cash accounts page asks for no permission of its own.
        manager.Get("/MenuSetup/CashAccounts.aspx")
        Assert.EndsWith("/MenuSetup/CashAccounts.aspx", manager.Url)

        ' The branch form, left open from the admin's sign-in, saves nothing when the manager sends it.
        Dim admin = SiteClient.SignedIn()
        admin.Get("/Setup/Branches.aspx")
        Dim name = "Branch " & Suffix()
        ' Copying the admin's Html and Url makes the manager post the admin's rendered form,
        ' hidden state included, from the manager's own session. The save must be refused with the
        ' same redirect, and the admin's list must not show the name.
        manager.Html = admin.Html
        manager.Url = admin.Url
        manager.Post(Fields("txtBranchName", name), "btnSave")
        Assert.Contains("/Dashboard/Home.aspx?denied=1", manager.Url)
        admin.Get("/Setup/Branches.aspx")
        Assert.DoesNotContain(name, admin.PlainText)
    End Sub

    <Fact>
    Public Sub EnterpriseInformationRefusesMissingNameBadEmailAndChannelsWithoutSettings()
        Dim client = SiteClient.SignedIn()
        ' Each case pairs the fields to post with the message expected. The channel cases come in
        ' twos: the first leaves one required setting blank, and the second fills it so the next
        ' required setting is the one reported.
        Dim cases = {
            ({"txtName", ""}, "Enterprise name is required."),
            ({"txtEmailAddress", "owner@"}, "Enter a valid enterprise email address."),
            ({Check("chkWhatsAppApiEnabled"), "on", "txtWhatsAppPhoneNumberId", ""}, "WhatsApp phone number ID is required when enterprise API is enabled."),
            ({Check("chkWhatsAppApiEnabled"), "on", "txtWhatsAppPhoneNumberId", "123", "txtWhatsAppAccessToken", ""}, "WhatsApp access token is required when enterprise API is enabled."),
            ({Check("chkEmailApiEnabled"), "on", "txtEmailSmtpHost", ""}, "SMTP host is required when email sending is enabled."),
            ({Check("chkEmailApiEnabled"), "on", "txtEmailSmtpHost", "127.0.0.1", "txtEmailSenderAddress", ""}, "Sender email address is required when email sending is enabled."),
            ({Check("chkSmsApiEnabled"), "on", "txtSmsApiUrl", ""}, "SMS API URL is required when SMS sending is enabled."),
            ({Check("chkSmsApiEnabled"), "on", "txtSmsApiUrl", "http://127.0.0.1/sms", "txtSmsApiToken", ""}, "SMS API token is required when SMS sending is enabled.")}
        For Each item In cases
            ' Reloads before each case so the previous case's overrides don't carry into this one.
            client.Get("/Setup/EnterpriseInformation.aspx")
            ' Item1 is a String array, which Fields takes as its ParamArray directly.
            client.Post(Fields(item.Item1), "btnSave")
            Assert.Equal(item.Item2, client.Text("lblMessage"))
        Next
    End Sub

    <Fact>
    Public Sub BranchSaveRefusesBlankNameNegativeGstBadEmailAndDuplicateName()
        Dim client = NewBranch()
        ' name is the branch NewBranch just saved; the GET opens an empty editor, so saving that
        ' name again makes a second branch and must hit the duplicate check.
        Dim name = client.Field("txtBranchName")
        client.Get("/Setup/Branches.aspx")
        client.Post(Fields("txtBranchName", " "), "btnSave")
        Assert.Equal("Branch name is required.", client.Text("lblMessage"))
        ' Overrides carry forward from post to post, so each step also clears the previous step's
        ' fault (name, then GST, then email) and the next check is reached.
        client.Post(Fields("txtBranchName", name & " b", "txtGstPercentage", "-1"), "btnSave")
        Assert.Equal("GST percentage cannot be negative.", client.Text("lblMessage"))
        client.Post(Fields("txtGstPercentage", "0", "txtEmailAddress", "branch@"), "btnSave")
        Assert.Equal("Enter a valid branch email address.", client.Text("lblMessage"))
        client.Post(Fields("txtBranchName", name, "txtEmailAddress", ""), "btnSave")
        Assert.Equal("A branch with the same name already exists.", client.Text("lblMessage"))

        ' The page reads a negative day limit as 0, so the service's own check is never reached from here.
        client.Post(Fields("txtBranchName", name & " b", "txtBackEntryDaysLimit", "-2"), "btnSave")
        Assert.Equal("Branch saved successfully.", client.Text("lblMessage"))
        ' The form reads back 0, the value the page turned -2 into before saving.
        Assert.Equal("0", client.Field("txtBackEntryDaysLimit"))
    End Sub

    <Fact>
    Public Sub BranchLogoUploadWantsAFileOfAnImageType()
        Dim client = NewBranch()
        ' Pressing upload with no file gives the choose-a-file message; the .txt file after it is
        ' refused by type and leaves the logo URL empty.
        client.Post(Nothing, "btnUploadLogo")
        Assert.Equal("Choose a logo file first.", client.Text("lblMessage"))
        client.PostFile("fuBranchLogo", "logo.txt", "not an image", "btnUploadLogo")
        Assert.Equal("Allowed logo types are PNG, JPG, GIF, SVG, and WEBP.", client.Text("lblMessage"))
        Assert.Equal("", client.Field("txtLogoUrl"))
    End Sub

    <Fact>
    Public Sub AccountCategoryNeedsNameAreaAndUniqueNameAndDeleteNeedsASelection()
        Dim client = SiteClient.SignedIn()
        Dim name = "Category " & Suffix()
        client.Get("/Setup/AccountCategories.aspx")
        ' Delete before any category is opened is refused.
        client.Post(Nothing, "btnDelete")
        Assert.Equal("Select a category first.", client.Text("lblMessage"))
        client.Post(Fields("txtCategoryName", ""), "btnSave")
        ' A blank name is caught by the page's validation summary before any lblMessage check
        ' runs.
        Assert.Equal("Category name is required.", client.Text("ValidationSummary1"))
        client.Post(Fields("txtCategoryName", name), "btnSave")
        Assert.Equal("Select at least one applicable area.", client.Text("lblMessage"))
        client.Post(Fields("txtCategoryName", name, Check("chkSupplier"), "on"), "btnSave")
        Assert.Equal("Account category saved successfully.", client.Text("lblMessage"))
        ' The name differs only in case and the area differs too, yet it counts as a duplicate, so
        ' names are compared without regard to case.
        client.Post(Fields("txtCategoryName", name.ToUpperInvariant(), Check("chkEmployee"), "on"), "btnSave")
        Assert.Equal("Category name already exists.", client.Text("lblMessage"))
    End Sub

    <Fact>
    Public Sub BonusRuleAndTargetChecks()
        Dim client = SiteClient.SignedIn()
        client.Get("/Setup/BonusRuleSetup.aspx")
        Dim rule = "Rule " & Suffix()
        ' The steps run in order, each posting on top of the form the last one left. Each fixes
        ' one fault so the next check is the one reported: name, rule type, period, then
        ' assignment.
        For Each item In {
            ({"txtRuleName", " "}, "Enter rule name."),
            ({"txtRuleName", rule}, "Select rule type."),
            ({"ddlRuleType", "TargetBased"}, "Select period type."),
            ({"ddlPeriodType", "Daily", Check("chkApplyToAll"), Nothing}, "Select salesman or enable global assignment.")}
            client.Post(Fields(item.Item1), "btnSave")
            Assert.Equal(item.Item2, client.Text("lblMessage"))
        Next

        client.Get("/Setup/BonusTargetSetup.aspx")
        Dim target = "Target " & Suffix()
        For Each item In {
            ({"txtTargetName", ""}, "Enter target name."),
            ({"txtTargetName", target}, "Select period type."),
            ({"ddlPeriodType", "Monthly", "txtTargetAmount", "0"}, "Target amount must be greater than zero."),
            ({"txtTargetAmount", "100", Check("chkApplyToAll"), Nothing}, "Select salesman or enable global assignment.")}
            client.Post(Fields(item.Item1), "btnSave")
            Assert.Equal(item.Item2, client.Text("lblMessage"))
        Next
        ' None of the refused posts saved the target, so its name is not on the page.
        Assert.DoesNotContain(target, client.PlainText)
    End Sub

    <Fact>
    Public Sub PolicyPagesRefuseNegativeOrZeroValues()
        Dim client = SiteClient.SignedIn()
        client.Get("/Setup/CustomerFollowUpPolicy.aspx")
        Dim days = client.Field("txtAutoDays")
        ' A refused negative leaves the stored days as they were, checked on a fresh load.
        client.Post(Fields("txtAutoDays", "-3"), "btnSave")
        Assert.Equal("Auto follow up period cannot be negative.", client.Text("lblMessage"))
        client.Get("/Setup/CustomerFollowUpPolicy.aspx")
        Assert.Equal(days, client.Field("txtAutoDays"))

        client.Get("/Setup/SalesDiscountPolicy.aspx")
        client.Post(Fields("txtMinimumMarginPercent", "-1"), "btnSave")
        Assert.Equal("Minimum margin percent cannot be negative.", client.Text("lblMessage"))
        ' A zero margin passes its check, so the barcode starting number of 0 is what gets
        ' refused.
        client.Post(Fields("txtMinimumMarginPercent", "0", "txtAutoBarcodeStartingNumber", "0"), "btnSave")
        Assert.Equal("Auto barcode starting number must be greater than zero.", client.Text("lblMessage"))

        client.Get("/Setup/CustomerInvestmentBenchmark.aspx")
        client.Post(Fields("txtBenchmarkName", " "), "btnSave")
        Assert.Equal("Benchmark name is required.", client.Text("lblMessage"))
        client.Post(Fields("txtBenchmarkName", "Benchmark " & Suffix(), "txtExpectedMultiple", "0"), "btnSave")
        Assert.Equal("Expected sales multiple must be greater than zero.", client.Text("lblMessage"))

        client.Get("/Setup/LoyaltyRuleSetup.aspx")
        ' A zero step and a negative points-per-amount give the same earning message.
        client.Post(Fields("txtAmountPerPointStep", "0"), "btnSave")
        Assert.Equal("Points earning values must be valid.", client.Text("lblMessage"))
        client.Post(Fields("txtAmountPerPointStep", "100", "txtPointsPerAmount", "-1"), "btnSave")
        Assert.Equal("Points earning values must be valid.", client.Text("lblMessage"))
        client.Post(Fields("txtPointsPerAmount", "1", "txtRedemptionValuePerPoint", "-1"), "btnSave")
        Assert.Equal("Redemption values must be valid.", client.Text("lblMessage"))
    End Sub

    <Fact>
    Public Sub MasterDataEditorRefusesBlankAndDuplicateNamesAndDeletesOnlyUnusedRecords()
        Dim client = SiteClient.SignedIn()
        Dim category = AddExpenseCategory(client)
        ' AddExpenseCategory leaves the editor with no record opened, so this delete is refused.
        client.Post(Nothing, "btnDelete")
        Assert.Equal("Select a record before deleting.", client.Text("lblMessage"))
        client.Post(Fields("txtName", ""), "btnSave")
        Assert.Equal("Name is required.", client.Text("ValidationSummary1"))
        ' Saving the just-added category's name as a new record hits the duplicate check.
        client.Post(Fields("txtName", category), "btnSave")
        Assert.Equal("A record with the same name already exists.", client.Text("lblMessage"))

        client.Get("/MenuSetup/Expenses.aspx")
        ' An expense tied to the category puts it in use, so its delete is refused and it stays
        ' listed.
        client.Post(Fields("txtName", "Expense " & Suffix(), "ddlExpenseCategory", client.OptionValue("ddlExpenseCategory", category)), "btnSave")
        client.Get("/MenuSetup/ExpenseCategories.aspx")
        client.Post(Nothing, eventTarget:=RowTarget(client, category, "btnRowSelect"))
        client.Post(Nothing, "btnDelete")
        Assert.Equal("This expense category is already used in expenses and cannot be deleted.", client.Text("lblMessage"))
        Assert.Contains(category, client.PlainText)
    End Sub

    <Fact>
    Public Sub CashAccountsExpensesAndInvestorsRefuseBlankAndDuplicateNamesAndDeleteWithoutSelection()
        Dim client = SiteClient.SignedIn()
        Dim cash = "Cash " & Suffix()
        client.Get("/MenuSetup/CashAccounts.aspx")
        client.Post(Nothing, "btnDelete")
        Assert.Equal("Select a cash account first.", client.Text("lblMessage"))
        client.Post(Fields("txtName", ""), "btnSave")
        Assert.Equal("Cash account name is required.", client.Text("ValidationSummary1"))
        client.Post(Fields("txtName", cash), "btnSave")
        ' Posting the same name twice must get the duplicate message on the second save; expenses
        ' and investors below follow the same pattern.
        client.Post(Fields("txtName", cash), "btnSave")
        Assert.Equal("Cash account name already exists.", client.Text("lblMessage"))

        Dim category = AddExpenseCategory(client)
        Dim expense = "Expense " & Suffix()
        client.Get("/MenuSetup/Expenses.aspx")
        client.Post(Nothing, "btnDelete")
        Assert.Equal("Select an expense before deleting.", client.Text("lblMessage"))
        client.Post(Fields("txtName", ""), "btnSave")
        Assert.Equal("Expense name is required.", client.Text("ValidationSummary1"))
        ' "0" is posted as the dropdown value meaning no category chosen.
        client.Post(Fields("txtName", expense, "ddlExpenseCategory", "0"), "btnSave")
        Assert.Equal("Select an expense category.", client.Text("lblMessage"))
        client.Post(Fields("txtName", expense, "ddlExpenseCategory", client.OptionValue("ddlExpenseCategory", category)), "btnSave")
        client.Post(Fields("txtName", expense, "ddlExpenseCategory", client.OptionValue("ddlExpenseCategory", category)), "btnSave")
        Assert.Equal("An expense with the same name already exists.", client.Text("lblMessage"))

        Dim investor = "Investor " & Suffix()
        client.Get("/MenuSetup/Investors.aspx")
        client.Post(Nothing, "btnDelete")
        Assert.Equal("Select an investor first.", client.Text("lblMessage"))
        client.Post(Fields("txtName", ""), "btnSave")
        Assert.Equal("Investor name is required.", client.Text("ValidationSummary1"))
        client.Post(Fields("txtName", investor), "btnSave")
        client.Post(Fields("txtName", investor), "btnSave")
        Assert.Equal("This investor name already exists.", client.Text("lblMessage"))
        client.Get("/MenuSetup/Investors.aspx")
        ' Removes the investor left by the duplicate check, so it does not stay among the
        ' investors whose shares the share test compares.
        client.Post(Nothing, eventTarget:=RowTarget(client, investor, "btnRowSelect"))
        client.Post(Nothing, "btnDelete")
    End Sub

    ' ---- helpers ----

    Private Shared Function Suffix() As String
        ' The "N" format gives 32 hex digits without dashes; the first 8 keep names apart across
        ' runs, so leftovers from earlier runs don't trip duplicate-name checks.
        Return Guid.NewGuid().ToString("N").Substring(0, 8)
    End Function

    ''' <summary>
    ''' Arguments alternate name and value: Fields("a","1","b","2") gives a→1 and b→2. A repeated
    ''' name keeps its last value. With an odd count the loop stops at Length−2, so ("a","1","b")
    ''' keeps only a→1.
    ''' </summary>
    Private Shared Function Fields(ParamArray pairs As String()) As Dictionary(Of String, String)
        Dim result As New Dictionary(Of String, String)()
        For i = 0 To pairs.Length - 2 Step 2
            result(pairs(i)) = pairs(i + 1)
        Next
        Return result
    End Function

    ''' <summary>A check box's posted name: unchecked boxes are not in the form, so their end can't be matched.</summary>
    Private Shared Function Check(id As String) As String
        ' The prefix is the page's naming chain for controls in the main content area, giving for
        ' example ctl00$MainContent$chkCustomer.
        Return "ctl00$MainContent$" & id
    End Function

    ''' <summary>A signed-in client on a freshly saved branch's editor.</summary>
    Private Shared Function NewBranch() As SiteClient
        Dim client = SiteClient.SignedIn()
        client.Get("/Setup/Branches.aspx")
        client.Post(Fields("txtBranchName", "Branch " & Suffix()), "btnSave")
        ' Asserting here makes a test built on this helper fail at the branch save itself if
        ' saving breaks.
        Assert.Equal("Branch saved successfully.", client.Text("lblMessage"))
        Return client
    End Function

    ''' <summary>Adds an expense category through its editor page and leaves the client there.</summary>
    Private Shared Function AddExpenseCategory(client As SiteClient) As String
        Dim name = "Expense category " & Suffix()
        client.Get("/MenuSetup/ExpenseCategories.aspx")
        client.Post(Fields("txtName", name), "btnSave")
        ' The message uses the same capitalised singular as the theory's "Expense Category" case.
        Assert.Equal("Expense Category saved successfully.", client.Text("lblMessage"))
        Return name
    End Function

    Private Shared Function Row(client As SiteClient, text As String) As String
        ' Singleline lets . cross line breaks, and the lazy .*? stops at the first </tr>. The text
        ' must be an element's whole content between > and <, so "Inv 1" does not match a row
        ' showing "Inv 12". When no row shows the text, the exception names it.
        Dim found = Regex.Matches(client.Html, "<tr[^>]*>.*?</tr>", RegexOptions.Singleline).Cast(Of Match)().FirstOrDefault(Function(m) m.Value.Contains(">" & text & "<"))
        If found Is Nothing Then Throw New InvalidOperationException("No grid row shows " & text)
        Return found.Value
    End Function

    Private Shared Function RowText(client As SiteClient, text As String) As String
        ' Tags become spaces, entities are decoded and runs of whitespace collapse, so
        ' <td>Ann</td><td>1,000.00</td> gives "Ann 1,000.00".
        Return Regex.Replace(System.Net.WebUtility.HtmlDecode(Regex.Replace(Row(client, text), "<[^>]+>", " ")), "\s+", " ").Trim()
    End Function

    ''' <summary>The postback target of the link with the given id in the grid row that shows the text.</summary>
    Private Shared Function RowTarget(client As SiteClient, text As String, linkId As String) As String
        ' In the rendered row the quotes around the target are &#39;, so the group captures the
        ' full control name ending in $ plus the link id. Without a match the group's Value is an
        ' empty string.
        Return Regex.Match(Row(client, text), "__doPostBack\(&#39;([^&]*\$" & linkId & ")&#39;").Groups(1).Value
    End Function

    ''' <summary>Whether a benchmark row's Default box (its first check box) is checked.</summary>
    Private Shared Function IsDefault(row As String) As Boolean
        ' Only the first input tag in the row is examined, and "checked" anywhere in that tag
        ' counts.
        Return Regex.Match(row, "<input[^>]*>").Value.Contains("checked")
    End Function

    ''' <summary>The share % in an investor's row: name, amount, share.</summary>
    Private Shared Function Share(rowText As String) As Decimal
        ' Takes numbers that have a decimal point, strips thousands commas and parses with
        ' invariant culture. Index 1 is the second such number, the share after the amount:
        ' "Investor ab 300.00 75.00" gives 300.00, 75.00, and 75.00 is returned. Whole numbers
        ' without a point are skipped.
        Dim numbers = Regex.Matches(rowText, "[\d,]+\.\d+").Cast(Of Match)().Select(Function(m) Decimal.Parse(m.Value.Replace(",", ""), System.Globalization.CultureInfo.InvariantCulture)).ToList()
        Return numbers(1)
    End Function
End Class
