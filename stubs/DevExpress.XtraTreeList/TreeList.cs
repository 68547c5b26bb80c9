// Stand-in for the DevExpress.XtraTreeList assembly: the tree list control. Not served here; written from this
// program's callers. Nodes (added with AppendNode, or built from DataSource by KeyFieldName/ParentFieldName) are drawn
// as the rows of a DataGridView in virtual mode; the first visible column shows the tree (indent, expand button, check
// box). Clicks expand/collapse, check (BeforeCheckNode/AfterCheckNode, recursive when asked), focus
// (BeforeFocusNode/FocusedNodeChanged/AfterFocusNode) and open the cell's repository-item editor; a posted edit raises
// CellValueChanged.
using System;
using System.Collections;
using System.Collections.Generic;
using System.ComponentModel;
using System.Data;
using System.Drawing;
using System.Linq;
using System.Windows.Forms;
using DevExpress.Utils;
using DevExpress.Utils.Drawing;
using DevExpress.XtraEditors;
using DevExpress.XtraEditors.Container;
using DevExpress.XtraEditors.Controls;
using DevExpress.XtraEditors.Repository;
using DevExpress.XtraTreeList.Columns;
using DevExpress.XtraTreeList.Nodes;
using DevExpress.XtraTreeList.Nodes.Operations;

namespace DevExpress.XtraTreeList
{
    public partial class TreeList : EditorContainer, ISearchControlClient
    {
        const int Indent = 18, CheckSize = 13;
        readonly GridSurface surface = new GridSurface();
        readonly List<TreeListNode> visible = new List<TreeListNode>();
        int nextId;
        int updateLock;
        bool structureDirty;
        int syncing;
        TreeListNode focusedNode;
        TreeListColumn focusedColumn;
        object dataSource;
        IList list;
        PropertyDescriptorCollection props;
        IBindingList bindingList;
        string findText = "";
        int rowHeight = -1, indicatorWidth = -1;

        public TreeList()
        {
            Columns = new TreeListColumnCollection(this);
            Nodes = new TreeListNodes(this, null);
            Bands = new TreeListBandCollection(this, null);
            Selection = new TreeListMultiSelection(this);
            NodesIterator = new TreeListNodesIterator(this);
            surface.Dock = DockStyle.Fill;
            Controls.Add(surface);
            surface.CellValueNeeded += (s, e) => { var n = NodeAt(e.RowIndex); var c = ColumnAt(e.ColumnIndex); if (n != null && c != null) e.Value = GetNodeDisplayText(n, c); };
            surface.CellPainting += OnCellPainting;
            surface.CellFormatting += OnCellFormatting;
            surface.CurrentCellChanged += OnSurfaceCurrentCellChanged;
            surface.SelectionChanged += OnSurfaceSelectionChanged;
            surface.CellMouseDown += OnCellMouseDown;
            surface.CellMouseClick += OnCellMouseClick;
            surface.CellMouseDoubleClick += OnCellMouseDoubleClick;
            surface.ColumnHeaderMouseClick += OnHeaderClick;
            surface.KeyDown += OnSurfaceKeyDown;
            surface.KeyUp += (s, e) => OnKeyUp(e);
            surface.KeyPress += (s, e) => OnKeyPress(e);
            surface.Click += (s, e) => OnClick(e);
            surface.DoubleClick += (s, e) => OnDoubleClick(e);
            surface.MouseClick += (s, e) => OnMouseClick(e);
            surface.MouseDoubleClick += (s, e) => OnMouseDoubleClick(e);
            surface.MouseDown += (s, e) => OnMouseDown(e);
            surface.MouseUp += OnSurfaceMouseUp;
            surface.MouseMove += (s, e) => OnMouseMove(e);
            surface.MouseEnter += (s, e) => OnMouseEnter(e);
            surface.MouseLeave += (s, e) => OnMouseLeave(e);
            surface.GotFocus += (s, e) => OnGotFocus(e);
            surface.LostFocus += (s, e) => OnLostFocus(e);
            surface.ColumnWidthChanged += (s, e) => { if (syncing == 0 && e.Column.Tag is TreeListColumn c) { syncing++; try { c.Width = e.Column.Width; } finally { syncing--; } } };
            surface.PostValue = PostEditorValue;
            OptionsView.Changed = ApplyOptions;
            OptionsSelection.Changed = ApplyOptions;
            Size = new Size(400, 200);
            ApplyOptions();
        }

        // ---------- properties ----------
        public TreeListColumnCollection Columns { get; }
        public TreeListNodes Nodes { get; }
        public TreeListBandCollection Bands { get; }
        public TreeListMultiSelection Selection { get; }
        public TreeListNodesIterator NodesIterator { get; }
        public TreeListOptionsView OptionsView { get; } = new TreeListOptionsView();
        public TreeListOptionsBehavior OptionsBehavior { get; } = new TreeListOptionsBehavior();
        public TreeListOptionsSelection OptionsSelection { get; } = new TreeListOptionsSelection();
        public TreeListOptionsCustomization OptionsCustomization { get; } = new TreeListOptionsCustomization();
        public TreeListOptionsFilter OptionsFilter { get; } = new TreeListOptionsFilter();
        public TreeListOptionsMenu OptionsMenu { get; } = new TreeListOptionsMenu();
        public TreeListOptionsFind OptionsFind { get; } = new TreeListOptionsFind();
        public TreeListOptionsPrint OptionsPrint { get; } = new TreeListOptionsPrint();
        public TreeListOptionsClipboard OptionsClipboard { get; } = new TreeListOptionsClipboard();
        public TreeListOptionsNavigation OptionsNavigation { get; } = new TreeListOptionsNavigation();
        public TreeListAppearanceCollection Appearance { get; } = new TreeListAppearanceCollection();
        public TreeListAppearanceCollection AppearancePrint { get; } = new TreeListAppearanceCollection();
        public BorderStyles BorderStyle { get; set; }
        public ScrollVisibility HorzScrollVisibility { get; set; }
        public ScrollVisibility VertScrollVisibility { get; set; }
        public LineStyle TreeLineStyle { get; set; }
        public TreeListViewStyle ViewStyle { get; set; }
        public int TreeLevelWidth { get; set; } = Indent;
        public int FixedLineWidth { get; set; } = 2;
        public int MinWidth { get; set; }
        public int RowHeight { get => rowHeight; set { rowHeight = value; ApplyOptions(); } }
        public int IndicatorWidth { get => indicatorWidth; set { indicatorWidth = value; ApplyOptions(); } }
        public Rectangle CustomizationFormBounds { get; set; }
        public object SelectImageList { get; set; }
        public object StateImageList { get; set; }
        public object ColumnsImageList { get; set; }
        public string KeyFieldName { get; set; } = "ID";
        public string ParentFieldName { get; set; } = "ParentID";
        public string ImageIndexFieldName { get; set; } = "ImageIndex";
        public string CheckBoxFieldName { get; set; } = "";
        public object RootValue { get; set; } = 0;
        public string DataMember { get; set; } = "";
        public bool IsUnboundMode => dataSource == null;
        public int AllNodesCount => GetNodeList().Count;
        public int VisibleNodesCount => visible.Count;
        public TreeListColumn TreeColumn => DisplayColumns().FirstOrDefault();
        public BaseEdit ActiveEditor => surface.Editor;
        public object EditingValue { get => surface.Editor?.EditValue; set { if (surface.Editor != null) surface.Editor.EditValue = value; } }
        public bool IsLoading => updateLock > 0;
        public int TopVisibleNodeIndex { get => surface.FirstDisplayedScrollingRowIndex; set { if (value >= 0 && value < surface.RowCount) surface.FirstDisplayedScrollingRowIndex = value; } }

        // ---------- events ----------
        public event NodeEventHandler AfterCheckNode;
        public event CheckNodeEventHandler BeforeCheckNode;
        public event FocusedNodeChangedEventHandler FocusedNodeChanged;
        public event BeforeFocusNodeEventHandler BeforeFocusNode;
        public event NodeEventHandler AfterFocusNode;
        public event BeforeExpandEventHandler BeforeExpand;
        public event NodeEventHandler AfterExpand;
        public event BeforeCollapseEventHandler BeforeCollapse;
        public event NodeEventHandler AfterCollapse;
        public event CellValueChangedEventHandler CellValueChanged;
        public event CellValueChangedEventHandler CellValueChanging;
        public event CancelEventHandler ShowingEditor;
        public event EventHandler ShownEditor;
        public event EventHandler HiddenEditor;
        public event BaseContainerValidateEditorEventHandler ValidatingEditor;
        public event InvalidValueExceptionEventHandler InvalidValueException;
        public event CustomDrawNodeCellEventHandler CustomDrawNodeCell;
        public event CustomDrawNodeIndicatorEventHandler CustomDrawNodeIndicator;
        public event CustomDrawColumnHeaderEventHandler CustomDrawColumnHeader;
        public event GetCustomNodeCellStyleEventHandler NodeCellStyle;
        public event GetCustomNodeCellEditEventHandler CustomNodeCellEdit;
        public event GetCustomNodeCellEditEventHandler CustomNodeCellEditForEditing;
        public event CalcNodeHeightEventHandler CalcNodeHeight;
        public event CustomColumnDisplayTextEventHandler CustomColumnDisplayText;
        public event RowCellClickEventHandler RowCellClick;
        public event RowClickEventHandler RowClick;
        public event EventHandler SelectionChanged;
        public event ColumnChangedEventHandler ColumnChanged;
        public event FilterPopupExcelQueryFilterCriteriaEventHandler FilterPopupExcelQueryFilterCriteria;
        public event CompareNodeValuesEventHandler CompareNodeValues;
        public event PopupMenuShowingEventHandler PopupMenuShowing;
        public event NodeEventHandler NodeChanged;
        public event EventHandler DataSourceChanged;
        /// <summary>Raised once, when the control is first created on its form.</summary>
        public event EventHandler Load;
        protected override void OnCreateControl() { base.OnCreateControl(); Load?.Invoke(this, EventArgs.Empty); }

        // ---------- update batching ----------
        public void BeginUpdate() => updateLock++;
        public void EndUpdate() { if (updateLock > 0 && --updateLock == 0) { LayoutChanged(); } }
        public void CancelUpdate() { if (updateLock > 0) updateLock--; }
        public void BeginUnboundLoad() => BeginUpdate();
        public void EndUnboundLoad() => EndUpdate();
        public void LockReloadNodes() => BeginUpdate();
        public void UnlockReloadNodes() => EndUpdate();
        public override void BeginInit() => BeginUpdate();
        public override void EndInit() { EndUpdate(); if (dataSource != null) RefreshDataSource(); }
        public void ForceInitialize() { }
        internal void OnColumnsChanged() { if (syncing == 0) LayoutChanged(); }
        internal void OnStructureChanged() { structureDirty = true; if (updateLock == 0) RebuildRows(); }
        internal void OnNodeChanged(TreeListNode n) { if (updateLock == 0) surface.Invalidate(); NodeChanged?.Invoke(this, new NodeEventArgs(n)); }
        internal void OnSortChanged() => OnStructureChanged();
        public new void Invalidate() => surface.Invalidate();
        public void RefreshNode(TreeListNode node) => surface.Invalidate();
        public void RefreshCell(TreeListNode node, TreeListColumn column) => surface.Invalidate();
        public void InvalidateNode(TreeListNode node) => surface.Invalidate();
        public void InvalidateNodes() => surface.Invalidate();
        public override void Refresh() { base.Refresh(); surface.Invalidate(); }

        void ApplyOptions()
        {
            surface.RowHeadersVisible = OptionsView.ShowIndicator;
            if (indicatorWidth > 0) surface.RowHeadersWidth = Math.Max(4, indicatorWidth);
            surface.ColumnHeadersVisible = OptionsView.ShowColumns;
            surface.MultiSelect = OptionsSelection.MultiSelect;
            if (rowHeight > 0) surface.RowTemplate.Height = rowHeight;
        }
        List<TreeListColumn> DisplayColumns() => Columns.Where(c => c.Visible).OrderBy(c => c.VisibleIndex).ThenBy(c => Columns.IndexOf(c)).ToList();
        /// <summary>Rebuilds the columns of the surface, then the rows.</summary>
        public void LayoutChanged()
        {
            if (updateLock > 0) return;
            CloseEditor();
            syncing++;
            try
            {
                ApplyOptions();
                surface.SuspendLayout();
                surface.Rows.Clear();
                surface.Columns.Clear();
                foreach (var c in DisplayColumns())
                {
                    var dc = new DataGridViewTextBoxColumn
                    {
                        Name = string.IsNullOrEmpty(c.Name) ? c.FieldName : c.Name,
                        HeaderText = c.OptionsColumn.ShowCaption ? c.GetCaption() : "",
                        Width = Math.Max(5, c.Width), Tag = c, SortMode = DataGridViewColumnSortMode.Programmatic,
                        Resizable = c.OptionsColumn.AllowSize && !c.OptionsColumn.FixedWidth ? DataGridViewTriState.True : DataGridViewTriState.False,
                        ValueType = typeof(string),
                    };
                    GridSurface.ApplyAppearance(dc.HeaderCell.Style, Appearance.HeaderPanel);
                    GridSurface.ApplyAppearance(dc.HeaderCell.Style, c.AppearanceHeader);
                    GridSurface.ApplyAppearance(dc.DefaultCellStyle, Appearance.Row);
                    GridSurface.ApplyAppearance(dc.DefaultCellStyle, c.AppearanceCell);
                    surface.Columns.Add(dc);
                }
                surface.AutoSizeColumnsMode = OptionsView.AutoWidth && surface.ColumnCount > 0 ? DataGridViewAutoSizeColumnsMode.Fill : DataGridViewAutoSizeColumnsMode.None;
                if (OptionsView.AutoWidth) foreach (DataGridViewColumn dc in surface.Columns) dc.FillWeight = Math.Max(1, dc.Width);
                surface.ResumeLayout();
            }
            finally { syncing--; }
            RebuildRows();
        }
        /// <summary>The shown nodes: expanded branches, sorted, filtered by the find text.</summary>
        void RebuildRows()
        {
            if (updateLock > 0) { structureDirty = true; return; }
            structureDirty = false;
            CloseEditor();
            visible.Clear();
            Flatten(Nodes, findText.Length > 0);
            syncing++;
            try
            {
                surface.RowCount = 0;
                if (visible.Count > 0 && surface.ColumnCount > 0) surface.RowCount = visible.Count;
                if (CalcNodeHeight != null)
                    for (int i = 0; i < visible.Count && i < surface.RowCount; i++)
                    {
                        var e = new CalcNodeHeightEventArgs(visible[i], surface.RowTemplate.Height);
                        CalcNodeHeight(this, e);
                        if (e.NodeHeight > 0 && e.NodeHeight != surface.RowTemplate.Height) surface.Rows[i].Height = e.NodeHeight;
                    }
            }
            finally { syncing--; }
            if (focusedNode != null && !NodeExists(focusedNode)) SetFocusedNodeCore(null, false);
            if (focusedNode == null && visible.Count > 0) SetFocusedNodeCore(visible[0], false);
            else SyncFocusToSurface();
            surface.Invalidate();
        }
        bool NodeExists(TreeListNode n) { for (var x = n; x != null; x = x.ParentNode) if (x.ParentNode == null) return Nodes.Contains(x); return false; }
        void Flatten(TreeListNodes nodes, bool filtering)
        {
            foreach (var n in Sorted(nodes))
            {
                if (!n.Visible) continue;
                if (filtering && !MatchesBranch(n)) continue;
                visible.Add(n);
                if ((n.Expanded || filtering) && n.HasChildren) Flatten(n.Nodes, filtering);
            }
        }
        bool MatchesBranch(TreeListNode n)
        {
            foreach (var c in Columns) if (c.Visible && (GetNodeDisplayText(n, c) ?? "").IndexOf(findText, StringComparison.CurrentCultureIgnoreCase) >= 0) return true;
            return n.Nodes.Any(MatchesBranch);
        }
        IEnumerable<TreeListNode> Sorted(TreeListNodes nodes)
        {
            var sorts = Columns.Where(c => c.SortOrder != SortOrder.None).OrderBy(c => c.SortIndex).ToList();
            if (sorts.Count == 0) return nodes.ToList();
            return nodes.OrderBy(n => n, Comparer<TreeListNode>.Create((a, b) =>
            {
                foreach (var c in sorts)
                {
                    object va = a.GetValue(c), vb = b.GetValue(c);
                    int r;
                    if (CompareNodeValues != null) { var e = new CompareNodeValuesEventArgs(a, b, va, vb, c, c.SortOrder); CompareNodeValues(this, e); r = e.Result; }
                    else r = Compare(va, vb);
                    if (r != 0) return c.SortOrder == SortOrder.Descending ? -r : r;
                }
                return a.Index.CompareTo(b.Index);
            })).ToList();
        }
        static int Compare(object a, object b)
        {
            bool na = a == null || a is DBNull, nb = b == null || b is DBNull;
            if (na || nb) return na == nb ? 0 : na ? -1 : 1;
            if (a.GetType() == b.GetType() && a is IComparable ca) return ca.CompareTo(b);
            if (double.TryParse(Convert.ToString(a), out var da) && double.TryParse(Convert.ToString(b), out var db)) return da.CompareTo(db);
            return string.Compare(Convert.ToString(a), Convert.ToString(b), StringComparison.CurrentCulture);
        }
        public void ApplyFindFilter(string filterText) { findText = filterText ?? ""; RebuildRows(); }
        public void ClearFindFilter() => ApplyFindFilter("");
        public string FindFilterText { get => findText; set => ApplyFindFilter(value); }

        // ---------- nodes ----------
        /// <summary>Adds a node under parentNode (Nothing: a root node); nodeData holds the column values in column order.</summary>
        public TreeListNode AppendNode(object nodeData, TreeListNode parentNode) => AppendNode(nodeData, parentNode, null);
        public TreeListNode AppendNode(object nodeData, TreeListNode parentNode, object tag)
        {
            var owner = parentNode?.Nodes ?? Nodes;
            var n = new TreeListNode(nextId++, owner) { Tag = tag };
            n.treeList = this;
            if (nodeData is object[] a) { for (int i = 0; i < a.Length; i++) n.values[i < Columns.Count ? (object)Columns[i] : i] = a[i]; }
            else if (nodeData is DataRow dr) { foreach (DataColumn dc in dr.Table.Columns) n.values[dc.ColumnName.ToLowerInvariant()] = dr[dc]; n.record = dr; }
            else if (nodeData != null) n.record = nodeData;
            owner.AddCore(n);
            OnStructureChanged();
            return n;
        }
        /// <summary>Adds a node under the node with this id (-1, or an id no node has: a root node).</summary>
        public TreeListNode AppendNode(object nodeData, int parentNodeId) => AppendNode(nodeData, parentNodeId < 0 ? null : FindNodeByID(parentNodeId), null);
        public TreeListNode AppendNode(object nodeData, int parentNodeId, object tag) => AppendNode(nodeData, parentNodeId < 0 ? null : FindNodeByID(parentNodeId), tag);
        public TreeListNode AppendNode(object nodeData, int parentNodeId, CheckState checkState, object tag) { var n = AppendNode(nodeData, parentNodeId, tag); n.CheckState = checkState; return n; }
        public TreeListNode AppendNode(object nodeData, TreeListNode parentNode, CheckState checkState, object tag) { var n = AppendNode(nodeData, parentNode, tag); n.CheckState = checkState; return n; }
        public TreeListNode AppendNode(object nodeData, int parentNodeId, int imageIndex, int selectImageIndex, int stateImageIndex)
        { var n = AppendNode(nodeData, parentNodeId); n.ImageIndex = imageIndex; n.SelectImageIndex = selectImageIndex; n.StateImageIndex = stateImageIndex; return n; }
        public TreeListNode AppendNode(object nodeData, TreeListNode parentNode, int imageIndex, int selectImageIndex, int stateImageIndex, CheckState checkState)
        { var n = AppendNode(nodeData, parentNode); n.ImageIndex = imageIndex; n.SelectImageIndex = selectImageIndex; n.StateImageIndex = stateImageIndex; n.CheckState = checkState; return n; }
        /// <summary>Removes a node and its children.</summary>
        public void DeleteNode(TreeListNode node)
        {
            if (node?.Owner == null) return;
            CloseEditor();
            if (focusedNode != null && (focusedNode == node || focusedNode.HasAsParent(node))) { var next = node.NextNode ?? node.PrevNode ?? node.ParentNode; focusedNode = null; pendingFocus = next; }
            UnselectBranch(node);
            node.Owner.RemoveCore(node);
            if (node.record is DataRowView drv && dataSource != null) { }
            OnStructureChanged();
            if (pendingFocus != null && updateLock == 0) { var p = pendingFocus; pendingFocus = null; FocusedNode = p; }
        }
        TreeListNode pendingFocus;
        void UnselectBranch(TreeListNode n) { Selection.list.Remove(n); foreach (var c in n.Nodes) UnselectBranch(c); }
        public void DeleteSelectedNodes() { BeginUpdate(); try { foreach (var n in Selection.ToList()) DeleteNode(n); } finally { EndUpdate(); } }
        public void ClearNodes()
        {
            CloseEditor();
            Nodes.Items.Clear();
            Selection.list.Clear();
            var old = focusedNode; focusedNode = null;
            nextId = 0;
            OnStructureChanged();
            if (old != null) FocusedNodeChanged?.Invoke(this, new FocusedNodeChangedEventArgs(old, null));
        }
        public TreeListNode FindNodeByID(int nodeId) => GetNodeList().FirstOrDefault(n => n.Id == nodeId);
        /// <summary>The node whose KeyFieldName value equals keyId.</summary>
        public TreeListNode FindNodeByKeyID(object keyId) => GetNodeList().FirstOrDefault(n => ValueEquals(GetNodeValue(n, KeyFieldName), keyId));
        public TreeListNode FindNodeByFieldValue(string fieldName, object value) => GetNodeList().FirstOrDefault(n => ValueEquals(GetNodeValue(n, fieldName), value));
        static bool ValueEquals(object a, object b) => Equals(a, b) || (a != null && b != null && Convert.ToString(a) == Convert.ToString(b));
        /// <summary>Every node, parents before children.</summary>
        public List<TreeListNode> GetNodeList() { var r = new List<TreeListNode>(); Collect(Nodes, r); return r; }
        static void Collect(TreeListNodes nodes, List<TreeListNode> r) { foreach (var n in nodes) { r.Add(n); Collect(n.Nodes, r); } }
        public List<TreeListNode> GetAllCheckedNodes() => GetNodeList().Where(n => n.CheckState == CheckState.Checked).ToList();
        public TreeListNode GetNodeByVisibleIndex(int visibleIndex) => visibleIndex >= 0 && visibleIndex < visible.Count ? visible[visibleIndex] : null;
        public int GetVisibleIndexByNode(TreeListNode node) => visible.IndexOf(node);
        public int GetNodeIndex(TreeListNode node) => node?.Owner?.IndexOf(node) ?? -1;
        public void SetNodeIndex(TreeListNode node, int index)
        {
            var owner = node?.Owner; if (owner == null) return;
            owner.RemoveCore(node); owner.InsertCore(index, node); OnStructureChanged();
        }
        public TreeListNode MoveNode(TreeListNode sourceNode, TreeListNode destinationNode)
        {
            sourceNode.Owner?.RemoveCore(sourceNode);
            (destinationNode?.Nodes ?? Nodes).AddCore(sourceNode);
            OnStructureChanged();
            return sourceNode;
        }
        public TreeListNode GetNextVisible(TreeListNode node, int step) { int i = visible.IndexOf(node) + step; return i >= 0 && i < visible.Count ? visible[i] : null; }
        public void CheckAll() { BeginUpdate(); try { foreach (var n in GetNodeList()) n.CheckState = CheckState.Checked; } finally { EndUpdate(); } }
        public void UncheckAll() { BeginUpdate(); try { foreach (var n in GetNodeList()) n.CheckState = CheckState.Unchecked; } finally { EndUpdate(); } }
        public void SetNodeCheckState(TreeListNode node, CheckState state) => SetNodeCheckState(node, state, false);
        public void SetNodeCheckState(TreeListNode node, CheckState state, bool recursive)
        {
            node.CheckState = state;
            if (recursive) { foreach (var c in node.Nodes) SetNodeCheckState(c, state, true); UpdateParentsCheck(node); }
        }

        // ---------- expand / collapse ----------
        internal void ExpandNode(TreeListNode n)
        {
            var e = new BeforeExpandEventArgs(n);
            BeforeExpand?.Invoke(this, e);
            if (!e.CanExpand) return;
            n.SetExpandedCore(true);
            OnStructureChanged();
            AfterExpand?.Invoke(this, new NodeEventArgs(n));
        }
        internal void CollapseNode(TreeListNode n)
        {
            var e = new BeforeCollapseEventArgs(n);
            BeforeCollapse?.Invoke(this, e);
            if (!e.CanCollapse) return;
            n.SetExpandedCore(false);
            if (focusedNode != null && focusedNode.HasAsParent(n)) SetFocusedNodeCore(n, false);
            OnStructureChanged();
            AfterCollapse?.Invoke(this, new NodeEventArgs(n));
        }
        public void ExpandAll() { BeginUpdate(); try { foreach (var n in GetNodeList()) if (n.HasChildren) n.Expanded = true; } finally { EndUpdate(); } }
        public void CollapseAll() { BeginUpdate(); try { foreach (var n in GetNodeList()) n.Expanded = false; } finally { EndUpdate(); } }
        public void ExpandToLevel(int level) { BeginUpdate(); try { foreach (var n in GetNodeList()) n.Expanded = n.Level < level; } finally { EndUpdate(); } }
        public void CollapseToLevel(int level) => ExpandToLevel(level);

        // ---------- values ----------
        internal TreeListColumn ResolveColumn(object columnId)
        {
            if (columnId is TreeListColumn c) return c;
            if (columnId is string s) return Columns.ColumnByFieldName(s) ?? Columns.ColumnByName(s);
            if (columnId is int i) return i >= 0 && i < Columns.Count ? Columns[i] : null;
            if (columnId is IConvertible && !(columnId is string)) { int k = Convert.ToInt32(columnId); return k >= 0 && k < Columns.Count ? Columns[k] : null; }
            return null;
        }
        /// <summary>A node's value for a column: from its data record in bound mode, else from the node.</summary>
        internal object GetNodeValue(TreeListNode n, object columnId)
        {
            var c = ResolveColumn(columnId);
            string field = c?.FieldName ?? columnId as string;
            if (n.record != null && props != null && !string.IsNullOrEmpty(field))
            {
                var p = props.Find(field, true);
                if (p != null) return p.GetValue(n.record);
            }
            if (c != null && n.values.TryGetValue(c, out var v)) return v;
            if (c != null) { int i = Columns.IndexOf(c); if (n.values.TryGetValue(i, out v)) return v; }
            if (field != null && n.values.TryGetValue(field.ToLowerInvariant(), out v)) return v;
            if (columnId is int k && n.values.TryGetValue(k, out v)) return v;
            return null;
        }
        internal void SetNodeValue(TreeListNode n, object columnId, object value, bool byUser)
        {
            var c = ResolveColumn(columnId);
            string field = c?.FieldName ?? columnId as string;
            bool written = false;
            if (n.record != null && props != null && !string.IsNullOrEmpty(field))
            {
                var p = props.Find(field, true);
                if (p != null)
                {
                    if (n.record is DataRowView drv) drv.Row[p.Name] = ConvertTo(value, p.PropertyType) ?? DBNull.Value;
                    else if (!p.IsReadOnly) p.SetValue(n.record, ConvertTo(value, p.PropertyType));
                    written = true;
                }
            }
            if (!written)
            {
                if (c != null) { n.values.Remove(Columns.IndexOf(c)); n.values[c] = value; }
                else n.values[TreeListNode.Key(columnId)] = value;
            }
            surface.Invalidate();
            if (c != null) CellValueChanged?.Invoke(this, new CellValueChangedEventArgs(c, n, GetNodeValue(n, c)) { ChangedByUser = byUser });
        }
        static object ConvertTo(object value, Type type)
        {
            var t = Nullable.GetUnderlyingType(type) ?? type;
            if (value == null || value is DBNull) return null;
            if (t.IsInstanceOfType(value) || t == typeof(object)) return value;
            if (value is string s && s.Trim().Length == 0 && t != typeof(string)) return null;
            try { return value is IConvertible ? Convert.ChangeType(value, t) : value; } catch (Exception ex) when (ex is FormatException || ex is InvalidCastException || ex is OverflowException) { return value; }
        }
        internal string GetNodeDisplayText(TreeListNode n, object columnId)
        {
            var c = ResolveColumn(columnId);
            object v = GetNodeValue(n, columnId);
            string text;
            if (c == null) return v == null || v is DBNull ? "" : Convert.ToString(v);
            var item = GetEditorFor(n, c, false);
            if (!string.IsNullOrEmpty(c.Format.FormatString)) text = c.Format.GetDisplayText(v);
            else if (item != null && !(item is RepositoryItemCheckEdit)) text = item.GetDisplayText(v);
            else text = v == null || v is DBNull || v is bool || v is Image ? "" : Convert.ToString(v);
            if (CustomColumnDisplayText != null) { var e = new CustomColumnDisplayTextEventArgs(n, c, v, text); CustomColumnDisplayText(this, e); text = e.DisplayText; }
            return text;
        }
        /// <summary>The data record (a DataRowView for a table) that a bound node shows.</summary>
        public object GetDataRecordByNode(TreeListNode node) => node?.record;
        public TreeListNode GetNodeByDataRecord(object record) => GetNodeList().FirstOrDefault(n => Equals(n.record, record));
        public object GetFocusedRow() => focusedNode?.record;
        public object GetFocusedRowCellValue(object columnId) => focusedNode?.GetValue(columnId);
        public object FocusedValue { get => focusedNode != null && focusedColumn != null ? focusedNode.GetValue(focusedColumn) : null; set { if (focusedNode != null && focusedColumn != null) focusedNode.SetValue(focusedColumn, value); } }
        public string GetFocusedDisplayText() => focusedNode != null && focusedColumn != null ? focusedNode.GetDisplayText(focusedColumn) : "";
        public object GetRowCellValue(TreeListNode node, TreeListColumn column) => node?.GetValue(column);
        public void SetRowCellValue(TreeListNode node, TreeListColumn column, object value) => node?.SetValue(column, value);
        public string GetRowCellDisplayText(TreeListNode node, TreeListColumn column) => node?.GetDisplayText(column) ?? "";

        // ---------- data source ----------
        [AttributeProvider(typeof(IListSource))]
        public object DataSource
        {
            get => dataSource;
            set { dataSource = value; RefreshDataSource(); DataSourceChanged?.Invoke(this, EventArgs.Empty); }
        }
        /// <summary>Builds the nodes from the data source: a record is the child of the record whose KeyFieldName equals its ParentFieldName.</summary>
        public void RefreshDataSource()
        {
            if (bindingList != null) bindingList.ListChanged -= OnListChanged;
            list = null; props = null; bindingList = null;
            if (dataSource == null) { if (Nodes.Count > 0 && Nodes.FirstOrDefault()?.record != null) ClearNodes(); return; }
            try { list = ListBindingHelper.GetList(dataSource, DataMember) as IList; } catch (ArgumentException) { }
            if (list == null && dataSource is IEnumerable en && !(dataSource is string)) list = en.Cast<object>().ToList();
            if (list == null) return;
            props = ListBindingHelper.GetListItemProperties(list);
            bindingList = list as IBindingList;
            if (bindingList != null) bindingList.ListChanged += OnListChanged;
            if (Columns.Count == 0 && OptionsBehavior.AutoPopulateColumns) PopulateColumns();
            var expandedKeys = new HashSet<string>(GetNodeList().Where(n => n.Expanded && n.record != null).Select(n => Convert.ToString(KeyOf(n.record))));
            var checkedKeys = GetNodeList().Where(n => n.record != null).ToDictionary(n => Convert.ToString(KeyOf(n.record)) + "#" + n.Id, n => n.CheckState);
            object focusedKey = focusedNode?.record != null ? KeyOf(focusedNode.record) : null;
            BeginUpdate();
            try
            {
                Nodes.Items.Clear(); Selection.list.Clear(); focusedNode = null; nextId = 0;
                var keyP = props.Find(KeyFieldName, true);
                var parentP = props.Find(ParentFieldName, true);
                var byKey = new Dictionary<string, TreeListNode>();
                var created = new List<TreeListNode>();
                for (int i = 0; i < list.Count; i++)
                {
                    var n = new TreeListNode(i, Nodes) { };
                    n.treeList = this; n.record = list[i];
                    created.Add(n);
                    if (keyP != null) { var k = Convert.ToString(keyP.GetValue(list[i])); if (!byKey.ContainsKey(k)) byKey[k] = n; }
                }
                nextId = list.Count;
                foreach (var n in created)
                {
                    TreeListNode parent = null;
                    if (keyP != null && parentP != null)
                    {
                        var pv = parentP.GetValue(n.record);
                        if (pv != null && !(pv is DBNull) && byKey.TryGetValue(Convert.ToString(pv), out var p) && p != n) parent = p;
                    }
                    (parent?.Nodes ?? Nodes).AddCore(n);
                    if (expandedKeys.Contains(Convert.ToString(KeyOf(n.record)))) n.SetExpandedCore(true);
                }
            }
            finally { updateLock--; }
            LayoutChanged();
            TreeListNode f = focusedKey != null ? FindNodeByKeyID(focusedKey) : null;
            SetFocusedNodeCore(f ?? visible.FirstOrDefault(), true);
        }
        object KeyOf(object record) { var p = props?.Find(KeyFieldName, true); return p != null ? p.GetValue(record) : record; }
        void OnListChanged(object sender, ListChangedEventArgs e)
        {
            if (e.ListChangedType == ListChangedType.ItemChanged) { surface.Invalidate(); return; }
            if (updateLock == 0) RefreshDataSource();
        }
        public void PopulateColumns()
        {
            if (props == null) return;
            BeginUpdate();
            try { foreach (PropertyDescriptor p in props) { var c = Columns.AddField(p.Name); c.Caption = p.DisplayName; c.Visible = true; } }
            finally { EndUpdate(); }
        }

        // ---------- focus and selection ----------
        public TreeListNode FocusedNode
        {
            get => focusedNode;
            set => SetFocusedNodeCore(value, false);
        }
        public void SetFocusedNode(TreeListNode node) => FocusedNode = node;
        void SetFocusedNodeCore(TreeListNode node, bool force)
        {
            if (node == focusedNode && !force) { SyncFocusToSurface(); return; }
            var old = focusedNode;
            if (node != old)
            {
                var b = new BeforeFocusNodeEventArgs(old, node);
                BeforeFocusNode?.Invoke(this, b);
                if (!b.CanFocus) { SyncFocusToSurface(); return; }
            }
            CloseEditor();
            if (node != null) { bool changed = false; for (var p = node.ParentNode; p != null; p = p.ParentNode) if (!p.Expanded) { p.SetExpandedCore(true); changed = true; } if (changed) { focusedNode = node; RebuildRows(); } }
            focusedNode = node;
            if (!OptionsSelection.MultiSelect) { Selection.list.Clear(); if (node != null) Selection.list.Add(node); }
            SyncFocusToSurface();
            if (node != old)
            {
                FocusedNodeChanged?.Invoke(this, new FocusedNodeChangedEventArgs(old, node));
                AfterFocusNode?.Invoke(this, new NodeEventArgs(node));
            }
        }
        public TreeListColumn FocusedColumn
        {
            get => focusedColumn;
            set { if (focusedColumn == value) return; CloseEditor(); focusedColumn = value; SyncFocusToSurface(); }
        }
        void SyncFocusToSurface()
        {
            if (syncing > 0) return;
            syncing++;
            try
            {
                int r = focusedNode != null ? visible.IndexOf(focusedNode) : -1;
                if (r >= 0 && r < surface.RowCount && surface.ColumnCount > 0)
                {
                    int ci = focusedColumn != null ? SurfaceIndexOf(focusedColumn) : -1;
                    if (ci < 0) ci = surface.CurrentCell?.ColumnIndex ?? 0;
                    var keep = OptionsSelection.MultiSelect ? Selection.ToList() : null;
                    surface.CurrentCell = surface[Math.Max(0, Math.Min(ci, surface.ColumnCount - 1)), r];
                    if (keep != null) { surface.ClearSelection(); foreach (var n in keep) { int i = visible.IndexOf(n); if (i >= 0 && i < surface.RowCount) surface.Rows[i].Selected = true; } }
                }
            }
            catch (InvalidOperationException) { }
            finally { syncing--; }
        }
        void OnSurfaceCurrentCellChanged(object sender, EventArgs e)
        {
            if (syncing > 0 || surface.CurrentCell == null) return;
            syncing++;
            try { focusedColumn = ColumnAt(surface.CurrentCell.ColumnIndex); }
            finally { syncing--; }
            var n = NodeAt(surface.CurrentCell.RowIndex);
            if (n != focusedNode) SetFocusedNodeCore(n, false);
        }
        void OnSurfaceSelectionChanged(object sender, EventArgs e)
        {
            if (syncing > 0 || !OptionsSelection.MultiSelect) return;
            Selection.list.Clear();
            foreach (DataGridViewRow r in surface.SelectedRows) { var n = NodeAt(r.Index); if (n != null) Selection.list.Add(n); }
            Selection.list.Sort((a, b) => visible.IndexOf(a).CompareTo(visible.IndexOf(b)));
            SelectionChanged?.Invoke(this, EventArgs.Empty);
        }
        public void SelectNode(TreeListNode node)
        {
            if (node == null || Selection.list.Contains(node)) return;
            if (!OptionsSelection.MultiSelect) { FocusedNode = node; return; }
            Selection.list.Add(node);
            int i = visible.IndexOf(node);
            syncing++; try { if (i >= 0 && i < surface.RowCount) surface.Rows[i].Selected = true; } finally { syncing--; }
            SelectionChanged?.Invoke(this, EventArgs.Empty);
        }
        public void UnselectNode(TreeListNode node)
        {
            if (!Selection.list.Remove(node)) return;
            int i = visible.IndexOf(node);
            syncing++; try { if (i >= 0 && i < surface.RowCount) surface.Rows[i].Selected = false; } finally { syncing--; }
            SelectionChanged?.Invoke(this, EventArgs.Empty);
        }
        public void SelectNodes(TreeListNode startNode, TreeListNode endNode)
        {
            int a = visible.IndexOf(startNode), b = visible.IndexOf(endNode);
            for (int i = Math.Min(a, b); i <= Math.Max(a, b); i++) if (i >= 0) SelectNode(visible[i]);
        }
        public void ClearSelection()
        {
            Selection.list.Clear();
            syncing++; try { surface.ClearSelection(); } finally { syncing--; }
            SelectionChanged?.Invoke(this, EventArgs.Empty);
        }
        public void SelectAll() { foreach (var n in visible) SelectNode(n); }
        public void MoveFirst() => FocusedNode = visible.FirstOrDefault();
        public void MoveLast() => FocusedNode = visible.LastOrDefault();
        public void MoveNext() { var n = GetNextVisible(focusedNode, 1); if (n != null) FocusedNode = n; }
        public void MovePrev() { var n = GetNextVisible(focusedNode, -1); if (n != null) FocusedNode = n; }
        public void MakeNodeVisible(TreeListNode node) { int i = visible.IndexOf(node); if (i >= 0 && i < surface.RowCount) try { surface.FirstDisplayedScrollingRowIndex = i; } catch (InvalidOperationException) { } }

        // ---------- hit test ----------
        public TreeListHitInfo CalcHitInfo(Point pt)
        {
            var hi = surface.HitTest(pt.X, pt.Y);
            var r = new TreeListHitInfo { MousePoint = pt };
            switch (hi.Type)
            {
                case DataGridViewHitTestType.Cell:
                    r.Node = NodeAt(hi.RowIndex); r.Column = ColumnAt(hi.ColumnIndex); r.HitInfoType = HitInfoType.Cell;
                    if (hi.ColumnIndex == 0 && r.Node != null)
                    {
                        var cb = surface.GetCellDisplayRectangle(0, hi.RowIndex, false);
                        if (ButtonRect(cb, r.Node).Contains(pt)) r.HitInfoType = HitInfoType.Button;
                        else if (CheckRect(cb, r.Node).Contains(pt)) r.HitInfoType = HitInfoType.NodeCheckBox;
                    }
                    break;
                case DataGridViewHitTestType.RowHeader: r.Node = NodeAt(hi.RowIndex); r.HitInfoType = HitInfoType.RowIndicator; break;
                case DataGridViewHitTestType.ColumnHeader: r.Column = ColumnAt(hi.ColumnIndex); r.HitInfoType = HitInfoType.Column; break;
                case DataGridViewHitTestType.TopLeftHeader: r.HitInfoType = HitInfoType.ColumnPanel; break;
                default: r.HitInfoType = HitInfoType.Empty; break;
            }
            return r;
        }

        // ---------- drawing ----------
        internal TreeListNode NodeAt(int row) => row >= 0 && row < visible.Count ? visible[row] : null;
        TreeListColumn ColumnAt(int i) => i >= 0 && i < surface.ColumnCount ? surface.Columns[i].Tag as TreeListColumn : null;
        int SurfaceIndexOf(TreeListColumn c) { for (int i = 0; i < surface.ColumnCount; i++) if (surface.Columns[i].Tag == c) return i; return -1; }
        int TreeOffset(TreeListNode n) => (n.Level + (OptionsView.ShowRoot || n.Level > 0 ? 1 : 0)) * TreeLevelWidth;
        Rectangle ButtonRect(Rectangle cell, TreeListNode n)
        {
            int x = cell.X + TreeOffset(n) - TreeLevelWidth;
            return new Rectangle(x + (TreeLevelWidth - 9) / 2, cell.Y + (cell.Height - 9) / 2, 9, 9);
        }
        Rectangle CheckRect(Rectangle cell, TreeListNode n)
        {
            if (!OptionsView.ShowCheckBoxes) return Rectangle.Empty;
            return new Rectangle(cell.X + TreeOffset(n) + 2, cell.Y + (cell.Height - CheckSize) / 2, CheckSize, CheckSize);
        }
        int TextIndent(TreeListNode n) => TreeOffset(n) + (OptionsView.ShowCheckBoxes ? CheckSize + 4 : 2);

        void OnCellFormatting(object sender, DataGridViewCellFormattingEventArgs e)
        {
            var n = NodeAt(e.RowIndex); var c = ColumnAt(e.ColumnIndex);
            if (n == null || c == null) return;
            if (Appearance.SelectedRow.Options.UseBackColor) e.CellStyle.SelectionBackColor = Appearance.SelectedRow.BackColor;
            if (Appearance.SelectedRow.Options.UseForeColor) e.CellStyle.SelectionForeColor = Appearance.SelectedRow.ForeColor;
            if (n == focusedNode && Appearance.FocusedRow.Options.UseBackColor) e.CellStyle.SelectionBackColor = Appearance.FocusedRow.BackColor;
            if (n == focusedNode && Appearance.FocusedRow.Options.UseForeColor) e.CellStyle.SelectionForeColor = Appearance.FocusedRow.ForeColor;
            if (e.RowIndex % 2 == 0 && OptionsView.EnableAppearanceEvenRow) GridSurface.ApplyAppearance(e.CellStyle, Appearance.EvenRow);
            if (NodeCellStyle != null)
            {
                var a = new AppearanceObject(); a.Assign(c.AppearanceCell);
                NodeCellStyle(this, new GetCustomNodeCellStyleEventArgs(c, n, a));
                GridSurface.ApplyAppearance(e.CellStyle, a);
            }
            if (e.ColumnIndex == 0) e.CellStyle.Padding = new Padding(TextIndent(n), 0, 0, 0);
        }
        void OnCellPainting(object sender, DataGridViewCellPaintingEventArgs e)
        {
            if (e.RowIndex >= 0 && e.ColumnIndex < 0) { PaintIndicator(e); return; }
            if (e.RowIndex < 0 && e.ColumnIndex >= 0) { PaintHeader(e); return; }
            var n = NodeAt(e.RowIndex); var c = ColumnAt(e.ColumnIndex);
            if (n == null || c == null) return;
            bool selected = (e.State & DataGridViewElementStates.Selected) != 0;
            object value = GetNodeValue(n, c);
            string text = System.Convert.ToString(e.FormattedValue);
            var a = new AppearanceObject(); a.Assign(c.AppearanceCell);
            a.BackColor = selected ? e.CellStyle.SelectionBackColor : e.CellStyle.BackColor;
            a.ForeColor = selected ? e.CellStyle.SelectionForeColor : e.CellStyle.ForeColor;
            a.Font = e.CellStyle.Font;
            var content = e.CellBounds;
            if (e.ColumnIndex == 0) { content.X += TextIndent(n); content.Width -= TextIndent(n); }
            if (CustomDrawNodeCell != null)
            {
                var args = new CustomDrawNodeCellEventArgs(new GraphicsCache(e.Graphics), content, a, n, c, value, text) { Focused = n == focusedNode };
                bool painted = false;
                args.defaultDraw = () => { if (!painted) { painted = true; DefaultPaint(e, n, c, value, a, args.CellText, selected); } };
                using (var b = new SolidBrush(a.BackColor.IsEmpty ? e.CellStyle.BackColor : a.BackColor)) e.Graphics.FillRectangle(b, e.CellBounds);
                if (e.ColumnIndex == 0) PaintTreePart(e, n);
                CustomDrawNodeCell(this, args);
                if (!args.Handled && !painted) DefaultPaint(e, n, c, value, a, args.CellText, selected, false);
                e.Handled = true;
                return;
            }
            DefaultPaint(e, n, c, value, a, text, selected);
        }
        void DefaultPaint(DataGridViewCellPaintingEventArgs e, TreeListNode n, TreeListColumn c, object value, AppearanceObject a, string text, bool selected, bool background = true)
        {
            var g = e.Graphics;
            if (background)
            {
                var bg = a.Options.UseBackColor && !a.BackColor.IsEmpty ? a.BackColor : selected ? e.CellStyle.SelectionBackColor : e.CellStyle.BackColor;
                using (var b = new SolidBrush(bg)) g.FillRectangle(b, e.CellBounds);
                if (e.ColumnIndex == 0) PaintTreePart(e, n);
            }
            var r = e.CellBounds;
            if (e.ColumnIndex == 0) { r.X += TextIndent(n); r.Width -= TextIndent(n); }
            var item = GetEditorFor(n, c, false);
            if (e.ColumnIndex > 0 && GridSurface.PaintSpecial(e, item, value, value is bool)) return;
            if (false) { }
            else
            {
                var fg = a.ForeColor.IsEmpty ? (selected ? e.CellStyle.SelectionForeColor : e.CellStyle.ForeColor) : a.ForeColor;
                TextRenderer.DrawText(g, text ?? "", a.Font ?? e.CellStyle.Font, Rectangle.Inflate(r, -2, 0), fg,
                    TextFormatFlags.VerticalCenter | TextFormatFlags.EndEllipsis | (a.TextOptions.HAlignment == HorzAlignment.Center ? TextFormatFlags.HorizontalCenter : a.TextOptions.HAlignment == HorzAlignment.Far ? TextFormatFlags.Right : TextFormatFlags.Left));
            }
            if (OptionsView.ShowHorzLines || OptionsView.ShowVertLines) e.Paint(e.CellBounds, DataGridViewPaintParts.Border);
            e.Handled = true;
        }
        void PaintTreePart(DataGridViewCellPaintingEventArgs e, TreeListNode n)
        {
            var g = e.Graphics;
            if (n.HasChildren && OptionsView.ShowButtons && (OptionsView.ShowRoot || n.Level > 0))
            {
                var b = ButtonRect(e.CellBounds, n);
                g.FillRectangle(Brushes.White, b);
                g.DrawRectangle(Pens.Gray, b);
                g.DrawLine(Pens.Black, b.Left + 2, b.Top + 4, b.Right - 2, b.Top + 4);
                if (!n.Expanded) g.DrawLine(Pens.Black, b.Left + 4, b.Top + 2, b.Left + 4, b.Bottom - 2);
            }
            if (OptionsView.ShowCheckBoxes)
            {
                var s = n.CheckState;
                ControlPaint.DrawCheckBox(g, CheckRect(e.CellBounds, n), s == CheckState.Checked ? ButtonState.Checked | ButtonState.Flat : s == CheckState.Indeterminate ? ButtonState.Checked | ButtonState.Inactive | ButtonState.Flat : ButtonState.Flat);
            }
        }
        void PaintIndicator(DataGridViewCellPaintingEventArgs e)
        {
            if (CustomDrawNodeIndicator == null) return;
            var args = new CustomDrawNodeIndicatorEventArgs(new GraphicsCache(e.Graphics), NodeAt(e.RowIndex), e.CellBounds) { ObjectArgs = new ObjectInfoArgs { Bounds = e.CellBounds } };
            e.Paint(e.CellBounds, DataGridViewPaintParts.All & ~DataGridViewPaintParts.ContentForeground);
            CustomDrawNodeIndicator(this, args);
            if (!args.Handled && !string.IsNullOrEmpty(args.DisplayText))
                TextRenderer.DrawText(e.Graphics, args.DisplayText, e.CellStyle.Font, e.CellBounds, SystemColors.ControlText, TextFormatFlags.HorizontalCenter | TextFormatFlags.VerticalCenter);
            e.Handled = true;
        }
        void PaintHeader(DataGridViewCellPaintingEventArgs e)
        {
            var c = ColumnAt(e.ColumnIndex);
            if (c == null || CustomDrawColumnHeader == null) return;
            var args = new CustomDrawColumnHeaderEventArgs(new GraphicsCache(e.Graphics), c, e.CellBounds, c.GetCaption()) { ObjectArgs = new ObjectInfoArgs { Bounds = e.CellBounds } };
            CustomDrawColumnHeader(this, args);
            if (args.Handled) e.Handled = true;
        }

        // ---------- mouse and keys ----------
        void OnCellMouseDown(object sender, DataGridViewCellMouseEventArgs e)
        {
            if (surface.Editor != null && (e.RowIndex != surface.EditRow || e.ColumnIndex != surface.EditCol)) CloseEditor();
            var n = NodeAt(e.RowIndex);
            if (n == null || e.ColumnIndex != 0) return;
            var cell = surface.GetCellDisplayRectangle(0, e.RowIndex, false);
            var p = new Point(cell.X + e.X, cell.Y + e.Y);
            if (n.HasChildren && Rectangle.Inflate(ButtonRect(cell, n), 3, 3).Contains(p)) { n.Expanded = !n.Expanded; suppressClick = true; return; }
            if (OptionsView.ShowCheckBoxes && Rectangle.Inflate(CheckRect(cell, n), 2, 2).Contains(p)) { ToggleCheckByUser(n); suppressClick = true; }
        }
        bool suppressClick;
        void OnCellMouseClick(object sender, DataGridViewCellMouseEventArgs e)
        {
            if (e.RowIndex < 0) return;
            var n = NodeAt(e.RowIndex); var c = ColumnAt(e.ColumnIndex);
            if (n == null) return;
            var cell = surface.GetCellDisplayRectangle(Math.Max(0, e.ColumnIndex), e.RowIndex, false);
            var me = new MouseEventArgs(e.Button, e.Clicks, cell.X + e.X, cell.Y + e.Y, 0);
            if (e.Button == MouseButtons.Right && OptionsSelection.SelectNodesOnRightClick) FocusedNode = n;
            if (c != null) RowCellClick?.Invoke(this, new RowCellClickEventArgs(me, n, c));
            RowClick?.Invoke(this, new RowClickEventArgs(me, n) { HitInfo = CalcHitInfo(me.Location) });
            if (suppressClick) { suppressClick = false; return; }
            if (e.Button != MouseButtons.Left || c == null || n != focusedNode) return;
            var item = GetEditorFor(n, c, true);
            if (item is RepositoryItemCheckEdit ci)
            {
                if (CanEdit(n, c)) { var old = GetNodeValue(n, c); var v = ci.GetValue(ci.GetCheckState(old) == CheckState.Checked ? CheckState.Unchecked : CheckState.Checked, old); if (ValidateValue(ref v)) { SetNodeValue(n, c, v, true); ci.RaiseCheckedChanged(ci.OwnerEdit ?? (object)ci); } }
                return;
            }
            if (OptionsBehavior.EditorShowMode != TreeListEditorShowMode.DoubleClick) ShowEditor();
        }
        void OnCellMouseDoubleClick(object sender, DataGridViewCellMouseEventArgs e)
        {
            var n = NodeAt(e.RowIndex);
            if (n == null) return;
            if (OptionsBehavior.EditorShowMode == TreeListEditorShowMode.DoubleClick && CanEdit(n, ColumnAt(e.ColumnIndex))) { ShowEditor(); return; }
            if (OptionsBehavior.AllowExpandOnDblClick && n.HasChildren && surface.Editor == null && !(OptionsBehavior.Editable && CanEdit(n, ColumnAt(e.ColumnIndex)))) n.Expanded = !n.Expanded;
        }
        void OnHeaderClick(object sender, DataGridViewCellMouseEventArgs e)
        {
            var c = ColumnAt(e.ColumnIndex);
            if (c == null || e.Button != MouseButtons.Left || !OptionsCustomization.AllowSort || !c.OptionsColumn.AllowSort) return;
            BeginUpdate();
            try { foreach (var o in Columns) if (o != c) o.SortOrder = SortOrder.None; c.SortOrder = c.SortOrder == SortOrder.Ascending ? SortOrder.Descending : SortOrder.Ascending; }
            finally { EndUpdate(); }
        }
        void OnSurfaceMouseUp(object sender, MouseEventArgs e)
        {
            OnMouseUp(e);
            if (e.Button != MouseButtons.Right || PopupMenuShowing == null) return;
            var menu = new DevExpress.Utils.Menu.DXPopupMenu();
            var hit = CalcHitInfo(e.Location);
            var args = new PopupMenuShowingEventArgs(menu, hit, e.Location) { MenuType = hit.InColumnPanel ? TreeListMenuType.Column : hit.InRow ? TreeListMenuType.Node : TreeListMenuType.User };
            PopupMenuShowing(this, args);
            if (args.Allow && menu.Items.Count > 0) menu.ShowPopup(surface, e.Location);
        }
        void OnSurfaceKeyDown(object sender, KeyEventArgs e)
        {
            OnKeyDown(e);
            if (e.Handled || focusedNode == null) return;
            switch (e.KeyCode)
            {
                case Keys.Space when OptionsView.ShowCheckBoxes: ToggleCheckByUser(focusedNode); e.Handled = true; break;
                case Keys.Right when focusedNode.HasChildren && !focusedNode.Expanded: focusedNode.Expanded = true; e.Handled = true; break;
                case Keys.Left when focusedNode.Expanded: focusedNode.Expanded = false; e.Handled = true; break;
                case Keys.Add: focusedNode.Expanded = true; e.Handled = true; break;
                case Keys.Subtract: focusedNode.Expanded = false; e.Handled = true; break;
                case Keys.F2: case Keys.Enter: ShowEditor(); e.Handled = true; break;
            }
        }
        /// <summary>Checks or unchecks a node as a click of the user does: BeforeCheckNode, then (recursively when
        /// AllowRecursiveNodeChecking) the new state, then AfterCheckNode.</summary>
        void ToggleCheckByUser(TreeListNode n)
        {
            var prev = n.CheckState;
            var e = new CheckNodeEventArgs(n, prev, prev == CheckState.Checked ? CheckState.Unchecked : CheckState.Checked);
            BeforeCheckNode?.Invoke(this, e);
            if (!e.CanCheck) return;
            n.CheckState = e.State;
            if (OptionsBehavior.AllowRecursiveNodeChecking)
            {
                foreach (var c in n.Nodes) SetNodeCheckState(c, e.State, true);
                UpdateParentsCheck(n);
            }
            surface.Invalidate();
            AfterCheckNode?.Invoke(this, new NodeEventArgs(n));
        }
        void UpdateParentsCheck(TreeListNode n)
        {
            for (var p = n.ParentNode; p != null; p = p.ParentNode)
            {
                bool all = p.Nodes.All(x => x.CheckState == CheckState.Checked), none = p.Nodes.All(x => x.CheckState == CheckState.Unchecked);
                p.CheckState = all ? CheckState.Checked : none ? CheckState.Unchecked : CheckState.Indeterminate;
            }
        }

        // ---------- editing ----------
        internal RepositoryItem GetEditorFor(TreeListNode n, TreeListColumn c, bool forEditing)
        {
            var item = c.ColumnEdit;
            if (CustomNodeCellEdit != null) { var e = new GetCustomNodeCellEditEventArgs(c, n, item); CustomNodeCellEdit(this, e); item = e.RepositoryItem; }
            if (forEditing && CustomNodeCellEditForEditing != null) { var e = new GetCustomNodeCellEditEventArgs(c, n, item); CustomNodeCellEditForEditing(this, e); item = e.RepositoryItem; }
            return item;
        }
        bool CanEdit(TreeListNode n, TreeListColumn c) => n != null && c != null && OptionsBehavior.Editable && c.OptionsColumn.AllowEdit && c.OptionsColumn.AllowFocus;
        /// <summary>Opens the editor of the focused cell.</summary>
        public void ShowEditor()
        {
            var n = focusedNode; var c = focusedColumn ?? ColumnAt(surface.CurrentCell?.ColumnIndex ?? -1);
            if (!CanEdit(n, c)) return;
            var ce = new CancelEventArgs();
            ShowingEditor?.Invoke(this, ce);
            if (ce.Cancel) return;
            var item = GetEditorFor(n, c, true) ?? new RepositoryItemTextEdit();
            if (item is RepositoryItemCheckEdit) return;
            int row = visible.IndexOf(n), ci = SurfaceIndexOf(c);
            if (row < 0 || ci < 0) return;
            var ed = surface.OpenEditor(row, ci, item, GetNodeValue(n, c));
            if (ed == null) return;
            if (ci == 0) { ed.Left += TextIndent(n); ed.Width = Math.Max(20, ed.Width - TextIndent(n)); }
            ed.Properties.ReadOnly = item.ReadOnly || OptionsBehavior.ReadOnly || c.OptionsColumn.ReadOnly;
            ed.EditValueChanged += (s, e) => { if (ed.IsModified) CellValueChanging?.Invoke(this, new CellValueChangedEventArgs(c, n, ed.EditValue)); };
            ShownEditor?.Invoke(this, EventArgs.Empty);
        }
        bool ValidateValue(ref object value)
        {
            var e = new BaseContainerValidateEditorEventArgs(value);
            ValidatingEditor?.Invoke(this, e);
            if (e.Valid) { value = e.Value; return true; }
            var iv = new InvalidValueExceptionEventArgs(e.ErrorText, value);
            InvalidValueException?.Invoke(this, iv);
            if (iv.ExceptionMode == ExceptionMode.DisplayError || iv.ExceptionMode == ExceptionMode.Default) MessageBox.Show(iv.ErrorText, iv.WindowCaption, MessageBoxButtons.OK, MessageBoxIcon.Error);
            return false;
        }
        bool PostEditorValue(object value)
        {
            var n = NodeAt(surface.EditRow); var c = ColumnAt(surface.EditCol);
            if (n == null || c == null || OptionsBehavior.ReadOnly || c.OptionsColumn.ReadOnly) return true;
            if (!ValidateValue(ref value)) return false;
            SetNodeValue(n, c, value, true);
            return true;
        }
        public void CloseEditor() { if (surface.Editor != null) { surface.CloseEditor(true); HiddenEditor?.Invoke(this, EventArgs.Empty); } }
        public void HideEditor() { if (surface.Editor != null) { surface.CloseEditor(false); HiddenEditor?.Invoke(this, EventArgs.Empty); } }
        public void CancelCurrentEdit() => HideEditor();
        public bool PostEditor() => surface.PostEditor();
        public void EndCurrentEdit() => CloseEditor();

        // ---------- columns ----------
        internal void BestFitColumn(TreeListColumn c) { int i = SurfaceIndexOf(c); if (i >= 0) { surface.AutoResizeColumn(i, DataGridViewAutoSizeColumnMode.AllCells); c.Width = surface.Columns[i].Width; } }
        public void BestFitColumns() { foreach (var c in Columns) if (c.Visible) BestFitColumn(c); }
        public TreeListColumn GetColumnByVisibleIndex(int visibleIndex) => DisplayColumns().ElementAtOrDefault(visibleIndex);
        public List<TreeListColumn> VisibleColumns => DisplayColumns();
        public new ContextMenuStrip ContextMenuStrip { get => base.ContextMenuStrip; set { base.ContextMenuStrip = value; surface.ContextMenuStrip = value; } }
        public override Cursor Cursor { get => base.Cursor; set { base.Cursor = value; surface.Cursor = value; } }
        protected override void OnFontChanged(EventArgs e) { base.OnFontChanged(e); surface.Font = Font; }
        public new bool Focus() => surface.Focus();
        public override bool Focused => surface.Focused || base.Focused;
    }
}
