/*
 * Calls the ASMX document service by SOAP 1.1 through TestHost.Soap and checks the raw XML text it
 * answers. Items wraps positional string values in a DocParam element of string children, and each
 * value's meaning comes only from its position, so the order of arguments matters. The tests save,
 * read and remove a document record, save and list a sales document log row, open and close a user
 * log, and check that too few items are refused.
 */
using System.Text.RegularExpressions;
using Xunit;

namespace ZaltaZa.Tests
{
    public class DocumentManagementService1Tests
    {
        /// <summary>
        /// Values are not XML-escaped, so they must not contain '&lt;' or '&amp;'. For example,
        /// Items("0", "3") gives
        /// &lt;DocParam&gt;&lt;string&gt;0&lt;/string&gt;&lt;string&gt;3&lt;/string&gt;&lt;/DocParam&gt;.
        /// </summary>
        static string Items(params string[] items) => "<DocParam>" + string.Concat(System.Array.ConvertAll(items, i => "<string>" + i + "</string>")) + "</DocParam>";

        [Fact]
        public void A_saved_document_is_read_back_and_removed()
        {
            // Seeds type 3 for GUID 9 with a default folder, which GetDocumentPath later answers
            // as Default_Location.
            TestHost.Sql("DELETE FROM DocumentType WHERE GUID = 9; INSERT INTO DocumentType VALUES (3, 9, 'Invoice', '/tmp/docs/');");
            string saved = TestHost.Soap("DocumentManagementService1.asmx", "SaveDocument", Items("0", "3", "501", "/tmp/docs/a.pdf", "first") + "<GUID>9</GUID>");
            // The new id is taken from SaveDocumentResult, and "0" would mean no row was made. The
            // details lookup below goes by type name rather than type id.
            string id = Regex.Match(saved, @"<SaveDocumentResult>(\d+)<").Groups[1].Value;
            Assert.NotEqual("0", id);
            string details = TestHost.Soap("DocumentManagementService1.asmx", "GetDocumentDetails", "<strDocType>Invoice</strDocType><intDocRef>501</intDocRef><GUID>9</GUID>");
            Assert.Contains("<Doc_Id>" + id + "</Doc_Id>", details);
            Assert.Contains("<Location>/tmp/docs/a.pdf</Location>", details);
            Assert.Contains("<Default_Location>/tmp/docs/</Default_Location>", TestHost.Soap("DocumentManagementService1.asmx", "GetDocumentPath", "<intDocTypeId>3</intDocTypeId><GUID>9</GUID>"));

            // RemoveDocument answers 1. A lookup of the same type and reference afterwards finds
            // no Doc_Id.
            Assert.Contains(">1<", TestHost.Soap("DocumentManagementService1.asmx", "RemoveDocument", "<intDocId>" + id + "</intDocId><GUID>9</GUID>"));
            Assert.DoesNotContain("<Doc_Id>", TestHost.Soap("DocumentManagementService1.asmx", "GetPurchaseDocumentDetails", "<intDocTypeId>3</intDocTypeId><intDocRef>501</intDocRef><GUID>9</GUID>"));
        }

        [Fact]
        public void Sales_document_log_rows_are_saved_and_listed()
        {
            // SaveSalesDocumentInsertUpdate reads eleven positional items, in this order.
            string saved = TestHost.Soap("DocumentManagementService1.asmx", "SaveSalesDocumentInsertUpdate",
                Items("0", "4", "88", "signed", "po.pdf", "88_4_po.pdf", "2026-05-01", "asha", "1", "Order", "Acme") + "<GUID>9</GUID>");
            // The pattern matches the first element whose name ends in "Result", which holds the
            // new Sr_No.
            string srNo = Regex.Match(saved, @"Result>(\d+)<").Groups[1].Value;
            string listed = TestHost.Soap("DocumentManagementService1.asmx", "GetSalesDocumentDetails1", "<intEntityType>4</intEntityType><intEntityId>88</intEntityId><strDocType>Order</strDocType><GUID>9</GUID>");
            Assert.Contains("<Sr_No>" + srNo + "</Sr_No>", listed);
            Assert.Contains("<Uploaded_File_Name>88_4_po.pdf</Uploaded_File_Name>", listed);
        }

        [Fact]
        public void User_logs_are_opened_and_closed()
        {
            // The table is emptied so the count on the last line reflects only this test.
            TestHost.Sql("DELETE FROM UserLogs;");
            // Login takes four items and logout three. Afterwards exactly one row for the user
            // carries a Logout_Time.
            Assert.Contains(">1<", TestHost.Soap("DocumentManagementService1.asmx", "UserLogsInsert", Items("asha", "Acme", "Stores", "2.1")));
            Assert.Contains(">1<", TestHost.Soap("DocumentManagementService1.asmx", "UserLogsLogout", Items("asha", "Acme", "Stores")));
            Assert.Equal("1", TestHost.Sql("SELECT COUNT(*) FROM UserLogs WHERE User_Name = 'asha' AND Logout_Time IS NOT NULL;"));
        }

        [Fact]
        public void Too_few_items_are_refused()
        {
            // Only two items are sent where SaveDocument reads more. The answer carries the name
            // of the out-of-range exception instead of a saved id.
            Assert.Contains("ArgumentOutOfRange", TestHost.Soap("DocumentManagementService1.asmx", "SaveDocument", Items("0", "3") + "<GUID>9</GUID>"));
        }
    }
}
