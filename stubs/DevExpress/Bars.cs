// Stand-in for DevExpress.XtraBars (bar items, links, popup menus, controller): each bar item shows as
// WinForms ToolStrip items wherever it is linked (ribbon groups, status bar, popup menus) and raises its
// events from them. Only the members the SyraLia code calls.
using System;
using System.Collections;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Linq;
using System.Windows.Forms;
using DevExpress.Utils;
using DevExpress.LookAndFeel;
using DevExpress.XtraEditors.Repository;
using DevExpress.XtraEditors.Controls;

namespace DevExpress.XtraBars
{
    /// <summary>Numbers kept: the host assigns its own enum to it by number.</summary>
    public enum BarItemVisibility { Always = 0, Never = 1, OnlyInCustomizing = 2, OnlyInRuntime = 3 }

    /// <summary>Numbers kept: the host assigns its own enum to it by number.</summary>
    public enum BarItemLinkAlignment { Default = 0, Left = 1, Right = 2 }

    public enum BarButtonStyle { Default = 0, Check = 1, DropDown = 2, CheckDropDown = 3 }

    public enum BarDockStyle { None = 0, Left, Top, Right, Bottom, Standalone }

    public delegate void ItemClickEventHandler(object sender, ItemClickEventArgs e);

    public partial class ItemClickEventArgs : EventArgs
    {
        public ItemClickEventArgs(BarItem item, BarItemLink link) { Item = item; Link = link; }
        public BarItem Item { get; private set; }
        public BarItemLink Link { get; private set; }
    }

    public partial class BarShortcut
    {
        public BarShortcut(Keys key) { Key = key; }
        public Keys Key { get; private set; }
        public override string ToString() { return new KeysConverter().ConvertToString(Key); }
    }

    public partial class BarItemLink
    {
        internal BarItemLink(BarItem item, bool beginGroup) { Item = item; BeginGroup = beginGroup; }
        public BarItem Item { get; private set; }
        public bool BeginGroup { get; set; }
    }

    /// <summary>Links of one container (ribbon group, status bar, popup, sub item); the container rebuilds
    /// its WinForms items when they change.</summary>
    public partial class BarItemLinkCollection : IEnumerable<BarItemLink>
    {
        private readonly List<BarItemLink> list = new List<BarItemLink>();
        internal event EventHandler Changed;
        public BarItemLink Add(BarItem item) { return Add(item, false); }
        public BarItemLink Add(BarItem item, bool beginGroup)
        {
            var link = new BarItemLink(item, beginGroup);
            list.Add(link);
            if (item != null) item.linkedIn.Add(this);
            Changed?.Invoke(this, EventArgs.Empty);
            return link;
        }
        public void Remove(BarItemLink link)
        {
            list.Remove(link);
            if (link.Item != null) link.Item.linkedIn.Remove(this);
            Changed?.Invoke(this, EventArgs.Empty);
        }
        public void Clear()
        {
            foreach (var l in list) if (l.Item != null) l.Item.linkedIn.Remove(this);
            list.Clear();
            Changed?.Invoke(this, EventArgs.Empty);
        }
        public int Count { get { return list.Count; } }
        public BarItemLink this[int index] { get { return list[index]; } }
        public IEnumerator<BarItemLink> GetEnumerator() { return list.GetEnumerator(); }
        IEnumerator IEnumerable.GetEnumerator() { return list.GetEnumerator(); }

        /// <summary>The WinForms items for these links, separators for BeginGroup.</summary>
        internal List<ToolStripItem> CreateViews(bool inMenu)
        {
            var views = new List<ToolStripItem>();
            foreach (var l in list)
            {
                if (l.Item == null) continue;
                if (l.BeginGroup && views.Count > 0) views.Add(new ToolStripSeparator());
                views.AddRange(l.Item.CreateViews(l, inMenu));
            }
            return views;
        }

        /// <summary>Replaces the items of a WinForms strip with new views of these links.</summary>
        internal void Fill(ToolStripItemCollection target, bool inMenu)
        {
            var old = target.Cast<ToolStripItem>().ToList();
            target.Clear();
            foreach (var v in old) v.Dispose();
            target.AddRange(CreateViews(inMenu).ToArray());
        }
    }

    /// <summary>Base of all bar items. Every place the item is linked gets its own WinForms item (view);
    /// property changes update all views and a click on any view raises ItemClick.</summary>
    public abstract partial class BarItem : Component
    {
        private string caption = "";
        private bool enabled = true;
        private BarItemVisibility visibility = BarItemVisibility.Always;
        private Image glyph, largeGlyph;
        private SuperToolTip superTip;
        private BarItemLinkAlignment alignment;
        private int width;
        internal readonly List<BarItemLinkCollection> linkedIn = new List<BarItemLinkCollection>();
        internal readonly List<ToolStripItem> views = new List<ToolStripItem>();
        internal object ribbon;

        public event ItemClickEventHandler ItemClick;

        public string Caption { get { return caption; } set { caption = value ?? ""; Refresh(); } }
        public int Id { get; set; }
        public string Name { get; set; }
        public object Tag { get; set; }
        public bool Enabled { get { return enabled; } set { enabled = value; Refresh(); } }
        public BarItemVisibility Visibility { get { return visibility; } set { visibility = value; Refresh(); } }
        public SuperToolTip SuperTip { get { return superTip; } set { superTip = value; Refresh(); } }
        public BarShortcut ItemShortcut { get; set; }
        public BarItemLinkAlignment Alignment { get { return alignment; } set { alignment = value; Refresh(); } }
        public Image Glyph { get { return glyph; } set { glyph = value; Refresh(); } }
        public Image LargeGlyph { get { return largeGlyph; } set { largeGlyph = value; Refresh(); } }
        public int Width { get { return width; } set { width = value; Refresh(); } }

        /// <summary>Shown at run time: not hidden and not only for customizing.</summary>
        internal bool IsShown { get { return visibility == BarItemVisibility.Always || visibility == BarItemVisibility.OnlyInRuntime; } }

        /// <summary>Updates every view from the item's properties.</summary>
        public virtual void Refresh()
        {
            foreach (var v in views.ToArray()) SyncView(v);
        }

        /// <summary>Clicks the item as a user would (used by the form's shortcut keys).</summary>
        public void PerformClick() { OnViewClick(null); }

        internal virtual void OnViewClick(BarItemLink link) { RaiseItemClick(link); }

        protected void RaiseItemClick(BarItemLink link) { ItemClick?.Invoke(this, new ItemClickEventArgs(this, link)); }

        internal virtual IEnumerable<ToolStripItem> CreateViews(BarItemLink link, bool inMenu)
        {
            ToolStripItem v = CreateView(inMenu);
            Register(v, link);
            v.Click += (s, e) => OnViewClick(link);
            return new[] { v };
        }

        protected virtual ToolStripItem CreateView(bool inMenu)
        {
            if (inMenu) return new ToolStripMenuItem();
            return new ToolStripButton();
        }

        protected void Register(ToolStripItem v, BarItemLink link)
        {
            v.Tag = link;
            views.Add(v);
            v.Disposed += (s, e) => views.Remove(v);
            SyncView(v);
        }

        /// <summary>Shows or hides a view. Mono lays the strip out again only for an item it has placed before,
        /// so an item made available again is laid out through its owner.</summary>
        protected void SyncAvailable(ToolStripItem v)
        {
            if (v.Available == IsShown) return;
            v.Available = IsShown;
            if (v.Owner != null) v.Owner.PerformLayout();
        }

        protected virtual void SyncView(ToolStripItem v)
        {
            bool inMenu = v.Owner is ToolStripDropDown || v is ToolStripMenuItem;
            v.Text = caption;
            v.Enabled = enabled;
            SyncAvailable(v);
            v.ToolTipText = superTip != null ? superTip.ToText() : null;
            v.Alignment = alignment == BarItemLinkAlignment.Right ? ToolStripItemAlignment.Right : ToolStripItemAlignment.Left;
            if (!inMenu && largeGlyph != null)
            {
                v.Image = largeGlyph;
                v.ImageScaling = ToolStripItemImageScaling.None;
                v.TextImageRelation = TextImageRelation.ImageAboveText;
            }
            else
            {
                v.Image = glyph ?? largeGlyph;
                v.TextImageRelation = TextImageRelation.ImageBeforeText;
            }
            v.DisplayStyle = v.Image != null ? ToolStripItemDisplayStyle.ImageAndText : ToolStripItemDisplayStyle.Text;
            if (width > 0 && !(v is ToolStripControlHost)) { v.AutoSize = false; v.Width = width; }
            var mi = v as ToolStripMenuItem;
            if (mi != null && ItemShortcut != null) mi.ShortcutKeyDisplayString = ItemShortcut.ToString();
        }
    }

    public partial class BarButtonItem : BarItem
    {
        private object dropDownControl;
        private BarButtonStyle buttonStyle;
        public bool ActAsDropDown { get; set; }
        public BarButtonStyle ButtonStyle { get { return buttonStyle; } set { buttonStyle = value; } }
        public bool DropDownEnabled { get; set; } = true;
        public int SmallWithTextWidth { get; set; }

        /// <summary>PopupMenu or GalleryDropDown shown by the arrow (or the whole button with ActAsDropDown).</summary>
        public object DropDownControl
        {
            get { return dropDownControl; }
            set { dropDownControl = value; foreach (var v in views.OfType<ToolStripDropDownItem>().ToArray()) v.DropDown = CreateDropDown(); }
        }

        private bool HasDropDown { get { return buttonStyle == BarButtonStyle.DropDown && dropDownControl is IDropDownSource && DropDownEnabled; } }

        private ToolStripDropDown CreateDropDown()
        {
            var src = dropDownControl as IDropDownSource;
            return src != null ? src.CreateDropDown() : new ToolStripDropDownMenu();
        }

        internal override IEnumerable<ToolStripItem> CreateViews(BarItemLink link, bool inMenu)
        {
            if (!HasDropDown) return base.CreateViews(link, inMenu);
            ToolStripDropDownItem v;
            if (inMenu) v = new ToolStripMenuItem();
            else if (ActAsDropDown) v = new ToolStripDropDownButton();
            else
            {
                var sb = new ToolStripSplitButton();
                sb.ButtonClick += (s, e) => OnViewClick(link);
                v = sb;
            }
            v.DropDown = CreateDropDown();
            Register(v, link);
            return new ToolStripItem[] { v };
        }
    }

    public partial class BarCheckItem : BarItem
    {
        private bool isChecked;
        public event ItemClickEventHandler CheckedChanged;
        public bool AllowAllUp { get; set; }
        public int GroupIndex { get; set; }
        public BorderStyles Border { get; set; }

        /// <summary>Setting it raises CheckedChanged when the state changes; checking an item of a check
        /// group (GroupIndex other than 0) unchecks the others of that group.</summary>
        public bool Checked
        {
            get { return isChecked; }
            set
            {
                if (isChecked == value) return;
                isChecked = value;
                if (value && GroupIndex != 0)
                    foreach (var peer in Peers()) if (peer != this && peer.GroupIndex == GroupIndex) peer.Checked = false;
                Refresh();
                CheckedChanged?.Invoke(this, new ItemClickEventArgs(this, null));
            }
        }

        /// <summary>Check items linked beside this one, and those registered with the same ribbon.</summary>
        private IEnumerable<BarCheckItem> Peers()
        {
            var all = new List<BarCheckItem>();
            foreach (var col in linkedIn) all.AddRange(col.Select(l => l.Item).OfType<BarCheckItem>());
            var items = ribbon as IEnumerable;
            if (items != null) all.AddRange(items.OfType<BarCheckItem>());
            return all.Distinct().ToList();
        }

        /// <summary>A click toggles the state first (a checked item of a group stays checked unless
        /// AllowAllUp), then raises ItemClick.</summary>
        internal override void OnViewClick(BarItemLink link)
        {
            if (!(isChecked && GroupIndex != 0 && !AllowAllUp)) Checked = !isChecked;
            RaiseItemClick(link);
        }

        protected override void SyncView(ToolStripItem v)
        {
            base.SyncView(v);
            var b = v as ToolStripButton; if (b != null) b.Checked = isChecked;
            var m = v as ToolStripMenuItem; if (m != null) m.Checked = isChecked;
        }
    }

    public partial class BarStaticItem : BarItem
    {
        protected override ToolStripItem CreateView(bool inMenu) { return new ToolStripLabel(); }
    }

    /// <summary>Editor in a bar: shows its RepositoryItemComboBox as a ComboBox (with the caption before it).</summary>
    public partial class BarEditItem : BarItem
    {
        private RepositoryItem edit;
        private object editValue;
        private bool syncing;
        public event EventHandler EditValueChanged;

        public RepositoryItem Edit
        {
            get { return edit; }
            set
            {
                if (edit != null) edit.PropertiesChanged -= EditPropertiesChanged;
                edit = value;
                if (edit != null) edit.PropertiesChanged += EditPropertiesChanged;
                Refresh();
            }
        }

        private void EditPropertiesChanged(object sender, EventArgs e) { Refresh(); }

        /// <summary>Setting a different value updates the editors and raises EditValueChanged.</summary>
        public object EditValue
        {
            get { return editValue; }
            set
            {
                if (Equals(editValue, value)) return;
                editValue = value;
                Refresh();
                EditValueChanged?.Invoke(this, EventArgs.Empty);
            }
        }

        internal override IEnumerable<ToolStripItem> CreateViews(BarItemLink link, bool inMenu)
        {
            var result = new List<ToolStripItem>();
            if (!string.IsNullOrEmpty(Caption))
            {
                var lbl = new ToolStripLabel();
                Register(lbl, link);
                result.Add(lbl);
            }
            var cb = new ToolStripComboBox();
            cb.ComboBox.SelectionChangeCommitted += (s, e) => { if (!syncing) EditValue = cb.SelectedItem; };
            cb.ComboBox.TextUpdate += (s, e) => { if (!syncing) EditValue = cb.Text; };
            Register(cb, link);
            result.Add(cb);
            return result;
        }

        protected override void SyncView(ToolStripItem v)
        {
            var cb = v as ToolStripComboBox;
            if (cb == null) { base.SyncView(v); return; }
            syncing = true;
            try
            {
                cb.Enabled = Enabled && !(edit != null && edit.ReadOnly);
                SyncAvailable(cb);
                cb.ToolTipText = SuperTip != null ? SuperTip.ToText() : null;
                cb.Alignment = Alignment == BarItemLinkAlignment.Right ? ToolStripItemAlignment.Right : ToolStripItemAlignment.Left;
                cb.AutoSize = false;
                cb.Size = new Size(Width > 0 ? Width : 120, cb.ComboBox.PreferredHeight);
                var combo = edit as RepositoryItemComboBox;
                var be = edit as RepositoryItemButtonEdit;
                cb.DropDownStyle = be != null && be.TextEditStyle == TextEditStyles.Standard ? ComboBoxStyle.DropDown : ComboBoxStyle.DropDownList;
                cb.Items.Clear();
                cb.Sorted = false;
                if (combo != null)
                {
                    var items = combo.Items.ToArray();
                    if (combo.Sorted) items = items.OrderBy(o => Convert.ToString(o), StringComparer.CurrentCulture).ToArray();
                    cb.Items.AddRange(items);
                }
                // The value is shown by its text: an equal item, else an item with the same text, else the text
                // (a DropDownList shows only its items, so there the value is listed after them).
                int idx = -1;
                if (editValue != null)
                {
                    idx = cb.Items.IndexOf(editValue);
                    if (idx < 0) for (int i = 0; i < cb.Items.Count; i++) if (Convert.ToString(cb.Items[i]) == Convert.ToString(editValue)) { idx = i; break; }
                    if (idx < 0 && cb.DropDownStyle == ComboBoxStyle.DropDownList) idx = cb.Items.Add(editValue);
                }
                cb.SelectedIndex = idx;
                if (idx < 0 && cb.DropDownStyle == ComboBoxStyle.DropDown) cb.Text = Convert.ToString(editValue);
            }
            finally { syncing = false; }
        }
    }

    /// <summary>Item that opens a menu of its own links.</summary>
    public partial class BarSubItem : BarItem
    {
        private readonly BarItemLinkCollection itemLinks = new BarItemLinkCollection();
        private readonly LinksInfo linksPersistInfo;
        public BarSubItem() { linksPersistInfo = new LinksInfo(itemLinks); }
        public BarItemLinkCollection ItemLinks { get { return itemLinks; } }
        public LinksInfo LinksPersistInfo { get { return linksPersistInfo; } }

        internal override IEnumerable<ToolStripItem> CreateViews(BarItemLink link, bool inMenu)
        {
            ToolStripDropDownItem v = inMenu ? (ToolStripDropDownItem)new ToolStripMenuItem() : new ToolStripDropDownButton();
            var dd = new ToolStripDropDownMenu();
            dd.Opening += (s, e) => itemLinks.Fill(dd.Items, true);
            itemLinks.Fill(dd.Items, true);
            v.DropDown = dd;
            Register(v, link);
            return new ToolStripItem[] { v };
        }
    }

    /// <summary>Buttons shown side by side: its links are shown inline where the group is linked.</summary>
    public partial class BarButtonGroup : BarItem
    {
        private readonly BarItemLinkCollection itemLinks = new BarItemLinkCollection();
        public BarItemLinkCollection ItemLinks { get { return itemLinks; } }

        internal override IEnumerable<ToolStripItem> CreateViews(BarItemLink link, bool inMenu)
        {
            return itemLinks.CreateViews(inMenu);
        }
    }

    public partial class LinkPersistInfo
    {
        public LinkPersistInfo(BarItem item) : this(item, false) { }
        public LinkPersistInfo(BarItem item, bool beginGroup) { Item = item; BeginGroup = beginGroup; }
        public BarItem Item { get; private set; }
        public bool BeginGroup { get; set; }
    }

    /// <summary>Designer list of links: adding to it links the items.</summary>
    public partial class LinksInfo
    {
        private readonly BarItemLinkCollection links;
        internal LinksInfo(BarItemLinkCollection links) { this.links = links; }
        public void Add(LinkPersistInfo info) { links.Add(info.Item, info.BeginGroup); }
        public void AddRange(LinkPersistInfo[] infos) { foreach (var i in infos) Add(i); }
    }

    /// <summary>Source of a WinForms drop-down: PopupMenu and GalleryDropDown.</summary>
    public interface IDropDownSource
    {
        ToolStripDropDown CreateDropDown();
    }

    /// <summary>Context menu of bar item links, shown by ShowPopup or as a button's drop-down.</summary>
    public partial class PopupMenu : Component, ISupportInitialize, IDropDownSource
    {
        private readonly BarItemLinkCollection itemLinks = new BarItemLinkCollection();
        private readonly LinksInfo linksPersistInfo;
        private DevExpress.XtraBars.Ribbon.RibbonControl ribbon;
        public PopupMenu() { linksPersistInfo = new LinksInfo(itemLinks); itemLinks.Changed += (s, e) => RegisterItems(); }
        public PopupMenu(IContainer container) : this() { if (container != null) container.Add(this); }
        public BarItemLinkCollection ItemLinks { get { return itemLinks; } }
        public LinksInfo LinksPersistInfo { get { return linksPersistInfo; } }
        public string Name { get; set; }

        /// <summary>The ribbon the menu's items belong to: items linked in the menu are registered in its Items
        /// (so their shortcuts work in the ribbon's form).</summary>
        public DevExpress.XtraBars.Ribbon.RibbonControl Ribbon { get { return ribbon; } set { ribbon = value; RegisterItems(); } }

        private void RegisterItems()
        {
            if (ribbon != null) foreach (var l in itemLinks) if (l.Item != null) ribbon.Items.Add(l.Item);
        }

        /// <summary>A menu whose items are rebuilt from the links each time it opens.</summary>
        public ToolStripDropDown CreateDropDown()
        {
            var menu = new ContextMenuStrip();
            itemLinks.Fill(menu.Items, true);
            menu.Opening += (s, e) => itemLinks.Fill(menu.Items, true);
            return menu;
        }

        /// <summary>Shows the menu at a screen point.</summary>
        public void ShowPopup(Point point)
        {
            var menu = (ContextMenuStrip)CreateDropDown();
            menu.Closed += (s, e) => menu.BeginInvoke(new Action(menu.Dispose));
            menu.Show(point);
        }

        public void BeginInit() { }
        public void EndInit() { }
    }

    /// <summary>Designer-only bar description; the ribbon window shows no classic bars.</summary>
    public partial class Bar : Component
    {
        public string BarName { get; set; }
        public int DockCol { get; set; }
        public int DockRow { get; set; }
        public BarDockStyle DockStyle { get; set; }
        public string Text { get; set; }
    }

    public partial class BarAndDockingControllerPropertiesBar
    {
        public bool AllowLinkLighting { get; set; } = true;
    }

    /// <summary>Look-and-feel and bar settings shared by the bars and dock panels that use it.</summary>
    public partial class BarAndDockingController : Component, ISupportInitialize
    {
        private readonly UserLookAndFeel lookAndFeel = new UserLookAndFeel();
        private readonly BarAndDockingControllerPropertiesBar propertiesBar = new BarAndDockingControllerPropertiesBar();
        public BarAndDockingController() { }
        public BarAndDockingController(IContainer container) : this() { if (container != null) container.Add(this); }
        public UserLookAndFeel LookAndFeel { get { return lookAndFeel; } }
        public BarAndDockingControllerPropertiesBar PropertiesBar { get { return propertiesBar; } }
        public void BeginInit() { }
        public void EndInit() { }
    }
}
