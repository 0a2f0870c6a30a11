/*
 * Pairs a captcha code with a Base64-encoded string, both plain settable properties.
 */
using System;
using System.Runtime.Serialization;

namespace CyreVan
{
    public class CaptchaEntity
    {
        [DataMember]
        public String CaptchaCode { get; set; }

        [DataMember]
        public string CaptchaBase64string { get; set; }
    }
}
