/*
 * Wraps a scanning ActiveX control, a viewer control and an image-processing control, and applies
 * a scan profile (IScan) to the scanner control. The parameterless constructor creates the
 * controls and copies them into static fields. Every static setter then works through those
 * fields, so such an instance must exist before any profile is applied. SetScanner, called
 * directly or from the IScan constructor, stores the profile and runs the setters in a fixed
 * order: source, paper size, blank-page handling, resolution, colour, image format and, for major
 * version 5, an INI file of cleanup options. Setters turn profile strings into control codes, fall
 * back to defaults for unknown values and sometimes write those defaults back into the profile.
 */
namespace SyraLia.Skenovna2
{
    using AxKimgpLib;
    using AxKScanLib;
    using AxKViewLib;
    using DevExpress.XtraEditors;
    using System;
    using System.Collections.Generic;
    using System.ComponentModel;
    using System.Drawing;
    using System.IO;
    using System.Runtime.CompilerServices;
    using System.Windows.Forms;

    public class frmComponents : Form
    {
        /// <summary>
        /// Created by InitializeComponent and copied into the static axKScan, which is the
        /// reference all static members use.
        /// </summary>
        public AxKScanLib.AxKScan axKScan1;

        /// <summary>
        /// Values are the ScanSize codes that SetScannerPaperSize writes for the matching profile
        /// names. Each value is a single distinct bit, and CreatePaperSizeDataSource probes each
        /// one against the connected device.
        /// </summary>
        public enum PaperSize
        {
            /// <summary>Použije se A4</summary>
            A4 = 16,
            /// <summary>Použije se A5</summary>
            A5 = 32,
            /// <summary>Použije se Letter</summary>
            Letter = 128,
            /// <summary>Použije se B5</summary>
            B5 = 8192,
            /// <summary>Použije se B6</summary>
            B6 = 16384,
            /// <summary>Použije se Legal</summary>
            Legal = 32768,
            /// <summary>Použije se skutečná maximální velikost skenovacího okna</summary>
            Maximum = 4194304,
            /// <summary>Použije se skutečná minimální velikost skenovacího okna</summary>
            Minimum = 33554432,
        }

        /// <summary>
        /// Values are the IOCompression codes that SetScannerImageFormat writes for the
        /// matching names.
        /// </summary>
        public enum Compression
        {
            /// <summary>Bitová komprese a režim černobílého obrazu</summary>
            CCITT3 = 1,
            /// <summary>Černobílý obraz formátu TIFF a komprimovaný obraz</summary>
            CCITT4 = 8,
            /// <summary>Nekomprimovaný obraz</summary>
            Uncompressed = 0x10,
            /// <summary>Komprimovaný obraz (Pouze formát TIFF)</summary>
            LZW = 0x80,
            /// <summary>Komprimovaný obraz (Pouze formát TIFF a JPEG)</summary>
            JPEG = 0x2000
        }

        /// <summary>
        /// Each value is a distinct power of two (1, 2, 4, 8), so several orientations can be OR-ed
        /// into one mask without overlap.
        /// </summary>
        public enum BarOrientation
        {
            BARORIENTATION0 = 1,
            BARORIENTATION90 = 2,
            BARORIENTATION180 = 4,
            BARORIENTATION270 = 8,
        }

        /// <summary>
        /// Each value is a distinct single bit, so several symbologies can be combined into one
        /// mask, e.g. CODE128 | EAN = 4 | 8 = 12.
        /// </summary>
        public enum BarCodeType
        {
            CODE3OF9 = 1,
            INTERLEAVED2OF5 = 2,
            CODE128 = 4,
            EAN = 8,
            CODEBAR = 0x40,
            CODE93 = 0x80,
            LINEAR2OF5 = 0x200,
            AZTEC = 0x400,
            DATAMATRIX = 0x1000
        }

        private const string _MyClass = "frmComponents.";
        public AxKimgpLib.AxKImgp axKImgp1;
        public AxKViewLib.AxKView axKView1;
        private IContainer components;
        /// <summary>
        /// Static copies of the form's controls, shared by every static setter; they stay null
        /// until a parameterless instance has been built successfully.
        /// </summary>
        private static AxKimgpLib.AxKImgp axKImgp;
        private static AxKScanLib.AxKScan axKScan;
        private static AxKViewLib.AxKView axKView;
        /// <summary>
        /// The profile that every parameterless setter overload reads and, for defaults, writes
        /// back; SetScanner assigns it before running the chain.
        /// </summary>
        private static IScan fScanner;
        private static ConfigManager fSettings;
        /// <summary>
        /// Product version string read from the scanner control in the parameterless constructor;
        /// VersionVRS takes its first dotted part.
        /// </summary>
        private static string fVersionVRS;
        /// <summary>
        /// Built once from the user's temp path. The trailing backslash lets file names be appended
        /// directly.
        /// </summary>
        private static string strTempImageFolder = (Path.GetTempPath() + "Skenovna2\\Images\\");

        /// <summary>
        /// Builds the controls, publishes them to the static fields and links the scanner control
        /// to the viewer and the processing control through their Dispatch objects. On any failure
        /// it logs the message and clears both the instance and the static references, so the
        /// static members later see null controls.
        /// </summary>
        public frmComponents()
        {
            try
            {
                Utils.LogWrite("Napojení na VRS objekt", "frmComponents.frmComponents", Logging.LogSeverity.Info);
                this.InitializeComponent();
                axKScan = this.axKScan1;
                axKView = this.axKView1;
                axKImgp = this.axKImgp1;
                // The viewer and the processing control are attached to the scanner only after
                // InitializeComponent has created all three controls and the statics hold them.
                this.axKScan1.DisplayCtl1 = this.axKView1.Dispatch;
                this.axKScan1.FormProcCtl = axKImgp.Dispatch;
                // This read also needs a live control. If it throws, the catch clears every
                // reference, including the controls that were created successfully.
                fVersionVRS = axKScan.CtlProductVersion;
                Utils.LogWrite(string.Format("Verze VRS produktu: {0}", fVersionVRS), "frmComponents.frmComponents", Logging.LogSeverity.Debug);
            }
            catch (Exception exception)
            {
                Utils.LogWrite(exception.Message, "frmComponents.frmComponents", Logging.LogSeverity.Debug);
                this.axKScan1 = null;
                this.axKView1 = null;
                this.axKImgp1 = null;
                AxKScan = null;
                AxKView = null;
                AxKImgp = null;
            }
        }

        /// <summary>
        /// Applies a profile to a scanner control that is already shared. This overload does not
        /// call InitializeComponent and reads only the static axKScan, so a parameterless instance
        /// must have been constructed first. Every failure is caught and turned into a
        /// connection-check message box; the finally block always ends the busy state and resets
        /// the status text.
        /// </summary>
        public frmComponents(IScan Scanner)
        {
            Utils.LogWrite("Napojení a nastavení VRS objektu", "frmComponents.frmComponents", Logging.LogSeverity.Info);
            Utils.StartWork();
            try
            {
                // A device that is still reserved is reset before the alias changes, so the new
                // alias is not applied while the old reservation holds.
                if (axKScan.DeviceReserved)
                {
                    axKScan.Action = KScanLib.enumAction.aReset;
                }
                // An empty or null device name selects the "(Default)" alias and writes it back
                // into the profile, so later runs store the alias that was actually used.
                if (((Scanner.Device == "") || (Scanner.Device == null)))
                {
                    axKScan.DeviceAlias = "(Default)";
                    Scanner.Device = axKScan.DeviceAlias;
                }
                else
                {
                    axKScan.DeviceAlias = Scanner.Device;
                }
                CtlSkenovna2.StavApplikace = ("Inicializace skeneru [" + axKScan.DeviceAlias + "]");
                // The availability check runs only when the device is not reserved (re-read after
                // the reset above). An unavailable device surfaces as an exception caught below.
                if (!(axKScan.DeviceReserved))
                {
                    axKScan.Action = KScanLib.enumAction.aIsDeviceAvailable;
                }
                CtlSkenovna2.StavApplikace = "Nastavení skeneru...";
                SetScanner(Scanner);
            }
            catch (Exception exception)
            {
                Utils.LogWrite(exception.Message, "frmComponents.frmComponents");
                MessageBox.Show("Zkontrolujte, prosím, je-li zařízení správně připojeno!", "Chyba při inicializace skeneru", MessageBoxButtons.OK, MessageBoxIcon.Hand);
            }
            finally
            {
                Utils.EndWork();
                CtlSkenovna2.StavApplikace = "Připraveno";
            }
        }

        /// <summary>
        /// Returns one combo item per PaperSize value that the connected scanner accepts. Each size
        /// is tested by assigning it to ScanSize, and a size whose assignment throws is silently
        /// left out. As a side effect of this probing, ScanSize is changed, so the profile's paper
        /// size has to be applied again afterwards if it matters. It requires the static axKScan to
        /// be set.
        /// </summary>
        public static List<DictionaryComboItem> CreatePaperSizeDataSource()
        {
            List<DictionaryComboItem> list = new List<DictionaryComboItem>();
            foreach (PaperSize size in Enum.GetValues(typeof(PaperSize)))
            {
                try
                {
                    axKScan.ScanSize = (int)size;
                    list.Add(new DictionaryComboItem(size.ToString(), size));
                }
                catch
                {
                }
            }
            return list;
        }

        /// <summary>
        /// Releases the shared scanner and viewer controls, and only when both are non-null. A
        /// reserved device is reset before disposal, and both static references are cleared so that
        /// a second call does nothing. Errors are logged at Info level and never rethrown.
        /// </summary>
        public static void ComponentsDispose()
        {
            try
            {
                if ((axKScan != null) && (axKView != null))
                {
                    Utils.LogWrite("Odpojení VRS objektu...", "frmComponents.ComponentsDispose", Logging.LogSeverity.Info);
                    if (axKScan.DeviceReserved)
                    {
                        axKScan.Action = KScanLib.enumAction.aReset;
                    }
                    axKScan.Dispose();
                    axKScan = null;
                    axKView.Dispose();
                    axKView = null;
                    GC.Collect();
                }
            }
            catch (Exception exception)
            {
                Utils.LogWrite("Chyba při odpojení VRS objektu: " + exception.Message, "frmComponents.ComponentsDispose", Logging.LogSeverity.Info);
            }
        }

        /// <summary>
        /// Besides the designer container, it disposes the form's own scanner and viewer controls
        /// and clears those instance references; the static copies are left as they are.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            if (disposing && (this.components != null))
            {
                this.components.Dispose();
                this.axKScan1.Dispose();
                this.axKScan1 = null;
                this.axKView1.Dispose();
                this.axKView1 = null;
            }
            base.Dispose(disposing);
        }

        private void InitializeComponent()
        {
            ComponentResourceManager resources = new ComponentResourceManager(typeof(frmComponents));
            this.axKImgp1 = new AxKimgpLib.AxKImgp();
            this.axKScan1 = new AxKScanLib.AxKScan();
            this.axKView1 = new AxKViewLib.AxKView();
            this.axKImgp1.BeginInit();
            this.axKScan1.BeginInit();
            this.axKView1.BeginInit();
            base.SuspendLayout();
            this.axKImgp1.Enabled = true;
            this.axKImgp1.Location = new Point(3, 0x25);
            this.axKImgp1.Name = "axKImgp1";
            this.axKImgp1.OcxState = (AxHost.State)resources.GetObject("axKImgp1.OcxState");
            this.axKImgp1.Size = new Size(0x1c, 0x1c);
            this.axKImgp1.TabIndex = 2;
            this.axKScan1.Enabled = true;
            this.axKScan1.Location = new Point(3, 3);
            this.axKScan1.Name = "axKScan1";
            this.axKScan1.OcxState = (AxHost.State)resources.GetObject("axKScan1.OcxState");
            this.axKScan1.Size = new Size(0x1c, 0x1c);
            this.axKScan1.TabIndex = 3;
            this.axKView1.Location = new Point(0x25, 3);
            this.axKView1.Name = "axKView1";
            this.axKView1.OcxState = (AxHost.State)resources.GetObject("axKView1.OcxState");
            this.axKView1.Size = new Size(0xeb, 0xf9);
            this.axKView1.TabIndex = 4;
            this.AutoScaleDimensions = new SizeF(6f, 13f);
            this.AutoScaleMode = AutoScaleMode.Font;
            this.ClientSize = new Size(0x11c, 0x104);
            base.Controls.Add(this.axKView1);
            base.Controls.Add(this.axKScan1);
            base.Controls.Add(this.axKImgp1);
            base.Name = "frmComponents";
            this.Text = "frmComponents";
            this.axKImgp1.EndInit();
            this.axKScan1.EndInit();
            this.axKView1.EndInit();
            base.ResumeLayout(false);
        }

        /// <summary>
        /// Runs the setters as one short-circuit chain, so the first setter that returns false
        /// stops the rest and SetScanner returns false. The order matters:
        /// SetScannerDetectBlankPage can override ScanSideMode and ScanBack after SetScannerSource
        /// has set the duplex state. Every setter reads fScanner, which is why it is assigned
        /// before the chain starts.
        /// </summary>
        public static bool SetScanner(IScan ScannerSetup)
        {
            try
            {
                fScanner = ScannerSetup;
                return (((((((SetScannerSource() && SetScannerPaperSize()) && SetScannerDetectBlankPage()) && SetScannerResolution()) && SetScannerColor()) && SetScannerImageFormat()) && SetScannerINIFile()) && true);
            }
            catch (Exception exception)
            {
                Utils.LogWrite(exception.Message, "frmComponents.ConfigureSource");
            }
            return false;
        }

        /// <summary>
        /// Reads the colour from the current static profile; Scanner must be set.
        /// </summary>
        public static bool SetScannerColor()
        {
            return SetScannerColor(Scanner.Color);
        }

        /// <summary>
        /// Maps the profile's colour name to a ScanColorMode code, e.g. "Stupně šedi (256)" becomes
        /// 8. A null or unrecognised name falls through to code 2 and writes "Barevně" back into
        /// the profile, so the stored profile then matches the device. It returns false only if
        /// setting the property throws, after logging and showing a warning.
        /// </summary>
        public static bool SetScannerColor(string Color)
        {
            try
            {
                if (Color != null)
                {
                    if (Color == "Černobílé")
                    {
                        axKScan.ScanColorMode = 1;
                        return true;
                    }
                    if (Color == "Barevně")
                    {
                        axKScan.ScanColorMode = 2;
                        return true;
                    }
                    if (Color == "Barevně (256 Colors)")
                    {
                        axKScan.ScanColorMode = 4;
                        return true;
                    }
                    if (Color == "Stupně šedi (256)")
                    {
                        axKScan.ScanColorMode = 8;
                        return true;
                    }
                    if (Color == "Stupně šedi (16)")
                    {
                        axKScan.ScanColorMode = 16;
                        return true;
                    }
                }
                axKScan.ScanColorMode = 2;
                Scanner.Color = "Barevně";
                return true;
            }
            catch (Exception exception)
            {
                Utils.LogWrite(exception.Message, "frmComponents.SetScannerColor");
                MessageBox.Show("Chyba při nastavení barvy skenovaní", "Warning", MessageBoxButtons.OK);
            }
            return false;
        }

        /// <summary>
        /// Configures blank-page deletion and side handling from the profile. Both branches first
        /// select page-merge mode. Duplex and device-merge mode are used only when the device
        /// reports back-side capability and the profile's Side is "Duplex"; otherwise back-side
        /// scanning is turned off.
        /// </summary>
        public static bool SetScannerDetectBlankPage()
        {
            try
            {
                if (Scanner.DetectBlankPage == "1")
                {
                    axKScan.ScanSideMode = KScanLib.enumScanSideMode.cModePageMerge;
                    axKScan.DeviceDeleteEnabled = true;
                    axKScan.DeviceDeleteChecked = true;
                    // The deletion level is the profile's Sensitive value times 40, e.g. 3 gives
                    // 120. A value that Convert.ToInt32 cannot convert throws, and the catch below
                    // reports it.
                    axKScan.DeviceDelete = Convert.ToInt32(Scanner.Sensitive) * 40;
                    if (axKScan.ScanBackCap && (Scanner.Side == "Duplex"))
                    {
                        axKScan.ScanBack = true;
                        // Switching to device-merge mode re-applies the deletion settings after
                        // the mode change.
                        axKScan.ScanSideMode = KScanLib.enumScanSideMode.cModeDeviceMerge;
                        axKScan.DeviceDeleteEnabled = true;
                        axKScan.DeviceDeleteChecked = true;
                        axKScan.DeviceDelete = Convert.ToInt32(Scanner.Sensitive) * 40;
                    }
                    else
                    {
                        axKScan.ScanBack = false;
                    }
                }
                else
                {
                    // With detection off, deletion is disabled and its level is zeroed, both here
                    // and again after the duplex mode switch below.
                    axKScan.ScanSideMode = KScanLib.enumScanSideMode.cModePageMerge;
                    axKScan.DeviceDeleteEnabled = false;
                    axKScan.DeviceDeleteChecked = false;
                    axKScan.DeviceDelete = 0;
                    if (axKScan.ScanBackCap && (Scanner.Side == "Duplex"))
                    {
                        axKScan.ScanBack = true;
                        axKScan.ScanSideMode = KScanLib.enumScanSideMode.cModeDeviceMerge;
                        axKScan.DeviceDeleteEnabled = false;
                        axKScan.DeviceDeleteChecked = false;
                        axKScan.DeviceDelete = 0;
                    }
                    else
                    {
                        axKScan.ScanBack = false;
                    }
                }
                return true;
            }
            catch (Exception exception)
            {
                Utils.LogWrite(exception.Message, "frmComponents.SetScannerDetectBlankPage");
                MessageBox.Show(exception.Message, "Chyba při nastavení rozpoznání prázdných stránek", MessageBoxButtons.OK, MessageBoxIcon.Hand);
            }
            return false;
        }

        /// <summary>
        /// Reads file type and compression from the current static profile; Scanner must be set.
        /// </summary>
        public static bool SetScannerImageFormat()
        {
            return SetScannerImageFormat(Scanner.ImageFileType, Scanner.Compression);
        }

        /// <summary>
        /// Sets the control's output storage filter and compression code from the profile strings.
        /// Display is turned off and the image handle format is fixed before the format is chosen.
        /// For TIFF, a null or unrecognised compression leaves IOCompression unchanged. JPEG always
        /// pairs the "JPG" filter with the JPEG code. Any other file type leaves both the filter
        /// and the compression untouched but still returns true.
        /// </summary>
        public static bool SetScannerImageFormat(string ImageFileType, string ImageFileCompression)
        {
            try
            {
                axKScan.Display = false;
                axKScan.HImageFormat = KScanLib.enumHImageFormat.aKimg;
                if (ImageFileType == "TIFF")
                {
                    axKScan.IOStgFlt = "TIFF";
                    if (ImageFileCompression != null)
                    {
                        if (ImageFileCompression == "None")
                        {
                            axKScan.IOCompression = (int)Compression.Uncompressed;
                        }
                        else if (ImageFileCompression == "LZW")
                        {
                            axKScan.IOCompression = (int)Compression.LZW;
                        }
                        else if (ImageFileCompression == "ZIP")
                        {
                            // "ZIP" writes the literal code 1, which is the same value as
                            // Compression.CCITT3.
                            axKScan.IOCompression = 1;
                        }
                        else if (ImageFileCompression == "CCITT4")
                        {
                            axKScan.IOCompression = (int)Compression.CCITT4;
                        }
                        else if (ImageFileCompression == "JPEG")
                        {
                            axKScan.IOCompression = (int)Compression.JPEG;
                        }
                    }
                }
                else if (ImageFileType == "JPEG")
                {
                    axKScan.IOStgFlt = "JPG";
                    axKScan.IOCompression = (int)Compression.JPEG;
                }
                return true;
            }
            catch (Exception exception)
            {
                Utils.LogWrite(exception.Message, "frmComponents.SetScannerImageFormat");
                MessageBox.Show("Chyba při nastavení formátu obrázku -->" + exception.Message, "Warning", MessageBoxButtons.OK);
            }
            return false;
        }

        /// <summary>
        /// Only for major version "5" of the scanner product: it points the control at a settings
        /// file in the application settings folder, writes the profile's cleanup options into its
        /// "UI Settings" section, then runs the setup and enable actions. The options are written
        /// after IniFileName is set and before the two actions, so those actions run once the file
        /// holds the profile's values. Other versions skip all of this. Failures, including a null
        /// version string in VersionVRS, are only logged, and the method still returns true so that
        /// SetScanner's chain reports success.
        /// </summary>
        public static bool SetScannerINIFile()
        {
            try
            {
                if (VersionVRS == "5")
                {
                    axKScan.IniFileName = Path.Combine(Utils.GetAppSettingsPath(), "SyraLia-Skenovna.cps");
                    axKScan.Action = KScanLib.enumAction.aWriteCleanedImages;
                    IniFile file = new IniFile(axKScan.IniFileName);
                    file.IniWriteValue("UI Settings", "AutoBrightnessEnable", Scanner.AutoBrightnessEnable);
                    file.IniWriteValue("UI Settings", "AutoContrastEnable", Scanner.AutoContrastEnable);
                    file.IniWriteValue("UI Settings", "AutoOrientationEnable", Scanner.AutoOrientationEnable);
                    file.IniWriteValue("UI Settings", "GrayscaleDeskew", Scanner.GrayscaleDeskew);
                    file.IniWriteValue("UI Settings", "BlankPageDeletionEnable", Scanner.DetectBlankPage);
                    file.IniWriteValue("UI Settings", "BlankPageDetectOnly", "0");
                    // Rescales Sensitive from 0–100 to 0–255 using integer division, e.g. 50 × 255
                    // = 12750, then / 100 = 127.
                    file.IniWriteValue("UI Settings", "BlankPageContentSensitivity", Convert.ToString((Convert.ToInt32(Scanner.Sensitive) * 0xff) / 100));
                    file.IniWriteValue("UI Settings", "FillHolesEnable", Scanner.FillHolesEnable);
                    file.IniWriteValue("UI Settings", "IgnoreHolesEnable", Scanner.IgnoreHolesEnable);
                    file.IniWriteValue("UI Settings", "DeskewEdgesEnable", Scanner.DeskewEdgesEnable);
                    file.IniWriteValue("UI Settings", "DeskewContentEnable", Scanner.DeskewContentEnable);
                    file.IniWriteValue("UI Settings", "EdgeFillEnable", Scanner.EdgeFillEnable);
                    file.IniWriteValue("UI Settings", "CropEnable", Scanner.CropEnable);
                    file.IniWriteValue("UI Settings", "BlackBorder", Scanner.BlackBorder);
                    axKScan.Action = KScanLib.enumAction.aSetupCleanImages;
                    axKScan.Action = KScanLib.enumAction.aEnableCleanImages;
                }
                return true;
            }
            catch (Exception exception)
            {
                Utils.LogWrite(exception.Message, "frmComponents.SetScannerINIFile");
                return true;
            }
        }

        /// <summary>
        /// Maps the profile's paper-size name to the matching PaperSize code. A null or
        /// unrecognised name leaves ScanSize as it was and still returns true. It returns false
        /// only when the device rejects the assignment, after logging and showing the message.
        /// </summary>
        public static bool SetScannerPaperSize()
        {
            try
            {
                string paperSize = Scanner.PaperSize;
                if (paperSize != null)
                {
                    if (paperSize == "A4")
                    {
                        axKScan.ScanSize = (int)PaperSize.A4;
                    }
                    else if (paperSize == "A5")
                    {
                        axKScan.ScanSize = (int)PaperSize.A5;
                    }
                    else if (paperSize == "Letter")
                    {
                        axKScan.ScanSize = (int)PaperSize.Letter;
                    }
                    else if (paperSize == "B5")
                    {
                        axKScan.ScanSize = (int)PaperSize.B5;
                    }
                    else if (paperSize == "B6")
                    {
                        axKScan.ScanSize = (int)PaperSize.B6;
                    }
                    else if (paperSize == "Legal")
                    {
                        axKScan.ScanSize = (int)PaperSize.Legal;
                    }
                    else if (paperSize == "Maximum")
                    {
                        axKScan.ScanSize = (int)PaperSize.Maximum;
                    }
                    else if (paperSize == "Minimum")
                    {
                        axKScan.ScanSize = (int)PaperSize.Minimum;
                    }
                }
                return true;
            }
            catch (Exception exception)
            {
                Utils.LogWrite(exception.Message, "frmComponents.SetScannerPaperSize");
                MessageBox.Show(exception.Message, "Chyba při nastavení velikosti stránky", MessageBoxButtons.OK, MessageBoxIcon.Hand);
            }
            return false;
        }

        /// <summary>
        /// Reads the resolution from the current static profile; Scanner must be set.
        /// </summary>
        public static bool SetScannerResolution()
        {
            return SetScannerResolution(Scanner.Resolution);
        }

        /// <summary>
        /// Maps a DPI string to the control's ScanDpi code, e.g. "300" becomes 0x20 and "720"
        /// becomes 0x800. The codes do not rise in step with the DPI: "180", "360" and "720" use
        /// higher bits than "600". A null or unrecognised value selects the "200" code 8 and writes
        /// "200" back into the profile.
        /// </summary>
        public static bool SetScannerResolution(string Resolution)
        {
            try
            {
                if (Resolution != null)
                {
                    if (Resolution == "150")
                    {
                        axKScan.ScanDpi = 4;
                        return true;
                    }
                    if (Resolution == "180")
                    {
                        axKScan.ScanDpi = 0x200;
                        return true;
                    }
                    if (Resolution == "200")
                    {
                        axKScan.ScanDpi = 8;
                        return true;
                    }
                    if (Resolution == "240")
                    {
                        axKScan.ScanDpi = 0x10;
                        return true;
                    }
                    if (Resolution == "300")
                    {
                        axKScan.ScanDpi = 0x20;
                        return true;
                    }
                    if (Resolution == "360")
                    {
                        axKScan.ScanDpi = 0x400;
                        return true;
                    }
                    if (Resolution == "400")
                    {
                        axKScan.ScanDpi = 0x40;
                        return true;
                    }
                    if (Resolution == "600")
                    {
                        axKScan.ScanDpi = 0x80;
                        return true;
                    }
                    if (Resolution == "720")
                    {
                        axKScan.ScanDpi = 0x800;
                        return true;
                    }
                }
                axKScan.ScanDpi = 8;
                Scanner.Resolution = "200";
                return true;
            }
            catch (Exception exception)
            {
                Utils.LogWrite(exception.Message, "frmComponents.SetScannerResolution");
                MessageBox.Show("Chyba při nastavení rozlišení skenovaní", "Warning", MessageBoxButtons.OK);
            }
            return false;
        }

        /// <summary>
        /// Reads source, process mode and side from the current static profile; Scanner must be
        /// set.
        /// </summary>
        public static bool SetScannerSource()
        {
            return SetScannerSource(Scanner.Source, Scanner.Process, Scanner.Side);
        }

        /// <summary>
        /// "Sklo" selects source 1 and forces simplex. "Podavač" selects source 2, and duplex
        /// follows Side. For either source, "Single" selects the default device method and "Batch"
        /// selects the device-dialog method; any other Process value leaves the method unchanged.
        /// An unrecognised Source adopts whatever source the control already has and rewrites the
        /// profile to match. An exception shows a message naming the requested Source and returns
        /// false.
        /// </summary>
        public static bool SetScannerSource(string Source, string Process, string Side)
        {
            try
            {
                Utils.StartWork();
                if (Source != null)
                {
                    if (Source == "Sklo")
                    {
                        axKScan.ScanSource = 1;
                        axKScan.ScanDuplex = false;
                        if (Process != null)
                        {
                            if (!(Process == "Single"))
                            {
                                if (Process == "Batch")
                                {
                                    axKScan.DeviceMethod = KScanLib.enumDeviceMethod.cMethodDeviceDialog;
                                }
                            }
                            else
                            {
                                axKScan.DeviceMethod = KScanLib.enumDeviceMethod.cMethodDefault;
                            }
                        }
                        return true;
                    }
                    if (Source == "Podavač")
                    {
                        axKScan.ScanSource = 2;
                        if (Process != null)
                        {
                            if (!(Process == "Single"))
                            {
                                if (Process == "Batch")
                                {
                                    axKScan.DeviceMethod = KScanLib.enumDeviceMethod.cMethodDeviceDialog;
                                }
                            }
                            else
                            {
                                axKScan.DeviceMethod = KScanLib.enumDeviceMethod.cMethodDefault;
                            }
                        }
                        // A null or unrecognised Side leaves ScanDuplex at its previous value.
                        if (Side != null)
                        {
                            if (!(Side == "SingleSide"))
                            {
                                if (Side == "Duplex")
                                {
                                    axKScan.ScanDuplex = true;
                                }
                            }
                            else
                            {
                                axKScan.ScanDuplex = false;
                            }
                        }
                        return true;
                    }
                }
                // Fallback for a null or unknown Source. Glass (1) becomes single-page simplex,
                // and the feeder (2) becomes batch duplex. Any other current source changes
                // nothing and still returns true.
                if (axKScan.ScanSource == 1)
                {
                    Scanner.Source = "Sklo";
                    Scanner.Process = "Single";
                    Scanner.Side = "SingleSide";
                    axKScan.ScanSource = 1;
                    axKScan.DeviceMethod = KScanLib.enumDeviceMethod.cMethodDefault;
                    axKScan.ScanDuplex = false;
                    return true;
                }
                if (axKScan.ScanSource == 2)
                {
                    Scanner.Source = "Podavač";
                    Scanner.Process = "Batch";
                    Scanner.Side = "Duplex";
                    axKScan.ScanSource = 2;
                    axKScan.DeviceMethod = KScanLib.enumDeviceMethod.cMethodDeviceDialog;
                    axKScan.ScanDuplex = true;
                }
                return true;
            }
            catch (Exception exception)
            {
                string text = "Váš scanner nepodporuje nebo není dostupné skenování '" + Source + "'. Prosím upravte zdroj Scanneru v Nastavení profilu!";
                Utils.LogWrite(exception.ToString() + " -->> " + text, "frmComponents.SetScannerSource");
                MessageBox.Show(text, "Chyba", MessageBoxButtons.OK, MessageBoxIcon.Hand);
            }
            return false;
        }

        /// <summary>
        /// Static accessors over the shared control and profile fields. Assigning through them
        /// replaces the reference used by every static setter.
        /// </summary>
        public static AxKimgpLib.AxKImgp AxKImgp
        {
            get
            {
                return axKImgp;
            }
            set
            {
                axKImgp = value;
            }
        }

        public static AxKScanLib.AxKScan AxKScan
        {
            get
            {
                return axKScan;
            }
            set
            {
                axKScan = value;
            }
        }

        public static AxKViewLib.AxKView AxKView
        {
            get
            {
                return axKView;
            }
            set
            {
                axKView = value;
            }
        }

        public static IScan Scanner
        {
            get
            {
                return fScanner;
            }
            set
            {
                fScanner = value;
            }
        }

        public static ConfigManager Settings
        {
            get
            {
                return fSettings;
            }
            set
            {
                fSettings = value;
            }
        }

        /// <summary>
        /// Returns the part of the product version before the first dot, e.g. "5.2.1" gives "5".
        /// Only the string "5" enables the INI setup in SetScannerINIFile. It needs fVersionVRS to
        /// have been set by a successful parameterless construction.
        /// </summary>
        public static string VersionVRS
        {
            get
            {
                string[] strArray = fVersionVRS.Split(".".ToCharArray());
                if (strArray.Length > 0)
                {
                    return strArray[0];
                }
                return "0";
            }
        }
    }
}
