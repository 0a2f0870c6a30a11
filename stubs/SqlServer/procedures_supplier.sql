-- Stand-in tables and procedures: the supplier portal (purchase catalog). Browses are paged:
-- @PageIndex counts from 0 (as SqlHelper.FilterDataPageWise does) and a @PageSize of 0 gives all
-- rows; the last result set is the total row count. Dates are shown as dd/MM/yyyy.
CREATE TABLE IF NOT EXISTS PODetail (PODetail_Id INT PRIMARY KEY, PO_Id INT, Material_No INT, qty DECIMAL(18,3), RecQty DECIMAL(18,3), Unit_Name NVARCHAR(20),
    Po_Rate DECIMAL(18,2), Discount DECIMAL(18,2), Basic_Rate DECIMAL(18,2), T1_Amt DECIMAL(18,2));
CREATE TABLE IF NOT EXISTS Enquiry (Enquiry_Id INT PRIMARY KEY, Enquiry_No NVARCHAR(50), ProjNo INT, GUID INT, Enquiry_Date DATETIME, Due_Date DATETIME,
    Expiry_Date DATETIME, Float_Date DATETIME, Float_Status NVARCHAR(50));
CREATE TABLE IF NOT EXISTS EnquirySupplier (Enquiry_Id INT, Supp_No INT, PRIMARY KEY (Enquiry_Id, Supp_No));
CREATE TABLE IF NOT EXISTS EnquiryDetail (Enquiry_Id INT, Material_No INT, Qty DECIMAL(18,3), Brand NVARCHAR(100), Specifications NVARCHAR(500), Unit_Name NVARCHAR(20));
CREATE TABLE IF NOT EXISTS GRN (GRN_SrNo INT PRIMARY KEY, GRN_No INT, GRN_Date DATETIME, ProjNo INT, Material_No INT, PODetail_id INT, PO_SrNo INT, WO_No INT,
    Good_Qty DECIMAL(18,3), Chall_No NVARCHAR(50), SuppOrStoreNo INT, GRN_Status INT, GRN_Type INT, Store_Name NVARCHAR(100), Brand_Name NVARCHAR(100),
    Retained_Qty DECIMAL(18,3), Rejected_Qty DECIMAL(18,3), Rate DECIMAL(18,2), GRN_Amount DECIMAL(18,2), Unit_Name NVARCHAR(20), Challan_Date DATETIME,
    Challan_Qty DECIMAL(18,3), Vehicle_No NVARCHAR(50), Invoice_No NVARCHAR(50), GateReg_No NVARCHAR(50), GateReg_Date DATETIME, Remark NVARCHAR(500),
    Bill_Id INT, TaxScheme NVARCHAR(100));
CREATE TABLE IF NOT EXISTS UnitMaster (Unit_No INT PRIMARY KEY, Unit_Name NVARCHAR(50), GUID INT);
CREATE TABLE IF NOT EXISTS BrandMaster (Brand_Id INT PRIMARY KEY, Brand NVARCHAR(100), GUID INT);
CREATE TABLE IF NOT EXISTS TaxScheme (Tax_Scheme_Id INT PRIMARY KEY, Tax_Scheme_Name NVARCHAR(100), GUID INT);
CREATE TABLE IF NOT EXISTS CurrencyMaster (Currency_ID INT PRIMARY KEY, Currency_Code NVARCHAR(10));
CREATE TABLE IF NOT EXISTS State (State_Id INT PRIMARY KEY, State NVARCHAR(100));
CREATE TABLE IF NOT EXISTS StateRegistration (Ref_Type INT, Ref_Id INT, State_Id INT, Reg_No NVARCHAR(50), PRIMARY KEY (Ref_Type, Ref_Id, State_Id));
CREATE TABLE IF NOT EXISTS Quotation (Quote_Id INTEGER PRIMARY KEY, Supplier_Id INT, Quote_No NVARCHAR(50), Quote_Date DATETIME, Valid_Till DATETIME, Enquiry_id INT,
    Loading NVARCHAR(200), Transportation NVARCHAR(200), Warranty NVARCHAR(200));
CREATE TABLE IF NOT EXISTS QuotationDetail (Quote_Id INT, Line_No INT, Material_Id INT, Qty DECIMAL(18,3), Specifications NVARCHAR(500), Brand_Id INT, Unit_Id INT,
    Conv_Fact DECIMAL(18,4), Credit_Days INT, Rate DECIMAL(18,2), Discount DECIMAL(18,2), Tax_Scheme_Id INT, Amount DECIMAL(18,2), Total_Tax DECIMAL(18,2),
    Net_Amount DECIMAL(18,2), Remark NVARCHAR(500), HSN_Code NVARCHAR(20));

-- PROCEDURE SP_Web_GetPOBrowse_SupPortal
-- The supplier's orders dated in the range: headers of the page, their lines, the count.
DROP TABLE IF EXISTS temp.PoPage;
CREATE TEMP TABLE PoPage AS SELECT PO_Id FROM PurchaseOrder
WHERE SuppNo = @SupPortal_SupId AND date(PO_Date) BETWEEN date(@Po_DateFrom) AND date(@Po_DateTo)
ORDER BY PO_Date, PO_Id LIMIT CASE WHEN @PageSize > 0 THEN @PageSize ELSE -1 END OFFSET @PageIndex * @PageSize;
SELECT o.PoNo AS PO_SrNo, p.Projnm, strftime('%d/%m/%Y', o.PO_Date) AS PO_Date_String, strftime('%d/%m/%Y', o.ValidTill) AS ValidTill_Date_String,
    o.Other_Amount, o.Tax_Amt, o.PO_Amt, o.GRN_Amt, o.Billed_Amt, o.PO_Status
FROM PurchaseOrder o JOIN PoPage g ON g.PO_Id = o.PO_Id LEFT JOIN Project p ON p.Projno = o.ProjNo ORDER BY o.PO_Date, o.PO_Id;
SELECT o.PoNo AS PO_SrNo, d.PODetail_Id, strftime('%d/%m/%Y', o.PO_Date) AS PO_Date_String, strftime('%d/%m/%Y', o.ValidTill) AS ValidTill_Date_String,
    p.Projnm, m.Material_Name, d.qty, d.RecQty, d.Unit_Name, d.Po_Rate, d.Discount, d.Basic_Rate, d.T1_Amt, d.Material_No
FROM PODetail d JOIN PoPage g ON g.PO_Id = d.PO_Id JOIN PurchaseOrder o ON o.PO_Id = d.PO_Id
LEFT JOIN Project p ON p.Projno = o.ProjNo LEFT JOIN Material m ON m.Material_Id = d.Material_No ORDER BY o.PO_Date, o.PO_Id, d.PODetail_Id;
SELECT COUNT(*) AS "TotalRecordCount:int" FROM PurchaseOrder
WHERE SuppNo = @SupPortal_SupId AND date(PO_Date) BETWEEN date(@Po_DateFrom) AND date(@Po_DateTo);

-- PROCEDURE SP_Web_GetEnquiryBrowse_SupPortal
-- The enquiries floated to the supplier in the range: headers of the page, their lines, the count.
DROP TABLE IF EXISTS temp.EnquiryPage;
CREATE TEMP TABLE EnquiryPage AS SELECT e.Enquiry_Id FROM Enquiry e JOIN EnquirySupplier s ON s.Enquiry_Id = e.Enquiry_Id AND s.Supp_No = @SupPortal_SupId
WHERE e.GUID = CAST(@GUID AS INT) AND date(e.Enquiry_Date) BETWEEN date(@From_Date) AND date(@To_Date)
ORDER BY e.Enquiry_Date, e.Enquiry_Id LIMIT CASE WHEN @PageSize > 0 THEN @PageSize ELSE -1 END OFFSET @PageIndex * @PageSize;
SELECT e.Enquiry_Id, e.Enquiry_No, p.Projnm AS ProjNm, e.Enquiry_Date, strftime('%d/%m/%Y', e.Enquiry_Date) AS Enquiry_Date_String,
    e.Due_Date, strftime('%d/%m/%Y', e.Due_Date) AS Due_Date_String, e.Expiry_Date, strftime('%d/%m/%Y', e.Expiry_Date) AS Expiry_Date_String,
    e.Float_Date, strftime('%d/%m/%Y', e.Float_Date) AS Float_Date_String, e.Float_Status
FROM Enquiry e JOIN EnquiryPage g ON g.Enquiry_Id = e.Enquiry_Id LEFT JOIN Project p ON p.Projno = e.ProjNo ORDER BY e.Enquiry_Date, e.Enquiry_Id;
SELECT e.Enquiry_Id AS Enquiry_No, e.Enquiry_Date, strftime('%d/%m/%Y', e.Enquiry_Date) AS Enquiry_Date_String, p.Projnm AS ProjNm, m.Material_Name,
    d.Qty, d.Brand, d.Specifications, d.Unit_Name, d.Material_No
FROM EnquiryDetail d JOIN EnquiryPage g ON g.Enquiry_Id = d.Enquiry_Id JOIN Enquiry e ON e.Enquiry_Id = d.Enquiry_Id
LEFT JOIN Project p ON p.Projno = e.ProjNo LEFT JOIN Material m ON m.Material_Id = d.Material_No ORDER BY e.Enquiry_Date, e.Enquiry_Id;
SELECT COUNT(*) AS "TotalRecordCount:int" FROM Enquiry e JOIN EnquirySupplier s ON s.Enquiry_Id = e.Enquiry_Id AND s.Supp_No = @SupPortal_SupId
WHERE e.GUID = CAST(@GUID AS INT) AND date(e.Enquiry_Date) BETWEEN date(@From_Date) AND date(@To_Date);

-- PROCEDURE SP_Web_GetGRNBrowseData
SELECT g.GRN_SrNo, g.GRN_No, strftime('%d/%m/%Y', g.GRN_Date) AS GRN_Date_String, g.ProjNo, p.Projnm AS Project_Name, g.Material_No, m.Material_Name AS Mat_Name,
    g.PODetail_id, g.PO_SrNo, g.WO_No, g.Good_Qty, g.Chall_No, g.SuppOrStoreNo, s.Supp_Name AS Supplier_Name, g.GRN_Status, g.GRN_Type, g.Store_Name,
    g.Brand_Name, g.Retained_Qty, g.Rejected_Qty, g.Rate, g.GRN_Amount, g.Unit_Name, strftime('%d/%m/%Y', g.Challan_Date) AS Challan_Date_String,
    g.Challan_Qty, g.Vehicle_No, g.Invoice_No, g.GateReg_No, strftime('%d/%m/%Y', g.GateReg_Date) AS GateReg_Date_String, g.Remark
FROM GRN g LEFT JOIN Project p ON p.Projno = g.ProjNo LEFT JOIN Material m ON m.Material_Id = g.Material_No LEFT JOIN Supplier s ON s.Supp_No = g.SuppOrStoreNo
WHERE g.SuppOrStoreNo = @Supplier_Id AND date(g.GRN_Date) BETWEEN date(@From_Date) AND date(@To_Date)
ORDER BY g.GRN_Date, g.GRN_SrNo LIMIT CASE WHEN @PageSize > 0 THEN @PageSize ELSE -1 END OFFSET @PageIndex * @PageSize;
SELECT COUNT(*) AS "TotalRecordCount:int" FROM GRN WHERE SuppOrStoreNo = @Supplier_Id AND date(GRN_Date) BETWEEN date(@From_Date) AND date(@To_Date);

-- PROCEDURE SP_Web_SupplierPortalPurchaseBillBrowseData
SELECT b.Pur_BillNo AS Bill_Id, b.Bill_No, strftime('%d/%m/%Y', b.Bill_Date) AS Purchase_Bill_Date, b.Bill_Type, p.Projnm AS Project_Name,
    b.P_Bill_Amt, b.BillTax, b.P_DrCr, b.Others, b.Is_Approved, b.Summary_Id
FROM PurchaseBill b LEFT JOIN Project p ON p.Projno = b.ProjNo
WHERE b.Supplier_Id = @Supplier_Id AND date(b.Bill_Date) BETWEEN date(@From_Date) AND date(@To_Date)
ORDER BY b.Bill_Date, b.Pur_BillNo LIMIT CASE WHEN @PageSize > 0 THEN @PageSize ELSE -1 END OFFSET @PageIndex * @PageSize;
SELECT COUNT(*) AS "TotalRecordCount:int" FROM PurchaseBill WHERE Supplier_Id = @Supplier_Id AND date(Bill_Date) BETWEEN date(@From_Date) AND date(@To_Date);

-- PROCEDURE SP_Web_SupplierPortalPurchaseBillDetailsBrowse
-- The GRNs of one of the supplier's bills.
SELECT g.GRN_No, g.Chall_No, strftime('%d/%m/%Y', g.Challan_Date) AS Challan_Date_String, g.Challan_Qty, g.PO_SrNo, strftime('%d/%m/%Y', o.PO_Date) AS PO_Date,
    m.Material_Name, g.Good_Qty, g.Rate, g.GRN_Amount, g.TaxScheme, g.Unit_Name
FROM GRN g JOIN PurchaseBill b ON b.Pur_BillNo = g.Bill_Id AND b.Supplier_Id = @Supplier_Id
LEFT JOIN PurchaseOrder o ON o.PO_Id = g.PO_SrNo LEFT JOIN Material m ON m.Material_Id = g.Material_No
WHERE g.Bill_Id = @Bill_Id ORDER BY g.GRN_No;

-- PROCEDURE SP_Web_GetUnitMaster
SELECT Unit_No, Unit_Name FROM UnitMaster WHERE GUID = @GUID ORDER BY Unit_Name;

-- PROCEDURE Sp_Get_Statewise_RegNos
SELECT s.State_Id, s.State, r.Reg_No FROM StateRegistration r JOIN State s ON s.State_Id = r.State_Id
WHERE r.Ref_Id = @Ref_Id AND r.Ref_Type = @Ref_Type ORDER BY s.State;

-- PROCEDURE SP_Web_GetQuotationMasters
SELECT Brand_Id, Brand FROM BrandMaster WHERE GUID = @GUID ORDER BY Brand;
SELECT Unit_No, Unit_Name FROM UnitMaster WHERE GUID = @GUID ORDER BY Unit_Name;
SELECT Tax_Scheme_Id, Tax_Scheme_Name FROM TaxScheme WHERE GUID = @GUID ORDER BY Tax_Scheme_Name;
SELECT Currency_ID, Currency_Code FROM CurrencyMaster ORDER BY Currency_Code;

-- PROCEDURE SP_Web_SaveQuotation
-- Saves a quotation (new when @Quote_Id is 0) with its lines, and answers its id in @Quote_Id.
-- TABLE @QuotationDetails (Material_Id, Qty, Specifications, Brand_Id, Unit_Id, Conv_Fact, Credit_Days, Rate, Discount, Tax_Scheme_Id, Amount, T1, T2, T3, T4, T5, T6, T7, T8, Total_Tax, T_Curr, TC_Rate, TC_CF, Net_Amount, Remark, Detail_Status, HSN_Code)
SELECT 'Supplier ' || @Supplier_Id || ' not found.' AS RAISERROR WHERE NOT EXISTS (SELECT 1 FROM Supplier WHERE Supp_No = @Supplier_Id);
SELECT 'A quotation needs at least one line.' AS RAISERROR WHERE NOT EXISTS (SELECT 1 FROM temp.QuotationDetails);
INSERT INTO Quotation (Supplier_Id, Quote_No, Quote_Date, Valid_Till, Enquiry_id, Loading, Transportation, Warranty)
SELECT @Supplier_Id, @Quote_No, @Quote_Date, @Valid_Till, @Enquiry_id, @Loading, @Transportation, @Warranty WHERE @Quote_Id = 0;
SELECT last_insert_rowid() AS "@Quote_Id" WHERE @Quote_Id = 0;
UPDATE Quotation SET Supplier_Id = @Supplier_Id, Quote_No = @Quote_No, Quote_Date = @Quote_Date, Valid_Till = @Valid_Till, Enquiry_id = @Enquiry_id,
    Loading = @Loading, Transportation = @Transportation, Warranty = @Warranty WHERE Quote_Id = @Quote_Id;
DELETE FROM QuotationDetail WHERE Quote_Id = @Quote_Id;
INSERT INTO QuotationDetail (Quote_Id, Line_No, Material_Id, Qty, Specifications, Brand_Id, Unit_Id, Conv_Fact, Credit_Days, Rate, Discount, Tax_Scheme_Id,
    Amount, Total_Tax, Net_Amount, Remark, HSN_Code)
SELECT @Quote_Id, rowid, Material_Id, Qty, Specifications, Brand_Id, Unit_Id, Conv_Fact, Credit_Days, Rate, Discount, Tax_Scheme_Id,
    Amount, Total_Tax, Net_Amount, Remark, HSN_Code FROM temp.QuotationDetails;
