/*
 * Lists the kinds of source records a budget entry can refer to, numbered 1 to 14, nested inside a
 * data contract class.
 */
using System.Runtime.Serialization;

namespace CyreVan.BudgetManagement
{
    [DataContract]
    public class BudgetEnum
    {
        /// <summary>
        /// No member has the value 0, so a Ref_Type that is never set holds 0, which matches no
        /// name.
        /// </summary>
        public enum BudgetRefType
        {
            PurchaseOrder = 1,
            WorkOrder = 2,
            PODebitNoteCreditNote = 3,
            WODebitNoteCreditNote = 4,
            PurchaseBillExtraamount = 5,
            RABillExtraamount = 6,
            Extrarequisition = 7,
            GRNwithoutPO = 8,
            DepartmentalBill = 9,
            SalesMarketingBill = 10,
            SalesBrokerageBill = 11,
            AdminExpensesBill = 12,
            HRMobilebill = 13,
            VoucherAddEditDelete = 14
        }
    }
}
