/*
 * Exposes module-setting lookups and login-status updates as script-enabled ASMX web methods, so
 * they can be called as SOAP or from client script. Each method builds a new
 * ModuleSettingRepository and returns its result unchanged, so calls share no state and need no
 * particular order. There is no try/catch here, so any exception from the repository reaches the
 * web services runtime and is returned to the caller as a fault.
 */
using ZaltaZa.AdminConfig;
using System;
using System.Data;
using System.Web;
using System.Web.Script.Serialization;
using System.Web.Script.Services;
using System.Web.Services;
using DataAccessLayer;
using System.Net.NetworkInformation;
using ZaltaZa.getfaith;

namespace ZaltaZa
{
    /// <summary>
    /// Summary description for AdminConfigService
    /// </summary>
    [WebService(Namespace = "http://tempuri.org/")]
    [WebServiceBinding(ConformsTo = WsiProfiles.BasicProfile1_1)]
    [System.Web.Script.Services.ScriptService]
    public class AdminConfigService : System.Web.Services.WebService
    {

        [WebMethod]
        public string GetModuleVirtualDirectory(int ModuleId)
        {
            ModuleSettingRepository RepositoryModuleSettings = new ModuleSettingRepository();
            return RepositoryModuleSettings.GetModuleVirtualDirectory(ModuleId);
        }


        [WebMethod]
        public DataTable GetModuleList()
        {
            ModuleSettingRepository RepositoryModuleSettings = new ModuleSettingRepository();
            return RepositoryModuleSettings.GetModuleList();
        }

        [WebMethod]
        public DataTable GetSubscribedModules(int GUID, string RoleId)
        {
            ModuleSettingRepository RepositoryModuleSettings = new ModuleSettingRepository();
            return RepositoryModuleSettings.GetSubscribedModules(GUID, RoleId);
        }


        [WebMethod]
        public DataTable GetSubscribedModulesByUserId(string UserId)
        {
            ModuleSettingRepository RepositoryModuleSettings = new ModuleSettingRepository();
            return RepositoryModuleSettings.GetSubscribedModulesByUserId(UserId);
        }

        /// <summary>
        /// Passes all ten arguments through in the same order. AdminConfigServices.Login calls the
        /// repository's version with LogID "0" and ModuleId 0 and keeps the returned string as the
        /// LogID; logout calls it again with LoginStatus false and that LogID.
        /// </summary>
        [WebMethod]
        public string UpdateLoginStatus(string UserId, bool LoginStatus, int GUID, string IpAddress, string MachineName, string Browser, string OperatingSystem, string Remarks, string LogID, int ModuleId)
        {
            ModuleSettingRepository RepositoryModuleSettings = new ModuleSettingRepository();
            return RepositoryModuleSettings.UpdateLoginStatus(UserId, LoginStatus, GUID, IpAddress, MachineName, Browser, OperatingSystem, Remarks, LogID,ModuleId);
        }

        /// <summary>
        /// GUID goes through as an int, while ModuleID stays a string.
        /// </summary>
        [WebMethod]
        public DataTable GetModuleSubscriptionByGUID(int GUID, string ModuleID)
        {
            ModuleSettingRepository RepositoryModuleSettings = new ModuleSettingRepository();
            return RepositoryModuleSettings.GetModuleSubscriptionByGUID(GUID, ModuleID);
        }

        /// <summary>
        /// The repository's table is returned as it is; an empty table is handed back rather than
        /// treated as an error here.
        /// </summary>
        [WebMethod]
        public DataTable CheckLoginStatus(string UserId)
        {
            ModuleSettingRepository RepositoryModuleSettings = new ModuleSettingRepository();
            return RepositoryModuleSettings.CheckLoginStatus(UserId);
        }

    }
}
