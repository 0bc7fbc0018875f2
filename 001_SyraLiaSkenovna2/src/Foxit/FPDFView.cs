/*
 * Declares P/Invoke entry points into fpdfview.dll for loading a PDF from a file or from memory,
 * reading the page count and page size, rendering a page into a device context, and closing pages
 * and documents. Documents and pages are identified by int handles: the handle from
 * FPDF_LoadDocument or FPDF_LoadMemDocument goes to the page calls, and the one from FPDF_LoadPage
 * goes to the size, render and close calls.
 */
using System;
using System.Runtime.InteropServices;
using System.Drawing.Imaging;

namespace Foxit
{
    public class FPDFView
    {
        [DllImport("fpdfview.dll")]
        public static extern void FPDF_InitLibrary(IntPtr hInstance);

        [DllImport("fpdfview.dll")]
        public static extern void FPDF_DestroyLibrary();

        [DllImport("fpdfview.dll")]
        public static extern void FPDF_UnlockDLL(string license_id, string unlock_code);

        [DllImport("fpdfview.dll")]
        public static extern int FPDF_LoadDocument(string file_path, string password);

        /// <summary>
        /// mem points to the PDF bytes in unmanaged or pinned memory, and size is their length in
        /// bytes.
        /// </summary>
        [DllImport("fpdfview.dll")]
        public static extern int FPDF_LoadMemDocument(IntPtr mem, int size, string password);

        [DllImport("fpdfview.dll")]
        public static extern int FPDF_GetPageCount(int pdf_doc);

        [DllImport("fpdfview.dll")]
        public static extern int FPDF_LoadPage(int pdf_doc, int page_index);

        [DllImport("fpdfview.dll")]
        public static extern double FPDF_GetPageWidth(int pdf_page);

        [DllImport("fpdfview.dll")]
        public static extern double FPDF_GetPageHeight(int pdf_page);

        /// <summary>
        /// hdc is a Windows device context handle; start and size give the target rectangle on it.
        /// </summary>
        [DllImport("fpdfview.dll")]
        public static extern void FPDF_RenderPage(IntPtr hdc, int pdf_page,
           int start_x, int start_y, int size_x, int size_y,
           int rotate, int flags);

        [DllImport("fpdfview.dll")]
        public static extern int FPDF_ClosePage(int pdf_page);

        [DllImport("fpdfview.dll")]
        public static extern int FPDF_CloseDocument(int pdf_doc);



    }

}
