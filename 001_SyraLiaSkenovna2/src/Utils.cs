/*
 * Keeps logging settings in a machine-wide registry key and in application settings, and writes
 * each log entry through SupportPlugins.Instance.Log, switching to a new timestamped file once the
 * current one reaches the size limit and then pruning old files beyond a count. ReturnErrorMessage
 * turns raw server or exception text into user messages, using texts that InitLocalization loads
 * once into LocalizationList and Lokalizace reads back. Until InitLocalization has filled the
 * list, lookups give empty text or the caller's default. The rest are independent helpers: form
 * placement, an administrator check, password encryption, waiting for a file to free up, barcode
 * checking against barcodemask, and the wait cursor.
 */
using System;
using System.IO;
using System.Windows.Forms;
using System.Drawing;
using System.Text;
using Microsoft.Win32;
using static SyraLia.Logging;
using System.Security.Cryptography;
using System.Collections.Generic;
using System.Threading;
using System.Text.RegularExpressions;
using System.Security.Principal;

namespace SyraLia.Skenovna2
{
    class Utils
    {
        /// <summary>
        /// Prefix joined with a method name to form the ProcName part of log entries, giving for
        /// example "Utils.EncryptPassword".
        /// </summary>
        private const string _MyClass = "Utils.";
        //soubor s nastavením obsahuje key "PouzivatLogovani" 
        //hodnoty key jsou: "True" a "False"
        private const string SetupRegKey = "Software\\FenvoNor\\Athena\\AthenaSettings\\Settings\\SyraLia\\Skenovna";

        private static string strTempLogFolder = Path.GetTempPath() + @"Skenovna2\Log\";
        /// <summary>
        /// Passed by ref to the logging plugin, which may replace it; LogWrite compares the result
        /// with the stored directory to decide whether to save settings again.
        /// </summary>
        private static string LogDirectoryName = "Skenovna";        

        //Pole s klíči textů pro lokalizaci
        public static string[] LocalizationKeys = new string[] { 
            "Pisemnost_2pad",
            "Pisemnost_mncislo2pad",
            "Pisemnosti",
            "Pisemnost",
            "Dokument",
            "Dokument_2pad",
            "Dokument_mncislo2pad"
        };           

        /// <summary>
        /// Mask that ControlBarCode turns into a regex: '#' stands for one digit, any other
        /// character must appear in its uppercase form. It must be set before ControlBarCode runs;
        /// while it is null, the foreach there throws and the catch returns empty text.
        /// </summary>
        public static string barcodemask;

        //Kolekce textu
        public static Dictionary<string, string> LocalizationList = new Dictionary<string, string>();

        /// <summary>
        /// Size is applied only to resizable border styles and only when both dimensions are
        /// positive; a non-sizable form keeps its designed size.
        /// </summary>
        public static void SetFormPosition(Form frm, Rectangle rect)
        {
            if (frm.FormBorderStyle == FormBorderStyle.Sizable || frm.FormBorderStyle == FormBorderStyle.SizableToolWindow)
            {
                if (rect.Width > 0 && rect.Height > 0)
                {
                    frm.Size = new Size(rect.Width, rect.Height);
                }
            }

            // Both coordinates must be strictly positive to count as a saved position, so
            // Rectangle(0, 100, 800, 600) on a sizable form gets size 800x600 but is centred on
            // its parent because Left is 0.
            if (rect.Left > 0 && rect.Top > 0)
            {
                frm.StartPosition = FormStartPosition.Manual;
                frm.Location = new System.Drawing.Point(rect.Left, rect.Top);
            }
            else
            {
                frm.StartPosition = FormStartPosition.CenterParent;
            }
        }
        /// <summary>
        /// A missing key gives false. A missing value gives null, which Convert.ToBoolean also
        /// turns into false. Stored text is parsed by Boolean.Parse rules, so "True" or "true" both
        /// work, while any other text throws FormatException.
        /// </summary>
        public static bool GetPouzivatLogovani()
        {
            RegistryKey Reg_SekaniKlic = Registry.LocalMachine.OpenSubKey(SetupRegKey);
            if (Reg_SekaniKlic != null)
            {
                // SetPouzivatLogovani stores the value as bool.ToString(), that is "True" or
                // "False", which this conversion reads back.
                return Convert.ToBoolean(Reg_SekaniKlic.GetValue("PouzivatLogovani"));
            }
            else
                return false;
        }

        public static bool GetPouzivatLogovaniSoap()
        {
            RegistryKey Reg_SekaniKlic = Registry.LocalMachine.OpenSubKey(SetupRegKey);
            if (Reg_SekaniKlic != null)
            {
                return Convert.ToBoolean(Reg_SekaniKlic.GetValue("PouzivatLogovaniSoap"));
            }
            else
                return false;
        }

        /// <summary>
        /// The registry text is matched against the enum member names with an exact, case-sensitive
        /// comparison.
        /// </summary>
        public static LogSeverity GetLogSeverity()
        {
            // With the key missing, ?. yields null and Convert.ToString(null) yields an empty
            // string, which matches no member.
            string SeverityNovy = Convert.ToString(Registry.LocalMachine.OpenSubKey(SetupRegKey)?.GetValue("LogSeverity"));
            foreach (LogSeverity severity in Enum.GetValues(typeof(LogSeverity)))
            {
                if (severity.ToString().Equals(SeverityNovy))
                {
                    return severity;
                }
            }
            // Fallback for a missing or unrecognised value; a stored "error" in lower case, for
            // example, ends here as Warning rather than Error.
            return LogSeverity.Warning;
        }

        /// <summary>
        /// Upper bound on how many log files DeleteOldLogFiles keeps. A missing key or value gives
        /// 0, and then every matching log file in the directory is deleted whenever pruning runs.
        /// </summary>
        public static int GetPocetLogSouboru()
        {
            RegistryKey Reg_SekaniKlic = Registry.LocalMachine.OpenSubKey(SetupRegKey);
            if (Reg_SekaniKlic != null)
            {
                return Convert.ToInt32(Reg_SekaniKlic.GetValue("PocetLogSouboru"));
            }
            else
                return 0;
        }

        /// <summary>
        /// Limit in kilobytes; LogWrite multiplies it by 1024. When it is 0, any existing file has
        /// Length &gt;= 0, so every write starts a new file.
        /// </summary>
        public static int GetLogMaximalSize()
        {
            RegistryKey Reg_SekaniKlic = Registry.LocalMachine.OpenSubKey(SetupRegKey);
            if (Reg_SekaniKlic != null)
            {
                return Convert.ToInt32(Reg_SekaniKlic.GetValue("LogMaximalSize"));
            }
            else
                return 0;
        }

        public static string GetLogDirectory()
        {            
            return Properties.Settings.Default.LogDirectory;
        }

        public static string GetLogFileName()
        {
            return Properties.Settings.Default.LogFileName;
        }

        /// <summary>
        /// CreateSubKey opens the key or creates it if absent. All setters below store their value
        /// as text, which the getters convert back with Convert.
        /// </summary>
        public static void SetPouzivatLogovani(bool value)
        {
            Registry.LocalMachine.CreateSubKey(SetupRegKey).SetValue("PouzivatLogovani", value.ToString());
        }
        public static void SetPouzivatLogovaniSoap(bool value)
        {
            Registry.LocalMachine.CreateSubKey(SetupRegKey).SetValue("PouzivatLogovaniSoap", value.ToString());
        }
        /// <summary>
        /// Stored as the enum member name, the exact form GetLogSeverity compares against.
        /// </summary>
        public static void SetLogSeverity(LogSeverity value)
        {
            Registry.LocalMachine.CreateSubKey(SetupRegKey).SetValue("LogSeverity", value.ToString());
        }
        public static void SetPocetLogSouboru(int value)
        {
            Registry.LocalMachine.CreateSubKey(SetupRegKey).SetValue("PocetLogSouboru", value.ToString());
        }

        public static void SetLogMaximalSize(int value)
        {
            Registry.LocalMachine.CreateSubKey(SetupRegKey).SetValue("LogMaximalSize", value.ToString());
        }

        /// <summary>
        /// Save persists the value at once, so the next LogWrite call reads the new directory.
        /// </summary>
        public static void SetLogDirectory(string value)
        {
            Properties.Settings.Default.LogDirectory = value;
            Properties.Settings.Default.Save();
        }

        public static void SetLogFileName(string value)
        {
            Properties.Settings.Default.LogFileName = value;
            Properties.Settings.Default.Save();
        }

        public static void LogWrite(string Message, string ProcName)
        {
            LogWrite(Message, ProcName, LogSeverity.Info);
        }

        /// <summary>
        /// Decides whether to log, picks the file name (rolling over on size), hands the entry to
        /// the plugin, and then saves any changed directory or file name and prunes old files.
        /// Every failure is caught and shown in a message box, so callers never see an exception
        /// from logging.
        /// </summary>
        public static void LogWrite(string Message, string ProcName, LogSeverity LogSeverity)
        {
            // Set whenever a new file name is generated here, so that the name is saved and old
            // files are pruned even if the directory stayed the same.
            bool LogFileNameChanged = false;
            try
            {
                // Entries are dropped when logging is switched off, or when their severity is
                // below the configured threshold by enum order. SOAP entries pass whatever the
                // threshold is.
                if (!GetPouzivatLogovani())
                {
                    return;
                }
                else if (LogSeverity < GetLogSeverity() && LogSeverity != LogSeverity.SOAP)
                {
                    return;
                }
                else if (((LogSeverity == LogSeverity.Debug) && (!GetPouzivatLogovani())))
                {
                    return;
                }

                //LEHCE NEOPTIMALIZOVANE - KONTROLOVANO U KAZDE ZAPRAVY DO LOGU    
                string strLogDirectory = GetLogDirectory();
                string strLogFileName = GetLogFileName();
                //je-li log file jiz vyplnen, kontroluje se velikost jestli neni na max
                if (!string.IsNullOrEmpty(strLogFileName))
                {
                    System.IO.FileInfo objFile = new System.IO.FileInfo(System.IO.Path.Combine(strLogDirectory, strLogFileName));
                    // Example: LogMaximalSize 2048 gives a threshold of 2,097,152 bytes, and a
                    // file of that length or more starts a new file. A file that does not exist
                    // yet keeps its stored name.
                    if (objFile.Exists && (objFile.Length >= GetLogMaximalSize() * 1024))
                    {
                        strLogFileName = GetNewLogFileName(); //nove log soubor
                        LogFileNameChanged = true;
                    }
                }
                else //nebyl ulozen (priznak: jde o novou verzi klienta nebo aktualizaci klienta)
                {
                    // An empty stored name also starts a fresh timestamped file.
                    strLogFileName = GetNewLogFileName(); //nove log soubor
                    LogFileNameChanged = true;
                }

                // An entry with ProcName "Utils.WaitForFile" and Message "x" becomes
                // "|Utils.WaitForFile| x". The plugin gets the file name and directory by ref and
                // may change both.
                string StrMsg = string.Format(@"|{0}| {1}", ProcName, Message);

                //ZAPIS DO LOGU PLUGINARENA
                SupportPlugins.Instance.Log(StrMsg, LogSeverity, ref strLogFileName, ref LogDirectoryName);
              
                //take ulozi nove hodnoty do nastaveni aplikace, na dalsi iteraci se pak opet nactou platne cesty z nastaveni
                if (!(GetLogDirectory() == LogDirectoryName) || LogFileNameChanged)
                {
                    // The directory is saved before DeleteOldLogFiles runs, because pruning reads
                    // GetLogDirectory and must look in the directory now in use. Path.GetFileName
                    // keeps only the file name if the plugin returned a path.
                    SetLogDirectory(LogDirectoryName);
                    SetLogFileName(Path.GetFileName(strLogFileName));
                    DeleteOldLogFiles();
                }
            }
            catch (Exception ex)
            {
                // The message box is modal, so a failing log write blocks the calling thread until
                // the user dismisses it.
                MessageBox.Show
                    (string.Format("Nepodařilo se zapsat záznam do logu:{0}[{1}] {2}",
                        Environment.NewLine,
                        LogSeverity.ToString(),
                        ex.Message),
                    "Chyba logování",
                    MessageBoxButtons.OK,
                    MessageBoxIcon.Error
                    );
            }
        }

        /// <summary>
        /// The fixed-width timestamp (year, month, day, hour, minute, second, largest unit first)
        /// makes names sort as text in time order, which DeleteOldLogFiles relies on. The
        /// resolution is one second.
        /// </summary>
        private static string GetNewLogFileName()
        {
            return string.Format("SyraLia_Skenovna_{0}.log", System.DateTime.Now.ToString("yyyyMMdd-HHmmss"));
        }

        /// <summary>
        /// Keeps the newest GetPocetLogSouboru files and deletes the rest, ordering them by the
        /// timestamp part of the name rather than by file system dates. Errors are shown to the
        /// user and not rethrown.
        /// </summary>
        private static void DeleteOldLogFiles()
        {
            try
            {
                // The wildcard covers both names with an underscore after the prefix and the bare
                // "SyraLia_Skenovna.log".
                string[] LogFiles = Directory.GetFiles(GetLogDirectory(), "SyraLia_Skenovna*.log");
                int PocetLogSouboru = GetPocetLogSouboru();
                // smaze cokoliv je nad limit pocet souboru

                if (LogFiles.Length > PocetLogSouboru)
                {
                    List<KeyValuePair<string, string>> LogFileNames = new List<KeyValuePair<string, string>>();
                    string sorttemp = "";
                    foreach (string file in LogFiles)
                    {
                        sorttemp = Path.GetFileNameWithoutExtension(file);
                        // The sort key is the name without the prefix, i.e. the timestamp. A bare
                        // prefix name leaves an empty key, which sorts last in descending order
                        // and is deleted first.
                        if (sorttemp.Contains(@"SyraLia_Skenovna_"))
                        {
                            sorttemp = sorttemp.Replace(@"SyraLia_Skenovna_", "");
                        }
                        else
                        {
                            sorttemp = sorttemp.Replace(@"SyraLia_Skenovna", "");
                        }
                        KeyValuePair <string, string> itemLogFileName = new KeyValuePair<string, string>(file, sorttemp);
                        LogFileNames.Add(itemLogFileName);
                    }
                    // LogFilesComapre compares in reverse, so the list runs from newest to oldest.
                    LogFileNames.Sort(LogFilesComapre);

                    // Entries at indexes 0 to N-1 are kept. With a limit of 3 and 5 files, indexes
                    // 3 and 4, the two oldest, are deleted.
                    for (int i = PocetLogSouboru; i <= LogFileNames.Count-1; i++)
                    {
                        File.Delete(LogFileNames[i].Key);
                    }
                }
            }
            catch (Exception ex)
            {
                MessageBox.Show(ex.Message, "Nepodařilo se odstranit staré log soubory.", MessageBoxButtons.OK, MessageBoxIcon.Error);
            }
        }

        /// <summary>
        /// Arguments are swapped (y against x) to give descending order; this is a culture-aware
        /// string.Compare on the timestamp keys.
        /// </summary>
        private static int LogFilesComapre(KeyValuePair<string, string> x, KeyValuePair<string, string> y)
        {
            return string.Compare(y.Value, x.Value);
        }


        /// <summary>
        /// Vrati  obsah Errormessage
        /// </summary>
        /// <returns></returns>
        public static string ReturnErrorMessage(string ErrorMessage, string Info)
        {
            // A null ErrorMessage throws at ErrorMessage.Length, and the catch returns that
            // exception's message instead.
            try
            {
                string strReturnValue = string.Empty;
                string messagePrefix = string.Empty;
                // Each known phrase is tested against an ever-growing prefix of the message. Once
                // a phrase is in the prefix it stays there, so the result equals testing the whole
                // message, with later checks overriding earlier ones.
                for (var i = 0; i < ErrorMessage.Length; i++)
                {
                    messagePrefix += Convert.ToString(ErrorMessage[i]);
                    if (messagePrefix.Contains("Barkod neexistuje"))
                    {
                        strReturnValue = String.Format("{0} {1} neexistuje!",
                                                        Utils.Lokalizace("Pisemnost", "Písemnost"),
                                                        Info);
                    }
                    if (messagePrefix.Contains("Pisemnost neexistuje"))
                    {
                        strReturnValue = String.Format("{0} neexistuje!",
                                                        Utils.Lokalizace("Pisemnost", "Písemnost"));
                    }
                    if (messagePrefix.Contains("Pisemnost se zadanym barkodem neexistuje"))
                    {
                        strReturnValue = String.Format("{0} {1} neexistuje",
                                                        Utils.Lokalizace("Pisemnost"),
                                                        Info);
                    }
                    if (messagePrefix.Contains("Pisemnost se zadanym evidencnim cislem neexistuje"))
                    {
                        strReturnValue = String.Format("{0} {1} neexistuje",
                                                        Utils.Lokalizace("Pisemnost"),
                                                        Info);
                    }
                    if (messagePrefix.Contains("Priloha se zadanym barkodem neexistuje"))
                    {
                        strReturnValue = String.Format("Příloha se zadaným čárovým kódem '{0}' neexistuje",
                                                        Info);
                    }
                    if (messagePrefix.Contains("Pisemnost neni mozne doskenovat"))
                    {
                        strReturnValue = String.Format("{0} {1} není možné doskenovat",
                                                        Utils.Lokalizace("Pisemnost"),
                                                        Info);
                    }
                    if (messagePrefix.Contains("Pisemnost neni mozne preskenovat"))
                    {
                        strReturnValue = String.Format("{0} {1} není možné přeskenovat",
                                                        Utils.Lokalizace("Pisemnost"),
                                                        Info);
                    }
                    if (messagePrefix.Contains("Pisemnost neni mozne priskenovat"))
                    {
                        strReturnValue = String.Format("{0} {1} není možné přiskenovat",
                                                        Utils.Lokalizace("Pisemnost"),
                                                        Info);
                    }
                    if (messagePrefix.Contains("Nemate pravo pridat dokument k pisemnosti"))
                    {
                        strReturnValue = String.Format("Nemáte právo přidat {0} k {1}"
                                                        , Utils.Lokalizace("Dokument"),
                                                        Utils.Lokalizace("Pisemnost_2pad").ToLower());
                    }
                    if (messagePrefix.Contains("Nemate pravo pridat prilohu k pisemnosti"))
                    {
                        strReturnValue = String.Format("Nemáte právo přidat přílohu k {0}",
                                                        Utils.Lokalizace("Pisemnost_2pad").ToLower());
                    }
                    // The one exception to the override order: as soon as this phrase is complete
                    // in the prefix, the raw message is returned, discarding any mapping found so
                    // far.
                    if (messagePrefix.Contains("Odkaz na objekt není nastaven na instanci objektu") ||
                        messagePrefix.Contains("Object reference not set to an instance of an object"))
                    {
                        return ErrorMessage;
                    }
                    if (messagePrefix.Contains("Klient zjistil pole Content-type") ||
                        messagePrefix.Contains("Požadavek se nezdařil se stavem HTTP 404") ||
                        messagePrefix.Contains("Vzdálený název nelze rozpoznat") ||
                        messagePrefix.Contains("Neplatný identifikátor URI") ||
                        messagePrefix.Contains("Client found response content type") ||
                        messagePrefix.Contains("The request failed with HTTP status") ||
                        messagePrefix.Contains("NameResolutionFailure") ||
                        messagePrefix.Contains("Invalid URI"))
                    {
                        // The English 401 text "The request failed with HTTP status 401" ends here
                        // through the generic "The request failed with HTTP status" phrase. Only
                        // the Czech 401 text reaches the more specific message below.
                        strReturnValue = string.Format("Špatná cesta SOAP rozhraní! Prosím, kontaktujte administrátora!");
                    }
                    if (messagePrefix.Contains("ConnectFailure"))
                    {
                        strReturnValue = "Ke vzdálenému serveru se nelze připojit.";
                    }
                    if (messagePrefix.Contains("Požadavek se nezdařil se stavem HTTP 401: Unauthorized"))
                    {
                        strReturnValue = string.Format("Špatná cesta SOAP rozhraní nebo uživatel není přihlášen! Prosím, kontaktujte administrátora!");
                    }
                    if (messagePrefix.Contains("Chyba konektoru: 97"))
                    {
                        strReturnValue = string.Format("Nemate právo přiřadit {0} k {1}",
                                                        Utils.Lokalizace("Dokument"),
                                                        Utils.Lokalizace("Pisemnost_2pad").ToLower());
                    }
                    if (messagePrefix.Contains("Pri vytvareni dokumentu XML doslo k chybe") ||
                        messagePrefix.Contains("Při vytváření dokumentu XML došlo k chybě"))
                    {
                        strReturnValue = string.Format("Při vytváření dokumentu XML došlo k chybě");
                    }
                    if (messagePrefix.Contains("Cannot Find Engine"))
                    {
                        strReturnValue = string.Format("Scanner není nastaven! Prosím, upravte nastavení profilu nebo kontaktujte administrátora!");
                    }

                    if (messagePrefix.Contains("Chybne prihlasovaci udaje"))
                    {
                        strReturnValue = string.Format("Chybné přihlašovací údaje");
                    }
                }
                // When no phrase matched, the caller gets the original message unchanged. Texts
                // built with the one-argument Lokalizace hold empty parts until localization is
                // loaded.
                if (strReturnValue != string.Empty)
                    return strReturnValue;
                else
                    return ErrorMessage;
            }
            catch (Exception ex)
            {
                // Reached only when the mapping itself fails, for example on a null ErrorMessage.
                return ex.Message;
            }
        }

        /// <summary>
        /// Returns if user is administrator
        /// </summary>
        /// <returns>true if is administrator</returns>
        public static bool IsUserAdministrator()
        {
            //bool value to hold our return value
            bool isAdmin;
            try
            {
                //get the currently logged in user
                WindowsIdentity user = WindowsIdentity.GetCurrent();
                WindowsPrincipal principal = new WindowsPrincipal(user);
                // IsInRole checks the current process token, so an administrator's process running
                // without elevation under UAC usually gets false.
                isAdmin = principal.IsInRole(WindowsBuiltInRole.Administrator);
            }
            catch (UnauthorizedAccessException ex)
            {
                isAdmin = false;
            }
            catch (Exception ex)
            {
                isAdmin = false;
            }
            return isAdmin;
        }  

        public static string GetAppSettingsPath()
        {
            // The folder is created on first use, including any missing parent folders, so callers
            // can write into the returned path right away. The path has no trailing separator.
            string strAppPath = Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData) + @"\FenvoNor_s.r.o\SyraLia";
            if (!Directory.Exists(strAppPath))
            {
                Directory.CreateDirectory(strAppPath);
            }
            return strAppPath;
        }

        public static string EncryptPassword(string Password)
        {
            try
            {
                // The MD5 hash of this fixed text's UTF-8 bytes is 16 bytes long and serves as the
                // TripleDES key. DecryptPassword must derive the key the same way, or decryption
                // fails.
                string Key = "ENCRYPTION_KEY_PLACEHOLDER";
                //Instantiate a new TripleDESCryptoServiceProvider.
                TripleDESCryptoServiceProvider TripleDes = new TripleDESCryptoServiceProvider();
                //Instantiate a new MD5CryptoServiceProvider.
                MD5CryptoServiceProvider MD5 = new MD5CryptoServiceProvider();
                // First, we must create a password, from which the key will be 
                //hashed. 
                //Hash the password with MD5.
                byte[] binaryKey =
                MD5.ComputeHash(
                new UTF8Encoding().GetBytes(Key));

                // Now, we populate the TripleDESCryptoServiceProvider's
                //Key and Mode. 
                TripleDes.Key = binaryKey;
                // ECB with PKCS7 padding: a 5-byte password pads to one 8-byte block, giving 12
                // Base64 characters. An 8-byte password gets a full extra padding block, giving 16
                // bytes and 24 characters.
                TripleDes.Mode = CipherMode.ECB;
                TripleDes.Padding = PaddingMode.PKCS7;
                byte[] buff = new UTF8Encoding().GetBytes(Password);
                byte[] encBuff;
                try
                {
                    encBuff = TripleDes.CreateEncryptor().TransformFinalBlock(buff, 0, buff.Length);
                }
                finally
                {
                    // Runs whether or not the transform succeeds, so key material in both
                    // providers is cleared on every path.
                    TripleDes.Clear();
                    MD5.Clear();
                }
                return Convert.ToBase64String(encBuff);
            }
            catch (Exception ex)
            {
                // Any failure is logged at Info severity and turned into an empty return value; no
                // exception reaches the caller.
                LogWrite(ex.Message, _MyClass + "EncryptPassword");
            }
            return string.Empty;
        }

        public static string DecryptPassword(string Passphrase)
        {
            try
            {
                string Key = "ENCRYPTION_KEY_PLACEHOLDER";
                //Instantiate a new TripleDESCryptoServiceProvider.
                TripleDESCryptoServiceProvider TripleDes = new TripleDESCryptoServiceProvider();
                //Instantiate a new MD5CryptoServiceProvider.
                MD5CryptoServiceProvider MD5 = new MD5CryptoServiceProvider();
                // First, we must create a password, from which the key will be 
                //hashed. 
                //Hash the password with MD5.
                byte[] binaryKey =
                MD5.ComputeHash(
                new UTF8Encoding().GetBytes(Key));

                // Now, we populate the TripleDESCryptoServiceProvider's
                //Key and Mode. 
                TripleDes.Key = binaryKey;
                TripleDes.Mode = CipherMode.ECB;
                TripleDes.Padding = PaddingMode.PKCS7;
                // Text that is not valid Base64 throws FormatException here. A wrong key or broken
                // padding throws during TransformFinalBlock. Both are logged, and the method
                // returns empty text.
                byte[] buff = Convert.FromBase64String(Passphrase);
                byte[] encBuff;
                try
                {
                    encBuff = TripleDes.CreateDecryptor().TransformFinalBlock(buff, 0, buff.Length);
                }
                finally
                {
                    TripleDes.Clear();
                    MD5.Clear();
                }
                return new UTF8Encoding().GetString(encBuff);
            }
            catch (Exception ex)
            {
                LogWrite(ex.Message, _MyClass + "DecryptPassword");
            }
            return string.Empty;
        }

        /// <summary>
        /// Asks the server for every key in LocalizationKeys in one call and stores the returned
        /// pairs. Dictionary.Add throws on a key that is already present, so a second call, or a
        /// duplicate in the reply, stops at that entry. The error is logged and the remaining
        /// entries are skipped.
        /// </summary>
        public static void InitLocalization(SOAP.AthenaConnector AthenaConnector)
        {
            try
            {
                SOAP.LC_LocalizationText_All_InputOutput inOut = new SOAP.LC_LocalizationText_All_InputOutput();
                SOAP.TLocalizationText[] LocalizationText_Col = new SOAP.TLocalizationText[LocalizationKeys.Length];
                inOut.LocalizationText_Col = LocalizationText_Col;
                for (int i = 0; i <= LocalizationKeys.Length - 1; i++)
                {
                    // Only Key is set on each request item; the server's reply supplies the
                    // values.
                    inOut.LocalizationText_Col[i] = new SOAP.TLocalizationText();
                    inOut.LocalizationText_Col[i].Key = LocalizationKeys[i];
                }
                SOAP.LC_LocalizationText_All_InputOutput outData = AthenaConnector.LC_LocalizationText_All(inOut);
                foreach (SOAP.TLocalizationText tltKey in outData.LocalizationText_Col)
                {
                    LocalizationList.Add(tltKey.Key, tltKey.Value);
                }
            }
            catch (Exception ex)
            {
                Utils.LogWrite("Chyba při načítání lokalizací ze SOAP" + Environment.NewLine + ex.Message + Environment.NewLine + ex.StackTrace, "InitLocalization");                
            }
        }

        /// <summary>
        /// Returns an empty string for a key that is not loaded. A null key makes ContainsKey throw
        /// ArgumentNullException, which is logged at Error severity before the empty string is
        /// returned.
        /// </summary>
        public static string Lokalizace(string ApplicationText)
        {
            try
            {
                if (LocalizationList.ContainsKey(ApplicationText))
                {
                    return LocalizationList[ApplicationText];
                }
            }
            catch (Exception ex)
            {
                Utils.LogWrite(ex.Message, "Lokalizace", LogSeverity.Error);
            }
            return string.Empty;
        }

        /// <summary>
        /// Both a missing key and a stored empty text fall back to DefaultValue.
        /// </summary>
        public static string Lokalizace(string ApplicationText, string DefaultValue)
        {
            try
            {
                string sz = Lokalizace(ApplicationText);
                if (!sz.Equals(string.Empty))
                {
                    return sz;
                }
                else
                {
                    return DefaultValue;
                }
            }
            catch (Exception ex)
            {
                Utils.LogWrite(ex.Message, "Lokalizace", LogSeverity.Error);
            }
            return string.Empty;
        }

        /// <summary>
        /// File.Delete does not throw for a file that does not exist, so that case also returns
        /// true. A locked file, a bad path or a null name returns false.
        /// </summary>
        public static bool DeleteFile(string filename)
        {
            try
            {
                File.Delete(filename);
                return true;
            }
            catch
            {
                return false;
            }
        }

        /// <summary>
        /// Makes at most 10 attempts. Each one can take up to about 1 second (up to 500 ms in
        /// Collect plus a 500 ms sleep), so the worst case is about 10 seconds. The method returns
        /// silently whether or not the file became available, and a missing file fails on every
        /// attempt.
        /// </summary>
        public static void WaitForFile(string fileName)
        {
            //This function will block the current thread until the file is 
            //available for writing, or for at most 10 tries.

            bool fileReady = false;
            for (int tries = 0; !fileReady && tries < 10; tries++)
            {
                try
                {
                    LogWrite("Očekávání uvolňování souboru...", "Utils.WaitForFile", LogSeverity.Error);
                    // Collecting garbage and running pending finalizers lets objects that are no
                    // longer referenced but still hold a handle on the file release it before the
                    // open attempt.
                    Collect();
                    FileStream fs = new FileStream(fileName, FileMode.Open, FileAccess.ReadWrite);
                    fs.Close();
                    fs.Dispose();
                    fileReady = true;
                }
                catch (Exception ex)
                {
                    LogWrite(ex.Message, "Utils.WaitForFile");
                }
                // The sleep also follows the successful attempt, so even a free file costs at
                // least 500 ms.
                Thread.Sleep(500);
            }
        }

        /// <summary>
        /// WaitForPendingFinalizers blocks this helper thread until the finalizer queue is empty,
        /// which can take arbitrarily long.
        /// </summary>
        public static void ThreadCollector()
        {
            GC.Collect();
            GC.WaitForPendingFinalizers();
        }

        public static void Collect()
        {
            Thread t = new Thread(new ThreadStart(ThreadCollector));
            LogWrite("Očekávání ukončení procesu...", "Utils.WaitForFile", LogSeverity.Error);
            t.Start();

            // The caller waits at most 500 ms for the collector thread; if it has not finished by
            // then, it is aborted.
            if (!t.Join(500))
            {
                t.Abort();
            }
        }

        /// <summary>
        /// Accepts a barcode either because the server knows it or because it matches barcodemask.
        /// It returns the accepted code, or empty text on no match, on input over 11 characters, or
        /// on any error.
        /// </summary>
        public static string ControlBarCode(string BarCode)
        {
            try
            {
                string Kod = string.Empty;
                string strMask = string.Empty;
                // Server check only when the server setting equals "1". A known code (ID > 0 with
                // a display name) is returned unchanged, without the uppercase step. If this call
                // throws, the catch returns empty text and the mask check is skipped.
                if (CtlSkenovna2.AthenaConnector.AppInfo(new SOAP.AppInfo_Input()).SET_BarcodeIdentifikator == "1")
                {
                    SOAP.AA_BarCode_All_Key_Output barCodeOutput = CtlSkenovna2.AthenaConnector.AA_BarCode_All_Key(new SOAP.AA_BarCode_All_Key_Input() { Key = BarCode });
                    if (barCodeOutput.ID > 0 && !string.IsNullOrEmpty(barCodeOutput.DisplayName))
                    {
                        return BarCode;
                    }
                }

                // Example: mask "AB####" becomes "[A][B][0-9][0-9][0-9][0-9]". Matching is
                // case-sensitive, so "ab1234" does not match even though the result is uppercased
                // later.
                foreach (char x in barcodemask)
                {

                    if (x == '#')
                    {
                        strMask += "[0-9]";
                    }
                    else
                    {
                        strMask += "[" + Char.ToUpper(x).ToString() + "]";
                    }
                }

                // The pattern has no anchors, so the code may sit anywhere in the input; "xAB1234"
                // yields "AB1234".
                MatchCollection Matches = Regex.Matches(BarCode, strMask);
                if (Matches.Count == 0)
                {
                    return string.Empty;
                }

                // When there are several matches, the last one wins.
                foreach (Match kod in Matches)
                {
                    Kod = kod.Value;
                }

                // The length limit applies to the raw input, so "AB1234AB5678" (12 characters) is
                // rejected even though it contains a match.
                if (BarCode.Length > 11)
                {
                    Kod = string.Empty;
                }

                return Kod.ToUpper();
            }
            catch (Exception ex)
            {
                LogWrite(ex.Message, "Utils.ControlBarCode");
                return string.Empty;
            }
        }

        /// <summary>
        /// Set status waiting
        /// </summary>
        public static void StartWork()
        {
            // Cursor.Current changes the cursor at once, while UseWaitCursor applies to all open
            // forms. Pair each call with EndWork, for example in a finally block.
            System.Windows.Forms.Cursor.Current = Cursors.WaitCursor;
            Application.UseWaitCursor = true;
        }

        /// <summary>
        /// Set status default
        /// </summary>
        public static void EndWork()
        {
            // Clears both settings made by StartWork.
            System.Windows.Forms.Cursor.Current = Cursors.Default;
            Application.UseWaitCursor = false;
        }
    }
}
