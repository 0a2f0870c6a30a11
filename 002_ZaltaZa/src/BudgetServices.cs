/*
 * Reads and consumes project budgets. Each method creates a BudgetServiceDL, takes a DataTable or
 * a ready-made response from it, and maps rows into entity objects. Exceptions are caught and
 * returned as IsSuccess false with the exception message as ClientMessage. The two
 * GetBudgetBalance overloads share one data call but return different shapes: a list with one
 * entity per row, or a single entity. The ConsumeBudget overloads skip entries without a positive
 * WB_Id, and the list version stops at the first entry the data layer rejects.
 */
using CyreVan.BudgetManagement;
using HighriseResponse;
using System;
using System.Collections.Generic;
using System.Data;
using DataAccessLayer;

namespace ZaltaZa
{
    public class BudgetServices:IBudgetServices
    {
        /// <summary>
        /// Returns a fixed version string; string.Format with no arguments just returns the text.
        /// </summary>
        public string getVersion()
        {
            return string.Format("Highrise BudgetServices Version : 23.01.02");
        }
        
        public BudgetHeaderResponse GetBudgetHeader(int ProjNo, int TaskNo)
        {
            BudgetHeaderResponse response = new BudgetHeaderResponse();
            List<BudgetHeaderEntity> ilstBudgetHead = new List<BudgetHeaderEntity>();
            BudgetServiceDL BudgetService = new BudgetServiceDL();
            try
            {
                DataTable dt = BudgetService.GetBudgetHeader(ProjNo, TaskNo);

                // Each row becomes one BudgetHeaderEntity; a DBNull WB_Id makes Convert.ToInt32
                // throw InvalidCastException, which fails the whole call rather than skipping the
                // row.
                for (int i = 0; i < dt.Rows.Count; i++)
                {
                    BudgetHeaderEntity _BudgetHeaderEntity = new BudgetHeaderEntity();
                    _BudgetHeaderEntity.Wb_Id = Convert.ToInt32(dt.Rows[i]["WB_Id"]);
                    _BudgetHeaderEntity.TaskNm = dt.Rows[i]["TaskNm"].ToString();
                    
                    ilstBudgetHead.Add(_BudgetHeaderEntity);
                }

                // The list is assigned only after every row converts, so a failure leaves
                // lstBudgetHeader unassigned by this method.
                response.lstBudgetHeader = ilstBudgetHead;
                response.IsSuccess = true;
                response.ClientMessage = "";
                    
                }
                catch (Exception ex)
                {
                    response.IsSuccess = false;
                    response.ClientMessage = ex.Message;
                }
                return response;            
        }

        public BudgetBalanceResponse GetBudgetBalance(string BudgetHeadId)
        {
            BudgetBalanceResponse response = new BudgetBalanceResponse();
            List<BalanceBudgetEntity> lstBalanceBudget = new List<BalanceBudgetEntity>();
            BudgetServiceDL BudgetService = new BudgetServiceDL();
            try
            {
                // BudgetHeadId is passed as a string; the int overload below converts its argument
                // and calls the same data method.
                DataTable dt = BudgetService.GetBudgetBalance(BudgetHeadId);

                for (int i = 0; i < dt.Rows.Count; i++)
                {
                    BalanceBudgetEntity _BalanceBudgetEntity = new BalanceBudgetEntity();
                    _BalanceBudgetEntity.Wb_Id = Convert.ToInt32(dt.Rows[i]["WB_Id"]);
                    _BalanceBudgetEntity.Release_Balance_Budget = Convert.ToDecimal(dt.Rows[i]["Release_Balance_Budget"]);
                    // A null or unparsable balance or date throws here, and the catch reports the
                    // failure for the whole list.
                    _BalanceBudgetEntity.ValidTill_Date = Convert.ToDateTime(dt.Rows[i]["ValidTill_Date"]);
                     
                    lstBalanceBudget.Add(_BalanceBudgetEntity);
                }

                response.lstBalanceBudget = lstBalanceBudget;
                response.IsSuccess = true;
                response.ClientMessage = "";

            }
            catch (Exception ex)
            {
                response.IsSuccess = false;
                response.ClientMessage = ex.Message;
            }
            return response;  
        }

        /// <summary>
        /// Returns one entity instead of a list: every row overwrites the same object, so with rows
        /// for WB_Ids 3 then 8 the result holds the values of 8. With no rows the loop never runs
        /// and IsSuccess and ClientMessage keep their initial values.
        /// </summary>
        public BalanceBudgetEntity GetBudgetBalance(int BudgetHeadId)
        {
            BalanceBudgetEntity _BalanceBudgetEntity = new BalanceBudgetEntity();
            BudgetServiceDL BudgetService = new BudgetServiceDL();
            try
            {
                DataTable dt = BudgetService.GetBudgetBalance(BudgetHeadId.ToString());

                for (int i = 0; i < dt.Rows.Count; i++)
                {                    
                    _BalanceBudgetEntity.Wb_Id = Convert.ToInt32(dt.Rows[i]["WB_Id"]);
                    _BalanceBudgetEntity.Release_Balance_Budget = Convert.ToDecimal(dt.Rows[i]["Release_Balance_Budget"]);
                    _BalanceBudgetEntity.ValidTill_Date = Convert.ToDateTime(dt.Rows[i]["ValidTill_Date"]);
                    _BalanceBudgetEntity.IsSuccess = true;
                    _BalanceBudgetEntity.ClientMessage = "";
                }
            }
            catch (Exception ex)
            {
                _BalanceBudgetEntity.IsSuccess = false;
                _BalanceBudgetEntity.ClientMessage = ex.Message;
            }
            return _BalanceBudgetEntity;
        }

        public BudgetLockResponse GetBudgetConfig(int ProjNo)
        {
            BudgetServiceDL BudgetServiceDL=new BudgetServiceDL();
            BudgetLockResponse response = new BudgetLockResponse();
            try
            {
                // The data layer builds the whole response; the object created above is used only
                // when this call throws, so the catch has something to fill in.
                response = BudgetServiceDL.GetBudgetConfig(ProjNo);
            }
            catch (Exception ex)
            {
                response.IsSuccess = false;
                response.ClientMessage = ex.Message;
            }
            return response;

        }       

        public BudgetLockResponse GetCompanyBudgetConfig(int Company_No)
        {
            BudgetServiceDL BudgetServiceDL = new BudgetServiceDL();
            BudgetLockResponse response = new BudgetLockResponse();
            try
            {
                // Same pattern as GetBudgetConfig, keyed by company number instead of project
                // number.
                response = BudgetServiceDL.GetCompanyBudgetConfig(Company_No);
            }
            catch (Exception ex)
            {
                response.IsSuccess = false;
                response.ClientMessage = ex.Message;
            }
            return response;

        }
        
        public BaseResponse ConsumeBudget(BudgetConsumeRecovery _BudgetConsumeRecovery)
        {
            BudgetServiceDL BudgetServiceDL = new BudgetServiceDL();
            BaseResponse response = new BaseResponse();
            try
            {
                // An entry whose WB_Id is not positive is not sent to the data layer and is
                // reported as success.
                if (_BudgetConsumeRecovery.WB_Id > 0)
                {
                    response = BudgetServiceDL.ConsumeBudget(_BudgetConsumeRecovery);
                }
                else
                {
                    response.IsSuccess = true;
                    response.ClientMessage = "Success";
                }
            }
            catch (Exception ex)
            {
                response.IsSuccess = false;
                response.ClientMessage = ex.Message;
            }
            return response;
        }

        public BaseResponse ConsumeBudget(List<BudgetConsumeRecovery> _lstBudgetConsumeRecovery)
        {
            BudgetServiceDL BudgetServiceDL = new BudgetServiceDL();
            BaseResponse response = new BaseResponse();
            try
            {

                // Entries are processed in order, and the first failed consume is thrown so the
                // catch reports its message; entries already consumed are not reversed here.
                // Example: WB_Ids 5, 0, 7 with 7 rejected gives a consume for 5, a skipped 0, then
                // IsSuccess false with the message for 7. Otherwise the result reflects only the
                // last entry, and an empty list returns the new BaseResponse untouched.
                foreach (BudgetConsumeRecovery _BudgetConsumeRecovery in _lstBudgetConsumeRecovery)
                {
                    if (_BudgetConsumeRecovery.WB_Id > 0)
                    {
                        response = BudgetServiceDL.ConsumeBudget(_BudgetConsumeRecovery);
                        if (response.IsSuccess == false)
                        {
                            throw new Exception(response.ClientMessage);
                        }
                    }
                    else
                    {
                        response.IsSuccess = true;
                        response.ClientMessage = "Success";
                    }
                }
            }
            catch (Exception ex)
            {
                response.IsSuccess = false;
                response.ClientMessage = ex.Message;
            }
            return response;
        }


    }
}
