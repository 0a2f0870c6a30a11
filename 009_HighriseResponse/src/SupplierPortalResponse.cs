/*
 * Bundles purchase order, enquiry and quotation summaries into one response. Any of the three
 * stays null unless it is assigned.
 */
using System.Runtime.Serialization;
using CyreVan;
using CyreVan.POBrowse;

namespace HighriseResponse
{
    [DataContract]
    public class SupplierPortalResponse : BaseResponse
    {
        [DataMember]
        public POBrowseSummary lstPOs { get; set; }
        [DataMember]
        public EnquiryBrowseSummary lstEnquiries { get; set; }
        [DataMember]
        public QuotationMasters lstQuotationMasters { get; set; }
    }
}
