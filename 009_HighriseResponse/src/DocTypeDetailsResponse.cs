/*
 * Reply returning DocTypesDetail records in Result, with its DataMember attribute written with the
 * full namespace.
 */
using CyreVan.DocumentManagement;
using System.Collections.Generic;

namespace HighriseResponse
{
    public class DocTypeDetailsResponse : BaseResponse
    {
        [System.Runtime.Serialization.DataMember]
        public List<DocTypesDetail> Result { get; set; }
    }
}
