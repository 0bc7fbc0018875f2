// Part of the Athena server stand-in (see Program.cs): DM_Soubor_ConvertToPDFA. PDFsharp can't mark an existing
// file as PDF/A, so every page of the sent PDF is drawn as a tagged figure into a new PDF/A document (XMP metadata
// with pdfaid, output intent). The OCR the client may ask for (IsOCR) is not done here.
using System.IO;
using PdfSharp.Drawing;
using PdfSharp.Pdf;
using PdfSharp.Pdf.Structure;
using PdfSharp.UniversalAccessibility;

namespace AthenaServer
{
    static class PdfA
    {
        public static byte[] Convert(byte[] pdf, string displayName)
        {
            XPdfForm form = XPdfForm.FromStream(new MemoryStream(pdf));
            PdfDocument document = new PdfDocument();
            document.Info.Title = displayName ?? "";
            document.SetPdfA();
            StructureBuilder structure = UAManager.ForDocument(document).StructureBuilder;
            for (int i = 1; i <= form.PageCount; i++)
            {
                form.PageNumber = i;
                PdfPage page = document.AddPage();
                page.Width = XUnit.FromPoint(form.PointWidth);
                page.Height = XUnit.FromPoint(form.PointHeight);
                using (XGraphics graphics = XGraphics.FromPdfPage(page))
                {
                    structure.BeginElement(PdfIllustrationElementTag.Figure, "Strana " + i, new XRect(0, 0, form.PointWidth, form.PointHeight));
                    graphics.DrawImage(form, 0, 0);
                    structure.End();
                }
            }
            MemoryStream result = new MemoryStream();
            document.Save(result);
            return result.ToArray();
        }
    }
}
