/*
 * Wraps a single total record count for enquiry browse results.
 */
using System.Runtime.Serialization;

namespace CyreVan
{
    [DataContract]
    public class EnquiryBrowseCount
    {
        [DataMember]
        public int TotalRecordCount {get;set;}
    }
}
