/*
 * Supplies defaults for release implementations: Release does nothing and returns an empty string,
 * and each option is a virtual auto-property that subclasses may override with their own storage.
 */
using System.Windows.Forms;
using static SyraLia.Logging;

namespace SyraLia.Skenovna2
{
    public abstract class TReleaseBase : IRelease
    {


        public virtual string Release(ConfigManager xmlConfig, TDocument Dokument)
        {
          
            return "";
        }

        public virtual string SetBatchSave
        {
            get;
            set;
        }

        /// <summary>
        /// The SOAP release compares this with "1" to send by evidence number instead of bar code.
        /// </summary>
        public virtual string SetPisemnostEC
        {
            get;
            set;
        }

        public virtual string DocumentSaveWithReport
        {
            get;
            set;
        }

        /// <summary>
        /// The SOAP release converts this to an integer and then to a boolean: null or "0" gives
        /// false, any other number true.
        /// </summary>
        public virtual string SetDokumentOriginal
        {
            get;
            set;
        }

        public virtual string DocumentType
        {
            set;
            get;
        }

        public virtual string Compresse
        {
            get;
            set;
        }

        public virtual string DeleteAfterSave
        {
            get;
            set;
        }

        public virtual string ShowSentToAthena
        {
            get;
            set;
        }

        public virtual IReleaseSetup Setup
        {
            get;
            set;
        }

        public virtual string Key
        {
            get;
            set;
        }

        public virtual string DisplayName
        {
            get;
            set;
        }



     }
}
