-- A little sample data, loaded into a new database only, so that every page can be tried.
-- Sign in as admin with the password travel.
INSERT INTO [dbo].[Users] ([UserName], [Password], [FullName]) VALUES (N'admin', N'travel', N'Site Administrator');

INSERT INTO [dbo].[WebsiteInfo] ([WebsiteName_AR], [WebsiteName_EN], [AddressAR], [AddressEN], [Hotline], [Mobile], [Phone], [Logo], [Domain], [BCC_Emails], [Sender_Email], [AboutMailEn], [AboutMailAr], [Map], [FacebookBlugen], [UserID_Add], [Date_Add], [UserID_Edit], [Date_Edit])
VALUES (N'نظام السفر', N'Travel System', N'القاهرة', N'Cairo, Egypt', N'19000', N'01000000000', N'0220000000', N'logo.png', N'travel.example', N'bcc@travel.example', N'noreply@travel.example', N'about@travel.example', N'about-ar@travel.example', N'30.04,31.23', N'travelsystem', 1, '2026-01-15 09:30:00', 1, '2026-02-01 14:05:00');

INSERT INTO [dbo].[CompanyAwards] ([AwardName]) VALUES (N'Best Agency');
INSERT INTO [dbo].[CompanyAwards] ([AwardName]) VALUES (N'Best Service');
INSERT INTO [dbo].[Languages] ([LanguageName]) VALUES (N'Arabic');
INSERT INTO [dbo].[Languages] ([LanguageName]) VALUES (N'English');
INSERT INTO [dbo].[Company] ([CompanyName]) VALUES (N'Nile Tours');
INSERT INTO [dbo].[Company] ([CompanyName]) VALUES (N'Desert Travel');
INSERT INTO [dbo].[Country] ([CountryName]) VALUES (N'Egypt');
INSERT INTO [dbo].[Country] ([CountryName]) VALUES (N'Jordan');
INSERT INTO [dbo].[City] ([CountryID], [CityName]) VALUES (1, N'Cairo');
INSERT INTO [dbo].[City] ([CountryID], [CityName]) VALUES (2, N'Amman');
INSERT INTO [dbo].[CompanyBranch] ([CompanyID], [CountryID], [CityID], [Name_Unused], [Show], [Sort]) VALUES (1, 1, 1, N'Cairo branch', 1, 1);
INSERT INTO [dbo].[CompanyBranch] ([CompanyID], [CountryID], [CityID], [Name_Unused], [Show], [Sort]) VALUES (2, 2, 2, N'Amman branch', 0, 2);
