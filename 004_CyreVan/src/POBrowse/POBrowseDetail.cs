/*
 * Describes one line item of a purchase order, identified by PO_SrNo and PODetail_Id. Quantities
 * and rates are decimals and dates are preformatted strings. POBrowseSummary.lstPODetail holds
 * these rows.
 */
using System.Runtime.Serialization;

namespace CyreVan.POBrowse
{
    [DataContract]
    public class POBrowseDetail
    {
        /// <summary>
        /// PO_SrNo is a string here but an int in PurchaseBillsDetails, so matching the two needs a
        /// conversion.
        /// </summary>
        [DataMember]
        public string PO_SrNo { get; set; }
        [DataMember]
        public int PODetail_Id { get; set; }
        [DataMember]
        public string PO_Date_String { get; set; }
        [DataMember]
        public string ValidTill_Date_String { get; set; }
        [DataMember]
        public string Projnm { get; set; }
        [DataMember]
        public string Material_Name { get; set; }
        /// <summary>
        /// qty and RecQty are separate decimals, and nothing here derives one from the other.
        /// </summary>
        [DataMember]
        public decimal qty { get; set; }
        [DataMember]
        public decimal RecQty { get; set; }
        [DataMember]
        public string Unit_Name { get; set; }
        [DataMember]
        public decimal Po_Rate { get; set; }
        [DataMember]
        public decimal Discount { get; set; }
        [DataMember]
        public decimal Basic_Rate { get; set; }
        [DataMember]
        public decimal T1_Amt { get; set; }
        [DataMember]
        public int Material_No { get; set; }
    }
}
