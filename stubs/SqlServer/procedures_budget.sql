-- Stand-in tables and procedures: budgets (engineering catalog) and the budget checks that
-- purchase and contracting documents pass through. A check refuses with a raised error.
CREATE TABLE IF NOT EXISTS WBSBudget (WB_Id INT PRIMARY KEY, ProjNo INT, TaskNo INT, TaskNm NVARCHAR(200), Budget_Amount DECIMAL(18,2), Release_Balance_Budget DECIMAL(18,2), ValidTill_Date DATETIME);
CREATE TABLE IF NOT EXISTS ProjectBudgetConfig (Project_Id INT PRIMARY KEY, Use_BudgetLock INT);
CREATE TABLE IF NOT EXISTS CompanyBudgetConfig (Company_No INT PRIMARY KEY, Use_BudgetLock INT);
CREATE TABLE IF NOT EXISTS BudgetConsumeRecovery (Id INTEGER PRIMARY KEY, WB_Id INT, TaskNo INT, Amount DECIMAL(18,2), Ref_Type INT, Ref_Id INT, Remark NVARCHAR(500), UserName NVARCHAR(100), CompName NVARCHAR(100), Entry_Date DATETIME, Confirmed BIT DEFAULT 0);
CREATE TABLE IF NOT EXISTS Requisition (REQ_Id INT PRIMARY KEY, ProjNo INT, WB_Id INT, Material_Id INT, Qty DECIMAL(18,3));
CREATE TABLE IF NOT EXISTS MaterialBudget (WB_Id INT, Material_Id INT, Budget_Qty DECIMAL(18,3), Consumed_Qty DECIMAL(18,3), PRIMARY KEY (WB_Id, Material_Id));
CREATE TABLE IF NOT EXISTS PurchaseBill (Pur_BillNo INT PRIMARY KEY, ProjNo INT, WB_Id INT, Extra_Amount DECIMAL(18,2), Bill_No NVARCHAR(50), Supplier_Id INT,
    Bill_Date DATETIME, Bill_Type INT, P_Bill_Amt DECIMAL(18,2), BillTax DECIMAL(18,2), P_DrCr DECIMAL(18,2), Others DECIMAL(18,2), Is_Approved INT, Summary_Id INT);
CREATE TABLE IF NOT EXISTS RABill (RA_BillNo INT PRIMARY KEY, ProjNo INT, WB_Id INT, Extra_Amount DECIMAL(18,2));

-- PROCEDURE SP_Web_GetBudgetHeader
-- The budget heads of a project; TaskNo 0 gives all its tasks.
SELECT WB_Id, TaskNo, TaskNm FROM WBSBudget WHERE ProjNo = @ProjNo AND (@TaskNo = 0 OR TaskNo = @TaskNo) ORDER BY WB_Id;

-- PROCEDURE SP_GetWBSBudgetDetails
-- @BudgetHeadIds: budget head ids separated by commas.
SELECT WB_Id, Release_Balance_Budget, ValidTill_Date FROM WBSBudget
WHERE ',' || replace(@BudgetHeadIds, ' ', '') || ',' LIKE '%,' || WB_Id || ',%' ORDER BY WB_Id;

-- PROCEDURE SP_web_ISUse_BudgetLock
SELECT Use_BudgetLock FROM ProjectBudgetConfig WHERE Project_Id = @Project_Id;

-- PROCEDURE SP_web_checkCompanyUseBudgetConfig
SELECT Use_BudgetLock FROM CompanyBudgetConfig WHERE Company_No = @Company_No;

-- PROCEDURE SP_AddBudgetConsumeRecovery
-- Consumes Amount from the head's balance (a negative Amount recovers it) and records the entry.
SELECT 'Budget head ' || @WB_Id || ' not found.' AS RAISERROR WHERE NOT EXISTS (SELECT 1 FROM WBSBudget WHERE WB_Id = @WB_Id);
SELECT 'Budget exceeded: balance of budget head ' || WB_Id || ' is ' || Release_Balance_Budget || '.' AS RAISERROR
FROM WBSBudget WHERE WB_Id = @WB_Id AND @Amount > Release_Balance_Budget;
UPDATE WBSBudget SET Release_Balance_Budget = Release_Balance_Budget - @Amount WHERE WB_Id = @WB_Id;
INSERT INTO BudgetConsumeRecovery (WB_Id, TaskNo, Amount, Ref_Type, Ref_Id, Remark, UserName, CompName, Entry_Date)
VALUES (@WB_Id, @TaskNo, @Amount, @Ref_Type, @Ref_Id, @Remark, @UserName, @CompName, datetime('now', 'localtime'));

-- PROCEDURE SP_PODValidatedForBudget
-- An order line's net amount must fit the balance of the budget heads of its requisitions.
SELECT round(COALESCE(SUM(b.Release_Balance_Budget), 0), 2) AS "@Balance" FROM WBSBudget b
WHERE b.WB_Id IN (SELECT r.WB_Id FROM Requisition r WHERE r.ProjNo = @ProjNo AND ',' || replace(@REQIDs, ' ', '') || ',' LIKE '%,' || r.REQ_Id || ',%');
SELECT 'Order amount ' || @POD_NetAmt || ' exceeds the budget balance ' || printf('%.15g', @Balance) || '.' AS RAISERROR WHERE @POD_NetAmt > @Balance;

-- PROCEDURE SP_Web_ValidateBudgetConsumption
SELECT round(COALESCE(SUM(b.Release_Balance_Budget), 0), 2) AS "@Balance" FROM WBSBudget b
WHERE b.WB_Id IN (SELECT r.WB_Id FROM Requisition r WHERE r.ProjNo = @ProjNo AND ',' || replace(@REQIds, ' ', '') || ',' LIKE '%,' || r.REQ_Id || ',%');
SELECT 'Order amount ' || @POD_NetAmt || ' exceeds the budget balance ' || printf('%.15g', @Balance) || '.' AS RAISERROR WHERE @POD_NetAmt > @Balance;

-- PROCEDURE SP_BudgetConsumed
-- Confirms the consumption entries recorded for document @No of type @Mode.
SELECT 'No budget consumption recorded for document ' || @No || '.' AS RAISERROR
WHERE NOT EXISTS (SELECT 1 FROM BudgetConsumeRecovery WHERE Ref_Type = @Mode AND Ref_Id = @No);
UPDATE BudgetConsumeRecovery SET Confirmed = 1, UserName = @UserName, CompName = @CompName WHERE Ref_Type = @Mode AND Ref_Id = @No;

-- PROCEDURE SP_PurchaseBill_ValidatedForBudget
SELECT 'Purchase bill ' || @Pur_BillNo || ' not found.' AS RAISERROR WHERE NOT EXISTS (SELECT 1 FROM PurchaseBill WHERE Pur_BillNo = @Pur_BillNo AND ProjNo = @ProjNo);
SELECT 'Extra amount of purchase bill ' || p.Pur_BillNo || ' exceeds the budget balance.' AS RAISERROR
FROM PurchaseBill p JOIN WBSBudget b ON b.WB_Id = p.WB_Id WHERE p.Pur_BillNo = @Pur_BillNo AND p.Extra_Amount > b.Release_Balance_Budget;

-- PROCEDURE SP_RABill_ValidatedForBudget
-- The RA bill number comes in @Pur_BillNo.
SELECT 'RA bill ' || @Pur_BillNo || ' not found.' AS RAISERROR WHERE NOT EXISTS (SELECT 1 FROM RABill WHERE RA_BillNo = @Pur_BillNo AND ProjNo = @ProjNo);
SELECT 'Extra amount of RA bill ' || r.RA_BillNo || ' exceeds the budget balance.' AS RAISERROR
FROM RABill r JOIN WBSBudget b ON b.WB_Id = r.WB_Id WHERE r.RA_BillNo = @Pur_BillNo AND r.Extra_Amount > b.Release_Balance_Budget;

-- PROCEDURE SP_WODValidatedForBudget
-- The task number comes in @Pur_BillNo.
SELECT 'No budget for task ' || @Pur_BillNo || '.' AS RAISERROR WHERE NOT EXISTS (SELECT 1 FROM WBSBudget WHERE ProjNo = @ProjNo AND TaskNo = @Pur_BillNo);
SELECT 'Work order amount ' || @WO_Amt || ' exceeds the budget balance ' || Release_Balance_Budget || '.' AS RAISERROR
FROM WBSBudget WHERE ProjNo = @ProjNo AND TaskNo = @Pur_BillNo AND @WO_Amt > Release_Balance_Budget;
SELECT 'The budget of task ' || @Pur_BillNo || ' is valid till ' || date(ValidTill_Date) || '.' AS RAISERROR
FROM WBSBudget WHERE ProjNo = @ProjNo AND TaskNo = @Pur_BillNo AND date(@WO_Date) > date(ValidTill_Date);

-- PROCEDURE SP_RequisitionHeader_ValidateForBudget
SELECT 'Quantity ' || @Qty || ' exceeds the budgeted quantity left ' || printf('%.15g', round(m.Budget_Qty - m.Consumed_Qty, 3)) || '.' AS RAISERROR
FROM MaterialBudget m WHERE m.WB_Id = @Parent_Budget_Id AND m.Material_Id = @Material_Id AND @Qty > round(m.Budget_Qty - m.Consumed_Qty, 3);
SELECT 'Material ' || @Material_Id || ' has no budget under head ' || @Parent_Budget_Id || '.' AS RAISERROR
WHERE NOT EXISTS (SELECT 1 FROM MaterialBudget WHERE WB_Id = @Parent_Budget_Id AND Material_Id = @Material_Id);

-- PROCEDURE SP_GRNWOPO_ValidateForBudget
SELECT 'Budget head ' || @Parent_Budget_Id || ' not found.' AS RAISERROR WHERE NOT EXISTS (SELECT 1 FROM WBSBudget WHERE WB_Id = @Parent_Budget_Id AND ProjNo = @Project_Id);
SELECT 'Amount ' || @Amount || ' exceeds the budget balance ' || Release_Balance_Budget || '.' AS RAISERROR
FROM WBSBudget WHERE WB_Id = @Parent_Budget_Id AND @Amount > Release_Balance_Budget;
