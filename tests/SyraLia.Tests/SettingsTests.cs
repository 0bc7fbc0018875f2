/*
 * Exercises the scanning module's settings against the real config.xml beside the module assembly
 * and the log values under LocalMachine. The constructor saves both and turns authentication off;
 * Dispose writes them back. Tests create the control directly and open its settings dialogs
 * through private ribbon handlers by reflection. Drive's 200 ms UI timer hands each newly shown
 * modal form to the next step while the handler blocks in its modal loop. Results are checked by
 * reloading config.xml with XPath, reading the registry or building a new ConfigManager. One test
 * runs the host program in a child process through RestartRun, which logs each step to a marker
 * file.
 */
using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Windows.Forms;
using System.Xml;
using Microsoft.Win32;
using SyraLia.Skenovna2;
using Xunit;

namespace SyraLia.Tests
{
    /// <summary>
    /// The scanning module's settings: frmSettings opened from the control's ribbon handlers, the
    /// profile menu, the config upgrade at start and the log settings in the registry. Run as root, the module
    /// takes the administrator's path: its config is config.xml beside the assembly.
    /// </summary>
    public class SettingsTests : IDisposable
    {
        /// <summary>
        /// Registry key under LocalMachine holding the module's log settings. The five values below
        /// are saved before each test and restored after it.
        /// </summary>
        const string LogKey = @"Software\FenvoNor\Athena\AthenaSettings\Settings\SyraLia\Skenovna";
        static readonly string[] LogValues = { "PouzivatLogovani", "PouzivatLogovaniSoap", "LogSeverity", "PocetLogSouboru", "LogMaximalSize" };
        readonly string binDir = Path.GetDirectoryName(typeof(global::Skenovna2).Assembly.Location);
        readonly string configPath;
        readonly byte[] oldConfig;
        /// <summary>
        /// Holds null for a value that was absent before the test, so Dispose deletes that value
        /// rather than writing null.
        /// </summary>
        readonly Dictionary<string, object> oldLog = new Dictionary<string, object>();
        CtlSkenovna2 ctl;

        public SettingsTests()
        {
            configPath = Path.Combine(binDir, "config.xml");
            oldConfig = File.ReadAllBytes(configPath);
            // CreateSubKey opens the key or creates it, and GetValue returns null for a missing
            // name.
            using (RegistryKey key = Registry.LocalMachine.CreateSubKey(LogKey))
                foreach (string name in LogValues) oldLog[name] = key.GetValue(name);
            // No sign-in to the Athena server at start in these tests.
            XmlDocument config = Load();
            config.SelectSingleNode("configdata/settings/authentication").InnerText = "0";
            config.Save(configPath);
            AACMenu.Instance.Dispose();
            AACStatusBar.Instance.Dispose();
        }

        public void Dispose()
        {
            // Closes the control made by Open before the config file is put back.
            if (ctl != null) ctl.Close();
            SupportPlugins.Instance.LogPlugins = null;
            Aspose.LicenseStandIn.Accept = false;
            // Restored byte for byte from the copy taken in the constructor.
            File.WriteAllBytes(configPath, oldConfig);
            // Values that did not exist before are removed; DeleteValue with false does not throw
            // when the value is already missing. The others are written back.
            using (RegistryKey key = Registry.LocalMachine.CreateSubKey(LogKey))
                foreach (string name in LogValues)
                    if (oldLog[name] == null) key.DeleteValue(name, false); else key.SetValue(name, oldLog[name]);
        }

        /// <summary>
        /// Loads the file fresh on each call, so assertions see what the module last wrote.
        /// </summary>
        XmlDocument Load()
        {
            XmlDocument doc = new XmlDocument();
            doc.Load(configPath);
            return doc;
        }

        /// <summary>
        /// A path that matches nothing gives a NullReferenceException, which fails the test.
        /// </summary>
        string Text(string xpath) { return Load().SelectSingleNode(xpath).InnerText; }

        void Open()
        {
            // The control is created directly with new, not through the plug-in loader, so the
            // licence switch and log plug-ins are set here first.
            Aspose.LicenseStandIn.Accept = true;
            // The host's own log plug-in, as its boot stage sets it.
            SupportPlugins.Instance.LogPlugins = new ILogPlugin[] { new SyraLiaBootPluginLoader.LogPlugin() };
            ctl = new CtlSkenovna2();
        }

        static object Get(object o, string name)
        {
            // Walks the base types as well, because GetField on a derived type does not return
            // private fields declared in a base class. Throws MissingFieldException when no level
            // has the name.
            for (Type t = o.GetType(); t != null; t = t.BaseType)
            {
                FieldInfo f = t.GetField(name, BindingFlags.Instance | BindingFlags.Static | BindingFlags.NonPublic | BindingFlags.Public);
                if (f != null) return f.GetValue(o);
            }
            throw new MissingFieldException(o.GetType().Name, name);
        }

        static object Call(object o, string name, params object[] args)
        {
            // Searches only the runtime type, public or not, instance or static. A missing name
            // gives null and then a NullReferenceException at Invoke.
            return o.GetType().GetMethod(name, BindingFlags.Instance | BindingFlags.Static | BindingFlags.NonPublic | BindingFlags.Public).Invoke(o, args);
        }

        /// <summary>Clicks a button through its own Click handler: "Použít", OK.</summary>
        static void Click(object owner, string handler) { Call(owner, handler, owner, EventArgs.Empty); }

        /// <summary>OK of the dialog, run after the timer's tick, so that the dialogs it opens still get ticks.</summary>
        static void OkLater(Form frm) { frm.BeginInvoke((Action)(() => Click(frm, "btnOK_Click"))); }

        /// <summary>Picks a page on the left the way the user does (the handlers act only on a focused button).</summary>
        static void Page(Form frm, string radio)
        {
            RadioButton rb = (RadioButton)Get(frm, radio);
            rb.Focus();
            rb.Checked = true;
        }

        /// <summary>
        /// Runs open() (which shows modal dialogs) while a timer hands each new dialog to the next step; a
        /// message box is answered with the DialogResult its step returns. Dialogs still open after 60 s are
        /// closed so that nothing hangs, and the test fails.
        /// </summary>
        static void Drive(Action open, params Func<Form, DialogResult?>[] steps)
        {
            // Index of the next step. Each step runs once, for the first modal form not seen
            // before.
            int next = 0;
            // Forms already handed to a step, so a dialog that stays open across ticks is not also
            // given the following step.
            List<Form> seen = new List<Form>();
            Dictionary<Form, DialogResult> answers = new Dictionary<Form, DialogResult>();
            // Exceptions from steps and from the timeout, rethrown after open returns so they fail
            // the test on its own thread. Only the first is thrown.
            List<Exception> errors = new List<Exception>();
            Stopwatch clock = Stopwatch.StartNew();
            // A Windows Forms timer, so ticks run on the UI thread inside the modal loops that
            // open starts.
            Timer timer = new Timer { Interval = 200 };
            timer.Tick += delegate
            {
                Form top = Application.OpenForms.Cast<Form>().LastOrDefault(f => f.Visible && f.Modal);
                // After 60 s, every modal form gets Cancel on each tick until open returns, and
                // another timeout is recorded each time.
                if (clock.Elapsed.TotalSeconds > 60)
                {
                    errors.Add(new TimeoutException("dialog left open: " + (top == null ? "?" : top.Text)));
                    // ToList copies the list first, because forms closing can change OpenForms
                    // while it is being read.
                    foreach (Form f in Application.OpenForms.Cast<Form>().Where(f => f.Modal).ToList()) f.DialogResult = DialogResult.Cancel;
                    return;
                }
                // An answer given while the box is still being shown can be reset by it: given again until it closes.
                foreach (KeyValuePair<Form, DialogResult> given in answers.Where(a => a.Key.Visible).ToList()) given.Key.DialogResult = given.Value;
                // When nothing new is on top, the tick only re-applies earlier answers.
                if (top == null || seen.Contains(top)) return;
                seen.Add(top);
                // Mono may raise FormClosing twice, so the last question can come again: same answer.
                if (next >= steps.Length) { if (answers.Count > 0) top.DialogResult = answers[top] = answers.Last().Value; return; }
                try
                {
                    // A step returns null when it acts itself, as the settings steps do through
                    // OkLater. A returned value becomes the form's DialogResult, which closes the
                    // modal form.
                    DialogResult? answer = steps[next++](top);
                    if (answer.HasValue) top.DialogResult = answers[top] = answer.Value;
                }
                catch (Exception ex) { errors.Add(ex); top.DialogResult = DialogResult.Cancel; }
            };
            timer.Start();
            // open blocks until its modal dialogs close. The timer is stopped and disposed even if
            // open throws.
            try { open(); }
            finally { timer.Stop(); timer.Dispose(); }
            if (errors.Count > 0) throw errors[0];
            // Every step must have been used, so a dialog that never appeared fails here.
            Assert.Equal(steps.Length, next);
        }

        [Fact]
        public void ProfileCreatedSelectedAndDeletedIsWrittenToAndReadBackFromTheConfigFile()
        {
            Open();
            Drive(() => Click(ctl, "buttonAddProfile_Click"), frm =>
            {
                ((Control)Get(frm, "txtProfileName")).Text = "Profil 8";
                ((Control)Get(frm, "txtProfileKey")).Text = "P8";
                ((Control)Get(frm, "txtLocalPath")).Text = "/tmp/p8";
                ((ComboBox)Get(frm, "cmbProfileShortCut")).SelectedValue = "F9";
                OkLater(frm);
                return null;
            });
            // Adding makes the new profile active and the Import profile inactive in the file.
            Assert.Equal("true", Load().SelectSingleNode("//profile[@key='P8']/@isActive").Value);
            Assert.Equal("false", Load().SelectSingleNode("//profile[@key='Import']/@isActive").Value);
            Assert.Equal("/tmp/p8", Text("//profile[@key='P8']/tempPath"));
            Assert.Equal("F9", Text("//profile[@key='P8']/shortKey"));

            // The ribbon's profile menu switches back to Import.
            AACMenuItemDropDownButton menu = (AACMenuItemDropDownButton)Get(ctl, "ddb_Profiles");
            AACMenuItem import = menu.Items.Single(i => ((ProfileConfig)i.Value).Key == "Import");
            // Calls the menu handler with the Import item as sender, as choosing it in the ribbon
            // does.
            Call(ctl, "profileComboBox_SelectedValueChanged", import, EventArgs.Empty);
            // A new ConfigManager reads the file again, so this checks what was saved.
            Assert.Equal("Import", new ConfigManager().Profiles.ActiveProfile.Key);

            // Deleting removes the active profile (back to P8 first) and makes the remaining one active.
            AACMenuItem p8 = menu.Items.Single(i => ((ProfileConfig)i.Value).Key == "P8");
            Call(ctl, "profileComboBox_SelectedValueChanged", p8, EventArgs.Empty);
            // The removal's confirmation box is answered Yes.
            Drive(() => Click(ctl, "buttonRemoveProfile_Click"), box => DialogResult.Yes);
            Assert.Null(Load().SelectSingleNode("//profile[@key='P8']"));
            ConfigManager read = new ConfigManager();
            Assert.Equal("Import", read.Profiles.ActiveProfile.Key);
            // Only the Import profile remains.
            Assert.Single(read.Profiles);
        }

        [Fact]
        public void ScannerAndImagePagesStoreTheirValuesOnOk()
        {
            Open();
            Drive(() => Click(ctl, "buttonEditProfile_Click"), frm =>
            {
                Page(frm, "rb2_Scanner");
                object scanner = Get(frm, "Scanner");
                ((Control)Get(scanner, "txtScannerName")).Text = "Import 8";
                ((ComboBox)Get(Get(scanner, "ucImportSetup"), "cmbImportType")).SelectedValue = CtlSkenovna2.KeyImportType.PDF;
                // The scanner page's own OK stores that page before the dialog's OK runs.
                Click(scanner, "btnOK_Click");
                object image = Get(frm, "ucImage");
                ((RadioButton)Get(image, "rb_Rotate90")).Checked = true;
                ((NumericUpDown)Get(image, "num_Sensitivity")).Value = 70;
                Click(image, "btn_OK_Click");
                OkLater(frm);
                return null;
            });
            Assert.Equal("Import 8", Load().SelectSingleNode("//scanner[@key='Import']/@name").Value);
            Assert.Equal("PDF", Text("//scanner[@key='Import']/import"));
            // The steps leave quality and deleteFile untouched, so these values come through
            // unchanged.
            Assert.Equal("VYS", Text("//scanner[@key='Import']/quality"));
            Assert.Equal("0", Text("//scanner[@key='Import']/deleteFile"));
            // rb_Rotate90 is written as 90, and the sensitivity 70 as 70.
            Assert.Equal("90", Text("//scanner[@key='Import']/rotate"));
            Assert.Equal("70", Text("//scanner[@key='Import']/sensitive"));
        }

        [Fact]
        public void SeparatorAndOutputPagesStoreTheirValuesOnOk()
        {
            Open();
            Drive(() => Click(ctl, "buttonEditProfile_Click"), frm =>
            {
                Page(frm, "rb3_Separator");
                object separator = Get(frm, "Separator");
                ((CheckBox)Get(separator, "chb_AreaRightBottom")).Checked = false;
                ((CheckBox)Get(separator, "chb_SearchMirroded")).Checked = true;
                Click(separator, "btnOK_Click");
                Page(frm, "rb4_Release");
                object release = Get(frm, "Release");
                ((ComboBox)Get(release, "cmbDocumentType")).SelectedIndex = 1;
                ((CheckBox)Get(release, "chb_DeleteAfterSave")).Checked = true;
                Click(release, "btnOK_Click");
                OkLater(frm);
                return null;
            });
            // With bottom-right cleared, the other three quarters remain, each followed by a |
            // separator.
            Assert.Equal("TopLeftQuarter|TopRightQuarter|BottomLeftQuarter|", Text("//separate[@key='BarcodeRecognize']/area"));
            Assert.Equal("1", Text("//separate[@key='BarcodeRecognize']/searchMirrored"));
            // Index 1 of the document type list is a TIFF entry.
            Assert.StartsWith("TIFF", Text("//release[@key='ToDisk']/docType"));
            Assert.Equal("1", Text("//release[@key='ToDisk']/deleteAfterSave"));
            // showSentToAthena is not set on these pages; it is expected to be 1.
            Assert.Equal("1", Text("//release[@key='ToDisk']/showSentToAthena"));
        }

        [Fact]
        public void ANewOutputChosenOnTheProfilePageIsSavedAndTheShortcutSurvivesThePageSwitch()
        {
            Open();
            Drive(() => Click(ctl, "buttonEditProfile_Click"), frm =>
            {
                Page(frm, "rb4_Release");
                object release = Get(frm, "Release");
                ((ComboBox)Get(release, "cmbReleaseClass")).SelectedValue = "TReleaseInteractiveApplicationUpload";
                // A new output of the upload class is made from the selected class, then named and
                // keyed Upload before its OK.
                Click(release, "btnNew_Click");
                ((Control)Get(release, "txtReleaseName")).Text = "Nahrání";
                ((Control)Get(release, "txtReleaseKey")).Text = "Upload";
                Click(release, "btnOK_Click");
                Page(frm, "rb1_Profile");
                ComboBox output = (ComboBox)Get(frm, "cmbRelease");
                output.Focus();
                // Choosing another entry first and then the new output makes two selection changes
                // on the focused box.
                output.SelectedIndex = output.FindStringExact("Interaktivně na disk");
                output.SelectedIndex = output.FindStringExact("Nahrání");
                OkLater(frm);
                return null;
            });
            Assert.Equal("Upload", Text("//profile[@key='Import']/releaseKey"));
            // The profile's shortcut is still F11 after the switch to the profile page.
            Assert.Equal("F11", Text("//profile[@key='Import']/shortKey"));
        }

        [Fact]
        public void AdministrationAndHotKeyPagesStoreTheirValuesAndLogSettingsLandWhereUtilsAndTheLogPluginReadThem()
        {
            Open();
            // Receives the title of the message box that the second step answers.
            string answered = null;
            Drive(() => Click(ctl, "buttonEditProfile_Click"), frm =>
            {
                Page(frm, "rb5_Administration");
                object admin = Get(frm, "Administration");
                ((CheckBox)Get(admin, "chb_ShowSentToAthena")).Checked = false;
                ((Control)Get(admin, "txtBarCodeMask")).Text = "C_######";
                ctlLogAdminView log = (ctlLogAdminView)Get(admin, "uc_LogAdmin");
                // The log settings are set through the view's properties rather than its controls.
                log.PouzitLogovani = true;
                log.LogSeveritySelect = Logging.LogSeverity.Debug;
                log.PocetLogSouboru = 7;
                log.MaxVelikostSouboruLogu = 333;
                ((CheckBox)Get(Get(frm, "ucHotKeys"), "chb_HotKeyInName")).Checked = true;
                OkLater(frm);
                return null;
            }, box => { answered = box.Text; return DialogResult.No; });

            // The box opened by OK was answered No, so nothing restarts in this test.
            Assert.Equal("Informace", answered);
            // The steps do not set thumbnails; the file is expected to hold 1.
            Assert.Equal("1", Text("configdata/settings/thumbnails"));
            Assert.Equal("C_######", Text("configdata/settings/barcodemask"));
            Assert.Equal("1", Text("configdata/settings/hotKeyInButtonName"));
            Assert.Equal("0", Text("//release[@key='ToDisk']/showSentToAthena"));
            using (RegistryKey key = Registry.LocalMachine.OpenSubKey(LogKey))
            {
                // Both counts are stored in the registry as strings.
                Assert.Equal("7", key.GetValue("PocetLogSouboru"));
                Assert.Equal("333", key.GetValue("LogMaximalSize"));
            }
            // Utils is found by full name. Its static GetLogSeverity has to return the level just
            // saved.
            Type utils = typeof(CtlSkenovna2).Assembly.GetType("SyraLia.Skenovna2.Utils");
            Assert.Equal(Logging.LogSeverity.Debug, utils.GetMethod("GetLogSeverity").Invoke(null, null));
            // With these settings, the host's log plug-in logs Debug but not SOAP.
            Assert.True(SyraLiaBootPluginLoader.LogPlugin.IsLogged(Logging.LogSeverity.Debug));
            Assert.False(SyraLiaBootPluginLoader.LogPlugin.IsLogged(Logging.LogSeverity.SOAP));
        }

        [Fact]
        public void AButtonSavedWithoutAHotKeyShowsNoneAndEveryButtonCanStillBeSetToNone()
        {
            // "Není" is saved as "0".
            XmlDocument config = Load();
            // Only btnClearAll's hotkey attribute is changed, before the control is created.
            config.SelectSingleNode("//button[@name='btnClearAll']/@hotkey").Value = "0";
            config.Save(configPath);
            Open();
            Drive(() => Click(ctl, "buttonEditProfile_Click"), frm =>
            {
                DataGridView grid = (DataGridView)Get(Get(frm, "ucHotKeys"), "dgvHotKeys");
                foreach (DataGridViewRow row in grid.Rows)
                    Assert.Contains((List<DictionaryComboItem>)((DataGridViewComboBoxCell)row.Cells["ColumnHotKey"]).DataSource, i => i.DisplayName == "Není");
                // The saved "0" shows as the cell value 0, the none entry.
                Assert.Equal(0, grid.Rows.Cast<DataGridViewRow>().Single(r => (string)r.Cells["ColumnName"].Value == "btnClearAll").Cells["ColumnHotKey"].Value);
                // Cancel closes the settings dialog without storing anything.
                return DialogResult.Cancel;
            });
        }

        /// <summary>
        /// SyraLia started as a program (mono SyraLia.Tests.exe MARKER), behind the licence line. In the first run the
        /// driver opens the module, changes the barcode mask in "Upravit profil" and answers Yes to the restart
        /// question; in the run that the restart starts, it notes that the window is shown and ends. Each step is
        /// written to the marker file.
        /// </summary>
        public static class RestartRun
        {
            /// <summary>
            /// Entry point of the child process. STA because the host's forms run on this thread.
            /// </summary>
            [STAThread]
            public static int Main(string[] args)
            {
                // An empty marker file means the first run. The restarted process finds the lines
                // the first run wrote.
                bool restarted = File.ReadAllText(args[0]).Length > 0;
                File.AppendAllText(args[0], "started\n");
                Aspose.LicenseStandIn.Accept = true;
                // The driver runs on a background thread, so it ends with the process. This thread
                // runs the host's own entry point and its message loop.
                new System.Threading.Thread(() => Drive(args[0], restarted)) { IsBackground = true }.Start();
                typeof(SyraLia.rfMain).Assembly.EntryPoint.Invoke(null, null);
                return 0;
            }

            static T Wait<T>(Func<T> find) where T : class
            {
                // Up to 600 tries 100 ms apart, about 60 s, then a TimeoutException.
                for (int i = 0; i < 600; i++, System.Threading.Thread.Sleep(100))
                {
                    try { T found = find(); if (found != null) return found; }
                    catch (InvalidOperationException) { } // the form list changed while it was read
                }
                throw new TimeoutException();
            }

            static T Visible<T>() where T : Form
            {
                return Wait(() => Application.OpenForms.OfType<T>().FirstOrDefault(f => f.Visible));
            }

            static void Drive(string marker, bool restarted)
            {
                try
                {
                    // In the restarted process, seeing the main window is the whole check, and
                    // Exit(0) ends that process.
                    SyraLia.rfMain main = Visible<SyraLia.rfMain>();
                    if (restarted)
                    {
                        File.AppendAllText(marker, "shown\n");
                        Environment.Exit(0);
                    }
                    // Moduly → Skenovna2, once rfMain's Load has listed the plug-ins.
                    var item = Wait(() => main.Ribbon.Pages[0].Groups[0].ItemLinks.FirstOrDefault(l => l.Item.Tag is global::Skenovna2));
                    // Drive runs off the UI thread, so UI actions go through Invoke on the form's
                    // thread.
                    main.Invoke((Action)(() => item.Item.PerformClick()));
                    // Find walks the control tree on the UI thread. Wait retries until the control
                    // has been created.
                    CtlSkenovna2 ctl = Wait(() => (CtlSkenovna2)main.Invoke((Func<CtlSkenovna2>)(() => Find(main))));
                    // BeginInvoke, because the handler shows the settings dialog modally and
                    // Invoke would block this thread until it closed.
                    main.BeginInvoke((Action)(() => Click(ctl, "buttonEditProfile_Click")));
                    frmSettings frm = Visible<frmSettings>();
                    frm.Invoke((Action)(() =>
                    {
                        Page(frm, "rb5_Administration");
                        ((Control)Get(Get(frm, "Administration"), "txtBarCodeMask")).Text = "C_######";
                    }));
                    frm.BeginInvoke((Action)(() => Click(frm, "btnOK_Click")));
                    // The first visible modal form that is not the settings dialog is the question
                    // box.
                    Form box = Wait(() => Application.OpenForms.Cast<Form>().FirstOrDefault(f => f.Visible && f.Modal && !(f is frmSettings)));
                    File.AppendAllText(marker, "asked " + box.Text + "\n");
                    // A short pause first, since an answer set while a box is still being shown
                    // can be reset by it.
                    System.Threading.Thread.Sleep(300);
                    box.Invoke((Action)(() => box.DialogResult = DialogResult.Yes));
                }
                catch (Exception ex)
                {
                    // Any failure goes into the marker file and the process exits with code 1. The
                    // test then finds no "shown" line.
                    File.AppendAllText(marker, ex + "\n");
                    Environment.Exit(1);
                }
            }

            static CtlSkenovna2 Find(Control c)
            {
                // Depth first. Returns the first CtlSkenovna2 found, or null.
                return c as CtlSkenovna2 ?? c.Controls.Cast<Control>().Select(Find).FirstOrDefault(f => f != null);
            }
        }

        [Fact]
        public void YesOnTheRestartQuestionEndsThisSyraLiaAndStartsANewOne()
        {
            string marker = Path.GetTempFileName();
            // Runs the test assembly under mono with the marker path, so RestartRun.Main is what
            // executes. The working folder is the bin folder.
            Process first = Process.Start(new ProcessStartInfo("mono", "\"" + typeof(RestartRun).Assembly.Location + "\" \"" + marker + "\"")
            {
                UseShellExecute = false,
                WorkingDirectory = binDir
            });
            // Waits up to 60 s for the first process to exit after Yes, and kills it otherwise.
            bool ended = first.WaitForExit(60000);
            if (!ended) first.Kill();
            // Then waits up to 60 s more for the restarted process to write its shown line.
            for (Stopwatch clock = Stopwatch.StartNew(); !File.ReadAllText(marker).Contains("shown") && clock.Elapsed.TotalSeconds < 60; )
                System.Threading.Thread.Sleep(200);
            string log = File.ReadAllText(marker);
            File.Delete(marker);

            Assert.Contains("asked Informace", log);
            Assert.True(ended, "the first SyraLia still runs after Yes: " + log);
            // The log ends with the restarted run's two lines; the first run's steps come before
            // them.
            Assert.EndsWith("started\nshown\n", log);
            Assert.Equal("C_######", Text("configdata/settings/barcodemask"));
        }

        [Fact]
        public void UpgradeOfAnOldConfigAddsWhatItLacks()
        {
            XmlDocument old = Load();
            // Makes an old config: version 1.0, no settings element and no shortKey on the Import
            // profile.
            old.DocumentElement.SetAttribute("version", "1.0");
            old.DocumentElement.RemoveChild(old.SelectSingleNode("configdata/settings"));
            XmlNode profile = old.SelectSingleNode("//profile[@key='Import']");
            profile.RemoveChild(profile.SelectSingleNode("shortKey"));
            old.Save(configPath);
            string ini = Path.Combine(binDir, "InstallSettings.ini");
            // The install settings file supplies the SOAP URL for the upgrade.
            File.WriteAllText(ini, "soapurl=http://127.0.0.1:8080/AthenaConnector?wsdl=1\n");

            // The static upgrade method is called directly by reflection.
            typeof(CtlSkenovna2).Assembly.GetType("SyraLia.Skenovna2.XmlConfigFile")
                .GetMethod("PrepareToUpgradeConfigFile").Invoke(null, null);

            Assert.Equal("1.5.0.2", Load().DocumentElement.GetAttribute("version"));
            Assert.NotNull(Load().SelectSingleNode("//profile[@key='Import']/shortKey"));
            Assert.Equal("http://127.0.0.1:8080/AthenaConnector?wsdl=1", Text("configdata/settings/soapurl"));
            Assert.Equal("B_#########", Text("configdata/settings/barcodemask"));
            // The added settings hold seven buttons.
            Assert.Equal(7, Load().SelectNodes("configdata/settings/buttons/button").Count);
            // The upgrade consumes the ini file and deletes it.
            Assert.False(File.Exists(ini));
            Assert.NotNull(new ConfigManager().GetAdminSettings());
        }
    }
}
