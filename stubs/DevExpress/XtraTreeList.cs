// Stand-in for DevExpress (not served here): the TreeList of 140_BelteRix. Nodes hold one value a
// column and a tag; the tree is shown in a WinForms TreeView (a node's text is its visible column
// values), with the node menu (PopupMenuShowing), the cell style event, hit test, selection,
// search and an XML export and import of the nodes.
using System;
using System.Collections;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.ComponentModel;
using System.Drawing;
using System.IO;
using System.Linq;
using System.Windows.Forms;
using System.Xml.Linq;
using DevExpress.Utils;
using DevExpress.Utils.Menu;
using DevExpress.XtraTreeList.Columns;
using DevExpress.XtraTreeList.Menu;
using DevExpress.XtraTreeList.Nodes;

namespace DevExpress.XtraTreeList.Nodes
{
    public class TreeListNode
    {
        internal object[] Werte = new object[0];
        internal TreeList Liste;
        public TreeListNode ParentNode { get; internal set; }
        public object Tag { get; set; }
        public TreeListNodes Nodes { get; }
        private bool expanded;

        public TreeListNode() { Nodes = new TreeListNodes(this, null); }

        /// <summary>
        /// A node the user opens or closes in the TreeView keeps its Expanded value here, so the
        /// next redraw restores it; in DevExpress, Expanded follows the user's expand and collapse.
        /// </summary>
        public bool Expanded
        {
            get { return expanded; }
            set { expanded = value; Liste?.Aendern(); }
        }

        public object GetValue(int column) { return column < Werte.Length ? Werte[column] : null; }

        public object this[int column]
        {
            get { return GetValue(column); }
            set
            {
                if (column >= Werte.Length) Array.Resize(ref Werte, column + 1);
                Werte[column] = value;
                Liste?.Aendern();
            }
        }
    }

    public class TreeListNodes : IEnumerable<TreeListNode>
    {
        private readonly List<TreeListNode> liste = new List<TreeListNode>();
        private readonly TreeListNode besitzer;
        internal TreeList Liste;

        internal TreeListNodes(TreeListNode besitzer, TreeList liste) { this.besitzer = besitzer; Liste = liste; }

        public int Count { get { return liste.Count; } }
        public TreeListNode this[int index] { get { return liste[index]; } }

        /// <summary>A new node with one value a column, in column order.</summary>
        public TreeListNode Add(params object[] values)
        {
            var node = new TreeListNode { Werte = values ?? new object[0], ParentNode = besitzer };
            liste.Add(node);
            node.Liste = Liste ?? besitzer?.Liste;
            node.Nodes.Liste = node.Liste;
            node.Liste?.Aendern();
            return node;
        }

        public void Clear() { liste.Clear(); (Liste ?? besitzer?.Liste)?.Aendern(); }

        public IEnumerator<TreeListNode> GetEnumerator() { return liste.GetEnumerator(); }
        IEnumerator IEnumerable.GetEnumerator() { return GetEnumerator(); }
    }
}

namespace DevExpress.XtraTreeList.Columns
{
    public class TreeListColumn
    {
        public AppearanceObject AppearanceHeader { get; } = new AppearanceObject();
        public string Caption { get; set; }
        public string FieldName { get; set; }
        public string Name { get; set; }
        public ColumnOptions OptionsColumn { get; } = new ColumnOptions();
        /// <summary>
        /// Visible and VisibleIndex are set apart in this stub; in DevExpress, changing one changes
        /// the other.
        /// </summary>
        public bool Visible { get; set; }
        public int VisibleIndex { get; set; } = -1;
        internal int Index;

        public class ColumnOptions { public bool ReadOnly { get; set; } }
    }

    public class TreeListBand
    {
        public string Caption { get; set; }
        public string Name { get; set; }
        public Collection<TreeListColumn> Columns { get; } = new Collection<TreeListColumn>();
    }
}

namespace DevExpress.XtraTreeList.Menu
{
    public class TreeListNodeMenu : DXSubMenuItem
    {
        public TreeListNode Node { get; }
        public TreeListNodeMenu(TreeListNode node) { Node = node; }
    }
}

namespace DevExpress.XtraTreeList
{
    public enum TreeListEditorShowMode { Default, MouseDown, MouseUp, Click, MouseDownFocused, DoubleClick }

    public class PopupMenuShowingEventArgs : EventArgs
    {
        public DXSubMenuItem Menu { get; internal set; }
        public bool Allow { get; set; }
    }

    public class GetCustomNodeCellStyleEventArgs : EventArgs
    {
        public TreeListNode Node { get; internal set; }
        public TreeListColumn Column { get; internal set; }
        public AppearanceObject Appearance { get; } = new AppearanceObject();
    }

    public class TreeListHitInfo
    {
        public TreeListNode Node { get; internal set; }
    }

    public class TreeListSelection : IEnumerable<TreeListNode>
    {
        internal readonly List<TreeListNode> Knoten = new List<TreeListNode>();
        public int Count { get { return Knoten.Count; } }
        public TreeListNode[] ToArray() { return Knoten.ToArray(); }
        public IEnumerator<TreeListNode> GetEnumerator() { return Knoten.GetEnumerator(); }
        IEnumerator IEnumerable.GetEnumerator() { return GetEnumerator(); }
    }

    public class TreeListMultiSelection : TreeListSelection { }

    public delegate void PopupMenuShowingEventHandler(object sender, PopupMenuShowingEventArgs e);
    public delegate void GetCustomNodeCellStyleEventHandler(object sender, GetCustomNodeCellStyleEventArgs e);

    public class TreeList : Control, ISupportInitialize
    {
        private readonly TreeView ansicht = new TreeView { Dock = DockStyle.Fill, HideSelection = false };
        private bool neuZeichnen;

        public TreeListNodes Nodes { get; }
        public ColumnCollection Columns { get; } = new ColumnCollection();
        public BandCollection Bands { get; } = new BandCollection();
        public BehaviorOptions OptionsBehavior { get; } = new BehaviorOptions();
        public SelectionOptions OptionsSelection { get; } = new SelectionOptions();
        public ViewOptions OptionsView { get; } = new ViewOptions();
        public ListAppearance Appearance { get; } = new ListAppearance();
        public Rectangle CustomizationFormBounds { get; set; }
        public string KeyFieldName { get; set; }
        public string ParentFieldName { get; set; }

        public event PopupMenuShowingEventHandler PopupMenuShowing;
        public event GetCustomNodeCellStyleEventHandler NodeCellStyle;

        public TreeList()
        {
            Nodes = new TreeListNodes(null, this);
            Controls.Add(ansicht);
            ansicht.MouseDown += (s, e) =>
            {
                OnMouseDown(new MouseEventArgs(e.Button, e.Clicks, e.X, e.Y, e.Delta));
                if (e.Button == MouseButtons.Right) MenuZeigen(e.Location);
            };
        }

        public void BeginInit() { }
        public void EndInit() { }

        public TreeListHitInfo CalcHitInfo(Point pt) { return new TreeListHitInfo { Node = ansicht.GetNodeAt(pt)?.Tag as TreeListNode }; }

        /// <summary>The selected node (the view selects one at a time).</summary>
        public TreeListSelection Selection
        {
            // Holds at most one node whatever OptionsSelection.MultiSelect says, unlike
            // DevExpress, where MultiSelect lets the selection hold several nodes.
            get
            {
                var auswahl = new TreeListMultiSelection();
                if (ansicht.SelectedNode?.Tag is TreeListNode node) auswahl.Knoten.Add(node);
                return auswahl;
            }
        }

        public void SetFocusedNode(TreeListNode node)
        {
            ansicht.SelectedNode = Alle(ansicht.Nodes).FirstOrDefault(t => t.Tag == node);
        }

        /// <summary>The first node, depth first, that the condition accepts, or null.</summary>
        public TreeListNode FindNode(Predicate<TreeListNode> condition) { return Suchen(Nodes, condition); }

        private static TreeListNode Suchen(TreeListNodes nodes, Predicate<TreeListNode> condition)
        {
            foreach (var node in nodes)
            {
                if (condition(node)) return node;
                var gefunden = Suchen(node.Nodes, condition);
                if (gefunden != null) return gefunden;
            }
            return null;
        }

        /// <summary>Raises PopupMenuShowing with the node menu of the node at pt and shows the items it gets.</summary>
        private void MenuZeigen(Point pt)
        {
            var node = CalcHitInfo(pt).Node;
            if (node == null) return;
            // Allow starts false here, so no menu shows unless a handler sets it to true;
            // DevExpress starts it true. This stub raises the event only for a right click on a
            // node.
            var e = new PopupMenuShowingEventArgs { Menu = new TreeListNodeMenu(node) };
            PopupMenuShowing?.Invoke(this, e);
            if (!e.Allow || e.Menu.Items.Count == 0) return;
            var menu = new ContextMenuStrip();
            foreach (var item in e.Menu.Items)
            {
                var eintrag = item;
                menu.Items.Add(eintrag.Caption, null, (s, a) => eintrag.PerformClick());
            }
            menu.Show(ansicht, pt);
        }

        /// <summary>Writes the nodes with their values and tags as XML.</summary>
        public void ExportToXml(Stream stream)
        {
            new XDocument(new XElement("TreeList", Nodes.Select(Element))).Save(stream);
        }

        private static XElement Element(TreeListNode node)
        {
            return new XElement("Node", new XAttribute("Tag", node.Tag ?? ""),
                node.Werte.Select(w => new XElement("Value", w?.ToString() ?? "")), node.Nodes.Select(Element));
        }

        /// <summary>Reads nodes written by ExportToXml in place of the present ones.</summary>
        public void ImportFromXml(Stream stream)
        {
            Nodes.Clear();
            Laden(XDocument.Load(stream).Root, Nodes);
        }

        private static void Laden(XElement element, TreeListNodes nodes)
        {
            foreach (var e in element.Elements("Node"))
            {
                var node = nodes.Add(e.Elements("Value").Select(v => (object)v.Value).ToArray());
                string tag = (string)e.Attribute("Tag");
                if (tag != "") node.Tag = int.TryParse(tag, out int zahl) ? (object)zahl : tag;
                Laden(e, node.Nodes);
            }
        }

        /// <summary>Shows the changed tree again, once, on the form's thread.</summary>
        internal void Aendern()
        {
            if (neuZeichnen || !IsHandleCreated) return;
            neuZeichnen = true;
            BeginInvoke(new MethodInvoker(Zeichnen));
        }

        protected override void OnHandleCreated(EventArgs e)
        {
            base.OnHandleCreated(e);
            Zeichnen();
        }

        private void Zeichnen()
        {
            neuZeichnen = false;
            ansicht.BeginUpdate();
            ansicht.Nodes.Clear();
            Fuellen(Nodes, ansicht.Nodes);
            ansicht.EndUpdate();
        }

        private void Fuellen(TreeListNodes nodes, TreeNodeCollection ziel)
        {
            var spalten = Columns.Where(c => c.Visible).OrderBy(c => c.VisibleIndex).ToList();
            foreach (var node in nodes)
            {
                // The visible column values become one label joined by " | ", with null and empty
                // values left out, instead of separate cells as in DevExpress.
                var text = string.Join(" | ", spalten.Select(c => node.GetValue(c.Index)).Where(w => w != null && w.ToString() != ""));
                var tn = new TreeNode(text) { Tag = node };
                // NodeCellStyle is raised once per node, with the first visible column, and only
                // BackColor is used; DevExpress raises it for each cell and applies the whole
                // appearance.
                var stil = new GetCustomNodeCellStyleEventArgs { Node = node, Column = spalten.FirstOrDefault() };
                NodeCellStyle?.Invoke(this, stil);
                if (!stil.Appearance.BackColor.IsEmpty) tn.BackColor = stil.Appearance.BackColor;
                ziel.Add(tn);
                Fuellen(node.Nodes, tn.Nodes);
                if (node.Expanded) tn.Expand();
            }
        }

        private static IEnumerable<TreeNode> Alle(TreeNodeCollection nodes)
        {
            foreach (TreeNode n in nodes)
            {
                yield return n;
                foreach (var k in Alle(n.Nodes)) yield return k;
            }
        }

        public class ColumnCollection : Collection<TreeListColumn>
        {
            public void AddRange(TreeListColumn[] columns) { foreach (var c in columns) Add(c); }

            protected override void InsertItem(int index, TreeListColumn item)
            {
                item.Index = Count;
                base.InsertItem(index, item);
            }
        }

        public class BandCollection : Collection<TreeListBand>
        {
            public void AddRange(TreeListBand[] bands) { foreach (var b in bands) Add(b); }
        }

        public class BehaviorOptions
        {
            /// <summary>
            /// Editable and EditorShowMode change nothing in this stub, which has no cell editors;
            /// DevExpress edits cells in place when Editable is true.
            /// </summary>
            public bool Editable { get; set; } = true;
            public TreeListEditorShowMode EditorShowMode { get; set; }
        }

        public class SelectionOptions
        {
            public bool EnableAppearanceFocusedCell { get; set; } = true;
            public bool MultiSelect { get; set; }
        }

        public class ViewOptions
        {
            /// <summary>
            /// These options and the EvenRow and OddRow appearances are never read here; DevExpress
            /// paints even and odd rows with those appearances when the options are on.
            /// </summary>
            public DefaultBoolean ShowTreeLines { get; set; }
            public bool EnableAppearanceEvenRow { get; set; }
            public bool EnableAppearanceOddRow { get; set; }
        }

        public class ListAppearance
        {
            public AppearanceObject EvenRow { get; } = new AppearanceObject();
            public AppearanceObject OddRow { get; } = new AppearanceObject();
        }
    }
}
