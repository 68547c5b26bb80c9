// Stand-in for the DevExpress.XtraEditors assembly (DevExpress.XtraEditors.Container): the cell surface that the
// grid, the tree list and the vertical grid draw their rows on, and the in-place editor that edits one cell with the
// editor of its repository item. Not served here; written from this program's callers. The surface is a WinForms
// DataGridView in virtual mode that never edits by itself: the owner gives the values and posts the edits.
using System;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using DevExpress.Utils;
using DevExpress.XtraEditors.Controls;
using DevExpress.XtraEditors.Repository;

namespace DevExpress.XtraEditors.Container
{
    /// <summary>Base of controls that edit their cells with repository items.</summary>
    public partial class EditorContainer : BaseControl
    {
        public RepositoryItemCollection RepositoryItems { get; } = new RepositoryItemCollection();
        public PersistentRepository ExternalRepository { get; set; }
    }

    internal partial class GridSurface : DataGridView
    {
        public GridSurface()
        {
            DoubleBuffered = true;
            VirtualMode = true;
            ReadOnly = true;
            AllowUserToAddRows = false;
            AllowUserToDeleteRows = false;
            AllowUserToResizeRows = false;
            AutoGenerateColumns = false;
            EditMode = DataGridViewEditMode.EditProgrammatically;
            SelectionMode = DataGridViewSelectionMode.FullRowSelect;
            MultiSelect = false;
            BackgroundColor = SystemColors.Window;
            BorderStyle = System.Windows.Forms.BorderStyle.None;
            RowHeadersWidth = 24;
            ColumnHeadersHeightSizeMode = DataGridViewColumnHeadersHeightSizeMode.DisableResizing;
            ColumnHeadersHeight = 22;
            RowTemplate.Height = 20;
            StandardTab = true;
        }

        /// <summary>The surface is never data-bound; Mono's DataGridView would move the current cell to the first
        /// row when the binding context changes (e.g. when an editor is added).</summary>
        protected override void OnBindingContextChanged(EventArgs e) { if (DataSource != null) base.OnBindingContextChanged(e); }

        // ---- in-place editor ----
        public BaseEdit Editor { get; private set; }
        public int EditRow { get; private set; } = -1;
        public int EditCol { get; private set; } = -1;
        /// <summary>Posts the editor's value: gives false to keep the editor open (the value was refused).</summary>
        public Func<object, bool> PostValue;
        public event EventHandler EditorClosed;
        bool posting;

        public BaseEdit OpenEditor(int row, int col, RepositoryItem item, object value)
        {
            CloseEditor(true);
            if (Editor != null) return null;
            var ed = item.CreateEditor();
            ed.InplaceType = true;
            ed.SetEditValueSilently(value);
            ed.IsModified = false;
            var r = GetCellDisplayRectangle(col, row, false);
            if (r.Width <= 0 || r.Height <= 0)
            {
                FirstDisplayedScrollingRowIndex = Math.Max(0, row);
                r = GetCellDisplayRectangle(col, row, false);
            }
            ed.Bounds = new Rectangle(r.X, r.Y, r.Width, Math.Max(r.Height, ed is MemoEdit ? 60 : r.Height));
            Editor = ed; EditRow = row; EditCol = col;
            Controls.Add(ed);
            ed.BringToFront();
            ed.KeyDown += EditorKeyDown;
            ed.Focus();
            if (ed is TextEdit t && !(ed is ComboBoxEdit)) t.SelectAll();
            return ed;
        }
        void EditorKeyDown(object sender, KeyEventArgs e)
        {
            if (e.KeyCode == Keys.Enter && !(Editor is MemoEdit)) { e.Handled = true; if (CloseEditor(true)) Focus(); }
            else if (e.KeyCode == Keys.Escape) { e.Handled = true; CloseEditor(false); Focus(); }
        }
        /// <summary>Closes the editor, posting its value first when post is True; False when the value was refused.</summary>
        public bool CloseEditor(bool post)
        {
            var ed = Editor;
            if (ed == null || posting) return true;
            if (post && ed.IsModified && PostValue != null)
            {
                posting = true;
                try { if (!PostValue(ed.EditValue)) return false; }
                finally { posting = false; }
            }
            Editor = null; EditRow = EditCol = -1;
            ed.KeyDown -= EditorKeyDown;
            bool hadFocus = ed.ContainsFocus;
            Controls.Remove(ed);
            ed.Dispose();
            if (hadFocus && !IsDisposed) Focus();
            EditorClosed?.Invoke(this, EventArgs.Empty);
            InvalidateRowSafe(0);
            return true;
        }
        public bool PostEditor()
        {
            var ed = Editor;
            if (ed == null || !ed.IsModified || PostValue == null) return true;
            posting = true;
            try { if (!PostValue(ed.EditValue)) return false; ed.IsModified = false; return true; }
            finally { posting = false; }
        }
        void InvalidateRowSafe(int r) { if (!IsDisposed) Invalidate(); }
        public new void InvalidateRow(int r) { if (r >= 0 && r < RowCount && !IsDisposed) base.InvalidateRow(r); }
        protected override void OnScroll(ScrollEventArgs e) { CloseEditor(true); base.OnScroll(e); }
        protected override void OnColumnWidthChanged(DataGridViewColumnEventArgs e) { CloseEditor(true); base.OnColumnWidthChanged(e); }
        protected override void OnLeave(EventArgs e) { base.OnLeave(e); if (Editor != null && !Editor.ContainsFocus) CloseEditor(true); }
        protected override bool ProcessDialogKey(Keys keyData)
        {
            if (Editor != null && Editor.ContainsFocus) return false;
            return base.ProcessDialogKey(keyData);
        }

        // ---- painting of repository item cells ----
        /// <summary>Paints a cell that shows a check box, an image, a colour or a progress bar; False for plain text.</summary>
        public static bool PaintSpecial(DataGridViewCellPaintingEventArgs e, RepositoryItem item, object value, bool boolColumn)
        {
            var kind = item != null ? item.PaintKind : boolColumn ? CellPaintKind.Check : CellPaintKind.Text;
            if (kind == CellPaintKind.Text || kind == CellPaintKind.Memo) return false;
            using (var bg = new SolidBrush((e.State & DataGridViewElementStates.Selected) != 0 ? e.CellStyle.SelectionBackColor : e.CellStyle.BackColor)) e.Graphics.FillRectangle(bg, e.CellBounds);
            var b = e.CellBounds;
            switch (kind)
            {
                case CellPaintKind.Check:
                    {
                        var ci = item as RepositoryItemCheckEdit;
                        CheckState s = ci != null ? ci.GetCheckState(value) : value is bool bv ? (bv ? CheckState.Checked : CheckState.Unchecked) : CheckState.Indeterminate;
                        var r = new Rectangle(b.X + (b.Width - 13) / 2, b.Y + (b.Height - 13) / 2, 13, 13);
                        ControlPaint.DrawCheckBox(e.Graphics, r, s == CheckState.Checked ? ButtonState.Checked | ButtonState.Flat : s == CheckState.Indeterminate ? ButtonState.Inactive | ButtonState.Flat : ButtonState.Flat);
                        break;
                    }
                case CellPaintKind.Image:
                    {
                        var img = PictureEdit.ToImage(value);
                        if (img != null)
                        {
                            var r = Rectangle.Inflate(b, -1, -1);
                            float k = Math.Min((float)r.Width / img.Width, (float)r.Height / img.Height);
                            if (k > 1 && item is RepositoryItemPictureEdit pe && pe.SizeMode == PictureSizeMode.Clip) k = 1;
                            int w = (int)(img.Width * k), h = (int)(img.Height * k);
                            e.Graphics.DrawImage(img, new Rectangle(r.X + (r.Width - w) / 2, r.Y + (r.Height - h) / 2, w, h));
                        }
                        break;
                    }
                case CellPaintKind.Color:
                    {
                        var c = ColorEdit.ToColor(value);
                        if (!c.IsEmpty)
                        {
                            var r = Rectangle.Inflate(b, -3, -3);
                            using (var br = new SolidBrush(c)) e.Graphics.FillRectangle(br, r);
                            e.Graphics.DrawRectangle(Pens.Gray, r);
                        }
                        break;
                    }
                case CellPaintKind.Progress:
                    {
                        var p = item as RepositoryItemProgressBar;
                        double v = 0; try { v = Convert.ToDouble(value); } catch { }
                        double span = p == null ? 100 : Math.Max(1, p.Maximum - p.Minimum);
                        var r = Rectangle.Inflate(b, -2, -3);
                        int w = (int)(r.Width * Math.Max(0, Math.Min(1, (v - (p?.Minimum ?? 0)) / span)));
                        e.Graphics.FillRectangle(Brushes.SteelBlue, r.X, r.Y, w, r.Height);
                        e.Graphics.DrawRectangle(Pens.Gray, r);
                        break;
                    }
            }
            e.Paint(e.CellBounds, DataGridViewPaintParts.Border);
            e.Handled = true;
            return true;
        }

        /// <summary>Applies an appearance to a cell's style.</summary>
        public static void ApplyAppearance(DataGridViewCellStyle style, AppearanceObject a)
        {
            if (a == null) return;
            if (a.Options.UseBackColor && !a.BackColor.IsEmpty) style.BackColor = a.BackColor;
            if (a.Options.UseForeColor && !a.ForeColor.IsEmpty) style.ForeColor = a.ForeColor;
            if (a.Options.UseFont && a.Font != null) style.Font = a.Font;
            if (a.Options.UseTextOptions && a.TextOptions.HAlignment != HorzAlignment.Default) style.Alignment = a.TextOptions.ToContentAlignment();
            if (a.TextOptions.WordWrap == WordWrap.Wrap) style.WrapMode = DataGridViewTriState.True;
        }
    }
}
