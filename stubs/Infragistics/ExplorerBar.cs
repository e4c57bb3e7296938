// Stand-in for the commercial Infragistics WinForms controls, written from the project's calls:
// Infragistics.Win.UltraWinExplorerBar, shown as a ListView.
using System;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using Infragistics.Win.Misc;

namespace Infragistics.Win.UltraWinExplorerBar
{
    public enum GroupStyle { Default, Office2010Ribbon }
    public enum ItemStyle { Default, Office2010 }
    public enum UltraExplorerBarStyle { Default, Office2010 }

    public class StyleSettings<T>
    {
        public T Style { get; set; }
    }

    public class AppearanceHolder
    {
        public Appearance Appearance { get; set; } = new Appearance();
    }

    public class ItemSettings
    {
        public AppearanceHolder AppearancesLarge { get; } = new AppearanceHolder();
        public AppearanceHolder AppearancesSmall { get; } = new AppearanceHolder();
    }

    public class UltraExplorerBarItem
    {
        public string Key { get; set; }
        public string Text { get; set; }
        public ItemSettings Settings { get; } = new ItemSettings();
    }

    public class UltraExplorerBarGroup
    {
        private string text;

        public UltraExplorerBarGroup()
        {
            Items = new KeyedItems<UltraExplorerBarItem>(i => i.Key);
            Items.Changed += (s, e) => Changed();
        }

        internal event Action Changed = delegate { };

        public string Key { get; set; }
        public string Text { get { return string.IsNullOrEmpty(text) ? Key : text; } set { text = value; Changed(); } }
        public KeyedItems<UltraExplorerBarItem> Items { get; }
    }

    public class ItemEventArgs : EventArgs
    {
        public ItemEventArgs(UltraExplorerBarItem item)
        {
            Item = item;
        }

        public UltraExplorerBarItem Item { get; }
    }

    public delegate void ItemClickEventHandler(object sender, ItemEventArgs e);

    // Groups with their items as a ListView; a click on an item raises ItemClick.
    public class UltraExplorerBar : ListView, ISupportInitialize
    {
        private readonly KeyedItems<UltraExplorerBarGroup> groups = new KeyedItems<UltraExplorerBarGroup>(g => g.Key);

        /// <summary>
        /// Groups here are plain header rows of one ListView that cannot be collapsed or expanded,
        /// and Style, GroupSettings, ItemSettings and UseOsThemes are stored but never read, unlike
        /// Infragistics, where groups expand and collapse and these settings change the drawing.
        /// </summary>
        public UltraExplorerBar()
        {
            View = View.Details;
            HeaderStyle = ColumnHeaderStyle.None;
            FullRowSelect = true;
            MultiSelect = false;
            Columns.Add(string.Empty, 300);
            SmallImageList = new ImageList { ColorDepth = ColorDepth.Depth32Bit, ImageSize = new Size(16, 16) };
            groups.Changed += (s, e) =>
            {
                foreach (UltraExplorerBarGroup g in groups) { g.Changed -= Rebuild; g.Changed += Rebuild; }
                Rebuild();
            };
        }

        public event ItemClickEventHandler ItemClick;

        public new KeyedItems<UltraExplorerBarGroup> Groups { get { return groups; } }
        public StyleSettings<GroupStyle> GroupSettings { get; } = new StyleSettings<GroupStyle>();
        public StyleSettings<ItemStyle> ItemSettings { get; } = new StyleSettings<ItemStyle>();
        public UltraExplorerBarStyle Style { get; set; }
        public DefaultableBoolean UseOsThemes { get; set; }

        // Each group is a bold header line followed by its items.
        private void Rebuild()
        {
            BeginUpdate();
            base.Items.Clear();
            SmallImageList.Images.Clear();
            foreach (UltraExplorerBarGroup g in groups)
            {
                base.Items.Add(new ListViewItem(g.Text) { Font = new Font(Font, FontStyle.Bold) });
                foreach (UltraExplorerBarItem item in g.Items)
                {
                    ListViewItem lvi = new ListViewItem(item.Text ?? item.Key) { Tag = item };
                    // Only the small image is shown, and AppearancesLarge is never read here.
                    Image image = item.Settings.AppearancesSmall.Appearance.Image as Image;
                    if (image != null)
                    {
                        SmallImageList.Images.Add(image);
                        lvi.ImageIndex = SmallImageList.Images.Count - 1;
                    }
                    base.Items.Add(lvi);
                }
            }
            if (Columns.Count > 0) Columns[0].Width = Math.Max(100, ClientSize.Width - 4);
            EndUpdate();
        }

        protected override void OnMouseClick(MouseEventArgs e)
        {
            base.OnMouseClick(e);
            ListViewItem lvi = GetItemAt(e.X, e.Y);
            // Only a mouse click on an item row raises ItemClick, and a click on a group header
            // row does nothing, because header rows carry no Tag.
            if (lvi != null && lvi.Tag != null && ItemClick != null) ItemClick(this, new ItemEventArgs((UltraExplorerBarItem)lvi.Tag));
        }

        protected override void OnResize(EventArgs e)
        {
            base.OnResize(e);
            if (Columns.Count > 0) Columns[0].Width = Math.Max(100, ClientSize.Width - 4);
        }

        void ISupportInitialize.BeginInit() { }
        void ISupportInitialize.EndInit() { }
    }
}
