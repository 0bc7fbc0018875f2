/*
 * Holds administrator settings as a plain mutable object implementing IAdminSettings, with one
 * private field behind each public property. Every value except the button map is kept as a
 * string, so the accessors store and return exactly what they are given, with no parsing,
 * validation or change notification.
 */
namespace SyraLia.Skenovna2.Settings
{
  using System.Collections.Generic;

  /// <summary>
  /// The ClassInfo attribute tags the class with the text "Admin Settings" as metadata.
  /// </summary>
  [ClassInfo("Admin Settings")]
  public class TAdminSettings : IAdminSettings
  {
    /// <summary>
    /// The string fields are left unassigned and so start as null, not as empty strings; a setting
    /// that was never set reads back as null.
    /// </summary>
    string iSoapUrl;
    string iBarCodeMask;
    string iAuthentication;
    string iAuthenticationNT;
    string iUserName;
    string iUserPassword;
    string iUserRemember;
    string iUserPoziceID;
    string iDocumentTree;
    string iThumbnails;
    /// <summary>
    /// The button map starts as null, not empty, so a dictionary must be assigned before entries
    /// are read or added. Its keys use the default string comparer, which makes lookups ordinal and
    /// case-sensitive.
    /// </summary>
    Dictionary<string, TButtonSettings> iButtons = null;
    string iHotKeyInButtonName;
    string iHotKeyInButtonTitle;
    string iPouzitLogovani;
    string iPouzitLogovaniSOAP;
    string iLogSeverity;
    string iPocetLogSouboru;
    string iLogMaximalSize;
    string iLogDirectory;
    string iLogFileName;

    #region IAdminSettings Members 

    public string SoapUrl
    {
      get { return this.iSoapUrl; }
      set { this.iSoapUrl = value; }
    }
    public string BarCodeMask
    {
      get { return this.iBarCodeMask; }
      set { this.iBarCodeMask = value; }
    }
    public string Authentication
    {
      get { return this.iAuthentication; }
      set { this.iAuthentication = value; }
    }
    public string AuthenticationNT
    {
      get { return this.iAuthenticationNT; }
      set { this.iAuthenticationNT = value; }
    }
    public string UserName
    {
      get { return this.iUserName; }
      set { this.iUserName = value; }
    }
    public string UserPassword
    {
      get { return this.iUserPassword; }
      set { this.iUserPassword = value; }
    }
    public string UserRemember
    {
      get { return this.iUserRemember; }
      set { this.iUserRemember = value; }
    }
    public string UserPoziceID
    {
      get { return this.iUserPoziceID; }
      set { this.iUserPoziceID = value; }
    }
    public string DocumentTree
    {
      get { return this.iDocumentTree; }
      set { this.iDocumentTree = value; }
    }
    public string Thumbnails
    {
      get { return this.iThumbnails; }
      set { this.iThumbnails = value; }
    }
    public Dictionary<string, TButtonSettings> Buttons
    {
      // The getter hands out the stored dictionary itself, so entries a caller adds or removes
      // through it show up for every holder of this settings object.
      get { return this.iButtons; }
      set { this.iButtons = value; }
    }

    public string HotKeyInButtonName
    {
      get { return this.iHotKeyInButtonName; }
      set { this.iHotKeyInButtonName = value; }
    }
    public string HotKeyInButtonTitle
    {
      get { return this.iHotKeyInButtonTitle; }
      set { this.iHotKeyInButtonTitle = value; }
    }

    public string PouzitLogovani
    {
      get { return this.iPouzitLogovani; }
      set { this.iPouzitLogovani = value; }
    }
    public string PouzitLogovaniSOAP
    {
      get { return this.iPouzitLogovaniSOAP; }
      set { this.iPouzitLogovaniSOAP = value; }
    }
    public string LogSeverity
    {
      get { return this.iLogSeverity; }
      set { this.iLogSeverity = value; }
    }
    /// <summary>
    /// Numeric-looking settings here and below are kept as text, so a value that is not a number is
    /// accepted as-is.
    /// </summary>
    public string PocetLogSouboru
    {
      get { return this.iPocetLogSouboru; }
      set { this.iPocetLogSouboru = value; }
    }
    public string LogMaximalSize
    {
      get { return this.iLogMaximalSize; }
      set { this.iLogMaximalSize = value; }
    }
    public string LogDirectory
    {
      get { return this.iLogDirectory; }
      set { this.iLogDirectory = value; }
    }
    public string LogFileName
    {
      get { return this.iLogFileName; }
      set { this.iLogFileName = value; }
    }
    #endregion
  }
}
