using System.Collections.Generic;
using System.Runtime.Serialization;

namespace CyreVan
{
    /// <summary>
    /// entity to load the themes,will distinguish in web api
    /// </summary>
    [DataContract]
    public class DisplayThemeEdit
    {
        /// <summary>
        /// Holds the theme header rows.
        /// </summary>
        [DataMember]
        public List<DisplayThemeData> lstDT { get; set; }

        /// <summary>
        /// Holds the colour rows for those themes, matched to them by DT_Id.
        /// </summary>
        [DataMember]
        public List<DisplayThemeDetails> lstDTD { get; set; }
    }
}
