/*
 * Writes error records through the ASMX error-log service and reads them back by filter. Error
 * builds the objErrorDetails element with a fixed product, version, timestamp and host, so only
 * the description and the module vary. WriteErrorLog answers true. WriteErrorLogging answers the
 * new ErrorMessageID, which the test then looks up directly in the ErrorMessage table.
 */
using System.Text.RegularExpressions;
using Xunit;

namespace ZaltaZa.Tests
{
    public class ErrorLogServiceTests
    {
        static string Error(string description, string module) =>
            "<objErrorDetails><ErrorMessageID>0</ErrorMessageID><ErrorMessageDescription>" + description + "</ErrorMessageDescription>"
            + "<ProductName>ZaltaZa</ProductName><ProductVersion>1</ProductVersion><ModuleName>" + module + "</ModuleName><ModuleVersion>2.1</ModuleVersion>"
            + "<ErrorMessageDate>2026-03-04T10:00:00</ErrorMessageDate><ErrorHostAddress>host</ErrorHostAddress></objErrorDetails>";

        [Fact]
        public void Logged_errors_come_back_by_their_filters()
        {
            Assert.Contains(">true<", TestHost.Soap("ErrorLogService.asmx", "WriteErrorLog", Error("disk full", "Stores")));
            string answer = TestHost.Soap("ErrorLogService.asmx", "WriteErrorLogging", Error("timeout on save", "Stores"));
            string id = Regex.Match(answer, @"<WriteErrorLoggingResult>(\d+)<").Groups[1].Value;
            Assert.Equal("timeout on save", TestHost.Sql("SELECT ErrorMessageDescription FROM ErrorMessage WHERE ErrorMessageID = " + id));

            // From and to are both midnight of the records' day, yet the ten o'clock record is
            // found, so the range covers the whole of the to-day. The message filter "timeout"
            // matches only the second record, so "disk full" must be absent.
            string found = TestHost.Soap("ErrorLogService.asmx", "GetErrorLogDetails",
                "<moduleName>Stores</moduleName><ErrorMessageID>0</ErrorMessageID><fromdate>2026-03-04T00:00:00</fromdate><todate>2026-03-04T00:00:00</todate><moduleVersion>2.1</moduleVersion><ErrorMessage>timeout</ErrorMessage>");
            Assert.Contains("<ErrorMessageID>" + id + "</ErrorMessageID>", found);
            Assert.DoesNotContain("disk full", found);
            // With empty version and message filters, a range starting the next day excludes both
            // records, so no ErrorMessageID comes back.
            string otherDay = TestHost.Soap("ErrorLogService.asmx", "GetErrorLogDetails",
                "<moduleName>Stores</moduleName><ErrorMessageID>0</ErrorMessageID><fromdate>2026-03-05T00:00:00</fromdate><todate>2026-03-06T00:00:00</todate><moduleVersion></moduleVersion><ErrorMessage></ErrorMessage>");
            Assert.DoesNotContain("<ErrorMessageID>", otherDay);
        }
    }
}
