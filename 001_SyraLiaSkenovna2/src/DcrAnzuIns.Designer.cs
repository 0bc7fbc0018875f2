namespace SyraLia.Skenovna2
{
    using System.Windows.Forms;
}
