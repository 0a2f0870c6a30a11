/*
 * Top-level envelope for a reconciliation call: a list of per-document results plus its own
 * success flag, message and record count instead of the BaseResponse fields. The token, expiry,
 * URL and client fields are typed object, so they hold whatever the deserializer produced and need
 * a cast or conversion before use.
 */
using System.Collections.Generic;

namespace HighriseResponse
{
    public class GSTReconciliationResponseRoot
    {
        public List<LstGSTReconciliationResponse> lstGSTReconciliationResponse { get; set; }
        public bool IsSuccess { get; set; }
        public string ClientMessage { get; set; }
        public object Data { get; set; }
        public object GSP_Access_Token { get; set; }
        public object GSTPortal_Access_Token { get; set; }
        public object token_type { get; set; }
        public int TotalRecordCount { get; set; }
        public object AuthorizationExpiry { get; set; }
        public object GSPAuthorization_expires_in { get; set; }
        public object GSTAuthorizationExpiry { get; set; }
        public object GSTAuthorization_expires_in { get; set; }
        public object GSP_BaseUrl { get; set; }
        public object Client_id { get; set; }
    }
}
