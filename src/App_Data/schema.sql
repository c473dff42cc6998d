-- Schema of the database, with the first rows that logging in needs.
-- The administrator (user level -1) may do everything; other levels get their rights from UserLevelPermissions.

CREATE TABLE [dbo].[UserLevels] (
    [UserLevelID] int NOT NULL PRIMARY KEY,
    [UserLevelName] nvarchar(255) NOT NULL
);

CREATE TABLE [dbo].[UserLevelPermissions] (
    [UserLevelID] int NOT NULL,
    [TableName] nvarchar(255) NOT NULL,
    [Permission] int NOT NULL,
    PRIMARY KEY ([UserLevelID], [TableName])
);

CREATE TABLE [dbo].[Users] (
    [UserID] int IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [UserName] nvarchar(50) NOT NULL,
    [Password] nvarchar(50) NOT NULL,
    [FullName] nvarchar(255) NULL,
    [UserLevelID] int NOT NULL,
    [ParentUserID] int NULL
);

CREATE TABLE [dbo].[Country] (
    [CountryID] int IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [Name_Unused] nvarchar(255) NOT NULL,
    [IsActiveWebsite] bit NOT NULL DEFAULT 1
);

CREATE TABLE [dbo].[City] (
    [CityID] int IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [CountryID] int NOT NULL,
    [Name_Unused] nvarchar(255) NOT NULL
);

CREATE TABLE [dbo].[Currency] (
    [CurrencyID] int IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [Name_Unused] nvarchar(255) NOT NULL
);

CREATE TABLE [dbo].[Agents] (
    [AgentID] int IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [AgentName_Unused] nvarchar(500) NOT NULL,
    [CountryID] int NOT NULL,
    [Phone] nvarchar(150) NULL,
    [Fax] nvarchar(150) NULL,
    [Email] nvarchar(50) NULL,
    [WebSite] nvarchar(100) NULL,
    [HotLine] nvarchar(10) NULL,
    [SenderEmail] nvarchar(50) NULL,
    [SenderName] nvarchar(50) NULL,
    [BCC] nvarchar(500) NULL,
    [GoogleMap] nvarchar(max) NULL,
    [Show] bit NOT NULL DEFAULT 1,
    [UserID_Add] int NULL,
    [Date_Add] datetime NULL,
    [UserID_Edit] int NULL,
    [Date_Edit] datetime NULL
);

CREATE TABLE [dbo].[Company] (
    [CompanyID] int IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [Name_Unused] nvarchar(255) NOT NULL,
    [CompanyCode] nvarchar(50) NULL,
    [AgentID] int NULL,
    [CountryID] int NULL,
    [CityID] int NULL,
    [CompanyLogo] nvarchar(255) NULL,
    [WebSite] nvarchar(100) NULL,
    [Email] nvarchar(50) NULL,
    [SenderEmail] nvarchar(50) NULL,
    [SenderName] nvarchar(50) NULL,
    [BCC] nvarchar(500) NULL,
    [HotLine] nvarchar(10) NULL,
    [Phone] nvarchar(150) NULL,
    [Fax] nvarchar(150) NULL,
    [GoogleMap] nvarchar(max) NULL,
    [CreateDate] datetime NULL,
    [Address] nvarchar(500) NULL,
    [BestOffers_OfferActivation] bit NOT NULL DEFAULT 0,
    [UmrahPrice_OfferActivation] bit NOT NULL DEFAULT 0,
    [GoogleAnalytics] nvarchar(max) NULL,
    [BookingConditions] nvarchar(max) NULL,
    [FlightDepartueMinDay] int NULL,
    [BrawserTitle] nvarchar(255) NULL,
    [MetaKeyword] nvarchar(500) NULL,
    [MetaDescription] nvarchar(500) NULL,
    [Photo] nvarchar(255) NULL,
    [Code] nvarchar(50) NULL,
    [Show_The_Travel_System_Website] bit NOT NULL DEFAULT 0,
    [Special_The_Travel_System_Website] bit NOT NULL DEFAULT 0,
    [CurrencyID] int NULL,
    [Views] int NULL,
    [UserID_Add] int NULL,
    [Date_Add] datetime NULL,
    [UserID_Edit] int NULL,
    [Date_Edit] datetime NULL
);

CREATE TABLE [dbo].[CompanyDictionary] (
    [DictionaryID] int IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [CompanyID] int NOT NULL
);

CREATE TABLE [dbo].[Client] (
    [ClientID] int IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [ClientName] nvarchar(255) NOT NULL
);

CREATE TABLE [dbo].[ClientCompany] (
    [ClientCompanyID] int IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [ClientID] int NOT NULL,
    [CompanyID] int NULL,
    [Date_Add] datetime NULL
);

CREATE TABLE [dbo].[Application] (
    [ApplicationID] int IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [ApplicationName] nvarchar(255) NULL,
    [ApplicationName_EN] nvarchar(255) NULL,
    [Show_About] bit NULL,
    [Show_Terms] bit NULL,
    [Show_FAQ] bit NULL,
    [Show_The_Travel_System_Website] bit NULL,
    [ViewsAR] int NULL,
    [ViewsEN] int NULL
);

CREATE TABLE [dbo].[HomeSection] (
    [HomeSectionID] int IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [Position] nvarchar(100) NULL,
    [Title_AR] nvarchar(255) NOT NULL,
    [Title_EN] nvarchar(255) NULL,
    [Photo] nvarchar(255) NULL,
    [Caption_AR] nvarchar(255) NULL,
    [Caption_EN] nvarchar(255) NULL,
    [Description_AR] nvarchar(max) NULL,
    [Description_EN] nvarchar(max) NULL,
    [LinkAR] nvarchar(500) NOT NULL,
    [LinkEN] nvarchar(500) NULL,
    [BootStrapIcon] nvarchar(100) NULL,
    [Sort_AR] int NOT NULL,
    [Sort_EN] int NOT NULL,
    [Show_AR] bit NOT NULL DEFAULT 0,
    [Show_EN] bit NOT NULL DEFAULT 0,
    [Special_AR] bit NOT NULL DEFAULT 0,
    [Special_EN] bit NOT NULL DEFAULT 0
);

CREATE TABLE [dbo].[Language] (
    [LanguageID] int IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [Name] nvarchar(50) NOT NULL
);

CREATE TABLE [dbo].[CompanyBranch] (
    [BranchID] int IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [CompanyID] int NOT NULL,
    [BranchName] nvarchar(255) NOT NULL,
    [Phone] nvarchar(50) NULL,
    [Address] nvarchar(255) NULL
);

CREATE TABLE [dbo].[CompanyBranchContactDictionary] (
    [DictionaryID] int IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [BranchID] int NULL,
    [LanguageID] int NULL,
    [Title] nvarchar(255) NOT NULL,
    [Details] nvarchar(max) NULL,
    [Sort] int NULL,
    [Show] bit NOT NULL DEFAULT 0,
    [UserID_Add] int NULL,
    [Date_Add] datetime NULL,
    [UserID_Edit] int NULL,
    [Date_Edit] datetime NULL
);

INSERT INTO [dbo].[UserLevels] ([UserLevelID], [UserLevelName]) VALUES (-1, N'Administrator');
INSERT INTO [dbo].[UserLevels] ([UserLevelID], [UserLevelName]) VALUES (0, N'Default');
INSERT INTO [dbo].[Users] ([UserName], [Password], [FullName], [UserLevelID], [ParentUserID]) VALUES (N'admin', N'admin', N'Administrator', -1, NULL);
