// Stand-in for the Infragistics WinForms controls: UltraListView on the WinForms ListView.
using System;
using System.Collections;
using System.ComponentModel;
using System.Drawing;
using System.Linq;
using System.Windows.Forms;

namespace Infragistics.Win.UltraWinListView
{
    public enum UltraListViewStyle { Details, Tiles, List, Icons, Thumbnails }
    public enum SelectionType { Default, None, Single, Extended }
    public enum AutoFitColumns { None, ResizeAllColumns = 2 }
    public enum ColumnAutoSizeMode { None, Header, VisibleItems, AllItems = 8 }

    public class ItemActivatedEventArgs : EventArgs
    {
        public ItemActivatedEventArgs(UltraListViewItem item) { Item = item; }
        public UltraListViewItem Item { get; }
    }
    public delegate void ItemActivatedEventHandler(object sender, ItemActivatedEventArgs e);

    public class UltraListViewItem : ListViewItem
    {
        object value;
        public UltraListViewItem() { }
        public UltraListViewItem(string key) { Name = key ?? ""; }
        public UltraListViewItem(string key, object value) : this(key) { Value = value; }
        public string Key { get => Name; set => Name = value; }
        public object Value { get => value; set { this.value = value; Text = value?.ToString() ?? ""; } }
        public Appearance Appearance { get; set; } = new Appearance();
        public void Activate()
        {
            if (ListView is UltraListView lv) { Focused = true; lv.OnItemActivated(this); }
        }
    }

    /// <summary>
    /// These settings are only stored and nothing in this stub reads them. Selection stays single
    /// because the constructor turns MultiSelect off. In Infragistics, SelectionType, HotTracking,
    /// HideSelection and SelectedAppearance change how items select and draw.
    /// </summary>
    public class ItemSettings
    {
        public bool HideSelection { get; set; }
        public bool HotTracking { get; set; }
        public Appearance SelectedAppearance { get; set; } = new Appearance();
        public SelectionType SelectionType { get; set; }
    }
    /// <summary>
    /// This stub only stores these settings: it never auto-fits or auto-sizes columns and shows no
    /// sort indicators, unlike Infragistics.
    /// </summary>
    public class ViewSettingsDetails
    {
        public AutoFitColumns AutoFitColumns { get; set; }
        public ColumnAutoSizeMode ColumnAutoSizeMode { get; set; }
        public bool ColumnsShowSortIndicators { get; set; }
    }
    public class ViewSettingsIcons
    {
        public Size ImageSize { get; set; }
        public Size ItemSize { get; set; }
        public Size Spacing { get; set; }
    }

    public class UltraListViewItemsCollection : IEnumerable
    {
        readonly UltraListView owner;
        internal UltraListViewItemsCollection(UltraListView owner) { this.owner = owner; }
        ListView.ListViewItemCollection Base => owner.BaseItems;
        public int Count => Base.Count;
        public UltraListViewItem this[int index] => (UltraListViewItem)Base[index];
        public UltraListViewItem this[string key] => (UltraListViewItem)Base[key];
        public UltraListViewItem Add(UltraListViewItem item) { owner.AddImage(item); Base.Add(item); return item; }
        public UltraListViewItem Add(string key, object value) => Add(new UltraListViewItem(key, value));
        public void Clear() { Base.Clear(); owner.ClearActive(); }
        public IEnumerator GetEnumerator() => Base.GetEnumerator();
    }

    public class UltraListViewSelectedItemsCollection : IEnumerable
    {
        readonly UltraListView owner;
        internal UltraListViewSelectedItemsCollection(UltraListView owner) { this.owner = owner; }
        public int Count => owner.BaseSelectedItems.Count;
        public UltraListViewItem this[int index] => (UltraListViewItem)owner.BaseSelectedItems[index];
        public void Add(UltraListViewItem item) { if (item != null) item.Selected = true; }
        public void Clear() { foreach (ListViewItem i in owner.BaseSelectedItems.Cast<ListViewItem>().ToList()) i.Selected = false; }
        public IEnumerator GetEnumerator() => owner.BaseSelectedItems.GetEnumerator();
    }

    /// <summary>The list; item images go into its image lists as items are added.</summary>
    public class UltraListView : ListView, ISupportInitialize
    {
        UltraListViewStyle view;
        public UltraListView()
        {
            Items = new UltraListViewItemsCollection(this);
            SelectedItems = new UltraListViewSelectedItemsCollection(this);
            LargeImageList = new ImageList { ColorDepth = ColorDepth.Depth32Bit, ImageSize = new Size(64, 64) };
            SmallImageList = new ImageList { ColorDepth = ColorDepth.Depth32Bit, ImageSize = new Size(16, 16) };
            MultiSelect = false;
            HideSelection = false;
            View = UltraListViewStyle.Details;
        }
        public new UltraListViewItemsCollection Items { get; }
        internal ListView.ListViewItemCollection BaseItems => base.Items;
        public new UltraListViewSelectedItemsCollection SelectedItems { get; }
        internal ListView.SelectedListViewItemCollection BaseSelectedItems => base.SelectedItems;
        public ItemSettings ItemSettings { get; } = new ItemSettings();
        public ViewSettingsDetails ViewSettingsDetails { get; } = new ViewSettingsDetails();
        public ViewSettingsIcons ViewSettingsIcons { get; } = new ViewSettingsIcons();
        public ViewSettingsIcons ViewSettingsThumbnails { get; } = new ViewSettingsIcons();
        public Appearance Appearance { get; set; } = new Appearance();
        public bool IsUpdating { get; private set; }
        public event ItemActivatedEventHandler ItemActivated;

        public new UltraListViewStyle View
        {
            get => view;
            set
            {
                view = value;
                switch (value)
                {
                    case UltraListViewStyle.Details: base.View = System.Windows.Forms.View.Details; if (Columns.Count == 0) Columns.Add("", -2); break;
                    case UltraListViewStyle.List: base.View = System.Windows.Forms.View.List; break;
                    case UltraListViewStyle.Tiles: base.View = System.Windows.Forms.View.Tile; break;
                    // Icons and Thumbnails both become the WinForms LargeIcon view here, where
                    // Infragistics draws them as separate views. The only difference is the image
                    // size that AddImage picks for Thumbnails.
                    default: base.View = System.Windows.Forms.View.LargeIcon; break;
                }
            }
        }

        public new void BeginUpdate() { IsUpdating = true; base.BeginUpdate(); }
        public new void EndUpdate() { base.EndUpdate(); IsUpdating = false; }
        public void BeginInit() { }
        public void EndInit() { }

        internal void AddImage(UltraListViewItem item)
        {
            // Only an image set before the item goes through Items.Add is shown, so later changes
            // to the item's Appearance do not appear, unlike Infragistics.
            if (!(item.Appearance.Image is Image img)) return;
            var key = "img" + LargeImageList.Images.Count;
            var size = view == UltraListViewStyle.Thumbnails && !ViewSettingsThumbnails.ImageSize.IsEmpty ? ViewSettingsThumbnails.ImageSize : LargeImageList.ImageSize;
            if (size != LargeImageList.ImageSize && LargeImageList.Images.Count == 0) LargeImageList.ImageSize = size;
            LargeImageList.Images.Add(key, img);
            SmallImageList.Images.Add(key, img);
            item.ImageKey = key;
        }

        UltraListViewItem active;
        internal void ClearActive() => active = null;
        internal void OnItemActivated(UltraListViewItem item)
        {
            if (item == null || item == active) return;
            active = item;
            ItemActivated?.Invoke(this, new ItemActivatedEventArgs(item));
        }
        protected override void OnSelectedIndexChanged(EventArgs e)
        {
            base.OnSelectedIndexChanged(e);
            if (base.SelectedItems.Count > 0) OnItemActivated(base.SelectedItems[0] as UltraListViewItem);
        }
    }
}
