-- Schema.sql: database schema of the retail back office (SQL Server, T-SQL), run once on an empty database.
-- Tables the program creates or alters itself at run time (MasterDataBootstrapService.EnsureTables:
-- Expenses, CashAccounts, PLAccounts, BankAccounts, FixedAssets, MiscellaneousCategories, Vouchers.DrAccountCategory/CrAccountCategory;
-- FixedAssetRegisterRepository.EnsureSchema) are left to it. Permissions, roles and menu rows are seeded by SecurityBootstrapService.
CREATE TABLE dbo.Enterprises (
    Id INT NOT NULL, Name NVARCHAR(200) NULL, City NVARCHAR(100) NULL, Address NVARCHAR(500) NULL, PhoneNo NVARCHAR(100) NULL,
    EmailAddress NVARCHAR(200) NULL, OwnerName NVARCHAR(200) NULL, OwnerContactNo NVARCHAR(100) NULL,
    Deleted BIT NOT NULL CONSTRAINT DF_Enterprises_Deleted DEFAULT (0),
    WhatsAppApiEnabled BIT NULL, WhatsAppApiVersion NVARCHAR(20) NULL, WhatsAppPhoneNumberId NVARCHAR(100) NULL,
    WhatsAppAccessToken NVARCHAR(1000) NULL, WhatsAppDefaultCountryCode NVARCHAR(10) NULL,
    EmailApiEnabled BIT NULL, EmailSmtpHost NVARCHAR(200) NULL, EmailSmtpPort INT NULL, EmailUseSsl BIT NULL,
    EmailSenderName NVARCHAR(200) NULL, EmailSenderAddress NVARCHAR(200) NULL, EmailUserName NVARCHAR(200) NULL, EmailPassword NVARCHAR(200) NULL,
    SmsApiEnabled BIT NULL, SmsApiUrl NVARCHAR(500) NULL, SmsApiToken NVARCHAR(1000) NULL, SmsSenderId NVARCHAR(100) NULL, SmsDefaultCountryCode NVARCHAR(10) NULL,
    AiHelpVisible BIT NULL, AiHelpEnabled BIT NULL, AiHelpModel NVARCHAR(100) NULL, AiHelpApiKey NVARCHAR(500) NULL, AiHelpInstructions NVARCHAR(MAX) NULL,
    CONSTRAINT PK_Enterprises PRIMARY KEY (Id)
);
GO
CREATE TABLE dbo.AppBranches (
    EnterpriseId INT NOT NULL, BranchId INT NOT NULL, BranchName NVARCHAR(200) NULL,
    Deleted BIT NOT NULL CONSTRAINT DF_AppBranches_Deleted DEFAULT (0),
    LoginId INT NULL, EntryTime DATETIME NULL, ModifiedBy INT NULL, ModifiedTime DATETIME NULL,
    CONSTRAINT PK_AppBranches PRIMARY KEY (EnterpriseId, BranchId)
);
GO
CREATE TABLE dbo.Vitals (
    EnterpriseId INT NOT NULL, BranchId INT NOT NULL, GSTPercentage DECIMAL(18,2) NULL, CustomerProfileCase INT NULL,
    SalesInvoiceTerms1 NVARCHAR(500) NULL, SalesInvoiceTerms2 NVARCHAR(500) NULL, UpdateSalePricesOnNewPurchaseInvoice BIT NULL,
    OurSalePriceTitle NVARCHAR(100) NULL, Deleted BIT NOT NULL CONSTRAINT DF_Vitals_Deleted DEFAULT (0),
    LogoUrl NVARCHAR(500) NULL, ContactNumber NVARCHAR(100) NULL, EmailAddress NVARCHAR(200) NULL, Address NVARCHAR(500) NULL,
    SalesReturnDaysLimit INT NULL, InvoiceDeleteDaysLimit INT NULL, BackEntryDaysLimit INT NULL,
    IncludeGstOnSalesReturnAmount BIT NULL, ShowBatchOnSalesInvoice BIT NULL, ShowExpiryOnSalesInvoice BIT NULL, RestrictSalesToAvailableQty BIT NULL,
    CONSTRAINT PK_Vitals PRIMARY KEY (EnterpriseId, BranchId)
);
GO
CREATE TABLE dbo.LoginStatusList (
    Id INT NOT NULL, Name NVARCHAR(50) NOT NULL, Deleted BIT NOT NULL CONSTRAINT DF_LoginStatusList_Deleted DEFAULT (0),
    CONSTRAINT PK_LoginStatusList PRIMARY KEY (Id)
);
GO
CREATE TABLE dbo.Logins (
    EnterpriseId INT NOT NULL, BranchId INT NOT NULL, LoginId INT NOT NULL, LoginName NVARCHAR(100) NOT NULL, [Password] NVARCHAR(200) NULL,
    LoginCategory INT NULL, AccountId INT NULL, EntryBackDaysLimit INT NULL, OTPVerification BIT NULL, [Status] INT NULL,
    MaxSalesDiscountPercent DECIMAL(18,2) NULL, AllowBonusItems BIT NULL, EntryTime DATETIME NULL, ModifiedTime DATETIME NULL,
    Deleted BIT NOT NULL CONSTRAINT DF_Logins_Deleted DEFAULT (0),
    CONSTRAINT PK_Logins PRIMARY KEY (LoginId)
);
GO
CREATE TABLE dbo.AppUsers (
    UserId INT IDENTITY(1,1) NOT NULL, UserName NVARCHAR(100) NOT NULL, DisplayName NVARCHAR(200) NULL,
    PasswordHash VARBINARY(MAX) NULL, PasswordSalt VARBINARY(MAX) NULL,
    IsActive BIT NOT NULL CONSTRAINT DF_AppUsers_IsActive DEFAULT (1),
    CreatedOn DATETIME NOT NULL CONSTRAINT DF_AppUsers_CreatedOn DEFAULT (GETDATE()), LastLoginOn DATETIME NULL,
    CONSTRAINT PK_AppUsers PRIMARY KEY (UserId)
);
GO
CREATE TABLE dbo.AppRoles (
    RoleId INT IDENTITY(1,1) NOT NULL, RoleName NVARCHAR(100) NOT NULL,
    IsActive BIT NOT NULL CONSTRAINT DF_AppRoles_IsActive DEFAULT (1),
    CONSTRAINT PK_AppRoles PRIMARY KEY (RoleId)
);
GO
CREATE TABLE dbo.AppPermissions (
    PermissionId INT IDENTITY(1,1) NOT NULL, PermissionKey NVARCHAR(100) NOT NULL, PermissionName NVARCHAR(200) NULL,
    CONSTRAINT PK_AppPermissions PRIMARY KEY (PermissionId)
);
GO
CREATE UNIQUE INDEX UX_AppPermissions_PermissionKey ON dbo.AppPermissions (PermissionKey);
GO
CREATE TABLE dbo.AppRolePermissions (
    RoleId INT NOT NULL, PermissionId INT NOT NULL,
    CONSTRAINT PK_AppRolePermissions PRIMARY KEY (RoleId, PermissionId)
);
GO
CREATE TABLE dbo.AppUserRoles (
    UserId INT NOT NULL, RoleId INT NOT NULL,
    CONSTRAINT PK_AppUserRoles PRIMARY KEY (UserId, RoleId)
);
GO
CREATE TABLE dbo.AppUserBranchRoles (
    EnterpriseId INT NOT NULL, UserId INT NOT NULL, BranchId INT NOT NULL, RoleId INT NOT NULL,
    EntryTime DATETIME NULL, ModifiedTime DATETIME NULL,
    CONSTRAINT PK_AppUserBranchRoles PRIMARY KEY (EnterpriseId, UserId, BranchId)
);
GO
CREATE TABLE dbo.AppMenuConfigurations (
    MenuKey NVARCHAR(100) NOT NULL, MenuTitle NVARCHAR(200) NULL, MenuUrl NVARCHAR(500) NULL, PermissionKey NVARCHAR(100) NULL,
    IsEnabled BIT NOT NULL CONSTRAINT DF_AppMenuConfigurations_IsEnabled DEFAULT (1),
    SortOrder INT NOT NULL CONSTRAINT DF_AppMenuConfigurations_SortOrder DEFAULT (0),
    CONSTRAINT PK_AppMenuConfigurations PRIMARY KEY (MenuKey)
);
GO
CREATE TABLE dbo.AppSystemSettings (
    SettingKey NVARCHAR(100) NOT NULL, SettingValue NVARCHAR(1000) NULL, ModifiedTime DATETIME NULL,
    CONSTRAINT PK_AppSystemSettings PRIMARY KEY (SettingKey)
);
GO
CREATE TABLE dbo.AuditLogs (
    AuditId INT IDENTITY(1,1) NOT NULL, EnterpriseId INT NULL, BranchId INT NULL, LoginId INT NULL, LoginName NVARCHAR(100) NULL,
    ActionType NVARCHAR(100) NULL, ModuleName NVARCHAR(100) NULL, EntityType NVARCHAR(100) NULL, EntityId NVARCHAR(100) NULL,
    Summary NVARCHAR(1000) NULL, Detail NVARCHAR(MAX) NULL, IpAddress NVARCHAR(100) NULL,
    EntryTime DATETIME NOT NULL CONSTRAINT DF_AuditLogs_EntryTime DEFAULT (GETDATE()),
    CONSTRAINT PK_AuditLogs PRIMARY KEY (AuditId)
);
GO
CREATE TABLE dbo.SystemErrorLogs (
    ErrorLogId INT IDENTITY(1,1) NOT NULL, ReferenceCode NVARCHAR(50) NULL, EnterpriseId INT NULL, BranchId INT NULL, LoginId INT NULL,
    LoginName NVARCHAR(100) NULL, RequestUrl NVARCHAR(2000) NULL, HttpMethod NVARCHAR(20) NULL, ErrorMessage NVARCHAR(MAX) NULL,
    InnerErrorMessage NVARCHAR(MAX) NULL, StackTrace NVARCHAR(MAX) NULL, SourcePage NVARCHAR(500) NULL, SourceIp NVARCHAR(100) NULL,
    UserAgent NVARCHAR(1000) NULL, CreatedOn DATETIME NOT NULL CONSTRAINT DF_SystemErrorLogs_CreatedOn DEFAULT (GETDATE()),
    CONSTRAINT PK_SystemErrorLogs PRIMARY KEY (ErrorLogId)
);
GO
CREATE TABLE dbo.TxnDraftHeader (
    DraftId NVARCHAR(50) NOT NULL, TxnType NVARCHAR(50) NULL, UserId INT NULL, [Status] NVARCHAR(20) NULL, ContextJson NVARCHAR(MAX) NULL,
    CreatedOn DATETIME NOT NULL CONSTRAINT DF_TxnDraftHeader_CreatedOn DEFAULT (GETDATE()), UpdatedOn DATETIME NULL,
    CONSTRAINT PK_TxnDraftHeader PRIMARY KEY (DraftId)
);
GO
CREATE TABLE dbo.TxnDraftItem (
    Id INT IDENTITY(1,1) NOT NULL, DraftId NVARCHAR(50) NOT NULL, ItemId INT NULL, Qty DECIMAL(18,4) NULL, Rate DECIMAL(18,2) NULL,
    Amount DECIMAL(18,2) NULL, UnitId INT NULL, WarehouseId INT NULL, BatchNo NVARCHAR(100) NULL, Remarks NVARCHAR(1000) NULL,
    JsonData NVARCHAR(MAX) NULL, [LineNo] INT NULL,
    CreatedOn DATETIME NOT NULL CONSTRAINT DF_TxnDraftItem_CreatedOn DEFAULT (GETDATE()), UpdatedOn DATETIME NULL,
    CONSTRAINT PK_TxnDraftItem PRIMARY KEY (Id)
);
GO
CREATE TABLE dbo.TxnDraftLog (
    DraftId NVARCHAR(50) NULL, TxnType NVARCHAR(50) NULL, UserId INT NULL, PageName NVARCHAR(200) NULL, SessionId NVARCHAR(100) NULL,
    EventName NVARCHAR(100) NULL, IsPostBack BIT NULL, CartCountBefore INT NULL, CartCountAfter INT NULL, ExtraInfo NVARCHAR(MAX) NULL,
    CreatedOn DATETIME NOT NULL CONSTRAINT DF_TxnDraftLog_CreatedOn DEFAULT (GETDATE())
);
GO
CREATE TABLE dbo.AccountMasterCategories (
    EnterpriseId INT NOT NULL, BranchId INT NOT NULL, Id INT NOT NULL, CategoryName NVARCHAR(100) NULL,
    AppliesToCustomer BIT NULL, AppliesToSupplier BIT NULL, AppliesToEmployee BIT NULL, IsSalesPerson BIT NULL,
    Inactive BIT NOT NULL CONSTRAINT DF_AccountMasterCategories_Inactive DEFAULT (0), LoginId INT NULL, EntryTime DATETIME NULL,
    Deleted BIT NOT NULL CONSTRAINT DF_AccountMasterCategories_Deleted DEFAULT (0),
    CONSTRAINT PK_AccountMasterCategories PRIMARY KEY (EnterpriseId, BranchId, Id)
);
GO
CREATE TABLE dbo.Accounts (
    EnterpriseId INT NOT NULL, BranchId INT NOT NULL, Category INT NOT NULL, Id INT NOT NULL, Name NVARCHAR(200) NULL, UrduName NVARCHAR(200) NULL,
    ContactPerson NVARCHAR(200) NULL, CPContactNo NVARCHAR(100) NULL, AssociatedCategory INT NULL, SalesTaxRegNo NVARCHAR(100) NULL,
    CNICNo NVARCHAR(100) NULL, NTN NVARCHAR(100) NULL, PhoneNo NVARCHAR(100) NULL, MobileNo NVARCHAR(100) NULL, EmailAddress NVARCHAR(200) NULL,
    Address NVARCHAR(500) NULL, MasterCategoryId INT NULL, AccountOB DECIMAL(18,2) NULL, AccountCB DECIMAL(18,2) NULL,
    BasicSalary DECIMAL(18,2) NULL, FuelAllowance DECIMAL(18,2) NULL, MobileAllowance DECIMAL(18,2) NULL, EmployeeCategory NVARCHAR(100) NULL,
    Picture VARBINARY(MAX) NULL, PictureURL NVARCHAR(500) NULL, Inactive BIT NOT NULL CONSTRAINT DF_Accounts_Inactive DEFAULT (0),
    IsCashCounterAccount BIT NULL, LoginId INT NULL, EntryTime DATETIME NULL,
    Deleted BIT NOT NULL CONSTRAINT DF_Accounts_Deleted DEFAULT (0),
    CONSTRAINT PK_Accounts PRIMARY KEY (EnterpriseId, Id)
);
GO
CREATE TABLE dbo.ExpenseCategories (
    EnterpriseId INT NOT NULL, BranchId INT NOT NULL, Id INT NOT NULL, Name NVARCHAR(200) NOT NULL,
    Deleted BIT NOT NULL CONSTRAINT DF_ExpenseCategories_Deleted DEFAULT (0),
    CONSTRAINT PK_ExpenseCategories PRIMARY KEY (EnterpriseId, BranchId, Id)
);
GO
CREATE TABLE dbo.ProductGroups (
    EnterpriseId INT NOT NULL, Id INT NOT NULL, Name NVARCHAR(200) NOT NULL, Abbreviation NVARCHAR(50) NULL,
    Deleted BIT NOT NULL CONSTRAINT DF_ProductGroups_Deleted DEFAULT (0),
    CONSTRAINT PK_ProductGroups PRIMARY KEY (EnterpriseId, Id)
);
GO
CREATE TABLE dbo.ProductSubGroups (
    EnterpriseId INT NOT NULL, Id INT NOT NULL, Name NVARCHAR(200) NOT NULL,
    Deleted BIT NOT NULL CONSTRAINT DF_ProductSubGroups_Deleted DEFAULT (0),
    CONSTRAINT PK_ProductSubGroups PRIMARY KEY (EnterpriseId, Id)
);
GO
CREATE TABLE dbo.Companies (
    EnterpriseId INT NOT NULL, Id INT NOT NULL, Name NVARCHAR(200) NOT NULL,
    Deleted BIT NOT NULL CONSTRAINT DF_Companies_Deleted DEFAULT (0),
    CONSTRAINT PK_Companies PRIMARY KEY (EnterpriseId, Id)
);
GO
CREATE TABLE dbo.ProductFamilies (
    EnterpriseId INT NOT NULL, FamilyId INT NOT NULL, FamilyName NVARCHAR(200) NULL, Description NVARCHAR(1000) NULL, Category INT NULL,
    GroupId INT NULL, SubGroupId INT NULL, CompanyId INT NULL, Deleted BIT NOT NULL CONSTRAINT DF_ProductFamilies_Deleted DEFAULT (0),
    CreatedByLoginId INT NULL, EntryTime DATETIME NULL, ModifiedTime DATETIME NULL,
    CONSTRAINT PK_ProductFamilies PRIMARY KEY (EnterpriseId, FamilyId)
);
GO
CREATE TABLE dbo.Products (
    EnterpriseId INT NOT NULL, Id INT NOT NULL, Name NVARCHAR(200) NULL, Description NVARCHAR(1000) NULL, ProductCode NVARCHAR(100) NULL,
    Barcode NVARCHAR(100) NULL, Category INT NULL, GroupId INT NULL, SubGroupId INT NULL, CompanyId INT NULL, ProductTaxPercent DECIMAL(18,2) NULL,
    PurchasePrice DECIMAL(18,2) NULL, SalePrice DECIMAL(18,2) NULL, CurrentDiscountPER DECIMAL(18,2) NULL, CurrentDiscount DECIMAL(18,2) NULL,
    NetSalePrice DECIMAL(18,2) NULL, MaximumDiscountPer DECIMAL(18,2) NULL, MarketSalePrice DECIMAL(18,2) NULL, MinimumStockLimit DECIMAL(18,4) NULL,
    UnitOfMeasure NVARCHAR(50) NULL, IsServiceItem BIT NULL, TrackInventory BIT NULL, AlternateSaleUnit NVARCHAR(50) NULL,
    AlternateSaleQty DECIMAL(18,4) NULL, AlternateSalePrice DECIMAL(18,2) NULL, [Status] INT NULL, Expirable BIT NULL,
    Deleted BIT NOT NULL CONSTRAINT DF_Products_Deleted DEFAULT (0), ProductFamilyId INT NULL, VariantName NVARCHAR(200) NULL,
    VariantCode NVARCHAR(100) NULL, IsPrimaryVariant BIT NULL, VariantSortOrder INT NULL,
    CONSTRAINT PK_Products PRIMARY KEY (EnterpriseId, Id)
);
GO
CREATE TABLE dbo.Invoice01 (
    EnterpriseId INT NOT NULL, BranchId INT NOT NULL, Id INT NOT NULL, SerialId INT NULL, [Date] DATETIME NULL, StaffShiftId INT NULL,
    CashierId INT NULL, InvoiceType INT NOT NULL, AccountId INT NULL, CustomerName NVARCHAR(200) NULL, MobileNo NVARCHAR(100) NULL,
    ManualInvoiceNo NVARCHAR(100) NULL, GrossAmountTotal DECIMAL(18,2) NULL, ProductWiseDiscountTotal DECIMAL(18,2) NULL, Total DECIMAL(18,2) NULL,
    TotalMarketSaleValue DECIMAL(18,2) NULL, TotalOurSaleValue DECIMAL(18,2) NULL, TotalAnticipatedGP DECIMAL(18,2) NULL, Discount DECIMAL(18,2) NULL,
    NetAmount DECIMAL(18,2) NULL, CashReceived DECIMAL(18,2) NULL, ChangeReturned DECIMAL(18,2) NULL, Payment DECIMAL(18,2) NULL,
    Balance DECIMAL(18,2) NULL, PaymentAccountId INT NULL, CustomerSaving DECIMAL(18,2) NULL, Remarks NVARCHAR(1000) NULL,
    SpecialRemarks NVARCHAR(1000) NULL, InvoiceId INT NULL, [Status] INT NULL, LoginId INT NULL, EntryTime DATETIME NULL, ModifiedBy INT NULL,
    ModifiedTime DATETIME NULL, Deleted BIT NOT NULL CONSTRAINT DF_Invoice01_Deleted DEFAULT (0), DeletedBy INT NULL, DeletedTime DATETIME NULL,
    DeletedReason NVARCHAR(500) NULL, Restricted BIT NULL, Cost DECIMAL(18,2) NULL, SalesPersonId INT NULL,
    LoyaltyPointsEarned DECIMAL(18,2) NULL, LoyaltyPointsRedeemed DECIMAL(18,2) NULL, LoyaltyRedemptionAmount DECIMAL(18,2) NULL,
    CONSTRAINT PK_Invoice01 PRIMARY KEY (EnterpriseId, Id)
);
GO
CREATE TABLE dbo.Invoice11 (
    EnterpriseId INT NOT NULL, BranchId INT NOT NULL, Id INT NOT NULL, SerialId INT NULL, [Date] DATETIME NULL, StaffShiftId INT NULL,
    CashierId INT NULL, InvoiceType INT NOT NULL, PriceEditingMode INT NULL, PricePER DECIMAL(18,4) NULL, AccountId INT NULL, SrNo INT NOT NULL,
    ProductId INT NOT NULL, BatchNo NVARCHAR(100) NULL, ExpiryDate DATETIME NULL, Qty DECIMAL(18,4) NULL, DisplayQty DECIMAL(18,4) NULL,
    SaleUnitName NVARCHAR(50) NULL, SaleUnitFactor DECIMAL(18,4) NULL, TrackInventory BIT NULL, IsServiceItem BIT NULL, Rate DECIMAL(18,2) NULL,
    GrossAmount DECIMAL(18,2) NULL, DiscountPer DECIMAL(18,2) NULL, DiscountPerUnit DECIMAL(18,2) NULL, TotalDiscount DECIMAL(18,2) NULL,
    TaxPer DECIMAL(18,2) NULL, Tax DECIMAL(18,2) NULL, Amount DECIMAL(18,2) NULL, MarketSalePrice DECIMAL(18,2) NULL, MarketSaleValue DECIMAL(18,2) NULL,
    OurSalePrice DECIMAL(18,2) NULL, OurSaleValue DECIMAL(18,2) NULL, AnticipatedGP DECIMAL(18,2) NULL, AnticipatedGPPer DECIMAL(18,2) NULL,
    EntryTime DATETIME NULL, ModifiedTime DATETIME NULL, Deleted BIT NOT NULL CONSTRAINT DF_Invoice11_Deleted DEFAULT (0), InvoiceId INT NULL,
    Cost DECIMAL(18,2) NULL, BonusQty DECIMAL(18,4) NULL
);
GO
CREATE TABLE dbo.Vouchers (
    EnterpriseId INT NOT NULL, BranchId INT NOT NULL, Id INT NOT NULL, SerialId INT NULL, [Date] DATETIME NULL, StaffShiftId INT NULL,
    PayrollMonth DATETIME NULL, VoucherType INT NOT NULL, SrNo INT NULL, BasicSalary DECIMAL(18,2) NULL, FuelAllowance DECIMAL(18,2) NULL,
    MobileAllowance DECIMAL(18,2) NULL, Bonus DECIMAL(18,2) NULL, AccountAdjusted DECIMAL(18,2) NULL, Amount DECIMAL(18,2) NULL,
    OB DECIMAL(18,2) NULL, CB DECIMAL(18,2) NULL, DrAccountId INT NULL, CrAccountId INT NULL, InstrumentNo NVARCHAR(100) NULL,
    ChequeDate DATETIME NULL, ChequeStatus INT NULL, ChequeStatusDate DATETIME NULL, Remarks NVARCHAR(1000) NULL, ConfirmationStatus INT NULL,
    ConfirmationByLoginId INT NULL, ConfirmationTime DATETIME NULL, ConfirmationRemarks NVARCHAR(500) NULL, LoginId INT NULL,
    EntryTime DATETIME NULL, ModifiedBy INT NULL, ModifiedTime DATETIME NULL, Deleted BIT NOT NULL CONSTRAINT DF_Vouchers_Deleted DEFAULT (0),
    DeletedBy INT NULL, DeletedTime DATETIME NULL, DeletedReason NVARCHAR(500) NULL, Restricted BIT NULL,
    CONSTRAINT PK_Vouchers PRIMARY KEY (EnterpriseId, BranchId, Id)
);
GO
CREATE TABLE dbo.CashSessions (
    EnterpriseId INT NOT NULL, BranchId INT NOT NULL, Id INT NOT NULL, SerialId INT NULL, SessionDate DATETIME NULL, CashAccountId INT NULL,
    AssignedLoginId INT NULL, OpeningAmount DECIMAL(18,2) NULL, OpeningRemarks NVARCHAR(1000) NULL, ExpectedClosingAmount DECIMAL(18,2) NULL,
    ActualClosingAmount DECIMAL(18,2) NULL, DifferenceAmount DECIMAL(18,2) NULL, ClosingRemarks NVARCHAR(1000) NULL, IsClosed BIT NULL,
    OpenedBy INT NULL, OpenedTime DATETIME NULL, ClosedBy INT NULL, ClosedTime DATETIME NULL, ModifiedBy INT NULL, ModifiedTime DATETIME NULL,
    Deleted BIT NOT NULL CONSTRAINT DF_CashSessions_Deleted DEFAULT (0), DeletedBy INT NULL, DeletedTime DATETIME NULL, DeletedReason NVARCHAR(500) NULL,
    CONSTRAINT PK_CashSessions PRIMARY KEY (EnterpriseId, BranchId, Id)
);
GO
CREATE TABLE dbo.CashSessionDeposits (
    EnterpriseId INT NOT NULL, BranchId INT NOT NULL, Id INT NOT NULL, SessionId INT NULL, SerialId INT NULL, DepositDate DATETIME NULL,
    DepositToCategory NVARCHAR(100) NULL, DepositToAccountId INT NULL, Amount DECIMAL(18,2) NULL, Remarks NVARCHAR(1000) NULL, LoginId INT NULL,
    EntryTime DATETIME NULL, ModifiedBy INT NULL, ModifiedTime DATETIME NULL, Deleted BIT NOT NULL CONSTRAINT DF_CashSessionDeposits_Deleted DEFAULT (0),
    DeletedBy INT NULL, DeletedTime DATETIME NULL, DeletedReason NVARCHAR(500) NULL,
    CONSTRAINT PK_CashSessionDeposits PRIMARY KEY (EnterpriseId, BranchId, Id)
);
GO
CREATE TABLE dbo.DamageItemHeaders (
    EnterpriseId INT NOT NULL, BranchId INT NOT NULL, Id INT NOT NULL, SerialId INT NULL, [Date] DATETIME NULL, Remarks NVARCHAR(1000) NULL,
    TotalAmount DECIMAL(18,2) NULL, LoginId INT NULL, EntryTime DATETIME NULL, ModifiedBy INT NULL, ModifiedTime DATETIME NULL,
    Deleted BIT NOT NULL CONSTRAINT DF_DamageItemHeaders_Deleted DEFAULT (0), DeletedBy INT NULL, DeletedTime DATETIME NULL, DeletedReason NVARCHAR(500) NULL,
    CONSTRAINT PK_DamageItemHeaders PRIMARY KEY (EnterpriseId, Id)
);
GO
CREATE TABLE dbo.DamageItemLines (
    EnterpriseId INT NOT NULL, BranchId INT NOT NULL, DamageId INT NOT NULL, SrNo INT NOT NULL, ProductId INT NOT NULL,
    Qty DECIMAL(18,4) NULL, Rate DECIMAL(18,2) NULL, Amount DECIMAL(18,2) NULL,
    CONSTRAINT PK_DamageItemLines PRIMARY KEY (EnterpriseId, BranchId, DamageId, SrNo)
);
GO
CREATE TABLE dbo.InventoryTransferHeaders (
    EnterpriseId INT NOT NULL, FromBranchId INT NOT NULL, Id INT NOT NULL, SerialId INT NULL, TransferDate DATETIME NULL, ToBranchId INT NULL,
    Remarks NVARCHAR(1000) NULL, TotalAmount DECIMAL(18,2) NULL, LoginId INT NULL, EntryTime DATETIME NULL, ModifiedBy INT NULL,
    ModifiedTime DATETIME NULL, Deleted BIT NOT NULL CONSTRAINT DF_InventoryTransferHeaders_Deleted DEFAULT (0), DeletedBy INT NULL,
    DeletedTime DATETIME NULL, DeletedReason NVARCHAR(500) NULL,
    CONSTRAINT PK_InventoryTransferHeaders PRIMARY KEY (EnterpriseId, FromBranchId, Id)
);
GO
CREATE TABLE dbo.InventoryTransferLines (
    EnterpriseId INT NOT NULL, FromBranchId INT NOT NULL, TransferId INT NOT NULL, SrNo INT NOT NULL, ProductId INT NOT NULL,
    Barcode NVARCHAR(100) NULL, BatchNo NVARCHAR(100) NULL, ExpiryDate DATETIME NULL, Qty DECIMAL(18,4) NULL, Rate DECIMAL(18,2) NULL,
    Amount DECIMAL(18,2) NULL,
    CONSTRAINT PK_InventoryTransferLines PRIMARY KEY (EnterpriseId, FromBranchId, TransferId, SrNo)
);
GO
CREATE TABLE dbo.CustomerFollowUps (
    EnterpriseId INT NOT NULL, BranchId INT NOT NULL, Id INT NOT NULL, InvoiceId INT NULL, FollowUpDate DATETIME NULL,
    Feedback NVARCHAR(1000) NULL, NextFollowUpDate DATETIME NULL, [Status] NVARCHAR(50) NULL, LoginId INT NULL, EntryTime DATETIME NULL,
    ModifiedBy INT NULL, ModifiedTime DATETIME NULL, Deleted BIT NOT NULL CONSTRAINT DF_CustomerFollowUps_Deleted DEFAULT (0),
    CONSTRAINT PK_CustomerFollowUps PRIMARY KEY (EnterpriseId, BranchId, Id)
);
GO
CREATE TABLE dbo.CustomerInvestmentBenchmarks (
    EnterpriseId INT NOT NULL, BranchId INT NOT NULL, Id INT NOT NULL, BenchmarkName NVARCHAR(200) NULL, ExpectedSalesMultiple DECIMAL(18,4) NULL,
    IsDefault BIT NULL, IsActive BIT NULL, LoginId INT NULL, EntryTime DATETIME NULL, ModifiedBy INT NULL, ModifiedTime DATETIME NULL,
    Deleted BIT NOT NULL CONSTRAINT DF_CustomerInvestmentBenchmarks_Deleted DEFAULT (0),
    CONSTRAINT PK_CustomerInvestmentBenchmarks PRIMARY KEY (EnterpriseId, BranchId, Id)
);
GO
CREATE TABLE dbo.CustomerInvestments (
    EnterpriseId INT NOT NULL, BranchId INT NOT NULL, Id INT NOT NULL, AccountId INT NULL, InvestmentDate DATETIME NULL,
    PeriodStartDate DATETIME NULL, PeriodEndDate DATETIME NULL, InvestmentTypeKey NVARCHAR(50) NULL, CustomTypeName NVARCHAR(100) NULL,
    BenchmarkId INT NULL, InvestedAmount DECIMAL(18,2) NULL, ReferenceNo NVARCHAR(200) NULL, Remarks NVARCHAR(1000) NULL, LoginId INT NULL,
    EntryTime DATETIME NULL, ModifiedBy INT NULL, ModifiedTime DATETIME NULL, Deleted BIT NOT NULL CONSTRAINT DF_CustomerInvestments_Deleted DEFAULT (0),
    DeletedBy INT NULL, DeletedTime DATETIME NULL, DeletedReason NVARCHAR(500) NULL,
    CONSTRAINT PK_CustomerInvestments PRIMARY KEY (EnterpriseId, BranchId, Id)
);
GO
CREATE TABLE dbo.BonusRules (
    EnterpriseId INT NOT NULL, BranchId INT NOT NULL, Id INT NOT NULL, RuleName NVARCHAR(200) NULL, RuleType NVARCHAR(50) NULL,
    PeriodType NVARCHAR(50) NULL, BonusPercent DECIMAL(18,2) NULL, FixedBonusAmount DECIMAL(18,2) NULL, ThresholdAmount DECIMAL(18,2) NULL,
    TargetAmount DECIMAL(18,2) NULL, SalesPersonId INT NULL, ApplyToAllSalesPersons BIT NULL, IsActive BIT NULL, StartDate DATETIME NULL,
    EndDate DATETIME NULL, LoginId INT NULL, EntryTime DATETIME NULL, ModifiedBy INT NULL, ModifiedTime DATETIME NULL,
    Deleted BIT NOT NULL CONSTRAINT DF_BonusRules_Deleted DEFAULT (0),
    CONSTRAINT PK_BonusRules PRIMARY KEY (EnterpriseId, BranchId, Id)
);
GO
CREATE TABLE dbo.BonusTargets (
    EnterpriseId INT NOT NULL, BranchId INT NOT NULL, Id INT NOT NULL, TargetName NVARCHAR(200) NULL, PeriodType NVARCHAR(50) NULL,
    SalesPersonId INT NULL, ApplyToAllSalesPersons BIT NULL, TargetAmount DECIMAL(18,2) NULL, BonusPercent DECIMAL(18,2) NULL,
    FixedBonusAmount DECIMAL(18,2) NULL, IsActive BIT NULL, StartDate DATETIME NULL, EndDate DATETIME NULL, LoginId INT NULL,
    EntryTime DATETIME NULL, ModifiedBy INT NULL, ModifiedTime DATETIME NULL, Deleted BIT NOT NULL CONSTRAINT DF_BonusTargets_Deleted DEFAULT (0),
    CONSTRAINT PK_BonusTargets PRIMARY KEY (EnterpriseId, BranchId, Id)
);
GO
CREATE TABLE dbo.BonusCalculationHeaders (
    EnterpriseId INT NOT NULL, BranchId INT NOT NULL, Id INT NOT NULL, PeriodType NVARCHAR(50) NULL, PeriodStart DATETIME NULL,
    PeriodEnd DATETIME NULL, RequestedSalesPersonId INT NULL, IsCurrent BIT NULL, Remarks NVARCHAR(1000) NULL, LoginId INT NULL,
    EntryTime DATETIME NULL,
    CONSTRAINT PK_BonusCalculationHeaders PRIMARY KEY (EnterpriseId, BranchId, Id)
);
GO
CREATE TABLE dbo.BonusCalculationLines (
    EnterpriseId INT NOT NULL, BranchId INT NOT NULL, CalculationId INT NOT NULL, SalesPersonId INT NOT NULL, SalesPersonName NVARCHAR(200) NULL,
    TotalSales DECIMAL(18,2) NULL, TotalInvoices INT NULL, ReturnsAmount DECIMAL(18,2) NULL, AdjustedSales DECIMAL(18,2) NULL,
    TargetAmount DECIMAL(18,2) NULL, AchievedPercent DECIMAL(18,2) NULL, AppliedRule NVARCHAR(1000) NULL, GrossBonus DECIMAL(18,2) NULL,
    ReturnDeduction DECIMAL(18,2) NULL, NetBonus DECIMAL(18,2) NULL, PaidAmount DECIMAL(18,2) NULL, PendingAmount DECIMAL(18,2) NULL,
    CONSTRAINT PK_BonusCalculationLines PRIMARY KEY (EnterpriseId, BranchId, CalculationId, SalesPersonId)
);
GO
CREATE TABLE dbo.BonusCalculationDetails (
    EnterpriseId INT NOT NULL, BranchId INT NOT NULL, CalculationId INT NOT NULL, SalesPersonId INT NOT NULL, RowNo INT NOT NULL,
    EntryType NVARCHAR(50) NULL, SourceInvoiceId INT NULL, SourceSerialId INT NULL, EntryDate DATETIME NULL, SourceAmount DECIMAL(18,2) NULL,
    BonusAmount DECIMAL(18,2) NULL, ReturnDeductionAmount DECIMAL(18,2) NULL, NetAmount DECIMAL(18,2) NULL, RuleName NVARCHAR(200) NULL,
    DetailText NVARCHAR(MAX) NULL,
    CONSTRAINT PK_BonusCalculationDetails PRIMARY KEY (EnterpriseId, BranchId, CalculationId, SalesPersonId, RowNo)
);
GO
CREATE TABLE dbo.BonusPayments (
    EnterpriseId INT NOT NULL, BranchId INT NOT NULL, Id INT NOT NULL, CalculationId INT NULL, SalesPersonId INT NULL, PeriodType NVARCHAR(50) NULL,
    PeriodStart DATETIME NULL, PeriodEnd DATETIME NULL, VoucherId INT NULL, VoucherSerialId INT NULL, PaidAmount DECIMAL(18,2) NULL,
    PaymentDate DATETIME NULL, Remarks NVARCHAR(1000) NULL, LoginId INT NULL, EntryTime DATETIME NULL,
    CONSTRAINT PK_BonusPayments PRIMARY KEY (EnterpriseId, BranchId, Id)
);
GO
CREATE TABLE dbo.LoyaltyRules (
    EnterpriseId INT NOT NULL, BranchId INT NOT NULL, Id INT NOT NULL, RuleName NVARCHAR(200) NULL, IsActive BIT NULL,
    PointsPerAmount DECIMAL(18,4) NULL, AmountPerPointStep DECIMAL(18,2) NULL, FixedPointsPerInvoice DECIMAL(18,2) NULL,
    MinimumInvoiceAmount DECIMAL(18,2) NULL, PointsExpiryDays INT NULL, RedemptionValuePerPoint DECIMAL(18,4) NULL,
    MinimumRedemptionPoints DECIMAL(18,2) NULL, MaximumRedemptionAmountPerInvoice DECIMAL(18,2) NULL, EnableTierBenefits BIT NULL,
    SpecialBonusPoints DECIMAL(18,2) NULL, SpecialBonusProductId INT NULL, SpecialBonusCategory NVARCHAR(200) NULL,
    SpecialBonusStartDate DATETIME NULL, SpecialBonusEndDate DATETIME NULL, LoginId INT NULL, EntryTime DATETIME NULL, ModifiedBy INT NULL,
    ModifiedTime DATETIME NULL, Deleted BIT NOT NULL CONSTRAINT DF_LoyaltyRules_Deleted DEFAULT (0),
    CONSTRAINT PK_LoyaltyRules PRIMARY KEY (EnterpriseId, BranchId, Id)
);
GO
CREATE TABLE dbo.LoyaltyTiers (
    EnterpriseId INT NOT NULL, BranchId INT NOT NULL, Id INT NOT NULL, TierName NVARCHAR(200) NULL, MinLifetimeSales DECIMAL(18,2) NULL,
    MinPointsBalance DECIMAL(18,2) NULL, EarnMultiplier DECIMAL(18,4) NULL, RedemptionMultiplier DECIMAL(18,4) NULL, IsActive BIT NULL,
    LoginId INT NULL, EntryTime DATETIME NULL, ModifiedBy INT NULL, ModifiedTime DATETIME NULL,
    Deleted BIT NOT NULL CONSTRAINT DF_LoyaltyTiers_Deleted DEFAULT (0)
);
GO
CREATE TABLE dbo.LoyaltyLedger (
    EnterpriseId INT NOT NULL, BranchId INT NOT NULL, Id INT NOT NULL, EntryDate DATETIME NULL, AccountId INT NULL,
    TransactionType NVARCHAR(50) NULL, PointsDelta DECIMAL(18,2) NULL, MonetaryValue DECIMAL(18,2) NULL, BalanceAfter DECIMAL(18,2) NULL,
    SourceInvoiceId INT NULL, SourceReturnInvoiceId INT NULL, Remarks NVARCHAR(1000) NULL, ExpiryDate DATETIME NULL, IsExpired BIT NULL,
    ExpiredAppliedPoints DECIMAL(18,2) NULL, LoginId INT NULL, EntryTime DATETIME NULL,
    Deleted BIT NOT NULL CONSTRAINT DF_LoyaltyLedger_Deleted DEFAULT (0),
    CONSTRAINT PK_LoyaltyLedger PRIMARY KEY (EnterpriseId, BranchId, Id)
);
GO
INSERT INTO dbo.LoginStatusList (Id, Name, Deleted) VALUES (1, N'Active', 0);
GO
INSERT INTO dbo.LoginStatusList (Id, Name, Deleted) VALUES (2, N'Blocked', 0);
GO
INSERT INTO dbo.Enterprises (Id, Name, Deleted) VALUES (1, N'Main Enterprise', 0);
GO
-- Enterprise 0: the built-in users of UserRepository (admin, manager) belong to it.
INSERT INTO dbo.Enterprises (Id, Name, Deleted) VALUES (0, N'Main Enterprise', 0);
GO
INSERT INTO dbo.AppBranches (EnterpriseId, BranchId, BranchName, Deleted, LoginId, EntryTime) VALUES (1, 1, N'Main Branch', 0, 0, GETDATE());
GO
