// Stand-in for DevExpress XtraEditors (see Controls.cs): what 015's construction-stage window and handler
// (SectionProJectFrm, SectionPro) ask of a checked item list: whether a value is listed already.
namespace DevExpress.XtraEditors.Controls
{
    public partial class CheckedListBoxItemCollection
    {
        public bool Contains(object value)
        {
            foreach (CheckedListBoxItem i in List)
                if (ReferenceEquals(i, value) || Equals(i.Value, value)) return true;
            return false;
        }
    }
}
