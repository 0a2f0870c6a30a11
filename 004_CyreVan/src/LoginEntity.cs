/*
 * Holds login identifiers as a data contract. Every property is a string, including the ids, so
 * numeric-looking values travel as text and no type conversion happens here.
 */
using System.Runtime.Serialization;

namespace CyreVan
{
    /// <summary>
    /// Only properties marked [DataMember] are serialized by the data contract serializer. Each one
    /// goes under its own property name.
    /// </summary>
    [DataContract]
    public class LoginEntity
    {
        [DataMember]
        public string GUID { get; set; }
        [DataMember]
        public string RoleId { get; set; }
        [DataMember]
        public string UserName { get; set; }


        [DataMember]
        public string LogID { get; set; }
        [DataMember]
        public string UserId { get; set; }
        [DataMember]
        public string AppURL { get; set; }
        [DataMember]
        public string EmpId { get; set; }
    }
}
