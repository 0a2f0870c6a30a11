/*
 * Serializable id and name pair with an extra RefId integer. Unset ints default to 0.
 */
using System.Runtime.Serialization;
namespace CyreVan.DocumentManagement
{
    [DataContract]
    public class DocumentBrowseFilter
    {
        [DataMember]
        public int Id { get; set; }
        [DataMember]
        public string Name { get; set; }
        [DataMember]
        public int RefId { get; set; }
    }
}
