// Stand-in for the DevExpress.XtraTreeList assembly: event arguments, enums and option groups of the tree list. Not
// served here; written from this program's callers.
using System;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using DevExpress.Utils;
using DevExpress.Utils.Drawing;
using DevExpress.XtraEditors.Repository;
using DevExpress.XtraTreeList.Columns;
using DevExpress.XtraTreeList.Nodes;

namespace DevExpress.XtraTreeList
{
    public enum ScrollVisibility { Auto, Always, Never }
    public enum LineStyle { None, Percent50, Dark, Light, Wide, Large, Solid }
    public enum TreeListViewStyle { Default, TreeList, TreeView }
    public enum TreeListEditorShowMode { Default, MouseDown, MouseUp, Click, MouseDownFocused, DoubleClick }
    public enum DrawFocusRectStyle { None, CellFocus, RowFocus, RowFullFocus }
    public enum HitInfoType { None, Empty, Row, Cell, Button, StateImage, SelectImage, Column, ColumnEdge, ColumnPanel, RowIndicator, Indicator, BehindColumn, NodeCheckBox, Band }
    public enum TreeListMenuType { Column, Footer, Node, User }
    public enum NodeCheckBoxStyle { Default, Check, Radio }

    public partial class NodeEventArgs : EventArgs
    {
        public NodeEventArgs(TreeListNode node) { Node = node; }
        public TreeListNode Node { get; }
    }
    public delegate void NodeEventHandler(object sender, NodeEventArgs e);

    public partial class FocusedNodeChangedEventArgs : NodeEventArgs
    {
        public FocusedNodeChangedEventArgs(TreeListNode oldNode, TreeListNode node) : base(node) { OldNode = oldNode; }
        public TreeListNode OldNode { get; }
    }
    public delegate void FocusedNodeChangedEventHandler(object sender, FocusedNodeChangedEventArgs e);

    public partial class BeforeFocusNodeEventArgs : FocusedNodeChangedEventArgs
    {
        public BeforeFocusNodeEventArgs(TreeListNode oldNode, TreeListNode node) : base(oldNode, node) { }
        public bool CanFocus { get; set; } = true;
    }
    public delegate void BeforeFocusNodeEventHandler(object sender, BeforeFocusNodeEventArgs e);

    public partial class BeforeExpandEventArgs : NodeEventArgs
    {
        public BeforeExpandEventArgs(TreeListNode node) : base(node) { }
        public bool CanExpand { get; set; } = true;
    }
    public delegate void BeforeExpandEventHandler(object sender, BeforeExpandEventArgs e);
    public partial class BeforeCollapseEventArgs : NodeEventArgs
    {
        public BeforeCollapseEventArgs(TreeListNode node) : base(node) { }
        public bool CanCollapse { get; set; } = true;
    }
    public delegate void BeforeCollapseEventHandler(object sender, BeforeCollapseEventArgs e);

    public partial class CheckNodeEventArgs : NodeEventArgs
    {
        public CheckNodeEventArgs(TreeListNode node, CheckState prevState, CheckState state) : base(node) { PrevState = prevState; State = state; }
        public CheckState PrevState { get; }
        public CheckState State { get; set; }
        public bool CanCheck { get; set; } = true;
    }
    public delegate void CheckNodeEventHandler(object sender, CheckNodeEventArgs e);

    public partial class CellValueChangedEventArgs : NodeEventArgs
    {
        public CellValueChangedEventArgs(TreeListColumn column, TreeListNode node, object value) : base(node) { Column = column; Value = value; }
        public TreeListColumn Column { get; }
        public object Value { get; }
        public bool ChangedByUser { get; internal set; }
    }
    public delegate void CellValueChangedEventHandler(object sender, CellValueChangedEventArgs e);

    public partial class ColumnChangedEventArgs : EventArgs
    {
        public ColumnChangedEventArgs(TreeListColumn column) { Column = column; }
        public TreeListColumn Column { get; }
    }
    public delegate void ColumnChangedEventHandler(object sender, ColumnChangedEventArgs e);

    public partial class GetCustomNodeCellEditEventArgs : NodeEventArgs
    {
        public GetCustomNodeCellEditEventArgs(TreeListColumn column, TreeListNode node, RepositoryItem item) : base(node) { Column = column; RepositoryItem = item; }
        public TreeListColumn Column { get; }
        public RepositoryItem RepositoryItem { get; set; }
    }
    public delegate void GetCustomNodeCellEditEventHandler(object sender, GetCustomNodeCellEditEventArgs e);

    public partial class GetCustomNodeCellStyleEventArgs : NodeEventArgs
    {
        public GetCustomNodeCellStyleEventArgs(TreeListColumn column, TreeListNode node, AppearanceObject appearance) : base(node) { Column = column; Appearance = appearance; }
        public TreeListColumn Column { get; }
        public AppearanceObject Appearance { get; }
    }
    public delegate void GetCustomNodeCellStyleEventHandler(object sender, GetCustomNodeCellStyleEventArgs e);

    /// <summary>A node cell about to be drawn: set CellText or Appearance, or draw it yourself and set Handled.</summary>
    public partial class CustomDrawNodeCellEventArgs : EventArgs
    {
        internal Action defaultDraw;
        public CustomDrawNodeCellEventArgs(GraphicsCache cache, Rectangle bounds, AppearanceObject appearance, TreeListNode node, TreeListColumn column, object cellValue, string cellText)
        { Cache = cache; Bounds = bounds; Appearance = appearance; Node = node; Column = column; CellValue = cellValue; CellText = cellText; }
        public GraphicsCache Cache { get; }
        public Graphics Graphics => Cache.Graphics;
        public Rectangle Bounds { get; }
        public Rectangle EditViewInfoBounds => Bounds;
        public AppearanceObject Appearance { get; }
        public TreeListNode Node { get; }
        public TreeListColumn Column { get; }
        public object CellValue { get; }
        public string CellText { get; set; }
        public bool Handled { get; set; }
        public bool Focused { get; internal set; }
        public void DefaultDraw() { defaultDraw?.Invoke(); Handled = true; }
    }
    public delegate void CustomDrawNodeCellEventHandler(object sender, CustomDrawNodeCellEventArgs e);

    public partial class CustomDrawNodeIndicatorEventArgs : EventArgs
    {
        public CustomDrawNodeIndicatorEventArgs(GraphicsCache cache, TreeListNode node, Rectangle bounds) { Cache = cache; Node = node; Bounds = bounds; }
        public GraphicsCache Cache { get; }
        public Graphics Graphics => Cache.Graphics;
        public TreeListNode Node { get; }
        public Rectangle Bounds { get; }
        public string DisplayText { get; set; } = "";
        public int ImageIndex { get; set; } = -1;
        public bool Handled { get; set; }
        public bool IsNodeIndicator => Node != null;
        /// <summary>Draws the default indicator: the stand-in has painted it before raising the event, so nothing more is drawn.</summary>
        public void DefaultDraw() { }
        public ObjectPainter Painter { get; } = new ObjectPainter();
        public ObjectInfoArgs ObjectArgs { get; internal set; }
    }
    public delegate void CustomDrawNodeIndicatorEventHandler(object sender, CustomDrawNodeIndicatorEventArgs e);

    public partial class CustomDrawColumnHeaderEventArgs : EventArgs
    {
        public CustomDrawColumnHeaderEventArgs(GraphicsCache cache, TreeListColumn column, Rectangle bounds, string caption) { Cache = cache; Column = column; Bounds = bounds; Caption = caption; }
        public GraphicsCache Cache { get; }
        public Graphics Graphics => Cache.Graphics;
        public TreeListColumn Column { get; }
        /// <summary>The kind of header: a column's, else the indicator's (the stand-in raises the event for column headers only).</summary>
        public HitInfoType ColumnType => Column != null ? HitInfoType.Column : HitInfoType.Indicator;
        public Rectangle Bounds { get; }
        public string Caption { get; set; }
        public bool Handled { get; set; }
        public AppearanceObject Appearance { get; } = new AppearanceObject();
        public ObjectPainter Painter { get; } = new ObjectPainter();
        public ObjectInfoArgs ObjectArgs { get; internal set; } = new ObjectInfoArgs();
    }
    public delegate void CustomDrawColumnHeaderEventHandler(object sender, CustomDrawColumnHeaderEventArgs e);

    public partial class CalcNodeHeightEventArgs : NodeEventArgs
    {
        public CalcNodeHeightEventArgs(TreeListNode node, int height) : base(node) { NodeHeight = height; }
        public int NodeHeight { get; set; }
    }
    public delegate void CalcNodeHeightEventHandler(object sender, CalcNodeHeightEventArgs e);

    public partial class CustomColumnDisplayTextEventArgs : EventArgs
    {
        public CustomColumnDisplayTextEventArgs(TreeListNode node, TreeListColumn column, object value, string displayText) { Node = node; Column = column; Value = value; DisplayText = displayText; }
        public TreeListNode Node { get; }
        public TreeListColumn Column { get; }
        public object Value { get; }
        public string DisplayText { get; set; }
    }
    public delegate void CustomColumnDisplayTextEventHandler(object sender, CustomColumnDisplayTextEventArgs e);

    public partial class RowCellClickEventArgs : DXMouseEventArgs
    {
        public RowCellClickEventArgs(MouseEventArgs me, TreeListNode node, TreeListColumn column) : base(me.Button, me.Clicks, me.X, me.Y, me.Delta) { Node = node; Column = column; }
        public TreeListNode Node { get; }
        public TreeListColumn Column { get; }
        public object CellValue => Node?.GetValue(Column);
    }
    public delegate void RowCellClickEventHandler(object sender, RowCellClickEventArgs e);

    public partial class RowClickEventArgs : DXMouseEventArgs
    {
        public RowClickEventArgs(MouseEventArgs me, TreeListNode node) : base(me.Button, me.Clicks, me.X, me.Y, me.Delta) { Node = node; }
        public TreeListNode Node { get; }
        public TreeListHitInfo HitInfo { get; internal set; }
    }
    public delegate void RowClickEventHandler(object sender, RowClickEventArgs e);

    public partial class PopupMenuShowingEventArgs : EventArgs
    {
        public PopupMenuShowingEventArgs(DevExpress.Utils.Menu.DXPopupMenu menu, TreeListHitInfo hitInfo, Point point) { Menu = menu; HitInfo = hitInfo; Point = point; }
        public DevExpress.Utils.Menu.DXPopupMenu Menu { get; }
        public TreeListHitInfo HitInfo { get; }
        public Point Point { get; }
        public bool Allow { get; set; } = true;
        public TreeListMenuType MenuType { get; internal set; }
    }
    public delegate void PopupMenuShowingEventHandler(object sender, PopupMenuShowingEventArgs e);

    public partial class FilterPopupExcelQueryFilterCriteriaEventArgs : EventArgs
    {
        public FilterPopupExcelQueryFilterCriteriaEventArgs(TreeListColumn column) { Column = column; }
        public TreeListColumn Column { get; }
        public object Criteria { get; set; }
    }
    public delegate void FilterPopupExcelQueryFilterCriteriaEventHandler(object sender, FilterPopupExcelQueryFilterCriteriaEventArgs e);

    public partial class CompareNodeValuesEventArgs : EventArgs
    {
        public CompareNodeValuesEventArgs(TreeListNode node1, TreeListNode node2, object value1, object value2, TreeListColumn column, SortOrder order)
        { Node1 = node1; Node2 = node2; NodeValue1 = value1; NodeValue2 = value2; Column = column; SortOrder = order; }
        public TreeListNode Node1 { get; }
        public TreeListNode Node2 { get; }
        public object NodeValue1 { get; }
        public object NodeValue2 { get; }
        public TreeListColumn Column { get; }
        public SortOrder SortOrder { get; }
        public int Result { get; set; }
    }
    public delegate void CompareNodeValuesEventHandler(object sender, CompareNodeValuesEventArgs e);

    /// <summary>What lies under a point of a tree list.</summary>
    public partial class TreeListHitInfo
    {
        public HitInfoType HitInfoType { get; internal set; }
        public TreeListNode Node { get; internal set; }
        public TreeListColumn Column { get; internal set; }
        public Point MousePoint { get; internal set; }
        public TreeListBand Band { get; internal set; }
        public bool InRow => Node != null;
        public bool InRowCell => HitInfoType == HitInfoType.Cell;
        public bool InColumn => HitInfoType == HitInfoType.Column;
        public bool InColumnPanel => HitInfoType == HitInfoType.Column || HitInfoType == HitInfoType.ColumnPanel;
        public bool InRowIndicator => HitInfoType == HitInfoType.RowIndicator;
        public bool InIndicator => HitInfoType == HitInfoType.RowIndicator;
        public bool IsValid => HitInfoType != HitInfoType.None;
    }

    public partial class TreeListOptionsView
    {
        internal Action Changed;
        bool showIndicator = true, showColumns = true, showCheckBoxes, showHorz = true, showVert = true, showRoot = true, showButtons = true;
        void C() => Changed?.Invoke();
        public bool ShowIndicator { get => showIndicator; set { showIndicator = value; C(); } }
        public bool ShowColumns { get => showColumns; set { showColumns = value; C(); } }
        public bool ShowCheckBoxes { get => showCheckBoxes; set { showCheckBoxes = value; C(); } }
        public bool ShowHorzLines { get => showHorz; set { showHorz = value; C(); } }
        public bool ShowVertLines { get => showVert; set { showVert = value; C(); } }
        public bool ShowRoot { get => showRoot; set { showRoot = value; C(); } }
        public bool ShowButtons { get => showButtons; set { showButtons = value; C(); } }
        public bool ShowFirstLines { get; set; } = true;
        public bool ShowTreeLines { get => showTreeLines != DefaultBoolean.False; set => showTreeLines = value ? DefaultBoolean.True : DefaultBoolean.False; }
        DefaultBoolean showTreeLines = DefaultBoolean.Default;
        public bool ShowHierarchyIndentationLines { get => showHier != DefaultBoolean.False; set => showHier = value ? DefaultBoolean.True : DefaultBoolean.False; }
        DefaultBoolean showHier = DefaultBoolean.Default;
        public bool ShowIndentAsRowStyle { get; set; }
        public bool ShowSummaryFooter { get; set; }
        public bool ShowBandsMode { get; set; }
        public bool AutoWidth { get; set; } = true;
        public bool AllowBandColumnsMultiRow { get; set; }
        public bool ShowAutoFilterRow { get; set; }
        public bool ShowFilterPanelMode { get; set; }
        public bool ShowPreview { get; set; }
        public bool EnableAppearanceEvenRow { get; set; }
        public bool EnableAppearanceOddRow { get; set; }
        public bool ShowFocusedFrame { get; set; } = true;
        public bool AllowHtmlDrawHeaders { get; set; }
        public DrawFocusRectStyle FocusRectStyle { get; set; }
        public NodeCheckBoxStyle CheckBoxStyle { get; set; }
        public bool ShowCaption { get; set; }
        public bool RootCheckBoxStyle { get; set; }
    }
    public partial class TreeListOptionsBehavior
    {
        public bool Editable { get; set; } = true;
        public bool ReadOnly { get; set; }
        public bool AllowRecursiveNodeChecking { get; set; }
        public bool AllowIndeterminateCheckState { get; set; }
        public bool AllowBoundCheckBoxesInVirtualMode { get; set; }
        public bool AllowExpandOnDblClick { get; set; } = true;
        public bool AllowCopyToClipboard { get; set; } = true;
        public bool AutoPopulateColumns { get; set; } = true;
        public bool AutoChangeParent { get; set; } = true;
        public bool ImmediateEditor { get; set; } = true;
        public bool ShowToolTips { get; set; } = true;
        public bool CloseEditorOnLostFocus { get; set; } = true;
        public bool PopulateServiceColumns { get; set; }
        public bool EnableFiltering { get; set; }
        public bool ExpandNodesOnFiltering { get; set; }
        public bool ExpandNodeOnDrag { get; set; }
        public bool KeepSelectedOnClick { get; set; }
        public bool SmartMouseHover { get; set; } = true;
        public bool AutoFocusNewNode { get; set; }
        public bool ResizeNodes { get; set; } = true;
        public TreeListEditorShowMode EditorShowMode { get; set; }
        public DevExpress.XtraTreeList.DragNodesMode DragNodesMode { get; set; }
        public bool AllowIncrementalSearch { get; set; }
    }
    public enum DragNodesMode { None, Single, Multiple, Standard, Advanced }
    public partial class TreeListOptionsSelection
    {
        internal Action Changed;
        bool multiSelect;
        public bool MultiSelect { get => multiSelect; set { multiSelect = value; Changed?.Invoke(); } }
        public bool EnableAppearanceFocusedCell { get; set; } = true;
        public bool EnableAppearanceFocusedRow { get; set; } = true;
        public bool InvertSelection { get; set; }
        public bool SelectNodesOnRightClick { get; set; }
        public bool UseIndicatorForSelection { get; set; }
        public bool KeepSelectedOnClick { get; set; }
        public DevExpress.XtraTreeList.TreeListMultiSelectMode MultiSelectMode { get; set; }
    }
    public enum TreeListMultiSelectMode { RowSelect, CellSelect }
    public partial class TreeListOptionsCustomization
    {
        public bool AllowColumnMoving { get; set; } = true;
        public bool AllowColumnResizing { get; set; } = true;
        public bool AllowFilter { get; set; } = true;
        public bool AllowSort { get; set; } = true;
        public bool AllowBandMoving { get; set; } = true;
        public bool AllowBandResizing { get; set; } = true;
        public bool AllowQuickHideColumns { get; set; } = true;
        public bool ShowBandsInCustomizationForm { get; set; } = true;
        public bool AllowChangeColumnParent { get; set; }
    }
    public partial class TreeListOptionsFilter
    {
        public bool AllowFilterEditor { get; set; } = true;
        public bool AllowColumnMRUFilterList { get; set; } = true;
        public bool AllowMRUFilterList { get; set; } = true;
        public DevExpress.XtraTreeList.FilterMode FilterMode { get; set; }
        public bool ShowAllValuesInFilterPopup { get; set; }
    }
    public enum FilterMode { Default, Standard, Smart, Extended, ParentBranch, EntireBranch, Matches }
    public partial class TreeListOptionsMenu { public bool EnableColumnMenu { get; set; } = true; public bool EnableFooterMenu { get; set; } = true; public bool EnableNodeMenu { get; set; } = true; public bool ShowAutoFilterRowItem { get; set; } = true; }
    public partial class TreeListOptionsFind
    {
        public bool AllowFindPanel { get; set; }
        public bool AlwaysVisible { get; set; }
        public string FindFilterColumns { get; set; } = "*";
        public bool ShowCloseButton { get; set; } = true;
        public DevExpress.XtraTreeList.FilterMode FindMode { get; set; }
    }
    public partial class TreeListOptionsPrint { public bool PrintTree { get; set; } = true; public bool PrintPageHeader { get; set; } = true; public bool AutoWidth { get; set; } = true; public bool PrintTreeButtons { get; set; } = true; }
    public partial class TreeListOptionsClipboard { public DefaultBoolean AllowCopy { get; set; } = DefaultBoolean.Default; public DefaultBoolean CopyColumnHeaders { get; set; } = DefaultBoolean.Default; }
    public partial class TreeListOptionsNavigation { public bool EnterMovesNextColumn { get; set; } public bool AutoMoveRowFocus { get; set; } = true; public bool AutoFocusNewNode { get; set; } public bool UseTabKey { get; set; } = true; }

    public partial class TreeListAppearanceCollection
    {
        public AppearanceObject Row { get; } = new AppearanceObject("Row");
        public AppearanceObject EvenRow { get; } = new AppearanceObject("EvenRow");
        public AppearanceObject OddRow { get; } = new AppearanceObject("OddRow");
        public AppearanceObject FocusedRow { get; } = new AppearanceObject("FocusedRow");
        public AppearanceObject FocusedCell { get; } = new AppearanceObject("FocusedCell");
        public AppearanceObject SelectedRow { get; } = new AppearanceObject("SelectedRow");
        public AppearanceObject HideSelectionRow { get; } = new AppearanceObject("HideSelectionRow");
        public AppearanceObject HeaderPanel { get; } = new AppearanceObject("HeaderPanel");
        public AppearanceObject Empty { get; } = new AppearanceObject("Empty");
        public AppearanceObject TreeLine { get; } = new AppearanceObject("TreeLine");
        public AppearanceObject HorzLine { get; } = new AppearanceObject("HorzLine");
        public AppearanceObject VertLine { get; } = new AppearanceObject("VertLine");
        public AppearanceObject BandPanel { get; } = new AppearanceObject("BandPanel");
        public AppearanceObject FooterPanel { get; } = new AppearanceObject("FooterPanel");
        public AppearanceObject GroupButton { get; } = new AppearanceObject("GroupButton");
        public AppearanceObject Preview { get; } = new AppearanceObject("Preview");
        public AppearanceObject Caption { get; } = new AppearanceObject("Caption");
        public AppearanceObject SelectionFrame { get; } = new AppearanceObject("SelectionFrame");
        public AppearanceObject FixedLine { get; } = new AppearanceObject("FixedLine");
    }
}
