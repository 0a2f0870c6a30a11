/*
 * Reply that adds a FilePreviewUrl string to the inherited base fields.
 */
using System;
using System.Runtime.Serialization;

namespace HighriseResponse
{
    [DataContract] 
    public class PreviewResponse: BaseResponse
    {
        [DataMember]
        public String FilePreviewUrl { get; set; }
    }
}
