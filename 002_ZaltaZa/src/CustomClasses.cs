/*
 * Provides the license checks used at login. CheckForInternetConnection probes the licensing web
 * service's URL. License_Faith asks that service to validate a key and stores an encrypted summary
 * of its answer through AdminConfigDL. License_Read only checks that activation details exist in
 * the database for a key, and mesg is the shape the service's JSON reply is deserialized into.
 */
using System;
using System.Data;
using System.Net;
using System.Web.Script.Serialization;
using ZaltaZa.getfaith;
using DataAccessLayer;


namespace ZaltaZa
{
    public class CustomClasses
    {
        public static bool CheckForInternetConnection()
        {

            try
            {
                getfaith.GetFaith _GetFaith = new getfaith.GetFaith();
                // Opening a read stream to the service URL is the whole test; the stream is
                // disposed at once, and any exception yields false.
                using (var client = new WebClient())
                using (client.OpenRead(_GetFaith.Url))
                    return true;
            }
            catch
            {
                return false;
            }
        }
        public static bool License_Faith(string LicenseKey, string GUID, string InstallationId)
        {
            var logger = Logger.GetInstance;
            try
            {
                getfaith.GetFaith _GetFaith = new getfaith.GetFaith();
                // Convert.ToInt32 throws for a non-numeric GUID; like any failure in this outer
                // block, that reaches the last catch, which returns true.
                string CheckDealer = _GetFaith.CheckKey(LicenseKey, Convert.ToInt32(GUID), InstallationId, 2);

                var js = new JavaScriptSerializer();
                mesg MD = new mesg();
                ZaltaZa.getfaith.GetFaith _OApps = new ZaltaZa.getfaith.GetFaith();
                _OApps.CheckPullMenuStatus(LicenseKey);

                // The JSON reply is mapped onto mesg by property name, and only valid decides
                // acceptance here.
                MD = js.Deserialize<mesg>(CheckDealer);

                if (MD.valid == false)
                    return false;
                else
                {

                    try
                    {
                        // Builds a '#'-separated record of nine fields: key, modules, expiry as
                        // yyyy-MM-dd, validity, message, today's date as dd/MM/yyyy, license type,
                        // concurrency count and warning. It is encrypted with EncryptionVB6 before
                        // being stored against the key.
                        string Licwecreated = LicenseKey + "#"
                            + MD.Modules + "#" 
                            + Convert.ToDateTime(MD.valid_till).ToString("yyyy-MM-dd") + "#" 
                            + MD.valid + "#" 
                            + MD.message + "#" 
                            + DateTime.Now.ToString("dd/MM/yyyy") + "#" 
                            + MD.License_Type + "#" 
                            + MD.ConcurrencyCount + "#"
                            +MD.warning;


                        AdminConfigDL AdminConfig = new AdminConfigDL();

                        AdminConfig.License_Activation_InsertUpdate(LicenseKey, EncryptionVB6.Encrypt(Licwecreated));
                        return true;
                    }
                    catch (Exception )
                    {
                        // A failure while building or storing the record, such as a valid_till
                        // that Convert.ToDateTime cannot parse, returns false, and Login then
                        // refuses the user.
                        return false;
                    }
                }

            }
            catch (Exception )
            {
                // Errors before the reply is judged, including a failed call to the service,
                // return true.
                return true;
            }

        }

        /// <summary>
        /// Returns true when at least one activation row exists for the key, and false for no rows
        /// or any exception.
        /// </summary>
        public static bool License_Read(string LicenseKey)
        {
            try
            {

                AdminConfigDL AdminConfig = new AdminConfigDL();

                DataTable dtbl = AdminConfig.GetLicense_ActivationDetails(LicenseKey);

                if (dtbl.Rows.Count > 0)
                {
                    return true;
                }
                else
                {
                    return false;
                }


            }
            catch (Exception )
            {
                return false;

            }

        }

    }
    /// <summary>
    /// Receives the licensing reply; JavaScriptSerializer uses the public parameterless constructor
    /// to create it, then sets the public properties whose names match the JSON keys.
    /// </summary>
    public class mesg
    {
        private mesg(bool vald, String mesge)
        {
            this.valid = vald;
            this.message = mesge;
        }

        private mesg(bool vald, String mesge, String mdls, int LicType, int ConCount)
        {
            this.valid = vald;
            this.message = mesge;
            this.Modules = mdls;
            this.License_Type = LicType;
            this.ConcurrencyCount = ConCount;
        }

        public mesg()
        {
        }
        public bool valid { get; set; }
        public String message { get; set; }

        public String Modules { get; set; }

        public int License_Type { get; set; }

        public int ConcurrencyCount { get; set; }
        public string valid_till { get; set; }
        public string  warning { get; set; }

    }
}
