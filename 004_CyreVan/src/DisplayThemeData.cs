using System.Runtime.Serialization;

namespace CyreVan
{
    /// <summary>
    /// Entity to load the display theme table
    /// </summary>
    [DataContract]
    public class DisplayThemeData
    {
        /// <summary>
        /// Sr. Number
        /// </summary>
        [DataMember]
        public int DT_Id { get; set; }
        /// <summary>
        /// Theme 
        /// </summary>
        [DataMember]
        public string Theme_Name { get; set; }
        /// <summary>
        /// Color Name
        /// </summary>
        [DataMember]
        public string Theme_Color { get; set; }
        /// <summary>
        /// Login User name
        /// </summary>
        [DataMember]
        public string Created_By { get; set; }
        /// <summary>
        /// Active or deactive theme
        /// </summary>
        [DataMember]
        public int Status { get; set; }
        /// <summary>
        /// selected theme
        /// </summary>
        [DataMember]
        public int SelectedThemeId { get; set; }

    }
}
