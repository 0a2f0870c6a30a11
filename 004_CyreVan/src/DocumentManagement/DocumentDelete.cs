/*
 * Serializable outcome record for one document, identified by SrNo, with a text Message and an
 * integer Status.
 */
using System.Runtime.Serialization;
namespace CyreVan.DocumentManagement
{
    [DataContract]
    public class DocumentDelete
    {
        [DataMember]
        public int SrNo { get; set; }
        [DataMember]
        public string Message { get; set; }
        [DataMember]
        public int Status { get; set; }
    }
}
