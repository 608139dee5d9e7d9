-- The Directory's tables. Run on every open; each table is created only when missing.
IF OBJECT_ID(N'[dbo].[Contacts]', N'U') IS NULL
CREATE TABLE [dbo].[Contacts] (
    [Reference] INT IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [GUID] NVARCHAR(36) NOT NULL,
    [ExternalReference] NVARCHAR(255) NULL,
    [Category] INT NULL,
    [Name] NVARCHAR(255) NULL,
    [Company] NVARCHAR(255) NULL,
    [JobTitle] NVARCHAR(255) NULL,
    [PhoneNumber1] NVARCHAR(100) NULL,
    [PhoneNumber2] NVARCHAR(100) NULL,
    [MobileNumber] NVARCHAR(100) NULL,
    [FaxNumber] NVARCHAR(100) NULL,
    [PhoneNumberKey] NVARCHAR(400) NULL,
    [Email1] NVARCHAR(255) NULL,
    [Email2] NVARCHAR(255) NULL,
    [Email3] NVARCHAR(255) NULL,
    [Address] NVARCHAR(MAX) NULL,
    [Website1] NVARCHAR(400) NULL,
    [Website2] NVARCHAR(400) NULL,
    [StreamUrl] NVARCHAR(1000) NULL,
    [VoiceSettings] NVARCHAR(MAX) NULL,
    [MixcloudAccount] NVARCHAR(255) NULL,
    [Notes] NVARCHAR(MAX) NULL,
    [LoginName] NVARCHAR(255) NULL,
    [Password] NVARCHAR(100) NULL,
    [BrUserId] INT NULL,
    [BrPassword] NVARCHAR(100) NULL,
    [OTPKey] NVARCHAR(100) NULL,
    [LastPasswordSetDate] DATETIME2 NULL,
    [UseADAccountName] BIT NULL,
    [ADAccountName] NVARCHAR(255) NULL,
    [UseLDAPAuth] BIT NULL,
    [LDAPUsername] NVARCHAR(255) NULL,
    [SecurityGroup] INT NULL,
    [UseSecurityGroupDefaults] BIT NULL,
    [SoftwareAccount] BIT NOT NULL DEFAULT 0,
    [Created] DATETIME2 NULL,
    [LastModified] DATETIME2 NULL,
    [AccessEndDate] DATETIME2 NULL,
    [LastNetworkName] NVARCHAR(255) NULL,
    [PersonalToContact] INT NULL,
    [LoginFlags] INT NOT NULL DEFAULT 0,
    [Status] INT NULL,
    [EditHistory] NVARCHAR(MAX) NULL
)
GO
IF OBJECT_ID(N'[dbo].[ContactCategories]', N'U') IS NULL
CREATE TABLE [dbo].[ContactCategories] (
    [Reference] INT NOT NULL PRIMARY KEY,
    [ParentReference] INT NOT NULL DEFAULT 0,
    [SortKey] INT NOT NULL DEFAULT 0,
    [Description] NVARCHAR(255) NULL
)
GO
IF OBJECT_ID(N'[dbo].[SecurityGroups]', N'U') IS NULL
CREATE TABLE [dbo].[SecurityGroups] (
    [Reference] INT NOT NULL PRIMARY KEY,
    [Guid] UNIQUEIDENTIFIER NULL,
    [ParentReference] INT NOT NULL DEFAULT 0,
    [SortKey] INT NOT NULL DEFAULT 0,
    [Description] NVARCHAR(255) NULL
)
GO
IF OBJECT_ID(N'[dbo].[SecurityGroupPermissions]', N'U') IS NULL
CREATE TABLE [dbo].[SecurityGroupPermissions] (
    [SecurityGroupReference] INT NOT NULL,
    [ApplicationAreaId] INT NOT NULL,
    [PermissionId] INT NOT NULL,
    [Data] NVARCHAR(MAX) NULL,
    PRIMARY KEY ([SecurityGroupReference], [ApplicationAreaId], [PermissionId])
)
GO
IF OBJECT_ID(N'[dbo].[ContactPermissions]', N'U') IS NULL
CREATE TABLE [dbo].[ContactPermissions] (
    [ContactReference] INT NOT NULL,
    [ApplicationAreaId] INT NOT NULL,
    [PermissionId] INT NOT NULL,
    [Data] NVARCHAR(MAX) NULL,
    PRIMARY KEY ([ContactReference], [ApplicationAreaId], [PermissionId])
)
GO
IF OBJECT_ID(N'[dbo].[Permissions]', N'U') IS NULL
CREATE TABLE [dbo].[Permissions] (
    [ContactReference] INT NOT NULL,
    [ApplicationAreaId] INT NOT NULL,
    [PermissionId] INT NOT NULL,
    [Data] NVARCHAR(MAX) NULL
)
GO
IF OBJECT_ID(N'[dbo].[Preferences]', N'U') IS NULL
CREATE TABLE [dbo].[Preferences] (
    [ContactReference] INT NOT NULL,
    [Name] NVARCHAR(255) NOT NULL,
    [Value] NVARCHAR(MAX) NULL,
    PRIMARY KEY ([ContactReference], [Name])
)
GO
IF OBJECT_ID(N'[dbo].[UserSecurityTokens]', N'U') IS NULL
CREATE TABLE [dbo].[UserSecurityTokens] (
    [Reference] INT IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [UserGuid] NVARCHAR(36) NOT NULL,
    [Name] NVARCHAR(255) NULL,
    [Token] NVARCHAR(MAX) NOT NULL,
    [TokenMD5] NVARCHAR(32) NOT NULL,
    [Status] INT NOT NULL DEFAULT 0,
    [IssuedUtc] DATETIME2 NOT NULL,
    [ExpiresUtc] DATETIME2 NOT NULL,
    [Data] NVARCHAR(MAX) NULL
)
GO
IF OBJECT_ID(N'[dbo].[Events]', N'U') IS NULL
CREATE TABLE [dbo].[Events] (
    [Reference] INT IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [ApplicationAreaId] INT NOT NULL,
    [EventId] INT NOT NULL,
    [Notes] NVARCHAR(MAX) NULL,
    [Status] INT NOT NULL DEFAULT 0,
    [ContactReference] INT NULL,
    [LocationName] NVARCHAR(255) NULL,
    [DatabaseStation] NVARCHAR(255) NULL,
    [StationName] NVARCHAR(255) NULL,
    [DateTime1Utc] DATETIME2 NULL,
    [DateTime2Utc] DATETIME2 NULL,
    [WindowsLogin] NVARCHAR(255) NULL,
    [SystemEvent] BIT NOT NULL DEFAULT 0,
    [EventDateTimeUtc] DATETIME2 NOT NULL,
    [ItemReference1] NVARCHAR(255) NULL,
    [ItemReference2] NVARCHAR(255) NULL,
    [TaskId] INT NULL,
    [RunId] INT NULL
)
GO
IF OBJECT_ID(N'[dbo].[RegisteredApplicationAreas]', N'U') IS NULL
CREATE TABLE [dbo].[RegisteredApplicationAreas] (
    [ApplicationAreaId] INT NOT NULL PRIMARY KEY,
    [Description] NVARCHAR(255) NULL,
    [Version] REAL NOT NULL DEFAULT 0
)
GO
IF OBJECT_ID(N'[dbo].[ApplicationEventInfo]', N'U') IS NULL
CREATE TABLE [dbo].[ApplicationEventInfo] (
    [ApplicationAreaId] INT NOT NULL,
    [EventId] INT NOT NULL,
    [Description] NVARCHAR(255) NULL,
    PRIMARY KEY ([ApplicationAreaId], [EventId])
)
GO
IF OBJECT_ID(N'[dbo].[ApplicationPermissionInfo]', N'U') IS NULL
CREATE TABLE [dbo].[ApplicationPermissionInfo] (
    [ApplicationAreaId] INT NOT NULL,
    [PermissionId] INT NOT NULL,
    [Description] NVARCHAR(255) NULL,
    [ValueType] NVARCHAR(100) NULL,
    PRIMARY KEY ([ApplicationAreaId], [PermissionId])
)
GO
IF OBJECT_ID(N'[dbo].[Settings]', N'U') IS NULL
CREATE TABLE [dbo].[Settings] (
    [Name] NVARCHAR(128) NOT NULL PRIMARY KEY,
    [Value] NVARCHAR(MAX) NULL
)
