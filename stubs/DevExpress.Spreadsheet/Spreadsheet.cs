// Stand-in for the DevExpress spreadsheet document API (namespace DevExpress.Spreadsheet, assembly
// DevExpress.Spreadsheet.Core). Not served here; written from this program's callers (007 report export: load an
// Excel template, copy its template sheets, fill cells, save). The workbook is an NPOI workbook: .xlsx (XSSF) or .xls
// (HSSF), whichever was loaded (a new workbook is .xlsx). Row heights are in the document units of the original API
// (1/300 inch): 100 = 24 pt. Setting a border colour on a border without a line gives it a thin line.
using System;
using System.Collections.Generic;
using System.Drawing;
using System.IO;
using NPOI.HSSF.UserModel;
using NPOI.SS.UserModel;
using NPOI.SS.Util;
using NPOI.XSSF.UserModel;

namespace DevExpress.Spreadsheet
{
    public enum SpreadsheetVerticalAlignment { Top, Center, Bottom, Justify, Distributed }
    public enum SpreadsheetHorizontalAlignment { General, Left, Center, Right, Fill, Justify, CenterContinuous, Distributed }
    public enum DocumentFormat { Undefined, Xlsx, Xls }

    /// <summary>A workbook: load a template, work on its sheets, save it.</summary>
    public partial class Workbook : IDisposable
    {
        internal IWorkbook Book;
        readonly Dictionary<string, short> styleCache = new Dictionary<string, short>();
        readonly Dictionary<string, short> fontCache = new Dictionary<string, short>();

        public Workbook() { Book = new XSSFWorkbook(); }

        public WorksheetCollection Worksheets => new WorksheetCollection(this);
        public SheetCollection Sheets => new SheetCollection(this);

        /// <summary>Loads an .xlsx or .xls document from its bytes.</summary>
        public bool LoadDocument(byte[] buffer)
        {
            if (buffer == null) throw new ArgumentNullException(nameof(buffer));
            using (var ms = new MemoryStream(buffer)) return LoadDocument(ms);
        }
        public bool LoadDocument(Stream stream)
        {
            Book = WorkbookFactory.Create(stream);
            styleCache.Clear(); fontCache.Clear();
            return true;
        }
        public bool LoadDocument(string fileName)
        {
            using (var fs = File.OpenRead(fileName)) return LoadDocument(fs);
        }

        /// <summary>Writes the workbook, in the format it was loaded in (see the top of this file).</summary>
        public void SaveDocument(string fileName)
        {
            using (var fs = new FileStream(fileName, FileMode.Create, FileAccess.Write)) Book.Write(fs, false);
        }
        public void SaveDocument(string fileName, DocumentFormat format) => SaveDocument(fileName);

        public void Dispose() { }

        // ---- styles: a cell's style is replaced by a copy with one setting changed (cached per change) ----
        internal void ChangeStyle(ICell cell, string key, Action<ICellStyle> change)
        {
            string k = cell.CellStyle.Index + "|" + key;
            if (!styleCache.TryGetValue(k, out short idx))
            {
                ICellStyle s = Book.CreateCellStyle();
                s.CloneStyleFrom(cell.CellStyle);
                change(s);
                idx = s.Index;
                styleCache[k] = idx;
            }
            cell.CellStyle = Book.GetCellStyleAt(idx);
        }
        internal void ChangeFont(ICell cell, string key, Action<IFont> change)
        {
            IFont old = cell.CellStyle.GetFont(Book);
            string k = old.Index + "|" + key;
            if (!fontCache.TryGetValue(k, out short fidx))
            {
                IFont f = Book.CreateFont();
                f.FontName = old.FontName; f.FontHeight = old.FontHeight; f.IsBold = old.IsBold; f.IsItalic = old.IsItalic;
                f.Underline = old.Underline; f.IsStrikeout = old.IsStrikeout; f.Color = old.Color;
                if (old is XSSFFont xo && f is XSSFFont xf && xo.GetXSSFColor() != null) xf.SetColor(xo.GetXSSFColor());
                change(f);
                fidx = f.Index;
                fontCache[k] = fidx;
            }
            ChangeStyle(cell, "font" + fidx, s => s.SetFont(Book.GetFontAt(fidx)));
        }

        // ---- colours ----
        internal static string Key(Color c) => c.ToArgb().ToString("X8");
        internal short PaletteIndex(Color c)
        {
            if (Book is HSSFWorkbook h)
            {
                var pal = h.GetCustomPalette();
                var found = pal.FindColor(c.R, c.G, c.B) ?? pal.FindSimilarColor(c.R, c.G, c.B);
                return found.Indexed;
            }
            return NPOI.HSSF.Util.HSSFColor.Automatic.Index;
        }
        internal Color ToColor(IColor color, short indexed)
        {
            if (color is XSSFColor x && x.RGB != null) { var b = x.RGB; return Color.FromArgb(b[0], b[1], b[2]); }
            if (Book is HSSFWorkbook h)
            {
                var pc = h.GetCustomPalette().GetColor(indexed);
                if (pc != null) { var t = pc.RGB; return Color.FromArgb(t[0], t[1], t[2]); }
            }
            return Color.Empty;
        }
        internal static XSSFColor Xssf(Color c) => new XSSFColor(new byte[] { c.R, c.G, c.B });
    }

    public partial class WorksheetCollection
    {
        readonly Workbook wb;
        internal WorksheetCollection(Workbook wb) { this.wb = wb; }
        public int Count => wb.Book.NumberOfSheets;
        public Worksheet this[int index] => new Worksheet(wb, wb.Book.GetSheetAt(index));
        public Worksheet this[string name]
        {
            get
            {
                ISheet s = wb.Book.GetSheet(name);
                if (s == null) throw new ArgumentException("There is no worksheet named \"" + name + "\".", nameof(name));
                return new Worksheet(wb, s);
            }
        }
        public Worksheet Add(string name) => new Worksheet(wb, wb.Book.CreateSheet(name));
        public Worksheet Add() => new Worksheet(wb, wb.Book.CreateSheet());
        public void RemoveAt(int index) => wb.Book.RemoveSheetAt(index);
        public bool Contains(string name) => wb.Book.GetSheet(name) != null;
    }

    public partial class SheetCollection
    {
        readonly Workbook wb;
        internal SheetCollection(Workbook wb) { this.wb = wb; }
        public int Count => wb.Book.NumberOfSheets;
        public Worksheet this[int index] => new Worksheet(wb, wb.Book.GetSheetAt(index));
        public Worksheet ActiveSheet
        {
            get => this[wb.Book.ActiveSheetIndex];
            set
            {
                int i = wb.Book.GetSheetIndex(value.Sheet);
                for (int n = 0; n < wb.Book.NumberOfSheets; n++) wb.Book.GetSheetAt(n).IsSelected = n == i;
                wb.Book.SetActiveSheet(i);
            }
        }
    }

    public partial class Worksheet
    {
        internal readonly Workbook Wb;
        internal readonly ISheet Sheet;
        internal Worksheet(Workbook wb, ISheet sheet) { Wb = wb; Sheet = sheet; }

        public string Name
        {
            get => Sheet.SheetName;
            set => Wb.Book.SetSheetName(Wb.Book.GetSheetIndex(Sheet), value);
        }
        public int Index => Wb.Book.GetSheetIndex(Sheet);
        public CellCollection Cells => new CellCollection(this);
        public RowCollection Rows => new RowCollection(this);
        /// <summary>A range in A1 notation ("A2:F2", "C6").</summary>
        public CellRange Range(string reference) => new CellRange(this, reference);
        public CellRange this[string reference] => Range(reference);

        /// <summary>Copies the other sheet's cells, styles, row heights, column widths and merged cells into this one.</summary>
        public void CopyFrom(Worksheet source)
        {
            ISheet src = source.Sheet;
            if (source.Wb != Wb) throw new NotSupportedException("CopyFrom: both sheets must be in the same workbook.");
            for (int m = Sheet.NumMergedRegions - 1; m >= 0; m--) Sheet.RemoveMergedRegion(m);
            int maxCol = 0;
            for (int r = src.FirstRowNum; r <= src.LastRowNum; r++)
            {
                IRow sr = src.GetRow(r);
                if (sr == null) continue;
                IRow dr = Sheet.GetRow(r) ?? Sheet.CreateRow(r);
                dr.Height = sr.Height;
                if (sr.RowStyle != null) dr.RowStyle = sr.RowStyle;
                if (sr.LastCellNum > maxCol) maxCol = sr.LastCellNum;
                for (int c = Math.Max((int)sr.FirstCellNum, 0); c < sr.LastCellNum; c++)
                {
                    ICell sc = sr.GetCell(c);
                    if (sc == null) continue;
                    ICell dc = dr.GetCell(c) ?? dr.CreateCell(c);
                    dc.CellStyle = sc.CellStyle;
                    switch (sc.CellType)
                    {
                        case CellType.String: dc.SetCellValue(sc.RichStringCellValue); break;
                        case CellType.Numeric: dc.SetCellValue(sc.NumericCellValue); break;
                        case CellType.Boolean: dc.SetCellValue(sc.BooleanCellValue); break;
                        case CellType.Formula: dc.SetCellFormula(sc.CellFormula); break;
                        default: dc.SetBlank(); break;
                    }
                }
            }
            for (int c = 0; c < maxCol; c++) Sheet.SetColumnWidth(c, src.GetColumnWidth(c));
            Sheet.DefaultRowHeight = src.DefaultRowHeight;
            for (int m = 0; m < src.NumMergedRegions; m++) Sheet.AddMergedRegion(src.GetMergedRegion(m).Copy());
        }

        internal ICell GetCell(int row, int column)
        {
            IRow r = Sheet.GetRow(row) ?? Sheet.CreateRow(row);
            return r.GetCell(column) ?? r.CreateCell(column);
        }
    }

    public partial class CellCollection
    {
        readonly Worksheet ws;
        internal CellCollection(Worksheet ws) { this.ws = ws; }
        public Cell this[int rowIndex, int columnIndex] => new Cell(ws, rowIndex, columnIndex);
        public Cell this[string reference] { get { var cr = new CellReference(reference); return new Cell(ws, cr.Row, cr.Col); } }
    }

    /// <summary>A cell value: text, number, boolean or date; empty when nothing is set.</summary>
    public partial class CellValue
    {
        public static readonly CellValue Empty = new CellValue(null);
        readonly object v;
        CellValue(object v) { this.v = v; }
        public bool IsEmpty => v == null;
        public bool IsText => v is string;
        public bool IsNumeric => v is double;
        public bool IsBoolean => v is bool;
        public string TextValue => v as string;
        public double NumericValue => v is double d ? d : 0;
        public bool BooleanValue => v is bool b && b;
        public DateTime DateTimeValue => v is DateTime t ? t : DateTime.MinValue;
        public override string ToString() => v == null ? "" : Convert.ToString(v, System.Globalization.CultureInfo.CurrentCulture);
        public static implicit operator CellValue(string s) => new CellValue(s);
        public static implicit operator CellValue(double d) => new CellValue(d);
        public static implicit operator CellValue(float d) => new CellValue((double)d);
        public static implicit operator CellValue(decimal d) => new CellValue((double)d);
        public static implicit operator CellValue(int d) => new CellValue((double)d);
        public static implicit operator CellValue(long d) => new CellValue((double)d);
        public static implicit operator CellValue(bool b) => new CellValue(b);
        public static implicit operator CellValue(DateTime t) => new CellValue(t);
        public static CellValue FromObject(object o)
        {
            switch (o)
            {
                case null: return Empty;
                case CellValue cv: return cv;
                case string s: return s;
                case bool b: return b;
                case DateTime t: return t;
                case IConvertible c when !(o is char): return Convert.ToDouble(c);
                default: return o.ToString();
            }
        }
        internal object Raw => v;
    }

    /// <summary>Formatting and value of a range of cells (one cell for Cell).</summary>
    public partial class CellRange
    {
        internal readonly Worksheet Ws;
        internal readonly int Row1, Col1, Row2, Col2;
        internal CellRange(Worksheet ws, int r1, int c1, int r2, int c2) { Ws = ws; Row1 = r1; Col1 = c1; Row2 = r2; Col2 = c2; }
        internal CellRange(Worksheet ws, string reference)
        {
            Ws = ws;
            var a = CellRangeAddress.ValueOf(reference);
            Row1 = a.FirstRow; Col1 = a.FirstColumn; Row2 = a.LastRow; Col2 = a.LastColumn;
        }
        internal IEnumerable<ICell> Each()
        {
            for (int r = Row1; r <= Row2; r++)
                for (int c = Col1; c <= Col2; c++) yield return Ws.GetCell(r, c);
        }
        internal ICell First => Ws.GetCell(Row1, Col1);
        internal Workbook Wb => Ws.Wb;

        public int TopRowIndex => Row1;
        public int LeftColumnIndex => Col1;

        public CellValue Value
        {
            get
            {
                ICell c = First;
                switch (c.CellType == CellType.Formula ? c.CachedFormulaResultType : c.CellType)
                {
                    case CellType.String: return c.StringCellValue;
                    case CellType.Numeric: return c.NumericCellValue;
                    case CellType.Boolean: return c.BooleanCellValue;
                    default: return CellValue.Empty;
                }
            }
            set
            {
                foreach (ICell c in Each())
                {
                    object raw = value?.Raw;
                    switch (raw)
                    {
                        case null: c.SetBlank(); break;
                        case string s: c.SetCellValue(s); break;
                        case double d: c.SetCellValue(d); break;
                        case bool b: c.SetCellValue(b); break;
                        case DateTime t: c.SetCellValue(t); break;
                    }
                }
            }
        }

        public Color FillColor
        {
            get
            {
                ICellStyle s = First.CellStyle;
                if (s.FillPattern == FillPattern.NoFill) return Color.Empty;
                return Wb.ToColor(s.FillForegroundColorColor, s.FillForegroundColor);
            }
            set
            {
                foreach (ICell c in Each())
                    Wb.ChangeStyle(c, "fill" + Workbook.Key(value), s =>
                    {
                        if (value.IsEmpty) { s.FillPattern = FillPattern.NoFill; return; }
                        if (s is XSSFCellStyle xs) xs.SetFillForegroundColor(Workbook.Xssf(value));
                        else s.FillForegroundColor = Wb.PaletteIndex(value);
                        s.FillPattern = FillPattern.SolidForeground;
                    });
            }
        }

        public Alignment Alignment => new Alignment(this);
        public Borders Borders => new Borders(this);
        public SpreadsheetFont Font => new SpreadsheetFont(this);
        public Style Style => new Style(this);

        /// <summary>Height of the row(s) of this range (document units, see the top of this file).</summary>
        public double RowHeight
        {
            get => new Row(Ws, Row1).Height;
            set { for (int r = Row1; r <= Row2; r++) new Row(Ws, r).Height = value; }
        }
    }

    public partial class Cell : CellRange
    {
        internal Cell(Worksheet ws, int row, int column) : base(ws, row, column, row, column) { }
        public int RowIndex => Row1;
        public int ColumnIndex => Col1;
        public string DisplayText => Value.ToString();
    }

    public partial class Alignment
    {
        readonly CellRange r;
        internal Alignment(CellRange r) { this.r = r; }
        public SpreadsheetVerticalAlignment Vertical
        {
            get
            {
                switch (r.First.CellStyle.VerticalAlignment)
                {
                    case VerticalAlignment.Top: return SpreadsheetVerticalAlignment.Top;
                    case VerticalAlignment.Center: return SpreadsheetVerticalAlignment.Center;
                    case VerticalAlignment.Justify: return SpreadsheetVerticalAlignment.Justify;
                    case VerticalAlignment.Distributed: return SpreadsheetVerticalAlignment.Distributed;
                    default: return SpreadsheetVerticalAlignment.Bottom;
                }
            }
            set
            {
                VerticalAlignment v;
                switch (value)
                {
                    case SpreadsheetVerticalAlignment.Top: v = VerticalAlignment.Top; break;
                    case SpreadsheetVerticalAlignment.Center: v = VerticalAlignment.Center; break;
                    case SpreadsheetVerticalAlignment.Justify: v = VerticalAlignment.Justify; break;
                    case SpreadsheetVerticalAlignment.Distributed: v = VerticalAlignment.Distributed; break;
                    default: v = VerticalAlignment.Bottom; break;
                }
                foreach (ICell c in r.Each()) r.Wb.ChangeStyle(c, "v" + v, s => s.VerticalAlignment = v);
            }
        }
        public SpreadsheetHorizontalAlignment Horizontal
        {
            get => (SpreadsheetHorizontalAlignment)Enum.Parse(typeof(SpreadsheetHorizontalAlignment), r.First.CellStyle.Alignment.ToString());
            set
            {
                var h = (HorizontalAlignment)Enum.Parse(typeof(HorizontalAlignment), value.ToString());
                foreach (ICell c in r.Each()) r.Wb.ChangeStyle(c, "h" + h, s => s.Alignment = h);
            }
        }
        public int Indent
        {
            get => r.First.CellStyle.Indention;
            set { foreach (ICell c in r.Each()) r.Wb.ChangeStyle(c, "i" + value, s => s.Indention = (short)value); }
        }
        public bool WrapText
        {
            get => r.First.CellStyle.WrapText;
            set { foreach (ICell c in r.Each()) r.Wb.ChangeStyle(c, "w" + value, s => s.WrapText = value); }
        }
    }

    /// <summary>The cell's formatting (here: the cell's own style, not a named style shared by other cells).</summary>
    public partial class Style
    {
        readonly CellRange r;
        internal Style(CellRange r) { this.r = r; }
        public Alignment Alignment => new Alignment(r);
    }

    public enum BorderLineStyle { None, Thin, Medium, Dashed, Dotted, Thick, Double, Hair }

    public partial class Borders
    {
        readonly CellRange r;
        internal Borders(CellRange r) { this.r = r; }
        public Border TopBorder => new Border(r, 0);
        public Border BottomBorder => new Border(r, 1);
        public Border LeftBorder => new Border(r, 2);
        public Border RightBorder => new Border(r, 3);
    }

    public partial class Border
    {
        readonly CellRange r; readonly int side;
        internal Border(CellRange r, int side) { this.r = r; this.side = side; }

        static BorderStyle GetStyle(ICellStyle s, int side) =>
            side == 0 ? s.BorderTop : side == 1 ? s.BorderBottom : side == 2 ? s.BorderLeft : s.BorderRight;
        static void SetStyle(ICellStyle s, int side, BorderStyle b)
        {
            if (side == 0) s.BorderTop = b; else if (side == 1) s.BorderBottom = b; else if (side == 2) s.BorderLeft = b; else s.BorderRight = b;
        }

        public BorderLineStyle LineStyle
        {
            get
            {
                var b = GetStyle(r.First.CellStyle, side);
                return Enum.TryParse(b.ToString(), out BorderLineStyle ls) ? ls : BorderLineStyle.Thin;
            }
            set
            {
                var b = (BorderStyle)Enum.Parse(typeof(BorderStyle), value.ToString());
                foreach (ICell c in r.Each()) r.Wb.ChangeStyle(c, "bs" + side + b, s => SetStyle(s, side, b));
            }
        }

        public Color Color
        {
            get
            {
                ICellStyle s = r.First.CellStyle;
                if (GetStyle(s, side) == BorderStyle.None) return Color.Empty;
                if (s is XSSFCellStyle xs)
                {
                    var side2 = side == 0 ? NPOI.XSSF.UserModel.Extensions.BorderSide.TOP : side == 1 ? NPOI.XSSF.UserModel.Extensions.BorderSide.BOTTOM
                        : side == 2 ? NPOI.XSSF.UserModel.Extensions.BorderSide.LEFT : NPOI.XSSF.UserModel.Extensions.BorderSide.RIGHT;
                    var xc = xs.GetBorderColor(side2);
                    return xc?.RGB == null ? Color.Black : Color.FromArgb(xc.RGB[0], xc.RGB[1], xc.RGB[2]);
                }
                short idx = side == 0 ? s.TopBorderColor : side == 1 ? s.BottomBorderColor : side == 2 ? s.LeftBorderColor : s.RightBorderColor;
                return r.Wb.ToColor(null, idx);
            }
            set
            {
                foreach (ICell c in r.Each())
                    r.Wb.ChangeStyle(c, "bc" + side + Workbook.Key(value), s =>
                    {
                        if (GetStyle(s, side) == BorderStyle.None) SetStyle(s, side, BorderStyle.Thin);
                        if (s is XSSFCellStyle xs)
                        {
                            var col = Workbook.Xssf(value);
                            if (side == 0) xs.SetTopBorderColor(col); else if (side == 1) xs.SetBottomBorderColor(col);
                            else if (side == 2) xs.SetLeftBorderColor(col); else xs.SetRightBorderColor(col);
                        }
                        else
                        {
                            short idx = r.Wb.PaletteIndex(value);
                            if (side == 0) s.TopBorderColor = idx; else if (side == 1) s.BottomBorderColor = idx;
                            else if (side == 2) s.LeftBorderColor = idx; else s.RightBorderColor = idx;
                        }
                    });
            }
        }
    }

    public partial class SpreadsheetFont
    {
        readonly CellRange r;
        internal SpreadsheetFont(CellRange r) { this.r = r; }
        public bool Bold
        {
            get => r.First.CellStyle.GetFont(r.Wb.Book).IsBold;
            set { foreach (ICell c in r.Each()) r.Wb.ChangeFont(c, "b" + value, f => f.IsBold = value); }
        }
        public Color Color
        {
            get
            {
                IFont f = r.First.CellStyle.GetFont(r.Wb.Book);
                if (f is XSSFFont xf) { var xc = xf.GetXSSFColor(); return xc?.RGB == null ? Color.Black : Color.FromArgb(xc.RGB[0], xc.RGB[1], xc.RGB[2]); }
                return r.Wb.ToColor(null, f.Color);
            }
            set
            {
                foreach (ICell c in r.Each())
                    r.Wb.ChangeFont(c, "c" + Workbook.Key(value), f =>
                    {
                        if (f is XSSFFont xf) xf.SetColor(Workbook.Xssf(value)); else f.Color = r.Wb.PaletteIndex(value);
                    });
            }
        }
    }

    public partial class RowCollection
    {
        readonly Worksheet ws;
        internal RowCollection(Worksheet ws) { this.ws = ws; }
        public Row this[int index] => new Row(ws, index);
        /// <summary>Groups rows first..last (zero-based) into an outline level; collapsed hides them.</summary>
        public void Group(int first, int last, bool collapsed)
        {
            if (last < first) return;
            ws.Sheet.GroupRow(first, last);
            if (collapsed) ws.Sheet.SetRowGroupCollapsed(first, true);
        }
    }

    public partial class Row
    {
        readonly Worksheet ws; readonly int index;
        internal Row(Worksheet ws, int index) { this.ws = ws; this.index = index; }
        public int Index => index;
        IRow Get() => ws.Sheet.GetRow(index) ?? ws.Sheet.CreateRow(index);
        /// <summary>Row height in document units (1/300 inch).</summary>
        public double Height
        {
            get { IRow r = ws.Sheet.GetRow(index); float pt = r == null ? ws.Sheet.DefaultRowHeightInPoints : r.HeightInPoints; return pt * 300.0 / 72.0; }
            set => Get().HeightInPoints = (float)(value * 72.0 / 300.0);
        }
        public double RowHeight { get => Height; set => Height = value; }
        public Cell this[int columnIndex] => new Cell(ws, index, columnIndex);
    }
}
