/*
 * Sends a request to a server whose base URL comes from the caller or the registry, and returns
 * the server's answer as a string. GetResponse does a plain HTTP GET and returns the body.
 * ConnectToServer instead opens a modal browser window and lets wb_DocumentCompleted react to each
 * page the server shows; the handler stores its result in fReturnParams and closes the window.
 * Both entry points store the parameters in CP first, and the handler later reads CP to find the
 * file to upload. fReturnParams is shared by all paths and never cleared, so a call whose path
 * stores nothing returns the previous value.
 */
using System;
using System.Text;
using System.Windows.Forms;
using System.IO;

namespace GaldeTor
{
    public class GaldeTor
    {
        private string fReturnParams;
        private string downloadedTemplateFullPath = null;

        /// <summary>
        /// Read-once: returns the path of the last file saved by the DOKUMENT case and resets it to
        /// null, so a second read yields null until another download.
        /// </summary>
        public string DownloadedTemplateFullPath
        {
            get
            {
                var result = downloadedTemplateFullPath;
                downloadedTemplateFullPath = null;
                return result;
            }
        }

        public GaldeTor()
        {
        }

        protected ConnectParameters CP { get; set; }

        public string ConnectToServer(ConnectParameters cp)
        {
            CP = cp;
            if (string.IsNullOrEmpty(CP.Rozcestnik))
                CP.Rozcestnik = ReadRozcestnik();
            
            ConnectToUrl(string.Format("{0}?app={1}&typ={2}&parametry={3}", new object[] { CP.Rozcestnik, CP.Aplikace, CP.Typ, CP.Parametry }));

            return fReturnParams;
        }

        public string GetResponse(ConnectParameters cp)
        {
            CP = cp;
            if (string.IsNullOrEmpty(CP.Rozcestnik))
                CP.Rozcestnik = ReadRozcestnik();

            GetResponse(string.Format("{0}?app={1}&typ={2}&parametry={3}", new object[] { CP.Rozcestnik, CP.Aplikace, CP.Typ, CP.Parametry }));

            return fReturnParams;
        }

        /// <summary>
        /// A missing key makes GetValue throw, and a missing value makes ToString throw; either
        /// error is shown and then rethrown to the caller of ConnectToServer or GetResponse.
        /// </summary>
        private string ReadRozcestnik()
        {
            try
            {
                Microsoft.Win32.RegistryKey key = Microsoft.Win32.Registry.LocalMachine.OpenSubKey(@"SOFTWARE\FenvoNor\iuloziste_athena");
                return key.GetValue("rozcestnik").ToString();
            }
            catch (Exception ex)
            {
                MessageBox.Show("Nepodařilo se načíst url rozcestníku.");
                throw ex;
            }
        }

        private void ConnectToUrl(string URL)
        {
            try
            {
                // The form starts at its default size, and wb_DocumentCompleted resizes and
                // centres it once a page loads. Disposing the form after ShowDialog also disposes
                // the browser control it holds.
                Form f = new Form();
                WebBrowser wb = new WebBrowser();
                wb.Dock = DockStyle.Fill;
                wb.Url = new Uri(URL);
                wb.DocumentCompleted += new WebBrowserDocumentCompletedEventHandler(wb_DocumentCompleted);
                f.Controls.Add(wb);
                f.ShowDialog();
                f.Dispose();
            }
            catch (Exception ex)
            {

                // Failures such as an invalid URL are only reported, and fReturnParams keeps its
                // earlier value.
                MessageBox.Show("Při pokusu o spojení se serverem nastala chyba.\nAdresa serveru: " + URL + "\n\n" + ex.Message);
            }
        }

        private void GetResponse(string URL)
        {
            Stream stream = null;
            System.Net.HttpWebRequest request;
            System.Net.HttpWebResponse response;
            try
            {
                request = (System.Net.HttpWebRequest)System.Net.WebRequest.Create(URL);
                // Sends the current Windows user's credentials. Each request gets a fresh cookie
                // container, so no cookies carry over between calls.
                request.UseDefaultCredentials = true;
                request.CookieContainer = new System.Net.CookieContainer();
                response = (System.Net.HttpWebResponse)request.GetResponse();
                stream = response.GetResponseStream();
            }
            catch (Exception ex)
            {
                MessageBox.Show("Při pokusu o spojení se serverem nastala chyba.\nAdresa serveru: " + URL + "\n\n" + ex.Message);
                return;
            }

            // Reads until Read returns 0, decoding each chunk as UTF-8 and appending it, so the
            // whole body becomes the return value.
            int count = 0;
            byte[] buffer = new byte[8192];
            StringBuilder s = new StringBuilder();
            do
            {
                count = stream.Read(buffer, 0, buffer.Length);
                if (count != 0)
                {
                    s.Append(Encoding.UTF8.GetString(buffer, 0, count));
                }
            }
            while (count > 0);
            fReturnParams = s.ToString();
        }

        /// <summary>
        /// Runs after every page load in the dialog, including pages reached through the Navigate
        /// call in the default case. Each server step is handled here until a case sets
        /// DialogResult, which closes the modal form.
        /// </summary>
        private void wb_DocumentCompleted(object sender, WebBrowserDocumentCompletedEventArgs e)
        {
            WebBrowser wb = (WebBrowser)sender;
            // Optional PageHeight and PageWidth elements size the window from their text; text
            // that is not an integer makes Convert.ToInt32 throw.
            HtmlElement heElement = wb.Document.GetElementById("PageHeight");
            if (heElement != null)
            {
                wb.Parent.Height = Convert.ToInt32(heElement.InnerText);
            }
            heElement = null;
            heElement = wb.Document.GetElementById("PageWidth");
            if (heElement != null)
            {
                wb.Parent.Width = Convert.ToInt32(heElement.InnerText);
            }
            heElement = null;

            // Centres the form on the primary screen, e.g. a 1920x1080 screen and an 800x600 form
            // give Left 560 and Top 240.
            wb.Parent.Top = (Screen.PrimaryScreen.Bounds.Height - wb.Parent.Height) / 2;
            wb.Parent.Left = (Screen.PrimaryScreen.Bounds.Width - wb.Parent.Width) / 2;


            // The upper-cased text of UploadPage chooses the step. A page without that element is
            // checked for the request-length error or for the processing notice instead.
            heElement = wb.Document.GetElementById("UploadPage");
            if (heElement != null)
            {
                switch (heElement.InnerText.ToUpper())
                {
                    case "DOKUMENT":
                        string strJmenoSouboru = wb.Document.GetElementById("JmenoSouboru_DokumentVerze").GetAttribute("value");
                        string strSouborBase64 = wb.Document.GetElementById("Base64_DokumentVerze").GetAttribute("value");
                        if (strJmenoSouboru != null && strSouborBase64 != null)
                        {
                            // GetFileName drops any directory part the server sent, so the file
                            // lands directly in the temp folder.
                            string strNazevSouboru = Path.GetFileName(strJmenoSouboru);
                            string strFilepath = Path.Combine(Path.GetTempPath(), strNazevSouboru);

                            // Each pass builds from the original name, so report.docx becomes
                            // report [1].docx, then report [2].docx, until a name is free.
                            for (int i = 1; File.Exists(strFilepath); i++)
                            {
                                FileInfo fi = new FileInfo(Path.Combine(Path.GetTempPath(), strNazevSouboru));
                                strFilepath = Path.Combine(fi.DirectoryName, Path.GetFileNameWithoutExtension(fi.Name) + string.Format(" [{0}]{1}", new string[] { i.ToString(), fi.Extension }));
                            }

                            // The returned path is set before writing. DownloadedTemplateFullPath
                            // is set only after the write succeeds.
                            fReturnParams = strFilepath;

                            byte[] dataFromUrl = Convert.FromBase64String(strSouborBase64);
                            using (FileStream fs = new FileStream(strFilepath, FileMode.Create, FileAccess.Write, FileShare.None))
                            {
                                fs.Write(dataFromUrl, 0, dataFromUrl.Length);
                                downloadedTemplateFullPath = strFilepath;
                            }
                        }
                        ((Form)wb.Parent).DialogResult = DialogResult.Cancel;
                        break;
                    case "VLASTNOSTI":
                        // Produces e.g. "ID_Pozice=5;ID_SlozkaNad=2", with the second pair added
                        // only when that element exists.
                        fReturnParams = "ID_Pozice=" + wb.Document.GetElementById("ID_Pozice").GetAttribute("value");
                        if (wb.Document.GetElementById("ID_SlozkaNad") != null)
                        {
                            fReturnParams += ";ID_SlozkaNad=" + wb.Document.GetElementById("ID_SlozkaNad").GetAttribute("value");
                        }
                        ((Form)wb.Parent).DialogResult = DialogResult.Cancel;
                        break;
                    case "CHYBA":
                    case "KONEC":
                        ((Form)wb.Parent).DialogResult = DialogResult.Cancel;
                        break;
                    default:
                        // Any other UploadPage text is taken as the URL to post CP.Soubor to,
                        // base64-encoded in a multipart-style body; an empty Soubor leaves the
                        // content line empty. The server's reply arrives as the next
                        // DocumentCompleted.
                        string strPostData = "-----------------------------" + Environment.NewLine;
                        strPostData += "Content-Disposition: form-data; name=\"filer\"; kod=\"BASE64\"; filename=\"" + CP.Soubor + "\"" + Environment.NewLine;
                        strPostData += "Content-Type: application/octet-stream" + Environment.NewLine + Environment.NewLine;
                        strPostData += ReadFileAsBase64(CP.Soubor) + Environment.NewLine;
                        strPostData += "-----------------------------" + Environment.NewLine;
                        // Encoding.Default converts the body with the system code page, and the
                        // empty headers string adds no extra headers.
                        wb.Navigate(heElement.InnerText, null, Encoding.Default.GetBytes(strPostData), "");
                        break;
                }
            }
            else if (wb.DocumentText.Contains("404.13"))
            {
                MessageBox.Show("Překročena maximální délka požadavku, vyberte prosím méně souborů.");
                ((Form)wb.Parent).DialogResult = DialogResult.Cancel;
            }
            else if (!wb.DocumentText.Contains("Čekejte prosím, probíhá zpracování zadaných údajů."))
            {
                // A page that is neither a known step nor the processing notice is logged in full
                // before the window closes. A page containing the notice keeps the window open for
                // the next load.
                log(wb.DocumentText);
                MessageBox.Show($"Nastala neočekávaná chyba. Zkuste opakovat požadavek, eventuelně zaslat log k analýze. \nTento se nachází na cestě\n{Path.Combine(Path.GetTempPath(), "GaldeTorLog.txt")}");
                ((Form)wb.Parent).DialogResult = DialogResult.Cancel;
            }
        }

        /// <summary>
        /// Returns null for a null or empty name. Otherwise it reads the whole file into memory
        /// with one Read call, sharing ReadWrite so a file still open elsewhere for writing can be
        /// read.
        /// </summary>
        private string ReadFileAsBase64(string fileName)
        {
            if (string.IsNullOrEmpty(fileName))
                return null;

            using (Stream input = new FileStream(fileName, FileMode.Open, FileAccess.Read, FileShare.ReadWrite))
            {
                byte[] buffer = new byte[input.Length];
                input.Read(buffer, 0, (int)input.Length);
                return Convert.ToBase64String(buffer);
            }
        }

        /// <summary>
        /// Appends one line prefixed with the local time in yyyy-MM-dd HH:mm:ss form; AppendText
        /// creates the file when it is missing.
        /// </summary>
        private static void log(string message)
        {
            var logPath = System.IO.Path.Combine(Path.GetTempPath(), "GaldeTorLog.txt");
            StreamWriter sw = File.AppendText(logPath);
            sw.WriteLine(string.Format("[{0}] {1}", DateTime.Now.ToString("yyyy-MM-dd HH:mm:ss"), message));
            sw.Flush(); sw.Dispose();
        }
    }
}
