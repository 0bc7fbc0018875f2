using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.Drawing;
using System.Drawing.Imaging;
using System.IO;
using System.Linq;
using System.Net;
using System.Net.Sockets;
using System.Reflection;
using System.Threading;
using System.Windows.Forms;
using System.Xml;
using System.Xml.Linq;
using SyraLia.Skenovna2;
using Xunit;

namespace SyraLia.Tests
{
    /// <summary>
    /// The module's two outputs that leave through outside services: the upload release (GaldeTor → rozcestník) and
    /// Themis (frmSaveThemis → frmThemisUpload), each against its stand-in started on a free loopback port. The save
    /// goes through the ribbon's Save button with the release set in the module's config.xml.
    /// </summary>
    public class ThemisUploadTests : IDisposable
    {
        readonly string binDir = Path.GetDirectoryName(typeof(global::Skenovna2).Assembly.Location);
        readonly string configFile, savedConfig;
        readonly string data = Path.Combine(Path.GetTempPath(), "ThemisUploadTests-" + Guid.NewGuid().ToString("N"));
        readonly List<string> documentFolders = new List<string>();
        Process server;

        public ThemisUploadTests()
        {
            configFile = Path.Combine(binDir, "config.xml");
            savedConfig = File.ReadAllText(configFile);
            Directory.CreateDirectory(data);
            AACMenu.Instance.Dispose();
            AACStatusBar.Instance.Dispose();
        }

        public void Dispose()
        {
            Aspose.LicenseStandIn.Accept = false;
            if (server != null) { server.Kill(); server.WaitForExit(); }
            File.WriteAllText(configFile, savedConfig);
            foreach (string folder in documentFolders.Where(Directory.Exists))
                Directory.Delete(folder, true);
            Directory.Delete(data, true);
        }

        /// <summary>Starts a stand-in (exe beside the tests) with "args PORT DATADIR"; returns its URL.</summary>
        string StartServer(string exe, string args, string dataDir)
        {
            int port = StandInServers.FreePort();
            server = StandInServers.Start(exe, args, port, dataDir);
            return "http://127.0.0.1:" + port + "/";
        }

        /// <summary>The shipped config with sign-in off and the active profile's release made an upload release.</summary>
        void WriteConfig(string rozcestnik, string aplikace)
        {
            XmlDocument config = new XmlDocument();
            config.LoadXml(savedConfig);
            config.SelectSingleNode("configdata/settings/authentication").InnerText = "0";
            XmlNode release = config.SelectSingleNode("configdata/releases/release");
            release.SelectSingleNode("className").InnerText = "TReleaseInteractiveApplicationUpload";
            release.SelectSingleNode("docType").InnerText = "TIFF";
            foreach (string[] node in new[] { new[] { "rozcestnik", rozcestnik }, new[] { "aplikace", aplikace }, new[] { "velikost", "10000000" } })
                release.AppendChild(config.CreateElement(node[0])).InnerText = node[1];
            config.Save(configFile);
        }

        /// <summary>A scanned document of one page, as the scanner's callbacks hand it to the control.</summary>
        string AddDocument(CtlSkenovna2 ctl)
        {
            TDocument document = new TDocument("T" + Guid.NewGuid().ToString("N").Substring(0, 10), 0);
            documentFolders.Add(document.Directory);
            documentFolders.Add(Path.Combine(Path.GetTempPath(), "Skenovna2", "Themis", document.Name));
            ctl.ScanDocumentAdd(document);
            string file = Path.Combine(data, "001.jpg");
            using (Bitmap bmp = new Bitmap(300, 200))
            {
                using (Graphics g = Graphics.FromImage(bmp)) { g.Clear(Color.White); g.FillEllipse(Brushes.Black, 50, 50, 100, 60); }
                bmp.Save(file, ImageFormat.Jpeg);
            }
            TPage page = new TPage(file, 1);
            ctl.ScanPageAdd(page);
            File.Move(file, page.FilePath);
            ctl.ScanPageDone(page.FilePath);
            return document.Name;
        }

        /// <summary>
        /// Runs the body on its own UI thread; a timer there hands every open form to drive (message boxes are
        /// answered Yes or closed). Fails instead of hanging when a dialog stays open.
        /// </summary>
        void RunUi(Action<CtlSkenovna2> body, Action<Form> drive)
        {
            Exception error = null;
            Thread thread = new Thread(() =>
            {
                HashSet<Form> seen = new HashSet<Form>();
                System.Windows.Forms.Timer timer = new System.Windows.Forms.Timer { Interval = 200 };
                timer.Tick += (s, e) =>
                {
                    foreach (Form form in Application.OpenForms.Cast<Form>().Where(f => f.Visible && seen.Add(f)).ToList())
                    {
                        // Acted on after the tick, so that a dialog the action opens is driven too.
                        Button yes = form.Controls.OfType<Button>().FirstOrDefault(b => b.Text.Contains("Yes"));
                        if (form.GetType().Name != "MessageBoxForm") form.BeginInvoke((Action)(() => drive(form)));
                        else if (yes != null) form.BeginInvoke((Action)yes.PerformClick);
                        else form.BeginInvoke((Action)form.Close);
                    }
                };
                timer.Start();
                try
                {
                    Aspose.LicenseStandIn.Accept = true;
                    CtlSkenovna2 ctl = new CtlSkenovna2();
                    body(ctl);
                }
                catch (Exception ex) { error = ex; }
                timer.Dispose();
            });
            thread.IsBackground = true;
            thread.SetApartmentState(ApartmentState.STA);
            thread.Start();
            Assert.True(thread.Join(TimeSpan.FromSeconds(120)), "the run did not finish (dialog left open?)");
            if (error != null)
                throw new Exception("the run failed", error);
        }

        static T MenuItem<T>(CtlSkenovna2 ctl, string field)
        {
            return (T)typeof(CtlSkenovna2).GetField(field, BindingFlags.Instance | BindingFlags.NonPublic).GetValue(ctl);
        }

        static void ClickSave(CtlSkenovna2 ctl)
        {
            AACMenuItemButton save = MenuItem<AACMenuItemButton>(ctl, "btn_Save");
            save.RaiseMenuItemClick(save, EventArgs.Empty);
        }

        [Fact]
        public void UploadRelease_LandsEachDocumentAtTheRozcestnikInThePositionItWasGiven()
        {
            string url = StartServer("Rozcestnik.exe", "", Path.Combine(data, "rozcestnik"));
            WriteConfig(url, "SyraLia");
            string[] names = null;

            RunUi(ctl => { names = new[] { AddDocument(ctl), AddDocument(ctl) }; ClickSave(ctl); }, form => { });

            // The first upload opens position 1; the second is sent with the ID_Pozice the first one returned.
            foreach (string name in names)
                Assert.StartsWith("II*", File.ReadAllText(Path.Combine(data, "rozcestnik", "SyraLia", "1", name + ".tif")));
        }

        /// <summary>The Themis stand-in on a copy of its sample data (edit changes the copy); the release points at it.</summary>
        string StartThemis(Action<XDocument> edit)
        {
            string themisData = Path.Combine(data, "themis");
            XDocument sample = XDocument.Load(Path.Combine(binDir, "sample-themis", "themis.xml"));
            edit(sample);
            Directory.CreateDirectory(themisData);
            sample.Save(Path.Combine(themisData, "themis.xml"));
            WriteConfig(StartServer("AthenaServer.exe", "themis", themisData), "Themis");
            return themisData;
        }

        /// <summary>frmSaveThemis: all contracts, filter the client name, pick the contract "Dodatek ke smlouvě" (folder 102), Ok.</summary>
        static void PickContract(Form form)
        {
            if (!(form is frmSaveThemis)) return;
            Control panel = form.Controls["panelMain"];
            ComboBox mode = panel.Controls.OfType<ComboBox>().First();
            mode.SelectedIndex = mode.Items.IndexOf("Vše");
            panel.Controls.OfType<TextBox>().First().Text = "acme";
            ComboBox contracts = panel.Controls.OfType<ComboBox>().Last();
            contracts.SelectedIndex = contracts.Items.Cast<string>().ToList().FindIndex(t => t.Contains("Dodatek"));
            ((Button)form.Controls.Find("btnOK", true)[0]).PerformClick();
        }

        static List<XElement> Stored(string themisData)
        {
            return XDocument.Load(Path.Combine(themisData, "themis.xml")).Root.Elements("Dokument").ToList();
        }

        [Fact]
        public void ThemisSave_FiltersPicksAContractAndLandsTheDocumentInItsFolder()
        {
            string themisData = StartThemis(x => { });
            string name = null;

            RunUi(ctl => { name = AddDocument(ctl); ClickSave(ctl); }, PickContract);

            XElement stored = Stored(themisData).Single();
            Assert.Equal("102", (string)stored.Attribute("ID_SlozkaNad"));
            Assert.Equal(name + ".pdf", (string)stored.Attribute("FileName"));
            Assert.StartsWith("%PDF", File.ReadAllText(Path.Combine(themisData, (string)stored.Attribute("Soubor"))));
        }

        [Fact]
        public void ThemisSave_OnCloseSendsEachUnsavedDocumentEvenWithoutADefaultScanMode()
        {
            string themisData = StartThemis(x => x.Root.Elements("ZpusobSkenovani").Attributes("JeVychozi").Remove());
            string[] names = null;

            // Save sends the selected (last) document; closing with Yes then saves every document of the batch.
            RunUi(ctl => { names = new[] { AddDocument(ctl), AddDocument(ctl) }; ClickSave(ctl); ctl.Close(); }, PickContract);

            Assert.Contains(names[0] + ".pdf", Stored(themisData).Select(d => (string)d.Attribute("FileName")));
        }

        [Fact]
        public void ThemisProfile_WhoseSignInFailsLeavesNoThemisConnector()
        {
            StartThemis(x => x.Root.Elements("Uzivatel").Attributes("Vychozi").Remove());

            RunUi(ctl =>
            {
                AACMenuItemDropDownButton profiles = MenuItem<AACMenuItemDropDownButton>(ctl, "ddb_Profiles");
                profiles.ChangeSelectedItemFromMenu(profiles.Items[0], EventArgs.Empty);
                Assert.Null(CtlSkenovna2.themisConnector);
            }, form => { });
        }
    }
}
