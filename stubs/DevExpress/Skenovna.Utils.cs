// Stand-in for DevExpress.Utils appearance objects (and the namespace DevExpress.Utils.Menu), as the scanning
// module (001) uses them: font and colours with "use" switches, applied by the stand-in controls that own
// them. Only the members the SyraLia code calls.
using System;
using System.Drawing;

namespace DevExpress.Utils
{
    public partial class AppearanceOptions
    {
        readonly AppearanceObject owner;
        bool useFont, useForeColor, useBackColor;

        internal AppearanceOptions(AppearanceObject owner) { this.owner = owner; }

        public bool UseFont { get { return useFont; } set { useFont = value; owner.OnChanged(); } }
        public bool UseForeColor { get { return useForeColor; } set { useForeColor = value; owner.OnChanged(); } }
        public bool UseBackColor { get { return useBackColor; } set { useBackColor = value; owner.OnChanged(); } }
    }

    /// <summary>Font and colours; each counts only while its Options.Use… switch is on. Changed tells the owner.</summary>
    public partial class AppearanceObject
    {
        Font font;
        Color foreColor, backColor;

        public AppearanceObject() { Options = new AppearanceOptions(this); }

        public event EventHandler Changed;

        public AppearanceOptions Options { get; private set; }
        public Font Font { get { return font; } set { font = value; OnChanged(); } }
        public Color ForeColor { get { return foreColor; } set { foreColor = value; OnChanged(); } }
        public Color BackColor { get { return backColor; } set { backColor = value; OnChanged(); } }

        internal void OnChanged()
        {
            var h = Changed;
            if (h != null) h(this, EventArgs.Empty);
        }
    }
}

namespace DevExpress.Utils.Menu
{
    /// <summary>Only here so that the module's "using DevExpress.Utils.Menu;" resolves; nothing of it is called.</summary>
    public enum DXMenuItemPriority { Normal = 0 }
}
