/*
 * One enquiry row for a browse list, with number, project, status and id. Each of its four dates
 * appears twice, as a DateTime and as a string.
 */
using System;
using System.Runtime.Serialization;
namespace CyreVan
{
   [DataContract]
   public class EnquiryBrowse
    {

       [DataMember]
       public string Enquiry_No { get; set; }

       [DataMember]
       public string ProjNm { get; set; }

       /// <summary>
       /// Each _String member is set separately from its DateTime and nothing keeps the two in
       /// step. Filling only the DateTime leaves the text null.
       /// </summary>
       [DataMember]
       public DateTime Enquiry_Date { get; set; }

       [DataMember]
       public string Enquiry_Date_String { get; set; }

       [DataMember]
       public DateTime Due_Date { get; set; }

       [DataMember]
       public string Due_Date_String { get; set; }

       [DataMember]
       public DateTime Expiry_Date { get; set; }

       [DataMember]
       public string Expiry_Date_String { get; set; }

       [DataMember]
       public DateTime Float_Date { get; set; }

       [DataMember]
       public string Float_Date_String { get; set; }

       [DataMember]
       public string Float_Status { get; set; }

       [DataMember]
       public int Enquiry_Id { get; set; }


    }
}
