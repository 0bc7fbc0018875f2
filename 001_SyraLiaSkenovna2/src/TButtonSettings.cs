/*
 * Holds the name, display name, title and hot key text of one button as plain strings, set by the
 * four-argument constructor or through the properties after the empty one.
 */
namespace SyraLia.Skenovna2
{
    /// <summary>
    /// Trida obsahujici parametry pro konfigurace vzhledu a vlastnosti skenovace
    /// </summary>
    public class TButtonSettings
    {
        public string Name { get; set; }

        public string DisplayName { get; set; }

        public string Title { get; set; }

        public string HotKey { get; set; }

        public TButtonSettings()
        { 
        
        }

        public TButtonSettings(string ButtonName, string ButtonDisplayName, string ButtonTitle, string ButtonHotKey)
        {
            Name = ButtonName;
            DisplayName = ButtonDisplayName;
            Title = ButtonTitle;
            HotKey = ButtonHotKey;
        }

    }
}
