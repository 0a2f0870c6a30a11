/*
 * Data-contract reply that returns CaptchaEntity records in lstCaptcha along with the base fields.
 */
using CyreVan;
using System.Collections.Generic;
using System.Runtime.Serialization;

namespace HighriseResponse
{
    [DataContract]
    public class CaptchaResponse : BaseResponse
    {
        [DataMember]
        public List<CaptchaEntity> lstCaptcha { get; set; }
    }
}
