// Stand-in for DevExpress.Utils / DevExpress.LookAndFeel (super tool tips, DefaultBoolean, look-and-feel
// settings): plain classes over WinForms tool tip text, only the members the SyraLia code calls.
using System.Collections;
using System.Collections.Generic;
using System.Drawing;
using System.Text;
using System.Text.RegularExpressions;

namespace DevExpress.Utils
{
    public enum DefaultBoolean { True = 0, False = 1, Default = 2 }

    public abstract partial class BaseToolTipItem
    {
        public string Text { get; set; }
        public Image Image { get; set; }
    }

    public partial class ToolTipItem : BaseToolTipItem { }

    public partial class ToolTipTitleItem : BaseToolTipItem { }

    public partial class ToolTipSeparatorItem : BaseToolTipItem { }

    public partial class ToolTipItemCollection : IEnumerable<BaseToolTipItem>
    {
        private readonly List<BaseToolTipItem> list = new List<BaseToolTipItem>();
        public void Add(BaseToolTipItem item) { list.Add(item); }
        public void AddSeparator() { list.Add(new ToolTipSeparatorItem()); }
        public int Count { get { return list.Count; } }
        public BaseToolTipItem this[int index] { get { return list[index]; } }
        public IEnumerator<BaseToolTipItem> GetEnumerator() { return list.GetEnumerator(); }
        IEnumerator IEnumerable.GetEnumerator() { return list.GetEnumerator(); }
    }

    /// <summary>Tool tip made of title, content and separator parts; shown as the WinForms tool tip text.</summary>
    public partial class SuperToolTip
    {
        private readonly ToolTipItemCollection items = new ToolTipItemCollection();
        public ToolTipItemCollection Items { get { return items; } }
        public DefaultBoolean AllowHtmlText { get; set; } = DefaultBoolean.Default;

        /// <summary>The text WinForms shows: parts on their own lines, a separator as a line of dashes,
        /// HTML tags removed when HTML text is allowed.</summary>
        public string ToText()
        {
            var sb = new StringBuilder();
            foreach (BaseToolTipItem it in items)
            {
                string t = it is ToolTipSeparatorItem ? "――――――" : it.Text;
                if (t == null) continue;
                if (AllowHtmlText == DefaultBoolean.True) t = Regex.Replace(t, "<[^>]+>", "");
                if (sb.Length > 0) sb.AppendLine();
                sb.Append(t);
            }
            return sb.ToString();
        }
    }
}

namespace DevExpress.LookAndFeel
{
    /// <summary>Look-and-feel settings; the stand-in keeps them (WinForms draws its own look).</summary>
    public partial class UserLookAndFeel
    {
        public string SkinName { get; set; } = "DevExpress Style";
        public bool UseDefaultLookAndFeel { get; set; } = true;
    }
}
