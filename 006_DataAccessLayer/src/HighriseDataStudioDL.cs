/*
 * A single read: GetDetailForDataStudio passes a GUID as the only parameter and returns the
 * procedure's whole DataSet, leaving the caller to choose tables.
 */
using System.Collections.Generic;
using System.Data;
using System.Data.SqlClient;

namespace DataAccessLayer
{
    /// <summary>
    /// Data-studio token transactions, read through one SqlHelper on the HighriseCustom connection
    /// string.
    /// </summary>
    public class HighriseDataStudioDL
    {
        SqlHelper objSqlHelper;

        public HighriseDataStudioDL()
        {
            // Each instance builds its own helper.
            objSqlHelper = new SqlHelper(PelnoZo.HighriseCustomConnectionString);
        }

        public DataSet GetDetailForDataStudio(int GUID)
        {
            string StoreProcedureName = "SP_DS_GetTokenTransactions";

            Dictionary<string, object> objParameter = new Dictionary<string, object>();
            objParameter.Add("@GUID", GUID);
            return objSqlHelper.GetMultipleResultSets(StoreProcedureName, objParameter);
        }
    }
}
