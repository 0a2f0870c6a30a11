/*
 * Drives the document upload handler and the document service over HTTP against the running host.
 * Document type 6 for GUID 21 points at a documents folder under the run folder. xUnit builds a
 * new instance for each test, so the constructor runs before every test: it empties that folder,
 * clears the type's log rows and reseeds the type. Upload hand-builds a multipart form and posts
 * it, and Service issues plain GETs. The assertions show that a stored name is the reference, then
 * the type, then the uploaded name, joined by underscores: DocRefID 300, DocTypeID 6 and plan.txt
 * give 300_6_plan.txt.
 */
using System.IO;
using System.Net;
using System.Text;
using Xunit;

namespace ZaltaZa.Tests
{
    /// <summary>Document files: FileUploadHandler.ashx and DocumentManagementService.svc.</summary>
    public class DocumentFileTests
    {
        /// <summary>
        /// The trailing slash lets Folder + "300_6_plan.txt" name a file inside the folder. The
        /// same string is stored as the type's folder, so the service and the tests address the
        /// same place.
        /// </summary>
        static readonly string Folder = Path.Combine(TestHost.Root, ".run", "documents") + "/";

        public DocumentFileTests()
        {
            // Deleting recursively and then recreating gives every test an empty folder. Without
            // it, a file left by an earlier test would make the next upload of that name answer as
            // a duplicate.
            if (Directory.Exists(Folder)) Directory.Delete(Folder, true);
            Directory.CreateDirectory(Folder);
            // Both deletes run before the insert so the seed can be repeated. Clearing
            // Document_Log removes earlier rows that listings and Sr_No lookups would otherwise
            // find. The insert has no column list, so its values must follow the table's column
            // order.
            TestHost.Sql("DELETE FROM DocumentType WHERE GUID = 21; DELETE FROM Document_Log WHERE GUID = 21;"
                + "INSERT INTO DocumentType VALUES (6, 21, 'Drawing', '" + Folder + "');");
        }

        /// <summary>
        /// Each field is written as name=value and split on '=', so field values must not contain
        /// '='. The answer is the handler's response body, such as "Success".
        /// </summary>
        static string Upload(string name, string content)
        {
            const string boundary = "----zaltaza";
            var body = new StringBuilder();
            foreach (var field in new[] { "DocTypeID=6", "DocRefID=300", "username=asha", "compname=Acme", "GUID=21", "strRemark=rev A" })
                body.Append("--" + boundary + "\r\nContent-Disposition: form-data; name=\"" + field.Split('=')[0] + "\"\r\n\r\n" + field.Split('=')[1] + "\r\n");
            // The file part goes last, and the closing delimiter is the boundary followed by "--".
            // The content is sent as plain text, so reading a stored file back gives exactly the
            // content string.
            body.Append("--" + boundary + "\r\nContent-Disposition: form-data; name=\"file\"; filename=\"" + name + "\"\r\nContent-Type: application/octet-stream\r\n\r\n" + content + "\r\n--" + boundary + "--\r\n");
            return TestHost.Send("POST", "FileUploadHandler.ashx", "multipart/form-data; boundary=" + boundary, body.ToString(), out _);
        }

        /// <summary>
        /// Callers build the query themselves and nothing is URL-encoded, so the names they use
        /// need no encoding.
        /// </summary>
        static string Service(string query) => TestHost.Get("DocumentManagementService.svc/" + query);

        [Fact]
        public void Uploaded_files_are_listed_downloaded_previewed_and_deleted()
        {
            // Both files share reference 300 and type 6, so a single listing must return both.
            Assert.Equal("Success", Upload("plan.txt", "first plan"));
            Assert.Equal("Success", Upload("site.txt", "site map"));
            string listed = Service("getDocuments?EntityTypeId=6&EntityId=300&GUID=21");
            Assert.Contains("\"Uploaded_File_Name\":\"300_6_plan.txt\"", listed);
            Assert.Contains("\"Uploaded_File_Name\":\"300_6_site.txt\"", listed);

            Assert.Contains("\"IsFileExist\":true", Service("FileExist?FileName=300_6_plan.txt&EntityTypeId=6&GUID=21"));
            Assert.Contains("\"IsFileExist\":false", Service("FileExist?FileName=300_6_none.txt&EntityTypeId=6&GUID=21"));

            // The overload with the out response is used so the headers can be read. The body is
            // the raw file content.
            string download = TestHost.Send("GET", "DocumentManagementService.svc/DownloadDocument?FileName=300_6_plan.txt&EntityTypeId=6&GUID=21", null, null, out HttpWebResponse response);
            Assert.Equal("first plan", download);
            Assert.Equal("attachment; filename=300_6_plan.txt", response.Headers["Content-Disposition"]);

            // The preview URL is relative to the site, and the JSON writer escapes "/" as "\/".
            // Fetching Temp/300_6_site.txt on the next line proves the copy can be served.
            Assert.Contains("\"FilePreviewUrl\":\"Temp\\/300_6_site.txt\"", Service("GetFilePreview?FileName=300_6_site.txt&EntityTypeId=6&GUID=21"));
            Assert.Equal("site map", TestHost.Get("Temp/300_6_site.txt"));

            // Here the Sr_No of site.txt is paired with the file name plan.txt. The file still
            // existing afterwards shows that a delete needs the row and the name to match.
            string siteNo = TestHost.Sql("SELECT Sr_No FROM Document_Log WHERE Uploaded_File_Name = '300_6_site.txt' AND GUID = 21;");
            Service("DeleteDocument?FileName=300_6_plan.txt&EntityTypeId=6&SrNo=" + siteNo + "&UserName=asha&GUID=21");
            Assert.True(File.Exists(Folder + "300_6_plan.txt"));
            string srNo = TestHost.Sql("SELECT Sr_No FROM Document_Log WHERE Uploaded_File_Name = '300_6_plan.txt' AND GUID = 21;");
            // With the matching Sr_No the delete succeeds. The file is removed from disk and
            // disappears from the listing.
            Assert.Contains("\"IsSuccess\":true", Service("DeleteDocument?FileName=300_6_plan.txt&EntityTypeId=6&SrNo=" + srNo + "&UserName=asha&GUID=21"));
            Assert.False(File.Exists(Folder + "300_6_plan.txt"));
            Assert.DoesNotContain("300_6_plan.txt", Service("getDocuments?EntityTypeId=6&EntityId=300&GUID=21"));
        }

        [Fact]
        public void The_same_upload_twice_is_refused()
        {
            Assert.Equal("Success", Upload("plan.txt", "one"));
            // The second upload under the same name is refused, and the stored file keeps the
            // first content, so nothing is overwritten.
            Assert.Equal("File Alredy Exist!", Upload("plan.txt", "two"));
            Assert.Equal("one", File.ReadAllText(Folder + "300_6_plan.txt"));
        }

        [Fact]
        public void A_path_outside_the_folder_is_refused()
        {
            // A real file sits one level above the documents folder, so ../outside.txt would
            // resolve to something. The refusal therefore comes from the name check, not from the
            // file being absent.
            File.WriteAllText(Path.Combine(TestHost.Root, ".run", "outside.txt"), "secret");
            Assert.Contains("Invalid file name.", Service("FileExist?FileName=../outside.txt&EntityTypeId=6&GUID=21"));
            Assert.Contains("Invalid file name.", Service("GetFilePreview?FileName=../outside.txt&EntityTypeId=6&GUID=21"));
            // A download of that name answers 404, the same status a missing file gets.
            TestHost.Send("GET", "DocumentManagementService.svc/DownloadDocument?FileName=../outside.txt&EntityTypeId=6&GUID=21", null, null, out HttpWebResponse response);
            Assert.Equal(HttpStatusCode.NotFound, response.StatusCode);
        }

        [Fact]
        public void A_missing_file_answers_404_with_the_fault()
        {
            // Send returns the body even when the status is an error. That lets the JSON fault
            // with its ErrorMessage be checked alongside the 404.
            string body = TestHost.Send("GET", "DocumentManagementService.svc/DownloadDocument?FileName=300_6_none.txt&EntityTypeId=6&GUID=21", null, null, out HttpWebResponse response);
            Assert.Equal(HttpStatusCode.NotFound, response.StatusCode);
            Assert.Contains("\"ErrorMessage\":\"File Not Found\"", body);
        }
    }
}
