' Brings the database schema up to the shape this code expects. It creates the master-data tables
' for expenses, cash, P&L, bank, fixed assets and miscellaneous categories, and adds the newer
' Expenses and Vouchers columns. Each statement first checks whether its table or column exists,
' so rerunning it skips work that is already done. The statements run one by one on a single
' connection in array order.
Imports System.Data.SqlClient

Public Class MasterDataBootstrapService
    Public Sub EnsureTables()
        ' Order matters: dbo.Expenses must be created before the statement that adds
        ' ExpenseCategoryId to it. The Vouchers statements only add columns, so that table must
        ' already exist. The new column gets DEFAULT(0), which fills existing rows and satisfies
        ' NOT NULL.
        Dim commands() As String = {
            "IF OBJECT_ID('dbo.Expenses','U') IS NULL BEGIN CREATE TABLE dbo.Expenses (EnterpriseId int NOT NULL, BranchId int NOT NULL, Id int NOT NULL, Name nvarchar(200) NOT NULL, Deleted bit NOT NULL CONSTRAINT DF_Expenses_Deleted DEFAULT(0), CONSTRAINT PK_Expenses PRIMARY KEY (EnterpriseId, BranchId, Id)); END",
            "IF COL_LENGTH('dbo.Expenses', 'ExpenseCategoryId') IS NULL BEGIN ALTER TABLE dbo.Expenses ADD ExpenseCategoryId int NOT NULL CONSTRAINT DF_Expenses_ExpenseCategoryId DEFAULT(0); END",
            "IF OBJECT_ID('dbo.CashAccounts','U') IS NULL BEGIN CREATE TABLE dbo.CashAccounts (EnterpriseId int NOT NULL, BranchId int NOT NULL, Id int NOT NULL, Name nvarchar(200) NOT NULL, Deleted bit NOT NULL CONSTRAINT DF_CashAccounts_Deleted DEFAULT(0), CONSTRAINT PK_CashAccounts PRIMARY KEY (EnterpriseId, BranchId, Id)); END",
            "IF OBJECT_ID('dbo.PLAccounts','U') IS NULL BEGIN CREATE TABLE dbo.PLAccounts (EnterpriseId int NOT NULL, BranchId int NOT NULL, Id int NOT NULL, Name nvarchar(200) NOT NULL, Deleted bit NOT NULL CONSTRAINT DF_PLAccounts_Deleted DEFAULT(0), CONSTRAINT PK_PLAccounts PRIMARY KEY (EnterpriseId, BranchId, Id)); END",
            "IF OBJECT_ID('dbo.BankAccounts','U') IS NULL BEGIN CREATE TABLE dbo.BankAccounts (EnterpriseId int NOT NULL, BranchId int NOT NULL, Id int NOT NULL, Name nvarchar(200) NOT NULL, Deleted bit NOT NULL CONSTRAINT DF_BankAccounts_Deleted DEFAULT(0), CONSTRAINT PK_BankAccounts PRIMARY KEY (EnterpriseId, BranchId, Id)); END",
            "IF OBJECT_ID('dbo.FixedAssets','U') IS NULL BEGIN CREATE TABLE dbo.FixedAssets (EnterpriseId int NOT NULL, BranchId int NOT NULL, Id int NOT NULL, Name nvarchar(200) NOT NULL, Deleted bit NOT NULL CONSTRAINT DF_FixedAssets_Deleted DEFAULT(0), CONSTRAINT PK_FixedAssets PRIMARY KEY (EnterpriseId, BranchId, Id)); END",
            "IF OBJECT_ID('dbo.MiscellaneousCategories','U') IS NULL BEGIN CREATE TABLE dbo.MiscellaneousCategories (EnterpriseId int NOT NULL, BranchId int NOT NULL, Id int NOT NULL, Name nvarchar(200) NOT NULL, Deleted bit NOT NULL CONSTRAINT DF_MiscellaneousCategories_Deleted DEFAULT(0), CONSTRAINT PK_MiscellaneousCategories PRIMARY KEY (EnterpriseId, BranchId, Id)); END",
            "IF COL_LENGTH('dbo.Vouchers', 'DrAccountCategory') IS NULL BEGIN ALTER TABLE dbo.Vouchers ADD DrAccountCategory nvarchar(100) NULL; END",
            "IF COL_LENGTH('dbo.Vouchers', 'CrAccountCategory') IS NULL BEGIN ALTER TABLE dbo.Vouchers ADD CrAccountCategory nvarchar(100) NULL; END"
        }

        ' No transaction wraps the batch. If a statement throws, the ones before it stay applied
        ' and the rest are not run.
        Using connection As SqlConnection = DatabaseFactory.CreateConnection()
            connection.Open()
            For Each sql As String In commands
                Using command As New SqlCommand(sql, connection)
                    command.ExecuteNonQuery()
                End Using
            Next
        End Using
    End Sub
End Class
