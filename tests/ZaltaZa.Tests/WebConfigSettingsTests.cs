/*
 * Checks that the CORS headers and the tracking log follow two Web.config settings. With the
 * default settings it expects no Allow-Origin header and no log file after a failed login.
 * WithSettings then rewrites those two settings, restarts the host, runs the checks and restores
 * the original file.
 */
using System;
using System.IO;
using System.Net;
using Xunit;

namespace ZaltaZa.Tests
{
    /// <summary>
    /// App settings read on each request: CORS headers (Global.Application_BeginRequest) and the
    /// tracking log (Logger). The test edits Web.config and starts the program again (on Mono a
    /// reload of a changed Web.config can crash the host), then puts it back the same way.
    /// </summary>
    public class WebConfigSettingsTests
    {
        static string WebConfig => Path.Combine(TestHost.Root, "002_ZaltaZa", "src", "Web.config");

        static void WithSettings(string cors, string track, Action check)
        {
            string original = File.ReadAllText(WebConfig);
            try
            {
                // Each Replace only matches the exact default line (empty origin, tracking false).
                // A line with any other text is left unchanged and the checks run against the old
                // value.
                File.WriteAllText(WebConfig, original
                    .Replace("<add key=\"AccessControlAllowOriginUrl\" value=\"\" />", "<add key=\"AccessControlAllowOriginUrl\" value=\"" + cors + "\" />")
                    .Replace("<add key=\"IsTrackActive\" value=\"false\" />", "<add key=\"IsTrackActive\" value=\"" + track + "\" />"));
                Restart();
                check();
            }
            finally
            {
                // Runs even when the check throws, so later tests start from the original config
                // and a restarted host.
                File.WriteAllText(WebConfig, original);
                Restart();
            }
        }

        static void Restart()
        {
            // The path is quoted so a root containing spaces still reaches bash as one argument.
            // WaitForExit blocks until start.sh finishes before any request is sent.
            using (var p = System.Diagnostics.Process.Start(new System.Diagnostics.ProcessStartInfo("bash", "\"" + Path.Combine(TestHost.Root, "scripts", "start.sh") + "\"") { UseShellExecute = false }))
                p.WaitForExit();
        }

        static HttpWebResponse Call(string method)
        {
            TestHost.Send(method, "BudgetServices.svc/getVersion", null, null, out HttpWebResponse response);
            return response;
        }

        [Fact]
        public void Cors_headers_and_the_tracking_log_follow_their_settings()
        {
            // Deleting the file first keeps a log left by an earlier run from satisfying the later
            // assertions.
            string log = Path.Combine(TestHost.Root, "002_ZaltaZa", "src", "AppLog", DateTime.Now.ToString("yyyy-MM-dd") + " LogMarketingAppService.log");
            if (File.Exists(log)) File.Delete(log);
            Assert.Null(Call("GET").Headers["Access-Control-Allow-Origin"]);
            // A login with unknown credentials is expected to produce a log entry when tracking is
            // on.
            TestHost.Get("AdminConfigServices.svc/Login?UserName=nobody&Password=x&OrgCode=none&BrowserFingerPrintKey=fp");
            Assert.False(File.Exists(log));

            WithSettings("http://client.test", "true", () =>
            {
                HttpWebResponse preflight = Call("OPTIONS");
                Assert.Equal("http://client.test", preflight.Headers["Access-Control-Allow-Origin"]);
                Assert.Equal("POST,GET,OPTIONS", preflight.Headers["Access-Control-Allow-Methods"]);
                Assert.Equal("0", preflight.Headers["Content-Length"]);
                HttpWebResponse get = Call("GET");
                Assert.Equal("http://client.test", get.Headers["Access-Control-Allow-Origin"]);
                // Only the OPTIONS preflight carries the allowed methods; a plain GET gets the
                // origin alone.
                Assert.Null(get.Headers["Access-Control-Allow-Methods"]);

                TestHost.Get("AdminConfigServices.svc/Login?UserName=nobody&Password=x&OrgCode=none&BrowserFingerPrintKey=fp");
                string[] lines = File.ReadAllLines(log);
                Assert.StartsWith(DateTime.Now.ToString("yyyy-MM-dd"), lines[0]);
                Assert.Contains("Login - Message - Not authorised user!", string.Join("\n", lines));
            });
        }
    }
}
