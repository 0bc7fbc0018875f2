namespace SyraLia.Skenovna2.SOAP {
    using System;
    using System.ComponentModel;
    using System.Diagnostics;
    using System.Xml.Serialization;

    /// <remarks/>
    [System.Xml.Serialization.XmlIncludeAttribute(typeof(SimpleSoapHeader))]
    [System.SerializableAttribute()]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://tempuri.org/AthenaSOAP/AthenaConnector")]
    [System.Xml.Serialization.XmlRootAttribute(Namespace="http://tempuri.org/AthenaSOAP/AthenaConnector", IsNullable=false)]
    public partial class SoapHeaderBase : System.Web.Services.Protocols.SoapHeader {
        
    }
    
    /// <remarks/>
    [System.SerializableAttribute()]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://tempuri.org/AthenaSOAP/AthenaConnector")]
    [System.Xml.Serialization.XmlRootAttribute(Namespace="http://tempuri.org/AthenaSOAP/AthenaConnector", IsNullable=false)]
    public partial class SimpleSoapHeader : SoapHeaderBase {
        
        private string userNameField;
        
        private string passwordField;
        
        private int iD_PoziceField;
        
        /// <remarks/>
        public string UserName {
            get {
                return this.userNameField;
            }
            set {
                this.userNameField = value;
            }
        }
        
        /// <remarks/>
        public string Password {
            get {
                return this.passwordField;
            }
            set {
                this.passwordField = value;
            }
        }
        
        /// <remarks/>
        public int ID_Pozice {
            get {
                return this.iD_PoziceField;
            }
            set {
                this.iD_PoziceField = value;
            }
        }
        
    }
    
    /// <remarks/>
    [System.SerializableAttribute()]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://tempuri.org/AthenaSOAP/AthenaConnector")]
    public partial class AppInfo_Input {
        
    }
    
    /// <remarks/>
    [System.SerializableAttribute()]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://tempuri.org/AthenaSOAP/AthenaConnector")]
    public partial class AppInfo_Output {
        
        private int iD_UserField;
        
        private string displayName_UserField;
        
        private int iD_PoziceField;
        
        private string displayName_PoziceField;
        
        private string uLO_MaxVelikostSouboruField;
        
        private string sET_JeSyraLiaSkenovnaOCRField;
        
        private string sET_BarcodeIdentifikatorField;
        
        /// <remarks/>
        public int ID_User {
            get {
                return this.iD_UserField;
            }
            set {
                this.iD_UserField = value;
            }
        }
        
        /// <remarks/>
        public string DisplayName_User {
            get {
                return this.displayName_UserField;
            }
            set {
                this.displayName_UserField = value;
            }
        }
        
        /// <remarks/>
        public int ID_Pozice {
            get {
                return this.iD_PoziceField;
            }
            set {
                this.iD_PoziceField = value;
            }
        }
        
        /// <remarks/>
        public string DisplayName_Pozice {
            get {
                return this.displayName_PoziceField;
            }
            set {
                this.displayName_PoziceField = value;
            }
        }
        
        /// <remarks/>
        public string ULO_MaxVelikostSouboru {
            get {
                return this.uLO_MaxVelikostSouboruField;
            }
            set {
                this.uLO_MaxVelikostSouboruField = value;
            }
        }
        
        /// <remarks/>
        public string SET_JeSyraLiaSkenovnaOCR {
            get {
                return this.sET_JeSyraLiaSkenovnaOCRField;
            }
            set {
                this.sET_JeSyraLiaSkenovnaOCRField = value;
            }
        }
        
        /// <remarks/>
        public string SET_BarcodeIdentifikator {
            get {
                return this.sET_BarcodeIdentifikatorField;
            }
            set {
                this.sET_BarcodeIdentifikatorField = value;
            }
        }
        
    }
    
    /// <remarks/>
    [System.SerializableAttribute()]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://tempuri.org/AthenaSOAP/AthenaConnector")]
    public partial class AA_Pozice_All_UserPrava_Input {
        
        private string key_PravaField;
        
        /// <remarks/>
        public string Key_Prava {
            get {
                return this.key_PravaField;
            }
            set {
                this.key_PravaField = value;
            }
        }
        
    }
    
    /// <remarks/>
    [System.SerializableAttribute()]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://tempuri.org/AthenaSOAP/AthenaConnector")]
    public partial class AA_Pozice_All_UserPrava_Output {
        
        private AA_Pozice_All_UserPrava_Item[] pozice_ColField;
        
        /// <remarks/>
        public AA_Pozice_All_UserPrava_Item[] Pozice_Col {
            get {
                return this.pozice_ColField;
            }
            set {
                this.pozice_ColField = value;
            }
        }
        
    }
    
    /// <remarks/>
    [System.SerializableAttribute()]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://tempuri.org/AthenaSOAP/AthenaConnector")]
    public partial class AA_Pozice_All_UserPrava_Item {
        
        private int iDField;
        
        private string displayNameField;
        
        /// <remarks/>
        public int ID {
            get {
                return this.iDField;
            }
            set {
                this.iDField = value;
            }
        }
        
        /// <remarks/>
        public string DisplayName {
            get {
                return this.displayNameField;
            }
            set {
                this.displayNameField = value;
            }
        }
        
    }
    
    /// <remarks/>
    [System.SerializableAttribute()]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://tempuri.org/AthenaSOAP/AthenaConnector")]
    public partial class AA_BarCode_All_Key_Input {
        
        private string keyField;
        
        /// <remarks/>
        public string Key {
            get {
                return this.keyField;
            }
            set {
                this.keyField = value;
            }
        }
        
    }
    
    /// <remarks/>
    [System.SerializableAttribute()]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://tempuri.org/AthenaSOAP/AthenaConnector")]
    public partial class AA_BarCode_All_Key_Output {
        
        private int iDField;
        
        private string iD_BarCodeTypField;
        
        private string displayNameField;
        
        /// <remarks/>
        public int ID {
            get {
                return this.iDField;
            }
            set {
                this.iDField = value;
            }
        }
        
        /// <remarks/>
        public string ID_BarCodeTyp {
            get {
                return this.iD_BarCodeTypField;
            }
            set {
                this.iD_BarCodeTypField = value;
            }
        }
        
        /// <remarks/>
        public string DisplayName {
            get {
                return this.displayNameField;
            }
            set {
                this.displayNameField = value;
            }
        }
        
    }
    
    /// <remarks/>
    [System.SerializableAttribute()]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://tempuri.org/AthenaSOAP/AthenaConnector")]
    public partial class AA_Priloha_All_BarCode_Input {
        
        private int iD_BarCodeField;
        
        /// <remarks/>
        public int ID_BarCode {
            get {
                return this.iD_BarCodeField;
            }
            set {
                this.iD_BarCodeField = value;
            }
        }
        
    }
    
    /// <remarks/>
    [System.SerializableAttribute()]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://tempuri.org/AthenaSOAP/AthenaConnector")]
    public partial class AA_Priloha_All_BarCode_Output {
        
        private string iD_PrilohaStavField;
        
        private string prilohaTyp_DisplayNameField;
        
        private string iD_PrilohaTypJednotka_PrilohaTypField;
        
        private string eC_PisemnostField;
        
        private string key_Barcode_PisemnostField;
        
        /// <remarks/>
        public string ID_PrilohaStav {
            get {
                return this.iD_PrilohaStavField;
            }
            set {
                this.iD_PrilohaStavField = value;
            }
        }
        
        /// <remarks/>
        public string PrilohaTyp_DisplayName {
            get {
                return this.prilohaTyp_DisplayNameField;
            }
            set {
                this.prilohaTyp_DisplayNameField = value;
            }
        }
        
        /// <remarks/>
        public string ID_PrilohaTypJednotka_PrilohaTyp {
            get {
                return this.iD_PrilohaTypJednotka_PrilohaTypField;
            }
            set {
                this.iD_PrilohaTypJednotka_PrilohaTypField = value;
            }
        }
        
        /// <remarks/>
        public string EC_Pisemnost {
            get {
                return this.eC_PisemnostField;
            }
            set {
                this.eC_PisemnostField = value;
            }
        }
        
        /// <remarks/>
        public string Key_Barcode_Pisemnost {
            get {
                return this.key_Barcode_PisemnostField;
            }
            set {
                this.key_Barcode_PisemnostField = value;
            }
        }
        
    }
    
    /// <remarks/>
    [System.Xml.Serialization.XmlIncludeAttribute(typeof(AA_Dokument_New_PisemnostHlavniDokument_Input))]
    [System.SerializableAttribute()]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://tempuri.org/AthenaSOAP/AthenaConnector")]
    public partial class AA_Dokument_New_Pisemnost_Input {
        
        private string displayNameField;
        
        private string pathFileNameField;
        
        private string iD_DokumentPuvodField;
        
        private string obsahField;
        
        private string obsahBase64Field;
        
        private int pocetListu_DokumentVerzeField;
        
        private AA_DokumentVerzeOchrannyPrvek_New_Input[] ochrannePrvky_DokumentVerzeField;
        
        /// <remarks/>
        public string DisplayName {
            get {
                return this.displayNameField;
            }
            set {
                this.displayNameField = value;
            }
        }
        
        /// <remarks/>
        public string PathFileName {
            get {
                return this.pathFileNameField;
            }
            set {
                this.pathFileNameField = value;
            }
        }
        
        /// <remarks/>
        public string ID_DokumentPuvod {
            get {
                return this.iD_DokumentPuvodField;
            }
            set {
                this.iD_DokumentPuvodField = value;
            }
        }
        
        /// <remarks/>
        public string Obsah {
            get {
                return this.obsahField;
            }
            set {
                this.obsahField = value;
            }
        }
        
        /// <remarks/>
        public string ObsahBase64 {
            get {
                return this.obsahBase64Field;
            }
            set {
                this.obsahBase64Field = value;
            }
        }
        
        /// <remarks/>
        public int PocetListu_DokumentVerze {
            get {
                return this.pocetListu_DokumentVerzeField;
            }
            set {
                this.pocetListu_DokumentVerzeField = value;
            }
        }
        
        /// <remarks/>
        public AA_DokumentVerzeOchrannyPrvek_New_Input[] OchrannePrvky_DokumentVerze {
            get {
                return this.ochrannePrvky_DokumentVerzeField;
            }
            set {
                this.ochrannePrvky_DokumentVerzeField = value;
            }
        }
        
    }
    
    /// <remarks/>
    [System.Xml.Serialization.XmlIncludeAttribute(typeof(AA_Dokument_New_PisemnostHlavniDokument_Output))]
    [System.SerializableAttribute()]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://tempuri.org/AthenaSOAP/AthenaConnector")]
    public partial class AA_Dokument_New_Pisemnost_Output {
        
    }
    
    /// <remarks/>
    [System.SerializableAttribute()]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://tempuri.org/AthenaSOAP/AthenaConnector")]
    public partial class AA_Dokument_New_PisemnostHlavniDokument_Input : AA_Dokument_New_Pisemnost_Input {
        
    }
    
    /// <remarks/>
    [System.SerializableAttribute()]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://tempuri.org/AthenaSOAP/AthenaConnector")]
    public partial class AA_Dokument_New_PisemnostHlavniDokument_Output : AA_Dokument_New_Pisemnost_Output {
        
    }
    
    /// <remarks/>
    [System.SerializableAttribute()]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://tempuri.org/AthenaSOAP/AthenaConnector")]
    public partial class AA_Dokument_New_Adresar_Input {
        
    }
    
    /// <remarks/>
    [System.SerializableAttribute()]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://tempuri.org/AthenaSOAP/AthenaConnector")]
    public partial class AA_Dokument_New_Adresar_Output {
        
    }
    
    /// <remarks/>
    [System.SerializableAttribute()]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://tempuri.org/AthenaSOAP/AthenaConnector")]
    public partial class AA_Pisemnost_All_BarCode_Input {
        
    }
    
    /// <remarks/>
    [System.SerializableAttribute()]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://tempuri.org/AthenaSOAP/AthenaConnector")]
    public partial class AA_Pisemnost_All_BarCode_Output {
        
    }
    
    /// <remarks/>
    [System.SerializableAttribute()]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://tempuri.org/AthenaSOAP/AthenaConnector")]
    public partial class AA_DokumentVerzeOchrannyPrvek_New_Input {
        
        private string iD_DokumentVerzeOchrannyPrvekTypField;
        
        private string popisField;
        
        /// <remarks/>
        public string ID_DokumentVerzeOchrannyPrvekTyp {
            get {
                return this.iD_DokumentVerzeOchrannyPrvekTypField;
            }
            set {
                this.iD_DokumentVerzeOchrannyPrvekTypField = value;
            }
        }
        
        /// <remarks/>
        public string Popis {
            get {
                return this.popisField;
            }
            set {
                this.popisField = value;
            }
        }
        
    }
    
    /// <remarks/>
    [System.SerializableAttribute()]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://tempuri.org/AthenaSOAP/AthenaConnector")]
    public partial class AA_DokumentVerzeOchrannyPrvek_New_Output {
        
    }
    
    /// <remarks/>
    [System.SerializableAttribute()]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://tempuri.org/AthenaSOAP/AthenaConnector")]
    public partial class AA_DokumentVerzeOchrannyPrvekTyp_All_Input {
        
    }
    
    /// <remarks/>
    [System.SerializableAttribute()]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://tempuri.org/AthenaSOAP/AthenaConnector")]
    public partial class AA_DokumentVerzeOchrannyPrvekTyp_All_Output {
        
        private AA_DokumentVerzeOchrannyPrvekTyp_All_Output_Item[] dokumentVerzeOchrannyPrvekTyp_ColField;
        
        /// <remarks/>
        public AA_DokumentVerzeOchrannyPrvekTyp_All_Output_Item[] DokumentVerzeOchrannyPrvekTyp_Col {
            get {
                return this.dokumentVerzeOchrannyPrvekTyp_ColField;
            }
            set {
                this.dokumentVerzeOchrannyPrvekTyp_ColField = value;
            }
        }
        
    }
    
    /// <remarks/>
    [System.SerializableAttribute()]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://tempuri.org/AthenaSOAP/AthenaConnector")]
    public partial class AA_DokumentVerzeOchrannyPrvekTyp_All_Output_Item {
        
        private string iDField;
        
        private string displayNameField;
        
        private bool jePopisField;
        
        /// <remarks/>
        public string ID {
            get {
                return this.iDField;
            }
            set {
                this.iDField = value;
            }
        }
        
        /// <remarks/>
        public string DisplayName {
            get {
                return this.displayNameField;
            }
            set {
                this.displayNameField = value;
            }
        }
        
        /// <remarks/>
        public bool JePopis {
            get {
                return this.jePopisField;
            }
            set {
                this.jePopisField = value;
            }
        }
        
    }
    
    /// <remarks/>
    [System.SerializableAttribute()]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://tempuri.org/AthenaSOAP/AthenaConnector")]
    public partial class LC_LocalizationText_All_InputOutput {
        
        private TLocalizationText[] localizationText_ColField;
        
        /// <remarks/>
        public TLocalizationText[] LocalizationText_Col {
            get {
                return this.localizationText_ColField;
            }
            set {
                this.localizationText_ColField = value;
            }
        }
        
    }
    
    /// <remarks/>
    [System.SerializableAttribute()]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://tempuri.org/AthenaSOAP/AthenaConnector")]
    public partial class TLocalizationText {
        
        private string keyField;
        
        private string valueField;
        
        /// <remarks/>
        public string Key {
            get {
                return this.keyField;
            }
            set {
                this.keyField = value;
            }
        }
        
        /// <remarks/>
        public string Value {
            get {
                return this.valueField;
            }
            set {
                this.valueField = value;
            }
        }
        
    }
    
    /// <remarks/>
    [System.SerializableAttribute()]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://tempuri.org/AthenaSOAP/AthenaConnector")]
    public partial class DM_Soubor_ConvertToPDFA_Input {
        
        private string displayNameField;
        
        private byte[] bytesField;
        
        private bool isOCRField;
        
        /// <remarks/>
        public string DisplayName {
            get {
                return this.displayNameField;
            }
            set {
                this.displayNameField = value;
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute(DataType="base64Binary")]
        public byte[] Bytes {
            get {
                return this.bytesField;
            }
            set {
                this.bytesField = value;
            }
        }
        
        /// <remarks/>
        public bool IsOCR {
            get {
                return this.isOCRField;
            }
            set {
                this.isOCRField = value;
            }
        }
        
    }
    
    /// <remarks/>
    [System.SerializableAttribute()]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://tempuri.org/AthenaSOAP/AthenaConnector")]
    public partial class DM_Soubor_ConvertToPDFA_Output {
        
        private byte[] bytesField;
        
        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute(DataType="base64Binary")]
        public byte[] Bytes {
            get {
                return this.bytesField;
            }
            set {
                this.bytesField = value;
            }
        }
        
    }
    
    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3761.0")]
    public delegate void AA_BarCode_All_KeyCompletedEventHandler(object sender, AA_BarCode_All_KeyCompletedEventArgs e);
    
    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3761.0")]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    public partial class AA_BarCode_All_KeyCompletedEventArgs : System.ComponentModel.AsyncCompletedEventArgs {
        
        private object[] results;
        
        internal AA_BarCode_All_KeyCompletedEventArgs(object[] results, System.Exception exception, bool cancelled, object userState) : 
                base(exception, cancelled, userState) {
            this.results = results;
        }
        
        /// <remarks/>
        public AA_BarCode_All_Key_Output Result {
            get {
                this.RaiseExceptionIfNecessary();
                return ((AA_BarCode_All_Key_Output)(this.results[0]));
            }
        }
    }
    
    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3761.0")]
    public delegate void AA_Dokument_New_PisemnostCompletedEventHandler(object sender, AA_Dokument_New_PisemnostCompletedEventArgs e);
    
    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3761.0")]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    public partial class AA_Dokument_New_PisemnostCompletedEventArgs : System.ComponentModel.AsyncCompletedEventArgs {
        
        private object[] results;
        
        internal AA_Dokument_New_PisemnostCompletedEventArgs(object[] results, System.Exception exception, bool cancelled, object userState) : 
                base(exception, cancelled, userState) {
            this.results = results;
        }
        
        /// <remarks/>
        public AA_Dokument_New_Pisemnost_Output Result {
            get {
                this.RaiseExceptionIfNecessary();
                return ((AA_Dokument_New_Pisemnost_Output)(this.results[0]));
            }
        }
    }
    
    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3761.0")]
    public delegate void AA_Dokument_New_AdresarCompletedEventHandler(object sender, AA_Dokument_New_AdresarCompletedEventArgs e);
    
    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3761.0")]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    public partial class AA_Dokument_New_AdresarCompletedEventArgs : System.ComponentModel.AsyncCompletedEventArgs {
        
        private object[] results;
        
        internal AA_Dokument_New_AdresarCompletedEventArgs(object[] results, System.Exception exception, bool cancelled, object userState) : 
                base(exception, cancelled, userState) {
            this.results = results;
        }
        
        /// <remarks/>
        public AA_Dokument_New_Adresar_Output Result {
            get {
                this.RaiseExceptionIfNecessary();
                return ((AA_Dokument_New_Adresar_Output)(this.results[0]));
            }
        }
    }
    
    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3761.0")]
    public delegate void AA_Pisemnost_All_BarCodeCompletedEventHandler(object sender, AA_Pisemnost_All_BarCodeCompletedEventArgs e);
    
    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3761.0")]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    public partial class AA_Pisemnost_All_BarCodeCompletedEventArgs : System.ComponentModel.AsyncCompletedEventArgs {
        
        private object[] results;
        
        internal AA_Pisemnost_All_BarCodeCompletedEventArgs(object[] results, System.Exception exception, bool cancelled, object userState) : 
                base(exception, cancelled, userState) {
            this.results = results;
        }
        
        /// <remarks/>
        public AA_Pisemnost_All_BarCode_Output Result {
            get {
                this.RaiseExceptionIfNecessary();
                return ((AA_Pisemnost_All_BarCode_Output)(this.results[0]));
            }
        }
    }
    
    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3761.0")]
    public delegate void Dokument_New_PisemnostSkenovana_BarCodeCompletedEventHandler(object sender, Dokument_New_PisemnostSkenovana_BarCodeCompletedEventArgs e);
    
    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3761.0")]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    public partial class Dokument_New_PisemnostSkenovana_BarCodeCompletedEventArgs : System.ComponentModel.AsyncCompletedEventArgs {
        
        private object[] results;
        
        internal Dokument_New_PisemnostSkenovana_BarCodeCompletedEventArgs(object[] results, System.Exception exception, bool cancelled, object userState) : 
                base(exception, cancelled, userState) {
            this.results = results;
        }
        
        /// <remarks/>
        public System.Data.DataSet Result {
            get {
                this.RaiseExceptionIfNecessary();
                return ((System.Data.DataSet)(this.results[0]));
            }
        }
    }
    
    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3761.0")]
    public delegate void Dokument_New_PisemnostSkenovanaCompletedEventHandler(object sender, Dokument_New_PisemnostSkenovanaCompletedEventArgs e);
    
    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3761.0")]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    public partial class Dokument_New_PisemnostSkenovanaCompletedEventArgs : System.ComponentModel.AsyncCompletedEventArgs {
        
        private object[] results;
        
        internal Dokument_New_PisemnostSkenovanaCompletedEventArgs(object[] results, System.Exception exception, bool cancelled, object userState) : 
                base(exception, cancelled, userState) {
            this.results = results;
        }
        
        /// <remarks/>
        public System.Data.DataSet Result {
            get {
                this.RaiseExceptionIfNecessary();
                return ((System.Data.DataSet)(this.results[0]));
            }
        }
    }
    
    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3761.0")]
    public delegate void Dokument_New_PrevodDoElektronickeFormy_Pisemnost_BarCodeCompletedEventHandler(object sender, Dokument_New_PrevodDoElektronickeFormy_Pisemnost_BarCodeCompletedEventArgs e);
    
    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3761.0")]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    public partial class Dokument_New_PrevodDoElektronickeFormy_Pisemnost_BarCodeCompletedEventArgs : System.ComponentModel.AsyncCompletedEventArgs {
        
        private object[] results;
        
        internal Dokument_New_PrevodDoElektronickeFormy_Pisemnost_BarCodeCompletedEventArgs(object[] results, System.Exception exception, bool cancelled, object userState) : 
                base(exception, cancelled, userState) {
            this.results = results;
        }
        
        /// <remarks/>
        public System.Data.DataSet Result {
            get {
                this.RaiseExceptionIfNecessary();
                return ((System.Data.DataSet)(this.results[0]));
            }
        }
    }
    
    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3761.0")]
    public delegate void Dokument_New_PrevodDoElektronickeFormy_PisemnostCompletedEventHandler(object sender, Dokument_New_PrevodDoElektronickeFormy_PisemnostCompletedEventArgs e);
    
    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3761.0")]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    public partial class Dokument_New_PrevodDoElektronickeFormy_PisemnostCompletedEventArgs : System.ComponentModel.AsyncCompletedEventArgs {
        
        private object[] results;
        
        internal Dokument_New_PrevodDoElektronickeFormy_PisemnostCompletedEventArgs(object[] results, System.Exception exception, bool cancelled, object userState) : 
                base(exception, cancelled, userState) {
            this.results = results;
        }
        
        /// <remarks/>
        public System.Data.DataSet Result {
            get {
                this.RaiseExceptionIfNecessary();
                return ((System.Data.DataSet)(this.results[0]));
            }
        }
    }
    
    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3761.0")]
    public delegate void Dokument_New_PrilohaSkenovana_BarCodeCompletedEventHandler(object sender, Dokument_New_PrilohaSkenovana_BarCodeCompletedEventArgs e);
    
    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3761.0")]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    public partial class Dokument_New_PrilohaSkenovana_BarCodeCompletedEventArgs : System.ComponentModel.AsyncCompletedEventArgs {
        
        private object[] results;
        
        internal Dokument_New_PrilohaSkenovana_BarCodeCompletedEventArgs(object[] results, System.Exception exception, bool cancelled, object userState) : 
                base(exception, cancelled, userState) {
            this.results = results;
        }
        
        /// <remarks/>
        public System.Data.DataSet Result {
            get {
                this.RaiseExceptionIfNecessary();
                return ((System.Data.DataSet)(this.results[0]));
            }
        }
    }
    
    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3761.0")]
    public delegate void Dokument_New_PrilohaSkenovanaCompletedEventHandler(object sender, Dokument_New_PrilohaSkenovanaCompletedEventArgs e);
    
    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3761.0")]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    public partial class Dokument_New_PrilohaSkenovanaCompletedEventArgs : System.ComponentModel.AsyncCompletedEventArgs {
        
        private object[] results;
        
        internal Dokument_New_PrilohaSkenovanaCompletedEventArgs(object[] results, System.Exception exception, bool cancelled, object userState) : 
                base(exception, cancelled, userState) {
            this.results = results;
        }
        
        /// <remarks/>
        public System.Data.DataSet Result {
            get {
                this.RaiseExceptionIfNecessary();
                return ((System.Data.DataSet)(this.results[0]));
            }
        }
    }
    
    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3761.0")]
    public delegate void Dokument_New_PrevodDoElektronickeFormy_Priloha_BarCodeCompletedEventHandler(object sender, Dokument_New_PrevodDoElektronickeFormy_Priloha_BarCodeCompletedEventArgs e);
    
    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3761.0")]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    public partial class Dokument_New_PrevodDoElektronickeFormy_Priloha_BarCodeCompletedEventArgs : System.ComponentModel.AsyncCompletedEventArgs {
        
        private object[] results;
        
        internal Dokument_New_PrevodDoElektronickeFormy_Priloha_BarCodeCompletedEventArgs(object[] results, System.Exception exception, bool cancelled, object userState) : 
                base(exception, cancelled, userState) {
            this.results = results;
        }
        
        /// <remarks/>
        public System.Data.DataSet Result {
            get {
                this.RaiseExceptionIfNecessary();
                return ((System.Data.DataSet)(this.results[0]));
            }
        }
    }
    
    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3761.0")]
    public delegate void Dokument_New_PrevodDoElektronickeFormy_PrilohaCompletedEventHandler(object sender, Dokument_New_PrevodDoElektronickeFormy_PrilohaCompletedEventArgs e);
    
    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3761.0")]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    public partial class Dokument_New_PrevodDoElektronickeFormy_PrilohaCompletedEventArgs : System.ComponentModel.AsyncCompletedEventArgs {
        
        private object[] results;
        
        internal Dokument_New_PrevodDoElektronickeFormy_PrilohaCompletedEventArgs(object[] results, System.Exception exception, bool cancelled, object userState) : 
                base(exception, cancelled, userState) {
            this.results = results;
        }
        
        /// <remarks/>
        public System.Data.DataSet Result {
            get {
                this.RaiseExceptionIfNecessary();
                return ((System.Data.DataSet)(this.results[0]));
            }
        }
    }
    
    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3761.0")]
    public delegate void AA_DokumentVerzeOchrannyPrvek_NewCompletedEventHandler(object sender, AA_DokumentVerzeOchrannyPrvek_NewCompletedEventArgs e);
    
    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3761.0")]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    public partial class AA_DokumentVerzeOchrannyPrvek_NewCompletedEventArgs : System.ComponentModel.AsyncCompletedEventArgs {
        
        private object[] results;
        
        internal AA_DokumentVerzeOchrannyPrvek_NewCompletedEventArgs(object[] results, System.Exception exception, bool cancelled, object userState) : 
                base(exception, cancelled, userState) {
            this.results = results;
        }
        
        /// <remarks/>
        public AA_DokumentVerzeOchrannyPrvek_New_Output Result {
            get {
                this.RaiseExceptionIfNecessary();
                return ((AA_DokumentVerzeOchrannyPrvek_New_Output)(this.results[0]));
            }
        }
    }
    
    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3761.0")]
    public delegate void AA_DokumentVerzeOchrannyPrvekTyp_AllCompletedEventHandler(object sender, AA_DokumentVerzeOchrannyPrvekTyp_AllCompletedEventArgs e);
    
    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3761.0")]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    public partial class AA_DokumentVerzeOchrannyPrvekTyp_AllCompletedEventArgs : System.ComponentModel.AsyncCompletedEventArgs {
        
        private object[] results;
        
        internal AA_DokumentVerzeOchrannyPrvekTyp_AllCompletedEventArgs(object[] results, System.Exception exception, bool cancelled, object userState) : 
                base(exception, cancelled, userState) {
            this.results = results;
        }
        
        /// <remarks/>
        public AA_DokumentVerzeOchrannyPrvekTyp_All_Output Result {
            get {
                this.RaiseExceptionIfNecessary();
                return ((AA_DokumentVerzeOchrannyPrvekTyp_All_Output)(this.results[0]));
            }
        }
    }
    
    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3761.0")]
    public delegate void LC_LocalizationText_AllCompletedEventHandler(object sender, LC_LocalizationText_AllCompletedEventArgs e);
    
    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3761.0")]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    public partial class LC_LocalizationText_AllCompletedEventArgs : System.ComponentModel.AsyncCompletedEventArgs {
        
        private object[] results;
        
        internal LC_LocalizationText_AllCompletedEventArgs(object[] results, System.Exception exception, bool cancelled, object userState) : 
                base(exception, cancelled, userState) {
            this.results = results;
        }
        
        /// <remarks/>
        public LC_LocalizationText_All_InputOutput Result {
            get {
                this.RaiseExceptionIfNecessary();
                return ((LC_LocalizationText_All_InputOutput)(this.results[0]));
            }
        }
    }
    
    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3761.0")]
    public delegate void AA_Priloha_All_BarCodeCompletedEventHandler(object sender, AA_Priloha_All_BarCodeCompletedEventArgs e);
    
    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3761.0")]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    public partial class AA_Priloha_All_BarCodeCompletedEventArgs : System.ComponentModel.AsyncCompletedEventArgs {
        
        private object[] results;
        
        internal AA_Priloha_All_BarCodeCompletedEventArgs(object[] results, System.Exception exception, bool cancelled, object userState) : 
                base(exception, cancelled, userState) {
            this.results = results;
        }
        
        /// <remarks/>
        public AA_Priloha_All_BarCode_Output Result {
            get {
                this.RaiseExceptionIfNecessary();
                return ((AA_Priloha_All_BarCode_Output)(this.results[0]));
            }
        }
    }
    
    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3761.0")]
    public delegate void AppInfoCompletedEventHandler(object sender, AppInfoCompletedEventArgs e);
    
    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3761.0")]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    public partial class AppInfoCompletedEventArgs : System.ComponentModel.AsyncCompletedEventArgs {
        
        private object[] results;
        
        internal AppInfoCompletedEventArgs(object[] results, System.Exception exception, bool cancelled, object userState) : 
                base(exception, cancelled, userState) {
            this.results = results;
        }
        
        /// <remarks/>
        public AppInfo_Output Result {
            get {
                this.RaiseExceptionIfNecessary();
                return ((AppInfo_Output)(this.results[0]));
            }
        }
    }
    
    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3761.0")]
    public delegate void AA_Pozice_All_UserPravaCompletedEventHandler(object sender, AA_Pozice_All_UserPravaCompletedEventArgs e);
    
    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3761.0")]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    public partial class AA_Pozice_All_UserPravaCompletedEventArgs : System.ComponentModel.AsyncCompletedEventArgs {
        
        private object[] results;
        
        internal AA_Pozice_All_UserPravaCompletedEventArgs(object[] results, System.Exception exception, bool cancelled, object userState) : 
                base(exception, cancelled, userState) {
            this.results = results;
        }
        
        /// <remarks/>
        public AA_Pozice_All_UserPrava_Output Result {
            get {
                this.RaiseExceptionIfNecessary();
                return ((AA_Pozice_All_UserPrava_Output)(this.results[0]));
            }
        }
    }
    
    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3761.0")]
    public delegate void DM_Soubor_ConvertToPDFACompletedEventHandler(object sender, DM_Soubor_ConvertToPDFACompletedEventArgs e);
    
    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3761.0")]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    public partial class DM_Soubor_ConvertToPDFACompletedEventArgs : System.ComponentModel.AsyncCompletedEventArgs {
        
        private object[] results;
        
        internal DM_Soubor_ConvertToPDFACompletedEventArgs(object[] results, System.Exception exception, bool cancelled, object userState) : 
                base(exception, cancelled, userState) {
            this.results = results;
        }
        
        /// <remarks/>
        public DM_Soubor_ConvertToPDFA_Output Result {
            get {
                this.RaiseExceptionIfNecessary();
                return ((DM_Soubor_ConvertToPDFA_Output)(this.results[0]));
            }
        }
    }
    
}
