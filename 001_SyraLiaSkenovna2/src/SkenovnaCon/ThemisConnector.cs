/*
 * Wraps a SOAP web service over HTTP in a client class with four synchronous operations, plus the
 * request and response classes that the XML serializer maps to elements in the service namespace.
 * Each operation packs its single Input object into an argument array, lets the inherited
 * SoapHttpClientProtocol.Invoke send a document-literal wrapped request, and casts the first
 * returned value to the matching _Output type. The constructor sets no endpoint, so the inherited
 * Url must be assigned before the first call. The property types let one reply feed a later
 * request: AppInfo's ID_Pozice, a mode view's ID and a contract view's ID_SlozkaNad are integers
 * like the fields of the filter and document inputs.
 */
namespace SyraLia.Skenovna2.SkenovnaCon {
    using System.Diagnostics;
    using System.Web.Services;
    using System.ComponentModel;
    using System.Web.Services.Protocols;
    using System;
    using System.Xml.Serialization;
    
    
    /// <remarks/>
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Web.Services.WebServiceBindingAttribute(Name="ThemisConnectorSoap", Namespace="http://tempuri.org/ThemisSOAP/ThemisConnector")]
    public class ThemisConnector : System.Web.Services.Protocols.SoapHttpClientProtocol {
        
        /// <remarks/>
        public ThemisConnector() {
        }
        
        /// <remarks/>
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/ThemisSOAP/ThemisConnector/AppInfo", RequestNamespace="http://tempuri.org/ThemisSOAP/ThemisConnector", ResponseNamespace="http://tempuri.org/ThemisSOAP/ThemisConnector", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public AppInfo_Output AppInfo(AppInfo_Input Input) {
            // Invoke looks up this C# method by the given name to read its SOAP attribute, so the
            // string must stay equal to the method name if either is renamed. The call blocks
            // until the reply arrives, and a SOAP fault returned by the service surfaces as an
            // exception rather than as a result.
            object[] results = this.Invoke("AppInfo", new object[] {
                        Input});
            // With the wrapped parameter style the reply yields a single return value, so
            // results[0] is the deserialized AppInfo_Output. AppInfo_Input has no members, so the
            // request body carries only the wrapper element.
            return ((AppInfo_Output)(results[0]));
        }
        
        /// <remarks/>
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/ThemisSOAP/ThemisConnector/TH_ThemisZpusobSkenovani_All", RequestNamespace="http://tempuri.org/ThemisSOAP/ThemisConnector", ResponseNamespace="http://tempuri.org/ThemisSOAP/ThemisConnector", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public TH_ThemisZpusobSkenovani_All_Output TH_ThemisZpusobSkenovani_All(TH_ThemisZpusobSkenovani_All_Input Input) {
            // Follows the AppInfo pattern: the empty input class sends just the wrapper element,
            // and the reply carries a collection of scanning-mode views.
            object[] results = this.Invoke("TH_ThemisZpusobSkenovani_All", new object[] {
                        Input});
            // The first result is cast to the output class; its array property may still be null
            // if the reply contains no collection element.
            return ((TH_ThemisZpusobSkenovani_All_Output)(results[0]));
        }
        
        /// <remarks/>
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/ThemisSOAP/ThemisConnector/TH_ThemisSmlouva_FilterSkenovani", RequestNamespace="http://tempuri.org/ThemisSOAP/ThemisConnector", ResponseNamespace="http://tempuri.org/ThemisSOAP/ThemisConnector", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public TH_ThemisSmlouva_FilterSkenovani_Output TH_ThemisSmlouva_FilterSkenovani(TH_ThemisSmlouva_FilterSkenovani_Input Input) {
            // The four filter values travel as child elements of the wrapped request; the two
            // integers are always written, while a null name or ICO string is left out of the XML
            // by the serializer.
            object[] results = this.Invoke("TH_ThemisSmlouva_FilterSkenovani", new object[] {
                        Input});
            // The result holds the matching contract views, each of which carries the ID_SlozkaNad
            // that TH_Dokument_New expects.
            return ((TH_ThemisSmlouva_FilterSkenovani_Output)(results[0]));
        }
        
        /// <remarks/>
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/ThemisSOAP/ThemisConnector/TH_Dokument_New", RequestNamespace="http://tempuri.org/ThemisSOAP/ThemisConnector", ResponseNamespace="http://tempuri.org/ThemisSOAP/ThemisConnector", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public TH_Dokument_New_Output TH_Dokument_New(TH_Dokument_New_Input Input) {
            // The file content in Input.Data goes base64-encoded inside this one request body, so
            // the whole file is held in memory and sent in a single blocking call.
            object[] results = this.Invoke("TH_Dokument_New", new object[] {
                        Input});
            // The reply carries only the integer ID of the created document.
            return ((TH_Dokument_New_Output)(results[0]));
        }
        
    }
    
    /// <remarks/>
    [System.SerializableAttribute()]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://tempuri.org/ThemisSOAP/ThemisConnector")]
    public partial class AppInfo_Input {
        
    }
    
    /// <remarks/>
    [System.SerializableAttribute()]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://tempuri.org/ThemisSOAP/ThemisConnector")]
    public partial class AppInfo_Output {
        
        /// <summary>
        /// A value type, so it reads 0 rather than null when the reply lacks the element; a missing
        /// value cannot be told apart from a real 0.
        /// </summary>
        private int iD_PoziceField;
        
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
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://tempuri.org/ThemisSOAP/ThemisConnector")]
    public partial class TH_ThemisZpusobSkenovani_All_Input {
        
    }
    
    /// <remarks/>
    [System.SerializableAttribute()]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://tempuri.org/ThemisSOAP/ThemisConnector")]
    public partial class TH_ThemisZpusobSkenovani_All_Output {
        
        /// <summary>
        /// Stays null when the reply has no collection element, so callers must check for null
        /// before iterating instead of assuming an empty array.
        /// </summary>
        private TH_ThemisZpusobSkenovani_View[] themisZpusobSkenovani_ColField;
        
        /// <remarks/>
        public TH_ThemisZpusobSkenovani_View[] ThemisZpusobSkenovani_Col {
            get {
                return this.themisZpusobSkenovani_ColField;
            }
            set {
                this.themisZpusobSkenovani_ColField = value;
            }
        }
        
    }
    
    /// <remarks/>
    [System.SerializableAttribute()]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://tempuri.org/ThemisSOAP/ThemisConnector")]
    public partial class TH_ThemisZpusobSkenovani_View {
        
        /// <summary>
        /// Integer key of a scanning mode; its type matches ID_ThemisZpusobSkenovani in the filter
        /// request.
        /// </summary>
        private int iDField;
        
        /// <summary>
        /// Text for display; null if the reply omits it.
        /// </summary>
        private string displayNameField;
        
        /// <summary>
        /// Defaults to false when the element is absent, so a reply with no such flag marks no mode
        /// as the default one.
        /// </summary>
        private bool jeVychoziField;
        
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
        
        /// <remarks/>
        public bool JeVychozi {
            get {
                return this.jeVychoziField;
            }
            set {
                this.jeVychoziField = value;
            }
        }
        
    }
    
    /// <remarks/>
    [System.SerializableAttribute()]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://tempuri.org/ThemisSOAP/ThemisConnector")]
    public partial class TH_ThemisSmlouva_FilterSkenovani_Input {
        
        /// <summary>
        /// Integers are value types, so the serializer always writes them; leaving one unset sends
        /// 0, not an empty or missing element.
        /// </summary>
        private int iD_PoziceThemisField;
        
        /// <summary>
        /// Same rule as the position field: an unset mode ID is sent as 0.
        /// </summary>
        private int iD_ThemisZpusobSkenovaniField;
        
        /// <summary>
        /// Reference fields like this one are omitted from the request while null, whereas an empty
        /// string is sent as an empty element, and the service may treat those two cases
        /// differently.
        /// </summary>
        private string displayName_ThemisKlientField;
        
        /// <summary>
        /// Follows the same null-versus-empty rule as the client name.
        /// </summary>
        private string iCO_ThemisKlientField;
        
        /// <remarks/>
        public int ID_PoziceThemis {
            get {
                return this.iD_PoziceThemisField;
            }
            set {
                this.iD_PoziceThemisField = value;
            }
        }
        
        /// <remarks/>
        public int ID_ThemisZpusobSkenovani {
            get {
                return this.iD_ThemisZpusobSkenovaniField;
            }
            set {
                this.iD_ThemisZpusobSkenovaniField = value;
            }
        }
        
        /// <remarks/>
        public string DisplayName_ThemisKlient {
            get {
                return this.displayName_ThemisKlientField;
            }
            set {
                this.displayName_ThemisKlientField = value;
            }
        }
        
        /// <remarks/>
        public string ICO_ThemisKlient {
            get {
                return this.iCO_ThemisKlientField;
            }
            set {
                this.iCO_ThemisKlientField = value;
            }
        }
        
    }
    
    /// <remarks/>
    [System.SerializableAttribute()]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://tempuri.org/ThemisSOAP/ThemisConnector")]
    public partial class TH_ThemisSmlouva_FilterSkenovani_Output {
        
        /// <summary>
        /// Null when the reply carries no collection element, so a filter with no hits may come
        /// back as null rather than as an empty array.
        /// </summary>
        private TH_ThemisSmlouvaSkenovani_View[] themisSmlouvaSkenovani_ColField;
        
        /// <remarks/>
        public TH_ThemisSmlouvaSkenovani_View[] ThemisSmlouvaSkenovani_Col {
            get {
                return this.themisSmlouvaSkenovani_ColField;
            }
            set {
                this.themisSmlouvaSkenovani_ColField = value;
            }
        }
        
    }
    
    /// <remarks/>
    [System.SerializableAttribute()]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://tempuri.org/ThemisSOAP/ThemisConnector")]
    public partial class TH_ThemisSmlouvaSkenovani_View {
        
        /// <summary>
        /// Integer key with the same name and type as TH_Dokument_New_Input.ID_SlozkaNad, so a
        /// chosen view can supply the target for an upload.
        /// </summary>
        private int iD_SlozkaNadField;
        
        /// <summary>
        /// The client name and ICO strings are null when their elements are absent from the reply.
        /// </summary>
        private string displayNameKlientField;
        
        private string iCOKlientField;
        
        /// <summary>
        /// Document and amendment numbers are kept as strings, so values are compared and shown as
        /// text, not as numbers.
        /// </summary>
        private string cisloDokumentuField;
        
        private string cisloDodatkuField;
        
        /// <summary>
        /// A single string field even though its name combines several parts; the code performs no
        /// parsing or splitting of it.
        /// </summary>
        private string cisloDodatkuDatumSeznamuField;
        
        /// <summary>
        /// Display text for the contract document; null when the reply omits it.
        /// </summary>
        private string displayNameDokumentField;
        
        /// <remarks/>
        public int ID_SlozkaNad {
            get {
                return this.iD_SlozkaNadField;
            }
            set {
                this.iD_SlozkaNadField = value;
            }
        }
        
        /// <remarks/>
        public string DisplayNameKlient {
            get {
                return this.displayNameKlientField;
            }
            set {
                this.displayNameKlientField = value;
            }
        }
        
        /// <remarks/>
        public string ICOKlient {
            get {
                return this.iCOKlientField;
            }
            set {
                this.iCOKlientField = value;
            }
        }
        
        /// <remarks/>
        public string CisloDokumentu {
            get {
                return this.cisloDokumentuField;
            }
            set {
                this.cisloDokumentuField = value;
            }
        }
        
        /// <remarks/>
        public string CisloDodatku {
            get {
                return this.cisloDodatkuField;
            }
            set {
                this.cisloDodatkuField = value;
            }
        }
        
        /// <remarks/>
        public string CisloDodatkuDatumSeznamu {
            get {
                return this.cisloDodatkuDatumSeznamuField;
            }
            set {
                this.cisloDodatkuDatumSeznamuField = value;
            }
        }
        
        /// <remarks/>
        public string DisplayNameDokument {
            get {
                return this.displayNameDokumentField;
            }
            set {
                this.displayNameDokumentField = value;
            }
        }
        
    }
    
    /// <remarks/>
    [System.SerializableAttribute()]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://tempuri.org/ThemisSOAP/ThemisConnector")]
    public partial class TH_Dokument_New_Input {
        
        /// <summary>
        /// Written even when unset, so a request built without assigning it targets ID 0.
        /// </summary>
        private int iD_SlozkaNadField;
        
        /// <summary>
        /// Sent as plain text next to the content; null leaves the element out of the request.
        /// </summary>
        private string fileNameField;
        
        /// <summary>
        /// The base64Binary data type makes the serializer encode the bytes as base64 text, which
        /// grows the payload by a third: 3 bytes become 4 characters, so a 300 000-byte scan
        /// travels as 400 000 characters. A null array leaves the element out.
        /// </summary>
        private byte[] dataField;
        
        /// <remarks/>
        public int ID_SlozkaNad {
            get {
                return this.iD_SlozkaNadField;
            }
            set {
                this.iD_SlozkaNadField = value;
            }
        }
        
        /// <remarks/>
        public string FileName {
            get {
                return this.fileNameField;
            }
            set {
                this.fileNameField = value;
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute(DataType="base64Binary")]
        public byte[] Data {
            get {
                return this.dataField;
            }
            set {
                this.dataField = value;
            }
        }
        
    }
    
    /// <remarks/>
    [System.SerializableAttribute()]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://tempuri.org/ThemisSOAP/ThemisConnector")]
    public partial class TH_Dokument_New_Output {
        
        /// <summary>
        /// Reads 0 when the reply lacks the element, the same as for AppInfo_Output's integer.
        /// </summary>
        private int iD_DokumentField;
        
        /// <remarks/>
        public int ID_Dokument {
            get {
                return this.iD_DokumentField;
            }
            set {
                this.iD_DokumentField = value;
            }
        }
        
    }
    
}
