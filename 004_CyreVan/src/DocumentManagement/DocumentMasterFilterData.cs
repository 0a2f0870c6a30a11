/*
 * Serializable lookup key made of a GUID integer and a user name.
 */
using System.Runtime.Serialization;
namespace CyreVan.DocumentManagement
{
    [DataContract]
    public class DocumentMasterFilterData
    {
        [DataMember]
        public int GUID { get; set; }
        [DataMember]
        public string UserName { get; set; }
    }
}
