/*
 * Three replies derive from BaseResponse and differ only in Result. It holds a list of
 * GSTVoucherValidateLog rows, one GSTVoucherMissingPrPayloadForUpload of four identifying strings,
 * or one GSTVoucherPayloadForUpload bundling document header, party and item lists. No class here
 * carries serialization attributes.
 */
using System.Collections.Generic;
using CyreVan.GSP;

namespace HighriseResponse
{
    public class GSTVoucherPayloadResponse : BaseResponse
    {
        public List<GSTVoucherValidateLog> Result { get; set; }
    }

    public class GSTVoucherMissingPrPayloadForUploadResponse : BaseResponse
    {
        public GSTVoucherMissingPrPayloadForUpload Result { get; set; }
    }

    public class GSTVoucherMissingPrPayloadForUpload
    {
        /// <summary>
        /// All four values, taxPeriod included, are kept as strings.
        /// </summary>
        public string gstin { get; set; }
        public string taxPeriod { get; set; }
        public string returnType { get; set; }
        public string supplierGstin { get; set; }
    }

    public class GSTVoucherPayloadForUploadResponse : BaseResponse
    {
        public GSTVoucherPayloadForUpload Result { get; set; }
    }

    public class GSTVoucherPayloadForUpload
    {
        public List<GSTDocumentHeader> lstDocumentHeader { get; set; }
        public List<GSTDocumentParties> lstDocumentParties { get; set; }
        public List<GSTDocumentItems> lstDocumentItems { get; set; }
    }
}
