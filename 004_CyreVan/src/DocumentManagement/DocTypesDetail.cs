/*
 * Serializable record that pairs a document type id and a GUID integer with that type's
 * Default_Location string.
 */
using System.Runtime.Serialization;
namespace CyreVan.DocumentManagement
{
    [DataContract]
    public class DocTypesDetail
    {
        [DataMember]
        public int DocType_Id { get; set; }
        [DataMember]
        public int GUID { get; set; }
        [DataMember]
        public string Default_Location { get; set; }
    }
}
