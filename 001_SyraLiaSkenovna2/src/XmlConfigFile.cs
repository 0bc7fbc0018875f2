/*
 * Brings a configuration XML file into line with a set of in-memory configuration objects while
 * keeping the values the file already holds. PrepareToUpgradeConfigFile picks the target file. For
 * an administrator it builds defaults in code and upgrades config.xml beside the assembly.
 * Otherwise it seeds the per-user file from config.xml when that file is absent, loads config.xml
 * into the collections and upgrades the per-user file. UpgradeConfigFile walks each section,
 * appending missing elements and entries and saving as it goes. The static dictionaries and xDoc
 * are shared, so a Create method must fill the dictionaries before UpgradeConfigFile reads them.
 */
using System;
using System.IO;
using System.Xml;
using System.Collections.Generic;
using System.Reflection;
using System.Windows.Forms;

namespace SyraLia.Skenovna2
{
    /// <summary>
    /// Every member is static, so the collections and the document below exist once per process. A
    /// second call to either Create method replaces what the first call built rather than merging
    /// with it.
    /// </summary>
    class XmlConfigFile
    {
        /// <summary>
        /// Prefix for log source names, joined with a method name: _MyClass + "UpgradeConfigFile"
        /// gives "XmlConfigFile.UpgradeConfigFile".
        /// </summary>
        private const string _MyClass = "XmlConfigFile.";
        private const string CONFIGNODE = "configdata";
        /// <summary>
        /// UpgradeConfigFile stamps this on the root. An administrator's file whose version
        /// attribute already equals this text is left unchanged, provided no InstallSettings.ini is
        /// present. Any other text, or a missing attribute, triggers the upgrade. The test is exact
        /// string equality, not a version ordering.
        /// </summary>
        private const string CONFIGVERSION = "1.5.0.2";

        private static string xmlPath = string.Empty;
        /// <summary>
        /// Optional key=value file next to the executing assembly. Both Create methods read it for
        /// fallback values. UpgradeConfigFile deletes it in its finally block when the current user
        /// is an administrator, so after such a run its values are no longer read.
        /// </summary>
        private static string InstallSettings = Path.Combine(Path.GetDirectoryName(Assembly.GetExecutingAssembly().Location), "InstallSettings.ini");
        /// <summary>
        /// config.xml beside the assembly. It is the file an administrator upgrade edits, the seed
        /// copied to the per-user path, and the file CreateAdministratorConfigObject reads for a
        /// non-administrator.
        /// </summary>
        private static string DefaultSettings = Path.Combine(Path.GetDirectoryName(Assembly.GetExecutingAssembly().Location), "config.xml");
        /// <summary>
        /// Per-user copy in the folder returned by Utils.GetAppSettingsPath. Like the two paths
        /// above, it is computed once, when the class is first used.
        /// </summary>
        private static string UserSettings = Path.Combine(Utils.GetAppSettingsPath(), "SyraLia_Skenovna.xml");
        /// <summary>
        /// Profiles keyed by their key attribute. Both builders keep the dictionary key equal to
        /// the object's iKeyValue, and UpgradeConfigFile relies on that when it searches the file
        /// by iKeyValue.
        /// </summary>
        private static Dictionary<string, upProfile> iProfilesCollection;
        /// <summary>
        /// Releases, keyed the same way. UpgradeConfigFile appends to the file, in full, any
        /// release held here whose key the file lacks.
        /// </summary>
        private static Dictionary<string, upRelease> iReleasesCollection;
        /// <summary>
        /// Scanners, keyed and used like the releases: a scanner missing from the file is added to
        /// it in full.
        /// </summary>
        private static Dictionary<string, upScanner> iScannersCollection;
        /// <summary>
        /// Separators keyed by key. Unlike releases and scanners, a separator missing from the file
        /// is not added; one that is present only gets its missing elements.
        /// </summary>
        private static Dictionary<string, upSeparate> iSeparatesCollection;
        /// <summary>
        /// Holds at most one entry, under the key "Setting". It stays empty when
        /// CreateAdministratorConfigObject fails after recreating the collections but before its
        /// last step. UpgradeConfigFile then finds nothing to apply and leaves the settings section
        /// as it is.
        /// </summary>
        private static Dictionary<string, upSetting> iSettingsCollection;
        /// <summary>
        /// The document being read or edited. CreateAdministratorConfigObject, UpgradeConfigFile
        /// and VynulovatUserNameHeslo each replace it with a fresh load. CreateSingleElement builds
        /// its elements from whatever document this holds at the moment it is called.
        /// </summary>
        private static XmlDocument xDoc;
        /// <summary>
        /// Scratch fields that CreateDefaultConfigObject reuses while building each default entry.
        /// After it runs, each one points at the last object of its kind that was added.
        /// </summary>
        private static upProfile Profile;
        private static upScanner Scanner;
        private static upRelease Release;
        private static upSeparate Separate;
        /// <summary>
        /// CreateAdministratorConfigObject declares a local of the same name, so it never assigns
        /// this field. VynulovatUserNameHeslo overwrites the field with a blank object just to read
        /// element names.
        /// </summary>
        private static upSetting Setting;

        /// <summary>
        /// Připravit k upgradu konfiguračního souboru
        /// Pokud konfigurační soubor v "SpecialFolder.LocalApplicationData" neexistuje, vykopíruj celý
        /// Pokud konfigurační soubor v "SpecialFolder.LocalApplicationData" existuje, ponech uživatelské jméno a heslo
        ///   použij defaultně daný config.xml a uživatelské jméno a heslo z defaultního configu. Pak proveď upgrade
        /// Pokud je uživatel v roli administrátora, pak použij pouze defaultní config z instalačního adresáře
        /// </summary>
        public static void PrepareToUpgradeConfigFile()
        {
            // Logged at Info severity before any branch, so the log shows this entry even when a
            // later step fails.
            Utils.LogWrite("Příprava k upgradu konfiguračního souboru...", _MyClass + "PrepareToUpgradeConfigFile", Logging.LogSeverity.Info);

            // The steps are ordered so the copy happens before the blanking and the collections
            // are loaded before the upgrade that reads them. An administrator never touches the
            // per-user file. For anyone else, the per-user file is created only when absent, so an
            // existing one keeps its values and is only extended. The called methods log their own
            // failures, so this catch sees exceptions from the administrator check, the existence
            // check and File.Copy. After such an exception the remaining steps are skipped.
            try
            {
                // uživatel je administrátor
                if (Utils.IsUserAdministrator())
                {
                    // vytvoř defaultní konfiguraci
                    CreateDefaultConfigObject();

                    // aktualizuj config v InstalačníCeste
                    UpgradeConfigFile(XmlConfigFile.DefaultSettings);

                    // Returning here skips the per-user path entirely. The administrator's
                    // collections come from the in-code defaults plus InstallSettings.ini, not
                    // from the file being upgraded.
                    return;
                }

                // konfigurační soubor v "SpecialFolder.LocalApplicationData" neexistuje
                if (!File.Exists(UserSettings))
                {
                    // zkopíruj config do cesty za "SpecialFolder.LocalApplicationData"
                    File.Copy(XmlConfigFile.DefaultSettings, XmlConfigFile.UserSettings);

                    // pokud přeneseme původní config, vynuluj uživatelské jméno a heslo
                    if (File.Exists(UserSettings)) VynulovatUserNameHeslo(XmlConfigFile.UserSettings);
                }

                // vytvoř defaultní konfiguraci z InstalačníCesty
                CreateAdministratorConfigObject(XmlConfigFile.DefaultSettings);

                // proved upgrade configu uživatele
                UpgradeConfigFile(XmlConfigFile.UserSettings);
            }
            catch (Exception msgEx)
            {
                // Only the message text is logged and nothing is rethrown, so a caller cannot tell
                // a failed preparation from a completed one.
                Utils.LogWrite(msgEx.Message, _MyClass + "PrepareToUpgradeConfigFile");
            }
        }

        /// <summary>
        /// Načíst konfiguraci z administrátorského nastavení
        /// </summary>
        /// <param name="AdminConfigFilePath">Cesta administrátorského xml souboru</param>
        public static void CreateAdministratorConfigObject(string AdminConfigFilePath)
        {
            // Sections are parsed in order: profiles, releases, scanners, separates, then
            // settings. The first exception ends the method. Sections parsed before the failure
            // stay in their dictionaries and later ones stay empty. The settings dictionary is
            // filled only by the very last step.
            try
            {
                // vytvor ve workingu xml dokumnet s configem
                xDoc = new XmlDocument();
                // XmlDocument.Load throws for a missing file or malformed XML before any
                // dictionary is replaced. The collections from a previous call therefore survive
                // such a failure, or stay null if none was ever built.
                xDoc.Load(AdminConfigFilePath);

                // seznamy konfiguračních objektů
                iProfilesCollection = new Dictionary<string, upProfile>();
                // All five dictionaries are recreated together, right after the load succeeds, so
                // they never mix entries from two different loads.
                iReleasesCollection = new Dictionary<string, upRelease>();
                iScannersCollection = new Dictionary<string, upScanner>();
                iSeparatesCollection = new Dictionary<string, upSeparate>();
                iSettingsCollection = new Dictionary<string, upSetting>();

                // nacist setup data z instalačního souboru
                SortedList<string, string> initValues = new SortedList<string, string>();
                // InstallSettings.ini is optional; without it every fallback below takes the
                // literal on its own line.
                if (File.Exists(InstallSettings))
                {
                    // Each line is taken whole, with no section or comment syntax. A line such as
                    // "[setup]" has no '=' and is skipped, while "#x=1" would be stored under the
                    // key "#x".
                    foreach (string line in File.ReadAllLines(InstallSettings))
                    {
                        // Splitting into at most two parts keeps any further '=' in the value:
                        // "SoapUrl=a=b" yields the key "SoapUrl" and the value "a=b". Neither part
                        // is trimmed, so "soapurl = x" stores the key "soapurl " with a trailing
                        // space, and none of the lookups below match it.
                        string[] keyValue = line.Split(new char[] { '=' }, 2);
                        // Keys are lowercased, so "SoapUrl" and "soapurl" both reach the lookups
                        // below. SortedList.Add throws on a repeated key, which ends this whole
                        // method through the catch.
                        if (keyValue.Length > 1) initValues.Add(keyValue[0].ToLower(), keyValue[1]);
                    }
                }

                // načti node "profiles"
                foreach (XmlNode prfNode in ((XmlElement)xDoc.SelectSingleNode(string.Format("{0}/{1}", CONFIGNODE, "profiles"))).ChildNodes)
                {
                    // Every child of the profiles section is read as a profile. An XML comment
                    // child has null Attributes and throws on the next line. A missing profiles
                    // section makes the cast above yield null, and ChildNodes then throws.
                    upProfile profile = new upProfile();
                    // The name, key and isActive attributes are required. Members without the
                    // Value suffix, such as iShortKey, are used as child element names here and in
                    // UpgradeConfigFile, while the Value members carry the text.
                    profile.iNameValue = prfNode.Attributes["name"].Value;
                    profile.iKeyValue = prfNode.Attributes["key"].Value;
                    profile.iActiveValue = prfNode.Attributes["isActive"].Value;
                    // Only the short-key element is optional for a profile, falling back to an
                    // empty string. The four elements read after it are required; a profile
                    // lacking any of them throws and ends the load.
                    profile.iShortKeyValue = prfNode.SelectSingleNode(profile.iShortKey) != null ? prfNode.SelectSingleNode(profile.iShortKey).InnerText : "";
                    profile.iTempPathValue = prfNode.SelectSingleNode(profile.iTempPath).InnerText;
                    profile.iReleaseKeyValue = prfNode.SelectSingleNode(profile.iReleaseKey).InnerText;
                    profile.iScanerKeyValue = prfNode.SelectSingleNode(profile.iScanerKey).InnerText;
                    profile.iSeparateKeyValue = prfNode.SelectSingleNode(profile.iSeparateKey).InnerText;

                    // Dictionary.Add throws on a second profile with the same key, so a duplicate
                    // ends the load rather than overwriting the first entry.
                    iProfilesCollection.Add(prfNode.Attributes["key"].Value, profile);
                }

                // načti node "releases"
                foreach (XmlNode relNode in ((XmlElement)xDoc.SelectSingleNode(string.Format("{0}/{1}", CONFIGNODE, "releases"))).ChildNodes)
                {
                    // Releases follow the same pattern. The name and key attributes and the
                    // class-name element are required. Every other element falls back to the
                    // literal on its own line, "0" for the flag elements.
                    upRelease release = new upRelease();
                    release.iNameValue = relNode.Attributes["name"].Value;
                    release.iKeyValue = relNode.Attributes["key"].Value;
                    release.iClassNameValue = relNode.SelectSingleNode(release.iClassName).InnerText;
                    release.iSetBatchSaveValue = relNode.SelectSingleNode(release.iSetBatchSave) != null ? relNode.SelectSingleNode(release.iSetBatchSave).InnerText : "0";
                    release.iSetPisemnostECValue = relNode.SelectSingleNode(release.iSetPisemnostEC) != null ? relNode.SelectSingleNode(release.iSetPisemnostEC).InnerText : "0";
                    release.iDocSaveWithReportValue = relNode.SelectSingleNode(release.iDocSaveWithReport) != null ? relNode.SelectSingleNode(release.iDocSaveWithReport).InnerText : "0";
                    release.iSetDokumentOriginalValue = relNode.SelectSingleNode(release.iSetDokumentOriginal) != null ? relNode.SelectSingleNode(release.iSetDokumentOriginal).InnerText : "0";
                    // iDocType falls back to "PDF (Portable Document Format)" and iCompresse to
                    // "JPEG", the same literals CreateDefaultConfigObject gives all three of its
                    // releases.
                    release.iDocTypeValue = relNode.SelectSingleNode(release.iDocType) != null ? relNode.SelectSingleNode(release.iDocType).InnerText : "PDF (Portable Document Format)";
                    release.iCompresseValue = relNode.SelectSingleNode(release.iCompresse) != null ? relNode.SelectSingleNode(release.iCompresse).InnerText : "JPEG";
                    release.iDeleteAfterSaveValue = relNode.SelectSingleNode(release.iDeleteAfterSave) != null ? relNode.SelectSingleNode(release.iDeleteAfterSave).InnerText : "0";
                    // The iRozcestnik element is read only when present, and text already in it is
                    // kept. When it is present but empty, the value comes from
                    // InstallSettings.ini, with the key chosen by class name; a missing key gives
                    // "". When the element is absent, iRozcestnikValue is left unassigned here.
                    if (relNode.SelectSingleNode(release.iRozcestnik) != null)
                    {
                        if (relNode.SelectSingleNode(release.iRozcestnik).InnerText.Equals(""))
                        {
                            // TReleaseInteractiveApplicationSOAP reads soapurl and every other
                            // class reads uploadurl. For example, an empty element in a release of
                            // that SOAP class, with the ini line "soapurl=x", gives "x". The same
                            // empty element under TReleaseInteractiveSaveToDisk reads uploadurl
                            // instead and gives "" when that key is missing.
                            switch (release.iClassNameValue)
                            {
                                case "TReleaseInteractiveApplicationSOAP":
                                    release.iRozcestnikValue = initValues.ContainsKey("soapurl") ? initValues["soapurl"] : "";
                                    break;
                                default:
                                    release.iRozcestnikValue = initValues.ContainsKey("uploadurl") ? initValues["uploadurl"] : "";
                                    break;
                            }
                        }
                        else
                        {
                            release.iRozcestnikValue = relNode.SelectSingleNode(release.iRozcestnik).InnerText;
                        }
                    }

                    // iAplikace and iVelikost are copied only when their elements exist; otherwise
                    // the values stay unassigned. UpgradeConfigFile writes these elements only for
                    // a non-null value.
                    if (relNode.SelectSingleNode(release.iAplikace) != null)
                        release.iAplikaceValue = relNode.SelectSingleNode(release.iAplikace).InnerText;
                    if (relNode.SelectSingleNode(release.iVelikost) != null)
                        release.iVelikostValue = relNode.SelectSingleNode(release.iVelikost).InnerText;

                    // As with profiles, a repeated release key throws and ends the load.
                    iReleasesCollection.Add(relNode.Attributes["key"].Value, release);
                }

                // načti node "scanners"
                foreach (XmlNode scnNode in ((XmlElement)xDoc.SelectSingleNode(string.Format("{0}/{1}", CONFIGNODE, "scanners"))).ChildNodes)
                {
                    // A scanner needs only its name and key attributes; every element has a
                    // fallback, and the class name defaults to TScanImageImport. These fallbacks
                    // are separate from the in-code defaults in CreateDefaultConfigObject and
                    // differ in places. For example, iSensitive falls back to "1000000" here but
                    // is "50" there.
                    upScanner scanner = new upScanner();
                    scanner.iNameValue = scnNode.Attributes["name"].Value;
                    scanner.iKeyValue = scnNode.Attributes["key"].Value;
                    scanner.iClassNameValue = scnNode.SelectSingleNode(scanner.iClassName) != null ? scnNode.SelectSingleNode(scanner.iClassName).InnerText : "TScanImageImport";
                    scanner.iDeviceValue = scnNode.SelectSingleNode(scanner.iDevice) != null ? scnNode.SelectSingleNode(scanner.iDevice).InnerText : "";
                    scanner.iSourceValue = scnNode.SelectSingleNode(scanner.iSource) != null ? scnNode.SelectSingleNode(scanner.iSource).InnerText : "";
                    scanner.iPaperSizeValue = scnNode.SelectSingleNode(scanner.iPaperSize) != null ? scnNode.SelectSingleNode(scanner.iPaperSize).InnerText : "";
                    scanner.iResolutionValue = scnNode.SelectSingleNode(scanner.iResolution) != null ? scnNode.SelectSingleNode(scanner.iResolution).InnerText : "";
                    scanner.iColorValue = scnNode.SelectSingleNode(scanner.iColor) != null ? scnNode.SelectSingleNode(scanner.iColor).InnerText : "";
                    scanner.iProcessValue = scnNode.SelectSingleNode(scanner.iProcess) != null ? scnNode.SelectSingleNode(scanner.iProcess).InnerText : "";
                    scanner.iSideValue = scnNode.SelectSingleNode(scanner.iSide) != null ? scnNode.SelectSingleNode(scanner.iSide).InnerText : "";
                    scanner.iScanPropertyShowValue = scnNode.SelectSingleNode(scanner.iScanPropertyShow) != null ? scnNode.SelectSingleNode(scanner.iScanPropertyShow).InnerText : "0";

                    // iImport and iQuality fall back to "ALL" and "VYS", the literals
                    // CreateDefaultConfigObject gives its Import and WatchFolder scanners.
                    scanner.iImportValue = scnNode.SelectSingleNode(scanner.iImport) != null ? scnNode.SelectSingleNode(scanner.iImport).InnerText : "ALL";
                    scanner.iQualityValue = scnNode.SelectSingleNode(scanner.iQuality) != null ? scnNode.SelectSingleNode(scanner.iQuality).InnerText : "VYS";
                    scanner.iWatchFolderValue = scnNode.SelectSingleNode(scanner.iWatchFolder) != null ? scnNode.SelectSingleNode(scanner.iWatchFolder).InnerText : "";
                    scanner.iDeleteFileValue = scnNode.SelectSingleNode(scanner.iDeleteFile) != null ? scnNode.SelectSingleNode(scanner.iDeleteFile).InnerText : "0";
                    scanner.iImageFileTypeValue = scnNode.SelectSingleNode(scanner.iImageFileType) != null ? scnNode.SelectSingleNode(scanner.iImageFileType).InnerText : "JPEG";
                    // Scanner compression falls back to "None", while the release fallback above
                    // is "JPEG".
                    scanner.iCompresseValue = scnNode.SelectSingleNode(scanner.iCompresse) != null ? scnNode.SelectSingleNode(scanner.iCompresse).InnerText : "None";
                    // Blank-page detection falls back to "1". iRotate and every setting read after
                    // it fall back to "0".
                    scanner.iDetectBlankPageValue = scnNode.SelectSingleNode(scanner.iDetectBlankPage) != null ? scnNode.SelectSingleNode(scanner.iDetectBlankPage).InnerText : "1";
                    scanner.iSensitiveValue = scnNode.SelectSingleNode(scanner.iSensitive) != null ? scnNode.SelectSingleNode(scanner.iSensitive).InnerText : "1000000";
                    scanner.iRotateValue = scnNode.SelectSingleNode(scanner.iRotate) != null ? scnNode.SelectSingleNode(scanner.iRotate).InnerText : "0";
                    scanner.iAutoBrightnessEnableValue = scnNode.SelectSingleNode(scanner.iAutoBrightnessEnable) != null ? scnNode.SelectSingleNode(scanner.iAutoBrightnessEnable).InnerText : "0";
                    scanner.iAutoContrastEnableValue = scnNode.SelectSingleNode(scanner.iAutoContrastEnable) != null ? scnNode.SelectSingleNode(scanner.iAutoContrastEnable).InnerText : "0";
                    scanner.iAutoOrientationEnableValue = scnNode.SelectSingleNode(scanner.iAutoOrientationEnable) != null ? scnNode.SelectSingleNode(scanner.iAutoOrientationEnable).InnerText : "0";
                    scanner.iGrayscaleDeskewValue = scnNode.SelectSingleNode(scanner.iGrayscaleDeskew) != null ? scnNode.SelectSingleNode(scanner.iGrayscaleDeskew).InnerText : "0";
                    scanner.iFillHolesEnableValue = scnNode.SelectSingleNode(scanner.iFillHolesEnable) != null ? scnNode.SelectSingleNode(scanner.iFillHolesEnable).InnerText : "0";
                    scanner.iIgnoreHolesEnableValue = scnNode.SelectSingleNode(scanner.iIgnoreHolesEnable) != null ? scnNode.SelectSingleNode(scanner.iIgnoreHolesEnable).InnerText : "0";
                    scanner.iDeskewEdgesEnableValue = scnNode.SelectSingleNode(scanner.iDeskewEdgesEnable) != null ? scnNode.SelectSingleNode(scanner.iDeskewEdgesEnable).InnerText : "0";
                    scanner.iDeskewContentEnableValue = scnNode.SelectSingleNode(scanner.iDeskewContentEnable) != null ? scnNode.SelectSingleNode(scanner.iDeskewContentEnable).InnerText : "0";
                    scanner.iEdgeFillEnableValue = scnNode.SelectSingleNode(scanner.iEdgeFillEnable) != null ? scnNode.SelectSingleNode(scanner.iEdgeFillEnable).InnerText : "0";
                    scanner.iCropEnableValue = scnNode.SelectSingleNode(scanner.iCropEnable) != null ? scnNode.SelectSingleNode(scanner.iCropEnable).InnerText : "0";
                    scanner.iBlackBorderValue = scnNode.SelectSingleNode(scanner.iBlackBorder) != null ? scnNode.SelectSingleNode(scanner.iBlackBorder).InnerText : "0";

                    // Added under its key attribute; a duplicate key throws and ends the load.
                    iScannersCollection.Add(scnNode.Attributes["key"].Value, scanner);
                }

                // načti node "separates"
                foreach (XmlNode sptNode in ((XmlElement)xDoc.SelectSingleNode(string.Format("{0}/{1}", CONFIGNODE, "separates"))).ChildNodes)
                {
                    // With no elements, a separator gets the TSeparatePerPage class, all four
                    // quarters joined by '|' as its area, horizontal search, and both search flags
                    // "0". Only the name and key attributes are required.
                    upSeparate separate = new upSeparate();
                    separate.iNameValue = sptNode.Attributes["name"].Value;
                    separate.iKeyValue = sptNode.Attributes["key"].Value;
                    separate.iClassNameValue = sptNode.SelectSingleNode(separate.iClassName) != null ? sptNode.SelectSingleNode(separate.iClassName).InnerText : "TSeparatePerPage";
                    separate.iAreaValue = sptNode.SelectSingleNode(separate.iArea) != null ? sptNode.SelectSingleNode(separate.iArea).InnerText : "TopLeftQuarter|TopRightQuarter|BottomLeftQuarter|BottomRightQuarter";
                    separate.iOrientationValue = sptNode.SelectSingleNode(separate.iOrientation) != null ? sptNode.SelectSingleNode(separate.iOrientation).InnerText : "SearchHorizontal";
                    separate.iSearchMirroredValue = sptNode.SelectSingleNode(separate.iSearchMirrored) != null ? sptNode.SelectSingleNode(separate.iSearchMirrored).InnerText : "0";
                    separate.iSearchNegativeValue = sptNode.SelectSingleNode(separate.iSearchNegative) != null ? sptNode.SelectSingleNode(separate.iSearchNegative).InnerText : "0";

                    iSeparatesCollection.Add(sptNode.Attributes["key"].Value, separate);
                }

                // node "setting"
                upSetting Setting = new upSetting();
                // A local named Setting is declared above, so the static field of that name is not
                // assigned here. A missing settings section makes the first SelectSingleNode below
                // throw, ending the load with the settings dictionary still empty.
                XmlElement stgNode = (XmlElement)xDoc.SelectSingleNode(string.Format("{0}/{1}", CONFIGNODE, "settings"));
                // Each setting follows three cases. An element with text keeps its text. An
                // element present but empty takes the InstallSettings.ini value for the lowercased
                // key, or else the fallback on its line. An absent element leaves the value
                // unassigned. For example, an empty iAuthentication element with the ini line
                // "Authentication=1" gives "1", and without that line it gives "0".
                if (stgNode.SelectSingleNode(Setting.iAuthentication) != null)
                {
                    Setting.iAuthenticationValue = !stgNode.SelectSingleNode(Setting.iAuthentication).InnerText.Equals("") ? stgNode.SelectSingleNode(Setting.iAuthentication).InnerText : 
                        (initValues.ContainsKey("authentication") ? initValues["authentication"] : "0");
                }
                if (stgNode.SelectSingleNode(Setting.iSoapUrl) != null)
                {
                    Setting.iSoapUrlValue = !stgNode.SelectSingleNode(Setting.iSoapUrl).InnerText.Equals("") ? stgNode.SelectSingleNode(Setting.iSoapUrl).InnerText : 
                        (initValues.ContainsKey("soapurl") ? initValues["soapurl"] : "http://");
                }
                if (stgNode.SelectSingleNode(Setting.iBarCodeMask) != null)
                {
                    Setting.iBarCodeMaskValue = !stgNode.SelectSingleNode(Setting.iBarCodeMask).InnerText.Equals("") ? stgNode.SelectSingleNode(Setting.iBarCodeMask).InnerText : 
                        (initValues.ContainsKey("barcodemask") ? initValues["barcodemask"] : "");
                }
                if (stgNode.SelectSingleNode(Setting.iAuthenticationNT) != null)
                {
                    Setting.iAuthenticationNTValue = !stgNode.SelectSingleNode(Setting.iAuthenticationNT).InnerText.Equals("") ? stgNode.SelectSingleNode(Setting.iAuthenticationNT).InnerText : 
                        (initValues.ContainsKey("authenticationnt") ? initValues["authenticationnt"] : "0");
                }
                // User name and password take the same route, so an empty element in config.xml
                // picks up the ini's username and userpassword keys, or "" without them.
                if (stgNode.SelectSingleNode(Setting.iUserName) != null)
                {
                    Setting.iUserNameValue = !stgNode.SelectSingleNode(Setting.iUserName).InnerText.Equals("") ? stgNode.SelectSingleNode(Setting.iUserName).InnerText :
                        (initValues.ContainsKey("username") ? initValues["username"] : "");
                }
                if (stgNode.SelectSingleNode(Setting.iUserPassword) != null)
                {
                    Setting.iUserPasswordValue = !stgNode.SelectSingleNode(Setting.iUserPassword).InnerText.Equals("") ? stgNode.SelectSingleNode(Setting.iUserPassword).InnerText : 
                        (initValues.ContainsKey("userpassword") ? initValues["userpassword"] : "");
                }
                if (stgNode.SelectSingleNode(Setting.iUserRemember) != null)
                {
                    Setting.iUserRememberValue = !stgNode.SelectSingleNode(Setting.iUserRemember).InnerText.Equals("") ? stgNode.SelectSingleNode(Setting.iUserRemember).InnerText :
                        (initValues.ContainsKey("userremember") ? initValues["userremember"] : "0");
                }
                // The hot-key list holds the file's buttons; the default list is built only when
                // the file has no node of that name. It has no clear or scan buttons, unlike the
                // in-code defaults.
                Setting.iScanHotKeyListValue = new List<upSetting.ScanHotKey>();
                // Buttons are read from iScanHotKeyList + "/button" under the settings node.
                // XmlElement.GetAttribute returns "" for a missing attribute, so a button without
                // a hotkey attribute is kept with an empty hotkey.
                foreach (XmlElement btn in stgNode.SelectNodes(Setting.iScanHotKeyList + "/button"))
                    Setting.iScanHotKeyListValue.Add(new upSetting.ScanHotKey(btn.GetAttribute("name"), btn.GetAttribute("displayname"), btn.GetAttribute("title"), btn.GetAttribute("hotkey")));
                // A list element that exists but holds no button elements yields an empty list,
                // and the file's buttons are never merged with the defaults.
                if (stgNode.SelectSingleNode(Setting.iScanHotKeyList) == null)
                {
                    // přidat defaultní sadu kláves
                    Setting.iScanHotKeyListValue.Add(new upSetting.ScanHotKey("btnNewDocument", "Nový", "Nový dokument", "Ctrl+N"));
                    Setting.iScanHotKeyListValue.Add(new upSetting.ScanHotKey("btnImport", "Importovat", "Import obrazů", "F3"));
                    Setting.iScanHotKeyListValue.Add(new upSetting.ScanHotKey("btnStop", "Zastavit", "Zastavit skenování", "F3"));
                    Setting.iScanHotKeyListValue.Add(new upSetting.ScanHotKey("btnSave", "Uložit", "Uložit", "F4"));
                    Setting.iScanHotKeyListValue.Add(new upSetting.ScanHotKey("btnSaveWithReport", "Uložit s protokolem", "Uložit s protokolem o převodu", "F5"));
                }
                // When the element is missing or empty, iHotKeyInButtonNameValue becomes "0".
                if (stgNode.SelectSingleNode(Setting.iHotKeyInButtonName) != null)
                {
                    Setting.iHotKeyInButtonNameValue = !stgNode.SelectSingleNode(Setting.iHotKeyInButtonName).InnerText.Equals("") ? stgNode.SelectSingleNode(Setting.iHotKeyInButtonName).InnerText : "0";
                }
                else 
                {
                    Setting.iHotKeyInButtonNameValue = "0";
                }
                // iHotKeyInButtonTitleValue has two fallbacks: an empty element gives "0", while
                // an absent one gives "1". Only the absent case matches the in-code default of
                // "1".
                if (stgNode.SelectSingleNode(Setting.iHotKeyInButtonTitle) != null)
                {
                    Setting.iHotKeyInButtonTitleValue = !stgNode.SelectSingleNode(Setting.iHotKeyInButtonTitle).InnerText.Equals("") ? stgNode.SelectSingleNode(Setting.iHotKeyInButtonTitle).InnerText : "0";
                }
                else 
                {
                    Setting.iHotKeyInButtonTitleValue = "1";
                }

                // Added last, so this single entry exists only when every earlier section parsed.
                // UpgradeConfigFile's settings pass has nothing to work with without it.
                iSettingsCollection.Add("Setting", Setting);

            }
            catch (Exception msgEx)
            {
                // Logged under the name "CreateObjectAdministratorConfig", which is what to search
                // the log for. Nothing is rethrown, so PrepareToUpgradeConfigFile goes on to
                // UpgradeConfigFile with whatever the collections hold.
                Utils.LogWrite(msgEx.Message, _MyClass + "CreateObjectAdministratorConfig");
            }
        }

        /// <summary>
        /// Vytvoří v paměti instance defaultních konfiguračních objektů
        /// </summary>
        public static void CreateDefaultConfigObject()
        {
            // Builds the same five dictionaries as CreateAdministratorConfigObject, but from
            // literals, reading only InstallSettings.ini and no XML file. The ini is parsed before
            // any dictionary is recreated, so a failure there leaves all five as they were. They
            // stay null if neither Create method has run before.
            try
            {
                // nacist setup data z instalačního souboru
                SortedList<string, string> initValues = new SortedList<string, string>();
                // The ini is optional here too; a missing key falls back to the literal on the
                // line that reads it.
                if (File.Exists(InstallSettings))
                {
                    foreach (string line in File.ReadAllLines(InstallSettings))
                    {
                        string[] keyValue = line.Split(new char[] { '=' }, 2);
                        // The same parsing rules apply here: lowercased keys, the value is all after
                        // the first '=', and a repeated key aborting the build.
                        if (keyValue.Length > 1) initValues.Add(keyValue[0].ToLower(), keyValue[1]);
                    }
                }

                // node "profiles" -------------------------------------
                iProfilesCollection = new Dictionary<string, upProfile>();

                // Five default profiles, with short keys F8 to F12 in order, all using
                // BarcodeRecognize as separator and C:\ as temporary path. Each names a release, a
                // scanner and a separator by key, and every one of those keys is added further
                // down, so the references resolve within this set.
                Profile = new upProfile();
                Profile.iNameValue = "Disk";
                Profile.iKeyValue = "Default";
                Profile.iActiveValue = "false";
                Profile.iShortKeyValue = "F8";
                Profile.iTempPathValue = "C:\\";
                Profile.iReleaseKeyValue = "ToDisk";
                Profile.iScanerKeyValue = "TwainBlackWhite";
                Profile.iSeparateKeyValue = "BarcodeRecognize";

                iProfilesCollection.Add("Default", Profile);

                Profile = new upProfile();
                Profile.iNameValue = "Athena SOAP";
                Profile.iKeyValue = "AthenaSOAP";
                // Only this second profile has iActiveValue "true"; the other four are "false".
                Profile.iActiveValue = "true";
                Profile.iShortKeyValue = "F9";
                Profile.iTempPathValue = "C:\\";
                Profile.iReleaseKeyValue = "ToApplicationSOAP";
                Profile.iScanerKeyValue = "VRS";
                Profile.iSeparateKeyValue = "BarcodeRecognize";

                iProfilesCollection.Add("AthenaSOAP", Profile);

                Profile = new upProfile();
                Profile.iNameValue = "Athena Upload";
                Profile.iKeyValue = "AthenaUpload";
                Profile.iActiveValue = "false";
                Profile.iShortKeyValue = "F10";
                Profile.iTempPathValue = "C:\\";
                Profile.iReleaseKeyValue = "ToApplicationUpload";
                Profile.iScanerKeyValue = "VRS";
                Profile.iSeparateKeyValue = "BarcodeRecognize";

                iProfilesCollection.Add("AthenaUpload", Profile);

                Profile = new upProfile();
                Profile.iNameValue = "Import";
                Profile.iKeyValue = "Import";
                Profile.iActiveValue = "false";
                Profile.iShortKeyValue = "F11";
                Profile.iTempPathValue = "C:\\";
                Profile.iReleaseKeyValue = "ToDisk";
                Profile.iScanerKeyValue = "Import";
                Profile.iSeparateKeyValue = "BarcodeRecognize";

                iProfilesCollection.Add("Import", Profile);

                Profile = new upProfile();
                Profile.iNameValue = "Watch Folder";
                Profile.iKeyValue = "WatchFolder";
                Profile.iActiveValue = "false";
                Profile.iShortKeyValue = "F12";
                Profile.iTempPathValue = "C:\\";
                Profile.iReleaseKeyValue = "ToApplicationSOAP";
                Profile.iScanerKeyValue = "WatchFolder";
                Profile.iSeparateKeyValue = "BarcodeRecognize";

                iProfilesCollection.Add("WatchFolder", Profile);

                // node "releases" -----------------------------
                iReleasesCollection = new Dictionary<string, upRelease>();

                // Three default releases. The disk release does not assign iRozcestnikValue,
                // iAplikaceValue or iVelikostValue, while the two application releases set all
                // three. None of the three releases assigns iSetBatchSaveValue.
                Release = new upRelease();
                Release.iNameValue = "Interaktivně na disk";
                Release.iKeyValue = "ToDisk";
                Release.iClassNameValue = "TReleaseInteractiveSaveToDisk";
                Release.iSetPisemnostECValue = "0";
                Release.iDocSaveWithReportValue = "0";
                Release.iSetDokumentOriginalValue = "0";
                Release.iDocTypeValue = "PDF (Portable Document Format)";
                Release.iCompresseValue = "JPEG";
                Release.iDeleteAfterSaveValue = "0";

                iReleasesCollection.Add("ToDisk", Release);

                Release = new upRelease();
                Release.iNameValue = "Interaktivně do aplikace přes SOAP";
                Release.iKeyValue = "ToApplicationSOAP";
                Release.iClassNameValue = "TReleaseInteractiveApplicationSOAP";
                Release.iSetPisemnostECValue = "0";
                Release.iDocSaveWithReportValue = "0";
                Release.iSetDokumentOriginalValue = "0";
                Release.iDocTypeValue = "PDF (Portable Document Format)";
                Release.iCompresseValue = "JPEG";
                Release.iDeleteAfterSaveValue = "0";
                Release.iRozcestnikValue = initValues.ContainsKey("soapurl") ? initValues["soapurl"] : "http://";
                Release.iAplikaceValue = "Athena";
                Release.iVelikostValue = "10485760";

                iReleasesCollection.Add("ToApplicationSOAP", Release);

                Release = new upRelease();
                Release.iNameValue = "Interaktivně do aplikace přes Upload";
                Release.iKeyValue = "ToApplicationUpload";
                Release.iClassNameValue = "TReleaseInteractiveApplicationUpload";
                Release.iSetPisemnostECValue = "0";
                Release.iDocSaveWithReportValue = "0";
                Release.iSetDokumentOriginalValue = "0";
                Release.iDocTypeValue = "PDF (Portable Document Format)";
                Release.iCompresseValue = "JPEG";
                Release.iDeleteAfterSaveValue = "0";
                Release.iRozcestnikValue = initValues.ContainsKey("uploadurl") ? initValues["uploadurl"] : "http://";
                Release.iAplikaceValue = "Athena";
                Release.iVelikostValue = "10485760"; 

                iReleasesCollection.Add("ToApplicationUpload", Release);

                // node "scanners" ---------------------------
                iScannersCollection = new Dictionary<string, upScanner>();

                // Four default scanners. They share empty device, source, paper size, resolution,
                // colour, process and side values, iDetectBlankPageValue "1" and iSensitiveValue
                // "50". They differ in class name, compression, iImport/iQuality and the delete
                // flag; only this first one uses "JPEG" compression.
                Scanner = new upScanner();
                Scanner.iNameValue = "VRS (Image Controls)";
                Scanner.iKeyValue = "VRS";
                Scanner.iClassNameValue = "TScanImageControls";
                Scanner.iDeviceValue = "";
                Scanner.iSourceValue = "";
                Scanner.iPaperSizeValue = "";
                Scanner.iResolutionValue = "";
                Scanner.iColorValue = "";
                Scanner.iProcessValue = "";
                Scanner.iSideValue = "";
                Scanner.iScanPropertyShowValue = "0";
                Scanner.iImportValue = "";
                Scanner.iQualityValue = "";
                Scanner.iWatchFolderValue = "";
                Scanner.iDeleteFileValue = "0";
                Scanner.iImageFileTypeValue = "JPEG";
                Scanner.iCompresseValue = "JPEG";
                Scanner.iDetectBlankPageValue = "1";
                Scanner.iSensitiveValue = "50";
                Scanner.iRotateValue = "0";
                Scanner.iAutoBrightnessEnableValue = "0";
                Scanner.iAutoContrastEnableValue = "0";
                Scanner.iAutoOrientationEnableValue = "0";
                Scanner.iGrayscaleDeskewValue = "0";
                Scanner.iFillHolesEnableValue = " 0";
                Scanner.iIgnoreHolesEnableValue = "0";
                Scanner.iDeskewEdgesEnableValue = "0";
                Scanner.iDeskewContentEnableValue = "0";
                Scanner.iEdgeFillEnableValue = "0";
                Scanner.iCropEnableValue = "0";
                Scanner.iBlackBorderValue = "0";

                iScannersCollection.Add("VRS", Scanner);

                // Key TwainBlackWhite is the scanner the profile with key Default names; its class
                // is TScanTwain.
                Scanner = new upScanner();
                Scanner.iNameValue = "TWAIN scanner";
                Scanner.iKeyValue = "TwainBlackWhite";
                Scanner.iClassNameValue = "TScanTwain";
                Scanner.iDeviceValue = "";
                Scanner.iPaperSizeValue = "";
                Scanner.iSourceValue = "";
                Scanner.iResolutionValue = "";
                Scanner.iColorValue = "";
                Scanner.iProcessValue = "";
                Scanner.iSideValue = "";
                Scanner.iScanPropertyShowValue = "0";
                Scanner.iImportValue = "";
                Scanner.iQualityValue = "";
                Scanner.iWatchFolderValue = "";
                Scanner.iDeleteFileValue = "0";
                Scanner.iImageFileTypeValue = "JPEG";
                Scanner.iCompresseValue = "None";
                Scanner.iDetectBlankPageValue = "1";
                Scanner.iSensitiveValue = "50";
                Scanner.iRotateValue = "0";
                Scanner.iAutoBrightnessEnableValue = "0";
                Scanner.iAutoContrastEnableValue = "0";
                Scanner.iAutoOrientationEnableValue = "0";
                Scanner.iGrayscaleDeskewValue = "0";
                Scanner.iFillHolesEnableValue = " 0";
                Scanner.iIgnoreHolesEnableValue = "0";
                Scanner.iDeskewEdgesEnableValue = "0";
                Scanner.iDeskewContentEnableValue = "0";
                Scanner.iEdgeFillEnableValue = "0";
                Scanner.iCropEnableValue = "0";
                Scanner.iBlackBorderValue = "0";

                iScannersCollection.Add("TwainBlackWhite", Scanner);

                Scanner = new upScanner();
                Scanner.iNameValue = "Import";
                Scanner.iKeyValue = "Import";
                Scanner.iClassNameValue = "TScanImageImport";
                Scanner.iDeviceValue = "";
                Scanner.iSourceValue = "";
                Scanner.iPaperSizeValue = "";
                Scanner.iResolutionValue = "";
                Scanner.iColorValue = "";
                Scanner.iProcessValue = "";
                Scanner.iSideValue = "";
                Scanner.iScanPropertyShowValue = "0";
                Scanner.iImportValue = "ALL";
                Scanner.iQualityValue = "VYS";
                Scanner.iWatchFolderValue = "";
                Scanner.iDeleteFileValue = "0";
                Scanner.iImageFileTypeValue = "JPEG";
                Scanner.iCompresseValue = "None";
                Scanner.iDetectBlankPageValue = "1";
                Scanner.iSensitiveValue = "50";
                Scanner.iRotateValue = "0";
                Scanner.iAutoBrightnessEnableValue = "0";
                Scanner.iAutoContrastEnableValue = "0";
                Scanner.iAutoOrientationEnableValue = "0";
                Scanner.iGrayscaleDeskewValue = "0";
                Scanner.iFillHolesEnableValue = " 0";
                Scanner.iIgnoreHolesEnableValue = "0";
                Scanner.iDeskewEdgesEnableValue = "0";
                Scanner.iDeskewContentEnableValue = "0";
                Scanner.iEdgeFillEnableValue = "0";
                Scanner.iCropEnableValue = "0";
                Scanner.iBlackBorderValue = "0";

                iScannersCollection.Add("Import", Scanner);

                // The WatchFolder scanner is the only default with iDeleteFileValue "1". Its
                // iWatchFolderValue is left empty here.
                Scanner = new upScanner();
                Scanner.iNameValue = "Watch Folder";
                Scanner.iKeyValue = "WatchFolder";
                Scanner.iClassNameValue = "TScanImageWatchFolder";
                Scanner.iDeviceValue = "";
                Scanner.iPaperSizeValue = "";
                Scanner.iSourceValue = "";
                Scanner.iResolutionValue = "";
                Scanner.iColorValue = "";
                Scanner.iProcessValue = "";
                Scanner.iSideValue = "";
                Scanner.iScanPropertyShowValue = "0";
                Scanner.iImportValue = "ALL";
                Scanner.iQualityValue = "VYS";
                Scanner.iWatchFolderValue = "";
                Scanner.iDeleteFileValue = "1";
                Scanner.iImageFileTypeValue = "JPEG";
                Scanner.iCompresseValue = "None";
                Scanner.iDetectBlankPageValue = "1";
                Scanner.iSensitiveValue = "50";
                Scanner.iRotateValue = "0";
                Scanner.iAutoBrightnessEnableValue = "0";
                Scanner.iAutoContrastEnableValue = "0";
                Scanner.iAutoOrientationEnableValue = "0";
                Scanner.iGrayscaleDeskewValue = "0";
                Scanner.iFillHolesEnableValue = " 0";
                Scanner.iIgnoreHolesEnableValue = "0";
                Scanner.iDeskewEdgesEnableValue = "0";
                Scanner.iDeskewContentEnableValue = "0";
                Scanner.iEdgeFillEnableValue = "0";
                Scanner.iCropEnableValue = "0";
                Scanner.iBlackBorderValue = "0";

                iScannersCollection.Add("WatchFolder", Scanner);

                // node "separates" ---------------------------
                iSeparatesCollection = new Dictionary<string, upSeparate>();

                // Three default separators. The two barcode ones share area, orientation and
                // search flags, while PerPage sets all four of those to empty strings.
                Separate = new upSeparate();
                Separate.iNameValue = "Oddělovat čárový kód";
                Separate.iKeyValue = "BarcodeSeparator";
                Separate.iClassNameValue = "TSeparateBarcodeSeparator";
                Separate.iAreaValue = "TopLeftQuarter|TopRightQuarter|BottomLeftQuarter|BottomRightQuarter";
                Separate.iOrientationValue = "SearchHorizontal";
                Separate.iSearchMirroredValue = "0";
                Separate.iSearchNegativeValue = "0";

                iSeparatesCollection.Add("BarcodeSeparator", Separate);
                
                Separate = new upSeparate();
                Separate.iNameValue = "Rozpoznávat čárový kód";
                Separate.iKeyValue = "BarcodeRecognize";
                Separate.iClassNameValue = "TSeparateBarcodeRecognize";
                Separate.iAreaValue = "TopLeftQuarter|TopRightQuarter|BottomLeftQuarter|BottomRightQuarter";
                Separate.iOrientationValue = "SearchHorizontal";
                Separate.iSearchMirroredValue = "0";
                Separate.iSearchNegativeValue = "0";

                iSeparatesCollection.Add("BarcodeRecognize", Separate);
                
                Separate = new upSeparate();
                Separate.iNameValue = "Žádný oddělovač";
                Separate.iKeyValue = "PerPage";
                Separate.iClassNameValue = "TSeparatePerPage";
                Separate.iAreaValue = "";
                Separate.iOrientationValue = "";
                Separate.iSearchMirroredValue = "";
                Separate.iSearchNegativeValue = "";

                iSeparatesCollection.Add("PerPage", Separate);

                // node "settings" -----------------------------
                iSettingsCollection = new Dictionary<string, upSetting>();

                // Every setting comes from the lowercased ini key when present, otherwise from the
                // literal on its line. iBarCodeMaskValue falls back to "B_#########" here but to
                // "" in CreateAdministratorConfigObject.
                Setting = new upSetting();
                Setting.iAuthenticationValue = initValues.ContainsKey("authentication") ? initValues["authentication"] : "0";
                Setting.iSoapUrlValue = initValues.ContainsKey("soapurl") ? initValues["soapurl"] : "http://";
                Setting.iBarCodeMaskValue = initValues.ContainsKey("barcodemask") ? initValues["barcodemask"] : "B_#########";
                Setting.iAuthenticationNTValue = initValues.ContainsKey("authenticationnt") ? initValues["authenticationnt"] : "0";
                Setting.iUserNameValue = initValues.ContainsKey("username") ? initValues["username"] : "";
                Setting.iUserPasswordValue = initValues.ContainsKey("userpassword") ? initValues["userpassword"] : "";
                Setting.iUserRememberValue = initValues.ContainsKey("userremember") ? initValues["userremember"] : "0";
                // Seven buttons, kept in this order. UpgradeConfigFile writes them in the same
                // order into a new buttons element when the file has none.
                Setting.iScanHotKeyListValue = new List<upSetting.ScanHotKey>();
                // přidat defaultní sadu kláves
                Setting.iScanHotKeyListValue.Add(new upSetting.ScanHotKey("btnClearAll", "Vyčistit", "Vyčistit obsah", "F2"));
                Setting.iScanHotKeyListValue.Add(new upSetting.ScanHotKey("btnNewDocument", "Nový", "Nový dokument", "Ctrl+N"));
                Setting.iScanHotKeyListValue.Add(new upSetting.ScanHotKey("btnScan", "Skenovat", "Skenovat", "F3"));
                Setting.iScanHotKeyListValue.Add(new upSetting.ScanHotKey("btnImport", "Importovat", "Import obrazů", "F3"));
                Setting.iScanHotKeyListValue.Add(new upSetting.ScanHotKey("btnStop", "Zastavit", "Zastavit skenování", "F3"));
                Setting.iScanHotKeyListValue.Add(new upSetting.ScanHotKey("btnSave", "Uložit", "Uložit", "F4"));
                Setting.iScanHotKeyListValue.Add(new upSetting.ScanHotKey("btnSaveWithReport", "Uložit s protokolem", "Uložit s protokolem o převodu", "F5"));
                // These two values, "0" and "1", match what CreateAdministratorConfigObject uses
                // when the elements are absent.
                Setting.iHotKeyInButtonNameValue = "0";
                Setting.iHotKeyInButtonTitleValue = "1";

                // A single entry under "Setting", the key both builders use.
                iSettingsCollection.Add("Setting", Setting);
                
            }
            catch (Exception msgEx)
            {
                // Logged under "CreateObjectDefaultConfig" and not rethrown; dictionaries rebuilt
                // before the failure keep their new contents.
                Utils.LogWrite(msgEx.Message, _MyClass + "CreateObjectDefaultConfig");
            }
        }

        /// <summary>
        /// Provede upgrade konfiguračního file podle configurechniho kolekce.
        /// Pokud config neobsahuje ještě všechny položky, doplní je podle defaulntího configu.
        /// </summary>
        /// <param name="xmlFilePath"></param>
        public static void UpgradeConfigFile(string xmlFilePath)
        {
            // The five dictionaries must already be filled by a Create method; if they are null,
            // the first section pass throws and the exception is logged. Beyond appending missing
            // elements and entries, the method fills empty iRozcestnik and settings elements,
            // rewrites one class name and removes a scaners section. The version is stamped and
            // saved before any section pass, so a failure midway leaves a file marked with
            // CONFIGVERSION but only partly extended.
            try
            {
                // vytvor ve workingu xml dokumnet s configem
                xDoc = new XmlDocument();
                // A missing or malformed file ends the method through the catch with the file
                // untouched; the finally block still runs.
                xDoc.Load(xmlFilePath);

                // seznamy konfiguračních objektů jsou naplněny z defaultního nebo načteného configu
                XmlNode newNode;
                // v hlavním nodu zjistit jestli atribut version existuje
                XmlElement mainNode = (XmlElement)xDoc.SelectSingleNode(string.Format("{0}", CONFIGNODE));
                XmlAttribute verAttr = (XmlAttribute)xDoc.SelectSingleNode(string.Format("{0}/@{1}", CONFIGNODE, "version"));

                // pokud se jedna o administratora, verze souboru odpovida aktualni verzi
                // a zaroven v config adresari neexistuje InstallSettings.ini, upgrade neni potreba
                if (Utils.IsUserAdministrator() && verAttr != null && verAttr.Value.Equals(CONFIGVERSION) &&  !File.Exists(InstallSettings))
                {
                    Utils.LogWrite("Konfigurační soubor je aktuální", _MyClass + "UpgradeConfigFile", Logging.LogSeverity.Info);
                    // This return still passes through the finally block, which finds no ini to
                    // delete because the skip condition required it to be absent.
                    return;
                }

                Utils.LogWrite("Upgrade konfiguračního souboru...", _MyClass + "UpgradeConfigFile", Logging.LogSeverity.Info);

                // nova verze odpovida config se setupu se nemusí upgradovat
                verAttr = xDoc.CreateAttribute("version");
                verAttr.Value = CONFIGVERSION;
                mainNode.Attributes.Append(verAttr);
                // Saved at once, before any section pass. Each pass below saves after every entry
                // it visits, so an exception keeps the edits made up to that point.
                xDoc.Save(xmlFilePath);

                // zpracuj profily z configu
                foreach (XmlNode prfNode in ((XmlElement)xDoc.SelectSingleNode(string.Format("{0}/{1}", CONFIGNODE, "profiles"))).ChildNodes)
                {
                    // Each profile element is extended from the in-memory profile with the same
                    // key. For a key the collection lacks, a fresh upProfile supplies the element
                    // names and whatever values it starts with. Existing elements are not changed;
                    // missing ones are appended at the end of the profile.
                    upProfile Profile = new upProfile();
                    // The key attribute is required; a child without it, or a comment node, throws
                    // and ends the upgrade here.
                    string prfKey = prfNode.Attributes["key"].Value;
                    if (iProfilesCollection.ContainsKey(prfKey))
                    {
                        Profile = iProfilesCollection[prfKey];
                    }

                    if (prfNode.SelectSingleNode(Profile.iShortKey) == null)
                    {
                        newNode = xDoc.CreateElement(Profile.iShortKey);
                        newNode.AppendChild(xDoc.CreateTextNode(Profile.iShortKeyValue));
                        prfNode.AppendChild(newNode);
                    }
                    if (prfNode.SelectSingleNode(Profile.iTempPath) == null) 
                    {
                        newNode = xDoc.CreateElement(Profile.iTempPath);
                        newNode.AppendChild(xDoc.CreateTextNode(Profile.iTempPathValue));
                        prfNode.AppendChild(newNode);
                    }

                    if (prfNode.SelectSingleNode(Profile.iReleaseKey) == null)
                    {
                        newNode = xDoc.CreateElement(Profile.iReleaseKey);
                        newNode.AppendChild(xDoc.CreateTextNode(Profile.iReleaseKeyValue));
                        prfNode.AppendChild(newNode);
                    }
                    if (prfNode.SelectSingleNode(Profile.iScanerKey) == null)
                    {
                        newNode = xDoc.CreateElement(Profile.iScanerKey);
                        newNode.AppendChild(xDoc.CreateTextNode(Profile.iScanerKeyValue));
                        prfNode.AppendChild(newNode);
                    }
                    if (prfNode.SelectSingleNode(Profile.iSeparateKey) == null)
                    {
                        newNode = xDoc.CreateElement(Profile.iSeparateKey);
                        newNode.AppendChild(xDoc.CreateTextNode(Profile.iSeparateKeyValue));
                        prfNode.AppendChild(newNode);
                    }
                    // kazde prvky nodu profilu delej ihned s nodem profilu
                    xDoc.Save(xmlFilePath);
                }

                // A second pass over the collection. Profiles found in the file by key get the
                // same missing-element check, and a collection profile with no matching element is
                // not added. The XPath puts the key between single quotes, so a key containing an
                // apostrophe makes the expression invalid and throws.
                foreach (upProfile prf in iProfilesCollection.Values)
                {
                    // Example: a profile with iKeyValue "Import" builds
                    // configdata/<PROFILES>/<PROFILE>[@key='Import'], where the section and
                    // element names come from the profile object itself.
                    XmlElement profileNode = (XmlElement)xDoc.SelectSingleNode(string.Format("{0}/{1}/{2}[@{3}='{4}']", CONFIGNODE, prf.PROFILES, prf.PROFILE, "key", prf.iKeyValue));
                    if (profileNode != null)
                    {
                        if (profileNode.SelectSingleNode(prf.iShortKey) == null)
                        {
                            newNode = xDoc.CreateElement(prf.iShortKey);
                            newNode.AppendChild(xDoc.CreateTextNode(prf.iShortKeyValue));
                            profileNode.AppendChild(newNode);
                        }
                        if (profileNode.SelectSingleNode(prf.iTempPath) == null) 
                        {
                            newNode = xDoc.CreateElement(prf.iTempPath);
                            newNode.AppendChild(xDoc.CreateTextNode(prf.iTempPathValue));
                            profileNode.AppendChild(newNode);
                        }

                        if (profileNode.SelectSingleNode(prf.iReleaseKey) == null) 
                        {
                            newNode = xDoc.CreateElement(prf.iReleaseKey);
                            newNode.AppendChild(xDoc.CreateTextNode(prf.iReleaseKeyValue));
                            profileNode.AppendChild(newNode);
                        }
                        if (profileNode.SelectSingleNode(prf.iScanerKey) == null) 
                        {
                            newNode = xDoc.CreateElement(prf.iScanerKey);
                            newNode.AppendChild(xDoc.CreateTextNode(prf.iScanerKeyValue));
                            profileNode.AppendChild(newNode);
                        }
                        if (profileNode.SelectSingleNode(prf.iSeparateKey) == null) 
                        {
                            newNode = xDoc.CreateElement(prf.iSeparateKey);
                            newNode.AppendChild(xDoc.CreateTextNode(prf.iSeparateKeyValue));
                            profileNode.AppendChild(newNode);
                        }
                        xDoc.Save(xmlFilePath);
                    }
                }

                // zpracuj uvolneni
                foreach (XmlNode relNode in ((XmlElement)xDoc.SelectSingleNode(string.Format("{0}/{1}", CONFIGNODE, "releases"))).ChildNodes)
                {
                    // Releases are extended the same way as profiles, with a fresh upRelease
                    // supplying element names and values for keys the collection lacks.
                    upRelease Release = new upRelease();
                    string relKey = relNode.Attributes["key"].Value;
                    if (iReleasesCollection.ContainsKey(relKey))
                    {
                        Release = iReleasesCollection[relKey];
                    }

                    // A missing class-name element is added from the in-memory release. An
                    // existing one holding the single other class name tested below is rewritten
                    // to TReleaseInteractiveApplicationSOAP, and any other value is kept.
                    if (relNode.SelectSingleNode(Release.iClassName) == null)
                    {
                        newNode = xDoc.CreateElement(Release.iClassName);
                        newNode.AppendChild(xDoc.CreateTextNode(Release.iClassNameValue));
                        relNode.AppendChild(newNode);
                    }
                    else if (relNode.SelectSingleNode(Release.iClassName).InnerText == "TReleaseInteractiveAthena")
                    {
                        relNode.SelectSingleNode(Release.iClassName).InnerText = "TReleaseInteractiveApplicationSOAP";
                    }
                    // iSetBatchSave and the flags after it are appended only when absent, with the
                    // in-memory value. A present element keeps its text, even when that text is
                    // empty.
                    if (relNode.SelectSingleNode(Release.iSetBatchSave) == null)
                    {
                        newNode = xDoc.CreateElement(Release.iSetBatchSave);
                        newNode.AppendChild(xDoc.CreateTextNode(Release.iSetBatchSaveValue));
                        relNode.AppendChild(newNode);
                    }
                    if (relNode.SelectSingleNode(Release.iSetPisemnostEC) == null)
                    {
                        newNode = xDoc.CreateElement(Release.iSetPisemnostEC);
                        newNode.AppendChild(xDoc.CreateTextNode(Release.iSetPisemnostECValue));
                        relNode.AppendChild(newNode);
                    }
                    if (relNode.SelectSingleNode(Release.iDocSaveWithReport) == null)
                    {
                        newNode = xDoc.CreateElement(Release.iDocSaveWithReport);
                        newNode.AppendChild(xDoc.CreateTextNode(Release.iDocSaveWithReportValue));
                        relNode.AppendChild(newNode);
                    }
                    if (relNode.SelectSingleNode(Release.iSetDokumentOriginal) == null)
                    {
                        newNode = xDoc.CreateElement(Release.iSetDokumentOriginal);
                        newNode.AppendChild(xDoc.CreateTextNode(Release.iSetDokumentOriginalValue));
                        relNode.AppendChild(newNode);
                    }
                    if (relNode.SelectSingleNode(Release.iDocType) == null)
                    {
                        newNode = xDoc.CreateElement(Release.iDocType);
                        newNode.AppendChild(xDoc.CreateTextNode(Release.iDocTypeValue));
                        relNode.AppendChild(newNode);
                    }
                    if (relNode.SelectSingleNode(Release.iCompresse) == null)
                    {
                        newNode = xDoc.CreateElement(Release.iCompresse);
                        newNode.AppendChild(xDoc.CreateTextNode(Release.iCompresseValue));
                        relNode.AppendChild(newNode);
                    }
                    if (relNode.SelectSingleNode(Release.iDeleteAfterSave) == null)
                    {
                        newNode = xDoc.CreateElement(Release.iDeleteAfterSave);
                        newNode.AppendChild(xDoc.CreateTextNode(Release.iDeleteAfterSaveValue));
                        relNode.AppendChild(newNode);
                    }

                    // Among release elements, only iRozcestnik is also filled when empty. An
                    // absent element is added, an empty one takes the in-memory value, and one
                    // with text is kept. Nothing happens when the in-memory value is null.
                    if (Release.iRozcestnikValue != null)
                    {
                        if (relNode.SelectSingleNode(Release.iRozcestnik) == null)
                        {
                            newNode = xDoc.CreateElement(Release.iRozcestnik);
                            newNode.AppendChild(xDoc.CreateTextNode(Release.iRozcestnikValue));
                            relNode.AppendChild(newNode);
                        }
                        else if (relNode.SelectSingleNode(Release.iRozcestnik).InnerText.Equals(""))
                        {
                            relNode.SelectSingleNode(Release.iRozcestnik).InnerText = Release.iRozcestnikValue;
                        }
                    }
                    // iAplikace and iVelikost are added only when absent and only for a non-null
                    // in-memory value; an existing empty element stays empty.
                    if (Release.iAplikaceValue != null && relNode.SelectSingleNode(Release.iAplikace) == null)
                    {
                        newNode = xDoc.CreateElement(Release.iAplikace);
                        newNode.AppendChild(xDoc.CreateTextNode(Release.iAplikaceValue));
                        relNode.AppendChild(newNode);
                    }
                    if (Release.iVelikostValue != null && relNode.SelectSingleNode(Release.iVelikost) == null)
                    {
                        newNode = xDoc.CreateElement(Release.iVelikost);
                        newNode.AppendChild(xDoc.CreateTextNode(Release.iVelikostValue));
                        relNode.AppendChild(newNode);
                    }
                    // kazde prvky nodu release delej ihned s nodem release
                    xDoc.Save(xmlFilePath);
                }

                // Releases in the collection but missing from the file are appended whole: name
                // and key attributes, then every element in the order the pass above checks them.
                // The last three elements are written only for non-null values.
                foreach (upRelease rel in iReleasesCollection.Values)
                {
                    XmlElement existingRelease = (XmlElement)xDoc.SelectSingleNode(string.Format("{0}/{1}/{2}[@{3}='{4}']", CONFIGNODE, rel.RELEASES, rel.RELEASE, "key", rel.iKeyValue));
                    if (existingRelease == null)
                    {
                        // The releases section must exist, or the AppendChild below throws; the
                        // earlier pass over the same section would already have thrown in that
                        // case.
                        XmlElement releasesNode = (XmlElement)xDoc.SelectSingleNode(string.Format("{0}/{1}", CONFIGNODE, rel.RELEASES));
                        XmlNode relNode = xDoc.CreateElement(rel.RELEASE);
                        XmlAttribute atrName = xDoc.CreateAttribute(rel.iName);
                        atrName.Value = rel.iNameValue;
                        XmlAttribute atrKey = xDoc.CreateAttribute(rel.iKey);
                        atrKey.Value = rel.iKeyValue;
                        relNode.Attributes.Append(atrName);
                        relNode.Attributes.Append(atrKey);
                        releasesNode.AppendChild(relNode);

                        XmlNode classNode = xDoc.CreateElement(rel.iClassName);
                        classNode.AppendChild(xDoc.CreateTextNode(rel.iClassNameValue));
                        relNode.AppendChild(classNode);
                        XmlNode setBatchNode = xDoc.CreateElement(rel.iSetBatchSave);
                        setBatchNode.AppendChild(xDoc.CreateTextNode(rel.iSetBatchSaveValue));
                        relNode.AppendChild(setBatchNode);
                        XmlNode setPisECNode = xDoc.CreateElement(rel.iSetPisemnostEC);
                        setPisECNode.AppendChild(xDoc.CreateTextNode(rel.iSetPisemnostECValue));
                        relNode.AppendChild(setPisECNode);
                        XmlNode docSaveWithReportNode = xDoc.CreateElement(rel.iDocSaveWithReport);
                        docSaveWithReportNode.AppendChild(xDoc.CreateTextNode(rel.iDocSaveWithReportValue));
                        relNode.AppendChild(docSaveWithReportNode);
                        XmlNode setDokumentOrigNode = xDoc.CreateElement(rel.iSetDokumentOriginal);
                        setDokumentOrigNode.AppendChild(xDoc.CreateTextNode(rel.iSetDokumentOriginalValue));
                        relNode.AppendChild(setDokumentOrigNode);
                        XmlNode docTypeNode = xDoc.CreateElement(rel.iDocType);
                        docTypeNode.AppendChild(xDoc.CreateTextNode(rel.iDocTypeValue));
                        relNode.AppendChild(docTypeNode);
                        XmlNode compNode = xDoc.CreateElement(rel.iCompresse);
                        compNode.AppendChild(xDoc.CreateTextNode(rel.iCompresseValue));
                        relNode.AppendChild(compNode);
                        XmlNode delNode = xDoc.CreateElement(rel.iDeleteAfterSave);
                        delNode.AppendChild(xDoc.CreateTextNode(rel.iDeleteAfterSaveValue));
                        relNode.AppendChild(delNode);

                        if (rel.iRozcestnikValue != null)
                        {
                            XmlNode rozNode = xDoc.CreateElement(rel.iRozcestnik);
                            rozNode.AppendChild(xDoc.CreateTextNode(rel.iRozcestnikValue));
                            relNode.AppendChild(rozNode);
                        }
                        if (rel.iAplikaceValue != null)
                        {
                            XmlNode aplikaceNode = xDoc.CreateElement(rel.iAplikace);
                            aplikaceNode.AppendChild(xDoc.CreateTextNode(rel.iAplikaceValue));
                            relNode.AppendChild(aplikaceNode);
                        }
                        if (rel.iVelikostValue != null)
                        {
                            XmlNode velikostNode = xDoc.CreateElement(rel.iVelikost);
                            velikostNode.AppendChild(xDoc.CreateTextNode(rel.iVelikostValue));
                            relNode.AppendChild(velikostNode);
                        }

                        xDoc.Save(xmlFilePath);
                    }
                }

                // starý uzel "scaners" nahradit prázdným uzlem "scanners"
                XmlElement mainScan = (XmlElement)xDoc.SelectSingleNode(string.Format("{0}/{1}", CONFIGNODE, "scaners"));
                if (mainScan != null)
                {
                    mainNode.RemoveChild(mainScan);
                    mainNode.AppendChild(xDoc.CreateElement("scanners"));
                    xDoc.Save(xmlFilePath);
                }

                // Scanners are extended like releases: a missing element is appended with the
                // in-memory value, and a fresh upScanner stands in for keys the collection lacks.
                // A missing scanners section throws here.
                foreach (XmlNode scnNode in ((XmlElement)xDoc.SelectSingleNode(string.Format("{0}/{1}", CONFIGNODE, "scanners"))).ChildNodes)
                {
                    upScanner Scanner = new upScanner();
                    string scnKey = scnNode.Attributes["key"].Value;
                    // najdi skenovaci device odpovidajici key
                    if (iScannersCollection.ContainsKey(scnKey))
                    {
                        Scanner = iScannersCollection[scnKey];
                    }
                    // pokud nema novy skener device, tak jde o novy skenovaci device a se ziskanymi hodnotami, pridej element
                    if (scnNode.SelectSingleNode(Scanner.iClassName) == null)
                    {
                        newNode = xDoc.CreateElement(Scanner.iClassName);
                        newNode.AppendChild(xDoc.CreateTextNode(Scanner.iClassNameValue));
                        scnNode.AppendChild(newNode);
                    }
                    if (scnNode.SelectSingleNode(Scanner.iDevice) == null)
                    {
                        newNode = xDoc.CreateElement(Scanner.iDevice);
                        newNode.AppendChild(xDoc.CreateTextNode(Scanner.iDeviceValue));
                        scnNode.AppendChild(newNode);
                    }
                    if (scnNode.SelectSingleNode(Scanner.iSource) == null)
                    {
                        newNode = xDoc.CreateElement(Scanner.iSource);
                        newNode.AppendChild(xDoc.CreateTextNode(Scanner.iSourceValue));
                        scnNode.AppendChild(newNode);
                    }
                    if (scnNode.SelectSingleNode(Scanner.iPaperSize) == null)
                    {
                        newNode = xDoc.CreateElement(Scanner.iPaperSize);
                        newNode.AppendChild(xDoc.CreateTextNode(Scanner.iPaperSizeValue));
                        scnNode.AppendChild(newNode);
                    }
                    if (scnNode.SelectSingleNode(Scanner.iResolution) == null)
                    {
                        newNode = xDoc.CreateElement(Scanner.iResolution);
                        newNode.AppendChild(xDoc.CreateTextNode(Scanner.iResolutionValue));
                        scnNode.AppendChild(newNode);
                    }
                    if (scnNode.SelectSingleNode(Scanner.iColor) == null)
                    {
                        newNode = xDoc.CreateElement(Scanner.iColor);
                        newNode.AppendChild(xDoc.CreateTextNode(Scanner.iColorValue));
                        scnNode.AppendChild(newNode);
                    }
                    if (scnNode.SelectSingleNode(Scanner.iProcess) == null)
                    {
                        newNode = xDoc.CreateElement(Scanner.iProcess);
                        newNode.AppendChild(xDoc.CreateTextNode(Scanner.iProcessValue));
                        scnNode.AppendChild(newNode);
                    }
                    if (scnNode.SelectSingleNode(Scanner.iSide) == null)
                    {
                        newNode = xDoc.CreateElement(Scanner.iSide);
                        newNode.AppendChild(xDoc.CreateTextNode(Scanner.iSideValue));
                        scnNode.AppendChild(newNode);
                    }
                    if (scnNode.SelectSingleNode(Scanner.iScanPropertyShow) == null)
                    {
                        newNode = xDoc.CreateElement(Scanner.iScanPropertyShow);
                        newNode.AppendChild(xDoc.CreateTextNode(Scanner.iScanPropertyShowValue));
                        scnNode.AppendChild(newNode);
                    }
                    if (scnNode.SelectSingleNode(Scanner.iImport) == null)
                    {
                        newNode = xDoc.CreateElement(Scanner.iImport);
                        newNode.AppendChild(xDoc.CreateTextNode(Scanner.iImportValue));
                        scnNode.AppendChild(newNode);
                    }
                    if (scnNode.SelectSingleNode(Scanner.iQuality) == null)
                    {
                        newNode = xDoc.CreateElement(Scanner.iQuality);
                        newNode.AppendChild(xDoc.CreateTextNode(Scanner.iQualityValue));
                        scnNode.AppendChild(newNode);
                    }
                    if (scnNode.SelectSingleNode(Scanner.iWatchFolder) == null)
                    {
                        newNode = xDoc.CreateElement(Scanner.iWatchFolder);
                        newNode.AppendChild(xDoc.CreateTextNode(Scanner.iWatchFolderValue));
                        scnNode.AppendChild(newNode);
                    }
                    if (scnNode.SelectSingleNode(Scanner.iDeleteFile) == null)
                    {
                        newNode = xDoc.CreateElement(Scanner.iDeleteFile);
                        newNode.AppendChild(xDoc.CreateTextNode(Scanner.iDeleteFileValue));
                        scnNode.AppendChild(newNode);
                    }
                    if (scnNode.SelectSingleNode(Scanner.iImageFileType) == null)
                    {
                        newNode = xDoc.CreateElement(Scanner.iImageFileType);
                        newNode.AppendChild(xDoc.CreateTextNode(Scanner.iImageFileTypeValue));
                        scnNode.AppendChild(newNode);
                    }
                    if (scnNode.SelectSingleNode(Scanner.iCompresse) == null)
                    {
                        newNode = xDoc.CreateElement(Scanner.iCompresse);
                        newNode.AppendChild(xDoc.CreateTextNode(Scanner.iCompresseValue));
                        scnNode.AppendChild(newNode);
                    }
                    if (scnNode.SelectSingleNode(Scanner.iDetectBlankPage) == null)
                    {
                        newNode = xDoc.CreateElement(Scanner.iDetectBlankPage);
                        newNode.AppendChild(xDoc.CreateTextNode(Scanner.iDetectBlankPageValue));
                        scnNode.AppendChild(newNode);
                    }
                    if (scnNode.SelectSingleNode(Scanner.iSensitive) == null)
                    {
                        newNode = xDoc.CreateElement(Scanner.iSensitive);
                        newNode.AppendChild(xDoc.CreateTextNode(Scanner.iSensitiveValue));
                        scnNode.AppendChild(newNode);
                    }

                    if (scnNode.SelectSingleNode(Scanner.iRotate) == null)
                    {
                        newNode = xDoc.CreateElement(Scanner.iRotate);
                        newNode.AppendChild(xDoc.CreateTextNode(Scanner.iRotateValue));
                        scnNode.AppendChild(newNode);
                    }
                    if (scnNode.SelectSingleNode(Scanner.iAutoBrightnessEnable) == null)
                    {
                        newNode = xDoc.CreateElement(Scanner.iAutoBrightnessEnable);
                        newNode.AppendChild(xDoc.CreateTextNode(Scanner.iAutoBrightnessEnableValue));
                        scnNode.AppendChild(newNode);
                    }
                    if (scnNode.SelectSingleNode(Scanner.iAutoContrastEnable) == null)
                    {
                        newNode = xDoc.CreateElement(Scanner.iAutoContrastEnable);
                        newNode.AppendChild(xDoc.CreateTextNode(Scanner.iAutoContrastEnableValue));
                        scnNode.AppendChild(newNode);
                    }
                    if (scnNode.SelectSingleNode(Scanner.iAutoOrientationEnable) == null)
                    {
                        newNode = xDoc.CreateElement(Scanner.iAutoOrientationEnable);
                        newNode.AppendChild(xDoc.CreateTextNode(Scanner.iAutoOrientationEnableValue));
                        scnNode.AppendChild(newNode);
                    }

                    if (scnNode.SelectSingleNode(Scanner.iGrayscaleDeskew) == null)
                    {
                        newNode = xDoc.CreateElement(Scanner.iGrayscaleDeskew);
                        newNode.AppendChild(xDoc.CreateTextNode(Scanner.iGrayscaleDeskewValue));
                        scnNode.AppendChild(newNode);
                    }
                    if (scnNode.SelectSingleNode(Scanner.iFillHolesEnable) == null)
                    {
                        newNode = xDoc.CreateElement(Scanner.iFillHolesEnable);
                        newNode.AppendChild(xDoc.CreateTextNode(Scanner.iFillHolesEnableValue));
                        scnNode.AppendChild(newNode);
                    }
                    if (scnNode.SelectSingleNode(Scanner.iIgnoreHolesEnable) == null)
                    {
                        newNode = xDoc.CreateElement(Scanner.iIgnoreHolesEnable);
                        newNode.AppendChild(xDoc.CreateTextNode(Scanner.iIgnoreHolesEnableValue));
                        scnNode.AppendChild(newNode);
                    }
                    if (scnNode.SelectSingleNode(Scanner.iDeskewEdgesEnable) == null)
                    {
                        newNode = xDoc.CreateElement(Scanner.iDeskewEdgesEnable);
                        newNode.AppendChild(xDoc.CreateTextNode(Scanner.iDeskewEdgesEnableValue));
                        scnNode.AppendChild(newNode);
                    }
                    if (scnNode.SelectSingleNode(Scanner.iDeskewContentEnable) == null)
                    {
                        newNode = xDoc.CreateElement(Scanner.iDeskewContentEnable);
                        newNode.AppendChild(xDoc.CreateTextNode(Scanner.iDeskewContentEnableValue));
                        scnNode.AppendChild(newNode);
                    }
                    if (scnNode.SelectSingleNode(Scanner.iEdgeFillEnable) == null)
                    {
                        newNode = xDoc.CreateElement(Scanner.iEdgeFillEnable);
                        newNode.AppendChild(xDoc.CreateTextNode(Scanner.iEdgeFillEnableValue));
                        scnNode.AppendChild(newNode);
                    }
                    if (scnNode.SelectSingleNode(Scanner.iCropEnable) == null)
                    {
                        newNode = xDoc.CreateElement(Scanner.iCropEnable);
                        newNode.AppendChild(xDoc.CreateTextNode(Scanner.iCropEnableValue));
                        scnNode.AppendChild(newNode);
                    }
                    if (scnNode.SelectSingleNode(Scanner.iBlackBorder) == null)
                    {
                        newNode = xDoc.CreateElement(Scanner.iBlackBorder);
                        newNode.AppendChild(xDoc.CreateTextNode(Scanner.iBlackBorderValue));
                        scnNode.AppendChild(newNode);
                    }

                    // kazde prvky nodu scanner delej ihned s nodem scanner
                    xDoc.Save(xmlFilePath);
                }

                // kontrola skeneru, pokud v nodu skeneru neni zpracovany total device, potom se touto nove aktivni cestou
                foreach (upScanner scn in iScannersCollection.Values)
                {
                    XmlElement existingScanner = (XmlElement)xDoc.SelectSingleNode(string.Format("{0}/{1}/{2}[@{3}='{4}']", CONFIGNODE, scn.SCANNERS, scn.SCANNER, "key", scn.iKeyValue));

                    if (existingScanner == null)
                    {
                        // pridej prislusny device pro to cobylo v predchozim configu
                        XmlElement scannersNode = (XmlElement)xDoc.SelectSingleNode(string.Format("{0}/{1}", CONFIGNODE, scn.SCANNERS));
                        XmlNode scnNode = xDoc.CreateElement(scn.SCANNER);
                        XmlAttribute atrName = xDoc.CreateAttribute(scn.iName);
                        atrName.Value = scn.iNameValue;
                        XmlAttribute atrKey = xDoc.CreateAttribute(scn.iKey);
                        atrKey.Value = scn.iKeyValue;
                        scnNode.Attributes.Append(atrName);
                        scnNode.Attributes.Append(atrKey);
                        scannersNode.AppendChild(scnNode);

                        XmlNode classNode = xDoc.CreateElement(scn.iClassName);
                        classNode.AppendChild(xDoc.CreateTextNode(scn.iClassNameValue));
                        scnNode.AppendChild(classNode);
                        XmlNode deviceNode = xDoc.CreateElement(scn.iDevice);
                        deviceNode.AppendChild(xDoc.CreateTextNode(scn.iDeviceValue));
                        scnNode.AppendChild(deviceNode);
                        XmlNode sourceNode = xDoc.CreateElement(scn.iSource);
                        sourceNode.AppendChild(xDoc.CreateTextNode(scn.iSourceValue));
                        scnNode.AppendChild(sourceNode);
                        XmlNode paperSizeNode = xDoc.CreateElement(scn.iPaperSize);
                        paperSizeNode.AppendChild(xDoc.CreateTextNode(scn.iPaperSizeValue));
                        scnNode.AppendChild(paperSizeNode);
                        XmlNode resoNode = xDoc.CreateElement(scn.iResolution);
                        resoNode.AppendChild(xDoc.CreateTextNode(scn.iResolutionValue));
                        scnNode.AppendChild(resoNode);
                        XmlNode colorNode = xDoc.CreateElement(scn.iColor);
                        colorNode.AppendChild(xDoc.CreateTextNode(scn.iColorValue));
                        scnNode.AppendChild(colorNode);
                        XmlNode progNode = xDoc.CreateElement(scn.iProcess);
                        progNode.AppendChild(xDoc.CreateTextNode(scn.iProcessValue));
                        scnNode.AppendChild(progNode);
                        XmlNode sideNode = xDoc.CreateElement(scn.iSide);
                        sideNode.AppendChild(xDoc.CreateTextNode(scn.iSideValue));
                        scnNode.AppendChild(sideNode);
                        XmlNode scnPropShowNode = xDoc.CreateElement(scn.iScanPropertyShow);
                        scnPropShowNode.AppendChild(xDoc.CreateTextNode(scn.iScanPropertyShowValue));
                        scnNode.AppendChild(scnPropShowNode);
                        XmlNode impNode = xDoc.CreateElement(scn.iImport);
                        impNode.AppendChild(xDoc.CreateTextNode(scn.iImportValue));
                        scnNode.AppendChild(impNode);
                        XmlNode qualNode = xDoc.CreateElement(scn.iQuality);
                        qualNode.AppendChild(xDoc.CreateTextNode(scn.iQualityValue));
                        scnNode.AppendChild(qualNode);
                        XmlNode watchNode = xDoc.CreateElement(scn.iWatchFolder);
                        watchNode.AppendChild(xDoc.CreateTextNode(scn.iWatchFolderValue));
                        scnNode.AppendChild(watchNode);
                        XmlNode delFileNode = xDoc.CreateElement(scn.iDeleteFile);
                        delFileNode.AppendChild(xDoc.CreateTextNode(scn.iDeleteFileValue));
                        scnNode.AppendChild(delFileNode);
                        XmlNode imgFileTypeNode = xDoc.CreateElement(scn.iImageFileType);
                        imgFileTypeNode.AppendChild(xDoc.CreateTextNode(scn.iImageFileTypeValue));
                        scnNode.AppendChild(imgFileTypeNode);
                        XmlNode compNode = xDoc.CreateElement(scn.iCompresse);
                        compNode.AppendChild(xDoc.CreateTextNode(scn.iCompresseValue));
                        scnNode.AppendChild(compNode);
                        XmlNode blankNode = xDoc.CreateElement(scn.iDetectBlankPage);
                        blankNode.AppendChild(xDoc.CreateTextNode(scn.iDetectBlankPageValue));
                        scnNode.AppendChild(blankNode);
                        XmlNode sensNode = xDoc.CreateElement(scn.iSensitive);
                        sensNode.AppendChild(xDoc.CreateTextNode(scn.iSensitiveValue));
                        scnNode.AppendChild(sensNode);
                        XmlNode rotNode = xDoc.CreateElement(scn.iRotate);
                        rotNode.AppendChild(xDoc.CreateTextNode(scn.iRotateValue));
                        scnNode.AppendChild(rotNode);

                        XmlNode brighNode = xDoc.CreateElement(scn.iAutoBrightnessEnable);
                        brighNode.AppendChild(xDoc.CreateTextNode(scn.iAutoBrightnessEnableValue));
                        scnNode.AppendChild(brighNode);
                        XmlNode contrNode = xDoc.CreateElement(scn.iAutoContrastEnable);
                        contrNode.AppendChild(xDoc.CreateTextNode(scn.iAutoContrastEnableValue));
                        scnNode.AppendChild(contrNode);
                        XmlNode orieNode = xDoc.CreateElement(scn.iAutoOrientationEnable);
                        orieNode.AppendChild(xDoc.CreateTextNode(scn.iAutoOrientationEnableValue));
                        scnNode.AppendChild(orieNode);

                        XmlNode gsdeskNode = xDoc.CreateElement(scn.iGrayscaleDeskew);
                        gsdeskNode.AppendChild(xDoc.CreateTextNode(scn.iGrayscaleDeskewValue));
                        scnNode.AppendChild(gsdeskNode);
                        XmlNode fillholesNode = xDoc.CreateElement(scn.iFillHolesEnable);
                        fillholesNode.AppendChild(xDoc.CreateTextNode(scn.iFillHolesEnableValue));
                        scnNode.AppendChild(fillholesNode);
                        XmlNode ignoreholesNode = xDoc.CreateElement(scn.iIgnoreHolesEnable);
                        ignoreholesNode.AppendChild(xDoc.CreateTextNode(scn.iIgnoreHolesEnableValue));
                        scnNode.AppendChild(ignoreholesNode);
                        XmlNode deskewedgeNode = xDoc.CreateElement(scn.iDeskewEdgesEnable);
                        deskewedgeNode.AppendChild(xDoc.CreateTextNode(scn.iDeskewEdgesEnableValue));
                        scnNode.AppendChild(deskewedgeNode);
                        XmlNode deskewcontNode = xDoc.CreateElement(scn.iDeskewContentEnable);
                        deskewcontNode.AppendChild(xDoc.CreateTextNode(scn.iDeskewContentEnableValue));
                        scnNode.AppendChild(deskewcontNode);
                        XmlNode edgefillNode = xDoc.CreateElement(scn.iEdgeFillEnable);
                        edgefillNode.AppendChild(xDoc.CreateTextNode(scn.iEdgeFillEnableValue));
                        scnNode.AppendChild(edgefillNode);
                        XmlNode cropNode = xDoc.CreateElement(scn.iCropEnable);
                        cropNode.AppendChild(xDoc.CreateTextNode(scn.iCropEnableValue));
                        scnNode.AppendChild(cropNode);
                        XmlNode blackborderNode = xDoc.CreateElement(scn.iBlackBorder);
                        blackborderNode.AppendChild(xDoc.CreateTextNode(scn.iBlackBorderValue));
                        scnNode.AppendChild(blackborderNode);

                        xDoc.Save(xmlFilePath);
                    }
                }

                // zpracuj separovani z configu
                foreach (XmlNode sptNode in ((XmlElement)xDoc.SelectSingleNode(string.Format("{0}/{1}", CONFIGNODE, "separates"))).ChildNodes)
                {
                    // Separators are extended the same way, from the in-memory entry with the
                    // matching key or from a fresh upSeparate.
                    upSeparate Separate = new upSeparate();
                    string sptKey = sptNode.Attributes["key"].Value;
                    if (iSeparatesCollection.ContainsKey(sptKey))
                    {
                        Separate = iSeparatesCollection[sptKey];
                    }

                    if (sptNode.SelectSingleNode(Separate.iClassName) == null)
                    {
                        // pokud nema node tridy, vytvor ho podle aktualni cesty v sekvenci
                        newNode = xDoc.CreateElement(Separate.iClassName);
                        newNode.AppendChild(xDoc.CreateTextNode(Separate.iClassNameValue));
                        sptNode.AppendChild(newNode);
                    }

                    if (sptNode.SelectSingleNode(Separate.iArea) == null)
                    {
                        newNode = xDoc.CreateElement(Separate.iArea);
                        newNode.AppendChild(xDoc.CreateTextNode(Separate.iAreaValue));
                        sptNode.AppendChild(newNode);
                    }
                    if (sptNode.SelectSingleNode(Separate.iOrientation) == null)
                    {
                        newNode = xDoc.CreateElement(Separate.iOrientation);
                        newNode.AppendChild(xDoc.CreateTextNode(Separate.iOrientationValue));
                        sptNode.AppendChild(newNode);
                    }
                    if (sptNode.SelectSingleNode(Separate.iSearchMirrored) == null)
                    {
                        newNode = xDoc.CreateElement(Separate.iSearchMirrored);
                        newNode.AppendChild(xDoc.CreateTextNode(Separate.iSearchMirroredValue));
                        sptNode.AppendChild(newNode);
                    }
                    if (sptNode.SelectSingleNode(Separate.iSearchNegative) == null)
                    {
                        newNode = xDoc.CreateElement(Separate.iSearchNegative);
                        newNode.AppendChild(xDoc.CreateTextNode(Separate.iSearchNegativeValue));
                        sptNode.AppendChild(newNode);
                    }

                    // kazde prvky nodu separator delej ihned s nodem separator
                    xDoc.Save(xmlFilePath);
                }

                // kontrola oddelovani, pokud v nodu oddelovani neni zpracovany cely separator,
                // pak celý vytvor aby odpovidal tomu co je v aktualni kolekci poskytnuto po prvotnim vytvoreni s defaultnim configu
                XmlElement separatorNode;
                // Like the second profile pass, this pass only extends separators found in the
                // file; a collection separator with no matching element is not created.
                foreach (upSeparate sep in iSeparatesCollection.Values)
                {
                    separatorNode = (XmlElement)xDoc.SelectSingleNode(string.Format("{0}/{1}/{2}[@{3}='{4}']", CONFIGNODE, sep.SEPARATES, sep.SEPARATE, "key", sep.iKeyValue));
                    if (separatorNode != null)
                    {
                        if (separatorNode.SelectSingleNode(sep.iClassName) == null)
                        {
                            newNode = xDoc.CreateElement(sep.iClassName);
                            newNode.AppendChild(xDoc.CreateTextNode(sep.iClassNameValue));
                            separatorNode.AppendChild(newNode);
                        }
                        if (separatorNode.SelectSingleNode(sep.iArea) == null)
                        {
                            newNode = xDoc.CreateElement(sep.iArea);
                            newNode.AppendChild(xDoc.CreateTextNode(sep.iAreaValue));
                            separatorNode.AppendChild(newNode);
                        }
                        if (separatorNode.SelectSingleNode(sep.iOrientation) == null)
                        {
                            newNode = xDoc.CreateElement(sep.iOrientation);
                            newNode.AppendChild(xDoc.CreateTextNode(sep.iOrientationValue));
                            separatorNode.AppendChild(newNode);
                        }
                        if (separatorNode.SelectSingleNode(sep.iSearchMirrored) == null)
                        {
                            newNode = xDoc.CreateElement(sep.iSearchMirrored);
                            newNode.AppendChild(xDoc.CreateTextNode(sep.iSearchMirroredValue));
                            separatorNode.AppendChild(newNode);
                        }
                        if (separatorNode.SelectSingleNode(sep.iSearchNegative) == null)
                        {
                            newNode = xDoc.CreateElement(sep.iSearchNegative);
                            newNode.AppendChild(xDoc.CreateTextNode(sep.iSearchNegativeValue));
                            separatorNode.AppendChild(newNode);
                        }
                        // kazde prvky nodu separator delej ihned s nodem separator
                        xDoc.Save(xmlFilePath);
                    }
                }

                // zpracuj nastaveni z configu
                foreach (upSetting stg in iSettingsCollection.Values)
                {
                    // The settings collection holds one entry, or none when
                    // CreateAdministratorConfigObject failed before its last step. With none, this
                    // pass does nothing and the settings section stays as it is.
                    XmlElement stgnode = (XmlElement)xDoc.SelectSingleNode(string.Format("{0}/{1}", CONFIGNODE, stg.SETTINGS));
                    if (stgnode != null)
                    {
                        // Each setting element is added when absent and filled when present but
                        // empty, and an element that already has text is kept. This add-or-fill
                        // rule is how values from config.xml or InstallSettings.ini reach elements
                        // a user file left blank.
                        if (stgnode.SelectSingleNode(stg.iAuthentication) == null)
                        {
                            newNode = xDoc.CreateElement(stg.iAuthentication);
                            newNode.AppendChild(xDoc.CreateTextNode(stg.iAuthenticationValue));
                            stgnode.AppendChild(newNode);
                        }
                        else if (stgnode.SelectSingleNode(stg.iAuthentication).InnerText.Equals(""))
                        {
                            stgnode.SelectSingleNode(stg.iAuthentication).InnerText = stg.iAuthenticationValue;
                        }

                        if (stgnode.SelectSingleNode(stg.iSoapUrl) == null)
                        {
                            newNode = xDoc.CreateElement(stg.iSoapUrl);
                            newNode.AppendChild(xDoc.CreateTextNode(stg.iSoapUrlValue));
                            stgnode.AppendChild(newNode);
                        }
                        else if (stgnode.SelectSingleNode(stg.iSoapUrl).InnerText.Equals(""))
                        {
                            stgnode.SelectSingleNode(stg.iSoapUrl).InnerText = stg.iSoapUrlValue;
                        }

                        if (stgnode.SelectSingleNode(stg.iBarCodeMask) == null)
                        {
                            newNode = xDoc.CreateElement(stg.iBarCodeMask);
                            newNode.AppendChild(xDoc.CreateTextNode(stg.iBarCodeMaskValue));
                            stgnode.AppendChild(newNode);
                        }
                        else if (stgnode.SelectSingleNode(stg.iBarCodeMask).InnerText.Equals(""))
                        {
                            stgnode.SelectSingleNode(stg.iBarCodeMask).InnerText = stg.iBarCodeMaskValue;
                        }
                        
                        if (stgnode.SelectSingleNode(stg.iAuthenticationNT) == null)
                        {
                            newNode = xDoc.CreateElement(stg.iAuthenticationNT);
                            newNode.AppendChild(xDoc.CreateTextNode(stg.iAuthenticationNTValue));
                            stgnode.AppendChild(newNode);
                        }
                        else if (stgnode.SelectSingleNode(stg.iAuthenticationNT).InnerText.Equals(""))
                        {
                            stgnode.SelectSingleNode(stg.iAuthenticationNT).InnerText = stg.iAuthenticationNTValue;
                        }

                        // On a freshly copied per-user file, VynulovatUserNameHeslo has just
                        // emptied the user name and password. This step fills them again with the
                        // collection's values: config.xml's own text, or, if that is empty too,
                        // the ini's username and userpassword keys or "".
                        if (stgnode.SelectSingleNode(stg.iUserName) == null)
                        {
                            newNode = xDoc.CreateElement(stg.iUserName);
                            newNode.AppendChild(xDoc.CreateTextNode(stg.iUserNameValue));
                            stgnode.AppendChild(newNode);
                        }
                        else if (stgnode.SelectSingleNode(stg.iUserName).InnerText.Equals(""))
                        {
                            stgnode.SelectSingleNode(stg.iUserName).InnerText = stg.iUserNameValue;
                        }
                        
                        if (stgnode.SelectSingleNode(stg.iUserPassword) == null)
                        {
                            newNode = xDoc.CreateElement(stg.iUserPassword);
                            newNode.AppendChild(xDoc.CreateTextNode(stg.iUserPasswordValue));
                            stgnode.AppendChild(newNode);
                        }
                        else if (stgnode.SelectSingleNode(stg.iUserPassword).InnerText.Equals(""))
                        {
                            stgnode.SelectSingleNode(stg.iUserPassword).InnerText = stg.iUserPasswordValue;
                        }
                        
                        if (stgnode.SelectSingleNode(stg.iUserRemember) == null)
                        {
                            newNode = xDoc.CreateElement(stg.iUserRemember);
                            newNode.AppendChild(xDoc.CreateTextNode(stg.iUserRememberValue));
                            stgnode.AppendChild(newNode);
                        }
                        else if (stgnode.SelectSingleNode(stg.iUserRemember).InnerText.Equals(""))
                        {
                            stgnode.SelectSingleNode(stg.iUserRemember).InnerText = stg.iUserRememberValue;
                        }
                        
                        if (stgnode.SelectSingleNode(stg.iUserPoziceID) == null)
                        {
                            newNode = xDoc.CreateElement(stg.iUserPoziceID);
                            newNode.AppendChild(xDoc.CreateTextNode(stg.iUserPoziceIDValue));
                            stgnode.AppendChild(newNode);
                        }
                        else if (stgnode.SelectSingleNode(stg.iUserPoziceID).InnerText.Equals(""))
                        {
                            stgnode.SelectSingleNode(stg.iUserPoziceID).InnerText = stg.iUserPoziceIDValue;
                        }

                        // The two hot-key display settings follow the same add-or-fill rule.
                        if (stgnode.SelectSingleNode(stg.iHotKeyInButtonName) == null)
                        {
                            newNode = xDoc.CreateElement(stg.iHotKeyInButtonName);
                            newNode.AppendChild(xDoc.CreateTextNode(stg.iHotKeyInButtonNameValue));
                            stgnode.AppendChild(newNode);
                        }
                        else if (stgnode.SelectSingleNode(stg.iHotKeyInButtonName).InnerText.Equals(""))
                        {
                            stgnode.SelectSingleNode(stg.iHotKeyInButtonName).InnerText = stg.iHotKeyInButtonNameValue;
                        }

                        if (stgnode.SelectSingleNode(stg.iHotKeyInButtonTitle) == null)
                        {
                            newNode = xDoc.CreateElement(stg.iHotKeyInButtonTitle);
                            newNode.AppendChild(xDoc.CreateTextNode(stg.iHotKeyInButtonTitleValue));
                            stgnode.AppendChild(newNode);
                        }
                        else if (stgnode.SelectSingleNode(stg.iHotKeyInButtonTitle).InnerText.Equals(""))
                        {
                            stgnode.SelectSingleNode(stg.iHotKeyInButtonTitle).InnerText = stg.iHotKeyInButtonTitleValue;
                        }

                        // kontrola existence uzlu buttons
                        if (stgnode.SelectSingleNode("buttons") == null)
                        {
                            XmlElement buttonsNode = xDoc.CreateElement("buttons");
                            stgnode.AppendChild(buttonsNode);
                            foreach (upSetting.ScanHotKey hotkey in stg.iScanHotKeyListValue)
                            {
                                XmlElement buttonNode = xDoc.CreateElement("button");
                                buttonNode.SetAttribute("name", hotkey.name);
                                buttonNode.SetAttribute("displayname", hotkey.displayname);
                                buttonNode.SetAttribute("title", hotkey.title);
                                buttonNode.SetAttribute("hotkey", hotkey.hotkey);
                                buttonsNode.AppendChild(buttonNode);
                            }
                            xDoc.Save(xmlFilePath);
                        }


                        // kazde prvky nodu settings delej ihned s nodem settings
                        xDoc.Save(xmlFilePath);
                    }
                    else 
                    {
                        // vytvori node settings a zpracuje
                        XmlElement config = (XmlElement)xDoc.SelectSingleNode(string.Format("{0}", CONFIGNODE));
                        XmlNode stgNode = xDoc.CreateElement(stg.SETTINGS);
                        config.AppendChild(stgNode);

                        XmlNode authNode = xDoc.CreateElement(stg.iAuthentication);
                        authNode.AppendChild(xDoc.CreateTextNode(stg.iAuthenticationValue));
                        stgNode.AppendChild(authNode);

                        XmlNode soapNode = xDoc.CreateElement(stg.iSoapUrl);
                        soapNode.AppendChild(xDoc.CreateTextNode(stg.iSoapUrlValue));
                        stgNode.AppendChild(soapNode);

                        XmlNode maskNode = xDoc.CreateElement(stg.iBarCodeMask);
                        maskNode.AppendChild(xDoc.CreateTextNode(stg.iBarCodeMaskValue));
                        stgNode.AppendChild(maskNode);

                        XmlNode authNTNode = xDoc.CreateElement(stg.iAuthenticationNT);
                        authNTNode.AppendChild(xDoc.CreateTextNode(stg.iAuthenticationNTValue));
                        stgNode.AppendChild(authNTNode);

                        XmlNode usrNode = xDoc.CreateElement(stg.iUserName);
                        usrNode.AppendChild(xDoc.CreateTextNode(stg.iUserNameValue));
                        stgNode.AppendChild(usrNode);

                        XmlNode pwdNode = xDoc.CreateElement(stg.iUserPassword);
                        pwdNode.AppendChild(xDoc.CreateTextNode(stg.iUserPasswordValue));
                        stgNode.AppendChild(pwdNode);

                        XmlNode usrRmNode = xDoc.CreateElement(stg.iUserRemember);
                        usrRmNode.AppendChild(xDoc.CreateTextNode(stg.iUserRememberValue));
                        stgNode.AppendChild(usrRmNode);

                        XmlNode poziceIdNode = xDoc.CreateElement(stg.iUserPoziceID);
                        poziceIdNode.AppendChild(xDoc.CreateTextNode(stg.iUserPoziceIDValue));
                        stgNode.AppendChild(poziceIdNode);

                        XmlNode hkNameNode = xDoc.CreateElement(stg.iHotKeyInButtonName);
                        hkNameNode.AppendChild(xDoc.CreateTextNode(stg.iHotKeyInButtonNameValue));
                        stgNode.AppendChild(hkNameNode);

                        XmlNode hkTitleNode = xDoc.CreateElement(stg.iHotKeyInButtonTitle);
                        hkTitleNode.AppendChild(xDoc.CreateTextNode(stg.iHotKeyInButtonTitleValue));
                        stgNode.AppendChild(hkTitleNode);

                        // Because the section is new, every button in the list is written here, in
                        // list order.
                        XmlNode buttonsNode = xDoc.CreateElement("buttons");
                        stgNode.AppendChild(buttonsNode);
                        foreach (upSetting.ScanHotKey hotkey in stg.iScanHotKeyListValue)
                        {
                            XmlElement buttonNode = xDoc.CreateElement("button");
                            buttonNode.SetAttribute("name", hotkey.name);
                            buttonNode.SetAttribute("displayname", hotkey.displayname);
                            buttonNode.SetAttribute("title", hotkey.title);
                            buttonNode.SetAttribute("hotkey", hotkey.hotkey);
                            buttonsNode.AppendChild(buttonNode);
                        }

                        xDoc.Save(xmlFilePath);
                    }
                }
                // Reached only when every pass completed; an exception skips this line and the
                // catch logs the message instead.
                Utils.LogWrite("Upgrade konfiguračního souboru proběhl úspěšně...", _MyClass + "UpgradeConfigFile", Logging.LogSeverity.Info);
            }
            catch (Exception msgEx)
            {
                // Logged and not rethrown; edits saved before the failure stay in the file.
                Utils.LogWrite(msgEx.Message, _MyClass + "UpgradeConfigFile");
            }
            finally
            {
                // Runs after success, after failure and after the early return. For an
                // administrator it removes InstallSettings.ini when present, so a later
                // administrator run with a current version attribute meets the skip condition
                // above. An exception from File.Delete is not caught here and leaves this method.
                if (Utils.IsUserAdministrator()) // při upgradu administrátora: smaž soubor InstallSettings.ini
                {
                    if (File.Exists(InstallSettings))
                    {
                        File.Delete(InstallSettings);
                    }
                }
            }
        }
 
        /// <summary>
        /// Vynuluje to user name a heslo v uživatelském xml file
        /// </summary>
        /// <param name="UserSettings">Cesta uživatelského xml souboru</param>
        public static void VynulovatUserNameHeslo(string UserSettings)
        {
            // Blanks the user name and password in the given file by replacing each element with a
            // new empty one of the same name at the same position; attributes on the old element
            // are not carried over. The parameter shadows the static UserSettings field, so the
            // path passed in is the file edited. A missing file, malformed XML or missing settings
            // section is logged, and the file is left unsaved.
            try
            {
                // vytvor ve workingu xml dokumnet s configem
                xDoc = new XmlDocument();
                // xDoc has to hold this document before CreateSingleElement runs, because that
                // helper builds elements from xDoc and ReplaceChild rejects a node that belongs to
                // another document.
                xDoc.Load(UserSettings);

                // A fresh upSetting is created only to read the section and element names; it
                // overwrites the static Setting field.
                Setting = new upSetting();

                XmlElement stgnode = (XmlElement)xDoc.SelectSingleNode(string.Format("{0}/{1}", CONFIGNODE, Setting.SETTINGS));
                // ReplaceChild keeps the child count and order, so after a replacement index i
                // refers to the new element, and the loop neither skips nor revisits a child.
                // Every matching element is replaced, so two user-name elements would both be
                // blanked.
                for (int i = 0; i < stgnode.ChildNodes.Count; i++)
                {
                    if (stgnode.ChildNodes[i].Name == Setting.iUserName)
                        stgnode.ReplaceChild(CreateSingleElement(stgnode.ChildNodes[i].Name, ""), stgnode.ChildNodes[i]);
                    if (stgnode.ChildNodes[i].Name == Setting.iUserPassword)
                        stgnode.ReplaceChild(CreateSingleElement(stgnode.ChildNodes[i].Name, ""), stgnode.ChildNodes[i]);
                }
                // Saved only when the loop finished without an exception.
                xDoc.Save(UserSettings);
            }
            catch (Exception msgEx)
            {
                Utils.LogWrite(msgEx.Message, _MyClass + "VynulovatUserNameHeslo");
            }
        }

        /// <summary>
        /// Builds an element owned by the current xDoc, with its text set to the given string.
        /// Callers must load their target document into xDoc before calling it.
        /// </summary>
        private static XmlElement CreateSingleElement(string elementName, string innerText)
        {
            XmlElement newElement = xDoc.CreateElement(elementName);
            newElement.InnerText = innerText;
            return newElement;
        }
    }
}
