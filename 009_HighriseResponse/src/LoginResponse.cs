/*
 * Returns a login outcome with a message and the matching LoginEntity records. It stands alone
 * rather than deriving from BaseResponse.
 */
using System.Collections.Generic;
using System.Runtime.Serialization;
using CyreVan;

namespace HighriseResponse
{
    [DataContract]
    public class LoginResponse
    {
        [DataMember]
        public bool IsSucess { get; set; }
        [DataMember]
        public string ClientMessage { get; set; }
        [DataMember]
        public List<LoginEntity> ValidLogindata { get; set; }
    }
}
