// Stand-in for ImageEn .NET's TWAIN parameters (HiComponents.IEvolution.TWainParams). There is no TWAIN
// here: the stand-in device is a "sheet feeder" whose sheets are the image files of a folder. The folder
// is named by the environment variable SYRALIA_SCAN_FOLDER, else by the appSettings key of the same name
// in the program's .config file, else by ScanFolder set in code. The device offers the pixel types
// black-and-white, grey and RGB and the resolutions 100..600 dpi, and applies them to each sheet.
using System;
using System.Collections.Generic;
using System.Configuration;
using System.IO;
using StandIn.Imaging;

namespace HiComponents.IEvolution
{
    /// <summary>A capability of the device: its list of values, range and the value set for the next scan.</summary>
    public class TWainCapability
    {
        readonly List<double> values;

        internal TWainCapability(IEnumerable<double> values, double current)
        {
            this.values = new List<double>(values);
            CurrentValue = current;
        }

        public int Count { get { return values.Count; } }
        public double this[int index] { get { return values[index]; } }
        public double RangeMin { get { return values.Count == 0 ? 0 : values[0]; } }
        public double RangeMax { get { return values.Count == 0 ? 0 : values[values.Count - 1]; } }
        /// <summary>The value the device uses when it scans.</summary>
        public double CurrentValue { get; set; }
    }

    public class TWainParams
    {
        /// <summary>Pixel types (the TWAIN TWPT_ numbers).</summary>
        public const int TW_BlackWhite = 0;
        public const int TW_GrayScale = 1;
        public const int TW_RGB = 2;

        /// <summary>Name of the environment variable (and appSettings key) that names the scan folder.</summary>
        public const string ScanFolderVariable = "SYRALIA_SCAN_FOLDER";
        /// <summary>The device's product name.</summary>
        public const string FolderSourceName = "SyraLia folder scanner";

        readonly TWainCapability xResolution = new TWainCapability(new double[] { 100, 150, 200, 240, 300, 400, 600 }, 0);
        readonly TWainCapability pixelType = new TWainCapability(new double[] { TW_BlackWhite, TW_GrayScale, TW_RGB }, TW_RGB);
        string scanFolder;

        public TWainParams()
        {
            Sources = new List<string>();
            if (!string.IsNullOrEmpty(ScanFolder)) Sources.Add(FolderSourceName);
        }

        /// <summary>Folder whose image files are the sheets. Defaults to SYRALIA_SCAN_FOLDER (variable or appSettings).</summary>
        public string ScanFolder
        {
            get
            {
                if (!string.IsNullOrEmpty(scanFolder)) return scanFolder;
                string v = Environment.GetEnvironmentVariable(ScanFolderVariable);
                if (string.IsNullOrEmpty(v))
                {
                    try { v = ConfigurationManager.AppSettings[ScanFolderVariable]; }
                    catch (ConfigurationErrorsException) { v = null; }
                }
                return v;
            }
            set
            {
                scanFolder = value;
                if (!string.IsNullOrEmpty(value) && !Sources.Contains(FolderSourceName)) Sources.Add(FolderSourceName);
            }
        }

        /// <summary>Names of the TWAIN sources (the folder device, when a folder is set).</summary>
        public List<string> Sources { get; private set; }

        public int ActiveSource { get; set; }

        /// <summary>Makes the source of that name active; false when there is none.</summary>
        public bool SelectSourceByName(string name)
        {
            int i = Sources.FindIndex(s => string.Equals(s, name, StringComparison.OrdinalIgnoreCase));
            if (i < 0) return false;
            ActiveSource = i;
            return true;
        }

        internal string ActiveSourceFolder
        {
            get { return ActiveSource >= 0 && ActiveSource < Sources.Count ? ScanFolder : null; }
        }

        /// <summary>The folder device reads both sides of a sheet as separate files: it reports duplex.</summary>
        public bool DuplexSupported { get { return Sources.Count > 0; } }

        /// <summary>Resolutions in dpi; CurrentValue 0 keeps each sheet's own resolution.</summary>
        public TWainCapability XResolution { get { return xResolution; } }

        /// <summary>Pixel types TW_BlackWhite, TW_GrayScale, TW_RGB; CurrentValue is applied to each sheet.</summary>
        public TWainCapability PixelType { get { return pixelType; } }

        // The feeder: sheets still to scan in this batch (null when no batch is running).
        Queue<string> feeder;
        Queue<Raster> sheetsOfFile = new Queue<Raster>();

        /// <summary>The next sheet of the batch, with the settings applied; null at the end of the batch.</summary>
        internal Raster NextSheet()
        {
            string folder = ActiveSourceFolder;
            if (string.IsNullOrEmpty(folder) || !Directory.Exists(folder)) { feeder = null; return null; }
            if (feeder == null) feeder = new Queue<string>(ImageCodec.ImageFilesOf(folder));
            while (sheetsOfFile.Count == 0)
            {
                if (feeder.Count == 0) { feeder = null; return null; }
                foreach (Raster r in ImageCodec.LoadAll(feeder.Dequeue())) sheetsOfFile.Enqueue(r);
            }
            Raster sheet = sheetsOfFile.Dequeue();
            Apply(sheet);
            return sheet;
        }

        internal void Apply(Raster sheet)
        {
            if (xResolution.CurrentValue > 0)
                ImageCodec.Resample(sheet, (float)xResolution.CurrentValue, (float)xResolution.CurrentValue);
            switch ((int)pixelType.CurrentValue)
            {
                case TW_BlackWhite:
                    if (sheet.Kind != PixelKind.BlackWhite) ImageCodec.ToBlackWhiteThreshold(sheet.Bitmap, 128);
                    sheet.Kind = PixelKind.BlackWhite;
                    break;
                case TW_GrayScale:
                    if (sheet.Kind == PixelKind.Color) ImageCodec.ToGray(sheet.Bitmap);
                    if (sheet.Kind != PixelKind.BlackWhite) sheet.Kind = PixelKind.Gray;
                    break;
            }
        }
    }
}
