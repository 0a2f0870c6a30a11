/*
 * Bundles three result sets of a purchase-order query into one serializable response: header rows,
 * line items and the count.
 */
using System.Collections.Generic;
using System.Runtime.Serialization;
namespace CyreVan.POBrowse
{
    [DataContract]
    public class POBrowseSummary
    {
        [DataMember]
        public List<POBrowse> lstPOBrowse { get; set; }
        [DataMember]
        public List<POBrowseDetail> lstPODetail { get; set; }
        /// <summary>
        /// The count comes as a list, so readers take it from an element. A null or empty list
        /// yields no count.
        /// </summary>
        [DataMember]
        public List<POBrowseCount> lstPOCount { get; set; } 
    }
}
