/*
 * Adds a serialized list of CyreVan.DisplayTheme records, named by their full type, to the
 * inherited reply fields.
 */
using System.Collections.Generic;
using System.Runtime.Serialization;
using CyreVan;

namespace HighriseResponse
{
    /// <summary>
    /// Display theme reply.
    /// </summary>
    [DataContract]
    public class DisplayThemeResponse:BaseResponse
    {
        [DataMember]
        public List<CyreVan.DisplayTheme> lstDisplayTheme { get; set; }
    }
}
