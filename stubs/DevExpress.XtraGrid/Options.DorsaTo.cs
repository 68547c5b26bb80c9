// Stand-in for the DevExpress.XtraGrid assembly, written from this program's callers: what 012 DorsaTo's wiring
// window (ConduitLinesForm) uses: the check-box selector's header option (kept without effect: the selector column
// is not drawn here; it sits on the base class, which GridView.OptionsSelection returns) and the focused cell's value.
using DevExpress.Utils;

namespace DevExpress.XtraGrid.Views.Base
{
    public partial class ColumnViewOptionsSelection
    {
        public DefaultBoolean ShowCheckBoxSelectorInColumnHeader { get; set; } = DefaultBoolean.Default;
    }

    public abstract partial class ColumnView
    {
        /// <summary>The value of the focused cell (nothing when no column is focused).</summary>
        public object FocusedValue => GetFocusedValue();
    }
}
