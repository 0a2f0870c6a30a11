/*
 * Describes one line behind a purchase bill, keyed by GRN_No. Each line carries its challan number
 * and date, the purchase order number and date, material, quantities, rate, amount, tax scheme and
 * unit. The decimals are stored as given and none is computed from another.
 */
using System.Runtime.Serialization;

namespace CyreVan
{
    [DataContract]
    public class PurchaseBillsDetails
    {
        [DataMember]
        public int GRN_No
        {
            get;
            set;
        }

        [DataMember]
        public string Chall_No
        {
            get;
            set;
        }

        [DataMember]
        public string Challan_Date_String
        {
            get;
            set;
        }

        [DataMember]
        public decimal Challan_Qty
        {
            get;
            set;
        }

        /// <summary>
        /// PO_SrNo is an int here but a string in POBrowse and POBrowseDetail.
        /// </summary>
        [DataMember]
        public int PO_SrNo
        {
            get;
            set;
        }
        /// <summary>
        /// PO_Date lacks the _String suffix used elsewhere, yet it holds date text the same way.
        /// </summary>
        [DataMember]
        public string PO_Date
        {
            get;
            set;
        }
        [DataMember]
        public string Material_Name
        {
            get;
            set;
        }
        [DataMember]
        public decimal Good_Qty
        {
            get;
            set;
        }
        [DataMember]
        public decimal Rate
        {
            get;
            set;
        }
        /// <summary>
        /// GRN_Amount is stored as supplied. Nothing here multiplies Good_Qty by Rate.
        /// </summary>
        [DataMember]
        public decimal GRN_Amount
        {
            get;
            set;
        }
        [DataMember]
        public string TaxScheme
        {
            get;
            set;
        }
        [DataMember]
        public string Unit_Name
        {
            get;
            set;
        }
    }
}
