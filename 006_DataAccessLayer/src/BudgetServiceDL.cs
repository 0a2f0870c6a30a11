/*
 * Checks and records budget use against three databases, each reached through its own SqlHelper.
 * Configuration, balance, header and consumption calls go to engineering; POD, purchase bill,
 * requisition and GRNWOPO checks go to purchase; and WOD and RA bill checks go to contracting. The
 * read methods return the first table of the procedure's result, and the two config methods wrap
 * it in a BudgetLockResponse. Each ValidatedForBudget or ValidateForBudget method runs a stored
 * procedure and reports only whether it completed. A SqlException, including an error the
 * procedure raises, becomes IsSuccess false with the server message as ClientMessage. The helpers
 * are made once in the constructor and kept for the object's life.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Data.SqlClient;
using HighriseResponse;
using CyreVan;
using CyreVan.BudgetManagement;

namespace DataAccessLayer
{
    public class BudgetServiceDL
    {
        //variable declaration
        private SqlHelper objSqlHelperPurchase;
        private SqlHelper objSqlHelperContracting;
        private SqlHelper objSqlHelperEngineering;
        /// <summary>
        /// All three connection strings are read here, so a missing entry for any of them makes
        /// construction fail even if only one database is later used.
        /// </summary>
        public BudgetServiceDL()
        {
            objSqlHelperPurchase = new SqlHelper(PelnoZo.PurchaseConnectionString);
            objSqlHelperContracting = new SqlHelper(PelnoZo.ContractingConnectionString);
            objSqlHelperEngineering = new SqlHelper(PelnoZo.EngineeringConnectionString);
        }

        public BudgetLockResponse GetBudgetConfig(int Project_Id)
        {
            // Value reported when the procedure gives no row or no table.
            int Use_BudgetLock = 0;
            BudgetLockResponse objBudgetLockResponse = new BudgetLockResponse();

            try
            {
                DataTable dt;

                string sp = "SP_web_ISUse_BudgetLock";
                Dictionary<string, object> parameters = new Dictionary<string, object>();
                parameters.Add("@Project_Id", Project_Id);

                // Example: a first row with Use_BudgetLock 1 gives IsSuccess true and
                // Use_BudgetLock 1. No row, or a null table, gives IsSuccess true and 0, so a
                // project without a row reads the same as one set to 0.
                dt = objSqlHelperEngineering.GetMultipleResultSets(sp, parameters).Tables[0];

                if (dt != null)
                {
                    if (dt.Rows.Count > 0)
                    {
                        objBudgetLockResponse.IsSuccess = true;
                        objBudgetLockResponse.ClientMessage = "";
                        objBudgetLockResponse.Use_BudgetLock = Convert.ToInt32(dt.Rows[0]["Use_BudgetLock"]);
                    }
                    else
                    {
                        objBudgetLockResponse.IsSuccess = true;
                        objBudgetLockResponse.ClientMessage = "";
                        objBudgetLockResponse.Use_BudgetLock = Use_BudgetLock;
                    }
                }
                else
                {
                    objBudgetLockResponse.IsSuccess = true;
                    objBudgetLockResponse.ClientMessage = "";
                    objBudgetLockResponse.Use_BudgetLock = Use_BudgetLock;
                }
            }
            catch (Exception ex)
            {
                // Any exception, not only a SQL error, lands here, and Use_BudgetLock is left as
                // the response object set it, so IsSuccess is the field to read first.
                objBudgetLockResponse.IsSuccess = false;
                objBudgetLockResponse.ClientMessage = ex.Message;
            }
            return objBudgetLockResponse;
        }

        public BudgetLockResponse GetCompanyBudgetConfig(int Company_No)
        {
            int Use_BudgetLock = 0;
            BudgetLockResponse objBudgetLockResponse = new BudgetLockResponse();

            try
            {
                DataTable dt;

                string sp = "SP_web_checkCompanyUseBudgetConfig";
                Dictionary<string, object> parameters = new Dictionary<string, object>();
                parameters.Add("@Company_No", Company_No);

                // Unlike GetBudgetConfig, no row or a null table here gives IsSuccess false with
                // Use_BudgetLock 0 and an empty ClientMessage. An exception also gives IsSuccess
                // false but carries its message, so the message is what separates the two cases.
                dt = objSqlHelperEngineering.GetMultipleResultSets(sp, parameters).Tables[0];

                if (dt != null)
                {
                    if (dt.Rows.Count > 0)
                    {
                        objBudgetLockResponse.IsSuccess = true;
                        objBudgetLockResponse.ClientMessage = "";
                        objBudgetLockResponse.Use_BudgetLock = Convert.ToInt32(dt.Rows[0]["Use_BudgetLock"]);
                    }
                    else
                    {
                        objBudgetLockResponse.IsSuccess = false;
                        objBudgetLockResponse.ClientMessage = "";
                        objBudgetLockResponse.Use_BudgetLock = Use_BudgetLock;
                    }
                }
                else
                {
                    objBudgetLockResponse.IsSuccess = false;
                    objBudgetLockResponse.ClientMessage = "";
                    objBudgetLockResponse.Use_BudgetLock = Use_BudgetLock;
                }
            }
            catch (Exception ex)
            {
                objBudgetLockResponse.IsSuccess = false;
                objBudgetLockResponse.ClientMessage = ex.Message;
            }
            return objBudgetLockResponse;
        }

        /// <summary>
        /// BudgetHeadIds is sent unchanged as one string; any parsing of it happens in the
        /// procedure.
        /// </summary>
        public DataTable GetBudgetBalance(string BudgetHeadIds)
        {
            DataTable dt;
            string sp = "SP_GetWBSBudgetDetails";
            Dictionary<string, object> parameters = new Dictionary<string, object>();
            parameters.Add("@BudgetHeadIds", BudgetHeadIds);

            dt = objSqlHelperEngineering.GetMultipleResultSets(sp, parameters).Tables[0];

            return dt;
        }
        /// <summary>
        /// Returns the first table for the project and task pair, with no row check.
        /// </summary>
        public DataTable GetBudgetHeader(int ProjNo, int TaskNo)
        {
            DataTable dt;
            string sp = "SP_Web_GetBudgetHeader";
            Dictionary<string, object> parameters = new Dictionary<string, object>();
            parameters.Add("@ProjNo", ProjNo);
            parameters.Add("@TaskNo", TaskNo);

            dt = objSqlHelperEngineering.GetMultipleResultSets(sp, parameters).Tables[0];

            return dt;
        }
        /// <summary>
        /// Succeeds when the procedure runs without a SqlException. The integer
        /// ExecuteStoredProcedure returns is discarded, so a failed check is only seen if it raises
        /// an error. Exceptions of other types are not caught and reach the caller.
        /// </summary>
        public BaseResponse PODValidatedForBudget(int ProjNo, string REQIDs, decimal POD_NetAmt, decimal POD_Qty)
        {
            BaseResponse objBaseRes = new BaseResponse();
            try
            {
                string sp = "SP_PODValidatedForBudget";
                Dictionary<string, object> parameters = new Dictionary<string, object>();
                parameters.Add("@ProjNo", ProjNo);
                parameters.Add("@REQIDs", REQIDs);
                parameters.Add("@POD_NetAmt", POD_NetAmt);
                parameters.Add("@POD_Qty", POD_Qty);

                objSqlHelperPurchase.ExecuteStoredProcedure(sp, ref parameters, null);
                objBaseRes.IsSuccess = true;
                objBaseRes.ClientMessage = "";
            }
            catch (SqlException ex)
            {
                objBaseRes.IsSuccess = false;
                objBaseRes.ClientMessage = ex.Message;
            }
            return objBaseRes;
        }
        /// <summary>
        /// Same pass-or-error contract as PODValidatedForBudget, on the purchase database, for one
        /// purchase bill identified by project and bill number.
        /// </summary>
        public BaseResponse PurchaseBill_ValidatedForBudget(int ProjNo, int Pur_BillNo)
        {
            BaseResponse objBaseRes = new BaseResponse();
            try
            {
                string sp = "SP_PurchaseBill_ValidatedForBudget";
                Dictionary<string, object> parameters = new Dictionary<string, object>();
                parameters.Add("@ProjNo", ProjNo);
                parameters.Add("@Pur_BillNo", Pur_BillNo);

                objSqlHelperPurchase.ExecuteStoredProcedure(sp, ref parameters, null);
                objBaseRes.IsSuccess = true;
                objBaseRes.ClientMessage = "";
            }
            catch (SqlException ex)
            {
                objBaseRes.IsSuccess = false;
                objBaseRes.ClientMessage = ex.Message;
            }
            return objBaseRes;
        }
        /// <summary>
        /// Same pass-or-error contract, run on the contracting database with the amount and date
        /// passed in.
        /// </summary>
        public BaseResponse WODValidatedForBudget(int ProjNo, int TaskNo, decimal WO_Amt, DateTime WO_Date)
        {
            BaseResponse objBaseRes = new BaseResponse();
            try
            {
                string sp = "SP_WODValidatedForBudget";
                Dictionary<string, object> parameters = new Dictionary<string, object>();
                parameters.Add("@ProjNo", ProjNo);
                parameters.Add("@Pur_BillNo", TaskNo);
                parameters.Add("@WO_Amt", WO_Amt);
                parameters.Add("@WO_Date", WO_Date);

                objSqlHelperContracting.ExecuteStoredProcedure(sp, ref parameters, null);
                objBaseRes.IsSuccess = true;
                objBaseRes.ClientMessage = "";
            }
            catch (SqlException ex)
            {
                objBaseRes.IsSuccess = false;
                objBaseRes.ClientMessage = ex.Message;
            }
            return objBaseRes;
        }


        /// <summary>
        /// Records one row on the engineering database from the fields of the given object. No id
        /// is returned; success means only that the procedure completed. A null argument throws
        /// NullReferenceException inside the try, but the catch handles only SqlException, so the
        /// error reaches the caller.
        /// </summary>
        public BaseResponse ConsumeBudget(BudgetConsumeRecovery _BudgetConsumeRecovery)
        {
            BaseResponse objBaseRes = new BaseResponse();
            try
            {
                string sp = "SP_AddBudgetConsumeRecovery";
                Dictionary<string, object> parameters = new Dictionary<string, object>();
                parameters.Add("@TaskNo", _BudgetConsumeRecovery.TaskNo);
                parameters.Add("@Amount", _BudgetConsumeRecovery.Amount);
                parameters.Add("@Ref_Type", _BudgetConsumeRecovery.Ref_Type);
                parameters.Add("@Ref_Id", _BudgetConsumeRecovery.Ref_Id);
                parameters.Add("@Remark", _BudgetConsumeRecovery.Remark);
                parameters.Add("@UserName", _BudgetConsumeRecovery.UserName);
                parameters.Add("@CompName", _BudgetConsumeRecovery.CompName);
                parameters.Add("@WB_Id", _BudgetConsumeRecovery.WB_Id);

                objSqlHelperEngineering.ExecuteStoredProcedure(sp, ref parameters, null);
                objBaseRes.IsSuccess = true;
                objBaseRes.ClientMessage = "";
            }
            catch (SqlException ex)
            {
                objBaseRes.IsSuccess = false;
                objBaseRes.ClientMessage = ex.Message;
            }
            return objBaseRes;
        }

        /// <summary>
        /// RA bill check on the contracting database, with the same pass-or-error contract as the
        /// other validations.
        /// </summary>
        public BaseResponse RABill_ValidatedForBudget(int ProjNo, int RA_BillNo)
        {
            BaseResponse objBaseRes = new BaseResponse();
            try
            {
                string sp = "SP_RABill_ValidatedForBudget";
                Dictionary<string, object> parameters = new Dictionary<string, object>();
                parameters.Add("@ProjNo", ProjNo);
                parameters.Add("@Pur_BillNo", RA_BillNo);

                objSqlHelperContracting.ExecuteStoredProcedure(sp, ref parameters, null);
                objBaseRes.IsSuccess = true;
                objBaseRes.ClientMessage = "";
            }
            catch (SqlException ex)
            {
                objBaseRes.IsSuccess = false;
                objBaseRes.ClientMessage = ex.Message;
            }
            return objBaseRes;
        }

        /// <summary>
        /// Checks one material and quantity under a parent budget on the purchase database.
        /// IsSuccess false carries the SQL error text in ClientMessage.
        /// </summary>
        public BaseResponse RequisitionHeader_ValidateForBudget(int Project_Id, int Material_Id, decimal Qty, int Parent_Budget_Id)
        {
            BaseResponse objBaseRes = new BaseResponse();
            try
            {
                string sp = "SP_RequisitionHeader_ValidateForBudget";
                Dictionary<string, object> parameters = new Dictionary<string, object>();
                parameters.Add("@Project_Id", Project_Id);
                parameters.Add("@Material_Id ", Material_Id);
                parameters.Add("@Qty", Qty);
                parameters.Add("@Parent_Budget_Id", Parent_Budget_Id);

                objSqlHelperPurchase.ExecuteStoredProcedure(sp, ref parameters, null);
                objBaseRes.IsSuccess = true;
                objBaseRes.ClientMessage = "";
            }
            catch (SqlException ex)
            {
                objBaseRes.IsSuccess = false;
                objBaseRes.ClientMessage = ex.Message;
            }
            return objBaseRes;
        }

        /// <summary>
        /// Works like the requisition check on the purchase database, but sends an amount instead
        /// of a quantity.
        /// </summary>
        public BaseResponse GRNWOPO_ValidateForBudget(int Project_Id, int Material_Id, decimal Amount, int Parent_Budget_Id)
        {
            BaseResponse objBaseRes = new BaseResponse();
            try
            {
                string sp = "SP_GRNWOPO_ValidateForBudget";
                Dictionary<string, object> parameters = new Dictionary<string, object>();
                parameters.Add("@Project_Id", Project_Id);
                parameters.Add("@Material_Id ", Material_Id);
                parameters.Add("@Amount", Amount);
                parameters.Add("@Parent_Budget_Id", Parent_Budget_Id);

                objSqlHelperPurchase.ExecuteStoredProcedure(sp, ref parameters, null);
                objBaseRes.IsSuccess = true;
                objBaseRes.ClientMessage = "";
            }
            catch (SqlException ex)
            {
                objBaseRes.IsSuccess = false;
                objBaseRes.ClientMessage = ex.Message;
            }
            return objBaseRes;
        }
    }
}
