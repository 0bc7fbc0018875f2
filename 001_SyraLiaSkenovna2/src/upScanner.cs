/*
 * Holds one scanner item's settings as strings, each ...Value property matched by a readonly field
 * giving the XML name it is stored under. SCANNERS names the list node and SCANNER each item node.
 * The two groups list the same 31 settings in the same order, so adding a setting means adding
 * both a property and its name field.
 */
namespace SyraLia.Skenovna2
{
    /// <summary>
    /// Scaner
    /// </summary>
    public class upScanner
    {
                /// <summary>
        /// Name of scaner
        /// </summary>
        public string iNameValue { get; set; }
        /// <summary>
        /// Key of scaner
        /// </summary>
        public string iKeyValue { get; set; }
        /// <summary>
        /// Scaner type
        /// </summary>
        public string iClassNameValue { get; set; }
        /// <summary>
        /// Name of scaner device
        /// </summary>
        public string iDeviceValue { get; set; }
        /// <summary>
        /// Name of source device
        /// </summary>
        public string iSourceValue { get; set; }
        /// <summary>
        /// Paper size
        /// </summary>
        public string iPaperSizeValue { get; set; }
        /// <summary>
        /// Name of Resolution
        /// </summary>
        public string iResolutionValue { get; set; }
        /// <summary>
        /// Name of colors
        /// </summary>
        public string iColorValue { get; set; }
        /// <summary>
        /// Like every value here, this has no default and stays null until assigned, so readers
        /// must allow for a missing setting.
        /// </summary>
        public string iProcessValue { get; set; }
        public string iSideValue { get; set; }
        /// <summary>
        /// Values keep whatever text was stored, so for example a quality setting read as "80"
        /// stays the string "80" until a caller parses it.
        /// </summary>
        public string iScanPropertyShowValue { get; set; }
        public string iImportValue { get; set; }
        public string iQualityValue { get; set; }
        public string iWatchFolderValue { get; set; }
        public string iDeleteFileValue { get; set; }
        public string iImageFileTypeValue { get; set; }
        public string iCompresseValue { get; set; }
        public string iDetectBlankPageValue { get; set; }
        public string iSensitiveValue { get; set; }
        public string iRotateValue { get; set; }
        /// <summary>
        /// The ...Enable switches are plain strings too, so any text is accepted; nothing here
        /// checks for a boolean form.
        /// </summary>
        public string iAutoBrightnessEnableValue { get; set; }
        public string iAutoContrastEnableValue { get; set; }
        public string iAutoOrientationEnableValue { get; set; }
        public string iGrayscaleDeskewValue { get; set; }
        public string iFillHolesEnableValue { get; set; }
        public string iIgnoreHolesEnableValue { get; set; }

        public string iDeskewEdgesEnableValue { get; set; }

        public string iDeskewContentEnableValue { get; set; }
        public string iEdgeFillEnableValue { get; set; }
        public string iCropEnableValue { get; set; }
        public string  iBlackBorderValue { get; set; }

        /// <summary>
        /// Node of configuration
        /// </summary>
        public readonly string SCANNERS = "scanners";
        /// <summary>
        /// Node of profile item
        /// </summary>
        public readonly string SCANNER = "scanner";
        /// <summary>
        /// XML names are case-sensitive, so these strings must match the stored spelling exactly,
        /// for example "autoBrightnessEnable" with its capital letters.
        /// </summary>
        public readonly string iName = "name";
        public readonly string iKey = "key";
        public readonly string iClassName = "className";
        public readonly string iDevice = "device";
        public readonly string iSource = "source";
        public readonly string iPaperSize = "paperSize";
        public readonly string iResolution = "resolution";
        public readonly string iColor = "color";
        public readonly string iProcess = "process";
        public readonly string iSide = "side";
        public readonly string iScanPropertyShow = "scanPropertyShow";
        public readonly string iImport = "import";
        public readonly string iQuality = "quality";
        public readonly string iWatchFolder = "watchFolder";
        public readonly string iDeleteFile = "deleteFile";
        public readonly string iImageFileType = "imageFileType";
        /// <summary>
        /// The same "compresse" name appears in the release item, so the two classes share it even
        /// though each keeps its own copy.
        /// </summary>
        public readonly string iCompresse = "compresse";
        public readonly string iDetectBlankPage = "detectBlankPage";
        public readonly string iSensitive = "sensitive";
        public readonly string iRotate = "rotate";
        public readonly string iAutoBrightnessEnable = "autoBrightnessEnable";
        public readonly string iAutoContrastEnable = "autoContrastEnable";
        public readonly string iAutoOrientationEnable = "autoOrientationEnable";
        public readonly string iGrayscaleDeskew = "grayscaleDeskew";
        public readonly string iFillHolesEnable = "fillHolesEnable";
        public readonly string iIgnoreHolesEnable = "ignoreHolesEnable";
        public readonly string iDeskewEdgesEnable = "deskewEdgesEnable";
        public readonly string iDeskewContentEnable = "deskewContentEnable";
        public readonly string iEdgeFillEnable = "edgeFillEnable";
        public readonly string iCropEnable = "cropEnable";
       /// <summary>
       /// As readonly fields these names can only be assigned in their initializers or a
       /// constructor, so ordinary assignment cannot rename a node on an existing instance.
       /// </summary>
       public readonly string iBlackBorder = "blackBorder";
    }
}
