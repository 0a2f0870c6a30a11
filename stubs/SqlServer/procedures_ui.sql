-- Stand-in tables and procedures: display themes, voice commands and update patches (admin tool).
-- Modules are the table Module of procedures.sql.
CREATE TABLE IF NOT EXISTS Menu (Menu_Id INT PRIMARY KEY, Module_Id INT, Menu_Name NVARCHAR(100), Menu_Caption NVARCHAR(200), Serial_No INT,
    Navigation_URL NVARCHAR(500), Menu_Type INT, ImageUrl NVARCHAR(500));
CREATE TABLE IF NOT EXISTS DisplayTheme (DT_Id INTEGER PRIMARY KEY, Theme_Name NVARCHAR(100), Theme_Color NVARCHAR(50), GUID INT, Created_By NVARCHAR(100), Status INT DEFAULT 1);
CREATE TABLE IF NOT EXISTS Display_Theme_Detail (DTD_Id INTEGER PRIMARY KEY, DT_Id INT, Control_Type_Id INT, Control_Type NVARCHAR(100), Property NVARCHAR(2000));
CREATE TABLE IF NOT EXISTS DisplayThemeUser (DTU_Id INTEGER PRIMARY KEY, DT_Id INT, User_Name NVARCHAR(100), GUID INT);
CREATE TABLE IF NOT EXISTS SpeechCommand (Speech_id BIGINT PRIMARY KEY, Module_id INT, Menu_id INT, Command NVARCHAR(200), User_Name NVARCHAR(100), GUID INT);
CREATE TABLE IF NOT EXISTS PatchRelease (PatchRelease_Id INT PRIMARY KEY, Patch_Version NVARCHAR(20), Patch_Name NVARCHAR(200), Patch_Description NVARCHAR(2000),
    Module_Id INT, Build_Version NVARCHAR(20), Patch_Date DATETIME, File_Path NVARCHAR(500));
CREATE TABLE IF NOT EXISTS PatchApplication (PatchApplication_Id INTEGER PRIMARY KEY, PatchRelease_Id INT, Application_By NVARCHAR(100), Status INT, Remark NVARCHAR(500),
    Application_Date DATETIME);

-- PROCEDURE SP_Web_Display_Theme_InsertUpdate
-- A theme (new when @DT_Id is 0) and its detail rows, which replace the old ones; @DT_Id answers its id.
-- TABLE @DisplayThemeDetail (DTD_Id, DT_Id, Control_Type_Id, Control_Type, Property)
UPDATE DisplayTheme SET Theme_Name = @Theme_Name, Theme_Color = @Theme_Color, Created_By = @Created_By WHERE DT_Id = @DT_Id AND GUID = @GUID;
INSERT INTO DisplayTheme (Theme_Name, Theme_Color, GUID, Created_By) SELECT @Theme_Name, @Theme_Color, @GUID, @Created_By WHERE @DT_Id = 0;
SELECT last_insert_rowid() AS "@DT_Id" WHERE @DT_Id = 0;
DELETE FROM Display_Theme_Detail WHERE DT_Id = @DT_Id;
INSERT INTO Display_Theme_Detail (DT_Id, Control_Type_Id, Control_Type, Property)
SELECT @DT_Id, Control_Type_Id, Control_Type, Property FROM temp.DisplayThemeDetail WHERE EXISTS (SELECT 1 FROM DisplayTheme WHERE DT_Id = @DT_Id);

-- PROCEDURE SP_Web_Display_Theme_User_InsertUpdate
-- The theme a user has chosen: one row a user and GUID, kept when @DTU_Id is 0; @DTU_Id answers its id.
SELECT DTU_Id AS "@DTU_Id" FROM DisplayThemeUser WHERE @DTU_Id = 0 AND User_Name = @User_Name AND GUID = @GUID;
UPDATE DisplayThemeUser SET DT_Id = @DT_Id, User_Name = @User_Name, GUID = @GUID WHERE DTU_Id = @DTU_Id;
INSERT INTO DisplayThemeUser (DT_Id, User_Name, GUID) SELECT @DT_Id, @User_Name, @GUID WHERE @DTU_Id = 0;
SELECT last_insert_rowid() AS "@DTU_Id" WHERE @DTU_Id = 0;

-- PROCEDURE SP_Web_Get_Display_Theme
-- The themes of the GUID (or the one @DT_ID), each with the theme the user has chosen, then their details.
SELECT t.DT_Id, t.Theme_Name, t.Theme_Color, t.Created_By, t.Status,
    COALESCE((SELECT u.DT_Id FROM DisplayThemeUser u WHERE u.User_Name = @User_Name AND u.GUID = @GUID), 0) AS "SelectedThemeId:int"
FROM DisplayTheme t WHERE t.GUID = @GUID AND (@DT_ID = 0 OR t.DT_Id = @DT_ID) ORDER BY t.DT_Id;
SELECT d.DTD_Id, d.DT_Id, d.Control_Type_Id, d.Control_Type, d.Property FROM Display_Theme_Detail d JOIN DisplayTheme t ON t.DT_Id = d.DT_Id
WHERE t.GUID = @GUID AND (@DT_ID = 0 OR t.DT_Id = @DT_ID) ORDER BY d.DT_Id, d.DTD_Id;

-- PROCEDURE SP_Web_Get_Display_Theme_User
-- The details of the theme the user has chosen (by @DTU_ID, or by user name when it is 0), then their count.
SELECT u.DTU_Id, u.DT_Id, u.User_Name, u.GUID, d.Control_Type, d.Property
FROM DisplayThemeUser u JOIN Display_Theme_Detail d ON d.DT_Id = u.DT_Id
WHERE (@DTU_ID = 0 AND u.User_Name = @User_Name) OR u.DTU_Id = @DTU_ID ORDER BY d.DTD_Id;
SELECT COUNT(*) AS "TotalRecordCount:int" FROM DisplayThemeUser u JOIN Display_Theme_Detail d ON d.DT_Id = u.DT_Id
WHERE (@DTU_ID = 0 AND u.User_Name = @User_Name) OR u.DTU_Id = @DTU_ID;

-- PROCEDURE SP_Web_Display_Theme_Delete
DELETE FROM Display_Theme_Detail WHERE DT_Id = (SELECT DT_Id FROM DisplayTheme WHERE DT_Id = @DT_Id AND GUID = @GUID);
DELETE FROM DisplayThemeUser WHERE DT_Id = (SELECT DT_Id FROM DisplayTheme WHERE DT_Id = @DT_Id AND GUID = @GUID);
DELETE FROM DisplayTheme WHERE DT_Id = @DT_Id AND GUID = @GUID;

-- PROCEDURE SP_WEB_GetModuleList
-- The modules the user's company subscribes to and the user's role may use, then their menus.
SELECT m.Module_Id, m.Module_Name, m.Serial_No, m.Virtual_Directory FROM Module m
JOIN ModuleSubscription s ON s.ModuleId = m.Module_Id AND s.GUID = @GUID AND s.IsActive = 1
JOIN RoleModule r ON r.ModuleId = m.Module_Id JOIN Users u ON u.RoleId = r.RoleId AND u.UserName = @User_Name AND u.GUID = @GUID
WHERE m.IsActive = 1 ORDER BY m.Serial_No, m.Module_Id;
SELECT n.Menu_Id, n.Menu_Name, n.Menu_Caption, n.Serial_No, n.Module_Id, n.Navigation_URL, n.Menu_Type, n.ImageUrl FROM Menu n
JOIN Module m ON m.Module_Id = n.Module_Id AND m.IsActive = 1 JOIN ModuleSubscription s ON s.ModuleId = n.Module_Id AND s.GUID = @GUID AND s.IsActive = 1
JOIN RoleModule r ON r.ModuleId = n.Module_Id JOIN Users u ON u.RoleId = r.RoleId AND u.UserName = @User_Name AND u.GUID = @GUID
ORDER BY n.Module_Id, n.Serial_No;

-- PROCEDURE SP_WEB_ViewSpeechCommandList
-- The user's voice commands, of one module or of all when @Module_id is 0, then their count.
SELECT Speech_id, Module_id, Menu_id, Command, User_Name, GUID FROM SpeechCommand
WHERE User_Name = @User_Name AND GUID = @GUID AND (@Module_id = 0 OR Module_id = @Module_id) ORDER BY Speech_id;
SELECT COUNT(*) AS "TotalRecordCount:int" FROM SpeechCommand WHERE User_Name = @User_Name AND GUID = @GUID AND (@Module_id = 0 OR Module_id = @Module_id);

-- PROCEDURE SP_WEB_AddEditSpeechCommand
-- A new command when @Speech_id is 0, else an edit of the user's command; @Speech_id answers its id.
SELECT 'The command ''' || @Command || ''' is already in use.' AS RAISERROR
WHERE EXISTS (SELECT 1 FROM SpeechCommand WHERE lower(Command) = lower(@Command) AND User_Name = @User_Name AND GUID = @GUID AND Speech_id <> @Speech_id);
UPDATE SpeechCommand SET Module_id = @Module_id, Menu_id = @Menu_id, Command = @Command WHERE Speech_id = @Speech_id AND User_Name = @User_Name AND GUID = @GUID;
INSERT INTO SpeechCommand (Speech_id, Module_id, Menu_id, Command, User_Name, GUID)
SELECT COALESCE(MAX(Speech_id), 0) + 1, @Module_id, @Menu_id, @Command, @User_Name, @GUID FROM SpeechCommand WHERE @Speech_id = 0 HAVING @Speech_id = 0;
SELECT MAX(Speech_id) AS "@Speech_id" FROM SpeechCommand WHERE @Speech_id = 0 HAVING @Speech_id = 0;

-- PROCEDURE SP_WEB_DeleteSpeechCommand
-- @Speech_ids: the ids of the user's commands to delete, separated by commas.
DELETE FROM SpeechCommand WHERE User_Name = @User_Name AND GUID = @GUID AND ',' || replace(@Speech_ids, ' ', '') || ',' LIKE '%,' || Speech_id || ',%';

-- PROCEDURE SP_WEB_FetchSpeechCommand
-- The command and the menu address of the user's spoken command.
SELECT c.Speech_id, n.Navigation_URL AS MenuURL FROM SpeechCommand c JOIN Menu n ON n.Menu_Id = c.Menu_id
WHERE lower(trim(c.Command)) = lower(trim(@Command)) AND c.User_Name = @User_Name AND c.GUID = @GUID;

-- PROCEDURE SP_Web_GetPatchReleaseDetails
-- The releases of the active modules the GUID has an active subscription to (or of @Module_Id), searched by name, version
-- or description, a page of them (@PageIndex from 0), then their count. Status is the latest
-- application of the release (0 when none).
DROP TABLE IF EXISTS temp.Releases;
CREATE TEMP TABLE Releases AS SELECT p.PatchRelease_Id FROM PatchRelease p JOIN ModuleSubscription s ON s.ModuleId = p.Module_Id AND s.GUID = @GUID AND s.IsActive = 1
JOIN Module m ON m.Module_Id = p.Module_Id AND m.IsActive = 1
WHERE (@Module_Id = 0 OR p.Module_Id = @Module_Id)
  AND (@Search_Criteria = '' OR p.Patch_Name LIKE '%' || @Search_Criteria || '%' OR p.Patch_Version LIKE '%' || @Search_Criteria || '%' OR p.Patch_Description LIKE '%' || @Search_Criteria || '%');
SELECT p.Patch_Version, p.Patch_Name, p.Patch_Description, p.Module_Id, m.Module_Name, p.Build_Version,
    COALESCE((SELECT a.Status FROM PatchApplication a WHERE a.PatchRelease_Id = p.PatchRelease_Id ORDER BY a.PatchApplication_Id DESC LIMIT 1), 0) AS "Status:int",
    strftime('%d/%m/%Y', p.Patch_Date) AS Patch_Date_String, p.File_Path, p.PatchRelease_Id, m.Virtual_Directory
FROM PatchRelease p JOIN temp.Releases r ON r.PatchRelease_Id = p.PatchRelease_Id LEFT JOIN Module m ON m.Module_Id = p.Module_Id
ORDER BY p.Patch_Date DESC, p.PatchRelease_Id DESC LIMIT CASE WHEN @PageSize > 0 THEN @PageSize ELSE -1 END OFFSET @PageIndex * @PageSize;
SELECT COUNT(*) AS "TotalRecordCount:int" FROM temp.Releases;

-- PROCEDURE SP_Web_Patch_Application_InsertUpdate
-- Records an application of a known release.
INSERT INTO PatchApplication (PatchRelease_Id, Application_By, Status, Remark, Application_Date)
SELECT @Release_Id, @Application_By, @Status, @Remark, datetime('now', 'localtime') WHERE EXISTS (SELECT 1 FROM PatchRelease WHERE PatchRelease_Id = @Release_Id);
