-- Tables of the travel system's administration pages (T-SQL, as for SQL Server).
-- A new database is created from this file.
CREATE TABLE [dbo].[Users] (
    [UserID] int IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [UserName] nvarchar(100) NOT NULL,
    [Password] nvarchar(100) NOT NULL,
    [FullName] nvarchar(200) NULL
);

CREATE TABLE [dbo].[WebsiteInfo] (
    [WebsiteInfoID] int IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [WebsiteName_AR] nvarchar(500) NULL,
    [WebsiteName_EN] nvarchar(500) NULL,
    [AddressAR] nvarchar(1000) NULL,
    [AddressEN] nvarchar(1000) NULL,
    [Hotline] nvarchar(100) NULL,
    [Mobile] nvarchar(100) NULL,
    [Phone] nvarchar(100) NULL,
    [Logo] nvarchar(500) NULL,
    [Domain] nvarchar(500) NULL,
    [BCC_Emails] nvarchar(1000) NULL,
    [Sender_Email] nvarchar(500) NULL,
    [AboutMailEn] nvarchar(500) NULL,
    [AboutMailAr] nvarchar(500) NULL,
    [Map] nvarchar(max) NULL,
    [FacebookBlugen] nvarchar(max) NULL,
    [UserID_Add] int NULL,
    [Date_Add] datetime NULL,
    [UserID_Edit] int NULL,
    [Date_Edit] datetime NULL
);

CREATE TABLE [dbo].[Application] (
    [ApplicationID] int IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [ApplicationName] nvarchar(500) NOT NULL,
    [ApplicationName_EN] nvarchar(500) NULL,
    [Description] nvarchar(max) NOT NULL,
    [Description_EN] nvarchar(max) NULL,
    [Logo] nvarchar(500) NOT NULL,
    [Show_About] bit NULL,
    [Show_Terms] bit NULL,
    [Show_FAQ] bit NULL,
    [Show_The_Travel_System_Website] bit NULL,
    [URLTitleAR] nvarchar(500) NOT NULL,
    [URLTitleEN] nvarchar(500) NULL,
    [BrowserTitleAR] nvarchar(600) NOT NULL,
    [BrowserTitleEN] nvarchar(600) NULL,
    [MetaKeywordAR] nvarchar(1000) NOT NULL,
    [MetaKeywordEN] nvarchar(1000) NULL,
    [MetaDescriptionAR] nvarchar(max) NOT NULL,
    [MetaDescriptionEN] nvarchar(max) NULL,
    [ViewsAR] int NULL,
    [ViewsEN] int NULL,
    [UserID_Add] int NULL,
    [Date_Add] datetime NULL,
    [UserID_Edit] int NULL,
    [Date_Edit] datetime NULL
);

CREATE TABLE [dbo].[ApplicationDetails] (
    [ApplicationDetailsID] int IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [ApplicationID] int NOT NULL,
    [Title] nvarchar(500) NOT NULL
);

CREATE TABLE [dbo].[ApplicationPhoto] (
    [ApplicationPhotoID] int IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [ApplicationID] int NOT NULL,
    [Photo] nvarchar(500) NOT NULL
);

CREATE TABLE [dbo].[CompanyAwards] (
    [AwardsID] int IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [AwardName] nvarchar(200) NOT NULL
);

CREATE TABLE [dbo].[Languages] (
    [LanguageID] int IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [LanguageName] nvarchar(100) NOT NULL
);

CREATE TABLE [dbo].[CompanyAwardsDictionary] (
    [CompanyAwardsDictionaryID] int IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [AwardsID] int NULL,
    [LanguageID] int NOT NULL,
    [Title] nvarchar(500) NOT NULL
);

CREATE TABLE [dbo].[Company] (
    [CompanyID] int IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [CompanyName] nvarchar(200) NOT NULL
);

CREATE TABLE [dbo].[Country] (
    [CountryID] int IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [CountryName] nvarchar(200) NOT NULL
);

CREATE TABLE [dbo].[City] (
    [CityID] int IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [CountryID] int NULL,
    [CityName] nvarchar(200) NOT NULL
);

CREATE TABLE [dbo].[CompanyBranch] (
    [CompanyBranchID] int IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [CompanyID] int NULL,
    [CountryID] int NULL,
    [CityID] int NULL,
    [Name_Unused] nvarchar(500) NULL,
    [Show] bit NULL,
    [Sort] int NULL
);
