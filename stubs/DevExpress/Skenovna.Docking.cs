// Stand-in for DevExpress.XtraBars.Docking as the scanning module (001) uses it: DockManager, DockPanel,
// ControlContainer. Dock panels are WinForms panels with a caption and a close button; they really dock to the
// manager's form (Left, Top, Right, Bottom, Fill), float in a tool window (Float), hide (Visibility; the close
// button hides and raises ClosedPanel), and a panel holding other panels splits its room between them. The
// layout file read by RestoreLayoutFromXml is the stand-in's own plain XML:
//   <DockLayout><Panel Name="..." Dock="Left|Top|Right|Bottom|Fill|Float" Parent="container name"
//                      Index="0" Width="200" Height="600" Visible="true"/> ...</DockLayout>
// (root panels dock in the order listed, the first outermost; a panel with Parent goes into that container).
// Also the caption appearances of BarAndDockingController. Only the members the SyraLia code calls.
using System;
using System.Collections;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Globalization;
using System.Linq;
using System.Windows.Forms;
using System.Xml;
using DevExpress.Utils;
using DevExpress.XtraBars.Docking;

namespace DevExpress.XtraBars
{
    public partial class AppearancesDocking
    {
        readonly AppearanceObject panelCaption = new AppearanceObject();
        readonly AppearanceObject panelCaptionActive = new AppearanceObject();
        public AppearanceObject PanelCaption { get { return panelCaption; } }
        public AppearanceObject PanelCaptionActive { get { return panelCaptionActive; } }
    }

    public partial class BarAndDockingController
    {
        readonly AppearancesDocking appearancesDocking = new AppearancesDocking();
        /// <summary>Caption fonts of the dock panels that use this controller.</summary>
        public AppearancesDocking AppearancesDocking { get { return appearancesDocking; } }
        public string PaintStyleName { get; set; }
    }
}

namespace DevExpress.XtraBars.Docking
{
    public enum DockingStyle { Float = 0, Top = 1, Bottom = 2, Left = 3, Right = 4, Fill = 5 }

    public enum DockVisibility { Visible = 0, Hidden = 1 }

    public delegate void DockPanelEventHandler(object sender, DockPanelEventArgs e);

    public class DockPanelEventArgs : EventArgs
    {
        public DockPanelEventArgs(DockPanel panel) { Panel = panel; }
        public DockPanel Panel { get; private set; }
    }

    /// <summary>The client area of a dock panel.</summary>
    public partial class ControlContainer : Panel
    {
        public ControlContainer() { Dock = DockStyle.Fill; }
    }

    public class DockPanelCollection : IEnumerable<DockPanel>
    {
        readonly Func<List<DockPanel>> source;
        readonly Action<DockPanel> add;

        internal DockPanelCollection(Func<List<DockPanel>> source, Action<DockPanel> add) { this.source = source; this.add = add; }

        public int Count { get { return source().Count; } }
        public DockPanel this[int index] { get { return source()[index]; } }

        /// <summary>The panel of that Name (null when there is none).</summary>
        public DockPanel this[string name] { get { return source().FirstOrDefault(p => p.Name == name); } }

        public void Add(DockPanel panel) { add(panel); }
        public void AddRange(DockPanel[] panels) { foreach (DockPanel p in panels) add(p); }

        public IEnumerator<DockPanel> GetEnumerator() { return source().GetEnumerator(); }
        IEnumerator IEnumerable.GetEnumerator() { return GetEnumerator(); }
    }

    public class DockManager : Component, ISupportInitialize
    {
        readonly List<DockPanel> roots = new List<DockPanel>();
        // Every panel the manager knows, children before their container.
        readonly List<DockPanel> known = new List<DockPanel>();
        readonly List<string> topZIndexControls = new List<string>();
        ContainerControl form;
        int updates;

        public DockManager() { }
        public DockManager(IContainer container) : this() { if (container != null) container.Add(this); }

        public BarAndDockingController Controller { get; set; }

        /// <summary>The form (or user control) the panels dock to.</summary>
        public ContainerControl Form
        {
            get { return form; }
            set { form = value; }
        }

        public DockPanelCollection RootPanels
        {
            get { return new DockPanelCollection(() => roots.Where(p => !p.IsDisposed).ToList(), AddRoot); }
        }

        /// <summary>Every panel, children before their container; a container that holds no panel is left out.</summary>
        public DockPanelCollection Panels
        {
            get { return new DockPanelCollection(() => known.Where(p => !p.IsDisposed && (!p.IsContainer || p.HasChildPanels)).ToList(), AddRoot); }
        }

        /// <summary>Names of control types kept above the panels in z-order (kept; WinForms orders by docking).</summary>
        public List<string> TopZIndexControls { get { return topZIndexControls; } }

        public DockPanel ActivePanel
        {
            get { return known.FirstOrDefault(p => p.IsActive); }
            set
            {
                foreach (DockPanel p in known) p.IsActive = p == value;
                if (value != null && value.CanFocus) value.Focus();
            }
        }

        void AddRoot(DockPanel panel)
        {
            if (!roots.Contains(panel)) roots.Add(panel);
            panel.Manager = this;
            Register(panel);
        }

        internal void Register(DockPanel panel)
        {
            panel.Manager = this;
            foreach (DockPanel child in panel.ChildPanels) Register(child);
            if (!known.Contains(panel)) known.Add(panel);
        }

        public void BeginInit() { }

        /// <summary>Takes in the panels placed in the root panels by the designer code.</summary>
        public void EndInit()
        {
            foreach (DockPanel p in roots.ToList())
            {
                known.Remove(p);
                Register(p);
            }
            foreach (DockPanel p in known) p.RefreshCaption();
        }

        public void BeginUpdate()
        {
            if (updates++ == 0 && form != null) form.SuspendLayout();
        }

        public void EndUpdate()
        {
            if (updates > 0 && --updates == 0 && form != null) { form.ResumeLayout(true); form.PerformLayout(); }
        }

        internal Font CaptionFont(bool active, Font fallback)
        {
            if (Controller == null) return fallback;
            AppearanceObject a = active ? Controller.AppearancesDocking.PanelCaptionActive : Controller.AppearancesDocking.PanelCaption;
            return a.Options.UseFont && a.Font != null ? a.Font : fallback;
        }

        /// <summary>Docks the root panels of one side in Index order: Index 0 outermost.</summary>
        internal void OrderSide(DockingStyle side)
        {
            if (form == null) return;
            // WinForms docks the control latest in the collection first (outermost): the panels of this side
            // swap places among themselves so that a lower Index sits later.
            var onSide = form.Controls.OfType<DockPanel>().Where(p => p.Dock == side).ToList();
            var places = onSide.Select(p => form.Controls.GetChildIndex(p)).OrderByDescending(i => i).ToList();
            var byIndex = onSide.OrderBy(p => p.Index).ToList();
            for (int i = 0; i < byIndex.Count; i++) form.Controls.SetChildIndex(byIndex[i], places[i]);
            foreach (DockPanel fill in form.Controls.OfType<DockPanel>().Where(p => p.Dock == DockingStyle.Fill).ToList())
                form.Controls.SetChildIndex(fill, 0);
        }

        /// <summary>Restores the layout saved in the stand-in's XML layout file (see the top of this file).</summary>
        public void RestoreLayoutFromXml(string fileName)
        {
            var doc = new XmlDocument();
            doc.Load(fileName);
            BeginUpdate();
            var rootOrder = new List<DockPanel>();
            try
            {
                foreach (XmlElement e in doc.SelectNodes("/DockLayout/Panel"))
                {
                    DockPanel p = known.FirstOrDefault(k => k.Name == e.GetAttribute("Name"));
                    if (p == null) continue;
                    int v;
                    if (int.TryParse(e.GetAttribute("Index"), NumberStyles.Integer, CultureInfo.InvariantCulture, out v)) p.Index = v;
                    Size size = p.Size;
                    if (int.TryParse(e.GetAttribute("Width"), NumberStyles.Integer, CultureInfo.InvariantCulture, out v)) size.Width = v;
                    if (int.TryParse(e.GetAttribute("Height"), NumberStyles.Integer, CultureInfo.InvariantCulture, out v)) size.Height = v;
                    string parent = e.GetAttribute("Parent");
                    DockingStyle dock = (DockingStyle)Enum.Parse(typeof(DockingStyle), e.GetAttribute("Dock"), true);
                    if (parent != "")
                    {
                        DockPanel container = known.FirstOrDefault(k => k.Name == parent);
                        if (container == null) throw new XmlException("Unknown parent panel '" + parent + "'.");
                        p.MoveInto(container);
                        p.Size = size;
                    }
                    else
                    {
                        p.Size = size;
                        p.Dock = dock;
                        rootOrder.Add(p);
                    }
                    string visible = e.GetAttribute("Visible");
                    p.Visibility = visible == "" || bool.Parse(visible) ? DockVisibility.Visible : DockVisibility.Hidden;
                }
                // Root panels dock in the order listed: the first one outermost.
                if (form != null)
                {
                    for (int i = rootOrder.Count - 1; i >= 0; i--)
                        if (rootOrder[i].Parent == form) form.Controls.SetChildIndex(rootOrder[i], form.Controls.Count - 1);
                    foreach (DockPanel fill in form.Controls.OfType<DockPanel>().Where(x => x.Dock == DockingStyle.Fill).ToList())
                        form.Controls.SetChildIndex(fill, 0);
                }
            }
            finally { EndUpdate(); }
        }
    }

    /// <summary>A dock panel: caption with a close button over a ControlContainer, or a container of other panels.</summary>
    public partial class DockPanel : Panel
    {
        const int CaptionHeight = 20;
        readonly AppearanceObject appearance = new AppearanceObject();
        DockingStyle dock = DockingStyle.Float;
        DockVisibility visibility = DockVisibility.Visible;
        Form floatForm;
        bool active;

        public DockPanel()
        {
            SetStyle(ControlStyles.ResizeRedraw | ControlStyles.OptimizedDoubleBuffer, true);
            Padding = new Padding(0, CaptionHeight, 0, 0);
            appearance.Changed += (s, e) => { if (appearance.Options.UseBackColor) BackColor = appearance.BackColor; };
            ID = Guid.NewGuid();
        }

        public event DockPanelEventHandler ClosedPanel;

        internal DockManager Manager { get; set; }

        public AppearanceObject Appearance { get { return appearance; } }
        public Guid ID { get; set; }
        public Size OriginalSize { get; set; }
        public bool FloatVertical { get; set; }
        /// <summary>Order among the panels docked on the same side (0 = outermost).</summary>
        public int Index { get; set; }

        internal IEnumerable<DockPanel> ChildPanels { get { return Controls.OfType<DockPanel>(); } }
        internal bool HasChildPanels { get { return ChildPanels.Any(); } }
        /// <summary>A panel that has held other panels (it shows no caption of its own).</summary>
        internal bool IsContainer { get; private set; }
        internal bool IsActive { get { return active; } set { active = value; Invalidate(); } }

        protected override void OnControlAdded(ControlEventArgs e)
        {
            base.OnControlAdded(e);
            if (e.Control is DockPanel)
            {
                IsContainer = true;
                Padding = new Padding(0);
                if (Manager != null) Manager.Register(this);
            }
            PerformLayout();
        }

        protected override void OnControlRemoved(ControlEventArgs e)
        {
            base.OnControlRemoved(e);
            if (IsContainer && !HasChildPanels) base.Visible = false;
            PerformLayout();
        }

        internal void RefreshCaption() { Invalidate(); }

        public new DockingStyle Dock
        {
            get { return dock; }
            set
            {
                DockPanel container = Parent as DockPanel;
                // The designer docks panels inside a container with Fill: they share the container.
                if (container != null && value == DockingStyle.Fill) { dock = value; container.PerformLayout(); return; }
                dock = value;
                if (value == DockingStyle.Float) { MakeFloat(); return; }
                ContainerControl target = Manager != null ? Manager.Form : null;
                // Before the panel has a parent (designer code), the form's own Controls.Add places it.
                if (target == null || Parent == null) { ApplyDockStyle(); return; }
                CloseFloatForm();
                if (Parent != target)
                {
                    // Out of a float window or a container: docks outermost on its side.
                    Control old = Parent;
                    target.Controls.Add(this);
                    target.Controls.SetChildIndex(this, target.Controls.Count - 1);
                    if (old != null) old.PerformLayout();
                }
                ApplyDockStyle();
                base.Visible = visibility == DockVisibility.Visible;
                Manager.OrderSide(value);
            }
        }

        void ApplyDockStyle()
        {
            switch (dock)
            {
                case DockingStyle.Left: base.Dock = DockStyle.Left; break;
                case DockingStyle.Right: base.Dock = DockStyle.Right; break;
                case DockingStyle.Top: base.Dock = DockStyle.Top; break;
                case DockingStyle.Bottom: base.Dock = DockStyle.Bottom; break;
                case DockingStyle.Fill: base.Dock = DockStyle.Fill; break;
                default: base.Dock = DockStyle.Fill; break;
            }
        }

        /// <summary>Moves the panel into a container panel (where it shares the room with the others).</summary>
        internal void MoveInto(DockPanel container)
        {
            CloseFloatForm();
            dock = DockingStyle.Fill;
            base.Dock = DockStyle.None;
            if (Parent != container)
            {
                Control old = Parent;
                container.Controls.Add(this);
                if (old != null) old.PerformLayout();
            }
            if (container.Parent == null && Manager != null) container.Dock = container.dock;
            container.Visibility = DockVisibility.Visible;
        }

        void MakeFloat()
        {
            Size size = Size;
            Control old = Parent;
            if (floatForm == null || floatForm.IsDisposed)
            {
                floatForm = new Form
                {
                    FormBorderStyle = FormBorderStyle.SizableToolWindow,
                    ShowInTaskbar = false,
                    StartPosition = FormStartPosition.Manual,
                    Text = Text,
                };
                floatForm.FormClosing += (s, e) =>
                {
                    if (e.CloseReason != CloseReason.UserClosing) return;
                    e.Cancel = true;
                    HideByUser();
                };
            }
            floatForm.Controls.Add(this);
            // Anchored rather than filled, so a size set while floating is kept when the panel docks again.
            base.Dock = DockStyle.None;
            Location = Point.Empty;
            Anchor = AnchorStyles.Top | AnchorStyles.Bottom | AnchorStyles.Left | AnchorStyles.Right;
            if (old != null && old != floatForm) old.PerformLayout();
            if (size.Width > 0 && size.Height > 0) { Size = size; floatForm.ClientSize = size; }
            Form owner = Manager != null && Manager.Form != null ? Manager.Form.FindForm() : null;
            if (owner != null && floatForm.Owner != owner)
            {
                floatForm.Owner = owner;
                floatForm.Location = owner.Location + new Size(40, 40);
            }
            if (visibility == DockVisibility.Visible && !floatForm.Visible && (owner == null || owner.Visible)) floatForm.Show();
        }

        void CloseFloatForm()
        {
            if (floatForm != null && Parent == floatForm) floatForm.Hide();
            Anchor = AnchorStyles.Top | AnchorStyles.Left;
        }

        public DockVisibility Visibility
        {
            get { return visibility; }
            set
            {
                visibility = value;
                bool show = value == DockVisibility.Visible;
                base.Visible = show;
                if (floatForm != null && Parent == floatForm)
                {
                    if (show && !floatForm.Visible) floatForm.Show();
                    if (!show) floatForm.Hide();
                }
                DockPanel container = Parent as DockPanel;
                if (container != null)
                {
                    // A container shows while one of its panels does.
                    container.visibility = container.ChildPanels.Any(c => c.visibility == DockVisibility.Visible) ? DockVisibility.Visible : DockVisibility.Hidden;
                    container.Visible = container.visibility == DockVisibility.Visible;
                    container.PerformLayout();
                }
            }
        }

        void HideByUser()
        {
            Visibility = DockVisibility.Hidden;
            var h = ClosedPanel;
            if (h != null) h(this, new DockPanelEventArgs(this));
        }

        Rectangle CloseBox { get { return new Rectangle(Width - CaptionHeight, 2, CaptionHeight - 4, CaptionHeight - 4); } }

        protected override void OnPaint(PaintEventArgs e)
        {
            base.OnPaint(e);
            if (IsContainer) return;
            var band = new Rectangle(0, 0, Width, CaptionHeight);
            using (var b = new SolidBrush(active ? SystemColors.ActiveCaption : SystemColors.ControlLight)) e.Graphics.FillRectangle(b, band);
            Font f = Manager != null ? Manager.CaptionFont(active, Font) : Font;
            TextRenderer.DrawText(e.Graphics, Text, f, new Rectangle(4, 0, Math.Max(0, Width - CaptionHeight - 6), CaptionHeight),
                active ? SystemColors.ActiveCaptionText : SystemColors.ControlText, TextFormatFlags.VerticalCenter | TextFormatFlags.EndEllipsis);
            Rectangle x = CloseBox;
            using (var pen = new Pen(SystemColors.ControlText, 2))
            {
                e.Graphics.DrawLine(pen, x.Left + 3, x.Top + 3, x.Right - 3, x.Bottom - 3);
                e.Graphics.DrawLine(pen, x.Right - 3, x.Top + 3, x.Left + 3, x.Bottom - 3);
            }
        }

        protected override void OnMouseDown(MouseEventArgs e)
        {
            base.OnMouseDown(e);
            if (IsContainer) return;
            if (Manager != null) Manager.ActivePanel = this;
            if (e.Button == MouseButtons.Left && CloseBox.Contains(e.Location)) HideByUser();
        }

        protected override void OnTextChanged(EventArgs e)
        {
            base.OnTextChanged(e);
            if (floatForm != null) floatForm.Text = Text;
            Invalidate();
        }

        /// <summary>A container stacks its visible panels top to bottom; the last one takes the rest of the room.</summary>
        protected override void OnLayout(LayoutEventArgs levent)
        {
            if (IsContainer)
            {
                // In the order they were added (the designer adds them top to bottom).
                List<DockPanel> shown = ChildPanels.Where(c => c.visibility == DockVisibility.Visible).OrderBy(c => Controls.GetChildIndex(c)).ToList();
                int y = 0, h = ClientSize.Height, w = ClientSize.Width;
                int wanted = shown.Sum(c => Math.Max(CaptionHeight, c.Height));
                double scale = wanted > h && wanted > 0 ? (double)h / wanted : 1;
                for (int i = 0; i < shown.Count; i++)
                {
                    DockPanel c = shown[i];
                    int ch = i == shown.Count - 1 ? Math.Max(0, h - y) : (int)(Math.Max(CaptionHeight, c.Height) * scale);
                    c.SetBounds(0, y, w, ch);
                    y += ch;
                }
            }
            base.OnLayout(levent);
        }
    }
}
