/*
 * Saves, reads and deletes display themes and each user's chosen theme through stored procedures
 * on the admin connection. Save and delete calls send an id as an in/out parameter and return it
 * as a string. They return an empty string when the procedure reports no affected rows. Reads map
 * rows into typed lists, and GetDisplayTheme fills a theme list and a detail list from two result
 * sets.
 */
using CyreVan;
using System;
using System.Collections.Generic;


namespace DataAccessLayer
{
    public class ThemeServiceDL
    {
        SqlHelper objSqlHelper;
        /// <summary>
        /// Replaced with a new instance on each GetDisplayTheme call; that method describes its
        /// layout.
        /// </summary>
        List<List<object>> lst;
        public ThemeServiceDL()
        { 
            objSqlHelper = new SqlHelper(PelnoZo.AdminToolConnectionString);
        }    

        /// <summary>
        /// Saving Of DisplayTheme
        /// </summary>
        /// <param name="objFilter"></param>
        /// <returns></returns>
        public string SaveDisplayTheme(DisplayTheme objFilter)
        {
            ListToDataTable objListTable = new ListToDataTable();
            // The detail rows reach the procedure as one DataTable value. SqlClient sends a
            // DataTable as a table-valued parameter, so its columns must line up with the table
            // type the procedure expects.
            System.Data.DataTable dtDisplayThemeDetails = objListTable.ToDataTable<DisplayThemeDetails>(objFilter.lstDisplayThemeDetails);
            int res = 0;
            Dictionary<string, object> dct = new Dictionary<string, object>();
            List<string> outPara = new List<string>();
            List<int> outsize = new List<int>();

            dct.Add("@DT_Id", objFilter.DT_Id);
            dct.Add("@Theme_Name", objFilter.Theme_Name);
            dct.Add("@Theme_Color", objFilter.Theme_Color);            
            dct.Add("@GUID", objFilter.GUID);
            dct.Add("@Created_By", objFilter.Created_By);           
            dct.Add("@DisplayThemeDetail", dtDisplayThemeDetails);           
            // @DT_Id goes in as the theme to update and comes back as the id the procedure saved.
            // The 2000 applies only if that id is a string.
            outPara.Add("@DT_Id");
            outsize.Add(2000);
            res=objSqlHelper.ExecuteStoredProcedure("SP_Web_Display_Theme_InsertUpdate", ref dct, outPara, outsize);
            string strResult = "";
            if (res > 0)
            {
                // The output is read through Convert.ToInt64, e.g. 15 gives "15", so a non-numeric
                // output throws here.
                strResult = Convert.ToString(Convert.ToInt64(dct["@DT_Id"]));
            }
            return strResult;
        }

        /// <summary>
        /// Saving of Display Theme User
        /// </summary>
        /// <param name="objFilter"></param>
        /// <returns></returns>
        public string SaveDisplayThemeUser(DisplayThemeUser objFilter)
        {
            int res = 0;
            Dictionary<string, object> dct = new Dictionary<string, object>();
            List<string> outPara = new List<string>() ;
            List<int> outsize = new List<int>() ;

            dct.Add("@DTU_Id", objFilter.DTU_Id);
            dct.Add("@DT_Id", objFilter.DT_Id);
            dct.Add("@User_Name", objFilter.User_Name);
            dct.Add("@GUID", objFilter.GUID);
            // @DTU_Id is in/out in the same way, so a successful save returns the id of the user's
            // theme row.
            outPara.Add("@DTU_Id");
            outsize.Add(2000);
            res=objSqlHelper.ExecuteStoredProcedure("SP_Web_Display_Theme_User_InsertUpdate", ref dct, outPara, outsize);
            string strResult = "";
            if (res > 0)
            {
                strResult = Convert.ToString(Convert.ToInt64(dct["@DTU_Id"]));
            }
            return strResult;
        }

        /// <summary>
        /// Get Display Theme Details
        /// </summary>
        /// <param name="objFilter"></param>
        /// <returns></returns>
        public List<List<object>> GetDisplayTheme(DisplayTheme objFilter)
        {
            lst = new List<List<object>>();
            List<object> lstObj = new List<object>();
            List<object> lstObjDetails = new List<object>();
            // Seeds fix the type of each result set: the first set becomes DisplayThemeData and
            // the second DisplayThemeDetails. SqlHelper removes the seeds before adding rows.
            lstObj.Add(new DisplayThemeData());
            lstObjDetails.Add(new DisplayThemeDetails());
            lst.Add(lstObj);
            lst.Add(lstObjDetails);
            Dictionary<string, object> dct = new Dictionary<string, object>();
            dct.Add("@DT_ID", objFilter.DT_Id);
            dct.Add("@GUID", objFilter.GUID);
            dct.Add("@User_Name", objFilter.User_Name);
            objSqlHelper.GetMultipleDataList(ref lst, "SP_Web_Get_Display_Theme", ref dct);
            return lst;
        }

        /// <summary>
        /// Get Display Theme User
        /// </summary>
        /// <param name="objFilter"></param>
        /// <returns></returns>
        public List<DisplayThemeUserData> GetDisplayThemeUser(DisplayThemeUser objFilter)
        {
            Dictionary<string, object> dct = new Dictionary<string, object>();
            // Only the theme-user id and user name are sent here, with no GUID, unlike the other
            // calls in this class.
            dct.Add("@DTU_ID", objFilter.DTU_Id);                      
            dct.Add("@User_Name", objFilter.User_Name);             
            return objSqlHelper.GetSingleDataList<DisplayThemeUserData>("SP_Web_Get_Display_Theme_User", ref dct);
        }

        /// <summary>
        /// Deleting of Display Theme
        /// </summary>
        /// <param name="objFilter"></param>
        /// <returns></returns>
        public string DeleteDisplayTheme(DisplayTheme objFilter)
        {
            int res = 0;
            Dictionary<string, object> dct = new Dictionary<string, object>();
            List<string> outPara = new List<string>();
            List<int> outsize = new List<int>();

            dct.Add("@DT_Id", objFilter.DT_Id);
            dct.Add("@GUID", objFilter.GUID);            
            // Delete also treats @DT_Id as in/out, so a successful call returns whatever id the
            // procedure leaves in it.
            outPara.Add("@DT_Id");
            outsize.Add(2000);
            res=objSqlHelper.ExecuteStoredProcedure("SP_Web_Display_Theme_Delete", ref dct, outPara, outsize);
            string strResult = "";
            if (res > 0)
            {
                strResult = Convert.ToString(Convert.ToInt64(dct["@DT_Id"]));
            }
            return strResult;
        }
        
    }
}
