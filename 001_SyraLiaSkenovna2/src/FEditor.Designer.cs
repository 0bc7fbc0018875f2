namespace SyraLia.Skenovna2
{
}
