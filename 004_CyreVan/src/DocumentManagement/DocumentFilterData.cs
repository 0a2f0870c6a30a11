/*
 * Serializable search criteria for document listings: type and sub-type ids, creator, a date
 * range, a search key and paging values.
 */
using System.Runtime.Serialization;
namespace CyreVan.DocumentManagement
{
    [DataContract]
    public class DocumentFilterData
    {
        [DataMember]
        public int GUID { get; set; }
        [DataMember]
        public string UserId { get; set; }
        [DataMember]
        public int Doc_Type_Id { get; set; }
        [DataMember]
        public int Doc_SubType_Id { get; set; }
        [DataMember]
        public string Created_By { get; set; }
        /// <summary>
        /// The dates are plain strings, so their format is whatever producer and consumer agree on.
        /// No parsing happens here.
        /// </summary>
        [DataMember]
        public string From_Date { get; set; }
        [DataMember]
        public string To_Date { get; set; }
        [DataMember]
        public string Search_Key { get; set; }
        [DataMember]
        public int PageIndex { get; set; }
        [DataMember]
        public int PageSize { get; set; }
    }
}
