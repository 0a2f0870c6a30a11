/*
 * Describes one purchase bill as a data contract. Ids and flags are ints, the bill date is a
 * string, and the amounts are decimals. Bill_Id is the same kind of value that
 * PurchaseBillsDetailsBrowseFilter carries to pick one bill.
 */
using System.Runtime.Serialization;

namespace CyreVan
{
    [DataContract]
   public class PurchaseBills
    {
         [DataMember]
        public int Bill_Id
        {
            get;
            set;
        }

         [DataMember]
        public string Bill_No
        {
            get;
            set;
        }

         /// <summary>
         /// The bill date is text, so no date parsing or validation happens in this class.
         /// </summary>
         [DataMember]
        public string Purchase_Bill_Date
        {
            get;
            set;
        }

         [DataMember]
        public int Bill_Type
        {
            get;
            set;
        }

         [DataMember]
        public string Project_Name
        {
            get;
            set;
        }

         [DataMember]
        public decimal P_Bill_Amt
        {
            get;
            set;
        }

         [DataMember]
        public decimal BillTax
        {
            get;
            set;
        }
         [DataMember]
        public decimal P_DrCr
        {
            get;
            set;
        }
         [DataMember]
        public decimal Others
        {
            get;
            set;
        }
         /// <summary>
         /// Is_Approved is an int, not a bool, so this type does not restrict it to two states.
         /// </summary>
         [DataMember]
         public int Is_Approved
         {
             get;
             set;
         }
         [DataMember]
         public int Summary_Id
         {
             get;
             set;
         }
    }
}
