using System.Runtime.Serialization;

namespace CyreVan
{
    /// <summary>
    /// Entity for Master Display Theme Details
    /// </summary>
    [DataContract]
    public class DisplayThemeDetails
    {
        /// <summary>
        /// Color Palate Id,Pk col DisplayTheme Details Table
        /// </summary>
        [DataMember]
        public int DTD_Id { get; set; }
        /// <summary>
        /// FK of Theme Table
        /// </summary>
        [DataMember]
        public int DT_Id { get; set; }
        /// <summary>
        /// Forecolor,Backcolor,Bordercolor
        /// </summary>
        [DataMember]
        public int Control_Type_Id { get; set; }

        /// <summary>
        /// Control_Type holds the text form that goes with Control_Type_Id.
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
