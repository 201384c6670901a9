-- The guestbook's new database: the tables the converter writes, in plain T-SQL.
-- Positional inserts depend on the column order of FieldText, Searches, Barcode, LabelSetup,
-- LabelLines and VISITINFO. Fields, Settings and Culture hold the rows that are only updated.

CREATE TABLE [Company] (
    [ID] VarChar(50) NOT NULL PRIMARY KEY,
    [Name] VarChar(50) NULL,
    [LogoPath] VarChar(100) NULL,
    [SizeMode] TinyInt NULL,
    [LabelLogoPath] VarChar(100) NULL,
    [ParkingLabelLogoPath] VarChar(100) NULL,
    [EmployeeListPath] VarChar(100) NULL,
    [ListMode] TinyInt NULL,
    [ADLogin] Bit NULL,
    [ADUserName] VarChar(50) NULL,
    [ADPassword] VarChar(50) NULL,
    [ADSchema] Bit NULL,
    [ADSchemaPath] VarChar(150) NULL,
    [ADTimeOut] Bit NULL,
    [ADTimeOutSec] Int NULL,
    [ADCategory] Bit NULL,
    [ADCategoryName] VarChar(50) NULL,
    [MAGInstallationNo] VarChar(8) NULL,
    [MAGCardNo] VarChar(8) NULL,
    [MAGVersionNo] VarChar(4) NULL,
    [MAGSeparator] Char(1) NULL
);

CREATE TABLE [Fields] (
    [StoreIndex] Int NOT NULL PRIMARY KEY,
    [Name] VarChar(50) NULL,
    [FieldType] TinyInt NULL,
    [InUse] Bit NULL,
    [Obligatory] Bit NULL,
    [Administration] Bit NULL,
    [SearchField] Bit NULL,
    [Employee] Bit NULL,
    [DisplayOrder] Int NULL,
    [ListMode] TinyInt NULL,
    [ListText] Text NULL,
    [ListFile] VarChar(512) NULL,
    [ListFileFields] VarChar(50) NULL,
    [ListFileFieldSep] VarChar(1) NULL,
    [ListFileFieldStart] SmallInt NULL
);

CREATE TABLE [Culture] (
    [CultureId] VarChar(6) NOT NULL PRIMARY KEY,
    [Name] VarChar(50) NULL,
    [LastModified] DateTime NULL,
    [UserDefined] Bit NULL,
    [DisplayOrder] Int NULL,
    [InUse] Bit NULL,
    [WelcomeText] VarChar(200) NULL,
    [WelcomeHelpText] VarChar(200) NULL,
    [Text] VarChar(200) NULL,
    [HelpText] VarChar(200) NULL,
    [Message] VarChar(200) NULL,
    [NextButton] VarChar(20) NULL,
    [BackButton] VarChar(20) NULL,
    [SpaceButton] VarChar(20) NULL,
    [DeleteButton] VarChar(20) NULL
);

CREATE TABLE [FieldText] (
    [Culture] VarChar(6) NOT NULL,
    [StoreIndex] Int NOT NULL,
    [Text] VarChar(200) NULL,
    [Default] VarChar(200) NULL,
    [HelpText] VarChar(200) NULL,
    [YesButton] VarChar(20) NULL,
    [NoButton] VarChar(20) NULL,
    PRIMARY KEY ([Culture], [StoreIndex])
);

CREATE TABLE [Searches] (
    [Id] VarChar(50) NOT NULL PRIMARY KEY,
    [Name] VarChar(50) NULL,
    [Options] Text NULL,
    [Command] Text NULL
);

CREATE TABLE [Barcode] (
    [ID] Int IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [SelfCheckIn] TinyInt NULL,
    [SelfCheckOut] TinyInt NULL,
    [SelfPre] TinyInt NULL,
    [AdminCheckin] TinyInt NULL,
    [AdminCheckout] TinyInt NULL,
    [AdminPre] TinyInt NULL
);

CREATE TABLE [LabelSetup] (
    [Type] TinyInt NOT NULL PRIMARY KEY,
    [ImagePath] VarChar(500) NULL,
    [ImageAlign] TinyInt NULL
);

CREATE TABLE [LabelLines] (
    [Type] TinyInt NOT NULL,
    [LineNo] TinyInt NOT NULL,
    [Value] Int NULL,
    [Text] VarChar(100) NULL,
    [Prefix] Bit NULL,
    [FontName] VarChar(50) NULL,
    [FontStyle] TinyInt NULL,
    [FontSize] TinyInt NULL,
    PRIMARY KEY ([Type], [LineNo])
);

CREATE TABLE [Settings] (
    [Id] Int NOT NULL PRIMARY KEY,
    [Recognize] Bit NULL,
    [AutoCheckOut] Bit NULL,
    [AutoCheckOutValue] Int NULL,
    [AutoDelete] Bit NULL,
    [AutoDeleteValue] Int NULL,
    [PrintLabel] Bit NULL,
    [PrintParking] Bit NULL,
    [PrintIfField] Bit NULL,
    [PrintParkingField] VarChar(50) NULL,
    [EvakFilePath] Text NULL,
    [TouchScreen] Bit NULL,
    [SelfServiceImg] Bit NULL,
    [SelfServiceImgPath] Text NULL,
    [SelfServiceImgSize] TinyInt NULL,
    [Groups] Text NULL,
    [SelfServicePassword] Bit NULL,
    [SelfServicePasswordValue] VarChar(50) NULL
);

CREATE TABLE [VISITINFO] (
    [Id] VarChar(50) NOT NULL PRIMARY KEY,
    [Status] TinyInt NULL,
    [RegDate] DateTime NULL,
    [InDate] DateTime NULL,
    [OutDate] DateTime NULL,
    [GroupId] VarChar(50) NULL,
    [Arrangement] VarChar(100) NULL,
    [BarCode] VarChar(50) NULL,
    [MagnetCode] VarChar(50) NULL,
    [CompanyId] VarChar(50) NULL,
    [EmployeeId] VarChar(50) NULL,
    [Value1] Text NULL, [Value2] Text NULL, [Value3] Text NULL, [Value4] Text NULL,
    [Value5] Text NULL, [Value6] Text NULL, [Value7] Text NULL, [Value8] Text NULL,
    [Value9] Text NULL, [Value10] Text NULL, [Value11] Text NULL, [Value12] Text NULL,
    [Value13] Text NULL, [Value14] Text NULL, [Value15] Text NULL, [Value16] Text NULL
);

INSERT INTO [Fields] ([StoreIndex], [DisplayOrder]) VALUES (1, 1);
INSERT INTO [Fields] ([StoreIndex], [DisplayOrder]) VALUES (2, 2);
INSERT INTO [Fields] ([StoreIndex], [DisplayOrder]) VALUES (3, 3);
INSERT INTO [Fields] ([StoreIndex], [DisplayOrder]) VALUES (4, 4);
INSERT INTO [Fields] ([StoreIndex], [DisplayOrder]) VALUES (5, 5);
INSERT INTO [Fields] ([StoreIndex], [DisplayOrder]) VALUES (6, 6);
INSERT INTO [Fields] ([StoreIndex], [DisplayOrder]) VALUES (7, 7);
INSERT INTO [Fields] ([StoreIndex], [DisplayOrder]) VALUES (8, 8);
INSERT INTO [Fields] ([StoreIndex], [DisplayOrder]) VALUES (9, 9);
INSERT INTO [Fields] ([StoreIndex], [DisplayOrder]) VALUES (10, 10);
INSERT INTO [Fields] ([StoreIndex], [DisplayOrder]) VALUES (11, 11);
INSERT INTO [Fields] ([StoreIndex], [DisplayOrder]) VALUES (12, 12);
INSERT INTO [Fields] ([StoreIndex], [DisplayOrder]) VALUES (13, 13);
INSERT INTO [Fields] ([StoreIndex], [DisplayOrder]) VALUES (14, 14);
INSERT INTO [Fields] ([StoreIndex], [DisplayOrder]) VALUES (15, 15);
INSERT INTO [Fields] ([StoreIndex], [DisplayOrder]) VALUES (16, 16);

INSERT INTO [Settings] ([Id]) VALUES (1);

INSERT INTO [Culture] ([CultureId], [Name], [LastModified], [UserDefined], [DisplayOrder], [InUse])
    VALUES ('no', 'Norsk', GETDATE(), 0, 1, 1);
INSERT INTO [Culture] ([CultureId], [Name], [LastModified], [UserDefined], [DisplayOrder], [InUse])
    VALUES ('en', 'English', GETDATE(), 0, 2, 1);
