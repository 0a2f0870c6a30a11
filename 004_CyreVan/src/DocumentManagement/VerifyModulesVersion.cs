/*
 * Serializable pair of a module id and its version, kept as a string.
 */
using System.Runtime.Serialization;
namespace CyreVan.DocumentManagement
{
    [DataContract]
    public class VerifyModulesVersion
    {
        [DataMember]
        public int Module_Id { get; set; }
        [DataMember]
        public string ModuleVersion { get; set; }
    }
}
