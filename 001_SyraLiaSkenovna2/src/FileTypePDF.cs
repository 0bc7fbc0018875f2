/*
 * Loads a PDF file into unmanaged memory through the Foxit PDF viewer library and renders single
 * pages to bitmaps at a chosen quality. OpenPdf copies the file bytes into a native buffer and
 * keeps the document handle and buffer pointer in fields. GetPageCount and GetPage both use that
 * handle. ClosePdf releases the handle and the buffer, so it should follow the last GetPage call.
 */
using System;
using System.Runtime.InteropServices;
using System.IO;
using System.IO.IsolatedStorage;
using System.Drawing;
using System.Drawing.Imaging;
using System.Drawing.Drawing2D;
using System.Windows.Forms;
using Foxit;

namespace SyraLia.Skenovna2
{
    class FileTypePDF
    {

        private const string _cMyClass = "FileTypePDF.";
        /// <summary>
        /// Document handle from the library; it is 0 when no document is loaded or loading failed.
        /// </summary>
        private int fDocument;
        /// <summary>
        /// Native copy of the PDF bytes; the library reads from it for as long as the document is
        /// open.
        /// </summary>
        private IntPtr hMem;

        public void OpenPdf(string File)
        {
            //https://developers.foxitsoftware.com/support/forum/showthread.php?tid=1352
            //https://developers.foxitsoftware.com/support/forum/showthread.php?tid=1828
            //https://developers.foxitsoftware.com/support/forum/showthread.php?tid=1859
            //https://developers.foxitsoftware.com/support/forum/showthread.php?tid=1962

            try
            {
                // License start
                FPDFView.FPDF_UnlockDLL("YOUR_FOXIT_LICENSE_ID", "YOUR_FOXIT_UNLOCK_CODE");

                using (FileStream fs = new FileStream(File, FileMode.Open, FileAccess.Read, FileShare.Read))
                {
                    // The whole file is read at once, and its length is cast to int, so the file
                    // must fit in an int-sized buffer.
                    byte[] buffer = new byte[fs.Length];
                    IntPtr hMemBuffer = Marshal.AllocHGlobal(buffer.Length);
                    // Kept in the field so that both the failure path below and ClosePdf can free
                    // the same block.
                    hMem = hMemBuffer;
                    fs.Read(buffer, 0, (int)fs.Length);
                    Marshal.Copy(buffer, 0, hMemBuffer, (int)fs.Length);

                    //Opens a PDF document from the file contents in memory.
                    fDocument = FPDFView.FPDF_LoadMemDocument(hMemBuffer, (int)fs.Length, null);
                }
            }
            catch (Exception ex)
            {
                // Resetting the handle to 0 tells the finally block to free the buffer, because no
                // document now refers to it.
                Utils.LogWrite(ex.Message, _cMyClass + "OpenPdf");
                fDocument = 0;
            }
            finally
            {
                // The buffer must stay valid while the document is open; ClosePdf frees it.
                if (fDocument == 0 && hMem != IntPtr.Zero)
                {
                    Marshal.FreeHGlobal(hMem);
                    hMem = IntPtr.Zero;
                }
                GC.Collect();
                GC.WaitForPendingFinalizers();
                GC.Collect();
            }
        }

        /// <summary>
        /// Returns the library's page count for the current handle, or 0 if the call throws.
        /// </summary>
        public int GetPageCount()
        {
            try
            {
                return FPDFView.FPDF_GetPageCount(fDocument);
            }
            catch (Exception ex)
            {
                Utils.LogWrite(ex.Message, _cMyClass + "GetPageCount");
                return 0;
            }
        }

        public Bitmap GetPage(int Page, string Quality)
        {
            //https://developers.foxitsoftware.com/support/forum/showthread.php?tid=1352
            int Resolution = 100;
            //Gets the handle to the specified page.
            int pPage = FPDFView.FPDF_LoadPage(fDocument, Page);
            int Width = (int)FPDFView.FPDF_GetPageWidth(pPage);
            int Height = (int)FPDFView.FPDF_GetPageHeight(pPage);

            // Quality must name a KeyImportQuality member, because Enum.Parse throws otherwise and
            // that happens outside the try. Each level sets the bitmap DPI and scales the page
            // size by the same factor relative to 100.
            switch ((CtlSkenovna2.KeyImportQuality)Enum.Parse(typeof(CtlSkenovna2.KeyImportQuality), Quality))
            {
                case CtlSkenovna2.KeyImportQuality.OBY:
                    Resolution = 100;
                    break;
                case CtlSkenovna2.KeyImportQuality.STR:
                    Resolution = 150;
                    // Integer arithmetic truncates. For example, a width of 612 becomes 612*15/10
                    // = 918.
                    Width = Width * 15 / 10;
                    Height = Height * 15 / 10;
                    break;
                case CtlSkenovna2.KeyImportQuality.VYS:
                    Resolution = 200;
                    Width = Width * 20 / 10;
                    Height = Height * 20 / 10;
                    break;
                case CtlSkenovna2.KeyImportQuality.MAX:
                    Resolution = 300;
                    Width = Width * 30 / 10;
                    Height = Height * 30 / 10;
                    break;
                default:
                    break;
            }

            try
            {
                MemoryStream ImageStream = new MemoryStream();

                using (Bitmap memBmp = new Bitmap(Width, Height, System.Drawing.Imaging.PixelFormat.Format24bppRgb))
                {
                    memBmp.SetResolution(Resolution, Resolution);

                    using (System.Drawing.Graphics memGrp = System.Drawing.Graphics.FromImage(memBmp))
                    {
                        // Pre-filling with white means page areas the renderer leaves unpainted
                        // come out white instead of the new bitmap's zeroed black.
                        memGrp.FillRectangle(Brushes.White, 0, 0, Width, Height);
                        // Renders contents of a page to a device independent bitmap.
                        FPDFView.FPDF_RenderPage(memGrp.GetHdc(), pPage, 0, 0, memBmp.Width, memBmp.Height, 0, 0);
                        // The device context must be released before the Graphics or bitmap is
                        // used or disposed again.
                        memGrp.ReleaseHdc();
                    }

                    //Releases the handle of a page.
                    FPDFView.FPDF_ClosePage(pPage);
                    //Writes the content of the System.Drawing.Image to a specified stream in a specified image format.
                    memBmp.Save(ImageStream, System.Drawing.Imaging.ImageFormat.Jpeg);
                    memBmp.Dispose();
                    GC.Collect();
                    GC.WaitForPendingFinalizers();
                    GC.Collect();
                    // The result is decoded from the JPEG bytes, so it is a lossy copy. The
                    // MemoryStream stays open because a Bitmap created from a stream needs that
                    // stream for its lifetime.
                    return new Bitmap(ImageStream);
                }
            }
            catch (Exception ex)
            {
                Utils.LogWrite(ex.Message, _cMyClass + "GetPage");
                return null;
            }
        }

        /// <summary>
        /// Closes the document and frees the native buffer. Zeroing hMem makes a repeated call skip
        /// the free.
        /// </summary>
        public void ClosePdf()
        {
            try
            {
                // Closes a loaded PDF document.
                FPDFView.FPDF_CloseDocument(fDocument);
                if (hMem != IntPtr.Zero)
                {
                    Marshal.FreeHGlobal(hMem);
                    hMem = IntPtr.Zero;
                }
                GC.WaitForPendingFinalizers();
                GC.Collect();
            }
            catch (Exception ex)
            {
                Utils.LogWrite(ex.Message, _cMyClass + "ClosePdf");
            }
        }
    }
}
