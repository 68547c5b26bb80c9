// Stand-in for the DevExpress.XtraGrid assembly: GridView, the table view of a grid control. Not served here;
// written from this program's callers. The rows are drawn on a DataGridView in virtual mode; a click or a key opens
// the cell's repository-item editor over the cell, and leaving it posts the value (ValidatingEditor, then
// SetRowCellValue, which raises CellValueChanged). Clicks raise RowCellClick/RowClick, moves FocusedRowChanged;
// CustomDrawCell, RowCellStyle, RowStyle and CustomDrawRowIndicator are raised while the rows are drawn.
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Linq;
using System.Windows.Forms;
using DevExpress.Utils;
using DevExpress.Utils.Drawing;
using DevExpress.XtraEditors;
using DevExpress.XtraEditors.Container;
using DevExpress.XtraEditors.Repository;
using DevExpress.XtraGrid.Columns;
using DevExpress.XtraGrid.Views.Base;
using DevExpress.XtraGrid.Views.Grid.ViewInfo;

namespace DevExpress.XtraGrid.Views.Grid
{
    public partial class GridView : ColumnView
    {
        readonly GridSurface surface;
        int syncing;
        int indicatorWidth = -1;
        int rowHeight = -1;

        public GridView()
        {
            surface = new GridSurface();
            surface.CellValueNeeded += (s, e) => { var c = ColumnAt(e.ColumnIndex); if (c != null && IsValidRowHandle(e.RowIndex)) e.Value = GetRowCellDisplayText(e.RowIndex, c); };
            surface.CellPainting += OnCellPainting;
            surface.CellFormatting += OnCellFormatting;
            surface.CurrentCellChanged += OnSurfaceCurrentCellChanged;
            surface.SelectionChanged += (s, e) => { if (syncing == 0) RaiseSelectionChanged(CollectionChangeAction.Refresh, GridControl.InvalidRowHandle); };
            surface.CellMouseDown += OnCellMouseDown;
            surface.CellMouseClick += OnCellMouseClick;
            surface.CellMouseDoubleClick += (s, e) => { if (e.RowIndex >= 0 && e.ColumnIndex >= 0 && CanEdit(e.RowIndex, ColumnAt(e.ColumnIndex)) && OptionsBehavior.EditorShowMode == EditorShowMode.DoubleClick) ShowEditor(); };
            surface.ColumnHeaderMouseClick += OnHeaderClick;
            surface.KeyDown += OnSurfaceKeyDown;
            surface.KeyPress += OnSurfaceKeyPress;
            surface.KeyUp += (s, e) => RaiseKeyUp(e);
            surface.Click += (s, e) => RaiseClick(e);
            surface.DoubleClick += (s, e) => RaiseDoubleClick(e);
            surface.MouseDown += (s, e) => RaiseMouseDown(e);
            surface.MouseUp += OnSurfaceMouseUp;
            surface.MouseMove += (s, e) => RaiseMouseMove(e);
            surface.MouseWheel += (s, e) => RaiseMouseWheel(e);
            surface.MouseEnter += (s, e) => RaiseMouseEnter(e);
            surface.MouseLeave += (s, e) => RaiseMouseLeave(e);
            surface.GotFocus += (s, e) => RaiseGotFocus(e);
            surface.LostFocus += (s, e) => RaiseLostFocus(e);
            surface.ColumnWidthChanged += (s, e) => { if (syncing == 0 && e.Column.Tag is GridColumn gc) { syncing++; try { gc.Width = e.Column.Width; } finally { syncing--; } } };
            surface.ColumnDisplayIndexChanged += OnColumnDisplayIndexChanged;
            surface.PostValue = PostEditorValue;
            surface.EditorClosed += (s, e) => RaiseHiddenEditor();
            OptionsView.Changed = ApplyOptions;
            OptionsSelection.Changed = ApplyOptions;
            OptionsBehavior.Changed = ApplyOptions;
            ApplyOptions();
        }
        public GridView(GridControl grid) : this() { GridControl = grid; }
        internal override GridSurface Surface => surface;

        public GridOptionsView OptionsView { get; } = new GridOptionsView();
        public override ColumnViewOptionsSelection OptionsSelection => optionsSelection;
        readonly GridOptionsSelection optionsSelection = new GridOptionsSelection();
        GridOptionsSelection SelectionOptions => optionsSelection;
        public new GridOptionsSelection OptionsSelectionEx => optionsSelection;
        public override ColumnViewOptionsBehavior OptionsBehavior => optionsBehavior;
        readonly GridOptionsBehavior optionsBehavior = new GridOptionsBehavior();
        public GridOptionsCustomization OptionsCustomization { get; } = new GridOptionsCustomization();
        public GridOptionsFilter OptionsFilter { get; } = new GridOptionsFilter();
        public GridOptionsPrint OptionsPrint { get; } = new GridOptionsPrint();
        public GridOptionsMenu OptionsMenu { get; } = new GridOptionsMenu();
        public GridOptionsDetail OptionsDetail { get; } = new GridOptionsDetail();
        public GridViewAppearances Appearance { get; } = new GridViewAppearances();
        public GridViewPrintAppearances AppearancePrint { get; } = new GridViewPrintAppearances();
        public GridSummaryItemCollection GroupSummary { get; } = new GridSummaryItemCollection();
        public DrawFocusRectStyle FocusRectStyle { get; set; }
        public string GroupFormat { get; set; } = "";
        public string GroupPanelText { get; set; } = "";
        public int GroupCount { get; set; }
        public int LevelIndent { get; set; } = -1;
        public int DetailHeight { get; set; } = 350;
        public int FixedLineWidth { get; set; } = 2;
        public int ColumnPanelRowHeight { get; set; } = -1;
        public int HorzScrollStep { get; set; }
        public ScrollVisibility HorzScrollVisibility { get; set; }
        public ScrollVisibility VertScrollVisibility { get; set; }
        public Rectangle CustomizationFormBounds { get; set; }
        public int PreviewFieldName { get; set; }
        public int TopRowIndex { get => surface.FirstDisplayedScrollingRowIndex; set { if (value >= 0 && value < surface.RowCount) surface.FirstDisplayedScrollingRowIndex = value; } }
        public int IndicatorWidth { get => indicatorWidth; set { indicatorWidth = value; ApplyOptions(); } }
        public int RowHeight { get => rowHeight; set { rowHeight = value; ApplyOptions(); } }
        public int RowSeparatorHeight { get; set; }

        public event RowCellClickEventHandler RowCellClick;
        public event RowClickEventHandler RowClick;
        public event CustomRowCellEditEventHandler CustomRowCellEdit;
        public event CustomRowCellEditEventHandler CustomRowCellEditForEditing;
        public event RowCellCustomDrawEventHandler CustomDrawCell;
        public event RowIndicatorCustomDrawEventHandler CustomDrawRowIndicator;
        public event ColumnHeaderCustomDrawEventHandler CustomDrawColumnHeader;
        public event RowCellStyleEventHandler RowCellStyle;
        public event RowStyleEventHandler RowStyle;
        public event CellMergeEventHandler CellMerge;
        public event PopupMenuShowingEventHandler PopupMenuShowing;
        public event CustomColumnSortEventHandler CustomColumnGroup;

        // ---------- layout ----------
        void ApplyOptions()
        {
            if (surface == null) return;
            surface.RowHeadersVisible = OptionsView.ShowIndicator;
            if (indicatorWidth > 0) surface.RowHeadersWidth = Math.Max(4, indicatorWidth);
            surface.ColumnHeadersVisible = OptionsView.ShowColumnHeaders;
            surface.MultiSelect = OptionsSelection.MultiSelect;
            surface.SelectionMode = OptionsSelection.MultiSelect && optionsSelection.MultiSelectMode == GridMultiSelectMode.CellSelect ? DataGridViewSelectionMode.CellSelect : DataGridViewSelectionMode.FullRowSelect;
            surface.AutoSizeRowsMode = OptionsView.RowAutoHeight ? DataGridViewAutoSizeRowsMode.AllCells : DataGridViewAutoSizeRowsMode.None;
            if (rowHeight > 0) surface.RowTemplate.Height = rowHeight;
            surface.AllowUserToOrderColumns = OptionsCustomization.AllowColumnMoving;
        }
        internal override void OnGridControlChanged()
        {
            var g = GridControl;
            if (g != null && g.MainView == this && surface.Parent != g) { surface.Dock = DockStyle.Fill; g.Controls.Add(surface); }
        }
        /// <summary>The columns as shown: visible ones, in VisibleIndex order (banded views: band by band).</summary>
        internal virtual List<GridColumn> DisplayColumns() => Columns.Cast<GridColumn>().Where(c => c.Visible).OrderBy(c => c.VisibleIndex).ThenBy(c => Columns.IndexOf(c)).ToList();
        /// <summary>Rebuilds the columns of the surface from the view's columns.</summary>
        public override void LayoutChanged()
        {
            if (UpdateLock > 0 || surface == null) return;
            CloseEditor();
            syncing++;
            try
            {
                ApplyOptions();
                var cols = DisplayColumns();
                surface.SuspendLayout();
                surface.Columns.Clear();
                foreach (var c in cols)
                {
                    var dc = new DataGridViewTextBoxColumn
                    {
                        Name = string.IsNullOrEmpty(c.Name) ? c.FieldName : c.Name,
                        HeaderText = c.OptionsColumn.ShowCaption ? c.GetCaption() : "",
                        Width = Math.Max(c.MinWidth > 0 ? c.MinWidth : 5, c.Width),
                        Tag = c,
                        SortMode = DataGridViewColumnSortMode.Programmatic,
                        Resizable = c.OptionsColumn.AllowSize && !c.OptionsColumn.FixedWidth && OptionsCustomization.AllowColumnResizing ? DataGridViewTriState.True : DataGridViewTriState.False,
                        Frozen = c.Fixed == FixedStyle.Left,
                        ValueType = typeof(string),
                    };
                    if (c.MinWidth > 0) dc.MinimumWidth = Math.Min(c.MinWidth, Math.Max(2, dc.Width));
                    GridSurface.ApplyAppearance(dc.HeaderCell.Style, Appearance.HeaderPanel);
                    GridSurface.ApplyAppearance(dc.HeaderCell.Style, c.AppearanceHeader);
                    GridSurface.ApplyAppearance(dc.DefaultCellStyle, Appearance.Row);
                    GridSurface.ApplyAppearance(dc.DefaultCellStyle, c.AppearanceCell);
                    surface.Columns.Add(dc);
                }
                if (!OptionsView.ColumnAutoWidth || cols.Count == 0) { }
                else foreach (DataGridViewColumn dc in surface.Columns) dc.FillWeight = Math.Max(1, dc.Width);
                surface.AutoSizeColumnsMode = OptionsView.ColumnAutoWidth && cols.Count > 0 ? DataGridViewAutoSizeColumnsMode.Fill : DataGridViewAutoSizeColumnsMode.None;
                UpdateSortGlyphs();
                surface.ResumeLayout();
            }
            finally { syncing--; }
            OnRowsChanged();
        }
        void UpdateSortGlyphs()
        {
            foreach (DataGridViewColumn dc in surface.Columns)
            {
                var o = GetSortOrderOf((GridColumn)dc.Tag);
                dc.HeaderCell.SortGlyphDirection = o == DevExpress.Data.ColumnSortOrder.Ascending ? SortOrder.Ascending : o == DevExpress.Data.ColumnSortOrder.Descending ? SortOrder.Descending : SortOrder.None;
            }
        }
        DevExpress.Data.ColumnSortOrder GetSortOrderOf(GridColumn c) => SortInfo[c]?.SortOrder ?? DevExpress.Data.ColumnSortOrder.None;
        internal override void OnRowsChanged()
        {
            if (surface == null) return;
            syncing++;
            try
            {
                if (surface.RowCount != RowCount) { surface.RowCount = 0; if (RowCount > 0 && surface.ColumnCount > 0) surface.RowCount = RowCount; }
                UpdateSortGlyphs();
                surface.Invalidate();
            }
            finally { syncing--; }
        }
        void OnColumnDisplayIndexChanged(object sender, DataGridViewColumnEventArgs e)
        {
            if (syncing > 0) return;
            syncing++;
            try { foreach (DataGridViewColumn dc in surface.Columns) if (dc.Tag is GridColumn gc) gc.VisibleIndex = dc.DisplayIndex; }
            finally { syncing--; }
        }
        internal override void OnColumnLayoutChanged(GridColumn c) { if (syncing == 0) base.OnColumnLayoutChanged(c); }
        internal GridColumn ColumnAt(int surfaceColumn) => surfaceColumn >= 0 && surfaceColumn < surface.ColumnCount ? surface.Columns[surfaceColumn].Tag as GridColumn : null;
        int SurfaceIndexOf(GridColumn c) { for (int i = 0; i < surface.ColumnCount; i++) if (surface.Columns[i].Tag == c) return i; return -1; }
        internal override void BestFitColumn(GridColumn c)
        {
            int i = SurfaceIndexOf(c);
            if (i >= 0) { surface.AutoResizeColumn(i, DataGridViewAutoSizeColumnMode.AllCells); c.Width = surface.Columns[i].Width; }
        }

        // ---------- focus and selection ----------
        internal override void SyncFocusToSurface()
        {
            if (surface == null || syncing > 0) return;
            syncing++;
            try
            {
                int r = FocusedRowHandle;
                if (r >= 0 && r < surface.RowCount && surface.ColumnCount > 0)
                {
                    int ci = FocusedColumn != null ? SurfaceIndexOf(FocusedColumn) : -1;
                    if (ci < 0) ci = surface.CurrentCell != null ? surface.CurrentCell.ColumnIndex : FirstVisibleSurfaceColumn();
                    if (ci >= 0)
                    {
                        bool keep = OptionsSelection.MultiSelect;
                        var sel = keep ? surface.SelectedRows.Cast<DataGridViewRow>().Select(x => x.Index).ToList() : null;
                        surface.CurrentCell = surface[ci, r];
                        if (keep) foreach (var i in sel) surface.Rows[i].Selected = true;
                    }
                }
                else if (r < 0 && surface.CurrentCell != null && surface.RowCount == 0) { }
            }
            catch (InvalidOperationException) { }
            finally { syncing--; }
        }
        int FirstVisibleSurfaceColumn() { for (int i = 0; i < surface.ColumnCount; i++) if (surface.Columns[i].Visible) return i; return -1; }
        void OnSurfaceCurrentCellChanged(object sender, EventArgs e)
        {
            if (syncing > 0 || surface.CurrentCell == null) return;
            syncing++;
            try
            {
                SetFocusedColumnFromSurface(ColumnAt(surface.CurrentCell.ColumnIndex));
                SetFocusedRow(surface.CurrentCell.RowIndex, false);
            }
            finally { syncing--; }
        }
        public override int[] GetSelectedRows()
        {
            if (!OptionsSelection.MultiSelect) return base.GetSelectedRows();
            var rows = optionsSelection.MultiSelectMode == GridMultiSelectMode.CellSelect
                ? surface.SelectedCells.Cast<DataGridViewCell>().Select(c => c.RowIndex).Distinct()
                : surface.SelectedRows.Cast<DataGridViewRow>().Select(r => r.Index);
            return rows.Where(IsValidRowHandle).OrderBy(x => x).ToArray();
        }
        public override void SelectRow(int rowHandle)
        {
            if (!IsValidRowHandle(rowHandle) || rowHandle >= surface.RowCount) return;
            if (!OptionsSelection.MultiSelect) { FocusedRowHandle = rowHandle; return; }
            surface.Rows[rowHandle].Selected = true;
        }
        public override void UnselectRow(int rowHandle) { if (IsValidRowHandle(rowHandle) && rowHandle < surface.RowCount) surface.Rows[rowHandle].Selected = false; }
        public override void ClearSelection() => surface.ClearSelection();
        public override void SelectAll() { if (OptionsSelection.MultiSelect) surface.SelectAll(); }
        public void SelectCell(int rowHandle, GridColumn column) { int i = SurfaceIndexOf(column); if (i >= 0 && IsValidRowHandle(rowHandle) && rowHandle < surface.RowCount) surface[i, rowHandle].Selected = true; }
        public void SelectCells(int startRowHandle, GridColumn startColumn, int endRowHandle, GridColumn endColumn)
        {
            int c1 = SurfaceIndexOf(startColumn), c2 = SurfaceIndexOf(endColumn);
            for (int r = Math.Min(startRowHandle, endRowHandle); r <= Math.Max(startRowHandle, endRowHandle); r++)
                for (int c = Math.Min(c1, c2); c <= Math.Max(c1, c2); c++) if (c >= 0 && r >= 0 && r < surface.RowCount) surface[c, r].Selected = true;
        }
        public GridCell[] GetSelectedCells() => surface.SelectedCells.Cast<DataGridViewCell>().Select(c => new GridCell(c.RowIndex, ColumnAt(c.ColumnIndex))).ToArray();
        public GridColumn[] GetSelectedCells(int rowHandle) => surface.SelectedCells.Cast<DataGridViewCell>().Where(c => c.RowIndex == rowHandle).Select(c => ColumnAt(c.ColumnIndex)).ToArray();

        // ---------- hit test ----------
        public GridHitInfo CalcHitInfo(Point pt)
        {
            var hi = surface.HitTest(pt.X, pt.Y);
            var r = new GridHitInfo { HitPoint = pt, View = this };
            switch (hi.Type)
            {
                case DataGridViewHitTestType.Cell: r.HitTest = GridHitTest.RowCell; r.RowHandle = hi.RowIndex; r.Column = ColumnAt(hi.ColumnIndex); break;
                case DataGridViewHitTestType.RowHeader: r.HitTest = GridHitTest.RowIndicator; r.RowHandle = hi.RowIndex; break;
                case DataGridViewHitTestType.ColumnHeader: r.HitTest = GridHitTest.Column; r.Column = ColumnAt(hi.ColumnIndex); break;
                case DataGridViewHitTestType.TopLeftHeader: r.HitTest = GridHitTest.ColumnPanel; break;
                default: r.HitTest = GridHitTest.EmptyRow; break;
            }
            if (r.Column != null) r.Band = (r.Column as DevExpress.XtraGrid.Views.BandedGrid.BandedGridColumn)?.OwnerBand;
            return r;
        }
        public GridHitInfo CalcHitInfo(int x, int y) => CalcHitInfo(new Point(x, y));

        // ---------- mouse and keys ----------
        void OnCellMouseDown(object sender, DataGridViewCellMouseEventArgs e)
        {
            if (surface.Editor != null && (e.RowIndex != surface.EditRow || e.ColumnIndex != surface.EditCol)) CloseEditor();
            if (e.Button == MouseButtons.Right && e.RowIndex >= 0 && e.ColumnIndex >= 0 && !OptionsSelection.MultiSelect)
                try { surface.CurrentCell = surface[e.ColumnIndex, e.RowIndex]; } catch (InvalidOperationException) { }
        }
        void OnCellMouseClick(object sender, DataGridViewCellMouseEventArgs e)
        {
            if (e.RowIndex < 0) return;
            var me = new DXMouseEventArgs(e.Button, e.Clicks, e.X + surface.GetCellDisplayRectangle(e.ColumnIndex, e.RowIndex, false).X, e.Y + surface.GetCellDisplayRectangle(e.ColumnIndex, e.RowIndex, false).Y, 0);
            var col = ColumnAt(e.ColumnIndex);
            var hit = CalcHitInfo(me.Location);
            if (col != null)
            {
                var rc = new RowCellClickEventArgs(me, e.RowIndex, col) { CellValue = GetRowCellValue(e.RowIndex, col), HitInfo = hit };
                RowCellClick?.Invoke(this, rc);
                if (rc.Handled) return;
            }
            RowClick?.Invoke(this, new RowClickEventArgs(me, e.RowIndex) { HitInfo = hit });
            if (e.Button != MouseButtons.Left || col == null || e.RowIndex != FocusedRowHandle) return;
            var item = GetEditorFor(e.RowIndex, col, true);
            if (IsCheckItem(item, col))
            {
                if (CanEdit(e.RowIndex, col)) ToggleCheck(e.RowIndex, col, item as RepositoryItemCheckEdit);
                return;
            }
            if (OptionsBehavior.EditorShowMode != EditorShowMode.DoubleClick) ShowEditor();
        }
        bool IsCheckItem(RepositoryItem item, GridColumn c) => item is RepositoryItemCheckEdit || (item == null && GetColumnType(c) == typeof(bool));
        void ToggleCheck(int row, GridColumn c, RepositoryItemCheckEdit item)
        {
            object old = GetRowCellValue(row, c);
            object v;
            if (item != null) v = item.GetValue(item.GetCheckState(old) == CheckState.Checked ? CheckState.Unchecked : CheckState.Checked, old);
            else v = !(old is bool b && b);
            if (!RaiseShowingEditor()) return;
            RaiseCellValueChanging(row, c, v);
            if (!ValidateEditorValue(ref v)) return;
            SetRowCellValue(row, c, v);
            if (item != null) item.RaiseCheckedChanged(item.OwnerEdit ?? (object)item);
        }
        void OnHeaderClick(object sender, DataGridViewCellMouseEventArgs e)
        {
            var c = ColumnAt(e.ColumnIndex);
            if (c == null || e.Button != MouseButtons.Left) return;
            if (!OptionsCustomization.AllowSort || !c.OptionsColumn.AllowSort) return;
            var o = GetSortOrderOf(c);
            bool add = (Control.ModifierKeys & Keys.Shift) != 0;
            BeginUpdate();
            try
            {
                if (!add) { var keep = SortInfo.Cast<GridColumnSortInfo>().Where(s => s.Column == c).ToList(); SortInfo.Clear(); }
                SortInfo.Add(new GridColumnSortInfo(c, o == DevExpress.Data.ColumnSortOrder.Ascending ? DevExpress.Data.ColumnSortOrder.Descending : DevExpress.Data.ColumnSortOrder.Ascending));
            }
            finally { UpdateLock--; }
            RefreshData();
        }
        void OnSurfaceMouseUp(object sender, MouseEventArgs e)
        {
            RaiseMouseUp(e);
            if (e.Button != MouseButtons.Right) return;
            var hit = CalcHitInfo(e.Location);
            var menuType = hit.InColumnPanel ? GridMenuType.Column : hit.InRow ? GridMenuType.Row : GridMenuType.User;
            var menu = new DevExpress.XtraGrid.Menu.GridViewMenu(this);
            var args = new PopupMenuShowingEventArgs(menuType, menu, hit, e.Location);
            PopupMenuShowing?.Invoke(this, args);
            if (args.Allow && args.Menu != null && args.Menu.Items.Count > 0) args.Menu.ShowPopup(surface, e.Location);
        }
        void OnSurfaceKeyDown(object sender, KeyEventArgs e)
        {
            RaiseKeyDown(e);
            if (e.Handled) return;
            if (e.KeyCode == Keys.F2 || (e.KeyCode == Keys.Enter && surface.Editor == null)) { ShowEditor(); e.Handled = true; }
            else if (e.KeyCode == Keys.Space && FocusedColumn != null && IsCheckItem(GetEditorFor(FocusedRowHandle, FocusedColumn, true), FocusedColumn) && CanEdit(FocusedRowHandle, FocusedColumn))
            { ToggleCheck(FocusedRowHandle, FocusedColumn, GetEditorFor(FocusedRowHandle, FocusedColumn, true) as RepositoryItemCheckEdit); e.Handled = true; }
            else if (e.KeyCode == Keys.Delete && e.Control && OptionsBehavior.AllowDeleteRows == DefaultBoolean.True) { DeleteSelectedRows(); e.Handled = true; }
        }
        void OnSurfaceKeyPress(object sender, KeyPressEventArgs e)
        {
            RaiseKeyPress(e);
            if (e.Handled || char.IsControl(e.KeyChar) || surface.Editor != null) return;
            var col = FocusedColumn;
            if (col == null || !CanEdit(FocusedRowHandle, col)) return;
            var ed = ShowEditorCore();
            if (ed is TextEdit t && !(ed is ComboBoxEdit) && !t.Properties.ReadOnly) { t.EditValue = e.KeyChar.ToString(); t.IsModified = true; t.SelectionStart = 1; e.Handled = true; }
        }

        // ---------- editing ----------
        /// <summary>The repository item of a cell: CustomRowCellEdit(ForEditing) may replace the column's.</summary>
        internal RepositoryItem GetEditorFor(int row, GridColumn c, bool forEditing)
        {
            var item = c.ColumnEdit;
            if (CustomRowCellEdit != null)
            {
                var e = new CustomRowCellEditEventArgs(row, c, item) { CellValue = GetRowCellValue(row, c) };
                CustomRowCellEdit(this, e); item = e.RepositoryItem;
            }
            if (forEditing && CustomRowCellEditForEditing != null)
            {
                var e = new CustomRowCellEditEventArgs(row, c, item) { CellValue = GetRowCellValue(row, c) };
                CustomRowCellEditForEditing(this, e); item = e.RepositoryItem;
            }
            return item;
        }
        internal bool CanEdit(int row, GridColumn c)
            => c != null && IsValidRowHandle(row) && OptionsBehavior.Editable && c.OptionsColumn.AllowEdit && c.OptionsColumn.AllowFocus;
        public override BaseEdit ActiveEditor => surface.Editor;
        /// <summary>Opens the editor of the focused cell.</summary>
        public override void ShowEditor() => ShowEditorCore();
        BaseEdit ShowEditorCore()
        {
            var col = FocusedColumn ?? ColumnAt(surface.CurrentCell?.ColumnIndex ?? -1);
            int row = FocusedRowHandle;
            if (col == null || !CanEdit(row, col)) return null;
            if (surface.Editor != null && surface.EditRow == row && ColumnAt(surface.EditCol) == col) return surface.Editor;
            if (!RaiseShowingEditor()) return null;
            var item = GetEditorFor(row, col, true) ?? DefaultItemFor(col);
            if (IsCheckItem(item, col)) return null;
            int ci = SurfaceIndexOf(col);
            if (ci < 0) return null;
            var ed = surface.OpenEditor(row, ci, item, GetRowCellValue(row, col));
            if (ed == null) return null;
            ed.Properties.ReadOnly = item.ReadOnly || OptionsBehavior.ReadOnly || col.OptionsColumn.ReadOnly;
            ed.EditValueChanged += (s, e) => { if (ed.IsModified) RaiseCellValueChanging(row, col, ed.EditValue); };
            RaiseShownEditor();
            return ed;
        }
        RepositoryItem DefaultItemFor(GridColumn c)
        {
            var t = GetColumnType(c);
            if (t == typeof(bool)) return new RepositoryItemCheckEdit();
            if (t == typeof(Image) || t == typeof(byte[])) return new RepositoryItemPictureEdit();
            return new RepositoryItemTextEdit();
        }
        bool PostEditorValue(object value)
        {
            int row = surface.EditRow;
            var col = ColumnAt(surface.EditCol);
            if (col == null || !IsValidRowHandle(row)) return true;
            if (OptionsBehavior.ReadOnly || col.OptionsColumn.ReadOnly) return true;
            if (!ValidateEditorValue(ref value)) return OptionsBehavior.AllowValidationErrors;
            SetRowCellValue(row, col, value);
            return true;
        }
        public override void CloseEditor() { if (surface != null && surface.Editor != null) surface.CloseEditor(true); }
        public override void HideEditor() { if (surface.Editor != null) surface.CloseEditor(false); }
        public override bool PostEditor() => surface.PostEditor();
        public void RefreshRow(int rowHandle) => surface.InvalidateRow(rowHandle);
        public void RefreshRowCell(int rowHandle, GridColumn column) => surface.InvalidateRow(rowHandle);
        public void RefreshCell(int rowHandle, GridColumn column) => surface.InvalidateRow(rowHandle);
        public void InvalidateRow(int rowHandle) => surface.InvalidateRow(rowHandle);
        public void InvalidateRowCell(int rowHandle, GridColumn column) => surface.InvalidateRow(rowHandle);
        public void InvalidateColumnHeader(GridColumn column) => surface.Invalidate();
        public void InvalidateRowIndicator(int rowHandle) => surface.InvalidateRow(rowHandle);
        public void MakeRowVisible(int rowHandle) { if (IsValidRowHandle(rowHandle) && rowHandle < surface.RowCount) { try { surface.FirstDisplayedScrollingRowIndex = rowHandle; } catch (InvalidOperationException) { } } }
        public void MakeColumnVisible(GridColumn column) { }

        // ---------- groups (rows are not grouped here; grouped columns only sort) ----------
        public void ExpandAllGroups() { }
        public void CollapseAllGroups() { }
        public bool GetRowExpanded(int rowHandle) => true;
        public void SetRowExpanded(int rowHandle, bool expanded) { }
        public void ExpandMasterRow(int rowHandle) { }
        public int GetChildRowCount(int rowHandle) => 0;
        public int GetChildRowHandle(int rowHandle, int childIndex) => GridControl.InvalidRowHandle;
        public int GetParentRowHandle(int rowHandle) => GridControl.InvalidRowHandle;
        public object GetGroupRowValue(int rowHandle) => null;
        public object GetGroupRowValue(int rowHandle, GridColumn column) => null;
        public int GetRowLevel(int rowHandle) => 0;
        public void HideElements() { }
        public void UnhideElements() { }
        public void ShowCustomization() { }
        public void HideCustomization() { }
        public void ShowFindPanel() { }
        public void HideFindPanel() { }

        // ---------- drawing ----------
        void OnCellFormatting(object sender, DataGridViewCellFormattingEventArgs e)
        {
            if (e.RowIndex < 0 || !IsValidRowHandle(e.RowIndex)) return;
            var col = ColumnAt(e.ColumnIndex);
            if (col == null) return;
            if (e.RowIndex % 2 == 1 && OptionsView.EnableAppearanceOddRow) GridSurface.ApplyAppearance(e.CellStyle, Appearance.OddRow);
            if (e.RowIndex % 2 == 0 && OptionsView.EnableAppearanceEvenRow) GridSurface.ApplyAppearance(e.CellStyle, Appearance.EvenRow);
            if (Appearance.SelectedRow.Options.UseBackColor) e.CellStyle.SelectionBackColor = Appearance.SelectedRow.BackColor;
            if (Appearance.SelectedRow.Options.UseForeColor) e.CellStyle.SelectionForeColor = Appearance.SelectedRow.ForeColor;
            if (e.RowIndex == FocusedRowHandle && Appearance.FocusedRow.Options.UseBackColor) e.CellStyle.SelectionBackColor = Appearance.FocusedRow.BackColor;
            if (e.RowIndex == FocusedRowHandle && Appearance.FocusedRow.Options.UseForeColor) e.CellStyle.SelectionForeColor = Appearance.FocusedRow.ForeColor;
            if (RowStyle != null)
            {
                var a = new AppearanceObject();
                RowStyle(this, new RowStyleEventArgs(e.RowIndex, a));
                GridSurface.ApplyAppearance(e.CellStyle, a);
                if (a.Options.UseBackColor) e.CellStyle.SelectionBackColor = a.BackColor;
            }
            if (RowCellStyle != null)
            {
                var a = new AppearanceObject();
                a.Assign(col.AppearanceCell);
                RowCellStyle(this, new RowCellStyleEventArgs(e.RowIndex, col, a) { CellValue = GetRowCellValue(e.RowIndex, col) });
                GridSurface.ApplyAppearance(e.CellStyle, a);
            }
        }
        void OnCellPainting(object sender, DataGridViewCellPaintingEventArgs e)
        {
            if (e.RowIndex >= 0 && e.ColumnIndex < 0) { PaintIndicator(e); return; }
            if (e.RowIndex < 0 && e.ColumnIndex >= 0) { PaintHeader(e); return; }
            if (e.RowIndex < 0 || e.ColumnIndex < 0 || !IsValidRowHandle(e.RowIndex)) return;
            var col = ColumnAt(e.ColumnIndex);
            if (col == null) return;
            object value = GetRowCellValue(e.RowIndex, col);
            if (CustomDrawCell != null)
            {
                var a = new AppearanceObject();
                a.Assign(col.AppearanceCell);
                a.BackColor = (e.State & DataGridViewElementStates.Selected) != 0 ? e.CellStyle.SelectionBackColor : e.CellStyle.BackColor;
                a.ForeColor = (e.State & DataGridViewElementStates.Selected) != 0 ? e.CellStyle.SelectionForeColor : e.CellStyle.ForeColor;
                a.Font = e.CellStyle.Font;
                string text = System.Convert.ToString(e.FormattedValue);
                var args = new RowCellCustomDrawEventArgs(new GraphicsCache(e.Graphics), e.CellBounds, a, e.RowIndex, col, value, text);
                bool painted = false;
                args.defaultDraw = () => { if (!painted) { painted = true; DefaultPaint(e, col, value, a, args.DisplayText); } };
                CustomDrawCell(this, args);
                if (args.Handled) { e.Handled = true; return; }
                DefaultPaint(e, col, value, a, args.DisplayText);
                return;
            }
            var item = GetEditorFor(e.RowIndex, col, false);
            GridSurface.PaintSpecial(e, item, value, GetColumnType(col) == typeof(bool) || value is bool);
        }
        void DefaultPaint(DataGridViewCellPaintingEventArgs e, GridColumn col, object value, AppearanceObject a, string text)
        {
            var item = GetEditorFor(e.RowIndex, col, false);
            bool selected = (e.State & DataGridViewElementStates.Selected) != 0;
            if (a.Options.UseBackColor && !selected) e.CellStyle.BackColor = a.BackColor;
            if (a.Options.UseForeColor) { if (selected) e.CellStyle.SelectionForeColor = a.ForeColor; else e.CellStyle.ForeColor = a.ForeColor; }
            if (GridSurface.PaintSpecial(e, item, value, GetColumnType(col) == typeof(bool) || value is bool)) return;
            using (var b = new SolidBrush(selected ? e.CellStyle.SelectionBackColor : e.CellStyle.BackColor)) e.Graphics.FillRectangle(b, e.CellBounds);
            var r = Rectangle.Inflate(e.CellBounds, -2, 0);
            TextRenderer.DrawText(e.Graphics, text ?? "", e.CellStyle.Font, r, selected ? e.CellStyle.SelectionForeColor : e.CellStyle.ForeColor,
                TextFormatFlags.VerticalCenter | TextFormatFlags.EndEllipsis | (a.TextOptions.HAlignment == HorzAlignment.Center ? TextFormatFlags.HorizontalCenter : a.TextOptions.HAlignment == HorzAlignment.Far ? TextFormatFlags.Right : TextFormatFlags.Left));
            e.Paint(e.CellBounds, DataGridViewPaintParts.Border);
            e.Handled = true;
        }
        void PaintIndicator(DataGridViewCellPaintingEventArgs e)
        {
            if (CustomDrawRowIndicator == null) return;
            var info = new DevExpress.XtraGrid.Drawing.IndicatorObjectInfoArgs { Bounds = e.CellBounds, IsRowIndicator = true, Kind = IndicatorKind.Row, Cache = new GraphicsCache(e.Graphics) };
            var args = new RowIndicatorCustomDrawEventArgs(info.Cache, e.RowIndex, info);
            bool painted = false;
            args.defaultDraw = () => { if (!painted) { painted = true; e.Paint(e.CellBounds, DataGridViewPaintParts.All & ~DataGridViewPaintParts.ContentForeground); } };
            CustomDrawRowIndicator(this, args);
            if (args.Handled && !painted) { e.Handled = true; return; }
            if (!painted) e.Paint(e.CellBounds, DataGridViewPaintParts.All & ~DataGridViewPaintParts.ContentForeground);
            if (!string.IsNullOrEmpty(info.DisplayText))
                TextRenderer.DrawText(e.Graphics, info.DisplayText, e.CellStyle.Font, e.CellBounds, info.Appearance.Options.UseForeColor ? info.Appearance.ForeColor : SystemColors.ControlText, TextFormatFlags.HorizontalCenter | TextFormatFlags.VerticalCenter);
            e.Handled = true;
        }
        void PaintHeader(DataGridViewCellPaintingEventArgs e)
        {
            var col = ColumnAt(e.ColumnIndex);
            if (col == null || CustomDrawColumnHeader == null) { PaintBandCaption(e); return; }
            var info = new DevExpress.XtraGrid.Drawing.HeaderObjectInfoArgs { Bounds = e.CellBounds, Caption = col.GetCaption(), Cache = new GraphicsCache(e.Graphics) };
            var args = new ColumnHeaderCustomDrawEventArgs(info.Cache, col, info);
            CustomDrawColumnHeader(this, args);
            if (args.Handled) e.Handled = true; else PaintBandCaption(e);
        }
        internal virtual void PaintBandCaption(DataGridViewCellPaintingEventArgs e) { }
    }

    public partial struct GridCell
    {
        public GridCell(int rowHandle, GridColumn column) { RowHandle = rowHandle; Column = column; }
        public int RowHandle { get; }
        public GridColumn Column { get; }
    }

    public enum ScrollVisibility { Auto, Always, Never }
}
