/*
 * Declares display theme operations for a WCF REST endpoint: saving a theme, saving a user's theme
 * choice, reading either, and deleting a theme. All five take one string named objData in a
 * wrapped JSON POST body and return an object serialized as JSON.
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
    public interface IThemeService
    {
        /// <summary>
        /// Posted as {"objData":"..."} to SaveDisplayTheme; the reply is the BaseResponse itself,
        /// not wrapped in a SaveDisplayThemeResult member, because only the request is wrapped.
        /// </summary>
        [OperationContract]
        [WebInvoke(Method = "POST", BodyStyle = WebMessageBodyStyle.WrappedRequest, RequestFormat = WebMessageFormat.Json, ResponseFormat = WebMessageFormat.Json)]
        BaseResponse SaveDisplayTheme(string objData);

        [OperationContract]
        [WebInvoke(Method = "POST", BodyStyle = WebMessageBodyStyle.WrappedRequest, RequestFormat = WebMessageFormat.Json, ResponseFormat = WebMessageFormat.Json)]
        BaseResponse SaveDisplayThemeUser(string objData);

        [OperationContract]
        [WebInvoke(Method = "POST", BodyStyle = WebMessageBodyStyle.WrappedRequest, RequestFormat = WebMessageFormat.Json, ResponseFormat = WebMessageFormat.Json)]
        DisplayThemeEditResponse GetDisplayTheme(string objData);

        [OperationContract]
        [WebInvoke(Method = "POST", BodyStyle = WebMessageBodyStyle.WrappedRequest, RequestFormat = WebMessageFormat.Json, ResponseFormat = WebMessageFormat.Json)]
        DisplayThemeUserResponse GetDisplayThemeUser(string objData);

        [OperationContract]
        [WebInvoke(Method = "POST", BodyStyle = WebMessageBodyStyle.WrappedRequest, RequestFormat = WebMessageFormat.Json, ResponseFormat = WebMessageFormat.Json)]
        BaseResponse DeleteDisplayTheme(string objData);
    }
}
