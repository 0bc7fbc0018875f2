/*
 * Holds one release item's settings as strings alongside the XML names they are stored under.
 * RELEASES names the list node and RELEASE each item node.
 */
namespace SyraLia.Skenovna2
{
    public class upRelease
    {
        public string iNameValue { get; set; }
        public string iKeyValue { get; set; }
        /// <summary>
        /// Every value, flags and sizes included, stays as text and is null until set; no
        /// conversion or validation happens here.
        /// </summary>
        public string iClassNameValue { get; set; }
        public string iSetBatchSaveValue { get; set; }
        public string iSetPisemnostECValue { get; set; }
        public string iDocSaveWithReportValue { get; set; }
        public string iSetDokumentOriginalValue { get; set; }
        public string iDocTypeValue { get; set; }
        public string iCompresseValue { get; set; }
        public string iDeleteAfterSaveValue { get; set; }
        public string iRozcestnikValue { get; set; }
        public string iAplikaceValue { get; set; }
        public string iVelikostValue { get; set; }

        /// <summary>
        /// Node of releases
        /// </summary>
        public readonly string RELEASES = "releases";

        /// <summary>
        /// Node of item
        /// </summary>
        public readonly string RELEASE = "release";
        public readonly string iName = "name";
        public readonly string iKey = "key";
        public readonly string iClassName = "className";
        public readonly string iSetBatchSave = "setBatchSave";
        public readonly string iSetPisemnostEC = "setPisemnostEC";
        public readonly string iDocSaveWithReport = "docSaveWithReport";
        /// <summary>
        /// The stored name differs from the member name, so code matching stored files must use
        /// this string, not a name built from the member.
        /// </summary>
        public readonly string iSetDokumentOriginal = "setPuvodOriginal";
        public readonly string iDocType = "docType";
        /// <summary>
        /// The same "compresse" name is used by the scanner item.
        /// </summary>
        public readonly string iCompresse = "compresse";
        public readonly string iDeleteAfterSave = "deleteAfterSave";
        public readonly string iRozcestnik = "rozcestnik";
        public readonly string iAplikace = "aplikace";
        public readonly string iVelikost = "velikost";
    }
}
