/*
 * Holds one authorization record in plain auto-properties: GST and GSP user names and passwords,
 * tokens, expiry times, _AppKey as a byte array, and ten generic string keys. The class has no
 * serialization attributes, so its underscore-prefixed and plain members are simply public
 * properties with no DataMember naming rules.
 */
using System;

namespace CyreVan
{
    public class clsCustomerLog
    {

        public String _CustId { get; set; }
        public String _FCId { get; set; }
        public String _APIAction { get; set; }
        public String _IPAddress { get; set; }
        public String _GSTIN { get; set; }
        public String _HK { get; set; }
        public String _LK { get; set; }
        public String _UserName { get; set; }
        public String _Flag { get; set; }
        public String _Sek { get; set; }
        public String _AuthToken { get; set; }
        /// <summary>
        /// _Expiry, AuthorizationExpiry and GSTAuthorizationExpiry are non-nullable DateTime values
        /// and hold DateTime.MinValue until they are set.
        /// </summary>
        public DateTime _Expiry { get; set; }
        /// <summary>
        /// The property returns the same array instance it holds, so changing the array's elements
        /// changes this record's key.
        /// </summary>
        public byte[] _AppKey { get; set; }
        public Int32 AuthorizationId { get; set; }
        public Int32 GUID { get; set; }
        public String GSTN { get; set; }
        public String GSPUserName { get; set; }
        public String GSPPassword { get; set; }
        public String GSTUserName { get; set; }
        public String GSTPassword { get; set; }
        public String Client_id { get; set; }
        public String base_url { get; set; }
        public DateTime AuthorizationExpiry { get; set; }
        public DateTime GSTAuthorizationExpiry { get; set; }
        public Int32 Status { get; set; }
        public string Key01 { get; set; }
        public string Key02 { get; set; }
        public string Key03 { get; set; }
        public string Key04 { get; set; }
        public string Key05 { get; set; }
        public string Key06 { get; set; }
        public string Key07 { get; set; }
        public string Key08 { get; set; }
        public string Key09 { get; set; }
        public string Key10 { get; set; }
        public string GSP_BaseUrl { get; set; }
        public string AuthorizationToken { get; set; }

    }
}
