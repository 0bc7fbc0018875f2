namespace SyraLia.Skenovna2.SOAP {
    using System.Diagnostics;
    using System.Web.Services;
    using System.ComponentModel;
    using System.Web.Services.Protocols;
    using System;
    using System.Xml.Serialization;
    
    
    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3761.0")]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Web.Services.WebServiceBindingAttribute(Name="AthenaConnectorSoap", Namespace="http://tempuri.org/AthenaSOAP/AthenaConnector")]
    [System.Xml.Serialization.XmlIncludeAttribute(typeof(AA_Dokument_New_PisemnostHlavniDokument_Output))]
    [System.Xml.Serialization.XmlIncludeAttribute(typeof(AA_Dokument_New_PisemnostHlavniDokument_Input))]
    [System.Xml.Serialization.XmlIncludeAttribute(typeof(SoapHeaderBase))]
    public class AthenaConnector : System.Web.Services.Protocols.SoapHttpClientProtocol {
        
        private SimpleSoapHeader simpleSoapHeaderValueField;
        
        private System.Threading.SendOrPostCallback AA_BarCode_All_KeyOperationCompleted;
        
        private System.Threading.SendOrPostCallback AA_Dokument_New_PisemnostOperationCompleted;
        
        private System.Threading.SendOrPostCallback AA_Dokument_New_AdresarOperationCompleted;
        
        private System.Threading.SendOrPostCallback AA_Pisemnost_All_BarCodeOperationCompleted;
        
        private System.Threading.SendOrPostCallback Dokument_New_PisemnostSkenovana_BarCodeOperationCompleted;
        
        private System.Threading.SendOrPostCallback Dokument_New_PisemnostSkenovanaOperationCompleted;
        
        private System.Threading.SendOrPostCallback Dokument_New_PrevodDoElektronickeFormy_Pisemnost_BarCodeOperationCompleted;
        
        private System.Threading.SendOrPostCallback Dokument_New_PrevodDoElektronickeFormy_PisemnostOperationCompleted;
        
        private System.Threading.SendOrPostCallback Dokument_New_PrilohaSkenovana_BarCodeOperationCompleted;
        
        private System.Threading.SendOrPostCallback Dokument_New_PrilohaSkenovanaOperationCompleted;
        
        private System.Threading.SendOrPostCallback Dokument_New_PrevodDoElektronickeFormy_Priloha_BarCodeOperationCompleted;
        
        private System.Threading.SendOrPostCallback Dokument_New_PrevodDoElektronickeFormy_PrilohaOperationCompleted;
        
        private System.Threading.SendOrPostCallback AA_DokumentVerzeOchrannyPrvek_NewOperationCompleted;
        
        private System.Threading.SendOrPostCallback AA_DokumentVerzeOchrannyPrvekTyp_AllOperationCompleted;
        
        private System.Threading.SendOrPostCallback LC_LocalizationText_AllOperationCompleted;
        
        private System.Threading.SendOrPostCallback AA_Priloha_All_BarCodeOperationCompleted;
        
        private System.Threading.SendOrPostCallback AppInfoOperationCompleted;
        
        private System.Threading.SendOrPostCallback AA_Pozice_All_UserPravaOperationCompleted;
        
        private System.Threading.SendOrPostCallback DM_Soubor_ConvertToPDFAOperationCompleted;
        
        private bool useDefaultCredentialsSetExplicitly;
        
        /// <remarks/>
        public AthenaConnector() {
            this.Url = global::SyraLia.Skenovna2.Properties.Settings.Default.SyraLia_Skenovna2_SOAP_AthenaConnector;
            if ((this.IsLocalFileSystemWebService(this.Url) == true)) {
                this.UseDefaultCredentials = true;
                this.useDefaultCredentialsSetExplicitly = false;
            }
            else {
                this.useDefaultCredentialsSetExplicitly = true;
            }
        }
        
        /// <remarks/>
        public SimpleSoapHeader SimpleSoapHeaderValue {
            get {
                return this.simpleSoapHeaderValueField;
            }
            set {
                this.simpleSoapHeaderValueField = value;
            }
        }
        
        /// <remarks/>
        public new string Url {
            get {
                return base.Url;
            }
            set {
                if ((((this.IsLocalFileSystemWebService(base.Url) == true) 
                            && (this.useDefaultCredentialsSetExplicitly == false)) 
                            && (this.IsLocalFileSystemWebService(value) == false))) {
                    base.UseDefaultCredentials = false;
                }
                base.Url = value;
            }
        }
        
        /// <remarks/>
        public new bool UseDefaultCredentials {
            get {
                return base.UseDefaultCredentials;
            }
            set {
                base.UseDefaultCredentials = value;
                this.useDefaultCredentialsSetExplicitly = true;
            }
        }
        
        /// <remarks/>
        public event AA_BarCode_All_KeyCompletedEventHandler AA_BarCode_All_KeyCompleted;
        
        /// <remarks/>
        public event AA_Dokument_New_PisemnostCompletedEventHandler AA_Dokument_New_PisemnostCompleted;
        
        /// <remarks/>
        public event AA_Dokument_New_AdresarCompletedEventHandler AA_Dokument_New_AdresarCompleted;
        
        /// <remarks/>
        public event AA_Pisemnost_All_BarCodeCompletedEventHandler AA_Pisemnost_All_BarCodeCompleted;
        
        /// <remarks/>
        public event Dokument_New_PisemnostSkenovana_BarCodeCompletedEventHandler Dokument_New_PisemnostSkenovana_BarCodeCompleted;
        
        /// <remarks/>
        public event Dokument_New_PisemnostSkenovanaCompletedEventHandler Dokument_New_PisemnostSkenovanaCompleted;
        
        /// <remarks/>
        public event Dokument_New_PrevodDoElektronickeFormy_Pisemnost_BarCodeCompletedEventHandler Dokument_New_PrevodDoElektronickeFormy_Pisemnost_BarCodeCompleted;
        
        /// <remarks/>
        public event Dokument_New_PrevodDoElektronickeFormy_PisemnostCompletedEventHandler Dokument_New_PrevodDoElektronickeFormy_PisemnostCompleted;
        
        /// <remarks/>
        public event Dokument_New_PrilohaSkenovana_BarCodeCompletedEventHandler Dokument_New_PrilohaSkenovana_BarCodeCompleted;
        
        /// <remarks/>
        public event Dokument_New_PrilohaSkenovanaCompletedEventHandler Dokument_New_PrilohaSkenovanaCompleted;
        
        /// <remarks/>
        public event Dokument_New_PrevodDoElektronickeFormy_Priloha_BarCodeCompletedEventHandler Dokument_New_PrevodDoElektronickeFormy_Priloha_BarCodeCompleted;
        
        /// <remarks/>
        public event Dokument_New_PrevodDoElektronickeFormy_PrilohaCompletedEventHandler Dokument_New_PrevodDoElektronickeFormy_PrilohaCompleted;
        
        /// <remarks/>
        public event AA_DokumentVerzeOchrannyPrvek_NewCompletedEventHandler AA_DokumentVerzeOchrannyPrvek_NewCompleted;
        
        /// <remarks/>
        public event AA_DokumentVerzeOchrannyPrvekTyp_AllCompletedEventHandler AA_DokumentVerzeOchrannyPrvekTyp_AllCompleted;
        
        /// <remarks/>
        public event LC_LocalizationText_AllCompletedEventHandler LC_LocalizationText_AllCompleted;
        
        /// <remarks/>
        public event AA_Priloha_All_BarCodeCompletedEventHandler AA_Priloha_All_BarCodeCompleted;
        
        /// <remarks/>
        public event AppInfoCompletedEventHandler AppInfoCompleted;
        
        /// <remarks/>
        public event AA_Pozice_All_UserPravaCompletedEventHandler AA_Pozice_All_UserPravaCompleted;
        
        /// <remarks/>
        public event DM_Soubor_ConvertToPDFACompletedEventHandler DM_Soubor_ConvertToPDFACompleted;
        
        /// <remarks/>
        [System.Web.Services.Protocols.SoapHeaderAttribute("SimpleSoapHeaderValue")]
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/AthenaSOAP/AthenaConnector/AA_BarCode_All_Key", RequestNamespace="http://tempuri.org/AthenaSOAP/AthenaConnector", ResponseNamespace="http://tempuri.org/AthenaSOAP/AthenaConnector", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public AA_BarCode_All_Key_Output AA_BarCode_All_Key(AA_BarCode_All_Key_Input Input) {
            object[] results = this.Invoke("AA_BarCode_All_Key", new object[] {
                        Input});
            return ((AA_BarCode_All_Key_Output)(results[0]));
        }
        
        /// <remarks/>
        public void AA_BarCode_All_KeyAsync(AA_BarCode_All_Key_Input Input) {
            this.AA_BarCode_All_KeyAsync(Input, null);
        }
        
        /// <remarks/>
        public void AA_BarCode_All_KeyAsync(AA_BarCode_All_Key_Input Input, object userState) {
            if ((this.AA_BarCode_All_KeyOperationCompleted == null)) {
                this.AA_BarCode_All_KeyOperationCompleted = new System.Threading.SendOrPostCallback(this.OnAA_BarCode_All_KeyOperationCompleted);
            }
            this.InvokeAsync("AA_BarCode_All_Key", new object[] {
                        Input}, this.AA_BarCode_All_KeyOperationCompleted, userState);
        }
        
        private void OnAA_BarCode_All_KeyOperationCompleted(object arg) {
            if ((this.AA_BarCode_All_KeyCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.AA_BarCode_All_KeyCompleted(this, new AA_BarCode_All_KeyCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        /// <remarks/>
        [System.Web.Services.Protocols.SoapHeaderAttribute("SimpleSoapHeaderValue")]
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/AthenaSOAP/AthenaConnector/AA_Dokument_New_Pisemnost", RequestNamespace="http://tempuri.org/AthenaSOAP/AthenaConnector", ResponseNamespace="http://tempuri.org/AthenaSOAP/AthenaConnector", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public AA_Dokument_New_Pisemnost_Output AA_Dokument_New_Pisemnost(AA_Dokument_New_Pisemnost_Input Input) {
            object[] results = this.Invoke("AA_Dokument_New_Pisemnost", new object[] {
                        Input});
            return ((AA_Dokument_New_Pisemnost_Output)(results[0]));
        }
        
        /// <remarks/>
        public void AA_Dokument_New_PisemnostAsync(AA_Dokument_New_Pisemnost_Input Input) {
            this.AA_Dokument_New_PisemnostAsync(Input, null);
        }
        
        /// <remarks/>
        public void AA_Dokument_New_PisemnostAsync(AA_Dokument_New_Pisemnost_Input Input, object userState) {
            if ((this.AA_Dokument_New_PisemnostOperationCompleted == null)) {
                this.AA_Dokument_New_PisemnostOperationCompleted = new System.Threading.SendOrPostCallback(this.OnAA_Dokument_New_PisemnostOperationCompleted);
            }
            this.InvokeAsync("AA_Dokument_New_Pisemnost", new object[] {
                        Input}, this.AA_Dokument_New_PisemnostOperationCompleted, userState);
        }
        
        private void OnAA_Dokument_New_PisemnostOperationCompleted(object arg) {
            if ((this.AA_Dokument_New_PisemnostCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.AA_Dokument_New_PisemnostCompleted(this, new AA_Dokument_New_PisemnostCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        /// <remarks/>
        [System.Web.Services.Protocols.SoapHeaderAttribute("SimpleSoapHeaderValue")]
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/AthenaSOAP/AthenaConnector/AA_Dokument_New_Adresar", RequestNamespace="http://tempuri.org/AthenaSOAP/AthenaConnector", ResponseNamespace="http://tempuri.org/AthenaSOAP/AthenaConnector", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public AA_Dokument_New_Adresar_Output AA_Dokument_New_Adresar(AA_Dokument_New_Adresar_Input Input) {
            object[] results = this.Invoke("AA_Dokument_New_Adresar", new object[] {
                        Input});
            return ((AA_Dokument_New_Adresar_Output)(results[0]));
        }
        
        /// <remarks/>
        public void AA_Dokument_New_AdresarAsync(AA_Dokument_New_Adresar_Input Input) {
            this.AA_Dokument_New_AdresarAsync(Input, null);
        }
        
        /// <remarks/>
        public void AA_Dokument_New_AdresarAsync(AA_Dokument_New_Adresar_Input Input, object userState) {
            if ((this.AA_Dokument_New_AdresarOperationCompleted == null)) {
                this.AA_Dokument_New_AdresarOperationCompleted = new System.Threading.SendOrPostCallback(this.OnAA_Dokument_New_AdresarOperationCompleted);
            }
            this.InvokeAsync("AA_Dokument_New_Adresar", new object[] {
                        Input}, this.AA_Dokument_New_AdresarOperationCompleted, userState);
        }
        
        private void OnAA_Dokument_New_AdresarOperationCompleted(object arg) {
            if ((this.AA_Dokument_New_AdresarCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.AA_Dokument_New_AdresarCompleted(this, new AA_Dokument_New_AdresarCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        /// <remarks/>
        [System.Web.Services.Protocols.SoapHeaderAttribute("SimpleSoapHeaderValue")]
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/AthenaSOAP/AthenaConnector/AA_Pisemnost_All_BarCode", RequestNamespace="http://tempuri.org/AthenaSOAP/AthenaConnector", ResponseNamespace="http://tempuri.org/AthenaSOAP/AthenaConnector", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public AA_Pisemnost_All_BarCode_Output AA_Pisemnost_All_BarCode(AA_Pisemnost_All_BarCode_Input Input) {
            object[] results = this.Invoke("AA_Pisemnost_All_BarCode", new object[] {
                        Input});
            return ((AA_Pisemnost_All_BarCode_Output)(results[0]));
        }
        
        /// <remarks/>
        public void AA_Pisemnost_All_BarCodeAsync(AA_Pisemnost_All_BarCode_Input Input) {
            this.AA_Pisemnost_All_BarCodeAsync(Input, null);
        }
        
        /// <remarks/>
        public void AA_Pisemnost_All_BarCodeAsync(AA_Pisemnost_All_BarCode_Input Input, object userState) {
            if ((this.AA_Pisemnost_All_BarCodeOperationCompleted == null)) {
                this.AA_Pisemnost_All_BarCodeOperationCompleted = new System.Threading.SendOrPostCallback(this.OnAA_Pisemnost_All_BarCodeOperationCompleted);
            }
            this.InvokeAsync("AA_Pisemnost_All_BarCode", new object[] {
                        Input}, this.AA_Pisemnost_All_BarCodeOperationCompleted, userState);
        }
        
        private void OnAA_Pisemnost_All_BarCodeOperationCompleted(object arg) {
            if ((this.AA_Pisemnost_All_BarCodeCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.AA_Pisemnost_All_BarCodeCompleted(this, new AA_Pisemnost_All_BarCodeCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        /// <remarks/>
        [System.Web.Services.Protocols.SoapHeaderAttribute("SimpleSoapHeaderValue")]
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/AthenaSOAP/AthenaConnector/Dokument_New_PisemnostSkenovana_BarCode", RequestNamespace="http://tempuri.org/AthenaSOAP/AthenaConnector", ResponseNamespace="http://tempuri.org/AthenaSOAP/AthenaConnector", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public System.Data.DataSet Dokument_New_PisemnostSkenovana_BarCode(string Key_BarCode, AA_Dokument_New_Pisemnost_Input Input) {
            object[] results = this.Invoke("Dokument_New_PisemnostSkenovana_BarCode", new object[] {
                        Key_BarCode,
                        Input});
            return ((System.Data.DataSet)(results[0]));
        }
        
        /// <remarks/>
        public void Dokument_New_PisemnostSkenovana_BarCodeAsync(string Key_BarCode, AA_Dokument_New_Pisemnost_Input Input) {
            this.Dokument_New_PisemnostSkenovana_BarCodeAsync(Key_BarCode, Input, null);
        }
        
        /// <remarks/>
        public void Dokument_New_PisemnostSkenovana_BarCodeAsync(string Key_BarCode, AA_Dokument_New_Pisemnost_Input Input, object userState) {
            if ((this.Dokument_New_PisemnostSkenovana_BarCodeOperationCompleted == null)) {
                this.Dokument_New_PisemnostSkenovana_BarCodeOperationCompleted = new System.Threading.SendOrPostCallback(this.OnDokument_New_PisemnostSkenovana_BarCodeOperationCompleted);
            }
            this.InvokeAsync("Dokument_New_PisemnostSkenovana_BarCode", new object[] {
                        Key_BarCode,
                        Input}, this.Dokument_New_PisemnostSkenovana_BarCodeOperationCompleted, userState);
        }
        
        private void OnDokument_New_PisemnostSkenovana_BarCodeOperationCompleted(object arg) {
            if ((this.Dokument_New_PisemnostSkenovana_BarCodeCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.Dokument_New_PisemnostSkenovana_BarCodeCompleted(this, new Dokument_New_PisemnostSkenovana_BarCodeCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        /// <remarks/>
        [System.Web.Services.Protocols.SoapHeaderAttribute("SimpleSoapHeaderValue")]
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/AthenaSOAP/AthenaConnector/Dokument_New_PisemnostSkenovana", RequestNamespace="http://tempuri.org/AthenaSOAP/AthenaConnector", ResponseNamespace="http://tempuri.org/AthenaSOAP/AthenaConnector", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public System.Data.DataSet Dokument_New_PisemnostSkenovana(string ZpusobSkenovani, string EC_Pisemnost, AA_Dokument_New_Pisemnost_Input Input) {
            object[] results = this.Invoke("Dokument_New_PisemnostSkenovana", new object[] {
                        ZpusobSkenovani,
                        EC_Pisemnost,
                        Input});
            return ((System.Data.DataSet)(results[0]));
        }
        
        /// <remarks/>
        public void Dokument_New_PisemnostSkenovanaAsync(string ZpusobSkenovani, string EC_Pisemnost, AA_Dokument_New_Pisemnost_Input Input) {
            this.Dokument_New_PisemnostSkenovanaAsync(ZpusobSkenovani, EC_Pisemnost, Input, null);
        }
        
        /// <remarks/>
        public void Dokument_New_PisemnostSkenovanaAsync(string ZpusobSkenovani, string EC_Pisemnost, AA_Dokument_New_Pisemnost_Input Input, object userState) {
            if ((this.Dokument_New_PisemnostSkenovanaOperationCompleted == null)) {
                this.Dokument_New_PisemnostSkenovanaOperationCompleted = new System.Threading.SendOrPostCallback(this.OnDokument_New_PisemnostSkenovanaOperationCompleted);
            }
            this.InvokeAsync("Dokument_New_PisemnostSkenovana", new object[] {
                        ZpusobSkenovani,
                        EC_Pisemnost,
                        Input}, this.Dokument_New_PisemnostSkenovanaOperationCompleted, userState);
        }
        
        private void OnDokument_New_PisemnostSkenovanaOperationCompleted(object arg) {
            if ((this.Dokument_New_PisemnostSkenovanaCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.Dokument_New_PisemnostSkenovanaCompleted(this, new Dokument_New_PisemnostSkenovanaCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        /// <remarks/>
        [System.Web.Services.Protocols.SoapHeaderAttribute("SimpleSoapHeaderValue")]
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/AthenaSOAP/AthenaConnector/Dokument_New_PrevodDoElektronickeFormy_Pisemnost_BarCode", RequestNamespace="http://tempuri.org/AthenaSOAP/AthenaConnector", ResponseNamespace="http://tempuri.org/AthenaSOAP/AthenaConnector", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public System.Data.DataSet Dokument_New_PrevodDoElektronickeFormy_Pisemnost_BarCode(string Key_BarCode, AA_Dokument_New_Pisemnost_Input Input) {
            object[] results = this.Invoke("Dokument_New_PrevodDoElektronickeFormy_Pisemnost_BarCode", new object[] {
                        Key_BarCode,
                        Input});
            return ((System.Data.DataSet)(results[0]));
        }
        
        /// <remarks/>
        public void Dokument_New_PrevodDoElektronickeFormy_Pisemnost_BarCodeAsync(string Key_BarCode, AA_Dokument_New_Pisemnost_Input Input) {
            this.Dokument_New_PrevodDoElektronickeFormy_Pisemnost_BarCodeAsync(Key_BarCode, Input, null);
        }
        
        /// <remarks/>
        public void Dokument_New_PrevodDoElektronickeFormy_Pisemnost_BarCodeAsync(string Key_BarCode, AA_Dokument_New_Pisemnost_Input Input, object userState) {
            if ((this.Dokument_New_PrevodDoElektronickeFormy_Pisemnost_BarCodeOperationCompleted == null)) {
                this.Dokument_New_PrevodDoElektronickeFormy_Pisemnost_BarCodeOperationCompleted = new System.Threading.SendOrPostCallback(this.OnDokument_New_PrevodDoElektronickeFormy_Pisemnost_BarCodeOperationCompleted);
            }
            this.InvokeAsync("Dokument_New_PrevodDoElektronickeFormy_Pisemnost_BarCode", new object[] {
                        Key_BarCode,
                        Input}, this.Dokument_New_PrevodDoElektronickeFormy_Pisemnost_BarCodeOperationCompleted, userState);
        }
        
        private void OnDokument_New_PrevodDoElektronickeFormy_Pisemnost_BarCodeOperationCompleted(object arg) {
            if ((this.Dokument_New_PrevodDoElektronickeFormy_Pisemnost_BarCodeCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.Dokument_New_PrevodDoElektronickeFormy_Pisemnost_BarCodeCompleted(this, new Dokument_New_PrevodDoElektronickeFormy_Pisemnost_BarCodeCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        /// <remarks/>
        [System.Web.Services.Protocols.SoapHeaderAttribute("SimpleSoapHeaderValue")]
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/AthenaSOAP/AthenaConnector/Dokument_New_PrevodDoElektronickeFormy_Pisemnost", RequestNamespace="http://tempuri.org/AthenaSOAP/AthenaConnector", ResponseNamespace="http://tempuri.org/AthenaSOAP/AthenaConnector", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public System.Data.DataSet Dokument_New_PrevodDoElektronickeFormy_Pisemnost(string EC_Pisemnost, AA_Dokument_New_Pisemnost_Input Input) {
            object[] results = this.Invoke("Dokument_New_PrevodDoElektronickeFormy_Pisemnost", new object[] {
                        EC_Pisemnost,
                        Input});
            return ((System.Data.DataSet)(results[0]));
        }
        
        /// <remarks/>
        public void Dokument_New_PrevodDoElektronickeFormy_PisemnostAsync(string EC_Pisemnost, AA_Dokument_New_Pisemnost_Input Input) {
            this.Dokument_New_PrevodDoElektronickeFormy_PisemnostAsync(EC_Pisemnost, Input, null);
        }
        
        /// <remarks/>
        public void Dokument_New_PrevodDoElektronickeFormy_PisemnostAsync(string EC_Pisemnost, AA_Dokument_New_Pisemnost_Input Input, object userState) {
            if ((this.Dokument_New_PrevodDoElektronickeFormy_PisemnostOperationCompleted == null)) {
                this.Dokument_New_PrevodDoElektronickeFormy_PisemnostOperationCompleted = new System.Threading.SendOrPostCallback(this.OnDokument_New_PrevodDoElektronickeFormy_PisemnostOperationCompleted);
            }
            this.InvokeAsync("Dokument_New_PrevodDoElektronickeFormy_Pisemnost", new object[] {
                        EC_Pisemnost,
                        Input}, this.Dokument_New_PrevodDoElektronickeFormy_PisemnostOperationCompleted, userState);
        }
        
        private void OnDokument_New_PrevodDoElektronickeFormy_PisemnostOperationCompleted(object arg) {
            if ((this.Dokument_New_PrevodDoElektronickeFormy_PisemnostCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.Dokument_New_PrevodDoElektronickeFormy_PisemnostCompleted(this, new Dokument_New_PrevodDoElektronickeFormy_PisemnostCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        /// <remarks/>
        [System.Web.Services.Protocols.SoapHeaderAttribute("SimpleSoapHeaderValue")]
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/AthenaSOAP/AthenaConnector/Dokument_New_PrilohaSkenovana_BarCode", RequestNamespace="http://tempuri.org/AthenaSOAP/AthenaConnector", ResponseNamespace="http://tempuri.org/AthenaSOAP/AthenaConnector", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public System.Data.DataSet Dokument_New_PrilohaSkenovana_BarCode(string Key_BarCode, AA_Dokument_New_Pisemnost_Input Input) {
            object[] results = this.Invoke("Dokument_New_PrilohaSkenovana_BarCode", new object[] {
                        Key_BarCode,
                        Input});
            return ((System.Data.DataSet)(results[0]));
        }
        
        /// <remarks/>
        public void Dokument_New_PrilohaSkenovana_BarCodeAsync(string Key_BarCode, AA_Dokument_New_Pisemnost_Input Input) {
            this.Dokument_New_PrilohaSkenovana_BarCodeAsync(Key_BarCode, Input, null);
        }
        
        /// <remarks/>
        public void Dokument_New_PrilohaSkenovana_BarCodeAsync(string Key_BarCode, AA_Dokument_New_Pisemnost_Input Input, object userState) {
            if ((this.Dokument_New_PrilohaSkenovana_BarCodeOperationCompleted == null)) {
                this.Dokument_New_PrilohaSkenovana_BarCodeOperationCompleted = new System.Threading.SendOrPostCallback(this.OnDokument_New_PrilohaSkenovana_BarCodeOperationCompleted);
            }
            this.InvokeAsync("Dokument_New_PrilohaSkenovana_BarCode", new object[] {
                        Key_BarCode,
                        Input}, this.Dokument_New_PrilohaSkenovana_BarCodeOperationCompleted, userState);
        }
        
        private void OnDokument_New_PrilohaSkenovana_BarCodeOperationCompleted(object arg) {
            if ((this.Dokument_New_PrilohaSkenovana_BarCodeCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.Dokument_New_PrilohaSkenovana_BarCodeCompleted(this, new Dokument_New_PrilohaSkenovana_BarCodeCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        /// <remarks/>
        [System.Web.Services.Protocols.SoapHeaderAttribute("SimpleSoapHeaderValue")]
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/AthenaSOAP/AthenaConnector/Dokument_New_PrilohaSkenovana", RequestNamespace="http://tempuri.org/AthenaSOAP/AthenaConnector", ResponseNamespace="http://tempuri.org/AthenaSOAP/AthenaConnector", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public System.Data.DataSet Dokument_New_PrilohaSkenovana(string EC_Pisemnost, string Key_BarCode, AA_Dokument_New_Pisemnost_Input Input) {
            object[] results = this.Invoke("Dokument_New_PrilohaSkenovana", new object[] {
                        EC_Pisemnost,
                        Key_BarCode,
                        Input});
            return ((System.Data.DataSet)(results[0]));
        }
        
        /// <remarks/>
        public void Dokument_New_PrilohaSkenovanaAsync(string EC_Pisemnost, string Key_BarCode, AA_Dokument_New_Pisemnost_Input Input) {
            this.Dokument_New_PrilohaSkenovanaAsync(EC_Pisemnost, Key_BarCode, Input, null);
        }
        
        /// <remarks/>
        public void Dokument_New_PrilohaSkenovanaAsync(string EC_Pisemnost, string Key_BarCode, AA_Dokument_New_Pisemnost_Input Input, object userState) {
            if ((this.Dokument_New_PrilohaSkenovanaOperationCompleted == null)) {
                this.Dokument_New_PrilohaSkenovanaOperationCompleted = new System.Threading.SendOrPostCallback(this.OnDokument_New_PrilohaSkenovanaOperationCompleted);
            }
            this.InvokeAsync("Dokument_New_PrilohaSkenovana", new object[] {
                        EC_Pisemnost,
                        Key_BarCode,
                        Input}, this.Dokument_New_PrilohaSkenovanaOperationCompleted, userState);
        }
        
        private void OnDokument_New_PrilohaSkenovanaOperationCompleted(object arg) {
            if ((this.Dokument_New_PrilohaSkenovanaCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.Dokument_New_PrilohaSkenovanaCompleted(this, new Dokument_New_PrilohaSkenovanaCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        /// <remarks/>
        [System.Web.Services.Protocols.SoapHeaderAttribute("SimpleSoapHeaderValue")]
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/AthenaSOAP/AthenaConnector/Dokument_New_PrevodDoElektronickeFormy_Priloha_BarCode", RequestNamespace="http://tempuri.org/AthenaSOAP/AthenaConnector", ResponseNamespace="http://tempuri.org/AthenaSOAP/AthenaConnector", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public System.Data.DataSet Dokument_New_PrevodDoElektronickeFormy_Priloha_BarCode(string Key_BarCode, AA_Dokument_New_Pisemnost_Input Input) {
            object[] results = this.Invoke("Dokument_New_PrevodDoElektronickeFormy_Priloha_BarCode", new object[] {
                        Key_BarCode,
                        Input});
            return ((System.Data.DataSet)(results[0]));
        }
        
        /// <remarks/>
        public void Dokument_New_PrevodDoElektronickeFormy_Priloha_BarCodeAsync(string Key_BarCode, AA_Dokument_New_Pisemnost_Input Input) {
            this.Dokument_New_PrevodDoElektronickeFormy_Priloha_BarCodeAsync(Key_BarCode, Input, null);
        }
        
        /// <remarks/>
        public void Dokument_New_PrevodDoElektronickeFormy_Priloha_BarCodeAsync(string Key_BarCode, AA_Dokument_New_Pisemnost_Input Input, object userState) {
            if ((this.Dokument_New_PrevodDoElektronickeFormy_Priloha_BarCodeOperationCompleted == null)) {
                this.Dokument_New_PrevodDoElektronickeFormy_Priloha_BarCodeOperationCompleted = new System.Threading.SendOrPostCallback(this.OnDokument_New_PrevodDoElektronickeFormy_Priloha_BarCodeOperationCompleted);
            }
            this.InvokeAsync("Dokument_New_PrevodDoElektronickeFormy_Priloha_BarCode", new object[] {
                        Key_BarCode,
                        Input}, this.Dokument_New_PrevodDoElektronickeFormy_Priloha_BarCodeOperationCompleted, userState);
        }
        
        private void OnDokument_New_PrevodDoElektronickeFormy_Priloha_BarCodeOperationCompleted(object arg) {
            if ((this.Dokument_New_PrevodDoElektronickeFormy_Priloha_BarCodeCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.Dokument_New_PrevodDoElektronickeFormy_Priloha_BarCodeCompleted(this, new Dokument_New_PrevodDoElektronickeFormy_Priloha_BarCodeCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        /// <remarks/>
        [System.Web.Services.Protocols.SoapHeaderAttribute("SimpleSoapHeaderValue")]
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/AthenaSOAP/AthenaConnector/Dokument_New_PrevodDoElektronickeFormy_Priloha", RequestNamespace="http://tempuri.org/AthenaSOAP/AthenaConnector", ResponseNamespace="http://tempuri.org/AthenaSOAP/AthenaConnector", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public System.Data.DataSet Dokument_New_PrevodDoElektronickeFormy_Priloha(string EC_Pisemnost, string Key_BarCode, AA_Dokument_New_Pisemnost_Input Input) {
            object[] results = this.Invoke("Dokument_New_PrevodDoElektronickeFormy_Priloha", new object[] {
                        EC_Pisemnost,
                        Key_BarCode,
                        Input});
            return ((System.Data.DataSet)(results[0]));
        }
        
        /// <remarks/>
        public void Dokument_New_PrevodDoElektronickeFormy_PrilohaAsync(string EC_Pisemnost, string Key_BarCode, AA_Dokument_New_Pisemnost_Input Input) {
            this.Dokument_New_PrevodDoElektronickeFormy_PrilohaAsync(EC_Pisemnost, Key_BarCode, Input, null);
        }
        
        /// <remarks/>
        public void Dokument_New_PrevodDoElektronickeFormy_PrilohaAsync(string EC_Pisemnost, string Key_BarCode, AA_Dokument_New_Pisemnost_Input Input, object userState) {
            if ((this.Dokument_New_PrevodDoElektronickeFormy_PrilohaOperationCompleted == null)) {
                this.Dokument_New_PrevodDoElektronickeFormy_PrilohaOperationCompleted = new System.Threading.SendOrPostCallback(this.OnDokument_New_PrevodDoElektronickeFormy_PrilohaOperationCompleted);
            }
            this.InvokeAsync("Dokument_New_PrevodDoElektronickeFormy_Priloha", new object[] {
                        EC_Pisemnost,
                        Key_BarCode,
                        Input}, this.Dokument_New_PrevodDoElektronickeFormy_PrilohaOperationCompleted, userState);
        }
        
        private void OnDokument_New_PrevodDoElektronickeFormy_PrilohaOperationCompleted(object arg) {
            if ((this.Dokument_New_PrevodDoElektronickeFormy_PrilohaCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.Dokument_New_PrevodDoElektronickeFormy_PrilohaCompleted(this, new Dokument_New_PrevodDoElektronickeFormy_PrilohaCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        /// <remarks/>
        [System.Web.Services.Protocols.SoapHeaderAttribute("SimpleSoapHeaderValue")]
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/AthenaSOAP/AthenaConnector/AA_DokumentVerzeOchrannyPrvek_New", RequestNamespace="http://tempuri.org/AthenaSOAP/AthenaConnector", ResponseNamespace="http://tempuri.org/AthenaSOAP/AthenaConnector", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public AA_DokumentVerzeOchrannyPrvek_New_Output AA_DokumentVerzeOchrannyPrvek_New(AA_DokumentVerzeOchrannyPrvek_New_Input Input) {
            object[] results = this.Invoke("AA_DokumentVerzeOchrannyPrvek_New", new object[] {
                        Input});
            return ((AA_DokumentVerzeOchrannyPrvek_New_Output)(results[0]));
        }
        
        /// <remarks/>
        public void AA_DokumentVerzeOchrannyPrvek_NewAsync(AA_DokumentVerzeOchrannyPrvek_New_Input Input) {
            this.AA_DokumentVerzeOchrannyPrvek_NewAsync(Input, null);
        }
        
        /// <remarks/>
        public void AA_DokumentVerzeOchrannyPrvek_NewAsync(AA_DokumentVerzeOchrannyPrvek_New_Input Input, object userState) {
            if ((this.AA_DokumentVerzeOchrannyPrvek_NewOperationCompleted == null)) {
                this.AA_DokumentVerzeOchrannyPrvek_NewOperationCompleted = new System.Threading.SendOrPostCallback(this.OnAA_DokumentVerzeOchrannyPrvek_NewOperationCompleted);
            }
            this.InvokeAsync("AA_DokumentVerzeOchrannyPrvek_New", new object[] {
                        Input}, this.AA_DokumentVerzeOchrannyPrvek_NewOperationCompleted, userState);
        }
        
        private void OnAA_DokumentVerzeOchrannyPrvek_NewOperationCompleted(object arg) {
            if ((this.AA_DokumentVerzeOchrannyPrvek_NewCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.AA_DokumentVerzeOchrannyPrvek_NewCompleted(this, new AA_DokumentVerzeOchrannyPrvek_NewCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        /// <remarks/>
        [System.Web.Services.Protocols.SoapHeaderAttribute("SimpleSoapHeaderValue")]
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/AthenaSOAP/AthenaConnector/AA_DokumentVerzeOchrannyPrvekTyp_All", RequestNamespace="http://tempuri.org/AthenaSOAP/AthenaConnector", ResponseNamespace="http://tempuri.org/AthenaSOAP/AthenaConnector", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public AA_DokumentVerzeOchrannyPrvekTyp_All_Output AA_DokumentVerzeOchrannyPrvekTyp_All(AA_DokumentVerzeOchrannyPrvekTyp_All_Input Input) {
            object[] results = this.Invoke("AA_DokumentVerzeOchrannyPrvekTyp_All", new object[] {
                        Input});
            return ((AA_DokumentVerzeOchrannyPrvekTyp_All_Output)(results[0]));
        }
        
        /// <remarks/>
        public void AA_DokumentVerzeOchrannyPrvekTyp_AllAsync(AA_DokumentVerzeOchrannyPrvekTyp_All_Input Input) {
            this.AA_DokumentVerzeOchrannyPrvekTyp_AllAsync(Input, null);
        }
        
        /// <remarks/>
        public void AA_DokumentVerzeOchrannyPrvekTyp_AllAsync(AA_DokumentVerzeOchrannyPrvekTyp_All_Input Input, object userState) {
            if ((this.AA_DokumentVerzeOchrannyPrvekTyp_AllOperationCompleted == null)) {
                this.AA_DokumentVerzeOchrannyPrvekTyp_AllOperationCompleted = new System.Threading.SendOrPostCallback(this.OnAA_DokumentVerzeOchrannyPrvekTyp_AllOperationCompleted);
            }
            this.InvokeAsync("AA_DokumentVerzeOchrannyPrvekTyp_All", new object[] {
                        Input}, this.AA_DokumentVerzeOchrannyPrvekTyp_AllOperationCompleted, userState);
        }
        
        private void OnAA_DokumentVerzeOchrannyPrvekTyp_AllOperationCompleted(object arg) {
            if ((this.AA_DokumentVerzeOchrannyPrvekTyp_AllCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.AA_DokumentVerzeOchrannyPrvekTyp_AllCompleted(this, new AA_DokumentVerzeOchrannyPrvekTyp_AllCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        /// <remarks/>
        [System.Web.Services.Protocols.SoapHeaderAttribute("SimpleSoapHeaderValue")]
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/AthenaSOAP/AthenaConnector/LC_LocalizationText_All", RequestNamespace="http://tempuri.org/AthenaSOAP/AthenaConnector", ResponseNamespace="http://tempuri.org/AthenaSOAP/AthenaConnector", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public LC_LocalizationText_All_InputOutput LC_LocalizationText_All(LC_LocalizationText_All_InputOutput InputOutput) {
            object[] results = this.Invoke("LC_LocalizationText_All", new object[] {
                        InputOutput});
            return ((LC_LocalizationText_All_InputOutput)(results[0]));
        }
        
        /// <remarks/>
        public void LC_LocalizationText_AllAsync(LC_LocalizationText_All_InputOutput InputOutput) {
            this.LC_LocalizationText_AllAsync(InputOutput, null);
        }
        
        /// <remarks/>
        public void LC_LocalizationText_AllAsync(LC_LocalizationText_All_InputOutput InputOutput, object userState) {
            if ((this.LC_LocalizationText_AllOperationCompleted == null)) {
                this.LC_LocalizationText_AllOperationCompleted = new System.Threading.SendOrPostCallback(this.OnLC_LocalizationText_AllOperationCompleted);
            }
            this.InvokeAsync("LC_LocalizationText_All", new object[] {
                        InputOutput}, this.LC_LocalizationText_AllOperationCompleted, userState);
        }
        
        private void OnLC_LocalizationText_AllOperationCompleted(object arg) {
            if ((this.LC_LocalizationText_AllCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.LC_LocalizationText_AllCompleted(this, new LC_LocalizationText_AllCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        /// <remarks/>
        [System.Web.Services.Protocols.SoapHeaderAttribute("SimpleSoapHeaderValue")]
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/AthenaSOAP/AthenaConnector/AA_Priloha_All_BarCode", RequestNamespace="http://tempuri.org/AthenaSOAP/AthenaConnector", ResponseNamespace="http://tempuri.org/AthenaSOAP/AthenaConnector", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public AA_Priloha_All_BarCode_Output AA_Priloha_All_BarCode(AA_Priloha_All_BarCode_Input Input) {
            object[] results = this.Invoke("AA_Priloha_All_BarCode", new object[] {
                        Input});
            return ((AA_Priloha_All_BarCode_Output)(results[0]));
        }
        
        /// <remarks/>
        public void AA_Priloha_All_BarCodeAsync(AA_Priloha_All_BarCode_Input Input) {
            this.AA_Priloha_All_BarCodeAsync(Input, null);
        }
        
        /// <remarks/>
        public void AA_Priloha_All_BarCodeAsync(AA_Priloha_All_BarCode_Input Input, object userState) {
            if ((this.AA_Priloha_All_BarCodeOperationCompleted == null)) {
                this.AA_Priloha_All_BarCodeOperationCompleted = new System.Threading.SendOrPostCallback(this.OnAA_Priloha_All_BarCodeOperationCompleted);
            }
            this.InvokeAsync("AA_Priloha_All_BarCode", new object[] {
                        Input}, this.AA_Priloha_All_BarCodeOperationCompleted, userState);
        }
        
        private void OnAA_Priloha_All_BarCodeOperationCompleted(object arg) {
            if ((this.AA_Priloha_All_BarCodeCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.AA_Priloha_All_BarCodeCompleted(this, new AA_Priloha_All_BarCodeCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        /// <remarks/>
        [System.Web.Services.Protocols.SoapHeaderAttribute("SimpleSoapHeaderValue")]
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/AthenaSOAP/AthenaConnector/AppInfo", RequestNamespace="http://tempuri.org/AthenaSOAP/AthenaConnector", ResponseNamespace="http://tempuri.org/AthenaSOAP/AthenaConnector", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public AppInfo_Output AppInfo(AppInfo_Input Input) {
            object[] results = this.Invoke("AppInfo", new object[] {
                        Input});
            return ((AppInfo_Output)(results[0]));
        }
        
        /// <remarks/>
        public void AppInfoAsync(AppInfo_Input Input) {
            this.AppInfoAsync(Input, null);
        }
        
        /// <remarks/>
        public void AppInfoAsync(AppInfo_Input Input, object userState) {
            if ((this.AppInfoOperationCompleted == null)) {
                this.AppInfoOperationCompleted = new System.Threading.SendOrPostCallback(this.OnAppInfoOperationCompleted);
            }
            this.InvokeAsync("AppInfo", new object[] {
                        Input}, this.AppInfoOperationCompleted, userState);
        }
        
        private void OnAppInfoOperationCompleted(object arg) {
            if ((this.AppInfoCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.AppInfoCompleted(this, new AppInfoCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        /// <remarks/>
        [System.Web.Services.Protocols.SoapHeaderAttribute("SimpleSoapHeaderValue")]
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/AthenaSOAP/AthenaConnector/AA_Pozice_All_UserPrava", RequestNamespace="http://tempuri.org/AthenaSOAP/AthenaConnector", ResponseNamespace="http://tempuri.org/AthenaSOAP/AthenaConnector", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public AA_Pozice_All_UserPrava_Output AA_Pozice_All_UserPrava(AA_Pozice_All_UserPrava_Input Input) {
            object[] results = this.Invoke("AA_Pozice_All_UserPrava", new object[] {
                        Input});
            return ((AA_Pozice_All_UserPrava_Output)(results[0]));
        }
        
        /// <remarks/>
        public void AA_Pozice_All_UserPravaAsync(AA_Pozice_All_UserPrava_Input Input) {
            this.AA_Pozice_All_UserPravaAsync(Input, null);
        }
        
        /// <remarks/>
        public void AA_Pozice_All_UserPravaAsync(AA_Pozice_All_UserPrava_Input Input, object userState) {
            if ((this.AA_Pozice_All_UserPravaOperationCompleted == null)) {
                this.AA_Pozice_All_UserPravaOperationCompleted = new System.Threading.SendOrPostCallback(this.OnAA_Pozice_All_UserPravaOperationCompleted);
            }
            this.InvokeAsync("AA_Pozice_All_UserPrava", new object[] {
                        Input}, this.AA_Pozice_All_UserPravaOperationCompleted, userState);
        }
        
        private void OnAA_Pozice_All_UserPravaOperationCompleted(object arg) {
            if ((this.AA_Pozice_All_UserPravaCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.AA_Pozice_All_UserPravaCompleted(this, new AA_Pozice_All_UserPravaCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        /// <remarks/>
        [System.Web.Services.Protocols.SoapHeaderAttribute("SimpleSoapHeaderValue")]
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/AthenaSOAP/AthenaConnector/DM_Soubor_ConvertToPDFA", RequestNamespace="http://tempuri.org/AthenaSOAP/AthenaConnector", ResponseNamespace="http://tempuri.org/AthenaSOAP/AthenaConnector", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public DM_Soubor_ConvertToPDFA_Output DM_Soubor_ConvertToPDFA(DM_Soubor_ConvertToPDFA_Input Input) {
            object[] results = this.Invoke("DM_Soubor_ConvertToPDFA", new object[] {
                        Input});
            return ((DM_Soubor_ConvertToPDFA_Output)(results[0]));
        }
        
        /// <remarks/>
        public void DM_Soubor_ConvertToPDFAAsync(DM_Soubor_ConvertToPDFA_Input Input) {
            this.DM_Soubor_ConvertToPDFAAsync(Input, null);
        }
        
        /// <remarks/>
        public void DM_Soubor_ConvertToPDFAAsync(DM_Soubor_ConvertToPDFA_Input Input, object userState) {
            if ((this.DM_Soubor_ConvertToPDFAOperationCompleted == null)) {
                this.DM_Soubor_ConvertToPDFAOperationCompleted = new System.Threading.SendOrPostCallback(this.OnDM_Soubor_ConvertToPDFAOperationCompleted);
            }
            this.InvokeAsync("DM_Soubor_ConvertToPDFA", new object[] {
                        Input}, this.DM_Soubor_ConvertToPDFAOperationCompleted, userState);
        }
        
        private void OnDM_Soubor_ConvertToPDFAOperationCompleted(object arg) {
            if ((this.DM_Soubor_ConvertToPDFACompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.DM_Soubor_ConvertToPDFACompleted(this, new DM_Soubor_ConvertToPDFACompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        /// <remarks/>
        public new void CancelAsync(object userState) {
            base.CancelAsync(userState);
        }
        
        private bool IsLocalFileSystemWebService(string url) {
            if (((url == null) 
                        || (url == string.Empty))) {
                return false;
            }
            System.Uri wsUri = new System.Uri(url);
            if (((wsUri.Port >= 1024) 
                        && (string.Compare(wsUri.Host, "localHost", System.StringComparison.OrdinalIgnoreCase) == 0))) {
                return true;
            }
            return false;
        }
    }
}
