/*
 * Data-contract reply that adds a list of BalanceBudgetEntity rows to the inherited base fields.
 */
using System.Collections.Generic;
using System.Runtime.Serialization;
using CyreVan.BudgetManagement;

namespace HighriseResponse
{
    [DataContract]
    public class BudgetBalanceResponse:BaseResponse
    {
        [DataMember]
        public List<BalanceBudgetEntity> lstBalanceBudget { get; set; }
    }
}
