/*
 * Pairs a unit number with its unit name, the same shape as UnitMaster.
 */
using System.Runtime.Serialization;

namespace CyreVan
{
    public class Unit
    {
        [DataMember]
        public int Unit_No { get; set; }
        [DataMember]
        public string Unit_Name { get; set; }
    }
}
