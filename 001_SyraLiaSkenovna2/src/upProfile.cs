/*
 * Holds one profile's settings as strings. Each ...Value property is paired with a readonly field
 * giving its XML attribute name, while PROFILES names the list node and PROFILE each item node.
 */
namespace SyraLia.Skenovna2
{
    /// <summary>
    /// Profile
    /// </summary>
    public class upProfile
    {
        /// <summary>
        /// Attribut name 
        /// </summary>
        public string iNameValue { get; set; }
        public string iKeyValue { get; set; }
        public string iActiveValue { get; set; }
        public string iShortKeyValue { get; set; }
        public string iTempPathValue { get; set; }
        public string iReleaseKeyValue { get; set; }
        public string iScanerKeyValue { get; set; }
        public string iSeparateKeyValue { get; set; }

        /// <summary>
        /// Node of profiles
        /// </summary>
        public readonly string PROFILES = "profiles";

        /// <summary>
        /// Node of item
        /// </summary>
        public readonly string PROFILE = "profile";
        /// <summary>
        /// These names are readonly instance fields, not constants, so every instance carries its
        /// own copy and they cannot serve as switch case labels.
        /// </summary>
        public readonly string iName = "name";
        public readonly string iKey = "key";
        public readonly string iActive = "isActive";
        public readonly string iShortKey = "shortKey";
        public readonly string iTempPath = "tempPath";
        public readonly string iReleaseKey = "releaseKey";
        public readonly string iScanerKey = "scanerKey";
        public readonly string iSeparateKey = "separateKey";
    }
}
