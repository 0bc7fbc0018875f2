namespace SyraLia.Skenovna2
{
    using System.Drawing.Printing;
}
