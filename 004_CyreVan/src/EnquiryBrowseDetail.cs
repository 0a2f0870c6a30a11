/*
 * One material line of an enquiry: project, material name and number, quantity, brand,
 * specifications and unit. Unlike EnquiryBrowse, Enquiry_No here is an int, so moving it between
 * the two types needs a conversion.
 */
using System;
using System.Runtime.Serialization;
namespace CyreVan
{
    [DataContract]
    public class EnquiryBrowseDetail
    {
        [DataMember]
        public int Enquiry_No { get; set; }

        [DataMember]
        public DateTime Enquiry_Date { get; set; }

        [DataMember]
        public string Enquiry_Date_String { get; set; }

        [DataMember]
        public string ProjNm { get; set; }

        [DataMember]
        public string Material_Name { get; set; }

        [DataMember]
        public Decimal Qty { get; set; }

        [DataMember]
        public string Brand { get; set; }

        [DataMember]
        public string Specifications { get; set; }

        [DataMember]
        public string Unit_Name { get; set; }

        [DataMember]
        public int Material_No { get; set; }
    }
}
