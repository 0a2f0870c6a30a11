/*
 * Reply that adds a DataMember list of DisplayThemeUserData entries to the base fields.
 */
using System.Collections.Generic;
using System.Runtime.Serialization;
using CyreVan;

namespace HighriseResponse
{
    public class DisplayThemeUserResponse : BaseResponse
    {
        [DataMember]
        public List<DisplayThemeUserData> lstDisplayThemeUser { get; set; }
    }
}
