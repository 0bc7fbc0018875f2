/*
 * Sends a scanned document file to the application through the SOAP connector held by
 * CtlSkenovna2, after the user confirms the details in frmSendToAthena. Release checks for a
 * logged-in, non-anonymous user, opens the dialog in evidence-number or bar-code mode, then packs
 * the file as Base64 into a new-document request and calls the matching connector method. It
 * returns an empty string on success, otherwise a message text. The scanning mode picked in the
 * dialog is kept on the instance and offered again on the next call.
 */
using static SyraLia.Logging;
using System;
using System.IO;
using System.Windows.Forms;

namespace SyraLia.Skenovna2
{
    [StageSetupInfo(typeof(TReleaseInteractiveAthenaReleaseSetup))]
    [ClassInfo("Uložit do aplikace přes SOAP")]
    public class TReleaseInteractiveApplicationSOAP : TReleaseInteractiveBase
    {
        #region Declarations

        private const string _MyClass = "TReleaseInteractiveApplicationSOAP.";

        private TReleaseInteractiveAthenaReleaseSetup releaseSetup;

        private SyraLia.Skenovna2.SOAP.AthenaConnector fAthenaConnector;
        /// <summary>
        /// Upload limit in bytes, taken from the logged-in application info on every Release call.
        /// </summary>
        private Int32 MaxVelikostSouboru;

        /// <summary>
        /// Handed to the dialog and read back after OK, so the user's last choice carries over to
        /// the next document.
        /// </summary>
        private string AktualniZpusobSkenovani = "KDoskenovani";
        #endregion

        #region Properties

        public override IReleaseSetup Setup
        {
            get
            {
                    return releaseSetup;
            }
            set
            {
                // Any IReleaseSetup other than TReleaseInteractiveAthenaReleaseSetup throws
                // InvalidCastException here, while null passes the cast.
                releaseSetup = (TReleaseInteractiveAthenaReleaseSetup)value;
            }
        }

        #endregion

        /// <summary>
        /// Konstruktor
        /// </summary>
        /// <param name="releaseSetup"></param>
        public TReleaseInteractiveApplicationSOAP(IReleaseSetup releaseSetup)
        {
            

            this.releaseSetup = (TReleaseInteractiveAthenaReleaseSetup)releaseSetup;
        }

        public override string Release(ConfigManager xmlConfig, TDocument Dokument)
        {
            string ret = string.Empty;
            try
            {
                CtlSkenovna2.StavApplikace = "Inicializace napojení na aplikace...";
                Utils.LogWrite("Odesílání dokumentu do aplikace pomoci SOAP...", "TReleaseInteractiveApplicationSOAP.Release", LogSeverity.Info);

                // The mode flag comes from the release configured for the active profile, not from
                // this instance; its SetPisemnostEC chooses the dialog mode and the connector
                // method.
                IRelease OznaceneIRelease = xmlConfig.Releases.GetReleaseByKey(xmlConfig.Profiles.ActiveProfile.ReleaseKey);
                
                fAthenaConnector = CtlSkenovna2.AthenaConnector;
                SyraLia.Skenovna2.SOAP.AppInfo_Output appInfo = CtlSkenovna2.AppInfo;

                // This return comes before the file deletion further down, so the temporary file
                // stays in place.
                if (appInfo == null || appInfo.DisplayName_User.Equals("Anonym"))
                {
                    ret = "Nemate právo odesílání do aplikace. Přihlašte se prosím!";
                    MessageBox.Show(ret, "Odesílání do aplikace", MessageBoxButtons.OK, MessageBoxIcon.Warning);

                    return ret;
                }

                // max. velikost souboru.
                MaxVelikostSouboru = Convert.ToInt32(appInfo.ULO_MaxVelikostSouboru);

                frmSendToAthena frmSendToAthena = new frmSendToAthena(xmlConfig, Dokument);
                // A non-empty Result right after construction signals a failure while building the
                // form; the throw lands in the outer catch, which returns the message.
                if (!frmSendToAthena.Result.Equals(string.Empty))
                {
                    throw new Exception(frmSendToAthena.Result);
                }
                frmSendToAthena.ZpusobSkenovaniStav = this.AktualniZpusobSkenovani;
                frmSendToAthena.SendToAthenaMode(OznaceneIRelease.SetPisemnostEC == "1" ? CtlSkenovna2.SendToAthena.EvCislo : CtlSkenovna2.SendToAthena.BarCode);

                if (frmSendToAthena.ShowDialog() == DialogResult.OK)
                {
                    if (!frmSendToAthena.Result.Equals(string.Empty))
                    {
                        throw new Exception(frmSendToAthena.Result);
                    }

                    this.AktualniZpusobSkenovani = frmSendToAthena.ZpusobSkenovaniStav;

                    try
                    {
                        FileInfo info = new FileInfo(Dokument.FileName);
                        // The limit is exclusive: with a limit of 1000, a 999-byte file is sent
                        // and a 1000-byte file is refused. A length above Int32.MaxValue makes
                        // Convert throw, which the catch below reports.
                        if (MaxVelikostSouboru > Convert.ToInt32(info.Length))
                        {
                            CtlSkenovna2.StavApplikace = string.Format("Odesílání --> {0}", System.IO.Path.GetFileName(Dokument.FileName));

                            byte[] readBytes = File.ReadAllBytes(Dokument.FileName);

                            String ID_DokumentPuvod = "";
                            
                            // Read from this instance, unlike the mode flag: "1" gives Original,
                            // "0" or null gives Digitalizovany, and non-numeric text throws into
                            // the catch below.
                            if (Convert.ToBoolean(Convert.ToInt32(this.SetDokumentOriginal)))
                                ID_DokumentPuvod = "Original";
                            else
                                ID_DokumentPuvod = "Digitalizovany";

                            SOAP.AA_Dokument_New_Pisemnost_Input AA_Dokument_New_Pisemnost_Input = new SOAP.AA_Dokument_New_Pisemnost_Input();
                                        AA_Dokument_New_Pisemnost_Input.DisplayName = System.IO.Path.GetFileName(Dokument.FileName);
                                        AA_Dokument_New_Pisemnost_Input.PathFileName = Dokument.FileName;
                                        AA_Dokument_New_Pisemnost_Input.ID_DokumentPuvod = ID_DokumentPuvod;
                                        AA_Dokument_New_Pisemnost_Input.Obsah = Dokument.Obsah;
                                        AA_Dokument_New_Pisemnost_Input.ObsahBase64 = Convert.ToBase64String(readBytes);
                                        AA_Dokument_New_Pisemnost_Input.PocetListu_DokumentVerze = Convert.ToInt32(Dokument.PocetListu);
                                        // An empty or null value is sent as null.
                                        AA_Dokument_New_Pisemnost_Input.OchrannePrvky_DokumentVerze = ((Dokument.ZajistovaciPrvky != null) && (Dokument.ZajistovaciPrvky.Length > 0)) ? Dokument.ZajistovaciPrvky : null;

                            if (OznaceneIRelease.SetPisemnostEC != "1")
                            {
                                fAthenaConnector.Dokument_New_PisemnostSkenovana_BarCode(Dokument.BarCode, AA_Dokument_New_Pisemnost_Input);
                            }
                            else
                            {
                                fAthenaConnector.Dokument_New_PisemnostSkenovana(Dokument.ZpusobSkenovani, Dokument.EvidencniCislo, AA_Dokument_New_Pisemnost_Input);
                            }


                            MessageBox.Show(string.Format("{0} {1} byl úspěšné vygenerován a odeslán do aplikace", Utils.Lokalizace("Dokument"), System.IO.Path.GetFileName(Dokument.FileName)), "Uložit do aplikace", MessageBoxButtons.OK, MessageBoxIcon.Information);
                            // Saved is set only once the connector call has returned without
                            // throwing.
                            Dokument.Status = TDocument.DocumentStatus.Saved;
                        }
                        else
                        {
                            ret = string.Format("Překročení maximální velikosti {0} '{1}'! Prosím, informujte administrátora aplikace!", Utils.Lokalizace("Dokument_2pad").ToLower(), System.IO.Path.GetFileName(Dokument.FileName));
                            MessageBox.Show(ret, "Chyba při odesílání", MessageBoxButtons.OK, MessageBoxIcon.Error);
                            // The document is marked Corrected instead of Saved, and the file is
                            // still deleted below.
                            Dokument.Status = TDocument.DocumentStatus.Corrected;
                        }
                    }
                    catch (Exception exSendToAthena)
                    {
                        if (OznaceneIRelease.SetPisemnostEC != "1")
                        {
                            // The error text names the bar code or the evidence number, matching
                            // the connector method that was called.
                            ret = Utils.ReturnErrorMessage(exSendToAthena.Message, string.Format("se zadaným čárovým kódem {0}", Dokument.BarCode));
                        }
                        else
                        {
                            ret = Utils.ReturnErrorMessage(exSendToAthena.Message, string.Format("se zadaným evidenčním číslem {0}", Dokument.EvidencniCislo ));
                        }

                        Utils.LogWrite(exSendToAthena.Message, "TReleaseInteractiveApplicationSOAP.Release");
                        MessageBox.Show(ret, "Chyba při odeslání do aplikace", MessageBoxButtons.OK, MessageBoxIcon.Error);
                        Application.DoEvents();
                    }
                }
                else
                {
                    ret = "Odesílání do aplikace bylo stornováno uživatelem";
                }

                // Reached after success, oversize, a send error or a cancel; FileName is cleared
                // so the document no longer points at the deleted file.
                if (File.Exists(Dokument.FileName))
                {
                    File.Delete(Dokument.FileName);
                    Dokument.FileName = null;
                }

                return ret;
            }
            catch (Exception exRelease)
            {
                Utils.LogWrite(exRelease.Message, "TReleaseInteractiveApplicationSOAP.Release");
                // Errors outside the send step are only logged and returned, with no message box
                // and no file deletion.
                return exRelease.Message;
            }
        }
    }
}
