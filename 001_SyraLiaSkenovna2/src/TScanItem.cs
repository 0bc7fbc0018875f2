/*
 * Models the scanned data as a tree: a batch holds documents, a document can hold further items
 * such as pages, and every node carries a name and a numeric ID from TScanItem. TDocument builds a
 * temp folder per barcode. When logged in, it asks the server whether the barcode belongs to an
 * attachment, which changes its type and tooltip. The batch-aware TDocument constructor and
 * SetActiveDocument clear the active flag on the other documents of the batch. A batch counts as
 * fully saved once no child document has the Corrected status. ConvertToPDFA replaces a document's
 * file with the server's PDF/A conversion.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Windows.Forms;
using System.Drawing;
using System.Text.RegularExpressions;
using SyraLia.Skenovna2.SOAP;

namespace SyraLia.Skenovna2
{
    //===============================================================================================
    // Typ  : TScanItem
    // Stav : Predelat
    // Info : * Nastrel na X systemu
    //===============================================================================================
    public class TScanItem
    {
        /// <summary>
        /// Display key of the item. For documents built from a barcode alone it is the sanitized
        /// barcode, and GetDocumentByKey matches on it.
        /// </summary>
        private string name;
        public string Name
        {
            get
            {
                return name;
            }
            set
            {
                name = value;
            }
        }

        /// <summary>
        /// IDs are not unique by themselves: separators create documents with 0, and
        /// TBatch.IndexingDocumnet later renumbers them by position.
        /// </summary>
        private int id;
        public int ID
        {
            get
            {
                return id;
            }
            set
            {
                id = value;
            }
        }
    }

    //===============================================================================================
    // Typ  : TScanItemContainer
    // Stav : Predelat
    // Info : * Nastrel na X systemu
    //===============================================================================================
    public class TScanItemContainer : TScanItem
    {
        /// <summary>
        /// Child list that TBatch and TDocument expose through their own Children properties.
        /// </summary>
        protected ScanItemCollection cChildren;

        /// <summary>
        /// Every container starts with an empty, non-null child list.
        /// </summary>
        public TScanItemContainer(string name, int ID)
        {
            Name = name;
            this.ID = ID;
            cChildren = new ScanItemCollection();
        }
    }

    //===============================================================================================
    // Typ  : TBatch
    // Stav : Rozdelany
    // Info : * Vlastni dokument - nejprve asi na urovni balicku - rozdelano
    //        * Muze obsahovat jeden nez vic souboru
    //===============================================================================================
    public class TBatch : TScanItemContainer
    {
        private const string _cMyClass = "TBatch.";
        
        /// <summary>
        /// Creation time is taken from the local clock when the batch is built and can be
        /// overwritten through DateCreated.
        /// </summary>
        private DateTime dateCeated;

        //Konstruktory-----------------------------
        public TBatch(string name, int ID) :
               base(name, ID)
        {
            dateCeated = System.DateTime.Now;
            Utils.LogWrite("Založena nová dávka", _cMyClass + "TBatch", Logging.LogSeverity.Info);
        }

        //Vlastnosti-------------------------------
        public DateTime DateCreated
        {
            get
            {
                return dateCeated;
            }
            set
            {
                dateCeated = value;
            }
        }

        public ScanItemCollection Children
        {
            get
            {
                return cChildren;
            }
            set
            {
                cChildren = value;
            }
        }

        //Metody-----------------------------------
        public TDocument ActiveDocument()
        {
            // The first active document wins, and the result is null when none is active or the
            // batch is empty. Every child must be a TDocument, because foreach casts each element
            // and any other item type throws InvalidCastException.
            foreach (TDocument doc in this.Children)
            {
                if (doc.IsActive == true)
                    return doc;
            }

            return null;
        }
        
        /// <summary>
        /// Matches the key against Name, which for barcode-built documents is the sanitized form:
        /// key "A_1" finds the document created from barcode "A/1".
        /// </summary>
        public TDocument GetDocumentByKey(string Key)
        {
            foreach (TDocument doc in this.Children)
            {
                if (doc.Name == Key)
                    return doc;
            }

            return null;
        }

        /// <summary>
        /// Renumbers documents by list position. After removing the middle one of three, the
        /// remaining two get IDs 0 and 1.
        /// </summary>
        public void IndexingDocumnet()
        {
            for (int i = 0; i < Children.Count; i++)
            {
                ((TDocument)this.Children[i]).ID = i ;
            }
        }

        /// <summary>
        /// Compares by reference and sets IsActive on every child. Afterwards exactly one document
        /// is active if Document is in the batch, and none if it is not. The log line is written
        /// only for the match.
        /// </summary>
        public void SetActiveDocument(TDocument Document)
        {
            foreach (TDocument doc in Children)
            {
                if (doc == Document)
                {
                    doc.IsActive = true;
                    Utils.LogWrite(string.Format("Dokument '{0}' byl nastaven jako výchozí", Document.BarCode), "TBatch.SetActiveDocument", Logging.LogSeverity.Info);
                }
                else
                {
                    doc.IsActive = false;
                }
            }
        }

        //Metody-----------------------------------
        public bool IsAllSaved()
        {
            // prosté a patrně pomalé procházení kolekce dat
            foreach (TScanItem scItem in this.Children)
            {
                // A single Corrected document makes the batch unsaved, and an empty batch counts
                // as saved.
                if (((TDocument)scItem).Status == TDocument.DocumentStatus.Corrected) return false;
            }
            return true;
        }


    }

    //===============================================================================================
    // Typ  : TDocument : TScanItemContainer
    // Stav : Rozdelany
    // Info : * Vlastni dokument - dokument se kterym se pracuje
    //        * Muze obsahovat jeden nez vic souboru
    //===============================================================================================
    public class TDocument : TScanItemContainer
    {
        #region Vlastnosti
        private const string _cMyClass = "TDokument.";

        private string directory;
        private string fileName;
        private string evidencniCislo;
        private string barCode;
        private string zpusobSkenovani;
        private string obsah;
        private string pocetListu;
        private DocumentStatus status;
        private DocumentType type;
        private string attachmentType;
        private string attachmentJednotkaType;
        private string toolTip;
        private ImageList thumbnails;
        private SOAP.AA_DokumentVerzeOchrannyPrvek_New_Input[] zajistovaciPrvky;
        private bool isActive;

        /// <summary>
        /// Both building constructors start a document as Corrected, and IsAllSaved treats it as
        /// not yet saved.
        /// </summary>
        public enum DocumentStatus
        {
            Corrected = 0,
            Saved = 1
        }

        public enum DocumentType
        {
            Attachment = 0, // soubor na strance je prilohou z evidence - tento typ souboru se nazachyti i bar code
            Document = 1    // soubor na strance je mozne chapat jako nove zachyceny dokument v Kompassu  
        }

        #endregion

        /// <summary>
        /// Creates no folder and leaves the string fields and thumbnails null, with Name null and
        /// ID 0. The enum fields keep their zero values, which are Corrected and Attachment.
        /// </summary>
        public TDocument()
            : base(null, 0)
        {
        }

        /// <summary>
        /// Builds a document from a recognized barcode alone, as the separators do. The barcode is
        /// kept unchanged in BarCode, while Name and the folder use the sanitized form.
        /// </summary>
        public TDocument(string BarCode, int ID)
            : base(BarCode, ID)
        {
            #region Kompletní a správné vyvoření
            //----------------------------------------------------
            // Celý název
            //----------------------------------------------------
            string Nazev = "";
            // Every character that is invalid in a file name or a path becomes an underscore. On
            // Windows, barcode "AB/12:3" gives Name and folder "AB_12_3".
            string forbidden = new string(Path.GetInvalidFileNameChars()) +
                               new string(Path.GetInvalidPathChars());
            Regex rForbidden = new Regex(String.Format("[{0}]", Regex.Escape(forbidden)));
            Nazev = rForbidden.Replace(BarCode, "_");
            Name = Nazev;

            //---------------------------------------------------
            // Cesta a složka
            //---------------------------------------------------
            DirectoryInfo di = new DirectoryInfo(Path.Combine(Path.GetTempPath() + "Skenovna2\\Images\\", Nazev));
            // The folder lives under the same temp root as the import and separator stages. An
            // existing folder is reused, so two documents with the same sanitized barcode share
            // it.
            if (!di.Exists)
            {
                di.Create();
                Utils.LogWrite("Založena nová složka dokumentu: " + di.FullName, "TDokument.New", Logging.LogSeverity.Info);
            }

            //---------------------------------------------------
            // Další parametry
            //---------------------------------------------------
            barCode = BarCode;
            directory = di.FullName;
            status = DocumentStatus.Corrected;
            type = DocumentType.Document; //Hezčí bylo by to mít někde v constructoru. Bohužel tento constructor funciguje konkrétně pro dataset.
            // This constructor sets only its own flag and does not touch other documents of any
            // batch.
            isActive = true;
            fileName = string.Empty;
            evidencniCislo = string.Empty;
            zpusobSkenovani = string.Empty;
            toolTip = string.Empty;
            thumbnails = new ImageList();
            thumbnails.ImageSize = new Size(125, 125);
            //---------------------------------------------------
            #endregion
        }

        /// <summary>
        /// Builds a document inside a batch using the given directory and file, without creating a
        /// folder. Name equals the raw barcode here, because the base constructor sets it and no
        /// sanitizing follows.
        /// </summary>
        public TDocument(TBatch Batch, int ID, string Directory, string FileName, string BarCode, string EvidencniCislo)
            : base(BarCode, ID)
        {
            directory = Directory;
            fileName = FileName;
            barCode = BarCode;
            evidencniCislo = EvidencniCislo;
            status = DocumentStatus.Corrected;
            type = DocumentType.Document;
            toolTip = null;

            // The server lookup runs only when logged in. Otherwise the document stays of type
            // Document and its tooltip stays null.
            if (CtlSkenovna2.IsLogIn)
            {
                AA_BarCode_All_Key_Output resultBarcode = null;
                try
                {
                    AA_BarCode_All_Key_Input inputbarcode = new AA_BarCode_All_Key_Input();
                    // The key sent is Name, which here is the unchanged barcode.
                    inputbarcode.Key = Name;
                    resultBarcode = CtlSkenovna2.AthenaConnector.AA_BarCode_All_Key(inputbarcode);

                    if (resultBarcode == null)
                    {
                        // Throwing here jumps to the catch, which only logs, so an unknown barcode
                        // still yields a document of type Document.
                        throw new Exception("Čárový kód '" + Name + "' neexistuje nebo špatně zadán");
                    }

                    // Only barcodes whose type ID is "Priloha" are looked up as attachments. When
                    // the attachment state is "Smazana", the document keeps type Document.
                    if (resultBarcode.ID_BarCodeTyp.Equals("Priloha"))
                    {
                        AA_Priloha_All_BarCode_Input inputAttachment = new AA_Priloha_All_BarCode_Input();
                        inputAttachment.ID_BarCode = resultBarcode.ID;
                        AA_Priloha_All_BarCode_Output resultAttachment = CtlSkenovna2.AthenaConnector.AA_Priloha_All_BarCode(inputAttachment);

                        if (resultAttachment.ID_PrilohaStav != "Smazana")
                        {
                            type = DocumentType.Attachment;
                            attachmentType = resultAttachment.PrilohaTyp_DisplayName;
                            attachmentJednotkaType = resultAttachment.ID_PrilohaTypJednotka_PrilohaTyp;
                            // Builds a three-line tooltip from the lowercased localized label,
                            // EC_Pisemnost and Key_Barcode_Pisemnost, joined by
                            // Environment.NewLine.
                            toolTip = string.Format(
                                                    "Příloha {1}{0}Ev.č.: {2}{0}Čárový kód: {3}",
                                                    Environment.NewLine,
                                                    Utils.Lokalizace("Pisemnost_2pad").ToLower(),
                                                    resultAttachment.EC_Pisemnost,
                                                    resultAttachment.Key_Barcode_Pisemnost);
                        }
                    }
                }
                catch (Exception ex)
                {
                    Utils.LogWrite(ex.Message, "TDocument");
                }
            }

            // Clears IsActive on every child of the batch and then sets it on this document. This
            // constructor does not add the new document to Batch.Children. Every child must be a
            // TDocument, and this cast runs outside the try block.
            foreach (TScanItem doc in Batch.Children)
            {
                ((TDocument)doc).IsActive = false;
            }
            isActive = true;
            
            Utils.LogWrite("Založena nová složka: " + Directory, _cMyClass, Logging.LogSeverity.Info);
            Utils.LogWrite("Je nastavěn výchozí dokument: " + BarCode, "TDokument.TDocument", Logging.LogSeverity.Info);
        }

        //Vlastnosti-------------------------------

        public string FileName
        {
            get
            {
                return fileName;
            }
            set
            {
                fileName = value;
            }
        }

        public string Directory
        {
            get
            {
                return directory;
            }
            set
            {
                directory = value;
            }
        }

        public string BarCode
        {
            get
            {
                return barCode;
            }
            set
            {
                barCode = value;
            }
        }

        public string EvidencniCislo
        {
            get
            {
                return evidencniCislo;
            }
            set
            {
                evidencniCislo = value;
            }
        }

        public string ZpusobSkenovani
        {
            get
            {
                return zpusobSkenovani;
            }
            set
            {
                zpusobSkenovani = value;
            }
        }

        public string Obsah
        {
            get
            {
                return obsah;
            }
            set
            {
                obsah = value;
            }
        }

        public string PocetListu
        {
            get
            {
                return pocetListu;
            }
            set
            {
                pocetListu = value;
            }
        }

        public SOAP.AA_DokumentVerzeOchrannyPrvek_New_Input[] ZajistovaciPrvky
        {
            get
            {
                return zajistovaciPrvky;
            }
            set
            {
                zajistovaciPrvky = value;
            }
        }

        public bool IsActive
        {
            get
            {
                return isActive;
            }
            set
            {
                isActive = value;
            }
        }

        public DocumentStatus Status
        {
            get
            {
                return status;
            }
            set
            {
                status = value;
            }
        }

        public DocumentType Type
        {
            get
            {
                return type;
            }
            set
            {
                type = value;
            }
        }

        public string AttachmentType
        {
            get
            {
                return attachmentType;
            }
            set
            {
                attachmentType = value;
            }
        }

        public string AttachmentJednotkaType
        {
            get
            {
                return attachmentJednotkaType;
            }
            set
            {
                attachmentJednotkaType = value;
            }
        }

        public string ToolTip
        {
            get
            {
                return toolTip;
            }
            set
            {
                toolTip = value;
            }
        }

        public ImageList Thumbnails
        {
            get
            {
                return thumbnails;
            }
            set
            {
                thumbnails = value;
            }
        }

        /// <summary>
        /// Same list as TBatch.Children, declared again here because TDocument does not derive from
        /// TBatch.
        /// </summary>
        public ScanItemCollection Children
        {
            get
            {
                return cChildren;
            }
            set
            {
                cChildren = value;
            }
        }

        /// <summary>
        /// Sends the file to the server for PDF/A conversion and writes the result back over the
        /// same path, keeping its name and extension. FileName must be a full readable path, since
        /// it is both the source of the bytes and the write target; only its last segment goes out
        /// as DisplayName.
        /// </summary>
        public void ConvertToPDFA()
        {
            // konverze na formát PDF

            SOAP.AppInfo_Output resultOrg;
            // The application info call is needed to read the OCR setting. OCR is requested when
            // SET_JeSyraLiaSkenovnaOCR equals "1".
            resultOrg = CtlSkenovna2.AthenaConnector.AppInfo(new AppInfo_Input());

            SOAP.DM_Soubor_ConvertToPDFA_Input inputsoubor = new SOAP.DM_Soubor_ConvertToPDFA_Input();
            inputsoubor.DisplayName = Path.GetFileName(this.FileName);
            inputsoubor.Bytes = File.ReadAllBytes(this.FileName);
            inputsoubor.IsOCR = resultOrg.SET_JeSyraLiaSkenovnaOCR.Equals("1");

            SOAP.DM_Soubor_ConvertToPDFA_Output result;
            result = CtlSkenovna2.AthenaConnector.DM_Soubor_ConvertToPDFA(inputsoubor);

            File.WriteAllBytes(this.FileName, result.Bytes);
        }
    }

    //===============================================================================================
    // Typ  : TPage : TScanItem
    // Stav : Rozdelany
    // Info : * Vlastni dokument - strana dokumentu
    //        * Je to nejnizsi mozna uroven uvazovani o dokumentu
    //        * Sama o sobe nemuze obsahovat dalsi subyekty
    //===============================================================================================
    public class TPage : TScanItem
    {
        private const string _cMyClass = "TPage.";
        private string filePath;
        private string fileName;
        private string fileExt;
        /// <summary>
        /// Neither constructor loads the thumbnail, so it stays null until assigned.
        /// </summary>
        private Image thumbnail;

        //Konstruktory-----------------------------
        public TPage(Bitmap BMP)
        {
            this.ID = this.ID;
        }

        /// <summary>
        /// Derives Name from the ID through NameCreator and keeps the original path plus its
        /// lowercased file name and extension. For example, "C:\Scan\Page1.TIF" gives FileName
        /// "page1.tif" and FileExt ".tif", while FilePath keeps its case.
        /// </summary>
        public TPage(string file, int ID)
        {
            this.ID = ID;
            this.filePath = file;
            this.Name = NameCreator.TPage_CreateName(ID);
            this.fileName = (new FileInfo(file)).Name.ToLower();
            this.fileExt = (new FileInfo(file)).Extension.ToLower();
        }

        //Vlastnosti-------------------------------
        public string FilePath
        {
            get
            {
                return this.filePath;
            }
            set
            {
                this.filePath = value;
            }
        }

        public string FileName
        {
            get
            {
                return this.fileName;
            }
            set
            {
                this.fileName = value;
            }
        }

        public string FileExt
        {
            get
            {
                return this.fileExt;
            }
            set
            {
                this.fileExt = value;
            }
        }

        public Image Thumbnail
        {
            get
            {
                return this.thumbnail;
            }
            set
            {
                this.thumbnail = value;
            }
        }
    }

    //===============================================================================================
    // Typ  : ScanItemCollection
    // Stav : Predelat
    // Info : * Solution of the multiple sours
    //===============================================================================================
    public class ScanItemCollection : List<TScanItem>
    {
        //Metody-----------------------------------       
        public void AddItem(TScanItem item)
        {
            // Plain wrapper over List.Add, which accepts both duplicates and null.
            this.Add(item);
        }

        public void RemoveItem(TScanItem item)
        {
            // Removes the first occurrence by reference, since TScanItem does not override Equals;
            // an item not in the list leaves it unchanged.
            this.Remove(item);
        }
    }
}
