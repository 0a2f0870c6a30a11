/*
 * Data contract for a released balance budget tied to a Wb_Id and a validity date, with IsSuccess
 * and ClientMessage reporting the outcome to the caller.
 */
using System;
using System.Runtime.Serialization;

namespace CyreVan.BudgetManagement
{
    [DataContract]
    public class BalanceBudgetEntity
    {
        [DataMember]
        public int Wb_Id { get; set; }

        [DataMember]
        public decimal Release_Balance_Budget { get; set; }

        [DataMember]
        public DateTime ValidTill_Date { get; set; }

        [DataMember]
        public bool IsSuccess { get; set; }

        [DataMember]
        public string ClientMessage { get; set; }
    }
}
