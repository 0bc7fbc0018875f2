using System;
using System.Collections.Generic;
using System.Xml;

namespace SyraLia.Skenovna2
{
    //===============================================================================================

    /// <summary>
    /// Implementuje konfigurační element pro Stage.
    /// </summary>
    /// <remarks>Nechceme, aby implementace vyžadovala konfigurační element.</remarks>
    public class StageConfig : ConfigBase
    {
        //===========================================================================================

        #region inicializace

        public StageConfig(ConfigManager ConfigManager, XmlElement element) : base(ConfigManager, element)
        {
            // A missing className node throws NullReferenceException while the config is being
            // built.
            fClassName = element.SelectSingleNode(CLASSNAMENODE).InnerText;
        }

        public StageConfig()
        {
        }

        #endregion

        #region Properties

        /// <summary>
        /// Plné jméno třídy (včetně jmenného prostoru), která implementuje uzel.
        /// </summary>
        public string ClassName
        {
            get { return fClassName; }
        }

        #endregion

        // Cesta ke konfiguraci uvnitř nodu.
        protected const string CLASSNAMENODE = "className";

        // Hodnota elementu className.
        protected string fClassName;
    }

    //===============================================================================================

    public class StageSetupConfig
    {
        /// <summary>
        /// Konstruktor pro StageSetupConfig.
        /// </summary>
        public StageSetupConfig()
        {}
    }

    //===============================================================================================
    public class ScanConfig : StageConfig
    {
        /// <summary>
        /// Konstruktor pro ScanConfig.
        /// </summary>
        /// <param name="ConfigManager">Objektový model konfigurace.</param>
        /// <param name="element">Element stageConfig.</param>
        public ScanConfig(ConfigManager ConfigManager, XmlElement element)
            : base(ConfigManager, element)
        {
            fScanSetup = ReadScanerSetup(element);
            // The setup is read first because the scanner constructor needs it; a null setup is
            // passed through as it is.
            fScan = ReadScaner(element, fScanSetup);
        }

        public ScanConfig()
        {
        }

        /// <summary>
        /// Prostředek k vytvoření instance konfigurace. Metoda se použije v případě, že se v konfiguračním souboru
        /// nevyskytuje konfigurace k vyskytnuté třídě.
        /// </summary>
        /// <param name="className">Název třídy, pro kterou je třeba vyrobit konfiguraci.</param>
        /// <returns>Konfigurace typu <see cref="IScanSetup"/>.</returns>
        public IScanSetup ConstructScanerSetup(string className)
        {
            try
            {
                Type type = null;
                // The class name is resolved only in this assembly's SyraLia.Skenovna2 namespace.
                type = typeof(IScan).Assembly.GetType("SyraLia.Skenovna2." + className);
                if (type == null)
                {
                    throw new Exception("Scaner nemá správně vyplněnou třídu.");
                }

                object[] setupAttributes = type.GetCustomAttributes(typeof(StageSetupInfoScaningAttribute), true);
                // Exactly one attribute is needed; with none the result is null and no setup is
                // read.
                if (setupAttributes.Length == 1)
                {
                    return (IScanSetup)((StageSetupInfoScaningAttribute)(setupAttributes[0])).StageSetupType.GetConstructor(new System.Type[0]).Invoke(new object[0]);
                }
                else
                {
                    return null;
                }
            }
            catch (Exception ex)
            {
                // Shows the error to the user as well as returning null, so it must run on the UI
                // thread.
                System.Windows.Forms.MessageBox.Show(ex.Message);
                return null;                
            }
        }

        /// <summary>
        /// Metoda implementuje čtení a přečtení konfigurace Scanera.
        /// </summary>
        /// <param name="node">Uzel ve kterém hledat.</param>
        /// <returns>Setup Scanera.</returns>
        public IScanSetup ReadScanerSetup(XmlNode node)
        {
            string className = node.SelectSingleNode(CLASSNAMENODE).InnerText;
            IScanSetup setup = ConstructScanerSetup(className);
            if (setup == null)
            {
                return null;
            }

            setup.InitSetup(node);
            return setup;
        }

        /// <summary>
        /// Metoda implementuje čtení a přečtení konfigurace Scanera.
        /// </summary>
        /// <param name="node">Uzel ve kterém hledat.</param>
        /// <returns>Scaner.</returns>
        public IScan ReadScaner(XmlNode node, IScanSetup scs)
        {
            string className = node.SelectSingleNode(CLASSNAMENODE).InnerText;
            IScan scaner = ConstructScaner(className, scs);
            // ConstructScaner returns null for an unknown class, and null is then returned as it is.
            if (scaner == null)
            {
                return null;
            }

            scaner.Key = ((XmlElement)node).GetAttribute("key");
            scaner.DisplayName = ((XmlElement)node).GetAttribute("name");
            
            return scaner;
        }

        /// <summary>
        /// Vytvoří instanci třídy na základě parametru className.
        /// </summary>
        /// <param name="className">Jméno třídy, která má být vytvořena.</param>
        /// <returns>Vytvořený scaner.</returns>
        public IScan ConstructScaner(string className, IScanSetup scs)
        {
            Type type = null;
            type = typeof(IScan).Assembly.GetType("SyraLia.Skenovna2." + className);
            if (type == null)
            {
                SupportPlugins.Instance.Log("V konfiguračním souboru skenovny se vyskytl scaner, který nemá správně vyplněnou třídu.");
                return null;
            }

            // The scanner needs a public constructor that takes IScanSetup; without one c is null
            // and Invoke throws.
            System.Reflection.ConstructorInfo c = type.GetConstructor(new Type[] { typeof(IScanSetup) });
            return (IScan)c.Invoke(new object[] { scs });
        }


        public IScan Scan
        {
            get
            {
                // Built on demand only when the constructor that reads XML was not used or it gave
                // null.
                if (fScan == null)
                {
                    fScan = ConstructScaner(ClassName, fScanSetup);
                }

                return fScan;
            }
        }

        IScanSetup fScanSetup;
        IScan fScan;
    }

    //=============================================================================================

    public class ConfigDictionary : Dictionary<string, ConfigBase>
    { }

    //=============================================================================================

    public class ScanersDictionary : Dictionary<string, IScan>
    {
        /// <summary>
        /// Vrací první nalezený IScan s odpovídajícím klíčem v dictionary nebo null pokud nic nenalezl.
        /// </summary>
        /// <param name="key">Klíč uzlu.</param>
        /// <returns>Další <see cref="IScan">scaner</see> se zadaným klíčem nebo <c>null</c> pokud nic nenalezle..</returns>
        public IScan GetScanByKey(string key)
        {
            IScan c = null;
            // TryGetValue leaves c null when the key is missing; a null key throws
            // ArgumentNullException.
            TryGetValue(key, out c);
            return c;
        }
    }

    //=============================================================================================

    public class SeparatesDictionary : Dictionary<string, ISeparate>
    {
        /// <summary>
        /// Vrací první nalezený ISeparate s odpovídajícím klíčem v dictionary nebo null pokud nic nenalezl.
        /// </summary>
        /// <param name="key">Klíč.</param>
        /// <returns>Další <see cref="ISeparate">separátor</see> se zadaným klíčem nebo <c>null</c> pokud nic nenalezle..</returns>
        public ISeparate GetSeparateByKey(string key)
        {
            ISeparate s = null;
            // Returns null for a missing key instead of throwing as the indexer would.
            TryGetValue(key, out s);
            return s;
        }
    }

    //=============================================================================================

    public class ReleasesDictionary : Dictionary<string, IRelease>
    {
        /// <summary>
        /// Vrací první nalezený IRelease s odpovídajícím klíčem v dictionary nebo null pokud nic nenalezl.
        /// </summary>
        /// <param name="key">Klíč uzlu.</param>
        /// <returns>Další <see cref="IRelease">release</see> se zadaným klíčem nebo <c>null</c> pokud nic nenalezle..</returns>
        public IRelease GetReleaseByKey(string key)
        {
            IRelease c = null;
            TryGetValue(key, out c);
            return c;
        }
    }

    //=============================================================================================

    public class AdminSettingsDictionary : Dictionary<string, IAdminSettings>
    {
        /// <summary>
        /// Vrací první nalezený IAdminSettings s odpovídajícím klíčem v dictionary nebo null pokud nic nenalezl.
        /// </summary>
        /// <param name="key">Klíč uzlu.</param>
        /// <returns>Další <see cref="IAdminSettings">nastavení</see> se zadaným klíčem nebo <c>null</c> pokud nic nenalezle..</returns>
        public IAdminSettings GetAdminSettingsByKey(string key)
        {
            IAdminSettings c = null;
            TryGetValue(key, out c);
            return c;
		}

    }
    //=============================================================================================
}
