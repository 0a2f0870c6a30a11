/*
 * Defines contracts for remark masters with headers and details, their sequence ordering, and tag
 * name/value pairs. RemarkDetails batches a list of RemarkDetailsData with one UserName and
 * HostName for the whole list. RemarkMasterFilter carries header, master, remark type and status
 * values together with GUID, user and host.
 */
using System;
using System.Collections.Generic;
using System.Runtime.Serialization;

namespace CyreVan.TermsAndCondition
{
    [DataContract]
    public class RemarkMasterDetails
    {
        [DataMember]
        public Int32 idx { get; set; }
        [DataMember]
        public Int32 MasterID { get; set; }
        [DataMember]
        public string Remark_Master { get; set; }
        [DataMember]
        public string Remark { get; set; }
        [DataMember]
        public string Remark_Details { get; set; }
        [DataMember]
        public int Header_ID { get; set; }
        [DataMember]
        public string Header_Name { get; set; }
        [DataMember]
        public int Detail_ID { get; set; }
        [DataMember]
        public int Used { get; set; }
        /// <summary>
        /// Text rather than a list of numbers, so any splitting or parsing happens in the code that
        /// reads it, just as with SequenceFilter.Child_Ids.
        /// </summary>
        [DataMember]
        public string SequenceHeadIDs { get; set; }
    }

    [DataContract]
    public class RemarkMasterFilter
    {
        [DataMember] 
        public Int32 Header_ID { get; set; }
        [DataMember] 
        public string Header_Name { get; set; }
        [DataMember] 
        public Int32 MasterID { get; set; }
        [DataMember] 
        public Int32 RemarkType { get; set; }
        [DataMember] 
        public Int32 Status { get; set; }
        [DataMember] 
        public Int32 GUID { get; set; }
        [DataMember] 
        public string UserName { get; set; }
        [DataMember] 
        public string HostName { get; set; }
    }

    // List of tags.
    [DataContract]
    public class TagList
    {
        /// <summary>
        /// Each instance holds one Tag_Name and one Tag_Value, so several tags need a collection of
        /// instances.
        /// </summary>
        [DataMember]
        public string Tag_Name { get; set; }
        [DataMember]
        public string Tag_Value { get; set; }
    }

    [DataContract]
    public class SequenceFilter
    {
        [DataMember] 
        public Int32 GUID { get; set; }
        [DataMember] 
        public Int32 RemarkType { get; set; }
        [DataMember] 
        public Int32 Header_Id { get; set; }
        [DataMember] 
        public string Child_Ids { get; set; }
    }

    // Detail contract.
    [DataContract]
    public class RemarkDetailsData
    {
        [DataMember]
        public Int32 Header_ID { get; set; }
        [DataMember]
        public Int32 Detail_ID { get; set; }
        [DataMember]
        public string Description { get; set; }
        [DataMember]
        public Int32 Type { get; set; }
        [DataMember]
        public Int32 Ref_ID { get; set; }
        [DataMember]
        public Int32 Status { get; set; }
        [DataMember]
        public Int32 GUID { get; set; }
        /// <summary>
        /// A text identifier carried beside the numeric Header_ID, Detail_ID and Ref_ID.
        /// </summary>
        [DataMember]     
        public string Tree_Id { get; set; }
    }

    // Remark details contract.
    [DataContract]
    public class RemarkDetails
    {
        /// <summary>
        /// Null when a message omits it, so check it before iterating. UserName and HostName below
        /// apply to every item in the list.
        /// </summary>
        [DataMember]
        public List<RemarkDetailsData> lstData { get; set; } 
        [DataMember]
        public string UserName { get; set; }
        [DataMember]
        public string HostName { get; set; }
    }

}
