using System.Collections.Generic;
using System.Runtime.Serialization;

namespace CyreVan
{
    /// <summary>
    /// Entity for Master Display Theme
    /// </summary>
    [DataContract]
    public class DisplayTheme
    {
        /// <summary>
        /// Sr. Number
        /// </summary>
        [DataMember]
        public int DT_Id { get; set; }
        /// <summary>
        /// Theme Name
        /// </summary>
        [DataMember]
        public string Theme_Name { get; set; }
        /// <summary>
        /// Theme Color
        /// </summary>
        [DataMember]
        public string Theme_Color { get; set; }
        /// <summary>
        /// Company Id
        /// </summary>
        [DataMember]
        public int GUID { get; set; }
        /// <summary>
        /// Login user
        /// </summary>
        [DataMember]
        public string Created_By { get; set; }
        /// <summary>
        /// Active or deactive 
        /// </summary>
        [DataMember]
        public int Status { get; set; }

        /// <summary>
        /// Holds the user name. It is kept separate from Created_By.
        /// </summary>
        [DataMember]
        public string User_Name { get; set; }

        /// <summary>
        /// Holds one entry per control colour setting of this theme. The entries are linked back
        /// through DisplayThemeDetails.DT_Id.
        /// </summary>
        [DataMember]
        public List<DisplayThemeDetails> lstDisplayThemeDetails { get; set; }
    }
}
