using System.Web.Services;
using System.Web.Services.Protocols;

namespace ZaltaZa.getfaith
{
    /// <summary>
    /// SOAP client of the licence service (the web reference "getfaith"), holding only the calls
    /// this program makes; its address is the ZaltaZa_getfaith_GetFaith application setting.
    /// </summary>
    [WebServiceBinding(Name = "GetFaithSoap", Namespace = "http://tempuri.org/")]
    public class GetFaith : SoapHttpClientProtocol
    {
        public GetFaith()
        {
            this.Url = global::ZaltaZa.Properties.Settings.Default.ZaltaZa_getfaith_GetFaith;
        }

        /// <summary>
        /// Answers the licence's state as JSON text (valid, message, Modules, valid_till, ...).
        /// </summary>
        [SoapDocumentMethod("http://tempuri.org/CheckKey", RequestNamespace = "http://tempuri.org/", ResponseNamespace = "http://tempuri.org/", Use = System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle = SoapParameterStyle.Wrapped)]
        public string CheckKey(string LicenseKey, int GUID, string InstallationId, int ProductType)
        {
            object[] results = this.Invoke("CheckKey", new object[] { LicenseKey, GUID, InstallationId, ProductType });
            return (string)results[0];
        }

        [SoapDocumentMethod("http://tempuri.org/CheckPullMenuStatus", RequestNamespace = "http://tempuri.org/", ResponseNamespace = "http://tempuri.org/", Use = System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle = SoapParameterStyle.Wrapped)]
        public string CheckPullMenuStatus(string LicenseKey)
        {
            object[] results = this.Invoke("CheckPullMenuStatus", new object[] { LicenseKey });
            return (string)results[0];
        }
    }
}
