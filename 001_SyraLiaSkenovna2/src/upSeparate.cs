namespace SyraLia.Skenovna2
{
    /// <summary>
    /// Rozděl configurace
    /// </summary>
    public class upSeparate
    {
        /// <summary>
        /// Name of filter
        /// </summary>
        public string iNameValue { get; set; }
        /// <summary>
        /// Key filter
        /// </summary>
        public string iKeyValue { get; set; }
        /// <summary>
        /// Name of object
        /// </summary>
        public string iClassNameValue { get; set; }
        /// <summary>
        /// Mask barcord
        /// </summary>
        public string iMaskValue { get; set; }
        /// <summary>
        /// Barcode search options for document separation, each stored as string text.
        /// </summary>
        public string iAreaValue { get; set; }
        public string iOrientationValue { get; set; }
        public string iSearchMirroredValue { get; set; }
        public string iSearchNegativeValue { get; set; }
        /// <summary>
        /// There is no attribute name field for this value or for iMaskValue in this class, unlike
        /// the other values.
        /// </summary>
        public string iBarCodeMaskValue { get; set; }
        /// <summary>
        /// Node of separates
        /// </summary>
        public readonly string SEPARATES = "separates";
        /// <summary>
        /// Node of item filter
        /// </summary>
        public readonly string SEPARATE = "separate";
        /// <summary>
        /// Each readonly field below is the attribute name for the value property of the same stem.
        /// </summary>
        public readonly string iName = "name";
        public readonly string iKey = "key";
        public readonly string iClassName = "className";
        public readonly string iArea = "area";
        public readonly string iOrientation = "orientation";
        public readonly string iSearchMirrored = "searchMirrored";
        public readonly string iSearchNegative = "searchNegative";
    }
}
