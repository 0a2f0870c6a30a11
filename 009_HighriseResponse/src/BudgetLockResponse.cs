/*
 * Reply that adds one integer, Use_BudgetLock, to the inherited base fields.
 */
using System;
using System.Runtime.Serialization;

namespace HighriseResponse
{
    [DataContract]
    public class BudgetLockResponse : BaseResponse
    {
        [DataMember]
        public Int32 Use_BudgetLock { get; set; }
    }
}
