using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Windows.Forms;
using System.Xml;
using Microsoft.Win32;
using SyraLia.Skenovna2;
using Xunit;

namespace SyraLia.Tests
{
    /// <summary>
    /// The scanning module (001) as the host joins it: PluginSources.xml → loader → IModulesPlugin →
    /// ModuleInfo.Module → IEmbedModule.CreateUserControl → CtlSkenovna2.
    /// </summary>
    [Collection("CtlSkenovna2")]
    public class Skenovna2Tests : IDisposable
    {
        /// <summary>Log target of the test, in place of the host's log plug-in.</summary>
        class LogSink : ILogPlugin
        {
            /// <summary>
            /// Every Log overload appends its message here, so tests can search the lines the
            /// control wrote.
            /// </summary>
            public readonly List<string> Lines = new List<string>();
            public PluginInfo GetPluginInfo() { return new PluginInfo("TestLog", "TestLog"); }
            public void Log(string Message, Logging.LogSeverity Level) { Lines.Add(Message); }
            public void Log(string Message, Logging.LogSeverity Level, ref string FileName) { Lines.Add(Message); }
            /// <summary>
            /// Gives the temp folder back through the ref, so a caller asking for a log directory
            /// gets one that exists.
            /// </summary>
            public void Log(string Message, Logging.LogSeverity Level, ref string FileName, ref string Directory) { Lines.Add(Message); Directory = Path.GetTempPath(); }
            public void Log(string Message, Logging.LogSeverity Level, Logging.AthnenaSoapConnectorSettings SoapConnectorSettings, ref string FileName, ref string Directory) { Lines.Add(Message); }
        }

        const string LogKey = @"Software\FenvoNor\Athena\AthenaSettings\Settings\SyraLia\Skenovna";
        readonly LogSink log = new LogSink();
        /// <summary>
        /// The registry values found before the test; null means the value was absent, and Dispose
        /// then deletes it instead of restoring it.
        /// </summary>
        readonly object oldLogging, oldSeverity;
        readonly string binDir = Path.GetDirectoryName(typeof(global::Skenovna2).Assembly.Location);

        public Skenovna2Tests()
        {
            // Logging on from Info up (the module's log settings), into the test's sink.
            using (RegistryKey key = Registry.LocalMachine.CreateSubKey(LogKey))
            {
                oldLogging = key.GetValue("PouzivatLogovani");
                oldSeverity = key.GetValue("LogSeverity");
                key.SetValue("PouzivatLogovani", "True");
                key.SetValue("LogSeverity", "Info");
            }
            // Only the sink is registered as a log plug-in, so every logged line from the control
            // ends up in log.Lines.
            SupportPlugins.Instance.LogPlugins = new ILogPlugin[] { log };
            // The shipped config.xml signs in to the Athena server at start; these tests run without it.
            XmlDocument config = new XmlDocument();
            config.Load(Path.Combine(binDir, "config.xml"));
            config.SelectSingleNode("configdata/settings/authentication").InnerText = "0";
            config.Save(Path.Combine(binDir, "config.xml"));
            // Disposing the shared singletons first lets the Empty and NotEmpty checks below see
            // only what this test's control added.
            AACMenu.Instance.Dispose();
            AACStatusBar.Instance.Dispose();
        }

        public void Dispose()
        {
            // The licence flag is static, so it is reset here; the licence-off test relies on it
            // being false.
            Aspose.LicenseStandIn.Accept = false;
            SupportPlugins.Instance.LogPlugins = null;
            using (RegistryKey key = Registry.LocalMachine.CreateSubKey(LogKey))
            {
                // Passing false to DeleteValue means no exception is thrown when the value is
                // already gone.
                if (oldLogging == null) key.DeleteValue("PouzivatLogovani", false); else key.SetValue("PouzivatLogovani", oldLogging);
                if (oldSeverity == null) key.DeleteValue("LogSeverity", false); else key.SetValue("LogSeverity", oldSeverity);
            }
        }

        static IEmbedModule LoadModule()
        {
            string sources = Path.Combine(Path.GetTempPath(), "Skenovna2Tests", "PluginSources.xml");
            Directory.CreateDirectory(Path.GetDirectoryName(sources));
            // The sources file names a single class in the module's assembly, so the loader should
            // yield exactly one modules plug-in, which Single below enforces.
            File.WriteAllText(sources, string.Format("<PluginSources><Plugin assembly=\"{0}\" class=\"Skenovna2\" /></PluginSources>", typeof(global::Skenovna2).Assembly.Location));
            IPlugin[] plugins = new SyraLiaBootPluginLoader.BootPluginLoaderPlugin().ScanPlugins(null, sources, "SyraLia");
            IModulesPlugin plugin = plugins.OfType<IModulesPlugin>().Single();
            Assert.Equal("Skenovna2", plugin.GetPluginInfo().Key);
            // The first module info's Module is cast to IEmbedModule; any other type throws
            // InvalidCastException.
            return (IEmbedModule)plugin.GetModuleInfos()[0].Module;
        }

        [Fact]
        public void HostLoaderFindsSkenovna2AndItsModuleCreatesTheControl()
        {
            IEmbedModule module = LoadModule();
            UserControl ctl = module.CreateUserControl("skin");
            Assert.IsType<CtlSkenovna2>(ctl);
            Assert.True(module.DisposeUserControl(ctl));
        }

        [Fact]
        public void WithTheLicenceAcceptedTheControlLoadsConfigAndFillsMenuAndStatusBar()
        {
            Aspose.LicenseStandIn.Accept = true;
            IEmbedModule module = LoadModule();
            UserControl ctl = module.CreateUserControl("skin");

            // Scanner is static on CtlSkenovna2 and is set while the control loads config.xml, so
            // "Import" shows that the config load ran.
            Assert.Equal("Import", CtlSkenovna2.Scanner.Key);
            Assert.Contains(AACMenu.Instance.MenuPages, p => p.MenuPageGroups.Count > 0);
            Assert.NotEmpty(AACStatusBar.Instance.StatusBarItems);
            module.DisposeUserControl(ctl);
        }

        [Fact]
        public void WithoutTheLicenceTheConstructorStopsAtTheLicenceLineAndLogsIt()
        {
            IEmbedModule module = LoadModule();
            UserControl ctl = module.CreateUserControl("skin");

            Assert.Empty(AACMenu.Instance.MenuPages);
            Assert.Empty(AACStatusBar.Instance.StatusBarItems);
            // The check matches on "icen" so that it covers both the "licence" and "license"
            // spellings in the logged line.
            Assert.Contains(log.Lines, l => l.StartsWith("|CtlSkenovna2.Load|") && l.Contains("icen"));
            module.DisposeUserControl(ctl);
        }
    }
}
