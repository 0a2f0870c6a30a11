/*
 * Object model for GST e-invoice replies. The generate path runs from Application through a list
 * of LstGSTEInvoicePayloadResponse entries to each Result, then to its Data, which holds a
 * GenerateInfo, Info notes and Error entries. The cancel path repeats that shape from
 * CancelApplication down to CancelInfo. No class here carries serialization attributes, so any
 * serializer that matches by name binds them by their exact property names, mixed casing included.
 */
namespace HighriseResponse
{

    using System;
    using System.Collections.Generic;

    /// <summary>
    /// Unlike Application and CancelApplication, this reply extends BaseResponse and so inherits
    /// the success flag, message, payload and count.
    /// </summary>
    public class GSTEInvoicePayloadResponse : BaseResponse
    {
        public ResponseDataInfo Result { get; set; }
    }

    /// <summary>
    /// Generic result wrapper: the status code, message, status text and InvoiceErrorDetails list
    /// stay fixed while Data takes the caller's type. For example, GSTNResult&lt;GenerateInfo&gt;
    /// puts a GenerateInfo in Data.
    /// </summary>
    public class GSTNResult<T>
    {

        public int HttpStatusCode { get; set; }

        public T Data { get; set; }

        public string Message { get; set; }

        public string Status { get; set; }

        public List<InvoiceErrorDetails> Error { get; set; }

    }

    /// <summary>
    /// Groups a status with InvoiceErrorDetails errors and GenerateIRNInfoDtls notes.
    /// GenerateIRNErrorInfo has the same layout but uses GenerateIRNErrorDetails for its errors.
    /// </summary>
    public class ErrorInfo
    {
        public string Status { get; set; }
        public List<InvoiceErrorDetails> ErrorDetails { get; set; }
        public List<HighriseResponse.GenerateIRNInfoDtls> InfoDtls { get; set; }
    }

    /// <summary>
    /// ErrorDetails, InvoiceErrorDetails, GenerateIRNErrorDetails and Error each pair a code with a
    /// message under different property names, so they are not interchangeable where fields are
    /// matched by name.
    /// </summary>
    public class ErrorDetails
    {
        public string error_cd { get; set; }
        public string message { get; set; }

    }
    public class InvoiceErrorDetails
    {
        public string ErrorCode { get; set; }
        public string ErrorMessage { get; set; }
    }

    public class UnsignedDataInfo
    {
        public string Data { get; set; }
    }

    public class ResponseDataInfo
    {
    }
    /// <summary>
    /// Every value is a string, dates such as AckDt and EwbValidTill included, so any parsing is
    /// left to the reader. QRCode adds a nested IRNQRCode.
    /// </summary>
    public class GenerateInfo
    {
        public string AckNo { get; set; }

        public string AckDt { get; set; }

        public string EwbNo { get; set; }

        public string EwbDt { get; set; }

        public string EwbValidTill { get; set; }

        public string Irn { get; set; }

        public string Remarks { get; set; }

        public string SignedInvoice { get; set; }

        public string SignedQRCode { get; set; }

        public string Status { get; set; }
        public IRNQRCode QRCode { get; set; }
    }

    public class IRNQRCode
    {
        public string data { get; set; }
        public string iss { get; set; }


    }

    public class IRNQRCodeDetails
    {
        public string SellerGstin { get; set; }
        public string BuyerGstin { get; set; }
        public string DocNo { get; set; }
        public string DocTyp { get; set; }
        public string DocDt { get; set; }
        public string TotInvVal { get; set; }
        public string ItemCnt { get; set; }
        public string MainHsnCode { get; set; }

        public string Irn { get; set; }
        public string IrnDt { get; set; }

    }
    public class GenerateIRNErrorInfo
    {
        public string Status { get; set; }
        public List<GenerateIRNErrorDetails> ErrorDetails { get; set; }
        public List<GenerateIRNInfoDtls> InfoDtls { get; set; }
    }
    public class GenerateIRNErrorDetails
    {
        public string errorCodes { get; set; }

        public string errorMsg { get; set; }
    }

    public class GenerateIRNInfoDtls
    {
        public string InfCd { get; set; }
        public GenerateIRNDescription Desc { get; set; }
    }

    public class GenerateIRNDescription
    {
        public string AckNo { get; set; }
        public string AckDt { get; set; }
        public string Irn { get; set; }
    }

    /// <summary>
    /// Mirrors GenerateIRNDescription except that AckDt is a DateTime here, so incoming text must
    /// convert to a date rather than being kept as written.
    /// </summary>
    public class Desc
    {
        public string Irn { get; set; }

        public string AckNo { get; set; }

        public DateTime AckDt { get; set; }

    }

    public class Info
    {
        public Desc Desc { get; set; }

        public string InfCd { get; set; }
    }

    public class Error
    {
        public string errorCodes { get; set; }

        public string errorMsg { get; set; }
    }

    /// <summary>
    /// Sits under Result.Data with lowercase members. Errors can arrive here and also in
    /// Result.error, which is an IList, while CancelResult.error is a List.
    /// </summary>
    public class Data
    {
        public GenerateInfo data { get; set; }
        public List<Info> info { get; set; }
        public List<Error> error { get; set; }
        public string status { get; set; }
    }

    public class Result
    {
        public int HttpStatusCode { get; set; }

        public Data Data { get; set; }

        public string Message { get; set; }

        public string Status { get; set; }

        public IList<Error> error { get; set; }
    }

    /// <summary>
    /// Pairs one Result with integer company, accounting-year, GUID and voucher identifiers plus
    /// user and host names. GUID is an int here, not a Guid.
    /// </summary>
    public class LstGSTEInvoicePayloadResponse
    {

        public Result Result { get; set; }

        public int GSTTransHeaderId { get; set; }

        public int CompanyNo { get; set; }

        public int Acc_Year { get; set; }

        public int GUID { get; set; }

        public int Voucher_Type_No { get; set; }

        public int Voucher_No { get; set; }

        public string Username { get; set; }

        public string Hostname { get; set; }
    }

    /// <summary>
    /// Repeats the BaseResponse fields instead of inheriting them and adds access_token and
    /// token_type, so a change to BaseResponse reaches neither this class nor CancelApplication.
    /// </summary>
    public class Application
    {
        public List<LstGSTEInvoicePayloadResponse> lstGSTEInvoicePayloadResponse { get; set; }

        public bool IsSuccess { get; set; }

        public string ClientMessage { get; set; }

        public string Data { get; set; }

        public string access_token { get; set; }

        public string token_type { get; set; }

        public int TotalRecordCount { get; set; }
    }

    public class CancelApplication
    {
        public List<LstCancelGSTEInvoicePayloadResponse> LstCancelGSTEInvoicePayloadResponse { get; set; }

        public bool IsSuccess { get; set; }

        public string ClientMessage { get; set; }

        public string Data { get; set; }

        public string access_token { get; set; }

        public string token_type { get; set; }

        public int TotalRecordCount { get; set; }
    }

    /// <summary>
    /// Carries the same identifier set as LstGSTEInvoicePayloadResponse, but its Result is a
    /// CancelResult whose data ends in CancelInfo, an Irn with a CancelDate kept as a string.
    /// </summary>
    public class LstCancelGSTEInvoicePayloadResponse
    {

        public CancelResult Result { get; set; }

        public int GSTTransHeaderId { get; set; }

        public int CompanyNo { get; set; }

        public int Acc_Year { get; set; }

        public int GUID { get; set; }

        public int Voucher_Type_No { get; set; }

        public int Voucher_No { get; set; }

        public string Username { get; set; }

        public string Hostname { get; set; }

    }

    public class CancelResult
    {

        public int HttpStatusCode { get; set; }

        public CancelData Data { get; set; }

        public string Message { get; set; }

        public string Status { get; set; }

        public List<Error> error { get; set; }
    }

    public class CancelData
    {
        public CancelInfo data { get; set; }

        public string status { get; set; }

        public List<Error> error { get; set; }
    }

    public class CancelInfo
    {
        public string Irn { get; set; }

        public string CancelDate { get; set; }
    }
}
