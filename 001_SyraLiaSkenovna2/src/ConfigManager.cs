/*
 * Loads an XML configuration file into five in-memory dictionaries (admin settings, separators,
 * scanners, releases and profiles) and writes edits back through the same cached XmlDocument to
 * the same file. ReloadConfig resolves and loads the file only on its first successful path, then
 * ReadConfig rebuilds every dictionary in a fixed order. Scanner, release, separator and
 * admin-settings objects are created by reflection from a type name. Scanners and releases may
 * also get a setup object named by a StageSetupInfoAttribute. The Add, Edit and Delete methods
 * find elements by XPath on their key attribute, change xDoc and save it to xmlPath. Most Add and
 * Delete methods then call ReloadConfig so the dictionaries match the file. Errors are mostly
 * logged through Utils.LogWrite or shown in a MessageBox rather than rethrown.
 */
using System;
using System.Collections.Generic;
using System.Windows.Forms;
using System.Xml;
using System.Xml.Serialization;
using System.IO;
using SyraLia.Skenovna2.Settings;

namespace SyraLia.Skenovna2
{
	/// <summary>
	/// Trida pro nacitani konfiguracniho souboru
	/// </summary>
	public class ConfigManager 
	{
		#region Constants
		private const string _cMyClass = "ConfigManager.";

		/// <summary>
		/// Root element name; every absolute XPath below starts with it, e.g.
		/// "configdata/profiles/profile".
		/// </summary>
		private const string ROOTNODE = "configdata";
		/// <summary>
		/// Child element whose text is a type name; the Construct methods prefix it with the
		/// namespace string and resolve it by reflection, so a value of "TScanImageControls"
		/// resolves the type of that name in this namespace.
		/// </summary>
		private const string CLASSNAMENODE = "className";
		#region Profile
		/// <summary>
		/// Profile section names; the other profile children ("releaseKey", "scanerKey",
		/// "separateKey", "shortKey") are written as literals in AddProfileToConfig and
		/// EditProfileInConfig.
		/// </summary>
		private const string PROFILESNODE = "profiles";
		private const string PROFILENODE = "profile";
		private const string PROFILETEMPDIRNODE = "tempPath";
		#endregion

		#region Scanners
		/// <summary>
		/// Scanner element names; ReadScaner, EditScanerInConfig and AddScanerToConfig must use the
		/// same set, or a written entry cannot be read back.
		/// </summary>
		private const string SCANNERSNODE = "scanners";
		private const string SCANNERNODE = "scanner";
		private const string SCANNERDEVICENODE = "device";
		private const string SCANNERSOURCENODE = "source";
		private const string SCANNERPAPERSIZENODE = "paperSize";
		private const string SCANNERRESOLUTIONNODE = "resolution";
		private const string SCANNERCOLORNODE = "color";
		private const string SCANNERPROCESSNODE = "process";
		private const string SCANNERSIDENODE = "side";
		private const string SCANNERSCANPROPERTYSHOWNODE = "scanPropertyShow";
		private const string SCANNERIMPORT = "import";
		private const string SCANNERIMPORTQUALITY = "quality";
		private const string SCANNERIMPORTWATCHFOLDER = "watchFolder";
		private const string SCANNERIMPORTDELETEFILE = "deleteFile";
		private const string SCANNERIMAGEFILETYPE = "imageFileType";
		/// <summary>
		/// RELEASECOMPRESSE has the same text, but each is looked up relative to its own scanner or
		/// release element, so the two never meet.
		/// </summary>
		private const string SCANNERIMAGECOMPRESSE = "compresse"; // pro velka pismena musi byt jednoznacne dany attribut.
		private const string SCANNERIMAGEDETECTBLANKPAGE = "detectBlankPage";
		private const string SCANNERIMAGESENSITIVE = "sensitive";
		private const string SCANNERIMAGEROTATE = "rotate";
        /// <summary>
        /// ReadScaner dereferences each of these flags without a null check, so a scanner element
        /// that lacks any of them is dropped on load.
        /// </summary>
        private const string SCANNERAUTOBRIGHTNESSENABLE = "autoBrightnessEnable";
        private const string SCANNERAUTOCONTRASTENABLE = "autoContrastEnable";
        private const string SCANNERAUTOORIENTATIONENABLE = "autoOrientationEnable";
        private const string SCANNERGRAYSCALEDESKEW = "grayscaleDeskew";
        private const string SCANNERFILLHOLESENABLE = "fillHolesEnable";
        private const string SCANNERIGNOREHOLESENABLE = "ignoreHolesEnable";
        private const string SCANNERDESKEWEDGESENABLE = "deskewEdgesEnable";
        private const string SCANNERDESKEWCONTENTENABLE = "deskewContentEnable";
        private const string SCANNEREDGEFILLENABLE = "edgeFillEnable";
        private const string SCANNERCROPENABLE = "cropEnable";
		private const string SCANNERBLACKBORDER = "blackBorder";
		#endregion

		#region Separates
		/// <summary>
		/// Separator names; ReadSeparate treats all four value elements as optional and substitutes
		/// defaults.
		/// </summary>
		private const string SEPARATESNODE = "separates";
		private const string SEPARATENODE = "separate";
		private const string SEPARATEAREANODE = "area";
		private const string SEPARATEORIENTATION = "orientation";
		private const string SEPARATESEARCHMIRRORED = "searchMirrored";
		private const string SEPARATESEARCHNEGATIVE = "searchNegative";
		#endregion

		#region Releases
		/// <summary>
		/// Release names; ReadRelease requires all of them except the last, which it adds with a
		/// default when absent.
		/// </summary>
		private const string RELEASESNODE = "releases";
		private const string RELEASENODE = "release";
		private const string RELEASESETBATCHSAVE = "setBatchSave";
		private const string RELEASESETPISEMNOSTEC = "setPisemnostEC";
		private const string RELEASEDOCSAVEWITHREPORT = "docSaveWithReport";
		private const string RELEASESETDOKUMENTORIGINAL = "setPuvodOriginal";
		private const string RELEASEDOCTYPENODE = "docType";
		private const string RELEASECOMPRESSE = "compresse"; // pro velka pismena musi byt jednoznacne dany attribut.
		private const string RELEASEDELETEAFTERSAVE = "deleteAfterSave";
		private const string RELEASESHOWSENTTOATHENA = "showSentToAthena";
		#endregion
		#region Settings
		/// <summary>
		/// Admin settings names; "thumbnails" and "documentTree" are handled as literals in
		/// ReadAdminSetting and EditAdminSettingsInConfig.
		/// </summary>
		private const string SETTINGSNODE = "settings";
		private const string SETTINGSAUTHENTICATIONNODE = "authentication";
		private const string SETTINGSSOAPURLNODE = "soapurl";
		private const string SETTINGSBARCODEMASKNODE = "barcodemask";
		private const string SETTINGSNTAUTHENTICATIONNODE = "authenticationNT";
		private const string SETTINGSUSERNAMENODE = "userName";
		private const string SETTINGSUSERPASSWORDNODE = "userPassword";
		private const string SETTINGSUSERREMEMBERNODE = "userRemember";
		private const string SETTINGSUSERPOZICEIDNODE = "userPoziceID";
		/// <summary>
		/// The button list is read with a path relative to the settings element, "buttons/button",
		/// with one button per element.
		/// </summary>
		private const string SETTINGSBUTTONSNODE = "buttons";
		private const string SETTINGSBUTTONNODE = "button";
		private const string SETTINGSHOTKEYINBUTTONNAMENODE = "hotKeyInButtonName";
		private const string SETTINGSHOTKEYINBUTTONTITLENODE = "hotKeyInButtonTitle";
		#endregion
		#endregion
		#region private fields
		/// <summary>
		/// Set once, on the first load, by GetSettingsFileName; every Save call writes to this
		/// path.
		/// </summary>
		private string xmlPath;
		/// <summary>
		/// Cached document; after the first load, ReloadConfig re-parses this in-memory tree rather
		/// than the file. This works because every mutator edits xDoc before saving it.
		/// </summary>
		private XmlDocument xDoc;
		/// <summary>
		/// ReloadConfig replaces these five dictionaries with new instances, so references a caller
		/// got from the properties earlier no longer reflect later reloads.
		/// </summary>
		private ProfilesDictionary profiles;
		private ReleasesDictionary releases;
		private ScanersDictionary scaners;
		private SeparatesDictionary separates;
		private AdminSettingsDictionary adminSettings;
		#endregion
		#region constructor
		/// <summary>
		/// The load happens at construction; load errors are reported inside ReloadConfig and not
		/// thrown, so the dictionaries can be left null or empty.
		/// </summary>
		public ConfigManager()
		{
			ReloadConfig();
		}
		#endregion
		#region public properties

		/// <summary>
		/// Each property returns the instance built by the last ReadConfig; reading does not
		/// trigger a reload.
		/// </summary>
		public ProfilesDictionary Profiles
		{
			get{ return profiles; }
		}

		public ReleasesDictionary Releases
		{
			get{ return releases; }
		}

		public ScanersDictionary Scaners
		{
			get{ return scaners; }
		}

		public SeparatesDictionary Separates
		{
			get{ return separates; }
		}

		public AdminSettingsDictionary AdminSettings
		{
			get{ return adminSettings; }
		}
		#endregion
		#region public methods
		/// <summary>
		/// The first call resolves the path and parses the file; later calls only rebuild the
		/// dictionaries from xDoc, which already holds every saved edit.
		/// </summary>
		public void ReloadConfig()
		{
			try
			{
				// The null check makes loading a one-time step; a later call never re-reads the
				// file from disk.
				if (xDoc == null) 
				{
					// The result is string.Empty when no file exists at the chosen location; Load
					// then throws, and the catch below reports it.
					xmlPath = GetSettingsFileName();
					xDoc = new XmlDocument();
					xDoc.Load(xmlPath);
				}
				// This runs on every call, including after Add and Delete methods that already
				// saved their change to xDoc.
				ReadConfig();
			}
			catch(Exception exc)
			{
				// The error is both logged and shown to the user; the caller is not told of the
				// failure.
				Utils.LogWrite("Chyba při načtení configu: "+exc.Message,"ConfigManager.ReloadConfig");
				MessageBox.Show("Chyba při načtení configu: "+exc.Message);
			}
		}
		#endregion

		#region Private methodss

		/// <summary>
		/// Picks the path by role. Administrators get config.xml in the executing assembly's
		/// folder; other users get SyraLia_Skenovna.xml under Utils.GetAppSettingsPath(). If the
		/// chosen file is missing, or an exception occurs, it returns string.Empty without trying
		/// the other location.
		/// </summary>
		private string GetSettingsFileName()
		{
			try
			{
				if (Utils.IsUserAdministrator())
				{
					// Assembly.Location is the full path of the loaded assembly file;
					// GetDirectoryName strips the file name so config.xml is looked up beside it.
					if (File.Exists(Path.Combine(Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly().Location), "config.xml")))
						return Path.Combine(Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly().Location), "config.xml");
				}
				else
				{
					string userConfigPath = Path.Combine(Utils.GetAppSettingsPath(), "SyraLia_Skenovna.xml");
					if (File.Exists(userConfigPath))
						return userConfigPath;
				}
			}
			catch (Exception ex)
			{
				Utils.LogWrite("Chyba při načtení configu: " + ex.Message, "ConfigManager.GetSettingsFileName");
				MessageBox.Show("Chyba při načtení configu: " + ex.Message);
			}
			// Reached when the file is not found or after an exception; the caller then fails in
			// XmlDocument.Load.
			return string.Empty;

	  }

		/// <summary>
		/// The order matters: ReadProfiles calls SwitchVRStoTWAIN, which looks up each profile's
		/// scanner key in Scaners, so ReadScaners must finish first. Admin settings come first
		/// because they do not depend on the others.
		/// </summary>
		private void ReadConfig()
		{
			Utils.LogWrite("--> Načítání konfigurace...","ConfigManager.ReadConfig",Logging.LogSeverity.Info);
			ReadAdminSettings();
			ReadSeparates();
			ReadScaners();
			ReadReleases();
			ReadProfiles();
			Utils.LogWrite("--> Konfigurace byla úspěšně načtena!","ConfigManager.ReadConfig",Logging.LogSeverity.Info);
		}

		private void ReadProfiles()
		{
			Utils.LogWrite("Načítání kolekce profilů...","ConfigManager.ReadProfiles",Logging.LogSeverity.Info);
			// The profiles element is passed to ProfilesDictionary.ReadProfiles together with this
			// manager, which builds the profile collection.
			profiles = ProfilesDictionary.ReadProfiles(this,(XmlElement)xDoc.SelectSingleNode(string.Format("{0}/{1}",ROOTNODE,PROFILESNODE)));
			// Runs only after profiles and scanners both exist, because it compares them.
			SwitchVRStoTWAIN();
			Utils.LogWrite("Kolekce profilů byla úspěšně načtena!","ConfigManager.ReadProfiles",Logging.LogSeverity.Info);
		}

		/// <summary>
		/// Probes for the VRS control, first the static frmComponents.AxKScan and then a new form's
		/// axKScan1. Only when that fails does it repair profiles. Each profile whose ScanerKey is
		/// not in Scaners is given the key of the first scanner whose type is not
		/// TScanImageControls, and is then rewritten and saved through EditProfileInConfig.
		/// </summary>
		private void SwitchVRStoTWAIN()
		{
			Utils.LogWrite("Kontrola VRS objektu", "ConfigManager.SwitchVRStoTWAIN", Logging.LogSeverity.Info);
			object VRS = null;
			try
			{
                // The static instance is tried first; a new frmComponents is created only if it is
                // null.
                VRS = frmComponents.AxKScan;
                if (VRS == null)
                    VRS = new frmComponents().axKScan1;

				// Throwing here sends control into the repair branch of the catch, the same as
				// when creating the form throws.
				if (VRS == null)
					throw new Exception("Nepodařilo se načíst objekt pro skenováni pomoci VRS. Buď nenainstalován nebo špatně nastaven");
			}
			catch (Exception)
			{
				try
				{
                    foreach (ProfileConfig p in profiles.Values)
                    {
                        // A missing key usually means ReadScaners skipped that scanner, e.g. a
                        // TScanImageControls entry dropped because VRS was unavailable.
                        if (Scaners.GetScanByKey(p.ScanerKey) == null)
                        {
                            foreach (IScan scan in Scaners.Values)
                            {
                                // The test compares the runtime type name as a string, so
                                // subclasses of TScanImageControls still qualify as replacements.
                                if (!scan.GetType().Name.Equals("TScanImageControls"))
                                {
                                    p.ScanerKey = scan.Key;
                                    Utils.LogWrite("V profilu '" + p.Name + "' proběhlo přepínání skeneru z VRS na " + scan.Key, "ConfigManager.SwitchVRStoTWAIN", Logging.LogSeverity.Warning);
                                    // The break keeps the first matching scanner in the
                                    // dictionary's enumeration order; if none matches, ScanerKey
                                    // is left unchanged.
                                    break;
                                }
                            }
                            // This runs whether or not a replacement was found, and each call
                            // saves the whole file.
                            EditProfileInConfig(p);
                        }
                    }
				}
				catch (Exception e)
				{
					// A failure while repairing profiles is only logged; profiles that were
					// already rewritten stay saved.
					Utils.LogWrite(e.Message, "ConfigManager.SwitchVRStoTWAIN");
				}
			}
		}

		/// <summary>
		/// Adds a profile element and makes it the only active one. The children are written in the
		/// fixed order tempPath, releaseKey, scanerKey, separateKey, shortKey. No reload follows,
		/// so Profiles does not contain the new profile until the next ReloadConfig. Errors are
		/// only shown in a MessageBox.
		/// </summary>
		public void AddProfileToConfig(ProfileConfig profile)
		{
			try
			{
				XmlElement xProfiles = (XmlElement)xDoc.SelectSingleNode(string.Format("{0}/{1}",ROOTNODE,PROFILESNODE));
				XmlElement xNewprofile = xDoc.CreateElement(PROFILENODE);
				xNewprofile.SetAttribute("name",profile.Name);
				xNewprofile.SetAttribute("key",profile.Key);
				xNewprofile.SetAttribute("isActive","true");
				// The loop runs before the new element is appended, so resetting isActive to
				// "false" cannot reach the new profile's "true".
				foreach (XmlElement xOther in xProfiles.SelectNodes(PROFILENODE))
					xOther.SetAttribute("isActive","false");

				// The element is attached before its children are added; the DOM accepts either
				// order, and the save below writes the finished tree.
				xProfiles.AppendChild(xNewprofile);
				xNewprofile.AppendChild(CreateSingleElement(PROFILETEMPDIRNODE,profile.TempDir));
				xNewprofile.AppendChild(CreateSingleElement("releaseKey",profile.ReleaseKey));
				xNewprofile.AppendChild(CreateSingleElement("scanerKey",profile.ScanerKey));
				xNewprofile.AppendChild(CreateSingleElement("separateKey",profile.SeparateKey));
				xNewprofile.AppendChild(CreateSingleElement("shortKey",profile.ShortKey));
				// Saving here makes the added profile persistent even though the dictionaries are
				// not rebuilt.
				xDoc.Save(xmlPath);
				Utils.LogWrite("Je založen nový profil: '"+profile.Name+"'", "AddProfileToConfig", Logging.LogSeverity.Info);
			}
			catch(Exception exc)
			{
				MessageBox.Show(exc.Message);
			}
		}

		/// <summary>
		/// Finds the profile by key and sets name and isActive, lowercased so True becomes "true".
		/// Only child elements that already exist are replaced; a missing child is not created.
		/// There is no try/catch, so an unknown key gives a null element and the exception reaches
		/// the caller.
		/// </summary>
		public void EditProfileInConfig(ProfileConfig profile)
		{
			// With key "P1" the query is "configdata/profiles/profile[@key='P1']";
			// SelectSingleNode returns the first match in document order.
			XmlElement xProfile = (XmlElement)xDoc.SelectSingleNode(string.Format("{0}/{1}/{2}[@{3}='{4}']",ROOTNODE,PROFILESNODE,PROFILENODE,"key",profile.Key));
			xProfile.SetAttribute("name",profile.Name);
			xProfile.SetAttribute("isActive",profile.IsActiveProfile.ToString().ToLower());
			// ReplaceChild keeps the node at the same position and the child count unchanged, so
			// index i stays valid while the loop replaces nodes.
			for(int i = 0; i < xProfile.ChildNodes.Count; i++)
			{
				switch (xProfile.ChildNodes[i].Name)
				{
					case PROFILETEMPDIRNODE:
						xProfile.ReplaceChild(CreateSingleElement(xProfile.ChildNodes[i].Name,profile.TempDir),xProfile.ChildNodes[i]);
						break;
					case "releaseKey":
						xProfile.ReplaceChild(CreateSingleElement(xProfile.ChildNodes[i].Name,profile.ReleaseKey),xProfile.ChildNodes[i]);
						break;
					case "scanerKey":
						xProfile.ReplaceChild(CreateSingleElement(xProfile.ChildNodes[i].Name,profile.ScanerKey),xProfile.ChildNodes[i]);
						break;
					case "separateKey":
						xProfile.ReplaceChild(CreateSingleElement(xProfile.ChildNodes[i].Name,profile.SeparateKey),xProfile.ChildNodes[i]);
						break;
					case "shortKey":
						xProfile.ReplaceChild(CreateSingleElement(xProfile.ChildNodes[i].Name,profile.ShortKey),xProfile.ChildNodes[i]);
						break;
				}
			}
			xDoc.Save(xmlPath);
		}

		/// <summary>
		/// Removes the profile element, saves, reloads, and then marks the first remaining profile
		/// active and saves again. If no profile is left, SelectSingleNode returns null and
		/// SetAttribute throws; the MessageBox then appears after the deletion has already been
		/// written.
		/// </summary>
		public void DeleteProfileFromConfig(ProfileConfig profile)
		{
			try
			{
				XmlElement xProfile = (XmlElement)xDoc.SelectSingleNode(string.Format("{0}/{1}/{2}[@{3}='{4}']",ROOTNODE,PROFILESNODE,PROFILENODE,"key",profile.Key));
				xProfile.ParentNode.RemoveChild(xProfile);
				xDoc.Save(xmlPath);
				// The reload rebuilds Profiles so it no longer holds the deleted entry before the
				// active flag is moved.
				ReloadConfig();
				// With no predicate this picks the first profile element in document order.
				xProfile = (XmlElement)xDoc.SelectSingleNode(string.Format("{0}/{1}/{2}",ROOTNODE,PROFILESNODE,PROFILENODE));
				xProfile.SetAttribute("isActive","true");
				xDoc.Save(xmlPath);
				Utils.LogWrite("Je odstraněn profil: '"+profile.Name+"'","DeleteProfileFromConfig", Logging.LogSeverity.Info);
			}
			catch(Exception exc)
			{
				MessageBox.Show(exc.Message);
			}
		}

		/// <summary>
		/// Walks the in-memory profiles dictionary and sets the XML isActive attribute to "true"
		/// only for the matching key and "false" for every other entry. Profile elements present in
		/// the file but absent from the dictionary are not touched. Only the XML attributes are
		/// changed, and the result is saved once.
		/// </summary>
		public void SetActiveProfile(ProfileConfig profile)
		{
			foreach(KeyValuePair<string,ConfigBase> e in profiles)
			{
				XmlElement xProfile = (XmlElement)xDoc.SelectSingleNode(string.Format("{0}/{1}/{2}[@{3}='{4}']",ROOTNODE,PROFILESNODE,PROFILENODE,"key",e.Value.Key));
				if (e.Value.Key == profile.Key)
					xProfile.SetAttribute("isActive","true");
				else
					xProfile.SetAttribute("isActive","false");
			}
			xDoc.Save(xmlPath);
		}

		public void SetDefaultProfile()
		{
		}

		/// <summary>
		/// Probes the VRS control the same way SwitchVRStoTWAIN does but ignores failure, leaving
		/// VRS null. It then builds a new ScanersDictionary from every scanner element, and a
		/// failure in one element is logged without stopping the loop.
		/// </summary>
		private void ReadScaners()
		{
			Utils.LogWrite("Načítání kolekce skenerů...","ConfigManager.ReadScaners",Logging.LogSeverity.Info);
            //VRS
			object VRS = null;
			try
			{
                VRS = frmComponents.AxKScan;
                if (VRS == null)
                    VRS = new frmComponents().axKScan1;

				if (VRS == null)
					throw new Exception("Nepodařilo se načíst objekt pro skenováni pomoci VRS. Buď nenainstalován nebo špatně nastaven");
			}
			catch (Exception)
			{
			}

			// A new dictionary is created on each reload, so entries removed from the XML
			// disappear here as well.
			scaners = new ScanersDictionary();
			foreach(XmlNode xScaner in xDoc.SelectNodes(string.Format("{0}/{1}/{2}",ROOTNODE,SCANNERSNODE,SCANNERNODE)))
			{
                try
				{
					// The setup is read first because ConstructScaner passes it to the scanner's
					// constructor; it may be null.
					IScanSetup stage = ReadScanerSetup(xScaner);
					IScan scaner = ReadScaner(xScaner,stage);
				
					if (scaner != null)
					{
						// The exact-type test skips only TScanImageControls itself; it is kept
						// only when the VRS control was obtained above.
						if (scaner.GetType().Equals(typeof(TScanImageControls)))
						{
							if (VRS != null)
						        scaners.Add(scaner.Key, scaner);
						}
						else
                            scaners.Add(scaner.Key, scaner);
					}

					// The summary is logged even when a TScanImageControls entry was skipped. When
					// ReadScaner returned null, the DisplayName access throws and the catch below
					// logs that exception instead.
					Utils.LogWrite(string.Format("[Skener]: {0} ({1})",scaner.DisplayName,ConvertSkenerSettigsToString(scaner)),"ConfigManager.ReadScaners",Logging.LogSeverity.Info);
				}
				catch(Exception e)
				{
					// A per-element failure only logs, so one bad scanner element does not stop
					// the loading of the rest.
					Utils.LogWrite(e.Message,"ConfigManager.ReadScaners");
				}
			}

			Utils.LogWrite("Kolekce skenerů byla úspěšně načtena!","ConfigManager.ReadScaners",Logging.LogSeverity.Info);
		}

		/// <summary>
		/// Constructs the scanner by reflection, then copies the key and name attributes and the
		/// child element texts. Only paperSize (default "A4"), scanPropertyShow ("0") and rotate
		/// ("0") may be missing. Any other missing child, or a null from ConstructScaner, throws;
		/// the error is shown and null is returned.
		/// </summary>
		private IScan ReadScaner(XmlNode node, IScanSetup rs)
		{
			try
			{
				string className = node.SelectSingleNode(CLASSNAMENODE).InnerText;
				IScan scaner = ConstructScaner(className, rs);

				// XmlElement.GetAttribute returns an empty string, not null, when the attribute is
				// absent, so a scanner without a key gets "".
				scaner.Key = ((XmlElement)node).GetAttribute("key");
				scaner.DisplayName = ((XmlElement)node).GetAttribute("name");
				// Device and the other required children are read by
				// SelectSingleNode(...).InnerText; if the element is missing, SelectSingleNode
				// returns null and the property access throws.
				scaner.Device = node.SelectSingleNode(SCANNERDEVICENODE).InnerText;
				scaner.Source = node.SelectSingleNode(SCANNERSOURCENODE).InnerText;
				// An optional child is looked up twice, once to test for null and once to read its
				// text; absent values fall back to the literal default.
				scaner.PaperSize = node.SelectSingleNode(SCANNERPAPERSIZENODE) != null ? node.SelectSingleNode(SCANNERPAPERSIZENODE).InnerText : "A4";
				scaner.Resolution = node.SelectSingleNode(SCANNERRESOLUTIONNODE).InnerText;
				scaner.Color = node.SelectSingleNode(SCANNERCOLORNODE).InnerText;
				scaner.Process = node.SelectSingleNode(SCANNERPROCESSNODE).InnerText;
				scaner.Side = node.SelectSingleNode(SCANNERSIDENODE).InnerText;
				scaner.ScanPropertyShow = node.SelectSingleNode(SCANNERSCANPROPERTYSHOWNODE) != null ? node.SelectSingleNode(SCANNERSCANPROPERTYSHOWNODE).InnerText : "0";
				scaner.Import = node.SelectSingleNode(SCANNERIMPORT).InnerText;
				scaner.ImportQuality = node.SelectSingleNode(SCANNERIMPORTQUALITY).InnerText;
				scaner.ImportWatchFolder = node.SelectSingleNode(SCANNERIMPORTWATCHFOLDER).InnerText;
				scaner.ImportDeleteFile = node.SelectSingleNode(SCANNERIMPORTDELETEFILE).InnerText;
				scaner.ImageFileType = node.SelectSingleNode(SCANNERIMAGEFILETYPE).InnerText;
				scaner.Compression = node.SelectSingleNode(SCANNERIMAGECOMPRESSE).InnerText;
				scaner.DetectBlankPage = node.SelectSingleNode(SCANNERIMAGEDETECTBLANKPAGE).InnerText;
				scaner.Sensitive = node.SelectSingleNode(SCANNERIMAGESENSITIVE).InnerText;
				scaner.Rotate = node.SelectSingleNode(SCANNERIMAGEROTATE) != null ? node.SelectSingleNode(SCANNERIMAGEROTATE).InnerText : "0";
                scaner.AutoBrightnessEnable = node.SelectSingleNode(SCANNERAUTOBRIGHTNESSENABLE).InnerText;
                scaner.AutoContrastEnable = node.SelectSingleNode(SCANNERAUTOCONTRASTENABLE).InnerText;
                scaner.AutoOrientationEnable = node.SelectSingleNode(SCANNERAUTOORIENTATIONENABLE).InnerText;
                scaner.GrayscaleDeskew = node.SelectSingleNode(SCANNERGRAYSCALEDESKEW).InnerText;
                scaner.FillHolesEnable = node.SelectSingleNode(SCANNERFILLHOLESENABLE).InnerText;
                scaner.IgnoreHolesEnable = node.SelectSingleNode(SCANNERIGNOREHOLESENABLE).InnerText;
                scaner.DeskewEdgesEnable = node.SelectSingleNode(SCANNERDESKEWEDGESENABLE).InnerText;
                scaner.DeskewContentEnable = node.SelectSingleNode(SCANNERDESKEWCONTENTENABLE).InnerText;
                scaner.EdgeFillEnable = node.SelectSingleNode(SCANNEREDGEFILLENABLE).InnerText;
                scaner.CropEnable = node.SelectSingleNode(SCANNERCROPENABLE).InnerText;
				scaner.BlackBorder = node.SelectSingleNode(SCANNERBLACKBORDER).InnerText;
				
				return scaner;
			}
			catch(Exception e)
			{
				MessageBox.Show(e.Message);
				return null;
			}
		}

		/// <summary>
		/// Resolves the type in the assembly that defines IScan, prefixing the namespace string,
		/// and calls its public constructor that takes an IScanSetup. An unknown class is logged
		/// through SupportPlugins and yields null. A type without that constructor gets a null
		/// ConstructorInfo, and Invoke then throws to the caller.
		/// </summary>
		public IScan ConstructScaner(string className, IScanSetup rs)
		{
			Type type = null;

			type = typeof(IScan).Assembly.GetType("SyraLia.Skenovna2." + className);
			if (type == null)
			{
				SupportPlugins.Instance.Log("V konfiguračním souboru skenovny se vyskytl výstup (release), který nemá správně vyplněnou třídu.");
				return null;
			}
			System.Reflection.ConstructorInfo cInfo = type.GetConstructor(new System.Type[] { typeof(IScanSetup) });
			// rs is passed through unchanged, so scanners without a setup class receive null.
			return (IScan)cInfo.Invoke(new object[] { rs });
		}
		
		/// <summary>
		/// Reads the same className as ReadScaner and lets the setup object parse its own data from
		/// the scanner node through InitSetup. It returns null when the type declares no setup. A
		/// missing className element throws into the per-element catch of ReadScaners.
		/// </summary>
		private IScanSetup ReadScanerSetup(XmlNode node)
		{
			string className = node.SelectSingleNode(CLASSNAMENODE).InnerText;
			IScanSetup setup = ConstructScanerSetup(className);
			if (setup == null)
				return null;

			setup.InitSetup(node);

			return setup;
		}
		
		/// <summary>
		/// Returns a new instance of the StageSetupType named by the scanner type's
		/// StageSetupInfoAttribute, using its parameterless constructor. An unknown class or any
		/// other failure is shown in a MessageBox and yields null.
		/// </summary>
		public IScanSetup ConstructScanerSetup(string className)
		{
			try
			{
				Type type = null;

				type = typeof(IScan).Assembly.GetType("SyraLia.Skenovna2." + className);
				if (type == null)
				{
					throw new Exception("Scanner nemá správně vyplněnou třídu.");
				}

				// GetCustomAttributes(type, true) also counts inherited attributes; only a type
				// with exactly one StageSetupInfoAttribute gets a setup object, otherwise the
				// scanner is built with a null setup.
				if (type.GetCustomAttributes(typeof(StageSetupInfoAttribute), true).Length == 1)
					return (IScanSetup)((StageSetupInfoAttribute)type.GetCustomAttributes(true)[1]).StageSetupType.GetConstructor(new Type[] { }).Invoke(new object[] { });
				else
					return null;
			}
			catch (Exception e)
			{
				MessageBox.Show(e.Message);
				return null;
			}
		}
		
		/// <summary>
		/// Builds a one-line log summary of a scanner's settings and skips empty values, e.g.
		/// Device "D1", Source "", PaperSize "A4" gives "[Device]: D1 [PaperSize]:A4". If any
		/// property is null, its Equals call throws; the exception is logged and the text built so
		/// far is returned.
		/// </summary>
		private string ConvertSkenerSettigsToString(IScan scaner)
		{
			string ret = string.Empty;
			
			try
			{
				// Device is the only label written without a leading space; when Device is empty,
				// the string starts with the space from the next label.
				if (!scaner.Device.Equals(string.Empty))
					ret = "[Device]: "+scaner.Device;

				if (!scaner.Source.Equals(string.Empty))
					ret = ret + " [Source]: "+scaner.Source;
                if (!scaner.PaperSize.Equals(string.Empty))
					ret = ret + " [PaperSize]:"+scaner.PaperSize;

				if (!scaner.Resolution.Equals(string.Empty))
					ret = ret+" [Resolution]:"+scaner.Resolution;

				if (!scaner.Color.Equals(string.Empty))
					ret = ret+" [Color]:"+scaner.Color;

				if (!scaner.Process.Equals(string.Empty))
					ret = ret+" [Process]:"+scaner.Process;

				if (!scaner.Side.Equals(string.Empty))
					ret = ret+" [Side]:"+scaner.Side;

				if (!scaner.Resolution.Equals(string.Empty))
					ret = ret+" [Resolution]:"+scaner.Resolution;

				if (!scaner.ScanPropertyShow.Equals(string.Empty))
					ret = ret+" [ScanPropertyShow]:"+scaner.ScanPropertyShow;

				if (!scaner.Import.Equals(string.Empty))
					ret = ret+" [Import]:"+scaner.Import;

				if (!scaner.ImportQuality.Equals(string.Empty))
					ret = ret+" [ImportQuality]:"+scaner.ImportQuality;

				if (!scaner.ImportWatchFolder.Equals(string.Empty))
					ret = ret+" [ImportWatchFolder]:"+scaner.ImportWatchFolder;

				if (!scaner.ImportDeleteFile.Equals(string.Empty))
					ret = ret+" [ImportDeleteFile]:"+scaner.ImportDeleteFile;

				if (!scaner.ImageFileType.Equals(string.Empty))
					ret = ret+" [ImageFileType]:"+scaner.ImageFileType;

				if (!scaner.Compression.Equals(string.Empty))
					ret = ret+" [Compresse]:"+scaner.Compression;

				if (!scaner.DetectBlankPage.Equals(string.Empty))
					ret = ret+" [DetectBlankPage]:"+scaner.DetectBlankPage;

				if (!scaner.Sensitive.Equals(string.Empty))
					ret = ret+" [Sensitive]:"+scaner.Sensitive;

				if (!scaner.Rotate.Equals(string.Empty))
					ret = ret+" [Rotate]:"+scaner.Rotate;

                if (!scaner.AutoBrightnessEnable.Equals(string.Empty))
                    ret = ret + " [AutoBrightnessEnable]:" + scaner.AutoBrightnessEnable;

                if (!scaner.AutoContrastEnable.Equals(string.Empty))
                    ret = ret + " [AutoContrastEnable]:" + scaner.AutoContrastEnable;

                if (!scaner.AutoOrientationEnable.Equals(string.Empty))
                    ret = ret + " [AutoOrientationEnable]:" + scaner.AutoOrientationEnable;

                if (!scaner.GrayscaleDeskew.Equals(string.Empty))
                    ret = ret + " [GrayscaleDeskew]:" + scaner.GrayscaleDeskew;

                if (!scaner.FillHolesEnable.Equals(string.Empty))
                    ret = ret + " [FillHolesEnable]:" + scaner.FillHolesEnable;

                if (!scaner.IgnoreHolesEnable.Equals(string.Empty))
                    ret = ret + " [IgnoreHolesEnable]:" + scaner.IgnoreHolesEnable;

                if (!scaner.DeskewEdgesEnable.Equals(string.Empty))
                    ret = ret + " [DeskewEdgesEnable]:" + scaner.DeskewEdgesEnable;

                if (!scaner.DeskewContentEnable.Equals(string.Empty))
                    ret = ret + " [DeskewContentEnable]:" + scaner.DeskewContentEnable;

                if (!scaner.EdgeFillEnable.Equals(string.Empty))
                    ret = ret + " [EdgeFillEnable]:" + scaner.EdgeFillEnable;

                if (!scaner.CropEnable.Equals(string.Empty))
                    ret = ret + " [CropEnable]:" + scaner.CropEnable;

				if (!scaner.BlackBorder.Equals(string.Empty))
					ret = ret+" [BlackBorder]:"+scaner.BlackBorder;
				
			}
			catch (Exception e)
			{
				Utils.LogWrite(e.Message, "ConfigManager.ConvertSkenerSettigsToString");
			}
			return ret;
		}

		/// <summary>
		/// Finds the scanner element by key, updates the name attribute, and replaces each known
		/// child that already exists with the scanner's current value. Setup data is not rewritten
		/// here, and there is no reload and no try/catch, so an unknown key throws to the caller.
		/// </summary>
		public void EditScanerInConfig(IScan scanner)
		{
			XmlElement xScaner = (XmlElement)xDoc.SelectSingleNode(String.Format("{0}/{1}/{2}[@{3}='{4}']",ROOTNODE,SCANNERSNODE,SCANNERNODE,"key",scanner.Key));
			xScaner.SetAttribute("name",scanner.DisplayName);
			for(int i = 0; i < xScaner.ChildNodes.Count; i++)
			{
				switch(xScaner.ChildNodes[i].Name)
				{
					case CLASSNAMENODE:
						// className is rewritten from the runtime type's simple name, which must
						// stay resolvable in this namespace for ConstructScaner to rebuild it.
						xScaner.ReplaceChild(CreateSingleElement(xScaner.ChildNodes[i].Name,scanner.GetType().Name),xScaner.ChildNodes[i]);
						break;
					case SCANNERDEVICENODE:
						xScaner.ReplaceChild(CreateSingleElement(xScaner.ChildNodes[i].Name,scanner.Device),xScaner.ChildNodes[i]);
						break;
					case SCANNERSOURCENODE:
						xScaner.ReplaceChild(CreateSingleElement(xScaner.ChildNodes[i].Name,scanner.Source),xScaner.ChildNodes[i]);
						break;
					case SCANNERPAPERSIZENODE:						
						xScaner.ReplaceChild(CreateSingleElement(xScaner.ChildNodes[i].Name,scanner.PaperSize),xScaner.ChildNodes[i]);						
						break;
					case SCANNERRESOLUTIONNODE:
						xScaner.ReplaceChild(CreateSingleElement(xScaner.ChildNodes[i].Name,scanner.Resolution),xScaner.ChildNodes[i]);
						break;
					case SCANNERCOLORNODE:
						xScaner.ReplaceChild(CreateSingleElement(xScaner.ChildNodes[i].Name,scanner.Color),xScaner.ChildNodes[i]);
						break;
					case SCANNERPROCESSNODE:
						xScaner.ReplaceChild(CreateSingleElement(xScaner.ChildNodes[i].Name,scanner.Process),xScaner.ChildNodes[i]);
						break;
					case SCANNERSIDENODE:
						xScaner.ReplaceChild(CreateSingleElement(xScaner.ChildNodes[i].Name,scanner.Side),xScaner.ChildNodes[i]);
						break;
					case SCANNERSCANPROPERTYSHOWNODE:
						xScaner.ReplaceChild(CreateSingleElement(xScaner.ChildNodes[i].Name,scanner.ScanPropertyShow),xScaner.ChildNodes[i]);
						break;
					case SCANNERIMPORT:
						xScaner.ReplaceChild(CreateSingleElement(xScaner.ChildNodes[i].Name,scanner.Import),xScaner.ChildNodes[i]);
						break;
					case SCANNERIMPORTQUALITY:
						xScaner.ReplaceChild(CreateSingleElement(xScaner.ChildNodes[i].Name,scanner.ImportQuality),xScaner.ChildNodes[i]);
						break;
					case SCANNERIMPORTWATCHFOLDER:
						xScaner.ReplaceChild(CreateSingleElement(xScaner.ChildNodes[i].Name,scanner.ImportWatchFolder),xScaner.ChildNodes[i]);
						break;
					case SCANNERIMPORTDELETEFILE:
						xScaner.ReplaceChild(CreateSingleElement(xScaner.ChildNodes[i].Name,scanner.ImportDeleteFile),xScaner.ChildNodes[i]);
						break;
					case SCANNERIMAGEFILETYPE:
						xScaner.ReplaceChild(CreateSingleElement(xScaner.ChildNodes[i].Name,scanner.ImageFileType),xScaner.ChildNodes[i]);
						break;
					case SCANNERIMAGECOMPRESSE:
						xScaner.ReplaceChild(CreateSingleElement(xScaner.ChildNodes[i].Name,scanner.Compression),xScaner.ChildNodes[i]);
						break;
					case SCANNERIMAGEDETECTBLANKPAGE:
						xScaner.ReplaceChild(CreateSingleElement(xScaner.ChildNodes[i].Name,scanner.DetectBlankPage),xScaner.ChildNodes[i]);
						break;
					case SCANNERIMAGESENSITIVE:
						xScaner.ReplaceChild(CreateSingleElement(xScaner.ChildNodes[i].Name,scanner.Sensitive),xScaner.ChildNodes[i]);
						break;
					case SCANNERIMAGEROTATE:
						xScaner.ReplaceChild(CreateSingleElement(xScaner.ChildNodes[i].Name,scanner.Rotate),xScaner.ChildNodes[i]);
						break;
                    case SCANNERAUTOBRIGHTNESSENABLE:
                        xScaner.ReplaceChild(CreateSingleElement(xScaner.ChildNodes[i].Name, scanner.AutoBrightnessEnable), xScaner.ChildNodes[i]);
                        break;
                    case SCANNERAUTOCONTRASTENABLE:
                        xScaner.ReplaceChild(CreateSingleElement(xScaner.ChildNodes[i].Name, scanner.AutoContrastEnable), xScaner.ChildNodes[i]);
                        break;
                    case SCANNERAUTOORIENTATIONENABLE:
                        xScaner.ReplaceChild(CreateSingleElement(xScaner.ChildNodes[i].Name, scanner.AutoOrientationEnable), xScaner.ChildNodes[i]);
                        break;
                    case SCANNERGRAYSCALEDESKEW:
                        xScaner.ReplaceChild(CreateSingleElement(xScaner.ChildNodes[i].Name, scanner.GrayscaleDeskew), xScaner.ChildNodes[i]);
                        break;
                    case SCANNERFILLHOLESENABLE:
                        xScaner.ReplaceChild(CreateSingleElement(xScaner.ChildNodes[i].Name, scanner.FillHolesEnable), xScaner.ChildNodes[i]);
                        break;
                    case SCANNERIGNOREHOLESENABLE:
                        xScaner.ReplaceChild(CreateSingleElement(xScaner.ChildNodes[i].Name, scanner.IgnoreHolesEnable), xScaner.ChildNodes[i]);
                        break;
                    case SCANNERDESKEWEDGESENABLE:
                        xScaner.ReplaceChild(CreateSingleElement(xScaner.ChildNodes[i].Name, scanner.DeskewEdgesEnable), xScaner.ChildNodes[i]);
                        break;
                    case SCANNERDESKEWCONTENTENABLE:
                        xScaner.ReplaceChild(CreateSingleElement(xScaner.ChildNodes[i].Name, scanner.DeskewContentEnable), xScaner.ChildNodes[i]);
                        break;
                    case SCANNEREDGEFILLENABLE:
                        xScaner.ReplaceChild(CreateSingleElement(xScaner.ChildNodes[i].Name, scanner.EdgeFillEnable), xScaner.ChildNodes[i]);
                        break;
                    case SCANNERCROPENABLE:
                        xScaner.ReplaceChild(CreateSingleElement(xScaner.ChildNodes[i].Name, scanner.CropEnable), xScaner.ChildNodes[i]);
                        break;
                    case SCANNERBLACKBORDER:
						xScaner.ReplaceChild(CreateSingleElement(xScaner.ChildNodes[i].Name,scanner.BlackBorder),xScaner.ChildNodes[i]);
						break;
				}
			}
			xDoc.Save(xmlPath);
		}
		/// <summary>
		/// Removes the scanner element, saves, logs and reloads. Profiles that still reference the
		/// removed key are not edited here; on reload, SwitchVRStoTWAIN reassigns them only when
		/// the VRS control cannot be obtained.
		/// </summary>
		public void DeleteScannerFromConfig(IScan Scanner)
		{
			try
			{
				XmlElement xScaner = (XmlElement)xDoc.SelectSingleNode(string.Format("{0}/{1}/{2}[@{3}='{4}']",ROOTNODE,SCANNERSNODE,SCANNERNODE,"key",Scanner.Key));
				xScaner.ParentNode.RemoveChild(xScaner);
				xDoc.Save(xmlPath);
				Utils.LogWrite("Je odstraněn scanner: '"+Scanner.DisplayName+"'","DeleteScannerFromConfig", Logging.LogSeverity.Info);
				ReloadConfig();
			}
			catch(Exception exc)
			{
				MessageBox.Show(exc.Message);
			}
		}

		/// <summary>
		/// Appends a scanner element with every child that ReadScaner requires, in a fixed order,
		/// so the entry can be read back. It then lets the setup object add its own data, saves and
		/// reloads. After the reload, a TScanImageControls entry appears in Scaners only if the VRS
		/// control is available.
		/// </summary>
		public void AddScanerToConfig(IScan scaner)
		{
			XmlElement xScaners = (XmlElement)xDoc.SelectSingleNode(string.Format("{0}/{1}",ROOTNODE,SCANNERSNODE));
			XmlElement xNewScaner = xDoc.CreateElement(SCANNERNODE);
			xNewScaner.SetAttribute("key",scaner.Key);
			xNewScaner.SetAttribute("name",scaner.DisplayName);
			xScaners.AppendChild(xNewScaner);
			
			// className stores the simple type name, which ConstructScaner prefixes with the
			// namespace string when it reads the entry back.
			xNewScaner.AppendChild(CreateSingleElement(CLASSNAMENODE,scaner.GetType().Name));
			xNewScaner.AppendChild(CreateSingleElement(SCANNERDEVICENODE,scaner.Device));
			xNewScaner.AppendChild(CreateSingleElement(SCANNERSOURCENODE,scaner.Source));
			xNewScaner.AppendChild(CreateSingleElement(SCANNERPAPERSIZENODE,scaner.PaperSize));
			xNewScaner.AppendChild(CreateSingleElement(SCANNERRESOLUTIONNODE,scaner.Resolution));
			xNewScaner.AppendChild(CreateSingleElement(SCANNERCOLORNODE,scaner.Color));
			xNewScaner.AppendChild(CreateSingleElement(SCANNERPROCESSNODE,scaner.Process));
			xNewScaner.AppendChild(CreateSingleElement(SCANNERSIDENODE,scaner.Side));
			xNewScaner.AppendChild(CreateSingleElement(SCANNERSCANPROPERTYSHOWNODE,scaner.ScanPropertyShow));
			xNewScaner.AppendChild(CreateSingleElement(SCANNERIMPORT,scaner.Import));
			xNewScaner.AppendChild(CreateSingleElement(SCANNERIMPORTQUALITY,scaner.ImportQuality));
			xNewScaner.AppendChild(CreateSingleElement(SCANNERIMPORTWATCHFOLDER,scaner.ImportWatchFolder));
			xNewScaner.AppendChild(CreateSingleElement(SCANNERIMPORTDELETEFILE,scaner.ImportDeleteFile));
			xNewScaner.AppendChild(CreateSingleElement(SCANNERIMAGEFILETYPE,scaner.ImageFileType));
			xNewScaner.AppendChild(CreateSingleElement(SCANNERIMAGECOMPRESSE,scaner.Compression));
			xNewScaner.AppendChild(CreateSingleElement(SCANNERIMAGEDETECTBLANKPAGE,scaner.DetectBlankPage));
			xNewScaner.AppendChild(CreateSingleElement(SCANNERIMAGESENSITIVE,scaner.Sensitive));
			xNewScaner.AppendChild(CreateSingleElement(SCANNERIMAGEROTATE,scaner.Rotate));
            xNewScaner.AppendChild(CreateSingleElement(SCANNERAUTOBRIGHTNESSENABLE, scaner.AutoBrightnessEnable));
            xNewScaner.AppendChild(CreateSingleElement(SCANNERAUTOCONTRASTENABLE, scaner.AutoContrastEnable));
            xNewScaner.AppendChild(CreateSingleElement(SCANNERAUTOORIENTATIONENABLE, scaner.AutoOrientationEnable));
            xNewScaner.AppendChild(CreateSingleElement(SCANNERGRAYSCALEDESKEW, scaner.GrayscaleDeskew));
            xNewScaner.AppendChild(CreateSingleElement(SCANNERFILLHOLESENABLE, scaner.FillHolesEnable));
            xNewScaner.AppendChild(CreateSingleElement(SCANNERIGNOREHOLESENABLE, scaner.IgnoreHolesEnable));
            xNewScaner.AppendChild(CreateSingleElement(SCANNERDESKEWEDGESENABLE, scaner.DeskewEdgesEnable));
            xNewScaner.AppendChild(CreateSingleElement(SCANNERDESKEWCONTENTENABLE, scaner.DeskewContentEnable));
            xNewScaner.AppendChild(CreateSingleElement(SCANNEREDGEFILLENABLE, scaner.EdgeFillEnable));
            xNewScaner.AppendChild(CreateSingleElement(SCANNERCROPENABLE, scaner.CropEnable));
			xNewScaner.AppendChild(CreateSingleElement(SCANNERBLACKBORDER,scaner.BlackBorder));

			// Only scanners that carry a setup object write extra data, under the new scanner
			// element.
			if (scaner.Setup != null)
			{
				scaner.Setup.SaveSetup(xDoc, xNewScaner);
			}
			xDoc.Save(xmlPath);
			Utils.LogWrite("Je založen nový scanner: '"+scaner.DisplayName+"'", "AddScanerToConfig", Logging.LogSeverity.Info);
			// The reload makes the new scanner visible in Scaners without a restart.
			ReloadConfig();
		}
		#endregion

		#region Separates
		/// <summary>
		/// Nacita z konfiguracniho souboru separatory
		/// </summary>
		private void ReadSeparates()
		{
			Utils.LogWrite("Načítání separátorů (oddělovače)...","ConfigManager.ReadSeparates",Logging.LogSeverity.Info);
			// ReadSeparate handles its own errors, so this catch covers the XPath query and the
			// Add calls; an exception there ends the loop and keeps the entries read so far.
			try
			{
				separates = new SeparatesDictionary();
				foreach(XmlNode xSeparate in xDoc.SelectNodes(string.Format("{0}/{1}/{2}",ROOTNODE,SEPARATESNODE,SEPARATENODE)))
				{
					ISeparate separate = ReadSeparate(xSeparate);
					// A null from ReadSeparate means a bad class name or a failed construction,
					// and that element is skipped.
					if (separate != null)
						separates.Add(separate.Key,separate);
				}
				Utils.LogWrite("Separátor (oddělovač) byl úspěšně načten!","ConfigManager.ReadSeparates",Logging.LogSeverity.Info);
			}
			catch(Exception e)
			{
				Utils.LogWrite(e.Message,"ConfigManager.ReadSeparates");
			}
		}

		/// <summary>
		/// Constructs the separator by reflection and copies the key, the name and four optional
		/// values, with defaults "" for area and orientation and "0" for the two search flags. A
		/// missing className element or an unknown class throws here, is logged, and null is
		/// returned.
		/// </summary>
		private ISeparate ReadSeparate(XmlNode node)
		{
			try
			{
				string className = node.SelectSingleNode(CLASSNAMENODE).InnerText;
				ISeparate separate = ConstructSeparate(className);
		
				separate.Key = ((XmlElement)node).GetAttribute("key");
				separate.DisplayName = ((XmlElement)node).GetAttribute("name");
				separate.Area = node.SelectSingleNode(SEPARATEAREANODE) != null ? node.SelectSingleNode(SEPARATEAREANODE).InnerText : "";
				separate.Orientation = node.SelectSingleNode(SEPARATEORIENTATION) != null ? node.SelectSingleNode(SEPARATEORIENTATION).InnerText : "";
				separate.SearchMirroded = node.SelectSingleNode(SEPARATESEARCHMIRRORED) != null ? node.SelectSingleNode(SEPARATESEARCHMIRRORED).InnerText : "0";
				separate.SearchNegative = node.SelectSingleNode(SEPARATESEARCHNEGATIVE) != null ? node.SelectSingleNode(SEPARATESEARCHNEGATIVE).InnerText : "0";
				
				return separate;
			}
			catch(Exception e)
			{
				Utils.LogWrite(e.Message,"ConfigManager.ReadSeparate");
			}
			return null;
		}

		/// <summary>
		/// Separators are built with a parameterless constructor and no setup object. An unknown
		/// class is logged and yields null, and reflection errors are also logged and give null.
		/// </summary>
		public ISeparate ConstructSeparate(string className)
		{
			try
			{
				Type type = null;
		
				type = typeof(ISeparate).Assembly.GetType("SyraLia.Skenovna2." + className);
				if (type == null)
				{
					Utils.LogWrite("V konfiguračním souboru se vyskytl separátor, který nemá správně vyplněnou třídu.","ConfigManager.ConstructSeparate");
					return null;
				}				
				System.Reflection.ConstructorInfo cInfo = type.GetConstructor(new System.Type[] { });
		
				// For a parameterless constructor, Invoke(null) is equivalent to passing an empty
				// argument array.
				return (ISeparate)cInfo.Invoke(null);
			}
			catch(Exception e)
			{
				Utils.LogWrite(e.Message,"ConfigManager.ConstructSeparate");
			}
			return null;
		}

		/// <summary>
		/// Replaces existing children by name, including className from the runtime type. Errors
		/// are only logged, not shown, so the caller cannot tell a failed save from a successful
		/// one.
		/// </summary>
		public void EditSeparateInConfig(ISeparate separate)
		{
			try
			{
				XmlElement xSeparate = (XmlElement)xDoc.SelectSingleNode(String.Format("{0}/{1}/{2}[@{3}='{4}']",ROOTNODE,SEPARATESNODE,SEPARATENODE,"key",separate.Key));
				xSeparate.SetAttribute("name",separate.DisplayName);
				for(int i = 0; i < xSeparate.ChildNodes.Count; i++)
				{
					switch(xSeparate.ChildNodes[i].Name)
					{
						case CLASSNAMENODE:
							xSeparate.ReplaceChild(CreateSingleElement(xSeparate.ChildNodes[i].Name,separate.GetType().Name),xSeparate.ChildNodes[i]);
							break;
						case SEPARATEAREANODE:
							xSeparate.ReplaceChild(CreateSingleElement(xSeparate.ChildNodes[i].Name,separate.Area),xSeparate.ChildNodes[i]);
							break;
						case SEPARATEORIENTATION:
							xSeparate.ReplaceChild(CreateSingleElement(xSeparate.ChildNodes[i].Name,separate.Orientation),xSeparate.ChildNodes[i]);
							break;
						case SEPARATESEARCHMIRRORED:
							xSeparate.ReplaceChild(CreateSingleElement(xSeparate.ChildNodes[i].Name,separate.SearchMirroded),xSeparate.ChildNodes[i]);
							break;
						case SEPARATESEARCHNEGATIVE:
							xSeparate.ReplaceChild(CreateSingleElement(xSeparate.ChildNodes[i].Name,separate.SearchNegative),xSeparate.ChildNodes[i]);
							break;
					}
				}
				xDoc.Save(xmlPath);
			}
			catch(Exception e)
			{
				Utils.LogWrite(e.Message,"ConfigManager.EditSeparateInConfig");
			}
		}
		
		/// <summary>
		/// Removes the separator element by key, saves, logs and reloads. A missing key makes the
		/// element null, and the resulting exception is shown in a MessageBox.
		/// </summary>
		public void DeleteSeparatorFromConfig(ISeparate Separator)
		{
			try
			{
				XmlElement xSeparator = (XmlElement)xDoc.SelectSingleNode(string.Format("{0}/{1}/{2}[@{3}='{4}']",ROOTNODE,SEPARATESNODE,SEPARATENODE,"key",Separator.Key));
				xSeparator.ParentNode.RemoveChild(xSeparator);
				xDoc.Save(xmlPath);
				Utils.LogWrite("Je odstraněn oddělovač: '"+Separator.DisplayName+"'","ConfigManager.DeleteSeparatorFromConfig", Logging.LogSeverity.Info);
				ReloadConfig();
			}
			catch(Exception exc)
			{
				MessageBox.Show(exc.Message);
			}
		}
		
		/// <summary>
		/// Appends the separator with className and its four value elements, then saves and reloads
		/// so Separates contains it.
		/// </summary>
		public void AddSeparateToConfig(ISeparate separate)
		{
			try
			{
				XmlElement xSeparates = (XmlElement)xDoc.SelectSingleNode(string.Format("{0}/{1}",ROOTNODE,SEPARATESNODE));
				XmlElement xNewSeparate = xDoc.CreateElement(SEPARATENODE);
				xNewSeparate.SetAttribute("key",separate.Key);
				xNewSeparate.SetAttribute("name",separate.DisplayName);
				xSeparates.AppendChild(xNewSeparate);
				
				xNewSeparate.AppendChild(CreateSingleElement(CLASSNAMENODE,separate.GetType().Name));
				xNewSeparate.AppendChild(CreateSingleElement(SEPARATEAREANODE,separate.Area));
				xNewSeparate.AppendChild(CreateSingleElement(SEPARATEORIENTATION,separate.Orientation));
				xNewSeparate.AppendChild(CreateSingleElement(SEPARATESEARCHMIRRORED,separate.SearchMirroded));
				xNewSeparate.AppendChild(CreateSingleElement(SEPARATESEARCHNEGATIVE,separate.SearchNegative));
				xDoc.Save(xmlPath);
				Utils.LogWrite("Je založen nový oddělovač: '"+separate.DisplayName+"'", "ConfigManager.AddSeparateToConfig", Logging.LogSeverity.Info);
				ReloadConfig();
			}
			catch(Exception exc)
			{
				MessageBox.Show(exc.Message);
			}
		}
		#endregion

		#region Releases
		/// <summary>
		/// Builds a new ReleasesDictionary, reading the setup object first and then the release for
		/// each element. A per-element failure is logged and the loop continues. Unlike scanners,
		/// releases are not filtered by type.
		/// </summary>
		private void ReadReleases()
		{
			Utils.LogWrite("Načítání kolekce výstupů (release)...","ConfigManager.ReadReleases",Logging.LogSeverity.Info);
			releases = new ReleasesDictionary();
			foreach(XmlNode xRelease in xDoc.SelectNodes(string.Format("{0}/{1}/{2}",ROOTNODE,RELEASESNODE,RELEASENODE)))
			{
				try
				{
					IReleaseSetup stage = ReadReleaseSetup(xRelease);
					IRelease release = ReadRelease(xRelease,stage);
				
					if (release != null)
						releases.Add(release.Key,release);
				}
                catch (Exception e)
				{
					// ToString() is not overridden in this class, so the log source is the full
					// type name of ConfigManager.
					Utils.LogWrite(e.Message, ToString());
				}
			}
			Utils.LogWrite("Kolekce výstupů (release) byla úspěšně načtena!","ConfigManager.ReadReleases",Logging.LogSeverity.Info);
		}

		/// <summary>
		/// Constructs the release and copies the key, the name and seven required children; any
		/// missing one throws, is shown, and gives null. The last child is optional. When it is
		/// absent it gets the value "1" and is appended to the in-memory node, so the next save by
		/// any method writes it to the file.
		/// </summary>
		private IRelease ReadRelease(XmlNode node, IReleaseSetup rs)
		{
			try
			{
				string className = node.SelectSingleNode(CLASSNAMENODE).InnerText;
				IRelease release = ConstructRelease(className, rs);

				release.Key = ((XmlElement)node).GetAttribute("key");
				release.DisplayName = ((XmlElement)node).GetAttribute("name");
				release.SetBatchSave = node.SelectSingleNode(RELEASESETBATCHSAVE).InnerText;
				release.SetPisemnostEC = node.SelectSingleNode(RELEASESETPISEMNOSTEC).InnerText;
				release.DocumentSaveWithReport = node.SelectSingleNode(RELEASEDOCSAVEWITHREPORT).InnerText;
				release.SetDokumentOriginal = node.SelectSingleNode(RELEASESETDOKUMENTORIGINAL).InnerText;
				release.DocumentType = node.SelectSingleNode(RELEASEDOCTYPENODE).InnerText;
				release.Compresse = node.SelectSingleNode(RELEASECOMPRESSE).InnerText;
				release.DeleteAfterSave = node.SelectSingleNode(RELEASEDELETEAFTERSAVE).InnerText;

				//nove attributy bez konverze
				if (node.SelectSingleNode(RELEASESHOWSENTTOATHENA) != null)
					release.ShowSentToAthena = node.SelectSingleNode(RELEASESHOWSENTTOATHENA).InnerText;
				else
				{
					release.ShowSentToAthena = "1";
					// The instance overload creates the element in xDoc, which is the document
					// that owns node.
					node.AppendChild(this.CreateSingleElement(RELEASESHOWSENTTOATHENA, release.ShowSentToAthena));
				}
				
				return release;
			}
			catch(Exception e)
			{
				MessageBox.Show(e.Message);
				return null;
			}
		}

		/// <summary>
		/// Mirrors ConstructScaner: it resolves the class in IRelease's assembly and calls the
		/// constructor that takes an IReleaseSetup. An unknown class is logged through
		/// SupportPlugins and yields null.
		/// </summary>
		public IRelease ConstructRelease(string className, IReleaseSetup rs)
		{
			Type type = null;

			type = typeof(IRelease).Assembly.GetType("SyraLia.Skenovna2." + className);
			if (type == null)
			{
                SupportPlugins.Instance.Log("V konfiguračním souboru skenovny se vyskytl release, který nemá správně vyplněnou třídu.");
			    return null;
			}
			System.Reflection.ConstructorInfo cInfo = type.GetConstructor(new System.Type[] { typeof(IReleaseSetup) });
			return (IRelease)cInfo.Invoke(new object[] { rs });
		}

		/// <summary>
		/// Mirrors ReadScanerSetup: the setup object reads its own data from the release node, and
		/// null is returned when no setup type applies.
		/// </summary>
		private IReleaseSetup ReadReleaseSetup(XmlNode node)
		{
			string className = node.SelectSingleNode(CLASSNAMENODE).InnerText;
			IReleaseSetup setup = ConstructReleaseSetup(className);
			if (setup == null)
				return null;

			setup.InitSetup(node);

			return setup;
		}

		/// <summary>
		/// An unresolved class name throws inside the try; the catch then tries to read the
		/// attributes of the null type, which also throws, so the error is shown and null is
		/// returned.
		/// </summary>
		public IReleaseSetup ConstructReleaseSetup(string className)
		{
			Type type = null;

			type = typeof(IRelease).Assembly.GetType("SyraLia.Skenovna2." + className);
			try
			{
				if (type == null)
				{
					throw new Exception("Release nemá správně vyplněnou třídu.");
				}
				
				// With exactly one StageSetupInfoAttribute, the first entry of the full attribute
				// list is cast and its setup type is instantiated. Any other count yields null.
				if (type.GetCustomAttributes(typeof(StageSetupInfoAttribute), true).Length == 1)
					return (IReleaseSetup)((StageSetupInfoAttribute)type.GetCustomAttributes(true)[0]).StageSetupType.GetConstructor(new Type[] { }).Invoke(new object[] { });
				else
					return null;
			}
			catch (Exception)
			{
				// If that attempt throws, for example because the first attribute is of another
				// type, this retries with the attribute at index 1. A second failure is shown and
				// returns null.
				try
				{
					return (IReleaseSetup)((StageSetupInfoAttribute)type.GetCustomAttributes(true)[1]).StageSetupType.GetConstructor(new Type[] { }).Invoke(new object[] { });
				}
				catch (Exception e)
				{
					MessageBox.Show(e.Message);
					return null;
				}
			}
		}

		/// <summary>
		/// Replaces existing release children by name and then lets the setup object write its data
		/// into the same element. className is not rewritten, and there is no reload and no
		/// try/catch.
		/// </summary>
		public void EditReleaseInConfig(IRelease release)
		{
			XmlElement xRelease = (XmlElement)xDoc.SelectSingleNode(String.Format("{0}/{1}/{2}[@{3}='{4}']",ROOTNODE,RELEASESNODE,RELEASENODE,"key",release.Key));
			xRelease.SetAttribute("name",release.DisplayName);
			for(int i = 0; i < xRelease.ChildNodes.Count; i++)
			{
				switch(xRelease.ChildNodes[i].Name)
				{
					case RELEASESETBATCHSAVE:
						xRelease.ReplaceChild(CreateSingleElement(xRelease.ChildNodes[i].Name,release.SetBatchSave),xRelease.ChildNodes[i]);
						break;
					case RELEASESETPISEMNOSTEC:
						xRelease.ReplaceChild(CreateSingleElement(xRelease.ChildNodes[i].Name,release.SetPisemnostEC),xRelease.ChildNodes[i]);
						break;
					case RELEASEDOCSAVEWITHREPORT:
						xRelease.ReplaceChild(CreateSingleElement(xRelease.ChildNodes[i].Name,release.DocumentSaveWithReport),xRelease.ChildNodes[i]);
						break;
					case RELEASESETDOKUMENTORIGINAL:
						xRelease.ReplaceChild(CreateSingleElement(xRelease.ChildNodes[i].Name,release.SetDokumentOriginal),xRelease.ChildNodes[i]);
						break;
					case RELEASEDOCTYPENODE:
						xRelease.ReplaceChild(CreateSingleElement(xRelease.ChildNodes[i].Name,release.DocumentType),xRelease.ChildNodes[i]);
						break;
					case RELEASECOMPRESSE:
						xRelease.ReplaceChild(CreateSingleElement(xRelease.ChildNodes[i].Name,release.Compresse),xRelease.ChildNodes[i]);
						break;
					case RELEASEDELETEAFTERSAVE:
						xRelease.ReplaceChild(CreateSingleElement(xRelease.ChildNodes[i].Name,release.DeleteAfterSave),xRelease.ChildNodes[i]);
						break;
					case RELEASESHOWSENTTOATHENA:
						xRelease.ReplaceChild(CreateSingleElement(xRelease.ChildNodes[i].Name,release.ShowSentToAthena),xRelease.ChildNodes[i]);
						break;
				}
			}
			// SaveSetup works on the element that already exists, so its handling of data written
			// before is up to the setup implementation.
			if (release.Setup != null)
			{
				release.Setup.SaveSetup(xDoc, xRelease);
			}
			xDoc.Save(xmlPath);
		}

		/// <summary>
		/// Removes the release element by key, saves, logs and reloads; errors are shown in a
		/// MessageBox.
		/// </summary>
		public void DeleteReleaseFromConfig(IRelease Release)
		{
			try
			{
				XmlElement xRelease = (XmlElement)xDoc.SelectSingleNode(string.Format("{0}/{1}/{2}[@{3}='{4}']",ROOTNODE,RELEASESNODE,RELEASENODE,"key",Release.Key));
				xRelease.ParentNode.RemoveChild(xRelease);
				xDoc.Save(xmlPath);
				Utils.LogWrite("Je odstraněn výstup: '"+Release.DisplayName+"'","DeleteReleaseFromConfig", Logging.LogSeverity.Info);
				ReloadConfig();
			}
			catch(Exception exc)
			{
				MessageBox.Show(exc.Message);
			}
		}

		/// <summary>
		/// Appends the release with className and all eight value elements, lets the setup add its
		/// data, then saves and reloads. There is no try/catch, so a missing releases section
		/// throws to the caller.
		/// </summary>
		public void AddReleaseToConfig(IRelease release)
		{
			XmlElement xReleases = (XmlElement)xDoc.SelectSingleNode(string.Format("{0}/{1}",ROOTNODE,RELEASESNODE));
			XmlElement xNewRelease = xDoc.CreateElement(RELEASENODE);
			xNewRelease.SetAttribute("key",release.Key);
			xNewRelease.SetAttribute("name",release.DisplayName);
			xReleases.AppendChild(xNewRelease);
			
			xNewRelease.AppendChild(CreateSingleElement(CLASSNAMENODE,release.GetType().Name));
			xNewRelease.AppendChild(CreateSingleElement(RELEASESETBATCHSAVE,release.SetBatchSave));
			xNewRelease.AppendChild(CreateSingleElement(RELEASESETPISEMNOSTEC,release.SetPisemnostEC));
			xNewRelease.AppendChild(CreateSingleElement(RELEASEDOCSAVEWITHREPORT,release.DocumentSaveWithReport));
			xNewRelease.AppendChild(CreateSingleElement(RELEASESETDOKUMENTORIGINAL,release.SetDokumentOriginal));
			xNewRelease.AppendChild(CreateSingleElement(RELEASEDOCTYPENODE,release.DocumentType));
			xNewRelease.AppendChild(CreateSingleElement(RELEASECOMPRESSE,release.Compresse));
			xNewRelease.AppendChild(CreateSingleElement(RELEASEDELETEAFTERSAVE,release.DeleteAfterSave));
			xNewRelease.AppendChild(CreateSingleElement(RELEASESHOWSENTTOATHENA,release.ShowSentToAthena));
			if (release.Setup != null)
			{
				release.Setup.SaveSetup(xDoc, xNewRelease);
			}
			xDoc.Save(xmlPath);
			Utils.LogWrite("Je založen nový výstup: '"+release.DisplayName+"'", "AddReleaseToConfig", Logging.LogSeverity.Info);
			ReloadConfig();
		}
		#endregion

		#region AdminSettings
		/// <summary>
		/// Reads the admin settings on demand if they were never loaded and returns the entry
		/// stored under "Settings". A failed lookup is logged and shown, and null is returned.
		/// </summary>
		public IAdminSettings GetAdminSettings()
		{
			try
			{
				if (adminSettings == null)
				{
					ReadAdminSettings();
				}
				return adminSettings["Settings"];
			}
			catch(Exception ex)
			{
				Utils.LogWrite(ex.Message,"ConfigManager.GetAdminSettings");
				MessageBox.Show(ex.Message);
			}
			return null;
		}

		/// <summary>
		/// Reads every settings element under the root and stores each one under the fixed key
		/// "Settings", so the configuration is expected to contain a single settings element.
		/// </summary>
		private void ReadAdminSettings()
		{
			try
			{
				adminSettings = new AdminSettingsDictionary();
				Utils.LogWrite("Načítání nastavení...","ConfigManager.ReadAdminSettings",Logging.LogSeverity.Info);
				foreach(XmlNode xSettings in xDoc.SelectNodes(string.Format("{0}/{1}",ROOTNODE,SETTINGSNODE)))
				{
					IAdminSettings settings = ReadAdminSetting(xSettings);
					if (settings != null)
						adminSettings.Add("Settings",settings);
				}
				Utils.LogWrite("Nastavení bylo úspěšně načteno!","ConfigManager.ReadAdminSettings",Logging.LogSeverity.Info);
			}
			catch(Exception e)
			{
				Utils.LogWrite(e.Message,"ConfigManager.ReadAdminSettings");
				MessageBox.Show(e.Message);
			}
		}

		/// <summary>
		/// Creates TAdminSettings by reflection and copies ten required child texts; a missing one
		/// throws into ReadAdminSettings' catch. The buttons come from ReadButtonList. Thumbnails
		/// and DocumentTree use the null-conditional operator and default to "1" when their element
		/// is absent.
		/// </summary>
		private IAdminSettings ReadAdminSetting(XmlNode node)
		{
			// If ConstructAdminSetting returns null, the first property assignment throws, and the
			// error ends up in the caller's MessageBox.
			IAdminSettings settings = ConstructAdminSetting("TAdminSettings");

			settings.Authentication = node.SelectSingleNode(SETTINGSAUTHENTICATIONNODE).InnerText;
			settings.SoapUrl = node.SelectSingleNode(SETTINGSSOAPURLNODE).InnerText;
			settings.BarCodeMask = node.SelectSingleNode(SETTINGSBARCODEMASKNODE).InnerText;
			settings.AuthenticationNT = node.SelectSingleNode(SETTINGSNTAUTHENTICATIONNODE).InnerText;
			settings.UserName = node.SelectSingleNode(SETTINGSUSERNAMENODE).InnerText;
			settings.UserPassword = node.SelectSingleNode(SETTINGSUSERPASSWORDNODE).InnerText;
			settings.UserRemember = node.SelectSingleNode(SETTINGSUSERREMEMBERNODE).InnerText;
			settings.UserPoziceID = node.SelectSingleNode(SETTINGSUSERPOZICEIDNODE).InnerText;

			settings.HotKeyInButtonName = node.SelectSingleNode(SETTINGSHOTKEYINBUTTONNAMENODE).InnerText;
			settings.HotKeyInButtonTitle = node.SelectSingleNode(SETTINGSHOTKEYINBUTTONTITLENODE).InnerText;
			// ReadButtonList returns null on error, so Buttons can be null after a successful read
			// of the other settings.
			settings.Buttons = ReadButtonList(node);
			settings.Thumbnails = node.SelectSingleNode("thumbnails")?.InnerText ?? "1";
			settings.DocumentTree = node.SelectSingleNode("documentTree")?.InnerText ?? "1";

			return settings;
		}

		/// <summary>
		/// Builds a name-keyed button map from the name, displayname, title and hotkey attributes,
		/// with absent attributes read as "". A duplicate name makes Dictionary.Add throw
		/// ArgumentException; the error is logged and null is returned, so the whole list is lost.
		/// </summary>
		private Dictionary<string, TButtonSettings> ReadButtonList(XmlNode SettingsNode)
		{
			try
			{
				Dictionary<string, TButtonSettings> buttons = new Dictionary<string, TButtonSettings>();
				// The relative path "buttons/button" is evaluated from the settings element passed
				// in, not from the document root.
				foreach(XmlNode b in SettingsNode.SelectNodes(string.Format("{0}/{1}",SETTINGSBUTTONSNODE, SETTINGSBUTTONNODE)))
				{
					TButtonSettings button = new TButtonSettings();
					button.Name = ((XmlElement)b).GetAttribute("name");
					button.DisplayName = ((XmlElement)b).GetAttribute("displayname");
					button.Title = ((XmlElement)b).GetAttribute("title");
					button.HotKey = ((XmlElement)b).GetAttribute("hotkey");
					buttons.Add(button.Name,button);
				}
				return buttons;
			}
			catch(Exception e)
			{
				Utils.LogWrite(e.Message,"ConfigManager.ReadButtonList");
			}
			return null;
		}

		/// <summary>
		/// Admin settings classes are resolved in the Settings sub-namespace and built with a
		/// parameterless constructor. An unknown class yields null without a log entry, while
		/// reflection errors are logged.
		/// </summary>
		public IAdminSettings ConstructAdminSetting(string className)
		{
			try
			{
				Type type = null;
		
				type = typeof(IAdminSettings).Assembly.GetType("SyraLia.Skenovna2.Settings." + className);
				if (type == null)
				{
					return null;
				}				
				System.Reflection.ConstructorInfo cInfo = type.GetConstructor(new System.Type[] { });
		
				return (IAdminSettings)cInfo.Invoke(null);
			}
			catch(Exception e)
			{
				Utils.LogWrite(e.Message,"ConfigManager.ConstructAdminSetting");
			}
			return null;
		}

		/// <summary>
		/// Rewrites the settings element from Settings and saves it. Thumbnails and documentTree
		/// are first created empty if absent, so the loop below fills them. Existing buttons are
		/// updated in place by name, and buttons missing from the XML are not added. There is no
		/// try/catch and no reload.
		/// </summary>
		public void EditAdminSettingsInConfig(IAdminSettings Settings)
		{
			XmlElement xSettings = (XmlElement)xDoc.SelectSingleNode(String.Format("{0}/{1}",ROOTNODE,SETTINGSNODE));
			// The empty elements must exist before the loop, because the switch only replaces
			// children that are already present.
			foreach (string name in new string[] { "thumbnails", "documentTree" })
				if (xSettings.SelectSingleNode(name) == null) xSettings.AppendChild(xDoc.CreateElement(name));
			for(int i = 0; i < xSettings.ChildNodes.Count; i++)
			{
				switch(xSettings.ChildNodes[i].Name)
				{
					case SETTINGSAUTHENTICATIONNODE:
						xSettings.ReplaceChild(CreateSingleElement(xSettings.ChildNodes[i].Name,Settings.Authentication),xSettings.ChildNodes[i]);
						break;
					case SETTINGSSOAPURLNODE:
						xSettings.ReplaceChild(CreateSingleElement(xSettings.ChildNodes[i].Name,Settings.SoapUrl),xSettings.ChildNodes[i]);
						break;
					case SETTINGSBARCODEMASKNODE:
						xSettings.ReplaceChild(CreateSingleElement(xSettings.ChildNodes[i].Name,Settings.BarCodeMask),xSettings.ChildNodes[i]);
						break;
					case SETTINGSNTAUTHENTICATIONNODE:
						xSettings.ReplaceChild(CreateSingleElement(xSettings.ChildNodes[i].Name,Settings.AuthenticationNT),xSettings.ChildNodes[i]);
						break;
					case SETTINGSUSERNAMENODE:
						xSettings.ReplaceChild(CreateSingleElement(xSettings.ChildNodes[i].Name,Settings.UserName),xSettings.ChildNodes[i]);
						break;
					case SETTINGSUSERPASSWORDNODE:
						xSettings.ReplaceChild(CreateSingleElement(xSettings.ChildNodes[i].Name,Settings.UserPassword),xSettings.ChildNodes[i]);
						break;
					case SETTINGSUSERREMEMBERNODE:
						xSettings.ReplaceChild(CreateSingleElement(xSettings.ChildNodes[i].Name,Settings.UserRemember),xSettings.ChildNodes[i]);
						break;
					case SETTINGSUSERPOZICEIDNODE:
						xSettings.ReplaceChild(CreateSingleElement(xSettings.ChildNodes[i].Name,Settings.UserPoziceID),xSettings.ChildNodes[i]);
						break;
					case SETTINGSHOTKEYINBUTTONNAMENODE:
						xSettings.ReplaceChild(CreateSingleElement(xSettings.ChildNodes[i].Name,Settings.HotKeyInButtonName),xSettings.ChildNodes[i]);
						break;
					case SETTINGSHOTKEYINBUTTONTITLENODE:
						xSettings.ReplaceChild(CreateSingleElement(xSettings.ChildNodes[i].Name,Settings.HotKeyInButtonTitle),xSettings.ChildNodes[i]);
						break;
					case "thumbnails":
						xSettings.ReplaceChild(CreateSingleElement(xSettings.ChildNodes[i].Name,Settings.Thumbnails),xSettings.ChildNodes[i]);
						break;
					case "documentTree":
						xSettings.ReplaceChild(CreateSingleElement(xSettings.ChildNodes[i].Name,Settings.DocumentTree),xSettings.ChildNodes[i]);
						break;
					case SETTINGSBUTTONSNODE:
						// Buttons is enumerated directly, so a null Buttons, as ReadButtonList can
						// return, throws here.
						foreach(KeyValuePair<string,TButtonSettings> kvp in Settings.Buttons)
						{
							// For a button named "scan", the query is
							// "buttons/button[@name='scan']", relative to the settings element.
							XmlElement b = (XmlElement)xSettings.SelectSingleNode(string.Format("{0}/{1}[@{2}='{3}']",SETTINGSBUTTONSNODE,SETTINGSBUTTONNODE,"name",kvp.Key));
							if (b != null)
							{
								b.SetAttribute("displayname",kvp.Value.DisplayName);
								b.SetAttribute("title",kvp.Value.Title);
								b.SetAttribute("hotkey",kvp.Value.HotKey);
							}
						}
						break;
				}
			}
			xDoc.Save(xmlPath);
		}
		#endregion

		#region Static members
		private XmlElement CreateReleaseElement(ProfileConfig profile)
		{
			return null;
		}

		/// <summary>
		/// Creates elements owned by xDoc, which AppendChild and ReplaceChild on xDoc's nodes
		/// require; XmlDocument rejects nodes created by another document.
		/// </summary>
		private XmlElement CreateSingleElement(string elementName, string innerText)
		{
			XmlElement newElement = xDoc.CreateElement(elementName);
			// Setting InnerText stores the value as text, so XML special characters in a value are
			// escaped on save rather than parsed as markup.
			newElement.InnerText = innerText;
			return newElement;
		}

		/// <summary>
		/// Static variant that takes the document explicitly, for code that has an XmlDocument but
		/// no ConfigManager instance; the same ownership rule applies to the document passed in.
		/// </summary>
		public static XmlElement CreateSingleElement(string elementName, string innerText, XmlDocument xDoc)
		{
			XmlElement newElement = xDoc.CreateElement(elementName);
			newElement.InnerText = innerText;
			return newElement;
		}
		#endregion
	}
}
