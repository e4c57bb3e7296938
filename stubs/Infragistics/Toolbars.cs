// Stand-in for the commercial Infragistics WinForms controls, written from the project's calls:
// Infragistics.Win.UltraWinToolbars. The toolbars manager keeps its tools by key and in AddRange order and
// shows the ribbon plainly in the top dock area: a "file" drop-down button, one tab page per ribbon tab
// and a ToolStrip per tab with its groups; popup menus and context menus are ContextMenuStrips, and a
// popup control container tool drops down the form's control of its ControlName.
using System;
using System.Collections;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using System.Xml;

namespace Infragistics.Win.UltraWinToolbars
{
    public enum DockedPosition { Top, Bottom, Left, Right }
    public enum DropDownArrowStyle { Default, None, Standard, Segmented }
    public enum FileMenuStyle { Default, ApplicationMenu, ApplicationMenu2010 }
    public enum RibbonToolSize { Default, Normal, Large }
    public enum ToolDisplayStyle { Default, ImageAndText, ImageOnlyOnToolbars, TextOnlyAlways, TextOnlyInMenus }
    public enum ToolbarStyle { Default, Office2007, Office2010, OutlookRibbonApp }

    public class AppearanceHolder
    {
        public Appearance Appearance { get; set; } = new Appearance();
    }

    // Settings shared by every instance of a tool (the root tool with the same key holds them).
    public class SharedProps
    {
        private string caption;
        private bool visible = true;
        private bool enabled = true;

        internal event EventHandler Changed;

        public string Caption { get { return caption; } set { caption = value; OnChanged(); } }
        public bool Visible { get { return visible; } set { visible = value; OnChanged(); } }
        public bool Enabled { get { return enabled; } set { enabled = value; OnChanged(); } }
        public string CustomizerCaption { get; set; }
        public AppearanceHolder AppearancesLarge { get; } = new AppearanceHolder();
        public AppearanceHolder AppearancesSmall { get; } = new AppearanceHolder();
        /// <summary>
        /// DisplayStyle is only held in this stub. Every ribbon item here shows its caption with
        /// the image above it, while the real toolbars manager shows text, image or both as this
        /// style names.
        /// </summary>
        public ToolDisplayStyle DisplayStyle { get; set; }
        /// <summary>
        /// The shortcut is only held in this stub, and no key press reaches a tool. The real
        /// toolbars manager clicks the tool when its shortcut is pressed.
        /// </summary>
        public Shortcut Shortcut { get; set; }
        public bool Spring { get; set; }
        public string ToolTipTitle { get; set; }

        private void OnChanged()
        {
            if (Changed != null) Changed(this, EventArgs.Empty);
        }
    }

    // Settings of one placement of a tool.
    public class InstanceProps
    {
        public bool IsFirstInGroup { get; set; }
        /// <summary>
        /// Both ribbon sizes are ignored in this stub: every item sits in the same strip with 32 by
        /// 32 images above its text. The real ribbon lays tools out large or normal as these ask.
        /// </summary>
        public RibbonToolSize MinimumSizeOnRibbon { get; set; }
        public RibbonToolSize PreferredSizeOnRibbon { get; set; }
        public DefaultableBoolean Visible { get; set; }
    }

    public abstract class ToolBase
    {
        protected ToolBase(string key)
        {
            Key = key;
        }

        public string Key { get; }
        public SharedProps SharedProps { get; } = new SharedProps();
        public SharedProps SharedPropsInternal { get { return SharedProps; } }
        public InstanceProps InstanceProps { get; } = new InstanceProps();
    }

    public class ButtonTool : ToolBase
    {
        public ButtonTool(string key) : base(key) { }
    }

    /// <summary>
    /// A click on this tool only raises ToolClick in this stub: it keeps no checked state, and its
    /// option set has no effect. The real state button toggles a Checked state and, within an
    /// option set, lets only one of the set's buttons stay checked.
    /// </summary>
    public class StateButtonTool : ToolBase
    {
        public StateButtonTool(string key, string optionSetKey) : base(key) { OptionSetKey = optionSetKey; }
        public string OptionSetKey { get; set; }
    }

    public class PopupMenuTool : ToolBase
    {
        public PopupMenuTool(string key) : base(key) { }

        public ToolsCollection Tools { get; } = new ToolsCollection(null);

        public string CustomizerCaptionResolved
        {
            get { return SharedProps.CustomizerCaption ?? SharedProps.Caption ?? Key; }
        }
    }

    public class TextBoxTool : ToolBase
    {
        private string text = "";

        internal event EventHandler TextChanged;

        public TextBoxTool(string key) : base(key) { }

        public string Text
        {
            get { return text; }
            set
            {
                if (text == (value ?? "")) return;
                text = value ?? "";
                if (TextChanged != null) TextChanged(this, EventArgs.Empty);
            }
        }
    }

    public class ComboBoxTool : ToolBase
    {
        private ValueList valueList = new ValueList();

        internal event EventHandler ValueListChanged;

        public ComboBoxTool(string key) : base(key) { }

        // Display text of the chosen or typed entry.
        public string Text { get; set; } = "";
        public bool AutoComplete { get; set; }
        public DropDownStyle DropDownStyle { get; set; }

        public ValueList ValueList
        {
            get { return valueList; }
            set
            {
                valueList = value ?? new ValueList();
                if (ValueListChanged != null) ValueListChanged(this, EventArgs.Empty);
            }
        }
    }

    public class PopupControlContainerTool : ToolBase
    {
        public PopupControlContainerTool(string key) : base(key) { }

        public string ControlName { get; set; }
        /// <summary>
        /// AllowTearaway is only held in this stub, so the drop-down cannot be torn off. The real
        /// container tool lets the user drag its popup off as a floating window when this is set.
        /// </summary>
        public bool AllowTearaway { get; set; }
        public DropDownArrowStyle DropDownArrowStyle { get; set; }
        public Appearance PopupAppearance { get; set; }
    }

    // Tools by key and by index, in AddRange order.
    public class ToolsCollection : IEnumerable
    {
        private readonly List<ToolBase> list = new List<ToolBase>();
        private readonly UltraToolbarsManager manager;

        internal ToolsCollection(UltraToolbarsManager manager) { this.manager = manager; }

        public int Count { get { return list.Count; } }
        public ToolBase this[int index] { get { return list[index]; } }

        public ToolBase this[string key]
        {
            get
            {
                ToolBase tool = Find(key);
                if (tool == null) throw new KeyNotFoundException("Key not found: " + key);
                return tool;
            }
        }

        public bool Exists(string key) { return Find(key) != null; }

        public void AddRange(ToolBase[] tools)
        {
            foreach (ToolBase tool in tools)
            {
                if (manager != null && Exists(tool.Key)) throw new ArgumentException("Key already exists: " + tool.Key);
                list.Add(tool);
                if (manager != null) manager.Register(tool);
            }
        }

        public IEnumerator GetEnumerator() { return list.ToArray().GetEnumerator(); }

        internal ToolBase Find(string key)
        {
            foreach (ToolBase tool in list)
                if (tool.Key == key) return tool;
            return null;
        }
    }

    public class RibbonGroupSettings
    {
        public Appearance Appearance { get; set; } = new Appearance();
    }

    public class RibbonGroup
    {
        private bool visible = true;

        internal event EventHandler Changed;

        public RibbonGroup(string key)
        {
            Key = key;
            Settings.Appearance.Changed += (s, e) => OnChanged();
        }

        public string Key { get; }
        public string Caption { get; set; }
        public RibbonGroupSettings Settings { get; } = new RibbonGroupSettings();
        public ToolsCollection Tools { get; } = new ToolsCollection(null);
        public bool Visible { get { return visible; } set { visible = value; OnChanged(); } }

        private void OnChanged()
        {
            if (Changed != null) Changed(this, EventArgs.Empty);
        }
    }

    public class RibbonGroupCollection : IEnumerable
    {
        private readonly List<RibbonGroup> list = new List<RibbonGroup>();

        public int Count { get { return list.Count; } }
        public object[] All { get { return list.ToArray(); } }
        public RibbonGroup this[int index] { get { return list[index]; } }

        public RibbonGroup this[string key]
        {
            get
            {
                foreach (RibbonGroup g in list)
                    if (g.Key == key) return g;
                throw new KeyNotFoundException("Key not found: " + key);
            }
        }

        public void AddRange(RibbonGroup[] groups) { list.AddRange(groups); }
        public IEnumerator GetEnumerator() { return list.ToArray().GetEnumerator(); }
    }

    public class RibbonTab
    {
        public RibbonTab(string key) { Key = key; }

        public string Key { get; }
        public string Caption { get; set; }
        public RibbonGroupCollection Groups { get; } = new RibbonGroupCollection();
    }

    public class RibbonTabCollection : IEnumerable
    {
        private readonly List<RibbonTab> list = new List<RibbonTab>();

        public int Count { get { return list.Count; } }
        public object[] All { get { return list.ToArray(); } }
        public RibbonTab this[int index] { get { return list[index]; } }

        public RibbonTab this[string key]
        {
            get
            {
                foreach (RibbonTab t in list)
                    if (t.Key == key) return t;
                throw new KeyNotFoundException("Key not found: " + key);
            }
        }

        public void AddRange(RibbonTab[] tabs) { list.AddRange(tabs); }
        public IEnumerator GetEnumerator() { return list.ToArray().GetEnumerator(); }
    }

    public class ToolArea
    {
        public ToolsCollection NonInheritedTools { get; } = new ToolsCollection(null);
    }

    public class ApplicationMenu
    {
        public ToolArea FooterToolbar { get; } = new ToolArea();
        public ToolArea ToolAreaLeft { get; } = new ToolArea();
        public ToolArea ToolAreaRight { get; } = new ToolArea();
    }

    public class NavigationMenuSettings
    {
        public DefaultableBoolean ShowIconArea { get; set; }
    }

    public class NavigationMenu : ToolArea
    {
        public NavigationMenuSettings Settings { get; } = new NavigationMenuSettings();
    }

    public class ApplicationMenu2010
    {
        public NavigationMenu NavigationMenu { get; } = new NavigationMenu();
        public bool ShowDefaultContextMenu { get; set; }
    }

    public class Ribbon
    {
        public RibbonTabCollection Tabs { get; } = new RibbonTabCollection();
        public RibbonTabCollection NonInheritedRibbonTabs { get { return Tabs; } }
        public ApplicationMenu ApplicationMenu { get; } = new ApplicationMenu();
        public ApplicationMenu2010 ApplicationMenu2010 { get; } = new ApplicationMenu2010();
        public string Caption { get; set; }
        public string CaptionInactive { get; set; }
        public string FileMenuButtonCaption { get; set; }
        /// <summary>
        /// FileMenuStyle is ignored in this stub: the file button always drops down a plain menu of
        /// the application menu's tools. The real ribbon shows an Office 2007 or Office 2010 style
        /// application menu as this style chooses.
        /// </summary>
        public FileMenuStyle FileMenuStyle { get; set; }
        public bool Visible { get; set; }
    }

    public class ToolbarSettings
    {
        public ToolDisplayStyle ToolDisplayStyle { get; set; }
    }

    public class UltraToolbar
    {
        public UltraToolbar(string key) { Key = key; }

        public string Key { get; }
        public string Text { get; set; }
        public ToolsCollection NonInheritedTools { get; } = new ToolsCollection(null);
        public ToolbarSettings Settings { get; } = new ToolbarSettings();
        public int DockedColumn { get; set; }
        public int DockedRow { get; set; }
        public Point FloatingLocation { get; set; }
        public Size FloatingSize { get; set; }
        public bool IsMainMenuBar { get; set; }
    }

    public class ToolbarsCollection : IEnumerable
    {
        private readonly List<UltraToolbar> list = new List<UltraToolbar>();

        public int Count { get { return list.Count; } }
        public void AddRange(UltraToolbar[] toolbars) { list.AddRange(toolbars); }
        public IEnumerator GetEnumerator() { return list.ToArray().GetEnumerator(); }
    }

    public class ToolClickEventArgs : EventArgs
    {
        public ToolClickEventArgs(ToolBase tool) { Tool = tool; }
        public ToolBase Tool { get; }
    }

    // Docks at the side DockedPosition names; the top area shows the manager's ribbon.
    public class UltraToolbarsDockArea : Control
    {
        private DockedPosition dockedPosition;
        private UltraToolbarsManager toolbarsManager;

        public int InitialResizeAreaExtent { get; set; }

        public DockedPosition DockedPosition
        {
            get { return dockedPosition; }
            set
            {
                dockedPosition = value;
                Dock = value == DockedPosition.Top ? DockStyle.Top : value == DockedPosition.Bottom ? DockStyle.Bottom
                     : value == DockedPosition.Left ? DockStyle.Left : DockStyle.Right;
                Size = Size.Empty;
            }
        }

        public UltraToolbarsManager ToolbarsManager
        {
            get { return toolbarsManager; }
            set
            {
                toolbarsManager = value;
                if (value != null && dockedPosition == DockedPosition.Top) value.TopArea = this;
            }
        }
    }

    public class UltraToolbarsManager : Component, ISupportInitialize
    {
        private readonly List<Action> updates = new List<Action>();
        private readonly Dictionary<string, ToolStripDropDown> containers = new Dictionary<string, ToolStripDropDown>();
        private TabControl tabs;

        public UltraToolbarsManager()
        {
            Tools = new ToolsCollection(this);
        }

        public UltraToolbarsManager(IContainer container) : this()
        {
            if (container != null) container.Add(this);
        }

        public event EventHandler<ToolClickEventArgs> ToolClick;

        public ToolsCollection Tools { get; }
        /// <summary>
        /// Toolbars are only held in this stub. EndInit builds the ribbon alone, so no docked or
        /// floating toolbar appears, while the real manager shows each toolbar at its docked row
        /// and column or its floating location.
        /// </summary>
        public ToolbarsCollection Toolbars { get; } = new ToolbarsCollection();
        public Ribbon Ribbon { get; } = new Ribbon();
        public bool Visible { get; set; } = true;
        public int DesignerFlags { get; set; }
        public Control DockWithinContainer { get; set; }
        public Type DockWithinContainerBaseType { get; set; }
        public bool Office2007UICompatibility { get; set; }
        public string SettingsKey { get; set; }
        public int ShowFullMenusDelay { get; set; }
        /// <summary>
        /// Style is only held in this stub, which draws plain WinForms strips. The real manager
        /// draws its toolbars and ribbon in the look this style names.
        /// </summary>
        public ToolbarStyle Style { get; set; }

        internal UltraToolbarsDockArea TopArea { get; set; }

        public void BeginInit() { }

        public void EndInit()
        {
            BuildRibbon();
        }

        // A right click on the control opens the root popup menu tool with this key.
        public void SetContextMenuUltra(Control control, string popupKey)
        {
            ContextMenuStrip menu = new ContextMenuStrip();
            menu.Opening += (s, e) =>
            {
                PopupMenuTool popup = Tools.Find(popupKey) as PopupMenuTool;
                menu.Items.Clear();
                if (popup != null) FillMenu(menu.Items, popup.Tools);
                e.Cancel = menu.Items.Count == 0;
            };
            control.ContextMenuStrip = menu;
        }

        // Writes key, kind, visibility and enabled state of the root tools and the selected ribbon tab.
        public void SaveAsXml(string fileName, bool saveUserCustomizations)
        {
            // saveUserCustomizations is ignored in this stub, and the document holds nothing
            // beyond these tool attributes and the selected tab. The real manager saves the whole
            // layout of its toolbars, tools and ribbon.
            XmlDocument doc = new XmlDocument();
            XmlElement root = doc.CreateElement("UltraToolbarsManager");
            doc.AppendChild(root);
            if (tabs != null && tabs.SelectedTab != null) root.SetAttribute("SelectedTab", (string)tabs.SelectedTab.Tag);
            foreach (ToolBase tool in Tools)
            {
                XmlElement x = doc.CreateElement("Tool");
                x.SetAttribute("Key", tool.Key);
                x.SetAttribute("Type", tool.GetType().Name);
                if (tool.SharedProps.Caption != null) x.SetAttribute("Caption", tool.SharedProps.Caption);
                x.SetAttribute("Visible", tool.SharedProps.Visible ? "true" : "false");
                x.SetAttribute("Enabled", tool.SharedProps.Enabled ? "true" : "false");
                root.AppendChild(x);
            }
            doc.Save(fileName);
        }

        // Restores the saved states onto the tools with the same keys; order of the tools stays.
        public void LoadFromXml(string fileName)
        {
            XmlDocument doc = new XmlDocument();
            doc.XmlResolver = null;
            doc.Load(fileName);
            XmlElement root = doc.DocumentElement;
            if (root == null || root.Name != "UltraToolbarsManager") throw new FormatException("Not a toolbar layout file: " + fileName);
            foreach (XmlElement x in root.GetElementsByTagName("Tool"))
            {
                string key = x.GetAttribute("Key");
                ToolBase tool = Tools.Find(key);
                if (tool == null)
                {
                    tool = NewTool(x.GetAttribute("Type"), key);
                    if (x.HasAttribute("Caption")) tool.SharedProps.Caption = x.GetAttribute("Caption");
                    Tools.AddRange(new ToolBase[] { tool });
                }
                tool.SharedProps.Visible = x.GetAttribute("Visible") != "false";
                tool.SharedProps.Enabled = x.GetAttribute("Enabled") != "false";
            }
            string selected = root.GetAttribute("SelectedTab");
            if (tabs != null)
                foreach (TabPage page in tabs.TabPages)
                    if ((string)page.Tag == selected) tabs.SelectedTab = page;
        }

        internal void Register(ToolBase tool)
        {
            tool.SharedProps.Changed += (s, e) => RefreshStates();
        }

        private static ToolBase NewTool(string type, string key)
        {
            switch (type)
            {
                case "PopupMenuTool": return new PopupMenuTool(key);
                case "TextBoxTool": return new TextBoxTool(key);
                case "ComboBoxTool": return new ComboBoxTool(key);
                case "StateButtonTool": return new StateButtonTool(key, null);
                case "PopupControlContainerTool": return new PopupControlContainerTool(key);
                default: return new ButtonTool(key);
            }
        }

        private ToolBase RootOf(ToolBase tool)
        {
            return Tools.Find(tool.Key) ?? tool;
        }

        private static string CaptionOf(ToolBase root)
        {
            return string.IsNullOrEmpty(root.SharedProps.Caption) ? root.Key : root.SharedProps.Caption;
        }

        private bool Shown(ToolBase instance)
        {
            return RootOf(instance).SharedProps.Visible && instance.InstanceProps.Visible != DefaultableBoolean.False;
        }

        private void OnToolClick(ToolBase tool)
        {
            if (ToolClick != null) ToolClick(this, new ToolClickEventArgs(tool));
        }

        // A container tool drops down the control that its ControlName names on the docked form
        // (one drop-down per tool, kept here); any other tool reports its click.
        private void Activate(ToolBase instance)
        {
            PopupControlContainerTool container = RootOf(instance) as PopupControlContainerTool;
            if (container == null)
            {
                OnToolClick(instance);
                return;
            }
            ToolStripDropDown dropDown;
            if (!containers.TryGetValue(container.Key, out dropDown))
            {
                Control[] found = DockWithinContainer == null ? new Control[0] : DockWithinContainer.Controls.Find(container.ControlName, true);
                if (found.Length == 0) return;
                found[0].Visible = true;
                dropDown = new ToolStripDropDown();
                ToolStripControlHost host = new ToolStripControlHost(found[0]);
                host.AutoSize = false;
                dropDown.Items.Add(host);
                // Mono scales the control to its font when the drop-down first shows; the host takes that size.
                dropDown.Opened += (s, e) => host.Size = host.Control.Size;
                containers[container.Key] = dropDown;
            }
            // Shown once the menu that was clicked has closed, which closes every open drop-down.
            DockWithinContainer.BeginInvoke((Action)(() => dropDown.Show(Cursor.Position)));
        }

        private void Ui(Action action)
        {
            Control area = TopArea;
            if (area != null && area.IsHandleCreated && area.InvokeRequired) area.BeginInvoke(action); else action();
        }

        private void RefreshStates()
        {
            Ui(() => { foreach (Action update in updates) update(); });
        }

        // Menu items for tools; popup menus get their children from the root tool when opened.
        private void FillMenu(ToolStripItemCollection items, ToolsCollection tools)
        {
            foreach (ToolBase instance in tools)
            {
                if (!Shown(instance)) continue;
                ToolBase root = RootOf(instance);
                if (instance.InstanceProps.IsFirstInGroup && items.Count > 0) items.Add(new ToolStripSeparator());
                ToolStripMenuItem item = new ToolStripMenuItem(CaptionOf(root));
                item.Enabled = root.SharedProps.Enabled;
                item.Image = root.SharedProps.AppearancesSmall.Appearance.Image as Image;
                PopupMenuTool popup = root as PopupMenuTool;
                if (popup != null)
                {
                    item.DropDownItems.Add(new ToolStripMenuItem());
                    item.DropDownOpening += (s, e) =>
                    {
                        item.DropDownItems.Clear();
                        FillMenu(item.DropDownItems, popup.Tools);
                    };
                }
                else
                {
                    ToolBase clicked = instance;
                    item.Click += (s, e) => Activate(clicked);
                }
                items.Add(item);
            }
        }

        // Builds the ribbon into the top dock area.
        private void BuildRibbon()
        {
            UltraToolbarsDockArea area = TopArea;
            if (area == null || !Ribbon.Visible) return;
            area.Controls.Clear();
            updates.Clear();

            tabs = new TabControl();
            tabs.Dock = DockStyle.Fill;
            foreach (RibbonTab tab in Ribbon.Tabs)
            {
                TabPage page = new TabPage(string.IsNullOrEmpty(tab.Caption) ? tab.Key : tab.Caption);
                page.Tag = tab.Key;
                ToolStrip strip = new ToolStrip();
                // A strip too wide for the window scrolls in its page: Mono draws the items of an
                // overflowing strip over other groups.
                strip.Dock = DockStyle.Fill;
                strip.CanOverflow = false;
                page.AutoScroll = true;
                strip.Layout += (s, e) => page.AutoScrollMinSize = new Size(strip.PreferredSize.Width, 0);
                strip.GripStyle = ToolStripGripStyle.Hidden;
                strip.ImageScalingSize = new Size(32, 32);
                foreach (RibbonGroup group in tab.Groups) AddGroup(strip, group);
                page.Controls.Add(strip);
                tabs.TabPages.Add(page);
            }

            ToolStrip menuBar = new ToolStrip();
            menuBar.Dock = DockStyle.Top;
            menuBar.GripStyle = ToolStripGripStyle.Hidden;
            ToolStripDropDownButton file = new ToolStripDropDownButton(string.IsNullOrEmpty(Ribbon.FileMenuButtonCaption) ? "File" : Ribbon.FileMenuButtonCaption);
            file.DropDownItems.Add(new ToolStripMenuItem());
            file.DropDownOpening += (s, e) =>
            {
                file.DropDownItems.Clear();
                FillMenu(file.DropDownItems, ApplicationMenuTools());
            };
            menuBar.Items.Add(file);

            area.Controls.Add(tabs);
            area.Controls.Add(menuBar);
            area.Height = 130;
            RefreshStates();
        }

        // Sets an item's caption only when the caption itself changed, so a translated text stays.
        private static void SetText(ToolStripItem item, string caption)
        {
            if (item.Tag as string == caption) return;
            item.Tag = caption;
            item.Text = caption;
        }

        // The application menu: navigation menu, then the left and right areas and the footer, each key once.
        private ToolsCollection ApplicationMenuTools()
        {
            ToolsCollection all = new ToolsCollection(null);
            List<string> keys = new List<string>();
            ToolArea[] areas = { Ribbon.ApplicationMenu2010.NavigationMenu, Ribbon.ApplicationMenu.ToolAreaLeft,
                                 Ribbon.ApplicationMenu.ToolAreaRight, Ribbon.ApplicationMenu.FooterToolbar };
            foreach (ToolArea toolArea in areas)
                foreach (ToolBase tool in toolArea.NonInheritedTools)
                    if (!keys.Contains(tool.Key))
                    {
                        keys.Add(tool.Key);
                        all.AddRange(new ToolBase[] { tool });
                    }
            return all;
        }

        private void AddGroup(ToolStrip strip, RibbonGroup group)
        {
            List<ToolStripItem> groupItems = new List<ToolStripItem>();
            ToolStripLabel label = new ToolStripLabel();
            label.Font = new Font(strip.Font, FontStyle.Bold);
            groupItems.Add(label);
            updates.Add(() =>
            {
                SetText(label, string.IsNullOrEmpty(group.Caption) ? group.Key : group.Caption);
                Color back = group.Settings.Appearance.BackColor;
                label.BackColor = back.A == 0 ? Color.Empty : back;
            });
            foreach (ToolBase instance in group.Tools)
                foreach (ToolStripItem item in CreateItems(instance, group))
                    groupItems.Add(item);
            groupItems.Add(new ToolStripSeparator());
            foreach (ToolStripItem item in groupItems) strip.Items.Add(item);
            updates.Add(() =>
            {
                label.Available = group.Visible;
                groupItems[groupItems.Count - 1].Available = group.Visible;
            });
            group.Changed += (s, e) => RefreshStates();
        }

        // The ribbon items of one tool instance; their state follows the root tool and the group.
        private List<ToolStripItem> CreateItems(ToolBase instance, RibbonGroup group)
        {
            ToolBase root = RootOf(instance);
            List<ToolStripItem> items = new List<ToolStripItem>();
            Image image = (root.SharedProps.AppearancesLarge.Appearance.Image ?? root.SharedProps.AppearancesSmall.Appearance.Image) as Image;

            TextBoxTool textBox = root as TextBoxTool;
            ComboBoxTool comboBox = root as ComboBoxTool;
            PopupMenuTool popup = root as PopupMenuTool;
            if (textBox != null)
            {
                ToolStripLabel caption = new ToolStripLabel();
                ToolStripTextBox box = new ToolStripTextBox();
                // Mono sizes an empty text box to almost nothing; it gets the width of a ribbon edit tool.
                box.TextBox.MinimumSize = new Size(120, 0);
                box.Text = textBox.Text;
                box.TextChanged += (s, e) => textBox.Text = box.Text;
                textBox.TextChanged += (s, e) => Ui(() => { if (box.Text != textBox.Text) box.Text = textBox.Text; });
                items.Add(caption);
                items.Add(box);
            }
            else if (comboBox != null)
            {
                ToolStripLabel caption = new ToolStripLabel();
                ToolStripComboBox box = new ToolStripComboBox();
                box.DropDownStyle = comboBox.DropDownStyle == DropDownStyle.DropDownList ? ComboBoxStyle.DropDownList : ComboBoxStyle.DropDown;
                box.TextChanged += (s, e) => comboBox.Text = box.Text;
                box.SelectedIndexChanged += (s, e) => comboBox.Text = box.Text;
                ValueListItemsCollection watched = null;
                EventHandler fill = null;
                fill = (s, e) => Ui(() =>
                {
                    if (watched != comboBox.ValueList.ValueListItems)
                    {
                        if (watched != null) watched.Changed -= fill;
                        watched = comboBox.ValueList.ValueListItems;
                        watched.Changed += fill;
                    }
                    box.Items.Clear();
                    foreach (ValueListItem item in comboBox.ValueList.SortedItems()) box.Items.Add(item);
                    if (box.Items.Count > 0 && box.SelectedIndex < 0) box.SelectedIndex = 0;
                    comboBox.Text = box.Text;
                });
                comboBox.ValueListChanged += fill;
                fill(null, EventArgs.Empty);
                items.Add(caption);
                items.Add(box);
            }
            else if (popup != null)
            {
                ToolStripDropDownButton button = new ToolStripDropDownButton();
                button.DropDownItems.Add(new ToolStripMenuItem());
                button.DropDownOpening += (s, e) =>
                {
                    button.DropDownItems.Clear();
                    FillMenu(button.DropDownItems, popup.Tools);
                };
                items.Add(button);
            }
            else
            {
                ToolStripButton button = new ToolStripButton();
                button.Click += (s, e) => Activate(instance);
                items.Add(button);
            }

            ToolStripItem main = items[0];
            main.Image = image;
            main.TextImageRelation = TextImageRelation.ImageAboveText;
            updates.Add(() =>
            {
                bool shown = group.Visible && Shown(instance);
                SetText(main, CaptionOf(root));
                foreach (ToolStripItem item in items)
                {
                    item.Available = shown;
                    item.Enabled = root.SharedProps.Enabled;
                }
            });
            return items;
        }
    }
}
