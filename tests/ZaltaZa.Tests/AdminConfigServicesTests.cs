/*
 * Calls the Login and logout operations of AdminConfigServices.svc with GET queries, then checks
 * the JSON answer and the LoginLog table. Each login test reseeds the same user and organisation
 * through User, so the tests do not depend on the order they run in.
 */
using System;
using Xunit;

namespace ZaltaZa.Tests
{
    /// <summary>Sign-in and sign-out; the licence stand-in refuses every key.</summary>
    public class AdminConfigServicesTests
    {
        /// <summary>
        /// Deletes and reinserts user 90 and organisation 90 so that every test starts from the
        /// same row.
        /// </summary>
        static void User()
        {
            // The password is stored as the Base64 of its UTF-8 bytes, and the login with
            // Password=s3cret must match this stored form.
            string password = Convert.ToBase64String(System.Text.Encoding.UTF8.GetBytes("s3cret"));
            TestHost.Sql("DELETE FROM Users WHERE UserId = 90; DELETE FROM UserGroup WHERE GUID = 90;"
                + "INSERT INTO UserGroup VALUES (90, 'ORG90', 'Org', 'LIC-90', 'INST-90');"
                + "INSERT INTO Users (UserId, UserName, Password, RoleId, GUID) VALUES (90, 'kiran', '" + password + "', 5, 90);");
        }

        [Fact]
        public void A_valid_user_is_stopped_by_the_licence_check()
        {
            User();
            string answer = TestHost.Get("AdminConfigServices.svc/Login?UserName=kiran&Password=s3cret&OrgCode=ORG90&BrowserFingerPrintKey=fp");
            Assert.Contains("\"ClientMessage\":\"License validation failed for the user!\"", answer);
            Assert.Contains("\"IsSucess\":false", answer);
            // No LoginLog row exists for user 90, so the refused licence stops Login before it
            // opens a log.
            Assert.Equal("0", TestHost.Sql("SELECT COUNT(*) FROM LoginLog WHERE UserID = '90';"));
        }

        [Fact]
        public void A_wrong_password_is_not_authorised()
        {
            User();
            Assert.Contains("Not authorised user!", TestHost.Get("AdminConfigServices.svc/Login?UserName=kiran&Password=wrong&OrgCode=ORG90&BrowserFingerPrintKey=fp"));
        }

        [Fact]
        public void Logout_closes_the_log()
        {
            // Seeds an open log (LoggedIn 1) directly, so logout is tested without a login first.
            TestHost.Sql("DELETE FROM LoginLog WHERE LogID = 9001; INSERT INTO LoginLog (LogID, UserID, GUID, LoggedIn) VALUES (9001, '91', 90, 1);");
            Assert.Contains("\"IsSucess\":true", TestHost.Get("AdminConfigServices.svc/logout?UserId=91&LogID=9001&GUID=90&BrowserFingerPrintKey=fp"));
            Assert.Equal("0", TestHost.Sql("SELECT LoggedIn FROM LoginLog WHERE LogID = 9001;"));
        }
    }
}
