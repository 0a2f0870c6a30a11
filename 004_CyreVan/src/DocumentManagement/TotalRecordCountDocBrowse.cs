/*
 * Single-value wrapper that carries the total row count for a document listing.
 */
using System.Runtime.Serialization;
namespace CyreVan.DocumentManagement
{
    [DataContract]
    public class TotalRecordCountDocBrowse
    {
        [DataMember]
        public int TotalRecordCount { get; set; }
    }
}
