/*
 * Exposes supplier-portal operations that take a JSON string or an integer key, pass the request
 * to a data-layer class, and wrap the outcome in a response carrying IsSuccess and ClientMessage.
 * Each JSON method follows one path: the input's UTF-16 bytes go into a MemoryStream,
 * DataContractJsonSerializer reads a filter or record type, a new data-layer object runs the
 * query, and the result is stored on the response. No state is shared between calls, because each
 * method builds its own serializer and data-layer object. SendSMS relies on MakeWebRequest for its
 * HTTP call, while SendEmail talks to an SMTP server directly.
 */
using DataAccessLayer;
using CyreVan;
using CyreVan.POBrowse;
using HighriseResponse;
using System;
using System.IO;
using System.Net;
using System.Net.Mail;
using System.Runtime.Serialization.Json;
using System.Text;

namespace ZaltaZa
{
    /// <summary>
    /// Every public method catches all exceptions and returns them as a failed response, so callers
    /// check IsSuccess instead of handling exceptions.
    /// </summary>
    public class SupplierPortalService : ISupplierPortalService
    {
        /// <summary>
        /// Parses objData as a POBrowseFilter and returns the matching purchase orders in lstPOs,
        /// after passing the data-layer result through ObjectSerilizer.ConvertToType.
        /// </summary>
        public SupplierPortalResponse getPOBrowse(string objData)
        {
            SupplierPortalResponse objResponse = new SupplierPortalResponse();
            try
            {
                // Encoding.Unicode produces UTF-16 bytes, which the JSON reader behind
                // DataContractJsonSerializer accepts. A null objData makes GetBytes throw
                // ArgumentNullException, which lands in the catch below.
                using (var ms = new MemoryStream(Encoding.Unicode.GetBytes(objData)))
                {
                    var serializer = new DataContractJsonSerializer(typeof(POBrowseFilter));
                    POBrowseFilter _filter = (POBrowseFilter)serializer.ReadObject(ms);
                    POBrowseDL objPOBrowseDL = new POBrowseDL();
                    objResponse.lstPOs = ObjectSerilizer.ConvertToType<POBrowseSummary>(objPOBrowseDL.getPOBrowse(_filter));
                    objResponse.IsSuccess = true;
                    objResponse.ClientMessage = "Success";
                }
            }
            catch (Exception ex)
            {
                objResponse.IsSuccess = false;
                // ex.ToString() sends the exception type, message and stack trace to the client.
                // SaveQuotation and the messaging methods return only ex.Message.
                objResponse.ClientMessage = ex.ToString();
            }
            return objResponse;
        }
        /// <summary>
        /// Follows the same parse, query and wrap path as getPOBrowse, using an EnquiryBrowseFilter
        /// and placing the result in lstEnquiries.
        /// </summary>
        public SupplierPortalResponse getEnquiryBrowse(string objData)
        {
            SupplierPortalResponse objResponse = new SupplierPortalResponse();
            try
            {
                using (var ms = new MemoryStream(Encoding.Unicode.GetBytes(objData)))
                {
                    var serializer = new DataContractJsonSerializer(typeof(EnquiryBrowseFilter));
                    EnquiryBrowseFilter _filter = (EnquiryBrowseFilter)serializer.ReadObject(ms);
                    EnquiryBrowseDL objEnquiryBrowseDL = new EnquiryBrowseDL();
                    objResponse.lstEnquiries = ObjectSerilizer.ConvertToType<EnquiryBrowseSummary>(objEnquiryBrowseDL.getEnquiryBrowse(_filter));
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
        /// Returns GRN rows in Result. Unlike the two methods above, the data-layer result is
        /// stored as returned, with no ObjectSerilizer conversion.
        /// </summary>
        public GRNResponse GetGRNBrowseData(string objData)
        {
            GRNResponse objResponse = new GRNResponse();
            try
            {
                using (var ms = new MemoryStream(Encoding.Unicode.GetBytes(objData)))
                {
                    var serializer = new DataContractJsonSerializer(typeof(GRNBrowseFilter));
                    GRNBrowseFilter objGRNBrowseFilter = (GRNBrowseFilter)serializer.ReadObject(ms);
                    GRNBrowseDL objGRNBrowseDL = new GRNBrowseDL();
                    objResponse.Result = objGRNBrowseDL.GetGRNBrowseData(objGRNBrowseFilter);
                    // TotalRecordCount is read from Result through getTotalRecordCount, so this
                    // line must stay after Result is assigned.
                    objResponse.TotalRecordCount = objResponse.Result.getTotalRecordCount();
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
        /// Mirrors GetGRNBrowseData for purchase bills, including the record-count step after the
        /// query.
        /// </summary>
        public PurchaseBillsResponse GetPurchaseBillsBrowseData(string objData)
        {
            PurchaseBillsResponse objResponse = new PurchaseBillsResponse();
            try
            {
                using (var ms = new MemoryStream(Encoding.Unicode.GetBytes(objData)))
                {
                    var serializer = new DataContractJsonSerializer(typeof(PurchaseBillsBrowseFilter));
                    PurchaseBillsBrowseFilter objPurchaseBillsBrowseFilter = (PurchaseBillsBrowseFilter)serializer.ReadObject(ms);
                    PurchaseBillsBrowseDL objPurchaseBillsDL = new PurchaseBillsBrowseDL();
                    objResponse.Result = objPurchaseBillsDL.GetPurchaseBillsBrowseData(objPurchaseBillsBrowseFilter);
                    objResponse.TotalRecordCount = objResponse.Result.getTotalRecordCount();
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
        /// Uses the same PurchaseBillsBrowseDL class as the bill browse, but with a details filter.
        /// TotalRecordCount is never set here, so it keeps its default.
        /// </summary>
        public PurchaseBillsDetailsResponse GetPurchaseBillsDetailsBrowseData(string objData)
        {
            PurchaseBillsDetailsResponse objResponse = new PurchaseBillsDetailsResponse();
            try
            {
                using (var ms = new MemoryStream(Encoding.Unicode.GetBytes(objData)))
                {
                    var serializer = new DataContractJsonSerializer(typeof(PurchaseBillsDetailsBrowseFilter));
                    PurchaseBillsDetailsBrowseFilter objPurchaseBillsDetailsBrowseFilter = (PurchaseBillsDetailsBrowseFilter)serializer.ReadObject(ms);
                    PurchaseBillsBrowseDL objPurchaseBillsDL = new PurchaseBillsBrowseDL();
                    objResponse.Result = objPurchaseBillsDL.GetPurchaseBillsDetailsBrowseData(objPurchaseBillsDetailsBrowseFilter);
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
        /// Takes the key directly as an int, so no JSON is parsed. Only lstUnit is filled on the
        /// ChallanResponse.
        /// </summary>
        public ChallanResponse GetUnitList(int GUID)
        {
            ChallanResponse objResponse = new ChallanResponse();
            try
            {
                GRNBrowseDL objGRNBrowseDL = new GRNBrowseDL();
                objResponse.lstUnit = objGRNBrowseDL.GetUnitList(GUID);
                objResponse.IsSuccess = true;
                objResponse.ClientMessage = "Success";
            }
            catch (Exception ex)
            {
                objResponse.IsSuccess = false;
                objResponse.ClientMessage = ex.ToString();
            }
            return objResponse;
        }
        /// <summary>
        /// Loads states for Supplier_Id through GRNBrowseDL into lstState, and leaves the other
        /// lists on the ChallanResponse unset.
        /// </summary>
        public ChallanResponse GetState(int Supplier_Id)
        {
            ChallanResponse objResponse = new ChallanResponse();
            try
            {
                GRNBrowseDL objGRNBrowseDL = new GRNBrowseDL();
                objResponse.lstState = objGRNBrowseDL.GetState(Supplier_Id);
                objResponse.IsSuccess = true;
                objResponse.ClientMessage = "Success";
            }
            catch (Exception ex)
            {
                objResponse.IsSuccess = false;
                objResponse.ClientMessage = ex.ToString();
            }
            return objResponse;
        }
        /// <summary>
        /// Loads quotation master data for GUID and converts it through ObjectSerilizer into
        /// QuotationMasters before returning it in lstQuotationMasters.
        /// </summary>
        public SupplierPortalResponse GetQuotationMasters(int GUID)
        {
            SupplierPortalResponse objResponse = new SupplierPortalResponse();
            try
            {
                EnquiryBrowseDL obj = new EnquiryBrowseDL();
                objResponse.lstQuotationMasters = ObjectSerilizer.ConvertToType<QuotationMasters>(obj.getQuotationMasters(GUID));
                objResponse.IsSuccess = true;
                objResponse.ClientMessage = "Success";
            }
            catch (Exception ex)
            {
                objResponse.IsSuccess = false;
                objResponse.ClientMessage = ex.ToString();
            }
            return objResponse;
        }
        public BaseResponse SaveQuotation(string objQuotation)
        {
            BaseResponse objResponse = new BaseResponse();
            try
            {
                using (var ms = new MemoryStream(Encoding.Unicode.GetBytes(objQuotation)))
                {
                    var serializer = new DataContractJsonSerializer(typeof(QuotationMaster));
                    QuotationMaster _Quotation = (QuotationMaster)serializer.ReadObject(ms);
                    EnquiryBrowseDL objEnquiryBrowseDL = new EnquiryBrowseDL();
                    // The save result is returned as text in Data. For example, a returned 42
                    // becomes Data "42".
                    objResponse.Data = objEnquiryBrowseDL.SaveQuotation(_Quotation).ToString();
                    objResponse.IsSuccess = true;
                    objResponse.ClientMessage = "Success";
                }
            }
            catch (Exception ex)
            {
                objResponse.IsSuccess = false;
                objResponse.ClientMessage = ex.Message;
            }
            return objResponse;
        }
        /// <summary>
        /// Fills three placeholders in EmailBody, sends the result as UTF-8 HTML from the
        /// configured account over SMTP, and reports success or the exception message.
        /// </summary>
        public BaseResponse SendEmail(AlertSMSEmail objAlertSMSEmail)
        {
            BaseResponse objBaseResponse = new BaseResponse();
            try
            {
                // A null EmailBody throws NullReferenceException at the first Replace, which the
                // outer catch reports. A null replacement value just removes its placeholder,
                // because string.Replace treats null as empty.
                string strBody = objAlertSMSEmail.EmailBody;
                strBody = strBody.Replace("#OTP_NO", objAlertSMSEmail.OTP);
                strBody = strBody.Replace("#SubscriberName", objAlertSMSEmail.Name);
                strBody = strBody.Replace("#UserNameOrPassword", objAlertSMSEmail.UserNameOrPassword);
                string to = objAlertSMSEmail.ToEmail; //To address    
                string from = EmailConstants.Email_Id; //From address    
                MailMessage message = new MailMessage(from, to);
                message.Subject = EmailConstants.Subject;
                message.Body = strBody;
                message.BodyEncoding = System.Text.Encoding.UTF8;
                // With IsBodyHtml set, the substituted OTP, name and credential text become part
                // of the HTML exactly as given.
                message.IsBodyHtml = true;
                SmtpClient client = new SmtpClient(EmailConstants.Server_Name, EmailConstants.Server_Port);
                NetworkCredential basicCredential = new NetworkCredential(EmailConstants.Email_Id, EmailConstants.Password);
                client.EnableSsl = false;
                // UseDefaultCredentials is set to false before Credentials is assigned, because
                // changing UseDefaultCredentials afterwards would replace the explicit
                // credentials.
                client.UseDefaultCredentials = false;
                client.Credentials = basicCredential;
                try
                {
                    client.Send(message);
                }
                catch (Exception ex)
                {
                    // Rethrows with only the original message. The outer catch then copies that
                    // message into ClientMessage.
                    throw new Exception(ex.Message);
                }
                finally
                {
                    // Runs whether or not Send succeeded, so the message and client are always
                    // disposed.
                    message.Dispose();
                    client.Dispose();
                }
                // On success only IsSuccess is set, and ClientMessage stays at its default.
                objBaseResponse.IsSuccess = true;
            }
            catch (Exception ex)
            {
                objBaseResponse.IsSuccess = false;
                objBaseResponse.ClientMessage = ex.Message;
            }
            return (objBaseResponse);
        }
        /// <summary>
        /// Builds the gateway URL by inserting the mobile number and the escaped message text into
        /// SMSConstants.URL. It calls that URL through MakeWebRequest and decides success from the
        /// first field of the reply.
        /// </summary>
        public BaseResponse SendSMS(AlertSMSEmail objAlertSMSEmail)
        {
            Logger logger = Logger.GetInstance;
            BaseResponse objResponse = new BaseResponse();
            try
            {
                // The body is logged before substitution, so the log shows the template text, not
                // the final message.
                logger.Log("SMS Body: " + objAlertSMSEmail.SMSBody);
                logger.Log("SMS Mobile No.: " + objAlertSMSEmail.MobileNo);
                string strURL = SMSConstants.URL;
                string strReturn = "";
                string strBody = objAlertSMSEmail.SMSBody;
                // Unlike SendEmail, #SubscriberName is not replaced here. Only the OTP and
                // credential placeholders are filled.
                strBody = strBody.Replace("#OTP_NO", objAlertSMSEmail.OTP);
                strBody = strBody.Replace("#UserNameOrPassword", objAlertSMSEmail.UserNameOrPassword);
                strURL = strURL.Replace("#to", objAlertSMSEmail.MobileNo);
                // Only the message text is escaped with Uri.EscapeDataString, while MobileNo is
                // inserted as given. A null SMSBody fails at the first Replace, and the catch
                // reports it.
                strURL = strURL.Replace("#message", Uri.EscapeDataString(strBody));
                strReturn = MakeWebRequest(strURL);
                // ReadLine returns null for an empty reply, so both null and empty text are
                // treated as the service being down.
                if (string.IsNullOrEmpty(strReturn))
                {
                    objResponse.IsSuccess = false;
                    objResponse.ClientMessage = "SMS Service is down";
                }
                else
                {
                    string[] spltAr = strReturn.Split(';');
                    logger.Log("Return Data:" + strReturn);
                    // The first ';'-separated field must be the integer 1 for success. A reply of
                    // "1;ok" succeeds and "0;error" gives "SMS Service is down". A non-numeric
                    // first field throws FormatException, and the catch returns its message.
                    if (Convert.ToInt32(spltAr[0]) == 1)
                    {
                        objResponse.IsSuccess = true;
                    }
                    else
                    {
                        objResponse.IsSuccess = false;
                        objResponse.ClientMessage = "SMS Service is down";
                    }
                }
            }
            catch (Exception ex)
            {
                objResponse.IsSuccess = false;
                objResponse.ClientMessage = ex.Message;
                logger.Log(ex.Message);
            }
            return (objResponse);
        }
        /// <summary>
        /// Posts an empty form body to strURL, so every parameter travels in the query string, and
        /// returns only the first line of the response.
        /// </summary>
        private static string MakeWebRequest(string strURL)
        {
            string strReturn = "";
            StreamWriter stOut;
            // The Uri constructor throws UriFormatException for a malformed URL, and SendSMS's
            // catch reports it.
            Uri url = new Uri(strURL);

            HttpWebRequest myHttpWebReq = null;
            string strData = "";
            myHttpWebReq = (HttpWebRequest)System.Net.WebRequest.Create(url.AbsoluteUri);

            myHttpWebReq.Method = "POST";
            myHttpWebReq.ContentType = "application/x-www-form-urlencoded";

            // The request stream must be written and closed before GetResponse is called.
            // Disposing the writer closes it.
            using (stOut = new StreamWriter(myHttpWebReq.GetRequestStream()))
            {
                stOut.Write(strData);
            }

            // HttpWebRequest throws WebException for non-success HTTP statuses, and that exception
            // propagates to SendSMS's catch.
            using (HttpWebResponse res = (HttpWebResponse)myHttpWebReq.GetResponse())
            using (StreamReader sr = new StreamReader(res.GetResponseStream()))
            {
                strReturn = sr.ReadLine();
            }
            return (strReturn);
        }
    }
}
