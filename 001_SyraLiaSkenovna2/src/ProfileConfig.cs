/*
 * Represents one scanning profile stored as an XML "profile" element. The constructor reads the
 * release, scanner, separate and short keys, the temporary directory and the isActive flag from
 * that element, and FillConfigXml writes the same data back so a saved profile can be read again.
 * ConfigBase handles the shared parts in both directions, which is why FillConfigXml calls the
 * base first and GetConfigXml passes the element name on to it. Releaseprop is neither read nor
 * written here and only carries a release object assigned at run time.
 */
using System;
using System.Xml;
using System.Configuration;

namespace SyraLia.Skenovna2
{
    public class ProfileConfig : ConfigBase
    {
        public const string PROFILENODE = "profile";

        public const string PROFILETEMPDIRNODE = "tempPath";

        public const string RELEASEKEYNODE = "releaseKey";

        public const string SCANERKEYNODE = "scanerKey";

        public const string SEPARATEKEYNODE = "separateKey";

        public const string SHORTKEYNODE = "shortKey";


        private string releaseKey;

        private string tempDir;

        private string separateKey;

        private string scanerKey;
        
        private string shortKey;

        private bool isActiveProfile;

        private IRelease releaseprop;

        public IRelease Releaseprop
        {
            get { return releaseprop; }
            set { releaseprop = value; }
        }

        public string ReleaseKey
        {
            get { return releaseKey; }
            set { releaseKey = value; }
        }

        public string ScanerKey
        {
            get { return scanerKey; }
            set { scanerKey = value; }
        }

        public string TempDir
        {
            get { return tempDir; }
            set { tempDir = value; }
        }

        public string SeparateKey
        {
            get { return separateKey; }
            set { separateKey = value; }
        }

        public string ShortKey
        {
            get { return shortKey; }
            set { shortKey = value; }
        }

        public bool IsActiveProfile
        {
            get { return isActiveProfile; }
            set { isActiveProfile = value; }
        }

        public ProfileConfig()
        {
        }

        public ProfileConfig(ConfigManager XmlManager, XmlElement element) : base(XmlManager, element)
        {
            // ProfilesDictionary.ReadProfiles passes every child of the profiles list here, so any
            // element with another name stops loading with ConfigurationErrorsException.
            if (element.Name != PROFILENODE)
                throw new ConfigurationErrorsException(string.Format("Unexpected element {0} where {1} expected", element.Name, PROFILENODE));

            // Each of the five child elements must be present; SelectSingleNode returns null for a
            // missing one, and reading InnerText then throws.
            ReleaseKey = element.SelectSingleNode(RELEASEKEYNODE).InnerText;
            ScanerKey = element.SelectSingleNode(SCANERKEYNODE).InnerText;
            TempDir = element.SelectSingleNode(PROFILETEMPDIRNODE).InnerText;
            SeparateKey = element.SelectSingleNode(SEPARATEKEYNODE).InnerText;
            ShortKey = element.SelectSingleNode(SHORTKEYNODE).InnerText;
            // GetAttribute gives an empty string when isActive is absent, so such a profile is
            // inactive; the lowercase compare also accepts "True" or "TRUE".
            IsActiveProfile = element.GetAttribute("isActive").ToLower() == "true";
        }

        public override XmlElement GetConfigXml(XmlDocument doc)
        {
            return GetConfigXml(doc, PROFILENODE);
        }

        protected override void FillConfigXml(XmlDocument doc, XmlElement element)
        {
            base.FillConfigXml(doc, element);
            // Written as lowercase "true" or "false" so it matches the check in the constructor.
            element.SetAttribute("isActive", this.IsActiveProfile.ToString().ToLower());

            element.AppendChild(ConfigManager.CreateSingleElement(PROFILETEMPDIRNODE, this.TempDir, doc));
            element.AppendChild(ConfigManager.CreateSingleElement(SCANERKEYNODE, this.ScanerKey, doc));
            element.AppendChild(ConfigManager.CreateSingleElement(SEPARATEKEYNODE, this.SeparateKey, doc));
            element.AppendChild(ConfigManager.CreateSingleElement(RELEASEKEYNODE, this.ReleaseKey, doc));
            element.AppendChild(ConfigManager.CreateSingleElement(SHORTKEYNODE, this.ShortKey, doc));

        }
    }
}
