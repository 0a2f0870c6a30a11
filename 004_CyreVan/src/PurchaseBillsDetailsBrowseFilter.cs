/*
 * Identifies one bill's detail lines by Supplier_Id and Bill_Id. Unlike PurchaseBillsBrowseFilter,
 * it has no paging.
 */
using System.Runtime.Serialization;

namespace CyreVan
{
    [DataContract]
    public class PurchaseBillsDetailsBrowseFilter
    {
        [DataMember]
        public int Supplier_Id
        {
            get;
            set;
        }
        [DataMember]
        public int Bill_Id
        {
            get;
            set;
        }
    }
}
