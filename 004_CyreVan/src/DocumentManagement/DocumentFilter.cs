/*
 * Serializable request parameters for document operations. It combines the document type, the GUID
 * value, the owning entity's type and id, the uploaded file name, the calling user and a Right_Id.
 */
using System.Runtime.Serialization;
namespace CyreVan.DocumentManagement
{
   [DataContract]
  public class DocumentFilter
    {
        [DataMember]
        public int DocType_Id { get; set; }
        [DataMember]
        public int GUID { get; set; }
        [DataMember]
        public int Entity_Type { get; set; }
        [DataMember]
        public int Entity_Id { get; set; }
        [DataMember]
        public string Uploaded_File_Name { get; set; }
        [DataMember]
        public int Sr_No { get; set; }
        [DataMember]
        public string Dispatched_By { get; set; }
        [DataMember]
        public string UserId { get; set; }
        [DataMember]
        public int Right_Id { get; set; }
        /// <summary>
        /// Text form of the document type, carried alongside the numeric DocType_Id. Nothing in
        /// this class keeps the two consistent.
        /// </summary>
        [DataMember]
        public string strDoc_Type { get; set; }

    }
}
