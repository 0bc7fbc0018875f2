namespace SyraLia.Skenovna2 {
    using System.Web.Services;
}
