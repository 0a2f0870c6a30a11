/*
 * Reply carrying one DisplayThemeEdit object in Result beside the base fields.
 */
using System.Runtime.Serialization;
using CyreVan;

namespace HighriseResponse
{
    public class DisplayThemeEditResponse : BaseResponse
    {
        [DataMember]
        public DisplayThemeEdit Result { get; set; }
    }
}
