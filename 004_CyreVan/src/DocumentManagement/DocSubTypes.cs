/*
 * Serializable record of one document sub-type, linked to its parent type by DocType_Id. Only the
 * [DataMember] properties are carried by the data contract.
 */
using System.Runtime.Serialization;
namespace CyreVan.DocumentManagement
{
    [DataContract]
    public class DocSubTypes
    {
        [DataMember]
        public int DocSubType_Id { get; set; }
        [DataMember]
        public string Doc_Sub_Type { get; set; }
        [DataMember]
        public int DocType_Id { get; set; }
        [DataMember]
        public int GUID { get; set; }
    }
}
