/*
 * Data contract for one budget consumption or recovery: an amount against a task and WB_Id, with
 * Ref_Type and Ref_Id naming the source record, plus user, company and remark.
 */
using System.Runtime.Serialization;
namespace CyreVan.BudgetManagement
{
    [DataContract]
    public class BudgetConsumeRecovery
    {
        [DataMember]
        public int TaskNo { get; set; }

        [DataMember]
        public decimal Amount { get; set; }

        [DataMember]
        public BudgetEnum.BudgetRefType Ref_Type { get; set; }

        [DataMember]
        public int Ref_Id { get; set; }

        [DataMember]
        public string Remark { get; set; }
        [DataMember]
        public string UserName { get; set; }
        [DataMember]
        public string CompName { get; set; }
       [DataMember]
        public int WB_Id { get; set; }
    }
}
