/*
 * Declares speech command operations for a WCF REST endpoint: listing modules and commands,
 * fetching, saving and deleting a command. Each takes one string named objData in a wrapped JSON
 * POST body and returns its response object as bare JSON.
 */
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
    public interface ISpeechRecognitionService
    {
        /// <summary>
        /// objData is a JSON string, so structured input must be sent as escaped text, e.g.
        /// {"objData":"{\"a\":1}"}; a nested object in its place does not deserialize into the
        /// string.
        /// </summary>
        [OperationContract]
        [WebInvoke(Method = "POST", BodyStyle = WebMessageBodyStyle.WrappedRequest, RequestFormat = WebMessageFormat.Json, ResponseFormat = WebMessageFormat.Json)]
        ModuleMenuResponse GetModuleList(string objData);

        [OperationContract]
        [WebInvoke(Method = "POST", BodyStyle = WebMessageBodyStyle.WrappedRequest, RequestFormat = WebMessageFormat.Json, ResponseFormat = WebMessageFormat.Json)]
        SpeechRecognitionResponse ViewSpeechCommandList(string objData);

        [OperationContract]
        [WebInvoke(Method = "POST", BodyStyle = WebMessageBodyStyle.WrappedRequest, RequestFormat = WebMessageFormat.Json, ResponseFormat = WebMessageFormat.Json)]
        BaseResponse AddEditSpeechCommand(string objData);

        [OperationContract]
        [WebInvoke(Method = "POST", BodyStyle = WebMessageBodyStyle.WrappedRequest, RequestFormat = WebMessageFormat.Json, ResponseFormat = WebMessageFormat.Json)]
        BaseResponse DeleteSpeechCommand(string objData);

        [OperationContract]
        [WebInvoke(Method = "POST", BodyStyle = WebMessageBodyStyle.WrappedRequest, RequestFormat = WebMessageFormat.Json, ResponseFormat = WebMessageFormat.Json)]
        SpeechRecognitionCommandResponse FetchSpeechCommand(string objData);
    }
}
