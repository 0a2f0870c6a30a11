/*
 * Carries GST invoice data for outward (GSTR1) and inward (GSTR2) returns, plus the per-row errors
 * returned for them. Each payload holds two flat lists, invoice headers and line items, rather
 * than items nested under their headers. GST_Trans_Id is the only field the header and item types
 * share. The inward and outward header types are field-for-field identical, and so are the two
 * item types, so a change to one side usually needs the same change on the other. The response
 * wrappers put the payload in Result on top of the BaseResponse fields.
 */
using System.Collections.Generic;
namespace HighriseResponse
{
    /// <summary>
    /// Has the same five fields as GSTR1InwordError. index and itemIndex are ints, so when they are
    /// not assigned they stay 0 and can't be told apart from the first row or the first item.
    /// </summary>
    public class GSTOutwardInwardDeleteError
    {
        public int index { get; set; }
        public int itemIndex { get; set; }
        public string errorCode { get; set; }
        public string key { get; set; }
        public string errorMsg { get; set; }
    }
    /// <summary>
    /// Headers and items come as two separate lists. A consumer that needs an invoice's items has
    /// to pair them itself, and the shared GST_Trans_Id is the only common field available for
    /// that.
    /// </summary>
    public class GSTR1OutwordPayload
    {
        public List<GSTInvoiceOutwordData> lstGSTInvoiceOutwordData { get; set; }
        public List<GstOutwardItem> lstGstOutwardItem { get; set; }
    }

    public class GSTR1OutwordPayloadResponse : BaseResponse
    {
        public GSTR1OutwordPayload Result { get; set; }
    }
    /// <summary>
    /// Tax amounts, rate, quantity and taxable value are decimal here, while Gstr2aDatum holds its
    /// amounts as double, so moving values between the two needs an explicit cast.
    /// </summary>
    public class GstOutwardItem
    {
        public int GST_Trans_Id { get; set; }
        public decimal cgstAmt { get; set; }
        public decimal sgstAmt { get; set; }
        public string elg { get; set; }
        public string hsnCd { get; set; }
        public decimal rt { get; set; }
        public decimal igstAmt { get; set; }
        public string uqc { get; set; }
        public decimal txVal { get; set; }
        public string desc { get; set; }
        public decimal qty { get; set; }
        public decimal cesAmt { get; set; }
    }
    /// <summary>
    /// docDt, odocDt and sbDt are kept as strings and never parsed here, so their format is
    /// whatever the sender supplies. Besides GST_Trans_Id, docVal and otxblchrgs are the only
    /// numeric fields.
    /// </summary>
    public class GSTInvoiceOutwordData
    {
        public int GST_Trans_Id { get; set; }
        public string supType { get; set; }
        public string docTyp { get; set; }
        public string gstin { get; set; }
        public string cname { get; set; }
        public string ctin { get; set; }
        public string stcd { get; set; }
        public string docDt { get; set; }
        public string docNum { get; set; }
        public decimal docVal { get; set; }
        public string pos { get; set; }
        public string odocDt { get; set; }
        public string rchrg { get; set; }
        public string etin { get; set; }
        public string fileType { get; set; }
        public string sbpCode { get; set; }
        public string sbDt { get; set; }
        public string sbNum { get; set; }
        public string cstm1 { get; set; }
        public string cstm2 { get; set; }
        public string cstm3 { get; set; }
        public string cstm4 { get; set; }
        public string cstm5 { get; set; }
        public string cstm6 { get; set; }
        public string cstm7 { get; set; }
        public decimal otxblchrgs { get; set; }
    }

    public class GSTR2InwordPayload
    {
        public List<GSTInvoiceInwordData> lstGSTInvoiceInwordData { get; set; }
        public List<GstInwardItem> lstGstInwardItem { get; set; }
    }
    public class GstInwardItem
    {
        public int GST_Trans_Id { get; set; }
        public decimal cgstAmt { get; set; }
        public decimal sgstAmt { get; set; }
        public string elg { get; set; }
        public string hsnCd { get; set; }
        public decimal rt { get; set; }
        public decimal igstAmt { get; set; }
        public string uqc { get; set; }
        public decimal txVal { get; set; }
        public string desc { get; set; }
        public decimal qty { get; set; }
        public decimal cesAmt { get; set; }
    }

    public class GSTInvoiceInwordData
    {
        public int GST_Trans_Id { get; set; }
        public string supType { get; set; }
        public string docTyp { get; set; }
        public string gstin { get; set; }
        public string cname { get; set; }
        public string ctin { get; set; }
        public string stcd { get; set; }
        public string docDt { get; set; }
        public string docNum { get; set; }
        public decimal docVal { get; set; }
        public string pos { get; set; }
        public string odocDt { get; set; }
        public string rchrg { get; set; }
        public string etin { get; set; }
        public string fileType { get; set; }
        public string sbpCode { get; set; }
        public string sbDt { get; set; }
        public string sbNum { get; set; }
        public string cstm1 { get; set; }
        public string cstm2 { get; set; }
        public string cstm3 { get; set; }
        public string cstm4 { get; set; }
        public string cstm5 { get; set; }
        public string cstm6 { get; set; }
        public string cstm7 { get; set; }
        public decimal otxblchrgs { get; set; }
    }

    public class GSTR2InwordPayloadResponse : BaseResponse
    {
        public GSTR2InwordPayload Result { get; set; }
    }
    public class GSTR1InwordData
    {
        public string docNum { get; set; }
        public string ctin { get; set; }
        public string docId { get; set; }
    }
    /// <summary>
    /// Does not derive from BaseResponse. A result carries a single data record and an error list
    /// side by side, so a caller has to inspect both.
    /// </summary>
    public class GSTR1InwordResponse
    {
        public GSTR1InwordData data { get; set; }
        public List<GSTR1InwordError> error { get; set; }
    }
    public class GSTR1InwordError
    {
        public int index { get; set; }
        public int itemIndex { get; set; }
        public string errorCode { get; set; }
        public string key { get; set; }
        public string errorMsg { get; set; }
    }
}
