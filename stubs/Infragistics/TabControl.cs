// Stand-in for the Infragistics WinForms controls: UltraTabControl on the WinForms TabControl.
using System;
using System.Collections;
using System.Collections.Generic;
using System.ComponentModel;
using System.Linq;
using System.Windows.Forms;

namespace Infragistics.Win.UltraWinTabControl
{
    public enum UltraTabControlStyle { Default, Flat, PropertyPage, Excel, VisualStudio, Wizard, OneNote, Office2007Ribbon }

    public class SelectedTabChangedEventArgs : EventArgs
    {
        public SelectedTabChangedEventArgs(UltraTab tab) { Tab = tab; }
        public UltraTab Tab { get; }
    }
    public delegate void SelectedTabChangedEventHandler(object sender, SelectedTabChangedEventArgs e);

    /// <summary>One tab; its page is a TabPage of the control while the tab is visible.</summary>
    public class UltraTab
    {
        string text = "";
        bool visible = true;
        UltraTabPageControl page;
        internal UltraTabControl Control;
        public string Key { get; set; }
        public object Tag { get; set; }
        public Appearance Appearance { get; set; } = new Appearance();
        public string ForceApplyResources { get; set; }
        public string Text { get => text; set { text = value ?? ""; if (page != null) page.Text = text; } }
        public UltraTabPageControl TabPage
        {
            get => page;
            set { page = value; if (page != null) { page.Tab = this; page.Text = text; } Control?.SyncPages(); }
        }
        public int Index => Control == null ? -1 : Control.Tabs.IndexOf(this);
        public bool Visible { get => visible; set { visible = value; Control?.SyncPages(); } }
        public bool Selected
        {
            get => Control != null && Control.SelectedTab == this;
            set { if (value && Control != null) Control.SelectedTab = this; }
        }
    }

    public class UltraTabsCollection : IEnumerable
    {
        readonly UltraTabControl owner;
        readonly List<UltraTab> list = new List<UltraTab>();
        internal UltraTabsCollection(UltraTabControl owner) { this.owner = owner; }
        public int Count => list.Count;
        public UltraTab this[int index] => list[index];
        public int IndexOf(UltraTab tab) => list.IndexOf(tab);
        public void AddRange(UltraTab[] tabs)
        {
            foreach (var t in tabs) { t.Control = owner; list.Add(t); }
            owner.SyncPages();
        }
        public IEnumerator GetEnumerator() => list.GetEnumerator();
    }

    public class SharedControlsCollection : List<Control> { }

    public class UltraTabPageControl : TabPage
    {
        public UltraTab Tab { get; internal set; }
    }

    /// <summary>Holds the controls shown on every tab; they move to the selected page.</summary>
    public class UltraTabSharedControlsPage : Panel { }

    public class UltraTabControl : TabControl, ISupportInitialize
    {
        bool syncing;
        UltraTab lastSelected;
        public UltraTabControl() { Tabs = new UltraTabsCollection(this); }
        public UltraTabsCollection Tabs { get; }
        public SharedControlsCollection SharedControls { get; } = new SharedControlsCollection();
        public UltraTabSharedControlsPage SharedControlsPage { get; set; }
        public Appearance ActiveTabAppearance { get; set; } = new Appearance();
        public Appearance ClientAreaAppearance { get; set; } = new Appearance();
        public int MinTabWidth { get; set; }
        /// <summary>
        /// Style, MinTabWidth and the appearances are only stored, and the tabs keep the plain
        /// WinForms look, unlike Infragistics, which draws the chosen style.
        /// </summary>
        public UltraTabControlStyle Style { get; set; }
        Infragistics.Win.UltraWinTabs.TabOrientation orientation;
        public Infragistics.Win.UltraWinTabs.TabOrientation TabOrientation
        {
            get => orientation;
            set
            {
                orientation = value;
                var n = value.ToString();
                Alignment = n.StartsWith("Left") ? TabAlignment.Left : n.StartsWith("Right") ? TabAlignment.Right : n.StartsWith("Bottom") ? TabAlignment.Bottom : TabAlignment.Top;
            }
        }
        public event SelectedTabChangedEventHandler SelectedTabChanged;

        public new UltraTab SelectedTab
        {
            get { var p = base.SelectedTab as UltraTabPageControl; return p?.Tab; }
            set { if (value?.TabPage != null && TabPages.Contains(value.TabPage)) base.SelectedTab = value.TabPage; }
        }

        public void BeginInit() { }
        public void EndInit() { SyncPages(); MoveSharedControls(); }

        protected override Control.ControlCollection CreateControlsInstance() => new PageCollection(this);

        class PageCollection : TabControl.ControlCollection
        {
            readonly UltraTabControl owner;
            public PageCollection(UltraTabControl owner) : base(owner) { this.owner = owner; }
            public override void Add(Control value)
            {
                // The pages come and go with their tabs; the shared page is not a tab.
                if (owner.syncing || !(value is UltraTabPageControl || value is UltraTabSharedControlsPage)) base.Add(value);
            }
        }

        internal void SyncPages()
        {
            var want = Tabs.Cast<UltraTab>().Where(t => t.Visible && t.TabPage != null).Select(t => (TabPage)t.TabPage).ToList();
            if (want.SequenceEqual(TabPages.Cast<TabPage>())) return;
            var sel = base.SelectedTab;
            syncing = true;
            try
            {
                TabPages.Clear();
                foreach (var p in want) TabPages.Add(p);
                if (sel != null && want.Contains(sel)) base.SelectedTab = sel;
            }
            finally { syncing = false; }
            OnSelectedIndexChanged(EventArgs.Empty);
        }

        void MoveSharedControls()
        {
            var page = base.SelectedTab;
            if (page == null) return;
            foreach (var c in SharedControls) if (c.Parent != page) { c.Parent = page; c.BringToFront(); }
        }

        protected override void OnSelectedIndexChanged(EventArgs e)
        {
            if (syncing) return;
            MoveSharedControls();
            var now = SelectedTab;
            if (now == lastSelected) return;
            lastSelected = now;
            base.OnSelectedIndexChanged(e);
            SelectedTabChanged?.Invoke(this, new SelectedTabChangedEventArgs(now));
        }
    }
}
