/*
 * Gives interactive releases their own storage for Key and DisplayName and the IReleaseInteractive
 * interface, through which ReleaseUtils lists subclasses.
 */
using System.Windows.Forms;
using static SyraLia.Logging;

namespace SyraLia.Skenovna2
{
    public class TReleaseInteractiveBase : TReleaseBase, IReleaseInteractive 
    {

        private string key;
        private string displayName;

        public override string Key
        {
            get { return key; }
            set { key = value; }
        }

        public override string DisplayName
        {
            get { return displayName; }
            set { displayName = value; }
        }
    }
}
