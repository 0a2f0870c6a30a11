/*
 * Response wrappers for patch data, each putting its content in a Result property on top of
 * BaseResponse. Only PatchWorkItemsResponse is marked [DataContract], and its Result is a single
 * WorkItemsdata object rather than a list like the others.
 */
using CyreVan.Patch;
using System.Collections.Generic;
using System.Runtime.Serialization;

namespace HighriseResponse
{
    public class ModuleMasterResponse : BaseResponse
    {
        public List<ModuleMaster> Result { get; set; }
    }
    public class PatchReleaseResponse : BaseResponse
    {
        public List<PatchRelease> Result { get; set; }
    }

    public class HighrisePatchStatusResponse : BaseResponse
    {
        public List<HighrisePatchStatus> Result { get; set; }
    }

    [DataContract]
    public class PatchWorkItemsResponse : BaseResponse
    {
        [DataMember]
        public WorkItemsdata Result { get; set; }
    }
}
