// Stand-ins for three outside services the program calls, which can't be had here:
// - the licence service (SOAP, CheckKey and CheckPullMenuStatus): it ALWAYS REFUSES;
// - an SMTP server: accepts every message and writes it to <records>/mail/<n>.eml;
// - the SMS gateway (SendSMS.aspx?ToNo=..&Message=..): writes each message to <records>/sms/<n>.txt
//   and answers "1;<id>", or "0;<reason>" for a message it can't send (no number, no text).
// Usage: Services <licence http port> <sms http port> <smtp port> <records folder>
using System.Net;
using System.Net.Sockets;
using System.Text;
using System.Web;

namespace ServicesStandIn
{
    static class Program
    {
        static string records;
        static int counter;

        static void Main(string[] args)
        {
            Console.WriteLine("Stand-ins for the licence service (always refuses), an SMTP server and the SMS gateway.");
            records = args[3];
            Directory.CreateDirectory(Path.Combine(records, "mail"));
            Directory.CreateDirectory(Path.Combine(records, "sms"));
            Serve(int.Parse(args[0]), Licence);
            Serve(int.Parse(args[1]), Sms);
            var smtp = new TcpListener(IPAddress.Loopback, int.Parse(args[2]));
            smtp.Start();
            Console.WriteLine("licence http://127.0.0.1:" + args[0] + "/, SMS http://127.0.0.1:" + args[1] + "/, SMTP 127.0.0.1:" + args[2] + ", records in " + records);
            while (true)
            {
                TcpClient client = smtp.AcceptTcpClient();
                new Thread(() => Smtp(client)) { IsBackground = true }.Start();
            }
        }

        static string NextName(string folder, string extension) =>
            Path.Combine(records, folder, Interlocked.Increment(ref counter).ToString("D4") + "-" + DateTime.Now.Ticks + extension);

        static void Serve(int port, Func<HttpListenerRequest, string, string> answer)
        {
            var listener = new HttpListener();
            listener.Prefixes.Add("http://127.0.0.1:" + port + "/");
            listener.Start();
            new Thread(() =>
            {
                while (true)
                {
                    HttpListenerContext context = listener.GetContext();
                    string body = new StreamReader(context.Request.InputStream).ReadToEnd();
                    string text = answer(context.Request, body);
                    byte[] bytes = Encoding.UTF8.GetBytes(text);
                    context.Response.ContentType = text.StartsWith("<") ? "text/xml; charset=utf-8" : "text/plain; charset=utf-8";
                    context.Response.KeepAlive = false;
                    context.Response.ContentLength64 = bytes.Length;
                    context.Response.OutputStream.Write(bytes, 0, bytes.Length);
                    context.Response.Close();
                }
            }) { IsBackground = true }.Start();
        }

        /// <summary>Answers a licence check: never valid.</summary>
        static string Licence(HttpListenerRequest request, string body)
        {
            string action = (request.Headers["SOAPAction"] ?? "").Trim('"');
            if (action.Length == 0) return "Licence service stand-in";
            string method = action.Substring(action.LastIndexOf('/') + 1);
            string result = method == "CheckKey"
                ? "{\"valid\":false,\"message\":\"This licence service is a stand-in: it refuses every key.\"}"
                : "false";
            return "<?xml version=\"1.0\" encoding=\"utf-8\"?><soap:Envelope xmlns:soap=\"http://schemas.xmlsoap.org/soap/envelope/\"><soap:Body>"
                + "<" + method + "Response xmlns=\"http://tempuri.org/\"><" + method + "Result>" + System.Security.SecurityElement.Escape(result)
                + "</" + method + "Result></" + method + "Response></soap:Body></soap:Envelope>";
        }

        static string Sms(HttpListenerRequest request, string body)
        {
            var query = HttpUtility.ParseQueryString(request.Url.Query);
            string to = query["ToNo"], message = query["Message"];
            if (string.IsNullOrWhiteSpace(to)) return "0;No mobile number";
            if (string.IsNullOrEmpty(message)) return "0;No message";
            string file = NextName("sms", ".txt");
            File.WriteAllText(file, "To: " + to + "\nMessage: " + message + "\n");
            return "1;" + Path.GetFileNameWithoutExtension(file);
        }

        static void Smtp(TcpClient client)
        {
            using (client)
            using (NetworkStream stream = client.GetStream())
            using (var reader = new StreamReader(stream, Encoding.ASCII))
            using (var writer = new StreamWriter(stream, Encoding.ASCII) { NewLine = "\r\n", AutoFlush = true })
            {
                writer.WriteLine("220 localhost SMTP stand-in");
                var envelope = new StringBuilder();
                string line;
                while ((line = reader.ReadLine()) != null)
                {
                    string command = line.ToUpperInvariant();
                    if (command.StartsWith("EHLO")) { writer.WriteLine("250-localhost"); writer.WriteLine("250-AUTH LOGIN PLAIN"); writer.WriteLine("250 OK"); }
                    else if (command.StartsWith("HELO")) writer.WriteLine("250 localhost");
                    else if (command == "AUTH LOGIN") { writer.WriteLine("334 VXNlcm5hbWU6"); reader.ReadLine(); writer.WriteLine("334 UGFzc3dvcmQ6"); reader.ReadLine(); writer.WriteLine("235 Authenticated"); }
                    else if (command.StartsWith("AUTH")) writer.WriteLine("235 Authenticated");
                    else if (command.StartsWith("MAIL FROM:")) { envelope.Clear(); envelope.Append("X-Envelope-From: " + line.Substring(10).Trim() + "\r\n"); writer.WriteLine("250 OK"); }
                    else if (command.StartsWith("RCPT TO:")) { envelope.Append("X-Envelope-To: " + line.Substring(8).Trim() + "\r\n"); writer.WriteLine("250 OK"); }
                    else if (command == "DATA")
                    {
                        writer.WriteLine("354 End data with <CR><LF>.<CR><LF>");
                        var data = new StringBuilder(envelope.ToString());
                        while ((line = reader.ReadLine()) != null && line != ".") data.Append(line.StartsWith("..") ? line.Substring(1) : line).Append("\r\n");
                        File.WriteAllText(NextName("mail", ".eml"), data.ToString());
                        writer.WriteLine("250 OK queued");
                    }
                    else if (command == "QUIT") { writer.WriteLine("221 Bye"); break; }
                    else writer.WriteLine("250 OK");
                }
            }
        }
    }
}
