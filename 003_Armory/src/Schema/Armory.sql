-- Schema of the Armory main database (SQL Server). The statements up to DeletedMobily are also
-- the CreateTable* scripts of "My Project/Resources.resx" that DBManager.CreateSQLCEDatabase runs
-- to build the mobile SQL Server Compact file; AssetInspectionLog is only in the main database.
-- Change both together: each CreateTable<Name> resource is its statement here without the ';', except that
-- there RowTransferred defaults to 0, so rows made while working disconnected wait for transfer.
-- Dates are datetime, flags written as 'True'/'False' are bit, flags written as 0/1 are tinyint.
-- RowTransferred is the last column of every table in DBTables (DBManager's sync relies on it).
CREATE TABLE AssetQualXRef (_ID int IDENTITY(1,1) PRIMARY KEY, AssetID int NOT NULL, QualID int NOT NULL, RowTransferred tinyint NULL);
CREATE TABLE Assets (_ID int IDENTITY(1,1) PRIMARY KEY, AssetType nvarchar(50) NOT NULL, TagID nvarchar(16) NOT NULL, SerialNumber nvarchar(50) NULL, Disposition nvarchar(50) NULL, LastUser nvarchar(50) NULL, DateIn datetime NULL, DateOut datetime NULL, CurrentUser nvarchar(50) NULL, InspectionDate1 datetime NULL, InspectionDate2 datetime NULL, InspectionDate3 datetime NULL, Misc nvarchar(100) NULL, CheckedOutFor nvarchar(50) NULL, CurrentUserID int NULL, Shift nvarchar(50) NULL, CheckedOutLocation nvarchar(50) NULL, AuthorizedBy nvarchar(100) NULL, OutOfService tinyint NOT NULL DEFAULT 0, InServiceDate datetime NULL, Make nvarchar(50) NULL, Model nvarchar(50) NULL, RowTransferred tinyint NULL);
CREATE TABLE AssetTypes (_ID int IDENTITY(1,1) PRIMARY KEY, AssetCode nvarchar(10) NULL, AssetDescription nvarchar(50) NOT NULL, UseDates tinyint NOT NULL DEFAULT 0, RowTransferred tinyint NULL);
CREATE TABLE EmployeeQualXRef (_ID int IDENTITY(1,1) PRIMARY KEY, EmployeeID int NOT NULL, QualID int NOT NULL, DateQualified datetime NULL, ExpirationDate datetime NULL, SerialNumber nvarchar(50) NULL, RowTransferred tinyint NULL);
CREATE TABLE Employees (_ID int IDENTITY(1,1) PRIMARY KEY, LastName nvarchar(50) NULL, FirstName nvarchar(50) NULL, TagID nvarchar(16) NULL, EmployeeID nvarchar(50) NULL, HandGunSerialNumber nvarchar(50) NULL, Shift nvarchar(50) NULL, FireArmsInstructor bit NOT NULL DEFAULT 0, Supervisor bit NOT NULL DEFAULT 0, RowTransferred tinyint NULL);
CREATE TABLE InventoryDetail (_ID int IDENTITY(1,1) PRIMARY KEY, InventoryID nvarchar(50) NOT NULL, TagID nvarchar(16) NULL, RowTransferred tinyint NULL);
CREATE TABLE InventoryMaster (_ID int IDENTITY(1,1) PRIMARY KEY, InventoryID nvarchar(50) NOT NULL, InventoryDate datetime NULL, InventoriedBy nvarchar(50) NULL, Location nvarchar(100) NULL, RowTransferred tinyint NULL);
CREATE TABLE Locations (_ID int IDENTITY(1,1) PRIMARY KEY, LocationName nvarchar(50) NOT NULL, RowTransferred tinyint NULL);
CREATE TABLE Qualifications (QualID int IDENTITY(1,1) PRIMARY KEY, QualDescription nvarchar(100) NOT NULL, QualLevel nvarchar(50) NULL, RowTransferred tinyint NULL);
CREATE TABLE TagAssociation (_ID int IDENTITY(1,1) PRIMARY KEY, TagID nvarchar(16) NULL, ItemTable nvarchar(50) NULL, ItemID int NULL, RowTransferred tinyint NULL);
CREATE TABLE UserAccessLog (_ID int IDENTITY(1,1) PRIMARY KEY, UserID nvarchar(50) NULL, TimeStamp datetime NULL, Action nvarchar(255) NULL, RowTransferred tinyint NULL);
CREATE TABLE Users (_ID int IDENTITY(1,1) PRIMARY KEY, UserID nvarchar(50) NOT NULL, Password nvarchar(50) NULL, FirstName nvarchar(50) NULL, LastName nvarchar(50) NULL, IsAdmin bit NOT NULL DEFAULT 0, SecurityLevel int NULL, PasswordExpires datetime NULL, Locked bit NOT NULL DEFAULT 0, RowTransferred tinyint NULL);
CREATE TABLE ActionLog (_ID int IDENTITY(1,1) PRIMARY KEY, TimeStamp datetime NULL, UserID nvarchar(50) NULL, AssetID nvarchar(50) NULL, Action nvarchar(255) NULL, RowTransferred tinyint NULL);
CREATE TABLE DeletedMobily (_ID int IDENTITY(1,1) PRIMARY KEY, ItemTable nvarchar(50) NULL, ItemID nvarchar(50) NULL, TimeStamp datetime NULL);
CREATE TABLE AssetInspectionLog (_ID int IDENTITY(1,1) PRIMARY KEY, TagID nvarchar(16) NULL, SerialNumber nvarchar(50) NULL, InspectionType nvarchar(20) NULL, InspectionDate datetime NULL, InspectedByID int NULL, TimeStamp datetime NULL);
