/*
 * Mirrors the outward filing reply for GSTR2 inward documents. It is an envelope of entries tagged
 * by GSTTransHeaderId, each with a GSTR2InwordResult whose Data holds a status, docNum, ctin and
 * docId. The envelope's list property starts with a capital L, unlike its outward counterpart.
 */
using System.Collections.Generic;

namespace HighriseResponse
{
    public class GSPGSTR2InwordResponse
    {
        public List<LstGSTR2InwordResponseList> LstGSTR2InwordResponseList { get; set; }
        public bool IsSuccess { get; set; }
        public string ClientMessage { get; set; }
        public object Data { get; set; }
        public object GSP_Access_Token { get; set; }
        public object GSTPortal_Access_Token { get; set; }
        public object token_type { get; set; }
        public int TotalRecordCount { get; set; }
    }

    public class LstGSTR2InwordResponseList
    {
        public int GSTTransHeaderId { get; set; }
        public GSTR2InwordResult Result { get; set; }
    }

    public class GSTR2InwordResultData
    {
        public string status { get; set; }
        public GSTR2InwordData data { get; set; }
        public object error { get; set; }
    }

    /// <summary>
    /// Its error list is typed with GSTR1OutwordError from the outward reply, so both filing
    /// directions share one error shape. GSTR2InwordError below is a separate class of the same
    /// layout.
    /// </summary>
    public class GSTR2InwordResult
    {
        public int HttpStatusCode { get; set; }
        public GSTR2InwordResultData Data { get; set; }
        public object Message { get; set; }
        public string Status { get; set; }
        public List<GSTR1OutwordError> error { get; set; }
    }

    public class GSTR2InwordData
    {
        public string docNum { get; set; }
        public string ctin { get; set; }
        public string docId { get; set; }
    }

    public class GSTR2InwordError
    {
        public int index { get; set; }
        public int itemIndex { get; set; }
        public string errorCode { get; set; }
        public string key { get; set; }
        public string errorMsg { get; set; }
    }
}
