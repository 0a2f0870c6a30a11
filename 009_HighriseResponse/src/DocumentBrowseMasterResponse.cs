/*
 * Wraps three DocumentBrowseFilter lists, named for document headers, types and uploaders, in a
 * nested info class reached through the single Response member. The lists therefore serialize one
 * level below the inherited base fields.
 */
using System.Collections.Generic;
using System.Runtime.Serialization;
using CyreVan.DocumentManagement;

namespace HighriseResponse
{
    [DataContract]
    public class DocumentBrowseMasterResponse : BaseResponse
    {
        [DataMember]
        public DocumentBrowseMasterResponseinfo Response { get; set; }

        [DataContract]
        public class DocumentBrowseMasterResponseinfo
        {
            [DataMember]
            public List<DocumentBrowseFilter> lstDocumentHeader { get; set; }

            [DataMember]
            public List<DocumentBrowseFilter> lstDocumentType { get; set; }

            [DataMember]
            public List<DocumentBrowseFilter> lstDocumentUploadedBy { get; set; }
        }
    }
}
