/*
 * Reads subscribed modules and patch release details, and records the outcome of applying a patch,
 * all through stored procedures on the admin connection. Each method maps its filter's fields into
 * an @-named parameter dictionary for SqlHelper.
 */
using CyreVan.Patch;
using System.Collections.Generic;

namespace DataAccessLayer
    {
    public class UpdatePatchDL
    {
        SqlHelper objSqlHelper;

        public UpdatePatchDL()
        {
            objSqlHelper = new SqlHelper(PelnoZo.AdminToolConnectionString);
        }
        /// <summary>
        /// Funtion to get the subscribed modules
        /// </summary>
        /// <param name="objFilter"></param>
        /// <returns></returns>
        public List<ModuleMaster> GetSubscribedModuleList(PatchFilter objFilter)
        {
            Dictionary<string, object> dct = new Dictionary<string, object>();
            dct.Add("@GUID", objFilter.GUID);
            dct.Add("@RoleId", objFilter.RoleId);
            return objSqlHelper.GetSingleDataList<ModuleMaster>("SP_Web_GetSubscribedModules", ref dct);
        }
        /// <summary>
        /// Function to get the patch release details
        /// </summary>
        /// <param name="objFilter"></param>
        /// <returns></returns>
        public List<PatchRelease> GetPatchReleaseDetails(PatchFilter objFilter)
        {
            Dictionary<string, object> dct = new Dictionary<string, object>();
            dct.Add("@GUID", objFilter.GUID);
            dct.Add("@Module_Id", objFilter.Module_Id);
            // A null search text is sent as an empty string rather than as null; the page index
            // and size go through unchanged.
            dct.Add("@Search_Criteria", objFilter.Search_Criteria == null ? "" : objFilter.Search_Criteria);
            dct.Add("@PageIndex", objFilter.PageIndex);
            dct.Add("@PageSize", objFilter.PageSize);
            // If the procedure returns a second result set, its first value is attached to the
            // returned list as its total record count.
            return objSqlHelper.GetSingleDataList<PatchRelease>("SP_Web_GetPatchReleaseDetails", ref dct);
        }
        /// <summary>
        /// Function to save the patch application status
        /// </summary>
        /// <param name="objFilter"></param>
        /// <returns></returns>
        public int SavePatchApplication(PatchApplicationFilter objFilter)
        {
            Dictionary<string, object> dct = new Dictionary<string, object>();
            List<string> outPara = new List<string>();
            dct.Add("@Release_Id", objFilter.PatchRelease_Id);
            dct.Add("@Application_By", objFilter.Application_By);
            dct.Add("@Status", objFilter.Status);
            // A null remark is sent as an empty string, as with the search text above.
            dct.Add("@Remark", objFilter.Remark == null ? "" : objFilter.Remark);
            // No output parameters are passed. The result is the affected-row count from the
            // three-argument overload, which also runs with that overload's longer timeout.
            return objSqlHelper.ExecuteStoredProcedure("SP_Web_Patch_Application_InsertUpdate", ref dct, null);
        }      
    
    }
}
