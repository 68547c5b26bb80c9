// Stand-in for the DevExpress.XtraVerticalGrid assembly: the vertical grid (one row per property: a caption and a
// value edited with the row's repository item) and the property grid. Not served here; written from this program's
// callers. Rows are drawn on a DataGridView in virtual mode (caption column, value column); category rows fold their
// child rows; a posted edit sets the row's value and raises CellValueChanged.
using System;
using System.Collections;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Linq;
using System.Windows.Forms;
using DevExpress.Utils;
using DevExpress.Utils.Drawing;
using DevExpress.XtraEditors;
using DevExpress.XtraEditors.Container;
using DevExpress.XtraEditors.Controls;
using DevExpress.XtraEditors.Repository;
using DevExpress.XtraVerticalGrid.Events;
using DevExpress.XtraVerticalGrid.Rows;

namespace DevExpress.XtraVerticalGrid
{
    public enum LayoutViewStyle { BandsView, SingleRecordView, MultiRecordView }
    public enum PropertySort { NoSort, Alphabetical, Categorized, CategorizedAlphabetical }

    public partial class VGridOptionsView { public bool AutoScaleBands { get; set; } public int LevelIndent { get; set; } = -1; public bool ShowButtons { get; set; } = true; public bool ShowRootLevelIndent { get; set; } = true; public bool ShowHorzLines { get; set; } = true; public bool ShowVertLines { get; set; } = true; public bool ShowRows { get; set; } = true; public int MinRowAutoHeight { get; set; } public bool ShowFocusedFrame { get; set; } = true; public bool ShowEmptyRowImage { get; set; } }
    public partial class VGridOptionsBehavior { public bool Editable { get; set; } = true; public PropertySort PropertySort { get; set; } = PropertySort.Categorized; public bool ResizeRowHeaders { get; set; } = true; public bool ResizeRowValues { get; set; } = true; public bool UseEnterAsTab { get; set; } public bool AllowSortOnClick { get; set; } }
    public partial class VGridOptionsFilter { public bool AllowFilter { get; set; } = true; }
    public partial class VGridOptionsMenu { public bool EnableContextMenu { get; set; } }
    public partial class VGridAppearanceCollection
    {
        public AppearanceObject RowHeaderPanel { get; } = new AppearanceObject();
        public AppearanceObject RecordValue { get; } = new AppearanceObject();
        public AppearanceObject Category { get; } = new AppearanceObject();
        public AppearanceObject FocusedRow { get; } = new AppearanceObject();
        public AppearanceObject FocusedRecord { get; } = new AppearanceObject();
        public AppearanceObject FocusedCell { get; } = new AppearanceObject();
        public AppearanceObject Empty { get; } = new AppearanceObject();
        public AppearanceObject ReadOnlyRecordValue { get; } = new AppearanceObject();
        public AppearanceObject DisabledRecordValue { get; } = new AppearanceObject();
    }

    /// <summary>The rows of a vertical grid (or a row's child rows).</summary>
    public partial class VGridRows : CollectionBase, IEnumerable<BaseRow>
    {
        readonly VGridControl grid; readonly BaseRow parent;
        internal VGridRows(VGridControl grid, BaseRow parent) { this.grid = grid; this.parent = parent; }
        VGridControl Grid => grid ?? parent?.Grid;
        public BaseRow this[int index] => (BaseRow)List[index];
        public BaseRow this[string name] { get { foreach (BaseRow r in List) if (r.Name == name) return r; return null; } }
        public int Add(BaseRow row) => List.Add(row);
        public void AddRange(BaseRow[] rows) { foreach (var r in rows) List.Add(r); }
        public void Insert(int index, BaseRow row) => List.Insert(index, row);
        public void Remove(BaseRow row) => List.Remove(row);
        public int IndexOf(BaseRow row) => List.IndexOf(row);
        public bool Contains(BaseRow row) => List.Contains(row);
        public new IEnumerator<BaseRow> GetEnumerator() { foreach (BaseRow r in List) yield return r; }
        protected override void OnInsertComplete(int index, object value) { var r = (BaseRow)value; r.grid = Grid; r.parentRow = parent; r.owner = this; Grid?.OnRowsChanged(); }
        protected override void OnRemoveComplete(int index, object value) { ((BaseRow)value).owner = null; Grid?.OnRowsChanged(); }
        protected override void OnClearComplete() => Grid?.OnRowsChanged();
    }

    /// <summary>A vertical grid: one row per property (caption and value).</summary>
    public partial class VGridControl : EditorContainer
    {
        readonly GridSurface surface = new GridSurface();
        readonly List<BaseRow> shown = new List<BaseRow>();
        BaseRow focusedRow;
        int syncing, updateLock;
        public VGridControl()
        {
            Rows = new VGridRows(this, null);
            surface.Dock = DockStyle.Fill;
            surface.ColumnHeadersVisible = false;
            surface.RowHeadersVisible = false;
            surface.SelectionMode = DataGridViewSelectionMode.CellSelect;
            surface.Columns.Add(new DataGridViewTextBoxColumn { Name = "caption", Width = 120, SortMode = DataGridViewColumnSortMode.NotSortable });
            surface.Columns.Add(new DataGridViewTextBoxColumn { Name = "value", AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill, SortMode = DataGridViewColumnSortMode.NotSortable });
            Controls.Add(surface);
            surface.CellValueNeeded += (s, e) => { var r = RowAt(e.RowIndex); if (r != null) e.Value = e.ColumnIndex == 0 ? r.Properties.Caption : r is CategoryRow ? "" : GetDisplayText(r); };
            surface.CellPainting += OnCellPainting;
            surface.CurrentCellChanged += (s, e) => { if (syncing == 0 && surface.CurrentCell != null) SetFocusedRow(RowAt(surface.CurrentCell.RowIndex)); };
            surface.CellMouseClick += OnCellMouseClick;
            surface.KeyDown += (s, e) => { OnKeyDown(e); if (!e.Handled && (e.KeyCode == Keys.F2 || e.KeyCode == Keys.Enter)) { ShowEditor(); e.Handled = true; } };
            surface.Click += (s, e) => OnClick(e);
            surface.DoubleClick += (s, e) => OnDoubleClick(e);
            surface.MouseMove += (s, e) => OnMouseMove(e);
            surface.MouseEnter += (s, e) => OnMouseEnter(e);
            surface.MouseDown += (s, e) => OnMouseDown(e);
            surface.PostValue = PostValue;
            Size = new Size(300, 200);
        }
        public VGridRows Rows { get; }
        public VGridOptionsView OptionsView { get; } = new VGridOptionsView();
        public VGridOptionsBehavior OptionsBehavior { get; } = new VGridOptionsBehavior();
        public VGridOptionsFilter OptionsFilter { get; } = new VGridOptionsFilter();
        public VGridOptionsMenu OptionsMenu { get; } = new VGridOptionsMenu();
        public VGridAppearanceCollection Appearance { get; } = new VGridAppearanceCollection();
        public LayoutViewStyle LayoutStyle { get; set; }
        public int RecordWidth { get; set; } = 100;
        public int RowHeaderWidth { get => surface.Columns[0].Width; set => surface.Columns[0].Width = Math.Max(10, value); }
        public int FocusedRecord { get; set; }
        public int RecordCount => 1;
        public BaseEdit ActiveEditor => surface.Editor;
        public object EditingValue { get => surface.Editor?.EditValue; set { if (surface.Editor != null) surface.Editor.EditValue = value; } }
        public bool AutoGenerateRows { get; set; }
        public object DataSource { get; set; }

        public event CellValueChangedEventHandler CellValueChanged;
        public event CellValueChangedEventHandler CellValueChanging;
        public event FocusedRowChangedEventHandler FocusedRowChanged;
        public event BaseContainerValidateEditorEventHandler ValidatingEditor;
        public event InvalidValueExceptionEventHandler InvalidValueException;
        public event CustomDrawRowHeaderCellEventHandler CustomDrawRowHeaderCell;
        public event CustomDrawRowValueCellEventHandler CustomDrawRowValueCell;
        public event GetCustomRowCellEditEventHandler CustomRecordCellEdit;
        public event CancelEventHandler ShowingEditor;
        public event EventHandler ShownEditor;
        public event EventHandler HiddenEditor;

        public void BeginUpdate() => updateLock++;
        public void EndUpdate() { if (updateLock > 0 && --updateLock == 0) OnRowsChanged(); }
        public override void BeginInit() => BeginUpdate();
        public override void EndInit() => EndUpdate();
        internal void OnRowsChanged()
        {
            if (updateLock > 0) return;
            surface.CloseEditor(true);
            shown.Clear();
            Flatten(Rows);
            syncing++;
            try { surface.RowCount = 0; if (shown.Count > 0) surface.RowCount = shown.Count; }
            finally { syncing--; }
            if (focusedRow != null && !shown.Contains(focusedRow)) focusedRow = null;
            if (focusedRow == null && shown.Count > 0) SetFocusedRow(shown.FirstOrDefault(r => !(r is CategoryRow)) ?? shown[0]);
            surface.Invalidate();
        }
        void Flatten(VGridRows rows) { foreach (var r in rows) { if (!r.Visible) continue; shown.Add(r); if (r.Expanded) Flatten(r.ChildRows); } }
        internal void InvalidateRow(BaseRow r) => surface.Invalidate();
        BaseRow RowAt(int i) => i >= 0 && i < shown.Count ? shown[i] : null;
        public BaseRow GetRowByFieldName(string fieldName) => All(Rows).FirstOrDefault(r => r.Properties.FieldName == fieldName);
        public BaseRow GetRowByCaption(string caption) => All(Rows).FirstOrDefault(r => r.Properties.Caption == caption);
        static IEnumerable<BaseRow> All(VGridRows rows) { foreach (var r in rows) { yield return r; foreach (var c in All(r.ChildRows)) yield return c; } }
        public BaseRow FocusedRow { get => focusedRow; set => SetFocusedRow(value); }
        void SetFocusedRow(BaseRow r)
        {
            if (r == focusedRow) return;
            surface.CloseEditor(true);
            var old = focusedRow; focusedRow = r;
            int i = shown.IndexOf(r);
            syncing++;
            try { if (i >= 0 && i < surface.RowCount) surface.CurrentCell = surface[1, i]; } catch (InvalidOperationException) { } finally { syncing--; }
            FocusedRowChanged?.Invoke(this, new FocusedRowChangedEventArgs(r, old));
        }
        public void SelectRow(BaseRow row) => FocusedRow = row;
        public void ExpandAllRows() { foreach (var r in All(Rows)) r.Expanded = true; }
        public void CollapseAllRows() { foreach (var r in All(Rows)) r.Expanded = false; }
        string GetDisplayText(BaseRow r)
        {
            var item = EditorFor(r);
            var v = r.Properties.Value;
            if (!string.IsNullOrEmpty(r.Properties.Format.FormatString)) return r.Properties.Format.GetDisplayText(v);
            if (item != null && !(item is RepositoryItemCheckEdit)) return item.GetDisplayText(v);
            return v == null || v is DBNull || v is bool || v is Image ? "" : Convert.ToString(v);
        }
        RepositoryItem EditorFor(BaseRow r)
        {
            var item = r.Properties.RowEdit;
            if (CustomRecordCellEdit != null) { var e = new GetCustomRowCellEditEventArgs(r, 0, item); CustomRecordCellEdit(this, e); item = e.RepositoryItem; }
            return item;
        }
        void OnCellPainting(object sender, DataGridViewCellPaintingEventArgs e)
        {
            var r = RowAt(e.RowIndex);
            if (r == null) return;
            if (r is CategoryRow)
            {
                using (var b = new SolidBrush(SystemColors.ControlLight)) e.Graphics.FillRectangle(b, e.CellBounds);
                if (e.ColumnIndex == 0)
                {
                    var f = new Font(e.CellStyle.Font, FontStyle.Bold);
                    TextRenderer.DrawText(e.Graphics, (r.Expanded ? "- " : "+ ") + r.Properties.Caption, f, e.CellBounds, SystemColors.ControlText, TextFormatFlags.VerticalCenter | TextFormatFlags.Left);
                }
                e.Handled = true;
                return;
            }
            if (e.ColumnIndex == 0)
            {
                if (CustomDrawRowHeaderCell != null)
                {
                    var a = new CustomDrawRowHeaderCellEventArgs(new GraphicsCache(e.Graphics), e.CellBounds, r, r.Properties.Caption);
                    CustomDrawRowHeaderCell(this, a);
                    if (a.Handled) { e.Handled = true; return; }
                }
                e.CellStyle.Padding = new Padding(r.Level * 12, 0, 0, 0);
                return;
            }
            object value = r.Properties.Value;
            if (CustomDrawRowValueCell != null)
            {
                var ap = new AppearanceObject { BackColor = e.CellStyle.BackColor, ForeColor = e.CellStyle.ForeColor, Font = e.CellStyle.Font };
                var a = new CustomDrawRowValueCellEventArgs(new GraphicsCache(e.Graphics), e.CellBounds, ap, r, 0, value, System.Convert.ToString(e.FormattedValue));
                CustomDrawRowValueCell(this, a);
                if (a.Handled) { e.Handled = true; return; }
                if (ap.Options.UseBackColor) e.CellStyle.BackColor = ap.BackColor;
                if (ap.Options.UseForeColor) e.CellStyle.ForeColor = ap.ForeColor;
                if (a.CellText != System.Convert.ToString(e.FormattedValue))
                {
                    e.PaintBackground(e.CellBounds, (e.State & DataGridViewElementStates.Selected) != 0);
                    TextRenderer.DrawText(e.Graphics, a.CellText ?? "", e.CellStyle.Font, e.CellBounds, e.CellStyle.ForeColor, TextFormatFlags.VerticalCenter | TextFormatFlags.Left);
                    e.Handled = true;
                    return;
                }
            }
            GridSurface.PaintSpecial(e, EditorFor(r), value, value is bool);
        }
        void OnCellMouseClick(object sender, DataGridViewCellMouseEventArgs e)
        {
            var r = RowAt(e.RowIndex);
            if (r == null || e.Button != MouseButtons.Left) return;
            if (r is CategoryRow || (e.ColumnIndex == 0 && r.HasChildren)) { r.Expanded = !r.Expanded; return; }
            if (e.ColumnIndex != 1 || r != focusedRow) return;
            var item = EditorFor(r);
            if (item is RepositoryItemCheckEdit ci)
            {
                if (!CanEdit(r)) return;
                var v = ci.GetValue(ci.GetCheckState(r.Properties.Value) == CheckState.Checked ? CheckState.Unchecked : CheckState.Checked, r.Properties.Value);
                if (Validate(ref v)) SetRowValue(r, v);
                return;
            }
            ShowEditor();
        }
        bool CanEdit(BaseRow r) => r != null && !(r is CategoryRow) && OptionsBehavior.Editable && r.Enabled && r.Properties.AllowEdit && !r.Properties.ReadOnly;
        /// <summary>Opens the editor of the focused row's value.</summary>
        public void ShowEditor()
        {
            var r = focusedRow;
            if (!CanEdit(r)) return;
            var ce = new CancelEventArgs(); ShowingEditor?.Invoke(this, ce); if (ce.Cancel) return;
            var item = EditorFor(r) ?? new RepositoryItemTextEdit();
            if (item is RepositoryItemCheckEdit) return;
            var ed = surface.OpenEditor(shown.IndexOf(r), 1, item, r.Properties.Value);
            if (ed == null) return;
            ed.EditValueChanged += (s, e) => { if (ed.IsModified) CellValueChanging?.Invoke(this, new CellValueChangedEventArgs(r, 0, 0, ed.EditValue)); };
            ShownEditor?.Invoke(this, EventArgs.Empty);
        }
        public void CloseEditor() { if (surface.Editor != null) { surface.CloseEditor(true); HiddenEditor?.Invoke(this, EventArgs.Empty); } }
        public void HideEditor() { if (surface.Editor != null) { surface.CloseEditor(false); HiddenEditor?.Invoke(this, EventArgs.Empty); } }
        public bool PostEditor() => surface.PostEditor();
        bool Validate(ref object value)
        {
            var e = new BaseContainerValidateEditorEventArgs(value);
            ValidatingEditor?.Invoke(this, e);
            if (e.Valid) { value = e.Value; return true; }
            var iv = new InvalidValueExceptionEventArgs(e.ErrorText, value);
            InvalidValueException?.Invoke(this, iv);
            if (iv.ExceptionMode == ExceptionMode.DisplayError || iv.ExceptionMode == ExceptionMode.Default) MessageBox.Show(iv.ErrorText, iv.WindowCaption, MessageBoxButtons.OK, MessageBoxIcon.Error);
            return false;
        }
        bool PostValue(object value)
        {
            var r = RowAt(surface.EditRow);
            if (r == null) return true;
            if (!Validate(ref value)) return false;
            SetRowValue(r, value);
            return true;
        }
        internal virtual void SetRowValue(BaseRow r, object value)
        {
            r.Properties.SetValueCore(value);
            surface.Invalidate();
            CellValueChanged?.Invoke(this, new CellValueChangedEventArgs(r, 0, 0, value));
        }
        /// <summary>Sets a row's value as an edit of the user does (CellValueChanged).</summary>
        public void SetCellValue(BaseRow row, int recordIndex, object value) => SetRowValue(row, value);
        public object GetCellValue(BaseRow row, int recordIndex) => row?.Properties.Value;
        public string GetCellDisplayText(BaseRow row, int recordIndex) => row == null ? "" : GetDisplayText(row);
        public new bool Focus() => surface.Focus();
        public override Cursor Cursor { get => base.Cursor; set { base.Cursor = value; surface.Cursor = value; } }
    }

    public partial class PropertyGridOptionsCollectionEditor { public bool AllowMultiSelect { get; set; } = true; }

    /// <summary>A vertical grid of the properties of SelectedObject: its rows read and write them.</summary>
    public partial class PropertyGridControl : VGridControl
    {
        object selected;
        public object SelectedObject { get => selected; set { selected = value; RetrieveFields(); DataSourceChanged?.Invoke(this, EventArgs.Empty); } }
        /// <summary>Raised when SelectedObject is set.</summary>
        public event EventHandler DataSourceChanged;
        /// <summary>Options of the collection editor: kept without effect.</summary>
        public PropertyGridOptionsCollectionEditor OptionsCollectionEditor { get; } = new PropertyGridOptionsCollectionEditor();
        public object[] SelectedObjects { get => selected == null ? new object[0] : new[] { selected }; set => SelectedObject = value?.FirstOrDefault(); }
        /// <summary>Fills the rows from the selected object: its browsable properties when AutoGenerateRows or when no
        /// rows were given, else the given rows by field name.</summary>
        public void RetrieveFields()
        {
            if (selected == null) return;
            var props = TypeDescriptor.GetProperties(selected).Cast<PropertyDescriptor>().Where(p => p.IsBrowsable).ToList();
            BeginUpdate();
            try
            {
                if (AutoGenerateRows || Rows.Count == 0)
                {
                    Rows.Clear();
                    var cats = new Dictionary<string, CategoryRow>();
                    foreach (var p in OptionsBehavior.PropertySort == PropertySort.NoSort ? props : props.OrderBy(x => x.DisplayName).ToList())
                    {
                        var row = new EditorRow(p.Name);
                        row.Properties.Caption = p.DisplayName; row.Properties.ReadOnly = p.IsReadOnly;
                        if (p.PropertyType == typeof(bool)) row.Properties.RowEdit = new RepositoryItemCheckEdit();
                        if (OptionsBehavior.PropertySort == PropertySort.Categorized || OptionsBehavior.PropertySort == PropertySort.CategorizedAlphabetical)
                        {
                            if (!cats.TryGetValue(p.Category ?? "", out var cat)) { cat = new CategoryRow(p.Category ?? ""); cats[p.Category ?? ""] = cat; Rows.Add(cat); }
                            cat.ChildRows.Add(row);
                        }
                        else Rows.Add(row);
                    }
                }
                foreach (var r in AllRows(Rows))
                {
                    var p = props.FirstOrDefault(x => x.Name == r.Properties.FieldName);
                    if (p != null) r.Properties.SetValueCore(p.GetValue(selected));
                }
            }
            finally { EndUpdate(); }
        }
        static IEnumerable<BaseRow> AllRows(VGridRows rows) { foreach (var r in rows) { yield return r; foreach (var c in AllRows(r.ChildRows)) yield return c; } }
        public void RefreshAllProperties() => RetrieveFields();
        internal override void SetRowValue(BaseRow r, object value)
        {
            var p = selected == null ? null : TypeDescriptor.GetProperties(selected).Find(r.Properties.FieldName, false);
            if (p != null && !p.IsReadOnly)
            {
                object v = value;
                try { if (v != null && !p.PropertyType.IsInstanceOfType(v)) v = p.Converter.CanConvertFrom(v.GetType()) ? p.Converter.ConvertFrom(v) : Convert.ChangeType(v, p.PropertyType); } catch (Exception ex) when (ex is FormatException || ex is InvalidCastException || ex is NotSupportedException) { }
                p.SetValue(selected, v);
                value = p.GetValue(selected);
            }
            base.SetRowValue(r, value);
        }
    }
}

namespace DevExpress.XtraVerticalGrid.Rows
{
    public partial class RowProperties
    {
        internal BaseRow row;
        object value;
        string caption = "";
        public string Caption { get => caption; set { caption = value ?? ""; row?.grid?.InvalidateRow(row); } }
        public string FieldName { get; set; } = "";
        public object Value { get => value; set { this.value = value; row?.grid?.InvalidateRow(row); } }
        internal void SetValueCore(object v) => value = v;
        public RepositoryItem RowEdit { get; set; }
        public bool ReadOnly { get; set; }
        public bool AllowEdit { get; set; } = true;
        public string ToolTip { get; set; } = "";
        public FormatInfo Format { get; } = new FormatInfo();
        public int ImageIndex { get; set; } = -1;
        public Type RowType { get; set; }
        public string UnboundExpression { get; set; } = "";
    }
    public partial class VGridOptionsRow { public bool AllowMove { get; set; } = true; public bool AllowSize { get; set; } = true; public bool AllowFocus { get; set; } = true; public bool AllowMoveToCustomizationForm { get; set; } = true; public bool ShowInCustomizationForm { get; set; } = true; public bool DblClickExpanding { get; set; } = true; }

    public abstract partial class BaseRow : Component
    {
        internal DevExpress.XtraVerticalGrid.VGridControl grid;
        internal BaseRow parentRow;
        internal DevExpress.XtraVerticalGrid.VGridRows owner;
        bool visible = true, expanded = true, enabled = true;
        protected BaseRow() { Properties = new RowProperties { row = this }; ChildRows = new DevExpress.XtraVerticalGrid.VGridRows(null, this); }
        protected BaseRow(string fieldName) : this() { Properties.FieldName = fieldName ?? ""; Name = fieldName ?? ""; }
        internal DevExpress.XtraVerticalGrid.VGridControl Grid => grid ?? parentRow?.Grid;
        public string Name { get; set; } = "";
        public object Tag { get; set; }
        public RowProperties Properties { get; }
        public DevExpress.XtraVerticalGrid.VGridRows ChildRows { get; }
        public BaseRow ParentRow => parentRow;
        public bool HasChildren => ChildRows.Count > 0;
        public int Index => owner?.IndexOf(this) ?? -1;
        public int Level { get { int l = 0; for (var p = parentRow; p != null; p = p.parentRow) l++; return l; } }
        public bool Visible { get => visible; set { visible = value; Grid?.OnRowsChanged(); } }
        public bool Expanded { get => expanded; set { expanded = value; Grid?.OnRowsChanged(); } }
        public bool Enabled { get => enabled; set { enabled = value; Grid?.InvalidateRow(this); } }
        public int Height { get; set; } = -1;
        public VGridOptionsRow OptionsRow { get; } = new VGridOptionsRow();
        public AppearanceObject Appearance { get; } = new AppearanceObject();
        public AppearanceObject AppearanceCell { get; } = new AppearanceObject();
        public bool Fixed { get; set; }
    }
    public partial class EditorRow : BaseRow
    {
        public EditorRow() { }
        public EditorRow(string fieldName) : base(fieldName) { }
    }
    public partial class CategoryRow : BaseRow
    {
        public CategoryRow() { }
        public CategoryRow(string caption) { Properties.Caption = caption ?? ""; }
    }
    public partial class MultiEditorRow : BaseRow { }
}

namespace DevExpress.XtraVerticalGrid.Events
{
    using DevExpress.XtraVerticalGrid.Rows;

    public partial class RowEventArgs : EventArgs
    {
        public RowEventArgs(BaseRow row) { Row = row; }
        public BaseRow Row { get; }
    }
    public partial class CellValueChangedEventArgs : RowEventArgs
    {
        public CellValueChangedEventArgs(BaseRow row, int recordIndex, int cellIndex, object value) : base(row) { RecordIndex = recordIndex; CellIndex = cellIndex; Value = value; }
        public int RecordIndex { get; }
        public int CellIndex { get; }
        public object Value { get; set; }
    }
    public delegate void CellValueChangedEventHandler(object sender, CellValueChangedEventArgs e);
    public partial class FocusedRowChangedEventArgs : RowEventArgs
    {
        public FocusedRowChangedEventArgs(BaseRow row, BaseRow oldRow) : base(row) { OldRow = oldRow; }
        public BaseRow OldRow { get; }
    }
    public delegate void FocusedRowChangedEventHandler(object sender, FocusedRowChangedEventArgs e);
    public partial class GetCustomRowCellEditEventArgs : RowEventArgs
    {
        public GetCustomRowCellEditEventArgs(BaseRow row, int recordIndex, RepositoryItem item) : base(row) { RecordIndex = recordIndex; RepositoryItem = item; }
        public int RecordIndex { get; }
        public int CellIndex => 0;
        public RepositoryItem RepositoryItem { get; set; }
    }
    public delegate void GetCustomRowCellEditEventHandler(object sender, GetCustomRowCellEditEventArgs e);
    public partial class CustomDrawRowHeaderCellEventArgs : RowEventArgs
    {
        public CustomDrawRowHeaderCellEventArgs(GraphicsCache cache, Rectangle bounds, BaseRow row, string caption) : base(row) { Cache = cache; Bounds = bounds; Caption = caption; }
        public GraphicsCache Cache { get; }
        public Graphics Graphics => Cache.Graphics;
        public Rectangle Bounds { get; }
        public string Caption { get; set; }
        public bool Handled { get; set; }
        public AppearanceObject Appearance { get; } = new AppearanceObject();
    }
    public delegate void CustomDrawRowHeaderCellEventHandler(object sender, CustomDrawRowHeaderCellEventArgs e);
    public partial class CustomDrawRowValueCellEventArgs : RowEventArgs
    {
        public CustomDrawRowValueCellEventArgs(GraphicsCache cache, Rectangle bounds, AppearanceObject appearance, BaseRow row, int recordIndex, object cellValue, string cellText) : base(row)
        { Cache = cache; Bounds = bounds; Appearance = appearance; RecordIndex = recordIndex; CellValue = cellValue; CellText = cellText; }
        public GraphicsCache Cache { get; }
        public Graphics Graphics => Cache.Graphics;
        public Rectangle Bounds { get; }
        public AppearanceObject Appearance { get; }
        public int RecordIndex { get; }
        public int CellIndex => 0;
        public object CellValue { get; }
        public string CellText { get; set; }
        public bool Handled { get; set; }
    }
    public delegate void CustomDrawRowValueCellEventHandler(object sender, CustomDrawRowValueCellEventArgs e);
}
