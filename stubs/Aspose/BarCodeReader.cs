// Stand-in for Aspose.BarCode's recognition API (Aspose.BarCode.BarCodeRecognition): BarCodeReader reads the
// real barcodes of an image file or bitmap through ZXing.Net, of the common 1-D and 2-D types, in every
// direction; Read() steps through them, GetCodeText() gives the current one.
// Only the members SyraLia's scanning module calls.
using System;
using System.Collections.Generic;
using System.Drawing;
using StandIn.Barcodes;
using ZXing;

namespace Aspose.BarCode.BarCodeRecognition
{
    /// <summary>The set of barcode types to look for.</summary>
    public sealed class DecodeType
    {
        internal readonly BarcodeFormat[] Formats;

        DecodeType(params BarcodeFormat[] formats) { Formats = formats; }

        public static readonly DecodeType MostCommonTypes = new DecodeType(
            BarcodeFormat.CODE_39, BarcodeFormat.CODE_128, BarcodeFormat.CODE_93, BarcodeFormat.CODABAR,
            BarcodeFormat.EAN_13, BarcodeFormat.EAN_8, BarcodeFormat.UPC_A, BarcodeFormat.UPC_E, BarcodeFormat.ITF,
            BarcodeFormat.QR_CODE, BarcodeFormat.DATA_MATRIX, BarcodeFormat.PDF_417, BarcodeFormat.AZTEC);
    }

    public class BarCodeReader : IDisposable
    {
        List<FoundCode> codes;
        int current = -1;

        public BarCodeReader(string fileName, DecodeType type)
        {
            using (var img = Image.FromFile(fileName))
            using (var bmp = new Bitmap(img))
                codes = BarcodeScan.Read(bmp, type.Formats, BarcodeScan.AllAngles, false, true);
        }

        public BarCodeReader(Bitmap bitmap, DecodeType type)
        {
            codes = BarcodeScan.Read(bitmap, type.Formats, BarcodeScan.AllAngles, false, true);
        }

        /// <summary>Moves to the next barcode found; false when there is none left.</summary>
        public bool Read()
        {
            if (codes == null) throw new ObjectDisposedException("BarCodeReader");
            if (current + 1 >= codes.Count) return false;
            current++;
            return true;
        }

        public string GetCodeText()
        {
            if (codes == null) throw new ObjectDisposedException("BarCodeReader");
            if (current < 0 || current >= codes.Count) throw new InvalidOperationException("Read() has not found a barcode.");
            return codes[current].Text;
        }

        public void Close()
        {
            codes = null;
        }

        public void Dispose()
        {
            Close();
        }
    }
}
