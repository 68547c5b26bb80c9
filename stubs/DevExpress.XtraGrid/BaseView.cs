// Stand-in for the DevExpress.XtraGrid assembly: BaseView and ColumnView, the data side of a grid view (rows of the
// data source in display order, row handles, columns, sorting, filtering, cell values). Not served here; written
// from this program's callers.
using System;
using System.Collections;
using System.Collections.Generic;
using System.ComponentModel;
using System.Data;
using System.Drawing;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Text;
using System.Windows.Forms;
using DevExpress.Data;
using DevExpress.Utils;
using DevExpress.XtraEditors.Container;
using DevExpress.XtraEditors.Controls;
using DevExpress.XtraEditors.Repository;
using DevExpress.XtraGrid.Columns;

namespace DevExpress.XtraGrid.Views.Base
{
    /// <summary>Base of the views of a grid control.</summary>
    public abstract partial class BaseView : Component, ISupportInitialize
    {
        GridControl grid;
        internal int UpdateLock;
        public string Name { get; set; } = "";
        public object Tag { get; set; }
        public string ViewCaption { get; set; } = "";
        public GridControl GridControl
        {
            get => grid;
            set { if (grid == value) return; grid = value; grid?.ViewCollection.Add(this); OnGridControlChanged(); }
        }
        internal virtual void OnGridControlChanged() { }
        internal virtual GridSurface Surface => null;
        /// <summary>The list the view shows: a DataTable's DataView (DataMember's in a DataSet), else the source itself.</summary>
        public object DataSource => grid?.DataSource == null ? null : ListBindingHelper.GetList(grid.DataSource, grid.DataMember);
        public bool IsFocusedView => grid != null && grid.MainView == this;
        public bool IsLoading { get; private set; }

        public virtual void BeginInit() { IsLoading = true; UpdateLock++; }
        public virtual void EndInit() { IsLoading = false; if (UpdateLock > 0) UpdateLock--; LayoutChanged(); OnDataSourceChanged(); }
        public virtual void BeginUpdate() => UpdateLock++;
        public virtual void EndUpdate() { if (UpdateLock > 0 && --UpdateLock == 0) LayoutChanged(); }
        public void CancelUpdate() { if (UpdateLock > 0) UpdateLock--; }
        public void BeginDataUpdate() => BeginUpdate();
        public void EndDataUpdate() { EndUpdate(); RefreshData(); }
        public void BeginSort() => BeginUpdate();
        public void EndSort() { EndUpdate(); RefreshData(); }
        public virtual void LayoutChanged() { }
        public virtual void RefreshData() { }
        public virtual void Invalidate() => Surface?.Invalidate();
        public virtual void Focus() => Surface?.Focus();
        internal virtual void OnDataSourceChanged() { }
        public bool IsDetailView => false;
        public BaseView ParentView => null;

        public event EventHandler Click;
        public event EventHandler DoubleClick;
        public event KeyEventHandler KeyDown;
        public event KeyEventHandler KeyUp;
        public event KeyPressEventHandler KeyPress;
        public event MouseEventHandler MouseDown;
        public event MouseEventHandler MouseUp;
        public event MouseEventHandler MouseMove;
        public event MouseEventHandler MouseWheel;
        public event EventHandler MouseEnter;
        public event EventHandler MouseLeave;
        public event EventHandler GotFocus;
        public event EventHandler LostFocus;
        public event EventHandler DataSourceChanged;
        public event EventHandler Layout;
        internal void RaiseClick(EventArgs e) => Click?.Invoke(this, e);
        internal void RaiseDoubleClick(EventArgs e) => DoubleClick?.Invoke(this, e);
        internal void RaiseKeyDown(KeyEventArgs e) => KeyDown?.Invoke(this, e);
        internal void RaiseKeyUp(KeyEventArgs e) => KeyUp?.Invoke(this, e);
        internal void RaiseKeyPress(KeyPressEventArgs e) => KeyPress?.Invoke(this, e);
        internal void RaiseMouseDown(MouseEventArgs e) => MouseDown?.Invoke(this, e);
        internal void RaiseMouseUp(MouseEventArgs e) => MouseUp?.Invoke(this, e);
        internal void RaiseMouseMove(MouseEventArgs e) => MouseMove?.Invoke(this, e);
        internal void RaiseMouseWheel(MouseEventArgs e) => MouseWheel?.Invoke(this, e);
        internal void RaiseMouseEnter(EventArgs e) => MouseEnter?.Invoke(this, e);
        internal void RaiseMouseLeave(EventArgs e) => MouseLeave?.Invoke(this, e);
        internal void RaiseGotFocus(EventArgs e) => GotFocus?.Invoke(this, e);
        internal void RaiseLostFocus(EventArgs e) => LostFocus?.Invoke(this, e);
        internal void RaiseDataSourceChanged() => DataSourceChanged?.Invoke(this, EventArgs.Empty);
    }

    /// <summary>A view of rows and columns: keeps the rows of the data source in display order (sorted, filtered) and
    /// reads and writes their cells. A row handle is the row's place in that order.</summary>
    public abstract partial class ColumnView : BaseView
    {
        IList list;
        PropertyDescriptorCollection props;
        IBindingList bindingList;
        readonly List<int> order = new List<int>();
        readonly Dictionary<object, Dictionary<GridColumn, object>> unboundValues = new Dictionary<object, Dictionary<GridColumn, object>>();
        internal int focusedRow = GridControl.InvalidRowHandle;
        GridColumn focusedColumn;
        string findText = "";
        string activeFilter = "";
        bool activeFilterEnabled = true;

        protected ColumnView()
        {
            Columns = CreateColumnCollection();
            SortInfo = new GridColumnSortInfoCollection(this);
        }
        internal virtual GridColumnCollection CreateColumnCollection() => new GridColumnCollection(this);
        internal virtual GridColumn CreateColumn() => new GridColumn();
        public GridColumnCollection Columns { get; }
        public GridColumnSortInfoCollection SortInfo { get; }
        public virtual ColumnViewOptionsBehavior OptionsBehavior { get; } = new ColumnViewOptionsBehavior();
        public virtual ColumnViewOptionsSelection OptionsSelection { get; } = new ColumnViewOptionsSelection();
        public ColumnViewOptionsFind OptionsFind { get; } = new ColumnViewOptionsFind();
        public ViewOptionsClipboard OptionsClipboard { get; } = new ViewOptionsClipboard();
        public ColumnViewOptionsNavigation OptionsNavigation { get; } = new ColumnViewOptionsNavigation();
        public ColumnViewOptionsHint OptionsHint { get; } = new ColumnViewOptionsHint();
        public string NewItemRowText { get; set; } = "";

        public event CellValueChangedEventHandler CellValueChanged;
        public event CellValueChangedEventHandler CellValueChanging;
        public event FocusedRowChangedEventHandler FocusedRowChanged;
        public event FocusedColumnChangedEventHandler FocusedColumnChanged;
        public event CustomColumnSortEventHandler CustomColumnSort;
        public event CustomColumnDataEventHandler CustomUnboundColumnData;
        public event CustomColumnDisplayTextEventHandler CustomColumnDisplayText;
        public event CancelEventHandler ShowingEditor;
        public event EventHandler ShownEditor;
        public event EventHandler HiddenEditor;
        public event BaseContainerValidateEditorEventHandler ValidatingEditor;
        public event InvalidValueExceptionEventHandler InvalidValueException;
        public event SelectionChangedEventHandler SelectionChanged;
        public event RowObjectEventHandler RowUpdated;
        public event InitNewRowEventHandler InitNewRow;
        public event ValidateRowEventHandler ValidateRow;
        public event EventHandler ColumnFilterChanged;
        public event EventHandler RowCountChanged;

        // ---------- data ----------
        object shownSource;
        internal override void OnDataSourceChanged()
        {
            if (bindingList != null) bindingList.ListChanged -= OnListChanged;
            list = null; props = null; bindingList = null;
            var grid = GridControl;
            object ds = grid?.DataSource;
            if (ds != null)
            {
                try { list = ListBindingHelper.GetList(ds, grid.DataMember) as IList; } catch (ArgumentException) { list = null; }
                if (list == null && ds is IEnumerable en && !(ds is string)) list = en.Cast<object>().ToList();
                if (list != null) props = ListBindingHelper.GetListItemProperties(list);
                bindingList = list as IBindingList;
                if (bindingList != null) bindingList.ListChanged += OnListChanged;
            }
            unboundValues.Clear();
            if (Columns.Count == 0 && props != null && OptionsBehavior.AutoPopulateColumns && !IsLoading) PopulateColumns();
            if (ds != null || shownSource != null) RaiseDataSourceChanged();   // none before and none now: no change to tell
            shownSource = ds;
            RefreshData();
        }
        void OnListChanged(object sender, ListChangedEventArgs e)
        {
            if (e.ListChangedType == ListChangedType.ItemChanged && e.NewIndex >= 0 && e.NewIndex < (list?.Count ?? 0) && SortInfo.Count == 0 && findText.Length == 0) { Surface?.Invalidate(); return; }
            if (e.ListChangedType == ListChangedType.PropertyDescriptorAdded || e.ListChangedType == ListChangedType.PropertyDescriptorDeleted || e.ListChangedType == ListChangedType.PropertyDescriptorChanged)
                props = ListBindingHelper.GetListItemProperties(list);
            if (UpdateLock == 0) RefreshData();
        }
        /// <summary>Creates a visible column for each field of the data source.</summary>
        public void PopulateColumns()
        {
            if (props == null) return;
            BeginUpdate();
            try
            {
                Columns.Clear();
                foreach (PropertyDescriptor p in props)
                {
                    if (typeof(IList).IsAssignableFrom(p.PropertyType) && p.PropertyType != typeof(byte[])) continue;
                    var c = CreateColumn(); c.FieldName = p.Name; c.Caption = p.DisplayName; c.Name = "col" + p.Name;
                    Columns.Add(c); c.Visible = true;
                }
            }
            finally { EndUpdate(); }
        }
        public void PopulateColumns(object dataSource) => PopulateColumns();

        /// <summary>Reads the rows of the data source again, sorts and filters them.</summary>
        public override void RefreshData()
        {
            CloseEditor();
            // the list may have shrunk under the rows read before (a bound list cleared)
            object focusedItem = IsValidRowHandle(focusedRow) && order[focusedRow] < (list?.Count ?? 0) ? GetRow(focusedRow) : null;
            order.Clear();
            if (list != null)
            {
                for (int i = 0; i < list.Count; i++) if (PassesFilter(i)) order.Add(i);
                SortRows();
            }
            int newFocus = order.Count == 0 ? GridControl.InvalidRowHandle : 0;
            if (focusedItem != null) { int k = IndexOfItem(focusedItem); if (k >= 0) newFocus = k; else if (focusedRow >= 0) newFocus = Math.Min(focusedRow, order.Count - 1); }
            else if (focusedRow >= 0 && focusedRow < order.Count) newFocus = focusedRow;
            OnRowsChanged();
            SetFocusedRow(order.Count == 0 ? GridControl.InvalidRowHandle : newFocus, true);
            RowCountChanged?.Invoke(this, EventArgs.Empty);
        }
        int IndexOfItem(object item) { for (int k = 0; k < order.Count; k++) if (Equals(list[order[k]], item)) return k; return -1; }
        /// <summary>The rows changed: the view redraws them.</summary>
        internal virtual void OnRowsChanged() { }

        bool PassesFilter(int listIndex)
        {
            if (findText.Length > 0)
            {
                bool any = false;
                foreach (GridColumn c in Columns)
                {
                    if (!c.Visible) continue;
                    var t = GetDisplayTextCore(c, GetListValue(listIndex, c), listIndex);
                    if (t != null && t.IndexOf(findText, StringComparison.CurrentCultureIgnoreCase) >= 0) { any = true; break; }
                }
                if (!any) return false;
            }
            if (activeFilterEnabled && activeFilter.Length > 0 && list is DataView dv)
            {
                var row = ((DataRowView)list[listIndex]).Row;
                try { if (!dv.Table.Select(activeFilter).Contains(row)) return false; } catch (Exception ex) when (ex is EvaluateException || ex is SyntaxErrorException) { }
            }
            foreach (GridColumn c in Columns)
            {
                var f = c.FilterInfo?.FilterString;
                if (!string.IsNullOrEmpty(f) && list is DataView dv2)
                {
                    var row = ((DataRowView)list[listIndex]).Row;
                    try { if (!dv2.Table.Select(f).Contains(row)) return false; } catch (Exception ex) when (ex is EvaluateException || ex is SyntaxErrorException) { }
                }
            }
            return true;
        }
        public void ApplyFindFilter(string text) { findText = text ?? ""; RefreshData(); }
        public string FindFilterText { get => findText; set => ApplyFindFilter(value); }
        public string ActiveFilterString { get => activeFilter; set { activeFilter = value ?? ""; RefreshData(); ColumnFilterChanged?.Invoke(this, EventArgs.Empty); } }
        public bool ActiveFilterEnabled { get => activeFilterEnabled; set { activeFilterEnabled = value; RefreshData(); } }
        public void ClearColumnsFilter() { foreach (GridColumn c in Columns) c.FilterInfo = new ColumnFilterInfo(); activeFilter = ""; RefreshData(); }

        void SortRows()
        {
            var sorts = new List<GridColumnSortInfo>();
            foreach (GridColumn c in Columns) if (c.GroupIndex >= 0 && SortInfo[c] == null) sorts.Add(new GridColumnSortInfo(c, ColumnSortOrder.Ascending));
            foreach (GridColumnSortInfo s in SortInfo) if (s.Column != null && s.SortOrder != ColumnSortOrder.None) sorts.Add(s);
            if (sorts.Count == 0) return;
            var keys = order.ToArray();
            var sorted = keys.OrderBy(k => k, Comparer<int>.Create((a, b) =>
            {
                foreach (var s in sorts)
                {
                    int r = CompareRows(s.Column, a, b, s.SortOrder);
                    if (r != 0) return s.SortOrder == ColumnSortOrder.Descending ? -r : r;
                }
                return a.CompareTo(b);
            })).ToList();
            order.Clear(); order.AddRange(sorted);
        }
        int CompareRows(GridColumn c, int a, int b, ColumnSortOrder so)
        {
            object va = GetListValue(a, c), vb = GetListValue(b, c);
            if (c.SortMode == ColumnSortMode.Custom && CustomColumnSort != null)
            {
                var e = new CustomColumnSortEventArgs(c, va, vb, a, b, so) { RowObject1 = list[a], RowObject2 = list[b] };
                CustomColumnSort(this, e);
                if (e.Handled) return so == ColumnSortOrder.Descending ? -e.Result : e.Result;
            }
            if (c.SortMode == ColumnSortMode.DisplayText) return string.Compare(GetDisplayTextCore(c, va, a), GetDisplayTextCore(c, vb, b), StringComparison.CurrentCulture);
            return CompareValues(va, vb);
        }
        internal static int CompareValues(object a, object b)
        {
            bool na = a == null || a is DBNull, nb = b == null || b is DBNull;
            if (na || nb) return na == nb ? 0 : na ? -1 : 1;
            if (a.GetType() == b.GetType() && a is IComparable ca) return ca.CompareTo(b);
            if (IsNumber(a) && IsNumber(b)) return Convert.ToDouble(a).CompareTo(Convert.ToDouble(b));
            return string.Compare(Convert.ToString(a), Convert.ToString(b), StringComparison.CurrentCulture);
        }
        static bool IsNumber(object o) => o is int || o is long || o is double || o is decimal || o is float || o is short || o is byte || o is uint || o is ulong;
        internal void OnSortChanged() { if (UpdateLock == 0 && list != null) RefreshData(); }
        internal ColumnSortOrder GetSortOrder(GridColumn c) => SortInfo[c]?.SortOrder ?? ColumnSortOrder.None;
        internal void SetSortOrder(GridColumn c, ColumnSortOrder o)
        {
            if (o == ColumnSortOrder.None) SortInfo.Remove(c);
            else { var s = SortInfo[c]; if (s != null) s.SortOrder = o; else SortInfo.Add(new GridColumnSortInfo(c, o)); }
            OnSortChanged();
        }
        internal int GetSortIndex(GridColumn c) => SortInfo.IndexOf(c);
        public void ClearSorting() { SortInfo.Clear(); }
        public void ClearGrouping() { foreach (GridColumn c in Columns) c.GroupIndex = -1; RefreshData(); }

        // ---------- rows and cells ----------
        /// <summary>The number of rows the view shows.</summary>
        public int RowCount => order.Count;
        public int DataRowCount => order.Count;
        public bool IsValidRowHandle(int rowHandle) => rowHandle >= 0 && rowHandle < order.Count;
        public bool IsDataRow(int rowHandle) => IsValidRowHandle(rowHandle);
        public bool IsNewItemRow(int rowHandle) => rowHandle == GridControl.NewItemRowHandle;
        public virtual bool IsGroupRow(int rowHandle) => false;
        public bool IsFirstRow => focusedRow == 0;
        public bool IsLastRow => focusedRow == order.Count - 1;
        public int GetDataSourceRowIndex(int rowHandle) => IsValidRowHandle(rowHandle) ? order[rowHandle] : -1;
        public int GetFocusedDataSourceRowIndex() => GetDataSourceRowIndex(focusedRow);
        public int GetRowHandle(int dataSourceIndex) { int k = order.IndexOf(dataSourceIndex); return k >= 0 ? k : GridControl.InvalidRowHandle; }
        public int GetVisibleRowHandle(int rowVisibleIndex) => IsValidRowHandle(rowVisibleIndex) ? rowVisibleIndex : GridControl.InvalidRowHandle;
        public int GetVisibleIndex(int rowHandle) => IsValidRowHandle(rowHandle) ? rowHandle : -1;
        public int GetNextVisibleRow(int rowVisibleIndex) => rowVisibleIndex + 1 < order.Count ? rowVisibleIndex + 1 : GridControl.InvalidRowHandle;
        public int GetPrevVisibleRow(int rowVisibleIndex) => rowVisibleIndex - 1 >= 0 && rowVisibleIndex - 1 < order.Count ? rowVisibleIndex - 1 : GridControl.InvalidRowHandle;

        /// <summary>The row object (a DataRowView for a table, the item of a list).</summary>
        public object GetRow(int rowHandle) => IsValidRowHandle(rowHandle) ? list[order[rowHandle]] : null;
        public DataRow GetDataRow(int rowHandle) => (GetRow(rowHandle) as DataRowView)?.Row ?? GetRow(rowHandle) as DataRow;
        public object GetFocusedRow() => GetRow(focusedRow);
        public DataRow GetFocusedDataRow() => GetDataRow(focusedRow);
        public object GetFocusedValue() => focusedColumn != null ? GetRowCellValue(focusedRow, focusedColumn) : null;
        public string GetFocusedDisplayText() => focusedColumn != null ? GetRowCellDisplayText(focusedRow, focusedColumn) : "";
        public object GetFocusedRowCellValue(GridColumn column) => GetRowCellValue(focusedRow, column);
        public object GetFocusedRowCellValue(string fieldName) => GetRowCellValue(focusedRow, fieldName);
        public string GetFocusedRowCellDisplayText(GridColumn column) => GetRowCellDisplayText(focusedRow, column);
        public string GetFocusedRowCellDisplayText(string fieldName) => GetRowCellDisplayText(focusedRow, fieldName);
        public void SetFocusedRowCellValue(GridColumn column, object value) => SetRowCellValue(focusedRow, column, value);
        public void SetFocusedRowCellValue(string fieldName, object value) => SetRowCellValue(focusedRow, fieldName, value);
        public void SetFocusedValue(object value) { if (focusedColumn != null) SetRowCellValue(focusedRow, focusedColumn, value); }

        GridColumn ColumnOf(string fieldName) => Columns.ColumnByFieldName(fieldName) ?? Columns.ColumnByName(fieldName);
        public object GetRowCellValue(int rowHandle, string fieldName)
        {
            if (!IsValidRowHandle(rowHandle)) return null;
            var c = ColumnOf(fieldName);
            if (c != null) return GetRowCellValue(rowHandle, c);
            var p = props?.Find(fieldName, true);
            return p?.GetValue(list[order[rowHandle]]);
        }
        public object GetRowCellValue(int rowHandle, GridColumn column) => IsValidRowHandle(rowHandle) && column != null ? GetListValue(order[rowHandle], column) : null;
        public object GetListSourceRowCellValue(int listSourceRowIndex, GridColumn column) => list != null && listSourceRowIndex >= 0 && listSourceRowIndex < list.Count ? GetListValue(listSourceRowIndex, column) : null;
        public object GetListSourceRowCellValue(int listSourceRowIndex, string fieldName) { var c = ColumnOf(fieldName); return c == null ? null : GetListSourceRowCellValue(listSourceRowIndex, c); }
        internal object GetListValue(int listIndex, GridColumn c)
        {
            object item = list[listIndex];
            var p = props?.Find(c.FieldName, true);
            if (p != null && c.UnboundType == UnboundColumnType.Bound) return p.GetValue(item);
            if (p != null && CustomUnboundColumnData == null && !HasUnbound(item, c)) return p.GetValue(item);
            object v = unboundValues.TryGetValue(item, out var d) && d.TryGetValue(c, out var x) ? x : null;
            if (CustomUnboundColumnData != null)
            {
                var e = new CustomColumnDataEventArgs(c, listIndex, item, v, true);
                CustomUnboundColumnData(this, e);
                v = e.Value;
            }
            return v;
        }
        bool HasUnbound(object item, GridColumn c) => unboundValues.TryGetValue(item, out var d) && d.ContainsKey(c);
        internal Type GetColumnType(GridColumn c)
        {
            var p = props?.Find(c.FieldName, true);
            if (p != null) return Nullable.GetUnderlyingType(p.PropertyType) ?? p.PropertyType;
            switch (c.UnboundType)
            {
                case UnboundColumnType.Boolean: return typeof(bool);
                case UnboundColumnType.Integer: return typeof(int);
                case UnboundColumnType.Decimal: return typeof(decimal);
                case UnboundColumnType.DateTime: return typeof(DateTime);
                case UnboundColumnType.String: return typeof(string);
                default: return typeof(object);
            }
        }
        public void SetRowCellValue(int rowHandle, string fieldName, object value)
        {
            var c = ColumnOf(fieldName);
            if (c != null) { SetRowCellValue(rowHandle, c, value); return; }
            if (!IsValidRowHandle(rowHandle)) return;
            var p = props?.Find(fieldName, true);
            if (p != null && !p.IsReadOnly) { p.SetValue(list[order[rowHandle]], ConvertTo(value, p.PropertyType)); Surface?.Invalidate(); }
        }
        /// <summary>Writes a cell of the data source and raises CellValueChanged.</summary>
        public void SetRowCellValue(int rowHandle, GridColumn column, object value)
        {
            if (!IsValidRowHandle(rowHandle) || column == null) return;
            int listIndex = order[rowHandle];
            object item = list[listIndex];
            var p = props?.Find(column.FieldName, true);
            if (p != null && column.UnboundType == UnboundColumnType.Bound)
            {
                object v = ConvertTo(value, p.PropertyType);
                if (item is DataRowView drv) { drv.Row[column.FieldName] = v ?? DBNull.Value; }
                else if (!p.IsReadOnly) p.SetValue(item, v);
            }
            else
            {
                if (!unboundValues.TryGetValue(item, out var d)) unboundValues[item] = d = new Dictionary<GridColumn, object>();
                d[column] = value;
                CustomUnboundColumnData?.Invoke(this, new CustomColumnDataEventArgs(column, listIndex, item, value, false));
            }
            Surface?.InvalidateRow(rowHandle);
            OnCellValueChanged(new CellValueChangedEventArgs(rowHandle, column, GetRowCellValue(rowHandle, column)));
            RowUpdated?.Invoke(this, new RowObjectEventArgs(rowHandle, item));
        }
        protected virtual void OnCellValueChanged(CellValueChangedEventArgs e) => CellValueChanged?.Invoke(this, e);
        internal void RaiseCellValueChanging(int rowHandle, GridColumn column, object value) => CellValueChanging?.Invoke(this, new CellValueChangedEventArgs(rowHandle, column, value));
        /// <summary>A value turned into the type of a field: empty text or Nothing becomes DBNull/null for non-text.</summary>
        internal static object ConvertTo(object value, Type type)
        {
            var t = Nullable.GetUnderlyingType(type) ?? type;
            if (value == null || value is DBNull) return t == typeof(string) || !t.IsValueType || Nullable.GetUnderlyingType(type) != null ? null : (type == typeof(object) ? null : DBNull.Value);
            if (t.IsInstanceOfType(value) || t == typeof(object)) return value;
            if (value is string s && s.Trim().Length == 0 && t != typeof(string)) return t.IsValueType && Nullable.GetUnderlyingType(type) == null ? (object)DBNull.Value : null;
            try
            {
                if (t.IsEnum) return value is string es ? Enum.Parse(t, es) : Enum.ToObject(t, value);
                if (value is IConvertible) return System.Convert.ChangeType(value, t, CultureInfo.CurrentCulture);
                var tc = TypeDescriptor.GetConverter(t);
                if (tc.CanConvertFrom(value.GetType())) return tc.ConvertFrom(value);
            }
            catch (Exception ex) when (ex is FormatException || ex is InvalidCastException || ex is OverflowException) { }
            return value;
        }

        /// <summary>The text a cell shows (DisplayFormat, the editor's display text, CustomColumnDisplayText).</summary>
        public string GetRowCellDisplayText(int rowHandle, GridColumn column) => IsValidRowHandle(rowHandle) && column != null ? GetDisplayTextCore(column, GetListValue(order[rowHandle], column), order[rowHandle]) : "";
        public string GetRowCellDisplayText(int rowHandle, string fieldName) { var c = ColumnOf(fieldName); return c == null ? AsText(GetRowCellValue(rowHandle, fieldName)) : GetRowCellDisplayText(rowHandle, c); }
        static string AsText(object v) => v == null || v is DBNull ? "" : System.Convert.ToString(v);
        internal string GetDisplayTextCore(GridColumn c, object value, int listIndex)
        {
            string text;
            var item = GetCellEditorForDisplay(c);
            if (!string.IsNullOrEmpty(c.DisplayFormat.FormatString)) text = c.DisplayFormat.GetDisplayText(value);
            else if (item != null && !(item is RepositoryItemCheckEdit)) text = item.GetDisplayText(value);
            else text = value is DBNull || value == null ? "" : value is bool || value is Image || value is byte[] ? "" : System.Convert.ToString(value);
            if (CustomColumnDisplayText != null)
            {
                var e = new CustomColumnDisplayTextEventArgs(GridControl.InvalidRowHandle, c, value, text, listIndex);
                CustomColumnDisplayText(this, e);
                text = e.DisplayText;
            }
            return text;
        }
        internal virtual RepositoryItem GetCellEditorForDisplay(GridColumn c) => c.ColumnEdit;

        /// <summary>Finds the first row (from the focused one on) for which the predicate holds.</summary>
        public int LocateByValue(string fieldName, object value)
        {
            for (int k = 0; k < order.Count; k++) if (Equals(GetRowCellValue(k, fieldName), value) || AsText(GetRowCellValue(k, fieldName)) == AsText(value)) return k;
            return GridControl.InvalidRowHandle;
        }
        public int LocateByValue(int startRowHandle, GridColumn column, object value)
        {
            for (int k = Math.Max(0, startRowHandle); k < order.Count; k++) if (Equals(GetRowCellValue(k, column), value) || AsText(GetRowCellValue(k, column)) == AsText(value)) return k;
            return GridControl.InvalidRowHandle;
        }
        public int FindRow(object row) { for (int k = 0; k < order.Count; k++) if (Equals(list[order[k]], row) || (list[order[k]] is DataRowView d && Equals(d.Row, row))) return k; return GridControl.InvalidRowHandle; }

        // ---------- focus ----------
        public int FocusedRowHandle
        {
            get => focusedRow;
            set => SetFocusedRow(value, false);
        }
        internal void SetFocusedRow(int rowHandle, bool force)
        {
            if (!IsValidRowHandle(rowHandle) && rowHandle != GridControl.InvalidRowHandle)
                rowHandle = order.Count == 0 ? GridControl.InvalidRowHandle : Math.Max(0, Math.Min(order.Count - 1, rowHandle));
            int prev = focusedRow;
            if (prev == rowHandle && !force) return;
            if (prev != rowHandle) CloseEditor();
            focusedRow = rowHandle;
            SyncFocusToSurface();
            if (prev != rowHandle) OnFocusedRowChanged(new FocusedRowChangedEventArgs(prev, rowHandle));
        }
        internal virtual void SyncFocusToSurface() { }
        protected virtual void OnFocusedRowChanged(FocusedRowChangedEventArgs e) => FocusedRowChanged?.Invoke(this, e);
        public GridColumn FocusedColumn
        {
            get => focusedColumn;
            set
            {
                if (focusedColumn == value) return;
                CloseEditor();
                var prev = focusedColumn; focusedColumn = value;
                SyncFocusToSurface();
                FocusedColumnChanged?.Invoke(this, new FocusedColumnChangedEventArgs(prev, value));
            }
        }
        internal void SetFocusedColumnFromSurface(GridColumn c)
        {
            if (focusedColumn == c) return;
            var prev = focusedColumn; focusedColumn = c;
            FocusedColumnChanged?.Invoke(this, new FocusedColumnChangedEventArgs(prev, c));
        }
        public void MoveFirst() => FocusedRowHandle = 0;
        public void MoveLast() => FocusedRowHandle = order.Count - 1;
        public void MoveNext() { if (focusedRow + 1 < order.Count) FocusedRowHandle = focusedRow + 1; }
        public void MovePrev() { if (focusedRow > 0) FocusedRowHandle = focusedRow - 1; }
        public void MoveBy(int delta) => FocusedRowHandle = Math.Max(0, Math.Min(order.Count - 1, focusedRow + delta));

        // ---------- rows: add / delete ----------
        /// <summary>Adds a new row to the data source and focuses it.</summary>
        public void AddNewRow()
        {
            if (list == null) return;
            object item;
            if (bindingList != null && bindingList.AllowNew) { item = bindingList.AddNew(); if (item is DataRowView drv) drv.EndEdit(); }
            else
            {
                var type = ListBindingHelper.GetListItemType(list);
                item = Activator.CreateInstance(type);
                list.Add(item);
            }
            RefreshData();
            int h = FindRow(item);
            FocusedRowHandle = h;
            InitNewRow?.Invoke(this, new InitNewRowEventArgs(h));
        }
        /// <summary>Removes a row from the data source.</summary>
        public virtual void DeleteRow(int rowHandle)
        {
            if (!IsValidRowHandle(rowHandle)) return;
            CloseEditor();
            int listIndex = order[rowHandle];
            if (list[listIndex] is DataRowView drv) drv.Row.Delete(); else list.RemoveAt(listIndex);
            if (bindingList == null) RefreshData();
        }
        public void DeleteSelectedRows()
        {
            var rows = GetSelectedRows().OrderByDescending(h => h).Select(h => GetRow(h)).ToList();
            BeginUpdate();
            try
            {
                foreach (var r in rows)
                {
                    if (r is DataRowView drv) drv.Row.Delete();
                    else { int i = list.IndexOf(r); if (i >= 0) list.RemoveAt(i); }
                }
            }
            finally { UpdateLock--; }
            RefreshData();
        }
        public bool UpdateCurrentRow() => PostEditor();

        // ---------- selection ----------
        public virtual int[] GetSelectedRows() => IsValidRowHandle(focusedRow) ? new[] { focusedRow } : new int[0];
        public virtual int SelectedRowsCount => GetSelectedRows().Length;
        public virtual void SelectRow(int rowHandle) { }
        public virtual void UnselectRow(int rowHandle) { }
        public virtual void SelectRange(int startRowHandle, int endRowHandle) { for (int h = Math.Min(startRowHandle, endRowHandle); h <= Math.Max(startRowHandle, endRowHandle); h++) SelectRow(h); }
        public virtual void ClearSelection() { }
        public virtual void SelectAll() { }
        public virtual bool IsRowSelected(int rowHandle) => GetSelectedRows().Contains(rowHandle);
        internal void RaiseSelectionChanged(CollectionChangeAction action, int row) => SelectionChanged?.Invoke(this, new SelectionChangedEventArgs(action, row));

        // ---------- editing ----------
        public virtual DevExpress.XtraEditors.BaseEdit ActiveEditor => null;
        public object EditingValue { get => ActiveEditor?.EditValue; set { if (ActiveEditor != null) ActiveEditor.EditValue = value; } }
        public bool IsEditing => ActiveEditor != null;
        public virtual void ShowEditor() { }
        public virtual void HideEditor() => CloseEditor();
        public virtual void CloseEditor() { }
        public virtual bool PostEditor() => true;
        public void ShowEditorByKey(KeyEventArgs e) => ShowEditor();
        internal bool RaiseShowingEditor() { var e = new CancelEventArgs(); ShowingEditor?.Invoke(this, e); return !e.Cancel; }
        internal void RaiseShownEditor() => ShownEditor?.Invoke(this, EventArgs.Empty);
        internal void RaiseHiddenEditor() => HiddenEditor?.Invoke(this, EventArgs.Empty);
        /// <summary>Validates an editor's value (ValidatingEditor); a refused value raises InvalidValueException.</summary>
        internal bool ValidateEditorValue(ref object value)
        {
            var e = new BaseContainerValidateEditorEventArgs(value);
            ValidatingEditor?.Invoke(this, e);
            if (e.Valid) { value = e.Value; return true; }
            var iv = new InvalidValueExceptionEventArgs(e.ErrorText, value);
            InvalidValueException?.Invoke(this, iv);
            if (iv.ExceptionMode == ExceptionMode.DisplayError || iv.ExceptionMode == ExceptionMode.Default)
                MessageBox.Show(iv.ErrorText, iv.WindowCaption, MessageBoxButtons.OK, MessageBoxIcon.Error);
            if (iv.ExceptionMode == ExceptionMode.Ignore) return false;
            if (iv.ExceptionMode == ExceptionMode.NoAction) return false;
            return false;
        }

        // ---------- columns ----------
        internal int NextVisibleIndex(GridColumn except) { int n = 0; foreach (GridColumn c in Columns) if (c != except && c.Visible) n++; return n; }
        internal virtual void OnColumnsChanged() { if (UpdateLock == 0) LayoutChanged(); }
        internal virtual void OnColumnLayoutChanged(GridColumn c) { if (UpdateLock == 0) LayoutChanged(); }
        internal virtual void OnColumnChanged(GridColumn c) => Surface?.Invalidate();
        internal virtual void BestFitColumn(GridColumn c) { }
        public virtual void BestFitColumns() { foreach (GridColumn c in Columns) if (c.Visible) BestFitColumn(c); }
        public IEnumerable<GridColumn> VisibleColumns => Columns.Cast<GridColumn>().Where(c => c.Visible).OrderBy(c => c.VisibleIndex);
        public GridColumn GetVisibleColumn(int visibleIndex) => VisibleColumns.ElementAtOrDefault(visibleIndex);

        // ---------- export ----------
        IEnumerable<string[]> ExportRows(bool header)
        {
            var cols = VisibleColumns.ToList();
            if (header) yield return cols.Select(c => c.GetCaption()).ToArray();
            for (int h = 0; h < RowCount; h++) yield return cols.Select(c => GetRowCellDisplayText(h, c)).ToArray();
        }
        /// <summary>Writes the visible rows and columns as an Excel 97-2003 (.xls) workbook.</summary>
        public void ExportToXls(string filePath) => ExportToXls(filePath, new DevExpress.XtraPrinting.XlsExportOptions());
        public void ExportToXls(string filePath, DevExpress.XtraPrinting.XlsExportOptions options) => XlsWriter.Write(filePath, options?.SheetName, ExportRows(true));
        /// <summary>Writes the visible rows and columns as an Office Open XML workbook.</summary>
        public void ExportToXlsx(string filePath)
        {
            using (var fs = File.Create(filePath))
            using (var zip = new System.IO.Compression.ZipArchive(fs, System.IO.Compression.ZipArchiveMode.Create))
            {
                void Put(string name, string text) { using (var w = new StreamWriter(zip.CreateEntry(name).Open(), new UTF8Encoding(false))) w.Write(text); }
                Put("[Content_Types].xml", "<?xml version=\"1.0\" encoding=\"UTF-8\"?><Types xmlns=\"http://schemas.openxmlformats.org/package/2006/content-types\"><Default Extension=\"rels\" ContentType=\"application/vnd.openxmlformats-package.relationships+xml\"/><Default Extension=\"xml\" ContentType=\"application/xml\"/><Override PartName=\"/xl/workbook.xml\" ContentType=\"application/vnd.openxmlformats-officedocument.spreadsheetml.sheet.main+xml\"/><Override PartName=\"/xl/worksheets/sheet1.xml\" ContentType=\"application/vnd.openxmlformats-officedocument.spreadsheetml.worksheet+xml\"/></Types>");
                Put("_rels/.rels", "<?xml version=\"1.0\" encoding=\"UTF-8\"?><Relationships xmlns=\"http://schemas.openxmlformats.org/package/2006/relationships\"><Relationship Id=\"rId1\" Type=\"http://schemas.openxmlformats.org/officeDocument/2006/relationships/officeDocument\" Target=\"xl/workbook.xml\"/></Relationships>");
                Put("xl/workbook.xml", "<?xml version=\"1.0\" encoding=\"UTF-8\"?><workbook xmlns=\"http://schemas.openxmlformats.org/spreadsheetml/2006/main\" xmlns:r=\"http://schemas.openxmlformats.org/officeDocument/2006/relationships\"><sheets><sheet name=\"Sheet1\" sheetId=\"1\" r:id=\"rId1\"/></sheets></workbook>");
                Put("xl/_rels/workbook.xml.rels", "<?xml version=\"1.0\" encoding=\"UTF-8\"?><Relationships xmlns=\"http://schemas.openxmlformats.org/package/2006/relationships\"><Relationship Id=\"rId1\" Type=\"http://schemas.openxmlformats.org/officeDocument/2006/relationships/worksheet\" Target=\"worksheets/sheet1.xml\"/></Relationships>");
                var sb = new StringBuilder("<?xml version=\"1.0\" encoding=\"UTF-8\"?><worksheet xmlns=\"http://schemas.openxmlformats.org/spreadsheetml/2006/main\"><sheetData>");
                foreach (var r in ExportRows(true))
                {
                    sb.Append("<row>");
                    foreach (var v in r) sb.Append("<c t=\"inlineStr\"><is><t>").Append(System.Security.SecurityElement.Escape(v ?? "")).Append("</t></is></c>");
                    sb.Append("</row>");
                }
                sb.Append("</sheetData></worksheet>");
                Put("xl/worksheets/sheet1.xml", sb.ToString());
            }
        }
        public void ExportToCsv(string filePath) => File.WriteAllLines(filePath, ExportRows(true).Select(r => string.Join(",", r.Select(v => "\"" + (v ?? "").Replace("\"", "\"\"") + "\""))), Encoding.UTF8);
        public void ExportToXlsx(string filePath, DevExpress.XtraPrinting.XlsxExportOptions options) => ExportToXlsx(filePath);
        /// <summary>Copies the selected rows to the clipboard as tab-separated text.</summary>
        public void CopyToClipboard()
        {
            var cols = VisibleColumns.ToList();
            var sb = new StringBuilder();
            if (OptionsClipboard.CopyColumnHeaders != DefaultBoolean.False) sb.AppendLine(string.Join("\t", cols.Select(c => c.GetCaption())));
            foreach (var h in GetSelectedRows().OrderBy(x => x)) sb.AppendLine(string.Join("\t", cols.Select(c => GetRowCellDisplayText(h, c))));
            Clipboard.SetText(sb.ToString());
        }
    }
}
