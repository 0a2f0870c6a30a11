/*
 * Describes one row of a purchase-order listing. Dates arrive already formatted as strings, while
 * the amounts are decimals. POBrowseSummary.lstPOBrowse collects these rows.
 */
using System.Runtime.Serialization;
namespace CyreVan.POBrowse
{
    [DataContract]
    public class POBrowse
    {
        [DataMember]
        public string PO_SrNo { get; set; }
        [DataMember]
        public string Projnm { get; set; }
        /// <summary>
        /// Dates are strings here, so any sorting or comparing compares text, not date values.
        /// </summary>
        [DataMember]
        public string PO_Date_String { get; set; }
        [DataMember]
        public string ValidTill_Date_String { get; set; }
        [DataMember]
        public decimal Other_Amount { get; set; }
        [DataMember]
        public decimal Tax_Amt { get; set; }
        [DataMember]
        public decimal PO_Amt { get; set; }
        [DataMember]
        public decimal GRN_Amt { get; set; }
        [DataMember]
        public decimal Billed_Amt { get; set; }
        [DataMember]
        public string PO_Status { get; set; }
    }
}
