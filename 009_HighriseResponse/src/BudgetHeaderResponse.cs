/*
 * Data-contract reply that adds a list of BudgetHeaderEntity rows to the inherited base fields.
 */
using System.Collections.Generic;
using System.Runtime.Serialization;
using CyreVan.BudgetManagement;

namespace HighriseResponse
{
    [DataContract]
    public class BudgetHeaderResponse:BaseResponse
    {
        [DataMember]
        public List<BudgetHeaderEntity> lstBudgetHeader { get; set; }
    }
}
