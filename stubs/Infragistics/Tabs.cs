// Stand-in for the commercial Infragistics WinForms controls, written from the project's calls:
// Infragistics.Win.UltraWinTabControl and Infragistics.Win.UltraWinTabs, on a WinForms TabControl.
using System;
using System.ComponentModel;
using System.Windows.Forms;
using Infragistics.Win.Misc;

namespace Infragistics.Win.UltraWinTabs
{
    public enum TabLayoutStyle { Default, SingleRowAutoSize, SingleRowFixed }
}

namespace Infragistics.Win.UltraWinTabControl
{
    public enum ViewStyle { Default, Standard, Office2007 }

    public class SelectedTabChangingEventArgs : CancelEventArgs { }
    public class SelectedTabChangedEventArgs : EventArgs { }
    public delegate void SelectedTabChangingEventHandler(object sender, SelectedTabChangingEventArgs e);
    public delegate void SelectedTabChangedEventHandler(object sender, SelectedTabChangedEventArgs e);

    // The page a tab shows.
    public class UltraTabPageControl : TabPage { }

    // Controls shown on every tab; empty in the project, so it is only held.
    public class UltraTabSharedControlsPage : Panel { }

    public class UltraTab
    {
        private string text;
        private bool visible = true;
        private UltraTabPageControl tabPage;
        private Appearance appearance;

        internal UltraTabControl Owner { get; set; }

        public string Key { get; set; }

        // Without a caption (no resources) the tab shows its key.
        public string Text
        {
            get { return string.IsNullOrEmpty(text) ? Key ?? string.Empty : text; }
            set
            {
                text = value;
                if (tabPage != null) tabPage.Text = Text;
            }
        }

        public bool Visible
        {
            get { return visible; }
            set
            {
                visible = value;
                if (Owner != null) Owner.SyncPages();
            }
        }

        public int Index { get { return Owner == null ? -1 : Owner.Tabs.IndexOf(this); } }

        public UltraTabPageControl TabPage
        {
            get { return tabPage; }
            set
            {
                tabPage = value;
                if (tabPage != null) tabPage.Text = Text;
                if (Owner != null) Owner.SyncPages();
            }
        }

        public Appearance Appearance { get { return appearance ?? (appearance = new Appearance()); } set { appearance = value; } }
        public DefaultableBoolean AllowClosing { get; set; }
        public DefaultableBoolean AllowMoving { get; set; }
        public string ForceApplyResources { get; set; }
    }

    // Tab control whose Tabs are found by key or index; hidden tabs take their page off the control.
    // SelectedTabChanging/-Changed fire for user changes; SelectedTabChanged also fires once when the
    // control is first created on screen, never between BeginInit and EndInit.
    public class UltraTabControl : TabControl, ISupportInitialize
    {
        private readonly KeyedItems<UltraTab> tabs;
        private UltraTab selectedTab;
        private bool initializing;
        private bool syncing;
        private bool shown;

        public UltraTabControl()
        {
            tabs = new KeyedItems<UltraTab>(t => t.Key);
            tabs.Changed += (s, e) => SyncPages();
        }

        public event SelectedTabChangingEventHandler SelectedTabChanging;
        public event SelectedTabChangedEventHandler SelectedTabChanged;

        public KeyedItems<UltraTab> Tabs { get { return tabs; } }
        public new UltraTab SelectedTab { get { return selectedTab; } }
        public UltraTab ActiveTab { get { return selectedTab; } }
        public UltraTabSharedControlsPage SharedControlsPage { get; set; }
        public bool AllowTabClosing { get; set; }
        public UltraWinTabs.TabLayoutStyle TabLayoutStyle { get; set; }
        public ViewStyle ViewStyle { get; set; }

        // Shows the pages of the visible tabs in tab order and keeps the selection where it can.
        // Only pages that change place are taken off or put in: Mono paints a tab control that
        // is emptied while on screen with tab rectangles it no longer has.
        internal void SyncPages()
        {
            UltraTab keep = selectedTab;
            syncing = true;
            try
            {
                int index = 0;
                foreach (UltraTab tab in tabs)
                {
                    tab.Owner = this;
                    if (!tab.Visible)
                    {
                        if (tab.TabPage != null && TabPages.Contains(tab.TabPage)) TabPages.Remove(tab.TabPage);
                        continue;
                    }
                    if (tab.TabPage == null) tab.TabPage = new UltraTabPageControl();
                    if (index < TabPages.Count && TabPages[index] == tab.TabPage) { index++; continue; }
                    if (TabPages.Contains(tab.TabPage)) TabPages.Remove(tab.TabPage);
                    TabPages.Insert(index++, tab.TabPage);
                }
                while (TabPages.Count > index) TabPages.RemoveAt(index);
                if (keep == null || !keep.Visible || keep.Owner != this) keep = FirstVisible();
                selectedTab = keep;
                if (keep != null) base.SelectedTab = keep.TabPage;
            }
            finally
            {
                syncing = false;
            }
        }

        private UltraTab FirstVisible()
        {
            foreach (UltraTab tab in tabs) if (tab.Visible) return tab;
            return null;
        }

        private UltraTab TabOf(TabPage page)
        {
            foreach (UltraTab tab in tabs) if (tab.TabPage == page) return tab;
            return null;
        }

        protected override void OnDeselecting(TabControlCancelEventArgs e)
        {
            base.OnDeselecting(e);
            if (syncing || initializing || e.Cancel || SelectedTabChanging == null) return;
            SelectedTabChangingEventArgs args = new SelectedTabChangingEventArgs();
            SelectedTabChanging(this, args);
            e.Cancel = args.Cancel;
        }

        protected override void OnSelectedIndexChanged(EventArgs e)
        {
            base.OnSelectedIndexChanged(e);
            if (syncing) return;
            UltraTab now = TabOf(base.SelectedTab);
            if (now == null || now == selectedTab) return;
            selectedTab = now;
            if (!initializing && shown) RaiseChanged();
        }

        protected override void OnHandleCreated(EventArgs e)
        {
            base.OnHandleCreated(e);
            if (shown || initializing) return;
            shown = true;
            if (selectedTab != null) RaiseChanged();
        }

        private void RaiseChanged()
        {
            if (SelectedTabChanged != null) SelectedTabChanged(this, new SelectedTabChangedEventArgs());
        }

        protected override Control.ControlCollection CreateControlsInstance()
        {
            return new PageCollection(this);
        }

        void ISupportInitialize.BeginInit()
        {
            initializing = true;
        }

        void ISupportInitialize.EndInit()
        {
            initializing = false;
            SyncPages();
        }

        // The designer adds every page to Controls; the control itself decides which pages show.
        private sealed class PageCollection : TabControl.ControlCollection
        {
            private readonly UltraTabControl owner;

            public PageCollection(UltraTabControl owner) : base(owner)
            {
                this.owner = owner;
            }

            public override void Add(Control value)
            {
                if (!owner.syncing && (value is UltraTabPageControl || value is UltraTabSharedControlsPage)) return;
                base.Add(value);
            }
        }
    }
}
