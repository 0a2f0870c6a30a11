/*
 * Common reply envelope of a success flag, client message, string payload and total record count,
 * which many response classes here extend with their own results.
 */
using System;
using System.Runtime.Serialization;

namespace HighriseResponse
{
    [DataContract]
    public class BaseResponse
    {
        [DataMember]
        public Boolean IsSuccess { get; set; }

        [DataMember]
        public String ClientMessage { get; set; }

        [DataMember]
        public String Data { get; set; }

        [DataMember]
        public Int32 TotalRecordCount { get; set; }
    }
}
