// Stand-in for Microsoft SQL Server, which can't be had on these machines.
// A small TDS 7.4 server (the part that System.Data.SqlClient uses: PRELOGIN without encryption,
// LOGIN7, SQL batch, RPC by procedure name and sp_executesql, attention) that keeps its data in
// one SQLite file and runs the stored procedures written in the *.sql files beside it.
// Usage: SqlServer <port> <sqlite file> [folder of *.sql files]
using System.Net;
using System.Net.Sockets;
using System.Text;

namespace SqlServerStandIn
{
    static class Program
    {
        static void Main(string[] args)
        {
            Console.WriteLine("Stand-in for Microsoft SQL Server (TDS 7.4 subset), data in SQLite.");
            int port = int.Parse(args[0]);
            string procFolder = args.Length > 2 ? args[2] : Path.GetDirectoryName(Path.GetFullPath(typeof(Program).Assembly.Location));
            var store = new Store(args[1], procFolder);
            var listener = new TcpListener(IPAddress.Loopback, port);
            listener.Start();
            Console.WriteLine("Listening on 127.0.0.1:" + port + ", data in " + args[1] + ", " + store.ProcedureCount + " procedures.");
            while (true)
            {
                TcpClient client = listener.AcceptTcpClient();
                new Thread(() => new Session(client, store).Run()) { IsBackground = true }.Start();
            }
        }
    }

    /// <summary>One client connection: reads TDS messages and answers them.</summary>
    class Session
    {
        const int PacketSize = 4096;
        readonly TcpClient client;
        readonly NetworkStream stream;
        readonly Store store;

        public Session(TcpClient client, Store store)
        {
            this.client = client;
            this.stream = client.GetStream();
            this.store = store;
        }

        public void Run()
        {
            try
            {
                while (true)
                {
                    byte type;
                    byte[] message = ReadMessage(out type);
                    if (message == null) break;
                    var w = new TdsWriter();
                    switch (type)
                    {
                        case 0x12: PreLogin(w); break;
                        // Any user name and password in LOGIN7 are accepted without checks, unlike
                        // SQL Server, which refuses a failed login.
                        case 0x10: Login(message, w); break;
                        case 0x01: Batch(message, w); break;
                        case 0x03: Rpc(message, w); break;
                        case 0x06: w.Done(0xFD, 0x20, 0, 0); break;
                        // A transaction manager request gets a bare DONE and nothing is begun,
                        // committed or rolled back, whereas SQL Server carries it out and reports
                        // the transaction in an ENVCHANGE.
                        case 0x0E: w.Done(0xFD, 0, 0, 0); break;
                        default: throw new InvalidDataException("TDS message type " + type + " is not handled");
                    }
                    Send(0x04, w.ToArray());
                }
            }
            catch (Exception ex) when (ex is IOException || ex is SocketException || ex is ObjectDisposedException) { }
            catch (Exception ex) { Console.Error.WriteLine(ex); }
            finally { client.Close(); }
        }

        byte[] ReadMessage(out byte type)
        {
            var ms = new MemoryStream();
            type = 0;
            byte[] header = new byte[8];
            while (true)
            {
                if (!ReadExactly(header, 8)) return null;
                type = header[0];
                int length = (header[2] << 8) | header[3];
                byte[] body = new byte[length - 8];
                if (!ReadExactly(body, body.Length)) return null;
                ms.Write(body, 0, body.Length);
                if ((header[1] & 0x01) != 0) return ms.ToArray();
            }
        }

        bool ReadExactly(byte[] buffer, int count)
        {
            int read = 0;
            while (read < count)
            {
                int n = stream.Read(buffer, read, count - read);
                if (n <= 0) return false;
                read += n;
            }
            return true;
        }

        void Send(byte type, byte[] payload)
        {
            int offset = 0;
            byte packetId = 1;
            do
            {
                int chunk = Math.Min(PacketSize - 8, payload.Length - offset);
                bool last = offset + chunk >= payload.Length;
                byte[] packet = new byte[chunk + 8];
                packet[0] = type;
                packet[1] = (byte)(last ? 1 : 0);
                packet[2] = (byte)((chunk + 8) >> 8);
                packet[3] = (byte)(chunk + 8);
                // The SPID bytes stay 0; SQL Server puts the session id there.
                packet[6] = packetId++;
                Buffer.BlockCopy(payload, offset, packet, 8, chunk);
                stream.Write(packet, 0, packet.Length);
                offset += chunk;
            } while (offset < payload.Length);
            stream.Flush();
        }

        static void PreLogin(TdsWriter w)
        {
            // VERSION, ENCRYPTION (not supported), INSTOPT, THREADID, MARS (off), terminator.
            byte[][] values = { new byte[] { 16, 0, 0x10, 0x00, 0, 0 }, new byte[] { 2 }, new byte[] { 0 }, new byte[0], new byte[] { 0 } };
            int offset = values.Length * 5 + 1;
            for (int i = 0; i < values.Length; i++)
            {
                w.Byte((byte)i);
                w.Byte((byte)(offset >> 8)); w.Byte((byte)offset);
                w.Byte((byte)(values[i].Length >> 8)); w.Byte((byte)values[i].Length);
                offset += values[i].Length;
            }
            w.Byte(0xFF);
            foreach (byte[] v in values) w.Bytes(v);
        }

        static void Login(byte[] m, TdsWriter w)
        {
            int ibDatabase = BitConverter.ToUInt16(m, 68), cchDatabase = BitConverter.ToUInt16(m, 70);
            string database = cchDatabase > 0 ? Encoding.Unicode.GetString(m, ibDatabase, cchDatabase * 2) : "master";
            w.EnvChange(1, database, "master");
            // Collation: Latin1_General, case-insensitive (code page 1252).
            w.Byte(0xE3); w.UShort(8); w.Byte(7); w.Byte(5); w.Bytes(TdsWriter.Collation); w.Byte(0);
            var ack = new TdsWriter();
            ack.Byte(1); ack.Bytes(new byte[] { 0x74, 0x00, 0x00, 0x04 }); ack.BVarChar("SQL Server stand-in"); ack.Bytes(new byte[] { 16, 0, 0, 0 });
            byte[] ackBytes = ack.ToArray();
            w.Byte(0xAD); w.UShort(ackBytes.Length); w.Bytes(ackBytes);
            // The packet size is always 4096, whatever LOGIN7 asked for; SQL Server normally
            // agrees to the client's requested size.
            w.EnvChange(4, PacketSize.ToString(), PacketSize.ToString());
            w.Done(0xFD, 0, 0, 0);
        }

        void Batch(byte[] m, TdsWriter w)
        {
            int start = (int)BitConverter.ToUInt32(m, 0);
            string sql = Encoding.Unicode.GetString(m, start, m.Length - start);
            store.Execute(null, sql, new List<Parameter>(), w, 0xFD);
        }

        void Rpc(byte[] m, TdsWriter w)
        {
            var r = new TdsReader(m);
            r.Skip((int)r.UInt() - 4);
            int nameLength = r.UShort();
            string proc = nameLength == 0xFFFF ? ProcById(r.UShort()) : r.Unicode(nameLength);
            r.UShort(); // option flags
            var parameters = new List<Parameter>();
            while (!r.End && r.Peek() != 0xFF && r.Peek() != 0x80)
                parameters.Add(r.Parameter());
            if (proc.Equals("sp_executesql", StringComparison.OrdinalIgnoreCase))
            {
                string sql = (string)parameters[0].Value;
                parameters.RemoveRange(0, Math.Min(2, parameters.Count));
                store.Execute(null, sql, parameters, w, 0xFE);
            }
            else
            {
                store.Execute(proc, null, parameters, w, 0xFE);
            }
        }

        static string ProcById(int id)
        {
            // Only id 10 is known; other well-known procedure ids such as sp_prepexec, which SQL
            // Server runs, throw here and end the session.
            if (id == 10) return "sp_executesql";
            throw new InvalidDataException("procedure id " + id + " is not handled");
        }
    }
}
