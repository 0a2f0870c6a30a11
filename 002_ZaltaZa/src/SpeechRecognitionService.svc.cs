/*
 * Exposes speech-command operations as service methods that each take a JSON string, deserialize
 * it into a filter or command object, hand it to a new SpeechRecognitionServiceDL and wrap the
 * result in a response object. No state is kept between calls: each method builds its own
 * serializer and data-layer instance. Each method catches all exceptions and reports them through
 * IsSuccess false and ClientMessage, so callers see failures in the response rather than as a
 * fault. Also holds the SMS gateway URL template, taken from configuration when set.
 */
using System;
using System.Collections.Generic;
using CyreVan;
using HighriseResponse;
using System.Runtime.Serialization.Json;
using System.IO;
using System.Web.Services;
using System.Web.Script.Serialization;
using System.Data.Odbc;
using System.Data;
using ZaltaZa.ErrorHandler;
using DataAccessLayer;
using ZaltaZa.AdminConfig;

namespace ZaltaZa
{
    public static class SMSConstants
    {
        /// <summary>
        /// The SMSURL app setting wins when present; otherwise the built-in template is used, which
        /// carries #to and #message tokens in its query string. The value is read once, when the
        /// class is first used.
        /// </summary>
        public static string URL = System.Configuration.ConfigurationManager.AppSettings["SMSURL"] ?? @"http://sms-gateway.example/SendSMS.aspx?UserName=YOUR_USERNAME&Password=YOUR_PASSWORD&FromNo=0000000000&ToNo=#to&Message=#message&UmsgID=0&&ISDND=1";
    }

    public class SpeechRecognitionService : ISpeechRecognitionService
    {
        public SpeechRecognitionService()
        {
        }

        #region Module Menu List
        public HighriseResponse.ModuleMenuResponse GetModuleList(string objData)
        {
            HighriseResponse.ModuleMenuResponse objResp = new HighriseResponse.ModuleMenuResponse();
            try
            {
                // The text is encoded as UTF-16, which the JSON reader detects from the bytes; a
                // null objData makes GetBytes throw, ending in the catch below.
                using (MemoryStream ms = new MemoryStream(System.Text.Encoding.Unicode.GetBytes(objData)))
                {
                    DataContractJsonSerializer objRequest = new DataContractJsonSerializer(typeof(CyreVan.SpeechRecognitionFilter));
                    CyreVan.SpeechRecognitionFilter objFilter = (CyreVan.SpeechRecognitionFilter)objRequest.ReadObject(ms);

                    SpeechRecognitionServiceDL objDL = new SpeechRecognitionServiceDL();
                    // The data layer's result is cast to List<List<object>>, one inner list per
                    // ModuleMenuList property in the order GetProperties returns, as
                    // ObjectSerilizer expects; any other shape throws InvalidCastException into
                    // the catch.
                    objResp.lstModuleMenuList = ObjectSerilizer.ConvertToType<CyreVan.ModuleMenuList>((List<List<object>>)objDL.GetModuleList(objFilter));
                    // No count is computed for module lists; TotalRecordCount is always 0 here.
                    objResp.TotalRecordCount = 0;
                    objResp.IsSuccess = true;
                    objResp.ClientMessage = "Success";
                }
            }
            catch (Exception ex)
            {
                objResp.IsSuccess = false;
                // ToString includes the stack trace, unlike the later methods, which return only
                // ex.Message.
                objResp.ClientMessage = ex.ToString();
            }
            return objResp;
        }
        #endregion

        #region Speech Command List
        public HighriseResponse.SpeechRecognitionResponse ViewSpeechCommandList(string objData)
        {
            HighriseResponse.SpeechRecognitionResponse objResp = new HighriseResponse.SpeechRecognitionResponse();
            try
            {
                using (MemoryStream ms = new MemoryStream(System.Text.Encoding.Unicode.GetBytes(objData)))
                {
                    DataContractJsonSerializer objRequest = new DataContractJsonSerializer(typeof(CyreVan.SpeechRecognitionFilter));
                    CyreVan.SpeechRecognitionFilter objFilter = (CyreVan.SpeechRecognitionFilter)objRequest.ReadObject(ms);
                    SpeechRecognitionServiceDL objDL = new SpeechRecognitionServiceDL();
                    objResp.lstSpeechRecognition = objDL.ViewSpeechCommandList(objFilter);
                    objResp.TotalRecordCount = objResp.lstSpeechRecognition.getTotalRecordCount();
                    objResp.IsSuccess = true;
                    objResp.ClientMessage = "Success";
                }
            }
            catch (Exception ex)
            {
                objResp.IsSuccess = false;
                objResp.ClientMessage = ex.ToString();
            }
            return objResp;
        }

        #endregion

        #region Add/Edit/Delete SpeechCommand
        public HighriseResponse.BaseResponse AddEditSpeechCommand(string objData)
        {
            string returnResult = "";
            HighriseResponse.BaseResponse objresponse = new HighriseResponse.BaseResponse();
            try
            {
                // Line feeds are removed before parsing, including raw ones inside string values
                // that the JSON reader would reject; carriage returns are kept. A null objData
                // passes this check and then fails on Replace, landing in the catch.
                if (objData != "")
                {
                    objData = objData.Replace("\n", "");
                }
                using (MemoryStream ms = new MemoryStream(System.Text.Encoding.Unicode.GetBytes(objData)))
                {
                    DataContractJsonSerializer request = new DataContractJsonSerializer(typeof(CyreVan.SpeechRecognition));
                    CyreVan.SpeechRecognition objSpeech = (CyreVan.SpeechRecognition)request.ReadObject(ms);
                    SpeechRecognitionServiceDL objDL = new SpeechRecognitionServiceDL();

                    returnResult = objDL.AddEditSpeechCommand(objSpeech);
                    // Success means a positive number from the data layer; "0" or a negative value
                    // is Fail, and non-numeric text throws FormatException into the catch. The raw
                    // result is returned in Data either way.
                    objresponse.IsSuccess = Convert.ToInt32(returnResult) > 0;
                    objresponse.ClientMessage = Convert.ToInt32(returnResult) > 0 ? "Success" : "Fail";
                    objresponse.Data = returnResult;
                }
            }
            catch (Exception ex)
            {
                objresponse.IsSuccess = false;
                objresponse.ClientMessage = ex.Message;
            }
            return objresponse;
        }

        public HighriseResponse.BaseResponse DeleteSpeechCommand(string objData)
        {
            string returnResult = "";
            HighriseResponse.BaseResponse objresponse = new HighriseResponse.BaseResponse();
            try
            {
                using (MemoryStream ms = new MemoryStream(System.Text.Encoding.Unicode.GetBytes(objData)))
                {
                    DataContractJsonSerializer request = new DataContractJsonSerializer(typeof(CyreVan.SpeechRecognitionFilter));
                    CyreVan.SpeechRecognitionFilter objFilter = (CyreVan.SpeechRecognitionFilter)request.ReadObject(ms);
                    SpeechRecognitionServiceDL objDL = new SpeechRecognitionServiceDL();
                    returnResult = objDL.DeleteSpeechCommand(objFilter);
                    // Unlike add/edit, zero counts as success here, so a delete that reports 0 is
                    // still Success; a null result converts to 0 and so also succeeds.
                    objresponse.IsSuccess = Convert.ToInt32(returnResult) >= 0;
                    objresponse.ClientMessage = Convert.ToInt32(returnResult) >= 0 ? "Success" : "Fail";
                    objresponse.Data = returnResult;
                }
            }
            catch (Exception ex)
            {
                objresponse.IsSuccess = false;
                objresponse.ClientMessage = ex.Message;
            }
            return objresponse;
        }
        #endregion

        #region FetchSpeechCommand
        public HighriseResponse.SpeechRecognitionCommandResponse FetchSpeechCommand(string objData)
        {
            HighriseResponse.SpeechRecognitionCommandResponse objResp = new HighriseResponse.SpeechRecognitionCommandResponse();
            try
            {

                using (MemoryStream ms = new MemoryStream(System.Text.Encoding.Unicode.GetBytes(objData)))
                {
                    DataContractJsonSerializer objRequest = new DataContractJsonSerializer(typeof(CyreVan.SpeechRecognitionFilter));
                    CyreVan.SpeechRecognitionFilter objFilter = (CyreVan.SpeechRecognitionFilter)objRequest.ReadObject(ms);
                    SpeechRecognitionServiceDL objDL = new SpeechRecognitionServiceDL();
                    objResp.lstSpeechRecognitionUrl = objDL.FetchSpeechCommand(objFilter);
                    objResp.IsSuccess = true;
                    objResp.ClientMessage = "Success";
                    // Only the first match's MenuURL is returned in Data; an empty list gives an
                    // empty string, while IsSuccess stays true either way.
                    if (objResp.lstSpeechRecognitionUrl.Count > 0)
                    {
                        objResp.Data = Convert.ToString(objResp.lstSpeechRecognitionUrl[0].MenuURL);
                    }
                    else
                    {
                        objResp.Data = "";
                    }
                }
            }
            catch (Exception ex)
            {
                // This resets the IsSuccess set above when a later step, such as reading Count on
                // a null list, throws.
                objResp.IsSuccess = false;
                objResp.ClientMessage = ex.Message;
            }
            return objResp;
        }
        #endregion

    }
}
