/*
 * Wraps an Aspose.Pdf document loaded from a path, reports its page count and renders one page to
 * a Bitmap at a DPI chosen from the import settings. It also merges a list of single-file PDFs
 * into size-limited output files. The path constructor is the only place the shared document field
 * is set; if loading fails, the error is logged and the field stays null, which makes the page
 * count 0 and the render methods return null. The merge method never touches that field, so it
 * also works on an instance made with the parameterless constructor, and it deletes its input
 * files when done.
 */
using System;
using System.Collections.Generic;
using Aspose.Pdf;
using Aspose.Pdf.Devices;
using System.Drawing;
using System.IO;

namespace SyraLia.Skenovna2
{
    class AsposePDF
    {
        /// <summary>
        /// Prefix for the log source, so each entry reads as class name plus method name.
        /// </summary>
        private const string _cMyClass = "AsposePDF.";
        /// <summary>
        /// Set only by the path constructor; null after a failed load or with the parameterless
        /// constructor.
        /// </summary>
        Aspose.Pdf.Document fPDFDocument;

        /// <summary>
        /// A load failure is logged, not thrown, so callers learn of it only through a page count
        /// of 0 or null images.
        /// </summary>
        public AsposePDF(string FileName)
        {
            try
            {
                fPDFDocument = new Aspose.Pdf.Document(FileName);
            }
            catch (Exception Ex)
            {
                Utils.LogWrite(Ex.Message, _cMyClass + "AsposePDF");
            }
        }

        /// <summary>
        /// Leaves the document null, which is enough for getMaxSizedFilesThemis because it works
        /// only on its arguments.
        /// </summary>
        public AsposePDF()
        {
        }

        public int GetPDFPagesCount()
        {
            if (fPDFDocument == null)
            {
                return 0;
            }
            else
            {
                return fPDFDocument.Pages.Count;
            }
        }


        /// <summary>
        /// Sloučení PDF souborů do souborů omezených maximální velikostí - jen THEMIS kvůli názvu 
        /// </summary>
        /// <param name="filesNameList">Obsahuje cestu ke všem PDF, po zpracování se smažou</param>
        /// <param name="dokumentName">Název dokumentu určený podle jména PDF souboru</param>
        /// <param name="MaxVelikostSouboru">Maximální velikost jednoho souboru</param>
        /// <param name="pb_Status">Progressbar, kvůli zobrazení progressu</param>
        /// <param name="lbl_detailedInfo">Label na zobrazení informace kvůli jakému souboru se to teď dělá</param>
        /// <returns>Cesty k uloženým PDF souborům</returns>
        public List<string> getMaxSizedFilesThemis(List<string> filesNameList, string dokumentName, int MaxVelikostSouboru, progressBarThread pb_Status, labelThread lbl_detailedInfo)
        {
            // Files are taken in list order and packed greedily: the first file always opens a
            // chunk, and each next file is appended while the chunk's summed sizes stay below
            // MaxVelikostSouboru; otherwise the chunk is saved and that file starts a new one.
            // Sizes are the on-disk byte lengths of the inputs, not of the merged output.
            pb_Status.setValue(0);
            pb_Status.setMaximum(filesNameList.Count);
            List<string> returnValue = new List<string>();
            Aspose.Pdf.Document convertedDocument = new Aspose.Pdf.Document();
            // convertedVel is the byte total of the current chunk, pocetStran the 1-based number
            // of its first file, and pdfNumber the count of chunks started so far.
            Int32 convertedVel = 0, pocetStran = 1, pdfNumber = 1;
            // Used to detect the final iteration; an empty list throws here because index -1 is
            // out of range.
            string LastPDF = filesNameList[filesNameList.Count - 1];
            List<Aspose.Pdf.Document> openedDocuments = new List<Aspose.Pdf.Document>();
            foreach (string PDF in filesNameList)
            {
                pb_Status.performStep();
                // IndexOf is zero-based, so the label shows 0 for the first file.
                lbl_detailedInfo.setText("Stránka " + filesNameList.IndexOf(PDF) + " z " + filesNameList.Count);
                Aspose.Pdf.Document pageToConvert = new Aspose.Pdf.Document(PDF);
                // Every source document is kept in this list and disposed only after the loop,
                // once all chunks are saved.
                openedDocuments.Add(pageToConvert);
                Int32 pageSize = (Int32)new System.IO.FileInfo(PDF).Length;
                // The initial empty document has no pages, so the first file skips the size check,
                // and a single file larger than the limit still becomes a chunk on its own.
                if (convertedDocument.Pages.Count > 0)
                {
                    // Example with a maximum of 1000 and three 400-byte files: file 2 gives 800
                    // and is appended; file 3 gives 1200 >= 1000, so files 1 to 2 are saved as
                    // 'Str. 0001-0002.pdf' and file 3 starts the next chunk.
                    if (pageSize + convertedVel >= MaxVelikostSouboru)
                    {

                        //uložit a inicializovat 
                        String start = pocetStran.ToString().PadLeft(4, '0');
                        // The zero-based index of the current file equals the 1-based number of
                        // the previous file, which is the last file in the chunk being saved.
                        String end = (filesNameList.IndexOf(PDF)).ToString().PadLeft(4, '0');
                        string savePath = Path.GetDirectoryName(PDF) + @"\Str. " + start + "-" + end + ".pdf";
                        convertedDocument.Save(savePath);
                        returnValue.Add(savePath);
                        pdfNumber++;
                        // The current file becomes the new chunk instead of being appended, and
                        // the chunk's first-file number moves to it.
                        convertedDocument = pageToConvert;
                        convertedVel = pageSize;
                        pocetStran = filesNameList.IndexOf(PDF) + 1;
                    }
                    else
                    {
                        // Appends every page of the current source to the open chunk.
                        convertedDocument.Pages.Add(pageToConvert.Pages);
                        convertedVel += pageSize;
                    }
                }
                else
                {
                    convertedDocument = pageToConvert;
                    convertedVel = pageSize;
                    pocetStran = filesNameList.IndexOf(PDF) + 1;
                }
                // The last file always flushes the open chunk, whether that chunk was just started
                // or appended to.
                if (PDF.Equals(LastPDF))
                {
                    // pdfNumber is still 1 only when no chunk was saved inside the loop, so the
                    // whole set fits in one file, which is named after the document and placed in
                    // the first file's folder.
                    if (pdfNumber == 1)
                    {
                        string savePath = Path.GetDirectoryName(filesNameList[0]) + @"\" + dokumentName + ".pdf";
                        convertedDocument.Save(savePath);
                        returnValue.Add(savePath);
                    }
                    else
                    {
                        String start = pocetStran.ToString().PadLeft(4, '0');
                        // Continuing the example, the last chunk holds only file 3 and is saved as
                        // 'Str. 0003-0003.pdf'; the end is index plus one here because the current
                        // file belongs to this chunk.
                        String end = (filesNameList.IndexOf(PDF) + 1).ToString().PadLeft(4, '0');
                        string savePath = Path.GetDirectoryName(PDF) + @"\Str. " + start + "-" + end + ".pdf";
                        convertedDocument.Save(savePath);
                        returnValue.Add(savePath);
                    }
                }
            }
            foreach (Aspose.Pdf.Document openedDocument in openedDocuments)
            {
                openedDocument.Dispose();
            }
            // Deletion runs only after every save has succeeded; any earlier exception propagates
            // to the caller and leaves the inputs on disk.
            foreach (string path in filesNameList)
            {
                System.IO.File.Delete(path);
            }
            return returnValue;
        }



        /// <summary>
        /// Renders one page as TIFF or JPEG, chosen by Import.ImageFileType, and decodes it into a
        /// Bitmap. Any failure is logged and returns null, including a settings string that
        /// Enum.Parse cannot match to its enum.
        /// </summary>
        public Bitmap GetPDFImage(int PageNo, IScan Import)
        {
            try
            {
                if (fPDFDocument == null)
                {
                    return null;
                }
                // 100 DPI stays in effect for a quality value that parses but has no case below.
                Resolution Resolution = new Resolution(100);

                // Quality maps to DPI: OBY 100, STR 200, VYS 300, MAX 400.
                switch ((CtlSkenovna2.KeyImportQuality)Enum.Parse(typeof(CtlSkenovna2.KeyImportQuality), Import.ImportQuality))
                {
                    case CtlSkenovna2.KeyImportQuality.OBY:
                        {
                            Resolution = new Resolution(100);
                            break;
                        }
                    case CtlSkenovna2.KeyImportQuality.STR:
                        {
                            Resolution = new Resolution(200);
                            break;
                        }
                    case CtlSkenovna2.KeyImportQuality.VYS:
                        {
                            Resolution = new Resolution(300);
                            break;
                        }
                    case CtlSkenovna2.KeyImportQuality.MAX:
                        {
                            Resolution = new Resolution(400);
                            break;
                        }
                }

                // The stream is not disposed, because GDI+ needs a Bitmap's source stream to stay
                // open for as long as the Bitmap is used.
                MemoryStream MemStream = new MemoryStream();
                // Only TIFF goes through TiffDevice; every other file type renders as JPEG at
                // quality 100.
                switch ((CtlSkenovna2.FileType)Enum.Parse(typeof(CtlSkenovna2.FileType), Import.ImageFileType))
                {
                    case CtlSkenovna2.FileType.TIFF:
                        {
                            TiffSettings TiffSettings = new TiffSettings();
                            // Only CCITT4 and LZW set a compression; any other value of the enum
                            // gives uncompressed TIFF.
                            switch ((CtlSkenovna2.Compresse)Enum.Parse(typeof(CtlSkenovna2.Compresse), Import.Compression))
                            {
                                case CtlSkenovna2.Compresse.CCITT4: { TiffSettings.Compression = CompressionType.CCITT4; break; }
                                case CtlSkenovna2.Compresse.LZW: { TiffSettings.Compression = CompressionType.LZW; break; }
                                default: { TiffSettings.Compression = CompressionType.None; break; }
                            }
                            TiffSettings.Brightness = 0.66f;
                            TiffSettings.Depth = ColorDepth.Default;
                            TiffSettings.Shape = ShapeType.Landscape;
                            TiffSettings.SkipBlankPages = true;
                            TiffDevice TiffDevice = new TiffDevice(Resolution, TiffSettings);
                            // Passing PageNo as both the first and last page renders just that one
                            // page.
                            TiffDevice.Process(fPDFDocument, PageNo, PageNo, MemStream);
                            return new Bitmap(MemStream);
                        }
                    default:
                        {
                            JpegDevice Device = new JpegDevice(Resolution, 100);
                            Device.Process(fPDFDocument.Pages[PageNo], MemStream);
                            return new Bitmap(MemStream);
                        }
                }
            }
            catch (Exception Ex)
            {
                Utils.LogWrite(Ex.Message, _cMyClass + "GetPDFImage");
                return null;
            }
        }

        /// <summary>
        /// Uses the same DPI mapping as GetPDFImage, but always renders uncompressed TIFF with
        /// brightness 0.75 instead of 0.66. It has no try/catch, so parse and render errors reach
        /// the caller.
        /// </summary>
        public Bitmap ConvertPdfToTif(int PageNo, IScan Import)
        {
            if (fPDFDocument == null)
            {
                return null;
            }
            Resolution Resolution = new Resolution(100);
            switch ((CtlSkenovna2.KeyImportQuality)Enum.Parse(typeof(CtlSkenovna2.KeyImportQuality), Import.ImportQuality))
            {
                case CtlSkenovna2.KeyImportQuality.OBY:
                    {
                        Resolution = new Resolution(100);
                        break;
                    }
                case CtlSkenovna2.KeyImportQuality.STR:
                    {
                        Resolution = new Resolution(200);
                        break;
                    }
                case CtlSkenovna2.KeyImportQuality.VYS:
                    {
                        Resolution = new Resolution(300);
                        break;
                    }
                case CtlSkenovna2.KeyImportQuality.MAX:
                    {
                        Resolution = new Resolution(400);
                        break;
                    }
            }

            TiffSettings TiffSettings = new TiffSettings();
            TiffSettings.Compression = CompressionType.None;
            TiffSettings.Brightness = 0.75f;
            TiffSettings.Depth = ColorDepth.Default;
            TiffSettings.Shape = ShapeType.Landscape;
            TiffSettings.SkipBlankPages = true;

            MemoryStream MemStream = new MemoryStream();
            TiffDevice TiffDevice = new TiffDevice(Resolution, TiffSettings);
            TiffDevice.Process(fPDFDocument, PageNo, PageNo, MemStream);
            return new Bitmap(MemStream);
        }
    }


}
