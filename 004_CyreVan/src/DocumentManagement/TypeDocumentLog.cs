/*
 * Serializable upload log record with the same name, entity, status and sub-type members as
 * DocumentLog, but with an integer Status instead of an upload date string. State is described by
 * Status, Upload_Status_id and Upload_Status, and this class does not tie them together.
 */
using System.Runtime.Serialization;
namespace CyreVan.DocumentManagement
{
    [DataContract]
    public class TypeDocumentLog
    {
        [DataMember]
        public int Sr_No { get; set; }
        [DataMember]
        public int Entity_Type { get; set; }
        [DataMember]
        public int Entity_Id { get; set; }
        [DataMember]
        public string Remark { get; set; }
        [DataMember]
        public string Original_File_Name { get; set; }
        [DataMember]
        public string Uploaded_File_Name { get; set; }
        [DataMember]
        public string Uploaded_By { get; set; }
        [DataMember]
        public int Status { get; set; }
        [DataMember]
        public string Document_Type { get; set; }
        [DataMember]
        public string Comp_Name { get; set; }
        [DataMember]
        public int GUID { get; set; }
        [DataMember]
        public int Upload_Status_id { get; set; }
        [DataMember]
        public string Upload_Status { get; set; }
        [DataMember]
        public int DocSubType_Id { get; set; }
    }
}
