/*
 * Serializable line item of a GST document. It holds the description, HSN and barcode, the
 * quantities and rate, and a tax breakdown with a rate and an amount for each of CGST, SGST, IGST,
 * CESS and state CESS, ending in TotalValue. DocId links the item to its document, and
 * GST_Trans_Id links it to a transaction; that same key appears in GSPGSTTransIdList and in the
 * delete payload.
 */
using System.Runtime.Serialization;

namespace CyreVan.GSP
{
    [DataContract]
    public class GSTDocumentItems
    {
        [DataMember]
        public int DocId { get; set; }
        /// <summary>
        /// SrNo is a long here, while the document-management classes use int serial numbers.
        /// </summary>
        [DataMember]
        public long SrNo { get; set; }
        [DataMember]
        public string ItemDescription { get; set; }
        [DataMember]
        public string SupplyType { get; set; }
        [DataMember]
        public string HSN { get; set; }
        [DataMember]
        public string BarCode { get; set; }
        /// <summary>
        /// Quantities and money are decimal, so base-ten amounts keep exact values. The class
        /// computes nothing, so TotalValue and the tax amounts hold whatever the producer set.
        /// </summary>
        [DataMember]
        public decimal Quantity { get; set; }
        [DataMember]
        public decimal FreeQuantity { get; set; }
        [DataMember]
        public string UOM { get; set; }
        [DataMember]
        public decimal RATE { get; set; }
        [DataMember]
        public decimal Amount { get; set; }
        [DataMember]
        public decimal Discount { get; set; }
        [DataMember]
        public decimal PreTaxVal { get; set; }
        [DataMember]
        public decimal AssessableValue { get; set; }
        [DataMember]
        public decimal GSTNetRate { get; set; }
        [DataMember]
        public decimal CGSTRate { get; set; }
        [DataMember]
        public decimal CGST { get; set; }
        [DataMember]
        public decimal SGSTRate { get; set; }
        [DataMember]
        public decimal SGST { get; set; }
        [DataMember]
        public decimal IGSTRate { get; set; }
        [DataMember]
        public decimal IGST { get; set; }
        [DataMember]
        public decimal CESSRate { get; set; }
        [DataMember]
        public decimal CESS { get; set; }
        /// <summary>
        /// CESSBasis and StateCESSBasis sit next to their rate and amount, and nothing here checks
        /// that the three agree.
        /// </summary>
        [DataMember]
        public decimal CESSBasis { get; set; }
        [DataMember]
        public decimal StateCESSRate { get; set; }
        [DataMember]
        public decimal StateCESS { get; set; }
        [DataMember]
        public decimal StateCESSBasis { get; set; }
        [DataMember]
        public decimal OtherCharge { get; set; }
        [DataMember]
        public decimal TotalValue { get; set; }
        [DataMember]
        public string OrderLineRef { get; set; }
        [DataMember]
        public string MadeInCountry { get; set; }
        [DataMember]
        public string ProductSrNo { get; set; }
        [DataMember]
        public int GST_Trans_Id { get; set; }
    }
}
