/*
 * Data contract pairing a status code, held as a string, with an error message.
 */
using System.Runtime.Serialization;

namespace HighriseResponse
{
    [DataContract]
    public class ExcepetionFaultContract
    {
        [DataMember]
        public string StatusCode { get; set; }
        [DataMember]
        public string ErrorMessage { get; set; }
    }
}
