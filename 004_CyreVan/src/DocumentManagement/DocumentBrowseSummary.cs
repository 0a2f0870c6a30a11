/*
 * Serializable per-type tally for a document listing. It holds a count and a separate
 * Deleted_Count, keyed by the Doc_Type label.
 */
using System.Runtime.Serialization;
namespace CyreVan.DocumentManagement
{
    [DataContract]
    public class DocumentBrowseSummary
    {
        [DataMember]
        public string Doc_Type { get; set; }
        [DataMember]
        public int Doc_Count { get; set; }
        [DataMember]
        public int Deleted_Count { get; set; }
    }
}
