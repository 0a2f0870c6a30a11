/*
 * Data-contract reply that adds the list of Document records, lstDocuments, to the base fields.
 */
using System.Collections.Generic;
using System.Runtime.Serialization;
using CyreVan.DocumentManagement;
namespace HighriseResponse
{
    [DataContract]
    public class DocumentResponse:BaseResponse
    {
        [DataMember]
        public List<Document> lstDocuments { get; set; }
    }
}
