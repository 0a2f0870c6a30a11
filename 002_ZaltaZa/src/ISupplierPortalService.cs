/*
 * Declares supplier portal operations for a WCF REST endpoint: browses of purchase orders,
 * enquiries, goods receipts and purchase bills, masters for units, states and quotations, saving a
 * quotation, and sending email or SMS alerts. Every operation is a wrapped JSON POST, even those
 * taking a single int, and every reply is written as bare JSON.
 */
using System.ServiceModel;
using System.ServiceModel.Web;
using CyreVan;
using HighriseResponse;

namespace ZaltaZa
{
    /// <summary>
    /// webHttp JSON contract: one parameter comes wrapped in a JSON POST body; several come in the
    /// query string of a GET.
    /// </summary>
    [ServiceContract]
    public interface ISupplierPortalService
    {
        /// <summary>
        /// Browse calls take their filters as one string, so the body must be
        /// {"objData":"&lt;escaped JSON text&gt;"}; renaming the parameter changes the member the
        /// client must send.
        /// </summary>
        [OperationContract]
        [WebInvoke(Method = "POST", BodyStyle = WebMessageBodyStyle.WrappedRequest, RequestFormat = WebMessageFormat.Json, ResponseFormat = WebMessageFormat.Json)]
        SupplierPortalResponse getPOBrowse(string objData);

        [OperationContract]
        [WebInvoke(Method = "POST", BodyStyle = WebMessageBodyStyle.WrappedRequest, RequestFormat = WebMessageFormat.Json, ResponseFormat = WebMessageFormat.Json)]
        SupplierPortalResponse getEnquiryBrowse(string objData);

        [OperationContract]
        [WebInvoke(Method = "POST", BodyStyle = WebMessageBodyStyle.WrappedRequest, RequestFormat = WebMessageFormat.Json, ResponseFormat = WebMessageFormat.Json)]
        GRNResponse GetGRNBrowseData(string objData);

        [OperationContract]
        [WebInvoke(Method = "POST", BodyStyle = WebMessageBodyStyle.WrappedRequest, RequestFormat = WebMessageFormat.Json, ResponseFormat = WebMessageFormat.Json)]
        PurchaseBillsResponse GetPurchaseBillsBrowseData(string objData);

        [OperationContract]
        [WebInvoke(Method = "POST", BodyStyle = WebMessageBodyStyle.WrappedRequest, RequestFormat = WebMessageFormat.Json, ResponseFormat = WebMessageFormat.Json)]
        PurchaseBillsDetailsResponse GetPurchaseBillsDetailsBrowseData(string objData);

        /// <summary>
        /// An int parameter also goes in the POST body, e.g. {"GUID":7}, not in the query string.
        /// </summary>
        [OperationContract]
        [WebInvoke(Method = "POST", BodyStyle = WebMessageBodyStyle.WrappedRequest, RequestFormat = WebMessageFormat.Json, ResponseFormat = WebMessageFormat.Json)]
        ChallanResponse GetUnitList(int GUID);

        [OperationContract]
        [WebInvoke(Method = "POST", BodyStyle = WebMessageBodyStyle.WrappedRequest, RequestFormat = WebMessageFormat.Json, ResponseFormat = WebMessageFormat.Json)]
        ChallanResponse GetState(int Supplier_Id);

        [OperationContract]
        [WebInvoke(Method = "POST", BodyStyle = WebMessageBodyStyle.WrappedRequest, RequestFormat = WebMessageFormat.Json, ResponseFormat = WebMessageFormat.Json)]
        SupplierPortalResponse GetQuotationMasters(int GUID);

        /// <summary>
        /// Its body member is objQuotation, not objData like the other string operations.
        /// </summary>
        [OperationContract]
        [WebInvoke(Method = "POST", BodyStyle = WebMessageBodyStyle.WrappedRequest, RequestFormat = WebMessageFormat.Json, ResponseFormat = WebMessageFormat.Json)]
        BaseResponse SaveQuotation(string objQuotation);

        /// <summary>
        /// The AlertSMSEmail object is sent nested, as {"objAlertSMSEmail":{...}}, with its own
        /// data members inside; SendSMS takes the same shape.
        /// </summary>
        [OperationContract]
        [WebInvoke(Method = "POST", BodyStyle = WebMessageBodyStyle.WrappedRequest, RequestFormat = WebMessageFormat.Json, ResponseFormat = WebMessageFormat.Json)]
        BaseResponse SendEmail(AlertSMSEmail objAlertSMSEmail);

        [OperationContract]
        [WebInvoke(Method = "POST", BodyStyle = WebMessageBodyStyle.WrappedRequest, RequestFormat = WebMessageFormat.Json, ResponseFormat = WebMessageFormat.Json)]
        BaseResponse SendSMS(AlertSMSEmail objAlertSMSEmail);
    }
}
