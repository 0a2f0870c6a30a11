/*
 * Data carriers for GST return work. There is a delete payload naming documents by id, type, ctin,
 * date and number, and a response wrapper that adds the GSTN, period, year, user, and the GSP and
 * portal tokens with their expiry values. The GSTR1 class is a filter and request record; it
 * repeats the wrapper's token, URL and client members and carries transaction ids both as a list
 * and as a string.
 */
using System.Collections.Generic;
using System.Runtime.Serialization;

namespace CyreVan.GSP
{
    #region GSTR1
    /// <summary>
    /// This class and the response class carry no serialization attributes, unlike the rest of the
    /// file. Any serializer applied to them therefore uses its default rules for every public
    /// property, with the mixed-case member names as written.
    /// </summary>
    public class GSTOutwardInwardDeletePaylaod
    {
        public int GST_Trans_Id { get; set; }
        public string docId { get; set; }
        public string docTyp { get; set; }
        public string ctin { get; set; }
        public string docDt { get; set; }
        public string docNum { get; set; }
        public string ReturnType { get; set; }
    }

    public class GSTOutwardInwardDeletePaylaodResponse
    {
        /// <summary>
        /// Result is null until it is assigned, so callers must create the list before adding
        /// entries.
        /// </summary>
        public List<GSTOutwardInwardDeletePaylaod> Result { get; set; }
        public string GSTN { get; set; }
        public int GUID { get; set; }
        public int Accyear { get; set; }
        public string User_Name { get; set; }
        public string HostName { get; set; }
        /// <summary>
        /// The tokens, expiries and seconds values are all strings, so any timing check has to
        /// parse them first.
        /// </summary>
        public string GSP_Access_Token { get; set; }
        public string TaxPeriod { get; set; }
        public string GSTPortal_Access_Token { get; set; }
        public string GSPAuthorizationExpiry { get; set; }
        public string GSTAuthorizationExpiry { get; set; }
        public string GSPAuthorizationSecond { get; set; }
        public string GSTAuthorizationSecond { get; set; }
        public string GSP_BaseUrl { get; set; }
        public string Client_id { get; set; }
        
    }

    [DataContract]
    public class GSTR1
    {
        [DataMember]
        public int GSP_Portal_RecoStatus_Id { get; set; }
        [DataMember]
        public string Reco_Status_Name { get; set; }
        /// <summary>
        /// Transaction ids appear twice: as this list of GSPGSTTransIdList objects and as the
        /// GST_Trans_Ids string. Neither is derived from the other in this class.
        /// </summary>
        [DataMember]
        public List<GSPGSTTransIdList> lstGSPGSTTransId { get; set; }
        [DataMember]
        public string To_Date { get; set; }
        [DataMember]
        public int Company_No { get; set; }
        [DataMember]
        public int Status_Type { get; set; }
        [DataMember]
        public string From_Date { get; set; }
        [DataMember]
        public int State_Id { get; set; }
        [DataMember]
        public string GSP_Status_Id { get; set; }
        [DataMember]
        public string GSP_Portal_Status_Id { get; set; }
        [DataMember]
        public int Voucher_Posting_Status { get; set; }
        [DataMember]
        public string SearchText { get; set; }
        [DataMember]
        public int Is_PartyRegistered { get; set; }
        [DataMember]
        public string User_Name { get; set; }
        [DataMember]
        public string TaxPeriod { get; set; }
        [DataMember]
        public int Accyear { get; set; }
        [DataMember]
        public string GST_Trans_Ids { get; set; }
        [DataMember]
        public string GSP_Status_Ref_No { get; set; }
        [DataMember]
        public string GSP_Status_Remark { get; set; }
        [DataMember]
        public string HostName { get; set; }
        /// <summary>
        /// PageIndex and PageSize are plain ints, so they read 0 when not set or when absent from
        /// incoming data.
        /// </summary>
        [DataMember]
        public int PageIndex { get; set; }
        [DataMember]
        public int PageSize { get; set; }
        [DataMember]
        public int Report_Type { get; set; }
        [DataMember]
        public string GSTN { get; set; }
        [DataMember]
        public int GUID { get; set; }
        /// <summary>
        /// The token, expiry, base URL and client members match those of
        /// GSTOutwardInwardDeletePaylaodResponse by name and type.
        /// </summary>
        [DataMember]
        public string GSP_Access_Token { get; set; }
        [DataMember]
        public string GSTPortal_Access_Token { get; set; }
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
        [DataMember]
        public string Reco_Type { get; set; }
    }
    #endregion
}
