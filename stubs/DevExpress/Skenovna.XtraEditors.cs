// Stand-in for the DevExpress XtraEditors controls the scanning module (001) uses: LabelControl, SimpleButton,
// PanelControl, GroupControl (captioned panel), TextEdit (with its Properties), SplitContainerControl. Each is
// a WinForms control underneath, so it shows and works; the look-and-feel settings are kept, WinForms draws
// its own look. Also the namespaces DevExpress.XtraEditors.Mask and .DXErrorProvider that the module imports.
// Only the members the SyraLia code calls.
using System;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using DevExpress.LookAndFeel;
using DevExpress.Utils;
using DevExpress.XtraEditors.Controls;
using DevExpress.XtraEditors.Repository;

namespace DevExpress.XtraEditors.Repository
{
    /// <summary>Settings of a TextEdit (ReadOnly is kept by RepositoryItem and passed on through PropertiesChanged).</summary>
    public partial class RepositoryItemTextEdit : RepositoryItem, ISupportInitialize
    {
        public void BeginInit() { }
        public void EndInit() { OnPropertiesChanged(); }
    }
}

namespace DevExpress.XtraEditors
{
    public enum SplitFixedPanel { None = 0, Panel1 = 1, Panel2 = 2 }

    public partial class LabelControl : Label
    {
        public LabelControl() { AutoSize = true; }
    }

    public partial class SimpleButton : Button
    {
        readonly AppearanceObject appearance = new AppearanceObject();
        BorderStyles buttonStyle = BorderStyles.Default;

        public SimpleButton()
        {
            appearance.Changed += (s, e) =>
            {
                if (appearance.Options.UseFont && appearance.Font != null) Font = appearance.Font;
                if (appearance.Options.UseForeColor) ForeColor = appearance.ForeColor;
                if (appearance.Options.UseBackColor) BackColor = appearance.BackColor;
            };
        }

        public AppearanceObject Appearance { get { return appearance; } }

        /// <summary>Flat styles give a flat WinForms button.</summary>
        public BorderStyles ButtonStyle
        {
            get { return buttonStyle; }
            set
            {
                buttonStyle = value;
                FlatStyle = value == BorderStyles.Flat || value == BorderStyles.HotFlat || value == BorderStyles.UltraFlat || value == BorderStyles.NoBorder
                    ? FlatStyle.Flat : FlatStyle.Standard;
                if (value == BorderStyles.NoBorder) FlatAppearance.BorderSize = 0;
            }
        }

        /// <summary>The image is shown before the text.</summary>
        public new Image Image
        {
            get { return base.Image; }
            set { base.Image = value; TextImageRelation = TextImageRelation.ImageBeforeText; }
        }
    }

    /// <summary>Panel with a DevExpress border style (a 1 px line unless NoBorder).</summary>
    public partial class PanelControl : Panel, ISupportInitialize
    {
        readonly UserLookAndFeel lookAndFeel = new UserLookAndFeel();
        BorderStyles borderStyle = BorderStyles.Default;

        public PanelControl()
        {
            SetStyle(ControlStyles.ResizeRedraw | ControlStyles.OptimizedDoubleBuffer, true);
        }

        public UserLookAndFeel LookAndFeel { get { return lookAndFeel; } }

        public new BorderStyles BorderStyle
        {
            get { return borderStyle; }
            set { borderStyle = value; Invalidate(); }
        }

        protected override void OnPaint(PaintEventArgs e)
        {
            base.OnPaint(e);
            if (borderStyle != BorderStyles.NoBorder)
                ControlPaint.DrawBorder(e.Graphics, ClientRectangle, SystemColors.ControlDark, ButtonBorderStyle.Solid);
        }

        public void BeginInit() { }
        public void EndInit() { }
    }

    /// <summary>Panel with a caption band (its Text) at the top; docked children sit below the band.</summary>
    public partial class GroupControl : PanelControl
    {
        const int CaptionHeight = 21;
        readonly AppearanceObject appearanceCaption = new AppearanceObject();

        public GroupControl()
        {
            Padding = new Padding(2, CaptionHeight, 2, 2);
            appearanceCaption.Changed += (s, e) => Invalidate();
        }

        public AppearanceObject AppearanceCaption { get { return appearanceCaption; } }

        protected override void OnTextChanged(EventArgs e)
        {
            Invalidate();
            base.OnTextChanged(e);
        }

        protected override void OnPaint(PaintEventArgs e)
        {
            base.OnPaint(e);
            var band = new Rectangle(1, 1, Math.Max(0, Width - 2), CaptionHeight - 2);
            using (var b = new SolidBrush(SystemColors.ControlLight)) e.Graphics.FillRectangle(b, band);
            Font f = appearanceCaption.Options.UseFont && appearanceCaption.Font != null ? appearanceCaption.Font : Font;
            Color c = appearanceCaption.Options.UseForeColor ? appearanceCaption.ForeColor : ForeColor;
            TextRenderer.DrawText(e.Graphics, Text, f, new Rectangle(6, 1, Math.Max(0, Width - 8), CaptionHeight - 2), c,
                TextFormatFlags.VerticalCenter | TextFormatFlags.Left | TextFormatFlags.EndEllipsis);
        }
    }

    /// <summary>Text editor: a TextBox with the DevExpress editor members (Properties, EditValue, ToolTip).</summary>
    public partial class TextEdit : TextBox
    {
        readonly RepositoryItemTextEdit properties = new RepositoryItemTextEdit();
        ToolTip toolTip;
        string toolTipText;

        public TextEdit()
        {
            properties.PropertiesChanged += (s, e) => ReadOnly = properties.ReadOnly;
        }

        public RepositoryItemTextEdit Properties { get { return properties; } }

        public event EventHandler EditValueChanged;

        /// <summary>The edited value (the text).</summary>
        public object EditValue
        {
            get { return Text; }
            set { Text = value == null ? "" : Convert.ToString(value); }
        }

        /// <summary>True while the user is editing in the control.</summary>
        public bool IsEditorActive { get { return Focused; } }

        public string ToolTip
        {
            get { return toolTipText; }
            set
            {
                toolTipText = value;
                if (toolTip == null) toolTip = new ToolTip();
                toolTip.SetToolTip(this, value);
            }
        }

        protected override void OnTextChanged(EventArgs e)
        {
            base.OnTextChanged(e);
            var h = EditValueChanged;
            if (h != null) h(this, EventArgs.Empty);
        }

        protected override void Dispose(bool disposing)
        {
            if (disposing && toolTip != null) toolTip.Dispose();
            base.Dispose(disposing);
        }
    }

    public partial class SplitGroupPanel : Panel
    {
    }

    /// <summary>
    /// Two panels side by side (Horizontal) or one above the other, with a splitter that can be dragged.
    /// SplitterPosition is the size of the fixed panel (Panel1 unless FixedPanel is Panel2).
    /// </summary>
    public partial class SplitContainerControl : Control, ISupportInitialize
    {
        const int SplitterWidth = 5;
        readonly SplitGroupPanel panel1 = new SplitGroupPanel();
        readonly SplitGroupPanel panel2 = new SplitGroupPanel();
        int splitterPosition = 100;
        bool horizontal = true;
        SplitFixedPanel fixedPanel = SplitFixedPanel.Panel1;
        bool dragging;

        public SplitContainerControl()
        {
            Controls.Add(panel1);
            Controls.Add(panel2);
        }

        public SplitGroupPanel Panel1 { get { return panel1; } }
        public SplitGroupPanel Panel2 { get { return panel2; } }

        public int SplitterPosition { get { return splitterPosition; } set { splitterPosition = Math.Max(0, value); PerformLayout(); } }
        public bool Horizontal { get { return horizontal; } set { horizontal = value; PerformLayout(); } }
        public SplitFixedPanel FixedPanel { get { return fixedPanel; } set { fixedPanel = value; PerformLayout(); } }

        protected override void OnLayout(LayoutEventArgs levent)
        {
            int total = horizontal ? ClientSize.Width : ClientSize.Height;
            int fixedSize = Math.Max(0, Math.Min(splitterPosition, total - SplitterWidth));
            int first = fixedPanel == SplitFixedPanel.Panel2 ? total - SplitterWidth - fixedSize : fixedSize;
            first = Math.Max(0, first);
            int second = Math.Max(0, total - SplitterWidth - first);
            if (horizontal)
            {
                panel1.SetBounds(0, 0, first, ClientSize.Height);
                panel2.SetBounds(first + SplitterWidth, 0, second, ClientSize.Height);
            }
            else
            {
                panel1.SetBounds(0, 0, ClientSize.Width, first);
                panel2.SetBounds(0, first + SplitterWidth, ClientSize.Width, second);
            }
            base.OnLayout(levent);
        }

        protected override void OnMouseDown(MouseEventArgs e)
        {
            dragging = e.Button == MouseButtons.Left;
            base.OnMouseDown(e);
        }

        protected override void OnMouseMove(MouseEventArgs e)
        {
            Cursor = horizontal ? Cursors.VSplit : Cursors.HSplit;
            if (dragging)
            {
                int total = horizontal ? ClientSize.Width : ClientSize.Height;
                int at = horizontal ? e.X : e.Y;
                SplitterPosition = fixedPanel == SplitFixedPanel.Panel2 ? total - at - SplitterWidth / 2 : at - SplitterWidth / 2;
            }
            base.OnMouseMove(e);
        }

        protected override void OnMouseUp(MouseEventArgs e)
        {
            dragging = false;
            base.OnMouseUp(e);
        }

        public void BeginInit() { }
        public void EndInit() { PerformLayout(); }
    }
}

namespace DevExpress.XtraEditors.Mask
{
    /// <summary>Only here so that the module's "using DevExpress.XtraEditors.Mask;" resolves; nothing of it is called.</summary>
    public enum MaskType { None = 0 }
}

namespace DevExpress.XtraEditors.DXErrorProvider
{
    /// <summary>Only here so that the module's "using DevExpress.XtraEditors.DXErrorProvider;" resolves; nothing of it is called.</summary>
    public enum ErrorType { None = 0 }
}
