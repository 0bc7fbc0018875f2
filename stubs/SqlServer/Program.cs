// Stand-in for Microsoft SQL Server, for FenvoNor's connection-string builder (stubs/, not the real server).
// It speaks just enough TDS 7.4 for System.Data.SqlClient to log in with a user name and password and to run
// the builder's own query on master ("select * from sysdatabases").
// Usage: SqlServerStandIn <port> <data folder> [database ...]
//   listens on 127.0.0.1:<port>; logins are the "user=password" lines of <data folder>/users.txt;
//   the databases are master and the names given after the data folder.
using System;
using System.Collections.Generic;
using System.IO;
using System.Net;
using System.Net.Sockets;
using System.Text;
using System.Text.RegularExpressions;
using System.Threading;

namespace SqlServerStandIn
{
    /// <summary>
    /// Only one statement is answered: any batch that does not match the SysDatabases pattern gets
    /// error 50000 and a DONE with the error bit (0x0002), where a real SQL Server would run it.
    /// The PRELOGIN reply refuses encryption, so clients that require TLS cannot connect.
    /// </summary>
    internal static class Program
    {
        private static int Main(string[] args)
        {
            if (args.Length < 2)
            {
                Console.Error.WriteLine("usage: SqlServerStandIn <port> <data folder> [database ...]");
                return 2;
            }
            var databases = new List<string> { "master" };
            for (int i = 2; i < args.Length; i++) databases.Add(args[i]);
            var server = new Server(int.Parse(args[0]), args[1], databases);
            Console.WriteLine("SQL Server stand-in on 127.0.0.1:{0}, databases: {1}", server.Port, string.Join(", ", databases));
            server.Run();
            return 0;
        }
    }

    internal class Server
    {
        private readonly TcpListener listener;
        private readonly string dataFolder;
        private readonly List<string> databases;

        public Server(int port, string dataFolder, List<string> databases)
        {
            this.dataFolder = dataFolder;
            this.databases = databases;
            listener = new TcpListener(IPAddress.Loopback, port);
            listener.Start();
        }

        public int Port { get { return ((IPEndPoint)listener.LocalEndpoint).Port; } }

        public void Run()
        {
            while (true)
            {
                TcpClient client = listener.AcceptTcpClient();
                var session = new Session(client, this);
                var t = new Thread(session.Run) { IsBackground = true };
                t.Start();
            }
        }

        public string Database(string name)
        {
            if (string.IsNullOrEmpty(name)) return "master";
            foreach (string db in databases)
                if (string.Equals(db, name, StringComparison.OrdinalIgnoreCase)) return db;
            return null;
        }

        public List<string> Databases { get { return databases; } }

        // Users come from <data folder>/users.txt, one "user=password" a line.
        public bool CheckLogin(string user, string password)
        {
            string file = Path.Combine(dataFolder, "users.txt");
            if (!File.Exists(file)) return false;
            foreach (string line in File.ReadAllLines(file))
            {
                int eq = line.IndexOf('=');
                if (eq <= 0) continue;
                if (string.Equals(line.Substring(0, eq).Trim(), user, StringComparison.OrdinalIgnoreCase))
                    return line.Substring(eq + 1) == password;
            }
            return false;
        }
    }

    internal class Session
    {
        private const byte PacketSqlBatch = 0x01, PacketReply = 0x04, PacketAttention = 0x06,
            PacketLogin7 = 0x10, PacketPreLogin = 0x12;
        private const string ServerName = "SQLSTANDIN";

        private readonly TcpClient client;
        private readonly NetworkStream stream;
        private readonly Server server;
        private int packetSize = 4096;
        private string database;

        public Session(TcpClient client, Server server)
        {
            this.client = client;
            this.server = server;
            stream = client.GetStream();
        }

        public void Run()
        {
            try
            {
                byte type;
                byte[] message;
                while (ReadMessage(out type, out message))
                {
                    switch (type)
                    {
                        case PacketPreLogin: Send(PreLoginReply()); break;
                        case PacketLogin7: if (!Login(message)) return; break;
                        case PacketSqlBatch: Send(Batch(message)); break;
                        case PacketAttention: Send(Done(0x0020, 0, 0)); break;
                        default:
                            var r = new Reply();
                            Error(r, 50000, 16, "Request type 0x" + type.ToString("X2") + " is not supported by the SQL Server stand-in.");
                            r.Bytes(Done(0x0002, 0, 0));
                            Send(r.ToArray());
                            break;
                    }
                }
            }
            catch (IOException)
            {
            }
            finally
            {
                client.Close();
            }
        }

        private bool ReadMessage(out byte type, out byte[] message)
        {
            var body = new MemoryStream();
            type = 0;
            while (true)
            {
                byte[] header = ReadExactly(8);
                if (header == null) { message = null; return false; }
                type = header[0];
                int length = (header[2] << 8) | header[3];
                byte[] data = ReadExactly(length - 8);
                if (data == null) { message = null; return false; }
                body.Write(data, 0, data.Length);
                if ((header[1] & 0x01) != 0) break;
            }
            message = body.ToArray();
            return true;
        }

        private byte[] ReadExactly(int count)
        {
            var buf = new byte[count];
            int done = 0;
            while (done < count)
            {
                int n = stream.Read(buf, done, count - done);
                if (n <= 0) return null;
                done += n;
            }
            return buf;
        }

        private void Send(byte[] message)
        {
            int max = packetSize - 8;
            int offset = 0;
            byte id = 1;
            do
            {
                int n = Math.Min(max, message.Length - offset);
                bool last = offset + n >= message.Length;
                var packet = new byte[n + 8];
                packet[0] = PacketReply;
                packet[1] = (byte)(last ? 0x01 : 0x00);
                packet[2] = (byte)((n + 8) >> 8);
                packet[3] = (byte)(n + 8);
                packet[6] = id++;
                Buffer.BlockCopy(message, offset, packet, 8, n);
                stream.Write(packet, 0, packet.Length);
                offset += n;
            } while (offset < message.Length);
            stream.Flush();
        }

        // PRELOGIN answer: version, encryption not supported (no TLS), no instance error, no MARS.
        private static byte[] PreLoginReply()
        {
            byte[][] options =
            {
                new byte[] { 11, 0, 0x0B, 0xB8, 0, 0 }, // VERSION 11.0.3000
                new byte[] { 0x02 },                    // ENCRYPTION: NOT_SUP
                new byte[] { 0x00 },                    // INSTOPT: ok
                new byte[] { },                         // THREADID
                new byte[] { 0x00 },                    // MARS: off
            };
            var r = new MemoryStream();
            int offset = options.Length * 5 + 1;
            for (int i = 0; i < options.Length; i++)
            {
                r.WriteByte((byte)i);
                r.WriteByte((byte)(offset >> 8)); r.WriteByte((byte)offset);
                r.WriteByte((byte)(options[i].Length >> 8)); r.WriteByte((byte)options[i].Length);
                offset += options[i].Length;
            }
            r.WriteByte(0xFF);
            foreach (byte[] o in options) r.Write(o, 0, o.Length);
            return r.ToArray();
        }

        private bool Login(byte[] m)
        {
            int requestedSize = BitConverter.ToInt32(m, 8);
            string user = LoginString(m, 40);
            string password = LoginPassword(m, 44);
            string db = LoginString(m, 68);

            var r = new Reply();
            if (!server.CheckLogin(user, password))
            {
                Error(r, 18456, 14, "Login failed for user '" + user + "'.");
            }
            else if (server.Database(db) == null)
            {
                Error(r, 4060, 11, "Cannot open database \"" + db + "\" requested by the login. The login failed.");
                Error(r, 18456, 14, "Login failed for user '" + user + "'.");
            }
            else
            {
                database = server.Database(db);
                if (requestedSize >= 512 && requestedSize <= 32767) packetSize = requestedSize;
                EnvChange(r, 1, database, "master");
                r.Byte(0xE3); r.UShort(8); r.Byte(7); r.Byte(5); r.Bytes(Collation); r.Byte(0);
                EnvChange(r, 4, packetSize.ToString(), "4096");
                // LOGINACK: SQL_TSQL, TDS 7.4, program name, version 11.0.3000
                var ack = new Reply();
                ack.Byte(1); ack.Bytes(new byte[] { 0x74, 0, 0, 0x04 }); ack.BVarChar("Microsoft SQL Server");
                ack.Bytes(new byte[] { 11, 0, 0x0B, 0xB8 });
                byte[] a = ack.ToArray();
                r.Byte(0xAD); r.UShort(a.Length); r.Bytes(a);
                r.Bytes(Done(0x0000, 0, 0));
                Console.WriteLine("login {0} to {1}", user, database);
                Send(r.ToArray());
                return true;
            }
            Console.WriteLine("login {0} to {1} refused", user, db);
            r.Bytes(Done(0x0002, 0, 0));
            Send(r.ToArray());
            return false;
        }

        private static string LoginString(byte[] m, int at)
        {
            int offset = BitConverter.ToUInt16(m, at), chars = BitConverter.ToUInt16(m, at + 2);
            return Encoding.Unicode.GetString(m, offset, chars * 2);
        }

        // The LOGIN7 password has each byte's nibbles swapped and then XORed with 0xA5.
        private static string LoginPassword(byte[] m, int at)
        {
            int offset = BitConverter.ToUInt16(m, at), chars = BitConverter.ToUInt16(m, at + 2);
            var b = new byte[chars * 2];
            for (int i = 0; i < b.Length; i++)
            {
                int x = m[offset + i] ^ 0xA5;
                b[i] = (byte)(((x & 0x0F) << 4) | (x >> 4));
            }
            return Encoding.Unicode.GetString(b);
        }

        private static readonly Regex SysDatabases = new Regex(
            @"^\s*select\s+\*\s+from\s+(master\s*\.\s*(dbo\s*)?\.\s*)?sysdatabases\s*;?\s*$",
            RegexOptions.IgnoreCase);

        private byte[] Batch(byte[] m)
        {
            int headers = BitConverter.ToInt32(m, 0);
            string sql = Encoding.Unicode.GetString(m, headers, m.Length - headers);
            Console.WriteLine("batch on {0}: {1}", database, sql);
            var r = new Reply();
            if (!SysDatabases.IsMatch(sql))
            {
                Error(r, 50000, 16, "Statement not supported by the SQL Server stand-in: " + sql);
                r.Bytes(Done(0x0002, 0, 0));
                return r.ToArray();
            }
            // COLMETADATA: name nvarchar(128), dbid smallint
            r.Byte(0x81); r.UShort(2);
            r.UInt(0); r.UShort(0); r.Byte(0xE7); r.UShort(256); r.Bytes(Collation); r.BVarChar("name");
            r.UInt(0); r.UShort(0); r.Byte(0x34); r.BVarChar("dbid");
            List<string> dbs = server.Databases;
            for (int i = 0; i < dbs.Count; i++)
            {
                byte[] name = Encoding.Unicode.GetBytes(dbs[i]);
                r.Byte(0xD1); r.UShort(name.Length); r.Bytes(name);
                // The result lists only master, with dbid 1, and then the databases given on the
                // command line, with dbids 5, 6 and so on. It has just the two columns name and
                // dbid. A real server's sysdatabases also has rows for tempdb, model and msdb, and
                // many more columns.
                r.UShort(i == 0 ? 1 : i + 4);
            }
            r.Bytes(Done(0x0010, 0xC1, dbs.Count));
            return r.ToArray();
        }

        // SQL_Latin1_General_CP1_CI_AS
        private static readonly byte[] Collation = { 0x09, 0x04, 0xD0, 0x00, 0x34 };

        private static void EnvChange(Reply r, byte type, string value, string old)
        {
            var e = new Reply();
            e.Byte(type); e.BVarChar(value); e.BVarChar(old);
            byte[] b = e.ToArray();
            r.Byte(0xE3); r.UShort(b.Length); r.Bytes(b);
        }

        private static void Error(Reply r, int number, byte severity, string text)
        {
            var e = new Reply();
            e.UInt((uint)number); e.Byte(1); e.Byte(severity); e.USVarChar(text);
            e.BVarChar(ServerName); e.BVarChar(""); e.UInt(1);
            byte[] b = e.ToArray();
            r.Byte(0xAA); r.UShort(b.Length); r.Bytes(b);
        }

        private static byte[] Done(int status, int command, long rows)
        {
            var r = new Reply();
            r.Byte(0xFD); r.UShort(status); r.UShort(command); r.Bytes(BitConverter.GetBytes(rows));
            return r.ToArray();
        }
    }

    // Little-endian token writer.
    internal class Reply
    {
        private readonly MemoryStream s = new MemoryStream();
        public void Byte(int b) { s.WriteByte((byte)b); }
        public void Bytes(byte[] b) { s.Write(b, 0, b.Length); }
        public void UShort(int v) { Byte(v); Byte(v >> 8); }
        public void UInt(uint v) { Bytes(BitConverter.GetBytes(v)); }
        public void BVarChar(string v) { Byte(v.Length); Bytes(Encoding.Unicode.GetBytes(v)); }
        public void USVarChar(string v) { UShort(v.Length); Bytes(Encoding.Unicode.GetBytes(v)); }
        public byte[] ToArray() { return s.ToArray(); }
    }
}
