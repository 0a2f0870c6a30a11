/*
 * Runs WBS task and library lookups by copying filter object fields into named parameters and
 * calling stored procedures through one shared SqlHelper. The helper is created once per instance
 * in the constructor, so every method uses the same connection string. Each method builds a fresh
 * parameter dictionary, names a procedure with a three-part database..procedure reference, and
 * returns the helper's typed list result. No call order is required between methods.
 */
using CyreVan;
using System.Collections.Generic;
using System.Data.SqlClient;
namespace DataAccessLayer
{
    public class WBSServicesDL
    {

        /// <summary>
        /// Shared by all query methods and assigned only in the constructor.
        /// </summary>
        SqlHelper objSqlHelper;
        public WBSServicesDL()
        {
            objSqlHelper = new SqlHelper(PelnoZo.PurchaseConnectionString);
        }

        public List<WBSTree> GetTaskListFromTaskTb(WBSTree objFilter)
        {

            // Keys must match the stored procedure's parameter names, including the @ prefix.
            Dictionary<string, object> dic = new Dictionary<string, object>();
            
            dic.Add("@projectNo", objFilter.ProjectId);
            dic.Add("@parentTaskNo", objFilter.TASKNO);
            
            // Unlike the other methods, this one targets the HighrisePurchase database, though it
            // still uses the same connection string.
            return objSqlHelper.GetSingleDataList<WBSTree>("HighrisePurchase..SP_Web_GetTaskListFromTaskTbl", ref dic);
        }

        public List<WBSTree> TaskSearchTree(WBSTree objFilter)
        {
            Dictionary<string, object> dic = new Dictionary<string, object>();

            dic.Add("@projectNo", objFilter.ProjectId);
            dic.Add("@Tree_Id", objFilter.Tree_Id);

            return objSqlHelper.GetSingleDataList<WBSTree>("HighriseEngineering..SP_Web_TaskSearch", ref dic);
        }

        public List<WBSTree> GetWBSTaskList_Search(WBSTree objFilter)
        {
            Dictionary<string, object> dic = new Dictionary<string, object>();


            dic.Add("@projectNo", objFilter.ProjectId);
            dic.Add("@Task_Name", objFilter.TASKNM);

            return objSqlHelper.GetSingleDataList<WBSTree>("HighriseEngineering..SP_Web_GetWBSTaskList_Search", ref dic);
        }

        public List<WBSLibData> WBSTreeCommonService(WBSTreeFilter objFilter)
        {
            Dictionary<string, object> dic = new Dictionary<string, object>();

            dic.Add("@Lib_No", objFilter.Lib_No);
            dic.Add("@Parent_Id", objFilter.Parent_Id);
            dic.Add("@GUID", objFilter.GUID);
            dic.Add("@LibraryType", objFilter.LibraryType);
            // A null item name is sent as an empty string, so this parameter always has a value.
            dic.Add("@Lib_ItemName", objFilter.Lib_ItemName== null?"":objFilter.Lib_ItemName);

            return objSqlHelper.GetSingleDataList<WBSLibData>("HighriseEngineering..SP_Web_GetAllLibrary_Library_Wise", ref dic);
        }

        public List<WBSLibData> GetRequirementForTaskAndLibrary(WBSTreeFilter objFilter)
        {
            Dictionary<string, object> dic = new Dictionary<string, object>();

            dic.Add("@Lib_No", objFilter.Lib_No);
            dic.Add("@TaskNo", objFilter.TaskNo);
            dic.Add("@Taskfor", objFilter.Taskfor);

            return objSqlHelper.GetSingleDataList<WBSLibData>("HighriseEngineering..SP_Web_GetRequirementForTaskAndLibrary", ref dic);
        }
    }
}
