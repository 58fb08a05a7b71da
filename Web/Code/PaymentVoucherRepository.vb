Imports System.Collections.Generic
Imports System.Data.SqlClient

''' <summary>
''' Reads and writes payment vouchers in the shared Vouchers table, always scoped to the caller's
''' enterprise and branch, and supplies the payee and source pick lists the voucher form needs. Each
''' method opens its own connection through DatabaseFactory, and only the insert path runs inside a
''' transaction.
''' </summary>
Public Class PaymentVoucherRepository
    ''' <summary>
    ''' Every voucher this class inserts is stamped with this type, and it is the type whose serial
    ''' sequence the class advances.
    ''' </summary>
    Public Const PaymentVoucherType As Integer = 1
    ''' <summary>
    ''' Older payment rows carry this type. Reads, updates and deletes accept it alongside the
    ''' current type, but inserts never write it and serial numbering ignores it.
    ''' </summary>
    Private Const LegacyPaymentVoucherType As Integer = 2

    ''' <summary>
    ''' Returns the selectable payees for one category key. Account-based keys map to an Accounts
    ''' category number (Customer 1, Supplier 2, Employee 3, Investor 5), and the other keys read
    ''' their own tables. These keys are the same strings SaveVoucher stores in DrAccountCategory
    ''' and the read queries test, so a new key has to be added in all of those places together.
    ''' </summary>
    Public Function GetPaidToOptions(ByVal currentUser As UserIdentity, ByVal categoryKey As String) As List(Of LookupItemRecord)
        Select Case categoryKey
            Case "Customer"
                Return GetAccountOptions(currentUser.EnterpriseId, currentUser.BranchId, 1)
            Case "Supplier"
                Return GetAccountOptions(currentUser.EnterpriseId, currentUser.BranchId, 2)
            Case "Employee"
                Return GetAccountOptions(currentUser.EnterpriseId, currentUser.BranchId, 3)
            Case "Investor"
                Return GetAccountOptions(currentUser.EnterpriseId, currentUser.BranchId, 5)
            Case "Expenses"
                ' Expense payees can come either from the Expenses table or from category 4
                ' accounts; GetExpenseOptions picks between them.
                Return GetExpenseOptions(currentUser.EnterpriseId, currentUser.BranchId)
            Case "MiscellaneousCategories"
                Return GetTableOptions("MiscellaneousCategories", currentUser.EnterpriseId, currentUser.BranchId, True)
            Case "FixedAssets"
                Return GetTableOptions("FixedAssets", currentUser.EnterpriseId, currentUser.BranchId, True)
            Case "BankAccounts"
                Return GetTableOptions("BankAccounts", currentUser.EnterpriseId, currentUser.BranchId, True)
            Case Else
                ' An unrecognised key, including Nothing, yields an empty list rather than
                ' Nothing, so callers can bind the result directly.
                Return New List(Of LookupItemRecord)()
        End Select
    End Function

    ''' <summary>
    ''' Returns the selectable payment sources. Cash accounts are Accounts rows of category 8 and
    ''' banks come from the BankAccounts table. These two keys are the only ones the read queries
    ''' resolve on the credit side, and any other key gives an empty list.
    ''' </summary>
    Public Function GetPaidFromOptions(ByVal currentUser As UserIdentity, ByVal categoryKey As String) As List(Of LookupItemRecord)
        Select Case categoryKey
            Case "CashAccounts"
                Return GetAccountOptions(currentUser.EnterpriseId, currentUser.BranchId, 8)
            Case "BankAccounts"
                Return GetTableOptions("BankAccounts", currentUser.EnterpriseId, currentUser.BranchId, True)
            Case Else
                Return New List(Of LookupItemRecord)()
        End Select
    End Function

    ''' <summary>
    ''' When VoucherId is positive, updates the existing voucher and returns that same id without
    ''' checking that a row changed. Otherwise it inserts a new voucher: the branch-wide id and the
    ''' per-type serial are chosen while the transaction's lock is held, and the new id is returned.
    ''' For example, a voucher with VoucherId 0 comes back as 42 when the branch's highest id was
    ''' 41.
    ''' </summary>
    Public Function SaveVoucher(ByVal currentUser As UserIdentity, ByVal voucher As PaymentVoucherRecord) As Integer
        If voucher IsNot Nothing AndAlso voucher.VoucherId > 0 Then
            UpdateVoucher(currentUser, voucher)
            Return voucher.VoucherId
        End If

        Dim nextVoucherId As Integer
        Dim nextSerialId As Integer
        ' A single timestamp is captured so that EntryTime and ModifiedTime on the new row are
        ' identical.
        Dim nowTime As DateTime = DateTime.Now

        Using connection As SqlConnection = DatabaseFactory.CreateConnection()
            connection.Open()
            ' The full column list is written because the table is shared with other voucher
            ' kinds. Columns a payment voucher does not use (shift, payroll, salary parts,
            ' adjustment, balances, confirmation, deletion) get fixed zero, false or null values.
            Using transaction As SqlTransaction = connection.BeginTransaction(), command As New SqlCommand("INSERT INTO Vouchers (EnterpriseId, BranchId, Id, SerialId, Date, StaffShiftId, PayrollMonth, VoucherType, SrNo, BasicSalary, FuelAllowance, MobileAllowance, Bonus, AccountAdjusted, Amount, OB, CB, DrAccountId, CrAccountId, InstrumentNo, ChequeDate, ChequeStatus, ChequeStatusDate, Remarks, ConfirmationStatus, ConfirmationByLoginId, ConfirmationTime, ConfirmationRemarks, LoginId, EntryTime, ModifiedBy, ModifiedTime, Deleted, DeletedBy, DeletedTime, DeletedReason, Restricted, DrAccountCategory, CrAccountCategory) VALUES (@EnterpriseId, @BranchId, @Id, @SerialId, @Date, @StaffShiftId, @PayrollMonth, @VoucherType, @SrNo, @BasicSalary, @FuelAllowance, @MobileAllowance, @Bonus, @AccountAdjusted, @Amount, @OB, @CB, @DrAccountId, @CrAccountId, @InstrumentNo, @ChequeDate, @ChequeStatus, @ChequeStatusDate, @Remarks, @ConfirmationStatus, @ConfirmationByLoginId, @ConfirmationTime, @ConfirmationRemarks, @LoginId, @EntryTime, @ModifiedBy, @ModifiedTime, @Deleted, @DeletedBy, @DeletedTime, @DeletedReason, @Restricted, @DrAccountCategory, @CrAccountCategory)", connection, transaction)
                ' Id and serial are read on their own connections while this transaction holds the lock
                ' that every new voucher of the branch takes, so two saves never share them.
                SequenceNumberHelper.LockSequence(connection, transaction, "Vouchers:" & currentUser.EnterpriseId & ":" & currentUser.BranchId)
                nextVoucherId = GetNextVoucherId(currentUser.EnterpriseId, currentUser.BranchId)
                ' The serial counts only current-type payment vouchers, so it advances
                ' independently of the id, which spans every voucher type in the branch.
                nextSerialId = GetNextSerialId(currentUser.EnterpriseId, currentUser.BranchId, PaymentVoucherType)
                command.Parameters.AddWithValue("@EnterpriseId", currentUser.EnterpriseId)
                command.Parameters.AddWithValue("@BranchId", currentUser.BranchId)
                command.Parameters.AddWithValue("@Id", nextVoucherId)
                command.Parameters.AddWithValue("@SerialId", nextSerialId)
                command.Parameters.AddWithValue("@Date", voucher.VoucherDate)
                command.Parameters.AddWithValue("@StaffShiftId", 0)
                command.Parameters.AddWithValue("@PayrollMonth", New DateTime(1900, 1, 1))
                command.Parameters.AddWithValue("@VoucherType", PaymentVoucherType)
                command.Parameters.AddWithValue("@SrNo", 1)
                command.Parameters.AddWithValue("@BasicSalary", 0D)
                command.Parameters.AddWithValue("@FuelAllowance", 0D)
                command.Parameters.AddWithValue("@MobileAllowance", 0D)
                command.Parameters.AddWithValue("@Bonus", 0D)
                command.Parameters.AddWithValue("@AccountAdjusted", 0D)
                command.Parameters.AddWithValue("@Amount", voucher.Amount)
                command.Parameters.AddWithValue("@OB", 0D)
                command.Parameters.AddWithValue("@CB", 0D)
                ' The payee is written as the debit account and the source as the credit account.
                ' The read queries join DrAccountId and CrAccountId under this same convention to
                ' find names.
                command.Parameters.AddWithValue("@DrAccountId", voucher.PaidToAccountId)
                command.Parameters.AddWithValue("@CrAccountId", voucher.PaidFromAccountId)
                ' Blank or whitespace-only instrument numbers and remarks are stored as NULL, and
                ' other values are trimmed. Reading turns NULL back into an empty string, not
                ' Nothing.
                command.Parameters.AddWithValue("@InstrumentNo", If(String.IsNullOrWhiteSpace(voucher.InstrumentNo), DirectCast(DBNull.Value, Object), voucher.InstrumentNo.Trim()))
                ' Nullable dates are boxed to Object so the If operator can choose between a
                ' DateTime and DBNull.Value.
                command.Parameters.AddWithValue("@ChequeDate", If(voucher.ChequeDate.HasValue, DirectCast(voucher.ChequeDate.Value, Object), DirectCast(DBNull.Value, Object)))
                command.Parameters.AddWithValue("@ChequeStatus", voucher.ChequeStatus)
                command.Parameters.AddWithValue("@ChequeStatusDate", If(voucher.ChequeStatusDate.HasValue, DirectCast(voucher.ChequeStatusDate.Value, Object), DirectCast(DBNull.Value, Object)))
                command.Parameters.AddWithValue("@Remarks", If(String.IsNullOrWhiteSpace(voucher.Remarks), DirectCast(DBNull.Value, Object), voucher.Remarks.Trim()))
                ' A new voucher starts unconfirmed, undeleted and unrestricted.
                command.Parameters.AddWithValue("@ConfirmationStatus", 0)
                command.Parameters.AddWithValue("@ConfirmationByLoginId", 0)
                command.Parameters.AddWithValue("@ConfirmationTime", DBNull.Value)
                command.Parameters.AddWithValue("@ConfirmationRemarks", DBNull.Value)
                command.Parameters.AddWithValue("@LoginId", currentUser.UserId)
                command.Parameters.AddWithValue("@EntryTime", nowTime)
                command.Parameters.AddWithValue("@ModifiedBy", currentUser.UserId)
                command.Parameters.AddWithValue("@ModifiedTime", nowTime)
                command.Parameters.AddWithValue("@Deleted", False)
                command.Parameters.AddWithValue("@DeletedBy", 0)
                command.Parameters.AddWithValue("@DeletedTime", DBNull.Value)
                command.Parameters.AddWithValue("@DeletedReason", DBNull.Value)
                command.Parameters.AddWithValue("@Restricted", False)
                ' Storing the category keys lets later reads take the category directly, instead
                ' of inferring it from whichever lookup table happens to contain the account id.
                command.Parameters.AddWithValue("@DrAccountCategory", voucher.PaidToCategoryKey)
                command.Parameters.AddWithValue("@CrAccountCategory", voucher.PaidFromCategoryKey)

                ' If the insert throws, the Using blocks dispose the uncommitted transaction,
                ' which rolls it back, so no row is written.
                command.ExecuteNonQuery()
                transaction.Commit()
            End Using
        End Using

        ' The id is returned only after the commit, so any id handed back belongs to a committed
        ' row.
        Return nextVoucherId
    End Function

    ''' <summary>
    ''' Loads one live payment voucher by id. Administrators see any voucher in the branch, while
    ''' other users see only vouchers they created. Returns Nothing when no row qualifies, which
    ''' covers deleted vouchers, other voucher types and another user's vouchers.
    ''' </summary>
    Public Function GetVoucherById(ByVal currentUser As UserIdentity, ByVal voucherId As Integer) As PaymentVoucherRecord
        Dim useLoginFilter As Boolean = Not IsAdministrator(currentUser)
        Return GetVoucherByIdInternal(currentUser, voucherId, useLoginFilter)
    End Function

    ''' <summary>
    ''' Builds one query that resolves category labels, party names and audit login names through
    ''' left joins, then maps the single matching row to a PaymentVoucherRecord.
    ''' </summary>
    Private Function GetVoucherByIdInternal(ByVal currentUser As UserIdentity, ByVal voucherId As Integer, ByVal includeLoginFilter As Boolean) As PaymentVoucherRecord
        ' A row qualifies when it is in the caller's branch, not deleted and of either payment
        ' type. Its payee must also be either tagged with a known category key or, if untagged,
        ' matched in one of the lookup tables. The history query uses this same filter text.
        Dim voucherFilter As String = "v.EnterpriseId = @EnterpriseId AND v.BranchId = @BranchId AND v.Id = @Id AND ISNULL(v.Deleted, 0) = 0 AND v.VoucherType IN (@VoucherType, @LegacyVoucherType) AND (ISNULL(v.DrAccountCategory, '') IN ('Customer','Supplier','Employee','Investor','Expenses','MiscellaneousCategories','FixedAssets','BankAccounts') OR (ISNULL(v.DrAccountCategory, '') = '' AND (ISNULL(drAccount.Category, 0) IN (2,3,4,5) OR drExpense.Id IS NOT NULL OR drMisc.Id IS NOT NULL OR drFixed.Id IS NOT NULL OR drBank.Id IS NOT NULL)))"
        ' A stored category key always wins. For untagged rows the debit category is inferred
        ' first from the Accounts category number, then from whether the id exists in Expenses,
        ' MiscellaneousCategories, FixedAssets or BankAccounts, in that order. Every join uses the
        ' same DrAccountId, so an id found in several tables takes the first match. For example,
        ' an untagged row whose id hits an Accounts row of category 3 and also a BankAccounts row
        ' reads as Employee.
        Dim sql As String = "SELECT TOP 1 v.Id, v.SerialId, v.Date, " & _
            "CASE " & _
            " WHEN ISNULL(v.DrAccountCategory, '') <> '' THEN v.DrAccountCategory " & _
            " WHEN ISNULL(drAccount.Category, 0) = 1 THEN 'Customer' " & _
            " WHEN ISNULL(drAccount.Category, 0) = 2 THEN 'Supplier' " & _
            " WHEN ISNULL(drAccount.Category, 0) = 3 THEN 'Employee' " & _
            " WHEN ISNULL(drAccount.Category, 0) = 4 THEN 'Expenses' " & _
            " WHEN ISNULL(drAccount.Category, 0) = 5 THEN 'Investor' " & _
            " WHEN drExpense.Id IS NOT NULL THEN 'Expenses' " & _
            " WHEN drMisc.Id IS NOT NULL THEN 'MiscellaneousCategories' " & _
            " WHEN drFixed.Id IS NOT NULL THEN 'FixedAssets' " & _
            " WHEN drBank.Id IS NOT NULL THEN 'BankAccounts' " & _
            " ELSE '' END AS DrAccountCategory, " & _
            "v.DrAccountId, " & _
            "CASE " & _
            " WHEN ISNULL(v.CrAccountCategory, '') <> '' THEN v.CrAccountCategory " & _
            " WHEN ISNULL(crAccount.Category, 0) = 8 THEN 'CashAccounts' " & _
            " WHEN crBank.Id IS NOT NULL THEN 'BankAccounts' " & _
            " ELSE '' END AS CrAccountCategory, " & _
            "v.CrAccountId, v.Amount, v.ChequeDate, v.InstrumentNo, v.ChequeStatus, v.ChequeStatusDate, v.Remarks, " & _
            "CASE " & _
            " WHEN ISNULL(v.DrAccountCategory, '') IN ('Customer','Supplier','Employee','Investor') OR (ISNULL(v.DrAccountCategory, '') = '' AND ISNULL(drAccount.Category, 0) IN (1,2,3,5)) THEN ISNULL(drAccount.Name, '') " & _
            " WHEN ISNULL(v.DrAccountCategory, '') = 'Expenses' OR (ISNULL(v.DrAccountCategory, '') = '' AND (drExpense.Id IS NOT NULL OR ISNULL(drAccount.Category, 0) = 4)) THEN ISNULL(drExpense.Name, ISNULL(drAccount.Name, '')) " & _
            " WHEN ISNULL(v.DrAccountCategory, '') = 'MiscellaneousCategories' OR (ISNULL(v.DrAccountCategory, '') = '' AND drMisc.Id IS NOT NULL) THEN ISNULL(drMisc.Name, '') " & _
            " WHEN ISNULL(v.DrAccountCategory, '') = 'FixedAssets' OR (ISNULL(v.DrAccountCategory, '') = '' AND drFixed.Id IS NOT NULL) THEN ISNULL(drFixed.Name, '') " & _
            " WHEN ISNULL(v.DrAccountCategory, '') = 'BankAccounts' OR (ISNULL(v.DrAccountCategory, '') = '' AND drBank.Id IS NOT NULL) THEN ISNULL(drBank.Name, '') " & _
            " ELSE '' END AS PaidToName, " & _
            "CASE WHEN ISNULL(v.DrAccountCategory, '') IN ('Customer','Supplier','Employee','Investor') OR (ISNULL(v.DrAccountCategory, '') = '' AND ISNULL(drAccount.Category, 0) IN (1,2,3,5)) THEN ISNULL(NULLIF(drAccount.MobileNo, ''), ISNULL(drAccount.PhoneNo, '')) ELSE '' END AS PaidToMobileNo, " & _
            "CASE " & _
            " WHEN ISNULL(v.CrAccountCategory, '') = 'CashAccounts' OR (ISNULL(v.CrAccountCategory, '') = '' AND ISNULL(crAccount.Category, 0) = 8) THEN ISNULL(crAccount.Name, '') " & _
            " WHEN ISNULL(v.CrAccountCategory, '') = 'BankAccounts' OR (ISNULL(v.CrAccountCategory, '') = '' AND crBank.Id IS NOT NULL) THEN ISNULL(crBank.Name, '') " & _
            " ELSE '' END AS PaidFromName, " & _
            "v.LoginId, v.EntryTime, v.ModifiedBy, v.ModifiedTime, v.DeletedBy, v.DeletedTime, v.DeletedReason, " & _
            "ISNULL(createdLogin.LoginName, '') AS CreatedByName, ISNULL(modifiedLogin.LoginName, '') AS ModifiedByName, ISNULL(deletedLogin.LoginName, '') AS DeletedByName " & _
            "FROM Vouchers v " & _
            "LEFT JOIN Accounts drAccount ON drAccount.EnterpriseId = v.EnterpriseId AND drAccount.BranchId = v.BranchId AND drAccount.Id = v.DrAccountId " & _
            "LEFT JOIN Expenses drExpense ON drExpense.EnterpriseId = v.EnterpriseId AND drExpense.BranchId = v.BranchId AND drExpense.Id = v.DrAccountId " & _
            "LEFT JOIN MiscellaneousCategories drMisc ON drMisc.EnterpriseId = v.EnterpriseId AND drMisc.BranchId = v.BranchId AND drMisc.Id = v.DrAccountId " & _
            "LEFT JOIN FixedAssets drFixed ON drFixed.EnterpriseId = v.EnterpriseId AND drFixed.BranchId = v.BranchId AND drFixed.Id = v.DrAccountId " & _
            "LEFT JOIN BankAccounts drBank ON drBank.EnterpriseId = v.EnterpriseId AND drBank.BranchId = v.BranchId AND drBank.Id = v.DrAccountId " & _
            "LEFT JOIN Accounts crAccount ON crAccount.EnterpriseId = v.EnterpriseId AND crAccount.BranchId = v.BranchId AND crAccount.Id = v.CrAccountId " & _
            "LEFT JOIN BankAccounts crBank ON crBank.EnterpriseId = v.EnterpriseId AND crBank.BranchId = v.BranchId AND crBank.Id = v.CrAccountId " & _
            "LEFT JOIN Logins createdLogin ON createdLogin.EnterpriseId = v.EnterpriseId AND createdLogin.BranchId = v.BranchId AND createdLogin.LoginId = v.LoginId " & _
            "LEFT JOIN Logins modifiedLogin ON modifiedLogin.EnterpriseId = v.EnterpriseId AND modifiedLogin.BranchId = v.BranchId AND modifiedLogin.LoginId = v.ModifiedBy " & _
            "LEFT JOIN Logins deletedLogin ON deletedLogin.EnterpriseId = v.EnterpriseId AND deletedLogin.BranchId = v.BranchId AND deletedLogin.LoginId = v.DeletedBy " & _
            "WHERE " & voucherFilter

        ' The ownership condition is appended after the shared filter, and its parameter is bound
        ' below under the same flag; the two places must change together.
        If includeLoginFilter Then
            sql &= " AND v.LoginId = @LoginId"
        End If

        Using connection As SqlConnection = DatabaseFactory.CreateConnection()
            Using command As New SqlCommand(sql, connection)
                command.Parameters.AddWithValue("@EnterpriseId", currentUser.EnterpriseId)
                command.Parameters.AddWithValue("@BranchId", currentUser.BranchId)
                command.Parameters.AddWithValue("@Id", voucherId)
                ' Both type parameters are always bound because the filter text always refers to
                ' both.
                command.Parameters.AddWithValue("@VoucherType", PaymentVoucherType)
                command.Parameters.AddWithValue("@LegacyVoucherType", LegacyPaymentVoucherType)
                If includeLoginFilter Then
                    command.Parameters.AddWithValue("@LoginId", currentUser.UserId)
                End If

                connection.Open()
                Using reader As SqlDataReader = command.ExecuteReader()
                    ' No match returns Nothing rather than an empty record, so callers must test
                    ' for it.
                    If Not reader.Read() Then
                        Return Nothing
                    End If

                    ' Text columns go through Convert.ToString, which turns NULL into an empty
                    ' string. Nullable dates and integers are checked against DBNull first because
                    ' Convert.ToDateTime and Convert.ToInt32 throw on it; in that case they become
                    ' Nothing or 0. PaidToName arrives already resolved: expense payees take the
                    ' Expenses name and fall back to the account name. A mobile number appears
                    ' only for account-based payees, using MobileNo when it is non-empty and
                    ' PhoneNo otherwise.
                    Return New PaymentVoucherRecord With {
                        .VoucherId = Convert.ToInt32(reader("Id")),
                        .SerialId = Convert.ToInt32(reader("SerialId")),
                        .VoucherDate = Convert.ToDateTime(reader("Date")),
                        .PaidToCategoryKey = Convert.ToString(reader("DrAccountCategory")),
                        .PaidToAccountId = Convert.ToInt32(reader("DrAccountId")),
                        .PaidToName = Convert.ToString(reader("PaidToName")),
                        .PaidToMobileNo = Convert.ToString(reader("PaidToMobileNo")),
                        .PaidFromCategoryKey = Convert.ToString(reader("CrAccountCategory")),
                        .PaidFromAccountId = Convert.ToInt32(reader("CrAccountId")),
                        .PaidFromName = Convert.ToString(reader("PaidFromName")),
                        .Amount = Convert.ToDecimal(reader("Amount")),
                        .ChequeDate = If(reader("ChequeDate") IsNot DBNull.Value, Convert.ToDateTime(reader("ChequeDate")), CType(Nothing, DateTime?)),
                        .InstrumentNo = Convert.ToString(reader("InstrumentNo")),
                        .ChequeStatus = If(reader("ChequeStatus") IsNot DBNull.Value, Convert.ToInt32(reader("ChequeStatus")), 0),
                        .ChequeStatusDate = If(reader("ChequeStatusDate") IsNot DBNull.Value, Convert.ToDateTime(reader("ChequeStatusDate")), CType(Nothing, DateTime?)),
                        .Remarks = Convert.ToString(reader("Remarks")),
                        .CreatedByLoginId = If(reader("LoginId") IsNot DBNull.Value, Convert.ToInt32(reader("LoginId")), 0),
                        .CreatedByName = Convert.ToString(reader("CreatedByName")),
                        .CreatedOn = If(reader("EntryTime") IsNot DBNull.Value, Convert.ToDateTime(reader("EntryTime")), CType(Nothing, DateTime?)),
                        .ModifiedByLoginId = If(reader("ModifiedBy") IsNot DBNull.Value, Convert.ToInt32(reader("ModifiedBy")), 0),
                        .ModifiedByName = Convert.ToString(reader("ModifiedByName")),
                        .ModifiedOn = If(reader("ModifiedTime") IsNot DBNull.Value, Convert.ToDateTime(reader("ModifiedTime")), CType(Nothing, DateTime?)),
                        .DeletedByLoginId = If(reader("DeletedBy") IsNot DBNull.Value, Convert.ToInt32(reader("DeletedBy")), 0),
                        .DeletedByName = Convert.ToString(reader("DeletedByName")),
                        .DeletedOn = If(reader("DeletedTime") IsNot DBNull.Value, Convert.ToDateTime(reader("DeletedTime")), CType(Nothing, DateTime?)),
                        .DeletedReason = Convert.ToString(reader("DeletedReason"))
                    }
                End Using
            End Using
        End Using
    End Function

    ''' <summary>
    ''' Lists live payment vouchers dated on any day from fromDate through toDate inclusive,
    ''' optionally narrowed by a keyword, newest first. Non-administrators see only the vouchers
    ''' they created.
    ''' </summary>
    Public Function GetVoucherHistory(ByVal currentUser As UserIdentity, ByVal fromDate As DateTime, ByVal toDate As DateTime, ByVal keyword As String) As List(Of PaymentVoucherHistoryRecord)
        Dim useLoginFilter As Boolean = Not IsAdministrator(currentUser)
        Return GetVoucherHistoryInternal(currentUser, fromDate, toDate, keyword, useLoginFilter)
    End Function

    ''' <summary>
    ''' Shares the single-voucher query's filter and its category and name resolution, but returns
    ''' labels and names instead of account ids and adds the date range, keyword and ordering.
    ''' </summary>
    Private Function GetVoucherHistoryInternal(ByVal currentUser As UserIdentity, ByVal fromDate As DateTime, ByVal toDate As DateTime, ByVal keyword As String, ByVal includeLoginFilter As Boolean) As List(Of PaymentVoucherHistoryRecord)
        Dim items As New List(Of PaymentVoucherHistoryRecord)()
        ' A Nothing keyword becomes empty and surrounding spaces are dropped. So " 12 " searches
        ' for 12, and an all-space keyword adds no search clause at all.
        Dim searchText As String = If(keyword, String.Empty).Trim()
        Dim historyFilter As String = "v.EnterpriseId = @EnterpriseId AND v.BranchId = @BranchId AND ISNULL(v.Deleted, 0) = 0 AND v.VoucherType IN (@VoucherType, @LegacyVoucherType) AND (ISNULL(v.DrAccountCategory, '') IN ('Customer','Supplier','Employee','Investor','Expenses','MiscellaneousCategories','FixedAssets','BankAccounts') OR (ISNULL(v.DrAccountCategory, '') = '' AND (ISNULL(drAccount.Category, 0) IN (2,3,4,5) OR drExpense.Id IS NOT NULL OR drMisc.Id IS NOT NULL OR drFixed.Id IS NOT NULL OR drBank.Id IS NOT NULL)))"
        ' The WHERE text ends with a space, and each optional fragment below also ends with one,
        ' so the pieces can be appended directly.
        Dim sql As String = "SELECT v.Id, v.SerialId, v.Date, v.Amount, v.Remarks, v.LoginId, ISNULL(l.LoginName, '') AS CreatedBy, " & _
                "CASE " & _
                " WHEN ISNULL(v.DrAccountCategory, '') <> '' THEN v.DrAccountCategory " & _
                " WHEN ISNULL(drAccount.Category, 0) = 1 THEN 'Customer' " & _
                " WHEN ISNULL(drAccount.Category, 0) = 2 THEN 'Supplier' " & _
                " WHEN ISNULL(drAccount.Category, 0) = 3 THEN 'Employee' " & _
                " WHEN ISNULL(drAccount.Category, 0) = 4 THEN 'Expenses' " & _
                " WHEN ISNULL(drAccount.Category, 0) = 5 THEN 'Investor' " & _
                " WHEN drExpense.Id IS NOT NULL THEN 'Expenses' " & _
                " WHEN drMisc.Id IS NOT NULL THEN 'MiscellaneousCategories' " & _
                " WHEN drFixed.Id IS NOT NULL THEN 'FixedAssets' " & _
                " WHEN drBank.Id IS NOT NULL THEN 'BankAccounts' " & _
                " ELSE '' END AS PaidToCategory, " & _
                "CASE " & _
                " WHEN ISNULL(v.DrAccountCategory, '') IN ('Customer','Supplier','Employee','Investor') OR (ISNULL(v.DrAccountCategory, '') = '' AND ISNULL(drAccount.Category, 0) IN (1,2,3,5)) THEN ISNULL(drAccount.Name, '') " & _
                " WHEN ISNULL(v.DrAccountCategory, '') = 'Expenses' OR (ISNULL(v.DrAccountCategory, '') = '' AND (drExpense.Id IS NOT NULL OR ISNULL(drAccount.Category, 0) = 4)) THEN ISNULL(drExpense.Name, ISNULL(drAccount.Name, '')) " & _
                " WHEN ISNULL(v.DrAccountCategory, '') = 'MiscellaneousCategories' OR (ISNULL(v.DrAccountCategory, '') = '' AND drMisc.Id IS NOT NULL) THEN ISNULL(drMisc.Name, '') " & _
                " WHEN ISNULL(v.DrAccountCategory, '') = 'FixedAssets' OR (ISNULL(v.DrAccountCategory, '') = '' AND drFixed.Id IS NOT NULL) THEN ISNULL(drFixed.Name, '') " & _
                " WHEN ISNULL(v.DrAccountCategory, '') = 'BankAccounts' OR (ISNULL(v.DrAccountCategory, '') = '' AND drBank.Id IS NOT NULL) THEN ISNULL(drBank.Name, '') " & _
                " ELSE '' END AS PaidToName, " & _
                "CASE WHEN ISNULL(v.DrAccountCategory, '') IN ('Customer','Supplier','Employee','Investor') OR (ISNULL(v.DrAccountCategory, '') = '' AND ISNULL(drAccount.Category, 0) IN (1,2,3,5)) THEN ISNULL(NULLIF(drAccount.MobileNo, ''), ISNULL(drAccount.PhoneNo, '')) ELSE '' END AS PaidToMobileNo, " & _
                "CASE " & _
                " WHEN ISNULL(v.CrAccountCategory, '') <> '' THEN v.CrAccountCategory " & _
                " WHEN ISNULL(crAccount.Category, 0) = 8 THEN 'CashAccounts' " & _
                " WHEN crBank.Id IS NOT NULL THEN 'BankAccounts' " & _
                " ELSE '' END AS PaidFromCategory, " & _
                "CASE " & _
                " WHEN ISNULL(v.CrAccountCategory, '') = 'CashAccounts' OR (ISNULL(v.CrAccountCategory, '') = '' AND ISNULL(crAccount.Category, 0) = 8) THEN ISNULL(crAccount.Name, '') " & _
                " WHEN ISNULL(v.CrAccountCategory, '') = 'BankAccounts' OR (ISNULL(v.CrAccountCategory, '') = '' AND crBank.Id IS NOT NULL) THEN ISNULL(crBank.Name, '') " & _
                " ELSE '' END AS PaidFromName " & _
                "FROM Vouchers v " & _
                "LEFT JOIN Accounts drAccount ON drAccount.EnterpriseId = v.EnterpriseId AND drAccount.BranchId = v.BranchId AND drAccount.Id = v.DrAccountId " & _
                "LEFT JOIN Expenses drExpense ON drExpense.EnterpriseId = v.EnterpriseId AND drExpense.BranchId = v.BranchId AND drExpense.Id = v.DrAccountId " & _
                "LEFT JOIN MiscellaneousCategories drMisc ON drMisc.EnterpriseId = v.EnterpriseId AND drMisc.BranchId = v.BranchId AND drMisc.Id = v.DrAccountId " & _
                "LEFT JOIN FixedAssets drFixed ON drFixed.EnterpriseId = v.EnterpriseId AND drFixed.BranchId = v.BranchId AND drFixed.Id = v.DrAccountId " & _
                "LEFT JOIN BankAccounts drBank ON drBank.EnterpriseId = v.EnterpriseId AND drBank.BranchId = v.BranchId AND drBank.Id = v.DrAccountId " & _
                "LEFT JOIN Accounts crAccount ON crAccount.EnterpriseId = v.EnterpriseId AND crAccount.BranchId = v.BranchId AND crAccount.Id = v.CrAccountId " & _
                "LEFT JOIN BankAccounts crBank ON crBank.EnterpriseId = v.EnterpriseId AND crBank.BranchId = v.BranchId AND crBank.Id = v.CrAccountId " & _
                "LEFT JOIN Logins l ON l.EnterpriseId = v.EnterpriseId AND l.BranchId = v.BranchId AND l.LoginId = v.LoginId " & _
                "WHERE " & historyFilter & " AND v.Date >= @FromDate AND v.Date < @ToDate "

        ' Each optional clause is added to the text and bound as a parameter under identical
        ' conditions, so a clause and its parameter always appear together.
        If includeLoginFilter Then
            sql &= "AND v.LoginId = @LoginId "
        End If

        ' The keyword is matched anywhere within the voucher id, the serial, the remarks or the
        ' creating login name, but not the payee name. Ids and serials are cast to text so LIKE
        ' applies, which means "12" finds both id 112 and serial 12.
        If searchText.Length > 0 Then
            sql &= "AND (CAST(v.Id AS nvarchar(20)) LIKE @Search OR CAST(v.SerialId AS nvarchar(20)) LIKE @Search OR ISNULL(v.Remarks, '') LIKE @Search OR ISNULL(l.LoginName, '') LIKE @Search) "
        End If

        ' Vouchers sharing a date are ordered by serial, highest first.
        sql &= "ORDER BY v.Date DESC, v.SerialId DESC"

        Using connection As SqlConnection = DatabaseFactory.CreateConnection()
            Using command As New SqlCommand(sql, connection)
                command.Parameters.AddWithValue("@EnterpriseId", currentUser.EnterpriseId)
                command.Parameters.AddWithValue("@BranchId", currentUser.BranchId)
                command.Parameters.AddWithValue("@VoucherType", PaymentVoucherType)
                command.Parameters.AddWithValue("@LegacyVoucherType", LegacyPaymentVoucherType)
                ' The date range is half-open over whole days. The time is dropped from fromDate,
                ' and toDate becomes midnight of the following day, so a voucher at any time on
                ' the last day is still below @ToDate.
                command.Parameters.AddWithValue("@FromDate", fromDate.Date)
                command.Parameters.AddWithValue("@ToDate", toDate.Date.AddDays(1))
                If includeLoginFilter Then
                    command.Parameters.AddWithValue("@LoginId", currentUser.UserId)
                End If
                If searchText.Length > 0 Then
                    ' Wildcards on both sides make the LIKE clauses a contains-match.
                    command.Parameters.AddWithValue("@Search", "%" & searchText & "%")
                End If

                connection.Open()
                Using reader As SqlDataReader = command.ExecuteReader()
                    While reader.Read()
                        items.Add(New PaymentVoucherHistoryRecord With {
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
                    End While
                End Using
            End Using
        End Using

        ' An empty list, not Nothing, is returned when nothing matches.
        Return items
    End Function

    ''' <summary>
    ''' Soft-deletes a voucher by flagging it and recording who deleted it, when and why, and also
    ''' stamps the modified fields. Only a live payment voucher in the caller's branch matches.
    ''' Repeating the call on an already deleted voucher therefore changes nothing and keeps the
    ''' first deletion's details. A missing id is silent because no row count is returned.
    ''' </summary>
    Public Sub DeleteVoucher(ByVal currentUser As UserIdentity, ByVal voucherId As Integer, ByVal deleteReason As String)
        Using connection As SqlConnection = DatabaseFactory.CreateConnection()
            Using command As New SqlCommand("UPDATE Vouchers SET Deleted = 1, DeletedBy = @DeletedBy, DeletedTime = @DeletedTime, DeletedReason = @DeletedReason, ModifiedBy = @ModifiedBy, ModifiedTime = @ModifiedTime WHERE EnterpriseId = @EnterpriseId AND BranchId = @BranchId AND Id = @Id AND VoucherType IN (@VoucherType, @LegacyVoucherType) AND ISNULL(Deleted, 0) = 0", connection)
                command.Parameters.AddWithValue("@EnterpriseId", currentUser.EnterpriseId)
                command.Parameters.AddWithValue("@BranchId", currentUser.BranchId)
                command.Parameters.AddWithValue("@Id", voucherId)
                command.Parameters.AddWithValue("@VoucherType", PaymentVoucherType)
                command.Parameters.AddWithValue("@LegacyVoucherType", LegacyPaymentVoucherType)
                command.Parameters.AddWithValue("@DeletedBy", currentUser.UserId)
                command.Parameters.AddWithValue("@DeletedTime", DateTime.Now)
                command.Parameters.AddWithValue("@DeletedReason", deleteReason.Trim())
                command.Parameters.AddWithValue("@ModifiedBy", currentUser.UserId)
                ' DeletedTime and ModifiedTime come from separate DateTime.Now calls, so they can
                ' differ slightly.
                command.Parameters.AddWithValue("@ModifiedTime", DateTime.Now)
                connection.Open()
                command.ExecuteNonQuery()
            End Using
        End Using
    End Sub

    ''' <summary>
    ''' Returns the active, undeleted accounts of one category in the branch as id and name pairs
    ''' sorted by name. The category number is what separates customer, supplier, employee,
    ''' investor, expense and cash accounts within the Accounts table.
    ''' </summary>
    Private Function GetAccountOptions(ByVal enterpriseId As Integer, ByVal branchId As Integer, ByVal category As Integer) As List(Of LookupItemRecord)
        Dim items As New List(Of LookupItemRecord)()

        Using connection As SqlConnection = DatabaseFactory.CreateConnection()
            ' Deleted and Inactive are compared to 0 without ISNULL, so rows with NULL in either
            ' column are excluded.
            Using command As New SqlCommand("SELECT Id, Name FROM Accounts WHERE EnterpriseId = @EnterpriseId AND BranchId = @BranchId AND Category = @Category AND Deleted = 0 AND Inactive = 0 ORDER BY Name", connection)
                command.Parameters.AddWithValue("@EnterpriseId", enterpriseId)
                command.Parameters.AddWithValue("@BranchId", branchId)
                command.Parameters.AddWithValue("@Category", category)
                connection.Open()
                Using reader As SqlDataReader = command.ExecuteReader()
                    While reader.Read()
                        items.Add(New LookupItemRecord With {
                            .Id = Convert.ToInt32(reader("Id")),
                            .Name = Convert.ToString(reader("Name"))
                        })
                    End While
                End Using
            End Using
        End Using

        Return items
    End Function

    ''' <summary>
    ''' Prefers the dedicated Expenses table and falls back to category 4 accounts only when that
    ''' table has no live rows for the branch. The read queries resolve expense payees from both
    ''' sources, so either choice displays correctly later.
    ''' </summary>
    Private Function GetExpenseOptions(ByVal enterpriseId As Integer, ByVal branchId As Integer) As List(Of LookupItemRecord)
        Dim expenseOptions As List(Of LookupItemRecord) = GetTableOptions("Expenses", enterpriseId, branchId, True)
        If expenseOptions.Count > 0 Then
            Return expenseOptions
        End If

        Return GetAccountOptions(enterpriseId, branchId, 4)
    End Function

    ''' <summary>
    ''' Shared lookup reader for any table with Id, Name, EnterpriseId, BranchId and Deleted
    ''' columns. Unlike GetAccountOptions, it applies no Inactive filter.
    ''' </summary>
    Private Function GetTableOptions(ByVal tableName As String, ByVal enterpriseId As Integer, ByVal branchId As Integer, ByVal hasBranchScope As Boolean) As List(Of LookupItemRecord)
        ' tableName is concatenated into the SQL text rather than bound as a parameter; every call
        ' in this class passes a fixed table name. Passing hasBranchScope False drops both the
        ' branch condition and its parameter.
        Dim sql As String = "SELECT Id, Name FROM " & tableName & " WHERE EnterpriseId = @EnterpriseId" & If(hasBranchScope, " AND BranchId = @BranchId", String.Empty) & " AND Deleted = 0 ORDER BY Name"
        Dim items As New List(Of LookupItemRecord)()

        Using connection As SqlConnection = DatabaseFactory.CreateConnection()
            Using command As New SqlCommand(sql, connection)
                command.Parameters.AddWithValue("@EnterpriseId", enterpriseId)
                If hasBranchScope Then
                    command.Parameters.AddWithValue("@BranchId", branchId)
                End If

                connection.Open()
                Using reader As SqlDataReader = command.ExecuteReader()
                    While reader.Read()
                        items.Add(New LookupItemRecord With {
                            .Id = Convert.ToInt32(reader("Id")),
                            .Name = Convert.ToString(reader("Name"))
                        })
                    End While
                End Using
            End Using
        End Using

        Return items
    End Function

    ''' <summary>
    ''' The next id is one above the highest id of any voucher type in the branch, and 1 for a
    ''' branch with no vouchers. With ids 1, 2 and 41 present it returns 42.
    ''' </summary>
    Private Function GetNextVoucherId(ByVal enterpriseId As Integer, ByVal branchId As Integer) As Integer
        Using connection As SqlConnection = DatabaseFactory.CreateConnection()
            ' Deleted rows are not excluded, so the ids of deleted vouchers are not handed out
            ' again.
            Using command As New SqlCommand("SELECT ISNULL(MAX(Id), 0) + 1 FROM Vouchers WHERE EnterpriseId = @EnterpriseId AND BranchId = @BranchId", connection)
                command.Parameters.AddWithValue("@EnterpriseId", enterpriseId)
                command.Parameters.AddWithValue("@BranchId", branchId)
                connection.Open()
                Return Convert.ToInt32(command.ExecuteScalar())
            End Using
        End Using
    End Function

    ''' <summary>
    ''' Reads the distinct serials of one voucher type in the branch in ascending order, then passes
    ''' them with a starting value of 1 to SequenceNumberHelper.GetNextMissingInteger, which
    ''' produces the serial. Deleted vouchers stay in that list.
    ''' </summary>
    Private Function GetNextSerialId(ByVal enterpriseId As Integer, ByVal branchId As Integer, ByVal voucherType As Integer) As Integer
        Using connection As SqlConnection = DatabaseFactory.CreateConnection()
            Return SequenceNumberHelper.GetNextMissingInteger(connection, "SELECT DISTINCT SerialId FROM Vouchers WHERE EnterpriseId = @EnterpriseId AND BranchId = @BranchId AND VoucherType = @VoucherType ORDER BY SerialId", Sub(command)
                                                                                                                                                               command.Parameters.AddWithValue("@EnterpriseId", enterpriseId)
                                                                                                                                                               command.Parameters.AddWithValue("@BranchId", branchId)
                                                                                                                                                               command.Parameters.AddWithValue("@VoucherType", voucherType)
                                                                                                                                                           End Sub, 1)
        End Using
    End Function

    ''' <summary>
    ''' Overwrites the editable fields of a voucher: date, amount, both accounts with their category
    ''' keys, cheque details and remarks, plus the modified stamp. Id, serial, type, creator and
    ''' EntryTime stay unchanged. Blank text and missing dates are stored as NULL, the same way the
    ''' insert stores them.
    ''' </summary>
    Private Sub UpdateVoucher(ByVal currentUser As UserIdentity, ByVal voucher As PaymentVoucherRecord)
        Using connection As SqlConnection = DatabaseFactory.CreateConnection()
            ' The WHERE clause repeats the branch, type and not-deleted conditions of the reads,
            ' so an update aimed at a deleted or foreign-branch voucher changes no row and raises
            ' no error.
            Using command As New SqlCommand("UPDATE Vouchers SET [Date] = @Date, Amount = @Amount, DrAccountId = @DrAccountId, CrAccountId = @CrAccountId, InstrumentNo = @InstrumentNo, ChequeDate = @ChequeDate, ChequeStatus = @ChequeStatus, ChequeStatusDate = @ChequeStatusDate, Remarks = @Remarks, ModifiedBy = @ModifiedBy, ModifiedTime = @ModifiedTime, DrAccountCategory = @DrAccountCategory, CrAccountCategory = @CrAccountCategory WHERE EnterpriseId = @EnterpriseId AND BranchId = @BranchId AND Id = @Id AND VoucherType IN (@VoucherType, @LegacyVoucherType) AND ISNULL(Deleted, 0) = 0", connection)
                command.Parameters.AddWithValue("@EnterpriseId", currentUser.EnterpriseId)
                command.Parameters.AddWithValue("@BranchId", currentUser.BranchId)
                command.Parameters.AddWithValue("@Id", voucher.VoucherId)
                command.Parameters.AddWithValue("@VoucherType", PaymentVoucherType)
                command.Parameters.AddWithValue("@LegacyVoucherType", LegacyPaymentVoucherType)
                command.Parameters.AddWithValue("@Date", voucher.VoucherDate)
                command.Parameters.AddWithValue("@Amount", voucher.Amount)
                command.Parameters.AddWithValue("@DrAccountId", voucher.PaidToAccountId)
                command.Parameters.AddWithValue("@CrAccountId", voucher.PaidFromAccountId)
                command.Parameters.AddWithValue("@InstrumentNo", If(String.IsNullOrWhiteSpace(voucher.InstrumentNo), DirectCast(DBNull.Value, Object), voucher.InstrumentNo.Trim()))
                command.Parameters.AddWithValue("@ChequeDate", If(voucher.ChequeDate.HasValue, DirectCast(voucher.ChequeDate.Value, Object), DirectCast(DBNull.Value, Object)))
                command.Parameters.AddWithValue("@ChequeStatus", voucher.ChequeStatus)
                command.Parameters.AddWithValue("@ChequeStatusDate", If(voucher.ChequeStatusDate.HasValue, DirectCast(voucher.ChequeStatusDate.Value, Object), DirectCast(DBNull.Value, Object)))
                command.Parameters.AddWithValue("@Remarks", If(String.IsNullOrWhiteSpace(voucher.Remarks), DirectCast(DBNull.Value, Object), voucher.Remarks.Trim()))
                command.Parameters.AddWithValue("@ModifiedBy", currentUser.UserId)
                command.Parameters.AddWithValue("@ModifiedTime", DateTime.Now)
                ' Rewriting both category keys on every update keeps the stored category in step
                ' with a changed payee or source account.
                command.Parameters.AddWithValue("@DrAccountCategory", voucher.PaidToCategoryKey)
                command.Parameters.AddWithValue("@CrAccountCategory", voucher.PaidFromCategoryKey)
                connection.Open()
                command.ExecuteNonQuery()
            End Using
        End Using
    End Sub

    ''' <summary>
    ''' Decides who skips the per-login ownership filter in reads. A Nothing user or a Nothing role
    ''' gives False.
    ''' </summary>
    Private Function IsAdministrator(ByVal currentUser As UserIdentity) As Boolean
        If currentUser Is Nothing Then
            Return False
        End If

        Dim roleName As String = If(currentUser.RoleName, String.Empty)
        ' The role must equal one of these four names, ignoring case, so "admin" qualifies but
        ' "Admins" does not.
        Return String.Equals(roleName, "Admin", StringComparison.OrdinalIgnoreCase) OrElse String.Equals(roleName, "Administrator", StringComparison.OrdinalIgnoreCase) OrElse String.Equals(roleName, "CEO", StringComparison.OrdinalIgnoreCase) OrElse String.Equals(roleName, "TORMEVIO", StringComparison.OrdinalIgnoreCase)
    End Function

End Class
