// Stand-in for the type library of the Kodak KScan and KImgp ActiveX controls (namespaces KScanLib,
// KimgpLib): the enumerations SyraLia's scanning module passes to the controls of the stand-in (AxKScan.cs).
namespace KScanLib
{
    public enum enumAction
    {
        asStart,
        asJustStop,
        aReset,
        aIsDeviceAvailable,
        aReserveDevice,
        aReleaseDevice,
        aDialog,
        aWriteCleanedImages,
        aSetupCleanImages,
        aEnableCleanImages,
    }

    public enum enumActiveDevice { adScanner }

    public enum enumActiveDialog { aotScanOptions }

    public enum enumScanSideMode { cModePageMerge, cModeDeviceMerge }

    public enum enumHImageFormat { aKimg }

    public enum enumDeviceMethod { cMethodDefault, cMethodDeviceDialog }
}

namespace KimgpLib
{
    /// <summary>bqSlow: the thorough search (the only quality the project sets).</summary>
    public enum enumBarQuality { bqSlow }
}
