using System.Runtime.Serialization;

namespace CyreVan
{
    /// <summary>
    /// A flattened row that joins a user's theme choice with one colour setting, so each control
    /// type of a theme comes as its own row.
    /// </summary>
    [DataContract]
    public class DisplayThemeUserData
    {
        /// <summary>
        /// Sr. Number
        /// </summary>
        [DataMember]
        public int DTU_Id { get; set; }
        /// <summary>
        /// DisplayTheme Id, FK for Theme Table
        /// </summary>
        [DataMember]
        public int DT_Id { get; set; }
        /// <summary>
        /// Login user
        /// </summary>
        [DataMember]
        public string User_Name { get; set; }
        /// <summary>
        /// Company Id
        /// </summary>
        [DataMember]
        public int GUID { get; set; }
        /// <summary>
        /// Forecolor,Backcolor,Bordercolor
        /// </summary>
        [DataMember]
        public string Control_Type { get; set; }
        /// <summary>
        /// Hex code for Color
        /// </summary>
        [DataMember]
        public string Property { get; set; }
    }
}
