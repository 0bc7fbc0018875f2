/*
 * Converts the document or attachment held in fDokument into one PDF or multi-page TIFF file and
 * uploads it through the AthenaConnector. Load fills the fields and starts a thread running
 * GenerateDocument, which writes the file to a temp folder and reports through two volatile flags.
 * The OK handler validates input, waits on those flags while pumping messages, copies the edits
 * back to the document and calls ConvertToDigitalForm, which uploads the file as Base64 and then
 * deletes it. SendConvertToDigitalFormMode should be called before the form loads, since Load
 * reads the mode it stores.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using System.IO;
using System.Threading;
using System.Xml.Serialization;

using Bytescout.BarCodeReader;

using SyraLia.Skenovna2.SOAP;

using static SyraLia.Logging;


namespace SyraLia.Skenovna2
{
	public partial class frmConvertToDigitalForm : Form
	{
		#region Private constants

		private const string _cMyClass = "frmConvertToDigitalForm.";

		#endregion

		#region Private fields

		/// <summary>
		/// Shared client taken from CtlSkenovna2; ConvertToDigitalForm picks one of four upload
		/// calls by document type and Release.SetPisemnostEC.
		/// </summary>
		private AthenaConnector fAthenaConnector;

		private CtlSkenovna2.SendToAthena fMode;
		/// <summary>
		/// The caller's document object; the form writes edited values, the generated file name and
		/// the final status back into it.
		/// </summary>
		private TDocument fDokument;

		private ConfigManager XmlConfig;
		private IRelease Release;
		private IAdminSettings AdminSettings;
		/// <summary>
		/// Lives for one generation run: GenerateDocument disposes it and sets it to null, so any
		/// later run needs a new instance first.
		/// </summary>
		private frmImageManager ImageManager;
	
		#endregion

		#region Properties
		
		/// <summary>
		/// Message for the caller: a load or generation error, an unsupported-format notice or the
		/// cancel text.
		/// </summary>
		public string Result
		{
			get { return fResult; }
			set { fResult = value; }
		}

		/// <summary>
		/// A value set before Load preselects the combo; btn_OK_Click stores the chosen value here
		/// after each send attempt.
		/// </summary>
		public string ZpusobSkenovaniStav
		{
			get { return fZpusobSkenovaniStav; }
			set { fZpusobSkenovaniStav = value; }
		}

		#endregion		

		#region Private fields

		private string strTempFolder = Path.GetTempPath() + "Skenovna2\\";
		private string fResult = string.Empty;
		private string fZpusobSkenovaniStav;

		/// <summary>
		/// Compared directly with the file length in bytes; only files strictly smaller are sent.
		/// </summary>
		private int MaxVelikostSouboru;

		/// <summary>
		/// Written by the generation thread and polled on the UI thread. IsDocGenerated means a
		/// file exists; IsDocGenerationDone means the run ended either way, so the wait loop ends
		/// on failure too.
		/// </summary>
		private volatile bool IsDocGenerated = false;
		private volatile bool IsDocGenerationDone = false;

		#endregion

		#region Construtor

		/// <summary>
		/// InitializeComponent must run first, because ucOchrannePrvky is created there before it
		/// is filled from the service.
		/// </summary>
		public frmConvertToDigitalForm(ConfigManager XmlConfig, TDocument Dokument)
		{
			InitializeComponent();

			this.XmlConfig = XmlConfig;
			this.fDokument = Dokument;
			this.Release = XmlConfig.Releases.GetReleaseByKey(XmlConfig.Profiles.ActiveProfile.ReleaseKey);
			this.AdminSettings = XmlConfig.GetAdminSettings();
			this.fAthenaConnector = CtlSkenovna2.AthenaConnector;
			this.MaxVelikostSouboru = Convert.ToInt32(CtlSkenovna2.AppInfo.ULO_MaxVelikostSouboru);
			ucOchrannePrvky.InitializeOchrannePrvky(fAthenaConnector);
		}
		
		#endregion

		#region Methods

		/// <summary>
		/// Zobrazení a načtení dat do formuláře
		/// </summary>
		private void frmConvertToDigitalForm_Load(object sender, EventArgs e)
		{
			try
			{
				// Attachments hide the scanning method row and show the bar code row, whatever
				// mode was set.
				if (fDokument.Type == TDocument.DocumentType.Attachment)
				{
					this.pan_Zpusob.Visible = false;
					this.pan_BarCode.Visible = true;
					this.pan_Vlastnosti.Height = 123;
					this.lbl_Dokument.Text = string.Format("Příloha:");

					this.toolTipCToDF.SetToolTip(this.lbl_PisemnostEC, String.Format("Evidenční číslo {0}", Utils.Lokalizace("Pisemnost_2pad", "pisemnosti").ToLower()));
					this.toolTipCToDF.SetToolTip(this.lbl_BarCode, String.Format("Čárový kód přílohy"));
					this.toolTipCToDF.SetToolTip(this.lbl_Dokument, String.Format("Příloha {0}", Utils.Lokalizace("Pisemnost_2pad", "pisemnosti").ToLower()));
					this.toolTipCToDF.SetToolTip(this.lbl_Obsah, String.Format("Obsah přílohy"));
					this.toolTipCToDF.SetToolTip(this.lbl_PocetListu, String.Format("Počet listů přílohy"));
				}
				else
				{
					// 123 leaves room for the bar code row shown in BarCode mode, 101 for the
					// layout without it; the designer's 144 fits all six rows.
					this.pan_Vlastnosti.Height = this.fMode == CtlSkenovna2.SendToAthena.BarCode ? 123 : 101;
					this.lbl_Dokument.Text = string.Format("{0}:", Utils.Lokalizace("Dokument", "Dokument"));

					this.toolTipCToDF.SetToolTip(this.lbl_PisemnostEC, String.Format("Evidenční číslo {0}", Utils.Lokalizace("Pisemnost_2pad", "pisemnosti").ToLower()));
					this.toolTipCToDF.SetToolTip(this.lbl_BarCode, String.Format("Čárový kód {0}", Utils.Lokalizace("Pisemnost_2pad", "pisemnosti").ToLower()));
					this.toolTipCToDF.SetToolTip(this.lbl_Zpusob, String.Format("Způsob skenování {0}", Utils.Lokalizace("Pisemnost_2pad", "pisemnosti").ToLower()));
					this.toolTipCToDF.SetToolTip(this.lbl_Dokument, String.Format("{0} {1}", Utils.Lokalizace("Dokument", "Dokument"), Utils.Lokalizace("Pisemnost_2pad", "pisemnosti").ToLower()));
					this.toolTipCToDF.SetToolTip(this.lbl_Obsah, String.Format("Obsah {0}", Utils.Lokalizace("Dokument_2pad", "dokumentu").ToLower()));
					this.toolTipCToDF.SetToolTip(this.lbl_PocetListu, String.Format("Počet listů {0}", Utils.Lokalizace("Dokument_2pad", "dokumentu").ToLower()));
				}
				
				// Places the protective elements 4 pixels below the panel and sizes the form
				// around both, e.g. height 123 puts the control at y 127 and gives a form height
				// of 123 + 43 + 67 = 233.
				this.ucOchrannePrvky.Location = new Point(2, this.pan_Vlastnosti.Height + 4);
				this.Height = this.pan_Vlastnosti.Height + this.ucOchrannePrvky.Height + 67;
				
				// ValueMember is reset from the designer's DisplayName before binding, so
				// SelectedValue returns the item's Value.
				this.cmb_Zpusob.ValueMember = "Value";
				this.cmb_Zpusob.DisplayMember = "DisplayName";
				this.cmb_Zpusob.DataSource = this.CreateZpusobDataSource();
				
				if (this.fZpusobSkenovaniStav != null)
				{
					this.cmb_Zpusob.SelectedValue = fZpusobSkenovaniStav;
				}

				this.txt_PisemnostEC.Text = this.fDokument.EvidencniCislo;
				this.txt_BarCode.Text = this.fDokument.BarCode;
				// Bar code plus the first word of the release document type in lower case, e.g.
				// bar code 123 with type "PDF A" shows "123.pdf".
				this.txt_Dokument.Text = string.Format("{0}.{1}", fDokument.BarCode, Release.DocumentType.Split(' ')[0].ToLower());
				this.txt_Obsah.Text = this.fDokument.Obsah;
				this.txt_PocetListu.Text = this.fDokument.PocetListu == null ? Convert.ToString(fDokument.Children.Count) : fDokument.PocetListu;

				// Each element's checkbox is named by its type ID inside gc_OchrannePrvky and its
				// description box by txt_ plus that ID, the same naming btn_OK_Click reads back.
				if (fDokument.ZajistovaciPrvky != null && fDokument.ZajistovaciPrvky.Length > 0)
				{
					foreach (AA_DokumentVerzeOchrannyPrvek_New_Input ZajistovaciPrvek in fDokument.ZajistovaciPrvky)
					{
						((CheckBox)ucOchrannePrvky.Controls["gc_OchrannePrvky"].Controls[ZajistovaciPrvek.ID_DokumentVerzeOchrannyPrvekTyp]).Checked = true;
						if (ZajistovaciPrvek.Popis != null)
						{
							((TextBox)ucOchrannePrvky.Controls["gc_OchrannePrvky"].Controls["txt_" + ZajistovaciPrvek.ID_DokumentVerzeOchrannyPrvekTyp]).Text = ZajistovaciPrvek.Popis;
						}
					}
				}
				
				// The image manager is a Form, so it is made here on the UI thread; the worker only uses it.
				ImageManager = new frmImageManager();
				Thread bgTask = new Thread(GenerateDocument);
				bgTask.Name = "GenerateDocument";
				bgTask.Start();
			}
			catch (Exception ex)
			{
				// Setting the done flag here lets the OK button's wait loop end and report
				// fResult.
				Utils.LogWrite(ex.Message, _cMyClass + "frmSendToAthena_Load");
				fResult = ex.Message;
				IsDocGenerationDone = true;
			}
		}

		/// <summary>
		/// BarCode mode fixes the evidence number and focuses Obsah; otherwise the evidence number
		/// is editable and focused. The scanning method row is hidden in both branches.
		/// </summary>
		public void SendConvertToDigitalFormMode(CtlSkenovna2.SendToAthena Mode)
		{
			this.fMode = Mode;
			
			if (Mode == CtlSkenovna2.SendToAthena.BarCode)
			{
				this.txt_PisemnostEC.ReadOnly = true;
				this.pan_BarCode.Visible = true;
				this.pan_Zpusob.Visible = false;
				this.ActiveControl = this.txt_Obsah;
			}
			else
			{
				this.txt_PisemnostEC.ReadOnly = false;
				this.pan_BarCode.Visible = false;
				this.pan_Zpusob.Visible = false;
				this.ActiveControl = this.txt_PisemnostEC;
			}
		}

		/// <summary>
		/// Slouží pro procedůru GenerateDocument a Pdf
		/// </summary>
		public void GenerateDocument()
		{
			try
			{
				IScan Scan = XmlConfig.Scaners.GetScanByKey(XmlConfig.Profiles.ActiveProfile.ScanerKey);

				// Only the first word of the release document type selects the format; other
				// values leave IsDocGenerated false with fResult explaining why.
				switch (Release.DocumentType.Split(' ')[0])
				{
					case "PDF":
						Utils.LogWrite(string.Format("Generování dokumentu {0}...", Path.GetFileName(fDokument.FileName)), _cMyClass + "GenerateDocument", LogSeverity.Info);
						// With no child pages nothing is written and fResult stays empty, so
						// btn_OK_Click shows its generic failure message.
						if (fDokument.Children.Count > 0)
						{
							string TempFilename = Path.Combine(this.strTempFolder, fDokument.Name + ".pdf");
							// FileName is replaced first, so the later size check, upload and
							// deletion all use the temp path.
							fDokument.FileName = TempFilename;

							if (ImageManager.CreatePDF(fDokument.Children, TempFilename, Release.Compresse))
							{
								IsDocGenerated = true;
								Utils.LogWrite(string.Format("Dokument {0} byl úspěšně vygenerován", Path.GetFileName(fDokument.FileName)), _cMyClass + "GenerateDocument", LogSeverity.Info);
							}
						}
						break;

					case "TIF":
					case "TIFF":
						if (fDokument.Children.Count > 0)
						{
							Utils.LogWrite(string.Format("Generování dokumentu {0}...", Path.GetFileName(fDokument.FileName)), _cMyClass + "GenerateDocument", LogSeverity.Info);
							string TempFilename = Path.Combine(this.strTempFolder, fDokument.Name + ".tif");
							fDokument.FileName = TempFilename;

							if (ImageManager.CreateMultiTIFF(fDokument.Children, TempFilename, Release.Compresse))
							{
								IsDocGenerated = true;
								Utils.LogWrite(string.Format("Dokument {0} byl úspěšně vygenerován", Path.GetFileName(fDokument.FileName)), _cMyClass + "GenerateDocument", LogSeverity.Info);
							}
						}
						break;

					default:
						fResult = string.Format("Formát {0} není podporován pro převod z analogové do elektronické formy", Utils.Lokalizace("Dokument_2pad").ToLower());
						break;
				}
				return;
			}
			catch (Exception ex)
			{
				Utils.LogWrite(ex.Message, _cMyClass + "GenerateDocument");
				fResult = ex.Message;
				return;
			}
			finally
			{
				// Runs on every exit path; the done flag is set last, after IsDocGenerated and
				// fResult, so the polling UI thread reads the final outcome.
				if (ImageManager != null)
				{
					ImageManager.Dispose();
					ImageManager = null;
				}
				IsDocGenerationDone = true;
			}
		}

		/// <summary>
		/// Pokud je uživatel nalogován, převede analogovou podobu do elektronické a ukládá ji do aplikace
		/// </summary>
		public void ConvertToDigitalForm()
		{
			try
			{
				fResult = string.Empty;

				// Test na nalogovaneho uzivatele
				AppInfo_Output AppInfo = CtlSkenovna2.AppInfo;
				// The Anonym display name counts as not logged in and stops the send before any
				// file is read.
				if (AppInfo == null || AppInfo.DisplayName_User.Equals("Anonym"))
				{
					throw new Exception("Nemate právo na převod z analogové do elektronické formy. Přihlašte se prosím!");
				}
				
				FileInfo fi = new FileInfo(fDokument.FileName);
				if (MaxVelikostSouboru > Convert.ToInt32(fi.Length))
				{
					CtlSkenovna2.StavApplikace = string.Format("Odesílání --> {0}", Path.GetFileName(fDokument.FileName));

					byte[] ObsahDokumentu = File.ReadAllBytes(fDokument.FileName);

					string strIdDokumentPuvod = "";
					// SetDokumentOriginal is parsed as an integer; any non-zero value selects
					// Original, zero selects Digitalizovany.
					if (Convert.ToBoolean(Convert.ToInt32(Release.SetDokumentOriginal)))
						strIdDokumentPuvod = "Original";
					else
						strIdDokumentPuvod = "Digitalizovany";

					AA_Dokument_New_Pisemnost_Input Dokument = new AA_Dokument_New_Pisemnost_Input();
					Dokument.DisplayName = Path.GetFileName(fDokument.FileName);
					Dokument.PathFileName = fDokument.FileName;
					Dokument.ID_DokumentPuvod = strIdDokumentPuvod;
					Dokument.Obsah = fDokument.Obsah;
					Dokument.ObsahBase64 = Convert.ToBase64String(ObsahDokumentu);
					Dokument.PocetListu_DokumentVerze = Convert.ToInt32(fDokument.PocetListu);
					Dokument.OchrannePrvky_DokumentVerze = fDokument.ZajistovaciPrvky != null && fDokument.ZajistovaciPrvky.Length > 0 ? fDokument.ZajistovaciPrvky : null;
					try
					{
						if (fDokument.Type == TDocument.DocumentType.Document)
						{
							// SetPisemnostEC equal to 1 addresses the target by evidence number,
							// any other value by bar code; the attachment branch and the error
							// text below follow the same rule.
							if(Release.SetPisemnostEC != "1")
								fAthenaConnector.Dokument_New_PrevodDoElektronickeFormy_Pisemnost_BarCode(fDokument.BarCode, Dokument);
							else
								fAthenaConnector.Dokument_New_PrevodDoElektronickeFormy_Pisemnost(fDokument.EvidencniCislo, Dokument);

							MessageBox.Show(string.Format("{0} {1} byl úspěšné převeden z analogové do elektronické formy", Utils.Lokalizace("Dokument"), Path.GetFileName(fDokument.FileName)), "Uložit do aplikace", MessageBoxButtons.OK, MessageBoxIcon.Information);
						}
						else if (fDokument.Type == TDocument.DocumentType.Attachment)
						{
							if (Release.SetPisemnostEC != "1")
								fAthenaConnector.Dokument_New_PrevodDoElektronickeFormy_Priloha_BarCode(fDokument.BarCode, Dokument);
							else
								fAthenaConnector.Dokument_New_PrevodDoElektronickeFormy_Priloha(fDokument.EvidencniCislo, fDokument.BarCode, Dokument);
							
							MessageBox.Show(string.Format("Příloha {0} byla úspěšné převedena z analogové do elektronické formy", Path.GetFileName(fDokument.FileName)), "Uložit do aplikace", MessageBoxButtons.OK, MessageBoxIcon.Information);
						}
						// Reached only when the upload returned without throwing; setting
						// DialogResult closes the modal dialog with OK.
						fDokument.Status = TDocument.DocumentStatus.Saved;
						this.DialogResult = DialogResult.OK;
					}
					catch (Exception ex)
					{
						// Adds the identifying key to the service error and rethrows it to the
						// outer catch, which shows it and marks the document Corrected.
						if (Release.SetPisemnostEC != "1")
							throw new Exception(Utils.ReturnErrorMessage(ex.Message, string.Format("se zadaným čárovým kódem '{0}'", fDokument.BarCode)));
						else
							throw new Exception(Utils.ReturnErrorMessage(ex.Message, string.Format("se zadaným evidenčním číslem '{0}'", fDokument.EvidencniCislo)));
					}
				}
				else
					throw new Exception(string.Format("Překročení maximální velikosti {0} '{1}'! Prosím, informujte administrátora aplikace!", Utils.Lokalizace("Dokument_2pad").ToLower(), Path.GetFileName(fDokument.FileName)));
			}
			catch (Exception ex)
			{
				Utils.LogWrite(ex.Message, _cMyClass + "ConvertToDigitalForm");
				MessageBox.Show(ex.Message, string.Format("Chyba při převodu {0} z analogové do elektronické formy", Utils.Lokalizace("Dokument_2pad").ToLower()), MessageBoxButtons.OK, MessageBoxIcon.Error);
			
				fDokument.Status = TDocument.DocumentStatus.Corrected;
			}
			finally
			{
				// The file is deleted after every attempt, which is why btn_OK_Click rebuilds it
				// on a retry.
				Utils.EndWork();

				if (File.Exists(fDokument.FileName))
					File.Delete(fDokument.FileName);
			}
		}

		/// <summary>
		/// The selected value goes to ZpusobSkenovani and ZpusobSkenovaniStav, so a stored state
		/// reselects the same item on the next Load.
		/// </summary>
		private List<DictionaryComboItem> CreateZpusobDataSource()
		{
			List<DictionaryComboItem> items = new List<DictionaryComboItem>();
			items.Add(new DictionaryComboItem("Doskenování", "KDoskenovani"));
			items.Add(new DictionaryComboItem("Přeskenování", "KPreskenovani"));
			items.Add(new DictionaryComboItem("Přiskenování", "Skenovana"));
			return items;
		}

		#endregion

		#region Events
		
		private void btn_OK_Click(object sender, EventArgs e)
		{
			try
			{
				// The evidence number is required only when the release addresses documents by it;
				// the sheet count is always required.
				if (Release.SetPisemnostEC == "1" && txt_PisemnostEC.Text.Equals(string.Empty))
				{
					MessageBox.Show("Není zadáno evidenční číslo", "Informace", MessageBoxButtons.OK, MessageBoxIcon.Information);
					txt_PisemnostEC.Focus();
					return;
				}

				if (txt_PocetListu.Text.Equals(string.Empty))
				{
					MessageBox.Show("Není zadán počet listů", "Informace", MessageBoxButtons.OK, MessageBoxIcon.Information);
					txt_PocetListu.Focus();
					return;
				}
					
				Utils.StartWork();
				// Polls once per second, pumping messages so the dialog repaints, until the
				// generation thread reports success or completion.
				while (!IsDocGenerated && !IsDocGenerationDone)
				{
					this.Text = string.Format("Generování {0}...", Utils.Lokalizace("Dokument_2pad").ToLower());
					Application.DoEvents();
					Thread.Sleep(1000);
				}

				// A retry after a failed send: that send deleted the file, so it is built again.
				if (IsDocGenerated && !File.Exists(fDokument.FileName))
				{
					IsDocGenerated = false;
					ImageManager = new frmImageManager();
					GenerateDocument();
				}

				// Shows fResult when a reason was recorded, otherwise a generic message, and keeps
				// the dialog open.
				if (!IsDocGenerated)
				{
					MessageBox.Show(string.IsNullOrEmpty(fResult) ? "Dokument se nepodařilo vygenerovat" : fResult, "Informace", MessageBoxButtons.OK, MessageBoxIcon.Information);
					return;
				}

				this.fDokument.EvidencniCislo = this.txt_PisemnostEC.Text;
				this.fDokument.ZpusobSkenovani = (string)this.cmb_Zpusob.SelectedValue;
				this.fDokument.Obsah = this.txt_Obsah.Text;
				this.fDokument.PocetListu = this.txt_PocetListu.Text;

				List<AA_DokumentVerzeOchrannyPrvek_New_Input> ZajistovaciPrvky = new List<AA_DokumentVerzeOchrannyPrvek_New_Input>();
				Control.ControlCollection controlCollection = ucOchrannePrvky.Controls["gc_OchrannePrvky"].Controls;
				// Each checked checkbox carries its element type in Tag; types with JePopis need a
				// non-empty description, and an empty one stops the send with focus on that box.
				foreach (Control Ctl in controlCollection)
				{
					if (Ctl.GetType() == typeof(CheckBox) && ((CheckBox)Ctl).Checked)
					{
						AA_DokumentVerzeOchrannyPrvekTyp_All_Output_Item ZajistovaciPrvek = (AA_DokumentVerzeOchrannyPrvekTyp_All_Output_Item)((CheckBox)Ctl).Tag;
						AA_DokumentVerzeOchrannyPrvek_New_Input OchrannyPrvek = new AA_DokumentVerzeOchrannyPrvek_New_Input();
						OchrannyPrvek.ID_DokumentVerzeOchrannyPrvekTyp = ZajistovaciPrvek.ID;
						if (ZajistovaciPrvek.JePopis)
						{
							TextBox txtPopis = (TextBox)controlCollection["txt_" + ZajistovaciPrvek.ID];
							if (txtPopis.Text.Equals(""))
							{
								MessageBox.Show("Není zadán popis pole Jiný zajišťovací prvek!", "Informace", MessageBoxButtons.OK, MessageBoxIcon.Information);
								txtPopis.Focus();
								return;
							}
							OchrannyPrvek.Popis = txtPopis.Text;
						}
						ZajistovaciPrvky.Add(OchrannyPrvek);
					}
				}
				this.fDokument.ZajistovaciPrvky = ZajistovaciPrvky.ToArray();
				
				// ConvertToDigitalForm handles its own errors, so the chosen method is stored
				// whether or not the upload succeeded.
				ConvertToDigitalForm();

				this.fZpusobSkenovaniStav = (string)this.cmb_Zpusob.SelectedValue;
			}
			catch (Exception ex)
			{
				Utils.LogWrite(ex.Message, _cMyClass + "btn_OK_Click");
				return;
			}
			finally
			{
				Utils.EndWork();
			}
		}

		private void btn_Cancel_Click(object sender, EventArgs e)
		{
			// The button's DialogResult and the form's CancelButton also close the dialog on
			// Escape.
			this.fResult = "Převod z analogové do elektronické formy byl stornován";
			this.DialogResult = DialogResult.Cancel;
			return;
		}

		private void txt_PocetListu_KeyPress(object sender, KeyPressEventArgs e)
		{
			int digit = 0;
			// Backspace passes; any other key is kept only if its character parses as an integer,
			// i.e. a digit 0 to 9.
			if (e.KeyChar == Convert.ToChar(Keys.Back))
			{
				e.Handled = false;
				return;
			}
			e.Handled = !Int32.TryParse(e.KeyChar.ToString(), out digit);
		}

		#endregion
	}
}
