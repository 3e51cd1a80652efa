-- BraveTraV2: the database the application reads and writes (run by SQLCMD, see 002_SQLConfiguration).
-- Tables: one per record class of 005_TTS (column = property, type = property type), plus the columns
-- the SQL strings of 004/005 use and the two import/export lookups; no foreign keys (the code writes
-- the empty GUID and 1/1/1900 for "none"). Then the function and views the code reads, then the seed
-- rows the code needs before anyone can use it (fixed GUIDs of 005_TTS/src/Utilities.vb).
-- No account and no licence rows: accounts come from activation through the licence server.

CREATE DATABASE BraveTraV2
GO
USE BraveTraV2
GO

CREATE TABLE [dbo].[tblAbsenceType] (
	[AbsenceTypeId] uniqueidentifier NOT NULL,
	[ID] int NULL,
	[Name] nvarchar(255) NULL,
	[StatusId] uniqueidentifier NULL,
	[StatusChangeDate] datetime NULL,
	[CreationDate] datetime NULL,
	[CreatedById] uniqueidentifier NULL,
	[ModificationDate] datetime NULL,
	[ModifyById] uniqueidentifier NULL,
	[AccountId] uniqueidentifier NULL,
	CONSTRAINT [PK_tblAbsenceType] PRIMARY KEY ([AbsenceTypeId])
)
GO

CREATE TABLE [dbo].[tblAccount] (
	[CurrencyId] uniqueidentifier NULL,
	[TimeZoneId] uniqueidentifier NULL,
	[UserInterfaceLanguageId] uniqueidentifier NULL,
	[CountryId] uniqueidentifier NULL,
	[ZipCode] nvarchar(255) NULL,
	[LastName] nvarchar(255) NULL,
	[MiddleName] nvarchar(255) NULL,
	[FirstName] nvarchar(255) NULL,
	[EmailAddress] nvarchar(255) NULL,
	[CompanyURL] nvarchar(255) NULL,
	[Fax] nvarchar(255) NULL,
	[Telephone] nvarchar(255) NULL,
	[City] nvarchar(255) NULL,
	[StateProvince] nvarchar(255) NULL,
	[Address2] nvarchar(255) NULL,
	[Address1] nvarchar(255) NULL,
	[OrganizationInformation] nvarchar(max) NULL,
	[AccountId] uniqueidentifier NOT NULL,
	[StatusId] uniqueidentifier NULL,
	[StatusChangeDate] datetime NULL,
	[LoginId] nvarchar(255) NULL,
	[AccountTypeId] uniqueidentifier NULL,
	[StartDate] datetime NULL,
	[ExpiryDate] datetime NULL,
	[NumberOfUser] int NULL,
	[PaymentCode] uniqueidentifier NULL,
	[Organization] uniqueidentifier NULL,
	[Password] nvarchar(255) NULL,
	[InitialKey] nvarchar(max) NULL,
	[PackageId] uniqueidentifier NULL,
	[CreationDate] datetime NULL,
	CONSTRAINT [PK_tblAccount] PRIMARY KEY ([AccountId])
)
GO

CREATE TABLE [dbo].[tblAccountBilling] (
	[AccountBillingId] uniqueidentifier NOT NULL,
	[fixed] nvarchar(255) NULL,
	[middle_initial] nvarchar(255) NULL,
	[sid] bigint NULL,
	[cart_weight] int NULL,
	[md5] nvarchar(255) NULL,
	[state] nvarchar(255) NULL,
	[last_name] nvarchar(255) NULL,
	[email] nvarchar(255) NULL,
	[city] nvarchar(255) NULL,
	[street_addres] nvarchar(255) NULL,
	[product_id] int NULL,
	[order_number] bigint NULL,
	[ip_country] nvarchar(255) NULL,
	[country] nvarchar(255) NULL,
	[merchant_order_id] nvarchar(255) NULL,
	[product_description] nvarchar(max) NULL,
	[currency_code] nvarchar(255) NULL,
	[lang] nvarchar(255) NULL,
	[demo] nvarchar(255) NULL,
	[invoice_id] bigint NULL,
	[pay_method] nvarchar(255) NULL,
	[quantity] int NULL,
	[cart_tangible] nvarchar(255) NULL,
	[total] decimal(18,2) NULL,
	[phone] nvarchar(255) NULL,
	[credit_card_processed] nvarchar(255) NULL,
	[zip] nvarchar(255) NULL,
	[merchant_product_id] int NULL,
	[street_address2] nvarchar(255) NULL,
	[first_name] nvarchar(255) NULL,
	[card_holder_name] nvarchar(255) NULL,
	[CreationDate] datetime NULL,
	[AccountId] uniqueidentifier NULL,
	CONSTRAINT [PK_tblAccountBilling] PRIMARY KEY ([AccountBillingId])
)
GO

CREATE TABLE [dbo].[tblAccountExpense] (
	[AccountExpenseId] uniqueidentifier NOT NULL,
	[EmployeeId] uniqueidentifier NULL,
	[Description] nvarchar(max) NULL,
	[ExpenseDate] datetime NULL,
	[ReimbursementCurrencyId] uniqueidentifier NULL,
	[TotalReimbursement] decimal(18,2) NULL,
	[StatusId] uniqueidentifier NULL,
	[StatusChangeDate] datetime NULL,
	[CreationDate] datetime NULL,
	[CreatedById] uniqueidentifier NULL,
	[ModificationDate] datetime NULL,
	[ModifyById] uniqueidentifier NULL,
	[AccountId] uniqueidentifier NULL,
	CONSTRAINT [PK_tblAccountExpense] PRIMARY KEY ([AccountExpenseId])
)
GO

CREATE TABLE [dbo].[tblAccountExpenseAudit] (
	[AccountExpenseAuditId] uniqueidentifier NOT NULL,
	[AccountExpenseId] uniqueidentifier NULL,
	[UpdateDate] datetime NULL,
	[FieldName] nvarchar(255) NULL,
	[OldValue] nvarchar(max) NULL,
	[NewValue] nvarchar(max) NULL,
	[UpdateById] uniqueidentifier NULL,
	[AccountId] uniqueidentifier NULL,
	CONSTRAINT [PK_tblAccountExpenseAudit] PRIMARY KEY ([AccountExpenseAuditId])
)
GO

CREATE TABLE [dbo].[tblAccountExpenseDetail] (
	[AccountExpenseDetailId] uniqueidentifier NOT NULL,
	[AccountExpenseId] uniqueidentifier NULL,
	[ClientId] uniqueidentifier NULL,
	[ProjectId] uniqueidentifier NULL,
	[TaskId] uniqueidentifier NULL,
	[ExpenseId] uniqueidentifier NULL,
	[Description] nvarchar(max) NULL,
	[ExpenseEntryDate] datetime NULL,
	[Reimburse] bit NULL,
	[PaymentMethodId] uniqueidentifier NULL,
	[CurrencyId] uniqueidentifier NULL,
	[Amount] decimal(18,2) NULL,
	[TaxZoneId] uniqueidentifier NULL,
	[TaxAmount] decimal(18,2) NULL,
	[NetAmount] decimal(18,2) NULL,
	[Quantity] nvarchar(255) NULL,
	[Billable] bit NULL,
	[StatusId] uniqueidentifier NULL,
	[StatusChangeDate] datetime NULL,
	[CreationDate] datetime NULL,
	[CreatedById] uniqueidentifier NULL,
	[ModificationDate] datetime NULL,
	[ModifyById] uniqueidentifier NULL,
	[AccountId] uniqueidentifier NULL,
	[Id] int NULL,
	CONSTRAINT [PK_tblAccountExpenseDetail] PRIMARY KEY ([AccountExpenseDetailId])
)
GO

CREATE TABLE [dbo].[tblAccountExpenseDetailApproval] (
	[AccountExpenseDetailApprovalId] uniqueidentifier NOT NULL,
	[AccountExpenseDetailId] uniqueidentifier NULL,
	[ApprovedById] uniqueidentifier NULL,
	[ApprovedOn] datetime NULL,
	[StatusId] uniqueidentifier NULL,
	[Comments] nvarchar(max) NULL,
	[ProjectId] uniqueidentifier NULL,
	[AccountId] uniqueidentifier NULL,
	[AccountExpenseId] uniqueidentifier NULL,
	[SequenceOrder] tinyint NULL,
	[ApprovalDetailId] uniqueidentifier NULL,
	CONSTRAINT [PK_tblAccountExpenseDetailApproval] PRIMARY KEY ([AccountExpenseDetailApprovalId])
)
GO

CREATE TABLE [dbo].[tblAccountExpenseDetailAttachment] (
	[AccountExpenseDetailAttachmentId] uniqueidentifier NOT NULL,
	[AccountExpenseDetailId] uniqueidentifier NULL,
	[FileName] nvarchar(255) NULL,
	[ContentType] nvarchar(255) NULL,
	[Size] bigint NULL,
	[Data] image NULL,
	[ID] int NULL,
	[Comments] nvarchar(max) NULL,
	[StatusId] uniqueidentifier NULL,
	[StatusChangeDate] datetime NULL,
	[CreationDate] datetime NULL,
	[CreatedById] uniqueidentifier NULL,
	[ModificationDate] datetime NULL,
	[ModifyById] uniqueidentifier NULL,
	[AccountId] uniqueidentifier NULL,
	CONSTRAINT [PK_tblAccountExpenseDetailAttachment] PRIMARY KEY ([AccountExpenseDetailAttachmentId])
)
GO

CREATE TABLE [dbo].[tblAccountExpenseDetailAudit] (
	[AccountExpenseDetailAuditId] uniqueidentifier NOT NULL,
	[AccountExpenseDetailId] uniqueidentifier NULL,
	[UpdateDate] datetime NULL,
	[ProjectId] uniqueidentifier NULL,
	[ExpenseId] uniqueidentifier NULL,
	[Amount] decimal(18,2) NULL,
	[FieldName] nvarchar(255) NULL,
	[OldValue] nvarchar(max) NULL,
	[NewValue] nvarchar(max) NULL,
	[UpdateById] uniqueidentifier NULL,
	[AccountId] uniqueidentifier NULL,
	CONSTRAINT [PK_tblAccountExpenseDetailAudit] PRIMARY KEY ([AccountExpenseDetailAuditId])
)
GO

CREATE TABLE [dbo].[tblAccountInitial] (
	[AccountInitialId] uniqueidentifier NOT NULL,
	[PackageTypeId] uniqueidentifier NULL,
	[PaymentCode] uniqueidentifier NULL,
	[StartDate] datetime NULL,
	[ExpiryDate] datetime NULL,
	[AccountId] int NULL,
	[StatusId] uniqueidentifier NULL,
	[StatusChangeDate] datetime NULL,
	[NumberOfUser] int NULL,
	[EmployeeId] uniqueidentifier NULL,
	[CreationDate] datetime NULL,
	CONSTRAINT [PK_tblAccountInitial] PRIMARY KEY ([AccountInitialId])
)
GO

CREATE TABLE [dbo].[tblAccountType] (
	[AccountTypeId] uniqueidentifier NOT NULL,
	[Name] nvarchar(255) NULL,
	CONSTRAINT [PK_tblAccountType] PRIMARY KEY ([AccountTypeId])
)
GO

CREATE TABLE [dbo].[tblApplicationPayment] (
	[ApplicationPaymentId] uniqueidentifier NOT NULL,
	[TwoCoId] int NULL,
	[ProductId] int NULL,
	[Name] nvarchar(255) NULL,
	[MonthlyPackageId] uniqueidentifier NULL,
	[PackageId] uniqueidentifier NULL,
	[Amount] decimal(18,2) NULL,
	CONSTRAINT [PK_tblApplicationPayment] PRIMARY KEY ([ApplicationPaymentId])
)
GO

CREATE TABLE [dbo].[tblApproval] (
	[ApprovalId] uniqueidentifier NOT NULL,
	[IsTimeOff] bit NULL,
	[Name] nvarchar(255) NULL,
	[StatusId] uniqueidentifier NULL,
	[StatusChangeDate] datetime NULL,
	[CreationDate] datetime NULL,
	[CreatedById] uniqueidentifier NULL,
	[ModificationDate] datetime NULL,
	[ModifyById] uniqueidentifier NULL,
	[AccountId] uniqueidentifier NULL,
	CONSTRAINT [PK_tblApproval] PRIMARY KEY ([ApprovalId])
)
GO

CREATE TABLE [dbo].[tblApprovalDetial] (
	[ApprovalDetialId] uniqueidentifier NOT NULL,
	[ApprovalId] uniqueidentifier NULL,
	[ApprovalTypeId] uniqueidentifier NULL,
	[ApprovalBySpecficEmployee] uniqueidentifier NULL,
	[ApprovalbyClientEmployee] uniqueidentifier NULL,
	[SequenceOrder] int NULL,
	[StatusId] uniqueidentifier NULL,
	[StatusChangeDate] datetime NULL,
	[CreatedById] uniqueidentifier NULL,
	[CreationDate] datetime NULL,
	[ModificationDate] datetime NULL,
	[ModifyById] uniqueidentifier NULL,
	[AccountId] uniqueidentifier NULL,
	CONSTRAINT [PK_tblApprovalDetial] PRIMARY KEY ([ApprovalDetialId])
)
GO

CREATE TABLE [dbo].[tblApprovalType] (
	[ApprovalTypeId] uniqueidentifier NOT NULL,
	[Name] nvarchar(255) NULL,
	CONSTRAINT [PK_tblApprovalType] PRIMARY KEY ([ApprovalTypeId])
)
GO

CREATE TABLE [dbo].[tblBilling] (
	[BillingId] uniqueidentifier NOT NULL,
	[Name] nvarchar(255) NULL,
	CONSTRAINT [PK_tblBilling] PRIMARY KEY ([BillingId])
)
GO

CREATE TABLE [dbo].[tblBillingCategory] (
	[BillingCategoryId] uniqueidentifier NOT NULL,
	[Name] nvarchar(255) NULL,
	CONSTRAINT [PK_tblBillingCategory] PRIMARY KEY ([BillingCategoryId])
)
GO

CREATE TABLE [dbo].[tblBillingRateType] (
	[BillingRateTypeId] uniqueidentifier NOT NULL,
	[Name] nvarchar(255) NULL,
	CONSTRAINT [PK_tblBillingRateType] PRIMARY KEY ([BillingRateTypeId])
)
GO

CREATE TABLE [dbo].[tblBillingType] (
	[BillingTypeId] uniqueidentifier NOT NULL,
	[Name] nvarchar(255) NULL,
	[BillingCategoryId] uniqueidentifier NULL,
	[StatusId] uniqueidentifier NULL,
	[StatusChangeDate] datetime NULL,
	[CreationDate] datetime NULL,
	[CreatedById] uniqueidentifier NULL,
	[ModificationDate] datetime NULL,
	[ModifyById] uniqueidentifier NULL,
	[AccountId] uniqueidentifier NULL,
	CONSTRAINT [PK_tblBillingType] PRIMARY KEY ([BillingTypeId])
)
GO

CREATE TABLE [dbo].[tblClient] (
	[ClientId] uniqueidentifier NOT NULL,
	[ID] int NULL,
	[ClientName] nvarchar(255) NULL,
	[ClientNick] nvarchar(255) NULL,
	[BillingRateCurrencyId] uniqueidentifier NULL,
	[EmailAddress] nvarchar(255) NULL,
	[Address1] nvarchar(255) NULL,
	[Address2] nvarchar(255) NULL,
	[CountryId] uniqueidentifier NULL,
	[State] nvarchar(255) NULL,
	[City] nvarchar(255) NULL,
	[Zipcode] nvarchar(255) NULL,
	[Telephone1] nvarchar(255) NULL,
	[Telephone2] nvarchar(255) NULL,
	[Fax] nvarchar(255) NULL,
	[DefaultBillingRate] decimal(18,2) NULL,
	[Website] nvarchar(255) NULL,
	[Description] nvarchar(max) NULL,
	[StatusId] uniqueidentifier NULL,
	[StatusChangeDate] datetime NULL,
	[CreationDate] datetime NULL,
	[CreatedById] uniqueidentifier NULL,
	[ModificationDate] datetime NULL,
	[ModifyById] uniqueidentifier NULL,
	[AccountId] uniqueidentifier NULL,
	[Name] nvarchar(255) NULL,
	CONSTRAINT [PK_tblClient] PRIMARY KEY ([ClientId])
)
GO

CREATE TABLE [dbo].[tblClientContact] (
	[ClientContactId] uniqueidentifier NOT NULL,
	[ID] int NULL,
	[FirstName] nvarchar(255) NULL,
	[LastName] nvarchar(255) NULL,
	[EmailAddress] nvarchar(255) NULL,
	[Address1] nvarchar(255) NULL,
	[Address2] nvarchar(255) NULL,
	[CountryId] uniqueidentifier NULL,
	[State] nvarchar(255) NULL,
	[City] nvarchar(255) NULL,
	[ZipCode] nvarchar(255) NULL,
	[Telephone1] nvarchar(255) NULL,
	[Telephone2] nvarchar(255) NULL,
	[Fax] nvarchar(255) NULL,
	[ClientDepartmentId] uniqueidentifier NULL,
	[Location] nvarchar(255) NULL,
	[ClientId] uniqueidentifier NULL,
	[StatusId] uniqueidentifier NULL,
	[StatusChangeDate] datetime NULL,
	[CreationDate] datetime NULL,
	[CreatedById] uniqueidentifier NULL,
	[ModificationDate] datetime NULL,
	[ModifyById] uniqueidentifier NULL,
	[AccountId] uniqueidentifier NULL,
	CONSTRAINT [PK_tblClientContact] PRIMARY KEY ([ClientContactId])
)
GO

CREATE TABLE [dbo].[tblClientDepartment] (
	[ClientDepartmentId] uniqueidentifier NOT NULL,
	[ID] int NULL,
	[DepartmentCode] nvarchar(255) NULL,
	[DepartmentName] nvarchar(255) NULL,
	[Location] nvarchar(255) NULL,
	[ClientId] uniqueidentifier NULL,
	[StatusId] uniqueidentifier NULL,
	[StatusChangeDate] datetime NULL,
	[CreationDate] datetime NULL,
	[CreatedById] uniqueidentifier NULL,
	[ModificationDate] datetime NULL,
	[ModifyById] uniqueidentifier NULL,
	[AccountId] uniqueidentifier NULL,
	CONSTRAINT [PK_tblClientDepartment] PRIMARY KEY ([ClientDepartmentId])
)
GO

CREATE TABLE [dbo].[tblClientEmployee] (
	[ClientEmployeeId] uniqueidentifier NOT NULL,
	[PrefixId] uniqueidentifier NULL,
	[FirstName] nvarchar(255) NULL,
	[MiddleInitial] nvarchar(255) NULL,
	[LastName] nvarchar(255) NULL,
	[ClientId] uniqueidentifier NULL,
	[TimesZoneId] uniqueidentifier NULL,
	[LoginId] nvarchar(255) NULL,
	[Password] nvarchar(255) NULL,
	[StatusId] uniqueidentifier NULL,
	[StatusChangeDate] datetime NULL,
	[CreationDate] datetime NULL,
	[CreatedById] uniqueidentifier NULL,
	[ModificationDate] datetime NULL,
	[ModifyById] uniqueidentifier NULL,
	[AccountId] uniqueidentifier NULL,
	[LayoutLeft] nvarchar(max) NULL,
	[Color] nvarchar(255) NULL,
	[Layout] nvarchar(max) NULL,
	[EmailAddress] nvarchar(255) NULL,
	[LayoutTop] nvarchar(max) NULL,
	[ID] int NULL,
	CONSTRAINT [PK_tblClientEmployee] PRIMARY KEY ([ClientEmployeeId])
)
GO

CREATE TABLE [dbo].[tblClientEmployeeRole] (
	[ClientEmployeeRoleId] uniqueidentifier NOT NULL,
	[ClientEmployeeId] uniqueidentifier NULL,
	[RoleId] uniqueidentifier NULL,
	[AccountId] uniqueidentifier NULL,
	CONSTRAINT [PK_tblClientEmployeeRole] PRIMARY KEY ([ClientEmployeeRoleId])
)
GO

CREATE TABLE [dbo].[tblCompanyOwnLogo] (
	[CompanyOwnLogoId] uniqueidentifier NOT NULL,
	[Picture] image NULL,
	[AccountId] uniqueidentifier NULL,
	CONSTRAINT [PK_tblCompanyOwnLogo] PRIMARY KEY ([CompanyOwnLogoId])
)
GO

CREATE TABLE [dbo].[tblContact] (
	[CreationDate] datetime NULL,
	[ContactId] uniqueidentifier NOT NULL,
	[Name] nvarchar(255) NULL,
	[Email] nvarchar(255) NULL,
	[PhoneNo] nvarchar(255) NULL,
	[Message] nvarchar(max) NULL,
	CONSTRAINT [PK_tblContact] PRIMARY KEY ([ContactId])
)
GO

CREATE TABLE [dbo].[tblCostCenter] (
	[CostCenterId] uniqueidentifier NOT NULL,
	[ID] int NULL,
	[Code] nvarchar(255) NULL,
	[Name] nvarchar(255) NULL,
	[SortOrder] int NULL,
	[StatusId] uniqueidentifier NULL,
	[StatusChangeDate] datetime NULL,
	[CreationDate] datetime NULL,
	[CreatedById] uniqueidentifier NULL,
	[ModificationDate] datetime NULL,
	[ModifyById] uniqueidentifier NULL,
	[AccountId] uniqueidentifier NULL,
	CONSTRAINT [PK_tblCostCenter] PRIMARY KEY ([CostCenterId])
)
GO

CREATE TABLE [dbo].[tblCountry] (
	[CountryId] uniqueidentifier NOT NULL,
	[Name] nvarchar(255) NULL,
	[ruName] nvarchar(255) NULL,
	CONSTRAINT [PK_tblCountry] PRIMARY KEY ([CountryId])
)
GO

CREATE TABLE [dbo].[tblCurrency] (
	[CurrencyId] uniqueidentifier NOT NULL,
	[Name] nvarchar(255) NULL,
	[ruName] nvarchar(255) NULL,
	[Symbol] nvarchar(255) NULL,
	CONSTRAINT [PK_tblCurrency] PRIMARY KEY ([CurrencyId])
)
GO

CREATE TABLE [dbo].[tblCurrencyExchangeRate] (
	[CurrencyExchangeRateId] uniqueidentifier NOT NULL,
	[ID] int NULL,
	[CurrencyId] uniqueidentifier NULL,
	[ExchangeRate] decimal(18,6) NULL,
	[StartDate] datetime NULL,
	[EndDate] datetime NULL,
	[BaseCurrencyId] uniqueidentifier NULL,
	[StatusId] uniqueidentifier NULL,
	[StatusChangeDate] datetime NULL,
	[CreationDate] datetime NULL,
	[CreatedById] uniqueidentifier NULL,
	[ModificationDate] datetime NULL,
	[ModifyById] uniqueidentifier NULL,
	[AccountId] uniqueidentifier NULL,
	CONSTRAINT [PK_tblCurrencyExchangeRate] PRIMARY KEY ([CurrencyExchangeRateId])
)
GO

CREATE TABLE [dbo].[tblDataSource] (
	[DataSourceID] uniqueidentifier NOT NULL,
	[Name] nvarchar(255) NULL,
	[ruName] nvarchar(255) NULL,
	[FormatTypeID] uniqueidentifier NULL,
	CONSTRAINT [PK_tblDataSource] PRIMARY KEY ([DataSourceID])
)
GO

CREATE TABLE [dbo].[tblDepartment] (
	[DepartmentId] uniqueidentifier NOT NULL,
	[ID] int NULL,
	[Code] nvarchar(255) NULL,
	[Name] nvarchar(255) NULL,
	[StatusId] uniqueidentifier NULL,
	[StatusChangeDate] datetime NULL,
	[CreationDate] datetime NULL,
	[CreatedById] uniqueidentifier NULL,
	[ModificationDate] datetime NULL,
	[ModifyById] uniqueidentifier NULL,
	[AccountId] uniqueidentifier NULL,
	CONSTRAINT [PK_tblDepartment] PRIMARY KEY ([DepartmentId])
)
GO

CREATE TABLE [dbo].[tblEarnPeriod] (
	[EarnPeriodId] uniqueidentifier NOT NULL,
	[Name] nvarchar(255) NULL,
	[SortOrder] tinyint NULL,
	CONSTRAINT [PK_tblEarnPeriod] PRIMARY KEY ([EarnPeriodId])
)
GO

CREATE TABLE [dbo].[tblEmailNotification] (
	[EmailNotificationId] uniqueidentifier NOT NULL,
	[Name] nvarchar(255) NULL,
	CONSTRAINT [PK_tblEmailNotification] PRIMARY KEY ([EmailNotificationId])
)
GO

CREATE TABLE [dbo].[tblEmailNotificationAccount] (
	[EmailNotificationAccountId] uniqueidentifier NOT NULL,
	[EmailNotificationId] uniqueidentifier NULL,
	[AccountId] uniqueidentifier NULL,
	CONSTRAINT [PK_tblEmailNotificationAccount] PRIMARY KEY ([EmailNotificationAccountId])
)
GO

CREATE TABLE [dbo].[tblEmailNotificationTemplate] (
	[EmailNotificationId] uniqueidentifier NOT NULL,
	[Subject] nvarchar(max) NULL,
	[Body] nvarchar(max) NULL,
	[RecipientTypeId] uniqueidentifier NULL,
	[RecipientId] uniqueidentifier NULL,
	[Description] nvarchar(max) NULL,
	[StatusId] uniqueidentifier NULL,
	[StatusChangeDate] datetime NULL,
	[CreationDate] datetime NULL,
	[CreatedById] uniqueidentifier NULL,
	[ModificationDate] datetime NULL,
	[ModifyById] uniqueidentifier NULL,
	[AccountId] uniqueidentifier NULL,
	CONSTRAINT [PK_tblEmailNotificationTemplate] PRIMARY KEY ([EmailNotificationId])
)
GO

CREATE TABLE [dbo].[tblEmailServerInfo] (
	[EmailServerInfoId] uniqueidentifier NOT NULL,
	[SMTPServerName] nvarchar(255) NULL,
	[AdministratorEmailAddress] nvarchar(255) NULL,
	[SMTPUserName] nvarchar(255) NULL,
	[SMTPUserPassword] nvarchar(255) NULL,
	[RequestMailTo] nvarchar(255) NULL,
	[AllowEmail] bit NULL,
	[SMTPPort] int NULL,
	[STMPSSL] bit NULL,
	CONSTRAINT [PK_tblEmailServerInfo] PRIMARY KEY ([EmailServerInfoId])
)
GO

CREATE TABLE [dbo].[tblEmailTag] (
	[EmailTagId] uniqueidentifier NOT NULL,
	[Name] nvarchar(255) NULL,
	[RecipientTypeId] uniqueidentifier NULL,
	[TableName] nvarchar(255) NULL,
	[FieldName] nvarchar(255) NULL,
	[StatusId] uniqueidentifier NULL,
	[StatusChangeDate] datetime NULL,
	[CreationDate] datetime NULL,
	[CreatedById] uniqueidentifier NULL,
	[ModificationDate] datetime NULL,
	[ModifyById] uniqueidentifier NULL,
	[AccountId] uniqueidentifier NULL,
	CONSTRAINT [PK_tblEmailTag] PRIMARY KEY ([EmailTagId])
)
GO

CREATE TABLE [dbo].[tblEmployee] (
	[EmployeeId] uniqueidentifier NOT NULL,
	[FirstName] nvarchar(255) NULL,
	[MiddleInitial] nvarchar(255) NULL,
	[LastName] nvarchar(255) NULL,
	[Address1] nvarchar(255) NULL,
	[Address2] nvarchar(255) NULL,
	[City] nvarchar(255) NULL,
	[State] nvarchar(255) NULL,
	[EmailAddress] nvarchar(255) NULL,
	[StatusId] uniqueidentifier NULL,
	[StatusChangeDate] datetime NULL,
	[LoginId] nvarchar(255) NULL,
	[Password] nvarchar(255) NULL,
	[EmployeeTypeId] uniqueidentifier NULL,
	[Zip] nvarchar(255) NULL,
	[HomePhone] nvarchar(255) NULL,
	[CellPhone] nvarchar(255) NULL,
	[AccountId] uniqueidentifier NULL,
	[ID] int NULL,
	[CountryId] uniqueidentifier NULL,
	[WorkingDayTypeId] uniqueidentifier NULL,
	[WorkPhoneNo] nvarchar(255) NULL,
	[TimezoneId] uniqueidentifier NULL,
	[JobTitle] nvarchar(255) NULL,
	[DepartmentId] uniqueidentifier NULL,
	[AdditionalDepartmentId] uniqueidentifier NULL,
	[EmployeeManagerId] uniqueidentifier NULL,
	[LocationId] uniqueidentifier NULL,
	[EmployeeStatusId] uniqueidentifier NULL,
	[EmployeeTimeOffPolicyId] uniqueidentifier NULL,
	[TimeOffApprovalTypeId] uniqueidentifier NULL,
	[HolidayTypeId] uniqueidentifier NULL,
	[HiredDate] datetime NULL,
	[TerminationDate] datetime NULL,
	[ForecPasswordChnage] bit NULL,
	[WorkTypeId] uniqueidentifier NULL,
	[BillingTypeId] uniqueidentifier NULL,
	[EmployeeRateCurrencyId] uniqueidentifier NULL,
	[EmployeeRate] decimal(18,2) NULL,
	[BillingRateCurrencyId] uniqueidentifier NULL,
	[BillingRate] decimal(18,2) NULL,
	[BillingRateStartDate] datetime NULL,
	[BillingRateEndDate] datetime NULL,
	[AccessAllowedFromIP] nvarchar(max) NULL,
	[ShowPic] bit NULL,
	[Color] nvarchar(255) NULL,
	[Code] nvarchar(255) NULL,
	[Layout] nvarchar(max) NULL,
	[LayoutLeft] nvarchar(max) NULL,
	[LayoutTop] nvarchar(max) NULL,
	[CreationDate] datetime NULL,
	[CreatedById] uniqueidentifier NULL,
	[ModificationDate] datetime NULL,
	[ModifyById] uniqueidentifier NULL,
	CONSTRAINT [PK_tblEmployee] PRIMARY KEY ([EmployeeId])
)
GO

CREATE TABLE [dbo].[tblEmployeeAttendance] (
	[EmployeeAttendanceId] uniqueidentifier NOT NULL,
	[EmployeeId] uniqueidentifier NULL,
	[AttendanceDate] datetime NULL,
	[AttendanceIn] datetime NULL,
	[GeoLocation] nvarchar(max) NULL,
	[Latitude] nvarchar(255) NULL,
	[Longitude] nvarchar(255) NULL,
	[AttendanceOut] datetime NULL,
	[AbsenceTypeId] uniqueidentifier NULL,
	[StatusId] uniqueidentifier NULL,
	[StatusChangeDate] datetime NULL,
	[CreationDate] datetime NULL,
	[CreatedById] uniqueidentifier NULL,
	[ModificationDate] datetime NULL,
	[ModifyById] uniqueidentifier NULL,
	[AccountId] uniqueidentifier NULL,
	CONSTRAINT [PK_tblEmployeeAttendance] PRIMARY KEY ([EmployeeAttendanceId])
)
GO

CREATE TABLE [dbo].[tblEmployeeBillingRateHistory] (
	[EmployeeBillingRateHistoryId] uniqueidentifier NOT NULL,
	[BillingRate] decimal(18,2) NULL,
	[EmployeeRate] decimal(18,2) NULL,
	[EmployeeId] uniqueidentifier NULL,
	[StartDate] datetime NULL,
	[EnadDate] datetime NULL,
	[StatusId] uniqueidentifier NULL,
	[StatusChangeDate] datetime NULL,
	[CreationDate] datetime NULL,
	[CreatedById] uniqueidentifier NULL,
	[ModificationDate] datetime NULL,
	[ModifyById] uniqueidentifier NULL,
	[AccountId] uniqueidentifier NULL,
	CONSTRAINT [PK_tblEmployeeBillingRateHistory] PRIMARY KEY ([EmployeeBillingRateHistoryId])
)
GO

CREATE TABLE [dbo].[tblEmployeePic] (
	[EmployeeId] uniqueidentifier NOT NULL,
	[Signature] image NULL,
	[Picture] image NULL,
	[AccountId] uniqueidentifier NULL,
	CONSTRAINT [PK_tblEmployeePic] PRIMARY KEY ([EmployeeId])
)
GO

CREATE TABLE [dbo].[tblEmployeeRole] (
	[EmployeeRoleId] uniqueidentifier NOT NULL,
	[EmployeeId] uniqueidentifier NULL,
	[RoleId] uniqueidentifier NULL,
	[AccountId] uniqueidentifier NULL,
	CONSTRAINT [PK_tblEmployeeRole] PRIMARY KEY ([EmployeeRoleId])
)
GO

CREATE TABLE [dbo].[tblEmployeeTimeOff] (
	[EmployeeTimeOffId] uniqueidentifier NOT NULL,
	[TimeOffTypeId] uniqueidentifier NULL,
	[StartDate] datetime NULL,
	[EndDate] datetime NULL,
	[DayOff] int NULL,
	[HoursOff] decimal(18,2) NULL,
	[Description] nvarchar(max) NULL,
	[IsTimesheet] bit NULL,
	[EmployeeId] uniqueidentifier NULL,
	[StatusId] uniqueidentifier NULL,
	[StatusChangeDate] datetime NULL,
	[CreationDate] datetime NULL,
	[CreatedById] uniqueidentifier NULL,
	[ModificationDate] datetime NULL,
	[ModifyById] uniqueidentifier NULL,
	[AccountId] uniqueidentifier NULL,
	[SubmittedDate] datetime NULL,
	[TimeOffPolicyId] uniqueidentifier NULL,
	[ProjectId] uniqueidentifier NULL,
	CONSTRAINT [PK_tblEmployeeTimeOff] PRIMARY KEY ([EmployeeTimeOffId])
)
GO

CREATE TABLE [dbo].[tblEmployeeTimeOffAproval] (
	[EmployeeTimeOffAprovalId] uniqueidentifier NOT NULL,
	[SequenceOrder] int NULL,
	[EmployeeTimeOffId] uniqueidentifier NULL,
	[ApprovedById] uniqueidentifier NULL,
	[ApprovedOn] datetime NULL,
	[RejectedById] uniqueidentifier NULL,
	[RejectedOn] datetime NULL,
	[Comments] nvarchar(max) NULL,
	[StatusId] uniqueidentifier NULL,
	[StatusChangeDate] datetime NULL,
	[CreationDate] datetime NULL,
	[CreatedById] uniqueidentifier NULL,
	[ModificationDate] datetime NULL,
	[ModifyById] uniqueidentifier NULL,
	[AccountId] uniqueidentifier NULL,
	CONSTRAINT [PK_tblEmployeeTimeOffAproval] PRIMARY KEY ([EmployeeTimeOffAprovalId])
)
GO

CREATE TABLE [dbo].[tblEmployeeTimeOffCarryFarword] (
	[EmployeeTimeOffCarryFarwordId] uniqueidentifier NOT NULL,
	[EmployeeId] uniqueidentifier NULL,
	[CarryFarwordDate] datetime NULL,
	[TimeOffTypeId] uniqueidentifier NULL,
	[OldValue] int NULL,
	[NewValue] int NULL,
	CONSTRAINT [PK_tblEmployeeTimeOffCarryFarword] PRIMARY KEY ([EmployeeTimeOffCarryFarwordId])
)
GO

CREATE TABLE [dbo].[tblEmployeeTimeOffStatus] (
	[EmployeeTimeOffStatusId] uniqueidentifier NOT NULL,
	[TimeOffPolicyDetialId] uniqueidentifier NULL,
	[EmployeeId] uniqueidentifier NULL,
	[TimeOffTypeId] uniqueidentifier NULL,
	[Earned] int NULL,
	[Consumed] int NULL,
	[CarryForward] int NULL,
	[Available] int NULL,
	[StatusId] uniqueidentifier NULL,
	[StatusChangeDate] datetime NULL,
	[LastEarnedDate] datetime NULL,
	[LastResetDate] datetime NULL,
	[CreationDate] datetime NULL,
	[CreatedById] uniqueidentifier NULL,
	[ModificationDate] datetime NULL,
	[ModifyById] uniqueidentifier NULL,
	[AccountId] uniqueidentifier NULL,
	CONSTRAINT [PK_tblEmployeeTimeOffStatus] PRIMARY KEY ([EmployeeTimeOffStatusId])
)
GO

CREATE TABLE [dbo].[tblEmployeeTimesheetSubmission] (
	[EmployeeTimesheetSubmissionId] uniqueidentifier NOT NULL,
	[EmployeeId] uniqueidentifier NULL,
	[Day31] datetime NULL,
	[Hour31] decimal(18,2) NULL,
	[Day30] datetime NULL,
	[Hour30] decimal(18,2) NULL,
	[Day29] datetime NULL,
	[Hour29] decimal(18,2) NULL,
	[Day28] datetime NULL,
	[Hour28] decimal(18,2) NULL,
	[Day27] datetime NULL,
	[Hour27] decimal(18,2) NULL,
	[Day26] datetime NULL,
	[Hour26] decimal(18,2) NULL,
	[Day25] datetime NULL,
	[Hour25] decimal(18,2) NULL,
	[Day24] datetime NULL,
	[Hour24] decimal(18,2) NULL,
	[Day23] datetime NULL,
	[Hour23] decimal(18,2) NULL,
	[Day22] datetime NULL,
	[Hour22] decimal(18,2) NULL,
	[Day21] datetime NULL,
	[Hour21] decimal(18,2) NULL,
	[Day20] datetime NULL,
	[Hour20] decimal(18,2) NULL,
	[Day19] datetime NULL,
	[Hour19] decimal(18,2) NULL,
	[Day18] datetime NULL,
	[Hour18] decimal(18,2) NULL,
	[Day17] datetime NULL,
	[Hour17] decimal(18,2) NULL,
	[Day16] datetime NULL,
	[Hour16] decimal(18,2) NULL,
	[Day15] datetime NULL,
	[Hour15] decimal(18,2) NULL,
	[Day14] datetime NULL,
	[Hour14] decimal(18,2) NULL,
	[Day13] datetime NULL,
	[Hour13] decimal(18,2) NULL,
	[Day12] datetime NULL,
	[Hour12] decimal(18,2) NULL,
	[Day11] datetime NULL,
	[Hour11] decimal(18,2) NULL,
	[Day10] datetime NULL,
	[Hour10] decimal(18,2) NULL,
	[Day9] datetime NULL,
	[Hour9] decimal(18,2) NULL,
	[Day8] datetime NULL,
	[Hour8] decimal(18,2) NULL,
	[Day7] datetime NULL,
	[Hour7] decimal(18,2) NULL,
	[Day6] datetime NULL,
	[Hour6] decimal(18,2) NULL,
	[Day5] datetime NULL,
	[Hour5] decimal(18,2) NULL,
	[Day4] datetime NULL,
	[Hour4] decimal(18,2) NULL,
	[Day3] datetime NULL,
	[Hour3] decimal(18,2) NULL,
	[Day2] datetime NULL,
	[Hour2] decimal(18,2) NULL,
	[Day1] datetime NULL,
	[Hour1] decimal(18,2) NULL,
	[AccountId] uniqueidentifier NULL,
	[DateMonth] datetime NULL,
	CONSTRAINT [PK_tblEmployeeTimesheetSubmission] PRIMARY KEY ([EmployeeTimesheetSubmissionId])
)
GO

CREATE TABLE [dbo].[tblEmployeeType] (
	[EmployeeTypeId] uniqueidentifier NOT NULL,
	[Name] nvarchar(255) NULL,
	[IsVendor] bit NULL,
	[StatusId] uniqueidentifier NULL,
	[StatusChangeDate] datetime NULL,
	[CreationDate] datetime NULL,
	[CreatedById] uniqueidentifier NULL,
	[ModificationDate] datetime NULL,
	[ModifyById] uniqueidentifier NULL,
	[AccountId] uniqueidentifier NULL,
	[ID] int NULL,
	CONSTRAINT [PK_tblEmployeeType] PRIMARY KEY ([EmployeeTypeId])
)
GO

CREATE TABLE [dbo].[tblExpense] (
	[ExpenseId] uniqueidentifier NOT NULL,
	[ID] int NULL,
	[Name] nvarchar(255) NULL,
	[ExpenseTypeId] uniqueidentifier NULL,
	[DefaultExpenseRate] decimal(18,2) NULL,
	[DisabledEditingOfRate] bit NULL,
	[Billable] bit NULL,
	[StatusId] uniqueidentifier NULL,
	[StatusChangeDate] datetime NULL,
	[CreationDate] datetime NULL,
	[CreatedById] uniqueidentifier NULL,
	[ModificationDate] datetime NULL,
	[ModifyById] uniqueidentifier NULL,
	[AccountId] uniqueidentifier NULL,
	CONSTRAINT [PK_tblExpense] PRIMARY KEY ([ExpenseId])
)
GO

CREATE TABLE [dbo].[tblExpenseSetup] (
	[ExpenseSetupId] uniqueidentifier NULL,
	[ShowClientInExpenseSheet] bit NULL,
	[ShowTaskinExpenseSheet] bit NULL,
	[ExpenseSheetPrintFooter] nvarchar(max) NULL,
	[StatusId] uniqueidentifier NULL,
	[StatusChangeDate] datetime NULL,
	[CreationDate] datetime NULL,
	[CreatedById] uniqueidentifier NULL,
	[ModificationDate] datetime NULL,
	[ModifyById] uniqueidentifier NULL,
	[AccountId] uniqueidentifier NOT NULL,
	CONSTRAINT [PK_tblExpenseSetup] PRIMARY KEY ([AccountId])
)
GO

CREATE TABLE [dbo].[tblExpenseType] (
	[ExpenseTypeId] uniqueidentifier NOT NULL,
	[ID] int NULL,
	[Name] nvarchar(255) NULL,
	[TaxCodeId] uniqueidentifier NULL,
	[IsShowQuantity] bit NULL,
	[QuantityCaption] nvarchar(255) NULL,
	[StatusId] uniqueidentifier NULL,
	[StatusChangeDate] datetime NULL,
	[CreationDate] datetime NULL,
	[CreatedById] uniqueidentifier NULL,
	[ModificationDate] datetime NULL,
	[ModifyById] uniqueidentifier NULL,
	[AccountId] uniqueidentifier NULL,
	CONSTRAINT [PK_tblExpenseType] PRIMARY KEY ([ExpenseTypeId])
)
GO

CREATE TABLE [dbo].[tblFeature] (
	[FeatureId] uniqueidentifier NOT NULL,
	[Name] nvarchar(255) NULL,
	CONSTRAINT [PK_tblFeature] PRIMARY KEY ([FeatureId])
)
GO

CREATE TABLE [dbo].[tblFeatureAccount] (
	[FeatureAccountId] uniqueidentifier NOT NULL,
	[FeatureId] uniqueidentifier NULL,
	[AccountId] uniqueidentifier NULL,
	CONSTRAINT [PK_tblFeatureAccount] PRIMARY KEY ([FeatureAccountId])
)
GO

CREATE TABLE [dbo].[tblFile] (
	[FileId] uniqueidentifier NOT NULL,
	[FileName] nvarchar(255) NULL,
	[Description] nvarchar(max) NULL,
	CONSTRAINT [PK_tblFile] PRIMARY KEY ([FileId])
)
GO

CREATE TABLE [dbo].[tblFormatType] (
	[FormatTypeID] uniqueidentifier NOT NULL,
	[Name] nvarchar(255) NULL,
	[ruName] nvarchar(255) NULL,
	CONSTRAINT [PK_tblFormatType] PRIMARY KEY ([FormatTypeID])
)
GO

CREATE TABLE [dbo].[tblGeneralPreferences] (
	[GeneralPreferencesId] uniqueidentifier NULL,
	[EnablePasswordComplexity] bit NULL,
	[Logo] image NULL,
	[LockSubmittedRecords] bit NULL,
	[LockInApprovalApprovedRecords] bit NULL,
	[UseElectronicSignature] bit NULL,
	[ShowAdditionalDepartmentInformationInEmployee] bit NULL,
	[ShowEmployeeNameWithCode] bit NULL,
	[ShowDisableEmployeesInReport] bit NULL,
	[PasswordExpiryPeriod] int NULL,
	[ScheduledEmailSentTime] time(7) NULL,
	[SessionTimeOut] int NULL,
	[PageSizeId] uniqueidentifier NULL,
	[CurrencySymbol] uniqueidentifier NULL,
	[FromEmailAddress] nvarchar(255) NULL,
	[StandardandFormatId] uniqueidentifier NULL,
	[ShowCompanyOwnLogo] bit NULL,
	[StatusId] uniqueidentifier NULL,
	[StatusChangeDate] datetime NULL,
	[CreationDate] datetime NULL,
	[CreatedById] uniqueidentifier NULL,
	[ModificationDate] datetime NULL,
	[ModifyById] uniqueidentifier NULL,
	[AccountId] uniqueidentifier NOT NULL,
	CONSTRAINT [PK_tblGeneralPreferences] PRIMARY KEY ([AccountId])
)
GO

CREATE TABLE [dbo].[tblHoliday] (
	[HolidayId] uniqueidentifier NOT NULL,
	[HolidayDate] datetime NULL,
	[Description] nvarchar(max) NULL,
	[HolidayTypeId] uniqueidentifier NULL,
	[StatusId] uniqueidentifier NULL,
	[StatusChangeDate] datetime NULL,
	[CreationDate] datetime NULL,
	[CreatedById] uniqueidentifier NULL,
	[ModificationDate] datetime NULL,
	[ModifyById] uniqueidentifier NULL,
	[AccountId] uniqueidentifier NULL,
	CONSTRAINT [PK_tblHoliday] PRIMARY KEY ([HolidayId])
)
GO

CREATE TABLE [dbo].[tblHolidayType] (
	[HolidayTypeId] uniqueidentifier NOT NULL,
	[Name] nvarchar(255) NULL,
	[StatusId] uniqueidentifier NULL,
	[StatusChangeDate] datetime NULL,
	[CreationDate] datetime NULL,
	[CreatedById] uniqueidentifier NULL,
	[ModificationDate] datetime NULL,
	[ModifyById] uniqueidentifier NULL,
	[AccountId] uniqueidentifier NULL,
	CONSTRAINT [PK_tblHolidayType] PRIMARY KEY ([HolidayTypeId])
)
GO

CREATE TABLE [dbo].[tblInvoice] (
	[InvoiceId] uniqueidentifier NOT NULL,
	[ProjectId] uniqueidentifier NULL,
	[TaskId] uniqueidentifier NULL,
	[InvoiceDate] datetime NULL,
	[GrandTotal] decimal(18,2) NULL,
	[Tax2] decimal(18,2) NULL,
	[Tax1] decimal(18,2) NULL,
	[SubTotal] decimal(18,2) NULL,
	[Description] nvarchar(max) NULL,
	[ClientId] uniqueidentifier NULL,
	[PONumber] nvarchar(255) NULL,
	[InvoiceNo] int NULL,
	[StatusId] uniqueidentifier NULL,
	[StatusChangeDate] datetime NULL,
	[CreationDate] datetime NULL,
	[CreatedById] uniqueidentifier NULL,
	[ModificationDate] datetime NULL,
	[ModifyById] uniqueidentifier NULL,
	[AccountId] uniqueidentifier NULL,
	[CurrencyId] uniqueidentifier NULL,
	CONSTRAINT [PK_tblInvoice] PRIMARY KEY ([InvoiceId])
)
GO

CREATE TABLE [dbo].[tblInvoiceBillingType] (
	[InvoiceBillingTypeId] uniqueidentifier NOT NULL,
	[Name] nvarchar(255) NULL,
	[ruName] nvarchar(255) NULL,
	CONSTRAINT [PK_tblInvoiceBillingType] PRIMARY KEY ([InvoiceBillingTypeId])
)
GO

CREATE TABLE [dbo].[tblInvoiceExpense] (
	[InvoiceExpenseId] uniqueidentifier NOT NULL,
	[InvoiceId] uniqueidentifier NULL,
	[ProjectId] uniqueidentifier NULL,
	[ExpenseId] uniqueidentifier NULL,
	[Description] nvarchar(max) NULL,
	[ExpenseTypeId] uniqueidentifier NULL,
	[BillableAmount] decimal(18,2) NULL,
	[TaxCode1Id] uniqueidentifier NULL,
	[TaxCodeId] uniqueidentifier NULL,
	[ActualAmount] decimal(18,2) NULL,
	[StatusId] uniqueidentifier NULL,
	[StatusChangeDate] datetime NULL,
	[CreationDate] datetime NULL,
	[CreatedById] uniqueidentifier NULL,
	[ModificationDate] datetime NULL,
	[ModifyById] uniqueidentifier NULL,
	[AccountId] uniqueidentifier NULL,
	[AccountExpenseId] uniqueidentifier NULL,
	CONSTRAINT [PK_tblInvoiceExpense] PRIMARY KEY ([InvoiceExpenseId])
)
GO

CREATE TABLE [dbo].[tblInvoiceReceivable] (
	[InvoiceReceivableId] uniqueidentifier NOT NULL,
	[InvoiceId] uniqueidentifier NULL,
	[TotalAmount] decimal(18,2) NULL,
	[ReceiveAmount] decimal(18,2) NULL,
	[BalanceAmount] decimal(18,2) NULL,
	[PaymentRecevied] bit NULL,
	[StatusId] uniqueidentifier NULL,
	[StatusChangeDate] datetime NULL,
	[CreationDate] datetime NULL,
	[CreatedById] uniqueidentifier NULL,
	[ModificationDate] datetime NULL,
	[ModifyById] uniqueidentifier NULL,
	[AccountId] uniqueidentifier NULL,
	CONSTRAINT [PK_tblInvoiceReceivable] PRIMARY KEY ([InvoiceReceivableId])
)
GO

CREATE TABLE [dbo].[tblInvoiceSetup] (
	[InvoiceSetupId] uniqueidentifier NULL,
	[ShowProjectNameInInvoiceReport] bit NULL,
	[ShowBillingRateInInvoiceReport] bit NULL,
	[ShowEntryDateInInvoiceReport] bit NULL,
	[ShowEmployeeNameInInvoiceReport] bit NULL,
	[ShowWorkTypeInInvoiceDescription] bit NULL,
	[RoundOffTaxValueInInvoice] bit NULL,
	[InvoiceNoPrefix] nvarchar(255) NULL,
	[InvoiceBillingTypeId] uniqueidentifier NULL,
	[InvoiceFooter] nvarchar(max) NULL,
	[StatusId] uniqueidentifier NULL,
	[StatusChangeDate] datetime NULL,
	[CreationDate] datetime NULL,
	[CreatedById] uniqueidentifier NULL,
	[ModificationDate] datetime NULL,
	[ModifyById] uniqueidentifier NULL,
	[AccountId] uniqueidentifier NOT NULL,
	CONSTRAINT [PK_tblInvoiceSetup] PRIMARY KEY ([AccountId])
)
GO

CREATE TABLE [dbo].[tblInvoiceTimesheet] (
	[TimesheetDate] datetime NULL,
	[EmployeeId] uniqueidentifier NULL,
	[InvoiceTimesheetId] uniqueidentifier NOT NULL,
	[InvoiceId] uniqueidentifier NULL,
	[ProjectId] uniqueidentifier NULL,
	[TaskId] uniqueidentifier NULL,
	[Description] nvarchar(max) NULL,
	[ActualBillingRate] decimal(18,2) NULL,
	[BillingRate] decimal(18,2) NULL,
	[BillHours] decimal(18,2) NULL,
	[ActualHours] decimal(18,2) NULL,
	[TaxCodeId1] uniqueidentifier NULL,
	[TaxCodeId] uniqueidentifier NULL,
	[TotalAmount] decimal(18,2) NULL,
	[StatusId] uniqueidentifier NULL,
	[StatusChangeDate] datetime NULL,
	[CreationDate] datetime NULL,
	[CreatedById] uniqueidentifier NULL,
	[ModificationDate] datetime NULL,
	[ModifyById] uniqueidentifier NULL,
	[AccountId] uniqueidentifier NULL,
	CONSTRAINT [PK_tblInvoiceTimesheet] PRIMARY KEY ([InvoiceTimesheetId])
)
GO

CREATE TABLE [dbo].[tblLanguage] (
	[LanguageId] uniqueidentifier NOT NULL,
	[Name] nvarchar(255) NULL,
	[Culture] nvarchar(255) NULL,
	CONSTRAINT [PK_tblLanguage] PRIMARY KEY ([LanguageId])
)
GO

CREATE TABLE [dbo].[tblLicense] (
	[LicenseId] uniqueidentifier NOT NULL,
	[InitialKey] nvarchar(max) NULL,
	[FinalKey] nvarchar(max) NULL,
	[License_ProductId] int NULL,
	[License_ProductName] nvarchar(255) NULL,
	[License_ProductKey] nvarchar(255) NULL,
	[License_VersionMajor] int NULL,
	[License_VersionMinner] int NULL,
	[License_ClientMacAddress] nvarchar(255) NULL,
	[StatusId] uniqueidentifier NULL,
	[StatusChangeDate] datetime NULL,
	[CreationDate] datetime NULL,
	[CreatedById] uniqueidentifier NULL,
	[ModificationDate] datetime NULL,
	[LocalSystemDate] datetime NULL,
	[ModifyById] uniqueidentifier NULL,
	[AccountId] uniqueidentifier NULL,
	CONSTRAINT [PK_tblLicense] PRIMARY KEY ([LicenseId])
)
GO

CREATE TABLE [dbo].[tblLocation] (
	[LocationId] uniqueidentifier NOT NULL,
	[ID] int NULL,
	[Name] nvarchar(255) NULL,
	[StatusId] uniqueidentifier NULL,
	[StatusChangeDate] datetime NULL,
	[CreationDate] datetime NULL,
	[CreatedById] uniqueidentifier NULL,
	[ModificationDate] datetime NULL,
	[ModifyById] uniqueidentifier NULL,
	[AccountId] uniqueidentifier NULL,
	CONSTRAINT [PK_tblLocation] PRIMARY KEY ([LocationId])
)
GO

CREATE TABLE [dbo].[tblMenuGroup] (
	[MenuGroupId] uniqueidentifier NOT NULL,
	[Name] nvarchar(255) NULL,
	[Description] nvarchar(max) NULL,
	[ruName] nvarchar(255) NULL,
	[ruDescription] nvarchar(max) NULL,
	[SequenceOrder] int NULL,
	CONSTRAINT [PK_tblMenuGroup] PRIMARY KEY ([MenuGroupId])
)
GO

CREATE TABLE [dbo].[tblMenuItem] (
	[MenuItemId] uniqueidentifier NOT NULL,
	[ruName] nvarchar(255) NULL,
	[ruDescription] nvarchar(max) NULL,
	[ParentMenuItemId] uniqueidentifier NULL,
	[Name] nvarchar(255) NULL,
	[Description] nvarchar(max) NULL,
	[SequenceOrder] int NULL,
	[MenuGroupId] uniqueidentifier NULL,
	[FileId] uniqueidentifier NULL,
	CONSTRAINT [PK_tblMenuItem] PRIMARY KEY ([MenuItemId])
)
GO

CREATE TABLE [dbo].[tblMonthlyPackage] (
	[MonthlyPackageId] uniqueidentifier NOT NULL,
	[Name] nvarchar(255) NULL,
	[ruName] nvarchar(255) NULL,
	[OrderBy] int NULL,
	CONSTRAINT [PK_tblMonthlyPackage] PRIMARY KEY ([MonthlyPackageId])
)
GO

CREATE TABLE [dbo].[tblOrganization] (
	[OrganizationId] uniqueidentifier NULL,
	[Name] nvarchar(255) NULL,
	[Email] nvarchar(255) NULL,
	[Address1] nvarchar(255) NULL,
	[Address2] nvarchar(255) NULL,
	[ZipCode] nvarchar(255) NULL,
	[City] nvarchar(255) NULL,
	[CountryId] uniqueidentifier NULL,
	[Telephones] nvarchar(255) NULL,
	[Fax] nvarchar(255) NULL,
	[TimeZoneId] uniqueidentifier NULL,
	[StatusId] uniqueidentifier NULL,
	[StatusChangeDate] datetime NULL,
	[CreatedById] uniqueidentifier NULL,
	[ModificationDate] datetime NULL,
	[ModifyById] uniqueidentifier NULL,
	[AccountId] uniqueidentifier NOT NULL,
	[CreationDate] datetime NULL,
	[Telephone] nvarchar(255) NULL,
	CONSTRAINT [PK_tblOrganization] PRIMARY KEY ([AccountId])
)
GO

CREATE TABLE [dbo].[tblOutgoingMessage] (
	[OutgoingMessageId] uniqueidentifier NOT NULL,
	[EmailTemplateId] uniqueidentifier NULL,
	[RecipientId] uniqueidentifier NULL,
	[RecipientTypeId] uniqueidentifier NULL,
	[SendTime] datetime NULL,
	[ParameterString] nvarchar(max) NULL,
	[AccountId] uniqueidentifier NULL,
	CONSTRAINT [PK_tblOutgoingMessage] PRIMARY KEY ([OutgoingMessageId])
)
GO

CREATE TABLE [dbo].[tblPackage] (
	[PackageId] uniqueidentifier NOT NULL,
	[Name] nvarchar(255) NULL,
	[ruName] nvarchar(255) NULL,
	[NumberOfUser] int NULL,
	[AccountTypeId] uniqueidentifier NULL,
	CONSTRAINT [PK_tblPackage] PRIMARY KEY ([PackageId])
)
GO

CREATE TABLE [dbo].[tblPageSize] (
	[PageSizeId] uniqueidentifier NOT NULL,
	[Size] int NULL,
	CONSTRAINT [PK_tblPageSize] PRIMARY KEY ([PageSizeId])
)
GO

CREATE TABLE [dbo].[tblPaymentMethod] (
	[PaymentMethodId] uniqueidentifier NOT NULL,
	[ID] int NULL,
	[Name] nvarchar(255) NULL,
	[StatusId] uniqueidentifier NULL,
	[StatusChangeDate] datetime NULL,
	[CreationDate] datetime NULL,
	[CreatedById] uniqueidentifier NULL,
	[ModificationDate] datetime NULL,
	[ModifyById] uniqueidentifier NULL,
	[AccountId] uniqueidentifier NULL,
	CONSTRAINT [PK_tblPaymentMethod] PRIMARY KEY ([PaymentMethodId])
)
GO

CREATE TABLE [dbo].[tblPermission] (
	[PermissionId] uniqueidentifier NOT NULL,
	[Name] nvarchar(255) NULL,
	[Description] nvarchar(max) NULL,
	CONSTRAINT [PK_tblPermission] PRIMARY KEY ([PermissionId])
)
GO

CREATE TABLE [dbo].[tblPrefix] (
	[PrefixId] uniqueidentifier NOT NULL,
	[Name] nvarchar(255) NULL,
	[ruName] nvarchar(255) NULL,
	CONSTRAINT [PK_tblPrefix] PRIMARY KEY ([PrefixId])
)
GO

CREATE TABLE [dbo].[tblPriority] (
	[PriorityId] uniqueidentifier NOT NULL,
	[ID] int NULL,
	[Name] nvarchar(255) NULL,
	[PriorityOrder] int NULL,
	[StatusId] uniqueidentifier NULL,
	[StatusChangeDate] datetime NULL,
	[CreationDate] datetime NULL,
	[CreatedById] uniqueidentifier NULL,
	[ModificationDate] datetime NULL,
	[ModifyById] uniqueidentifier NULL,
	[AccountId] uniqueidentifier NULL,
	CONSTRAINT [PK_tblPriority] PRIMARY KEY ([PriorityId])
)
GO

CREATE TABLE [dbo].[tblProject] (
	[ProjectId] uniqueidentifier NOT NULL,
	[ID] int NULL,
	[ProjectTypeId] uniqueidentifier NULL,
	[ClientId] uniqueidentifier NULL,
	[ClientContactId] uniqueidentifier NULL,
	[ClientDepartmentId] uniqueidentifier NULL,
	[ProjectCode] nvarchar(255) NULL,
	[ProjectName] nvarchar(255) NULL,
	[ProjectDescription] nvarchar(max) NULL,
	[StartDate] datetime NULL,
	[DueDate] datetime NULL,
	[ProjectStatusId] uniqueidentifier NULL,
	[TeamLeadId] uniqueidentifier NULL,
	[ProjectManagerId] uniqueidentifier NULL,
	[TimesheetApprovalTypeId] uniqueidentifier NULL,
	[ExpenseApprovalTypeId] uniqueidentifier NULL,
	[Duration] int NULL,
	[Completed] bit NULL,
	[DefaultBillingRate] decimal(18,2) NULL,
	[ProjectBillingTypeId] uniqueidentifier NULL,
	[BillingRateTypeId] uniqueidentifier NULL,
	[StatusId] uniqueidentifier NULL,
	[StatusChangeDate] datetime NULL,
	[CreationDate] datetime NULL,
	[CreatedById] uniqueidentifier NULL,
	[ModificationDate] datetime NULL,
	[ModifyById] uniqueidentifier NULL,
	[AccountId] uniqueidentifier NULL,
	[TimesheetTypeId] uniqueidentifier NULL,
	CONSTRAINT [PK_tblProject] PRIMARY KEY ([ProjectId])
)
GO

CREATE TABLE [dbo].[tblProjectAttachment] (
	[ProjectAttachmentId] uniqueidentifier NOT NULL,
	[ProjectId] uniqueidentifier NULL,
	[FileName] nvarchar(255) NULL,
	[ContentType] nvarchar(255) NULL,
	[Size] bigint NULL,
	[Data] image NULL,
	[ID] int NULL,
	[Comments] nvarchar(max) NULL,
	[StatusId] uniqueidentifier NULL,
	[StatusChangeDate] datetime NULL,
	[CreationDate] datetime NULL,
	[CreatedById] uniqueidentifier NULL,
	[ModificationDate] datetime NULL,
	[ModifyById] uniqueidentifier NULL,
	[AccountId] uniqueidentifier NULL,
	CONSTRAINT [PK_tblProjectAttachment] PRIMARY KEY ([ProjectAttachmentId])
)
GO

CREATE TABLE [dbo].[tblProjectBillingType] (
	[ProjectBillingTypeId] uniqueidentifier NOT NULL,
	[Name] nvarchar(255) NULL,
	CONSTRAINT [PK_tblProjectBillingType] PRIMARY KEY ([ProjectBillingTypeId])
)
GO

CREATE TABLE [dbo].[tblProjectEmployeeBillingRateHistory] (
	[ProjectEmployeeBillingRateHistoryId] uniqueidentifier NOT NULL,
	[EmployeeId] uniqueidentifier NULL,
	[WorkTypeId] uniqueidentifier NULL,
	[BillingRate] decimal(18,2) NULL,
	[ProjectId] uniqueidentifier NULL,
	[EmployeeRate] decimal(18,2) NULL,
	[StartDate] datetime NULL,
	[EnadDate] datetime NULL,
	[StatusId] uniqueidentifier NULL,
	[StatusChangeDate] datetime NULL,
	[CreationDate] datetime NULL,
	[CreatedById] uniqueidentifier NULL,
	[ModificationDate] datetime NULL,
	[ModifyById] uniqueidentifier NULL,
	[AccountId] uniqueidentifier NULL,
	CONSTRAINT [PK_tblProjectEmployeeBillingRateHistory] PRIMARY KEY ([ProjectEmployeeBillingRateHistoryId])
)
GO

CREATE TABLE [dbo].[tblProjectEmployeeRate] (
	[ProjectEmployeeRateId] uniqueidentifier NOT NULL,
	[WorkTypeId] uniqueidentifier NULL,
	[ProjectId] uniqueidentifier NULL,
	[StatusId] uniqueidentifier NULL,
	[StatusChangeDate] datetime NULL,
	[CreationDate] datetime NULL,
	[CreatedById] uniqueidentifier NULL,
	[ModificationDate] datetime NULL,
	[ModifyById] uniqueidentifier NULL,
	[AccountId] uniqueidentifier NULL,
	[WorkingTypeId] uniqueidentifier NULL,
	[EmployeeId] uniqueidentifier NULL,
	[Name] nvarchar(255) NULL,
	CONSTRAINT [PK_tblProjectEmployeeRate] PRIMARY KEY ([ProjectEmployeeRateId])
)
GO

CREATE TABLE [dbo].[tblProjectEmployeeRateDetail] (
	[ProjectEmployeeRateDetailId] uniqueidentifier NOT NULL,
	[ProjectEmployeeRateId] uniqueidentifier NULL,
	[BillingRateCurrencyId] uniqueidentifier NULL,
	[BillingRate] decimal(18,2) NULL,
	[EmployeeRate] decimal(18,2) NULL,
	[ProjectId] uniqueidentifier NULL,
	[EmployeeId] uniqueidentifier NULL,
	[StartDate] datetime NULL,
	[EndDate] datetime NULL,
	[StatusId] uniqueidentifier NULL,
	[StatusChangeDate] datetime NULL,
	[CreationDate] datetime NULL,
	[CreatedById] uniqueidentifier NULL,
	[ModificationDate] datetime NULL,
	[ModifyById] uniqueidentifier NULL,
	[AccountId] uniqueidentifier NULL,
	[Selected] bit NULL,
	[EmployeeRateCurrencyId] uniqueidentifier NULL,
	CONSTRAINT [PK_tblProjectEmployeeRateDetail] PRIMARY KEY ([ProjectEmployeeRateDetailId])
)
GO

CREATE TABLE [dbo].[tblProjectMilestone] (
	[ProjectMilestoneId] uniqueidentifier NOT NULL,
	[ID] int NULL,
	[MilestoneDate] datetime NULL,
	[MilestoneDescription] nvarchar(max) NULL,
	[Comments] nvarchar(max) NULL,
	[Completed] bit NULL,
	[ProjectId] uniqueidentifier NULL,
	[StatusId] uniqueidentifier NULL,
	[StatusChangeDate] datetime NULL,
	[CreationDate] datetime NULL,
	[CreatedById] uniqueidentifier NULL,
	[ModificationDate] datetime NULL,
	[ModifyById] uniqueidentifier NULL,
	[AccountId] uniqueidentifier NULL,
	CONSTRAINT [PK_tblProjectMilestone] PRIMARY KEY ([ProjectMilestoneId])
)
GO

CREATE TABLE [dbo].[tblProjectRole] (
	[ProjectRoleId] uniqueidentifier NOT NULL,
	[LDAPRole] nvarchar(255) NULL,
	[Name] nvarchar(255) NULL,
	[StatusId] uniqueidentifier NULL,
	[StatusChangeDate] datetime NULL,
	[CreationDate] datetime NULL,
	[CreatedById] uniqueidentifier NULL,
	[ModificationDate] datetime NULL,
	[ModifyById] uniqueidentifier NULL,
	[AccountId] uniqueidentifier NULL,
	CONSTRAINT [PK_tblProjectRole] PRIMARY KEY ([ProjectRoleId])
)
GO

CREATE TABLE [dbo].[tblProjectRoleBillingRateHistory] (
	[ProjectRoleBillingRateHistoryId] uniqueidentifier NOT NULL,
	[ProjectId] uniqueidentifier NULL,
	[ProjectRoleId] uniqueidentifier NULL,
	[WorkTypeId] uniqueidentifier NULL,
	[BillingRate] decimal(18,2) NULL,
	[EmployeeRate] decimal(18,2) NULL,
	[StartDate] datetime NULL,
	[EnadDate] datetime NULL,
	[StatusId] uniqueidentifier NULL,
	[StatusChangeDate] datetime NULL,
	[CreationDate] datetime NULL,
	[CreatedById] uniqueidentifier NULL,
	[ModificationDate] datetime NULL,
	[ModifyById] uniqueidentifier NULL,
	[AccountId] uniqueidentifier NULL,
	CONSTRAINT [PK_tblProjectRoleBillingRateHistory] PRIMARY KEY ([ProjectRoleBillingRateHistoryId])
)
GO

CREATE TABLE [dbo].[tblProjectRoleEmployee] (
	[Selected] bit NULL,
	[ProjectRoleEmployeeId] uniqueidentifier NOT NULL,
	[ProjectId] uniqueidentifier NULL,
	[ProjectRoleId] uniqueidentifier NULL,
	[EmployeeId] uniqueidentifier NULL,
	[StatusId] uniqueidentifier NULL,
	[StatusChangeDate] datetime NULL,
	[CreationDate] datetime NULL,
	[CreatedById] uniqueidentifier NULL,
	[ModificationDate] datetime NULL,
	[ModifyById] uniqueidentifier NULL,
	[AccountId] uniqueidentifier NULL,
	CONSTRAINT [PK_tblProjectRoleEmployee] PRIMARY KEY ([ProjectRoleEmployeeId])
)
GO

CREATE TABLE [dbo].[tblProjectRoleRate] (
	[ProjectId] uniqueidentifier NULL,
	[ProjectRoleRateId] uniqueidentifier NOT NULL,
	[WorkingTypeId] uniqueidentifier NULL,
	[StatusId] uniqueidentifier NULL,
	[StatusChangeDate] datetime NULL,
	[CreationDate] datetime NULL,
	[CreatedById] uniqueidentifier NULL,
	[ModificationDate] datetime NULL,
	[ModifyById] uniqueidentifier NULL,
	[AccountId] uniqueidentifier NULL,
	[Name] nvarchar(255) NULL,
	CONSTRAINT [PK_tblProjectRoleRate] PRIMARY KEY ([ProjectRoleRateId])
)
GO

CREATE TABLE [dbo].[tblProjectRoleRateDetail] (
	[ProjectRoleRateDetailId] uniqueidentifier NOT NULL,
	[ProjectRoleRateId] uniqueidentifier NULL,
	[ProjectRoleId] uniqueidentifier NULL,
	[NumberOfResources] int NULL,
	[BillingRateCurrencyId] uniqueidentifier NULL,
	[BillingRate] decimal(18,2) NULL,
	[EmployeeRateCurrencyId] uniqueidentifier NULL,
	[EmployeeRate] decimal(18,2) NULL,
	[Selected] bit NULL,
	[StartDate] datetime NULL,
	[EndDate] datetime NULL,
	[StatusId] uniqueidentifier NULL,
	[StatusChangeDate] datetime NULL,
	[CreationDate] datetime NULL,
	[CreatedById] uniqueidentifier NULL,
	[ModificationDate] datetime NULL,
	[ModifyById] uniqueidentifier NULL,
	[AccountId] uniqueidentifier NULL,
	CONSTRAINT [PK_tblProjectRoleRateDetail] PRIMARY KEY ([ProjectRoleRateDetailId])
)
GO

CREATE TABLE [dbo].[tblProjectSetup] (
	[ProjectSetupId] uniqueidentifier NULL,
	[AutoGenerateProjectCode] bit NULL,
	[ShowCompletedProjectInProjectList] bit NULL,
	[ShowClientDepartmentInProject] bit NULL,
	[IncludeCurrentYearInProjectCode] bit NULL,
	[AutomaticallyIncludeAdministratorInProjectTeam] bit NULL,
	[ShowDisableProjectInReport] bit NULL,
	[ProjectTemplateMandatory] bit NULL,
	[ProjectCodePrefix] nvarchar(255) NULL,
	[StatusId] uniqueidentifier NULL,
	[StatusChangeDate] datetime NULL,
	[CreationDate] datetime NULL,
	[CreatedById] uniqueidentifier NULL,
	[ModificationDate] datetime NULL,
	[ModifyById] uniqueidentifier NULL,
	[AccountId] uniqueidentifier NOT NULL,
	CONSTRAINT [PK_tblProjectSetup] PRIMARY KEY ([AccountId])
)
GO

CREATE TABLE [dbo].[tblProjectTeam] (
	[ProjectTeamId] uniqueidentifier NOT NULL,
	[ProjectId] uniqueidentifier NULL,
	[EmployeeId] uniqueidentifier NULL,
	[StatusId] uniqueidentifier NULL,
	[StatusChangeDate] datetime NULL,
	[CreationDate] datetime NULL,
	[CreatedById] uniqueidentifier NULL,
	[ModificationDate] datetime NULL,
	[ModifyById] uniqueidentifier NULL,
	[AccountId] uniqueidentifier NULL,
	CONSTRAINT [PK_tblProjectTeam] PRIMARY KEY ([ProjectTeamId])
)
GO

CREATE TABLE [dbo].[tblProjectType] (
	[ProjectTypeId] uniqueidentifier NOT NULL,
	[ID] int NULL,
	[Name] nvarchar(255) NULL,
	[StatusId] uniqueidentifier NULL,
	[StatusChangeDate] datetime NULL,
	[CreationDate] datetime NULL,
	[CreatedById] uniqueidentifier NULL,
	[ModificationDate] datetime NULL,
	[ModifyById] uniqueidentifier NULL,
	[AccountId] uniqueidentifier NULL,
	CONSTRAINT [PK_tblProjectType] PRIMARY KEY ([ProjectTypeId])
)
GO

CREATE TABLE [dbo].[tblRecipientType] (
	[RecipientTypeId] uniqueidentifier NOT NULL,
	[Name] nvarchar(255) NULL,
	CONSTRAINT [PK_tblRecipientType] PRIMARY KEY ([RecipientTypeId])
)
GO

CREATE TABLE [dbo].[tblResetAt] (
	[ResetAtId] uniqueidentifier NOT NULL,
	[Name] nvarchar(255) NULL,
	[SortOrder] tinyint NULL,
	CONSTRAINT [PK_tblResetAt] PRIMARY KEY ([ResetAtId])
)
GO

CREATE TABLE [dbo].[tblRole] (
	[RoleId] uniqueidentifier NOT NULL,
	[Name] nvarchar(255) NULL,
	[Abreviation] nvarchar(255) NULL,
	[LDAPRole] nvarchar(255) NULL,
	[IsVendor] bit NULL,
	CONSTRAINT [PK_tblRole] PRIMARY KEY ([RoleId])
)
GO

CREATE TABLE [dbo].[tblRoleFile] (
	[RoleFileId] uniqueidentifier NOT NULL,
	[RoleId] uniqueidentifier NULL,
	[FileId] uniqueidentifier NULL,
	CONSTRAINT [PK_tblRoleFile] PRIMARY KEY ([RoleFileId])
)
GO

CREATE TABLE [dbo].[tblRoleFilePermission] (
	[RoleFilePermissionId] uniqueidentifier NOT NULL,
	[PermissionId] uniqueidentifier NULL,
	[RoleFileId] uniqueidentifier NULL,
	CONSTRAINT [PK_tblRoleFilePermission] PRIMARY KEY ([RoleFilePermissionId])
)
GO

CREATE TABLE [dbo].[tblRoleMenuItem] (
	[RoleMenuItemId] uniqueidentifier NOT NULL,
	[MenuItemId] uniqueidentifier NULL,
	[RoleId] uniqueidentifier NULL,
	CONSTRAINT [PK_tblRoleMenuItem] PRIMARY KEY ([RoleMenuItemId])
)
GO

CREATE TABLE [dbo].[tblRoleType] (
	[RoleTypeId] uniqueidentifier NOT NULL,
	[Name] nvarchar(255) NULL,
	CONSTRAINT [PK_tblRoleType] PRIMARY KEY ([RoleTypeId])
)
GO

CREATE TABLE [dbo].[tblSentMail] (
	[SentMailId] uniqueidentifier NOT NULL,
	[RecipientId] uniqueidentifier NULL,
	[RecipientTypeId] uniqueidentifier NULL,
	[Subject] nvarchar(max) NULL,
	[Body] nvarchar(max) NULL,
	[SentDateTime] datetime NULL,
	[SentToAllUsers] bit NULL,
	[EmailAddresses] nvarchar(max) NULL,
	[AccountId] uniqueidentifier NULL,
	CONSTRAINT [PK_tblSentMail] PRIMARY KEY ([SentMailId])
)
GO

CREATE TABLE [dbo].[tblShowAdditionalProjectInformationTypeinTimesheet] (
	[ShowAdditionalProjectInformationTypeinTimesheetId] uniqueidentifier NOT NULL,
	[Name] nvarchar(255) NULL,
	[ruName] nvarchar(255) NULL,
	CONSTRAINT [PK_tblShowAdditionalProjectInformationTypeinTimesheet] PRIMARY KEY ([ShowAdditionalProjectInformationTypeinTimesheetId])
)
GO

CREATE TABLE [dbo].[tblShowAdditionalTaskInformationTypeinTimesheet] (
	[ShowAdditionalTaskInformationTypeinTimesheetId] uniqueidentifier NOT NULL,
	[Name] nvarchar(255) NULL,
	[ruName] nvarchar(255) NULL,
	CONSTRAINT [PK_tblShowAdditionalTaskInformationTypeinTimesheet] PRIMARY KEY ([ShowAdditionalTaskInformationTypeinTimesheetId])
)
GO

CREATE TABLE [dbo].[tblShowCostCenterInTimesheetBy] (
	[ShowCostCenterInTimesheetById] uniqueidentifier NOT NULL,
	[Name] nvarchar(255) NULL,
	[ruName] nvarchar(255) NULL,
	CONSTRAINT [PK_tblShowCostCenterInTimesheetBy] PRIMARY KEY ([ShowCostCenterInTimesheetById])
)
GO

CREATE TABLE [dbo].[tblShowTimeOffTypesBy] (
	[ShowTimeOffTypesById] uniqueidentifier NOT NULL,
	[Name] nvarchar(255) NULL,
	[ruName] nvarchar(255) NULL,
	CONSTRAINT [PK_tblShowTimeOffTypesBy] PRIMARY KEY ([ShowTimeOffTypesById])
)
GO

CREATE TABLE [dbo].[tblSortTaskBy] (
	[SortTaskById] uniqueidentifier NOT NULL,
	[Name] nvarchar(255) NULL,
	[ruName] nvarchar(255) NULL,
	CONSTRAINT [PK_tblSortTaskBy] PRIMARY KEY ([SortTaskById])
)
GO

CREATE TABLE [dbo].[tblSortTimesheetBy] (
	[SortTimesheetById] uniqueidentifier NOT NULL,
	[Name] nvarchar(255) NULL,
	[ruName] nvarchar(255) NULL,
	CONSTRAINT [PK_tblSortTimesheetBy] PRIMARY KEY ([SortTimesheetById])
)
GO

CREATE TABLE [dbo].[tblStandardFormat] (
	[StandardFormatId] uniqueidentifier NOT NULL,
	[Name] nvarchar(255) NULL,
	[ruName] nvarchar(255) NULL,
	CONSTRAINT [PK_tblStandardFormat] PRIMARY KEY ([StandardFormatId])
)
GO

CREATE TABLE [dbo].[tblStatus] (
	[StatusId] uniqueidentifier NOT NULL,
	[Name] nvarchar(255) NULL,
	[ruName] nvarchar(255) NULL,
	[StatusTypeId] uniqueidentifier NULL,
	CONSTRAINT [PK_tblStatus] PRIMARY KEY ([StatusId])
)
GO

CREATE TABLE [dbo].[tblStatusType] (
	[StatusTypeId] uniqueidentifier NOT NULL,
	[Name] nvarchar(255) NULL,
	CONSTRAINT [PK_tblStatusType] PRIMARY KEY ([StatusTypeId])
)
GO

CREATE TABLE [dbo].[tblTask] (
	[TaskId] uniqueidentifier NOT NULL,
	[ID] int NULL,
	[ProjectId] uniqueidentifier NULL,
	[ParentTaskId] uniqueidentifier NULL,
	[MilestoneId] uniqueidentifier NULL,
	[TaskCode] nvarchar(255) NULL,
	[PredecessorID] nvarchar(255) NULL,
	[TaskName] nvarchar(255) NULL,
	[TaskDesciption] nvarchar(max) NULL,
	[TaskTypeId] uniqueidentifier NULL,
	[Duration] int NULL,
	[CompletedPersentage] tinyint NULL,
	[StartDate] datetime NULL,
	[DueDate] datetime NULL,
	[TaskStatusId] uniqueidentifier NULL,
	[PriorityId] uniqueidentifier NULL,
	[AllEmployeeTask] bit NULL,
	[AllProjectTask] bit NULL,
	[Completed] bit NULL,
	[ParentTask] bit NULL,
	[Billable] bit NULL,
	[EstimatedCostCurrencyId] uniqueidentifier NULL,
	[EstimatedCost] decimal(18,2) NULL,
	[EstimatedTime] int NULL,
	[WorkTypeId] uniqueidentifier NULL,
	[EmployeeRateCurrencyId] uniqueidentifier NULL,
	[EmployeeRate] decimal(18,2) NULL,
	[BillingRateCurrencyId] uniqueidentifier NULL,
	[BillingRate] decimal(18,2) NULL,
	[BillingRateStartDate] datetime NULL,
	[BillingRateEndDate] datetime NULL,
	[StatusId] uniqueidentifier NULL,
	[StatusChangeDate] datetime NULL,
	[CreationDate] datetime NULL,
	[CreatedById] uniqueidentifier NULL,
	[ModificationDate] datetime NULL,
	[ModifyById] uniqueidentifier NULL,
	[AccountId] uniqueidentifier NULL,
	CONSTRAINT [PK_tblTask] PRIMARY KEY ([TaskId])
)
GO

CREATE TABLE [dbo].[tblTaskAttachment] (
	[TaskAttachmentId] uniqueidentifier NOT NULL,
	[ID] int NULL,
	[TaskId] uniqueidentifier NULL,
	[FileName] nvarchar(255) NULL,
	[ContentType] nvarchar(255) NULL,
	[Size] bigint NULL,
	[Data] image NULL,
	[Comments] nvarchar(max) NULL,
	[StatusId] uniqueidentifier NULL,
	[StatusChangeDate] datetime NULL,
	[CreationDate] datetime NULL,
	[CreatedById] uniqueidentifier NULL,
	[ModificationDate] datetime NULL,
	[ModifyById] uniqueidentifier NULL,
	[AccountId] uniqueidentifier NULL,
	[ProjectId] uniqueidentifier NULL,
	CONSTRAINT [PK_tblTaskAttachment] PRIMARY KEY ([TaskAttachmentId])
)
GO

CREATE TABLE [dbo].[tblTaskBillingRateHistory] (
	[TaskBillingRateHistoryId] uniqueidentifier NOT NULL,
	[BillingRate] decimal(18,2) NULL,
	[TaskId] uniqueidentifier NULL,
	[EmployeeRate] decimal(18,2) NULL,
	[StartDate] datetime NULL,
	[EnadDate] datetime NULL,
	[StatusId] uniqueidentifier NULL,
	[StatusChangeDate] datetime NULL,
	[CreationDate] datetime NULL,
	[CreatedById] uniqueidentifier NULL,
	[ModificationDate] datetime NULL,
	[ModifyById] uniqueidentifier NULL,
	[AccountId] uniqueidentifier NULL,
	CONSTRAINT [PK_tblTaskBillingRateHistory] PRIMARY KEY ([TaskBillingRateHistoryId])
)
GO

CREATE TABLE [dbo].[tblTaskSetup] (
	[TaskSetupId] uniqueidentifier NULL,
	[ShowProjectNameInTask] bit NULL,
	[ShowClientNameInTask] bit NULL,
	[SortTaskById] uniqueidentifier NULL,
	[StatusId] uniqueidentifier NULL,
	[StatusChangeDate] datetime NULL,
	[CreationDate] datetime NULL,
	[CreatedById] uniqueidentifier NULL,
	[ModificationDate] datetime NULL,
	[ModifyById] uniqueidentifier NULL,
	[AccountId] uniqueidentifier NOT NULL,
	CONSTRAINT [PK_tblTaskSetup] PRIMARY KEY ([AccountId])
)
GO

CREATE TABLE [dbo].[tblTaskTeam] (
	[TaskTeamId] uniqueidentifier NOT NULL,
	[TaskId] uniqueidentifier NULL,
	[EmployeeId] uniqueidentifier NULL,
	[StatusId] uniqueidentifier NULL,
	[StatusChangeDate] datetime NULL,
	[CreationDate] datetime NULL,
	[CreatedById] uniqueidentifier NULL,
	[ModificationDate] datetime NULL,
	[ModifyById] uniqueidentifier NULL,
	[AccountId] uniqueidentifier NULL,
	CONSTRAINT [PK_tblTaskTeam] PRIMARY KEY ([TaskTeamId])
)
GO

CREATE TABLE [dbo].[tblTaskType] (
	[TaskTypeId] uniqueidentifier NOT NULL,
	[ID] int NULL,
	[Name] nvarchar(255) NULL,
	[StatusId] uniqueidentifier NULL,
	[StatusChangeDate] datetime NULL,
	[CreationDate] datetime NULL,
	[CreatedById] uniqueidentifier NULL,
	[ModificationDate] datetime NULL,
	[ModifyById] uniqueidentifier NULL,
	[AccountId] uniqueidentifier NULL,
	CONSTRAINT [PK_tblTaskType] PRIMARY KEY ([TaskTypeId])
)
GO

CREATE TABLE [dbo].[tblTaxCode] (
	[TaxCodeId] uniqueidentifier NOT NULL,
	[ID] int NULL,
	[Name] nvarchar(255) NULL,
	[Formula] nvarchar(255) NULL,
	[TaxZoneId] uniqueidentifier NULL,
	[StatusId] uniqueidentifier NULL,
	[StatusChangeDate] datetime NULL,
	[CreationDate] datetime NULL,
	[CreatedById] uniqueidentifier NULL,
	[ModificationDate] datetime NULL,
	[ModifyById] uniqueidentifier NULL,
	[AccountId] uniqueidentifier NULL,
	CONSTRAINT [PK_tblTaxCode] PRIMARY KEY ([TaxCodeId])
)
GO

CREATE TABLE [dbo].[tblTaxZone] (
	[TaxZoneId] uniqueidentifier NOT NULL,
	[Name] nvarchar(255) NULL,
	[StatusId] uniqueidentifier NULL,
	[StatusChangeDate] datetime NULL,
	[CreationDate] datetime NULL,
	[CreatedById] uniqueidentifier NULL,
	[ModificationDate] datetime NULL,
	[ModifyById] uniqueidentifier NULL,
	[AccountId] uniqueidentifier NULL,
	CONSTRAINT [PK_tblTaxZone] PRIMARY KEY ([TaxZoneId])
)
GO

CREATE TABLE [dbo].[tblTimeEntryClockFormat] (
	[TimeEntryClockFormatId] uniqueidentifier NOT NULL,
	[Name] nvarchar(255) NULL,
	[ruName] nvarchar(255) NULL,
	CONSTRAINT [PK_tblTimeEntryClockFormat] PRIMARY KEY ([TimeEntryClockFormatId])
)
GO

CREATE TABLE [dbo].[tblTimeEntryHoursFormat] (
	[TimeEntryHoursFormatId] uniqueidentifier NOT NULL,
	[Name] nvarchar(255) NULL,
	[ruName] nvarchar(255) NULL,
	CONSTRAINT [PK_tblTimeEntryHoursFormat] PRIMARY KEY ([TimeEntryHoursFormatId])
)
GO

CREATE TABLE [dbo].[tblTimeEntryMode] (
	[TimeEntryModeId] uniqueidentifier NOT NULL,
	[Name] nvarchar(255) NULL,
	[ruName] nvarchar(255) NULL,
	CONSTRAINT [PK_tblTimeEntryMode] PRIMARY KEY ([TimeEntryModeId])
)
GO

CREATE TABLE [dbo].[tblTimeOffAudit] (
	[TimeOffAuditId] uniqueidentifier NOT NULL,
	[TimeOffId] uniqueidentifier NULL,
	[UpdateDate] datetime NULL,
	[FieldName] nvarchar(255) NULL,
	[OldValue] nvarchar(max) NULL,
	[NewValue] nvarchar(max) NULL,
	[UpdateById] uniqueidentifier NULL,
	[AccountId] uniqueidentifier NULL,
	CONSTRAINT [PK_tblTimeOffAudit] PRIMARY KEY ([TimeOffAuditId])
)
GO

CREATE TABLE [dbo].[tblTimeOffPolicy] (
	[TimeOffPolicyId] uniqueidentifier NOT NULL,
	[Name] nvarchar(255) NULL,
	[StatusId] uniqueidentifier NULL,
	[StatusChangeDate] datetime NULL,
	[CreationDate] datetime NULL,
	[CreatedById] uniqueidentifier NULL,
	[ModificationDate] datetime NULL,
	[ModifyById] uniqueidentifier NULL,
	[AccountId] uniqueidentifier NULL,
	CONSTRAINT [PK_tblTimeOffPolicy] PRIMARY KEY ([TimeOffPolicyId])
)
GO

CREATE TABLE [dbo].[tblTimeOffPolicyDetial] (
	[TimeOffPolicyDetialId] uniqueidentifier NOT NULL,
	[TimeOffPolicyId] uniqueidentifier NULL,
	[TimeOffTypeId] uniqueidentifier NULL,
	[EffectiveDate] datetime NULL,
	[InitialSetToHours] int NULL,
	[EarnHours] int NULL,
	[EarnPeriodId] uniqueidentifier NULL,
	[ResetAtId] uniqueidentifier NULL,
	[ResetHours] int NULL,
	[MaximumAvailableHour] int NULL,
	[StatusId] uniqueidentifier NULL,
	[StatusChangeDate] datetime NULL,
	[CreationDate] datetime NULL,
	[CreatedById] uniqueidentifier NULL,
	[ModificationDate] datetime NULL,
	[ModifyById] uniqueidentifier NULL,
	[AccountId] uniqueidentifier NULL,
	CONSTRAINT [PK_tblTimeOffPolicyDetial] PRIMARY KEY ([TimeOffPolicyDetialId])
)
GO

CREATE TABLE [dbo].[tblTimeOffSetup] (
	[WorkingHours] decimal(18,2) NULL,
	[TimeOffSetupId] uniqueidentifier NULL,
	[ShowProjectForTimeOff] bit NULL,
	[ShowTimeOffTypeId] uniqueidentifier NULL,
	[StatusId] uniqueidentifier NULL,
	[StatusChangeDate] datetime NULL,
	[CreationDate] datetime NULL,
	[CreatedById] uniqueidentifier NULL,
	[ModificationDate] datetime NULL,
	[ModifyById] uniqueidentifier NULL,
	[AccountId] uniqueidentifier NOT NULL,
	CONSTRAINT [PK_tblTimeOffSetup] PRIMARY KEY ([AccountId])
)
GO

CREATE TABLE [dbo].[tblTimeOffType] (
	[TimeOffTypeId] uniqueidentifier NOT NULL,
	[Name] nvarchar(255) NULL,
	[IsRequestRequired] bit NULL,
	[StatusId] uniqueidentifier NULL,
	[StatusChangeDate] datetime NULL,
	[CreationDate] datetime NULL,
	[CreatedById] uniqueidentifier NULL,
	[ModificationDate] datetime NULL,
	[ModifyById] uniqueidentifier NULL,
	[AccountId] uniqueidentifier NULL,
	CONSTRAINT [PK_tblTimeOffType] PRIMARY KEY ([TimeOffTypeId])
)
GO

CREATE TABLE [dbo].[tblTimesheet] (
	[SubmittedOn] datetime NULL,
	[TimesheetId] uniqueidentifier NOT NULL,
	[EmployeeId] uniqueidentifier NULL,
	[StartDate] datetime NULL,
	[EndDate] datetime NULL,
	[TimeEntryDate] datetime NULL,
	[TotalDuration] decimal(18,2) NULL,
	[TotalHours] decimal(18,2) NULL,
	[Description] nvarchar(max) NULL,
	[StatusId] uniqueidentifier NULL,
	[StatusChangeDate] datetime NULL,
	[CreationDate] datetime NULL,
	[CreatedById] uniqueidentifier NULL,
	[ModificationDate] datetime NULL,
	[ModifyById] uniqueidentifier NULL,
	[AccountId] uniqueidentifier NULL,
	[TimesheetPeriodTypeId] uniqueidentifier NULL,
	[ProjectId] uniqueidentifier NULL,
	CONSTRAINT [PK_tblTimesheet] PRIMARY KEY ([TimesheetId])
)
GO

CREATE TABLE [dbo].[tblTimesheetAudit] (
	[TimesheetAuditId] uniqueidentifier NOT NULL,
	[TimesheetId] uniqueidentifier NULL,
	[UpdateDate] datetime NULL,
	[FieldName] nvarchar(255) NULL,
	[OldValue] nvarchar(max) NULL,
	[NewValue] nvarchar(max) NULL,
	[UpdateById] uniqueidentifier NULL,
	[AccountId] uniqueidentifier NULL,
	CONSTRAINT [PK_tblTimesheetAudit] PRIMARY KEY ([TimesheetAuditId])
)
GO

CREATE TABLE [dbo].[tblTimesheetDetail] (
	[TimesheetDetailId] uniqueidentifier NOT NULL,
	[TimesheetId] uniqueidentifier NULL,
	[AbsenceTypeId] uniqueidentifier NULL,
	[ClientId] uniqueidentifier NULL,
	[ProjectId] uniqueidentifier NULL,
	[TaskId] uniqueidentifier NULL,
	[CostCenterId] uniqueidentifier NULL,
	[WorkTypeId] uniqueidentifier NULL,
	[BillableHours] decimal(18,2) NULL,
	[NonBillableHours] decimal(18,2) NULL,
	[TotalDuration] decimal(18,2) NULL,
	[StatusId] uniqueidentifier NULL,
	[StatusChangeDate] datetime NULL,
	[CreationDate] datetime NULL,
	[CreatedById] uniqueidentifier NULL,
	[ModificationDate] datetime NULL,
	[ModifyById] uniqueidentifier NULL,
	[AccountId] uniqueidentifier NULL,
	[BillingRate] decimal(18,2) NULL,
	[EmployeeRate] decimal(18,2) NULL,
	CONSTRAINT [PK_tblTimesheetDetail] PRIMARY KEY ([TimesheetDetailId])
)
GO

CREATE TABLE [dbo].[tblTimesheetDetailApproval] (
	[TimesheetDetailApprovalId] uniqueidentifier NOT NULL,
	[RejectedById] uniqueidentifier NULL,
	[TimesheetDetailId] uniqueidentifier NULL,
	[ApprovedById] uniqueidentifier NULL,
	[ApprovedOn] datetime NULL,
	[RejectionOn] datetime NULL,
	[StatusId] uniqueidentifier NULL,
	[Comments] nvarchar(max) NULL,
	[ProjectId] uniqueidentifier NULL,
	[AccountId] uniqueidentifier NULL,
	[TimesheetId] uniqueidentifier NULL,
	[SequenceOrder] tinyint NULL,
	[ApprovalDetailId] uniqueidentifier NULL,
	[TimesheetStatusId] uniqueidentifier NULL,
	[StatusChangeDate] datetime NULL,
	[CreationDate] datetime NULL,
	[CreatedById] uniqueidentifier NULL,
	[ModificationDate] datetime NULL,
	[ModifyById] uniqueidentifier NULL,
	CONSTRAINT [PK_tblTimesheetDetailApproval] PRIMARY KEY ([TimesheetDetailApprovalId])
)
GO

CREATE TABLE [dbo].[tblTimesheetDetailAudit] (
	[TimesheetDetailAuditId] uniqueidentifier NOT NULL,
	[TimesheetDetailId] uniqueidentifier NULL,
	[TimesheetId] uniqueidentifier NULL,
	[UpdateDate] datetime NULL,
	[ProjectId] uniqueidentifier NULL,
	[TaskId] uniqueidentifier NULL,
	[TotalTime] decimal(18,2) NULL,
	[FieldName] nvarchar(255) NULL,
	[OldValue] nvarchar(max) NULL,
	[NewValue] nvarchar(max) NULL,
	[UpdateById] uniqueidentifier NULL,
	[AccountId] uniqueidentifier NULL,
	CONSTRAINT [PK_tblTimesheetDetailAudit] PRIMARY KEY ([TimesheetDetailAuditId])
)
GO

CREATE TABLE [dbo].[tblTimesheetDetailTime] (
	[TimesheetDetailTimeId] uniqueidentifier NOT NULL,
	[EmployeeCost] decimal(18,2) NULL,
	[GeoLocation] nvarchar(max) NULL,
	[Latitude] nvarchar(255) NULL,
	[Longitude] nvarchar(255) NULL,
	[BillingCost] decimal(18,2) NULL,
	[TimesheetDetailId] uniqueidentifier NULL,
	[TimeIn] datetime NULL,
	[TimeOut] datetime NULL,
	[EmployeeRate] decimal(18,2) NULL,
	[BillingRate] decimal(18,2) NULL,
	[PersentageCompleted] int NULL,
	[Duration] decimal(18,2) NULL,
	[TimeHours] decimal(18,2) NULL,
	[Description] nvarchar(max) NULL,
	[TimesheetDate] datetime NULL,
	[StatusId] uniqueidentifier NULL,
	[StatusChangeDate] datetime NULL,
	[CreationDate] datetime NULL,
	[CreatedById] uniqueidentifier NULL,
	[ModificationDate] datetime NULL,
	[ModifyById] uniqueidentifier NULL,
	[AccountId] uniqueidentifier NULL,
	CONSTRAINT [PK_tblTimesheetDetailTime] PRIMARY KEY ([TimesheetDetailTimeId])
)
GO

CREATE TABLE [dbo].[tblTimesheetDetailTimeAudit] (
	[TimesheetDetailTimeAuditId] uniqueidentifier NOT NULL,
	[TimesheetDetailTimeId] uniqueidentifier NULL,
	[TimesheetDate] datetime NULL,
	[UpdateDate] datetime NULL,
	[TimeHours] decimal(18,2) NULL,
	[FieldName] nvarchar(255) NULL,
	[OldValue] nvarchar(max) NULL,
	[NewValue] nvarchar(max) NULL,
	[UpdateById] uniqueidentifier NULL,
	[AccountId] uniqueidentifier NULL,
	CONSTRAINT [PK_tblTimesheetDetailTimeAudit] PRIMARY KEY ([TimesheetDetailTimeAuditId])
)
GO

CREATE TABLE [dbo].[tblTimesheetPeriodType] (
	[TimesheetPeriodTypeId] uniqueidentifier NOT NULL,
	[Name] nvarchar(255) NULL,
	[InitialDayPeriod] datetime NULL,
	[InitialDayMonth] datetime NULL,
	[StatusId] uniqueidentifier NULL,
	[StatusChangeDate] datetime NULL,
	[CreationDate] datetime NULL,
	[CreatedById] uniqueidentifier NULL,
	[ModificationDate] datetime NULL,
	[ModifyById] uniqueidentifier NULL,
	[AccountId] uniqueidentifier NULL,
	CONSTRAINT [PK_tblTimesheetPeriodType] PRIMARY KEY ([TimesheetPeriodTypeId])
)
GO

CREATE TABLE [dbo].[tblTimesheetSetup] (
	[TimesheetSetupId] uniqueidentifier NULL,
	[UseGeoMap] bit NULL,
	[ShowClockStartEnd] bit NULL,
	[ShowClientinTimesheet] bit NULL,
	[ShowDescriptioninWeekView] bit NULL,
	[ShowCompletedProjectinTimesheet] bit NULL,
	[ShowCompletedTaskinTimeSheet] bit NULL,
	[ShowWorkTypeinTimeSheet] bit NULL,
	[ShowCostCenterinTimeSheet] bit NULL,
	[ShowTimeOffinTimesheet] bit NULL,
	[ShowCopyTimesheetButton] bit NULL,
	[ShowCopyActivitiesButtonInTimesheet] bit NULL,
	[EnableOfflineTimesheet] bit NULL,
	[ShowAllinApprovalPopup] bit NULL,
	[ShowTaskPercentageInTimesheet] bit NULL,
	[CalculateTaskPercentageAutomatically] bit NULL,
	[NumberOfBlankRowsinTimesheet] int NULL,
	[TimesheetPeriodsOverdue] int NULL,
	[TimeEntryHoursFormatId] uniqueidentifier NULL,
	[TimeEntryClockFormatId] uniqueidentifier NULL,
	[ShowAdditionalTaskInformationTypeinTimesheetId] uniqueidentifier NULL,
	[ShowAdditionalProjectInformationTypeinTimesheetId] uniqueidentifier NULL,
	[TimeEntryModeId] uniqueidentifier NULL,
	[SortTimesheetById] uniqueidentifier NULL,
	[ShowCostCenterInTimesheetById] uniqueidentifier NULL,
	[TimesheetPrintFooter] nvarchar(max) NULL,
	[StatusId] uniqueidentifier NULL,
	[StatusChangeDate] datetime NULL,
	[CreationDate] datetime NULL,
	[CreatedById] uniqueidentifier NULL,
	[ModificationDate] datetime NULL,
	[ModifyById] uniqueidentifier NULL,
	[AccountId] uniqueidentifier NOT NULL,
	CONSTRAINT [PK_tblTimesheetSetup] PRIMARY KEY ([AccountId])
)
GO

CREATE TABLE [dbo].[tblTimeZone] (
	[TimeZoneId] uniqueidentifier NOT NULL,
	[Name] nvarchar(255) NULL,
	[ruName] nvarchar(255) NULL,
	[TimeZoneValue] nvarchar(255) NULL,
	[Value] tinyint NULL,
	[ValueMin] tinyint NULL,
	CONSTRAINT [PK_tblTimeZone] PRIMARY KEY ([TimeZoneId])
)
GO

CREATE TABLE [dbo].[tblWeekDay] (
	[WeekDayId] uniqueidentifier NOT NULL,
	[Name] nvarchar(255) NULL,
	[SortOrder] tinyint NULL,
	CONSTRAINT [PK_tblWeekDay] PRIMARY KEY ([WeekDayId])
)
GO

CREATE TABLE [dbo].[tblWorkingDayType] (
	[WorkingDayTypeId] uniqueidentifier NOT NULL,
	[Name] nvarchar(255) NULL,
	[HoursPerDay] int NULL,
	[MinimumHoursPerDay] int NULL,
	[MaximumHoursPerDay] int NULL,
	[MinimumHoursPerPeriod] int NULL,
	[MaximumHoursPerPeriod] int NULL,
	[MinimumPercentagePerDay] int NULL,
	[MaximumPercentagePerDay] int NULL,
	[MinimumPercentagePerPeriod] int NULL,
	[MaximumPercentagePerPeriod] int NULL,
	[TimesheetOverdue] int NULL,
	[LockPreviousTimesheetPeriods] int NULL,
	[LockNextTimesheetPeriods] int NULL,
	[LockAllPeriodExceptPrevious] int NULL,
	[LockAllPeriodExceptNext] int NULL,
	[LockPreviousNextTimesheetsOn] int NULL,
	[TimesheetPeriodTypeId] uniqueidentifier NULL,
	[WeekStartDayId] uniqueidentifier NULL,
	[LockAllPreviousTimesheets] bit NULL,
	[LockAllNextTimesheets] bit NULL,
	[EnableBalanceValidationForTimeOff] bit NULL,
	[WorkingDayMonday] bit NULL,
	[WorkingDayTuesday] bit NULL,
	[WorkingDayWednesday] bit NULL,
	[WorkingDayThursday] bit NULL,
	[WorkingDayFriday] bit NULL,
	[WorkingDaySaturday] bit NULL,
	[WorkingDaySunday] bit NULL,
	[StatusId] uniqueidentifier NULL,
	[StatusChangeDate] datetime NULL,
	[CreationDate] datetime NULL,
	[CreatedById] uniqueidentifier NULL,
	[ModificationDate] datetime NULL,
	[ModifyById] uniqueidentifier NULL,
	[AccountId] uniqueidentifier NULL,
	CONSTRAINT [PK_tblWorkingDayType] PRIMARY KEY ([WorkingDayTypeId])
)
GO

CREATE TABLE [dbo].[tblWorkingType] (
	[WorkingTypeId] uniqueidentifier NOT NULL,
	[ID] int NULL,
	[Code] nvarchar(255) NULL,
	[Name] nvarchar(255) NULL,
	[SortOrder] int NULL,
	[StatusId] uniqueidentifier NULL,
	[StatusChangeDate] datetime NULL,
	[CreationDate] datetime NULL,
	[CreatedById] uniqueidentifier NULL,
	[ModificationDate] datetime NULL,
	[ModifyById] uniqueidentifier NULL,
	[AccountId] uniqueidentifier NULL,
	CONSTRAINT [PK_tblWorkingType] PRIMARY KEY ([WorkingTypeId])
)
GO

CREATE FUNCTION [dbo].[F_AddThousandSeparators] (@Value decimal(18,2))
RETURNS varchar(50)
AS
BEGIN
	DECLARE @Text varchar(50)
	DECLARE @Position int
	SET @Text = CONVERT(varchar(50), CAST(ABS(@Value) AS decimal(18,2)))
	SET @Position = CHARINDEX('.', @Text) - 3
	WHILE @Position > 1
	BEGIN
		SET @Text = LEFT(@Text, @Position - 1) + ',' + SUBSTRING(@Text, @Position, 50)
		SET @Position = @Position - 3
	END
	IF @Value < 0
		SET @Text = '-' + @Text
	RETURN @Text
END
GO

CREATE VIEW [dbo].[tblTaskSummaryReport]
AS
SELECT tblTask.TaskId, tblTask.ProjectId, ISNULL(tblProject.ProjectName, '') AS ProjectName, tblTask.StatusId AS TaskStatusId, tblTask.AccountId,
	ISNULL(tblTask.EstimatedCost, 0) AS EstimatedAmount,
	ISNULL((SELECT SUM(tblTimesheetDetailTime.BillingCost) FROM tblTimesheetDetailTime INNER JOIN tblTimesheetDetail ON tblTimesheetDetail.TimesheetDetailId = tblTimesheetDetailTime.TimesheetDetailId
		WHERE tblTimesheetDetail.TaskId = tblTask.TaskId AND tblTimesheetDetail.StatusId <> '30c0ecbb-ef4c-405f-96c1-e18f5be92439' AND tblTimesheetDetailTime.StatusId <> '30c0ecbb-ef4c-405f-96c1-e18f5be92439'), 0) AS ActualAmount,
	CAST(ISNULL(tblTask.EstimatedTime, 0) AS decimal(18,2)) AS EstimatedHours,
	ISNULL((SELECT SUM(tblTimesheetDetailTime.TimeHours) FROM tblTimesheetDetailTime INNER JOIN tblTimesheetDetail ON tblTimesheetDetail.TimesheetDetailId = tblTimesheetDetailTime.TimesheetDetailId
		WHERE tblTimesheetDetail.TaskId = tblTask.TaskId AND tblTimesheetDetail.StatusId <> '30c0ecbb-ef4c-405f-96c1-e18f5be92439' AND tblTimesheetDetailTime.StatusId <> '30c0ecbb-ef4c-405f-96c1-e18f5be92439'), 0) AS ActualHours
FROM tblTask LEFT OUTER JOIN tblProject ON tblProject.ProjectId = tblTask.ProjectId
GO

CREATE VIEW [dbo].[tblAbsenceSummaryReport]
AS
SELECT tblEmployeeAttendance.EmployeeAttendanceId, tblEmployeeAttendance.EmployeeId, tblEmployee.ID AS EmployeeNo,
	tblEmployee.FirstName + ' ' + tblEmployee.LastName AS EmployeeName, tblEmployeeAttendance.AttendanceDate AS Date1,
	tblEmployeeAttendance.AbsenceTypeId, tblAbsenceType.Name AS AbsenceTypeName, tblEmployeeAttendance.StatusId, tblEmployeeAttendance.AccountId
FROM tblEmployeeAttendance LEFT OUTER JOIN tblEmployee ON tblEmployee.EmployeeId = tblEmployeeAttendance.EmployeeId
	LEFT OUTER JOIN tblAbsenceType ON tblAbsenceType.AbsenceTypeId = tblEmployeeAttendance.AbsenceTypeId
GO

CREATE VIEW [dbo].[tblAttendanceDetailReport]
AS
SELECT tblEmployeeAttendance.EmployeeAttendanceId, tblEmployeeAttendance.EmployeeId, tblEmployee.ID AS EmployeeNo,
	tblEmployee.FirstName + ' ' + tblEmployee.LastName AS EmployeeName, tblEmployeeAttendance.AttendanceDate AS Date1,
	tblEmployeeAttendance.AttendanceIn, tblEmployeeAttendance.AttendanceOut, tblEmployeeAttendance.GeoLocation,
	tblEmployeeAttendance.AbsenceTypeId, tblAbsenceType.Name AS AbsenceTypeName, tblEmployeeAttendance.StatusId, tblEmployeeAttendance.AccountId
FROM tblEmployeeAttendance LEFT OUTER JOIN tblEmployee ON tblEmployee.EmployeeId = tblEmployeeAttendance.EmployeeId
	LEFT OUTER JOIN tblAbsenceType ON tblAbsenceType.AbsenceTypeId = tblEmployeeAttendance.AbsenceTypeId
WHERE tblEmployeeAttendance.StatusId <> '30c0ecbb-ef4c-405f-96c1-e18f5be92439'
GO

CREATE VIEW [dbo].[tblEmployeeAbsenceDetailReport]
AS
SELECT tblEmployeeAttendance.EmployeeAttendanceId, tblEmployeeAttendance.EmployeeId, tblEmployee.ID AS EmployeeNo,
	tblEmployee.FirstName + ' ' + tblEmployee.LastName AS EmployeeName, tblEmployeeAttendance.AttendanceDate AS Date1,
	tblEmployeeAttendance.AbsenceTypeId, tblAbsenceType.Name AS AbsenceTypeName, tblEmployeeAttendance.StatusId, tblEmployeeAttendance.AccountId
FROM tblEmployeeAttendance LEFT OUTER JOIN tblEmployee ON tblEmployee.EmployeeId = tblEmployeeAttendance.EmployeeId
	LEFT OUTER JOIN tblAbsenceType ON tblAbsenceType.AbsenceTypeId = tblEmployeeAttendance.AbsenceTypeId
WHERE tblEmployeeAttendance.StatusId <> '30c0ecbb-ef4c-405f-96c1-e18f5be92439'
GO

CREATE VIEW [dbo].[tblEmployeeAttendanceSummaryReport]
AS
SELECT tblEmployeeAttendance.EmployeeAttendanceId, tblEmployeeAttendance.EmployeeId, tblEmployee.ID AS EmployeeNo,
	tblEmployee.FirstName + ' ' + tblEmployee.LastName AS EmployeeName, tblEmployeeAttendance.AttendanceDate AS Date1,
	tblEmployeeAttendance.AttendanceIn, tblEmployeeAttendance.AttendanceOut,
	tblEmployeeAttendance.AbsenceTypeId, tblAbsenceType.Name AS AbsenceTypeName, tblEmployeeAttendance.StatusId, tblEmployeeAttendance.AccountId
FROM tblEmployeeAttendance LEFT OUTER JOIN tblEmployee ON tblEmployee.EmployeeId = tblEmployeeAttendance.EmployeeId
	LEFT OUTER JOIN tblAbsenceType ON tblAbsenceType.AbsenceTypeId = tblEmployeeAttendance.AbsenceTypeId
WHERE tblEmployeeAttendance.StatusId <> '30c0ecbb-ef4c-405f-96c1-e18f5be92439'
GO

CREATE VIEW [dbo].[tblEmployeeTimeOffAuditReport]
AS
SELECT tblTimeOffAudit.TimeOffAuditId, tblEmployeeTimeOff.EmployeeId, tblEmployee.FirstName + ' ' + tblEmployee.LastName AS EmployeeName,
	tblTimeOffAudit.UpdateDate AS Date1, tblTimeOffType.Name AS TimeOffTypeName, tblEmployeeTimeOff.StartDate, tblEmployeeTimeOff.EndDate,
	tblTimeOffAudit.FieldName, tblTimeOffAudit.OldValue, tblTimeOffAudit.NewValue, tblTimeOffAudit.UpdateById,
	tblUpdateBy.FirstName + ' ' + tblUpdateBy.LastName AS UpdateByName, tblEmployeeTimeOff.StatusId, tblTimeOffAudit.AccountId
FROM tblTimeOffAudit INNER JOIN tblEmployeeTimeOff ON tblEmployeeTimeOff.EmployeeTimeOffId = tblTimeOffAudit.TimeOffId
	LEFT OUTER JOIN tblEmployee ON tblEmployee.EmployeeId = tblEmployeeTimeOff.EmployeeId
	LEFT OUTER JOIN tblEmployee AS tblUpdateBy ON tblUpdateBy.EmployeeId = tblTimeOffAudit.UpdateById
	LEFT OUTER JOIN tblTimeOffType ON tblTimeOffType.TimeOffTypeId = tblEmployeeTimeOff.TimeOffTypeId
GO

CREATE VIEW [dbo].[tblExpenseSheetAuditTrailReport]
AS
SELECT tblAccountExpenseAudit.AccountExpenseAuditId, tblAccountExpense.EmployeeId, tblEmployee.FirstName + ' ' + tblEmployee.LastName AS EmployeeName,
	tblAccountExpenseAudit.UpdateDate AS Date1, tblAccountExpense.Description, tblAccountExpense.ExpenseDate,
	tblAccountExpenseAudit.FieldName, tblAccountExpenseAudit.OldValue, tblAccountExpenseAudit.NewValue, tblAccountExpenseAudit.UpdateById,
	tblUpdateBy.FirstName + ' ' + tblUpdateBy.LastName AS UpdateByName, tblAccountExpense.StatusId, tblAccountExpenseAudit.AccountId
FROM tblAccountExpenseAudit INNER JOIN tblAccountExpense ON tblAccountExpense.AccountExpenseId = tblAccountExpenseAudit.AccountExpenseId
	LEFT OUTER JOIN tblEmployee ON tblEmployee.EmployeeId = tblAccountExpense.EmployeeId
	LEFT OUTER JOIN tblEmployee AS tblUpdateBy ON tblUpdateBy.EmployeeId = tblAccountExpenseAudit.UpdateById
GO

CREATE VIEW [dbo].[tblTimesheetAuditTrailReport]
AS
SELECT tblTimesheetAudit.TimesheetAuditId, tblTimesheet.EmployeeId, tblEmployee.FirstName + ' ' + tblEmployee.LastName AS EmployeeName,
	tblTimesheetAudit.UpdateDate AS Date1, tblTimesheet.StartDate, tblTimesheet.EndDate,
	tblTimesheetAudit.FieldName, tblTimesheetAudit.OldValue, tblTimesheetAudit.NewValue, tblTimesheetAudit.UpdateById,
	tblUpdateBy.FirstName + ' ' + tblUpdateBy.LastName AS UpdateByName, tblTimesheet.StatusId, tblTimesheetAudit.AccountId
FROM tblTimesheetAudit INNER JOIN tblTimesheet ON tblTimesheet.TimesheetId = tblTimesheetAudit.TimesheetId
	LEFT OUTER JOIN tblEmployee ON tblEmployee.EmployeeId = tblTimesheet.EmployeeId
	LEFT OUTER JOIN tblEmployee AS tblUpdateBy ON tblUpdateBy.EmployeeId = tblTimesheetAudit.UpdateById
GO

CREATE VIEW [dbo].[tblAllClientsReport]
AS
SELECT tblClient.ClientId, tblClient.ID, tblClient.ClientName, tblClient.ClientNick, tblClient.EmailAddress, tblClient.Telephone1,
	tblClient.City, tblClient.State, tblCountry.Name AS CountryName, tblStatus.Name AS StatusName, tblClient.StatusId, tblClient.AccountId
FROM tblClient LEFT OUTER JOIN tblCountry ON tblCountry.CountryId = tblClient.CountryId
	LEFT OUTER JOIN tblStatus ON tblStatus.StatusId = tblClient.StatusId
GO

CREATE VIEW [dbo].[tblAllDepartmentsReport]
AS
SELECT tblDepartment.DepartmentId, tblDepartment.ID, tblDepartment.Code, tblDepartment.Name, tblStatus.Name AS StatusName,
	tblDepartment.StatusId, tblDepartment.AccountId
FROM tblDepartment LEFT OUTER JOIN tblStatus ON tblStatus.StatusId = tblDepartment.StatusId
GO

CREATE VIEW [dbo].[tblAllEmployeesReport]
AS
SELECT tblEmployee.EmployeeId, tblEmployee.ID, tblEmployee.FirstName + ' ' + tblEmployee.LastName AS EmployeeName, tblEmployee.LoginId,
	tblEmployee.EmailAddress, tblEmployee.JobTitle, tblEmployee.DepartmentId, tblDepartment.Name AS DepartmentName,
	tblEmployee.LocationId, tblLocation.Name AS LocationName, tblEmployeeRole.RoleId, tblRole.Name AS RoleName,
	tblStatus.Name AS StatusName, tblEmployee.StatusId, tblEmployee.AccountId
FROM tblEmployee LEFT OUTER JOIN tblEmployeeRole ON tblEmployeeRole.EmployeeId = tblEmployee.EmployeeId
	LEFT OUTER JOIN tblRole ON tblRole.RoleId = tblEmployeeRole.RoleId
	LEFT OUTER JOIN tblDepartment ON tblDepartment.DepartmentId = tblEmployee.DepartmentId
	LEFT OUTER JOIN tblLocation ON tblLocation.LocationId = tblEmployee.LocationId
	LEFT OUTER JOIN tblStatus ON tblStatus.StatusId = tblEmployee.StatusId
GO

CREATE VIEW [dbo].[tblAllExternalUsersReport]
AS
SELECT tblClientEmployee.ClientEmployeeId, tblClientEmployee.ClientId, tblClient.ClientName,
	tblClientEmployee.FirstName + ' ' + tblClientEmployee.LastName AS ClientEmployeeName, tblClientEmployee.LoginId,
	tblClientEmployee.EmailAddress, tblStatus.Name AS StatusName, tblClientEmployee.StatusId, tblClientEmployee.AccountId
FROM tblClientEmployee LEFT OUTER JOIN tblClient ON tblClient.ClientId = tblClientEmployee.ClientId
	LEFT OUTER JOIN tblStatus ON tblStatus.StatusId = tblClientEmployee.StatusId
GO

CREATE VIEW [dbo].[tblAllLocationsReport]
AS
SELECT tblLocation.LocationId AS LocId, tblLocation.ID AS LocationID, tblLocation.Name AS LocationName, tblStatus.Name AS StatusName,
	tblLocation.StatusId, tblLocation.AccountId
FROM tblLocation LEFT OUTER JOIN tblStatus ON tblStatus.StatusId = tblLocation.StatusId
GO

CREATE VIEW [dbo].[tblAllProjectsofOrganization]
AS
SELECT tblProject.ProjectId, tblProject.ID, tblProject.ProjectCode, tblProject.ProjectName, tblProject.ClientId, tblClient.ClientName,
	tblProject.ProjectTypeId, tblProjectType.Name AS ProjectTypeName, tblProject.ProjectStatusId, tblProjectStatus.Name AS ProjectStatusName,
	tblProject.StartDate, tblProject.DueDate, tblStatus.Name AS StatusName, tblProject.StatusId, tblProject.AccountId
FROM tblProject LEFT OUTER JOIN tblClient ON tblClient.ClientId = tblProject.ClientId
	LEFT OUTER JOIN tblProjectType ON tblProjectType.ProjectTypeId = tblProject.ProjectTypeId
	LEFT OUTER JOIN tblStatus AS tblProjectStatus ON tblProjectStatus.StatusId = tblProject.ProjectStatusId
	LEFT OUTER JOIN tblStatus ON tblStatus.StatusId = tblProject.StatusId
GO

CREATE VIEW [dbo].[vueColumnTableMapping]
AS
SELECT TABLE_NAME AS TableName, COLUMN_NAME AS ColumnName, ISNULL(CHARACTER_MAXIMUM_LENGTH, 0) AS ColumnLength,
	CASE WHEN IS_NULLABLE = 'YES' THEN 1 ELSE 0 END AS NullAllowed
FROM INFORMATION_SCHEMA.COLUMNS
GO

INSERT INTO [dbo].[tblStatusType] ([StatusTypeId], [Name]) VALUES
	('455d1e86-f6cc-4b73-a199-52c236abcdbb', 'Application'),
	('3f14fbfe-3c8d-4ee1-8edb-f2397adf9aff', 'Workflow'),
	('5cf13ca8-4a68-4f29-a8e2-00f27d1f72ef', 'Task'),
	('ad704304-b4be-4d04-a351-2bf0da6c57c7', 'Project'),
	('210803d5-45db-4c64-923e-91d9d3721b86', 'Employee')
GO

INSERT INTO [dbo].[tblStatus] ([StatusId], [Name], [ruName], [StatusTypeId]) VALUES
	('ac0122d5-3eb2-4d37-adc4-ec6210805968', 'Enable', N'Включено', '455d1e86-f6cc-4b73-a199-52c236abcdbb'),
	('c641060a-18cc-4b9d-8ff5-c4a602d22477', 'Disabled', N'Отключено', '455d1e86-f6cc-4b73-a199-52c236abcdbb'),
	('30c0ecbb-ef4c-405f-96c1-e18f5be92439', 'Deleted', N'Удалено', '455d1e86-f6cc-4b73-a199-52c236abcdbb'),
	('12ad7f06-0ccb-4bc8-a315-5bc17d49ffe5', 'Submitted', N'Отправлено', '3f14fbfe-3c8d-4ee1-8edb-f2397adf9aff'),
	('0ba5f387-f6cd-4075-8aa9-6b0c9cc75d36', 'Approved', N'Утверждено', '3f14fbfe-3c8d-4ee1-8edb-f2397adf9aff'),
	('8acad98c-b189-40fc-9448-625495d14b75', 'Rejected', N'Отклонено', '3f14fbfe-3c8d-4ee1-8edb-f2397adf9aff'),
	('35dcbd01-8b93-4cfa-9039-8d38370c869a', 'Not Submitted', N'Не отправлено', '3f14fbfe-3c8d-4ee1-8edb-f2397adf9aff'),
	('cdbaef2c-88c1-4690-b4ea-4188ddddca29', 'Started', N'Начато', '5cf13ca8-4a68-4f29-a8e2-00f27d1f72ef'),
	('fa03202d-8f8c-46c4-8d18-50e182a50917', 'In Progress', N'Выполняется', '5cf13ca8-4a68-4f29-a8e2-00f27d1f72ef'),
	('21e2a5d1-7ac8-4f28-adc2-e34478323f33', 'On Hold', N'Приостановлено', '5cf13ca8-4a68-4f29-a8e2-00f27d1f72ef'),
	('d70c0e6a-4b8e-49ea-8ecf-f33a5056a559', 'Completed', N'Завершено', '5cf13ca8-4a68-4f29-a8e2-00f27d1f72ef'),
	('9f1e3063-104b-4e53-b868-5f14445df439', 'Started', N'Начат', 'ad704304-b4be-4d04-a351-2bf0da6c57c7'),
	('95eaf637-5307-4d13-85b0-a0ce1cb3975d', 'In Progress', N'Выполняется', 'ad704304-b4be-4d04-a351-2bf0da6c57c7'),
	('e54e8af7-4154-4ce3-8544-159d15a4e011', 'On Hold', N'Приостановлен', 'ad704304-b4be-4d04-a351-2bf0da6c57c7'),
	('5594cc01-e070-4458-b7bb-60935a118289', 'Cancelled', N'Отменён', 'ad704304-b4be-4d04-a351-2bf0da6c57c7'),
	('ccbf1238-d5e8-4ba5-a709-e554c8ff19af', 'Completed', N'Завершён', 'ad704304-b4be-4d04-a351-2bf0da6c57c7')
GO

INSERT INTO [dbo].[tblRole] ([RoleId], [Name], [Abreviation], [LDAPRole], [IsVendor]) VALUES
	('afd634e4-7d2e-4ed2-b74b-e15bb2f4e845', 'System Administrator', 'SA', '', 0),
	('40660cae-ea8f-420c-966f-eb0d1eb4a023', 'Application Administrator', 'AA', '', 0),
	('3134980e-432f-4fda-a0b3-8a4196c02d0f', 'Manager', 'MGR', '', 0),
	('5159c39b-159f-458e-9ea2-e8eb529a728f', 'Employee', 'EMP', '', 0),
	('aaa2552d-ac40-45a1-be0c-0a4afec8ceda', 'Client Employee', 'CE', '', 1),
	('525c74c4-98a5-48c2-9f84-d9655c4f8bfc', 'Edit Master Table', 'EMT', '', 0)
GO

INSERT INTO [dbo].[tblPermission] ([PermissionId], [Name], [Description]) VALUES
	('3ed72b11-e095-480f-9b1b-e998a20fde00', 'Add/Save', 'Add and save items'),
	('c5d85169-1204-416d-a73a-b84d47a47d56', 'Edit/Update', 'Edit and update items'),
	('3a79aae7-a2a2-47fc-9280-0e78de992ce5', 'Delete', 'Delete items'),
	('a75941db-11f5-49a2-93e6-4916781d5396', 'Search', 'Search items'),
	('e972a50e-cf05-4bf3-b0ce-76ba104715a9', 'Show Reports', 'Show reports'),
	('6df1050d-7090-4a39-826c-df7c25ca3598', 'Verify Authentication', 'Verify authentication'),
	('fb934714-89ac-4a07-a445-cb91dfc80786', 'Drilldown Links', 'Follow drill-down links')
GO

INSERT INTO [dbo].[tblAccountType] ([AccountTypeId], [Name]) VALUES
	('6c4255f1-91c1-46b0-b0f9-dd183e6426bb', 'Online'),
	('a1b12e00-02a0-41ad-a751-6f7d1bef48a8', 'Download')
GO

INSERT INTO [dbo].[tblPackage] ([PackageId], [Name], [ruName], [NumberOfUser], [AccountTypeId]) VALUES
	('334cc5cb-9a2e-4e37-8fd9-3611967fb94a', 'Trial', N'Пробный', 5, '6c4255f1-91c1-46b0-b0f9-dd183e6426bb'),
	('1671513e-b01c-4343-8c16-94a2dc1395c4', 'Standard', N'Стандартный', 25, '6c4255f1-91c1-46b0-b0f9-dd183e6426bb'),
	('68ac48eb-bc37-4371-8c8c-e20c62128704', 'Enterprise', N'Корпоративный', 100, '6c4255f1-91c1-46b0-b0f9-dd183e6426bb'),
	('01e99464-a19a-4278-8eb9-3b01a0bf5932', 'Trial', N'Пробный', 5, 'a1b12e00-02a0-41ad-a751-6f7d1bef48a8'),
	('a8007e3f-8fea-40cf-9a53-53f1b35398ba', 'Standard', N'Стандартный', 25, 'a1b12e00-02a0-41ad-a751-6f7d1bef48a8'),
	('bf4242d8-2aac-48ca-9a1a-0f93cf274059', 'Enterprise', N'Корпоративный', 100, 'a1b12e00-02a0-41ad-a751-6f7d1bef48a8')
GO

INSERT INTO [dbo].[tblMonthlyPackage] ([MonthlyPackageId], [Name], [ruName], [OrderBy]) VALUES
	('d1451d4f-714e-4961-ab4e-d4573b80ef70', '1 Month', N'1 месяц', 1),
	('24e7c07d-6a94-4441-8852-d9da8fe5bf6a', '3 Months', N'3 месяца', 2),
	('fb396abf-b4f1-4b4b-910a-1686af375df7', '6 Months', N'6 месяцев', 3),
	('fbb4c84d-98e1-4342-a836-8f88e7df8078', '12 Months', N'12 месяцев', 4),
	('e8da3cf9-8371-4869-b1fd-a202c9328667', '24 Months', N'24 месяца', 5),
	('f0056d27-f76d-4269-903d-bf2a83f6d62c', '60 Months', N'60 месяцев', 6)
GO

INSERT INTO [dbo].[tblFeature] ([FeatureId], [Name]) VALUES
	('e9f427fd-5adf-5bf2-9582-514c17d5ca52', 'Timesheet'),
	('00d90dfc-d4e4-5542-ac3c-ea955c77db7e', 'Expense'),
	('c889d4f6-3b64-548f-aa07-8f8ab8dceed9', 'Time Off'),
	('e1e2aef5-0394-5a44-b0ce-d3c2dfd74827', 'Project'),
	('614b2b70-98c7-532e-96ea-09b9871975b6', 'Invoice'),
	('53a94c6d-2adb-581e-9628-704aaf2fc6b5', 'Attendance'),
	('2bd82d44-dd00-52d4-8ade-9778c555194e', 'Reports')
GO

INSERT INTO [dbo].[tblCountry] ([CountryId], [Name], [ruName]) VALUES
	('6a9e498e-0168-455e-9750-28063d5dc2b4', 'USA', N'США'),
	('01963edf-0eb6-554c-8e60-9ae7c8194a80', 'Canada', N'Канада'),
	('be9841b1-5301-5fa1-b684-c5c8d5be1cbc', 'Mexico', N'Мексика'),
	('c50753f6-ec4d-5ae3-a24f-7ffa59eaf53b', 'United Kingdom', N'Великобритания'),
	('9b76ea72-8971-5d7f-99d6-6f6ffcfd792b', 'Ireland', N'Ирландия'),
	('1143f072-8d69-525a-8f16-12b22f0f362c', 'Germany', N'Германия'),
	('90692dc9-e6ab-54d9-b007-00ad617bbbb5', 'France', N'Франция'),
	('453925e8-50bf-51be-9d8f-8342b2cfbbeb', 'Italy', N'Италия'),
	('becb0d22-f8aa-5f9f-be2a-a5a55500a6a1', 'Spain', N'Испания'),
	('7da45c61-a46f-56e6-9416-15e36cc9d259', 'Portugal', N'Португалия'),
	('ad703e35-1c0c-5c92-8dec-b624c331f78e', 'Netherlands', N'Нидерланды'),
	('68019596-3843-5d9b-a999-e2cbf8405f3d', 'Belgium', N'Бельгия'),
	('96b2f3d3-b2a9-5708-8bba-573727c7ec9c', 'Switzerland', N'Швейцария'),
	('e74dfc15-5611-5bfd-a733-b7e3b5ace3a0', 'Austria', N'Австрия'),
	('beb6e3b3-46c2-58e2-a200-94aad8ef000b', 'Sweden', N'Швеция'),
	('cb54bf59-5376-5890-a541-9486c328bc3b', 'Norway', N'Норвегия'),
	('9cafd0dc-979f-5e20-b39c-82b5e5e04f60', 'Denmark', N'Дания'),
	('676622a4-47d6-5d7e-bce9-40f6d21e94f8', 'Finland', N'Финляндия'),
	('ccea4e0c-5ee3-5be9-b330-b8e6a08a5a64', 'Poland', N'Польша'),
	('efd983ca-8dd0-5b1e-a058-d4d72c489ca1', 'Czech Republic', N'Чехия'),
	('5214af9d-b6ae-582f-ab8c-2a486a8c316a', 'Russia', N'Россия'),
	('da2e2f87-5cdc-5d96-8b99-e96445f38d1b', 'Ukraine', N'Украина'),
	('401bd1ff-9da6-5f69-863b-b43cd7ccc096', 'Belarus', N'Беларусь'),
	('e250ba9e-88ac-5054-8ce4-07b49093890b', 'Kazakhstan', N'Казахстан'),
	('412b1744-192f-5073-80db-fb4fcba9e358', 'Turkey', N'Турция'),
	('ba685bc3-9054-5c1f-8dd0-274d99922e48', 'Israel', N'Израиль'),
	('7e97b0fc-4743-5d13-b9b3-6545ba0e17d8', 'United Arab Emirates', N'ОАЭ'),
	('19db152d-26d1-5fc6-9621-e4645cda88c2', 'Saudi Arabia', N'Саудовская Аравия'),
	('b1c283ff-f7d2-5d47-a53f-5ca2cacbcd21', 'Egypt', N'Египет'),
	('51427a72-7713-54e8-9ccb-2274e85ed015', 'South Africa', N'ЮАР'),
	('69e92baa-1f43-57cd-80d6-feaa3488ffc2', 'Nigeria', N'Нигерия'),
	('d0eecb90-cf79-5c6e-95fd-42e3cbe29a8b', 'Kenya', N'Кения'),
	('1fbc3526-f416-53a1-b0d9-4dc58fa355bd', 'India', N'Индия'),
	('42dd1ac9-9c7d-55c0-bf61-5730f8d76fe0', 'Pakistan', N'Пакистан'),
	('2ac1e9a2-c36a-5121-a8c5-d55ff66b829c', 'China', N'Китай'),
	('fa6216f2-dc1e-555c-921a-3cf573e54f89', 'Japan', N'Япония'),
	('786120de-c32d-5b5c-8971-e655eeb5825e', 'South Korea', N'Южная Корея'),
	('b3c82536-d1c5-52a7-8729-96a7d093111a', 'Singapore', N'Сингапур'),
	('bfffc8bc-a71c-5c77-8293-9a801442cef2', 'Malaysia', N'Малайзия'),
	('eb9f7621-4fd3-51a2-86d5-dd94846eb5d2', 'Indonesia', N'Индонезия'),
	('5e517627-77d7-5ebc-86d3-f7f2bc20dff9', 'Philippines', N'Филиппины'),
	('4d23ad25-8486-5805-af08-ca9bbd150a95', 'Thailand', N'Таиланд'),
	('c410384f-82e9-5eb0-bcfa-7277a0e4ada1', 'Vietnam', N'Вьетнам'),
	('8c000c9a-b51a-581a-a8b9-fd37eb9035fd', 'Australia', N'Австралия'),
	('028844d3-fdec-53f3-9500-323c2d012b98', 'New Zealand', N'Новая Зеландия'),
	('a103f50b-77d6-5a74-a32a-2181b94f3e83', 'Brazil', N'Бразилия'),
	('6b85f758-640e-5f1d-a721-681e9e900283', 'Argentina', N'Аргентина'),
	('fb75e266-adac-5949-b724-d40af9ea2f8c', 'Chile', N'Чили'),
	('69c2cd77-1e1d-52ac-a342-0376f757a6e5', 'Colombia', N'Колумбия'),
	('20b13a79-49ad-55c1-929c-7203df041a61', 'Peru', N'Перу')
GO

INSERT INTO [dbo].[tblCurrency] ([CurrencyId], [Name], [ruName], [Symbol]) VALUES
	('5b5e4c3c-1a9a-4548-8fc9-4c6e31cb935a', 'US Dollar', N'Доллар США', '$'),
	('df6afae7-c8a1-51a9-a9c6-d0e0b7cd4fc7', 'Euro', N'Евро', N'€'),
	('4c98948b-ae84-507e-b112-de25729edc99', 'British Pound', N'Фунт стерлингов', N'£'),
	('5dbff1aa-61f9-521c-b0ed-12db17fd759e', 'Russian Ruble', N'Российский рубль', N'₽'),
	('05065357-fb14-51f7-8037-8e9eb409cb2a', 'Canadian Dollar', N'Канадский доллар', 'C$'),
	('46f60c5d-5eed-5701-aab8-1287cf863b0c', 'Australian Dollar', N'Австралийский доллар', 'A$'),
	('7248805c-645f-539d-a190-11e1584a0b75', 'Japanese Yen', N'Японская иена', N'¥'),
	('057f328d-cdcf-5602-9668-3664633dcbd5', 'Chinese Yuan', N'Китайский юань', N'CN¥'),
	('fc3c121d-624f-51db-b3c2-b4b49786f4da', 'Indian Rupee', N'Индийская рупия', N'₹'),
	('1fdbfb5e-28ed-55a1-bab8-319f6f947f7c', 'Swiss Franc', N'Швейцарский франк', 'CHF'),
	('f8bda02f-102b-5baa-beeb-55b58fa0fb95', 'Swedish Krona', N'Шведская крона', 'kr'),
	('6b6d53bd-a09a-5379-9b3b-84264e308b94', 'Norwegian Krone', N'Норвежская крона', 'kr'),
	('4fc110ee-12a7-58b3-8518-51974b951119', 'Danish Krone', N'Датская крона', 'kr'),
	('614d6205-c5fe-5287-a2c5-8da1b7fc0a9c', 'Polish Zloty', N'Польский злотый', N'zł'),
	('d7669b24-b808-5484-b1eb-91f2b123de5b', 'Ukrainian Hryvnia', N'Украинская гривна', N'₴'),
	('f1f6f64b-2dc8-52ac-96fb-78322786d1a6', 'Kazakhstani Tenge', N'Казахстанский тенге', N'₸'),
	('911e9423-112d-5816-a748-1f986c5394b4', 'Turkish Lira', N'Турецкая лира', N'₺'),
	('35984041-d0a5-5b7e-9a7f-e89c867ba0af', 'UAE Dirham', N'Дирхам ОАЭ', 'AED'),
	('75d5eebb-d056-5ce6-9db8-493e84234379', 'Singapore Dollar', N'Сингапурский доллар', 'S$'),
	('f6c932d2-f751-5fae-8787-a50561a936ec', 'Brazilian Real', N'Бразильский реал', 'R$'),
	('97cbd9cb-63e9-56f6-9fb0-62cab7dd974e', 'Mexican Peso', N'Мексиканский песо', 'MX$'),
	('ad1ec886-e999-500c-ae9a-0cd8ad79ad00', 'South African Rand', N'Южноафриканский рэнд', 'R')
GO

INSERT INTO [dbo].[tblLanguage] ([LanguageId], [Name], [Culture]) VALUES
	('afae9d5c-3c05-4a20-8ea1-5b7abc2530cd', 'English', 'en-US'),
	('6c79ecb4-6cda-52ab-a510-b6897d74e9a3', 'Russian', 'ru-RU')
GO

INSERT INTO [dbo].[tblStandardFormat] ([StandardFormatId], [Name], [ruName]) VALUES
	('dd04e00d-233d-5ab7-8b96-f7bf0dac9f6b', 'English (United States)', N'Английский (США)'),
	('0cde6c91-44d9-57a6-8c8b-e2848f5ba549', 'Russian (Russia)', N'Русский (Россия)')
GO

INSERT INTO [dbo].[tblTimeZone] ([TimeZoneId], [Name], [ruName], [TimeZoneValue]) VALUES
	('a99359a1-60ab-57eb-aa17-a78e27c83ada', '(UTC-10:00) Hawaii', N'(UTC-10:00) Гавайи', 'Pacific/Honolulu'),
	('6f387773-1e28-598c-a403-ae3ed11662ca', '(UTC-09:00) Alaska', N'(UTC-09:00) Аляска', 'America/Anchorage'),
	('88226e45-6aae-552b-879d-9b5ea24a2138', '(UTC-08:00) Pacific Time (US & Canada)', N'(UTC-08:00) Тихоокеанское время (США и Канада)', 'America/Los_Angeles'),
	('812b4283-c574-57f8-92d3-16929cc08f0e', '(UTC-07:00) Arizona', N'(UTC-07:00) Аризона', 'America/Phoenix'),
	('9676f8b9-fb3f-5fd9-b1ba-66634553ae98', '(UTC-07:00) Mountain Time (US & Canada)', N'(UTC-07:00) Горное время (США и Канада)', 'America/Denver'),
	('0d9b2ed0-356f-56e2-863c-97bf0e1ee0e2', '(UTC-06:00) Central Time (US & Canada)', N'(UTC-06:00) Центральное время (США и Канада)', 'America/Chicago'),
	('08a5ba80-8bf4-5c0b-ae20-5fc902c43846', '(UTC-06:00) Mexico City', N'(UTC-06:00) Мехико', 'America/Mexico_City'),
	('21235cad-6b7c-5d3c-b2ae-9979838406bc', '(UTC-05:00) Eastern Time (US & Canada)', N'(UTC-05:00) Восточное время (США и Канада)', 'America/New_York'),
	('1e66bd0c-8136-516c-9099-5fc510713967', '(UTC-05:00) Bogota, Lima', N'(UTC-05:00) Богота, Лима', 'America/Bogota'),
	('a2deaccc-e93c-5de1-bc8d-289426561342', '(UTC-04:00) Atlantic Time (Canada)', N'(UTC-04:00) Атлантическое время (Канада)', 'America/Halifax'),
	('4ab4aad5-40f6-5592-8fbf-8a0f53c6df92', '(UTC-03:00) Brasilia', N'(UTC-03:00) Бразилиа', 'America/Sao_Paulo'),
	('a0acdfb8-941d-5a64-8f57-5aa343bc40ab', '(UTC-03:00) Buenos Aires', N'(UTC-03:00) Буэнос-Айрес', 'America/Argentina/Buenos_Aires'),
	('91b096ec-d78c-501c-8e30-381ec841fd8f', '(UTC) Coordinated Universal Time', N'(UTC) Всемирное координированное время', 'Etc/UTC'),
	('ea74c2e5-2d1b-5d3e-9509-44aa16c667df', '(UTC+00:00) London, Dublin, Lisbon', N'(UTC+00:00) Лондон, Дублин, Лиссабон', 'Europe/London'),
	('79f39175-dc7a-5027-bf5d-d2e65fd184b2', '(UTC+01:00) Berlin, Rome, Stockholm, Vienna', N'(UTC+01:00) Берлин, Рим, Стокгольм, Вена', 'Europe/Berlin'),
	('73c00c93-1253-56a9-adab-d9a4f20faffe', '(UTC+01:00) Paris, Brussels, Madrid', N'(UTC+01:00) Париж, Брюссель, Мадрид', 'Europe/Paris'),
	('6dad8e82-6081-5005-b480-9796c718981c', '(UTC+01:00) Warsaw, Prague, Budapest', N'(UTC+01:00) Варшава, Прага, Будапешт', 'Europe/Warsaw'),
	('6a4f75e1-3aa3-5b78-b635-3408893c6809', '(UTC+01:00) West Central Africa', N'(UTC+01:00) Западная Центральная Африка', 'Africa/Lagos'),
	('932b0238-659a-5975-87cc-5696d18c448d', '(UTC+02:00) Kyiv, Helsinki, Riga', N'(UTC+02:00) Киев, Хельсинки, Рига', 'Europe/Kiev'),
	('e36ec9f7-14ee-5263-8710-999213c57dce', '(UTC+02:00) Kaliningrad', N'(UTC+02:00) Калининград', 'Europe/Kaliningrad'),
	('dfdd0884-d895-55ed-b9df-c431dbb417b8', '(UTC+02:00) Athens, Bucharest', N'(UTC+02:00) Афины, Бухарест', 'Europe/Athens'),
	('56e9f0a7-0fb5-530f-b70f-d676aef01859', '(UTC+02:00) Cairo', N'(UTC+02:00) Каир', 'Africa/Cairo'),
	('e27262dd-f423-5c4a-a0c1-0b6cd4e5d708', '(UTC+02:00) Jerusalem', N'(UTC+02:00) Иерусалим', 'Asia/Jerusalem'),
	('cf05ac96-9c4f-5782-96ef-64d01b3d29fc', '(UTC+02:00) Harare, Pretoria', N'(UTC+02:00) Хараре, Претория', 'Africa/Johannesburg'),
	('7acdf0e0-eedb-5da7-a737-385db9d20bf1', '(UTC+03:00) Moscow, St. Petersburg', N'(UTC+03:00) Москва, Санкт-Петербург', 'Europe/Moscow'),
	('49197032-0c57-5714-b7ce-89b59e302f70', '(UTC+03:00) Minsk', N'(UTC+03:00) Минск', 'Europe/Minsk'),
	('1fbb0cac-92aa-5e1e-9b9c-0ad6666501af', '(UTC+03:00) Istanbul', N'(UTC+03:00) Стамбул', 'Europe/Istanbul'),
	('af5e534c-f5ba-5277-a235-4f4d27f2cf51', '(UTC+03:00) Kuwait, Riyadh', N'(UTC+03:00) Кувейт, Эр-Рияд', 'Asia/Riyadh'),
	('51c12e88-74c3-56a6-b129-4165fe0743a3', '(UTC+03:00) Nairobi', N'(UTC+03:00) Найроби', 'Africa/Nairobi'),
	('71f89e27-690b-52c2-9bb4-9668cc6858f5', '(UTC+04:00) Samara', N'(UTC+04:00) Самара', 'Europe/Samara'),
	('a5e8b80c-7d2e-58c3-a193-5505bb2deaae', '(UTC+04:00) Abu Dhabi, Muscat', N'(UTC+04:00) Абу-Даби, Маскат', 'Asia/Dubai'),
	('6d580cb8-4fb6-5d68-a022-3cfb1fd6a223', '(UTC+05:00) Yekaterinburg', N'(UTC+05:00) Екатеринбург', 'Asia/Yekaterinburg'),
	('ce9224ca-ac86-5a8f-ada1-c866e53fffb3', '(UTC+05:00) Islamabad, Karachi', N'(UTC+05:00) Исламабад, Карачи', 'Asia/Karachi'),
	('dcf384d8-7db5-59f7-9db3-eae21a724615', '(UTC+05:30) Chennai, Kolkata, Mumbai, New Delhi', N'(UTC+05:30) Ченнай, Калькутта, Мумбаи, Нью-Дели', 'Asia/Kolkata'),
	('bca1d109-3cb1-564a-8198-683f2e228ed2', '(UTC+06:00) Astana, Almaty', N'(UTC+06:00) Астана, Алматы', 'Asia/Almaty'),
	('13e4aab3-8f10-5832-8adc-67d2e52fd561', '(UTC+06:00) Omsk', N'(UTC+06:00) Омск', 'Asia/Omsk'),
	('265d390f-0048-53e4-9657-f8fe5561ae61', '(UTC+07:00) Novosibirsk', N'(UTC+07:00) Новосибирск', 'Asia/Novosibirsk'),
	('fdb52693-d67b-53a7-b25c-36dbc146919a', '(UTC+07:00) Krasnoyarsk', N'(UTC+07:00) Красноярск', 'Asia/Krasnoyarsk'),
	('60e4e30b-4c57-5729-8814-edd726efaf01', '(UTC+07:00) Bangkok, Hanoi, Jakarta', N'(UTC+07:00) Бангкок, Ханой, Джакарта', 'Asia/Bangkok'),
	('92127bf2-92aa-5260-9115-3deee0809724', '(UTC+08:00) Irkutsk', N'(UTC+08:00) Иркутск', 'Asia/Irkutsk'),
	('702926b0-3a17-54a2-8b92-3c247ced79fc', '(UTC+08:00) Beijing, Hong Kong', N'(UTC+08:00) Пекин, Гонконг', 'Asia/Shanghai'),
	('cacc2a57-0e82-57af-adf3-512010d202f3', '(UTC+08:00) Kuala Lumpur, Singapore', N'(UTC+08:00) Куала-Лумпур, Сингапур', 'Asia/Singapore'),
	('6e9e1505-a6fd-5f6f-a2b5-6f64b67cab52', '(UTC+08:00) Perth', N'(UTC+08:00) Перт', 'Australia/Perth'),
	('1e29489e-bf2c-5c87-b078-d1582f284289', '(UTC+09:00) Yakutsk', N'(UTC+09:00) Якутск', 'Asia/Yakutsk'),
	('a536d61c-f3f0-5cf9-b390-08e953b69377', '(UTC+09:00) Osaka, Sapporo, Tokyo', N'(UTC+09:00) Осака, Саппоро, Токио', 'Asia/Tokyo'),
	('67694054-a908-5f0c-ba14-2f4c3db47903', '(UTC+09:00) Seoul', N'(UTC+09:00) Сеул', 'Asia/Seoul'),
	('8a4ca547-c766-52c4-a7f9-8da8580e61ed', '(UTC+10:00) Vladivostok', N'(UTC+10:00) Владивосток', 'Asia/Vladivostok'),
	('fd51357c-fb08-5eae-962b-a1bf6baa5014', '(UTC+10:00) Canberra, Melbourne, Sydney', N'(UTC+10:00) Канберра, Мельбурн, Сидней', 'Australia/Sydney'),
	('64c04c9a-3e58-581f-940b-93f0ef381adb', '(UTC+11:00) Magadan', N'(UTC+11:00) Магадан', 'Asia/Magadan'),
	('48d02828-289b-5b48-9370-551c7c9f43c9', '(UTC+12:00) Petropavlovsk-Kamchatsky', N'(UTC+12:00) Петропавловск-Камчатский', 'Asia/Kamchatka'),
	('7aa2187e-b928-5dfc-b8ac-073660b820b3', '(UTC+12:00) Auckland, Wellington', N'(UTC+12:00) Окленд, Веллингтон', 'Pacific/Auckland')
GO

INSERT INTO [dbo].[tblApprovalType] ([ApprovalTypeId], [Name]) VALUES
	('9d0d9ba4-a49d-4c53-89a9-d3df4137a3d3', 'Specific Employee'),
	('2fc7a72f-3c2e-4839-94b4-a9852bbbe776', 'Specific Client Employee'),
	('85d172c0-6afc-4f13-bae7-740c6be51f18', 'Project Manager'),
	('b626ac64-a426-47b6-b119-b73d3a57c36d', 'Employee Manager'),
	('dd9fd79c-52dc-4ac3-bfaf-c75eaf9d97e8', 'Team Lead')
GO

INSERT INTO [dbo].[tblTimesheetPeriodType] ([TimesheetPeriodTypeId], [Name], [InitialDayPeriod], [InitialDayMonth], [StatusId], [StatusChangeDate], [CreationDate], [CreatedById], [ModificationDate], [ModifyById], [AccountId]) VALUES
	('08098381-335f-4a03-b224-e7a19e1d6aa0', 'Weekly', '1900-01-01T00:00:00', '1900-01-01T00:00:00', 'ac0122d5-3eb2-4d37-adc4-ec6210805968', '2015-01-01T00:00:00', '2015-01-01T00:00:00', '00000000-0000-0000-0000-000000000000', '2015-01-01T00:00:00', '00000000-0000-0000-0000-000000000000', '00000000-0000-0000-0000-000000000000'),
	('2c175bd5-b6f2-4a28-b1f4-07fbf1c9c3bd', 'Bi-Weekly', '1900-01-01T00:00:00', '1900-01-01T00:00:00', 'ac0122d5-3eb2-4d37-adc4-ec6210805968', '2015-01-01T00:00:00', '2015-01-01T00:00:00', '00000000-0000-0000-0000-000000000000', '2015-01-01T00:00:00', '00000000-0000-0000-0000-000000000000', '00000000-0000-0000-0000-000000000000'),
	('55157728-4fc5-4f37-8e6d-72818d2e445a', 'Semi-Monthly', '1900-01-01T00:00:00', '1900-01-01T00:00:00', 'ac0122d5-3eb2-4d37-adc4-ec6210805968', '2015-01-01T00:00:00', '2015-01-01T00:00:00', '00000000-0000-0000-0000-000000000000', '2015-01-01T00:00:00', '00000000-0000-0000-0000-000000000000', '00000000-0000-0000-0000-000000000000'),
	('227c2f62-03e8-419b-9a04-1313d6db10ec', 'Monthly', '1900-01-01T00:00:00', '1900-01-01T00:00:00', 'ac0122d5-3eb2-4d37-adc4-ec6210805968', '2015-01-01T00:00:00', '2015-01-01T00:00:00', '00000000-0000-0000-0000-000000000000', '2015-01-01T00:00:00', '00000000-0000-0000-0000-000000000000', '00000000-0000-0000-0000-000000000000'),
	('e0877e89-4d5e-4363-aa48-1127c53b9057', 'Daily', '1900-01-01T00:00:00', '1900-01-01T00:00:00', 'ac0122d5-3eb2-4d37-adc4-ec6210805968', '2015-01-01T00:00:00', '2015-01-01T00:00:00', '00000000-0000-0000-0000-000000000000', '2015-01-01T00:00:00', '00000000-0000-0000-0000-000000000000', '00000000-0000-0000-0000-000000000000')
GO

INSERT INTO [dbo].[tblAbsenceType] ([AbsenceTypeId], [ID], [Name], [StatusId], [StatusChangeDate], [CreationDate], [CreatedById], [ModificationDate], [ModifyById], [AccountId]) VALUES
	('63beb4c0-89db-4ca2-a94d-a52a7f010c06', 1, 'Present', 'ac0122d5-3eb2-4d37-adc4-ec6210805968', '2015-01-01T00:00:00', '2015-01-01T00:00:00', '00000000-0000-0000-0000-000000000000', '2015-01-01T00:00:00', '00000000-0000-0000-0000-000000000000', '00000000-0000-0000-0000-000000000000'),
	('cb0fb1d8-6f7d-4cfe-9f2b-967c53aa7412', 2, 'Absent', 'ac0122d5-3eb2-4d37-adc4-ec6210805968', '2015-01-01T00:00:00', '2015-01-01T00:00:00', '00000000-0000-0000-0000-000000000000', '2015-01-01T00:00:00', '00000000-0000-0000-0000-000000000000', '00000000-0000-0000-0000-000000000000'),
	('258d3324-ce87-4830-9e9c-9466ad31f544', 3, 'Holiday', 'ac0122d5-3eb2-4d37-adc4-ec6210805968', '2015-01-01T00:00:00', '2015-01-01T00:00:00', '00000000-0000-0000-0000-000000000000', '2015-01-01T00:00:00', '00000000-0000-0000-0000-000000000000', '00000000-0000-0000-0000-000000000000'),
	('b4ab0ea3-f092-48af-8960-e652d8ca43f4', 4, 'Other', 'ac0122d5-3eb2-4d37-adc4-ec6210805968', '2015-01-01T00:00:00', '2015-01-01T00:00:00', '00000000-0000-0000-0000-000000000000', '2015-01-01T00:00:00', '00000000-0000-0000-0000-000000000000', '00000000-0000-0000-0000-000000000000')
GO

INSERT INTO [dbo].[tblWeekDay] ([WeekDayId], [Name], [SortOrder]) VALUES
	('9c4fb23f-1d80-40be-ba4b-0a6875f0e194', 'Sunday', 1),
	('58d58796-91ba-4506-acf0-491a3f1e8818', 'Monday', 2),
	('804d2366-7fa4-4b1e-936f-a94d99ed35bd', 'Tuesday', 3),
	('7e3574d5-58ca-4bc8-bd76-2a34f01b97cf', 'Wednesday', 4),
	('8462fa2a-34f3-49a8-a43f-db382cbb5965', 'Thursday', 5),
	('aad6fe0f-8261-4678-b75f-e7c7957f1974', 'Friday', 6),
	('276ffcc1-8446-48d3-a8cb-9d4c061bfa11', 'Saturday', 7)
GO

INSERT INTO [dbo].[tblTimeEntryMode] ([TimeEntryModeId], [Name], [ruName]) VALUES
	('79a310f4-d604-49d2-b583-0dd6aa5b33ba', 'Period View', N'По периоду'),
	('4628ff99-5937-4cb4-82ed-ffdca5168659', 'Day View', N'По дням')
GO

INSERT INTO [dbo].[tblTimeEntryClockFormat] ([TimeEntryClockFormatId], [Name], [ruName]) VALUES
	('44005edc-a909-42e1-b463-1e982e0d818f', 'hh:mm', N'чч:мм')
GO

INSERT INTO [dbo].[tblTimeEntryHoursFormat] ([TimeEntryHoursFormatId], [Name], [ruName]) VALUES
	('1dc040f6-6398-4640-b06c-c90c698337dc', 'Time (hh:mm)', N'Время (чч:мм)')
GO

INSERT INTO [dbo].[tblShowAdditionalProjectInformationTypeinTimesheet] ([ShowAdditionalProjectInformationTypeinTimesheetId], [Name], [ruName]) VALUES
	('3bab0849-d979-48d4-adf8-57cb7a6e725a', 'None', N'Нет')
GO

INSERT INTO [dbo].[tblShowAdditionalTaskInformationTypeinTimesheet] ([ShowAdditionalTaskInformationTypeinTimesheetId], [Name], [ruName]) VALUES
	('c70d5f62-abd9-4846-abbe-fe9423ed329a', 'None', N'Нет')
GO

INSERT INTO [dbo].[tblShowCostCenterInTimesheetBy] ([ShowCostCenterInTimesheetById], [Name], [ruName]) VALUES
	('dfc411ad-d667-4460-a251-4133c1acc260', 'Account', N'Учётная запись')
GO

INSERT INTO [dbo].[tblSortTimesheetBy] ([SortTimesheetById], [Name], [ruName]) VALUES
	('6d290ad7-de42-40d9-b359-c6ad2d6525f5', 'Default', N'По умолчанию')
GO

INSERT INTO [dbo].[tblSortTaskBy] ([SortTaskById], [Name], [ruName]) VALUES
	('44f734c1-ba23-4245-8426-877499fc5e1a', 'Task Id', N'Код задачи'),
	('65bfd8e0-9621-43b6-9ef3-f49ff1b82f23', 'Deadline', N'Срок')
GO

INSERT INTO [dbo].[tblShowTimeOffTypesBy] ([ShowTimeOffTypesById], [Name], [ruName]) VALUES
	('c786cadc-3cd6-4cc1-a7eb-e071d1e99dfe', 'Employee', N'Сотрудник')
GO

INSERT INTO [dbo].[tblPageSize] ([PageSizeId], [Size]) VALUES
	('e9649581-55b8-55b1-aa02-f89839de88ef', 10),
	('f7a23380-6ed2-408c-afa2-d4cbfb060c10', 20),
	('b348cf0b-19bf-503c-bc05-c79734fe673f', 50),
	('f07a0cad-abf0-5bf0-bf63-07fa194a29d6', 100)
GO

INSERT INTO [dbo].[tblEarnPeriod] ([EarnPeriodId], [Name], [SortOrder]) VALUES
	('a98755fe-331f-4d5a-a687-ddda44619aa6', 'Never', 1),
	('0815b0cc-1cfa-58e1-863f-1ed993b3143d', 'Every Month', 2),
	('4632dd42-9bf1-5189-8dbd-4427f060618f', 'Every Year', 3)
GO

INSERT INTO [dbo].[tblResetAt] ([ResetAtId], [Name], [SortOrder]) VALUES
	('42b6566f-1545-4ed3-9be2-c9078d54b097', 'Never', 1),
	('ed4a672c-244e-4166-baeb-0d712c5a5b9c', 'Every Month', 2),
	('53fa8a80-06cf-472b-963f-570f85d40cb9', 'Every Year', 3)
GO

INSERT INTO [dbo].[tblPrefix] ([PrefixId], [Name], [ruName]) VALUES
	('27306578-4ca3-54d7-be96-1792dff80ccd', 'Mr.', N'Г-н'),
	('576a93b5-468b-5001-8538-c8c0edef8b96', 'Mrs.', N'Г-жа'),
	('3ee417d5-c612-5353-9a4c-fdfc0c6d37bb', 'Ms.', N'Г-жа'),
	('7bfdb71b-a936-5089-8e54-1adb5f2b7cf7', 'Dr.', N'Д-р')
GO

INSERT INTO [dbo].[tblBillingCategory] ([BillingCategoryId], [Name]) VALUES
	('71e68d9a-ea6a-4804-b2b2-173e48414c45', 'Employee'),
	('3f28c80e-37ea-441e-996b-08381a985617', 'Project/Client')
GO

INSERT INTO [dbo].[tblBillingRateType] ([BillingRateTypeId], [Name]) VALUES
	('1bd4d872-a712-4508-8c93-ed7ebc71c2b2', 'Employee Own Billing Rate'),
	('277647d0-0823-4b9b-a0c7-670fb9d9b1fd', 'Project Employee Billing Rate'),
	('7c9c8914-9704-4bdc-80e7-f3d1aa160adf', 'Project Task Billing Rate'),
	('bbf896c5-ba2d-433b-9954-d3a6bae7eab1', 'Project Roles Billing Rate')
GO

INSERT INTO [dbo].[tblProjectBillingType] ([ProjectBillingTypeId], [Name]) VALUES
	('fd5d392a-600b-45f1-8570-3f644d040ae9', 'Per Hour'),
	('bd7fa027-e6f3-48bf-ae99-36213d5d2759', 'Fixed Bid')
GO

INSERT INTO [dbo].[tblInvoiceBillingType] ([InvoiceBillingTypeId], [Name], [ruName]) VALUES
	('04ee5cb6-86e3-4619-ad37-06ce13ab2724', 'Per Hour', N'Почасовая')
GO

INSERT INTO [dbo].[tblTaxCode] ([TaxCodeId], [ID], [Name], [Formula], [TaxZoneId], [StatusId], [StatusChangeDate], [CreationDate], [CreatedById], [ModificationDate], [ModifyById], [AccountId]) VALUES
	('40db6a71-f7e6-4f1b-b23c-71f34d955fff', 1, 'GST', '', '00000000-0000-0000-0000-000000000000', 'ac0122d5-3eb2-4d37-adc4-ec6210805968', '2015-01-01T00:00:00', '2015-01-01T00:00:00', '00000000-0000-0000-0000-000000000000', '2015-01-01T00:00:00', '00000000-0000-0000-0000-000000000000', '00000000-0000-0000-0000-000000000000'),
	('883b9fb1-1eac-4b5d-b68f-c2b7db19857a', 2, 'Airport Tax', '', '00000000-0000-0000-0000-000000000000', 'ac0122d5-3eb2-4d37-adc4-ec6210805968', '2015-01-01T00:00:00', '2015-01-01T00:00:00', '00000000-0000-0000-0000-000000000000', '2015-01-01T00:00:00', '00000000-0000-0000-0000-000000000000', '00000000-0000-0000-0000-000000000000')
GO

INSERT INTO [dbo].[tblRecipientType] ([RecipientTypeId], [Name]) VALUES
	('fdfc3c2d-4923-4502-91c4-e0a70b78ffae', 'Employee'),
	('d9a37912-284f-4efb-bd12-51e8fedd7190', 'ClientEmployee')
GO

INSERT INTO [dbo].[tblEmailNotification] ([EmailNotificationId], [Name]) VALUES
	('803d60d7-5d38-477b-81c8-03a62a5de6bc', 'Email notification attachment'),
	('33bbcb8f-6c93-483c-8cff-066090fc428e', 'Timesheet rejected notification'),
	('d312c854-1afb-4cab-b3a7-095b07f3a111', 'Task update notification'),
	('d4ed65ec-15d3-49b8-89a3-0afd6542543c', 'Employee add notification'),
	('85cd9c99-b0f7-490d-90c3-18723c5420a3', 'Instant time off approval pending notification'),
	('a6ad8123-3b39-4fa7-a7cd-1a94045e5c0e', 'Instant expense approval pending notification'),
	('089090fd-029f-4120-bda0-1e668a459e7f', 'Expense entry rejected notification'),
	('fed571c2-2c4a-41d3-9667-1f1868736d65', 'Time off approved notification'),
	('935c52ed-d22b-46c9-8e46-22b80bf35607', 'Expense entry rejected notification to approver client employee'),
	('8aabf837-6bf7-429e-ad3f-279e16a961ea', 'Expense entry approved notification to approver'),
	('42b762c3-5b55-407a-b7ae-2aeede3a56b4', 'Expense entry approved notification'),
	('21fa5b77-a4f8-4d9a-9173-2c7aae45a942', 'Timesheet rejected notification to approver client employee'),
	('eb4e015f-5ef3-469b-b72f-2f057cb7f24f', 'Timesheet overdue notification to employee manager'),
	('68da25e7-d620-4086-abca-5353bbf02fe2', 'Task add notification'),
	('114d026d-1f9c-4d4c-bc21-6cd7e4cea73e', 'Timesheet approved notification'),
	('d8b38fc6-bc7e-45c6-b130-6f1ac43ff673', 'Forgot password notification'),
	('76b5dfe2-0806-4ef2-8b2d-7be24902b301', 'Daily time entry notification to employee manager'),
	('a2f924e9-838a-4d89-ae9d-8abe3ef27536', 'Timesheet overdue notification to administrator'),
	('b45e4fbb-4cf0-4d63-a56a-9891482b2c59', 'Daily expense approval pending notification'),
	('9a601f01-bf00-4940-8159-9f747a52def0', 'Timesheet overdue notification to team lead'),
	('7e5d9fc6-fdad-4af1-ac43-aed40f3c6c38', 'Daily time off approval pending notification'),
	('79ed6ca8-937e-4a30-88da-afcc0a565730', 'Timesheet approved notification to approver'),
	('31c4f856-b1cd-496b-bc45-b623f4b7ce19', 'Timesheet due notification'),
	('ff7ca74d-b438-4df6-87b4-be4567fe15f5', 'Daily time entry notification to team lead'),
	('9197e6f1-b532-4db8-9306-c36af76b4c29', 'Daily time entry notification to employee'),
	('79597968-19b4-4875-af4c-cfcef22e0b77', 'Expense entry approved notification to approver client employee'),
	('8d7249ca-24a2-45f6-ae91-d81e1d0deb6c', 'Time off rejected notification'),
	('24827ecb-c0ac-4bb8-a08c-d9dad4571460', 'Timesheet approved notification to approver client employee'),
	('a63533af-e763-4a5b-8f99-dfdf28ae37ff', 'Timesheet rejected notification to approver'),
	('89249a1e-6458-43e2-ab84-e26005bca64e', 'Timesheet overdue notification to project manager'),
	('bf9e0dec-4efe-4c52-8180-e34655e8ee8d', 'Timesheet overdue notification'),
	('f3871613-d40c-408c-bae1-e702b7c46b04', 'Instant timesheet approval pending notification'),
	('643358b9-36f1-4643-adc9-e7cb68cd7c5b', 'Daily timesheet approval pending notification'),
	('79c9ed4b-9dde-495a-9b43-ebf9159890eb', 'Daily time entry notification to project manager'),
	('604661ca-c0b8-404d-bbd8-f98c99e53243', 'Expense entry rejected notification to rejector'),
	('bb27fa2c-f2df-450f-af3f-f9c1c7162f40', 'Daily time entry notification to administrator'),
	('b3755db5-f582-45b1-85a4-1c030fe1e0cc', 'Instant timesheet approval pending notification client'),
	('bc17c438-c583-49f1-b384-3254f9d918b4', 'Instant expense approval pending notification client')
GO

INSERT INTO [dbo].[tblEmailTag] ([EmailTagId], [Name], [RecipientTypeId], [TableName], [FieldName], [StatusId], [StatusChangeDate], [CreationDate], [ModificationDate]) VALUES
	('5f0a6a52-7d3e-4b8f-9c41-0e6b2d7a1c01', 'EmployeeFirstName', 'fdfc3c2d-4923-4502-91c4-e0a70b78ffae', 'tblEmployee', 'FirstName', 'ac0122d5-3eb2-4d37-adc4-ec6210805968', GETDATE(), GETDATE(), GETDATE()),
	('5f0a6a52-7d3e-4b8f-9c41-0e6b2d7a1c02', 'ClientEmployeeFirstName', 'd9a37912-284f-4efb-bd12-51e8fedd7190', 'tblClientEmployee', 'FirstName', 'ac0122d5-3eb2-4d37-adc4-ec6210805968', GETDATE(), GETDATE(), GETDATE())
GO

INSERT INTO [dbo].[tblEmailNotificationTemplate] ([EmailNotificationId], [Subject], [Body], [RecipientTypeId], [RecipientId], [Description], [StatusId], [StatusChangeDate], [CreationDate], [ModificationDate])
	SELECT [EmailNotificationId], [Name], N'Dear /*EmployeeFirstName*/, ' + [Name] + N'.', 'fdfc3c2d-4923-4502-91c4-e0a70b78ffae', '00000000-0000-0000-0000-000000000000', [Name], 'ac0122d5-3eb2-4d37-adc4-ec6210805968', GETDATE(), GETDATE(), GETDATE()
	FROM [dbo].[tblEmailNotification] WHERE [Name] NOT LIKE '%client%'
GO

INSERT INTO [dbo].[tblEmailNotificationTemplate] ([EmailNotificationId], [Subject], [Body], [RecipientTypeId], [RecipientId], [Description], [StatusId], [StatusChangeDate], [CreationDate], [ModificationDate])
	SELECT [EmailNotificationId], [Name], N'Dear /*ClientEmployeeFirstName*/, ' + [Name] + N'.', 'd9a37912-284f-4efb-bd12-51e8fedd7190', '00000000-0000-0000-0000-000000000000', [Name], 'ac0122d5-3eb2-4d37-adc4-ec6210805968', GETDATE(), GETDATE(), GETDATE()
	FROM [dbo].[tblEmailNotification] WHERE [Name] LIKE '%client%'
GO

UPDATE [dbo].[tblEmailNotificationTemplate] SET [Body] = N'Dear /*EmployeeFirstName*/, your login is /xml*EmailAddress*xml/ and your password is /xml*Password*xml/.'
	WHERE [EmailNotificationId] = 'd8b38fc6-bc7e-45c6-b130-6f1ac43ff673'
GO

INSERT INTO [dbo].[tblEmailServerInfo] ([EmailServerInfoId], [SMTPServerName], [AdministratorEmailAddress], [SMTPUserName], [SMTPUserPassword], [RequestMailTo], [AllowEmail], [SMTPPort], [STMPSSL]) VALUES
	('ffb04aa6-be1b-4ab4-a320-a3ea2cb43566', '127.0.0.1', 'admin@localhost', '', '', 'admin@localhost', 0, 25, 0)
GO

INSERT INTO [dbo].[tblFormatType] ([FormatTypeID], [Name], [ruName]) VALUES
	('170ab591-ab34-4e56-b445-cd4ac47230a2', 'MS Project', 'MS Project'),
	('92ee277e-7818-42e3-8590-9443f3fdfffd', 'CSV', 'CSV'),
	('35eee98e-4a3f-4a3b-a839-b71fbd596868', 'IIF', 'IIF')
GO

INSERT INTO [dbo].[tblDataSource] ([DataSourceID], [Name], [ruName], [FormatTypeID]) VALUES
	('45724f01-a4b0-41a9-920e-b3e848646b0a', 'Project', N'Проект', '170ab591-ab34-4e56-b445-cd4ac47230a2'),
	('e07f3468-de4e-402f-b343-47caf1a47511', 'Clients', N'Клиенты', '35eee98e-4a3f-4a3b-a839-b71fbd596868'),
	('76bd1778-afa8-4692-a4ae-7ab072b8722f', 'Employees', N'Сотрудники', '35eee98e-4a3f-4a3b-a839-b71fbd596868'),
	('796666b7-9345-4d58-a599-e171bba25233', 'Time Entry', N'Учёт времени', '35eee98e-4a3f-4a3b-a839-b71fbd596868'),
	('96e84c0f-4210-4aa1-a193-248abec70218', 'Time Entry', N'Учёт времени', '92ee277e-7818-42e3-8590-9443f3fdfffd'),
	('20ff95c8-12e1-452b-9d39-1e605aacc76e', 'Expense Entry', N'Расходы', '92ee277e-7818-42e3-8590-9443f3fdfffd'),
	('a29d6d19-669b-4b27-9b91-c53de38f9373', 'Time Off Requests', N'Заявки на отгул', '92ee277e-7818-42e3-8590-9443f3fdfffd'),
	('ca8cc959-281e-4c12-b63f-2c926b79d9fa', 'Time Off', N'Отгулы', '92ee277e-7818-42e3-8590-9443f3fdfffd'),
	('2fb63822-4961-4c93-8f8d-389a35a33ca4', 'Tasks Team', N'Команды задач', '92ee277e-7818-42e3-8590-9443f3fdfffd'),
	('adc1c750-b225-490c-888d-1517c31d6527', 'Projects Tasks', N'Задачи проектов', '92ee277e-7818-42e3-8590-9443f3fdfffd'),
	('614b61b4-c68a-400d-b969-98902b708f22', 'Projects Roles', N'Роли проектов', '92ee277e-7818-42e3-8590-9443f3fdfffd'),
	('4c7610d2-0c6e-4dd9-b232-48c565f03a1a', 'Projects Team', N'Команды проектов', '92ee277e-7818-42e3-8590-9443f3fdfffd'),
	('9c72ca57-a23b-4674-a72f-987730814314', 'Employee', N'Сотрудник', '92ee277e-7818-42e3-8590-9443f3fdfffd'),
	('e86f82ea-072d-4138-a16c-0ecf784c891f', 'Department', N'Отдел', '92ee277e-7818-42e3-8590-9443f3fdfffd'),
	('8d3da8bd-6e94-4c8b-8e3e-fe223bdb416e', 'Client', N'Клиент', '92ee277e-7818-42e3-8590-9443f3fdfffd'),
	('8059252f-f700-4a0e-90c1-1542a1ff95d0', 'Project', N'Проект', '92ee277e-7818-42e3-8590-9443f3fdfffd')
GO

INSERT INTO [dbo].[tblFile] ([FileId], [FileName], [Description]) VALUES
	('27ae2557-443e-5024-af71-8a1cbd90721f', 'AbsenceSummaryReport.aspx', 'Absence Summary Report'),
	('0c563306-753b-5b35-b107-b91c09ca5e3a', 'Account.aspx', 'Account'),
	('3002b7d4-f0af-5343-ba1f-5bfaef9ba6fe', 'AccountActivate.aspx', 'Account Activate'),
	('556973ef-300c-5c00-8b91-5e9ad40bf295', 'AccountExpense.aspx', 'Account Expense'),
	('d70626f1-6e93-5b01-9b7d-c59ae8d44918', 'AccountExpenseAudit.aspx', 'Account Expense Audit'),
	('5d33bf19-5552-5fcf-8207-0fe94d448021', 'AccountExpenseDetail.aspx', 'Account Expense Detail'),
	('5b6206fc-356d-58cc-b9d0-441ce4f68191', 'AccountExpenseDetailAttachment.aspx', 'Account Expense Detail Attachment'),
	('489e2e9e-dfa0-57d0-9f85-2e07adae277e', 'AccountImportExport.aspx', 'Account Import Export'),
	('3440f368-2694-5631-b078-7962d452bb6b', 'AccountType.aspx', 'Account Type'),
	('5aa27b3e-4539-5319-92dc-83bba37301c3', 'Admin.aspx', 'Admin'),
	('bf8f4cac-ec25-538e-b9aa-2921a6d4618b', 'AllClientsReport.aspx', 'All Clients Report'),
	('f42c317f-b280-5afc-aa28-1179b4d668d3', 'AllDepartmentsReport.aspx', 'All Departments Report'),
	('fdcf7ec4-b65a-5667-a91f-b5186776b25d', 'AllEmployeesReport.aspx', 'All Employees Report'),
	('a491ef04-91af-5859-9353-5eee7e10f104', 'AllExternalUsersReport.aspx', 'All External Users Report'),
	('19eecfbe-173a-5b26-bbf4-36f8ca27063c', 'AllLocationsReport.aspx', 'All Locations Report'),
	('dfdcbdf6-30c7-5987-940d-c205d7502612', 'AllProjectsofOrganization.aspx', 'All Projectsof Organization'),
	('29aa90c8-8563-50a4-be51-70f8b5760430', 'Approval.aspx', 'Approval'),
	('e2c170d7-c4a3-5b04-a4dc-6f56ed0acb22', 'ApprovalDetial.aspx', 'Approval Detial'),
	('88ac7890-ff31-58ae-a863-f785eb8f9dd8', 'AttendanceDetailReport.aspx', 'Attendance Detail Report'),
	('b239ce77-183a-57d3-82e3-691b5a685102', 'BillingType.aspx', 'Billing Type'),
	('f96d2430-b0cb-5589-94f5-e6665f532bac', 'ChangePassword.aspx', 'Change Password'),
	('80fa81b9-9f91-5376-b21c-f283d12a0857', 'Client.aspx', 'Client'),
	('96edc247-99d6-548e-86f1-446c9cc71bca', 'ClientContact.aspx', 'Client Contact'),
	('13971872-a870-534e-962c-f1d4de3f2fb0', 'ClientDepartment.aspx', 'Client Department'),
	('1910cc42-971a-5fab-8242-9e81b7d34010', 'ClientEmployee.aspx', 'Client Employee'),
	('f6c13d80-3c1f-5a5d-8790-f4bc0aa74c24', 'ClientEmployeeChangePassword.aspx', 'Client Employee Change Password'),
	('e7ee4372-b3d6-53f0-8690-57411e079e8d', 'ClientEmployeeLockScreen.aspx', 'Client Employee Lock Screen'),
	('e878e5c8-e446-503f-96a1-9cc376766685', 'ClientEmployeeProfile.aspx', 'Client Employee Profile'),
	('aff4e0ad-30b7-5b36-96e2-0899e6c0b9b6', 'CostCenter.aspx', 'Cost Center'),
	('b1c4258f-f7c3-51dc-95dc-1265a3de7a0a', 'Currency.aspx', 'Currency'),
	('d169a377-f486-5163-bcd3-0f923dc2ee1f', 'CurrencyExchangeRate.aspx', 'Currency Exchange Rate'),
	('59668fd4-7e14-5075-adb7-51221bbe7ddc', 'Dashboard.aspx', 'Dashboard'),
	('6ab2ae2b-31f4-5286-9c17-e82c65162cab', 'Department.aspx', 'Department'),
	('0a20b51c-1fed-5e61-9355-4582759aee78', 'EmailNotification.aspx', 'Email Notification'),
	('12b6dcc1-27b7-59f7-9018-bff4f12778a9', 'EmailNotificationTemplate.aspx', 'Email Notification Template'),
	('3a7d6df2-cd07-597b-beed-7ba200468842', 'EmailServerInfo.aspx', 'Email Server Info'),
	('2c4b4db4-180a-5235-8d15-09994eeb843d', 'EmailTagList.aspx', 'Email Tag List'),
	('9705769f-712f-5712-970f-21aaa9686aab', 'EmployeeAbsenceDetailReport.aspx', 'Employee Absence Detail Report'),
	('8b826c4f-e56c-501a-a599-c7977140b668', 'EmployeeAttendanceSummaryReport.aspx', 'Employee Attendance Summary Report'),
	('acb872b3-32a9-5d31-bc3a-ed1c2cfbfd4c', 'EmployeeBillingRateHistory.aspx', 'Employee Billing Rate History'),
	('033f999c-bc7a-59eb-aa82-74f88cd756e1', 'EmployeeGantt.aspx', 'Employee Gantt'),
	('31f16578-1ab4-58df-864a-edcb4a9d2c3e', 'EmployeePic.aspx', 'Employee Pic'),
	('248167d5-c361-5cf5-b1e8-51c73b4ce087', 'EmployeeProfile.aspx', 'Employee Profile'),
	('70c60e05-0fa4-5761-b749-1fad6fd5df52', 'EmployeeProject.aspx', 'Employee Project'),
	('3b1dd23e-dc47-520c-839f-b406e7f51ce4', 'EmployeeRoles.aspx', 'Employee Roles'),
	('677646e5-8e55-5773-92c9-4225ce78f5e6', 'EmployeeTask.aspx', 'Employee Task'),
	('3077aa5b-b965-52ef-80d9-17e5e74dae9a', 'EmployeeTimeOffApproval.aspx', 'Employee Time Off Approval'),
	('c7d4cb66-c512-558b-ab45-50e5aed56f15', 'EmployeeTimeOffAuditReport.aspx', 'Employee Time Off Audit Report'),
	('eb7d299b-b603-50c7-a6a3-09b476a520d0', 'EmployeeTimeOffEntry.aspx', 'Employee Time Off Entry'),
	('0ff0208a-606d-5dcd-9482-373bd5c9f212', 'EmployeeTimeOffStatus.aspx', 'Employee Time Off Status'),
	('7de64509-980b-5d22-93af-81b085bd1bc7', 'EmployeeType.aspx', 'Employee Type'),
	('9c105142-8cd6-435b-97ba-e1d52afa7068', 'Employees.aspx', 'Employees'),
	('f71fd8b8-16f9-5533-9b58-1e2678b58941', 'ErrorPage.aspx', 'Error Page'),
	('c15d08bd-200a-5926-9914-50ffcbb4a247', 'Expense.aspx', 'Expense'),
	('957fb7c6-2cdf-5479-b650-73486e36ce1f', 'ExpenseApproval.aspx', 'Expense Approval'),
	('423a03fa-182a-5b2c-a763-80e5e7615284', 'ExpenseSheetAuditTrailReport.aspx', 'Expense Sheet Audit Trail Report'),
	('ca4bfd60-989d-5f82-ac12-908ab9a37040', 'ExpenseSheetPrint.aspx', 'Expense Sheet Print'),
	('d742dddf-f57e-50b6-b10a-592c0bd3947e', 'ExpenseType.aspx', 'Expense Type'),
	('dacc52e7-f8e3-561d-8c16-a0e0fb735a24', 'Feature.aspx', 'Feature'),
	('955af592-5e42-565f-b4bd-c919912231f7', 'ForgetPasswords.aspx', 'Forget Passwords'),
	('21b82a21-c042-567f-abfd-ac45ca2e1022', 'Gantt.aspx', 'Gantt'),
	('cae2b0de-a462-5a99-9266-c636fe56f341', 'Holiday.aspx', 'Holiday'),
	('7d3f0c1e-5b2a-4c6e-9f41-2a8b6c0d9e11', 'Holidaytype.aspx', 'Holiday Type'),
	('f3754f12-9966-589e-ac26-dbaaa6fbc9ec', 'Invoice.aspx', 'Invoice'),
	('ddc3c7ce-1f79-59a6-8e3b-749f86cd7239', 'InvoiceAdd.aspx', 'Invoice Add'),
	('861c7936-a502-59da-8f55-79d6b1ea0b34', 'InvoiceEdit.aspx', 'Invoice Edit'),
	('ae0e351c-879c-5a55-b7d6-659028e66e7b', 'InvoiceExpense.aspx', 'Invoice Expense'),
	('c39d20d3-8873-5f02-9c4b-e163029f5a1c', 'InvoicePrint.aspx', 'Invoice Print'),
	('7ea43661-fbee-5085-93d9-d848a594082f', 'InvoiceReceivable.aspx', 'Invoice Receivable'),
	('8f7fb4c0-d7fd-5e05-b84a-2214c6a98fa5', 'InvoiceTimesheet.aspx', 'Invoice Timesheet'),
	('c9169618-4d89-5f8b-9a4a-c7ad84d40d4c', 'Location.aspx', 'Location'),
	('e23221e3-417a-5660-8444-d1323f55de57', 'LockScreen.aspx', 'Lock Screen'),
	('fad6e4da-860e-5165-ad91-3f1d8697ebe5', 'Login.aspx', 'Login'),
	('016e00d2-108b-52d3-b190-bc583e2681ee', 'MapView.aspx', 'Map View'),
	('013e2703-ab66-57dc-9eca-f7524cfbf1a1', 'MenuGroup.aspx', 'Menu Group'),
	('3e2aadcd-54f7-5bf1-b93f-b82b9101e4b7', 'MenuItem.aspx', 'Menu Item'),
	('622c7086-99d8-5c67-8c5b-11371e0b0eea', 'PaymentMethod.aspx', 'Payment Method'),
	('3112c4d5-95be-5143-a8c0-f029d84ed7d0', 'Preference.aspx', 'Preference'),
	('d361a8bf-0005-5ef0-9d37-5c5594fd7817', 'Priority.aspx', 'Priority'),
	('b4686da2-8b51-52ff-866f-0453a1351d10', 'Project.aspx', 'Project'),
	('f2d4ba69-639c-54a6-ab85-e234367c3103', 'ProjectAttachment.aspx', 'Project Attachment'),
	('0d1418f1-7d0e-571e-b7fb-b7ed33a2f0f0', 'ProjectAttachmentDownload.aspx', 'Project Attachment Download'),
	('cabe7c41-8445-505b-983c-e2fff2e71f19', 'ProjectEmployee.aspx', 'Project Employee'),
	('0f3997af-25eb-5ffa-bce8-f72b8bb4fd99', 'ProjectEmployeeBillingRateHistory.aspx', 'Project Employee Billing Rate History'),
	('245c791d-fd34-563f-ad94-2bf7b1bf23c8', 'ProjectEmployeeRate.aspx', 'Project Employee Rate'),
	('256dfcb1-6ab5-59db-a93e-2d8793b52bb4', 'ProjectEmployeeRole.aspx', 'Project Employee Role'),
	('7577d792-8d00-5c34-8b28-a79db83a3e75', 'ProjectExport.aspx', 'Project Export'),
	('5ff2a808-1ef2-5857-bca7-870e252fa6df', 'ProjectMilestone.aspx', 'Project Milestone'),
	('9d52337c-60fc-5f43-9c31-c77eea066e69', 'ProjectRole.aspx', 'Project Role'),
	('f73549ce-f97d-53c9-862f-cf3fd5d09fd8', 'ProjectRoleBillingRateHistory.aspx', 'Project Role Billing Rate History'),
	('b901d981-ccda-5858-8c75-60e16e9bdcef', 'ProjectRoleRate.aspx', 'Project Role Rate'),
	('58e12cb8-aff9-5571-bf82-5f0529d850a2', 'ProjectTeamEmployeeRole.aspx', 'Project Team Employee Role'),
	('42fc0dd6-26a6-5aae-b272-c24666fc5fa0', 'ProjectType.aspx', 'Project Type'),
	('94c9986c-8f7d-5bd1-86f3-538441d75cb1', 'ReSetEmployeePassword.aspx', 'Re Set Employee Password'),
	('69760e87-c27b-54b6-94f7-ed0901d8e9a3', 'ResetCustomerPassword.aspx', 'Reset Customer Password'),
	('29605aa1-31d6-55b4-af33-d0196b21779e', 'SendMail.aspx', 'Send Mail'),
	('22e2fe5d-349d-5ed9-a95a-008649004c18', 'SignOut.aspx', 'Sign Out'),
	('2d2eebb2-37f5-55b9-b706-863eef14a947', 'Status.aspx', 'Status'),
	('c194b635-138f-5911-bdd6-480646b34f91', 'Task.aspx', 'Task'),
	('460cd247-5f96-545e-a805-f236b170668c', 'TaskAttachment.aspx', 'Task Attachment'),
	('3c9ce749-4e48-55c7-80fe-18c4a13cd164', 'TaskAttachmentDownload.aspx', 'Task Attachment Download'),
	('652b3b20-bb41-5133-8204-ad8bc4710c6a', 'TaskBillingRateHistory.aspx', 'Task Billing Rate History'),
	('9b52f399-01de-534d-92a7-a23cb564a7fb', 'TaskMilestone.aspx', 'Task Milestone'),
	('2735c166-8774-540b-9ef3-174fcbb3dd04', 'TaskUpdate.aspx', 'Task Update'),
	('39db6573-6749-5968-a29d-eaf880bd7795', 'TaxCode.aspx', 'Tax Code'),
	('6fc916f9-db2d-5e09-87af-ffde64ad8d7a', 'TimeOffAudit.aspx', 'Time Off Audit'),
	('c9d745d4-d9e6-58af-8164-c9eb4e639433', 'TimeOffPolicies.aspx', 'Time Off Policies'),
	('c5bbfc3a-20c3-5a9a-8513-283a9962b3a4', 'Timesheet.aspx', 'Timesheet'),
	('837e4cea-6e97-5358-a384-3bf75ecbda74', 'TimesheetAduit.aspx', 'Timesheet Aduit'),
	('a1da2da0-6d7a-53dc-9308-31b3bec249f2', 'TimesheetApproval.aspx', 'Timesheet Approval'),
	('1926ba54-4644-53f4-bd75-292ef80a2d87', 'TimesheetAuditTrailReport.aspx', 'Timesheet Audit Trail Report'),
	('6f3d8758-3b00-5f82-80c3-1cabf33ab431', 'TimesheetDaily.aspx', 'Timesheet Daily'),
	('d724ac97-34de-5ca6-90ac-c702bade53a2', 'TimesheetDetail.aspx', 'Timesheet Detail'),
	('3e70ddec-7ac4-5dc2-91a2-f0749a4fdd2b', 'TimesheetPeriodType.aspx', 'Timesheet Period Type'),
	('c8dd7e66-3e04-5d83-9023-4faeb658d7da', 'TimesheetPrint.aspx', 'Timesheet Print'),
	('36475800-eec6-5c46-a14c-8f26dacd7a95', 'TimesheetStartTimer.aspx', 'Timesheet Start Timer'),
	('03eaa6b3-0853-50a8-bd05-b741d6be59dc', 'TimesheetView.aspx', 'Timesheet View'),
	('b8eed5aa-94b5-57f3-b0f1-9cb52b8dff17', 'WorkingType.aspx', 'Working Type')
GO

INSERT INTO [dbo].[tblMenuGroup] ([MenuGroupId], [Name], [Description], [ruName], [ruDescription], [SequenceOrder]) VALUES
	('318b650a-47c3-4b39-9c6d-0bc758f25a3b', 'My Work', 'My Work', N'Моя работа', N'Моя работа', 1),
	('f07577ad-5e6d-49cc-a2e8-c4545860786f', 'Management', 'Management', N'Управление', N'Управление', 2),
	('0b24c10a-5beb-4e67-b2af-53fbadfcbb0c', 'Reports', 'Reports', N'Отчёты', N'Отчёты', 3),
	('b4bd36ad-78d6-4efb-a97b-3130a279136e', 'Administration', 'Administration', N'Администрирование', N'Администрирование', 4)
GO

INSERT INTO [dbo].[tblMenuItem] ([MenuItemId], [ruName], [ruDescription], [ParentMenuItemId], [Name], [Description], [SequenceOrder], [MenuGroupId], [FileId]) VALUES
	('2ea342c9-0d6f-40c8-ac7e-7f2ef8c47cc6', N'Мой табель', N'Мой табель', '00000000-0000-0000-0000-000000000000', 'My Timesheet', 'My Timesheet', 10, '318b650a-47c3-4b39-9c6d-0bc758f25a3b', 'c5bbfc3a-20c3-5a9a-8513-283a9962b3a4'),
	('3ed72067-97b7-442e-91e6-0e8b51b0fd43', N'Мои задачи', N'Мои задачи', '00000000-0000-0000-0000-000000000000', 'My Task', 'My Task', 20, '318b650a-47c3-4b39-9c6d-0bc758f25a3b', '677646e5-8e55-5773-92c9-4225ce78f5e6'),
	('d721655e-8e9e-4c81-83e3-c60cc46de0c7', N'Мои проекты', N'Мои проекты', '00000000-0000-0000-0000-000000000000', 'My Project', 'My Project', 30, '318b650a-47c3-4b39-9c6d-0bc758f25a3b', '70c60e05-0fa4-5761-b749-1fad6fd5df52'),
	('c5e5e97d-66fe-48c0-bafe-a91747a8ba4e', N'Мои отгулы', N'Мои отгулы', '00000000-0000-0000-0000-000000000000', 'My TimeOff', 'My TimeOff', 40, '318b650a-47c3-4b39-9c6d-0bc758f25a3b', 'eb7d299b-b603-50c7-a6a3-09b476a520d0'),
	('132e2cb6-2eb9-4ce8-8698-afbdc48543d2', N'Мои расходы', N'Мои расходы', '00000000-0000-0000-0000-000000000000', 'My Expense Sheet', 'My Expense Sheet', 50, '318b650a-47c3-4b39-9c6d-0bc758f25a3b', '556973ef-300c-5c00-8b91-5e9ad40bf295'),
	('c3d4c6eb-9b29-4a01-ab57-a5ff9091eaa1', N'Утверждение', N'Утверждение', '00000000-0000-0000-0000-000000000000', 'Manage Approval', 'Manage Approval', 60, '318b650a-47c3-4b39-9c6d-0bc758f25a3b', '00000000-0000-0000-0000-000000000000'),
	('930dd0c8-5ffa-4a46-b205-8ffd81455a10', N'Утверждение табелей', N'Утверждение табелей', 'c3d4c6eb-9b29-4a01-ab57-a5ff9091eaa1', 'Timesheet Approval', 'Timesheet Approval', 61, '318b650a-47c3-4b39-9c6d-0bc758f25a3b', 'a1da2da0-6d7a-53dc-9308-31b3bec249f2'),
	('c9359a71-8008-4000-aa28-9a76d766cbd2', N'Утверждение расходов', N'Утверждение расходов', 'c3d4c6eb-9b29-4a01-ab57-a5ff9091eaa1', 'Expense Approval', 'Expense Approval', 62, '318b650a-47c3-4b39-9c6d-0bc758f25a3b', '957fb7c6-2cdf-5479-b650-73486e36ce1f'),
	('820a68e3-c484-4f2c-bab9-aa7c21a08d16', N'Утверждение отгулов', N'Утверждение отгулов', 'c3d4c6eb-9b29-4a01-ab57-a5ff9091eaa1', 'TimeOff Approval', 'TimeOff Approval', 63, '318b650a-47c3-4b39-9c6d-0bc758f25a3b', '3077aa5b-b965-52ef-80d9-17e5e74dae9a'),
	('561f339b-2567-593c-8230-1003bc1818dc', N'Клиенты', N'Клиенты', '00000000-0000-0000-0000-000000000000', 'Clients', 'Clients', 10, 'f07577ad-5e6d-49cc-a2e8-c4545860786f', '80fa81b9-9f91-5376-b21c-f283d12a0857'),
	('8dc1e455-5ba3-5159-8ba9-a5af6d71cbf4', N'Сотрудники', N'Сотрудники', '00000000-0000-0000-0000-000000000000', 'Employee', 'Employee', 20, 'f07577ad-5e6d-49cc-a2e8-c4545860786f', '9c105142-8cd6-435b-97ba-e1d52afa7068'),
	('ba514c43-2ce2-5d3d-89d5-4f0c9451bdd6', N'Проекты', N'Проекты', '00000000-0000-0000-0000-000000000000', 'Project', 'Project', 30, 'f07577ad-5e6d-49cc-a2e8-c4545860786f', 'b4686da2-8b51-52ff-866f-0453a1351d10'),
	('bcb029f0-f9bb-5c00-bbcc-7d87555a5a48', N'Счета', N'Счета', '00000000-0000-0000-0000-000000000000', 'Billing Invoice', 'Billing Invoice', 40, 'f07577ad-5e6d-49cc-a2e8-c4545860786f', 'f3754f12-9966-589e-ac26-dbaaa6fbc9ec'),
	('ec0caec7-36ee-52c7-9b61-ae51c694f117', N'Счета по табелям', N'Счета по табелям', 'bcb029f0-f9bb-5c00-bbcc-7d87555a5a48', 'Invoice Timesheet', 'Invoice Timesheet', 41, 'f07577ad-5e6d-49cc-a2e8-c4545860786f', '8f7fb4c0-d7fd-5e05-b84a-2214c6a98fa5'),
	('80042ce8-6d9d-5594-b356-9d9a9e1c9d51', N'Счета по расходам', N'Счета по расходам', 'bcb029f0-f9bb-5c00-bbcc-7d87555a5a48', 'Invoice Expense', 'Invoice Expense', 42, 'f07577ad-5e6d-49cc-a2e8-c4545860786f', 'ae0e351c-879c-5a55-b7d6-659028e66e7b'),
	('0cdd5e0e-32f8-52f2-8783-91d1bbe017e7', N'Поступления по счетам', N'Поступления по счетам', 'bcb029f0-f9bb-5c00-bbcc-7d87555a5a48', 'Invoice Receivable', 'Invoice Receivable', 43, 'f07577ad-5e6d-49cc-a2e8-c4545860786f', '7ea43661-fbee-5085-93d9-d848a594082f'),
	('3a141b27-0311-5c78-a9ce-57a6e7c3d647', N'Пользователь', N'Пользователь', '00000000-0000-0000-0000-000000000000', 'User', 'User', 10, '0b24c10a-5beb-4e67-b2af-53fbadfcbb0c', '00000000-0000-0000-0000-000000000000'),
	('e6d90707-1383-541a-9b6f-94e641a72c64', N'Сводка отсутствий', N'Сводка отсутствий', '3a141b27-0311-5c78-a9ce-57a6e7c3d647', 'Absence Summary Report', 'Absence Summary Report', 11, '0b24c10a-5beb-4e67-b2af-53fbadfcbb0c', '27ae2557-443e-5024-af71-8a1cbd90721f'),
	('0ed5a54c-82e3-5eec-8957-9df0edb44b9f', N'Подробный отчёт о посещаемости', N'Подробный отчёт о посещаемости', '3a141b27-0311-5c78-a9ce-57a6e7c3d647', 'Detailed Attendance Report', 'Detailed Attendance Report', 12, '0b24c10a-5beb-4e67-b2af-53fbadfcbb0c', '88ac7890-ff31-58ae-a863-f785eb8f9dd8'),
	('66506486-4dd8-560b-a46e-c4e502b8c95b', N'Отсутствия сотрудников', N'Отсутствия сотрудников', '3a141b27-0311-5c78-a9ce-57a6e7c3d647', 'Employee Absence Detail Report', 'Employee Absence Detail Report', 13, '0b24c10a-5beb-4e67-b2af-53fbadfcbb0c', '9705769f-712f-5712-970f-21aaa9686aab'),
	('e31217ae-1c69-5bcb-a4d8-ecfc579f0564', N'Сводка посещаемости', N'Сводка посещаемости', '3a141b27-0311-5c78-a9ce-57a6e7c3d647', 'Employee Attendance Summary Report', 'Employee Attendance Summary Report', 14, '0b24c10a-5beb-4e67-b2af-53fbadfcbb0c', '8b826c4f-e56c-501a-a599-c7977140b668'),
	('96b080d6-57be-5616-98c5-1dc56c8bc9d6', N'Аудит отгулов', N'Аудит отгулов', '3a141b27-0311-5c78-a9ce-57a6e7c3d647', 'Employee Time Off Audit Report', 'Employee Time Off Audit Report', 15, '0b24c10a-5beb-4e67-b2af-53fbadfcbb0c', 'c7d4cb66-c512-558b-ab45-50e5aed56f15'),
	('251da293-7b84-5c3d-a42c-42d76179f2b9', N'Администратор', N'Администратор', '00000000-0000-0000-0000-000000000000', 'Administrator', 'Administrator', 20, '0b24c10a-5beb-4e67-b2af-53fbadfcbb0c', '00000000-0000-0000-0000-000000000000'),
	('c321b2ad-e82b-5e02-994d-d3cc0721fc33', N'Все клиенты', N'Все клиенты', '251da293-7b84-5c3d-a42c-42d76179f2b9', 'All Clients Report', 'All Clients Report', 21, '0b24c10a-5beb-4e67-b2af-53fbadfcbb0c', 'bf8f4cac-ec25-538e-b9aa-2921a6d4618b'),
	('0bba5b8d-e6af-5ed2-a226-235151d86e94', N'Все отделы', N'Все отделы', '251da293-7b84-5c3d-a42c-42d76179f2b9', 'All Departments Report', 'All Departments Report', 22, '0b24c10a-5beb-4e67-b2af-53fbadfcbb0c', 'f42c317f-b280-5afc-aa28-1179b4d668d3'),
	('fe8e5198-974c-56c1-ad52-069fd4479c42', N'Все сотрудники', N'Все сотрудники', '251da293-7b84-5c3d-a42c-42d76179f2b9', 'All Employees Report', 'All Employees Report', 23, '0b24c10a-5beb-4e67-b2af-53fbadfcbb0c', 'fdcf7ec4-b65a-5667-a91f-b5186776b25d'),
	('ec3c5ff2-6611-542b-905d-0b6634c9b82d', N'Все внешние пользователи', N'Все внешние пользователи', '251da293-7b84-5c3d-a42c-42d76179f2b9', 'All External Users Report', 'All External Users Report', 24, '0b24c10a-5beb-4e67-b2af-53fbadfcbb0c', 'a491ef04-91af-5859-9353-5eee7e10f104'),
	('a1f23d98-cba5-5bfa-a68e-202ffebaf121', N'Все местоположения', N'Все местоположения', '251da293-7b84-5c3d-a42c-42d76179f2b9', 'All Locations Report', 'All Locations Report', 25, '0b24c10a-5beb-4e67-b2af-53fbadfcbb0c', '19eecfbe-173a-5b26-bbf4-36f8ca27063c'),
	('04b480ec-6090-56b6-a931-b3432329ea19', N'Все проекты организации', N'Все проекты организации', '251da293-7b84-5c3d-a42c-42d76179f2b9', 'All Projects of Organization', 'All Projects of Organization', 26, '0b24c10a-5beb-4e67-b2af-53fbadfcbb0c', 'dfdcbdf6-30c7-5987-940d-c205d7502612'),
	('63cb1eb4-0b90-5441-9baf-1b7765a75180', N'Журнал аудита', N'Журнал аудита', '00000000-0000-0000-0000-000000000000', 'Audit Trail', 'Audit Trail', 30, '0b24c10a-5beb-4e67-b2af-53fbadfcbb0c', '00000000-0000-0000-0000-000000000000'),
	('1b643ca5-5cff-5022-b4b6-f633e55d04f9', N'Аудит расходов', N'Аудит расходов', '63cb1eb4-0b90-5441-9baf-1b7765a75180', 'Expense Sheet Audit Trail Report', 'Expense Sheet Audit Trail Report', 31, '0b24c10a-5beb-4e67-b2af-53fbadfcbb0c', '423a03fa-182a-5b2c-a763-80e5e7615284'),
	('b51cfeec-5174-5ab2-bc83-d92519c9e2d3', N'Аудит табелей', N'Аудит табелей', '63cb1eb4-0b90-5441-9baf-1b7765a75180', 'Timesheet Audit Trail Report', 'Timesheet Audit Trail Report', 32, '0b24c10a-5beb-4e67-b2af-53fbadfcbb0c', '1926ba54-4644-53f4-bd75-292ef80a2d87'),
	('cd69727c-27c9-5514-86de-5162ecf66f2e', N'Настройка приложения', N'Настройка приложения', '00000000-0000-0000-0000-000000000000', 'Application Setup', 'Application Setup', 10, 'b4bd36ad-78d6-4efb-a97b-3130a279136e', '00000000-0000-0000-0000-000000000000'),
	('1a4e99b3-1240-407b-8d33-c22db0d9ed90', N'Учётная запись', N'Учётная запись', 'cd69727c-27c9-5514-86de-5162ecf66f2e', 'Account', 'Account', 11, 'b4bd36ad-78d6-4efb-a97b-3130a279136e', '0c563306-753b-5b35-b107-b91c09ca5e3a'),
	('a09d1c34-7265-4622-9a77-167847448c9e', N'Параметры', N'Параметры', 'cd69727c-27c9-5514-86de-5162ecf66f2e', 'Preference', 'Preference', 12, 'b4bd36ad-78d6-4efb-a97b-3130a279136e', '3112c4d5-95be-5143-a8c0-f029d84ed7d0'),
	('4ba94120-f858-43b4-9bb8-e15d705c17df', N'Функции', N'Функции', 'cd69727c-27c9-5514-86de-5162ecf66f2e', 'Feature', 'Feature', 13, 'b4bd36ad-78d6-4efb-a97b-3130a279136e', 'dacc52e7-f8e3-561d-8c16-a0e0fb735a24'),
	('c402ac4e-904c-46e3-9209-b2c02d094d01', N'Статусы', N'Статусы', 'cd69727c-27c9-5514-86de-5162ecf66f2e', 'Status', 'Status', 14, 'b4bd36ad-78d6-4efb-a97b-3130a279136e', '2d2eebb2-37f5-55b9-b706-863eef14a947'),
	('84dab4f5-2988-43bc-91df-d37c1c885afd', N'Группы меню', N'Группы меню', 'cd69727c-27c9-5514-86de-5162ecf66f2e', 'Menu Group', 'Menu Group', 15, 'b4bd36ad-78d6-4efb-a97b-3130a279136e', '013e2703-ab66-57dc-9eca-f7524cfbf1a1'),
	('27a00dd9-0bd0-5725-9385-936fa4db8a21', N'Пункты меню', N'Пункты меню', 'cd69727c-27c9-5514-86de-5162ecf66f2e', 'Menu Item', 'Menu Item', 16, 'b4bd36ad-78d6-4efb-a97b-3130a279136e', '3e2aadcd-54f7-5bf1-b93f-b82b9101e4b7'),
	('9338a034-7f1f-4d10-a829-81e4c47f1a16', N'Сброс пароля сотрудника', N'Сброс пароля сотрудника', 'cd69727c-27c9-5514-86de-5162ecf66f2e', 'Employee Reset Password', 'Employee Reset Password', 17, 'b4bd36ad-78d6-4efb-a97b-3130a279136e', '94c9986c-8f7d-5bd1-86f3-538441d75cb1'),
	('2e0c09e1-1073-477d-b1ae-644291422d43', N'Сброс пароля клиента', N'Сброс пароля клиента', 'cd69727c-27c9-5514-86de-5162ecf66f2e', 'Client Reset Password', 'Client Reset Password', 18, 'b4bd36ad-78d6-4efb-a97b-3130a279136e', '69760e87-c27b-54b6-94f7-ed0901d8e9a3'),
	('3a769533-e639-4682-aea2-4836632d0ac8', N'Импорт и экспорт', N'Импорт и экспорт', 'cd69727c-27c9-5514-86de-5162ecf66f2e', 'Import  & Export', 'Import  & Export', 19, 'b4bd36ad-78d6-4efb-a97b-3130a279136e', '489e2e9e-dfa0-57d0-9f85-2e07adae277e'),
	('c366d276-fed5-51d4-9b11-bc73cf445f62', N'Дополнительные настройки', N'Дополнительные настройки', '00000000-0000-0000-0000-000000000000', 'Additional  Setup', 'Additional  Setup', 20, 'b4bd36ad-78d6-4efb-a97b-3130a279136e', '00000000-0000-0000-0000-000000000000'),
	('e05848c6-757c-5705-bfff-3cef041f7c27', N'Типы учётных записей', N'Типы учётных записей', 'c366d276-fed5-51d4-9b11-bc73cf445f62', 'Account Type', 'Account Type', 21, 'b4bd36ad-78d6-4efb-a97b-3130a279136e', '3440f368-2694-5631-b078-7962d452bb6b'),
	('b42a8f9b-ddbf-5eb5-8e1d-4ca0a5835629', N'Настройка организации', N'Настройка организации', '00000000-0000-0000-0000-000000000000', 'Organization Setup', 'Organization Setup', 30, 'b4bd36ad-78d6-4efb-a97b-3130a279136e', '00000000-0000-0000-0000-000000000000'),
	('08cb497f-ea28-474e-8f77-59646a8c214b', N'Отделы', N'Отделы', 'b42a8f9b-ddbf-5eb5-8e1d-4ca0a5835629', 'Department', 'Department', 31, 'b4bd36ad-78d6-4efb-a97b-3130a279136e', '6ab2ae2b-31f4-5286-9c17-e82c65162cab'),
	('26fb7610-bde3-4826-b9d4-599142c78e0e', N'Местоположения', N'Местоположения', 'b42a8f9b-ddbf-5eb5-8e1d-4ca0a5835629', 'Location', 'Location', 32, 'b4bd36ad-78d6-4efb-a97b-3130a279136e', 'c9169618-4d89-5f8b-9a4a-c7ad84d40d4c'),
	('3dced705-82e0-46b4-bbd3-5a1422c24fbd', N'Типы сотрудников', N'Типы сотрудников', 'b42a8f9b-ddbf-5eb5-8e1d-4ca0a5835629', 'Employee Type', 'Employee Type', 33, 'b4bd36ad-78d6-4efb-a97b-3130a279136e', '7de64509-980b-5d22-93af-81b085bd1bc7'),
	('8d245e7f-c0f8-4d94-af2a-e97892f97567', N'Роли в проектах', N'Роли в проектах', 'b42a8f9b-ddbf-5eb5-8e1d-4ca0a5835629', 'Project Role', 'Project Role', 34, 'b4bd36ad-78d6-4efb-a97b-3130a279136e', '9d52337c-60fc-5f43-9c31-c77eea066e69'),
	('e04186dd-c403-402b-9af3-03c5178d6d22', N'Сотрудники клиентов', N'Сотрудники клиентов', 'b42a8f9b-ddbf-5eb5-8e1d-4ca0a5835629', 'Client Employee', 'Client Employee', 35, 'b4bd36ad-78d6-4efb-a97b-3130a279136e', '1910cc42-971a-5fab-8242-9e81b7d34010'),
	('ed8242d8-ca99-5abd-9225-6c10b50edef7', N'Настройка табелей', N'Настройка табелей', '00000000-0000-0000-0000-000000000000', 'Timesheet Setup', 'Timesheet Setup', 40, 'b4bd36ad-78d6-4efb-a97b-3130a279136e', '00000000-0000-0000-0000-000000000000'),
	('7bb6859d-df09-4c93-85cb-011192247f0d', N'Периоды табелей', N'Периоды табелей', 'ed8242d8-ca99-5abd-9225-6c10b50edef7', 'Timesheet Period Type', 'Timesheet Period Type', 41, 'b4bd36ad-78d6-4efb-a97b-3130a279136e', '3e70ddec-7ac4-5dc2-91a2-f0749a4fdd2b'),
	('c02d40c6-0e0c-4ff1-b1bd-33a441322f9a', N'Виды работ', N'Виды работ', 'ed8242d8-ca99-5abd-9225-6c10b50edef7', 'Working Type', 'Working Type', 42, 'b4bd36ad-78d6-4efb-a97b-3130a279136e', 'b8eed5aa-94b5-57f3-b0f1-9cb52b8dff17'),
	('5169188b-bea5-4f67-a87a-28ad84c321bf', N'Праздники', N'Праздники', 'ed8242d8-ca99-5abd-9225-6c10b50edef7', 'Holiday Type', 'Holiday Type', 43, 'b4bd36ad-78d6-4efb-a97b-3130a279136e', '7d3f0c1e-5b2a-4c6e-9f41-2a8b6c0d9e11'),
	('e6725d9a-7d2d-4539-919d-7204da274667', N'Центры затрат', N'Центры затрат', 'ed8242d8-ca99-5abd-9225-6c10b50edef7', 'Cost Center', 'Cost Center', 44, 'b4bd36ad-78d6-4efb-a97b-3130a279136e', 'aff4e0ad-30b7-5b36-96e2-0899e6c0b9b6'),
	('6ea21979-3b4b-4435-b337-d8314d663266', N'Утверждение', N'Утверждение', 'ed8242d8-ca99-5abd-9225-6c10b50edef7', 'Approval', 'Approval', 45, 'b4bd36ad-78d6-4efb-a97b-3130a279136e', '29aa90c8-8563-50a4-be51-70f8b5760430'),
	('3878bb51-1960-5888-a5df-27d8fdfed859', N'Настройка отгулов', N'Настройка отгулов', '00000000-0000-0000-0000-000000000000', 'Time Off Setup', 'Time Off Setup', 50, 'b4bd36ad-78d6-4efb-a97b-3130a279136e', '00000000-0000-0000-0000-000000000000'),
	('8f765830-4bf8-4d47-939f-e030471af7c4', N'Политики отгулов', N'Политики отгулов', '3878bb51-1960-5888-a5df-27d8fdfed859', 'Time Off Policy', 'Time Off Policy', 51, 'b4bd36ad-78d6-4efb-a97b-3130a279136e', 'c9d745d4-d9e6-58af-8164-c9eb4e639433'),
	('2b90f9b0-856f-55d9-8268-9f324200cbb2', N'Настройка расходов', N'Настройка расходов', '00000000-0000-0000-0000-000000000000', 'Expense Setup', 'Expense Setup', 60, 'b4bd36ad-78d6-4efb-a97b-3130a279136e', '00000000-0000-0000-0000-000000000000'),
	('4018dbbe-38be-4b03-9aaa-7a01d62ae23b', N'Расходы', N'Расходы', '2b90f9b0-856f-55d9-8268-9f324200cbb2', 'Expense', 'Expense', 61, 'b4bd36ad-78d6-4efb-a97b-3130a279136e', 'c15d08bd-200a-5926-9914-50ffcbb4a247'),
	('71724df4-63d6-48a9-bdc0-a1528a1ed84e', N'Типы расходов', N'Типы расходов', '2b90f9b0-856f-55d9-8268-9f324200cbb2', 'Expense Type', 'Expense Type', 62, 'b4bd36ad-78d6-4efb-a97b-3130a279136e', 'd742dddf-f57e-50b6-b10a-592c0bd3947e'),
	('2db449a4-3889-4e93-bec6-d0b309158d95', N'Способы оплаты', N'Способы оплаты', '2b90f9b0-856f-55d9-8268-9f324200cbb2', 'Payment Method', 'Payment Method', 63, 'b4bd36ad-78d6-4efb-a97b-3130a279136e', '622c7086-99d8-5c67-8c5b-11371e0b0eea'),
	('05a71599-5493-5a77-a132-9cbdee52f07c', N'Валюты и налоги', N'Валюты и налоги', '00000000-0000-0000-0000-000000000000', 'Currency and Tax', 'Currency and Tax', 70, 'b4bd36ad-78d6-4efb-a97b-3130a279136e', '00000000-0000-0000-0000-000000000000'),
	('75e1fc34-b0cb-45c5-af24-e09448154db2', N'Валюты', N'Валюты', '05a71599-5493-5a77-a132-9cbdee52f07c', 'Currency', 'Currency', 71, 'b4bd36ad-78d6-4efb-a97b-3130a279136e', 'b1c4258f-f7c3-51dc-95dc-1265a3de7a0a'),
	('feb4f477-219d-48cc-95a7-bc518bac851f', N'Курсы валют', N'Курсы валют', '05a71599-5493-5a77-a132-9cbdee52f07c', 'Currency Exchange Rate', 'Currency Exchange Rate', 72, 'b4bd36ad-78d6-4efb-a97b-3130a279136e', 'd169a377-f486-5163-bcd3-0f923dc2ee1f'),
	('8cde3317-cbfa-4cdf-8284-c298906874db', N'Налоговые коды', N'Налоговые коды', '05a71599-5493-5a77-a132-9cbdee52f07c', 'Tax Code', 'Tax Code', 73, 'b4bd36ad-78d6-4efb-a97b-3130a279136e', '39db6573-6749-5968-a29d-eaf880bd7795'),
	('88c693bc-1a2d-593f-b100-e94cc1f8f9bf', N'Настройка проектов и задач', N'Настройка проектов и задач', '00000000-0000-0000-0000-000000000000', 'Project / Task Setup', 'Project / Task Setup', 80, 'b4bd36ad-78d6-4efb-a97b-3130a279136e', '00000000-0000-0000-0000-000000000000'),
	('c05a71da-83a1-4e65-8cc3-7e8f215c67d0', N'Типы проектов', N'Типы проектов', '88c693bc-1a2d-593f-b100-e94cc1f8f9bf', 'Project Type', 'Project Type', 81, 'b4bd36ad-78d6-4efb-a97b-3130a279136e', '42fc0dd6-26a6-5aae-b272-c24666fc5fa0'),
	('226d50d9-e67f-4de4-8a73-e33675b8afa2', N'Приоритеты', N'Приоритеты', '88c693bc-1a2d-593f-b100-e94cc1f8f9bf', 'Priority', 'Priority', 82, 'b4bd36ad-78d6-4efb-a97b-3130a279136e', 'd361a8bf-0005-5ef0-9d37-5c5594fd7817'),
	('f6ff06fa-277f-5359-9870-61ad7467e446', N'Настройка оплаты', N'Настройка оплаты', '00000000-0000-0000-0000-000000000000', 'Billing Setup', 'Billing Setup', 90, 'b4bd36ad-78d6-4efb-a97b-3130a279136e', '00000000-0000-0000-0000-000000000000'),
	('c88e81d1-edb0-489a-9f51-f92b76ecdfa6', N'Виды оплаты', N'Виды оплаты', 'f6ff06fa-277f-5359-9870-61ad7467e446', 'Billing Type', 'Billing Type', 91, 'b4bd36ad-78d6-4efb-a97b-3130a279136e', 'b239ce77-183a-57d3-82e3-691b5a685102'),
	('3fbc44b6-75b5-5a45-a9b2-9913e806c72d', N'Настройка почты', N'Настройка почты', '00000000-0000-0000-0000-000000000000', 'Email Setup', 'Email Setup', 100, 'b4bd36ad-78d6-4efb-a97b-3130a279136e', '00000000-0000-0000-0000-000000000000'),
	('24a19e10-3768-43e2-bf6f-adfc9ca2e565', N'Почтовый сервер', N'Почтовый сервер', '3fbc44b6-75b5-5a45-a9b2-9913e806c72d', 'Email Server Info', 'Email Server Info', 101, 'b4bd36ad-78d6-4efb-a97b-3130a279136e', '3a7d6df2-cd07-597b-beed-7ba200468842'),
	('78061777-900a-4d69-96b5-5d7319331c6a', N'Уведомления', N'Уведомления', '3fbc44b6-75b5-5a45-a9b2-9913e806c72d', 'Email Notification', 'Email Notification', 102, 'b4bd36ad-78d6-4efb-a97b-3130a279136e', '0a20b51c-1fed-5e61-9355-4582759aee78'),
	('1d70f988-df57-4acc-b551-762b759ec38e', N'Теги писем', N'Теги писем', '3fbc44b6-75b5-5a45-a9b2-9913e806c72d', 'Email Tag', 'Email Tag', 103, 'b4bd36ad-78d6-4efb-a97b-3130a279136e', '2c4b4db4-180a-5235-8d15-09994eeb843d')
GO

INSERT INTO [dbo].[tblRoleMenuItem] ([RoleMenuItemId], [MenuItemId], [RoleId]) VALUES
	('b8dedf79-058c-5898-8257-925b47f85819', '2ea342c9-0d6f-40c8-ac7e-7f2ef8c47cc6', 'afd634e4-7d2e-4ed2-b74b-e15bb2f4e845'),
	('7f067752-bfb9-5571-82ea-b8c70e2a7c6e', '3ed72067-97b7-442e-91e6-0e8b51b0fd43', 'afd634e4-7d2e-4ed2-b74b-e15bb2f4e845'),
	('f361405c-04f9-5b0c-84c6-8a6c62e93ebf', 'd721655e-8e9e-4c81-83e3-c60cc46de0c7', 'afd634e4-7d2e-4ed2-b74b-e15bb2f4e845'),
	('930c83f3-6fe0-59de-8a3d-f550bd77bd26', 'c5e5e97d-66fe-48c0-bafe-a91747a8ba4e', 'afd634e4-7d2e-4ed2-b74b-e15bb2f4e845'),
	('cd723303-4d0e-59a2-a405-39429a058ea0', '132e2cb6-2eb9-4ce8-8698-afbdc48543d2', 'afd634e4-7d2e-4ed2-b74b-e15bb2f4e845'),
	('5c60f607-7d11-55c6-9ec6-1468a84183a7', 'c3d4c6eb-9b29-4a01-ab57-a5ff9091eaa1', 'afd634e4-7d2e-4ed2-b74b-e15bb2f4e845'),
	('538c02aa-92ca-5861-bbfa-80d8864f143a', '930dd0c8-5ffa-4a46-b205-8ffd81455a10', 'afd634e4-7d2e-4ed2-b74b-e15bb2f4e845'),
	('96b25ee9-a99e-5d19-b608-711f8d8dc1b8', 'c9359a71-8008-4000-aa28-9a76d766cbd2', 'afd634e4-7d2e-4ed2-b74b-e15bb2f4e845'),
	('04287746-313f-504b-b914-b51ac97ac1ef', '820a68e3-c484-4f2c-bab9-aa7c21a08d16', 'afd634e4-7d2e-4ed2-b74b-e15bb2f4e845'),
	('4efd4ba9-4dce-5d72-b6bb-6a482cfe7cb5', '561f339b-2567-593c-8230-1003bc1818dc', 'afd634e4-7d2e-4ed2-b74b-e15bb2f4e845'),
	('44f4ec81-03d8-5336-ae68-adf6349cc464', '8dc1e455-5ba3-5159-8ba9-a5af6d71cbf4', 'afd634e4-7d2e-4ed2-b74b-e15bb2f4e845'),
	('323dfc93-5fee-5c08-8e03-ec245f745815', 'ba514c43-2ce2-5d3d-89d5-4f0c9451bdd6', 'afd634e4-7d2e-4ed2-b74b-e15bb2f4e845'),
	('65e65fdb-28fb-5013-a1a9-985f6842ecca', 'bcb029f0-f9bb-5c00-bbcc-7d87555a5a48', 'afd634e4-7d2e-4ed2-b74b-e15bb2f4e845'),
	('fa03092f-f1b9-5001-a7fa-5ad29e1712b6', 'ec0caec7-36ee-52c7-9b61-ae51c694f117', 'afd634e4-7d2e-4ed2-b74b-e15bb2f4e845'),
	('295c73ea-8a82-563b-b237-65d81e91cff5', '80042ce8-6d9d-5594-b356-9d9a9e1c9d51', 'afd634e4-7d2e-4ed2-b74b-e15bb2f4e845'),
	('4f735f8b-4be8-535f-8940-aeb9ded47cf7', '0cdd5e0e-32f8-52f2-8783-91d1bbe017e7', 'afd634e4-7d2e-4ed2-b74b-e15bb2f4e845'),
	('63e4f7a7-2cf1-5eeb-a303-2a0bcd7fd18a', '3a141b27-0311-5c78-a9ce-57a6e7c3d647', 'afd634e4-7d2e-4ed2-b74b-e15bb2f4e845'),
	('40be1e92-99ae-560f-8494-1480f9bba192', 'e6d90707-1383-541a-9b6f-94e641a72c64', 'afd634e4-7d2e-4ed2-b74b-e15bb2f4e845'),
	('f0c89348-cecd-5f26-86c1-8d51893ad705', '0ed5a54c-82e3-5eec-8957-9df0edb44b9f', 'afd634e4-7d2e-4ed2-b74b-e15bb2f4e845'),
	('25e9133f-7a10-5d13-908f-38d910dff6ff', '66506486-4dd8-560b-a46e-c4e502b8c95b', 'afd634e4-7d2e-4ed2-b74b-e15bb2f4e845'),
	('af348776-aada-51dc-be88-91b327e3ccb2', 'e31217ae-1c69-5bcb-a4d8-ecfc579f0564', 'afd634e4-7d2e-4ed2-b74b-e15bb2f4e845'),
	('64b23dfc-dfed-5f4b-93eb-3bc19a938728', '96b080d6-57be-5616-98c5-1dc56c8bc9d6', 'afd634e4-7d2e-4ed2-b74b-e15bb2f4e845'),
	('d03d6329-6142-5081-9ff2-b2a0ee283247', '251da293-7b84-5c3d-a42c-42d76179f2b9', 'afd634e4-7d2e-4ed2-b74b-e15bb2f4e845'),
	('42acc5ca-c8cc-5271-8fcd-c66d431b5f7b', 'c321b2ad-e82b-5e02-994d-d3cc0721fc33', 'afd634e4-7d2e-4ed2-b74b-e15bb2f4e845'),
	('eb1171b1-1938-5392-a2be-0da923b08e73', '0bba5b8d-e6af-5ed2-a226-235151d86e94', 'afd634e4-7d2e-4ed2-b74b-e15bb2f4e845'),
	('7407ce6c-975c-5398-aa1b-82cdcc27db62', 'fe8e5198-974c-56c1-ad52-069fd4479c42', 'afd634e4-7d2e-4ed2-b74b-e15bb2f4e845'),
	('06dc647f-0b6b-5ea6-b59b-6aea0cde572c', 'ec3c5ff2-6611-542b-905d-0b6634c9b82d', 'afd634e4-7d2e-4ed2-b74b-e15bb2f4e845'),
	('6c68e711-422b-5606-9ce9-3ad9dc396820', 'a1f23d98-cba5-5bfa-a68e-202ffebaf121', 'afd634e4-7d2e-4ed2-b74b-e15bb2f4e845'),
	('2a3e3b67-5152-5060-a669-f58c8af5328d', '04b480ec-6090-56b6-a931-b3432329ea19', 'afd634e4-7d2e-4ed2-b74b-e15bb2f4e845'),
	('a05d733c-e5ac-524d-8bbe-d727ede38543', '63cb1eb4-0b90-5441-9baf-1b7765a75180', 'afd634e4-7d2e-4ed2-b74b-e15bb2f4e845'),
	('ad0a3dba-7927-5e65-b066-93516aa32aeb', '1b643ca5-5cff-5022-b4b6-f633e55d04f9', 'afd634e4-7d2e-4ed2-b74b-e15bb2f4e845'),
	('1361874b-e439-5379-a958-85fc0670ba06', 'b51cfeec-5174-5ab2-bc83-d92519c9e2d3', 'afd634e4-7d2e-4ed2-b74b-e15bb2f4e845'),
	('81314e1c-591a-5ce7-8ba5-fb9ef269e6a8', 'cd69727c-27c9-5514-86de-5162ecf66f2e', 'afd634e4-7d2e-4ed2-b74b-e15bb2f4e845'),
	('5f9437f1-1419-53b4-884f-fd4f87feaa9d', '1a4e99b3-1240-407b-8d33-c22db0d9ed90', 'afd634e4-7d2e-4ed2-b74b-e15bb2f4e845'),
	('dfb966a4-1e64-5fff-aa46-771871c9a545', 'a09d1c34-7265-4622-9a77-167847448c9e', 'afd634e4-7d2e-4ed2-b74b-e15bb2f4e845'),
	('d68bebd3-5402-5436-82d1-b3ad51aa5666', '4ba94120-f858-43b4-9bb8-e15d705c17df', 'afd634e4-7d2e-4ed2-b74b-e15bb2f4e845'),
	('7d2b22eb-b542-50e7-949c-c8a30694dbc5', 'c402ac4e-904c-46e3-9209-b2c02d094d01', 'afd634e4-7d2e-4ed2-b74b-e15bb2f4e845'),
	('44bdd1ab-3de5-5891-9f50-2371714a1dcc', '84dab4f5-2988-43bc-91df-d37c1c885afd', 'afd634e4-7d2e-4ed2-b74b-e15bb2f4e845'),
	('4180b1b3-d3cc-574f-bbd7-f0a6cb9aacf5', '27a00dd9-0bd0-5725-9385-936fa4db8a21', 'afd634e4-7d2e-4ed2-b74b-e15bb2f4e845'),
	('14ca15f7-b015-580c-82ca-abd51d2be57e', '9338a034-7f1f-4d10-a829-81e4c47f1a16', 'afd634e4-7d2e-4ed2-b74b-e15bb2f4e845'),
	('bb891b44-683a-5838-98de-7d7cf7b35e86', '2e0c09e1-1073-477d-b1ae-644291422d43', 'afd634e4-7d2e-4ed2-b74b-e15bb2f4e845'),
	('50650162-2437-5569-aa0e-29b285edf45d', '3a769533-e639-4682-aea2-4836632d0ac8', 'afd634e4-7d2e-4ed2-b74b-e15bb2f4e845'),
	('144f899f-892f-5d59-b876-b7fa3d1696de', 'c366d276-fed5-51d4-9b11-bc73cf445f62', 'afd634e4-7d2e-4ed2-b74b-e15bb2f4e845'),
	('3a871926-86ef-5796-bbd3-25fafa17827c', 'e05848c6-757c-5705-bfff-3cef041f7c27', 'afd634e4-7d2e-4ed2-b74b-e15bb2f4e845'),
	('43057e8c-f0af-5211-951b-dbe8d107c10e', 'b42a8f9b-ddbf-5eb5-8e1d-4ca0a5835629', 'afd634e4-7d2e-4ed2-b74b-e15bb2f4e845'),
	('d4d2ebf3-9118-5eda-a0e1-50f085b3fd08', '08cb497f-ea28-474e-8f77-59646a8c214b', 'afd634e4-7d2e-4ed2-b74b-e15bb2f4e845'),
	('94673014-7dc7-5bbf-ab4e-cf1601a3a199', '26fb7610-bde3-4826-b9d4-599142c78e0e', 'afd634e4-7d2e-4ed2-b74b-e15bb2f4e845'),
	('884c8e49-ff0b-5337-a8a0-7a3612541ff9', '3dced705-82e0-46b4-bbd3-5a1422c24fbd', 'afd634e4-7d2e-4ed2-b74b-e15bb2f4e845'),
	('8d6462cd-4d44-54bb-9f3e-db36ae1c5cb0', '8d245e7f-c0f8-4d94-af2a-e97892f97567', 'afd634e4-7d2e-4ed2-b74b-e15bb2f4e845'),
	('eb7bf967-23af-5ac1-bc91-dc505056a010', 'e04186dd-c403-402b-9af3-03c5178d6d22', 'afd634e4-7d2e-4ed2-b74b-e15bb2f4e845'),
	('81ae09a2-fec2-5c72-8eec-28ab296b72bf', 'ed8242d8-ca99-5abd-9225-6c10b50edef7', 'afd634e4-7d2e-4ed2-b74b-e15bb2f4e845'),
	('b7163cc1-8961-5529-ae5d-98a6ae2d90ef', '7bb6859d-df09-4c93-85cb-011192247f0d', 'afd634e4-7d2e-4ed2-b74b-e15bb2f4e845'),
	('7fedfd94-f1ae-5660-befd-265546cfd857', 'c02d40c6-0e0c-4ff1-b1bd-33a441322f9a', 'afd634e4-7d2e-4ed2-b74b-e15bb2f4e845'),
	('2ce99e1e-339b-58c8-8381-c2951a5fcd0c', '5169188b-bea5-4f67-a87a-28ad84c321bf', 'afd634e4-7d2e-4ed2-b74b-e15bb2f4e845'),
	('ce915843-5c28-5174-92e2-8742711ef847', 'e6725d9a-7d2d-4539-919d-7204da274667', 'afd634e4-7d2e-4ed2-b74b-e15bb2f4e845'),
	('0b438821-75fb-5999-a428-3852fcd7fd4a', '6ea21979-3b4b-4435-b337-d8314d663266', 'afd634e4-7d2e-4ed2-b74b-e15bb2f4e845'),
	('022f3578-6029-508c-88a8-05e5e62dddff', '3878bb51-1960-5888-a5df-27d8fdfed859', 'afd634e4-7d2e-4ed2-b74b-e15bb2f4e845'),
	('2f616219-5031-5fe1-82cd-d5a64bbc14a8', '8f765830-4bf8-4d47-939f-e030471af7c4', 'afd634e4-7d2e-4ed2-b74b-e15bb2f4e845'),
	('92805205-c9fe-5cdf-b349-a09abd675679', '2b90f9b0-856f-55d9-8268-9f324200cbb2', 'afd634e4-7d2e-4ed2-b74b-e15bb2f4e845'),
	('85225fdd-be3e-57ea-ba4d-3a4dd78cd90b', '4018dbbe-38be-4b03-9aaa-7a01d62ae23b', 'afd634e4-7d2e-4ed2-b74b-e15bb2f4e845'),
	('3e577c3a-f37f-5bc8-ae06-dc196e9ff630', '71724df4-63d6-48a9-bdc0-a1528a1ed84e', 'afd634e4-7d2e-4ed2-b74b-e15bb2f4e845'),
	('32637c46-e55e-59b3-b2ec-b472b5791ac8', '2db449a4-3889-4e93-bec6-d0b309158d95', 'afd634e4-7d2e-4ed2-b74b-e15bb2f4e845'),
	('7398564f-0567-5266-ae70-c2b8682fc0c2', '05a71599-5493-5a77-a132-9cbdee52f07c', 'afd634e4-7d2e-4ed2-b74b-e15bb2f4e845'),
	('ef83130c-42db-5a62-9199-97bde413f516', '75e1fc34-b0cb-45c5-af24-e09448154db2', 'afd634e4-7d2e-4ed2-b74b-e15bb2f4e845'),
	('6deb7e35-94a1-57b7-976a-16015cffc78a', 'feb4f477-219d-48cc-95a7-bc518bac851f', 'afd634e4-7d2e-4ed2-b74b-e15bb2f4e845'),
	('8372a5ad-d1b0-5f86-86f1-1b505a95793d', '8cde3317-cbfa-4cdf-8284-c298906874db', 'afd634e4-7d2e-4ed2-b74b-e15bb2f4e845'),
	('44753762-06ab-55f3-a6ce-3d7c1afcb746', '88c693bc-1a2d-593f-b100-e94cc1f8f9bf', 'afd634e4-7d2e-4ed2-b74b-e15bb2f4e845'),
	('2fbdcf35-7783-5c95-baa1-ca14f241b4cb', 'c05a71da-83a1-4e65-8cc3-7e8f215c67d0', 'afd634e4-7d2e-4ed2-b74b-e15bb2f4e845'),
	('268a73b9-0d90-5033-bf32-816135497502', '226d50d9-e67f-4de4-8a73-e33675b8afa2', 'afd634e4-7d2e-4ed2-b74b-e15bb2f4e845'),
	('198981fe-110d-575d-a5f8-42ff2340beed', 'f6ff06fa-277f-5359-9870-61ad7467e446', 'afd634e4-7d2e-4ed2-b74b-e15bb2f4e845'),
	('dd008a6e-cc63-5e41-8c9a-92eb4efa264d', 'c88e81d1-edb0-489a-9f51-f92b76ecdfa6', 'afd634e4-7d2e-4ed2-b74b-e15bb2f4e845'),
	('ca4f94cd-f0e9-5a86-947e-2e02d629dfa4', '3fbc44b6-75b5-5a45-a9b2-9913e806c72d', 'afd634e4-7d2e-4ed2-b74b-e15bb2f4e845'),
	('4bf05177-ba4d-5984-9a2b-da10a9cf7db0', '24a19e10-3768-43e2-bf6f-adfc9ca2e565', 'afd634e4-7d2e-4ed2-b74b-e15bb2f4e845'),
	('fa2e5728-5985-5f01-8b8b-85659ebb5a42', '78061777-900a-4d69-96b5-5d7319331c6a', 'afd634e4-7d2e-4ed2-b74b-e15bb2f4e845'),
	('c84a4a86-9260-5313-8335-3d8cf1e57a4a', '1d70f988-df57-4acc-b551-762b759ec38e', 'afd634e4-7d2e-4ed2-b74b-e15bb2f4e845'),
	('cd975b4f-12d8-5111-97b3-b994b95d0786', '2ea342c9-0d6f-40c8-ac7e-7f2ef8c47cc6', '40660cae-ea8f-420c-966f-eb0d1eb4a023'),
	('11752294-d1e7-5404-9e09-67d439c2ed22', '3ed72067-97b7-442e-91e6-0e8b51b0fd43', '40660cae-ea8f-420c-966f-eb0d1eb4a023'),
	('a22ff1f0-d1b2-5d06-9cc6-8fa0cc95d8a2', 'd721655e-8e9e-4c81-83e3-c60cc46de0c7', '40660cae-ea8f-420c-966f-eb0d1eb4a023'),
	('9714cd5d-b656-5e67-a997-88592c832990', 'c5e5e97d-66fe-48c0-bafe-a91747a8ba4e', '40660cae-ea8f-420c-966f-eb0d1eb4a023'),
	('3057b0a3-12d0-59a9-b018-6ccb6300c8ac', '132e2cb6-2eb9-4ce8-8698-afbdc48543d2', '40660cae-ea8f-420c-966f-eb0d1eb4a023'),
	('18d77954-8baa-5da7-96cb-047204b60714', 'c3d4c6eb-9b29-4a01-ab57-a5ff9091eaa1', '40660cae-ea8f-420c-966f-eb0d1eb4a023'),
	('da4c4ac4-1af6-5e09-8ce8-5e882502e8b3', '930dd0c8-5ffa-4a46-b205-8ffd81455a10', '40660cae-ea8f-420c-966f-eb0d1eb4a023'),
	('9ef4e533-2251-5eaa-8ce0-40c8ef0284af', 'c9359a71-8008-4000-aa28-9a76d766cbd2', '40660cae-ea8f-420c-966f-eb0d1eb4a023'),
	('1d25b687-f4b9-5fb3-98ce-8103bac843e8', '820a68e3-c484-4f2c-bab9-aa7c21a08d16', '40660cae-ea8f-420c-966f-eb0d1eb4a023'),
	('42a495e6-aafc-5bd1-b2d1-2b57a7c0e5ef', '561f339b-2567-593c-8230-1003bc1818dc', '40660cae-ea8f-420c-966f-eb0d1eb4a023'),
	('71700208-e50c-5f68-96b8-62b83abadc7c', '8dc1e455-5ba3-5159-8ba9-a5af6d71cbf4', '40660cae-ea8f-420c-966f-eb0d1eb4a023'),
	('b8b5839e-ed1c-5953-99a7-58ebcce07a3b', 'ba514c43-2ce2-5d3d-89d5-4f0c9451bdd6', '40660cae-ea8f-420c-966f-eb0d1eb4a023'),
	('9b71dc44-f1f4-5062-b907-45ca87210e02', 'bcb029f0-f9bb-5c00-bbcc-7d87555a5a48', '40660cae-ea8f-420c-966f-eb0d1eb4a023'),
	('04c379e9-98f2-59b0-b43a-1eb5493be59e', 'ec0caec7-36ee-52c7-9b61-ae51c694f117', '40660cae-ea8f-420c-966f-eb0d1eb4a023'),
	('ac347046-4df2-5aee-bf99-d6eae4b5dad0', '80042ce8-6d9d-5594-b356-9d9a9e1c9d51', '40660cae-ea8f-420c-966f-eb0d1eb4a023'),
	('8164fbcf-d211-58ae-9de2-ca3b827a537f', '0cdd5e0e-32f8-52f2-8783-91d1bbe017e7', '40660cae-ea8f-420c-966f-eb0d1eb4a023'),
	('da5cc004-d0f9-5657-a7e3-221a4567d717', '3a141b27-0311-5c78-a9ce-57a6e7c3d647', '40660cae-ea8f-420c-966f-eb0d1eb4a023'),
	('4d545bbe-a0b2-521b-a3a1-75948997a8e0', 'e6d90707-1383-541a-9b6f-94e641a72c64', '40660cae-ea8f-420c-966f-eb0d1eb4a023'),
	('4a9f0ccf-7013-5999-991c-3b3e0f11ac10', '0ed5a54c-82e3-5eec-8957-9df0edb44b9f', '40660cae-ea8f-420c-966f-eb0d1eb4a023'),
	('b3983b0f-3038-5147-aaaa-0cc14978865a', '66506486-4dd8-560b-a46e-c4e502b8c95b', '40660cae-ea8f-420c-966f-eb0d1eb4a023'),
	('528a88ec-b0ff-50aa-ae56-9e2e644b2322', 'e31217ae-1c69-5bcb-a4d8-ecfc579f0564', '40660cae-ea8f-420c-966f-eb0d1eb4a023'),
	('a402272d-36e0-5cff-b218-c5a9e25262b5', '96b080d6-57be-5616-98c5-1dc56c8bc9d6', '40660cae-ea8f-420c-966f-eb0d1eb4a023'),
	('54439c92-a488-54b0-a72b-043cfeab7459', '251da293-7b84-5c3d-a42c-42d76179f2b9', '40660cae-ea8f-420c-966f-eb0d1eb4a023'),
	('6a749def-a4f0-54d2-a7a7-b2f8741fae5b', 'c321b2ad-e82b-5e02-994d-d3cc0721fc33', '40660cae-ea8f-420c-966f-eb0d1eb4a023'),
	('3a4417b0-3f46-5fd6-839c-ef36f15835bf', '0bba5b8d-e6af-5ed2-a226-235151d86e94', '40660cae-ea8f-420c-966f-eb0d1eb4a023'),
	('e57ca15d-0af5-57ac-bd07-e0759e143dff', 'fe8e5198-974c-56c1-ad52-069fd4479c42', '40660cae-ea8f-420c-966f-eb0d1eb4a023'),
	('52835ace-9cbc-591f-8fc9-24ee726d712e', 'ec3c5ff2-6611-542b-905d-0b6634c9b82d', '40660cae-ea8f-420c-966f-eb0d1eb4a023'),
	('5d8d3f1a-e2c9-53a1-9ff0-a65665cea43a', 'a1f23d98-cba5-5bfa-a68e-202ffebaf121', '40660cae-ea8f-420c-966f-eb0d1eb4a023'),
	('1e90d3d4-ca69-5d09-b9e5-3c2a1496268b', '04b480ec-6090-56b6-a931-b3432329ea19', '40660cae-ea8f-420c-966f-eb0d1eb4a023'),
	('73ddb434-b677-51af-ae60-c355a481c4b5', '63cb1eb4-0b90-5441-9baf-1b7765a75180', '40660cae-ea8f-420c-966f-eb0d1eb4a023'),
	('4082aeed-c71d-5c5b-aa56-c943fbc996a9', '1b643ca5-5cff-5022-b4b6-f633e55d04f9', '40660cae-ea8f-420c-966f-eb0d1eb4a023'),
	('10de8e38-fadb-5861-a993-65da5eb419d1', 'b51cfeec-5174-5ab2-bc83-d92519c9e2d3', '40660cae-ea8f-420c-966f-eb0d1eb4a023'),
	('3943bcb8-bbe9-56b9-bcfd-081e5f28f3d8', 'cd69727c-27c9-5514-86de-5162ecf66f2e', '40660cae-ea8f-420c-966f-eb0d1eb4a023'),
	('5808ccf4-e21c-5e9f-82b3-18cec5ddefab', '1a4e99b3-1240-407b-8d33-c22db0d9ed90', '40660cae-ea8f-420c-966f-eb0d1eb4a023'),
	('e18d5d7c-c2de-5279-ad35-4c3c07c90c0d', 'a09d1c34-7265-4622-9a77-167847448c9e', '40660cae-ea8f-420c-966f-eb0d1eb4a023'),
	('d1a85ad4-e7a7-5cf9-99d3-f2debd38872f', '4ba94120-f858-43b4-9bb8-e15d705c17df', '40660cae-ea8f-420c-966f-eb0d1eb4a023'),
	('e2898c5d-c52d-57c0-a2ec-2ff9cb667039', 'c402ac4e-904c-46e3-9209-b2c02d094d01', '40660cae-ea8f-420c-966f-eb0d1eb4a023'),
	('fd3c6734-e085-58ae-8831-4eb19cfe5aae', '84dab4f5-2988-43bc-91df-d37c1c885afd', '40660cae-ea8f-420c-966f-eb0d1eb4a023'),
	('8913faf2-93de-5c96-bd37-9024b41fd2e8', '27a00dd9-0bd0-5725-9385-936fa4db8a21', '40660cae-ea8f-420c-966f-eb0d1eb4a023'),
	('66ce2edf-81e0-56fa-ba4c-9db11743dce5', '9338a034-7f1f-4d10-a829-81e4c47f1a16', '40660cae-ea8f-420c-966f-eb0d1eb4a023'),
	('ddb52450-0500-517f-a59b-8900fe79197d', '2e0c09e1-1073-477d-b1ae-644291422d43', '40660cae-ea8f-420c-966f-eb0d1eb4a023'),
	('6cc81763-55fb-5487-aeeb-d0b9bb7bbfdc', '3a769533-e639-4682-aea2-4836632d0ac8', '40660cae-ea8f-420c-966f-eb0d1eb4a023'),
	('5886b35d-c9e0-5f3a-ae8e-06cae6c85de2', 'c366d276-fed5-51d4-9b11-bc73cf445f62', '40660cae-ea8f-420c-966f-eb0d1eb4a023'),
	('f68565b2-cb7c-5011-bc8a-02e018218aee', 'e05848c6-757c-5705-bfff-3cef041f7c27', '40660cae-ea8f-420c-966f-eb0d1eb4a023'),
	('6bdb0ea8-b80e-562b-9d28-39808c601bdd', 'b42a8f9b-ddbf-5eb5-8e1d-4ca0a5835629', '40660cae-ea8f-420c-966f-eb0d1eb4a023'),
	('2645e858-2852-56ed-b2dd-5dc1e83e6b11', '08cb497f-ea28-474e-8f77-59646a8c214b', '40660cae-ea8f-420c-966f-eb0d1eb4a023'),
	('89d554a8-ee46-5c6c-9199-4efd78f736cf', '26fb7610-bde3-4826-b9d4-599142c78e0e', '40660cae-ea8f-420c-966f-eb0d1eb4a023'),
	('bf50ac5f-e2fa-5b4b-81d8-f5d2031d36e7', '3dced705-82e0-46b4-bbd3-5a1422c24fbd', '40660cae-ea8f-420c-966f-eb0d1eb4a023'),
	('2d9a00dc-887f-5ef5-975a-5ac3eaaff655', '8d245e7f-c0f8-4d94-af2a-e97892f97567', '40660cae-ea8f-420c-966f-eb0d1eb4a023'),
	('cc23797c-44f7-5eec-86e0-30206a91ab71', 'e04186dd-c403-402b-9af3-03c5178d6d22', '40660cae-ea8f-420c-966f-eb0d1eb4a023'),
	('93c55b5c-f524-5ab2-987b-20b0204a34e0', 'ed8242d8-ca99-5abd-9225-6c10b50edef7', '40660cae-ea8f-420c-966f-eb0d1eb4a023'),
	('a59ca24b-3135-525d-8b29-3c6c10c6cdd6', '7bb6859d-df09-4c93-85cb-011192247f0d', '40660cae-ea8f-420c-966f-eb0d1eb4a023'),
	('72e95dfa-b055-52b7-bd25-465d377318cf', 'c02d40c6-0e0c-4ff1-b1bd-33a441322f9a', '40660cae-ea8f-420c-966f-eb0d1eb4a023'),
	('9d9de6b8-c84e-5dd0-ad59-9cb2cf0e14b3', '5169188b-bea5-4f67-a87a-28ad84c321bf', '40660cae-ea8f-420c-966f-eb0d1eb4a023'),
	('5462e4c2-c552-5c24-8ef9-11cbfec42eb2', 'e6725d9a-7d2d-4539-919d-7204da274667', '40660cae-ea8f-420c-966f-eb0d1eb4a023'),
	('e677077a-f620-59ee-8c8a-0a499707dd71', '6ea21979-3b4b-4435-b337-d8314d663266', '40660cae-ea8f-420c-966f-eb0d1eb4a023'),
	('bd8107cb-eac6-5301-b04b-48f2bdfe18e1', '3878bb51-1960-5888-a5df-27d8fdfed859', '40660cae-ea8f-420c-966f-eb0d1eb4a023'),
	('7a4d91bc-61f2-5ad9-af5e-33548a1ea212', '8f765830-4bf8-4d47-939f-e030471af7c4', '40660cae-ea8f-420c-966f-eb0d1eb4a023'),
	('5d43166d-1e36-5002-b1e2-1405a53c1292', '2b90f9b0-856f-55d9-8268-9f324200cbb2', '40660cae-ea8f-420c-966f-eb0d1eb4a023'),
	('7287b16c-c0da-5c46-8821-3d7d8a0a2742', '4018dbbe-38be-4b03-9aaa-7a01d62ae23b', '40660cae-ea8f-420c-966f-eb0d1eb4a023'),
	('7042b1d2-0cbd-5ae8-9048-5bc05c3d6e46', '71724df4-63d6-48a9-bdc0-a1528a1ed84e', '40660cae-ea8f-420c-966f-eb0d1eb4a023'),
	('f659374e-ffcc-52e1-9783-418cfa85d047', '2db449a4-3889-4e93-bec6-d0b309158d95', '40660cae-ea8f-420c-966f-eb0d1eb4a023'),
	('f14f3ad2-9157-5693-b193-024135a84eb9', '05a71599-5493-5a77-a132-9cbdee52f07c', '40660cae-ea8f-420c-966f-eb0d1eb4a023'),
	('e8107f60-db6c-5929-b99c-9d83f7c9e0ad', '75e1fc34-b0cb-45c5-af24-e09448154db2', '40660cae-ea8f-420c-966f-eb0d1eb4a023'),
	('7d55dce2-9d4e-5dac-91d9-293c42daf977', 'feb4f477-219d-48cc-95a7-bc518bac851f', '40660cae-ea8f-420c-966f-eb0d1eb4a023'),
	('26582133-61e9-514d-8975-9a9b47467618', '8cde3317-cbfa-4cdf-8284-c298906874db', '40660cae-ea8f-420c-966f-eb0d1eb4a023'),
	('4b766e1f-1b6d-54aa-b3ae-15e503f54b37', '88c693bc-1a2d-593f-b100-e94cc1f8f9bf', '40660cae-ea8f-420c-966f-eb0d1eb4a023'),
	('2ed35966-61f9-5409-b643-c45467c19d02', 'c05a71da-83a1-4e65-8cc3-7e8f215c67d0', '40660cae-ea8f-420c-966f-eb0d1eb4a023'),
	('34dff88c-0829-5158-8b27-2c9c17012e88', '226d50d9-e67f-4de4-8a73-e33675b8afa2', '40660cae-ea8f-420c-966f-eb0d1eb4a023'),
	('a79b5a1b-0015-5451-a0da-d51dfff30e8c', 'f6ff06fa-277f-5359-9870-61ad7467e446', '40660cae-ea8f-420c-966f-eb0d1eb4a023'),
	('be02751a-4356-5819-ba1b-754c67cd0f55', 'c88e81d1-edb0-489a-9f51-f92b76ecdfa6', '40660cae-ea8f-420c-966f-eb0d1eb4a023'),
	('97a96269-64af-5e23-86b7-0f325bff5d9a', '3fbc44b6-75b5-5a45-a9b2-9913e806c72d', '40660cae-ea8f-420c-966f-eb0d1eb4a023'),
	('f2fd411a-1f2e-5f46-93ad-1455e1a4c928', '24a19e10-3768-43e2-bf6f-adfc9ca2e565', '40660cae-ea8f-420c-966f-eb0d1eb4a023'),
	('9db8c089-26b2-5f47-bc13-85b29e45d677', '78061777-900a-4d69-96b5-5d7319331c6a', '40660cae-ea8f-420c-966f-eb0d1eb4a023'),
	('b19a6f53-b6bc-54ca-be31-5b1564bf2e0f', '1d70f988-df57-4acc-b551-762b759ec38e', '40660cae-ea8f-420c-966f-eb0d1eb4a023'),
	('c50bbb29-4a0c-5051-8c39-3852ea992e5f', '2ea342c9-0d6f-40c8-ac7e-7f2ef8c47cc6', '3134980e-432f-4fda-a0b3-8a4196c02d0f'),
	('75e2f456-a6ca-5758-a67e-427897760cb8', '2ea342c9-0d6f-40c8-ac7e-7f2ef8c47cc6', '5159c39b-159f-458e-9ea2-e8eb529a728f'),
	('bd31f167-0cc6-5d5d-8bf4-75b3be697f58', '3ed72067-97b7-442e-91e6-0e8b51b0fd43', '3134980e-432f-4fda-a0b3-8a4196c02d0f'),
	('ec3f8d19-02ef-5e33-9e0b-d06fc324b6f7', '3ed72067-97b7-442e-91e6-0e8b51b0fd43', '5159c39b-159f-458e-9ea2-e8eb529a728f'),
	('c70531ff-6dba-5205-8051-706bdf938ad5', 'd721655e-8e9e-4c81-83e3-c60cc46de0c7', '3134980e-432f-4fda-a0b3-8a4196c02d0f'),
	('ded22fab-746c-5edc-951b-c4d170807e23', 'd721655e-8e9e-4c81-83e3-c60cc46de0c7', '5159c39b-159f-458e-9ea2-e8eb529a728f'),
	('1db08bcb-07c6-58e3-9615-040a6bbe7025', 'c5e5e97d-66fe-48c0-bafe-a91747a8ba4e', '3134980e-432f-4fda-a0b3-8a4196c02d0f'),
	('e7d3d528-9d37-593e-a645-0398446aca84', 'c5e5e97d-66fe-48c0-bafe-a91747a8ba4e', '5159c39b-159f-458e-9ea2-e8eb529a728f'),
	('7f39c16f-07f7-5598-ba4c-c865ffce003a', '132e2cb6-2eb9-4ce8-8698-afbdc48543d2', '3134980e-432f-4fda-a0b3-8a4196c02d0f'),
	('5a46f54b-9b12-5342-892e-903636e68a77', '132e2cb6-2eb9-4ce8-8698-afbdc48543d2', '5159c39b-159f-458e-9ea2-e8eb529a728f'),
	('5b959f80-cb85-5750-9b36-1634a00ab295', 'c3d4c6eb-9b29-4a01-ab57-a5ff9091eaa1', '3134980e-432f-4fda-a0b3-8a4196c02d0f'),
	('2e44eed2-71ee-5862-b919-42e00879d1b7', 'c3d4c6eb-9b29-4a01-ab57-a5ff9091eaa1', '5159c39b-159f-458e-9ea2-e8eb529a728f'),
	('9261aa54-b273-595f-867c-9805bdb8768c', '930dd0c8-5ffa-4a46-b205-8ffd81455a10', '3134980e-432f-4fda-a0b3-8a4196c02d0f'),
	('a6dba1f3-d4d4-523b-bc7d-70d6526dd6ef', '930dd0c8-5ffa-4a46-b205-8ffd81455a10', '5159c39b-159f-458e-9ea2-e8eb529a728f'),
	('e637b7f8-4c27-55ea-ae3f-7364be9d0923', 'c9359a71-8008-4000-aa28-9a76d766cbd2', '3134980e-432f-4fda-a0b3-8a4196c02d0f'),
	('40bf1c5e-aeeb-5161-80a8-7c73431ae844', 'c9359a71-8008-4000-aa28-9a76d766cbd2', '5159c39b-159f-458e-9ea2-e8eb529a728f'),
	('ce4602e6-42d8-58ff-b194-3a018c82dd9f', '820a68e3-c484-4f2c-bab9-aa7c21a08d16', '3134980e-432f-4fda-a0b3-8a4196c02d0f'),
	('720c9c25-a68c-5764-bfc8-080bb5f2847c', '820a68e3-c484-4f2c-bab9-aa7c21a08d16', '5159c39b-159f-458e-9ea2-e8eb529a728f'),
	('64485bfc-e262-58d0-bb56-8a654060ec38', '561f339b-2567-593c-8230-1003bc1818dc', '3134980e-432f-4fda-a0b3-8a4196c02d0f'),
	('c6815bf3-eb51-5f69-ab36-d07a2965a570', '8dc1e455-5ba3-5159-8ba9-a5af6d71cbf4', '3134980e-432f-4fda-a0b3-8a4196c02d0f'),
	('b2e53d6b-f4d3-5d50-87fd-870d8a621dcc', 'ba514c43-2ce2-5d3d-89d5-4f0c9451bdd6', '3134980e-432f-4fda-a0b3-8a4196c02d0f'),
	('5583dacb-7b36-59f6-bf2f-84a05dee1be5', 'bcb029f0-f9bb-5c00-bbcc-7d87555a5a48', '3134980e-432f-4fda-a0b3-8a4196c02d0f'),
	('2ebc970d-8bc9-5dce-965d-6cc91d833c43', 'ec0caec7-36ee-52c7-9b61-ae51c694f117', '3134980e-432f-4fda-a0b3-8a4196c02d0f'),
	('7a2cfc24-efb5-5912-8ba0-592059dbd71f', '80042ce8-6d9d-5594-b356-9d9a9e1c9d51', '3134980e-432f-4fda-a0b3-8a4196c02d0f'),
	('f00cb8cd-4bb3-52de-8107-4a80a6b44856', '0cdd5e0e-32f8-52f2-8783-91d1bbe017e7', '3134980e-432f-4fda-a0b3-8a4196c02d0f'),
	('2719147e-0b23-59e0-9067-d41982d893ff', '3a141b27-0311-5c78-a9ce-57a6e7c3d647', '3134980e-432f-4fda-a0b3-8a4196c02d0f'),
	('36e7bc3c-b299-5ea3-8dd6-7b03996c0506', 'e6d90707-1383-541a-9b6f-94e641a72c64', '3134980e-432f-4fda-a0b3-8a4196c02d0f'),
	('089b7cbd-b1ba-56cc-9a4a-c25376d2aa58', '0ed5a54c-82e3-5eec-8957-9df0edb44b9f', '3134980e-432f-4fda-a0b3-8a4196c02d0f'),
	('4d3321a5-fc3f-531d-96e9-e7457ce50a1c', '66506486-4dd8-560b-a46e-c4e502b8c95b', '3134980e-432f-4fda-a0b3-8a4196c02d0f'),
	('4002fd77-5abf-59e9-8a64-8b662955c72a', 'e31217ae-1c69-5bcb-a4d8-ecfc579f0564', '3134980e-432f-4fda-a0b3-8a4196c02d0f'),
	('12ae1278-ee52-5a6d-909c-786f12f00599', '96b080d6-57be-5616-98c5-1dc56c8bc9d6', '3134980e-432f-4fda-a0b3-8a4196c02d0f'),
	('828b32a9-b00e-5939-acab-a6a14213474d', '251da293-7b84-5c3d-a42c-42d76179f2b9', '3134980e-432f-4fda-a0b3-8a4196c02d0f'),
	('65ca4d4a-ac7d-5989-9838-7b952c91bc9f', 'c321b2ad-e82b-5e02-994d-d3cc0721fc33', '3134980e-432f-4fda-a0b3-8a4196c02d0f'),
	('db82564b-1f01-540f-a382-e7d71c3e3ed1', '0bba5b8d-e6af-5ed2-a226-235151d86e94', '3134980e-432f-4fda-a0b3-8a4196c02d0f'),
	('94942b3b-4eba-598f-bbd2-4da02526892a', 'fe8e5198-974c-56c1-ad52-069fd4479c42', '3134980e-432f-4fda-a0b3-8a4196c02d0f'),
	('6037de48-ece2-521e-be34-be8a905c5b1c', 'ec3c5ff2-6611-542b-905d-0b6634c9b82d', '3134980e-432f-4fda-a0b3-8a4196c02d0f'),
	('0ab0d006-a5ec-596e-977f-669b9b05618f', 'a1f23d98-cba5-5bfa-a68e-202ffebaf121', '3134980e-432f-4fda-a0b3-8a4196c02d0f'),
	('536fe396-6f6a-5e7f-8554-2e97f23e5fa5', '04b480ec-6090-56b6-a931-b3432329ea19', '3134980e-432f-4fda-a0b3-8a4196c02d0f'),
	('f15adf1a-4c3d-5e20-a598-57a48d1fadba', '63cb1eb4-0b90-5441-9baf-1b7765a75180', '3134980e-432f-4fda-a0b3-8a4196c02d0f'),
	('97345f31-1fbf-5fa9-b986-2207863217a0', '1b643ca5-5cff-5022-b4b6-f633e55d04f9', '3134980e-432f-4fda-a0b3-8a4196c02d0f'),
	('88361e83-18db-5fae-a658-fa283f97e682', 'b51cfeec-5174-5ab2-bc83-d92519c9e2d3', '3134980e-432f-4fda-a0b3-8a4196c02d0f'),
	('938efc12-87a1-5f60-ae4b-fdaf1352443d', 'c3d4c6eb-9b29-4a01-ab57-a5ff9091eaa1', 'aaa2552d-ac40-45a1-be0c-0a4afec8ceda'),
	('360f69bb-5535-5cc1-b334-ce08ea11068c', '930dd0c8-5ffa-4a46-b205-8ffd81455a10', 'aaa2552d-ac40-45a1-be0c-0a4afec8ceda'),
	('8b8966a9-4ed4-5fa2-a647-37d98e1c23ed', 'c9359a71-8008-4000-aa28-9a76d766cbd2', 'aaa2552d-ac40-45a1-be0c-0a4afec8ceda')
GO

INSERT INTO [dbo].[tblRoleFile] ([RoleFileId], [RoleId], [FileId]) VALUES
	('0e2cb24a-febe-439f-a8c3-212033629128', '40660cae-ea8f-420c-966f-eb0d1eb4a023', '9c105142-8cd6-435b-97ba-e1d52afa7068'),
	('5b7d2c8e-3f1a-4e6b-9d2c-7a1e0f3b4c55', '3134980e-432f-4fda-a0b3-8a4196c02d0f', '9c105142-8cd6-435b-97ba-e1d52afa7068'),
	('d7a9e734-2572-5a45-bf83-908501f84541', '40660cae-ea8f-420c-966f-eb0d1eb4a023', '27ae2557-443e-5024-af71-8a1cbd90721f'),
	('3e35f881-001a-5415-a54c-d0d268249424', '40660cae-ea8f-420c-966f-eb0d1eb4a023', '0c563306-753b-5b35-b107-b91c09ca5e3a'),
	('54c04bac-61e9-5ca0-ab63-facb00f89337', '40660cae-ea8f-420c-966f-eb0d1eb4a023', '3002b7d4-f0af-5343-ba1f-5bfaef9ba6fe'),
	('edf4a453-e4bb-5b0d-a83b-f448b1bc1fbb', '40660cae-ea8f-420c-966f-eb0d1eb4a023', '556973ef-300c-5c00-8b91-5e9ad40bf295'),
	('8db02311-767d-5381-bda7-2583fd28029e', '40660cae-ea8f-420c-966f-eb0d1eb4a023', 'd70626f1-6e93-5b01-9b7d-c59ae8d44918'),
	('fc0d6580-f9c6-5a57-887b-6695c1f4d8ad', '40660cae-ea8f-420c-966f-eb0d1eb4a023', '5d33bf19-5552-5fcf-8207-0fe94d448021'),
	('db0a3455-5cfd-5750-919d-3b4eb31fd09b', '40660cae-ea8f-420c-966f-eb0d1eb4a023', '5b6206fc-356d-58cc-b9d0-441ce4f68191'),
	('e86a6a76-c2ad-5b81-800a-36e2b6fd1867', '40660cae-ea8f-420c-966f-eb0d1eb4a023', '489e2e9e-dfa0-57d0-9f85-2e07adae277e'),
	('c1087fb3-a2aa-54b2-8c2f-dceeff64b6ee', '40660cae-ea8f-420c-966f-eb0d1eb4a023', '3440f368-2694-5631-b078-7962d452bb6b'),
	('954a93ac-9909-528a-b5b7-d0d6812568d7', '40660cae-ea8f-420c-966f-eb0d1eb4a023', '5aa27b3e-4539-5319-92dc-83bba37301c3'),
	('8b2a224f-0989-5462-aa36-529c4aed572a', '40660cae-ea8f-420c-966f-eb0d1eb4a023', 'bf8f4cac-ec25-538e-b9aa-2921a6d4618b'),
	('e8d47722-f491-5212-a149-fadaccb5efea', '40660cae-ea8f-420c-966f-eb0d1eb4a023', 'f42c317f-b280-5afc-aa28-1179b4d668d3'),
	('7a7b952c-d502-5389-8826-9e30ad0ceb6c', '40660cae-ea8f-420c-966f-eb0d1eb4a023', 'fdcf7ec4-b65a-5667-a91f-b5186776b25d'),
	('e8a3e329-1ae4-5b81-becf-4e5c0d69a41a', '40660cae-ea8f-420c-966f-eb0d1eb4a023', 'a491ef04-91af-5859-9353-5eee7e10f104'),
	('c6b70401-41c0-5cb2-8a46-f750ef298813', '40660cae-ea8f-420c-966f-eb0d1eb4a023', '19eecfbe-173a-5b26-bbf4-36f8ca27063c'),
	('fed85ada-3b1d-5ae1-93af-a553eec07bf0', '40660cae-ea8f-420c-966f-eb0d1eb4a023', 'dfdcbdf6-30c7-5987-940d-c205d7502612'),
	('a12c1afc-fd27-5c5c-83f1-a22204327141', '40660cae-ea8f-420c-966f-eb0d1eb4a023', '29aa90c8-8563-50a4-be51-70f8b5760430'),
	('27355709-d442-5c8c-b707-1d548e55d5bd', '40660cae-ea8f-420c-966f-eb0d1eb4a023', 'e2c170d7-c4a3-5b04-a4dc-6f56ed0acb22'),
	('6b1bc82b-d1c6-542c-9bd2-fec370d29614', '40660cae-ea8f-420c-966f-eb0d1eb4a023', '88ac7890-ff31-58ae-a863-f785eb8f9dd8'),
	('56021502-809e-54a7-a316-77165d66294e', '40660cae-ea8f-420c-966f-eb0d1eb4a023', 'b239ce77-183a-57d3-82e3-691b5a685102'),
	('c7384fca-5ae0-58c0-b000-e7f82a1ba479', '40660cae-ea8f-420c-966f-eb0d1eb4a023', 'f96d2430-b0cb-5589-94f5-e6665f532bac'),
	('656b01d4-0b52-5fa0-a4b1-8ee92065ea58', '40660cae-ea8f-420c-966f-eb0d1eb4a023', '80fa81b9-9f91-5376-b21c-f283d12a0857'),
	('47246e62-a181-5e52-83a7-b82ed2f16151', '40660cae-ea8f-420c-966f-eb0d1eb4a023', '96edc247-99d6-548e-86f1-446c9cc71bca'),
	('de870f7f-b0ef-56d3-9f54-6ba48d56c916', '40660cae-ea8f-420c-966f-eb0d1eb4a023', '13971872-a870-534e-962c-f1d4de3f2fb0'),
	('fbf62831-3518-53e2-a5a3-2e63f34ffff4', '40660cae-ea8f-420c-966f-eb0d1eb4a023', '1910cc42-971a-5fab-8242-9e81b7d34010'),
	('d7f05b6e-d56a-57a5-b0dc-3e78cb1f9281', '40660cae-ea8f-420c-966f-eb0d1eb4a023', 'f6c13d80-3c1f-5a5d-8790-f4bc0aa74c24'),
	('7c38a7c5-6f5e-50de-9a46-2d377d4a11e1', '40660cae-ea8f-420c-966f-eb0d1eb4a023', 'e7ee4372-b3d6-53f0-8690-57411e079e8d'),
	('23acfe85-3143-510c-be49-9c643e24da8f', '40660cae-ea8f-420c-966f-eb0d1eb4a023', 'e878e5c8-e446-503f-96a1-9cc376766685'),
	('6b130365-da35-56ad-97ec-b33543e6ee6b', '40660cae-ea8f-420c-966f-eb0d1eb4a023', 'aff4e0ad-30b7-5b36-96e2-0899e6c0b9b6'),
	('d41274e0-a7a8-5679-a157-04ee5e6f77d3', '40660cae-ea8f-420c-966f-eb0d1eb4a023', 'b1c4258f-f7c3-51dc-95dc-1265a3de7a0a'),
	('482fb397-d717-56ae-9c7d-49507f11f08b', '40660cae-ea8f-420c-966f-eb0d1eb4a023', 'd169a377-f486-5163-bcd3-0f923dc2ee1f'),
	('c8faed0e-c012-556c-b889-88731e4d8785', '40660cae-ea8f-420c-966f-eb0d1eb4a023', '59668fd4-7e14-5075-adb7-51221bbe7ddc'),
	('03f1864f-d9e8-5e47-8dc2-ed03ce874c13', '40660cae-ea8f-420c-966f-eb0d1eb4a023', '6ab2ae2b-31f4-5286-9c17-e82c65162cab'),
	('d557c141-8f68-5dcf-bb30-f10772b12136', '40660cae-ea8f-420c-966f-eb0d1eb4a023', '0a20b51c-1fed-5e61-9355-4582759aee78'),
	('8eb7e344-aa42-506f-b3d9-33f278fc4b85', '40660cae-ea8f-420c-966f-eb0d1eb4a023', '12b6dcc1-27b7-59f7-9018-bff4f12778a9'),
	('fac41089-9bed-51bd-ac53-3baf0cc6d8f2', '40660cae-ea8f-420c-966f-eb0d1eb4a023', '3a7d6df2-cd07-597b-beed-7ba200468842'),
	('74eddf42-3712-5b25-bbc1-0b1f07340a67', '40660cae-ea8f-420c-966f-eb0d1eb4a023', '2c4b4db4-180a-5235-8d15-09994eeb843d'),
	('cb7ac2cb-3ee7-56c5-a9bf-816eeea60686', '40660cae-ea8f-420c-966f-eb0d1eb4a023', '9705769f-712f-5712-970f-21aaa9686aab'),
	('e77f1eb0-8640-5a2e-9342-d80b9b6fc6a3', '40660cae-ea8f-420c-966f-eb0d1eb4a023', '8b826c4f-e56c-501a-a599-c7977140b668'),
	('8c811523-8e03-56e8-8634-aaf89e6fb30f', '40660cae-ea8f-420c-966f-eb0d1eb4a023', 'acb872b3-32a9-5d31-bc3a-ed1c2cfbfd4c'),
	('93d92114-1d7a-5628-bc20-b7d2de7bc199', '40660cae-ea8f-420c-966f-eb0d1eb4a023', '033f999c-bc7a-59eb-aa82-74f88cd756e1'),
	('9ca4cab3-4122-5693-9e83-5467e88cb869', '40660cae-ea8f-420c-966f-eb0d1eb4a023', '31f16578-1ab4-58df-864a-edcb4a9d2c3e'),
	('de46ec67-e3e6-53a9-a95f-a614c8ee1fef', '40660cae-ea8f-420c-966f-eb0d1eb4a023', '248167d5-c361-5cf5-b1e8-51c73b4ce087'),
	('e37a50df-3f88-5475-a3b8-8a68e9867f45', '40660cae-ea8f-420c-966f-eb0d1eb4a023', '70c60e05-0fa4-5761-b749-1fad6fd5df52'),
	('7a4d9b75-b79a-5b39-aa02-f939bca1f203', '40660cae-ea8f-420c-966f-eb0d1eb4a023', '3b1dd23e-dc47-520c-839f-b406e7f51ce4'),
	('9c96705a-5322-51ca-889d-bdf9db51e4e9', '40660cae-ea8f-420c-966f-eb0d1eb4a023', '677646e5-8e55-5773-92c9-4225ce78f5e6'),
	('18eec165-44f3-5437-a54f-c0c61356406a', '40660cae-ea8f-420c-966f-eb0d1eb4a023', '3077aa5b-b965-52ef-80d9-17e5e74dae9a'),
	('83ab0ff0-0513-5da2-854a-ed3156d3eba4', '40660cae-ea8f-420c-966f-eb0d1eb4a023', 'c7d4cb66-c512-558b-ab45-50e5aed56f15'),
	('2a68de80-d19a-5b62-bf2a-e170f35886fe', '40660cae-ea8f-420c-966f-eb0d1eb4a023', 'eb7d299b-b603-50c7-a6a3-09b476a520d0'),
	('63b91276-be63-586a-bc2a-7b3212ab47ce', '40660cae-ea8f-420c-966f-eb0d1eb4a023', '0ff0208a-606d-5dcd-9482-373bd5c9f212'),
	('af4e5c89-b84e-5553-9470-140dece0809a', '40660cae-ea8f-420c-966f-eb0d1eb4a023', '7de64509-980b-5d22-93af-81b085bd1bc7'),
	('81d68792-becf-590a-8a8d-b5e64bb42d75', '40660cae-ea8f-420c-966f-eb0d1eb4a023', 'f71fd8b8-16f9-5533-9b58-1e2678b58941'),
	('1d1114d1-29cc-5833-bc99-4740edb8de81', '40660cae-ea8f-420c-966f-eb0d1eb4a023', 'c15d08bd-200a-5926-9914-50ffcbb4a247'),
	('8aa92940-e7e4-55b5-8275-f25166c328a1', '40660cae-ea8f-420c-966f-eb0d1eb4a023', '957fb7c6-2cdf-5479-b650-73486e36ce1f'),
	('f52abd80-0a81-5ba0-889e-b695139f4eec', '40660cae-ea8f-420c-966f-eb0d1eb4a023', '423a03fa-182a-5b2c-a763-80e5e7615284'),
	('a7593e4f-32c5-54ce-9244-2db04d9e9943', '40660cae-ea8f-420c-966f-eb0d1eb4a023', 'ca4bfd60-989d-5f82-ac12-908ab9a37040'),
	('f0194ef8-4125-51c6-a409-1e8ae85806c0', '40660cae-ea8f-420c-966f-eb0d1eb4a023', 'd742dddf-f57e-50b6-b10a-592c0bd3947e'),
	('74e51ddb-95cd-5860-8c32-dacb741847bb', '40660cae-ea8f-420c-966f-eb0d1eb4a023', 'dacc52e7-f8e3-561d-8c16-a0e0fb735a24'),
	('20281fac-d675-5045-9461-0ca7be371c5d', '40660cae-ea8f-420c-966f-eb0d1eb4a023', '955af592-5e42-565f-b4bd-c919912231f7'),
	('0dfa2dab-9349-5706-97a6-bd4c4a83f109', '40660cae-ea8f-420c-966f-eb0d1eb4a023', '21b82a21-c042-567f-abfd-ac45ca2e1022'),
	('6698dd91-31a3-5aba-a4eb-19a15835743d', '40660cae-ea8f-420c-966f-eb0d1eb4a023', 'cae2b0de-a462-5a99-9266-c636fe56f341'),
	('8e4a1d2f-6c3b-4d7f-a052-3b9c7d1eaf22', '40660cae-ea8f-420c-966f-eb0d1eb4a023', '7d3f0c1e-5b2a-4c6e-9f41-2a8b6c0d9e11'),
	('cc624e71-332b-5c0f-a352-65568316f059', '40660cae-ea8f-420c-966f-eb0d1eb4a023', 'f3754f12-9966-589e-ac26-dbaaa6fbc9ec'),
	('b26021a0-ce89-531e-b314-c05a66d0d584', '40660cae-ea8f-420c-966f-eb0d1eb4a023', 'ddc3c7ce-1f79-59a6-8e3b-749f86cd7239'),
	('5e16dc4d-5568-5a47-be6b-f494111c8305', '40660cae-ea8f-420c-966f-eb0d1eb4a023', '861c7936-a502-59da-8f55-79d6b1ea0b34'),
	('8630b53a-3e3d-5aa4-a8a8-8e3e2139095e', '40660cae-ea8f-420c-966f-eb0d1eb4a023', 'ae0e351c-879c-5a55-b7d6-659028e66e7b'),
	('bbe57c00-ed4c-56c9-8034-8e5335606a12', '40660cae-ea8f-420c-966f-eb0d1eb4a023', 'c39d20d3-8873-5f02-9c4b-e163029f5a1c'),
	('866b6e1a-db4e-5ad2-bdf3-d838d7c4e5de', '40660cae-ea8f-420c-966f-eb0d1eb4a023', '7ea43661-fbee-5085-93d9-d848a594082f'),
	('c9820a29-a63c-52d9-ad8f-d04ed6002249', '40660cae-ea8f-420c-966f-eb0d1eb4a023', '8f7fb4c0-d7fd-5e05-b84a-2214c6a98fa5'),
	('03c2b7e2-9311-54d1-a7b4-a587c6d519f6', '40660cae-ea8f-420c-966f-eb0d1eb4a023', 'c9169618-4d89-5f8b-9a4a-c7ad84d40d4c'),
	('c03c65ea-3beb-5aca-8d0d-a3b9a3270c7e', '40660cae-ea8f-420c-966f-eb0d1eb4a023', 'e23221e3-417a-5660-8444-d1323f55de57'),
	('28d49608-1121-5de2-b119-e91233894a37', '40660cae-ea8f-420c-966f-eb0d1eb4a023', 'fad6e4da-860e-5165-ad91-3f1d8697ebe5'),
	('6b0ca469-c6b9-519b-9449-f09ce837a620', '40660cae-ea8f-420c-966f-eb0d1eb4a023', '016e00d2-108b-52d3-b190-bc583e2681ee'),
	('53ecd380-512c-5e91-b268-5ad7019bab0d', '40660cae-ea8f-420c-966f-eb0d1eb4a023', '013e2703-ab66-57dc-9eca-f7524cfbf1a1'),
	('4daec65e-3825-5913-bb5d-8d432711ba05', '40660cae-ea8f-420c-966f-eb0d1eb4a023', '3e2aadcd-54f7-5bf1-b93f-b82b9101e4b7'),
	('d25f8a72-4e13-5794-836e-a3afb0406592', '40660cae-ea8f-420c-966f-eb0d1eb4a023', '622c7086-99d8-5c67-8c5b-11371e0b0eea'),
	('da7f977c-2ec4-5457-b6af-76827ad3d74e', '40660cae-ea8f-420c-966f-eb0d1eb4a023', '3112c4d5-95be-5143-a8c0-f029d84ed7d0'),
	('6bc9d7fe-7bc4-5617-ac12-c09414ceede4', '40660cae-ea8f-420c-966f-eb0d1eb4a023', 'd361a8bf-0005-5ef0-9d37-5c5594fd7817'),
	('7d0abaff-eae8-5a28-b26c-d8434167c1ac', '40660cae-ea8f-420c-966f-eb0d1eb4a023', 'b4686da2-8b51-52ff-866f-0453a1351d10'),
	('730e704d-4944-5001-84da-b7e2534f571e', '40660cae-ea8f-420c-966f-eb0d1eb4a023', 'f2d4ba69-639c-54a6-ab85-e234367c3103'),
	('7719f352-8105-5f81-b7d8-617aaa93531e', '40660cae-ea8f-420c-966f-eb0d1eb4a023', '0d1418f1-7d0e-571e-b7fb-b7ed33a2f0f0'),
	('bc90e75f-86a3-59fd-b654-9dd3f83cf88e', '40660cae-ea8f-420c-966f-eb0d1eb4a023', 'cabe7c41-8445-505b-983c-e2fff2e71f19'),
	('1ca4eb98-f216-50cf-87fd-e2bcc06694ae', '40660cae-ea8f-420c-966f-eb0d1eb4a023', '0f3997af-25eb-5ffa-bce8-f72b8bb4fd99'),
	('8c80df72-1053-5be0-9396-7d9ebf98230d', '40660cae-ea8f-420c-966f-eb0d1eb4a023', '245c791d-fd34-563f-ad94-2bf7b1bf23c8'),
	('e70e4064-972e-59d6-b501-ee58a83c44d9', '40660cae-ea8f-420c-966f-eb0d1eb4a023', '256dfcb1-6ab5-59db-a93e-2d8793b52bb4'),
	('ba30dbed-a212-5c5d-ae0c-f1d9fdc5b3fb', '40660cae-ea8f-420c-966f-eb0d1eb4a023', '7577d792-8d00-5c34-8b28-a79db83a3e75'),
	('8db1cd0c-d305-59c8-9652-a6209e5540a6', '40660cae-ea8f-420c-966f-eb0d1eb4a023', '5ff2a808-1ef2-5857-bca7-870e252fa6df'),
	('80a4488d-0bf1-5a67-8055-d36ff9a694f8', '40660cae-ea8f-420c-966f-eb0d1eb4a023', '9d52337c-60fc-5f43-9c31-c77eea066e69'),
	('269d260e-d7f8-5f4b-bdfa-96e59a1412db', '40660cae-ea8f-420c-966f-eb0d1eb4a023', 'f73549ce-f97d-53c9-862f-cf3fd5d09fd8'),
	('28384cee-1fc5-5655-a783-cc1a7b2a4100', '40660cae-ea8f-420c-966f-eb0d1eb4a023', 'b901d981-ccda-5858-8c75-60e16e9bdcef'),
	('e835d1bb-cf27-5ba2-b1d5-3c45ebb7aae6', '40660cae-ea8f-420c-966f-eb0d1eb4a023', '58e12cb8-aff9-5571-bf82-5f0529d850a2'),
	('6cc0b31e-40a5-5c18-a6f2-b6de17c822d6', '40660cae-ea8f-420c-966f-eb0d1eb4a023', '42fc0dd6-26a6-5aae-b272-c24666fc5fa0'),
	('b5e06e04-2d26-5572-8a0f-6961addc1dee', '40660cae-ea8f-420c-966f-eb0d1eb4a023', '69760e87-c27b-54b6-94f7-ed0901d8e9a3'),
	('7aef84f0-eac9-5563-8b4d-947f2096ab98', '40660cae-ea8f-420c-966f-eb0d1eb4a023', '94c9986c-8f7d-5bd1-86f3-538441d75cb1'),
	('3dae47a1-77ff-5c70-9b08-efae66385110', '40660cae-ea8f-420c-966f-eb0d1eb4a023', '29605aa1-31d6-55b4-af33-d0196b21779e'),
	('bc5e1299-af90-5a93-8f31-03f1b9c52e28', '40660cae-ea8f-420c-966f-eb0d1eb4a023', '22e2fe5d-349d-5ed9-a95a-008649004c18'),
	('213677a5-7e8e-583f-8ad2-9fff7c50b56e', '40660cae-ea8f-420c-966f-eb0d1eb4a023', '2d2eebb2-37f5-55b9-b706-863eef14a947'),
	('39246e21-cb65-5734-bad3-1ec5f930753b', '40660cae-ea8f-420c-966f-eb0d1eb4a023', 'c194b635-138f-5911-bdd6-480646b34f91'),
	('52bf441e-f9b4-5986-875f-c4b445209170', '40660cae-ea8f-420c-966f-eb0d1eb4a023', '460cd247-5f96-545e-a805-f236b170668c'),
	('75fbfb54-b5b7-5c8c-b3c1-e3ff20ff585c', '40660cae-ea8f-420c-966f-eb0d1eb4a023', '3c9ce749-4e48-55c7-80fe-18c4a13cd164'),
	('a948e19a-10ad-5117-8c7a-c24cb3263ce1', '40660cae-ea8f-420c-966f-eb0d1eb4a023', '652b3b20-bb41-5133-8204-ad8bc4710c6a'),
	('3647a149-9e5d-5d7e-b0dd-5a23ba4c457a', '40660cae-ea8f-420c-966f-eb0d1eb4a023', '9b52f399-01de-534d-92a7-a23cb564a7fb'),
	('52483265-d4a7-5c1b-b0e5-1fbe5d1685e9', '40660cae-ea8f-420c-966f-eb0d1eb4a023', '2735c166-8774-540b-9ef3-174fcbb3dd04'),
	('328e6e24-86fe-5cb6-aeb0-4003c9bbc332', '40660cae-ea8f-420c-966f-eb0d1eb4a023', '39db6573-6749-5968-a29d-eaf880bd7795'),
	('9639c44e-a74f-5515-95d9-327ff44ebac5', '40660cae-ea8f-420c-966f-eb0d1eb4a023', '6fc916f9-db2d-5e09-87af-ffde64ad8d7a'),
	('dd369d61-7a52-5cf0-af98-a99d19a54515', '40660cae-ea8f-420c-966f-eb0d1eb4a023', 'c9d745d4-d9e6-58af-8164-c9eb4e639433'),
	('33142c5a-b9e6-5dfd-8363-6cfd095acfe4', '40660cae-ea8f-420c-966f-eb0d1eb4a023', 'c5bbfc3a-20c3-5a9a-8513-283a9962b3a4'),
	('1cbadcd0-7b08-5a9e-bec2-07127d632dcd', '40660cae-ea8f-420c-966f-eb0d1eb4a023', '837e4cea-6e97-5358-a384-3bf75ecbda74'),
	('f0b4f5b2-965c-5ea5-a038-459371cbc2cb', '40660cae-ea8f-420c-966f-eb0d1eb4a023', 'a1da2da0-6d7a-53dc-9308-31b3bec249f2'),
	('0211ea01-ca9c-5652-a3ec-3b2f52012be8', '40660cae-ea8f-420c-966f-eb0d1eb4a023', '1926ba54-4644-53f4-bd75-292ef80a2d87'),
	('80f86ac9-b162-592c-b6d5-9a5080417289', '40660cae-ea8f-420c-966f-eb0d1eb4a023', '6f3d8758-3b00-5f82-80c3-1cabf33ab431'),
	('b20413c9-4e8b-5941-8f3a-3aae2a578f32', '40660cae-ea8f-420c-966f-eb0d1eb4a023', 'd724ac97-34de-5ca6-90ac-c702bade53a2'),
	('dcb7ac6d-a7e9-5b62-8832-4518f28446e8', '40660cae-ea8f-420c-966f-eb0d1eb4a023', '3e70ddec-7ac4-5dc2-91a2-f0749a4fdd2b'),
	('5ceabb35-8625-5383-ae0a-02679eb7ee0b', '40660cae-ea8f-420c-966f-eb0d1eb4a023', 'c8dd7e66-3e04-5d83-9023-4faeb658d7da'),
	('7f34a76c-0a5d-5a42-8f72-2fb3d0ae7435', '40660cae-ea8f-420c-966f-eb0d1eb4a023', '36475800-eec6-5c46-a14c-8f26dacd7a95'),
	('c69a20c4-7e24-528b-aa8c-c7f663ce6d09', '40660cae-ea8f-420c-966f-eb0d1eb4a023', '03eaa6b3-0853-50a8-bd05-b741d6be59dc'),
	('ec54ecc6-2d86-592a-88db-9a804f31801a', '40660cae-ea8f-420c-966f-eb0d1eb4a023', 'b8eed5aa-94b5-57f3-b0f1-9cb52b8dff17'),
	('4b3538f2-23ad-53c0-9e24-3b1bd3e9e469', '3134980e-432f-4fda-a0b3-8a4196c02d0f', '27ae2557-443e-5024-af71-8a1cbd90721f'),
	('bd9ba085-c90e-5036-a3c8-d50a207f1f95', '3134980e-432f-4fda-a0b3-8a4196c02d0f', '556973ef-300c-5c00-8b91-5e9ad40bf295'),
	('253d9201-14b6-5d37-92ff-43327360c089', '3134980e-432f-4fda-a0b3-8a4196c02d0f', 'd70626f1-6e93-5b01-9b7d-c59ae8d44918'),
	('10089df2-39ab-5d0f-85ee-3ef3e5f1d86d', '3134980e-432f-4fda-a0b3-8a4196c02d0f', '5d33bf19-5552-5fcf-8207-0fe94d448021'),
	('76ff38a6-3a7a-5a48-a20d-70a508d7ef1e', '3134980e-432f-4fda-a0b3-8a4196c02d0f', '5b6206fc-356d-58cc-b9d0-441ce4f68191'),
	('3469f8f3-755c-52d4-aea1-7201afbd1c4a', '3134980e-432f-4fda-a0b3-8a4196c02d0f', 'bf8f4cac-ec25-538e-b9aa-2921a6d4618b'),
	('33eab154-afc1-5163-90c8-d2461d80892b', '3134980e-432f-4fda-a0b3-8a4196c02d0f', 'f42c317f-b280-5afc-aa28-1179b4d668d3'),
	('8ab5f399-7cbf-59dd-a14b-9a7340315bf4', '3134980e-432f-4fda-a0b3-8a4196c02d0f', 'fdcf7ec4-b65a-5667-a91f-b5186776b25d'),
	('e495b5f5-4721-54d6-91c5-f5d2c8686b31', '3134980e-432f-4fda-a0b3-8a4196c02d0f', 'a491ef04-91af-5859-9353-5eee7e10f104'),
	('5c70d50d-9c22-5b69-81d6-c1aaf103f798', '3134980e-432f-4fda-a0b3-8a4196c02d0f', '19eecfbe-173a-5b26-bbf4-36f8ca27063c'),
	('70185350-5ea8-54f0-bc2f-f902207feaef', '3134980e-432f-4fda-a0b3-8a4196c02d0f', 'dfdcbdf6-30c7-5987-940d-c205d7502612'),
	('506cfc08-b765-55f8-b2fe-610d45f42d68', '3134980e-432f-4fda-a0b3-8a4196c02d0f', '88ac7890-ff31-58ae-a863-f785eb8f9dd8'),
	('f7f254f4-1094-58ae-b710-e3ee7e8c13ee', '3134980e-432f-4fda-a0b3-8a4196c02d0f', 'f96d2430-b0cb-5589-94f5-e6665f532bac'),
	('8fb2894a-fe3c-501a-890d-98ba0ea7ccd6', '3134980e-432f-4fda-a0b3-8a4196c02d0f', '80fa81b9-9f91-5376-b21c-f283d12a0857'),
	('ba77cf49-f916-5773-83b9-53752ae79dd8', '3134980e-432f-4fda-a0b3-8a4196c02d0f', '96edc247-99d6-548e-86f1-446c9cc71bca'),
	('c1971e8e-c7fd-5250-b5eb-509aae0125c2', '3134980e-432f-4fda-a0b3-8a4196c02d0f', '13971872-a870-534e-962c-f1d4de3f2fb0'),
	('8ca79236-2cc4-5c60-9768-10dec7518e53', '3134980e-432f-4fda-a0b3-8a4196c02d0f', '59668fd4-7e14-5075-adb7-51221bbe7ddc'),
	('c730d9ed-7480-5d76-90d9-e7209bcb076c', '3134980e-432f-4fda-a0b3-8a4196c02d0f', '9705769f-712f-5712-970f-21aaa9686aab'),
	('f393b78e-620b-5659-81d1-5759d29f1bba', '3134980e-432f-4fda-a0b3-8a4196c02d0f', '8b826c4f-e56c-501a-a599-c7977140b668'),
	('4c82082d-4baf-542b-b9fa-f18954fde952', '3134980e-432f-4fda-a0b3-8a4196c02d0f', 'acb872b3-32a9-5d31-bc3a-ed1c2cfbfd4c'),
	('4041fdaa-50a1-5e23-8c4c-52a29ad5381d', '3134980e-432f-4fda-a0b3-8a4196c02d0f', '033f999c-bc7a-59eb-aa82-74f88cd756e1'),
	('3aefe53b-1e00-5b91-9e5b-a4eea085abec', '3134980e-432f-4fda-a0b3-8a4196c02d0f', '31f16578-1ab4-58df-864a-edcb4a9d2c3e'),
	('afe49e4d-2871-5b53-85f9-724e40f03080', '3134980e-432f-4fda-a0b3-8a4196c02d0f', '248167d5-c361-5cf5-b1e8-51c73b4ce087'),
	('404aa787-95e8-5651-a0f5-a8c81ba23008', '3134980e-432f-4fda-a0b3-8a4196c02d0f', '70c60e05-0fa4-5761-b749-1fad6fd5df52'),
	('a7dde0df-3f05-5863-bb5a-f90aa1c4f874', '3134980e-432f-4fda-a0b3-8a4196c02d0f', '3b1dd23e-dc47-520c-839f-b406e7f51ce4'),
	('bc7e573f-61d9-5103-aafb-b488ae842b76', '3134980e-432f-4fda-a0b3-8a4196c02d0f', '677646e5-8e55-5773-92c9-4225ce78f5e6'),
	('7cbed15f-f630-580c-92f8-a24f93b8c388', '3134980e-432f-4fda-a0b3-8a4196c02d0f', '3077aa5b-b965-52ef-80d9-17e5e74dae9a'),
	('b4dc92f9-9851-5f8c-ad48-d465c76c5be7', '3134980e-432f-4fda-a0b3-8a4196c02d0f', 'c7d4cb66-c512-558b-ab45-50e5aed56f15'),
	('341c4a40-f828-5b0e-a8a7-729862648870', '3134980e-432f-4fda-a0b3-8a4196c02d0f', 'eb7d299b-b603-50c7-a6a3-09b476a520d0'),
	('5e7f29b5-bfbc-5dde-b48a-38d6d151862e', '3134980e-432f-4fda-a0b3-8a4196c02d0f', '0ff0208a-606d-5dcd-9482-373bd5c9f212'),
	('97d9f561-667f-5e85-8458-55de13b1bb85', '3134980e-432f-4fda-a0b3-8a4196c02d0f', 'f71fd8b8-16f9-5533-9b58-1e2678b58941'),
	('336d9699-daa1-5cf4-890e-cf05708a23f7', '3134980e-432f-4fda-a0b3-8a4196c02d0f', '957fb7c6-2cdf-5479-b650-73486e36ce1f'),
	('4aac163c-2393-51e3-bf22-3914e9ec6ec4', '3134980e-432f-4fda-a0b3-8a4196c02d0f', '423a03fa-182a-5b2c-a763-80e5e7615284'),
	('7bba6aa1-9e32-59c4-819a-fd4d2d79f282', '3134980e-432f-4fda-a0b3-8a4196c02d0f', 'ca4bfd60-989d-5f82-ac12-908ab9a37040'),
	('ae6b0d89-39a2-549f-a54b-d41957d7f0a6', '3134980e-432f-4fda-a0b3-8a4196c02d0f', '21b82a21-c042-567f-abfd-ac45ca2e1022'),
	('339a4ad2-740e-567d-8c50-9353c4e1e5ff', '3134980e-432f-4fda-a0b3-8a4196c02d0f', 'f3754f12-9966-589e-ac26-dbaaa6fbc9ec'),
	('baed29e3-3fc3-5e15-97d2-ca0a83763e66', '3134980e-432f-4fda-a0b3-8a4196c02d0f', 'ddc3c7ce-1f79-59a6-8e3b-749f86cd7239'),
	('3d3e8c46-7dc4-5845-97e8-91dc68898466', '3134980e-432f-4fda-a0b3-8a4196c02d0f', '861c7936-a502-59da-8f55-79d6b1ea0b34'),
	('15ef4bbd-b5b2-5423-84fa-cb562af62cbd', '3134980e-432f-4fda-a0b3-8a4196c02d0f', 'ae0e351c-879c-5a55-b7d6-659028e66e7b'),
	('55a3a916-6971-5fd9-a4ad-60aa942819bd', '3134980e-432f-4fda-a0b3-8a4196c02d0f', 'c39d20d3-8873-5f02-9c4b-e163029f5a1c'),
	('3265027b-a79b-5034-9787-d2a58badf4ff', '3134980e-432f-4fda-a0b3-8a4196c02d0f', '7ea43661-fbee-5085-93d9-d848a594082f'),
	('1c2b40d6-1c81-5559-9ff8-65fb5171c07d', '3134980e-432f-4fda-a0b3-8a4196c02d0f', '8f7fb4c0-d7fd-5e05-b84a-2214c6a98fa5'),
	('98261cbd-d8a1-5430-9091-e3256fc8ab0d', '3134980e-432f-4fda-a0b3-8a4196c02d0f', 'e23221e3-417a-5660-8444-d1323f55de57'),
	('88878874-24d5-5aa6-ad56-0420942e692d', '3134980e-432f-4fda-a0b3-8a4196c02d0f', '016e00d2-108b-52d3-b190-bc583e2681ee'),
	('f2885f64-dac7-5e54-8906-6ab1803888da', '3134980e-432f-4fda-a0b3-8a4196c02d0f', 'b4686da2-8b51-52ff-866f-0453a1351d10'),
	('8fe31aa7-7dec-5031-a0d2-33b9cfa61979', '3134980e-432f-4fda-a0b3-8a4196c02d0f', 'f2d4ba69-639c-54a6-ab85-e234367c3103'),
	('7efd5776-c82b-5f7b-b5cd-1daad57a171e', '3134980e-432f-4fda-a0b3-8a4196c02d0f', '0d1418f1-7d0e-571e-b7fb-b7ed33a2f0f0'),
	('1e1e63c2-68b3-5889-a4e7-d22fcad4c789', '3134980e-432f-4fda-a0b3-8a4196c02d0f', 'cabe7c41-8445-505b-983c-e2fff2e71f19'),
	('f7ff304f-ee6b-59e7-a209-83a8e9a041ef', '3134980e-432f-4fda-a0b3-8a4196c02d0f', '0f3997af-25eb-5ffa-bce8-f72b8bb4fd99'),
	('795ea61e-370c-58ab-bb6b-63ef3be4223e', '3134980e-432f-4fda-a0b3-8a4196c02d0f', '245c791d-fd34-563f-ad94-2bf7b1bf23c8'),
	('9f80ee3a-17a2-5511-b959-d9847a3791f7', '3134980e-432f-4fda-a0b3-8a4196c02d0f', '256dfcb1-6ab5-59db-a93e-2d8793b52bb4'),
	('26861166-0ce6-5659-8d41-d6a7603ca47e', '3134980e-432f-4fda-a0b3-8a4196c02d0f', '7577d792-8d00-5c34-8b28-a79db83a3e75'),
	('ce9b13d2-6d86-5003-a02a-41453a4bfd08', '3134980e-432f-4fda-a0b3-8a4196c02d0f', '5ff2a808-1ef2-5857-bca7-870e252fa6df'),
	('2fc7d677-2522-5ad6-8c84-82a4d2febef8', '3134980e-432f-4fda-a0b3-8a4196c02d0f', 'f73549ce-f97d-53c9-862f-cf3fd5d09fd8'),
	('5e91e845-215f-58e6-be11-4a65060640dd', '3134980e-432f-4fda-a0b3-8a4196c02d0f', 'b901d981-ccda-5858-8c75-60e16e9bdcef'),
	('183f7f6c-efe0-5ebe-88a9-94320d45e0c1', '3134980e-432f-4fda-a0b3-8a4196c02d0f', '58e12cb8-aff9-5571-bf82-5f0529d850a2'),
	('eb111fa1-29d7-531a-a291-6eaa3603647d', '3134980e-432f-4fda-a0b3-8a4196c02d0f', '29605aa1-31d6-55b4-af33-d0196b21779e'),
	('b32f395a-8438-5100-a402-bdfffffbcaa8', '3134980e-432f-4fda-a0b3-8a4196c02d0f', '22e2fe5d-349d-5ed9-a95a-008649004c18'),
	('a751e149-f1f4-50ed-9912-6cbb548042a6', '3134980e-432f-4fda-a0b3-8a4196c02d0f', 'c194b635-138f-5911-bdd6-480646b34f91'),
	('dc84ea18-72c0-58c6-a0b2-34676b7be341', '3134980e-432f-4fda-a0b3-8a4196c02d0f', '460cd247-5f96-545e-a805-f236b170668c'),
	('eca570de-6f7e-5ba7-876d-d1784ce7f148', '3134980e-432f-4fda-a0b3-8a4196c02d0f', '3c9ce749-4e48-55c7-80fe-18c4a13cd164'),
	('8c15b4ec-81ef-5553-bb07-bb09ab93d2ed', '3134980e-432f-4fda-a0b3-8a4196c02d0f', '652b3b20-bb41-5133-8204-ad8bc4710c6a'),
	('dd143094-fb28-5c0e-bbfa-e127ff855be8', '3134980e-432f-4fda-a0b3-8a4196c02d0f', '9b52f399-01de-534d-92a7-a23cb564a7fb'),
	('b3f958f0-1aea-5cad-81d4-b17eaa72f8e5', '3134980e-432f-4fda-a0b3-8a4196c02d0f', '2735c166-8774-540b-9ef3-174fcbb3dd04'),
	('f2554594-1b25-5a23-bf3e-87df6bacf49b', '3134980e-432f-4fda-a0b3-8a4196c02d0f', '6fc916f9-db2d-5e09-87af-ffde64ad8d7a'),
	('a3e54933-1319-54cc-9a99-6bdd5f188c22', '3134980e-432f-4fda-a0b3-8a4196c02d0f', 'c5bbfc3a-20c3-5a9a-8513-283a9962b3a4'),
	('4064bd0c-c2a2-5bf0-8d84-c39a15f1809e', '3134980e-432f-4fda-a0b3-8a4196c02d0f', '837e4cea-6e97-5358-a384-3bf75ecbda74'),
	('e53f7351-d5ed-53e1-a16d-cbca1fd5f477', '3134980e-432f-4fda-a0b3-8a4196c02d0f', 'a1da2da0-6d7a-53dc-9308-31b3bec249f2'),
	('c1ec449d-467d-519b-9d52-8e0795e85145', '3134980e-432f-4fda-a0b3-8a4196c02d0f', '1926ba54-4644-53f4-bd75-292ef80a2d87'),
	('78028a3a-2990-5d98-9416-3d46f4ebc221', '3134980e-432f-4fda-a0b3-8a4196c02d0f', '6f3d8758-3b00-5f82-80c3-1cabf33ab431'),
	('6d9130a4-8821-53b3-adbd-c466fac11d6a', '3134980e-432f-4fda-a0b3-8a4196c02d0f', 'd724ac97-34de-5ca6-90ac-c702bade53a2'),
	('5d10cf5d-4083-5b1f-a1ea-f69983c7a227', '3134980e-432f-4fda-a0b3-8a4196c02d0f', 'c8dd7e66-3e04-5d83-9023-4faeb658d7da'),
	('cf705284-b9eb-53b2-9e52-d5a6d53e1245', '3134980e-432f-4fda-a0b3-8a4196c02d0f', '36475800-eec6-5c46-a14c-8f26dacd7a95'),
	('c0b4de68-d3c0-517e-b49f-96bd39893246', '3134980e-432f-4fda-a0b3-8a4196c02d0f', '03eaa6b3-0853-50a8-bd05-b741d6be59dc'),
	('ee5dd403-d964-55ff-af1f-a2fd9a16770b', '5159c39b-159f-458e-9ea2-e8eb529a728f', '556973ef-300c-5c00-8b91-5e9ad40bf295'),
	('859a1878-3f32-52d4-9867-2677818dd81f', '5159c39b-159f-458e-9ea2-e8eb529a728f', 'd70626f1-6e93-5b01-9b7d-c59ae8d44918'),
	('494122df-846a-5c0a-9b63-e97844715e80', '5159c39b-159f-458e-9ea2-e8eb529a728f', '5d33bf19-5552-5fcf-8207-0fe94d448021'),
	('22c10f31-a261-5750-9ae2-d74e71c835a9', '5159c39b-159f-458e-9ea2-e8eb529a728f', '5b6206fc-356d-58cc-b9d0-441ce4f68191'),
	('60368a13-2ae1-54f0-b4f3-ce9140039771', '5159c39b-159f-458e-9ea2-e8eb529a728f', 'f96d2430-b0cb-5589-94f5-e6665f532bac'),
	('3e682bd4-0a9d-55ca-a3d1-b37e2aeae60b', '5159c39b-159f-458e-9ea2-e8eb529a728f', '59668fd4-7e14-5075-adb7-51221bbe7ddc'),
	('bb1a71ee-2bf6-5c34-9352-e81de1b613c4', '5159c39b-159f-458e-9ea2-e8eb529a728f', '033f999c-bc7a-59eb-aa82-74f88cd756e1'),
	('a01db6b9-25ae-5cdf-a3f3-ee4c02e03acc', '5159c39b-159f-458e-9ea2-e8eb529a728f', '31f16578-1ab4-58df-864a-edcb4a9d2c3e'),
	('be73112f-8b77-5145-9e7d-76eeca2b746a', '5159c39b-159f-458e-9ea2-e8eb529a728f', '248167d5-c361-5cf5-b1e8-51c73b4ce087'),
	('0914022a-f50a-53cd-b5ad-2374d7d3fdd7', '5159c39b-159f-458e-9ea2-e8eb529a728f', '70c60e05-0fa4-5761-b749-1fad6fd5df52'),
	('2a92c717-93d6-597d-87e0-bf4eaacc6509', '5159c39b-159f-458e-9ea2-e8eb529a728f', '677646e5-8e55-5773-92c9-4225ce78f5e6'),
	('22981c82-3570-5cfc-b4f1-dc5792d5d7df', '5159c39b-159f-458e-9ea2-e8eb529a728f', '3077aa5b-b965-52ef-80d9-17e5e74dae9a'),
	('afec47dc-9422-5f7a-9728-4edf07b40237', '5159c39b-159f-458e-9ea2-e8eb529a728f', 'eb7d299b-b603-50c7-a6a3-09b476a520d0'),
	('4678784e-9068-50dc-af22-b735738faff8', '5159c39b-159f-458e-9ea2-e8eb529a728f', 'f71fd8b8-16f9-5533-9b58-1e2678b58941'),
	('2e986258-3a34-5794-a93c-d65c30cb97c7', '5159c39b-159f-458e-9ea2-e8eb529a728f', '957fb7c6-2cdf-5479-b650-73486e36ce1f'),
	('d20b714e-9ce0-502f-90cd-c908b069f738', '5159c39b-159f-458e-9ea2-e8eb529a728f', 'ca4bfd60-989d-5f82-ac12-908ab9a37040'),
	('00d055d2-74db-5bfd-bb02-e736a5d6b346', '5159c39b-159f-458e-9ea2-e8eb529a728f', 'e23221e3-417a-5660-8444-d1323f55de57'),
	('1ed35d51-76a3-57b3-8498-059562dd6fde', '5159c39b-159f-458e-9ea2-e8eb529a728f', '016e00d2-108b-52d3-b190-bc583e2681ee'),
	('3bf84846-ce3e-522e-b45e-295d0f04682e', '5159c39b-159f-458e-9ea2-e8eb529a728f', '0d1418f1-7d0e-571e-b7fb-b7ed33a2f0f0'),
	('2bb3b839-9ece-52c4-be1a-63c46da7d37f', '5159c39b-159f-458e-9ea2-e8eb529a728f', '29605aa1-31d6-55b4-af33-d0196b21779e'),
	('bdaaa131-acc6-54b5-afb1-a2f888506fab', '5159c39b-159f-458e-9ea2-e8eb529a728f', '22e2fe5d-349d-5ed9-a95a-008649004c18'),
	('3094dac6-ad4d-5a6a-a7ba-a06c6a2a0463', '5159c39b-159f-458e-9ea2-e8eb529a728f', '3c9ce749-4e48-55c7-80fe-18c4a13cd164'),
	('0934fd6f-9510-502d-8bc9-3833128ea0ca', '5159c39b-159f-458e-9ea2-e8eb529a728f', '9b52f399-01de-534d-92a7-a23cb564a7fb'),
	('3f5cf265-ad31-56e2-aca9-ae9396f6bdba', '5159c39b-159f-458e-9ea2-e8eb529a728f', '6fc916f9-db2d-5e09-87af-ffde64ad8d7a'),
	('b837c448-f844-5d7b-80d5-d84bc7e74c8c', '5159c39b-159f-458e-9ea2-e8eb529a728f', 'c5bbfc3a-20c3-5a9a-8513-283a9962b3a4'),
	('49f540d4-6e7c-5685-87fd-859bd900730e', '5159c39b-159f-458e-9ea2-e8eb529a728f', '837e4cea-6e97-5358-a384-3bf75ecbda74'),
	('6828e59b-ddc6-5f78-8d9d-59a9b657e360', '5159c39b-159f-458e-9ea2-e8eb529a728f', 'a1da2da0-6d7a-53dc-9308-31b3bec249f2'),
	('a0c19270-8ef1-5ffa-977c-0b0da3b5dbfa', '5159c39b-159f-458e-9ea2-e8eb529a728f', '6f3d8758-3b00-5f82-80c3-1cabf33ab431'),
	('0506655b-4e01-55e8-9e7c-8eb2518fb638', '5159c39b-159f-458e-9ea2-e8eb529a728f', 'd724ac97-34de-5ca6-90ac-c702bade53a2'),
	('3bf006eb-a826-59f9-92b6-74204d691c63', '5159c39b-159f-458e-9ea2-e8eb529a728f', 'c8dd7e66-3e04-5d83-9023-4faeb658d7da'),
	('2bf5e745-c30b-51d1-99d1-0a4cf4908af2', '5159c39b-159f-458e-9ea2-e8eb529a728f', '36475800-eec6-5c46-a14c-8f26dacd7a95'),
	('3f012558-26b3-5fb1-a9fb-1e95c33cabb4', '5159c39b-159f-458e-9ea2-e8eb529a728f', '03eaa6b3-0853-50a8-bd05-b741d6be59dc'),
	('5d1a1c79-f1ca-5311-96b4-4d4f955ba22f', 'aaa2552d-ac40-45a1-be0c-0a4afec8ceda', 'f96d2430-b0cb-5589-94f5-e6665f532bac'),
	('9da513da-f6fb-5f92-8f14-c5be8ce655c8', 'aaa2552d-ac40-45a1-be0c-0a4afec8ceda', 'f6c13d80-3c1f-5a5d-8790-f4bc0aa74c24'),
	('970b8e46-c050-5051-820b-7b5d084cd6e9', 'aaa2552d-ac40-45a1-be0c-0a4afec8ceda', 'e7ee4372-b3d6-53f0-8690-57411e079e8d'),
	('f6bb6674-ff6d-5617-88bd-5727b0aae72f', 'aaa2552d-ac40-45a1-be0c-0a4afec8ceda', 'e878e5c8-e446-503f-96a1-9cc376766685'),
	('6a13c8a1-ab27-5877-84a2-bb388525fdfb', 'aaa2552d-ac40-45a1-be0c-0a4afec8ceda', 'f71fd8b8-16f9-5533-9b58-1e2678b58941'),
	('4b36ee49-4815-57be-a05b-b4101b167c28', 'aaa2552d-ac40-45a1-be0c-0a4afec8ceda', '957fb7c6-2cdf-5479-b650-73486e36ce1f'),
	('d832f4e8-c5ee-5929-aae9-93e435393596', 'aaa2552d-ac40-45a1-be0c-0a4afec8ceda', 'e23221e3-417a-5660-8444-d1323f55de57'),
	('02e18e75-f971-5c50-b175-2421e6681e04', 'aaa2552d-ac40-45a1-be0c-0a4afec8ceda', '22e2fe5d-349d-5ed9-a95a-008649004c18'),
	('de40a9c6-9bc0-5895-8b7b-90a7c37cd58a', 'aaa2552d-ac40-45a1-be0c-0a4afec8ceda', 'a1da2da0-6d7a-53dc-9308-31b3bec249f2'),
	('25f0cbf3-5dbd-459d-87e3-afb60bb19ce9', 'aaa2552d-ac40-45a1-be0c-0a4afec8ceda', '03eaa6b3-0853-50a8-bd05-b741d6be59dc')
GO
