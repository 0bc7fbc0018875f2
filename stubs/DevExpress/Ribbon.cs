// Stand-in for DevExpress.XtraBars.Ribbon (ribbon form, ribbon control, pages, groups, status bar,
// gallery drop-down): a WinForms TabControl of pages whose groups are ToolStrips, a StatusStrip for the
// status bar. Only the members the SyraLia code calls.
using System;
using System.Collections;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Linq;
using System.Windows.Forms;
using DevExpress.Utils;
using DevExpress.XtraBars.Ribbon.Gallery;

namespace DevExpress.XtraBars.Ribbon.Gallery
{
    public enum ShowScrollBar { Auto = 0, Show = 1, Hide = 2 }
    public enum CheckDrawMode { Default = 0, OnlyImage = 1, ImageAndText = 2 }
}

namespace DevExpress.XtraBars.Ribbon
{
    public enum RibbonQuickAccessToolbarLocation { Default = 0, Above = 1, Below = 2, Hidden = 3 }

    /// <summary>Main window with a ribbon: the ribbon's item shortcuts work anywhere in the form.</summary>
    public partial class RibbonForm : Form
    {
        public RibbonControl Ribbon { get; set; }
        public RibbonStatusBar StatusBar { get; set; }

        protected override bool ProcessCmdKey(ref Message msg, Keys keyData)
        {
            if (Ribbon != null)
            {
                foreach (BarItem bi in Ribbon.AllItems())
                {
                    if (bi.ItemShortcut != null && bi.ItemShortcut.Key == keyData && bi.Enabled && bi.IsShown)
                    {
                        bi.PerformClick();
                        return true;
                    }
                }
            }
            return base.ProcessCmdKey(ref msg, keyData);
        }
    }

    public partial class RibbonBarItems : IEnumerable<BarItem>
    {
        private readonly List<BarItem> list = new List<BarItem>();
        public void Add(BarItem item) { if (!list.Contains(item)) { list.Add(item); item.ribbon = this; } }
        public void AddRange(BarItem[] items) { foreach (var i in items) Add(i); }
        public void Remove(BarItem item) { if (list.Remove(item) && item.ribbon == this) item.ribbon = null; }
        public int Count { get { return list.Count; } }
        public BarItem this[int index] { get { return list[index]; } }
        public IEnumerator<BarItem> GetEnumerator() { return list.GetEnumerator(); }
        IEnumerator IEnumerable.GetEnumerator() { return list.GetEnumerator(); }
    }

    public partial class RibbonPageCollection : IEnumerable<RibbonPage>
    {
        private readonly List<RibbonPage> list = new List<RibbonPage>();
        private readonly RibbonControl owner;
        internal RibbonPageCollection(RibbonControl owner) { this.owner = owner; }
        public void Add(RibbonPage page) { list.Add(page); page.Ribbon = owner; owner.RebuildTabs(); }
        public void AddRange(RibbonPage[] pages) { foreach (var p in pages) { list.Add(p); p.Ribbon = owner; } owner.RebuildTabs(); }
        public void Remove(RibbonPage page) { list.Remove(page); owner.RebuildTabs(); }
        public void Clear() { list.Clear(); owner.RebuildTabs(); }
        public int Count { get { return list.Count; } }
        public RibbonPage this[int index] { get { return list[index]; } }
        public IEnumerator<RibbonPage> GetEnumerator() { return list.GetEnumerator(); }
        IEnumerator IEnumerable.GetEnumerator() { return list.GetEnumerator(); }
    }

    /// <summary>The ribbon: one tab per visible page, each showing its groups side by side. Double-click
    /// on the tabs (or Minimized) folds it to the tab row.</summary>
    public partial class RibbonControl : Control, ISupportInitialize
    {
        private readonly TabControl tabs = new TabControl();
        private readonly PictureBox appIcon = new PictureBox();
        private readonly RibbonPageCollection pages;
        private readonly RibbonBarItems items = new RibbonBarItems();
        private RibbonPage selectedPage;
        private bool minimized;
        private int expandedHeight = 120;
        private bool rebuilding;

        public RibbonControl()
        {
            pages = new RibbonPageCollection(this);
            Dock = DockStyle.Top;
            Height = expandedHeight;
            tabs.Dock = DockStyle.Fill;
            tabs.SelectedIndexChanged += (s, e) => { if (!rebuilding && tabs.SelectedTab != null) selectedPage = (RibbonPage)tabs.SelectedTab.Tag; };
            tabs.MouseDoubleClick += (s, e) => Minimized = !Minimized;
            tabs.MouseClick += (s, e) => { if (minimized) Minimized = false; };
            appIcon.Dock = DockStyle.Left;
            appIcon.Width = 40;
            appIcon.SizeMode = PictureBoxSizeMode.CenterImage;
            appIcon.Visible = false;
            Controls.Add(tabs);
            Controls.Add(appIcon);
        }

        public Image ApplicationIcon { get { return appIcon.Image; } set { appIcon.Image = value; appIcon.Visible = value != null; } }
        /// <summary>
        /// Controller, ItemAnimationLength, MaxItemId and ToolbarLocation on these lines are only
        /// stored in this stub and nothing here reads them. In DevExpress they drive the ribbon's
        /// look, its item animation, item ids and where the quick access toolbar is placed.
        /// </summary>
        public BarAndDockingController Controller { get; set; }
        public int ItemAnimationLength { get; set; }
        public int MaxItemId { get; set; }
        public RibbonQuickAccessToolbarLocation ToolbarLocation { get; set; }
        public RibbonStatusBar StatusBar { get; set; }
        public RibbonPageCollection Pages { get { return pages; } }
        public RibbonBarItems Items { get { return items; } }

        public RibbonPage SelectedPage
        {
            get { return selectedPage; }
            set
            {
                selectedPage = value;
                if (value != null && value.TabPage.Parent == tabs) tabs.SelectedTab = value.TabPage;
            }
        }

        /// <summary>Folded ribbon: only the page tabs show. The tabs keep their height, cut off below the tab
        /// row: Mono leaves a page it once sized to nothing unmapped when it is folded before the form shows.</summary>
        public bool Minimized
        {
            get { return minimized; }
            set
            {
                if (minimized == value) return;
                if (value) expandedHeight = Height;
                minimized = value;
                tabs.Dock = value ? DockStyle.Top : DockStyle.Fill;
                Height = value ? TabRowHeight() : expandedHeight;
            }
        }

        private int TabRowHeight()
        {
            return tabs.TabCount > 0 ? tabs.GetTabRect(0).Bottom + 3 : 26;
        }

        protected override void SetBoundsCore(int x, int y, int width, int height, BoundsSpecified specified)
        {
            if (!minimized && (specified & BoundsSpecified.Height) != 0) expandedHeight = height;
            base.SetBoundsCore(x, y, width, height, specified);
        }

        /// <summary>Every bar item of the ribbon: registered items and those linked in pages and the status bar.</summary>
        internal IEnumerable<BarItem> AllItems()
        {
            var all = new List<BarItem>(items);
            foreach (var p in pages) foreach (var g in p.Groups) all.AddRange(g.ItemLinks.Select(l => l.Item));
            if (StatusBar != null) all.AddRange(StatusBar.ItemLinks.Select(l => l.Item));
            return all.Where(i => i != null).Distinct().ToList();
        }

        internal void RebuildTabs()
        {
            rebuilding = true;
            try
            {
                var keep = selectedPage;
                tabs.TabPages.Clear();
                foreach (var p in pages) if (p.Visible) { p.SyncTab(); tabs.TabPages.Add(p.TabPage); }
                if (keep != null && keep.TabPage.Parent == tabs) tabs.SelectedTab = keep.TabPage;
                else if (tabs.TabCount > 0) { tabs.SelectedIndex = 0; }
                selectedPage = tabs.SelectedTab != null ? (RibbonPage)tabs.SelectedTab.Tag : keep;
            }
            finally { rebuilding = false; }
        }

        /// <summary>
        /// BeginInit does nothing in this stub. DevExpress uses the BeginInit/EndInit pair to hold
        /// back updates during setup. Here each change to pages or groups rebuilds at once, and
        /// EndInit only rebuilds the tabs.
        /// </summary>
        public void BeginInit() { }
        public void EndInit() { RebuildTabs(); }
    }

    public partial class RibbonPageGroupCollection : IEnumerable<RibbonPageGroup>
    {
        private readonly List<RibbonPageGroup> list = new List<RibbonPageGroup>();
        private readonly RibbonPage owner;
        internal RibbonPageGroupCollection(RibbonPage owner) { this.owner = owner; }
        public void Add(RibbonPageGroup group) { list.Add(group); owner.RebuildGroups(); }
        public void AddRange(RibbonPageGroup[] groups) { list.AddRange(groups); owner.RebuildGroups(); }
        public void Remove(RibbonPageGroup group) { list.Remove(group); owner.RebuildGroups(); }
        public void Clear() { list.Clear(); owner.RebuildGroups(); }
        public int Count { get { return list.Count; } }
        public RibbonPageGroup this[int index] { get { return list[index]; } }
        public IEnumerator<RibbonPageGroup> GetEnumerator() { return list.GetEnumerator(); }
        IEnumerator IEnumerable.GetEnumerator() { return list.GetEnumerator(); }
    }

    /// <summary>A ribbon page: a tab holding its groups from left to right.</summary>
    public partial class RibbonPage : Component
    {
        private readonly RibbonPageGroupCollection groups;
        private readonly FlowLayoutPanel flow = new FlowLayoutPanel();
        private string text = "";
        private bool visible = true;

        public RibbonPage()
        {
            groups = new RibbonPageGroupCollection(this);
            TabPage = new TabPage { Tag = this, Padding = new Padding(0) };
            flow.Dock = DockStyle.Fill;
            flow.WrapContents = false;
            flow.AutoScroll = true;
            flow.Padding = new Padding(0);
            TabPage.Controls.Add(flow);
        }

        internal TabPage TabPage { get; private set; }
        internal RibbonControl Ribbon { get; set; }
        public RibbonPageGroupCollection Groups { get { return groups; } }
        public string Name { get; set; }
        public string Text { get { return text; } set { text = value ?? ""; SyncTab(); } }
        public bool Visible { get { return visible; } set { visible = value; if (Ribbon != null) Ribbon.RebuildTabs(); } }

        internal void SyncTab() { TabPage.Text = text; }

        internal void RebuildGroups()
        {
            flow.Controls.Clear();
            foreach (var g in groups) flow.Controls.Add(g.View);
        }
    }

    public delegate void RibbonPageGroupEventHandler(object sender, RibbonPageGroupEventArgs e);

    public partial class RibbonPageGroupEventArgs : EventArgs
    {
        public RibbonPageGroupEventArgs(RibbonPageGroup pageGroup) { PageGroup = pageGroup; }
        public RibbonPageGroup PageGroup { get; private set; }
    }

    /// <summary>A group of a page: a ToolStrip of its links over a caption (with the optional caption button).</summary>
    public partial class RibbonPageGroup : Component
    {
        private readonly BarItemLinkCollection itemLinks = new BarItemLinkCollection();
        private readonly Panel view = new Panel();
        private readonly ToolStrip strip = new ToolStrip();
        private readonly Label caption = new Label();
        private readonly Button captionButton = new Button();
        private readonly ToolTip toolTip = new ToolTip();
        private SuperToolTip superTip;

        public event RibbonPageGroupEventHandler CaptionButtonClick;

        public RibbonPageGroup()
        {
            strip.GripStyle = ToolStripGripStyle.Hidden;
            strip.Dock = DockStyle.Fill;
            strip.LayoutStyle = ToolStripLayoutStyle.HorizontalStackWithOverflow;
            strip.ImageScalingSize = new Size(16, 16);
            caption.Dock = DockStyle.Bottom;
            caption.Height = 16;
            caption.TextAlign = ContentAlignment.MiddleCenter;
            caption.ForeColor = SystemColors.GrayText;
            captionButton.Text = "↘";
            captionButton.FlatStyle = FlatStyle.Flat;
            captionButton.Size = new Size(16, 16);
            captionButton.Dock = DockStyle.Right;
            captionButton.Visible = false;
            captionButton.Click += (s, e) => CaptionButtonClick?.Invoke(this, new RibbonPageGroupEventArgs(this));
            caption.Controls.Add(captionButton);
            view.Height = 84;
            view.Margin = new Padding(1, 1, 1, 1);
            view.BorderStyle = BorderStyle.FixedSingle;
            view.Controls.Add(strip);
            view.Controls.Add(caption);
            itemLinks.Changed += (s, e) => Rebuild();
            // Items shown, hidden or changed later lay the strip out again: the group keeps as wide as its items.
            strip.Layout += (s, e) => Resize();
            view.Tag = this;
        }

        internal Control View { get { return view; } }
        public BarItemLinkCollection ItemLinks { get { return itemLinks; } }
        public string Name { get; set; }
        public string Text { get { return caption.Text; } set { caption.Text = value; Resize(); } }
        public bool ShowCaptionButton { get { return captionButton.Visible; } set { captionButton.Visible = value; } }
        public object Tag { get; set; }
        public SuperToolTip SuperTip
        {
            get { return superTip; }
            // The super tip shows in this stub as a plain WinForms tooltip on the caption label,
            // holding the text from ToText. DevExpress shows a formatted super tooltip for the
            // whole group.
            set { superTip = value; toolTip.SetToolTip(caption, value != null ? value.ToText() : null); }
        }

        private void Rebuild()
        {
            itemLinks.Fill(strip.Items, false);
            Resize();
        }

        private void Resize()
        {
            int w = strip.Items.Cast<ToolStripItem>().Where(i => i.Available).Sum(i => i.GetPreferredSize(Size.Empty).Width + i.Margin.Horizontal) + 12;
            view.Width = Math.Max(Math.Max(w, TextRenderer.MeasureText(caption.Text ?? "", caption.Font).Width + 24), 60);
        }
    }

    /// <summary>Status bar at the bottom of the ribbon window showing its links.</summary>
    public partial class RibbonStatusBar : StatusStrip
    {
        private readonly BarItemLinkCollection itemLinks = new BarItemLinkCollection();
        public RibbonStatusBar()
        {
            LayoutStyle = ToolStripLayoutStyle.HorizontalStackWithOverflow;
            Dock = DockStyle.Bottom;
            itemLinks.Changed += (s, e) => itemLinks.Fill(Items, false);
        }
        public RibbonControl Ribbon { get; set; }
        public BarItemLinkCollection ItemLinks { get { return itemLinks; } }
    }

    public partial class GalleryItem
    {
        public string Caption { get; set; }
        public object Tag { get; set; }
        public Image Image { get; set; }
    }

    public partial class GalleryItemCollection : IEnumerable<GalleryItem>
    {
        private readonly List<GalleryItem> list = new List<GalleryItem>();
        public void Add(GalleryItem item) { list.Add(item); }
        public int Count { get { return list.Count; } }
        public GalleryItem this[int index] { get { return list[index]; } }
        public IEnumerator<GalleryItem> GetEnumerator() { return list.GetEnumerator(); }
        IEnumerator IEnumerable.GetEnumerator() { return list.GetEnumerator(); }
    }

    public partial class GalleryItemGroup
    {
        private readonly GalleryItemCollection items = new GalleryItemCollection();
        public string Caption { get; set; }
        public GalleryItemCollection Items { get { return items; } }
    }

    public partial class GalleryItemGroupCollection : IEnumerable<GalleryItemGroup>
    {
        private readonly List<GalleryItemGroup> list = new List<GalleryItemGroup>();
        public void Add(GalleryItemGroup group) { list.Add(group); }
        public int Count { get { return list.Count; } }
        public GalleryItemGroup this[int index] { get { return list[index]; } }
        public IEnumerator<GalleryItemGroup> GetEnumerator() { return list.GetEnumerator(); }
        IEnumerator IEnumerable.GetEnumerator() { return list.GetEnumerator(); }
    }

    /// <summary>The gallery of a GalleryDropDown: groups of items shown as menu entries.</summary>
    public partial class DropDownGallery
    {
        private readonly GalleryItemGroupCollection groups = new GalleryItemGroupCollection();
        public GalleryItemGroupCollection Groups { get { return groups; } }
        /// <summary>
        /// DrawImageBackground, AllowHoverImages, ShowScrollBar, CheckDrawMode, ColumnCount and
        /// RowCount are only stored in this stub. Fill ignores them and lists every item as one
        /// menu column. DevExpress lays gallery items out as a grid using these settings.
        /// </summary>
        public bool DrawImageBackground { get; set; }
        public bool AllowHoverImages { get; set; }
        public ShowScrollBar ShowScrollBar { get; set; }
        public CheckDrawMode CheckDrawMode { get; set; }
        public int ColumnCount { get; set; }
        public int RowCount { get; set; }
        public bool ShowItemText { get; set; } = true;
        public bool ShowGroupCaption { get; set; }
        public object Tag { get; set; }
    }

    public delegate void GalleryItemClickEventHandler(object sender, GalleryItemClickEventArgs e);

    public partial class GalleryItemClickEventArgs : EventArgs
    {
        public GalleryItemClickEventArgs(DropDownGallery gallery, GalleryItem item) { Gallery = gallery; Item = item; }
        public DropDownGallery Gallery { get; private set; }
        public GalleryItem Item { get; private set; }
    }

    /// <summary>Drop-down of gallery items (a menu); choosing one raises GalleryItemClick.</summary>
    public partial class GalleryDropDown : Component, IDropDownSource
    {
        private readonly DropDownGallery gallery = new DropDownGallery();
        public event GalleryItemClickEventHandler GalleryItemClick;
        public DropDownGallery Gallery { get { return gallery; } }
        public RibbonControl Ribbon { get; set; }

        public ToolStripDropDown CreateDropDown()
        {
            // This stub shows the gallery as a context menu rather than a DevExpress gallery
            // popup. The menu is filled once here and again on each Opening, so groups and items
            // added after creation still appear.
            var menu = new ContextMenuStrip();
            menu.Opening += (s, e) => Fill(menu);
            Fill(menu);
            return menu;
        }

        private void Fill(ContextMenuStrip menu)
        {
            var old = menu.Items.Cast<ToolStripItem>().ToList();
            menu.Items.Clear();
            foreach (var o in old) o.Dispose();
            foreach (var g in gallery.Groups)
            {
                // Group captions appear only when ShowGroupCaption is set and the caption is not
                // empty. They are drawn as bold labels, whereas DevExpress draws gallery group
                // headers.
                if (gallery.ShowGroupCaption && !string.IsNullOrEmpty(g.Caption))
                    menu.Items.Add(new ToolStripLabel(g.Caption) { Font = new Font(menu.Font, FontStyle.Bold) });
                foreach (var item in g.Items)
                {
                    // With ShowItemText off, this stub's menu entry keeps the image but gets empty
                    // text. Hover images and check marks from DevExpress galleries have no
                    // counterpart here.
                    var mi = new ToolStripMenuItem(gallery.ShowItemText ? item.Caption : "", item.Image);
                    mi.Click += (s, e) => GalleryItemClick?.Invoke(this, new GalleryItemClickEventArgs(gallery, item));
                    menu.Items.Add(mi);
                }
            }
        }
    }
}
