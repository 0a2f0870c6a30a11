/*
 * Declares document operations for a WCF REST endpoint, all of them GETs keyed by file name or
 * entity and GUID, with replies in JSON except the download.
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
    public interface IDocumentManagementService
    {
        /// <summary>
        /// The string comes back as a quoted JSON string literal, not as bare text.
        /// </summary>
        [OperationContract]
        [WebGet(ResponseFormat = WebMessageFormat.Json)]
        string getVersion();

        [OperationContract]
        [WebGet(ResponseFormat = WebMessageFormat.Json)]
        DocumentResponse getDocuments(int EntityTypeId, int EntityId, int GUID);

        [OperationContract]
        [WebGet(ResponseFormat = WebMessageFormat.Json)]
        FileExistResponse FileExist(string FileName, int EntityTypeId, int GUID);

        [OperationContract]
        [WebGet(ResponseFormat = WebMessageFormat.Json)]
        PreviewResponse GetFilePreview(string FileName, int EntityTypeId, int GUID);

        /// <summary>
        /// A Stream return bypasses the JSON setting: WCF writes the stream's bytes as the raw
        /// response body.
        /// </summary>
        [OperationContract]
        [WebGet(ResponseFormat = WebMessageFormat.Json)]
        System.IO.Stream DownloadDocument(string FileName, int EntityTypeId, int GUID);

        [OperationContract]
        [WebGet(ResponseFormat = WebMessageFormat.Json)]
        BaseResponse DeleteDocument(string FileName, int EntityTypeId, int SrNo, string UserName, int GUID);
    }
}
