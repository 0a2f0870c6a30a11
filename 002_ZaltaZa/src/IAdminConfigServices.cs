using System.ServiceModel;
using System.ServiceModel.Web;
using HighriseResponse;

namespace ZaltaZa
{
    /// <summary>
    /// webHttp JSON contract: one parameter comes wrapped in a JSON POST body; several come in the
    /// query string of a GET.
    /// </summary>
    [ServiceContract]
    public interface IAdminConfigServices
    {
        [OperationContract]
        [WebGet(ResponseFormat = WebMessageFormat.Json)]
        LoginResponse Login(string UserName, string Password, string OrgCode, string BrowserFingerPrintKey);

        [OperationContract]
        [WebGet(ResponseFormat = WebMessageFormat.Json)]
        LoginResponse logout(string UserId, int LogID, int GUID, string BrowserFingerPrintKey);
    }
}
