// Stand-in for Bytescout BarCode Reader (namespace Bytescout.BarCodeReader): the Reader reads real barcodes
// through ZXing.Net, only of the types switched on, only in the quarters of the page set in ScanArea, only
// in the reading directions set in Orientation, and also as negatives when SearchNegative is set.
// RegistrationName/RegistrationKey are kept as given (no registration check here).
// Only the members SyraLia's scanning module calls.
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Linq;
using StandIn.Barcodes;

namespace Bytescout.BarCodeReader
{
    [Flags]
    public enum ScanAreaType
    {
        None = 0,
        TopLeftQuarter = 1,
        TopRightQuarter = 2,
        BottomLeftQuarter = 4,
        BottomRightQuarter = 8,
        WholePage = TopLeftQuarter | TopRightQuarter | BottomLeftQuarter | BottomRightQuarter,
    }

    /// <summary>Reading directions: horizontal = left to right, vertical = top to bottom; mirrored = the opposite way.</summary>
    [Flags]
    public enum OrientationType
    {
        SearchHorizontal = 1,
        SearchVertical = 2,
        SearchLeftTopToBottomDiagonal = 4,
        SearchLeftBottomToTopDiagonal = 8,
        SearchHorizontalMirrored = 16,
        SearchVerticalMirrored = 32,
        SearchLeftTopToBottomDiagonalMirrored = 64,
        SearchLeftBottomToTopDiagonalMirrored = 128,
        SearchAll = 255,
    }

    /// <summary>Which barcode types the reader looks for.</summary>
    public class BarcodeTypeSelector
    {
        public bool Code39 { get; set; }

        internal List<ZXing.BarcodeFormat> Formats
        {
            get
            {
                var list = new List<ZXing.BarcodeFormat>();
                if (Code39) list.Add(ZXing.BarcodeFormat.CODE_39);
                return list;
            }
        }
    }

    public class FoundBarcode
    {
        public string Value { get; internal set; }
    }

    public class Reader
    {
        readonly BarcodeTypeSelector types = new BarcodeTypeSelector();

        public Reader()
        {
            ScanArea = ScanAreaType.WholePage;
            Orientation = OrientationType.SearchHorizontal;
        }

        public string RegistrationName { get; set; }
        public string RegistrationKey { get; set; }
        public BarcodeTypeSelector BarcodeTypesToFind { get { return types; } }
        public ScanAreaType ScanArea { get; set; }
        public OrientationType Orientation { get; set; }
        public bool SearchNegative { get; set; }

        public FoundBarcode[] ReadFrom(string fileName)
        {
            using (var img = Image.FromFile(fileName))
            using (var bmp = new Bitmap(img))
                return ReadFrom(bmp);
        }

        public FoundBarcode[] ReadFrom(Bitmap bitmap)
        {
            List<Rectangle> areas = Areas(bitmap.Size);
            if (areas.Count == 0) return new FoundBarcode[0];
            List<FoundCode> codes = BarcodeScan.Read(bitmap, types.Formats, Angles(), SearchNegative, true, areas);
            return codes.Select(c => new FoundBarcode { Value = c.Text }).ToArray();
        }

        List<int> Angles()
        {
            var a = new List<int>();
            if ((Orientation & OrientationType.SearchHorizontal) != 0) a.Add(0);
            if ((Orientation & OrientationType.SearchLeftTopToBottomDiagonal) != 0) a.Add(45);
            if ((Orientation & OrientationType.SearchVertical) != 0) a.Add(90);
            if ((Orientation & OrientationType.SearchLeftBottomToTopDiagonalMirrored) != 0) a.Add(135);
            if ((Orientation & OrientationType.SearchHorizontalMirrored) != 0) a.Add(180);
            if ((Orientation & OrientationType.SearchLeftTopToBottomDiagonalMirrored) != 0) a.Add(225);
            if ((Orientation & OrientationType.SearchVerticalMirrored) != 0) a.Add(270);
            if ((Orientation & OrientationType.SearchLeftBottomToTopDiagonal) != 0) a.Add(315);
            return a;
        }

        /// <summary>The largest rectangles made of the chosen quarters (a code on a border between two chosen quarters is found).</summary>
        List<Rectangle> Areas(Size size)
        {
            int hw = size.Width / 2, hh = size.Height / 2;
            bool tl = (ScanArea & ScanAreaType.TopLeftQuarter) != 0, tr = (ScanArea & ScanAreaType.TopRightQuarter) != 0;
            bool bl = (ScanArea & ScanAreaType.BottomLeftQuarter) != 0, br = (ScanArea & ScanAreaType.BottomRightQuarter) != 0;
            var list = new List<Rectangle>();
            if (tl && tr && bl && br) { list.Add(new Rectangle(0, 0, size.Width, size.Height)); return list; }
            if (tl && tr) list.Add(new Rectangle(0, 0, size.Width, hh));
            if (bl && br) list.Add(new Rectangle(0, hh, size.Width, size.Height - hh));
            if (tl && bl) list.Add(new Rectangle(0, 0, hw, size.Height));
            if (tr && br) list.Add(new Rectangle(hw, 0, size.Width - hw, size.Height));
            if (tl && !list.Any(r => r.Contains(new Rectangle(0, 0, hw, hh)))) list.Add(new Rectangle(0, 0, hw, hh));
            if (tr && !list.Any(r => r.Contains(new Rectangle(hw, 0, size.Width - hw, hh)))) list.Add(new Rectangle(hw, 0, size.Width - hw, hh));
            if (bl && !list.Any(r => r.Contains(new Rectangle(0, hh, hw, size.Height - hh)))) list.Add(new Rectangle(0, hh, hw, size.Height - hh));
            if (br && !list.Any(r => r.Contains(new Rectangle(hw, hh, size.Width - hw, size.Height - hh)))) list.Add(new Rectangle(hw, hh, size.Width - hw, size.Height - hh));
            return list;
        }
    }
}
