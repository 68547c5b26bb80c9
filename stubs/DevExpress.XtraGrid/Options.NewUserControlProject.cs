// Stand-in for the DevExpress.XtraGrid assembly, written from this program's callers: the behaviour option that
// 045's MainForm sets (rows are not grouped here, so it has no effect).
namespace DevExpress.XtraGrid.Views.Base
{
    public partial class ColumnViewOptionsBehavior
    {
        public bool AutoExpandAllGroups { get; set; }
    }
}
