/*
 * Runs SQL Server stored procedures and SQL text over one SqlConnection per instance, and turns
 * the results into typed lists, DataSets, tables, scalars or row counts. Each public method opens
 * the connection if it is closed, builds a command from an @-named parameter dictionary, runs it
 * and closes the connection in a finally block, so calls on one instance run one after another.
 * Names in outParams get an output direction, and their values are written back into the same
 * dictionary after execution, which is why callers pass it by ref. Reader rows become objects by
 * matching column names to public property names through reflection.
 */
using CyreVan;
using System;
using System.Collections.Generic;
using System.Data;
using System.Data.SqlClient;
using System.Linq;
using System.Reflection;

namespace DataAccessLayer
{
    public class SqlHelper
    {

        public static string strConnectionString;
        /// <summary>
        /// Created once in the constructor and reused by every call. A null connection string
        /// leaves it null, and each method then fails at its first conn.State check.
        /// </summary>
        SqlConnection conn = null;

        #region Methods

        /// <summary>
        /// For SQL Server database Connection
        /// </summary>
        public SqlHelper(string connString)
        {
            if (connString != null)
            {
                conn = new SqlConnection(connString);
            }
        }

        /// <summary>
        /// Returns Class Object List of type T
        /// </summary>
        /// <typeparam name="T"></typeparam>
        /// <param name="strSPName"></param>
        /// <param name="params"></param>
        /// <param name="outParams"></param>
        /// <returns></returns>
        public List<T> GetSingleDataList<T>(string strSPName, ref Dictionary<string, object> @params, List<string> outParams = null)
        {
            List<T> list = null;
            try
            {
                #region "SQL Server Implementation"
                // Only a closed connection is opened, so one already open is reused; the finally
                // block closes it in every case.
                if (conn.State == ConnectionState.Closed)
                    conn.Open();
                SqlCommand cmd = conn.CreateCommand();
                cmd.CommandTimeout = 120;
                cmd.CommandType = CommandType.StoredProcedure;
                cmd.CommandText = strSPName;

                if (@params != null)
                {
                    // AddWithValue infers each SQL type from the .NET value, so the types of the
                    // dictionary's values decide the parameter types.
                    foreach (string pname in @params.Keys)
                        cmd.Parameters.AddWithValue(pname, @params[pname]);

                    // Output names are matched only against parameters just added from the
                    // dictionary. A name in outParams must therefore also be a key in @params, or
                    // reading it back after execution throws.
                    if (outParams != null)
                    {
                        foreach (SqlParameter pname in cmd.Parameters)
                        {
                            if (outParams.Contains(pname.ParameterName))
                                pname.Direction = ParameterDirection.InputOutput;
                        }
                    }
                }

                SqlDataReader dr = cmd.ExecuteReader();

                // ReaderToList reads the first result set and, if present, a second one whose
                // first value becomes the list's total record count.
                list = ReaderToList<T>(dr);
                // SQL Server sends output values after all result sets, so they are read once the
                // reader is closed.
                dr.Close();
                if (outParams != null)
                {
                    foreach (string pname in outParams)
                        @params[pname] = cmd.Parameters[pname].Value;
                }
                #endregion
            }
            finally
            {
                conn.Close();
            }
            return list;
        }

        /// <summary>
        /// return multiple list
        /// </summary>
        /// <param name="objList"></param>
        /// <param name="strSPName"></param>
        /// <param name="params"></param>
        /// <param name="outParams"></param>
        public void GetMultipleDataList(ref List<List<object>> objList, string strSPName, ref Dictionary<string, object> @params, List<string> outParams = null)
        {
            try
            {
                #region "SQL Server Implementation"
                if (conn.State == ConnectionState.Closed)
                    conn.Open();
                SqlCommand cmd = conn.CreateCommand();
                cmd.CommandTimeout = 120;
                cmd.CommandType = CommandType.StoredProcedure;
                cmd.CommandText = strSPName;

                if (@params != null)
                {
                    foreach (string pname in @params.Keys)
                        cmd.Parameters.AddWithValue(pname, @params[pname]);

                    if (outParams != null)
                    {
                        foreach (SqlParameter pname in cmd.Parameters)
                        {
                            if (outParams.Contains(pname.ParameterName))
                                pname.Direction = ParameterDirection.InputOutput;
                        }
                    }
                }

                SqlDataReader dr = cmd.ExecuteReader();
                // Result sets are paired with objList by position: the n-th inner list receives
                // the n-th result set, and NextResult moves on after each list. Unlike
                // GetSingleDataList, no total record count is read here.
                foreach (List<object> lstObj in objList)
                {
                    ReaderToMultipleList(dr, lstObj);
                    dr.NextResult();
                }

                dr.Close();
                if (outParams != null)
                {
                    foreach (string pname in outParams)
                        @params[pname] = cmd.Parameters[pname].Value;
                }

                #endregion
            }
            finally
            {
                conn.Close();
            }
        }


        /// <summary>
        /// Reader To List
        /// </summary>
        /// <typeparam name="T"></typeparam>
        /// <param name="dr"></param>
        /// <returns></returns>
        List<T> ReaderToList<T>(IDataReader dr)
        {
            List<T> list = new List<T>();
            while (dr.Read())
            {
                // T needs a public parameterless constructor. Each row gets a fresh instance, and
                // every public property is looked up as a column of the same name.
                T objInstance = Activator.CreateInstance<T>();
                foreach (PropertyInfo prop in objInstance.GetType().GetProperties())
                {
                    try
                    {
                        // A property with no matching column throws IndexOutOfRangeException,
                        // which is swallowed, so the property keeps its default; a DBNull column
                        // also leaves the default. A value whose type cannot be assigned to the
                        // property is not caught and stops the whole read.
                        if (object.Equals(dr[prop.Name], DBNull.Value) == false)
                        {
                            prop.SetValue(objInstance, dr[prop.Name], null);
                        }
                    }
                    catch (IndexOutOfRangeException ex)
                    {

                    }
                }
                list.Add(objInstance);
            }

            // A second result set is treated as a summary: only the first column of its first row
            // is read. For example, a set holding 137 gives the list a total of 137 even if the
            // first set returned 10 rows. That second set must contain at least one row.
            if (dr.NextResult())
            {
                dr.Read();
                list.setTotalRecordCount(Convert.ToInt32(dr[0]));
            }


            return list;
        }

        /// <summary>
        /// Reader To List
        /// </summary>
        /// <typeparam name="T"></typeparam>
        /// <param name="dr"></param>
        /// <returns></returns>
        List<object> ReaderToMultipleList(IDataReader dr, List<object> lstObj)
        {
            // The list's first element is only a type marker: its runtime type is taken and then
            // it is removed. The list must therefore hold exactly one seed object on entry, and an
            // empty list throws here.
            Type datatype = lstObj[0].GetType();
            lstObj.RemoveAt(0);

            while (dr.Read())
            {
                // The seed's type needs a public parameterless constructor; columns map to
                // properties under the same rules as ReaderToList.
                object objInstance = Activator.CreateInstance(datatype);
                foreach (PropertyInfo prop in objInstance.GetType().GetProperties())
                {
                    try
                    {
                        if (!object.Equals(dr[prop.Name], DBNull.Value))
                        {
                            prop.SetValue(objInstance, dr[prop.Name], null);
                        }
                    }
                    catch (IndexOutOfRangeException)
                    {

                    }
                }
                lstObj.Add(objInstance);
            }
            return lstObj;
        }

        /// <summary>
        /// Function to fill multiple tables in a datatable
        /// </summary>
        /// <param name="strSqlSPName"></param>
        /// <param name="params"></param>
        /// <returns></returns>
        public DataSet GetMultipleResultSets(string strSqlSPName, Dictionary<string, object> @params = null, List<string> outParams = null)
        {
            SqlCommand cmd = null;
            SqlDataAdapter adapter = null;
            DataSet ds = null;
            try
            {
                #region "SQL Server Implementation"
                if (conn.State == ConnectionState.Closed)
                    conn.Open();
                cmd = conn.CreateCommand();
                cmd.CommandType = CommandType.StoredProcedure;
                cmd.CommandText = strSqlSPName;
                cmd.CommandTimeout = 120;
                if (@params != null)
                {
                    foreach (string pname in @params.Keys)
                        cmd.Parameters.AddWithValue(pname, @params[pname]);

                    if (outParams != null)
                    {
                        foreach (SqlParameter pname in cmd.Parameters)
                        {
                            if (outParams.Contains(pname.ParameterName))
                                pname.Direction = ParameterDirection.InputOutput;
                        }
                    }
                }
                ds = new DataSet();
                adapter = new SqlDataAdapter(cmd);
                // Fill adds one table per result set, named Table, Table1 and so on.
                adapter.Fill(ds);
                if (outParams != null)
                {
                    foreach (string pname in outParams)
                        @params[pname] = cmd.Parameters[pname].Value;
                }
                // A procedure that returns no result set gives null rather than an empty DataSet,
                // so callers must check for null.
                if (ds != null && ds.Tables.Count > 0)
                    return ds;
                else
                    return null;
                #endregion
            }
            catch (Exception e)
            {
                throw e;
            }
            finally
            {
                conn.Close();
            }

        }

        /// <summary>
        /// Returns the first column of the first row of the procedure's first result set, or null
        /// when it has no rows.
        /// </summary>
        public object GetSingleResult(string strSPName, Dictionary<string, object> @params)
        {
            try
            {
                if (conn.State == ConnectionState.Closed)
                    conn.Open();
                SqlCommand cmd = conn.CreateCommand();
                cmd.CommandType = CommandType.StoredProcedure;
                cmd.CommandText = strSPName;
                cmd.CommandTimeout = 120;
                if (@params != null)
                {
                    foreach (string pname in @params.Keys)
                        cmd.Parameters.AddWithValue(pname, @params[pname]);
                }
                // Further rows, columns and result sets are ignored; a SQL NULL in the first cell
                // comes back as DBNull.Value, not null.
                return cmd.ExecuteScalar();
            }
            finally
            {
                conn.Close();
            }
        }

        /// <summary>
        /// Runs SQL text and returns its first result set as a table.
        /// </summary>
        public DataTable GetQueryResults(string strSql)
        {
            try
            {
                if (conn.State == ConnectionState.Closed)
                    conn.Open();
                SqlCommand cmd = conn.CreateCommand();
                cmd.CommandType = CommandType.Text;
                cmd.CommandText = strSql;
                cmd.CommandTimeout = 120;
                DataTable dt = new DataTable();
                // Filling a single DataTable keeps only the first result set; the text runs with
                // no parameters.
                new SqlDataAdapter(cmd).Fill(dt);
                return dt;
            }
            finally
            {
                conn.Close();
            }
        }

        /// <summary>
        /// Execute Stored Procedure
        /// </summary>
        /// <param name="strSPName"></param>
        /// <param name="params"></param>
        /// <returns></returns>
        public int ExecuteStoredProcedureDecimal(string strSPName, ref Dictionary<string, object> @params, List<string> outParams)
        {
            int intReturn;
            try
            {
                #region "SQL Server Implementation"
                if (conn.State == ConnectionState.Closed)
                    conn.Open();
                SqlCommand cmd = conn.CreateCommand();
                cmd.CommandType = CommandType.StoredProcedure;
                cmd.CommandText = strSPName;
                cmd.CommandTimeout = 120;

                if (@params != null)
                {
                    foreach (string pname in @params.Keys)
                        cmd.Parameters.AddWithValue(pname, @params[pname]);

                    if (outParams != null)
                    {
                        foreach (SqlParameter pname in cmd.Parameters)
                        {
                            if (outParams.Contains(pname.ParameterName))
                            {
                                // These outputs are pure Output parameters typed decimal(19,4), so
                                // whatever value the dictionary held for them is not sent to the
                                // procedure.
                                pname.Direction = ParameterDirection.Output;
                                pname.DbType = DbType.Decimal;
                                pname.Precision = 19;
                                pname.Scale = 4;
                            }

                        }
                    }
                }
                // The return value is the count that ExecuteNonQuery reports, which is -1 when the
                // procedure suppresses row counts.
                intReturn = cmd.ExecuteNonQuery();

                if (outParams != null)
                {
                    foreach (string pname in outParams)
                        @params[pname] = cmd.Parameters[pname].Value;
                }
                #endregion
            }
            finally
            {
                conn.Close();
            }
            return intReturn;
        }
        /// <summary>
        /// Execute Stored Procedure
        /// </summary>
        /// <param name="strSPName"></param>
        /// <param name="params"></param>
        /// <returns></returns>
        public int ExecuteStoredProcedure(string strSPName, ref Dictionary<string, object> @params, List<string> outParams = null)
        {
            int intReturn;
            try
            {
                #region "SQL Server Implementation"
                if (conn.State == ConnectionState.Closed)
                    conn.Open();
                SqlCommand cmd = conn.CreateCommand();
                cmd.CommandType = CommandType.StoredProcedure;
                cmd.CommandText = strSPName;
                cmd.CommandTimeout = 120;
                if (@params != null)
                {
                    foreach (string pname in @params.Keys)
                        cmd.Parameters.AddWithValue(pname, @params[pname]);

                    if (outParams != null)
                    {
                        foreach (SqlParameter pname in cmd.Parameters)
                        {
                            if (outParams.Contains(pname.ParameterName))
                                pname.Direction = ParameterDirection.InputOutput;
                        }
                    }
                }

                // Replaces the 120-second timeout set above with 300000 seconds for this overload
                // only; the four-argument overload keeps 120.
                cmd.CommandTimeout = 300000;

                intReturn = cmd.ExecuteNonQuery();
                if (outParams != null)
                {
                    foreach (string pname in outParams)
                        @params[pname] = cmd.Parameters[pname].Value;
                }
                #endregion
            }
            finally
            {
                conn.Close();
            }
            return intReturn;
        }
        /// <summary>
        /// Execute Stored Procedure
        /// </summary>
        /// <param name="strSPName"></param>
        /// <param name="params"></param>
        /// <returns></returns>
        public int ExecuteStoredProcedure(string strSPName, ref Dictionary<string, object> @params, List<string> outParams, List<int> outParamsSize)
        {
            int intReturn;
            try
            {
                #region "SQL Server Implementation"
                if (conn.State == ConnectionState.Closed)
                    conn.Open();
                SqlCommand cmd = conn.CreateCommand();
                cmd.CommandType = CommandType.StoredProcedure;
                cmd.CommandText = strSPName;
                cmd.CommandTimeout = 120;
                if (@params != null)
                {
                    foreach (string pname in @params.Keys)
                        cmd.Parameters.AddWithValue(pname, @params[pname]);

                    if (outParams != null)
                    {
                        foreach (SqlParameter pname in cmd.Parameters)
                        {
                            if (outParams.Contains(pname.ParameterName))
                            {
                                pname.Direction = ParameterDirection.InputOutput;
                                // String outputs take their Size from the same index as their name
                                // in outParams. For example, outParams {"@Id"} with sizes {2000}
                                // gives @Id a size of 2000. Non-string parameters skip the size
                                // list, which must have an entry for each string output's index.
                                if (pname.DbType == DbType.String)
                                {
                                    int index = outParams.IndexOf(pname.ParameterName);
                                    pname.Size = outParamsSize[index];
                                }
                            }
                        }
                    }
                }
                intReturn = cmd.ExecuteNonQuery();
                if (outParams != null)
                {
                    foreach (string pname in outParams)
                        @params[pname] = cmd.Parameters[pname].Value;
                }
                #endregion
            }
            finally
            {
                conn.Close();
            }
            return intReturn;
        }

        public DataSet FilterDataPageWise(DataTable dt, int intCurrentPageIndex, int intPageSize)
        {
            DataTable tbPage = new DataTable();
            DataSet dsFetchedResult = new DataSet();

            // Pages are zero-based: index 2 with size 10 skips 20 rows and takes rows 21 to 30, or
            // fewer on the last page.
            var pageRows = (from row in dt.AsEnumerable().Skip(intCurrentPageIndex * intPageSize).Take(intPageSize).ToArray() select row);

            if (pageRows.Count() > 0)
            {
                // CopyToDataTable builds a new table, so the page can join this DataSet even if dt
                // belongs to another one. The second table holds one RecordCount row with the
                // unpaged total, e.g. 137.
                dsFetchedResult.Tables.Add(pageRows.CopyToDataTable());
                tbPage.Columns.Add("RecordCount", typeof(int));
                tbPage.Rows.Add(dt.Rows.Count);
                dsFetchedResult.Tables.Add(tbPage);
                // Marks every added row as unchanged, so the result carries no pending row states.
                dsFetchedResult.AcceptChanges();
            }
            else
            {
                // An out-of-range page or empty table returns a copy of the whole source table, so
                // a table that already belongs to a DataSet can be added too.
                dsFetchedResult.Tables.Add(dt.Copy());

                tbPage.Columns.Add("RecordCount", typeof(int));
                tbPage.Rows.Add(dt.Rows.Count);
                dsFetchedResult.Tables.Add(tbPage);

                dsFetchedResult.AcceptChanges();
            }
            return dsFetchedResult;
        }




        #endregion
    }
}
