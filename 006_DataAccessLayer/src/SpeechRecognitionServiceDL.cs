/*
 * Wraps the speech command stored procedures. Each method copies fields from its filter or entity
 * into an @-named parameter dictionary and hands it to a SqlHelper bound to the admin connection
 * string. The read methods map rows into typed lists. The add/edit and delete methods return a
 * string that is empty when the procedure reports no success.
 */
using System;
using System.Collections.Generic;
using CyreVan;


namespace DataAccessLayer
{
   public class  SpeechRecognitionServiceDL
    {
        SqlHelper objSqlHelper;
        /// <summary>
        /// Holds the nested lists from the latest GetModuleList call; each call assigns a new
        /// instance, so a list already returned to a caller is not reused.
        /// </summary>
        List<List<object>> lst;
        public SpeechRecognitionServiceDL()
        {
            objSqlHelper = new SqlHelper(PelnoZo.AdminToolConnectionString);

        }

        public List<List<object>> GetModuleList(SpeechRecognitionFilter objFilter)
        {
            // Each inner list is seeded with one empty instance whose type tells SqlHelper what to
            // build for that result set. The seed is removed before rows are added, so the
            // procedure's first result set must hold modules and its second must hold menus.
            lst = new List<List<object>>();
            List<object> lstModuleList = new List<object>();
            List<object> lstMenuList = new List<object>();

            lstModuleList.Add(new ModuleList());
            lstMenuList.Add(new MenuList());

            lst.Add(lstModuleList);
            lst.Add(lstMenuList);

            Dictionary<string, object> dct = new Dictionary<string, object>();
            dct.Add("@User_Name", objFilter.User_Name);
            dct.Add("@GUID", objFilter.GUID);

            // Fills lst in place: afterwards lst[0] holds ModuleList rows and lst[1] holds
            // MenuList rows, and either may be empty.
            objSqlHelper.GetMultipleDataList(ref lst, "SP_WEB_GetModuleList", ref dct);
            return lst;
        }

        public List<SpeechRecognition> ViewSpeechCommandList(SpeechRecognitionFilter objFilter)
        {
            Dictionary<string, object> dct = new Dictionary<string, object>();
            dct.Add("@User_Name", objFilter.User_Name);
            dct.Add("@GUID", objFilter.GUID);
            dct.Add("@Module_id", objFilter.Module_id);
            return objSqlHelper.GetSingleDataList<SpeechRecognition>("SP_WEB_ViewSpeechCommandList", ref dct);
        }
 
        public string AddEditSpeechCommand(SpeechRecognition objFilter)
        {
            int res = 0;
            Dictionary<string, object> dct = new Dictionary<string, object>();
            List<string> outPara = new List<string>();
            List<int> outsize = new List<int>();

            dct.Add("@Speech_id", objFilter.Speech_id);
            dct.Add("@Module_id", objFilter.Module_id);
            dct.Add("@Menu_id", objFilter.Menu_id);
            dct.Add("@Command", objFilter.Command);
            dct.Add("@User_Name", objFilter.User_Name);
            dct.Add("@GUID", objFilter.GUID);
            // @Speech_id is sent in and read back, so the procedure can return the id it inserted
            // or kept. The 2000 is applied only if the value is a string, because SqlHelper pairs
            // sizes with names by their index in outPara.
            outPara.Add("@Speech_id");
            outsize.Add(2000);

            res = objSqlHelper.ExecuteStoredProcedure("SP_WEB_AddEditSpeechCommand", ref dct, outPara, outsize);
            string strResult = "";
            // ExecuteNonQuery reports affected rows, so 0 or -1 leaves the result empty. Otherwise
            // the returned id is formatted as a whole number, e.g. 42 gives "42", and a
            // non-numeric output throws.
            if (res > 0)
            {
                strResult = Convert.ToString(Convert.ToInt64(dct["@Speech_id"]));
            }
            return strResult;
        }

        public string DeleteSpeechCommand(SpeechRecognitionFilter objFilter)
        {
            int res = 0;
            Dictionary<string, object> dct = new Dictionary<string, object>();
            List<string> outPara = new List<string>();
            List<int> outsize = new List<int>();

            dct.Add("@Speech_ids", objFilter.Speech_ids);
            dct.Add("@User_Name", objFilter.User_Name);
            dct.Add("@GUID", objFilter.GUID);
            outsize.Add(2000);
            res = objSqlHelper.ExecuteStoredProcedure("SP_WEB_DeleteSpeechCommand", ref dct, outPara, outsize);
            string strResult = "";
            // Unlike add/edit, a count of zero still counts as success here and yields "0"; only a
            // negative count such as -1 gives an empty string.
            if (res >= 0)
            {
                strResult = Convert.ToString(res);
            }
            return strResult;
        }

        public List<SpeechRecognitionCommand> FetchSpeechCommand(SpeechRecognitionFilter objFilter)
        {
            Dictionary<string, object> dct = new Dictionary<string, object>();
            dct.Add("@User_Name", objFilter.User_Name);
            dct.Add("@GUID", objFilter.GUID);
            dct.Add("@Command", objFilter.Command);
            return objSqlHelper.GetSingleDataList<SpeechRecognitionCommand>("SP_WEB_FetchSpeechCommand", ref dct);
        }
    }
}
