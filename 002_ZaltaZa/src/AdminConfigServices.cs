/*
 * Implements the admin login and logout operations of IAdminConfigServices. Login Base64-encodes
 * the password and validates it with the user name and organisation code through AdminConfigDL.
 * When the licensing service is reachable, it checks the license online and confirms a stored
 * activation record, then records the login and returns the user's identity. The log ID returned
 * by that login record is what logout expects later, when it sends it back with a false status.
 * Failures are reported through IsSucess and ClientMessage rather than thrown.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using CyreVan;
using HighriseResponse;
using System.Data;

using DataAccessLayer;
using ZaltaZa.AdminConfig;

namespace ZaltaZa
{
    public class AdminConfigServices : IAdminConfigServices
    {

        /// <summary>
        /// Admin Login
        /// </summary>
        /// <param name="UserName">string</param>
        /// <param name="Password">string</param>
        /// <param name="OrgCode">string</param>
        /// <returns>LoginResponse</returns>
        public LoginResponse Login(string UserName, string Password, string OrgCode, string BrowserFingerPrintKey)
        {
            Logger logger = Logger.GetInstance;
            logger.Log("Login - Start");
            LoginResponse response = new LoginResponse();
            try
            {
                // The password is compared in Base64 form, so it is encoded here before the
                // lookup; for example "abc" becomes "YWJj".
                string encPassword = Base64.Base64Encode(Password);

                AdminConfigDL AdminConfig = new AdminConfigDL();

                DataTable dtbl = AdminConfig.ValidateLogin(UserName, encPassword, OrgCode);
                logger.Log("Login - Info - Login data validated.");

                // When validation returns no rows the login is refused at once with IsSucess
                // false.
                if (dtbl.Rows.Count <= 0)
                {
                    response.IsSucess = false;
                    response.ClientMessage = "Not authorised user!";
                    logger.Log("Login - Message - Not authorised user!");
                    return response;
                }
                else
                {

                    // If several rows come back, only the first row's RoleId, LicenseKey, GUID,
                    // InstallationId and user fields are read.
                    string roleId = dtbl.Rows[0]["RoleId"].ToString();
                    if (roleId.ToString() == null)
                    {
                        response.IsSucess = false;
                        response.ClientMessage = "UnAuthenticated user!";
                        logger.Log("Login - Message - UnAuthenticated user!");
                        return response;
                    }
                    else
                    {
                        // If the licensing URL cannot be opened, neither branch below runs and
                        // control falls through to the final return with the response as
                        // constructed, so no login is recorded.
                        if (CustomClasses.CheckForInternetConnection() == true)
                        {
                            #region License Check
                            // License_Faith asks the licensing service about the key and, when it
                            // is valid, stores an encrypted activation string; it returns false
                            // for a key reported invalid or a failure while storing, and the login
                            // is refused in those cases.
                            if (CustomClasses.CheckForInternetConnection() == true && CustomClasses.License_Faith(dtbl.Rows[0]["LicenseKey"].ToString(), dtbl.Rows[0]["GUID"].ToString(), dtbl.Rows[0]["InstallationId"].ToString()) == false)
                            {
                                response.IsSucess = false;
                                response.ClientMessage = "License validation failed for the user!";
                                return response;
                            }
                            // A second, local check: the login also needs at least one activation
                            // row for the license key in the database, which License_Faith may
                            // just have written.
                            if (CustomClasses.License_Read(dtbl.Rows[0]["LicenseKey"].ToString()) == false)
                            {
                                response.IsSucess = false;
                                response.ClientMessage = "Activation Details not found. Please Contact Administrator.";
                                return response;
                            }
                            #endregion
                            response.IsSucess = true;
                            response.ClientMessage = "Valid User !";
                            logger.Log("Login - Message - Valid User !");

                            List<LoginEntity> responseLogin = new List<LoginEntity>();
                            LoginEntity _Login = new LoginEntity();
                            ModuleSettingRepository ModuleSettings = new ModuleSettingRepository();
                            // Trim removes surrounding whitespace from each database value before
                            // it goes into the response.
                            _Login.RoleId = dtbl.Rows[0]["RoleId"].ToString().Trim();

                            _Login.UserName = dtbl.Rows[0]["UserName"].ToString().Trim();
                            _Login.GUID = dtbl.Rows[0]["GUID"].ToString().Trim();
                            _Login.UserId = dtbl.Rows[0]["UserId"].ToString().Trim();

                            _Login.AppURL = "";
                            // Records the login with status true, LogID "0" and ModuleId 0; the
                            // returned string becomes the LogID the client later passes to logout.
                            // Convert.ToInt32 throws for a non-numeric GUID, and the catch turns
                            // that into a failed response.
                            _Login.LogID = ModuleSettings.UpdateLoginStatus(_Login.UserId, true, Convert.ToInt32(_Login.GUID), "", "", "", BrowserFingerPrintKey, "", "0", 0);

                            responseLogin.Add(_Login);

                            response.ValidLogindata = responseLogin.ToList();

                            logger.Log("Login - Info - Response data formed.");
                            return response;
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                // Any exception, whether from the database, the license calls or a conversion,
                // ends as IsSucess false with the exception text as the client message.
                response.IsSucess = false;
                response.ClientMessage = ex.Message;
                logger.Log("Login - Exception - " + ex.Message.ToString());
            }


            return response;
        }

        /// <summary>
        /// Marks the login identified by LogID with status false through UpdateLoginStatus.
        /// IsSucess is true whenever that call returns without throwing; since there is no catch, a
        /// repository exception reaches the caller.
        /// </summary>
        public LoginResponse logout(string UserId, int LogID, int GUID, string BrowserFingerPrintKey)
        {
            LoginResponse response = new LoginResponse();
            ModuleSettingRepository ModuleSettings = new ModuleSettingRepository();
            ModuleSettings.UpdateLoginStatus(UserId, false, GUID, "", "", "", BrowserFingerPrintKey, "", LogID.ToString(), 0);
            response.IsSucess = true;
            return response;
        }
    }
}
