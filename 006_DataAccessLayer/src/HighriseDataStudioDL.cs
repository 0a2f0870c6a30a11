using System.Collections.Generic;
using System.Data;
using System.Data.SqlClient;

namespace DataAccessLayer
{
    /// <summary>
    /// Each GSPDL instance owns one SqlHelper on the account connection string; the lst field is
    /// overwritten by every list-returning call, so one instance should not serve concurrent
    /// requests.
    /// </summary>
    public class HighriseDataStudioDL
    {
        SqlHelper objSqlHelper;

        public HighriseDataStudioDL()
        {
            objSqlHelper = new SqlHelper(PelnoZo.HighriseCustomConnectionString);
        }

        /// <summary>
        /// Calls SP_DS_GetTokenTransactions on the custom connection and returns every result set
        /// it produces, unshaped, for the caller to index.
        /// </summary>
        public DataSet GetDetailForDataStudio(int GUID)
        {
            string StoreProcedureName = "SP_DS_GetTokenTransactions";

            Dictionary<string, object> objParameter = new Dictionary<string, object>();
            objParameter.Add("@GUID", GUID);
            return objSqlHelper.GetMultipleResultSets(StoreProcedureName, objParameter);
        }
    }
}
