// Part of the DevExpress.XtraGrid stand-in: a grid is printable (a print link of DevExpress.XtraPrinting takes it, as
// 055 PlaneDrawLib's ModifyExportSet does): it hands on its main view's visible rows, the column captions first.
using System.Collections.Generic;
using System.Linq;
using DevExpress.XtraGrid.Views.Base;

namespace DevExpress.XtraGrid
{
    public partial class GridControl : DevExpress.XtraPrinting.IPrintable
    {
        IEnumerable<string[]> DevExpress.XtraPrinting.IPrintable.GetPrintRows() =>
            (mainView as ColumnView)?.PrintRows() ?? Enumerable.Empty<string[]>();
    }
}

namespace DevExpress.XtraGrid.Views.Base
{
    public abstract partial class ColumnView
    {
        internal IEnumerable<string[]> PrintRows() => ExportRows(true);
    }
}
