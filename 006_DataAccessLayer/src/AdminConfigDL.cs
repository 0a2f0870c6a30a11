/*
 * Reads and writes admin-tool data through one SqlHelper built on the admin tool connection
 * string. It covers group lookup, license activation storage and lookup, and login validation.
 * Each method builds a name-to-value parameter dictionary and calls one stored procedure; the read
 * methods take the first table of the returned result.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Data.SqlClient;
using HighriseResponse;
using CyreVan;

namespace DataAccessLayer
{
        public class AdminConfigDL
    {
        //variable declaration
        private SqlHelper objSqlHelper;
        public AdminConfigDL()
        {
            // Get Admin Tool ConnectionString
            objSqlHelper = new SqlHelper(PelnoZo.AdminToolConnectionString);
        }

        /// <summary>
        /// Returns the GUID column of the first row for the given group code, or 0 when the table
        /// is null or has no rows. A DBNull GUID makes Convert.ToInt32 throw InvalidCastException
        /// rather than return 0.
        /// </summary>
        public int GetUserGroupByGUID(string Group_Code)
        {
            int ret = 0;
            DataTable dt;
            string sp = "SP_Web_GetGroupCode";
            Dictionary<string, object> parameters = new Dictionary<string, object>();
            parameters.Add("@Group_Code", Group_Code);
            dt = objSqlHelper.GetMultipleResultSets(sp, parameters).Tables[0];
            if (dt != null && dt.Rows.Count > 0)
            {
                ret = Convert.ToInt32(dt.Rows[0]["GUID"]);
            }
            return ret;
        }

        public int License_Activation_InsertUpdate(string License_Key, string Activation_Details )
        {
            // The "database..procedure" form leaves the schema to SQL Server's default, so this
            // call reaches the named database whatever the connection's own default database is.
            string sp = "H2kAdmin..Sp_License_Activation_InsertUpdate";
            Dictionary<string, object> parameters = new Dictionary<string, object>();
            parameters.Add("@License_Key", License_Key);
            parameters.Add("@Activation_Details", Activation_Details);
            return objSqlHelper.ExecuteStoredProcedure(sp, ref parameters, null);

        }

        public DataTable GetLicense_ActivationDetails(string Lic_Key)
        {
            string sp = "H2KAdmin..SP_Web_GetLicense_Activation";
            Dictionary<string, object> parameters = new Dictionary<string, object>();
            parameters.Add("@License_Key", Lic_Key);
            return objSqlHelper.GetMultipleResultSets(sp, parameters).Tables[0];
        }

        /// <summary>
        /// The first table is returned as it comes back, with no row check, so callers decide what
        /// an empty table means.
        /// </summary>
        public DataTable ValidateLogin(string UserName, string Password, string OrgCode)
        {
            string sp = "AdminTool..SP_Web_ValidateLogin";
            Dictionary<string, object> parameters = new Dictionary<string, object>();
            parameters.Add("@UserName", UserName);
            parameters.Add("@Password", Password);
            parameters.Add("@OrgCode", OrgCode);
            DataTable ds = new DataTable();
            ds = objSqlHelper.GetMultipleResultSets(sp, parameters).Tables[0];
            return ds;
        }


    }
}
