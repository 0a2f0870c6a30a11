/*
 * Wraps the GST stored procedures of the accounts database. Each public method packs its arguments
 * into a name-to-value dictionary, picks a procedure by name, and hands both to the one SqlHelper
 * built in the constructor. Reads come back in three shapes: typed lists from GetSingleDataList,
 * nested lists from GetMultipleDataList seeded with one empty object per row type, or
 * DataSet/DataTable results from GetMultipleResultSets. Writes go through ExecuteStoredProcedure
 * and return its integer unchanged. List inputs are first turned into DataTables by
 * ListToDataTable and sent as a single parameter, while date strings are parsed here, with blanks
 * mapped to the current time, DBNull or a fixed floor date depending on the method.
 */
using CyreVan.GSP;
using HighriseResponse;
using System;
using System.Collections.Generic;
using System.Data;
using System.Data.SqlClient;

namespace DataAccessLayer
{
    public class GSPDL
    {
        /// <summary>
        /// Holds the most recent nested-list result. GetInvoiceData, Get_GSTR1_JSON_Data and
        /// Get_GSTR2_JSON_Data each replace it with a fresh list before filling it, and return the
        /// same reference they leave here.
        /// </summary>
        List<List<object>> lst;
        /// <summary>
        /// One helper per instance, bound in the constructor to PelnoZo.AccountConnectionString;
        /// every method in the class goes through it.
        /// </summary>
        SqlHelper objSqlHelper;
        public GSPDL()
        {
            objSqlHelper = new SqlHelper(PelnoZo.AccountConnectionString);
        }

        /// <summary>
        /// Converts the payload rows in objFilter.lstData to a DataTable and sends it with the
        /// caller's user and host names. The procedure's rows come back mapped onto
        /// GSTVoucherValidateLog objects.
        /// </summary>
        public List<GSTVoucherValidateLog> ValidateEInvoice(GSTVoucherPayloadFilter objFilter)
        {
            string StoreProcedureName = "SP_Web_Validate_PayloadData";

            ListToDataTable objListToDataTable = new ListToDataTable();
            DataTable dt = objListToDataTable.ToDataTable<GSTVoucherPayload>(objFilter.lstData);
            Dictionary<string, object> objParameter = new Dictionary<string, object>();
            objParameter.Add("@GSTVouchersForPayload", dt);
            objParameter.Add("@Username", objFilter.Username);
            objParameter.Add("@Hostname", objFilter.Hostname);

            return objSqlHelper.GetSingleDataList<GSTVoucherValidateLog>(StoreProcedureName, ref objParameter);
        }

        /// <summary>
        /// Sends the same three parameters as ValidateEInvoice to a different procedure, and
        /// returns three inner lists for header, parties and items.
        /// </summary>
        public List<List<object>> GetInvoiceData(GSTVoucherPayloadFilter objFilter)
        {
            ListToDataTable objListToDataTable = new ListToDataTable();
            DataTable dt = objListToDataTable.ToDataTable<GSTVoucherPayload>(objFilter.lstData);
            Dictionary<string, object> objParameter = new Dictionary<string, object>();
            objParameter.Add("@GSTVouchersForPayload", dt);
            objParameter.Add("@Username", objFilter.Username);
            objParameter.Add("@Hostname", objFilter.Hostname);

            // Each inner list is seeded with one empty instance of its row type before the call.
            // The order of the Add calls below fixes each type's position in lst as it is passed
            // in: 0 header, 1 parties, 2 items.
            lst = new List<List<object>>();
            List<object> lstHeader = new List<object>();
            List<object> lstParties = new List<object>();
            List<object> lstItems = new List<object>();
            lstHeader.Add(new GSTDocumentHeader());
            lstParties.Add(new GSTDocumentParties());
            lstItems.Add(new GSTDocumentItems());

            lst.Add(lstHeader);
            lst.Add(lstParties);
            lst.Add(lstItems);
            string StoreProcedureName = "SP_Web_Get_GSTPayloadData";
            // lst is passed by ref, so the method returns whatever GetMultipleDataList leaves in
            // the field.
            objSqlHelper.GetMultipleDataList(ref lst, StoreProcedureName, ref objParameter);
            return lst;
        }

        /// <summary>
        /// Writes the portal's response for one GST transaction back to the database and returns
        /// the helper's integer result. Only Doc_Date has a non-null fallback; the other optional
        /// values become DBNull.Value when missing.
        /// </summary>
        public int ImportEInvoiceData(int Company_No, int Acc_Year, int GST_Trans_Id, string DocType, string DocNo, string Doc_Date, string AckNo, string AckDt, string Irn, string SignedQRCode, string Doc_Portal_Status, string EwbNo, string EwbDt, string EwbValidTill, string Doc_Portal_Remarks, string UserName, string HostName, byte[] bitmapBytes)
        {
            Logger log = Logger.GetInstance;
            string StoreProcedureName = "SP_Web_GSTVoucher_IRN_Update";

            Dictionary<string, object> objParameter = new Dictionary<string, object>();
            objParameter.Add("@Company_No", Company_No);
            objParameter.Add("@Acc_Year", Acc_Year);
            objParameter.Add("@GST_Trans_Id", GST_Trans_Id);
            objParameter.Add("@DocType", DocType);
            objParameter.Add("@DocNo", DocNo);
            // Doc_Date must not be null, because Trim is called on it directly. An empty or
            // all-blank value is replaced by the current local time; anything else is parsed by
            // Convert.ToDateTime under the current culture.
            if (Doc_Date.Trim() != "")
            {
                objParameter.Add("@Doc_Date", Convert.ToDateTime(Doc_Date));
            }
            else
            {
                objParameter.Add("@Doc_Date", DateTime.Now);
            }
            objParameter.Add("@AckNo", AckNo);
            // AckDt carries the same non-null requirement as Doc_Date, but a blank value is sent
            // as DBNull.Value instead of a time.
            if (AckDt.Trim() != "")
            {
                objParameter.Add("@AckDt", Convert.ToDateTime(AckDt));
            }
            else
            {
                objParameter.Add("@AckDt", DBNull.Value);
            }
            objParameter.Add("@Irn", Irn);
            objParameter.Add("@SignedQRCode", SignedQRCode);
            // From here on, null and empty are both caught by IsNullOrEmpty and sent as
            // DBNull.Value, so an empty string never reaches the procedure for these fields.
            if (string.IsNullOrEmpty(Doc_Portal_Status))
            {
                objParameter.Add("@Doc_Portal_Status", DBNull.Value);
            }
            else
            {
                objParameter.Add("@Doc_Portal_Status", Doc_Portal_Status);
            }

            if (string.IsNullOrEmpty(EwbNo))
            {
                objParameter.Add("@EwbNo", DBNull.Value);
            }
            else
            {
                objParameter.Add("@EwbNo", EwbNo);
            }

            // The e-way bill dates are parsed only when present. A non-empty value that
            // Convert.ToDateTime cannot read throws FormatException before the procedure is
            // called.
            if (string.IsNullOrEmpty(EwbDt))
            {
                objParameter.Add("@EwbDt", DBNull.Value);
            }
            else
            {
                objParameter.Add("@EwbDt", Convert.ToDateTime(EwbDt));
            }

            if (string.IsNullOrEmpty(EwbValidTill))
            {
                objParameter.Add("@EwbValidTill", DBNull.Value);
            }
            else
            {
                objParameter.Add("@EwbValidTill", Convert.ToDateTime(EwbValidTill));
            }
            if (string.IsNullOrEmpty(Doc_Portal_Remarks))
            {
                objParameter.Add("@Doc_Portal_Remarks", DBNull.Value);
            }
            else
            {
                objParameter.Add("@Doc_Portal_Remarks", Doc_Portal_Remarks);
            }


            objParameter.Add("@UserName", UserName);
            objParameter.Add("@HostName", HostName);
            // The QR image bytes are passed exactly as given, with no null check here.
            objParameter.Add("@SignedQRCode_Image", bitmapBytes);

            int iResult = objSqlHelper.ExecuteStoredProcedure(StoreProcedureName, ref objParameter);
            return iResult;
        }

        /// <summary>
        /// Takes the same four key values that GetGST_JSON_Validate_ErrorLog reads with, and
        /// returns the helper's integer result.
        /// </summary>
        public int Delete_JSON_Validate_ErrorLog(int Acc_year, int GUID, int GST_Trans_Id, int GST_Error_Log_Type)
        {
            string StoreProcedureName = "SP_Web_Delete_JSON_Validate_ErrorLog";

            Dictionary<string, object> objParameter = new Dictionary<string, object>();
            objParameter.Add("@Acc_year", Acc_year);
            objParameter.Add("@GUID", GUID);
            objParameter.Add("@GST_Trans_Id", GST_Trans_Id);
            objParameter.Add("@GST_Error_Log_Type", GST_Error_Log_Type);

            int iResult = objSqlHelper.ExecuteStoredProcedure(StoreProcedureName, ref objParameter);
            return iResult;
        }

        /// <summary>
        /// Adds one error row. The GUID, GST_Trans_Id and GST_Error_Log_Type it takes match the
        /// keys used by Delete_JSON_Validate_ErrorLog and GetGST_JSON_Validate_ErrorLog. Every
        /// argument is passed through unchanged, nulls included.
        /// </summary>
        public int GST_Document_ErrorLog_Insert(int Acc_year, int Voucher_Type_No, int Voucher_No, string Section_Name, string Field_Name, string ErrorDesc, string UserName, string HostName, int GUID, string Error_code, int GST_Trans_Id, int GST_Error_Log_Type)
        {
            string StoreProcedureName = "SP_GST_Document_ErrorLog_Insert";

            Dictionary<string, object> objParameter = new Dictionary<string, object>();
            objParameter.Add("@Acc_year", Acc_year);
            objParameter.Add("@Voucher_Type_No", Voucher_Type_No);
            objParameter.Add("@Voucher_No", Voucher_No);
            objParameter.Add("@Section_Name", Section_Name);
            objParameter.Add("@Field_Name", Field_Name);
            objParameter.Add("@ErrorDesc", ErrorDesc);
            objParameter.Add("@UserName", UserName);
            objParameter.Add("@HostName", HostName);
            objParameter.Add("@GUID", GUID);
            objParameter.Add("@Error_code", Error_code);
            objParameter.Add("@GST_Trans_Id", GST_Trans_Id);
            objParameter.Add("@GST_Error_Log_Type", GST_Error_Log_Type);

            int iResult = objSqlHelper.ExecuteStoredProcedure(StoreProcedureName, ref objParameter);
            return iResult;
        }

        /// <summary>
        /// Stores one reconciliation entry: the call's own identifiers followed by the fields of
        /// _Gstr2aDatum, copied unchanged. A null _Gstr2aDatum throws NullReferenceException at the
        /// first field read, before the procedure runs.
        /// </summary>
        public int GSTR2A2B_Reco_Insert(int Company_No, int Acc_year, int GUID, int Reco_Id, int GST_Trans_Id, int Reco_TypeId, string Reco_StatusRemark, string UserName, string HostName, Gstr2aDatum _Gstr2aDatum)
        {
            string StoreProcedureName = "SP_GSTR2A2B_Reco_Insert";

            Dictionary<string, object> objParameter = new Dictionary<string, object>();
            objParameter.Add("@Company_No", Company_No);
            objParameter.Add("@Acc_year", Acc_year);
            objParameter.Add("@GUID", GUID);
            objParameter.Add("@Reco_Id", Reco_Id);
            objParameter.Add("@GST_Trans_Id", GST_Trans_Id);
            objParameter.Add("@Reco_TypeId", Reco_TypeId);
            objParameter.Add("@Reco_StatusRemark", Reco_StatusRemark);
            objParameter.Add("@UserName", UserName);
            objParameter.Add("@HostName", HostName);
            objParameter.Add("@inum", _Gstr2aDatum.inum);
            objParameter.Add("@idt", _Gstr2aDatum.idt);
            objParameter.Add("@ival", _Gstr2aDatum.ival);
            objParameter.Add("@taxableAmt", _Gstr2aDatum.taxableAmt);
            objParameter.Add("@igstAmt", _Gstr2aDatum.igstAmt);
            objParameter.Add("@sgstAmt", _Gstr2aDatum.sgstAmt);
            objParameter.Add("@cgstAmt", _Gstr2aDatum.cgstAmt);
            objParameter.Add("@cessAmt", _Gstr2aDatum.cessAmt);
            objParameter.Add("@pos", _Gstr2aDatum.pos);
            objParameter.Add("@rcm", _Gstr2aDatum.rcm);
            objParameter.Add("@returnPeriod", _Gstr2aDatum.returnPeriod);
            objParameter.Add("@docType", _Gstr2aDatum.docType);

            int iResult = objSqlHelper.ExecuteStoredProcedure(StoreProcedureName, ref objParameter);
            return iResult;
        }


        /// <summary>
        /// Unlike ImportEInvoiceData, there is no blank fallback here. Invoice_Cancel_Date is
        /// always run through Convert.ToDateTime, so an empty or unreadable string throws
        /// FormatException.
        /// </summary>
        public int GSTVoucher_CancelIRN_Update(int Company_No, int Acc_Year, int GST_Trans_Id, string Invoice_Cancel_By, string HostName, string Invoice_Cancel_Date)
        {
            string StoreProcedureName = "SP_Web_GSTVoucher_CancelIRN_Update";

            Dictionary<string, object> objParameter = new Dictionary<string, object>();
            objParameter.Add("@Company_No", Company_No);
            objParameter.Add("@Acc_Year", Acc_Year);
            objParameter.Add("@GST_Trans_Id", GST_Trans_Id);
            objParameter.Add("@Invoice_Cancel_By", Invoice_Cancel_By);
            objParameter.Add("@HostName", HostName);
            objParameter.Add("@Invoice_Cancel_Date", Convert.ToDateTime(Invoice_Cancel_Date));
            int iResult = objSqlHelper.ExecuteStoredProcedure(StoreProcedureName, ref objParameter);
            return iResult;
        }

        /// <summary>
        /// Sends one GSP status, reference number and remark for the transactions named in
        /// GST_Trans_Ids, which travels as a single parameter value.
        /// </summary>
        public int GSTR_GSP_Status_Update(GSTR1 objFilter)
        {
            string StoreProcedureName = "SP_GSTR_GSP_Status_Update";

            Dictionary<string, object> objParameter = new Dictionary<string, object>();
            objParameter.Add("@GST_Trans_Ids", objFilter.GST_Trans_Ids);
            objParameter.Add("@GSP_Status_Id", objFilter.GSP_Status_Id);
            objParameter.Add("@GSP_Status_Ref_No", objFilter.GSP_Status_Ref_No);
            objParameter.Add("@GSP_Status_Remark ", objFilter.GSP_Status_Remark);
            objParameter.Add("@UserName ", objFilter.User_Name);
            objParameter.Add("@HostName", objFilter.HostName);
            int iResult = objSqlHelper.ExecuteStoredProcedure(StoreProcedureName, ref objParameter);
            return iResult;
        }

        public int GSTR_RecoStatus_Update(GSTR1 objFilter)
        {
            string StoreProcedureName = "SP_GSTR_RecoStatus_Update";

            Dictionary<string, object> objParameter = new Dictionary<string, object>();
            objParameter.Add("@GST_Trans_Ids", objFilter.GST_Trans_Ids);
            objParameter.Add("@GSP_Portal_RecoStatus_Id", objFilter.GSP_Portal_RecoStatus_Id);
            objParameter.Add("@GSP_Portal_RecoStatus_Remark", objFilter.GSP_Status_Remark);
            objParameter.Add("@UserName", objFilter.User_Name);
            objParameter.Add("@HostName", objFilter.HostName);
            objParameter.Add("@Status_Type", objFilter.Status_Type);
            objParameter.Add("@Reco_Status_Name", objFilter.Reco_Status_Name);
            objParameter.Add("@Reco_Type", objFilter.Reco_Type);
            int iResult = objSqlHelper.ExecuteStoredProcedure(StoreProcedureName, ref objParameter);
            return iResult;
        }
        /// <summary>
        /// Returns only the first table of the procedure's results. Further result sets are
        /// dropped, and a call that yields no result set fails at Tables[0].
        /// </summary>
        public DataTable GetQRCodeDetails(string GSTHeaderIDs, string UserName, string HostName)
        {
            // The database-qualified name with an empty schema part resolves to the default schema
            // of the Accounts database, whatever database the connection starts in.
            string StoreProcedureName = "Accounts..SP_GET_GSTDataForB2CQRCode";
            Dictionary<string, object> objParameter = new Dictionary<string, object>();
            objParameter.Add("@GST_Trans_Ids", GSTHeaderIDs);
            objParameter.Add("@Username", UserName);
            objParameter.Add("@Hostname", HostName);
            return objSqlHelper.GetMultipleResultSets(StoreProcedureName, objParameter).Tables[0];
        }
        /// <summary>
        /// Replaces the QR image of one transaction; bitmapBytes goes through as given.
        /// </summary>
        public int UpdateQRCodeDetails(int GSTTransId, byte[] bitmapBytes, string UserName, string HostName)
        {

            string StoreProcedureName = "SP_GST_Trans_Header_B2CQRCode_Update";
            Dictionary<string, object> objParameter = new Dictionary<string, object>();
            objParameter.Add("@GST_Trans_Id", GSTTransId);
            objParameter.Add("@SignedQRCode_Image", bitmapBytes);
            objParameter.Add("@UserName", UserName);
            objParameter.Add("@HostName", HostName);
            int iResult = objSqlHelper.ExecuteStoredProcedure(StoreProcedureName, ref objParameter);
            return iResult;
        }


        /// <summary>
        /// Returns every result set of the status procedure, filtered only by Status_Type, leaving
        /// the caller to pick tables.
        /// </summary>
        public DataSet GetGSTR_GSP_RECO_Status(GSTR1 objGSTR1)
        {
            string StoreProcedureName = "Accounts..SP_Web_GetGSTR_GSP_RECO_Status";

            Dictionary<string, object> objParameter = new Dictionary<string, object>();
            objParameter.Add("@Status_Type", objGSTR1.Status_Type);
            return objSqlHelper.GetMultipleResultSets(StoreProcedureName, objParameter);
        }


        /// <summary>
        /// Builds a paged browse query. A missing From_Date or To_Date becomes the fixed 1900/01/01
        /// value rather than DBNull, so the procedure always receives two dates.
        /// </summary>
        public DataSet GSTR1_Browse(GSTR1 objGSTR1)
        {
            string StoreProcedureName = "Accounts..SP_GST_GSTR1_Browse";

            Dictionary<string, object> objParameter = new Dictionary<string, object>();
            objParameter.Add("@Company_No", objGSTR1.Company_No);
            if (string.IsNullOrEmpty(objGSTR1.From_Date))
            {
                objParameter.Add("@From_Date", Convert.ToDateTime("1900/01/01"));
            }
            else
            {
                objParameter.Add("@From_Date", Convert.ToDateTime(objGSTR1.From_Date));
            }
            if (string.IsNullOrEmpty(objGSTR1.To_Date))
            {
                objParameter.Add("@To_Date", Convert.ToDateTime("1900/01/01"));
            }
            else
            {
                objParameter.Add("@To_Date", Convert.ToDateTime(objGSTR1.To_Date));
            }
            objParameter.Add("@State_Id", objGSTR1.State_Id);
            objParameter.Add("@GSP_Status_Id", objGSTR1.GSP_Status_Id);
            objParameter.Add("@Voucher_Posting_Status", objGSTR1.Voucher_Posting_Status);
            objParameter.Add("@User_Name", objGSTR1.User_Name);
            objParameter.Add("@PageIndex", objGSTR1.PageIndex);
            objParameter.Add("@PageSize", objGSTR1.PageSize);
            objParameter.Add("@Report_Type", objGSTR1.Report_Type);
            // A null SearchText is sent as an empty string; PageIndex and PageSize pass through
            // without range checks.
            objParameter.Add("@SearchText", objGSTR1.SearchText == null ? "" : objGSTR1.SearchText);
            return objSqlHelper.GetMultipleResultSets(StoreProcedureName, objParameter);
        }

        /// <summary>
        /// Takes the same parameters as GSTR1_Browse, built the same way, plus Is_PartyRegistered
        /// and Reco_Type; it also reads its filter from a GSTR1 object.
        /// </summary>
        public DataSet GSTR2_Browse(GSTR1 objGSTR1)
        {
            string StoreProcedureName = "Accounts..SP_GST_GSTR2_Browse";

            Dictionary<string, object> objParameter = new Dictionary<string, object>();
            objParameter.Add("@Company_No", objGSTR1.Company_No);
            if (string.IsNullOrEmpty(objGSTR1.From_Date))
            {
                objParameter.Add("@From_Date", Convert.ToDateTime("1900/01/01"));
            }
            else
            {
                objParameter.Add("@From_Date", Convert.ToDateTime(objGSTR1.From_Date));
            }
            if (string.IsNullOrEmpty(objGSTR1.To_Date))
            {
                objParameter.Add("@To_Date", Convert.ToDateTime("1900/01/01"));
            }
            else
            {
                objParameter.Add("@To_Date", Convert.ToDateTime(objGSTR1.To_Date));
            }
            objParameter.Add("@State_Id", objGSTR1.State_Id);
            objParameter.Add("@GSP_Status_Id", objGSTR1.GSP_Status_Id);
            objParameter.Add("@Voucher_Posting_Status", objGSTR1.Voucher_Posting_Status);
            objParameter.Add("@User_Name", objGSTR1.User_Name);
            objParameter.Add("@PageIndex", objGSTR1.PageIndex);
            objParameter.Add("@PageSize", objGSTR1.PageSize);
            objParameter.Add("@Report_Type", objGSTR1.Report_Type);
            objParameter.Add("@SearchText", objGSTR1.SearchText == null ? "" : objGSTR1.SearchText);
            objParameter.Add("@Is_PartyRegistered", objGSTR1.Is_PartyRegistered);
            objParameter.Add("@Reco_Type", objGSTR1.Reco_Type);
            return objSqlHelper.GetMultipleResultSets(StoreProcedureName, objParameter);
        }

        public List<List<object>> Get_GSTR1_JSON_Data(GSTR1 objGSTR1)
        {
            ListToDataTable objListToDataTable = new ListToDataTable();
            DataTable dt = objListToDataTable.ToDataTable<GSPGSTTransIdList>(objGSTR1.lstGSPGSTTransId);
            Dictionary<string, object> objParameter = new Dictionary<string, object>();

            objParameter.Add("@Company_No", objGSTR1.Company_No);
            if (string.IsNullOrEmpty(objGSTR1.From_Date))
            {
                objParameter.Add("@From_Date", Convert.ToDateTime("1900/01/01"));
            }
            else
            {
                objParameter.Add("@From_Date", Convert.ToDateTime(objGSTR1.From_Date));
            }
            if (string.IsNullOrEmpty(objGSTR1.To_Date))
            {
                objParameter.Add("@To_Date", Convert.ToDateTime("1900/01/01"));
            }
            else
            {
                objParameter.Add("@To_Date", Convert.ToDateTime(objGSTR1.To_Date));
            }
            objParameter.Add("@State_Id", objGSTR1.State_Id);

            objParameter.Add("@Voucher_Posting_Status", objGSTR1.Voucher_Posting_Status);
            objParameter.Add("@User_Name", objGSTR1.User_Name);
            objParameter.Add("@Typ_GSPGSTTransList", dt);
            // Two seeded lists this time: position 0 for outward invoice rows, position 1 for
            // their items.
            lst = new List<List<object>>();
            List<object> lstInvoices = new List<object>();
            List<object> lstItems = new List<object>();

            lstInvoices.Add(new GSTInvoiceOutwordData());
            lstItems.Add(new GstOutwardItem());

            lst.Add(lstInvoices);
            lst.Add(lstItems);


            string StoreProcedureName = "Accounts..SP_Get_GSTR1_JSON_Data";

            objSqlHelper.GetMultipleDataList(ref lst, StoreProcedureName, ref objParameter);
            return lst;
        }




        /// <summary>
        /// Mirrors Get_GSTR1_JSON_Data with the inward row types and procedure. The date fallbacks
        /// and the id-list table are built the same way.
        /// </summary>
        public List<List<object>> Get_GSTR2_JSON_Data(GSTR1 objGSTR1)
        {
            string StoreProcedureName = "Accounts..SP_Get_GSTR2_JSON_Data";

            ListToDataTable objListToDataTable = new ListToDataTable();
            DataTable dt = objListToDataTable.ToDataTable<GSPGSTTransIdList>(objGSTR1.lstGSPGSTTransId);
            Dictionary<string, object> objParameter = new Dictionary<string, object>();

            objParameter.Add("@Company_No", objGSTR1.Company_No);
            if (string.IsNullOrEmpty(objGSTR1.From_Date))
            {
                objParameter.Add("@From_Date", Convert.ToDateTime("1900/01/01"));
            }
            else
            {
                objParameter.Add("@From_Date", Convert.ToDateTime(objGSTR1.From_Date));
            }
            if (string.IsNullOrEmpty(objGSTR1.To_Date))
            {
                objParameter.Add("@To_Date", Convert.ToDateTime("1900/01/01"));
            }
            else
            {
                objParameter.Add("@To_Date", Convert.ToDateTime(objGSTR1.To_Date));
            }
            objParameter.Add("@State_Id", objGSTR1.State_Id);
            objParameter.Add("@Voucher_Posting_Status", objGSTR1.Voucher_Posting_Status);
            objParameter.Add("@User_Name", objGSTR1.User_Name);
            objParameter.Add("@Typ_GSPGSTTransList", dt);
            lst = new List<List<object>>();
            List<object> lstInvoices = new List<object>();
            List<object> lstItems = new List<object>();

            lstInvoices.Add(new GSTInvoiceInwordData());
            lstItems.Add(new GstInwardItem());

            lst.Add(lstInvoices);
            lst.Add(lstItems);
            objSqlHelper.GetMultipleDataList(ref lst, StoreProcedureName, ref objParameter);
            return lst;
        }
        /// <summary>
        /// Only the fourth result set (Tables[3]) is returned. The procedure must produce at least
        /// four result sets, otherwise the indexer throws.
        /// </summary>
        public DataTable GetGSTVoucherBrowserFilterMasters(int CompanyNo)
        {
            string StoreProcedureName = "Accounts..SP_Web_GetGSTVoucherBrowserFilterMasters";
            Dictionary<string, object> objParameter = new Dictionary<string, object>();
            objParameter.Add("@CompanyNo", CompanyNo);
            return objSqlHelper.GetMultipleResultSets(StoreProcedureName, objParameter).Tables[3];
        }

        /// <summary>
        /// Returns the first table of error-log rows for the four keys that the delete and insert
        /// methods above also use.
        /// </summary>
        public DataTable GetGST_JSON_Validate_ErrorLog(int GST_Trans_Id, int Acc_year, int GUID, int GST_Error_Log_Type)
        {
            string StoreProcedureName = "Accounts..SP_Web_GetGST_JSON_Validate_ErrorLog";
            Dictionary<string, object> objParameter = new Dictionary<string, object>();
            objParameter.Add("@GST_Trans_Id", GST_Trans_Id);
            objParameter.Add("@Acc_year", Acc_year);
            objParameter.Add("@GUID", GUID);
            objParameter.Add("@GST_Error_Log_Type", GST_Error_Log_Type);
            return objSqlHelper.GetMultipleResultSets(StoreProcedureName, objParameter).Tables[0];
        }
    }
}
