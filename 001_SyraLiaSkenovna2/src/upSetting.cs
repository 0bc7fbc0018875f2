/*
 * Holds the general settings as strings, each paired with a readonly field naming where it is
 * stored under the single SETTINGS node. Unlike the other item classes, this one has no separate
 * item-node name. The hotkey buttons are kept as a list of ScanHotKey entries, each bundling a
 * name, display name, title and hotkey.
 */
using System.Collections.Generic;

namespace SyraLia.Skenovna2
{
    /// <summary>
    /// General settings
    /// </summary>
    public class upSetting
    {
        #region class ScanHotKey

        /// <summary>
        /// Its one constructor takes all four values, so creating an entry needs every value up
        /// front; the public setters still allow later changes.
        /// </summary>
        public class ScanHotKey
        {
            public string name { get; set; }
            public string displayname { get; set; }
            public string title { get; set; }
            public string hotkey { get; set; }

            public ScanHotKey(string iName, string iDisplayname, string iTitle,
                string iHotkey)
            {
                name = iName;
                displayname = iDisplayname;
                title = iTitle;
                hotkey = iHotkey;
            }
        }

        #endregion



        public string iAuthenticationValue { get; set; }
        public string iSoapUrlValue { get; set; }
        /// <summary>
        /// Specifies mask of barcode
        /// </summary>
        public string iBarCodeMaskValue { get; set; }
        public string iAuthenticationNTValue { get; set; }
        public string iUserNameValue { get; set; }
        public string iUserPasswordValue { get; set; }
        public string iUserRememberValue { get; set; }
        public string iUserPoziceIDValue { get; set; }
        /// <summary>
        /// Null until assigned; nothing here creates the list, so it must be set before entries are
        /// added.
        /// </summary>
        public List<ScanHotKey> iScanHotKeyListValue { get; set; }
        public string iHotKeyInButtonNameValue { get; set; }
        public string iHotKeyInButtonTitleValue { get; set; }

        /// <summary>
        /// Node of configuration
        /// </summary>
        public readonly string SETTINGS = "settings";
        public readonly string iAuthentication = "authentication";
        public readonly string iSoapUrl = "soapurl";
        /// <summary>
        /// Node of BarCodeMask item
        /// </summary>
        public readonly string iBarCodeMask = "barcodemask";
        public readonly string iAuthenticationNT = "authenticationNT";
        /// <summary>
        /// Node of userName item
        /// </summary>
        public readonly string iUserName = "userName";
        /// <summary>
        /// Node of userpasswors
        /// </summary>
        public readonly string iUserPassword = "userPassword";
        /// <summary>
        /// Node of userRemember item
        /// </summary>
        public readonly string iUserRemember = "userRemember";
        public readonly string iUserPoziceID = "userPoziceID";
        /// <summary>
        /// Stored under "buttons", a name not derived from the member, so lookups must use this
        /// string.
        /// </summary>
        public readonly string iScanHotKeyList = "buttons";
        public readonly string iHotKeyInButtonName = "hotKeyInButtonName";
        public readonly string iHotKeyInButtonTitle = "hotKeyInButtonTitle";
    }
}
