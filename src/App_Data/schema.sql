-- Tables of the back office's pages and login, in SQL that SQL Server and the stand-in both take
CREATE TABLE [dbo].[Users] (
    [UserID] int NOT NULL PRIMARY KEY,
    [UserName] nvarchar(50) NOT NULL,
    [Password] nvarchar(50) NOT NULL,
    [FullName] nvarchar(100) NULL,
    [UserLevel] int NOT NULL
);
-- Permission mask of a user level for a table: 1 add, 4 edit, 8 list, 16 search; level -1 is the administrator's
CREATE TABLE [dbo].[UserLevelPermissions] (
    [UserLevelID] int NOT NULL,
    [TableName] nvarchar(255) NOT NULL,
    [Permission] int NOT NULL,
    PRIMARY KEY ([UserLevelID], [TableName])
);
CREATE TABLE [dbo].[WebsiteInfo] (
    [WebsiteInfoID] int NOT NULL PRIMARY KEY,
    [WebsiteName_AR] nvarchar(500) NULL,
    [WebsiteName_EN] nvarchar(500) NULL,
    [AddressAR] nvarchar(4000) NULL,
    [AddressEN] nvarchar(4000) NULL,
    [Hotline] nvarchar(100) NULL,
    [Mobile] nvarchar(50) NULL,
    [Phone] nvarchar(100) NULL,
    [Logo] nvarchar(255) NULL,
    [Domain] nvarchar(500) NULL,
    [BCC_Emails] nvarchar(1000) NULL,
    [Sender_Email] nvarchar(50) NULL,
    [AboutMailEn] nvarchar(4000) NULL,
    [AboutMailAr] nvarchar(4000) NULL,
    [Map] nvarchar(4000) NULL,
    [FacebookBlugen] nvarchar(4000) NULL,
    [UserID_Add] int NULL,
    [Date_Add] datetime NULL,
    [UserID_Edit] int NULL,
    [Date_Edit] datetime NULL
);
CREATE TABLE [dbo].[Country] (
    [CountryID] int NOT NULL PRIMARY KEY,
    [Name_Unused] nvarchar(100) NOT NULL,
    [IsActiveWebsite] bit NOT NULL,
    [UserID_Active] int NULL,
    [Date_Active] datetime NULL
);
CREATE TABLE [dbo].[Agents] (
    [AgentID] int NOT NULL PRIMARY KEY,
    [CountryID] int NOT NULL
);
CREATE TABLE [dbo].[City] (
    [CityID] int NOT NULL PRIMARY KEY,
    [CountryID] int NOT NULL,
    [Name_Unused] nvarchar(100) NOT NULL
);
CREATE TABLE [dbo].[Company] (
    [CompanyID] int NOT NULL PRIMARY KEY,
    [Name_Unused] nvarchar(200) NOT NULL,
    [CompanyCode] nvarchar(50) NULL,
    [CountryID] int NULL,
    [CityID] int NULL,
    [HotLine] nvarchar(50) NULL,
    [Phone] nvarchar(50) NULL
);
CREATE TABLE [dbo].[CompanyDictionary] (
    [CompanyDictionaryID] int NOT NULL PRIMARY KEY,
    [CompanyID] int NOT NULL
);
