/*
 * Data-contract reply returning DocumentDelete results in lstresponse alongside the inherited base
 * fields.
 */
using System.Collections.Generic;
using System.Runtime.Serialization;
using CyreVan.DocumentManagement;

namespace HighriseResponse
{
    [DataContract]
    public class DocumentDeleteResponse:BaseResponse
    {
        [DataMember]
        public List<DocumentDelete> lstresponse { get; set; }
    }
}
