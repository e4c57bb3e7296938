// Stand-in for the commercial Infragistics WinForms controls, written from the project's calls:
// Infragistics.Win.UltraWinTree. UltraTree is a System.Windows.Forms.TreeView that mirrors its own node
// model (keys, cells by column, selection, check state) into the TreeView's nodes.
using System;
using System.Collections;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Drawing.Imaging;
using System.Globalization;
using System.IO;
using System.Windows.Forms;
using System.Xml;

namespace Infragistics.Win.UltraWinTree
{
    /// <summary>
    /// Imitates the Infragistics tree on top of a standard TreeView. Each UltraTreeNode owns a
    /// TreeNode whose Tag points back to it. Changes to key, text, cell values, the node's Override
    /// and expansion are copied into that TreeNode by Refresh, which runs through UltraTree.Ui so
    /// the work happens on the control's thread. UltraTree.Quiet raises a counter so that select
    /// and expand events the TreeView fires during this copying are not fed back into the node
    /// model. Selection, the active node and key lookup are kept in the node model, and SaveAsXml
    /// and LoadFromXml use an XML layout of the stub's own.
    /// </summary>
    public enum Scrollbar { Default, None, Automatic, Both }
    public enum SelectType { Default, None, Single, Extended }
    public enum ShowEditorButtons { Default, ShowAlways }
    public enum UltraTreeDisplayStyle { Default, Standard, Windows7, WindowsVista }
    public enum UpdateMode { Default, OnActiveNodeChange, OnCallNeededAndScroll }
    public enum ViewStyle { Default, Standard, FreeForm, Office2007, OutlookExpress }

    public class NodeEventArgs : EventArgs
    {
        public NodeEventArgs(UltraTreeNode node) { TreeNode = node; }
        public UltraTreeNode TreeNode { get; }
    }

    public class SelectEventArgs : EventArgs { }

    // Look settings of a tree or a node.
    public class Override
    {
        private Appearance nodeAppearance = new Appearance();

        internal event EventHandler Changed;

        public Override()
        {
            nodeAppearance.Changed += OnChanged;
        }

        public Appearance NodeAppearance
        {
            get { return nodeAppearance; }
            set
            {
                nodeAppearance.Changed -= OnChanged;
                nodeAppearance = value ?? new Appearance();
                nodeAppearance.Changed += OnChanged;
                OnChanged(this, EventArgs.Empty);
            }
        }

        /// <summary>
        /// These two appearances are only stored in this stub and never reach the TreeView nodes,
        /// whereas Infragistics uses them to draw the active node and the selected nodes.
        /// </summary>
        public Appearance ActiveNodeAppearance { get; set; } = new Appearance();
        public Appearance SelectedNodeAppearance { get; set; } = new Appearance();
        public Size ImageSize { get; set; }
        /// <summary>
        /// ItemHeight and SelectionType are only stored and saved here. They change neither node
        /// height nor selection mode, unlike the Infragistics Override, which applies both.
        /// </summary>
        public int ItemHeight { get; set; }
        public SelectType SelectionType { get; set; }
        public ShowEditorButtons ShowEditorButtons { get; set; }

        private void OnChanged(object sender, EventArgs e)
        {
            if (Changed != null) Changed(this, EventArgs.Empty);
        }
    }

    public class LayoutInfo
    {
        public int OriginX { get; set; }
        public Size PreferredCellSize { get; set; }
        public Size PreferredLabelSize { get; set; }
    }

    public class UltraTreeNodeColumn
    {
        internal UltraTreeNodeColumn(string key) { Key = key; }

        public string Key { get; }
        public int Index { get; internal set; }
        /// <summary>
        /// Column text is saved but shown nowhere, because this stub draws no column headers,
        /// unlike Infragistics.
        /// </summary>
        public string Text { get; set; }
        public bool Visible { get; set; } = true;
        public LayoutInfo LayoutInfo { get; } = new LayoutInfo();
        public DefaultableBoolean CanShowExpansionIndicator { get; set; }
        public Infragistics.Win.Layout.GridBagLayoutAllowMoving AllowMoving { get; set; }
    }

    public class ColumnsCollection : IEnumerable
    {
        private readonly List<UltraTreeNodeColumn> list = new List<UltraTreeNodeColumn>();

        public int Count { get { return list.Count; } }
        public UltraTreeNodeColumn this[int index] { get { return list[index]; } }

        public UltraTreeNodeColumn this[string key]
        {
            get
            {
                foreach (UltraTreeNodeColumn c in list)
                    if (c.Key == key) return c;
                throw new ArgumentException("Key not found: " + key);
            }
        }

        public UltraTreeNodeColumn Add(string key)
        {
            UltraTreeNodeColumn c = new UltraTreeNodeColumn(key);
            c.Index = list.Count;
            list.Add(c);
            return c;
        }

        public IEnumerator GetEnumerator() { return list.ToArray().GetEnumerator(); }
    }

    public class UltraTreeColumnSet
    {
        public ColumnsCollection Columns { get; } = new ColumnsCollection();
        public DefaultableBoolean AllowSorting { get; set; }
        public Size ColumnHeaderImageSize { get; set; }
    }

    public class ColumnSettings
    {
        private readonly UltraTree tree;
        private UltraTreeColumnSet rootColumnSet;

        internal ColumnSettings(UltraTree tree) { this.tree = tree; }

        public Size ColumnHeaderImageSize { get; set; }

        // Gives every node of the tree one cell per column.
        public UltraTreeColumnSet RootColumnSet
        {
            get { return rootColumnSet; }
            set { rootColumnSet = value; tree.RefreshAll(); }
        }
    }

    public class UltraTreeNodeCell
    {
        private readonly UltraTreeNode node;
        private object value;

        internal UltraTreeNodeCell(UltraTreeNode node, UltraTreeNodeColumn column)
        {
            this.node = node;
            Column = column;
            Appearance.Changed += (s, e) => node.Refresh();
        }

        public UltraTreeNodeColumn Column { get; }
        public Appearance Appearance { get; } = new Appearance();

        public object Value
        {
            get { return value; }
            set { this.value = value; node.Refresh(); }
        }
    }

    // The node's cells, one per column of the tree's column set (none without a set).
    public class CellsCollection : IEnumerable
    {
        private readonly UltraTreeNode node;
        private readonly Dictionary<UltraTreeNodeColumn, UltraTreeNodeCell> cells = new Dictionary<UltraTreeNodeColumn, UltraTreeNodeCell>();

        internal CellsCollection(UltraTreeNode node) { this.node = node; }

        public int Count { get { return Columns().Count; } }
        public UltraTreeNodeCell this[int index] { get { return Cell(Columns()[index]); } }

        public UltraTreeNodeCell this[string key]
        {
            get
            {
                foreach (UltraTreeNodeColumn c in Columns())
                    if (c.Key == key) return Cell(c);
                throw new ArgumentException("Key not found: " + key);
            }
        }

        public IEnumerator GetEnumerator()
        {
            List<UltraTreeNodeCell> list = new List<UltraTreeNodeCell>();
            foreach (UltraTreeNodeColumn c in Columns()) list.Add(Cell(c));
            return list.GetEnumerator();
        }

        internal List<UltraTreeNodeColumn> Columns()
        {
            List<UltraTreeNodeColumn> list = new List<UltraTreeNodeColumn>();
            UltraTree tree = node.Tree;
            if (tree != null && tree.ColumnSettings.RootColumnSet != null)
                foreach (UltraTreeNodeColumn c in tree.ColumnSettings.RootColumnSet.Columns) list.Add(c);
            return list;
        }

        private UltraTreeNodeCell Cell(UltraTreeNodeColumn column)
        {
            UltraTreeNodeCell cell;
            if (!cells.TryGetValue(column, out cell))
            {
                cell = new UltraTreeNodeCell(node, column);
                cells[column] = cell;
            }
            return cell;
        }
    }

    // Walks a snapshot of a node collection.
    public class NodeEnumerator : IEnumerator
    {
        private readonly UltraTreeNode[] nodes;
        private int position = -1;

        internal NodeEnumerator(UltraTreeNode[] nodes) { this.nodes = nodes; }

        public object Current { get { return nodes[position]; } }
        public bool MoveNext() { position++; return position < nodes.Length; }
        public void Reset() { position = -1; }
    }

    // Children of the tree or of a node, kept in step with the TreeView's nodes.
    public class TreeNodesCollection : IEnumerable
    {
        private readonly List<UltraTreeNode> list = new List<UltraTreeNode>();
        private readonly UltraTree ownerTree;
        private readonly UltraTreeNode ownerNode;

        internal TreeNodesCollection(UltraTree tree, UltraTreeNode node)
        {
            ownerTree = tree;
            ownerNode = node;
        }

        internal UltraTreeNode OwnerNode { get { return ownerNode; } }
        internal UltraTree Tree { get { return ownerTree ?? (ownerNode == null ? null : ownerNode.Tree); } }

        private TreeNodeCollection ViewNodes
        {
            get { return ownerTree != null ? ownerTree.ViewNodes : ownerNode.View.Nodes; }
        }

        public int Count { get { return list.Count; } }
        public UltraTreeNode this[int index] { get { return list[index]; } }

        public UltraTreeNode this[string key]
        {
            get
            {
                int i = IndexOf(key);
                if (i < 0) throw new ArgumentException("Key not found: " + key);
                return list[i];
            }
        }

        public object[] All { get { return list.ToArray(); } }

        public UltraTreeNode Add(string key, string text)
        {
            UltraTreeNode node = new UltraTreeNode(key, text);
            Add(node);
            return node;
        }

        public void Add(UltraTreeNode node)
        {
            Insert(list.Count, node);
        }

        public void AddRange(UltraTreeNode[] nodes)
        {
            foreach (UltraTreeNode n in nodes) Add(n);
        }

        public bool Exists(string key) { return IndexOf(key) >= 0; }

        public int IndexOf(string key)
        {
            for (int i = 0; i < list.Count; i++)
                if (list[i].Key == key) return i;
            return -1;
        }

        public int IndexOf(UltraTreeNode node) { return list.IndexOf(node); }

        public void Remove(UltraTreeNode node)
        {
            if (!list.Remove(node)) return;
            UltraTree tree = Tree;
            if (tree != null) tree.Forget(node);
            node.Collection = null;
            Ui(() => Quiet(() => node.View.Remove()));
        }

        public void Clear()
        {
            foreach (UltraTreeNode n in list.ToArray()) Remove(n);
        }

        public IEnumerator GetEnumerator() { return new NodeEnumerator(list.ToArray()); }

        internal void Insert(int index, UltraTreeNode node)
        {
            UltraTree tree = Tree;
            if (!string.IsNullOrEmpty(node.Key) && (tree != null ? tree.GetNodeByKey(node.Key) != null : Exists(node.Key)))
                throw new ArgumentException("Key already exists: " + node.Key);
            if (node.Collection != null) node.Collection.Remove(node);
            if (index > list.Count) index = list.Count;
            list.Insert(index, node);
            node.Collection = this;
            Ui(() => Quiet(() =>
            {
                ViewNodes.Insert(index, node.View);
                node.RefreshDeep();
            }));
        }

        private void Ui(Action action)
        {
            UltraTree tree = Tree;
            if (tree != null) tree.Ui(action); else action();
        }

        // Changes of the TreeView's nodes do not change the selection.
        private void Quiet(Action action)
        {
            UltraTree tree = Tree;
            if (tree != null) tree.Quiet(action); else action();
        }
    }

    public class SelectedNodesCollection : IEnumerable
    {
        private readonly List<UltraTreeNode> list;

        internal SelectedNodesCollection(List<UltraTreeNode> list) { this.list = list; }

        public int Count { get { return list.Count; } }
        public UltraTreeNode this[int index] { get { return list[index]; } }
        public object[] All { get { return list.ToArray(); } }
        public IEnumerator GetEnumerator() { return list.ToArray().GetEnumerator(); }
    }

    public class UltraTreeNode
    {
        private string key;
        private string text;
        private bool expanded;
        private Override nodeOverride;

        public UltraTreeNode() : this(null, null) { }

        public UltraTreeNode(string key, string text)
        {
            this.key = key;
            this.text = text;
            View = new TreeNode();
            View.Tag = this;
            Nodes = new TreeNodesCollection(null, this);
            Cells = new CellsCollection(this);
            Override = new Override();
            Refresh();
        }

        internal TreeNode View { get; }
        internal TreeNodesCollection Collection { get; set; }
        internal UltraTree Tree { get { return Collection == null ? null : Collection.Tree; } }

        public string Key { get { return key; } set { key = value; Refresh(); } }
        public string Text { get { return text; } set { text = value; Refresh(); } }
        public object Tag { get; set; }
        public string ForceApplyResources { get; set; }
        /// <summary>
        /// Check state is only stored and saved in this stub. No check box is drawn and the
        /// TreeView's own Checked flag is never set, whereas an Infragistics node whose style asks
        /// for a check box shows this state in it.
        /// </summary>
        public CheckState CheckedState { get; set; }
        public TreeNodesCollection Nodes { get; }
        public CellsCollection Cells { get; }
        public TreeNodesCollection ParentNodesCollection { get { return Collection; } }
        public UltraTreeNode Parent { get { return Collection == null ? null : Collection.OwnerNode; } }
        public int Index { get { return Collection == null ? -1 : Collection.IndexOf(this); } }

        public UltraTreeNode RootNode
        {
            get
            {
                UltraTreeNode n = this;
                while (n.Parent != null) n = n.Parent;
                return n;
            }
        }

        public Override Override
        {
            get { return nodeOverride; }
            set
            {
                if (nodeOverride != null) nodeOverride.Changed -= OnOverrideChanged;
                nodeOverride = value ?? new Override();
                nodeOverride.Changed += OnOverrideChanged;
                Refresh();
            }
        }

        public bool Selected
        {
            get { return Tree != null && Tree.SelectedList.Contains(this); }
            set { if (Tree != null) Tree.SetSelected(this, value); }
        }

        public bool Expanded
        {
            get { return expanded; }
            set
            {
                expanded = value;
                Ui(ApplyExpanded);
            }
        }

        public void ExpandAll()
        {
            Expanded = true;
            foreach (UltraTreeNode n in Nodes) n.ExpandAll();
        }

        public void Remove()
        {
            if (Collection != null) Collection.Remove(this);
        }

        // Moves the node to the given position of the collection.
        public void Reposition(TreeNodesCollection collection, int index)
        {
            if (collection == Collection) Collection.Remove(this);
            collection.Insert(index, this);
        }

        internal void SetExpandedFromView(bool value) { expanded = value; }

        internal void Refresh()
        {
            Ui(() =>
            {
                UltraTree tree = Tree;
                View.Text = tree != null ? tree.DisplayText(this) : (string.IsNullOrEmpty(text) ? key : text);
                if (tree != null) tree.ApplyLook(this);
            });
        }

        internal void RefreshDeep()
        {
            Refresh();
            ApplyExpanded();
            foreach (UltraTreeNode n in Nodes) n.RefreshDeep();
        }

        private void ApplyExpanded()
        {
            if (expanded) View.Expand(); else View.Collapse();
        }

        private void OnOverrideChanged(object sender, EventArgs e) { Refresh(); }

        private void Ui(Action action)
        {
            UltraTree tree = Tree;
            if (tree != null) tree.Ui(action); else action();
        }
    }

    public class UltraTree : TreeView, ISupportInitialize
    {
        private readonly List<UltraTreeNode> selected = new List<UltraTreeNode>();
        private readonly Dictionary<string, int> imageIndex = new Dictionary<string, int>();
        private Override treeOverride = new Override();
        private ImageList images;
        private int syncing;

        public UltraTree()
        {
            Nodes = new TreeNodesCollection(this, null);
            SelectedNodes = new SelectedNodesCollection(selected);
            ColumnSettings = new ColumnSettings(this);
            HideSelection = false;
        }

        public new event EventHandler<SelectEventArgs> AfterSelect;
        public new event EventHandler<NodeEventArgs> AfterExpand;

        public new TreeNodesCollection Nodes { get; }
        public SelectedNodesCollection SelectedNodes { get; }
        public ColumnSettings ColumnSettings { get; }
        public UltraTreeNode ActiveNode { get; set; }
        /// <summary>
        /// Appearance, DisplayStyle, ImageTransparentColor, LeftImagesSize, NodeConnectorColor and
        /// UpdateMode are only stored here and change nothing on screen, unlike the Infragistics
        /// properties of the same names.
        /// </summary>
        public Appearance Appearance { get; set; }
        public UltraTreeDisplayStyle DisplayStyle { get; set; }
        public Color ImageTransparentColor { get; set; }
        public Size LeftImagesSize { get; set; }
        public Color NodeConnectorColor { get; set; }
        public UpdateMode UpdateMode { get; set; }
        /// <summary>
        /// Hides TreeView.Scrollable and is only stored, so the TreeView keeps its default
        /// scrolling, whereas in Infragistics this setting controls the scroll bars.
        /// </summary>
        public new Scrollbar Scrollable { get; set; }

        public ViewStyle ViewStyle
        {
            get { return viewStyle; }
            set { viewStyle = value; RefreshAll(); }
        }
        private ViewStyle viewStyle;

        public Override Override
        {
            get { return treeOverride; }
            set
            {
                treeOverride.Changed -= OnOverrideChanged;
                treeOverride = value ?? new Override();
                treeOverride.Changed += OnOverrideChanged;
                RefreshAll();
            }
        }

        public new UltraTreeNode TopNode
        {
            get
            {
                UltraTreeNode n = null;
                try { n = Map(base.TopNode); } catch (Exception) { }
                return n ?? (Nodes.Count > 0 ? Nodes[0] : null);
            }
        }

        internal TreeNodeCollection ViewNodes { get { return base.Nodes; } }
        internal List<UltraTreeNode> SelectedList { get { return selected; } }

        public void BeginInit() { }
        public void EndInit() { }

        public UltraTreeNode GetNodeFromPoint(Point point) { return Map(GetNodeAt(point)); }

        public UltraTreeNode GetNodeByKey(string key)
        {
            return Find(Nodes, key);
        }

        // Writes the nodes (keys, texts, string tags, state, look, cells of existing columns) as XML.
        public void SaveAsXml(string fileName)
        {
            XmlDocument doc = new XmlDocument();
            XmlElement root = doc.CreateElement("UltraTree");
            doc.AppendChild(root);
            UltraTreeColumnSet set = ColumnSettings.RootColumnSet;
            if (set != null && set.Columns.Count > 0)
            {
                XmlElement cols = doc.CreateElement("Columns");
                root.AppendChild(cols);
                foreach (UltraTreeNodeColumn c in set.Columns)
                {
                    XmlElement col = doc.CreateElement("Column");
                    col.SetAttribute("Key", c.Key);
                    if (c.Text != null) col.SetAttribute("Text", c.Text);
                    col.SetAttribute("Visible", c.Visible ? "true" : "false");
                    cols.AppendChild(col);
                }
            }
            foreach (UltraTreeNode n in Nodes) root.AppendChild(SaveNode(doc, n));
            doc.Save(fileName);
        }

        // Replaces all nodes by those of a file written by SaveAsXml.
        public void LoadFromXml(string fileName)
        {
            XmlDocument doc = new XmlDocument();
            doc.XmlResolver = null;
            doc.Load(fileName);
            XmlElement root = doc.DocumentElement;
            if (root == null || root.Name != "UltraTree") throw new FormatException("Not a tree layout file: " + fileName);
            Nodes.Clear();
            selected.Clear();
            ActiveNode = null;
            XmlElement cols = root["Columns"];
            if (cols != null)
            {
                UltraTreeColumnSet set = new UltraTreeColumnSet();
                foreach (XmlElement col in cols.GetElementsByTagName("Column"))
                {
                    UltraTreeNodeColumn c = set.Columns.Add(col.GetAttribute("Key"));
                    if (col.HasAttribute("Text")) c.Text = col.GetAttribute("Text");
                    c.Visible = col.GetAttribute("Visible") != "false";
                }
                ColumnSettings.RootColumnSet = set;
            }
            Quiet(() =>
            {
                foreach (XmlNode x in root.ChildNodes)
                    if (x.Name == "Node") LoadNode((XmlElement)x, Nodes);
            });
        }

        internal void Ui(Action action)
        {
            if (IsHandleCreated && InvokeRequired) BeginInvoke(action); else action();
        }

        internal void Quiet(Action action)
        {
            syncing++;
            try { action(); } finally { syncing--; }
        }

        internal void RefreshAll()
        {
            foreach (UltraTreeNode n in Nodes) n.RefreshDeep();
        }

        // Single selection: the node becomes the only selected and the active node.
        internal void SetSelected(UltraTreeNode node, bool value)
        {
            if (value)
            {
                if (selected.Count == 1 && selected[0] == node) return;
                selected.Clear();
                selected.Add(node);
                ActiveNode = node;
                Ui(() => Quiet(() => SelectedNode = node.View));
            }
            else
            {
                if (!selected.Remove(node)) return;
                Ui(() => Quiet(() => { if (SelectedNode == node.View) SelectedNode = null; }));
            }
            if (AfterSelect != null) AfterSelect(this, new SelectEventArgs());
        }

        // Drops a removed node and its children from the selection.
        internal void Forget(UltraTreeNode node)
        {
            for (UltraTreeNode n = ActiveNode; n != null; n = n.Parent)
                if (n == node) { ActiveNode = null; break; }
            foreach (UltraTreeNode s in selected.ToArray())
                for (UltraTreeNode n = s; n != null; n = n.Parent)
                    if (n == node) { selected.Remove(s); break; }
        }

        // Node text; in the column view the visible cell values side by side.
        internal string DisplayText(UltraTreeNode node)
        {
            string text = string.IsNullOrEmpty(node.Text) ? node.Key : node.Text;
            // In the OutlookExpress view this stub shows the visible cell values as one text
            // joined by bars, not in separate columns as Infragistics draws them.
            if (viewStyle != ViewStyle.OutlookExpress || node.Cells.Count == 0) return text;
            List<string> parts = new List<string>();
            foreach (UltraTreeNodeCell cell in node.Cells)
            {
                string value = Convert.ToString(cell.Value, CultureInfo.CurrentCulture);
                if (cell.Column.Visible && !string.IsNullOrEmpty(value)) parts.Add(value);
            }
            return parts.Count == 0 ? text : string.Join("   |   ", parts.ToArray());
        }

        // Icon and colours of a node from its cells, its own Override or the tree's Override.
        internal void ApplyLook(UltraTreeNode node)
        {
            object image = null;
            Color back = Color.Empty;
            Color fore = Color.Empty;
            foreach (UltraTreeNodeCell cell in node.Cells)
            {
                if (image == null && cell.Appearance.Image != null) image = cell.Appearance.Image;
                if (cell.Appearance.BackColor.A != 0) back = cell.Appearance.BackColor;
                if (cell.Appearance.ForeColor.A != 0) fore = cell.Appearance.ForeColor;
            }
            Appearance own = node.Override.NodeAppearance;
            if (image == null) image = own.Image ?? treeOverride.NodeAppearance.Image;
            if (back.IsEmpty && own.BackColor.A != 0) back = own.BackColor;
            if (fore.IsEmpty && own.ForeColor.A != 0) fore = own.ForeColor;
            node.View.BackColor = back;
            node.View.ForeColor = fore;
            int index = ImageIndexOf(image);
            node.View.ImageIndex = index;
            node.View.SelectedImageIndex = index;
        }

        protected override void OnAfterSelect(TreeViewEventArgs e)
        {
            base.OnAfterSelect(e);
            UltraTreeNode node = Map(e.Node);
            if (syncing == 0 && node != null) SetSelected(node, true);
        }

        protected override void OnAfterExpand(TreeViewEventArgs e)
        {
            base.OnAfterExpand(e);
            UltraTreeNode node = Map(e.Node);
            if (node == null) return;
            node.SetExpandedFromView(true);
            if (syncing == 0 && AfterExpand != null) AfterExpand(this, new NodeEventArgs(node));
        }

        protected override void OnAfterCollapse(TreeViewEventArgs e)
        {
            base.OnAfterCollapse(e);
            UltraTreeNode node = Map(e.Node);
            if (node != null) node.SetExpandedFromView(false);
        }

        // A right click selects the node under the mouse, so context menus act on it.
        protected override void OnMouseDown(MouseEventArgs e)
        {
            if (e.Button == MouseButtons.Right)
            {
                UltraTreeNode node = GetNodeFromPoint(e.Location);
                if (node != null) node.Selected = true;
            }
            base.OnMouseDown(e);
        }

        private static UltraTreeNode Map(TreeNode view) { return view == null ? null : view.Tag as UltraTreeNode; }

        private static UltraTreeNode Find(TreeNodesCollection nodes, string key)
        {
            foreach (UltraTreeNode n in nodes)
            {
                if (n.Key == key) return n;
                UltraTreeNode found = Find(n.Nodes, key);
                if (found != null) return found;
            }
            return null;
        }

        private void OnOverrideChanged(object sender, EventArgs e) { RefreshAll(); }

        // Index in the tree's own image list; 0 is a blank image for nodes without an icon.
        private int ImageIndexOf(object image)
        {
            if (images == null)
            {
                images = new ImageList();
                images.ColorDepth = ColorDepth.Depth32Bit;
                images.ImageSize = treeOverride.ImageSize.IsEmpty ? new Size(20, 20) : treeOverride.ImageSize;
                images.Images.Add(new Bitmap(1, 1));
                ImageList = images;
            }
            Image picture = image as Image;
            if (picture == null) return 0;
            string id = ImageId(picture);
            int index;
            if (!imageIndex.TryGetValue(id, out index))
            {
                index = images.Images.Count;
                images.Images.Add(picture);
                imageIndex[id] = index;
            }
            return index;
        }

        // Images from an ImageList are fresh copies on each read, so they are told apart by content.
        private static string ImageId(Image picture)
        {
            Bitmap bitmap = picture as Bitmap;
            if (bitmap == null) return picture.GetHashCode().ToString(CultureInfo.InvariantCulture);
            int hash = bitmap.Width * 31 + bitmap.Height;
            int stepX = Math.Max(1, bitmap.Width / 16);
            int stepY = Math.Max(1, bitmap.Height / 16);
            for (int y = 0; y < bitmap.Height; y += stepY)
                for (int x = 0; x < bitmap.Width; x += stepX)
                    hash = hash * 31 + bitmap.GetPixel(x, y).ToArgb();
            return bitmap.Width + "x" + bitmap.Height + ":" + hash.ToString(CultureInfo.InvariantCulture);
        }

        private XmlElement SaveNode(XmlDocument doc, UltraTreeNode node)
        {
            XmlElement x = doc.CreateElement("Node");
            if (node.Key != null) x.SetAttribute("Key", node.Key);
            if (node.Text != null) x.SetAttribute("Text", node.Text);
            if (node.Tag is string) x.SetAttribute("Tag", (string)node.Tag);
            x.SetAttribute("Expanded", node.Expanded ? "true" : "false");
            x.SetAttribute("CheckedState", node.CheckedState.ToString());
            Override o = node.Override;
            if (o.ItemHeight != 0) x.SetAttribute("ItemHeight", o.ItemHeight.ToString(CultureInfo.InvariantCulture));
            if (!o.ImageSize.IsEmpty) x.SetAttribute("ImageSize", o.ImageSize.Width + "," + o.ImageSize.Height);
            if (o.NodeAppearance.FontData.SizeInPoints != 0)
                x.SetAttribute("FontSize", o.NodeAppearance.FontData.SizeInPoints.ToString(CultureInfo.InvariantCulture));
            Image picture = o.NodeAppearance.Image as Image;
            if (picture != null)
            {
                using (MemoryStream stream = new MemoryStream())
                {
                    new Bitmap(picture).Save(stream, ImageFormat.Png);
                    x.SetAttribute("Image", Convert.ToBase64String(stream.ToArray()));
                }
            }
            else if (o.NodeAppearance.Image is string)
            {
                x.SetAttribute("ImageKey", (string)o.NodeAppearance.Image);
            }
            foreach (UltraTreeNodeCell cell in node.Cells)
            {
                if (cell.Value == null) continue;
                XmlElement c = doc.CreateElement("Cell");
                c.SetAttribute("Key", cell.Column.Key);
                c.SetAttribute("Value", Convert.ToString(cell.Value, CultureInfo.InvariantCulture));
                x.AppendChild(c);
            }
            foreach (UltraTreeNode child in node.Nodes) x.AppendChild(SaveNode(doc, child));
            return x;
        }

        private void LoadNode(XmlElement x, TreeNodesCollection into)
        {
            UltraTreeNode node = into.Add(x.HasAttribute("Key") ? x.GetAttribute("Key") : null,
                                          x.HasAttribute("Text") ? x.GetAttribute("Text") : null);
            if (x.HasAttribute("Tag")) node.Tag = x.GetAttribute("Tag");
            if (x.HasAttribute("CheckedState")) node.CheckedState = (CheckState)Enum.Parse(typeof(CheckState), x.GetAttribute("CheckedState"));
            Override o = node.Override;
            if (x.HasAttribute("ItemHeight")) o.ItemHeight = int.Parse(x.GetAttribute("ItemHeight"), CultureInfo.InvariantCulture);
            if (x.HasAttribute("ImageSize"))
            {
                string[] size = x.GetAttribute("ImageSize").Split(',');
                o.ImageSize = new Size(int.Parse(size[0], CultureInfo.InvariantCulture), int.Parse(size[1], CultureInfo.InvariantCulture));
            }
            if (x.HasAttribute("FontSize")) o.NodeAppearance.FontData.SizeInPoints = float.Parse(x.GetAttribute("FontSize"), CultureInfo.InvariantCulture);
            if (x.HasAttribute("Image"))
                o.NodeAppearance.Image = new Bitmap(new MemoryStream(Convert.FromBase64String(x.GetAttribute("Image"))));
            else if (x.HasAttribute("ImageKey"))
                o.NodeAppearance.Image = x.GetAttribute("ImageKey");
            foreach (XmlNode child in x.ChildNodes)
            {
                XmlElement e = child as XmlElement;
                if (e == null) continue;
                if (e.Name == "Cell")
                {
                    foreach (UltraTreeNodeCell cell in node.Cells)
                        if (cell.Column.Key == e.GetAttribute("Key")) cell.Value = e.GetAttribute("Value");
                }
                else if (e.Name == "Node")
                {
                    LoadNode(e, node.Nodes);
                }
            }
            node.Expanded = x.GetAttribute("Expanded") == "true";
        }
    }
}
