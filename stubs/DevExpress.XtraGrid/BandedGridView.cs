// Stand-in for the DevExpress.XtraGrid assembly: the banded grid view (columns grouped under band headers). Not
// served here; written from this program's callers. Columns show band by band; the band captions are drawn over the
// column headers.
using System;
using System.Collections;
using System.Collections.Generic;
using System.Drawing;
using System.Linq;
using System.Windows.Forms;
using DevExpress.Utils;
using DevExpress.XtraGrid.Columns;
using DevExpress.XtraGrid.Views.Grid;

namespace DevExpress.XtraGrid.Views.BandedGrid
{
    public partial class BandedGridColumn : GridColumn
    {
        internal GridBand ownerBand;
        public GridBand OwnerBand { get => ownerBand; set { ownerBand?.Columns.Remove(this); value?.Columns.Add(this); } }
        public int ColVIndex { get => ownerBand != null ? ownerBand.Columns.IndexOf(this) : -1; set { } }
        public int RowIndex { get; set; }
        public bool AutoFillDown { get; set; }
        public int RowCount { get; set; } = 1;
    }

    public partial class BandedGridColumnCollection : CollectionBase, IEnumerable<BandedGridColumn>
    {
        readonly GridBand band;
        internal BandedGridColumnCollection(GridBand band) { this.band = band; }
        public BandedGridColumn this[int index] => (BandedGridColumn)List[index];
        public int Add(BandedGridColumn column) { if (List.Contains(column)) return List.IndexOf(column); return List.Add(column); }
        public void AddRange(BandedGridColumn[] columns) { foreach (var c in columns) Add(c); }
        public void Remove(BandedGridColumn column) => List.Remove(column);
        public int IndexOf(BandedGridColumn column) => List.IndexOf(column);
        public bool Contains(BandedGridColumn column) => List.Contains(column);
        public new IEnumerator<BandedGridColumn> GetEnumerator() { foreach (BandedGridColumn c in List) yield return c; }
        protected override void OnInsertComplete(int index, object value) { var c = (BandedGridColumn)value; c.ownerBand?.Columns.InnerList.Remove(c); c.ownerBand = band; band.View?.LayoutChanged(); }
        protected override void OnRemoveComplete(int index, object value) { ((BandedGridColumn)value).ownerBand = null; band.View?.LayoutChanged(); }
    }

    public partial class GridBand
    {
        internal BandedGridView view;
        internal GridBand parentBand;
        public GridBand()
        {
            Columns = new BandedGridColumnCollection(this);
            Children = new GridBandCollection(null, this);
        }
        public string Caption { get; set; } = "";
        public string Name { get; set; } = "";
        public object Tag { get; set; }
        public int Width { get; set; } = 75;
        public int MinWidth { get; set; }
        public int RowCount { get; set; } = 1;
        public int VisibleIndex { get; set; }
        public bool Visible { get; set; } = true;
        public FixedStyle Fixed { get; set; }
        public AppearanceObject AppearanceHeader { get; } = new AppearanceObject();
        public BandedGridColumnCollection Columns { get; }
        public GridBandCollection Children { get; }
        public GridBand ParentBand => parentBand;
        public BandedGridView View => view ?? parentBand?.View;
        public bool HasChildren => Children.Count > 0;
        public int Index => (parentBand?.Children ?? view?.Bands)?.IndexOf(this) ?? -1;
        public override string ToString() => Caption;
    }

    public partial class GridBandCollection : CollectionBase, IEnumerable<GridBand>
    {
        readonly BandedGridView view; readonly GridBand owner;
        internal GridBandCollection(BandedGridView view, GridBand owner) { this.view = view; this.owner = owner; }
        public GridBand this[int index] => (GridBand)List[index];
        public GridBand this[string name] { get { foreach (GridBand b in List) if (b.Name == name || b.Caption == name) return b; return null; } }
        public int Add(GridBand band) => List.Add(band);
        public GridBand AddBand(string caption) { var b = new GridBand { Caption = caption }; Add(b); return b; }
        public void AddRange(GridBand[] bands) { foreach (var b in bands) Add(b); }
        public void Remove(GridBand band) => List.Remove(band);
        public int IndexOf(GridBand band) => List.IndexOf(band);
        public new IEnumerator<GridBand> GetEnumerator() { foreach (GridBand b in List) yield return b; }
        protected override void OnInsertComplete(int index, object value) { var b = (GridBand)value; b.view = view; b.parentBand = owner; (view ?? owner?.View)?.LayoutChanged(); }
        protected override void OnClearComplete() => (view ?? owner?.View)?.LayoutChanged();
    }

    public partial class BandedGridView : GridView
    {
        public BandedGridView() { Bands = new GridBandCollection(this, null); }
        public BandedGridView(GridControl grid) : this() { GridControl = grid; }
        public GridBandCollection Bands { get; }
        public int BandPanelRowHeight { get; set; } = -1;
        internal override GridColumn CreateColumn() => new BandedGridColumn();
        public new BandedGridColumn FocusedColumn { get => base.FocusedColumn as BandedGridColumn; set => base.FocusedColumn = value; }

        IEnumerable<GridBand> LeafBands(IEnumerable<GridBand> bands)
        {
            foreach (var b in bands.Where(x => x.Visible).OrderBy(x => x.VisibleIndex))
                if (b.HasChildren) foreach (var l in LeafBands(b.Children)) yield return l;
                else yield return b;
        }
        /// <summary>Columns band by band (leaf bands in order), each band's columns in their order.</summary>
        internal override List<GridColumn> DisplayColumns()
        {
            if (Bands.Count == 0) return base.DisplayColumns();
            var r = new List<GridColumn>();
            foreach (var b in LeafBands(Bands)) foreach (BandedGridColumn c in b.Columns) if (c.Visible && Columns.Contains(c)) r.Add(c);
            foreach (var c in base.DisplayColumns()) if (!r.Contains(c) && (c as BandedGridColumn)?.OwnerBand == null) r.Add(c);
            return r;
        }
        public override void LayoutChanged()
        {
            base.LayoutChanged();
            if (Surface != null && Bands.Count > 0 && OptionsView.ShowColumnHeaders) Surface.ColumnHeadersHeight = 22 * (1 + BandDepth(Bands));
        }
        int BandDepth(IEnumerable<GridBand> bands) { int d = 0; foreach (var b in bands) d = Math.Max(d, 1 + (b.HasChildren ? BandDepth(b.Children) : 0)); return d; }
        /// <summary>Draws each header cell with the captions of its bands above the column caption.</summary>
        internal override void PaintBandCaption(DataGridViewCellPaintingEventArgs e)
        {
            var col = ColumnAt(e.ColumnIndex) as BandedGridColumn;
            if (Bands.Count == 0 || col?.OwnerBand == null) return;
            var chain = new List<GridBand>();
            for (var b = col.OwnerBand; b != null; b = b.ParentBand) chain.Insert(0, b);
            int depth = BandDepth(Bands) + 1, h = e.CellBounds.Height / depth;
            e.PaintBackground(e.CellBounds, false);
            for (int i = 0; i < chain.Count; i++)
            {
                var r = new Rectangle(e.CellBounds.X, e.CellBounds.Y + i * h, e.CellBounds.Width, h);
                e.Graphics.DrawLine(SystemPens.ControlDark, r.Left, r.Bottom - 1, r.Right, r.Bottom - 1);
                TextRenderer.DrawText(e.Graphics, chain[i].Caption, e.CellStyle.Font, r, e.CellStyle.ForeColor, TextFormatFlags.HorizontalCenter | TextFormatFlags.VerticalCenter | TextFormatFlags.EndEllipsis);
            }
            var cr = new Rectangle(e.CellBounds.X, e.CellBounds.Y + chain.Count * h, e.CellBounds.Width, e.CellBounds.Height - chain.Count * h);
            TextRenderer.DrawText(e.Graphics, System.Convert.ToString(e.FormattedValue), e.CellStyle.Font, cr, e.CellStyle.ForeColor, TextFormatFlags.HorizontalCenter | TextFormatFlags.VerticalCenter | TextFormatFlags.EndEllipsis);
            e.Graphics.DrawRectangle(SystemPens.ControlDark, e.CellBounds.X, e.CellBounds.Y, e.CellBounds.Width - 1, e.CellBounds.Height - 1);
            e.Handled = true;
        }
    }

    public partial class AdvBandedGridView : BandedGridView { }
}
