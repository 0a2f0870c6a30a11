/*
 * Describes one supplier quotation against an enquiry. The header terms are in QuotationMaster and
 * its lines in QuotationMasterDetails. Each details object has the same fields in two shapes:
 * typed scalars for a single line, and List<string> members, each mirroring one scalar. Nothing
 * here converts between the two shapes. The lists only make sense if index i means the same line
 * in every one of them.
 */
using System.Collections.Generic;
using System.Runtime.Serialization;
namespace CyreVan
{
    [DataContract]
    public class QuotationMaster
    {
        [DataMember]
        public int Quote_Id { get; set; }

        [DataMember]
        public int Supplier_Id { get; set; }

        [DataMember]
        public string Quote_No { get; set; }

        /// <summary>
        /// Quote_Date and Valid_Till are strings, so their format is whatever the sender supplies,
        /// and nothing here keeps Valid_Till after Quote_Date.
        /// </summary>
        [DataMember]
        public string Quote_Date { get; set; }

        [DataMember]
        public string Valid_Till { get; set; }

        [DataMember]
        public int Enquiry_id { get; set; }

        [DataMember]
        public string Loading { get; set; }

        [DataMember]
        public string Transportation { get; set; }

        [DataMember]
        public string Warranty { get; set; }
        /// <summary>
        /// The quotation's lines; this stays null unless the caller assigns a list.
        /// </summary>
        [DataMember]
        public List<QuotationMasterDetails> lstQuotationMasterDetails { get; set; }
    }
    public class QuotationMasterDetails
    {
       [DataMember]
        public int Material_Id { get; set; }

       [DataMember]
        public decimal Qty { get; set; }

       [DataMember]
        public string Specifications { get; set; }

       [DataMember]
        public int Brand_Id { get; set; }

       [DataMember]
        public int Unit_Id { get; set; }

       [DataMember]
        public decimal Conv_Fact { get; set; }

       [DataMember]
        public int Credit_Days { get; set; }

       [DataMember]
        public decimal Rate { get; set; }

       [DataMember]
        public decimal Discount { get; set; }

       [DataMember]
        public int Tax_Scheme_Id { get; set; }

       /// <summary>
       /// Amount, Total_Tax and Net_Amount are stored values, and none is derived here from Rate,
       /// Qty or Discount. Any consistency between them is up to whoever fills the object.
       /// </summary>
       [DataMember]
        public decimal Amount { get; set; }

       [DataMember]
        public decimal T1 { get; set; }

       [DataMember]
        public decimal T2 { get; set; }

       [DataMember]
        public decimal T3 { get; set; }

       [DataMember]
        public decimal T4 { get; set; }

       [DataMember]
        public decimal T5 { get; set; }

       [DataMember]
        public decimal T6 { get; set; }

       [DataMember]
        public decimal T7 { get; set; }

       [DataMember]
        public decimal T8 { get; set; }

       [DataMember]
        public decimal Total_Tax { get; set; }

       [DataMember]
        public decimal T_Curr { get; set; }

       [DataMember]
        public decimal TC_Rate { get; set; }

       [DataMember]
        public decimal TC_CF { get; set; }

       [DataMember]
        public decimal Net_Amount { get; set; }

       [DataMember]
        public string Remark { get; set; }

       [DataMember]
        public string Detail_Status { get; set; }

       [DataMember]
        public string HSN_Code { get; set; }

       /// <summary>
       /// Each list holds the string form of a scalar, so numeric entries must be parsed by the
       /// reader. For example, "12.5" in lstQty becomes the decimal 12.5 only after that parse. A
       /// list left unset is null, not empty.
       /// </summary>
       [DataMember]
       public List<string> lstMaterial_Id { get; set; }

       [DataMember]
       public List<string> lstQty { get; set; }

       [DataMember]
       public List<string> lstSpecifications { get; set; }

       [DataMember]
       public List<string> lstBrand_Id { get; set; }

       [DataMember]
       public List<string> lstUnit_Id { get; set; }
       [DataMember]
       public List<string> lstConv_Fact { get; set; }

       [DataMember]
       public List<string> lstCredit_Days { get; set; }

       [DataMember]
       public List<string> lstRate { get; set; }

       [DataMember]
       public List<string> lstDiscount { get; set; }

       [DataMember]
       public List<string> lstTax_Scheme_Id { get; set; }

       [DataMember]
       public List<string> lstAmount { get; set; }

       [DataMember]
       public List<string> lstT1 { get; set; }

       [DataMember]
       public List<string> lstT2 { get; set; }

       [DataMember]
       public List<string> lstT3 { get; set; }

       [DataMember]
       public List<string> lstT4 { get; set; }

       [DataMember]
       public List<string> lstT5 { get; set; }

       [DataMember]
       public List<string> lstT6 { get; set; }

       [DataMember]
       public List<string> lstT7 { get; set; }

       [DataMember]
       public List<string> lstT8 { get; set; }

       [DataMember]
       public List<string> lstTotal_Tax { get; set; }

       [DataMember]
       public List<string> lstT_Curr { get; set; }

       [DataMember]
       public List<string> lstTC_Rate { get; set; }

       [DataMember]
       public List<string> lstTC_CF { get; set; }

       [DataMember]
       public List<string> lstNet_Amount { get; set; }

       /// <summary>
       /// lstRemark and lstDetail_Status carry text and need no parsing, but they must still stay
       /// index-aligned with the numeric lists.
       /// </summary>
       [DataMember]
       public List<string> lstRemark { get; set; }

       [DataMember]
       public List<string> lstDetail_Status { get; set; }

       [DataMember]
       public List<string> lstHSN_Code { get; set; }
    }
}
