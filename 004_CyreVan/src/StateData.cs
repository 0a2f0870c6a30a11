/*
 * A plain class pairing a state id with its state name.
 */
using System.Runtime.Serialization;

namespace CyreVan
{
  public class StateData
    {
      [DataMember]
      public int State_Id { get; set; }
      [DataMember]
      public string State { get; set; }
    }
}
