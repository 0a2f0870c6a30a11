/*
 * Defines an authentication reply and the per-customer log it carries. GSPBaseResponse and
 * GSPAuthencationResult declare the same fourteen data members, and neither derives from
 * BaseResponse. Each pairs success, message, data and count fields with access tokens, expiry
 * values, a client id, a base URL and a list of clsCustomerLog entries. clsCustomerLog gathers
 * identifiers, user names, passwords, tokens, an expiry and ten numbered key strings for one
 * record.
 */
using System;
using System.Collections.Generic;
using System.Runtime.Serialization;

namespace HighriseResponse
{
        /// <summary>
        /// Only members marked DataMember are serialized, each under its property name. This class
        /// and GSPAuthencationResult are separate copies, so a member added to one is not added to
        /// the other unless both are edited together.
        /// </summary>
        [DataContract]
        public class GSPBaseResponse
        {
        [DataMember]
        public List<clsCustomerLog> lstclsCustomerLog { get; set; }

        [DataMember]
        public Boolean IsSuccess { get; set; }

        [DataMember]
        public String ClientMessage { get; set; }

        [DataMember]
        public String Data { get; set; }

        [DataMember]
        public String GSP_Access_Token { get; set; }

        [DataMember]
        public String GSTPortal_Access_Token { get; set; }

        [DataMember]
        public String token_type { get; set; }

        [DataMember]
        public Int32 TotalRecordCount { get; set; }

        [DataMember]
        public String AuthorizationExpiry { get; set; }

        [DataMember]
        public String GSPAuthorization_expires_in { get; set; }

        [DataMember]
        public String Client_id { get; set; }

        [DataMember]
        public String GSP_BaseUrl { get; set; }

        [DataMember]
        public string GSTAuthorizationExpiry { get; set; }
        [DataMember]
        public string GSTAuthorization_expires_in { get; set; }
    }


    [DataContract]
    public class GSPAuthencationResult
    {
        /// <summary>
        /// lstclsCustomerLog is the only collection. The remaining members are strings, one Boolean
        /// and one Int32 count.
        /// </summary>
        [DataMember]
        public List<clsCustomerLog> lstclsCustomerLog { get; set; }
    
    [DataMember]
        public Boolean IsSuccess { get; set; }

        [DataMember]
        public String ClientMessage { get; set; }

        [DataMember]
        public String Data { get; set; }

        [DataMember]
        public String GSP_Access_Token { get; set; }

        [DataMember]
        public String GSTPortal_Access_Token { get; set; }

        [DataMember]
        public String token_type { get; set; }

        [DataMember]
        public Int32 TotalRecordCount { get; set; }

        [DataMember]
        public String AuthorizationExpiry { get; set; }

        [DataMember]
        public String GSPAuthorization_expires_in { get; set; }

        [DataMember]
        public String Client_id { get; set; }

        [DataMember]
        public String GSP_BaseUrl { get; set; }

        [DataMember]
        public string GSTAuthorizationExpiry { get; set; }
        [DataMember]
        public string GSTAuthorization_expires_in { get; set; }
    }

/// <summary>
/// Declared directly in the HighriseResponse namespace, and both authentication replies above use
/// it for their log lists.
/// </summary>
[DataContract]
public class clsCustomerLog
{
    [DataMember]
    public string _CustId { get; set; }

    [DataMember]
    public string _FCId { get; set; }

    [DataMember]
    public string _APIAction { get; set; }

    [DataMember]
    public string _IPAddress { get; set; }

    [DataMember]
    public string _GSTIN { get; set; }

    [DataMember]
    public string _HK { get; set; }

    [DataMember]
    public string _LK { get; set; }

    [DataMember]
    public string _UserName { get; set; }

    [DataMember]
    public string _Flag { get; set; }

    [DataMember]
    public string _Sek { get; set; }

    [DataMember]
    public string _AuthToken { get; set; }

    [DataMember]
    public DateTime _Expiry { get; set; }

    [DataMember]
    public byte[] _AppKey { get; set; }

    /// <summary>
    /// Bound by the exact name vaild, so a source field must use that spelling to fill it. Like
    /// Status and AuthorizationId, it is an integer.
    /// </summary>
    [DataMember]
    public int vaild { get; set; }

    [DataMember]
    public string Error { get; set; }

    [DataMember]
    public int AuthorizationId { get; set; }

    [DataMember]
    public int GUID { get; set; }

    [DataMember]
    public string GSTN { get; set; }

    [DataMember]
    public string GSPUserName { get; set; }

    [DataMember]
    public string GSPPassword { get; set; }

    [DataMember]
    public string GSTUserName { get; set; }

    [DataMember]
    public string GSTPassword { get; set; }
    [DataMember]
    public string Client_id { get; set; }

    [DataMember]
    public string GSP_BaseUrl { get; set; }

   /// <summary>
   /// AuthorizationExpiry and GSTAuthorizationExpiry stay strings while _Expiry above is a
   /// DateTime, so the two kinds of expiry value cannot be assigned to each other directly.
   /// </summary>
   [DataMember]

    public string  AuthorizationExpiry { get; set; }
    [DataMember]

    public string GSTAuthorizationExpiry { get; set; }

    [DataMember]
    public int Status { get; set; }

    /// <summary>
    /// Key01 through Key10 are ten plain string slots with no typing or checks of their own.
    /// </summary>
    [DataMember]
    public string Key01 { get; set; }

    [DataMember]
    public string Key02 { get; set; }

    [DataMember]
    public string Key03 { get; set; }

    [DataMember]
    public string Key04 { get; set; }

    [DataMember]
    public string Key05 { get; set; }

    [DataMember]
    public string Key06 { get; set; }

    [DataMember]
    public string Key07 { get; set; }

    [DataMember]
    public string Key08 { get; set; }

    [DataMember]
    public string Key09 { get; set; }

    [DataMember]
    public string Key10 { get; set; }

    [DataMember]
    public string AuthorizationToken { get; set; }

}
}
