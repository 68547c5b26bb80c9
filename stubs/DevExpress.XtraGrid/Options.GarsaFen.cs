// Stand-in for DevExpress XtraGrid (see Options.cs): the selection option that 015's FloorDataForm sets
// through a GridView's OptionsSelection.
namespace DevExpress.XtraGrid.Views.Base
{
    public partial class ColumnViewOptionsSelection
    {
        public int CheckBoxSelectorColumnWidth { get; set; }
    }
}
