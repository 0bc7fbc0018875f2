/*
 * Holds a display text paired with an arbitrary object value; both are set in the constructor and
 * can be replaced through the properties, with no checks.
 */
namespace SyraLia.Skenovna2
{
    public class DictionaryComboItem
    {

        private string displayName;

        private object value;

        public string DisplayName
        {
            get { return displayName; }
            set { displayName = value; }
        }

        public object Value
        {
            get { return value; }
            set { this.value = value; }
        }

        public DictionaryComboItem(string displayName, object value)
        {
            this.displayName = displayName;
            this.value = value;
        }
    }
}
