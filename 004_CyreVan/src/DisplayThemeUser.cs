using System.Runtime.Serialization;

namespace CyreVan
{
    /// <summary>
    /// Entity for the display theme chosen by a user
    /// </summary>    
    [DataContract]
    public class DisplayThemeUser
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
    }
}
