/*
 * Data access for remark masters, remark details and tags on the contracting database. Each method
 * builds a parameter dictionary for one stored procedure and runs it through the instance's single
 * SqlHelper. Reads return typed lists from GetSingleDataList, and writes return
 * ExecuteStoredProcedure's integer unchanged. Detail rows are first turned into a DataTable by
 * ListToDataTable and sent as one parameter.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Data.SqlClient;
using CyreVan.TermsAndCondition;

namespace DataAccessLayer
{
    public class TermsAndConditionDL
    {
        /// <summary>
        /// Built once per instance in the constructor on PelnoZo.ContractingConnectionString.
        /// </summary>
        SqlHelper objSqlHelper;
        public TermsAndConditionDL()
        {
            objSqlHelper = new SqlHelper(PelnoZo.ContractingConnectionString);
        }

        /// <summary>
        /// Head_Ids is passed as one string value and is not split or checked here.
        /// </summary>
        public List<RemarkMasterDetails> GetRemarkMasterDetails(int RemarkType, int RefId, int GUID, string Head_Ids)
        {
            string StoreProcedureName = "SP_Web_GetRemarkMasterDetailsWithParameter";

            Dictionary<string, object> objParameter = new Dictionary<string, object>();
            objParameter.Add("@Type", RemarkType);
            objParameter.Add("@Ref_ID", RefId);
            objParameter.Add("@GUID", GUID);
            objParameter.Add("@Head_Ids", Head_Ids);
            return objSqlHelper.GetSingleDataList<RemarkMasterDetails>(StoreProcedureName, ref objParameter);
        }

        /// <summary>
        /// Returns the same row type as GetRemarkMasterDetails, but from a different procedure and
        /// without Head_Ids. Note the argument order: GUID comes before Ref_Id.
        /// </summary>
        public List<RemarkMasterDetails> GetRemarkMasterCategoryList(int RemarkType, int GUID, int Ref_Id)
        {
            string StoreProcedureName = "SP_Web_GetRemarkMasterDetailsForAll";

            Dictionary<string, object> objParameter = new Dictionary<string, object>();
            objParameter.Add("@Type", RemarkType);
            objParameter.Add("@GUID", GUID);
            objParameter.Add("@Ref_Id", Ref_Id);
            return objSqlHelper.GetSingleDataList<RemarkMasterDetails>(StoreProcedureName, ref objParameter);
        }

        public int SaveRemarkMaster(RemarkMasterFilter objFilter)
        {
            string StoreProcedureName = "SP_Remark_Master_InsertUpdate";

            Dictionary<string, object> objParameter = new Dictionary<string, object>();

            objParameter.Add("@Header_ID", objFilter.Header_ID);
            objParameter.Add("@Header_Name", objFilter.Header_Name);
            objParameter.Add("@Parent_ID", objFilter.MasterID);
            // Today's date with the time cut off. The current time is formatted as year-month-day
            // and parsed back, so the parameter carries midnight of the current local day.
            objParameter.Add("@date", Convert.ToDateTime(DateTime.Now.ToString("yyyy-MM-dd")));
            objParameter.Add("@Type", objFilter.RemarkType);
            objParameter.Add("@Status", objFilter.Status);
            objParameter.Add("@GUID", objFilter.GUID);
            objParameter.Add("@UserName", objFilter.UserName);
            objParameter.Add("@HostName", objFilter.HostName);

            return objSqlHelper.ExecuteStoredProcedure(StoreProcedureName, ref objParameter);
        }

        public int DeleteRemarkMaster(RemarkMasterFilter objFilter)
        {
            string StoreProcedureName = "Sp_Remark_Delete";

            Dictionary<string, object> objParameter = new Dictionary<string, object>();

            objParameter.Add("@Remark_id", objFilter.Header_ID);

            return objSqlHelper.ExecuteStoredProcedure(StoreProcedureName, ref objParameter);
        }

        /// <summary>
        /// Lists the tags for one remark type, mapped onto TagList.
        /// </summary>
        public List<TagList> GetTagList(int RemarkType)
        {
            string StoreProcedureName = "SP_Web_GetTagsList";

            Dictionary<string, object> objParameter = new Dictionary<string, object>();
            objParameter.Add("@Type", RemarkType);
            return objSqlHelper.GetSingleDataList<TagList>(StoreProcedureName, ref objParameter);
        }

        public int RemarkMasterSequence(SequenceFilter objFilter)
        {
            string StoreProcedureName = "SP_Remark_Master_Sequencing";

            Dictionary<string, object> objParameter = new Dictionary<string, object>();
            objParameter.Add("@GUID", objFilter.GUID);
            objParameter.Add("@Type", objFilter.RemarkType);
            objParameter.Add("@Header_Id", objFilter.Header_Id);
            objParameter.Add("@Child_List", objFilter.Child_Ids);
            return objSqlHelper.ExecuteStoredProcedure(StoreProcedureName, ref objParameter);
        }

        public int RemarkDetailInsertUpdate(RemarkDetails objFilter)
        {
            string StoreProcedureName = "SP_Web_RemarkDetail_InsertUpdate";

            ListToDataTable objListToDataTable = new ListToDataTable();
            DataTable dtRemarkDetails = objListToDataTable.ToDataTable<RemarkDetailsData>(objFilter.lstData);

            Dictionary<string, object> objParameter = new Dictionary<string, object>();
            objParameter.Add("@typRD", dtRemarkDetails);
            objParameter.Add("@UserName", objFilter.UserName);
            objParameter.Add("@HostName", objFilter.HostName);
            return objSqlHelper.ExecuteStoredProcedure(StoreProcedureName, ref objParameter);
        }

        /// <summary>
        /// Has the same parameter shape as RemarkDetailInsertUpdate; only the procedure name
        /// differs.
        /// </summary>
        public int RemarkDetailDelete(RemarkDetails objFilter)
        {
            string StoreProcedureName = "SP_Web_RemarkDetail_Delete";

            ListToDataTable objListToDataTable = new ListToDataTable();
            DataTable dtRemarkDetails = objListToDataTable.ToDataTable<RemarkDetailsData>(objFilter.lstData);

            Dictionary<string, object> objParameter = new Dictionary<string, object>();
            objParameter.Add("@typRD", dtRemarkDetails);
            objParameter.Add("@UserName", objFilter.UserName);
            objParameter.Add("@HostName", objFilter.HostName);
            return objSqlHelper.ExecuteStoredProcedure(StoreProcedureName, ref objParameter);
        }
    }
}
