// Stand-in for the DevExpress.XtraGrid assembly: columns, sort info, summaries and the grid control's level tree.
// Not served here; written from this program's callers.
using System;
using System.Collections;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using DevExpress.Data;
using DevExpress.Utils;
using DevExpress.XtraEditors.Repository;
using DevExpress.XtraGrid.Views.Base;

namespace DevExpress.XtraGrid
{
    public enum ColumnGroupInterval { Default, Value, Date, DateMonth, DateYear, DateRange, DisplayText, Alphabetical }

    public partial class GridSummaryItem
    {
        public GridSummaryItem() { }
        public GridSummaryItem(SummaryItemType summaryType, string fieldName, string displayFormat) { SummaryType = summaryType; FieldName = fieldName; DisplayFormat = displayFormat; }
        public SummaryItemType SummaryType { get; set; } = SummaryItemType.None;
        public string FieldName { get; set; } = "";
        public string DisplayFormat { get; set; } = "";
        public object Tag { get; set; }
        public object SummaryValue { get; internal set; }
    }
    public partial class GridGroupSummaryItem : GridSummaryItem
    {
        public GridGroupSummaryItem() { }
        public GridGroupSummaryItem(SummaryItemType summaryType, string fieldName, Columns.GridColumn showInGroupColumnFooter, string displayFormat)
            : base(summaryType, fieldName, displayFormat) { ShowInGroupColumnFooter = showInGroupColumnFooter; }
        public Columns.GridColumn ShowInGroupColumnFooter { get; set; }
    }
    public partial class GridColumnSummaryItem : GridSummaryItem
    {
        public GridColumnSummaryItem() { }
        public GridColumnSummaryItem(SummaryItemType summaryType) { SummaryType = summaryType; }
        public GridColumnSummaryItem(SummaryItemType summaryType, string fieldName, string displayFormat) : base(summaryType, fieldName, displayFormat) { }
    }
    public partial class GridSummaryItemCollection : List<GridSummaryItem>
    {
        public void AddRange(GridSummaryItem[] items) => base.AddRange(items);
    }
    public partial class GridColumnSummaryItemCollection : List<GridColumnSummaryItem>
    {
        public void AddRange(GridColumnSummaryItem[] items) => base.AddRange(items);
        public void AddRange(GridSummaryItem[] items) { foreach (var i in items) if (i is GridColumnSummaryItem c) Add(c); }
    }

    /// <summary>A level of a grid's detail tree (master-detail relations).</summary>
    public partial class GridLevelNode
    {
        public string RelationName { get; set; } = "";
        public BaseView LevelTemplate { get; set; }
        public GridLevelNodeCollection Nodes { get; } = new GridLevelNodeCollection();
    }
    public partial class GridLevelNodeCollection : List<GridLevelNode>
    {
        public void AddRange(GridLevelNode[] nodes) => base.AddRange(nodes);
        public GridLevelNode Add(string relationName, BaseView template) { var n = new GridLevelNode { RelationName = relationName, LevelTemplate = template }; Add(n); return n; }
    }
    public partial class GridLevelTree : GridLevelNode { }
}

namespace DevExpress.XtraGrid.Columns
{
    public enum FixedStyle { None, Left, Right }
    public enum FilterPopupMode { Default, List, CheckedList, Date, DateSmart, DateAlt, Excel }
    public enum ExcelFilterTextFilters { Default, TextFilters, AllFilters, True, False }

    public partial class OptionsColumn
    {
        public bool AllowEdit { get; set; } = true;
        public bool ReadOnly { get; set; }
        public bool AllowFocus { get; set; } = true;
        public bool AllowMove { get; set; } = true;
        public bool AllowSize { get; set; } = true;
        public bool AllowSort { get => allowSort != DefaultBoolean.False; set => allowSort = value ? DefaultBoolean.True : DefaultBoolean.False; }
        DefaultBoolean allowSort = DefaultBoolean.Default;
        public DefaultBoolean AllowMerge { get; set; } = DefaultBoolean.Default;
        public bool AllowGroup { get; set; } = true;
        public bool AllowShowHide { get; set; } = true;
        public bool FixedWidth { get; set; }
        public bool ShowCaption { get; set; } = true;
        public bool ShowInCustomizationForm { get; set; } = true;
        public bool ShowInExpressionEditor { get; set; } = true;
        public bool AllowMoveToCustomizationForm { get; set; } = true;
        public bool TabStop { get; set; } = true;
        public bool Printable { get; set; } = true;
        public bool AllowIncrementalSearch { get; set; } = true;
        public bool ImmediateUpdateRowPosition { get; set; }
    }
    public partial class OptionsColumnFilter
    {
        public bool AllowFilter { get; set; } = true;
        public bool AllowAutoFilter { get; set; } = true;
        public bool FilterBySortField { get; set; }
        public FilterPopupMode FilterPopupMode { get; set; }
        public ExcelFilterTextFilters PopupExcelFilterTextFilters { get; set; }
        public bool ImmediateUpdateAutoFilter { get; set; } = true;
    }
    public partial class OptionsColumnEditForm { public bool Visible { get; set; } = true; }

    public partial class ColumnFilterInfo
    {
        public ColumnFilterInfo() { }
        public ColumnFilterInfo(string filterString) { FilterString = filterString; }
        public string FilterString { get; set; } = "";
        public static ColumnFilterInfo Empty => new ColumnFilterInfo();
    }

    /// <summary>A column of a grid view: shows FieldName of the rows, edited with ColumnEdit.</summary>
    public partial class GridColumn : Component
    {
        string fieldName = "", caption = "", name = "";
        bool visible; int visibleIndex = -1; int width = 75;
        RepositoryItem columnEdit;
        internal ColumnView ownerView;

        public GridColumn()
        {
            AppearanceCell.Changed += (s, e) => Changed();
            AppearanceHeader.Changed += (s, e) => Changed();
        }
        internal void Changed() => ownerView?.OnColumnChanged(this);
        internal void LayoutChanged() => ownerView?.OnColumnLayoutChanged(this);

        public string FieldName { get => fieldName; set { fieldName = value ?? ""; LayoutChanged(); } }
        public string Caption { get => caption; set { caption = value ?? ""; LayoutChanged(); } }
        public string Name { get => name; set => name = value ?? ""; }
        public object Tag { get; set; }
        public string ToolTip { get; set; } = "";
        public bool Visible
        {
            get => visible;
            set
            {
                if (visible == value) return;
                visible = value;
                if (value && visibleIndex < 0 && ownerView != null) visibleIndex = ownerView.NextVisibleIndex(this);   // else when it is added
                if (!value) visibleIndex = -1;
                LayoutChanged();
            }
        }
        public int VisibleIndex
        {
            get => visibleIndex;
            set { visibleIndex = value; visible = value >= 0; LayoutChanged(); }
        }
        public int Width { get => width; set { width = value; LayoutChanged(); } }
        public int MinWidth { get; set; } = 20;
        public int MaxWidth { get; set; }
        public RepositoryItem ColumnEdit { get => columnEdit; set { columnEdit = value; if (value != null) ownerView?.GridControl?.RepositoryItems.Add(value); Changed(); } }
        public RepositoryItem RealColumnEdit => columnEdit;
        public string ColumnEditName { get => columnEdit?.Name ?? ""; set { } }
        public OptionsColumn OptionsColumn { get; } = new OptionsColumn();
        public OptionsColumnFilter OptionsFilter { get; } = new OptionsColumnFilter();
        public OptionsColumnEditForm OptionsEditForm { get; } = new OptionsColumnEditForm();
        public AppearanceObjectEx AppearanceCell { get; } = new AppearanceObjectEx();
        public AppearanceObjectEx AppearanceHeader { get; } = new AppearanceObjectEx();
        public FormatInfo DisplayFormat { get; } = new FormatInfo();
        public ColumnSortMode SortMode { get; set; }
        public ColumnFilterMode FilterMode { get; set; }
        public ColumnGroupInterval GroupInterval { get; set; }
        public ColumnSortOrder SortOrder
        {
            get => ownerView?.GetSortOrder(this) ?? ColumnSortOrder.None;
            set => ownerView?.SetSortOrder(this, value);
        }
        public int SortIndex => ownerView?.GetSortIndex(this) ?? -1;
        public int GroupIndex { get; set; } = -1;
        public UnboundColumnType UnboundType { get; set; }
        public string UnboundExpression { get; set; } = "";
        public FixedStyle Fixed { get; set; }
        public ColumnFilterInfo FilterInfo { get; set; } = new ColumnFilterInfo();
        public GridColumnSummaryItemCollection Summary { get; } = new GridColumnSummaryItemCollection();
        public GridColumnSummaryItem SummaryItem { get; } = new GridColumnSummaryItem();
        public string SummaryText => "";
        public ColumnView View => ownerView;
        public int AbsoluteIndex => ownerView != null ? ownerView.Columns.IndexOf(this) : -1;
        public Type ColumnType => ownerView?.GetColumnType(this) ?? typeof(object);
        public bool ReadOnly => OptionsColumn.ReadOnly || !OptionsColumn.AllowEdit;
        public string GetCaption() => caption.Length > 0 ? caption : fieldName;
        public string GetTextCaption() => GetCaption();
        public string CustomizationCaption { get; set; } = "";
        public void BestFit() => ownerView?.BestFitColumn(this);
        public void ClearFilter() { FilterInfo = new ColumnFilterInfo(); ownerView?.RefreshData(); }
        public override string ToString() => GetCaption();
    }

    public partial class GridColumnCollection : CollectionBase, IEnumerable<GridColumn>
    {
        internal readonly ColumnView View;
        public GridColumnCollection(ColumnView view) { View = view; }
        public GridColumn this[int index] => (GridColumn)List[index];
        /// <summary>The column with this field name (or, failing that, this name).</summary>
        public GridColumn this[string fieldName] => ColumnByFieldName(fieldName) ?? ColumnByName(fieldName);
        public GridColumn ColumnByFieldName(string fieldName) { foreach (GridColumn c in List) if (string.Equals(c.FieldName, fieldName, StringComparison.OrdinalIgnoreCase)) return c; return null; }
        public GridColumn ColumnByName(string name) { foreach (GridColumn c in List) if (c.Name == name) return c; return null; }
        public virtual GridColumn Add() { var c = View.CreateColumn(); Add(c); return c; }
        public int Add(GridColumn column) => List.Contains(column) ? List.IndexOf(column) : List.Add(column);
        public GridColumn AddField(string fieldName) { var c = View.CreateColumn(); c.FieldName = fieldName; Add(c); return c; }
        public GridColumn AddVisible(string fieldName) { var c = AddField(fieldName); c.Visible = true; return c; }
        public GridColumn AddVisible(string fieldName, string caption) { var c = AddVisible(fieldName); c.Caption = caption; return c; }
        public void AddRange(GridColumn[] columns) { View.BeginUpdate(); try { foreach (var c in columns) Add(c); } finally { View.EndUpdate(); } }
        public void Insert(int index, GridColumn column) => List.Insert(index, column);
        public void Remove(GridColumn column) => List.Remove(column);
        public int IndexOf(GridColumn column) => List.IndexOf(column);
        public bool Contains(GridColumn column) => List.Contains(column);
        public new IEnumerator<GridColumn> GetEnumerator() { foreach (GridColumn c in List) yield return c; }
        protected override void OnInsertComplete(int index, object value) { var c = (GridColumn)value; c.ownerView = View; if (c.Visible && c.VisibleIndex < 0) c.VisibleIndex = View.NextVisibleIndex(c); View.OnColumnsChanged(); }
        protected override void OnRemoveComplete(int index, object value) { ((GridColumn)value).ownerView = null; View.OnColumnsChanged(); }
        protected override void OnClearComplete() => View.OnColumnsChanged();
        protected override void OnClear() { foreach (GridColumn c in List) c.ownerView = null; }
    }

    public partial class GridColumnSortInfo
    {
        public GridColumnSortInfo() { }
        public GridColumnSortInfo(GridColumn column, ColumnSortOrder sortOrder) { Column = column; SortOrder = sortOrder; }
        public GridColumn Column { get; set; }
        public ColumnSortOrder SortOrder { get; set; }
    }

    public partial class GridColumnSortInfoCollection : CollectionBase
    {
        readonly ColumnView view;
        int groupCount;
        public GridColumnSortInfoCollection(ColumnView view) { this.view = view; }
        public GridColumnSortInfo this[int index] => (GridColumnSortInfo)List[index];
        public GridColumnSortInfo this[GridColumn column] { get { foreach (GridColumnSortInfo i in List) if (i.Column == column) return i; return null; } }
        public int Add(GridColumnSortInfo info) { Remove(info.Column); return List.Add(info); }
        public GridColumnSortInfo Add(GridColumn column, ColumnSortOrder order) { var i = new GridColumnSortInfo(column, order); Add(i); return i; }
        public void AddRange(GridColumnSortInfo[] infos) { foreach (var i in infos) { Remove(i.Column); List.Add(i); } view.OnSortChanged(); }
        public void AddRange(GridColumnSortInfo[] infos, int groupCount) { AddRange(infos); this.groupCount = groupCount; }
        public void ClearAndAddRange(GridColumnSortInfo[] infos) { InnerList.Clear(); AddRange(infos); }
        public void Remove(GridColumn column) { for (int k = List.Count - 1; k >= 0; k--) if (this[k].Column == column) InnerList.RemoveAt(k); }
        public int GroupCount => groupCount;
        public int IndexOf(GridColumn column) { for (int k = 0; k < List.Count; k++) if (this[k].Column == column) return k; return -1; }
        protected override void OnInsertComplete(int index, object value) => view.OnSortChanged();
        protected override void OnRemoveComplete(int index, object value) => view.OnSortChanged();
        protected override void OnClearComplete() => view.OnSortChanged();
    }
}
