Imports System.Data.SqlClient

Public Class CustomerPaymentReceiptRepository
    ''' <summary>
    ''' Voucher type written on every receipt this class inserts. It also selects which serial
    ''' sequence GetNextSerialId numbers. Reads, updates and deletes accept it alongside the legacy
    ''' type.
    ''' </summary>
    Public Const CustomerPaymentReceiptType As Integer = 2
    ''' <summary>
    ''' Older receipt type that this class can still read, update and soft-delete. It is never
    ''' inserted and never counted when the next serial is picked.
    ''' </summary>
    Private Const LegacyCustomerPaymentReceiptType As Integer = 1

    ''' <summary>
    ''' Builds the customer drop-down list for the caller's enterprise and branch, ordered by name.
    ''' Only live, active accounts with Category 1 appear. This is the same category the receipt
    ''' readers use to recognise untagged legacy customer rows.
    ''' </summary>
    Public Function GetCustomerOptions(currentUser As UserIdentity) As List(Of LookupItemRecord)
        Dim items As New List(Of LookupItemRecord)()
        Using connection As SqlConnection = DatabaseFactory.CreateConnection()
            ' Every filter is a bound parameter or a literal, so the list depends only on the
            ' caller's EnterpriseId and BranchId. An empty result gives an empty list, not
            ' Nothing.
            Using command As New SqlCommand("SELECT Id, Name FROM Accounts WHERE EnterpriseId = @EnterpriseId AND BranchId = @BranchId AND Category = 1 AND Deleted = 0 AND Inactive = 0 ORDER BY Name", connection)
                command.Parameters.AddWithValue("@EnterpriseId", currentUser.EnterpriseId)
                command.Parameters.AddWithValue("@BranchId", currentUser.BranchId)
                connection.Open()
                Using reader As SqlDataReader = command.ExecuteReader()
                    Do While reader.Read()
                        items.Add(New LookupItemRecord() With {
                            .Id = Convert.ToInt32(reader("Id")),
                            .Name = Convert.ToString(reader("Name"))
                        })
                    Loop
                End Using
            End Using
        End Using
        Return items
    End Function

    ''' <summary>
    ''' Maps the paid-from category key the user picked to its account list. The keys match the
    ''' values stored in DrAccountCategory and produced by the category CASE in the readers. Any
    ''' other key, Nothing included, gives an empty list, so an unknown category simply offers no
    ''' accounts.
    ''' </summary>
    Public Function GetReceiptAccountOptions(currentUser As UserIdentity, categoryKey As String) As List(Of LookupItemRecord)
        Select Case categoryKey
            Case "CashAccounts"
                ' Cash accounts come from PaymentVoucherRepository, which receives the same key.
                Return New PaymentVoucherRepository().GetPaidFromOptions(currentUser, categoryKey)
            Case "BankAccounts"
                ' Bank accounts are read from the BankAccounts table, which the readers also join
                ' to name the paid-from side.
                Return GetTableOptions("BankAccounts", currentUser.EnterpriseId, currentUser.BranchId)
            Case Else
                Return New List(Of LookupItemRecord)()
        End Select
    End Function

    ''' <summary>
    ''' Single entry point for saving. A positive VoucherId updates the existing row and returns
    ''' that same id. Anything else inserts a new type-2 receipt and returns the id it was given.
    ''' </summary>
    Public Function SaveReceipt(currentUser As UserIdentity, receipt As PaymentVoucherRecord) As Integer
        ' A VoucherId of 0 or less means the record has never been saved. In that case control
        ' falls through to the insert path below.
        If receipt IsNot Nothing AndAlso receipt.VoucherId > 0 Then
            UpdateReceipt(currentUser, receipt)
            Return receipt.VoucherId
        End If

        Dim nextVoucherId As Integer
        Dim nextSerialId As Integer
        ' Captured once so EntryTime and ModifiedTime of a new row carry the identical timestamp.
        Dim now As DateTime = DateTime.Now
        Using connection As SqlConnection = DatabaseFactory.CreateConnection()
            connection.Open()
            ' The insert runs under the transaction that also holds the sequence lock. If
            ' ExecuteNonQuery throws before Commit, disposing the uncommitted transaction rolls it
            ' back, so no row is written.
            Using transaction As SqlTransaction = connection.BeginTransaction(), command As New SqlCommand("INSERT INTO Vouchers (EnterpriseId, BranchId, Id, SerialId, Date, StaffShiftId, PayrollMonth, VoucherType, SrNo, BasicSalary, FuelAllowance, MobileAllowance, Bonus, AccountAdjusted, Amount, OB, CB, DrAccountId, CrAccountId, InstrumentNo, ChequeDate, ChequeStatus, ChequeStatusDate, Remarks, ConfirmationStatus, ConfirmationByLoginId, ConfirmationTime, ConfirmationRemarks, LoginId, EntryTime, ModifiedBy, ModifiedTime, Deleted, DeletedBy, DeletedTime, DeletedReason, Restricted, DrAccountCategory, CrAccountCategory) VALUES (@EnterpriseId, @BranchId, @Id, @SerialId, @Date, @StaffShiftId, @PayrollMonth, @VoucherType, @SrNo, @BasicSalary, @FuelAllowance, @MobileAllowance, @Bonus, @AccountAdjusted, @Amount, @OB, @CB, @DrAccountId, @CrAccountId, @InstrumentNo, @ChequeDate, @ChequeStatus, @ChequeStatusDate, @Remarks, @ConfirmationStatus, @ConfirmationByLoginId, @ConfirmationTime, @ConfirmationRemarks, @LoginId, @EntryTime, @ModifiedBy, @ModifiedTime, @Deleted, @DeletedBy, @DeletedTime, @DeletedReason, @Restricted, @DrAccountCategory, @CrAccountCategory)", connection, transaction)
                ' Id and serial are read on their own connections while this transaction holds the lock
                ' that every new voucher of the branch takes, so two saves never share them.
                SequenceNumberHelper.LockSequence(connection, transaction, "Vouchers:" & currentUser.EnterpriseId & ":" & currentUser.BranchId)
                ' Id is the next number after the branch's highest voucher Id across all voucher
                ' types. It is not per type.
                nextVoucherId = GetNextVoucherId(currentUser.EnterpriseId, currentUser.BranchId)
                ' Serial numbering is separate from Id and is scoped to enterprise, branch and the
                ' current receipt type only. Legacy type-1 serials are therefore not considered.
                nextSerialId = GetNextSerialId(currentUser.EnterpriseId, currentUser.BranchId, CustomerPaymentReceiptType)
                command.Parameters.AddWithValue("@EnterpriseId", currentUser.EnterpriseId)
                command.Parameters.AddWithValue("@BranchId", currentUser.BranchId)
                command.Parameters.AddWithValue("@Id", nextVoucherId)
                command.Parameters.AddWithValue("@SerialId", nextSerialId)
                command.Parameters.AddWithValue("@Date", receipt.VoucherDate)
                command.Parameters.AddWithValue("@StaffShiftId", 0)
                ' The payroll and allowance columns below exist for other voucher kinds. A receipt
                ' fills them with fixed zero or placeholder values so the row satisfies the shared
                ' table layout.
                command.Parameters.AddWithValue("@PayrollMonth", New DateTime(1900, 1, 1))
                command.Parameters.AddWithValue("@VoucherType", CustomerPaymentReceiptType)
                command.Parameters.AddWithValue("@SrNo", 1)
                command.Parameters.AddWithValue("@BasicSalary", 0D)
                command.Parameters.AddWithValue("@FuelAllowance", 0D)
                command.Parameters.AddWithValue("@MobileAllowance", 0D)
                command.Parameters.AddWithValue("@Bonus", 0D)
                command.Parameters.AddWithValue("@AccountAdjusted", 0D)
                command.Parameters.AddWithValue("@Amount", receipt.Amount)
                command.Parameters.AddWithValue("@OB", 0D)
                command.Parameters.AddWithValue("@CB", 0D)
                ' The money lands in the cash or bank account, so that account is the debit side.
                ' The customer is the credit side.
                command.Parameters.AddWithValue("@DrAccountId", receipt.PaidFromAccountId)
                command.Parameters.AddWithValue("@CrAccountId", receipt.PaidToAccountId)
                ' Blank or whitespace-only text is stored as NULL and anything else is trimmed.
                ' Readers turn NULL back into an empty string through Convert.ToString.
                command.Parameters.AddWithValue("@InstrumentNo", If(String.IsNullOrWhiteSpace(receipt.InstrumentNo), CType(DBNull.Value, Object), receipt.InstrumentNo.Trim()))
                command.Parameters.AddWithValue("@ChequeDate", If(receipt.ChequeDate.HasValue, CType(receipt.ChequeDate.Value, Object), DBNull.Value))
                command.Parameters.AddWithValue("@ChequeStatus", receipt.ChequeStatus)
                command.Parameters.AddWithValue("@ChequeStatusDate", If(receipt.ChequeStatusDate.HasValue, CType(receipt.ChequeStatusDate.Value, Object), DBNull.Value))
                command.Parameters.AddWithValue("@Remarks", If(String.IsNullOrWhiteSpace(receipt.Remarks), CType(DBNull.Value, Object), receipt.Remarks.Trim()))
                command.Parameters.AddWithValue("@ConfirmationStatus", 0)
                command.Parameters.AddWithValue("@ConfirmationByLoginId", 0)
                command.Parameters.AddWithValue("@ConfirmationTime", DBNull.Value)
                command.Parameters.AddWithValue("@ConfirmationRemarks", DBNull.Value)
                command.Parameters.AddWithValue("@LoginId", currentUser.UserId)
                command.Parameters.AddWithValue("@EntryTime", now)
                command.Parameters.AddWithValue("@ModifiedBy", currentUser.UserId)
                command.Parameters.AddWithValue("@ModifiedTime", now)
                command.Parameters.AddWithValue("@Deleted", False)
                command.Parameters.AddWithValue("@DeletedBy", 0)
                command.Parameters.AddWithValue("@DeletedTime", DBNull.Value)
                command.Parameters.AddWithValue("@DeletedReason", DBNull.Value)
                command.Parameters.AddWithValue("@Restricted", False)
                ' The category key is stored explicitly so readers need not infer cash or bank
                ' from table lookups. Only untagged rows fall back to that inference.
                command.Parameters.AddWithValue("@DrAccountCategory", receipt.PaidFromCategoryKey)
                ' Tagging the credit side as 'Customer' is what makes the readers' WHERE clause
                ' accept this row without checking the account's Category.
                command.Parameters.AddWithValue("@CrAccountCategory", "Customer")
                ' Confirmation and deletion fields start empty, so the new receipt is immediately
                ' visible to the readers, which only exclude deleted rows.
                command.ExecuteNonQuery()
                transaction.Commit()
            End Using
        End Using
        ' Returns the Id that was just inserted, which callers can pass straight to
        ' GetReceiptById.
        Return nextVoucherId
    End Function

    ''' <summary>
    ''' Administrators see any receipt in the branch. Other users get Nothing for receipts they did
    ''' not create, because the query also filters on LoginId.
    ''' </summary>
    Public Function GetReceiptById(currentUser As UserIdentity, voucherId As Integer) As PaymentVoucherRecord
        Dim restrictToCurrentUser As Boolean = Not IsAdministrator(currentUser)
        Return GetReceiptByIdInternal(currentUser, voucherId, restrictToCurrentUser)
    End Function

    ''' <summary>
    ''' Loads one receipt with display names for the customer, the paid-from account and the
    ''' creating, modifying and deleting logins. All joins are LEFT joins, so a missing account or
    ''' login yields an empty name rather than dropping the receipt.
    ''' </summary>
    Private Function GetReceiptByIdInternal(currentUser As UserIdentity, voucherId As Integer, includeLoginFilter As Boolean) As PaymentVoucherRecord
        ' A row counts as a customer receipt when it is type 1 or 2 and either tagged 'Customer'
        ' or untagged with a Category 1 credit account. Deleted rows are excluded even though
        ' deletion columns are still selected.
        Dim whereClause As String = "v.EnterpriseId = @EnterpriseId AND v.BranchId = @BranchId AND v.Id = @Id AND ISNULL(v.Deleted, 0) = 0 AND v.VoucherType IN (@VoucherType, @LegacyVoucherType) AND (ISNULL(v.CrAccountCategory, '') = 'Customer' OR (ISNULL(v.CrAccountCategory, '') = '' AND ISNULL(crAccount.Category, 0) = 1))"
        ' The category CASE prefers the stored DrAccountCategory, then a Category 8 match in
        ' Accounts, then any BankAccounts row with that Id. Take an untagged row whose DrAccountId
        ' 7 exists in both tables with Accounts Category 8: it reports 'CashAccounts'. The
        ' PaidFromName CASE uses the same precedence, so the name always belongs to the reported
        ' category.
        Dim commandText As String = "SELECT TOP 1 v.Id, v.SerialId, v.Date, v.CrAccountId AS CustomerAccountId, " &
            "CASE " &
            " WHEN ISNULL(v.DrAccountCategory, '') <> '' THEN v.DrAccountCategory " &
            " WHEN ISNULL(drCash.Category, 0) = 8 THEN 'CashAccounts' " &
            " WHEN drBank.Id IS NOT NULL THEN 'BankAccounts' " &
            " ELSE '' END AS DrAccountCategory, " &
            "v.DrAccountId, v.Amount, v.ChequeDate, v.InstrumentNo, v.ChequeStatus, v.ChequeStatusDate, v.Remarks, " &
            "ISNULL(crAccount.Name, '') AS PaidToName, ISNULL(NULLIF(crAccount.MobileNo, ''), ISNULL(crAccount.PhoneNo, '')) AS PaidToMobileNo, " &
            "CASE " &
            " WHEN ISNULL(v.DrAccountCategory, '') = 'CashAccounts' OR (ISNULL(v.DrAccountCategory, '') = '' AND ISNULL(drCash.Category, 0) = 8) THEN ISNULL(drCash.Name, '') " &
            " WHEN ISNULL(v.DrAccountCategory, '') = 'BankAccounts' OR (ISNULL(v.DrAccountCategory, '') = '' AND drBank.Id IS NOT NULL) THEN ISNULL(drBank.Name, '') " &
            " ELSE '' END AS PaidFromName, " &
            "v.LoginId, v.EntryTime, v.ModifiedBy, v.ModifiedTime, v.DeletedBy, v.DeletedTime, v.DeletedReason, " &
            "ISNULL(createdLogin.LoginName, '') AS CreatedByName, ISNULL(modifiedLogin.LoginName, '') AS ModifiedByName, ISNULL(deletedLogin.LoginName, '') AS DeletedByName " &
            "FROM Vouchers v " &
            "LEFT JOIN Accounts crAccount ON crAccount.EnterpriseId = v.EnterpriseId AND crAccount.BranchId = v.BranchId AND crAccount.Id = v.CrAccountId " &
            "LEFT JOIN Accounts drCash ON drCash.EnterpriseId = v.EnterpriseId AND drCash.BranchId = v.BranchId AND drCash.Id = v.DrAccountId " &
            "LEFT JOIN BankAccounts drBank ON drBank.EnterpriseId = v.EnterpriseId AND drBank.BranchId = v.BranchId AND drBank.Id = v.DrAccountId " &
            "LEFT JOIN Logins createdLogin ON createdLogin.EnterpriseId = v.EnterpriseId AND createdLogin.BranchId = v.BranchId AND createdLogin.LoginId = v.LoginId " &
            "LEFT JOIN Logins modifiedLogin ON modifiedLogin.EnterpriseId = v.EnterpriseId AND modifiedLogin.BranchId = v.BranchId AND modifiedLogin.LoginId = v.ModifiedBy " &
            "LEFT JOIN Logins deletedLogin ON deletedLogin.EnterpriseId = v.EnterpriseId AND deletedLogin.BranchId = v.BranchId AND deletedLogin.LoginId = v.DeletedBy " &
            "WHERE " & whereClause
        ' The LoginId restriction is appended after the shared WHERE text, and its parameter is
        ' added only under the same flag. The SQL and the parameter list therefore stay in step.
        If includeLoginFilter Then
            commandText &= " AND v.LoginId = @LoginId"
        End If

        Using connection As SqlConnection = DatabaseFactory.CreateConnection()
            Using command As New SqlCommand(commandText, connection)
                command.Parameters.AddWithValue("@EnterpriseId", currentUser.EnterpriseId)
                command.Parameters.AddWithValue("@BranchId", currentUser.BranchId)
                command.Parameters.AddWithValue("@Id", voucherId)
                command.Parameters.AddWithValue("@VoucherType", CustomerPaymentReceiptType)
                command.Parameters.AddWithValue("@LegacyVoucherType", LegacyCustomerPaymentReceiptType)
                If includeLoginFilter Then
                    command.Parameters.AddWithValue("@LoginId", currentUser.UserId)
                End If

                connection.Open()
                Using reader As SqlDataReader = command.ExecuteReader()
                    ' No matching row, whether wrong id, wrong branch, deleted, not a customer
                    ' receipt or another user's, all return Nothing, so callers cannot tell these
                    ' cases apart.
                    If Not reader.Read() Then
                        Return Nothing
                    End If

                    ' Non-nullable integers and dates are checked for DBNull before conversion,
                    ' because Convert.ToInt32 and Convert.ToDateTime would throw on it. Nullable
                    ' dates stay Nothing. String columns rely on Convert.ToString turning DBNull
                    ' into an empty string.
                    Return New PaymentVoucherRecord() With {
                        .VoucherId = Convert.ToInt32(reader("Id")),
                        .SerialId = Convert.ToInt32(reader("SerialId")),
                        .VoucherDate = Convert.ToDateTime(reader("Date")),
                        .PaidToCategoryKey = "Customer",
                        .PaidToAccountId = Convert.ToInt32(reader("CustomerAccountId")),
                        .PaidToName = Convert.ToString(reader("PaidToName")),
                        .PaidToMobileNo = Convert.ToString(reader("PaidToMobileNo")),
                        .PaidFromCategoryKey = Convert.ToString(reader("DrAccountCategory")),
                        .PaidFromAccountId = Convert.ToInt32(reader("DrAccountId")),
                        .PaidFromName = Convert.ToString(reader("PaidFromName")),
                        .Amount = Convert.ToDecimal(reader("Amount")),
                        .ChequeDate = If(reader("ChequeDate") Is DBNull.Value, CType(Nothing, Date?), CType(Convert.ToDateTime(reader("ChequeDate")), Date?)),
                        .InstrumentNo = Convert.ToString(reader("InstrumentNo")),
                        .ChequeStatus = If(reader("ChequeStatus") Is DBNull.Value, 0, CType(Convert.ToInt32(reader("ChequeStatus")), Integer)),
                        .ChequeStatusDate = If(reader("ChequeStatusDate") Is DBNull.Value, CType(Nothing, Date?), CType(Convert.ToDateTime(reader("ChequeStatusDate")), Date?)),
                        .Remarks = Convert.ToString(reader("Remarks")),
                        .CreatedByLoginId = If(reader("LoginId") Is DBNull.Value, 0, CType(Convert.ToInt32(reader("LoginId")), Integer)),
                        .CreatedByName = Convert.ToString(reader("CreatedByName")),
                        .CreatedOn = If(reader("EntryTime") Is DBNull.Value, CType(Nothing, Date?), CType(Convert.ToDateTime(reader("EntryTime")), Date?)),
                        .ModifiedByLoginId = If(reader("ModifiedBy") Is DBNull.Value, 0, CType(Convert.ToInt32(reader("ModifiedBy")), Integer)),
                        .ModifiedByName = Convert.ToString(reader("ModifiedByName")),
                        .ModifiedOn = If(reader("ModifiedTime") Is DBNull.Value, CType(Nothing, Date?), CType(Convert.ToDateTime(reader("ModifiedTime")), Date?)),
                        .DeletedByLoginId = If(reader("DeletedBy") Is DBNull.Value, 0, CType(Convert.ToInt32(reader("DeletedBy")), Integer)),
                        .DeletedByName = Convert.ToString(reader("DeletedByName")),
                        .DeletedOn = If(reader("DeletedTime") Is DBNull.Value, CType(Nothing, Date?), CType(Convert.ToDateTime(reader("DeletedTime")), Date?)),
                        .DeletedReason = Convert.ToString(reader("DeletedReason"))
                    }
                End Using
            End Using
        End Using
    End Function

    ''' <summary>
    ''' Lists customer receipts in a date range, optionally narrowed by keyword. Non-administrators
    ''' see only rows they created, using the same role test as GetReceiptById.
    ''' </summary>
    Public Function GetReceiptHistory(currentUser As UserIdentity, fromDate As DateTime, toDate As DateTime, keyword As String) As List(Of PaymentVoucherHistoryRecord)
        Dim restrictToCurrentUser As Boolean = Not IsAdministrator(currentUser)
        Return GetReceiptHistoryInternal(currentUser, fromDate, toDate, keyword, restrictToCurrentUser)
    End Function

    ''' <summary>
    ''' Reuses the single-receipt customer filter without the Id condition. The paid-from category
    ''' and name CASE expressions follow the same precedence as GetReceiptByIdInternal, so list and
    ''' detail views agree.
    ''' </summary>
    Private Function GetReceiptHistoryInternal(currentUser As UserIdentity, fromDate As DateTime, toDate As DateTime, keyword As String, includeLoginFilter As Boolean) As List(Of PaymentVoucherHistoryRecord)
        Dim items As New List(Of PaymentVoucherHistoryRecord)()
        Dim whereClause As String = "v.EnterpriseId = @EnterpriseId AND v.BranchId = @BranchId AND ISNULL(v.Deleted, 0) = 0 AND v.VoucherType IN (@VoucherType, @LegacyVoucherType) AND (ISNULL(v.CrAccountCategory, '') = 'Customer' OR (ISNULL(v.CrAccountCategory, '') = '' AND ISNULL(crAccount.Category, 0) = 1))"
        ' A Nothing or blank keyword becomes an empty string, which leaves the search clause and
        ' its parameter out entirely.
        Dim searchText As String = If(keyword, String.Empty).Trim()
        ' PaidToCategory is a constant because every row passing the filter is a customer receipt.
        ' Only the creator's login is joined, since the history list shows no modify or delete
        ' audit.
        Dim commandText As String = "SELECT v.Id, v.SerialId, v.Date, v.Amount, v.Remarks, v.LoginId, ISNULL(l.LoginName, '') AS CreatedBy, " _
            & "'Customer' AS PaidToCategory, ISNULL(crAccount.Name, '') AS PaidToName, " _
            & "ISNULL(NULLIF(crAccount.MobileNo, ''), ISNULL(crAccount.PhoneNo, '')) AS PaidToMobileNo, " _
            & "CASE " _
            & " WHEN ISNULL(v.DrAccountCategory, '') <> '' THEN v.DrAccountCategory " _
            & " WHEN ISNULL(drCash.Category, 0) = 8 THEN 'CashAccounts' " _
            & " WHEN drBank.Id IS NOT NULL THEN 'BankAccounts' " _
            & " ELSE '' END AS PaidFromCategory, " _
            & "CASE " _
            & " WHEN ISNULL(v.DrAccountCategory, '') = 'CashAccounts' OR (ISNULL(v.DrAccountCategory, '') = '' AND ISNULL(drCash.Category, 0) = 8) THEN ISNULL(drCash.Name, '') " _
            & " WHEN ISNULL(v.DrAccountCategory, '') = 'BankAccounts' OR (ISNULL(v.DrAccountCategory, '') = '' AND drBank.Id IS NOT NULL) THEN ISNULL(drBank.Name, '') " _
            & " ELSE '' END AS PaidFromName " _
            & "FROM Vouchers v " _
            & "LEFT JOIN Accounts crAccount ON crAccount.EnterpriseId = v.EnterpriseId AND crAccount.BranchId = v.BranchId AND crAccount.Id = v.CrAccountId " _
            & "LEFT JOIN Accounts drCash ON drCash.EnterpriseId = v.EnterpriseId AND drCash.BranchId = v.BranchId AND drCash.Id = v.DrAccountId " _
            & "LEFT JOIN BankAccounts drBank ON drBank.EnterpriseId = v.EnterpriseId AND drBank.BranchId = v.BranchId AND drBank.Id = v.DrAccountId " _
            & "LEFT JOIN Logins l ON l.EnterpriseId = v.EnterpriseId AND l.BranchId = v.BranchId AND l.LoginId = v.LoginId " _
            & "WHERE " & whereClause & " AND v.Date >= @FromDate AND v.Date < @ToDate "
        ' Each optional clause starts with AND and ends with a space. The fixed text before it
        ' ends with a space too, so the pieces concatenate into valid SQL in this order before the
        ' final ORDER BY.
        If includeLoginFilter Then
            commandText &= "AND v.LoginId = @LoginId "
        End If
        ' One LIKE pattern is matched against the voucher Id, the serial, the remarks, the
        ' creator's login name and the customer account name. A match on any one of them keeps the
        ' row.
        If searchText.Length > 0 Then
            commandText &= "AND (CAST(v.Id AS nvarchar(20)) LIKE @Search OR CAST(v.SerialId AS nvarchar(20)) LIKE @Search OR ISNULL(v.Remarks, '') LIKE @Search OR ISNULL(l.LoginName, '') LIKE @Search OR ISNULL((SELECT TOP 1 a.Name FROM Accounts a WHERE a.EnterpriseId = v.EnterpriseId AND a.BranchId = v.BranchId AND a.Id = v.CrAccountId), '') LIKE @Search) "
        End If
        ' Newest date first, with serial breaking ties within a day.
        commandText &= "ORDER BY v.Date DESC, v.SerialId DESC"

        Using connection As SqlConnection = DatabaseFactory.CreateConnection()
            Using command As New SqlCommand(commandText, connection)
                command.Parameters.AddWithValue("@EnterpriseId", currentUser.EnterpriseId)
                command.Parameters.AddWithValue("@BranchId", currentUser.BranchId)
                command.Parameters.AddWithValue("@VoucherType", CustomerPaymentReceiptType)
                command.Parameters.AddWithValue("@LegacyVoucherType", LegacyCustomerPaymentReceiptType)
                ' The range is half-open. If fromDate is at any time of day D1 and toDate at any
                ' time of day D2, the query covers midnight of D1 up to, but not including,
                ' midnight after D2. Every voucher on D2 is therefore included whatever its time.
                command.Parameters.AddWithValue("@FromDate", fromDate.Date)
                command.Parameters.AddWithValue("@ToDate", toDate.Date.AddDays(1))
                If includeLoginFilter Then
                    command.Parameters.AddWithValue("@LoginId", currentUser.UserId)
                End If
                If searchText.Length > 0 Then
                    ' Wrapping the trimmed text in % makes this a contains match. The keyword 12
                    ' finds serial 120 as well as voucher Id 312.
                    command.Parameters.AddWithValue("@Search", $"%{searchText}%")
                End If

                connection.Open()
                Using reader As SqlDataReader = command.ExecuteReader()
                    Do While reader.Read()
                        items.Add(New PaymentVoucherHistoryRecord() With {
                            .VoucherId = Convert.ToInt32(reader("Id")),
                            .SerialId = Convert.ToInt32(reader("SerialId")),
                            .VoucherDate = Convert.ToDateTime(reader("Date")),
                            .PaidToCategory = Convert.ToString(reader("PaidToCategory")),
                            .PaidToName = Convert.ToString(reader("PaidToName")),
                            .PaidToMobileNo = Convert.ToString(reader("PaidToMobileNo")),
                            .PaidFromCategory = Convert.ToString(reader("PaidFromCategory")),
                            .PaidFromName = Convert.ToString(reader("PaidFromName")),
                            .Amount = Convert.ToDecimal(reader("Amount")),
                            .Remarks = Convert.ToString(reader("Remarks")),
                            .LoginId = Convert.ToInt32(reader("LoginId")),
                            .CreatedBy = Convert.ToString(reader("CreatedBy"))
                        })
                    Loop
                End Using
            End Using
        End Using

        Return items
    End Function

    ''' <summary>
    ''' Soft-deletes a customer receipt by stamping the deletion and modification audit fields. The
    ''' row stays in Vouchers but disappears from GetReceiptById and GetReceiptHistory, which skip
    ''' deleted rows.
    ''' </summary>
    Public Sub DeleteReceipt(currentUser As UserIdentity, voucherId As Integer, deleteReason As String)
        Using connection As SqlConnection = DatabaseFactory.CreateConnection()
            ' The ISNULL(Deleted, 0) = 0 condition makes a repeat call touch no rows, so the first
            ' deleter, time and reason are kept. A missing id, another branch or a non-receipt
            ' type likewise changes nothing, and no error is raised.
            Using command As New SqlCommand("UPDATE Vouchers SET Deleted = 1, DeletedBy = @DeletedBy, DeletedTime = @DeletedTime, DeletedReason = @DeletedReason, ModifiedBy = @ModifiedBy, ModifiedTime = @ModifiedTime WHERE EnterpriseId = @EnterpriseId AND BranchId = @BranchId AND Id = @Id AND VoucherType IN (@VoucherType, @LegacyVoucherType) AND ISNULL(Deleted, 0) = 0", connection)
                command.Parameters.AddWithValue("@EnterpriseId", currentUser.EnterpriseId)
                command.Parameters.AddWithValue("@BranchId", currentUser.BranchId)
                command.Parameters.AddWithValue("@Id", voucherId)
                command.Parameters.AddWithValue("@VoucherType", CustomerPaymentReceiptType)
                command.Parameters.AddWithValue("@LegacyVoucherType", LegacyCustomerPaymentReceiptType)
                command.Parameters.AddWithValue("@DeletedBy", currentUser.UserId)
                command.Parameters.AddWithValue("@DeletedTime", DateTime.Now)
                ' deleteReason is trimmed before storing, so it must not be Nothing when this
                ' method is called.
                command.Parameters.AddWithValue("@DeletedReason", deleteReason.Trim())
                command.Parameters.AddWithValue("@ModifiedBy", currentUser.UserId)
                command.Parameters.AddWithValue("@ModifiedTime", DateTime.Now)
                connection.Open()
                command.ExecuteNonQuery()
            End Using
        End Using
    End Sub

    ''' <summary>
    ''' Generic Id and Name lookup for a branch-scoped table that has a Deleted flag, ordered by
    ''' name. Unlike GetCustomerOptions it applies no Category or Inactive filter.
    ''' </summary>
    Private Function GetTableOptions(tableName As String, enterpriseId As Integer, branchId As Integer) As List(Of LookupItemRecord)
        ' A table name cannot be a SQL parameter, so it is spliced into the text. The only caller
        ' passes the literal "BankAccounts".
        Dim commandText As String = $"SELECT Id, Name FROM {tableName} WHERE EnterpriseId = @EnterpriseId AND BranchId = @BranchId AND Deleted = 0 ORDER BY Name"
        Dim items As New List(Of LookupItemRecord)()

        Using connection As SqlConnection = DatabaseFactory.CreateConnection()
            Using command As New SqlCommand(commandText, connection)
                command.Parameters.AddWithValue("@EnterpriseId", enterpriseId)
                command.Parameters.AddWithValue("@BranchId", branchId)
                connection.Open()
                Using reader As SqlDataReader = command.ExecuteReader()
                    Do While reader.Read()
                        items.Add(New LookupItemRecord() With {
                            .Id = Convert.ToInt32(reader("Id")),
                            .Name = Convert.ToString(reader("Name"))
                        })
                    Loop
                End Using
            End Using
        End Using

        Return items
    End Function

    ''' <summary>
    ''' Returns one more than the branch's largest voucher Id across every voucher type. When the
    ''' branch has no vouchers, MAX gives NULL, ISNULL turns it into 0, and the result is 1. Ids 1,
    ''' 2 and 5 give 6, so gaps are not reused.
    ''' </summary>
    Private Function GetNextVoucherId(enterpriseId As Integer, branchId As Integer) As Integer
        Using connection As SqlConnection = DatabaseFactory.CreateConnection()
            ' Runs on its own connection outside SaveReceipt's transaction. The sequence lock
            ' taken by the caller is what keeps concurrent saves from reading the same maximum.
            Using command As New SqlCommand("SELECT ISNULL(MAX(Id), 0) + 1 FROM Vouchers WHERE EnterpriseId = @EnterpriseId AND BranchId = @BranchId", connection)
                command.Parameters.AddWithValue("@EnterpriseId", enterpriseId)
                command.Parameters.AddWithValue("@BranchId", branchId)
                connection.Open()
                Return Convert.ToInt32(command.ExecuteScalar())
            End Using
        End Using
    End Function

    ''' <summary>
    ''' Chooses the serial for a new voucher of the given type within the enterprise and branch. It
    ''' hands the ordered distinct serials to SequenceNumberHelper.GetNextMissingInteger with a
    ''' starting value of 1.
    ''' </summary>
    Private Function GetNextSerialId(enterpriseId As Integer, branchId As Integer, voucherType As Integer) As Integer
        Using connection As SqlConnection = DatabaseFactory.CreateConnection()
            ' The query includes soft-deleted rows, so a deleted receipt's serial is still counted
            ' as taken. DISTINCT and ORDER BY give the helper a sorted list without repeats.
            Return SequenceNumberHelper.GetNextMissingInteger(connection, "SELECT DISTINCT SerialId FROM Vouchers WHERE EnterpriseId = @EnterpriseId AND BranchId = @BranchId AND VoucherType = @VoucherType ORDER BY SerialId", Sub(command)
                                                                                                                                                                        command.Parameters.AddWithValue("@EnterpriseId", enterpriseId)
                                                                                                                                                                        command.Parameters.AddWithValue("@BranchId", branchId)
                                                                                                                                                                        command.Parameters.AddWithValue("@VoucherType", voucherType)
                                                                                                                                                                    End Sub, 1)
        End Using
    End Function

    ''' <summary>
    ''' Rewrites the editable fields of an existing live receipt. Id, SerialId, VoucherType, LoginId
    ''' and EntryTime are left untouched, so numbering and creation audit survive edits.
    ''' </summary>
    Private Sub UpdateReceipt(currentUser As UserIdentity, receipt As PaymentVoucherRecord)
        Using connection As SqlConnection = DatabaseFactory.CreateConnection()
            ' Setting CrAccountCategory to 'Customer' also tags an edited legacy row explicitly,
            ' and it keeps the row passing the readers' filter. A deleted or unmatched row is not
            ' changed and no error is raised, yet SaveReceipt still returns its VoucherId.
            Using command As New SqlCommand("UPDATE Vouchers SET [Date] = @Date, Amount = @Amount, DrAccountId = @DrAccountId, CrAccountId = @CrAccountId, InstrumentNo = @InstrumentNo, ChequeDate = @ChequeDate, ChequeStatus = @ChequeStatus, ChequeStatusDate = @ChequeStatusDate, Remarks = @Remarks, ModifiedBy = @ModifiedBy, ModifiedTime = @ModifiedTime, DrAccountCategory = @DrAccountCategory, CrAccountCategory = 'Customer' WHERE EnterpriseId = @EnterpriseId AND BranchId = @BranchId AND Id = @Id AND VoucherType IN (@VoucherType, @LegacyVoucherType) AND ISNULL(Deleted, 0) = 0", connection)
                command.Parameters.AddWithValue("@EnterpriseId", currentUser.EnterpriseId)
                command.Parameters.AddWithValue("@BranchId", currentUser.BranchId)
                command.Parameters.AddWithValue("@Id", receipt.VoucherId)
                command.Parameters.AddWithValue("@VoucherType", CustomerPaymentReceiptType)
                command.Parameters.AddWithValue("@LegacyVoucherType", LegacyCustomerPaymentReceiptType)
                command.Parameters.AddWithValue("@Date", receipt.VoucherDate)
                command.Parameters.AddWithValue("@Amount", receipt.Amount)
                command.Parameters.AddWithValue("@DrAccountId", receipt.PaidFromAccountId)
                command.Parameters.AddWithValue("@CrAccountId", receipt.PaidToAccountId)
                command.Parameters.AddWithValue("@InstrumentNo", If(String.IsNullOrWhiteSpace(receipt.InstrumentNo), CType(DBNull.Value, Object), receipt.InstrumentNo.Trim()))
                command.Parameters.AddWithValue("@ChequeDate", If(receipt.ChequeDate.HasValue, CType(receipt.ChequeDate.Value, Object), DBNull.Value))
                command.Parameters.AddWithValue("@ChequeStatus", receipt.ChequeStatus)
                command.Parameters.AddWithValue("@ChequeStatusDate", If(receipt.ChequeStatusDate.HasValue, CType(receipt.ChequeStatusDate.Value, Object), DBNull.Value))
                command.Parameters.AddWithValue("@Remarks", If(String.IsNullOrWhiteSpace(receipt.Remarks), CType(DBNull.Value, Object), receipt.Remarks.Trim()))
                command.Parameters.AddWithValue("@ModifiedBy", currentUser.UserId)
                command.Parameters.AddWithValue("@ModifiedTime", DateTime.Now)
                command.Parameters.AddWithValue("@DrAccountCategory", receipt.PaidFromCategoryKey)
                connection.Open()
                command.ExecuteNonQuery()
            End Using
        End Using
    End Sub

    ''' <summary>
    ''' Decides whether the caller bypasses the per-creator LoginId filter on reads. A Nothing user
    ''' or a Nothing role counts as not an administrator.
    ''' </summary>
    Private Function IsAdministrator(currentUser As UserIdentity) As Boolean
        If currentUser Is Nothing Then
            Return False
        End If
        Dim roleName As String = If(currentUser.RoleName, String.Empty)
        ' Each listed role name matches in any letter case, so "admin" and "ADMIN" both qualify.
        ' Any other role, including an empty one, is restricted to its own receipts.
        Return String.Equals(roleName, "Admin", StringComparison.OrdinalIgnoreCase) _
            OrElse String.Equals(roleName, "Administrator", StringComparison.OrdinalIgnoreCase) _
            OrElse String.Equals(roleName, "CEO", StringComparison.OrdinalIgnoreCase) _
            OrElse String.Equals(roleName, "TORMEVIO", StringComparison.OrdinalIgnoreCase)
    End Function
End Class
