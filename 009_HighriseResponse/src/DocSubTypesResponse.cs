/*
 * Data-contract reply returning DocSubTypes records in Result alongside the inherited base fields.
 */
using System.Collections.Generic;
using System.Runtime.Serialization;
using CyreVan.DocumentManagement;

namespace HighriseResponse
{
    [DataContract]
    public class DocSubTypesResponse: BaseResponse
    {
        [DataMember]
        public List<DocSubTypes> Result { get; set; }
    }
}
