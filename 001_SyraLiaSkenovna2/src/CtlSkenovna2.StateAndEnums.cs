/*
 * Holds static session state for the scanning user control and the enumerations it uses for
 * document state, sending mode, import quality and type, output file format, compression, profile
 * actions, login outcome and tree node kinds.
 */
namespace SyraLia.Skenovna2
{
    public partial class CtlSkenovna2 : System.Windows.Forms.UserControl
    {
        /// <summary>
        /// These fields are static, so every instance of the control in the process shares one
        /// login flag and one set of credentials. They start logged out, with an empty name and
        /// password.
        /// </summary>
        static bool fIsLogIn = false;
        static string fUserName = string.Empty;
        static string fUserPassword = string.Empty;
        /// <summary>
        /// This is also static, so the scanning flag is shared by all instances and starts false.
        /// </summary>
        static bool isScaning = false;

        public enum CurDocState : int
        {
            /// <summary>Upravené</summary>
            Corrected = 0,
            /// <summary>Uložené</summary>
            Saved = 1
        }

        public enum SendToAthena : int
        {
            /// <summary>Ev.èíslo</summary>
            EvCislo = 0,
            /// <summary>Èarový kód</summary>
            BarCode = 1
        }

        public enum KeyImportQuality : int
        {
            /// <summary>obyèejná (120 dpi)</summary>
            OBY = 0,
            /// <summary>støední (200 dpi)</summary>
            STR = 1,
            /// <summary>vysoká (300 dpi)</summary>
            VYS = 2,
            /// <summary>
            /// MAX has no explicit value, so it takes the next one, 3, one past VYS.
            /// </summary>
            MAX 
        }

        public enum KeyImportType : int
        {
            ALL = 0,
            IMG = 1,
            PDF = 2
        }

        public enum FileType : int
        {
            /// <summary>TIFF (Multipage)</summary>
            TIFF = 0,
            /// <summary>JPEG (Singlepage)</summary>
            JPEG = 1
        }

        public enum Compresse : int
        {
            /// <summary>Bez komprese</summary>
            None = 0,
            /// <summary>ZIP</summary>
            ZIP = 1,
            /// <summary>CCITT Group 4 Fax</summary>
            CCITT4 = 2,
            /// <summary>LZW</summary>
            LZW = 3,
            /// <summary>JPEG</summary>
            JPEG = 4
        }

        public enum ProfileAkce : int
        {
            /// <summary>Založení</summary>
            New = 0,
            /// <summary>Úprava</summary>
            Edit = 1
        }

        /// <summary>
        /// Neither member has an explicit value, so NewUser is 0 and EditUser is 1 by declaration
        /// order.
        /// </summary>
        public enum UserAuthentication : int
        {
            /// <summary>provedl nový login</summary>
            NewUser,
            /// <summary>provedl editaci loginu</summary>
            EditUser
        }

        /// <summary>
        /// The members get implicit values 0 to 10 in order, so inserting or reordering members
        /// shifts every later integer value.
        /// </summary>
        private enum TreeNodeType : int
        {
            batch,
            closeFolder,
            openFolder,
            openSavedFolder,
            activeFolder,
            activeSavedFolder,
            attachment,
            activeAttachment,
            savedAttachment,
            activeSavedAttachment,
            file
        }
    }
}
