/*
 * Carries the settings for one GaldeTor request. Aplikace, Typ and Parametry become query values
 * in the URL. Soubor names the local file whose content is uploaded. Rozcestnik is the base URL,
 * and it is read from the registry when left empty.
 */
namespace GaldeTor
{
    public class ConnectParameters
    {
        private string aplikace;
        private string typ;
        private string soubor;
        private string parametry;
        private string logFile;
        private string rozcestnik;

        public string Aplikace
        {
            get { return aplikace; }
            set { aplikace = value; }
        }

        public string Typ
        {
            get { return typ; }
            set { typ = value; }
        }

        public string Soubor
        {
            get { return soubor; }
            set { soubor = value; }
        }

        public string Parametry
        {
            get { return parametry; }
            set { parametry = value; }
        }

        public string LogFile
        {
            get { return logFile; }
            set { logFile = value; }
        }

        /// <summary>
        /// When this is null or empty, GaldeTor overwrites it with the registry value, so the
        /// caller's own object is changed.
        /// </summary>
        public string Rozcestnik
        {
            get { return rozcestnik; }
            set { rozcestnik = value; }
        }
    }
}
