/*
 * Describes a GSTR1 outward filing reply nested four deep. The envelope lists entries tagged by
 * GSTTransHeaderId, and each entry holds a GSTR1OutwordResult whose Data gives a status plus the
 * docNum, ctin and docId of one document. Errors appear at two levels: a typed GSTR1OutwordError
 * list on the result and an untyped object on the inner data. Several envelope fields are typed
 * object.
 */
using System.Collections.Generic;

namespace HighriseResponse
{
    public class GSPGSTR1OutwordResponse
    {
        public List<LstGSTR1OutwordResponseList> lstGSTR1OutwordResponseList { get; set; }
        public bool IsSuccess { get; set; }
        public string ClientMessage { get; set; }
        public object Data { get; set; }
        public object GSP_Access_Token { get; set; }
        public object GSTPortal_Access_Token { get; set; }
        public object token_type { get; set; }
        public int TotalRecordCount { get; set; }
    }

    public class LstGSTR1OutwordResponseList
    {
        public int GSTTransHeaderId { get; set; }
        public GSTR1OutwordResult Result { get; set; }
    }

    public class GSTR1OutwordResultData
    {
        public string status { get; set; }
        public GSTR1OutwordData data { get; set; }
        public object error { get; set; }
    }

    public class GSTR1OutwordResult
    {
        public int HttpStatusCode { get; set; }
        public GSTR1OutwordResultData Data { get; set; }
        public object Message { get; set; }
        public string Status { get; set; }
        public List<GSTR1OutwordError> error { get; set; }
    }

    public class GSTR1OutwordData
    {
        public string docNum { get; set; }
        public string ctin { get; set; }
        public string docId { get; set; }
    }
    /// <summary>
    /// Holds index and itemIndex positions with a code, key and message. The inward filing and
    /// delete replies reuse this class for their error lists, so changing it reshapes those as
    /// well.
    /// </summary>
    public class GSTR1OutwordError
    {
        public int index { get; set; }
        public int itemIndex { get; set; }
        public string errorCode { get; set; }
        public string key { get; set; }
        public string errorMsg { get; set; }
    }
}
