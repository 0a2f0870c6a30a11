/*
 * Serializable log entry for one uploaded file. It records the stored and original file names, the
 * uploader, the upload date as a string, the owning entity, the upload status as both an id and
 * text, and the sub-type. It matches TypeDocumentLog member for member, except that it has
 * Upload_Date_String where TypeDocumentLog has an integer Status.
 */
using System.Runtime.Serialization;
namespace CyreVan.DocumentManagement
{
    [DataContract]
    public class DocumentLog
    {
        [DataMember]
        public string Uploaded_File_Name { get; set; }
        [DataMember]
        public string Uploaded_By { get; set; }
        [DataMember]
        public string Upload_Date_String { get; set; }
        [DataMember]
        public int Sr_No { get; set; }
        [DataMember]
        public string Original_File_Name { get; set; }
        [DataMember]
        public int Entity_Type { get; set; }
        [DataMember]
        public int Entity_Id { get; set; }
        [DataMember]
        public string Remark { get; set; }
        [DataMember]
        public int Upload_Status_id { get; set; }
        [DataMember]
        public string Upload_Status { get; set; }
        [DataMember]
        public string Document_Type { get; set; }
        [DataMember]
        public string Comp_Name { get; set; }
        [DataMember]
        public int GUID { get; set; }
        [DataMember]
        public int DocSubType_Id { get; set; }
    }
}
