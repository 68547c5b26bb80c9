// Stand-in for the DevExpress.XtraTreeList assembly: nodes, columns, bands and selection of the tree list. Not served
// here; written from this program's callers.
using System;
using System.Collections;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Linq;
using System.Windows.Forms;
using DevExpress.Utils;
using DevExpress.XtraEditors.Repository;

namespace DevExpress.XtraTreeList.Nodes
{
    /// <summary>A node of a tree list: a row with a value for each column, child nodes, a check state.</summary>
    public partial class TreeListNode
    {
        internal TreeList treeList;
        internal TreeListNode parent;
        internal TreeListNodes owner;
        internal readonly Dictionary<object, object> values = new Dictionary<object, object>();
        internal object record;
        internal int id;
        bool expanded, visible = true, selectable = true;
        CheckState checkState;

        public TreeListNode() : this(-1, null) { }
        public TreeListNode(int id, TreeListNodes owner)
        {
            this.id = id; this.owner = owner; treeList = owner?.TreeList; parent = owner?.ParentNode;
            Nodes = new TreeListNodes(treeList, this);
        }
        public int Id => id;
        public TreeList TreeList => treeList;
        public TreeListNodes Nodes { get; }
        public TreeListNodes Owner => owner;
        public TreeListNode ParentNode => parent;
        public TreeListNode RootNode { get { var n = this; while (n.parent != null) n = n.parent; return n; } }
        public int Level { get { int l = 0; for (var n = parent; n != null; n = n.parent) l++; return l; } }
        public int Index => owner?.IndexOf(this) ?? -1;
        public bool HasChildren => Nodes.Count > 0;
        public bool HasAsParent(TreeListNode node) { for (var n = parent; n != null; n = n.parent) if (n == node) return true; return false; }
        public object Tag { get; set; }
        public int ImageIndex { get; set; } = -1;
        public int SelectImageIndex { get; set; } = -1;
        public int StateImageIndex { get; set; } = -1;
        public TreeListNode FirstNode => Nodes.FirstNode;
        public TreeListNode LastNode => Nodes.LastNode;
        public TreeListNode NextNode { get { int i = Index; return owner != null && i + 1 < owner.Count ? owner[i + 1] : null; } }
        public TreeListNode PrevNode { get { int i = Index; return owner != null && i > 0 ? owner[i - 1] : null; } }
        public TreeListNode NextVisibleNode => treeList?.GetNextVisible(this, 1);
        public TreeListNode PrevVisibleNode => treeList?.GetNextVisible(this, -1);
        public bool IsFirst => Index == 0;
        public bool IsLast => owner != null && Index == owner.Count - 1;

        public bool Expanded
        {
            get => expanded;
            set
            {
                if (expanded == value) return;
                if (treeList != null) { if (value) treeList.ExpandNode(this); else treeList.CollapseNode(this); }
                else expanded = value;
            }
        }
        internal void SetExpandedCore(bool v) => expanded = v;
        public bool IsExpanded => expanded;
        public void Expand() => Expanded = true;
        public void Collapse() => Expanded = false;
        public void ExpandAll() { Expanded = true; foreach (var n in Nodes) n.ExpandAll(); }
        public void CollapseAll() { foreach (var n in Nodes) n.CollapseAll(); Expanded = false; }
        public bool Visible { get => visible; set { visible = value; treeList?.OnStructureChanged(); } }
        public bool IsVisible { get { if (!visible) return false; for (var n = parent; n != null; n = n.parent) if (!n.expanded || !n.visible) return false; return true; } }
        public bool Selectable { get => selectable; set => selectable = value; }

        public CheckState CheckState
        {
            get => checkState;
            set { if (checkState != value) { checkState = value; treeList?.OnNodeChanged(this); } }
        }
        public bool Checked { get => checkState == CheckState.Checked; set => CheckState = value ? CheckState.Checked : CheckState.Unchecked; }
        /// <summary>Checks this node and every node below it.</summary>
        public void CheckAll() { Checked = true; foreach (var n in Nodes) n.CheckAll(); }
        public void UncheckAll() { Checked = false; foreach (var n in Nodes) n.UncheckAll(); }

        public bool Selected
        {
            get => treeList != null && treeList.Selection.Contains(this);
            set { if (treeList == null) return; if (value) treeList.SelectNode(this); else treeList.UnselectNode(this); }
        }
        public bool Focused { get => treeList != null && treeList.FocusedNode == this; set { if (value && treeList != null) treeList.FocusedNode = this; } }

        /// <summary>The value of a column (a TreeListColumn, its field name or its index).</summary>
        public object this[object columnId]
        {
            get => GetValue(columnId);
            set => SetValue(columnId, value);
        }
        public object GetValue(object columnId) => treeList == null ? values.TryGetValue(Key(columnId), out var v) ? v : null : treeList.GetNodeValue(this, columnId);
        public void SetValue(object columnId, object value)
        {
            if (treeList == null) { values[Key(columnId)] = value; return; }
            treeList.SetNodeValue(this, columnId, value, false);
        }
        internal static object Key(object columnId) => columnId is Columns.TreeListColumn c ? (object)c : columnId is string s ? s.ToLowerInvariant() : columnId;
        public string GetDisplayText(object columnId) => treeList?.GetNodeDisplayText(this, columnId) ?? Convert.ToString(GetValue(columnId));
        public void Remove() { if (owner != null) owner.Remove(this); }
        public void Delete() => Remove();
        public override string ToString() => treeList != null && treeList.Columns.Count > 0 ? GetDisplayText(treeList.Columns[0]) : base.ToString();
    }

    /// <summary>The child nodes of a node (or the root nodes of a tree list).</summary>
    public partial class TreeListNodes : IEnumerable<TreeListNode>, IList
    {
        readonly List<TreeListNode> list = new List<TreeListNode>();
        internal TreeList treeList;
        readonly TreeListNode parentNode;
        public TreeListNodes(TreeList treeList, TreeListNode parentNode) { this.treeList = treeList; this.parentNode = parentNode; }
        public TreeList TreeList => treeList ?? parentNode?.TreeList;
        public TreeListNode ParentNode => parentNode;
        public int Count => list.Count;
        /// <summary>The node at the index; none (null) past the ends, as the callers take it (<c>Nodes(0)?.Nodes(0)</c>).</summary>
        public TreeListNode this[int index] => index >= 0 && index < list.Count ? list[index] : null;
        public TreeListNode FirstNode => list.Count > 0 ? list[0] : null;
        public TreeListNode LastNode => list.Count > 0 ? list[list.Count - 1] : null;
        /// <summary>Adds a node whose column values are nodeData (an array of values, one a column).</summary>
        public TreeListNode Add(object nodeData)
        {
            var tl = TreeList;
            if (tl != null) return tl.AppendNode(nodeData, parentNode);
            var n = new TreeListNode(-1, this);
            if (nodeData is object[] a) for (int i = 0; i < a.Length; i++) n.values[i] = a[i];
            list.Add(n);
            return n;
        }
        public TreeListNode Add(params object[] nodeData) => Add((object)nodeData);
        internal void AddCore(TreeListNode n) { n.owner = this; n.parent = parentNode; list.Add(n); }
        internal void InsertCore(int index, TreeListNode n) { n.owner = this; n.parent = parentNode; list.Insert(Math.Max(0, Math.Min(index, list.Count)), n); }
        internal bool RemoveCore(TreeListNode n) => list.Remove(n);
        public void Remove(TreeListNode node)
        {
            var tl = TreeList;
            if (tl != null) tl.DeleteNode(node); else list.Remove(node);
        }
        public void RemoveAt(int index) => Remove(list[index]);
        public void Clear()
        {
            var tl = TreeList;
            if (tl != null && parentNode == null) { tl.ClearNodes(); return; }
            if (tl != null) { tl.BeginUpdate(); try { foreach (var n in list.ToList()) tl.DeleteNode(n); } finally { tl.EndUpdate(); } }
            else list.Clear();
        }
        public int IndexOf(TreeListNode node) => list.IndexOf(node);
        public bool Contains(TreeListNode node) => list.Contains(node);
        public TreeListNode[] ToArray() => list.ToArray();
        public IEnumerator<TreeListNode> GetEnumerator() => list.GetEnumerator();
        IEnumerator IEnumerable.GetEnumerator() => list.GetEnumerator();
        internal List<TreeListNode> Items => list;

        // IList: lets late-bound callers index and count the nodes
        object IList.this[int index] { get => list[index]; set => throw new NotSupportedException(); }
        bool IList.IsReadOnly => false;
        bool IList.IsFixedSize => false;
        int IList.Add(object value) { Add(value); return list.Count - 1; }
        bool IList.Contains(object value) => value is TreeListNode n && list.Contains(n);
        int IList.IndexOf(object value) => value is TreeListNode n ? list.IndexOf(n) : -1;
        void IList.Insert(int index, object value) => throw new NotSupportedException();
        void IList.Remove(object value) { if (value is TreeListNode n) Remove(n); }
        int ICollection.Count => list.Count;
        bool ICollection.IsSynchronized => false;
        object ICollection.SyncRoot => list;
        void ICollection.CopyTo(Array array, int index) => ((ICollection)list).CopyTo(array, index);
    }
}

namespace DevExpress.XtraTreeList.Nodes.Operations
{
    /// <summary>An operation run on nodes by TreeList.NodesIterator.</summary>
    public abstract partial class TreeListOperation
    {
        public abstract void Execute(TreeListNode node);
        public virtual bool NeedsVisitChildren(TreeListNode node) => true;
        public virtual bool CanContinueIteration(TreeListNode node) => true;
        public virtual bool NeedsFullIteration => true;
        public virtual void FinalizeOperation() { }
    }

    public partial class TreeListNodesIterator
    {
        readonly TreeList treeList;
        internal TreeListNodesIterator(TreeList treeList) { this.treeList = treeList; }
        /// <summary>Runs the operation on every node, parents before their children.</summary>
        public void DoOperation(TreeListOperation operation) => DoOperation(operation, treeList.Nodes);
        public void DoOperation(TreeListOperation operation, TreeListNodes nodes)
        {
            treeList.BeginUpdate();
            try { Visit(operation, nodes); operation.FinalizeOperation(); }
            finally { treeList.EndUpdate(); }
        }
        public void DoLocalOperation(TreeListOperation operation, TreeListNodes nodes)
        {
            foreach (var n in nodes.ToList()) { operation.Execute(n); if (!operation.CanContinueIteration(n)) return; }
        }
        bool Visit(TreeListOperation op, TreeListNodes nodes)
        {
            foreach (var n in nodes.ToList())
            {
                op.Execute(n);
                if (!op.CanContinueIteration(n)) return false;
                if (op.NeedsVisitChildren(n) && !Visit(op, n.Nodes)) return false;
            }
            return true;
        }
    }
}

namespace DevExpress.XtraTreeList.Columns
{
    public enum FixedStyle { None, Left, Right }

    public partial class TreeListOptionsColumn
    {
        public bool AllowEdit { get; set; } = true;
        public bool ReadOnly { get; set; }
        public bool AllowFocus { get; set; } = true;
        public bool AllowMove { get; set; } = true;
        public bool AllowSize { get; set; } = true;
        public bool AllowSort { get; set; } = true;
        public bool FixedWidth { get; set; }
        public bool ShowInCustomizationForm { get; set; } = true;
        public bool AllowMoveToCustomizationForm { get; set; } = true;
        public bool ShowCaption { get; set; } = true;
        public bool Printable { get; set; } = true;
        public bool TabStop { get; set; } = true;
        public bool AllowIncrementalSearch { get; set; } = true;
        public bool ShowInExpressionEditor { get; set; } = true;
    }
    public partial class TreeListOptionsColumnFilter
    {
        public bool AllowFilter { get; set; } = true;
        public bool AllowAutoFilter { get; set; } = true;
    }

    /// <summary>A column of a tree list: shows FieldName of each node, edited with ColumnEdit.</summary>
    public partial class TreeListColumn : Component
    {
        internal TreeList treeList;
        string caption = "", fieldName = "";
        bool visible; int visibleIndex = -1, width = 75;
        RepositoryItem columnEdit;
        public TreeListColumn()
        {
            AppearanceCell.Changed += (s, e) => treeList?.Invalidate();
        }
        void Layout() => treeList?.OnColumnsChanged();
        public string Caption { get => caption; set { caption = value ?? ""; Layout(); } }
        public string FieldName { get => fieldName; set { fieldName = value ?? ""; Layout(); } }
        public string Name { get; set; } = "";
        public object Tag { get; set; }
        public bool Visible
        {
            get => visible;
            set { if (visible == value) return; visible = value; if (value && visibleIndex < 0) visibleIndex = treeList?.Columns.Count(c => c.Visible && c != this) ?? 0; if (!value) visibleIndex = -1; Layout(); }
        }
        public int VisibleIndex { get => visibleIndex; set { visibleIndex = value; visible = value >= 0; Layout(); } }
        public int Width { get => width; set { width = value; Layout(); } }
        public int MinWidth { get; set; } = 20;
        public RepositoryItem ColumnEdit { get => columnEdit; set { columnEdit = value; if (value != null) treeList?.RepositoryItems.Add(value); treeList?.Invalidate(); } }
        public string ColumnEditName { get => columnEdit?.Name ?? ""; set { } }
        public TreeListOptionsColumn OptionsColumn { get; } = new TreeListOptionsColumn();
        public TreeListOptionsColumnFilter OptionsFilter { get; } = new TreeListOptionsColumnFilter();
        public AppearanceObjectEx AppearanceCell { get; } = new AppearanceObjectEx();
        public AppearanceObjectEx AppearanceHeader { get; } = new AppearanceObjectEx();
        public FormatInfo Format { get; } = new FormatInfo();
        public SortOrder SortOrder { get => sortOrder; set { sortOrder = value; treeList?.OnSortChanged(); } }
        SortOrder sortOrder;
        public int SortIndex { get; set; } = -1;
        public DevExpress.XtraGrid.ColumnSortMode SortMode { get; set; }
        public DevExpress.XtraGrid.ColumnFilterMode FilterMode { get; set; }
        public DevExpress.XtraTreeList.Data.UnboundColumnType UnboundType { get; set; }
        public string UnboundExpression { get; set; } = "";
        public bool ShowUnboundExpressionMenu { get; set; }
        public FixedStyle Fixed { get; set; }
        public int RowIndex { get; set; }
        public int ImageIndex { get; set; } = -1;
        public string ToolTip { get; set; } = "";
        public TreeListBand ParentBand { get; internal set; }
        public DevExpress.XtraTreeList.Columns.TreeListColumnFilterInfo FilterInfo { get; set; } = new TreeListColumnFilterInfo();
        public TreeList TreeList => treeList;
        public int AbsoluteIndex => treeList != null ? treeList.Columns.IndexOf(this) : -1;
        public Type ColumnType => typeof(object);
        public string GetCaption() => caption.Length > 0 ? caption : fieldName;
        public string GetTextCaption() => GetCaption();
        public void BestFit() => treeList?.BestFitColumn(this);
        public override string ToString() => GetCaption();
    }

    public partial class TreeListColumnFilterInfo
    {
        public TreeListColumnFilterInfo() { }
        public TreeListColumnFilterInfo(string filterString) { FilterString = filterString; }
        public string FilterString { get; set; } = "";
    }

    public partial class TreeListColumnCollection : CollectionBase, IEnumerable<TreeListColumn>
    {
        readonly TreeList treeList;
        public TreeListColumnCollection(TreeList treeList) { this.treeList = treeList; }
        public TreeListColumn this[int index] => (TreeListColumn)List[index];
        /// <summary>The column with this field name (or, failing that, this name).</summary>
        public TreeListColumn this[string fieldName] => ColumnByFieldName(fieldName) ?? ColumnByName(fieldName);
        public TreeListColumn ColumnByFieldName(string fieldName) { foreach (TreeListColumn c in List) if (string.Equals(c.FieldName, fieldName, StringComparison.OrdinalIgnoreCase)) return c; return null; }
        public TreeListColumn ColumnByName(string name) { foreach (TreeListColumn c in List) if (c.Name == name) return c; return null; }
        public TreeListColumn Add() { var c = new TreeListColumn(); Add(c); return c; }
        public int Add(TreeListColumn column) => List.Contains(column) ? List.IndexOf(column) : List.Add(column);
        public TreeListColumn AddField(string fieldName) { var c = new TreeListColumn { FieldName = fieldName, Caption = fieldName }; Add(c); return c; }
        public TreeListColumn AddVisible(string fieldName) { var c = AddField(fieldName); c.Visible = true; return c; }
        public void AddRange(TreeListColumn[] columns) { treeList.BeginUpdate(); try { foreach (var c in columns) Add(c); } finally { treeList.EndUpdate(); } }
        public void Insert(int index, TreeListColumn column) => List.Insert(index, column);
        public void Remove(TreeListColumn column) => List.Remove(column);
        public int IndexOf(TreeListColumn column) => List.IndexOf(column);
        public bool Contains(TreeListColumn column) => List.Contains(column);
        public new IEnumerator<TreeListColumn> GetEnumerator() { foreach (TreeListColumn c in List) yield return c; }
        protected override void OnInsertComplete(int index, object value) { var c = (TreeListColumn)value; c.treeList = treeList; if (c.Visible && c.VisibleIndex < 0) c.VisibleIndex = Count - 1; treeList.OnColumnsChanged(); }
        protected override void OnRemoveComplete(int index, object value) { ((TreeListColumn)value).treeList = null; treeList.OnColumnsChanged(); }
        protected override void OnClearComplete() => treeList.OnColumnsChanged();
    }

    public partial class TreeListBand
    {
        internal TreeList treeList;
        public TreeListBand() { Columns = new TreeListBandColumnCollection(this); Bands = new TreeListBandCollection(null, this); }
        public string Caption { get; set; } = "";
        public string Name { get; set; } = "";
        public int Width { get; set; } = 75;
        public int MinWidth { get; set; }
        public int VisibleIndex { get; set; }
        public bool Visible { get; set; } = true;
        public object Tag { get; set; }
        public FixedStyle Fixed { get; set; }
        public AppearanceObject AppearanceHeader { get; } = new AppearanceObject();
        public TreeListBandColumnCollection Columns { get; }
        public TreeListBandCollection Bands { get; }
        public TreeListBand ParentBand { get; internal set; }
        public TreeListOptionsBand OptionsBand { get; } = new TreeListOptionsBand();
        public override string ToString() => Caption;
    }
    public partial class TreeListOptionsBand { public bool AllowMove { get; set; } = true; public bool AllowSize { get; set; } = true; public bool FixedWidth { get; set; } public bool ShowCaption { get; set; } = true; }

    public partial class TreeListBandColumnCollection : List<TreeListColumn>
    {
        readonly TreeListBand band;
        internal TreeListBandColumnCollection(TreeListBand band) { this.band = band; }
        public new void Add(TreeListColumn column) { if (!Contains(column)) { base.Add(column); column.ParentBand = band; } }
        public void AddRange(TreeListColumn[] columns) { foreach (var c in columns) Add(c); }
    }

    public partial class TreeListBandCollection : List<TreeListBand>
    {
        readonly TreeList treeList; readonly TreeListBand owner;
        internal TreeListBandCollection(TreeList treeList, TreeListBand owner) { this.treeList = treeList; this.owner = owner; }
        public new void Add(TreeListBand band) { base.Add(band); band.ParentBand = owner; band.treeList = treeList ?? owner?.treeList; }
        public TreeListBand Add() { var b = new TreeListBand(); Add(b); return b; }
        public void AddRange(TreeListBand[] bands) { foreach (var b in bands) Add(b); }
        public TreeListBand this[string name] => this.FirstOrDefault(b => b.Name == name || b.Caption == name);
    }
}

namespace DevExpress.XtraTreeList.Data
{
    public enum UnboundColumnType { Bound, Integer, Decimal, DateTime, String, Boolean, Object }
}

namespace DevExpress.XtraTreeList
{
    using DevExpress.XtraTreeList.Nodes;

    /// <summary>The selected nodes of a tree list.</summary>
    public partial class TreeListMultiSelection : IEnumerable<TreeListNode>, ICollection
    {
        readonly TreeList treeList;
        internal readonly List<TreeListNode> list = new List<TreeListNode>();
        internal TreeListMultiSelection(TreeList treeList) { this.treeList = treeList; }
        public int Count => list.Count;
        public TreeListNode this[int index] => list[index];
        public TreeListNode this[object index] => list[Convert.ToInt32(index)];
        public void Add(TreeListNode node) => treeList.SelectNode(node);
        public void Add(IEnumerable<TreeListNode> nodes) { foreach (var n in nodes) treeList.SelectNode(n); }
        public void Remove(TreeListNode node) => treeList.UnselectNode(node);
        public void Clear() => treeList.ClearSelection();
        public void Set(TreeListNode node) { treeList.ClearSelection(); treeList.SelectNode(node); }
        public bool Contains(TreeListNode node) => list.Contains(node);
        public int IndexOf(TreeListNode node) => list.IndexOf(node);
        public void Sort(IComparer<TreeListNode> comparer) => list.Sort(comparer);
        public void Sort(Comparison<TreeListNode> comparison) => list.Sort(comparison);
        public void Sort() => list.Sort((a, b) => treeList.GetVisibleIndexByNode(a).CompareTo(treeList.GetVisibleIndexByNode(b)));
        public TreeListNode LastSelectedNode => list.Count > 0 ? list[list.Count - 1] : null;
        public IEnumerator<TreeListNode> GetEnumerator() => list.GetEnumerator();
        IEnumerator IEnumerable.GetEnumerator() => list.GetEnumerator();
        bool ICollection.IsSynchronized => false;
        object ICollection.SyncRoot => list;
        void ICollection.CopyTo(Array array, int index) => ((ICollection)list).CopyTo(array, index);
    }
}
