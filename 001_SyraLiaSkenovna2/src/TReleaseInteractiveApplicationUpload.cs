/*
 * Sends the document file to the application through the GaldeTor uploader, using the path,
 * application name and size limit from TReleaseInteractiveAthenaReleaseSetup. Release validates
 * the setup and the file size, uploads with type "doskenovani", and reads an ID_Pozice value from
 * the reply, which the next call on the same instance sends back as a parameter. It returns an
 * empty string on success or a message, and the finally block deletes the temporary file whenever
 * it still exists.
 */
using static SyraLia.Logging;
using System;
using System.IO;
using System.Windows.Forms;

namespace SyraLia.Skenovna2
{
    [StageSetupInfo(typeof(TReleaseInteractiveAthenaReleaseSetup))]
    [ClassInfo("Uložit do aplikace přes Upload")]
    public class TReleaseInteractiveApplicationUpload : TReleaseInteractiveBase
    {
        private TReleaseInteractiveAthenaReleaseSetup releaseSetup;
                
        public override IReleaseSetup Setup
        {
            get
            {
                return releaseSetup;
            }
            set
            {
                releaseSetup = (TReleaseInteractiveAthenaReleaseSetup)value;
            }
        }

        // Parametry posílané do aplikace.
        private string ID_PoziceUpload = "";

        public TReleaseInteractiveApplicationUpload(IReleaseSetup releaseSetup)
        {
            
            this.releaseSetup = (TReleaseInteractiveAthenaReleaseSetup)releaseSetup;
        }

        public override string Release(ConfigManager xmlConfig, TDocument Dokument)
        {
            string ret = "";
            try
            {
                CtlSkenovna2.StavApplikace = "Odesílání do aplikace pomoci Upload...";
                Utils.LogWrite("Odesílání do aplikace pomoci Upload...", "TReleaseInteractiveApplicationUpload.Release", LogSeverity.Info);

                // Early returns still pass through the finally block, so a failed check also
                // deletes the temporary file.
                if (releaseSetup.Rozcestnik == "")
                {
                    ret = "Cesta napojení na aplikace nemůže být prázdná!";
                    MessageBox.Show(ret, "Varování", MessageBoxButtons.OK, MessageBoxIcon.Warning);
                    return ret;
                }

                if (releaseSetup.Aplikace == "")
                {
                    ret = "Nazev aplikace nemůže být prázdný!";
                    MessageBox.Show(ret, "Varování", MessageBoxButtons.OK, MessageBoxIcon.Warning);
                    return ret;
                }

                FileInfo info = new FileInfo(Dokument.FileName);

                // Velikost is parsed with Convert.ToSingle in the current culture and the limit is
                // inclusive: with "1000", a 1000-byte file passes and a 1001-byte file is refused.
                // Non-numeric text throws into the outer catch, which marks the document
                // Corrected.
                if (info.Length > Convert.ToSingle(releaseSetup.Velikost))
                {
                    ret = "Překročení maximální velikosti souboru! Prosím, informujte o tomto administrátora aplikace!";
                    MessageBox.Show(ret, "Varování", MessageBoxButtons.OK, MessageBoxIcon.Warning);
                    return ret;
                }

                GaldeTor.ConnectParameters connParam = new GaldeTor.ConnectParameters();
                GaldeTor.GaldeTor upload = new GaldeTor.GaldeTor();
                connParam.Rozcestnik = releaseSetup.Rozcestnik;
                connParam.Aplikace = releaseSetup.Aplikace;
                connParam.Typ = "doskenovani";
                connParam.Soubor = Dokument.FileName;


                // Set only after an earlier call on this instance received an ID_Pozice, so the
                // first upload goes without parameters.
                if(!String.IsNullOrEmpty(ID_PoziceUpload))
                {
                    connParam.Parametry = "ID_Pozice=" + ID_PoziceUpload;
                }

                try
                {
                    string result = upload.ConnectToServer(connParam);
                                        
                    // Saved is set before the reply is checked; a null reply, or an ID_Pozice
                    // segment without '=', throws and the catch turns the status back to
                    // Corrected.
                    Dokument.Status = TDocument.DocumentStatus.Saved;

                    if (result == null)
                    {
                        throw new Exception("Chyba při napojení do aplikace pomoci Upload. Zkontrolujte prosím cestu napojení a název aplikace.");
                    }

                    // For a reply such as "OK;ID_Pozice=42", the segments are "OK" and
                    // "ID_Pozice=42", and the second yields "42"; any segment containing the text
                    // matches, and a later match overwrites an earlier one.
                    string[] strPom = result.Split(';');
                                                            
                    // Otestování návratové hodnoty.
                    foreach (String s in strPom)
	                {
                        if (s.Contains("ID_Pozice"))
	                    {
                            string[] nodes = s.Split('=');
                            ID_PoziceUpload = nodes[1];
                        }
                    }
                }
                catch (Exception exSendToAthena)
                {
                    ret = exSendToAthena.Message;
                    Dokument.Status = TDocument.DocumentStatus.Corrected;
                }
            }
            catch (Exception exRelease)
            {
                ret = exRelease.Message;
                Dokument.Status = TDocument.DocumentStatus.Corrected;
            }
            finally
            {
                if (File.Exists(Dokument.FileName))
                {
                    File.Delete(Dokument.FileName);
                    Dokument.FileName = null;
                }
            }

            return ret;
        }

    }

}
