/*
 * Declares the data contracts for stored commands and the module and menu lists they relate to.
 * SpeechRecognition stores command text against a module, a menu and a user.
 * SpeechRecognitionFilter carries the query fields. SpeechRecognitionCommand pairs a speech id
 * with a menu URL. ModuleMenuList returns modules and menus together in one response, linked
 * through Module_Id.
 */
using System;
using System.Collections.Generic;
using System.Runtime.Serialization;

namespace CyreVan
{
    [DataContract]
    public class SpeechRecognition
    {
        /// <summary>
        /// Speech_id is 64-bit, unlike the int module and menu ids beside it.
        /// </summary>
        [DataMember]
        public Int64 Speech_id { get; set; }
        [DataMember]
        public int Module_id { get; set; }
        [DataMember]
        public int Menu_id { get; set; }
        [DataMember]
        public string Command { get; set; }
        [DataMember]
        public string User_Name { get; set; }
        [DataMember]
        public int GUID { get; set; }
        
    }
    [DataContract]
    public class SpeechRecognitionFilter
    {
        [DataMember]
        public Int64 Speech_id { get; set; }
        /// <summary>
        /// Speech_ids is a string next to the single Int64 Speech_id, so several ids travel as one
        /// text value whose format is not defined here.
        /// </summary>
        [DataMember]
        public string Speech_ids { get; set; }
        [DataMember]
        public int GUID { get; set; }
        [DataMember]
        public string User_Name { get; set; }
        [DataMember]
        public int Module_id { get; set; }
        [DataMember]
        public string Command { get; set; }
    }
    
    [DataContract]
    public class ModuleList
    {
        [DataMember]
        public int Module_Id { get; set; }
        [DataMember]
        public string Module_Name { get; set; }
        [DataMember]
        public int Serial_No { get; set; }
        [DataMember]
        public string Virtual_Directory { get; set; }
    }
    [DataContract]
    public class MenuList
    {
        [DataMember]
        public int Menu_Id { get; set; }
        [DataMember]
        public string Menu_Name { get; set; }
        [DataMember]
        public string Menu_Caption { get; set; }
        [DataMember]
        public int Serial_No { get; set; }
        /// <summary>
        /// Module_Id ties each menu to its ModuleList entry.
        /// </summary>
        [DataMember]
        public int Module_Id { get; set; }
        [DataMember]
        public string Navigation_URL { get; set; }
        [DataMember]
        public int Menu_Type { get; set; }
        [DataMember]
        public string ImageUrl { get; set; }
    }
    [DataContract]
    public class SpeechRecognitionCommand
    {
        [DataMember]
        public Int64 Speech_id { get; set; }
        [DataMember]
        public string MenuURL { get; set; }
    }
    /// <summary>
    /// Modules and menus arrive as two flat lists. A menu's module is found by matching Module_Id,
    /// not by nesting.
    /// </summary>
    [DataContract]
    public class ModuleMenuList
    {
        [DataMember]
        public List<ModuleList> lstModule
        {
            get;
            set;
        }
        [DataMember]
        public List<MenuList> lstMenu
        {
            get;
            set;
        }
    }
}
