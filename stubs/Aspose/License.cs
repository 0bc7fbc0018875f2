// Stand-in for the licence classes of Aspose.Pdf and Aspose.BarCode. There is no licence key here and none
// is made: SetLicense refuses (throws), as the real one does without a valid licence. Only a test may switch
// the stand-in to accept, by its own call of LicenseStandIn.Accept = true; no start, setting or file turns
// it on.
using System;

namespace Aspose
{
    /// <summary>The switch for tests: while false (always, unless a test sets it), every SetLicense throws.</summary>
    public static class LicenseStandIn
    {
        public static bool Accept;

        internal static void Check(string product, string licenseName)
        {
            if (!Accept)
                throw new InvalidOperationException(string.Format(
                    "{0}: the licence '{1}' is not valid (no licence key is available); licence refused.", product, licenseName));
        }
    }
}

namespace Aspose.Pdf
{
    public class License
    {
        public void SetLicense(string licenseName)
        {
            LicenseStandIn.Check("Aspose.Pdf", licenseName);
        }
    }
}

namespace Aspose.BarCode
{
    public class License
    {
        public void SetLicense(string licenseName)
        {
            LicenseStandIn.Check("Aspose.BarCode", licenseName);
        }
    }
}
