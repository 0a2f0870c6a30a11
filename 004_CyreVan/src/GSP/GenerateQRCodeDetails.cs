/*
 * Serializable invoice details for a QR code. They include the GSTIN, UPI id, bank account with
 * IFSC, the invoice number and date as strings, and decimal totals split into CGST, SGST, IGST and
 * CESS parts. The file also holds GSPGSTTransIdList, the one-member wrapper that GSTR1 uses for
 * its list of transaction ids.
 */
using System.Runtime.Serialization;

namespace CyreVan.GSP
{
    [DataContract]
    public class GenerateQRCodeDetails
    {
        [DataMember]
        public string GSTIN_No { get; set; }
        [DataMember]
        public string UPI_ID { get; set; }
        [DataMember]
        public string Bank_ACC_No { get; set; }
        [DataMember]
        public string IFSC { get; set; }
        [DataMember]
        public string Invoice_No { get; set; }
        [DataMember]
        public string Invoice_Date { get; set; }
        [DataMember]
        public decimal Invoice_Value { get; set; }
        [DataMember]
        public decimal GST_Value { get; set; }
        [DataMember]
        public decimal CGST { get; set; }
        [DataMember]
        public decimal SGST { get; set; }
        [DataMember]
        public decimal IGST { get; set; }
        [DataMember]
        public decimal CESS { get; set; }
    }

    [DataContract]
    public class GSPGSTTransIdList
    {
        [DataMember]
        public int GST_Trans_Id { get; set; }
    }
}
