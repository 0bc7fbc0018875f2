/*
 * Adds IReleaseNonInteractive, by which ReleaseUtils lists subclasses as non-interactive.
 */
using System.Windows.Forms;
using static SyraLia.Logging;

namespace SyraLia.Skenovna2
{
    public class TReleaseNonInteractiveBase : TReleaseBase, IReleaseNonInteractive
    {
        
    }
}
