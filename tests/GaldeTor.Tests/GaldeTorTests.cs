using System;
using System.Diagnostics;
using System.IO;
using System.Net;
using System.Net.Sockets;
using System.Threading;
using Microsoft.Win32;
using Xunit;

namespace GaldeTor.Tests
{
    // Each test starts the rozcestník stand-in (stubs/Rozcestnik) on a free loopback port with its own data folder.
    public class GaldeTorTests : IDisposable
    {
        const string App = "SyraLia";
        readonly string data = Path.Combine(Path.GetTempPath(), "rozcestnik-" + Guid.NewGuid().ToString("N"));
        readonly string url;
        readonly Process server;

        public GaldeTorTests()
        {
            TcpListener probe = new TcpListener(IPAddress.Loopback, 0);
            probe.Start();
            int port = ((IPEndPoint)probe.LocalEndpoint).Port;
            probe.Stop();
            url = "http://127.0.0.1:" + port + "/";
            string exe = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Rozcestnik.exe");
            server = Process.Start(new ProcessStartInfo("mono", "\"" + exe + "\" " + port + " \"" + data + "\"")
                { UseShellExecute = false, RedirectStandardOutput = true });
            server.BeginOutputReadLine();
            // Polls every 100 ms until a connection succeeds. For i from 0 to 99 a SocketException
            // is swallowed. At i = 100 the filter is false, so the exception escapes and the test
            // fails after roughly 10 seconds of waiting.
            for (int i = 0; ; i++)
            {
                try { new TcpClient("127.0.0.1", port).Close(); break; }
                catch (SocketException) when (i < 100) { Thread.Sleep(100); }
            }
        }

        public void Dispose()
        {
            server.Kill();
            server.WaitForExit();
            Directory.Delete(data, true);
        }

        // GaldeTor shows a modal dialog: run it on its own STA thread and fail instead of hanging.
        static T Run<T>(Func<T> call)
        {
            T result = default(T);
            Exception error = null;
            // The exception is caught on the worker thread and rethrown on the test thread after
            // Join. An exception left unhandled on the worker would end the test process instead
            // of failing this one test.
            Thread thread = new Thread(() => { try { result = call(); } catch (Exception ex) { error = ex; } });
            // A background thread cannot keep the test process alive if a dialog stays open after
            // the 60-second Join gives up.
            thread.IsBackground = true;
            thread.SetApartmentState(ApartmentState.STA);
            thread.Start();
            Assert.True(thread.Join(TimeSpan.FromSeconds(60)), "GaldeTor did not finish (dialog left open?)");
            if (error != null)
                throw new Exception("GaldeTor failed", error);
            return result;
        }

        string Connect(string typ, string parametry, string soubor = null)
        {
            ConnectParameters cp = new ConnectParameters { Rozcestnik = url, Aplikace = App, Typ = typ, Parametry = parametry, Soubor = soubor };
            return Run(() => new GaldeTor().ConnectToServer(cp));
        }

        string Seed(string position, string fileName, byte[] content, string properties)
        {
            string folder = Directory.CreateDirectory(Path.Combine(data, App, position)).FullName;
            File.WriteAllText(Path.Combine(data, App, position + ".txt"), properties);
            File.WriteAllBytes(Path.Combine(folder, fileName), content);
            return folder;
        }

        [Fact]
        public void Upload_PostsTheFileAndReturnsItsPosition()
        {
            // The file name contains a space, so the upload must carry the name through unchanged.
            // The assertion below finds the file under that exact name in position 1.
            string file = Path.Combine(Directory.CreateDirectory(Path.Combine(data, "scan")).FullName, "sken 1.pdf");
            byte[] content = { 37, 80, 68, 70, 0, 1, 2, 255 };
            File.WriteAllBytes(file, content);

            string result = Connect("doskenovani", null, file);

            Assert.Equal("ID_Pozice=1", result);
            Assert.Equal(content, File.ReadAllBytes(Path.Combine(data, App, "1", "sken 1.pdf")));
        }

        [Fact]
        public void Dokument_SavesTheFileBesideAnExistingOneAndReturnsItsPath()
        {
            // A GUID in the name keeps parallel or repeated runs from colliding in the shared temp
            // folder. Creating the file "existing" beforehand makes GaldeTor pick the " [1]" name
            // asserted below.
            string name = "sablona-" + Guid.NewGuid().ToString("N");
            byte[] content = { 1, 2, 3, 200 };
            Seed("5", name + ".docx", content, "");
            string existing = Path.Combine(Path.GetTempPath(), name + ".docx");
            File.WriteAllText(existing, "older");
            try
            {
                GaldeTor galdeTor = new GaldeTor();
                ConnectParameters cp = new ConnectParameters { Rozcestnik = url, Aplikace = App, Typ = "dokument", Parametry = "ID_Pozice=5" };
                string path = Run(() => galdeTor.ConnectToServer(cp));

                Assert.Equal(Path.Combine(Path.GetTempPath(), name + " [1].docx"), path);
                Assert.Equal(content, File.ReadAllBytes(path));
                Assert.Equal(path, galdeTor.DownloadedTemplateFullPath);
                File.Delete(path);
            }
            finally
            {
                File.Delete(existing);
            }
        }

        [Fact]
        public void Vlastnosti_ReturnsPositionAndFolder()
        {
            Seed("5", "a.pdf", new byte[] { 1 }, "ID_SlozkaNad=12");

            Assert.Equal("ID_Pozice=5;ID_SlozkaNad=12", Connect("vlastnosti", "ID_Pozice=5"));
        }

        [Fact]
        public void Chyba_ClosesWithoutResult()
        {
            // Position 99 is never seeded in this test's fresh data folder, so GaldeTor is
            // expected to return null.
            Assert.Null(Connect("vlastnosti", "ID_Pozice=99"));
        }

        [Fact]
        public void GetResponse_TakesRozcestnikFromRegistryWhenEmpty()
        {
            Seed("5", "a.pdf", new byte[] { 1 }, "");
            // With Rozcestnik set to "", GaldeTor must take the address from this registry value.
            // The previous value is saved so the finally block can restore it, or delete it if
            // there was none.
            RegistryKey key = Registry.LocalMachine.CreateSubKey(@"SOFTWARE\FenvoNor\iuloziste_athena");
            object old = key.GetValue("rozcestnik");
            key.SetValue("rozcestnik", url);
            try
            {
                ConnectParameters cp = new ConnectParameters { Rozcestnik = "", Aplikace = App, Typ = "vlastnosti", Parametry = "ID_Pozice=5" };
                string body = Run(() => new GaldeTor().GetResponse(cp));

                // GetResponse returns the raw page. The test checks it for the hidden ID_Pozice
                // input that carries the requested position.
                Assert.Contains("<input type=\"hidden\" id=\"ID_Pozice\" value=\"5\">", body);
            }
            finally
            {
                if (old == null) key.DeleteValue("rozcestnik"); else key.SetValue("rozcestnik", old);
                key.Close();
            }
        }
    }
}
