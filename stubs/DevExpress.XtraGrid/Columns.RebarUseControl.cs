// Stand-in for the DevExpress.XtraGrid assembly (026 RebarUseControl's CutLengthsForm): a column of a banded view,
// reached through the view's Columns, names the band it stands in; any other column stands in none.
namespace DevExpress.XtraGrid.Columns
{
    public partial class GridColumn
    {
        public DevExpress.XtraGrid.Views.BandedGrid.GridBand OwnerBand => (this as DevExpress.XtraGrid.Views.BandedGrid.BandedGridColumn)?.ownerBand;
    }
}
