/*
 * Nests browse results one level down: Response holds a DocumentBrowse list, a
 * DocumentBrowseSummary list and a list of TotalRecordCountDocBrowse entries. That list sits
 * beside the inherited TotalRecordCount integer.
 */
using System.Collections.Generic;
using System.Runtime.Serialization;
using CyreVan.DocumentManagement;

namespace HighriseResponse
{
    [DataContract]
    public class DocumentBrowseResponse : BaseResponse
    {
        [DataMember]
        public DocumentBrowseResponseinfo Response { get; set; }

        [DataContract]
        public class DocumentBrowseResponseinfo
        {
            [DataMember]
            public List<DocumentBrowse> lstDocumentBrowse { get; set; }

            [DataMember]
            public List<TotalRecordCountDocBrowse> DocumentBrowseTotalRecordCount { get; set; }

            [DataMember]
            public List<DocumentBrowseSummary> lstDocumentBrowseSummary { get; set; }
        }
    }
}
