/*
 * Defines contracts for listing and updating patches: filters that select or update patches, and
 * result shapes that carry patch rows with a total count. WorkItemsdata pairs a list of WorkItems
 * with a list of WorkItemsCount, and WorkItemFilter carries Installation_Id, Status, PageIndex and
 * PageSize. WorkItemsSummary repeats each WorkItems member except Allow_Apply, so a change to one
 * shape usually has to be mirrored in the other.
 */
using System;
using System.Collections.Generic;
using System.Runtime.Serialization;

namespace CyreVan.Patch
{
    [DataContract]
    public class WorkItemsSummary
    {
        [DataMember]
        public Int32 Patch_Id { get; set; }
        [DataMember]
        public string Patch_Name { get; set; }
        [DataMember]
        public string Patch_Remark { get; set; }
        [DataMember]
        public string TokenList { get; set; }
        [DataMember]
        public string Applied_By { get; set; }
        [DataMember]
        public Int32 Status { get; set; }
        [DataMember]
        public Int32 Patch_Status { get; set; }
        /// <summary>
        /// A non-nullable DateTime, so an absent value deserializes as DateTime.MinValue rather
        /// than null.
        /// </summary>
        [DataMember]
        public DateTime Applied_Date { get; set; }
        [DataMember]
        public Int32 ErrorCount { get; set; }
        [DataMember]
        public string PatchCreatorEmailId { get; set; }
        [DataMember]
        public string PatchAssignedToEmailId { get; set; }
        [DataMember]
        public string ModuleName { get; set; }
    }

    [DataContract]
    public class PatchDetailsFilter
    {
        [DataMember]
        public Int32 Patch_Id { get; set; }

        [DataMember]
        public string Patch_Version { get; set; }

        [DataMember]
        public string Patch_Name { get; set; }

        [DataMember]
        public string Patch_Description { get; set; }

        [DataMember]
        public Int32 Module_Id { get; set; }

        [DataMember]
        public string Build_Version { get; set; }

        [DataMember]
        public Int32 Status { get; set; }

        [DataMember]
        public string Remark { get; set; }

        [DataMember]
        public Int32 PatchRelease_Id { get; set; }

        [DataMember]
        public Int32 GUID { get; set; }

         [DataMember]
        public string Server_Name { get; set; }
    }

    [DataContract]
    public class WorkItemsdata
    {
        [DataMember]
        public List<WorkItems> lstWorkItems { get; set; }
        /// <summary>
        /// Typed as a list although each WorkItemsCount holds a single Total_Records value, so a
        /// reader must handle a null list, an empty list or several elements.
        /// </summary>
        [DataMember]
        public List<WorkItemsCount> lstWorkItemscount { get; set; }

    }

    [DataContract]
    public class WorkItems
    {
        [DataMember]
        public Int32 Patch_Id { get; set; }
        [DataMember]
        public string Patch_Name { get; set; }
        [DataMember]
        public string Patch_Remark { get; set; }
        [DataMember]
        public string TokenList { get; set; }
        [DataMember]
        public string Applied_By { get; set; }
        [DataMember]
        public Int32 Status { get; set; }
        [DataMember]
        public Int32 Patch_Status { get; set; }
        [DataMember]
        public DateTime Applied_Date { get; set; }
        [DataMember]
        public Int32 ErrorCount { get; set; }
        [DataMember]
        public string PatchCreatorEmailId { get; set; }
        [DataMember]
        public string PatchAssignedToEmailId { get; set; }
        [DataMember]
        public string ModuleName { get; set; }
        /// <summary>
        /// The only member WorkItems adds over WorkItemsSummary, and it is an Int32, not a bool.
        /// </summary>
        [DataMember]
        public Int32 Allow_Apply { get; set; }
    }

     [DataContract]    
    public class WorkItemsCount
     {
         [DataMember]
         public Int32 Total_Records { get; set; }
     }

     /// <summary>
     /// Wraps a single int status in its own contract.
     /// </summary>
     [DataContract]
     public class HighrisePatchStatus
     {
         [DataMember]
         public int PatchStatus { get; set; }
     }

    [DataContract]
    public class WorkItemFilter
    {
        [DataMember]
        public string Installation_Id { get; set; }

        /// <summary>
        /// Status is a string here but an Int32 in WorkItems and WorkItemsSummary, so filter values
        /// are compared as text.
        /// </summary>
        [DataMember]
        public string Status { get; set; }

        /// <summary>
        /// Nothing here limits PageIndex or PageSize, so zero or negative values pass through
        /// unchanged to whatever consumes the filter.
        /// </summary>
        [DataMember]
        public int PageIndex { get; set; }

        [DataMember]
        public int PageSize { get; set; }
    }


    /// <summary>
    /// An update request keyed by Installation_Id and Patch_Name as strings, with Message and
    /// Created_By as text and an Int32 GUID.
    /// </summary>
    [DataContract]
    public class HighrisePatchUpdateStatusFilter
    {

        [DataMember]
        public string Installation_Id { get; set; }

        [DataMember]
        public string Status { get; set; }

        [DataMember]
        public string Patch_Name { get; set; }

        [DataMember]
        public string Message { get; set; }

        [DataMember]
        public string Created_By { get; set; }

        [DataMember]
        public Int32 GUID { get; set; }
    }
}
