using System;

namespace SyraLia.Skenovna2
{
    #region NazevObrazku

    ///<summary>
    ///Třída obsahující vlastnosti názvů strán a obrázků 
    ///</summary>
    internal class NameCreator
    {
        /// <summary>
        /// Class-name prefix kept for log or error messages.
        /// </summary>
        private const string _cMyClass = "NameCreator.";

        private static string PageTitle = "Stránka";


        /// <summary>
        /// Shared by all ImageFormat overloads, so the FileType overload returns the last extension
        /// computed when the type is neither TIFF nor JPEG.
        /// </summary>
        private static string fImageFormat = "";

        public NameCreator()
        {
        }

        /// <summary>
        /// Z převedené přípony z FileName určuje formát obrázku
        /// </summary>
        public static string ImageFormat(string FileName)
        {
            // Returns the extension lowercased with its leading dot, e.g. "Scan.TIF" gives ".tif".
            fImageFormat = new System.IO.FileInfo(FileName).Extension.ToLower();
            return fImageFormat;
        }

        /// <summary>
        /// Z typu souboru určuje formát obrázku
        /// </summary>
        public static string ImageFormat(CtlSkenovna2.FileType FileType)
        {
            switch (FileType)
            {
                case CtlSkenovna2.FileType.TIFF: fImageFormat = ".tif"; break;

                case CtlSkenovna2.FileType.JPEG: fImageFormat = ".jpg"; break;

                // Any other file type keeps the previous value of fImageFormat, which starts as an
                // empty string.
                default: break;
            }
            return fImageFormat;
        }

        /// <summary>
        /// Metoda vrací název sitránky podle konvence, tj.: "Stránka"+číslo stránky (int)
        /// </summary>
        public static string TPage_CreateName(string PageNo)
        {
            // PageNo must parse as an integer, otherwise Convert throws; "07" gives "Stránka 7"
            // because leading zeros are dropped.
            return PageTitle + " " + Convert.ToInt32(PageNo);
        }

        /// <summary>
        /// Metoda vrací název stránky podle konvence, tj.: "Stránka"+číslo stránky (int)
        /// </summary>
        public static string TPage_CreateName(int PageNo)
        {
            return PageTitle + " " + PageNo;
        }

        /// <summary>
        /// Metoda vrací název obrázku podle konvence, tj.: "Stránka"+pořadové číslo obrázku ve stránce
        /// </summary>
        public static string TPage_CreateFileName(int ImageNo)
        {
            // Uses the same "Stránka N" pattern as page names, so an image name and a page name
            // with the same number are equal.
            return PageTitle + " " + ImageNo;
        }

        /// <summary>
        /// Metoda vrací název obrázku bez jeho zápisu do adresáře
        /// </summary>
        public static string Image_CreateNewNameForIndexing(String FileName, int iFileNo)
        {
            // Numbers are padded to three digits: 7 gives "007.tif", 42 gives "042.tif", 123 gives
            // "123.tif".
            string newName = "";
            // Negative numbers also pass this test and get "00" in front, e.g. -3 gives "00-3".
            if (iFileNo < 10)
            {
                newName = "00" + iFileNo + ImageFormat(FileName);
            }
            if ((iFileNo >= 10) & (iFileNo < 100))
            {
                newName = "0" + iFileNo + ImageFormat(FileName);
            }
            if ((iFileNo >= 100) & (iFileNo < 1000))
            {
                newName = Convert.ToString(iFileNo) + ImageFormat(FileName);
            }

            // For 1000 and above no branch matches and an empty string is returned.
            return newName;

        }

        /// <summary>
        /// Metoda vrací název obrázku podle konvence, tj.: pořadové číslo obrázku, určený formát obrázku
        /// </summary>
        public static string Image_CreateNewName(int ImageNo, string FileName)
        {
            // Same three-digit padding as Image_CreateNewNameForIndexing; an empty string for 1000
            // and above.
            string newName = "";
            if (ImageNo < 10)
            {
                newName = "00" + ImageNo + ImageFormat(FileName);
            }
            if ((ImageNo >= 10) & (ImageNo < 100))
            {
                newName = "0" + ImageNo + ImageFormat(FileName);
            }
            if ((ImageNo >= 100) & (ImageNo < 1000))
            {
                newName = ImageNo + ImageFormat(FileName);
            }
            return newName ;
        }

        /// <summary>
        /// Metoda vrací název obrázku podle konvence, tj.: pořadové číslo obrázku, určený formát obrázku
        /// </summary>
        public static string Image_CreateNewName(int ImageNo, CtlSkenovna2.FileType FileType)
        {
            // The extension comes from the FileType, e.g. 5 with TIFF gives "005.tif".
            string newName = "";
            if (ImageNo < 10)
            {
                newName = "00" + ImageNo + ImageFormat(FileType);
            }
            if ((ImageNo >= 10) & (ImageNo < 100))
            {
                newName = "0" + ImageNo  + ImageFormat(FileType);
            }
            if ((ImageNo >= 100) & (ImageNo < 1000))
            {
                newName = ImageNo  + ImageFormat(FileType);
            }
            return newName;
        }


        /// <summary>
        /// Metoda vrací název obrázku podle konvence, tj.: pořadové číslo obrázku
        /// </summary>
        public static string CreateNewImageName(int ImageNo)
        {
            // Number only, no extension: 9 gives "009", 99 gives "099", 1000 gives "".
            string newName = "";
            if (ImageNo < 10)
            {
                newName = "00" + ImageNo;
            }
            if ((ImageNo >= 10) & (ImageNo < 100))
            {
                newName = "0" + ImageNo;
            }
            if ((ImageNo >= 100) & (ImageNo < 1000))
            {
                newName = Convert.ToString(ImageNo);
            }
            return newName;
        }

    }
    #endregion
}
