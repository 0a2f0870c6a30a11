/*
 * Tests AdminConfigService.asmx by posting forms and matching fragments of the XML it returns.
 * Each test first seeds the tables it reads through TestHost.Sql. The module checks show that only
 * active modules are listed. They also show that subscribed modules are the modules a GUID
 * subscribes to that its role is also granted. The login check opens a log with UpdateLoginStatus,
 * takes the new LogID from the answer and sends that id back to close the log, so sign-out only
 * works after sign-in.
 */
using Xunit;

namespace ZaltaZa.Tests
{
    public class AdminConfigServiceTests
    {
        [Fact]
        public void GetModuleList_answers_the_active_modules_of_the_store()
        {
            // Module 42 has IsActive 0, so its name must not appear anywhere in the list.
            TestHost.Sql("DELETE FROM Module; INSERT INTO Module (Module_Id, Module_Name, Virtual_Directory, IsActive) VALUES (41, 'Stores', 'stores', 1), (42, 'Retired', 'old', 0);");
            string xml = TestHost.PostForm("AdminConfigService.asmx/GetModuleList", "");
            Assert.Contains("<Module_Name>Stores</Module_Name>", xml);
            Assert.DoesNotContain("Retired", xml);
        }

        [Fact]
        public void Subscribed_modules_follow_the_role_and_the_subscription()
        {
            // Module 1 is subscribed by GUID 7 and granted to role 5. Module 2 is only subscribed
            // and module 3 is only granted, so Purchase is the one module that passes both tests.
            TestHost.Sql("DELETE FROM Module; DELETE FROM ModuleSubscription; DELETE FROM RoleModule; DELETE FROM Users;"
                + "INSERT INTO Module (Module_Id, Module_Name, Virtual_Directory, IsActive) VALUES (1, 'Purchase', 'pur', 1), (2, 'Payroll', 'pay', 1), (3, 'Stores', 'st', 1);"
                + "INSERT INTO ModuleSubscription (GUID, ModuleId, IsActive) VALUES (7, 1, 1), (7, 2, 1);"
                + "INSERT INTO RoleModule VALUES (5, 1), (5, 3);"
                + "INSERT INTO Users (UserId, UserName, RoleId, GUID) VALUES (70, 'asha', 5, 7);");
            string xml = TestHost.PostForm("AdminConfigService.asmx/GetSubscribedModules", "GUID=7&RoleId=5");
            Assert.Contains("<Module_Name>Purchase</Module_Name>", xml);
            Assert.DoesNotContain("Payroll", xml);
            Assert.DoesNotContain("Stores", xml);
            // User 70 carries role 5 and GUID 7, so looking up by user id must give the same set
            // as passing the GUID and role directly.
            string byUser = TestHost.PostForm("AdminConfigService.asmx/GetSubscribedModulesByUserId", "UserId=70");
            Assert.Contains("<Module_Name>Purchase</Module_Name>", byUser);
            Assert.DoesNotContain("Payroll", byUser);
            // Asking for one module of the subscription returns Payroll even though role 5 is not
            // granted it, so this lookup ignores the role.
            Assert.Contains("<Module_Name>Payroll</Module_Name>", TestHost.PostForm("AdminConfigService.asmx/GetModuleSubscriptionByGUID", "GUID=7&ModuleID=2"));
            Assert.Contains(">pay</string>", TestHost.PostForm("AdminConfigService.asmx/GetModuleVirtualDirectory", "ModuleId=2"));
        }

        [Fact]
        public void A_sign_in_opens_a_log_that_the_sign_out_closes()
        {
            // Removes earlier logs of this user so that the LoggedIn = 1 query below returns one
            // row.
            TestHost.Sql("DELETE FROM LoginLog WHERE UserID = 'u-81';");
            string form = "UserId=u-81&GUID=7&IpAddress=127.0.0.1&MachineName=pc&Browser=curl&OperatingSystem=linux&Remarks=&ModuleId=1";
            // Sign-in sends LogID=0. The regex takes the first run of digits between '>' and '<',
            // which is the id of the new log row.
            string id = System.Text.RegularExpressions.Regex.Match(TestHost.PostForm("AdminConfigService.asmx/UpdateLoginStatus", form + "&LoginStatus=true&LogID=0"), @">(\d+)<").Groups[1].Value;
            Assert.Equal(id, TestHost.Sql("SELECT LogID FROM LoginLog WHERE UserID = 'u-81' AND LoggedIn = 1"));
            Assert.Contains("<LoggedIn>true</LoggedIn>", TestHost.PostForm("AdminConfigService.asmx/CheckLoginStatus", "UserId=u-81"));
            // Sign-out resends the same form with LoginStatus=false and the id captured at
            // sign-in.
            TestHost.PostForm("AdminConfigService.asmx/UpdateLoginStatus", form + "&LoginStatus=false&LogID=" + id);
            Assert.Contains("<LoggedIn>false</LoggedIn>", TestHost.PostForm("AdminConfigService.asmx/CheckLoginStatus", "UserId=u-81"));
        }
    }
}
