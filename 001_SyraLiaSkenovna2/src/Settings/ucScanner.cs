/*
 * Edits the scanner entries held in a ConfigManager from inside the settings form, fills the
 * option lists from the actual device, and writes the chosen values back. InitControl takes the
 * active profile's scanner. LoadScannerCombos lists the classes a new scanner can use.
 * LoadScannerSettings fills the source, resolution and color lists: through the KScan ActiveX
 * control for TScanImageControls, through a temporary IEViewer's TWAIN parameters for TScanTwain,
 * or by handing watch-folder and import scanners to the embedded import control. SetScanerSetings
 * then selects the stored values, so it must run after the lists exist. The fields Scanner, Akce,
 * isSettingsChanged and isScannerConnected carry state between the button and combo handlers, and
 * most paths call the parent frmSettings through Profil().
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using DevExpress.XtraEditors;
using KScanLib;
using HiComponents.IEvolution;
 
namespace SyraLia.Skenovna2.Settings
{
 
	public class ucScanner : UserControl
	{
		#region Declaration
 
		/// <summary>
		/// Prefix for every log source name in this class, combined with the method name, for
		/// example "ucScanner.InitControl".
		/// </summary>
		private const string _cMyClass = "ucScanner.";
		/// <summary>
		/// Assigned only in InitControl; nearly every handler reads it, so InitControl has to run
		/// before the user can click anything.
		/// </summary>
		private ConfigManager Settings;
		/// <summary>
		/// The scanner whose values the controls show and edit. It is replaced on a class change,
		/// on New, Delete and Cancel, after a save in New mode, and from outside through
		/// cmbScanner_SelectedIndexChanged.
		/// </summary>
		public IScan Scanner;
		/// <summary>
		/// True while there are unsaved edits. The radio and combo handlers check it so that they
		/// call CheckOfSettingsChanges(true) only on the first edit, not on every later one.
		/// </summary>
		public bool isSettingsChanged = false;
		/// <summary>
		/// Chooses the Edit or New branch in SetScanerSetings, btnOK_Click and
		/// ControlsForEditOrNewScanner. Only btnNew_Click sets New; saving, deleting and cancelling
		/// set it back to Edit.
		/// </summary>
		private CtlSkenovna2.ProfileAkce Akce = CtlSkenovna2.ProfileAkce.Edit;
 
		/// <summary>
		/// Set by LoadScannerSettings for TScanImageControls and by CreateTWAINDevice. Only the
		/// TScanImageControls Edit branch of SetScanerSetings reads it, to choose between enabling
		/// and clearing the option controls.
		/// </summary>
		private bool isScannerConnected = false;
		/// <summary>
		/// The key of the scanner shown before any New action. btnCancel_Click reloads the scanner
		/// by this key, which discards an unsaved new scanner object.
		/// </summary>
		private string CurrentScannerKey;
 
		private System.ComponentModel.IContainer components = null;
		private DevExpress.XtraEditors.LabelControl lblScannerName;
		private DevExpress.XtraEditors.TextEdit txtScannerName;
		private DevExpress.XtraEditors.LabelControl lblScannerKey;
		private DevExpress.XtraEditors.TextEdit txtScannerKey;
		private DevExpress.XtraEditors.LabelControl lblScannerClass;
		private DevExpress.XtraEditors.PanelControl panComboScannerClass;
		private System.Windows.Forms.ComboBox cmbScannerClass;
		private System.Windows.Forms.Panel panScannerSetup;
		private DevExpress.XtraEditors.SimpleButton btnNew;
		private DevExpress.XtraEditors.SimpleButton btnDelete;
		private DevExpress.XtraEditors.SimpleButton btnOK;
		private DevExpress.XtraEditors.SimpleButton btnSelectDevice;
		private DevExpress.XtraEditors.TextEdit txtDevice;
		private DevExpress.XtraEditors.LabelControl lblColor;
		private DevExpress.XtraEditors.LabelControl lblResolution;
		private DevExpress.XtraEditors.LabelControl lblSource;
		private DevExpress.XtraEditors.LabelControl lblDevice;
		private System.Windows.Forms.GroupBox gbScanSides;
		private System.Windows.Forms.GroupBox gbScanType;
		private DevExpress.XtraEditors.PanelControl panComboColor;
		private DevExpress.XtraEditors.PanelControl panControlResolution;
		private DevExpress.XtraEditors.PanelControl panComboSource;
		private System.Windows.Forms.RadioButton rbTypeBatch;
		private System.Windows.Forms.RadioButton rbTypeSingle;
		private System.Windows.Forms.RadioButton rbSideDuplex;
		private System.Windows.Forms.RadioButton rbSideSingle;
		private System.Windows.Forms.ComboBox cmbColor;
		private System.Windows.Forms.ComboBox cmbResolution;
		private System.Windows.Forms.ComboBox cmbSource;
		private DevExpress.XtraEditors.SimpleButton btnCancel;
		private DevExpress.XtraEditors.TextEdit txtScannerClass;
		private ucScannerImport ucImportSetup;
		private System.Windows.Forms.CheckBox chbScanPropertiesShow;
		private DevExpress.XtraEditors.PanelControl pan_Scanner;
 
		#region ENUMS
 
		/// <summary>
		/// Stored in Scanner.Process as the member name ("Single" or "Batch") via ToString, and
		/// compared back the same way when loading.
		/// </summary>
		public enum ProcessType
		{
			Single,
			Batch
		}
 
		/// <summary>
		/// Stored in Scanner.Side as "SingleSide" or "Duplex". An empty Side is treated as
		/// single-sided when the settings are shown.
		/// </summary>
		public enum Sides
		{
			SingleSide,
			Duplex
		}
 
		#endregion
 
		#endregion
 
		public ucScanner()
		{
			InitializeComponent();
		}
 
		/// <summary>
		/// Returns null when the control is not hosted in frmSettings. Callers call methods on the
		/// result directly, so in that case they throw, and their own catch blocks log the error.
		/// </summary>
		private frmSettings Profil()
		{
			if (ParentForm is frmSettings) return (frmSettings)ParentForm;
			return null;
		}
 
		/// <summary>
		/// The steps run in a fixed order: set the buttons for the current Akce, pick the scanner,
		/// bind the class list, query the device to fill the option lists, refresh the parent's
		/// image setup, and only then select the stored values. Any exception is logged, and the
		/// later steps are skipped.
		/// </summary>
		public void InitControl(ConfigManager xmlConfig)
		{			
			try
			{
				ControlsForEditOrNewScanner();
				Settings = xmlConfig;
				// Looks the scanner up by the active profile's ScanerKey. If the lookup gives
				// null, the next line throws, and the catch below logs it.
				this.Scanner = Settings.Scaners.GetScanByKey(Settings.Profiles.ActiveProfile.ScanerKey);
				this.CurrentScannerKey = this.Scanner.Key;
				LoadScannerCombos();
				LoadScannerSettings(this.Scanner);
				this.Profil().InitImageSetupControl(this.Scanner);
				SetScanerSetings(this.Scanner);
			}
			catch (Exception ex)
			{
				Utils.LogWrite(ex.Message, _cMyClass + "InitControl");
			}
		}
 
		/// <summary>
		/// Binds the class selector. Each item's Value is a scanner type name and its DisplayName
		/// is that class's IClassName, as built by CreateScanerClassesDataSource.
		/// </summary>
		private void LoadScannerCombos()
		{
			try
			{
				CreateScanersDataSource(Settings);
 
				// The members are set before DataSource so the binding uses them immediately.
				// Later code sets and reads SelectedValue as a type name string.
				cmbScannerClass.ValueMember = "Value";
				cmbScannerClass.DisplayMember = "DisplayName";
 
				cmbScannerClass.DataSource = CreateScanerClassesDataSource();
			}
			catch (Exception ex)
			{
				Utils.LogWrite(ex.Message, _cMyClass + "LoadScannerCombos");
			}
		}
 
		/// <summary>
		/// Moves the stored strings of the given scanner into the controls, choosing the branch by
		/// Akce and by the runtime type name. An unknown type, or a null scanner, leaves every
		/// control unchanged. The option lists must already be filled, because the code selects
		/// existing items.
		/// </summary>
		private void SetScanerSetings(IScan Scanner)
		{
			try
			{
				if (Akce == CtlSkenovna2.ProfileAkce.Edit && Scanner != null)
				{
					this.txtScannerName.Text = Scanner.DisplayName;
					this.txtScannerKey.Text = Scanner.Key;
					// Selects the class by type name and copies the shown class text into the
					// read-only text box used in Edit mode.
					cmbScannerClass.SelectedValue = Scanner.GetType().Name;
					this.txtScannerClass.Text = cmbScannerClass.Text;
 
					switch (Scanner.GetType().Name)
					{
						case "TScanImageControls":
 
							this.panScannerSetup.Visible = true;
							this.ucImportSetup.Visible = false;
							this.chbScanPropertiesShow.Visible = false;
 
							// When the last KScan query failed, the else branch below shows the
							// device name but clears and disables every scan option.
							if (isScannerConnected)
							{
								this.txtDevice.Visible = true;
								this.btnSelectDevice.Visible = true;
								this.cmbSource.Enabled = true;
								this.cmbResolution.Enabled = true;
								this.cmbColor.Enabled = true;
 
								this.txtDevice.Text = Scanner.Device;
 
								// Matches the trimmed stored source exactly against each item. If
								// the list has exactly one item and it does not match, that item
								// is selected and also written back to Scanner.Source. Example:
								// items ["Sklo"] and stored "" give selection "Sklo" and Source
								// "Sklo". With two or more items and no match, the selection is
								// left unchanged.
								for (int i = 0; i < this.cmbSource.Items.Count; i++)
								{
									if (Scanner.Source.Trim() == ((string)this.cmbSource.Items[i]))
									{
										this.cmbSource.SelectedItem = this.cmbSource.Items[i];
										break;
									}
									else
									{
										if (this.cmbSource.Items.Count == 1)
										{
											this.cmbSource.SelectedItem = this.cmbSource.Items[0];
											Scanner.Source = (string)this.cmbSource.Items[0];
										}
									}
								}
 
								// An empty stored value falls back to the first item. If the list
								// is empty, Items[0] throws, and the method stops in its catch.
								this.cmbResolution.SelectedItem = (!Scanner.Resolution.Equals("")) ? Scanner.Resolution : this.cmbResolution.Items[0];
								this.cmbColor.SelectedItem = (!Scanner.Color.Equals("")) ? Scanner.Color : this.cmbColor.Items[0];
 
								// A Process equal to "Single" or "Batch" checks the matching
								// radio. Any other non-empty value leaves both radios as they
								// were. An empty value defaults to single.
								if (Scanner.Process != "")
								{
									if (Scanner.Process.Equals(ucScanner.ProcessType.Single.ToString()))
									{
										rbTypeSingle.Checked = true;
										rbTypeBatch.Checked = false;
									}
									if (Scanner.Process.Equals(ucScanner.ProcessType.Batch.ToString()))
									{
										rbTypeSingle.Checked = false;
										rbTypeBatch.Checked = true;
									}
								}
								else
								{
									rbTypeSingle.Enabled = true;
									rbTypeSingle.Checked = true;
									rbTypeBatch.Checked = false;
								}
 
								// Same rule for Side. When it is empty, single-sided is checked
								// and duplex is disabled.
								if (Scanner.Side != "")
								{
									if (Scanner.Side.Equals(ucScanner.Sides.SingleSide.ToString()))
									{
										rbSideSingle.Checked = true;
										rbSideDuplex.Checked = false;
									}
									if (Scanner.Side.Equals(ucScanner.Sides.Duplex.ToString()))
									{
										rbSideSingle.Checked = false;
										rbSideDuplex.Checked = true;
									}
								}
								else
								{
									rbSideSingle.Enabled = true;
									rbSideSingle.Checked = true;
									rbSideDuplex.Checked = false;
									rbSideDuplex.Enabled = false;
								}
							}
							else
							{
								// Not connected: the device name is still shown, but the options
								// are cleared. A later save then reads null from SelectedItem into
								// Source, Resolution and Color.
								this.txtDevice.Text = Scanner.Device;
								rbTypeSingle.Enabled = false;
								rbTypeBatch.Enabled = false;
								rbTypeSingle.Checked = false;
								rbTypeBatch.Checked = false;
								rbSideSingle.Enabled = false;
								rbSideDuplex.Enabled = false;
								rbSideSingle.Checked = false;
								rbSideDuplex.Checked = false;
								cmbSource.Enabled = false;
								cmbResolution.Enabled = false;
								cmbColor.Enabled = false;
								this.cmbSource.Items.Clear();
								this.cmbResolution.Items.Clear();
								this.cmbColor.Items.Clear();
							}
 
							break;
 
						case "TScanTwain":
 
							// TWAIN scanners use the same panel and also show the checkbox for the
							// scanner's own properties dialog. Each list is selected only when it
							// has items, so an empty list never reaches Items[0].
							this.ucImportSetup.Visible = false;
							this.panScannerSetup.Visible = true;
							this.chbScanPropertiesShow.Visible = true;
							this.txtDevice.Text = Scanner.Device;
 
							if (this.cmbSource.Items.Count > 0)
								this.cmbSource.SelectedItem = (Scanner.Source.Equals("")) ? this.cmbSource.Items[0] : Scanner.Source;
 
							if (this.cmbResolution.Items.Count > 0)
								this.cmbResolution.SelectedItem = (!Scanner.Resolution.Equals("")) ? Scanner.Resolution : this.cmbResolution.Items[0];
							if (this.cmbColor.Items.Count > 0)
								this.cmbColor.SelectedItem = (!Scanner.Color.Equals("")) ? Scanner.Color : this.cmbColor.Items[0];
							// ScanPropertyShow is stored as "0" or "1" and converted through Int32
							// to bool, for example "1" gives true. A non-numeric value throws
							// FormatException, which ends the method in the catch.
							this.chbScanPropertiesShow.Checked = ((!Scanner.ScanPropertyShow.Equals("")) ? Convert.ToBoolean(Convert.ToInt32(Scanner.ScanPropertyShow)) : false);
 
							if (!Scanner.Process.Equals(""))
							{
								if (Scanner.Process.Equals(ucScanner.ProcessType.Single.ToString()))
								{
									rbTypeSingle.Checked = true;
									rbTypeBatch.Checked = false;
								}
								if (Scanner.Process.Equals(ucScanner.ProcessType.Batch.ToString()))
								{
									rbTypeSingle.Checked = false;
									rbTypeBatch.Checked = true;
								}
							}
							else
							{
								rbTypeSingle.Enabled = true;
								rbTypeSingle.Checked = true;
								rbTypeBatch.Checked = false;
							}
 
							if (Scanner.Side != "")
							{
								if (Scanner.Side.Equals(ucScanner.Sides.SingleSide.ToString()))
								{
									rbSideSingle.Checked = true;
									rbSideDuplex.Checked = false;
								}
								if (Scanner.Side.Equals(ucScanner.Sides.Duplex.ToString()))
								{
									rbSideSingle.Checked = false;
									rbSideDuplex.Checked = true;
								}
							}
							else
							{
								rbSideSingle.Enabled = true;
								rbSideSingle.Checked = true;
								rbSideDuplex.Checked = false;
								rbSideDuplex.Enabled = false;
							}
							break;
 
						case "TScanImageWatchFolder":
 
							// Watch-folder and import scanners have no scan options. The
							// ucImportSetup control takes the panel's place, and the lists and
							// radios are emptied so nothing stale is saved.
							this.panScannerSetup.Visible = false;
							this.ucImportSetup.Visible = true;
							this.cmbSource.Items.Clear();
							this.cmbResolution.Items.Clear();
							this.cmbColor.Items.Clear();
							rbTypeSingle.Checked = false;
							rbTypeBatch.Checked = false;
							rbSideSingle.Checked = false;
							rbSideDuplex.Checked = false;
							break;
 
						case "TScanImageImport":
 
							this.panScannerSetup.Visible = false;
							this.ucImportSetup.Visible = true;
							this.cmbSource.Items.Clear();
							this.cmbResolution.Items.Clear();
							this.cmbColor.Items.Clear();
							rbTypeSingle.Checked = false;
							rbTypeBatch.Checked = false;
							rbSideSingle.Checked = false;
							rbSideDuplex.Checked = false;
							break;
					}
				}
				else if (Akce == CtlSkenovna2.ProfileAkce.New && Scanner != null)
				{
					// New mode: the values come from a freshly constructed scanner, so the code
					// selects defaults instead of stored strings. The two branches differ in how
					// they treat null values.
					switch (Scanner.GetType().Name)
					{
						case "TScanImageControls":
 
							this.panScannerSetup.Visible = true;
							this.ucImportSetup.Visible = false;
							this.txtDevice.Visible = true;
							this.btnSelectDevice.Visible = true;
							this.cmbSource.Enabled = true;
							this.cmbResolution.Enabled = true;
							this.cmbColor.Enabled = true;
						
							if (this.cmbSource.Items.Count > 0)
								this.cmbSource.SelectedItem = this.cmbSource.Items[0];
							// Unlike the source list, these two lists are not checked for items.
							// An empty list throws here and leaves the rest unset.
							this.cmbResolution.SelectedItem = this.cmbResolution.Items[0];
							this.cmbColor.SelectedItem = this.cmbColor.Items[0];
 
							// "Sklo" forces single processing. "Podavač" enables both choices and
							// follows Scanner.Process, where "" unchecks both. A null or
							// unrecognised value matches no case and leaves the radios unchanged.
							if (((string)this.cmbSource.SelectedItem) == "Sklo")
							{
								this.rbTypeSingle.Checked = true;
								this.rbTypeSingle.Enabled = true;
								this.rbTypeBatch.Checked = false;
							}
							else if (((string)this.cmbSource.SelectedItem) == "Podavač")
							{
								this.rbTypeSingle.Enabled = true;
								this.rbTypeBatch.Enabled = true;
							
								switch (Scanner.Process)
								{
									case "Single":
										this.rbTypeSingle.Checked = true;
										this.rbTypeBatch.Checked = false;
										break;
 
									case "Batch":
										this.rbTypeSingle.Checked = false;
										this.rbTypeBatch.Checked = true;
										break;
 
									case "":
										this.rbTypeSingle.Checked = false;
										this.rbTypeBatch.Checked = false;
										break;
								}
							}

							// Side follows the same rule as process type: "Sklo" forces
							// single-sided, and "Podavač" follows Scanner.Side.
							if (((string)this.cmbSource.SelectedItem) == "Sklo")
							{
								this.rbSideSingle.Checked = true;
							}
							else if (((string)this.cmbSource.SelectedItem) == "Podavač")
							{
								switch (Scanner.Side)
								{
									case "SingleSide":
										this.rbSideSingle.Checked = true;
										this.rbSideDuplex.Checked = false;
										break;
 
									case "Duplex":
										this.rbSideSingle.Checked = false;
										this.rbSideDuplex.Checked = true;
										break;
 
									case "":
										this.rbSideSingle.Checked = false;
										this.rbSideDuplex.Checked = false;
										break;
								}
							}
							break;
 
						case "TScanTwain":
							this.ucImportSetup.Visible = false;
							this.panScannerSetup.Visible = true;
							this.chbScanPropertiesShow.Visible = true;
							// Keeps the current device text when the new scanner has no device, so
							// a name already shown by CreateTWAINDevice stays visible.
							this.txtDevice.Text = ((Scanner.Device != null) && (Scanner.Device != "")) ? Scanner.Device : this.txtDevice.Text;
 
							if (this.cmbSource.Items.Count > 0)
								this.cmbSource.SelectedItem = ((Scanner.Source != null) && (Scanner.Source != "")) ? Scanner.Source : this.cmbSource.Items[0];
							if (this.cmbResolution.Items.Count > 0)
								this.cmbResolution.SelectedItem = ((Scanner.Resolution != null) && (Scanner.Resolution != "")) ? Scanner.Resolution : this.cmbResolution.Items[0];
							if (cmbColor.Items.Count > 0)
								cmbColor.SelectedItem = ((Scanner.Color != null) && (Scanner.Color != "")) ? Scanner.Color : cmbColor.Items[0];
							this.chbScanPropertiesShow.Checked = ((Scanner.ScanPropertyShow != null && Scanner.ScanPropertyShow != "") ? Convert.ToBoolean(Convert.ToInt32(Scanner.ScanPropertyShow)) : false);
						
							if ((Scanner.Process != null) && (Scanner.Process != ""))
							{
								if (Scanner.Process.Equals(ucScanner.ProcessType.Single.ToString()))
								{
									rbTypeSingle.Checked = true;
									rbTypeBatch.Checked = false;
								}
								if (Scanner.Process.Equals(ucScanner.ProcessType.Batch.ToString()))
								{
									rbTypeSingle.Checked = false;
									rbTypeBatch.Checked = true;
								}
							}
							else
							{
								rbTypeSingle.Enabled = true;
								rbTypeSingle.Checked = true;
								rbTypeBatch.Checked = false;
							}
							if ((Scanner.Side != null) && (Scanner.Side != ""))
							{
								if (Scanner.Side.Equals(ucScanner.Sides.SingleSide.ToString()))
								{
									rbSideSingle.Checked = true;
									rbSideDuplex.Checked = false;
								}
								if (Scanner.Side.Equals(ucScanner.Sides.Duplex.ToString()))
								{
									rbSideSingle.Checked = false;
									rbSideDuplex.Checked = true;
								}
							}
							else
							{
								rbSideSingle.Enabled = true;
								rbSideSingle.Checked = true;
								rbSideDuplex.Checked = false;
								rbSideDuplex.Enabled = false;
							}
							break;
 
						case "TScanImageWatchFolder":
							this.panScannerSetup.Visible = false;
							this.ucImportSetup.Visible = true;
							cmbSource.Items.Clear();
							this.cmbResolution.Items.Clear();
							this.cmbColor.Items.Clear();
							rbTypeSingle.Checked = false;
							rbTypeBatch.Checked = false;
							rbSideSingle.Checked = false;
							rbSideDuplex.Checked = false;
							break;
 
						case "TScanImageImport":
							this.panScannerSetup.Visible = false;
							this.ucImportSetup.Visible = true;
							cmbSource.Items.Clear();
							this.cmbResolution.Items.Clear();
							this.cmbColor.Items.Clear();
							rbTypeSingle.Checked = false;
							rbTypeBatch.Checked = false;
							rbSideSingle.Checked = false;
							rbSideDuplex.Checked = false;
							break;
 
						default:
							break;
					}
				}
			}
			catch (Exception ex)
			{
				Utils.LogWrite(ex.Message, _cMyClass + "SetScanerSetings");
			}
		}
 
		/// <summary>
		/// Builds one item per configured scanner, in the order ConfigManager.Scaners enumerates,
		/// pairing its display name with the IScan object itself.
		/// </summary>
		public List<DictionaryComboItem> CreateScanersDataSource(ConfigManager ConfigManager)
		{
			List<DictionaryComboItem> dataSource = new List<DictionaryComboItem>();
 
			foreach (KeyValuePair<string, IScan> kvPair in ConfigManager.Scaners)
			{
				dataSource.Add(new DictionaryComboItem(kvPair.Value.DisplayName, kvPair.Value));
			}
 
			return dataSource;
		}
 
		/// <summary>
		/// Lists the scanner classes found by ScanUtils.ReadScans. Only types that carry an
		/// attribute named ClassInfoAttribute contribute an item, labelled with its IClassName.
		/// TScanImageControls is offered only when the KScan control could be obtained, so a
		/// machine without it cannot pick that class.
		/// </summary>
		public List<DictionaryComboItem> CreateScanerClassesDataSource()
		{
			AxKScanLib.AxKScan axKScan = null;
			try
			{
				// Reads the shared control from frmComponents. If it is null, the code constructs
				// a frmComponents and reads it again. Any exception is ignored, which leaves
				// axKScan null and drops TScanImageControls from the list.
				axKScan = frmComponents.AxKScan;
				if (axKScan == null)
				{
					new frmComponents();
					axKScan = frmComponents.AxKScan;
				}
			}
			catch (Exception)
			{
			};
 
			List<DictionaryComboItem> dataSource = new List<DictionaryComboItem>();
			ScanUtils ScanUtils = new ScanUtils();
			List<Type> TypeList = new List<Type>(ScanUtils.ReadScans());
 
			foreach (Type type in TypeList)
			{
				object[] atts = type.GetCustomAttributes(true);
				for (int i = 0; i < atts.Length; i++)
				{
					// The attribute is matched by class name and only then cast. A type carrying
					// several such attributes would add several items.
					if (atts[i].GetType().Name.Equals("ClassInfoAttribute"))
					{
						string IClassName = ((ClassInfoAttribute)atts[i]).IClassName;
 
						if (type.Name == "TScanImageControls" && axKScan != null)
						{
							dataSource.Add(new DictionaryComboItem(IClassName, type.Name));
						}
						else if (type.Name != "TScanImageControls")
						{
							dataSource.Add(new DictionaryComboItem(IClassName, type.Name));
						}
					}
				}
			}
			return dataSource;
		}
 
		#region METODY PRO NAČTENI SETTING
 
		#region METODY CO VOLAJÍ KONSTRUKTOR
 
		/// <summary>
		/// Fills the option lists for the scanner's type. It returns false only when a
		/// TScanImageControls device fails, and true in every other case, including unknown types
		/// and caught exceptions. The callers shown ignore the result and rely on
		/// isScannerConnected instead.
		/// </summary>
		private bool LoadScannerSettings(IScan Scanner)
		{
			try
			{
				switch (Scanner.GetType().Name)
				{
					case "TScanImageControls":
 
						AxKScanLib.AxKScan axKScan = null;
						try
						{
							axKScan = frmComponents.AxKScan;
							if (axKScan == null)
							{
								new frmComponents();
								axKScan = frmComponents.AxKScan;
							}
 
							// With no device stored, the code first releases any reserved device,
							// then opens the scanner options dialog, reserves the chosen device
							// and stores its alias. The release comes first so that the dialog can
							// switch devices. If axKScan is null here, the first property access
							// throws and the catch reports that the device is not connected.
							if (Scanner.Device == null || Scanner.Device == "")
							{
								if (axKScan.DeviceReserved)
								{
									axKScan.Action = KScanLib.enumAction.aReleaseDevice;
								}
								axKScan.ActiveDevice = KScanLib.enumActiveDevice.adScanner;
								axKScan.ActiveDialog = KScanLib.enumActiveDialog.aotScanOptions;
								axKScan.Action = KScanLib.enumAction.aDialog;
								axKScan.Action = KScanLib.enumAction.aReserveDevice;
								Scanner.Device = axKScan.DeviceAlias;
							}
 
							// Each of these methods does nothing for a null control. So a scanner
							// that already has a device name but no KScan control still ends up
							// marked as connected, with the previous lists left in place.
							CreateVRSScanerSource(axKScan);
							CreateVRSScanerResolution(axKScan);
							CreateVRSScanerColor(axKScan);
							CreateScanningSideMode(axKScan);
						}
						catch (Exception ex)
						{
							Utils.LogWrite(ex.Message, _cMyClass + "LoadScannerSettings");
							MessageBox.Show(ex.Message, "Chyba při inicializaci skeneru", MessageBoxButtons.OK, MessageBoxIcon.Error);
							isScannerConnected = false;
							return false;
						}
						isScannerConnected = true;
						return true;
					case "TScanTwain":
						CreateTWAINDevice(Scanner);
						return true;
					case "TScanImageWatchFolder":
					case "TScanImageImport":
						CreateImportSource(Scanner, this.Akce);
						return true;
					default:
						break;
				}
			}
			catch (Exception ex)
			{
				Utils.LogWrite(ex.Message, _cMyClass + "LoadScannerSettings");
			}
			return true;
		}
 
		/// <summary>
		/// Always offers "Sklo" and "Podavač". A third entry depends on an exact ScanSource value:
		/// 8 adds "Ručně", 4 adds "Panel", and any other value adds nothing more.
		/// </summary>
		private void CreateVRSScanerSource(AxKScanLib.AxKScan axKScan)
		{
			if (axKScan != null)
			{
				this.cmbSource.Items.Clear();
 
				this.cmbSource.Items.Add("Sklo");
				this.cmbSource.Items.Add("Podavač");
 
				if (axKScan.ScanSource == 8)
				{
					this.cmbSource.Items.Add("Ručně");
				}
				if (axKScan.ScanSource == 4)
				{
					this.cmbSource.Items.Add("Panel");
				}
			}
		}
 
		/// <summary>
		/// Each entry is added when ScanDpiCap is at least its threshold, in code order. Example:
		/// 200 gives 100, 150, 200, 240, 300, 400 and 600, but not 360 (needs 1024) or 720 (needs
		/// 2048). A value of 1024 gives 100 through 300, then 360, 400 and 600.
		/// </summary>
		private void CreateVRSScanerResolution(AxKScanLib.AxKScan axKScan)
		{
			if (axKScan != null)
			{
				this.cmbResolution.Items.Clear();
 
				if (axKScan.ScanDpiCap >= 2)
				{
					this.cmbResolution.Items.Add("100");
				}
				if (axKScan.ScanDpiCap >= 4)
				{
					this.cmbResolution.Items.Add("150");
				}
				if (axKScan.ScanDpiCap >= 8)
				{
					this.cmbResolution.Items.Add("200");
				}
				if (axKScan.ScanDpiCap >= 16)
				{
					this.cmbResolution.Items.Add("240");
				}
				if (axKScan.ScanDpiCap >= 32)
				{
					this.cmbResolution.Items.Add("300");
				}
				if (axKScan.ScanDpiCap >= 1024)
				{
					this.cmbResolution.Items.Add("360");
				}
				if (axKScan.ScanDpiCap >= 64)
				{
					this.cmbResolution.Items.Add("400");
				}
				if (axKScan.ScanDpiCap >= 128)
				{
					this.cmbResolution.Items.Add("600");
				}
				if (axKScan.ScanDpiCap >= 2048)
				{
					this.cmbResolution.Items.Add("720");
				}
			}
		}
 
		/// <summary>
		/// Thresholds are tested in order. Example: 10 gives "Černobílé", "Barevně" and "Stupně
		/// šedi (256)", and 16 or more adds "Stupně šedi (16)". A value below 1 leaves the list
		/// empty.
		/// </summary>
		private void CreateVRSScanerColor(AxKScanLib.AxKScan axKScan)
		{
			if (axKScan != null)
			{
				this.cmbColor.Items.Clear();
 
				if (axKScan.ScanColorModeCap >= 1)
				{
					this.cmbColor.Items.Add("Černobílé");
				}
				if (axKScan.ScanColorModeCap >= 2)
				{
					this.cmbColor.Items.Add("Barevně");
				}
				if (axKScan.ScanColorModeCap >= 8)
				{
					this.cmbColor.Items.Add("Stupně šedi (256)");
				}
				if (axKScan.ScanColorModeCap >= 16)
				{
					this.cmbColor.Items.Add("Stupně šedi (16)");
				}
			}
		}
 
		/// <summary>
		/// Single-sided is always enabled, and duplex only when the device reports duplex
		/// capability. The Checked states are left for SetScanerSetings to set.
		/// </summary>
		private void CreateScanningSideMode(AxKScanLib.AxKScan axKScan)
		{
			if (axKScan != null)
			{
				if (axKScan.ScanDuplexCap)
				{
					this.rbSideSingle.Enabled = true;
					this.rbSideDuplex.Enabled = true;
				}
				else
				{
					this.rbSideSingle.Enabled = true;
					this.rbSideDuplex.Enabled = false;
				}
			}
		}
 
		/// <summary>
		/// Empties all three lists and unchecks and disables all four radios.
		/// </summary>
		private void ClearVRSScanerAllControls()
		{
			this.cmbSource.Items.Clear();
			this.cmbResolution.Items.Clear();
			this.cmbColor.Items.Clear();
 
			this.rbTypeSingle.Checked = false;
			this.rbTypeBatch.Checked = false;
			this.rbSideSingle.Checked = false;
			this.rbSideDuplex.Checked = false;
			this.rbTypeSingle.Enabled = false;
			this.rbTypeBatch.Enabled = false;
			this.rbSideSingle.Enabled = false;
			this.rbSideDuplex.Enabled = false;
		}
 
		/// <summary>
		/// Queries TWAIN through a temporary IEViewer. A stored device name is selected by name.
		/// Otherwise the user is asked to pick a source, and if they cancel, the method returns
		/// before any list is rebuilt.
		/// </summary>
		public void CreateTWAINDevice(IScan Scanner)
		{
			try
			{
				IEViewer IEViewer = new IEViewer();
 
				if (Scanner.Device != null && Scanner.Device != "")
				{
					IEViewer.Image.TWainParams.SelectSourceByName(Scanner.Device);
					this.txtDevice.Text = Scanner.Device;
				}
				else
				{
					if (IEViewer.Image.SelectTWainSource())
					{
						// ActiveSource is an index into Sources, so this stores the chosen
						// source's name.
						Scanner.Device = IEViewer.Image.TWainParams.Sources[IEViewer.Image.TWainParams.ActiveSource];
						this.txtDevice.Text = Scanner.Device;
					}
					else
					{
						return;
					}
				}
 
				// "Podavač" is offered only when duplex is supported. The same flag enables or
				// disables both radio groups as a whole.
				this.cmbSource.Items.Clear();
				this.cmbSource.Items.Add("Sklo");
				if (IEViewer.Image.TWainParams.DuplexSupported)
					this.cmbSource.Items.Add("Podavač");
				this.gbScanSides.Enabled = IEViewer.Image.TWainParams.DuplexSupported;
				this.gbScanType.Enabled = IEViewer.Image.TWainParams.DuplexSupported;
 
				this.cmbResolution.Items.Clear();
				// The list is built from the maximum of the resolution range. Example: RangeMax
				// 600 gives 100, 200, 240, 300, 400 and 600. Unlike the KScan list, 150 is never
				// offered here.
				if (IEViewer.Image.TWainParams.XResolution.RangeMax >= 100) this.cmbResolution.Items.Add("100");
				if (IEViewer.Image.TWainParams.XResolution.RangeMax >= 200) this.cmbResolution.Items.Add("200");
				if (IEViewer.Image.TWainParams.XResolution.RangeMax >= 240) this.cmbResolution.Items.Add("240");
				if (IEViewer.Image.TWainParams.XResolution.RangeMax >= 300) this.cmbResolution.Items.Add("300");
				if (IEViewer.Image.TWainParams.XResolution.RangeMax >= 400) this.cmbResolution.Items.Add("400");
				if (IEViewer.Image.TWainParams.XResolution.RangeMax >= 600) this.cmbResolution.Items.Add("600");
				if (IEViewer.Image.TWainParams.XResolution.RangeMax >= 720) this.cmbResolution.Items.Add("720");
				if (IEViewer.Image.TWainParams.XResolution.RangeMax >= 1200) this.cmbResolution.Items.Add("1200");
 
				// If the range gave nothing (a maximum below 100), the driver's own list of
				// discrete resolutions is used. If that is empty too, a fixed default list is used
				// and a warning is logged.
				if (this.cmbResolution.Items.Count == 0 && IEViewer.Image.TWainParams.XResolution.Count > 0)
				{
					for (int i = 0; i <= IEViewer.Image.TWainParams.XResolution.Count - 1; i++)
					{
						this.cmbResolution.Items.Add(Convert.ToString(IEViewer.Image.TWainParams.XResolution[i]));
					}
				}
 
				if (this.cmbResolution.Items.Count == 0)
				{
					this.cmbResolution.Items.Add("100");
					this.cmbResolution.Items.Add("200");
					this.cmbResolution.Items.Add("240");
					this.cmbResolution.Items.Add("300");
					this.cmbResolution.Items.Add("400");
					Utils.LogWrite("Ovladač skeneru nevrací seznam podporovaných rozlišení. Byl nastaven výchozí seznam rozlišení skenovaní ", _cMyClass + "CreateTWAINDevice", Logging.LogSeverity.Warning);
				}
 
				this.cmbColor.Items.Clear();
 
				// Only the black-and-white, grayscale and RGB pixel types add entries, in the
				// driver's order. If the driver reports only other types, the list stays empty,
				// because the default list is used only when the driver reports no pixel types at
				// all.
				if (IEViewer.Image.TWainParams.PixelType.Count > 0)
				{
					for (int i = 0; i <= IEViewer.Image.TWainParams.PixelType.Count - 1; i++)
					{
						if (IEViewer.Image.TWainParams.PixelType[i] == TWainParams.TW_BlackWhite) this.cmbColor.Items.Add("Černobílé");
						if (IEViewer.Image.TWainParams.PixelType[i] == TWainParams.TW_GrayScale) this.cmbColor.Items.Add("Stupně šedi (256)");
						if (IEViewer.Image.TWainParams.PixelType[i] == TWainParams.TW_RGB) this.cmbColor.Items.Add("Barevně");
					}
				}
				else
				{
					this.cmbColor.Items.Add("Černobílé");
					this.cmbColor.Items.Add("Stupně šedi (256)");
					this.cmbColor.Items.Add("Barevně");
					Utils.LogWrite("Ovladač skeneru nevrací seznam podporovaných barev. Byl nastaven výchozí seznam barev skenovaní ", _cMyClass + "CreateTWAINDevice", Logging.LogSeverity.Warning);
				}
				if (IEViewer != null)
				{
					IEViewer.Dispose();
					IEViewer = null;
				}
			}
			catch (Exception ex)
			{
				Utils.LogWrite(ex.Message, _cMyClass + "CreateTWAINDevice");
				isScannerConnected = false;
			}
			isScannerConnected = true;
		}
 
		/// <summary>
		/// Hands the scanner and the current action to the embedded import control, which fills its
		/// own fields.
		/// </summary>
		public void CreateImportSource(IScan ImportSetup, CtlSkenovna2.ProfileAkce Akce)
		{
			try
			{
				this.ucImportSetup.InitSetup(ImportSetup, Akce);
			}
			catch (Exception ex)
			{
				Utils.LogWrite(ex.Message, _cMyClass + "cmbScanner_SelectedIndexChanged");
			}
		}
 
		#endregion
 
		#endregion
 
		#region EVENTY
 
		/// <summary>
		/// Called from outside with the scanner of the profile selected there. The reference check
		/// skips the reload when the same object is passed again. The device text is cleared before
		/// loading so that a TWAIN scanner with no device does not keep the previous name.
		/// </summary>
		public void cmbScanner_SelectedIndexChanged(IScan ProfileScanner)
		{
			try
			{
				if (ProfileScanner != this.Scanner) // Změna scanneru na profilu, který je vybrán
				{
					this.Scanner = ProfileScanner;
					this.CurrentScannerKey = ProfileScanner.Key;
					this.txtDevice.Text = string.Empty;
					LoadScannerSettings(Scanner);
					this.Profil().InitImageSetupControl(Scanner);
					SetScanerSetings(Scanner);
				}
			}
			catch (Exception ex)
			{
				Utils.LogWrite(ex.Message, _cMyClass + "cmbScanner_SelectedIndexChanged");
			}
		}
 
		/// <summary>
		/// OK and Cancel are enabled first so that a device change can be saved or discarded. For
		/// TWAIN, cancelling the picker returns early, and the finally still ends the busy state.
		/// For KScan, the device is released, the options dialog is shown, the device is reserved
		/// if it is free, and its alias is stored. Any other type skips straight to reloading the
		/// lists and selections.
		/// </summary>
		private void btnSelectDevice_Click(object sender, EventArgs e)
		{
			try
			{
				this.btnOK.Enabled = true;
				this.btnCancel.Enabled = true;
 
				if (this.Scanner.GetType().Equals(typeof(TScanTwain)))
				{
					Utils.StartWork();
					IEViewer IEViewer = new IEViewer();
					if (IEViewer.Image.SelectTWainSource())
					{
						Scanner.Device = IEViewer.Image.TWainParams.Sources[IEViewer.Image.TWainParams.ActiveSource];
						this.txtDevice.Text = Scanner.Device;
						IEViewer.Dispose();
					}
					else
					{
						IEViewer.Dispose();
						return;
					}
				}
				else if (Scanner.GetType().Equals(typeof(TScanImageControls)))
				{
					AxKScanLib.AxKScan axKScan = null;
					try
					{
						axKScan = frmComponents.AxKScan;
						if (axKScan == null)
						{
							new frmComponents();
							axKScan = frmComponents.AxKScan;
						}
					}
					catch
					{ };
 
					Utils.StartWork();
					if (axKScan.DeviceReserved)
					{
						axKScan.Action = KScanLib.enumAction.aReleaseDevice;
					}
					axKScan.ActiveDevice = KScanLib.enumActiveDevice.adScanner;
					axKScan.ActiveDialog = KScanLib.enumActiveDialog.aotScanOptions;
					axKScan.Action = KScanLib.enumAction.aDialog;
					Utils.EndWork();
 
					Utils.StartWork();
					if (!axKScan.DeviceReserved)
					{
						axKScan.Action = KScanLib.enumAction.aReserveDevice;
					}
					this.Scanner.Device = axKScan.DeviceAlias;
					Utils.StartWork();
				}
				LoadScannerSettings(Scanner);
				SetScanerSetings(Scanner);
			}
			catch (Exception ex)
			{
				Utils.LogWrite(ex.Message, _cMyClass + "btnSelectDevice_Click");
				MessageBox.Show(ex.Message, "Chyba připojení", MessageBoxButtons.OK, MessageBoxIcon.Error);
			}
			finally
			{
				Utils.EndWork();
			}
		}
 
		private void cmbScannerClass_SelectedIndexChanged(object sender, EventArgs e)
		{
			try
			{
				// Focused filters out the index changes caused by data binding in
				// LoadScannerCombos. Only a user's pick constructs a new scanner of the chosen
				// class and reloads the option lists for it.
				if (((ComboBox)sender).Focused)
				{
					CreateScanneFromScannerClass(((string)this.cmbScannerClass.SelectedValue));
					LoadScannerSettings(Scanner);
					SetScanerSetings(Scanner);
					Utils.LogWrite("Vybraná třída scanneru: " + ((string)this.cmbScannerClass.SelectedValue), _cMyClass + "cmbScannerClass_SelectedIndexChanged", Logging.LogSeverity.Info);
				}
			}
			catch (Exception ex)
			{
				Utils.LogWrite(ex.Message, _cMyClass + "cmbScannerClass_SelectedIndexChanged");
			}
		}
 
		private void cmbImportType_SelectedIndexChanged(object sender, EventArgs e)
		{
			try
			{
				// Only a change made by the user marks the settings as changed.
				if (((ComboBox)sender).Focused)
				{
					CheckOfSettingsChanges(true);
				}
			}
			catch (Exception ex)
			{
				Utils.LogWrite(ex.Message, _cMyClass + "cmbImportType_SelectedIndexChanged");
			}
		}
 
		/// <summary>
		/// The order matters. Switching to New, then calling ControlsForEditOrNewScanner, clears
		/// the name and key and shows the class selector. The scanner is then built from the class
		/// currently selected there. The new object is not added to the configuration until
		/// btnOK_Click.
		/// </summary>
		private void btnNew_Click(object sender, EventArgs e)
		{
			try
			{
				Utils.LogWrite("Přidávám Scanner", _cMyClass + "btnNew_Click", Logging.LogSeverity.Info);
				this.Akce = CtlSkenovna2.ProfileAkce.New;
				ControlsForEditOrNewScanner();
				CheckOfSettingsChanges(true);
				CreateScanneFromScannerClass(((string)this.cmbScannerClass.SelectedValue));
				LoadScannerSettings(Scanner);
				SetScanerSetings(Scanner);
				this.txtScannerName.Focus();
			}
			catch (Exception ex)
			{
				Utils.LogWrite(ex.Message, _cMyClass + "btnNew_Click");
			}
		}
 
		private void CreateScanneFromScannerClass(string className)
		{
			try
			{
				// The setup object is built first and passed to the scanner constructor. If either
				// step fails, the failure is logged and Scanner keeps its previous object.
				IScanSetup newScanerSetup = Settings.ConstructScanerSetup(className);
				Scanner = Settings.ConstructScaner(className, newScanerSetup);
			}
			catch (Exception ex)
			{
				Utils.LogWrite(ex.Message, "cProc");
			}
		}
 
		private void btnDelete_Click(object sender, EventArgs e)
		{
			// StartWork is paired with the EndWork in finally, which also runs on the early return
			// when the user answers No.
			Utils.StartWork();
			Utils.LogWrite("Odstraňují scanner", _cMyClass + "btnDelete_Click", Logging.LogSeverity.Info);
			try
			{
				// Deletion is refused when only one scanner is configured, so the configuration
				// always keeps at least one.
				if (Settings.Scaners.Count > 1)
				{
					if (MessageBox.Show("Opravdu si přejete odstranit '" + Scanner.DisplayName + "' ?", "Informace", MessageBoxButtons.YesNo, MessageBoxIcon.Information) == DialogResult.No)
					{
						return;
					}
					Akce = CtlSkenovna2.ProfileAkce.Edit;
					string OldScannerKey = Scanner.Key;
 
					Settings.DeleteScannerFromConfig(Scanner);
					LoadScannerCombos();
					// The loop breaks after its first pass, so it takes the first remaining
					// scanner in enumeration order. That scanner then replaces the deleted one in
					// every profile.
					foreach (IScan item in Settings.Scaners.Values)
					{
						Scanner = item;
						break;
					}
					this.ChangeScanKeyInProfileAfterRemoveScanner(OldScannerKey, Scanner.Key);
					LoadScannerSettings(Scanner);
					this.SetScanerSetings(Scanner);
					this.ControlsForEditOrNewScanner();
					this.CheckOfSettingsChanges(false);
				}
				else
				{
					MessageBox.Show("Aplikace musí mít alespoň jeden scanner!", "Informace", MessageBoxButtons.OK, MessageBoxIcon.Information);
				}
			}
			catch (Exception ex)
			{
				Utils.LogWrite(ex.Message, _cMyClass + "btnDelete_Click");
			}
			finally
			{
				Utils.EndWork();
			}
		}
 
		/// <summary>
		/// Metoda ktorá mení v profilu key pri odstránení skenu
		/// </summary>
		private void ChangeScanKeyInProfileAfterRemoveScanner(string oldKey, string newKey)
		{
			try
			{
				// Each profile that pointed at the deleted key is switched to the replacement and
				// saved through EditProfileInConfig. Profiles with other keys are left untouched.
				foreach (ProfileConfig profile in Settings.Profiles.Values)
				{
					if (profile.ScanerKey == oldKey)
					{
						profile.ScanerKey = newKey;
						Settings.EditProfileInConfig(profile);
					}
				}
			}
			catch (Exception ex)
			{
				Utils.LogWrite(ex.Message, _cMyClass + "ChangeScannerAfterRemove");
			}
		}
 
		private void btnOK_Click(object sender, EventArgs e)
		{
			Utils.StartWork();
			Utils.LogWrite("Ukládám změny nastavení scanneru", _cMyClass + "btnOK_Click", Logging.LogSeverity.Info);
			try
			{
				// In Edit mode the control values are written into the existing Scanner object,
				// including the key from its read-only box. In New mode, name and key are
				// validated and the object is added to the configuration. In both modes the
				// parent's image setup is then refreshed and the buttons are reset.
				switch (this.Akce)
				{
					case CtlSkenovna2.ProfileAkce.Edit:
 
						this.Scanner.DisplayName = this.txtScannerName.Text;
						this.Scanner.Key = this.txtScannerKey.Text;
						this.Scanner.Device = this.txtDevice.Text;
						this.Scanner.Source = (string)this.cmbSource.SelectedItem;
						this.Scanner.Resolution = (string)this.cmbResolution.SelectedItem;
						this.Scanner.Color = (string)this.cmbColor.SelectedItem;
						this.Scanner.ScanPropertyShow = Convert.ToString(Convert.ToInt32(this.chbScanPropertiesShow.Checked));
						this.ScannerSetCompresse((string)this.cmbColor.SelectedItem);
						this.Scanner.Import = this.ucImportSetup.Import;
						this.Scanner.ImportQuality = this.ucImportSetup.ImportQuality;
						this.Scanner.ImportWatchFolder = this.ucImportSetup.ImportWatchFolder;
						this.Scanner.ImportDeleteFile = this.ucImportSetup.ImportDeleteFile;
 
						// In Edit mode, when neither radio is checked, Process and Side keep their
						// old values. The New branch sets them to "" instead.
						if (this.rbTypeSingle.Checked) this.Scanner.Process = Convert.ToString(ucScanner.ProcessType.Single);
						else if (this.rbTypeBatch.Checked) this.Scanner.Process = Convert.ToString(ucScanner.ProcessType.Batch);
 
						if (this.rbSideSingle.Checked) this.Scanner.Side = Convert.ToString(ucScanner.Sides.SingleSide);
						else if (this.rbSideDuplex.Checked) this.Scanner.Side = Convert.ToString(ucScanner.Sides.Duplex);
						break;
 
					case CtlSkenovna2.ProfileAkce.New:
 
						// A failed check returns before the reset after the switch, so New mode
						// and its enabled buttons stay in place for correction. The finally still
						// ends the busy state.
						if (!CorrectField()) return;
						if (!UniqueScannerKey(this.txtScannerKey.Text)) return;
 
						string newScannerKey = this.txtScannerKey.Text;
						this.Scanner.DisplayName = this.txtScannerName.Text;
						this.Scanner.Key = newScannerKey;
						this.Scanner.Device = this.txtDevice.Text;
						this.Scanner.Source = (string)this.cmbSource.SelectedItem;
						this.Scanner.Resolution = (string)this.cmbResolution.SelectedItem;
						this.Scanner.Color = (string)this.cmbColor.SelectedItem;
						this.Scanner.ScanPropertyShow = Convert.ToString(Convert.ToInt32(this.chbScanPropertiesShow.Checked));
						this.ScannerSetCompresse((string)this.cmbColor.SelectedItem);
						this.Scanner.Import = this.ucImportSetup.Import;
						this.Scanner.ImportQuality = this.ucImportSetup.ImportQuality;
						this.Scanner.ImportWatchFolder = this.ucImportSetup.ImportWatchFolder;
						this.Scanner.ImportDeleteFile = this.ucImportSetup.ImportDeleteFile;
						if ((!this.rbTypeSingle.Checked) && (!this.rbTypeBatch.Checked)) this.Scanner.Process = "";
						if (this.rbTypeSingle.Checked) this.Scanner.Process = Convert.ToString(ucScanner.ProcessType.Single);
						if (this.rbTypeBatch.Checked) this.Scanner.Process = Convert.ToString(ucScanner.ProcessType.Batch);
 
						if ((!this.rbSideSingle.Checked) && (!this.rbSideDuplex.Checked)) this.Scanner.Side = "";
						if (this.rbSideSingle.Checked) this.Scanner.Side = Convert.ToString(ucScanner.Sides.SingleSide);
						if (this.rbSideDuplex.Checked) this.Scanner.Side = Convert.ToString(ucScanner.Sides.Duplex);
 
						// The scanner is read back by its new key after the add, and the lists and
						// selections are rebuilt from it in Edit mode.
						Settings.AddScanerToConfig(this.Scanner);
						this.Akce = CtlSkenovna2.ProfileAkce.Edit;
						this.Scanner = Settings.Scaners.GetScanByKey(newScannerKey);
						LoadScannerSettings(Scanner);
						this.LoadScannerCombos();
						this.SetScanerSetings(Scanner);
						break;
 
					default:
						break;
				}
				this.Profil().InitImageSetupControl(Scanner);
				isSettingsChanged = false;
				this.ControlsForEditOrNewScanner();
				CheckOfSettingsChanges(false);
				this.btnNew.Focus();
			}
			catch (Exception ex)
			{
				Utils.LogWrite(ex.Message, _cMyClass + "btnOK_Click");
			}
			finally
			{
				Utils.EndWork();
			}
		}
 
		// Nastavuje kompresi pro obrázek
		private void ScannerSetCompresse(string ScannerColor)
		{
			// A null color leaves the file type and compression unchanged. The match is
			// case-insensitive, and "Černobílé" gives TIFF with CCITT4. Every other color,
			// including "Barevně", gives JPEG with no compression.
			if (ScannerColor == null) return;
			switch (ScannerColor.ToLower())
			{
				case "černobílé":
					Scanner.ImageFileType = CtlSkenovna2.FileType.TIFF.ToString();
					Scanner.Compression = CtlSkenovna2.Compresse.CCITT4.ToString();
					break;
 
				default:
					Scanner.ImageFileType = CtlSkenovna2.FileType.JPEG.ToString();
					Scanner.Compression = CtlSkenovna2.Compresse.None.ToString();
					break;
			}
		}
 
		private void btnCancel_Click(object sender, EventArgs e)
		{
			try
			{
				Utils.LogWrite("Stornuji změny nastavení Scanneru", _cMyClass + "btnCancel_Click", Logging.LogSeverity.Info);
				this.isSettingsChanged = false;
				this.Akce = CtlSkenovna2.ProfileAkce.Edit;
				// Reloads the scanner by CurrentScannerKey, or by the active profile's key when
				// that value is blank. An unsaved new scanner is dropped here.
				Scanner = Settings.Scaners.GetScanByKey(CurrentScannerKey.Trim().Equals("") ? Settings.Profiles.ActiveProfile.ScanerKey : CurrentScannerKey);
				// When the shown device differs from the stored one, the control value was changed
				// through the device picker. A frmComponents is then constructed with the restored
				// scanner, and the lists are rebuilt for the stored device.
				if (Scanner.GetType().Equals(typeof(TScanImageControls)) && !Scanner.Device.Equals(this.txtDevice.Text))
				{
					new frmComponents(Scanner);
				}
				if (!Scanner.Device.Equals(this.txtDevice.Text))
				{
					this.txtDevice.Text = string.Empty;
					LoadScannerSettings(Scanner);
				}
				SetScanerSetings(Scanner);
				ControlsForEditOrNewScanner();
				CheckOfSettingsChanges(false);
				this.btnNew.Focus();
			}
			catch (Exception ex)
			{
				Utils.LogWrite(ex.Message, _cMyClass + "btnCancel_Click");
			}
		}
 
		#region NASTAVENI SCANOVÁNI
 
		private void rbTypeSingle_CheckedChanged(object sender, EventArgs e)
		{
			// Focused ignores the Checked changes made by code in SetScanerSetings and
			// cmbSource_SelectedIndexChanged. Checking isSettingsChanged means only the first edit
			// calls CheckOfSettingsChanges.
			if (((RadioButton)sender).Focused && !isSettingsChanged)
			{
				CheckOfSettingsChanges(true);
			}
		}
 
		private void rbTypeBatch_CheckedChanged(object sender, EventArgs e)
		{
			if (((RadioButton)sender).Focused && !isSettingsChanged)
			{
				CheckOfSettingsChanges(true);
			}
		}
 
		private void rbSideSingle_CheckedChanged(object sender, EventArgs e)
		{
			if (((RadioButton)sender).Focused && !isSettingsChanged)
			{
				CheckOfSettingsChanges(true);
			}
		}
 
		private void rbSideDuplex_CheckedChanged(object sender, EventArgs e)
		{
			if (((RadioButton)sender).Focused && !isSettingsChanged)
			{
				CheckOfSettingsChanges(true);
			}
		}
 
		private void cmbSource_SelectedIndexChanged(object sender, EventArgs e)
		{
			try
			{
				// The change is flagged only for a user selection that differs from the stored
				// source.
				if (((ComboBox)sender).Focused && !isSettingsChanged)
				{
					if (Scanner.Source != this.cmbSource.Text)
					{
						CheckOfSettingsChanges(true);
					}
				}
				// The radio presets below run on every selection, including changes made by code.
				// "Sklo" forces single-sided and single. "Podavač" presets single-sided and batch
				// with duplex enabled. SetScanerSetings selects the source before the radios, so
				// the stored Process and Side values override these presets when the settings are
				// shown.
				switch (((string)cmbSource.SelectedItem))
				{
					case "Sklo":
						rbSideSingle.Checked = true;
						rbSideSingle.Enabled = true;
						rbSideDuplex.Checked = false;
						rbSideDuplex.Enabled = false;
						rbTypeSingle.Checked = true;
						rbTypeSingle.Enabled = true;
						rbTypeBatch.Checked = false;
						break;
					case "Podavač":
						rbSideSingle.Checked = true;
						rbSideSingle.Enabled = true;
						rbSideDuplex.Checked = false;
						rbSideDuplex.Enabled = true;
						rbTypeSingle.Checked = false;
						rbTypeSingle.Enabled = true;
						rbTypeBatch.Checked = true;
						rbTypeBatch.Enabled = true;
						break;
					default:
						break;
				}
				Utils.LogWrite("Zdroj skenovaní: " + ((string)cmbSource.SelectedItem), _cMyClass + "cmbSource_SelectedIndexChanged", Logging.LogSeverity.Info);
			}
			catch (Exception ex)
			{
				Utils.LogWrite(ex.Message, _cMyClass + "cmbSource_SelectedIndexChanged");
			}
		}
 
		private void cmbResolution_SelectedIndexChanged(object sender, EventArgs e)
		{
			if (((ComboBox)sender).Focused && !isSettingsChanged)
			{
				// The change is flagged only when the text differs from the stored resolution, so
				// reselecting the saved value does not enable OK.
				if (Scanner.Resolution != cmbResolution.Text)
				{
					CheckOfSettingsChanges(true);
					Utils.LogWrite("Rozlišení skenovaní: " + ((string)cmbResolution.SelectedItem), _cMyClass + "cmbResolution_SelectedIndexChanged", Logging.LogSeverity.Info);
				}
			}
		}
 
		private void cmbColor_SelectedIndexChanged(object sender, EventArgs e)
		{
			if (((ComboBox)sender).Focused && !isSettingsChanged)
			{
				if (Scanner.Color != cmbColor.Text)
				{
					CheckOfSettingsChanges(true);
					Utils.LogWrite("Barva skenovaní: " + ((string)cmbColor.SelectedItem), _cMyClass + "cmbColor_SelectedIndexChanged", Logging.LogSeverity.Info);
				}
			}
		}
 
		private void chbScanPropertiesShow_CheckedChanged(object sender, EventArgs e)
		{
			if (((CheckBox)sender).Focused && !isSettingsChanged)
			{
				// The checkbox state is compared in its stored "0"/"1" form.
				if (Scanner.ScanPropertyShow != Convert.ToString(Convert.ToInt32(chbScanPropertiesShow.Checked)))
				{
					CheckOfSettingsChanges(true);
					Utils.LogWrite(string.Format("Zobrazit možnosti skeneru: {0}", (chbScanPropertiesShow.Checked ? "Zapnuto" : "Vypnuto")), _cMyClass + "chbScanPropertiesShow_CheckedChanged", Logging.LogSeverity.Info);
				}
			}
		}
 
		#endregion
 
		#endregion
 
		#region METODY PRO KONTROLU ZMĚNĚNÝCH NASTAVENÍ
 
		#region KONTROLA VYPLNĚNÝCH ÚDAJŮ
 
		private bool CorrectField()
		{
			// Whitespace-only input counts as empty. The first empty field gets focus, and the key
			// is not checked until the name is filled.
			if (this.txtScannerName.Text.Trim() == "")
			{
				MessageBox.Show("Zadejte prosím název scanneru!", "Informace", MessageBoxButtons.OK, MessageBoxIcon.Information);
				this.txtScannerName.Focus();
				return false;
			}
			if (this.txtScannerKey.Text.Trim() == "")
			{
				MessageBox.Show("Zadejte prosím klíč scanneru!", "Informace", MessageBoxButtons.OK, MessageBoxIcon.Information);
				this.txtScannerKey.Focus();
				return false;
			}
			return true;
		}
 
		private bool UniqueScannerKey(string key)
		{
			try
			{
				// Exact, case-sensitive match against every configured key. An exception while
				// enumerating is logged and the key is treated as unique.
				foreach (var scanner in Settings.Scaners.Values)
				{
					if (scanner.Key == key)
					{
						MessageBox.Show("Scanner s klíčem '" + scanner.Key + "' již existuje! Zadejte prosím jiný klíč!", "Informace", MessageBoxButtons.OK, MessageBoxIcon.Information);
						this.txtScannerKey.Focus();
						return false;
					}
				}
			}
			catch (Exception ex)
			{
				Utils.LogWrite(ex.Message, _cMyClass + "UniqueScannerKey");
			}

			return true;
		}

		#endregion
 
		#region KONTROLA ZMĚN NASTAVENÍ SCANNERU
 
		/// <summary>
		/// Metoda ktorá povoluje či zakazuje tlačidla na ovládanie profilov
		/// </summary>
		public void CheckOfSettingsChanges(bool isChanged)
		{
			try
			{
				// The single place where the parent form learns about pending edits. True enables
				// OK and Cancel and calls the parent's TabControls_TabPageAction and
				// SettingsFormAction(New). False does the reverse, with
				// TabControls_TabPageAction_True and SettingsFormAction(Edit).
				this.isSettingsChanged = isChanged;
				if (this.isSettingsChanged)
				{
					this.btnOK.Enabled = true;
					this.btnCancel.Enabled = true;
					this.Profil().TabControls_TabPageAction();
					this.Profil().SettingsFormAction(CtlSkenovna2.ProfileAkce.New);
				}
				else
				{
					this.btnOK.Enabled = false;
					this.btnCancel.Enabled = false;
					this.Profil().TabControls_TabPageAction_True();
					this.Profil().SettingsFormAction(CtlSkenovna2.ProfileAkce.Edit);
				}
			}
			catch (Exception ex)
			{
				Utils.LogWrite(ex.Message, _cMyClass + "CheckOfSettingsChanges");
			}
		}
 
		private void ControllersVisualisation(IScan Scanner, bool isConnected)
		{
			try
			{
				if (isConnected)
				{
					switch (Scanner.GetType().Name)
					{
						case "TScanImageControls":
							break;
						case "TScanTwain":
							break;
						default:
							break;
					}
				}
			}
			catch (Exception ex)
			{
				Utils.LogWrite(ex.Message, _cMyClass + "ControllersVisualisation");
			}
		}
 
		#endregion
 
		#endregion
 
		#region ZOBRAZENÍ KONTROLEK NA MÍSTĚ PRO DANOU AKCI
 
		public void ControlsForEditOrNewScanner()
		{
			try
			{
				// In Edit mode, name and key are read-only and the class is shown as text. In New
				// mode, both boxes are cleared and made editable, and the class selector takes the
				// text box's place. Because of this, it must run before any code that fills in a
				// new scanner's name or key.
				switch (this.Akce)
				{
					case CtlSkenovna2.ProfileAkce.Edit:
						this.btnDelete.Enabled = true;
						this.btnNew.Enabled = true;
						this.btnOK.Enabled = false;
						this.btnCancel.Enabled = false;
						this.txtScannerName.Properties.ReadOnly = true;
						this.txtScannerKey.Properties.ReadOnly = true;
						this.txtScannerClass.Visible = true;
						this.txtScannerClass.Properties.ReadOnly = true;
						this.panComboScannerClass.Visible = false;
						break;
					case CtlSkenovna2.ProfileAkce.New:
						this.btnDelete.Enabled = false;
						this.btnNew.Enabled = false;
						this.btnOK.Enabled = true;
						this.btnCancel.Enabled = true;
						this.txtScannerName.Text = "";
						this.txtScannerName.Properties.ReadOnly = false;
						this.txtScannerKey.Text = "";
						this.txtScannerKey.Properties.ReadOnly = false;
						this.txtScannerClass.Visible = false;
						this.panComboScannerClass.Visible = true;
						break;
					default:
						break;
				}
			}
			catch (Exception ex)
			{
				Utils.LogWrite(ex.Message, _cMyClass + "ControlsForEditOrNewScanner");
			}
		}
 
		#endregion
 
		#region Component Designer generated code
 
		protected override void Dispose(bool disposing)
		{
			if (disposing && (components != null))
			{
				components.Dispose();
			}
			base.Dispose(disposing);
		}
 
		/// <summary>
		/// The class selector panel and the class text box sit at nearly the same spot, and so do
		/// panScannerSetup and ucImportSetup inside pan_Scanner. The code makes only one of each
		/// pair visible at a time. OK and Cancel start disabled until CheckOfSettingsChanges
		/// enables them.
		/// </summary>
		private void InitializeComponent()
		{
			this.lblScannerName = new DevExpress.XtraEditors.LabelControl();
			this.txtScannerName = new DevExpress.XtraEditors.TextEdit();
			this.lblScannerKey = new DevExpress.XtraEditors.LabelControl();
			this.txtScannerKey = new DevExpress.XtraEditors.TextEdit();
			this.lblScannerClass = new DevExpress.XtraEditors.LabelControl();
			this.panComboScannerClass = new DevExpress.XtraEditors.PanelControl();
			this.cmbScannerClass = new System.Windows.Forms.ComboBox();
			this.panScannerSetup = new System.Windows.Forms.Panel();
			this.chbScanPropertiesShow = new System.Windows.Forms.CheckBox();
			this.gbScanSides = new System.Windows.Forms.GroupBox();
			this.rbSideDuplex = new System.Windows.Forms.RadioButton();
			this.rbSideSingle = new System.Windows.Forms.RadioButton();
			this.gbScanType = new System.Windows.Forms.GroupBox();
			this.rbTypeBatch = new System.Windows.Forms.RadioButton();
			this.rbTypeSingle = new System.Windows.Forms.RadioButton();
			this.panComboColor = new DevExpress.XtraEditors.PanelControl();
			this.cmbColor = new System.Windows.Forms.ComboBox();
			this.panControlResolution = new DevExpress.XtraEditors.PanelControl();
			this.cmbResolution = new System.Windows.Forms.ComboBox();
			this.panComboSource = new DevExpress.XtraEditors.PanelControl();
			this.cmbSource = new System.Windows.Forms.ComboBox();
			this.btnSelectDevice = new DevExpress.XtraEditors.SimpleButton();
			this.txtDevice = new DevExpress.XtraEditors.TextEdit();
			this.lblColor = new DevExpress.XtraEditors.LabelControl();
			this.lblResolution = new DevExpress.XtraEditors.LabelControl();
			this.lblSource = new DevExpress.XtraEditors.LabelControl();
			this.lblDevice = new DevExpress.XtraEditors.LabelControl();
			this.btnNew = new DevExpress.XtraEditors.SimpleButton();
			this.btnDelete = new DevExpress.XtraEditors.SimpleButton();
			this.txtScannerClass = new DevExpress.XtraEditors.TextEdit();
			this.btnCancel = new DevExpress.XtraEditors.SimpleButton();
			this.btnOK = new DevExpress.XtraEditors.SimpleButton();
			this.pan_Scanner = new DevExpress.XtraEditors.PanelControl();
			this.ucImportSetup = new ucScannerImport();
			((System.ComponentModel.ISupportInitialize)(this.txtScannerName.Properties)).BeginInit();
			((System.ComponentModel.ISupportInitialize)(this.txtScannerKey.Properties)).BeginInit();
			((System.ComponentModel.ISupportInitialize)(this.panComboScannerClass)).BeginInit();
			this.panComboScannerClass.SuspendLayout();
			this.panScannerSetup.SuspendLayout();
			this.gbScanSides.SuspendLayout();
			this.gbScanType.SuspendLayout();
			((System.ComponentModel.ISupportInitialize)(this.panComboColor)).BeginInit();
			this.panComboColor.SuspendLayout();
			((System.ComponentModel.ISupportInitialize)(this.panControlResolution)).BeginInit();
			this.panControlResolution.SuspendLayout();
			((System.ComponentModel.ISupportInitialize)(this.panComboSource)).BeginInit();
			this.panComboSource.SuspendLayout();
			((System.ComponentModel.ISupportInitialize)(this.txtDevice.Properties)).BeginInit();
			((System.ComponentModel.ISupportInitialize)(this.txtScannerClass.Properties)).BeginInit();
			((System.ComponentModel.ISupportInitialize)(this.pan_Scanner)).BeginInit();
			this.pan_Scanner.SuspendLayout();
			this.SuspendLayout();
 
			this.lblScannerName.Location = new System.Drawing.Point(16, 22);
			this.lblScannerName.Name = "lblScannerName";
			this.lblScannerName.Size = new System.Drawing.Size(81, 13);
			this.lblScannerName.TabIndex = 0;
			this.lblScannerName.Text = "Název scanneru:";
 
			this.txtScannerName.EditValue = "";
			this.txtScannerName.Location = new System.Drawing.Point(105, 19);
			this.txtScannerName.Name = "txtScannerName";
			this.txtScannerName.Size = new System.Drawing.Size(235, 20);
			this.txtScannerName.TabIndex = 0;
 
			this.lblScannerKey.Location = new System.Drawing.Point(16, 54);
			this.lblScannerKey.Name = "lblScannerKey";
			this.lblScannerKey.Size = new System.Drawing.Size(66, 13);
			this.lblScannerKey.TabIndex = 2;
			this.lblScannerKey.Text = "Klíč scanneru:";
 
			this.txtScannerKey.EditValue = "";
			this.txtScannerKey.Location = new System.Drawing.Point(106, 51);
			this.txtScannerKey.Name = "txtScannerKey";
			this.txtScannerKey.Size = new System.Drawing.Size(234, 20);
			this.txtScannerKey.TabIndex = 1;
 
			this.lblScannerClass.Location = new System.Drawing.Point(16, 85);
			this.lblScannerClass.Name = "lblScannerClass";
			this.lblScannerClass.Size = new System.Drawing.Size(64, 13);
			this.lblScannerClass.TabIndex = 4;
			this.lblScannerClass.Text = "Použitá třída:";
 
			this.panComboScannerClass.Controls.Add(this.cmbScannerClass);
			this.panComboScannerClass.Location = new System.Drawing.Point(105, 81);
			this.panComboScannerClass.Name = "panComboScannerClass";
			this.panComboScannerClass.Size = new System.Drawing.Size(236, 23);
			this.panComboScannerClass.TabIndex = 3;
 
			this.cmbScannerClass.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
			this.cmbScannerClass.FlatStyle = System.Windows.Forms.FlatStyle.Flat;
			this.cmbScannerClass.FormattingEnabled = true;
			this.cmbScannerClass.Location = new System.Drawing.Point(1, 1);
			this.cmbScannerClass.Name = "cmbScannerClass";
			this.cmbScannerClass.Size = new System.Drawing.Size(234, 21);
			this.cmbScannerClass.TabIndex = 3;
			this.cmbScannerClass.SelectedIndexChanged += new System.EventHandler(this.cmbScannerClass_SelectedIndexChanged);
 
			this.panScannerSetup.Controls.Add(this.chbScanPropertiesShow);
			this.panScannerSetup.Controls.Add(this.gbScanSides);
			this.panScannerSetup.Controls.Add(this.gbScanType);
			this.panScannerSetup.Controls.Add(this.panComboColor);
			this.panScannerSetup.Controls.Add(this.panControlResolution);
			this.panScannerSetup.Controls.Add(this.panComboSource);
			this.panScannerSetup.Controls.Add(this.btnSelectDevice);
			this.panScannerSetup.Controls.Add(this.txtDevice);
			this.panScannerSetup.Controls.Add(this.lblColor);
			this.panScannerSetup.Controls.Add(this.lblResolution);
			this.panScannerSetup.Controls.Add(this.lblSource);
			this.panScannerSetup.Controls.Add(this.lblDevice);
			this.panScannerSetup.Location = new System.Drawing.Point(3, 108);
			this.panScannerSetup.Name = "panScannerSetup";
			this.panScannerSetup.Size = new System.Drawing.Size(348, 159);
			this.panScannerSetup.TabIndex = 4;
 
			this.chbScanPropertiesShow.AutoSize = true;
			this.chbScanPropertiesShow.Location = new System.Drawing.Point(13, 138);
			this.chbScanPropertiesShow.Name = "chbScanPropertiesShow";
			this.chbScanPropertiesShow.Size = new System.Drawing.Size(149, 17);
			this.chbScanPropertiesShow.TabIndex = 11;
			this.chbScanPropertiesShow.Text = "Zobrazit možnosti skeneru";
			this.chbScanPropertiesShow.UseVisualStyleBackColor = true;
			this.chbScanPropertiesShow.CheckedChanged += new System.EventHandler(this.chbScanPropertiesShow_CheckedChanged);
 
			this.gbScanSides.Controls.Add(this.rbSideDuplex);
			this.gbScanSides.Controls.Add(this.rbSideSingle);
			this.gbScanSides.Location = new System.Drawing.Point(224, 97);
			this.gbScanSides.Name = "gbScanSides";
			this.gbScanSides.Size = new System.Drawing.Size(114, 58);
			this.gbScanSides.TabIndex = 10;
			this.gbScanSides.TabStop = false;
			this.gbScanSides.Text = "Strany skenování";
 
			this.rbSideDuplex.AutoSize = true;
			this.rbSideDuplex.BackColor = System.Drawing.SystemColors.ButtonFace;
			this.rbSideDuplex.Location = new System.Drawing.Point(5, 35);
			this.rbSideDuplex.Name = "rbSideDuplex";
			this.rbSideDuplex.Size = new System.Drawing.Size(84, 17);
			this.rbSideDuplex.TabIndex = 12;
			this.rbSideDuplex.TabStop = true;
			this.rbSideDuplex.Text = "oboustranně";
			this.rbSideDuplex.UseVisualStyleBackColor = false;
			this.rbSideDuplex.CheckedChanged += new System.EventHandler(this.rbSideDuplex_CheckedChanged);
 
			this.rbSideSingle.AutoSize = true;
			this.rbSideSingle.BackColor = System.Drawing.SystemColors.ButtonFace;
			this.rbSideSingle.Location = new System.Drawing.Point(5, 16);
			this.rbSideSingle.Name = "rbSideSingle";
			this.rbSideSingle.Size = new System.Drawing.Size(86, 17);
			this.rbSideSingle.TabIndex = 11;
			this.rbSideSingle.TabStop = true;
			this.rbSideSingle.Text = "jednostranně";
			this.rbSideSingle.UseVisualStyleBackColor = false;
			this.rbSideSingle.CheckedChanged += new System.EventHandler(this.rbSideSingle_CheckedChanged);
 
			this.gbScanType.Controls.Add(this.rbTypeBatch);
			this.gbScanType.Controls.Add(this.rbTypeSingle);
			this.gbScanType.Location = new System.Drawing.Point(224, 34);
			this.gbScanType.Name = "gbScanType";
			this.gbScanType.Size = new System.Drawing.Size(115, 58);
			this.gbScanType.TabIndex = 9;
			this.gbScanType.TabStop = false;
			this.gbScanType.Text = "Typ skenování";
 
			this.rbTypeBatch.AutoSize = true;
			this.rbTypeBatch.BackColor = System.Drawing.SystemColors.ButtonFace;
			this.rbTypeBatch.Location = new System.Drawing.Point(6, 35);
			this.rbTypeBatch.Name = "rbTypeBatch";
			this.rbTypeBatch.Size = new System.Drawing.Size(67, 17);
			this.rbTypeBatch.TabIndex = 10;
			this.rbTypeBatch.TabStop = true;
			this.rbTypeBatch.Text = "dávkově";
			this.rbTypeBatch.UseVisualStyleBackColor = false;
			this.rbTypeBatch.CheckedChanged += new System.EventHandler(this.rbTypeBatch_CheckedChanged);
 
			this.rbTypeSingle.AutoSize = true;
			this.rbTypeSingle.BackColor = System.Drawing.SystemColors.ButtonFace;
			this.rbTypeSingle.Location = new System.Drawing.Point(6, 19);
			this.rbTypeSingle.Name = "rbTypeSingle";
			this.rbTypeSingle.Size = new System.Drawing.Size(70, 17);
			this.rbTypeSingle.TabIndex = 9;
			this.rbTypeSingle.TabStop = true;
			this.rbTypeSingle.Text = "jednotlivě";
			this.rbTypeSingle.UseVisualStyleBackColor = false;
			this.rbTypeSingle.CheckedChanged += new System.EventHandler(this.rbTypeSingle_CheckedChanged);
 
			this.panComboColor.Controls.Add(this.cmbColor);
			this.panComboColor.Location = new System.Drawing.Point(102, 108);
			this.panComboColor.Name = "panComboColor";
			this.panComboColor.Size = new System.Drawing.Size(113, 23);
			this.panComboColor.TabIndex = 8;
 
			this.cmbColor.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
			this.cmbColor.FlatStyle = System.Windows.Forms.FlatStyle.Flat;
			this.cmbColor.FormattingEnabled = true;
			this.cmbColor.Location = new System.Drawing.Point(1, 1);
			this.cmbColor.Name = "cmbColor";
			this.cmbColor.Size = new System.Drawing.Size(111, 21);
			this.cmbColor.TabIndex = 8;
			this.cmbColor.SelectedIndexChanged += new System.EventHandler(this.cmbColor_SelectedIndexChanged);
 
			this.panControlResolution.Controls.Add(this.cmbResolution);
			this.panControlResolution.Location = new System.Drawing.Point(102, 74);
			this.panControlResolution.Name = "panControlResolution";
			this.panControlResolution.Size = new System.Drawing.Size(113, 23);
			this.panControlResolution.TabIndex = 7;
 
			this.cmbResolution.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
			this.cmbResolution.FlatStyle = System.Windows.Forms.FlatStyle.Flat;
			this.cmbResolution.FormattingEnabled = true;
			this.cmbResolution.Location = new System.Drawing.Point(1, 1);
			this.cmbResolution.Name = "cmbResolution";
			this.cmbResolution.Size = new System.Drawing.Size(111, 21);
			this.cmbResolution.TabIndex = 7;
			this.cmbResolution.SelectedIndexChanged += new System.EventHandler(this.cmbResolution_SelectedIndexChanged);
 
			this.panComboSource.Controls.Add(this.cmbSource);
			this.panComboSource.Location = new System.Drawing.Point(102, 40);
			this.panComboSource.Name = "panComboSource";
			this.panComboSource.Size = new System.Drawing.Size(113, 23);
			this.panComboSource.TabIndex = 6;
 
			this.cmbSource.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
			this.cmbSource.FlatStyle = System.Windows.Forms.FlatStyle.Flat;
			this.cmbSource.FormattingEnabled = true;
			this.cmbSource.Location = new System.Drawing.Point(1, 1);
			this.cmbSource.Name = "cmbSource";
			this.cmbSource.Size = new System.Drawing.Size(111, 21);
			this.cmbSource.TabIndex = 6;
			this.cmbSource.SelectedIndexChanged += new System.EventHandler(this.cmbSource_SelectedIndexChanged);
 
			this.btnSelectDevice.ButtonStyle = DevExpress.XtraEditors.Controls.BorderStyles.HotFlat;
			this.btnSelectDevice.Image = global::SyraLia.Skenovna2.Properties.Resources.img_renameItem;
			this.btnSelectDevice.Location = new System.Drawing.Point(313, 6);
			this.btnSelectDevice.Name = "btnSelectDevice";
			this.btnSelectDevice.Size = new System.Drawing.Size(24, 24);
			this.btnSelectDevice.TabIndex = 6;
			this.btnSelectDevice.Click += new System.EventHandler(this.btnSelectDevice_Click);
 
			this.txtDevice.Location = new System.Drawing.Point(102, 8);
			this.txtDevice.Name = "txtDevice";
			this.txtDevice.Properties.ReadOnly = true;
			this.txtDevice.Size = new System.Drawing.Size(208, 20);
			this.txtDevice.TabIndex = 5;
 
			this.lblColor.Location = new System.Drawing.Point(13, 112);
			this.lblColor.Name = "lblColor";
			this.lblColor.Size = new System.Drawing.Size(32, 13);
			this.lblColor.TabIndex = 3;
			this.lblColor.Text = "Barvy:";
 
			this.lblResolution.Location = new System.Drawing.Point(13, 78);
			this.lblResolution.Name = "lblResolution";
			this.lblResolution.Size = new System.Drawing.Size(73, 13);
			this.lblResolution.TabIndex = 2;
			this.lblResolution.Text = "Rozlišení (DPI):";
 
			this.lblSource.Location = new System.Drawing.Point(13, 44);
			this.lblSource.Name = "lblSource";
			this.lblSource.Size = new System.Drawing.Size(29, 13);
			this.lblSource.TabIndex = 1;
			this.lblSource.Text = "Zdroj:";
 
			this.lblDevice.Location = new System.Drawing.Point(13, 11);
			this.lblDevice.Name = "lblDevice";
			this.lblDevice.Size = new System.Drawing.Size(41, 13);
			this.lblDevice.TabIndex = 0;
			this.lblDevice.Text = "Zařízení:";
 
			this.btnNew.ButtonStyle = DevExpress.XtraEditors.Controls.BorderStyles.HotFlat;
			this.btnNew.Location = new System.Drawing.Point(9, 270);
			this.btnNew.Name = "btnNew";
			this.btnNew.Size = new System.Drawing.Size(65, 23);
			this.btnNew.TabIndex = 8;
			this.btnNew.Text = "Nový";
			this.btnNew.Click += new System.EventHandler(this.btnNew_Click);
 
			this.btnDelete.ButtonStyle = DevExpress.XtraEditors.Controls.BorderStyles.HotFlat;
			this.btnDelete.Location = new System.Drawing.Point(78, 270);
			this.btnDelete.Name = "btnDelete";
			this.btnDelete.Size = new System.Drawing.Size(75, 23);
			this.btnDelete.TabIndex = 9;
			this.btnDelete.Text = "Odstranit";
			this.btnDelete.Click += new System.EventHandler(this.btnDelete_Click);
 
			this.txtScannerClass.Location = new System.Drawing.Point(106, 82);
			this.txtScannerClass.Name = "txtScannerClass";
			this.txtScannerClass.Size = new System.Drawing.Size(234, 20);
			this.txtScannerClass.TabIndex = 3;
 
			this.btnCancel.ButtonStyle = DevExpress.XtraEditors.Controls.BorderStyles.HotFlat;
			this.btnCancel.Enabled = false;
			this.btnCancel.Image = global::SyraLia.Skenovna2.Properties.Resources.img_deleteItem;
			this.btnCancel.Location = new System.Drawing.Point(279, 270);
			this.btnCancel.Name = "btnCancel";
			this.btnCancel.Size = new System.Drawing.Size(63, 23);
			this.btnCancel.TabIndex = 11;
			this.btnCancel.Text = "Storno";
			this.btnCancel.Click += new System.EventHandler(this.btnCancel_Click);
 
			this.btnOK.ButtonStyle = DevExpress.XtraEditors.Controls.BorderStyles.HotFlat;
			this.btnOK.Enabled = false;
			this.btnOK.Image = global::SyraLia.Skenovna2.Properties.Resources.img_rescanDocument;
			this.btnOK.Location = new System.Drawing.Point(213, 270);
			this.btnOK.Name = "btnOK";
			this.btnOK.Size = new System.Drawing.Size(63, 23);
			this.btnOK.TabIndex = 10;
			this.btnOK.Text = "Použít";
			this.btnOK.Click += new System.EventHandler(this.btnOK_Click);
 
			this.pan_Scanner.Controls.Add(this.panScannerSetup);
			this.pan_Scanner.Controls.Add(this.ucImportSetup);
			this.pan_Scanner.Controls.Add(this.lblScannerName);
			this.pan_Scanner.Controls.Add(this.lblScannerKey);
			this.pan_Scanner.Controls.Add(this.lblScannerClass);
			this.pan_Scanner.Dock = System.Windows.Forms.DockStyle.Fill;
			this.pan_Scanner.Location = new System.Drawing.Point(0, 0);
			this.pan_Scanner.Name = "pan_Scanner";
			this.pan_Scanner.Size = new System.Drawing.Size(354, 298);
			this.pan_Scanner.TabIndex = 14;
 
			this.ucImportSetup.Import = null;
			this.ucImportSetup.ImportDeleteFile = null;
			this.ucImportSetup.ImportQuality = null;
			this.ucImportSetup.ImportWatchFolder = null;
			this.ucImportSetup.Location = new System.Drawing.Point(2, 112);
			this.ucImportSetup.Name = "ucImportSetup";
			this.ucImportSetup.Size = new System.Drawing.Size(342, 154);
			this.ucImportSetup.TabIndex = 13;
 
			this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
			this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
			this.Controls.Add(this.btnCancel);
			this.Controls.Add(this.btnOK);
			this.Controls.Add(this.btnDelete);
			this.Controls.Add(this.btnNew);
			this.Controls.Add(this.panComboScannerClass);
			this.Controls.Add(this.txtScannerKey);
			this.Controls.Add(this.txtScannerName);
			this.Controls.Add(this.txtScannerClass);
			this.Controls.Add(this.pan_Scanner);
			this.Name = "ucScanner";
			this.Size = new System.Drawing.Size(354, 298);
			((System.ComponentModel.ISupportInitialize)(this.txtScannerName.Properties)).EndInit();
			((System.ComponentModel.ISupportInitialize)(this.txtScannerKey.Properties)).EndInit();
			((System.ComponentModel.ISupportInitialize)(this.panComboScannerClass)).EndInit();
			this.panComboScannerClass.ResumeLayout(false);
			this.panScannerSetup.ResumeLayout(false);
			this.panScannerSetup.PerformLayout();
			this.gbScanSides.ResumeLayout(false);
			this.gbScanSides.PerformLayout();
			this.gbScanType.ResumeLayout(false);
			this.gbScanType.PerformLayout();
			((System.ComponentModel.ISupportInitialize)(this.panComboColor)).EndInit();
			this.panComboColor.ResumeLayout(false);
			((System.ComponentModel.ISupportInitialize)(this.panControlResolution)).EndInit();
			this.panControlResolution.ResumeLayout(false);
			((System.ComponentModel.ISupportInitialize)(this.panComboSource)).EndInit();
			this.panComboSource.ResumeLayout(false);
			((System.ComponentModel.ISupportInitialize)(this.txtDevice.Properties)).EndInit();
			((System.ComponentModel.ISupportInitialize)(this.txtScannerClass.Properties)).EndInit();
			((System.ComponentModel.ISupportInitialize)(this.pan_Scanner)).EndInit();
			this.pan_Scanner.ResumeLayout(false);
			this.pan_Scanner.PerformLayout();
			this.ResumeLayout(false);
		}
 
		#endregion
	}
}
