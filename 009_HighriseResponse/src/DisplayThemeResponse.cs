using System.Collections.Generic;
using System.Runtime.Serialization;
using CyreVan;

namespace HighriseResponse
{
    /// <summary>
    /// Display theme reply; the entity type is fully qualified because this class shares a name
    /// with its namespace.
    /// </summary>
    [DataContract]
    public class DisplayThemeResponse:BaseResponse
    {
        /// <summary>
        /// The full name CyreVan.DisplayTheme avoids a clash with the DisplayTheme folder
        /// name in references.
        /// </summary>
        [DataMember]
        public List<CyreVan.DisplayTheme> lstDisplayTheme { get; set; }
    }
}
