// Stand-in for the DevExpress.XtraTreeList assembly: the members that 048 ReportCommonLib's report classes call
// besides those in TreeList.cs and Nodes.cs.
using System;

namespace DevExpress.XtraTreeList
{
    public partial class TreeList
    {
        /// <summary>PDF export: this stand-in writes no PDF (the callers' other exports, Excel through NPOI, work).</summary>
        public void ExportToPdf(string filePath) =>
            throw new NotSupportedException("The tree list stand-in has no PDF export: " + filePath);
    }
}

namespace DevExpress.XtraTreeList.Columns
{
    public partial class TreeListColumn
    {
        /// <summary>The column's handle: its position in the tree list's Columns, where the node keeps its cell value.</summary>
        public int ColumnHandle => AbsoluteIndex;
    }
}
