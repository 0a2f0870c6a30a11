/*
 * Defines the data contracts used for GST voucher processing: a batch request, a validation log
 * row, and a document header with its party rows. GSTVoucherPayloadFilter wraps a list of
 * GSTVoucherPayload id pairs with the user, host, GSTN, tokens, expiry strings and base URL that
 * apply to the whole batch. GSTDocumentHeader and GSTDocumentParties both carry DocId and
 * GST_Trans_Id fields. None of the types holds logic, and each member is an auto-property
 * serialized under its own name.
 */
using System;
using System.Collections.Generic;
using System.Runtime.Serialization;

namespace CyreVan.GSP
{
    // GSTVoucherPayload
    [DataContract]
    public class GSTVoucherPayload
    {
        [DataMember]
        public Int32 GST_Trans_Id { get; set; }
        /// <summary>
        /// Serialized under the name Vocher_ID as written, so renaming the property changes the
        /// name on the wire and breaks existing senders and readers.
        /// </summary>
        [DataMember]
        public Int32 Vocher_ID { get; set; }
    }

    // Filter class.
    [DataContract]
    public class GSTVoucherPayloadFilter
    {
        /// <summary>
        /// Null when a message omits the list, so consumers must check it before iterating. An
        /// empty list means no vouchers.
        /// </summary>
        [DataMember]
        public List<GSTVoucherPayload> lstData { get; set; }
        [DataMember]
        public string Username { get; set; }
        [DataMember]
        public string Hostname { get; set; }
        /// <summary>
        /// Typed as a string here, while the other contracts in this file carry GUID as Int32, so
        /// values have to be converted when copied between them.
        /// </summary>
        [DataMember]
        public string GUID { get; set; }
        [DataMember]
        public string GSTN { get; set; }

        [DataMember]
        public string GSP_Access_Token { get; set; }

        [DataMember]
        public string GSTPortal_Access_Token { get; set; }

        /// <summary>
        /// Expiry and second values travel as strings rather than DateTime or numbers, so whoever
        /// reads them must parse them in a format agreed with the sender.
        /// </summary>
        [DataMember]
        public string GSPAuthorizationExpiry { get; set; }
        [DataMember]
        public string GSTAuthorizationExpiry { get; set; }

        [DataMember]
        public string GSPAuthorizationSecond { get; set; }
        [DataMember]
        public string GSTAuthorizationSecond { get; set; }

        [DataMember]
        public string GSP_BaseUrl { get; set; }
        [DataMember]
        public string Client_id { get; set; }
        
    }


    // GSTVoucherValidateLog
    [DataContract]
    public class GSTVoucherValidateLog
    {
        /// <summary>
        /// The only Int64 in the file, with room past Int32's maximum of 2,147,483,647.
        /// </summary>
        [DataMember]
        public Int64 SrNo { get; set; }
        [DataMember]
        public Int32 Acc_year { get; set; }
        [DataMember]
        public Int32  Voucher_Type_No { get; set; }
        [DataMember]
        public string Voucher_type_Name { get; set; }
        [DataMember]
        public Int32 Voucher_No { get; set; }
        /// <summary>
        /// Together with Field_Name and ErrorDesc, this places a logged problem within the voucher
        /// identified by Acc_year, Voucher_Type_No and Voucher_No.
        /// </summary>
        [DataMember]
        public string Section_Name { get; set; }
        [DataMember]
        public string Field_Name { get; set; }
        [DataMember]
        public string ErrorDesc { get; set; }
        [DataMember]
        public string UserName { get; set; }
        [DataMember]
        public string HostName { get; set; }
        [DataMember]
        public Int32 GUID { get; set; }
    }

    // GSTDocumentHeader
    [DataContract]
    public class GSTDocumentHeader
    {
        /// <summary>
        /// The same identifier appears as GSTDocumentParties.DocId.
        /// </summary>
        [DataMember]
        public Int32  DocId{ get; set; }
        [DataMember]
        public Int32  APILogId{ get; set; }
        [DataMember]
        public string DocType1{ get; set; }
        [DataMember]
        public string DocType2{ get; set; }
        [DataMember]
        public string DocNo{ get; set; }
        /// <summary>
        /// Dates in this header are strings, so their format is whatever the producer writes; the
        /// contract does not check it.
        /// </summary>
        [DataMember]
        public string DocDate{ get; set; }
        [DataMember]
        public string SupplyType{ get; set; }
        [DataMember]
        public string ReverseCharge{ get; set; }
        [DataMember]
        public string EcommerceGSTIN{ get; set; }
        [DataMember]
        public string IGSTOnIntra{ get; set; }
        /// <summary>
        /// Amounts use decimal so that base-10 values such as 0.10 stay exact. A missing amount
        /// deserializes as 0.
        /// </summary>
        [DataMember]
        public decimal AssessableValue{ get; set; }
        [DataMember]
        public decimal CGST{ get; set; }
        [DataMember]
        public decimal SGST{ get; set; }
        [DataMember]
        public decimal IGST{ get; set; }
        [DataMember]
        public decimal CESS{ get; set; }
        [DataMember]
        public decimal StateCESS{ get; set; }
        [DataMember]
        public decimal Discount{ get; set; }
        [DataMember]
        public decimal OtherCharges{ get; set; }
        [DataMember]
        public decimal RoundOffValue{ get; set; }
        [DataMember]
        public decimal TotalValue{ get; set; }
        [DataMember]
        public Int32 GUID{ get; set; }
        [DataMember]
        public Int32 CompanyNo{ get; set; }
        [DataMember]
        public Int32 AccYear{ get; set; }
        [DataMember]
        public Int32 VoucherTypeNo{ get; set; }
        [DataMember]
        public Int32 VoucherNo{ get; set; }
        [DataMember]
        public Int32 GSTTransHeaderId{ get; set; }
        [DataMember]
        public string UserName{ get; set; }
        [DataMember]
        public string HostName{ get; set; }
        [DataMember]
        public Int32 StatusId{ get; set; }
        [DataMember]
        public string EntryDate{ get; set; }
        [DataMember]
        public string AckNo{ get; set; }
        [DataMember]
        public string AckDt{ get; set; }
        [DataMember]
        public string IRN { get; set; }
        [DataMember]
        public string GSTN { get; set; }
        [DataMember]
        public string SignedInvoice { get; set; }
        [DataMember]
        public string SignedQRCode { get; set; }
        [DataMember]
        public string EwayBillNo { get; set; }
        [DataMember]
        public string EwayBillDate { get; set; }
        [DataMember]
        public string EwayBillValidTill { get; set; }
        [DataMember]
        public string DocRemarks { get; set; }
        [DataMember]
        public string ErrorCode { get; set; }
        [DataMember]
        public string ErrorDesc { get; set; }
        /// <summary>
        /// Declared as int while its neighbours use Int32. Both are the same System.Int32 type, so
        /// the wire form is identical.
        /// </summary>
        [DataMember]
        public int GST_Trans_Id { get; set; }
        [DataMember]
        public string Invoice_Cancel_Date { get; set; }

        [DataMember]
        public string Invoice_Cancel_By { get; set; }

    }

    // GSTDocumentParties
    [DataContract]
    public class GSTDocumentParties
    {
        /// <summary>
        /// Nothing here stops several party rows from carrying the same DocId; PartyId and
        /// PartyType are what set them apart.
        /// </summary>
        [DataMember]
        public Int32 PartyId { get; set; }
        [DataMember]
        public Int32 DocId { get; set; }
        [DataMember]
        public string GSTIN { get; set; }
        [DataMember]
        public string LegalName { get; set; }
        [DataMember]
        public string TradeName { get; set; }
        [DataMember]
        public string PointOfSale { get; set; }
        [DataMember]
        public string Address1 { get; set; }
        [DataMember]
        public string Address2 { get; set; }
        [DataMember]
        public string Location { get; set; }
        /// <summary>
        /// Pincode and StateCode are strings, so leading zeros are kept.
        /// </summary>
        [DataMember]
        public string Pincode { get; set; }
        [DataMember]
        public string StateCode { get; set; }
        [DataMember]
        public string Phone { get; set; }
        [DataMember]
        public string Email { get; set; }
        [DataMember]
        public string PartyType { get; set; }
        [DataMember]
        public Int32 GST_Trans_Id { get; set; }
    }
}
