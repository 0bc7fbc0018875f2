// Stand-in for DevExpress.XtraEditors repository items and enums: the combo box repository item that
// BarEditItem shows as a WinForms ComboBox, with only the members the SyraLia code calls.
using System;
using System.Collections;
using System.Collections.Generic;

namespace DevExpress.XtraEditors.Controls
{
    public enum TextEditStyles { Standard = 0, DisableTextEditor = 1, HideTextEditor = 2 }

    public enum BorderStyles { Default = 0, Simple, Flat, HotFlat, UltraFlat, Style3D, Office2003, NoBorder }
}

namespace DevExpress.XtraEditors.Repository
{
    using DevExpress.XtraEditors.Controls;

    /// <summary>Editor settings shared by the bar edit items that show them; every change is passed on.</summary>
    public partial class RepositoryItem
    {
        private bool readOnly;
        /// <summary>Raised when a setting changes, so the editors showing this item refresh.</summary>
        public event EventHandler PropertiesChanged;
        public bool AutoHeight { get; set; } = true;
        public bool ReadOnly { get { return readOnly; } set { readOnly = value; OnPropertiesChanged(); } }
        protected internal void OnPropertiesChanged() { PropertiesChanged?.Invoke(this, EventArgs.Empty); }
    }

    public partial class RepositoryItemButtonEdit : RepositoryItem
    {
        private TextEditStyles textEditStyle = TextEditStyles.Standard;
        public TextEditStyles TextEditStyle { get { return textEditStyle; } set { textEditStyle = value; OnPropertiesChanged(); } }
    }

    public partial class ComboBoxItemCollection : IEnumerable
    {
        private readonly List<object> list = new List<object>();
        private readonly RepositoryItem owner;
        internal ComboBoxItemCollection(RepositoryItem owner) { this.owner = owner; }
        public int Add(object item) { list.Add(item); owner.OnPropertiesChanged(); return list.Count - 1; }
        public void AddRange(object[] items) { list.AddRange(items); owner.OnPropertiesChanged(); }
        public void Clear() { list.Clear(); owner.OnPropertiesChanged(); }
        public void Remove(object item) { list.Remove(item); owner.OnPropertiesChanged(); }
        public int Count { get { return list.Count; } }
        public object this[int index] { get { return list[index]; } }
        public IEnumerator GetEnumerator() { return list.GetEnumerator(); }
        internal object[] ToArray() { return list.ToArray(); }
    }

    public partial class RepositoryItemComboBox : RepositoryItemButtonEdit
    {
        private bool sorted;
        public RepositoryItemComboBox() { Items = new ComboBoxItemCollection(this); }
        public ComboBoxItemCollection Items { get; private set; }
        public bool Sorted { get { return sorted; } set { sorted = value; OnPropertiesChanged(); } }
    }
}
