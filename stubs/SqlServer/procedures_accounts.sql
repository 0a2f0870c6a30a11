-- Stand-in tables and procedures: GST e-invoicing and returns (Accounts catalog). A blank date
-- comes in as 1900-01-01 and then bounds nothing. Lists of ids come as text separated by commas,
-- or as a table (@GSTVouchersForPayload, @Typ_GSPGSTTransList) of GST_Trans_Id. Browses page as in
-- procedures_supplier.sql.
CREATE TABLE IF NOT EXISTS Company (Company_No INT PRIMARY KEY, Name NVARCHAR(200), GSTIN NVARCHAR(20), State_Id INT, UPI_ID NVARCHAR(100), Bank_ACC_No NVARCHAR(50),
    IFSC NVARCHAR(20));
CREATE TABLE IF NOT EXISTS GST_Trans_Header (GST_Trans_Id INT PRIMARY KEY, Company_No INT, Acc_Year INT, GUID INT, Inward INT DEFAULT 0,
    Voucher_Type_No INT, Voucher_Type_Name NVARCHAR(100), Voucher_No INT, DocType NVARCHAR(10), DocNo NVARCHAR(50), Doc_Date DATETIME,
    SupplyType NVARCHAR(10), ReverseCharge NVARCHAR(1), Party_GSTIN NVARCHAR(20), Party_Name NVARCHAR(200), Party_State_Code NVARCHAR(5), State_Id INT,
    Is_PartyRegistered INT, AssessableValue DECIMAL(18,2), CGST DECIMAL(18,2), SGST DECIMAL(18,2), IGST DECIMAL(18,2), CESS DECIMAL(18,2), TotalValue DECIMAL(18,2),
    Voucher_Posting_Status INT, Created_By NVARCHAR(100), AckNo NVARCHAR(50), AckDt DATETIME, Irn NVARCHAR(100), SignedQRCode NVARCHAR(4000),
    SignedQRCode_Image VARBINARY, Doc_Portal_Status NVARCHAR(50), EwbNo NVARCHAR(50), EwbDt DATETIME, EwbValidTill DATETIME, Doc_Portal_Remarks NVARCHAR(500),
    Invoice_Cancel_By NVARCHAR(100), Invoice_Cancel_Date DATETIME, GSP_Status_Id INT DEFAULT 0, GSP_Status_Ref_No NVARCHAR(100), GSP_Status_Remark NVARCHAR(500),
    GSP_Portal_RecoStatus_Id INT DEFAULT 0, GSP_Portal_RecoStatus_Remark NVARCHAR(500), Reco_Status_Name NVARCHAR(100), Reco_Type INT,
    Updated_By NVARCHAR(100), Updated_Host NVARCHAR(100));
CREATE TABLE IF NOT EXISTS GST_Trans_Item (GST_Trans_Id INT, SrNo BIGINT, ItemDescription NVARCHAR(500), HSN NVARCHAR(20), Quantity DECIMAL(18,3), UOM NVARCHAR(10),
    RATE DECIMAL(18,2), Amount DECIMAL(18,2), AssessableValue DECIMAL(18,2), GSTNetRate DECIMAL(5,2), CGST DECIMAL(18,2), SGST DECIMAL(18,2), IGST DECIMAL(18,2),
    CESS DECIMAL(18,2), TotalValue DECIMAL(18,2), PRIMARY KEY (GST_Trans_Id, SrNo));
CREATE TABLE IF NOT EXISTS GST_Document_ErrorLog (ErrorLog_Id INTEGER PRIMARY KEY, Acc_year INT, Voucher_Type_No INT, Voucher_No INT, Section_Name NVARCHAR(100),
    Field_Name NVARCHAR(100), ErrorDesc NVARCHAR(2000), UserName NVARCHAR(100), HostName NVARCHAR(100), GUID INT, Error_code NVARCHAR(50), GST_Trans_Id INT,
    GST_Error_Log_Type INT, Entry_Date DATETIME);
CREATE TABLE IF NOT EXISTS GSTR2A2B_Reco (Reco_Row_Id INTEGER PRIMARY KEY, Company_No INT, Acc_year INT, GUID INT, Reco_Id INT, GST_Trans_Id INT, Reco_TypeId INT,
    Reco_StatusRemark NVARCHAR(500), UserName NVARCHAR(100), HostName NVARCHAR(100), inum NVARCHAR(50), idt NVARCHAR(20), ival FLOAT, taxableAmt FLOAT,
    igstAmt FLOAT, sgstAmt FLOAT, cgstAmt FLOAT, cessAmt FLOAT, pos NVARCHAR(5), rcm NVARCHAR(1), returnPeriod NVARCHAR(10), docType NVARCHAR(10));
CREATE TABLE IF NOT EXISTS GSP_Status (Status_Type INT, Status_Id INT, Status_Name NVARCHAR(100), PRIMARY KEY (Status_Type, Status_Id));

-- PROCEDURE SP_Web_Validate_PayloadData
-- The faults that keep each voucher from an e-invoice payload, one row a fault.
-- TABLE @GSTVouchersForPayload (GST_Trans_Id, Vocher_ID)
SELECT h.Acc_Year AS Acc_year, h.Voucher_Type_No, h.Voucher_Type_Name, h.Voucher_No, h.GUID, 'Buyer' AS Section_Name, 'GSTIN' AS Field_Name,
    'Buyer GSTIN of ' || h.DocNo || ' is missing.' AS ErrorDesc, @Username AS UserName, @Hostname AS HostName
FROM GST_Trans_Header h JOIN temp.GSTVouchersForPayload p ON p.GST_Trans_Id = h.GST_Trans_Id WHERE COALESCE(h.Party_GSTIN, '') = ''
UNION ALL
SELECT h.Acc_Year, h.Voucher_Type_No, h.Voucher_Type_Name, h.Voucher_No, h.GUID, 'Document', 'DocNo', 'Document number of voucher ' || h.Voucher_No || ' is missing.', @Username, @Hostname
FROM GST_Trans_Header h JOIN temp.GSTVouchersForPayload p ON p.GST_Trans_Id = h.GST_Trans_Id WHERE COALESCE(h.DocNo, '') = ''
UNION ALL
SELECT h.Acc_Year, h.Voucher_Type_No, h.Voucher_Type_Name, h.Voucher_No, h.GUID, 'Items', 'Item', h.DocNo || ' has no items.', @Username, @Hostname
FROM GST_Trans_Header h JOIN temp.GSTVouchersForPayload p ON p.GST_Trans_Id = h.GST_Trans_Id WHERE NOT EXISTS (SELECT 1 FROM GST_Trans_Item i WHERE i.GST_Trans_Id = h.GST_Trans_Id)
UNION ALL
SELECT NULL, NULL, '', NULL, NULL, 'Document', 'GST_Trans_Id', 'Voucher ' || p.GST_Trans_Id || ' not found.', @Username, @Hostname
FROM temp.GSTVouchersForPayload p WHERE NOT EXISTS (SELECT 1 FROM GST_Trans_Header h WHERE h.GST_Trans_Id = p.GST_Trans_Id);

-- PROCEDURE SP_Web_Get_GSTPayloadData
-- The vouchers' headers, parties (seller and buyer) and items.
-- TABLE @GSTVouchersForPayload (GST_Trans_Id, Vocher_ID)
SELECT h.GST_Trans_Id, h.GST_Trans_Id AS DocId, h.GST_Trans_Id AS GSTTransHeaderId, h.Company_No AS CompanyNo, h.Acc_Year AS AccYear, h.GUID,
    h.Voucher_Type_No AS VoucherTypeNo, h.Voucher_No AS VoucherNo, 'INV' AS DocType1, h.DocType AS DocType2, h.DocNo, strftime('%d/%m/%Y', h.Doc_Date) AS DocDate,
    h.SupplyType, h.ReverseCharge, h.AssessableValue, h.CGST, h.SGST, h.IGST, h.CESS, h.TotalValue, c.GSTIN AS GSTN, h.AckNo,
    strftime('%d/%m/%Y %H:%M', h.AckDt) AS AckDt, h.Irn AS IRN, h.SignedQRCode, h.EwbNo AS EwayBillNo, strftime('%d/%m/%Y %H:%M', h.EwbDt) AS EwayBillDate,
    strftime('%d/%m/%Y %H:%M', h.EwbValidTill) AS EwayBillValidTill, h.Doc_Portal_Remarks AS DocRemarks, h.Invoice_Cancel_By,
    strftime('%d/%m/%Y %H:%M', h.Invoice_Cancel_Date) AS Invoice_Cancel_Date, @Username AS UserName, @Hostname AS HostName
FROM GST_Trans_Header h JOIN temp.GSTVouchersForPayload p ON p.GST_Trans_Id = h.GST_Trans_Id LEFT JOIN Company c ON c.Company_No = h.Company_No ORDER BY h.GST_Trans_Id;
SELECT h.GST_Trans_Id, h.GST_Trans_Id AS DocId, c.GSTIN, c.Name AS LegalName, c.Name AS TradeName, NULL AS PointOfSale, CAST(c.State_Id AS TEXT) AS StateCode,
    'Seller' AS PartyType
FROM GST_Trans_Header h JOIN temp.GSTVouchersForPayload p ON p.GST_Trans_Id = h.GST_Trans_Id JOIN Company c ON c.Company_No = h.Company_No
UNION ALL
SELECT h.GST_Trans_Id, h.GST_Trans_Id, h.Party_GSTIN, h.Party_Name, h.Party_Name, h.Party_State_Code, h.Party_State_Code, 'Buyer'
FROM GST_Trans_Header h JOIN temp.GSTVouchersForPayload p ON p.GST_Trans_Id = h.GST_Trans_Id;
SELECT i.GST_Trans_Id, i.GST_Trans_Id AS DocId, i.SrNo, i.ItemDescription, h.SupplyType, i.HSN, i.Quantity, i.UOM, i.RATE, i.Amount, i.AssessableValue,
    i.GSTNetRate, i.CGST, i.SGST, i.IGST, i.CESS, i.TotalValue
FROM GST_Trans_Item i JOIN temp.GSTVouchersForPayload p ON p.GST_Trans_Id = i.GST_Trans_Id JOIN GST_Trans_Header h ON h.GST_Trans_Id = i.GST_Trans_Id ORDER BY i.GST_Trans_Id, i.SrNo;

-- PROCEDURE SP_Web_GSTVoucher_IRN_Update
-- Stores what the portal answered for a voucher's e-invoice.
UPDATE GST_Trans_Header SET DocType = @DocType, DocNo = @DocNo, Doc_Date = @Doc_Date, AckNo = @AckNo, AckDt = @AckDt, Irn = @Irn, SignedQRCode = @SignedQRCode,
    Doc_Portal_Status = @Doc_Portal_Status, EwbNo = @EwbNo, EwbDt = @EwbDt, EwbValidTill = @EwbValidTill, Doc_Portal_Remarks = @Doc_Portal_Remarks,
    SignedQRCode_Image = @SignedQRCode_Image, Updated_By = @UserName, Updated_Host = @HostName
WHERE GST_Trans_Id = @GST_Trans_Id AND Company_No = @Company_No AND Acc_Year = @Acc_Year;

-- PROCEDURE SP_Web_GSTVoucher_CancelIRN_Update
UPDATE GST_Trans_Header SET Invoice_Cancel_By = @Invoice_Cancel_By, Invoice_Cancel_Date = @Invoice_Cancel_Date, Doc_Portal_Status = 'Cancelled', Updated_Host = @HostName
WHERE GST_Trans_Id = @GST_Trans_Id AND Company_No = @Company_No AND Acc_Year = @Acc_Year;

-- PROCEDURE SP_Web_Delete_JSON_Validate_ErrorLog
DELETE FROM GST_Document_ErrorLog WHERE Acc_year = @Acc_year AND GUID = @GUID AND GST_Trans_Id = @GST_Trans_Id AND GST_Error_Log_Type = @GST_Error_Log_Type;

-- PROCEDURE SP_GST_Document_ErrorLog_Insert
INSERT INTO GST_Document_ErrorLog (Acc_year, Voucher_Type_No, Voucher_No, Section_Name, Field_Name, ErrorDesc, UserName, HostName, GUID, Error_code, GST_Trans_Id, GST_Error_Log_Type, Entry_Date)
VALUES (@Acc_year, @Voucher_Type_No, @Voucher_No, @Section_Name, @Field_Name, @ErrorDesc, @UserName, @HostName, @GUID, @Error_code, @GST_Trans_Id, @GST_Error_Log_Type, datetime('now', 'localtime'));

-- PROCEDURE SP_Web_GetGST_JSON_Validate_ErrorLog
SELECT ErrorLog_Id, Voucher_Type_No, Voucher_No, Section_Name, Field_Name, ErrorDesc, Error_code, UserName, HostName, Entry_Date FROM GST_Document_ErrorLog
WHERE GST_Trans_Id = @GST_Trans_Id AND Acc_year = @Acc_year AND GUID = @GUID AND GST_Error_Log_Type = @GST_Error_Log_Type ORDER BY ErrorLog_Id;

-- PROCEDURE SP_GSTR2A2B_Reco_Insert
INSERT INTO GSTR2A2B_Reco (Company_No, Acc_year, GUID, Reco_Id, GST_Trans_Id, Reco_TypeId, Reco_StatusRemark, UserName, HostName, inum, idt, ival, taxableAmt,
    igstAmt, sgstAmt, cgstAmt, cessAmt, pos, rcm, returnPeriod, docType)
VALUES (@Company_No, @Acc_year, @GUID, @Reco_Id, @GST_Trans_Id, @Reco_TypeId, @Reco_StatusRemark, @UserName, @HostName, @inum, @idt, @ival, @taxableAmt,
    @igstAmt, @sgstAmt, @cgstAmt, @cessAmt, @pos, @rcm, @returnPeriod, @docType);

-- PROCEDURE SP_GSTR_GSP_Status_Update
UPDATE GST_Trans_Header SET GSP_Status_Id = CAST(@GSP_Status_Id AS INT), GSP_Status_Ref_No = @GSP_Status_Ref_No, GSP_Status_Remark = @GSP_Status_Remark,
    Updated_By = @UserName, Updated_Host = @HostName
WHERE ',' || replace(@GST_Trans_Ids, ' ', '') || ',' LIKE '%,' || GST_Trans_Id || ',%';

-- PROCEDURE SP_GSTR_RecoStatus_Update
UPDATE GST_Trans_Header SET GSP_Portal_RecoStatus_Id = @GSP_Portal_RecoStatus_Id, GSP_Portal_RecoStatus_Remark = @GSP_Portal_RecoStatus_Remark,
    Reco_Status_Name = @Reco_Status_Name, Reco_Type = @Reco_Type, Updated_By = @UserName, Updated_Host = @HostName
WHERE ',' || replace(@GST_Trans_Ids, ' ', '') || ',' LIKE '%,' || GST_Trans_Id || ',%'
  AND EXISTS (SELECT 1 FROM GSP_Status WHERE Status_Type = @Status_Type AND Status_Id = @GSP_Portal_RecoStatus_Id);

-- PROCEDURE SP_Web_GetGSTR_GSP_RECO_Status
SELECT Status_Id, Status_Name FROM GSP_Status WHERE Status_Type = @Status_Type ORDER BY Status_Id;

-- PROCEDURE SP_GET_GSTDataForB2CQRCode
-- The QR code data of the listed vouchers to unregistered buyers; GST_Value is the sum of their taxes.
SELECT h.GST_Trans_Id, c.GSTIN AS GSTIN_No, c.UPI_ID, c.Bank_ACC_No, c.IFSC, h.DocNo AS Invoice_No, strftime('%d/%m/%Y', h.Doc_Date) AS Invoice_Date,
    h.TotalValue AS Invoice_Value, round(COALESCE(h.CGST, 0) + COALESCE(h.SGST, 0) + COALESCE(h.IGST, 0) + COALESCE(h.CESS, 0), 2) AS "GST_Value:decimal(18,2)",
    h.CGST, h.SGST, h.IGST, h.CESS
FROM GST_Trans_Header h LEFT JOIN Company c ON c.Company_No = h.Company_No
WHERE ',' || replace(@GST_Trans_Ids, ' ', '') || ',' LIKE '%,' || h.GST_Trans_Id || ',%' AND COALESCE(h.Party_GSTIN, '') = '' ORDER BY h.GST_Trans_Id;

-- PROCEDURE SP_GST_Trans_Header_B2CQRCode_Update
UPDATE GST_Trans_Header SET SignedQRCode_Image = @SignedQRCode_Image, Updated_By = @UserName, Updated_Host = @HostName WHERE GST_Trans_Id = @GST_Trans_Id;

-- PROCEDURE SP_GST_GSTR1_Browse
-- Outward vouchers of the company; State_Id 0 and a GSP status of '' or '0' bound nothing.
DROP TABLE IF EXISTS temp.Vouchers;
CREATE TEMP TABLE Vouchers AS SELECT GST_Trans_Id FROM GST_Trans_Header
WHERE Company_No = @Company_No AND Inward = 0
  AND (date(@From_Date) = '1900-01-01' OR date(Doc_Date) >= date(@From_Date)) AND (date(@To_Date) = '1900-01-01' OR date(Doc_Date) <= date(@To_Date))
  AND (@State_Id = 0 OR State_Id = @State_Id) AND (COALESCE(@GSP_Status_Id, '') IN ('', '0') OR GSP_Status_Id = CAST(@GSP_Status_Id AS INT))
  AND Voucher_Posting_Status = @Voucher_Posting_Status AND (@SearchText = '' OR DocNo LIKE '%' || @SearchText || '%' OR Party_Name LIKE '%' || @SearchText || '%');
SELECT h.GST_Trans_Id, h.Voucher_Type_Name, h.DocNo, h.Doc_Date, h.Party_GSTIN, h.Party_Name, h.TotalValue, h.GSP_Status_Id, h.Irn, h.Doc_Portal_Status
FROM GST_Trans_Header h JOIN temp.Vouchers v ON v.GST_Trans_Id = h.GST_Trans_Id ORDER BY h.Doc_Date, h.GST_Trans_Id
LIMIT CASE WHEN @PageSize > 0 THEN @PageSize ELSE -1 END OFFSET @PageIndex * @PageSize;
SELECT COUNT(*) AS "RecordCount:int" FROM temp.Vouchers;

-- PROCEDURE SP_GST_GSTR2_Browse
-- Inward vouchers, as SP_GST_GSTR1_Browse, also by registered party and reconciliation type (0: all).
DROP TABLE IF EXISTS temp.Vouchers;
CREATE TEMP TABLE Vouchers AS SELECT GST_Trans_Id FROM GST_Trans_Header
WHERE Company_No = @Company_No AND Inward = 1
  AND (date(@From_Date) = '1900-01-01' OR date(Doc_Date) >= date(@From_Date)) AND (date(@To_Date) = '1900-01-01' OR date(Doc_Date) <= date(@To_Date))
  AND (@State_Id = 0 OR State_Id = @State_Id) AND (COALESCE(@GSP_Status_Id, '') IN ('', '0') OR GSP_Status_Id = CAST(@GSP_Status_Id AS INT))
  AND Voucher_Posting_Status = @Voucher_Posting_Status AND (@SearchText = '' OR DocNo LIKE '%' || @SearchText || '%' OR Party_Name LIKE '%' || @SearchText || '%')
  AND Is_PartyRegistered = @Is_PartyRegistered AND (COALESCE(@Reco_Type, '') IN ('', '0') OR Reco_Type = CAST(@Reco_Type AS INT));
SELECT h.GST_Trans_Id, h.Voucher_Type_Name, h.DocNo, h.Doc_Date, h.Party_GSTIN, h.Party_Name, h.TotalValue, h.GSP_Portal_RecoStatus_Id, h.Reco_Status_Name
FROM GST_Trans_Header h JOIN temp.Vouchers v ON v.GST_Trans_Id = h.GST_Trans_Id ORDER BY h.Doc_Date, h.GST_Trans_Id
LIMIT CASE WHEN @PageSize > 0 THEN @PageSize ELSE -1 END OFFSET @PageIndex * @PageSize;
SELECT COUNT(*) AS "RecordCount:int" FROM temp.Vouchers;

-- PROCEDURE SP_Get_GSTR1_JSON_Data
-- The listed outward vouchers of the company dated in the range, as the return's documents and items.
-- TABLE @Typ_GSPGSTTransList (GST_Trans_Id)
DROP TABLE IF EXISTS temp.Vouchers;
CREATE TEMP TABLE Vouchers AS SELECT h.GST_Trans_Id FROM GST_Trans_Header h JOIN temp.Typ_GSPGSTTransList t ON t.GST_Trans_Id = h.GST_Trans_Id
WHERE h.Company_No = @Company_No AND h.Inward = 0
  AND (date(@From_Date) = '1900-01-01' OR date(h.Doc_Date) >= date(@From_Date)) AND (date(@To_Date) = '1900-01-01' OR date(h.Doc_Date) <= date(@To_Date));
SELECT h.GST_Trans_Id, h.SupplyType AS supType, h.DocType AS docTyp, c.GSTIN AS gstin, h.Party_Name AS cname, h.Party_GSTIN AS ctin, h.Party_State_Code AS stcd,
    strftime('%d-%m-%Y', h.Doc_Date) AS docDt, h.DocNo AS docNum, h.TotalValue AS docVal, h.Party_State_Code AS pos, h.ReverseCharge AS rchrg
FROM GST_Trans_Header h JOIN temp.Vouchers v ON v.GST_Trans_Id = h.GST_Trans_Id LEFT JOIN Company c ON c.Company_No = h.Company_No ORDER BY h.GST_Trans_Id;
SELECT i.GST_Trans_Id, i.CGST AS cgstAmt, i.SGST AS sgstAmt, i.HSN AS hsnCd, i.GSTNetRate AS rt, i.IGST AS igstAmt, i.UOM AS uqc, i.AssessableValue AS txVal,
    i.ItemDescription AS "desc", i.Quantity AS qty, i.CESS AS cesAmt
FROM GST_Trans_Item i JOIN temp.Vouchers v ON v.GST_Trans_Id = i.GST_Trans_Id ORDER BY i.GST_Trans_Id, i.SrNo;

-- PROCEDURE SP_Get_GSTR2_JSON_Data
-- TABLE @Typ_GSPGSTTransList (GST_Trans_Id)
DROP TABLE IF EXISTS temp.Vouchers;
CREATE TEMP TABLE Vouchers AS SELECT h.GST_Trans_Id FROM GST_Trans_Header h JOIN temp.Typ_GSPGSTTransList t ON t.GST_Trans_Id = h.GST_Trans_Id
WHERE h.Company_No = @Company_No AND h.Inward = 1
  AND (date(@From_Date) = '1900-01-01' OR date(h.Doc_Date) >= date(@From_Date)) AND (date(@To_Date) = '1900-01-01' OR date(h.Doc_Date) <= date(@To_Date));
SELECT h.GST_Trans_Id, h.SupplyType AS supType, h.DocType AS docTyp, c.GSTIN AS gstin, h.Party_Name AS cname, h.Party_GSTIN AS ctin, h.Party_State_Code AS stcd,
    strftime('%d-%m-%Y', h.Doc_Date) AS docDt, h.DocNo AS docNum, h.TotalValue AS docVal, h.Party_State_Code AS pos, h.ReverseCharge AS rchrg
FROM GST_Trans_Header h JOIN temp.Vouchers v ON v.GST_Trans_Id = h.GST_Trans_Id LEFT JOIN Company c ON c.Company_No = h.Company_No ORDER BY h.GST_Trans_Id;
SELECT i.GST_Trans_Id, i.CGST AS cgstAmt, i.SGST AS sgstAmt, i.HSN AS hsnCd, i.GSTNetRate AS rt, i.IGST AS igstAmt, i.UOM AS uqc, i.AssessableValue AS txVal,
    i.ItemDescription AS "desc", i.Quantity AS qty, i.CESS AS cesAmt
FROM GST_Trans_Item i JOIN temp.Vouchers v ON v.GST_Trans_Id = i.GST_Trans_Id ORDER BY i.GST_Trans_Id, i.SrNo;

-- PROCEDURE SP_Web_GetGSTVoucherBrowserFilterMasters
-- The browse filters of a company: its states, GSP statuses, reconciliation statuses and voucher types.
SELECT DISTINCT State_Id FROM GST_Trans_Header WHERE Company_No = @CompanyNo ORDER BY State_Id;
SELECT Status_Id, Status_Name FROM GSP_Status WHERE Status_Type = 1 ORDER BY Status_Id;
SELECT Status_Id, Status_Name FROM GSP_Status WHERE Status_Type = 2 ORDER BY Status_Id;
SELECT DISTINCT Voucher_Type_No, Voucher_Type_Name FROM GST_Trans_Header WHERE Company_No = @CompanyNo ORDER BY Voucher_Type_No;
