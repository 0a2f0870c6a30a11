/*
 * Drives the theme, speech-command and patch JSON services, each taking its JSON text in the
 * string objData, and checks both the answers and the database rows. Post builds the outer body
 * with JavaScriptSerializer, which escapes the inner quotes. The constructor reseeds the same rows
 * before each test. These are four modules with different subscription and role states, user 31 in
 * role 5, two menus and five patch releases. Id extracts the numeric Data string that save
 * operations answer.
 */
using System.Web.Script.Serialization;
using Xunit;

namespace ZaltaZa.Tests
{
    /// <summary>ThemeService.svc, SpeechRecognitionService.svc and UpdatePatch.svc: each takes its JSON text in objData.</summary>
    public class ThemeSpeechPatchTests
    {
        static string Post(string path, string data) =>
            TestHost.PostJson(path, new JavaScriptSerializer().Serialize(new { objData = data }));

        public ThemeSpeechPatchTests()
        {
            // Module 1 is subscribed and granted to role 5. Module 2 is subscribed but not
            // granted, module 3 has no subscription, and module 4's subscription is inactive. Menu
            // 10 belongs to module 1 and opens pur/po.aspx.
            TestHost.Sql("DELETE FROM DisplayTheme; DELETE FROM Display_Theme_Detail; DELETE FROM DisplayThemeUser; DELETE FROM SpeechCommand; DELETE FROM Menu;"
                + "DELETE FROM Module; DELETE FROM ModuleSubscription; DELETE FROM RoleModule; DELETE FROM Users WHERE UserId = 31; DELETE FROM PatchRelease; DELETE FROM PatchApplication;"
                + "INSERT INTO Module (Module_Id, Module_Name, Virtual_Directory, Serial_No, IsActive) VALUES (1, 'Purchase', 'pur', 1, 1), (2, 'Stores', 'st', 2, 1), (3, 'Payroll', 'pay', 3, 1), (4, 'Hostel', 'hos', 4, 1);"
                + "INSERT INTO ModuleSubscription (GUID, ModuleId, IsActive) VALUES (1, 1, 1), (1, 2, 1), (1, 4, 0); INSERT INTO RoleModule VALUES (5, 1);"
                + "INSERT INTO Users (UserId, UserName, RoleId, GUID) VALUES (31, 'meera', 5, 1);"
                + "INSERT INTO Menu VALUES (10, 1, 'PO', 'Purchase orders', 1, 'pur/po.aspx', 1, ''), (20, 2, 'Issue', 'Issues', 1, 'st/issue.aspx', 1, '');"
                + "INSERT INTO PatchRelease VALUES (1, '1.0.1', 'Tax fix', 'GST rounding', 1, '101', '2026-01-10', 'p/101.zip'), (2, '1.0.2', 'Report', 'New report', 1, '102', '2026-02-10', 'p/102.zip'),"
                + " (3, '2.0.0', 'Stock', 'Stock audit', 2, '200', '2026-03-10', 'p/200.zip'), (4, '9.0.0', 'Payroll', 'Not subscribed', 3, '900', '2026-03-11', 'p/900.zip'),"
                + " (5, '4.0.0', 'Hostel', 'Subscription inactive', 4, '400', '2026-03-12', 'p/400.zip');");
        }

        /// <summary>
        /// The single detail's Property is "bg:" plus the theme name, so a stored detail shows
        /// which save wrote it. DT_Id 0 inserts, and an existing id updates.
        /// </summary>
        static string Theme(int id, string name) =>
            "{\"DT_Id\":" + id + ",\"Theme_Name\":\"" + name + "\",\"Theme_Color\":\"#111\",\"GUID\":1,\"Created_By\":\"meera\",\"lstDisplayThemeDetails\":"
            + "[{\"Control_Type_Id\":1,\"Control_Type\":\"Button\",\"Property\":\"bg:" + name + "\"}]}";

        /// <summary>
        /// Answers an empty string when the answer has no numeric Data.
        /// </summary>
        static string Id(string answer) => System.Text.RegularExpressions.Regex.Match(answer, "\"Data\":\"(\\d+)\"").Groups[1].Value;

        [Fact]
        public void Themes_are_saved_chosen_read_edited_and_deleted()
        {
            string dark = Id(Post("ThemeService.svc/SaveDisplayTheme", Theme(0, "dark")));
            string light = Id(Post("ThemeService.svc/SaveDisplayTheme", Theme(0, "light")));
            Assert.NotEqual(dark, light);
            // Saving with dark's id updates that theme and answers the same id.
            Assert.Equal(dark, Id(Post("ThemeService.svc/SaveDisplayTheme", Theme(int.Parse(dark), "night"))));
            // The whole result is exactly one joined row, so the old "bg:dark" detail was
            // replaced, not kept.
            Assert.Equal("night|bg:night", TestHost.Sql("SELECT t.Theme_Name, d.Property FROM DisplayTheme t JOIN Display_Theme_Detail d ON d.DT_Id = t.DT_Id WHERE t.DT_Id = " + dark));

            // Light is made the user's choice. GetDisplayTheme then answers the chosen id in Data
            // while still listing the details of other themes.
            Assert.Contains("\"IsSuccess\":true", Post("ThemeService.svc/SaveDisplayThemeUser", "{\"DTU_Id\":0,\"DT_Id\":" + light + ",\"User_Name\":\"meera\",\"GUID\":1}"));
            string themes = Post("ThemeService.svc/GetDisplayTheme", "{\"DT_Id\":0,\"GUID\":1,\"User_Name\":\"meera\"}");
            Assert.Contains("\"Data\":\"" + light + "\"", themes);
            Assert.Contains("\"Property\":\"bg:night\"", themes);
            // A user with no choice gets count 0. The user who chose gets the chosen theme's
            // details and count 1.
            Assert.Contains("\"TotalRecordCount\":0", Post("ThemeService.svc/GetDisplayThemeUser", "{\"DTU_Id\":0,\"User_Name\":\"nobody\"}"));
            string chosen = Post("ThemeService.svc/GetDisplayThemeUser", "{\"DTU_Id\":0,\"User_Name\":\"meera\"}");
            Assert.Contains("\"Property\":\"bg:light\"", chosen);
            Assert.Contains("\"TotalRecordCount\":1", chosen);

            // Deleting removes the theme's detail rows too. A second delete of the same id answers
            // IsSuccess false, and so does truncated JSON.
            Assert.Contains("\"IsSuccess\":true", Post("ThemeService.svc/DeleteDisplayTheme", "{\"DT_Id\":" + dark + ",\"GUID\":1}"));
            Assert.Equal("0", TestHost.Sql("SELECT COUNT(*) FROM Display_Theme_Detail WHERE DT_Id = " + dark));
            Assert.Contains("\"IsSuccess\":false", Post("ThemeService.svc/DeleteDisplayTheme", "{\"DT_Id\":" + dark + ",\"GUID\":1}"));
            Assert.Contains("\"IsSuccess\":false", Post("ThemeService.svc/SaveDisplayTheme", "{\"DT_Id\":0,\"Theme_Name\":"));
        }

        static string Command(int id, string command) =>
            "{\"Speech_id\":" + id + ",\"Module_id\":1,\"Menu_id\":10,\"Command\":\"" + command + "\",\"User_Name\":\"meera\",\"GUID\":1}";

        [Fact]
        public void Voice_commands_are_added_edited_fetched_and_deleted()
        {
            // Only modules granted to the user's role are listed. Stores is subscribed but not
            // granted, so it is absent.
            string modules = Post("SpeechRecognitionService.svc/GetModuleList", "{\"User_Name\":\"meera\",\"GUID\":1}");
            Assert.Contains("\"lstModule\":[{\"Module_Id\":1,\"Module_Name\":\"Purchase\"", modules);
            Assert.DoesNotContain("Stores", modules);

            string first = Id(Post("SpeechRecognitionService.svc/AddEditSpeechCommand", Command(0, "open orders")));
            string second = Id(Post("SpeechRecognitionService.svc/AddEditSpeechCommand", Command(0, "new order")));
            Assert.NotEqual(first, second);
            // Editing keeps the id. "Show Orders" differs from the edited text only in case and is
            // refused as already in use, so commands are compared without regard to case.
            Assert.Equal(first, Id(Post("SpeechRecognitionService.svc/AddEditSpeechCommand", Command(int.Parse(first), "show orders"))));
            Assert.Contains("already in use", Post("SpeechRecognitionService.svc/AddEditSpeechCommand", Command(0, "Show Orders")));
            Assert.Contains("\"TotalRecordCount\":2", Post("SpeechRecognitionService.svc/ViewSpeechCommandList", "{\"User_Name\":\"meera\",\"GUID\":1,\"Module_id\":1}"));

            // Fetching in a different case finds the command and answers its menu page in Data
            // with the slash escaped. The pre-edit text "open orders" no longer matches, so its
            // Data is empty.
            string fetched = Post("SpeechRecognitionService.svc/FetchSpeechCommand", "{\"User_Name\":\"meera\",\"GUID\":1,\"Command\":\"Show Orders\"}");
            Assert.Contains("\"Data\":\"pur\\/po.aspx\"", fetched);
            Assert.Contains("\"Speech_id\":" + first + "}", fetched);
            Assert.Contains("\"Data\":\"\"", Post("SpeechRecognitionService.svc/FetchSpeechCommand", "{\"User_Name\":\"meera\",\"GUID\":1,\"Command\":\"open orders\"}"));

            // The ids are sent comma-separated, and Data is the number deleted. Deleting an id
            // that is already gone answers 0 but still IsSuccess true.
            Assert.Contains("\"Data\":\"2\"", Post("SpeechRecognitionService.svc/DeleteSpeechCommand", "{\"User_Name\":\"meera\",\"GUID\":1,\"Speech_ids\":\"" + first + "," + second + "\"}"));
            Assert.Contains("\"Data\":\"0\",\"IsSuccess\":true", Post("SpeechRecognitionService.svc/DeleteSpeechCommand", "{\"User_Name\":\"meera\",\"GUID\":1,\"Speech_ids\":\"" + first + "\"}"));
        }

        [Fact]
        public void Patches_of_subscribed_modules_are_listed_by_page_and_applied()
        {
            Assert.Contains("01.00.00", TestHost.Get("UpdatePatch.svc/GetVersion"));
            // RoleId is sent as a string. Only module 1, subscribed and granted, is listed.
            string modules = Post("UpdatePatch.svc/GetSubscribedModuleList", "{\"GUID\":1,\"RoleId\":\"5\"}");
            Assert.Contains("\"Module_Id\":1,\"Module_Name\":\"Purchase\",\"Virtual_Directory\":\"pur\"", modules);
            Assert.DoesNotContain("Stores", modules);

            // Module_Id 0 with an empty search covers every active subscribed module. That gives
            // patches 1, 2 and 3, for a total of 3. Patches 4 and 5 belong to modules that are not
            // subscribed or inactive. The first page of 2 holds patch 3 but not patch 1, so the
            // latest release comes first.
            string page = Post("UpdatePatch.svc/GetPatchReleaseDetails", "{\"GUID\":1,\"Module_Id\":0,\"Search_Criteria\":\"\",\"PageIndex\":0,\"PageSize\":2}");
            Assert.Contains("\"TotalRecordCount\":3", page);
            Assert.Contains("\"Patch_Name\":\"Stock\"", page);
            Assert.DoesNotContain("Tax fix", page);
            Assert.DoesNotContain("Payroll", page);
            Assert.DoesNotContain("Hostel", page);
            // "GST" appears only in patch 1's description, so the search also covers descriptions.
            Assert.Contains("\"Patch_Name\":\"Tax fix\"", Post("UpdatePatch.svc/GetPatchReleaseDetails", "{\"GUID\":1,\"Module_Id\":1,\"Search_Criteria\":\"GST\",\"PageIndex\":0,\"PageSize\":10}"));

            // After patch 1 is applied with status 2, its listing shows that status. An unknown
            // release id answers ClientMessage "Fail".
            Assert.Contains("\"IsSuccess\":true", Post("UpdatePatch.svc/SavePatchApplication", "{\"PatchRelease_Id\":1,\"Application_By\":\"meera\",\"Status\":2,\"Remark\":\"done\"}"));
            Assert.Contains("\"Status\":2", Post("UpdatePatch.svc/GetPatchReleaseDetails", "{\"GUID\":1,\"Module_Id\":1,\"Search_Criteria\":\"Tax\",\"PageIndex\":0,\"PageSize\":10}"));
            Assert.Contains("\"ClientMessage\":\"Fail\"", Post("UpdatePatch.svc/SavePatchApplication", "{\"PatchRelease_Id\":99,\"Application_By\":\"meera\",\"Status\":2}"));
        }
    }
}
