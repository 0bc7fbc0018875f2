/*
 * Runs the module's save-to-Athena flows end to end: F4 single and batch saves and F5 saves with a
 * report. The constructor copies the sample athena.xml to a private folder. It backs up config.xml
 * and rewrites it so sign-in uses a remembered user against a local port, through an appended
 * Athena release. Scans leaves one-page scan folders in the shared temp Images folder. Drive
 * starts the server, creates and disposes the control while a timer answers dialogs, and runs the
 * test's action in between. Assertions read what the server stored in athena.xml and what the
 * module wrote to config.xml. The Collection attribute keeps these tests from running in parallel
 * with others in the same xUnit collection.
 */
using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.Drawing;
using System.IO;
using System.Linq;
using System.Net;
using System.Net.Sockets;
using System.Reflection;
using System.Windows.Forms;
using System.Xml;
using System.Xml.Linq;
using SyraLia.Skenovna2;
using Xunit;

namespace SyraLia.Tests
{
    /// <summary>
    /// Saves to the Athena server (F4 single and batch, F5 with report) as the host joins them: the user signs in,
    /// recovers scans left in the temp folder and presses the ribbon button; the server's stand-in runs on a copy of
    /// its sample data. Modal dialogs are answered by a timer on the test thread (see Drive).
    /// </summary>
    [Collection("CtlSkenovna2")]
    public class SaveToAthenaTests : IDisposable
    {
        readonly string binDir = Path.GetDirectoryName(typeof(global::Skenovna2).Assembly.Location);
        /// <summary>
        /// A shared temp folder, not one per test; the module is expected to offer these scans for
        /// recovery and to delete them after a save.
        /// </summary>
        readonly string images = Path.Combine(Path.GetTempPath(), "Skenovna2", "Images");
        readonly string data = Path.Combine(Path.GetTempPath(), "SaveToAthenaTests-" + Guid.NewGuid().ToString("N"));
        /// <summary>
        /// configBackup sits next to config.xml and is copied back in Dispose.
        /// </summary>
        readonly string configFile, configBackup;
        readonly string stub;
        readonly int port;
        Process server;
        /// <summary>
        /// Every message box text in the order seen, used by assertions and by the failure text on
        /// a timeout.
        /// </summary>
        readonly List<string> messages = new List<string>();
        /// <summary>
        /// Set by each test before Drive, which adds its own entry to this same dictionary, so it
        /// must not be null when Drive runs.
        /// </summary>
        Dictionary<string, Action<Form>> answers;

        public SaveToAthenaTests()
        {
            string root = binDir;
            while (!Directory.Exists(Path.Combine(root, "stubs", "AthenaServer"))) root = Path.GetDirectoryName(root);
            stub = Path.Combine(root, "stubs", "AthenaServer");
            Directory.CreateDirectory(data);
            File.Copy(Path.Combine(stub, "sample-athena", "athena.xml"), Path.Combine(data, "athena.xml"));
            port = StandInServers.FreePort();

            // The config copy in the output folder: sign-in on (remembered user), the server's port, a SOAP release.
            configFile = Path.Combine(binDir, "config.xml");
            configBackup = configFile + ".SaveToAthenaTests";
            // Overwrite is on, so a backup left behind by an earlier run does not make File.Copy
            // throw.
            File.Copy(configFile, configBackup, true);
            XmlDocument config = new XmlDocument();
            config.Load(configFile);
            Set(config, "configdata/settings/authentication", "1");
            Set(config, "configdata/settings/soapurl", "http://127.0.0.1:" + port + "/AthenaConnector");
            // A remembered user and password, so the sign-in form can be accepted with its
            // AcceptButton without typing.
            Set(config, "configdata/settings/userRemember", "1");
            Set(config, "configdata/settings/userName", "novak");
            Set(config, "configdata/settings/userPassword", "heslo");
            // The profile's release key matches the key of the release appended below.
            Set(config, "configdata/profiles/profile/releaseKey", "Athena");
            XmlElement release = (XmlElement)config.SelectSingleNode("configdata/releases").AppendChild(config.CreateElement("release"));
            release.SetAttribute("name", "Athena");
            release.SetAttribute("key", "Athena");
            // Options the tests depend on include deleteAfterSave 1, which the F4 single test
            // checks, and showSentToAthena 1, which batch tests expect to become 0.
            release.InnerXml = "<className>TReleaseInteractiveApplicationSOAP</className><setBatchSave>1</setBatchSave><setPisemnostEC>0</setPisemnostEC>"
                             + "<docSaveWithReport>1</docSaveWithReport><setPuvodOriginal>0</setPuvodOriginal><docType>PDF (Portable Document Format)</docType>"
                             + "<compresse>JPEG</compresse><deleteAfterSave>1</deleteAfterSave><showSentToAthena>1</showSentToAthena>"
                             + "<rozcestnik></rozcestnik><aplikace>Athena</aplikace><velikost></velikost>";
            config.Save(configFile);
            Aspose.LicenseStandIn.Accept = true;
            AACMenu.Instance.Dispose();
            AACStatusBar.Instance.Dispose();
        }

        public void Dispose()
        {
            Aspose.LicenseStandIn.Accept = false;
            // Restoring the backup also undoes edits that individual tests make, such as
            // setPisemnostEC and showSentToAthena.
            File.Copy(configBackup, configFile, true);
            File.Delete(configBackup);
            if (server != null)
            {
                server.Kill();
                server.WaitForExit();
            }
            Directory.Delete(data, true);
        }

        static void Set(XmlDocument config, string path, string value)
        {
            // A path that matches no node throws a NullReferenceException here.
            config.SelectSingleNode(path).InnerText = value;
        }

        /// <summary>Scans left in the temp folder, one folder a document, which the control offers to recover at start.</summary>
        void Scans(params string[] barcodes)
        {
            foreach (string barcode in barcodes)
            {
                // One folder per barcode, each holding a single 400×300 white page with the
                // barcode drawn on it, saved as 001.png.
                Directory.CreateDirectory(Path.Combine(images, barcode));
                using (Bitmap page = new Bitmap(400, 300))
                using (Graphics g = Graphics.FromImage(page))
                {
                    g.Clear(Color.White);
                    g.DrawString(barcode, SystemFonts.DefaultFont, Brushes.Black, 20, 20);
                    page.Save(Path.Combine(images, barcode, "001.png"));
                }
            }
        }

        XmlDocument Config()
        {
            XmlDocument config = new XmlDocument();
            config.Load(configFile);
            return config;
        }

        static T Find<T>(Form form, string name) where T : Control
        {
            // Searches nested controls too; Single throws unless exactly one control has the name.
            return (T)form.Controls.Find(name, true).Single();
        }

        /// <summary>Documents the server stored, in the order it stored them.</summary>
        List<XElement> Stored()
        {
            // Reads the file again on every call, so it shows what the server has written up to
            // now.
            return XDocument.Load(Path.Combine(data, "athena.xml")).Root.Elements("Dokument").ToList();
        }

        /// <summary>
        /// Starts the server's stand-in on the data copy, then runs the module as the host does (create, the action,
        /// close without saving) while a timer on this thread answers the modal dialogs: sign-in and the recovery
        /// question always, the others from answers (by form type name, or by message text for message boxes; an
        /// unknown message box gets OK). After 90 s every dialog is cancelled and the test fails.
        /// </summary>
        void Drive(Action action)
        {
            // The server starts here, so a test can edit athena.xml before calling Drive.
            server = StandInServers.Start("AthenaServer.exe", "athena", port, data);
            Stopwatch clock = Stopwatch.StartNew();
            // Each form is answered once, although the timer finds it again on every tick until
            // the answer closes it.
            HashSet<Form> seen = new HashSet<Form>();
            bool timedOut = false;
            // A System.Windows.Forms timer, which ticks on this thread inside the module's modal
            // loops.
            Timer timer = new Timer() { Interval = 100 };
            timer.Tick += delegate
            {
                // A fixed list of the visible modal forms that have a handle, read once per tick.
                foreach (Form form in Application.OpenForms.Cast<Form>().Where(f => f.Modal && f.Visible && f.IsHandleCreated).ToList())
                {
                    // After 90 s every open modal form is cancelled on each tick, including ones
                    // already answered, and the test is marked to fail.
                    if (clock.Elapsed > TimeSpan.FromSeconds(90))
                    {
                        timedOut = true;
                        form.DialogResult = DialogResult.Cancel;
                        continue;
                    }
                    if (!seen.Add(form)) continue;
                    string name = form.GetType().Name;
                    Action<Form> answer;
                    if (name == "MessageBoxForm")
                    {
                        FieldInfo text = form.GetType().GetField("msgbox_text", BindingFlags.Instance | BindingFlags.NonPublic);
                        // Text from the private msgbox_text field when the form has one, otherwise
                        // the form's title.
                        string message = text == null ? form.Text : (string)text.GetValue(form);
                        messages.Add(message);
                        // The first key found in the message wins; with no match, the recovery
                        // question (matched by "obnovit") gets Yes and anything else gets OK.
                        answer = answers.Where(a => message.Contains(a.Key)).Select(a => a.Value).FirstOrDefault()
                                 ?? (f => f.DialogResult = message.Contains("obnovit") ? DialogResult.Yes : DialogResult.OK);
                    }
                    else if (name == "frmAuthentication")
                        answer = f => f.AcceptButton.PerformClick();
                    else if (!answers.TryGetValue(name, out answer))
                        continue;
                    // Posted to the form, so the answer runs after this tick; a message box the
                    // answer opens then runs its own loop outside the tick.
                    form.BeginInvoke(answer, form);
                }
            };
            timer.Start();
            // Added on every Drive call; a message containing this text gets No.
            answers["neuložené soubory"] = f => f.DialogResult = DialogResult.No;
            IEmbedModule module = new SkenovaniModule();
            // Sign-in and the recovery question run as modal dialogs inside this call, answered by
            // the timer.
            UserControl ctl = module.CreateUserControl("skin");
            try
            {
                action();
            }
            finally
            {
                // Done in finally, so the control is disposed even when the action throws; the
                // timer is disposed after it, so dialogs raised during disposal still get answers.
                module.DisposeUserControl(ctl);
                timer.Dispose();
            }
            // Checked after cleanup; the message list shows which dialogs were seen.
            Assert.False(timedOut, "a dialog was left open: " + string.Join(" | ", messages));
        }

        static void Press(string button)
        {
            // First throws if no menu button has exactly this display name.
            AACMenu.Instance.MenuPages.SelectMany(p => p.MenuPageGroups).SelectMany(g => g.MenuItems)
                .OfType<AACMenuItemButton>().First(b => b.DisplayName == button).RaiseMenuItemClick(null, EventArgs.Empty);
        }

        /// <summary>A left click on a grid cell, as the mouse gives it.</summary>
        static void Click(DataGridView grid, int column, int row)
        {
            // The cell's visible rectangle; a cell that is not displayed gives an empty one, and
            // the click lands at 0,0.
            Rectangle cell = grid.GetCellDisplayRectangle(column, row, false);
            MouseEventArgs e = new MouseEventArgs(MouseButtons.Left, 1, cell.X + cell.Width / 2, cell.Y + cell.Height / 2, 0);
            foreach (string handler in new[] { "OnMouseDown", "OnMouseUp", "OnMouseClick" })
                typeof(Control).GetMethod(handler, BindingFlags.Instance | BindingFlags.NonPublic).Invoke(grid, new object[] { e });
        }

        [Fact]
        public void F4SavesOneDocumentThroughTheDialogToTheServer()
        {
            Scans("B_000000001");
            // Fills the content box, then accepts the single-save dialog.
            answers = new Dictionary<string, Action<Form>> { { "frmSendToAthena", f => { Find<TextBox>(f, "txt_Obsah").Text = "Smlouva"; f.AcceptButton.PerformClick(); } } };
            Drive(() => Press("Uložit"));

            XElement stored = Stored().Single();
            // The stored document's operation, name and content, as the server recorded them.
            Assert.Equal("Dokument_New_PisemnostSkenovana_BarCode", (string)stored.Attribute("Operace"));
            Assert.Equal("B_000000001.pdf", (string)stored.Attribute("DisplayName"));
            Assert.Equal("Smlouva", (string)stored.Attribute("Obsah"));
            // The stored file is read as text; a PDF starts with "%PDF".
            Assert.StartsWith("%PDF", File.ReadAllText(Path.Combine(data, (string)stored.Attribute("Soubor"))));
            Assert.False(Directory.Exists(Path.Combine(images, "B_000000001")));   // DeleteAfterSave
        }

        [Fact]
        public void F4SavesABatchOfTwoWithSecurityFeaturesAndConfirms()
        {
            Scans("B_000000001", "B_000000010");
            answers = new Dictionary<string, Action<Form>>
            {
                { "frmSendToAthenaBatch", f =>
                    {
                        DataGridView grid = Find<DataGridView>(f, "dgvSeznamDokumentu");
                        // The row of the second scan, looked up by its barcode cell.
                        DataGridViewRow attachment = grid.Rows.Cast<DataGridViewRow>().Single(r => (string)r.Cells["ColumnBarCode"].Value == "B_000000010");
                        // Clicking its security-features cell is expected to open
                        // frmZajistovaciPrvky, answered by the next entry.
                        Click(grid, grid.Columns["ColumnZajistovaciPrvky"].Index, attachment.Index);
                        Find<Button>(f, "btn_OK").PerformClick();
                    } },
                { "frmZajistovaciPrvky", f =>
                    {
                        Find<CheckBox>(f, "Razitko").Checked = true;
                        Find<CheckBox>(f, "Jiny").Checked = true;
                        Find<TextBox>(f, "txt_Jiny").Text = "Pečeť";
                        Find<Button>(f, "btn_OK").PerformClick();
                    } },
                { "frmConfirmSentToAthena", f => { Find<CheckBox>(f, "chkOption").Checked = true; Find<Button>(f, "btnOK").PerformClick(); } },
            };
            Drive(() => Press("Uložit"));

            List<XElement> stored = Stored();
            Assert.Equal(new[] { "B_000000001.pdf", "B_000000010.pdf" }, stored.Select(d => (string)d.Attribute("DisplayName")).OrderBy(n => n));
            XElement attachment = stored.Single(d => (string)d.Attribute("Priloha") == "B_000000010");
            Assert.Equal("Dokument_New_PrilohaSkenovana_BarCode", (string)attachment.Attribute("Operace"));
            // Pairs of type and description, sorted; the Razitko feature has an empty description.
            Assert.Equal(new[] { "Jiny:Pečeť", "Razitko:" }, attachment.Elements("OchrannyPrvek").Select(p => p.Attribute("Typ").Value + ":" + p.Attribute("Popis").Value).OrderBy(p => p));
            Assert.Contains("Dokument_New_PisemnostSkenovana_BarCode", stored.Select(d => (string)d.Attribute("Operace")));
            // "Don't show again" is kept in the release, without a second node for it.
            XmlNodeList releases = Config().SelectNodes("configdata/releases/release[@key='Athena']");
            Assert.Equal("0", releases.Cast<XmlNode>().Single().SelectSingleNode("showSentToAthena").InnerText);
        }

        [Fact]
        public void F4BatchRowWithAChangedZpusobIsStoredWithItsValue()
        {
            XmlDocument config = Config();
            // Saved to the file before Drive creates the control.
            Set(config, "configdata/releases/release[@key='Athena']/setPisemnostEC", "1");
            config.Save(configFile);
            Scans("B_000000001", "B_000000002");
            answers = new Dictionary<string, Action<Form>>
            {
                { "frmSendToAthenaBatch", f =>
                    {
                        DataGridView grid = Find<DataGridView>(f, "dgvSeznamDokumentu");
                        DataGridViewRow row = grid.Rows.Cast<DataGridViewRow>().Single(r => (string)r.Cells["ColumnBarCode"].Value == "B_000000002");
                        int column = grid.Columns["ColumnZpusob"].Index;
                        Click(grid, column, row.Index);
                        Click(grid, column, row.Index);   // the second click opens the cell's combo box
                        ComboBox combo = (ComboBox)grid.EditingControl;
                        combo.SelectedIndex = combo.FindStringExact("Přiskenování");
                        // Clicking another cell moves the grid out of editing the combo box before
                        // OK.
                        Click(grid, grid.Columns["ColumnObsah"].Index, row.Index);
                        Find<Button>(f, "btn_OK").PerformClick();
                    } },
                { "frmConfirmSentToAthena", f => Find<Button>(f, "btnOK").PerformClick() },
            };
            Drive(() => Press("Uložit"));

            // Sorted, so the check does not depend on the order the server stored them.
            Assert.Equal(new[] { "KDoskenovani", "Skenovana" }, Stored().Select(d => (string)d.Attribute("ZpusobSkenovani")).OrderBy(z => z));
        }

        [Fact]
        public void F4RefusesAFileOverTheServersSizeLimitAndKeepsTheScansWhenCancelled()
        {
            XDocument athena = XDocument.Load(Path.Combine(data, "athena.xml"));
            // The size limit is set in the server's copy before Drive starts the server.
            athena.Root.Element("Nastaveni").SetAttributeValue("ULO_MaxVelikostSouboru", "1000");
            athena.Save(Path.Combine(data, "athena.xml"));
            Scans("B_000000001");
            bool kept = false;
            // Both clicks run in one answer: accepting shows the size refusal, which the default
            // handler answers with OK, and only then does Cancel close the dialog.
            answers = new Dictionary<string, Action<Form>> { { "frmSendToAthena", f => { f.AcceptButton.PerformClick(); f.CancelButton.PerformClick(); } } };
            // Checked inside the action, before Drive disposes the control in its finally block.
            Drive(() => { Press("Uložit"); kept = File.Exists(Path.Combine(images, "B_000000001", "001.png")); });

            Assert.Empty(Stored());
            Assert.Contains(messages, m => m.Contains("Překročení maximální velikosti"));
            Assert.True(kept);   // DeleteAfterSave only after a save
        }

        [Fact]
        public void F5ConvertsOneDocumentWithAReportAndItLandsAsAConversion()
        {
            Scans("B_000000001");
            // Confirms the single conversion dialog with its OK button.
            answers = new Dictionary<string, Action<Form>> { { "frmConvertToDigitalForm", f => Find<Button>(f, "btn_OK").PerformClick() } };
            Drive(() => Press("Uložit s protokolem"));

            XElement stored = Stored().Single();
            Assert.Equal("Dokument_New_PrevodDoElektronickeFormy_Pisemnost_BarCode", (string)stored.Attribute("Operace"));
            Assert.Equal("B_000000001.pdf", (string)stored.Attribute("DisplayName"));
            // The message expected after the conversion is found among the message boxes seen.
            Assert.Contains(messages, m => m.Contains("převeden z analogové do elektronické formy"));
            Assert.False(File.Exists(Path.Combine(Path.GetTempPath(), "Skenovna2", "B_000000001.pdf")));   // the temp file is gone
        }

        [Fact]
        public void F5CancelledKeepsTheScans()
        {
            Scans("B_000000001");
            bool kept = false;
            // Cancels the conversion dialog at once, so nothing is sent.
            answers = new Dictionary<string, Action<Form>> { { "frmConvertToDigitalForm", f => f.CancelButton.PerformClick() } };
            Drive(() => { Press("Uložit s protokolem"); kept = File.Exists(Path.Combine(images, "B_000000001", "001.png")); });

            Assert.Empty(Stored());
            Assert.True(kept);
        }

        [Fact]
        public void F5ConvertsABatchOfTwoAndKeepsTheConfirmationChoiceInTheRelease()
        {
            Scans("B_000000001", "B_000000010");
            answers = new Dictionary<string, Action<Form>>
            {
                { "frmSendToAthenaBatch", f => Find<Button>(f, "btn_OK").PerformClick() },
                { "frmConfirmSentToAthena", f => { Find<CheckBox>(f, "chkOption").Checked = true; Find<Button>(f, "btnOK").PerformClick(); } },
            };
            Drive(() => Press("Uložit s protokolem"));

            // The main document and the attachment each get a conversion operation, compared in
            // sorted order.
            Assert.Equal(new[] { "Dokument_New_PrevodDoElektronickeFormy_Pisemnost_BarCode", "Dokument_New_PrevodDoElektronickeFormy_Priloha_BarCode" },
                         Stored().Select(d => (string)d.Attribute("Operace")).OrderBy(o => o));
            XmlNodeList releases = Config().SelectNodes("configdata/releases/release[@key='Athena']");
            Assert.Equal("0", releases.Cast<XmlNode>().Single().SelectSingleNode("showSentToAthena").InnerText);
        }

        [Fact]
        public void F5RetryAfterARefusalBuildsTheFileAgain()
        {
            Scans("B_000000004");   // the server lets only another position add to it
            // Each OK click is expected to be refused by the server with a message box, answered
            // OK by default, before Cancel closes the dialog.
            answers = new Dictionary<string, Action<Form>> { { "frmConvertToDigitalForm", f => { Find<Button>(f, "btn_OK").PerformClick(); Find<Button>(f, "btn_OK").PerformClick(); f.CancelButton.PerformClick(); } } };
            Drive(() => Press("Uložit s protokolem"));

            // The test expects two refusals, one per OK click.
            Assert.Equal(2, messages.Count(m => m.StartsWith("Nemáte právo přidat")));
            Assert.Empty(Stored());
        }
    }
}
