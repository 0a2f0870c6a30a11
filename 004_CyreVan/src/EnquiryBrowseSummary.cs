/*
 * Bundles enquiry rows, their material detail lines and the total count list into one serializable
 * reply.
 */
using System.Collections.Generic;
using System.Runtime.Serialization;

namespace CyreVan
{
    [DataContract]
    public class EnquiryBrowseSummary
    {
        [DataMember]
        public List<EnquiryBrowse> lstEnquiryBrowse { get; set; }
        [DataMember]
        public List<EnquiryBrowseDetail> lstEnquiryDetail { get; set; }
        [DataMember]
        public List<EnquiryBrowseCount> lstEnquiryCount { get; set; }
    }
}
