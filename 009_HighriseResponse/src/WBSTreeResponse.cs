/*
 * Wraps WBS tree nodes and WBS library data as lists on BaseResponse.
 */
using System.Collections.Generic;
using System.Runtime.Serialization;
using CyreVan;

namespace HighriseResponse
{
    public class WBSTreeResponse : BaseResponse
    {
        [DataMember]
        public List<WBSTree> lstWBSTree { get; set; }
    }

    /// <summary>
    /// Reuses the property name lstWBSTree even though it holds WBSLibData, so both responses
    /// expose the same member name.
    /// </summary>
    public class WBSLibDataResponse : BaseResponse
    {
        [DataMember]
        public List<WBSLibData> lstWBSTree { get; set; }
    }
}
