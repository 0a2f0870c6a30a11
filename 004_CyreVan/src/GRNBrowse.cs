/*
 * Pagination holds a page index and size. GRNBrowseFilter inherits both and adds a supplier id and
 * a date range kept as strings for browsing goods receipts.
 */
using System.Runtime.Serialization;
namespace CyreVan
{
    [DataContract]
    public class Pagination
    {
        [DataMember]
        public int PageIndex { get; set; }

        [DataMember]
        public int PageSize { get; set; }
    }

    [DataContract]
    public class GRNBrowseFilter : Pagination
    {
        [DataMember]
        public int Supplier_Id { get; set; }

        [DataMember]
        public string From_Date { get; set; }

        [DataMember]
        public string To_Date { get; set; }
    }


}
