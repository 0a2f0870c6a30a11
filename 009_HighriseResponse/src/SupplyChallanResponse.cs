/*
 * Response wrappers for GRN records, purchase bills and bill details, each carried as a list in
 * Result. ChallanResponse differs, returning two lookup lists, units and states, under their own
 * names.
 */
using System.Collections.Generic;
using CyreVan;

namespace HighriseResponse
{
    public class GRNResponse : BaseResponse
    {
        public List<GRN> Result { get; set; }

    }

    public class PurchaseBillsResponse : BaseResponse
    {
        public List<PurchaseBills> Result { get; set; }
    }

    public class PurchaseBillsDetailsResponse : BaseResponse
    {
        public List<PurchaseBillsDetails> Result { get; set; }
    }

    public class ChallanResponse : BaseResponse
    {
        public List<Unit> lstUnit { get; set; }
        public List<StateData> lstState { get; set; }
    }
}
