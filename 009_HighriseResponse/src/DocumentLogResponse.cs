/*
 * Data-contract reply whose Result lists DocumentLog entries next to the shared base fields.
 */
using CyreVan.DocumentManagement;
using System.Collections.Generic;
using System.Runtime.Serialization;

namespace HighriseResponse
{
    [DataContract]
    public class DocumentLogResponse : BaseResponse
    {
        [DataMember]
        public List<DocumentLog> Result { get; set; }
    }
}
