/*
 * Criteria for browsing a supplier's enquiries: supplier id, a date range as strings, GUID as a
 * string, and page index and size. Nothing here parses the dates.
 */
using System.Runtime.Serialization;

namespace CyreVan
{
  [DataContract]
    public class EnquiryBrowseFilter
    {
        [DataMember]
        public int SupPortal_SupId { get; set; }

        [DataMember]
        public string From_Date { get; set; }

        [DataMember]
        public string To_Date { get; set; }

        [DataMember]
        public string GUID { get; set; }

        [DataMember]
        public int PageIndex { get; set; }

        [DataMember]
        public int PageSize { get; set; }
    }
}
