/*
 * Loads the profiles from an XML list into a dictionary keyed by profile key and tracks the active
 * one in a static field, which every ProfilesDictionary instance shares.
 */
using System.Xml;


namespace SyraLia.Skenovna2
{
    public class ProfilesDictionary : ConfigDictionary
    {
        public static ProfileConfig activeProfile;

        /// <summary>
        /// Nastavuje a vraci prihlaseny profil.
        /// </summary>
        public ProfileConfig ActiveProfile
        {
            get { return activeProfile; }
            // A value not held in this dictionary is ignored, and the previous active profile
            // stays.
            set 
            {   
                // ulozi profil v pripade ze ten existuje v adresari profilu
                if (this.ContainsValue(value))
                    activeProfile = value;
            }
        }

        /// <summary>
        /// Nacte profil na zaklade klice.
        /// </summary>
        public ProfileConfig GetProfileByKey(string key)
        {
            ConfigBase profile = null;
            // When the key is missing, TryGetValue leaves profile null, so null is returned.
            TryGetValue(key, out profile);
            return (ProfileConfig)profile;
        }

        public static ProfilesDictionary ReadProfiles(ConfigManager xmlManager, XmlElement xml)
        {
            ProfilesDictionary profiles = new ProfilesDictionary();

            foreach (XmlElement element in xml.ChildNodes)
            {
                ProfileConfig profile = new ProfileConfig(xmlManager, element);
                // The profile is added before the active check so the setter's ContainsValue test
                // passes; if several profiles are marked active, the last one read wins.
                profiles.Add(profile.Key, profile);
                
                if (profile.IsActiveProfile)
                    profiles.ActiveProfile = profile;
            }
            return profiles;
        }

    }

    
}
