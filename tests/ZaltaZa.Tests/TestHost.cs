/*
 * Provides the helpers every test class shares. Root finds the solution folder, and Sql runs
 * statements on the SQLite store through a sqlite3 process. Get, PostForm, PostJson and Soap all
 * funnel into one Send, which writes the body and answers the response text even for error
 * statuses. The assembly attribute turns off parallel runs because every test uses one running
 * host and one database file, and the constructors delete rows that other tests would be reading.
 */
using System;
using System.Diagnostics;
using System.IO;
using System.Net;
using System.Text;
using Xunit;

[assembly: CollectionBehavior(DisableTestParallelization = true)]

namespace ZaltaZa.Tests
{
    /// <summary>
    /// The program started by scripts/start.sh: its address, and its SQL Server stand-in's SQLite
    /// file, read and written with the sqlite3 command line.
    /// </summary>
    public static class TestHost
    {
        /// <summary>
        /// Every path is appended to this, so callers pass paths without a leading slash.
        /// </summary>
        public const string BaseUrl = "http://127.0.0.1:18080/";

        public static string Root
        {
            get
            {
                // Walks up from the test binaries' folder until a folder holds ZaltaZa.sln.
                // TrimEnd('/') matters because BaseDirectory ends with a separator, and
                // GetDirectoryName of "a/b/" gives back "a/b" instead of moving up a level.
                string dir = AppDomain.CurrentDomain.BaseDirectory;
                while (!File.Exists(Path.Combine(dir, "ZaltaZa.sln"))) dir = Path.GetDirectoryName(dir.TrimEnd('/'));
                return dir;
            }
        }

        /// <summary>Runs SQL on the stand-in's store; answers the rows as lines of |-separated values.</summary>
        public static string Sql(string sql)
        {
            // The SQL is piped through standard input, so quotes in it need no shell escaping.
            // ".timeout 5000" makes sqlite3 wait up to 5 seconds on a locked file, since the
            // running host may hold it.
            var info = new ProcessStartInfo("sqlite3", "-batch -cmd \".timeout 5000\" \"" + Path.Combine(Root, ".run", "data.db") + "\"")
            {
                UseShellExecute = false, RedirectStandardInput = true, RedirectStandardOutput = true, RedirectStandardError = true
            };
            using (Process p = Process.Start(info))
            {
                p.StandardInput.Write(sql);
                // Closing standard input ends sqlite3's input, so it runs what it was given and
                // exits.
                p.StandardInput.Close();
                string output = p.StandardOutput.ReadToEnd();
                string error = p.StandardError.ReadToEnd();
                p.WaitForExit();
                // A nonzero exit throws with sqlite3's error text, so a bad seed fails the test at
                // once.
                if (p.ExitCode != 0) throw new InvalidOperationException(error);
                // Trim drops the final newline. For example, two rows come back as
                // "1|51|100|350.5\n2|50|2|60".
                return output.Trim();
            }
        }

        public static string Get(string path) => Send("GET", path, null, null, out _);

        public static string PostForm(string path, string form) => Send("POST", path, "application/x-www-form-urlencoded", form, out _);

        public static string PostJson(string path, string json) => Send("POST", path, "application/json; charset=utf-8", json, out _);

        /// <summary>Calls an ASMX web method by SOAP 1.1; body is the method's parameters as XML.</summary>
        public static string Soap(string path, string method, string body)
        {
            var request = (HttpWebRequest)WebRequest.Create(BaseUrl + path);
            // ASMX dispatches a SOAP 1.1 call on this header, which is the service namespace
            // followed by the method name.
            request.Headers.Add("SOAPAction", "\"http://tempuri.org/" + method + "\"");
            return Send(request, "POST", "text/xml; charset=utf-8",
                "<?xml version=\"1.0\" encoding=\"utf-8\"?><soap:Envelope xmlns:soap=\"http://schemas.xmlsoap.org/soap/envelope/\"><soap:Body>"
                + "<" + method + " xmlns=\"http://tempuri.org/\">" + body + "</" + method + "></soap:Body></soap:Envelope>", out _);
        }

        public static string Send(string method, string path, string contentType, string body, out HttpWebResponse response)
            => Send((HttpWebRequest)WebRequest.Create(BaseUrl + path), method, contentType, body, out response);

        /// <summary>Sends a request and answers the body, whatever the status.</summary>
        static string Send(HttpWebRequest request, string method, string contentType, string body, out HttpWebResponse response)
        {
            request.Method = method;
            // The timeout is 120 seconds, in milliseconds.
            request.Timeout = 120000;
            // With a null body no content type is set and no request stream is opened, which is
            // how the GETs are sent.
            if (body != null)
            {
                byte[] bytes = Encoding.UTF8.GetBytes(body);
                request.ContentType = contentType;
                using (Stream s = request.GetRequestStream()) s.Write(bytes, 0, bytes.Length);
            }
            try
            {
                // GetResponse throws a WebException for error statuses such as 404. The catch
                // takes that response, so callers can see its status and body. Exceptions without
                // a response, such as a refused connection, still propagate.
                response = (HttpWebResponse)request.GetResponse();
            }
            catch (WebException ex) when (ex.Response != null)
            {
                response = (HttpWebResponse)ex.Response;
            }
            using (var reader = new StreamReader(response.GetResponseStream()))
                return reader.ReadToEnd();
        }
    }
}
