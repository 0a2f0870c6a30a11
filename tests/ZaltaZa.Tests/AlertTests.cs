/*
 * Posts JSON to SendEmail and SendSMS of SupplierPortalService.svc. For a successful send, the
 * test reads back the message written as a file under .run/records, in the mail or sms folder.
 * Each success test counts the folder's files before the call. Newest then checks that exactly one
 * file was added and returns the last file in name order. The failure tests check only the JSON
 * answer.
 */
using System;
using System.IO;
using System.Text;
using System.Linq;
using Xunit;

namespace ZaltaZa.Tests
{
    /// <summary>E-mail and SMS alerts, read back from what the SMTP and SMS gateway stand-ins recorded.</summary>
    public class AlertTests
    {
        /// <summary>
        /// This relies on file names sorting in the order the files were written. The count check
        /// fails if the call wrote no file, wrote more than one, or another test wrote to the same
        /// folder meanwhile.
        /// </summary>
        static string Newest(string folder, int before)
        {
            string[] files = Directory.GetFiles(Path.Combine(TestHost.Root, ".run", "records", folder)).OrderBy(f => f).ToArray();
            Assert.Equal(before + 1, files.Length);
            return File.ReadAllText(files.Last());
        }

        static int Count(string folder) => Directory.GetFiles(Path.Combine(TestHost.Root, ".run", "records", folder)).Length;

        [Fact]
        public void SendEmail_fills_the_placeholders_and_mails_the_address()
        {
            int before = Count("mail");
            string answer = TestHost.PostJson("SupplierPortalService.svc/SendEmail",
                "{\"objAlertSMSEmail\":{\"ToEmail\":\"vendor@example.test\",\"Name\":\"Vendor One\",\"OTP\":\"4321\",\"UserNameOrPassword\":\"v1\",\"EmailBody\":\"Dear #SubscriberName, OTP #OTP_NO for #UserNameOrPassword\"}}");
            Assert.Contains("\"IsSuccess\":true", answer);
            string mail = Newest("mail", before);
            Assert.Contains("X-Envelope-To: <vendor@example.test>", mail);
            // The body starts after the first blank line (CRLF CRLF), which ends the headers.
            string body = mail.Substring(mail.IndexOf("\r\n\r\n") + 4).Trim();
            // If the body is sent base64-encoded, its line breaks are removed and it is decoded as
            // UTF-8 before comparing.
            if (mail.Contains("Content-Transfer-Encoding: base64")) body = Encoding.UTF8.GetString(Convert.FromBase64String(body.Replace("\r\n", "")));
            // #SubscriberName is filled from Name, #OTP_NO from OTP and #UserNameOrPassword from
            // UserNameOrPassword.
            Assert.Equal("Dear Vendor One, OTP 4321 for v1", body);
        }

        [Fact]
        public void SendEmail_without_an_address_fails_with_a_message()
        {
            string answer = TestHost.PostJson("SupplierPortalService.svc/SendEmail", "{\"objAlertSMSEmail\":{\"ToEmail\":\"\",\"EmailBody\":\"x\",\"OTP\":\"1\",\"Name\":\"n\",\"UserNameOrPassword\":\"u\"}}");
            Assert.Contains("\"IsSuccess\":false", answer);
            // The failure must carry some message, not a null ClientMessage.
            Assert.DoesNotContain("\"ClientMessage\":null", answer);
        }

        [Fact]
        public void SendSMS_posts_the_filled_text_to_the_number()
        {
            int before = Count("sms");
            string answer = TestHost.PostJson("SupplierPortalService.svc/SendSMS",
                "{\"objAlertSMSEmail\":{\"MobileNo\":\"9800000001\",\"OTP\":\"7788\",\"UserNameOrPassword\":\"v1\",\"SMSBody\":\"OTP #OTP_NO for #UserNameOrPassword\"}}");
            Assert.Contains("\"IsSuccess\":true", answer);
            string sms = Newest("sms", before);
            Assert.Contains("To: 9800000001", sms);
            Assert.Contains("Message: OTP 7788 for v1", sms);
        }

        [Fact]
        public void SendSMS_without_a_number_is_refused_by_the_gateway()
        {
            string answer = TestHost.PostJson("SupplierPortalService.svc/SendSMS", "{\"objAlertSMSEmail\":{\"MobileNo\":\"\",\"OTP\":\"1\",\"UserNameOrPassword\":\"u\",\"SMSBody\":\"OTP #OTP_NO\"}}");
            // An empty number gives the 'SMS Service is down' message instead of a success.
            Assert.Contains("\"ClientMessage\":\"SMS Service is down\"", answer);
        }
    }
}
