/*
 * Shapes the delete reply for outward and inward documents. The envelope lists
 * LstGST2InwardDeleteResponse entries, each naming a ReturnType, docId and GSTTransHeaderId. Each
 * entry holds a result whose Data gives a status, message, docNum, docId and errors typed as
 * GSTR1OutwordError. The envelope repeats the token, expiry, base-URL and client-id fields of the
 * authentication reply.
 */
using System.Collections.Generic;

namespace HighriseResponse
{
public class GSTOutwardInwardDeleteResponse
{
    public List<LstGST2InwardDeleteResponse> lstGST2InwardDeleteResponse { get; set; }
    public bool IsSuccess { get; set; }
    public string ClientMessage { get; set; }
    public object Data { get; set; }
    public object GSP_Access_Token { get; set; }
    public object GSTPortal_Access_Token { get; set; }
    public object token_type { get; set; }
    public int TotalRecordCount { get; set; }
    /// <summary>
    /// These expiry, URL and client-id fields are typed object, not string as in GSPBaseResponse,
    /// so they hold whatever value is bound without a fixed type.
    /// </summary>
    public object AuthorizationExpiry { get; set; }
    public object GSPAuthorization_expires_in { get; set; }
    public object GSTAuthorizationExpiry { get; set; }
    public object GSTAuthorization_expires_in { get; set; }
    public object GSP_BaseUrl { get; set; }
    public object Client_id { get; set; }
}

public class LstGST2InwardDeleteResponse
{
    public string ReturnType { get; set; }
    public string docId { get; set; }
    public int GSTTransHeaderId { get; set; }
    public GSTOutwardInwardDeleteResult Result { get; set; }
}

public class GSTOutwardInwardDeleteResult
{
    public int HttpStatusCode { get; set; }
    public GSTOutwardInwardDelete Data { get; set; }
    public string Message { get; set; }
    public string Status { get; set; }
}

public class GSTOutwardInwardDelete
{
    public string status { get; set; }
    public string message { get; set; }
    public GSTOutwardInwardDeleteInfo data { get; set; }
    public List<GSTR1OutwordError> error { get; set; }
}

public class GSTOutwardInwardDeleteInfo
{
    public string docNum { get; set; }
    public string docId { get; set; }
}
}
