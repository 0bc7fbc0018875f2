using System.Diagnostics;
using System.IO;
using System.Net;
using System.Net.Sockets;
using System.Threading;

namespace SyraLia.Tests
{
    /// <summary>The stand-in servers beside the tests (AthenaServer.exe, Rozcestnik.exe), each on a free loopback port.</summary>
    static class StandInServers
    {
        static readonly string binDir = Path.GetDirectoryName(typeof(StandInServers).Assembly.Location);

        /// <summary>A loopback port nothing listens on now.</summary>
        public static int FreePort()
        {
            TcpListener probe = new TcpListener(IPAddress.Loopback, 0);
            probe.Start();
            int port = ((IPEndPoint)probe.LocalEndpoint).Port;
            probe.Stop();
            return port;
        }

        /// <summary>Starts "exe args PORT DATADIR" under mono and waits until it listens.</summary>
        public static Process Start(string exe, string args, int port, string dataDir)
        {
            Process server = Process.Start(new ProcessStartInfo("mono", string.Format("\"{0}\" {1} {2} \"{3}\"", Path.Combine(binDir, exe), args, port, dataDir))
                { UseShellExecute = false, RedirectStandardOutput = true });
            server.BeginOutputReadLine();
            for (int i = 0; ; i++)
            {
                try { new TcpClient("127.0.0.1", port).Close(); break; }
                catch (SocketException) when (i < 100) { Thread.Sleep(100); }
            }
            return server;
        }
    }
}
