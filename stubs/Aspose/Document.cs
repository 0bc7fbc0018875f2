// Stand-in for Aspose.Pdf's document model (namespace Aspose.Pdf): Document opens, builds (pages from images),
// merges (Pages.Add of another document's pages), counts and saves PDFs by handing on to PDFsharp 6.2.4.
// Pages are numbered from 1. Only the members SyraLia's scanning module calls, plus building a page from an
// image file for the module's PDF export.
using System;
using System.Collections;
using System.Collections.Generic;
using System.IO;
using PdfSharp.Drawing;
using PdfSharp.Pdf;
using PdfSharp.Pdf.IO;
using StandIn.Imaging;

namespace Aspose.Pdf
{
    public class Document : IDisposable
    {
        PdfDocument pdf;
        readonly PageCollection pages;

        /// <summary>A new, empty document.</summary>
        public Document()
        {
            pdf = new PdfDocument();
            pages = new PageCollection(this);
        }

        /// <summary>Opens the PDF file.</summary>
        public Document(string fileName)
        {
            using (var fs = File.OpenRead(fileName))
                pdf = PdfReader.Open(fs, PdfDocumentOpenMode.Modify);
            pages = new PageCollection(this);
        }

        internal PdfDocument Pdf { get { return pdf; } }

        public PageCollection Pages { get { return pages; } }

        /// <summary>The document as PDF bytes (its current state).</summary>
        internal byte[] ToBytes()
        {
            byte[] bytes;
            using (var ms = new MemoryStream())
            {
                pdf.Save(ms, false);
                bytes = ms.ToArray();
            }
            // PDFsharp freezes a document once saved: go on with a fresh copy of what was written.
            pdf.Dispose();
            pdf = PdfReader.Open(new MemoryStream(bytes), PdfDocumentOpenMode.Modify);
            return bytes;
        }

        public void Save(string fileName)
        {
            if (pdf.PageCount == 0) throw new InvalidOperationException("The document has no pages.");
            byte[] bytes = ToBytes();
            File.WriteAllBytes(fileName, bytes);
        }

        public void Save(Stream stream)
        {
            if (pdf.PageCount == 0) throw new InvalidOperationException("The document has no pages.");
            byte[] bytes = ToBytes();
            stream.Write(bytes, 0, bytes.Length);
        }

        public void Dispose()
        {
            if (pdf != null) pdf.Dispose();
            pdf = null;
        }
    }

    public class PageCollection : IEnumerable<Page>
    {
        readonly Document owner;

        internal PageCollection(Document owner) { this.owner = owner; }

        public int Count { get { return owner.Pdf.PageCount; } }

        /// <summary>Page by number, from 1.</summary>
        public Page this[int number]
        {
            get
            {
                if (number < 1 || number > Count) throw new IndexOutOfRangeException("Page number " + number + " is not in 1.." + Count + ".");
                return new Page(owner, number);
            }
        }

        /// <summary>Adds a new empty page (A4 portrait) at the end.</summary>
        public Page Add()
        {
            PdfPage p = owner.Pdf.AddPage();
            p.Width = XUnit.FromMillimeter(210);
            p.Height = XUnit.FromMillimeter(297);
            return new Page(owner, owner.Pdf.PageCount);
        }

        /// <summary>Appends copies of all pages of another document.</summary>
        public void Add(PageCollection other)
        {
            byte[] bytes = other.owner.ToBytes();
            using (var ms = new MemoryStream(bytes))
            using (PdfDocument source = PdfReader.Open(ms, PdfDocumentOpenMode.Import))
            {
                foreach (PdfPage p in source.Pages) owner.Pdf.AddPage(p);
            }
        }

        public IEnumerator<Page> GetEnumerator()
        {
            for (int i = 1; i <= Count; i++) yield return new Page(owner, i);
        }

        IEnumerator IEnumerable.GetEnumerator() { return GetEnumerator(); }
    }

    public class Page
    {
        internal readonly Document Owner;
        internal readonly int Number;

        internal Page(Document owner, int number) { Owner = owner; Number = number; }

        PdfPage Pdf { get { return Owner.Pdf.Pages[Number - 1]; } }

        /// <summary>Page width in points.</summary>
        public double Width { get { return Pdf.Width.Point; } }
        /// <summary>Page height in points.</summary>
        public double Height { get { return Pdf.Height.Point; } }

        /// <summary>
        /// Makes the page the size of the image (pixels at its resolution) and fills it with the image (first
        /// page of the file). compress: JPEG for colour and grey, else lossless (Flate).
        /// </summary>
        public void AddImage(string imageFile, bool compress = true)
        {
            using (Raster r = ImageCodec.Load(imageFile, 0))
            using (var ms = new MemoryStream())
            {
                System.Drawing.Imaging.ImageFormat format = compress && r.Kind != PixelKind.BlackWhite
                    ? System.Drawing.Imaging.ImageFormat.Jpeg : System.Drawing.Imaging.ImageFormat.Png;
                r.Bitmap.Save(ms, format);
                ms.Position = 0;
                PdfPage p = Pdf;
                double w = r.Bitmap.Width * 72.0 / r.DpiX, h = r.Bitmap.Height * 72.0 / r.DpiY;
                p.Width = XUnit.FromPoint(w);
                p.Height = XUnit.FromPoint(h);
                using (XImage img = XImage.FromStream(ms))
                using (XGraphics g = XGraphics.FromPdfPage(p))
                    g.DrawImage(img, 0, 0, w, h);
            }
        }
    }
}
