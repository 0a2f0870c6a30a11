/*
 * Saves, reads and deletes display themes and per-user theme choices by parsing a JSON string into
 * DisplayTheme or DisplayThemeUser and passing it to ThemeServiceDL. The save and delete methods
 * read the data layer's string result as an integer: a value above zero means success, and the raw
 * text is returned in Data. The read methods wrap the data-layer result and report failures with
 * the full exception text.
 */
using DataAccessLayer;
using CyreVan;
using HighriseResponse;
using System;
using System.Runtime.Serialization.Json;
using System.Text;
using System.IO;

namespace ZaltaZa
{
    public class ThemeService : IThemeService
    {
        public ThemeService()
        {
        }

        public BaseResponse SaveDisplayTheme(string objData)
        {
            string strResult = "";
            BaseResponse oResponse = new BaseResponse();
            try
            {
                // Raw line feeds, including any inside string values, are removed before parsing,
                // while carriage returns stay. The empty-string check lets null through, so a null
                // objData throws at Replace and reaches the catch.
                if (objData != "")
                {
                    objData = objData.Replace("\n", "");
                }
                using (var ms = new MemoryStream(Encoding.Unicode.GetBytes(objData)))
                {
                    var serializer = new DataContractJsonSerializer(typeof(DisplayTheme));
                    DisplayTheme oDisplayThemeData = (DisplayTheme)serializer.ReadObject(ms);
                    ThemeServiceDL oThemeServiceDL = new ThemeServiceDL();
                    strResult = oThemeServiceDL.SaveDisplayTheme(oDisplayThemeData);
                    // For a result of "3", IsSuccess is true, ClientMessage is "Success" and Data
                    // is "3". A result of "0" or a negative value gives "Fail". A null result
                    // converts to 0 and also gives "Fail". Non-numeric text throws
                    // FormatException, and the catch returns its message.
                    oResponse.IsSuccess = Convert.ToInt32(strResult) > 0;
                    oResponse.ClientMessage = Convert.ToInt32(strResult) > 0 ? "Success" : "Fail";
                    oResponse.Data = strResult;
                }
            }
            catch (Exception ex)
            {
                oResponse.IsSuccess = false;
                oResponse.ClientMessage = ex.Message;
            }
            return oResponse;
        }
        /// <summary>
        /// Uses the same save-and-check scheme as SaveDisplayTheme for a DisplayThemeUser, but does
        /// not strip newlines.
        /// </summary>
        public BaseResponse SaveDisplayThemeUser(string objData)
        {
            string strResult = "";
            BaseResponse oResponse = new BaseResponse();
            try
            {
                using (var ms = new MemoryStream(Encoding.Unicode.GetBytes(objData)))
                {
                    var serializer = new DataContractJsonSerializer(typeof(DisplayThemeUser));
                    DisplayThemeUser oDisplayThemeUserData = (DisplayThemeUser)serializer.ReadObject(ms);
                    ThemeServiceDL oThemeServiceDL = new ThemeServiceDL();
                    strResult = oThemeServiceDL.SaveDisplayThemeUser(oDisplayThemeUserData);
                    oResponse.IsSuccess = Convert.ToInt32(strResult) > 0;
                    oResponse.ClientMessage = Convert.ToInt32(strResult) > 0 ? "Success" : "Fail";
                    oResponse.Data = strResult;
                }
            }
            catch (Exception ex)
            {
                oResponse.IsSuccess = false;
                oResponse.ClientMessage = ex.Message;
            }
            return oResponse;
        }
        /// <summary>
        /// Returns theme editing data, with the SelectedThemeId of the first lstDT entry placed in
        /// Data.
        /// </summary>
        public DisplayThemeEditResponse GetDisplayTheme(string objData)
        {
            DisplayThemeEditResponse oResponse = new DisplayThemeEditResponse();
            try
            {

                using (var ms = new MemoryStream(Encoding.Unicode.GetBytes(objData)))
                {
                    var serializer = new DataContractJsonSerializer(typeof(DisplayTheme));
                    DisplayTheme objDisplayTheme = (DisplayTheme)serializer.ReadObject(ms);
                    ThemeServiceDL oThemeServiceDL = new ThemeServiceDL();
                    oResponse.Result = ObjectSerilizer.ConvertToType<DisplayThemeEdit>(oThemeServiceDL.GetDisplayTheme(objDisplayTheme));
                    // TotalRecordCount is fixed at 0 here rather than counted.
                    oResponse.TotalRecordCount = 0;
                    // When lstDT is null, Data is "0". A non-null but empty lstDT makes the [0]
                    // index throw, and the catch reports failure.
                    oResponse.Data = oResponse.Result.lstDT != null ? oResponse.Result.lstDT[0].SelectedThemeId.ToString() : "0";
                    oResponse.IsSuccess = true;
                    oResponse.ClientMessage = "Success";
                }
            }
            catch (Exception ex)
            {
                oResponse.IsSuccess = false;
                oResponse.ClientMessage = ex.ToString();
            }
            return oResponse;
        }
        /// <summary>
        /// Returns per-user theme rows, with TotalRecordCount read from the list after it is
        /// loaded.
        /// </summary>
        public DisplayThemeUserResponse GetDisplayThemeUser(string objData)
        {
            DisplayThemeUserResponse objResponse = new DisplayThemeUserResponse();
            try
            {
                using (var ms = new MemoryStream(Encoding.Unicode.GetBytes(objData)))
                {
                    var serializer = new DataContractJsonSerializer(typeof(DisplayThemeUser));
                    DisplayThemeUser objDisplayThemeUser = (DisplayThemeUser)serializer.ReadObject(ms);
                    ThemeServiceDL oThemeServiceDL = new ThemeServiceDL();
                    objResponse.lstDisplayThemeUser = oThemeServiceDL.GetDisplayThemeUser(objDisplayThemeUser);
                    objResponse.TotalRecordCount = objResponse.lstDisplayThemeUser.getTotalRecordCount();
                    objResponse.IsSuccess = true;
                    objResponse.ClientMessage = "Success";
                }
            }
            catch (Exception ex)
            {
                objResponse.IsSuccess = false;
                objResponse.ClientMessage = ex.ToString();
            }
            return objResponse;
        }
        /// <summary>
        /// Deletes using a DisplayTheme parsed from JSON and reports the outcome with the same
        /// greater-than-zero rule as the save methods.
        /// </summary>
        public BaseResponse DeleteDisplayTheme(string objData)
        {
            string strResult = "";
            BaseResponse oResponse = new BaseResponse();
            try
            {
                using (var ms = new MemoryStream(Encoding.Unicode.GetBytes(objData)))
                {
                    var serializer = new DataContractJsonSerializer(typeof(DisplayTheme));
                    DisplayTheme oDisplayThemeData = (DisplayTheme)serializer.ReadObject(ms);
                    ThemeServiceDL oThemeServiceDL = new ThemeServiceDL();
                    strResult = oThemeServiceDL.DeleteDisplayTheme(oDisplayThemeData);
                    oResponse.IsSuccess = Convert.ToInt32(strResult) > 0;
                    oResponse.ClientMessage = Convert.ToInt32(strResult) > 0 ? "Success" : "Fail";
                    oResponse.Data = strResult;
                }
            }
            catch (Exception ex)
            {
                oResponse.IsSuccess = false;
                oResponse.ClientMessage = ex.Message;
            }
            return oResponse;
        }
    }
}
