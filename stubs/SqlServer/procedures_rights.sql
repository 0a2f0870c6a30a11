-- Stand-in tables and procedures: user rights and menu permissions (H2KAdmin, H2KHR, AdminTool),
-- terms and conditions (Contracting), the WBS tree and libraries, and data-studio tokens.
-- Right types of RoleRights: 1 menu, 2 module, 3 process, 4 page security (Right_Id is the menu,
-- module, process or page; Ref_Id the module a process belongs to).
CREATE TABLE IF NOT EXISTS ProcessMast (ProcessId INT PRIMARY KEY, ProcessNM NVARCHAR(200), Module_Id INT);
CREATE TABLE IF NOT EXISTS Material_Categories (MCat_Id INT PRIMARY KEY, MCat_Name NVARCHAR(200));
CREATE TABLE IF NOT EXISTS Event_config (Event_Id INT PRIMARY KEY, [Event] NVARCHAR(200));
CREATE TABLE IF NOT EXISTS UserCategory (Cat_Id INT, Cat_Name NVARCHAR(100), ModuleName NVARCHAR(100), PRIMARY KEY (Cat_Id, ModuleName));
CREATE TABLE IF NOT EXISTS MenuPermission (Cat_Id INT, Menu_Name NVARCHAR(100), Menu NVARCHAR(200), ModuleName NVARCHAR(100), Permission NVARCHAR(10),
    PRIMARY KEY (Cat_Id, Menu_Name, ModuleName));
CREATE TABLE IF NOT EXISTS Roles (RoleId UNIQUEIDENTIFIER PRIMARY KEY, RoleName NVARCHAR(100));
CREATE TABLE IF NOT EXISTS UsersInRoles (UserId NVARCHAR(50), RoleId UNIQUEIDENTIFIER, PRIMARY KEY (UserId, RoleId));
CREATE TABLE IF NOT EXISTS RoleRights (RoleId UNIQUEIDENTIFIER, Right_Type INT, Right_Id INT, Ref_Id INT, PRIMARY KEY (RoleId, Right_Type, Right_Id));
CREATE TABLE IF NOT EXISTS PageSecurity (PageSecurity_Id INT PRIMARY KEY, PageSecurityName NVARCHAR(100), Control_Name NVARCHAR(100));
CREATE TABLE IF NOT EXISTS Remark_Master (Header_ID INTEGER PRIMARY KEY, Header_Name NVARCHAR(200), Parent_ID INT, Entry_Date DATETIME, Type INT, Status INT, GUID INT,
    UserName NVARCHAR(100), HostName NVARCHAR(100), Sequence INT DEFAULT 0);
CREATE TABLE IF NOT EXISTS Remark_Detail (Detail_ID INTEGER PRIMARY KEY, Header_ID INT, Description NVARCHAR(4000), Type INT, Ref_ID INT, Status INT, GUID INT,
    Tree_Id NVARCHAR(100), UserName NVARCHAR(100), HostName NVARCHAR(100));
CREATE TABLE IF NOT EXISTS Tags (Type INT, Tag_Name NVARCHAR(100), Tag_Value NVARCHAR(200));
CREATE TABLE IF NOT EXISTS Task (TASKNO INT PRIMARY KEY, ProjectId INT, Lib_No INT, TASKNM NVARCHAR(200), Task_Type INT, parent INT, Status INT, Built_Up DECIMAL(18,2),
    TASK_VolOfWork DECIMAL(18,3), Tree_Id NVARCHAR(100), UnitOfWork NVARCHAR(20), RootParent INT, IsBudgetHead INT);
CREATE TABLE IF NOT EXISTS LibraryItem (Lib_ItemNo INT PRIMARY KEY, Lib_No INT, GUID INT, LibraryType INT, Lib_ItemName NVARCHAR(200), Lib_ItemTreeid NVARCHAR(100),
    Lib_ParentNo INT, Lib_ItemType NVARCHAR(50), Lib_ItemUnitNo INT, Lib_ItemUnitName NVARCHAR(20), Lib_Item_ImageUrl NVARCHAR(500));
CREATE TABLE IF NOT EXISTS TaskRequirement (TaskNo INT, Lib_ItemNo INT, Taskfor NVARCHAR(20), PRIMARY KEY (TaskNo, Lib_ItemNo, Taskfor));
CREATE TABLE IF NOT EXISTS TokenTransaction (Token_Trans_Id INT PRIMARY KEY, GUID INT, Trans_Date DATETIME, Token_Type NVARCHAR(50), Tokens INT, Remark NVARCHAR(500));

-- PROCEDURE sp_userrights_InsertUpdate_NEW
UPDATE UserRights SET PCUser_ID = @PCUser_ID, RightType = @RightType, RightId = @RightId, [Right] = @Right, Status = @Status, Remark = @Remark WHERE UserRight_Id = @UserRight_Id;
INSERT INTO UserRights (PCUser_ID, RightType, RightId, [Right], Status, Remark) SELECT @PCUser_ID, @RightType, @RightId, @Right, @Status, @Remark WHERE @UserRight_Id = 0;

-- PROCEDURE sp_web_GetMenuList
SELECT n.Menu_Name, n.Menu_Caption AS Menu FROM Menu n JOIN Module m ON m.Module_Id = n.Module_Id WHERE m.Module_Name = @ModuleName ORDER BY n.Serial_No, n.Menu_Id;

-- PROCEDURE sp_webGetUserCategoryList
SELECT Cat_Id, Cat_Name FROM UserCategory WHERE ModuleName = @ModuleName ORDER BY Cat_Id;

-- PROCEDURE sp_web_GetMenuPermission
SELECT Permission FROM MenuPermission WHERE Menu_Name = @MenuName AND Cat_Id = @catId AND ModuleName = @ModuleName;

-- PROCEDURE sp_Web_SetPermission_InsertUpdate
INSERT INTO MenuPermission (Cat_Id, Menu_Name, Menu, ModuleName, Permission) VALUES (@Cat_Id, @Menu_Name, @Menu, @ModuleName, @Permission)
ON CONFLICT (Cat_Id, Menu_Name, ModuleName) DO UPDATE SET Menu = excluded.Menu, Permission = excluded.Permission;

-- PROCEDURE sp_web_GetMenuRightsFromCategory
SELECT Menu_Name, Menu, Permission FROM MenuPermission WHERE ModuleName = @ModuleName AND Cat_Id = @CatId ORDER BY Menu_Name;

-- PROCEDURE SP_Web_GetMenuSubcription
-- The menus of a module that the licence key's company subscribes to, at one menu level.
SELECT n.Menu_Id, n.Menu_Name, n.Menu_Caption, n.Navigation_URL, n.Serial_No FROM Menu n
JOIN UserGroup g ON g.LicenseKey = @LicenseKey JOIN ModuleSubscription s ON s.GUID = g.GUID AND s.ModuleId = n.Module_Id AND s.IsActive = 1
WHERE n.Module_Id = @ModuleID AND n.Menu_Type = @MenuLevel ORDER BY n.Serial_No;

-- PROCEDURE SP_Web_GetRoleIdForUser
SELECT RoleId, RoleName FROM Roles WHERE RoleName = @RoleName;

-- PROCEDURE SP_Web_GetMenuList_ByRoleId
SELECT n.Menu_Id, n.Menu_Name, n.Menu_Caption, n.Navigation_URL, n.Module_Id FROM Menu n
JOIN RoleRights r ON r.Right_Id = n.Menu_Id AND r.Right_Type = @Right_Type AND lower(r.RoleId) = lower(@RoleId)
WHERE n.Menu_Type = @Menu_Type ORDER BY n.Module_Id, n.Serial_No;

-- PROCEDURE SP_Web_GetMenuListAll_ByRoleId
-- Every menu of the type, with HasRight 1 where the role has the right.
SELECT n.Menu_Id, n.Menu_Name, n.Menu_Caption, n.Module_Id,
    EXISTS (SELECT 1 FROM RoleRights r WHERE r.Right_Id = n.Menu_Id AND r.Right_Type = @Right_Type AND lower(r.RoleId) = lower(@RoleId)) AS "HasRight:int"
FROM Menu n WHERE n.Menu_Type = @Menu_Type ORDER BY n.Module_Id, n.Serial_No;

-- PROCEDURE SP_Web_GetModuleList_ByRoleId
SELECT m.Module_Id, m.Module_Name, m.Virtual_Directory FROM Module m
JOIN RoleRights r ON r.Right_Id = m.Module_Id AND r.Right_Type = @Right_Id AND lower(r.RoleId) = lower(@RoleId) ORDER BY m.Serial_No, m.Module_Id;

-- PROCEDURE SP_Web_GetProcessList_ByRoleId
-- The processes of module @Ref_Id the role has a right on (all of them, or process @Right_Id).
SELECT p.ProcessId, p.ProcessNM FROM ProcessMast p
JOIN RoleRights r ON r.Right_Id = p.ProcessId AND r.Right_Type = @Right_Type AND lower(r.RoleId) = lower(@RoleId)
WHERE p.Module_Id = @Ref_Id AND (@Right_Id = 0 OR p.ProcessId = @Right_Id) ORDER BY p.ProcessNM;

-- PROCEDURE SP_Web_GetMenuListAll_ByUserId
SELECT n.Menu_Id, n.Menu_Name, n.Menu_Caption, n.Module_Id,
    EXISTS (SELECT 1 FROM RoleRights r JOIN UsersInRoles u ON lower(u.RoleId) = lower(r.RoleId) AND u.UserId = @UserId
            WHERE r.Right_Id = n.Menu_Id AND r.Right_Type = @Right_Type) AS "HasRight:int"
FROM Menu n WHERE n.Menu_Type = @Menu_Type ORDER BY n.Module_Id, n.Serial_No;

-- PROCEDURE SP_Web_GetModuleList_ByUserId
SELECT DISTINCT m.Module_Id, m.Module_Name, m.Virtual_Directory FROM Module m
JOIN RoleRights r ON r.Right_Id = m.Module_Id AND r.Right_Type = @Right_Id JOIN UsersInRoles u ON lower(u.RoleId) = lower(r.RoleId) AND u.UserId = @UserId
ORDER BY m.Module_Id;

-- PROCEDURE SP_Web_GetProcessList_ByUserId
SELECT DISTINCT p.ProcessId, p.ProcessNM FROM ProcessMast p
JOIN RoleRights r ON r.Right_Id = p.ProcessId AND r.Right_Type = @Right_Type JOIN UsersInRoles u ON lower(u.RoleId) = lower(r.RoleId) AND u.UserId = @UserId
WHERE p.Module_Id = @Ref_Id AND (@Right_Id = 0 OR p.ProcessId = @Right_Id) ORDER BY p.ProcessNM;

-- PROCEDURE SP_Web_GetPageSecurity_ByUserId
-- The controls of a page the user's roles may use.
SELECT DISTINCT s.PageSecurity_Id, s.PageSecurityName, s.Control_Name FROM PageSecurity s
JOIN RoleRights r ON r.Right_Id = s.PageSecurity_Id AND r.Right_Type = @Right_Type JOIN UsersInRoles u ON lower(u.RoleId) = lower(r.RoleId) AND u.UserId = @UserId
WHERE s.PageSecurityName = @PageSecurityName ORDER BY s.PageSecurity_Id;

-- PROCEDURE SP_Web_GetRemarkMasterDetailsWithParameter
-- The remarks of a document (@Ref_ID) under the heads listed in @Head_Ids ('' for all heads).
SELECT d.Detail_ID AS "idx:int", m.Parent_ID AS MasterID, p.Header_Name AS Remark_Master, m.Header_Name AS Remark, d.Description AS Remark_Details,
    m.Header_ID, m.Header_Name, d.Detail_ID, 1 AS "Used:int", @Head_Ids AS SequenceHeadIDs
FROM Remark_Detail d JOIN Remark_Master m ON m.Header_ID = d.Header_ID LEFT JOIN Remark_Master p ON p.Header_ID = m.Parent_ID
WHERE d.Type = @Type AND d.Ref_ID = @Ref_ID AND d.GUID = @GUID AND d.Status = 1
  AND (COALESCE(@Head_Ids, '') = '' OR ',' || replace(@Head_Ids, ' ', '') || ',' LIKE '%,' || m.Header_ID || ',%')
ORDER BY m.Sequence, m.Header_ID, d.Detail_ID;

-- PROCEDURE SP_Web_GetRemarkMasterDetailsForAll
-- Every head of the type, with Used 1 where the document @Ref_Id has a remark under it.
SELECT m.Header_ID AS "idx:int", m.Parent_ID AS MasterID, p.Header_Name AS Remark_Master, m.Header_Name AS Remark, m.Header_ID, m.Header_Name,
    EXISTS (SELECT 1 FROM Remark_Detail d WHERE d.Header_ID = m.Header_ID AND d.Ref_ID = @Ref_Id AND d.Status = 1) AS "Used:int"
FROM Remark_Master m LEFT JOIN Remark_Master p ON p.Header_ID = m.Parent_ID
WHERE m.Type = @Type AND m.GUID = @GUID AND m.Status = 1 ORDER BY m.Sequence, m.Header_ID;

-- PROCEDURE SP_Remark_Master_InsertUpdate
-- A head (new when @Header_ID is 0); a name already used under the same parent is refused.
SELECT 'The remark head ''' || @Header_Name || ''' already exists.' AS RAISERROR
WHERE EXISTS (SELECT 1 FROM Remark_Master WHERE Header_Name = @Header_Name AND Parent_ID = @Parent_ID AND Type = @Type AND GUID = @GUID AND Header_ID <> @Header_ID);
UPDATE Remark_Master SET Header_Name = @Header_Name, Parent_ID = @Parent_ID, Entry_Date = @date, Type = @Type, Status = @Status, UserName = @UserName, HostName = @HostName
WHERE Header_ID = @Header_ID;
INSERT INTO Remark_Master (Header_Name, Parent_ID, Entry_Date, Type, Status, GUID, UserName, HostName)
SELECT @Header_Name, @Parent_ID, @date, @Type, @Status, @GUID, @UserName, @HostName WHERE @Header_ID = 0;

-- PROCEDURE Sp_Remark_Delete
SELECT 'The remark head is in use.' AS RAISERROR WHERE EXISTS (SELECT 1 FROM Remark_Detail WHERE Header_ID = @Remark_id)
    OR EXISTS (SELECT 1 FROM Remark_Master WHERE Parent_ID = @Remark_id);
DELETE FROM Remark_Master WHERE Header_ID = @Remark_id;

-- PROCEDURE SP_Web_GetTagsList
SELECT Tag_Name, Tag_Value FROM Tags WHERE Type = @Type ORDER BY Tag_Name;

-- PROCEDURE SP_Remark_Master_Sequencing
-- Orders the heads under @Header_Id as listed in @Child_List (ids separated by commas).
UPDATE Remark_Master SET Sequence = instr(',' || replace(@Child_List, ' ', '') || ',', ',' || Header_ID || ',')
WHERE Parent_ID = @Header_Id AND Type = @Type AND GUID = @GUID AND ',' || replace(@Child_List, ' ', '') || ',' LIKE '%,' || Header_ID || ',%';

-- PROCEDURE SP_Web_RemarkDetail_InsertUpdate
-- TABLE @typRD (Header_ID, Detail_ID, Description, Type, Ref_ID, Status, GUID, Tree_Id)
UPDATE Remark_Detail SET Header_ID = t.Header_ID, Description = t.Description, Type = t.Type, Ref_ID = t.Ref_ID, Status = t.Status, Tree_Id = t.Tree_Id,
    UserName = @UserName, HostName = @HostName
FROM temp.typRD t WHERE Remark_Detail.Detail_ID = CAST(t.Detail_ID AS INT) AND CAST(t.Detail_ID AS INT) <> 0;
INSERT INTO Remark_Detail (Header_ID, Description, Type, Ref_ID, Status, GUID, Tree_Id, UserName, HostName)
SELECT Header_ID, Description, Type, Ref_ID, Status, GUID, Tree_Id, @UserName, @HostName FROM temp.typRD WHERE CAST(Detail_ID AS INT) = 0;

-- PROCEDURE SP_Web_RemarkDetail_Delete
-- TABLE @typRD (Header_ID, Detail_ID, Description, Type, Ref_ID, Status, GUID, Tree_Id)
DELETE FROM Remark_Detail WHERE Detail_ID IN (SELECT CAST(Detail_ID AS INT) FROM temp.typRD);

-- PROCEDURE SP_Web_GetTaskListFromTaskTbl
SELECT t.TASKNO, t.TASKNM, t.Task_Type, t.parent, t.Status, t.Built_Up, t.ProjectId, t.TASK_VolOfWork, t.Tree_Id, t.UnitOfWork, t.RootParent, t.Lib_No,
    t.IsBudgetHead, p.Projnm AS ProjNm
FROM Task t LEFT JOIN Project p ON p.Projno = t.ProjectId WHERE t.ProjectId = @projectNo AND t.parent = @parentTaskNo ORDER BY t.Tree_Id;

-- PROCEDURE SP_Web_TaskSearch
-- The task with tree id @Tree_Id and the tasks below it.
SELECT t.TASKNO, t.TASKNM, t.Task_Type, t.parent, t.Status, t.Built_Up, t.ProjectId, t.TASK_VolOfWork, t.Tree_Id, t.UnitOfWork, t.RootParent, t.Lib_No,
    t.IsBudgetHead, p.Projnm AS ProjNm
FROM Task t LEFT JOIN Project p ON p.Projno = t.ProjectId
WHERE t.ProjectId = @projectNo AND (t.Tree_Id = @Tree_Id OR t.Tree_Id LIKE @Tree_Id || '.%') ORDER BY t.Tree_Id;

-- PROCEDURE SP_Web_GetWBSTaskList_Search
SELECT t.TASKNO, t.TASKNM, t.Task_Type, t.parent, t.Status, t.Built_Up, t.ProjectId, t.TASK_VolOfWork, t.Tree_Id, t.UnitOfWork, t.RootParent, t.Lib_No,
    t.IsBudgetHead, p.Projnm AS ProjNm
FROM Task t LEFT JOIN Project p ON p.Projno = t.ProjectId WHERE t.ProjectId = @projectNo AND t.TASKNM LIKE '%' || @Task_Name || '%' ORDER BY t.Tree_Id;

-- PROCEDURE SP_Web_GetAllLibrary_Library_Wise
-- The items of a library under one parent, with Lib_childpresent 1 where items sit below them.
SELECT i.Lib_ItemNo, i.Lib_ItemName, i.Lib_ItemTreeid, EXISTS (SELECT 1 FROM LibraryItem c WHERE c.Lib_ParentNo = i.Lib_ItemNo) AS "Lib_childpresent:int",
    i.Lib_ParentNo, i.Lib_ItemType, i.Lib_ItemUnitNo, i.Lib_ItemUnitName, i.Lib_Item_ImageUrl
FROM LibraryItem i WHERE i.Lib_No = @Lib_No AND i.Lib_ParentNo = @Parent_Id AND i.GUID = @GUID AND i.LibraryType = @LibraryType
  AND i.Lib_ItemName LIKE '%' || @Lib_ItemName || '%' ORDER BY i.Lib_ItemTreeid;

-- PROCEDURE SP_Web_GetRequirementForTaskAndLibrary
SELECT i.Lib_ItemNo, i.Lib_ItemName, i.Lib_ItemTreeid, 0 AS "Lib_childpresent:int", i.Lib_ParentNo, i.Lib_ItemType, i.Lib_ItemUnitNo, i.Lib_ItemUnitName, i.Lib_Item_ImageUrl
FROM TaskRequirement r JOIN LibraryItem i ON i.Lib_ItemNo = r.Lib_ItemNo
WHERE r.TaskNo = @TaskNo AND r.Taskfor = @Taskfor AND i.Lib_No = @Lib_No ORDER BY i.Lib_ItemTreeid;

-- PROCEDURE SP_DS_GetTokenTransactions
-- A company's token transactions, then its balance.
SELECT Token_Trans_Id, Trans_Date, Token_Type, Tokens, Remark FROM TokenTransaction WHERE GUID = @GUID ORDER BY Trans_Date, Token_Trans_Id;
SELECT @GUID AS "GUID:int", COALESCE(SUM(Tokens), 0) AS "Balance:int" FROM TokenTransaction WHERE GUID = @GUID;
