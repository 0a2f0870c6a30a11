/*
 * Declares data contracts for company, left-menu and WBS tree data, each a flat set of
 * auto-properties with no behavior. Types marked DataContract serialize only their DataMember
 * properties, under the property names, so renaming a property changes its name on the wire. Int32
 * and decimal members come out as zero when a message omits them, and string members come out as
 * null.
 */
using System;
using System.Runtime.Serialization;

namespace CyreVan
{
    [DataContract]
    public class AccountCompany
    {
        [DataMember]
        public Int32 Company_No { get; set; }

        [DataMember]
        public String Name { get; set; }
    }
    #region "Left Menu Bind Logic"

    /// <summary>
    /// Mixes display fields (caption, URL, image, tooltip) with module, user and license values in
    /// one flat record; none of them is checked here.
    /// </summary>
    [DataContract]
    public class MenuEntity
    {
        [DataMember]
        public Int32 Menu_Id { get; set; }

        [DataMember]
        public string Menu_Caption { get; set; }

        [DataMember]
        public string Navigation_URL { get; set; }

        [DataMember]
        public string ImageUrl { get; set; }

        [DataMember]
        public string ToolTip { get; set; }

        [DataMember]
        public Int32 Parent_Id { get; set; }

        [DataMember]
        public Int32 Status { get; set; }

        [DataMember]
        public Int32 ModuleId { get; set; }

        [DataMember]
        public string ModuleVersion { get; set; }

        [DataMember]
        public string UserId { get; set; }

        [DataMember]
        public string LicenseKey { get; set; }

    }

    #endregion

    #region "WBS Tree logic"
    /// <summary>
    /// Status, IsSelect and IsBudgetHead are Int32 rather than bool, so callers compare them
    /// against numbers. Built_Up and TASK_VolOfWork use decimal to keep base-10 quantities exact.
    /// </summary>
    [DataContract]
    public class WBSTree
    {
        [DataMember]
        public string ProjNm { get; set; }

        [DataMember]
        public Int32 Lib_No { get; set; }

        [DataMember]
        public Int32 TASKNO { get; set; }

        [DataMember]
        public string TASKNM { get; set; }

        [DataMember]
        public Int32 Task_Type { get; set; }

        [DataMember]
        public Int32 parent { get; set; }

        [DataMember]
        public Int32 Status { get; set; }

        [DataMember]
        public decimal Built_Up { get; set; }

        [DataMember]
        public Int32 ProjectId { get; set; }

        [DataMember]
        public decimal TASK_VolOfWork { get; set; }

        /// <summary>
        /// Tree_Id is text while TASKNO, parent and RootParent are Int32, so a node carries both a
        /// numeric and a text identifier.
        /// </summary>
        [DataMember]
        public string Tree_Id { get; set; }
        
        [DataMember]
        public string UnitOfWork { get; set; }

        [DataMember]
        public Int32 RootParent { get; set; }

        [DataMember]
        public Int32 IsSelect { get; set; }

        [DataMember]
        public Int32 IsBudgetHead { get; set; }

    }

    /// <summary>
    /// Lib_childpresent is an Int32 flag rather than a bool.
    /// </summary>
    public class WBSLibData
    {
        [DataMember]
        public Int32 Lib_ItemNo { get; set; }

        [DataMember]
        public string Lib_ItemName { get; set; }

        [DataMember]
        public string Lib_ItemTreeid { get; set; }

        [DataMember]
        public Int32 Lib_childpresent { get; set; }

        [DataMember]
        public Int32 Lib_ParentNo { get; set; }

        [DataMember]
        public string Lib_ItemType { get; set; }

        [DataMember]
        public Int32 Lib_ItemUnitNo { get; set; }

        [DataMember]
        public string Lib_ItemUnitName { get; set; }
        
        [DataMember]
        public string Lib_Item_ImageUrl { get; set; }

    }
    /// <summary>
    /// Any member the caller leaves unset is sent as 0 or null, so the receiver cannot tell an
    /// omitted value from an explicit zero or null.
    /// </summary>
    [DataContract]
    public class WBSTreeFilter
    {
        [DataMember]
        public Int32 Lib_No { get; set; }

        [DataMember]
        public Int32 Parent_Id { get; set; }

        [DataMember]
        public Int32 GUID { get; set; }

        [DataMember]
        public Int32 LibraryType { get; set; }

        [DataMember]
        public string Lib_ItemName { get; set; }

        [DataMember]
        public Int32 TaskNo { get; set; }

        [DataMember]
        public string Taskfor { get; set; }

    }
    #endregion
}
