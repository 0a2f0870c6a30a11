/*
 * Adds a list of MenuEntity items to the BaseResponse fields, marked as a data member so
 * DataContractSerializer writes it.
 */
using System.Collections.Generic;
using System.Runtime.Serialization;
using CyreVan;

namespace HighriseResponse
{
    [DataContract]
    public class MenuResponse : BaseResponse
    {
        [DataMember]
        public List<MenuEntity> lstMenuEntity { get; set; }
    }
}
