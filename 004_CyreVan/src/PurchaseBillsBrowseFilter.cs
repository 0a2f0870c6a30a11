/*
 * Selects purchase bills for one supplier within a From_Date to To_Date range. Both dates are
 * strings, and the paging members come from Pagination.
 */
using System.Runtime.Serialization;

namespace CyreVan
{
    [DataContract]
    public class PurchaseBillsBrowseFilter:Pagination
    {
        [DataMember]
        public int Supplier_Id
        {
            get;
            set;
        }
        [DataMember]
        public string From_Date
        {
            get;
            set;
        }
        [DataMember]
        public string To_Date
        {
            get;
            set;
        }
    }
}
