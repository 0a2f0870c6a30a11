/*
 * Bundles four lookup lists for quotation entry (brands, units, tax schemes and currencies), each
 * a small id-and-name data contract. A list left unset serializes as null rather than empty.
 */
using System.Collections.Generic;
using System.Runtime.Serialization;

namespace CyreVan
{
  [DataContract]
     public class QuotationMasters
    {
      [DataMember]
      public List<BrandMaster> lstBrandMaster { get; set; }

      [DataMember]
      public List<UnitMaster> lstUnitMaster { get; set; }

      [DataMember]
      public List<TaxScheme> lstTaxScheme { get; set; }

      [DataMember]
      public List<CurrencyMaster> lstCurrency { get; set; }
    }

  [DataContract]
  public class BrandMaster
  {
      [DataMember]
      public int Brand_Id { get; set; }

      [DataMember]
      public string Brand { get; set; }
  }

  [DataContract]
  public class UnitMaster
  {
      /// <summary>
      /// UnitMaster names its key Unit_No, not Unit_Id as in QuotationMasterDetails.
      /// </summary>
      [DataMember]
      public int Unit_No { get; set; }

      [DataMember]
      public string Unit_Name { get; set; }
  }

  [DataContract]
  public class TaxScheme
  {
      [DataMember]
      public int Tax_Scheme_Id { get; set; }

      [DataMember]
      public string Tax_Scheme_Name { get; set; }
  }

  [DataContract]
  public class CurrencyMaster
  {
      [DataMember]
      public int Currency_ID { get; set; }

      [DataMember]
      public string Currency_Code { get; set; }
  }
}
