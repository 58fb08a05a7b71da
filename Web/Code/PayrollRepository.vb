' Stores payroll entries as rows of the shared Vouchers table, marked by a fixed voucher type, and
' reads them back for single views, filtered history lists and lookup lists of employees and
' paying accounts. Save is the single entry point for writes: a positive VoucherId routes to
' Update, and otherwise a new row is inserted under a branch-wide lock with a fresh Id and serial.
' Insert and update both bind their values through FillCommand, which cuts the payroll month to
' its first day and turns blank text into NULL. Each SQL statement written here, other than the
' schema check, is scoped to the caller's enterprise and branch, and non-admin voucher reads see
' only entries the caller created. EnsurePayrollSchema adds the PayrollMonth column that these
' statements name, so they fail on a database where it has not run.
Imports System.Data.SqlClient

''' <summary>
''' Handles payroll entry persistence on the existing Vouchers table.
''' Uses VoucherType = 6 and stores payroll-specific fields directly on Vouchers.
''' </summary>
Public Class PayrollRepository

    ''' <summary>
    ''' Every payroll read, update and delete below filters on this value, and inserts write it,
    ''' which keeps payroll rows apart from other vouchers in the same table. Only the Id lookup in
    ''' GetNextId ignores it.
    ''' </summary>
    Public Const PayrollVoucherType As Integer = 6

    ''' <summary>
    ''' COL_LENGTH returns NULL only while the column is absent, so the ALTER runs once and later
    ''' calls do nothing. The column is nullable so existing voucher rows of other types stay valid
    ''' when it is added.
    ''' </summary>
    Public Sub EnsurePayrollSchema()
        Using connection = DatabaseFactory.CreateConnection()
            Using command As New SqlCommand("IF COL_LENGTH('dbo.Vouchers', 'PayrollMonth') IS NULL BEGIN ALTER TABLE dbo.Vouchers ADD PayrollMonth datetime NULL; END", connection)
                connection.Open()
                command.ExecuteNonQuery()
            End Using
        End Using
    End Sub

    ''' <summary>
    ''' Employees are the branch's Accounts rows with Category 3 that are not soft-deleted, sorted
    ''' by name. An empty list comes back when the branch has none. GetEmployeeDefaults uses the
    ''' same category filter, so any id listed here can be looked up there.
    ''' </summary>
    Public Function GetEmployees(ByVal currentUser As UserIdentity) As List(Of LookupItemRecord)
        Dim employees As New List(Of LookupItemRecord)()

        Using connection = DatabaseFactory.CreateConnection()
            Using command As New SqlCommand("SELECT Id, Name FROM Accounts WHERE EnterpriseId = @EnterpriseId AND BranchId = @BranchId AND Category = 3 AND ISNULL(Deleted, 0) = 0 ORDER BY Name", connection)
                command.Parameters.AddWithValue("@EnterpriseId", currentUser.EnterpriseId)
                command.Parameters.AddWithValue("@BranchId", currentUser.BranchId)

                connection.Open()
                Using reader = command.ExecuteReader()
                    Do While reader.Read()
                        employees.Add(New LookupItemRecord() With {
                            .Id = Convert.ToInt32(reader("Id")),
                            .Name = Convert.ToString(reader("Name"))
                        })
                    Loop
                End Using
            End Using
        End Using

        Return employees
    End Function

    Public Function GetPaidFromOptions(ByVal currentUser As UserIdentity, ByVal categoryKey As String) As List(Of LookupItemRecord)
        ' The table name comes only from these two literals, so categoryKey never enters the SQL
        ' text. Nothing, or any value other than BankAccounts in any letter case, falls back to
        ' the cash accounts, listed as payment vouchers list them (Accounts of category 8).
        Dim tableName As String = If(String.Equals(categoryKey, "BankAccounts", StringComparison.OrdinalIgnoreCase), "BankAccounts", "CashAccounts")
        If tableName = "CashAccounts" Then
            Return New PaymentVoucherRepository().GetPaidFromOptions(currentUser, tableName)
        End If
        Dim sql As String = "SELECT Id, Name FROM " & tableName & " WHERE EnterpriseId = @EnterpriseId AND BranchId = @BranchId AND ISNULL(Deleted, 0) = 0 ORDER BY Name"
        Dim items As New List(Of LookupItemRecord)()

        Using connection = DatabaseFactory.CreateConnection()
            Using command As New SqlCommand(sql, connection)
                command.Parameters.AddWithValue("@EnterpriseId", currentUser.EnterpriseId)
                command.Parameters.AddWithValue("@BranchId", currentUser.BranchId)

                connection.Open()
                Using reader = command.ExecuteReader()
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
    ''' Returns the salary components stored on the employee's account, with NULL amounts read as 0,
    ''' for prefilling a new entry. Nothing is returned when the id is not a Category 3 account of
    ''' the caller's branch. Unlike GetEmployees, this query has no Deleted filter, so a
    ''' soft-deleted employee still resolves.
    ''' </summary>
    Public Function GetEmployeeDefaults(ByVal currentUser As UserIdentity, ByVal employeeId As Integer) As EmployeePayrollRecord
        Using connection = DatabaseFactory.CreateConnection()
            Using command As New SqlCommand("SELECT TOP 1 Id, Name, ISNULL(BasicSalary, 0) AS BasicSalary, ISNULL(FuelAllowance, 0) AS FuelAllowance, ISNULL(MobileAllowance, 0) AS MobileAllowance FROM Accounts WHERE EnterpriseId = @EnterpriseId AND BranchId = @BranchId AND Id = @Id AND Category = 3", connection)
                command.Parameters.AddWithValue("@EnterpriseId", currentUser.EnterpriseId)
                command.Parameters.AddWithValue("@BranchId", currentUser.BranchId)
                command.Parameters.AddWithValue("@Id", employeeId)

                connection.Open()
                Using reader = command.ExecuteReader()
                    If Not reader.Read() Then
                        Return Nothing
                    End If

                    Dim record As New EmployeePayrollRecord()
                    record.EmployeeId = Convert.ToInt32(reader("Id"))
                    record.EmployeeName = Convert.ToString(reader("Name"))
                    record.BasicSalary = Convert.ToDecimal(reader("BasicSalary"))
                    record.FuelAllowance = Convert.ToDecimal(reader("FuelAllowance"))
                    record.MobileAllowance = Convert.ToDecimal(reader("MobileAllowance"))
                    Return record
                End Using
            End Using
        End Using
    End Function

    ''' <summary>
    ''' Reports whether another live payroll voucher already pays this employee for the same month.
    ''' The voucherId is excluded so an edited voucher does not match itself. A new entry can pass
    ''' 0, which matches no row saved by this class because GetNextId yields at least 1. The month
    ''' is cut to its first day, the form FillCommand stores, so any day of March matches a stored
    ''' March entry.
    ''' </summary>
    Public Function PayrollExists(ByVal currentUser As UserIdentity, ByVal employeeId As Integer, ByVal payrollMonth As Date, ByVal voucherId As Integer) As Boolean
        Using connection = DatabaseFactory.CreateConnection()
            Using command As New SqlCommand("SELECT TOP 1 1 FROM Vouchers WHERE EnterpriseId = @EnterpriseId AND BranchId = @BranchId AND VoucherType = @VoucherType AND DrAccountId = @EmployeeId AND PayrollMonth = @PayrollMonth AND ISNULL(Deleted, 0) = 0 AND Id <> @Id", connection)
                command.Parameters.AddWithValue("@EnterpriseId", currentUser.EnterpriseId)
                command.Parameters.AddWithValue("@BranchId", currentUser.BranchId)
                command.Parameters.AddWithValue("@VoucherType", PayrollVoucherType)
                command.Parameters.AddWithValue("@EmployeeId", employeeId)
                command.Parameters.AddWithValue("@PayrollMonth", New Date(payrollMonth.Year, payrollMonth.Month, 1))
                command.Parameters.AddWithValue("@Id", voucherId)

                connection.Open()
                ' ExecuteScalar yields Nothing when the query returns no row, so any matching row
                ' gives True.
                Return command.ExecuteScalar() IsNot Nothing
            End Using
        End Using
    End Function

    ''' <summary>
    ''' Returns the voucher Id on both paths: the record's own VoucherId after an update, or the
    ''' newly allocated Id after an insert.
    ''' </summary>
    Public Function Save(ByVal currentUser As UserIdentity, ByVal record As EmployeePayrollRecord) As Integer
        ' Any positive VoucherId is treated as an existing voucher. Zero or a negative value
        ' creates a new one.
        If record.VoucherId > 0 Then
            Update(currentUser, record)
            Return record.VoucherId
        End If

        Dim nextId As Integer
        Dim nextSerial As Integer

        Using connection = DatabaseFactory.CreateConnection()
            connection.Open()
            Using transaction = connection.BeginTransaction()
                ' Id and serial are read on their own connections while this transaction holds the
                ' lock that every new voucher of the branch takes, so two saves never share them.
                SequenceNumberHelper.LockSequence(connection, transaction, "Vouchers:" & currentUser.EnterpriseId & ":" & currentUser.BranchId)
                nextId = GetNextId(currentUser)
                nextSerial = GetNextSerial(currentUser)

                ' Besides the bound values, the insert fixes several columns: SrNo 1, OB, CB and
                ' StaffShiftId 0, confirmation status and user 0 with NULL time and remarks, not
                ' deleted, not restricted, and DrAccountCategory 'Employee', the same value Update
                ' writes.
                Using command As New SqlCommand("INSERT INTO Vouchers (EnterpriseId, BranchId, Id, SerialId, [Date], StaffShiftId, PayrollMonth, VoucherType, SrNo, BasicSalary, FuelAllowance, MobileAllowance, Bonus, AccountAdjusted, Amount, OB, CB, DrAccountId, CrAccountId, InstrumentNo, ChequeDate, ChequeStatus, ChequeStatusDate, Remarks, ConfirmationStatus, ConfirmationByLoginId, ConfirmationTime, ConfirmationRemarks, LoginId, EntryTime, ModifiedBy, ModifiedTime, Deleted, DeletedBy, DeletedTime, DeletedReason, Restricted, DrAccountCategory, CrAccountCategory) VALUES (@EnterpriseId, @BranchId, @Id, @SerialId, @Date, 0, @PayrollMonth, @VoucherType, 1, @BasicSalary, @FuelAllowance, @MobileAllowance, @Bonus, @AccountAdjusted, @Amount, 0, 0, @DrAccountId, @CrAccountId, @InstrumentNo, @ChequeDate, @ChequeStatus, @ChequeStatusDate, @Remarks, 0, 0, NULL, NULL, @LoginId, @EntryTime, @ModifiedBy, @ModifiedTime, 0, 0, NULL, NULL, 0, 'Employee', @CrAccountCategory)", connection, transaction)
                    FillCommand(command, currentUser, record, nextId, nextSerial, True)
                    command.ExecuteNonQuery()
                End Using
                ' The commit comes only after the insert has run. If anything throws first,
                ' leaving the Using block disposes the uncommitted transaction, which rolls it
                ' back.
                transaction.Commit()
            End Using
        End Using

        Return nextId
    End Function

    ''' <summary>
    ''' Loads one full payroll voucher for viewing or editing. It returns Nothing when the Id is
    ''' absent, deleted or of another voucher type, or, for non-admins, when another login created
    ''' it. Left joins keep the voucher even when its employee, paying account or logins are gone,
    ''' and those names then fall back to empty strings. PaidFromCategoryKey and PaidFromAccountId
    ''' come back as saved, so passing the record to Save again rewrites the same paying account.
    ''' </summary>
    Public Function GetPayrollById(ByVal currentUser As UserIdentity, ByVal voucherId As Integer, ByVal isAdmin As Boolean) As EmployeePayrollRecord
        Dim sql As String = "SELECT TOP 1 v.Id, v.SerialId, v.[Date], v.PayrollMonth, v.DrAccountId, ISNULL(a.Name, '') AS EmployeeName, ISNULL(v.CrAccountCategory, '') AS PaidFromCategoryKey, ISNULL(v.CrAccountId, 0) AS PaidFromAccountId, CASE WHEN ISNULL(v.CrAccountCategory, '') = 'BankAccounts' THEN ISNULL(ba.Name, '') ELSE ISNULL(ca.Name, '') END AS PaidFromName, ISNULL(v.BasicSalary, 0) AS BasicSalary, ISNULL(v.FuelAllowance, 0) AS FuelAllowance, ISNULL(v.MobileAllowance, 0) AS MobileAllowance, ISNULL(v.Bonus, 0) AS Bonus, ISNULL(v.AccountAdjusted, 0) AS Deductions, ISNULL(v.Amount, 0) AS NetAmount, ISNULL(v.InstrumentNo, '') AS InstrumentNo, v.ChequeDate, ISNULL(v.ChequeStatus, 0) AS ChequeStatus, v.ChequeStatusDate, ISNULL(v.Remarks, '') AS Remarks, ISNULL(createdLogin.LoginName, '') AS CreatedByName, v.EntryTime, ISNULL(modifiedLogin.LoginName, '') AS ModifiedByName, v.ModifiedTime FROM Vouchers v LEFT JOIN Accounts a ON a.EnterpriseId = v.EnterpriseId AND a.BranchId = v.BranchId AND a.Id = v.DrAccountId LEFT JOIN Accounts ca ON ca.EnterpriseId = v.EnterpriseId AND ca.BranchId = v.BranchId AND ca.Id = v.CrAccountId AND ca.Category = 8 LEFT JOIN BankAccounts ba ON ba.EnterpriseId = v.EnterpriseId AND ba.BranchId = v.BranchId AND ba.Id = v.CrAccountId LEFT JOIN Logins createdLogin ON createdLogin.EnterpriseId = v.EnterpriseId AND createdLogin.BranchId = v.BranchId AND createdLogin.LoginId = v.LoginId LEFT JOIN Logins modifiedLogin ON modifiedLogin.EnterpriseId = v.EnterpriseId AND modifiedLogin.BranchId = v.BranchId AND modifiedLogin.LoginId = v.ModifiedBy WHERE v.EnterpriseId = @EnterpriseId AND v.BranchId = @BranchId AND v.Id = @Id AND v.VoucherType = @VoucherType AND ISNULL(v.Deleted, 0) = 0"
        ' The ownership clause is appended only for non-admins, and the matching @LoginId
        ' parameter is added below under the same condition. A clause without its parameter makes
        ' the command fail.
        If Not isAdmin Then
            sql &= " AND v.LoginId = @LoginId"
        End If

        Using connection = DatabaseFactory.CreateConnection()
            Using command As New SqlCommand(sql, connection)
                command.Parameters.AddWithValue("@EnterpriseId", currentUser.EnterpriseId)
                command.Parameters.AddWithValue("@BranchId", currentUser.BranchId)
                command.Parameters.AddWithValue("@Id", voucherId)
                command.Parameters.AddWithValue("@VoucherType", PayrollVoucherType)
                If Not isAdmin Then
                    command.Parameters.AddWithValue("@LoginId", currentUser.UserId)
                End If

                connection.Open()
                Using reader = command.ExecuteReader()
                    If Not reader.Read() Then
                        Return Nothing
                    End If

                    Dim record As New EmployeePayrollRecord()
                    record.VoucherId = Convert.ToInt32(reader("Id"))
                    record.SerialId = Convert.ToInt32(reader("SerialId"))
                    record.PayrollDate = Convert.ToDateTime(reader("Date"))
                    record.PayrollMonth = Convert.ToDateTime(reader("PayrollMonth"))
                    record.EmployeeId = Convert.ToInt32(reader("DrAccountId"))
                    record.EmployeeName = Convert.ToString(reader("EmployeeName"))
                    record.PaidFromCategoryKey = Convert.ToString(reader("PaidFromCategoryKey"))
                    record.PaidFromAccountId = Convert.ToInt32(reader("PaidFromAccountId"))
                    record.PaidFromName = Convert.ToString(reader("PaidFromName"))
                    record.BasicSalary = Convert.ToDecimal(reader("BasicSalary"))
                    record.FuelAllowance = Convert.ToDecimal(reader("FuelAllowance"))
                    record.MobileAllowance = Convert.ToDecimal(reader("MobileAllowance"))
                    record.Bonus = Convert.ToDecimal(reader("Bonus"))
                    record.Deductions = Convert.ToDecimal(reader("Deductions"))
                    record.NetAmount = Convert.ToDecimal(reader("NetAmount"))
                    record.InstrumentNo = Convert.ToString(reader("InstrumentNo"))
                    ' The cheque and audit dates are nullable in the record, so DBNull maps to
                    ' Nothing instead of being converted.
                    record.ChequeDate = If(reader("ChequeDate") IsNot DBNull.Value, CType(Convert.ToDateTime(reader("ChequeDate")), Date?), Nothing)
                    record.ChequeStatus = Convert.ToInt32(reader("ChequeStatus"))
                    record.ChequeStatusDate = If(reader("ChequeStatusDate") IsNot DBNull.Value, CType(Convert.ToDateTime(reader("ChequeStatusDate")), Date?), Nothing)
                    record.Remarks = Convert.ToString(reader("Remarks"))
                    record.CreatedByName = Convert.ToString(reader("CreatedByName"))
                    record.CreatedOn = If(reader("EntryTime") IsNot DBNull.Value, CType(Convert.ToDateTime(reader("EntryTime")), DateTime?), Nothing)
                    record.ModifiedByName = Convert.ToString(reader("ModifiedByName"))
                    record.ModifiedOn = If(reader("ModifiedTime") IsNot DBNull.Value, CType(Convert.ToDateTime(reader("ModifiedTime")), DateTime?), Nothing)
                    Return record
                End Using
            End Using
        End Using
    End Function

    ''' <summary>
    ''' Lists live payroll vouchers of the branch, newest date first and then by serial descending,
    ''' with non-admins limited to their own entries. Each optional filter appends its SQL clause
    ''' and adds its parameter in the same step, so the text and the parameter set always match.
    ''' With no dates and a Nothing or blank keyword, no extra filter applies and every visible
    ''' entry is returned.
    ''' </summary>
    Public Function GetPayrollHistory(ByVal currentUser As UserIdentity, ByVal isAdmin As Boolean, ByVal fromDate As Date?, ByVal toDate As Date?, ByVal keyword As String) As List(Of EmployeePayrollRecord)
        Dim sql As String = "SELECT v.Id, v.SerialId, v.[Date], v.PayrollMonth, v.DrAccountId, ISNULL(a.Name, '') AS EmployeeName, CASE WHEN ISNULL(v.CrAccountCategory, '') = 'BankAccounts' THEN ISNULL(ba.Name, '') ELSE ISNULL(ca.Name, '') END AS PaidFromName, ISNULL(v.BasicSalary, 0) AS BasicSalary, ISNULL(v.FuelAllowance, 0) AS FuelAllowance, ISNULL(v.MobileAllowance, 0) AS MobileAllowance, ISNULL(v.Bonus, 0) AS Bonus, ISNULL(v.AccountAdjusted, 0) AS Deductions, ISNULL(v.Amount, 0) AS NetAmount, ISNULL(v.Remarks, '') AS Remarks, ISNULL(l.LoginName, '') AS CreatedByName FROM Vouchers v LEFT JOIN Accounts a ON a.EnterpriseId = v.EnterpriseId AND a.BranchId = v.BranchId AND a.Id = v.DrAccountId LEFT JOIN Accounts ca ON ca.EnterpriseId = v.EnterpriseId AND ca.BranchId = v.BranchId AND ca.Id = v.CrAccountId AND ca.Category = 8 LEFT JOIN BankAccounts ba ON ba.EnterpriseId = v.EnterpriseId AND ba.BranchId = v.BranchId AND ba.Id = v.CrAccountId LEFT JOIN Logins l ON l.EnterpriseId = v.EnterpriseId AND l.BranchId = v.BranchId AND l.LoginId = v.LoginId WHERE v.EnterpriseId = @EnterpriseId AND v.BranchId = @BranchId AND v.VoucherType = @VoucherType AND ISNULL(v.Deleted, 0) = 0"
        ' Trimming means a keyword made only of spaces counts as empty and adds no search clause.
        Dim searchKeyword As String = If(keyword, String.Empty).Trim()
        Dim records As New List(Of EmployeePayrollRecord)()

        Using connection = DatabaseFactory.CreateConnection()
            ' The command starts with empty text because the SQL is still being extended below.
            ' CommandText is set only once all clauses are in place.
            Using command As New SqlCommand(String.Empty, connection)
                command.Parameters.AddWithValue("@EnterpriseId", currentUser.EnterpriseId)
                command.Parameters.AddWithValue("@BranchId", currentUser.BranchId)
                command.Parameters.AddWithValue("@VoucherType", PayrollVoucherType)

                If Not isAdmin Then
                    sql &= " AND v.LoginId = @LoginId"
                    command.Parameters.AddWithValue("@LoginId", currentUser.UserId)
                End If

                If fromDate.HasValue Then
                    sql &= " AND v.[Date] >= @FromDate"
                    ' Taking .Date drops any time part, so the whole start day is included.
                    command.Parameters.AddWithValue("@FromDate", fromDate.Value.Date)
                End If

                ' The end bound is exclusive at midnight of the following day, which keeps the
                ' whole end day. A toDate of the 10th at 15:30 becomes the 11th at 00:00, so
                ' entries stamped at any time on the 10th are included.
                If toDate.HasValue Then
                    sql &= " AND v.[Date] < @ToDate"
                    command.Parameters.AddWithValue("@ToDate", toDate.Value.Date.AddDays(1))
                End If

                ' The keyword is wrapped in % so it matches anywhere in the serial number read as
                ' text, the employee name or the remarks. Characters such as % and _ typed into
                ' the keyword keep their LIKE meaning.
                If searchKeyword.Length > 0 Then
                    sql &= " AND (CAST(v.SerialId AS nvarchar(20)) LIKE @Search OR ISNULL(a.Name, '') LIKE @Search OR ISNULL(v.Remarks, '') LIKE @Search)"
                    command.Parameters.AddWithValue("@Search", "%" & searchKeyword & "%")
                End If

                sql &= " ORDER BY v.[Date] DESC, v.SerialId DESC"
                command.CommandText = sql

                connection.Open()
                Using reader = command.ExecuteReader()
                    Do While reader.Read()
                        records.Add(New EmployeePayrollRecord() With {
                            .VoucherId = Convert.ToInt32(reader("Id")),
                            .SerialId = Convert.ToInt32(reader("SerialId")),
                            .PayrollDate = Convert.ToDateTime(reader("Date")),
                            .PayrollMonth = Convert.ToDateTime(reader("PayrollMonth")),
                            .EmployeeId = Convert.ToInt32(reader("DrAccountId")),
                            .EmployeeName = Convert.ToString(reader("EmployeeName")),
                            .PaidFromName = Convert.ToString(reader("PaidFromName")),
                            .BasicSalary = Convert.ToDecimal(reader("BasicSalary")),
                            .FuelAllowance = Convert.ToDecimal(reader("FuelAllowance")),
                            .MobileAllowance = Convert.ToDecimal(reader("MobileAllowance")),
                            .Bonus = Convert.ToDecimal(reader("Bonus")),
                            .Deductions = Convert.ToDecimal(reader("Deductions")),
                            .NetAmount = Convert.ToDecimal(reader("NetAmount")),
                            .Remarks = Convert.ToString(reader("Remarks")),
                            .CreatedByName = Convert.ToString(reader("CreatedByName"))
                        })
                    Loop
                End Using
            End Using
        End Using

        Return records
    End Function

    ''' <summary>
    ''' Soft delete: the row stays in place, flagged with who deleted it, when and why, and the
    ''' modified stamp is refreshed. Because the WHERE clause requires the row to be live, a second
    ''' call on the same voucher changes nothing. An unknown Id also changes nothing and raises no
    ''' error.
    ''' </summary>
    Public Sub Delete(ByVal currentUser As UserIdentity, ByVal voucherId As Integer, ByVal reason As String)
        Using connection = DatabaseFactory.CreateConnection()
            Using command As New SqlCommand("UPDATE Vouchers SET Deleted = 1, DeletedBy = @DeletedBy, DeletedTime = @DeletedTime, DeletedReason = @DeletedReason, ModifiedBy = @ModifiedBy, ModifiedTime = @ModifiedTime WHERE EnterpriseId = @EnterpriseId AND BranchId = @BranchId AND Id = @Id AND VoucherType = @VoucherType AND ISNULL(Deleted, 0) = 0", connection)
                command.Parameters.AddWithValue("@EnterpriseId", currentUser.EnterpriseId)
                command.Parameters.AddWithValue("@BranchId", currentUser.BranchId)
                command.Parameters.AddWithValue("@Id", voucherId)
                command.Parameters.AddWithValue("@VoucherType", PayrollVoucherType)
                command.Parameters.AddWithValue("@DeletedBy", currentUser.UserId)
                command.Parameters.AddWithValue("@DeletedTime", Date.Now)
                command.Parameters.AddWithValue("@DeletedReason", reason)
                command.Parameters.AddWithValue("@ModifiedBy", currentUser.UserId)
                command.Parameters.AddWithValue("@ModifiedTime", Date.Now)

                connection.Open()
                command.ExecuteNonQuery()
            End Using
        End Using
    End Sub

    ''' <summary>
    ''' Ids run across every voucher type of the branch, not just payroll, so a payroll insert takes
    ''' the number after the branch's highest voucher Id. With Ids up to 57 in use it returns 58,
    ''' and with no vouchers ISNULL gives 0 + 1 = 1. Deleted rows still count toward the maximum.
    ''' </summary>
    Private Function GetNextId(ByVal currentUser As UserIdentity) As Integer
        Using connection = DatabaseFactory.CreateConnection()
            Using command As New SqlCommand("SELECT ISNULL(MAX(Id), 0) + 1 FROM Vouchers WHERE EnterpriseId = @EnterpriseId AND BranchId = @BranchId", connection)
                command.Parameters.AddWithValue("@EnterpriseId", currentUser.EnterpriseId)
                command.Parameters.AddWithValue("@BranchId", currentUser.BranchId)
                connection.Open()
                Return Convert.ToInt32(command.ExecuteScalar())
            End Using
        End Using
    End Function

    ''' <summary>
    ''' Serials, unlike Ids, are counted per voucher type. The helper receives the sorted distinct
    ''' serials of payroll vouchers, deleted ones included, together with a start value of 1.
    ''' </summary>
    Private Function GetNextSerial(ByVal currentUser As UserIdentity) As Integer
        Using connection = DatabaseFactory.CreateConnection()
            Return SequenceNumberHelper.GetNextMissingInteger(connection, "SELECT DISTINCT SerialId FROM Vouchers WHERE EnterpriseId = @EnterpriseId AND BranchId = @BranchId AND VoucherType = @VoucherType ORDER BY SerialId", Sub(command)
                command.Parameters.AddWithValue("@EnterpriseId", currentUser.EnterpriseId)
                command.Parameters.AddWithValue("@BranchId", currentUser.BranchId)
                command.Parameters.AddWithValue("@VoucherType", PayrollVoucherType)
            End Sub, 1)
        End Using
    End Function

    ''' <summary>
    ''' Rewrites the editable fields of a live payroll voucher in place. SerialId, LoginId and
    ''' EntryTime are not in the SET list, so the serial and the creator stay as first saved. A
    ''' voucher that is deleted, of another type or absent matches no row, and nothing changes
    ''' without an error.
    ''' </summary>
    Private Sub Update(ByVal currentUser As UserIdentity, ByVal record As EmployeePayrollRecord)
        Using connection = DatabaseFactory.CreateConnection()
            Using command As New SqlCommand("UPDATE Vouchers SET [Date] = @Date, PayrollMonth = @PayrollMonth, BasicSalary = @BasicSalary, FuelAllowance = @FuelAllowance, MobileAllowance = @MobileAllowance, Bonus = @Bonus, AccountAdjusted = @AccountAdjusted, Amount = @Amount, DrAccountId = @DrAccountId, CrAccountId = @CrAccountId, InstrumentNo = @InstrumentNo, ChequeDate = @ChequeDate, ChequeStatus = @ChequeStatus, ChequeStatusDate = @ChequeStatusDate, Remarks = @Remarks, ModifiedBy = @ModifiedBy, ModifiedTime = @ModifiedTime, DrAccountCategory = 'Employee', CrAccountCategory = @CrAccountCategory WHERE EnterpriseId = @EnterpriseId AND BranchId = @BranchId AND Id = @Id AND VoucherType = @VoucherType AND ISNULL(Deleted, 0) = 0", connection)
                FillCommand(command, currentUser, record, record.VoucherId, record.SerialId, False)
                connection.Open()
                command.ExecuteNonQuery()
            End Using
        End Using
    End Sub

    ''' <summary>
    ''' Binds the values shared by the insert and update statements, so both store a record the same
    ''' way. The isInsert flag adds the columns written only once, at creation. Because serialId is
    ''' bound only then, the serial value that Update passes is not used.
    ''' </summary>
    Private Sub FillCommand(ByVal command As SqlCommand, ByVal currentUser As UserIdentity, ByVal record As EmployeePayrollRecord, ByVal voucherId As Integer, ByVal serialId As Integer, ByVal isInsert As Boolean)
        ' The month is stored as its first day at midnight, the form PayrollExists compares
        ' against. A month value of the 17th of March at 14:00 is saved as the 1st of March at
        ' 00:00.
        Dim payrollMonth As New Date(record.PayrollMonth.Year, record.PayrollMonth.Month, 1)

        command.Parameters.AddWithValue("@EnterpriseId", currentUser.EnterpriseId)
        command.Parameters.AddWithValue("@BranchId", currentUser.BranchId)
        command.Parameters.AddWithValue("@Id", voucherId)
        If isInsert Then
            command.Parameters.AddWithValue("@SerialId", serialId)
            command.Parameters.AddWithValue("@LoginId", currentUser.UserId)
            command.Parameters.AddWithValue("@EntryTime", Date.Now)
        End If
        ' PayrollDate is stored as given, time included, and the history date filters compare
        ' against this column.
        command.Parameters.AddWithValue("@Date", record.PayrollDate)
        command.Parameters.AddWithValue("@PayrollMonth", payrollMonth)
        command.Parameters.AddWithValue("@VoucherType", PayrollVoucherType)
        command.Parameters.AddWithValue("@BasicSalary", record.BasicSalary)
        command.Parameters.AddWithValue("@FuelAllowance", record.FuelAllowance)
        command.Parameters.AddWithValue("@MobileAllowance", record.MobileAllowance)
        command.Parameters.AddWithValue("@Bonus", record.Bonus)
        command.Parameters.AddWithValue("@AccountAdjusted", record.Deductions)
        ' NetAmount is written as supplied, and nothing here recomputes it from the salary parts.
        ' Deductions are stored in the AccountAdjusted column, which the reads alias back to
        ' Deductions.
        command.Parameters.AddWithValue("@Amount", record.NetAmount)
        command.Parameters.AddWithValue("@DrAccountId", record.EmployeeId)
        command.Parameters.AddWithValue("@CrAccountId", record.PaidFromAccountId)
        ' Blank or whitespace-only text is stored as NULL, and other text is trimmed first.
        ' GetPayrollById reads NULL back as an empty string, so a value of '  ' comes back as ''.
        ' Remarks follow the same rule below.
        command.Parameters.AddWithValue("@InstrumentNo", If(Not String.IsNullOrWhiteSpace(record.InstrumentNo), CType(record.InstrumentNo.Trim(), Object), DBNull.Value))
        command.Parameters.AddWithValue("@ChequeDate", If(record.ChequeDate.HasValue, CType(record.ChequeDate.Value, Object), DBNull.Value))
        command.Parameters.AddWithValue("@ChequeStatus", record.ChequeStatus)
        command.Parameters.AddWithValue("@ChequeStatusDate", If(record.ChequeStatusDate.HasValue, CType(record.ChequeStatusDate.Value, Object), DBNull.Value))
        command.Parameters.AddWithValue("@Remarks", If(Not String.IsNullOrWhiteSpace(record.Remarks), CType(record.Remarks.Trim(), Object), DBNull.Value))
        command.Parameters.AddWithValue("@ModifiedBy", currentUser.UserId)
        command.Parameters.AddWithValue("@ModifiedTime", Date.Now)
        ' This key selects which table supplies PaidFromName when reading. Only the exact value
        ' 'BankAccounts' reads from BankAccounts; any other value reads Accounts of category 8 (cash).
        command.Parameters.AddWithValue("@CrAccountCategory", record.PaidFromCategoryKey)
    End Sub

End Class
