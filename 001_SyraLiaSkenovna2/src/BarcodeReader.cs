/*
 * Looks for a barcode on a scanned page, given as a file path or a Bitmap, and returns the first
 * code that Utils.ControlBarCode accepts, or an empty string. Each lookup runs two passes: first
 * an Aspose BarCodeReader over the most common symbologies, then a Bytescout reader. The Bytescout
 * reader is set up once in the constructor from the ISeparate settings: Code39 only, scan areas,
 * orientations, and mirrored and negative search. A code counts as found when ControlBarCode
 * returns a non-empty string for it.
 */
using System;
using System.Drawing;
using Bytescout.BarCodeReader;
using static SyraLia.Logging;
using System.Xml.Serialization;

namespace SyraLia.Skenovna2
{
  class BarcodeReader
  {
    #region promenne
    private const string _cMyClass = "BarcodeReader.";

    /// <summary>
    /// Configured once in the constructor and reused by every ReadBarCode call.
    /// </summary>
    Bytescout.BarCodeReader.Reader bcr;
    ISeparate Separator;
    string CheckMask; // 1 znak B a 9 čísel 

    #endregion
    #region Instance

    public BarcodeReader(ISeparate Separate)
    {
      #region try
      // Any failure here is only logged, for example a SearchMirroded or SearchNegative value that
      // is not an integer string. The reader is then left partly configured or null, and a null
      // bcr makes the second pass fail inside its try and return an empty string.
      try
      {
        Utils.LogWrite("Inicializace objektu BarcodeReader...", _cMyClass + "BarcodeReader", LogSeverity.Info);
        CheckMask = "B([0-9]{9})";

        Separator = Separate;
        bcr = new Bytescout.BarCodeReader.Reader();
        bcr.RegistrationName = "registration@vendor.example";
        bcr.RegistrationKey = "YOUR-REGISTRATION-KEY";
        bcr.BarcodeTypesToFind.Code39 = true;

        // Area is a '|'-separated list; names are trimmed, unknown names are ignored, and quarters
        // are combined as flags, so 'TopLeftQuarter|BottomLeftQuarter' scans both left quarters.
        string[] areaNames = Separate.Area.Split('|');
        bcr.ScanArea = ScanAreaType.None;
        foreach (string s in areaNames)
        {
          switch (s.Trim())
          {
            case "TopLeftQuarter": { bcr.ScanArea |= ScanAreaType.TopLeftQuarter; break; }
            case "TopRightQuarter": { bcr.ScanArea |= ScanAreaType.TopRightQuarter; break; }
            case "BottomLeftQuarter": { bcr.ScanArea |= ScanAreaType.BottomLeftQuarter; break; }
            case "BottomRightQuarter": { bcr.ScanArea |= ScanAreaType.BottomRightQuarter; break; }
            // WholePage overwrites the flags gathered so far, but quarters listed after it are
            // still ORed onto it.
            case "WholePage": { bcr.ScanArea = ScanAreaType.WholePage; break; }
          }
        }

        // Each listed direction adds its flag and, when SearchMirroded is a nonzero integer string
        // such as '1', its mirrored flag too; SearchAll adds no separate mirrored flag.
        string[] orientationNames = Separate.Orientation.Split('|');
        foreach (string s in orientationNames)
        {
          switch (s.Trim())
          {

            case "SearchHorizontal":
              {
                bcr.Orientation |= OrientationType.SearchHorizontal;
                if (Convert.ToBoolean(Convert.ToInt32(Separate.SearchMirroded)))
                {
                  bcr.Orientation |= OrientationType.SearchHorizontalMirrored;
                }
                break;
              }
            case "SearchVertical":
              {
                bcr.Orientation |= OrientationType.SearchVertical;
                if (Convert.ToBoolean(Convert.ToInt32(Separate.SearchMirroded)))
                {
                  bcr.Orientation |= OrientationType.SearchVerticalMirrored;
                }
                break;
              }
            case "SearchLeftTopToBottomDiagonal":
              {
                bcr.Orientation |= OrientationType.SearchLeftTopToBottomDiagonal;
                if (Convert.ToBoolean(Convert.ToInt32(Separate.SearchMirroded)))
                {
                  bcr.Orientation |= OrientationType.SearchLeftTopToBottomDiagonalMirrored;
                }
                break;
              }
            case "SearchLeftBottomToTopDiagonal":
              {
                bcr.Orientation |= OrientationType.SearchLeftBottomToTopDiagonal;
                if (Convert.ToBoolean(Convert.ToInt32(Separate.SearchMirroded)))
                {
                  bcr.Orientation |= OrientationType.SearchLeftBottomToTopDiagonalMirrored;
                }
                break;
              }
            case "SearchAll":
              {
                bcr.Orientation |= OrientationType.SearchAll;
                break;
              }

          }
        }

        // A nonzero integer string enables negative search; '0' disables it.
        bcr.SearchNegative = Convert.ToBoolean(Convert.ToInt32(Separate.SearchNegative));

        Utils.LogWrite(
            "Typ:" + "Code39" +
            ", Pouze jeden čárový kód:" + Convert.ToString(false) +
            ", Oblast hledání:" + Convert.ToString(bcr.ScanArea) +
            ", Orientace hledání:" + Convert.ToString(bcr.Orientation) +
            ", Hledat zrcadlově:" + Convert.ToString(Convert.ToBoolean(Convert.ToInt32(Separate.SearchMirroded))) +
            ", Hledat negativní:" + Convert.ToString(Convert.ToInt32(bcr.SearchNegative)),
            _cMyClass + "BarcodeReader",
            LogSeverity.Info);
        Utils.LogWrite("Objekt BarCodReader byl úspěšně inicializován", _cMyClass + "BarcodeReader", LogSeverity.Info);
      #endregion
      }
      catch (Exception Ex)
      {
        Utils.LogWrite("Chyba při inicializace objektu BarCodReader:" + Ex.Message, _cMyClass + "BarcodeReader");
      }
    }

    #endregion

    public string ReadBarCode(string FileName)
    {

      // The Aspose pass sits outside the try, so its exceptions reach the caller; the reader is
      // closed and disposed on both the found and the not-found paths.
      Aspose.BarCode.BarCodeRecognition.BarCodeReader barcodeReader = new Aspose.BarCode.BarCodeRecognition.BarCodeReader(FileName, Aspose.BarCode.BarCodeRecognition.DecodeType.MostCommonTypes);
      while (barcodeReader.Read())
      {
        string result = Utils.ControlBarCode(barcodeReader.GetCodeText());
        if (!result.Equals(""))
        {
          barcodeReader.Close();
          barcodeReader.Dispose();
          return result;
        }
      }
      barcodeReader.Close();
      barcodeReader.Dispose();
      #region BytescountBarcodeReader
      //tohle neni tak přesné jako ten nahoře, ale bere v potaz negativitu barkodů 
      //jinak je ok 
      try
      {
        // The second pass runs only when the first found nothing acceptable; it uses the
        // constructor's Bytescout settings and returns an empty string if it throws.
        FoundBarcode[] barcodes = bcr.ReadFrom(FileName);
        foreach (FoundBarcode barcode in barcodes)
        {
          Utils.LogWrite(string.Format("Nalezen čárový kód: {0}", barcode.Value), _cMyClass + "ReadBarCode(BMP)", LogSeverity.Info);
          string result = Utils.ControlBarCode(barcode.Value);
          if (!result.Equals(""))
          {
            return result;
          }
        }
      }
      catch (Exception Ex)
      {
        Utils.LogWrite("Chyba při hledání čarového kódu:" + Ex.Message, _cMyClass + "ReadBarCode(BMP)");
        return "";

      }
      #endregion

      return "";
    }
    /// <summary>
    /// Runs the same two passes as the path overload on an in-memory image, with extra log entries
    /// around the Bytescout call.
    /// </summary>
    public string ReadBarCode(Bitmap BMP)
    {
      Utils.LogWrite("Start",_cMyClass + "ReadBarCode(BMP)", LogSeverity.Info);

      Aspose.BarCode.BarCodeRecognition.BarCodeReader barcodeReader = new Aspose.BarCode.BarCodeRecognition.BarCodeReader(BMP, Aspose.BarCode.BarCodeRecognition.DecodeType.MostCommonTypes);
      while (barcodeReader.Read())
      {
        string result = Utils.ControlBarCode(barcodeReader.GetCodeText());
        if (!result.Equals(""))
        {
          barcodeReader.Close();
          barcodeReader.Dispose();
          return result;
        }
      }
      barcodeReader.Close();
      barcodeReader.Dispose();
      #region BytescountBarcodeReader
      //tohle neni tak přesné jako ten nahoře, ale bere v potaz negativitu barkodů 
      //jinak je ok 
      try
      {
        Utils.LogWrite("Before bcr.ReadFrom", _cMyClass + "ReadBarCode(BMP)", LogSeverity.Info);
        FoundBarcode[] barcodes = bcr.ReadFrom(BMP);
        Utils.LogWrite(String.Format("Barcodes count: {0}", barcodes.Length), _cMyClass + "ReadBarCode(BMP)", LogSeverity.Info);
        foreach (FoundBarcode barcode in barcodes)
        {
          Utils.LogWrite(string.Format("Nalezen čárový kód: {0}", barcode.Value), _cMyClass + "ReadBarCode(BMP)", LogSeverity.Info);
          string result = Utils.ControlBarCode(barcode.Value);
          if (!result.Equals(""))
          {
            return result;
          }
        }
      }
      catch (Exception Ex)
      {
        Utils.LogWrite("Chyba při hledání čarového kódu:" + Ex.Message, _cMyClass + "ReadBarCode(BMP)");
        return "";

      }
      #endregion

      return "";
    }


  }
}
