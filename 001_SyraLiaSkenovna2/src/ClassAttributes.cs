/*
 * Declares an attribute that carries a name, and the plugin entry point that registers the
 * scanning module with the host. GetModuleInfos exposes one module whose type, SkenovaniModule,
 * creates a CtlSkenovna2 control on request and disposes it by calling its Close.
 */
using System;
using SyraLia;

#region class default properties attributes and helpers

[AttributeUsage(AttributeTargets.All)]
public class ClassInfoAttribute : Attribute
{
  public string IClassName;

  public ClassInfoAttribute(string iClassName)
  {
    IClassName = iClassName;
  }
}

#endregion

public class Skenovna2 : IModulesPlugin, IGUIPlugin
{
  public bool IsAllowed { get; set; } = true;

  public PluginInfo GetPluginInfo()
  {
    System.Drawing.Icon icon = SyraLia.Skenovna2.Properties.Resources.ico_scan;
    // Builds a new Icon from the resource at the resource's own size, so each call returns a
    // separate instance.
    System.Drawing.Icon scalledIcon = new System.Drawing.Icon(icon, icon.Width, icon.Height);
    return new PluginInfo("Skenovna2", "Skenovna2", scalledIcon, scalledIcon);
  }

  public ModuleInfo[] GetModuleInfos()
  {
    System.Drawing.Icon icon = SyraLia.Skenovna2.Properties.Resources.ico_scan;
    System.Drawing.Icon scalledIcon = new System.Drawing.Icon(icon, icon.Width, icon.Height);
    return new ModuleInfo[]
        {
              new ModuleInfo(this, "AASkenovna","Skenování", typeof(SkenovaniModule), scalledIcon)
        };
  }
}

/// <summary>
/// Třída embedded modulu.
/// </summary>
public class SkenovaniModule : IEmbedModule
{
  #region IEmbedModule Members

  public System.Windows.Forms.UserControl CreateUserControl(object parameter)
  {
    return new SyraLia.Skenovna2.CtlSkenovna2();
  }

  public bool DisposeUserControl(System.Windows.Forms.UserControl ctl)
  {
    // Only a CtlSkenovna2 may be passed, since any other control type throws InvalidCastException;
    // the result is whatever Close returns.
    return ((SyraLia.Skenovna2.CtlSkenovna2)ctl).Close();
  }

  #endregion
}
