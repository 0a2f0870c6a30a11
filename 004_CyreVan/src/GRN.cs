/*
 * Flat data contract for one goods receipt line. It mixes receipt facts (number, date, challan,
 * gate register, vehicle, invoice) with line facts (material, quantities, rate, amount). Its dates
 * exist only as preformatted strings, so this type supports no date arithmetic.
 */
using System.Runtime.Serialization;

namespace CyreVan
{
   [DataContract]
    public class GRN
    {
        [DataMember]
        public int GRN_SrNo { get; set; }

        [DataMember]
        public int GRN_No { get; set; }

        [DataMember]
        public string GRN_Date_String { get; set; }

        [DataMember]
        public int ProjNo { get; set; }

        [DataMember]
        public string Project_Name { get; set; }

        [DataMember]
        public int Material_No { get; set; }

        [DataMember]
        public string Mat_Name { get; set; }

        /// <summary>
        /// PODetail_id, PO_SrNo and WO_No are plain ints, so an unset one reads 0 rather than null.
        /// </summary>
        [DataMember]
        public int PODetail_id { get; set; }

        [DataMember]
        public int PO_SrNo { get; set; }

        [DataMember]
        public int WO_No { get; set; }

        /// <summary>
        /// Good_Qty, Retained_Qty, Rejected_Qty and Challan_Qty are separate decimals, and nothing
        /// here enforces any sum between them.
        /// </summary>
        [DataMember]
        public decimal Good_Qty { get; set; }

        [DataMember]
        public string Chall_No { get; set; }

        [DataMember]
        public int SuppOrStoreNo { get; set; }

        [DataMember]
        public string Supplier_Name { get; set; }

        [DataMember]
        public int GRN_Status { get; set; }

        [DataMember]
        public int GRN_Type { get; set; }

        [DataMember]
        public string Store_Name { get; set; }

        [DataMember]
        public string Brand_Name { get; set; }

        [DataMember]
        public decimal Retained_Qty { get; set; }

        [DataMember]
        public decimal Rejected_Qty { get; set; }

        [DataMember]
        public decimal Rate { get; set; }

        /// <summary>
        /// GRN_Amount is stored, not computed from Rate and a quantity, so it can differ from their
        /// product.
        /// </summary>
        [DataMember]
        public decimal GRN_Amount { get; set; }

        [DataMember]
        public string Unit_Name { get; set; }

      [DataMember]
        public string Challan_Date_String { get; set; }

        [DataMember]
        public decimal Challan_Qty { get; set; }

        [DataMember]
        public string Vehicle_No { get; set; }

        [DataMember]
        public string Invoice_No { get; set; }

        [DataMember]
        public string GateReg_No { get; set; }

        [DataMember]
        public string GateReg_Date_String { get; set; }

        [DataMember]
        public string Remark { get; set; }
    }
}
