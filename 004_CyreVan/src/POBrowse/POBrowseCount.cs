/*
 * Wraps the total record count, which POBrowseSummary returns as a list element.
 */
using System.Runtime.Serialization;
namespace CyreVan.POBrowse
{
    [DataContract]
    public class POBrowseCount
        
    {
        [DataMember]
        public int TotalRecordCount { get; set; }
    }
}
