/*
 * Serializable row for a document listing. It holds the name, extension, type labels, uploader and
 * size as display strings, plus DocType_Id, DocSubType_Id and Default_Location, which use the same
 * names as in DocTypesDetail and DocSubTypes. Upload_Date and Doc_Size are strings, so any
 * formatting happens before the row is filled.
 */
using System.Runtime.Serialization;
namespace CyreVan.DocumentManagement
{
    [DataContract]
    public class DocumentBrowse
    {
        [DataMember]
        public int Sr_No { get; set; }
        [DataMember]
        public string Doc_Name { get; set; }
        [DataMember]
        public string extension { get; set; }
        [DataMember]
        public string Doc_Type_Header { get; set; }
        [DataMember]
        public string Doc_Type { get; set; }
        [DataMember]
        public string Upload_Date { get; set; }
        [DataMember]
        public string Uploaded_By { get; set; }
        [DataMember]
        public string Doc_Size { get; set; }
        [DataMember]
        public int DocType_Id { get; set; }
        [DataMember]
        public int DocSubType_Id { get; set; }
        [DataMember]
        public string Default_Location { get; set; }
        /// <summary>
        /// Doc_Exists is an int rather than a bool, and it reads 0 when unset.
        /// </summary>
        [DataMember]
        public int Doc_Exists { get; set; }
    }
}
