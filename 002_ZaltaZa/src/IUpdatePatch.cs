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
    public interface IUpdatePatch
    {
        [OperationContract]
        [WebGet(ResponseFormat = WebMessageFormat.Json)]
        string GetVersion();

        [OperationContract]
        [WebInvoke(Method = "POST", BodyStyle = WebMessageBodyStyle.WrappedRequest, RequestFormat = WebMessageFormat.Json, ResponseFormat = WebMessageFormat.Json)]
        ModuleMasterResponse GetSubscribedModuleList(string objData);

        [OperationContract]
        [WebInvoke(Method = "POST", BodyStyle = WebMessageBodyStyle.WrappedRequest, RequestFormat = WebMessageFormat.Json, ResponseFormat = WebMessageFormat.Json)]
        PatchReleaseResponse GetPatchReleaseDetails(string objData);

        [OperationContract]
        [WebInvoke(Method = "POST", BodyStyle = WebMessageBodyStyle.WrappedRequest, RequestFormat = WebMessageFormat.Json, ResponseFormat = WebMessageFormat.Json)]
        BaseResponse SavePatchApplication(string objData);
    }
}
