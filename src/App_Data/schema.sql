-- The database as it stands before the upgrade's first build step: version 7.5, Build 7580,
-- re-encryption done, no maintenance-mode user and no licences.

CREATE TABLE [SystemSettings] (
    [Version] nvarchar(20) NULL,
    [BuildNo] int NULL,
    [Build7580Upgrade] bit NOT NULL,
    [FIPSMode] bit NOT NULL,
    [AuthenticationOption] int NULL,
    [FormsBasedAuthentication] bit NOT NULL,
    [MaintenanceModeUserID] nvarchar(255) NULL,
    [DBLocation] nvarchar(10) NULL
)
GO
INSERT INTO [SystemSettings] ([Version], [BuildNo], [Build7580Upgrade], [FIPSMode], [AuthenticationOption], [FormsBasedAuthentication], [MaintenanceModeUserID], [DBLocation])
VALUES ('7.5', 7580, 1, 0, 0, 0, NULL, '0')
GO
CREATE TABLE [Licenses] (
    [LicenseID] int IDENTITY(1,1) PRIMARY KEY,
    [LicenseType] nvarchar(100) NULL,
    [RegistrationName] nvarchar(255) NULL,
    [NoLicenses] int NULL,
    [SupportExpires] datetime NULL,
    [RegistrationKey] nvarchar(255) NULL
)
GO
CREATE TABLE [PasswordLists] (
    [PasswordListID] int IDENTITY(1,1) PRIMARY KEY,
    [PasswordList] nvarchar(255) NULL,
    [BrowserAutoFill] bit NULL,
    [IsPrivileged] bit NULL
)
GO
CREATE TABLE [Passwords] (
    [PasswordID] int IDENTITY(1,1) PRIMARY KEY,
    [PasswordListID] int NULL,
    [Title] nvarchar(255) NULL
)
GO
CREATE TABLE [Hosts] (
    [HostID] int IDENTITY(1,1) PRIMARY KEY,
    [HostName] nvarchar(255) NULL
)
GO
CREATE TABLE [HostsAudit] (
    [AuditID] int IDENTITY(1,1) PRIMARY KEY,
    [HostID] int NULL,
    [HostName] nvarchar(255) NULL
)
GO
CREATE TABLE [BrowserExtension] (
    [SettingID] int IDENTITY(1,1) PRIMARY KEY,
    [Setting] nvarchar(255) NULL
)
GO
CREATE TABLE [DebugInfo] (
    [DebugID] int IDENTITY(1,1) PRIMARY KEY,
    [LogDate] datetime NULL,
    [Category] nvarchar(100) NULL,
    [Details] nvarchar(max) NULL,
    [Level] nvarchar(20) NULL
)
GO
