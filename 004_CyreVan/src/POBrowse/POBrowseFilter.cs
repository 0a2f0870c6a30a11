/*
 * Carries the inputs for a purchase-order listing: order number, supplier id, a date range as
 * strings, and its own PageIndex and PageSize rather than deriving from Pagination.
 */
using System.Runtime.Serialization;
namespace CyreVan.POBrowse
{
    [DataContract]
    public class POBrowseFilter
    {
        [DataMember]
        public int PO_No { get; set; }
        [DataMember]
        public int SupPortal_SupId { get; set; }
        [DataMember]
        public string Po_DateFrom { get; set; }
        [DataMember]
        public string Po_DateTo { get; set; }
        [DataMember]
        public int PageIndex { get; set; }
        [DataMember]
        public int PageSize { get; set; }
    }
}
