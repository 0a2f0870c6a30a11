/*
 * Declares the data contracts for patch releases: a filter derived from Pagination, a module
 * record, a release record and a filter for recording an application of a release. PatchRelease
 * and PatchApplicationFilter share PatchRelease_Id. ModuleMaster and PatchRelease share Module_Id
 * and Virtual_Directory, and those shared fields are how the records relate. GUID is an int here
 * but a string in LoginEntity, so values crossing between them need conversion.
 */
using System.Runtime.Serialization;

namespace CyreVan.Patch
{
    [DataContract]
    public class PatchFilter:Pagination
    {
        [DataMember]
        public int GUID { get; set; }

        [DataMember]
        public string RoleId { get; set; }

        /// <summary>
        /// Module_Id matches ModuleMaster.Module_Id and PatchRelease.Module_Id.
        /// </summary>
        [DataMember]
        public int Module_Id { get; set; }

        [DataMember]
        public string Search_Criteria { get; set; }
    }

    [DataContract]
    public class ModuleMaster
    {
        [DataMember]
        public int Module_Id { get; set; }

        [DataMember]
        public string Module_Name { get; set; }

        [DataMember]
        public string Virtual_Directory { get; set; }


        [DataMember]
        public int GUID { get; set; }
    }


    [DataContract]
    public class PatchRelease
    {
        [DataMember]
        public string Patch_Version { get; set; }

        [DataMember]
        public string Patch_Name { get; set; }

        [DataMember]
        public string Patch_Description { get; set; }

        [DataMember]
        public int Module_Id { get; set; }

        [DataMember]
        public string Module_Name { get; set; }

        [DataMember]
        public string Build_Version { get; set; }

        /// <summary>
        /// Status is a plain int, and no meaning for its values is defined in these classes.
        /// </summary>
        [DataMember]
        public int Status { get; set; }

        /// <summary>
        /// The patch date is carried as a preformatted string, not a date value.
        /// </summary>
        [DataMember]
        public string Patch_Date_String { get; set; }

        [DataMember]
        public string File_Path { get; set; }

        [DataMember]
        public int PatchRelease_Id { get; set; }

        [DataMember]
        public string Virtual_Directory { get; set; }
    }

    [DataContract]
    public class PatchApplicationFilter
    {
        [DataMember]
        public int PatchRelease_Id { get; set; }

        [DataMember]
        public string Application_By { get; set; }

        /// <summary>
        /// Status mirrors the int Status of PatchRelease, but nothing here links the two values.
        /// </summary>
        [DataMember]
        public int Status { get; set; }

        [DataMember]
        public string Remark { get; set; }

 
    }

}
