-- Stand-in tables and procedures: the lookup lists of ZaltaZa.DataService (engineering, purchase
-- and contracting catalogs). Each list matches names that start with the typed text; the ids it
-- takes narrow it.
CREATE TABLE IF NOT EXISTS Project (Projno INT PRIMARY KEY, Projnm NVARCHAR(200), LibNo INT, Company_No INT);
CREATE TABLE IF NOT EXISTS UserRights (UserRight_Id INTEGER PRIMARY KEY, PCUser_ID NVARCHAR(50), RightType INT, RightId INT, [Right] BIT, Status INT, Remark NVARCHAR(200));
CREATE TABLE IF NOT EXISTS Material (Material_Id INT PRIMARY KEY, Material_Name NVARCHAR(200), Lib_No INT, MCat1_Id INT, Unit NVARCHAR(20));
CREATE TABLE IF NOT EXISTS Labour (Labour_No INT PRIMARY KEY, Labour_Name NVARCHAR(200), LibNo INT, CatNo INT);
CREATE TABLE IF NOT EXISTS Equipment (Equip_Id INT PRIMARY KEY, Equip_Name NVARCHAR(200), LibNo INT);
CREATE TABLE IF NOT EXISTS TaskLibrary (Task_Id INT PRIMARY KEY, Task_Name NVARCHAR(200), LibNo INT, TaskType INT);
CREATE TABLE IF NOT EXISTS WBSTask (WBS_Id INT PRIMARY KEY, Task_Name NVARCHAR(200), ProjNo INT, TaskType INT, Parent_Id INT, WBS_Code NVARCHAR(50));
CREATE TABLE IF NOT EXISTS Supplier (Supp_No INT PRIMARY KEY, Supp_Name NVARCHAR(200), State_Id INT, Email NVARCHAR(200), Mobile NVARCHAR(20));
CREATE TABLE IF NOT EXISTS ProjectSupplier (Project_Id INT, Supp_No INT, PRIMARY KEY (Project_Id, Supp_No));
CREATE TABLE IF NOT EXISTS Vehicle (Vehicle_Id INT PRIMARY KEY, VehicleNo NVARCHAR(50));
CREATE TABLE IF NOT EXISTS RateMasterHeader (Rate_Id INT PRIMARY KEY, Library_Id INT, RMName NVARCHAR(200));
CREATE TABLE IF NOT EXISTS Store (Store_Id INT PRIMARY KEY, StoreName NVARCHAR(200), Projno INT);
CREATE TABLE IF NOT EXISTS PurchaseOrder (PO_Id INT PRIMARY KEY, PoNo NVARCHAR(50), ProjNo INT, SuppNo INT, PO_Date DATETIME, ValidTill DATETIME, Status INT,
    Other_Amount DECIMAL(18,2), Tax_Amt DECIMAL(18,2), PO_Amt DECIMAL(18,2), GRN_Amt DECIMAL(18,2), Billed_Amt DECIMAL(18,2), PO_Status NVARCHAR(50));
CREATE TABLE IF NOT EXISTS Contractor (Contractor_Id INT PRIMARY KEY, cont_Name NVARCHAR(200));
CREATE TABLE IF NOT EXISTS WorkOrder (Wo_Id INT PRIMARY KEY, Wo_No NVARCHAR(50), Contractor_Id INT, ProjectId INT);
CREATE TABLE IF NOT EXISTS WorkOrderDetail (Wo_Id INT, LabourNo INT, PRIMARY KEY (Wo_Id, LabourNo));
CREATE TABLE IF NOT EXISTS DeptLabourBill (DeptBill_SrNo NVARCHAR(50) PRIMARY KEY, ProjNo INT, Bill_Date DATETIME);

-- PROCEDURE SP_Web_GetProjectListFromName
-- The projects the user (@UserName) has a right of type 1 on.
SELECT p.Projno, p.Projnm FROM Project p
JOIN UserRights u ON u.RightId = p.Projno AND u.RightType = 1 AND u.[Right] = 1 AND u.PCUser_ID = @UserName
WHERE p.Projnm LIKE @Project_Name || '%' ORDER BY p.Projnm;

-- PROCEDURE SP_Web_GetMaterialListFromName
SELECT Material_Id, Material_Name, Unit FROM Material WHERE Lib_No = @Lib_No AND Material_Name LIKE @Material_Name || '%' ORDER BY Material_Name;

-- PROCEDURE SP_Web_GetMaterialList_Categorywise
SELECT Material_Id, Material_Name, Unit FROM Material
WHERE Lib_No = @Lib_No AND MCat1_Id = @MCat1_Id AND Material_Name LIKE @Material_Name || '%' ORDER BY Material_Name;

-- PROCEDURE Sp_Web_GetLabourList
SELECT Labour_No, Labour_Name FROM Labour WHERE LibNo = @LibNo AND Labour_Name LIKE @labour_Name || '%' ORDER BY Labour_Name;

-- PROCEDURE Sp_Web_GetLabourListFromLabourCategory
SELECT Labour_No, Labour_Name FROM Labour WHERE LibNo = @LibNo AND CatNo = @CatNo AND Labour_Name LIKE @labour_Name || '%' ORDER BY Labour_Name;

-- PROCEDURE Sp_Web_GetAllLabourList
-- The labours of the given library, or of the project's library when none is given.
SELECT l.Labour_No, l.Labour_Name FROM Labour l
WHERE l.LibNo = CASE WHEN @LibNo > 0 THEN @LibNo ELSE (SELECT LibNo FROM Project WHERE Projno = @ProjNo) END
  AND l.Labour_Name LIKE @LabourName || '%' ORDER BY l.Labour_Name;

-- PROCEDURE SP_Web_GetEquipLibrary
SELECT Equip_Id, Equip_Name FROM Equipment WHERE LibNo = @LibNo AND Equip_Name LIKE @Equip_Name || '%' ORDER BY Equip_Name;

-- PROCEDURE SP_Web_GetTaskLibList
SELECT Task_Id, Task_Name FROM TaskLibrary WHERE LibNo = @LibNo AND TaskType = @TaskType AND Task_Name LIKE @Task_Name || '%' ORDER BY Task_Name;

-- PROCEDURE SP_Web_GetWBSTaskList
SELECT WBS_Id, Task_Name FROM WBSTask WHERE ProjNo = @ProjNo AND TaskType = @TaskType AND Task_Name LIKE @Task_Name || '%' ORDER BY Task_Name;

-- PROCEDURE SP_Web_GetSuppliers
SELECT Supp_No, Supp_Name FROM Supplier WHERE Supp_Name LIKE @SuppName || '%' ORDER BY Supp_Name;

-- PROCEDURE SP_Web_GetSupplierListProjectWiseAll
SELECT s.Supp_No, s.Supp_Name FROM Supplier s JOIN ProjectSupplier p ON p.Supp_No = s.Supp_No AND p.Project_Id = @project_Id
WHERE s.Supp_Name LIKE @SuppName || '%' ORDER BY s.Supp_Name;

-- PROCEDURE Sp_Web_GetVehicleList
SELECT Vehicle_Id, VehicleNo FROM Vehicle WHERE VehicleNo LIKE @VehicleNo || '%' ORDER BY VehicleNo;

-- PROCEDURE Sp_Web_GetRateMasterHeader
SELECT Rate_Id, RMName FROM RateMasterHeader WHERE Library_Id = @Library_Id AND RMName LIKE @RMName || '%' ORDER BY RMName;

-- PROCEDURE SP_Web_GetStoreListByName
SELECT Store_Id, StoreName FROM Store WHERE Projno = @Projno AND StoreName LIKE @StoreName || '%' ORDER BY StoreName;

-- PROCEDURE SP_Web_GetAllStoreListByName
SELECT Store_Id, StoreName, Projno FROM Store WHERE StoreName LIKE @StoreName || '%' ORDER BY StoreName;

-- PROCEDURE Sp_Web_GetPurchaseOrderList
-- Expired orders (ValidTill before today) only when @IsExpiredPO; with @IsWithStatus 1, only
-- orders whose Status is 1.
SELECT PO_Id, PoNo, PO_Date, ValidTill, Status FROM PurchaseOrder
WHERE ProjNo = @ProjNo AND SuppNo = @SuppNo AND PoNo LIKE @PoNO || '%'
  AND (@IsExpiredPO = 1 OR ValidTill IS NULL OR ValidTill >= date('now', 'localtime'))
  AND (@IsWithStatus <> 1 OR Status = 1)
ORDER BY PoNo;

-- PROCEDURE SP_Web_GetContractorListFromName
SELECT Contractor_Id, cont_Name FROM Contractor WHERE cont_Name LIKE @cont_Name || '%' ORDER BY cont_Name;

-- PROCEDURE Sp_Web_GetWorkOrderList
SELECT Wo_Id, Wo_No FROM WorkOrder WHERE Contractor_Id = @Contractor_Id AND ProjectId = @ProjectId AND Wo_No LIKE @Wo_No || '%' ORDER BY Wo_No;

-- PROCEDURE Sp_Web_GetWorkOrderListFromWODetail_PageWise
SELECT w.Wo_Id, w.Wo_No FROM WorkOrder w JOIN WorkOrderDetail d ON d.Wo_Id = w.Wo_Id AND d.LabourNo = @LabourNo
WHERE w.Contractor_Id = @Contractor_Id AND w.ProjectId = @ProjectId AND w.Wo_No LIKE @Wo_No || '%' ORDER BY w.Wo_No;

-- PROCEDURE Sp_Web_GetDeptLabourBillNoList
SELECT DeptBill_SrNo, Bill_Date FROM DeptLabourBill WHERE ProjNo = @ProjNo AND DeptBill_SrNo LIKE @DeptBill_SrNo || '%' ORDER BY DeptBill_SrNo;
