/*
 * Data contract pairing a Wb_Id with its task name.
 */
using System.Runtime.Serialization;
namespace CyreVan.BudgetManagement
{
    [DataContract]
    public class BudgetHeaderEntity
    {
        [DataMember]
        public int Wb_Id { get; set; }

        [DataMember]
        public string TaskNm { get; set; }
    }
}
