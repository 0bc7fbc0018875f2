/*
 * Drives the scanning control end to end in a shown host form. Each test edits config.xml beside
 * the module assembly and may start the SOAP server process. It then loads the module through the
 * boot plug-in loader and calls the control's private button handlers by reflection. Modal dialogs
 * that those handlers open are answered from a queue of answer functions, which a 100 ms UI timer
 * applies to the topmost visible modal form. Results are read back through private fields and by
 * measuring the width-to-height ratio of page image files. Dispose restores config.xml and resets
 * the process and static settings the tests change.
 */
using System;
using System.Diagnostics;
using System.Drawing;
using System.Drawing.Imaging;
using System.IO;
using System.Linq;
using System.Net;
using System.Net.Sockets;
using System.Reflection;
using System.Windows.Forms;
using System.Xml;
using PdfSharp.Pdf;
using PdfSharp.Pdf.IO;
using SyraLia.Skenovna2;
using Xunit;

namespace SyraLia.Tests
{
    /// <summary>
    /// Capture, separation, page edits, save to disk and recovery of the scanning module (001), through the
    /// control's own handlers as its ribbon buttons call them. The control sits in a shown form; the module's
    /// modal dialogs (file dialogs, message boxes) are answered by a timer on the UI thread.
    /// </summary>
    public class ScanPagesTests : IDisposable
    {
        /// <summary>
        /// Folder under the temp path where the module keeps page images, one folder per document.
        /// The recovery tests create leftover folders here, with paths joined by backslashes.
        /// </summary>
        static readonly string ImagesDir = Path.GetTempPath() + "Skenovna2\\Images\\";
        /// <summary>
        /// Folder of the module assembly. The config.xml there is the file the module reads, so
        /// tests edit it in place and Dispose writes the saved text back.
        /// </summary>
        readonly string binDir = Path.GetDirectoryName(typeof(global::Skenovna2).Assembly.Location);
        /// <summary>
        /// Per-instance scratch folder with a GUID suffix in format "N", so repeated runs never
        /// share input images or output files. Dispose deletes it recursively.
        /// </summary>
        readonly string work = Path.Combine(Path.GetTempPath(), "ScanPagesTests_" + Guid.NewGuid().ToString("N"));
        readonly Form host = new Form();
        /// <summary>
        /// A Windows Forms timer, so Tick runs on the UI thread and can act on a modal dialog while
        /// a handler called from the test is blocked inside that dialog's message loop.
        /// </summary>
        readonly Timer dialogs = new Timer { Interval = 100 };
        /// <summary>
        /// Pending dialog answers, in order. Each function gets the current dialog and returns true
        /// once it has acted, which removes it. It returns false to be tried again on the next
        /// tick.
        /// </summary>
        readonly System.Collections.Generic.Queue<Func<Form, bool>> answers = new System.Collections.Generic.Queue<Func<Form, bool>>();
        /// <summary>
        /// Measured from construction, not per dialog. After 60 s, a dialog still shown on a tick
        /// without an accepted answer is closed and timedOut is set.
        /// </summary>
        readonly Stopwatch clock = Stopwatch.StartNew();
        bool timedOut;
        /// <summary>
        /// Text of config.xml before any change, written back at the end of Dispose.
        /// </summary>
        readonly string shippedConfig;
        CtlSkenovna2 ctl;
        IEmbedModule module;
        /// <summary>
        /// Server process from StartAthena, or null when the test needs none. Dispose kills it and
        /// waits for it.
        /// </summary>
        Process athena;

        public ScanPagesTests()
        {
            Directory.CreateDirectory(work);
            // Read before the first edit, so Dispose can restore the exact original text.
            shippedConfig = File.ReadAllText(Path.Combine(binDir, "config.xml"));
            XmlDocument config = new XmlDocument();
            config.Load(Path.Combine(binDir, "config.xml"));
            // Authentication off, so creating the control does not try to sign in to a server.
            config.SelectSingleNode("configdata/settings/authentication").InnerText = "0";
            config.Save(Path.Combine(binDir, "config.xml"));
            AACMenu.Instance.Dispose();
            AACStatusBar.Instance.Dispose();
            dialogs.Tick += delegate
            {
                // LastOrDefault picks the most recently opened visible modal form other than the
                // host, which is the one on top of a chain of nested dialogs.
                Form dialog = Application.OpenForms.Cast<Form>().LastOrDefault(f => f != host && f.Visible && f.Modal);
                // Only the front answer is tried. If it returns false, it stays queued; once 60 s
                // have passed since construction, the dialog is closed instead.
                if (dialog != null && answers.Count > 0 && answers.Peek()(dialog)) answers.Dequeue();
                else if (dialog != null && clock.Elapsed.TotalSeconds > 60) { timedOut = true; dialog.Close(); }   // time limit: an unanswered dialog
            };
            dialogs.Start();
        }

        public void Dispose()
        {
            // Unused answers are dropped and a single No is queued, so a question the module shows
            // while its control is disposed is answered rather than left waiting.
            answers.Clear();
            answers.Enqueue(d => Click(d, "No"));
            // Runs only when Start got as far as creating the control.
            if (ctl != null) module.DisposeUserControl(ctl);
            dialogs.Dispose();
            host.Dispose();
            // Kill followed by WaitForExit, so the process has ended before its data folder under
            // work is deleted below.
            if (athena != null) { athena.Kill(); athena.WaitForExit(); }
            // Static settings reset, so the next test starts without the licence acceptance or the
            // server connector left from this one.
            Aspose.LicenseStandIn.Accept = false;
            CtlSkenovna2.AthenaConnector = null;
            Directory.Delete(work, true);
            File.WriteAllText(Path.Combine(binDir, "config.xml"), shippedConfig);
        }

        /// <summary>
        /// Loads the module the way the host does and creates its control inside the shown host
        /// form. atStart answers the first dialog shown during creation; the recovery tests answer
        /// it Yes.
        /// </summary>
        void Start(Func<Form, bool> atStart = null)
        {
            Aspose.LicenseStandIn.Accept = true;
            string sources = Path.Combine(work, "PluginSources.xml");
            // A one-entry plug-in list naming the module assembly's Skenovna2 class, passed to the
            // boot loader's ScanPlugins.
            File.WriteAllText(sources, string.Format("<PluginSources><Plugin assembly=\"{0}\" class=\"Skenovna2\" /></PluginSources>", typeof(global::Skenovna2).Assembly.Location));
            IPlugin[] plugins = new SyraLiaBootPluginLoader.BootPluginLoaderPlugin().ScanPlugins(null, sources, "SyraLia");
            // The single modules plug-in's first module info gives the IEmbedModule that creates
            // and disposes controls.
            module = (IEmbedModule)plugins.OfType<IModulesPlugin>().Single().GetModuleInfos()[0].Module;
            answers.Enqueue(atStart ?? (d => Click(d, "No")));   // leftovers of earlier runs: not recovered
            host.Show();
            ctl = (CtlSkenovna2)module.CreateUserControl("skin");
            ctl.Dock = DockStyle.Fill;
            host.Controls.Add(ctl);
            // Drops the startup answer when no leftover prompt appeared, so it cannot answer a
            // later dialog. Run's Assert.Empty then checks only the answers Run queued.
            answers.Clear();
        }

        /// <summary>Runs a private handler of the control while the dialog answers are given.</summary>
        void Run(string handler, params Func<Form, bool>[] dialogs)
        {
            foreach (var dialog in dialogs) answers.Enqueue(dialog);
            // Handlers take (sender, EventArgs), and the control itself is passed as sender.
            // Invoke is synchronous, so every modal dialog the handler opens is answered by the
            // timer before this call returns.
            typeof(CtlSkenovna2).GetMethod(handler, BindingFlags.Instance | BindingFlags.NonPublic).Invoke(ctl, new object[] { ctl, EventArgs.Empty });
            // timedOut is never reset, so this also fails for a dialog closed by the time limit
            // during an earlier call.
            Assert.False(timedOut);
            Assert.Empty(answers);   // the expected dialogs came and were answered
        }

        object Field(string name)
        {
            // Searches only fields declared on CtlSkenovna2, both instance and static, non-public.
            // GetValue ignores ctl when the field is static.
            return typeof(CtlSkenovna2).GetField(name, BindingFlags.Instance | BindingFlags.Static | BindingFlags.NonPublic).GetValue(ctl);
        }

        /// <summary>
        /// Reads the current batch on every use and copies its children, each a TDocument, into an
        /// array.
        /// </summary>
        TDocument[] Documents { get { return ((TBatch)Field("Batch")).Children.Cast<TDocument>().ToArray(); } }

        static bool Click(Form dialog, string text)
        {
            // Mnemonic ampersands are removed before comparing, so "&Yes" matches "Yes". The first
            // match in a depth-first walk of the dialog's controls wins.
            Button button = All(dialog).OfType<Button>().FirstOrDefault(b => b.Text.Replace("&", "") == text);
            // Returning false keeps the answer queued until the button exists.
            if (button == null) return false;
            button.PerformClick();
            return true;
        }

        /// <summary>Types the names into the file dialog's name box and presses its Open/Save button.</summary>
        static Func<Form, bool> ChooseFiles(params string[] files)
        {
            // MaxValue marks "not yet tried". The closure captures the variable, so the 1.5 s wait
            // starts on the first tick this answer is tried.
            DateTime shown = DateTime.MaxValue;
            return d =>
            {
                // Mono's file dialog deadlocks when closed while its thumbnail thread still reads the folder
                if (shown == DateTime.MaxValue) shown = DateTime.Now;
                if (DateTime.Now - shown < TimeSpan.FromSeconds(1.5)) return false;
                // The name box is the first combo box with the editable DropDown style.
                ComboBox name = All(d).OfType<ComboBox>().FirstOrDefault(c => c.DropDownStyle == ComboBoxStyle.DropDown);
                if (name == null) return false;
                // A single file is typed as is. Several files are each quoted and joined with
                // spaces, e.g. a.jpg and b.jpg become "a.jpg" "b.jpg".
                name.Text = files.Length == 1 ? files[0] : string.Join(" ", files.Select(f => "\"" + f + "\""));
                // Open covers open dialogs and Save covers save dialogs. If neither button is
                // found, the result is false and the answer stays queued.
                return Click(d, "Open") || Click(d, "Save");
            };
        }

        /// <summary>
        /// Yields lazily and depth-first, each control before its own children.
        /// </summary>
        static System.Collections.Generic.IEnumerable<Control> All(Control parent)
        {
            foreach (Control c in parent.Controls)
            {
                yield return c;
                foreach (Control child in All(c)) yield return child;
            }
        }

        /// <summary>
        /// Writes a white JPEG with a gray rectangle over the middle half, so tests can tell pages
        /// apart by their ratio, e.g. 300×100 gives 3.0. With a barcode, the page is instead white
        /// with a CODE_128 barcode at the top.
        /// </summary>
        string Image(string name, int width, int height, string barcode = null)
        {
            string file = Path.Combine(work, name);
            using (Bitmap bmp = new Bitmap(width, height))
            using (Graphics g = Graphics.FromImage(bmp))
            {
                g.Clear(Color.White);
                g.FillRectangle(Brushes.Gray, width / 4, height / 4, width / 2, height / 2);
                if (barcode != null)
                {
                    var writer = new ZXing.BarcodeWriter { Format = ZXing.BarcodeFormat.CODE_128, Options = { Width = width - 20, Height = height / 4, Margin = 10 } };
                    // Paints over the gray rectangle, so a barcode sheet is plain white apart from
                    // the barcode drawn 10 px from the top left, a quarter of the height tall.
                    g.FillRectangle(Brushes.White, 0, 0, width, height);
                    g.DrawImage(writer.Write(barcode), 10, 10);
                }
                bmp.Save(file, ImageFormat.Jpeg);
            }
            return file;
        }

        static double Ratio(string file)
        {
            // Decodes from a copy of the bytes in memory, so the bitmap does not keep the page
            // file open. Callers round the ratio to one decimal, e.g. 100×300 gives 0.333, which
            // rounds to 0.3.
            using (Bitmap bmp = new Bitmap(new MemoryStream(File.ReadAllBytes(file)))) return (double)bmp.Width / bmp.Height;
        }

        /// <summary>The Athena stand-in on a copy of its sample data, signed in as the sample user; the data file is
        /// changed by <paramref name="edit"/> first.</summary>
        void StartAthena(Action<XmlDocument> edit = null)
        {
            string data = Path.Combine(work, "athena");
            Directory.CreateDirectory(data);
            // The sample data sits four folders above the bin folder, under stubs/AthenaServer.
            // Only athena.xml is copied, after edit has changed it.
            string sample = Path.GetFullPath(Path.Combine(binDir, "..", "..", "..", "..", "stubs", "AthenaServer"));
            XmlDocument xml = new XmlDocument();
            xml.Load(Path.Combine(sample, "sample-athena", "athena.xml"));
            if (edit != null) edit(xml);
            xml.Save(Path.Combine(data, "athena.xml"));
            // A free port is chosen first, then the server is started on it with the copied data
            // folder.
            int port = StandInServers.FreePort();
            athena = StandInServers.Start("AthenaServer.exe", "athena", port, data);
            var connector = new SyraLia.Skenovna2.SOAP.AthenaConnector { Url = "http://127.0.0.1:" + port + "/AthenaConnector" };
            // The sample user's name and password are carried in the SOAP header of every call.
            connector.SimpleSoapHeaderValue = new SyraLia.Skenovna2.SOAP.SimpleSoapHeader { UserName = "novak", Password = "heslo" };
            // Calls AppInfo every 100 ms until the server answers. On the 52nd failed call (i =
            // 51), the WebException propagates.
            for (int i = 0; ; i++)
            {
                try { connector.AppInfo(new SyraLia.Skenovna2.SOAP.AppInfo_Input()); break; }
                catch (WebException) { if (i > 50) throw; System.Threading.Thread.Sleep(100); }
            }
            // Set only after the server has answered, as the static connector the control uses.
            CtlSkenovna2.AthenaConnector = connector;
        }

        /// <summary>Barcodes checked by the module's mask (the server's barcode register off), separator sheets
        /// dropped: the profile's separator in the separator-sheet kind.</summary>
        void Separation()
        {
            // Turns off the server-side barcode register by setting this attribute of the
            // Nastaveni element to 0.
            StartAthena(x => ((XmlElement)x.SelectSingleNode("Athena/Nastaveni")).SetAttribute("SET_BarcodeIdentifikator", "0"));
            XmlDocument config = new XmlDocument();
            config.Load(Path.Combine(binDir, "config.xml"));
            // The first separate entry becomes the barcode separator searching the whole page, so
            // the barcode drawn at the top of the generated sheets is found.
            config.SelectSingleNode("configdata/separates/separate/className").InnerText = "TSeparateBarcodeSeparator";
            config.SelectSingleNode("configdata/separates/separate/area").InnerText = "WholePage";
            config.Save(Path.Combine(binDir, "config.xml"));
            // Start comes after the config edits, because the control is created from the file as
            // it is then.
            Start();
        }

        /// <summary>The profile's scanner watches <paramref name="folder"/> (made here); with <paramref name="deleteFile"/>
        /// "1" it deletes the files it has imported.</summary>
        void WatchFolder(string folder, string deleteFile = "0")
        {
            Directory.CreateDirectory(folder);
            XmlDocument config = new XmlDocument();
            config.Load(Path.Combine(binDir, "config.xml"));
            // The first scanner entry becomes the watch-folder scanner. Call this before Start,
            // since it only writes the file.
            config.SelectSingleNode("configdata/scanners/scanner/className").InnerText = "TScanImageWatchFolder";
            config.SelectSingleNode("configdata/scanners/scanner/watchFolder").InnerText = folder;
            config.SelectSingleNode("configdata/scanners/scanner/deleteFile").InnerText = deleteFile;
            config.Save(Path.Combine(binDir, "config.xml"));
        }

        /// <summary>Raises a control's event through its protected On… method, as Windows Forms does.</summary>
        static void Raise(Control control, string on, EventArgs e)
        {
            // Searches only instance non-public methods of the runtime type. The protected On…
            // methods of TreeView are found there.
            control.GetType().GetMethod(on, BindingFlags.Instance | BindingFlags.NonPublic).Invoke(control, new object[] { e });
        }

        [Fact]
        public void ImportOfTwoImagesAndATwoPagePdfGivesThePagesInOrder()
        {
            string pdf = Path.Combine(work, "two.pdf");
            using (PdfDocument doc = new PdfDocument())
            {
                // Two PDF pages of 400×100 and 200×100 points, so their ratios are 4 and 2.
                doc.AddPage().Width = 400; doc.Pages[0].Height = 100;
                doc.AddPage().Width = 200; doc.Pages[1].Height = 100;
                doc.Save(pdf);
            }
            string first = Image("a.jpg", 300, 100), second = Image("b.jpg", 100, 100);
            Start();

            Run("buttonScan_Click", ChooseFiles(first, second, pdf));

            TDocument document = Documents.Single();
            // Expects 3 and 1 from the JPEGs, then 4 and 2 from the PDF pages. Input order is
            // kept, and each PDF page becomes a page of its own.
            Assert.Equal(new[] { 3.0, 1.0, 4.0, 2.0 }, document.Children.Cast<TPage>().Select(p => Math.Round(Ratio(p.FilePath), 1)));
        }

        [Fact]
        public void SeparatorSheetsWithBarcodesSplitTheBatchIntoTwoDocuments()
        {
            // Sheets 1 and 3 carry barcodes. Pages 2, 4 and 5 follow them.
            string[] files = { Image("1.jpg", 800, 600, "B_000000001"), Image("2.jpg", 300, 100), Image("3.jpg", 800, 600, "B_000000002"), Image("4.jpg", 100, 100), Image("5.jpg", 200, 100) };
            Separation();
            Run("buttonScan_Click", ChooseFiles(files));

            Assert.Equal(new[] { "B_000000001", "B_000000002" }, Documents.Select(d => d.BarCode));
            // The separator sheets are dropped: one page remains after the first barcode and two
            // after the second.
            Assert.Equal(new[] { 1, 2 }, Documents.Select(d => d.Children.Count));
            // The first document's page is 2.jpg, 300×100, ratio 3.
            Assert.Equal(3.0, Math.Round(Ratio(((TPage)Documents[0].Children[0]).FilePath), 1));
        }

        [Fact]
        public void DragOfAPageAfterAnotherDocumentIsRenamedKeepsEveryPageAndFile()
        {
            string[] files = { Image("1.jpg", 800, 600, "B_000000001"), Image("2.jpg", 300, 100), Image("3.jpg", 800, 600, "B_000000002"), Image("4.jpg", 100, 100), Image("5.jpg", 200, 100), Image("6.jpg", 100, 300) };
            Separation();
            Run("buttonScan_Click", ChooseFiles(files));
            TreeView tree = (TreeView)Field("treeViewLayout");
            // Nodes[0] is the batch node. Its second child is the second document, whose three
            // children are 4.jpg, 5.jpg and 6.jpg.
            TreeNode pages = tree.Nodes[0].Nodes[1];

            Raise(tree, "OnAfterLabelEdit", new NodeLabelEditEventArgs(tree.Nodes[0].Nodes[0], "B_000000003"));   // the label typed
            // Mouse down on the third page (6.jpg, ratio 0.3) starts the drag. Coordinates are
            // client points 5 px inside the node.
            Raise(tree, "OnMouseDown", new MouseEventArgs(MouseButtons.Left, 1, pages.Nodes[2].Bounds.X + 5, pages.Nodes[2].Bounds.Y + 5, 0));
            // DragEventArgs carries screen coordinates, so the drop point is converted from client
            // coordinates.
            Point drop = tree.PointToScreen(new Point(pages.Nodes[0].Bounds.X + 5, pages.Nodes[0].Bounds.Y + 5));
            Raise(tree, "OnDragDrop", new DragEventArgs(null, 0, drop.X, drop.Y, DragDropEffects.Move, DragDropEffects.Move));   // page 3 onto page 1

            Assert.Equal("B_000000003", Documents[0].Name);
            // The document's folder still holds exactly three files, numbered 001 to 003.
            Assert.Equal(new[] { "001.jpg", "002.jpg", "003.jpg" }, Directory.GetFiles(Documents[1].Directory).Select(Path.GetFileName).OrderBy(f => f));
            // After the move the order is 4.jpg (1.0), 6.jpg (0.3), 5.jpg (2.0): the dragged page
            // lands after the page it was dropped on.
            Assert.Equal(new[] { 1.0, 0.3, 2.0 }, Documents[1].Children.Cast<TPage>().Select(p => Math.Round(Ratio(p.FilePath), 1)));
        }

        [Fact]
        public void RenamingADocumentToTheNameOfALeftoverFolderKeepsItsBarcode()
        {
            Separation();
            Run("buttonScan_Click", ChooseFiles(Image("1.jpg", 800, 600, "B_000000001"), Image("2.jpg", 300, 100)));
            TreeView tree = (TreeView)Field("treeViewLayout");
            string leftover = ImagesDir + "B_000000003";   // a folder an earlier run left under the new name
            Directory.CreateDirectory(leftover);
            var edit = new NodeLabelEditEventArgs(tree.Nodes[0].Nodes[0], "B_000000003");

            using (new System.Threading.Timer(_ => Directory.Delete(leftover), null, 30000, System.Threading.Timeout.Infinite))   // ends an endless retry
                Raise(tree, "OnAfterLabelEdit", edit);
            Directory.Delete(leftover);

            // CancelEdit set means the rename was refused and the tree keeps the old label.
            Assert.True(edit.CancelEdit);
            Assert.Equal("B_000000001", Documents.Single().BarCode);
            Assert.True(File.Exists(((TPage)Documents.Single().Children[0]).FilePath));
        }

        [Fact]
        public void RotateAndSaveChangeThePageFile()
        {
            string file = Image("wide.jpg", 300, 100);
            Start();
            Run("buttonScan_Click", ChooseFiles(file));
            string page = ((TPage)Documents.Single().Children[0]).FilePath;

            // Rotating 300×100 by 90° gives 100×300. The page file shows the new ratio, 0.3, after
            // the save handler has run.
            Run("buttonRotateLeft_Click");
            Run("buttonSaveImageChanges_Click");

            Assert.Equal(0.3, Math.Round(Ratio(page), 1));
        }

        [Fact]
        public void SaveToDiskWritesAPdfWithAllPagesAndAMultiPageTiff()
        {
            StartAthena();
            string[] files = { Image("a.jpg", 300, 100), Image("b.jpg", 100, 100), Image("c.jpg", 200, 100) };
            Start();
            Run("buttonScan_Click", ChooseFiles(files));
            // The control's release object. Its settings are changed directly between the two
            // saves.
            IRelease release = (IRelease)Field("release");
            string pdf = Path.Combine(work, "out.pdf"), tif = Path.Combine(work, "out.tif");

            Run("buttonSaveItem_Click", ChooseFiles(pdf));
            Documents.Single().Status = TDocument.DocumentStatus.Corrected;   // edited again
            // The second save is a multi-page TIFF, selected by its document type string.
            release.DocumentType = "TIFF (Tagged Image File Format)";
            Run("buttonSaveItem_Click", ChooseFiles(tif));

            // Import mode is enough to read the page count.
            using (PdfDocument saved = PdfReader.Open(pdf, PdfDocumentOpenMode.Import)) Assert.Equal(3, saved.PageCount);
            using (Image tiff = System.Drawing.Image.FromFile(tif)) Assert.Equal(3, tiff.GetFrameCount(FrameDimension.Page));
            // After the second save, the status is back to Saved.
            Assert.Equal(TDocument.DocumentStatus.Saved, Documents.Single().Status);
        }

        [Fact]
        public void WithDeleteAfterSaveACancelledSaveKeepsItsPagesAndTheNextDocumentIsStillSaved()
        {
            Separation();
            Run("buttonScan_Click", ChooseFiles(Image("1.jpg", 800, 600, "B_000000001"), Image("2.jpg", 300, 100), Image("3.jpg", 800, 600, "B_000000002"), Image("4.jpg", 100, 100)));
            ((IRelease)Field("release")).DeleteAfterSave = "1";
            string pdf = Path.Combine(work, "second.pdf");

            // One save dialog per document. The first is cancelled; the second is given
            // second.pdf.
            Run("buttonSaveItem_Click", d => Click(d, "Cancel"), ChooseFiles(pdf));

            // Only the first document remains. The second was saved and removed, and the cancelled
            // one keeps its files.
            Assert.Equal("B_000000001", Documents.Single().BarCode);
            Assert.True(File.Exists(((TPage)Documents.Single().Children[0]).FilePath));
            Assert.True(File.Exists(pdf));
        }

        [Fact]
        public void YesOnTheClosePromptWithACancelledSaveKeepsTheWindowOpenWithTheDocuments()
        {
            StartAthena();
            Start();
            Run("buttonScan_Click", ChooseFiles(Image("a.jpg", 300, 100), Image("b.jpg", 100, 100)));
            // Yes to the close question, then Cancel in the save dialog that follows it.
            answers.Enqueue(d => Click(d, "Yes"));
            answers.Enqueue(d => Click(d, "Cancel"));

            // Close returns false: the cancelled save keeps the window open.
            Assert.False(ctl.Close());

            Assert.Empty(answers);
            Assert.All(Documents.Single().Children.Cast<TPage>(), p => Assert.True(File.Exists(p.FilePath)));
            Assert.Equal(2, Documents.Single().Children.Count);
        }

        [Fact]
        public void RecoveryRebuildsTheTreeFromTheTempFolderWithPagesInOrder()
        {
            // B_9 plus HHmmssff, nine digits in all, e.g. 14:03:07.123 gives B_914030712. Because
            // the name changes with each run, a folder from an earlier run does not match.
            string name = "B_9" + DateTime.Now.ToString("HHmmssfff").Substring(0, 8);
            string folder = ImagesDir + name;
            Directory.CreateDirectory(folder);
            // Copied out of order to show that recovery orders pages by file name: 001 (3.0), 002
            // (2.0), 003 (1.0).
            File.Copy(Image("x3.jpg", 100, 100), folder + "\\003.jpg");
            File.Copy(Image("x1.jpg", 300, 100), folder + "\\001.jpg");
            File.Copy(Image("x2.jpg", 200, 100), folder + "\\002.jpg");

            // Yes to the recovery question shown while the control is created.
            Start(d => Click(d, "Yes"));

            TDocument document = Documents.Single(d => d.Name == name);
            Assert.Equal(new[] { "001.jpg", "002.jpg", "003.jpg" }, document.Children.Cast<TPage>().Select(p => p.FileName));
            // The document's node is looked up by its key name under the batch node.
            TreeNode node = ((TreeView)Field("treeViewLayout")).Nodes[0].Nodes[name];
            Assert.Equal(3, node.Nodes.Count);
        }

        [Fact]
        public void ACaptureAddingNoPageAfterARecoveryShowsNoError()
        {
            string folder = ImagesDir + "B_8" + DateTime.Now.ToString("HHmmssfff").Substring(0, 8);
            Directory.CreateDirectory(folder);
            File.Copy(Image("x1.jpg", 300, 100), folder + "\\001.jpg");
            // An empty watched folder, so capture finds nothing to import.
            WatchFolder(Path.Combine(work, "empty"));
            Start(d => Click(d, "Yes"));

            Run("buttonScan_Click");   // watching an empty folder: no page, no message box
            Run("buttonScan_Click");   // watching stops
        }

        [Fact]
        public void WatchingTakesAnUpperCaseJpgAlreadyInTheFolder()
        {
            string folder = Path.Combine(work, "watch");
            WatchFolder(folder);
            // An upper-case extension, put in place before Start, so the file is already there
            // when watching begins.
            File.Move(Image("w4.jpg", 300, 100), Path.Combine(folder, "W4.JPG"));
            Start();

            Run("buttonScan_Click");
            Run("buttonScan_Click");   // watching stops

            // The single page is the 300×100 image, ratio 3.
            Assert.Equal(3.0, Math.Round(Ratio(((TPage)Documents.Single().Children.Single()).FilePath), 1));
        }

        [Fact]
        public void WithDeleteAfterImportAFileThatFailsToImportStaysInTheFolder()
        {
            string folder = Path.Combine(work, "watch");
            WatchFolder(folder, "1");
            string damaged = Path.Combine(folder, "w5.jpg");
            // Text content, so loading it as an image fails.
            File.WriteAllText(damaged, "no image");
            Start();

            Run("buttonScan_Click");
            Run("buttonScan_Click");   // watching stops

            // Even with deleteFile set to 1, the file that failed to import is still there.
            Assert.True(File.Exists(damaged));
        }
    }
}
