-- Tables and stored procedures of the SQL Server stand-in (SQLite SQL).
-- Every *.sql file in this folder is read at start, in name order. Text before a file's first
-- "-- PROCEDURE <name>" line is run then (CREATE TABLE IF NOT EXISTS ...); each procedure runs
-- from its header to the next one. Procedure and table names match without regard to case, and a
-- caller's Catalog..Name or Catalog.dbo.Name finds Name: all catalogs share this one store.
--
-- How a procedure's SQL runs:
-- * Its statements run in turn, with the caller's parameters bound by name (@Name); a name that
--   the caller did not send is NULL.
-- * A statement with columns is a result set, sent in order; the column's declared type in its
--   table gives the type the client reads (INT -> Int32, BIGINT -> Int64, BIT -> Boolean,
--   DECIMAL(p,s) -> Decimal, DATETIME -> DateTime, UNIQUEIDENTIFIER -> Guid, VARBINARY -> byte[],
--   others -> String). An expression column has no declared type: name it "Name:type" to give one
--   (e.g. COUNT(*) AS "TotalCount:int"); without it, an integer is Int32 and a real is Decimal.
-- * Setting a variable or an output parameter: a SELECT whose columns are all named "@Name" sets
--   those names from its first row (nothing when it has no row), e.g.
--       SELECT last_insert_rowid() AS "@ErrorMessageID";
--   later statements read the new value, and output parameters are sent back with it.
-- * Raising an error: a SELECT whose only column is named RAISERROR raises its text as a SQL
--   Server error (SqlException on the client) when it yields a row, and the procedure stops, e.g.
--       SELECT 'Budget exceeded' AS RAISERROR WHERE @Amount > @Balance;
-- * INSERT, UPDATE and DELETE report their row counts (what ExecuteNonQuery returns).
-- * Decimals are SQLite reals: a value stored in a DECIMAL(p,s) column is rounded to s places
--   (the store adds triggers for that), and an amount a procedure computes and then compares or
--   answers without storing it is rounded so too, e.g. round(SUM(Amount), 2); a message shows it
--   with printf('%.15g', ...), which leaves out a whole number's ".0".
-- * A table-valued parameter @Name is the temporary table Name for the call (it hides a table of
--   that name, so none is named so); its columns take the
--   names of a line "-- TABLE @Name (ColumnA, ColumnB, ...)" in the procedure, in order.

-- This file: the admin tool (AdminTool, H2KAdmin): modules, subscriptions, users and sign-ins,
-- licence activation, error log, document records.
CREATE TABLE IF NOT EXISTS Module (Module_Id INT PRIMARY KEY, Module_Name NVARCHAR(100), Virtual_Directory NVARCHAR(200), Version NVARCHAR(20), Serial_No INT, IsActive BIT DEFAULT 1);
CREATE TABLE IF NOT EXISTS ModuleSubscription (GUID INT, ModuleId INT, SubscriptionDate DATETIME, ValidTill DATETIME, IsActive BIT DEFAULT 1, PRIMARY KEY (GUID, ModuleId));
CREATE TABLE IF NOT EXISTS RoleModule (RoleId INT, ModuleId INT, PRIMARY KEY (RoleId, ModuleId));
CREATE TABLE IF NOT EXISTS UserGroup (GUID INT PRIMARY KEY, Group_Code NVARCHAR(50), Group_Name NVARCHAR(200), LicenseKey NVARCHAR(100), InstallationId NVARCHAR(100));
CREATE TABLE IF NOT EXISTS Users (UserId INT PRIMARY KEY, UserName NVARCHAR(100), Password NVARCHAR(200), RoleId INT, GUID INT, IsActive BIT DEFAULT 1);
CREATE TABLE IF NOT EXISTS LoginLog (LogID INTEGER PRIMARY KEY, UserID NVARCHAR(50), GUID INT, ModuleId INT, LoggedIn BIT, IPAddress NVARCHAR(50), MachineName NVARCHAR(100), Browser NVARCHAR(100), OperatingSystem NVARCHAR(200), Remarks NVARCHAR(500), LoginTime DATETIME, LogoutTime DATETIME);
CREATE TABLE IF NOT EXISTS License_Activation (License_Key NVARCHAR(100) PRIMARY KEY, Activation_Details NVARCHAR(2000), Activation_Date DATETIME);
CREATE TABLE IF NOT EXISTS ErrorMessage (ErrorMessageID INTEGER PRIMARY KEY, ErrorMessageDescription NVARCHAR(4000), ProductName NVARCHAR(100), ProductVersion NVARCHAR(50), ModuleName NVARCHAR(100), ModuleVersion NVARCHAR(50), ErrorHostAddress NVARCHAR(100), ErrorMessageDate DATETIME);
CREATE TABLE IF NOT EXISTS DocumentType (DocType_Id INT, GUID INT, Document_Type NVARCHAR(100), Default_Location NVARCHAR(500), PRIMARY KEY (DocType_Id, GUID));
CREATE TABLE IF NOT EXISTS Documents (Doc_Id INTEGER PRIMARY KEY, DocType_Id INT, Doc_Ref INT, Location NVARCHAR(500), Remark NVARCHAR(500), GUID INT);
CREATE TABLE IF NOT EXISTS Document_Log (Sr_No INTEGER PRIMARY KEY, Entity_Type INT, Entity_Id INT, Remark NVARCHAR(500), Original_File_Name NVARCHAR(500), Uploaded_File_Name NVARCHAR(500), Upload_Date DATETIME, Uploaded_By NVARCHAR(100), Status INT, Document_Type NVARCHAR(100), Comp_Name NVARCHAR(100), GUID INT, Is_Deleted BIT DEFAULT 0, Deleted_By NVARCHAR(100), Deleted_Date DATETIME);
CREATE TABLE IF NOT EXISTS UserLogs (Log_Id INTEGER PRIMARY KEY, User_Name NVARCHAR(100), Comp_Name NVARCHAR(100), Module_Name NVARCHAR(100), AppVer NVARCHAR(50), Login_Time DATETIME, Logout_Time DATETIME);

-- PROCEDURE SP_Web_GetAllModuleList
SELECT Module_Id, Module_Name, Virtual_Directory, Version FROM Module WHERE IsActive = 1 ORDER BY Module_Id;

-- PROCEDURE sp_Web_GetModulevirtualDirectoryName
SELECT Virtual_Directory FROM Module WHERE Module_Id = @ModuleId;

-- PROCEDURE SP_Web_GetSubscribedModules
SELECT m.Module_Id, m.Module_Name, m.Virtual_Directory, s.GUID, m.Version, s.ValidTill
FROM ModuleSubscription s JOIN Module m ON m.Module_Id = s.ModuleId
JOIN RoleModule r ON r.ModuleId = m.Module_Id AND r.RoleId = CAST(@RoleId AS INT)
WHERE s.GUID = @GUID AND s.IsActive = 1 AND m.IsActive = 1 ORDER BY m.Module_Id;

-- PROCEDURE SP_Web_GetSubscribedModulesByUserId
SELECT m.Module_Id, m.Module_Name, m.Virtual_Directory, s.GUID, m.Version, s.ValidTill
FROM Users u JOIN ModuleSubscription s ON s.GUID = u.GUID AND s.IsActive = 1
JOIN RoleModule r ON r.RoleId = u.RoleId AND r.ModuleId = s.ModuleId
JOIN Module m ON m.Module_Id = s.ModuleId AND m.IsActive = 1
WHERE u.UserId = CAST(@UserId AS INT) ORDER BY m.Module_Id;

-- PROCEDURE SP_Web_GetModuleSubscriptionByGUID
SELECT s.GUID, s.ModuleId AS Module_Id, m.Module_Name, s.SubscriptionDate, s.ValidTill, s.IsActive
FROM ModuleSubscription s JOIN Module m ON m.Module_Id = s.ModuleId
WHERE s.GUID = @GUID AND s.ModuleId = CAST(@ModuleID AS INT);

-- PROCEDURE SP_Web_UpdateLogin
-- A sign-in with LogID 0 records a new log row and answers its id; otherwise the row LogID is
-- updated (a sign-out closes it) and LogID is answered.
INSERT INTO LoginLog (UserID, GUID, ModuleId, LoggedIn, IPAddress, MachineName, Browser, OperatingSystem, Remarks, LoginTime)
SELECT @UserID, @GUID, @ModuleId, 1, @IPAddress, @MachineName, @Browser, @OperatingSystem, @Remarks, datetime('now', 'localtime')
WHERE @LoggedIn = 1 AND CAST(@LogID AS INT) = 0;
SELECT last_insert_rowid() AS "@LogID" WHERE @LoggedIn = 1 AND CAST(@LogID AS INT) = 0;
UPDATE LoginLog SET LoggedIn = @LoggedIn, LogoutTime = CASE WHEN @LoggedIn = 1 THEN NULL ELSE datetime('now', 'localtime') END
WHERE LogID = CAST(@LogID AS INT) AND UserID = @UserID;
SELECT CAST(@LogID AS INT) AS "LogID:int";

-- PROCEDURE SP_Web_CheckLoginStatus
SELECT UserID, LogID, LoggedIn, LoginTime, LogoutTime FROM LoginLog WHERE UserID = @UserID ORDER BY LogID DESC LIMIT 1;

-- PROCEDURE SP_Web_GetGroupCode
SELECT GUID, Group_Code, Group_Name FROM UserGroup WHERE Group_Code = @Group_Code;

-- PROCEDURE SP_Web_ValidateLogin
SELECT u.UserId, u.UserName, u.RoleId, u.GUID, g.LicenseKey, g.InstallationId
FROM Users u JOIN UserGroup g ON g.GUID = u.GUID
WHERE u.UserName = @UserName AND u.Password = @Password AND g.Group_Code = @OrgCode AND u.IsActive = 1;

-- PROCEDURE Sp_License_Activation_InsertUpdate
INSERT INTO License_Activation (License_Key, Activation_Details, Activation_Date) VALUES (@License_Key, @Activation_Details, datetime('now', 'localtime'))
ON CONFLICT (License_Key) DO UPDATE SET Activation_Details = excluded.Activation_Details, Activation_Date = excluded.Activation_Date;

-- PROCEDURE SP_Web_GetLicense_Activation
SELECT License_Key, Activation_Details, Activation_Date FROM License_Activation WHERE License_Key = @License_Key;

-- PROCEDURE SP_InsertUpdate_ErrorMessage
UPDATE ErrorMessage SET ErrorMessageDescription = @ErrorMessageDescription, ProductName = @ProductName, ProductVersion = @ProductVersion,
    ModuleName = @ModuleName, ModuleVersion = @ModuleVersion, ErrorHostAddress = @ErrorHostAddress, ErrorMessageDate = @ErrorMessageDate
WHERE ErrorMessageID = @ErrorMessageID;
INSERT INTO ErrorMessage (ErrorMessageDescription, ProductName, ProductVersion, ModuleName, ModuleVersion, ErrorHostAddress, ErrorMessageDate)
SELECT @ErrorMessageDescription, @ProductName, @ProductVersion, @ModuleName, @ModuleVersion, @ErrorHostAddress, @ErrorMessageDate
WHERE COALESCE(@ErrorMessageID, 0) = 0;
SELECT last_insert_rowid() AS "@ErrorMessageID" WHERE COALESCE(@ErrorMessageID, 0) = 0;

-- PROCEDURE SP_GetErrorLog
-- Each filter applies when given: a name or version that is not empty, an id that is not 0,
-- and the days from FromDate to ToDate, both included.
SELECT ErrorMessageID, ErrorMessageDescription, ProductName, ProductVersion, ModuleName, ModuleVersion, ErrorHostAddress, ErrorMessageDate
FROM ErrorMessage
WHERE (COALESCE(@ModuleName, '') = '' OR ModuleName = @ModuleName)
  AND (COALESCE(@ErrorMessageID, 0) = 0 OR ErrorMessageID = @ErrorMessageID)
  AND ErrorMessageDate >= date(@FromDate) AND ErrorMessageDate < date(@ToDate, '+1 day')
  AND (COALESCE(@ModuleVersion, '') = '' OR ModuleVersion = @ModuleVersion)
  AND (COALESCE(@ErrorMessage, '') = '' OR ErrorMessageDescription LIKE '%' || @ErrorMessage || '%')
ORDER BY ErrorMessageID;

-- PROCEDURE SP_GetDocumentPath
SELECT DocType_Id, GUID, Document_Type, Default_Location FROM DocumentType WHERE DocType_Id = @docType_Id AND GUID = @GUID;

-- PROCEDURE SP_Documents_InsertUpdate_And_GetMax_DocId
UPDATE Documents SET DocType_Id = @DocType_Id, Doc_Ref = @Doc_Ref, Location = @Location, Remark = @Remark
WHERE Doc_Id = CAST(@Doc_Id AS INT) AND GUID = @GUID;
SELECT CAST(@Doc_Id AS INT) AS "@New_Doc_Id" WHERE changes() > 0;
INSERT INTO Documents (DocType_Id, Doc_Ref, Location, Remark, GUID)
SELECT @DocType_Id, @Doc_Ref, @Location, @Remark, @GUID WHERE CAST(@Doc_Id AS INT) = 0;
SELECT last_insert_rowid() AS "@New_Doc_Id" WHERE CAST(@Doc_Id AS INT) = 0;

-- PROCEDURE SP_Documents_InsertUpdate
UPDATE Documents SET DocType_Id = @DocType_Id, Doc_Ref = @Doc_Ref, Location = @Location, Remark = @Remark
WHERE Doc_Id = CAST(@Doc_Id AS INT) AND GUID = @GUID;
INSERT INTO Documents (DocType_Id, Doc_Ref, Location, Remark, GUID)
SELECT @DocType_Id, @Doc_Ref, @Location, @Remark, @GUID WHERE CAST(@Doc_Id AS INT) = 0;

-- PROCEDURE Sp_Delete_Document
DELETE FROM Documents WHERE Doc_Id = @Doc_Id AND GUID = @GUID;

-- PROCEDURE SP_GetDocumentDetails
SELECT d.Doc_Id, d.DocType_Id, t.Document_Type, d.Doc_Ref, d.Location, d.Remark
FROM Documents d JOIN DocumentType t ON t.DocType_Id = d.DocType_Id AND t.GUID = d.GUID
WHERE t.Document_Type = @Doc_Type AND d.Doc_Ref = @Doc_Ref AND d.GUID = @GUID ORDER BY d.Doc_Id;

-- PROCEDURE SP_GetPurchaseDocumentDetails
SELECT Doc_Id, DocType_Id, Doc_Ref, Location, Remark FROM Documents
WHERE DocType_Id = @DocType_Id AND Doc_Ref = @Doc_Ref AND GUID = @GUID ORDER BY Doc_Id;

-- PROCEDURE SP_Document_Log_InsertUpdate
UPDATE Document_Log SET Entity_Type = @Entity_Type, Entity_Id = @Entity_Id, Remark = @Remark, Original_File_Name = @Original_File_Name,
    Uploaded_File_Name = @Uploaded_File_Name, Upload_Date = @Upload_Date, Uploaded_By = @Uploaded_By, Status = @Status,
    Document_Type = @Document_Type, Comp_Name = @Comp_Name
WHERE Sr_No = @Sr_No AND GUID = @GUID;
INSERT INTO Document_Log (Entity_Type, Entity_Id, Remark, Original_File_Name, Uploaded_File_Name, Upload_Date, Uploaded_By, Status, Document_Type, Comp_Name, GUID)
SELECT @Entity_Type, @Entity_Id, @Remark, @Original_File_Name, @Uploaded_File_Name, @Upload_Date, @Uploaded_By, @Status, @Document_Type, @Comp_Name, @GUID
WHERE @Sr_No = 0;
SELECT last_insert_rowid() AS "@Sr_No" WHERE @Sr_No = 0;

-- PROCEDURE SP_Web_GetSalesDocumentDetails
SELECT Sr_No, Entity_Type, Entity_Id, Remark, Original_File_Name, Uploaded_File_Name, Upload_Date, Uploaded_By, Status, Document_Type, Comp_Name, GUID
FROM Document_Log WHERE Entity_Type = @Entity_Type AND Entity_Id = @Entity_Id AND Document_Type = @Document_Type AND GUID = @GUID AND Is_Deleted = 0
ORDER BY Sr_No;

-- PROCEDURE SP_Web_GetDocumentDetails
SELECT l.Sr_No, l.Entity_Type, l.Entity_Id, l.Remark, l.Original_File_Name, l.Uploaded_File_Name, l.Upload_Date, l.Uploaded_By, l.Status,
    l.Document_Type, l.Comp_Name, l.GUID, t.Default_Location
FROM Document_Log l LEFT JOIN DocumentType t ON t.DocType_Id = l.Entity_Type AND t.GUID = l.GUID
WHERE l.Entity_Type = @Entity_Type AND l.Entity_Id = @Entity_Id AND l.GUID = @GUID AND l.Is_Deleted = 0 ORDER BY l.Sr_No;

-- PROCEDURE Sp_web_DocumentDelete
UPDATE Document_Log SET Is_Deleted = 1, Deleted_By = @DeletedBy, Deleted_Date = @DeletedDate WHERE Sr_No = @SrNo AND GUID = @GUID AND Is_Deleted = 0;

-- PROCEDURE SP_UserLogs_Insert
INSERT INTO UserLogs (User_Name, Comp_Name, Module_Name, AppVer, Login_Time) VALUES (@User_Name, @Comp_Name, @Module_Name, @AppVer, datetime('now', 'localtime'));

-- PROCEDURE SP_UserLogs_Logout
-- Closes the user's latest open log of that company and module.
UPDATE UserLogs SET Logout_Time = datetime('now', 'localtime')
WHERE Log_Id = (SELECT MAX(Log_Id) FROM UserLogs WHERE User_Name = @User_Name AND Comp_Name = @Comp_Name AND Module_Name = @Module_Name AND Logout_Time IS NULL);
