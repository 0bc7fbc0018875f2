/*
 * Checks the scanning module's sign-in, status bar, localisation and barcode handling against a
 * separate Athena server process. Each test gets a free loopback port and its own copy of
 * athena.xml. config.xml in the output folder is edited in place to point at that port and is
 * written back in Dispose. Start creates the module's control as the host does, while a Dialogs
 * timer answers the modal dialogs from a queue. The assertions then read static state on
 * CtlSkenovna2 and the menu and status bar singletons. Those statics outlive a test instance, so
 * the constructor and Dispose reset them.
 */
using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.IO;
using System.Linq;
using System.Net;
using System.Net.Sockets;
using System.Reflection;
using System.Threading;
using System.Windows.Forms;
using System.Xml;
using SyraLia.Skenovna2;
using Xunit;

namespace SyraLia.Tests
{
    /// <summary>
    /// Sign-in, positions, localisation and barcode checks of the scanning module against the Athena stand-in
    /// (stubs/AthenaServer), which each test starts on a free loopback port with a copy of its sample data.
    /// The module's modal dialogs are answered by <see cref="Dialogs"/>.
    /// </summary>
    public class AthenaSignInTests : IDisposable
    {
        /// <summary>
        /// Answers the modal dialogs in order from a WinForms timer, which their own message loop runs. A dialog that
        /// the next answer is not meant for, or any dialog after the time limit, is cancelled, so a test can't hang.
        /// Each dialog is recorded once per tick while it is open, so a test looks for what it expects with Contains.
        /// </summary>
        class Dialogs : IDisposable
        {
            /// <summary>
            /// A WinForms timer ticks on this thread's message loop, which a modal dialog's own
            /// loop keeps running, so answers arrive while ShowDialog blocks the test.
            /// </summary>
            readonly System.Windows.Forms.Timer timer = new System.Windows.Forms.Timer { Interval = 50 };
            readonly Queue<KeyValuePair<string, Action<Form>>> answers = new Queue<KeyValuePair<string, Action<Form>>>();
            /// <summary>
            /// Fixed when the Dialogs object is built, so the 60 s limit counts from construction,
            /// not from the first dialog.
            /// </summary>
            readonly DateTime deadline = DateTime.Now.AddSeconds(60);
            /// <summary>Each dialog seen: its title, then a message box's text or the form's name.</summary>
            public readonly List<string> Seen = new List<string>();

            public Dialogs(params KeyValuePair<string, Action<Form>>[] steps)
            {
                // Answers are used in the order given, each one only once.
                foreach (KeyValuePair<string, Action<Form>> a in steps) answers.Enqueue(a);
                timer.Tick += delegate
                {
                    // Takes the last visible modal form in OpenForms; with no dialog open, the
                    // tick does nothing.
                    Form form = Application.OpenForms.Cast<Form>().LastOrDefault(f => f.Visible && f.Modal);
                    if (form == null) return;
                    // The private field msgbox_text is read by reflection; a form that has it
                    // counts as a message box and records its text, and any other form records and
                    // matches by its Name.
                    FieldInfo text = form.GetType().GetField("msgbox_text", BindingFlags.Instance | BindingFlags.NonPublic);
                    Seen.Add(form.Text + ": " + (text == null ? form.Name : (string)text.GetValue(form)));
                    string name = text == null ? form.Name : "MessageBox";
                    // The queue is not advanced on a mismatch, so the answer at its head keeps
                    // waiting for the dialog it names; for example with SignIn, Ok, Storno the
                    // first answer fits only frmAuthentication.
                    if (answers.Count == 0 || answers.Peek().Key != name || DateTime.Now > deadline) { form.DialogResult = DialogResult.Cancel; return; }
                    // answered after this tick: a message box that the answer opens must not run inside the timer's tick
                    Action<Form> answer = answers.Dequeue().Value;
                    form.BeginInvoke((MethodInvoker)(() => answer(form)));
                };
                timer.Start();
            }

            /// <summary>
            /// Answering stops only when the timer is disposed, so Start's using block limits it to
            /// the creation of the control.
            /// </summary>
            public void Dispose() { timer.Dispose(); }
        }

        static KeyValuePair<string, Action<Form>> SignIn(string user, string password)
        {
            // The key matches the sign-in form's Name; the boxes and the button are direct
            // children of the form, looked up by name.
            return new KeyValuePair<string, Action<Form>>("frmAuthentication", f =>
            {
                f.Controls["txtUserName"].Text = user;
                f.Controls["txtPassword"].Text = password;
                ((Button)f.Controls["btnOK"]).PerformClick();
            });
        }

        static KeyValuePair<string, Action<Form>> BarCode(string code)
        {
            return new KeyValuePair<string, Action<Form>>("frmAddBarCode", f =>
            {
                // Find with searchAll true also reaches controls inside containers on the form.
                f.Controls.Find("tbBarCode", true)[0].Text = code;
                ((Button)f.Controls.Find("btnOK", true)[0]).PerformClick();
            });
        }

        /// <summary>
        /// Accepts whatever message box comes next in the queue.
        /// </summary>
        static readonly KeyValuePair<string, Action<Form>> Ok = new KeyValuePair<string, Action<Form>>("MessageBox", f => f.DialogResult = DialogResult.OK);
        /// <summary>
        /// Cancels the sign-in form; the failing tests queue it after Ok for the sign-in form they
        /// expect to be shown again.
        /// </summary>
        static readonly KeyValuePair<string, Action<Form>> Storno = new KeyValuePair<string, Action<Form>>("frmAuthentication", f => f.DialogResult = DialogResult.Cancel);

        /// <summary>Log target of the tests, in place of the host's log plug-in (logging is on when HKLM says so).</summary>
        class LogSink : ILogPlugin
        {
            public PluginInfo GetPluginInfo() { return new PluginInfo("TestLog", "TestLog"); }
            public void Log(string Message, Logging.LogSeverity Level) { }
            public void Log(string Message, Logging.LogSeverity Level, ref string FileName) { }
            /// <summary>
            /// Only this overload sets anything: it returns the temp folder as Directory. The other
            /// overloads do nothing.
            /// </summary>
            public void Log(string Message, Logging.LogSeverity Level, ref string FileName, ref string Directory) { Directory = Path.GetTempPath(); }
            public void Log(string Message, Logging.LogSeverity Level, Logging.AthnenaSoapConnectorSettings SoapConnectorSettings, ref string FileName, ref string Directory) { }
        }

        /// <summary>
        /// The module assembly's folder, which holds config.xml and sample-athena.
        /// </summary>
        readonly string binDir = Path.GetDirectoryName(typeof(global::Skenovna2).Assembly.Location);
        /// <summary>
        /// A GUID in the name keeps each instance's athena.xml apart from any other run.
        /// </summary>
        readonly string data = Path.Combine(Path.GetTempPath(), "AthenaSignInTests-" + Guid.NewGuid().ToString("N"));
        /// <summary>
        /// The original text of config.xml; SetConfig edits that shared file in place, and Dispose
        /// writes this text back.
        /// </summary>
        readonly string configText;
        /// <summary>Document folders a test makes in the module's temp folder, removed at the end.</summary>
        readonly List<string> documents = new List<string>();
        /// <summary>
        /// Chosen once and used for both the soapurl setting and the server's start.
        /// </summary>
        readonly int port;
        /// <summary>
        /// Stays null unless StartServer runs; ARefusedConnectionIsRecognisedUnderMono never starts
        /// it, so sign-in meets a closed port.
        /// </summary>
        Process server;
        CtlSkenovna2 ctl;

        public AthenaSignInTests()
        {
            port = StandInServers.FreePort();
            Directory.CreateDirectory(data);
            File.Copy(Path.Combine(binDir, "sample-athena", "athena.xml"), Path.Combine(data, "athena.xml"));

            configText = File.ReadAllText(Path.Combine(binDir, "config.xml"));
            // Sign-in is on, the connector is at this test's port, and the stored position ID is
            // 0.
            SetConfig("authentication", "1");
            SetConfig("soapurl", "http://127.0.0.1:" + port + "/AthenaConnector");
            SetConfig("userPoziceID", "0");
            // the module keeps its localisation texts in a static list: empty it, so this test's sign-in fills it
            ((System.Collections.IDictionary)typeof(CtlSkenovna2).Assembly.GetType("SyraLia.Skenovna2.Utils").GetField("LocalizationList").GetValue(null)).Clear();
            Aspose.LicenseStandIn.Accept = true;
            // Replaces the host's log plug-ins with LogSink; Dispose sets them back to null.
            SupportPlugins.Instance.LogPlugins = new ILogPlugin[] { new LogSink() };
            // Both singletons are disposed before the module runs; Positions and UserButton use
            // Single, which throws unless exactly one matching item is present.
            AACMenu.Instance.Dispose();
            AACStatusBar.Instance.Dispose();
        }

        public void Dispose()
        {
            Aspose.LicenseStandIn.Accept = false;
            SupportPlugins.Instance.LogPlugins = null;
            // Static sign-in state is reset so the next test instance does not start as signed in.
            CtlSkenovna2.IsLogIn = false;
            CtlSkenovna2.AthenaConnector = null;
            CtlSkenovna2.AppInfo = null;
            if (ctl != null) ctl.Dispose();
            // WaitForExit after Kill, so the process has exited before its data folder is deleted
            // below.
            if (server != null) { server.Kill(); server.WaitForExit(); }
            File.WriteAllText(Path.Combine(binDir, "config.xml"), configText);
            // Only folders that were actually created are removed; a test that failed early may
            // not have made its document.
            foreach (string folder in documents.Where(Directory.Exists)) Directory.Delete(folder, true);
            Directory.Delete(data, true);
        }

        /// <summary>
        /// Loads, changes and saves the file on every call; a name without a settings node makes
        /// SelectSingleNode return null and throws a NullReferenceException.
        /// </summary>
        void SetConfig(string name, string value)
        {
            string file = Path.Combine(binDir, "config.xml");
            XmlDocument config = new XmlDocument();
            config.Load(file);
            config.SelectSingleNode("configdata/settings/" + name).InnerText = value;
            config.Save(file);
        }

        void StartServer()
        {
            // Passes the port and this test's data folder, so the server reads the copied and
            // possibly edited athena.xml.
            server = StandInServers.Start("AthenaServer.exe", "athena", port, data);
        }

        /// <summary>Loads the module as the host does, answering its dialogs.</summary>
        Dialogs Start(params KeyValuePair<string, Action<Form>>[] answers)
        {
            // The Dialogs object is disposed on return, which stops answering, but its Seen list
            // stays readable for the caller.
            using (Dialogs dialogs = new Dialogs(answers))
            {
                // The sign-in and any message boxes run modally inside CreateUserControl, so the
                // timer answers them during this call.
                ctl = (CtlSkenovna2)((IEmbedModule)new global::Skenovna2().GetModuleInfos()[0].Module).CreateUserControl("skin");
                return dialogs;
            }
        }

        static List<T> StatusBar<T>() where T : AACMenuItem
        {
            return AACStatusBar.Instance.StatusBarItems.OfType<T>().ToList();
        }

        /// <summary>
        /// The single combo box in the status bar, holding the user's positions.
        /// </summary>
        static AACMenuItemComboBox Positions { get { return StatusBar<AACMenuItemComboBox>().Single(); } }

        /// <summary>
        /// Display name of the single status bar button, which shows the signed-in user.
        /// </summary>
        static string UserButton { get { return StatusBar<AACMenuItemButton>().Single().DisplayName; } }

        [Fact]
        public void SignInShowsTheUserAndListsTheirPositions()
        {
            StartServer();
            // Only the sign-in form is answered, so any other dialog is cancelled.
            Start(SignIn("novak", "heslo"));

            Assert.True(CtlSkenovna2.IsLogIn);
            Assert.Equal("Jan Novák", UserButton);
            // The test expects both positions, with the first selected and the combo box visible.
            Assert.Equal(new[] { "Podatelna", "Spisovna" }, Positions.Items.Select(i => i.DisplayName));
            Assert.Equal(AACMenuItemVisibility.Always, Positions.Visibility);
            Assert.Equal("Podatelna", Positions.SelectedItem.DisplayName);
        }

        [Fact]
        public void AWrongPasswordShowsTheCodesMessageAndLeavesTheUserAnonym()
        {
            StartServer();
            // Wrong password, then OK on the error message, then Storno on the sign-in form shown
            // again.
            Dialogs dialogs = Start(SignIn("novak", "spatne"), Ok, Storno);

            // Contains, not Equal, because Seen repeats a dialog on every tick while it is open.
            Assert.Contains("Chyba přihlášení: Chybné přihlašovací údaje", dialogs.Seen);
            Assert.False(CtlSkenovna2.IsLogIn);
            Assert.Equal("Anonym", UserButton);
            Assert.Equal(AACMenuItemVisibility.Never, Positions.Visibility);
        }

        [Fact]
        public void ARefusedConnectionIsRecognisedUnderMono()
        {
            // No server is started, so nothing listens on the configured port.
            Dialogs dialogs = Start(SignIn("novak", "heslo"), Ok, Storno);

            Assert.Contains("Chyba přihlášení: Ke vzdálenému serveru se nelze připojit.", dialogs.Seen);
            Assert.False(CtlSkenovna2.IsLogIn);
        }

        [Fact]
        public void TheStatusBarChangesUserAndPositionAlsoAfterAProfileSwitch()
        {
            StartServer();
            Start(SignIn("svoboda", "tajne"));
            Assert.Equal(new[] { "Spisovna" }, Positions.Items.Select(i => i.DisplayName));

            // A new answerer for the second sign-in, which clicking the user button opens; it is
            // disposed once the click returns.
            using (new Dialogs(SignIn("novak", "heslo")))
                StatusBar<AACMenuItemButton>().Single().RaiseMenuItemClick(null, EventArgs.Empty);
            Assert.Equal("Jan Novák", UserButton);
            Assert.Equal(new[] { "Podatelna", "Spisovna" }, Positions.Items.Select(i => i.DisplayName));

            // a profile switch (here to the same profile) keeps the user's sign-in, so a new position is still signed in
            AACMenuItemDropDownButton profiles = AACMenu.Instance.MenuPages.SelectMany(p => p.MenuPageGroups).SelectMany(g => g.MenuItems)
                .OfType<AACMenuItemDropDownButton>().Single(d => d.DisplayName == "Profily");
            // Picks the first profile through the menu's own handler.
            profiles.ChangeSelectedItemFromMenu(profiles.Items[0], EventArgs.Empty);

            // Single finds the one position whose ID differs from the current AppInfo.ID_Pozice;
            // with two positions, that is the other one.
            AACMenuItem other = Positions.Items.Single(i => i.ID != Convert.ToString(CtlSkenovna2.AppInfo.ID_Pozice));
            Positions.SetSelectedValueFormMenu(new AACComboItem(other), EventArgs.Empty);
            Assert.Equal(other.DisplayName, CtlSkenovna2.AppInfo.DisplayName_Pozice);
            // The choice is saved to config.xml, and Dispose restores the file afterwards.
            Assert.Contains("<userPoziceID>" + other.ID + "</userPoziceID>", File.ReadAllText(Path.Combine(binDir, "config.xml")));
        }

        [Fact]
        public void NewDocumentTakesAKnownBarcodeWithLocalisedTextsAndRefusesAnUnknownOne()
        {
            StartServer();
            Start(SignIn("novak", "heslo"));
            // The first menu button whose name starts with "Nový".
            AACMenuItemButton newDocument = AACMenu.Instance.MenuPages.SelectMany(p => p.MenuPageGroups).SelectMany(g => g.MenuItems)
                .OfType<AACMenuItemButton>().First(b => b.DisplayName.StartsWith("Nový"));

            Dialogs dialogs;
            // Registered before the click, so Dispose removes the folder even if an assertion
            // below fails.
            documents.Add(Path.Combine(Path.GetTempPath(), "Skenovna2", "Images", "B_000000010"));
            // An unknown barcode first, then OK on the warning it raises, then a known barcode.
            using (dialogs = new Dialogs(BarCode("B_000000099"), Ok, BarCode("B_000000010")))
                newDocument.RaiseMenuItemClick(null, EventArgs.Empty);

            Assert.Contains("Varování: Čárový kód je ve špatném formátu!", dialogs.Seen);
            TreeView tree = (TreeView)ctl.Controls.Find("treeViewLayout", true)[0];
            // Looks for the document's node among the children of the tree's first root node.
            TDocument doc = (TDocument)((ScanTreeNode)tree.Nodes[0].Nodes.Cast<TreeNode>().Single(n => n.Text == "B_000000010")).ScanItem;
            Assert.Equal(TDocument.DocumentType.Attachment, doc.Type);
            // the localised word from the server ("Pisemnost_2pad" = "Zásilky")
            Assert.StartsWith("Příloha zásilky", doc.ToolTip);
        }

        [Fact]
        public void WithoutTheServerLookupSeparationFollowsTheAdminMask()
        {
            XmlDocument athena = new XmlDocument();
            athena.Load(Path.Combine(data, "athena.xml"));
            ((XmlElement)athena.SelectSingleNode("Athena/Nastaveni")).SetAttribute("SET_BarcodeIdentifikator", "0");
            athena.Save(Path.Combine(data, "athena.xml"));
            StartServer();
            Start(SignIn("novak", "heslo"));

            List<string> found = new List<string>();
            documents.Add(Path.Combine(Path.GetTempPath(), "Skenovna2", "Images", "B_000000077"));
            CtlSkenovna2.Separator.OnDocumentAdd += d => found.Add(d.BarCode);
            // Of the four barcodes, only B_000000077 is expected through; the others differ from
            // it in prefix or number of digits.
            Assert.True(CtlSkenovna2.Separator.Separate(new[] { "B_12345", "X_000000001", "B_0000000012", "B_000000077" }));

            Assert.Equal(new[] { "B_000000077" }, found);
        }
    }
}
